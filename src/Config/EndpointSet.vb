' Groups six URL strings in a nested class with a public empty constructor; the outer class has
' only a private constructor, so it cannot be created from outside itself.
Namespace Config
    Friend Class EndpointSet
        Private Sub New()
        End Sub

        Public Class Urls
            Friend _primaryUrl As String
            Friend _secondaryUrl As String
            Friend _manifestUrl As String
            Friend _downloadUrl As String
            Friend _websiteUrl As String
            Friend _supportUrl As String

            Public Sub New()
            End Sub
        End Class
    End Class
End Namespace
