' Builds one two-column card panel for a suggestion message. The left column holds the type and
' status badges, the sender line, the original text, image thumbnails, attachment buttons and sent
' answers, with an action row below them. The right column is a rounded plan panel with the
' status, the plan text, an editable reply box with a send button and an optional code-proposal
' section. Every height is measured with TextRenderer before any control is created, so the card
' size is fixed first and each control is then placed at the precomputed offsets. The card's Tag
' carries the message, the reload callback and the reply box for the handlers wired by method
' reference.
Imports System.Drawing.Drawing2D

Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms

Partial Public Class ChatForm
    Inherits EduStdForm


    ''' <summary>
    ''' Works in two passes: it first derives all geometry from the dialog width and the measured
    ''' text, then builds controls at exactly those y positions. Any change to a spacing constant in
    ''' the build pass needs the matching change in the measuring pass, or controls will overlap or
    ''' be clipped. imgs and atts may be Nothing, and an empty list is treated the same way.
    ''' </summary>
    Private Function MakeSuggestCard(m As ChatMsg, st As String, note As String,
                                     bodyText As String, answers As List(Of ChatMsg),
                                     dark As Boolean, fg As Color, subFg As Color,
                                     reload As Action, dlg As Form,
                                     Optional imgs As List(Of ChatMsg) = Nothing,
                                     Optional atts As List(Of ChatMsg) = Nothing) As Panel
        ' The card is 56 narrower than the dialog but never below 560. Example: dlg.Width 1000
        ' gives cw 944, col (944-28-16)\2 = 450, rx 14+450+16 = 480 and rw 944-480-14 = 450. When
        ' cw is odd, the integer division leaves the spare pixel to the right column.
        Dim cw As Integer = Math.Max(560, dlg.Width - 56)
        Dim pad As Integer = 14, gap As Integer = 16
        Dim col As Integer = (cw - pad * 2 - gap) \ 2          ' 좌/우 칼럼 폭 (같음)
        Dim rx As Integer = pad + col + gap                    ' 우측 칼럼 시작 x
        Dim rw As Integer = cw - rx - pad                      ' 우측 칼럼 폭
        ' An empty status is shown as the default label, and that label also picks the status
        ' colours below. The done flag still uses the raw st.
        Dim sj As String = If(String.IsNullOrEmpty(st), "접수", st)
        Dim done As Boolean = IsSuggestDone(st)
        ' Falls back from bodyText to the message content, then to an empty string, so later
        ' measuring and TextBox.Text never get Nothing.
        Dim bodyStr As String = If(Not String.IsNullOrEmpty(bodyText), bodyText, If(m.Content, ""))

        ' ── 2단 사전 측정(이미지 있는 카드는 행이 늘어남) ──
        Dim fBody As New Font("맑은 고딕", 12.5F), fPlan As New Font("맑은 고딕", 12.0F), fDraft As New Font("맑은 고딕", 11.5F)
        ' An empty body is measured with a placeholder, although the TextBox itself shows an empty
        ' string. This still reserves one line of height. The flags match the multiline TextBox
        ' wrapping so the measured height fits the box.
        Dim origH As Integer = TextRenderer.MeasureText(If(String.IsNullOrEmpty(bodyStr), "(내용 없음)", bodyStr),
                                fBody, New Size(col, Integer.MaxValue), TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak).Height
        ' Adds 4 of slack and keeps at least 22. For example, a measured 60 gives an oh of 64.
        Dim oh As Integer = Math.Max(22, origH + 4)
        ' 본문 행(38 + oh) + 이미지 행 + 첨부 행(첨부 있을 때) + 하단 여백까지 합산.
        Dim imgRowH As Integer = If(imgs IsNot Nothing AndAlso imgs.Count > 0, 132, 0)
        ' Reserves 36 per attachment button (30 high plus 6 gap) plus 6. For example, two files
        ' reserve 78.
        Dim attRowH As Integer = If(atts IsNot Nothing AndAlso atts.Count > 0, atts.Count * 36 + 6, 0)
        ' The text width leaves 24 of inset and 128 for the edit and delete buttons placed at
        ' col-128 and col-64. For example, col 450 gives 298.
        Dim fAns As New Font("맑은 고딕", 11.5F), answerTextW As Integer = col - 24 - 128 ' 라벨 24 + 수정/삭제 버튼(64 x 2)
        Dim ansH As New List(Of Integer)()
        Dim ansTopExtra As Integer = 0
        ' ansTopExtra sums 20 for the header plus each answer box and its 6 gap. For example,
        ' answers measuring 20 and 40 give boxes of 32 and 52, so the total is 20+38+58 = 116.
        ' ansH keeps each box height in answer order for the build loop.
        If answers IsNot Nothing AndAlso answers.Count > 0 Then
            ansTopExtra = ansTopExtra + 20
            For Each a In answers
                Dim ah As Integer = TextRenderer.MeasureText(StripAnswer(a.Content), fAns, New Size(answerTextW, Integer.MaxValue),
                                    TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak).Height
                ' Keeps each answer box at least 26 high, with 12 of room around the label.
                Dim hh As Integer = Math.Max(26, ah + 12)
                ansH.Add(hh)
                ansTopExtra = ansTopExtra + hh + 6
            Next
        End If
        ' Example: oh 64 with no images or attachments puts the answer header at 38+64+10 = 112.
        Dim ansTopY As Integer = 38 + oh + imgRowH + attRowH + 10 ' 본문 → (첨부)이미지 → 보낸 답변(있을 때)
        ' With the answers above, contentH is 112+116+6 = 234. Without answers it is the bottom of
        ' the body, image and attachment rows plus 12. contentH is also the y of the action button
        ' row.
        Dim contentH As Integer = If(answers IsNot Nothing AndAlso answers.Count > 0,
                                     ansTopY + ansTopExtra + 6, 38 + oh + imgRowH + attRowH + 12)
        ' Adds the 32-high action row plus a 12 margin to give the left column's total height.
        Dim ansBottom As Integer = contentH + 32 + 12                              ' 액션바에 겹치지 않는 본문 하단
        Dim planText As String = SuggestPlanText(m, st, note)
        Dim draftText As String = ParseAnswerDraft(note)
        ' The right column content is inset 14 on each side of the plan panel.
        Dim colW As Integer = rw - 28
        Dim planH As Integer = TextRenderer.MeasureText(planText, fPlan, New Size(colW, Integer.MaxValue),
                               TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak).Height
        Dim draftH As Integer = 0
        If draftText <> "" Then draftH = TextRenderer.MeasureText(draftText, fDraft, New Size(colW, Integer.MaxValue),
                                         TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak).Height
        ' 우측 칼럼은 라벨·제목·설명·라벨·입력박스(자동확장) + 전송행 순으로 쌓인다.
        Dim yTitle As Integer = 60 + planH                                            ' "처리 예정" 제목
        ' yTitle is the bottom of the plan-text label, which starts at 60. The reply label goes 12
        ' below it and the reply box 22 below that. Example: planH 40 gives yTitle 100, yPara 112
        ' and yDraftLbl 134.
        Dim yPara As Integer = yTitle + 12                                         ' 안내 문단
        Dim yDraftLbl As Integer = yPara + 22                                         ' "답장" 라벨
        ' The reply box grows with the draft but stays between 60 and 240, and its vertical
        ' scrollbar covers longer drafts. For example, an empty draft gives 60 and a 300-high
        ' draft gives 240.
        Dim draftBoxH As Integer = Math.Max(60, Math.Min(240, draftH + 28))           ' 박스 높이(텍스트에 맞게, 60~240)
        ' Continuing the example, a 60-high box gives postY 134+60+8 = 202 and a send-row bottom
        ' of 234.
        Dim postY As Integer = yDraftLbl + draftBoxH + 8                              ' 전송 버튼 줄
        Dim sendRowBottom As Integer = postY + 32                                     ' 전송 버튼 하단
        ' 답변에서 제안유형을 파싱한다. 코드 제안 패널은 오류/기능개선 유형이거나
        ' 코드 제안이 이미 있을 때 뜬다.
        Dim sType As String = ParseSuggestType(note)
        ' The code panel appears for the two listed types or whenever a stored proposal exists,
        ' even when the type is different or missing.
        Dim hasCodeProp As Boolean = HasCodeProposal(m.Num)
        Dim showCodePanel As Boolean = (sType = "오류" OrElse sType = "기능개선") OrElse hasCodeProp
        ' 저장된 수정 요약 — 카드에 표시
        Dim propSum As String = If(hasCodeProp, CleanupSummary(LoadProposalSummary(m)), "")
        Dim sumH As Integer = 0
        ' The summary label is capped at 110 high, so longer summaries are clipped inside it.
        If propSum <> "" Then sumH = Math.Min(110, TextRenderer.MeasureText(propSum, fAns, New Size(colW, Integer.MaxValue),
                                       TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak).Height + 4)
        Dim propDiff As String = If(hasCodeProp, LoadProposalDiff(m.Num), "")
        ' The 150-high code box is reserved only when the stored diff text is not empty.
        Dim codeTA As Integer = If(propDiff <> "", 150, 0)                            ' 제안 코드 텍스트박스(드래그 복사용)
        ' The code header sits 46 below the send row. For example, a send-row bottom of 234 gives
        ' 280.
        Dim yCodeLbl As Integer = sendRowBottom + 32 + 14                     ' 그 아래 "코드 제안" 헤더
        Dim codeStack As Integer = 0
        ' These increments must match the curY advances in the build section (22, sumH+8,
        ' 18+codeTA+8). For example, sumH 50 with a diff gives 22+58+176+36 = 292, so
        ' suggestBottom is 280+292 = 572.
        If showCodePanel Then                                                         ' 코드 제안 스택 전체 높이
            codeStack = 22                                                            ' 헤더 아래부터
            If sumH > 0 Then codeStack = codeStack + (sumH + 8)                       ' 수정 요약 영역+간격
            If codeTA > 0 Then codeStack = codeStack + (18 + codeTA + 8)              ' "제안 코드" 라벨+박스+간격
            codeStack = codeStack + 36                                  ' 버튼 줄 + 하단 여백
        End If
        ' Without the code panel, the right column ends 32 below the send row.
        Dim suggestBottom As Integer = If(showCodePanel, yCodeLbl + codeStack, sendRowBottom + 32) ' 제안 카드 본문 하단
        ' The card height is whichever column is taller. The right column is measured with 12
        ' above and below the plan panel.
        Dim ch As Integer = Math.Max(ansBottom, 12 + suggestBottom + 12)

        ' The card gets its final size before any child is added. All child positions are relative
        ' to it.
        Dim card As New Panel With {.Size = New Size(cw, ch), .Margin = New Padding(0, 0, 0, 10),
                               .BackColor = If(dark, Color.FromArgb(48, 56, 76), Color.FromArgb(247, 249, 252))}
        ' Clips the card to the rounded path built for its full rectangle with radius 8.
        card.Region = New Region(RoundedPath(New Rectangle(0, 0, cw, ch), 8))

        ' ── 제안 카드 안의 직접 입력(전송 버튼 위 답변 수정 입력칸) ──
        Dim draftBox As New TextBox With {.Multiline = True, .ScrollBars = ScrollBars.Vertical,
            .Location = New Point(14, yDraftLbl), .Size = New Size(colW, draftBoxH),
            .Font = New Font("맑은 고딕", 12.0F), .BorderStyle = BorderStyle.FixedSingle,
            .BackColor = If(dark, Color.FromArgb(30, 36, 50), Color.White),
            .ForeColor = If(dark, Color.FromArgb(228, 233, 242), Color.FromArgb(40, 45, 55))}
        ' The reply box is prefilled only when a draft could be parsed from the note. Otherwise it
        ' starts empty.
        If draftText <> "" Then draftBox.Text = draftText
        ' Keeps the message, the reload callback and the reply box with the card, because the
        ' handlers below are attached by method reference with no per-card arguments.
        card.Tag = New SuggestCardCtx With {.Msg = m, .Reload = reload, .Draft = draftBox}

        ' 타입 배지 — 접수 배지 옆 같은 줄(한 줄로)
        Dim bxType As Integer = pad, hasType As Boolean = Not String.IsNullOrEmpty(sType)
        ' With no parsed type, the badge is gray and invites choosing one. Clicking it opens the
        ' type popup for this message either way.
        Dim typeBadge As New Label With {.AutoSize = True, .BackColor = If(hasType, TypeBg(sType), Color.FromArgb(120, 130, 145)),
                                    .ForeColor = Color.White, .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold),
                                    .Padding = New Padding(5, 2, 5, 2),
                                    .Text = If(hasType, sType & "  ▾", "＋ 유형"),
                                    .Location = New Point(bxType, 12), .Cursor = Cursors.Hand}
        AddHandler typeBadge.Click, Sub() ShowTypePopup(m)
        card.Controls.Add(typeBadge)
        ' Advances x by the badge's preferred width, so the status badge sits 6 to its right on
        ' the same row.
        bxType += typeBadge.PreferredWidth + 6
        ' 상태 배지
        Dim plv As Label = New Label With {.AutoSize = True, .BackColor = StatusBg(sj), .ForeColor = Color.White,
                                           .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .Padding = New Padding(5, 2, 5, 2),
                                           .Text = sj, .Location = New Point(bxType, 12)}
        card.Controls.Add(plv)
        bxType += plv.PreferredWidth + 10
        ' The sender and time label fills the rest of the left column after both badges, up to
        ' pad+col.
        card.Controls.Add(New Label With {.AutoSize = False, .Location = New Point(bxType, 12),
            .Size = New Size(pad + col - bxType, 20), .Font = New Font("맑은 고딕", 10.5F),
            .ForeColor = subFg, .BackColor = Color.Transparent,
            .Text = SenderDisplayFor(m, "suggest") & "   ·   " & m.Time, .TextAlign = ContentAlignment.MiddleLeft})
        ' 원문 (왼쪽 칼럼) — 드래그로 선택·블록화 복사 가능(TextBox 읽기전용)
        Dim tb As New TextBox With {.Text = bodyStr, .Multiline = True, .ReadOnly = True, .BorderStyle = BorderStyle.None,
            .Location = New Point(pad, 38), .Size = New Size(col, oh),
            .Font = fBody, .ForeColor = fg, .BackColor = If(dark, Color.FromArgb(48, 56, 76), Color.FromArgb(247, 249, 252)),
            .TabStop = False, .Cursor = Cursors.IBeam}
        ' The original text is a borderless read-only TextBox, so it can be selected and copied,
        ' and it is sized to the height oh measured earlier.
        card.Controls.Add(tb)
        ' 첨부된 이미지 (원문 아래, 작게)
        Dim ioy As Integer = 38 + oh + 6
        ' The image row is 132 high: a 6 offset, a 120-high thumbnail and spacing.
        If imgRowH > 0 Then
            Dim ix As Integer = pad
            For Each im In imgs
                ' Thumbnails step 176 apart and stop when the next one would pass the column edge.
                ' For example, with col 450 the boxes at x 14 and 190 fit, and the third at 366
                ' would end at 534 > 464, so it is skipped.
                If ix + 168 > pad + col Then Exit For  ' 폭을 넘는 이미지는 생략
                Dim fid As Integer = im.FileId, imFileName As String = If(im.FileName, "image.png")
                Dim pb As New PictureBox With {.Location = New Point(ix, ioy), .Size = New Size(168, 120), .Tag = im,
                    .SizeMode = PictureBoxSizeMode.Zoom, .Cursor = Cursors.Hand,
                    .BackColor = If(dark, Color.FromArgb(34, 40, 56), Color.FromArgb(232, 236, 242)),
                    .BorderStyle = BorderStyle.FixedSingle}
                card.Controls.Add(pb)
                ix += 176
                ' The download, decoding and scaling run off the UI thread. Any failure leaves the
                ' empty framed box in place.
                Task.Run(Sub()
                             Dim src As Image = Nothing
                             Try
                                 Dim f = ChatWebApi.DownloadFile(fid)
                                 If f IsNot Nothing AndAlso f.Item2 IsNot Nothing Then src = Image.FromStream(New System.IO.MemoryStream(f.Item2))
                             Catch
                             End Try
                             If src Is Nothing Then Return
                             Dim th As Image = ScaleImage(src, 168, 120)
                             Try
                                 ' The finished thumbnail is posted to the UI thread only if the
                                 ' box already has a window handle. Otherwise it is not assigned.
                                 If pb.IsHandleCreated Then
                                     pb.BeginInvoke(Sub()
                                                        ' The box may have been disposed before the posted
                                                        ' delegate runs, so it is checked again on the UI
                                                        ' thread.
                                                        If Not pb.IsDisposed Then pb.Image = th
                                                    End Sub)
                                 End If
                             Catch
                             End Try
                         End Sub)
                ' The PictureBox Tag holds the image message for the shared click handler.
                AddHandler pb.Click, AddressOf OnImageClick
            Next
        End If
        ' 첨부된 파일 (이미지 아래 — 클릭 시 다운로드/실행)
        Dim aty As Integer = 38 + oh + imgRowH + 4
        If attRowH > 0 Then
            For Each at In atts
                ' fid and fname are declared inside the loop, so each button's lambda captures its
                ' own file and not the last one.
                Dim fid As Integer = at.FileId, fname As String = If(String.IsNullOrEmpty(at.FileName), "첨부파일", at.FileName)
                ' Buttons are at most 380 wide, or narrower in a small column.
                Dim bt As New Button With {.Text = "📎 " & fname, .AutoSize = False,
                    .Size = New Size(Math.Min(col, 380), 30), .Location = New Point(pad, aty),
                    .FlatStyle = FlatStyle.Flat, .TextAlign = ContentAlignment.MiddleLeft, .Cursor = Cursors.Hand,
                    .BackColor = If(dark, Color.FromArgb(58, 54, 34), Color.FromArgb(255, 248, 225)),
                    .ForeColor = If(dark, Color.FromArgb(240, 220, 150), Color.FromArgb(150, 90, 0)),
                    .Font = New Font("맑은 고딕", 10.5F)}
                bt.FlatAppearance.BorderColor = If(dark, Color.FromArgb(110, 100, 60), Color.FromArgb(226, 205, 130))
                bt.FlatAppearance.BorderSize = 1
                AddHandler bt.Click, Sub() DownloadOrOpenFile(fid, fname)
                card.Controls.Add(bt)
                ' The step per file matches the atts.Count * 36 used for attRowH
                ' above.
                aty += 36
            Next
        End If
        ' 보낸 답변 박스들 — 있으면 왼쪽 칼럼에 쌓는다.
        If answers IsNot Nothing AndAlso answers.Count > 0 Then
            ' The header takes the first 20 of the answer area, the same 20 added to ansTopExtra.
            card.Controls.Add(New Label With {.Text = "📤 보낸 답변", .AutoSize = False, .Location = New Point(pad, ansTopY), .Size = New Size(col, 18),
                                    .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(40, 170, 90), .BackColor = Color.Transparent})
            Dim ansY As Integer = ansTopY + 20
            For i As Integer = 0 To answers.Count - 1
                ' ansH was filled in the same order as answers, so index i pairs each answer with
                ' its measured height.
                Dim a As ChatMsg = answers(i), ansH1 As Integer = ansH(i)
                Dim pnl As New Panel With {.Location = New Point(pad, ansY), .Size = New Size(col, ansH1),
                    .BackColor = If(dark, Color.FromArgb(34, 66, 50), Color.FromArgb(228, 245, 235))}
                pnl.Region = New Region(RoundedPath(New Rectangle(0, 0, col, ansH1), 6))
                ' The label height is ansH1 - 12, the inverse of hh = ah + 12 used when
                ' measuring.
                pnl.Controls.Add(New Label With {.Text = StripAnswer(a.Content), .AutoSize = False, .Location = New Point(10, 6),
                    .Size = New Size(answerTextW, ansH1 - 12), .Font = fAns,
                    .ForeColor = If(dark, Color.FromArgb(206, 236, 218), Color.FromArgb(30, 95, 60)),
                    .BackColor = Color.Transparent, .TextAlign = ContentAlignment.TopLeft})
                ' The edit and delete buttons are 58 wide, placed inside the 128 that answerTextW
                ' left free at the panel's right.
                Dim editBtn As New Button With {.Text = "✏ 수정", .Size = New Size(58, 20), .Location = New Point(col - 128, 4),
                    .FlatStyle = FlatStyle.Flat,
                    .BackColor = If(dark, Color.FromArgb(46, 84, 66), Color.FromArgb(206, 236, 220)),
                    .ForeColor = If(dark, Color.FromArgb(200, 235, 214), Color.FromArgb(28, 110, 70)),
                    .Font = New Font("맑은 고딕", 9.5F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                editBtn.FlatAppearance.BorderSize = 0
                ' Editing is wired to the card's reply box and to this answer.
                WireAnswerEdit(editBtn, draftBox, a)
                pnl.Controls.Add(editBtn)
                Dim delBtn As New Button With {.Text = "🗑 삭제", .Size = New Size(58, 20), .Location = New Point(col - 64, 4),
                    .FlatStyle = FlatStyle.Flat,
                    .BackColor = If(dark, Color.FromArgb(86, 52, 52), Color.FromArgb(246, 222, 222)),
                    .ForeColor = If(dark, Color.FromArgb(240, 208, 208), Color.FromArgb(150, 50, 50)),
                    .Font = New Font("맑은 고딕", 9.5F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                delBtn.FlatAppearance.BorderSize = 0
                ' Deleting receives the reload callback along with the answer.
                WireAnswerDelete(delBtn, a, reload)
                pnl.Controls.Add(delBtn)
                card.Controls.Add(pnl)
                ' The 6 step matches the gap added per answer in ansTopExtra.
                ansY = ansY + ansH1 + 6
            Next
        End If

        ' 우측 칼럼 악센트는 상태색
        Dim planColor As Color = StatusBg(sj)
        ' The plan panel sits at y 12 and is 24 shorter than the card. The accent strip and
        ' rounded region are sized from it, so they must be set after its size is fixed.
        Dim plan As New Panel With {.Location = New Point(rx, 12), .Size = New Size(rw, ch - 24),  ' 칼럼 컨테이너(박스형, 상단 정렬)
            .BackColor = If(dark, Color.FromArgb(40, 47, 64), Color.FromArgb(238, 242, 248))}
        ' The region is built from the panel's final size. The plan panel is ch-24 high, filling
        ' the card minus 12 at the top and the bottom.
        plan.Region = New Region(RoundedPath(New Rectangle(0, 0, plan.Width, plan.Height), 8))
        card.Controls.Add(plan)
        ' A 4-wide strip in the status colour runs down the plan panel's full height.
        Dim pAcc As New Panel With {.Location = New Point(0, 0), .Size = New Size(4, plan.Height), .BackColor = planColor}
        plan.Controls.Add(pAcc)
        ' 타이틀
        plan.Controls.Add(New Label With {.Text = If(done, "✅ 처리 내용", "🕒 처리 예정"), .AutoSize = False, .Location = New Point(14, 12),
                                .Size = New Size(colW, 20), .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold),
                                .ForeColor = If(dark, Color.FromArgb(178, 190, 208), Color.FromArgb(96, 106, 122)), .BackColor = Color.Transparent})
        ' 상태 — 타이틀 아래 둔다.
        plan.Controls.Add(New Label With {.Text = sj, .AutoSize = False, .Location = New Point(14, 34), .Size = New Size(colW, 24),
                                .Font = New Font("맑은 고딕", 14.0F, FontStyle.Bold), .ForeColor = planColor, .BackColor = Color.Transparent})
        ' The plan text is placed at y 60 with the measured height planH, which is why yTitle was
        ' computed as 60+planH.
        plan.Controls.Add(New Label With {.Text = planText, .AutoSize = False, .Location = New Point(14, 60), .Size = New Size(colW, planH),
                                .Font = fPlan, .ForeColor = fg, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.TopLeft})
        ' 답장(구분된 답장 박스에 직접 입력)
        plan.Controls.Add(New Label With {.Text = "✍ 답장 (작성자에게 'quarivio 답변'으로 전송)",
            .AutoSize = False, .Location = New Point(14, yPara), .Size = New Size(colW, 18),
            .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
            .ForeColor = If(dark, Color.FromArgb(150, 185, 225), Color.FromArgb(52, 120, 200)), .BackColor = Color.Transparent})
        ' The reply box lives inside the plan panel, so its (14, yDraftLbl) location is relative
        ' to the panel and not the card.
        plan.Controls.Add(draftBox)
        ' The send button is right-aligned to the content width: x = 14+colW-120.
        Dim draftSendBtn As New Button With {.Text = "📨 답장 전송", .Size = New Size(120, 32), .Location = New Point(14 + colW - 120, postY),
            .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(52, 120, 200), .ForeColor = Color.White,
            .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        draftSendBtn.FlatAppearance.BorderSize = 0
        draftSendBtn.Region = New Region(RoundedPath(New Rectangle(0, 0, 120, 32), 6))
        AddHandler draftSendBtn.Click, AddressOf OnDraftSendClick
        plan.Controls.Add(draftSendBtn)

        ' ── 제안 코드 패널 (우측 칼럼, 답장 박스 아래): 수정 요약 + 제안 코드, 드래그 복사 ──
        If showCodePanel Then
            Dim accC As Color = Color.FromArgb(120, 90, 200)
            plan.Controls.Add(New Label With {.Text = "🛠 코드 제안", .AutoSize = False, .Location = New Point(14, yCodeLbl),
                .Size = New Size(colW, 18), .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                .ForeColor = If(dark, Color.FromArgb(190, 170, 235), accC), .BackColor = Color.Transparent})
            ' curY walks down the code section with the same steps codeStack summed.
            Dim curY As Integer = yCodeLbl + 22
            ' ① 수정 요약(맥락)
            If sumH > 0 Then
                plan.Controls.Add(New Label With {.Text = propSum, .AutoSize = False, .Location = New Point(14, curY),
                    .Size = New Size(colW, sumH), .Font = fAns,
                    .ForeColor = If(dark, Color.FromArgb(206, 214, 230), Color.FromArgb(70, 80, 95)), .BackColor = Color.Transparent,
                    .TextAlign = ContentAlignment.TopLeft})
                curY = curY + sumH + 8
            End If
            ' ② 제안 코드 — 드래그 선택·Ctrl+C 복사용
            Dim codeBox As TextBox = Nothing
            If codeTA > 0 Then
                plan.Controls.Add(New Label With {.Text = "제안 코드 (드래그로 선택·복사 가능)", .AutoSize = False,
                    .Location = New Point(14, curY), .Size = New Size(colW, 16),
                    .Font = New Font("맑은 고딕", 10.0F), .ForeColor = subFg, .BackColor = Color.Transparent})
                ' With wrapping off and both scrollbars, the diff lines keep their layout in a
                ' monospace font, and the box can be selected and copied.
                codeBox = New TextBox With {.Multiline = True, .ReadOnly = True, .WordWrap = False, .ScrollBars = ScrollBars.Both,
                    .Location = New Point(14, curY + 18), .Size = New Size(colW, codeTA),
                    .Font = New Font("Consolas", 9.0F), .BorderStyle = BorderStyle.FixedSingle,
                    .BackColor = If(dark, Color.FromArgb(28, 33, 46), Color.FromArgb(248, 249, 251)),
                    .ForeColor = If(dark, Color.FromArgb(210, 218, 232), Color.FromArgb(40, 45, 55)), .Text = propDiff}
                plan.Controls.Add(codeBox)
                curY = curY + 18 + codeTA + 8
            End If
            ' ③ 코드 제안 버튼 — (없으면) 만들기/생성중 | (있으면) 보기·반영 + 다시 만들기 + 전체 복사
            If hasCodeProp Then
                Dim btnSee As New Button With {.Text = "📄 코드제안 보기·반영", .Size = New Size(160, 30), .Location = New Point(14, curY),
                    .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(40, 150, 120), .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnSee.FlatAppearance.BorderSize = 0
                btnSee.Region = New Region(RoundedPath(New Rectangle(0, 0, 160, 30), 6))
                AddHandler btnSee.Click, AddressOf OnCodeProposalClick
                plan.Controls.Add(btnSee)
                Dim btnRegen As New Button With {.Text = "🔄 다시 만들기", .Size = New Size(112, 30), .Location = New Point(182, curY),
                    .FlatStyle = FlatStyle.Flat,
                    .BackColor = If(dark, Color.FromArgb(70, 60, 110), Color.FromArgb(232, 226, 246)),
                    .ForeColor = If(dark, Color.FromArgb(210, 200, 240), accC),
                    .Font = New Font("맑은 고딕", 11.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnRegen.FlatAppearance.BorderSize = 0
                btnRegen.Region = New Region(RoundedPath(New Rectangle(0, 0, 112, 30), 6))
                AddHandler btnRegen.Click, AddressOf OnRegenProposalClick
                ' If a proposal is already being generated for this message, the regenerate button
                ' is shown as busy and disabled.
                If ProposerBusy(m.Num) Then
                    btnRegen.Text = "⏳ 생성 중…" : btnRegen.Enabled = False   ' 백그라운드가 이미 제안 생성 중
                End If
                plan.Controls.Add(btnRegen)
                Dim btnCopy As New Button With {.Text = "📋 전체 복사", .Size = New Size(96, 30), .Location = New Point(302, curY),
                    .FlatStyle = FlatStyle.Flat, .BackColor = If(dark, Color.FromArgb(56, 66, 88), Color.FromArgb(236, 240, 246)),
                    .ForeColor = If(dark, Color.FromArgb(205, 214, 230), Color.FromArgb(70, 80, 95)),
                    .Font = New Font("맑은 고딕", 11.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnCopy.FlatAppearance.BorderSize = 0
                btnCopy.Region = New Region(RoundedPath(New Rectangle(0, 0, 96, 30), 6))
                Dim copyText As String = ""
                If propSum <> "" Then copyText = "[수정 요약]" & vbCrLf & propSum & vbCrLf & vbCrLf
                copyText = copyText & "[제안 코드]" & vbCrLf & propDiff
                AddHandler btnCopy.Click, AddressOf OnCopyProposalClick
                plan.Controls.Add(btnCopy)
            Else
                ' With no stored proposal, a single button starts generation through the same
                ' handler as regenerate.
                Dim btnMake As New Button With {.Text = "🛠 코드제안 만들기", .Size = New Size(200, 30), .Location = New Point(14, curY),
                    .FlatStyle = FlatStyle.Flat, .BackColor = accC, .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
                btnMake.FlatAppearance.BorderSize = 0
                btnMake.Region = New Region(RoundedPath(New Rectangle(0, 0, 200, 30), 6))
                AddHandler btnMake.Click, AddressOf OnRegenProposalClick
                If ProposerBusy(m.Num) Then
                    btnMake.Text = "⏳ 생성 중…" : btnMake.Enabled = False       ' 백그라운드가 이미 제안 생성 중
                End If
                plan.Controls.Add(btnMake)
            End If
        End If

        ' ── 화면 보기 / 완료 / 확인완료 ──
        Dim colRight As Integer = pad + col
        ' The action row sits right under the left-column content. ansBottom reserves its 32
        ' height plus 12 so the card never cuts it off.
        Dim by As Integer = contentH
        ' The action row is right-aligned to the left column's edge. For example, colRight 464
        ' puts the done button at 380, confirm at 276 and view at 152, each with an 8 gap.
        Dim btnView As New Button With {.Text = "🖥 화면 보기", .Size = New Size(116, 32), .Location = New Point(colRight - 84 - 96 - 8 - 116 - 8, by),
            .FlatStyle = FlatStyle.Flat, .BackColor = If(dark, Color.FromArgb(64, 74, 96), Color.FromArgb(232, 236, 242)),
            .ForeColor = If(dark, Color.FromArgb(210, 218, 230), Color.FromArgb(90, 98, 112)),
            .Font = New Font("맑은 고딕", 11.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        btnView.FlatAppearance.BorderSize = 0
        btnView.Region = New Region(RoundedPath(New Rectangle(0, 0, 116, 32), 6))
        AddHandler btnView.Click, AddressOf OnViewScreenClick
        card.Controls.Add(btnView)
        Dim btnDone As New Button With {.Text = "✅ 완료", .Size = New Size(84, 32), .Location = New Point(colRight - 84, by),
            .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(40, 170, 90), .ForeColor = Color.White,
            .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        btnDone.FlatAppearance.BorderSize = 0
        btnDone.Region = New Region(RoundedPath(New Rectangle(0, 0, 84, 32), 6))
        AddHandler btnDone.Click, AddressOf OnSuggestDoneClick
        card.Controls.Add(btnDone)

        ' The confirm label comes from SuggestStatusText with the type parsed from SuggestNoteFor
        ' for this message number, not from the note parameter.
        Dim btnConfirm As New Button With {.Text = "✓ " & SuggestStatusText("확인완료", ParseSuggestType(SuggestNoteFor(CInt(m.Num)))), .Size = New Size(96, 32), .Location = New Point(colRight - 84 - 96 - 8, by),
                                           .FlatStyle = FlatStyle.Flat, .BackColor = If(dark, Color.FromArgb(64, 74, 96), Color.FromArgb(232, 236, 242)),
                                           .ForeColor = If(dark, Color.FromArgb(210, 218, 230), Color.FromArgb(90, 98, 112)),
                                           .Font = New Font("맑은 고딕", 11.0F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
        btnConfirm.FlatAppearance.BorderSize = 0
        btnConfirm.Region = New Region(RoundedPath(New Rectangle(0, 0, 96, 32), 6))
        AddHandler btnConfirm.Click, AddressOf OnSuggestConfirmClick
        card.Controls.Add(btnConfirm)

        ' ── 클로드 검토 ──
        Dim claudeOk As Boolean = System.IO.File.Exists(System.IO.Path.Combine(FindRepoRoot(), "scripts", "suggest_claude_worker.ps1"))
        ' The review button is added only when the worker script exists under the scripts folder
        ' of the repository root. Placed at pad, it is 124 wide and ends before the view button in
        ' the example widths above.
        If claudeOk Then
            Dim accCl As Color = Color.FromArgb(120, 90, 200)  ' 보라 계열(클로드 색)
            Dim btnCl As New Button With {.Text = "🤖 클로드 검토", .Size = New Size(124, 32), .Location = New Point(pad, by),
                .FlatStyle = FlatStyle.Flat, .BackColor = If(dark, Color.FromArgb(70, 60, 110), Color.FromArgb(232, 226, 246)),
                .ForeColor = If(dark, Color.FromArgb(210, 200, 240), accCl),
                .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            btnCl.FlatAppearance.BorderSize = 0
            btnCl.Region = New Region(RoundedPath(New Rectangle(0, 0, 124, 32), 6))
            AddHandler btnCl.Click, AddressOf OnClaudeReviewClick
            card.Controls.Add(btnCl)
        End If

        ' The card is complete and sized. The caller decides where to add it.
        Return card
    End Function


End Class

End Namespace
