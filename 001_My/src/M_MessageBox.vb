''' <summary>
''' A popup notice form that plays a notification sound when it loads and, if AutoCloseFlag is True,
''' closes itself after 7 seconds through Timer. It can also be closed with Enter, Space or Escape,
''' with the OK button or link, or by releasing the mouse over the close image. Every close path
''' goes through FormClosing, which calls Module_Main.ReduceMemory and then disposes the form. The
''' close and OK images are swapped on hover, press and leave to show button states.
''' </summary>
Public Class M_MessageBox
  ''' <summary>
  ''' Only read in Load, so it must be set before the form is shown; changing it later neither
  ''' starts nor stops the timer.
  ''' </summary>
  Public AutoCloseFlag As Boolean = True
  Private Sub M_MessageBox_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
    Module_Main.ReduceMemory()
    Dispose()
  End Sub

  Private Sub M_MessageBox_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    If e.KeyCode = Keys.Enter Or e.KeyCode = Keys.Space Or e.KeyCode = Keys.Escape Then
      Close()
    End If
  End Sub

  Private Sub M_MessageBox_Load(sender As Object, e As System.EventArgs) Handles Me.Load

    ' Parenting the label to the title picture box lets it draw over the title image, and its
    ' location becomes relative to that box.
    Label_Title.Parent = PictureBox_Title
    My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)

    If AutoCloseFlag = True Then
      ' Stopping first restarts the countdown from the full 7000 ms, even if the timer was already
      ' running.
      Timer.Stop()
      Timer.Interval = 7000
      Timer.Start()
    End If

  End Sub

  Private Sub Timer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer.Tick
    ' The first tick closes the form, so the popup closes once rather than repeatedly.
    Close()
  End Sub

  Private Sub PictureBox_Close_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseDown
    ' Close images follow one scheme: 닫기1 is normal, 닫기2 is hovered and 닫기3 is pressed.
    PictureBox_Close.Image = Resource_Messenger.닫기3
  End Sub

  Private Sub PictureBox_Close_MouseHover(sender As Object, e As System.EventArgs) Handles PictureBox_Close.MouseHover
    PictureBox_Close.Image = Resource_Messenger.닫기2
  End Sub

  Private Sub PictureBox_Close_MouseLeave(sender As Object, e As System.EventArgs) Handles PictureBox_Close.MouseLeave
    PictureBox_Close.Image = Resource_Messenger.닫기1
  End Sub

  Private Sub PictureBox_Close_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseUp
    ' The image is restored to normal before closing.
    PictureBox_Close.Image = Resource_Messenger.닫기1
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
    ' The link shares the OK button's close behaviour.
    Call PictureBox_Ok_Click(sender, e)
  End Sub

  Private Sub PictureBox_Close_Click(sender As Object, e As EventArgs) Handles PictureBox_Close.Click

  End Sub

  Private Sub Description_Label2_Click(sender As Object, e As EventArgs) Handles Description_Label2.Click

  End Sub
End Class
