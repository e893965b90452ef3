' Connects the chat window's menu, timer, button and hover events to routines defined in the other
' parts of this partial class. Most context-menu handlers act on menuTarget, the message the menu
' was opened on, and do nothing when it is Nothing. Direct messages branch on whether currentRoom
' is school-side, and polling speed follows transport.IsPush. The voice-entry and image-render
' timer handlers stop their timer before working, so each start gives a single run. Three nested
' types are also declared: a draft record, a popup form base with a window-class style bit, and
' the chat bubble's field set.
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.Runtime.InteropServices

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm
        ' 따라잡기가 처리 중인 동안만 True.



        Private Sub RunOpenGradeCategory()
            OpenGradeCategory()
        End Sub

        Private Sub ShowSuggestRoom()
            SwitchRoom("suggest", False)
            If IsAdminSchool() Then ShowSuggestInbox()
        End Sub

        Private Sub RepositionLeaveButton()
            PositionLeaveButton()
        End Sub

        Private Sub OpenSuggestInbox()
            ShowSuggestInbox()
        End Sub

        Private Sub ReportSelectedMessage()
            If menuTarget IsNot Nothing Then ReportMessage(menuTarget)
        End Sub

        ''' <summary>
        ''' Without a target nothing happens; in a school-side room the DM stays within the school,
        ''' otherwise a cross DM is started.
        ''' </summary>
        Private Sub StartDirectMessage()
            If menuTarget Is Nothing Then Return
            If ChatWebApi.IsSchoolSide(currentRoom) Then
                StartSchoolDm(menuTarget)
            Else
                StartCrossDm(menuTarget)
            End If
        End Sub

        Private Sub ShowReactionPicker()
            If menuTarget IsNot Nothing Then ShowReactPicker(menuTarget)
        End Sub

        Private Sub ReplyToSelected()
            If menuTarget IsNot Nothing Then StartReply(menuTarget)
        End Sub

        Private Sub CopySelectedMessage()
            If menuTarget IsNot Nothing Then CopyMessage(menuTarget)
        End Sub

        Private Sub InviteToCurrentGroup()
            InviteToGroup(currentRoom, menuTarget)
        End Sub

        Private Sub PinSelectedMessage()
            If menuTarget IsNot Nothing Then PinMessage(menuTarget)
        End Sub

        Private Sub EditSelectedMessage()
            If menuTarget IsNot Nothing Then EditMyMessage(menuTarget)
        End Sub

        Private Sub DeleteSelectedMessage()
            If menuTarget IsNot Nothing Then DeleteMyMessage(menuTarget)
        End Sub

        Private Sub SendSelectedAnswerDraft()
            If menuTarget IsNot Nothing Then SendAnswerDraft(menuTarget)
        End Sub

        Private Sub RunCodeProposal()
            If menuTarget IsNot Nothing Then RunCodeProposer(menuTarget, Nothing, Nothing)
        End Sub

        Private Sub ReviewSelectedCodeProposal()
            If menuTarget IsNot Nothing Then ReviewCodeProposal(menuTarget)
        End Sub

        ''' <summary>
        ''' With push transport, polling is only a slow fallback: messages every 60000 ms (one
        ''' minute) and badges every 15000 ms, against 2500 ms and 4000 ms otherwise. UpdateBadges
        ''' runs at once so counts don't wait for the next tick.
        ''' </summary>
        Private Sub ApplyPollingIntervals()
            pollTimer.Interval = If(transport.IsPush, 60000, 2500)
            badgeTimer.Interval = If(transport.IsPush, 15000, 4000)
            UpdateBadges()
        End Sub

        ''' <summary>
        ''' Reloads reactions for the messages on screen, then redraws with False, where the
        ''' image-render path passes IsNearBottom() instead.
        ''' </summary>
        Private Sub RefreshReactionsOnReload()
            LoadReactsForDisplayed()
            RenderAll(False)
        End Sub

        Private Sub RefreshReactionsOnUpdate()
            LoadReactsForDisplayed()
            RenderAll(False)
        End Sub

        Private Sub RefreshReactionsOnSync()
            LoadReactsForDisplayed()
            RenderAll(False)
        End Sub

        Private Sub ClearCatchUpBusy()
            catchUpBusy = False
        End Sub

        ''' <summary>
        ''' The suggest room's unread entry is removed only while another room is current; the badge
        ''' UI is then refreshed to match.
        ''' </summary>
        Private Sub ClearSuggestUnread()
            If currentRoom = "suggest" Then Return
            roomUnread.Remove("suggest")
            RefreshBadgeUI()
        End Sub

        ''' <summary>
        ''' Stopping first makes this a one-shot delay; CheckVoiceEnter runs once per timer start.
        ''' </summary>
        Private Sub OnVoiceEnterTimerTick()
            voiceEnterTimer.Stop()
            CheckVoiceEnter()
        End Sub

        Private Sub ResumeAfterPause()
            중단복귀()
        End Sub

        ''' <summary>
        ''' Send is re-enabled so the user can press it again; the notice tells them their typed
        ''' text is still in the input.
        ''' </summary>
        Private Sub NotifySendFailed()
            btnSend.Enabled = True
            ShowNotice("서버에 연결할 수 없어 전송하지 못했습니다." & vbCrLf & "입력하신 내용은 그대로 남아 있습니다 — 잠시 후 [전송]을 다시 눌러 주세요.")
        End Sub

        Private Sub OpenPollCreator()
            ShowPollCreator()
        End Sub

        Private Sub OnToggleInputSize()
            ToggleInputSize()
        End Sub

        Private Sub OpenAlertCreator()
            ShowAlertCreator()
        End Sub

        Private Sub OnToggleAnonMode()
            ToggleAnonMode()
        End Sub

        Private Sub OnAutoGrowInput()
            AutoGrowInput()
        End Sub

        ''' <summary>
        ''' Same immediate poll as PollNow, plus re-enabling the send button that was disabled
        ''' during the send.
        ''' </summary>
        Private Sub PollNowAfterSend()
            btnSend.Enabled = True
            PollOnce(True)
        End Sub

        Private Sub PollNow()
            PollOnce(True)
        End Sub

        Private Sub OnCancelReply()
            CancelReply()
        End Sub

        Private Sub OnCopySelectedMessages()
            CopySelectedMessages()
        End Sub

        Private Sub ExitSelectionMode()
            ExitSelectMode(True)
        End Sub

        ''' <summary>
        ''' ctxDismissed records that the user closed the context bar, besides hiding it now.
        ''' </summary>
        Private Sub HideContextBar()
            ctxDismissed = True
            ctxBar.Visible = False
        End Sub

        Private Sub OnUnpinCurrent()
            UnpinCurrent()
        End Sub

        Private Sub OpenPinPopup()
            ShowPinPopup()
        End Sub

        Private Sub OpenPinPopupAlt()
            ShowPinPopup()
        End Sub

        Private Sub OpenPinPopupSecond()
            ShowPinPopup()
        End Sub

        ''' <summary>
        ''' Keeps voiceActive equal to the voice panel's visibility and, while voice is on, pulls
        ''' focus back to txtInput. Example: the panel is shown with voiceActive False, so the flag
        ''' becomes True, the button color updates and the change is logged. If this form is then in
        ''' front and a button holds focus, that control's type and name are logged and focus
        ''' returns to the input. Any exception is caught and discarded.
        ''' </summary>
        Private Sub SyncVoicePanelFocus()
            Try
                Dim visible As Boolean = IsVoicePanelVisible()
                If Not (visible = voiceActive) Then
                    voiceActive = visible
                    UpdateVoiceBtnColor()
                    VLog("패널동기화: " & CStr(visible))
                End If
                If Not voiceActive Then Return
                ' Focus is only taken while this window is the foreground window, so other
                ' applications keep their focus.
                If GetForegroundWindow() <> Me.Handle Then Return
                If txtInput.Focused Then Return
                Dim activeName As String = If(Me.ActiveControl IsNot Nothing, Me.ActiveControl.GetType().Name & "/" & Me.ActiveControl.Name, "(없음)")
                VLog("포커스 이탈: " & activeName)
                txtInput.Focus()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub OnImageRenderTimerTick(sender As Object, e As EventArgs)
            RenderAfterImageTimer()
        End Sub

        ''' <summary>
        ''' Stops the timer so it acts as a one-shot, then redraws, keeping the view at the bottom
        ''' only if it was near the bottom already.
        ''' </summary>
        Private Sub RenderAfterImageTimer()
            imgRenderTimer.Stop()
            RenderAll(IsNearBottom())
        End Sub

        Private Sub NotifyNonImageFile()
            ShowNotice("이미지가 아닌 파일은 자동으로 열지 않습니다." & vbCrLf & "파일 말풍선에서 저장한 뒤 확인하세요.")
        End Sub

        Private Sub ResetProbeAndRetryResume()
            마지막프로브Utc = DateTime.MinValue
            중단해제시도()
        End Sub

        Private Sub OnRenameCurrentGroup()
            RenameCurrentGroup()
        End Sub

        ''' <summary>
        ''' Hover colors for the attach, capture and voice buttons: in the dark theme it is 56,66,88
        ''' on hover and 42,50,66 at rest; in the light theme it is 234,240,248 on hover and White
        ''' at rest.
        ''' </summary>
        Private Sub SetAttachHoverColor()
            btnAttach.BackColor = If(chatDark, Color.FromArgb(56, 66, 88), Color.FromArgb(234, 240, 248))
        End Sub

        Private Sub ClearAttachHoverColor()
            btnAttach.BackColor = If(chatDark, Color.FromArgb(42, 50, 66), Color.White)
        End Sub

        Private Sub SetCaptureHoverColor()
            btnCapture.BackColor = If(chatDark, Color.FromArgb(56, 66, 88), Color.FromArgb(234, 240, 248))
        End Sub

        Private Sub ClearCaptureHoverColor()
            btnCapture.BackColor = If(chatDark, Color.FromArgb(42, 50, 66), Color.White)
        End Sub

        ''' <summary>
        ''' Applied only when voice is inactive, so hovering never overwrites the color
        ''' UpdateVoiceBtnColor sets for the active state; the same holds for the leave handler.
        ''' </summary>
        Private Sub SetVoiceHoverColor()
            If Not voiceActive Then btnVoice.BackColor = If(chatDark, Color.FromArgb(56, 66, 88), Color.FromArgb(234, 240, 248))
        End Sub

        Private Sub ClearVoiceHoverColor()
            If Not voiceActive Then btnVoice.BackColor = If(chatDark, Color.FromArgb(42, 50, 66), Color.White)
        End Sub

        ''' <summary>
        ''' Plain field holder with no behavior: id, subject, author, time, question, analysis,
        ''' draft and auto-answer text, Url and Path, plus Secret and Posted flags.
        ''' </summary>
        Private Class HpqaDraft
            Public WrId As Long
            Public Subject As String
            Public Name As String
            Public Datetime As String
            Public Secret As Boolean
            Public Question As String
            Public Analysis As String
            Public Draft As String
            Public AutoAnswer As String
            Public Url As String
            Public Path As String
            Public Posted As Boolean
        End Class

        Private Class PopupCard
            Inherits Form
            ''' <summary>
            ''' &amp;H20000 is the Win32 CS_DROPSHADOW class style. It is OR'd into the base
            ''' ClassStyle so the other bits are kept, and every form deriving from PopupCard gets
            ''' the shadow.
            ''' </summary>
            Protected Overrides ReadOnly Property CreateParams As CreateParams
                Get
                    Dim cp = MyBase.CreateParams
                    cp.ClassStyle = cp.ClassStyle Or &H20000
                    Return cp
                End Get
            End Property
        End Class

        ' 말풍선.
        Partial Private Class BubbleBox
            Inherits Control
            ''' <summary>
            ''' Appearance and quoted-reply state are public fields, not properties, so assigning
            ''' one causes no repaint by itself.
            ''' </summary>
            Public BubbleColor As Color
            Public TextColor As Color
            Public BorderColor As Color
            Public Radius As Integer
            Public PadX As Integer
            Public PadY As Integer
            Public QuoteText As String
            Public QuoteImage As Image
            Public QuoteHeight As Integer
            Public QuoteTextColor As Color
            Public BodyByChild As Boolean
        End Class

    End Class
End Namespace
