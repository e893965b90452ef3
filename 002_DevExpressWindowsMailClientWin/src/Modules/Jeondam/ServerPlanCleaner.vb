' Removes server timetable assignments, for each teacher and semester, whose grade and class are
' not in the school's class roster, and returns a text report. Run first builds the roster as
' grade-class keys. It then loads each teacher's cells for both semesters and splits them into
' kept and removed. Only when applyIt is True does it send the kept list back to the server. Every
' early exit returns the report built so far with a reason appended.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam
    ''' <summary>오염된 서버 전담 배정(TB_PLAN) 정리.
    ''' 명부 학반에 없는 학반에 묶인 배정(TB_PLAN) 칸을 뺀다.
    '''
    ''' 안전장치:
    '''  - 명부가 비어 있으면 아무것도 하지 않는다.
    '''  - 기본은 미리보기(dry run). applyIt=True 로 주어야 실제로 서버 자료를 바꾼다.
    ''' </summary>
    Public Module ServerPlanCleaner

        Public Function Run(applyIt As Boolean) As String
            Dim sb As New System.Text.StringBuilder()
            Dim city As String = If(AppSettings.gCity, "")
            Dim school As String = If(AppSettings.gSchool, "")
            ' The school name is made to end with 초등학교 before it is used in every server call
            ' below.
            If Not school.EndsWith("초등학교") Then school &= "초등학교"
            Dim year As String = AppSettings.gYear

            sb.AppendLine("=== 서버 전담 배정(TB_PLAN)을 명부대로 정리 ===")
            sb.AppendLine($"시도={city} 학교={school} 연도={year}  실제정리={applyIt}")
            sb.AppendLine()

            If Not EduApiClient.UseServerApi() Then Return sb.ToString() & "서버 사용 꺼짐"

            ' ── 1. 명부 학반 ──
            Dim roster As New HashSet(Of String)
            Try
                Dim gc = EduApiClient.GradeClassLoad(city, school)
                If gc Is Nothing Then Return sb.ToString() & "명부 조회 실패(서버 무응답)"
                For Each g In gc
                    Dim gradeTxt = If(g.ContainsKey("grade"), g("grade"), "").Trim()
                    Dim clsTxt = If(g.ContainsKey("class"), g("class"), "").Trim()
                    ' Only entries whose grade text ends in 학년 count; for example, grade 3학년 with
                    ' class 2반 becomes key 3-2, and entries whose numbers parse to 0 are skipped.
                    If gradeTxt.EndsWith("학년") Then
                        Dim gi = FirstInt(gradeTxt)
                        Dim ci = FirstInt(clsTxt)
                        If gi >= 1 AndAlso ci >= 1 Then roster.Add($"{gi}-{ci}")
                    End If
                Next
                sb.AppendLine($"[명부 학반] {roster.Count}개: " & String.Join(", ", roster.OrderBy(Function(x) x)))
            Catch ex As Exception
                Return sb.ToString() & "명부 조회 오류: " & ex.Message
            End Try

            ' With an empty roster every numbered cell would count as removed, so the run stops
            ' here.
            If roster.Count = 0 Then Return sb.ToString() & vbLf & "명부가 비어 있어 정리하지 않는다(안전)."

            ' ── 2. 교사별로, 명부에 없는 학반에 묶인 칸 빼기 ──
            sb.AppendLine()
            Dim teachers = EduApiClient.TukTeacherLoad(city, school, year)
            If teachers Is Nothing Then Return sb.ToString() & "교사 목록 조회 실패"

            Dim totalRemoved As Integer = 0
            Dim failedRemoved As Integer = 0
            For Each tc In teachers
                Dim tid = If(tc.ContainsKey("id"), tc("id"), "").Trim()
                Dim tname = If(tc.ContainsKey("name"), tc("name"), "").Trim()
                ' Teachers without an id are skipped; each other teacher is queried for both
                ' semesters, and a missing or empty plan is passed over.
                If tid = "" Then Continue For
                For Each hak In {"1학기", "2학기"}
                    Dim cells = EduApiClient.TukPlanLoad(city, school, year, hak, tid)
                    If cells Is Nothing OrElse cells.Count = 0 Then Continue For

                    Dim kept As New List(Of Dictionary(Of String, String))
                    Dim removed As New List(Of String)
                    For Each cell As Dictionary(Of String, String) In cells
                        Dim gi = FirstInt(If(cell.ContainsKey("grade"), cell("grade"), ""))
                        Dim ci = FirstInt(If(cell.ContainsKey("cls"), cell("cls"), ""))
                        Dim subj = If(cell.ContainsKey("subject"), cell("subject"), "").Trim()
                        Dim cls = $"{gi}-{ci}"
                        ' Cells whose grade or class yields no number are kept; only a valid key
                        ' that is absent from the roster is removed.
                        If gi >= 1 AndAlso ci >= 1 AndAlso Not roster.Contains(cls) Then
                            removed.Add($"{subj} {cls}(요일{If(cell.ContainsKey("day"), cell("day"), "")} {If(cell.ContainsKey("time"), cell("time"), "")}교시)")
                        Else
                            kept.Add(cell)
                        End If
                    Next
                    If removed.Count = 0 Then Continue For

                    ' The count is added before saving. Cells whose save fails are taken off the
                    ' final total.
                    totalRemoved += removed.Count
                    sb.AppendLine($"[{tname}({tid}) {hak}] 배정 {cells.Count}칸 중 명부에 없는 {removed.Count}칸")
                    For Each r In removed
                        sb.AppendLine("    빼기: " & r)
                    Next

                    If applyIt Then
                        Try
                            Dim keptPayload As New List(Of Dictionary(Of String, String))
                            For Each k In kept
                                ' Each kept cell is rebuilt with exactly these six keys, missing
                                ' ones as empty strings, so any other keys on the loaded cell are
                                ' not sent back.
                                keptPayload.Add(New Dictionary(Of String, String) From { _
                                    {"day", If(k.ContainsKey("day"), k("day"), "")}, _
                                    {"time", If(k.ContainsKey("time"), k("time"), "")}, _
                                    {"subject", If(k.ContainsKey("subject"), k("subject"), "")}, _
                                    {"grade", If(k.ContainsKey("grade"), k("grade"), "")}, _
                                    {"cls", If(k.ContainsKey("cls"), k("cls"), "")}, _
                                    {"room", If(k.ContainsKey("room"), k("room"), "")}})
                            Next
                            ' The removed cells are left out of the list sent to TukPlanSave; a
                            ' negative return value is turned into an exception so that it is
                            ' reported and counted as failed.
                            Dim savedN = EduApiClient.TukPlanSave(city, school, year, hak, tid, tname, _
                                (If(AppSettings.gTeacher, "")), Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), keptPayload)
                            If savedN < 0 Then Throw New Exception("서버 저장 실패(" & savedN & ")")
                            sb.AppendLine($"    → 저장 {savedN}칸 (남긴 칸 {keptPayload.Count})")
                        Catch ex As Exception
                            sb.AppendLine("    → 저장 실패: " & ex.Message)
                            failedRemoved += removed.Count
                        End Try
                    End If
                Next
            Next

            sb.AppendLine()
            If totalRemoved = 0 Then
                sb.AppendLine("명부에 없는 배정이 없다 — 정리할 것 없음.")
            Else
                If applyIt Then
                    ' Failed saves are subtracted, so the applied count covers only successful
                    ' saves; for example, 5 flagged cells with one failed save of 2 cells reports
                    ' 3.
                    sb.AppendLine($"정리 끝 — 모두 {totalRemoved - failedRemoved}칸 뺐다.")
                    If failedRemoved > 0 Then sb.AppendLine($"저장 실패로 빼지 못한 칸 {failedRemoved}개.")
                Else
                    sb.AppendLine($"미리보기 — 실제로는 아무것도 바꾸지 않았다. 뺄 칸 {totalRemoved}개.")
                    sb.AppendLine("실제로 정리하려면: EasyEdu2026.exe 1 1 serverclean apply")
                End If
            End If
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Returns the first run of digits as an integer, or 0 for null, empty or digit-free text;
        ''' for example, 2반 gives 2 and 10-3 gives 10.
        ''' </summary>
        Private Function FirstInt(s As String) As Integer
            If String.IsNullOrEmpty(s) Then Return 0
            Dim m = System.Text.RegularExpressions.Regex.Match(s, "\d+")
            Return If(m.Success, Integer.Parse(m.Value), 0)
        End Function
    End Module
End Namespace
