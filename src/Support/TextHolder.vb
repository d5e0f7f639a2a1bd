' Wraps one string, which the constructor stores in an assembly-visible field.
Namespace Support
    Friend Class TextHolder
        Friend _text As String

        Public Sub New(value As String)
            _text = value
        End Sub
    End Class
End Namespace
