' Rebuilds the whole year timetable grid for the current grade, class and term view, then fills
' every period cell that is still free. The steps run in this order: back up hand-written remarks,
' reload the sheet file, and clear and re-date the rows. Next it marks holidays and events, loads
' the default weekly timetable(s) from the database, places fixed-time cells, and copies subjects
' into the remaining cells week by week and day by day. A chain of post-passes (remarks, overlays,
' cleanup) then runs, followed by styling. A diagnostic log is built in sortLog throughout.
' Begin연간구축 and End연간구축 bracket the rebuild, and conflict resolution and saving happen only after
' that bracket closes and only when showConfirm is True.
Imports DevExpress.Utils
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Forms

    Partial Public Class YearTimetableForm
        Inherits EduXtraForm


        ''' <summary>
        ''' showConfirm True gives the interactive run: result or error dialogs, event/fixed-time
        ''' conflict resolution and an automatic save. False skips all three and only rebuilds the
        ''' grid.
        ''' </summary>
        Private Sub RunFullSort(Optional ByVal showConfirm As Boolean = True)
            ' Leaves before anything is cleared, so a blocked call changes neither the grid nor
            ' the caches.
            If BlockIfRestoreView() Then Return
            되살리기비우기()

            ' ★ 비고 백업 — FarPoint 날리기 전
            Dim _bigo백업 As New Dictionary(Of String, String)
            ' The remark column is wiped later with everything else, so non-blank remarks are
            ' saved here keyed by the trimmed text of column 2. Rows 0 and 1 and rows with an
            ' empty key are skipped, and a repeated key keeps the last row's remark. Any failure
            ' is swallowed, which only leaves fewer entries to restore.
            Try
                If Spread.Sheets.Count > 0 AndAlso Not Spread.ActiveSheet Is Nothing Then
                    Dim sv = Spread.ActiveSheet
                    ' Guards against a sheet too narrow to have a remark column.
                    If Me.COL_BIGO < sv.ColumnCount Then
                        For br = 2 To sv.RowCount - 1
                            Dim pe As String = SafeGetText(sv, br, 2).Trim
                            If pe = "" Then Continue For
                            Dim bg As String = SafeGetText(sv, br, Me.COL_BIGO)
                            If bg.Trim <> "" Then _bigo백업(pe) = bg
                        Next
                    End If
                End If
            Catch : End Try

            ' ★ v30.4: 정렬 시작 진단 로그
            Dim sortLog As New System.Text.StringBuilder()
            sortLog.AppendLine("=== 전체정렬 진단 ===")
            sortLog.AppendLine($"시각: {Date.Now:yyyy-MM-dd HH:mm:ss}")
            sortLog.AppendLine($"학년: {Me.thak}, 반: {Me.tban}, 보기학기: {Me.hakki}")
            sortLog.AppendLine($"DbPath: {EasyEduDb.DbPath}")

            ' Reset to Default in the Finally block near the end, including on the early Return
            ' and on exceptions inside the Try.
            Cursor = Cursors.WaitCursor
            eventFixedConflicts.Clear()               ' ★ 전체정렬 새 세션 — 이전 실행 행사 충돌 누적본 정리

            ' ★ v31.13: 전체정렬 시작 시점에 전담칸 캐시 리셋.
            전담칸캐시비우기()

            ' Paired with End연간구축 in the Finally block, so the bracket is closed even when the
            ' method returns early or an exception is caught.
            Begin연간구축()
            Try
                Dim basePath = GetBasePath()
                ' ★ v23: .ss9만 사용
                Dim ss9Path = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "연간시간표.ss9")
                ' The sheet is reloaded only if the file exists, and a failed Open is swallowed,
                ' so the rebuild then continues on whatever the sheet already held.
                If System.IO.File.Exists(ss9Path) Then
                    Try
                        Spread.Open(ss9Path)
                    Catch
                    End Try
                    ApplyGridDisplayTweaks()
                End If

                Dim sheet = Spread.ActiveSheet
                ' Return inside the Try still runs the Finally block but skips everything after
                ' End Try, including conflict resolution, saving and the dual-view push.
                If sheet Is Nothing Then sortLog.AppendLine("오류: ActiveSheet가 Nothing") : Return
                sortLog.AppendLine($"그리드: {sheet.RowCount}행 x {sheet.ColumnCount}열")

                sortLog.AppendLine($"FrozenRow={sheet.FrozenRowCount} FrozenCol={sheet.FrozenColumnCount}")
                sortLog.AppendLine($"COL: MON={COL_MON} TUE={COL_TUE} WED={COL_WED} THU={COL_THU} FRI={COL_FRI} BIGO={COL_BIGO}")
                sortLog.AppendLine()

                ' Called before the clearing loop so the Step 0 log shows the date columns as
                ' loaded. It is called again after clearing, because the loop blanks columns 0
                ' through COL_BIGO, dates included.
                PopulateWeeklyDates(sheet)

                ' ============================================================
                '  Step 0. 기간/주차 원본 확인 (13주 이후 반복 원인 추적)
                ' ============================================================
                sortLog.AppendLine("--- Step 0: 기간/주차 원본 확인 ---")
                ' Logs at most rows 2 to 6, with columns 0–2 and any non-empty value in columns
                ' 3–7.
                For iR = 2 To Math.Min(6, sheet.RowCount - 1)
                    Dim wk = SafeGetText(sheet, iR, 0)
                    Dim per = SafeGetText(sheet, iR, 1)
                    Dim cnt = SafeGetText(sheet, iR, 2)
                    Dim rowInfo = $"row{iR}: 주={wk} 기간={per} 횟수={cnt}"
                    For iD = 3 To 7
                        Dim dv = SafeGetText(sheet, iR, iD)
                        If dv <> "" Then rowInfo &= $" [{iD}]={dv}"
                    Next
                    sortLog.AppendLine(rowInfo)
                Next
                sortLog.AppendLine()

                ' ============================================================
                '  기존 행 정리: 행 수 보정 + 행 가시성 + 셀 값/Tag/Locked 초기화
                ' ============================================================
                Dim rowCountNeed As Integer = If(hakki = "연간", 60, 45)
                If sheet.RowCount < (2 + rowCountNeed) Then
                    sheet.RowCount = 2 + rowCountNeed
                End If
                ' Every data row is made visible at height 30 and cleared of value, Tag and Locked
                ' from column 0 through COL_BIGO inclusive. This is why the remark backup above is
                ' needed, and why heights are recomputed from remarks at the end.
                For vr = 2 To sheet.RowCount - 1
                    sheet.Rows(vr).Visible = True
                    sheet.Rows(vr).Height = 30
                    For ci = 0 To Math.Min(Me.COL_BIGO, sheet.ColumnCount - 1)
                        sheet.Cells(vr, ci).Value = Nothing
                        sheet.Cells(vr, ci).Tag = Nothing
                        sheet.Cells(vr, ci).Locked = False
                    Next
                Next

                ' 초기화 뒤 날짜/주차 다시 채움
                PopulateWeeklyDates(sheet)

                sortLog.AppendLine("--- Step 1: 전체 초기화 + 날짜 재생성 ---")
                sortLog.AppendLine($"그리드: {sheet.RowCount}행 x {sheet.ColumnCount}열")
                sortLog.AppendLine($"기간[row{2}]: '{SafeGetText(sheet, 2, 2)}'")
                sortLog.AppendLine()

                ' ============================================================
                '  Step 2. 공휴일/행사 마킹
                ' ============================================================
                Dim holCount As Integer = 0, schCount As Integer = 0, yrSchCount As Integer = 0
                ' This first marking pass mainly supplies the counts for the log. Step 4.5 clears
                ' all Tags in columns 8–97 afterwards, so the marking is applied a second time
                ' before fixed times are placed.
                ApplyHolidaysAndEventsToDataCells(sheet, holCount, schCount, yrSchCount)
                sortLog.AppendLine($"--- Step 2: 공휴일/행사 마킹 ---")
                sortLog.AppendLine($"DB 공휴일: {holCount}건")
                sortLog.AppendLine($"DB 학교행사: (제거됨, 학년행사만 표시)")
                sortLog.AppendLine($"DB 학년행사: {yrSchCount}건")

                ' ★★ v28.22: "휴" 셀 확인. 주차(행) 순서대로 훑어서 첫 번째만 표시
                Dim firstHyuFound As Boolean = False
                ' Scans rows top to bottom over columns 8–67 and logs only the first "휴" cell
                ' found, exiting both loops once it is hit.
                For iR = 2 To sheet.RowCount - 1
                    If firstHyuFound Then Exit For
                    For ci = 8 To 67
                        If SafeGetText(sheet, iR, ci) = "휴" Then
                            sortLog.AppendLine($"첫 '휴' 위치: row={iR}, col={ci}, 기간={SafeGetText(sheet, iR, 1)}")
                            firstHyuFound = True
                            Exit For
                        End If
                    Next
                Next
                If Not firstHyuFound Then
                    sortLog.AppendLine("'휴' 셀 없음")
                End If
                sortLog.AppendLine()

                ' ============================================================
                '  Step 3. 기본시간표 로드 (현재 학기 + 2학기 따로)
                ' ============================================================
                Dim weekTable(9, 4) As String       ' [period, day]  (1학기용)
                Dim weekTable2(9, 4) As String      ' [period, day]  (2학기용)
                Dim defaultSource As String = "없음"
                Dim defaultSource2 As String = "없음"
                Dim dayMap As New Dictionary(Of String, Integer) From {{"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}}
                Dim defaultDetail As String = ""
                ' 연간 loads "1학기" into weekTable; any other view loads its own term name.
                Dim semYear As String = If(hakki = "연간", "1학기", hakki)
                Try
                    ' 1학기 (현재 학기 or 연간→1학기)
                    Dim dtDef = EasyEduDb.Get기본시간표(thak, tban, semYear, AppSettings.gYear)
                    ' An empty or missing "2학기" result falls back to the "1학기" rows, so a 2학기 view
                    ' is never left blank just because its own table is empty.
                    If (dtDef Is Nothing OrElse dtDef.Rows.Count = 0) AndAlso semYear = "2학기" Then
                        dtDef = EasyEduDb.Get기본시간표(thak, tban, "1학기", AppSettings.gYear)
                    End If
                    If dtDef IsNot Nothing AndAlso dtDef.Rows.Count > 0 Then
                        For Each row As DataRow In dtDef.Rows
                            Dim dayStr As String = row("요일").ToString.Trim
                            Dim period As Integer = 0
                            Integer.TryParse(row("교시").ToString, period)
                            Dim subj As String = row("과목명").ToString.Trim
                            ' Rows are kept only for 월–금 and periods 1–10, and an unparsable
                            ' period stays 0 and is dropped. Example: 화, 3 lands in weekTable(2,
                            ' 1). A later row with the same day and period overwrites an earlier
                            ' one.
                            If dayMap.ContainsKey(dayStr) AndAlso period >= 1 AndAlso period <= 10 Then
                                weekTable(period - 1, dayMap(dayStr)) = subj
                            End If
                        Next
                        defaultSource = $"DB({dtDef.Rows.Count}건)"
                    Else
                        ' Set only when nothing was loaded, so the log can tell a Nothing result
                        ' from zero rows.
                        defaultDetail = $"DB조회결과: {If(dtDef Is Nothing, "Nothing", dtDef.Rows.Count & "건")}"
                    End If
                Catch dbEx As Exception
                    defaultDetail = $"DB오류: {dbEx.Message}"
                End Try
                ' 2학기 (연간이면 별도 로드)
                If hakki = "연간" Then
                    Try
                        Dim dtDef2 = EasyEduDb.Get기본시간표(thak, tban, "2학기", AppSettings.gYear)
                        If dtDef2 IsNot Nothing AndAlso dtDef2.Rows.Count > 0 Then
                            For Each row As DataRow In dtDef2.Rows
                                Dim dayStr As String = row("요일").ToString.Trim
                                Dim period As Integer = 0
                                Integer.TryParse(row("교시").ToString, period)
                                Dim subj As String = row("과목명").ToString.Trim
                                If dayMap.ContainsKey(dayStr) AndAlso period >= 1 AndAlso period <= 10 Then
                                    weekTable2(period - 1, dayMap(dayStr)) = subj
                                End If
                            Next
                            defaultSource2 = $"DB({dtDef2.Rows.Count}건)"
                        End If
                    Catch : End Try
                    ' 2학기 DB 없으면 1학기 복사
                    If defaultSource2 = "없음" Then
                        For pp = 0 To 9
                            For dd = 0 To 4
                                weekTable2(pp, dd) = weekTable(pp, dd)
                            Next
                        Next
                        defaultSource2 = "1학기 복사"
                    End If
                End If

                sortLog.AppendLine("--- Step 4: 기본시간표 로드 ---")
                sortLog.AppendLine($"1학기 소스: {defaultSource}")
                If hakki = "연간" Then sortLog.AppendLine($"2학기 소스: {defaultSource2}")
                If defaultDetail <> "" Then sortLog.AppendLine($"DB상세: {defaultDetail}")
                ' 과목 세부 로그
                Dim dayNames() As String = {"월", "화", "수", "목", "금"}
                ' Logs the 1학기 table only, one line per weekday with each full name and its short
                ' form.
                For dd = 0 To 4
                    Dim lineDay As String = dayNames(dd) & ": "
                    For pp = 0 To 9
                        Dim subjFull As String = If(weekTable(pp, dd), "")
                        Dim subjShort As String = SubjectToShort(subjFull)
                        lineDay &= $"{subjFull}({subjShort}) "
                    Next
                    sortLog.AppendLine(lineDay)
                Next
                sortLog.AppendLine()


                ' ============================================================
                '  Step 4.5. 교과 칸 Tag 초기화
                ' ============================================================
                For tagR As Integer = 2 To sheet.RowCount - 1
                    For ci = 8 To 97
                        Try : sheet.Cells(tagR, ci).Tag = Nothing : Catch : End Try
                    Next
                Next
                ' ============================================================
                '  Step 4-5. ★★★ v28.9: 공휴일/행사 마킹을 고정시간/배치 전에
                ' ============================================================
                ApplyHolidaysAndEventsToDataCells(sheet, holCount, schCount, yrSchCount)

                ' ★ v30.19: 기간 밖 요일(방학 구간) 표시
                MarkOutOfSemesterDaysAsVacation()

                ' ============================================================
                '  Step 4.7. ★★★ v28.11: 고정시간 셀 배치
                ' ============================================================
                Dim preFixedCnt As Integer = 0
                Dim preSubjFixedCnt As Integer = 0
                Dim endRowRef As Integer = sheet.RowCount - 1
                Try
                    preFixedCnt = ApplyFixedTimeFromDb(sheet, endRowRef, dayCols)
                Catch : End Try
                Try
                    preSubjFixedCnt = ApplySubjectFixedTimeFromDb(sheet, endRowRef, dayCols)
                Catch : End Try
                sortLog.AppendLine($"--- Step 4.7: 고정시간 {preFixedCnt + preSubjFixedCnt}셀 배치 ---")

                ' ============================================================
                '  Step 5. 과목 배치 (빈 칸에만)
                ' ============================================================
                Dim weekGridCount = 0
                Dim placedCount As Integer = 0
                Dim skippedCount As Integer = 0

                ' Stops before the last sheet row, which this loop never fills.
                Dim r As Integer = 2
                While r < sheet.RowCount - 1
                    ' ★ v28.28: 구분행(학기구분) + 합계행 통과
                    Dim sepCheckR = If(sheet.Cells(r, 0).Tag, "").ToString
                    ' Separator and summary rows are identified only by their Tag in column 0 (or
                    ' column 2 for summary), not by their text.
                    If sepCheckR = "sem2_separator" OrElse sepCheckR = "summary" Then
                        r += 1
                        Continue While
                    End If
                    Dim colBTag = If(sheet.Cells(r, 2).Tag, "").ToString
                    If colBTag = "summary" Then
                        r += 1 : Continue While
                    End If
                    Dim wk = SafeGetText(sheet, r, 0)
                    Dim per = SafeGetText(sheet, r, 1)
                    Dim cnt = SafeGetText(sheet, r, 2)
                    ' A row blank in columns 0–2 is treated as a gap only if one of the next five
                    ' rows is a separator, a summary or has text there. Otherwise it marks the end
                    ' of the data. Example: if rows 40–45 are all blank and untagged, the loop
                    ' exits at row 40.
                    If String.IsNullOrEmpty(wk) AndAlso String.IsNullOrEmpty(per) AndAlso String.IsNullOrEmpty(cnt) Then
                        Dim sepFound As Boolean = False
                        For nr = r + 1 To Math.Min(r + 5, sheet.RowCount - 1)
                            Dim nrTag = If(sheet.Cells(nr, 0).Tag, "").ToString
                            If nrTag = "sem2_separator" OrElse nrTag = "summary" Then sepFound = True : Exit For
                            Dim nrWk = SafeGetText(sheet, nr, 0)
                            Dim nrPer = SafeGetText(sheet, nr, 1)
                            Dim nrCnt = SafeGetText(sheet, nr, 2)
                            If nrWk <> "" OrElse nrPer <> "" OrElse nrCnt <> "" Then sepFound = True : Exit For
                        Next
                        If Not sepFound Then Exit While
                        r += 1
                        Continue While
                    End If

                    weekGridCount += 1

                    ' 기간 파싱
                    Dim weekStart As Date = Date.MinValue
                    ' The week's Monday is derived from the first half of column 2's range.
                    ' Example: "2.10~2.14" yields month 2 and day 10. That month is 2 or less, so
                    ' the year is gYear + 1, and the date is then stepped back day by day to that
                    ' week's Monday.
                    If cnt.Contains("~") OrElse cnt.Contains("-") Then
                        Dim sep = If(cnt.Contains("~"), "~"c, "-"c)
                        Dim pts = cnt.Split(sep)
                        If pts.Length = 2 Then
                            Dim nd = NormalizeDate(pts(0).Trim)
                            If nd.Contains(".") Then
                                Dim dp = nd.Split("."c)
                                Dim mo As Integer = 0, dd As Integer = 0
                                If Integer.TryParse(dp(0), mo) AndAlso Integer.TryParse(dp(1), dd) Then
                                    Dim yr = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), Date.Now.Year)
                                    If mo <= 2 Then yr += 1
                                    ' An impossible month/day leaves weekStart at Date.MinValue.
                                    ' That value is itself a Monday, so the loop below does not
                                    ' run and the row is treated as undated.
                                    Try : weekStart = New Date(yr, mo, dd) : Catch : End Try
                                    Do Until weekStart.DayOfWeek = DayOfWeek.Monday
                                        weekStart = weekStart.AddDays(-1)
                                    Loop
                                End If
                            End If
                        End If
                    End If

                    ' 학기 구간 결정
                    Dim semStartDate As Date = Date.MinValue
                    Dim semEndDate As Date = Date.MinValue
                    Dim yr1Start As Date = Date.MinValue
                    Dim yr1End As Date = Date.MinValue
                    Dim yr2Start As Date = Date.MinValue
                    Dim yr2End As Date = Date.MinValue
                    ' 학사일정 is re-read from the database for every week row, so each row sees the
                    ' same boundaries.
                    Dim gradeLine As String = 학사일정계산기.학년끝항목(thak)
                    Dim _gradeMark As Date = Date.MinValue
                    Dim _winterMark As Date = Date.MinValue
                    Try
                        Dim dtSched = EasyEduDb.Get학사일정(thak)
                        If dtSched IsNot Nothing Then
                            For Each row As DataRow In dtSched.Rows
                                Dim item As String = row("항목명").ToString.Trim
                                Dim dt As Date
                                If Date.TryParse(row("날짜").ToString, dt) Then
                                    ' The earliest 시업식/입학식 date becomes yr1Start.
                                    If item = "시업식" OrElse item = "입학식" Then
                                        If yr1Start = Date.MinValue OrElse dt < yr1Start Then yr1Start = dt
                                    End If
                                    ' 여름방학식 always wins, while 1학기종료일 is used only if no end date
                                    ' is set yet, so 여름방학식 takes precedence whatever the row
                                    ' order.
                                    If item = "여름방학식" Then
                                        yr1End = dt
                                    ElseIf item = "1학기종료일" AndAlso yr1End = Date.MinValue Then
                                        yr1End = dt
                                    End If
                                    If item = "2학기시작일" OrElse item = "여름개학식" Then
                                        If yr2Start = Date.MinValue OrElse dt < yr2Start Then yr2Start = dt
                                    End If
                                    ' The grade-specific item takes precedence over 겨울방학식 for the
                                    ' end of 2학기, as the line after the loop shows.
                                    If item = gradeLine Then
                                        _gradeMark = dt
                                    ElseIf item = "겨울방학식" Then
                                        _winterMark = dt
                                    End If
                                End If
                            Next
                        End If
                    Catch : End Try
                    yr2End = If(_gradeMark <> Date.MinValue, _gradeMark, _winterMark)
                    Dim defYear As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), Date.Now.Year)
                    ' Any boundary the schedule lacks gets a fixed month/day in defYear. The 2학기
                    ' end uses the following year.
                    If yr1Start = Date.MinValue Then yr1Start = New Date(defYear, 3, 3)
                    If yr1End = Date.MinValue Then yr1End = New Date(defYear, 7, 23)
                    If yr2Start = Date.MinValue Then yr2Start = New Date(defYear, 8, 18)
                    If yr2End = Date.MinValue Then yr2End = New Date(defYear + 1, 2, 12)
                    ' This is a row-level first choice based on the week's Monday. In 연간 view the
                    ' day loop recomputes it per date, so a week that straddles yr2Start is split
                    ' correctly.
                    If hakki = "연간" Then
                        If weekStart <> Date.MinValue AndAlso weekStart >= yr2Start Then
                            semStartDate = yr2Start : semEndDate = yr2End
                        Else
                            semStartDate = yr1Start : semEndDate = yr1End
                        End If
                    ElseIf hakki = "1학기" Then
                        semStartDate = yr1Start : semEndDate = yr1End
                    Else
                        semStartDate = yr2Start : semEndDate = yr2End
                    End If

                    ' 요일 루프
                    For iDay As Integer = 0 To 4
                        Dim dayColIdx As Integer = dayCols(iDay)
                        If dayColIdx >= sheet.ColumnCount Then Continue For
                        Dim figDate As Date = Date.MinValue
                        If weekStart <> Date.MinValue Then figDate = weekStart.AddDays(iDay)
                        ' 연간: 요일별 날짜 기반 학기 경계
                        If hakki = "연간" AndAlso figDate <> Date.MinValue Then
                            If figDate >= yr2Start Then
                                semStartDate = yr2Start : semEndDate = yr2End
                            Else
                                semStartDate = yr1Start : semEndDate = yr1End
                            End If
                        End If
                        ' Days outside the term range are skipped without counting as skipped
                        ' cells. Days with no parsed date are never filtered out here.
                        If figDate <> Date.MinValue AndAlso (figDate < semStartDate OrElse figDate > semEndDate) Then Continue For

                        ' ★★★ v24.3: 교시별 교과 배치 ★★★
                        For iPy As Integer = 0 To 9
                            ' Each weekday owns ten consecutive period columns starting at
                            ' dayCols(iDay). Anything at or beyond COL_BIGO or the sheet width is
                            ' ignored.
                            Dim pyCol = dayColIdx + iPy
                            If pyCol >= sheet.ColumnCount OrElse pyCol >= Me.COL_BIGO Then Continue For

                            ' ★v29.27: 통합 필터 — 빈 칸만 배치
                            If 교과들어갈수없나(sheet, r, pyCol) Then
                                skippedCount += 1 : Continue For
                            End If

                            Dim cellVal = SafeGetText(sheet, r, pyCol)
                            If cellVal = "휴" OrElse cellVal = "행" OrElse cellVal = "대" Then
                                skippedCount += 1 : Continue For
                            End If

                            ' 연간: 2학기 시작일 이후 날짜면 2학기 시간표 사용
                            Dim weekTableToUse As String(,) = If(
                                hakki = "연간" AndAlso figDate <> Date.MinValue AndAlso figDate >= yr2Start,
                                weekTable2, weekTable)
                            Dim prevSubjFull As String = If(weekTableToUse(iPy, iDay), "")
                            If prevSubjFull <> "" Then
                                Dim subjShort As String = SubjectToShort(prevSubjFull)
                                If subjShort = "" AndAlso prevSubjFull.Length > 0 Then
                                    ' SubjectTable에 없는 특수 표기(창의적 체험활동 등) → 첫 글자
                                    subjShort = prevSubjFull.Substring(0, 1)
                                End If
                                ' An empty table entry places nothing and is counted neither as
                                ' placed nor as skipped.
                                If subjShort <> "" Then
                                    sheet.Cells(r, pyCol).Value = subjShort
                                    ' The font is reset on every placed cell, so styling from the
                                    ' loaded file does not carry into the placed subject.
                                    sheet.Cells(r, pyCol).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Regular)
                                    placedCount += 1
                                End If
                            End If
                        Next  ' iPy
                    Next  ' iDay
                    r += 1
                End While  ' row
                endRowRef = r - 1

                sortLog.AppendLine("--- Step 5: 배치 ---")
                sortLog.AppendLine($"배치: {placedCount}셀, 건너뜀: {skippedCount}셀, 주: {weekGridCount}개")
                sortLog.AppendLine()

                ' ★★★ v29.9: 입학초기 적응 — Step 5 과목 배치 후 실행
                If thak = 1 AndAlso (hakki = "1학기" OrElse hakki = "연간") Then
                    Apply입학초기(sheet)
                    sortLog.AppendLine("--- Step 5.2: 입학초기적응(우리들) 배치 ---")
                End If

                ' ★★ v30.7: 통→바/슬/즐 다시 깔기 (1·2학년)
                If thak <= 2 Then
                    Try
                        Force통다시깔기()
                        sortLog.AppendLine("--- Step 5.25: 통→바/슬/즐 다시 깔기 ---")
                        sortLog.AppendLine(_통마지막로그)              ' 안에서 점검해서 모아둔 로그 붙임
                    Catch
                    End Try
                End If

                ' ★ Step 6: 비고채우기
                Try : 비고채우기(False, True) : Catch : End Try

                ' ★★★ v30.63.7: 손으로 고친 비고 되살림 — 정렬 전 백업한 값을 빈 비고 칸에 도로 채움 ★★★
                Try
                    ' Restores by column-2 text, so a row whose text changed in the rebuild gets
                    ' nothing back. Each restored key is added to _bigoSavedPeriods. Example: with
                    ' 10 backed-up rows of which 7 come back blank, the log reads 7/10.
                    If _bigo백업.Count > 0 Then
                        Dim bp As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                        Dim bigo되살림 As Integer = 0
                        For br3 = 2 To bp.RowCount - 1
                            Dim pe3 As String = SafeGetText(bp, br3, 2).Trim
                            If pe3 = "" Then Continue For
                            If _bigo백업.ContainsKey(pe3) Then
                                Dim nowB As String = SafeGetText(bp, br3, Me.COL_BIGO).Trim
                                If nowB = "" Then
                                    bp.Cells(br3, Me.COL_BIGO).Value = _bigo백업(pe3)
                                    _bigoSavedPeriods.Add(pe3)
                                    bigo되살림 += 1
                                End If
                            End If
                        Next
                        sortLog.AppendLine($"[Step 5.85] 손으로 고친 비고 되살림: {bigo되살림}/{_bigo백업.Count}줄")
                    End If
                Catch : End Try

                ' ★★★ v30.63.7: 창체 표기 맞춤 ★★★
                Try
                    ' The 창체 pass runs before the 전담 overlay. That overlay's log line is written
                    ' even if Apply전담Cells throws.
                    Dim cy0 As Integer = Apply창체모드ToGrid(sheet)
                    sortLog.AppendLine($"--- Step 5.85: 창체 표기 맞춤 {cy0}칸 ---")
                Catch
                End Try

                ' ★★★ v30.63: 전담칸 다시 깔기 ★★★
                Try
                    Apply전담Cells(sheet)
                Catch : End Try
                sortLog.AppendLine("--- Step 5.9: 전담 오버레이(085 저장분) 재적용 ---")

                ' ★★★ v30.55: Step 5.95 유령 글자 청소 ★★★
                Try
                    ' When any cell was cleared, the list of cleared cells is logged and the
                    ' affected content is laid down again: by Force통다시깔기 for grades 1–2, otherwise
                    ' by 안내띠갱신.
                    Dim _유령cnt As Integer = 유령글자청소(sheet)
                    sortLog.AppendLine($"--- Step 5.95: 유령 글자 청소 {_유령cnt}칸 ---")
                    If _유령cnt > 0 Then
                        ' ★★★ v34.45: 어느 셀이 이상했는지 보이게 ★★★
                        For Each m As String In _유령청소내역
                            sortLog.AppendLine("    " & m)
                        Next
                        '   v40.8 — 지워진 칸 도로 깔기. 1·2학년은 통 재깔기, 그 외는 안내 띠 갱신.
                        If thak <= 2 Then Force통다시깔기() Else 안내띠갱신()
                    End If
                Catch : End Try

                ' ★★★ v40.14: 학 모으기 (모으기만 — 심기는 AI 시수맞춤 때) ★★★
                Try
                    ' Collects cells only, with a returned count for the log.
                    Dim _학모으기cnt As Integer = Step학모으기(sheet)
                    sortLog.AppendLine($"--- Step 5.97: 학 모으기 {_학모으기cnt}칸(모으기만 — 심기는 AI 시수맞춤 때) ---")
                Catch : End Try

                ' ★★★ v40.25: 점유 지도 요약 ★★★
                sortLog.AppendLine("--- 점유 지도: " & 점유.요약() & " ---")
                ' The occupancy summary and dump reflect the grid after every placement and
                ' cleanup pass above.
                Dump점유("전체정렬")

                ' 시수 집계 + 셀서식
                UpdateHoursSummary(False)
                ApplyCellStyles()

                ' 주간 시수 열 표시
                Try
                    ' With the hours option off, columns from COL_WEEKLY_START up to 88 (capped at
                    ' the sheet width) are hidden directly.
                    If chkShowHours.Checked Then
                        ApplyWeeklyColumnVisibility()
                    Else
                        Dim hv As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                        For wc = COL_WEEKLY_START To Math.Min(88, hv.ColumnCount - 1)
                            hv.Columns(wc).Visible = False
                        Next
                    End If
                Catch : End Try
                Try : ApplyPeriodVisibility() : Catch : End Try
                Try : PositionToolPanel() : Catch : End Try
                ' Slim mode is re-entered so an active dual-slim layout survives the rebuild.
                If dualSlimActive Then
                    Try : EnterSlimMode() : Catch : End Try
                End If
                Try
                    ' Multi-range, cell-level selection is set again at the end of every rebuild.
                    Spread.ActiveSheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
                    Spread.ActiveSheet.SelectionUnit = FarPoint.Win.Spread.Model.SelectionUnit.Cell
                Catch : End Try

                ' The grid is marked changed even when showConfirm is False and nothing is saved
                ' here.
                isDirty = True

                ' ★★★ v28.9: 행 높이 갱신 → 화면 갱신
                AdjustRowHeightsByBigo(sheet)

                Spread.Refresh()

                ' ★ 진단: 결과 샘플 (첫 5주)
                sortLog.AppendLine("--- 결과 샘플 (첫 5주) ---")
                ' Empty period cells appear as "." so the sample shows each row's layout in
                ' columns 8 up to COL_BIGO.
                For rr = 2 To Math.Min(6, sheet.RowCount - 1)
                    Dim line As New System.Text.StringBuilder()
                    line.Append($"row{rr}: ")
                    For cc = 0 To Math.Min(Me.COL_BIGO, sheet.ColumnCount - 1)
                        Dim v = SafeGetText(sheet, rr, cc)
                        If cc = 0 Then
                            line.Append($"주={v} ")
                        ElseIf cc = 1 Then
                            line.Append($"기간={v} ")
                        ElseIf cc = 2 Then
                            line.Append($"횟수={v} ")
                        ElseIf cc >= 8 AndAlso cc < Me.COL_BIGO Then
                            line.Append(If(v = "", ".", v))
                        ElseIf cc = Me.COL_BIGO Then
                            line.Append($" 비고={v}")
                        End If
                    Next
                    sortLog.AppendLine(line.ToString())
                Next

                ' ▶ 작은 완료 표시 — 어느 학년·반·학기인지 한눈에
                footerLabel.Text = $"  전체정렬 완료  |  {DateTime.Now:HH:mm:ss}  |  {thak}학년 {tban}반 {hakki}"

                sortLog.AppendLine()
                sortLog.AppendLine("=== 전체정렬 정상 완료 ===")

                ' The dialog reports only the Step 5 placement count, not fixed or overlay cells.
                If showConfirm Then
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show($"전체정렬 완료 — 배치 {placedCount}칸.", "전체정렬",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

            Catch ex As Exception
                sortLog.AppendLine()
                sortLog.AppendLine($"=== 오류 발생 ===")
                sortLog.AppendLine($"Message: {ex.Message}")
                sortLog.AppendLine($"StackTrace: {ex.StackTrace}")
                If showConfirm Then
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show($"전체정렬 오류: {ex.Message}{vbCrLf}{ex.StackTrace}",
                        "오류",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
            Finally
                ' Runs on success, on a caught exception and on the early Return alike.
                Cursor = Cursors.Default
                End연간구축()
            End Try

            ' ★★★ v31.82: 행사 고정 충돌 정리는 Begin~End 밖에서 ★★★
            If showConfirm Then ResolveEventFixedConflicts()

            ' 전체정렬 완료 후 자동 저장 (숫자 반영)
            '   데이터조정에서 호출되는 경우(showConfirm=False)는 건너뜀
            If showConfirm Then
                ' Totals are recomputed right before saving so the saved figures match the grid
                ' after conflict resolution. A save failure only shows a warning, and even that
                ' dialog is wrapped so it cannot throw.
                Try
                    UpdateHoursSummary(False)   ' ★ v30.26: 누적 시수 재계산 후 저장
                    SaveData()
                Catch ex8 As Exception
                    Try : DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("정렬은 됐지만 저장에 실패했습니다 — [저장]을 다시 눌러 주세요." & vbCrLf & ex8.Message, "저장 실패", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Catch : End Try
                End Try
            End If

            ' ★★★ v28.3: 교육과정 듀얼 모드면 연동 화면도 동기화
            If dualMode = DualKind.Curriculum Then
                Try
                    PushDualLiveNow()
                Catch
                End Try
            End If
        End Sub

    End Class

End Namespace
