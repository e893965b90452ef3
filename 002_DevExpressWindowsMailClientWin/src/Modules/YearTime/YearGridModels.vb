Namespace Modules.YearTime

Public Class YearGridWeek
    Public WeekNo As Integer = 0
    Public Period As String = "" ' "4.2~4.8"
    Public Days As Integer = -1  ' 최대 수업교시 수
    Public Bigo As String = ""
    ''' <summary>
    ''' VB bounds are inclusive, so this is 6 days by 10 periods.
    ''' </summary>
    Public Cells(5, 9) As String ' [요일 0~5][교시 0~9]
    Public Tags(5, 9) As String
    Public Dates(5) As Date
    Public DatesValid As Boolean = False

    ''' <summary>
    ''' Returns "holiday" if any period has it, even when a period says "vacation"; a day outside 0
    ''' to 5 gives "".
    ''' </summary>
    Public Function DayTag(day As Integer) As String
        If day < 0 OrElse day > 5 Then Return ""
        For p = 0 To 9
            If Tags(day, p) = "holiday" Then Return "holiday"
        Next
        For p = 0 To 9
            If Tags(day, p) = "vacation" Then Return "vacation"
        Next
        Return ""
    End Function

    ''' <summary>이 주의 시작 월 반환. Period 문자열 → Dates 배열 순으로 탐색.</summary>
    Public Function StartMonth() As Integer
        StartMonth = 0
        Dim p = If(Period, "").Trim
        ' 범위 구분자(~ 또는 -) 이전 구간만 사용 ("5.19~5.22" → "5.19" → 5)
        Dim rIdx = p.IndexOf("~")
        ' "~" is looked for first; "-" is used only when there is no "~", e.g. "4.2-4.8" gives 4.
        If rIdx < 0 Then rIdx = p.IndexOf("-")
        Dim segment = If(rIdx > 0, p.Substring(0, rIdx), p)
        Dim dIdx = segment.IndexOf(".")
        If dIdx > 0 Then Integer.TryParse(segment.Substring(0, dIdx).Trim, StartMonth)
        ' Dates is used only when no month is parsed and DatesValid is set; otherwise the result
        ' stays 0.
        If StartMonth = 0 AndAlso DatesValid Then StartMonth = Dates(0).Month
        Return StartMonth
    End Function
End Class

Public Class YearGridEntry
    Public DateStr As String = ""   ' "4.2" 형식 (달.일) → 학기 판정용
    Public DayOfWeek As String = "" ' "월", "화", ...
    Public Period As Integer = 0
    Public Tag As String = ""       ' "", "event", "holiday", "vacation"
    Public Value As String = ""     ' 수업 내용 텍스트
    Public EntryDate As Date
    Public WeekNo As Integer = 0    ' 소속 주차 번호
    Public WeekPeriod As String = "" ' 소속 주차 날짜 구간 "4.2~4.8"
End Class

End Namespace
