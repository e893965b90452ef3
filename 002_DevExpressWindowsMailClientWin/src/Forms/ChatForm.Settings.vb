' Builds the chat window's settings popup and runs background upkeep for the "suggest" room.
' ShowSettingsMenu lays out controls top to bottom on a borderless modal form. The layout state it
' shares (running Y offset, colors, toggle panels, font buttons) lives in a ChatContext, and that
' object's methods handle the clicks; fonts and regions are disposed once the dialog closes. The
' other methods act only while currentRoom is "suggest", and most also require IsAdminSchool. They
' copy the status and note dictionaries under suggestStatusLock, choose messages, and hand the
' work to state objects started with Task.Run, which post results back through BeginInvoke.
' catchUpTimer repeats the admin check and the catch-up review for a capped number of ticks.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    ' ── 질문제안 메모·상태 ──


    Private Sub ShowSettingsMenu(anchor As Control)
        ' ctx carries all shared popup state, and every handler wired below is one of its methods,
        ' so those handlers can reach the popup, the toggle panels and the font buttons while
        ' ShowDialog runs.
        Dim ctx As ChatContext = Nothing
        ctx = New ChatContext(ctx)
        ctx.Owner = Me
        ctx.IsDark = chatDark
        ' LabelColor is used for the main row captions and TextColor for the smaller secondary
        ' captions; both are picked once from chatDark when the popup opens.
        ctx.LabelColor = If(ctx.IsDark, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55))
        ctx.TextColor = If(ctx.IsDark, Color.FromArgb(150, 162, 182), Color.FromArgb(120, 130, 145))
        ctx.Popup = New Form With {.FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False, .StartPosition = FormStartPosition.Manual, .Size = New Size(440, 916), .BackColor = If(ctx.IsDark, Color.FromArgb(40, 48, 66), Color.White), .KeyPreview = True, .TopMost = Me.TopMost}
        ' Centers the popup over this form using integer division: with Left 100 and Width 1000, X
        ' is 100 + (1000 - 440) \ 2 = 380.
        ctx.Popup.Location = New Point(Me.Left + (Me.Width - ctx.Popup.Width) \ 2, Me.Top + (Me.Height - ctx.Popup.Height) \ 2)
        ' Clips the form to a rounded rectangle with radius 14; this region is disposed in the
        ' Finally block after the dialog closes.
        ctx.Popup.Region = New Region(RoundedPath(New Rectangle(0, 0, ctx.Popup.Width, ctx.Popup.Height), 14))
        AddHandler ctx.Popup.Paint, AddressOf ctx.PaintBorder
        ' KeyPreview is True, so the popup gets key presses before the focused child control and
        ' OnPopupKeyDown sees every key.
        AddHandler ctx.Popup.KeyDown, AddressOf ctx.OnPopupKeyDown
        ctx.Popup.Controls.Add(New Label With {.Text = "⚙  환경설정", .AutoSize = False, .Location = New Point(26, 20), .Size = New Size(388, 30), .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold), .BackColor = Color.Transparent, .ForeColor = If(ctx.IsDark, Color.FromArgb(150, 185, 225), Color.FromArgb(30, 100, 155)), .TextAlign = ContentAlignment.MiddleLeft})
        ' YOffset is the running top coordinate: each row is placed at it, then it is advanced by
        ' that row's height so rows stack without overlapping.
        ctx.YOffset = 58
        ctx.BackgroundColor = If(ctx.IsDark, Color.FromArgb(47, 57, 79), Color.FromArgb(245, 247, 251))
        Dim addLabel As New Action(Of String)(AddressOf ctx.AddLabel)
        ' PanelFactory takes a preference key, a default value, X, Y and a color, and returns the
        ' toggle panel so the caller can keep a reference to it.
        ctx.PanelFactory = New Func(Of String, Boolean, Integer, Integer, Color, Panel)(AddressOf ctx.AddPrefToggle)
        Dim addPrefRow As New Action(Of String, String, Boolean, String)(AddressOf ctx.AddPrefRow)

        addLabel.Invoke("일반")
        Dim topMostLabel As New Label With {.Text = "항상 위에 표시", .AutoSize = False, .Location = New Point(38, ctx.YOffset), .Size = New Size(312, 30), .Font = New Font("맑은 고딕", 10.5F), .ForeColor = ctx.LabelColor, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft}
        ctx.Popup.Controls.Add(topMostLabel)
        ' The toggle sits at x 360, one pixel below the label's top; keeping it in FirstPanel lets
        ' the label's click handler reach it.
        ctx.FirstPanel = ctx.PanelFactory.Invoke("TopMost", False, 360, ctx.YOffset + 1, Color.Empty)
        AddHandler topMostLabel.Click, AddressOf ctx.OnFirstPanelClick
        ctx.YOffset += 44
        Dim voiceLabel As New Label With {.Text = "음성 입력 시 '엔터'라고 말하면 자동 전송", .AutoSize = False, .Location = New Point(38, ctx.YOffset), .Size = New Size(312, 30), .Font = New Font("맑은 고딕", 10.5F), .ForeColor = ctx.LabelColor, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft}
        ctx.Popup.Controls.Add(voiceLabel)
        ctx.SecondPanel = ctx.PanelFactory.Invoke("VoiceEnterSend", False, 360, ctx.YOffset + 1, Color.Empty)
        AddHandler voiceLabel.Click, AddressOf ctx.OnSecondPanelClick
        ' Advances by 52 rather than 44 to leave a wider gap before the notification section.
        ctx.YOffset += 52

        addLabel.Invoke("알림  ·  새 글이 오면 화면 오른쪽 아래 풍선으로 알려줍니다")
        ' The rounded group background starts 4 px above the section's first row and has a fixed
        ' height of 360, whatever the rows below actually use.
        Dim groupTop As Integer = ctx.YOffset - 4
        Dim groupPanel As New Panel With {.Location = New Point(24, groupTop), .Size = New Size(392, 360), .BackColor = ctx.BackgroundColor}
        groupPanel.Region = New Region(RoundedPath(New Rectangle(0, 0, groupPanel.Width, groupPanel.Height), 12))
        ctx.Popup.Controls.Add(groupPanel)
        ctx.YOffset += 4
        ' The column captions over x 284 and 360 get the group color explicitly, because their
        ' parent is the popup, not the sibling group panel, so Transparent would show the popup
        ' color instead.
        ctx.Popup.Controls.Add(New Label With {.Text = "화면 알림", .AutoSize = False, .Location = New Point(284, ctx.YOffset), .Size = New Size(74, 16), .Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold), .ForeColor = ctx.TextColor, .BackColor = ctx.BackgroundColor, .TextAlign = ContentAlignment.MiddleCenter})
        ctx.Popup.Controls.Add(New Label With {.Text = "소리", .AutoSize = False, .Location = New Point(360, ctx.YOffset), .Size = New Size(50, 16), .Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold), .ForeColor = ctx.TextColor, .BackColor = ctx.BackgroundColor, .TextAlign = ContentAlignment.MiddleCenter})
        ctx.YOffset += 22
        ' Each call passes a caption, a notification preference key, that key's default, and a
        ' sound preference key; the badge row passes an empty sound key.
        addPrefRow.Invoke("교내 1:1", "NotifyDm", True, "SoundDm")
        addPrefRow.Invoke("교내 그룹", "NotifyGrp", True, "SoundGrp")
        addPrefRow.Invoke("교내전체(우리학교방)", "NotifySchool", False, "SoundSchool")
        addPrefRow.Invoke("교외 1:1 (전국)", "NotifyDmx", False, "SoundDmx")
        addPrefRow.Invoke("교외 그룹 (전국)", "NotifyGmx", False, "SoundGmx")
        addPrefRow.Invoke("학년방·업무방 (참여한 방만)", "NotifyNational", False, "SoundNational")
        addPrefRow.Invoke("질문·제안방 배지", "SuggestBadge", True, "")
        ctx.Popup.Controls.Add(New Label With {.Text = "소리는 전부 기본 꺼짐 — 원하는 항목만 켜세요", .AutoSize = False, .Location = New Point(38, ctx.YOffset - 2), .Size = New Size(370, 18), .Font = New Font("맑은 고딕", 8.5F), .ForeColor = ctx.TextColor, .BackColor = ctx.BackgroundColor})
        ' WinForms draws controls added later behind earlier ones, so the group panel, added
        ' before its rows, has to be sent to the back or it would hide them.
        groupPanel.SendToBack()
        ' Continues below the fixed-height box regardless of how far the rows advanced: with
        ' groupTop 150, YOffset becomes 150 + 360 + 14 = 524.
        ctx.YOffset = groupTop + groupPanel.Height + 14

        ctx.Popup.Controls.Add(New Label With {.Text = "화면", .AutoSize = False, .Location = New Point(28, ctx.YOffset - 4), .Size = New Size(388, 20), .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = ctx.TextColor, .BackColor = Color.Transparent})
        ctx.YOffset += 22
        Dim darkLabel As New Label With {.Text = "다크 모드", .AutoSize = False, .Location = New Point(30, ctx.YOffset), .Size = New Size(330, 30), .Font = New Font("맑은 고딕", 10.5F), .ForeColor = ctx.LabelColor, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft}
        ctx.Popup.Controls.Add(darkLabel)
        ' The dark mode switch is drawn entirely by PaintThemeToggle; its transparent background
        ' lets the popup color show around that drawing.
        ctx.ThemeTogglePanel = New Panel With {.Size = New Size(50, 28), .Location = New Point(360, ctx.YOffset + 1), .BackColor = Color.Transparent, .Cursor = Cursors.Hand}
        AddHandler ctx.ThemeTogglePanel.Paint, AddressOf ctx.PaintThemeToggle
        ' CloseAction is set to ToggleTheme before click handlers are attached to both the switch
        ' panel and its caption.
        ctx.CloseAction = New UiCallback(AddressOf ctx.ToggleTheme)
        AddHandler ctx.ThemeTogglePanel.Click, AddressOf ctx.OnCloseLinkClick
        AddHandler darkLabel.Click, AddressOf ctx.OnCloseButtonClick
        ctx.Popup.Controls.Add(ctx.ThemeTogglePanel)
        ctx.YOffset += 46

        ctx.Popup.Controls.Add(New Label With {.Text = "글꼴 크기", .AutoSize = False, .Location = New Point(30, ctx.YOffset), .Size = New Size(104, 30), .Font = New Font("맑은 고딕", 10.5F), .ForeColor = ctx.LabelColor, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft})
        Dim sizeNames As String() = {"보통", "크게", "아주 크게"}
        ' A three-slot array (upper bound 2) that the loop fills, so UpdateFontButtons can restyle
        ' all three buttons together.
        ctx.FontButtons = New Button(2) {}
        ctx.RefreshAction = New Action(AddressOf ctx.UpdateFontButtons)
        Dim applier As FontSizeApplier = Nothing
        ' Each pass creates a new FontSizeApplier holding its own index, so every button's handler
        ' applies its own size. Buttons are 86 wide and placed 92 apart, at x 138, 230 and 322.
        For idx As Integer = 0 To 2
            applier = New FontSizeApplier(applier)
            applier.Context = ctx
            applier.FontIndex = idx
            Dim sizeButton As New Button With {.Text = sizeNames(idx), .Size = New Size(86, 30), .Location = New Point(138 + idx * 92, applier.Context.YOffset), .FlatStyle = FlatStyle.Flat, .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter, .TabStop = False}
            sizeButton.FlatAppearance.BorderSize = 0
            sizeButton.Region = New Region(RoundedPath(New Rectangle(0, 0, 86, 30), 8))
            AddHandler sizeButton.Click, AddressOf applier.HandleApply
            applier.Context.Popup.Controls.Add(sizeButton)
            applier.Context.FontButtons(idx) = sizeButton
        Next
        ' Called once after all three buttons exist, so their starting appearance is set before
        ' the popup is shown.
        ctx.RefreshAction.Invoke()
        ctx.YOffset += 46

        ' The separator and the privacy section are placed relative to sepTop, 8 px below the
        ' current offset, instead of advancing YOffset further.
        Dim sepTop As Integer = ctx.YOffset + 8
        ctx.Popup.Controls.Add(New Panel With {.Location = New Point(24, sepTop), .Size = New Size(392, 1), .BackColor = If(ctx.IsDark, Color.FromArgb(64, 74, 96), Color.FromArgb(228, 232, 238))})
        ctx.Popup.Controls.Add(New Label With {.Text = "개인정보", .AutoSize = False, .Location = New Point(28, sepTop + 12), .Size = New Size(388, 20), .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = ctx.TextColor, .BackColor = Color.Transparent})
        ctx.DeleteButton = New Button With {.Text = "내 대화 전체 삭제…", .Size = New Size(160, 34), .Location = New Point(24, sepTop + 38), .FlatStyle = FlatStyle.Flat, .BackColor = ctx.Popup.BackColor, .ForeColor = ctx.TextColor, .Font = New Font("맑은 고딕", 9.5F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        ctx.DeleteButton.FlatAppearance.BorderSize = 1
        ctx.DeleteButton.FlatAppearance.BorderColor = If(ctx.IsDark, Color.FromArgb(96, 72, 76), Color.FromArgb(226, 204, 204))
        ctx.DeleteButton.FlatAppearance.MouseOverBackColor = If(ctx.IsDark, Color.FromArgb(70, 44, 48), Color.FromArgb(252, 240, 240))
        ctx.DeleteButton.Region = New Region(RoundedPath(New Rectangle(0, 0, 160, 34), 7))
        AddHandler ctx.DeleteButton.MouseEnter, AddressOf ctx.OnDeleteMouseEnter
        AddHandler ctx.DeleteButton.MouseLeave, AddressOf ctx.OnDeleteMouseLeave
        ' Hover enter and leave and the click each go to a separate ctx handler; the click handler
        ' is OnDeleteAllClick.
        AddHandler ctx.DeleteButton.Click, AddressOf ctx.OnDeleteAllClick
        ctx.Popup.Controls.Add(ctx.DeleteButton)
        ctx.Popup.Controls.Add(New Label With {.Text = "내가 쓴 모든 글·첨부가 즉시 삭제됩니다." & vbCrLf & "(모든 메시지는 작성 1년 후 자동 삭제)", .AutoSize = False, .Location = New Point(192, sepTop + 36), .Size = New Size(232, 40), .Font = New Font("맑은 고딕", 8.5F), .ForeColor = ctx.TextColor, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft})

        ' Pinned to the bottom-right corner with 24 px and 18 px margins: X is 440 - 100 - 24 =
        ' 316 and Y is 916 - 38 - 18 = 860.
        Dim closeButton As New Button With {.Text = "닫기", .Size = New Size(100, 38), .Location = New Point(ctx.Popup.Width - 100 - 24, ctx.Popup.Height - 38 - 18), .FlatStyle = FlatStyle.Flat, .BackColor = If(ctx.IsDark, Color.FromArgb(60, 70, 92), Color.FromArgb(232, 236, 242)), .ForeColor = If(ctx.IsDark, Color.FromArgb(210, 218, 230), Color.FromArgb(70, 80, 95)), .Font = New Font("맑은 고딕", 10.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        closeButton.FlatAppearance.BorderSize = 0
        closeButton.Region = New Region(RoundedPath(New Rectangle(0, 0, closeButton.Width, closeButton.Height), 8))
        AddHandler closeButton.Click, AddressOf ctx.OnCancelClick
        ctx.Popup.Controls.Add(closeButton)

        ' Y is the close button's top plus 9 (869), so the link text lines up with the middle of
        ' the button.
        Dim securityLink As New LinkLabel With {.Text = "🔒 이 채팅의 보안 안내", .AutoSize = True, .Location = New Point(26, ctx.Popup.Height - 38 - 18 + 9), .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 9.5F), .LinkColor = If(ctx.IsDark, Color.FromArgb(120, 170, 225), Color.FromArgb(41, 128, 195))}
        AddHandler securityLink.LinkClicked, AddressOf ctx.OnSecurityLinkClick
        ctx.Popup.Controls.Add(securityLink)

        ' The two operator links at y 894 are added only if IsAdminSchool is true when the popup
        ' opens; a later change in admin state does not affect an open popup.
        If IsAdminSchool() Then
            Dim reportLink As New LinkLabel With {.Text = "🚩 신고함", .AutoSize = True, .Location = New Point(26, ctx.Popup.Height - 22), .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 7.5F), .LinkColor = If(ctx.IsDark, Color.FromArgb(95, 105, 122), Color.FromArgb(178, 183, 192))}
            AddHandler reportLink.LinkClicked, AddressOf ctx.OnReportLinkClick
            ctx.Popup.Controls.Add(reportLink)
            Dim suggestLink As New LinkLabel With {.Text = "📋 건의 검토함", .AutoSize = True, .Location = New Point(96, ctx.Popup.Height - 22), .BackColor = Color.Transparent, .Font = New Font("맑은 고딕", 7.5F, FontStyle.Bold), .LinkColor = If(ctx.IsDark, Color.FromArgb(120, 175, 230), Color.FromArgb(41, 128, 195))}
            AddHandler suggestLink.LinkClicked, AddressOf ctx.OnSuggestLinkClick
            ctx.Popup.Controls.Add(suggestLink)
        End If
        Try
            ' ShowDialog blocks until the popup closes, and Finally runs even if a handler throws
            ' while it is open.
            ctx.Popup.ShowDialog(Me)
        Finally
            ' Every label and button was given its own new Font, so each is disposed. Controls
            ' with no font set, such as the panels, report the popup's own font and are skipped.
            ' Regions are disposed as well.
            For Each c As Control In ctx.Popup.Controls
                If c.Font IsNot ctx.Popup.Font Then c.Font.Dispose()
                If c.Region IsNot Nothing Then c.Region.Dispose()
            Next
            If ctx.Popup.Region IsNot Nothing Then ctx.Popup.Region.Dispose()
            ctx.Popup.Dispose()
        End Try
    End Sub

    ' 본사 운영자 판정 — IP(_ipAdmin) 또는 본부 학교(AppSettings.IsHQ).
    Private Function IsAdminSchool() As Boolean
        ' _ipAdmin is filled in asynchronously by RefreshIpAdminAsync, so calls made before that
        ' check completes depend only on AppSettings.IsHQ.
        Return _ipAdmin OrElse AppSettings.IsHQ()
    End Function

    Private Sub RefreshIpAdminAsync()
        ' The flag is set before the task starts, so repeated calls do not start parallel checks;
        ' the task clears it again when the check fails, allowing a retry.
        If _ipAdminChecked Then Return
        _ipAdminChecked = True
        Task.Run(Sub()
                     Dim state As New AdminCheckState()
                     state.Form = Me
                     Dim isAdm As Boolean? = Nothing
                     Try
                         ' An exception leaves isAdm as Nothing, which is treated the same as no
                         ' answer.
                         isAdm = ServerApiClient.IsAdminIp()
                     Catch ex As Exception
                     End Try
                     If Not isAdm.HasValue Then
                         ' 판정 실패 → 다음 호출에서 다시 확인
                         _ipAdminChecked = False
                     Else
                         state.NewAdminState = isAdm.Value
                         Try
                             ' ApplyAdminState runs on the UI thread; if the form's handle no
                             ' longer exists, BeginInvoke throws and the result is dropped.
                             BeginInvoke(New UiCallback(AddressOf state.ApplyAdminState))
                         Catch ex As Exception
                         End Try
                     End If
                 End Sub)
    End Sub

    Private Sub LoadSuggestStatusAsync()
        ' Runs only in the suggest room, and it also starts an admin check alongside the status
        ' fetch.
        If currentRoom <> "suggest" Then Return
        RefreshIpAdminAsync()
        Task.Run(Sub()
                     Dim state As LoadSuggestStatusState = Nothing
                     state = New LoadSuggestStatusState(state)
                     state.Form = Me
                     ' The server call runs on the thread-pool thread, so a slow response does not
                     ' block the UI.
                     Dim items As List(Of ServerApiClient.StatusItem) = ServerApiClient.GetSuggestStatus("suggest")
                     ' statuses 응답 → 상태/메모 딕셔너리 구성 (백그라운드)
                     state.StatusByMsg = New Dictionary(Of Long, String)()
                     state.NoteByMsg = New Dictionary(Of Long, String)()
                     If items IsNot Nothing Then
                         For Each it As ServerApiClient.StatusItem In items
                             ' Items that are null or have a MsgNum of zero or less are skipped,
                             ' and empty status or note strings are left out. When a number
                             ' repeats, the later item overwrites the earlier one.
                             If it IsNot Nothing AndAlso it.MsgNum > 0L Then
                                 If Not String.IsNullOrEmpty(it.Status) Then state.StatusByMsg(it.MsgNum) = it.Status
                                 If Not String.IsNullOrEmpty(it.Note) Then state.NoteByMsg(it.MsgNum) = it.Note
                             End If
                         Next
                     End If
                     Try
                         ' Both dictionaries are built completely before being handed to
                         ' ApplySuggestStatus on the UI thread.
                         BeginInvoke(New UiCallback(AddressOf state.ApplySuggestStatus))
                     Catch ex As Exception
                     End Try
                 End Sub)
    End Sub

    ' 처리상태가 비었거나 '접수'인 글을 '완료'로 자동 승격 (비동기).
    Private Sub AutoPromoteReceivedAsync()
        If currentRoom <> "suggest" OrElse Not IsAdminSchool() Then Return
        ' A stored token is required unless the IP check has marked this machine as admin; a
        ' missing token is then sent as an empty string.
        Dim pw = LoadReportPw()
        If Not _ipAdmin AndAlso String.IsNullOrEmpty(pw) Then Return
        pw = If(pw, "")
        Dim stSnap As Dictionary(Of Long, String)
        SyncLock suggestStatusLock
            ' Copies the shared dictionary under its lock, so the selection below works on a
            ' stable snapshot while other code may update the original.
            stSnap = New Dictionary(Of Long, String)(suggestStatus)
        End SyncLock
        Dim targets = CollectPromoteTargets(suggestRawAll, stSnap)
        If targets.Count = 0 Then Return
        PromoteTargetsAsync(targets, pw)
    End Sub

    Private Function CollectPromoteTargets(msgs As List(Of ChatMsg),
                                           stMap As Dictionary(Of Long, String)) As List(Of Long)
        Dim result As New List(Of Long)
        If msgs Is Nothing Then Return result
        For Each m In msgs
            If m Is Nothing OrElse Not m.Num > 0 Then Continue For
            ' A post whose content is the deleted-message placeholder is never promoted.
            If m.Content = "(삭제된 메시지)" Then Continue For    ' 운영자가 방금 지운 글은 되살리지 않음
            Dim st As String = ""
            If stMap IsNot Nothing AndAlso stMap.ContainsKey(m.Num) Then st = stMap(m.Num)
            ' Example: a post with no status entry gets "" and is selected, a post whose status is
            ' the received value is selected, and any other status is skipped.
            If st = "" OrElse st = "접수" Then result.Add(m.Num)
        Next
        Return result
    End Function

    Private Sub PromoteTargetsAsync(targets As List(Of Long), pw As String)
        Dim state As PromoteTargetsState = Nothing
        state = New PromoteTargetsState(state)
        state.Form = Me
        state.MsgNums = targets
        state.ReviewSessionToken = pw
        ' RunReviewMark runs on the thread pool with the target numbers and the token stored on
        ' the state object.
        Task.Run(New Action(AddressOf state.RunReviewMark))
    End Sub

    ' 답변 없는 질문/제안에 준비된 답장을 자동으로 보낸다.
    Private Sub AutoAnswerEligibleAsync()
        If currentRoom <> "suggest" OrElse Not IsAdminSchool() Then Return
        If Not LoadAutoAnswerOn() Then Return
        Dim pw = LoadReportPw()
        If Not _ipAdmin AndAlso String.IsNullOrEmpty(pw) Then Return
        pw = If(pw, "")
        Dim stSnap As Dictionary(Of Long, String)
        Dim noteSnap As Dictionary(Of Long, String)
        SyncLock suggestStatusLock
            stSnap = New Dictionary(Of Long, String)(suggestStatus)
            noteSnap = New Dictionary(Of Long, String)(suggestNote)
        End SyncLock
        Dim jobs = CollectAutoAnswerJobs(suggestRawAll, stSnap, noteSnap)
        If jobs.Count = 0 Then Return
        SendAutoAnswerJobsAsync(jobs, pw)
    End Sub

    Private Function CollectAutoAnswerJobs(msgs As List(Of ChatMsg),
                                           stMap As Dictionary(Of Long, String),
                                           noteMap As Dictionary(Of Long, String)) As List(Of Tuple(Of Long, String, String, String, String))
        Dim result As New List(Of Tuple(Of Long, String, String, String, String))
        If msgs Is Nothing Then Return result
        ' 이미 답변이 달린 원글 번호
        Dim answered As New HashSet(Of Long)
        For Each r In msgs
            ' Any message that replies to a post and starts with ANSWER_TAG marks that post as
            ' already answered.
            If r IsNot Nothing AndAlso r.ReplyTo > 0 AndAlso r.Content IsNot Nothing AndAlso r.Content.StartsWith(ANSWER_TAG) Then answered.Add(r.ReplyTo)
        Next
        For Each m In msgs
            If m Is Nothing OrElse Not m.Num > 0 Then Continue For
            ' Only top-level posts are candidates; replies are excluded here.
            If m.ReplyTo <> 0 Then Continue For
            If m.SenderKey = "deleted" OrElse m.Content = "(삭제된 메시지)" Then Continue For
            If m.Content IsNot Nothing AndAlso m.Content.StartsWith(ANSWER_TAG) Then Continue For
            ' autoSentNums keeps a post from being queued again on later calls. The number is
            ' recorded here, before the job is sent.
            If autoSentNums.Contains(m.Num) OrElse answered.Contains(m.Num) Then Continue For
            Dim note As String = ""
            Dim st As String = ""
            If noteMap IsNot Nothing AndAlso noteMap.ContainsKey(m.Num) Then note = noteMap(m.Num)
            If stMap IsNot Nothing AndAlso stMap.ContainsKey(m.Num) Then st = stMap(m.Num)
            If IsSuggestDone(st) Then Continue For
            ' The post's note must enable auto-answer and contain a draft that is not blank once
            ' trimmed.
            If Not ParseAutoAnswer(note) Then Continue For
            Dim draft As String = ParseAnswerDraft(note)
            If draft.Trim() = "" Then Continue For
            autoSentNums.Add(m.Num)
            ' Each tuple holds the post number, the reply body (ANSWER_TAG, a line break, then the
            ' draft), the sender's display name, a one-line preview and the full note.
            result.Add(Tuple.Create(Of Long, String, String, String, String)(m.Num, ANSWER_TAG & vbCrLf & draft, SenderDisplayFor(m, "suggest"), OneLine(PreviewOf(m)), note))
        Next
        Return result
    End Function

    Private Sub SendAutoAnswerJobsAsync(jobs As List(Of Tuple(Of Long, String, String, String, String)), pw As String)
        Dim sender As AutoAnswerSender = Nothing
        sender = New AutoAnswerSender(sender)
        sender.Form = Me
        sender.AutoAnswerJobs = jobs
        sender.AnswerSessionToken = pw
        ' SendAutoAnswers runs on the thread pool with the jobs and the token stored on the sender
        ' object.
        Task.Run(New Action(AddressOf sender.SendAutoAnswers))
    End Sub

    Private Sub MaybeLaunchSuggestWorker()
        If currentRoom <> "suggest" OrElse Not IsAdminSchool() Then Return
        Dim analyzed As HashSet(Of Long)
        SyncLock suggestStatusLock
            ' Any post that already has a note entry counts as analyzed.
            analyzed = New HashSet(Of Long)(suggestNote.Keys)
        End SyncLock
        LaunchSuggestWorkerIfNeeded(suggestRawAll, analyzed)
    End Sub

    Private Function LaunchSuggestWorkerIfNeeded(msgs As List(Of ChatMsg), analyzedNums As HashSet(Of Long)) As Boolean
        If msgs Is Nothing Then Return False
        Dim needed As Boolean = False
        For Each m In msgs
            If m Is Nothing OrElse Not m.Num > 0 Then Continue For
            If m.ReplyTo <> 0 Then Continue For
            If m.SenderKey = "deleted" OrElse m.Content = "(삭제된 메시지)" Then Continue For
            If m.Content IsNot Nothing AndAlso m.Content.StartsWith(ANSWER_TAG) Then Continue For
            ' A post counts as having a body if its trimmed text is longer than 2 characters or it
            ' has an attachment: "ok" does not count, "ok!" does.
            Dim hasBody As Boolean = (m.Content IsNot Nothing AndAlso m.Content.Trim().Length > 2) OrElse m.FileId > 0
            If Not hasBody Then Continue For
            ' The scan stops at the first top-level post with a body that has not been analyzed
            ' yet.
            If analyzedNums Is Nothing OrElse Not analyzedNums.Contains(m.Num) Then
                needed = True
                Exit For
            End If
        Next
        If Not needed Then Return False
        ' The worker is launched at most once every 90 seconds, however many posts are waiting.
        If (DateTime.Now - lastSuggestWorkerLaunch).TotalSeconds < 90.0 Then Return False
        Dim script As String = "C:\lanlenix_new\scripts\run_worker_hidden.vbs"
        If Not File.Exists(script) Then Return False
        Try
            ' Runs the script through wscript.exe with no window, quoting the path; the timestamp
            ' is updated only when the process starts successfully.
            Process.Start(New ProcessStartInfo("wscript.exe", """" & script & """") With {.UseShellExecute = False, .CreateNoWindow = True})
            lastSuggestWorkerLaunch = DateTime.Now
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Sub catchUpTimer_Tick(sender As Object, e As EventArgs) Handles catchUpTimer.Tick
        ' The timer is stopped at the start of each tick and restarted only at the end, so ticks
        ' never overlap.
        catchUpTimer.Stop()
        If 중단중 Then Return
        catchUpRuns += 1
        RefreshIpAdminAsync()
        ' Admin path: stops unless catchUpHadWork, otherwise reschedules until the sixth tick.
        ' Non-admin path: on tick 1, Not (1 < 2) is False, so it falls through and reschedules; on
        ' tick 2 it returns. That caps non-admin forms at two ticks.
        If IsAdminSchool() Then
            If Not catchUpHadWork Then Return
            CatchUpSuggestReviewAsync()
        ElseIf Not (catchUpRuns < 2) Then
            Return
        End If
        If catchUpRuns < 6 Then
            ' Later ticks use the 숨김폴링푸시MS interval.
            catchUpTimer.Interval = 숨김폴링푸시MS
            catchUpTimer.Start()
        End If
    End Sub

    Private Sub CatchUpSuggestReviewAsync()
        Dim ctx As CatchUpContext = Nothing
        ctx = New CatchUpContext(ctx)
        ctx.Form = Me
        ' catchUpBusy is set below, before the task starts, so a second call while a load is
        ' running returns here.
        If catchUpBusy OrElse Not IsAdminSchool() Then Return
        ctx.RequestToken = LoadReportPw()
        If Not _ipAdmin AndAlso String.IsNullOrEmpty(ctx.RequestToken) Then Return
        ' An IP admin may continue without a stored token, in which case the request token is an
        ' empty string.
        ctx.RequestToken = If(ctx.RequestToken, "")
        catchUpBusy = True
        ' EnsureAnalyzerTaskEnabledOnce is called before the background load begins.
        EnsureAnalyzerTaskEnabledOnce()
        Task.Run(New Action(AddressOf ctx.LoadRecentAndStatus))
    End Sub

End Class
End Namespace
