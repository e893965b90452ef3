' Declares an empty class with only a parameterless constructor.
Namespace Spire
    Friend Class License

        Public Sub New()
        End Sub

    End Class
End Namespace
