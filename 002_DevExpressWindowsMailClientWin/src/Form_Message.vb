''' <summary>
''' A pop-up message window that plays a notification sound on load and closes on Enter, Escape, its
''' button or, while AutoClose stays True, a timer; left-dragging its title label or panel passes
''' the window handle to xDrag, and closing also disposes the form.
''' </summary>
Public Class Form_Message
    ''' <summary>
    ''' Read only once, in Load, so it must be set before the form is shown to stop the timer.
    ''' </summary>
    Public AutoClose As Boolean = True

    Private Sub Form_Message_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Me.Dispose()
    End Sub

    Private Sub Form_Message_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub Form_Message_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Icon = Resource_UI.alsania_아이콘
        My.Computer.Audio.Play(Resource_UI.효과음_알림, AudioPlayMode.Background)

        If AutoClose = True Then
            ' 7000 ms means the Tick handler closes the form seven seconds after loading.
            AutoCloseTimer.Interval = 7000
            AutoCloseTimer.Start()
        End If
        ApplyRound(8, Button5)
        CenterUtil.CenterToMain(Me)
    End Sub

    Private Sub AutoCloseTimer_Tick(sender As Object, e As EventArgs) Handles AutoCloseTimer.Tick
        Me.Close()
    End Sub

    Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_Title.MouseMove
        ' Only left-button moves go to xDrag; the title panel's handler repeats this so both areas
        ' act the same.
        If e.Button = Windows.Forms.MouseButtons.Left Then xDrag(Handle)
    End Sub

    Private Sub Panel_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then xDrag(Handle)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Me.Close()
    End Sub
End Class
