Namespace My
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            MainForm = Global.App.Updater.MainForm
        End Sub
    End Class
End Namespace
