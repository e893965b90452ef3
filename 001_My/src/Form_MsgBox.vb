''' <summary>
''' A notification popup that plays an alert sound when it loads and closes on Enter or Escape, an
''' OK button or link click, a Button16 click, or a timer tick. When AutoCloseFlag is set before the
''' form loads, Load arms the timer so the popup closes itself after seven seconds. Every close runs
''' ReduceMemory and then disposes the form.
''' </summary>
Public Class Form_MsgBox
    ''' <summary>
    ''' Load reads this only once, so it must be set before the form is shown.
    ''' </summary>
    Public AutoCloseFlag As Boolean = False

    Private Sub Form_MsgBox_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ReduceMemory()
        Me.Dispose()
    End Sub

    Private Sub Form_MsgBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub Form_MsgBox_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load

        Label_Title.Parent = PictureBox_Title

        ' Background mode returns immediately, so loading continues while the sound plays.
        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)

        If AutoCloseFlag Then
            ' Stopping before changing the interval makes the seven-second countdown start fresh
            ' from load.
            Timer.Stop()
            Timer.Interval = 7000
            Timer.Start()
        End If
    End Sub

    Private Sub Timer_Tick(sender As Object, e As System.EventArgs) Handles Timer.Tick
        Me.Close()
    End Sub

    Private Sub PictureBox_Close_MouseUp(sender As Object, e As System.Windows.Forms.MouseEventArgs)
        Me.Close()
    End Sub

    Private Sub PictureBox_Icon_DoubleClick(sender As Object, e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub Ok_Button_MouseHover(sender As Object, e As EventArgs) Handles Ok_Button.MouseHover
        Ok_Button.Image = Resource_Messenger.확인_흐림
    End Sub

    Private Sub Ok_Button_MouseLeave(sender As Object, e As EventArgs) Handles Ok_Button.MouseLeave
        Ok_Button.Image = Resource_Messenger.확인
    End Sub

    Private Sub PictureBox_Ok_Click(sender As Object, e As EventArgs) Handles Ok_Button.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel_Ok_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Ok.LinkClicked
        ' Routes the link through the OK button's handler, so both close the form the same way.
        PictureBox_Ok_Click(sender, e)
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Me.Close()
    End Sub
End Class
