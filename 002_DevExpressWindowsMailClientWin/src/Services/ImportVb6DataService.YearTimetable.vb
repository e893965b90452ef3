' Reads per-class yearly timetables and fixed-period sheets from spreadsheet .dat/.ss7 files and
' writes them into the SQLite database through EasyEduDb. Both routines walk grades 1 to 6, then
' each class folder from GetClassFolders, then both semesters. Each file is loaded with
' LoadSpreadFile and its cells are read with SafeGet. Every file is handled inside its own Try, so
' one bad file adds to failCount and the loop moves on, while each successful save adds to
' successCount. Both routines share the class-level tyear, basePath and counters, and the yearly
' import also records the 바슬즐 split mode in settings and in AppSettings.
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread
Imports System.Data.SQLite
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions

Namespace Services

    ' ═══════════════════════════════════════════════════════════════
    '  ImportVb6DataService  –  VB6 .dat 파일 → SQLite 가져오기
    ' ═══════════════════════════════════════════════════════════════
    Partial Public Class ImportVb6DataService

        ' ─────────────────────── 열 상수 ───────────────────────


#Region "연간시간표"

        ''' <summary>
        ''' Builds one DataTable per class and semester, keyed by week, day and period, then
        ''' replaces that class's stored yearly timetable. Missing files are skipped silently. Files
        ''' that load but yield no rows are listed in emptyFiles instead of being counted as a
        ''' success or a failure.
        ''' </summary>
        Private Sub Import연간시간표()
            Log("── 연간시간표 가져오기 ──")

            For grade As Integer = 1 To 6
                Dim classInfos = GetClassFolders(grade)
                ' A grade with no class folders is logged and skipped entirely, unlike the
                ' fixed-period import, which falls back to a grade folder.
                If classInfos.Count = 0 Then
                    Log($"  {grade}학년: 반 폴더 없음")
                    Continue For
                End If

                For Each ci In classInfos
                    Dim classFolder As String = ci.Item1
                    Dim classNo As Integer = ci.Item2
                    For Each semester As Integer In {1, 2}
                        Dim hak As String = semester & "학기"
                        UpdateProgress("연간시간표", $"{grade}학년 {classNo}반 {hak}")

                        Try
                            Dim filePath As String = IO.Path.Combine(classFolder, hak & "연간시간표.dat")
                            ' Continue For here skips to the next semester, so a missing file
                            ' counts as neither a success nor a failure.
                            If Not IO.File.Exists(filePath) Then Continue For

                            Dim book = LoadSpreadFile(filePath)
                            ' A Nothing result from LoadSpreadFile counts as a failure but raises
                            ' nothing, so no error message is logged for it.
                            If book Is Nothing Then
                                failCount += 1
                                Continue For
                            End If
                            ' ★ 1,2학년 1학기 연간시간표의 (row0,col76)='바슬즐분리' → 바슬즐 분리 모드
                            If grade <= 2 AndAlso semester = 1 Then
                                ' Mode detection runs only for grade 1 and 2 first-semester files.
                                ' It has its own Try, so a failure here keeps the previous setting
                                ' and does not stop the timetable import. The per-grade key is
                                ' always written, but the year-wide key and
                                ' AppSettings.gBaSeulJeulSplit change only when this grade matches
                                ' gHaknyun or gHaknyun is zero or less. Example: with gHaknyun =
                                ' 2, the grade 1 file writes only 바슬즐분리_{tyear}_1, while the grade
                                ' 2 file writes both keys.
                                Try
                                    Dim hdr76 As String = SafeGet(book, 0, 76)
                                    ' The comparison is exact, so any other text, including the
                                    ' same word with surrounding spaces, gives integrated mode
                                    ' "0".
                                    Dim split76 As Boolean = (hdr76 = "바슬즐분리")
                                    Dim splitVal As String = If(split76, "1", "0")

                                    ' 학년별 + tyear 저장 (해당 파일이 그 학년 것이므로 확실)
                                    DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting($"바슬즐분리_{tyear}_{grade}", splitVal)

                                    ' 전역 키: 현재 학년 파일(gHaknyun과 일치) 또는 gHaknyun 미확정 시에만 기록
                                    If grade = AppSettings.gHaknyun OrElse AppSettings.gHaknyun <= 0 Then
                                        DevExpress.WindowsMailClient.Win.Data.EasyEduDb.SetSetting($"바슬즐분리_{tyear}", splitVal)
                                        AppSettings.gBaSeulJeulSplit = split76
                                    End If

                                    ' The log shows the cell as row 1, column 77 in one-based
                                    ' terms, matching the zero-based (0,76) read above.
                                    Log($"  [모드감지] {grade}학년 {classNo}반: 연간시간표.dat (r1,c77)='{hdr76}' → {If(split76, "바슬즐 분리", "통합(바슬즐)")} 모드{If(grade <> AppSettings.gHaknyun AndAlso AppSettings.gHaknyun > 0, " (학년키만)", " (전역+학년키)")}")
                                Catch exD As Exception
                                    Log($"  [모드감지] 실패(기존 설정 유지): {exD.Message}")
                                End Try
                            End If


                            Dim dt As New DataTable()
                            dt.Columns.Add("주차", GetType(Integer))
                            dt.Columns.Add("요일", GetType(String))
                            dt.Columns.Add("교시", GetType(Integer))
                            dt.Columns.Add("과목명", GetType(String))
                            Dim rowCount As Integer = 0

                            ' yearlyMap keeps one row per week|day|period key, so a later entry
                            ' for the same slot overwrites the subject instead of adding a
                            ' duplicate row.
                            Dim yearlyMap As New Dictionary(Of String, DataRow)
                            ' When this call returns entries, they are the only source of rows;
                            ' their tuple fields are used as week, day, period and subject exactly
                            ' as returned.
                            Dim assignRows = ParseYearlyAssignList(book, Nothing)
                            For Each ar In assignRows
                                Dim yKey As String = $"{ar.Item1}|{ar.Item2}|{ar.Item3}"
                                Dim dr As DataRow
                                If Not yearlyMap.TryGetValue(yKey, dr) Then
                                    dr = dt.NewRow()
                                    dr("주차") = ar.Item1 : dr("요일") = ar.Item2 : dr("교시") = ar.Item3
                                    dt.Rows.Add(dr)
                                    yearlyMap(yKey) = dr
                                End If
                                dr("과목명") = ar.Item4
                            Next
                            ' The upper bound is -1 whenever the assignment list produced entries,
                            ' so this grid scan over every sheet row runs only as a fallback.
                            For r As Integer = 0 To If(assignRows.Count > 0, -1, book.RowCount - 1)
                                Dim weekStr As String = SafeGet(book, r, 0)
                                Dim weekNo As Integer = 0
                                ' A non-numeric week cell falls back to the one-based row number,
                                ' so row index 4 becomes week 5; a parsed week of zero or less
                                ' skips the row.
                                If Not Integer.TryParse(weekStr, weekNo) Then weekNo = r + 1
                                If weekNo <= 0 Then Continue For

                                For dayIdx As Integer = 0 To 4
                                    ' Each weekday occupies an eight-column block starting at
                                    ' YearlyColOffsets(dayIdx), so period index p is read from
                                    ' column colStart + p and stored as period p + 1.
                                    Dim colStart As Integer = YearlyColOffsets(dayIdx)
                                    For p As Integer = 0 To 7
                                        Dim col As Integer = colStart + p
                                        Dim subj As String = SafeGet(book, r, col)
                                        If String.IsNullOrWhiteSpace(subj) Then Continue For
                                        ' The grid key uses the numeric day index, while the
                                        ' stored 요일 cell holds DayNames(dayIdx).
                                        Dim yKey As String = $"{weekNo}|{dayIdx}|{p}"
                                        Dim dr As DataRow
                                        If Not yearlyMap.TryGetValue(yKey, dr) Then
                                            dr = dt.NewRow()
                                            dr("주차") = weekNo : dr("요일") = DayNames(dayIdx) : dr("교시") = p + 1
                                            dt.Rows.Add(dr)
                                            yearlyMap(yKey) = dr
                                        End If
                                        ' A trimmed subject of exactly "융" is stored as "학"; every
                                        ' other value is stored as read, without trimming.
                                        dr("과목명") = If(subj.Trim() = "융", "학", subj)
                                    Next
                                Next
                            Next
                            rowCount = dt.Rows.Count

                            If rowCount > 0 Then
                                ' Saving happens only for a non-empty table, so an empty file
                                ' never wipes data already in the database.
                                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save연간시간표(grade, classNo, hak, tyear, dt)

                                ' ★ 학교 연간시간표2 삭제 (장소행사 연간시간표에서 관리)
                                Try
                                    ' After saving, the class's 연간시간표2 rows for the year are
                                    ' removed; any error from this delete is swallowed, so it
                                    ' cannot undo the success count.
                                    DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Delete연간시간표2(grade, classNo, tyear)
                                Catch
                                End Try

                                Log($"  {grade}학년 {classNo}반 {hak}: {rowCount}건")
                                successCount += 1
                            Else
                                Log($"  {grade}학년 {classNo}반 {hak}: ⚠ 파일은 있는데 내용이 비어 있습니다(원본 확인 필요)")
                                emptyFiles.Add($"{grade}학년 {classNo}반 {hak} 연간시간표")
                            End If
                        Catch ex As Exception
                            Log($"  {grade}학년 {classNo}반 {hak} 오류: {ex.Message}")
                            failCount += 1
                        End Try
                    Next
                Next
            Next
        End Sub

