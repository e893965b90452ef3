Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Forms

Friend Class CurriculumDualAppContext
    Inherits ApplicationContext

    ''' <summary>
    ''' Only forms already in OpenInstances when this context is built get the close handler.
    ''' The array copy keeps the loop valid if the list changes.
    ''' </summary>
    Public Sub New()
        ' 최초 한 번: 이미 열려 있던 교육과정 폼에 종료 감지 등록
        For Each f In EduCurriculumEditForm.OpenInstances.ToArray()
            AddHandler f.FormClosed, AddressOf OnAnyClosed
        Next
    End Sub

    Private Sub OnAnyClosed(sender As Object, e As FormClosedEventArgs)
        ' 아직 "살아있는" 교육과정 폼이 있나?
        Dim alive = EduCurriculumEditForm.OpenInstances _
        .Where(Function(x) x IsNot Nothing AndAlso Not x.IsDisposed).Count()
        ' Null and disposed entries are not counted, so a form left in the list after disposal
        ' does not keep the program open.
        If alive = 0 Then
            ' 정말로 마지막 창이 닫힌 순간만 종료
            Me.ExitThread()
        End If

    End Sub
End Class
