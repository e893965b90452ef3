Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Sijeong
    ''' <summary>
    ''' 옛 시정표(투게더 tb_time, 서버의 sijeong-old)를 읽어 검사한다.
    ''' 뭐가 들어 있고 무엇이 잘못인지 찾아 내고, 바로잡은 학급시정을 만든다.
    ''' </summary>
    Public Module SijeongOld

        ''' <summary>한 줄(옛 tb_time 에서 온 시간표의 말 한 줄).</summary>
        Public Class 옛줄
            Public 이름 As String = ""      ' 줄의 이름(1교시 …)
            Public 교시 As Integer = 0       ' 이름에 든 숫자, 없으면 0
            Public 시작 As Integer = -1      ' 몇 분(시·분을 한 수로 한 것), 못 읽으면 -1
            Public 끝 As Integer = -1
            Public 시작원문 As String = ""
            Public 끝원문 As String = ""
        End Class

        ''' <summary>검사에서 나온 흠.</summary>
        Public Class 흠
            Public 갈래 As String = ""              ' 못읽음 · 끝앞섬 · 앞뒤겹침
            Public 교시 As Integer = 0            ' 탈난 교시
            Public 말 As String = ""                 ' 사람이 알아들을 설명
            Public 고친시작 As Integer = -1      ' 바로잡았을 때 담을 값(없으면 -1)
            Public 고친끝 As Integer = -1
        End Class

        Private _캐시 As List(Of 옛줄) = Nothing

        ''' <summary>바뀐 옛 자료를 다시 읽도록 한다(불러온 뒤 호출).</summary>
        Public Sub 캐시비우기()
            _캐시 = Nothing
        End Sub

        ''' <summary>옛 자료는 투게더 건으로 본다 — 학급시정 환경이 있으면 그 건을 따른다.</summary>
        Private Function 볼학교() As Tuple(Of String, String)
            Try
                Dim v = Environment.GetEnvironmentVariable("EASYEDU_SIJEONGSCHOOL")
                ' The value must look like "city|school" with both parts non-blank; anything else
                ' falls back to the saved settings.
                If Not String.IsNullOrWhiteSpace(v) AndAlso v.Contains("|") Then
                    Dim p = v.Split("|"c)
                    If p.Length >= 2 AndAlso p(0).Trim() <> "" AndAlso p(1).Trim() <> "" Then
                        Return Tuple.Create(p(0).Trim(), p(1).Trim())
                    End If
                End If
            Catch
            End Try
            Return Tuple.Create(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""))
        End Function

        ''' <summary>서버에서 옛 자료를 읽어 '옛줄' 목록으로 쌓는다(1~8교시만). 읽기에 실패해도 빈 목록을 돌려준다.</summary>
        Public Function 읽기() As List(Of 옛줄)
            ' The cached list is handed back as is, including an empty one from a failed read, so
            ' every later call sees the same rows until 캐시비우기 is called.
            If _캐시 IsNot Nothing Then Return _캐시
            Dim 자료 As New List(Of 옛줄)()
            Dim 건 = 볼학교()
            Try
                If EduApiClient.UseServerApi() Then
                    Dim 묶음 = EduApiClient.SijeongOldLoad(건.Item1, 건.Item2)
                    If 묶음 IsNot Nothing Then
                        For Each r In 묶음
                            담기(자료, 값(r, "name"), 값(r, "start"), 값(r, "end"))
                        Next
                    End If
                End If
            Catch
            End Try
            ' 1~8교시 수업만 쓴다.
            자료 = 자료.Where(Function(x) x.교시 >= 1 AndAlso x.교시 <= 8).OrderBy(Function(x) x.교시).ToList()
            _캐시 = 자료
            Return 자료
        End Function

        Private Sub 담기(ByVal r As List(Of 옛줄), ByVal nm As String, ByVal st As String, ByVal en As String)
            Dim 번 As Integer = 0
            ' All digits in the name are joined: "1교시" gives 1, and a name with no digit gives 0,
            ' which 읽기 then drops.
            Integer.TryParse(New String((From ch As Char In If(nm, "") Where Char.IsDigit(ch)).ToArray()), 번)
            r.Add(New 옛줄() With {.이름 = If(nm, ""), .교시 = 번, .시작원문 = If(st, ""), .끝원문 = If(en, ""), .시작 = 학급시정.분(st), .끝 = 학급시정.분(en)})
        End Sub

        ''' <summary>
        ''' 자료를 검사한다. 못 읽는 것, 끝이 시작보다 앞선 것, 앞뒤 수업이 겹치거나 자리가 바뀐 것을 찾아 낸다.
        ''' </summary>
        Public Function 검사(ByVal 줄들 As List(Of 옛줄)) As List(Of 흠)
            Dim r As New List(Of 흠)()
            If 줄들 Is Nothing OrElse 줄들.Count = 0 Then Return r
            For Each x In 줄들
                ' A row with both times unreadable still yields one entry.
                If x.시작 < 0 OrElse x.끝 < 0 Then
                    r.Add(New 흠() With {.갈래 = "못읽음", .교시 = x.교시, .말 = x.이름 & " 시각을 읽을 수 없습니다(" & If(x.시작원문 = "", "빈칸", x.시작원문) & "~" & If(x.끝원문 = "", "빈칸", x.끝원문) & ")"})
                End If
            Next
            For Each x In 줄들
                If x.시작 >= 0 AndAlso x.끝 >= 0 AndAlso x.끝 <= x.시작 Then
                    Dim 보통 = 흔한길이(줄들)
                    r.Add(New 흠() With {.갈래 = "끝앞섬", .교시 = x.교시, .말 = x.이름 & "의 끝(" & 보기(x.끝) & ")이 시작(" & 보기(x.시작) & ")보다 앞섭니다",
                           .고친시작 = x.시작, .고친끝 = x.시작 + 보통})
                End If
            Next
            ' Unreadable rows and rows ending at or before their start are left out, so the
            ' overlap check compares only usable neighbours in period order.
            Dim ok = 줄들.Where(Function(x) x.시작 >= 0 AndAlso x.끝 > x.시작).OrderBy(Function(x) x.교시).ToList()
            For i As Integer = 1 To ok.Count - 1
                Dim 앞 = ok(i - 1), 뒤 = ok(i)
                ' For example, 09:00~09:40 followed by 09:30~10:10 is reported as a 10-minute
                ' overlap.
                If 앞.끝 > 뒤.시작 Then
                    r.Add(New 흠() With {.갈래 = "앞뒤겹침", .교시 = 앞.교시, .말 = 앞.이름 & "와 " & 뒤.이름 & "가 " & (앞.끝 - 뒤.시작) & "분 겹칩니다(" & 보기(앞.시작) & "~" & 보기(앞.끝) & " · " & 보기(뒤.시작) & "~" & 보기(뒤.끝) & ")  — 두 값이 서로 뒤바뀐 것으로 보입니다", .고친시작 = 앞.시작, .고친끝 = 앞.시작 + 흔한길이(줄들)})
                End If
            Next
            Return r
        End Function

        ''' <summary>수업 길이(분) 가운데 가장 흔한 값 — 20~60분 안의 값이 없으면 40을 돌려준다.</summary>
        Public Function 흔한길이(ByVal 줄들 As List(Of 옛줄)) As Integer
            Try
                ' Lengths outside 20~60 minutes are ignored, so an odd row cannot become the usual
                ' length.
                Dim 길이들 = 줄들.Where(Function(x) x.시작 >= 0 AndAlso x.끝 > x.시작).Select(Function(x) x.끝 - x.시작).Where(Function(v) v >= 20 AndAlso v <= 60).ToList()
                If 길이들.Count = 0 Then Return 40
                ' On a tie, the length seen first in the list wins, because GroupBy keeps
                ' first-seen order and OrderByDescending is stable.
                Return 길이들.GroupBy(Function(v) v).OrderByDescending(Function(gp) gp.Count()).First().Key
            Catch
                Return 40
            End Try
        End Function

        ''' <summary>수업과 수업 사이의 '쉬는 시간'(0~30분) 가운데 제일 많이 나타난 값을 짐작한다. 못 알면 10.</summary>
        Public Function 쉬는짐작(ByVal ok As List(Of 옛줄)) As Integer
            Try
                Dim 짜리들 As New List(Of Integer)()
                For i As Integer = 1 To ok.Count - 1
                    ' Negative gaps (overlaps) and gaps over 30 minutes are dropped, so a lunch
                    ' gap such as 12:10 to 13:00 (50) never counts as a break.
                    Dim 짜 = ok(i).시작 - ok(i - 1).끝
                    If 짜 >= 0 AndAlso 짜 <= 30 Then 짜리들.Add(짜)
                Next
                If 짜리들.Count = 0 Then Return 10
                Return 짜리들.GroupBy(Function(v) v).OrderByDescending(Function(gp) gp.Count()).First().Key
            Catch
                Return 10
            End Try
        End Function

        ''' <summary>옛 자료를 바로잡아 학급시정으로 빚어 낸다.</summary>
        Public Function 바로잡은시정(ByVal hak As Integer, ByVal ban As Integer) As 학급시정
            Dim 자료 = 읽기()
            If 자료 Is Nothing OrElse 자료.Count = 0 Then Return Nothing
            Dim ok = 자료.Where(Function(x) x.시작 >= 0 AndAlso x.끝 > x.시작).OrderBy(Function(x) x.교시).ToList()
            If ok.Count = 0 Then Return Nothing
            Dim r = 학급시정.표준형(hak, ban)
            r.첫교시 = 학급시정.시각(ok.First().시작)
            r.수업분 = 흔한길이(자료)
            r.쉬는분 = 쉬는짐작(ok)
            Dim 사 = ok.FirstOrDefault(Function(x) x.교시 = 4)
            Dim 오 = ok.FirstOrDefault(Function(x) x.교시 = 5)
            ' When the 4th or 5th period is missing, or the 5th does not start after the 4th ends,
            ' the lunch fields keep the 표준형 values.
            If 사 IsNot Nothing AndAlso 오 IsNot Nothing AndAlso 오.시작 > 사.끝 Then
                r.급식시작 = 학급시정.시각(사.끝)
                ' The lunch length is the 4th-to-5th gap minus one break, clamped to 20~60. For
                ' example, 12:10 to 13:00 with a 10-minute break gives 40.
                Dim s = 오.시작 - 사.끝 - r.쉬는분
                r.급식분 = Math.Max(20, Math.Min(60, s))
                r.오교시시작 = 학급시정.시각(오.시작)
            End If
            r.최대교시 = Math.Max(If(hak <= 2, 5, 6), ok.Max(Function(x) x.교시))
            ' Since 읽기 keeps only periods 1~8, this resets only when period 8 exists. It falls
            ' back to 5 for grades 1~2 and 6 otherwise.
            If r.최대교시 > 7 Then r.최대교시 = If(hak <= 2, 5, 6)
            r.물려받음 = False
            Return r
        End Function

        Private Function 보기(ByVal mm As Integer) As String
            If mm < 0 Then Return "?"
            ' Minutes become HH:mm, so 545 gives "09:05".
            Return (mm \ 60).ToString("00") & ":" & (mm Mod 60).ToString("00")
        End Function

        Private Function 값(ByVal d As Dictionary(Of String, String), ByVal k As String) As String
            Dim v As String = Nothing
            If d IsNot Nothing AndAlso d.TryGetValue(k, v) Then Return If(v, "")
            Return ""
        End Function

        ''' <summary>진단을 글로 만든다 — 뭐가 들어 있나 · 무엇이 잘못인가 · 바로잡을 값.</summary>
        Public Function 진단글() As String
            Dim b As New StringBuilder()
            b.AppendLine("=== 옛 시정표(투게더 tb_time) 진단 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
            b.AppendLine("학교: " & AppSettings.gCity & " " & AppSettings.gSchool)
            Dim 자료 = 읽기()
            If 자료.Count = 0 Then
                b.AppendLine("읽을 자료가 없습니다(서버에 닿지 않거나 이 학교 시정표가 등록되지 않았습니다).")
                Return b.ToString()
            End If
            b.AppendLine()
            b.AppendLine("── 옛 자료 " & 자료.Count & "줄 ──")
            For Each x In 자료
                b.AppendLine("  " & x.이름.PadRight(5) & " " & x.시작원문 & " ~ " & x.끝원문 & "   (" & 보기(x.시작) & " ~ " & 보기(x.끝) & ")")
            Next
            Dim 흠들 = 검사(자료)
            b.AppendLine()
            b.AppendLine("── 잘못 " & 흠들.Count & "건 ──")
            For Each x In 흠들
                b.AppendLine("  [" & x.갈래 & "] " & x.말)
                ' -1 marks "no correction", so only a positive end is printed.
                If x.고친끝 > 0 Then
                    b.AppendLine("        → 이렇게 고칩니다: " & 보기(x.고친시작) & " ~ " & 보기(x.고친끝))
                End If
            Next
            ' Grade and class are raised to at least 1 before building the timetable.
            Dim 고침 = 바로잡은시정(Math.Max(1, AppSettings.gHaknyun), Math.Max(1, AppSettings.gBan))
            If 고침 IsNot Nothing Then
                b.AppendLine()
                b.AppendLine("── 바로잡아 담을 값 ──")
                b.AppendLine("  첫교시 " & 학급시정.보기(고침.첫교시) & " · 수업 " & 고침.수업분 & "분 · 쉬는 " & 고침.쉬는분 & "분")
                b.AppendLine("  급식 " & 학급시정.보기(고침.급식시작) & " (" & 고침.급식분 & "분) · 5교시 " & 학급시정.보기(고침.오교시시작))
                b.AppendLine("  최대 " & 고침.최대교시 & "교시")
                b.AppendLine()
                b.AppendLine("  그러면 하루가 이렇게 됩니다:")
                For Each d In 고침.하루()
                    ' Break and 중간놀이 entries are left out of the listed day.
                    If d.갈래 = "쉬는" OrElse d.갈래 = "중간놀이" Then Continue For
                    b.AppendLine("    " & d.이름.PadRight(5) & " " & d.시작글)
                Next
            End If
            Return b.ToString()
        End Function

    End Module
End Namespace
