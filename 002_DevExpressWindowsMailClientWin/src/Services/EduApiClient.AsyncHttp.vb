Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports System.Threading

Namespace Services
    Partial Public Module EduApiClient

        ''' <summary>
        ''' 주소 하나를 받아 상태코드와 본문을 돌려준다(접속진단용). body 가 있으면 POST, 없으면 GET.
        ''' 접속 실패는 예외로 올라간다 — 진단표가 예외를 '연결 실패'로 적는다.
        ''' </summary>
        Private Function AlBodyAsync(url As String, body As String, contentType As String,
                                     ByRef code As Integer, ByRef text As String) As Task
            ' The requests block instead of awaiting because an Async function cannot take ByRef
            ' parameters; the returned task is already complete, so code and text are set by the
            ' time the call returns.
            Dim r As HttpResponseMessage
            If body Is Nothing Then
                r = _http.GetAsync(url).GetAwaiter().GetResult()
            Else
                ' A Nothing contentType falls back to application/json.
                r = _http.PostAsync(url, New StringContent(body, Encoding.UTF8, If(contentType, "application/json"))).GetAwaiter().GetResult()
            End If
            ' Error statuses such as 404 or 500 come back here as numbers with their body; only a
            ' failed connection throws.
            code = CInt(r.StatusCode)
            text = r.Content.ReadAsStringAsync().GetAwaiter().GetResult()
            Return Task.CompletedTask
        End Function

        ''' <summary>서버 /health 가 timeoutSec 안에 성공 응답을 주면 True.</summary>
        Private Async Function AlReachableAsync(timeoutSec As Integer) As Task(Of Boolean)
            ' Math.Max raises a zero or negative timeout to one second; when the token fires,
            ' GetAsync throws instead of returning False.
            Using cts As New CancellationTokenSource(TimeSpan.FromSeconds(Math.Max(1, timeoutSec)))
                Dim r = Await _http.GetAsync(BaseUrl() & "/health", cts.Token)
                Return r.IsSuccessStatusCode
            End Using
        End Function

        ''' <summary>관리자 키(X-Edu-Admin-Key)를 붙여 POST. 성공 응답이면 본문, 아니면 Nothing.</summary>
        Private Async Function PostBodyAdminAsync(url As String, body As String) As Task(Of String)
            Using req As New HttpRequestMessage(HttpMethod.Post, url)
                ' The key goes on this request only, not on the shared client, so other calls
                ' through _http never carry it.
                req.Headers.Add("X-Edu-Admin-Key", EduAdminKey)
                req.Content = New StringContent(If(body, ""), Encoding.UTF8, "application/json")
                Dim r = Await _http.SendAsync(req)
                If Not r.IsSuccessStatusCode Then
                    ' Only a non-success status is recorded; exceptions from SendAsync propagate
                    ' to the caller untouched.
                    LastServerError = "서버 응답 HTTP " & CInt(r.StatusCode)
                    Return Nothing
                End If
                Return Await r.Content.ReadAsStringAsync()
            End Using
        End Function

        ''' <summary>
        ''' Holds status and body together so a caller can inspect the body of an error reply too.
        ''' </summary>
        Private NotInheritable Class TextReply
            Public Status As Integer
            Public Content As String
        End Class

        Private Async Function GetTextAsync(url As String) As Task(Of TextReply)
            Dim r = Await _http.GetAsync(url)
            ' The body is read whatever the status, so a 500 still yields its text.
            Return New TextReply With {.Status = CInt(r.StatusCode), .Content = Await r.Content.ReadAsStringAsync()}
        End Function

        Partial Friend NotInheritable Class DownloadState
            ''' <summary>
            ''' UploadAsync opens Context.Label as the local file path and passes ByteCount as the
            ''' content length for progress.
            ''' </summary>
            Public Context As UploadContext
            Public ByteCount As Long
            Public FileName As String
        End Class

        ''' <summary>
        ''' Label is used as the file path to upload, and OnProgress is handed to the progress
        ''' stream content.
        ''' </summary>
        Friend NotInheritable Class UploadContext
            Public Label As String
            Public OnProgress As Action(Of Long, Long)
        End Class

        ' ─────────── 같은 서버를 쓰는 다른 클래스(EasyEduWebApi, EzAccountClient …)용 ───────────

        ''' <summary>path 로 JSON POST 후 응답 루트(복사본). 무응답·JSON 아님이면 Nothing.</summary>
        Friend Function ApiJson(path As String, req As Object, Optional longTimeout As Boolean = False) As JsonElement?
            ' PostBody returning Nothing flows through ParseRoot as Nothing; longTimeout is passed
            ' on unchanged.
            Dim resp = PostBody(BaseUrl() & path, JsonSerializer.Serialize(req, _json), "application/json", longTimeout)
            Return ParseRoot(resp)
        End Function

        Private Function ParseRoot(resp As String) As JsonElement?
            If resp Is Nothing Then Return Nothing
            Try
                Using doc = JsonDocument.Parse(resp)
                    ' Clone detaches the element from the document, which is disposed at End
                    ' Using; without it the returned value would point into freed memory.
                    Return doc.RootElement.Clone()
                End Using
            Catch
                LastServerError = "응답이 JSON 아님: " & Snip(resp)
                Return Nothing
            End Try
        End Function

        ''' <summary>속성을 문자열로(없음/null → "", 숫자·참거짓은 원문).</summary>
        Friend Function JStr(el As JsonElement, name As String) As String
            ' A non-object element, such as an array or a default JsonElement, gives "" rather
            ' than throwing.
            If el.ValueKind <> JsonValueKind.Object Then Return ""
            Return GetAny(el, name)
        End Function

        ''' <summary>{ok:true} 이면 True.</summary>
        Friend Function JOk(el As JsonElement?) As Boolean
            Return el.HasValue AndAlso JStr(el.Value, "ok") = "true"
        End Function

        ''' <summary>JSON 요소를 T 로(필드 이름 대소문자 무시).</summary>
        Friend Function FromJson(Of T)(el As JsonElement) As T
            ' Going through the raw text lets the shared _json options drive deserialisation.
            Return JsonSerializer.Deserialize(Of T)(el.GetRawText(), _json)
        End Function

        ''' <summary>정본 전담 이름에 견준 줄 점수 — DedupState.ScoreRow 와 같은 셈.</summary>
        Private Function ScoreRow(x As Dictionary(Of String, String), 정본 As HashSet(Of String)) As Integer
            ' Only SubjectNames is set because ScoreRow reads nothing else. For example, a listed
            ' name with subjects scores 100+10+1 = 111.
            Return New DedupState(Nothing) With {.SubjectNames = 정본}.ScoreRow(x)
        End Function

        Friend Function FullSchool(school As String) As String
            ' Exposes the private name expansion to other classes, so "한빛초" becomes "한빛초등학교".
            Return 학교이름(school)
        End Function

    End Module
End Namespace