#End Region

#Region "고정시간"

        ''' <summary>
        ''' Imports fixed periods per class and semester. Based on the sheet content, it chooses
        ''' between dated rows and a weekday-by-period grid.
        ''' </summary>
        Private Sub Import고정시간()
            Log("── 고정시간 가져오기 ──")

            For grade As Integer = 1 To 6
                Dim classInfos = GetClassFolders(grade)
                ' When a grade has no class folders, the grade's 교육과정 folder under basePath is
                ' used as class 1, so grade-level files are still found.
                If classInfos.Count = 0 Then classInfos.Add(Tuple.Create(IO.Path.Combine(basePath, $"{grade}학년교육과정"), 1))

                For Each ci In classInfos
                    Dim classFolder As String = ci.Item1
                    Dim classNo As Integer = ci.Item2

                    For Each semester As Integer In {1, 2}
                        Dim hak As String = semester & "학기"
                        UpdateProgress("고정시간", $"{grade}학년 {classNo}반 {hak}")

                        Try
                            ' .dat 파일 경로 후보
                            Dim filePath As String = ""
                            ' Candidates are tried in order and the first existing path wins:
                            ' class folder .ss7, class folder .dat, basePath .ss7, basePath .dat,
                            ' then the grade's 교육과정내용 subfolder. A class's own file therefore
                            ' takes priority over a shared one.
                            Dim candidates As String() = {
                            IO.Path.Combine(classFolder, hak & "고정시간.ss7"),
                            IO.Path.Combine(classFolder, hak & "고정시간.dat"),
                            IO.Path.Combine(basePath, hak & "고정시간.ss7"),
                            IO.Path.Combine(basePath, hak & "고정시간.dat"),
                            IO.Path.Combine(basePath, $"{grade}학년교육과정", "교육과정내용", hak & "고정시간.ss7")
                        }
                            For Each c In candidates
                                If IO.File.Exists(c) Then
                                    filePath = c
                                    Exit For
                                End If
                            Next

                            ' When no candidate exists, this semester is skipped without being
                            ' counted.
                            If String.IsNullOrEmpty(filePath) Then Continue For

                            Dim book = LoadSpreadFile(filePath)
                            If book Is Nothing Then
                                failCount += 1
                                Continue For
                            End If

                            ' ★ 날짜(YYYY.MM.DD) 형식이면 날짜고정
                            Dim isDateFormat As Boolean = False
                            ' Only column 1 of the first six rows is sampled, or fewer on a
                            ' shorter sheet. A single YYYY.MM.DD value there switches the whole
                            ' file to date-fixed mode.
                            For sampleR As Integer = 0 To Math.Min(5, book.RowCount - 1)
                                Dim sv As String = SafeGet(book, sampleR, 1).Trim()
                                If Regex.IsMatch(sv, "^\d{4}\.\d{1,2}\.\d{1,2}$") Then isDateFormat = True : Exit For
                            Next
                            If isDateFormat Then
                                ' ── 날짜고정: 건별 행 → 교과고정시간 테이블(과목코드 중심)에 저장
                                Using cn2 As New System.Data.SQLite.SQLiteConnection($"Data Source={DevExpress.WindowsMailClient.Win.Data.EasyEduDb.DbPath}")
                                    cn2.Open()
                                    ' Both statements run in one command. They delete this class's
                                    ' weekday rows and the grade-level 교과고정시간 rows (반 = 0) for the
                                    ' semester and year before re-insert, so a re-import replaces
                                    ' rather than appends.
                                    Using cmd2 As New System.Data.SQLite.SQLiteCommand("DELETE FROM 고정시간 WHERE 학년=@g AND 반=@b AND 학기=@h AND 연도=@y;DELETE FROM 교과고정시간 WHERE 학년=@g AND 반=0 AND 학기=@h AND 연도=@y", cn2)
                                        cmd2.Parameters.AddWithValue("@g", grade) : cmd2.Parameters.AddWithValue("@b", classNo) : cmd2.Parameters.AddWithValue("@h", hak) : cmd2.Parameters.AddWithValue("@y", tyear)
                                        cmd2.ExecuteNonQuery()
                                    End Using
                                End Using
                                Dim dateCnt As Integer = 0
                                For r As Integer = 0 To book.RowCount - 1
                                    Dim dsV As String = SafeGet(book, r, 1).Trim()
                                    ' In date mode every row is checked again, so header or blank
                                    ' rows between dated rows are skipped.
                                    If Not Regex.IsMatch(dsV, "^\d{4}\.\d{1,2}\.\d{1,2}$") Then Continue For
                                    Dim srcTeacherNo As String = SafeGet(book, r, 2).Trim()
                                    Dim srcFriend As String = SafeGet(book, r, 3).Trim()
                                    Dim v4 As Integer = 0
                                    Dim v5 As Integer = 0
                                    Integer.TryParse(SafeGet(book, r, 4).Trim(), v4)
                                    Integer.TryParse(SafeGet(book, r, 5).Trim(), v5)
                                    ' The start period from column 4 must be at least 1. An end
                                    ' period before the start, including an unparsed 0, collapses
                                    ' to the start. Example: column 4 = 3 with column 5 blank
                                    ' saves period 3 only.
                                    If v4 < 1 Then Continue For
                                    If v5 < v4 Then v5 = v4
                                    Dim code As String = SafeGet(book, r, 6).Trim()
                                    Dim name As String = GetSubjectName(code)
                                    Dim letter As String = SafeGet(book, r, 29).Trim()
                                    Dim bunX As String = SafeGet(book, r, 22).Trim()
                                    Dim bunG As String = SafeGet(book, r, 27).Trim()
                                    Dim bunC As String = SafeGet(book, r, 36).Trim()
                                    Dim bunB As String = SafeGet(book, r, 38).Trim()
                                    Dim bunP As String = SafeGet(book, r, 41).Trim()
                                    Dim bunT As String = SafeGet(book, r, 42).Trim()
                                    Dim bunD As String = SafeGet(book, r, 43).Trim()

                                    ' ★ 약칭(29열)이 있으면 전체명·표시명을 약칭에서 재도출
                                    Dim displayName As String = code
                                    ' When the abbreviation in column 29 maps to a full name
                                    ' through FixedShortToFull, that name overrides the one from
                                    ' GetSubjectName and the display text is rebuilt from it.
                                    ' Otherwise the display text stays the raw code.
                                    Dim letterFull As String = FixedShortToFull(letter)
                                    If letterFull <> "" Then
                                        name = letterFull
                                        displayName = FixedDisplayLetter(letterFull, code)
                                    End If

                                    Dim pStart As Integer = v4   ' ★  VB6 DB는 실제 교시번호(4열/5열) 저장
                                    ' The end period is capped at 8, so columns 4 = 6 and 5 = 10
                                    ' save periods 6, 7 and 8 as three rows.
                                    Dim pEnd As Integer = Math.Min(v5, 8)
                                    For p As Integer = pStart To pEnd
                                        ' dateCnt is passed before it is incremented, so each
                                        ' saved row gets the next running number, starting from 0,
                                        ' across the whole file.
                                        DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save교과고정시간Full(grade, hak, tyear, FormatDate(dsV), srcTeacherNo, p,
                                                                    name, displayName, bunX, srcFriend, dateCnt,
                                                                    bunG, bunC, bunB, "", bunP, bunT, bunD, "", 0)
                                        dateCnt += 1
                                    Next
                                Next
                                ' A date file counts as a success only when at least one period
                                ' row was saved, but the count is logged either way.
                                If dateCnt > 0 Then successCount += 1
                                Log($"  {grade}학년 {classNo}반 {hak}: 날짜고정 {dateCnt}건(교과고정시간)")
                            Else
                                ' ── 요일고정 (headerCount 없이 전체 8교시 파싱) ──
                                Dim dt As New DataTable()
                                dt.Columns.Add("요일", GetType(String))
                                dt.Columns.Add("교시", GetType(Integer))
                                dt.Columns.Add("과목코드", GetType(String))
                                Dim recCount As Integer = 0

                                ' ★ headerCount 없이 전체 요일×교시 파싱
                                Dim rowOffset As Integer = 0
                                Dim colOffset As Integer = 0
                                ' header 행 감지: col0="1교시" 또는 col1="월요일"
                                Dim r0c0 As String = SafeGet(book, 0, 0)
                                Dim r0c1 As String = SafeGet(book, 0, 1)
                                ' A header is assumed when row 0, column 0 contains 교시 or row 0,
                                ' column 1 contains 월. Both the row and the column then shift by
                                ' one to skip the label row and the label column.
                                If r0c0.Contains("교시") OrElse r0c1.Contains("월") OrElse r0c1.Contains("월요일") Then
                                    rowOffset = 1
                                    colOffset = 1
                                End If

                                For period As Integer = 1 To 8
                                    For dIdx As Integer = 0 To 4
                                        ' Example: with a header, period 3 on day index 2 reads
                                        ' row 3, column 3; without a header it reads row 2, column
                                        ' 2.
                                        Dim ri As Integer = period - 1 + rowOffset
                                        Dim colIdx As Integer = dIdx + colOffset
                                        Dim code As String = SafeGet(book, ri, colIdx)
                                        ' Blank cells produce no row, so only filled slots are
                                        ' stored.
                                        If String.IsNullOrWhiteSpace(code) Then Continue For
                                        Dim dr As DataRow = dt.NewRow()
                                        dr("요일") = DayNames(dIdx) : dr("교시") = period : dr("과목코드") = code
                                        dt.Rows.Add(dr)
                                        recCount += 1
                                    Next
                                Next

                                ' When no slot is filled, nothing is saved, logged or counted, and
                                ' existing 고정시간 rows stay untouched.
                                If recCount > 0 Then
                                    DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save고정시간(grade, classNo, hak, tyear, dt)
                                    Log($"  {grade}학년 {classNo}반 {hak}: {recCount}건")
                                    successCount += 1
                                End If
                            End If ' 날짜고정 vs 요일고정


                        Catch ex As Exception
                            Log($"  {grade}학년 {classNo}반 {hak} 오류: {ex.Message}")
                            failCount += 1
                        End Try
                    Next
                Next
            Next
        End Sub

#End Region

    End Class

End Namespace
