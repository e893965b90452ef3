' Renders one chat message into a row panel and maintains the message flow's layout and the bottom
' bar. BuildMessageRow chooses the content control first: a poll panel, an alert panel, a cached
' image thumbnail, or a BubbleBox whose text body is hosted in a RichTextBox. It then adds an
' optional reply quote, a time/read label with a reader popup, the avatar and name for a first
' message from someone else, reaction chips and selection clicks. All widths come from FlowWidth,
' so the flow panel must be sized before rows are built. Rows share form-level state (imageCache,
' imageRequested, expandedMsgs, rtbResizeHandlers, selectWiredRtbs), so rebuilding a row reuses
' cached images and remembered expand states.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    '=========================================================
    '  메시지 렌더 (말풍선 · 시스템 메시지)
    '=========================================================


    ' 본문 RichTextBox 각각에 걸어 둔 ContentsResized 핸들러
    ' 선택 클릭이 배선된 본문 RichTextBox


#Region "메시지 행 렌더"

    ''' <summary>
    ''' samePrev gives a tighter top margin, and for other senders' rows it drops the avatar and
    ''' name. ctx carries the owner and message into delegates that are used later (reply lookup,
    ''' reader filtering).
    ''' </summary>
    Private Function BuildMessageRow(m As ChatMsg, samePrev As Boolean) As Windows.Forms.Panel
        Dim ctx As New MessageRowContext()
        ctx.Owner = Me
        ctx.TargetMessage = m
        ' System messages return here and skip all bubble, quote and label layout.
        If IsSystem(m.Content) Then Return BuildSystemRow(SystemBody(m.Content))

        Dim mine As Boolean = IsMineKey(m.SenderKey)
        Dim cw As Integer = FlowWidth()
        ' Example: FlowWidth 600 gives rowW 576 and maxBubbleW CInt(449.28) = 449. FlowWidth 100
        ' gives rowW 200, and maxBubbleW is clamped up to 180.
        Dim rowW As Integer = Math.Max(200, cw - 24)
        Dim maxBubbleW As Integer = Math.Max(180, CInt(rowW * 0.78))
        Dim bodyFont As Font = GFont(ChatBodyPt(), FontStyle.Regular)
        Dim isImage As Boolean = m.FileId > 0 AndAlso IsImageFile(m.FileName)

        ' 내용 영역(사진/말풍선/알림) 만들기
        Dim content As Windows.Forms.Control
        Dim bubW As Integer, bubH As Integer
        Dim rtb As Windows.Forms.RichTextBox = Nothing
        ' Poll and alert markers are checked before the attachment checks, so they take priority
        ' over any file on the message.
        If IsPoll(m.Content) Then
            content = BuildPollPanel(m, maxBubbleW)
            bubW = content.Width : bubH = content.Height
        ElseIf IsAlert(m.Content) Then
            content = BuildAlertPanel(m, maxBubbleW)
            bubW = content.Width : bubH = content.Height
        ElseIf isImage AndAlso imageCache.ContainsKey(m.FileId) Then
            ' 내려받아 캐싱해 둔 사진은 썸네일로 표시
            Dim img As Image = imageCache(m.FileId)
            Dim maxW As Integer = Math.Min(200, maxBubbleW)
            Dim w As Integer = Math.Min(maxW, img.Width)
            Dim h As Integer = CInt(img.Height * (w / CDbl(img.Width)))
            If h > 240 Then h = 240 : w = CInt(img.Width * (h / CDbl(img.Height)))
            Dim pic As New PictureBox With {.Size = New Size(Math.Max(40, w), Math.Max(40, h)), .SizeMode = PictureBoxSizeMode.Zoom, .Image = img}
            pic.BackColor = clrFlowBg : pic.Cursor = Cursors.Hand
            AddHandler pic.Click, AddressOf ImageThumb_Click
            content = pic : bubW = pic.Width : bubH = pic.Height
        Else
            ' 파일 첨부 메시지는 파일명 + 안내를 함께 표기 (파일명이 없으면 메시지 내용)
            Dim gdiFlags As TextFormatFlags = TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak
            ' The 26 px is the bubble's PadX of 13 on each side.
            Dim bubbleTextWidth As Integer = maxBubbleW - 26
            Dim rowText As String = m.Content
            If m.FileId > 0 Then
                Dim fileName As String = If(m.FileName <> "", m.FileName, m.Content)
                If isImage Then
                    rowText = "[사진] " & fileName & " (불러오는 중...)"
                    ' imageRequested keeps a rebuilt row from requesting the same file again.
                    ' Until imageCache holds the file, the row shows placeholder text, and a later
                    ' build takes the thumbnail branch.
                    If Not imageRequested.Contains(m.FileId) Then
                        imageRequested.Add(m.FileId) : RequestImage(m.FileId)
                    End If
                Else
                    rowText = "[파일] " & fileName & "  (클릭하여 저장)"
                End If
            End If
            ' Trailing whitespace is trimmed so that trailing newlines do not add empty lines to
            ' the measured height.
            If rowText IsNot Nothing Then rowText = rowText.TrimEnd()
            Dim _gm As Size = TextRenderer.MeasureText(rowText, bodyFont, New Size(bubbleTextWidth, Integer.MaxValue), gdiFlags)

            Dim bb As New BubbleBox()
            bb.Font = bodyFont : bb.Text = rowText : bb.PadX = 13 : bb.PadY = 12
            bb.Radius = 16 : bb.BackColor = clrFlowBg
            bb.Size = New Size(_gm.Width + 26 + 2, _gm.Height + 24 + 6)
            bb.BubbleColor = If(mine, clrMineBubble, clrOtherBubble) : bb.TextColor = clrBubbleText
            If Not mine Then bb.BorderColor = clrOtherBorder
            ' The color assignments run in priority order and the last one wins: file colors, then
            ' the green auto-answer style (text only), then the search highlight overriding both.
            If m.FileId > 0 Then
                bb.BubbleColor = If(mine, Color.FromArgb(255, 236, 179), Color.FromArgb(255, 248, 225))
                bb.TextColor = Color.FromArgb(150, 90, 0)
                bb.Cursor = Cursors.Hand : AddHandler bb.Click, AddressOf FileBubble_Click
            End If
            ' 자동 답변은 기본 말풍선과 구분되게 초록색 배경으로 표시
            If m.FileId = 0 AndAlso rowText IsNot Nothing AndAlso rowText.StartsWith(ANSWER_TAG) Then
                bb.BubbleColor = If(chatDark, Color.FromArgb(28, 74, 54), Color.FromArgb(221, 245, 230))
                bb.TextColor = If(chatDark, Color.FromArgb(216, 240, 224), Color.FromArgb(20, 92, 56))
                bb.BorderColor = Color.FromArgb(56, 168, 110)
            End If
            ' 대화 검색 매칭 말풍선 하이라이트
            If searchTerm <> "" AndAlso MessageMatches(m, searchTerm) Then
                bb.BubbleColor = Color.FromArgb(255, 238, 120)
                bb.TextColor = Color.FromArgb(40, 42, 48)
            End If
            ' 텍스트 메시지 본문은 말풍선 안의 RichTextBox(bodyRtb)로 그린다
            If m.FileId = 0 Then
                Dim mRtbW As Integer = _gm.Width + 2
                ' The RichTextBox height is measured separately from the GDI size, plus a slack of
                ' max(5 px, 45% of a line) so the last line is not clipped.
                Dim mRethH As Integer = MeasureRichHeight(rowText, bodyFont, mRtbW)
                mRethH += Math.Max(5, CInt(bodyFont.GetHeight() * 0.45))
                bb.Size = New Size(_gm.Width + 26 + 2, mRethH + 24 + 6)
                Dim mrtb As Windows.Forms.RichTextBox = AcquireBodyRtb()
                mrtb.Font = bodyFont : mrtb.BackColor = bb.BubbleColor : mrtb.ForeColor = bb.TextColor
                ' Tag links the box back to its message and it shares bubbleMenu with the bubble,
                ' so context-menu handlers can resolve the message from either control.
                mrtb.Text = rowText : mrtb.Tag = m : mrtb.ContextMenuStrip = bubbleMenu
                bb.Controls.Add(mrtb) : bb.BodyByChild = True : rtb = mrtb
            End If
            content = bb : bubW = bb.Width : bubH = bb.Height
        End If
        ' Every content kind gets the message Tag and the bubble menu, including polls, alerts and
        ' thumbnails.
        content.Tag = m : content.ContextMenuStrip = bubbleMenu

        ' 답글(인용) 표시 — 말풍선이면 말풍선 안 상단 인용박스, 아니면 별도 인용 패널. 썸네일 있으면 좌측 미리보기.
        Dim replyCtrl As Windows.Forms.Control = Nothing, replyH As Integer = 0
        ' The original message is looked up in displayed through ctx.IsReplyTo. Any failure is
        ' swallowed, so a missing original simply means no thumbnail. A thumbnail appears only
        ' when the original's image is already cached.
        If m.ReplyTo > 0 Then
            Dim rImg As Image = Nothing
            Try
                Dim rm As ChatMsg = displayed.FirstOrDefault(New Func(Of ChatMsg, Boolean)(AddressOf ctx.IsReplyTo))
                If rm IsNot Nothing AndAlso rm.FileId > 0 AndAlso imageCache.ContainsKey(rm.FileId) Then rImg = imageCache(rm.FileId)
            Catch : End Try
            Dim hasThumb As Boolean = (rImg IsNot Nothing)
            ' With a thumbnail the quote shows only the sender; without one it adds the replied
            ' text flattened to one line.
            Dim quoteText As String = If(hasThumb, "↪ " & m.ReplySender, "↪ " & m.ReplySender & ": " & OneLine(m.ReplyText))
            Dim quoteFont As Font = GFont(8.5F, FontStyle.Regular)
            Dim bb As BubbleBox = TryCast(content, BubbleBox)
            ' Bubbles draw the quote themselves: QuoteHeight is 22 with a thumbnail and 18
            ' without, and the bubble grows in height by QuoteHeight - 6.
            If bb IsNot Nothing Then
                Dim thumbD As Integer = If(hasThumb, 22, 18)
                Dim thumbX As Integer = If(hasThumb, thumbD - 6 + 11, 0)
                Dim textW As Integer = maxBubbleW - 22
                Dim mq As Size = TextRenderer.MeasureText(quoteText, quoteFont, New Size(Math.Max(40, textW - thumbX), Integer.MaxValue), TextFormatFlags.NoPrefix Or TextFormatFlags.WordEllipsis)
                bb.QuoteText = quoteText : bb.QuoteImage = rImg : bb.QuoteHeight = thumbD
                bb.QuoteTextColor = If(chatDark, Color.FromArgb(182, 192, 206), Color.FromArgb(92, 98, 110))
                ' 인용박스 폭(썸네일 + 글자 + 좌우여백)이 말풍선보다 넓으면 말풍선을 키운다
                Dim qNeed As Integer = 15 + thumbX + Math.Min(mq.Width, textW - thumbX) + 12
                bb.Size = New Size(Math.Min(maxBubbleW, Math.Max(bb.Width, qNeed)), bb.Height + (thumbD - 6))
                bubW = bb.Width : bubH = bb.Height
            Else
                ' Non-bubble content gets a separate rounded panel placed above it. Its height is
                ' 28 with a thumbnail or the text height + 7 without, and replyH adds a 3 px gap.
                Dim qH As Integer = 20, qThumbW As Integer = If(hasThumb, qH + 8, 0)
                Dim mq As Size = TextRenderer.MeasureText(quoteText, quoteFont, New Size(maxBubbleW - 24 - qThumbW, Integer.MaxValue), TextFormatFlags.WordEllipsis)
                Dim thumbH As Integer = If(hasThumb, qH + 8, mq.Height + 7)
                Dim textLeft As Integer = If(hasThumb, 8 + qH + 6, 12)
                Dim quoteW As Integer = Math.Min(maxBubbleW, Math.Max(bubW, textLeft + mq.Width + 13))
                Dim quote As New Windows.Forms.Panel() : quote.Size = New Size(quoteW, thumbH) : quote.BackColor = If(chatDark, Color.FromArgb(50, 60, 78), Color.FromArgb(229, 234, 242))
                quote.Region = New Region(RoundedPath(New Rectangle(0, 0, quoteW, thumbH), 10))
                If hasThumb Then
                    ' 원본(사진 첨부 메시지)은 모서리 둥근 썸네일
                    Dim thumb As New PictureBox() : thumb.SetBounds(9, (thumbH - qH) \ 2, qH, qH) : thumb.SizeMode = PictureBoxSizeMode.Zoom : thumb.Image = rImg : thumb.BackColor = Color.Transparent : thumb.Region = New Region(RoundedPath(New Rectangle(0, 0, qH, qH), 6)) : quote.Controls.Add(thumb)
                End If
                Dim t As New Windows.Forms.Label() : t.SetBounds(textLeft, 0, Math.Max(20, quoteW - textLeft - 8), thumbH) : t.Font = quoteFont : t.ForeColor = If(chatDark, Color.FromArgb(178, 188, 202), Color.FromArgb(88, 94, 106)) : t.TextAlign = ContentAlignment.MiddleLeft : t.AutoEllipsis = True : t.Text = quoteText : quote.Controls.Add(t)
                replyCtrl = quote : replyH = thumbH + 3
            End If
        End If
        ' 본문 RichTextBox 높이 산정 + 긴 메시지 '더 보기'
        If rtb IsNot Nothing Then
            Dim bbb As BubbleBox = TryCast(content, BubbleBox)
            Dim replyTopR As Integer = 12
            ' 인용박스가 있으면 본문을 그 아래로
            If bbb IsNot Nothing AndAlso bbb.QuoteHeight > 0 Then replyTopR = 6 + bbb.QuoteHeight + 6
            Dim innerW As Integer = Math.Max(20, content.Width - 26)
            Dim lineH As Integer = Math.Max(1, TextRenderer.MeasureText("가", rtb.Font).Height)
            Dim measuredH As Integer = MeasureRichHeight(rtb.Text, rtb.Font, innerW)
            ' The extra min(lineH, measuredH\6) gives taller texts more slack, up to one line.
            measuredH += Math.Max(5, CInt(rtb.Font.GetHeight() * 0.45)) + Math.Min(lineH, measuredH \ 6)
            Dim maxTotalH As Integer = lineH * COLLAPSE_LINES
            ' Collapsing starts only when the body exceeds COLLAPSE_LINES lines by more than three
            ' lines, so a message just over the limit is shown in full instead of hiding one or
            ' two lines.
            Dim mShowMore As Boolean = measuredH > maxTotalH + lineH * 3
            Dim mExpanded As Boolean = expandedMsgs.Contains(m.Num)
            Dim bodyH As Integer = measuredH, moreH As Integer = 0
            If mShowMore Then
                moreH = lineH + 14
                If Not mExpanded Then bodyH = maxTotalH
            End If
            ' The final height is top offset + visible body + optional more/less link + 12 px
            ' bottom padding, and bubH follows it for positioning below.
            content.Height = replyTopR + bodyH + moreH + 12
            bubH = content.Height
            rtb.SetBounds(13, replyTopR, innerW, Math.Max(16, bodyH))
            ' The more/less link sits 2 px under the visible body, and the expanded state comes
            ' from expandedMsgs keyed by m.Num.
            If mShowMore Then AddMoreLessLink(bbb, m, mExpanded, 13, replyTopR + bodyH + 2, innerW)
            ' 전체가 보이는 본문은 내용 크기가 바뀔 때 높이를 따라가게 한다
            If Not mShowMore OrElse mExpanded Then
                Dim resizer As New RichTextResizer()
                resizer.TextBox = rtb
                resizer.Container = content
                Dim mrH As New Windows.Forms.ContentsResizedEventHandler(AddressOf resizer.OnContentsResized)
                rtbResizeHandlers(rtb) = mrH : AddHandler rtb.ContentsResized, mrH
            End If
        End If

        Dim rowPanel As New Windows.Forms.Panel() : rowPanel.BackColor = clrFlowBg : rowPanel.Width = rowW
        ' Consecutive messages get a 2 px top margin instead of 11 px, which visually groups them.
        rowPanel.Margin = If(samePrev, New Windows.Forms.Padding(2, 2, 2, 3), New Windows.Forms.Padding(2, 11, 2, 3))
        rowPanel.Tag = m
        ' 시간 + 읽음 라벨
        Dim lbl As New Windows.Forms.Label()
        lbl.AutoSize = True : lbl.Name = "timeLbl" : lbl.BackColor = clrFlowBg
        lbl.Font = GFont(8.0F + ChatFontIdx(), FontStyle.Regular) : lbl.ForeColor = clrTimeText
        lbl.Text = ReadTimeText(m, mine)
        ctx.Anonymize = (IsGradeRoom(currentRoom) OrElse IsWorkRoom(currentRoom) OrElse ChatWebApi.IsCrossGroup(currentRoom)) OrElse ChatWebApi.IsCrossDm(currentRoom)
        ' Replies in the suggest room never get the reader popup.
        Dim mSuggest As Boolean = (currentRoom = "suggest" AndAlso m.ReplyTo > 0)
        ' 읽은 사람 / 안 읽은 사람 목록 — 시간 라벨 클릭 시 표시
        If lbl.Text.StartsWith("읽음") Then
            If btnTips IsNot Nothing AndAlso readStates IsNot Nothing AndAlso Not mSuggest Then
                Dim nameFilter As New NewNameFilter()
                nameFilter.ReadFilter = ctx
                Dim readers As IEnumerable(Of String) = readStates.Where(New Func(Of ChatRead, Boolean)(AddressOf nameFilter.ReadFilter.IsOtherSenderRead)).Select(New Func(Of ChatRead, String)(AddressOf nameFilter.ReadFilter.GetReaderLabel))
                ' Empty labels are dropped and duplicates merged; the popup is wired only when at
                ' least one reader remains.
                nameFilter.ExistingNames = readers.Where(Function(x) x <> "").Distinct().ToList()
                If nameFilter.ExistingNames.Count > 0 Then
                    Dim popup As New MemberPopupHandler()
                    popup.NameFilter = nameFilter
                    lbl.Cursor = Cursors.Hand
                    popup.MemberName = "읽은 사람 " & popup.NameFilter.ExistingNames.Count & "명" & vbCrLf & CapNameList(popup.NameFilter.ExistingNames, popup.NameFilter.ExistingNames.Count)
                    ' Group rooms append an unread list: members other than the own login id,
                    ' using Item2 or else Item1 as the name, and excluding names already in the
                    ' read list.
                    If ChatWebApi.IsGroupRoom(currentRoom) Then
                        Dim pairs As List(Of Tuple(Of String, String, String)) = GroupMemberPairsCached(currentRoom)
                        If pairs IsNot Nothing Then
                            Dim memberFilter As New GroupMemberFilter()
                            memberFilter.RoomName = ChatWebApi.MyLoginId()
                            Dim others As IEnumerable(Of Tuple(Of String, String, String)) = pairs.Where(New Func(Of Tuple(Of String, String, String), Boolean)(AddressOf memberFilter.IsOtherRoom))
                            Dim rest As List(Of String) = others.Select(Function(mp) If(mp.Item2 <> "", mp.Item2, mp.Item1)).Where(New Func(Of String, Boolean)(AddressOf popup.NameFilter.IsNewMemberName)).Distinct().ToList()
                            If rest.Count > 0 Then popup.MemberName = popup.MemberName & vbCrLf & vbCrLf & "안 읽음 " & rest.Count & "명" & vbCrLf & CapNameList(rest, rest.Count)
                        End If
                    End If
                    AddHandler lbl.Click, AddressOf popup.OnMemberNameClick
                End If
            End If
        End If

        Dim reactX As Integer = 0
        ' There are three layouts. Own rows are right-aligned with the time on the left. Other
        ' senders' follow-up rows start at x=50 with the time on the right. Other senders' first
        ' rows add a 40x40 avatar and a name, with content starting at y=21.
        If mine Then
            ' 우측: 이름 없음, 시간은 말풍선 왼쪽
            Dim bubX As Integer = rowW - bubW
            reactX = bubX
            Dim bubY As Integer = 0
            If replyCtrl IsNot Nothing Then
                ' On own rows the quote is also right-aligned and pushes the bubble down by
                ' replyH.
                replyCtrl.Location = New Point(rowW - replyCtrl.Width, 0) : rowPanel.Controls.Add(replyCtrl) : bubY = replyH
            End If
            content.Location = New Point(bubX, bubY) : rowPanel.Controls.Add(content)
            lbl.Tag = content
            lbl.Location = New Point(Math.Max(0, bubX - lbl.PreferredWidth - 6), bubY + (bubH - lbl.PreferredHeight) \ 2)
            rowPanel.Controls.Add(lbl)
            rowPanel.Height = bubY + bubH + 2
        ElseIf samePrev Then
            ' 좌측 연속 메시지: 이름 없음, 시간은 말풍선 오른쪽
            Dim bubX As Integer = 50 : Dim bubY As Integer = 0
            reactX = bubX
            If replyCtrl IsNot Nothing Then replyCtrl.Location = New Point(50, 0) : rowPanel.Controls.Add(replyCtrl) : bubY = replyH
            content.Location = New Point(bubX, bubY) : rowPanel.Controls.Add(content)
            lbl.Location = New Point(bubX + bubW + 6, bubY + (bubH - lbl.PreferredHeight) \ 2) : rowPanel.Controls.Add(lbl)
            ' The suggest status badge follows the time label and is added only on other senders'
            ' rows.
            AddSuggestStatusBadge(rowPanel, m, lbl.Location.X + lbl.PreferredWidth + 6, lbl.Location.Y)
            rowPanel.Height = bubY + bubH + 2
        Else
            ' 좌측 첫 메시지: 아바타 + 이름
            Dim bx As Integer = 50
            reactX = bx
            Dim av As New AvatarBox()
            av.BackColor = clrFlowBg : av.CircleColor = SenderColor(m.SenderKey)
            av.Text = InitialOf(SenderDisplay(m)) : av.Font = GFont(13.0F, FontStyle.Bold)
            av.Size = New Size(40, 40) : av.Location = New Point(0, 0) : rowPanel.Controls.Add(av)

            Dim sender As New Windows.Forms.Label()
            sender.AutoSize = True : sender.BackColor = clrFlowBg
            sender.Font = GFont(9.0F + ChatFontIdx(), FontStyle.Bold)
            sender.ForeColor = SenderColor(m.SenderKey) : sender.Text = SenderDisplay(m)
            sender.Location = New Point(bx, 0) : rowPanel.Controls.Add(sender)

            ' [이름][+답글]
            Dim bubY As Integer = 21
            If replyCtrl IsNot Nothing Then replyCtrl.Location = New Point(bx, bubY) : rowPanel.Controls.Add(replyCtrl) : bubY += replyH
            content.Location = New Point(bx, bubY) : rowPanel.Controls.Add(content)
            lbl.Location = New Point(bx + bubW + 6, bubY + (bubH - lbl.PreferredHeight) \ 2) : rowPanel.Controls.Add(lbl)
            AddSuggestStatusBadge(rowPanel, m, lbl.Location.X + lbl.PreferredWidth + 6, lbl.Location.Y)
            ' The row is at least 40 px tall so the avatar is never cut off.
            rowPanel.Height = Math.Max(40, bubY + bubH) + 2
        End If
        ' Reaction chips align with the bubble's left edge in all three layouts.
        AddReactionChips(rowPanel, m, reactX, bubW)
        ' 선택 모드: 선택된 메시지 배경 강조 + 클릭 토글
        If selectMode Then
            If IsSelected(m) Then
                Dim selC As Color = If(chatDark, Color.FromArgb(38, 62, 100), Color.FromArgb(201, 224, 248))
                rowPanel.BackColor = selC : content.BackColor = selC
                Dim bbb As BubbleBox = TryCast(content, BubbleBox)
                If bbb IsNot Nothing Then bbb.BorderColor = clrBlue
            End If
            WireSelectClicks(rowPanel, m)
        End If
        Return rowPanel
    End Function

    ''' <summary> 행 안의 모든 컨트롤에 같은 메시지의 선택 토글 클릭을 배선 (본문 RichTextBox는 따로 기록). </summary>
    Private Sub WireSelectClicks(c As Windows.Forms.Control, m As ChatMsg)
        Dim ctx As New SelectClickContext(Nothing)
        ctx.Owner = Me
        ctx.Message = m
        c.Cursor = Cursors.Hand
        AddHandler c.Click, AddressOf ctx.OnToggleSelectClick
        Dim rc As Windows.Forms.RichTextBox = TryCast(c, Windows.Forms.RichTextBox)
        ' A RichTextBox named bodyRtb is recorded in selectWiredRtbs in addition to getting the
        ' click handler.
        If rc IsNot Nothing AndAlso rc.Name = "bodyRtb" Then selectWiredRtbs.Add(rc)
        For Each ch As Windows.Forms.Control In c.Controls : WireSelectClicks(ch, ctx.Message) : Next
    End Sub

    Private Sub ShowEmptyState()
    End Sub

    ''' <summary>
    ''' The label is appended after any existing bottom spacer, so EnsureBottomSpacer must run
    ''' afterwards to move the spacer back to the end.
    ''' </summary>
    Private Sub ShowSystemLine(text As String)
        Dim l As New Windows.Forms.Label()
        l.AutoSize = True : l.Font = GFont(9.5F, FontStyle.Regular) : l.ForeColor = Color.Gray : l.BackColor = clrFlowBg
        l.Text = text : l.Margin = New Windows.Forms.Padding(10, 12, 6, 6)
        messagesFlow.Controls.Add(l)
    End Sub

    ' ---------- 스크롤/레이아웃 ----------
    Private Function FlowWidth() As Integer
        ' When the client area is not yet positive, the outer Width is used so row widths still
        ' get a usable basis.
        Dim w As Integer = messagesFlow.ClientSize.Width
        If w <= 0 Then w = messagesFlow.Width
        Return w
    End Function

    Private Sub EnsureBottomSpacer()
        ' The spacer is recreated if it was disposed, such as when the flow's controls were
        ' cleared. It is 56 px tall.
        If bottomSpacer Is Nothing OrElse bottomSpacer.IsDisposed Then
            bottomSpacer = New Windows.Forms.Panel() : bottomSpacer.Width = 10 : bottomSpacer.Height = 56 : bottomSpacer.Margin = New Windows.Forms.Padding(0)
        End If
        bottomSpacer.BackColor = clrFlowBg
        ' 마지막 메시지가 하단 바에 가리지 않도록 여백 패널을 항상 맨 끝에 둔다
        If messagesFlow.Controls.Contains(bottomSpacer) Then messagesFlow.Controls.SetChildIndex(bottomSpacer, messagesFlow.Controls.Count - 1) Else messagesFlow.Controls.Add(bottomSpacer)
    End Sub

    Private Sub ScrollToBottom()
        ' Layout is forced first so DisplayRectangle includes newly added rows. The 2000 px
        ' overshoot is clamped by AutoScrollPosition to the real maximum.
        messagesFlow.PerformLayout() : messagesFlow.AutoScrollPosition = New Point(0, messagesFlow.DisplayRectangle.Height + 2000)
    End Sub

    Private Sub ForceRedrawMessages()
        ' Invalidate(True) repaints child rows too, and it is skipped before the handle exists.
        If messagesFlow.IsHandleCreated Then messagesFlow.Invalidate(True)
    End Sub

