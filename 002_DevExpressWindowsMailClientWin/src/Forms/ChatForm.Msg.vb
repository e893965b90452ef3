' Draws the reaction chips, poll panels and alert panels under chat messages, and recycles the
' RichTextBoxes used for message bodies. Panels read the msgReacts and msgVotes dictionaries,
' which are keyed by message Num. Each user action (toggle a reaction, vote, acknowledge) runs its
' web call on a background task, then reloads reactions or votes for the displayed messages. It
' hands the result to SignalRManager.SetChatData, then uses BeginInvoke to store it and rebuild
' the room with LoadTodayMessages, but only if currentRoom is unchanged. DisposeAllMessages clears
' messagesFlow, returning "bodyRtb" boxes to rtbPool through RecycleBodyRtbs and ReleaseBodyRtb;
' AcquireBodyRtb hands them out again.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Net.Http
Imports System.Text.Json
Imports DevExpress.Data
Imports DevExpress.Utils
Imports DevExpress.Utils.Frames
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraRichEdit
Imports Microsoft.AspNetCore.SignalR.Client


Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

#Region "Fields"

    ' ─── 색/모드 ───

    ' 반응 이모지

    ' ─── 모드 ───

    ' 본문 RTB 풀 (Name="bodyRtb" 만). 보고 영역 RTB는 보관하면 안 됨(global.Clear() 영향 큼).
    ' ContentsResized 핸들러 추적 (이중 부착 방지 + 풀 반납 시 해제)


