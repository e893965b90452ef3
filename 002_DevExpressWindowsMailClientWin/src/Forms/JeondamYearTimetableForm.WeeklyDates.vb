Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' 요일별 시작 열 인덱스

    ' ──────────────────────────────────────────────────────────────────────────
    ' ① 주차별 날짜 채우기  (학사일정에서 학기별 날짜 범위를 계산)
    '    연간: 1학기 + 2학기 순서로 주차 넘버링
    ' ──────────────────────────────────────────────────────────────────────────
    Private Sub PopulateWeeklyDates(s As FarPoint.Win.Spread.SheetView)
        ' Any exception inside is only written to debug output, so the sheet keeps whatever was
        ' filled before the failure. Rows 0 and 1 are header rows, and week rows start at row 2.
        Try
            ' 숨겨진 행 복원 및 행 높이 초기화
            Dim secondStart As Integer = s.RowCount - 1
            ' Every data row is shown again and set back to 42 high. This undoes the hiding of
            ' leftover rows at the end of the previous call and the 5-high separator row.
            For r As Integer = 2 To secondStart
                s.Rows(r).Visible = True           ' 숨겨진 행 먼저 복원
                s.Rows(r).Height = 42
            Next

            ' ── 기준 연도 확보 ──
            Dim yearInt As Integer = 0
            ' An empty or non-numeric gYear leaves 0, which falls back to the current calendar
            ' year.
            Integer.TryParse(AppSettings.gYear, yearInt)
            If yearInt = 0 Then yearInt = DateTime.Now.Year

            Dim isYearly As Boolean = (hakki = "연간")

            ' ── DB에서 학사일정(시업식/종업식/방학식) 조회 ──
            Dim startDate1 As DateTime = DateTime.MinValue   ' 1학기 시작 (시업식)
            ' DateTime.MinValue marks a date not found in the schedule, and the fallbacks below
            ' test for it.
            Dim endDate1 As DateTime = DateTime.MinValue     ' 1학기 종료 (여름방학식)
            Dim startDate2 As DateTime = DateTime.MinValue   ' 2학기 시작 (개학식)
            Dim endDate2 As DateTime = DateTime.MinValue     ' 2학기 종료
            Dim yearEndDate2 As DateTime = DateTime.MinValue ' 학년 종료일 (종업식 등)
            Dim winterDate2 As DateTime = DateTime.MinValue  ' 겨울방학식 날짜
            Dim summerVacStart As DateTime = DateTime.MinValue ' 여름방학식 날짜
            Dim summerVacEnd As DateTime = DateTime.MinValue  ' 개학식 날짜

            ' A failed schedule lookup is swallowed. Each date is then left unset, and the
            ' defaults below fill in all of them.
            Try
                Dim dtSchedule As DataTable = Data.EasyEduDb.Get학사일정(selectedGrade)
                If dtSchedule IsNot Nothing AndAlso dtSchedule.Rows.Count > 0 Then
                    For Each dr As DataRow In dtSchedule.Rows
                        Dim evName As String = dr("항목명").ToString().Trim()
                        Dim evDateStr As String = dr("날짜").ToString().Trim()
                        ' Rows with a blank or unparsable date are skipped, so they cannot move
                        ' any term boundary.
                        If evDateStr = "" Then Continue For

                        Dim evDate As DateTime
                        If Not DateTime.TryParse(evDateStr, evDate) Then Continue For

                        ' 시업식/입학식 → 1학기 시작
                        If evName = "시업식" OrElse evName = "입학식" Then
                            ' When both 시업식 and 입학식 are present, the earliest date wins.
                            If startDate1 = DateTime.MinValue OrElse evDate < startDate1 Then startDate1 = evDate
                        End If

                        ' 여름방학식/1학기종료일 → 1학기 종료일
                        If evName = "여름방학식" Then
                            ' 여름방학식 always overwrites, whatever the row order. 1학기종료일 is used only
                            ' while no end date has been set yet, so 여름방학식 takes priority.
                            endDate1 = evDate

                            summerVacStart = evDate
                        ElseIf evName = "1학기종료일" AndAlso endDate1 = DateTime.MinValue Then
                            endDate1 = evDate
                        End If

                        ' 2학기시작일/여름개학식 → 2학기 시작일, 여름방학 종료일
                        If evName = "2학기시작일" OrElse evName = "여름개학식" Then
                            ' The earlier of 2학기시작일 and 여름개학식 starts term 2. Only 여름개학식 also sets
                            ' the end of the summer break.
                            If startDate2 = DateTime.MinValue OrElse evDate < startDate2 Then startDate2 = evDate
                            If evName = "여름개학식" Then summerVacEnd = evDate
                        End If

                        ' 학년 끝 항목(종업식/졸업식) → 학년 종료일
                        If evName = Modules.Haksa.학사일정계산기.학년끝항목(selectedGrade) Then
                            ' The item name that ends the school year comes from 학년끝항목 for the
                            ' grade, and the last matching row wins. The term-2 end prefers it
                            ' over 겨울방학식.
                            yearEndDate2 = evDate
                        ElseIf evName = "겨울방학식" Then
                            winterDate2 = evDate
                        End If
                    Next
                    ' 2학기 종료일 = 학년 끝 항목이 있으면 그 날짜, 없으면 겨울방학식
                    endDate2 = If(yearEndDate2 <> DateTime.MinValue, yearEndDate2, winterDate2)
                End If
            Catch
            End Try

            ' ── 폴백: DB에 없을 경우 기본값 ──
            If startDate1 = DateTime.MinValue Then
                ' 3월 2일 기본값 사용
                startDate1 = New DateTime(yearInt, 3, 2)
            End If
            ' With gYear 2025 and no schedule rows, the defaults are 2025-03-02, 2025-07-23,
            ' 2025-08-18 and 2026-02-12. Term 2 ends in the next calendar year.
            If endDate1 = DateTime.MinValue Then
                ' 7월 23일 기본값 사용
                endDate1 = New DateTime(yearInt, 7, 23)
            End If
            If startDate2 = DateTime.MinValue Then
                ' 8월 18일 기본값 사용
                startDate2 = New DateTime(yearInt, 8, 18)
            End If
            If endDate2 = DateTime.MinValue Then
                ' 다음 해 2월 12일 기본값 사용
                endDate2 = New DateTime(yearInt + 1, 2, 12)
            End If
            ' 여름 전후 구간
            If summerVacStart = DateTime.MinValue Then summerVacStart = endDate1
            ' With no break dates, the summer gap is taken as the span from the term-1 end to the
            ' term-2 start.
            If summerVacEnd = DateTime.MinValue Then summerVacEnd = startDate2

            ' ── 반복 범위 결정 ──
            Dim iterStart As DateTime, iterEnd As DateTime

            ' A hakki that is neither 연간 nor 1학기 is handled as 2학기.
            If isYearly Then
                iterStart = startDate1
                iterEnd = endDate2
            ElseIf hakki = "1학기" Then
                iterStart = startDate1
                iterEnd = endDate1
            Else ' 2학기
                iterStart = startDate2
                iterEnd = endDate2
            End If

            ' iterStart가 속한 주의 월요일로 정렬
            Dim curMonday As DateTime = iterStart
            ' The walk starts on the Monday on or before iterStart. For example, a Wednesday start
            ' steps back two days, so every row covers one Monday-to-Friday week.
            Do While curMonday.DayOfWeek <> DayOfWeek.Monday
                curMonday = curMonday.AddDays(-1)
            Loop

            ' 공휴일 날짜 집합 (DB에서 조회, 수업일수 계산에서 제외용)
            Dim holidaySet As New HashSet(Of String)
            Try
                ' Holidays are stored as yyyy-MM-dd strings and matched in the same format below.
                ' If the lookup fails, the set stays empty and every weekday in the term counts.
                Dim dtHoliday As DataTable = Data.EasyEduDb.Get공휴일(selectedGrade)
                For Each dr As DataRow In dtHoliday.Rows
                    Dim ds As String = dr("날짜").ToString().Trim()
                    If ds <> "" Then
                        Dim dd As DateTime
                        If DateTime.TryParse(ds, dd) Then
                            holidaySet.Add(dd.ToString("yyyy-MM-dd"))
                        End If
                    End If
                Next
            Catch
            End Try

            ' 주차별 날짜 채우기
            Dim weekNum As Integer = 1
            ' dataRow is the next sheet row to write. weekNum counts only weeks that have class
            ' days.
            Dim dataRow As Integer = 2
            Dim sem1Total As Integer = 0      ' 1학기 수업일수 누적
            Dim sem2Total As Integer = 0      ' 2학기 수업일수
            ' needBlankRows means the current week belongs to term 2. It starts True for a single
            ' 2학기 view, and the yearly view sets it when the separator is inserted.
            Dim needBlankRows As Boolean = (Not isYearly AndAlso hakki = "2학기")
            Dim secondSemBlankInserted As Boolean = False

            ' ── 총 행 수 계산 ──
            Dim totalNeeded As Integer
            If isYearly Then
                ' 학기별 주 수(각 +3) + 여유 5행, 최소 60행 보장
                Dim sem1Weeks As Integer = CInt(Math.Ceiling((endDate1 - startDate1).TotalDays / 7)) + 3
                Dim sem2Weeks As Integer = CInt(Math.Ceiling((endDate2 - startDate2).TotalDays / 7)) + 3
                totalNeeded = sem1Weeks + sem2Weeks + 5
                totalNeeded = Math.Max(totalNeeded, 60)
            Else
                Dim mCurrent As DateTime = curMonday
                Dim mLastWeek As DateTime = iterEnd
                ' A single term needs one row per week from the aligned Monday to the term end,
                ' plus 15 spare rows.
                totalNeeded = CInt(Math.Ceiling((mLastWeek - mCurrent).TotalDays / 7)) + 15
            End If
            ' The sheet only grows here. Rows beyond what is filled are hidden at the end instead
            ' of removed.
            If s.RowCount < 2 + totalNeeded Then
                s.RowCount = 2 + totalNeeded
                ' After the resize, oldRC is the new last index, so the loop sets every data row,
                ' old and new, to 42 high.
                Dim oldRC As Integer = s.RowCount - 1
                For expRow As Integer = 2 To oldRC
                    s.Rows(expRow).Height = 42
                Next
            End If

            Do While curMonday <= iterEnd
                ' ── 기간 범위 계산 (월~금) ──
                Dim periodStart As DateTime = curMonday
                ' Each row covers Monday to Friday only. Weekend days are never counted.
                Dim periodEnd As DateTime = curMonday.AddDays(4)

                If isYearly Then
                    ' 여름방학 기간에 속한 주는 건너뜀
                    If periodStart >= summerVacStart AndAlso periodEnd < summerVacEnd Then
                        curMonday = curMonday.AddDays(7)
                        Continue Do
                    End If

                    ' ── 연간 모드: 2학기 첫 주 앞에 1학기 소계 행과 구분행 삽입 ──
                    If Not secondSemBlankInserted AndAlso periodEnd >= summerVacEnd Then
                        ' 1학기 수업일수 소계 행 삽입 (파란색)
                        If dataRow < s.RowCount Then
                            Try
                                ' The subtotal text spans the first 7 columns. A failed span is
                                ' ignored so the text is still written.
                                s.AddSpanCell(dataRow, 0, 1, 7)
                            Catch
                            End Try
                            s.Cells(dataRow, 0).Value = $"  1학기 수업일수 소계 {sem1Total}일"
                            s.Cells(dataRow, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                            s.Cells(dataRow, 0).ForeColor = Color.FromArgb(47, 111, 180)
                            For c As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                                ' Every cell up to COL_BIGO is tagged "summary", and both
                                ' fixed-timetable methods skip cells with that tag.
                                s.Cells(dataRow, c).Tag = "summary"
                                s.Cells(dataRow, c).BackColor = Color.FromArgb(248, 248, 248)
                            Next
                            dataRow += 1
                        End If
                        ' 구분행 (회색 경계선)
                        If dataRow < s.RowCount Then
                            ' The column-0 tag "sem2_separator" is what ApplyFixedTimeFromDb uses
                            ' to tell term-1 rows from term-2 rows.
                            s.Rows(dataRow).Height = 5
                            For c As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                                s.Cells(dataRow, c).Tag = "sem2_separator"
                                s.Cells(dataRow, c).BackColor = Color.FromArgb(200, 210, 220)
                            Next
                            dataRow += 1
                        End If
                        secondSemBlankInserted = True
                        needBlankRows = True
                        weekNum = 1
                    End If
                End If

                ' ── 학기 구간 결정 ──
                Dim sp As DateTime = If(needBlankRows, startDate2, startDate1)
                Dim ep As DateTime = If(needBlankRows, endDate2, endDate1)
                If Not isYearly Then sp = iterStart : ep = iterEnd

                ' The shown range is cut to the term. A term starting on a Wednesday shows its
                ' first row from that Wednesday, not from Monday.
                Dim clampedStart As DateTime = If(periodStart < sp, sp, periodStart)
                Dim clampedEnd As DateTime = If(periodEnd > ep, ep, periodEnd)

                ' If the week begins after the term end, the end would fall before the start, so
                ' the Friday is used instead.
                If clampedEnd < clampedStart Then
                    clampedEnd = periodEnd
                End If

                ' ── 수업일수 계산: 학사기간 내 월~금 중 공휴일 제외 ──
                Dim classDays As Integer = 0
                ' A day counts only if it lies inside the term and is not a holiday. For example,
                ' a week where the term starts on Wednesday and Thursday is a holiday counts 2
                ' days.
                For d As Integer = 0 To 4
                    Dim dayDate As DateTime = periodStart.AddDays(d)
                    ' 학사기간 내 수업일 수 계산
                    If dayDate >= sp AndAlso dayDate <= ep Then
                        ' 공휴일 제외
                        If Not holidaySet.Contains(dayDate.ToString("yyyy-MM-dd")) Then
                            classDays += 1
                        End If
                    End If
                Next

                ' ── 수업일이 0이면 주차 증가 없이 건너뜀 ──
                If classDays = 0 Then
                    ' A week with no class days gets no row and uses no week number.
                    curMonday = curMonday.AddDays(7)
                    Continue Do
                End If

                ' ── 주차 행 날짜 기입 ──
                If dataRow < s.RowCount Then
                    s.Cells(dataRow, 0).Value = weekNum.ToString()

                    ' Single-digit days are padded with a space. March 4 to March 8 becomes "3. 4-
                    ' 3. 8", and March 10 to March 14 becomes "3.10- 3.14".
                    Dim rangeText As String = CStr(clampedStart.Month) & "." & If(clampedStart.Day < 10, " " & CStr(clampedStart.Day), clampedStart.Day.ToString()) & "- " & CStr(clampedEnd.Month) & "." & If(clampedEnd.Day < 10, " " & CStr(clampedEnd.Day), clampedEnd.Day.ToString())
                    s.Cells(dataRow, 1).Value = rangeText
                    s.Cells(dataRow, 2).Value = classDays.ToString()
                End If

                ' 학기별 수업일수 누적
                If needBlankRows Then
                    sem2Total += classDays
                Else
                    sem1Total += classDays
                End If

                weekNum += 1
                dataRow += 1
                curMonday = curMonday.AddDays(7)
            Loop

            ' ── 후처리: 소계 행 / 연간합계 행 삽입 ──
            If dataRow < s.RowCount Then
                If isYearly Then
                    ' ① 2학기 수업일수 소계 행 삽입
                    Try
                        s.AddSpanCell(dataRow, 0, 1, 7)
                    Catch
                    End Try
                    s.Cells(dataRow, 0).Value = $"  2학기 수업일수 소계 {sem2Total}일"
                    s.Cells(dataRow, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    s.Cells(dataRow, 0).ForeColor = Color.FromArgb(47, 111, 180)
                    For c As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                        s.Cells(dataRow, c).Tag = "summary"
                        s.Cells(dataRow, c).BackColor = Color.FromArgb(248, 248, 248)
                    Next
                    dataRow += 1

                    ' ② 연간 수업일수 합계 행 삽입 (붉은색)
                    If dataRow < s.RowCount Then
                        ' The annual total is the sum of both term subtotals, so skipped summer
                        ' weeks add nothing.
                        Dim annualTotal As Integer = sem1Total + sem2Total
                        Try
                            s.AddSpanCell(dataRow, 0, 1, 7)
                        Catch
                        End Try
                        s.Cells(dataRow, 0).Value = $"  연간 수업일수 합계 {annualTotal}일"
                        s.Cells(dataRow, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                        s.Cells(dataRow, 0).ForeColor = Color.FromArgb(192, 57, 43)
                        For c As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                            s.Cells(dataRow, c).Tag = "summary"
                            s.Cells(dataRow, c).BackColor = Color.FromArgb(245, 245, 245)
                        Next
                        dataRow += 1
                    End If
                Else
                    ' ── 단일 학기: 소계 행만 ──
                    Dim label As String = If(hakki = "1학기", "1학기", "2학기")
                    Dim total As Integer = If(hakki = "1학기", sem1Total, sem2Total)
                    Try
                        s.AddSpanCell(dataRow, 0, 1, 7)
                    Catch
                    End Try
                    s.Cells(dataRow, 0).Value = $"  {label} 수업일수 소계 {total}일"
                    s.Cells(dataRow, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    s.Cells(dataRow, 0).ForeColor = Color.FromArgb(47, 111, 180)
                    For c As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                        s.Cells(dataRow, c).Tag = "summary"
                        s.Cells(dataRow, c).BackColor = Color.FromArgb(248, 248, 248)
                    Next
                    dataRow += 1
                End If
            End If

            ' ★ 주차 범위 밖 잔여 행 초기화 (이전 렌더링 잔여 제거)
            Dim leftoverStart As Integer = dataRow
            ' Every row after the last written one is hidden. Non-empty cells in it are also
            ' cleared of value and tag, so text from a longer earlier render cannot reappear.
            For row As Integer = leftoverStart To s.RowCount - 1
                For c As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    If SafeGetText(s, row, c) <> "" Then
                        s.Cells(row, c).Value = ""
                        s.Cells(row, c).Tag = Nothing
                    End If
                Next
                s.Rows(row).Visible = False
            Next

        Catch ex As Exception
            ' Errors are only logged, and the caller gets no signal.
            Debug.WriteLine("PopulateWeeklyDates 오류: " & ex.Message)
        End Try
    End Sub

    ' ─── 월~금 수업 셀에 요일·교시 고정시간표 적용 (학년·반·학기별 조회) ───
    Private Function ApplyFixedTimeFromDb(s As FarPoint.Win.Spread.SheetView,
                                          lastValidRow As Integer,
                                          dayCols() As Integer) As Integer
        ' Fills the selected grade and class's weekday-and-period timetable into every matching
        ' week row from 2 to lastValidRow. It returns how many cells it wrote.
        Dim defaultYear As String = AppSettings.gYear
        ' The yearly view queries 1학기 here and adds 2학기 below.
        Dim semester As String = If(hakki = "연간", "1학기", hakki)

        Dim dt As DataTable = Data.EasyEduDb.Get고정시간(selectedGrade, selectedBan, semester, defaultYear)
        ' 연간: 1학기 행 수 — 그 뒤에 붙는 행은 2학기
        Dim sem1RowCount As Integer = If(dt Is Nothing, 0, dt.Rows.Count)

        If hakki = "연간" Then
            Dim dt2 As DataTable = Data.EasyEduDb.Get고정시간(selectedGrade, selectedBan, "2학기", defaultYear)
            If dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0 Then
                ' If term 1 has no rows, dt becomes dt2 while sem1RowCount stays 0, so every row
                ' is placed in term 2.
                If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                    dt = dt2
                Else
                    dt.Merge(dt2)
                End If
            End If
        End If

        ' With no timetable rows, nothing is touched and 0 is returned.
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 0

        Dim dayToIndex As New Dictionary(Of String, Integer) From {
            {"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}
        }
        Dim appliedCount As Integer = 0

        For Each dr As DataRow In dt.Rows
            Dim dayName As String = dr("요일").ToString()
            Dim period As Integer = Convert.ToInt32(dr("교시"))
            Dim subjCode As String = dr("과목코드").ToString()

            ' Only 월 to 금 and periods 1 to 10 are used. Other rows are skipped.
            If Not dayToIndex.ContainsKey(dayName) OrElse period < 1 OrElse period > 10 Then Continue For

            Dim dayIdx As Integer = dayToIndex(dayName)
            ' Each weekday's block starts at dayCols, and the period gives the offset. If
            ' Wednesday started at column 17, period 3 would land in column 19.
            Dim col As Integer = dayCols(dayIdx) + (period - 1)

            ' Columns at or past COL_BIGO are never written, so the remarks column is kept.
            If col >= s.ColumnCount OrElse col >= COL_BIGO Then Continue For

            ' 연간이면 자기 학기의 주차 행에만 (구분행 아래가 2학기)
            Dim rowSem2 As Boolean = (hakki = "연간" AndAlso dt.Rows.IndexOf(dr) >= sem1RowCount)
            Dim inSem2 As Boolean = False
            ' One DB row is applied to every week row in range, so appliedCount can far exceed the
            ' number of DB rows.
            For exR As Integer = 2 To lastValidRow
                If exR >= s.RowCount Then Exit For
                If hakki = "연간" Then
                    ' The separator row itself is skipped, and every row after it counts as term
                    ' 2. Each DB row then fills only the rows of its own term.
                    If If(s.Cells(exR, 0).Tag, "").ToString() = "sem2_separator" Then inSem2 = True : Continue For
                    If rowSem2 <> inSem2 Then Continue For
                End If
                Dim existingVal As String = SafeGetText(s, exR, col)
                ' Cells already holding "휴" or "대" keep them.
                If existingVal = "휴" OrElse existingVal = "대" Then Continue For

                Dim tagVal = s.Cells(exR, col).Tag
                If tagVal IsNot Nothing Then
                    Dim tagStr As String = tagVal.ToString()
                    ' Holiday, vacation and summary cells are never overwritten. Any other
                    ' content, including earlier entries, is replaced.
                    If tagStr = "holiday" OrElse tagStr = "vacation" OrElse tagStr = "summary" Then Continue For
                End If

                s.Cells(exR, col).Value = subjCode
                ' The "fixed" tag marks the cell as coming from the fixed timetable.
                s.Cells(exR, col).Tag = "fixed"
                s.Cells(exR, col).Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                appliedCount += 1
            Next
        Next

        ' The return value is a cell count, not a row count.
        Return appliedCount
    End Function

    ' ─── 날짜별 교과 고정시간표 적용 (날짜 → 주차 행 매핑) ───
    '   1) 1열의 기간 텍스트에서 주 시작일(월요일)을 구해 행과 매핑
    '   2) 각 날짜의 요일·교시로 열을 찾아 해당 주차 행에 기입
    Private Function ApplySubjectFixedTimeFromDb(
        s As FarPoint.Win.Spread.SheetView,
        lastValidRow As Integer,
        dayCols As Integer()
    ) As Integer

        ' Unlike ApplyFixedTimeFromDb, this lookup is by grade only and by exact date. Each DB row
        ' lands in at most one week row.
        Dim defaultYear As String = AppSettings.gYear
        Dim semester As String = If(hakki = "연간", "1학기", hakki)

        ' The yearly view queries 1학기 here and adds the rows that have no term.
        Dim dtSubj As DataTable = Data.EasyEduDb.Get교과고정시간(selectedGrade, semester, defaultYear, -1)

        ' 연간 모드: 학기 미지정 조회 데이터 합산
        If hakki = "연간" Then
            Dim dtSubj2 As DataTable = Data.EasyEduDb.Get교과고정시간(selectedGrade, "", defaultYear, -1)
            If dtSubj2 IsNot Nothing AndAlso dtSubj2.Rows.Count > 0 Then
                If dtSubj Is Nothing OrElse dtSubj.Rows.Count = 0 Then
                    dtSubj = dtSubj2
                Else
                    dtSubj.Merge(dtSubj2)
                End If
            End If
        End If

        If dtSubj Is Nothing OrElse dtSubj.Rows.Count = 0 Then Return 0

        ' ── 날짜 → 주차 행 매핑 ──
        Dim dateRowMap As New Dictionary(Of Integer, DateTime)
        ' Builds a map from each week row to the Monday of its shown range, read back from the
        ' range text that PopulateWeeklyDates writes in column 1.
        For r As Integer = 2 To lastValidRow
            If r >= s.RowCount Then Exit For
            Dim dateStr As String = SafeGetText(s, r, 1)
            If String.IsNullOrEmpty(dateStr) Then Continue For
            Try
                ' Ranges written as "3. 4- 3. 8" split on "-". A "~" is used instead when present.
                Dim sep As Char = If(dateStr.Contains("~"), "~"c, "-"c)
                Dim parts() As String = dateStr.Split(sep)
                If parts.Length < 1 Then Continue For
                Dim startStr As String = NormalizeDate(parts(0).Trim())
                ' Only a start part containing "." is mapped. Rows such as subtotal text give no
                ' entry.
                If startStr.Contains(".") Then
                    Dim mdParts() As String = startStr.Split("."c)
                    Dim mo As Integer = 0 : Dim dy As Integer = 0
                    If Integer.TryParse(mdParts(0), mo) AndAlso Integer.TryParse(mdParts(1), dy) Then
                        ' A non-numeric gYear throws here, and the Try skips that row.
                        Dim yr As Integer = If(defaultYear <> "", CInt(defaultYear), DateTime.Now.Year)
                        ' Months 1 and 2 belong to the next calendar year. With gYear 2025, "1.13"
                        ' becomes 2026-01-13.
                        If mo <= 2 Then yr += 1
                        Dim parsedDate As DateTime = New DateTime(yr, mo, dy)
                        ' 항상 월요일로 정규화 (주 시작일로 매핑)
                        Do While parsedDate.DayOfWeek <> DayOfWeek.Monday
                            parsedDate = parsedDate.AddDays(-1)
                        Loop
                        ' The stored value is the Monday, so a term row that starts midweek still
                        ' matches dates from earlier in that week.
                        dateRowMap(r) = parsedDate
                    End If
                End If
            Catch
            End Try
        Next

        Dim dayToIndex As New Dictionary(Of DayOfWeek, Integer) From {
            {DayOfWeek.Monday, 0}, {DayOfWeek.Tuesday, 1},
            {DayOfWeek.Wednesday, 2}, {DayOfWeek.Thursday, 3}, {DayOfWeek.Friday, 4}
        }
        Dim appliedCount As Integer = 0

        For Each dr As DataRow In dtSubj.Rows
            Dim dateStr As String = dr("날짜").ToString()
            Dim period As Integer = Convert.ToInt32(dr("교시"))
            Dim subjCodeStr As String = dr("과목코드").ToString()
            ' When the code is blank, the subject name is used as the cell text.
            If String.IsNullOrWhiteSpace(subjCodeStr) Then subjCodeStr = dr("과목").ToString()

            If period < 1 OrElse period > 10 Then Continue For

            Dim parsedDate As DateTime
            ' Unparsable dates are skipped, and so are weekend dates just below.
            If Not DateTime.TryParse(dateStr, parsedDate) Then Continue For

            Dim dow As DayOfWeek = parsedDate.DayOfWeek
            If Not dayToIndex.ContainsKey(dow) Then Continue For
            Dim dayIdx As Integer = dayToIndex(dow)
            Dim col As Integer = dayCols(dayIdx) + (period - 1)
            If col >= s.ColumnCount OrElse col >= COL_BIGO Then Continue For

            ' ★ 주 시작일(월요일)로 매핑
            Dim mondayDate As DateTime = parsedDate
            ' The date is moved back to its Monday to match the keys in dateRowMap.
            Do While mondayDate.DayOfWeek <> DayOfWeek.Monday
                mondayDate = mondayDate.AddDays(-1)
            Loop

            ' dateRowMap에서 해당 주차 행 찾기
            For Each kvp As KeyValuePair(Of Integer, DateTime) In dateRowMap
                If kvp.Value = mondayDate Then
                    Dim compareRow As Integer = kvp.Key
                    ' This Continue, and the one for protected cells below, moves to the next map
                    ' entry, not the next DB row.
                    If compareRow >= s.RowCount Then Continue For

                    Dim tagVal = s.Cells(compareRow, col).Tag
                    If tagVal IsNot Nothing Then
                        Dim tagStr As String = tagVal.ToString()
                        If tagStr = "holiday" OrElse tagStr = "vacation" OrElse tagStr = "summary" Then Continue For
                    End If

                    s.Cells(compareRow, col).Value = subjCodeStr
                    s.Cells(compareRow, col).Tag = "fixed"
                    s.Cells(compareRow, col).Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                    appliedCount += 1
                    ' After the first write, the search stops, so one DB row fills at most one
                    ' cell.
                    Exit For
                End If
            Next
        Next

        Return appliedCount
    End Function

    ' ─── 셀 스타일 재적용 (SpreadView 새로 고침) ───
    Public Sub RefreshCellStyles()
        ' Styles are reapplied first so that the repaint shows them.
        ApplyCellStyles()
        SpreadView.Refresh()
    End Sub

End Class
End Namespace
