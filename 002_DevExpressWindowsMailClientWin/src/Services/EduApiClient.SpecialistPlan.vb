' Wraps the school-side web API for 전담 timetables: a teacher's plan, "bo" entries and their
' history, per-term totals, roster sync and room usage. Each public function builds an anonymous
' object, serializes it with the shared _json options and posts it through PostBody to a path
' under BaseUrl(). It then flattens the JSON reply into lists of string dictionaries. Failures
' never escape: they come back as Nothing, -1 or -2. Plan loads are cached under keys that start
' with "tp|", and TukPlanSave and TukTeacherSync call 되쓰기버리기 with "tp|" and "tt|" before they
' post. Rows dropped as duplicates are counted into log files in the startup folder.
Imports System.IO
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports System.Web


Namespace Services
Partial Public Module EduApiClient

#Region " 전담슬롯 정본 필터 — 겹친 전담 줄 제거 "
    ''' <summary>
    ''' Collapses rows that share an "id" down to one row per id, keeping the row ScoreRow rates
    ''' highest against the 전담 class names from GradeClassLoad. For example, three rows with id "A"
    ''' plus one with id "B" give two rows, and 걸러낸 ends at 2. A row without an "id" key throws
    ''' KeyNotFoundException, which the outer Catch turns into returning the input unchanged.
    ''' </summary>
    Private Function 전담슬롯정본만(rows As List(Of Dictionary(Of String, String)), sido As String, school As String) As List(Of Dictionary(Of String, String))
        Try
            If rows Is Nothing OrElse rows.Count = 0 Then Return rows
            ' Fast path: when no id repeats, the very same list instance is returned, and
            ' GradeClassLoad is never called.
            If Not rows.GroupBy(Function(x) If(x("id"), "")).Any(Function(g) g.Count() > 1) Then Return rows
            Dim 정본 As New HashSet(Of String)
            ' If loading the class list fails, 정본 stays empty and ranking still runs, with
            ' ScoreRow simply seeing no canonical names.
            Try
                For Each m In GradeClassLoad(sido, school)
                    ' Only entries whose grade is exactly "전담" supply canonical names; a missing
                    ' "grade" key counts as "".
                    If (If(m.ContainsKey("grade"), m("grade"), "")) <> "전담" Then Continue For
                    Dim key As String = (If(m.ContainsKey("class"), m("class"), "")).Trim()
                    ' Strips any number of leading "전-" markers, each two characters, so "전-전-음악"
                    ' and "전-음악" both become "음악" and match the same key.
                    Do While key.StartsWith("전-") : key = key.Substring(2).Trim() : Loop
                    If key <> "" Then 정본.Add(key)
                Next
            Catch
            End Try
            ' 순위 wraps ScoreRow bound to this 정본 set and is called per row below as the descending
            ' sort key.
            Dim 순위 As New XSelector(Of Dictionary(Of String, String), Integer)(Function(x) ScoreRow(x, 정본))
            Dim 결과 As New List(Of Dictionary(Of String, String))
            Dim 걸러낸 As Integer = 0
            ' GroupBy keeps groups in order of first appearance, so the result keeps the input's
            ' id order. OrderByDescending is stable, so on a score tie the earliest row of the
            ' group wins.
            For Each 그룹 In rows.GroupBy(Function(x) If(x("id"), ""))
                Dim 칸들 = 그룹.ToList()
                ' A lone row is kept without scoring.
                If 칸들.Count = 1 Then
                    결과.Add(칸들(0))
                    Continue For
                End If
                결과.Add(칸들.OrderByDescending(Function(x) 순위(x)).First())
                걸러낸 += 칸들.Count - 1
            Next
            ' The log line is written only when something was dropped. A failure to write it is
            ' ignored so filtering still returns its result.
            If 걸러낸 > 0 Then
                Try
                    File.AppendAllText(Path.Combine(Application.StartupPath, "tukteacher_dup.log"),
                        DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") & school & " — 겹친 전담 줄 " & 걸러낸 & "개 걸러냄" & vbCrLf)
                Catch
                End Try
            End If
            Return 결과
        Catch
            ' Any unexpected error returns the caller's rows as they came in rather than a partial
            ' result.
            Return rows
        End Try
    End Function
#End Region


#Region " 전담교사 시간표 "

    ''' <summary>
    ''' Returns a teacher's plan cells for one term, deduplicated on all six fields, keeping the
    ''' first occurrence. The result is cached only after a successful parse, so a Nothing from a
    ''' failed request is not cached and the next call tries the server again.
    ''' </summary>
    Public Function TukPlanLoad(sido As String, school As String,
                                year As String, hakki As String,
                                teacher As String) As List(Of Dictionary(Of String, String))
        ' Every parameter goes into the key, so any change in school, year, term or teacher misses
        ' the cache. The "tp|" prefix is the same one TukPlanSave passes to 되쓰기버리기.
        Dim key As String = "tp|" & sido & "|" & school & "|" & year & "|" & hakki & "|" & teacher
        Dim 캐시 = 되쓰기가져오기(Of List(Of Dictionary(Of String, String)))(key, 10)
        If 캐시 IsNot Nothing Then Return 캐시
        Try
            ' The school is sent through 학교이름 here, as in TukRoomUsage, while the save and bo
            ' calls send it as given.
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school),
                                 .year = If(year, ""), .hakki = If(hakki, ""), .teacher = If(teacher, "")}
            ' A Nothing reply from PostBody is passed straight back as Nothing. A reply that is
            ' not a JSON array makes EnumerateArray throw, which ends in the Catch.
            Dim json = PostBody(BaseUrl() & "/api/tuk/plan/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Dim data As New List(Of Dictionary(Of String, String))
            Dim 겹친 As Integer = 0, 본 As New HashSet(Of String)
            Using doc = JsonDocument.Parse(json)
                For Each el In doc.RootElement.EnumerateArray()
                    Dim day = GetStr(el, "day"), time = GetStr(el, "time")
                    Dim subject = GetStr(el, "subject"), grade = GetStr(el, "grade")
                    Dim cls = GetStr(el, "cls"), room = GetStr(el, "room")
                    ' The cell identity joins every field. For example, 월, 1, 3, 2, 음악, 음악실 gives
                    ' "월|1|3|2|음악|음악실", and a second identical cell is counted in 겹친 and skipped.
                    Dim 칸id As String = day & "|" & time & "|" & grade & "|" & cls & "|" & subject & "|" & room
                    If Not 본.Add(칸id) Then
                        겹친 += 1 : Continue For
                    End If
                    data.Add(New Dictionary(Of String, String) From {
                        {"day", day}, {"time", time}, {"subject", subject},
                        {"grade", grade}, {"cls", cls}, {"room", room}
                    })
                Next
            End Using
            ' Dropped duplicates are logged with school, term and teacher. Write errors are
            ' swallowed.
            If 겹친 > 0 Then
                Try
                    File.AppendAllText(Path.Combine(Application.StartupPath, "tukplan_dup.log"),
                        DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") & school & " " & hakki & " " & teacher &
                        " — 겹친 칸 " & 겹친 & "개 걸러냄" & vbCrLf)
                Catch
                End Try
            End If
            되쓰기담기(key, data)
            Return data
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the server's "count" when "ok" is true. It returns -2 when the server answers "ok"
    ''' false, with LastServerError set from "msg" if present. It returns -1 when there is no reply
    ''' or anything throws, including a cell missing one of the six keys or a reply lacking "ok" or
    ''' "count".
    ''' </summary>
    Public Function TukPlanSave(sido As String, school As String,
                                year As String, hakki As String,
                                teacher As String, jname As String,
                                maker As String, makeTime As String,
                                cells As List(Of Dictionary(Of String, String))) As Integer
        Try
            Dim lst = cells.Select(Function(c) New With {
                .day = c("day"), .time = c("time"), .subject = c("subject"),
                .grade = c("grade"), .cls = c("cls"), .room = c("room")}).ToList()
            ' Here the school goes out without 학교이름, unlike in TukPlanLoad and TukRoomUsage.
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .year = If(year, ""), .hakki = If(hakki, ""),
                                 .teacher = If(teacher, ""), .jname = If(jname, ""),
                                 .maker = If(maker, ""), .makeTime = If(makeTime, ""),
                                 .cells = lst}
            되쓰기버리기("tp|")
            ' 되쓰기버리기("tp|") runs just above, before this request, whatever the request's outcome.
            Dim json = PostBody(BaseUrl() & "/api/tuk/plan/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return -1
            Using doc = JsonDocument.Parse(json)
                If doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Return doc.RootElement.GetProperty("count").GetInt32()
                Else
                    Dim msgEl As JsonElement
                    ' When the reply has no "msg", LastServerError keeps whatever it held before.
                    If doc.RootElement.TryGetProperty("msg", msgEl) Then LastServerError = If(msgEl.GetString(), "")
                    Return -2
                End If
            End Using
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Loads the bo entries for one date and myid, with no caching. Each element becomes seven
    ''' string fields read by GetStr.
    ''' </summary>
    Public Function TukBoLoad(sido As String, school As String,
                              year As String, dateStr As String,
                              myid As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .year = If(year, ""), .[date] = If(dateStr, ""),
                                 .myid = If(myid, "")}
            Dim json = PostBody(BaseUrl() & "/api/tuk/bo/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Dim data As New List(Of Dictionary(Of String, String))
            Using doc = JsonDocument.Parse(json)
                For Each el In doc.RootElement.EnumerateArray()
                    data.Add(New Dictionary(Of String, String) From {
                        {"sort", GetStr(el, "sort")}, {"sub", GetStr(el, "sub")},
                        {"myids", GetStr(el, "myids")}, {"pay", GetStr(el, "pay")},
                        {"bigo", GetStr(el, "bigo")},
                        {"write", GetStr(el, "write")}, {"maketime", GetStr(el, "maketime")}
                    })
                Next
            End Using
            Return data
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the bo history for one target over a year, one dictionary of eight fields per element,
    ''' or Nothing on failure.
    ''' </summary>
    Public Function TukBoHistory(sido As String, school As String,
                                 year As String, target As String) _
        As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .year = If(year, ""), .target = If(target, "")}
            Dim json = PostBody(BaseUrl() & "/api/tuk/bo/history", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Dim data As New List(Of Dictionary(Of String, String))
            Using doc = JsonDocument.Parse(json)
                For Each el In doc.RootElement.EnumerateArray()
                    data.Add(New Dictionary(Of String, String) From {
                        {"date", GetStr(el, "date")}, {"myid", GetStr(el, "myid")},
                        {"time", GetStr(el, "time")}, {"sub", GetStr(el, "sub")},
                        {"pay", GetStr(el, "pay")}, {"write", GetStr(el, "write")},
                        {"maketime", GetStr(el, "maketime")}, {"bigo", GetStr(el, "bigo")}
                    })
                Next
            End Using
            Return data
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Every row must carry sort, time, sub, myids, pay and bigo, or the lookup throws and -1 is
    ''' returned. Unlike TukPlanSave, a server "ok" of false also gives -1, so callers cannot tell a
    ''' refusal from a transport failure.
    ''' </summary>
    Public Function TukBoSave(sido As String, school As String,
                              year As String, hakki As String,
                              dateStr As String, dayStr As String,
                              myid As String, writeId As String,
                              rows As List(Of Dictionary(Of String, String))) As Integer
        Try
            Dim lst = rows.Select(Function(r) New With {
                .sort = r("sort"), .time = r("time"), .[sub] = r("sub"),
                .myids = r("myids"), .pay = r("pay"), .bigo = r("bigo")}).ToList()
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .year = If(year, ""), .hakki = If(hakki, ""),
                                 .[date] = If(dateStr, ""), .day = If(dayStr, ""),
                                 .myid = If(myid, ""), .writeId = If(writeId, ""),
                                 .rows = lst}
            Dim json = PostBody(BaseUrl() & "/api/tuk/bo/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return -1
            Using doc = JsonDocument.Parse(json)
                If doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Return doc.RootElement.GetProperty("count").GetInt32()
                End If
            End Using
            ' Reached when the server answers "ok" false.
            Return -1
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Tri-state result: True or False is the server's "ok", and Nothing means no reply, unparsable
    ''' JSON or a missing "ok".
    ''' </summary>
    Public Function TukBoDelete(sido As String, school As String,
                                year As String, dateStr As String,
                                myid As String) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .year = If(year, ""), .[date] = If(dateStr, ""),
                                 .myid = If(myid, "")}
            Dim json = PostBody(BaseUrl() & "/api/tuk/bo/delete", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(json)
                Return doc.RootElement.GetProperty("ok").GetBoolean()
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Loads the per-term totals as day, time, subject and room rows; there is no year in the
    ''' request.
    ''' </summary>
    Public Function TukTotalLoad(sido As String, school As String,
                                 hakki As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .hakki = If(hakki, "")}
            Dim json = PostBody(BaseUrl() & "/api/tuk/total/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Dim data As New List(Of Dictionary(Of String, String))
            Using doc = JsonDocument.Parse(json)
                For Each el In doc.RootElement.EnumerateArray()
                    data.Add(New Dictionary(Of String, String) From {
                        {"day", GetStr(el, "day")}, {"time", GetStr(el, "time")},
                        {"subject", GetStr(el, "subject")}, {"room", GetStr(el, "room")}
                    })
                Next
            End Using
            Return data
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Every row must carry day, time, subject and room. It returns the server's "count" on success
    ''' and -1 for refusal, no reply or any exception.
    ''' </summary>
    Public Function TukTotalSave(sido As String, school As String,
                                 hakki As String,
                                 rows As List(Of Dictionary(Of String, String))) As Integer
        Try
            Dim lst = rows.Select(Function(r) New With {
                .day = r("day"), .time = r("time"),
                .subject = r("subject"), .room = r("room")}).ToList()
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .hakki = If(hakki, ""), .rows = lst}
            Dim json = PostBody(BaseUrl() & "/api/tuk/total/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return -1
            Using doc = JsonDocument.Parse(json)
                If doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Return doc.RootElement.GetProperty("count").GetInt32()
                End If
            End Using
            Return -1
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Same tri-state contract as TukBoDelete: True or False from the server's "ok", Nothing on any
    ''' failure.
    ''' </summary>
    Public Function TukTotalClear(sido As String, school As String,
                                  hakki As String) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .hakki = If(hakki, "")}
            Dim json = PostBody(BaseUrl() & "/api/tuk/total/clear", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(json)
                Return doc.RootElement.GetProperty("ok").GetBoolean()
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends the roster list as is and returns the server's "msg" on success. An "ok" of false, no
    ''' reply or an exception all give Nothing.
    ''' </summary>
    Public Function TukTeacherSync(sido As String, school As String,
                                   year As String, roster As List(Of String)) As String
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""),
                                 .year = If(year, ""),
                                 .roster = roster}
            되쓰기버리기("tt|")
            ' 되쓰기버리기("tt|") runs just above, before this post, even when the sync then fails.
            Dim json = PostBody(BaseUrl() & "/api/tuk/teacher/sync",
                                JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(json)
                If doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Return GetStr(doc.RootElement, "msg")
                End If
            End Using
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Asks the /plan/others endpoint for room occupancy by day and time for the given teacher and
    ''' term. "cnt" is read with GetAny rather than GetStr, while the other three fields use GetStr.
    ''' </summary>
    Public Function TukRoomUsage(sido As String, school As String,
                                 year As String, hakki As String,
                                 teacher As String) _
        As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school),
                                 .year = If(year, ""), .hakki = If(hakki, ""),
                                 .teacher = If(teacher, "")}
            Dim json = PostBody(BaseUrl() & "/api/tuk/plan/others", JsonSerializer.Serialize(body, _json), "application/json", False)
            If json Is Nothing Then Return Nothing
            Dim data As New List(Of Dictionary(Of String, String))
            Using doc = JsonDocument.Parse(json)
                For Each el In doc.RootElement.EnumerateArray()
                    data.Add(New Dictionary(Of String, String) From {
                        {"room", GetStr(el, "room")}, {"day", GetStr(el, "day")},
                        {"time", GetStr(el, "time")}, {"cnt", GetAny(el, "cnt")}
                    })
                Next
            End Using
            ' Results are not cached, so each call goes to the server.
            Return data
        Catch
            Return Nothing
        End Try
    End Function

#End Region


End Module
End Namespace
