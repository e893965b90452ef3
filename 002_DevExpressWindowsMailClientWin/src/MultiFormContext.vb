Imports System.Windows.Forms

Friend Class MultiFormContext
    Inherits ApplicationContext

    Public Sub New()
        ' no initial forms here
    End Sub

    Public Sub Track(f As Form)
        If f Is Nothing Then Return
        ' Untracked forms never run this check, so closing only untracked forms leaves the
        ' message loop running.
        AddHandler f.FormClosed, AddressOf OnAnyFormClosed
    End Sub

    Private Sub OnAnyFormClosed(sender As Object, e As FormClosedEventArgs)
        ' Exit only after the very last form is closed
        If Application.OpenForms Is Nothing OrElse Application.OpenForms.Count = 0 Then
            ExitThread()
        End If
    End Sub
End Class
