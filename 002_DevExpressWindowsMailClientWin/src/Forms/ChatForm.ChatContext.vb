Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    '' 환경설정 창(ShowSettingsMenu)을 만드는 동안 쓰는 상태와 그 창의 동작.
    Friend NotInheritable Class ChatContext
        ''' <summary>
        ''' The form that owns the settings popup; the theme toggle, font index, preferences and
        ''' inbox calls go through it.
        ''' </summary>
        Public Owner As ChatForm
        Public IsDark As Boolean
        Public LabelColor As Color
        Public TextColor As Color
        Public BackgroundColor As Color
        ''' <summary>
        ''' The settings window that labels and toggles are added to.
        ''' </summary>
        Public Popup As Form
        ''' <summary>
        ''' Running y position of the next row. AddLabel advances it by 26 and AddPrefRow by 40, so
        ''' rows must be added top to bottom in the order they appear.
        ''' </summary>
        Public YOffset As Integer
        ''' <summary>
        ''' Builds a switch from (preference name, default, x, y, background); its signature matches
        ''' AddPrefToggle, which AddPrefRow calls through it.
        ''' </summary>
        Public PanelFactory As Func(Of String, Boolean, Integer, Integer, Color, Panel)
        Public FirstPanel As Panel
        Public SecondPanel As Panel
        Public ThemeTogglePanel As Panel
        Public CloseAction As UiCallback
        Public FontButtons As Button()
        Public RefreshAction As Action
        Public DeleteButton As Button

        ''' <summary>
        ''' Only the owner, the colors, the popup and the y offset are copied. Panels, buttons and
        ''' actions start as Nothing and must be assigned before the handlers that use them can run.
        ''' </summary>
        Public Sub New(other As ChatContext)
            If other IsNot Nothing Then
                Owner = other.Owner : IsDark = other.IsDark : LabelColor = other.LabelColor : TextColor = other.TextColor
                BackgroundColor = other.BackgroundColor : Popup = other.Popup : YOffset = other.YOffset
            End If
        End Sub

        Friend Sub PaintBorder(sender As Object, e As PaintEventArgs)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using p As New Pen(If(IsDark, Color.FromArgb(70, 82, 106), Color.FromArgb(200, 208, 220)))
                ' The border rectangle is one pixel smaller than the popup, so the right and
                ' bottom edges of the rounded path (radius 14) are drawn inside the window.
                e.Graphics.DrawPath(p, RoundedPath(New Rectangle(0, 0, Popup.Width - 1, Popup.Height - 1), 14))
            End Using
        End Sub

        Friend Sub OnPopupKeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Escape Then Popup.Close()
        End Sub

        ''' <summary>구역 제목 한 줄.</summary>
        Friend Sub AddLabel(text As String)
            ' The title is placed 4 pixels above the current offset.
            Popup.Controls.Add(New Label With {.Text = text, .AutoSize = False, .Location = New Point(28, YOffset - 4), .Size = New Size(388, 20),
                                               .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = TextColor, .BackColor = Color.Transparent})
            YOffset += 26
        End Sub

        ''' <summary>설정 스위치(50×28) — 저장된 값으로 켜고, 누르면 뒤집어 저장한다. Tag 에 뒤집기 동작.</summary>
        Friend Function AddPrefToggle(prefName As String, defaultOn As Boolean, x As Integer, y As Integer, back As Color) As Panel
            Dim pnl As New Panel With {.Size = New Size(50, 28), .Location = New Point(x, y), .Cursor = Cursors.Hand,
                                       .BackColor = If(back.IsEmpty, Color.Transparent, back)}
            ' The switch starts from the saved preference, or from defaultOn when no value is
            ' saved.
            Dim st As New PreferenceToggleState With {.IsOn = Owner.GetChatPref(prefName, defaultOn), .PrefName = prefName, .TogglePanel = pnl, .Owner = Me}
            st.OnChanged = AddressOf st.Toggle
            ' The Tag holds the same toggle action, so a click on the row label can flip the
            ' switch through PanelClickHandler.InvokeTagAction.
            pnl.Tag = New Action(AddressOf st.Toggle)
            AddHandler pnl.Paint, AddressOf st.PaintSwitch
            AddHandler pnl.Click, AddressOf st.HandleClick
            Popup.Controls.Add(pnl)
            Return pnl
        End Function

        ''' <summary>알림 한 줄: 이름, 화면 알림 스위치, (있으면) 소리 스위치.</summary>
        Friend Sub AddPrefRow(label As String, notifyPref As String, notifyDefault As Boolean, soundPref As String)
            Popup.Controls.Add(New Label With {.Text = label, .AutoSize = False, .Location = New Point(38, YOffset), .Size = New Size(240, 30),
                                               .Font = New Font("맑은 고딕", 10.0F), .ForeColor = LabelColor, .BackColor = BackgroundColor, .TextAlign = ContentAlignment.MiddleLeft})
            ' The notification switch goes at x=296 and the optional sound switch at x=360, both 1
            ' pixel below the row top. The sound switch always starts off by default and is added
            ' only when a preference name is given.
            PanelFactory.Invoke(notifyPref, notifyDefault, 296, YOffset + 1, BackgroundColor)
            If soundPref <> "" Then PanelFactory.Invoke(soundPref, False, 360, YOffset + 1, BackgroundColor)
            YOffset += 40
        End Sub

        Friend Sub OnFirstPanelClick(sender As Object, e As EventArgs)
            ' Flips FirstPanel by running the action stored in its Tag, the same as clicking the
            ' switch itself.
            Call New PanelClickHandler(Nothing) With {.ActionPanel = FirstPanel}.InvokeTagAction()
        End Sub

        Friend Sub OnSecondPanelClick(sender As Object, e As EventArgs)
            Call New PanelClickHandler(Nothing) With {.ActionPanel = SecondPanel}.InvokeTagAction()
        End Sub

        Friend Sub PaintThemeToggle(sender As Object, e As PaintEventArgs)
            e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            ' Dark mode draws a blue track with the knob at the right (x=27); light mode draws a
            ' grey track with the knob at the left (x=4).
            Using b As New SolidBrush(If(IsDark, Color.FromArgb(41, 128, 195), Color.FromArgb(205, 210, 218)))
                e.Graphics.FillPath(b, RoundedPath(New Rectangle(0, 3, 48, 22), 11))
            End Using
            Using c As New SolidBrush(Color.White)
                e.Graphics.FillEllipse(c, If(IsDark, 27, 4), 6, 16, 16)
            End Using
        End Sub

        ''' <summary>다크 모드 전환(채팅창에 바로 적용·저장).</summary>
        Friend Sub ToggleTheme()
            ' The form's toggle flips chatDark, saves it and reapplies the theme. The local IsDark
            ' is then read back from the form so the switch repaints to match.
            Owner.WorkThemeToggle_Click(Nothing, EventArgs.Empty)
            IsDark = Owner.chatDark
            ThemeTogglePanel.Invalidate()
        End Sub

        Friend Sub OnCloseLinkClick(sender As Object, e As EventArgs)
            CloseAction.Invoke()
        End Sub

        Friend Sub OnCloseButtonClick(sender As Object, e As EventArgs)
            CloseAction.Invoke()
        End Sub

        ''' <summary>고른 글꼴 크기 단추만 파랗게.</summary>
        Friend Sub UpdateFontButtons()
            ' Only the button at the current font index is highlighted; slots left as Nothing are
            ' skipped.
            Dim cur = Owner.ChatFontIdx()
            For i = 0 To FontButtons.Length - 1
                If FontButtons(i) Is Nothing Then Continue For
                Dim sel = (i = cur)
                FontButtons(i).BackColor = If(sel, Color.FromArgb(41, 128, 195), If(IsDark, Color.FromArgb(60, 70, 92), Color.FromArgb(232, 236, 242)))
                FontButtons(i).ForeColor = If(sel, Color.White, LabelColor)
            Next
        End Sub

        Friend Sub OnDeleteMouseEnter(sender As Object, e As EventArgs)
            DeleteButton.ForeColor = Color.FromArgb(210, 60, 60)
        End Sub

        Friend Sub OnDeleteMouseLeave(sender As Object, e As EventArgs)
            DeleteButton.ForeColor = TextColor
        End Sub

        ''' <summary>내가 쓴 글·첨부를 서버에서 모두 지운다(확인 후).</summary>
        Friend Sub OnDeleteAllClick(sender As Object, e As EventArgs)
            ' Deletion runs synchronously after the confirmation. Only on success does
            ' PollOnce(True) refresh the chat.
            If Not Owner.ShowConfirm("내가 지금까지 쓴 모든 채팅 글과 첨부파일을" & vbCrLf & "영구 삭제합니다." & vbCrLf & vbCrLf &
                                     "한 번 삭제하면 되돌릴 수 없습니다." & vbCrLf & vbCrLf & "계속할까요?", "내 대화 전체 삭제", True) Then Return
            Dim ok = ChatWebApi.DeleteAllMine()
            Owner.ShowNotice(If(ok, "내 대화를 모두 삭제했습니다.", "삭제에 실패했습니다."))
            If ok Then Owner.PollOnce(True)
        End Sub

        Friend Sub OnCancelClick(sender As Object, e As EventArgs)
            Popup.Close()
        End Sub

        Friend Sub OnSecurityLinkClick(sender As Object, e As LinkLabelLinkClickedEventArgs)
            Owner.ShowSecurityInfo(Popup)
        End Sub

        Friend Sub OnReportLinkClick(sender As Object, e As LinkLabelLinkClickedEventArgs)
            ' The popup closes before the inbox opens, so the two windows are never open together.
            Popup.Close()
            Owner.ShowReportInbox()
        End Sub

        Friend Sub OnSuggestLinkClick(sender As Object, e As LinkLabelLinkClickedEventArgs)
            Popup.Close()
            Owner.ShowSuggestInbox()
        End Sub
    End Class

End Class
End Namespace
