Imports System.Globalization

Namespace Modules
    ''' <summary>
    ''' 인터넷이 안 될 때 쓰는 기본공휴일 셈. 학년도(3월 1일 ~ 다음 해 2월 말)의 법정공휴일을
    ''' 양력 날짜로 내고, 음력 명절(설날·부처님오신날·추석)은 한국 음력으로 바꾸며, 대체공휴일도 붙인다.
    ''' </summary>
    Public Module HolidayCalc

        Private ReadOnly 음력 As New KoreanLunisolarCalendar()

        ''' <summary>음력 (해, 달, 날) → 양력. 윤달이 낀 해는 그 뒤 달 번호가 하나씩 밀린다.</summary>
        Public Function 음력날(해 As Integer, 달 As Integer, 날 As Integer) As Date
            Dim 윤 = 음력.GetLeapMonth(해)
            Dim 칸 = If(윤 > 0 AndAlso 달 >= 윤, 달 + 1, 달)
            Return 음력.ToDateTime(해, 칸, 날, 0, 0, 0, 0)
        End Function

        ''' <summary>학년도 공휴일 목록 (날짜 차례). 예: 2025 → 2025.3.1 ~ 2026.2.28.</summary>
        Public Function 학년도공휴일(year As Integer) As List(Of Tuple(Of Date, String))
            Dim 시작 As New Date(year, 3, 1)
            Dim 끝 As Date = New Date(year + 1, 3, 1).AddDays(-1)
            Dim 목록 As New List(Of Tuple(Of Date, String))
            Dim 넣기 = Sub(d As Date, 이름 As String)
                         If d >= 시작 AndAlso d <= 끝 Then 목록.Add(Tuple.Create(d, 이름))
                     End Sub

            ' 양력 공휴일 — 학사 자동짜기의 내장 목록
            For Each t In Haksa.HaksaAutoDraft.내장공휴일(year)
                넣기(t.Item1, t.Item2)
            Next

            ' 음력 명절
            넣기(음력날(year, 4, 8), "부처님오신날")
            Dim 추석 = 음력날(year, 8, 15)
            넣기(추석.AddDays(-1), "추석")
            넣기(추석, "추석")
            넣기(추석.AddDays(1), "추석")
            Dim 설 = 음력날(year + 1, 1, 1)
            넣기(설.AddDays(-1), "설날")
            넣기(설, "설날")
            넣기(설.AddDays(1), "설날")

            ' 대체공휴일
            Dim 쉬는날 As New HashSet(Of Date)(목록.Select(Function(t) t.Item1))
            Dim 대체들 As New List(Of Tuple(Of Date, String))
            Dim 다음평일 = Function(d As Date) As Date
                           Do While d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday OrElse 쉬는날.Contains(d)
                               d = d.AddDays(1)
                           Loop
                           Return d
                       End Function
            ' 설날·추석: 연휴 사흘 가운데 일요일이나 다른 공휴일과 겹치는 날이 있으면 연휴 다음 첫 평일.
            For Each 명절 In {"설날", "추석"}
                Dim 사흘 = 목록.Where(Function(t) t.Item2 = 명절).Select(Function(t) t.Item1).OrderBy(Function(d) d).ToList()
                If 사흘.Count = 0 OrElse year + If(명절 = "설날", 1, 0) < 2014 Then Continue For
                Dim 겹침 = 사흘.Where(Function(d) d.DayOfWeek = DayOfWeek.Sunday OrElse
                                               목록.Any(Function(t) t.Item1 = d AndAlso t.Item2 <> 명절)).Count()
                Dim 뒤 = 사흘.Last()
                For k = 1 To 겹침
                    뒤 = 다음평일(뒤.AddDays(1))
                    쉬는날.Add(뒤)
                    대체들.Add(Tuple.Create(뒤, "대체공휴일(" & 명절 & ")"))
                Next
            Next
            ' 토·일요일이나 다른 공휴일과 겹치면 다음 첫 평일 (어린이날 2014~, 삼일절·광복절·개천절·한글날 2021~,
            ' 부처님오신날·성탄절 2023~). 두 공휴일이 한 날에 겹치면 대체공휴일은 하루.
            Dim 대상 = Function(t As Tuple(Of Date, String)) As Boolean
                         Select Case t.Item2
                             Case "어린이날" : Return t.Item1.Year >= 2014
                             Case "삼일절", "광복절", "개천절", "한글날" : Return t.Item1.Year >= 2021
                             Case "부처님오신날", "성탄절" : Return t.Item1.Year >= 2023
                         End Select
                         Return False
                     End Function
            For Each 하루 In 목록.GroupBy(Function(t) t.Item1).OrderBy(Function(g) g.Key).ToList()
                Dim 이름들 = 하루.Where(대상).Select(Function(t) t.Item2).ToList()
                Dim 주말 = 하루.Key.DayOfWeek = DayOfWeek.Saturday OrElse 하루.Key.DayOfWeek = DayOfWeek.Sunday
                ' 설날·추석과 겹친 날은 위 명절 셈이 이미 하루를 주었다.
                Dim 명절날 = 하루.Any(Function(t) t.Item2 = "설날" OrElse t.Item2 = "추석")
                Dim 몇날 = If(명절날, 0, If(주말, 이름들.Count, Math.Min(이름들.Count, 하루.Count() - 1)))
                For k = 0 To 몇날 - 1
                    Dim d = 다음평일(하루.Key.AddDays(1))
                    쉬는날.Add(d)
                    대체들.Add(Tuple.Create(d, "대체공휴일(" & 이름들(k) & ")"))
                Next
            Next
            For Each t In 대체들
                If t.Item1 <= 끝 Then 목록.Add(t)
            Next

            Return 목록.OrderBy(Function(t) t.Item1).ToList()
        End Function

    End Module
End Namespace
