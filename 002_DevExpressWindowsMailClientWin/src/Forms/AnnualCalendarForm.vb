' Builds a read-only school-year calendar in two spread grids, with the first semester (March to
' August) in fp1 and the second semester (September to February) in fp2, each month taking a
' day-number column and an event column. BuildCalendars is the single rebuild path: it loads
' holidays, events for the source picked in the combo, and fixed vacation ranges into fields, then
' lays out both sheets and writes the school-day totals. The constructor, a combo change and a
' dialog edit all lead to BuildCalendars, so every change redraws both grids completely. Clicking
' an event cell turns its row and column back into a date and opens the edit dialog for that date.
' Resize, Shown and the semester buttons only collapse panels or recompute column widths.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

Public Class AnnualCalendarForm

    ' =========================================================================
    '  AnnualCalendarForm
    '  - 연간 학사일정 및 학교 행사 일람표
    '  - 1학기 (3월~8월): 상단 fp1
    '  - 2학기 (9월~2월): 하단 fp2
    '  - 전체 콤보 선택 => 학교행사
    '  - 셀 클릭 => EventEditDialog 팝업
    '  - EasyEduDb에서 학교행사 / N학년행사 / 공휴일 로드
    ' =========================================================================

    Private year As Integer = AppSettings.gYearInt
    Private ReadOnly basePath As String = AppSettings.GetBasePath()

    ' 1학기: 3~8월,  2학기: 9~2월
    Private sem1Months() As Integer = {3, 4, 5, 6, 7, 8}
    ''' <summary>
    ''' Array position matches the month-pair column index (position i uses columns 2i and 2i+1);
    ''' months 1 and 2 are taken as the following calendar year wherever a date is built (the mon
    ''' &lt;= 2 rule).
    ''' </summary>
    Private sem2Months() As Integer = {9, 10, 11, 12, 1, 2}

    ' 행사 데이터: key = "yyyy.MM.dd", value = 행사명(여러개면 "/" 로 연결)
    Private events As New Dictionary(Of String, String)

    ' 공휴일
    Private holidayDates As New Dictionary(Of String, String)

    ' 수업일수
    Private days1Hakki As Integer = 0
    ''' <summary>
    ''' Both totals are reset to zero and recounted by CalcSchoolDays on every build, so they always
    ''' match the holidays loaded in that build.
    ''' </summary>
    Private days2Hakki As Integer = 0

    ' 방학 기간 목록 (시작일, 종료일 쌍)
    Private vacationPeriods As New List(Of Tuple(Of Date, Date))

    ' 색상
    Private ReadOnly clrPrimary As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrEmptyBg As Color = Color.FromArgb(240, 240, 240)
    ''' <summary>
    ''' Applied only to weekdays that are not holidays, because the Sunday/holiday and Saturday
    ''' colour branches are checked first.
    ''' </summary>
    Private ReadOnly clrVacationBg As Color = Color.FromArgb(240, 225, 210)

    ''' <summary>
    ''' Indexed by the integer value of DayOfWeek, where Sunday is 0, so element 0 is the Sunday
    ''' name and element 6 the Saturday name; SetupSpread compares against these two strings to
    ''' choose red or blue.
    ''' </summary>
    Private ReadOnly dayNames() As String = {"일", "월", "화", "수", "목", "금", "토"}

    Public Sub New()
        InitializeComponent()

        ' 기본 아이콘 설정
        Try
            ' Uses the first embedded resource whose name ends with the icon file name; any
            ' failure is swallowed and the form keeps its default icon.
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            Dim res() As String = asm.GetManifestResourceNames()
            For iconIdx = 0 To res.Length - 1
                If res(iconIdx).EndsWith("EasyEdu.ico") Then
                    Using st As IO.Stream = asm.GetManifestResourceStream(res(iconIdx))
                        Me.Icon = New Icon(st)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try

        ' ★ AppSettings DB초기화 (MainForm 미경유 시 세션키 빈값 방어) ★
        If AppSettings.gYear = "" OrElse AppSettings.gYear = "0" Then
            ' Session settings are reloaded from the settings file only when the year is blank or
            ' "0", which covers the form being opened on its own.
            AppSettings.LoadFromDatFile(basePath)
        End If
        ' Initialisation errors are ignored here; LoadEvents and LoadHolidays try again whenever
        ' DbPath is still empty.
        Try : EasyEduDb.Initialize(basePath) : Catch : End Try

        Dim y As Integer = 0
        ' A parsed year outside 2020 to 2099, or one that cannot be parsed, leaves year at its
        ' field initialiser value.
        If Integer.TryParse(AppSettings.gYear, y) Then If y >= 2020 AndAlso y <= 2099 Then year = y

        lblSchool.Text = AppSettings.gSchool
        ' If this assignment changes the combo value, the EditValueChanged handler already runs
        ' one rebuild before the explicit BuildCalendars below.
        cboEventSource.EditValue = "학교행사"

        ' Built before the form is shown, so the column widths set here use the design-time
        ' control width until Shown and Resize adjust them again.
        BuildCalendars()
        AdjustColumnWidths()
    End Sub

    ' =========================================================================
    '  콤보 변경 이벤트
    ' =========================================================================
    Private Sub cboEventSource_EditValueChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboEventSource.EditValueChanged
        RefreshCalendar()
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ' Shown 시점에 SplitContainer 분할 위치를 높이의 절반으로 조정
    Private Sub AnnualCalendarForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            ' Integer division, e.g. a 601-pixel container gives 300; exceptions such as an
            ' out-of-range distance are ignored.
            splitMain.SplitterDistance = splitMain.Height \ 2
        Catch
        End Try
        AdjustColumnWidths()
    End Sub

    ' 폼 종료 시 상단 스프레드 상태를 파일로 저장
    Private Sub AnnualCalendarForm_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim saveFolder As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료")
            If Not IO.Directory.Exists(saveFolder) Then IO.Directory.CreateDirectory(saveFolder)
            ' Only the first-semester sheet is written to disk, and any folder or save failure is
            ' ignored so closing never stops.
            fp1.Save(IO.Path.Combine(saveFolder, "연간달력폼.ss9"), False)
        Catch
        End Try
    End Sub

    ' 창 크기 변경 시 컬럼 폭 재조정
    Private Sub AnnualCalendarForm_Resize(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Resize
        AdjustColumnWidths()
    End Sub

    ' =========================================================================
    '  학기 버튼 클릭 (1학기 / 2학기 / 1+2학기)
    ' =========================================================================
    Private Sub btnSem1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSem1.Click
        ' Hiding one panel gives the other grid the full height; widths are recomputed because the
        ' visible grid's size has changed.
        splitMain.Panel1Collapsed = False
        splitMain.Panel2Collapsed = True
        AdjustColumnWidths()
    End Sub

    Private Sub btnSem2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSem2.Click
        splitMain.Panel1Collapsed = True
        splitMain.Panel2Collapsed = False
        AdjustColumnWidths()
    End Sub

    Private Sub btnSemAll_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnSemAll.Click
        splitMain.Panel1Collapsed = False
        splitMain.Panel2Collapsed = False
        ' CInt rounds half to even, so a height of 501 gives 250.5, which becomes 250, the same
        ' result as the integer division used in Shown.
        Try : splitMain.SplitterDistance = CInt(splitMain.Height / 2) : Catch : End Try
        AdjustColumnWidths()
    End Sub

    ' =========================================================================
    '  셀 클릭 이벤트
    ' =========================================================================
    Private Sub fp1_CellClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles fp1.CellClick
        ' Both grids share one handler, which tells the grids apart by comparing the sender with
        ' fp1.
        OnCellClick(sender, e)
    End Sub

    Private Sub fp2_CellClick(ByVal sender As Object, ByVal e As CellClickEventArgs) Handles fp2.CellClick
        OnCellClick(sender, e)
    End Sub

    ' =========================================================================
    '  전체 빌드
    ' =========================================================================
    Private Sub BuildCalendars()
        Try
            ' Holidays, events and vacations must be loaded before SetupSpread, because cell text
            ' and colours are read from those fields while the sheets are filled.
            LoadHolidays()
            LoadEvents()
            LoadVacationPeriods()
            SetupSpread(fp1, sem1Months, year, "1학기")
            SetupSpread(fp2, sem2Months, year, "2학기")
            ' Must run after SetupSpread, because it writes into row 32 of sheets that SetupSpread
            ' has just reset and re-spanned.
            CalcSchoolDays()
        Catch ex As Exception
            ' A failure at any step stops the rest of the build; the grids keep whatever had been
            ' drawn up to that point.
            EduMsg.Show("일람표 생성 오류: " & ex.Message & Environment.NewLine & ex.StackTrace, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' =========================================================================
    '  하나의 스프레드를 6개월 일람표로 구성
    '  레이아웃: 행0=월 헤더(6개), 행1~31=날짜행, 행32=수업일수합계, 행33=푸터
    ' =========================================================================
    Private Sub SetupSpread(ByVal fp As FpSpread, ByVal months() As Integer, ByVal baseYear As Integer, ByVal semLabel As String)

        fp.SuspendLayout()

        ' A grid with no sheet gets one added so ActiveSheet is not empty; the sheet is then reset
        ' so a rebuild starts again instead of adding spans, colours and heights to the previous
        ' build.
        If fp.Sheets.Count = 0 Then fp.Sheets.Add(New SheetView())
        Dim sh As SheetView = fp.ActiveSheet
        sh.Reset()

        ' 12열(6개월x2열), 34행 (행0=월헤더, 행1..31=날짜, 행32=수업일수, 행33=푸터)
        sh.ColumnCount = 12
        sh.RowCount = 34
        sh.ColumnHeaderVisible = False
        sh.RowHeaderVisible = False
        ' Freezing row 0 keeps the month headers visible while the 31 day rows scroll.
        sh.FrozenRowCount = 1
        sh.GrayAreaBackColor = Color.White

        sh.DefaultStyle.Font = New Font("맑은 고딕", 9)
        sh.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

        ' 컬럼 너비
        For c = 0 To 11
            ' These widths are provisional; AdjustSpreadWidth replaces the event-column width with
            ' one derived from the control width.
            If c Mod 2 = 0 Then sh.Columns(c).Width = 30.0F Else sh.Columns(c).Width = 130.0F
        Next

        ' 행 높이
        sh.Rows(0).Height = 28.0F
        For r = 1 To 31
            sh.Rows(r).Height = 22.0F
        Next
        sh.Rows(32).Height = 24.0F
        sh.Rows(33).Height = 24.0F

        ' Read-only mode stops in-place editing, so the only way to change an event is the dialog
        ' opened from a click.
        sh.OperationMode = OperationMode.ReadOnly

        ' 전체 테두리 (행0~33)
        Dim defBorder As New FarPoint.Win.LineBorder(Color.FromArgb(200, 200, 200), 1)
        For r = 0 To 33
            For c = 0 To 11
                sh.Cells(r, c).Border = defBorder
            Next
        Next

        ' 좌우 경계선
        Dim lineBorderThin As New FarPoint.Win.ComplexBorderSide(Color.FromArgb(200, 200, 200), 1)
        Dim lineBorderThick As New FarPoint.Win.ComplexBorderSide(Color.FromArgb(60, 60, 60), 2)
        For c = 1 To 11 Step 2
            For r = 0 To 33
                ' Replaces the uniform border on every event column with one whose third side is
                ' thicker and darker, marking where each month pair ends.
                sh.Cells(r, c).Border = New FarPoint.Win.ComplexBorder(lineBorderThin, lineBorderThin, lineBorderThick, lineBorderThin)
            Next
        Next

        ' 행사 컬럼 WordWrap
        For m = 1 To 11 Step 2
            ' Word wrap on each event column lets the multi-line text built for days with several
            ' events show on more than one line.
            Dim eventCellType As New FarPoint.Win.Spread.CellType.TextCellType()
            eventCellType.WordWrap = True
            sh.Columns(m).CellType = eventCellType
        Next

        fp.HorizontalScrollBarPolicy = ScrollBarPolicy.Never

        ' 월 헤더 (행0)
        For mi As Integer = 0 To 5
            Dim mon As Integer = months(mi)
            Dim dayCol As Integer = mi * 2
            Dim evtCol As Integer = mi * 2 + 1

            ' Row 0 of each month spans its day and event columns, e.g. mi = 2 gives dayCol 4 and
            ' evtCol 5 for the third month.
            sh.AddSpanCell(0, dayCol, 1, 2)
            sh.Cells(0, dayCol).Value = CStr(mon) & "월"
            sh.Cells(0, dayCol).BackColor = clrHeaderBg
            sh.Cells(0, dayCol).ForeColor = Color.White
            sh.Cells(0, dayCol).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            sh.Cells(0, dayCol).HorizontalAlignment = CellHorizontalAlignment.Center
            sh.Cells(0, dayCol).VerticalAlignment = CellVerticalAlignment.Center
        Next

        ' ── 날짜 행 (행1~31) ──
        For mi As Integer = 0 To 5
            Dim mon As Integer = months(mi)
            Dim dayCol As Integer = mi * 2
            Dim evtCol As Integer = mi * 2 + 1
            ' Months 1 and 2 roll into the next year: with baseYear 2024, February is drawn from
            ' 2025, so its length (28 or 29) comes from that year.
            Dim yr As Integer = If(mon <= 2, baseYear + 1, baseYear)
            Dim daysInMon As Integer = Date.DaysInMonth(yr, mon)

            ' 날짜 + 행사 채우기
            For d = 1 To daysInMon
                Dim dt As New Date(yr, mon, d)
                ' The day-name index depends only on DayOfWeek, not on the current culture.
                Dim dow As String = dayNames(CInt(dt.DayOfWeek))

                sh.Cells(d, dayCol).Value = d
                sh.Cells(d, dayCol).HorizontalAlignment = CellHorizontalAlignment.Center

                Dim dtStr As String = dt.ToString("yyyy.MM.dd")
                Dim evtText As String = dow  ' 기본: 요일

                ' 공휴일명이 있으면 요일-휴일명 형태로 표시 (데이터그리드뷰와 동일)
                If holidayDates.ContainsKey(dtStr) AndAlso holidayDates(dtStr) <> "" Then
                    ' A holiday with a non-empty name takes precedence over events for the cell
                    ' text; events on that date are then not listed, although they still make the
                    ' cell bold below.
                    evtText = dow & " " & holidayDates(dtStr)
                ElseIf events.ContainsKey(dtStr) Then
                    Dim rawEvts As String = events(dtStr)
                    If rawEvts.Contains("/") Then
                        evtText = dow & Environment.NewLine & rawEvts.Replace("/", Environment.NewLine)
                        ' 행 높이 자동 조절
                        Dim lineCount As Integer = rawEvts.Split("/"c).Length + 1
                        ' Several events joined by "/" become one line each under the day name,
                        ' e.g. "A/B/C" gives 3 parts plus 1, and the height becomes max(22, 4 ×
                        ' 18) = 72; the height only grows, so the tallest day sets it.
                        sh.Rows(d).Height = System.Math.Max(CSng(sh.Rows(d).Height), CSng(lineCount * 18))
                    Else
                        evtText = dow & " " & rawEvts
                    End If
                End If

                sh.Cells(d, evtCol).Value = evtText

                ' 색상
                If IsHoliday(dt) OrElse dow = "일" Then
                    ' Colour precedence: a holiday or Sunday is red, otherwise a Saturday is blue,
                    ' otherwise a day in a vacation range gets the vacation tint; a date counts as
                    ' a holiday even when its name is empty.
                    sh.Cells(d, dayCol).ForeColor = Color.Red
                    sh.Cells(d, evtCol).ForeColor = Color.Red
                    sh.Cells(d, dayCol).BackColor = Color.FromArgb(255, 240, 240)
                    sh.Cells(d, evtCol).BackColor = Color.FromArgb(255, 240, 240)
                ElseIf dow = "토" Then
                    sh.Cells(d, dayCol).ForeColor = Color.Blue
                    sh.Cells(d, evtCol).ForeColor = Color.Blue
                    sh.Cells(d, dayCol).BackColor = Color.FromArgb(240, 245, 255)
                    sh.Cells(d, evtCol).BackColor = Color.FromArgb(240, 245, 255)
                ElseIf IsVacation(dt) Then
                    sh.Cells(d, dayCol).BackColor = clrVacationBg
                    sh.Cells(d, evtCol).BackColor = clrVacationBg
                End If

                ' Any day with events is bold, but the pale yellow background is used only on
                ' weekdays that are not holidays, where it replaces the vacation tint.
                If events.ContainsKey(dtStr) Then
                    If Not IsHoliday(dt) AndAlso dow <> "일" AndAlso dow <> "토" Then
                        sh.Cells(d, evtCol).BackColor = Color.FromArgb(255, 255, 230)
                    End If
                    sh.Cells(d, evtCol).Font = New Font("맑은 고딕", 8.5, FontStyle.Bold)
                End If
            Next

            ' 이후 빈 날짜 셀 색칠
            For emptyDay As Integer = daysInMon + 1 To 31
                ' Rows past the month's length are greyed, e.g. April (30 days) greys row 31 and a
                ' 28-day February greys rows 29 to 31; clicks on these rows are rejected in
                ' OnCellClick.
                sh.Cells(emptyDay, dayCol).BackColor = clrEmptyBg
                sh.Cells(emptyDay, evtCol).BackColor = clrEmptyBg
            Next
        Next

        ' 수업일수는 CalcSchoolDays()에서 기록

        ' 행32: 수업일수 합계
        sh.AddSpanCell(32, 0, 1, 12)
        sh.Cells(32, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        sh.Cells(32, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        sh.Cells(32, 0).BackColor = Color.FromArgb(230, 242, 255)

        ' 행33: 연도 + 학기 + 학교명
        sh.AddSpanCell(33, 0, 1, 12)
        ' The footer text is set here, but the row 32 total is left empty until CalcSchoolDays
        ' fills it.
        sh.Cells(33, 0).Value = CStr(year) & "년도 " & semLabel & "  |  " & AppSettings.gSchool
        sh.Cells(33, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        sh.Cells(33, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        sh.Cells(33, 0).BackColor = Color.FromArgb(50, 50, 55)
        sh.Cells(33, 0).ForeColor = Color.White

        fp.ResumeLayout()

        ' 활성 셀 초기화
        Try
            ' Moves the view back to the first date row after a rebuild; failures from a grid that
            ' is not ready are ignored.
            sh.SetActiveCell(1, 0)
            fp.ShowActiveCell(VerticalPosition.Top, HorizontalPosition.Left)
        Catch
        End Try
    End Sub

    ' =========================================================================
    '  EasyEduDb에서 행사 로드 (콤보 선택 기반)
    '  - 학교행사 / 1학년행사 / 2학년행사 ... 6학년행사
    '  - Dictionary(yyyy.MM.dd => 행사명)
    '  - 같은 날짜에 여러 행사 있으면 "/" 로 연결
    '  - 빈 행사명은 건너뜀
    ' =========================================================================
    Private Sub LoadEvents()
        ' Cleared first, so changing the combo replaces the events instead of adding to them.
        events.Clear()
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)

            ' An empty combo is treated as the school-event source.
            Dim source As String = If(cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "학교행사")

            If source = "학교행사" Then
                Dim dt As DataTable = EasyEduDb.Get학교행사()
                For Each row As DataRow In dt.Rows
                    ' Dashes are turned into dots and the result is reformatted when it parses,
                    ' e.g. "2024-3-2" becomes "2024.03.02"; a date that does not parse is kept as
                    ' it stands and so matches no calendar cell.
                    Dim dateStr As String = row("날짜").ToString().Trim().Replace("-", ".")
                    Dim dt2 As Date
                    If Date.TryParse(dateStr, dt2) Then dateStr = dt2.ToString("yyyy.MM.dd")

                    Dim evtName As String = row("행사명").ToString().Trim()
                    evtName &= BuildEventDetail(row)
                    ' A second event on the same date is added with "/", e.g. "A" then "B" gives
                    ' "A/B", which SetupSpread splits into separate lines; rows with an empty date
                    ' or an empty name are skipped.
                    If dateStr <> "" AndAlso evtName <> "" Then
                        If events.ContainsKey(dateStr) Then
                            events(dateStr) &= "/" & evtName
                        Else
                            events(dateStr) = evtName
                        End If
                    End If
                Next
            ElseIf source.EndsWith("학년행사") Then
                ' The grade number is taken from the first character of the source text, e.g. a
                ' source starting with "3" gives grade 3.
                Dim 학년Str As String = source.Substring(0, 1)
                Dim 학년Int As Integer = 1
                Integer.TryParse(학년Str, 학년Int)
                Dim dt As DataTable = EasyEduDb.Get학년행사(학년Int)
                If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        Dim dateStr As String = row("날짜").ToString().Trim().Replace("-", ".")
                        Dim dt2 As Date
                        If Date.TryParse(dateStr, dt2) Then dateStr = dt2.ToString("yyyy.MM.dd")

                        Dim evtName As String = row("행사명").ToString().Trim()
                        evtName &= BuildEventDetail(row)
                        If dateStr <> "" AndAlso evtName <> "" Then
                            If events.ContainsKey(dateStr) Then
                                events(dateStr) &= "/" & evtName
                            Else
                                events(dateStr) = evtName
                            End If
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            EduMsg.Show("행사 로드 오류: " & ex.Message, "디버그", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
        ' Shows the number of distinct dates that have events, not the number of events; during a
        ' build CalcSchoolDays replaces this text straight afterwards.
        lblFooter.Text = "  행사 " & events.Count.ToString() & "건 로드됨 (" & If(cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "") & ")"
    End Sub

    ' =========================================================================
    '  공휴일 로드 (DB: 공휴일테이블, DbKind=0 우선, 없으면 kind=1 fallback)
    ' =========================================================================
    Private Sub LoadHolidays()
        holidayDates.Clear()
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
            ' The kind-0 holiday table is used, and kind 1 is read only when kind 0 returns no
            ' rows at all.
            Dim dt As DataTable = EasyEduDb.Get공휴일(0)
            If dt.Rows.Count = 0 Then dt = EasyEduDb.Get공휴일(1)

            For Each row As DataRow In dt.Rows
                Dim dStr As String = row("날짜").ToString().Trim()
                Dim 휴일명 As String = ""
                ' The name comes from the holiday-name column, or from the event-name column when
                ' the first is missing or blank; a row with no name still marks its date as a
                ' holiday.
                If dt.Columns.Contains("휴일명") Then
                    휴일명 = row("휴일명").ToString().Trim()
                End If
                If 휴일명 = "" AndAlso dt.Columns.Contains("행사명") Then
                    휴일명 = row("행사명").ToString().Trim()
                End If
                If dStr <> "" Then
                    ' Dates are used exactly as stored after trimming, so they match IsHoliday
                    ' only when held as yyyy.MM.dd; for a repeated date the first row's name is
                    ' kept.
                    If Not holidayDates.ContainsKey(dStr) Then
                        holidayDates(dStr) = 휴일명
                    End If
                End If
            Next
        Catch ex As Exception
            EduMsg.Show("공휴일 로드 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Function IsHoliday(ByVal d As Date) As Boolean
        Dim key As String = d.ToString("yyyy.MM.dd")
        ' Presence of the key alone decides the result, so a holiday with an empty name still
        ' turns the day red and is left out of the school-day counts.
        Return holidayDates.ContainsKey(key)
    End Function

    ' =========================================================================
    '  방학 기간 로드
    '  7월20일~8월17일 : 여름방학
    '  12월26일~2월28일(다음해) : 겨울방학
    ' =========================================================================
    Private Sub LoadVacationPeriods()
        ' Fixed ranges built from the current year, not loaded from the database; winter runs from
        ' 26 December into 28 February of the next year.
        vacationPeriods.Clear()
        ' 여름방학: 7월20일 ~ 8월17일
        vacationPeriods.Add(Tuple.Create(New Date(year, 7, 20), New Date(year, 8, 17)))
        ' 겨울방학: 12월26일 ~ 다음해 2월28일
        vacationPeriods.Add(Tuple.Create(New Date(year, 12, 26), New Date(year + 1, 2, 28)))
    End Sub

    Private Function IsVacation(ByVal d As Date) As Boolean
        For Each vp In vacationPeriods
            ' Both ends are inclusive, and Date values built from year, month and day carry no
            ' time, so the first and last vacation days both count.
            If d >= vp.Item1 AndAlso d <= vp.Item2 Then Return True
        Next
        Return False
    End Function

    ' =========================================================================
    '  셀 클릭 공통 처리
    ' =========================================================================
    Private Sub OnCellClick(ByVal sender As Object, ByVal e As CellClickEventArgs)
        Try
            Dim r As Integer = e.Row
            Dim c As Integer = e.Column

            ' 행0(헤더), 행32~33(수업일수/푸터), 날짜열(짝수열, 0-based: 0,2,4...10) 제외
            ' 행사열: 홀수열 (1,3,5...11)
            If c Mod 2 = 0 Then Exit Sub  ' 날짜열 무시
            ' Only odd event columns in rows 1 to 31 go on; day-number columns, the header, the
            ' total row and the footer row are ignored.
            If r < 1 OrElse r > 31 Then Exit Sub  ' 헤더행, 수업일수행, 푸터행 무시

            Dim fp As FpSpread = CType(sender, FpSpread)
            Dim sh As SheetView = fp.ActiveSheet

            ' For example, column 7 in fp2 gives month index 3, which is December in the current
            ' year, and row 31 is day 31.
            Dim monthIdx As Integer = c \ 2
            Dim months() As Integer = If(fp Is fp1, sem1Months, sem2Months)
            Dim mon As Integer = months(monthIdx)
            Dim yr As Integer = If(mon <= 2, year + 1, year)
            Dim day As Integer = r

            ' Rejects rows past the month's end, e.g. row 30 in February, which would otherwise
            ' make the Date constructor throw.
            If day > Date.DaysInMonth(yr, mon) Then Exit Sub

            Dim selectedDate As New Date(yr, mon, day)

            ' 현재 선택된 행사 탭에 따라 EventEditDialog 호출
            Dim selectedSource As String = If(cboEventSource.EditValue IsNot Nothing, cboEventSource.EditValue.ToString(), "학교행사")

            ' The dialog is opened for the source shown in the combo, and both grids are rebuilt
            ' only when it reports a change.
            Using dlg As New EventEditDialog(selectedDate, selectedSource)
                dlg.ShowDialog(Me)

                If dlg.DataChanged Then
                    RefreshCalendar()
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("행사 편집 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' =========================================================================
    '  수업일수 계산
    '  - 토/일 제외 + 공휴일 제외
    ' =========================================================================
    Private Sub CalcSchoolDays()
        ' Recounted from zero, so repeated builds do not add to earlier totals.
        days1Hakki = 0
        days2Hakki = 0

        ' 1학기 수업일수: 토/일 및 공휴일 제외
        For Each mon As Integer In sem1Months
            ' First-semester months (3 to 8) all fall in the base year, so no rollover is applied
            ' here.
            Dim yr As Integer = year
            Dim daysInMon As Integer = Date.DaysInMonth(yr, mon)
            For d As Integer = 1 To daysInMon
                Dim dt As New Date(yr, mon, d)
                ' 토(6), 일(0) 제외 - DayOfWeek 숫자로 직접 비교 (한글 요일 문제 방지)
                If dt.DayOfWeek = DayOfWeek.Saturday OrElse CInt(dt.DayOfWeek) = 0 Then Continue For
                ' A weekday is counted only when it is not a holiday; vacation ranges are not
                ' removed from the count.
                If IsHoliday(dt) Then Continue For
                days1Hakki += 1
            Next
        Next

        ' 2학기 수업일수
        For Each mon As Integer In sem2Months
            Dim yr As Integer = If(mon <= 2, year + 1, year)
            Dim daysInMon As Integer = Date.DaysInMonth(yr, mon)
            For d As Integer = 1 To daysInMon
                Dim dt As New Date(yr, mon, d)
                ' 토(6), 일(0) 제외
                If dt.DayOfWeek = DayOfWeek.Saturday OrElse CInt(dt.DayOfWeek) = 0 Then Continue For
                If IsHoliday(dt) Then Continue For
                days2Hakki += 1
            Next
        Next

        ' 행32에 수업일수 표시
        Dim detail1 As String = ""
        For Each mon As Integer In sem1Months
            ' Each month is counted again by CountSchoolDaysInMonth with the same rules, so the
            ' per-month numbers add up to the semester total.
            Dim cnt As Integer = CountSchoolDaysInMonth(mon, year)
            detail1 &= mon & "월:" & cnt & "일  "
        Next
        ' Produces text such as "…: 120일  (3월:21일  4월:20일 …)"; Trim removes the trailing double
        ' space after the last month.
        fp1.ActiveSheet.Cells(32, 0).Value = "수업일수 합계: " & days1Hakki & "일  (" & detail1.Trim() & ")"

        Dim detail2 As String = ""
        For Each mon As Integer In sem2Months
            Dim yr As Integer = If(mon <= 2, year + 1, year)
            Dim cnt As Integer = CountSchoolDaysInMonth(mon, yr)
            detail2 &= mon & "월:" & cnt & "일  "
        Next
        fp2.ActiveSheet.Cells(32, 0).Value = "수업일수 합계: " & days2Hakki & "일  (" & detail2.Trim() & ")"

        ' Replaces the event-count text that LoadEvents wrote earlier in the same build.
        lblFooter.Text = $"  수업일수: 1학기 {days1Hakki}일 / 2학기 {days2Hakki}일 / 연간 {days1Hakki + days2Hakki}일"
    End Sub

    ''' <summary>
    ''' Counts the days of month m in year yr that are neither Saturday, Sunday nor in holidayDates;
    ''' the caller must pass the rolled-over year for January and February.
    ''' </summary>
    Private Function CountSchoolDaysInMonth(ByVal m As Integer, ByVal yr As Integer) As Integer
        Dim cnt As Integer = 0
        Dim daysInMon As Integer = Date.DaysInMonth(yr, m)
        For d As Integer = 1 To daysInMon
            Dim dt As New Date(yr, m, d)
            If dt.DayOfWeek = DayOfWeek.Saturday OrElse CInt(dt.DayOfWeek) = 0 Then Continue For
            If IsHoliday(dt) Then Continue For
            cnt += 1
        Next
        Return cnt
    End Function

    ''' <summary>
    ''' 행사 행에서 시작시간-종료시간, 적용과목, 영역, 학습주제를 조합
    ''' </summary>
    Private Function BuildEventDetail(ByVal row As DataRow) As String
        Dim detail As String = ""
        Try
            Dim 시작시간 As String = ""
            Dim 종료시간 As String = ""
            Dim 적용과목 As String = ""
            Dim 영역 As String = ""
            Dim 학습주제 As String = ""
            ' Each column is read in its own Try, so a missing column just leaves that part empty.
            Try : 시작시간 = row("시작시간").ToString().Trim() : Catch : End Try
            Try : 종료시간 = row("종료시간").ToString().Trim() : Catch : End Try
            Try : 적용과목 = row("적용과목").ToString().Trim() : Catch : End Try
            Try : 영역 = row("영역").ToString().Trim() : Catch : End Try
            Try : 학습주제 = row("학습주제").ToString().Trim() : Catch : End Try

            Dim parts As New List(Of String)
            If 시작시간 <> "" Then
                ' A start of "09:00" with an end of "10:00" gives "09:00~10:00"; an end that is
                ' empty or equal to the start gives only "09:00".
                If 종료시간 <> "" AndAlso 종료시간 <> 시작시간 Then
                    parts.Add(시작시간 & "~" & 종료시간)
                Else
                    parts.Add(시작시간)
                End If
            End If
            If 적용과목 <> "" Then parts.Add(적용과목)
            If 영역 <> "" Then parts.Add(영역)
            If 학습주제 <> "" Then parts.Add(학습주제)

            ' Non-empty parts are joined with commas inside parentheses, e.g.
            ' "(09:00~10:00,Math)"; with no parts an empty string is returned, so the event name
            ' is left as it is.
            If parts.Count > 0 Then detail = "(" & String.Join(",", parts) & ")"
        Catch
        End Try
        Return detail
    End Function

    ' =========================================================================
    '  콤보 변경 시 달력 갱신
    ' =========================================================================
    Private Sub RefreshCalendar()
        ' A full rebuild reloads data and resets both sheets, then widths are reapplied because
        ' the reset restores the default column widths.
        BuildCalendars()
        AdjustColumnWidths()
    End Sub

    ' =========================================================================
    '  창 크기에 따른 컬럼 폭 동적 조정
    ' =========================================================================
    Private Sub AdjustColumnWidths()
        Try
            ' Exceptions are ignored because this can run from Resize before the sheets have been
            ' built.
            AdjustSpreadWidth(fp1)
            AdjustSpreadWidth(fp2)
        Catch
        End Try
    End Sub

    Private Sub AdjustSpreadWidth(ByVal fp As FpSpread)
        Dim sh As SheetView = fp.ActiveSheet
        ' Skips a grid with no active sheet or one not yet laid out with twelve columns.
        If sh Is Nothing OrElse sh.ColumnCount < 12 Then Exit Sub

        Dim totalWidth As Integer = fp.Width - 20  ' 스크롤바 마진
        Dim dayColWidth As Integer = 30
        ' The usable width minus six 30-pixel day columns is split across six event columns, e.g.
        ' width 1000 gives (980 − 180) / 6 ≈ 133; a width of 600 gives about 67, which is raised
        ' to the 80 minimum.
        Dim evtColWidth As Integer = CInt((totalWidth - dayColWidth * 6) / 6)
        If evtColWidth < 80 Then evtColWidth = 80

        For c = 0 To 11
            If c Mod 2 = 0 Then
                sh.Columns(c).Width = dayColWidth
            Else
                sh.Columns(c).Width = evtColWidth
            End If
        Next
    End Sub

End Class

End Namespace
