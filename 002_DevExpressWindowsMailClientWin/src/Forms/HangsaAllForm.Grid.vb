' Builds and maintains the FarPoint Spread sheet that holds the form's event rows: one frozen
' header row, 50 data rows, and a per-column mix of text, checkbox and combo cell types. Per-row
' styling always goes through ApplyRowFormatting, which takes its background from 행날짜그룹색 (built on
' 날짜그룹키) and its weekday and holiday text colour from ApplyRowDateColor. ApplyRowDateColor reads
' holidayDates, so LoadHolidayCache has to run before rows are formatted for holidays to show in
' red. The Change handler attached in SetupGrid reacts to edits, and the shared isLoading flag
' keeps programmatic writes from being treated as user edits. RestripeAllRows redoes formatting,
' date merging and overlap colouring after rows are inserted or removed.
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraRichEdit.Services
Imports DevExpress.XtraRichEdit.API.Native
Imports System.Web
Imports System.Security
Imports DevExpress.XtraEditors
Imports DevExpress.Skins
Imports DevExpress.LookAndFeel
Imports DevExpress.Utils
Imports System.Net.Mail
Imports System.ComponentModel
Imports DevExpress.XtraBars
Imports System.Runtime.Serialization.Formatters.Binary
Imports DevExpress.XtraBars.Docking
Imports DevExpress.XtraGrid.Views.Grid
Imports System.ComponentModel.DataAnnotations
Imports DevExpress.XtraScheduler
Imports DevExpress.WindowsMailClient.Win.Controls
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class HangsaAllForm : Inherits EduXtraForm
        ' 열 인덱스 상수 (적용과목, 영역(과목) 추가 후)

        ' 관련 영역 목록은 AppSettings.gRelatedAreas에서 런타임에 로드

        ' [성능] 공휴일 날짜를 DB에서 1회 로드 후 캐시 (ApplyRowDateColor 매 행 DB 조회 제거)

        ' 폰트 캐시 (셀마다 new Font() 생성 금지)

        Private Sub SetupGrid()
            ' FpSpread: .xss 없이 코드로 구성
            If SpreadGrid.Sheets.Count = 0 Then SpreadGrid.Sheets.Add(New FarPoint.Win.Spread.SheetView())
            ' Every later call targets ActiveSheet, so this works on the sheet that was just added
            ' when the control started with none.
            Dim sheet As FarPoint.Win.Spread.SheetView = SpreadGrid.ActiveSheet
            ' The header array below has 23 labels, and the loop that writes them assumes
            ' TOTAL_COLS is at least that many.
            sheet.ColumnCount = TOTAL_COLS   ' 컬럼 23개
            ' Row 0 is the header, so this gives 50 editable data rows (1 to 50); every data loop
            ' in this class starts at row 1 for that reason.
            sheet.RowCount = 51
            ' Freezing one row and one column keeps the header and the 순 numbering visible while
            ' scrolling.
            sheet.FrozenRowCount = 1
            sheet.FrozenColumnCount = 1
            HideSheetHeaders()
            sheet.Rows.Default.Height = 30
            ' 빈 공간(데이터 없는 그리드 영역) 배경색 — 밝은 파스텔 하늘색 계열
            sheet.GrayAreaBackColor = Color.FromArgb(245, 248, 252)
            ' 선택된 셀 색상 — 파스텔 하늘색
            Try
                ' The selection colours are set inside Try so that a failure here does not stop
                ' the rest of the grid setup.
                sheet.SelectionBackColor = Color.FromArgb(190, 216, 245)
                sheet.SelectionForeColor = Color.Black
            Catch
                ' 지원하지 않는 환경에서도 폰트/그리드 세팅은 계속 진행
            End Try
            ' 가로/세로 스크롤바는 필요할 때만 표시
            SpreadGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            SpreadGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            ' 옅은 격자선 — 파스텔 색 배경 셀에서 자연스럽게 섞임
            sheet.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, gridLineColor)
            sheet.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, gridLineColor)
            ' Widths are set before the cell types; a width of 0 hides a column while keeping its
            ' data in the sheet.
            sheet.Columns(0).Width = 32  ' 순 (STT)
            sheet.Columns(1).Width = 120  ' 날짜
            sheet.Columns(2).Width = 40  ' 요일
            sheet.Columns(3).Width = 190  ' 행사명
            sheet.Columns(4).Width = 130  ' 적용학년
            ' 학년 열 6개는 너비 0으로 숨김. 적용학년 데이터 입력은 col4(텍스트).
            sheet.Columns(5).Width = 0   ' 빈 열
            sheet.Columns(6).Width = 0   ' 빈 열
            sheet.Columns(7).Width = 0   ' 빈 열
            sheet.Columns(8).Width = 0   ' 빈 열
            sheet.Columns(9).Width = 0   ' 빈 열
            sheet.Columns(COL_GRADE6).Width = 0   ' 빈 열
            sheet.Columns(COL_START).Width = 80  ' 시작
            sheet.Columns(COL_END).Width = 80  ' 종료
            sheet.Columns(COL_SUBJECT).Width = 140  ' 적용과목
            ' 영역(과목) 열 — 숨김 (코드 데이터 유지)
            sheet.Columns(COL_AREA).Width = 130
            ' COL_AREA is both given a width and hidden, so its values still exist for
            ' ApplyAreaCell and anything reading the row.
            sheet.Columns(COL_AREA).Visible = False
            sheet.Columns(COL_TOPIC).Width = 220  ' 학습주제
            sheet.Columns(COL_REL1).Width = 170  ' 관련영역1
            sheet.Columns(COL_REL2).Width = 170  ' 관련영역2
            sheet.Columns(COL_REL3).Width = 170  ' 관련영역3
            sheet.Columns(COL_DETAIL).Width = 100  ' 행사구분
            sheet.Columns(COL_DEPT).Width = 120  ' 업무부서
            sheet.Columns(COL_BIGO).Width = 80  ' 비고
            sheet.Columns(COL_SISU).Width = 65   ' 시수

            ' 1행 헤더 텍스트
            sheet.Rows(0).Height = 36

            ' The array position is the column index, so this order has to match the COL_*
            ' constants: "1".."6" land on the grade columns 5..10 and "시수" on COL_SISU.
            Dim headers() As String = {"순", "날짜", "요일", "행사명(단원명)", "적용학년",
                "1", "2", "3", "4", "5", "6", "시작", "종료", "적용과목", "영역(과목)", "학습주제(필요시입력)",
                "관련영역1", "관련영역2", "관련영역3", "상세(세부)", "업무부서", "비 고", "시수"}
            For j As Integer = 0 To headers.Length - 1
                ' Header cells are written before the row loop so that ApplyRowFormatting, which
                ' starts at row 1, never overwrites them.
                sheet.Cells(0, j).Value = headers(j)
                sheet.Cells(0, j).Font = fontHeader
                sheet.Cells(0, j).ForeColor = headerFg
                sheet.Cells(0, j).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(0, j).VerticalAlignment = CellVerticalAlignment.Center
                sheet.Cells(0, j).BackColor = headerBg
                sheet.Cells(0, j).Locked = True  ' 헤더 전체 읽기전용
            Next

            ' 데이터 행: 높이 30 + 행 포맷(날짜 그룹별 배경색 등)
            For r As Integer = 1 To sheet.RowCount - 1
                ' Every data row is formatted once here; RestripeAllRows repeats the same call
                ' after structural edits.
                sheet.Rows(r).Height = 30
                ApplyRowFormatting(sheet, r)
            Next

            ' ── 적용학년 1~6학년: 열별 CheckBoxCellType 부착 ──
            '   TextTrue/TextFalse/TextIndeterminate 모두 학년 번호로 지정
            Dim gCIdx As Integer
            Dim gNum As String
            For gCIdx = COL_GRADE1 To COL_GRADE6
                ' A new CheckBoxCellType is created for each column because each one carries its
                ' own grade label.
                Dim gChk As New FarPoint.Win.Spread.CellType.CheckBoxCellType()
                ' Column COL_GRADE1 (5) shows "1" and column COL_GRADE6 (10) shows "6". All three state texts
                ' are the grade number, so the label is the same whether checked or not.
                gNum = (gCIdx - COL_GRADE1 + 1).ToString()
                gChk.TextTrue = gNum
                gChk.TextFalse = gNum
                gChk.TextIndeterminate = gNum
                sheet.Columns(gCIdx).CellType = gChk
                sheet.Columns(gCIdx).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Columns(gCIdx).VerticalAlignment = CellVerticalAlignment.Center
            Next
            ' 헤더 "1"~"6"은 텍스트 셀 — 텍스트 = 학년 번호
            For gCIdx = COL_GRADE1 To COL_GRADE6
                ' The column-wide checkbox type would also apply to row 0, so each header cell
                ' gets its own text type and shows the digit as plain text.
                sheet.Cells(0, gCIdx).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
                sheet.Cells(0, gCIdx).Value = (gCIdx - COL_GRADE1 + 1).ToString()
            Next

            ' ── 적용학년열(4), 날짜(1) = TextCellType ──
            sheet.Columns(4).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            sheet.Columns(1).CellType = New FarPoint.Win.Spread.CellType.TextCellType()

            ' 전체 열 기본 가운데 정렬
            For c As Integer = 0 To COL_SISU
                ' Every column from 0 through COL_SISU is centred first, and the few columns that
                ' need something else are overridden right after.
                sheet.Columns(c).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Columns(c).VerticalAlignment = CellVerticalAlignment.Center
            Next
            sheet.Columns(3).HorizontalAlignment = CellHorizontalAlignment.Center  ' 행사명
            ' 학습주제는 긴 텍스트가 입력되므로 왼쪽 정렬
            sheet.Columns(COL_TOPIC).HorizontalAlignment = CellHorizontalAlignment.Left

            ' ── 행사명(3): TextCellType, 최대 10글자 ──
            Dim eventType As New FarPoint.Win.Spread.CellType.TextCellType()
            eventType.MaxLength = 10
            sheet.Columns(3).CellType = eventType

            ' ── 학습주제(COL_TOPIC): TextCellType, 최대 150글자 ──
            Dim topicType As New FarPoint.Win.Spread.CellType.TextCellType()
            topicType.MaxLength = 150
            sheet.Columns(COL_TOPIC).CellType = topicType

            ' ── 관련영역1/2/3: 말줄임 셀 ──
            ' 목록은 AppSettings.gRelatedAreas 에서 런타임 로드.
            AppSettings.EnsureRelatedAreas()
            Dim relAreas As New List(Of String)
            ' relatedAreaItems always starts with an empty entry, followed by either the
            ' configured areas or the built-in list below.
            relAreas.Add("")
            If AppSettings.gRelatedAreas.Count > 0 Then
                relAreas.AddRange(AppSettings.gRelatedAreas)
            Else
                ' 설정 목록이 비었을 때 사용하는 기본값
                relAreas.AddRange({
                    "학교폭력예방교육", "학교폭력예방및신변보호교육", "폭력예방및신변보호",
                    "약물 및 사이버 중독예방", "약물오남용예방교육",
                    "성폭력예방교육", "성교육", "성희롱예방교육",
                    "아동학대예방교육", "실종유괴예방교육",
                    "교통안전교육", "생활안전교육", "재난안전교육",
                    "보건교육", "감염병예방교육", "응급처치교육",
                    "민주시민교육", "인권교육", "다문화교육", "통일교육",
                    "환경교육", "경제교육", "미디어리터러시교육",
                    "진로교육", "독서교육", "정보통신윤리교육"
                })
            End If
            ' The related-area columns use 말줄임TextCellType rather than a combo, so
            ' relatedAreaItems is kept on the form for other code to read.
            relatedAreaItems = relAreas.ToArray()
            Dim relCols() As Integer = {COL_REL1, COL_REL2, COL_REL3}
            For Each relCol In relCols
                sheet.Columns(relCol).CellType = New 말줄임TextCellType()
            Next
            ' 셀 텍스트 팁 표시 정책
            SpreadGrid.TextTipPolicy = FarPoint.Win.Spread.TextTipPolicy.Floating

            ' ── 비고(COL_BIGO): TextCellType, 최대 150글자 ──
            Dim bigoType As New FarPoint.Win.Spread.CellType.TextCellType()
            bigoType.MaxLength = 150
            sheet.Columns(COL_BIGO).CellType = bigoType

            ' ── 날짜(1): 약식 날짜입력 셀, 최대 10글자 ──
            Dim dateType As New 날짜약식Text()
            ' MaxLength 10 fits a date typed with four-digit year and separators, the same length
            ' ApplyRowDateColor and LoadHolidayCache require.
            dateType.MaxLength = 10
            sheet.Columns(1).CellType = dateType

            ' ── 시작 / 종료: TextCellType ──
            sheet.Columns(COL_START).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            sheet.Columns(COL_START).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Columns(COL_END).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            sheet.Columns(COL_END).HorizontalAlignment = CellHorizontalAlignment.Center
            ' ── 적용과목(COL_SUBJECT): TextCellType ──
            sheet.Columns(COL_SUBJECT).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            sheet.Columns(COL_SUBJECT).HorizontalAlignment = CellHorizontalAlignment.Center
            ' ── 영역(COL_AREA): 콤보박스 ──
            Dim areaType As New FarPoint.Win.Spread.CellType.ComboBoxCellType()
            ' The area combo starts with only an empty item; ApplyAreaCell fills the value when a
            ' subject is chosen.
            areaType.Items = New String() {""}
            ' Editable combos accept typed text that is not in Items, so values outside these
            ' lists can still reach the cells.
            areaType.Editable = True
            areaType.MaxDrop = 10
            sheet.Columns(COL_AREA).CellType = areaType

            ' ── 상세(COL_DETAIL): 콤보박스 ──
            Dim detailType As New FarPoint.Win.Spread.CellType.ComboBoxCellType()
            detailType.Items = New String() {"", "전교활동", "학급활동", "학년활동"}
            detailType.Editable = True
            detailType.MaxDrop = 10
            sheet.Columns(COL_DETAIL).CellType = detailType

            ' ── 업무부서(COL_DEPT): 콤보박스 ──
            Dim deptType As New FarPoint.Win.Spread.CellType.ComboBoxCellType()
            deptType.Items = New String() {"", "교무부", "연구부", "생활지도부", "체육부", "방과후부", "과학부", "정보부"}
            deptType.Editable = True
            deptType.MaxDrop = 10
            sheet.Columns(COL_DEPT).CellType = deptType

            ' ── 시수(COL_SISU): 자동계산 열 ──
            '    Locked=True 로 편집 차단 (자동계산 결과로만 채워짐)
            Dim sisuType As New FarPoint.Win.Spread.CellType.TextCellType()
            sheet.Columns(COL_SISU).CellType = sisuType
            sheet.Columns(COL_SISU).HorizontalAlignment = CellHorizontalAlignment.Center
            ' 각 데이터 행의 시수 셀을 명시적으로 잠금
            For r As Integer = 1 To sheet.RowCount - 1
                ' Locking is applied per data cell after the row formatting loop, and the pale
                ' yellow background marks these cells as computed.
                sheet.Cells(r, COL_SISU).Locked = True
                sheet.Cells(r, COL_SISU).BackColor = Color.FromArgb(255, 255, 230)
            Next

            ' ── 1행 헤더: 전 열 텍스트 셀 ──
            Dim headerType As New FarPoint.Win.Spread.CellType.TextCellType()
            For j As Integer = 0 To COL_SISU
                ' All header cells share one TextCellType instance, which replaces any column type
                ' (checkbox, combo, date) on row 0.
                sheet.Cells(0, j).CellType = headerType
            Next

            ' 변경 시 Dirty 처리 + 기타 처리
            AddHandler SpreadGrid.Change, Sub(sender, e)
                ' isDirty is set only for edits made while isLoading is false, so grid loading
                ' does not count as a change.
                If Not isLoading Then isDirty = True

                ' 날짜/행사명 변경 시 달력 행사 갱신
                If Not isLoading AndAlso (e.Column = 1 OrElse e.Column = 3) Then
                    Try
                        ' Column 1 is the date and column 3 the event name; calendar refresh
                        ' failures are swallowed so editing continues.
                        RefreshCalendarEvents()
                    Catch
                    End Try
                End If

                ' 적용학년 변경 시 학년 체크 동기화
                If Not isLoading AndAlso e.Column = 4 AndAlso e.Row >= 1 Then
                    ' The row is copied into a local so the deferred lambda uses the row from this
                    ' event, not a later one.
                    Dim eRow As Integer = e.Row
                    Try
                        If Me.IsHandleCreated Then
                            ' BeginInvoke queues the sync on the UI message loop, so it runs after
                            ' this Change event finishes; without a window handle it runs
                            ' immediately instead.
                            Me.BeginInvoke(New UiCallback(Sub() 적용학년동기화(SpreadGrid.ActiveSheet, eRow)))
                        Else
                            적용학년동기화(SpreadGrid.ActiveSheet, eRow)
                        End If
                    Catch
                    End Try
                End If

                ' 적용과목 선택 시 영역 자동 입력
                If e.Column = COL_SUBJECT AndAlso e.Row >= 1 Then
                    Try
                        Dim s As FarPoint.Win.Spread.SheetView = SpreadGrid.ActiveSheet
                        ' The value is trimmed before the lookup, so surrounding spaces alone do
                        ' not cause a rejection.
                        Dim sel As String = SafeGetText(s, e.Row, COL_SUBJECT).Trim()
                        ' 목록에 없는 값이면 빈 문자열로
                        If sel <> "" Then
                            Dim list As String() = 과목팝업항목(s, e.Row)
                            ' Array.IndexOf is an exact, case-sensitive match against the row's
                            ' allowed subjects from 과목팝업항목.
                            If Array.IndexOf(list, sel) < 0 Then
                                Dim rejectedVal = sel
                                ' isLoading is raised around the reset so that the handler
                                ' branches guarded by it do not treat the clearing as a user edit.
                                isLoading = True
                                s.Cells(e.Row, COL_SUBJECT).Value = ""
                                isLoading = False
                                sel = ""
                                EduMsg.Show("'" & rejectedVal & "'은(는) 고를 수 있는 과목이 아닙니다." & vbCrLf &
                                               "목록에 있는 과목만 넣을 수 있습니다.",
                                               "적용과목 확인",
                                               MessageBoxButtons.OK, MessageBoxIcon.Information)
                            End If
                        End If
                        ' ApplyAreaCell runs even when sel was cleared, so a rejected or erased
                        ' subject also resets the area cell.
                        ApplyAreaCell(s, e.Row, sel)

                        ' 행사일: 시작/종료 텍스트 지우고 잠금
                        Dim isEventDay = (sel = "행사일")
                        isLoading = True
                        If isEventDay Then
                            s.Cells(e.Row, COL_START).Value = Nothing
                            s.Cells(e.Row, COL_END).Value = Nothing
                        End If
                        s.Cells(e.Row, COL_START).Locked = isEventDay
                        s.Cells(e.Row, COL_END).Locked = isEventDay
                        isLoading = False
                        ' 과목 변경 후 시간 영역 색 갱신
                        Apply시간수색(s, e.Row)
                    Catch
                    End Try
                    ' 과목이 바뀌면 시수 재계산
                    UpdateSiSuCell(SpreadGrid.ActiveSheet, e.Row)
                End If


                ' 시작/종료 입력 정규화 + 시수 갱신
                If Not isLoading AndAlso (e.Column = COL_START OrElse e.Column = COL_END) AndAlso e.Row >= 1 Then
                    Try
                        ' Normalising runs first so that the 시수 calculation and the time colouring
                        ' both read the cleaned start and end text.
                        NormalizeStartEnd(SpreadGrid.ActiveSheet, e.Row)
                        UpdateSiSuCell(SpreadGrid.ActiveSheet, e.Row)
                        ' 시간 입력 후 시간 영역 색 갱신
                        Apply시간수색(SpreadGrid.ActiveSheet, e.Row)
                    Catch
                    End Try
                End If
                ' 관련영역1/2/3 변경 처리
                If Not isLoading AndAlso e.Row >= 1 AndAlso (e.Column = COL_REL1 OrElse e.Column = COL_REL2 OrElse e.Column = COL_REL3) Then
                    관련영역변경처리(e.Row, e.Column)
                End If

                ' 날짜/시간/적용과목 열 변경 시 겹침 색상 갱신
                If Not isLoading AndAlso e.Row >= 1 AndAlso
                   (e.Column = COL_DATE OrElse e.Column = COL_START OrElse e.Column = COL_END OrElse
                    e.Column = COL_SUBJECT) Then
                    겹침색갱신()
                End If
            End Sub

            ' ── 행 복사/붙여넣기/삽입/삭제 컨텍스트 메뉴 ──
            addjMenu = New System.Windows.Forms.ContextMenuStrip()
            ' The menu is created here but not attached; the CellClick handler or other code
            ' decides when it is shown.
            addjMenu.Font = New Font("맑은 고딕", 10)       ' 메뉴 폰트 크기
            Dim addj As New System.Windows.Forms.ToolStripMenuItem("행복사")
            Dim miInsPaste As New System.Windows.Forms.ToolStripMenuItem("삽입→행붙여넣기(아래로)")
            Dim miCopyInsPaste As New System.Windows.Forms.ToolStripMenuItem("행복사→삽입→붙여넣기(아래로)")
            Dim miInsert As New System.Windows.Forms.ToolStripMenuItem("행삽입")
            Dim miDelete As New System.Windows.Forms.ToolStripMenuItem("행삭제") With {.ForeColor = Color.FromArgb(192, 57, 43)}

            ' addJIdx is reset to -1 each time the menu is rebuilt.
            addJIdx = -1
            AddHandler addj.Click, AddressOf miCopyRow_Click
            AddHandler miInsPaste.Click, AddressOf miPasteInsertRow_Click
            ' The combined copy-insert-paste and the insert and delete items call their helpers
            ' directly through lambdas that ignore the event arguments.
            AddHandler miCopyInsPaste.Click, Sub(s, ev) DuplicateCurrentRow()
            AddHandler miInsert.Click, Sub(s, ev) InsertBlankRows()
            AddHandler miDelete.Click, Sub(s, ev) DeleteSelectedRows()
            addjMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {
                addj, New System.Windows.Forms.ToolStripSeparator(),
                miInsPaste, miCopyInsPaste,
                New System.Windows.Forms.ToolStripSeparator(), miInsert, miDelete})

            ' 셀 클릭 처리
            AddHandler SpreadGrid.CellClick, AddressOf FP1_CellClick
        End Sub
        ' ──────────────────────────────────────────────────────

        ' 공휴일을 DB에서 1회 로드하여 캐시
        Private Sub LoadHolidayCache()
            ' Clearing first means a repeated call replaces the cache instead of adding duplicates
            ' to it.
            holidayDates.Clear()
            Try
                ' Get공휴일 is called once for each m from 1 to 6, and all results go into one cache.
                For m As Integer = 1 To 6

                    Dim hdt As DataTable = EasyEduDb.Get공휴일(m)
                    If hdt IsNot Nothing Then
                        For Each row As DataRow In hdt.Rows
                            Dim hd As String = row("날짜").ToString().Trim()
                            ' Shorter values are skipped, which matches ApplyRowDateColor ignoring
                            ' date text under 10 characters.
                            If hd.Length >= 10 Then
                                ' Dashes and slashes become dots so that the stored form matches
                                ' the lookup key built in ApplyRowDateColor; any exception ends
                                ' loading silently and keeps whatever was added so far.
                                hd = hd.Replace("-", ".").Replace("/", ".")
                                holidayDates.Add(hd)
                            End If
                        Next
                    End If
                Next
            Catch
            End Try
        End Sub

        ' 날짜 셀에 일요일/공휴일=빨강, 토요일=파랑 글자색 적용
        Private Sub ApplyRowDateColor(s As FarPoint.Win.Spread.SheetView, r As Integer)
            Dim dateVal As String = SafeGetText(s, r, 1)
            ' Short or empty date text returns early, leaving the row's existing text colours
            ' unchanged.
            If dateVal.Length < 10 Then Return
            ' The holiday check uses the text with dot separators, while the weekday check below
            ' parses a dash form, so both accept any of the three separators.
            Dim isHoliday As Boolean = holidayDates.Contains(dateVal.Replace("-", ".").Replace("/", "."))
            Dim isSun As Boolean = False
            Dim isSat As Boolean = False
            Dim fgColor As Color

            Try
                Dim pd As DateTime
                ' If parsing fails, isSun and isSat stay False, and only the holiday lookup can
                ' still colour the row.
                If DateTime.TryParse(dateVal.Replace(".", "-"), pd) Then
                    isSun = (pd.DayOfWeek = DayOfWeek.Sunday)
                    isSat = (pd.DayOfWeek = DayOfWeek.Saturday)
                End If
            Catch
            End Try

            ' Holidays take priority over Saturday, so a Saturday holiday is shown red, not blue.
            If isHoliday OrElse isSun Then
                fgColor = Color.Red
            ElseIf isSat Then
                fgColor = Color.Blue
            Else
                fgColor = Color.Black
            End If

            For c As Integer = 0 To COL_SISU
                If c = 0 Then
                    ' The 순 column keeps its muted grey for ordinary days and only takes red or
                    ' blue on weekends and holidays.
                    s.Cells(r, c).ForeColor = If(fgColor = Color.Black, Color.FromArgb(100, 110, 120), fgColor)
                Else
                    s.Cells(r, c).ForeColor = fgColor
                End If
            Next
        End Sub

        ' 행 포맷 일괄 적용: 배경색 + 행번호(순) + 날짜색
        Private Sub ApplyRowFormatting(s As FarPoint.Win.Spread.SheetView, r As Integer)
            ' The group colour depends on the neighbouring rows, so changing one row's date can
            ' change its neighbours' backgrounds; RestripeAllRows recomputes every row for that
            ' reason.
            Dim bg As Color = 행날짜그룹색(s, r)
            ' 배경색 + 세로중앙정렬 + 폰트 캐시 적용
            For c As Integer = 0 To COL_SISU
                ' The whole row is painted first, and the 순 and grade columns are then overwritten
                ' with their own backgrounds.
                s.Cells(r, c).BackColor = bg
                s.Cells(r, c).Font = fontData
                s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
            Next
            ' "순" 번호는 화면 행 위치
            s.Cells(r, 0).Value = r
            ' 순(STT) 열 전용 배경색 + 가운데 정렬 + 보조 글씨색
            s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            ' The 순 cell holds the row index (row 1 shows 1), so after inserts or deletes the
            ' numbers stay correct only when rows are reformatted.
            s.Cells(r, 0).Locked = True
            s.Cells(r, 0).BackColor = seqColBg
            s.Cells(r, 0).ForeColor = Color.FromArgb(100, 110, 120)
            ' 적용학년 1~6 열 배경색
            For c As Integer = COL_GRADE1 To COL_GRADE6
                s.Cells(r, c).BackColor = gradeColBg
            Next
            ' 날짜/요일 열 굵은 글씨
            s.Cells(r, 1).Font = fontDateDay
            s.Cells(r, 2).Font = fontDateDay
            ' The date colour runs after the 순 colour is set and repeats the same grey for
            ' ordinary days, so the order keeps col 0 consistent.
            ApplyRowDateColor(s, r)
            ' 관련영역 힌트
            Try : Apply관련영역힌트(s, r) : Catch : End Try
            ' 시간 영역 색 적용
            Try : Apply시간수색(s, r) : Catch : End Try
        End Sub
        ''' <summary>
        ''' For example, with rows 1 and 2 on the same date and row 3 on another, row 2 finds its
        ''' group starting at row 1; the scan stops at row 3 because the key changes, so the size is
        ''' 2 and row 2 gets dateGroupBg, while row 3 alone gets white.
        ''' </summary>
        Private Function 행날짜그룹색(s As FarPoint.Win.Spread.SheetView, r As Integer) As Color
            Dim prevKey As String = ""
            Dim groupStartRow As Integer = 1
            Dim groupEndRow As Integer
            ' 현재 행까지 마지막 날짜 그룹의 시작 행 찾기 (빈 날짜 행은 건너뜀)
            For ri As Integer = 1 To r
                Dim k As String = 날짜그룹키(s, ri)
                ' Rows without a date are skipped in this backward scan, so a dated row followed
                ' by undated rows still counts as the start of their group.
                If k = "" Then Continue For
                If k <> prevKey Then
                    prevKey = k
                    groupStartRow = ri
                End If
            Next

            ' 날짜가 없으면 기본 배경
            If prevKey = "" Then Return Color.White

            ' 현재 행이 빈 행이면(날짜·행사명 없음) 기본 배경
            If 날짜그룹키(s, r) = "" AndAlso SafeGetText(s, r, 3).Trim() = "" Then
                Return Color.White
            End If

            ' 현재 행부터 이어 붙은 같은 날짜 그룹 행까지 확장 (빈줄에서 멈춤)
            groupEndRow = r
            ' The forward scan continues through undated rows that have an event name and stops at
            ' a fully blank row or a different date.
            For ri As Integer = r + 1 To s.RowCount - 1
                Dim nextKey As String = 날짜그룹키(s, ri)
                If nextKey = "" Then
                    If SafeGetText(s, ri, 3).Trim() = "" Then
                        Exit For
                    End If
                ElseIf nextKey <> prevKey Then
                    Exit For
                End If
                groupEndRow = ri
            Next

            ' Only runs of two or more rows get the group colour, so single-row dates stay white.
            Dim groupSize As Integer = groupEndRow - groupStartRow + 1

            If groupSize >= 2 Then
                Return dateGroupBg
            Else
                Return Color.White
            End If
        End Function

        ''' <summary>
        ''' Parsed dates are turned into yyyyMMdd, so the same day written with dots, slashes or
        ''' dashes gives one key; unparsable text falls back to the raw text with spaces removed.
        ''' </summary>
        Private Function 날짜그룹키(s As FarPoint.Win.Spread.SheetView, r As Integer) As String
            Dim dateVal As String = SafeGetText(s, r, 1)
            If dateVal = "" Then Return ""

            Dim parsedDate As DateTime
            If DateTime.TryParse(dateVal.Replace(".", "-").Replace("/", "-"), parsedDate) Then
                Return parsedDate.ToString("yyyyMMdd")
            End If

            Return dateVal.Replace(" ", "")
        End Function

        ' 행 삭제/삽입 후 모든 행 배경색 재적용 (insert/remove는 배경색을 리셋하므로 필요)
        Private Sub RestripeAllRows()
            Try
                If SpreadGrid.Sheets.Count = 0 Then Return
                Dim s As FarPoint.Win.Spread.SheetView = SpreadGrid.ActiveSheet
                For ri As Integer = 1 To s.RowCount - 1
                    ApplyRowFormatting(s, ri)
                Next
                날짜병합적용(s)
                ' 겹침검사 + 색상 재적용
                Try
                    ' The check reads the date, event name, start, end and subject columns of the
                    ' active sheet, and the results are displayed only when it returns at least
                    ' one issue.
                    Dim issues = Modules.Hangsa.DupCheck.검사(s, 1, 3, COL_START, COL_END, COL_SUBJECT, 1)
                    If issues.Count > 0 Then Modules.Hangsa.DupCheck.표시(SpreadGrid, issues, 0, COL_SUBJECT, False)
                Catch
                End Try
            Catch
            End Try
        End Sub

        Private Sub 날짜병합해제(s As FarPoint.Win.Spread.SheetView)
            Try
                For r As Integer = 0 To s.RowCount - 1
                    ' Each row is unmerged in its own Try, so a row without a span does not stop
                    ' the loop.
                    Try : s.RemoveSpanCell(r, 1) : Catch : End Try
                Next
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Existing date spans are removed first so that merges from an earlier layout cannot
        ''' overlap the new ones.
        ''' </summary>
        Private Sub 날짜병합적용(s As FarPoint.Win.Spread.SheetView)
            Try
                For ri As Integer = 0 To s.RowCount - 1
                    Try : s.RemoveSpanCell(ri, 1) : Catch : End Try
                Next

                Dim r As Integer = 1
                While r < s.RowCount
                    Dim rowDate As String = SafeGetText(s, r, 1).Trim()
                    If rowDate = "" Then
                        r += 1
                        Continue While
                    End If

                    Dim groupEnd As Integer = r
                    ' Grouping compares the trimmed date text exactly, unlike 날짜그룹키, so the same
                    ' day written with different separators is not merged.
                    While groupEnd + 1 < s.RowCount AndAlso SafeGetText(s, groupEnd + 1, 1).Trim() = rowDate
                        groupEnd += 1
                    End While

                    If groupEnd > r Then
                        ' For example, three consecutive rows starting at row 3 with identical
                        ' date text produce AddSpanCell(3, 1, 3, 1), and scanning resumes at row
                        ' 6.
                        s.AddSpanCell(r, 1, groupEnd - r + 1, 1)
                    End If
                    r = groupEnd + 1
                End While
            Catch
            End Try
        End Sub
        ' ── 학년 열 숨기기/복원 ──
        Private Sub HideGradeColumns()
            Dim s As FarPoint.Win.Spread.SheetView = SpreadGrid.ActiveSheet
            For c As Integer = COL_GRADE1 To COL_GRADE6
                ' Width 0 matches the hidden state set in SetupGrid.
                s.Columns(c).Width = 0
            Next
        End Sub

        Private Sub ShowGradeColumns()
            Dim s As FarPoint.Win.Spread.SheetView = SpreadGrid.ActiveSheet
            For c As Integer = COL_GRADE1 To COL_GRADE6
                ' Width 45 makes all six checkbox columns visible together.
                s.Columns(c).Width = 45
            Next
        End Sub


        ' 체크박스 클릭 → 적용학년(col4) 실시간 반영
        Private Sub OnGradeCheckChanged(sender As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs)
            If isLoading Then Return
            Dim s As FarPoint.Win.Spread.SheetView = SpreadGrid.ActiveSheet
            Dim r As Integer = e.Row
            Dim c As Integer = e.Column
            ' Header clicks and any column outside the six grade checkboxes are ignored.
            If r < 1 Then Return
            If c < COL_GRADE1 OrElse c > COL_GRADE6 Then Return
            ' 체크된 학년 목록
            Dim cv As New List(Of Integer)
            For i As Integer = 0 To 5
                ' Grade i+1 is read from column 5+i, which relies on the first grade column being
                ' column 5.
                Dim cell As Object = s.Cells(r, 5 + i).Value
                ' Boolean 또는 "True"/"1" 텍스트를 체크로 인식
                If TypeOf cell Is Boolean AndAlso CBool(cell) Then
                    cv.Add(i + 1)
                ElseIf cell IsNot Nothing AndAlso (cell.ToString() = "True" OrElse cell.ToString() = "1") Then
                    cv.Add(i + 1)
                End If
            Next

            ' 적용학년 텍스트 업데이트
            Dim eTxt As String = ""
            ' For example, checking grades 1 and 3 gives "1,3학년", checking all six gives "전학년",
            ' and checking none writes an empty string.
            If cv.Count = 6 Then
                eTxt = "전학년"
            ElseIf cv.Count > 0 Then
                eTxt = String.Join(",", cv) & "학년"
            End If
            s.Cells(r, 4).Value = eTxt

            ' ── 과목 콤보 즉시 업데이트 ──
            Dim appByGrade6(5) As Boolean
            For i As Integer = 0 To 5
                appByGrade6(i) = cv.Contains(i + 1)
            Next
            UpdateSubjectCombo(s, r, appByGrade6)
        End Sub

    End Class
End Namespace
