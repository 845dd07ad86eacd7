' Declares an empty public constructor for the partial My.MyApplication class.
Namespace My
    Partial Friend Class MyApplication

        Public Sub New()
        End Sub
    End Class
End Namespace
