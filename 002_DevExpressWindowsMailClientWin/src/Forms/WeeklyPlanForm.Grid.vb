' Builds and fills the weekly lesson plan grid on a FarPoint Spread sheet. The grid has a frozen
' row of weekday headers and an event row, then a three-row block per period for subject, lesson
' content and textbook page. Below those come a materials row, a materials reference row, and a
' footer of quote slots, anniversary, home-notice and hours rows. BuildGrid lays out structure and
' styles; LoadWeekData then clears the day cells and refills them from the repository for
' currentWeek, with isSavingCell held True throughout. LoadWeekRangesFromDb sets maxWeek, which
' bounds FindCurrentWeek, NavigateWeek and OnRefresh, and navigation can carry material text into
' empty days of the next week.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
Partial Public Class WeeklyPlanForm
    Inherits EduXtraForm

    '  주차별 날짜 범위 (DB에서 로드)

    '  설정 상수

    '  푸터 슬롯 키

    ' 월~금 요일 이름

    ' 주차 이동 시 준비물 내용유지를 위해 이전 주 준비물을 요일별로 보관

    ' 셀 저장 중복 방지

    ' === 색상/폰트 ===
    ' 행사 셀 텍스트
    ' 고정 교시 텍스트
    ' 공휴일 교시 텍스트
    ' 공휴일 교시 배경
    ' 푸터 라벨 배경
    ' 푸터 내용 배경
    ' 폰트 정의

    ' 사이드바 체크박스

    Private Sub BuildGrid()
        ' Creates a sheet only when none exists; every other method here returns early on
        ' Sheets.Count = 0 instead of creating one.
        If PlanSpread.Sheets.Count = 0 Then PlanSpread.Sheets.Add(New SheetView())
        Dim sv As SheetView = PlanSpread.ActiveSheet
        ' The sheet's height is the footer's start row plus its fixed row count, so the footer is
        ' the last section of the sheet.
        Dim totalRows As Integer = FooterStartRow() + FOOTER_ROWS
        sv.RowCount = totalRows
        sv.ColumnCount = TOTAL_COLS
        ' Freezing column 0 keeps the period and section labels visible while the day columns
        ' scroll horizontally.
        sv.FrozenColumnCount = 1
        ' ★ 헤더행(0)만 Freeze → 행사(1)~마지막 행까지 자유롭게 스크롤
        sv.FrozenRowCount = 1
        ' 열 너비
        sv.Columns(0).Width = 90
        ' 190 is only the starting width; FitGridWidth at the end of this method resizes the day
        ' columns to between 120 and 200.
        For i As Integer = 0 To 4 : sv.Columns(DayCol(i)).Width = 190 : Next

        Dim headerBg As Color = Color.FromArgb(84, 128, 176)
        Dim headerFg As Color = Color.White
        ' An empty side used to drop the left, top and right edges of the weekday headers so only
        ' the colored bottom band shows.
        Dim noBdr As New ComplexBorderSide(ComplexBorderSideStyle.None, Color.Empty)

        '  1) 좌측상단 (0,0)
        sv.Cells(0, 0).Value = ""
        sv.Cells(0, 0).BackColor = headerBg
        sv.Cells(0, 0).Locked = True

        '  2) 월~금 열머리 — gridline 끊고 하단에 색 밴드
        Const BAND_H As Integer = 3
        For i As Integer = 0 To 4
            Dim c As Integer = DayCol(i)
            sv.Cells(0, c).Value = dayNames(i)
            sv.Cells(0, c).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            sv.Cells(0, c).BackColor = headerBg
            sv.Cells(0, c).ForeColor = headerFg
            sv.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            sv.Cells(0, c).VerticalAlignment = CellVerticalAlignment.Center
            sv.Cells(0, c).Locked = True
            ' Each weekday header gets a 3-pixel bottom band in that day's own text color, so the
            ' five columns are told apart by color.
            Dim bandSide As New ComplexBorderSide(DayTextColor(i), BAND_H)
            sv.Cells(0, c).Border = New ComplexBorder(noBdr, noBdr, noBdr, bandSide)
        Next
        ' ★ 월~금 헤더 행 높이 확대
        sv.Rows(0).Height = 32

        '  3) 행사 행
        BuildLabelCell(sv, 1, "행사")
        For i As Integer = 0 To 4
            ' wrap = True makes the event cells multiline, left-aligned text cells; locked is
            ' False, so teachers can type here.
            StyleDayCell(sv, 1, DayCol(i), i, False, True)
        Next
        ' ★ 행사행 높이
        sv.Rows(1).Height = 30

        '  4) 교시 블록
        Dim blockTopSide As New ComplexBorderSide(Color.FromArgb(190, 205, 220), 1)
        Dim blockBottomSide As New ComplexBorderSide(Color.FromArgb(140, 160, 185), 2)
        ' Each period p owns three consecutive rows starting at PeriodTop(p): subject, lesson
        ' content, then textbook page.
        For p As Integer = 1 To periodsPerDay
            Dim r As Integer = PeriodTop(p)

            ' The period label spans the block's three rows in column 0, so only the anchor cell
            ' at row r is styled.
            sv.AddSpanCell(r, 0, 3, 1)
            sv.Cells(r, 0).Value = p & "교시"
            sv.Cells(r, 0).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            sv.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center : sv.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
            sv.Cells(r, 0).BackColor = Color.FromArgb(240, 241, 244)
            sv.Cells(r, 0).ForeColor = Color.FromArgb(90, 98, 110)
            sv.Cells(r, 0).Locked = True

            For i As Integer = 0 To 4
                Dim c As Integer = DayCol(i)

                ' 과목명 행 (콤보)
                Dim ct As New ComboBoxCellType()
                ' 학년군에 맞는 과목이 콤보에 뜸
                If thak <= 2 Then
                    ct.Items = New String() {"국어", "수학", "슬생", "바생", "즐생", "창체", "행사"}
                ElseIf thak <= 4 Then
                    ct.Items = New String() {"국어", "사회", "수학", "과학", "도덕", "체육", "음악", "미술", "영어", "창체", "행사"}
                Else
                    ct.Items = New String() {"국어", "사회", "수학", "과학", "도덕", "체육", "음악", "미술", "영어", "실과", "창체", "행사"}
                End If
                ' Editable lets a subject that is not in the list be typed directly.
                ct.Editable = True
                sv.Cells(r, c).CellType = ct
                ' StyleDayCell runs first for its day tint, lock and font defaults. The font,
                ' alignment and background set after it override those, so the subject row reads
                ' as a sub-header rather than a day-tinted cell.
                StyleDayCell(sv, r, c, i, False, False)
                sv.Cells(r, c).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                sv.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                '  교시블록 과목행(서브헤더) 배경
                sv.Cells(r, c).BackColor = Color.FromArgb(243, 244, 247)

                ' 학습제재 행
                StyleDayCell(sv, r + 1, c, i, False, True)

                ' 교과서/공책 행 — 작은 회색글씨
                StyleDayCell(sv, r + 2, c, i, False, False)
                ' Called with wrap = False, so StyleDayCell leaves the default cell type alone,
                ' and the small centered font here applies.
                sv.Cells(r + 2, c).Font = fontContentSmall
                sv.Cells(r + 2, c).HorizontalAlignment = CellHorizontalAlignment.Center   ' 교과서: 가운데
                sv.Cells(r + 2, c).ForeColor = Color.FromArgb(90, 110, 140)
            Next

            ' ★ 교시블록 행 높이 — 3분할
            sv.Rows(r).Height = 30                ' 과목
            ' With 30 + 58 + 20, each period block is 108 pixels tall, and the content row gets
            ' most of the height for wrapped text.
            sv.Rows(r + 1).Height = 58             ' 학습제재
            sv.Rows(r + 2).Height = 20             ' 교과서

            ' 교시블록 테두리
            For cc As Integer = 0 To 5
                ' Columns 0–5 cover the label column and the five day columns. Only the block's
                ' first row gets this border, so the 2-pixel darker side sits on the top edge that
                ' separates one period from the next.
                sv.Cells(r, cc).Border = New ComplexBorder(
                    blockTopSide, blockBottomSide, blockTopSide, blockTopSide)
            Next
        Next

        '  5) 준비물 행
        BuildLabelCell(sv, MaterialRow(), "준비물")
        For i As Integer = 0 To 4
            StyleDayCell(sv, MaterialRow(), DayCol(i), i, False, True)
        Next
        ' ★ 준비물 행 높이
        sv.Rows(MaterialRow()).Height = 104
        ' ★ 준비물 행 테두리 — 교시블록과 동일한 border 패턴
        For cc As Integer = 0 To 5
            ' BuildFooterRows later overwrites this material row border with its own section
            ' edges, so those are the borders that remain.
            sv.Cells(MaterialRow(), cc).Border = New ComplexBorder(
                blockTopSide, blockBottomSide, blockTopSide, blockTopSide)
        Next

        '  5-b) 준비물참고 행 ("인쇄안됨" 시각 구분)
        BuildLabelCell(sv, MaterialRefRow(), "준비물참고" & vbCrLf & "(인쇄안됨)")
        '   라벨 열(0)에 줄바꿈 가능한 TextCellType 적용
        Dim refLbl As Cell = sv.Cells(MaterialRefRow(), 0)
        ' The label text contains a CR/LF pair, so an explicit multiline, word-wrapping text type
        ' is needed to show it on two lines.
        Dim refLblType As New TextCellType() With {.Multiline = True}
        refLblType.WordWrap = True
        refLbl.CellType = refLblType
        sv.Cells(MaterialRefRow(), 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        For i As Integer = 0 To 4
            ' These cells receive line-feed-joined entries from LoadWeekData, so they keep the
            ' wrapping text type that StyleDayCell sets.
            StyleDayCell(sv, MaterialRefRow(), DayCol(i), i, False, True)
            ' ★ 참고 행은 일반 글꼴 + 작은 사이즈
            sv.Cells(MaterialRefRow(), DayCol(i)).Font = New Font("맑은 고딕", 9.5F, FontStyle.Regular)
            sv.Cells(MaterialRefRow(), DayCol(i)).ForeColor = Color.Black
        Next
        ' ★ 준비물참고 행 높이 — 준비물과 동일
        sv.Rows(MaterialRefRow()).Height = 104

        ' 숨기기
        sv.ColumnHeader.Visible = False
        ' Row 0 and column 0 already act as headers, so the control's built-in headers are hidden.
        sv.RowHeader.Visible = False

        '  셀 밖 회색 영역을 앱 파란 톤(#F5F8FC)으로
        sv.GrayAreaBackColor = Color.FromArgb(245, 248, 252)

        '  전체 격자선 색상 — 바탕색보다 한 톤 진한 연청회색
        sv.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(190, 205, 220))
        ' Horizontal and vertical grid lines use the same color as the lighter block border side,
        ' so the block outlines blend with the grid.
        sv.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(190, 205, 220))

        ' 푸터
        BuildFooterRows(sv, FooterStartRow())

        '  빌드 직후 현재 체크박스 상태 반영
        ApplyViewToggles(sv)

        '  그리드 폭을 컨트롤 폭에 맞추기
        FitGridWidth()
    End Sub

    ''' <summary>
    ''' Writes a locked, centered section label into column 0 of row r, using the same tone as the
    ''' period labels.
    ''' </summary>
    Private Sub BuildLabelCell(s As FarPoint.Win.Spread.SheetView, r As Integer, text As String)
        s.Cells(r, 0).Value = text
        s.Cells(r, 0).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
        s.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center : s.Cells(r, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        ' '교시' 셀과 동일한 톤 (#F0F1F4) → 좌측 거터 통일
        s.Cells(r, 0).BackColor = Color.FromArgb(240, 241, 244)
        s.Cells(r, 0).ForeColor = Color.FromArgb(90, 98, 110)
        s.Cells(r, 0).Locked = True
    End Sub

    ' 날짜 열 셀 기본 스타일
    '  wrap 켠 셀은 CellType을 TextCellType(WordWrap=True)으로 설정해서
    '  폭이 부족할 때 글자가 잘리지 않고 줄바꿈으로 표시되도록 한다.
    Private Sub StyleDayCell(s As FarPoint.Win.Spread.SheetView, r As Integer, c As Integer, d As Integer, locked As Boolean, wrap As Boolean)
        s.Cells(r, c).Font = fontData
        s.Cells(r, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        ' 요일별 배경 톤
        s.Cells(r, c).BackColor = DayBg(d)
        s.Cells(r, c).Locked = locked
        If wrap Then
            Dim tb As New TextCellType()
            tb.WordWrap = True : tb.Multiline = True
            s.Cells(r, c).CellType = tb
            ' 텍스트는 왼쪽으로 정렬
            s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Left
        End If
    End Sub

    ' 현재 컨트롤 폭을 읽어 5개 요일 컬럼 폭을 균등하게 다시 맞춤
    Private Sub FitGridWidth()
        Try
            ' Leaves widths alone when there is no sheet or the control is too narrow, under 426
            ' pixels wide.
            If PlanSpread.Sheets.Count = 0 Then Return
            Dim sv As SheetView = PlanSpread.ActiveSheet
            ' 컨트롤 테두리/스크롤바 몫을 뺀 사용 가능 폭
            Dim usable As Integer = PlanSpread.Width - 26
            ' For example, a width of 1100 gives usable 1074. Minus a left column of 90 that is
            ' 984, and 984 \ 5 = 196, which lies inside the 120–200 clamp.
            If usable < 400 Then Return
            ' 좌측 교시 열 폭은 고정 유지. 나머지는 요일 5개에 균등 배분.
            Dim leftW As Integer = CInt(sv.Columns(0).Width)
            Dim dayW As Integer = (usable - leftW) \ 5
            ' Clamping keeps wide controls from stretching days: a width of 1300 gives (1274 − 90)
            ' \ 5 = 236, which becomes 200.
            If dayW < 120 Then dayW = 120
            If dayW > 200 Then dayW = 200
            For i As Integer = 0 To 4
                sv.Columns(DayCol(i)).Width = dayW
            Next
        Catch
        End Try
    End Sub

    '  푸터 행 빌드
    '  구조:
    '    - 슬롯 × 2행 (라벨 / 출전)
    '    - 기념일 1행
    '    - 가정통신 13행
    '    - 시수 5행
    Private Sub BuildFooterRows(s As SheetView, startRow As Integer)
        ' 폰트 정의
        Dim labelFont As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        Dim contentFont As New Font("맑은 고딕", 8.5F)

        Dim normalBg As Color = clrFooterCellBg
        Dim quoteBg As Color = Color.FromArgb(255, 252, 240)

        ' Each footer slot uses two rows, a content row and a citation row, so slot si starts at
        ' startRow + si * 2. For example, si = 2 uses startRow + 4 and startRow + 5.
        For si As Integer = 0 To SlotCount - 1
            Dim rNorm As Integer = startRow + si * 2
            Dim rCite As Integer = rNorm + 1

            ' 슬롯 라벨
            s.Cells(rNorm, 0).Value = FooterLabelOf(footerSlots(si))
            s.Cells(rNorm, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            s.Cells(rNorm, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(rNorm, 0).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(rNorm, 0).BackColor = clrFooterBg
            s.Cells(rNorm, 0).ForeColor = Color.FromArgb(60, 70, 90)
            s.Cells(rNorm, 0).Locked = True

            ' The citation row's label cell shows arrow glyphs and is locked like the other
            ' labels.
            s.Cells(rCite, 0).Value = "◀  ▶"
            s.Cells(rCite, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            s.Cells(rCite, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(rCite, 0).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(rCite, 0).BackColor = Color.FromArgb(235, 240, 248)
            s.Cells(rCite, 0).ForeColor = Color.FromArgb(90, 120, 175)
            s.Cells(rCite, 0).Locked = True

            ' 슬롯별 배경: 명언/지혜의글은 quoteBg, 나머지는 normal
            Dim slotBg As Color = normalBg
            ' Spaces are removed before comparing, so a slot named with or without a space (for
            ' example "지혜의 글") still gets the quote background.
            Dim trimmedSlot As String = footerSlots(si).Replace(" ", "")
            If trimmedSlot = "명언" OrElse trimmedSlot = "지혜의글" Then
                slotBg = quoteBg
            End If

            ' 내용 Span (1~5)
            s.AddSpanCell(rNorm, 1, 1, 5)
            s.Cells(rNorm, 1).Font = labelFont
            s.Cells(rNorm, 1).BackColor = slotBg
            s.Cells(rNorm, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            s.Cells(rNorm, 1).VerticalAlignment = CellVerticalAlignment.Center
            ' Slot content and citation cells are editable, unlike their labels in column 0.
            s.Cells(rNorm, 1).Locked = False
            s.Rows(rNorm).Height = 30

            ' 출전 행 — 별도 셀에 색 달리 표시
            s.AddSpanCell(rCite, 1, 1, 5)
            s.Cells(rCite, 1).Font = contentFont
            s.Cells(rCite, 1).BackColor = slotBg
            s.Cells(rCite, 1).ForeColor = Color.FromArgb(110, 120, 135)
            s.Cells(rCite, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            s.Cells(rCite, 1).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(rCite, 1).Locked = False
            s.Rows(rCite).Height = 26
        Next

        ' === 기념일 ===
        Dim rAnniv As Integer = startRow + FOOT_ANNIV
        s.Cells(rAnniv, 0).Value = "기념일"
        s.Cells(rAnniv, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        s.Cells(rAnniv, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(rAnniv, 0).VerticalAlignment = CellVerticalAlignment.Center
        s.Cells(rAnniv, 0).BackColor = clrFooterBg
        s.Cells(rAnniv, 0).ForeColor = Color.FromArgb(60, 70, 90)
        s.Cells(rAnniv, 0).Locked = True
        s.AddSpanCell(rAnniv, 1, 1, 5)
        s.Cells(rAnniv, 1).Font = fontData
        s.Cells(rAnniv, 1).BackColor = Color.FromArgb(240, 248, 255)
        s.Cells(rAnniv, 1).HorizontalAlignment = CellHorizontalAlignment.Left
        s.Cells(rAnniv, 1).VerticalAlignment = CellVerticalAlignment.Center
        ' The anniversary text spans all five days and is locked, so it cannot be edited in the
        ' grid.
        s.Cells(rAnniv, 1).Locked = True
        s.Rows(rAnniv).Height = 26

        ' === 가정통신 13행 ===
        '  - 열 0은 13행 span으로 "가정통신" 제목 배치
        '  - 각 행의 열 1~5는 span된 내용 행
        Dim rGajeong As Integer = startRow + FOOT_GAJEONG
        ' The title spans GAJEONG_ROWS rows, as many as the loop below writes.
        s.AddSpanCell(rGajeong, 0, GAJEONG_ROWS, 1)
        s.Cells(rGajeong, 0).Value = "가정통신"
        s.Cells(rGajeong, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        s.Cells(rGajeong, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(rGajeong, 0).VerticalAlignment = CellVerticalAlignment.Center
        s.Cells(rGajeong, 0).BackColor = clrFooterBg
        s.Cells(rGajeong, 0).ForeColor = Color.FromArgb(60, 70, 90)
        s.Cells(rGajeong, 0).Locked = True

        '  가정통신 컨텐츠 셀에 명시적 TextCellType 설정 → WordWrap 확실히 활성화
        Dim gajeongWrapType As New TextCellType()
        ' One wrapping text type instance is assigned to every home-notice content cell in the
        ' loop below.
        gajeongWrapType.WordWrap = True : gajeongWrapType.Multiline = True
        For i As Integer = 0 To GAJEONG_ROWS - 1
            Dim rg As Integer = rGajeong + i
            ' Each home-notice row is its own one-row span across the day columns, while the title
            ' in column 0 spans all of them.
            s.AddSpanCell(rg, 1, 1, 5)
            s.Cells(rg, 1).CellType = gajeongWrapType
            s.Cells(rg, 1).Font = fontData
            s.Cells(rg, 1).BackColor = clrFooterCellBg
            s.Cells(rg, 1).HorizontalAlignment = CellHorizontalAlignment.Left
            s.Cells(rg, 1).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(rg, 1).Locked = False
            s.Rows(rg).Height = 28
        Next

        ' === 시수(5행) — 열 0 라벨 + 열 1~5 Span ===
        Dim sisuLabels As String() = {"시수", "계획", "실시", "누계", "기준"}
        Dim fontSisu As New Font("굴림체", 9)
        For i As Integer = 0 To 4
            ' The five hours rows sit at FOOT_SISU + 0 through + 4 from the footer start, labelled
            ' in the order of sisuLabels.
            Dim rr As Integer = startRow + FOOT_SISU + i
            s.Cells(rr, 0).Value = sisuLabels(i)
            s.Cells(rr, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            s.Cells(rr, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(rr, 0).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(rr, 0).BackColor = Color.FromArgb(235, 240, 248)
            s.Cells(rr, 0).ForeColor = Color.FromArgb(40, 60, 100)
            s.Cells(rr, 0).Locked = True
            s.AddSpanCell(rr, 1, 1, 5)
            s.Cells(rr, 1).Font = fontSisu
            s.Cells(rr, 1).BackColor = Color.FromArgb(250, 251, 254)
            s.Cells(rr, 1).VerticalAlignment = CellVerticalAlignment.Center
            ' Hours content cells are locked as well, so they cannot be edited in the grid.
            s.Cells(rr, 1).Locked = True
            s.Rows(rr).Height = 30
        Next

        ' === 구간 테두리 ===
        Dim thickEdge As New ComplexBorderSide(Color.FromArgb(205, 212, 222), 1)
        Dim deepEdge As New ComplexBorderSide(Color.FromArgb(170, 178, 190), 2)
        ' This is the fifth and last hours row, and the bottom edge of the whole table.
        Dim lastSheeRow As Integer = startRow + FOOT_SISU + 4
        For c As Integer = 0 To 5
            ' 준비물 행 하단 굵은선
            s.Cells(MaterialRow(), c).Border = New ComplexBorder(thickEdge, deepEdge, thickEdge, thickEdge)
            ' 푸터 첫 슬롯행
            s.Cells(startRow, c).Border = New ComplexBorder(thickEdge, deepEdge, thickEdge, thickEdge)
            ' 가정통신 첫 행
            s.Cells(startRow + FOOT_GAJEONG, c).Border = New ComplexBorder(thickEdge, deepEdge, thickEdge, thickEdge)
            ' 시수 첫 행
            s.Cells(startRow + FOOT_SISU, c).Border = New ComplexBorder(thickEdge, deepEdge, thickEdge, thickEdge)
            ' 시수 마지막 행 하단 — 두껍게 (테이블 하단 경계)
            s.Cells(lastSheeRow, c).Border = New ComplexBorder(thickEdge, thickEdge, thickEdge, deepEdge)
        Next
    End Sub

    ' 주차별 날짜 범위를 DB에서 로드
    Private Sub LoadWeekRangesFromDb()
        ' A repository failure is only logged and leaves an empty range list, so the form still
        ' opens.
        Try
            weekRanges = repo.LoadWeekRanges(thak, tban, hakki, tyear)
        Catch ex As Exception
            Debug.WriteLine("LoadWeekRangesFromDb 오류: " & ex.Message)
            weekRanges = New List(Of WeekRange)()
        End Try
        ' maxWeek never drops below 1, even with no ranges, so week navigation and the clamps in
        ' this file always have a valid upper bound.
        maxWeek = If(weekRanges IsNot Nothing AndAlso weekRanges.Count > 0, weekRanges.Count, 1)
        ' The week combo is filled after maxWeek is set, so it reflects the newly loaded ranges.
        PopulateWeekCombo()
    End Sub

    ' 현재 주차 찾기
    '  오늘 날짜가 포함된 주차를 찾는다. 주차 범위가 없으면 1주차.
    Private Sub FindCurrentWeek()
        If weekRanges Is Nothing OrElse weekRanges.Count = 0 Then
            currentWeek = 1
        Else
            ' The service result is clamped to 1..maxWeek; for example, 0 becomes 1, and 20 with
            ' maxWeek 18 becomes 18.
            currentWeek = WeeklyPlanService.FindCurrentWeek(weekRanges, DateTime.Now)
            If currentWeek < 1 Then currentWeek = 1
            If currentWeek > maxWeek Then currentWeek = maxWeek
        End If

        '  디버그 오버라이드
        '    환경변수 EASYEDU_WEEK에 숫자가 지정되면 해당 주차로 강제.
        Try
            Dim override_env As String = System.Environment.GetEnvironmentVariable("EASYEDU_WEEK")
            If override_env IsNot Nothing Then
                Dim manual As Integer
                ' An override replaces the computed week only when it parses as an integer within
                ' 1..maxWeek. Text such as "abc" or a value like 0 keeps the computed week, and
                ' any exception while reading the variable is swallowed.
                If Integer.TryParse(override_env, manual) Then
                    If manual >= 1 AndAlso manual <= maxWeek Then
                        currentWeek = manual
                    End If
                End If
            End If
        Catch
        End Try

        ' The display is updated only after both the computed week and the override have settled
        ' currentWeek.
        UpdateWeekDisplay()
    End Sub

    Private Sub LoadWeekData()
        If PlanSpread.Sheets.Count = 0 Then Return
        Dim fpSheet As SheetView = PlanSpread.ActiveSheet

        ' isSavingCell stays True for the whole reload. The Finally block resets it on the early
        ' Return path and on exceptions.
        isSavingCell = True
        Try
            For i As Integer = 0 To 4
                Dim c As Integer = DayCol(i)
                ' Values, colors and locks from the previous week are reset first, so holiday or
                ' event colors do not carry over to days that lack them now.
                fpSheet.Cells(1, c).Value = Nothing                    ' 행사행 초기화
                fpSheet.Cells(MaterialRow(), c).Value = Nothing        ' 준비물 초기화
                fpSheet.Cells(MaterialRefRow(), c).Value = Nothing     ' 준비물참고 초기화
                For p As Integer = 1 To periodsPerDay                  ' 교시블록 3행(과목/제재/교과서) 초기화
                    Dim r0 As Integer = PeriodTop(p)
                    For d As Integer = 0 To 2
                        fpSheet.Cells(r0 + d, c).Value = Nothing
                        fpSheet.Cells(r0 + d, c).ForeColor = Color.Black
                        fpSheet.Cells(r0 + d, c).BackColor = DayBg(i)
                        fpSheet.Cells(r0 + d, c).Locked = False
                    Next
                    ' The content row's font is restored to fontData on every reload.
                    fpSheet.Cells(r0 + 1, c).Font = fontData
                    ' 과목행(r0, 서브헤더) 글자색
                    fpSheet.Cells(r0, c).ForeColor = Color.FromArgb(20, 40, 70)
                    ' Restores the subject row's sub-header colors that BuildGrid gave it,
                    ' replacing the plain reset above.
                    fpSheet.Cells(r0, c).BackColor = Color.FromArgb(243, 244, 247)
                Next
            Next

            ' DB 로드
            Try
                ' On failure an error message box is shown, and currentData becomes Nothing, which
                ' takes the early path below.
                currentData = repo.LoadWeek(thak, tban, hakki, tyear, currentWeek)
            Catch ex As Exception
                Debug.WriteLine("LoadWeek 오류: " & ex.Message)
                EduMsg.Show("주간학습 불러오기 오류: " & ex.Message, "주간학습",
                           MessageBoxButtons.OK, MessageBoxIcon.Error)
                currentData = Nothing
            End Try
            ' With no lesson data, the day cells stay cleared, but the footer, book, dajim and
            ' toggle state are still refreshed before returning.
            If currentData Is Nothing OrElse currentData.Lessons Is Nothing Then
                UpdateWeekDisplay()
                UpdateFooter()
                LoadFooterData(fpSheet)
                LoadBookOfWeek()
                LoadDajim()
                ApplyViewToggles(fpSheet)
                Return
            End If

            '  준비물 — 사용자 준비물을 요일별 CSV로 조립
            '  준비물참고 — 그 밖의 준비물을 "<과목> 내용" 형태로 조립
            Dim byDayMat(4) As String
            Dim byDayRef(4) As String

            For Each L As PeriodLesson In currentData.Lessons
                ' 빈 셀 건너뜀
                If L Is Nothing OrElse L.IsEmpty Then Continue For

                ' 범위 비정상 건너뜀
                If L.DayIndex < 0 OrElse L.DayIndex > 4 Then Continue For
                ' Lessons outside Monday–Friday or outside 1..periodsPerDay are skipped rather
                ' than failing.
                If L.Period < 1 OrElse L.Period > periodsPerDay Then Continue For

                Dim c As Integer = DayCol(L.DayIndex)
                Dim r As Integer = PeriodTop(L.Period)

                ' 블록 3행 범위 검사
                If r + 2 >= fpSheet.RowCount Then Continue For

                '   1행 과목 / 2행 학습제재(단원명_학습내용) / 3행 교과서
                fpSheet.Cells(r, c).Value = SubCodeName(L.SubjectCode)
                ' The Tag keeps the lesson's Chasi with the subject cell without displaying it.
                fpSheet.Cells(r, c).Tag = L.Chasi                    ' 차시 태그로 보관 (보이지 않음)

                ' Example with every part shown: UnitName "A", content "B" and Related "C" give
                ' "A_B  (C)". With only Related "C", Trim turns "  (C)" into "(C)". When "학습제재" is
                ' hidden, nothing is written to the content row.
                Dim contentText As String = L.LearningContent
                If L.UnitName <> "" AndAlso IsShown("단원명") Then
                    contentText = If(contentText <> "", L.UnitName & "_" & contentText, L.UnitName)
                End If
                If IsShown("관련영역") AndAlso L.Related <> "" Then contentText = (contentText & "  (" & L.Related & ")").Trim()
                If contentText <> "" AndAlso IsShown("학습제재") Then fpSheet.Cells(r + 1, c).Value = contentText
                If L.Page <> "" Then fpSheet.Cells(r + 2, c).Value = L.Page
                '  준비물 합성
                If L.Material <> "" Then
                    If L.MaterialIsUser Then
                        ' User materials for the same day are joined with ", ", so "풀" then "가위"
                        ' become "풀, 가위".
                        byDayMat(L.DayIndex) = If(String.IsNullOrEmpty(byDayMat(L.DayIndex)), L.Material, byDayMat(L.DayIndex) & ", " & L.Material)
                    Else
                        ' Other materials are prefixed with the raw subject code in angle brackets
                        ' and joined with a line feed, one line per lesson.
                        Dim synth As String = "<" & L.SubjectCode & "> " & L.Material
                        byDayRef(L.DayIndex) = If(String.IsNullOrEmpty(byDayRef(L.DayIndex)), synth, byDayRef(L.DayIndex) & vbLf & synth)
                    End If
                End If
                ' A holiday colors the subject text and tints all three rows of the block.
                If L.Tag = "holiday" Then
                    fpSheet.Cells(r, c).ForeColor = clrHolidayText
                    For d2 As Integer = 0 To 2 : fpSheet.Cells(r + d2, c).BackColor = clrHolidayBg : Next ' 블록 3행 동일 처리
                End If
                ' Either subject code "행" or an "event" tag marks the lesson as an event; both the
                ' subject and content rows take the event color.
                If L.SubjectCode = "행" OrElse L.Tag = "event" Then
                    fpSheet.Cells(r, c).ForeColor = clrEventText
                    fpSheet.Cells(r + 1, c).ForeColor = clrEventText
                End If
                If L.IsFixed Then
                    fpSheet.Cells(r + 1, c).ForeColor = clrFixedText
                End If
            Next

            ' 준비물 행 / 준비물참고 행에 결과 세팅
            For i As Integer = 0 To 4
                Dim c As Integer = DayCol(i)
                ' Only non-empty results are written, so days without materials keep the empty
                ' value set during clearing.
                If Not String.IsNullOrEmpty(byDayMat(i)) Then fpSheet.Cells(MaterialRow(), c).Value = byDayMat(i)
                If Not String.IsNullOrEmpty(byDayRef(i)) Then fpSheet.Cells(MaterialRefRow(), c).Value = byDayRef(i)
            Next

            ' These passes run after every lesson cell is filled and before the footer and toggles
            ' are refreshed.
            Apply행사일세로(fpSheet)
            ApplyHangsaToWeek(True)
            Apply비교과ToWeek(fpSheet)
            LoadFooterData(fpSheet)
            LoadBookOfWeek()
            LoadDajim()
            '  DB 로드 직후 현재 토글 상태 반영
            ApplyViewToggles(fpSheet)
            UpdateWeekDisplay()
            UpdateFooter()
        Finally
            isSavingCell = False
        End Try

    End Sub

    Private Sub OnPrevWeek(sender As Object, e As EventArgs) Handles btnPrevWeek.Click
        NavigateWeek(-1)
    End Sub

    Private Sub OnNextWeek(sender As Object, e As EventArgs) Handles btnNextWeek.Click
        NavigateWeek(1)
    End Sub

    ' 주차 이동 — 다음 주로 갈 때 내용유지가 켜져 있으면 이전 주 준비물을 빈 요일에 복사
    Private Sub NavigateWeek(delta As Integer)
        ' Going below week 1 opens the type selection dialog instead of changing weeks, and going
        ' past maxWeek does nothing.
        Dim target As Integer = currentWeek + delta
        If target < 1 Then
            ShowTypeSelectDialog(False)
        Else
            If target > maxWeek Then Return
            ' Materials are captured only when moving forward with the keep option checked, and
            ' before LoadWeekData replaces the grid. For example, going from week 3 to 4 copies
            ' week 3's text first. Otherwise any stale capture is dropped.
            If delta > 0 AndAlso chkKeepMaterials.Checked Then
                CapturePrevWeekMaterials()
            Else
                prevWeekMaterials = Nothing
            End If
            currentWeek = target
            LoadWeekData()
            ' The capture is applied once after the new week loads, then cleared so it cannot leak
            ' into a later navigation.
            If prevWeekMaterials IsNot Nothing Then
                ApplyKeptMaterials()
                prevWeekMaterials = Nothing
            End If
        End If
    End Sub

    ' 현재 시트의 준비물 행 값을 요일별로 Dictionary에 보관
    ' 값이 없으면 해당 요일은 Dictionary에 포함되지 않음 (= 복사 대상 아님)
    Private Sub CapturePrevWeekMaterials()
        ' The dictionary is created before the guard, so on an early return ApplyKeptMaterials
        ' gets an empty map instead of Nothing.
        prevWeekMaterials = New Dictionary(Of Integer, String)()
        Try
            If PlanSpread.Sheets.Count = 0 Then Return
            Dim s As SheetView = PlanSpread.ActiveSheet

            For i As Integer = 0 To 4
                Dim matText As String = SafeCellText(s, MaterialRow(), DayCol(i))
                ' Only days with text get a key, so days that were empty in the old week are never
                ' copied.
                If matText <> "" Then prevWeekMaterials(i) = matText
            Next
        Catch
        End Try
    End Sub

    ' 새 주로 이동 후, 해당 요일 준비물이 빈 칸일 때에만 이전 주 내용 복사
    Private Sub ApplyKeptMaterials()
        Try
            If PlanSpread.Sheets.Count = 0 Then Return
            Dim s As SheetView = PlanSpread.ActiveSheet
            Dim applied As Integer = 0

            For Each kv In prevWeekMaterials
                Dim dayIdx As Integer = kv.Key
                Dim cur As String = SafeCellText(s, MaterialRow(), DayCol(dayIdx))
                ' A day that already has its own materials in the new week keeps them; only empty
                ' cells are filled and then saved through SaveCellRowToDb.
                If cur = "" Then
                    s.Cells(MaterialRow(), DayCol(dayIdx)).Value = kv.Value
                    SaveCellRowToDb(dayIdx, 1)
                    applied += 1
                End If
            Next

            If applied > 0 Then
                ' The status text changes only when at least one day was actually copied.
                footerLabel.Text = $"  ✓ 준비물 내용유지: {applied}개 요일에 이전 주 준비물 복사"
            End If
        Catch ex As Exception
            ' Failures while copying are only logged, so days filled before the error keep their
            ' copied text.
            Debug.WriteLine("ApplyKeptMaterials 오류: " & ex.Message)
        End Try
    End Sub

    Private Sub OnRefresh(sender As Object, e As EventArgs) Handles btnRefresh.Click
        LoadWeekRangesFromDb()
        ' The range count can shrink after a reload; for example, sitting at week 18 when only 16
        ' ranges now exist moves to week 16.
        If currentWeek > maxWeek Then currentWeek = maxWeek
        LoadWeekData()
    End Sub

    ' 학년도 시간표 열기
    Private Sub OnOpenSiganpyo(sender As Object, e As EventArgs) Handles btnSiganpyo.Click
        YearTimetableForm.FocusOrCreate(Me)
    End Sub

    ' ============================================================
    ' 인쇄
    ' ============================================================
    Private Sub OnPrint(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            If PlanSpread.Sheets.Count = 0 Then Return
            Dim s As SheetView = PlanSpread.ActiveSheet
            Dim pi As New FarPoint.Win.Spread.PrintInfo()
            ' The job name and header are built from grade, class and the current week; If(…, "")
            ' substitutes an empty school name when the setting is Nothing.
            pi.JobName = $"{thak}학년{tban}반 {currentWeek}주차 주간학습"
            pi.Header = $"/lc/fb/fs""12""{If(AppSettings.gSchool, "")} {thak}학년 {tban}반    {currentWeek}주차 주간학습안내"
            ' The header and footer strings use Spread print control codes; /p and /pc place the
            ' page number and page count.
            pi.Footer = "/rc/fs""8""[페이지 /p / /pc]"
            pi.Orientation = FarPoint.Win.Spread.PrintOrientation.Portrait
            pi.ShowGrid = True
            pi.ShowBorder = True
            pi.UseSmartPrint = True
            ' Preview = True opens a print preview first instead of sending the sheet straight to
            ' the printer.
            pi.Preview = True
            s.PrintInfo = pi
            PlanSpread.PrintSheet(0)
        Catch ex As Exception
            ' Any printing error is reported in a message box instead of being thrown.
            EduMsg.Show("인쇄 오류: " & ex.Message, "인쇄",
                       MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
