' Rebuilds the yearly timetable grid from scratch: it clears and re-dates every week row, marks
' holidays and events, loads the basic weekly timetable from the database for one or both
' semesters, and copies each period's subjects into every week whose dates fall inside the
' matching semester range. When restoreSaved is set, a saved JSON copy then overwrites the grid;
' view-only users get it from the server share, everyone else from the local database. A final
' pass reloads events, restyles the grid, recomputes hour totals and marks the form dirty. Each
' step appends to a diagnostic StringBuilder. The Finally block resets the wait cursor whether the
' run completes, returns early or throws.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' showConfirm only controls the completion and error message boxes. restoreSaved decides
    ''' whether Step 5.75 replaces the freshly placed basic timetable with a saved grid copy.
    ''' </summary>
    Private Sub RunFullSort(Optional showConfirm As Boolean = True, Optional restoreSaved As Boolean = True)
        되살리기비우기()
        Dim runLog As New System.Text.StringBuilder()
        runLog.AppendLine("=== 전체정렬 진단 ===")
        runLog.AppendLine($"시각: {DateTime.Now:yyyy-MM-dd HH:mm:ss}")
        runLog.AppendLine($"학년: {selectedGrade}, 반: {selectedBan}, 학기: {hakki}")
        runLog.AppendLine($"DbPath: {Data.EasyEduDb.DbPath}")
        ' Runs before GetBasicTimetableRows is called in Step 4, so each full sort fetches basic
        ' rows only after ClearBasicCache.
        ClearBasicCache()
        ' The Finally block restores the default cursor, including on the early Return when no
        ' sheet is active.
        Cursor = Cursors.WaitCursor
        Try
            Dim basePath = GetBasePath()
            Dim sheet = SpreadView.ActiveSheet
            If sheet Is Nothing Then
                runLog.AppendLine("오류: ActiveSheet가 Nothing")
                Return
            End If
            runLog.AppendLine($"그리드: {sheet.RowCount}행 x {sheet.ColumnCount}열")
            runLog.AppendLine($"FrozenRow={sheet.FrozenRowCount} FrozenCol={sheet.FrozenColumnCount}")
            runLog.AppendLine($"COL: MON={COL_MON} TUE={COL_TUE} WED={COL_WED} THU={COL_THU} FRI={COL_FRI} BIGO={COL_BIGO}")
            runLog.AppendLine()

            ' ===== Step 1: 전체 초기화 + 날짜 재생성 =====
            PopulateWeeklyDates(sheet)
            runLog.AppendLine("--- Step 0: 기간/주차 원본 확인 ---")
            ' Logs rows 2 to 6 at most (fewer on a short sheet): week, period and count, plus any
            ' non-empty text in columns 3 to 7.
            For scanRow As Integer = 2 To Math.Min(6, sheet.RowCount - 1)
                Dim info = $"row{scanRow}: 주={SafeGetText(sheet, scanRow, 0)} 기간={SafeGetText(sheet, scanRow, 1)} 횟수={SafeGetText(sheet, scanRow, 2)}"
                For dScan As Integer = 3 To 7
                    Dim dTxt = SafeGetText(sheet, scanRow, dScan)
                    If dTxt <> "" Then info &= $" [{dScan}]={dTxt}"
                Next
                runLog.AppendLine(info)
            Next
            runLog.AppendLine()

            ' Data starts at row 2. A yearly view needs 60 week rows (a sheet of at least 62
            ' rows), a single semester 45 (at least 47). The row count is only ever grown here,
            ' never shrunk.
            Dim weekRows = If(hakki = "연간", 60, 45)
            If sheet.RowCount < 2 + weekRows Then sheet.RowCount = 2 + weekRows

            ' Every data row is made visible and reset to height 30. Its Value, Tag and Locked are
            ' cleared up to COL_BIGO, which removes earlier placements, markers and locks before
            ' anything is rebuilt.
            For rr As Integer = 2 To sheet.RowCount - 1
                sheet.Rows(rr).Visible = True
                sheet.Rows(rr).Height = 30
                For cc As Integer = 0 To Math.Min(COL_BIGO, sheet.ColumnCount - 1)
                    sheet.Cells(rr, cc).Value = Nothing
                    sheet.Cells(rr, cc).Tag = Nothing
                    sheet.Cells(rr, cc).Locked = False
                Next
            Next
            PopulateWeeklyDates(sheet)

            ' 진단: Step 1 후 첫 행 기간 확인
            runLog.AppendLine("--- Step 1: 전체 초기화 + 날짜 재생성 ---")
            runLog.AppendLine($"그리드: {sheet.RowCount}행 x {sheet.ColumnCount}열")
            runLog.AppendLine($"기간[row{2}]: '{SafeGetText(sheet, 2, 1)}'")
            runLog.AppendLine()

            ' ===== Step 2: 공휴일/행사 마킹 =====
            Call BuildPeriodDayToGradeMap()
            Dim holCount = 0, eveCount = 0, yearEveCount = 0
            ' The three counters are filled by ApplyHolidaysAndEventsToDataCells, but only the
            ' holiday and grade-event counts are written to the log.
            ApplyHolidaysAndEventsToDataCells(sheet, holCount, eveCount, yearEveCount)

            runLog.AppendLine("--- Step 2: 공휴일/행사 마킹 ---")
            runLog.AppendLine($"DB 공휴일: {holCount}건")
            runLog.AppendLine("DB 학교행사: (제거됨, 학년행사만 표시)")
            runLog.AppendLine($"DB 학년행사: {yearEveCount}건")

            ' Diagnostic only: scans rows top-down and columns COL_MON through 67 for the first
            ' cell reading 휴, and stops at the first hit.
            Dim foundHyu As Boolean = False
            For rr As Integer = 2 To sheet.RowCount - 1
                If foundHyu Then Exit For
                For cc As Integer = COL_MON To 67
                    If SafeGetText(sheet, rr, cc) = "휴" Then
                        runLog.AppendLine($"첫 '휴' 위치: row={rr}, col={cc}, 기간={SafeGetText(sheet, rr, 1)}")
                        foundHyu = True
                        Exit For
                    End If
                Next
            Next
            If Not foundHyu Then runLog.AppendLine("'휴' 셀 없음")
            runLog.AppendLine()

            ' ===== Step 4: 기본시간표 로드 =====
            Dim baseSlots(9, 4) As String
            Dim basicSlots2(9, 4) As String
            Dim base1Source = "없음"
            Dim base2Source = "없음"

            ' JSON 파싱 폐기 — DB 직공급만 사용, 단일 DB 호출로 속도 개선
            Dim dayMap As New Dictionary(Of String, Integer) From {{"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}}
            Dim dbDetail = ""
            ' A yearly view loads the 1학기 rows as its primary table. The 2학기 rows are loaded
            ' separately below.
            Dim sem = If(hakki = "연간", "1학기", hakki)
            Try
                Dim rows1 As DataTable = Nothing
                ' Without a teacher name no rows are fetched, and the else branch records that no
                ' canonical table exists.
                If Not String.IsNullOrEmpty(teacherName) Then rows1 = GetBasicTimetableRows(sem)
                If rows1 IsNot Nothing AndAlso rows1.Rows.Count > 0 Then
                    Dim totalSlotsFound = 0
                    For Each row As DataRow In rows1.Rows
                        ' If the column is missing or the value is empty, the selected grade and
                        ' class are used.
                        Dim grade = If(rows1.Columns.Contains("대상학년"), ToIntOrDefault(row("대상학년"), selectedGrade), selectedGrade)
                        Dim ban = If(rows1.Columns.Contains("대상반"), ToIntOrDefault(row("대상반"), selectedBan), selectedBan)
                        Dim dayName = row("요일").ToString().Trim()
                        Dim period = 0
                        ' A non-numeric 교시 leaves period at 0, which the 1–10 range check then
                        ' rejects.
                        Integer.TryParse(row("교시").ToString(), period)
                        Dim subjectName = row("과목").ToString().Trim()
                        ' Worked example: a row with 요일 화, 교시 3, 과목 S, 대상학년 5, 대상반 2 lands in
                        ' baseSlots(2, 1) as S|5|2. A second row for the same slot turns it into
                        ' S|5|2^T|4|1.
                        If dayMap.ContainsKey(dayName) AndAlso period >= 1 AndAlso period <= 10 Then
                            Dim cellKey = $"{subjectName}|{grade}|{ban}"
                            Dim existing = If(baseSlots(period - 1, dayMap(dayName)), "")
                            If existing = "" Then
                                baseSlots(period - 1, dayMap(dayName)) = cellKey
                            Else
                                baseSlots(period - 1, dayMap(dayName)) = existing & "^" & cellKey
                            End If
                            totalSlotsFound += 1
                        End If
                    Next
                    ' The log shows accepted slots against all fetched rows. Rows with an unknown
                    ' weekday or an out-of-range period show up as the gap between the two
                    ' numbers.
                    base1Source = $"{_basicFrom} {totalSlotsFound}건/{rows1.Rows.Count}건"
                Else
                    ' 전담 기본시간표에 이 교사 자료가 없음 → 빈칸 유지(추측하지 않음)
                    base1Source = "정본 없음(전담 기본시간표를 먼저 작성해야 합니다)"
                    dbDetail = "전담 기본시간표에 이 교사 자료가 없습니다."
                End If
            Catch ex As Exception
                ' A database failure leaves baseSlots empty and is reported only through dbDetail
                ' in the log; the sort carries on with empty slots.
                dbDetail = $"DB오류: {ex.Message}"
            End Try

            ' 연간: 2학기 = 전담 DB 2학기 행이 정본. 없으면 1·2학기 배당이 같을 때만 1학기 본을 복사한다.
            If hakki = "연간" Then
                Try
                    Dim rows2 As DataTable = Nothing
                    ' Uses the same parsing as the 1학기 loop but writes into basicSlots2.
                    ' base2Source leaves 없음 only if at least one row came back.
                    If Not String.IsNullOrEmpty(teacherName) Then rows2 = GetBasicTimetableRows("2학기")
                    Dim db2Count = 0
                    If rows2 IsNot Nothing AndAlso rows2.Rows.Count > 0 Then
                        For Each row As DataRow In rows2.Rows
                            Dim grade = If(rows2.Columns.Contains("대상학년"), ToIntOrDefault(row("대상학년"), selectedGrade), selectedGrade)
                            Dim ban = If(rows2.Columns.Contains("대상반"), ToIntOrDefault(row("대상반"), selectedBan), selectedBan)
                            Dim dayName = row("요일").ToString().Trim()
                            Dim period = 0
                            Integer.TryParse(row("교시").ToString(), period)
                            Dim subjectName = row("과목").ToString().Trim()
                            If dayMap.ContainsKey(dayName) AndAlso period >= 1 AndAlso period <= 10 Then
                                Dim cellKey = $"{subjectName}|{grade}|{ban}"
                                Dim existing = If(basicSlots2(period - 1, dayMap(dayName)), "")
                                If existing = "" Then
                                    basicSlots2(period - 1, dayMap(dayName)) = cellKey
                                Else
                                    basicSlots2(period - 1, dayMap(dayName)) = existing & "^" & cellKey
                                End If
                                db2Count += 1
                            End If
                        Next
                        base2Source = $"전담DB({db2Count}건)"
                    End If
                Catch : End Try

                ' 1·2학기 배당 다를 때만: 1학기와 동일할 때는 허용; 다르면 빈칸(mirror 제거)
                _2학기없음안내 = False
                ' With no 2학기 rows, the 1학기 table is copied only when the per-semester hour
                ' allocations match. If they cannot be compared (J207배당확보 returns False, a
                ' semester key is missing, or an exception occurs), sameAlloc stays True and the
                ' copy happens.
                If base2Source = "없음" Then
                    Dim sameAlloc As Boolean = True
                    Try
                        If J207배당확보() AndAlso _semesterHours IsNot Nothing AndAlso _semesterHours.ContainsKey(1) AndAlso _semesterHours.ContainsKey(2) Then
                            Dim h1 = _semesterHours(1), h2 = _semesterHours(2)
                            ' Equal means the same number of keys, with every 1학기 key present in
                            ' 2학기 with the same value. For example, {A:2, B:1} against {A:2, B:2}
                            ' differ, so the 2학기 slots stay blank.
                            sameAlloc = (h1.Count = h2.Count AndAlso h1.All(Function(kv) h2.ContainsKey(kv.Key) AndAlso h2(kv.Key) = kv.Value))
                        End If
                    Catch : End Try

                    ' Copies element by element into the separate basicSlots2 array, so both
                    ' semesters start from identical slots.
                    If sameAlloc Then
                        For rS As Integer = 0 To 9
                            For cS As Integer = 0 To 4
                                basicSlots2(rS, cS) = baseSlots(rS, cS)
                            Next
                        Next
                        base2Source = "1학기 복사"
                    Else
                        base2Source = "없음(1·2학기 배당 다름 — 빈칸)"
                        ' When set, _2학기없음안내 appends a warning to the footer text at the end of
                        ' the run.
                        _2학기없음안내 = True
                    End If
                End If
            End If

            runLog.AppendLine("--- Step 4: 기본시간표 로드 ---")
            runLog.AppendLine($"1학기 소스: {base1Source}")
            If hakki = "연간" Then
                runLog.AppendLine($"2학기 소스: {base2Source}")
            End If
            If dbDetail <> "" Then runLog.AppendLine($"DB상세: {dbDetail}")
            Debug.WriteLine($"[085] 기본시간표: {base1Source}, 월1교시={If(baseSlots(0, 0), "없음")}")

            ' == 기본시간표 1학기 과목 확인: 과목명(약어) ==
            Dim dayNames = {"월", "화", "수", "목", "금"}
            ' Logs one line per weekday with each period's subject name and its SubjectToShort
            ' result. Splitting on | keeps only the first subject of a ^-joined slot.
            For dd As Integer = 0 To 4
                Dim dayLine = dayNames(dd) & ": "
                For pp As Integer = 0 To 9
                    Dim cellVal = If(baseSlots(pp, dd), "")
                    Dim subjNm = cellVal
                    If cellVal.Contains("|") Then subjNm = cellVal.Split("|"c)(0)
                    Dim shortName = SubjectToShort(subjNm)
                    dayLine &= $"{subjNm}({shortName}) "
                Next
                runLog.AppendLine(dayLine)
            Next
            runLog.AppendLine()

            ' Resets tags in columns COL_MON through 97 on every data row, including tags set by
            ' the holiday pass. Cells left reading 휴, 행 or 대 are still skipped by the text check
            ' during placement.
            For rr As Integer = 2 To sheet.RowCount - 1
                For cc As Integer = COL_MON To 97
                    Try
                        sheet.Cells(rr, cc).Tag = Nothing
                    Catch : End Try
                Next
            Next

            ' restoredFromSaved counts placed subject entries (a cell with two subjects counts 2).
            ' skipCount counts blocked period cells, and weekCount counts rows treated as weeks.
            Dim restoredFromSaved As Integer = 0
            Dim skipCount As Integer = 0
            Dim weekCount = 0

            Dim rIdx As Integer = 2

            ' Write directly to sheet.Cells (로우 기반, 주별 조기 종료) — 안정
            ' 로우 기반 순회 + 주별 조기 종료: rowCount만큼 전부 돌지 않음 (타임아웃 방지)
            While rIdx < sheet.RowCount - 1
                ' Separator and summary rows are recognized by the tag in column 0 (or a summary
                ' tag in column 2) and never receive subjects.
                Dim tagCheck = If(sheet.Cells(rIdx, 0).Tag, "").ToString()
                If tagCheck = "sem2_separator" OrElse tagCheck = "summary" Then
                    rIdx += 1
                    Continue While
                End If

                Dim colCTag = If(sheet.Cells(rIdx, 2).Tag, "").ToString()
                If colCTag = "summary" Then
                    rIdx += 1
                    Continue While
                End If

                ' 빈 행 처리: 다음 5행 내 비어있지 않으면 건너뜀, 5행 모두 비면 종료
                Dim weekVal = SafeGetText(sheet, rIdx, 0)
                Dim periodVal = SafeGetText(sheet, rIdx, 1)
                Dim countVal = SafeGetText(sheet, rIdx, 2)
                ' A row with empty week, period and count columns is skipped if any of the next
                ' five rows has content or a separator/summary tag. For example, at row 40 rows 41
                ' to 45 are scanned; if all are blank, the walk ends.
                If String.IsNullOrEmpty(weekVal) AndAlso String.IsNullOrEmpty(periodVal) AndAlso String.IsNullOrEmpty(countVal) Then
                    Dim hasMoreContent = False
                    For scanRow As Integer = rIdx + 1 To Math.Min(rIdx + 5, sheet.RowCount - 1)
                        Dim scanTag = If(sheet.Cells(scanRow, 0).Tag, "").ToString()
                        If scanTag = "sem2_separator" OrElse scanTag = "summary" Then
                            hasMoreContent = True
                            Exit For
                        End If
                        If SafeGetText(sheet, scanRow, 0) <> "" OrElse SafeGetText(sheet, scanRow, 1) <> "" OrElse SafeGetText(sheet, scanRow, 2) <> "" Then
                            hasMoreContent = True
                            Exit For
                        End If
                    Next
                    If Not hasMoreContent Then Exit While
                    rIdx += 1
                    Continue While
                End If

                weekCount += 1

                ' 기간 날짜 시작: 월요일부터 (학기 범위 판정 위해 날짜 필요)
                Dim weekMonday As DateTime = DateTime.MinValue
                ' The start of the period text, split on ~ (or else on -), supplies the week's
                ' month and day. Without exactly two parts or a parseable month.day start,
                ' weekMonday stays MinValue and the week is filled with no semester range check.
                If periodVal.Contains("~") OrElse periodVal.Contains("-") Then
                    Dim sepCh = If(periodVal.Contains("~"), "~"c, "-"c)
                    Dim parts = periodVal.Split(sepCh)
                    If parts.Length = 2 Then
                        Dim s = NormalizeDate(parts(0).Trim())
                        If s.Contains(".") Then
                            Dim md = s.Split("."c)
                            Dim monthNum = 0, dayNum = 0
                            If Integer.TryParse(md(0), monthNum) AndAlso Integer.TryParse(md(1), dayNum) Then
                                Dim curY = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), DateTime.Now.Year)
                                ' Months 1 and 2 fall in the school year's second calendar year.
                                ' With gYear set, a start in month 2 is dated gYear + 1, while
                                ' month 3 stays in gYear. Without gYear, the current year is the
                                ' base.
                                If monthNum <= 2 Then curY += 1
                                Try
                                    weekMonday = New DateTime(curY, monthNum, dayNum)
                                Catch
                                End Try
                                ' 월요일로 정규화 (쪽지시험 주 등 월~금 기간 row 대응)
                                While weekMonday.DayOfWeek <> DayOfWeek.Monday : weekMonday = weekMonday.AddDays(-1) : End While
                            End If
                        End If
                    End If
                End If

                ' 학기 범위 조회 (학사일정 직접 조회)
                '   - 1학기 구간: 시업식/입학식~여름방학식(1학기종료일)
                '   - 2학기 구간: 여름개학식/2학기시작일~학년 끝 항목(겨울방학식)
                Dim allTermStart As DateTime = DateTime.MinValue
                Dim allTermEnd As DateTime = DateTime.MinValue
                Dim sys1 As DateTime = DateTime.MinValue
                Dim sysEnd As DateTime = DateTime.MinValue
                Dim sys2start As DateTime = DateTime.MinValue
                Dim sys2end As DateTime = DateTime.MinValue
                Dim gradeEndDay As DateTime = DateTime.MinValue
                Dim winterBreakDay As DateTime = DateTime.MinValue
                Try
                    ' Semester anchors come from the 학사일정 rows for the selected grade, read again
                    ' for each week row. Rows whose 날짜 does not parse are ignored, and any failure
                    ' leaves every anchor at MinValue.
                    Dim sysDt = Data.EasyEduDb.Get학사일정(selectedGrade)
                    If sysDt IsNot Nothing Then
                        For Each r As DataRow In sysDt.Rows
                            Dim itemName = r("항목명").ToString().Trim()
                            Dim d As DateTime
                            If DateTime.TryParse(r("날짜").ToString(), d) Then
                                ' ★ 1학기 정본 앵커: 시업식/입학식(또는 첫 시작일) ~ 여름방학식/1학기종료일
                                If itemName = "시업식" OrElse itemName = "입학식" Then
                                    ' The earliest 시업식 or 입학식 becomes the 1학기 start.
                                    If sys1 = DateTime.MinValue OrElse d < sys1 Then sys1 = d
                                End If
                                ' 여름방학식 wins as the 1학기 end whenever present. Otherwise the first
                                ' 1학기종료일 seen is used.
                                If itemName = "여름방학식" Then
                                    sysEnd = d
                                ElseIf itemName = "1학기종료일" AndAlso sysEnd = DateTime.MinValue Then
                                    sysEnd = d
                                End If
                                ' ★ 2학기 정본 앵커: 2학기시작일/여름개학식 중 이른 날
                                If itemName = "2학기시작일" OrElse itemName = "여름개학식" Then
                                    If sys2start = DateTime.MinValue OrElse d < sys2start Then sys2start = d
                                End If
                                ' The grade's own end item from 학사일정계산기.학년끝항목 takes priority over
                                ' 겨울방학식 when sys2end is chosen below.
                                If itemName = 학사일정계산기.학년끝항목(selectedGrade) Then
                                    gradeEndDay = d
                                ElseIf itemName = "겨울방학식" Then
                                    winterBreakDay = d
                                End If
                            End If
                        Next
                    End If
                Catch
                End Try

                sys2end = If(gradeEndDay <> DateTime.MinValue, gradeEndDay, winterBreakDay)
                Dim curYear = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), DateTime.Now.Year)
                ' Any anchor still missing falls back to a fixed month and day in curYear. Only
                ' the 2학기 end falls back into the following year.
                If sys1 = DateTime.MinValue Then sys1 = New DateTime(curYear, 3, 3)
                If sysEnd = DateTime.MinValue Then sysEnd = New DateTime(curYear, 7, 23)
                If sys2start = DateTime.MinValue Then sys2start = New DateTime(curYear, 8, 18)
                If sys2end = DateTime.MinValue Then sys2end = New DateTime(curYear + 1, 2, 12)

                ' First range choice for the week: a yearly view picks by whether weekMonday is on
                ' or after sys2start. 1학기 uses its own range, and any other hakki value uses the
                ' 2학기 range.
                If hakki = "연간" Then
                    If weekMonday <> DateTime.MinValue AndAlso weekMonday >= sys2start Then
                        allTermStart = sys2start : allTermEnd = sys2end  ' 2학기 구간
                    Else
                        allTermStart = sys1 : allTermEnd = sysEnd
                    End If
                ElseIf hakki = "1학기" Then
                    allTermStart = sys1 : allTermEnd = sysEnd
                Else
                    allTermStart = sys2start : allTermEnd = sys2end
                End If

                ' 월~금 (5일)
                For dayOff = 0 To 4
                    ' dayCols gives each weekday's first column. That day's periods occupy
                    ' consecutive columns srcCol to srcCol + 9, cut off at COL_BIGO and at the
                    ' sheet's width.
                    Dim srcCol = dayCols(dayOff)
                    If srcCol >= sheet.ColumnCount Then Continue For

                    ' 이 열의 날짜 계산 (월요일 기준 dayOff일 후)
                    Dim cellDate As DateTime = DateTime.MinValue
                    If weekMonday <> DateTime.MinValue Then
                        cellDate = weekMonday.AddDays(dayOff)
                    End If

                    ' 2학기 주 구간 재판정 (dayOff 루프마다)
                    If hakki = "연간" Then
                        If cellDate <> DateTime.MinValue Then
                            If cellDate >= sys2start Then
                                allTermStart = sys2start : allTermEnd = sys2end
                            Else
                                allTermStart = sys1 : allTermEnd = sysEnd
                            End If
                        End If
                    End If

                    If cellDate <> DateTime.MinValue Then
                        ' A day before the chosen start or after the chosen end gets no subjects
                        ' in any of its period columns.
                        If cellDate < allTermStart OrElse cellDate > allTermEnd Then
                            Continue For ' 학기 범위를 벗어나면 건너뜀
                        End If
                    End If

                    ' 열+행 오프셋으로 읽고, 한 셀에 여러 과목(^ 구분) 모두 배치
                    For n As Integer = 0 To 9
                        Dim cIdx = srcCol + n
                        If cIdx >= sheet.ColumnCount OrElse cIdx >= COL_BIGO Then Continue For

                        ' Cells tagged holiday, event, fixed, vacation, summary or sem2_separator
                        ' keep their content and are counted in skipCount.
                        Dim tagVal = sheet.Cells(rIdx, cIdx).Tag
                        If tagVal IsNot Nothing Then
                            Dim tagText = tagVal.ToString()
                            If tagText = "holiday" OrElse tagText = "event" OrElse tagText = "fixed" OrElse tagText = "vacation" OrElse tagText = "summary" OrElse tagText = "sem2_separator" Then
                                skipCount += 1
                                Continue For
                            End If
                        End If

                        Dim existingVal = SafeGetText(sheet, rIdx, cIdx)
                        If existingVal = "휴" OrElse existingVal = "행" OrElse existingVal = "대" Then
                            skipCount += 1
                            Continue For
                        End If

                        ' 연간: 2학기 구간(cellDate >= 2학기 시작일) → 전담 2학기 행(basicSlots2) / 1학기 구간 → 1학기(baseSlots)
                        Dim bSlots = If(hakki = "연간" AndAlso cellDate <> DateTime.MinValue AndAlso cellDate >= sys2start, basicSlots2, baseSlots)
                        Dim cellVal = If(bSlots(n, dayOff), "")
                        If cellVal <> "" Then
                            ' Each ^-separated key yields one entry. A key with fewer than three
                            ' |-parts keeps the selected grade and class, and an unparsable grade
                            ' or class becomes 0 through TryParse.
                            Dim cParts = cellVal.Split("^"c)
                            Dim cbuf As New List(Of String)
                            For Each cp In cParts
                                Dim cpSp = cp.Split("|"c)
                                Dim cpName = cpSp(0)
                                Dim cpGrd = selectedGrade
                                Dim cpBan = selectedBan
                                If cpSp.Length >= 3 Then
                                    Integer.TryParse(cpSp(1), cpGrd)
                                    Integer.TryParse(cpSp(2), cpBan)
                                End If
                                Dim cpShort = SubjectToShort(cpName)
                                ' An entry is kept when SubjectToShort gives a short name or,
                                ' failing that, the name is non-empty (its first character is the
                                ' fallback). The cell text itself comes from FormatCellText using
                                ' the full name.
                                If cpShort = "" AndAlso cpName.Length > 0 Then cpShort = cpName.Substring(0, 1)
                                If cpShort <> "" Then cbuf.Add(FormatCellText(cpName, cpGrd, cpBan))
                            Next
                            If cbuf.Count > 0 Then
                                ' Several entries share the cell on separate lines, with the font
                                ' reset to 9-point regular. A slot that yields no entries leaves
                                ' the cell as it was cleared in Step 1.
                                sheet.Cells(rIdx, cIdx).Value = String.Join(vbLf, cbuf)
                                sheet.Cells(rIdx, cIdx).Font = New Font("맑은 고딕", 9, FontStyle.Regular)
                                restoredFromSaved += cbuf.Count
                            End If
                        End If
                    Next
                Next
                rIdx += 1
            End While

            Dim lastRow = rIdx - 1

            runLog.AppendLine("--- Step 5: 배치 ---")
            runLog.AppendLine($"배치: {restoredFromSaved}셀, 건너뜀: {skipCount}셀, 주: {weekCount}개")
            runLog.AppendLine()

            ' ===== Step 5.5/5.6: 고정시간 스킵 (전담시간표) =====
            runLog.AppendLine("--- Step 5.5/5.6: 고정시간 스킵 (전담시간표) ---")
            runLog.AppendLine()

            ' With restoreSaved off, the grid keeps only what was placed from the basic timetable.
            If restoreSaved Then
                Try
                    Dim toonjeonJson = ""
                    Dim toonjeonSrc = "이 PC 저장본"
                    Dim isJunJodeok = False
                    ' A user who is neither 전담 nor 교무연구 is treated as view-only. If either check
                    ' throws, the flag stays False and the local saved-copy path is taken.
                    Try : isJunJodeok = (Not AppSettings.Is전담() AndAlso Not AppSettings.Is교무연구()) : Catch : End Try

                    If isJunJodeok Then
                        ' 조회 전용: 서버 공유본(배포본)에서 이 교사의 grid JSON을 찾는다.
                        Try
                            If Services.EduApiClient.UseServerApi() Then
                                ' The school name is trimmed and gets 초등학교 appended when missing.
                                ' The server lookup then runs by city, school and year.
                                Dim _os As String = (If(AppSettings.gSchool, "")).Trim()
                                If _os <> "" AndAlso Not _os.EndsWith("초등학교") Then _os &= "초등학교"
                                Dim grp = Services.EduApiClient.LoadYearSiganJeondam(If(AppSettings.gCity, ""), _os, AppSettings.gYear)
                                If grp IsNot Nothing Then
                                    For Each gr In grp
                                        ' The first group whose trimmed 교사명 matches the trimmed
                                        ' teacher name ends the search. Its 데이터 is used only if
                                        ' longer than 20 characters, so a match with shorter data
                                        ' leaves no server copy.
                                        If gr.ContainsKey("교사명") AndAlso
                                           If(gr("교사명"), "").Trim() = (If(teacherName, "")).Trim() Then
                                            Dim jj = If(gr.ContainsKey("데이터"), If(gr("데이터"), ""), "")
                                            If jj.Length > 20 Then
                                                toonjeonJson = jj
                                                toonjeonSrc = "서버 공유본"
                                            End If
                                            Exit For
                                        End If
                                    Next
                                End If
                            End If
                        Catch
                        End Try
                    End If

                    ' _서버공유본없음 is reset on every run and set only when a view-only user has no
                    ' server copy.
                    _서버공유본없음 = False
                    If isJunJodeok Then
                        ' _조회출처 is set only for view-only users: 서버 공유본 when a copy was found,
                        ' empty otherwise.
                        _조회출처 = If(toonjeonJson.Length > 20, "서버 공유본", "")
                        If toonjeonJson.Length <= 20 Then
                            '  조회 전용인데 서버에 공유본 없음 → 수업 칸만 비움(휴일·방학·행사 칸은 유지)
                            _서버공유본없음 = True
                            Try
                                Dim fpWg As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
                                ' Clears Value and Tag in columns 8 through 97, bounded by the
                                ' sheet width. Cells tagged holiday, vacation or event, or reading
                                ' 휴, 행 or 대, are left alone, so only lessons placed from the basic
                                ' timetable are removed.
                                For ri As Integer = 2 To fpWg.RowCount - 1
                                    For ci As Integer = 8 To Math.Min(97, fpWg.ColumnCount - 1)
                                        Dim lbW As String = If(TryCast(fpWg.Cells(ri, ci).Tag, String), "")
                                        If lbW = "holiday" OrElse lbW = "vacation" OrElse lbW = "event" Then Continue For
                                        Dim txW As String = SafeGetText(fpWg, ri, ci)
                                        If txW = "휴" OrElse txW = "행" OrElse txW = "대" Then Continue For
                                        fpWg.Cells(ri, ci).Value = Nothing : fpWg.Cells(ri, ci).Tag = Nothing
                                    Next
                                Next
                            Catch
                            End Try
                            runLog.AppendLine("--- Step 5.75: 조회 전용인데 서버 공유본 없음 → 수업 칸 비움 ---")
                        End If
                    ElseIf String.IsNullOrEmpty(toonjeonJson) OrElse toonjeonJson.Length <= 20 Then
                        Try
                            ' Non-view-only users read this teacher's saved yearly copy from the
                            ' local database. A failure leaves the placed basic timetable as it
                            ' is.
                            toonjeonJson = Data.EasyEduDb.GetJeondamTeacher(teacherName, "연간", AppSettings.gYear)
                            toonjeonSrc = "이 PC 저장본"
                        Catch
                        End Try
                    End If
                    ' Only text longer than 20 characters is handed to JsonToGrid, which
                    ' overwrites the grid. The log line is added only when JsonToGrid reports
                    ' success, and any exception keeps the basic timetable as placed.
                    If toonjeonJson IsNot Nothing AndAlso toonjeonJson.Length > 20 Then
                        If JsonToGrid(toonjeonJson) Then
                            runLog.AppendLine("--- Step 5.75: 저장본 불러와 덮어씀 (" & toonjeonJson.Length & "자, " & toonjeonSrc & ") ---")
                        End If
                    End If
                Catch ex2 As Exception
                    Debug.WriteLine("저장본 불러오기 실패(기본시간표 그대로): " & ex2.Message)
                End Try
            Else
                runLog.AppendLine("--- Step 5.75: 건너뜀 — 전체정렬은 정본 기본시간표로만 짠다 ---")
            End If

            ' These run after any restore, so events, 비교과 cells, hour totals and styles follow the
            ' final grid. isDirty then marks the result as unsaved.
            LoadEventsFromDb()
            Apply비교과Cells(sheet)
            UpdateHoursSummary()
            ApplyCellStyles()
            isDirty = True
            ' Only a single-semester view calls ApplySemesterFilter. The yearly view keeps the
            ' rows made visible in Step 1.
            If hakki <> "연간" Then ApplySemesterFilter()
            SpreadView.Refresh()

            runLog.AppendLine("--- 결과 샘플 (첫 5주) ---")
            ' Samples rows 2 to 6: week, period and count, then one run of data-column text with .
            ' for each empty cell, then the 비고 text.
            Dim sampleEnd = Math.Min(6, sheet.RowCount - 1)
            For rr = 2 To sampleEnd
                Dim msg As New System.Text.StringBuilder()
                msg.Append($"row{rr}: ")
                For cc = 0 To Math.Min(COL_BIGO, sheet.ColumnCount - 1)
                    Dim cellText = SafeGetText(sheet, rr, cc)
                    If cc = 0 Then
                        msg.Append($"주={cellText} ")
                    ElseIf cc = 1 Then
                        msg.Append($"기간={cellText} ")
                    ElseIf cc = 2 Then
                        msg.Append($"횟수={cellText} ")
                    ElseIf cc >= COL_MON AndAlso cc < COL_BIGO Then
                        msg.Append(If(cellText = "", ".", cellText))
                    ElseIf cc = COL_BIGO Then
                        msg.Append($" 비고={cellText}")
                    End If
                Next
                runLog.AppendLine(msg.ToString())
            Next

            ' The footer shows the completion time, grade, class and semester, plus the
            ' missing-2학기 warning when _2학기없음안내 was set in Step 4.
            footerLabel.Text = $"  전체정렬 완료  |  {DateTime.Now:HH:mm:ss}  |  {selectedGrade}학년 {selectedBan}반 {hakki}" & If(_2학기없음안내, "  ·  ⚠ 2학기 기본시간표가 없습니다 — 전담 기본시간표에서 2학기를 짜 주세요", "")
            ' 전체정렬 직후 비교과 배지/목록 갱신
            Try : J배지갱신Async() : Catch : End Try
            runLog.AppendLine()
            runLog.AppendLine("=== 전체정렬 정상 완료 ===")
            ' The count shown is restoredFromSaved from the placement loop, so it does not reflect
            ' anything JsonToGrid later overwrote.
            If showConfirm Then EduMsg.Show($"전체정렬 완료 — 배치 {restoredFromSaved}칸.", "전체정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' An unhandled exception ends the run at the step where it happened. Changes already
            ' made to the sheet stay, and the error box appears only when showConfirm is set.
            runLog.AppendLine()
            runLog.AppendLine("=== 오류 발생 ===")
            runLog.AppendLine($"Message: {ex.Message}")
            runLog.AppendLine($"StackTrace: {ex.StackTrace}")
            If showConfirm Then EduMsg.Show("전체정렬 오류: " & ex.Message & vbCrLf & ex.StackTrace, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
