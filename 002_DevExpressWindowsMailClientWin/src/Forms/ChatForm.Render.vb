' Rebuilds the chat message list inside messagesFlow and supplies the fonts, date separators,
' system rows and more/less links used by the row builders. RenderAll disposes the old rows,
' resets the per-render state (lastShownDate, lastAppendedMsg, displayedNums) and then feeds each
' message to AppendRow, which reads and updates that same state, so AppendRow is only correct
' after RenderAll's reset. In the "suggest" room, BuildSuggestOrder first reorders the list so
' replies sit under the messages they answer. Fonts come from a cache keyed by size and style.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

#Region "패널"
#End Region

#Region "상태"
        ' 크기·스타일별 글꼴 캐시.
#End Region

#Region "폰트 / 글자 크기"
        Private Function GFont(sizePt As Single,
                                Optional style As FontStyle = FontStyle.Regular) As Font
            ' The size is rounded to one decimal in the key, so 8.54pt Bold and 8.5pt Bold both
            ' map to "8.5|1" and share whichever font was created first.
            Dim Key As String = sizePt.ToString("0.0") & "|" & CInt(style)
            Dim f As Font = Nothing
            ' A cached font is handed out to every caller with the same key, so many controls can
            ' hold one shared instance.
            If _fontCache.TryGetValue(Key, f) Then Return f
            f = New Font("맑은 고딕", sizePt, style)
            _fontCache(Key) = f
            Return f
        End Function

        ''' <summary>
        ''' 이모지(서로게이트)·기호 전용 글꼴 — Segoe UI Emoji 를 명시한다.
        ''' </summary>
        Private Function EmojiChipFont() As Font
            ' Created on first use and reused after that.
            If _emojiChipFont Is Nothing Then _emojiChipFont = New Font("Segoe UI Emoji", 9.0F)
            Return _emojiChipFont
        End Function
#End Region

        Private Sub RenderAll(Optional scrollBottom As Boolean = True)
            ' 일괄배치 시작.
            messagesFlow.SuspendLayout()
            ' 재구성 전 이전 말풍선을 모두 해제.
            DisposeAllMessages()
            ' Clearing these makes the first row of this render always get a date separator and
            ' keeps it from being grouped with a row from the previous render.
            lastShownDate = ""
            lastAppendedMsg = Nothing
            displayedNums.Clear()

            If displayed Is Nothing OrElse displayed.Count = 0 Then
                ShowEmptyState()
            Else
                ' 제안방은 답장을 원글 뒤로 재정렬한 순서로 그린다.
                Dim rendered As List(Of ChatMsg) = If(currentRoom = "suggest", BuildSuggestOrder(displayed), displayed)
                For Each m In rendered
                    ' A failure while building one message is swallowed so the remaining messages
                    ' still render.
                    Try
                        AppendRow(m)
                    Catch
                    End Try
                Next
                ' Nothing was added, for example because the department filter rejected every
                ' message, so the empty state is shown instead of a blank list.
                If messagesFlow.Controls.Count = 0 Then ShowEmptyState()
            End If
            EnsureBottomSpacer()
            ' 일괄배치를 먼저 해제해야 아래 스크롤이 실제 레이아웃 위에서 수행된다.
            messagesFlow.ResumeLayout(True)
            ' Records the client width once layout has run.
            lastRenderWidth = messagesFlow.ClientSize.Width

            PositionNewMsgButton()
            If scrollBottom Then ScrollToBottom()
        End Sub

        ''' <summary>제안방 순서: 답장이 아닌 메시지마다 그 뒤에 그 메시지를 가리키는 답장을
        ''' 재귀적으로 이어 붙인다. 이미 배치된 메시지는 다시 배치하지 않는다.</summary>
        Private Function BuildSuggestOrder(src As List(Of ChatMsg)) As List(Of ChatMsg)
            ' With fewer than two messages there is nothing to reorder, so the same list instance
            ' is returned.
            If src Is Nothing OrElse src.Count < 2 Then Return src
            ' 표시 구간에 있는 메시지 번호.
            Dim nums As New HashSet(Of Long)
            For Each m In src
                If m.Num > 0 Then nums.Add(m.Num)
            Next

            ' 답장 대상 번호 → 그 메시지에 단 답장 목록.
            Dim hit As New Dictionary(Of Long, List(Of ChatMsg))
            For Each m In src
                ' Only replies whose target is inside src count here. A reply to a message outside
                ' the range stays a root at its original position.
                If m.ReplyTo > 0 AndAlso nums.Contains(m.ReplyTo) Then
                    Dim lst As List(Of ChatMsg) = Nothing
                    If Not hit.TryGetValue(m.ReplyTo, lst) Then
                        lst = New List(Of ChatMsg)
                        hit(m.ReplyTo) = lst
                    End If
                    lst.Add(m)
                End If
            Next
            If hit.Count = 0 Then Return src

            ' 구간 안의 메시지에 단 답장들.
            Dim cited As New HashSet(Of ChatMsg)
            For Each kv In hit
                For Each mm In kv.Value
                    cited.Add(mm)
                Next
            Next
            Dim sug As New List(Of ChatMsg)(src.Count)
            Dim rep As New HashSet(Of ChatMsg)
            ' 재귀 배치 함수(자기 자신을 참조해야 해서 먼저 선언).
            Dim emit As Action(Of ChatMsg) = Nothing
            ' The rep check stops a message from being placed twice and ends recursion if replies
            ' point at each other in a loop.
            emit = Sub(root As ChatMsg)
                       If rep.Contains(root) Then Return
                       rep.Add(root)
                       sug.Add(root)
                       Dim lst As List(Of ChatMsg) = Nothing
                       If hit.TryGetValue(root.Num, lst) Then
                           For Each cm In lst
                               emit(cm)
                           Next
                       End If
                   End Sub

            ' 답장이 아닌 메시지부터 배치하고 그 뒤에 답장을 잇는다.
            For Each m In src
                ' For example, src [1, 2→1, 3, 4→2] emits 1, then 2, then 4 through the recursion,
                ' then 3, giving 1, 2, 4, 3.
                If Not cited.Contains(m) Then emit(m)
            Next
            ' 아직 배치되지 않은 메시지는 원래 순서대로 뒤에 붙인다.
            For Each s In src
                ' Replies reachable only through a loop are never emitted as roots, so they are
                ' added here in their original order.
                If Not rep.Contains(s) Then sug.Add(s)
            Next
            Return sug
        End Function

        Private Sub AppendRow(m As ChatMsg)
            ' The number is recorded before the filter, so messages hidden by the department
            ' filter still count as displayed.
            If m.Num > 0 Then displayedNums.Add(m.Num)

            If Not PassesDeptFilter(m) Then Return

            ' 날짜가 바뀌면 구분선 생성.
            Dim dk = ParseDateKey(m.Time)
            ' An empty date key adds no separator and leaves the current grouping alone.
            If dk <> "" AndAlso dk <> lastShownDate Then
                AddDateSeparator(DateLabel(m.Time))
                lastShownDate = dk
                ' Clearing the last message stops a row from being grouped across a date
                ' separator.
                lastAppendedMsg = Nothing
            End If

            ' 묶음 판정: 직전 메시지 발신자가 같고 답장이 아니어야 함.
            Dim g = lastAppendedMsg IsNot Nothing AndAlso
                    lastAppendedMsg.SenderKey = m.SenderKey AndAlso
                    m.ReplyTo = 0

            ' The second argument is true when the previous row has the same sender and this
            ' message is not a reply.
            messagesFlow.Controls.Add(BuildMessageRow(m, g))
            lastAppendedMsg = m
        End Sub

        Private Sub AddDateSeparator(text As String)
            Dim fw As Integer = FlowWidth()
            Dim pill As New BubbleBox With {.BubbleColor = clrDatePill, .BackColor = clrFlowBg,
                .TextColor = Color.FromArgb(90, 95, 105), .Font = GFont(8.5F), .PadX = 14,
                .PadY = 5, .Radius = 12, .Text = text}
            Dim ps = TextRenderer.MeasureText(text, pill.Font)
            ' The pill is the measured text plus padding on both sides. For example, 60×15 text
            ' becomes 88×25.
            pill.Size = New Size(ps.Width + pill.PadX * 2, ps.Height + pill.PadY * 2)
            Dim sp As New Panel With {.BackColor = clrFlowBg, .Width = fw - 24,
                                      .Height = pill.Height + 6, .Margin = New Padding(2, 6, 2, 6)}
            ' Centred horizontally and clamped to 0 when the pill is wider than its panel.
            pill.Location = New Point(Math.Max(0, (sp.Width - pill.Width) \ 2), 2)
            sp.Controls.Add(pill)
            messagesFlow.Controls.Add(sp)
        End Sub

        ''' <summary>
        ''' 시스템 메시지 행 — 가운데 pill 스타일로 표시.
        ''' </summary>
        Private Function BuildSystemRow(text As String) As Panel
            ' Uses the same layout as the date separator, but the text colour follows chatDark and
            ' the panel is returned rather than added.
            Dim fw As Integer = FlowWidth()
            Dim bubBg As Color = clrDatePill
            Dim bubFore As Color = If(chatDark, Color.FromArgb(150, 160, 175), Color.FromArgb(120, 128, 140))
            Dim pill As New BubbleBox With {.BubbleColor = bubBg, .BackColor = clrFlowBg,
                .TextColor = bubFore, .Font = GFont(8.5F), .PadX = 14,
                .PadY = 5, .Radius = 12, .Text = text}
            Dim ps = TextRenderer.MeasureText(text, pill.Font)
            pill.Size = New Size(ps.Width + pill.PadX * 2, ps.Height + pill.PadY * 2)
            Dim sp As New Panel With {.BackColor = clrFlowBg, .Width = fw - 24,
                                      .Height = pill.Height + 6, .Margin = New Padding(2, 6, 2, 6)}
            pill.Location = New Point(Math.Max(0, (sp.Width - pill.Width) \ 2), 2)
            sp.Controls.Add(pill)
            Return sp
        End Function

        Private Sub AddMoreLessLink(bubble As BubbleBox, m As ChatMsg, expanded As Boolean,
                                     left As Integer, top As Integer, width As Integer)
            If bubble Is Nothing Then Return

            Dim sep As New Panel()
            ' A 1px divider at the top of the link area, at least 20px wide.
            sep.SetBounds(left, top, Math.Max(20, width), 1)
            sep.BackColor = If(chatDark,
                    Color.FromArgb(70, 255, 255, 255), Color.FromArgb(45, 0, 0, 0))
            bubble.Controls.Add(sep)

            Dim lbl As New Label With {
                .AutoSize = False,
                .TextAlign = ContentAlignment.MiddleCenter,
                .Font = GFont(Math.Max(8.0F, ChatBodyPt() - 0.5F), System.Drawing.FontStyle.Bold),
                .ForeColor = bubble.TextColor,
                .BackColor = bubble.BubbleColor,
                .Cursor = Cursors.Hand,
                .Text = If(expanded, "접기 ▲", "전체보기 ▾")
            }
            ' Height is one line of the label font plus 8px of padding.
            Dim lineH As Integer = TextRenderer.MeasureText("가", lbl.Font).Height + 8
            lbl.SetBounds(left, top + 4, Math.Max(20, width), lineH)
            ' The handler captures m and toggles expansion by message number.
            AddHandler lbl.Click, Sub() ToggleMsgExpand(m.Num)
            bubble.Controls.Add(lbl)
            ' Brought to the front so the label is not covered by other controls in the bubble.
            lbl.BringToFront()
        End Sub

    End Class
End Namespace