#End Region

    ''' <summary>
    ''' Takes the room and both Num lists on the calling thread before Task.Run, so the background
    ''' work uses that snapshot. Only messages with a positive Num are queried; poll and alert
    ''' messages also count toward the vote query, because alert acknowledgements are stored as
    ''' votes.
    ''' </summary>
    Private Sub RefreshReactsIfChanged()
        Dim room = currentRoom
        Dim tsNums = displayed.Where(Function(m) m.Num > 0).Select(Function(m) m.Num).ToList()
        Dim pollNums = displayed.Where(Function(m) m.Num > 0 AndAlso (IsPoll(m.Content) OrElse IsAlert(m.Content))) _
                                .Select(Function(m) m.Num).ToList()
        ' Votes are only loaded for these room kinds; in any other room msgVotes becomes an empty
        ' dictionary.
        Dim pollMode = ChatWebApi.IsSchoolRoom(room) OrElse ChatWebApi.IsDmRoom(room) OrElse ChatWebApi.IsGroupRoom(room) OrElse ChatWebApi.IsCrossGroup(room) OrElse IsGradeRoom(room) OrElse IsWorkRoom(room)

        Task.Run(Sub()
                     Dim rs As New Dictionary(Of Long, List(Of ChatReact))()
                     Dim vs As New Dictionary(Of Long, List(Of ChatVote))()
                     ' When a list is empty, the empty dictionary created above is kept, so
                     ' msgReacts and msgVotes are never set to Nothing by this path.
                     If tsNums.Count > 0 Then rs = ChatWebApi.LoadReactions(tsNums)
                     If pollMode AndAlso pollNums.Count > 0 Then vs = ChatWebApi.LoadVotes(pollNums)
                     ' Returns early if the user switched rooms while the web calls ran, so stale
                     ' data is not cached for the wrong room.
                     If room <> currentRoom Then Return ' 이미 다른 룸으로 전환됨
                     SignalRManager.SetChatData(room, rs, vs)
                     Me.BeginInvoke(New System.Action(Sub()
                                                          ' Checked again on the UI thread, because the room
                                                          ' can change between the end of the task and the
                                                          ' moment this callback runs.
                                                          If currentRoom <> room Then Return
                                                          msgReacts = rs
                                                          msgVotes = vs
                                                          LoadTodayMessages(room)
                                                      End Sub))
                 End Sub)
    End Sub
    ''' <summary>
    ''' Adds one pill-shaped chip per distinct reaction below the bubble and grows row.Height to fit
    ''' them. Does nothing when the message has no entry or an empty list.
    ''' </summary>
    Private Sub AddReactionChips(ByVal row As Panel, ByVal m As ChatMsg, ByVal contentX As Integer, ByVal contentW As Integer)
        If Not msgReacts.ContainsKey(m.Num) Then Return
        Dim list = msgReacts(m.Num)
        If list Is Nothing OrElse list.Count = 0 Then Return

        ' 이모지별 건수 + 내가 누른 것 집계
        Dim order As New List(Of String)()
        Dim counts As New Dictionary(Of String, Integer)()
        Dim mine As New HashSet(Of String)()
        For Each r In list
            If Not counts.ContainsKey(r.Emoji) Then
                counts(r.Emoji) = 0
                order.Add(r.Emoji)
            End If
            counts(r.Emoji) += 1
            If IsMineKey(r.SenderKey) Then mine.Add(r.Emoji)
        Next

        ' Each chip is its measured text plus 16 px padding, with a 4 px gap between chips; the
        ' trailing gap is removed afterwards. Example: widths 40 and 36 give totalW 40+4+36+4-4 =
        ' 80.
        Dim f = EmojiChipFont()
        Dim texts As New List(Of String)()
        Dim widths As New List(Of Integer)()
        Dim totalW As Integer = 0
        For Each em In order
            ' em is the stored reaction key; EmojiOf turns it into the glyph shown on the chip.
            Dim t = EmojiOf(em) & " " & counts(em)
            Dim w = TextRenderer.MeasureText(t, f).Width + 16
            texts.Add(t) : widths.Add(w) : totalW += w + 4
        Next
        totalW -= 4

        ' 버블 하단: 사이드에 따라 정렬
        Dim startX As Integer = If(IsMineKey(m.SenderKey), Math.Max(0, contentX + contentW - totalW), contentX)
        ' Chips go 2 px below the current row content; afterwards the row grows to y + 24, which
        ' is 26 px more than before.
        Dim y As Integer = row.Height + 2

        For i As Integer = 0 To order.Count - 1
            Dim em = order(i)
            Dim isMine = mine.Contains(em)
            Dim chip As New Label() With {
                .AutoSize = False, .Height = 22, .Width = widths(i),
                .Text = texts(i), .Font = f, .TextAlign = ContentAlignment.MiddleCenter,
                .Cursor = Cursors.Hand,
                .BackColor = Me.clrFlowBg,
                .ForeColor = If(isMine, Me.clrBlue, Me.clrTimeText)
            }
            chip.Location = New Point(startX, y)
            ' The Tag carries {Num, key} so ReactChip_Click can toggle the same reaction without a
            ' closure.
            chip.Tag = New Object() {m.Num, em}
            chip.Region = New Region(RoundedPath(New Rectangle(0, 0, chip.Width, 22), 11))
            AddHandler chip.Click, AddressOf ReactChip_Click
            row.Controls.Add(chip)
            startX += chip.Width + 4
        Next
        row.Height = y + 22 + 2
    End Sub
    ''' <summary>
    ''' Ignores senders that are not labels or whose Tag is not the object array; a click toggles
    ''' the user's reaction on that message.
    ''' </summary>
    Private Sub ReactChip_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim chip = TryCast(sender, Label) : If chip Is Nothing Then Return
        Dim tg = TryCast(chip.Tag, Object()) : If tg Is Nothing Then Return
        ToggleReactAndRefresh(CLng(tg(0)), CStr(tg(1)))
    End Sub
    ''' <summary>
    ''' ParsePoll yields the question, the option texts and a named-vote flag. If a user key appears
    ''' more than once, myOpt ends as that user's last vote.
    ''' </summary>
    Private Function BuildPollPanel(ByVal m As ChatMsg, ByVal maxW As Integer) As Panel
        Dim parsed = ParsePoll(m.Content)
        Dim q = parsed.Item1, opts = parsed.Item2, isCmt = parsed.Item3
        Dim votes As List(Of ChatVote) = If(msgVotes.ContainsKey(m.Num), msgVotes(m.Num), New List(Of ChatVote)())
        Dim total As Integer = votes.Count
        Dim myOpt As Integer = -1
        For Each v In votes
            If IsMineKey(v.SenderKey) Then myOpt = v.Opt
        Next

        ' Width is clamped to 230–340 px; a maxW below 230 still gives 230.
        Dim w As Integer = Math.Max(230, Math.Min(maxW, 340))
        Dim pp As New Panel() With {.Width = w, .BackColor = If(chatDark, Color.FromArgb(46, 53, 67), Color.White)}
        Dim y = 12

        ' ✅ 질문과 같은 행: 좌측 체크 마크 + 본문(오른쪽)
        Dim okMark As New Panel() With {
            .Size = New Size(18, 18), .Location = New Point(12, y + 2), .BackColor = Color.Transparent}
        AddHandler okMark.Paint, AddressOf BtnPoll_Paint
        pp.Controls.Add(okMark)
        ' The question label width leaves 12 px on each side plus 22 px for the check mark, so it
        ' starts at x = 34.
        Dim qlb As New Label() With {
            .AutoSize = False, .Width = w - 12 - 12 - 22, .Font = New Font("맑은 고딕", 11.0!, FontStyle.Bold), .ForeColor = Me.clrBubbleText, .BackColor = Color.Transparent, .Text = q}
        Dim qh = TextRenderer.MeasureText(qlb.Text, qlb.Font, New Size(w - 12 - 12 - 22, 1000), TextFormatFlags.WordBreak).Height
        qlb.Height = Math.Max(18, qh) : qlb.Location = New Point(34, y) : pp.Controls.Add(qlb)
        Dim qEnd = y + qlb.Height          ' 체크마크와 무관하게 본문 높이 기준
        y = qEnd + 8

        For oi As Integer = 0 To opts.Length - 1
            Dim cnt = votes.Where(Function(v) v.Opt = oi).Count()
            ' CInt rounds to even on .5. For example, 1 of 3 votes gives 33, 2 of 3 gives 67, and
            ' 1 of 8 (12.5) gives 12. The bar width then scales bw by that percentage.
            Dim pct = If(total > 0, CInt(cnt * 100 / total), 0)
            Dim iMine = (myOpt = oi)
            Dim bw = w - 24

            Dim opt As New Panel() With {
                .Width = bw, .Height = 34, .Location = New Point(12, y), .Cursor = Cursors.Hand,
                .BackColor = If(iMine, If(chatDark, Color.FromArgb(44, 58, 86), Color.FromArgb(223, 236, 250)), If(chatDark, Color.FromArgb(38, 45, 60), Color.FromArgb(240, 243, 247)))}
            opt.Region = New Region(RoundedPath(New Rectangle(0, 0, bw, 34), 8))
            opt.Tag = New Object() {m.Num, oi}

            ' 백분율 바 (옅은 파랑, 선택 옵션은 진한 파랑)
            Dim bar As New Panel() With {
                .Width = Math.Max(0, CInt(bw * pct / 100)), .Height = 34, .Location = New Point(0, 0),
                .BackColor = If(iMine, Me.clrBlue, If(chatDark, Color.FromArgb(56, 68, 94), Color.FromArgb(208, 224, 242)))}
            ' The bar is added first; the accent and the labels call BringToFront so they draw
            ' above it.
            opt.Controls.Add(bar)

            ' ✅ 선택된 선택지: 좌측 진한 파란 세로선
            If iMine Then
                Dim accent As New Panel() With {
                    .Width = 4, .Height = 34, .Location = New Point(0, 0), .BackColor = Me.clrBlue}
                opt.Controls.Add(accent)
                accent.BringToFront()
            End If

            Dim t As New Label() With {
                .AutoSize = False, .Width = bw - 72, .Height = 34, .Location = New Point(If(iMine, 12, 10), 0),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Font = New Font("맑은 고딕", 10.0!, If(iMine, FontStyle.Bold, FontStyle.Regular)),
                .ForeColor = If(iMine, If(chatDark, Color.White, Color.FromArgb(30, 90, 160)), Me.clrBubbleText),
                .BackColor = Color.Transparent, .Text = (If(iMine, "✓ ", "")) & opts(oi)}
            opt.Controls.Add(t) : t.BringToFront()
            Dim stat As New Label() With {
                .AutoSize = False, .Width = 62, .Height = 34, .Location = New Point(bw - 64, 0),
                .TextAlign = ContentAlignment.MiddleRight, .Font = New Font("맑은 고딕", 9.0!),
                .ForeColor = Me.clrTimeText, .BackColor = Color.Transparent,
                .Text = cnt & " · " & pct & "%"}
            opt.Controls.Add(stat) : stat.BringToFront()

            ' Per-iteration copies, so each lambda keeps its own option index instead of sharing
            ' the For loop variable.
            Dim pNum As Long = m.Num
            Dim pOpt As Integer = oi
            ' The bar and labels cover the option panel, so each child gets its own click handler;
            ' otherwise clicks on the text would not reach the panel.
            AddHandler opt.Click, AddressOf PollOpt_Click
            AddHandler bar.Click, Sub(s2, e2) VotePollAndRefresh(pNum, pOpt)
            AddHandler t.Click, Sub(s2, e2) VotePollAndRefresh(pNum, pOpt)
            AddHandler stat.Click, Sub(s2, e2) VotePollAndRefresh(pNum, pOpt)
            pp.Controls.Add(opt)
            ' 34 px option height plus a 6 px gap.
            y += 40

            ' 기명투표: 이 선택지에 표한 교사 이름을 연한 회색 줄로 (선택지 바로 아래)
            If isCmt Then
                Dim names = votes.Where(Function(v) v.Opt = oi).Select(Function(v) ChatWebApi.SchoolSenderLabel(v.SenderKey)).Where(Function(s) s <> "").ToList()
                If names.Count > 0 Then
                    Dim nameText As String = "  └ " & String.Join(", ", names)
                    Dim nlb As New Label() With {
                        .AutoSize = False, .Width = bw, .Location = New Point(12, y - 2),
                        .Font = New Font("맑은 고딕", 8.5!), .ForeColor = Me.clrTimeText,
                        .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleLeft,
                        .Text = nameText}
                    Dim nh = TextRenderer.MeasureText(nameText, nlb.Font, New Size(bw, 1000), TextFormatFlags.WordBreak).Height
                    nlb.Height = Math.Max(16, nh)
                    pp.Controls.Add(nlb)
                    y += nlb.Height + 2
                End If
            End If
        Next

        Dim sum As New Label() With {
            .AutoSize = True, .Font = New Font("맑은 고딕", 8.5!), .ForeColor = Me.clrTimeText, .BackColor = Color.Transparent,
            .Text = (If(isCmt, "기명 · 총 ", "총 ")) & total & "표", .Location = New Point(12, y)}
        pp.Controls.Add(sum) : y += 20

        ' Panel height is the accumulated y; the panel is clipped to a rounded rectangle of that
        ' size.
        pp.Height = y
        pp.Region = New Region(RoundedPath(New Rectangle(0, 0, w, y), 14))
        Return pp
    End Function

    ''' <summary>
    ''' Click path for the option panel itself, reading {Num, option index} from its Tag.
    ''' </summary>
    Private Sub PollOpt_Click(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctl = TryCast(sender, Panel) : If ctl Is Nothing Then Return
        Dim tg = TryCast(ctl.Tag, Object()) : If tg Is Nothing Then Return
        VotePollAndRefresh(CLng(tg(0)), CInt(tg(1)))
    End Sub
    ''' <summary>
    ''' Reloads votes only after VotePoll reports success; on failure nothing is refreshed. Only
    ''' votes are reloaded, and Nothing is passed for reactions.
    ''' </summary>
    Private Sub VotePollAndRefresh(ByVal num As Long, ByVal opt As Integer)
        Task.Run(Sub()
                     Dim ok = ChatWebApi.VotePoll(num, opt)
                     If Not ok Then Return
                     Dim room = currentRoom
                     Dim pollNums = displayed.Where(Function(mm) mm.Num > 0 AndAlso (IsPoll(mm.Content) OrElse IsAlert(mm.Content))) _
                                .Select(Function(mm) mm.Num).ToList()
                     Dim vs = ChatWebApi.LoadVotes(pollNums)
                     SignalRManager.SetChatData(room, Nothing, vs)
                     Me.BeginInvoke(New System.Action(Sub()
                                                          If currentRoom <> room Then Return
                                                          msgVotes = vs
                                                          LoadTodayMessages(room)
                                                      End Sub))
                 End Sub)
    End Sub
    ''' <summary>
    ''' Shows the alert body, an acknowledge button and the list of who acknowledged. acked is true
    ''' if any stored vote carries the current user's key.
    ''' </summary>
    Private Function BuildAlertPanel(ByVal m As ChatMsg, ByVal maxW As Integer) As Panel
        Dim body = AlertBody(m.Content)
        Dim votes As List(Of ChatVote) = If(msgVotes.ContainsKey(m.Num), msgVotes(m.Num), New List(Of ChatVote)())
        Dim acked = votes.Any(Function(v) IsMineKey(v.SenderKey))
        Dim total = votes.Count

        Dim w = Math.Max(230, Math.Min(maxW, 340))
        Dim BorderWarm = Color.FromArgb(225, 145, 35)
        Dim ap As New Panel() With {.Width = w, .BackColor = If(chatDark, Color.FromArgb(64, 56, 42), Color.FromArgb(255, 248, 234))}
        Dim y = 12

        Dim lblHead As New Label() With {
            .AutoSize = False, .Width = w - 24, .Height = 22, .Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold),
            .ForeColor = BorderWarm, .BackColor = Color.Transparent, .Text = "📢 알림", .Location = New Point(12, y)}
        ap.Controls.Add(lblHead)
        y += 26

        ' ✅ 본문 — 크게·굵게
        Dim cont As New Label() With {
            .AutoSize = False, .Width = w - 24, .Font = New Font("맑은 고딕", 11.0!, FontStyle.Bold),
            .ForeColor = Me.clrBubbleText, .BackColor = Color.Transparent, .Text = body}
        Dim cH = TextRenderer.MeasureText(body, cont.Font, New Size(w - 24, 1000), TextFormatFlags.WordBreak).Height
        cont.Height = Math.Max(20, cH) : cont.Location = New Point(12, y) : ap.Controls.Add(cont)
        y += cont.Height + 10

        ' ✅ 확인 버튼 (아직 안 누른 사람에게 강조)
        Dim bw = w - 24
        Dim btn As New Button() With {
            .Width = bw, .Height = 34, .Location = New Point(12, y),
            .FlatStyle = FlatStyle.Flat, .Cursor = Cursors.Hand,
            .Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold),
            .Text = If(acked, "✓ 확인함", "클릭해서 확인해주세요")}
        btn.FlatAppearance.BorderSize = 0
        btn.Region = New Region(RoundedPath(New Rectangle(0, 0, bw, 34), 8))
        If acked Then
            btn.BackColor = If(chatDark, Color.FromArgb(56, 70, 56), Color.FromArgb(225, 240, 225))
            btn.ForeColor = If(chatDark, Color.FromArgb(150, 200, 150), Color.FromArgb(55, 135, 70))
        Else
            btn.BackColor = BorderWarm : btn.ForeColor = Color.White
        End If
        ' Hover colour equals the normal colour, so the flat button does not change shade on
        ' mouse-over.
        btn.FlatAppearance.MouseOverBackColor = btn.BackColor
        Dim firstUrl As String = ExtractFirstUrl(body)
        Dim aNum As Long = m.Num, aUrl As String = firstUrl, aAcked As Boolean = acked
        ' The acked state is captured when the panel is built. Once the panel has been rebuilt
        ' after acknowledging, further clicks return immediately in AckAlertAndRefresh.
        AddHandler btn.Click, Sub(sender2, e2) AckAlertAndRefresh(aNum, aAcked)
        ap.Controls.Add(btn)
        y += 40

        ' ✅ 확인 인원: 교사 이름 (alert 패널 전용)
        Dim names = votes.Select(Function(v) ChatWebApi.SchoolSenderLabel(v.SenderKey)).Where(Function(s) s <> "").ToList()
        Dim cntText As String = total & "명 확인"
        If names.Count > 0 Then
            ' Lists at most 12 names. For example, 15 names show the first 12 followed by "외 3명".
            If names.Count > 12 Then
                cntText &= "  ·  " & String.Join(", ", names.Take(12)) & " 외 " & (names.Count - 12) & "명"
            Else
                cntText &= "  ·  " & String.Join(", ", names)
            End If
        End If
        Dim clb As New Label() With {
            .AutoSize = False, .Width = w - 24, .Font = New Font("맑은 고딕", 8.5!), .ForeColor = Me.clrTimeText,
            .BackColor = Color.Transparent, .Text = cntText}
        Dim clbH = TextRenderer.MeasureText(cntText, clb.Font, New Size(w - 24, 1000), TextFormatFlags.WordBreak).Height
        clb.Height = Math.Max(16, clbH) : clb.Location = New Point(12, y) : ap.Controls.Add(clb)
        y += clb.Height + 12

        ap.Height = y
        ap.Region = New Region(RoundedPath(New Rectangle(0, 0, w, y), 14))
        Return ap
    End Function


    ''' <summary>
    ''' Acknowledgement reuses VotePoll with option 0, so alerts share the vote store and pollNums
    ''' includes alert messages. Returns at once if already acknowledged, and stops silently if the
    ''' call fails.
    ''' </summary>
    Private Sub AckAlertAndRefresh(ByVal num As Long, ByVal alreadyAcked As Boolean)
        If alreadyAcked Then Return
        Task.Run(Sub()
                     Dim ok = ChatWebApi.VotePoll(num, 0)   ' ack는 opt=0 고정
                     If Not ok Then Return

                     Dim room = currentRoom
                     Dim pollNums = displayed.Where(Function(mm) mm.Num > 0 AndAlso (IsPoll(mm.Content) OrElse IsAlert(mm.Content))) _
                                .Select(Function(mm) mm.Num).ToList()
                     Dim vs = ChatWebApi.LoadVotes(pollNums)
                     SignalRManager.SetChatData(room, Nothing, vs)
                     Me.BeginInvoke(New System.Action(Sub()
                                                          If currentRoom <> room Then Return
                                                          msgVotes = vs
                                                          LoadTodayMessages(room)
                                                      End Sub))
                 End Sub)

    End Sub
    ''' <summary>
    ''' Returns if m is Nothing. Menu items show reactEmojis(i) but toggle reactNames(i), so both
    ''' arrays must line up by index, and reactNames must be at least as long.
    ''' </summary>
    Private Sub ShowReactPicker(ByVal m As ChatMsg)
        Dim tn = m
        If tn Is Nothing Then Return
        Dim menu As New ContextMenuStrip() : menu.ShowImageMargin = False
        Dim itemFont As New Font("Segoe UI Emoji", 14.0!)
        ' Disposal of the menu and its shared font is deferred with BeginInvoke, so it happens
        ' after the menu finishes closing and any item click has been handled.
        AddHandler menu.Closed, Sub(s As Object, a As ToolStripDropDownClosedEventArgs)
                                    Me.BeginInvoke(New System.Action(Sub()
                                                                         menu.Dispose()
                                                                         itemFont.Dispose()
                                                                     End Sub))
                                End Sub
        For i As Integer = 0 To reactEmojis.Length - 1
            Dim nm = reactNames(i), ev = reactEmojis(i)
            Dim it = menu.Items.Add(ev)
            it.Font = itemFont
            AddHandler it.Click, Sub(sender As Object, args As EventArgs)
                                     ToggleReactAndRefresh(tn.Num, nm)
                                 End Sub
        Next
        menu.Show(Cursor.Position)
    End Sub

    ''' <summary>
    ''' Toggles without checking the result, then always reloads reactions for every displayed
    ''' message with a positive Num. Votes are passed as Nothing.
    ''' </summary>
    Private Sub ToggleReactAndRefresh(ByVal num As Long, ByVal emoji As String)
        Task.Run(Sub()
                     ChatWebApi.ToggleReaction(num, emoji)
                     Dim room = currentRoom
                     Dim nums = displayed.Where(Function(mm) mm.Num > 0).Select(Function(mm) mm.Num).ToList()
                     Dim rs = ChatWebApi.LoadReactions(nums)
                     SignalRManager.SetChatData(room, rs, Nothing)
                     Me.BeginInvoke(New System.Action(Sub()
                                                          If currentRoom <> room Then Return
                                                          msgReacts = rs
                                                          LoadTodayMessages(room)
                                                      End Sub))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Walks backwards so RemoveAt does not shift indexes not yet visited. bottomSpacer is kept.
    ''' </summary>
    Private Sub DisposeAllMessages()
        ' 풀 반납 정책: 본문 RTB(Name="bodyRtb")는 선별 재사용(Clear 후 풀). 그 외는 Dispose.
        For i As Integer = messagesFlow.Controls.Count - 1 To 0 Step -1
            Dim c = messagesFlow.Controls(i)
            If c Is bottomSpacer Then Continue For
            Try
                ' The control is detached first. Body boxes are pulled out of its tree before
                ' Dispose, because disposing a parent also disposes its children. An exception
                ' skips only that control.
                messagesFlow.Controls.RemoveAt(i)
                ' 본문 RTB 선별 재사용 후 나머지 Region/Dispose
                RecycleBodyRtbs(c)
                DisposeRegions(c)
                c.Dispose()
            Catch : End Try
        Next
    End Sub


    ''' <summary>
    ''' A pooled box was cleared on release and keeps the LinkClicked and MouseWheel handlers added
    ''' when it was created, so they are not added again. Its ContentsResized handler was already
    ''' removed.
    ''' </summary>
    Private Function AcquireBodyRtb() As RichTextBox
        If rtbPool.Count > 0 Then
            Dim rtb = rtbPool.Pop()
            ' Clear 후 DetectUrls OFF→ON 토글: 링크 감지 재초기화
            rtb.DetectUrls = False
            rtb.DetectUrls = True
            Return rtb
        Else
            Dim r As New RichTextBox()
            ' The name marks the box for reuse in RecycleBodyRtbs; RichTextBoxes with any other
            ' name are disposed with their parent.
            r.Name = "bodyRtb"
            r.Multiline = True
            r.WordWrap = True
            r.ReadOnly = True
            r.BorderStyle = BorderStyle.None
            r.ScrollBars = RichTextBoxScrollBars.None
            r.DetectUrls = True
            r.TabStop = False
            AddHandler r.LinkClicked, AddressOf BubbleRtb_LinkClicked
            AddHandler r.MouseWheel, AddressOf BubbleRtb_MouseWheel
            Return r
        End If
    End Function

    ''' <summary>
    ''' Depth-first and backwards, because ReleaseBodyRtb removes the box from its parent's Controls
    ''' while the loop runs.
    ''' </summary>
    Private Sub RecycleBodyRtbs(ByVal c As Control)
        For i As Integer = c.Controls.Count - 1 To 0 Step -1
            Dim ch = c.Controls(i)
            Dim rtb = TryCast(ch, RichTextBox)
            If rtb IsNot Nothing AndAlso rtb.Name = "bodyRtb" Then
                ReleaseBodyRtb(rtb)
            Else
                RecycleBodyRtbs(ch)
            End If
        Next
    End Sub

    Private Sub ReleaseBodyRtb(ByVal rtb As RichTextBox)
        Try
            ' ContentsResized 핸들러 해제
            Dim h As ContentsResizedEventHandler = Nothing
            ' Removes the tracked handler so a pooled box does not fire a resize handler left over
            ' from a previous message.
            If rtbResizeHandlers.TryGetValue(rtb, h) Then
                RemoveHandler rtb.ContentsResized, h
                rtbResizeHandlers.Remove(rtb)
            End If
            ' 부모 컨트롤에서 제거
            If rtb.Parent IsNot Nothing Then rtb.Parent.Controls.Remove(rtb)
            ' 태그/컨텍스트 메뉴 비움
            rtb.Tag = Nothing
            rtb.ContextMenuStrip = Nothing

            ' 선택 핸들러가 붙은 RTB이거나 풀 상한 초과 시 Dispose 처리
            If selectWiredRtbs.Remove(rtb) OrElse rtbPool.Count >= RTB_POOL_MAX Then
                rtb.Dispose()
            Else
                rtb.Clear()             ' 본문 초기화
                rtbPool.Push(rtb)       ' 재사용 풀로 반환
            End If
        Catch
            ' Any failure while releasing falls back to disposing the box, ignoring a second
            ' error.
            Try : rtb.Dispose() : Catch : End Try
        End Try
    End Sub

    ' Region을 자식 컨트롤까지 재귀적으로 Dispose
    Private Sub DisposeRegions(ByVal c As Control)
        ' Runs after RecycleBodyRtbs, so pooled boxes are already out of the tree and keep their
        ' regions. Errors are ignored one region at a time.
        Try
            If c.Region IsNot Nothing Then c.Region.Dispose()
        Catch
        End Try
        For Each ch As Control In c.Controls
            DisposeRegions(ch)
        Next
    End Sub


End Class
End Namespace
