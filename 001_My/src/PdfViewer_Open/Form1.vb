' Gives four arrow buttons a three-state look by swapping each button's background image among
' resource bitmaps on click, hover and mouse-leave. The handlers only change images. They share no
' state and call nothing else, so each button shows whichever image its most recent event set.
Namespace PdfViewer_Open
Public Class Form1

    ''' <summary>
    ''' The pressed image stays until MouseLeave restores the normal one, since nothing resets it
    ''' when the click ends.
    ''' </summary>
    Private Sub LeftDayButton_Click(sender As Object, e As EventArgs) Handles LeftDayButton.Click
        LeftDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1_click
    End Sub

    ''' <summary>
    ''' MouseHover fires once the pointer has rested over the button, not as soon as it enters, so
    ''' the hover image appears after a short delay.
    ''' </summary>
    Private Sub LeftDayButton_MouseHover(sender As Object, e As EventArgs) Handles LeftDayButton.MouseHover
        LeftDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1_hover
    End Sub


    Private Sub LeftDayButton_MouseLeave(sender As Object, e As EventArgs) Handles LeftDayButton.MouseLeave
        LeftDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1
    End Sub
    Private Sub LeftWeekButton_Click(sender As Object, e As EventArgs) Handles LeftWeekButton.Click
        LeftWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowD_click
    End Sub

    Private Sub LeftWeekButton_MouseHover(sender As Object, e As EventArgs) Handles LeftWeekButton.MouseHover
        LeftWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowD_hover
    End Sub

    Private Sub LeftWeekButton_MouseLeave(sender As Object, e As EventArgs) Handles LeftWeekButton.MouseLeave
        LeftWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowD
    End Sub
    Private Sub RightWeekButton_Click(sender As Object, e As EventArgs) Handles RightWeekButton.Click
        RightWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowDR_click
    End Sub

    Private Sub RightWeekButton_MouseHover(sender As Object, e As EventArgs) Handles RightWeekButton.MouseHover
        RightWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowDR_hover
    End Sub

    Private Sub RightWeekButton_MouseLeave(sender As Object, e As EventArgs) Handles RightWeekButton.MouseLeave
        RightWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowDR
    End Sub

    Private Sub RightDayButton_Click(sender As Object, e As EventArgs) Handles RightDayButton.Click
        RightDayButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowR_click
    End Sub

    ''' <summary>
    ''' Hover and leave use the Arrow1R bitmaps while click uses ArrowR_click, unlike the other
    ''' three buttons, whose three images share one name stem.
    ''' </summary>
    Private Sub RightDayButton_MouseHover(sender As Object, e As EventArgs) Handles RightDayButton.MouseHover
        RightDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1R_hover
    End Sub

    Private Sub RightDayButton_MouseLeave(sender As Object, e As EventArgs) Handles RightDayButton.MouseLeave
        RightDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1R
    End Sub
End Class
End Namespace
