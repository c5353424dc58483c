Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.DSO_Wartezeiten.frmBasis
        End Sub
    End Class
End Namespace
