Namespace My

    Partial Friend Class MyApplication

        Public Sub New()
            SaveMySettingsOnExit = True
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            MainForm = New Global.J2I.MainForm
        End Sub
    End Class
End Namespace
