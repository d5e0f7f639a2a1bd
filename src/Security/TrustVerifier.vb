' Declares an empty class whose only member is a public parameterless constructor.
Namespace Security
    Friend Class TrustVerifier
        Public Sub New()
        End Sub
    End Class
End Namespace
