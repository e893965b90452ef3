''' <summary>
''' Gives the form's arrow, menu, setting and screen-size buttons visual feedback by swapping each
''' control's BackgroundImage among bitmaps from the Resource_Messenger resources as the mouse moves
''' over or presses it. The handlers share no state, so a control shows whatever image its most
''' recently run handler assigned. The four arrow buttons cycle through three images: hover, pressed
''' on MouseDown, and resting on MouseLeave. The menu, setting and screen-size buttons switch only
''' between a hover image and their resting image. None of these handlers navigates or resizes
''' anything; they change appearance only.
''' </summary>
Public Class Form3
    ''' <summary>
    ''' Does nothing on Load, so each button starts with whatever image it already had before the
    ''' form appeared.
    ''' </summary>
    Private Sub Form3_Load(sender As Object, e As EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Panel_Ttile_Paint(sender As Object, e As PaintEventArgs)

    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' No MouseUp handler resets this image, so the pressed image stays after release until a later
    ''' MouseHover or MouseLeave replaces it.
    ''' </summary>
    Private Sub LeftDayButton_MouseDown(sender As Object, e As EventArgs) Handles LeftDayButton.MouseDown
        LeftDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1_click
    End Sub

    ''' <summary>
    ''' MouseHover is raised only after the pointer rests briefly over the control, so the hover
    ''' image appears after a short pause rather than the moment the pointer enters.
    ''' </summary>
    Private Sub LeftDayButton_MouseHover(sender As Object, e As EventArgs) Handles LeftDayButton.MouseHover
        LeftDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1_hover
    End Sub


    ''' <summary>
    ''' Returns the button to its resting image from either the hover or the pressed state.
    ''' </summary>
    Private Sub LeftDayButton_MouseLeave(sender As Object, e As EventArgs) Handles LeftDayButton.MouseLeave
        LeftDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1
    End Sub
    ''' <summary>
    ''' The week arrows repeat the day arrows' three-image pattern with their own bitmaps.
    ''' </summary>
    Private Sub LeftWeekButton_MouseDown(sender As Object, e As EventArgs) Handles LeftWeekButton.MouseDown
        LeftWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowD_click
    End Sub
    Private Sub LeftWeekButton_MouseHover(sender As Object, e As EventArgs) Handles LeftWeekButton.MouseHover
        LeftWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowD_hover
    End Sub
    Private Sub LeftWeekButton_MouseLeave(sender As Object, e As EventArgs) Handles LeftWeekButton.MouseLeave
        LeftWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowD
    End Sub


    Private Sub RightWeekButton_MouseDown(sender As Object, e As EventArgs) Handles RightWeekButton.MouseDown
        RightWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowDR_click
    End Sub
    Private Sub RightWeekButton_MouseHover(sender As Object, e As EventArgs) Handles RightWeekButton.MouseHover
        RightWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowDR_hover
    End Sub
    Private Sub RightWeekButton_MouseLeave(sender As Object, e As EventArgs) Handles RightWeekButton.MouseLeave
        RightWeekButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowDR
    End Sub


    Private Sub RightDayButton_MouseDown(sender As Object, e As EventArgs) Handles RightDayButton.MouseDown
        RightDayButton.BackgroundImage = My.Resources.Resource_Messenger.ArrowR_click
    End Sub

    ''' <summary>
    ''' This button's hover and resting images come from the Arrow1R set, while its pressed image
    ''' comes from ArrowR_click.
    ''' </summary>
    Private Sub RightDayButton_MouseHover(sender As Object, e As EventArgs) Handles RightDayButton.MouseHover
        RightDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1R_hover
    End Sub
    Private Sub RightDayButton_MouseLeave(sender As Object, e As EventArgs) Handles RightDayButton.MouseLeave
        RightDayButton.BackgroundImage = My.Resources.Resource_Messenger.Arrow1R
    End Sub

    ''' <summary>
    ''' The menu and setting buttons have no MouseDown handler, so pressing them leaves their hover
    ''' image in place.
    ''' </summary>
    Private Sub MenuButton_MouseHover(sender As Object, e As EventArgs) Handles MenuButton.MouseHover
        MenuButton.BackgroundImage = My.Resources.Resource_Messenger.MenuHover
    End Sub

    Private Sub SettingButton_MouseHover(sender As Object, e As EventArgs) Handles SettingButton.MouseHover
        SettingButton.BackgroundImage = My.Resources.Resource_Messenger.SettingHover
    End Sub
    Private Sub MenuButton_MouseLeave(sender As Object, e As EventArgs) Handles MenuButton.MouseLeave
        MenuButton.BackgroundImage = My.Resources.Resource_Messenger.Menu
    End Sub

    Private Sub SettingButton_MouseLeave(sender As Object, e As EventArgs) Handles SettingButton.MouseLeave
        SettingButton.BackgroundImage = My.Resources.Resource_Messenger.setting
    End Sub

    ''' <summary>
    ''' The screen-size buttons use their "Click" bitmaps as the hover image, and pressing them
    ''' changes nothing.
    ''' </summary>
    Private Sub SmallScreen_MouseHover(sender As Object, e As EventArgs) Handles SmallScreen.MouseHover
        SmallScreen.BackgroundImage = My.Resources.Resource_Messenger.SmallClick
    End Sub
    Private Sub SmallScreen_MouseLeave(sender As Object, e As EventArgs) Handles SmallScreen.MouseLeave
        SmallScreen.BackgroundImage = My.Resources.Resource_Messenger.Small
    End Sub

    Private Sub MiddleScreen_MouseHover(sender As Object, e As EventArgs) Handles MiddleScreen.MouseHover
        MiddleScreen.BackgroundImage = My.Resources.Resource_Messenger.MiddleClick
    End Sub
    Private Sub MiddleScreen_MouseLeave(sender As Object, e As EventArgs) Handles MiddleScreen.MouseLeave
        MiddleScreen.BackgroundImage = My.Resources.Resource_Messenger.Middle
    End Sub

    Private Sub BigScreen_MouseHover(sender As Object, e As EventArgs) Handles BigScreen.MouseHover
        BigScreen.BackgroundImage = My.Resources.Resource_Messenger.BigClick
    End Sub

    ''' <summary>
    ''' Each screen-size button goes back to its plain image on leave, regardless of how long the
    ''' pointer stayed over it.
    ''' </summary>
    Private Sub BigScreen_MouseLeave(sender As Object, e As EventArgs) Handles BigScreen.MouseLeave
        BigScreen.BackgroundImage = My.Resources.Resource_Messenger.Big
    End Sub


End Class
