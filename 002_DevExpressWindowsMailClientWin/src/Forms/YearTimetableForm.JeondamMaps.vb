' Removes leftover cell text from a timetable sheet, gathers each specialist teacher's yearly
' timetable blob from the server and then the local DB, and spreads those blobs and non-curricular
' events into maps keyed by "month.day|period". The blob list from Load전담연간Blob목록 feeds both 전담시각맵
' and the fingerprints that 전담갱신물음 and the badge click write to the current user's registry. Each
' fingerprint is stored under a value named after the year, thak and tban. The field _전담갱신답 caches
' the first answer, so later calls in the session skip the prompt. _유령청소칸 and _유령청소내역 are reset on
' each cleaning pass and feed its log.
Imports System.IO
Imports Microsoft.Win32
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    '요일 시작 열 매핑

    '==================================================
    ' 유령 글자 청소
    '==================================================

    '유령 글자 청소 카운터 (진단용)

    Private Function 유령글자청소(s As SheetView) As Integer
        ' Both counters are fields reset at the start of every pass, so the returned count and the
        ' log cover only this call.
        _유령청소칸 = 0
        _유령청소내역.Clear()
        Try
            If s Is Nothing Then Return 0

            ' 공휴일 점유가 없으면 청소할 것 없음
            Try
                ' If there is no 공휴일 occupancy, or the lookup throws, the method returns 0 and
                ' leaves the sheet untouched.
                If 점유.개수별(Modules.YearTime.점유주체.공휴일) = 0 Then Return 0
            Catch
                Return 0
            End Try

            '학급 상수 — 학급당 1회 계산
            Dim 교과set = 학년과목글자()
            ' Without any valid subject names, every filled cell would count as stray, so the
            ' method returns 0 before changing anything.
            If 교과set Is Nothing OrElse 교과set.Count = 0 Then Return 0
            Dim sem2Row = FindSem2SeparatorRow(s)  '학기 구분선 행 (없으면 -1)
            Dim dayNames() As String = {"월", "화", "수", "목", "금", "토"}
            For r As Integer = 2 To s.RowCount - 1
                Dim rowTag As String = If(s.Cells(r, 0).Tag, "").ToString()
                '합계 행 / 학기 구분선 행은 유령 글자 검사 대상 아님
                If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                Dim 교과명 As String = SafeGetText(s, r, 2)
                If 교과명.Trim() = "" Then Continue For
                ' With sem2Row = 20, rows 21 and below are semester 2 and rows up to 20 are
                ' semester 1; a result of -1 (or anything below 2) puts every row in semester 1.
                Dim 학기 As Integer = If(sem2Row >= 2 AndAlso r > sem2Row, 2, 1)

                '요일별 교시 열을 순회하며 남은 글자(유령 글자) 감지
                For di As Integer = 0 To 5         '월~토
                    For p As Integer = 0 To 9     '1교시~10교시
                        ' If dayCols(1) were 15, Tuesday period 3 (p = 2) would be column 17; up
                        ' to ten periods are probed per day.
                        Dim c As Integer = dayCols(di) + p
                        ' Exit For stops only the current day's periods once the column reaches
                        ' the sheet edge or COL_BIGO; the next day is still scanned.
                        If c >= s.ColumnCount OrElse c >= COL_BIGO Then Exit For
                        '교과가 들어갈 수 없는 칸이면 skip
                        If 교과들어갈수없나(s, r, c) Then Continue For

                        Dim 셀Tag As String = ""
                        Try
                            셀Tag = If(s.Cells(r, c).Tag, "").ToString()
                        Catch
                        End Try
                        ' Cells tagged "jeondam" are left as they are, even when their text is not
                        ' in the valid-subject set.
                        If 셀Tag = "jeondam" Then Continue For   '전담 셀은 건드리지 않음

                        Dim cellText As String = SafeGetText(s, r, c).Trim()
                        If cellText = "" Then Continue For                         '비어있음

                        '유효 교과명이면 그대로 둠
                        If 교과set.Contains(cellText) Then Continue For

                        ' These two letter rules run only after the valid-subject test, so a
                        ' letter that is itself in 교과set is kept. With splitting off, the listed
                        ' single letters collapse to "창".
                        If Not AppSettings.gChangcheSplit AndAlso
                           Array.IndexOf(New String() {"정", "보", "한", "독", "환", "외", "인", "문", "안"}, cellText) >= 0 Then
                            '창분리 OFF: 창체 세부 글자 → "창" (통합 표시)
                            s.Cells(r, c).Value = "창"
                            s.Cells(r, c).ForeColor = Color.Black
                            _유령청소칸 += 1
                            ' This case keeps at most 40 detail lines, the others 200; the counter
                            ' still counts every changed cell.
                            If _유령청소내역.Count < 40 Then _유령청소내역.Add(
                                $"{학기}학기 {SafeGetText(s, r, 2).Trim()} {dayNames(di)}{p + 1}교시: {cellText} → 창(통합 모드)")
                            Continue For
                        End If

                        ' With splitting on, a bare "창" is rewritten as "자"; in that mode the
                        ' other single letters fall through to the restore branch below.
                        If AppSettings.gChangcheSplit AndAlso cellText = "창" Then
                            '창분리 ON: "창" → "자"
                            s.Cells(r, c).Value = "자"
                            s.Cells(r, c).ForeColor = Color.Black
                            _유령청소칸 += 1
                            If _유령청소내역.Count < 200 Then _유령청소내역.Add(
                                $"{SafeGetText(s, r, 2).Trim()} {dayNames(di)}{p + 1}교시: 창 → 자(분리 모드)")
                            Continue For
                        End If

                        ' 그 밖의 글자 → 기본 시간표값으로 복원
                        Dim 복원값 As String = 기본시간표복원값(di, p, 학기)
                        ' An empty restore value clears the cell to Nothing and leaves its colour
                        ' as it was; a non-empty value is written in black.
                        s.Cells(r, c).Value = If(복원값 <> "", 복원값, Nothing)
                        If 복원값 <> "" Then s.Cells(r, c).ForeColor = Color.Black
                        _유령청소칸 += 1
                        If _유령청소내역.Count < 200 Then _유령청소내역.Add(
                            $"{SafeGetText(s, r, 2).Trim()} {dayNames(di)} {p + 1}교시 : '{cellText}' → '{If(복원값, "(빈칸)")}'")
                    Next
                Next
            Next
        Catch
        End Try
        ' Any exception during the scan ends it, and cells already changed stay changed. The log
        ' is appended as UTF-8 with a BOM only when something changed, write errors are ignored,
        ' and the count is returned either way.
        If _유령청소칸 > 0 Then
            Try
                Dim logPath As String = Path.Combine(Application.StartupPath, "ghostclean.log")
                Dim msg As String =
                    $"{DateTime.Now:yyyy-MM-dd HH:mm:ss}  {thak}-{tban}  {_유령청소칸}칸  점유[{점유.요약()}]" &
                    vbCrLf & "  " & String.Join(vbCrLf & "  ", _유령청소내역) & vbCrLf
                File.AppendAllText(logPath, msg, New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End If
        Return _유령청소칸
    End Function

    '전담 연간시간표 blob(학급별)을 서버에서 가져온다.
    '반환: (교사명, blob) 목록. 같은 교사가 여러 번 나오면 첫 번째만.
    Friend Shared Function Load전담연간Blob목록() As List(Of Tuple(Of String, String))
        ' seen holds the teacher names taken from the server, so the server copy wins over any
        ' local copy with the same name.
        Dim result As New List(Of Tuple(Of String, String))
        Dim seen As New HashSet(Of String)

        '교사명·교사id 명부 (서버 교사 목록)
        Dim reldbTeacherNames As HashSet(Of String) = Nothing
        Dim reldbTeacherIds As HashSet(Of String) = Nothing
        Try
            '학교는 "Z초등학교" 형식으로 정규화
            Dim school As String = If(AppSettings.gSchool, "")
            ' A school value of "Z" becomes "Z초등학교"; a blank value stays blank.
            If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
            Dim teacherList = Services.EduApiClient.TukTeacherLoad(AppSettings.gCity, school, AppSettings.gYear)
            If teacherList IsNot Nothing AndAlso teacherList.Count > 0 Then
                reldbTeacherNames = New HashSet(Of String)
                reldbTeacherIds = New HashSet(Of String)
                For Each t2 In teacherList
                    Dim tn As String = If(t2.ContainsKey("name"), If(t2("name"), "").Trim(), "")
                    If tn <> "" Then reldbTeacherNames.Add(tn)
                    Dim tid As String = If(t2.ContainsKey("id"), If(t2("id"), "").Trim(), "")
                    If tid <> "" Then reldbTeacherIds.Add(tid)
                Next
                ' A roster with no names is treated as no roster at all, so both filters below
                ' then accept every entry.
                If reldbTeacherNames.Count = 0 Then
                    reldbTeacherNames = Nothing : reldbTeacherIds = Nothing
                End If
            End If
        Catch
        End Try

        '교사명만으로 판정 — 명부가 있으면 명부의 이름만 통과
        Dim acceptName = Function(tname As String) As Boolean
                             ' A blank name or a missing roster always passes; otherwise the name
                             ' must appear in the roster.
                             If reldbTeacherNames Is Nothing Then Return True
                             If tname = "" Then Return True
                             Return reldbTeacherNames.Contains(tname)
                         End Function

        '교사id·교사명으로 판정 — id 가 명부에 있는데 이름은 명부에 없으면 버린다
        Dim accept = Function(tid As String, tname As String) As Boolean
                         ' An entry is dropped only when its id is in the roster but its name is
                         ' not, for example a known id stored under a name the roster no longer
                         ' has. Unknown ids and blank names pass.
                         If reldbTeacherIds Is Nothing OrElse reldbTeacherNames Is Nothing Then Return True
                         If tname = "" Then Return True
                         If tid <> "" AndAlso reldbTeacherIds.Contains(tid) AndAlso Not reldbTeacherNames.Contains(tname) Then
                             Return False   'id 가 명부에 있는데 이름은 다름 → 유령
                         End If
                         Return True
                     End Function

        '1순위: 서버(MySQL)
        Try
            Dim webData = Services.EasyEduWebApi.Load전담연간FromWeb(
                AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear)
            If webData IsNot Nothing Then
                Dim getdata = Function(hakki As String) As IEnumerable(Of Dictionary(Of String, String))
                                  Return If(webData.ContainsKey(hakki), webData(hakki), New List(Of Dictionary(Of String, String)))
                              End Function
                ' Annual entries come before the current semester's entries, and seen.Add returns
                ' False for a repeat name, so a teacher found in both keeps the annual blob.
                For Each tx In getdata("연간").Concat(getdata(AppSettings.gHakki))
                    Dim teacherName As String = If(tx.ContainsKey("교사명"), tx("교사명"), "")
                    Dim teacherId As String = If(tx.ContainsKey("교사id"), tx("교사id"), "")
                    If teacherName <> "" AndAlso Not accept(teacherId, teacherName) Then Continue For
                    If teacherName <> "" AndAlso seen.Add(teacherName) Then
                        result.Add(Tuple.Create(teacherName, tx("데이터")))
                    End If
                Next
            End If
        Catch
        End Try

        '2순위: 로컬 DB(보유/백업)
        Try
            ' The local semester list is read only when the annual list is empty or missing.
            Dim localList = Data.EasyEduDb.GetAllJeondamTeachers("연간", AppSettings.gYear)
            If localList Is Nothing OrElse localList.Count = 0 Then
                localList = Data.EasyEduDb.GetAllJeondamTeachers(AppSettings.gHakki, AppSettings.gYear)
            End If
            If localList IsNot Nothing Then
                For Each x In localList
                    If Not acceptName(x.Item1) Then Continue For
                    '이미 서버에서 가져온 교사는 건너뜀 (연간/학기 JSON 중복 방지)
                    If Not seen.Contains(x.Item1) Then
                        result.Add(x)
                    End If
                Next
            End If
        Catch
        End Try

        Return result
    End Function

    '전담 연간시간표 셀 맵: (월.일|교시) -> (교사명, 교과) — 시트는 건드리지 않음
    Friend Shared Function 전담시각맵(학년 As Integer, 반 As Integer, baseYear As Integer) _
        As Dictionary(Of String, Tuple(Of String, String))

        Dim map As New Dictionary(Of String, Tuple(Of String, String))
        Try
            For Each tj In Load전담연간Blob목록()
                Dim weeksList = Modules.Weekly.WeeklyPlanService.ParseAllWeeks(tj.Item2)
                If weeksList Is Nothing Then Continue For
                For Each wpd In weeksList
                    ' A StartMd of "3.4" gives mm = 3 and dd = 4; text without a dot, or with
                    ' unparsable or zero parts, skips the week.
                    Dim parts = (wpd.StartMd & "").Split("."c)
                    If parts.Length < 2 Then Continue For
                    Dim mm As Integer = 0, dd As Integer = 0
                    Integer.TryParse(parts(0).Trim(), mm)
                    Integer.TryParse(parts(1).Trim(), dd)
                    If mm < 1 OrElse dd < 1 Then Continue For
                    '주 시작 연도: 1~2월은 다음 해
                    Dim baseDate As Date
                    Dim y As Integer = baseYear
                    ' Weeks starting in January or February belong to the school year that began
                    ' in baseYear, so they use baseYear + 1. An impossible day such as 2.30 throws
                    ' in New Date, and that week is skipped.
                    If mm <= 2 Then y += 1
                    Try
                        baseDate = New Date(y, mm, dd)
                    Catch
                        Continue For
                    End Try
                    For Each lsn In wpd.Lessons
                        If lsn Is Nothing OrElse lsn.IsEmpty Then Continue For
                        ' Only lessons for the requested 학년 and 반, on DayIndex 0 to 5, with period
                        ' 1 or higher are mapped.
                        If lsn.Tg <> 학년 OrElse lsn.Tb <> 반 Then Continue For
                        If lsn.DayIndex < 0 OrElse lsn.DayIndex > 5 Then Continue For
                        If lsn.Period < 1 Then Continue For
                        Dim actual = baseDate.AddDays(lsn.DayIndex)
                        ' The key drops the year. A lesson at DayIndex 2 in a week starting 3.4,
                        ' period 5, gives "3.6|5", and AddDays rolls the date into the next month
                        ' when needed.
                        Dim periodKey = $"{actual.Month}.{actual.Day}|{lsn.Period}"
                        ' Later blobs overwrite earlier ones for the same slot, so the last
                        ' teacher in the list wins a collision.
                        map(periodKey) = Tuple.Create(tj.Item1, If(lsn.SubjectCode, ""))
                    Next
                Next
            Next
        Catch
        End Try
        Return map
    End Function

    '현재 학급의 비교과 행사를 날짜·교시별로 펼친다 (월.일|교시 → (행사명, 학습주제, 담당))
    Friend Shared Function 비교과시각맵(학년 As Integer, 반 As Integer) _
        As Dictionary(Of String, Tuple(Of String, String, String))

        Dim map As New Dictionary(Of String, Tuple(Of String, String, String))
        Try
            Dim sbanRows = Load비교과RowsFor(학년, 반)
            For Each r As DataRow In sbanRows.Rows
                Dim d As DateTime
                ' Dotted dates are turned into dash form before parsing, and rows whose date still
                ' fails to parse are skipped; the map key keeps only the month and day.
                If Not DateTime.TryParse(r("날짜").ToString().Trim().Replace(".", "-"), d) Then Continue For
                Dim headcnt As Integer = 0
                ' A 대상반 that is 0 or not numeric applies to every class; any other number must
                ' equal 반.
                If Integer.TryParse(r("대상반").ToString().Trim(), headcnt) AndAlso headcnt <> 0 AndAlso headcnt <> 반 Then Continue For  '특정반
                Dim t1 As Integer = 0, t2 As Integer = 0
                Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), t1)
                Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), t2)
                If t1 < 1 Then Continue For
                ' "3교시" parses as 3. A 종료시간 of "3교시" to "5교시" fills periods 3 to 5, and a blank or
                ' earlier end time collapses the event to its start period alone.
                If t2 < t1 Then t2 = t1
                For p As Integer = t1 To t2
                    Dim key = $"{d.Month}.{d.Day}|{p}"
                    ' A later row for the same day and period overwrites an earlier one.
                    map(key) = Tuple.Create(r("행사명").ToString(), r("학습주제").ToString(), r("담당").ToString())
                Next
            Next
        Catch
        End Try
        Return map
    End Function

    '==================================================
    ' 전담 갱신 알림 (서버 데이터가 바뀌었을 때)
    ' rows: (교사명, blob) — 지난번에 본 지문과 비교해 blob이 달라진(또는 추가·삭제된)
    ' 교사를 알리고, 반영 여부를 묻는다.
    '==================================================

    Private Function 전담갱신물음(rows As List(Of Tuple(Of String, String))) As Boolean
        Try
            '한 번 물었으면 같은 세션에서는 같은 선택을 자동 처리 (매 학급마다 메시지 방지)
            If _전담갱신답.HasValue Then Return _전담갱신답.Value

            '자동 검증(EASYEDU_VERIFYBATCH)·테스트모드(EASYEDU_TESTRUN) 실행에서는 물음창을 띄우지 않는다.
            '이때는 반영하지 않기로 세션 결정을 캐시하고 조용히 진행한다.
            If Environment.GetEnvironmentVariable("EASYEDU_VERIFYBATCH") = "1" OrElse
               Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then
                ' Under either environment flag, the session is cached as "don't apply" and no
                ' dialog is shown.
                _전담갱신답 = False
                Return False
            End If

            '현재 전담 데이터 지문: 교사명 -> 해시
            Dim cur As New Dictionary(Of String, String)
            If rows IsNot Nothing Then
                For Each row As Tuple(Of String, String) In rows
                    Using sha As New System.Security.Cryptography.SHA1Managed()
                        Dim hb = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(row.Item2, "")))
                        Dim h = BitConverter.ToString(hb).Replace("-", "")
                        ' Each fingerprint is the first 10 hex characters of the SHA1 of the UTF-8
                        ' blob; a repeated teacher name keeps the last row's hash.
                        cur(row.Item1) = h.Substring(0, 10)
                    End Using
                Next
            End If

            '학급당 한 줄 요약: "교사명=해시;교사명=해시"
            Dim curSig As String =
                If(cur.Count = 0, "(없음)",
                   String.Join(";", cur.OrderBy(Function(kv) kv.Key).Select(
                       Function(kv) $"{kv.Key}={kv.Value}")))

            Dim branchPath = "Software\EasyEdu2026\전담지문"
            Dim tempKey = $"{AppSettings.gYear}_{thak}_{tban}"

            '마지막에 본 지문
            Dim saved As String = ""
            Try
                Using k = Registry.CurrentUser.OpenSubKey(branchPath)
                    If k IsNot Nothing Then saved = TryCast(k.GetValue(tempKey), String) & ""
                End Using
            Catch
            End Try

            '현재 지문 기록
            Dim saveSig = Sub()
                              Try
                                  Using k = Registry.CurrentUser.CreateSubKey(branchPath)
                                      k.SetValue(tempKey, curSig)
                                  End Using
                              Catch
                              End Try
                          End Sub

            '첫 관찰이거나 지문이 같으면: 지문만 저장하고 물음 없이 진행
            If saved = "" OrElse saved = curSig Then
                saveSig()
                _전담갱신답 = True
                Return True
            End If

            '교사별 담당 교과 (알림 문구용)
            Dim teacherSubjects As New Dictionary(Of String, String)
            Try
                Dim school As String = If(AppSettings.gSchool, "")
                If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                Dim teacherList = Services.EduApiClient.TukTeacherLoad(AppSettings.gCity, school, AppSettings.gYear)
                If teacherList IsNot Nothing Then
                    For Each t2 In teacherList
                        Dim tn As String = If(t2.ContainsKey("name"), If(t2("name"), "").Trim(), "")
                        Dim subj As String = If(t2.ContainsKey("subjects"), If(t2("subjects"), "").Trim(), "")
                        If tn <> "" AndAlso subj <> "" AndAlso Not teacherSubjects.ContainsKey(tn) Then teacherSubjects(tn) = subj
                    Next
                End If
            Catch
            End Try

            Dim describe = Function(tname As String) As String
                               If teacherSubjects.ContainsKey(tname) Then Return $"{tname} ({teacherSubjects(tname)})"
                               Return tname
                           End Function

            '지난 지문 풀기: 교사명 -> 해시
            Dim savedMap As New Dictionary(Of String, String)
            ' LastIndexOf splits each part at its final "=", so the name keeps any earlier "=".
            ' Parts with no name before the "=" are dropped.
            If saved <> "(없음)" Then
                For Each part As String In saved.Split(";"c)
                    Dim eq As Integer = part.LastIndexOf("="c)
                    If eq > 0 Then savedMap(part.Substring(0, eq)) = part.Substring(eq + 1)
                Next
            End If

            '변경된(또는 새로 생긴·내려간) 전담 목록
            Dim changes As New List(Of String)
            ' Teachers that are new or have a different hash are listed plainly; teachers missing
            ' from the current set are listed with a "taken down" suffix.
            For Each kv In cur
                If Not savedMap.ContainsKey(kv.Key) OrElse savedMap(kv.Key) <> kv.Value Then changes.Add(describe(kv.Key))
            Next
            For Each kv In savedMap
                If Not cur.ContainsKey(kv.Key) Then changes.Add(describe(kv.Key) & " — 시간표 내려감")
            Next

            '항목이 없으면 '내용' 글자
            Dim sAllmsg = If(changes.Count > 0, String.Join(vbCrLf & "  · ", changes), "내용")

            Dim ans = EduMsg.Show($"전담 연간시간표가 바뀌었습니다:{vbCrLf}  · {sAllmsg}{vbCrLf}{vbCrLf}지금 반영할까요?",
                                     "전담 시간표 갱신", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Only Yes stores the new signature. After No, the old one stays in the registry, so a
            ' later session compares against it and asks again.
            If ans = DialogResult.Yes Then
                saveSig()
                _전담갱신답 = True
                Return True
            End If
            '반영 보류 — 배지로 대기 표시
            _전담갱신답 = False
            Try
                lblJeondamChangedBadge.Text = "🔔 전담 갱신 대기 — 누르면 반영"
                '배지에 마우스를 올리면 변경 내용 표시
                Try
                    Dim tip As New ToolTip() With {.AutoPopDelay = 8000, .InitialDelay = 300}
                    tip.SetToolTip(lblJeondamChangedBadge,
                        "전담 선생님이 전담 연간시간표를 고쳤습니다 — " & sAllmsg & vbCrLf &
                        "누르면 지금 화면에 반영합니다([전담시간적용]과 같음).")
                Catch
                End Try
                lblJeondamChangedBadge.Visible = True
                lblBasicFitBadge.Visible = False   '전담 변경이 있으면 기본 적합과는 무관하게 대기 표시
            Catch
            End Try
            Return False
        Catch
            Return True
        End Try
    End Function

    '전담 갱신 배지 클릭 — 즉시 반영
    Private Sub lblJeondamChangedBadge_Click(sender As Object, e As EventArgs) Handles lblJeondamChangedBadge.Click
        Try
            ' Setting the cache to True makes later 전담갱신물음 calls in this session return True
            ' without prompting.
            _전담갱신답 = True
            '배지를 누르는 것 = 변경 반영 요청이므로 즉시 반영(확인창 없이).
            '[전담시간적용]과 동일한 반영 절차(Apply전담Cells). 시트가 있을 때만.
            If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then
                Apply전담Cells(Spread.ActiveSheet)
                ApplyCellStyles()
                Try
                    UpdateHoursSummary(True)
                Catch
                End Try
            End If
            '승인 표시: 현재 전담 데이터 지문을 기록해, 다음 학급 로드 시 재물음 방지
            Try
                ' The signature is rebuilt in exactly the same format as in 전담갱신물음. If either
                ' format changes without the other, every later class load would see a difference
                ' and prompt again.
                Dim rows = Load전담연간Blob목록()
                Dim cur As New Dictionary(Of String, String)
                If rows IsNot Nothing Then
                    For Each row As Tuple(Of String, String) In rows
                        Using sha As New System.Security.Cryptography.SHA1Managed()
                            Dim hb = sha.ComputeHash(System.Text.Encoding.UTF8.GetBytes(If(row.Item2, "")))
                            Dim h = BitConverter.ToString(hb).Replace("-", "")
                            cur(row.Item1) = h.Substring(0, 10)
                        End Using
                    Next
                End If
                Dim curSig As String =
                    If(cur.Count = 0, "(없음)",
                       String.Join(";", cur.OrderBy(Function(kv) kv.Key).Select(
                           Function(kv) $"{kv.Key}={kv.Value}")))
                ' This key path and value name must match the ones 전담갱신물음 reads, so the approval
                ' is found on the next load of this class.
                Using k = Registry.CurrentUser.CreateSubKey("Software\EasyEdu2026\전담지문")
                    k.SetValue($"{AppSettings.gYear}_{thak}_{tban}", curSig)
                End Using
            Catch
            End Try
            '배지 숨김 후 토스트
            lblJeondamChangedBadge.Visible = False
            Try
                ' The toast lasts 1500, and a failure to show it is ignored, since the changes
                ' have already been applied.
                EduToast.Show(Me, "전담 시간표를 반영했습니다 — 시수를 확인하세요", 1500)
            Catch
            End Try
        Catch
        End Try
    End Sub

End Class
End Namespace
