Imports System.IO
Imports System.Text
Imports System.Text.Json

Namespace Services
    ''' <summary>
    ''' 오류 보고·건의 검토 상태·신고 처리·공인 IP 등 — EduApiClient 와 같은 서버의 /api/error, /api/suggest,
    ''' /api/chat, /api/myip. 실패하면 LastError 에 사유를 남기고 Nothing/False 를 돌려준다.
    ''' </summary>
    Public NotInheritable Class ServerApiClient
        ''' <summary>
        ''' Private constructor blocks instances; every member is Shared, so all callers share
        ''' LastError and the failure clock.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>
        ''' Holds the reason for the latest failure and is overwritten by each call. Ask sets it to
        ''' "" on success. Items also writes it when a response has the wrong shape.
        ''' </summary>
        Public Shared LastError As String = ""
        ''' <summary>
        ''' Holds the time of the first failure in the current run of failures. Later failures keep
        ''' the earlier time, and a successful Ask or ServerAlive clears it.
        ''' </summary>
        Private Shared _failSince As DateTime? = Nothing

        Public NotInheritable Class StatusItem
            Public MsgNum As Long
            Public Status As String = ""
            Public Note As String = ""
            Public ResultVer As String = ""
        End Class

        Public NotInheritable Class ReportItem
            Public Id As Long
            Public MsgNum As Long
        End Class

        Public NotInheritable Class ErrItem
            Public Status As String = ""
        End Class

        ''' <summary>서버 호출 + 연속 실패 시각 기록.</summary>
        Private Shared Function Ask(path As String, req As Object) As JsonElement?
            Dim r = EduApiClient.ApiJson(path, req)
            If r.HasValue Then
                _failSince = Nothing : LastError = ""
            Else
                ' Only the first failure sets the time, so failures five minutes apart leave it at
                ' the first one, and 장기무응답 counts from the start of the run.
                If Not _failSince.HasValue Then _failSince = DateTime.Now
                LastError = EduApiClient.LastServerError
            End If
            Return r
        End Function

        Private Shared Function Items(r As JsonElement?) As List(Of JsonElement)
            If Not r.HasValue Then Return Nothing
            Dim root = r.Value, arr As JsonElement
            ' Accepts either a bare array or an object that wraps it in "items", e.g.
            ' {"items":[...]}. An object without "items" falls through to the shape check.
            If root.ValueKind = JsonValueKind.Object AndAlso root.TryGetProperty("items", arr) Then root = arr
            ' Anything that is not an array, including an "items" value that is not an array, sets
            ' LastError and returns Nothing, the same result as a failed call.
            If root.ValueKind <> JsonValueKind.Array Then LastError = "응답 모양이 다름" : Return Nothing
            Return root.EnumerateArray().ToList()
        End Function

        ''' <summary>오류 보고 한 건(JSON). 서버가 받으면 True.</summary>
        Public Shared Function ReportError(payloadJson As String) As Boolean
            ' Invalid payloadJson makes Parse throw before any request is sent, and the exception
            ' is not caught here.
            Using doc = JsonDocument.Parse(payloadJson)
                ' Clone copies the root, so the element stays valid after End Using disposes the
                ' document.
                Return EduApiClient.JOk(Ask("/api/error/report", doc.RootElement.Clone()))
            End Using
        End Function

        ''' <summary>오류 서명의 (상태, 고친 버전). 실패 Nothing.</summary>
        Public Shared Function GetErrorFixedVer(sig As String) As Tuple(Of String, String)
            ' A null sig is sent as "", and the request objects below apply the same null-to-""
            ' rule to every string.
            Dim r = Ask("/api/error/fixedver", New With {.sig = If(sig, "")})
            If Not EduApiClient.JOk(r) Then Return Nothing
            ' Item1 is the "status" text and Item2 is the "ver" text, both read by JStr from the
            ' response root.
            Return Tuple.Create(EduApiClient.JStr(r.Value, "status"), EduApiClient.JStr(r.Value, "ver"))
        End Function

        ''' <summary>자동 수집 오류 목록(본사 비밀번호). 실패 Nothing.</summary>
        Public Shared Function ErrorListApi(pw As String) As List(Of ErrItem)
            Dim lst = Items(Ask("/api/error/list", New With {.pw = If(pw, "")}))
            If lst Is Nothing Then Return Nothing
            Return lst.Select(Function(e) New ErrItem With {.Status = EduApiClient.JStr(e, "status")}).ToList()
        End Function

        ''' <summary>방(room)의 최근 글. sido·school 이 있으면 그 학교 글만. 실패 Nothing.</summary>
        Public Shared Function RecentMessages(room As String, sido As String, school As String, sinceNum As Long, max As Integer) As List(Of ChatMsg)
            ' sinceNum and max go out as since and max without any check here.
            Dim lst = Items(Ask("/api/chat/recent", New With {.room = If(room, ""), .sido = If(sido, ""), .school = If(school, ""), .since = sinceNum, .max = max}))
            If lst Is Nothing Then Return Nothing
            Return lst.Select(Function(e) EduApiClient.FromJson(Of ChatMsg)(e)).ToList()
        End Function

        ''' <summary>건의 글별 검토 상태. 실패 Nothing.</summary>
        Public Shared Function GetSuggestStatus(room As String) As List(Of StatusItem)
            Dim lst = Items(Ask("/api/suggest/status", New With {.room = If(room, "")}))
            If lst Is Nothing Then Return Nothing
            ' Val reads the leading number of the msgNum text, so "42" gives 42, and a missing or
            ' non-numeric value gives 0.
            Return lst.Select(Function(e) New StatusItem With {
                .MsgNum = CLng(Val(EduApiClient.JStr(e, "msgNum"))), .Status = EduApiClient.JStr(e, "status"),
                .Note = EduApiClient.JStr(e, "note"), .ResultVer = EduApiClient.JStr(e, "resultVer")}).ToList()
        End Function

        ''' <summary>
        ''' Returns True only when JOk accepts the response; otherwise the reason is in LastError.
        ''' </summary>
        Public Shared Function SetSuggestStatus(msgNum As Long, room As String, status As String, note As String,
                                                school As String, resultVer As String, token As String) As Boolean
            Return EduApiClient.JOk(Ask("/api/suggest/status/set", New With {.msgNum = msgNum, .room = If(room, ""), .status = If(status, ""),
                .note = If(note, ""), .school = If(school, ""), .resultVer = If(resultVer, ""), .token = If(token, "")}))
        End Function

        ''' <summary>글 신고.</summary>
        Public Shared Function ReportMessage(msgNum As Long, reason As String, reporterKey As String, note As String) As Boolean
            Return EduApiClient.JOk(Ask("/api/chat/report", New With {.msgNum = msgNum, .reason = If(reason, ""), .reporterKey = If(reporterKey, ""), .note = If(note, "")}))
        End Function

        ''' <summary>접수된 신고 목록(처리자 키). 실패 Nothing.</summary>
        Public Shared Function ReportsApi(key As String) As List(Of ReportItem)
            Dim lst = Items(Ask("/api/chat/reports", New With {.key = If(key, "")}))
            If lst Is Nothing Then Return Nothing
            ' Id and MsgNum use the same Val parsing, so an entry that lacks either gets 0 for it.
            Return lst.Select(Function(e) New ReportItem With {
                .Id = CLng(Val(EduApiClient.JStr(e, "id"))), .MsgNum = CLng(Val(EduApiClient.JStr(e, "msgNum")))}).ToList()
        End Function

        ''' <summary>신고 처리: action = "delete"(글 삭제) / "ignore".</summary>
        Public Shared Function ResolveReportApi(id As Long, msgNum As Long, action As String, processorKey As String) As Boolean
            ' processorKey is sent under the name "key", the same field name ReportsApi uses.
            Return EduApiClient.JOk(Ask("/api/chat/report/resolve", New With {.id = id, .msgNum = msgNum, .action = If(action, ""), .key = If(processorKey, "")}))
        End Function

        ''' <summary>서버가 본 이 PC 의 공인 IP. 실패 "".</summary>
        Public Shared Function GetMyPublicIp() As String
            Dim r = Ask("/api/myip", New With {.id = AppSettings.외부아이디()})
            Return If(r.HasValue, EduApiClient.JStr(r.Value, "ip"), "")
        End Function

        ''' <summary>본사(관리자) IP 인가. 확인 못 하면 Nothing.</summary>
        Public Shared Function IsAdminIp() As Boolean?
            Dim r = Ask("/api/myip", New With {.id = AppSettings.외부아이디()})
            If Not r.HasValue Then Return Nothing
            ' True only when the "admin" text is exactly "true"; any other text gives False, and
            ' no response gives Nothing.
            Return EduApiClient.JStr(r.Value, "admin") = "true"
        End Function

        Public Shared Function ServerAlive() As Boolean
            ' Bypasses Ask. Success clears the failure clock but leaves LastError as it was, and
            ' failure does not start the clock.
            Dim ok = EduApiClient.ServerReachable(5)
            If ok Then _failSince = Nothing
            Return ok
        End Function

        ''' <summary>서버가 10분 넘게 계속 응답하지 않았나.</summary>
        Public Shared Function 장기무응답() As Boolean
            ' False while no failure is recorded; a first failure 12 minutes ago gives True, one 9
            ' minutes ago gives False.
            Return _failSince.HasValue AndAlso (DateTime.Now - _failSince.Value).TotalMinutes >= 10
        End Function

        ''' <summary>통신 기록 한 줄(실행 파일 옆 net.log).</summary>
        Public Shared Sub NetLog(msg As String, detail As String)
            ' Write errors are swallowed so they do not reach the caller. Each line is a
            ' timestamp, then msg, then " | detail" only when detail is non-empty.
            Try
                File.AppendAllText(Path.Combine(Application.StartupPath, "net.log"),
                                   DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") & msg & If(String.IsNullOrEmpty(detail), "", " | " & detail) & Environment.NewLine, Encoding.UTF8)
            Catch
            End Try
        End Sub

    End Class
End Namespace
