' Maps cells of the teacher's annual timetable sheet to dates and shows or hides its weekly rows
' by semester, judging each row by the month at the start of its period text in column 1 (such as
' "3.4-9(7일)"). Changing the semester combo sets the shared hakki field under the isLoading guard,
' then filters rows, refreshes the labels and re-applies the edit lock. Another pass reads
' school-calendar dates from the database and marks weekdays outside the row's semester as
' vacation. Week lists kept as JSON text are filtered and merged by hand, and the subject search
' highlights matching cells and focuses the hours table.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Forms

    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

        ' ===== 데이터 바인딩 =====

        ' ===== 로딩 플래그 =====

        ' ===== 컬럼 상수 =====

        ' ===== 찾기(하이라이트) 관련 =====

        ' ===== 시수표 초점 관련 =====

        ' ===== 컨트롤 =====

        ' =====================================================================
        ' 셀 좌표 → 날짜 변환 (학년도 계산 포함)
        ' =====================================================================
        Private Function GetDateFromCell(row As Integer, col As Integer) As CellDateInfo
            ' Returns Nothing when no sheet is loaded, when the column is outside every day block,
            ' when the period text is empty, or when parsing or building the date fails.
            If SpreadView.Sheets.Count = 0 Then Return Nothing
            Dim s = SpreadView.ActiveSheet

            ' dayCols에서 해당 요일 블록 찾기 (10셀 블록)
            Dim dayIndex As Integer = -1
            Dim period As Integer = 0
            ' Six day blocks are scanned, so a Saturday block at index 5 also resolves and gives a
            ' date five days after the Monday. Each block is ten columns wide, one per class
            ' period.
            For i = 0 To 5
                If col >= dayCols(i) AndAlso col < dayCols(i) + 10 Then
                    dayIndex = i
                    ' The period is 1-based inside the block. If a block starts at column c, then
                    ' column c+3 gives period 4.
                    period = col - dayCols(i) + 1
                    Exit For
                End If
            Next
            If dayIndex < 0 Then Return Nothing

            ' R1 기간 문자열 읽기 → 첫 날짜 추출 (MM.DD 형식)
            Dim periodStr As String = SafeGetText(s, row, 1)
            If String.IsNullOrEmpty(periodStr) Then Return Nothing

            Try
                ' 구분자: "~" 또는 "-"
                Dim sep As Char = If(periodStr.Contains("~"), "~"c, "-"c)
                Dim parts() As String = periodStr.Split(sep)
                If parts.Length < 1 Then Return Nothing

                ' Only the part before the separator is used: the week's first day as month.day.
                ' Text without a dot cannot be split into a month and a day, so it yields no date.
                Dim startDatePart As String = NormalizeDate(parts(0).Trim())
                If Not startDatePart.Contains(".") Then Return Nothing

                Dim dp() As String = startDatePart.Split("."c)
                Dim month As Integer = 0, day As Integer = 0
                ' A failed parse leaves month or day at 0. The Date constructor then throws, and
                ' the Catch turns that into Nothing.
                Integer.TryParse(dp(0), month)
                Integer.TryParse(dp(1), day)

                ' 월에 따라 연도 결정 (1,2월 → 실제 연도 +1)
                Dim schoolYear As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), DateTime.Now.Year)
                Dim actualYear As Integer = schoolYear
                ' The school year runs from March to the following February. A row starting in
                ' January or February therefore belongs to calendar year Y+1 when the school year
                ' is Y.
                If month <= 2 Then actualYear = schoolYear + 1

                ' The start date may fall on any weekday. Stepping back at most six days reaches
                ' that week's Monday, which may lie in the previous month.
                Dim weekStart As New Date(actualYear, month, day)
                ' 해당 주의 월요일로 이동 (이미 월요일이면 그대로)
                While weekStart.DayOfWeek <> DayOfWeek.Monday
                    weekStart = weekStart.AddDays(-1)
                End While

                ' 요일 오프셋: 월=0, 화=1, 수=2, 목=3, 금=4
                Dim dayOffset As Integer = dayIndex
                ' Day index 0 is Monday, so a Wednesday block (index 2) resolves to Monday plus
                ' two days.
                Dim targetDate As Date = weekStart.AddDays(dayOffset)

                Return New CellDateInfo With {
                    .DateStr = targetDate.ToString("yyyy-MM-dd"),
                    .Period = period
                }

            Catch
                ' This also covers a non-numeric gYear, because CInt throws inside the Try.
                Return Nothing
            End Try
        End Function

        ' =====================================================================
        ' 콤보박스 변경 핸들러
        ' =====================================================================
        Private Sub OnSemesterChanged(sender As Object, e As EventArgs)
            ' Programmatic changes made while a load is running must not start another load or
            ' filter pass.
            If isLoading OrElse isLoadingAnnual Then Return
            If cboSemester.SelectedItem Is Nothing Then Return

            Dim newHakki As String = cboSemester.SelectedItem.ToString()

            ' ※ 연간 모드 일괄 로딩 중 재진입 방지
            isLoading = True
            ' isLoading stays True for the whole body, so any combo or sheet events raised by the
            ' filtering or loading below return at once.
            Try
                hakki = newHakki

                ' A handler call passes the combo as sender, so only the current sheet is
                ' re-filtered. Internal callers pass Nothing to force a full LoadData for the new
                ' semester.
                If sender IsNot Nothing Then
                    ' 사용자가 직접 콤보 변경 시: 현재 시트 필터링만 수행
                    ApplySemesterFilter()
                    UpdateHoursSummary()      ' 시수표 학기 전환 시 재로드
                    UpdateFooter()
                Else
                    ' 내부 호출(초기화 등): 전체 로드
                    LoadData()
                End If

                ' These run in both branches, so the info label, the hours view's semester and the
                ' button caption always follow the new hakki value.
                UpdateInfoLabel()
                SyncSisuViewHakki()
                UpdateSemesterButtonLabel()

                ' 초점: 첫 데이터행으로 이동
                Try
                    If SpreadView.Sheets.Count > 0 AndAlso SpreadView.ActiveSheet IsNot Nothing Then
                        ' Row 2 is the first data row under the two header rows, and column 8 is
                        ' the first class column scanned by the filter and search code.
                        SpreadView.ActiveSheet.SetActiveCell(2, 8)
                        SpreadView.ShowRow(0, 2, VerticalPosition.Top)
                    End If
                Catch
                End Try
            Finally
                ' The flag is cleared in Finally so that a failing load cannot leave the form
                ' ignoring every later semester change.
                isLoading = False
            End Try

            ' isLoading=False 이후 잠금 재적용 (일괄 로딩 중 적용 스킵됨)
            ApplyEditLock()
        End Sub

        ' =====================================================================
        ' 2학기 로드
        ' =====================================================================
        Private Sub Load2ndSemesterData()
            ' [HWP가져오기 기능 제거됨]
        End Sub


        ' =====================================================================
        ' 학기 필터링 함수
        ' =====================================================================
        Private Sub ApplySemesterFilter()
            ' Rows 0 and 1 are headers and are never hidden. Row visibility is the only thing this
            ' changes; cell values are untouched.
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
            Dim s = SpreadView.ActiveSheet
            For row As Integer = 2 To s.RowCount - 1
                Dim tagStr As String = ""
                Try
                    tagStr = If(s.Cells(row, 0).Tag?.ToString(), "")
                Catch
                End Try
                ' Rows tagged "spare" are shown in every semester mode.
                If tagStr = "spare" Then
                    s.Rows(row).Visible = True
                    Continue For
                End If

                ' ■ 연간: 내용 있는 행, 합계, 2학기 구분선 → 표시
                If hakki = "연간" Then
                    ' In annual mode a row is shown if it has period text, is a summary or
                    ' separator row, or has any class text in columns 8 to 57. Only fully blank
                    ' rows are hidden.
                    Dim periodVal As String = SafeGetText(s, row, 1).Trim()
                    Dim hasContent As Boolean = periodVal <> ""
                    If hasContent OrElse tagStr = "summary" OrElse tagStr = "sem2_separator" Then
                        s.Rows(row).Visible = True
                    Else
                        ' 내용 없는 행 → 수업 데이터(8~57열) 확인
                        Dim hasClassContent As Boolean = False
                        ' Math.Min keeps the scan inside narrower sheets.
                        For dc As Integer = 8 To Math.Min(57, s.ColumnCount - 1)
                            If SafeGetText(s, row, dc).Trim() <> "" Then
                                hasClassContent = True : Exit For
                            End If
                        Next
                        ' 수업 데이터 없는 행 → 숨김
                        s.Rows(row).Visible = hasClassContent
                    End If
                Else
                    ' ■ 1학기/2학기: 기간 문자열로 월 판단
                    Dim periodVal As String = SafeGetText(s, row, 1).Trim()

                    ' Rows with no period text are judged by their tag. Separators are hidden in
                    ' single-semester views, and untagged blank rows are hidden too.
                    If periodVal = "" Then
                        ' 구분자 행: 숨김
                        If tagStr = "sem2_separator" Then
                            s.Rows(row).Visible = False
                        ElseIf tagStr = "summary" Then
                            ' 합계행: 위쪽에서 가까운 주간행의 월로 판단
                            Dim prevMonth As Integer = 0
                            ' The upward search stops at the first row that has period text. If
                            ' none is found, or its month cannot be parsed, prevMonth stays 0 and
                            ' the summary row is hidden in both semesters.
                            For prevRow As Integer = row - 1 To 2 Step -1
                                Dim pv As String = SafeGetText(s, prevRow, 1).Trim()
                                If pv <> "" Then
                                    Dim dotI As Integer = pv.IndexOf(".")
                                    ' IndexOf must be greater than 0, so text that starts with a
                                    ' dot gives no month.
                                    If dotI > 0 Then Integer.TryParse(pv.Substring(0, dotI).Trim(), prevMonth)
                                    Exit For
                                End If
                            Next
                            If hakki = "1학기" Then
                                ' The first semester covers months 3 to 7. The second covers
                                ' months 8 to 12 plus 1 and 2, so the two ranges together cover
                                ' every valid month.
                                s.Rows(row).Visible = (prevMonth >= 3 AndAlso prevMonth <= 7)
                            Else ' 2학기
                                s.Rows(row).Visible = (prevMonth >= 8 OrElse (prevMonth >= 1 AndAlso prevMonth <= 2))
                            End If
                        Else
                            s.Rows(row).Visible = False
                        End If
                    Else
                        ' 주간행: "3.4-9(7일)" 형식에서 월 추출
                        Dim month As Integer = 0
                        ' For "3.4-9(7일)" the dot is at index 1, so month is 3 and the row shows
                        ' only under 1학기. A row whose month fails to parse stays 0 and is hidden
                        ' in both semesters.
                        Dim dotIdx As Integer = periodVal.IndexOf(".")
                        If dotIdx > 0 Then Integer.TryParse(periodVal.Substring(0, dotIdx).Trim(), month)

                        If hakki = "1학기" Then
                            s.Rows(row).Visible = (month >= 3 AndAlso month <= 7)
                        Else
                            s.Rows(row).Visible = (month >= 8 OrElse (month >= 1 AndAlso month <= 2))
                        End If
                    End If
                End If
            Next
        End Sub

        ' ===== 학기 범위 밖 날짜에 방학 셀 표시 =====
        ' 1학기: 시업식/입학식 ~ 여름방학식, 2학기: 여름개학식 ~ 학년끝(또는 겨울방학식)

        Private Sub MarkOutOfSemesterDaysAsVacation()
            ' Any exception ends the whole pass silently. Rows already processed keep their
            ' vacation marks.
            Try
                If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
                Dim s As SheetView = SpreadView.ActiveSheet

                ' ── 학교 연도 계산 ─────────────────────────────────────────
                Dim schoolYear As Integer = 0
                ' A gYear that is not numeric leaves 0, so the current calendar year is used.
                Integer.TryParse(AppSettings.gYear, schoolYear)
                If schoolYear = 0 Then schoolYear = Date.Now.Year

                ' ── DB 학사일정에서 기준 날짜 로드 ───────────────────────────
                ' 기본값
                Dim dateSprStart As Date = New Date(schoolYear, 3, 2)    ' 1학기 시작 (시업식)
                Dim dateSumStart As Date = New Date(schoolYear, 7, 24)    ' 여름방학 시작
                Dim dateSumEnd As Date = New Date(schoolYear, 8, 18)      ' 여름방학 끝 (여름개학식)
                ' These defaults hold for any event missing from the database. Winter is dated in
                ' the next calendar year because the school year ends in February.
                Dim dateWntStart As Date = New Date(schoolYear + 1, 2, 12)   ' 겨울방학 시작
                Dim dateGradEnd As Date = Date.MinValue                     ' 학년끝 (DB에서 로드)
                Dim dateWntEnd As Date = Date.MinValue                     ' 겨울방학식 (DB에서 로드)
                ' Rows are matched on the item name from "항목명", falling back to "항목", and on a
                ' parseable "날짜". Rows with a blank or unparseable date are skipped.
                Dim dbTbl = EasyEduDb.Get학사일정(selectedGrade)
                If dbTbl IsNot Nothing Then
                    For Each r As DataRow In dbTbl.Rows
                        Dim item As String = "" : Dim ds As String = ""
                        If r.Table.Columns.Contains("항목명") Then item = r("항목명").ToString().Trim()
                        If item = "" AndAlso r.Table.Columns.Contains("항목") Then item = r("항목").ToString().Trim()
                        ds = If(r.Table.Columns.Contains("날짜"), r("날짜").ToString().Trim(), "")
                        If ds = "" OrElse Not Date.TryParse(ds, Nothing) Then Continue For
                        Dim eventDate As Date = Date.Parse(ds)
                        If item = "시업식" OrElse item = "입학식" Then
                            ' The first 시업식 or 입학식 found always replaces the default start. Any
                            ' later one replaces it only if it is earlier, so the earliest of
                            ' these events wins.
                            If eventDate < dateSprStart OrElse dateSprStart = New Date(schoolYear, 3, 2) Then dateSprStart = eventDate
                        ElseIf item = "여름방학식" Then
                            dateSumStart = eventDate
                        ElseIf item = "2학기시작일" OrElse item = "여름개학식" Then
                            dateSumEnd = eventDate
                        ElseIf item = 학사일정계산기.학년끝항목(selectedGrade) Then
                            dateGradEnd = eventDate
                        ElseIf item = "겨울방학식" Then
                            dateWntEnd = eventDate
                        End If
                    Next
                    ' The grade's year-end date takes priority over 겨울방학식 as the end of the second
                    ' semester. If neither exists, the default stays.
                    If dateGradEnd <> Date.MinValue Then
                        dateWntStart = dateGradEnd
                    ElseIf dateWntEnd <> Date.MinValue Then
                        dateWntStart = dateWntEnd
                    End If
                End If

                ' Monday to Friday only, so Saturday blocks are never marked as vacation.
                Dim dayColsVac As Integer() = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}

                ' ── 주간행 순회: 행마다 기간에 따라 방학/학기 중 판단 ───────
                For row As Integer = 2 To s.RowCount - 1
                    ' A missing tag or an error reading it counts as an empty tag.
                    Dim rowTag As String = "" : Try : rowTag = If(s.Cells(row, 0).Tag?.ToString(), "") : Catch : End Try
                    If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                    Dim periodVal As String = SafeGetText(s, row, 1).Trim()
                    ' Period text must contain "-" after the "m.d" start. For "3.4-9(7일)" this
                    ' gives mv = 3 and sv = 4.
                    If periodVal = "" Then Continue For

                    ' "m.d-d(N일)" 파싱
                    Dim mv As Integer = 0 : Dim sv As Integer = 0
                    Try
                        Dim si As Integer = periodVal.IndexOf("-")
                        If si < 0 Then Continue For
                        Dim dp As String = periodVal.Substring(0, si).Trim()
                        Dim di As Integer = dp.IndexOf(".")
                        If di < 0 Then Continue For
                        Integer.TryParse(dp.Substring(0, di).Trim(), mv)
                        Integer.TryParse(dp.Substring(di + 1).Trim(), sv)
                    Catch : Continue For : End Try

                    ' Rows whose month or day failed to parse are left as they are. An impossible
                    ' date such as month 13 is skipped by the Try around the constructor below.
                    If mv <= 0 OrElse sv <= 0 Then Continue For

                    Dim actualYear As Integer = If(mv >= 1 AndAlso mv <= 2, schoolYear + 1, schoolYear)
                    Dim weekMon As Date
                    Try : weekMon = New Date(actualYear, mv, sv) : Catch : Continue For : End Try
                    ' The walk back to Monday may cross into the previous month, as in
                    ' GetDateFromCell, so each day block gets its real weekday's date.
                    While weekMon.DayOfWeek <> DayOfWeek.Monday
                        weekMon = weekMon.AddDays(-1)
                    End While

                    ' 이 행이 속하는 학기(1/2학기) 기준 범위로만 방학 판단
                    ' → 1학기 시트에서 2학기 날짜가 방학으로 오표시되는 버그 방지
                    Dim effectiveStart As Date
                    Dim effectiveEnd As Date

                    ' The range comes from the row's own month, not from hakki. Rows are therefore
                    ' judged correctly whatever semester sheet is showing.
                    If mv >= 8 OrElse (mv >= 1 AndAlso mv <= 2) Then
                        ' 2학기: 개학~겨울방학
                        effectiveStart = dateSumEnd  ' 2학기 시작 (여름개학식)
                        effectiveEnd = dateWntStart  ' 2학기 끝 (학년끝 또는 겨울방학식)
                    Else
                        ' 1학기: 시업식~여름방학
                        effectiveStart = dateSprStart  ' 1학기 시작 (시업식 또는 입학식)
                        effectiveEnd = dateSumStart  ' 여름방학 시작 (여름방학식 날짜)
                    End If

                    For di As Integer = 0 To 4
                        Dim dd As Date = weekMon.AddDays(di)
                        ' Both ends of the range count as school days. A day equal to the 여름방학식
                        ' date or to the second-semester end date is not marked.
                        If dd < effectiveStart OrElse dd > effectiveEnd Then
                            ' 방학/개학 전: 해당 셀을 항상 vacation으로 강제 설정 (기존 수업 오버라이드)
                            For sp As Integer = 0 To 9
                                Dim colIdx As Integer = dayColsVac(di) + sp
                                If colIdx < s.ColumnCount Then
                                    Dim cellTag As String = "" : Try : cellTag = If(s.Cells(row, colIdx).Tag?.ToString(), "") : Catch : End Try
                                    ' Cells tagged holiday or event keep their tag and value.
                                    ' Every other cell in the day's ten periods is emptied and
                                    ' retagged "vacation", which overwrites any class already
                                    ' there.
                                    If cellTag = "holiday" OrElse cellTag = "event" Then Continue For
                                    s.Cells(row, colIdx).Value = Nothing : s.Cells(row, colIdx).Tag = "vacation"
                                End If
                            Next
                        End If
                    Next
                Next

            Catch
            End Try
        End Sub

        ' =====================================================================
        ' 학기 필터링 JSON 생성 함수
        ' =====================================================================
        Private Function FilterJsonBySemester(fullJson As String, semester As String) As String
            ' The text is scanned by hand rather than parsed. Input without a "weeks":[ key
            ' returns "".
            Const weeksKey As String = """weeks"":["
            Dim ws As Integer = fullJson.IndexOf(weeksKey)
            If ws < 0 Then Return ""
            ws += weeksKey.Length
            Dim sb As New System.Text.StringBuilder()
            sb.Append("{""weeks"":[")
            Dim pos As Integer = ws
            Dim first As Boolean = True
            Dim total As Integer = 0
            While pos < fullJson.Length
                ' Spaces, commas, CR and LF between week objects are skipped. Any other character
                ' that does not open an object, such as a tab, ends the scan early.
                While pos < fullJson.Length AndAlso (fullJson(pos) = " "c OrElse fullJson(pos) = ","c OrElse fullJson(pos) = vbCr(0) OrElse fullJson(pos) = vbLf(0))
                    pos += 1
                End While
                If pos >= fullJson.Length OrElse fullJson(pos) = "]"c Then Exit While
                If fullJson(pos) <> "{"c Then Exit While
                ' The result is used as the index of the week object's closing brace, so the
                ' substring runs from "{" to "}" inclusive. A negative result stops the scan.
                Dim be As Integer = FindMatchingBrace(fullJson, pos)
                If be < 0 Then Exit While
                Dim weekJson As String = fullJson.Substring(pos, be - pos + 1)
                pos = be + 1
                ' The month comes from the digits before the first dot of the period value. A
                ' missing or unparseable period gives 0, so that week fits neither semester.
                Dim pv As String = ExtractJsonString(weekJson, "period")
                Dim m As Integer = 0
                If pv <> "" Then
                    Dim di As Integer = pv.IndexOf(".")
                    If di > 0 Then Integer.TryParse(pv.Substring(0, di).Trim(), m)
                End If
                Dim is1 As Boolean = (m >= 3 AndAlso m <= 7)
                Dim is2 As Boolean = (m >= 8 OrElse (m >= 1 AndAlso m <= 2))
                ' Only "1학기" and "2학기" select weeks. Any other semester value keeps none and
                ' returns "".
                If (semester = "1학기" AndAlso is1) OrElse (semester = "2학기" AndAlso is2) Then
                    If Not first Then sb.Append(",")
                    first = False
                    sb.Append(weekJson)
                    ' totalDays is the sum of the "days" values of the kept weeks only. Keeping
                    ' weeks with 5 and 4 days writes "totalDays":9, and a missing or non-numeric
                    ' value adds 0.
                    Dim dv As String = ExtractJsonValue(weekJson, "days") : Dim d As Integer = 0 : Integer.TryParse(dv, d) : total += d
                End If
            End While
            ' The doubled closing brace in the format string produces a single "}" after the
            ' number.
            sb.AppendFormat("],""totalDays"":{0}}}", total)
            ' When no week matched, the result is "" rather than an empty weeks array, which
            ' MergeSemesterJson treats as missing.
            Return If(first, "", sb.ToString())
        End Function

        ''' <summary>
        ''' Concatenates two semester JSON strings into one weeks array and adds their totalDays
        ''' values.
        ''' </summary>
        Private Function MergeSemesterJson(sem1 As String, sem2 As String) As String
            Try
                ' Strings under 20 characters count as missing, so the other side is returned
                ' unchanged. When both are missing, sem2 is returned, or "" if sem2 is Nothing.
                If String.IsNullOrEmpty(sem1) OrElse sem1.Length < 20 Then Return If(sem2, "")
                If String.IsNullOrEmpty(sem2) OrElse sem2.Length < 20 Then Return sem1
                Dim w1 As String = InnerWeeks(sem1), w2 As String = InnerWeeks(sem2)
                If w1 = "" Then Return sem2
                If w2 = "" Then Return sem1
                Dim d1 As Integer = 0 : Dim d2 As Integer = 0
                Integer.TryParse(ExtractJsonValue(sem1, "totalDays"), d1)
                Integer.TryParse(ExtractJsonValue(sem2, "totalDays"), d2)
                ' With totalDays 80 and 90 the result is {"weeks":[w1,w2],"totalDays":170}. Week
                ' order is always sem1 first, then sem2.
                Return "{""weeks"":[" & w1 & "," & w2 & "],""totalDays"":" & (d1 + d2) & "}"
            Catch
                ' On any error the first semester's text is returned, or "" if it is Nothing.
                Return If(sem1, "")
            End Try
        End Function

        ''' <summary>
        ''' Returns the trimmed text between the "weeks":[ key and the last "]" in the string.
        ''' Returns "" when the key is missing, the array is empty, or an error occurs.
        ''' </summary>
        Private Function InnerWeeks(json As String) As String
            Try
                Const k As String = """weeks"":["
                Dim s As Integer = json.IndexOf(k)
                If s < 0 Then Return ""
                s += k.Length
                ' The last "]" is used, so nested arrays inside week objects stay whole. For
                ' FilterJsonBySemester output this is the weeks closer, because totalDays follows
                ' with no bracket.
                Dim ls As Integer = json.LastIndexOf("]"c)
                If ls <= s Then Return ""
                Return json.Substring(s, ls - s).Trim()
            Catch
                Return ""
            End Try
        End Function

        ' ===== 찾기 토글 기능 =====
        Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
            ' Skipped during loads and while the combo is being filled programmatically, so only
            ' real user picks trigger a search.
            If isLoading OrElse _suppressSubjectEvent Then Return
            If cboSubject.SelectedItem Is Nothing Then Return

            ' An active highlight is cleared and the flag reset first. OnSubjectFindClick then
            ' runs its activate branch for the new subject instead of toggling the search off.
            If subjectFindActive Then ClearSubjectHighlight() : subjectFindActive = False
            OnSubjectFindClick(Nothing, EventArgs.Empty)
            시수표초점(cboSubject.SelectedItem.ToString().Trim())
        End Sub

        ' ===== 시수표초점: 학급시수표에서 메인시트 과목키와 매칭하여 초점+배경색 =====
        ' pick: "봄9" 또는 "기보2-3" (메인시트 R1 셀과 동일한 형식)
        Private Sub 시수표초점(pick As String)
            ' Errors here are swallowed, so a failed focus leaves the hours table as it was
            ' without interrupting the combo change.
            Try
                If fpHoursSummary Is Nothing OrElse fpHoursSummary.Sheets.Count = 0 Then Return
                Dim ss As SheetView = fpHoursSummary.ActiveSheet
                If ss Is Nothing Then Return

                ' 이전 초점/배경색 복원
                If _초점행 >= 0 AndAlso _초점행 < ss.RowCount AndAlso _초점열 >= 0 AndAlso _초점열 < ss.ColumnCount Then
                    Try : ss.Cells(_초점행, _초점열).BackColor = _초점원색 : Catch : End Try
                End If
                ' The remembered cell is forgotten before the new lookup. If no column matches, no
                ' stale cell is restored next time.
                _초점행 = -1 : _초점열 = -1

                ' 과목키 파싱
                Dim code As String = "" : Dim grade As Integer = 0 : Dim cls As Integer = 0
                ParseJeondamKey(pick, code, grade, cls)

                ' 시수표 헤더 형식으로 변환: 코드 + 학년 + "-" + 반
                Dim pickDisplay As String = pick
                ' When the key gives both a grade and a class, the header text is rebuilt as code,
                ' grade, "-" and class. Otherwise the pick text is compared with the header as is.
                If grade > 0 AndAlso cls > 0 Then pickDisplay = code & grade & "-" & cls

                ' 시수표 0행 헤더에서 초점 열 찾기 (col 1~=과목)
                Dim focusCol As Integer = -1
                ' Column 0 is skipped, and only the first matching header in row 0 is used.
                For col As Integer = 1 To ss.ColumnCount - 1
                    If If(ss.Cells(0, col).Value, "").ToString() = pickDisplay Then
                        focusCol = col : Exit For
                    End If
                Next
                If focusCol < 0 Then Return

                ' 학기에 해당하는 행: 1학기→1, 2학기→4, 연간→7
                Dim focusRow As Integer = If(hakki = "1학기", 1, If(hakki = "2학기", 4, 7))

                ' 초점 셀 기억 후 연한 파랑 (190,216,245) 배경색 적용
                _초점행 = focusRow : _초점열 = focusCol
                ' The cell's own color is saved before tinting, so the next call can restore it
                ' exactly.
                _초점원색 = ss.Cells(focusRow, focusCol).BackColor
                ss.Cells(focusRow, focusCol).BackColor = Color.FromArgb(190, 216, 245)

                ' SetActiveCell로 셀 포커스 표시
                Try : ss.SetActiveCell(focusRow, focusCol) : fpHoursSummary.ShowActiveCell(VerticalPosition.Nearest, HorizontalPosition.Nearest) : fpHoursSummary.Invalidate() : Catch : End Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Resets only cells whose background equals highlightColor. Other colored cells, such as
        ''' holiday or vacation fills, keep their colors.
        ''' </summary>
        Private Sub ClearSubjectHighlight()
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
            Dim s = SpreadView.ActiveSheet
            For r As Integer = 2 To s.RowCount - 1
                For c As Integer = 8 To 67
                    ' The scan covers columns 8 to 67.
                    If s.Cells(r, c).BackColor = highlightColor Then s.Cells(r, c).BackColor = Color.Empty
                Next
            Next
        End Sub

        ' ===== 찾기: 콤보박스 선택 과목의 셀 하이라이트 =====
        Private Sub OnSubjectFindClick(sender As Object, e As EventArgs)
            ' The button toggles. The first press highlights matches and switches the caption to
            ' "취소", and the next press removes them.
            If Not subjectFindActive Then
                ' ── 찾기 활성화 ──────────────────────────────────────────────
                If cboSubject.SelectedItem Is Nothing Then Return
                If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return

                ' 과목키 파싱 (예: "봄9" → code="봄", grade=9)
                Dim pickKey As String = cboSubject.SelectedItem.ToString().Trim()
                Dim pickCode As String = "" : Dim pickGrade As Integer = 0 : Dim pickCls As Integer = 0
                ParseJeondamKey(pickKey, pickCode, pickGrade, pickCls)
                ' Used only when the pick has no parseable grade. The match then falls back to
                ' comparing first characters.
                Dim pickFirstChar As String = Strings.Left(pickKey, 1)  ' 하위 호환용

                Dim s As SheetView = SpreadView.ActiveSheet
                Dim matchCount = 0

                For r As Integer = 2 To s.RowCount - 1
                    For c As Integer = 8 To 67
                        Dim cellVal As String = SafeGetText(s, r, c).Trim()
                        If cellVal = "" Then Continue For

                        Dim matched As Boolean = False
                        If pickGrade > 0 Then
                            ' 파싱 성공: 각 줄의 과목키를 파싱하여 정확히 비교
                            Dim lines() As String = cellVal.Split(New Char() {CChar(vbLf)}, StringSplitOptions.RemoveEmptyEntries)
                            For Each ln As String In lines
                                Dim lnCode As String = "" : Dim lnGrade As Integer = 0 : Dim lnCls As Integer = 0
                                ParseJeondamKey(ln.Trim(), lnCode, lnGrade, lnCls)
                                ' A pick without a class (class 0) matches every class of the same
                                ' code and grade. A pick with a class matches that class only.
                                If lnCode = pickCode AndAlso lnGrade = pickGrade AndAlso (pickCls = 0 OrElse lnCls = pickCls) Then
                                    matched = True : Exit For
                                End If
                            Next
                        Else
                            ' 파싱 실패(교과전담 등) — 레거시: 첫 글자만 비교
                            matched = Strings.Left(cellVal, 1) = pickFirstChar
                        End If

                        If matched Then
                            s.Cells(r, c).BackColor = highlightColor
                            ' matchCount counts highlighted cells, not matching lines.
                            matchCount += 1
                        End If
                    Next
                Next

                ' 상태바에 결과 표시
                infoLabel.Text = $"'{pickKey}' 검색 결과: {matchCount}개 발견"

                ' subjectFindActive is set only after a successful scan. An early Return with no
                ' selection or sheet leaves the search inactive.
                btnSubjectFind.Text = "취소"
                subjectFindActive = True
            Else
                ' ── 찾기 취소 ──────────────────────────────────────────────
                If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
                Dim s = SpreadView.ActiveSheet
                ' Same reset as ClearSubjectHighlight, with the button caption and info label also
                ' restored.
                For r As Integer = 2 To s.RowCount - 1
                    For c As Integer = 8 To 67
                        If s.Cells(r, c).BackColor = highlightColor Then
                            s.Cells(r, c).BackColor = Color.Empty
                        End If
                    Next
                Next

                btnSubjectFind.Text = "찾기"
                subjectFindActive = False

                ' 상태바 원래 문구로 복원
                UpdateInfoLabel()
            End If
        End Sub

        ' ===== 정보 표시 헬퍼 =====
        Private Sub UpdateInfoLabel()
            ' The label shows the teacher, the current hakki and the school year. It must be
            ' refreshed after every semester change.
            infoLabel.Text = $"전담교사 {If(teacherName, "")}  |  {hakki}  |  {AppSettings.gYear}학년도"
        End Sub

        ' ===== 하단 푸터 (버전 + 수업 대상 + 저장이력) =====
        Private Sub UpdateFooter()
            ' The save-history text and the latest entry from 저장이력 are each appended only when
            ' non-empty. A failure reading the latest entry leaves the rest of the footer intact.
            Dim sb As String = $"  VERSION {AppSettings.MyVer}  |  전담교사 {If(teacherName, "")}  |  전담연간시간표  |  수업 대상 {selectedGrade}-{selectedBan}"
            Dim s As String = ReadLastSaveHistory()
            If s <> "" Then sb &= "  |  " & s
            Try
                Dim 저장이력문자열 As String = 저장이력.최근(이력구분())
                If 저장이력문자열 <> "" Then sb &= "  |  최종 저장: " & 저장이력문자열
            Catch : End Try
            footerLabel.Text = sb
        End Sub


        ' ===== [이력] 버튼 =====
        Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
            저장이력.보기(Me, 이력구분(), If(teacherName, "").Trim() & " 전담 연간시간표 저장 이력")
        End Sub

        ''' <summary>
        ''' The same key is used by the footer and the history button, so both show the history of
        ''' this teacher's annual timetable.
        ''' </summary>
        Private Function 이력구분() As String
            Return "전담연간시간표|" & If(teacherName, "").Trim()
        End Function

        ' ===== 셀 텍스트 안전 조회 =====
        Private Function SafeGetText(s As SheetView, row As Integer, col As Integer) As String
            ' Always returns trimmed text, and "" for cells out of range, null values or any read
            ' error. Callers therefore compare against "" without null checks.
            Try
                ' Only the upper bounds are tested. A negative index is caught by the Try and also
                ' returns "".
                If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
                Dim v As Object = s.Cells(row, col).Value
                If v Is Nothing Then Return ""
                Return v.ToString().Trim()
            Catch
                Return ""
            End Try
        End Function

        ' =====================================================================
        ' [입학초기] 적용 - 첫 6주, 요일마다 10셀을 비우고 앞 4셀에 입력
        ' 앞 2셀: '창'(최대 20칸, 이후 '통'), 다음 2셀: '국' / 최대 72칸
        ' =====================================================================
        Private Sub Apply입학초기(s As SheetView)
            ' filled counts written cells across the whole fill, and changCount counts the "창"
            ' cells placed so far.
            Dim filled As Integer = 0
            Dim changCount As Integer = 0
            ' Weeks are rows 2 to 7. The fill stops early if the sheet has fewer rows.
            For weekIdx As Integer = 0 To 5
                Dim row As Integer = 2 + weekIdx
                If row >= s.RowCount Then Return
                For dIdx As Integer = 0 To 4
                    Dim baseCol As Integer = dayCols(dIdx)

                    ' 요일 블록 비우기 (공휴일/방학 제외)
                    For sp As Integer = 0 To 9
                        Dim col As Integer = baseCol + sp
                        If col < s.ColumnCount Then
                            Dim tagStr As String = ""
                            If s.Cells(row, col).Tag IsNot Nothing Then tagStr = s.Cells(row, col).Tag.ToString()
                            ' Holiday and vacation cells are neither cleared nor filled, and they
                            ' do not count toward the limits.
                            If tagStr = "holiday" OrElse tagStr = "vacation" Then Continue For
                            s.Cells(row, col).Value = ""
                        End If
                    Next

                    ' 앞 4셀 입력
                    For sp As Integer = 0 To 3
                        Dim col As Integer = baseCol + sp
                        If col < s.ColumnCount Then
                            Dim tagStr As String = ""
                            If s.Cells(row, col).Tag IsNot Nothing Then tagStr = s.Cells(row, col).Tag.ToString()
                            If tagStr = "holiday" OrElse tagStr = "vacation" Then Continue For
                            If sp < 2 Then
                                ' With no skipped cells, 20 "창" cells fill the first two periods
                                ' of every day in the first two weeks. From then on those periods
                                ' get "통".
                                If changCount < 20 Then
                                    s.Cells(row, col).Value = "창"
                                    changCount += 1
                                Else
                                    s.Cells(row, col).Value = "통"
                                End If
                            Else
                                s.Cells(row, col).Value = "국"
                            End If
                            ' With no skipped cells each day adds 4 and each week 20. The limit of
                            ' 72 is reached after the Wednesday of the fourth week.
                            filled += 1
                        End If
                    Next
                    ' The limit is tested only after a whole day block. When cells were skipped,
                    ' the total can end a few cells above 72, and days after the stop are neither
                    ' cleared nor filled.
                    If filled >= 72 Then Exit For
                Next
                If filled >= 72 Then Return
            Next
        End Sub

    End Class
End Namespace
