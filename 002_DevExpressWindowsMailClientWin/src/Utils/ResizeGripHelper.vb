Namespace Utils
''' <summary>
''' 창 크기조절 손잡이 — 테두리 없는 창의 바닥 패널 우하단에 사선 점 손잡이를 달고,
''' 잡고 끌면 창의 오른쪽·아래 경계가 따라 움직인다.
'''   ResizeGripHelper.AddResizeGrip(Me, footerPanel)
''' </summary>
Public Module ResizeGripHelper
    ''' <summary>
    ''' Grip edge length in pixels; the dot pattern painted below fits inside the top-left 12 of
    ''' them.
    ''' </summary>
    Private Const GripSize As Integer = 15

    Public Sub AddResizeGrip(창 As Form, 바닥 As Control)
        If 창 Is Nothing OrElse 바닥 Is Nothing Then Return
        Dim grip As New Panel() With {
            .Size = New Size(GripSize, GripSize), .Cursor = Cursors.SizeNWSE,
            .BackColor = 바닥.BackColor, .Anchor = AnchorStyles.Bottom Or AnchorStyles.Right}
        ' The grip starts in the footer's bottom-right corner, and the Bottom|Right anchor keeps
        ' it there as the footer resizes.
        grip.Location = New Point(바닥.ClientSize.Width - GripSize, 바닥.ClientSize.Height - GripSize)
        ' Both handlers capture startMouse and startSize: MouseDown sets them and MouseMove reads
        ' them.
        Dim startMouse As Point
        Dim startSize As Size
        AddHandler grip.Paint, Sub(s, e)
                                   Using br As New SolidBrush(Color.FromArgb(120, 132, 150))
                                       ' 3·2·1 개의 점으로 우하단 삼각형
                                       For row = 0 To 2
                                           For col = 0 To 2 - row
                                               ' Row 0 draws dots at x 10, 6 and 2, row 1 at 10 and
                                               ' 6, and row 2 at 10. With y at 10, 6 and 2, this
                                               ' gives a triangle pointing to the bottom-right.
                                               e.Graphics.FillRectangle(br, 10 - col * 4, 10 - row * 4, 2, 2)
                                           Next
                                       Next
                                   End Using
                               End Sub
        AddHandler grip.MouseDown, Sub(s, e)
                                       If e.Button <> MouseButtons.Left Then Return
                                       ' A maximized window is restored first, so startSize is the
                                       ' normal size that the drag then changes.
                                       If 창.WindowState = FormWindowState.Maximized Then 창.WindowState = FormWindowState.Normal
                                       startMouse = Control.MousePosition
                                       startSize = 창.Size
                                   End Sub
        AddHandler grip.MouseMove, Sub(s, e)
                                       ' Screen coordinates are used, so the delta does not shift
                                       ' as the grip moves with the window.
                                       If (Control.MouseButtons And MouseButtons.Left) = 0 Then Return
                                       ' Each axis is clamped to MinimumSize. For example,
                                       ' starting at 800×600 and moving 50 right and 30 up gives
                                       ' 850×570.
                                       Dim p = Control.MousePosition
                                       창.Size = New Size(Math.Max(창.MinimumSize.Width, startSize.Width + p.X - startMouse.X),
                                                         Math.Max(창.MinimumSize.Height, startSize.Height + p.Y - startMouse.Y))
                                   End Sub
        바닥.Controls.Add(grip)
        ' Keeps the grip drawn above the footer's other children.
        grip.BringToFront()
    End Sub
End Module
End Namespace
