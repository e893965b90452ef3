' Checks a year timetable and reports findings without changing any data. 진단 takes per-week
' weekday period counts, three prebuilt lists of rule-breaking places and per-subject hour pairs.
' It turns them into graded 짚은것 entries inside one 진단결과. 진도정합 compares each scheduled subject's
' cell count with the lesson rows that 차시세기 counts in its curriculum JSON. Both functions finish
' by writing 요약 from the severity tallies.
Namespace Modules.YearTime

    ''' <summary>
    ''' 연시간표 진단 — 갈래별로 튼튼한 곳, 살펴볼 곳, 문제를 짚습니다.
    ''' 진단은 어느 데이터도 바꾸지 않습니다.
    ''' </summary>
    Public NotInheritable Class AiHealth
        Private Sub New()
        End Sub

        Public Enum 무게
            괜찮음 = 0   ' 짚을 것이 없습니다.
            살핌 = 1     ' 살펴볼 것. 고치지 않아도 됩니다.
            문제 = 2     ' 문제.
        End Enum

        Public Class 짚은것
            Public 갈래 As String = ""
            Public 무게 As 무게 = 무게.살핌
            Public 말 As String = ""     ' 사람의 말 한마디
            Public 자리 As String = ""   ' 어디인가
            Public Overrides Function ToString() As String
                ' The marker shows severity at a glance: a red dot for 문제, a dot for 살핌, and two
                ' spaces for 괜찮음 so the text still lines up.
                Dim 표시 = If(무게 = AiHealth.무게.문제, "🔴", If(무게 = AiHealth.무게.살핌, "· ", "  "))
                Return 표시 & " [" & 갈래 & "] " & 말 & If(자리 <> "", "  — " & 자리, "")
            End Function
        End Class

        Public Class 진단결과
            Public 짚은것들 As New List(Of 짚은것)
            Public 요약 As String = ""
            Public ReadOnly Property 문제수 As Integer
                Get
                    Return 짚은것들.Where(Function(x) x.무게 = AiHealth.무게.문제).Count()
                End Get
            End Property
        End Class

        Public Class 주모양
            Public 주 As String = ""
            ''' <summary>
            ''' Five slots, indexes 0 to 4, each holding one weekday's period count.
            ''' </summary>
            Public 요일칸수 As Integer() = New Integer(4) {}   ' 월~금 교시 수
            Public ReadOnly Property 합 As Integer
                Get
                    Return 요일칸수.Sum()
                End Get
            End Property
            Public ReadOnly Property 편차 As Integer      ' 매일 고른가 — 높을수록 한쪽이 붐빈 날
                Get
                    ' Zero days are left out, so days with no classes do not count as uneven. For
                    ' {6,6,0,4,6} the days kept are {6,6,4,6}, giving 6−4 = 2. An all-zero week
                    ' gives 0.
                    Dim 켜진 = 요일칸수.Where(Function(x) x > 0).ToList()
                    If 켜진.Count = 0 Then Return 0
                    Return 켜진.Max() - 켜진.Min()
                End Get
            End Property
        End Class

        ''' <summary>
        ''' 6가지 갈래를 짚습니다.
        ''' </summary>
        Public Shared Function 진단(주들 As List(Of 주모양),
                                 하루3회 As List(Of String), 연속3 As List(Of String), 중간구멍 As List(Of String),
                                 시수차이 As Dictionary(Of String, Integer())) As 진단결과
            Dim r As New 진단결과

            ' ① 시수 ─ 편성 칸수가 기준과 어긋나는 과목.
            Dim 어긋난 = 시수차이.Where(Function(kv) kv.Value(0) > 0 AndAlso kv.Value(1) <> kv.Value(0)).ToList()
            ' Value(0) is the standard and Value(1) the scheduled count. Subjects with a standard
            ' of 0 or less are never flagged. For standard 3 and scheduled 5 the message ends
            ' "(+2)", because the format puts an explicit sign on the difference.
            If 어긋난.Count = 0 Then
                r.짚은것들.Add(New 짚은것 With {.갈래 = "시수", .무게 = 무게.괜찮음, .말 = "과목별 시수가 기준과 같습니다"})
            Else
                For Each kv In 어긋난
                    Dim 차이 = kv.Value(1) - kv.Value(0)
                    r.짚은것들.Add(New 짚은것 With {.갈래 = "시수", .무게 = 무게.문제,
                        .말 = String.Format("{0} 기준 {1} · 편성 {2} ({3:+0;-0})", kv.Key, kv.Value(0), kv.Value(1), 차이)})
                Next
            End If

            ' ② 하루 모양 ─ 매일의 교시 수가 얼마나 고른가. 한쪽이 붐비면 짚습니다.
            Dim 들쑥 = 주들.Where(Function(w) w.편차 >= 3).ToList()
            ' A week is flagged only when its spread is 3 or more. The location text names at most
            ' six such weeks.
            If 들쑥.Count = 0 Then
                r.짚은것들.Add(New 짚은것 With {.갈래 = "하루 모양", .무게 = 무게.괜찮음, .말 = "요일별 교시 수가 고릅니다(편차 2 이하)"})
            Else
                r.짚은것들.Add(New 짚은것 With {.갈래 = "하루 모양", .무게 = 무게.살핌,
                    .말 = String.Format("하루 교시 수가 들쑥날쑥한 주 {0}개", 들쑥.Count),
                    .자리 = String.Join(" · ", 들쑥.Take(6).Select(Function(w) String.Format("{0}(편차 {1})", w.주, w.편차)))})
            End If

            ' ③ 계단 ─ 뒤 주가 앞 주보다 길어지면 짚습니다.
            '    앞 주의 수업일수가 적어서일 수 있어 '살펴볼 것'일 뿐, 고칠 것은 아닙니다.
            Dim 계단 As New List(Of String)()
            ' Only neighbouring weeks are compared. Because of the skip below, a week with total 0
            ' blocks the comparison on both of its sides.
            For i = 1 To 주들.Count - 1
                If 주들(i - 1).합 = 0 OrElse 주들(i).합 = 0 Then Continue For
                ' With a previous total of 24, a total of 27 is flagged and 26 is not.
                If 주들(i).합 > 주들(i - 1).합 + 2 Then    ' 세 교시 이상 길어진 주부터
                    계단.Add(String.Format("{0}({1})<{2}({3})",
                        New Object() {주들(i - 1).주, 주들(i - 1).합, 주들(i).주, 주들(i).합}))
                End If
            Next
            If 계단.Count = 0 Then
                r.짚은것들.Add(New 짚은것 With {.갈래 = "계단", .무게 = 무게.괜찮음, .말 = "뒤로 갈수록 짧아지는 모양입니다"})
            Else
                r.짚은것들.Add(New 짚은것 With {.갈래 = "계단", .무게 = 무게.살핌,
                    .말 = String.Format("뒤 주가 앞 주보다 길어지는 곳 {0}곳 (수업일수가 적은 주면 정상입니다)", 계단.Count),
                    .자리 = String.Join(" · ", 계단.Take(5))})
            End If

            담기(r, "하루 3회", 하루3회, "같은 과목이 하루에 세 번 이상 들어간 자리")
            담기(r, "연속 3교시", 연속3, "같은 과목이 세 교시 내리 붙은 자리")
            담기(r, "중간 구멍", 중간구멍, "앞뒤는 수업인데 가운데가 빈 자리")

            ' The 문제 tally comes from every category above. That includes the three lists handled
            ' by 담기.
            Dim 문제 = r.문제수
            Dim 살핌 = r.짚은것들.Where(Function(x) x.무게 = 무게.살핌).Count()
            r.요약 = If(문제 = 0 AndAlso 살핌 = 0, "튼튼합니다 — 짚을 곳이 없습니다",
                       String.Format("문제 {0}가지 · 살펴볼 것 {1}가지", 문제, 살핌))
            Return r
        End Function

        ''' <summary>
        ''' A null or empty list is recorded as 괜찮음. Otherwise there is one 문제 entry carrying the
        ''' count, and its location text holds at most eight items.
        ''' </summary>
        Private Shared Sub 담기(r As 진단결과, 갈래 As String, 목록 As List(Of String), 말 As String)
            If 목록 Is Nothing OrElse 목록.Count = 0 Then
                r.짚은것들.Add(New 짚은것 With {.갈래 = 갈래, .무게 = 무게.괜찮음, .말 = 말 & " 없음"})
            Else
                r.짚은것들.Add(New 짚은것 With {.갈래 = 갈래, .무게 = 무게.문제,
                    .말 = 말 & " " & 목록.Count & "곳", .자리 = String.Join(" · ", 목록.Take(8))})
            End If
        End Sub

        ''' <summary>교육과정 JSON의 줄들에서 차시 칸이 채워진 줄 수를 셉니다.</summary>
        Public Shared Function 차시세기(json As String, 창체형 As Boolean) As Integer
            If String.IsNullOrEmpty(json) Then Return 0
            ' Creative-activity subjects keep the lesson text in cell 3 and other subjects in cell
            ' 31. A row whose cells array is too short for that index is not counted.
            Dim 칸 = If(창체형, 3, 31)
            Dim 수 = 0
            Try
                ' "rows":[ ... 한 줄 = 교시 ] 의 줄마다 cells의 차시 칸을 확인합니다.
                Dim rp = """rows"":["
                ' Matches the exact text "rows":[ with no whitespace inside. If that text is
                ' absent, the result is 0.
                Dim i = json.IndexOf(rp)
                If i < 0 Then Return 0
                Dim k = i + rp.Length
                While k < json.Length
                    ' Skips spaces, commas, line breaks and tabs between row objects.
                    While k < json.Length AndAlso (json(k) = " "c OrElse json(k) = ","c OrElse
                                                   json(k) = vbCr(0) OrElse json(k) = vbLf(0) OrElse
                                                   json(k) = vbTab(0))
                        k += 1
                    End While
                    ' Scanning stops at the closing bracket or at any character other than an
                    ' opening brace.
                    If k >= json.Length OrElse json(k) = "]"c OrElse json(k) <> "{"c Then Exit While
                    Dim end_ = CurriculumGridJson.FindMatchingBrace(json, k)
                    ' A negative index means no matching brace was found, so the rows counted so
                    ' far are returned.
                    If end_ < 0 Then Exit While
                    Dim gyo = json.Substring(k, end_ - k + 1)
                    k = end_ + 1
                    Dim cells = CurriculumGridJson.ExtractJsonArray(gyo, "cells")
                    If cells Is Nothing OrElse cells.Length <= 칸 Then Continue While
                    If Not String.IsNullOrWhiteSpace(cells(칸)) Then 수 += 1
                End While
            Catch
                Return 0
            End Try
            Return 수
        End Function

        ''' <summary>
        ''' 진도 정합. 편성에 잡힌 과목마다 시간표의 칸 수와
        ''' 이번 학기 교육과정의 차시 수를 견줍니다.
        ''' </summary>
        Public Shared Function 진도정합(학년 As Integer, 학기 As String, 연도 As String,
                                        칸수 As Dictionary(Of String, Integer)) As 진단결과
            Dim r As New 진단결과
            ' A subject whose name equals one of these five keys is counted with the
            ' creative-activity column.
            Dim 창체 As New HashSet(Of String)(New String() {"자", "동", "진", "창", "종"})
            Dim 어긋 = 0, 전체 = 0
            ' Subjects are handled from the most scheduled cells to the fewest, so the findings
            ' come out in that order.
            For Each kv In 칸수.OrderByDescending(Function(x) x.Value)
                Dim 과목 As String = kv.Key
                If 과목 = "" Then Continue For
                Dim 교육과정 = ""
                ' If the lookup fails, 교육과정 stays empty. 차시세기 then returns 0 and the subject is
                ' reported as a problem.
                Try
                    교육과정 = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교육과정2(학년, 학기, 과목, 연도)
                Catch
                End Try
                Dim 진도 = AiHealth.차시세기(교육과정, 창체.Contains(과목))
                전체 += 1
                ' A count of 0 covers several cases: no curriculum, no rows, or no filled lesson
                ' cell.
                If 진도 = 0 Then
                    r.짚은것들.Add(New AiHealth.짚은것 With {.갈래 = 과목, .무게 = AiHealth.무게.문제,
                        .말 = String.Format("시간표에 {0}칸이 있는데 진도가 하나도 없습니다", kv.Value)})
                    어긋 += 1
                Else
                    Dim 차이 = 진도 - kv.Value
                    ' A difference of up to ±2 counts as matching, 3 to 9 as 살핌, and 10 or more as
                    ' 문제. For example, 30 cells and 34 lessons give +4, which is 살핌.
                    If Math.Abs(차이) <= 2 Then
                        r.짚은것들.Add(New AiHealth.짚은것 With {.갈래 = 과목, .무게 = AiHealth.무게.괜찮음,
                            .말 = String.Format("칸 {0} · 진도 {1} — 맞습니다", kv.Value, 진도)})
                    Else
                        어긋 += 1
                        r.짚은것들.Add(New AiHealth.짚은것 With {.갈래 = 과목, .무게 = If(Math.Abs(차이) >= 10, AiHealth.무게.문제, AiHealth.무게.살핌),
                            .말 = String.Format("칸 {0} · 진도 {1} ({2:+0;-0}) — ", kv.Value, 진도, 차이) & If(차이 > 0, "진도가 더 많습니다(시간이 모자랍니다)", "진도가 모자랍니다(수업은 있는데 적을 것이 없습니다)")})
                    End If
                End If
            Next
            ' 전체 counts every non-empty subject that was looked up. 어긋 counts those outside the ±2
            ' band, including the ones with no lessons found.
            r.요약 = If(전체 = 0, "견줄 과목이 없습니다",
                       If(어긋 = 0, String.Format("과목 {0}개 모두 칸과 진도가 맞습니다", 전체),
                          String.Format("과목 {0}개 중 {1}개가 어긋납니다", 전체, 어긋)))
            Return r
        End Function
    End Class
End Namespace
