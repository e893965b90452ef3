' Builds semester and annual day-count summary rows on the year timetable sheet, and shows or
' hides sheet rows for the semester held in `hakki`. `Begin연간구축`/`End연간구축` switch that filter off
' during bulk builds. It also highlights cells by a subject's first character, refreshes the info
' and footer labels from a capped save-history log, reads cell values and tags for saving, and
' counts and converts 창체 marks. `GenerateSummaryRows` should run before `ApplySemesterFilter`,
' because the filter finds summary rows by their "summary" tag and label text. A new subject
' search clears the previous highlight before painting, and `ClearSubjectFind` resets
' `_findTarget` and `subjectFindActive` together.
Imports FarPoint.Win.Spread
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' ═══════════════════════════════════════════════════════════════════
    ' 1학기/2학기 개학 대응 — 필드 (Designer 미참조, 런타임 생성)
    ' ═══════════════════════════════════════════════════════════════════

    ' 비교과 조회 모드 플래그 (LoadTeacherAnnual2Sheets에서 설정, 주간시간표 모듈에서 참조)

    ' ═══════════════════════════════════════
    ' 연간 시간표 셀 일괄 구축 중 학기 필터 우회
    ' ═══════════════════════════════════════
    ' 연간 구축 깊이 카운터 (Begin/End 중첩 지원)

    ' ═══ 과목찾기 상태변수 ═══

    ' ═══════════════════════════════════════════════════════════════════
    ' 1학기/2학기 전환 — 요약행 생성 / 제거 / 하단 연간행
    ' ═══════════════════════════════════════════════════════════════════
    Private Sub GenerateSummaryRows(s As SheetView)
        ' Any exception here is only written to the debug output, so summary rows already inserted
        ' before the failure stay on the sheet.
        Try
            ' 기존 요약행 제거 (아래에서 위로 삭제해야 인덱스가 안 밀림)
            Dim safeBot = s.RowCount - 1
            ' Rows 0 and 1 are never scanned. Separator rows are removed here and not re-added, so
            ' afterwards `FindSem2SeparatorRow` returns -1 and `GetRowSemester` falls back to the
            ' leading number.
            For Ri As Integer = safeBot To 2 Step -1
                Dim rowTag As String = ""
                Try : rowTag = If(s.Cells(Ri, 0).Tag, "").ToString() : Catch : End Try
                If rowTag = "summary" OrElse rowTag = "sem2_separator" Then
                    s.RemoveRows(Ri, 1)
                End If
            Next

            ' ── 학기별 마지막 수업행 찾기 ──
            Dim sem1LastRow As Integer = -1
            Dim sem2FirstRow As Integer = -1
            Dim sem2LastRow As Integer = -1
            Dim sem1Days As Integer = 0
            Dim sem2Days As Integer = 0

            ' A row counts only if column 2 starts with a positive integer before a dot. For
            ' example, "4.2" gives 4 (semester 1), "10.1" gives 10 (semester 2), and "x.1" or "4"
            ' without a dot is skipped.
            For r As Integer = 2 To s.RowCount - 1
                Dim vText As String = SafeGetText(s, r, 2).Trim()
                If vText = "" Then Continue For

                Dim weekNum As Integer = 0
                Dim dotIdx = vText.IndexOf(".")
                If dotIdx > 0 Then Integer.TryParse(vText.Substring(0, dotIdx).Trim(), weekNum)
                If weekNum <= 0 Then Continue For

                Dim dayVal As String = SafeGetText(s, r, 5).Trim()
                Dim dayNum As Integer = 0
                Integer.TryParse(dayVal, dayNum)

                ' Rows with 1 or 2 also pass through this branch and add to `sem1Days`. The block
                ' below takes the same amount back out and moves it to semester 2, so the net
                ' effect on `sem1Days` is zero.
                If weekNum <= 7 Then
                    If weekNum >= 3 Then sem1LastRow = r
                    sem1Days += dayNum
                Else
                    If sem2FirstRow < 0 Then sem2FirstRow = r
                    sem2LastRow = r
                    sem2Days += dayNum
                End If

                ' 점 앞 숫자가 1~2인 행: 1학기에서 빼고 2학기 구간에 포함
                If weekNum >= 1 AndAlso weekNum <= 2 Then
                    If sem2FirstRow < 0 Then sem2FirstRow = r
                    sem2LastRow = r
                    sem2Days += dayNum
                    sem1Days -= dayNum
                    ' sem1LastRow is set only by 3–7 rows, so a 1–2 row keeps the last semester 1
                    ' row found earlier in the scan.
                    If sem1LastRow = r Then sem1LastRow = -1
                End If
            Next

            Dim bandFont = New Font("맑은 고딕", 10, FontStyle.Bold)
            Dim bandColor = Color.FromArgb(248, 248, 248)

            ' ── 1학기 요약행 삽입 ──
            If sem1LastRow >= 2 Then
                ' The summary goes directly under the last 3–7 row. For example, if that row is
                ' 40, the band becomes row 40+1=41, spans columns 0–6, and reports the total of
                ' column 5 over the semester 1 rows.
                Dim insertAt = sem1LastRow + 1
                s.AddRows(insertAt, 1)
                Try : s.AddSpanCell(insertAt, 0, 1, 7) : Catch : End Try

                s.Cells(insertAt, 0).Value = $"  1학기 수업일수 소계 {sem1Days}일"
                s.Cells(insertAt, 0).Font = bandFont
                s.Cells(insertAt, 0).ForeColor = Color.FromArgb(47, 111, 180)
                s.Cells(insertAt, 0).Tag = "summary"

                For ci As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    s.Cells(insertAt, ci).BackColor = bandColor
                Next

                ApplyDaySummaryToRow(s, insertAt, 2, sem1LastRow)

                ' 1학기 삽입으로 행 인덱스가 밀림 → 2학기 행도 갱신
                If sem2FirstRow >= 0 Then sem2FirstRow += 1
                ' The shift assumes every semester 2 row lies below the inserted semester 1 band.
                If sem2LastRow >= 0 Then sem2LastRow += 1
            End If

            ' ── 2학기 요약행 삽입 ──
            If sem2LastRow >= 2 Then
                Dim insertAt2 = sem2LastRow + 1
                ' When the last semester 2 row is the sheet's final row, `RowCount` is grown first
                ' so the insert position exists.
                If insertAt2 >= s.RowCount Then s.RowCount = insertAt2 + 1
                s.AddRows(insertAt2, 1)
                Try : s.AddSpanCell(insertAt2, 0, 1, 7) : Catch : End Try

                s.Cells(insertAt2, 0).Value = $"  2학기 수업일수 소계 {sem2Days}일"
                s.Cells(insertAt2, 0).Font = bandFont
                s.Cells(insertAt2, 0).ForeColor = Color.FromArgb(47, 111, 180)
                s.Cells(insertAt2, 0).Tag = "summary"

                For ci As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    s.Cells(insertAt2, ci).BackColor = bandColor
                Next

                ' Semester 2 totals run from its first to last row. Semester 1 uses the fixed
                ' start row 2 instead.
                ApplyDaySummaryToRow(s, insertAt2, sem2FirstRow, sem2LastRow)

                ' ── 연간 합계행 (2학기 소계 바로 아래, 하단 고정) ──
                Dim yearRowAt = insertAt2 + 1
                ' The annual row exists only when semester 2 rows were found. Its label adds both
                ' semester sums, and its range covers every row from 2 down to the last semester 2
                ' row.
                If yearRowAt >= s.RowCount Then s.RowCount = yearRowAt + 1
                s.AddRows(yearRowAt, 1)
                Try : s.AddSpanCell(yearRowAt, 0, 1, 7) : Catch : End Try

                s.Cells(yearRowAt, 0).Value = $"  연간 수업일수 합계 {sem1Days + sem2Days}일"
                s.Cells(yearRowAt, 0).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                s.Cells(yearRowAt, 0).ForeColor = Color.FromArgb(192, 57, 43)
                s.Cells(yearRowAt, 0).Tag = "summary"

                For ci As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    s.Cells(yearRowAt, ci).BackColor = Color.FromArgb(255, 248, 230)
                Next

                ' 전체 수업행 합산
                ApplyDaySummaryToRow(s, yearRowAt, 2, sem2LastRow)
            End If

        Catch ex As Exception
            ' The error is not shown to the user, and callers cannot tell that it happened.
            Debug.WriteLine("GenerateSummaryRows 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>2학기 시작 구분행 찾기</summary>
    Private Function FindSem2SeparatorRow(s As SheetView) As Integer
        ' Returns the first row at or after row 2 whose column 0 carries the "sem2_separator" tag,
        ' or -1 if there is none.
        If s Is Nothing Then Return -1
        For Ri As Integer = 2 To s.RowCount - 1
            Dim rowTag As String = ""
            Try : rowTag = If(s.Cells(Ri, 0).Tag, "").ToString() : Catch : End Try
            If rowTag = "sem2_separator" Then Return Ri
        Next
        Return -1
    End Function

    ''' <summary>구분행 위치 또는 점 앞 숫자로 학기 판별 (1: 1학기, 2: 2학기, 0: 알 수 없음)</summary>
    Private Function GetRowSemester(s As SheetView, r As Integer, sepRow As Integer) As Integer
        ' 구분행이 있으면 그 위/아래로 판별
        If sepRow >= 2 Then Return If(r > sepRow, 2, 1)

        ' 2열 텍스트의 점 앞 숫자 추출
        Dim vText As String = SafeGetText(s, r, 2).Trim()
        ' A separator row overrides the number rule, and the separator row itself counts as
        ' semester 1. Without one, "5.3" gives 1, while "1.4" and "11.2" give 2. An empty value or
        ' a value with no number before a dot gives 0, which never equals a filter value.
        If vText = "" Then Return 0

        Dim weekNum As Integer = 0
        Dim dotIdx = vText.IndexOf(".")
        If dotIdx > 0 Then
            Integer.TryParse(vText.Substring(0, dotIdx).Trim(), weekNum)
        End If
        If weekNum <= 0 Then Return 0

        ' 3~7: 1학기, 그 외: 2학기
        If weekNum >= 3 AndAlso weekNum <= 7 Then Return 1 Else Return 2
    End Function

    ''' <summary>연간 구축 시작 — 학기 필터 우회</summary>
    Private Sub Begin연간구축()
        ' Only the outermost call saves the current view and switches to "연간", so nested Begin
        ' calls do not overwrite the saved semester.
        If _연간구축깊이 = 0 Then
            _보기학기 = hakki
            hakki = "연간"
        End If
        _연간구축깊이 += 1
    End Sub

    ''' <summary>연간 구축 종료 — 학기 필터 복원</summary>
    Private Sub End연간구축()
        ' The counter is clamped at zero, so an extra End call cannot make it negative. The view
        ' is restored and re-filtered only when the outermost End is reached. If the saved value
        ' was empty, `hakki` stays "연간" and no filter is applied.
        _연간구축깊이 -= 1
        If _연간구축깊이 <= 0 Then
            _연간구축깊이 = 0
            If _보기학기 <> "" Then hakki = _보기학기
            _보기학기 = ""
            If hakki <> "연간" Then
                Try : ApplySemesterFilter() : Catch : End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' 학기별 행 표시/숨김. sheet.UseWait/suspendLayout 사용 안 함
    ''' </summary>
    Private Sub ApplySemesterFilter()
        ' Works only on the active sheet. Any `hakki` value other than "1학기" or "2학기" is treated
        ' as the annual view.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim sheet = Spread.ActiveSheet

        Dim sepRow = FindSem2SeparatorRow(sheet)
        Dim filterSem As Integer = 0
        If hakki = "1학기" Then filterSem = 1
        If hakki = "2학기" Then filterSem = 2

        ' Every row's visibility is set explicitly on each pass, so switching between views never
        ' depends on the previous state.
        For r As Integer = 2 To sheet.RowCount - 1
            Dim rowTag As String = ""
            Try : rowTag = If(sheet.Cells(r, 0).Tag, "").ToString() : Catch : End Try

            If filterSem = 0 Then
                ' 연간: 데이터행 전부 표시, 요약·구분행도 표시
                Dim hasData As Boolean = (SafeGetText(sheet, r, 2).Trim() <> "")
                ' Rows with an empty column 2 and no summary or separator tag stay visible in the
                ' annual view only if one of columns 8–57 holds text.
                If Not hasData AndAlso rowTag <> "summary" AndAlso rowTag <> "sem2_separator" Then
                    ' 빈 행이어도 주간열(9~58열)에 입력이 있으면 노출
                    Dim hasCellData As Boolean = False
                    For c As Integer = 8 To Math.Min(57, sheet.ColumnCount - 1)
                        If SafeGetText(sheet, r, c).Trim() <> "" Then hasCellData = True : Exit For
                    Next
                    sheet.Rows(r).Visible = hasCellData
                    Continue For
                End If
                sheet.Rows(r).Visible = True
            Else
                ' 1학기/2학기: 해당 학기 행과 그 학기 소계행만 표시, 나머지 숨김
                If rowTag = "sem2_separator" Then
                    ' 구분행: 학기모드에서 무조건 숨김
                    sheet.Rows(r).Visible = False
                ElseIf rowTag = "summary" Then
                    ' Summary rows are classified by their label text. The "연간" check comes first,
                    ' so the annual total never shows in a semester view.
                    Dim sText As String = SafeGetText(sheet, r, 0)
                    If sText.Contains("연간") Then
                        ' 연간합계행: 항상 숨김 (1학기/2학기 보기에서 연간 미표시)
                        sheet.Rows(r).Visible = False
                    ElseIf sText.Contains("2학기") Then
                        sheet.Rows(r).Visible = (filterSem = 2)
                    ElseIf sText.Contains("1학기") Then
                        sheet.Rows(r).Visible = (filterSem = 1)
                    Else
                        ' A summary row with none of the known labels falls back to its separator
                        ' position or leading number.
                        Dim rowSem = GetRowSemester(sheet, r, sepRow)
                        sheet.Rows(r).Visible = (rowSem = filterSem)
                    End If
                Else
                    ' 데이터행: 2열에 텍스트가 없으면 빈 행 → 숨김
                    Dim hasV As Boolean = (SafeGetText(sheet, r, 2).Trim() <> "")
                    ' In semester views, data rows with an empty column 2 are hidden even if their
                    ' weekly cells hold text.
                    If Not hasV Then
                        sheet.Rows(r).Visible = False
                    Else
                        Dim rowSem = GetRowSemester(sheet, r, sepRow)
                        sheet.Rows(r).Visible = (rowSem = filterSem)
                    End If
                End If
            End If
        Next
    End Sub

    ''' <summary>2학기 데이터는 서버 DB에 2-sheet 저장 → 이미 로드됨. 추가 작업 불필요.</summary>
    Private Sub Load2ndSemesterData()
        ' 2학기 데이터는 서버 DB에서 이미 로드됨
    End Sub

    ''' <summary>과목 콤보 변경 시 과목찾기 실행</summary>
    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        ' Skipped during form or annual loading and while the form is hidden, so setting the combo
        ' from code does not start a search.
        If isLoading OrElse isLoadingAnnual OrElse Not Me.Visible Then Return
        RunSubjectFind()
    End Sub


    Private Sub RunSubjectFind()
        If cboSubject.SelectedItem Is Nothing Then Return
        Dim strSubject As String = cboSubject.SelectedItem.ToString()
        ' Only the first character of the item text is searched. For example, "국어" searches for
        ' "국".
        Dim findTarget As String = Strings.Left(strSubject, 1)
        RunSubjectFindByChar(findTarget, strSubject)
    End Sub

    Private Sub RunSubjectFindByChar(target As String, displayName As String)
        If target = "" Then Return
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        ' The previous highlight is cleared first, so colors from an earlier subject do not
        ' remain.
        If subjectFindActive Then ClearSubjectFind()

        _findTarget = target
        _findName = displayName

        ' The count and the highlight come from one pass. The label then reports that count.
        Dim foundCount As Integer = ApplySubjectFindHighlight()

        infoLabel.Text = $"'{displayName}' 검색 결과: {foundCount}개 발견"
        subjectFindActive = True
    End Sub

    Private Function ApplySubjectFindHighlight() As Integer
        If _findTarget = "" Then Return 0
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return 0

        Dim s As SheetView = Spread.ActiveSheet
        Dim foundCount As Integer = 0

        For Ri As Integer = 2 To s.RowCount - 1
            ' Hidden rows, for example rows outside the selected semester, are neither counted nor
            ' colored.
            If Not s.Rows(Ri).Visible Then Continue For
            For ci As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                Dim cellText As String = SafeGetText(s, Ri, ci)
                ' A cell matches when its text starts with the target character. For example, "국어"
                ' matches "국".
                If cellText.Length > 0 AndAlso Strings.Left(cellText, 1) = _findTarget Then
                    Dim tag As String = If(s.Cells(Ri, ci).Tag, "").ToString()
                    If tag = "holiday" OrElse tag = "eventday" OrElse tag = "vacation" _
                       OrElse tag = "summary" OrElse tag = "sem2_separator" Then
                        Continue For
                    End If
                    ' These tagged cells add to the count but keep their own background, so their
                    ' styled color is not overwritten.
                    If tag = "event" OrElse tag = "fixed" OrElse tag = "jeondam" Then
                        foundCount += 1
                        Continue For
                    End If
                    s.Cells(Ri, ci).BackColor = highlightColor
                    foundCount += 1
                End If
            Next
        Next

        Return foundCount
    End Function

    ''' <summary>과목찾기 강조 해제 — FarPoint 셀 배경색 초기화</summary>
    Private Sub ClearSubjectFind()
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = Spread.ActiveSheet
        For Ri As Integer = 2 To s.RowCount - 1
            For ci As Integer = 8 To Math.Min(67, s.ColumnCount - 1)
                Dim tag As String = If(s.Cells(Ri, ci).Tag, "").ToString()
                ' Only cells with an empty, "normal", "jtime" or "ttime" tag are reset, and only
                ' if they still carry the highlight color.
                If tag <> "" AndAlso tag <> "normal" AndAlso tag <> "jtime" AndAlso tag <> "ttime" Then
                    Continue For
                End If
                If s.Cells(Ri, ci).BackColor = highlightColor Then
                    s.Cells(Ri, ci).BackColor = Color.Empty
                End If
            Next
        Next
        subjectFindActive = False
        _findTarget = ""
        _findName = ""
        ' 셀 스타일 재적용
        Try : ApplyCellStyles() : Catch : End Try
        ' This overwrites the search-result text in `infoLabel` with the standard identity text.
        UpdateInfoLabel()
    End Sub

    Private Sub OnSubjectFindClick(sender As Object, e As EventArgs)
        ClearSubjectFind()
    End Sub


    Private Sub UpdateInfoLabel()
        ' When `is비교과조회` is set, "비교과" replaces the teacher type in both labels.
        Dim displayType As String = If(is비교과조회, "비교과", AppSettings.gTeacherType)
        Dim schoolPrefix As String = ""
        If AppSettings.gSchool <> "" Then schoolPrefix = AppSettings.gSchool & "  ·  "
        Dim teacherSuffix As String = ""
        If AppSettings.gTeacher <> "" Then teacherSuffix = "  ·  " & AppSettings.gTeacher & " 선생님"
        infoLabel.Text = $"{schoolPrefix}{thak}학년 {AppSettings.반라벨(tban)} · {hakki}{teacherSuffix} ({displayType})  |  {AppSettings.gYear}학년도"
        ' 헤더 본인 식별 블록도 갱신
        Try
            ' Failures while updating the header label are ignored, so the info label is still
            ' updated.
            If headerIdentityLabel IsNot Nothing Then
                Dim titleTeacherSuffix As String = ""
                If AppSettings.gTeacher <> "" Then titleTeacherSuffix = "  ·  " & AppSettings.gTeacher & " 선생님"
                headerIdentityLabel.Text = $"{thak}학년 {AppSettings.반라벨(tban)}{titleTeacherSuffix} ({displayType})"
            End If
        Catch
        End Try
    End Sub


    Private Sub UpdateFooter()
        ' 버전 + 저장이력 표시
        Dim footerText As String = $"  VERSION {AppSettings.MyVer}  |  {thak}학년 {tban}반  |  연간시간표"
        ' 저장 이력 읽어서 붙이기
        Dim lastSave = ReadLastSaveHistory()
        ' The save-history part is added only when a record exists for the current grade and
        ' class.
        If lastSave <> "" Then footerText &= $"  |  {lastSave}"
        footerLabel.Text = footerText
    End Sub

    ''' <summary>저장 로그 파일 경로</summary>
    Private Function GetSaveLogPath() As String
        ' The log sits in the snapshot directory, next to whatever `GetSnapDir` holds.
        Return Path.Combine(GetSnapDir(), "저장이력.log")
    End Function

    ''' <summary>저장 이력 기록 — "2026-04-11 18:30:15|교사명|2학년 3반|1학기|342시간"</summary>
    Private Sub WriteSaveHistory(totalHours As Integer)
        ' The directory is created before the log is read or written, so the first save can create
        ' the file.
        Directory.CreateDirectory(GetSnapDir())
        Dim tName = If(String.IsNullOrWhiteSpace(AppSettings.gTeacher), "(이름없음)", AppSettings.gTeacher.Trim())
        ' Fields are separated by "|". `ReadLastSaveHistory` splits on that character and expects
        ' field 2 to hold the grade and class.
        Dim line = $"{DateTime.Now:yyyy-MM-dd HH:mm:ss}|{tName}|{thak}학년 {tban}반|{hakki}|{totalHours}시간"
        Dim logPath = GetSaveLogPath()
        ' 기존 로그 읽어서 한줄 추가 (최대 300줄 유지)
        Dim lines As New List(Of String)
        Try
            ' A read failure is treated as an empty history, so the save is still recorded but
            ' earlier lines would be lost on rewrite.
            If File.Exists(logPath) Then lines.AddRange(File.ReadAllLines(logPath, System.Text.Encoding.UTF8))
        Catch : End Try
        lines.Add(line)
        ' Only the newest 300 lines are kept. For example, 301 lines skip the first 1. Write
        ' failures are not caught here and reach the caller.
        If lines.Count > 300 Then lines = lines.Skip(lines.Count - 300).ToList()
        File.WriteAllLines(logPath, lines, System.Text.Encoding.UTF8)
    End Sub

    ''' <summary>마지막 저장 이력 읽기 — 현재 조회 중인 학년·반 저장 기록</summary>
    Private Function ReadLastSaveHistory() As String
        Try
            Dim logPath = GetSaveLogPath()
            If Not File.Exists(logPath) Then Return ""
            ' 현재 조회 중인 학년·반의 마지막 저장만 찾기
            Dim targetKey = $"|{thak}학년 {tban}반|"
            ' The key includes the pipes on both sides, so "2학년 1반" does not match "2학년 11반".
            Dim matchLines = File.ReadAllLines(logPath, System.Text.Encoding.UTF8).
                Where(Function(l) l.Contains(targetKey)).ToList()
            If matchLines.Count = 0 Then Return ""
            Dim lastLine = matchLines.Last()
            ' 파싱: "2026-04-11 18:30:15|교사명|2학년 3반|1학기|342시간"
            Dim parts = lastLine.Split("|"c)
            ' Lines with fewer than five fields are treated as no history.
            If parts.Length < 5 Then Return ""
            Dim dt As DateTime
            ' A parsable timestamp is shortened to month, day and time. Otherwise the raw text is
            ' shown.
            Dim timeStr = If(DateTime.TryParse(parts(0), dt), dt.ToString("M월 d일 HH:mm"), parts(0))
            ' Grade and class (field 2) are omitted because the footer already shows them.
            Return $"최종저장: {timeStr} · {parts(1)} · {parts(3)} · {parts(4)}"
        Catch : Return "" : End Try
    End Function

    ''' <summary>FarPoint Sheet에서 안전하게 셀 텍스트 읽기</summary>
    Private Function SafeGetText(s As SheetView, row As Integer, col As Integer) As String
        Try
            ' Out-of-range indexes return "" instead of raising. Other failures, such as negative
            ' indexes, are caught below.
            If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
            Dim val = s.Cells(row, col).Value
            If val Is Nothing Then Return ""
            ' The text is trimmed, so callers always get it without surrounding spaces.
            Return val.ToString().Trim()
        Catch : Return "" : End Try
    End Function

    ''' <summary>
    ''' 전담(jeondam) 과목 셀의 저장값 결정.
    ''' 나머지 셀은 현재 값을 그대로 반환
    ''' </summary>
    Private Function CleanCellValue(s As SheetView, row As Integer, col As Integer) As String
        Dim tag = s.Cells(row, col).Tag
        ' Only "jeondam" cells are substituted. Every other cell returns its current trimmed text.
        If tag IsNot Nothing AndAlso tag.ToString() = "jeondam" Then
            ' 전담옛방식 꺼짐 + 값 있음: 현재 값 그대로, 그 외: 최초 조회 DB 원본
            Dim cur As String = SafeGetText(s, row, col)
            If cur <> "" AndAlso Not 전담옛방식 Then Return cur
            ' The lookup key is "row,col", for example "5,12". A cell that was never recorded
            ' returns "".
            Dim k As String = row & "," & col
            If jeondamOrigValue.ContainsKey(k) Then Return jeondamOrigValue(k)
            Return ""
        End If
        Return SafeGetText(s, row, col)
    End Function


    ''' <summary>셀 Tag 추출 — jeondam은 빈칸처럼 처리</summary>
    Private Function CleanCellTag(s As SheetView, row As Integer, col As Integer) As String
        ' A missing tag and a "jeondam" tag both come back as "".
        Dim tagObj = s.Cells(row, col).Tag
        If tagObj Is Nothing Then Return ""
        Dim t As String = tagObj.ToString()
        ' jeondam Tag → 빈칸 처리
        If t = "jeondam" Then Return ""
        Return t
    End Function

    ''' <summary>입학초기 보존 대상 Tag만 True.
    ''' normal/jtime/ttime 등 시간표 도구 영역 Tag는 False.</summary>
    Private Shared Function 입학초기보호(cellTag As String) As Boolean
        ' A missing or unlisted tag gives False, so those cells are not protected.
        Select Case cellTag
            Case "holiday", "eventday", "vacation", "event", _
                 "fixed", "subjfixed", "jeondam", "bigyo"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' 지금 창체 모드와 다른 옛 표기로 남은 칸 수를 센다.
    ''' EASYEDU_OLDMARK=1이면 처음 20칸까지 oldmark.log에 기록한다.
    ''' </summary>
    Private Function Count창체옛표기(s As SheetView) As Integer
        ' Any exception ends the scan and returns the count reached so far.
        Dim cnt As Integer = 0
        Try
            If s Is Nothing Then Return 0
            Dim dataEnd As Integer = s.RowCount - 1
            Dim dayMax As Integer = Math.Min(67, s.ColumnCount - 1)
            For ri As Integer = 2 To dataEnd
                ' The scan covers columns 8 through 67 (capped by `ColumnCount`), starting at row
                ' 2.
                For c As Integer = 2 + 6 To dayMax
                    Dim v As String = SafeGetText(s, ri, c).Trim()
                    If v = "" Then Continue For
                    Dim t As String = If(s.Cells(ri, c).Tag Is Nothing, "", s.Cells(ri, c).Tag.ToString())
                    ' 행사일·휴일·방학 칸은 측정에서 제외
                    If t = "eventday" OrElse t = "holiday" OrElse t = "vacation" Then Continue For
                    ' A cell counts when `모드코드` returns a non-empty code that differs from the
                    ' cell text.
                    Dim mapped As String = DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.모드코드(v)
                    If mapped <> "" AndAlso mapped <> v Then
                        cnt += 1
                        Try
                            ' Logs only when the variable is exactly "1", and only the first
                            ' 20 cells counted. The file is appended to and never
                            ' trimmed.
                            If Environment.GetEnvironmentVariable("EASYEDU_OLDMARK") = "1" AndAlso cnt <= 20 Then
                                Dim gradeLabel = SafeGetText(s, ri, 1).Trim()
                                Dim classLabel = SafeGetText(s, ri, 2).Trim()
                                ' The column offset from 8 is split into groups of ten. For
                                ' example, column 23 gives offset 15, so index 1 ("화") and period
                                ' 6.
                                Dim weekOpt As Integer = (c - (2 + 6)) \ 10
                                Dim weekday As Integer = (c - (2 + 6)) Mod 10 + 1
                                Dim wday() As String = {"월", "화", "수", "목", "금", "토"}
                                Dim tggg As String = If(s.Cells(ri, c).Tag Is Nothing, "", s.Cells(ri, c).Tag.ToString())
                                Dim logp = Path.Combine(Application.StartupPath, $"oldmark.log")
                                File.AppendAllText(logp, $"{gradeLabel}주 {classLabel} {(If(weekOpt < 0 OrElse weekOpt > 5, "?", wday(weekOpt)))}요일 {weekday}교시 : [{v}] → [{mapped}]  tag={tggg}" & Environment.NewLine, System.Text.Encoding.UTF8)
                            End If
                        Catch
                        End Try
                    End If
                Next
            Next
        Catch
        End Try
        Return cnt
    End Function

    Private Sub Ask창체표기맞춤()
        ' The pending count is reset before the prompt, so the question is asked at most once per
        ' count.
        If _창체옛표기수 <= 0 Then Return
        Dim cnt As Integer = _창체옛표기수
        _창체옛표기수 = 0
        Try
            Dim modeName As String = If(AppSettings.gChangcheSplit, "창체분리(자율·동아리·진로)", "창체통합(창)")
            If EduMsg.Show("옛 표기 " & cnt & "칸을 지금 방식(" & modeName & ")으로 바꿀까요?", "창체 표기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Return
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
            Dim s As SheetView = Spread.ActiveSheet
            ' After the conversion, 전담 cells, hours totals and styles are reapplied and the grid
            ' is marked dirty. Nothing is saved until the user saves.
            Dim changed As Integer = Apply창체모드ToGrid(s)
            Try : Apply전담Cells(s) : Catch : End Try
            Try : UpdateHoursSummary(False) : Catch : End Try
            Try : ApplyCellStyles() : Catch : End Try
            isDirty = True
            EduMsg.Show(changed & "칸을 바꿨습니다. [저장]을 눌러야 반영됩니다.", "창체 표기", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch
        End Try
    End Sub

End Class
End Namespace
