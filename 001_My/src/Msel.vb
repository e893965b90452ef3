''' <summary>
''' Lets the user pick how to continue: two buttons set the shared flag 가정통신파일열기 to True or False,
''' then show and raise Form_1Start and hide this window, while a label opens Mpass1 as a modal
''' dialog and shows this window again once it returns. A picture box works as a close button whose
''' image follows press, hover and leave, and a left-button drag on the title area moves the whole
''' window through ControlDrag.
''' </summary>
Public Class Msel

#Region " >>>>>>>>>> Initialize <<<<<<<<<<"
    Public AutoCloseFlag As Boolean = True
#End Region

#Region " >>>>>>>>>> Form Event <<<<<<<<<<"

    Private Sub Msel_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ReduceMemory()
        Me.Dispose()
    End Sub

    Private Sub Msel_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        If e.KeyCode = Windows.Forms.Keys.Enter Then
        ElseIf e.KeyCode = Windows.Forms.Keys.Escape Then
        End If

    End Sub

    Private Sub Msel_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Making the label a child of the title picture box places it on top of that image, in the
        ' box's own coordinates; both controls have drag handlers, so a drag started on either one
        ' moves the form.
        Label_Title.Parent = PictureBox_Title
    End Sub

    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs)
    End Sub

#End Region


#Region " >>>>>>>>>> Mouse Event <<<<<<<<<<"

#Region " ---------- 종료 버튼 ---------- "

    Private Sub PictureBox_Close_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseDown
        ' Pressed image; MouseUp and MouseLeave put the normal image 닫기1 back.
        PictureBox_Close.Image = Resource_Messenger.닫기3
    End Sub

    Private Sub PictureBox_Close_MouseHover(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Close.MouseHover
        PictureBox_Close.Image = Resource_Messenger.닫기2
    End Sub

    Private Sub PictureBox_Close_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Close.MouseLeave
        PictureBox_Close.Image = Resource_Messenger.닫기1
    End Sub

    Private Sub PictureBox_Close_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Close.MouseUp
        PictureBox_Close.Image = Resource_Messenger.닫기1
        ' e.Location and ClientRectangle both use the picture box's coordinates, so the form
        ' closes only when the button is released over the box; pressing and then moving off
        ' before release leaves it open.
        If PictureBox_Close.ClientRectangle.Contains(e.Location) Then
            Me.Close()
        End If
    End Sub

#End Region

#Region " ---------- 드래그 ---------- "

    Private Sub Label_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Label_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The form's handle is passed rather than the label's, so the whole window moves, and
            ' only while the left button is held.
            ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub PictureBox_Title_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

#End Region

#Region " ---------- 창아이콘 ---------- "

    Private Sub PictureBox_Icon_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.Close()
    End Sub

    Private Sub PictureBox_Close_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox_Close.Click
        Me.Close()
    End Sub

#End Region

#End Region

    ''' <summary>
    ''' The flag is set before Form_1Start is shown; Button2 does the same with False. This window
    ''' is hidden rather than closed, so it stays in memory.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        가정통신파일열기 = True
        Form_1Start.Show()
        Form_1Start.BringToFront()
        Me.Visible = False
    End Sub
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        가정통신파일열기 = False
        Form_1Start.Show()
        Form_1Start.BringToFront()
        Me.Visible = False
    End Sub
    Private Sub Label1_Click(sender As Object, e As EventArgs) Handles Label1.Click
        Me.Visible = False
        ' ShowDialog blocks until Mpass1 is dismissed, and this form is its owner, so the window
        ' becomes visible again only after that dialog returns.
        Mpass1.ShowDialog(Me)
        Me.Visible = True
    End Sub
End Class
