' Sends the desktop client's data to the edu API server and reads back its replies, so the program
' can save and load school schedule data, holidays, class-hour figures and shared document styles,
' and request AI replies. Each public function builds an anonymous request object, serializes it
' with the shared `_json` options and posts or gets it against `BaseUrl()`. It then checks an "ok"
' or "found" flag in the JSON reply. Errors are caught inside every function: save and load calls
' return Nothing, while the AI and style calls return Nothing or False with a reason in the ByRef
' msg. The server address and the kill switch are read from HKCU on each call, so registry edits
' apply without a restart. `DiagnoseConnection` builds a two-stage report for remote support and
' logs it next to the executable.
Imports System.Text
Imports System.Text.Json
Imports System.Net.Http
Imports System.IO

Namespace Services
''' <summary>
''' ezedu-api 서버 클라이언트.
''' 인증 = 설치판공용 키 (X-Edu-Key). 사용자 로그인 아님.
''' 망 차단 대비: 호출부에서 실패 시 반드시 로컬(JSON)로 폴백할 것.
''' </summary>
Partial Public Module EduApiClient

    ' ─────────── 설치판 공용 인증키 ───────────
    Public Const EduApiKey As String = "YOUR_EDU_API_KEY"
    Public Const EduAdminKey As String = "YOUR_EDU_ADMIN_KEY"   ' 본사 작업실 전용

    ''' <summary>
    ''' Used by BaseUrl only when the registry ServerUrl value is missing, empty or unreadable.
    ''' </summary>
    Private Const DefaultServerUrl As String = "https://server.example"

    ' 소형 요청(설정·load 등): 접속난 빨리 감지할 짧은 타임아웃
    Private ReadOnly _http As HttpClient = NewClient(6)
    ' 대용량 요청(업로드 등): 충분한 타임아웃
    Private ReadOnly _httpLong As HttpClient = NewClient(120)

    ' 요청/응답: camelCase 매칭을 위해 대소문자 무시
    Private ReadOnly _json As JsonSerializerOptions = NewJsonOptions()

    ' DB마다 다른 서버주소(DbInfo).
    Private _dbInfo As Dictionary(Of String, String) = Nothing


    Public ReadOnly CurriRowCols As String() = {"sun", "de", "so", "cha", "bu", "ju", "hal", "jok", "jun", "haek", "sub2", "je", "k1", "k2", "k3", "kall", "sisu", "py", "bigo", "chang", "site", "site2", "site3", "site4"}
    Public LastCurriShareError As String = ""
    Public LastFormError As String = ""
    Private ReadOnly _fileHttp As HttpClient = NewFileClient()
    Public LastWeeklyUploadError As String = ""
    ''' <summary>
    ''' The AI and doc-style calls copy this into msg when the reply is empty. It is shared module
    ''' state, so two concurrent calls can see each other's value.
    ''' </summary>
    Public LastServerError As String = ""

    ''' <summary>
    ''' Each client gets its own handler and carries X-Edu-Key as a default header, so no request
    ''' built on these clients needs to add the key itself.
    ''' </summary>
    Private Function NewClient(timeoutSec As Integer) As HttpClient
        ' 서버가 HTTP 압축(gzip)으로 응답하므로 자동 해제 설정
        Dim handler As New System.Net.Http.HttpClientHandler() With {
            .AutomaticDecompression = System.Net.DecompressionMethods.GZip Or System.Net.DecompressionMethods.Deflate}
        ' The timeout covers the whole request including reading the body, so with 6 seconds a
        ' slow but live server still counts as failed.
        Dim c As New HttpClient(handler) With {.Timeout = TimeSpan.FromSeconds(timeoutSec)}
        c.DefaultRequestHeaders.Add("X-Edu-Key", EduApiKey)
        Return c
    End Function

    Private Function NewJsonOptions() As JsonSerializerOptions
        Dim o As New JsonSerializerOptions()
        ' This affects reading only. On writing, anonymous-type members keep their declared names,
        ' so `.logTag` is sent as "logTag" and `.[date]` as "date".
        o.PropertyNameCaseInsensitive = True
        ' 프로퍼티가 아닌 필드 매핑이므로 IncludeFields 필수 (없으면 앱에서 필드가 전부 빈 값).
        o.IncludeFields = True
        Return o
    End Function

    ''' <summary>서버 경유 사용 여부. 레지스트리 UseServerApi=0 이면 꺼진다(킬스위치).</summary>
    Public Function UseServerApi() As Boolean
        Try
            Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\EasyEdu\Main")
                If k IsNot Nothing Then
                    Dim v = k.GetValue("UseServerApi")
                    If v IsNot Nothing Then Return v.ToString() <> "0"
                End If
            End Using
        Catch
        End Try
        Return True
    End Function

    ''' <summary>접속 주소 — 레지스트리 ServerUrl 가 있으면 그것(내부 서버), 없으면 본 서버(기본).</summary>
    Private Function BaseUrl() As String
        Try
            Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\EasyEdu\Main")
                If k IsNot Nothing Then
                    Dim v = k.GetValue("ServerUrl")
                    If v IsNot Nothing AndAlso v.ToString() <> "" Then Return v.ToString().TrimEnd("/"c)
                End If
            End Using
        Catch
        End Try
        Return DefaultServerUrl
    End Function

    ''' <summary>접속진단(원격지원용 1차 분류) — true면 서버 도달 가능.</summary>
    Public Function ServerReachable(Optional timeoutSec As Integer = 5) As Boolean
        ' With the kill switch on, this reports unreachable without touching the network.
        If Not UseServerApi() Then Return False
        Try
            ' Task.Run moves the async work to the thread pool before blocking on GetResult.
            ' Blocking directly on a UI thread could deadlock waiting for a continuation. Any
            ' exception, including a timeout, counts as unreachable.
            Return Task.Run(Function() AlReachableAsync(timeoutSec)).GetAwaiter().GetResult()
        Catch
            Return False
        End Try
    End Function

    ''' <summary>접속 진단 리포트(사용자 라벨 + 말줄임 — 한눈에).
    ''' /health(헬스)만으론 부족하여, 실제 작업 경로인 /api/tos/public/goldenbell 공지까지 확인해야 읽기/쓰기가 진짜 안 되는지 판단.
    ''' 진단표는 짧은 값만, 전체는 파일에. 원문은 '받은내용'으로 힌트 표시.
    ''' 반환 = 사용자에게 보여줄 인터넷측 판정.</summary>
    Public Function DiagnoseConnection() As String
        ' The detailed report in sb goes only to the log file. Callers receive just this one-line
        ' hint, which takes one of three texts.
        Dim userHint As String = ""
        Dim sb As New System.Text.StringBuilder()
        Dim viaServer As Boolean = UseServerApi()
        Dim base As String = BaseUrl()

        sb.AppendLine("● 서버경유 : " & If(viaServer, "켜짐(기본)", "꺼짐 — 킬스위치 켜져 있음"))
        sb.AppendLine("● 서버주소 : " & base)
        sb.AppendLine("────────────────────────────")

        Dim sw As Stopwatch = Stopwatch.StartNew()
        Try
            ' [1차] /health — 200이면 '헬스'는 통과(DB 상태는 body에 있음)
            Dim body As String = Nothing
            Dim code As Integer = 0
            ' Stage one passes as soon as this call returns without throwing. The status code and
            ' body are then only reported and inspected, not used to fail the stage.
            Task.Run(Function() AlBodyAsync(base & "/health", Nothing, Nothing, code, body)).GetAwaiter().GetResult()
            sw.Stop()
            ' This is a plain substring test for the compact form `"db":true`. Any other spelling
            ' of the body shows as 응답 이상 and steers the verdict away from the all-good branch.
            Dim dbOk As Boolean = body IsNot Nothing AndAlso body.Contains("""db"":true")
            sb.AppendLine("● 서버연결 : 성공 ✔   (HTTP " & code & ", " & sw.ElapsedMilliseconds & "ms)")
            sb.AppendLine("● 서버 DB  : " & If(dbOk, "정상 ✔", "응답 이상 △"))
            sb.AppendLine("────────────────────────────")

            ' [2차] 실제 작업 경로(공지 load) — 읽기/쓰기 경로 검증
            Dim infoBody As String = Nothing, infoCode As Integer = 0, infoErr As String = Nothing
            ' This inner Try keeps a failing notice request from reaching the outer Catch.
            ' Otherwise it would be reported as a total connection failure rather than a blocked
            ' /api path.
            Try
                Task.Run(Function() AlBodyAsync(base & "/api/tos/public/goldenbell", Nothing, Nothing, infoCode, infoBody)).GetAwaiter().GetResult()
            Catch ex As Exception
                infoErr = RootMsg(ex)
            End Try
            ' 첫 글자가 [ 또는 { 면 OK, 아니면 문제
            Dim flat As String = (If(infoBody, "")).Replace(vbCr, " ").Replace(vbLf, " ").Trim()
            Dim isJson As Boolean = flat.StartsWith("[") OrElse flat.StartsWith("{")
            If infoErr IsNot Nothing Then
                sb.AppendLine("● 공지조회 : 실패 ✘  (" & infoErr & ")")
            ElseIf infoCode = 200 AndAlso isJson Then
                sb.AppendLine("● 공지조회 : 정상 ✔  (HTTP 200, JSON)")
            Else
                sb.AppendLine("● 공지조회 : 이상 △  (HTTP " & infoCode & ", JSON아님)")
                ' Only the first 90 characters of the unexpected reply are kept, which is enough
                ' to recognise a proxy or security-software page.
                sb.AppendLine("   받은내용: " & (If(flat.Length > 90, flat.Substring(0, 90), flat)))
            End If
            sb.AppendLine("────────────────────────────")

            ' 판정
            If dbOk AndAlso infoCode = 200 AndAlso isJson Then
                sb.AppendLine("→ 이 컴퓨터는 웹 저장/읽기가 정상입니다.")
                userHint = "인터넷 연결이 정상입니다."
            ElseIf infoErr IsNot Nothing OrElse Not isJson Then
                ' /api가 막힘: 프록시/VPN/백신 등 보안이 끊거나 본문 변형
                sb.AppendLine("→ /health는 되지만 /api(공지)가 막힙니다.")
                sb.AppendLine("   백신/보안프로그램·공유기·프록시가 가로채는 것. 위 '받은내용'을 본사에 알려주세요.")
                userHint = "인터넷은 되지만 자료를 주고받지 못합니다 — 본사에 알려 주세요."
            Else
                sb.AppendLine("→ 서버 DB 응답 문제. 본사에 문의하세요.")
                userHint = "인터넷은 되지만 자료를 주고받지 못합니다 — 본사에 알려 주세요."
            End If
        Catch ex As Exception
            ' Only a throwing health request (or a failure while building its lines) lands here,
            ' so the second stage never ran.
            sw.Stop()
            sb.AppendLine("● 서버연결 : 실패 ✘   (" & sw.ElapsedMilliseconds & "ms)")
            Dim root As Exception = ex
            ' The loop walks to the innermost exception, because HttpClient wraps the socket or
            ' DNS cause inside outer exceptions.
            Do While root.InnerException IsNot Nothing : root = root.InnerException : Loop
            sb.AppendLine("● 실패이유 : " & root.Message)
            sb.AppendLine("────────────────────────────")
            sb.AppendLine("→ 인터넷 또는 서버(38601)에 접속이 안 됩니다.")
            sb.AppendLine("   웹 저장/읽기(공지·학사·관련영역 등)가 안 될 수 있습니다.")
            sb.AppendLine("   같은 서버의 채팅이 잘 되면 방화벽 문제는 아니며,")
            sb.AppendLine("   인터넷 연결·백신/보안프로그램·프록시를 확인하세요.")
            userHint = "인터넷이 연결되지 않았습니다 — 잠시 뒤 다시 해 주세요."
        End Try

        ' 전체 내용은 파일로
        Try
            ' Writing the log may fail, for example in a read-only install folder. The error is
            ' swallowed so the hint is still returned.
            File.AppendAllText(IO.Path.Combine(Application.StartupPath, "접속진단.log"),
                               "=== " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===" & Environment.NewLine &
                               sb.ToString() & Environment.NewLine, Encoding.UTF8)
        Catch
        End Try
        Return userHint
    End Function

    ' ─────────────────────── 학사력 ───────────────────────
    Public Function SaveHaksa(sido As String, school As String, year As String,
                              items As List(Of Dictionary(Of String, String)),
                              susilsu As String, logTag As String,
                              Optional kind As String = "") As Boolean?
        ' Only a reply with ok true yields True. A missing reply, ok false, a reply without "ok"
        ' (GetProperty throws) or any exception all give Nothing, so this never returns False.
        Try
            ' A null list is sent as an empty item list. A null dictionary or a missing key
            ' becomes an empty string for that field rather than being skipped.
            Dim lst = If(items, New List(Of Dictionary(Of String, String)))
            Dim dtos = lst.Select(Function(m) New With {
                                      .name = If(m IsNot Nothing AndAlso m.ContainsKey("항목명"), m("항목명"), ""),
                                      .[date] = If(m IsNot Nothing AndAlso m.ContainsKey("날짜"), m("날짜"), ""),
                                      .day = If(m IsNot Nothing AndAlso m.ContainsKey("요일"), m("요일"), "")}).ToList()
            ' sido, school and year are sent exactly as given, so a null becomes JSON null.
            ' susilsu and logTag are coerced to "".
            Dim req = New With {.sido = sido, .school = school, .year = year, .susilsu = If(susilsu, ""), .logTag = If(logTag, ""), .items = dtos}
            Dim json = JsonSerializer.Serialize(req, _json)
            ' Only kind exactly "sample" selects the sample endpoint. The default "" and any other
            ' value save to the regular one.
            Dim ep = If(kind = "sample", "/api/haksa/sample/save", "/api/haksa/save")
            Dim body = PostBody(BaseUrl() & ep, json, "application/json", False)
            If body Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(body)
                If doc.RootElement.GetProperty("ok").GetBoolean() Then Return True
            End Using
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>AI 응답 — 성공 시 응답 JSON, 실패 시 Nothing (폴백 유도, msg에 사유).</summary>
    Public Function AiTalk(who As String, talk As String, subjects As IEnumerable(Of String),
                           ByRef msg As String) As String
        ' msg is cleared first so a caller never sees a reason left over from an earlier call.
        msg = ""
        Try
            Dim req = New With {.who = If(who, ""), .talk = If(talk, ""), .subjects = If(subjects, Enumerable.Empty(Of String)()).ToList()}
            Dim body = PostBody(BaseUrl() & "/api/ai/talk", JsonSerializer.Serialize(req, _json),
                                "application/json", False)
            ' The reason includes the last server error and the address in use, so a wrong
            ' ServerUrl is visible to the user.
            If String.IsNullOrEmpty(body) Then msg = "서버 응답 없음(" & LastServerError & " · " & BaseUrl() & ")" : Return Nothing
            Using doc = JsonDocument.Parse(body)
                Dim okEl As JsonElement
                ' The raw body is returned and the caller parses the payload itself. The only
                ' check here is that ok is true.
                If doc.RootElement.TryGetProperty("ok", okEl) AndAlso okEl.GetBoolean() Then Return body
                Dim mEl As JsonElement
                ' Appending "" turns a JSON null msg into an empty string.
                If doc.RootElement.TryGetProperty("msg", mEl) Then msg = (mEl.GetString() & "")
            End Using
            Return Nothing
        Catch ex As Exception
            msg = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>AI 문서 서식 조립 — 채팅을 문서 서식 JSON으로. 실패 시 Nothing(프리셋 폴백).</summary>
    Public Function AiTalkStyle(who As String, talk As String, curJson As String, ByRef msg As String) As String
        msg = ""
        Try
            Dim req = New With {.who = If(who, ""), .talk = If(talk, ""), .cur = If(curJson, "")}
            Dim body = PostBody(BaseUrl() & "/api/ai/talkstyle", JsonSerializer.Serialize(req, _json),
                                "application/json", True)
            ' This uses the same ok/msg handling as AiTalk, but an empty reply's reason omits the
            ' server address.
            If String.IsNullOrEmpty(body) Then msg = "서버 응답 없음(" & LastServerError & ")" : Return Nothing
            Using doc = JsonDocument.Parse(body)
                Dim okEl As JsonElement
                If doc.RootElement.TryGetProperty("ok", okEl) AndAlso okEl.GetBoolean() Then Return body
                Dim mEl As JsonElement
                If doc.RootElement.TryGetProperty("msg", mEl) Then msg = (mEl.GetString() & "")
            End Using
            Return Nothing
        Catch ex As Exception
            msg = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>서식 공유 업로드. True=전달, False=실패(호출부에서 표시).</summary>
    Public Function ShareDocStyle(school As String, name As String, styleJson As String, ByRef msg As String) As Boolean
        ' Unlike the save calls, this returns a plain Boolean. False covers both no reply and a
        ' refusal, and msg tells them apart.
        msg = ""
        Try
            Dim req = New With {.school = If(school, ""), .name = If(name, ""), .style = If(styleJson, "")}
            Dim body = PostBody(BaseUrl() & "/api/docstyle/share", JsonSerializer.Serialize(req, _json),
                                "application/json", False)
            If String.IsNullOrEmpty(body) Then msg = "서버 응답 없음(" & LastServerError & ")" : Return False
            Using doc = JsonDocument.Parse(body)
                Dim okEl As JsonElement
                If doc.RootElement.TryGetProperty("ok", okEl) AndAlso okEl.GetBoolean() Then Return True
                Dim mEl As JsonElement
                If doc.RootElement.TryGetProperty("msg", mEl) Then msg = (mEl.GetString() & "")
            End Using
            Return False
        Catch ex As Exception
            msg = ex.Message
            Return False
        End Try
    End Function

    ''' <summary>공유된 서식 목록. 실패 시 Nothing.</summary>
    Public Function ListDocStyle(ByRef msg As String) As List(Of DocStyleItem)
        ' A Nothing result means failure with msg set. An empty list means the server answered ok
        ' with no items.
        msg = ""
        Try
            Dim body = GetText(BaseUrl() & "/api/docstyle/list")
            If String.IsNullOrEmpty(body) Then msg = "서버 응답 없음(" & LastServerError & ")" : Return Nothing
            Using doc = JsonDocument.Parse(body)
                Dim okEl As JsonElement
                If Not (doc.RootElement.TryGetProperty("ok", okEl) AndAlso okEl.GetBoolean()) Then
                    Dim mEl As JsonElement
                    If doc.RootElement.TryGetProperty("msg", mEl) Then msg = (mEl.GetString() & "")
                    Return Nothing
                End If
                Dim lst As New List(Of DocStyleItem)()
                Dim arr As JsonElement
                ' If "items" is missing or not an array, the result is an empty list, not a
                ' failure.
                If doc.RootElement.TryGetProperty("items", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                    For Each it In arr.EnumerateArray()
                        Dim d As New DocStyleItem()
                        Dim e As JsonElement
                        ' Every field is optional and keeps its default when absent. A non-integer
                        ' num makes GetInt64 throw, which sends the whole call to the Catch and
                        ' returns Nothing.
                        If it.TryGetProperty("num", e) Then d.Num = e.GetInt64()
                        If it.TryGetProperty("school", e) Then d.School = (e.GetString() & "")
                        If it.TryGetProperty("name", e) Then d.Name = (e.GetString() & "")
                        If it.TryGetProperty("style", e) Then d.Style = (e.GetString() & "")
                        If it.TryGetProperty("date", e) Then d.Date = (e.GetString() & "")
                        lst.Add(d)
                    Next
                End If
                Return lst
            End Using
        Catch ex As Exception
            msg = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>AI 초안 생성. 성공 시 JSON, 실패 시 Nothing.</summary>
    Public Function AiTalk207(who As String, talk As String, context As String, ByRef msg As String) As String
        msg = ""
        Try
            Dim req = New With {.who = If(who, ""), .talk = If(talk, ""), .context = If(context, "")}
            Dim body = PostBody(BaseUrl() & "/api/ai/talk207", JsonSerializer.Serialize(req, _json),
                                "application/json", True)
            ' Mirrors AiTalk: the body is returned only when ok is true, otherwise Nothing with
            ' the server's msg.
            If String.IsNullOrEmpty(body) Then msg = "서버 응답 없음(" & LastServerError & ")" : Return Nothing
            Using doc = JsonDocument.Parse(body)
                Dim okEl As JsonElement
                If doc.RootElement.TryGetProperty("ok", okEl) AndAlso okEl.GetBoolean() Then Return body
                Dim mEl As JsonElement
                If doc.RootElement.TryGetProperty("msg", mEl) Then msg = (mEl.GetString() & "")
            End Using
            Return Nothing
        Catch ex As Exception
            msg = ex.Message
            Return Nothing
        End Try
    End Function

    ' ─────────────────────── 휴일 ───────────────────────
    Public Function SaveGong(sido As String, school As String, year As String,
                             items As List(Of Dictionary(Of String, String)),
                             logTag As String, Optional kind As String = "") As Boolean?
        ' This mirrors SaveHaksa but reads the holiday-name and remark keys and sends no susilsu.
        ' A missing key is sent as "".
        Try
            Dim lst = If(items, New List(Of Dictionary(Of String, String)))
            Dim dtos = lst.Select(Function(m) New With {
                                      .name = If(m IsNot Nothing AndAlso m.ContainsKey("휴일명"), m("휴일명"), ""),
                                      .[date] = If(m IsNot Nothing AndAlso m.ContainsKey("날짜"), m("날짜"), ""),
                                      .day = If(m IsNot Nothing AndAlso m.ContainsKey("요일"), m("요일"), ""),
                                      .bigo = If(m IsNot Nothing AndAlso m.ContainsKey("비고"), m("비고"), "")}).ToList()
            Dim req = New With {.sido = sido, .school = school, .year = year, .logTag = If(logTag, ""), .items = dtos}
            Dim ep = If(kind = "sample", "/api/gong/sample/save", "/api/gong/save")
            Dim body = PostBody(BaseUrl() & ep, JsonSerializer.Serialize(req, _json), "application/json", False)
            ' Unlike SaveHaksa, the ok check is done by ParseOk, and its result is returned as is.
            Return ParseOk(body)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Only the year and date/name pairs are sent, with no region or school, so these defaults are
    ''' keyed by year alone.
    ''' </summary>
    Public Function SaveDefaultGong(year As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            Dim lst = If(items, New List(Of Dictionary(Of String, String)))
            Dim dtos = lst.Select(Function(m) New With {
                                      .[date] = If(m IsNot Nothing AndAlso m.ContainsKey("날짜"), m("날짜"), ""),
                                      .name = If(m IsNot Nothing AndAlso m.ContainsKey("휴일명"), m("휴일명"), "")}).ToList()
            Dim req = New With {.year = year, .items = dtos}
            Dim body = PostBody(BaseUrl() & "/api/gong/default/save", JsonSerializer.Serialize(req, _json), "application/json", False)
            Return ParseOk(body)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' The returned dictionaries use the same 날짜 and 휴일명 keys that SaveDefaultGong reads, so a
    ''' loaded list can be saved back unchanged.
    ''' </summary>
    Public Function LoadDefaultGong(year As String) As List(Of Dictionary(Of String, String))
        Try
            ' The year is URL-escaped, and a null year is sent as an empty "year=" parameter.
            Dim body = GetText(BaseUrl() & "/api/gong/default?year=" & Uri.EscapeDataString(If(year, "")))
            ' Nothing means no reply. An empty list means the server returned an empty array.
            If body Is Nothing Then Return Nothing
            Dim lst As New List(Of Dictionary(Of String, String))
            Using doc = JsonDocument.Parse(body)
                ' The reply must be a top-level array whose elements all have "date" and "name".
                ' One bad element throws and the whole result becomes Nothing.
                For Each it In doc.RootElement.EnumerateArray()
                    Dim m As New Dictionary(Of String, String)()
                    m("날짜") = it.GetProperty("date").GetString()
                    m("휴일명") = it.GetProperty("name").GetString()
                    lst.Add(m)
                Next
            End Using
            Return lst
        Catch
            Return Nothing
        End Try
    End Function

    ' ─────────────────────── 학교시수 ───────────────────────
    Public Function SaveSisu(sido As String, school As String, year As String,
                             x1 As String, x2 As String, x3 As String) As Boolean?
        Try
            Dim req = New With {.sido = sido, .school = school, .year = year, .x1 = If(x1, ""), .x2 = If(x2, ""), .x3 = If(x3, "")}
            Dim body = PostBody(BaseUrl() & "/api/sisu/save", JsonSerializer.Serialize(req, _json), "application/json", False)
            Return ParseOk(body)
        Catch
            Return Nothing
        End Try
    End Function

    Public Function LoadSisu(sido As String, school As String, year As String) As Tuple(Of String, String, String)
        Try
            ' Loading also uses POST. The school goes through 학교이름 before sending, while SaveSisu
            ' sends school as given.
            Dim req = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim body = PostBody(BaseUrl() & "/api/sisu/load", JsonSerializer.Serialize(req, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(body)
                ' found false returns the same Nothing as a network or parse failure, so callers
                ' cannot tell "no data" from "no server".
                If Not doc.RootElement.GetProperty("found").GetBoolean() Then Return Nothing
                ' The tuple keeps the order x1, x2, x3, matching the arguments of SaveSisu.
                Return Tuple.Create(doc.RootElement.GetProperty("x1").GetString(),
                                    doc.RootElement.GetProperty("x2").GetString(),
                                    doc.RootElement.GetProperty("x3").GetString())
            End Using
        Catch
            Return Nothing
        End Try
    End Function

End Module
End Namespace
