' Reads a specialist teacher's base timetable for a semester and caches it per teacher and
' semester. The server plan document is tried first and the migrated local table second. From
' those rows the file builds the subject combo items, the default grade and class, and the
' (period, day) to grade map used for grid cells. GetTeacherSubjectList,
' SetDefaultGradeBanForTeacher, BuildPeriodDayToGradeMap and HeadlessVerifyReport all read rows
' through GetBasicTimetableRows, so later calls reuse cached tables until ClearBasicCache runs.
' BuildPeriodDayToGradeMap must run before GetTargetGradeForCell, which only reads that map. The
' rest handles form load, placement of the hours-summary window, and the save, register and
' live-share buttons.
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    '───────────────────────────────────────────────────────────────
    ' 상태 변수
    '───────────────────────────────────────────────────────────────

    '───────────────────────────────────────────────────────────────
    ' 상수 — 5요일, 요일당 10교시(+1열 구분선), 열 너비
    '───────────────────────────────────────────────────────────────

    ' ── 성능/정본성 캐시 ────────────────────────────────────────
    ' 서버 교사목록 id 매핑 캐시 (name → serverTeacherId). 최초 1회.
    ' 문서(trio:teacher:timetable) 행 캐시 키=교사|학기 → 표본데이터포맷(요일/교시/과목/대상학년/대상반) 행.
    ' 마지막 조회 출처(디버그/진단용)
    ' LoadJeondamPlanToGrid 재진입 방지(서버 문서 조회 시 간섭 차단)

