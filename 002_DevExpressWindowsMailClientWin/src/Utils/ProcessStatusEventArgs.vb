' Event argument carrying one status text, fixed when the object is constructed.
Namespace Utils
Public Class ProcessStatusEventArgs
    Inherits EventArgs
    Private _Status As String
    Public Sub New(status As String)
        Me.Status = status
    End Sub
    Public Property Status() As String
        Get
            Return _Status
        End Get
        Private Set(value As String)
            _Status = value
        End Set
    End Property
End Class
End Namespace
