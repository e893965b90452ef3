' Checks one school grade's yearly class-hour allocation against the rules supplied by SisuRules,
' and can run that check for grades 1 through 6 to build a text report. Check reads the saved
' allocation table, or uses a table passed in, and turns it into a per-subject map with 표풀기. It
' then runs up to nine checks over that map and the raw rows, adding one 결과줄 per check to a 검산결과.
' Only 어긋남 lines count as failures; 주의 lines are reported but still pass. RunAll calls Check for
' each grade, joins every line into one report and totals the failures.
Option Strict Off
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Linq
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Modules.Sisubaedang

    ''' <summary>
    ''' 시간 배당 검산 — sisuverify 명령이 걸어 두는 안전망.
    ''' 숫자 규칙은 전부 SisuRules(정의)에서 온다. 여기는 편성표가 그 규칙에 맞는지 달아 보기만 한다.
    ''' 읽기 전용 — DB·화면을 바꾸지 않는다.
    ''' </summary>
    Public NotInheritable Class SisuVerify

        ''' <summary>
        ''' The private constructor keeps the class from being instantiated, so every member is used
        ''' through the class.
        ''' </summary>
        Private Sub New()
        End Sub

        Public Enum 등급
            통과
            주의
            어긋남
        End Enum

        Public Class 결과줄
            Public 검사 As String = ""
            Public 판정 As 등급 = 등급.통과
            Public 말 As String = ""
            Public Overrides Function ToString() As String
                ' The first branch tests the numeric value 0, which is 통과. Each tag is four
                ' characters wide, and 검사 is padded to 12, so the report columns line up.
                Dim tag As String = If(CInt(판정) = 0, "OK  ", If(판정 = 등급.주의, "주의", "FAIL"))
                Return tag & " │ " & 검사.PadRight(12) & " │ " & 말
            End Function
        End Class

        Public Class 검산결과
            Public 학년 As Integer
            Public 줄들 As New List(Of 결과줄)
            Public ReadOnly Property 어긋난수 As Integer
                Get
                    ' Only 어긋남 lines are counted. 주의 lines never make a grade fail.
                    Return 줄들.Where(Function(x) x.판정 = 등급.어긋남).Count()
                End Get
            End Property
            Public ReadOnly Property 통과 As Boolean
                Get
                    Return 어긋난수 = 0
                End Get
            End Property
        End Class

        Private Shared Sub 담기(r As 검산결과, ByVal 검사 As String, ByVal 판정 As 등급, ByVal 말 As String)
            r.줄들.Add(New 결과줄 With {.검사 = 검사, .판정 = 판정, .말 = 말})
        End Sub

        ''' <summary>시간배당이 하는 것 그대로 — 나눈 표를 과목별 [기준][증감][편성]으로 푼다.</summary>
        Public Shared Function 표풀기(dt As DataTable) As Dictionary(Of String, Integer())
            ' Each array holds [기준, 증감, 편성]. If two rows normalize to the same subject name, the
            ' later row overwrites the earlier one.
            Dim m As New Dictionary(Of String, Integer())
            If dt Is Nothing Then Return m
            For Each row As DataRow In dt.Rows
                Dim k As String = SisuRules.이름맞춤(row("교과명").ToString())
                ' Rows whose name normalizes to an empty string are left out of the map, so no
                ' check built on the map sees them.
                If k = "" Then Continue For
                m(k) = New Integer() {숫자(row, "기준시수"),
                                      숫자(row, "증감시수"),
                                      숫자(row, "편성시수")}
            Next
            Return m
        End Function

        ''' <summary>
        ''' 학년 총량 검산용 — 이 학년이 교육과정 편집(통합·학교자율)에 짠 차시 수.
        ''' </summary>
        Public Shared Function 학자계획시수(학년 As Integer, 연도 As String) As Integer
            Dim sum As Integer = 0
            ' A semester whose JSON is empty is skipped. A read or parse failure is silently
            ' ignored, so that semester adds 0 to the count.
            For Each 학기 In {"1학기", "2학기"}
                Try
                    Dim json As String = EasyEduDb.Get교육과정2(학년, 학기, "학", 연도)
                    If String.IsNullOrEmpty(json) Then Continue For
                    Dim rows As List(Of CurriculumRow) = WeeklyPlanService.ParseCurriculumJson(json, False)
                    ' A curriculum row counts as one planned period if any of its unit, topic or
                    ' activity fields is non-empty.
                    sum += rows.Where(Function(x) x.단원명 <> "" OrElse x.학습주제 <> "" OrElse x.학습활동 <> "").Count()
                Catch
                End Try
            Next
            Return sum
        End Function

        Private Shared Function 숫자(row As DataRow, ByVal 열 As String) As Integer
            Try
                ' A missing column, a DBNull, or a value that Convert cannot turn into an integer
                ' all give 0, so later sums never throw on bad cells.
                If Not row.Table.Columns.Contains(열) OrElse IsDBNull(row(열)) Then Return 0
                Return Convert.ToInt32(row(열))
            Catch
                Return 0
            End Try
        End Function

        ''' <summary>한 학년의 시간 배당을 검산한다.</summary>
        Public Shared Function Check(ByVal 학년 As Integer, ByVal 연도 As String, Optional dt As DataTable = Nothing) As 검산결과
            Dim r As New 검산결과 With {.학년 = 학년}
            If dt Is Nothing Then
                Try
                    ' A table passed in by the caller is used as it is and the database is not
                    ' read. Only a database failure here ends the check early with a single
                    ' failure line.
                    dt = EasyEduDb.Get시수조정(학년, 연도)
                Catch ex As Exception
                    담기(r, "자료", 등급.어긋남, "시수조정을 읽지 못했습니다 — " & ex.Message)
                    Return r
                End Try
            End If
            Dim m As Dictionary(Of String, Integer()) = 표풀기(dt)
            ' An empty map makes the result a single warning line, so a grade with no saved data
            ' does not fail the report.
            If m.Count = 0 Then
                담기(r, "자료", 등급.주의, 학년 & "학년 시수조정 자료가 아직 없습니다(시간배당에서 한 번 저장하면 생깁니다)")
                Return r
            End If

            ' 첫째 — 기준시수가 고시의 국가 기준과 같은가
            Dim 국가 As Dictionary(Of String, Integer) = SisuRules.국가기준(학년)
            Dim 기준다른 As New List(Of String)
            For Each kv In 국가
                ' A subject that the national table lists but the map lacks gets -1, which is
                ' shown as 없음. It always counts as a mismatch because no national value is
                ' negative.
                Dim v As Integer = If(m.ContainsKey(kv.Key), m(kv.Key)(0), -1)
                If v <> kv.Value Then 기준다른.Add(kv.Key & " " & If(v < 0, "없음", CStr(v)) & "≠" & kv.Value)
            Next
            담기(r, "국가 기준", If(기준다른.Count = 0, 등급.통과, 등급.어긋남),
                 If(기준다른.Count = 0, "기준시수가 국가 기준과 같습니다(총 " & SisuRules.국가총계(학년) & ")",
                                        "기준시수가 다릅니다 — " & String.Join(" · ", 기준다른)))

            ' 둘째 — 편성 = 기준 + 증감
            Dim sheso As New List(Of String)
            For Each kv In m
                ' Example: 기준 102, 증감 -5, 편성 97 passes. 기준 102, 증감 +5, 편성 100 is listed as
                ' "102+5≠100". A zero delta prints as "+0".
                If kv.Value(0) + kv.Value(1) <> kv.Value(2) Then sheso.Add(String.Format("{0} {1}{2:+0;-0}≠{3}", kv.Key, kv.Value(0), kv.Value(1), kv.Value(2)))
            Next
            담기(r, "편성 셈", If(sheso.Count = 0, 등급.통과, 등급.어긋남),
                 If(sheso.Count = 0, "편성 = 기준 + 증감 (전 과목)", "셈이 안 맞습니다 — " & String.Join(" · ", sheso)))

            '셋째 — 학년 총량
            Dim 국가총계 As Integer = SisuRules.국가총계(학년)
            ' 학교자율 is left out of this sum and added back as 자율. 자율외 is the part of the national
            ' total that neither of them covers.
            Dim 편성합 As Integer = m.Where(Function(kv) kv.Key <> "학교자율").Sum(Function(kv) kv.Value(2))
            Dim 자율 As Integer = If(m.ContainsKey("학교자율"), m("학교자율")(2), 0)
            ' 시간배당 합산은 학교자율을 제외하므로, 잡힌 학교자율은 따로 더해 국가 기준과 맞춘다
            Dim 자율외 As Integer = 국가총계 - (편성합 + 자율)
            ' 교육과정편집 통합(학교자율)에 짜인 차시와 대조
            Dim 통합자율 As Integer = 학자계획시수(학년, 연도)
            ' With a national total of 1000, a sum of 980 and 자율 0, 자율외 is 20. This passes if 20
            ' periods are planned in the curriculum editor. It warns if that count is zero or
            ' different. A sum above 1000 fails, and the excess is shown as -자율외.
            If 편성합 + 자율 = 국가총계 Then
                담기(r, "학년 총량", 등급.통과,
                    "편성 합 " & 편성합 & If(자율 > 0, " + 학교자율 " & 자율, "") & " = 국가 기준 " & 국가총계)
            ElseIf 편성합 + 자율 > 국가총계 Then
                담기(r, "학년 총량", 등급.어긋남,
                    "편성 합 " & 편성합 & If(자율 > 0, " + 학교자율 " & 자율, "") & " 이 국가 기준 " & 국가총계 & " 보다 " & (-자율외) & "시간 많습니다")
            ElseIf 통합자율 > 0 AndAlso 통합자율 = 자율외 Then
                ' 국가 기준과의 차이를 학교자율시간으로 뗐고, 그 상세가 교육과정편집 통합(학교자율)에 짜여 있으면 정상이다.
                담기(r, "학년 총량", 등급.통과,
                    "편성 합 " & 편성합 & " + 학교자율시간 " & 자율외 & " = 국가 기준 " & 국가총계 & " " &
                    "(교육과정편집 통합(학교자율)에 " & 통합자율 & "차시가 짜여 있습니다)")
            Else
                담기(r, "학년 총량", 등급.주의,
                    "편성 합 " & 편성합 & " 이 국가 기준 " & 국가총계 & " 보다 " & 자율외 & "시간 적습니다. " &
                    "학교자율시간으로 " & 자율외 & "시간을 뗀 것이라면 **정상입니다**" &
                    If(통합자율 > 0, " — 지금 통합(학교자율)에 짜인 것은 " & 통합자율 & "차시입니다", "") &
                    ". 교육과정편집 → 통합(학교자율)을 확인해 주세요")
            End If

            ' 셋째 보조 — 학교자율 학기와 시수
            If 자율 > 0 Then
                Dim 일 As Integer = 0, 이 As Integer = 0
                ' If either semester column is missing, both values stay 0. In that case neither
                ' branch below adds a line, because 자율 is greater than 0 here.
                If dt.Columns.Contains("일학기시수") AndAlso dt.Columns.Contains("이학기시수") Then
                    For Each row As DataRow In dt.Rows
                        ' If several rows normalize to 학교자율, the last one decides 일 and 이.
                        If SisuRules.이름맞춤(row("교과명").ToString()) = "학교자율" Then
                            일 = 숫자(row, "일학기시수") : 이 = 숫자(row, "이학기시수")
                        End If
                    Next
                End If
                ' A split across both semesters fails. If the split is in one semester but does
                ' not add up to 자율, no semester line is recorded at all.
                If 일 > 0 AndAlso 이 > 0 Then
                    담기(r, "학교자율 학기", 등급.어긋남,
                         "학교자율시간 " & 자율 & "시간이 1학기 " & 일 & "·2학기 " & 이 & "로 나뉘어 있습니다 — 학기 단위 운영이 원칙이라 " &
                         "두 학기에 분산할 수 없습니다. 시간배당 [1·2학기 배분]에서 한 학기 칸에 전부 넣어 주세요")
                ElseIf 일 + 이 = 자율 Then
                    담기(r, "학교자율 학기", 등급.통과, "학교자율시간 " & 자율 & "시간을 " & If(일 > 0, "1학기", "2학기") & "에 몰아 운영합니다")
                End If
                ' 권장 — 학년 총계 ÷ 34 (1주 수업시간), 1시간 차이까지는 맞는 것으로 본다
                Dim 권장 As Integer = CInt(Math.Round((편성합 + 자율) / 34, MidpointRounding.AwayFromZero))
                If Math.Abs(자율 - 권장) <= 1 Then
                    담기(r, "학교자율 시수", 등급.통과, "학교자율시간 " & 자율 & "시간 — 학년 총계 " & (편성합 + 자율) & " ÷ 34 = " & 권장 & "시간(1주 수업시간)과 맞습니다")
                Else
                    담기(r, "학교자율 시수", 등급.주의,
                         "학교자율시간 " & 자율 & "시간 — 권장은 학년 총계 " & (편성합 + 자율) & " ÷ 34 = " & 권장 & "시간 안팎입니다" &
                         "(연간 34주 기준 학기별 1주 수업시간 · 3·4학년 29 · 5·6학년 32)")
                End If
            End If

            ' 넷째 — 군 증감 ±20%
            Dim 군로 As New List(Of String)
            Dim 군하 As New List(Of String)
            For Each 군 In SisuRules.교과군(학년)
                Dim 기준계 As Integer = 0, 증감계 As Integer = 0
                For Each k In 군.Value
                    ' A group's base sum comes from the national table, while its delta sum comes
                    ' from the saved map. Subjects missing from either one add nothing.
                    If 국가.ContainsKey(k) Then 기준계 += 국가(k)
                    If m.ContainsKey(k) Then 증감계 += m(k)(1)
                Next
                ' A group with no positive base is skipped, which avoids dividing by zero.
                If 기준계 <= 0 Then
                Else
                    Dim 비 As Double = CDbl(Math.Abs(증감계)) / CDbl(기준계)
                    ' Every group with a nonzero delta is listed in the pass message, not only the
                    ' largest one.
                    If 증감계 <> 0 Then 군하.Add(String.Format("{0} {1:+0;-0}({2:0.0%})", 군.Key, 증감계, 비))
                    ' The 0.2001 threshold lets exactly 20% pass despite floating-point error. A
                    ' base of 200 with a delta of -40 gives 20.0% and passes. A delta of -41 gives
                    ' 20.5% and fails.
                    If 비 > 0.2001 Then 군로.Add(String.Format("{0} {1:+0;-0} / 기준 {2} = {3:0.0%}", 군.Key, 증감계, 기준계, 비))
                End If
            Next
            If 군로.Count = 0 Then
                담기(r, "군 20% 한도", 등급.통과, If(군하.Count = 0, "증감 없음", "가장 큰 군까지 한도 안 — " & String.Join(" · ", 군하)))
            Else
                담기(r, "군 20% 한도", 등급.어긋남, "한도(20%)를 넘었습니다 — " & String.Join(" · ", 군로))
            End If

            ' 다섯째 — 감축 금지 군
            Dim 깨진 As New List(Of String)
            For Each 군 In SisuRules.감축금지군(학년)
                ' A protected group name that is not among this grade's subject groups is skipped,
                ' not reported.
                If Not SisuRules.교과군(학년).ContainsKey(군) Then Continue For
                Dim 합 As Integer = SisuRules.교과군(학년)(군).Where(Function(k) m.ContainsKey(k)).Sum(Function(k) m(k)(1))
                ' Only a net decrease across the whole group breaks the rule. A cut in one subject
                ' that is offset by an increase in another passes.
                If 합 < 0 Then 깨진.Add(군 & " " & 합)
            Next
            ' When SisuRules lists no protected groups for the grade, the check passes with an
            ' explanatory note.
            If SisuRules.감축금지군(학년).Length = 0 Then
                담기(r, "감축 금지", 등급.통과, "1·2학년은 체육·예술이 통합교과에 들어 있어 따로 보지 않습니다")
            ElseIf 깨진.Count = 0 Then
                담기(r, "감축 금지", 등급.통과, "체육·예술을 줄이지 않았습니다")
            Else
                담기(r, "감축 금지", 등급.어긋남, "체육·예술은 줄일 수 없습니다(고시) — " & String.Join(" · ", 깨진))
            End If

            ' 여섯째 — 음수 금지
            Dim 음 As List(Of String) = m.Where(Function(kv) kv.Value(2) < 0).Select(Function(kv) kv.Key & " " & kv.Value(2)).ToList()
            담기(r, "음수 금지", If(음.Count = 0, 등급.통과, 등급.어긋남),
                 If(음.Count = 0, "편성이 음수인 과목 없음", "편성이 음수입니다 — " & String.Join(" · ", 음)))

            ' 일곱째 — 1학기 + 2학기 = 연간
            Dim 학기어긋난 As New List(Of String)
            ' If either semester column is missing, the check records a pass with nothing
            ' compared.
            If dt.Columns.Contains("일학기시수") AndAlso dt.Columns.Contains("이학기시수") Then
                For Each row As DataRow In dt.Rows
                    ' This reads the raw rows, so rows whose name normalizes to empty are still
                    ' compared here, unlike in the map-based checks.
                    Dim k As String = SisuRules.이름맞춤(row("교과명").ToString())
                    Dim a1 As Integer = 숫자(row, "일학기시수"), a2 As Integer = 숫자(row, "이학기시수"), y As Integer = 숫자(row, "편성시수")
                    ' Rows with no semester hours and no yearly hours are skipped, so unused
                    ' subjects do not count as mismatches.
                    If a1 + a2 = 0 AndAlso y = 0 Then Continue For
                    If a1 + a2 <> y Then 학기어긋난.Add(String.Format("{0} {1}+{2}≠{3}", k, a1, a2, y))
                Next
            End If
            담기(r, "학기 합", If(학기어긋난.Count = 0, 등급.통과, 등급.주의),
                 If(학기어긋난.Count = 0, "1학기 + 2학기 = 연간 편성", "학기 배분이 연간과 다릅니다(시간배당에서 다시 나누면 맞습니다) — " & String.Join(" · ", 학기어긋난)))

            ' 여덟째 — 학년군 총계
            Dim 짝 As Integer = If(학년 Mod 2 = 1, 학년 + 1, 학년 - 1)
            Try
                Dim dt짝 As DataTable = EasyEduDb.Get시수조정(짝, 연도)
                Dim m짝 As Dictionary(Of String, Integer()) = 표풀기(dt짝)
                If m짝.Count > 0 Then
                    ' The partner grade's sum includes its own 학교자율 row. This matches 편성합 + 자율 for
                    ' the current grade.
                    Dim 편성합계2 As Integer = m짝.Sum(Function(kv) kv.Value(2))
                    Dim 합 As Integer = 편성합 + 자율 + 편성합계2
                    Dim 기준총계 As Integer = SisuRules.학년군총계(학년)
                    담기(r, "학년군 총계", If(합 = 기준총계, 등급.통과, 등급.어긋남),
                         학년 & "학년 " & (편성합 + 자율) & " + " & 짝 & "학년 " & 편성합계2 & " = " & 합 & " " &
                         If(합 = 기준총계, "= 학년군 " & 기준총계, "≠ 학년군 " & 기준총계))
                Else
                    담기(r, "학년군 총계", 등급.주의, "짝 학년(" & 짝 & "학년) 자료가 없어 학년군 합을 못 봅니다")
                End If
            Catch
                담기(r, "학년군 총계", 등급.주의, "짝 학년 자료를 읽지 못했습니다")
            End Try

            Return r
        End Function

        ''' <summary>1~6학년 전체를 돌려 보고서 본문을 만든다.</summary>
        Public Shared Function RunAll(ByVal 연도 As String) As String
            Dim o As New StringBuilder()
            ' The header carries the current local time, so two runs never produce identical text.
            o.AppendLine("=== 시간 배당 검산 (sisuverify) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            o.AppendLine("연도=" & 연도 & "  (읽기만 — 아무것도 바꾸지 않습니다)")
            o.AppendLine("근거: 교육부 고시 제2022-33호 — 교과(군)별 20% 증감 · 체육·예술 감축 불가")
            o.AppendLine()
            Dim 총어긋 As Integer = 0
            For g As Integer = 1 To 6
                ' Each grade is read fresh from the database, so this report reflects only saved
                ' data.
                Dim r As 검산결과 = Check(g, 연도)
                총어긋 += r.어긋난수
                o.AppendLine("[" & g & "학년] " & If(r.통과, "PASS", "FAIL " & r.어긋난수 & "건"))
                For Each 줄 In r.줄들
                    o.AppendLine("  " & 줄.ToString())
                Next
                o.AppendLine()
            Next
            o.AppendLine("RESULT: " & If(총어긋 = 0, "PASS (어긋남 없음)", "FAIL — 어긋남 " & 총어긋 & "건"))
            Return o.ToString()
        End Function

    End Class

End Namespace