#Region "시간표 읽기 (기본시간표 기반 — '전담시간표 보내기' 구조와 동일)"

    ' ══════════════════════════════════════════════════════════════
    ' ★★★ 표본데이터포맷 ★★★ (기본시간표 2무0학기.XLSX / 특수시간)
    '   요일: "월"~"금"  |  교시: 1~N  |  과목: "R(자유)", "S(체육)" 등
    '   대상학년: 1~6  |  대상반: 1~N (학년당 최대 반 수, 반순환 제한 없음)
    '   반순환요일/반순환기간은 UI/설정으로만 존재하며 DB에는 저장하지 않음
    ' ══════════════════════════════════════════════════════════════

    ''' <summary>
    ''' 교사의 과목 목록을 반환 (기본시간표 대상학년/반 기반).
    ''' - 기본시간표에서 해당 교사의 행을 찾아 대상학년/반으로 분류
    ''' - VB6 get교과: 학년당 하나의 과목이지만, MIS는 복수 담당 허용
    ''' </summary>
    Private Function GetTeacherSubjectList() As List(Of String)
        Dim result As New List(Of String)
        ' An empty teacher name returns an empty list without touching the cache or the server.
        If String.IsNullOrEmpty(teacherName) Then Return result
        Try
            Dim table = GetBasicTimetableRows(hakki)
            ' When the current semester has no rows (for example the 연간 view or an empty 2학기), the
            ' 1학기 table is used instead.
            If table Is Nothing OrElse table.Rows.Count = 0 Then
                table = GetBasicTimetableRows("1학기")
            End If
            If table Is Nothing Then Return result
            ' 과목 약칭 + 학년 + 반 → 중복 제거
            Dim seen As New HashSet(Of String)
            For Each row As DataRow In table.Rows
                Dim subName = row("과목").ToString().Trim()
                Dim grade As Integer = 0
                Dim cls As Integer = 0
                If table.Columns.Contains("대상학년") Then Integer.TryParse(row("대상학년").ToString(), grade)
                If table.Columns.Contains("대상반") Then Integer.TryParse(row("대상반").ToString(), cls)
                ' Rows with no subject, or a grade that is missing or not numeric, are skipped. A
                ' class of 0 is kept and produces a grade-wide item.
                If subName = "" OrElse grade = 0 Then Continue For
                Dim abbr = GetSubjectAbbr(subName)
                Dim itemText As String
                ' For a row in grade 5, class 2, the item is the abbreviation followed by "5-2".
                ' With class 0 it is the abbreviation followed by "5학년".
                If cls > 0 Then
                    itemText = $"{abbr}{grade}-{cls}"
                Else
                    itemText = $"{abbr}{grade}학년"
                End If
                If Not seen.Contains(itemText) Then
                    seen.Add(itemText)
                    result.Add(itemText)
                End If
            Next
            ' 학년 순 정렬
            result.Sort()
        Catch ex As Exception
            Debug.WriteLine("GetTeacherSubjectList 오류: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>문자열에서 처음 나오는 숫자열을 정수로 반환. 없으면 0.</summary>
    Private Shared Function FirstInt(s As String) As Integer
        ' "3교시" gives 3, "abc" gives 0. A digit run too large for Integer makes Integer.Parse
        ' throw, so callers must absorb it.
        If String.IsNullOrEmpty(s) Then Return 0
        Dim m As Match = Regex.Match(s, "\d+")
        If m.Success Then
            Return Integer.Parse(m.Value)
        Else
            Return 0
        End If
    End Function

    ' ══════════════════════════════════════════════════════════════
    ' 정본성 캐시 레이어
    '   연간/2학기/1학기는 모두 학기별 기본시간표(정본)에서 파생
    '   → 기본시간표(전담시간표 보내기)로 작성·저장한 내용과
    '     연간/2학기/1학기 조회 결과가 layout·데이터 모두 동일.
    '   * 반복 호출 캐시 + 순차 폴백.
    ' ══════════════════════════════════════════════════════════════

    ''' <summary>
    ''' 서버 교사목록 id 매핑(이름 → 서버 ID). 최초 1회 조회 후 캐시.
    ''' </summary>
    Private Function ResolveServerTeacherId(name As String) As String
        Try
            ' The dictionary is assigned before loading. If TukTeacherLoad throws, the cache is
            ' cleared so the next call loads it again.
            If _teacherIdCache Is Nothing Then
                _teacherIdCache = New Dictionary(Of String, String)(StringComparer.Ordinal)
                Dim school As String = (AppSettings.gSchool & "").Trim()
                ' The school name gets the 초등학교 suffix when it lacks it, so both short and full
                ' names reach the server in the same form.
                If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                Dim teachers = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), school, tyear)
                If teachers IsNot Nothing Then
                    For Each t In teachers
                        Dim tnm As String = If(t.ContainsKey("name"), t("name"), "").Trim()
                        Dim tid As String = If(t.ContainsKey("id"), t("id"), "").Trim()
                        ' When a name appears more than once, the first id wins. Empty names are
                        ' never stored, so an empty lookup always returns "".
                        If tnm <> "" AndAlso Not _teacherIdCache.ContainsKey(tnm) Then _teacherIdCache(tnm) = tid
                    Next
                End If
            End If
            Dim k As String = (name & "").Trim()
            If _teacherIdCache.ContainsKey(k) Then Return _teacherIdCache(k)
        Catch
            _teacherIdCache = Nothing
        End Try
        ' Reached when the name is unknown or loading failed. An empty id makes
        ' GetBasicTimetableRows skip the server.
        Return ""
    End Function

    ''' <summary>
    ''' 서버 표본데이터포맷(요일 월~금 / 교시 / 과목 / 대상학년 / 대상반)을
    ''' 로컬 기본시간표 DataTable 형(요일 "월"~"금" / 교시 1-base / 과목 / 대상학년 / 대상반)으로 변환.
    ''' '전담시간표 보내기'가 기본시간표 xlsx 행을 만드는 것과 동일한 구조.
    ''' </summary>
    Private Shared Function BuildLocalShapeFromPlan(plan As List(Of Dictionary(Of String, String))) As DataTable
        Dim dt As New DataTable()
        dt.Columns.Add("요일", GetType(String))
        dt.Columns.Add("교시", GetType(Integer))
        dt.Columns.Add("과목", GetType(String))
        dt.Columns.Add("대상학년", GetType(Integer))
        dt.Columns.Add("대상반", GetType(Integer))
        Dim dayArr() As String = {"월", "화", "수", "목", "금"}
        ' A Nothing plan yields an empty table with all five columns, which callers treat as "no
        ' server data".
        If plan Is Nothing Then Return dt
        For Each row In plan
            ' The server day and time are 0-based. A missing key reads as "" and therefore as 0,
            ' which means Monday and period 1.
            Dim dIdx As Integer = FirstInt(If(row.ContainsKey("day"), row("day"), ""))
            Dim t As Integer = FirstInt(If(row.ContainsKey("time"), row("time"), ""))
            If dIdx < 0 OrElse dIdx > 4 Then Continue For
            Dim subj As String = If(row.ContainsKey("subject"), row("subject"), "")
            If String.IsNullOrWhiteSpace(subj) Then Continue For
            Dim g As Integer = FirstInt(If(row.ContainsKey("grade"), row("grade"), ""))
            Dim c As Integer = FirstInt(If(row.ContainsKey("cls"), row("cls"), ""))
            ' For example, day "2", time "3", grade "5", cls "2" becomes the row 수, 4, subject, 5,
            ' 2.
            dt.Rows.Add(dayArr(dIdx), t + 1, subj, g, c)
        Next
        Return dt
    End Function

    ''' <summary>
    ''' [소스 정본성 락인] 조회 소스 우선순위 — '전담시간표 보내기'로 작성한 데이터와 동일:
    ''' 1) 서버 문서(trio:teacher:timetable)
    ''' 2) 로컬 전담교사기본시간표(Get전담교사기본시간표) — VB6 이관 개인자료(기본시간표 xlsx 파싱 결과)
    ''' </summary>
    Private Function GetBasicTimetableRows(hk As String) As DataTable
        ' The cache key joins teacher and semester, e.g. a teacher name with "2학기". Results of
        ' Nothing are cached too, so a failed lookup is not retried until ClearBasicCache.
        Dim ck As String = teacherName & "|" & hk
        Dim hit As DataTable = Nothing
        ' On a cache hit _basicFrom is left as it was after the last uncached lookup.
        If _basicCache.TryGetValue(ck, hit) Then Return hit

        Dim result As DataTable = Nothing
        _basicFrom = "없음"

        ' (1) 서버 문서 — 정본
        Try
            ' Any exception here is swallowed, including an overflow from FirstInt inside
            ' BuildLocalShapeFromPlan. In that case result stays Nothing and the local fallback
            ' below runs.
            If DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi() AndAlso Not String.IsNullOrEmpty(teacherName) Then
                Dim srvTeacherId As String = ResolveServerTeacherId(teacherName)
                If Not String.IsNullOrEmpty(srvTeacherId) Then
                    Dim school As String = (AppSettings.gSchool & "").Trim()
                    If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                    Dim plan = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), school, tyear, hk, srvTeacherId)
                    If plan IsNot Nothing Then
                        result = BuildLocalShapeFromPlan(plan)
                        ' A plan that converts to zero rows leaves result as an empty table, which
                        ' the check below still treats as missing.
                        If result IsNot Nothing AndAlso result.Rows.Count > 0 Then _basicFrom = "정본(전담 기본시간표·서버)"
                    End If
                End If
            End If
        Catch
        End Try

        ' (2) 로컬 전담교사기본시간표 — VB6 이관 개인자료(서버 정본 부재 시 폴백)
        If result Is Nothing OrElse result.Rows.Count = 0 Then
            Try
                ' The local table is consulted only for teachers flagged as migrated for this
                ' year.
                If DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Is이관전담교사(teacherName, tyear) Then
                    Dim local As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get전담교사기본시간표(teacherName, hk, tyear)
                    If local IsNot Nothing AndAlso local.Rows.Count > 0 Then
                        result = local
                        _basicFrom = "이관자료(로컬 전담교사기본시간표 — VB6 개인자료 이관)"
                    End If
                End If
            Catch
            End Try
        End If

        ' The stored table may be empty, Nothing, server-shaped or local-shaped. Callers check for
        ' the 대상학년 column before reading it.
        _basicCache(ck) = result
        Return result
    End Function

    ''' <summary>외부 데이터 편집기(DB Browser 등) 수정 후 즉시 반영하려면 캐시 비움.</summary>
    Private Sub ClearBasicCache()
        ' The next GetBasicTimetableRows call for each teacher and semester then goes back to the
        ' server and local sources.
        _basicCache.Clear()
    End Sub

    ''' <summary>
    ''' headless 자가검증 텍스트 리포트 — UI 없이 '전담연간시간표'의
    ''' 데이터 파이프라인·서버경유 상태·그리드 내용을 보고.
    ''' </summary>
    Public Function HeadlessVerifyReport() As String
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("=== 085 전담연간시간표 자가검증 ===")
        sb.AppendLine("교사명: " & (If(teacherName, "(없음)")))
        sb.AppendLine("서버경유(UseServerApi): " & DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi().ToString())
        ' Calling this may trigger the one-time server teacher list load as a side effect.
        sb.AppendLine("서버 teacher id: '" & ResolveServerTeacherId(teacherName) & "'")
        sb.AppendLine("담당 학년/반(기본선택): " & selectedGrade & "학년 " & selectedBan & "반")
        sb.AppendLine("학기: " & hakki & "  연도: " & tyear)

        ' 1) 데이터 파이프라인
        For Each sem In {"1학기", "2학기"}
            ' This fills the basic cache for both semesters as a side effect, the same way the
            ' form's own setup calls do.
            Dim dt = GetBasicTimetableRows(sem)
            sb.AppendLine($"[{sem}] 기본시간표 행수: " & If(dt Is Nothing, "null", dt.Rows.Count.ToString()))
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    sb.AppendLine($"    {r("요일")} {r("교시")}교시 {r("과목")} → 대상 {r("대상학년")}-{r("대상반")}")
                Next
            End If
        Next
        sb.AppendLine("_allTargetGrades: [" & String.Join(",", _allTargetGrades) & "]")

        ' 2) 그리드 내용(SpreadView)
        Try
            Dim sh As SheetView = SpreadView.ActiveSheet
            Dim filled As Integer = 0
            If sh IsNot Nothing Then
                ' Counts non-empty cells in columns 8 through 67 from row 2 down. The column bound
                ' check keeps narrower sheets from reading past the last column.
                For r As Integer = 2 To sh.RowCount - 1
                    For c As Integer = 8 To 67
                        If c < sh.ColumnCount AndAlso Not String.IsNullOrEmpty(SafeGetText(sh, r, c)) Then filled += 1
                    Next
                Next
                sb.AppendLine($"그리드: {sh.RowCount}행 × {sh.ColumnCount}열, 채워진 수업칸 ≈ {filled}")
                ' 경계주만 덤프: 7교사→8교사 전환(2학기) 구간
                For r As Integer = 2 To sh.RowCount - 1
                    ' The text of columns 1 and 2 is joined and matched on the substrings 7.2, 8.1
                    ' or 8.2 to pick which rows to dump.
                    Dim wk As String = SafeGetText(sh, r, 1) & SafeGetText(sh, r, 2)
                    If wk.Contains("7.2") OrElse wk.Contains("8.1") OrElse wk.Contains("8.2") Then
                        Dim sb2 As New System.Text.StringBuilder("[경계주] " & wk.PadRight(12) & " | ")
                        ' For each of the five days, counts filled cells in the ten columns
                        ' starting at dayCols(d). A dumped line ends with five counts such as "3 0
                        ' 2 1 4".
                        For d = 0 To 4
                            Dim n = 0
                            For i = 0 To 9
                                Dim c = dayCols(d) + i
                                If c < sh.ColumnCount AndAlso SafeGetText(sh, r, c) <> "" Then n += 1
                            Next
                            sb2.Append(CStr(n) & " ")
                        Next
                        sb.AppendLine(sb2.ToString())
                    End If
                Next
            Else
                sb.AppendLine("그리드: ActiveSheet 없음")
            End If
        Catch ex As Exception
            ' Grid errors go into the report so the text is still returned.
            sb.AppendLine("그리드 집계 오류: " & ex.Message)
        End Try

        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 기본시간표 대상학년/반에서 가장 낮은 학년·반을 기본 선택. 없으면 1학년 1반.
    ''' </summary>
    Private Sub SetDefaultGradeBanForTeacher()
        If Not String.IsNullOrEmpty(teacherName) Then
            Try
                Dim minGrade As Integer = -1
                Dim minCls As Integer = -1
                For Each sem In {"1학기", "2학기"}
                    Dim tb = GetBasicTimetableRows(sem)
                    If tb Is Nothing OrElse tb.Rows.Count = 0 Then Continue For
                    For Each row As DataRow In tb.Rows
                        ' Rows from both semesters compete. The lowest grade wins, then the lowest
                        ' class within that grade.
                        Dim g As Integer = 0, c As Integer = 0
                        If tb.Columns.Contains("대상학년") Then Integer.TryParse(row("대상학년").ToString(), g)
                        If tb.Columns.Contains("대상반") Then Integer.TryParse(row("대상반").ToString(), c)
                        ' Grades outside 1 to 6 are ignored, and a missing class counts as 1.
                        If g < 1 OrElse g > 6 Then Continue For
                        If c < 1 Then c = 1
                        ' For rows (3,2), (2,0), (2,1) in that order: the first sets 3/2, the
                        ' second becomes 2/1 and wins on grade, and the third ties on both values,
                        ' so the result is grade 2, class 1.
                        If minGrade = -1 OrElse g < minGrade OrElse (g = minGrade AndAlso c < minCls) Then
                            minGrade = g : minCls = c
                        End If
                    Next
                Next
                If minGrade >= 1 Then
                    selectedGrade = minGrade
                    selectedBan = If(minCls >= 1, minCls, 1)
                End If
            Catch
            End Try
        End If
        ' These clamps run even when no rows were found or the teacher name is empty, so a valid
        ' grade and class are always left selected.
        If selectedGrade < 1 OrElse selectedGrade > 6 Then selectedGrade = 1
        ' Class numbers above 12 or below 1 reset to 1.
        If selectedBan < 1 OrElse selectedBan > 12 Then selectedBan = 1
    End Sub

    ''' <summary>
    ''' 기본시간표에서 (교시위치, 요일) → 대상학년 매핑 구축 (연간/2학기 저장용).
    ''' VB6: 셀 단위 학년 기록. NET: 기본시간표 행(요일/교시/대상학년)에서 역추적.
    ''' </summary>
    Private Sub BuildPeriodDayToGradeMap()
        ' Both collections are rebuilt from scratch each call, so stale entries from a previous
        ' teacher do not survive.
        _periodDayToGrade.Clear()
        _allTargetGrades.Clear()
        If String.IsNullOrEmpty(teacherName) Then Return
        Try
            Dim dayToIdx = New Dictionary(Of String, Integer) From {
                {"월", 0}, {"화", 1}, {"수", 2}, {"목", 3}, {"금", 4}
            }
            For Each sem In {"1학기", "2학기"}
                Dim tb = GetBasicTimetableRows(sem)
                If tb Is Nothing OrElse tb.Rows.Count = 0 Then Continue For
                For Each row As DataRow In tb.Rows
                    Dim grade As Integer = 0
                    If tb.Columns.Contains("대상학년") Then Integer.TryParse(row("대상학년").ToString(), grade)
                    If grade = 0 Then Continue For
                    ' The grade is recorded before the day and period checks, so a row with a bad
                    ' day or period still counts as a target grade.
                    _allTargetGrades.Add(grade)

                    Dim dayStr = row("요일").ToString().Trim()
                    Dim period As Integer = 0
                    Integer.TryParse(row("교시").ToString(), period)
                    ' Only 월 to 금 and periods 1 to 10 map to a cell. Other rows contribute only to
                    ' _allTargetGrades.
                    If dayToIdx.ContainsKey(dayStr) AndAlso period >= 1 AndAlso period <= 10 Then
                        ' For example, 수 3교시 with grade 4 stores the key "2,2" with value 4.
                        Dim key = $"{period - 1},{dayToIdx(dayStr)}"  ' 교시 0-base + 요일
                        ' 1학기 rows are read first, so when both semesters fill the same slot the
                        ' 1학기 grade is kept.
                        If Not _periodDayToGrade.ContainsKey(key) Then
                            _periodDayToGrade(key) = grade
                        End If
                    End If
                Next
            Next
            ' With no target rows at all, the currently selected grade becomes the only target.
            If _allTargetGrades.Count = 0 Then _allTargetGrades.Add(selectedGrade)
        Catch ex As Exception
            Debug.WriteLine("BuildPeriodDayToGradeMap 오류: " & ex.Message)
            If _allTargetGrades.Count = 0 Then _allTargetGrades.Add(selectedGrade)
        End Try
    End Sub

    ''' <summary>
    ''' 셀 열 번호 → 해당 위치의 대상학년을 반환.
    ''' VB6: 주차열 → 주차/개월/연도 계산
    ''' NET: 요일 열 범위 → (교시, 요일) → 기본시간표 역매핑
    ''' </summary>
    Private Function GetTargetGradeForCell(col As Integer) As Integer
        For dayIdx As Integer = 0 To 4
            Dim startCol = dayCols(dayIdx)
            ' Each day owns ten columns starting at dayCols(dayIdx). A col equal to dayCols(2)+3
            ' gives periodIdx 3 and the key "3,2".
            If col >= startCol AndAlso col < startCol + 10 Then
                Dim periodIdx = col - startCol  ' 0-base
                Dim key = $"{periodIdx},{dayIdx}"
                If _periodDayToGrade.ContainsKey(key) Then
                    Return _periodDayToGrade(key)
                End If
                ' Once the column's day block is found no other block is checked, even when its
                ' key is missing.
                Exit For
            End If
        Next
        Return selectedGrade  ' 폴백
    End Function

#End Region

#Region "교과 콤보"

    Private Sub SetupSemesterCombo()
        ' isLoading stays True through the SelectedIndex assignment below, so code reading the
        ' flag during that change sees loading in progress.
        isLoading = True
        cboSemester.Items.Clear()
        cboSemester.Items.Add("1학기")
        cboSemester.Items.Add("2학기")
        cboSemester.Items.Add("연간")
        ' 기본값: 연간
        cboSemester.SelectedIndex = 2
        isLoading = False
    End Sub

    ''' <summary>
    ''' 교과 콤보: 기본시간표 대상학년/반 기반으로 담당 교사 과목만 필터링.
    ''' 기본시간표가 없으면 학년별 기본 과목 목록 사용.
    ''' </summary>
    Private Sub SetupSubjectCombo()
        _suppressSubjectEvent = True
        Try
            SetupSubjectComboCore()
        Finally
            ' Finally restores the flag even if building the items throws, so subject selection
            ' events are not left blocked.
            _suppressSubjectEvent = False
        End Try
    End Sub

    Private Sub SetupSubjectComboCore()
        cboSubject.Items.Clear()

        Dim filtered As List(Of String) = Nothing
        Try
            ' A Nothing or empty list falls through to the grade-based default lists.
            filtered = GetTeacherSubjectList()
        Catch
        End Try

        If filtered IsNot Nothing AndAlso filtered.Count > 0 Then
            For Each item In filtered
                cboSubject.Items.Add(item)
            Next
        Else
            ' Grades up to 2, including 0 or negative, use subjects12. Grades 3 and 4 use
            ' subjects34, and everything above uses subjects56.
            Dim subjectList = If(selectedGrade <= 2, subjects12, If(selectedGrade <= 4, subjects34, subjects56))
            For Each abbr In subjectList
                cboSubject.Items.Add(abbr)
            Next
        End If

        ' Selecting the first item fires the combo's selection change while _suppressSubjectEvent
        ' is still True from the caller.
        If cboSubject.Items.Count > 0 Then cboSubject.SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' 교과 목록(과목약칭+학년-반)은 콤보박스 드롭다운으로 통합 제공됩니다.
    ''' 별도 학년/반 버튼 패널은 사용하지 않습니다.
    ''' </summary>
    Private Sub UpdateSubjectButtonsVisibility()
        Try
            subjectPanel.Visible = False
            ' Setting the height to 0 as well as hiding the panel means it takes no layout space.
            subjectPanel.Height = 0
        Catch
        End Try
    End Sub

#End Region

#Region "Form Load"

    ''' <summary>
    ''' 폼 로드: 창이 화면 작업영역 밖이면 안으로 옮긴 뒤 최대화하고,
    ''' 사시 패널 위치를 맞춤.
    ''' </summary>
    Private Sub JeondamYearTimetableForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim regPath As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            Dim savedW As Integer = My.Computer.Registry.GetValue(regPath, "JeondamSiganpyoWidth", -1)
            Dim savedH As Integer = My.Computer.Registry.GetValue(regPath, "JeondamSiganpyoHeight", -1)
            Dim savedState As Integer = CType(My.Computer.Registry.GetValue(regPath, "JeondamSiganpyoState", 0), Integer)

            ' Because this is always True, the form ends up maximized whether or not saved values
            ' exist.
            Dim hasSaved As Boolean = True  ' 항상 최대화

            ' 화면 안전 클램프
            Dim workArea As Rectangle = Screen.PrimaryScreen.WorkingArea
            ' Only the top-left corner is tested against the primary screen's working area.
            Dim onScreen As Boolean = (Me.Left >= workArea.Left AndAlso Me.Top >= workArea.Top AndAlso
                                       Me.Left < workArea.Right AndAlso Me.Top < workArea.Bottom)
            If Not onScreen Then
                ' The form is taken out of Maximized first so the new Location applies to its
                ' normal bounds.
                If Me.WindowState = FormWindowState.Maximized Then Me.WindowState = FormWindowState.Normal
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New Point(workArea.Left + 60, workArea.Top + 40)
            End If

            If hasSaved Then
                ' VB6: Form.WindowState = vbMaximized (전담시간표 시작메뉴 클릭 시 체크됨)
                Me.WindowState = FormWindowState.Maximized
            End If
        Catch
            ' Any failure in the registry reads or placement still leaves the form maximized.
            Me.WindowState = FormWindowState.Maximized
        End Try

        Try
            ' Deferred with BeginInvoke so the summary window is positioned after Load finishes
            ' and the form has its maximized size.
            Me.BeginInvoke(New MethodInvoker(AddressOf PositionSisuTopRight))
        Catch
        End Try
    End Sub

    Private Sub PositionSisuTopRight()
        Try
            ' Does nothing when the summary window was never created or is already closed.
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then Return
            Try
                sisuForm.AutoFitSize(fpHoursSummary)
            Catch
            End Try
            ' An embedded (non-top-level) summary is placed by the band methods instead of by
            ' screen coordinates.
            If sisuForm.TopLevel = False Then
                Me.PositionSisuOverBand()
                Me.SyncBandToSisu()
                Return
            End If

            sisuForm.TopMost = True
            ' Centers the window horizontally at the top of the client area. A client width of
            ' 1600 and summary width of 400 give x = 600; a summary wider than the client is
            ' clamped to 0.
            Dim x As Integer = Math.Max(0, (Me.ClientSize.Width - sisuForm.Width) \ 2)
            Dim p As Point = Me.PointToScreen(New Point(x, 0))
            Dim area = Screen.FromControl(Me).WorkingArea
            ' The screen point is then kept inside the working area of the screen showing this
            ' form, first on the right edge, then the left, then the top.
            If p.X + sisuForm.Width > area.Right Then p.X = area.Right - sisuForm.Width
            If p.X < area.X Then p.X = area.X
            If p.Y < area.Y Then p.Y = area.Y
            sisuForm.Location = p
            Try
                sisuForm.BringToFront()
                sisuForm.Activate()
                ' The summary is activated to bring it forward, then this form is activated again
                ' so it keeps keyboard focus.
                Me.Activate()
            Catch
            End Try
        Catch
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        ' Closing from the button goes through the save prompt rather than closing directly.
        PromptSaveAndClose()
    End Sub

#End Region

#Region "전체 시간표 등록(btnWebSave) — 따로 저장 이미지 생성(로컬전용)"

    Private Function 저장권한없음(reason As String) As Boolean
        ' Returns True when the ShareGuard check denies the action; the reason text is passed
        ' through to it.
        Return Not DevExpress.WindowsMailClient.Win.Services.ShareGuard.전담본인또는교무연구(reason)
    End Function

    ''' <summary>
    ''' 전체 시간표 등록.
    '''   1) 변경 내용이 있으면 로컬 파일로 저장(내부 SaveData)
    '''   2) 이 전담교사 담임/전담 따로 저장 이미지(PNG) 생성을 백그라운드로 실행
    ''' </summary>
    Private Sub btnWebSave_Click(sender As Object, e As EventArgs) Handles btnWebSave.Click
        If 저장권한없음("전체 시간표에 등록") Then Return
        Try
            ' Local saving happens only when there are unsaved changes and editing is allowed;
            ' otherwise registration goes straight to image building.
            If isDirty AndAlso editAllowed Then SaveData()
            btnWebSave.Enabled = False
            infoLabel.Text = "전체 시간표에 등록 중…"
            ' Form values are copied into locals before Task.Run, so the background work does not
            ' read form fields from another thread.
            Dim YearKey = teacherName, StartRow = selectedGrade, EndRow = selectedBan, SheetName = AppSettings.gYear
            ' Any exception inside the background task is swallowed.
            Task.Run(Sub()
                         Try
                             Dim imgOk As Boolean = False, imgMsg As String = ""
                             ' ★ 따로/통합 2벌 생성(따로: 담임 1 + 전담 과목별 / 통합: teacher 1) — 백그라운드
                             BuildAllOwnTimetableImages(YearKey, StartRow, EndRow, SheetName, imgOk, imgMsg)
                         Catch
                         End Try
                     End Sub)
        Catch
            ' The button is re-enabled here only when the synchronous part above fails.
            btnWebSave.Enabled = True
        End Try
    End Sub

