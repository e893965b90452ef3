' Helper classes for the module's HTTP and parsing work: each holds its inputs in public fields
' that the caller fills in, then one method does the work. Async methods return a Boolean for
' success and leave status codes or bodies on the object. Uploads are PUTs through the shared
' _fileHttp client, downloads stream to disk with cumulative progress callbacks, and text fetches
' and posts record the status code even on failure. Several copy constructors copy only some
' fields, so the caller sets the rest afterwards.
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports System.Threading

Namespace Services
    Partial Public Module EduApiClient

        Partial Friend NotInheritable Class DownloadState

            ''' <summary>
            ''' Opens Context.Label as a file path and PUTs it to FileName, wrapping the stream so
            ''' ByteCount and Context.OnProgress can report upload progress.
            ''' </summary>
            Friend Async Function UploadAsync() As Task(Of Boolean)
                ' FileShare.ReadWrite lets other handles keep reading or writing the file while it
                ' is being sent.
                Using UploadStream As FileStream = File.Open(Context.Label, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                    Dim content = New ProgressStreamContent(UploadStream, ByteCount, Context.OnProgress)
                    Dim Response = Await _fileHttp.PutAsync(FileName, content)
                    Return Response.IsSuccessStatusCode
                End Using
            End Function

        End Class

        Friend NotInheritable Class TextUploadRequest
            Public Content As String
            Public Url As String

            Public Sub New(other As TextUploadRequest)
                If other IsNot Nothing Then
                    Content = other.Content
                    Url = other.Url
                End If
            End Sub

        End Class

        ''' <summary>
        ''' Copies only WeekNumber, so Request must be assigned before UploadHtmlAsync runs.
        ''' </summary>
        Friend NotInheritable Class HtmlUploader
            Public WeekNumber As Integer
            Public Request As TextUploadRequest

            Public Sub New(other As HtmlUploader)
                If other IsNot Nothing Then WeekNumber = other.WeekNumber
            End Sub

            ''' <summary>
            ''' A null Request.Content is sent as an empty text/html body, and its length is logged
            ''' as 0.
            ''' </summary>
            Friend Async Function UploadHtmlAsync() As Task(Of Boolean)
                Dim Content As New StringContent(If(Request.Content, ""), Encoding.UTF8, "text/html")
                ' If the 20-second limit is reached, PutAsync throws a cancellation exception
                ' instead of returning False.
                Using Cancellation = New CancellationTokenSource(TimeSpan.FromSeconds(20)) ' 안전상 타임아웃
                    Dim Response = Await _fileHttp.PutAsync(Request.Url, Content, Cancellation.Token)
                    ' On failure the status is written to both LastWeeklyUploadError and the
                    ' weekly log, tagged with the week number, body length and URL.
                    If Not Response.IsSuccessStatusCode Then
                        LastWeeklyUploadError = "서버 응답 " & CInt(Response.StatusCode) & " " & Response.ReasonPhrase
                        WeeklyUploadLog("[" & WeekNumber & "차] PUT 실패 status=" & CInt(Response.StatusCode) & " " & Response.ReasonPhrase & " len=" & If(Request.Content, "").Length & " url=" & Request.Url)
                    End If
                    Return Response.IsSuccessStatusCode
                End Using
            End Function

        End Class

        Friend NotInheritable Class DownloadRequest
            Public Url As String
            Public FilePath As String
            Public Progress As Action(Of Long, Long)

            Public Sub New(other As DownloadRequest)
                If other IsNot Nothing Then
                    Url = other.Url
                    FilePath = other.FilePath
                    Progress = other.Progress
                End If
            End Sub

            ''' <summary>
            ''' Returns False without creating or touching FilePath when the status is not a
            ''' success; otherwise File.Create overwrites any existing file.
            ''' </summary>
            Friend Async Function DownloadAsync() As Task(Of Boolean)
                ' 1) 응답 헤더만 빠르게
                Using Response = Await _fileHttp.GetAsync(Url, HttpCompletionOption.ResponseHeadersRead)

                If Not Response.IsSuccessStatusCode Then
                    Return False
                End If

                ' Without a Content-Length header the total is -1, so progress callbacks must
                ' accept an unknown total.
                Dim TotalBytes As Long = If(Response.Content.Headers.ContentLength, -1L)

                ' 2) 본문 스트림을 버퍼 복사 후 바로 해제
                Using SourceStream As Stream = Await Response.Content.ReadAsStreamAsync()

                    ' ※ System.IO.Stream을 명시
                    Using DestinationFile As FileStream = File.Create(FilePath)
                        ' An upper bound of 81919 gives an 81920-byte buffer.
                        Dim Buffer(81919) As Byte
                        Dim BytesWritten As Long = 0
                        Dim ChunkLength As Integer
                        Do
                            ChunkLength = Await SourceStream.ReadAsync(Buffer, 0, Buffer.Length)
                            ' A read of zero marks the end of the body.
                            If ChunkLength <= 0 Then Exit Do
                            Await DestinationFile.WriteAsync(Buffer, 0, ChunkLength)
                            ' Progress gets the running total, e.g. chunks of 81920 and 1000 bytes
                            ' report 81920, then 82920.
                            BytesWritten += ChunkLength
                            ' (선택) 진행률 콜백 내부에서 UI 점프 피하려면 Invoke 사용
                            Progress?.Invoke(BytesWritten, TotalBytes)
                        Loop
                    End Using

                End Using

                End Using

                Return True
            End Function

        End Class

        Friend NotInheritable Class TextRequest
            Public Url As String
        End Class

        Friend NotInheritable Class TextFetcher
            Public StatusCode As Integer
            Public Result As String
            Public Request As TextRequest

            ''' <summary>
            ''' StatusCode is set before the success check, so callers can read it after a False
            ''' return. Result keeps its previous value on failure.
            ''' </summary>
            Friend Async Function FetchTextAsync() As Task(Of Boolean)
                Dim Response = Await _http.GetAsync(Request.Url)
                StatusCode = CInt(Response.StatusCode)
                If Not Response.IsSuccessStatusCode Then
                    Return False
                End If
                Result = Await Response.Content.ReadAsStringAsync()
                Return True
            End Function

        End Class

        Friend NotInheritable Class PostRequest
            Public Body As String
            Public ContentType As String
            Public Url As String
        End Class

        Friend NotInheritable Class TextPoster
            Public Client As HttpClient

            Public StatusCode As Integer
            Public Result As String
            Public Request As PostRequest

            ''' <summary>
            ''' Uses this object's own Client rather than a shared one, so Client must be set first.
            ''' Request.ContentType becomes the body's media type, and a null Body is sent as empty.
            ''' </summary>
            Friend Async Function PostTextAsync() As Task(Of Boolean)
                Dim Content As New StringContent(If(Request.Body, ""), Encoding.UTF8, Request.ContentType)
                Dim Response = Await Client.PostAsync(Request.Url, Content)
                StatusCode = CInt(Response.StatusCode)
                If Not Response.IsSuccessStatusCode Then Return False
                Result = Await Response.Content.ReadAsStringAsync()
                Return True
            End Function

        End Class

        Friend NotInheritable Class ScheduleParser
            Public Document As JsonDocument

            Public Sub New(other As ScheduleParser)
                If other IsNot Nothing Then Document = other.Document
            End Sub

            ''' <summary>
            ''' Returns one (periods, classes) pair per array element. A missing or non-integer
            ''' field becomes 0, so [{"periods":6},{"classes":"x"}] gives (6,0),(0,0). If propName
            ''' is missing or not an array, the pairs collected so far are returned, possibly none.
            ''' </summary>
            Friend Function ParsePeriodCounts(propName As String) As List(Of Tuple(Of Integer, Integer))
                Dim list As New List(Of Tuple(Of Integer, Integer))
                Try
                    For Each item As JsonElement In Document.RootElement.GetProperty(propName).EnumerateArray()
                        Dim periods As Integer = 0
                        Dim classes As Integer = 0
                        Try
                            periods = item.GetProperty("periods").GetInt32()
                        Catch ex As Exception
                        End Try
                        Try
                            classes = item.GetProperty("classes").GetInt32()
                        Catch ex As Exception
                        End Try
                        list.Add(Tuple.Create(periods, classes))
                    Next
                Catch ex As Exception
                End Try
                Return list
            End Function

        End Class

        Friend NotInheritable Class DedupState
            Public SubjectNames As HashSet(Of String)
            Public Scorer As XSelector(Of Dictionary(Of String, String), Integer)
            Public ScorerDelegate As Func(Of Dictionary(Of String, String), Integer)

            ''' <summary>
            ''' ScorerDelegate is not copied.
            ''' </summary>
            Public Sub New(other As DedupState)
                If other IsNot Nothing Then
                    SubjectNames = other.SubjectNames
                    Scorer = other.Scorer
                End If
            End Sub

            ''' <summary>
            ''' The dictionary indexer throws when any of the keys name, subjects, grades or room is
            ''' absent, and SubjectNames must be set whenever name is non-blank. Example: a known
            ''' name with subjects and room set but grades blank scores 100+10+3+1 = 114.
            ''' </summary>
            Friend Function ScoreRow(x As Dictionary(Of String, String)) As Integer
                Dim score As Integer = 0
                Dim name As String = If(x("name"), "").Trim()
                ' The 100-point bonus outweighs every other field combined (at most 19), so a
                ' known subject name always ranks highest.
                If name <> "" AndAlso SubjectNames.Contains(name) Then score += 100
                If If(x("subjects"), "").Trim() <> "" Then score += 10
                If If(x("grades"), "").Trim() <> "" Then score += 5
                If If(x("room"), "").Trim() <> "" Then score += 3
                If name <> "" Then score += 1
                Return score
            End Function

            ''' <summary>
            ''' Unlike ScoreRow, this delegates to Scorer, so it fails if Scorer was never set.
            ''' </summary>
            Friend Function Score(x As Dictionary(Of String, String)) As Integer
                Return Scorer.Invoke(x)
            End Function

        End Class

        Friend NotInheritable Class PrefixFilter
            Public Prefix As String
            Public Predicate As Func(Of String, Boolean)

            ''' <summary>
            ''' Copies only Prefix; Predicate is left unset.
            ''' </summary>
            Public Sub New(other As PrefixFilter)
                If other IsNot Nothing Then Prefix = other.Prefix
            End Sub

            ''' <summary>
            ''' Uses the culture-sensitive StartsWith overload, and a Nothing Prefix throws.
            ''' </summary>
            Friend Function MatchesPrefix(x As String) As Boolean
                Return x.StartsWith(Prefix)
            End Function

        End Class

    End Module
End Namespace
