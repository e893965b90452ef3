' Holds the data for one day's plan. TodayPeriod describes a single class period with its subject,
' lesson details, publisher and the textbook links built as TextbookLinks.LinkItem values.
' TodayEvent carries a named event with its time, subject and source.
Namespace Modules.Today

    ''' <summary>오늘 계획의 교시 1개.</summary>
    Public Class TodayPeriod
        Public Property period As Integer                 ' 교시 번호
        ''' <summary>
        ''' Each string property starts as an empty string rather than Nothing, and the links list
        ''' starts empty, so readers need no null checks.
        ''' </summary>
        Public Property time As String = ""
        Public Property subjCode As String = ""
        Public Property subjName As String = ""
        Public Property kind As String = ""
        Public Property classId As String = ""
        Public Property unit As String = ""
        Public Property topic As String = ""
        Public Property lesson As String = ""
        Public Property pages As String = ""
        Public Property materials As String = ""
        Public Property related As String = ""
        Public Property note As String = ""
        Public Property seq As Integer = 0
        Public Property publisher As String = ""          ' 해당 교시 출판사

        ''' <summary>해당 교시 교과서 링크.</summary>
        Public Property links As List(Of TextbookLinks.LinkItem) = New List(Of TextbookLinks.LinkItem)()

    End Class

    ''' <summary>오늘 이벤트 정보.</summary>
    Public Class TodayEvent
        Public Property name As String = ""
        Public Property time As String = ""
        Public Property subject As String = ""
        Public Property source As String = ""
    End Class
End Namespace