#End Region

#Region "UI 구축: 하단 바 / 버전 라벨"

    ' 하단 바: btnSuggest + 알림 배지 + 빌드 시각 라벨
    Private Sub SetupVersionLabel()
        Try
            Dim versionText As String = ""
            Try
                Dim exePath As String = System.Reflection.Assembly.GetExecutingAssembly().Location
                versionText = File.GetLastWriteTime(exePath).ToString("yyyy-MM-dd HH:mm")
            Catch
            End Try

            ' In the 70 px bar, the 46 px quick panel docks to the top and the 22 px version strip
            ' to the bottom.
            bottomBar = New Windows.Forms.Panel With {.Dock = Windows.Forms.DockStyle.Bottom, .Height = 70, .BackColor = Color.Transparent}
            Dim verPanel As New Windows.Forms.Panel With {.Dock = Windows.Forms.DockStyle.Bottom, .Height = 22, .BackColor = Color.Transparent}
            Dim verLabel As New Windows.Forms.Label With {
                .Text = versionText, .AutoSize = False, .Dock = Windows.Forms.DockStyle.Fill,
                .Font = New Font("맑은 고딕", 8.0F), .TextAlign = ContentAlignment.MiddleCenter,
                .Padding = New Windows.Forms.Padding(0, 0, 0, 2),
                .ForeColor = Color.FromArgb(125, 134, 148), .BackColor = Color.Transparent
            }
            verPanel.Controls.Add(verLabel)
            Dim quickPanel As New Windows.Forms.Panel With {.Dock = Windows.Forms.DockStyle.Top, .Height = 46, .BackColor = Color.Transparent}
            ' A 1 px divider docked at the top of the quick panel separates it from the messages
            ' above. Its color follows chatDark.
            Dim suggLine As New Windows.Forms.Panel With {.Dock = Windows.Forms.DockStyle.Top, .Height = 1, .BackColor = If(chatDark, Color.FromArgb(54, 64, 82), Color.FromArgb(214, 222, 232))}
            quickPanel.Controls.Add(suggLine)
            If btnSuggest IsNot Nothing Then
                btnSuggest.Location = New Point(8, 8) : btnSuggest.Size = New Size(184, 34)
                quickPanel.Controls.Add(btnSuggest) : btnSuggest.BringToFront()
                ' 둥근 알림배지 — btnSuggest와 같은 부모, 우상단
                badgeSuggest = New BadgeBox With {.Size = New Size(24, 24), .Visible = False}
                ' The badge is placed relative to btnSuggest's final bounds, so btnSuggest must be
                ' positioned first; it starts hidden.
                badgeSuggest.Location = New Point(btnSuggest.Right - 30, btnSuggest.Top + 5)
                quickPanel.Controls.Add(badgeSuggest) : badgeSuggest.BringToFront()
            End If
            bottomBar.Controls.Add(quickPanel) : bottomBar.Controls.Add(verPanel)
            roomPanel.Controls.Add(bottomBar)
            bottomBar.SendToBack()   ' Dock=Fill 영역보다 뒤에 → 하단 바가 가장 아래
        Catch
        End Try
    End Sub

#End Region

End Class
End Namespace
