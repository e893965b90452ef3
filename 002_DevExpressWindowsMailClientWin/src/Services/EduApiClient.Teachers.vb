' Wraps the server's HTTP API for school timetable data: teacher slots, classes, per-term teacher
' rows, plan counts, grade and class lists, work entries, and a display of which database the
' server is using. Every call follows the same path: build an anonymous request object, serialize
' it with _json, send it through PostBody to BaseUrl(), and read the JSON reply with JsonDocument.
' Failures surface as Nothing or -1, never as an exception. A time-stamped cache in _되쓰기 is shared
' by the loaders and the save methods. Loaders read and fill it under key prefixes, and the save
' methods clear a whole prefix before they send any write.
Imports System.Collections.Concurrent
Imports System.Text.Json

Namespace Services
    Partial Public Module EduApiClient

        ' ═══════════════════════════════════════════════════════════════
        '  DB 접속정보 (어느 서버로 나가는지 — 슈퍼관리자 표시용)
        ' ═══════════════════════════════════════════════════════════════
        Public Function ServerDbInfo() As Dictionary(Of String, String)
            ' The first successful reply is kept in _dbInfo for the rest of the process. A null
            ' reply or an exception returns Nothing and leaves _dbInfo unset, so the next call
            ' asks the server again.
            If _dbInfo IsNot Nothing Then Return _dbInfo
            Try
                ' The request body is an empty JSON object, and the reply is read as three
                ' top-level fields: main, tuk and file.
                Dim resp = PostBody(BaseUrl() & "/api/dbinfo", "{}", "application/json", False)
                If resp Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(resp)
                    _dbInfo = New Dictionary(Of String, String) From {
                        {"main", GetStr(doc.RootElement, "main")},
                        {"tuk",  GetStr(doc.RootElement, "tuk")},
                        {"file", GetStr(doc.RootElement, "file")}
                    }
                End Using
            Catch
                Return Nothing
            End Try
            Return _dbInfo
        End Function

        ' 슈퍼관리자 전용 DB 표시 문자열 (WebView footer / WinForms footer)
        '   - 서버경유 시: "🔷 접속 DB: 서버경유(서버 URL) → DB 이름"
        '   - 직결 시: "🔷 접속 DB: 직결(서버경유 OFF)"
        '   - 슈퍼관리자 아니면 빈문자열 (호출 측에서 그대로 사용)
        Public Function WebDbFooter(Optional subsystem As String = "tuk") As String
            If Not AppSettings.IsSuperAdmin() Then Return ""
            Try
                ' In direct mode no server is contacted, so the fixed string is returned. In
                ' server mode, a lookup that fails or lacks the key still produces a footer,
                ' ending in "확인 실패" instead of a name. For example, subsystem "file" with info
                ' {"file": X} ends in "→ X".
                If UseServerApi() Then
                    Dim info = ServerDbInfo()
                    Dim dbname As String = "확인 실패"
                    If info IsNot Nothing AndAlso info.ContainsKey(subsystem) Then dbname = info(subsystem)
                    Return "🔷 접속 DB: 서버경유(" & BaseUrl() & ") → " & dbname
                Else
                    Return "🔷 접속 DB: 직결(서버경유 OFF)"
                End If
            Catch
                ' Any exception yields the same empty string a non-super-admin gets, so the caller
                ' never shows a partial footer.
                Return ""
            End Try
        End Function

        Public Function TukTeacherSave(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal makerId As String, ByVal slots As List(Of Dictionary(Of String, String))) As Integer
            Try
                ' Every slot must contain id, jname, sCount, subject, gCount, grade, timeNum and
                ' desc. A missing key throws KeyNotFoundException, which the Catch turns into -1.
                ' Only room is optional and defaults to an empty string.
                Dim lst = slots.Select(Function(s) New With {.id = s("id"), .jname = s("jname"), .sCount = s("sCount"), .subject = s("subject"), .gCount = s("gCount"), .grade = s("grade"), .timeNum = s("timeNum"), .desc = s("desc"), .room = If(s.ContainsKey("room"), s("room"), "")}).ToList()
                ' school is sent as given here, whereas the load and count methods pass it through
                ' 학교이름 first.
                Dim req = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .makerId = If(makerId, ""), .slots = lst}
                되쓰기버리기("tt|")
                ' The "tt|" entries were already dropped on the line above, so even a save that
                ' fails or returns -1 clears them.
                Dim body = PostBody(BaseUrl() & "/api/tuk/teacher/save", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return -1
                Using doc = JsonDocument.Parse(body)
                    ' Success needs "ok" true and an integer "count". A missing property throws
                    ' and becomes -1, so -1 means any failure while 0 is a real count.
                    If doc.RootElement.GetProperty("ok").GetBoolean() Then Return doc.RootElement.GetProperty("count").GetInt32()
                End Using
                Return -1
            Catch
                Return -1
            End Try
        End Function

        Public Function TukClassSave(ByVal sido As String, ByVal school As String, ByVal rooms As List(Of Dictionary(Of String, String))) As Integer
            Try
                ' count goes through Val and then CInt, so leading digits are kept and rounding is
                ' banker's. Examples: "3" gives 3, "2.6" gives 3, "2.5" gives 2, "x" gives 0, and
                ' a missing key gives 1. name is required, and desc defaults to an empty string.
                Dim lst = rooms.Select(Function(r) New With {.name = r("name"), .count = CInt(Val(If(r.ContainsKey("count"), r("count"), "1"))), .desc = If(r.ContainsKey("desc"), r("desc"), "")}).ToList()
                Dim req = New With {.sido = If(sido, ""), .school = If(school, ""), .rooms = lst}
                ' Unlike the other save methods, this one clears no cache prefix before posting.
                Dim body = PostBody(BaseUrl() & "/api/tuk/class/save", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return -1
                Using doc = JsonDocument.Parse(body)
                    If doc.RootElement.GetProperty("ok").GetBoolean() Then Return doc.RootElement.GetProperty("count").GetInt32()
                End Using
                ' The same result convention as TukTeacherSave applies: the server's count on ok,
                ' otherwise -1.
                Return -1
            Catch
                Return -1
            End Try
        End Function

        Public Function TukPlanTeachers(ByVal sido As String, ByVal school As String, ByVal year As String) As List(Of Dictionary(Of String, String))
            Try
                ' The reply root must be a JSON array. An object root makes EnumerateArray throw,
                ' and the Catch returns Nothing.
                Dim req = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
                Dim body = PostBody(BaseUrl() & "/api/tuk/plan/teachers", JsonSerializer.Serialize(req, _json), "application/json", False)
                ' A null reply returns Nothing, while an empty array returns an empty list.
                ' Callers can therefore tell "no answer" apart from "no teachers".
                If body Is Nothing Then Return Nothing
                Dim lst As New List(Of Dictionary(Of String, String))
                Using doc = JsonDocument.Parse(body)
                    For Each row In doc.RootElement.EnumerateArray
                        ' cnt is read with GetAny rather than GetStr. Each row becomes a
                        ' dictionary with the keys teacher, tname, hakki and cnt.
                        lst.Add(New Dictionary(Of String, String) From {{"teacher", GetStr(row, "teacher")}, {"tname", GetStr(row, "tname")}, {"hakki", GetStr(row, "hakki")}, {"cnt", GetAny(row, "cnt")}})
                    Next
                End Using
                Return lst
            Catch
                Return Nothing
            End Try
        End Function

        Public Function TukTeacher2Load(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal hakki As String) As Tuple(Of String, List(Of Dictionary(Of String, String)))
            ' The key is built from the raw arguments, not from 학교이름(school). VB's & turns Nothing
            ' into an empty string, so sido Nothing gives a key starting "t2||".
            Dim 키 As String = "t2|" & sido & "|" & school & "|" & year & "|" & hakki
            ' Entries are served for at most 10 seconds after they are stored. The cached Tuple
            ' and list are the same objects every caller receives, so a caller that edits the list
            ' changes what others see within that window.
            Dim 캐시 = 되쓰기가져오기(Of Tuple(Of String, List(Of Dictionary(Of String, String))))(키, 10)
            If 캐시 IsNot Nothing Then Return 캐시
            Try
                Dim req = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, ""), .hakki = If(hakki, "")}
                Dim body = PostBody(BaseUrl() & "/api/tuk/teacher2/load", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(body)
                    Dim useHakki As String = GetStr(doc.RootElement, "useHakki")
                    Dim lst As New List(Of Dictionary(Of String, String))
                    Dim rowsEl As JsonElement = Nothing
                    ' rows is optional. If it is absent, the result is useHakki with an empty
                    ' list, and that result is still cached.
                    If doc.RootElement.TryGetProperty("rows", rowsEl) Then
                        For Each row In rowsEl.EnumerateArray
                            lst.Add(New Dictionary(Of String, String) From {{"num", GetAny(row, "num")}, {"sisu", GetStr(row, "sisu")}, {"makeName", GetStr(row, "makeName")}, {"makeTime", GetStr(row, "makeTime")}, {"id", GetStr(row, "id")}, {"jname", GetStr(row, "jname")}, {"subject", GetStr(row, "subject")}, {"grade", GetStr(row, "grade")}, {"timeNum", GetStr(row, "timeNum")}})
                        Next
                    End If
                    ' Only a fully parsed result reaches the cache, because a parse exception
                    ' jumps to the Catch before 되쓰기담기 runs.
                    Dim result = Tuple.Create(useHakki, lst)
                    되쓰기담기(키, result)
                    Return result
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        Public Function TukTeacher2Save(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal hakki As String, ByVal rows As List(Of Dictionary(Of String, String))) As Integer
            Try
                ' Every row must carry all twelve keys, from num through sisu. One missing key
                ' aborts the whole save with -1 before anything is posted, but the "t2|" cache is
                ' cleared only after this mapping succeeds.
                Dim lst = rows.Select(Function(r) New With {.num = r("num"), .id = r("id"), .jname = r("jname"), .sCount = r("sCount"), .subject = r("subject"), .gCount = r("gCount"), .grade = r("grade"), .timeNum = r("timeNum"), .desc = r("desc"), .makeName = r("makeName"), .makeTime = r("makeTime"), .sisu = r("sisu")}).ToList()
                Dim req = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .hakki = If(hakki, ""), .rows = lst}
                되쓰기버리기("t2|")
                Dim body = PostBody(BaseUrl() & "/api/tuk/teacher2/save", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return -1
                Using doc = JsonDocument.Parse(body)
                    If doc.RootElement.GetProperty("ok").GetBoolean() Then Return doc.RootElement.GetProperty("count").GetInt32()
                End Using
                Return -1
            Catch
                Return -1
            End Try
        End Function

        Public Function TukTeacher2UpdateRows(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal hakki As String, ByVal rows As List(Of Dictionary(Of String, String))) As Integer
            Try
                ' Only num, makeName, makeTime and sisu are taken from each row; the other fields
                ' are sent as empty strings. So rows here need just those four keys.
                Dim lst = rows.Select(Function(r) New With {.num = r("num"), .id = "", .jname = "", .sCount = "", .subject = "", .gCount = "", .grade = "", .timeNum = "", .desc = "", .makeName = r("makeName"), .makeTime = r("makeTime"), .sisu = r("sisu")}).ToList()
                Dim req = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .hakki = If(hakki, ""), .rows = lst}
                되쓰기버리기("t2|")
                ' The updrows endpoint shares the save reply format and the -1 failure convention.
                Dim body = PostBody(BaseUrl() & "/api/tuk/teacher2/updrows", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return -1
                Using doc = JsonDocument.Parse(body)
                    If doc.RootElement.GetProperty("ok").GetBoolean() Then Return doc.RootElement.GetProperty("count").GetInt32()
                End Using
                Return -1
            Catch
                Return -1
            End Try
        End Function

        Public Function TukTeacher2Count(ByVal sido As String, ByVal school As String, ByVal year As String) As Tuple(Of Integer, Integer)
            Try
                Dim req = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
                Dim body = PostBody(BaseUrl() & "/api/tuk/teacher2/count", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return Nothing
                Using doc = JsonDocument.Parse(body)
                    ' The reply must hold integers h1 and h2. If either is missing or not an
                    ' integer, the method returns Nothing instead of a partial tuple.
                    Dim h1 As Integer = doc.RootElement.GetProperty("h1").GetInt32()
                    Return Tuple.Create(h1, doc.RootElement.GetProperty("h2").GetInt32())
                End Using
            Catch
                Return Nothing
            End Try
        End Function

        Public Function TukRealCount(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal hakki As String) As List(Of Dictionary(Of String, String))
            Try
                Dim req = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, ""), .hakki = If(hakki, "")}
                ' Same reply format as TukPlanTeachers: a top-level array, each row turned into a
                ' dictionary with teacher, grade, cls and cnt (cnt read with GetAny). A null reply
                ' or an error gives Nothing.
                Dim body = PostBody(BaseUrl() & "/api/tuk/plan/realcount", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return Nothing
                Dim lst As New List(Of Dictionary(Of String, String))
                Using doc = JsonDocument.Parse(body)
                    For Each row In doc.RootElement.EnumerateArray
                        lst.Add(New Dictionary(Of String, String) From {{"teacher", GetStr(row, "teacher")}, {"grade", GetStr(row, "grade")}, {"cls", GetStr(row, "cls")}, {"cnt", GetAny(row, "cnt")}})
                    Next
                End Using
                Return lst
            Catch
                Return Nothing
            End Try
        End Function

        Public Function TukPlanDupCount(ByVal sido As String, ByVal school As String, ByVal year As String) As Integer
            Try
                Dim req = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
                Dim body = PostBody(BaseUrl() & "/api/tuk/plan/dupcount", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return -1
                Using doc = JsonDocument.Parse(body)
                    ' The method returns the integer "dup" field. A null reply or a missing field
                    ' returns -1, which callers can tell apart from a real zero.
                    Return doc.RootElement.GetProperty("dup").GetInt32()
                End Using
            Catch
                Return -1
            End Try
        End Function

        Public Function TukPlanClashCount(ByVal sido As String, ByVal school As String, ByVal year As String) As Integer
            Try
                Dim req = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
                Dim body = PostBody(BaseUrl() & "/api/tuk/plan/clashcount", JsonSerializer.Serialize(req, _json), "application/json", False)
                If body Is Nothing Then Return -1
                Using doc = JsonDocument.Parse(body)
                    ' Same contract as TukPlanDupCount, reading "clash" instead.
                    Return doc.RootElement.GetProperty("clash").GetInt32()
                End Using
            Catch
                Return -1
            End Try
        End Function

        ' ═══════════════════════════════════════════════════════════════
        '  되쓰기 캐싱
        '  수정 시점에 관련 캐시 키 제거 → 다음 로드/관련 화면에 새 데이터 반영
        ' ═══════════════════════════════════════════════════════════════
        Private ReadOnly _되쓰기 As New ConcurrentDictionary(Of String, Tuple(Of DateTime, Object))

        ' 유효 캐시 가져오기 (만료 또는 없으면 Nothing)
        Private Function 되쓰기가져오기(Of T As Class)(ByVal 키 As String, ByVal 초 As Integer) As T
            Try
                Dim e As Tuple(Of DateTime, Object) = Nothing
                ' An entry is valid while its age in seconds is at or below 초. Stored at 09:00:00
                ' with 초 = 10, it is returned at 09:00:10 and missed at 09:00:11. Expired entries
                ' are skipped but not removed, and they are overwritten on the next store.
                If _되쓰기.TryGetValue(키, e) AndAlso e IsNot Nothing AndAlso (DateTime.Now - e.Item1).TotalSeconds <= 초 Then
                    ' A stored value of another type becomes Nothing through TryCast, so it
                    ' behaves like a miss.
                    Return TryCast(e.Item2, T)
                End If
            Catch
            End Try
            Return Nothing
        End Function

        ' 새로 로드된 결과를 캐시 등록 (시점 기록)
        Private Sub 되쓰기담기(ByVal 키 As String, ByVal 값 As Object)
            Try
                ' Nothing is never stored, which keeps a null result from looking like a cache
                ' hit. Storing under an existing key replaces the value and resets its age.
                If 값 Is Nothing Then Return
                _되쓰기(키) = Tuple.Create(DateTime.Now, 값)
            Catch
            End Try
        End Sub

        ' 앞머리 일치 키 전부 제거 (저장/수정 직후 호출)
        Private Sub 되쓰기버리기(ByVal 앞머리 As String)
            Try
                ' The matching keys are copied to a list before removing any, so the dictionary is
                ' not changed while it is being enumerated. A key added by another thread after
                ' this snapshot survives the clear.
                Dim ks As List(Of String) = _되쓰기.Keys.Where(Function(k) k.StartsWith(앞머리)).ToList()
                For Each k As String In ks
                    Dim o As Tuple(Of DateTime, Object) = Nothing
                    ' A key that another thread removed first just makes TryRemove return False,
                    ' which is harmless here.
                    _되쓰기.TryRemove(k, o)
                Next
            Catch
            End Try
        End Sub

        Public Function GradeClassLoad(ByVal sido As String, ByVal school As String) As List(Of Dictionary(Of String, String))
            Dim 키 As String = "gc|" & sido & "|" & school
            ' Grade and class lists stay cached for 60 seconds, under a key built from the raw
            ' sido and school. GradeClassSave clears them.
            Dim 캐시 = 되쓰기가져오기(Of List(Of Dictionary(Of String, String)))(키, 60)
            If 캐시 IsNot Nothing Then Return 캐시
            Try
                Dim body = PostBody(BaseUrl() & "/api/gradeclass/load", JsonSerializer.Serialize(New With {.sido = If(sido, ""), .school = 학교이름(school)}, _json), "application/json", False)
                If body Is Nothing Then Return Nothing
                Dim lst As New List(Of Dictionary(Of String, String))
                Using doc = JsonDocument.Parse(body)
                    For Each row In doc.RootElement.EnumerateArray
                        Dim d As New Dictionary(Of String, String)
                        ' The server's "cls" field is stored under "class", so callers use "class"
                        ' while the request layer reads "cls".
                        d("grade") = GetStr(row, "grade") : d("class") = GetStr(row, "cls") : d("sort") = GetStr(row, "sort") : d("mbId") = GetStr(row, "mbId") : d("updtDt") = GetStr(row, "updtDt")
                        lst.Add(d)
                    Next
                End Using
                되쓰기담기(키, lst)
                Return lst
            Catch
                Return Nothing
            End Try
        End Function
        Public Function GradeClassSave(ByVal sido As String, ByVal school As String, ByVal mbId As String, ByVal now As String, ByVal year As String, ByVal items As List(Of Dictionary(Of String, String))) As Boolean?
            Try
                ' items go to the serializer as they are, with no key checks. Whatever each
                ' dictionary holds is sent.
                Dim req = New With {.sido = If(sido, ""), .school = If(school, ""), .mbId = If(mbId, ""), .now = If(now, ""), .year = If(year, ""), .items = items}
                되쓰기버리기("gc|")
                Dim body = PostBody(BaseUrl() & "/api/gradeclass/save", JsonSerializer.Serialize(req, _json), "application/json", False)
                ' ParseOk decides the result from the reply. An exception during the request gives
                ' Nothing.
                Return ParseOk(body)
            Catch
                Return Nothing
            End Try
        End Function
        Public Function WorkLoad(ByVal myid As String) As List(Of Dictionary(Of String, String))
            Try
                ' Nothing is cached here, so every call goes to the server. The result is a list
                ' of dictionaries with the keys num, bu, bigo and writer, or Nothing when the
                ' reply is null or cannot be parsed.
                Dim body = PostBody(BaseUrl() & "/api/work/load", JsonSerializer.Serialize(New With {.myid = If(myid, "")}, _json), "application/json", False)
                If body Is Nothing Then Return Nothing
                Dim lst As New List(Of Dictionary(Of String, String))
                Using doc = JsonDocument.Parse(body)
                    For Each row In doc.RootElement.EnumerateArray
                        Dim d As New Dictionary(Of String, String)
                        d("num") = GetStr(row, "num") : d("bu") = GetStr(row, "bu") : d("bigo") = GetStr(row, "bigo") : d("writer") = GetStr(row, "writer")
                        lst.Add(d)
                    Next
                End Using
                Return lst
            Catch
                Return Nothing
            End Try
        End Function
    End Module
End Namespace
