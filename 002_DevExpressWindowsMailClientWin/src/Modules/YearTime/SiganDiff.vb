' Measures how teachers adjust timetables by comparing, cell by cell, each class's fixed
' per-semester base timetable with its week-by-week yearly timetable, both read from the local
' SQLite database, and returns a plain-text report. Run lists the classes that have yearly rows
' for the year and loads each class's base plan into "day|period" maps of folded subject
' abbreviations, one map per semester. It then splits the yearly weeks into semesters by their
' start month and sorts every non-empty cell into one of three groups: unchanged, tagged
' (automatic) or teacher-edited. The teacher-edited cells become 조정 records, which are summarised
' by semester position, weekday, period, subject and per-week volume, next to per-day subject
' counts and the longest consecutive runs. 서버표본 is independent of Run: it only reads the server's
' base-timetable listing for each grade and semester and counts distinct schools.
Imports System.Text
Imports System.Data.SQLite
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.YearTime
    ''' <summary>
    ''' sigandiff — 시수 조정 패턴 실측 (서버에는 아무것도 보내지 않습니다).
    '''
    ''' 견주는 사이는 단 하나다: 기본시간표(학기별 고정 골격) ↔ 연간시간표(매주 실제 배치).
    ''' 이 둘이 같은 칸이면 "기본계획대로", 다르면 "선생님이 손댐". 태그가 붙은 칸(행사·공휴일 등)은
    ''' 저절로 바뀐 칸으로 따로 센다. 입력창 띄우지 않고, DB에서 기본시간표와 연간시간표를 읽어
    ''' 칸마다 비교한다.
    ''' </summary>
    Public NotInheritable Class SiganDiff

        ''' <summary>
        ''' The private constructor blocks instances, so the class is used only through its shared
        ''' functions.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' One teacher-edited cell. Run creates it only for a cell with no tag (or the tag
        ''' "normal") whose folded yearly subject differs from the folded base subject.
        ''' </summary>
        Private Class 조정
            Public 학급 As String = ""
            ''' <summary>
            ''' Run fills this with the index into the whole year's week list plus one, so it counts
            ''' weeks across the year, not weeks inside the semester.
            ''' </summary>
            Public 주 As Integer = 0          ' 몇 번째 주인가(1부터)
            ''' <summary>
            ''' Set to position / (weeks in semester − 1). For example, the 5th of 17 weeks gives
            ''' 4/16 = 0.25, and a semester with a single week gives 0.
            ''' </summary>
            Public 주차비율 As Double = 0    ' 그 학급 학기 안에서 몇 %쯤인가 (0=첫주~1=끝주)
            Public 요일 As Integer = 0        ' 0월1화2수3목4금
            Public 교시 As Integer = 0
            Public 계획 As String = ""        ' 기본시간표 과목(접어서). 빈칸이면 ""
            Public 실제 As String = ""        ' 연간시간표 과목(접어서). 빈칸이면 ""

            ''' "뺌"=계획은 있었는데 실제가 없음. "넣음"=계획은 없었는데 실제가 생김. "바꿈"=둘 다.
            Public ReadOnly Property 갈래 As String
                Get
                    ' Records are never made when both sides are empty, so "바꿈" here always means
                    ' both subjects are non-empty and different.
                    If 계획 <> "" AndAlso 실제 = "" Then Return "뺌"
                    If 계획 = "" AndAlso 실제 <> "" Then Return "넣음"
                    Return "바꿈"
                End Get
            End Property
        End Class

        ''' <summary>
        ''' The index doubles as the weekday number used in cell keys and grid lookups. Saturday
        ''' rows map to 5 but are never compared, because Run only walks days 0–4.
        ''' </summary>
        Private Shared ReadOnly 요일글() As String = {"월", "화", "수", "목", "금", "토"}

        ''' <summary>과목 이름을 비교용 약칭으로 접는다. 약칭은 과목 목록에서 먼저 구하고,
        ''' 못 구하면 첫 글자를 쓴다. 창체 계열은 "창", 통합교과 계열은 "통"으로 모은다.</summary>
        Private Shared Function 접기(ByVal v As String) As String
            ' Null or whitespace folds to "", which Run treats as an empty cell.
            Dim p As String = (If(v, "")).Trim()
            If p = "" Then Return ""
            Dim 이름줄 As String = ""
            Try
                이름줄 = SubjectCatalog.NameToCode(p)
            Catch
            End Try
            ' If the catalogue lookup throws or yields nothing, the first character stands in. For
            ' example, "국어" with no catalogue code folds to "국".
            If 이름줄 = "" Then 이름줄 = p.Substring(0, 1)
            Try
                ' The rule is checked against both the code and the full name; any exception is
                ' ignored and folding continues with the Select below.
                If ChangcheRule.총합포함(이름줄) OrElse ChangcheRule.총합포함(p) Then Return "창"
            Catch
            End Try
            ' Grouping means that swapping one 창체 activity for another, for example base "동"
            ' against yearly "자", counts as unchanged, because both fold to "창".
            Select Case 이름줄
                Case "자", "동", "진", "창", "입" : Return "창"   ' 자율·동아리·진로·창체·입문
                Case "바", "슬", "즐", "통" : Return "통"      ' 바른생활·슬기로운·즐거운·통합교과
                Case "학" : Return "학"
                Case Else : Return 이름줄
            End Select
        End Function

        ''' <summary>
        ''' 서버에 올린 학교가 몇 곳인지 — 아는 표본의 크기(상한).
        ''' 기본시간표 목록(/api/sigan/list)의 학반들이 속한 학교를 센다. 읽기만 한다.
        ''' </summary>
        Public Shared Function 서버표본(ByVal 연도 As String) As String
            ' Each header line carries the current time, so two reports never compare equal as
            ' text.
            Dim rep As New StringBuilder()
            rep.AppendLine("=== 전국 표본 세기 (sigandiff server) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            rep.AppendLine("연도=" & 연도 & "  (서버 읽기만)")
            rep.AppendLine()

            ' ── 기본시간표 목록으로 올라온 학반들. 학교 키 = 앞 두 필드. ──
            Dim 학교들 As New HashSet(Of String)()
            rep.AppendLine("[기본시간표 — /api/sigan/list 로 셈]")
            ' This runs 12 listing calls, one for each grade 1–6 and semester.
            For 학년 As Integer = 1 To 6
                For Each 학기 In {"1학기", "2학기"}
                    Dim 학반들 = Services.EduApiClient.ListSigan(연도, 학년.ToString(), 학기, "")
                    ' A Nothing result is reported as no response and skipped, while an empty list
                    ' is counted as zero classes and zero schools.
                    If 학반들 Is Nothing Then
                        rep.AppendLine("  " & 학년 & "학년 " & 학기 & " — 서버 응답 없음")
                        Continue For
                    End If
                    Dim 이학 As New HashSet(Of String)()
                    For Each 줄 In 학반들
                        ' The first two fields of a row form the school key. 이학 counts schools per
                        ' grade and semester, while 학교들 counts each school once across all twelve
                        ' calls.
                        Dim 키 = 줄(0) & "|" & 줄(1)
                        이학.Add(키) : 학교들.Add(키)
                    Next
                    rep.AppendLine("  " & 학년 & "학년 " & 학기 & " — 학반 " & 학반들.Count & "개 · 학교 " & 이학.Count & "곳")
                Next
            Next
            rep.AppendLine()
            rep.AppendLine("[상한] 기본시간표를 올린 학교 = " & 학교들.Count & "곳")
            rep.AppendLine("  → 연간시간표 목록 API가 생기면, 이 학교들 중 연간시간표까지 있는 곳이 diff 표본이 된다.")
            rep.AppendLine("  ⚠연간시간표는 지금 목록 API가 없어(save·load뿐) 몇 곳이 올렸는지 셀 방법이 없다.")
            Return rep.ToString()
        End Function

        ''' <summary>
        ''' Reads only the local database. It returns early with a FAIL line if the class list
        ''' cannot be read, and with a short note if no teacher-edited cells are found.
        ''' </summary>
        Public Shared Function Run(ByVal 연도 As String) As String
            Dim rep As New StringBuilder()
            rep.AppendLine("=== 시수 조정 패턴 실측 (sigandiff) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            rep.AppendLine("연도=" & 연도 & "  (내 컴퓨터 자료만 — 서버에 아무것도 보내지 않습니다)")
            rep.AppendLine()

            ' ── 표본: 연간시간표가 있는 학반 ──
            Dim 반목록 As New List(Of Integer())
            ' Only this first query aborts the report on error; errors in the later per-class
            ' queries are swallowed.
            Try
                Using 연결 = EasyEduDb.GetConnection()
                    Using 명령 = New SQLiteCommand("SELECT DISTINCT 학년, 반 FROM 연간시간표2 WHERE 연도=@y ORDER BY 학년, 반", 연결)
                        명령.Parameters.AddWithValue("@y", 연도)
                        Using 읽기 = 명령.ExecuteReader()
                            While 읽기.Read()
                                반목록.Add(New Integer() {Convert.ToInt32(읽기(0)), Convert.ToInt32(읽기(1))})
                            End While
                        End Using
                    End Using
                End Using
            Catch ex As Exception
                rep.AppendLine("[FAIL] 학급 목록을 못 읽었습니다 — " & ex.Message)
                Return rep.ToString()
            End Try
            rep.AppendLine("[표본] 연간시간표가 있는 학급 " & 반목록.Count & "개")

            ' ── 칸마다 비교 ──
            ' 손댄칸들 = 선생님이 손댄 칸. 어느 주에 어느 요일·교시가 많이 바뀌나 본다.
            Dim 손댄칸들 As New List(Of 조정)()
            ' A cell is counted when at least one of the base and yearly sides is non-empty. This
            ' is the denominator for the percentages in the category section.
            Dim CellCount As Integer = 0   ' 견준 칸 수
            Dim 저절로 As Integer = 0
            Dim 계획 As Integer = 0
            Dim 저절로별 As New Dictionary(Of String, Integer)()
            Dim 없던것 As New List(Of String)()   ' 연간시간표는 있는데 기본시간표가 빈 학급
            Dim 요일과목 As New Dictionary(Of String, Integer)()   ' 하루 안 같은 과목 최대 횟수
            Dim 연속최대 As New Dictionary(Of String, Integer)()   ' 과목별 가장 긴 연속 교시
            Dim 손댄주 As New List(Of Integer)()

            For Each r In 반목록
                Dim 학년 = r(0), 반 = r(1)
                Dim 학급 = 학년 & "-" & 반

                ' 기본시간표 적힌 게 얼마나 있나 (없으면 이 학급을 건넘)
                Dim 기본계획 As New Dictionary(Of String, String)()   ' 칸 → 과목약칭(1학기)
                ' A semester value containing "1" goes to the first map; any other value,
                ' including empty, goes to the second.
                Dim 기본계획2 As New Dictionary(Of String, String)()   ' 둘째 학기
                Dim 적힌수 As Integer = 0
                ' Errors are swallowed, so rows read before a failure are kept. A class with no
                ' rows read ends up in 없던것.
                Try
                    Using 연결 = EasyEduDb.GetConnection()
                        Using 명령 = New SQLiteCommand("SELECT 학기, 요일, 교시, 과목명 FROM 기본시간표 WHERE 학년=@h AND 반=@b AND 연도=@y", 연결)
                            명령.Parameters.AddWithValue("@h", 학년) : 명령.Parameters.AddWithValue("@b", 반) : 명령.Parameters.AddWithValue("@y", 연도)
                            Using 읽기 = 명령.ExecuteReader()
                                While 읽기.Read()
                                    Dim 학기 = Convert.ToString(읽기(0)), 요일글s = Convert.ToString(읽기(1))
                                    ' A period that is not numeric parses to 0, and the check
                                    ' below then drops that row.
                                    Dim 교시 As Integer = 0 : Integer.TryParse(Convert.ToString(읽기(2)), 교시)
                                    Dim 과목 = Convert.ToString(읽기(3))
                                    ' The day text must exactly match an entry of 요일글; other rows
                                    ' are skipped and are not counted in 적힌수.
                                    Dim 요일번 = Array.IndexOf(요일글, 요일글s)
                                    If 요일번 < 0 OrElse 교시 < 1 Then Continue While
                                    ' The key format "day|period" (for example Tuesday period 3 →
                                    ' "1|3") must match the key built in the comparison loop.
                                    Dim 칸키 = 요일번 & "|" & 교시
                                    If 학기.Contains("1") Then
                                        기본계획(칸키) = 접기(과목)
                                    Else
                                        기본계획2(칸키) = 접기(과목)
                                    End If
                                    적힌수 += 1
                                End While
                            End Using
                        End Using
                    End Using
                Catch
                End Try
                ' Classes with no usable base rows are listed in the report and skipped.
                If 적힌수 = 0 Then 없던것.Add(학급) : Continue For

                ' 연간시간표를 주 단위로 읽고, 주가 시작하는 달로 학기를 가른다(3~7월=1학기).
                Dim 주들 = YearGridDbReader.ReadWeeks(학년, 반, "연간", 연도, "연간")
                ' A class with no weeks is skipped silently and is not listed as skipped.
                If 주들 Is Nothing OrElse 주들.Count = 0 Then Continue For
                Dim 학기주들 As New Dictionary(Of Integer, List(Of Integer))()
                학기주들(1) = New List(Of Integer)() : 학기주들(2) = New List(Of Integer)()
                For 인덱스 As Integer = 0 To 주들.Count - 1
                    ' Weeks starting in months 3–7 count as semester 1 and all other months as
                    ' semester 2; for example, a week starting in February goes to semester 2. A
                    ' start month of 0 or less drops the week.
                    Dim 몇 As Integer = 주들(인덱스).StartMonth()
                    If 몇 <= 0 Then Continue For
                    If 몇 >= 3 AndAlso 몇 <= 7 Then 학기주들(1).Add(인덱스) Else 학기주들(2).Add(인덱스)
                Next

                For Each 번 In New Integer() {1, 2}
                    Dim 주목록 As List(Of Integer) = 학기주들(번)
                    If 주목록.Count = 0 Then Continue For
                    ' A semester that has weeks but no base rows is skipped entirely.
                    Dim 기본계획칸 = If(번 = 1, 기본계획, 기본계획2)
                    If 기본계획칸.Count = 0 Then Continue For
                    Dim 마지막 = 주목록.Count - 1
                    For 위치 = 0 To 마지막
                        Dim 주번 = 주목록(위치)
                        Dim wk = 주들(주번)
                        Dim 주차비율 = If(주목록.Count <= 1, 0.0, CDbl(위치) / CDbl(주목록.Count - 1))
                        ' Teacher edits in this week, across all five days; the count feeds 손댄주.
                        Dim 이주조정 = 0
                        For 요일 = 0 To 4
                            ' Reset for each day, so 같은 holds how many times each subject appears
                            ' in that one day.
                            Dim 같은 As New Dictionary(Of String, Integer)()
                            Dim 이전약칭 As String = ""
                            Dim 이전연속 = 0
                            ' Assumes Cells and Tags are at least 5×10 grids indexed (day, period
                            ' − 1).
                            For 교시Index = 0 To 9   ' 1~10교시
                                Dim 교시 = 교시Index + 1
                                ' Folded with the same function as the base plan, so both sides
                                ' compare as abbreviations.
                                Dim 연약 As String = 접기(If(wk.Cells(요일, 교시Index), ""))
                                Dim 태그 As String = If(wk.Tags(요일, 교시Index), "")
                                Dim 칸 = 요일 & "|" & 교시
                                Dim 기본 = If(기본계획칸.ContainsKey(칸), 기본계획칸(칸), "")

                                ' 둘 다 빈 칸은 견주지 않는다(연속은 여기서 끊김).
                                If 기본 = "" AndAlso 연약 = "" Then 이전약칭 = "" : 이전연속 = 0 : Continue For
                                ' Counted here, after the both-empty skip and before any
                                ' classification.
                                CellCount += 1
                                ' 같은 과목이 이어지는 길이를 센다(빈 칸·공휴일·방학·행사일에서 끊김).
                                If 연약 <> "" AndAlso 태그 <> "holiday" AndAlso 태그 <> "vacation" AndAlso 태그 <> "eventday" Then
                                    If Not 같은.ContainsKey(연약) Then 같은(연약) = 0
                                    같은(연약) += 1
                                    ' For example, periods 국, 국, 수 give run lengths 1, 2, 1, so
                                    ' the longest run for 국 becomes at least 2.
                                    If 연약 = 이전약칭 Then
                                        이전연속 += 1
                                    Else
                                        이전연속 = 1
                                    End If
                                    이전약칭 = 연약
                                    ' 과목별 가장 긴 연속 교시를 남긴다.
                                    If Not 연속최대.ContainsKey(연약) OrElse 연속최대(연약) < 이전연속 Then 연속최대(연약) = 이전연속
                                Else
                                    이전약칭 = "" : 이전연속 = 0
                                End If

                                ' 태그가 붙은 칸(normal 제외) = 저절로 바뀐 칸
                                ' 태그 없이 기본시간표와 같으면 계획 그대로, 다르면 선생님이 손댄 칸
                                If 태그 <> "" AndAlso 태그 <> "normal" Then
                                    저절로 += 1
                                    ' The tag takes priority over comparison: a tagged cell counts
                                    ' as automatic even when it matches the base plan.
                                    If Not 저절로별.ContainsKey(태그) Then 저절로별(태그) = 0
                                    저절로별(태그) += 1
                                Else
                                    ' For example, base "" against yearly "국" is an edit of kind
                                    ' 넣음, and base "국" against yearly "" is 뺌.
                                    If 기본 = 연약 Then
                                        계획 += 1
                                    Else
                                        손댄칸들.Add(New 조정() With {.학급 = 학급, .주 = 주번 + 1, .주차비율 = 주차비율, .요일 = 요일, .교시 = 교시, .계획 = 기본, .실제 = 연약})
                                        이주조정 += 1
                                    End If
                                End If
                            Next
                            ' 이 날 같은 과목 횟수의 최댓값을 모은다.
                            For Each kv In 같은
                                ' Keeps the maximum daily count per subject over every day of
                                ' every class and semester.
                                If Not 요일과목.ContainsKey(kv.Key) OrElse 요일과목(kv.Key) < kv.Value Then 요일과목(kv.Key) = kv.Value
                            Next
                        Next
                        ' Only weeks with at least one edit are recorded, so the average in
                        ' section ④ leaves out weeks with no edits.
                        If 이주조정 > 0 Then 손댄주.Add(이주조정)
                    Next
                Next
            Next

            If 없던것.Count > 0 Then rep.AppendLine("  (기본시간표가 없어 건너뛴 학급: " & String.Join(" ", 없던것) & ")")
            rep.AppendLine()
            rep.AppendLine("[칸 갈래] 견준 칸 " & CellCount & "개")
            ' Shares of compared cells with one decimal place, for example 37 of 200 → "18.5%".
            ' With zero compared cells it prints "0%" instead of dividing.
            Dim 퍼 = Function(ByVal n As Integer) (If(CellCount = 0, "0", (n * 100.0 / CellCount).ToString("0.0"))) & "%"
            rep.AppendLine("  계획 그대로      " & 계획 & " (" & 퍼(계획) & ")")
            rep.AppendLine("  저절로 바뀜      " & 저절로 & " (" & 퍼(저절로) & ")  ← 행사·공휴일·고정·전담. **선호 아님**")
            ' Tag names are listed by how many cells they covered, largest first.
            For Each kv In 저절로별.OrderByDescending(Function(x) x.Value)
                rep.AppendLine("      " & kv.Key & " " & kv.Value)
            Next
            rep.AppendLine("  🔴선생님이 손댐  " & 손댄칸들.Count & " (" & 퍼(손댄칸들.Count) & ")  ← 이것만이 선호다")
            rep.AppendLine()

            ' This return guarantees that 손댄칸들 is non-empty below, which keeps the division in
            ' PercentFormatter defined.
            If 손댄칸들.Count = 0 Then
                rep.AppendLine("→ 순수 조정이 하나도 없습니다. 이 표본에서는 뽑을 패턴이 없습니다.")
                rep.AppendLine("   (기본계획대로 두고 행사·공휴일만 저절로 반영된 상태)")
                Return rep.ToString()
            End If

            ' ── ① 어느 주에 손대나 (주차비율 구간별) ──
            rep.AppendLine("[① 어느 주에 손대나]  지금 규칙 = 학기말부터 역순")
            ' Bands: ratio < 0.34 is early, 0.34 up to below 0.67 is middle, and 0.67 or more is
            ' late. With 10 weeks (ratios k/9), weeks 1–4 are early, 5–7 middle and 8–10 late.
            Dim 초 = 손댄칸들.Where(Function(x) x.주차비율 < 0.34).Count()
            Dim 중 = 손댄칸들.Where(Function(x) x.주차비율 >= 0.34 AndAlso x.주차비율 < 0.67).Count()
            Dim 말 = 손댄칸들.Where(Function(x) x.주차비율 >= 0.67).Count()
            Dim PercentFormatter = Function(ByVal n As Integer) (n * 100.0 / 손댄칸들.Count).ToString("0") & "%"
            rep.AppendLine("  학기 초 " & 초 & "(" & PercentFormatter(초) & ") · 중반 " & 중 & "(" & PercentFormatter(중) & ") · 학기 말 " & 말 & "(" & PercentFormatter(말) & ")")
            ' Late wins when 말 ≥ 1.5 × 초, early when 초 ≥ 1.5 × 말, otherwise the edits are called
            ' even. For example, 초 = 4 and 말 = 6 reads as late; when both are 0, the first branch
            ' is taken.
            rep.AppendLine("  → " & If(말 >= 초 * 1.5, "실제로도 학기말에 몰린다(지금 규칙과 맞음)", If(초 >= 말 * 1.5, "**학기 초에 더 많이 손댄다 — 지금 규칙과 반대**", "고르게 퍼져 있다")))
            rep.AppendLine()

            ' ── ② 어느 요일·교시를 손대나 (분포) ──
            rep.AppendLine("[② 어느 요일·교시를 손대나]  지금 규칙 = 요일 금→월")
            ' Weekday keys 0–4 are turned back into day names through 요일글.
            Dim 요일분 = 손댄칸들.GroupBy(Function(x) x.요일).OrderByDescending(Function(g) g.Count())
            rep.AppendLine("  요일: " & String.Join(" · ", 요일분.Select(Function(g) 요일글(g.Key) & " " & g.Count() & "(" & PercentFormatter(g.Count()) & ")")))
            Dim 교시분 = 손댄칸들.GroupBy(Function(x) x.교시).OrderByDescending(Function(g) g.Count())
            rep.AppendLine("  교시: " & String.Join(" · ", 교시분.Select(Function(g) g.Key & "교시 " & g.Count() & "(" & PercentFormatter(g.Count()) & ")")))
            rep.AppendLine()

            ' ── ③ 무엇을 빼고 무엇을 넣나 (과목별) — 지금 규칙에는 없는 정보 ──
            rep.AppendLine("[③ 무엇을 빼고 무엇을 넣나]  (지금 규칙에는 없는 정보)")
            ' The lists keep the top six removed subjects, the top six added subjects and the top
            ' eight "plan→actual" pairs, each by count.
            Dim 뺀분 = 손댄칸들.Where(Function(x) x.갈래 = "뺌").GroupBy(Function(x) x.계획).OrderByDescending(Function(g) g.Count()).Take(6)
            Dim 넣은분 = 손댄칸들.Where(Function(x) x.갈래 = "넣음").GroupBy(Function(x) x.실제).OrderByDescending(Function(g) g.Count()).Take(6)
            Dim 바꾼분 = 손댄칸들.Where(Function(x) x.갈래 = "바꿈").GroupBy(Function(x) x.계획 & "→" & x.실제).OrderByDescending(Function(g) g.Count()).Take(8)
            rep.AppendLine("  뺀 과목:   " & If(뺀분.Any(), String.Join(" · ", 뺀분.Select(Function(g) g.Key & " " & g.Count())), "없음"))
            rep.AppendLine("  넣은 과목: " & If(넣은분.Any(), String.Join(" · ", 넣은분.Select(Function(g) g.Key & " " & g.Count())), "없음"))
            rep.AppendLine("  바꾼 짝:   " & If(바꾼분.Any(), String.Join(" · ", 바꾼분.Select(Function(g) g.Key & " " & g.Count())), "없음"))
            rep.AppendLine()

            ' ── ④ 한 주에 몇 칸이나 손대나 (주당 조정량) ──
            If 손댄주.Count > 0 Then
                rep.AppendLine("[④ 한 주에 몇 칸이나 손대나]  지금 규칙 = 한 주 상한 = 그 주 수업일수")
                ' Average and maximum are taken only over weeks that had edits.
                rep.AppendLine("  손댄 주 " & 손댄주.Count & "개 · 평균 " & 손댄주.Average().ToString("0.0") & "칸 · 가장 많은 주 " & 손댄주.Max() & "칸")
                rep.AppendLine()
            End If

            ' ── ⑤ 실제 배치의 한계 (실측): 하루 안에 같은 과목이 몇 번 들고,
            '  같은 과목이 몇 교시까지 이어지나. 지금 규칙 = 하루 3회·연속 3교시까지.
            rep.AppendLine("[⑤ 실제 배치의 한계]  지금 규칙 = 하루 3회·연속 3교시까지")
            ' Shows the eight subjects with the highest single-day count, together with their
            ' counts.
            Dim 하루최대 = 요일과목.Where(Function(kv) kv.Key <> "").OrderByDescending(Function(kv) kv.Value).Take(8)
            rep.AppendLine("  하루 최대 횟수: " & String.Join(" · ", 하루최대.Select(Function(kv) kv.Key & " " & kv.Value & "회")))
            Dim 연속최대표 = 연속최대.Where(Function(kv) kv.Key <> "").OrderByDescending(Function(kv) kv.Value).Take(8)
            rep.AppendLine("  최대 연속 교시: " & String.Join(" · ", 연속최대표.Select(Function(kv) kv.Key & " " & kv.Value & "교시")))
            rep.AppendLine()

            rep.AppendLine("[학급별 손댄 칸 수]")
            ' Classes are listed by number of edited cells, most first; classes with no edits do
            ' not appear.
            For Each g In 손댄칸들.GroupBy(Function(x) x.학급).OrderByDescending(Function(x) x.Count())
                rep.AppendLine("  " & g.Key & "  " & g.Count() & "칸")
            Next
            Return rep.ToString()
        End Function

    End Class
End Namespace
