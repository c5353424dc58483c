''' <summary>
''' The jobs of frmBasis, each through the window as the program creates it.
''' </summary>
Public Class FrmBasisTests

    Public Sub New()
        ' Each test gets a new instance, so every test runs with the invariant culture; the
        ' expected strings rely on it, writing 8.33 with a point rather than a comma.
        CultureInfo.CurrentCulture = CultureInfo.InvariantCulture
    End Sub

    ''' <summary>Runs the program's own Main and hands its main window to whenShown once the window is up.</summary>
    Private Shared Sub RunProgram(whenShown As Action(Of frmBasis))
        ' OnIdle is declared before it is assigned so the lambda can refer to itself and unhook on
        ' its first call; otherwise whenShown would run again on every idle.
        Dim OnIdle As EventHandler = Nothing
        OnIdle = Sub(sender, e)
                     RemoveHandler Application.Idle, OnIdle
                     ' Idle fires only once Main's message loop is running, when the window is up;
                     ' Last picks the most recently opened frmBasis.
                     whenShown(Application.OpenForms.OfType(Of frmBasis)().Last())
                 End Sub
        AddHandler Application.Idle, OnIdle
        ' Invoke returns only when Main does, so whenShown must close the window or end the
        ' program, or the test never finishes.
        GetType(frmBasis).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
    End Sub

    ''' <summary>
    ''' Show without a message loop creates and loads the window, so button clicks work; callers
    ''' dispose it through Using.
    ''' </summary>
    Private Shared Function ShownForm() As frmBasis
        Dim Form As New frmBasis()
        Form.Show()
        Return Form
    End Function

    ''' <summary>
    ''' Joins the six output labels in a fixed order (difference, rate per hour, hours, days, hours,
    ''' minutes) so one string comparison checks them all.
    ''' </summary>
    Private Shared Function Results(form As frmBasis) As String
        Return String.Join(" ", form.lblDiffAusgabe.Text, form.lblProdStd.Text, form.lblDauer.Text,
                           form.lblTageAusg.Text, form.lblStdAusg.Text, form.lblMinAusg.Text)
    End Function

    <Fact>
    Public Sub Start_ShowsStartValues()
        Dim Seen As String = Nothing
        Dim Form As frmBasis = Nothing
        RunProgram(Sub(shown)
                       Form = shown
                       ' The divider check passes only if LineShape1 starts right of the input
                       ' boxes and left of the output labels.
                       Seen = String.Join("|", shown.Text, shown.txtMaxLager.Text, shown.txtMomentLager.Text, shown.txtTwelfHours.Text,
                                          Results(shown), shown.lblWarning.Text, shown.lblWarningT.Text, shown.lblVersion.Text,
                                          shown.ToolTip1.GetToolTip(shown.lblMaxLager).Contains("Rathaus"),
                                          shown.ToolTip1.GetToolTip(shown.lblVerbrauchT).Contains("Mit Verbrauch berechnen"),
                                          shown.Icon IsNot New Form().Icon, shown.ShapeContainer1.Shapes.Count,
                                          shown.txtMaxLager.Right < shown.LineShape1.X1 AndAlso shown.LineShape1.X1 < shown.lblDiffAusgabe.Left)
                       shown.Close()
                   End Sub)
        ' 900 is 1000 minus 100; before any calculation the remaining outputs read 0 1 0 0 0.
        Assert.Equal("DSO Wartezeitenrechner|1000|100|100|900 0 1 0 0 0|Willkommen!|Gib Deine Werte ein!|V. 1.0.0.0|True|True|True|3|True", Seen)
        ' Closing the main window inside the callback ends Main and disposes the form.
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub Rechnen_ComputesDuration()
        Using Form = ShownForm()
            Assert.False(Form.chkVerbrauch.Visible)
            Form.btnRechnen.PerformClick()
            ' 100 per 12 hours gives 8.33 per hour, 900 / 8.33 ≈ 108.04 hours, and 108.04 hours is
            ' 4 days, 12 hours and 0.04 × 60 ≈ 2 minutes.
            Assert.Equal("900 8.33 108.04 4 12 2", Results(Form))
            Assert.True(Form.chkVerbrauch.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Rechnen_WithInvalidField_WarnsAndStops()
        Using Form = ShownForm()
            ' Each tuple holds the field, the bad input, the value the field must be reset to, and
            ' the field name the warning must quote; both empty and "0" are rejected for the
            ' production field.
            Dim Cases = {Tuple.Create(Form.txtMaxLager, "abc", "1000", "Maximaler Lagerbestand"),
                         Tuple.Create(Form.txtMomentLager, "", "100", "Momentaner Lagerbestand"),
                         Tuple.Create(Form.txtTwelfHours, "", "100", "Produktion in 12 Std"),
                         Tuple.Create(Form.txtTwelfHours, "0", "100", "Produktion in 12 Std"),
                         Tuple.Create(Form.txtVerbrauch, "abc", "100", "Tagesverbrauch")}
            For Each Check In Cases
                ' The consumption field is only checked once a successful calculation shows the
                ' checkbox and it is ticked.
                If Check.Item1 Is Form.txtVerbrauch Then
                    Form.btnRechnen.PerformClick()
                    Assert.Equal("900 8.33 108.04 4 12 2", Results(Form))
                    Form.chkVerbrauch.Checked = True
                End If
                ' The outputs from before the click must stay unchanged, since a rejected input
                ' stops the calculation.
                Dim Before = Results(Form)
                Check.Item1.Text = Check.Item2
                Form.btnRechnen.PerformClick()
                Assert.Equal("Hinweis!", Form.lblWarning.Text)
                Assert.Contains("im Feld " + Check.Item4 + "!", Form.lblWarningT.Text)
                Assert.Equal(Check.Item3, Check.Item1.Text)
                Assert.Same(Check.Item1, Form.ActiveControl)
                Assert.Equal(Check.Item3, Check.Item1.SelectedText)
                Assert.Equal(Before, Results(Form))
                ' Failed calculations never reveal the checkbox, so it is visible only in the
                ' consumption case.
                Assert.Equal(Check.Item1 Is Form.txtVerbrauch, Form.chkVerbrauch.Visible)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub RechnenV_AddsHalfTheDailyConsumption_AndWarnsAboveProduction()
        Using Form = ShownForm()
            Form.btnRechnen.PerformClick()
            Form.chkVerbrauch.Checked = True
            Assert.True(Form.txtVerbrauch.Visible)
            Assert.Equal("100", Form.txtVerbrauch.Text)
            Assert.Equal("Rechnen(V)", Form.btnRechnen.Text)
            Form.btnRechnen.PerformClick()
            ' Half of the daily 100 adds 50, so 950 / 8.33 ≈ 114.05 hours, which is 4 days, 18
            ' hours and 3 minutes.
            Assert.Equal("950 8.33 114.05 4 18 3", Results(Form))
            Assert.Equal("Willkommen!", Form.lblWarning.Text)

            ' 202 per day exceeds the 200 produced in two 12-hour periods.
            Form.txtVerbrauch.Text = "202"
            Form.btnRechnen.PerformClick()
            Assert.Equal("Warnung!", Form.lblWarning.Text)
            Assert.Equal("Dein Verbrauch liegt höher" + Environment.NewLine + "als die mögliche Produktion!", Form.lblWarningT.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Reset_RestoresStartValuesAndNormalMode()
        Using Form = ShownForm()
            Form.txtMaxLager.Text = "5000"
            Form.btnRechnen.PerformClick()
            Form.chkVerbrauch.Checked = True
            Form.btnReset.PerformClick()
            Assert.Equal("1000 100 100 900 0 1 0 0 0", String.Join(" ", Form.txtMaxLager.Text, Form.txtMomentLager.Text, Form.txtTwelfHours.Text, Results(Form)))
            Assert.False(Form.chkVerbrauch.Checked)
            Assert.False(Form.chkVerbrauch.Visible)
            Assert.False(Form.txtVerbrauch.Visible)
            Assert.Equal("Rechnen", Form.btnRechnen.Text)
        End Using
    End Sub

    <Fact>
    Public Sub Beenden_EndsTheProgram()
        RunProgram(Sub(shown) shown.btnEnde.PerformClick())
        ' The end button closes every window, not only the one passed in.
        Assert.Equal(0, Application.OpenForms.Count)
    End Sub

End Class
