Imports System.Runtime.InteropServices
Namespace Utils
''' <summary>
''' 드래그로 창 옮기기 — 창에 테두리/캡션이 없어도
''' 정해둔 영역(잡을것)을 마우스로 잡고 끌면 창이 따라 움직인다.
'''   DragMove.잡고끌기(Me, lblTitle, pnlHead)
''' </summary>
Public Module DragMove
    <DllImport("user32.dll")> Private Function SendMessage(hWnd As IntPtr, msg As Integer,
                                                           wParam As IntPtr, lParam As IntPtr) As IntPtr
    End Function
    <DllImport("user32.dll")> Private Function ReleaseCapture() As Boolean
    End Function
    Private Const WM_NCLBUTTONDOWN As Integer = &HA1
    Private Const HTCAPTION As Integer = 2
    ''' <param name="창">끌고 가게 할 창(Form) — 보통 Me.</param>
    ''' <param name="잡을것">마우스로 잡았을 때 끌려야 하는 컨트롤들(레이블, 패널 등).</param>
    Public Sub 잡고끌기(창 As Form, ParamArray 잡을것 As Control())
        If 창 Is Nothing OrElse 잡을것 Is Nothing Then Return
        For Each ct As Control In 잡을것
            If ct Is Nothing Then Continue For
            AddHandler ct.MouseDown, Sub(sender, e)
                                         If e.Button <> MouseButtons.Left Then Return
                                         Try
                                             ' The control under the mouse holds the capture after
                                             ' MouseDown. It must be released first, or the window
                                             ' will not take over the drag.
                                             ReleaseCapture()
                                             ' Windows treats this as a press on the title bar and
                                             ' runs its own move loop until the button is
                                             ' released.
                                             SendMessage(창.Handle, WM_NCLBUTTONDOWN, New IntPtr(HTCAPTION), IntPtr.Zero)
                                         Catch
                                         End Try
                                     End Sub
            ' The cursor is only a visual cue, and a failure here does not stop the drag from
            ' working.
            Try : ct.Cursor = Cursors.SizeAll : Catch : End Try
        Next
    End Sub
End Module
End Namespace
