' Turns a teacher's free-form Korean request about the class timetable into structured
' constraints: periods to empty, days to leave alone, periods a subject must avoid and days a
' subject should gather on. There are two independent paths. 알아듣기AI sends the text to a server and
' maps its JSON reply field by field. 알아듣기 works locally, splitting the text into fragments and
' matching keyword patterns. Both fill the same 알아들은것 container, which 되읽기 turns back into a
' readback message; every member is shared and keeps no state between calls.
Imports System.Text
Imports System.Text.Json
Imports System.Text.RegularExpressions
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.YearTime
    ''' <summary>
    ''' 수업표를 짜 달라고 말한 것을 알아듣는다. 두 갈래다.
    '''   1) AI 서버에 물어 알아듣는다(<see cref="알아듣기AI"/>).
    '''   2) 규칙으로 알아듣는다(<see cref="알아듣기"/>).
    ''' 알아들은 것은 <see cref="알아들은것"/>에 담긴다.
    ''' </summary>
    Public NotInheritable Class AiTalk

        ''' <summary>수업표 말주머니의 알아들은 것. 여러 개 담을 수 있다.</summary>
        Public Class 알아들은것
            ''' <summary>
            ''' Each entry is {day, period}, with day 0–4 indexing 요일글. The rule parser gives
            ''' periods 1–8, or 0 meaning the whole day; server values are stored unchecked.
            ''' </summary>
            Public 비울자리 As New List(Of Integer())
            Public 손대지말요일 As New HashSet(Of Integer)
            Public 과목금지교시 As New Dictionary(Of String, HashSet(Of Integer))
            Public 과목선호요일 As New Dictionary(Of String, HashSet(Of Integer))
            Public 알아들은말 As New List(Of String)
            Public 못알아들은말 As New List(Of String)
            ''' <summary>
            ''' Only the four constraint collections count, so a result holding nothing but 못알아들은말
            ''' reports False.
            ''' </summary>
            Public ReadOnly Property 있나() As Boolean
                Get
                    Return 비울자리.Count > 0 OrElse 손대지말요일.Count > 0 OrElse 과목금지교시.Count > 0 OrElse 과목선호요일.Count > 0
                End Get
            End Property
        End Class

        ''' <summary>
        ''' An index here is the day number used by every constraint (0 = 월 … 4 = 금), so weekends
        ''' cannot be expressed.
        ''' </summary>
        Private Shared ReadOnly 요일글 As String() = {"월", "화", "수", "목", "금"}

        ''' <summary>
        ''' Private so the class is only used through its shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' AI 서버에 말을 보내 알아들은 것을 받는다. 받지 못하면 Nothing을 내고 까닭을 <paramref name="실패까닭"/>에 담는다.
        ''' 서버가 되묻는 말은 <paramref name="물어볼말"/>에 담긴다.
        ''' </summary>
        Public Shared Function 알아듣기AI(ByVal 말 As String, ByVal 과목들 As IEnumerable(Of String), ByVal who As String, ByRef 물어볼말 As String, ByRef 실패까닭 As String) As 알아들은것
            물어볼말 = ""
            실패까닭 = ""
            ' Any exception, from the client call or from reading a JSON value of the wrong kind,
            ' ends up in the Catch, which returns Nothing with the message as 실패까닭.
            Try
                Dim 받은글 As String = EduApiClient.AiTalk(who, 말, 과목들, 실패까닭)
                ' A null or empty reply means nothing is parsed and Nothing is returned.
                If String.IsNullOrEmpty(받은글) Then Return Nothing

                Dim r As New 알아들은것
                Using doc As JsonDocument = JsonDocument.Parse(받은글)
                    Dim root As JsonElement = doc.RootElement
                    Dim v As JsonElement

                    If root.TryGetProperty("empty", v) AndAlso v.ValueKind = JsonValueKind.Array Then
                        For Each 자리 As JsonElement In v.EnumerateArray()
                            ' Pairs that do not have exactly two elements are skipped silently.
                            If 자리.GetArrayLength() = 2 Then r.비울자리.Add({자리(0).GetInt32(), 자리(1).GetInt32()})
                        Next
                    End If

                    If root.TryGetProperty("keep_days", v) AndAlso v.ValueKind = JsonValueKind.Array Then
                        For Each 날 As JsonElement In v.EnumerateArray()
                            r.손대지말요일.Add(날.GetInt32())
                        Next
                    End If

                    If root.TryGetProperty("subject_ban", v) AndAlso v.ValueKind = JsonValueKind.Object Then
                        For Each p As JsonProperty In v.EnumerateObject()
                            Dim 교시들 As New HashSet(Of Integer)
                            For Each n As JsonElement In p.Value.EnumerateArray()
                                교시들.Add(n.GetInt32())
                            Next
                            ' A subject whose list is empty is not added, so every stored set has
                            ' at least one period.
                            If 교시들.Count > 0 Then r.과목금지교시(p.Name) = 교시들
                        Next
                    End If

                    If root.TryGetProperty("subject_prefer", v) AndAlso v.ValueKind = JsonValueKind.Object Then
                        For Each p As JsonProperty In v.EnumerateObject()
                            Dim 요일들 As New HashSet(Of Integer)
                            For Each n As JsonElement In p.Value.EnumerateArray()
                                요일들.Add(n.GetInt32())
                            Next
                            If 요일들.Count > 0 Then r.과목선호요일(p.Name) = 요일들
                        Next
                    End If

                    If root.TryGetProperty("understood", v) AndAlso v.ValueKind = JsonValueKind.Array Then
                        For Each e As JsonElement In v.EnumerateArray()
                            r.알아들은말.Add(If(e.GetString(), ""))
                        Next
                    End If

                    If root.TryGetProperty("not_understood", v) AndAlso v.ValueKind = JsonValueKind.Array Then
                        For Each e As JsonElement In v.EnumerateArray()
                            r.못알아들은말.Add(If(e.GetString(), ""))
                        Next
                    End If

                    ' This reads "ask" without checking its kind; a non-string value throws and so
                    ' fails the whole call.
                    If root.TryGetProperty("ask", v) Then 물어볼말 = If(v.GetString(), "")
                End Using
                Return r
            Catch ex As Exception
                실패까닭 = ex.Message
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Parses the number part of a period phrase, for example "5" gives 5 and "다섯" gives 5.
        ''' Anything unknown gives 0, which callers reject through their 1–8 range checks.
        ''' </summary>
        Private Shared Function 숫자로(ByVal t As String) As Integer
            ' 아라비아 숫자("5교시") + 우리말 숫자("다섯교시").
            Dim 수 As Integer = 0
            If Integer.TryParse(t, 수) Then Return 수
            Select Case t
                Case "한", "하나", "일" : Return 1
                Case "두", "둘", "이" : Return 2
                Case "세", "셋", "삼" : Return 3
                Case "네", "넷", "사" : Return 4
                Case "다섯", "오" : Return 5
                Case "여섯", "육" : Return 6
                Case "일곱", "칠" : Return 7
                Case "여덟", "팔" : Return 8
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>받침에 맞춰 조사(은/는)를 고른다. "국어는"/"체육은".</summary>
        Private Shared Function 은는(ByVal w As String) As String
            ' Returns "은" for empty input and for a last character outside the Hangul syllable
            ' block.
            If String.IsNullOrEmpty(w) Then Return "은"
            Dim c As Integer = AscW(w(w.Length - 1))
            If c < &HAC00 OrElse c > &HD7A3 Then Return "은"
            ' A syllable without a final consonant has an offset divisible by 28. For 국어 the last
            ' syllable 어 is 0xC5B4, the offset 6580 is 235×28, so the result is "는". For 체육 the
            ' last syllable 육 gives 6945 mod 28 = 1, so the result is "은".
            Return If((c - &HAC00) Mod 28 = 0, "는", "은")
        End Function

        ''' <summary>
        ''' Checks 월 through 금 in order and returns the first day whose "요일" or "욜" form appears, or
        ''' -1 if none does.
        ''' </summary>
        Private Shared Function 요일찾기(ByVal t As String) As Integer
            For k As Integer = 0 To 4
                If t.Contains(요일글(k) & "요일") OrElse t.Contains(요일글(k) & "욜") Then Return k
            Next
            Return -1
        End Function

        ''' <summary>
        ''' 우리말을 규칙으로 알아들어 <see cref="알아들은것"/>을 낸다. AI를 쓰지 않는다.
        ''' 모르겠는 말은 모았다가 <see cref="되읽기"/>로 다시 들려준다.
        ''' </summary>
        Public Shared Function 알아듣기(ByVal 말 As String, ByVal 과목들 As IEnumerable(Of String)) As 알아들은것
            Dim r As New 알아들은것
            ' Blank input yields an empty result, so 있나 is False and 되읽기 returns "".
            If String.IsNullOrWhiteSpace(말) Then Return r

            ' Longest names come first, and the subject loop stops at its first hit. A longer name
            ' that contains a shorter one is therefore matched before the shorter one.
            Dim 과목긴로그 = 과목들.Where(Function(x) x <> "").Distinct().OrderByDescending(Function(x) x.Length).ToList()

            ' 말을 토막 — 한 번에 여럿 말할 수 있다("금요일 5교시 비워, 목요일은 건드리지 마")
            Dim 토막들() As String = 말.Split(New String() {".", ",", vbCrLf, vbLf, "그리고", " 또 "},
                                           StringSplitOptions.RemoveEmptyEntries)
            For Each 한토막 In 토막들
                Dim t As String = 한토막.Trim()
                If t = "" Then Continue For

                ' Only the subject rules in (d) set this flag; rules (a) to (c) skip straight to
                ' the next fragment instead.
                Dim 알아들음 As Boolean = False
                Dim 요일 As Integer = 요일찾기(t)

                ' (a) "목요일은 건드리지 마" — 그 요일은 손대지 않는다
                If 요일 >= 0 AndAlso (t.Contains("건드리지") OrElse t.Contains("손대지") OrElse t.Contains("그대로")) Then
                    r.손대지말요일.Add(요일)
                    r.알아들은말.Add(요일글(요일) & "요일은 손대지 않습니다")
                    Continue For
                End If

                ' (b) "5교시까지만" — 그 요일은 그 다음 교시부터 비운다
                Dim 까지 = Regex.Match(t, "([0-9]+|[한두세네다섯여섯일곱여덟]+)\s*교시\s*까지")
                ' This case is tested before (c), because the (c) pattern would also match
                ' "5교시까지".
                If 요일 >= 0 AndAlso 까지.Success Then
                    Dim 앞교시 As Integer = 숫자로(까지.Groups(1).Value)
                    ' The upper limit of 7 guarantees at least period 8 is emptied. For "금요일은
                    ' 4교시까지", the pairs {4,5}, {4,6}, {4,7} and {4,8} are added.
                    If 앞교시 >= 1 AndAlso 앞교시 < 8 Then
                        ' 그 앞교시(예 5교시)는 두되, 그 뒤(6교시)부터 비운다
                        Dim 비울시작 = 앞교시 + 1
                        For k As Integer = 비울시작 To 8
                            r.비울자리.Add({요일, k})
                        Next
                        r.알아들은말.Add(요일글(요일) & "요일은 " & 앞교시 & "교시까지만 둡니다(" & (앞교시 + 1) & "교시부터 비움)")
                        Continue For
                    End If
                End If

                ' (c) "금요일 5교시 비워" / "금요일 오후 낮엔 비워"
                ' 먼저 숫자로 된 교시를 찾아 보고, 그 숫자에 "비워·없애"가 붙었을 때만 비운다.
                Dim 만 = Regex.Match(t, "([0-9]+|[한두세네다섯여섯일곱여덟]+)\s*교시")
                ' A period number alone is not enough; one of the emptying verbs must also appear,
                ' otherwise the fragment falls through to the subject rules.
                If 요일 >= 0 AndAlso 만.Success AndAlso (t.Contains("비워") OrElse t.Contains("비우") OrElse t.Contains("없애") OrElse t.Contains("빼") OrElse t.Contains("지워")) Then
                    Dim 교시 As Integer = 숫자로(만.Groups(1).Value)
                    If 교시 >= 1 AndAlso 교시 <= 8 Then
                        r.비울자리.Add({요일, 교시})
                        r.알아들은말.Add(요일글(요일) & "요일 " & 교시 & "교시를 비웁니다")
                        Continue For
                    End If
                End If
                ' This runs only when no period number was found. "금요일 오후 낮엔 비워" therefore becomes
                ' {4,0}, the whole of Friday.
                If 요일 >= 0 AndAlso (t.Contains("비워") OrElse t.Contains("없애") OrElse t.Contains("쉬")) AndAlso Not 만.Success Then
                    ' "금요일 오후 낮엔 비워" 같이 숫자로 못 박은 게 없을 때 — 그 요일을 통째로 비운다
                    r.비울자리.Add({요일, 0}) ' 0은 "그 요일 전체"
                    r.알아들은말.Add(요일글(요일) & "요일을 통째로 비웁니다")
                    Continue For
                End If

                ' (d) 과목 + 조건: "체육은 금요일로", "국어는 1교시에 두지 마", "수학은 아침에"
                For Each 과목 In 과목긴로그
                    If Not t.Contains(과목) Then Continue For
                    ' The ban rule wins over the preference rule for the same subject. If the
                    ' period number is outside 1–8, the preference and morning checks still run.
                    If 만.Success AndAlso ((t.Contains("두지") OrElse t.Contains("넣지")) OrElse t.Contains("말")) Then
                        Dim no As Integer = 숫자로(만.Groups(1).Value)
                        If no >= 1 AndAlso no <= 8 Then
                            If Not r.과목금지교시.ContainsKey(과목) Then r.과목금지교시(과목) = New HashSet(Of Integer)
                            r.과목금지교시(과목).Add(no)
                            r.알아들은말.Add(과목 & 은는(과목) & " " & no & "교시에 두지 않습니다")
                            알아들음 = True
                            Exit For
                        End If
                    End If
                    ' "체육은 금요일로" — 그 요일에 모은다
                    If 요일 >= 0 AndAlso (t.Contains("로") OrElse t.Contains("에")) Then
                        If Not r.과목선호요일.ContainsKey(과목) Then r.과목선호요일(과목) = New HashSet(Of Integer)
                        r.과목선호요일(과목).Add(요일)
                        r.알아들은말.Add(과목 & 은는(과목) & " 되도록 " & 요일글(요일) & "요일에 모읍니다")
                        알아들음 = True
                        Exit For
                    End If
                    ' "수학은 아침에" — 5~8교시를 막아 앞 교시(1~4)에 둔다
                    If t.Contains("아침") OrElse t.Contains("앞교시") OrElse t.Contains("이른") Then
                        If Not r.과목금지교시.ContainsKey(과목) Then r.과목금지교시(과목) = New HashSet(Of Integer)
                        ' The morning rule bans periods 5 to 8, which leaves 1 to 4, and merges
                        ' them into any bans the subject already has.
                        For k As Integer = 5 To 8
                            r.과목금지교시(과목).Add(k)
                        Next
                        r.알아들은말.Add(과목 & 은는(과목) & " 앞 교시(1~4교시)에 둡니다")
                        알아들음 = True
                        Exit For
                    End If
                Next
                ' A fragment that matched no rule and no subject is kept verbatim, trimmed, for
                ' the readback.
                If 알아들음 Then Continue For

                ' (e) 못 알아들은 토막 — 모았다가 되읽기로 다시 들려준다
                r.못알아들은말.Add(t)
            Next

            Return r
        End Function

        ''' <summary>방금 알아들은 것과 못 알아들은 것을 선생님에게 다시 들려준다.
        ''' 못 알아들은 말이 있으면 다시 말해 보라는 길잡이를 붙인다.</summary>
        Public Shared Function 되읽기(ByVal r As 알아들은것) As String
            ' Returns an empty string when both message lists are empty.
            Dim sb As New StringBuilder()
            If r.알아들은말.Count > 0 Then
                sb.AppendLine("이렇게 알아들었습니다:")
                For Each e In r.알아들은말
                    sb.AppendLine("  · " & e)
                Next
            End If
            If r.못알아들은말.Count > 0 Then
                ' A blank line separates the two sections only when the understood section was
                ' written first.
                If sb.Length > 0 Then sb.AppendLine()
                sb.AppendLine("못 알아들은 말:")
                For Each e In r.못알아들은말
                    sb.AppendLine("  ? " & e)
                Next
                ' Example phrasings are appended only when something was not understood.
                sb.AppendLine()
                sb.AppendLine("이런 식으로 말해 주세요 —")
                sb.AppendLine("  금요일 5교시 비워 / 금요일은 4교시까지 / 목요일은 건드리지 마")
                sb.AppendLine("  국어는 1교시에 두지 마 / 체육 금요일로 / 수학 아침에")
            End If
            Return sb.ToString()
        End Function

    End Class
End Namespace
