' Builds one teacher's semester timetable plan and chooses the best of several attempts. 재료모으기
' gathers the inputs into a 재료: that teacher's targets, other teachers' cells, rooms, per-class
' semester target hours, school days per grade, and a cover map of dates and periods taken by
' events. 가상조립 projects each weekly cell over the semester's school days and counts sessions per
' class key. 오차표 and 오차합 compare those counts with the targets, and 최적짜기 uses that error to rank
' attempts from JeondamAutoPlan.짜기. Each attempt is refined by 국소개선 before it is ranked. Every
' function after 재료모으기 reads the 재료 it returns.
Namespace Modules.Jeondam
''' <summary>
''' [전담 시간표] '계획짜기' 엔진.
'''  - 재료 모으기: 배당/학사/행사 덮개
'''  - 가상조립(이번 학기 목표) + 오차표
'''  - 최적 짜기: 여러 순서로 짜기 → 국소개선 → 오차합이 가장 작은 결과
''' </summary>
Public Module JeondamFitEngine

    ''' <summary>과목명 → 약자(국/수/바/미/도/음...). 목록에 없으면 첫 글자.</summary>
    Public Function 약자(fullName As String) As String
        ' Null is treated as empty and surrounding spaces are trimmed. A name not in the list
        ' falls to Case Else and returns its first character, so "실험" gives "실".
        Dim nm = If(fullName, "").Trim()
        If nm = "" Then Return ""
        Select Case nm
            Case "국어", "국" : Return "국"
            Case "수학", "수" : Return "수"
            Case "바른생활", "바른 생활", "바생", "바" : Return "바"
            Case "슬기", "슬기로운생활", "슬기로운 생활", "슬생", "슬" : Return "슬"
            Case "즐거운", "즐거운생활", "즐거운 생활", "즐생", "즐" : Return "즐"
            Case "창체", "창의적체험활동", "창의적 체험활동", "봉사", "특활", "창" : Return "창"
            Case "도덕", "도" : Return "도"
            Case "사회", "사" : Return "사"
            Case "과학", "과" : Return "과"
            Case "체육", "체" : Return "체"
            Case "음악", "음" : Return "음"
            Case "미술", "미" : Return "미"
            Case "영어", "외국어", "영" : Return "영"
            Case "실과", "실" : Return "실"
            Case "통합", "통" : Return "통"
            Case Else : Return nm.Substring(0, 1)
        End Select
    End Function

    '키: "약자+학년-반" (칸에서 만들 때는 칸의 과목을 약자로 변환)
    Public Function 학반키(c As JeondamAutoPlan.칸) As String
        ' Builds keys such as "수3-2" from 과목 "수학", 학년 3 and 반 2. Both overloads must give the same
        ' format, because 학기목표 is keyed from targets and 가상조립 is keyed from cells, and 오차표 joins
        ' the two by key.
        Return 약자(c.과목) & c.학년 & "-" & c.반
    End Function
    Public Function 학반키(t As JeondamAutoPlan.목표) As String
        ' A target with no 줄 gets an empty abbreviation, which gives a key such as "3-2".
        Return 약자(If(t.줄 Is Nothing, "", t.줄.과목)) & t.학년 & "-" & t.반
    End Function

    ''' <summary>
    ''' 학기 목표시수 — 학기기준시수(1·2학기)에서 과목 시수를 찾아(이름 또는 약자로) 이번 학기 값을 쓴다.
    ''' 주당시수 = 전체(1+2학기)/34 를 반올림한 값이고, 주당배당이 그보다 적으면 그 비율로 줄인다.
    ''' </summary>
    Private Function 학기목표시수(과목 As String, 학년 As Integer, sem As Integer, 주당배당 As Integer) As Integer
        Dim 닉 = 과목
        Dim d1 = Modules.Basic.BasicFitEngine.학기기준시수(학년, 1)
        Dim d2 = Modules.Basic.BasicFitEngine.학기기준시수(학년, 2)
        Dim 약 = 약자(닉)
        ' Tries an exact subject name first, then any entry whose abbreviation matches. It returns
        ' 0 when nothing matches.
        Dim 찾 = Function(d As Dictionary(Of String, Integer)) As Integer
                    If d.ContainsKey(닉) Then Return d(닉)
                    For Each kv In d
                        If 약자(kv.Key) = 약 Then Return kv.Value
                    Next
                    Return 0
                End Function
        Dim a1 = 찾(d1), a2 = 찾(d2)
        Dim 전체 = a1 + a2
        ' When neither semester lists the subject, the target is 0.
        If 전체 <= 0 Then Return 0
        Dim cur = If(sem = 1, a1, a2)
        ' Weekly hours are the yearly total divided by 34, rounded away from zero, with a minimum
        ' of 1. For example, with a1=68 and a2=68 the total is 136, so 주 is 4. If 주당배당 is 3, this
        ' semester's target becomes round(68×3/4)=51.
        Dim 주 = Math.Max(1, CInt(Math.Round(전체 / 34.0, MidpointRounding.AwayFromZero)))
        If 주당배당 > 0 AndAlso 주당배당 < 주 Then cur = CInt(Math.Round(cur * 주당배당 / CDbl(주), MidpointRounding.AwayFromZero))
        Return cur
    End Function

    ''' <summary>학년·학기 등교일 — 학기 구간의 평일 중 공휴일을 뺀 날.</summary>
    Public Function 등교일목록(hak As Integer, sem As Integer) As List(Of DateTime)
        ' Returns an empty list when there is no 학사 data or no span for the semester. The Catch
        ' swallows any error and returns whatever dates were collected before it.
        Dim out As New List(Of DateTime)
        Try
            Dim 학사 = Modules.Output.HaksaDocCommon.학사입력(hak)
            If 학사 Is Nothing Then Return out
            Dim o1 As List(Of DateTime())
            Dim o2 As List(Of DateTime())
            o1 = Nothing : o2 = Nothing
            Modules.Haksa.학사일정계산기.학기구간공개(학사, hak, o1, o2)
            ' Each span is a two-element array of start and end dates, walked inclusively day by
            ' day.
            Dim 구간 = If(sem = 1, o1, o2)
            If 구간 Is Nothing Then Return out
            Dim 공휴날짜 = New HashSet(Of DateTime)(Modules.Output.HaksaDocCommon.공휴사전(hak).Keys)
            For Each sp In 구간
                Dim d = sp(0)
                Do While d <= sp(1)
                    ' Weekends and holiday dates are skipped. Dates are stored without a time part
                    ' so that they match the holiday set and the cover keys.
                    If d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday Then
                        If Not 공휴날짜.Contains(d.Date) Then out.Add(d.Date)
                    End If
                    d = d.AddDays(1)
                Loop
            Next
        Catch
        End Try
        Return out
    End Function

    ''' <summary>[재료 모으기] — 배당/학사/행사 덮개.</summary>
    Public Function 재료모으기(sido As String, school As String, yr As String, sem As Integer, 내id As String, Optional 내기존칸입력 As List(Of JeondamAutoPlan.칸) = Nothing, Optional 방덮기 As Dictionary(Of String, String) = Nothing, Optional 새로짜기 As Boolean = False, Optional 과목 As String = "") As 재료
        Dim m As New 재료 With {.학기 = sem, .내id = 내id}
        Dim jae = JeondamAutoPlan.재료모으기(sido, school, yr, sem & "학기", True)   '배당표는 1·2학기 분리 → 항상 true
        m.말.AddRange(jae.말)
        ' Keeps only targets with a 줄 belonging to 내id. An empty 과목 keeps all subjects; otherwise
        ' the trimmed names must match.
        m.목표들 = jae.목표들.Where(Function(t) t.줄 IsNot Nothing AndAlso t.줄.교사id = 내id AndAlso (과목 = "" OrElse If(t.줄.과목, "").Trim() = 과목.Trim())).ToList()
        Dim 남 = jae.기존.Where(Function(c) c.교사id <> 내id).ToList()
        ' 새로짜기 discards this teacher's existing cells. Otherwise a caller-supplied list replaces
        ' the stored ones. 기존칸 then holds other teachers' cells plus this teacher's cells.
        m.내기존칸 = If(새로짜기, New List(Of JeondamAutoPlan.칸)(), If(내기존칸입력, jae.기존.Where(Function(c) c.교사id = 내id).ToList()))
        m.기존칸 = 남.Concat(m.내기존칸).ToList()

        m.방수용 = jae.방수용 : m.울타리 = jae.울타리
        ' Ordinal copy of the default rooms. Only non-blank overrides replace an entry.
        m.방들 = New Dictionary(Of String, String)(jae.기본방, StringComparer.Ordinal)
        If 방덮기 IsNot Nothing Then
            For Each kv In 방덮기
                If If(kv.Value, "").Trim() <> "" Then m.방들(kv.Key) = kv.Value.Trim()
            Next
        End If

        '가상조립용 목표 시수(이번 학기 기준시수)를 학반별로 환산해 둔다.
        For Each t In m.목표들
            Dim kk = 학반키(t)
            Dim 이번 = 학기목표시수(t.줄.과목, t.학년, sem, t.시수)
            ' Targets that share a class key add their hours together.
            m.학기목표(kk) = If(m.학기목표.ContainsKey(kk), m.학기목표(kk), 0) + 이번
        Next

        '등교일(학년별, 한 번에 계산 — 주 환산용).
        For Each hak In (From t In m.목표들 Select t.학년).Concat(From c In m.내기존칸 Select c.학년).Distinct().ToList()
            Dim 등교 = 등교일목록(hak, sem)
            m.등교일(hak) = 등교
            Dim 요일t(4) As Integer
            For Each dd As Date In 등교
                ' Monday maps to index 0 and Friday to 4. Sunday gives -1 and Saturday gives 5,
                ' and both are dropped.
                Dim wi = CInt(dd.DayOfWeek) - 1 : If wi >= 0 AndAlso wi <= 4 Then 요일t(wi) += 1
            Next
            m.요일등교(hak) = 요일t
            If 등교.Count = 0 Then m.말.Add($"{hak}학년 학사일정이 저장되지 않았습니다.")

            '학년행사 중 적용과목이 있는 행은 그 날·교시를 학년 전체(반 0) 덮개로 잡는다.
            Try
                Dim 전체행사 = Win.Data.EasyEduDb.Get학년행사(hak)
                If 전체행사 IsNot Nothing AndAlso 전체행사.Columns.Contains("적용과목") Then
                    For Each rr As DataRow In 전체행사.Rows
                        Dim apl = CStr(If(rr("적용과목"), "")).Trim()
                        If apl = "" Then Continue For
                        Dim d As Date
                        ' Dots become dashes and only the first space-separated token is parsed.
                        ' Rows with an unreadable date are skipped.
                        If Not Date.TryParse(CStr(If(rr("날짜"), "")).Trim().Replace(".", "-").Split(" "c)(0), d) Then Continue For
                        Dim 시 = 1, 끝 = 8
                        ' A failed TryParse leaves 0, which the clamps below turn into start 1 and
                        ' end equal to start. For "3교시" to "5교시" the loop writes periods 3, 4 and
                        ' 5.
                        Integer.TryParse(CStr(If(rr("시작시간"), "")).Replace("교시", "").Trim(), 시)
                        Integer.TryParse(CStr(If(rr("종료시간"), "")).Replace("교시", "").Trim(), 끝)
                        If 시 < 1 Then 시 = 1
                        If 끝 < 시 Then 끝 = 시
                        Dim pk = 약자(apl)   '덮개값은 약칭 기준(가상조립과 매칭)
                        For pp = 시 To Math.Min(8, 끝)
                            ' A grade-wide cover key has the form "학년|0|yyyyMMdd|교시", and its
                            ' value is the subject abbreviation.
                            m.덮개(hak & "|0|" & d.ToString("yyyyMMdd") & "|" & pp) = pk
                        Next
                    Next
                End If
            Catch : End Try
        Next

        '반별 비교과 행 — 대상반이 맞는 날·교시를 그 반의 덮개로 잡는다('행사일'은 건너뛰고,
        '적용과목이 비면 "비"). 학년 전체 덮개가 이미 있는 칸은 그대로 둔다.
        For Each hb In m.목표들.Select(Function(t) Tuple.Create(t.학년, t.반)).Distinct().ToList()
            Try
                Dim 비교과 = Win.Forms.YearTimetableForm.Load비교과RowsFor(hb.Item1, hb.Item2)
                If 비교과 Is Nothing Then Continue For
                For Each rr As DataRow In 비교과.Rows
                    Dim d As Date
                    If Not Date.TryParse(CStr(If(rr("날짜"), "")).Trim().Replace(".", "-").Split(" "c)(0), d) Then Continue For
                    Dim 대상 = 0
                    Integer.TryParse(CStr(If(rr("대상반"), "")).Trim(), 대상)
                    ' 대상반 0, or an unreadable value, applies the row to every class of the grade.
                    If 대상 <> 0 AndAlso 대상 <> hb.Item2 Then Continue For
                    Dim apl = CStr(If(rr("적용과목"), "")).Trim()
                    If apl = "행사일" Then Continue For
                    Dim 시 = 1, 끝 = 1
                    Integer.TryParse(CStr(If(rr("시작시간"), "")).Replace("교시", "").Trim(), 시)
                    Integer.TryParse(CStr(If(rr("종료시간"), "")).Replace("교시", "").Trim(), 끝)
                    If 시 < 1 Then 시 = 1
                    If 끝 < 시 Then 끝 = 시
                    ' A blank subject covers the period with "비". Such periods then count only for
                    ' cells whose abbreviation is also "비".
                    Dim pk = If(apl = "", "비", 약자(apl))
                    For pp = 시 To Math.Min(8, 끝)
                        Dim 반키 = hb.Item1 & "|" & hb.Item2 & "|" & d.ToString("yyyyMMdd") & "|" & pp
                        ' Grade-wide covers take precedence. A per-class key is written only when
                        ' no grade-wide key exists for the same date and period.
                        If Not m.덮개.ContainsKey(hb.Item1 & "|0|" & d.ToString("yyyyMMdd") & "|" & pp) Then m.덮개(반키) = pk
                    Next
                Next
            Catch : End Try
        Next
        Return m
    End Function

    ''' <summary>
    ''' [가상조립] — 칸마다 그 요일의 등교일을 세어 학반별 학기 시수를 낸다.
    ''' 덮개가 다른 과목으로 덮은 날·교시는 세지 않는다.
    ''' </summary>
    Public Function 가상조립(내칸들 As IEnumerable(Of JeondamAutoPlan.칸), m As 재료) As Dictionary(Of String, Integer)
        ' Each cell adds one per school day whose weekday index equals its 요일, skipping days
        ' covered by another subject. For example, a Monday period-2 cell with 17 Mondays, 2 of
        ' them covered by a different subject, adds 15.
        Dim 채운 As New Dictionary(Of String, Integer)
        If m Is Nothing Then Return 채운
        For Each c As JeondamAutoPlan.칸 In 내칸들
            If c Is Nothing OrElse c.학년 <= 0 Then Continue For
            Dim kk = 학반키(c)
            ' The key is created before any day is counted, so a cell whose grade has no school
            ' days still appears with 0.
            If Not 채운.ContainsKey(kk) Then 채운(kk) = 0
            If Not m.등교일.ContainsKey(c.학년) Then Continue For
            Dim 약c = 약자(c.과목)
            For Each dd In m.등교일(c.학년)
                If CInt(dd.DayOfWeek) - 1 <> c.요일 Then Continue For
                Dim dkey As String = dd.ToString("yyyyMMdd"), 덮개과 As String = Nothing
                ' Checks the grade-wide cover first, then the class cover.
                If Not m.덮개.TryGetValue(c.학년 & "|0|" & dkey & "|" & c.교시, 덮개과) Then m.덮개.TryGetValue(c.학년 & "|" & c.반 & "|" & dkey & "|" & c.교시, 덮개과)
                ' A cover with the same abbreviation still counts, because the event is taught in
                ' that subject.
                If 덮개과 IsNot Nothing AndAlso 덮개과 <> 약c Then Continue For
                채운(kk) += 1
            Next
        Next
        Return 채운
    End Function

    ''' <summary>
    ''' [가상조립날짜] — 학반키 → 이 반이 차지한 (날짜|교시) 집합.
    ''' </summary>
    Public Function 가상조립날짜(내칸들 As IEnumerable(Of JeondamAutoPlan.칸), m As 재료) As Dictionary(Of String, HashSet(Of String))
        ' Uses the same filtering as 가상조립 but records "yyyyMMdd|교시" strings. Because the set drops
        ' duplicates, two cells on the same date and period count once here.
        Dim out As New Dictionary(Of String, HashSet(Of String))
        For Each c As JeondamAutoPlan.칸 In 내칸들
            If c IsNot Nothing AndAlso c.학년 > 0 AndAlso m.등교일.ContainsKey(c.학년) Then
                Dim kk = 학반키(c)
                If Not out.ContainsKey(kk) Then out(kk) = New HashSet(Of String)
                Dim 약c = 약자(c.과목)
                For Each dd In m.등교일(c.학년)
                    If CInt(dd.DayOfWeek) - 1 <> c.요일 Then Continue For
                    Dim dkey As String = dd.ToString("yyyyMMdd"), 덮개과 As String = Nothing
                    If Not m.덮개.TryGetValue(c.학년 & "|0|" & dkey & "|" & c.교시, 덮개과) Then m.덮개.TryGetValue(c.학년 & "|" & c.반 & "|" & dkey & "|" & c.교시, 덮개과)
                    If 덮개과 IsNot Nothing AndAlso 덮개과 <> 약c Then Continue For
                    out(kk).Add(dkey & "|" & c.교시)
                Next
            End If
        Next
        Return out
    End Function

    '(검색: 오차표)
    ''' <summary>학반키 → (학반키, 지금 시수, 목표 시수). 목표 없는 학반은 목표 0으로 덧붙인다.</summary>
    Public Function 오차표(내칸들 As IEnumerable(Of JeondamAutoPlan.칸), m As 재료) As List(Of Tuple(Of String, Integer, Integer))
        ' Lists targets in key order, then appends, with target 0, any key that has cells but no
        ' target.
        Dim out As New List(Of Tuple(Of String, Integer, Integer))
        Dim cur = 가상조립(내칸들, m)
        For Each kv In m.학기목표.OrderBy(Function(x) x.Key)
            out.Add(Tuple.Create(kv.Key, If(cur.ContainsKey(kv.Key), cur(kv.Key), 0), kv.Value))
        Next
        For Each kv In cur.OrderBy(Function(x) x.Key)
            If Not m.학기목표.ContainsKey(kv.Key) Then out.Add(Tuple.Create(kv.Key, kv.Value, 0))   '목표 없는데 놓인 칸
        Next
        Return out
    End Function

    '(검색: 오차합)
    ''' <summary>오차합 — 학반별 |지금 − 목표|의 합.</summary>
    Public Function 오차합(내칸들 As IEnumerable(Of JeondamAutoPlan.칸), m As 재료) As Integer
        Dim s = 0
        ' For example, 수3-1 at 15/17 and 국3-1 at 5/0 give 2+5=7.
        For Each t In 오차표(내칸들, m) : s += Math.Abs(t.Item2 - t.Item3) : Next
        Return s
    End Function

    '(검색: 예상글)
    ''' <summary>예상글 — 학반별 지금/목표와 차이를 한 줄로.</summary>
    Public Function 예상글(내칸들 As IEnumerable(Of JeondamAutoPlan.칸), m As 재료) As String
        Dim xs As New List(Of String)
        For Each t In 오차표(내칸들, m)
            Dim 차 = t.Item2 - t.Item3
            ' Produces entries such as "수3-1 15/17(-2)", "국3-1 5/0(+5)", or " ✓" when the counts
            ' match.
            xs.Add(t.Item1 & " " & t.Item2 & "/" & t.Item3 & If(차 = 0, " ✓", "(" & If(차 > 0, "+", "") & 차 & ")"))
        Next
        Return String.Join(" · ", xs)
    End Function

    ''' <summary>
    ''' Holds the inputs shared by every function here. 덮개 keys are "학년|반|yyyyMMdd|교시", with 반 0
    ''' meaning grade-wide. 학기목표 is keyed by 학반키. 등교일 and 요일등교 are keyed by grade, and 요일등교 holds
    ''' Monday-to-Friday day counts.
    ''' </summary>
    Public Class 재료
        Public 학기 As Integer = 1
        Public 내id As String = ""
        Public 목표들 As New List(Of JeondamAutoPlan.목표)
        Public 기존칸 As New List(Of JeondamAutoPlan.칸)
        Public 내기존칸 As New List(Of JeondamAutoPlan.칸)
        Public 방수용 As New Dictionary(Of String, Integer)
        Public 울타리 As New Dictionary(Of Integer, Integer())
        Public 방들 As New Dictionary(Of String, String)
        Public 학기목표 As New Dictionary(Of String, Integer)
        Public 등교일 As New Dictionary(Of Integer, List(Of DateTime))
        Public 요일등교 As New Dictionary(Of Integer, Integer())
        Public 덮개 As New Dictionary(Of String, String)
        Public 말 As New List(Of String)
    End Class

    ''' <summary>
    ''' 시도오차 holds each attempt's error in run order. 뽑힌시도 is the chosen 시도 plus one.
    ''' </summary>
    Public Class 최적결과
        Public 놓음 As New List(Of JeondamAutoPlan.칸)
        Public 못놓음 As New List(Of String)
        Public 오차합 As Integer = 0
        Public 오차표 As New List(Of Tuple(Of String, Integer, Integer))
        Public 시도오차 As New List(Of Integer)
        Public 뽑힌시도 As Integer = 0
        Public 개선횟수 As Integer = 0
        Public 채운시수 As Integer = 0
        Public 말 As New List(Of String)
    End Class

    ''' <summary>
    ''' [최적 짜기] — 목표 순서를 바꿔 여러 번 짜고, 국소개선 뒤 오차합이 가장 작은(같으면 못놓음이 적은) 결과를 고른다.
    ''' </summary>
    Public Function 최적짜기(m As 재료, Optional 옵션 As JeondamAutoPlan.짜기옵션 = Nothing, Optional 시도수 As Integer = 5, Optional 씨앗시작 As Integer = 0) As 최적결과
        Dim r As New 최적결과()
        ' With no targets, it returns at once with only a message and nothing placed.
        If m Is Nothing OrElse m.목표들.Count = 0 Then r.말.Add("208 주당배당에 이 선생님의 계획 시수가 없습니다.") : Return r
        Dim op = If(옵션, JeondamAutoPlan.짜기옵션.기본())

        Dim 최고 = Integer.MaxValue
        ' Runs at least one attempt even when 시도수 is 0 or negative.
        For i = 0 To Math.Max(1, 시도수) - 1
            '매 회 다른 순서로 시작 → 다른 시작에서 더 나은 결과를 건질 수 있다.
            Dim 시도 = i + 씨앗시작
            Dim 순목표 As List(Of JeondamAutoPlan.목표)
            If 시도 = 0 Then
                순목표 = m.목표들.ToList()   '0번째는 원래 순서
            Else
                ' The seed comes from the attempt number, so the same 씨앗시작 and 시도수 repeat the same
                ' orders. Sorting by random keys shuffles the targets.
                Dim rng As New Random(시도 * 7919 + 17)
                순목표 = m.목표들.OrderBy(Function(tt) rng.Next()).ToList()
            End If
            Dim res = JeondamAutoPlan.짜기(순목표, m.기존칸, m.방수용, m.울타리, m.방들, op)
            Dim 놓음칸 = res.놓음.ToList()
            ' 국소개선 edits 놓음칸 in place, so the error below is measured after refinement.
            Dim 개선 = 국소개선(놓음칸, m, op)   '이 시도의 다듬은 칸들로 순위를 매긴다
            Dim e = 오차합(m.내기존칸.Concat(놓음칸), m)
            r.시도오차.Add(e)
            ' Ties on error go to the attempt with fewer unplaced targets. The first attempt
            ' always wins at first, because 최고 starts at Integer.MaxValue.
            If e < 최고 OrElse (e = 최고 AndAlso res.못놓음.Count < r.못놓음.Count) Then
                최고 = e : r.놓음 = 놓음칸 : r.못놓음 = res.못놓음.ToList() : r.뽑힌시도 = 시도 + 1 : r.개선횟수 = 개선 : r.채운시수 = res.채운시수
            End If
            If e = 0 AndAlso res.못놓음.Count = 0 Then Exit For
        Next
        r.오차합 = 최고 : r.오차표 = 오차표(m.내기존칸.Concat(r.놓음), m)

        ' Overlaps are checked against everyone's cells plus the chosen placements, and each one
        ' is reported with a red marker.
        Dim 겹 = JeondamAutoPlan.겹침검사(m.기존칸.Concat(r.놓음).ToList(), m.방수용)
        If 겹.Count > 0 Then r.말.AddRange(겹.Select(Function(x) "🔴" & x))

        If 최고 = 0 Then r.말.Add("이대로면 이 학기 시수가 딱 맞습니다 ✓") Else r.말.Add("남은 오차 ±" & 최고 & " — 연간시간표 [시수자동맞춤] 한 번이면 0이 됩니다.")
        Return r
    End Function

    ''' <summary>
    ''' [국소개선] — 놓은 칸을 하나씩 다른 요일·교시로 옮겨 보고(칸판정을 통과하는 자리만), 오차합이 줄면 유지하고
    ''' 아니면 되돌린다. 한 바퀴에 바뀐 것이 없거나 6바퀴가 되면 멈춘다. 돌려주는 값은 개선 횟수.
    ''' </summary>
    Private Function 국소개선(놓음 As List(Of JeondamAutoPlan.칸), m As 재료, op As JeondamAutoPlan.짜기옵션) As Integer
        ' Uses greedy first-improvement search. A cell whose owning target cannot be found is
        ' never moved.
        Dim 개선 = 0
        If 놓음.Count = 0 Then Return 0
        '칸의 주인 목표 — 학년·반 + 선생님 + 과목
        Dim 목표of = Function(c As JeondamAutoPlan.칸) As JeondamAutoPlan.목표
                        For Each tt In m.목표들
                            If tt.학년 = c.학년 AndAlso tt.반 = c.반 AndAlso tt.줄 IsNot Nothing AndAlso tt.줄.교사id = c.교사id AndAlso tt.줄.과목 = c.과목 Then Return tt
                        Next
                        Return Nothing
                    End Function
        ' This is the baseline error. The loop stops after 6 rounds, after a round with no
        ' improvement, or when the error reaches 0.
        Dim 수용 = 오차합(m.내기존칸.Concat(놓음), m)
        Dim 회차 = 0
        Dim 바뀜 = True
        While 바뀜 AndAlso 회차 < 6 AndAlso 수용 > 0
            바뀜 = False
            회차 += 1
            For i = 0 To 놓음.Count - 1
                Dim 현칸 = 놓음(i)
                Dim tt = 목표of(현칸)
                If tt Is Nothing OrElse Not m.요일등교.ContainsKey(현칸.학년) Then Continue For
                Dim 주 = m.요일등교(현칸.학년)(현칸.요일)   '이 요일의 등교일 수. 같은 수의 요일로 옮겨도 시수는 같으므로 건너뛴다.
                Dim 주수 = 8
                For hi = 0 To 4
                    If m.요일등교(현칸.학년)(hi) = 주 Then Continue For
                    For 교 = 1 To 주수
                        If hi = 현칸.요일 AndAlso 교 = 현칸.교시 Then Continue For
                        ' The current cell is left out by reference so it does not block its own
                        ' candidate slot. 칸판정 applies the placement constraints.
                        Dim 남칸 = m.기존칸.Concat(놓음.Where(Function(x) x IsNot 현칸)).ToList()
                        If Not JeondamAutoPlan.칸판정(tt, 현칸.특별실, hi, 교, 남칸, m.방수용, m.울타리, op).가능 Then Continue For
                        ' The candidate copies every field except 요일 and 교시.
                        Dim 칸j As New JeondamAutoPlan.칸 With {.교사id = 현칸.교사id, .요일 = hi, .교시 = 교, .과목 = 현칸.과목, .학년 = 현칸.학년, .반 = 현칸.반, .특별실 = 현칸.특별실}
                        놓음(i) = 칸j
                        Dim e = 오차합(m.내기존칸.Concat(놓음), m)
                        ' Only a strictly lower error is kept. An accepted move updates 현칸 and 주,
                        ' so later candidates in the same scan start from the new position.
                        If e < 수용 Then
                            '비용이 줄면 유지(같으면 되돌림)
                            수용 = e
                            현칸 = 칸j
                            바뀜 = True
                            개선 += 1
                            주 = m.요일등교(현칸.학년)(현칸.요일)
                        Else
                            놓음(i) = 현칸
                        End If
                        ' Returns as soon as the targets are met exactly.
                        If 수용 = 0 Then Return 개선
                    Next
                Next
            Next
        End While
        Return 개선
    End Function

End Module
End Namespace