#End Region

#Region "로컬저장 (btnSave) + 실시간반영 (btnShareLive)"

    ''' <summary>
    ''' 로컬저장 — 순수 로컬(이 PC 트리) 저장. 서버 업로드 없음.
    ''' 따로 가는 담임/전담 이미지는 [전체 시간표 등록]에서 생성.
    ''' </summary>
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If 저장권한없음("전담 연간시간표 저장") Then Return
        ' The checks run in order: permission, restore view, editability. Any one of them stops
        ' the save before the summary is refreshed.
        If BlockIfRestoreView() Then Return
        If Not EnsureEditable() Then Return
        UpdateHoursSummary()
        SaveData()  ' 로컬 저장(내부)
    End Sub


    ''' <summary>
    ''' 실시간반영 버튼 — "확정 보내기"와 "실시간반영" 메뉴를 버튼 아래에 표시.
    ''' </summary>
    Private Sub btnShareLive_Click(sender As Object, e As EventArgs) Handles btnShareLive.Click
        Dim shareMenu As New ContextMenuStrip() With {.Font = New Font("맑은 고딕", 10), .ShowImageMargin = False}
        ' When the menu closes without an item click, it is disposed here. Item clicks dispose it
        ' in their own handlers instead, so each path disposes it once.
        AddHandler shareMenu.Closed, Sub(s2, e2) If e2.CloseReason <> ToolStripDropDownCloseReason.ItemClicked Then DisposeMenuLater(shareMenu)
        Dim miConfirm As New ToolStripMenuItem("  확정 보내기 (담임이 받기로 가져감)") With {.ForeColor = Color.FromArgb(27, 94, 32)}
        AddHandler miConfirm.Click, Sub(s2, e2)
                                        ConfirmShareToHomeroom()
                                        DisposeMenuLater(shareMenu)
                                    End Sub
        Dim miLive As New ToolStripMenuItem("  실시간반영 (담임 화면에 즉시 적용)") With {.ForeColor = Color.FromArgb(176, 42, 42)}
        AddHandler miLive.Click, Sub(s2, e2)
                                     ShareLiveToHomeroom()
                                     DisposeMenuLater(shareMenu)
                                 End Sub
        shareMenu.Items.Add(miConfirm)
        shareMenu.Items.Add(miLive)
        ' A new menu is built on each click and shown just below the button.
        shareMenu.Show(btnShareLive, New Point(0, btnShareLive.Height))
    End Sub

    Private Sub DisposeMenuLater(menu As ContextMenuStrip)
        Try
            ' Disposal is deferred with BeginInvoke so the menu is not destroyed while its own
            ' Closed or Click event is still running.
            Me.BeginInvoke(New MethodInvoker(Sub()
                                                 Dim menuFont As Font = menu.Font
                                                 menu.Dispose()
                                                 ' The font created for the menu in
                                                 ' btnShareLive_Click is disposed together with it.
                                                 menuFont.Dispose()
                                             End Sub))
        Catch
        End Try
    End Sub

    Private Function 실시간대상학반() As String
        Dim classKeys As New List(Of String)
        Try
            For Each rc As Integer() In DevExpress.WindowsMailClient.Win.Data.EasyEduDb.GetJeondamTeacherClasses(teacherName, "연간", AppSettings.gYear)
                ' Each pair becomes a "grade-class" key, and duplicates are skipped.
                Dim key As String = rc(0) & "-" & rc(1)
                If Not classKeys.Contains(key) Then classKeys.Add(key)
            Next
        Catch
        End Try
        ' With no classes, or when the lookup fails, the currently selected grade and class are
        ' used.
        If classKeys.Count = 0 Then Return selectedGrade & "학년 " & selectedBan & "반"
        classKeys.Sort()
        ' Keys are string-sorted and formatted, so pairs {3,2} and {1,1} give "1학년 1반, 3학년 2반".
        Return String.Join(", ", classKeys.Select(Function(t) t.Replace("-", "학년 ") & "반"))
    End Function

    ''' <summary>
    ''' 실시간반영 — 확인 팝업 → 비번 확인 → 로컬 저장 후 Save전담연간ToWeb(True) → 완료 알림.
    ''' </summary>
    Private Sub ShareLiveToHomeroom()
        ' The order is editability, confirmation dialog, then password. Cancelling any step
        ' returns before anything is saved or sent.
        If Not EnsureEditable() Then Return
        Dim target As String = 실시간대상학반()
        Dim subText = target & " 담임 시간표에 바로 들어갑니다."
        If Not RealtimeConfirmForm.Ask("실시간반영", target & " 담임 선생님께 실시간으로 반영할까요?",
                                       subText, "실시간 적용", Me) Then Return
        If Not DevExpress.WindowsMailClient.Win.Services.ShareGuard.VerifyMyPassword("전담연간시간표 실시간반영") Then Return
        Me.Cursor = Cursors.WaitCursor
        Dim sendResult As String = ""
        Try
            ' The local save runs before the upload in the same Try, so a save exception is
            ' reported as the send result.
            SaveData()
            sendResult = DevExpress.WindowsMailClient.Win.Services.EasyEduWebApi.Save전담연간ToWeb(True)
        Catch ex As Exception
            sendResult = "오류: " & ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' Only the exact text "OK" counts as success; any other text is shown in the failure
        ' message.
        If sendResult = "OK" Then
            ' On success the received stamp is set to the current shared stamp and an audit entry
            ' is written. Failures in either step are ignored so the completion message still
            ' appears.
            Try : DevExpress.WindowsMailClient.Win.Services.SchoolShareState.SetReceivedStamp("jeondam", DevExpress.WindowsMailClient.Win.Services.SchoolShareState.GetShareInfo("jeondam").Stamp) : Catch : End Try
            Try : DevExpress.WindowsMailClient.Win.Services.EasyEduWebApi.WriteShareAudit("jeondam", "school", 0, DevExpress.WindowsMailClient.Win.Services.ServerApiClient.GetMyPublicIp()) : Catch : End Try
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("학교 전체에 실시간 반영했습니다." & Environment.NewLine & "전교 담임 선생님의 연간시간표에 자동으로 전담 과목이 표시됩니다.", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("실시간 반영 실패: " & sendResult, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

#End Region

End Class
End Namespace
