' Shows a short-lived dark notification strip with a check mark and a message near the bottom
' centre of a form's client area, then removes it after durationMs. The removal uses a Windows
' Forms timer, whose Tick runs on the UI thread.
Namespace Utils
Public Module EduToast
    Public Sub Show(host As Form, msg As String, Optional durationMs As Integer = 1500)
        If host Is Nothing OrElse host.IsDisposed Then Return
        Dim textW As Integer
        Using measureFont As New Font("맑은 고딕", 9.5F)
            textW = TextRenderer.MeasureText(msg, measureFont).Width
        End Using
        ' The width fits the measured text plus room for the check mark and padding, with a
        ' minimum of 280 px: text measuring 300 px gives 370, and the strip sits 90 px above the
        ' bottom of the client area.
        Dim w As Integer = Math.Max(280, textW + 70)
        Dim h As Integer = 44
        Dim ToastPanel As New Panel With {
            .Size = New Size(w, h),
            .BackColor = Color.FromArgb(50, 50, 55)
            }
        ToastPanel.Location = New Point((host.ClientSize.Width - w) \ 2, host.ClientSize.Height - 90)
        Dim chk As New Label With {
            .Text = Convert.ToChar(&H2713),
            .Font = New Font("맑은 고딕", 13.0F),
            .ForeColor = Color.FromArgb(100, 220, 130),
            .Size = New Size(32, h),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Location = New Point(8, 0)
        }
        Dim lbl As New Label With {
            .Text = msg,
            .Font = New Font("맑은 고딕", 9.5F),
            .ForeColor = Color.FromArgb(210, 215, 220),
            .Location = New Point(40, 0),
            .Size = New Size(w - 48, h),
            .TextAlign = ContentAlignment.MiddleLeft
            }
        ToastPanel.Controls.Add(chk)
        ToastPanel.Controls.Add(lbl)
        host.Controls.Add(ToastPanel)
        ToastPanel.BringToFront()

        ' Interval must be at least 1, so a durationMs of 0 or less throws here.
        Dim DismissTimer As New Timer With {.Interval = durationMs}
        AddHandler DismissTimer.Tick, Sub()
                                          ' The timer stops and disposes itself on its first tick;
                                          ' removal from the host is skipped if the host is
                                          ' already disposed, and any error during cleanup is
                                          ' ignored.
                                          DismissTimer.Stop() : DismissTimer.Dispose()
                                          Try
                                              If Not host.IsDisposed Then host.Controls.Remove(ToastPanel)
                                              ToastPanel.Dispose()
                                              chk.Font.Dispose() : lbl.Font.Dispose()
                                          Catch
                                          End Try
                                      End Sub
        DismissTimer.Start()
    End Sub
End Module
End Namespace
