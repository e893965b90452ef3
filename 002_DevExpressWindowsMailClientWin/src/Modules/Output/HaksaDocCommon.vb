Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules.Output
''' <summary>
''' 학사일정 합본 문서의 4종(연간전체·연간리스트·월간·주간) 공통 기반 — "달라지는 건 형태뿐".
''' 배색 상수 / 측정(글폭·줄수) / 배치 계산(몸통예산·행덧) / 데이터(학사항목·공휴·일정·요일).
''' 여기에 모아 둬야 4종이 같은 방식으로 측정하고 같은 규칙으로 배분한다.
''' </summary>
Public NotInheritable Class HaksaDocCommon

    ' ── 배색 (4종 공용) ──────────────────────────────────────
    Public Const 남색 As String = "#1F3864"
    Public Const 머리배경 As String = "#D9E2F3"   ' 슬롯 헤더 배경
    Public Const 묶음배경 As String = "#EEF2F9"   ' 겨울방학 띠 / 열 머리
    Public Const 주말띠 As String = "#EFEFEF"
    Public Const 선색 As String = "#9FB0C6"
    Public Const 빨강 As String = "#C0392B"

    ' HWP 학년도 순서 (3월..12월, 1·2월)
    Public Shared ReadOnly 학년도달() As Integer = {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}

    Private Sub New()
    End Sub

    ' ── 측정: 혼합글(한/영) 폭 = Σ(한글 pt*100*0.89, 영 pt*100*0.41) ──────
    Public Shared Function 글폭추정(t As String, pt As Single) As Integer
        Dim e As Double = 0
        For Each ch As Char In If(t, "")
            ' Code points above 255 (e.g. Hangul) count as full width, the rest as narrow. At 10pt
            ' "가a" gives 890 + 410 = 1300. Nothing gives 0.
            e += If(AscW(ch) > 255, pt * 100 * 0.89, pt * 100 * 0.41)
        Next
        Return CInt(e)
    End Function

    Public Shared Function Clamp(v As Integer, lo As Integer, hi As Integer) As Integer
        Return Math.Max(lo, Math.Min(hi, v))
    End Function

    ' 목록 묶음의 칸(column) 안에서의 줄 수 — 글들을 칸폭에 맞춰 wrap.
    Public Shared Function 칸줄수(글들 As IEnumerable(Of String), 칸폭 As Integer, 목록pt As Single) As Integer
        ' An empty or missing list still reserves one line.
        If 글들 Is Nothing OrElse Not 글들.Any() Then Return 1
        ' The floor of 1000 keeps the divisor positive for narrow or negative columns. 560 is
        ' taken off each column before wrapping.
        Dim avail As Integer = Math.Max(1000, 칸폭 - 560)
        Dim tot As Integer = 0
        For Each s In 글들
            ' "/" divides as Double here, so Ceiling rounds up: a text 2500 wide in 2440 of room
            ' takes 2 lines. Each text takes at least one line.
            tot += Math.Max(1, CInt(Math.Ceiling(글폭추정(s, 목록pt) / avail)))
        Next
        Return tot
    End Function

    ' ── 배치: 몸통 예산 — 종이 본문높이 − 표위/각주 등 → 반올림 몫 ─
    Public Shared Function 몸통예산(지면 As EduDocStyle.지면규격, 머리높이 As Integer,
                                     합계높이 As Integer, Optional 각주높이 As Integer = 900,
                                     Optional 표위오프셋 As Integer = 4050) As Integer
        ' 표위오프셋 + 출처·각주블럭(282+각주높이) + 여유2000 — 합본 실현값.
        Dim 예산 = 84188 - 지면.여백위 - 표위오프셋 - 지면.여백아래 - 각주높이 - 282 - 2000
        ' Only 96% of what is left is handed out, keeping a 4% margin.
        Return CInt((예산 - 머리높이 - 합계높이) * 0.96)
    End Function

    ' ── 배치: 행 덧붙임 — 초과 예산을 행 수로 나눈 몫(0↑) ─────
    Public Shared Function 행덧(필요들 As List(Of Integer), 예산 As Integer) As Integer
        If 필요들 Is Nothing OrElse 필요들.Count = 0 Then Return 0
        Dim 초과 = 예산 - 필요들.Sum()
        ' The remainder of the integer division is dropped: 100 spare over 3 rows gives 33 each.
        ' The result is never negative.
        Return If(초과 > 0, CInt(초과 \ 필요들.Count), 0)
    End Function

    ' ── 데이터: 학사항목(시업식·여름개학식…) → {항목명: 날짜} ────────
    Public Shared Function 학사항목(hak As Integer) As Dictionary(Of String, DateTime)
        Dim dict As New Dictionary(Of String, DateTime)
        Try
            Dim dt As DataTable = EasyEduDb.Get학사일정(hak)
            If dt Is Nothing Then Return dict
            For Each r As DataRow In dt.Rows
                ' Spaces are removed so "2학기 시작일" matches the key "2학기시작일".
                Dim nm As String = CStr(r("항목명")).Replace(" ", "").Trim()
                Dim dv As DateTime
                ' On duplicate names the first row wins. A failure part way returns what was read
                ' so far.
                If nm <> "" AndAlso DateTime.TryParse(CStr(r("날짜")).Trim(), dv) AndAlso Not dict.ContainsKey(nm) Then
                    dict(nm) = dv
                End If
            Next
        Catch
        End Try
        Return dict
    End Function

    ' hak(1=초,2=중)의 학사일정 → 학사일정입력형. 4종이 동일하게 쓴다.
    Public Shared Function 학사입력(hak As Integer) As Haksa.학사일정입력
        Dim inf = 학사항목(hak)
        If inf.Count = 0 Then Return Nothing
        ' A missing milestone becomes MinValue, which 날짜표기 prints as "".
        Dim get_ = Function(k As String) If(inf.ContainsKey(k), inf(k), DateTime.MinValue)
        Dim ip As New Haksa.학사일정입력 With {
            .시업식 = get_("시업식"), .입학식 = get_("입학식"),
            .여름방학식 = get_("여름방학식"), .여름개학식 = get_("여름개학식"),
            .이학기시작일 = get_("2학기시작일"), .겨울방학식 = get_("겨울방학식"),
            .겨울개학식 = get_("겨울개학식"),
            .졸업식 = get_("졸업식"), .종업식 = get_("종업식")
        }
        ' Nothing is returned only when both the opening and closing ceremonies are missing.
        If ip.시업식 = DateTime.MinValue AndAlso ip.종업식 = DateTime.MinValue Then Return Nothing
        Return ip
    End Function

    ' ── 데이터: 공휴·재량휴업일 사전 — 날짜 → (휴일명, 재량여부) ────
    Public Shared Function 공휴사전(hak As Integer) As Dictionary(Of Date, Tuple(Of String, Boolean))
        Dim dict As New Dictionary(Of Date, Tuple(Of String, Boolean))
        Try
            Dim dt = EasyEduDb.Get공휴일(hak)
            If dt Is Nothing Then Exit Try
            For Each r As DataRow In dt.Rows
                Dim d As Date
                If Not Date.TryParse(CStr(r("날짜")).Trim(), d) Then Continue For
                Dim nm = If(r.Table.Columns.Contains("휴일명"),
                            Convert.ToString(r("휴일명")).Trim(), "")
                If nm = "" Then Continue For
                ' A holiday counts as discretionary when its name contains 재량 or 학교장.
                Dim isRest = nm.Contains("재량") OrElse nm.Contains("학교장")
                ' Keys drop the time part. The first name for a date wins.
                If Not dict.ContainsKey(d.Date) Then dict(d.Date) = Tuple.Create(nm, isRest)
            Next
        Catch
        End Try
        Return dict
    End Function

    ' ── 데이터: 일자별 표시(겹침 무결실) ─
    ' 공휴일·학년행사(또는 학교행사)·학사항목을 한데 모아 날짜별 행사목록화.
    ' 학년행사는 이번학년도(AppSettings.gYear)만.
    Public Shared Function 일자별표시(hak As Integer,
                      Optional 학교행사냐 As Boolean = False) As Dictionary(Of Date, List(Of String))
        Dim 표시 As New Dictionary(Of Date, List(Of String))
        Dim 더하기 = Sub(d As Date, nm As String)
                         If nm = "" Then Exit Sub
                         If Not 표시.ContainsKey(d) Then 표시(d) = New List(Of String)
                         ' The same name is listed once per date. The order is holidays, then
                         ' events, then milestones.
                         If Not 표시(d).Contains(nm) Then 표시(d).Add(nm)
                     End Sub
        ' 공휴일을 먼저 — 같은 날이면 공휴가 목록 맨 앞에 온다.
        For Each kv In 공휴사전(hak)
            더하기(kv.Key, kv.Value.Item1)
        Next
        Try
            If 학교행사냐 Then
                ' 학교행사 — 학년 구분 없이 통합.
                Dim dt = EasyEduDb.Get학교행사()
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        Dim dv As Date
                        If Date.TryParse(Convert.ToString(r("날짜")).Trim(), dv) Then
                            더하기(dv.Date, Convert.ToString(r("행사명")).Trim())
                        End If
                    Next
                End If
            Else
                ' 학년행사 — 이번학년도만.
                Dim dt = EasyEduDb.Get학년행사ByYear(hak, AppSettings.gYear)
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        Dim dv As Date
                        If Date.TryParse(Convert.ToString(r("날짜")).Trim(), dv) Then
                            더하기(dv.Date, Convert.ToString(r("행사명")).Trim())
                        End If
                    Next
                End If
            End If
        Catch
        End Try
        For Each kv In 학사항목(hak)
            더하기(kv.Value.Date, kv.Key)
        Next
        Return 표시
    End Function

    ' ── 데이터: 요일·날짜 표기 ───────────────────────────────────────
    Public Shared Function 요일한글(d As DateTime) As String
        ' DayOfWeek runs Sunday = 0 to Saturday = 6, matching the string order.
        Return "일월화수목금토".Substring(CInt(d.DayOfWeek), 1)
    End Function

    Public Shared Function 날짜표기(d As DateTime) As String
        If d = DateTime.MinValue Then Return ""
        Return $"{d.Year}.{d.Month.ToString("D2")}.{d.Day.ToString("D2")}({요일한글(d)})"
    End Function

    Public Shared Function 기간텍스트(시작 As DateTime, 끝 As DateTime) As String
        Return $"{시작.Month}.{시작.Day} ~ {끝.Month}.{끝.Day}"
    End Function

    ' 월(1~12) → 그 달이 속하는 학년도 연도(3~12월=해, 1·2월=다음해).
    Public Shared Function 달연도(yr As Integer, m As Integer) As Integer
        ' For school year 2024, m = 1 gives 2025.
        Return If(m < 3, yr + 1, yr)
    End Function

End Class
End Namespace
