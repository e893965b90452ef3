' Wraps HTTP endpoints for work records, comparison (bigyo) data, file-board posts, folder share
' owners and per-grade settings as functions on the shared EduApiClient module. Each function
' builds an anonymous object, turning Nothing string arguments into "", serializes it with the
' module's _json options, and POSTs it through PostBody to BaseUrl() plus a fixed path. The JSON
' reply is then either mapped into lists, dictionaries or tuples, or reduced to a Boolean? through
' ParseOk. Every function catches its own exceptions, so callers get Nothing (or "" from
' GradeSettingLoadDetail) instead of an exception. BigyoLoad and BigyoSave also pass owner and
' classId values through Jeondam.BigyoRoster, using the first-term rows that TukTeacher2RowsFor
' fetches.
Imports System.IO
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Services
Partial Public Module EduApiClient

    '=========================================================
    '  근무사항 저장
    '  items: ROWTEXT 딕셔너리 리스트
    '=========================================================
    Public Function WorkSave(myid As String, writer As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            ' The items list is serialized as given, so its dictionary keys become the JSON field
            ' names of each row; only myid and writer are coalesced to "".
            Dim body = New With { .myid = If(myid, ""), .writer = If(writer, ""), .items = items }
            Dim result = PostBody(BaseUrl() & "/api/work/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            ' A Boolean? result separates three cases: True or False from ParseOk, and Nothing
            ' when building, serializing or posting throws.
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  bigyo_data 로드 (필터 없이 그대로)
    '  returns: owner + x1~x16 키 딕셔너리 리스트
    '=========================================================
    Public Function BigyoLoadRaw(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
        ' Sends the same request as BigyoLoad but returns the rows without remapping owners or
        ' filtering them against the roster.
        Try
            ' The school is passed through 학교이름 before sending, while the save methods below send
            ' the school string exactly as received.
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim result = PostBody(BaseUrl() & "/api/bigyo/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))
            ' If the root is not a JSON array, EnumerateArray throws InvalidOperationException,
            ' and the Catch turns it into Nothing instead of an empty list.
            Using doc = JsonDocument.Parse(result)
                For Each el In doc.RootElement.EnumerateArray()
                    ' Every row gets the same 17 keys, owner and x1 to x16, whatever the element
                    ' holds, so callers can index any of them without checking first.
                    Dim d As New Dictionary(Of String, String)
                    d("owner") = GetStr(el, "owner")
                    For i = 1 To 16
                        d("x" & i) = GetStr(el, "x" & i)
                    Next
                    list.Add(d)
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' bigyo_data 로드 후 owner 를 명부 이름으로 바꾸고, 명부에 없는 담당 줄은 뺌.
    ''' </summary>
    Public Function BigyoLoad(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
        ' Starts from the same parsed rows as BigyoLoadRaw. The two post-processing blocks each
        ' have their own Try, so a roster failure falls back to the rows processed so far instead
        ' of failing the whole load.
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim result = PostBody(BaseUrl() & "/api/bigyo/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))
            Using doc = JsonDocument.Parse(result)
                For Each el In doc.RootElement.EnumerateArray()
                    Dim d As New Dictionary(Of String, String)
                    d("owner") = GetStr(el, "owner")
                    For i = 1 To 16
                        d("x" & i) = GetStr(el, "x" & i)
                    Next
                    list.Add(d)
                Next
            End Using

            ' ── owner 가 자리번호면 명부의 보일 이름으로 바꿈 ──
            Try
                ' The seat table is built once, outside the loop, from the first-term rows. If
                ' TukTeacher2RowsFor fails, it receives Nothing as its third argument.
                Dim rows = Jeondam.BigyoRoster.자리표(sido, school, TukTeacher2RowsFor(sido, school))
                For Each r In list
                    Dim own As String = If(r.ContainsKey("owner"), If(r("owner"), ""), "")
                    ' Trimming before the lookup lets an owner such as " 3 " reach 자리번호 in the
                    ' same form as "3".
                    own = own.Trim()
                    Dim c = Jeondam.BigyoRoster.자리번호(own)
                    ' Only owners for which 자리번호 returns a positive value are replaced; any other
                    ' owner text stays as the server sent it.
                    If c > 0 Then r("owner") = Jeondam.BigyoRoster.보일이름(own, rows)
                Next
            Catch
            End Try

            ' ── 명부 이름 집합에 없는 담당 줄 제외 (owner 빈 줄은 남김) ──
            Try
                ' This step runs after the remapping above, so it compares the display names just
                ' written into owner, not the original server values.
                Dim names = Jeondam.BigyoRoster.명부이름집합(sido, school)
                ' A Nothing or empty name set turns filtering off, and execution falls through to
                ' return the full list.
                If names IsNot Nothing AndAlso names.Count > 0 Then
                    Dim removed As Integer = 0
                    Dim filtered As New List(Of Dictionary(Of String, String))
                    For Each r In list
                        Dim own As String = If(r.ContainsKey("owner"), If(r("owner"), ""), "")
                        own = own.Trim()
                        ' Rows with a blank owner are always kept. A row whose trimmed owner is
                        ' "Kim" passes only if the set contains "Kim", with the comparison the set
                        ' itself uses.
                        If own = "" OrElse names.Contains(own) Then
                            filtered.Add(r)
                        Else
                            removed += 1   '명부에 없는 이름 → 뺌
                        End If
                    Next
                    ' The log line is written only when at least one row was dropped. It records
                    ' the school and the count, not the dropped names.
                    If removed > 0 Then
                        Try
                            ' The log goes into the application's startup folder. Any I/O error is
                            ' swallowed, so logging never changes the returned list.
                            Dim logPath = IO.Path.Combine(Application.StartupPath, "bigyo_notinroster.log")
                            IO.File.AppendAllText(logPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss ") &
                                school & " — 명부에 없는 담당 줄 " & removed & "개 뺌" & vbCrLf)
                        Catch
                        End Try
                    End If
                    ' The filtered list is returned from inside the Try; reaching the Return below
                    ' means filtering was skipped or threw.
                    Return filtered
                End If
            Catch
            End Try

            Return list
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  빅데이터 학교목록
    '  returns: 3개짜리 [시도, 학교, 집계시각]
    '=========================================================
    Public Function BigyoRefSchools(year As String) As List(Of String())
        Try
            ' Sends an empty sido and school so the request is scoped only by year.
            Dim body = New With {.sido = "", .school = "", .year = If(year, "")}
            Dim result = PostBody(BaseUrl() & "/api/bigyo/refschools",
                              JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Dim list As New List(Of String())
            Using doc = JsonDocument.Parse(result)
                For Each el In doc.RootElement.EnumerateArray()
                    ' Each entry is a fixed three-element array in the order sido, school, stamp;
                    ' callers index it by position.
                    list.Add(New String() {GetStr(el, "sido"), GetStr(el, "school"), GetStr(el, "stamp")})
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 그 학교의 1학기 분반표 행 목록. 실패 시 Nothing.
    ''' </summary>
    Private Function TukTeacher2RowsFor(sido As String, school As String) As List(Of Dictionary(Of String, String))
        ' Uses AppSettings.gYear, not any year argument of the calling function, and always asks
        ' for the "1학기" term. A bigyo load or save for another year therefore still maps against
        ' the current settings year's roster.
        Try
            Dim y As Tuple(Of String, List(Of Dictionary(Of String, String))) = TukTeacher2Load(sido, school, If(AppSettings.gYear, ""), "1학기")
            ' A Nothing tuple and an exception both end at the final Return Nothing, so callers
            ' cannot tell "no data" from "failed".
            If y IsNot Nothing Then Return y.Item2
        Catch
        End Try
        Return Nothing
    End Function

    '=========================================================
    '  bigyo_data 저장 (classId 변환 없이 그대로)
    '  items: x1~x16 키 딕셔너리 리스트
    '=========================================================
    Public Function BigyoSaveRawKey(sido As String, school As String, year As String,
                                     classId As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            ' The classId goes out unchanged (only coalesced to ""), unlike BigyoSave, which first
            ' maps it through the roster.
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .classId = If(classId, ""), .items = items}
            Dim result = PostBody(BaseUrl() & "/api/bigyo/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  bigyo_data 저장 (classId 를 분반표 저장자리로 변환)
    '=========================================================
    Public Function BigyoSave(sido As String, school As String, year As String, classId As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            ' 변환 실패 또는 빈 값이면 받은 classId 그대로 저장.
            Dim cid As String = If(classId, "")
            Try
                Dim rows = Jeondam.BigyoRoster.자리표(sido, school, TukTeacher2RowsFor(sido, school))
                ' The raw classId, possibly Nothing, is what 저장자리 receives; the coalesced cid is
                ' used only as the fallback.
                Dim mapped = Jeondam.BigyoRoster.저장자리(classId, rows)
                ' In Visual Basic, Nothing compares equal to "", so a Nothing result from 저장자리
                ' also leaves cid unchanged.
                If mapped <> "" Then cid = mapped
            Catch
            End Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .classId = cid, .items = items}
            Dim result = PostBody(BaseUrl() & "/api/bigyo/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  자료실/업무보고 조회
    '  returns: List of Dict(키 "ID", "F2~F15")
    '=========================================================
    Public Function FileList(table As String, cat As String, keyword As String, page As Integer, sido As String, school As String) As List(Of Dictionary(Of String, String))
        Try
            ' page is sent as a JSON number, and all the filter strings are coalesced to "" so the
            ' server always receives every field.
            Dim body = New With {.table = If(table, ""), .cat = If(cat, ""), .keyword = If(keyword, ""),
                                 .page = page, .sido = If(sido, ""), .school = If(school, "")}
            Dim result = PostBody(BaseUrl() & "/api/file/list", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))
            Using doc = JsonDocument.Parse(result)
                For Each el In doc.RootElement.EnumerateArray()
                    ' Each row carries the key "ID" plus F2 through F15, 15 keys in all; there is
                    ' no F1 key.
                    Dim d As New Dictionary(Of String, String)
                    d("ID") = GetStr(el, "ID")
                    For i = 2 To 15
                        d("F" & i) = GetStr(el, "F" & i)
                    Next
                    list.Add(d)
                Next
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  자료실/업무보고 건수
    '=========================================================
    Public Function FileCount(table As String, cat As String, keyword As String, sido As String, school As String) As Integer?
        Try
            Dim body = New With {.table = If(table, ""), .cat = If(cat, ""), .keyword = If(keyword, ""),
                                 .sido = If(sido, ""), .school = If(school, "")}
            Dim result = PostBody(BaseUrl() & "/api/file/count", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(result)
                Dim el As JsonElement
                ' A missing "count" falls through to Return Nothing. A non-integer "count" makes
                ' GetInt32 throw, which the Catch also turns into Nothing.
                If doc.RootElement.TryGetProperty("count", el) Then Return el.GetInt32()
            End Using
            Return Nothing
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  카테고리별 건수
    '  returns: 키 -> 건수. 실패 Nothing.
    '=========================================================
    Public Function FileCatCount(table As String, sido As String, school As String, isWork As Boolean) As Dictionary(Of String, Integer)
        Try
            Dim body = New With {.table = If(table, ""), .sido = If(sido, ""), .school = If(school, "")}
            ' isWork only chooses between two endpoint paths; the request body is identical for
            ' both.
            Dim ep = If(isWork, "/api/file/catcount/work", "/api/file/catcount")
            Dim result = PostBody(BaseUrl() & ep, JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Dim dic As New Dictionary(Of String, Integer)
            Using doc = JsonDocument.Parse(result)
                ' The root must be a JSON object whose property names are category keys. If a name
                ' repeats, the later value overwrites the earlier one.
                For Each prop In doc.RootElement.EnumerateObject()
                    ' A single non-integer value makes GetInt32 throw, and the whole dictionary is
                    ' discarded in favour of Nothing.
                    dic(prop.Name) = prop.Value.GetInt32()
                Next
            End Using
            Return dic
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  새 폴더 경로 받기
    '  returns: 폴더 경로 or Nothing
    '=========================================================
    Public Function FileNewFolder(table As String, stamp As String) As String
        Try
            Dim body = New With {.table = If(table, ""), .stamp = If(stamp, "")}
            Dim result = PostBody(BaseUrl() & "/api/file/newfolder", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(result)
                Dim folder = GetStr(doc.RootElement, "folder")
                ' An empty folder string is turned into Nothing, so callers need only one check
                ' for "no folder", whether the server sent nothing or the call failed.
                Return If(folder = "", Nothing, folder)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  첨부파일 글 insert
    '=========================================================
    Public Function FileInsert(table As String, cat As String, title As String, folder As String,
                               fileCount As String, fileNames As String, size As String,
                               subject As String, memo As String, sido As String, school As String,
                               savedAt As String, notice As String, author As String) As Boolean?
        Try
            ' fileCount and size are sent as strings, just as the caller formatted them; no
            ' numeric conversion happens here.
            Dim body = New With {.table = If(table, ""), .cat = If(cat, ""), .title = If(title, ""),
                                 .folder = If(folder, ""), .fileCount = If(fileCount, ""),
                                 .fileNames = If(fileNames, ""), .size = If(size, ""),
                                 .subject = If(subject, ""), .memo = If(memo, ""),
                                 .sido = If(sido, ""), .school = If(school, ""),
                                 .savedAt = If(savedAt, ""), .notice = If(notice, ""),
                                 .author = If(author, "")}
            Dim result = PostBody(BaseUrl() & "/api/file/insert", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  자료실 요청글 저장
    '=========================================================
    Public Function FileRequest(table As String, cat As String, title As String, memo As String,
                                sido As String, school As String, savedAt As String, author As String) As Boolean?
        Try
            Dim body = New With {.table = If(table, ""), .cat = If(cat, ""), .title = If(title, ""),
                                 .memo = If(memo, ""), .sido = If(sido, ""), .school = If(school, ""),
                                 .savedAt = If(savedAt, ""), .author = If(author, "")}
            ' Uses the same field set as FileInsert minus the folder, file and notice fields, and
            ' goes to a separate request endpoint.
            Dim result = PostBody(BaseUrl() & "/api/file/request", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  자료실/업무보고 삭제
    '=========================================================
    Public Function FileDelete(table As String, id As String, author As String) As Boolean?
        Try
            ' author is sent along with the id.
            Dim body = New With {.table = If(table, ""), .id = If(id, ""), .author = If(author, "")}
            Dim result = PostBody(BaseUrl() & "/api/file/delete", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    ' 폴더별 단일 소유자 배정 조회/설정/해제
    '=========================================================
    Public Function GetShareOwner(sido As String, school As String, year As String, item As String, grade As Integer) As Tuple(Of String, String)
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""),
                                 .item = If(item, ""), .grade = grade}
            Dim result = PostBody(BaseUrl() & "/api/shareowner/get", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(result)
                ' A tuple is returned whenever the reply parses, as (ownerId, ownerName) in that
                ' order; whatever GetStr returns for missing fields is passed through as is.
                Return Tuple.Create(GetStr(doc.RootElement, "ownerId"), GetStr(doc.RootElement, "ownerName"))
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Writes the single owner for the folder identified by sido, school, year, item and grade, the
    ''' same key that GetShareOwner and ClearShareOwner use; stamp goes along as a plain string.
    ''' </summary>
    Public Function SetShareOwner(sido As String, school As String, year As String, item As String, grade As Integer,
                                   ownerId As String, ownerName As String, stamp As String) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""),
                                 .item = If(item, ""), .grade = grade,
                                 .ownerId = If(ownerId, ""), .ownerName = If(ownerName, ""), .stamp = If(stamp, "")}
            Dim result = PostBody(BaseUrl() & "/api/shareowner/set", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends only the identifying key with no owner fields, asking the server to remove the
    ''' assignment for that folder.
    ''' </summary>
    Public Function ClearShareOwner(sido As String, school As String, year As String, item As String, grade As Integer) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""),
                                 .item = If(item, ""), .grade = grade}
            Dim result = PostBody(BaseUrl() & "/api/shareowner/clear", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

    '=========================================================
    '  학년세팅 로드
    '  GradeSettingLoad: items 의 key -> val 딕셔너리
    '=========================================================
    Public Function GradeSettingLoad(sido As String, school As String, year As String, grade As Integer) As Dictionary(Of String, String)
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .grade = grade}
            Dim result = PostBody(BaseUrl() & "/api/gradesetting/get", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Dim dict As New Dictionary(Of String, String)
            Using doc = JsonDocument.Parse(result)
                Dim apiItems As JsonElement
                ' A reply without an "items" array yields an empty dictionary rather than Nothing,
                ' so Nothing here always means the request or parse failed.
                If doc.RootElement.TryGetProperty("items", apiItems) AndAlso apiItems.ValueKind = JsonValueKind.Array Then
                    For Each el In apiItems.EnumerateArray()
                        Dim k As String = GetStr(el, "key")
                        ' Entries with an empty key are skipped. If a key repeats, the later
                        ' entry's val wins.
                        If k <> "" Then dict(k) = GetStr(el, "val")
                    Next
                End If
            End Using
            Return dict
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>가장 최근 저장자와 시각 ("저장자 · 시각", 저장자 없으면 시각만, 기록 없으면 "")</summary>
    Public Function GradeSettingLoadDetail(sido As String, school As String, year As String, grade As Integer) As String
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .grade = grade}
            ' Calls the same endpoint as GradeSettingLoad but reads each item's "time" and "who"
            ' instead of "key" and "val".
            Dim result = PostBody(BaseUrl() & "/api/gradesetting/get", JsonSerializer.Serialize(body, _json), "application/json", False)
            ' Failure and "no records" both return "", so this result is for display only and
            ' cannot signal an error.
            If result Is Nothing Then Return ""
            Dim newWho As String = ""
            Dim newTime As String = ""
            Using doc = JsonDocument.Parse(result)
                Dim apiItems As JsonElement
                If doc.RootElement.TryGetProperty("items", apiItems) AndAlso apiItems.ValueKind = JsonValueKind.Array Then
                    For Each el In apiItems.EnumerateArray()
                        Dim t As String = GetStr(el, "time")
                        ' Ordinal string comparison picks the greatest time string. It matches
                        ' chronological order only when all time strings share one fixed-width,
                        ' zero-padded format. Because the test is strictly greater, ties keep the
                        ' first item, and items with an empty time never replace the starting "".
                        If String.Compare(t, newTime, StringComparison.Ordinal) > 0 Then
                            newTime = t
                            ' who is taken from the same item as the chosen time, so the pair
                            ' always comes from one record.
                            newWho = GetStr(el, "who")
                        End If
                    Next
                End If
            End Using
            If newTime = "" Then Return ""
            ' With who "A" and time "T" the result is "A · T"; with an empty who it is just "T".
            Dim s As String = If(newWho <> "", newWho & " · ", "")
            Return s & newTime
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>값별 갯수 (Tuple 값, 카운트) 목록. 서버 응답 순서 그대로.</summary>
    Public Function GradeSettingStats(year As String, grade As Integer, key As String) As List(Of Tuple(Of String, Integer))
        Try
            ' Only year, grade and key are sent, so the counts cover all schools rather than one
            ' sido or school.
            Dim body = New With {.year = If(year, ""), .grade = grade, .key = If(key, "")}
            Dim result = PostBody(BaseUrl() & "/api/gradesetting/stats", JsonSerializer.Serialize(body, _json), "application/json", False)
            If result Is Nothing Then Return Nothing
            Dim list As New List(Of Tuple(Of String, Integer))
            Using doc = JsonDocument.Parse(result)
                Dim apiItems As JsonElement
                If doc.RootElement.TryGetProperty("items", apiItems) AndAlso apiItems.ValueKind = JsonValueKind.Array Then
                    For Each el In apiItems.EnumerateArray()
                        Dim cntNum As Integer = 0
                        Dim cEl As JsonElement
                        ' An item without "cnt" is counted as 0 instead of being skipped; a
                        ' non-integer "cnt" throws, and the whole list becomes Nothing.
                        If el.TryGetProperty("cnt", cEl) Then cntNum = cEl.GetInt32()
                        list.Add(Tuple.Create(GetStr(el, "val"), cntNum))
                    Next
                End If
            End Using
            Return list
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>값 1개 저장</summary>
    Public Function GradeSettingSave(sido As String, school As String, year As String, grade As Integer,
                                     key As String, val As String, who As String) As Boolean?
        Try
            ' Saves exactly one key/val pair per call; who is sent with it so
            ' GradeSettingLoadDetail can later report who saved it.
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""),
                                 .grade = grade, .key = If(key, ""), .val = If(val, ""), .who = If(who, "")}
            Dim result = PostBody(BaseUrl() & "/api/gradesetting/set", JsonSerializer.Serialize(body, _json), "application/json", False)
            Return ParseOk(result)
        Catch
            Return Nothing
        End Try
    End Function

End Module
End Namespace
