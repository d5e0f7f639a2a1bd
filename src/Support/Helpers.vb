Namespace Support
    Friend Module Helpers
        Friend Function GetBasePath() As String
            Return Application.StartupPath
        End Function

        Friend Function ResolveFileName(fileName As String) As String
            ' Joins the UpdateServer app setting and the name with no separator between them, so
            ' the setting must supply any trailing slash.
            Return Configuration.ConfigurationManager.AppSettings("UpdateServer") & fileName
        End Function

        Friend Function CleanValue(value As String) As String
            Return value.Trim()
        End Function
    End Module
End Namespace
