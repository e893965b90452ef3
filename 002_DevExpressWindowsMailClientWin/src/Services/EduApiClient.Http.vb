Imports System
Imports System.Collections.Generic
Imports System.Net.Http
Imports System.Threading.Tasks
Imports System.Text.Json
Imports System.Text.Json.Nodes

Namespace Services
    Partial Public Module EduApiClient

#Region "HTTP"
        ' [7420] 서버 오류 저장 (null 응답 시 진단용)
        Private Function PostBody(url As String, body As String, contentType As String, Optional longTimeout As Boolean = False) As String
            Try
                Dim respText As String = Nothing
                Dim statusCode As Integer = 0
                Dim c As HttpClient = If(longTimeout, _httpLong, _http)
                ' Task.Run moves the await off the WinForms UI context, so blocking with GetResult
                ' cannot deadlock on it. GetResult rethrows the original exception, not an
                ' AggregateException, into the Catch below.
                Dim ok As Boolean = Task.Run(Async Function()
                                                 Dim st As New System.Net.Http.StringContent(body, System.Text.Encoding.UTF8, contentType)
                                                 Dim r As System.Net.Http.HttpResponseMessage = Await c.PostAsync(url, st)
                                                 statusCode = CInt(r.StatusCode)
                                                 ' A non-success status returns before the body is
                                                 ' read. The status is kept for the message, e.g. 500
                                                 ' gives "서버 응답 HTTP 500".
                                                 If Not r.IsSuccessStatusCode Then Return False
                                                 respText = Await r.Content.ReadAsStringAsync()
                                                 Return True
                                             End Function).GetAwaiter().GetResult()
                If Not ok Then
                    LastServerError = "서버 응답 HTTP " & CStr(statusCode)
                    Return Nothing
                End If
                ' Cleared on success. Each call overwrites this shared field, so read it right
                ' after a Nothing return.
                LastServerError = ""
                Return respText
            Catch ex As Exception
                LastServerError = RootMsg(ex)
                Return Nothing
            End Try
        End Function


        Public Class DocStyleItem
            Public Property Num As Long
            Public Property School As String = ""
            Public Property Name As String = ""
            Public Property Style As String = ""
            Public Property [Date] As String = ""
        End Class

        ''' <summary>선생님의 과목별 담당학급수 + 요일별 하루최다교시 대표값.
        ''' TotalClasses = 설정>수업에 등록된 총 학급 수.
        ''' Subjects     = Item1=과목명, Item2=주N교시(주당 고유 슬롯 수), Item3=요일별 교시수(길이5), Item4=담당학급수.
        '''                (정렬: 담당학급수 desc, 주교시 desc, 뒤에서부터 우선순위순 tie-break — 상위 2개 = 주요 과목)
        ''' DayTopPeriods = Item4(요일)=그 요일 가장많은교시(==수업있는요일 기준, 수업없으면 0).
        ''' WeekTotals   = Item1=주차idx(0=이번주), Item2=주간 총 교시수(평일 담당 + 토요일)
        ''' </summary>
        Public Class SiganStatResult
            Public TotalClasses As Integer = 0
            Public Subjects As New List(Of Tuple(Of String, Integer, Integer(), Integer))
            ''' <summary>
            ''' Upper bound 4 gives length 5, one slot per weekday, matching Item3.
            ''' </summary>
            Public DayTopPeriods As Integer() = New Integer(4) {}
            ''' <summary>
            ''' Stays Nothing until filled, so check before indexing.
            ''' </summary>
            Public DayHist As Integer()() = Nothing
            Public WeekTotals As New List(Of Tuple(Of Integer, Integer))
            ''' <summary>시간표가 존재하는 학년도 콤마구분 (예: "2025,2026")</summary>
            Public Years As String = ""
        End Class


#End Region

    End Module
End Namespace
