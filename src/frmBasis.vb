''' <summary>
''' A Windows Forms calculator that works out how long production takes to fill a store up to its
''' maximum. Loading and the reset button both put the fields back to their defaults through
''' LoadDefault. The calculate button checks the inputs one by one, stopping at the first bad one.
''' It then works out the missing quantity, which goes up by half a day's consumption when that
''' option is checked. Dividing this by the hourly rate gives a duration in hours, shown as days,
''' hours and minutes, plus a warning when consumption outruns production.
''' </summary>
Public Class frmBasis
    Private Sub frmBasis_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        LoadDefault()
        lblWarning.Text = "Willkommen!"
        lblWarningT.Text = "Gib Deine Werte ein!"
        ' The version comes from the assembly information, so it changes only when the project's
        ' version is changed.
        lblVersion.Text = "V. " + My.Application.Info.Version.ToString()
    End Sub

    Private Sub btnEnde_Click(sender As Object, e As EventArgs) Handles btnEnde.Click
        Me.Close()
    End Sub

    Private Sub btnReset_Click(sender As Object, e As EventArgs) Handles btnReset.Click
        ResetVar()
        LoadDefault()
    End Sub

    Private Sub btnRechnen_Click(sender As Object, e As EventArgs) Handles btnRechnen.Click
        ResetVar()
        'Datenübertragung und Prüfung der vier Eingabefelder auf Zahl und Leere
        Dim LocalMaxStore As Integer

        ' An invalid field gets its default back, then receives focus with its text selected so
        ' the user can type over it. Exit Sub leaves every output label as it was before the
        ' click.
        If Not Integer.TryParse(txtMaxLager.Text, LocalMaxStore) Then
            txtMaxLager.Text = "1000"
            lblWarning.Text = "Hinweis!"
            lblWarningT.Text = "Ungültige Eingabe" + Environment.NewLine + "im Feld Maximaler Lagerbestand!" + Environment.NewLine + "Text oder leer."
            txtMaxLager.Focus()
            ResetVar()
            txtMaxLager.SelectAll()
            Exit Sub
        End If

        Dim LocalMomentStore As Integer
        If Not Integer.TryParse(txtMomentLager.Text, LocalMomentStore) Then
            txtMomentLager.Text = "100"
            lblWarning.Text = "Hinweis!"
            lblWarningT.Text = "Ungültige Eingabe" + Environment.NewLine + "im Feld Momentaner Lagerbestand!" + Environment.NewLine + "Text oder leer."
            txtMomentLager.Focus()
            ResetVar()
            txtMomentLager.SelectAll()
            Exit Sub
        End If

        Dim LocalProdPer12Hours As Integer
        If Not Integer.TryParse(txtTwelfHours.Text, LocalProdPer12Hours) OrElse LocalProdPer12Hours = 0 Then
            txtTwelfHours.Text = "100"
            lblWarning.Text = "Hinweis!"
            lblWarningT.Text = "Ungültige Eingabe" + Environment.NewLine + "im Feld Produktion in 12 Std!" + Environment.NewLine + "Text, leer oder 0."
            txtTwelfHours.Focus()
            ResetVar()
            txtTwelfHours.SelectAll()
            Exit Sub
        End If

        Dim LocalMissingRS As Integer
        Dim LocalDayConsumption As Integer
        If chkVerbrauch.Checked = True Then
            If Not Integer.TryParse(txtVerbrauch.Text, LocalDayConsumption) Then
                txtVerbrauch.Text = "100"
                lblWarning.Text = "Hinweis!"
                lblWarningT.Text = "Ungültige Eingabe" + Environment.NewLine + "im Feld Tagesverbrauch!" + Environment.NewLine + "Text oder leer."
                txtVerbrauch.Focus()
                ResetVar()
                txtVerbrauch.SelectAll()
                Exit Sub
            End If
            ' Half a day's consumption is added, e.g. 1000 - 100 + (100 / 24) * 12 = 950. The
            ' division gives a Double, which is rounded when stored in the Integer.
            LocalMissingRS = LocalMaxStore - LocalMomentStore + (LocalDayConsumption / 24) * 12
            lblDiffAusgabe.Text = LocalMissingRS
        Else
            ' Without consumption, the defaults give 1000 - 100 = 900.
            LocalMissingRS = LocalMaxStore - LocalMomentStore
            lblDiffAusgabe.Text = LocalMissingRS
        End If

        'Berechnung der Ausgabefelder
        Dim LocalProdPerHour As Single = LocalProdPer12Hours / 12
        ' E.g. 100 / 12 = 8.333 is rounded to 8.33. Any nonzero integer divided by 12 stays at
        ' least 0.08 in size, so rounding never turns it into 0.
        LocalProdPerHour = Math.Round(LocalProdPerHour, 2)
        lblProdStd.Text = Convert.ToString(LocalProdPerHour)

        ' The 12-hour production is nonzero (checked above), because it is the divisor here.
        Dim LocalDuration As Single = LocalMissingRS / LocalProdPerHour
        ' With 900 missing at 8.33 per hour, 900 / 8.33 gives a duration of 108.04 hours.
        LocalDuration = Math.Round(LocalDuration, 2)
        lblDauer.Text = Convert.ToString(LocalDuration)

        Dim LocalDaysInDuration As Single = LocalDuration / 24
        ' Truncate drops the fraction toward zero, e.g. 108.04 / 24 = 4.5 gives 4 days. A negative
        ' duration (stock above maximum) gives negative days and hours.
        LocalDaysInDuration = CInt(System.Math.Truncate(LocalDaysInDuration))
        lblTageAusg.Text = Convert.ToString(LocalDaysInDuration)

        Dim LocalHoursInDuration As Single = LocalDuration - LocalDaysInDuration * 24
        LocalHoursInDuration = CInt(System.Math.Truncate(LocalHoursInDuration))
        lblStdAusg.Text = Convert.ToString(LocalHoursInDuration)

        ' The leftover fraction of an hour becomes minutes, e.g. (108.04 - 96 - 12) * 60 = 2.4
        ' gives 2 minutes.
        Dim LocalMinutesInDuration As Single = (LocalDuration - LocalDaysInDuration * 24 - LocalHoursInDuration) * 60
        LocalMinutesInDuration = CInt(System.Math.Truncate(LocalMinutesInDuration))
        lblMinAusg.Text = Convert.ToString(LocalMinutesInDuration)

        ' Consumption stays 0 when the option is unchecked, so this warning appears only in
        ' consumption mode.
        If LocalDayConsumption / 24 * 12 > LocalProdPer12Hours Then
            lblWarning.Text = "Warnung!"
            lblWarningT.Text = "Dein Verbrauch liegt höher" + Environment.NewLine + "als die mögliche Produktion!"
        End If

        ' The consumption option is shown only after a successful calculation. LoadDefault hides
        ' it again.
        chkVerbrauch.Visible = True
    End Sub

    Private Sub chkVerbrauch_CheckedChanged(sender As Object, e As EventArgs) Handles chkVerbrauch.CheckedChanged
        ' Only checking the box acts. Unchecking it leaves the consumption field and the button
        ' caption as they are until LoadDefault runs.
        If chkVerbrauch.Checked = True Then
            txtVerbrauch.Visible = True
            txtVerbrauch.Text = "100"
            btnRechnen.Text = "Rechnen(V)"
        End If
    End Sub

    Public Sub LoadDefault()
        txtMaxLager.Text = "1000"
        txtMomentLager.Text = "100"
        lblDauer.Text = "1"
        lblDiffAusgabe.Text = "900"
        lblProdStd.Text = "0"
        lblTageAusg.Text = "0"
        lblStdAusg.Text = "0"
        lblMinAusg.Text = "0"
        txtTwelfHours.Text = "100"
        lblWarning.Text = ""
        lblWarningT.Text = ""
        ' Setting Checked to False raises CheckedChanged, but that handler does nothing for an
        ' unchecked box.
        chkVerbrauch.Checked = False
        chkVerbrauch.Visible = False
        txtVerbrauch.Visible = False
        txtVerbrauch.Text = "100"
        btnRechnen.Text = "Rechnen"
    End Sub

    Public Sub ResetVar()
        Dim LocalMaxStore As Integer = 1000
        Dim LocalMomentStore As Integer = 100
        Dim LocalProdPer12Hours As Integer = 100
        Dim LocalMissingRS As Integer = 900
        Dim LocalDayConsumption As Integer = 100
        Dim LocalProdPerHour As Single = 1.0
        Dim LocalDuration As Single = 1.0
        Dim LocalDaysInDuration As Single = 1.0
        Dim LocalHoursInDuration As Int16 = 0
        Dim LocalMinutesInDuration As Single = 0.0
        Dim LocalJE11 As Single = 0
    End Sub

End Class
