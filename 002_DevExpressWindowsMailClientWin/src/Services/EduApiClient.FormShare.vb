' Wraps the server's JSON endpoints as blocking calls for four jobs: sharing forms, reading and
' storing example sentences (예문), moving DB files, and uploading weekly or output pages. Most
' methods build an anonymous object, serialize it with the shared _json options, POST it through
' PostBody to BaseUrl() plus a path, and read the reply with JsonDocument. Failures come back as
' Nothing or False instead of exceptions, and some methods leave a message in LastFormError,
' LastWeeklyUploadError or LastServerError. Async HTTP work runs inside Task.Run and is awaited
' with GetAwaiter().GetResult(). Large transfers take two steps: the server first hands out a URL,
' then the bytes are PUT to it or fetched from it directly with a long-timeout client.
Imports System.Net.Http
Imports System.Net.Http.Headers
Imports System.Text
Imports System.IO
Imports System.Text.Json
Imports Microsoft.Win32

Namespace Services
    Partial Public Module EduApiClient

        '''폼을 서버에 공유 저장. 성공 시 id(없으면 0), 실패 Nothing(사유는 LastFormError).
        Public Function FormShareSave(name As String, desc As String, kind As String,
                                      model As String) As Integer?
            ' Every failure inside this block ends as Nothing with the exception text in
            ' LastFormError. That includes unparsable JSON and a reply that lacks "ok".
            Try
                ' Cleared first so that a successful save never leaves an old failure message
                ' behind.
                LastFormError = ""
                ' A Nothing argument becomes an empty string. The exception is kind, which falls
                ' back to "자유"; an empty kind string is sent unchanged. The sido, school and user
                ' fields tag the upload with the current login from ChatWebApi.
                Dim body = New With {.name = If(name, ""), .desc = If(desc, ""),
                                     .kind = If(kind, "자유"), .model = If(model, ""),
                                     .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName(),
                                     .user = ChatWebApi.MyLoginId()}
                Dim resp = PostBody(BaseUrl() & "/api/form/share",
                                    JsonSerializer.Serialize(body, _json), "application/json", False)
                ' In a single-line If, every statement after the colon is part of the If, so the
                ' message is set and Nothing is returned only when there is no reply. The message
                ' includes the base URL so the user can see which server was tried.
                If resp Is Nothing Then LastFormError = "서버가 응답하지 않습니다(" & BaseUrl() & ")" : Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    ' GetProperty throws if "ok" is absent. The Catch below turns that into
                    ' Nothing and puts the exception message in LastFormError.
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                        Dim mEl As JsonElement = Nothing
                        ' The server's "msg" is used when present. A non-string "msg" makes
                        ' GetString throw, and the Catch handles it.
                        LastFormError = If(doc.RootElement.TryGetProperty("msg", mEl), mEl.GetString(), "서버가 거절했습니다")
                        Return Nothing
                    End If
                    Dim idEl As JsonElement = Nothing
                    ' A numeric id that does not fit Int32 or has a fraction makes GetInt32 throw,
                    ' so the save is reported as failed even though the server answered ok.
                    If doc.RootElement.TryGetProperty("id", idEl) AndAlso idEl.ValueKind = JsonValueKind.Number Then
                        Return idEl.GetInt32()
                    End If
                    ' 0 means the server accepted the form but sent no numeric id. Callers must
                    ' treat it as success, which is distinct from Nothing.
                    Return 0
                End Using
            Catch ex As Exception
                LastFormError = ex.Message
                Return Nothing
            End Try
        End Function
        '''공유 폼 목록 — UI 행 1개에 대응 (꺼내기·삭제에 id 필요). down=다운로드 수.
        ''' <param name="mineOnly">True 이면 이 교육지원청+학교+사용자의 폼만.</param>
        Public Function FormShareList(Optional kind As String = "", Optional mineOnly As Boolean = False) As DataTable
            ' Unlike FormShareSave, failures here leave no message. Every error simply returns
            ' Nothing.
            Try
                ' With mineOnly False, sido, school and user go out as empty strings. With True
                ' they carry the current login's values. A Nothing kind becomes "".
                Dim body = New With {.kind = If(kind, ""),
                                     .sido = If(mineOnly, ChatWebApi.MySido(), ""),
                                     .school = If(mineOnly, ChatWebApi.MySchoolName(), ""),
                                     .user = If(mineOnly, ChatWebApi.MyLoginId(), "")}
                Dim resp = PostBody(BaseUrl() & "/api/form/list", JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing

                ' The column order is id, name, desc, kind, sido, school, user, time, down.
                ' Rows.Add below passes its values positionally in exactly this order, so the two
                ' must change together.
                Dim dt As New DataTable
                dt.Columns.Add("id", GetType(Long))
                For Each f In {"name", "desc", "kind", "sido", "school", "user", "time"}
                    dt.Columns.Add(f, GetType(String))
                Next
                dt.Columns.Add("down", GetType(Long))
                Using doc = JsonDocument.Parse(resp)
                    ' A refused request gives Nothing, not an empty table. An empty "items" array
                    ' gives a table with zero rows, so callers can tell failure apart from an
                    ' empty list.
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                    For Each el In doc.RootElement.GetProperty("items").EnumerateArray()
                        ' e is reused for both lookups. A missing or non-numeric "id" or "down"
                        ' leaves that column at 0 instead of failing the whole list.
                        Dim fid As Long = 0, dwn As Long = 0, e As JsonElement = Nothing
                        If el.TryGetProperty("id", e) AndAlso e.ValueKind = JsonValueKind.Number Then fid = e.GetInt64()
                        If el.TryGetProperty("down", e) AndAlso e.ValueKind = JsonValueKind.Number Then dwn = e.GetInt64()
                        dt.Rows.Add(fid, GetStr(el, "name"), GetStr(el, "desc"),
                                    GetStr(el, "kind"), GetStr(el, "sido"), GetStr(el, "school"),
                                    GetStr(el, "user"), GetStr(el, "time"), dwn)
                    Next
                End Using
                Return dt
            Catch
                Return Nothing
            End Try
        End Function

        '''서버에서 id 로 폼 1개를 받아오기(다운로드 시 사용). 성공 시 (model, name) 반환.
        Public Function FormShareGet(id As Integer) As Tuple(Of String, String)
            Try
                ' Only the id is meaningful. sido and school are sent empty, whereas
                ' FormShareDelete sends the caller's values.
                Dim body = New With {.id = id, .sido = "", .school = ""}
                Dim resp = PostBody(BaseUrl() & "/api/form/get", JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                    ' Item1 is the model text and Item2 is the form name.
                    Return Tuple.Create(GetStr(doc.RootElement, "model"),
                                        GetStr(doc.RootElement, "name"))
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        '''폼 1개 삭제. 서버의 ok 값을 반환, 실패 Nothing.
        Public Function FormShareDelete(id As Integer) As Boolean?
            Try
                ' The caller's sido and school go along with the id. The login id is not sent.
                Dim body = New With {.id = id, .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName()}
                Dim resp = PostBody(BaseUrl() & "/api/form/delete", JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    ' Three outcomes: True when deleted, False when the server answered with ok
                    ' false, and Nothing when there was no reply or an exception.
                    Return doc.RootElement.GetProperty("ok").GetBoolean()
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        '''관리자용 POST 를 동기로 보내 응답 문자열을 반환. 실패 시 Nothing.
        Private Function PostBodyAdmin(url As String, body As String) As String
            Try
                Dim resp As String = Nothing
                ' The await runs on a pool thread via Task.Run, so blocking on GetResult does not
                ' wait on the caller's synchronization context. resp is captured and filled in by
                ' the lambda before the task completes.
                Dim ok As Boolean = Task.Run(Async Function() As Task(Of Boolean)
                                                 resp = Await PostBodyAdminAsync(url, body)
                                                 Return True
                                             End Function).GetAwaiter().GetResult()
                If Not ok Then Return Nothing
                Return resp
            Catch
                Return Nothing
            End Try
        End Function

        '''레지스트리 값 YemunUseServer=0 이면 서버 사용을 끔; 다른 값/미설정은 켬(기본 ON).
        Public Function UseYemunServer() As Boolean
            ' Any registry error is swallowed here and falls through to the default of True.
            Try
                Using k = Registry.CurrentUser.OpenSubKey(AppSettings.RegRoot)
                    If k IsNot Nothing Then
                        Dim v = k.GetValue("YemunUseServer")
                        ' The value is compared as text, so a DWORD 0 and a string "0" both turn
                        ' the server off. Anything else, such as 1 or "off", keeps it on.
                        If v IsNot Nothing Then Return v.ToString() <> "0"
                    End If
                End Using
            Catch
            End Try
            ' Reached when the key or value is missing or unreadable, so the server is used by
            ' default.
            Return True
        End Function

        '''분류/학기/주/월로 예문 조회. 반환 List 예문항목(본문+ID); 실패 Nothing.
        Public Function YemunQuery(category As String, hakki As String,
                                   ju As Integer, wol As Integer) As List(Of GajeongYemunWebApi.예문항목)
            Try
                ' Numbers go out as strings. ju 3 becomes "3". wol 5 becomes "5월", while a wol of
                ' 0 or below becomes "", which leaves the month out.
                Dim body = New With {.category = If(category, ""),
                                     .hakki = If(hakki, ""), .ju = ju.ToString(),
                                     .wol = If(wol > 0, wol & "월", "")}
                ' PostBody's result goes straight to ParseYemunList, which returns Nothing itself
                ' when there is no reply.
                Return ParseYemunList(PostBody(BaseUrl() & "/api/yemun/query",
                                    JsonSerializer.Serialize(body, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function
        '''서버가 보유한 예문 전량을 반환. 실패 Nothing.
        Public Function YemunPool() As List(Of GajeongYemunWebApi.예문항목)
            Try
                ' The request body is an empty JSON object, so the server returns its whole pool.
                Return ParseYemunList(PostBody(BaseUrl() & "/api/yemun/pool", "{}", "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function
        '''연도/학기/주 단위 예문 조회. 실패 Nothing.
        Public Function YemunYear(year As Integer, hakki As String, ju As Integer) As List(Of GajeongYemunWebApi.예문항목)
            Try
                ' year and ju are serialized as strings, the same as in YemunQuery.
                Dim body = New With {.year = year.ToString(), .hakki = If(hakki, ""),
                                     .ju = ju.ToString()}
                Return ParseYemunList(PostBody(BaseUrl() & "/api/yemun/year",
                                               JsonSerializer.Serialize(body, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function

        '''예문 본문들을 한 번에 저장. True/실패-Nothing.
        Public Function YemunSave(category As String, hakki As String,
                                  ju As Integer, wol As Integer,
                                  texts As List(Of String)) As Boolean?
            Try
                ' A Nothing texts becomes an empty list and is serialized as [], so the body
                ' always has a texts array.
                Dim body = New With {.category = If(category, ""),
                                     .hakki = If(hakki, ""), .ju = ju.ToString(),
                                     .wol = If(wol > 0, wol & "월", ""),
                                     .texts = If(texts, New List(Of String))}
                ' ParseOk returns True or Nothing and never False. Callers can therefore only
                ' check for True.
                Return ParseOk(PostBody(BaseUrl() & "/api/yemun/save",
                                        JsonSerializer.Serialize(body, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function
        '''삭제: 지정 예문 제거. True/실패-Nothing.
        Public Function YemunDelete(hakki As String, ju As Integer, _
                                    id As String) As Boolean?
            Try
                ' The id is a string key, unlike the integer ids of shared forms. Nothing becomes
                ' "".
                Dim body = New With {.hakki = If(hakki, ""), .ju = ju.ToString(),
                                     .id = If(id, "")}
                Return ParseOk(PostBody(BaseUrl() & "/api/yemun/delete",
                                        JsonSerializer.Serialize(body, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Reads example sentences stored per school, keyed by year, sido, school, semester and
        ''' week. Every value goes out as a string, and the reply is parsed as a [{text,id}] array.
        ''' </summary>
        Public Function YemunSchoolQuery(year As Integer, sido As String,
                                         school As String, hakki As String,
                                         ju As Integer) As List(Of GajeongYemunWebApi.예문항목)
            Try
                Dim body = New With {.year = year.ToString(), .sido = If(sido, ""),
                                     .school = If(school, ""), .hakki = If(hakki, ""),
                                     .ju = ju.ToString()}
                Return ParseYemunList(PostBody(BaseUrl() & "/api/yemun/school/query",
                                               JsonSerializer.Serialize(body, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Like YemunSave but scoped to a school and year, with an added ban field. A Nothing texts
        ''' goes out as [].
        ''' </summary>
        Public Function YemunSchoolSave(year As Integer, sido As String,
                                        school As String, hakki As String,
                                        ju As Integer, ban As String,
                                        texts As List(Of String)) As Boolean?
            Try
                Dim body = New With {.year = year.ToString(), .sido = If(sido, ""),
                                     .school = If(school, ""), .hakki = If(hakki, ""),
                                     .ju = ju.ToString(), .ban = If(ban, ""),
                                     .texts = If(texts, New List(Of String))}
                Return ParseOk(PostBody(BaseUrl() & "/api/yemun/school/save",
                                        JsonSerializer.Serialize(body, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Deletes a school-scoped sentence by year and string id only. sido and school are not
        ''' sent.
        ''' </summary>
        Public Function YemunSchoolDelete(year As Integer, id As String) As Boolean?
            Try
                Dim body = New With {.year = year.ToString(), .id = If(id, "")}
                Return ParseOk(PostBody(BaseUrl() & "/api/yemun/school/delete",
                                        JsonSerializer.Serialize(body, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function

        '''[{text,id},...] 문자열을 예문항목 목록으로 파싱; 실패 Nothing.
        Private Function ParseYemunList(resp As String) As List(Of GajeongYemunWebApi.예문항목)
            ' Checked before the Try, so a missing reply returns Nothing without parsing.
            If resp Is Nothing Then Return Nothing
            Try
                Dim list As New List(Of GajeongYemunWebApi.예문항목)
                Using doc = JsonDocument.Parse(resp)
                    ' The root must be a JSON array. An object root such as an error reply makes
                    ' EnumerateArray throw, which gives Nothing. An empty array gives an empty
                    ' list.
                    For Each el In doc.RootElement.EnumerateArray()
                        list.Add(New GajeongYemunWebApi.예문항목 With {
                            .본문 = GetStr(el, "text"),
                            .ID = GetStr(el, "id")})
                    Next
                End Using
                Return list
            Catch
                Return Nothing
            End Try
        End Function

        '''Generous client for large DB file transfers. 15 min covers slow lines
        '''without letting a dead socket hang the UI forever.
        Private Function NewFileClient() As HttpClient
            ' A new client is created for each transfer and disposed by the caller's Using. The
            ' timeout of 900 seconds is 15 minutes per request.
            Dim c As New HttpClient()
            c.Timeout = TimeSpan.FromSeconds(900)
            Return c
        End Function

        '''DB 파일 업로드: (1) 서버에 업로드 URL 을 요청; (2) 파일 바이트를 그 URL 로 직접 PUT
        '''(progress(sent,total) 로 진행 상황 보고); (3) 서버에 크기와 함께 확정 기록 요청.
        '''성공 True, 파일 없음/실패/오류 Nothing.
        Public Function UploadDbFile(sido As String, school As String, key As String,
                                     localPath As String, year As String,
                                     Optional progress As Action(Of Long, Long) = Nothing) As Boolean?
            Try
                ' A missing local file returns Nothing before any server request is made.
                If Not File.Exists(localPath) Then Return Nothing
                Dim rawSize As Long, uploadUrl As String = Nothing
                ' sido and school are sent as given, without null coalescing; only year and key
                ' are defaulted to "".
                Dim body = New With {.sido = sido, .school = school, .year = If(year, ""), .key = If(key, "")}
                Dim resp = PostBody(BaseUrl() & "/api/db/upload-url", JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                    ' This URL from step 1 is the target of the direct PUT. Without an "ok" true
                    ' reply, nothing is uploaded.
                    uploadUrl = doc.RootElement.GetProperty("url").GetString()
                End Using
                ' The size is read once here and used twice: as the progress total and as the size
                ' recorded in the commit.
                rawSize = New FileInfo(localPath).Length
                Dim putOk = Task.Run(Async Function() As Task(Of Boolean)
                                         Using client = NewFileClient()
                                             ' FileShare.Read lets other readers open the file
                                             ' during the upload but blocks writers, so the bytes
                                             ' sent match rawSize. The buffer is 64 KB and isAsync
                                             ' is False.
                                             Using fs = New FileStream(localPath, FileMode.Open, FileAccess.Read,
                                                                       FileShare.Read, 65536, False)
                                                 Dim putUrl As New Uri(uploadUrl)
                                                 ' A local copy of the optional callback for the
                                                 ' lambda to capture.
                                                 Dim prog = progress
                                                 Dim content As HttpContent
                                                 If prog IsNot Nothing Then
                                                     Dim total = rawSize
                                                     ' The reported total is replaced with rawSize when
                                                     ' rawSize is positive. For a 0-byte file, the tot
                                                     ' value passed by the content is forwarded instead.
                                                     content = New ProgressStreamContent(fs, total,
                                                         Sub(sent, tot) prog(sent, If(total > 0, total, tot)))
                                                 Else
                                                     content = New StreamContent(fs)
                                                 End If
                                                 ' Disposing the content here also disposes the
                                                 ' StreamContent and its FileStream after the PUT
                                                 ' completes.
                                                 Using content
                                                     content.Headers.ContentType =
                                                         New MediaTypeHeaderValue("application/octet-stream")
                                                     Dim response = Await client.PutAsync(putUrl, content)
                                                     Return response.IsSuccessStatusCode
                                                 End Using
                                             End Using
                                         End Using
                                     End Function).GetAwaiter().GetResult()
                If Not putOk Then Return Nothing       ' bytes failed to land
                ' Step 3 runs only after the PUT succeeded. It repeats the step 1 fields and adds
                ' the byte count, so the server records the finished file.
                Dim commitBody = New With {.sido = sido, .school = school, .year = If(year, ""), .key = If(key, ""), .size = rawSize}
                Return ParseOk(PostBody(BaseUrl() & "/api/db/commit", JsonSerializer.Serialize(commitBody, _json), "application/json", False))
            Catch
                Return Nothing
            End Try
        End Function

        '''AI 맞춤 요청 본문(JSON)을 서버로 보내 응답 문자열을 그대로 반환.
        Public Function AiFitSolve(bodyJson As String) As String
            ' There is no Try here, so any exception PostBody throws reaches the caller. The reply
            ' string is returned without parsing.
            Return PostBody(BaseUrl() & "/api/aifit/solve", bodyJson, "application/json", True)
        End Function

        ''' <summary>
        ''' Returns (putUrl, pageUrl) for one weekly page: the page is PUT straight to putUrl,
        ''' pageUrl is the link handed out. Nothing on failure (caller skips the link).
        ''' </summary>
        Public Function GetWeeklyPageUrls(sido As String, school As String, year As String,
                                          hak As Integer, ban As Integer, week As Integer) As Tuple(Of String, String)
            Try
                ' Only sido and year are coalesced to "". hak, ban and week are sent as JSON
                ' numbers.
                Dim body = New With {.sido = If(sido, ""), .school = school, .year = If(year, ""),
                                     .hak = hak, .ban = ban, .week = week}
                Dim resp = PostBody(BaseUrl() & "/api/weekly/upload-url",
                                    JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                    ' A missing "puturl" or "url" throws, and the Catch turns it into Nothing.
                    Dim putUrl = doc.RootElement.GetProperty("puturl").GetString()
                    Dim pageUrl = doc.RootElement.GetProperty("url").GetString()
                    Return Tuple.Create(putUrl, pageUrl)
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>Same split upload as GetWeeklyPageUrls, for one class's output page of a
        ''' document (doc0). Returns (putUrl, pageUrl); Nothing on failure.</summary>
        Public Function GetOutputPageUrls(sido As String, school As String, year As String,
                                          doc0 As String, hak As Integer, ban As Integer) As Tuple(Of String, String)
            Try
                ' Same request shape as GetWeeklyPageUrls, with doc0 in place of week. doc0
                ' Nothing becomes "".
                Dim body = New With {.sido = If(sido, ""), .school = school, .year = If(year, ""),
                                     .doc0 = If(doc0, ""), .hak = hak, .ban = ban}
                Dim resp = PostBody(BaseUrl() & "/api/output/upload-url",
                                    JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                    Dim putUrl = doc.RootElement.GetProperty("puturl").GetString()
                    Dim pageUrl = doc.RootElement.GetProperty("url").GetString()
                    Return Tuple.Create(putUrl, pageUrl)
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Tries the PUT up to twice, with a 700 ms pause between attempts and a 180 second timeout
        ''' on each. A non-success status on both attempts returns False without logging or setting
        ''' LastWeeklyUploadError; only exceptions are recorded.
        ''' </summary>
        Public Function UploadWeeklyHtml(putUrl As String, html As String) As Boolean
            For attempt = 1 To 2
                Try
                    ' The lambda's result type is inferred as Boolean from its Return. A new
                    ' HttpClient is created and disposed on every attempt.
                    Dim ok As Boolean = Task.Run(Async Function()
                                                     Using client As New HttpClient
                                                         client.Timeout = TimeSpan.FromSeconds(180)
                                                         Dim response = Await client.PutAsync(putUrl,
                                                              New StringContent(html, Encoding.UTF8, "text/html"))
                                                         Return response.IsSuccessStatusCode
                                                     End Using
                                                 End Function).GetAwaiter().GetResult()
                    ' Both statements after the colon belong to the If: the error text is cleared
                    ' and True is returned only on success.
                    If ok Then LastWeeklyUploadError = "" : Return True
                Catch ex As Exception
                    ' Exception (browser/socket/timeout) is treated like a failed PUT: retry, then False.
                    LastWeeklyUploadError = ex.GetType().Name & ": " & ex.Message
                    ' One log line holds the attempt number, the exception type and message, any
                    ' inner message, the HTML length (0 when html is Nothing) and the target URL.
                    WeeklyUploadLog("[" & attempt & "차] PUT 예외: " & ex.GetType().Name & " / " & ex.Message & If(ex.InnerException IsNot Nothing, " / inner=" & ex.InnerException.Message, "") & " len=" & (If(html, "").Length) & " url=" & putUrl)
                End Try
                ' The pause happens only after the first attempt, so a final failure returns
                ' without waiting.
                If attempt = 1 Then Threading.Thread.Sleep(700)
            Next
            ' Reached after two failed attempts, whether by status or by exception.
            Return False
        End Function

        ''' <summary>One append-mode line per logged weekly PUT problem in weeklyupload.log
        ''' next to the program. Best-effort; never throws.</summary>
        Private Sub WeeklyUploadLog(msg As String)
            Try
                ' Written to the application's startup folder. The timestamp has month, day and
                ' time but no year. Any I/O error is ignored so that logging never breaks the
                ' upload path.
                IO.File.AppendAllText(IO.Path.Combine(Application.StartupPath, "weeklyupload.log"),
                                      DateTime.Now.ToString("MM-dd HH:mm:ss") & "  " & msg & Environment.NewLine)
            Catch
            End Try
        End Sub

        '''업로드된 DB 1개의 서버 측 정보 (time, size, url) 를 튜플로 반환.
        '''DB 가 존재하지 않거나 실패하면 Nothing.
        Public Function GetDbInfo(sido As String, school As String, key As String, year As String) _
            As Tuple(Of String, Long, String)
            ' Failures, including missing fields, give Nothing. Callers cannot tell "not uploaded"
            ' apart from an error.
            Try
                Dim body = New With {.sido = sido, .school = school, .year = If(year, ""), .key = If(key, "")}
                Dim resp = PostBody(BaseUrl() & "/api/db/info", JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    ' This endpoint answers with "exists" rather than "ok". When it is false,
                    ' Nothing is returned.
                    If Not doc.RootElement.GetProperty("exists").GetBoolean() Then Return Nothing
                    ' The tuple is (time, size, url). "size" is read strictly, so a missing or
                    ' non-integer size makes the whole call return Nothing.
                    Return Tuple.Create(GetStr(doc.RootElement, "time"), _
                                        doc.RootElement.GetProperty("size").GetInt64(), _
                                        GetStr(doc.RootElement, "url"))
                End Using
            Catch
                Return Nothing
            End Try
        End Function
        ' (slot, size, time) for every uploaded slot whose key starts with keyPrefix. 실패 Nothing.
        Public Function ListDbSlots(sido As String, school As String, year As String,
                                    keyPrefix As String) As DataTable
            Try
                ' The prefix is sent under the "key" field, the same name the single-DB calls use.
                Dim body = New With {.sido = sido, .school = school, .year = If(year, ""), .key = If(keyPrefix, "")}
                Dim resp = PostBody(BaseUrl() & "/api/db/listslots",
                                    JsonSerializer.Serialize(body, _json), "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                    Dim dt As New DataTable()
                    dt.Columns.Add("slot", GetType(String))
                    dt.Columns.Add("size", GetType(Long))
                    dt.Columns.Add("time", GetType(String))
                    For Each el In doc.RootElement.GetProperty("items").EnumerateArray()
                        Dim r = dt.NewRow()
                        r("slot") = GetStr(el, "slot")
                        ' Unlike slot and time, size is read strictly. A missing or non-integer
                        ' value on any item discards the whole table.
                        r("size") = el.GetProperty("size").GetInt64()
                        r("time") = GetStr(el, "time")
                        dt.Rows.Add(r)
                    Next
                    ' An empty "items" array returns a table with no rows, which is different from
                    ' Nothing on failure.
                    Return dt
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        '''url 의 파일을 destPath 로 내려받는다. progress(받은 바이트, 전체 바이트 또는 -1).
        '''성공 True, 실패 False.
        Public Function DownloadDbFile(url As String, destPath As String,
                                       Optional progress As Action(Of Long, Long) = Nothing) As Boolean
            Try
                Return Task.Run(Async Function() As Task(Of Boolean)
                                    Using client = NewFileClient()
                                        ' ResponseHeadersRead returns once the headers arrive, so
                                        ' the body is streamed to disk in chunks instead of being
                                        ' buffered whole in memory. This is what allows progress
                                        ' reporting on large files.
                                        Using response = Await client.GetAsync(url, HttpCompletionOption.ResponseHeadersRead)
                                            If Not response.IsSuccessStatusCode Then Return False
                                            ' When the server sends no Content-Length, total is -1
                                            ' and progress receives -1 as the total.
                                            Dim total As Long = If(response.Content.Headers.ContentLength, -1L)
                                            Using src = Await response.Content.ReadAsStreamAsync()
                                                ' FileMode.Create overwrites an existing file at
                                                ' destPath. FileShare.None keeps other handles out
                                                ' while writing, and isAsync True matches the
                                                ' awaited writes.
                                                Using dst = New FileStream(destPath, FileMode.Create, FileAccess.Write,
                                                                           FileShare.None, 65536, True)
                                                    ' An upper bound of 65535 gives a 65536-byte buffer,
                                                    ' the same chunk size used for upload streams.
                                                    Dim buffer(65535) As Byte
                                                    Dim received As Long = 0
                                                    Do
                                                        ' A read of 0 bytes marks the end of the stream.
                                                        Dim n = Await src.ReadAsync(buffer, 0, buffer.Length)
                                                        If n <= 0 Then Exit Do
                                                        Await dst.WriteAsync(buffer, 0, n)
                                                        received += n
                                                        ' Called after each chunk on a thread-pool thread,
                                                        ' not the UI thread. A callback that touches
                                                        ' controls has to marshal back itself.
                                                        If progress IsNot Nothing Then progress(received, total)
                                                    Loop
                                                End Using
                                            End Using
                                        End Using
                                    End Using
                                    Return True
                                End Function).GetAwaiter().GetResult()
            Catch
                Return False
            End Try
        End Function

        '''{ok:boolean} 파싱; ok 가 True 이면 True, 그 밖의 경우/실패는 Nothing.
        Private Function ParseOk(resp As String) As Boolean?
            If resp Is Nothing Then Return Nothing
            Try
                Using doc = JsonDocument.Parse(resp)
                    ' Only an explicit true returns True. A false or missing "ok", non-boolean
                    ' "ok", or bad JSON all fall through to Nothing.
                    If doc.RootElement.GetProperty("ok").GetBoolean() Then Return True
                End Using
            Catch
            End Try
            Return Nothing
        End Function

        ''' <summary>
        ''' Sets LastServerError on every call: empty on success, or a message on failure. Only
        ''' status 200 counts as success, so a 204 reply returns Nothing with "서버 응답 HTTP 204".
        ''' </summary>
        Private Function GetText(url As String) As String
            Try
                Dim content As String = Nothing
                Dim http As Integer = 0
                Dim ok As Boolean = Task.Run(Async Function() As Task(Of Boolean)
                                                 Dim r = Await GetTextAsync(url)
                                                 ' The content and status are copied out of the
                                                 ' GetTextAsync result inside the lambda so they can
                                                 ' be read after GetResult returns.
                                                 content = r.Content : http = r.Status
                                                 Return http = 200
                                             End Function).GetAwaiter().GetResult()
                If Not ok Then
                    LastServerError = "서버 응답 HTTP " & http
                    Return Nothing
                End If
                LastServerError = ""
                Return content
            Catch ex As Exception
                ' An exception stores its innermost message, which is usually more specific than a
                ' wrapper's text.
                LastServerError = RootMsg(ex)
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Follows InnerException to the end of the chain. For an exception wrapping another that
        ''' wraps a third, the third's message is returned.
        ''' </summary>
        Private Function RootMsg(ex As Exception) As String
            Dim c = ex
            Do While c.InnerException IsNot Nothing : c = c.InnerException : Loop
            Return c.Message
        End Function

    End Module
End Namespace
