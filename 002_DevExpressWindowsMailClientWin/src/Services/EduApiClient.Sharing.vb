' Wraps the server's JSON endpoints for share-audit records, the 구름 teacher roster, 간지 (kkan)
' data, diagnostic counts, teacher and weekly saves, 간 file sharing, timetables and 시수 lists. Each
' public function builds an anonymous object from its arguments, serializes it with the shared
' _json options and sends it to a path under BaseUrl(). Most calls use PostBody; GumMasterSave
' uses PostBodyAdmin and DiagCounts uses GetText. The reply text is then parsed with JsonDocument
' into a Boolean?, a list, a dictionary or a result object. Failures, including a Nothing reply
' and any exception from sending or parsing, come back as Nothing, except in CountKkan (-1) and
' UploadKanShare (a result whose Msg explains).
Imports System.Text.Json

Namespace Services
Partial Public Module EduApiClient



#Region " 공유 기록 "
    ''' <summary>
    ''' 공유 기록 단건 서버 전송. force="Y"/"N". 성공 True, 실패 Nothing.
    ''' </summary>
    Public Function WriteShareAudit(sido As String, school As String, year As String, item As String, scope As String, grade As Integer, cls As String, actorId As String, actorName As String, force As String, ip As String, stamp As String) As Boolean?
        ' Null text arguments are sent as empty strings, so the JSON carries every key; force
        ' alone falls back to "Y" instead of "". The Boolean? comes straight from ParseOk, and any
        ' exception while serializing or posting turns into Nothing.
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .item = If(item, ""), .scope = If(scope, ""), .grade = grade, .cls = If(cls, ""), .actorId = If(actorId, ""), .actorName = If(actorName, ""), .force = If(force, "Y"), .ip = If(ip, ""), .stamp = If(stamp, "")}
            Dim resp = PostBody(BaseUrl() & "/api/shareaudit/write", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(resp)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 최근 N건 조회. 성공 List(Of String()), 실패 Nothing.
    ''' </summary>
    Public Function GetShareAuditRecent(sido As String, school As String, year As String, n As Integer) As List(Of String())
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .n = n}
            Dim resp = PostBody(BaseUrl() & "/api/shareaudit/recent", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Dim list As New List(Of String())()
            Using doc = JsonDocument.Parse(resp)
                ' The root must be a JSON array, because EnumerateArray throws on any other kind
                ' and the catch then returns Nothing for the whole call.
                For Each el In doc.RootElement.EnumerateArray()
                    ' Each row is a five-string array in the fixed order stamp, item, actorName,
                    ' cls, ip. Position is the only thing that identifies a column, so reordering
                    ' here changes what every index means.
                    list.Add(New String() {GetStr(el, "stamp"), GetStr(el, "item"), GetStr(el, "actorName"), GetStr(el, "cls"), GetStr(el, "ip")})
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 항목 기준 공유 기록 삭제. 성공 True, 실패 Nothing.
    ''' </summary>
    Public Function DeleteShareAuditByItem(sido As String, school As String, year As String, item As String) As Boolean?
        ' Same request shape and result handling as WriteShareAudit, with only the four key fields
        ' sent.
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .item = If(item, "")}
            Dim resp = PostBody(BaseUrl() & "/api/shareaudit/deletebyitem", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(resp)
        Catch
            Return Nothing
        End Try
    End Function

#End Region

#Region " 구름 선생님 명단 (전역) "

    ''' <summary>
    ''' 허용게시판 테이블에서 distinct 선생님 목록 (관리자가 고를 후보). 실패 Nothing.
    ''' </summary>
    Public Function GumPublishers(year As String, myid As String) As List(Of String)
        Try
            Dim body = New With {.year = If(year, ""), .myid = If(myid, "")}
            Dim resp = PostBody(BaseUrl() & "/api/gum/publishers", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Dim list As New List(Of String)()
            Using doc = JsonDocument.Parse(resp)
                For Each el In doc.RootElement.EnumerateArray()
                    ' GetString throws if an element is not a JSON string, for example a number,
                    ' and the whole call then returns Nothing. A JSON null yields Nothing and is
                    ' skipped along with blank entries.
                    Dim s = el.GetString()
                    ' Kept names are trimmed, so " A " and "A" both arrive as "A". They are not
                    ' de-duplicated here.
                    If s IsNot Nothing AndAlso s.Trim() <> "" Then list.Add(s.Trim())
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' master_gum 에 저장된 현재 선생님 목록. myid→name 매칭.
    ''' 성공 Dictionary (myid, name), 실패 Nothing.
    ''' </summary>
    Public Function GumSelected(myids As List(Of String)) As Dictionary(Of String, String)
        Try
            ' A null list is sent as an empty JSON array rather than JSON null.
            Dim body = New With {.myids = If(myids, New List(Of String)())}
            Dim resp = PostBody(BaseUrl() & "/api/gum/selected", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Dim dict As New Dictionary(Of String, String)()
            Using doc = JsonDocument.Parse(resp)
                ' The reply is read as one JSON object whose property names become keys and whose
                ' string values become names. A null value becomes "", and a non-string value
                ' throws, so the call returns Nothing. If a name repeats, the indexer assignment
                ' keeps the last value instead of throwing as Add would.
                For Each prop In doc.RootElement.EnumerateObject()
                    dict(prop.Name) = If(prop.Value.GetString(), "")
                Next
            End Using
            Return dict
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 구름 명단 저장. 성공 True, 실패 Nothing.
    ''' </summary>
    Public Function GumSave(items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            ' Each dictionary is serialized as a JSON object with its own keys, so the caller must
            ' already have set the keys the request needs. A null list goes out as an empty items
            ' array.
            Dim body = New With {.items = If(items, New List(Of Dictionary(Of String, String))())}
            Dim resp = PostBody(BaseUrl() & "/api/gum/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(resp)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' master_gum 선택 목록을 서버에 저장. admin 전용.
    ''' </summary>
    Public Function GumMasterSave(year As String, myid As String, pubs As List(Of String)) As Boolean?
        Try
            Dim body = New With {.year = If(year, ""), .myid = If(myid, ""), .pubs = If(pubs, New List(Of String)())}
            ' Goes through PostBodyAdmin instead of PostBody with only the URL and JSON. The
            ' result is read with the same ParseOk as the other saves.
            Dim resp = PostBodyAdmin(BaseUrl() & "/api/gum/master/save", JsonSerializer.Serialize(body, _json))
            Return ParseOk(resp)
        Catch
            Return Nothing
        End Try
    End Function

#End Region


    ''' <summary>간지(kkan) 데이터 저장. items: (순번, 부호, 영역명, 시수) per row.</summary>
    Public Function SaveKkan(sido As String, school As String, year As String, hak As String, bigo As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            ' Each row dictionary is mapped from its Korean keys to the wire names num, buho, data
            ' and sisu. A null row or a missing key gives "" for that field, so
            ' {"순번":"1","영역명":"X"} is sent as num "1", buho "", data "X", sisu "". Any other keys
            ' in the dictionary are dropped.
            Dim arr = If(items, New List(Of Dictionary(Of String, String))()).
                Select(Function(m) New With {.num = If(m IsNot Nothing AndAlso m.ContainsKey("순번"), m("순번"), ""), .buho = If(m IsNot Nothing AndAlso m.ContainsKey("부호"), m("부호"), ""), .data = If(m IsNot Nothing AndAlso m.ContainsKey("영역명"), m("영역명"), ""), .sisu = If(m IsNot Nothing AndAlso m.ContainsKey("시수"), m("시수"), "")}).ToList()
            ' bigo is sent once for the whole request, not per row, even though LoadKkan reads a
            ' bigo value back on every row.
            Dim body = New With {.sido = sido, .school = school, .year = year, .hak = hak, .bigo = If(bigo, ""), .items = arr}
            Dim resp = PostBody(BaseUrl() & "/api/kkan/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(resp)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>간지 데이터 조회.</summary>
    Public Function LoadKkan(sido As String, school As String, hak As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .hak = If(hak, "")}
            Dim resp = PostBody(BaseUrl() & "/api/kkan/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc = JsonDocument.Parse(resp)
                For Each el In doc.RootElement.EnumerateArray()
                    ' Rows are rebuilt with the same Korean keys that SaveKkan reads, so a loaded
                    ' list can be passed back to SaveKkan. 비고 is the one extra key, filled from
                    ' each element's bigo and ignored by SaveKkan.
                    Dim m As New Dictionary(Of String, String)()
                    m("순번") = GetStr(el, "num")
                    m("부호") = GetStr(el, "buho")
                    m("영역명") = GetStr(el, "data")
                    m("시수") = GetStr(el, "sisu")
                    m("비고") = GetStr(el, "bigo")
                    list.Add(m)
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns one dictionary per array element, with keys ksido and kschool copied through GetStr
    ''' under the same names. A Nothing reply, a non-array root or any exception gives Nothing.
    ''' </summary>
    Public Function KanSchools(hak As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body As Object = New With {.hak = If(hak, "")}
            Dim resp = PostBody(BaseUrl() & "/api/kkan/schools", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc = JsonDocument.Parse(resp)
                For Each el In doc.RootElement.EnumerateArray()
                    Dim m As New Dictionary(Of String, String)()
                    m("ksido") = GetStr(el, "ksido")
                    m("kschool") = GetStr(el, "kschool")
                    list.Add(m)
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    Public Function DiagCounts(year As String) As DiagResult
        Try
            ' This is a GET through GetText with the year percent-encoded into the query string,
            ' so a value containing a space or & cannot break the URL.
            Dim resp = GetText(BaseUrl() & "/api/diag/counts?year=" & Uri.EscapeDataString(If(year, "")))
            If resp Is Nothing Then Return Nothing
            Dim r As New DiagResult()
            Using doc = JsonDocument.Parse(resp)
                Dim root = doc.RootElement
                ' Missing or non-numeric counts read as 0 through GetInt, so a 0 here cannot be
                ' told apart from an absent field.
                r.TbHak = GetInt(root, "tbHak")
                r.TbGong = GetInt(root, "tbGong")
                r.KKan = GetInt(root, "kKan")
                Dim arrEl As JsonElement
                arrEl = Nothing
                ' arrEl is reused for both optional arrays. Each one is read only when present and
                ' actually an array, so a missing haksa or gong leaves that list as DiagResult
                ' created it. Each element becomes a three-string row in g, d, w order.
                If root.TryGetProperty("haksa", arrEl) AndAlso arrEl.ValueKind = JsonValueKind.Array Then
                    For Each el In arrEl.EnumerateArray() : r.Haksa.Add(New String() {GetStr(el, "g"), GetStr(el, "d"), GetStr(el, "w")}) : Next
                End If
                If root.TryGetProperty("gong", arrEl) AndAlso arrEl.ValueKind = JsonValueKind.Array Then
                    For Each el In arrEl.EnumerateArray() : r.Gong.Add(New String() {GetStr(el, "g"), GetStr(el, "d"), GetStr(el, "w")}) : Next
                End If
            End Using
            Return r
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns 0 unless the property exists and is a JSON number. GetInt32 still throws for a
    ''' number with a fraction or one outside Int32, for example 3.5. DiagCounts catches that
    ''' exception and then returns Nothing for the whole result.
    ''' </summary>
    Private Function GetInt(el As JsonElement, name As String) As Integer
        Dim prop As JsonElement = Nothing
        If el.TryGetProperty(name, prop) AndAlso prop.ValueKind = JsonValueKind.Number Then Return prop.GetInt32()
        Return 0
    End Function

    Public Function CountKkan(sido As String, school As String, hak As String) As Integer
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .hak = If(hak, "")}
            Dim resp = PostBody(BaseUrl() & "/api/kkan/count", JsonSerializer.Serialize(body, _json), "application/json", False)
            ' -1 marks every failure: no reply, a missing count property, or a parse error. This
            ' keeps a real count of 0 distinguishable from a failure.
            If resp Is Nothing Then Return -1
            Using doc = JsonDocument.Parse(resp)
                Dim root = doc.RootElement
                Return root.GetProperty("count").GetInt32()
            End Using
        Catch
            Return -1
        End Try
    End Function

    Public Function SaveTeacher(sido As String, school As String, year As String, jname As String, subjectSum As String, subjectCount As Integer, gradeStr As String, weekHours As Integer) As String
        Try
            ' Only subjectSum and gradeStr are replaced by "" when null; the integers go out as
            ' JSON numbers.
            Dim body As Object = New With {
                .sido = sido,
                .school = school,
                .year = year,
                .jname = jname,
                .subjectSum = If(subjectSum, ""),
                .subjectCount = subjectCount,
                .gradeStr = If(gradeStr, ""),
                .weekHours = weekHours
            }
            Dim resp = PostBody(BaseUrl() & "/api/teacher/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(resp)
                Dim root = doc.RootElement
                Dim msg = ""
                Dim msgEl As JsonElement
                msgEl = Nothing
                ' A missing msg, or a JSON null whose GetString is Nothing, compares equal to ""
                ' under VB string comparison, so both produce "처리됨". A non-string msg makes
                ' GetString throw, and the call returns Nothing.
                If root.TryGetProperty("msg", msgEl) Then msg = msgEl.GetString()
                Return If(msg = "", "처리됨", msg)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    Public Function SaveWeekly(sido As String, school As String, hak As Integer, ban As Integer, hakki As String, year As String, week As Integer, type As String, b64 As String, fileName As String) As Boolean?
        Try
            ' The base64 payload goes in the data field, while hak, ban and week are sent as JSON
            ' numbers.
            Dim body = New With {.sido = sido, .school = school, .hak = hak, .ban = ban, .hakki = If(hakki, ""), .year = If(year, ""), .week = week, .type = If(type, ""), .data = If(b64, ""), .fileName = If(fileName, "")}
            Dim resp = PostBody(BaseUrl() & "/api/weekly/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(resp)
        Catch
            Return Nothing
        End Try
    End Function

#Region " 간 공유 "

    ''' <summary>압축된 간 파일 업로드. 결과와 메시지를 돌려준다.</summary>
    Public Function UploadKanShare(sido As String, school As String, year As String, hak As Integer, ban As Integer, ver As String, fp As String, rawBytes As Integer, gz As Byte()) As KanShareUpResult
        ' This call never returns Nothing. r is created before the Try, so every path returns it,
        ' including the exception path, with Msg describing the outcome. Ok is set only after a
        ' reply has been parsed.
        Dim r As New KanShareUpResult()
        Try
            ' The compressed bytes travel as base64 in dataBase64, with rawBytes sent alongside as
            ' raw. A null gz makes ToBase64String throw, and the catch then reports RootMsg's
            ' text.
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .hak = hak, .ban = ban, .ver = If(ver, ""), .fp = If(fp, ""), .raw = rawBytes, .dataBase64 = Convert.ToBase64String(gz)}
            Dim resp = PostBody(BaseUrl() & "/api/kanshare/upload", JsonSerializer.Serialize(body, _json), "application/json", True)
            If resp Is Nothing Then
                ' LastServerError is preferred when set; otherwise a fixed message is used.
                r.Msg = If(LastServerError, "서버 응답 없음")
                Return r
            End If
            Using doc = JsonDocument.Parse(resp)
                Dim root = doc.RootElement
                ' ok is required: if it is missing, GetProperty throws and the catch reports the
                ' exception text instead. skipped counts only when it is literally JSON true, and
                ' msg is taken only when it is a string, so other shapes leave those fields
                ' unchanged.
                r.Ok = root.GetProperty("ok").GetBoolean()
                Dim el As JsonElement
                If root.TryGetProperty("skipped", el) AndAlso el.ValueKind = JsonValueKind.True Then r.Skipped = True
                If root.TryGetProperty("msg", el) AndAlso el.ValueKind = JsonValueKind.String Then r.Msg = el.GetString()
            End Using
            Return r
        Catch ex As Exception
            r.Msg = RootMsg(ex)
            Return r
        End Try
    End Function

    ''' <summary>공유된 간 파일 목록. 실패 Nothing.</summary>
    Public Function ListKanShare(year As String, hak As Integer, sido As String, Optional school As String = "") As List(Of KanShareItem)
        Try
            ' school defaults to "" and is sent as "" when omitted. Parsing is shared with
            ' MyKanShare through ParseKanShareItems.
            Dim body = New With {.year = If(year, ""), .hak = hak, .sido = If(sido, ""), .school = If(school, "")}
            Dim resp = PostBody(BaseUrl() & "/api/kanshare/list", JsonSerializer.Serialize(body, _json), "application/json", True)
            If resp Is Nothing Then Return Nothing
            Return ParseKanShareItems(resp)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>내가 올린 간 파일 목록. 실패 Nothing.</summary>
    Public Function MyKanShare(sido As String, school As String, year As String) As List(Of KanShareItem)
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, "")}
            Dim resp = PostBody(BaseUrl() & "/api/kanshare/mine", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Return ParseKanShareItems(resp)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Has no Try of its own; the caller's catch handles malformed JSON or a missing ok or items
    ''' property. A reply with ok false gives Nothing, the same value as a transport failure.
    ''' </summary>
    Private Function ParseKanShareItems(resp As String) As List(Of KanShareItem)
        Dim list As New List(Of KanShareItem)()
        Using doc = JsonDocument.Parse(resp)
            Dim root = doc.RootElement
            If Not root.GetProperty("ok").GetBoolean() Then Return Nothing
            For Each el In root.GetProperty("items").EnumerateArray()
                Dim item As New KanShareItem()
                ' Numeric fields come through GetAny as text and then TryParse. An unparsable
                ' value such as "12a" leaves 0 in Id, Hak, Ban, Size or Raw rather than failing
                ' the row.
                Integer.TryParse(GetAny(el, "id"), item.Id)
                item.Sido = GetAny(el, "sido")
                item.School = GetAny(el, "school")
                item.Year = GetAny(el, "year")
                Integer.TryParse(GetAny(el, "hak"), item.Hak)
                Integer.TryParse(GetAny(el, "ban"), item.Ban)
                Long.TryParse(GetAny(el, "size"), item.Size)
                Long.TryParse(GetAny(el, "raw"), item.Raw)
                item.Ver = GetAny(el, "ver")
                item.Updated = GetAny(el, "updated")
                list.Add(item)
            Next
        End Using
        Return list
    End Function

    ''' <summary>공유된 간 파일 내려받기. 실패 Nothing.</summary>
    Public Function DownloadKanShare(id As Integer) As Byte()
        Try
            Dim body = New With {.id = id}
            Dim resp = PostBody(BaseUrl() & "/api/kanshare/download", JsonSerializer.Serialize(body, _json), "application/json", True)
            If resp Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(resp)
                Dim root = doc.RootElement
                If Not root.GetProperty("ok").GetBoolean() Then Return Nothing
                ' The file arrives as base64. Invalid base64 or a null dataBase64 makes the decode
                ' throw, and the call returns Nothing. The bytes are returned as decoded, with no
                ' decompression here.
                Return Convert.FromBase64String(root.GetProperty("dataBase64").GetString())
            End Using
        Catch
            Return Nothing
        End Try
    End Function

#End Region

    ''' <summary>시간표 저장. 성공 True, 실패 Nothing.</summary>
    Public Function SaveSigan(sido As String, school As String, hak As String, ban As String, hakki As String, year As String, x1 As String, x2 As String, x3 As String, x4 As String, x5 As String) As Boolean?
        Try
            ' The five timetable strings x1 to x5 go out as separate fields, and nulls among them
            ' become "". LoadSigan returns them in the same order.
            Dim body = New With {.sido = sido, .school = school, .hak = hak, .ban = ban, .hakki = hakki, .year = year, .x1 = If(x1, ""), .x2 = If(x2, ""), .x3 = If(x3, ""), .x4 = If(x4, ""), .x5 = If(x5, "")}
            Dim resp = PostBody(BaseUrl() & "/api/sigan/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(resp)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>시간표 조회. 없으면 Nothing.</summary>
    Public Function LoadSigan(sido As String, school As String, hak As String, ban As String, hakki As String, year As String) As String()
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .hak = If(hak, ""), .ban = If(ban, ""), .hakki = If(hakki, ""), .year = If(year, "")}
            Dim resp = PostBody(BaseUrl() & "/api/sigan/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(resp)
                Dim root = doc.RootElement
                ' found false means no saved timetable and yields Nothing, the same value as a
                ' failed request. A missing found property throws and also ends in Nothing.
                ' Otherwise the result always has five entries, x1 first.
                If Not root.GetProperty("found").GetBoolean() Then Return Nothing
                Return New String() {GetStr(doc.RootElement, "x1"), GetStr(doc.RootElement, "x2"), GetStr(doc.RootElement, "x3"), GetStr(doc.RootElement, "x4"), GetStr(doc.RootElement, "x5")}
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>시수 저장 목록 (sido, school, date). 실패 Nothing.</summary>
    Public Function ListSisu(year As String, sido As String) As List(Of String())
        Try
            Dim body = New With {.year = If(year, ""), .sido = If(sido, "")}
            Dim resp = PostBody(BaseUrl() & "/api/sisu/list", JsonSerializer.Serialize(body, _json), "application/json", False)
            If resp Is Nothing Then Return Nothing
            Dim list As New List(Of String())()
            Using doc = JsonDocument.Parse(resp)
                For Each el In doc.RootElement.EnumerateArray()
                    ' Each row holds sido, school and date, in that order.
                    list.Add(New String() {GetStr(el, "sido"), GetStr(el, "school"), GetStr(el, "date")})
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

End Module
End Namespace
