' Surveys, read-only, how teachers hand-edit yearly timetables across many schools and summarises
' the edits as a text report. Run lists the schools that uploaded a yearly timetable and samples
' them evenly. It reads a local spreadsheet form to learn which rows and columns hold per-grade
' increase counts, then reads those counts from TB_SISU. For each class it compares every weekly
' cell against that class's base timetable in TB_Sigan, with subject names folded by 접기 on both
' sides. It tallies the results into one 집계 instance and formats them, so nothing is written back
' to the database.
Imports System.Text
Imports System.Text.RegularExpressions
Imports MySql.Data.MySqlClient
Imports FarPoint.Win.Spread

Namespace Modules.YearTime
''' <summary>
''' 전국 실측 《순수 조정 패턴》 (웹DB 읽기만, 쓰기 없음)
'''
''' 사람이 《조정》 칸에서 손댄 곳을 전국에서 모아 패턴을 캐낸다.
''' 기본시간표와 견주고, 시간배당 증감과도 견준다. 아무것도 바꾸지 않는다.
''' </summary>
Public NotInheritable Class SiganDiffNation

    ''' <summary>
    ''' Private constructor: the class is only a holder for Shared members.
    ''' </summary>
    Private Sub New()
    End Sub

    '''<summary>과목명 → 한 글자(접어 비교용). 빈 값은 빈 칸.</summary>
    Private Shared Function 접기(v As String) As String
        ' A null or blank name becomes "", which callers treat as an empty cell.
        Dim t As String = If(v, "").Trim()
        If t = "" Then Return ""
        ' Text from the first "(" on is dropped only when "(" is not the first character, so
        ' "국어(A)" becomes "국어", while "(A)" stays whole.
        Dim p = t.IndexOf("("c)
        If p > 0 Then t = t.Substring(0, p)
        Dim a As String = ""
        Try
            ' Any exception from the catalog lookup is swallowed and leaves a empty, so the
            ' first-character fallback below handles it.
            a = SubjectCatalog.NameToCode(t)
        Catch
        End Try
        ' With no catalog code, the first character of the trimmed name is the code.
        If a = "" Then a = t.Substring(0, 1)
        ' Several codes fold into one letter, so base and edited cells whose subjects fall in the
        ' same group compare as equal and are not counted as edits.
        Select Case a
            Case "자", "동", "진", "창", "입", "봉", "적" : Return "창"
            Case "바", "슬", "즐", "통" : Return "통"
            Case "학", "융" : Return "학"
            Case Else : Return a
        End Select
    End Function

    '''<summary>증감지도 — 그 앞 행에서 이름표. 증감줄 번호와 줄별 열-과목 사전을 돌려준다.</summary>
    Private Shared ReadOnly 지도로그 As New StringBuilder
    ''' <summary>
    ''' Fills 증감줄 with the 1-based row numbers labelled 증감시수 and gives each one the column→subject
    ''' map of the nearest 구분-과목 row above it. If a 증감시수 row comes before any header, it gets an
    ''' empty map. Rows that follow the same header share one dictionary instance. Any exception is
    ''' swallowed and leaves whatever was collected so far. Diagnostic text goes into the shared
    ''' 지도로그, which is why Run calls this under a lock.
    ''' </summary>
    Private Shared Function 증감지도(basePath As String, ByRef 증감줄 As List(Of Integer),
                                     ByRef 줄별열과목 As Dictionary(Of Integer, Dictionary(Of Integer, String))) As Boolean
        증감줄 = New List(Of Integer)
        줄별열과목 = New Dictionary(Of Integer, Dictionary(Of Integer, String))()
        Try
            ' The form is looked up under basePath; a missing file or an empty workbook means
            ' there is no map.
            Dim path = IO.Path.Combine(basePath, "프로그램자료", "전학년시간배당학교자율.ss8")
            If Not IO.File.Exists(path) Then Return False
            Using sp As New FpSpread()
                sp.Open(path)
                If sp.Sheets.Count = 0 Then Return False
                Dim sv = sp.ActiveSheet
                Dim 이름표 As Dictionary(Of Integer, String) = Nothing
                ' Only the first 40 rows of the active sheet are scanned. Row numbers stay 1-based
                ' so they line up with the "row,col" keys that x1풀기 produces.
                For row = 1 To 40
                    Dim idx = row - 1
                    If idx >= sv.RowCount Then Exit For
                    ' The label is read from cell index 4 (the fifth column), with all spaces
                    ' removed before comparing.
                    Dim a As String = CStr(If(sv.Cells(idx, 4).Value, "")).Replace(" ", "").Trim()
                    If a = "구분-과목" Then
                        ' ★ 머리 행 — 18열까지 읽고 '총계'는 뺀다.
                        Dim 보임세 As New List(Of String)()
                        Dim 이름세 As New Dictionary(Of Integer, String)()
                        ' Header columns 6..18 are 1-based, so the cell index is col-1. These are
                        ' the same column numbers x1풀기 uses.
                        For col = 6 To 18
                            Dim h = CStr(If(sv.Cells(idx, col - 1).Value, "")).Replace(vbLf, "").Replace(" ", "").Trim()
                            보임세.Add(col & ":" & If(h = "", "-", h))
                            ' Blank headers and the total column get no entry. Several columns can
                            ' fold to one subject, for example "통", and their counts are summed
                            ' later.
                            If h <> "" AndAlso h <> "총계" Then 이름세(col) = 접기(h)
                        Next
                        이름표 = 이름세
                        지도로그.AppendLine("    머리 줄 " & row & " : " & String.Join(" ", 보임세))
                    ElseIf a = "증감시수" Then
                        증감줄.Add(row)
                        줄별열과목(row) = If(이름표, New Dictionary(Of Integer, String)())
                    End If
                Next
            End Using
        Catch
        End Try
        ' Success needs at least one 증감시수 row and at least one non-empty column map; otherwise Run
        ' skips the whole increase comparison.
        Return 증감줄.Count > 0 AndAlso 줄별열과목.Values.Any(Function(d) d.Count > 0)
    End Function

    ''' <summary>
    ''' TB_SISU의 x1(^로 이은 줄)을 키 "줄,열" → 값 사전으로.
    ''' </summary>
    Private Shared Function x1풀기(x1 As String) As Dictionary(Of String, String)
        ' Element 0 of the split is skipped, and the rest fill rows 4..34 by columns 6..18 in
        ' row-major order: 31 × 13 = 403 cells.
        Dim 사전 As New Dictionary(Of String, String)()
        If String.IsNullOrEmpty(x1) Then Return 사전
        ' For example, "^a^b" gives "4,6"=a and "4,7"=b. When the string runs out, no more keys
        ' are added, so callers must check ContainsKey.
        Dim 조 = x1.Split("^"c)
        Dim cur = 1
        For 교 = 4 To 34
            For 열 = 6 To 18
                If cur < 조.Length Then 사전(교 & "," & 열) = 조(cur).Trim()
                cur += 1
            Next
        Next
        Return 사전
    End Function

    ''' <summary>'+' 기호를 뗀 정수. 빈 칸·'.'·못 읽는 값은 0.</summary>
    Private Shared Function 숫자(v As String) As Integer
        ' Every "+" is removed, so "+3" gives 3 and "-2" gives -2.
        Dim t As String = If(v, "").Trim().Replace("+", "")
        If t = "" OrElse t = "." Then Return 0
        Dim n As Integer = 0
        ' The TryParse result is ignored because a failed parse sets n to 0, which is the intended
        ' value for unreadable text.
        Integer.TryParse(t, n)
        Return n
    End Function

    Private Shared Sub 더하기(d As Dictionary(Of String, Integer), k As String)
        ' Empty keys are never counted.
        If k = "" Then Return
        If Not d.ContainsKey(k) Then d(k) = 0
        d(k) += 1
    End Sub

    ''' <summary>
    ''' 칸을 갈래별로 센 모으는 통.
    ''' </summary>
    Private Class 집계
        ''' <summary>
        ''' 총칸 = 계획대로 + 자동반영 + 손댐, since every compared cell lands in exactly one of the three.
        ''' </summary>
        Public 총칸 As Integer = 0
        Public 계획대로 As Integer = 0
        Public 자동반영 As Integer = 0   ' 행사·공휴일·고정 — 손댐이 아니다
        Public 손댐 As Integer = 0        ' 자동반영이 아닌데 기본과 다른 칸
        Public 태그별 As New Dictionary(Of String, Integer)()
        ''' <summary>
        ''' 0.34 and 0.67 on the week's position (0..1) separate the three buckets.
        ''' </summary>
        Public 주구간 As Integer() = New Integer(2) {}   ' [초, 중, 말]
        Public 요일별 As Integer() = New Integer(4) {}   ' 월~금
        Public 교시별 As New Dictionary(Of Integer, Integer)()
        Public 뺀과목 As New Dictionary(Of String, Integer)()
        Public 넣은과목 As New Dictionary(Of String, Integer)()
        Public 바꾼짝 As New Dictionary(Of String, Integer)()
        Public 주별칸수 As New List(Of Integer)()   ' 한 주에 손댄 칸 개수들
        ' ── 과목당 증감(시간배당 답안) — 손댄 쪽과 건드리지 않은 쪽을 가른다 ──
        Public 학급수 As Integer = 0
        ''' <summary>
        ''' Holds "시도|학교" keys of schools that had at least one matched class, so 학교수.Count is a
        ''' distinct count.
        ''' </summary>
        Public 학교수 As New HashSet(Of String)()
        Public 짝없음 As Integer = 0           ' 학년반에 TB_Sigan 행이 없어 견주지 못함
        ''' <summary>
        ''' Each edit adds +1 for the subject put in and -1 for the subject taken out, counted in
        ''' cells.
        ''' </summary>
        Public 순증가 As New Dictionary(Of String, Integer)()     ' 과목별 + / -
        ''' <summary>
        ''' Per-grade increase values added once per distinct class of that grade, so a grade with
        ''' three classes adds its school's values three times.
        ''' </summary>
        Public 증감합 As New Dictionary(Of String, Integer)()     ' 증감지도에 적힌 과목별 +시수 합
        Public 증감학교 As Integer = 0         ' 한 과목이라도 증감이 있는 학교
        Public 증감없는학교 As Integer = 0     ' 증감이 전혀 없는 학교(거의 없어야 함)
    End Class

    ''' <summary>
    ''' 전국을 훑어 순수 조정 칸을 캐낸다. 결과를 글로 돌려준다.
    ''' </summary>
    Public Shared Function Run(연도 As String, Optional maxSchools As Integer = 200) As String
        Dim log As New StringBuilder()
        log.AppendLine("=== 시수 조정 패턴 전국 실측 (sigandiff nation) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        log.AppendLine("연도=" & 연도 & "  (웹DB 읽기만 — 아무것도 바꾸지 않습니다)")
        log.AppendLine()

        Dim c As New 집계()
        Dim full = LegacyWebDb.ConnFull
        ' When the full connection string contains this marker, the survey stops before opening
        ' any connection.
        If full.Contains("port=9;") Then
            log.AppendLine("직결이 꺼져 있어 훑을 수 없습니다. 개발 PC에서만 쓰는 진단 창구입니다.")
            Return log.ToString()
        End If

        ' The year becomes part of a backtick-quoted table name; doubling any backtick keeps the
        ' year inside the quotes, because identifiers cannot be passed as parameters.
        Dim 시간표명 = "`tb_" & If(연도, "").Replace("`", "``") & "_sigan2`"
        Try
            Using conn As New MySqlConnection(full)
                conn.Open()

                ' ── ① 연간시간표를 올린 학교 목록(표본 추림) ──
                Dim 학교들 As New List(Of String())()
                Using q = conn.CreateCommand()
                    q.CommandText = "SELECT DISTINCT xSido, xSchool FROM " & 시간표명 & " ORDER BY xSido, xSchool"
                    Using r = q.ExecuteReader()
                        While r.Read()
                            학교들.Add(New String() {r.GetString(0), r.GetString(1)})
                        End While
                    End Using
                End Using
                log.AppendLine("[학교] 연간시간표를 올린 학교 " & 학교들.Count & "곳")

                Dim 표본 As List(Of String())
                ' A maxSchools of zero or less means all schools are scanned.
                If maxSchools > 0 AndAlso 학교들.Count > maxSchools Then
                    ' ★ 고르게 건너뛴다.
                    Dim 발 As Double = CDbl(학교들.Count) / CDbl(maxSchools)
                    표본 = New List(Of String())()
                    Dim 발순 As Double = 0
                    ' The step is count/max; with 500 schools and max 200 the step is 2.5, so it
                    ' picks indices 0, 2, 5, 7, 10 and so on, stopping at 200 picks or past the
                    ' end.
                    Do While 표본.Count < maxSchools AndAlso CInt(Math.Floor(발순)) < 학교들.Count
                        표본.Add(학교들(CInt(Math.Floor(발순))))
                        발순 += 발
                    Loop
                    log.AppendLine("  → 고르게 건너뛰며 " & 표본.Count & "곳 표본")
                Else
                    표본 = 학교들
                    log.AppendLine("  → 전부 훑음")
                End If
                log.AppendLine()

                ' ── ①-b 시간배당 증감 지도 ── 어느 줄이 학년·과목 증감시수인지 양식에서 짚는다.
                '   《증감시수》 줄 앞의 《구분-과목》 줄을 읽어 줄마다 열-과목 사전을 둔다.
                Dim 증감줄 As List(Of Integer) = Nothing
                Dim 줄별열과목 As Dictionary(Of Integer, Dictionary(Of Integer, String)) = Nothing
                Dim 지도있음 As Boolean
                Dim 지도글 As String
                ' 지도로그 is Shared, so clearing it, filling it and copying it happen under one lock,
                ' keeping two concurrent runs from mixing their map text.
                SyncLock 지도로그
                    지도로그.Clear()
                    지도있음 = 증감지도(AppSettings.GetBasePath(), 증감줄, 줄별열과목)
                    지도글 = 지도로그.ToString()
                End SyncLock
                log.AppendLine("[증감 지도] " & If(지도있음, "증감 줄 " & 증감줄.Count & "개", "못 읽음 — 증감 대조를 건너뜁니다"))
                If 지도있음 Then
                    log.Append(지도글)
                    ' The grade label is the position of the 증감시수 row in sheet order: the first
                    ' such row is grade 1.
                    For k = 0 To 증감줄.Count - 1
                        Dim 세기 = 줄별열과목(증감줄(k))
                        log.AppendLine("  " & (k + 1) & "학년(줄 " & 증감줄(k) & ") → " & String.Join(" ", From kv In 세기.OrderBy(Function(x) x.Key) Select kv.Key & "=" & kv.Value))
                    Next
                End If

                ' ── ②-b 시간배당을 올린 학교의 증감 — 과목별로 뭉뚱그림 ──
                '   양식이 짚어 둔 줄의 칸을 TB_SISU의 x1에서 바로 읽는다.
                '   못 읽는 수와 빈 칸은 0.
                Dim 학교별증감 As New Dictionary(Of String, Dictionary(Of String, Dictionary(Of String, Integer))) ' 시도|학교 → 학년 → 과목 → +시수
                If 지도있음 Then
                    Try
                        Using q = conn.CreateCommand()
                            q.CommandText = "SELECT xSido, xSchool, x1 FROM TB_SISU WHERE xYear=@y"
                            q.Parameters.AddWithValue("@y", 연도)
                            q.CommandTimeout = 600
                            Using r = q.ExecuteReader()
                                While r.Read()
                                    ' Rows whose x1 is NULL are skipped and count toward neither
                                    ' school tally.
                                    If r.IsDBNull(2) Then Continue While
                                    Dim 씻 = x1풀기(r.GetString(2))
                                    Dim 이세 As New Dictionary(Of String, Dictionary(Of String, Integer))()
                                    Dim 증감있음 As Boolean = False
                                    ' Grade keys are "1", "2", … by row order, matching CStr(hak)
                                    ' from the class id later on. Nonzero values of columns that
                                    ' fold to the same subject are summed.
                                    For gi = 0 To 증감줄.Count - 1
                                        Dim g = CStr(gi + 1)
                                        이세(g) = New Dictionary(Of String, Integer)()
                                        For Each kv In 줄별열과목(증감줄(gi))
                                            Dim ci = 증감줄(gi) & "," & kv.Key
                                            Dim v = If(씻.ContainsKey(ci), 숫자(씻(ci)), 0)
                                            If v <> 0 Then
                                                이세(g)(kv.Value) = If(이세(g).ContainsKey(kv.Value), 이세(g)(kv.Value), 0) + v
                                                증감있음 = True
                                            End If
                                        Next
                                    Next
                                    학교별증감(r.GetString(0) & "|" & r.GetString(1)) = 이세
                                    ' These tallies go up once per TB_SISU row read, while a
                                    ' repeated school key keeps only the last row's dictionary.
                                    If 증감있음 Then c.증감학교 += 1 Else c.증감없는학교 += 1
                                End While
                            End Using
                        End Using
                    Catch ex As Exception
                        ' A read failure is logged and the survey goes on with whatever schools
                        ' were already collected.
                        log.AppendLine("  ⚠증감 읽기 실패: " & ex.Message)
                    End Try
                    log.AppendLine("  시간배당을 올린 학교 " & 학교별증감.Count & "곳")
                End If
                log.AppendLine()

                ' ── ② 칸마다 나란히 두기 — 학년반이 제 기본시간표를 가진 칸만(월~금 전 교시) ──
                '   판단은 모두 원래 짜던대로, 그저 나란히 놓을 뿐.
                For Each e In 표본
                    Dim key = e(0) & "|" & e(1)
                    ' Schools with no TB_SISU row get an empty map, so their classes add nothing
                    ' to 증감합.
                    Dim 증감세 As Dictionary(Of String, Dictionary(Of String, Integer)) = If(학교별증감.ContainsKey(key), 학교별증감(key), New Dictionary(Of String, Dictionary(Of String, Integer))())

                    ' TB_Sigan 행마다 칸 사전을 만들어 둔다
                    Dim 칸사전 As New Dictionary(Of String, Dictionary(Of String, String))()
                    Using qq = conn.CreateCommand()
                        ' Builds "학기|학년|반" → ("day|period" → folded subject) from base rows.
                        ' Columns x1..x5 are days 0..4, matching the index into 요일글.
                        qq.CommandText = "SELECT xhakki,xhak,xban,x1,x2,x3,x4,x5 FROM TB_Sigan WHERE xSido=@a AND xSchool=@b AND xyear=@y"
                        qq.Parameters.AddWithValue("@a", e(0)) : qq.Parameters.AddWithValue("@b", e(1)) : qq.Parameters.AddWithValue("@y", 연도)
                        Using rr = qq.ExecuteReader()
                            While rr.Read()
                                Dim 사전key = rr.GetString(0) & "|" & rr.GetValue(1).ToString() & "|" & rr.GetValue(2).ToString()
                                ' Several rows with the same key merge into one dictionary, and a
                                ' later row overwrites the same day and period.
                                If Not 칸사전.ContainsKey(사전key) Then 칸사전(사전key) = New Dictionary(Of String, String)()
                                For day = 0 To 4
                                    Dim 칸 = If(rr.IsDBNull(3 + day), "", rr.GetString(3 + day))
                                    Dim 칸들 = 칸.Split("^"c)
                                    ' Element 0 is the empty text before the leading "^", so
                                    ' periods are elements 1..8. A shorter string yields fewer
                                    ' periods, and empty subjects are not stored.
                                    For px = 1 To Math.Min(8, 칸들.Length - 1) ' 1..8 = 교시 (앞에 빈 칸 하나 — 잰 줄이 ^로 시작)
                                        Dim 접 = 접기(칸들(px))
                                        If 접 <> "" Then
                                            칸사전(사전key)(day & "|" & px) = 접  ' ★ 요일·교시 키
                                        End If
                                    Next
                                Next
                            End While
                        End Using
                    End Using

                    Dim 학급번호 = New HashSet(Of String)()
                    Using qq = conn.CreateCommand()
                        ' x1..x30 hold the weekly cells of one class for one term, and the class
                        ' comes from xmyid.
                        qq.CommandText = "SELECT xhakki, xmyid, " & String.Join(",", Enumerable.Range(1, 30).Select(Function(i As Integer) "x" & i)) & " FROM " & 시간표명 & " WHERE xSido=@a AND xSchool=@b"
                        qq.Parameters.AddWithValue("@a", e(0)) : qq.Parameters.AddWithValue("@b", e(1))
                        Using rr = qq.ExecuteReader()
                            While rr.Read()
                                Dim 학기 = If(rr.IsDBNull(0), "", rr.GetString(0))
                                Dim myid = If(rr.IsDBNull(1), "", rr.GetString(1))
                                ' xmyid must be exactly "hak-ban" with two integers, for example
                                ' "2-3". Anything else skips the row without counting it.
                                Dim s = myid.Split("-"c)
                                If s.Length <> 2 Then Continue While
                                Dim hak As Integer = 0, ban As Integer = 0
                                If Not Integer.TryParse(s(0), hak) Then Continue While
                                If Not Integer.TryParse(s(1), ban) Then Continue While
                                Dim 칸사전Key = 학기 & "|" & hak & "|" & ban
                                ' The key must match the TB_Sigan key text exactly. A class-term
                                ' with no base row counts as 짝없음 and is left out of every cell
                                ' tally.
                                If Not 칸사전.ContainsKey(칸사전Key) Then
                                    c.짝없음 += 1 : Continue While
                                End If
                                Dim 건 = 칸사전(칸사전Key)

                                c.학급수 += 1 : c.학교수.Add(key)
                                Dim 학년반칸 As String = hak & "|" & ban
                                ' The set is per school and keyed without the term, so a class
                                ' seen in two terms adds its grade's increase only once.
                                If 학급번호.Add(학년반칸) Then
                                    Dim 학년2 As String = CStr(hak)
                                    If 증감세.ContainsKey(학년2) Then
                                        For Each kv As KeyValuePair(Of String, Integer) In 증감세(학년2)
                                            c.증감합(kv.Key) = If(c.증감합.ContainsKey(kv.Key), c.증감합(kv.Key), 0) + kv.Value
                                        Next
                                    End If
                                End If

                                ' 이 학년반의 주별 칸 x1~x30 → 빈 것 빼고 모음
                                Dim 칸들2 As New List(Of String)()
                                ' Blank week columns are dropped, so weekIndex counts only filled
                                ' weeks in column order.
                                For i = 0 To 29
                                    Dim v = If(rr.IsDBNull(2 + i), "", rr.GetString(2 + i))
                                    If v.Trim() <> "" Then 칸들2.Add(v)
                                Next
                                If 칸들2.Count = 0 Then Continue While

                                ' 한 주에 몇 칸(실측 ④)
                                For weekIndex = 0 To 칸들2.Count - 1
                                    '   0..1 (정규화)
                                    Dim 정규화숨 As Double = If(칸들2.Count <= 1, 0.0, CDbl(weekIndex) / CDbl(칸들2.Count - 1))
                                    ' With 10 filled weeks, index 3 gives 0.333 (초), index 6 gives
                                    ' 0.667, which is below 0.67 (중), and index 7 gives 0.778 (말).
                                    ' A single week always lands in 초.
                                    Dim 이주칸수 As Integer = 0

                                    ' One week string can hold many cells; each regex match is one
                                    ' dated cell.
                                    For Each 칸m As Match In 칸정규식.Matches(칸들2(weekIndex))
                                        Dim 요글 = 칸m.Groups(2).Value
                                        ' Weekend days match the regex but are not in 요일글, so they
                                        ' are skipped.
                                        Dim 요번호 = Array.IndexOf(요일글, 요글)
                                        If 요번호 < 0 Then Continue For
                                        Dim 교시 As Integer = 0
                                        Integer.TryParse(칸m.Groups(3).Value, 교시)
                                        ' A period that fails to parse stays 0 and is skipped,
                                        ' just like periods above 8.
                                        If 교시 < 1 OrElse 교시 > 8 Then Continue For

                                        Dim 지금과목 As String = 접기(칸m.Groups(4).Value)
                                        Dim 태그 = 칸m.Groups(5).Value
                                        ' 기본도 빈 칸, 지금도 빈 칸은 칸이 아니다
                                        Dim 맡c As String = 요번호 & "|" & 교시
                                        ' Looks up the base subject by the same "day|period" key
                                        ' built from TB_Sigan. If the base has no lesson there, it
                                        ' counts as "".
                                        Dim 기본과목 As String = If(건.ContainsKey(맡c), 건(맡c), "")
                                        ' Only cells empty on both sides are skipped. A lesson
                                        ' placed in a base-empty period is still counted.
                                        If 기본과목 = "" AndAlso 지금과목 = "" Then Continue For

                                        ' 이 칸을 셈
                                        c.총칸 += 1
                                        더하기(c.태그별, If(태그 = "", "(빈)", 태그))

                                        ' 자동반영은 빼고 순수 조정만 센다
                                        If 태그.Contains("행") OrElse 태그.Contains("공") OrElse 태그.Contains("고") Then
                                            ' A tag containing any of these three characters marks
                                            ' an automatic change: the cell is counted in 총칸 and
                                            ' the tag tally, but never as an edit.
                                            c.자동반영 += 1
                                            Continue For
                                        End If
                                        ' The comparison uses folded subjects, so edits within one
                                        ' folded group count as 계획대로.
                                        If Not (기본과목 = 지금과목) Then
                                            c.손댐 += 1
                                            이주칸수 += 1

                                            ' ④ 어느 주에 손대나
                                            If 정규화숨 < 0.34 Then
                                                ' Each edited cell goes into exactly one week
                                                ' bucket, so the three buckets sum to 손댐.
                                                c.주구간(0) += 1   ' 초
                                            ElseIf 정규화숨 < 0.67 Then
                                                c.주구간(1) += 1   ' 중
                                            Else
                                                c.주구간(2) += 1   ' 말
                                            End If

                                            ' ⑤ 어느 요일·교시
                                            c.요일별(요번호) += 1
                                            If Not c.교시별.ContainsKey(교시) Then c.교시별(교시) = 0
                                            c.교시별(교시) += 1

                                            ' ⑥ 무엇을 넣고 무엇으로 바꾸나
                                            If 기본과목 <> "" AndAlso 지금과목 = "" Then
                                                더하기(c.뺀과목, 기본과목)  ' ★ 뺀 칸은 잴 수 없다
                                                ' A removed subject lowers its net count by one.
                                                If 기본과목 <> "" Then c.순증가(기본과목) = If(c.순증가.ContainsKey(기본과목), c.순증가(기본과목), 0) - 1
                                            ElseIf 기본과목 = "" AndAlso 지금과목 <> "" Then
                                                더하기(c.넣은과목, 지금과목)
                                                ' An added subject raises its net count by one.
                                                c.순증가(지금과목) = If(c.순증가.ContainsKey(지금과목), c.순증가(지금과목), 0) + 1
                                            Else
                                                더하기(c.바꾼짝, 기본과목 & "→" & 지금과목)
                                                ' A swap moves one cell from the base subject to the
                                                ' new one, for example 수→영 gives 영 +1 and 수 -1.
                                                c.순증가(지금과목) = If(c.순증가.ContainsKey(지금과목), c.순증가(지금과목), 0) + 1
                                                c.순증가(기본과목) = If(c.순증가.ContainsKey(기본과목), c.순증가(기본과목), 0) - 1
                                            End If
                                        Else
                                            c.계획대로 += 1
                                        End If
                                    Next

                                    ' Only weeks with at least one edit are kept, so the later
                                    ' average is over edited weeks only.
                                    If 이주칸수 > 0 Then c.주별칸수.Add(이주칸수)
                                Next
                            End While
                        End Using
                    End Using
                Next
            End Using
        Catch ex As Exception
            ' Any exception in the scan returns just the header lines and this message; partial
            ' tallies are not reported.
            log.AppendLine("[FAIL] " & ex.Message)
            Return log.ToString()
        End Try

        ' 학급수 counts class-term rows that matched a base timetable, not distinct classes.
        log.AppendLine("[표본] 학교 " & c.학교수.Count & "곳 · 학급-학기 " & c.학급수 & "개 (기본시간표 짝 없음 " & c.짝없음 & "개 제외)")
        log.AppendLine()

        ' Stopping here also keeps 비율 from dividing by zero.
        If c.총칸 = 0 Then
            log.AppendLine("→ 견줄 칸이 없습니다.")
            Return log.ToString()
        End If

        ' Percent of all compared cells to one decimal, for example 37 of 200 gives "18.5%".
        Dim 비율 = Function(n As Integer) (n * 100.0 / c.총칸).ToString("0.0") & "%"

        log.AppendLine("[칸 갈래] 견준 칸 " & c.총칸 & "개")
        log.AppendLine("  계획 그대로      " & c.계획대로 & " (" & 비율(c.계획대로) & ")")
        log.AppendLine("  저절로 바뀜      " & c.자동반영 & " (" & 비율(c.자동반영) & ")  ← 행사·공휴일·고정")
        log.AppendLine("  🔴선생님이 손댐  " & c.손댐 & " (" & 비율(c.손댐) & ")")
        ' Top 8 tags by count; "(빈)" stands for cells with no tag.
        log.AppendLine("  태그: " & String.Join(" · ", c.태그별.OrderByDescending(Function(x) x.Value).Take(8).Select(Function(x) x.Key & " " & x.Value)))
        log.AppendLine()

        If c.손댐 = 0 Then
            log.AppendLine("→ 순수 조정이 없습니다.")
            Return log.ToString()
        End If

        ' Percent of edited cells with no decimals. 손댐 > 0 is ensured just above.
        Dim pct = Function(n As Integer) (n * 100.0 / c.손댐).ToString("0") & "%"

        log.AppendLine("[① 어느 주에 손대나]  지금 규칙 = 학기말부터 역순")
        log.AppendLine("  학기 초 " & c.주구간(0) & "(" & pct(c.주구간(0)) & ") · " &
                       "중반 " & c.주구간(1) & "(" & pct(c.주구간(1)) & ") · " &
                       "학기 말 " & c.주구간(2) & "(" & pct(c.주구간(2)) & ")")
        log.AppendLine()

        log.AppendLine("[② 어느 요일·교시]  지금 규칙 = 요일 금→월")
        Dim 요일말 As New List(Of String)()
        ' The five day indices are the same ones used by 요일별 and by the TB_Sigan day keys.
        For k = 0 To 4
            요일말.Add(요일글(k) & " " & c.요일별(k) & "(" & pct(c.요일별(k)) & ")")
        Next
        log.AppendLine("  요일: " & String.Join(" · ", 요일말))
        ' Periods are listed by edit count, highest first, at most eight.
        log.AppendLine("  교시: " & String.Join(" · ", c.교시별.OrderByDescending(Function(x) x.Value).Take(8).Select(Function(x) x.Key & "교시 " & x.Value & "(" & pct(x.Value) & ")")))
        log.AppendLine()

        log.AppendLine("[③ 무엇을 넣고 무엇으로 바꾸나]")
        log.AppendLine("  ⚠'뺀 것'은 잴 수 없다 — 연간시간표에 **빈 칸은 아예 저장되지 않는다**")
        log.AppendLine("    (표본 5,639칸에 과목이 빈 칸 0개, 2026-08-03 실측). 그래서 교체·추가만 보인다.")
        ' The removed-subject line appears only when at least one removal was seen.
        If c.뺀과목.Count > 0 Then
            log.AppendLine("  (뺌으로 잡힌 것: " & String.Join(" · ", c.뺀과목.OrderByDescending(Function(x) x.Value).Take(8).Select(Function(x) x.Key & " " & x.Value)) & ")")
        End If
        log.AppendLine("  넣은 과목: " & String.Join(" · ", c.넣은과목.OrderByDescending(Function(x) x.Value).Take(8).Select(Function(x) x.Key & " " & x.Value)))
        log.AppendLine("  바꾼 짝:   " & String.Join(" · ", c.바꾼짝.OrderByDescending(Function(x) x.Value).Take(10).Select(Function(x) x.Key & " " & x.Value)))
        log.AppendLine()

        If c.주별칸수.Count > 0 Then
            log.AppendLine("[④ 한 주에 몇 칸]  지금 규칙 = 한 주 상한 = 그 주 수업일수")
            log.AppendLine("  손댄 주 " & c.주별칸수.Count & "개 · 평균 " & c.주별칸수.Average().ToString("0.0") & "칸 · 가장 많은 주 " & c.주별칸수.Max() & "칸")
            log.AppendLine()
        End If

        ' ── ⑤ 과목당 증감 대조 — 손댄 것 vs 건드리지 않은 것 ──
        log.AppendLine("[⑤ 과목당 증감 대조]  손댄 것이 취향인가, 시간배당 증감을 지킨 것인가")
        log.AppendLine("  (시간배당을 올린 학교 기준) 증감 넣은 학교 " & c.증감학교 & "곳 · " &
                       "증감 0인 학교 " & c.증감없는학교 & "곳")
        ' An empty 증감합 means that no matched class found values for its grade, whether because the
        ' map failed, the read failed or the values were zero.
        If c.증감합.Count = 0 Then
            log.AppendLine("  (증감 자료를 못 읽었습니다 — 양식 지도 실패)")
        Else
            ' 크기 순 열
            Dim 과목순위 = (From k In c.순증가.Keys.Union(c.증감합.Keys)
                            Order By Math.Abs(If(c.순증가.ContainsKey(k), c.순증가(k), 0)) Descending).Take(12)
            ' Rows are the union of subjects in both tallies, ranked by the size of the net change
            ' and capped at 12.
            log.AppendLine("  과목 | 실제 순증가(칸) | 시간배당 증감(시수) | 설명되는 몫")
            For Each f In 과목순위
                Dim 실 = If(c.순증가.ContainsKey(f), c.순증가(f), 0)
                Dim 증 = If(c.증감합.ContainsKey(f), c.증감합(f), 0)
                Dim 설명 As String
                ' Share explained: 실 +40 with 증 +10 gives 25%. 실 +5 with 증 +12 is capped at 100%.
                ' Opposite signs or 증 = 0 give 0%, and 실 = 0 gives "-".
                If 실 = 0 Then
                    설명 = "-"
                ElseIf Math.Sign(실) <> Math.Sign(증) OrElse 증 = 0 Then
                    설명 = "0% (증감으로 설명 안 됨)"
                Else
                    설명 = Math.Min(100, CInt(Math.Abs(증) * 100.0 / Math.Abs(실))) & "%"
                End If
                ' The format "+#;-#;0" shows 7 as "+7", -3 as "-3" and 0 as "0", padded so the
                ' columns line up.
                log.AppendLine("  " & f.PadRight(4) & " | " & 실.ToString("+#;-#;0").PadLeft(9) & " | " & 증.ToString("+#;-#;0").PadLeft(9) & " | " & 설명)
            Next
            ' Only positive values go into both totals, so decreases do not cancel increases in
            ' the overall share.
            Dim 실전체 As Integer = c.순증가.Values.Where(Function(v) v > 0).Sum()
            Dim 증전체 As Integer = c.증감합.Values.Where(Function(v) v > 0).Sum()
            log.AppendLine("  ── 늘어난 쪽 전체: 실제 +" & 실전체 & "칸 · 증감 +" & 증전체 & "시수 → " &
                           If(실전체 = 0, "-", CInt(Math.Min(100, 증전체 * 100.0 / 실전체)) & "%가 증감으로 설명됨"))
            log.AppendLine("  ⚠나머지가 **순수 취향**이다. 규칙 기본값은 이 나머지에서만 뽑아야 한다.")
            log.AppendLine("  ⚠읽을 때 조심할 것 두 가지")
            log.AppendLine("    ① 1·2학년은 바생·슬생·즐생 세 열이 모두 '통' 한 칸으로 합쳐진다(양식이 그렇게 생겼다)")
            log.AppendLine("    ② 빈 칸이 저장되지 않아 '뺌'이 안 잡히므로 순증가가 전 과목에서 부풀어 있다")
            log.AppendLine("       (기본시간표에 없던 교시에 수업이 들어간 것도 '늘었다'로 세어진다)")
            log.AppendLine("    → 그래서 **부호와 차례**를 본다. 크기를 곧이곧대로 견주면 안 된다.")
        End If

        Return log.ToString()
    End Function

#Region "보조 틀"
    ' 연간시간표 칸: 날짜^요일^교시^과목^태그
    Private Shared ReadOnly 칸정규식 As New Regex( _
        "(\d{4}\.\d{2}\.\d{2})\^([월화수목금토일])\^(\d+)\^([^\^]*)\^([^\^]*)", RegexOptions.Compiled)
    ''' <summary>
    ''' The order of these days sets the day index 0..4 used in matching, in base keys and in report
    ''' labels.
    ''' </summary>
    Private Shared ReadOnly 요일글 As String() = {"월", "화", "수", "목", "금"}
#End Region
End Class
End Namespace
