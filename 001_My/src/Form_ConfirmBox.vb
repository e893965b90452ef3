''' <summary>
''' Records a yes/no choice in Result and closes the form, so callers read Result once the form has
''' closed. The OK button, its link label, Enter and Space set it True; the cancel button, its link
''' label, Escape and Button16 set it False. On load, the title label is moved onto the title
''' picture, the two image buttons get regions built from their images, and a notification sound
''' plays in the background.
''' </summary>
Public Class Form_ConfirmBox

    ''' <summary>
    ''' Starts False, so closing the form without any of these handlers, such as through the
    ''' window's close box, reads as a cancel.
    ''' </summary>
    Public Result As Boolean = False

    Private Sub Form_ConfirmBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing

        ReduceMemory()
    End Sub

    Private Sub Form_ConfirmBox_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        ' The form disposes itself as soon as it closes; Result is a plain field, so it can still
        ' be read afterwards.
        MyBase.Dispose()
    End Sub

    Private Sub Form_ConfirmBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter and Space both confirm, Escape cancels, and any other key is ignored.
        If e.KeyCode = Keys.Enter Then
            Result = True
            Close()
        ElseIf e.KeyCode = Keys.Space Then
            Result = True
            Close()
        ElseIf e.KeyCode = Keys.Escape Then
            Result = False
            Close()
        End If


    End Sub

    Private Sub Form_ConfirmBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '로고와 타이틀이동
        Label_Title.Parent = PictureBox_Title

        '백그라운드 이미지 범위 확장
        Ok_Button.Region = GetRegion(Ok_Button.Image, False)
        Close_Button.Region = GetRegion(Close_Button.Image, False)

        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)
    End Sub
    Private Sub PictureBox_Ok_Click(sender As Object, e As EventArgs) Handles Ok_Button.Click

        Result = True

        Close()


    End Sub

    Private Sub PictureBox_Cancel_Click(sender As Object, e As EventArgs) Handles Close_Button.Click

        Result = False

        Close()
    End Sub

    Private Sub Ok_Button_MouseHover(sender As Object, e As EventArgs) Handles Ok_Button.MouseHover
        ' Hovering swaps in the dimmed image and MouseLeave restores the normal one; the cancel
        ' button follows the same pattern.
        Ok_Button.Image = Resource_Messenger.확인_흐림
    End Sub

    Private Sub Ok_Button_MouseLeave(sender As Object, e As EventArgs) Handles Ok_Button.MouseLeave
        Ok_Button.Image = Resource_Messenger.확인
    End Sub
    Private Sub Close_Button_MouseHover(sender As Object, e As EventArgs) Handles Close_Button.MouseHover
        Close_Button.Image = Resource_Messenger.취소_흐림
    End Sub

    Private Sub Close_Button_MouseLeave(sender As Object, e As EventArgs) Handles Close_Button.MouseLeave
        Close_Button.Image = Resource_Messenger.취소
    End Sub

    Private Sub LinkLabel_Ok_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Ok.LinkClicked

        ' Both link labels reuse the picture-box handlers, so each route sets Result the same way.
        PictureBox_Ok_Click(sender, e)

    End Sub

    Private Sub LinkLabel_Cancel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Cancel.LinkClicked

        PictureBox_Cancel_Click(sender, e)
    End Sub

    Private Sub PictureBox_Icon_DoubleClick(sender As Object, e As EventArgs)
        Result = False

        Close()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Result = False

        Close()
    End Sub
End Class
