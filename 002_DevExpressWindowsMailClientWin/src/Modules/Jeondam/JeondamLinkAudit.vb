' Builds a read-only text report that checks whether the specialist-teacher (전담) data shared by
' several screens is present under the same keys. Run queries the local EasyEduDb and, when
' enabled, the server API through EduApiClient, then writes seven numbered sections into one
' StringBuilder and returns the text. The teacher names found in section 1 become the candidate
' list for section 3. Section 3 sets a flag that decides whether a warning follows it. Errors are
' caught and written into the report as lines, so later sections still run after one fails.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Jeondam

''' <summary>전담 계열(070/085/087/이하 120·135·200·065…) 공유 키 호환성 자체검증.
''' 실수요 앞 점검 — "조회하면 담당과 연계"를 같은 키로 보장하는지 확인한다.
''' 읽기 전용: DB·서버에 쓰지 않는다.
''' </summary>
Public Module JeondamLinkAudit

    ''' <summary>
    ''' Takes no arguments and reads year, school, teacher and city from AppSettings; the only
    ''' output is the returned report string.
    ''' </summary>
    Public Function Run() As String
        Dim sb As New StringBuilder()
        Dim gYear As String = AppSettings.gYear
        sb.AppendLine("=== 전담 계열 호환성 자체검증 ===")
        sb.AppendLine($"연도={gYear}  학교={AppSettings.gSchool}  로그인교사={AppSettings.gTeacher}")
        sb.AppendLine()

        ' ── [1] 전담 교사 목록 — 070 담당 콤보의 원천(로컬 DB) ──
        Dim teacherNames As New List(Of String)
        sb.AppendLine("[1] 전담 교사 목록 (로컬 DB Get전담교사목록)")
        Try
            ' If the list is Nothing, empty or the call throws, teacherNames stays empty, and
            ' section 3 then checks only the login teacher.
            Dim list As List(Of String) = EasyEduDb.Get전담교사목록(gYear)
            If list Is Nothing OrElse list.Count = 0 Then
                sb.AppendLine("  0명 — 로컬에 전담 교사가 없음(080/088에서 아직 저장 안 됨)")
            Else
                teacherNames.AddRange(list)
                sb.AppendLine($"  {list.Count}명: {String.Join(", ", list)}")
            End If
        Catch ex As Exception
            sb.AppendLine("  조회 오류: " & ex.Message)
        End Try

        ' ── [2] 서버 기본시간표(TB_PLAN) 담당 — 이게 있으면 070 콤보가 채워진다 ──
        sb.AppendLine()
        sb.AppendLine("[2] 서버 기본시간표(TB_PLAN) 담당 — 070 담당 콤보의 원천")
        Try
            ' When the server API is off, the whole server section collapses to one line and no
            ' server calls are made.
            If Not Services.EduApiClient.UseServerApi() Then
                sb.AppendLine("  서버 사용 꺼짐")
            Else
                ' A Nothing login name becomes "" so the Trim and the later equality test cannot
                ' fail on null.
                Dim myName As String = If(AppSettings.gTeacher, "").Trim()
                Dim myId As String = ""
                ' 교사 명부에서 id 찾기(070처럼 전체 교사 로드 후 이름 매칭)
                Dim tuks = Services.EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), gYear)
                If tuks Is Nothing Then
                    sb.AppendLine("  TukTeacherLoad = null (서버 무응답)")
                Else
                    Dim tnames As New List(Of String)
                    For Each row In tuks
                        ' Each teacher is shown as name(id); a missing name shows as "?" and a
                        ' missing id leaves empty parentheses.
                        tnames.Add((If(row.ContainsKey("name"), row("name"), "?")).Trim() & "(" & (If(row.ContainsKey("id"), row("id"), "")) & ")")
                    Next
                    sb.AppendLine($"  서버 교사 {tuks.Count}명: " & String.Join(", ", tnames))
                    For Each row In tuks
                        ' The first row whose trimmed name exactly equals the login name wins, so
                        ' later rows with the same name are ignored.
                        Dim nm As String = If(row.ContainsKey("name"), row("name"), "").Trim()
                        If nm = myName Then
                            myId = If(row.ContainsKey("id"), row("id"), "").Trim() : Exit For
                        End If
                    Next
                End If
                sb.AppendLine($"  '{myName}' 서버 id = '{myId}'")
                ' Plans are loaded only when an id was matched; if TukTeacherLoad returned Nothing
                ' or no name matched, myId stays "" and both terms are skipped.
                If myId <> "" Then
                    For Each term In New String() {"1학기", "2학기"}
                        Dim plan = Services.EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), gYear, term, myId)
                        If plan Is Nothing Then
                            sb.AppendLine($"  {term}: null")
                        Else
                            Dim subjGrades As New List(Of String)
                            For Each p In plan
                                Dim s As String = If(p.ContainsKey("subject"), p("subject"), "").Trim()
                                Dim g As String = If(p.ContainsKey("grade"), p("grade"), "").Trim()
                                Dim k As String = If(p.ContainsKey("cls"), p("cls"), "").Trim()
                                ' The key is subject/grade-class, for example subject "체", grade
                                ' "3", cls "2" gives "체/3-2". Repeated keys are added once, so the
                                ' count of kinds can be smaller than plan.Count.
                                Dim key = s & "/" & g & "-" & k
                                If Not subjGrades.Contains(key) Then subjGrades.Add(key)
                            Next
                            sb.AppendLine($"  {term}: {plan.Count}건, 담당 {subjGrades.Count}종 — {String.Join(", ", subjGrades)}")
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            sb.AppendLine("  조회 오류: " & ex.Message)
        End Try

        ' ── [3] 전담 연간시간표2 (085 저장 / 087·200 조회 핵심 자료) ──
        sb.AppendLine()
        sb.AppendLine("[3] 전담 연간시간표2 — 085 저장 / 087·200 조회")
        Dim anyJeondamGrid As Boolean = False
        Try
            ' 전담 교사: 로컬 전담교사목록 + 로그인 교사(070에서 계정 교사 항상 포함)
            Dim candidates As New List(Of String)(teacherNames)
            Dim login As String = If(AppSettings.gTeacher, "").Trim()
            ' The login teacher is added only when non-blank and not already listed, so no name is
            ' checked twice.
            If login <> "" AndAlso Not candidates.Contains(login) Then candidates.Add(login)
            If candidates.Count = 0 Then sb.AppendLine("  확인할 교사명이 없음")
            For Each nm In candidates
                For Each term In New String() {"1학기", "2학기"}
                    Dim classes = EasyEduDb.GetJeondamTeacherClasses(nm, term, gYear)
                    Dim cnt As Integer = If(classes Is Nothing, 0, classes.Count)
                    ' Each class entry is an array joined with "-", for example {"3","2"} prints
                    ' as "3-2".
                    sb.AppendLine($"  {nm} / {term}: 담당반목록 {cnt}건" & If(cnt > 0, " — " & String.Join(", ", classes.Select(Function(a) String.Join("-", a))), ""))
                    If cnt > 0 Then
                        anyJeondamGrid = True
                        ' The grid JSON is fetched once per teacher and term, so every class line
                        ' below prints the same length. At most three classes are listed.
                        Dim gridJson As String = EasyEduDb.GetJeondamTeacher(nm, term, gYear)
                        For Each a In classes.Take(3)
                            sb.AppendLine($"    {a(0)}-{a(1)} 연간시간표2 = {If(gridJson Is Nothing, 0, gridJson.Length)}자")
                        Next
                    End If
                Next
            Next
        Catch ex As Exception
            sb.AppendLine("  조회 오류: " & ex.Message)
        End Try
        ' Also stays False when an exception stops the loop before any classes are found, so the
        ' warning can follow an error line.
        If Not anyJeondamGrid Then
            sb.AppendLine("  ⚠ 전담 연간시간표2 자료 없음 → 087 진도표·200 주간전담이 띄울 대상이 없다")
        End If

        ' ── [4] 교육과정2 (070 저장 / 087·200 조회 키, 반 없음) ──
        sb.AppendLine()
        sb.AppendLine("[4] 교육과정2 — 070 저장 / 087·200 조회 (키: 학년·학기·교과·연도, 반 없음)")
        ' The two arrays are parallel by index: JSUBJECTS(si) is the lookup key and JNAMES(si) is
        ' the label printed for it.
        Dim JSUBJECTS() As String = {"체", "음", "미", "영", "과", "실"}
        Dim JNAMES() As String = {"체육", "음악", "미술", "영어", "과학", "실과"}
        For Each term In New String() {"1학기", "2학기"}
            For gr = 1 To 6
                Dim found As New List(Of String)
                For si = 0 To JSUBJECTS.Length - 1
                    Try
                        Dim json As String = EasyEduDb.Get교육과정2(gr, term, JSUBJECTS(si), gYear)
                        ' JSON of 10 characters or fewer counts as no data. Only longer JSON
                        ' triggers the row load through CurriculumRowsReader.
                        If json IsNot Nothing AndAlso json.Length > 10 Then
                            Dim rows = CurriculumRowsReader.Load(gr, term, JSUBJECTS(si), gYear)
                            found.Add($"{JNAMES(si)}({rows.Count}행)")
                        End If
                    Catch ex As Exception
                        ' This catch is per subject, so one failing subject still lets the other
                        ' subjects and grades be checked.
                        found.Add($"{JNAMES(si)}(조회 오류: {ex.Message})")
                    End Try
                Next
                ' Grade and term pairs with nothing found are left out of the report entirely.
                If found.Count > 0 Then
                    sb.AppendLine($"  {gr}학년 {term}: " & String.Join(", ", found))
                End If
            Next
        Next

        ' ── [5] 교과고정시간(135) — 전담 칸 배치가 고정시간과 부딪히면 안 됨 ──
        sb.AppendLine()
        sb.AppendLine("[5] 교과고정시간(135) — 전담 칸과 겹치는지")
        ' One Try wraps every grade and term here, so the first exception ends this section.
        Try
            For Each term In New String() {"1학기", "2학기"}
                For gr = 1 To 6
                    Dim dt = EasyEduDb.Get교과고정시간(gr, term, gYear, -1)
                    If dt IsNot Nothing AndAlso dt.Rows.Count > 0 Then
                        sb.AppendLine($"  {gr}학년 {term}: {dt.Rows.Count}건")
                    End If
                Next
            Next
        Catch exfix As Exception
            sb.AppendLine("  조회 오류(인자 불일치 가능): " & exfix.Message)
        End Try

        ' ── [6] 비교과행사(065) — 이게 있어야 120 비교과가 뜬다 ──
        sb.AppendLine()
        sb.AppendLine("[6] 비교과행사(065)")
        Try
            Dim dtB = EasyEduDb.Get비교과행사()
            ' A Nothing table is reported as 0 rows instead of failing.
            sb.AppendLine($"  비교과행사 {If(dtB Is Nothing, 0, dtB.Rows.Count)}건")
            Dim dtNm = EasyEduDb.Get비교과목록()
            sb.AppendLine($"  비교과목록 {If(dtNm Is Nothing, 0, dtNm.Rows.Count)}건")
        Catch ex As Exception
            sb.AppendLine("  조회 오류: " & ex.Message)
        End Try

        ' ── [7] 담임 그리드 안의 전담 칸 — 120에서 전담이 보이는 조건 ──
        sb.AppendLine()
        sb.AppendLine("[7] 담임 연간시간표2 안의 전담 칸 — 120에서 전담이 보이는지")
        Try
            Dim withJeon As Integer = 0
            For gr = 1 To 6
                For cls = 1 To 6
                    ' Only 1학기 is read, and only classes 1 through 6 of each grade.
                    Dim g As String = EasyEduDb.Get연간시간표2(gr, cls, "1학기", gYear)
                    ' Grids that are missing or shorter than 20 characters are treated as empty
                    ' and skipped.
                    If g Is Nothing OrElse g.Length < 20 Then Continue For
                    ' These are plain substring tests, not JSON parsing. A class with both tags
                    ' still adds only 1 to withJeon.
                    Dim hasJeon As Boolean = g.Contains("jeondam")
                    Dim hasBigyo As Boolean = g.Contains("bigyo")
                    If hasJeon OrElse hasBigyo Then
                        withJeon += 1
                        sb.AppendLine($"  {gr}-{cls} 1학기: 길이={g.Length} jeondam태그={hasJeon} bigyo태그={hasBigyo}")
                    End If
                Next
            Next
            ' This line is printed only when none of the 36 grade-class grids had either tag.
            If withJeon = 0 Then sb.AppendLine("  전담/비교과 태그가 붙은 담임 연간시간표 없음")
        Catch ex As Exception
            sb.AppendLine("  조회 오류: " & ex.Message)
        End Try

        ' The report is returned even when every section failed, because errors were written into
        ' it as lines.
        Return sb.ToString()
    End Function

End Module

End Namespace
