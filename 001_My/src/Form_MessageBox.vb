''' <summary>
''' A notification dialog that plays an alert sound on load and, when AutoCloseFlag is set, closes
''' itself after a seven-second timer. Enter, Escape, the OK button, its link label and Button16
''' also close it; closing frees memory and disposes the form.
''' </summary>
Public Class Form_MessageBox
    ''' <summary>
    ''' Read only in Load, so set it before showing the form.
    ''' </summary>
    Public AutoCloseFlag As Boolean = True

    Private Sub Form_MessageBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        Call ReduceMemory()
        Me.Dispose()
    End Sub

    Private Sub Form_MessageBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub Form_MessageBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Makes the label a child of the title image so it draws over it.
        Label_Title.Parent = PictureBox_Title

        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)

        If AutoCloseFlag Then
            ' Stopping first restarts any running countdown from zero.
            Timer.Stop()
            Timer.Interval = 7000
            Timer.Start()
        End If
    End Sub

    Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick
        Me.Close()
    End Sub

    Private Sub PictureBox_Close_MouseUp(sender As Object, e As MouseEventArgs)
        Me.Close()
    End Sub

    Private Sub PictureBox_Icon_DoubleClick(sender As Object, e As EventArgs)
        Me.Close()
    End Sub

    Private Sub Ok_Button_MouseHover(sender As Object, e As EventArgs) Handles Ok_Button.MouseHover
        ' Shows the dimmed image while hovered; MouseLeave restores the normal one.
        Ok_Button.Image = Resource_Messenger.확인_흐림
    End Sub

    Private Sub Ok_Button_MouseLeave(sender As Object, e As EventArgs) Handles Ok_Button.MouseLeave
        Ok_Button.Image = Resource_Messenger.확인
    End Sub

    Private Sub PictureBox_Ok_Click(sender As Object, e As EventArgs) Handles Ok_Button.Click
        Me.Close()
    End Sub

    Private Sub LinkLabel_Ok_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Ok.LinkClicked
        ' Routes through the OK click handler.
        PictureBox_Ok_Click(sender, e)
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Me.Close()
    End Sub
End Class
