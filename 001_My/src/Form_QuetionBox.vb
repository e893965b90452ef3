''' <summary>
''' A yes/no confirmation dialog that plays a notification sound on load. The Ok button, its link
''' label, Enter or Space set Result to True and close the form; the Close button, the cancel link,
''' Escape or Button16 set it to False and close. Result starts False, so closing the form any other
''' way also reads as False.
''' </summary>
Public Class Form_QuetionBox

    ''' <summary>
    ''' A plain field, so it can still be read after FormClosed disposes the form.
    ''' </summary>
    Public Result As Boolean = False


    Private Sub Form_QuetionBox_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Call ReduceMemory()
    End Sub

    Private Sub Form_QuetionBox_FormClosed(ByVal sender As Object, ByVal e As FormClosedEventArgs) Handles Me.FormClosed
        Call MyBase.Dispose()
    End Sub


    Private Sub Form_QuetionBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Enter and Space both confirm and Escape cancels; every other key is ignored and leaves
        ' the form open.
        If e.KeyCode = Keys.Return Then
            Result = True
            Me.Close()
        ElseIf e.KeyCode = Keys.Space Then
            Result = True
            Me.Close()
        ElseIf e.KeyCode = Keys.Escape Then
            Result = False
            Me.Close()
        End If
    End Sub


    Private Sub Form_QuetionBox_Load(sender As Object, e As EventArgs) Handles Me.Load
        '생성시 실행 코드()
        Label_Title.Parent = Me.PictureBox_Title
        ' The regions come from the images present at load; the hover handlers swap images later
        ' but keep these regions.
        Ok_Button.Region = GetRegion(Ok_Button.Image, False)
        Close_Button.Region = GetRegion(Close_Button.Image, False)

        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)
    End Sub

    Private Sub PictureBox_Ok_Click(sender As Object, e As EventArgs) Handles Ok_Button.Click
        Result = True
        Me.Close()
    End Sub

    Private Sub PictureBox_Cancel_Click(sender As Object, e As EventArgs) Handles Close_Button.Click
        Result = False
        Me.Close()
    End Sub

    Private Sub Ok_Button_MouseHover(sender As Object, e As EventArgs) Handles Ok_Button.MouseHover
        ' MouseHover fires only once the pointer rests on the button; MouseLeave restores the
        ' normal image.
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
        ' Delegates to the button handler so both routes set Result the same way.
        Call PictureBox_Ok_Click(sender, e)
    End Sub

    Private Sub LinkLabel_Cancel_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Cancel.LinkClicked
        Call PictureBox_Cancel_Click(sender, e)
    End Sub

    Private Sub PictureBox_Icon_DoubleClick(sender As Object, e As EventArgs)
        Result = False
        Me.Close()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Result = False
        Me.Close()
    End Sub
End Class
