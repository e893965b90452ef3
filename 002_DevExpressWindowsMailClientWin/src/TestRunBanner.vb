Imports System.Windows.Forms

''' <summary>
''' 시험모드 실행 시, 현재 열려 있는 모든 창의 제목줄에 "  [시험모드·저장안함]" 을 자동으로 덧붙이는 외관 안내기.
''' (Idle 이벤트로 동작 — 화면을 새로 열어도 제목에 표시가 붙음.)
''' </summary>
Friend Module TestRunBanner
    Private Const SUFFIX As String = "  [시험모드·저장안함]"

    ''' <summary>
    ''' Each call adds another Idle handler. The handler runs on every idle pass, so windows
    ''' opened later also get the suffix.
    ''' </summary>
    Public Sub Arm()
        AddHandler Application.Idle, AddressOf OnIdle
    End Sub

    Private Sub OnIdle(sender As Object, e As EventArgs)
        Try
            Dim forms = Application.OpenForms.Cast(Of Form).ToArray()
            For Each f In forms
                Try
                    If f Is Nothing OrElse f.IsDisposed Then Continue For
                    If f.Text = "" Then Continue For
                    ' Without this check the suffix would be appended again on every idle
                    ' pass. Windows with an empty title stay untitled.
                    If f.Text.EndsWith(SUFFIX) Then Continue For
                    f.Text &= SUFFIX
                Catch : End Try
            Next
        Catch
        End Try
    End Sub
End Module
