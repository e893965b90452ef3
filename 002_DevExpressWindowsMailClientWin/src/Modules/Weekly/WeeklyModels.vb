' Data model for one class's weekly plan. Lessons are kept in one flat list, where each entry is
' keyed by a day index (0 for Monday through 5 for Saturday) and a period number. The query
' methods scan that list each time they are called. WeekRange fills a week's start and end labels
' from a single period string.
Namespace Modules.Weekly

''' <summary>
''' 교시별 수업 한 건
''' </summary>
Public Class PeriodLesson
    Public Property DayIndex As Integer
    Public Property DayName As String = ""
    Public Property Period As Integer
    Public Property SubjectCode As String = ""
    Public Property SubjectName As String = ""
    Public Property UnitName As String = ""
    Public Property LearningContent As String = ""
    Public Property Chasi As String = ""
    Public Property AssignSun As Integer = 0
    Public Property Page As String = ""
    Public Property Material As String = ""
    Public Property MaterialIsUser As Boolean = False
    Public Property Related As String = ""
    Public Property Note As String = ""
    Public Property Tag As String = ""
    Public Property Tg As Integer = 0
    Public Property Tb As Integer = 0
    Public Property IsFixed As Boolean

    ''' <summary>
    ''' A lesson counts as empty when SubjectCode is blank or whitespace, even if its other text
    ''' fields are filled.
    ''' </summary>
    Public ReadOnly Property IsEmpty As Boolean
        Get
            Return String.IsNullOrWhiteSpace(SubjectCode)
        End Get
    End Property
End Class

''' <summary>
''' 주간 계획 전체 데이터
''' </summary>
Public Class WeeklyPlanData
    Public Property Haknyun As Integer
    Public Property Ban As Integer
    Public Property Hakki As String = ""
    Public Property Year As String = ""
    Public Property WeekNumber As Integer
    Public Property StartMd As String = ""
    Public Property EndMd As String = ""
    Public Property DaysCount As Integer
    Public Property PeriodsPerDay As Integer = 6
    Public Property Bigo As String = ""
    Public Property Lessons As New List(Of PeriodLesson)

    ''' <summary>
    ''' This does a linear scan and returns Nothing when no lesson has that day and period. If two
    ''' entries share a slot, the first one in list order is returned.
    ''' </summary>
    Public Function GetLesson(dayIndex As Integer, period As Integer) As PeriodLesson
        Return Lessons.FirstOrDefault(Function(l) l.DayIndex = dayIndex AndAlso l.Period = period)
    End Function

    Public Function GetLessonsBySubject(subjectCode As String) As List(Of PeriodLesson)
        ' A null or empty code returns a new empty list, so lessons whose SubjectCode is "" are
        ' never matched here.
        If String.IsNullOrEmpty(subjectCode) Then Return New List(Of PeriodLesson)
        Return Lessons.Where(Function(l) l.SubjectCode = subjectCode).ToList()
    End Function

    Public Function GroupByDay() As Dictionary(Of Integer, List(Of PeriodLesson))
        Dim result As New Dictionary(Of Integer, List(Of PeriodLesson))
        ' There are always six keys, 0 to 5, and a day with no lessons gets an empty list. Lessons
        ' with a DayIndex outside 0 to 5 are left out of the result.
        For d As Integer = 0 To 5
            result(d) = Lessons.Where(Function(l) l.DayIndex = d).OrderBy(Function(l) l.Period).ToList()
        Next
        Return result
    End Function

    Public Function GetDistinctSubjectCodes() As List(Of String)
        ' Empty lessons are skipped, and codes are compared case-sensitively.
        Return Lessons.Where(Function(l) Not l.IsEmpty).Select(Function(l) l.SubjectCode).Distinct().ToList()
    End Function

    ''' <summary>
    ''' This is the inverse of GetDayIndex. Any index outside 0 to 5 returns "".
    ''' </summary>
    Public Shared Function GetDayName(dayIndex As Integer) As String
        Select Case dayIndex
            Case 0 : Return "월"
            Case 1 : Return "화"
            Case 2 : Return "수"
            Case 3 : Return "목"
            Case 4 : Return "금"
            Case 5 : Return "토"
            Case Else : Return ""
        End Select
    End Function

    Public Shared Function GetDayIndex(dayName As String) As Integer
        Select Case dayName
            Case "월" : Return 0
            Case "화" : Return 1
            Case "수" : Return 2
            Case "목" : Return 3
            Case "금" : Return 4
            Case "토" : Return 5
            Case Else : Return -1
        End Select
    End Function

    ''' <summary>학년공통분 여부</summary>
    Public Property IsGradeCommon As Boolean
End Class

''' <summary>
''' 주차 정보 (날짜 범위)
''' </summary>
Public Class WeekRange
    Public Property WeekNumber As Integer
    Public Property StartMd As String = ""
    Public Property EndMd As String = ""
    Public Property DaysCount As Integer

    Public Shared Function ParsePeriod(period As String, weekNumber As Integer) As WeekRange
        Dim wr As New WeekRange With {.WeekNumber = weekNumber}
        If String.IsNullOrWhiteSpace(period) Then Return wr
        ' The text is split on either "~" or "-", and the dates are set only when exactly two
        ' parts result. For example, "3/2~3/6" gives "3/2" and "3/6", but "03-02~03-06" yields
        ' four parts, so both dates stay "". DaysCount is never set here.
        Dim parts = period.Split("~"c, "-"c)
        If parts.Length = 2 Then
            wr.StartMd = parts(0).Trim()
            wr.EndMd = parts(1).Trim()
        End If
        Return wr
    End Function
End Class

End Namespace
