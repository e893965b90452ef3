' Wraps a group of JSON POST endpoints under BaseUrl() that load and save per-school, per-year
' schedule records. Each function builds an anonymous request body with null strings replaced by
' "", serializes it with _json, and posts it through PostBody. Loaders turn the top-level JSON
' array into a List of string dictionaries whose keys are fixed per endpoint. Savers report
' through ParseOk, or through a count in SijeongSave. Every public function catches all exceptions
' and turns them into Nothing, or -1 for SijeongSave. Most loaders pass the school name through
' 학교이름, while the savers and LoadYearSigan send it unchanged.
Option Strict On

Imports System.Collections.Generic
Imports System.Text.Json
Imports System.Linq

Namespace Services
Partial Public Module EduApiClient

    ''' <summary>
    ''' Returns Nothing both when PostBody yields Nothing and when anything throws, including a
    ''' response whose root is not an array, because EnumerateArray then throws. An empty array
    ''' gives an empty list, so callers can tell "no data" apart from "call failed".
    ''' </summary>
    Public Function LoadHangsa(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
        Try
            ' The school name is normalized here, so "한빛" and "한빛초" both reach the server as
            ' "한빛초등학교".
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim res As String = PostBody(BaseUrl() & "/api/hangsa/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            ' The Using block disposes the JsonDocument before returning, which is safe because
            ' every value is copied out as a string first.
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    Dim row As New Dictionary(Of String, String)()
                    ' The bounds are inclusive, so every row carries exactly 26 keys, "x1" through
                    ' "x26", whatever properties the element actually has.
                    For i As Integer = 1 To 26
                        row("x" & i) = GetStr(el, "x" & i)
                    Next
                    list.Add(row)
                Next
            End Using
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Three-state result: Nothing when an exception is thrown, otherwise whatever ParseOk makes of
    ''' the response. Items are serialized as given, with no normalization.
    ''' </summary>
    Public Function SaveHangsa(sido As String, school As String, year As String, stamp As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            ' School goes out unnormalized, unlike in LoadHangsa, so the caller must pass the same
            ' form the server stores.
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .stamp = If(stamp, ""), .items = items}
            Return ParseOk(PostBody(BaseUrl() & "/api/hangsa/save", JsonSerializer.Serialize(body, _json), "application/json", False))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same request shape as SaveHangsa, posted to the per-teacher jeondam endpoint.
    ''' </summary>
    Public Function SaveJeondamYear(sido As String, school As String, year As String, stamp As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .stamp = If(stamp, ""), .items = items}
            Return ParseOk(PostBody(BaseUrl() & "/api/jeondam/teacher/save", JsonSerializer.Serialize(body, _json), "application/json", False))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Maps the server's English field names to Korean dictionary keys. Callers and the matching
    ''' save must use these exact keys.
    ''' </summary>
    Public Function LoadJeondamYear(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim res As String = PostBody(BaseUrl() & "/api/jeondam/teacher/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    Dim row As New Dictionary(Of String, String)()
                    ' This loader returns seven keys. It is the only one of the three similar
                    ' loaders that includes 교사id (teacherId).
                    row("학년") = GetStr(el, "hak")
                    row("반") = GetStr(el, "ban")
                    row("학기") = GetStr(el, "semester")
                    row("교사명") = GetStr(el, "teacher")
                    row("데이터") = GetStr(el, "data")
                    row("교사id") = GetStr(el, "teacherId")
                    row("시각") = GetStr(el, "stamp")
                    list.Add(row)
                Next
            End Using
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Same body shape as the other savers, posted to the yearsigan save endpoint.
    ''' </summary>
    Public Function SaveYearSigan(sido As String, school As String, year As String, stamp As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .stamp = If(stamp, ""), .items = items}
            Return ParseOk(PostBody(BaseUrl() & "/api/yearsigan/save", JsonSerializer.Serialize(body, _json), "application/json", False))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Semester is optional; both the default and a null argument are sent as "". The school is
    ''' passed raw here, unlike the other loaders.
    ''' </summary>
    Public Function LoadYearSigan(sido As String, school As String, year As String, Optional semester As String = "") As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .semester = If(semester, "")}
            Dim res As String = PostBody(BaseUrl() & "/api/yearsigan/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    ' Six keys per row: no 교사id, but 시각 (stamp) is kept.
                    Dim row As New Dictionary(Of String, String)()
                    row("학년") = GetStr(el, "hak")
                    row("반") = GetStr(el, "ban")
                    row("학기") = GetStr(el, "semester")
                    row("교사명") = GetStr(el, "teacher")
                    row("데이터") = GetStr(el, "data")
                    row("시각") = GetStr(el, "stamp")
                    list.Add(row)
                Next
            End Using
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Posts to the "jeondamt" path, which is separate from the teacher endpoint used by
    ''' SaveJeondamYear.
    ''' </summary>
    Public Function SaveYearSiganJeondam(sido As String, school As String, year As String, stamp As String, items As List(Of Dictionary(Of String, String))) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .stamp = If(stamp, ""), .items = items}
            Return ParseOk(PostBody(BaseUrl() & "/api/yearsigan/jeondamt/save", JsonSerializer.Serialize(body, _json), "application/json", False))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Rows carry only five keys, with no stamp and no teacher id.
    ''' </summary>
    Public Function LoadYearSiganJeondam(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim res As String = PostBody(BaseUrl() & "/api/yearsigan/jeondamt/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    Dim row As New Dictionary(Of String, String)()
                    row("학년") = GetStr(el, "hak")
                    row("반") = GetStr(el, "ban")
                    row("학기") = GetStr(el, "semester")
                    row("교사명") = GetStr(el, "teacher")
                    row("데이터") = GetStr(el, "data")
                    list.Add(row)
                Next
            End Using
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Sends only identifying fields plus the stamp, with no item list.
    ''' </summary>
    Public Function SaveSisuStamp(sido As String, school As String, year As String, stamp As String) As Boolean?
        Try
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .stamp = If(stamp, "")}
            Return ParseOk(PostBody(BaseUrl() & "/api/sisu/stamp/save", JsonSerializer.Serialize(body, _json), "application/json", False))
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Three outcomes: Nothing when there is no response or an exception is thrown, "" when the
    ''' response has no "stamp" property or it is JSON null, otherwise the stamp text. A numeric
    ''' stamp makes GetString throw, which ends as Nothing. hak is sent as a JSON number, 0 by
    ''' default.
    ''' </summary>
    Public Function GetRawStamp(table As String, sido As String, school As String, year As String, Optional hak As Integer = 0) As String
        Try
            Dim body = New With {.table = If(table, ""), .sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .hak = hak}
            Dim res As String = PostBody(BaseUrl() & "/api/share/rawstamp", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Using doc As JsonDocument = JsonDocument.Parse(res)
                Dim stampEl As JsonElement
                If doc.RootElement.TryGetProperty("stamp", stampEl) Then
                    Return If(stampEl.GetString(), "")
                End If
                Return ""
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Takes no year; each row keeps only name, start and end.
    ''' </summary>
    Public Function SijeongOldLoad(sido As String, school As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school)}
            Dim res As String = PostBody(BaseUrl() & "/api/sijeong/old", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    list.Add(New Dictionary(Of String, String) From {
                        {"name", GetStr(el, "name")},
                        {"start", GetStr(el, "start")},
                        {"end", GetStr(el, "end")}
                    })
                Next
            End Using
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Numeric-looking fields are read with GetAny and text fields with GetStr. The eleven keys
    ''' match the ones SijeongSave reads back, so a loaded row can be saved unchanged.
    ''' </summary>
    Public Function SijeongLoad(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim res As String = PostBody(BaseUrl() & "/api/sijeong/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    list.Add(New Dictionary(Of String, String) From {
                        {"grade", GetAny(el, "grade")},
                        {"cls", GetAny(el, "cls")},
                        {"first", GetStr(el, "first")},
                        {"suup", GetAny(el, "suup")},
                        {"swim", GetAny(el, "swim")},
                        {"noli", GetAny(el, "noli")},
                        {"lunch", GetStr(el, "lunch")},
                        {"lunchLen", GetAny(el, "lunchLen")},
                        {"p5", GetStr(el, "p5")},
                        {"maxP", GetAny(el, "maxP")},
                        {"lunchP", GetAny(el, "lunchP")}
                    })
                Next
            End Using
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function MealGet(sido As String, school As String, ymd As String) As Dictionary(Of String, String)
        Try
            ' The property is written as .[date] because Date is a Visual Basic keyword; it still
            ' serializes as "date".
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .[date] = If(ymd, "")}
            Dim res As String = PostBody(BaseUrl() & "/api/meal/get", JsonSerializer.Serialize(body, _json), "application/json", False)
            ' Unlike the other loaders, a blank or whitespace response returns Nothing directly
            ' instead of failing in JsonDocument.Parse.
            If String.IsNullOrWhiteSpace(res) Then Return Nothing
            Using doc As JsonDocument = JsonDocument.Parse(res)
                Dim root As JsonElement = doc.RootElement
                If Not (root.ValueKind = JsonValueKind.Object) Then Return Nothing
                Dim found As JsonElement
                ' Only a literal JSON true counts; a missing "found", false, or the string "true"
                ' all return Nothing.
                If Not root.TryGetProperty("found", found) OrElse Not (found.ValueKind = JsonValueKind.True) Then Return Nothing
                Return New Dictionary(Of String, String) From {
                    {"menu", GetStr(root, "menu")},
                    {"kcal", GetStr(root, "kcal")},
                    {"source", GetStr(root, "source")},
                    {"date", GetStr(root, "date")}
                }
            End Using
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns -1 for null rows, no response, "ok": false, or any exception. It returns the
    ''' server's "count" when present and 0 otherwise.
    ''' </summary>
    Public Function SijeongSave(sido As String, school As String, year As String, rows As List(Of Dictionary(Of String, String))) As Integer
        Try
            If rows Is Nothing Then Return -1
            ' Val reads the leading numeric part, so "3반" becomes 3 and "" or "abc" become 0. CInt
            ' then rounds half to even, so "2.5" becomes 2. A value too large for Integer throws
            ' OverflowException, and the whole call returns -1. lunchP falls back to 4 only when
            ' its text is exactly "" (missing key or null value); "0" stays 0, and " " gives 0
            ' because 홀 does not trim.
            Dim items = rows.Select(Function(d) New With {
                .grade = CInt(Val(홀(d, "grade"))),
                .cls = CInt(Val(홀(d, "cls"))),
                .first = 홀(d, "first"),
                .suup = CInt(Val(홀(d, "suup"))),
                .swim = CInt(Val(홀(d, "swim"))),
                .noli = CInt(Val(홀(d, "noli"))),
                .lunch = 홀(d, "lunch"),
                .lunchLen = CInt(Val(홀(d, "lunchLen"))),
                .p5 = 홀(d, "p5"),
                .maxP = CInt(Val(홀(d, "maxP"))),
                .lunchP = If(홀(d, "lunchP") = "", 4, CInt(Val(홀(d, "lunchP"))))
            }).ToArray()
            ' The rows array replaces the raw dictionaries, so only these eleven fields are sent
            ' and any other keys in the input are dropped.
            Dim body = New With {.sido = If(sido, ""), .school = If(school, ""), .year = If(year, ""), .rows = items}
            Dim res As String = PostBody(BaseUrl() & "/api/sijeong/save", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return -1
            Using doc As JsonDocument = JsonDocument.Parse(res)
                Dim okEl As JsonElement
                ' Only an explicit false fails here; a missing or true "ok" moves on to the count
                ' check.
                If doc.RootElement.TryGetProperty("ok", okEl) AndAlso okEl.ValueKind = JsonValueKind.False Then
                    Return -1
                End If
                Dim countEl As JsonElement
                If doc.RootElement.TryGetProperty("count", countEl) Then
                    ' For example, "count": 5 returns 5. A non-integer count makes GetInt32 throw,
                    ' and the call returns -1.
                    Return countEl.GetInt32()
                End If
            End Using
            ' Reached when the response has no "count" (for example {"ok": true}), so 0 means
            ' "accepted without a count", not failure.
            Return 0
        Catch ex As Exception
            Return -1
        End Try
    End Function

    ''' <summary>
    ''' Never returns Nothing: a null dictionary, a missing key, or a null value all give "". That
    ''' keeps the Val and "" comparisons in SijeongSave free of null checks.
    ''' </summary>
    Private Function 홀(d As Dictionary(Of String, String), k As String) As String
        Dim v As String = Nothing
        If d IsNot Nothing AndAlso d.TryGetValue(k, v) Then
            Return If(v, "")
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Trims the name and ensures the "초등학교" suffix: "한빛" becomes "한빛초등학교", "한빛초" becomes "한빛초등학교",
    ''' and "한빛초등학교" is unchanged. A null or blank name yields "" with no suffix added.
    ''' </summary>
    Private Function 학교이름(school As String) As String
        Dim s As String = If(school, "").Trim()
        If s = "" Then
            Return s
        ElseIf s.EndsWith("초등학교") Then
            Return s
        ElseIf s.EndsWith("초") Then
            Return s & "등학교"
        Else
            Return s & "초등학교"
        End If
    End Function

    ''' <summary>
    ''' Drops later rows whose trimmed name has already been seen, so the first occurrence wins,
    ''' keeping its untrimmed text. The HashSet uses the default case-sensitive comparer.
    ''' </summary>
    Public Function TukClassLoad(sido As String, school As String) As List(Of Dictionary(Of String, String))
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school)}
            Dim res As String = PostBody(BaseUrl() & "/api/tuk/class/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Dim seen As New HashSet(Of String)()
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    If Not seen.Add(GetStr(el, "name").Trim()) Then Continue For
                    list.Add(New Dictionary(Of String, String) From {
                        {"name", GetStr(el, "name")},
                        {"count", GetAny(el, "count")},
                        {"desc", GetStr(el, "desc")}
                    })
                Next
            End Using
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Public Function TukTeacherLoad(sido As String, school As String, year As String) As List(Of Dictionary(Of String, String))
        ' The key is built from the raw arguments, with null joining as "". For example ("A", "B",
        ' "C") gives "tt|A|B|C". Because the school is not normalized here, "한빛" and "한빛초" get
        ' separate cache entries even though both send the same request.
        Dim cacheKey As String = "tt|" & sido & "|" & school & "|" & year
        ' The cache read happens outside the Try, so an exception from it reaches the caller. A
        ' non-Nothing hit skips the network call entirely.
        Dim cached As List(Of Dictionary(Of String, String)) = 되쓰기가져오기(Of List(Of Dictionary(Of String, String)))(cacheKey, 10)
        If cached IsNot Nothing Then Return cached
        Try
            Dim body = New With {.sido = If(sido, ""), .school = 학교이름(school), .year = If(year, "")}
            Dim res As String = PostBody(BaseUrl() & "/api/tuk/teacher/load", JsonSerializer.Serialize(body, _json), "application/json", False)
            ' Failed loads return before 되쓰기담기 is called, so Nothing is never cached and the next
            ' call retries the request.
            If res Is Nothing Then Return Nothing
            Dim list As New List(Of Dictionary(Of String, String))()
            Using doc As JsonDocument = JsonDocument.Parse(res)
                For Each el As JsonElement In doc.RootElement.EnumerateArray()
                    list.Add(New Dictionary(Of String, String) From {
                        {"id", GetStr(el, "id")},
                        {"name", GetStr(el, "name")},
                        {"subjects", GetStr(el, "subjects")},
                        {"grades", GetStr(el, "grades")},
                        {"makeName", GetStr(el, "makeName")},
                        {"makeTime", GetStr(el, "makeTime")},
                        {"timeNum", GetStr(el, "timeNum")},
                        {"desc", GetStr(el, "desc")},
                        {"sCount", GetStr(el, "sCount")},
                        {"gCount", GetStr(el, "gCount")},
                        {"room", GetStr(el, "room")}
                    })
                Next
            End Using
            ' The list is replaced by the result of 전담슬롯정본만 before caching, so cached hits and
            ' fresh loads return the same processed form.
            list = 전담슬롯정본만(list, sido, school)
            되쓰기담기(cacheKey, list)
            Return list
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
End Namespace
