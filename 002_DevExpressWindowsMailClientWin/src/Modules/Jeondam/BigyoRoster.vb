Option Strict On
Option Explicit On

Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam

    Public Module BigyoRoster

        ' ── 비교과 이름표: 숫자줄 NUM ─────────────────────────────
        ' 이름표는 NUM 80행의 sisu 필드에 칸순으로 저장된다.
        Public Const NAME_ROW_NUM As Integer = 80

        ' 이름표 필드 구분자(이름에 나올 수 없는 문자).
        Private Const SEP As Char = ChrW(&H2)

        ' ── 비교과 이름표 자리 체계 ─────────────────────────────────────────────
        ' 칸 = NUM 행 sisu 필드의 항목 번호(필드는 SEP로 나눈다).
        '   칸 1 사서, 칸 2 보건, 칸 3 영양, 칸 4 상담 — 기본 분류
        Public ReadOnly 기본갈래() As String = {"사서", "보건", "영양", "상담", "기타"}
        Public Const 자리수 As Integer = 20

        ' ── 비교과 자리풀기 ───────────────
        ' 자리표의 이름을 앞에서부터 다섯 칸에 채우고, 강사 이름과 넘치는 이름은 강사들로 보낸다.
        ' 그다음 결과 칸마다 옛 이름표에서의 칸 번호(옛자리번호)를 되짚는다:
        ' 먼저 이름이 그대로 같은 칸을, 없으면 끝 숫자를 뗀 이름이 같은 칸을 찾는다.
        Public Function 자리정하기(sido As String, school As String,
                                Optional rows As List(Of Dictionary(Of String, String)) = Nothing _
                                    ) As 비교과자리
            Dim result As New 비교과자리()
            ' 기본값 = [사서, 보건, 영양, 상담, 기타]
            Dim ddo As Integer = 0
            ' Defaults map each cell to itself, so 시수재배치 leaves rows 55 to 59 in place when
            ' nothing changes.
            Do While ddo <= 4
                result.이름들(ddo) = "비-" & 기본갈래(ddo)
                result.옛자리번호들(ddo) = ddo
                ddo += 1
            Loop
            ' 옛 이름표 = NUM 행의 칸순 나열. 행이 없거나 읽지 못하면 기본 이름을 쓴다.
            Dim nameLine(4) As String
            Dim gji As Integer = 0
            Do While gji <= 4
                nameLine(gji) = "비-" & 기본갈래(gji)
                gji += 1
            Loop
            ' 빈 칸과 강사 이름은 건너뛰고 앞 다섯 칸만 읽는다.
            Try
                If rows IsNot Nothing Then
                    For Each r As Dictionary(Of String, String) In rows
                        Dim num As Integer = 0
                        Integer.TryParse(If(r.ContainsKey("num"), r("num"), "0"), num)
                        If num <> NAME_ROW_NUM Then Continue For
                        Dim sisu As String = If(r.ContainsKey("sisu"), If(r("sisu"), ""), "")
                        Dim nameNames() As String = sisu.Split({SEP})
                        Dim nch As Integer = 0
                        For Each nm As String In nameNames
                            ' 다섯 칸이 다 차면 더 읽지 않는다.
                            If nch > 4 Then Exit For
                            Dim nn As String = nm.Trim
                            If nn = "" Then Continue For
                            ' 강사 이름은 건너뛴다
                            If nn.Replace("비-", "").Contains("강사") Then Continue For
                            nameLine(nch) = nn
                            nch += 1
                        Next
                        ' Only the first NUM 80 row is read.
                        Exit For
                    Next
                End If
            Catch
                ' 실패 — 기본 이름으로 진행
            End Try
            Dim table() As String = 자리표(sido, school, rows)
            Dim roster As HashSet(Of String) = 명부이름집합(sido, school)
            Dim used As Boolean = False
            ' 칸에 배정할 다음 칸 번호
            Dim cellno As Integer = 0
            Dim gi As Integer = 1
            Do While gi <= 자리수
                Dim name As String = If(table(gi), "").Trim
                If name = "" Then
                    ' 빈 번호 — 건너뜀
                Else
                    used = True
                    If name.Replace("비-", "").Contains("강사") Then
                        If Not result.강사들.Contains(name) Then result.강사들.Add(name)
                    Else
                        ' Only the first five non-instructor names in slot order become cells. The
                        ' rest go to the instructor list.
                        If cellno <= 4 Then
                            result.이름들(cellno) = name
                            ' 명단에 없는 이름의 칸을 표시한다
                            If roster IsNot Nothing AndAlso Not roster.Contains(name) Then result.명부에없음.Add(cellno)
                            cellno += 1
                        Else
                            ' 칸이 가득 찬 이후는 전부 강사로 간다
                            If Not result.강사들.Contains(name) Then result.강사들.Add(name)
                        End If
                    End If
                End If
                gi += 1
            Loop
            ' 배정된 이름이 전혀 없으면 기본 이름으로 이름표글을 만든다
            If Not used Then
                ' With no names in the table, the label text is the five default names rather than
                ' the twenty-field form, and the identity mapping from the defaults is kept.
                result.이름표글 = String.Join(SEP, result.이름들)
                Return result
            End If
            ' 남은 칸은 빈 칸으로 둔다.
            For w As Integer = cellno To 4
                ' Cells past the last assigned name are blank with old cell -1, so their hours are
                ' not carried over.
                result.이름들(w) = ""
                result.옛자리번호들(w) = -1
            Next
            ' 표준화: 이름 끝의 숫자를 뗀다.
            Dim 표준화 As ValueConverter(Of String, String) =
                Function(v As String)
                    Dim s As String = If(v, "").Trim
                    ' Only trailing digits are stripped, e.g. "비-사서12" becomes "비-사서".
                    Do While s.Length > 0 AndAlso Char.IsDigit(s(s.Length - 1))
                        s = s.Substring(0, s.Length - 1)
                    Loop
                    Return s
                End Function
            Dim product(4) As String
            Dim x As Integer = 0
            Do While x <= 4
                product(x) = 표준화(nameLine(x))
                x += 1
            Loop
            Dim usedOldCells As New HashSet(Of Integer)()
            ' 첫째 단계: 이름이 그대로 같은 옛칸을 찾는다.
            Dim j As Integer = 0
            Do While j <= 4
                ' Exact names are matched first so an unchanged name keeps its own old cell before
                ' a numbered variant can claim it. Example: old [비-상담1, 비-상담2], new [비-상담2,
                ' 비-상담3]: 비-상담2 takes old cell 1, then 비-상담3 strips to 비-상담 and takes the unused
                ' old cell 0.
                Dim old As Integer = Array.IndexOf(nameLine, If(result.이름들(j), ""))
                If old >= 0 Then
                    result.옛자리번호들(j) = old
                    usedOldCells.Add(old)
                End If
                j += 1
            Loop
            ' 둘째 단계: 못 찾은 칸은 표준화한 이름이 같은, 아직 쓰이지 않은 옛칸을 찾는다.
            Dim cs As Integer = 0
            Do While cs <= 4
                If Array.IndexOf(nameLine, If(result.이름들(cs), "")) < 0 Then
                    Dim key As String = 표준화(result.이름들(cs))
                    Dim found As Integer = -1
                    Dim cy As Integer = 0
                    Do While cy <= 4
                        ' A key of "" never matches, so blank cells and all-digit names stay at
                        ' -1.
                        If Not usedOldCells.Contains(cy) AndAlso product(cy) = key AndAlso key <> "" Then
                            found = cy
                            Exit Do
                        End If
                        cy += 1
                    Loop
                    result.옛자리번호들(cs) = found
                    If found >= 0 Then usedOldCells.Add(found)
                End If
                cs += 1
            Loop
            result.이름표글 = 자리표글(table)
            Return result
        End Function

        ' 비교과 자리풀기의 결과. 이름들은 결과 칸(0~4)의 이름이고,
        ' 옛자리번호들은 결과 칸 → 옛칸(없으면 -1)이다.
        Public Class 비교과자리
            Public 이름들(4) As String
            Public ReadOnly 강사들 As New List(Of String)
            Public ReadOnly 명부에없음 As New HashSet(Of Integer)
            Public 이름표글 As String = ""
            Public 옛자리번호들(4) As Integer
        End Class

        ' 옛칸 번호 → 새 칸 번호. 옮겨 갈 칸이 없으면 -1, 자리풀기 결과가 없으면 그대로.
        Public Function 새자리번호(자리 As 비교과자리, 옛j As Integer) As Integer
            If 자리 Is Nothing Then Return 옛j
            Dim k As Integer = 0
            Do While k <= 4
                ' Returns the first matching cell. Passing -1 returns the first cell that has no
                ' old cell.
                If 자리.옛자리번호들(k) = 옛j Then Return k
                k += 1
            Loop
            Return -1
        End Function

        ' 비교과 자리풀기의 시수 재배치. 비교과 시수 줄(55~59)을 옛칸 → 새 칸으로 옮기고,
        ' 나머지 줄은 그대로 둔다.
        Public Function 시수재배치(자리 As 비교과자리,
                                sisuByNum As Dictionary(Of Integer, String())) _
                                As Dictionary(Of Integer, String())
            Dim dst As New Dictionary(Of Integer, String())()
            If sisuByNum Is Nothing Then Return dst
            ' 비교과 줄을 제외하고 그대로 옮긴다.
            For Each kv In sisuByNum
                ' Rows 55 to 59 hold cells 0 to 4, so row 55 + k belongs to cell k.
                If kv.Key < 55 OrElse kv.Key > 59 Then dst(kv.Key) = kv.Value
            Next
            ' 결과가 없으면 비교과 줄도 그대로 둔다.
            If 자리 Is Nothing Then
                Dim i As Integer = 55
                Do While i <= 59
                    If sisuByNum.ContainsKey(i) Then dst(i) = sisuByNum(i)
                    i += 1
                Loop
                Return dst
            End If
            ' 새 칸의 줄 = 옛칸의 줄
            Dim k As Integer = 0
            Do While k <= 4
                Dim old As Integer = 자리.옛자리번호들(k)
                ' A cell with no old cell, or whose old row is absent, gets no row in the result,
                ' so those hours are dropped. An old row that no cell maps to is dropped too.
                If old >= 0 AndAlso sisuByNum.ContainsKey(55 + old) Then dst(55 + k) = sisuByNum(55 + old)
                k += 1
            Loop
            Return dst
        End Function

        ' "B1".."B20" — 자리 번호 표기.
        Public Function 자리글(n As Integer) As String
            If n < 1 OrElse n > 자리수 Then Return ""
            Return "B" & n
        End Function

        ' 자리 번호: "B1".."B20" 표기를 읽는다. 자리 번호가 아니면 0.
        Public Function 자리번호(v As String) As Integer
            Dim t As String = If(v, "").Trim
            ' "B0", "B21" and non-numeric tails all give 0.
            If t.Length < 2 OrElse (t(0) <> "B"c AndAlso t(0) <> "b"c) Then Return 0
            Dim k As Integer = 0
            If Not Integer.TryParse(t.Substring(1), k) Then Return 0
            If k < 1 OrElse k > 자리수 Then Return 0
            Return k
        End Function

        ' 학급목록에서 그 학교의 "비교과" 학급 명단을 읽어 만든 자리표.
        ' sort 값의 슬롯(1~자리수)이 비어 있으면 그곳에, 아니면 첫 빈 슬롯에 들어간다.
        ' 같은 이름이 둘 이상이면 처음 것만 둔다. 이어서 rows 의 이름표 행(NUM 80)에서
        ' 아직 없는 이름을 칸번호 슬롯에(차 있으면 첫 빈 슬롯에) 채운다.
        Public Function 자리표(sido As String, school As String,
                            Optional rows As List(Of Dictionary(Of String, String)) = Nothing _
                                        ) As String()
            ' Holds 21 elements so slots 1 to 20 index directly. Index 0 is never used.
            Dim table(자리수) As String
            Try
                Dim dup As New HashSet(Of String)
                Try
                    Dim grader = EduApiClient.GradeClassLoad(sido, school)
                    If grader IsNot Nothing Then
                        For Each r In grader
                            If (If(r.ContainsKey("grade"), r("grade"), "")) <> "비교과" Then Continue For
                            Dim n As String = (If(r.ContainsKey("class"), r("class"), "")).Trim
                            If n = "" Then Continue For
                            ' Names are stored with the 비- prefix, so list entries with and
                            ' without it collide in dup.
                            If Not n.StartsWith("비-") Then n = "비-" & n
                            If dup.Contains(n) Then Continue For
                            Dim k As Integer = 0
                            Integer.TryParse(If(r.ContainsKey("sort"), r("sort"), "0"), k)
                            ' Appending "" treats a Nothing slot as empty. A sort value outside 1
                            ' to 20 or on a taken slot falls to the first free slot. If every slot
                            ' is taken, the name is dropped.
                            If k >= 1 AndAlso k <= 자리수 AndAlso (table(k) & "") = "" Then
                                table(k) = n
                                dup.Add(n)
                            Else
                                Dim w As Integer = 1
                                Do While w <= 자리수
                                    If (table(w) & "") = "" Then
                                        table(w) = n
                                        dup.Add(n)
                                        Exit Do
                                    End If
                                    w += 1
                                Loop
                            End If
                        Next
                    End If
                Catch
                    ' 학급목록 실패 — 이름표 행으로 진행
                End Try
                ' NUM 80행 이름표에서 복원한다(칸번호 = 자리번호).
                If rows IsNot Nothing Then
                    For Each r In rows
                        Dim num As Integer = 0
                        Integer.TryParse(If(r.ContainsKey("num"), r("num"), "0"), num)
                        If num <> NAME_ROW_NUM Then Continue For
                        Dim sisu As String = If(r.ContainsKey("sisu"), If(r("sisu"), ""), "")
                        Dim names() As String = sisu.Split({SEP})
                        ' Only the first 20 fields are read, and field k goes to slot k + 1.
                        Dim last As Integer = Math.Min(자리수 - 1, names.Length - 1)
                        For k = 0 To last
                            Dim n As String = names(k).Trim
                            If n = "" OrElse dup.Contains(n) Then Continue For
                            If (table(k + 1) & "") = "" Then
                                table(k + 1) = n
                                dup.Add(n)
                            Else
                                Dim w As Integer = 1
                                Do While w <= 자리수
                                    If (table(w) & "") = "" Then
                                        table(w) = n
                                        dup.Add(n)
                                        Exit Do
                                    End If
                                    w += 1
                                Loop
                            End If
                        Next
                        Exit For
                    Next
                End If
            Catch
                ' 실패 — 그때까지의 자리표
            End Try
            Return table
        End Function

        ' 값 → 화면에 보일 성명. 자리 번호면 자리표값 이름, 없으면 그대로.
        Public Function 보일이름(값 As String, 자리표값() As String) As String
            Dim k As Integer = 자리번호(값)
            ' The length check covers tables shorter than 21. An empty slot shows the raw value.
            If k > 0 AndAlso 자리표값 IsNot Nothing AndAlso k < 자리표값.Length Then _
                Return If((자리표값(k) & "") <> "", 자리표값(k), 값)
            Return If(값, "")
        End Function

        ' 입력을 저장 값으로: 자리 번호면 대문자로, 이름이면 자리표의 슬롯→번호
        ' (못 찾거나 자리표 없으면 빈 값). 빈 입력은 빈 값.
        Public Function 저장자리(값 As String, 자리표값() As String) As String
            Dim t As String = If(값, "").Trim
            If t = "" Then Return ""
            ' Lowercase input such as "b7" is stored as "B7".
            If 자리번호(t) > 0 Then Return t.ToUpperInvariant
            If 자리표값 IsNot Nothing Then
                ' Capped so arrays shorter than 21 are not indexed past their end.
                Dim last As Integer = Math.Min(자리수, 자리표값.Length - 1)
                For k = 1 To last
                    ' The comparison is exact and case-sensitive. The first matching slot wins.
                    If String.Equals(If(자리표값(k), ""), t, StringComparison.Ordinal) _
                        Then Return 자리글(k)
                Next
            End If
            Return ""
        End Function

        ' 자리표값()(1~자리수) → 이름표글(SEP로 이은 문자열).
        Public Function 자리표글(자리표값() As String) As String
            If 자리표값 Is Nothing Then Return ""
            Dim b As New System.Text.StringBuilder()
            ' Always writes 20 fields joined by 19 separators, so field k - 1 is slot k. Example:
            ' only slot 2 set gives "", 비-보건, then 18 empty fields.
            For k = 1 To 자리수
                If k > 1 Then b.Append(SEP)
                If k < 자리표값.Length Then b.Append(If(자리표값(k), ""))
            Next
            Return b.ToString()
        End Function

        ' 그 학교 학급목록에서 "비교과" 학급 명단의 이름 집합. 학급목록이 없거나 비면 Nothing —
        ' 이때 명부 대조를 하지 않는다.
        Public Function 명부이름집합(sido As String, school As String) As HashSet(Of String)
            Try
                Dim grader = EduApiClient.GradeClassLoad(sido, school)
                If grader Is Nothing Then Return Nothing
                Dim s As New HashSet(Of String)
                For Each r In grader
                    If (If(r.ContainsKey("grade"), r("grade"), "")) <> "비교과" Then Continue For
                    Dim n As String = (If(r.ContainsKey("class"), r("class"), "")).Trim
                    If n = "" Then Continue For
                    If Not n.StartsWith("비-") Then n = "비-" & n
                    s.Add(n)
                Next
                ' An empty set is returned as Nothing so that callers skip the roster check
                ' instead of marking every cell.
                If s.Count = 0 Then Return Nothing
                Return s
            Catch
                Return Nothing
            End Try
        End Function

        ' 이름표글을 행에 담는다: NUM 80행이 있으면 그 sisu 필드를 교체, 없으면 추가.
        Public Sub 이름표담기(rows As List(Of Dictionary(Of String, String)), 이름표글 As String)
            ' Empty text never writes or clears the label row.
            If rows Is Nothing OrElse (이름표글 & "") = "" Then Return
            Try
                For Each r In rows
                    Dim num As Integer = 0
                    Integer.TryParse(If(r.ContainsKey("num"), r("num"), "0"), num)
                    ' Only the first NUM 80 row is updated.
                    If num = NAME_ROW_NUM Then
                        r("sisu") = 이름표글
                        Return
                    End If
                Next
                ' The added row leaves every other field blank.
                rows.Add(New Dictionary(Of String, String) From {
                    {"num", NAME_ROW_NUM.ToString}, {"id", ""}, {"jname", ""},
                    {"sCount", ""}, {"subject", ""}, {"gCount", ""}, {"grade", ""},
                    {"timeNum", ""}, {"desc", "비교과 이름표"}, {"makeName", ""},
                    {"makeTime", ""}, {"sisu", 이름표글}
                })
            Catch
                ' 실패 — 그대로
            End Try
        End Sub

    End Module

End Namespace
