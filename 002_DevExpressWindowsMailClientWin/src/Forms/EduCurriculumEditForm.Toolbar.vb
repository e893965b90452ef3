' Lays out the curriculum edit form's toolbars in one pass. It first builds a single-row
' FlowLayoutPanel of edit buttons and docks it into buttonPanel at the bottom. It then moves
' several header buttons into a chain to the right of btn2학기, hides buttons not in use, and adds a
' 40-pixel coreBar under headerPanel. That bar holds filled action buttons on the left and a
' right-aligned group: the restore link, two check boxes and the print button. Shared lambdas
' (styleOutline, addC, tbMk) give buttons a common look. The order of steps matters: controls are
' taken off buttonPanel before being re-parented, each position is computed from a control placed
' just before it, and the SendToBack calls set the docking stack.
Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ''' <summary>
        ''' 편집 도구 줄(flowBar)과 상단·2행 버튼을 만들고 배치한다.
        '''  · flowBar       — 편집 버튼을 이어 받는 가로 도구 줄
        ''' </summary>
        Private Sub SetupFloatingToolbar()
            ' Blue accent shared by the outline buttons' text, the hover colours and several
            ' header buttons; the filled btn편성참고 and btn출력 use the same ARGB.
            Dim flowAccent = Color.FromArgb(47, 111, 180)

            ' 버튼 외형 만들기: 배경색 + 글자색 + 둥근 모서리 + 호버 색
            Dim styleOutline As Action(Of DevExpress.XtraEditors.SimpleButton, Color, Color) =
                Sub(b, bg, fg)
                    ' styleOutline: the Appearance.Options flags must be set, or the DevExpress
                    ' button ignores the custom back colour, fore colour and font and keeps its
                    ' skin look.
                    b.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                    b.Appearance.BackColor = bg : b.Appearance.ForeColor = fg
                    b.Appearance.Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold)
                    b.Appearance.Options.UseBackColor = True : b.Appearance.Options.UseForeColor = True
                    b.Appearance.Options.UseFont = True
                    RoundControl(b, 8)
                    ' Hover colour: a white background gets a fixed pale blue, and any other
                    ' colour is lightened by 15% through ControlPaint.Light. For example,
                    ' btn저장적용's green (47,168,79) hovers slightly lighter green. Comparing ToArgb
                    ' values makes a white built with FromArgb match Color.White, which plain
                    ' Color equality would not.
                    Dim hv = If(bg.ToArgb() = Color.White.ToArgb(), Color.FromArgb(228, 238, 248), System.Windows.Forms.ControlPaint.Light(bg, 0.15F))
                    SetHover(b, hv, fg)
                End Sub

            ' ── '차시 정렬' 버튼 ──
            Try
                ' If anything in this Try throws, the empty Catch swallows it and the button may
                ' be missing from buttonPanel. The Nothing check where the flow bar is filled only
                ' covers the case where construction itself failed.
                btn차시정렬 = New DevExpress.XtraEditors.SimpleButton()
                btn차시정렬.Text = "차시 정렬"
                btn차시정렬.Size = New Size(96, 32)
                btn차시정렬.Appearance.BackColor = Color.White : btn차시정렬.Appearance.ForeColor = Color.FromArgb(19, 141, 117)
                btn차시정렬.Appearance.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
                btn차시정렬.Appearance.Options.UseBackColor = True : btn차시정렬.Appearance.Options.UseForeColor = True
                btn차시정렬.Appearance.Options.UseFont = True
                btn차시정렬.Appearance.Options.UseTextOptions = True
                btn차시정렬.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                btn차시정렬.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                btn차시정렬.Cursor = Cursors.Hand
                btn차시정렬.ToolTip = "고른 행의 단원명과 같은 차시를 1/N ~ N/N 으로 다시 매깁니다"
                buttonPanel.Controls.Add(btn차시정렬)
                ' Clicking routes to InvokeChasiSort. This button joins the flow bar between the
                ' up/down pair and the increase/decrease pair.
                AddHandler btn차시정렬.Click, AddressOf InvokeChasiSort
            Catch : End Try

            ' ── 축소보기 토글 ──
            Try
                ' chk축소 is not created here, so it must already exist; otherwise this whole block
                ' is skipped. Setting Region to Nothing clears any clipping shape it had before.
                chk축소.Appearance = System.Windows.Forms.Appearance.Normal
                chk축소.FlatStyle = FlatStyle.Standard
                chk축소.BackColor = Color.Transparent
                chk축소.ForeColor = Color.FromArgb(40, 50, 66)
                chk축소.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                chk축소.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
                chk축소.Text = "축소보기"
                chk축소.AutoSize = True
                chk축소.Region = Nothing
            Catch : End Try

            ' ── 관련영역시수 체크박스 ──
            Try
                ' Created and parked in buttonPanel for now. The coreBar step later removes it and
                ' places it in the right-hand group of the second row.
                chk관련영역시수 = New CheckBox()
                chk관련영역시수.Text = "관련영역 시수"
                chk관련영역시수.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
                chk관련영역시수.ForeColor = Color.FromArgb(40, 50, 66)
                chk관련영역시수.BackColor = Color.Transparent
                chk관련영역시수.AutoSize = True
                chk관련영역시수.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                buttonPanel.Controls.Add(chk관련영역시수)
                ' "관련영역현황" 버튼은 숨긴다
                If btn관련영역현황 IsNot Nothing Then btn관련영역현황.Visible = False
            Catch : End Try

            ' ── 편집 도구줄(flowBar)을 만든다 ──
            Dim flowBar As New FlowLayoutPanel()
            ' WrapContents and AutoScroll are both off, so every button stays on one row. Buttons
            ' that pass the panel's right edge are clipped rather than wrapped or scrolled.
            flowBar.Dock = DockStyle.Fill : flowBar.FlowDirection = FlowDirection.LeftToRight
            flowBar.WrapContents = False : flowBar.AutoScroll = False
            flowBar.BackColor = Color.FromArgb(244, 247, 250)
            flowBar.Padding = New Padding(10, 8, 10, 6)

            ' 도구 줄(flowBar)에 버튼을 이어 붙일 때의 오른쪽 여백.
            Dim addC As Action(Of Control, Integer) =
                Sub(c, gap)
                    ' The second argument is the right margin, not a width. addC(btn입력, 104)
                    ' leaves 104 pixels between btn입력 and btn삭제. Controls appear left to right in
                    ' the order of the addC calls.
                    c.Margin = New Padding(0, 0, gap, 0)
                    flowBar.Controls.Add(c)
                End Sub
            ' 묶음 사이를 나누는 지점.
            Dim breakLine As Action =
                Sub()
                    ' Each call only resets flowBar's border and keeps flowBar filling
                    ' buttonPanel, as set above. No separator control is
                    ' added, so all groups stay in the one non-wrapping row.
                    flowBar.BorderStyle = BorderStyle.None
                    flowBar.Dock = DockStyle.Fill
                End Sub

            ' Zoom buttons come first. Each breakLine() only resets flowBar's border and dock, so
            ' the groups are separated only by the margins passed to addC.
            addC(btnFontDown, 56) : addC(btnFontUp, 56) : breakLine()      ' 줌

            addC(btn입력, 104) : addC(btn삭제, 80) : breakLine()           ' 입력/삭제
            addC(btn위로, 104) : addC(btn아래로, 110) : breakLine()        ' 위로/아래로
            ' When btn차시정렬 is Nothing it is skipped, and btn증배 follows btn아래로 directly after its
            ' 110-pixel margin.
            If btn차시정렬 IsNot Nothing Then addC(btn차시정렬, 96)         ' 선택 행 차시를 1~N 으로 다시 매김

            addC(btn증배, 104) : addC(btn감축, 104) : breakLine()          ' 증배/감축

            ' 고정 — 시간 | 해제 | 보기
            addC(btn고정시간, 96) : addC(btn고정해제, 96) : addC(btn고정보기, 96) : breakLine()

            ' 저장 및 적용
            addC(btn저장적용, 128)

            ' ── 초보자용 도구 설명 말풍선: 마우스를 올리면 설명이 뜬다 ──
            Try
                ' All tooltips share one Try. If any of these buttons is Nothing, the exception
                ' stops the remaining assignments in this list.
                btn입력.ToolTip = "빈 줄을 넣어요 — 아래 내용이 한 칸씩 내려갑니다 (고정·행사 줄은 밀리지 않아요)"
                btn삭제.ToolTip = "지운 자리로 아래 내용이 올라옵니다 (고정·행사·비교과·전담 줄은 그대로)"
                btn위로.ToolTip = "고른 학습을 한 차시 앞으로 옮깁니다 (고정·행사 줄은 건너뜁니다)"
                btn아래로.ToolTip = "고른 학습을 한 차시 뒤로 옮깁니다 (고정·행사 줄은 건너뜁니다)"
                btn증배.ToolTip = "한 차시 늘려요 — 아래로 한 칸씩 밀고 차시 번호도 함께 다시 매깁니다"
                btn감축.ToolTip = "한 차시 줄여요 — 아래 내용을 당기고 차시 번호도 함께 다시 매깁니다"
                btn고정시간.ToolTip = "고른 차시를 그 날짜·교시에 못 박습니다 — 행삽입·행삭제에도 밀리지 않아요"
                btn고정해제.ToolTip = "못 박은 것을 풉니다 — 차시 내용은 그대로 남습니다"
                btn고정보기.ToolTip = "날짜·교시에 못 박힌 차시만 모아 봅니다"
                btn저장적용.ToolTip = "지금 화면을 저장하고 시간표에 적용합니다"
            Catch : End Try

            ' The flow bar is kept in the topFlowBar field so other code can reach it; the local
            ' variable goes out of scope when the method ends.
            topFlowBar = flowBar
            ' flowBar is added after buttonPanel's earlier children, so it sits at the front of
            ' the z-order. WinForms docks front controls last, so this Fill control takes whatever
            ' space the others leave.
            buttonPanel.Controls.Add(flowBar)

            buttonPanel.BackColor = Color.FromArgb(244, 247, 250)
            buttonPanel.Visible = True

            fpSpread.Dock = DockStyle.Fill
            footerPanel.Dock = DockStyle.Bottom
            buttonPanel.Dock = DockStyle.Bottom
            ' 50 pixels fits the flow bar: top padding 8 + 32-pixel buttons + bottom padding 6 =
            ' 46.
            buttonPanel.Height = 50

            ' ── 도구 접고/펴기 버튼 ──
            '   버튼행 오른쪽 끝, 세로 중앙에 두고 모서리 고정(Anchor Top|Right).
            btn도구토글 = New DevExpress.XtraEditors.SimpleButton()
            btn도구토글.Text = "도구 ▼"                     ' 접힌 상태로 시작
            ' Width comes from the "도구 ▲" label plus 26 pixels of padding, so the text has room
            ' after the arrow flips.
            Dim tgW As Integer = TextRenderer.MeasureText("도구 ▲",
                New Font("맑은 고딕", 9.0!, FontStyle.Bold)).Width + 26
            btn도구토글.Size = New Size(tgW, 32)
            btn도구토글.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' Right edge sits 12 pixels inside buttonPanel, and vertical position is (50 − 32) \ 2
            ' = 9, since the height was set to 50 just above. The Right anchor keeps that 12-pixel
            ' gap when the panel widens.
            btn도구토글.Location = New Point(buttonPanel.ClientSize.Width - tgW - 12, (buttonPanel.Height - 32) \ 2)
            btn도구토글.Cursor = Cursors.Hand
            buttonPanel.Controls.Add(btn도구토글)
            btn도구토글.BringToFront()
            styleOutline(btn도구토글, Color.White, flowAccent)

            ' ── '저장 및 적용' = 녹색 채움 ──
            styleOutline(btn저장적용, Color.FromArgb(47, 168, 79), Color.White)        ' 초록 채움 + 흰 글자

            ' White background with accent text for the ordinary edit buttons, including the
            ' restore buttons that are hidden further down.
            For Each b As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() _
                {btn입력, btn위로, btn아래로, btn증배, btn감축, btn되살리기, btn되살리기우, btnFontDown, btnFontUp}
                styleOutline(b, Color.White, flowAccent)                               ' 흰 배경 + 파란 글자
            Next
            styleOutline(btn삭제, Color.White, Color.FromArgb(192, 57, 43))            ' 흰 배경 + 빨간 글자

            ' '축소보기' 토글 — 기본 상태는 Unchecked.
            Try
                chk축소.Appearance = System.Windows.Forms.Appearance.Normal
                chk축소.FlatStyle = FlatStyle.Standard
                chk축소.BackColor = Color.Transparent
                chk축소.ForeColor = Color.FromArgb(40, 50, 66)
                chk축소.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                chk축소.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
                chk축소.Text = "축소보기"
                chk축소.AutoSize = True
                chk축소.Region = Nothing
            Catch : End Try

            ' ── 아직 쓰지 않는 버튼은 숨겨 둔다 (Visible = True 로 풀면 된다) ──
            Dim sideGroup As New List(Of Control)
            ' Each call hides the control and records it in sideGroup.
            Dim addCentered As Action(Of Control, Integer, Integer) =
                Sub(c, w, r)
                    c.Visible = False
                    sideGroup.Add(c)
                End Sub
            Try
                ' At this point btn이름정리 and btn관련영역추천 may still be Nothing and are then skipped.
                ' The buttons created later by tbMk under these names are not placed in any
                ' container by this method.
                For Each bs As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() {btn이름정리, btn관련영역추천}
                    If bs IsNot Nothing Then
                        bs.Visible = False
                        sideGroup.Add(bs)
                    End If
                Next
            Catch : End Try

            ' [검인정 설정] — 출판사 상태바(publisherPanel) 오른쪽으로 옮긴다.
            Try
                ' The button is removed from buttonPanel first, then attached to publisherPanel.
                ' Left = width − 124 equals the 112-pixel button plus a 12-pixel right margin, and
                ' the Right anchor keeps that margin as the panel resizes.
                buttonPanel.Controls.Remove(btn검인정설정)
                publisherPanel.Controls.Add(btn검인정설정)
                btn검인정설정.Size = New Size(112, 28)
                btn검인정설정.Location = New Point(publisherPanel.ClientSize.Width - 124, 4)
                btn검인정설정.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                btn검인정설정.BringToFront()
            Catch : End Try

            ' [자료복원] — 버튼행에서 떼고, '되살리기/되살리기우' 버튼은 숨긴다.
            buttonPanel.Controls.Remove(lbl자료복원)
            ' lbl자료복원 is taken off buttonPanel here and later re-added to coreBar's right group.
            ' The two restore buttons are removed and hidden for good.
            buttonPanel.Controls.Remove(btn되살리기)
            buttonPanel.Controls.Remove(btn되살리기우)
            btn되살리기.Visible = False : btn되살리기우.Visible = False

            ' 덜 쓰는 헤더 버튼은 표시만 끈다.
            addCentered(btn업무부서, 34, 8)
            addCentered(btn차시사이트, 34, 0)
            addCentered(btnSs7가져오기, 34, 0)
            addCentered(btn닫기, 32, 12)

            ' btn검인정설정 and the three pin buttons already sit elsewhere, so this loop only restyles
            ' them and does not move them.
            For Each bh As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() _
                {btn연간시간표, btn학년행사, btn검인정설정, btn고정시간, btn고정해제, btn고정보기,
                 btn업무부서, btn차시사이트, btn관련영역현황, btnSs7가져오기}
                styleOutline(bh, Color.White, flowAccent)     ' 흰 배경 + 파란 글자
            Next
            ' btn닫기 gets its own filled slate colour, applied after it was hidden by addCentered.
            styleOutline(btn닫기, Color.FromArgb(91, 107, 128), Color.White)   ' 회청색 채움 + 흰 글자

            ' 자료복원 링크: 테두리 없이 파란색 밑줄 '▾' 링크.
            Try
                ' Styled as a link: underlined bold blue text, a hand cursor, and a click that
                ' opens InvokeRestoreMenu.
                lbl자료복원.AutoSize = True
                lbl자료복원.Text = "자료복원 ▾"
                lbl자료복원.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
                lbl자료복원.BackColor = Color.Transparent
                lbl자료복원.ForeColor = Color.FromArgb(47, 111, 180)
                lbl자료복원.Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold Or FontStyle.Underline)
                lbl자료복원.Cursor = Cursors.Hand
                AddHandler lbl자료복원.Click, AddressOf InvokeRestoreMenu
            Catch : End Try

            ' 둥근 모서리.
            For Each rc As Control In New Control() {btn연간시간표, btn학년행사, btn검인정설정,
                btn되살리기, btn되살리기우, btn위로, btn아래로, btn증배, btn감축, chk축소}
                ' btn연간시간표 and btn학년행사 are rounded here and again after they move next to btn새창.
                RoundControl(rc, 8)
            Next

            ' [관련영역편집] — '새창' 옆에 '관련영역편집' 버튼을 둔다 (흰/파란 스타일).
            btn관련영역편집 = New DevExpress.XtraEditors.SimpleButton()
            btn관련영역편집.Text = "관련영역편집"
            btn관련영역편집.Size = New Size(112, btn새창.Height)
            ' This first position beside btn새창 is temporary. Once btn학년행사 and btn연간시간표 have been
            ' placed, the button is moved to the right of btn연간시간표.
            btn관련영역편집.Location = New Point(btn새창.Right + 8, btn새창.Top)   ' 새창과 나란히
            btn관련영역편집.Appearance.BackColor = Color.White : btn관련영역편집.Appearance.ForeColor = flowAccent
            btn관련영역편집.Appearance.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
            btn관련영역편집.Appearance.Options.UseBackColor = True : btn관련영역편집.Appearance.Options.UseForeColor = True
            btn관련영역편집.Appearance.Options.UseFont = True
            btn관련영역편집.Appearance.Options.UseTextOptions = True
            btn관련영역편집.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn관련영역편집.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            btn관련영역편집.Cursor = Cursors.Hand
            ' The button is added only if btn새창 has a parent; otherwise it belongs to no container
            ' and is never shown.
            If btn새창.Parent IsNot Nothing Then btn새창.Parent.Controls.Add(btn관련영역편집)
            btn관련영역편집.BringToFront()
            RoundControl(btn관련영역편집, 8)
            SetHover(btn관련영역편집, Color.FromArgb(228, 238, 248), flowAccent)
            AddHandler btn관련영역편집.Click, AddressOf OnOpenRelatedAreaEdit

            ' '연간' 버튼 — '2학기' 바로 오른쪽에 붙여 둔다.
            btn연간.Location = New Point(btn2학기.Right + 8, btn2학기.Top)
            ' Header chain, each 8 pixels apart: btn2학기 → btn연간 → btn새창 → btn학년행사 → btn연간시간표 →
            ' btn관련영역편집. If btn2학기.Right = 300, btn연간 spans 308–392 and btn새창 starts at 400.
            btn연간.Size = New Size(84, btn2학기.Height)
            btn연간.BringToFront()
            RoundControl(btn연간, 8)
            SetHover(btn연간, Color.FromArgb(228, 238, 248), flowAccent)

            ' ── 새창: '연간' 바로 오른쪽 ──
            btn새창.Location = New Point(btn연간.Right + 8, btn2학기.Top)

            ' ── 학년행사·연간시간표를 버튼행에서 떼어 '새창' 오른쪽에 나란히 둔다 ──
            Try
                For Each sb As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() _
                    {btn학년행사, btn연간시간표}
                    buttonPanel.Controls.Remove(sb)
                    sb.Visible = True : sb.Appearance.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
                    sb.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                    If btn새창.Parent IsNot Nothing Then btn새창.Parent.Controls.Add(sb)
                    sb.BringToFront()
                Next
                ' Sizing happens after both buttons are re-parented. btn학년행사 must be positioned
                ' first because btn연간시간표's Left is read from its Right.
                btn학년행사.Size = New Size(90, btn새창.Height)
                btn연간시간표.Size = New Size(100, btn새창.Height)
                btn학년행사.Location = New Point(btn새창.Right + 8, btn새창.Top)
                btn연간시간표.Location = New Point(btn학년행사.Right + 8, btn새창.Top)
                For Each sb As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() _
                    {btn학년행사, btn연간시간표}
                    RoundControl(sb, 8)
                    SetHover(sb, Color.FromArgb(228, 238, 248), flowAccent)
                Next
            Catch : End Try

            ' ── 관련영역편집: 연간시간표 바로 오른쪽 ──
            btn관련영역편집.Location = New Point(btn연간시간표.Right + 8, btn새창.Top)
            ' btn다른학교자료 is still given a slot 10 pixels after btn관련영역편집, so it lines up if it is
            ' made visible again.
            btn다른학교자료.Location = New Point(btn관련영역편집.Right + 10, btn새창.Top)
            btn다른학교자료.Visible = False

            ' '관련영역현황' 버튼은 제거한다.
            Try
                ' Wrapped in Try so that a Nothing btn관련영역현황 only skips these two lines.
                buttonPanel.Controls.Remove(btn관련영역현황)
                btn관련영역현황.Visible = False
            Catch : End Try

            ' ── '더보기' 버튼 — 기본 숨김 ──
            Dim btn더보기 As New DevExpress.XtraEditors.SimpleButton()
            btn더보기.Text = "⋯ 더보기"
            btn더보기.Size = New Size(96, btn새창.Height)
            ' The only reference to btn더보기 is this local variable and headerPanel.Controls; it
            ' starts hidden, and its click calls OnShowMoreTools.
            btn더보기.Location = New Point(btn관련영역편집.Right + 16, btn새창.Top)
            btn더보기.Appearance.BackColor = Color.White : btn더보기.Appearance.ForeColor = flowAccent
            btn더보기.Appearance.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
            btn더보기.Appearance.Options.UseBackColor = True : btn더보기.Appearance.Options.UseForeColor = True
            btn더보기.Appearance.Options.UseFont = True
            btn더보기.Appearance.Options.UseTextOptions = True
            btn더보기.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            btn더보기.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            btn더보기.Cursor = Cursors.Hand
            headerPanel.Controls.Add(btn더보기)
            btn더보기.BringToFront()
            btn더보기.Visible = False
            RoundControl(btn더보기, 8)
            SetHover(btn더보기, Color.FromArgb(228, 238, 248), flowAccent)
            AddHandler btn더보기.Click, AddressOf OnShowMoreTools

            ' ── 헤더 높이 + 버튼 세로 중앙 ──
            headerPanel.Height = 58
            For Each hc As Control In headerPanel.Controls
                ' Re-centres every headerPanel child vertically, using integer division. A
                ' 32-pixel button gets Top = (58 − 32) \ 2 = 13; any control taller than 54 pixels
                ' is pinned at Top 2.
                hc.Top = Math.Max(2, (headerPanel.Height - hc.Height) \ 2)
            Next

            ' ── 2행 코어바 — [AI 교육과정 생성]·[관련영역 자동 조정]·[과목 공유]를
            '   헤더 바로 아래 얇은(40px) 줄에 펼친다. ──
            coreBar = New Panel With {.Dock = DockStyle.Top, .Height = 40,
                                      .BackColor = Color.FromArgb(245, 247, 250)}
            ' tbMk builds a filled 30-pixel-high button with white bold text. Placed at Top 5 in
            ' the 40-pixel coreBar, it is centred: (40 − 30) / 2 = 5.
            Dim tbMk = New Func(Of String, Color, Integer, DevExpress.XtraEditors.SimpleButton)(
                Function(t, bk, w)
                    Dim bb As New DevExpress.XtraEditors.SimpleButton() : bb.Text = t : bb.Size = New Size(w, 30)
                    bb.Appearance.BackColor = bk : bb.Appearance.ForeColor = Color.White
                    bb.Appearance.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
                    bb.Appearance.Options.UseBackColor = True : bb.Appearance.Options.UseForeColor = True
                    bb.Appearance.Options.UseFont = True
                    bb.Appearance.Options.UseTextOptions = True
                    bb.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                    bb.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
                    bb.Cursor = Cursors.Hand
                    Return bb
                End Function)
            btnAI생성 = tbMk("✨ AI 교육과정 생성", AI_GREEN, 168)
            btn편성참고 = tbMk("📚 남들은 어떻게", Color.FromArgb(47, 111, 180), 140)
            btn관련영역추천 = tbMk("🔗 관련영역 추천", Color.FromArgb(22, 160, 133), 140)
            btn관련영역일괄 = tbMk("🔗 관련영역 자동 조정", Color.FromArgb(19, 141, 117), 172)
            btn이름정리 = tbMk("🏷 이름 정리", Color.FromArgb(120, 96, 60), 118)
            btn과목공유 = tbMk("↑↓ 과목 공유", Color.FromArgb(52, 100, 160), 158)
            btn편성참고.Visible = False
            ' cx is a running left edge. Starting at 14, btnAI생성 spans 14–182, btn관련영역일괄 starts at
            ' 190 and ends at 362, and btn과목공유 starts at 370.
            Dim cx As Integer = 14
            For Each mb As DevExpress.XtraEditors.SimpleButton In New DevExpress.XtraEditors.SimpleButton() _
                {btnAI생성, btn관련영역일괄, btn과목공유}
                mb.Location = New Point(cx, 5) : coreBar.Controls.Add(mb)                    ' AI생성 | 관련일괄 | 과목공유
                RoundControl(mb, 8) : cx += mb.Width + 8
            Next
            ' coreBar goes into headerPanel's parent, or into the form itself when headerPanel has
            ' no parent, so both dock against the same edge.
            Dim hdrC As Control = If(headerPanel.Parent, Me)
            hdrC.Controls.Add(coreBar)
            ' WinForms docks back controls first. Sending coreBar back and then headerPanel back
            ' leaves headerPanel at the very top, with coreBar docked directly below it.
            coreBar.SendToBack() : headerPanel.SendToBack()
            ' 2행 오른쪽: 자료복원 링크, 체크박스, 출력 버튼을 오른쪽부터 차례로 둔다.
            Try
                ' rrx is a cursor moving leftward from 14 pixels inside coreBar's right edge. Each
                ' control takes its own width plus 14 pixels. The Top|Right anchors keep the group
                ' attached to the right edge as coreBar resizes.
                Dim rrx As Integer = coreBar.Width - 14
                Try
                    coreBar.Controls.Add(lbl자료복원)
                    lbl자료복원.Top = Math.Max(2, (coreBar.Height - lbl자료복원.Height) \ 2)
                    rrx -= lbl자료복원.Width + 14
                    lbl자료복원.Left = rrx
                    lbl자료복원.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                    lbl자료복원.BringToFront()
                    rrx -= 6
                Catch : End Try
                ' 관련영역 시수 / 축소보기 — 버튼행에서 떼어 2행 오른쪽에 둔다.
                For Each cb As CheckBox In New CheckBox() {chk관련영역시수, chk축소}
                    ' A missing check box is skipped without using any space, so the next control
                    ' moves right by that amount.
                    If cb Is Nothing Then Continue For
                    Try
                        ' The removal has its own Try, so a failure here still lets the check box
                        ' be moved into coreBar.
                        buttonPanel.Controls.Remove(cb)
                    Catch : End Try
                    cb.AutoSize = True : cb.BackColor = Color.Transparent
                    coreBar.Controls.Add(cb)
                    cb.Top = Math.Max(2, (coreBar.Height - cb.Height) \ 2)
                    rrx -= cb.Width + 14
                    cb.Left = rrx
                    cb.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                Next
                ' Placed last, the print button ends up leftmost in the right-hand group. It
                ' shares Top 5 with the left-hand buttons.
                btn출력 = tbMk("출력", Color.FromArgb(47, 111, 180), 100)
                coreBar.Controls.Add(btn출력) : btn출력.Top = 5 : rrx -= btn출력.Width + 14 : btn출력.Left = rrx
                btn출력.Anchor = AnchorStyles.Top Or AnchorStyles.Right : RoundControl(btn출력, 8)
                AddHandler btn출력.Click, AddressOf InvokeOpenOutputForm
            Catch : End Try
            ' 2행 도구의 핸들러 연결.
            AddHandler btnAI생성.Click, AddressOf InvokeCurriGenerator
            ' Click handlers are wired to all six 2nd-row buttons, whether or not they are visible
            ' or placed in a container.
            AddHandler btn편성참고.Click, AddressOf InvokePyeongseongPicker
            AddHandler btn관련영역추천.Click, AddressOf InvokeKanDictPicker
            AddHandler btn관련영역일괄.Click, AddressOf InvokeAutoAdjustKanArea
            AddHandler btn이름정리.Click, AddressOf InvokeCleanKanAreaNames
            AddHandler btn과목공유.Click, AddressOf InvokeSubjectShareDialog

            ' ── 도구 접고/펴기 버튼은 숨긴다 ──
            Try
                ' The toggle button is fully built and positioned above, but it is hidden at the
                ' end, so its "도구 ▼" label is never shown.
                If btn도구토글 IsNot Nothing Then btn도구토글.Visible = False
            Catch : End Try

            ' 복원 배지 없이 시작한다.
            restoreInHeader = False
        End Sub

    End Class
End Namespace
