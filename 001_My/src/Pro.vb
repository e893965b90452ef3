''' <summary>
''' A small popup window that closes itself on Enter or Escape, on a timer tick, on the OK button or
''' link, or on a mouse release over the close image. The close image and the OK button swap images
''' for their pressed, hovered and normal states. Holding the left button while moving over the
''' title label or title picture drags the window through ControlDrag. Closing calls ReduceMemory
''' and then disposes the form.
''' </summary>
Public Class Pro

	Public AutoCloseFlag As Boolean = True

	Private Sub Pro_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
		ReduceMemory()
		Me.Dispose()
	End Sub

	Private Sub Pro_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown

		If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Escape Then
			Me.Close()
		End If

	End Sub

	Private Sub Pro_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		' Making the label a child of the title picture lets a transparent label background show
		' the picture instead of the form.
		Label_Title.Parent = PictureBox_Title

	End Sub

	Private Sub Timer_Tick(sender As Object, e As EventArgs) Handles Timer.Tick

		' Closes on the first tick, so once the timer is enabled its interval sets how long the
		' popup stays open.
		Me.Close()

	End Sub


	Private Sub PictureBox_Close_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseDown

		PictureBox_Close.Image = My.Resources.Resource_Messenger.닫기3
       
	End Sub
	Private Sub PictureBox_Close_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseHover

		PictureBox_Close.Image = My.Resources.Resource_Messenger.닫기2
    
	End Sub
	Private Sub PictureBox_Close_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseLeave

		PictureBox_Close.Image = My.Resources.Resource_Messenger.닫기1
  
	End Sub
	Private Sub PictureBox_Close_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseUp

		PictureBox_Close.Image = My.Resources.Resource_Messenger.닫기1

		' The control keeps the mouse capture after MouseDown, so MouseUp arrives even off the
		' image; closing only inside its client area lets the user cancel by dragging away.
		If PictureBox_Close.ClientRectangle.Contains(e.Location) Then Me.Close()

	End Sub


	Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_Title.MouseMove

		' Only a held left button drags, so plain hovering over the title never moves the window.
		If e.Button = Windows.Forms.MouseButtons.Left Then
			ControlDrag(Me.Handle)
		End If

	End Sub
	Private Sub PictureBox_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.MouseMove

		If e.Button = Windows.Forms.MouseButtons.Left Then
			ControlDrag(Me.Handle)
		End If

	End Sub
	Private Sub PictureBox_Icon_DoubleClick(sender As Object, e As EventArgs)

		Me.Close()

	End Sub

	Private Sub Ok_Button_MouseHover(sender As Object, e As EventArgs) Handles Ok_Button.MouseHover

		Ok_Button.Image = My.Resources.Resource_Messenger.확인_흐림

	End Sub

	Private Sub Ok_Button_MouseLeave(sender As Object, e As EventArgs) Handles Ok_Button.MouseLeave

		Ok_Button.Image = My.Resources.Resource_Messenger.확인

	End Sub


	Private Sub PictureBox_Ok_Click(sender As Object, e As EventArgs) Handles Ok_Button.Click

		Me.Close()

	End Sub

	Private Sub LinkLabel_Ok_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel_Ok.LinkClicked

		' The link shares the OK button's handler, so both close the form the same way.
		PictureBox_Ok_Click(sender, e)

	End Sub

End Class
