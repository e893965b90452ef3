' Client calls for a timetable service, a notice board and three curriculum lookups, all built the
' same way: serialize an anonymous object with _json, send it to a path under BaseUrl, then read
' the JSON reply with JsonDocument. Null string arguments become empty strings before
' serialization. The one exception is the files field of SaveNotice. Most public functions catch
' their own exceptions and report failure by returning Nothing. The notice-row parsers and
' SaveNotice also write a short explanation into LastServerError. GetStr, GetAny, Snip and the two
' row parsers are shared helpers for the public calls.
Imports System.IO
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json

Namespace Services
Partial Public Module EduApiClient

    ''' <summary>시간표 과목별 통계. sido 빈문자열=마스터</summary>
    Public Function LoadSiganStat(year As String, hak As String, hakki As String, Optional sido As String = "") As SiganStatResult
        ' The outer Try turns a failure in serialization, in the request or in parsing the body
        ' into Nothing instead of an exception.
        Try
            Dim jb = JsonSerializer.Serialize(New With {
                .year = If(year, ""), .hak = If(hak, ""), .hakki = If(hakki, ""),
                .sido = If(sido, "")
            }, _json)
            Dim resp = PostBody(BaseUrl() & "/api/sigan/stat", jb, "application/json", False)
            ' No reply body means no statistics at all, while a partial reply still yields a
            ' result object below.
            If resp Is Nothing Then Return Nothing

            Dim result = New SiganStatResult()
            ' Each section of the reply is read in its own Try, so a missing or mistyped property
            ' leaves only that field at its default. For example, a reply without dayHist still
            ' returns subjects and week totals.
            Using doc = JsonDocument.Parse(resp)
                Try : result.TotalClasses = doc.RootElement.GetProperty("totalClasses").GetInt32() : Catch : End Try
                Try : result.Years = If(doc.RootElement.GetProperty("years").GetString(), "") : Catch : End Try
                Try
                    For Each e In doc.RootElement.GetProperty("subjects").EnumerateArray()
                        Dim nm = GetStr(e, "name")
                        Dim tot As Integer = 0, bp As Integer = 0
                        Try : tot = e.GetProperty("total").GetInt32() : Catch : End Try
                        Try : bp = e.GetProperty("blockPairs").GetInt32() : Catch : End Try
                        ' Periods are fixed to eight slots. A byPeriod list of 10 numbers keeps
                        ' the first 8 and drops the rest, and a list of 6 leaves slots 6 and 7 at
                        ' zero.
                        Dim arr = New Integer(7) {}
                        Try
                            Dim i As Integer = 0
                            For Each v In e.GetProperty("byPeriod").EnumerateArray()
                                If i <= 7 Then arr(i) = v.GetInt32()
                                i += 1
                            Next
                        Catch : End Try
                        ' Item1 to Item4 are name, total, per-period counts and block pairs, in
                        ' that order.
                        result.Subjects.Add(Tuple.Create(nm, tot, arr, bp))
                    Next
                Catch : End Try
                Try
                    Dim i As Integer = 0
                    For Each v In doc.RootElement.GetProperty("dayTopPeriods").EnumerateArray()
                        ' Only the first five values are stored, one per weekday slot; later
                        ' values are counted but ignored.
                        If i <= 4 Then result.DayTopPeriods(i) = v.GetInt32()
                        i += 1
                    Next
                Catch : End Try
                Try
                    Dim rows As New List(Of Integer())()
                    For Each row In doc.RootElement.GetProperty("dayHist").EnumerateArray()
                        Dim dayRow As Integer() = New Integer(7) {}
                        Dim di As Integer = 0
                        For Each v In row.EnumerateArray()
                            If di <= 7 Then dayRow(di) = v.GetInt32()
                            di += 1
                        Next
                        rows.Add(dayRow)
                    Next
                    ' The histogram is replaced only when exactly five day rows arrive, so with 4
                    ' or 6 rows DayHist keeps whatever SiganStatResult set. Each row is padded or
                    ' cut to eight periods, like byPeriod.
                    If rows.Count = 5 Then result.DayHist = rows.ToArray()
                Catch : End Try
                Try
                    For Each e In doc.RootElement.GetProperty("weekTotals").EnumerateArray()
                        Dim tr As Integer = 0, cl As Integer = 0
                        Try : tr = e.GetProperty("periods").GetInt32() : Catch : End Try
                        Try : cl = e.GetProperty("classes").GetInt32() : Catch : End Try
                        ' Each week entry becomes (periods, classes), with zero for whichever
                        ' number is absent.
                        result.WeekTotals.Add(Tuple.Create(tr, cl))
                    Next
                Catch : End Try
            End Using
            Return result
        Catch
            Return Nothing
        End Try
    End Function

    ' 반환: (요일 목록, 요일별 8칸 분포, 연도). 실패 시 Nothing
    ''' <summary>시간표 표준화 조회. sido 빈문자열=마스터</summary>
    Public Function LoadSiganStandard(year As String, hak As String, hakki As String, seed As Integer,
                                      Optional sido As String = "") As Tuple(Of String(), Integer()(), String)
        Try
            Dim jb = JsonSerializer.Serialize(New With {
        .year = If(year, ""), .hak = If(hak, ""), .hakki = If(hakki, ""),
        .sido = If(sido, ""), .seed = seed
    }, _json)
            Dim resp = PostBody(BaseUrl() & "/api/sigan/standard", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing

            Using doc = JsonDocument.Parse(resp)
                Dim ok = False
                Try : ok = doc.RootElement.GetProperty("ok").GetBoolean() : Catch : End Try
                ' An ok flag that is missing, not a boolean, or false is treated the same as no
                ' reply.
                If Not ok Then Return Nothing

                ' Five day labels are kept. If fewer arrive, the remaining entries stay Nothing
                ' rather than empty strings, and a missing days array ends in the outer Catch.
                Dim days(4) As String
                Dim di As Integer = 0
                For Each v In doc.RootElement.GetProperty("days").EnumerateArray()
                    If di <= 4 Then days(di) = If(v.GetString(), "")
                    di += 1
                Next

                ' support has one row per entry the server sends, not necessarily five. Each row
                ' is padded or cut to eight counts.
                Dim sup As New List(Of Integer())()
                For Each arr In doc.RootElement.GetProperty("support").EnumerateArray()
                    Dim row8 As Integer() = New Integer(7) {}
                    Dim i As Integer = 0
                    For Each v In arr.EnumerateArray()
                        If i <= 7 Then row8(i) = v.GetInt32()
                        i += 1
                    Next
                    sup.Add(row8)
                Next

                Dim yrs As String = ""
                ' years is optional and defaults to an empty string, whereas a missing days or
                ' support fails the whole call.
                Try : yrs = If(doc.RootElement.GetProperty("years").GetString(), "") : Catch : End Try
                Return Tuple.Create(days, sup.ToArray(), yrs)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' 응답: [{sido,school,ban,date}, ...]. sido 빈문자열=마스터. 실패 시 Nothing
    ''' <summary>시간표 목록. sido 빈문자열=마스터</summary>
    Public Function ListSigan(year As String, hak As String, hakki As String, sido As String) As List(Of String())
        Try
            Dim jb = JsonSerializer.Serialize(New With {
        .year = If(year, ""), .hak = If(hak, ""), .hakki = If(hakki, ""),
        .sido = If(sido, "")
    }, _json)
            Dim resp = PostBody(BaseUrl() & "/api/sigan/list", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing

            Dim rows As New List(Of String())()
            Using doc = JsonDocument.Parse(resp)
                ' The root must be a JSON array. Absent or null fields become empty strings
                ' through GetStr.
                For Each e In doc.RootElement.EnumerateArray()
                    rows.Add(New String() {
                        GetStr(e, "sido"), GetStr(e, "school"), GetStr(e, "ban"), GetStr(e, "date")
                    })
                Next
            End Using
            Return rows
        Catch
            Return Nothing
        End Try
    End Function

    ' 응답 본문에서 마지막 에러 내역

    ''' <summary>전체 공지</summary>
    Public Function LoadEduNotices() As List(Of String())
        ' Only this loader uses GetText with no request body, and its result, possibly Nothing,
        ' goes straight to ParseNoticeRows.
        Return ParseNoticeRows(GetText(BaseUrl() & "/api/notice/edu"))
    End Function

    ''' <summary>학교별 공지</summary>
    Public Function LoadSchoolNotices(sido As String, school As String, year As String) As List(Of String())
        ' The school value passes through 학교이름 before sending, whereas LoadManage and SaveNotice
        ' send school unchanged.
        Dim jb = JsonSerializer.Serialize(New With {
        .sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")
    }, _json)
        Return ParseNoticeRows(PostBody(BaseUrl() & "/api/notice/school", jb, "application/json", False))
    End Function

    ''' <summary>일정</summary>
    Public Function LoadSchedules(sido As String, school As String, year As String) As List(Of String())
        Dim jb = JsonSerializer.Serialize(New With {
        .sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")
    }, _json)
        ' Schedules arrive as arrays of arrays, so they use ParseStringArrays instead of the
        ' named-field notice parser.
        Return ParseStringArrays(PostBody(BaseUrl() & "/api/notice/schedules", jb, "application/json", False))
    End Function

    ''' <summary>관리(연도별)</summary>
    Public Function LoadManage(scope As String, kind As String, sido As String, school As String, year As String) As List(Of String())
        ' kind falls back to notice when Nothing, the same default SaveNotice applies.
        Dim jb = JsonSerializer.Serialize(New With {
        .scope = If(scope, ""), .kind = If(kind, "notice"), .sido = If(sido, ""),
        .school = If(school, ""), .year = If(year, "")
    }, _json)
        Return ParseStringArrays(PostBody(BaseUrl() & "/api/notice/manage", jb, "application/json", False))
    End Function


    ''' <summary>공지 저장 (filesStr 파일명 ; 구분, 전달시 교체)</summary>
    Public Function SaveNotice(id As Long, scope As String, kind As String, sido As String, school As String,
                               year As String, tag As String, title As String, body As String,
                               dateStr As String, urgent As Boolean, author As String,
                               Optional filesStr As String = Nothing) As String
        Try
            ' files is the only string field sent without an empty-string fallback, so a Nothing
            ' filesStr is written however _json handles null.
            Dim jb = JsonSerializer.Serialize(New With {
            .id = id, .scope = If(scope, ""), .kind = If(kind, "notice"), .sido = If(sido, ""),
            .school = If(school, ""), .year = If(year, ""), .tag = If(tag, ""),
            .title = If(title, ""), .body = If(body, ""), .[date] = If(dateStr, ""),
            .urgent = urgent, .author = If(author, ""), .files = filesStr
        }, _json)
            Dim resp = PostBody(BaseUrl() & "/api/notice/save", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing
            ' The inner Try reports a reply that is not valid JSON with a snippet of the body.
            ' Failures before any reply exists go to the outer Catch and are reported through
            ' RootMsg.
            Try
                Using doc = JsonDocument.Parse(resp)
                    Dim ok As Boolean = False, o As JsonElement = Nothing
                    ' There are three outcomes. The literal OK means success. The server's msg, or
                    ' a default failure text if msg is absent, is returned when ok is false or
                    ' missing. Nothing, with LastServerError set, is returned when the call or the
                    ' parse fails.
                    If doc.RootElement.TryGetProperty("ok", o) Then ok = o.GetBoolean()
                    If ok Then Return "OK"
                    Dim msg = "저장 실패" : If doc.RootElement.TryGetProperty("msg", o) Then msg = o.GetString()
                    Return msg
                End Using
            Catch ex As Exception
                LastServerError = "응답이 JSON 아님: " & Snip(resp) : Return Nothing
            End Try
        Catch ex As Exception
            LastServerError = RootMsg(ex) : Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Builds a one-line preview of a reply for error messages: line breaks become spaces, the text
    ''' is trimmed, then capped at 80 characters. A 200-character body yields its first 80
    ''' characters plus an ellipsis, 81 in all. A Nothing body yields an empty string.
    ''' </summary>
    Private Function Snip(s As String) As String
        Dim t = (If(s, "")).Replace(vbCr, " ").Replace(vbLf, " ").Trim()
        Return If(t.Length > 80, t.Substring(0, 80) & "…", t)
    End Function

    ''' <summary>공지 순서 맞교환</summary>
    Public Function SwapNoticeOrder(id1 As Long, id2 As Long) As Boolean?
        ' The nullable result has three values: True or False is the server's ok flag, and Nothing
        ' covers no reply, unparseable JSON or a missing ok. This function never writes
        ' LastServerError.
        Try
            Dim jb = JsonSerializer.Serialize(New With {.id1 = id1, .id2 = id2}, _json)
            Dim resp = PostBody(BaseUrl() & "/api/notice/swap", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(resp)
                Return doc.RootElement.GetProperty("ok").GetBoolean()
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>공지 삭제</summary>
    Public Function DeleteNotice(id As Long) As Boolean?
        ' Returns the same three-valued result as SwapNoticeOrder.
        Try
            Dim jb = JsonSerializer.Serialize(New With {.id = id}, _json)
            Dim resp = PostBody(BaseUrl() & "/api/notice/delete", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(resp)
                Return doc.RootElement.GetProperty("ok").GetBoolean()
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ' 공지(학교별/전체) 행 파싱 — 오류 시 응답 앞부분을 LastServerError에 저장
    Private Function ParseNoticeRows(resp As String) As List(Of String())
        ' A Nothing reply passes through as Nothing without writing LastServerError.
        If resp Is Nothing Then Return Nothing
        Try
            Dim rows As New List(Of String())()
            Using doc = JsonDocument.Parse(resp)
                ' Each notice becomes a seven-string row: tag, title, body, date, urgent, author,
                ' files. All seven are read with GetStr, so a non-string value in any of them
                ' fails the whole parse.
                For Each e In doc.RootElement.EnumerateArray()
                    rows.Add(New String() {
                    GetStr(e, "tag"), GetStr(e, "title"), GetStr(e, "body"),
                    GetStr(e, "date"), GetStr(e, "urgent"), GetStr(e, "author"),
                    GetStr(e, "files")
                })
                Next
            End Using
            Return rows
        Catch
            ' Any failure, including a root that is not an array, is labelled as a non-JSON reply
            ' and includes the first 80 characters of the body.
            LastServerError = "응답이 JSON 아님: " & Snip(resp)
            Return Nothing
        End Try
    End Function

    ' [[...],[...]] 형태 → List(Of String()) (모든 셀 문자열화, null→빈문자열). 실패 시 Nothing
    Private Function ParseStringArrays(resp As String) As List(Of String())
        If resp Is Nothing Then Return Nothing
        Try
            Dim rows As New List(Of String())()
            Using doc = JsonDocument.Parse(resp)
                ' Rows may differ in length, and each keeps as many cells as the server sent. For
                ' example, [["a",null],["b"]] gives {"a",""} and {"b"}.
                For Each row In doc.RootElement.EnumerateArray()
                    Dim cells As New List(Of String)()
                    For Each c In row.EnumerateArray()
                        ' Only strings and null are accepted as cells; a number makes GetString
                        ' throw, which sends the whole reply to the Catch.
                        cells.Add(If(c.ValueKind = JsonValueKind.Null, "", c.GetString()))
                    Next
                    rows.Add(cells.ToArray())
                Next
            End Using
            Return rows
        Catch
            LastServerError = "응답이 JSON 아님: " & Snip(resp)
            Return Nothing
        End Try
    End Function

    ' 문자열 속성 읽기 (없음/null → 빈문자열)
    Private Function GetStr(el As JsonElement, name As String) As String
        Dim v As JsonElement = Nothing
        ' A missing property and an explicit JSON null both give an empty string. A present
        ' non-string value makes GetString throw, which the callers' Try blocks absorb.
        If el.TryGetProperty(name, v) AndAlso Not (v.ValueKind = JsonValueKind.Null) Then
            Return If(v.GetString(), "")
        Else
            Return ""
        End If
    End Function

    ' 임의 형식 속성 읽기 (문자열은 값, 그 외는 원문)
    Private Function GetAny(el As JsonElement, name As String) As String
        Dim v As JsonElement = Nothing
        ' Unlike GetStr, this does not throw on the value's type. Strings come back unquoted and
        ' every other kind as its raw JSON text, so 12 gives 12, true gives true, and an object
        ' keeps its braces.
        If Not el.TryGetProperty(name, v) OrElse v.ValueKind = JsonValueKind.Null Then
            Return ""
        Else
            Select Case v.ValueKind
                Case JsonValueKind.String
                    Return If(v.GetString(), "")
                Case JsonValueKind.Number
                    Return v.GetRawText()
            End Select
            Return v.GetRawText()
        End If
    End Function

    ''' <summary>교육과정 행 조회. 반환: (표, 시각). 실패 시 Nothing</summary>
    Public Function CurriGet(grade As Integer, hakki As String, code As String, pub As String, year As String) As Tuple(Of DataTable, String)
        Try
            Dim jb = JsonSerializer.Serialize(New With {
                .grade = grade, .hakki = If(hakki, ""), .code = If(code, ""),
                .pub = If(pub, ""), .year = If(year, "")
            }, _json)
            Dim resp = PostBody(BaseUrl() & "/api/curri/get", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing

            Using doc = JsonDocument.Parse(resp)
                ' A missing ok property throws into the outer Catch, giving the same Nothing as ok
                ' being false.
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                Dim dt As New DataTable()
                ' The same CurriRowCols list defines the columns and is used to read each row,
                ' which keeps the table columns and the JSON keys aligned. Every column is typed
                ' String.
                For Each col In CurriRowCols
                    dt.Columns.Add(col, GetType(String))
                Next
                For Each e In doc.RootElement.GetProperty("rows").EnumerateArray()
                    Dim dr = dt.NewRow()
                    For Each col In CurriRowCols
                        ' Cells use GetStr, so unlike the two lookups below, each field here must
                        ' be a JSON string or null.
                        dr(col) = GetStr(e, col)
                    Next
                    dt.Rows.Add(dr)
                Next
                ' Item2 is the reply's time field, or an empty string when absent.
                Return Tuple.Create(dt, GetStr(doc.RootElement, "time"))
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>성취기준 조회. 실패 시 Nothing</summary>
    Public Function SeongchwiGet(Optional band As Integer = 0, Optional subj As String = "", Optional code As String = "") As DataTable
        Try
            Dim jb = JsonSerializer.Serialize(New With {
                .band = band, .subj = If(subj, ""), .code = If(code, "")
            }, _json)
            Dim resp = PostBody(BaseUrl() & "/api/seongchwi/get", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing

            Using doc = JsonDocument.Parse(resp)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                Dim cols = New String() {"code", "band", "subjAbbr", "subject", "area", "seq", "statement", "levelA", "levelB", "levelC", "verify", "year"}
                Dim dt As New DataTable()
                For Each col In cols
                    dt.Columns.Add(col, GetType(String))
                Next
                Dim items As JsonElement = Nothing
                ' A missing or non-array items gives an empty table that still has all twelve
                ' columns, distinct from the Nothing returned on failure.
                If doc.RootElement.TryGetProperty("items", items) AndAlso items.ValueKind = JsonValueKind.Array Then
                    For Each e In items.EnumerateArray()
                        Dim dr = dt.NewRow()
                        For Each col In cols
                            ' GetAny turns numbers and other non-string values into their JSON
                            ' text, so numeric fields such as band or seq still fit the String
                            ' columns.
                            dr(col) = GetAny(e, col)
                        Next
                        dt.Rows.Add(dr)
                    Next
                End If
                Return dt
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>평가 문항 조회. 실패 시 Nothing</summary>
    Public Function PyeongseongGet(subject As String, grade As Integer, semester As Integer, Optional code As String = "", Optional pub As String = "") As DataTable
        Try
            Dim jb = JsonSerializer.Serialize(New With {
                .subject = If(subject, ""), .grade = grade, .semester = semester,
                .code = If(code, ""), .pub = If(pub, "")
            }, _json)
            Dim resp = PostBody(BaseUrl() & "/api/pyeongseong/get", jb, "application/json", False)
            If resp Is Nothing Then Return Nothing

            Using doc = JsonDocument.Parse(resp)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                ' Follows the same pattern as SeongchwiGet but with fourteen columns. Grade and
                ' semester are sent as numbers and read back through GetAny.
                Dim cols = New String() {"code", "subject", "grade", "semester", "publisher", "unit", "topic", "cha", "related", "recon", "ptype", "schools", "freq", "examples"}
                Dim dt As New DataTable()
                For Each col In cols
                    dt.Columns.Add(col, GetType(String))
                Next
                Dim items As JsonElement = Nothing
                ' An absent or non-array items again produces an empty fourteen-column table
                ' rather than Nothing.
                If doc.RootElement.TryGetProperty("items", items) AndAlso items.ValueKind = JsonValueKind.Array Then
                    For Each e In items.EnumerateArray()
                        Dim dr = dt.NewRow()
                        For Each col In cols
                            dr(col) = GetAny(e, col)
                        Next
                        dt.Rows.Add(dr)
                    Next
                End If
                Return dt
            End Using
        Catch
            Return Nothing
        End Try
    End Function

End Module
End Namespace
