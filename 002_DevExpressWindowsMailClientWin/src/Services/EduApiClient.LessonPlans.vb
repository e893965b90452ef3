' Client calls for the lesson-planning features. Each public function builds an anonymous request
' object and serializes it with the shared _json options. It posts the result through PostBody to
' a path under BaseUrl() and reads the reply with JsonDocument. A reply is used only when PostBody
' returns a body and the root "ok" is true; otherwise each function returns its own failure value
' (Nothing, an empty collection, or a tuple carrying a message). The AI-backed calls KanAiMatch,
' LessonMake and CurriGenerate also send region, school, login id and machine name, and they pass
' True as PostBody's last argument where the lookups pass False.
Imports System.Text.Json

Namespace Services
Partial Public Module EduApiClient

#Region "확인영역 사전 (kandict)"

    ''' 사전 조회 — 학년(필수)·과목(빈문자=전체)·주제·확인영역 필터(빈문자=전체), area=2자리 prefix
    ''' 학년·과목·주제·영역·학교수·학생수·비율·빈도·시수·의미범위 표. 미설치/실패=Nothing.
    Public Function KanDictGet(ByVal grade As Integer, ByVal subject As String,
                               Optional ByVal topic As String = "",
                               Optional ByVal area As String = "") As DataTable
        ' Any exception lands in the catch and yields Nothing, so callers cannot tell failure
        ' causes apart. That includes a network error, bad JSON, or a reply with no "ok" key,
        ' since GetProperty throws KeyNotFoundException.
        Try
            ' Null arguments are sent as empty strings rather than JSON null, so the request
            ' always carries all four keys.
            Dim req = New With
                {.grade = grade, .subject = If(subject, ""), .topic = If(topic, ""), .area = If(area, "")}
            Dim body = PostBody(BaseUrl() & "/api/kandict/get", JsonSerializer.Serialize(req, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            ' Using disposes the parsed document even when a Return inside the block leaves early.
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                ' This array fixes both the DataTable column order and the JSON keys read from
                ' each item, so a reply key must match a column name exactly to be picked up.
                Dim cols As String() = {"area", "grade", "subject", "topic",
                                        "schools", "holders", "rate", "freq", "sisu", "cha"}
                Dim dt As New DataTable
                ' Every column is typed String whatever the JSON type is; GetAny supplies the
                ' value for each cell.
                For Each c In cols : dt.Columns.Add(c, GetType(String)) : Next
                Dim items As New JsonElement
                ' A missing or non-array "items" is not treated as failure: an ok reply then gives
                ' a table with all columns and zero rows, which differs from the Nothing returned
                ' on failure.
                If doc.RootElement.TryGetProperty("items", items) AndAlso items.ValueKind = JsonValueKind.Array Then
                    For Each it In items.EnumerateArray()
                        Dim r As DataRow = dt.NewRow()
                        For Each c In cols : r(c) = GetAny(it, c) : Next
                        dt.Rows.Add(r)
                    Next
                End If
                Return dt
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' [보조] 주제별 매칭 확인영역을 Dictionary(topic→영역리스트)로 — (학년·과목 조건, 주제는 자동매핑 or 선택주제 리스트)
    ''' 실패=빈 Dictionary. 차시표 등 외부 유틸용.
    Public Function KanDictMatch(ByVal grade As Integer, ByVal subject As String,
                                 ByVal topics As List(Of String),
                                 ByVal areas As List(Of String)) As Dictionary(Of String, List(Of String))
        ' The Ordinal comparer makes topic keys match exactly, so case and culture differences
        ' produce separate keys.
        Dim res As New Dictionary(Of String, List(Of String))(StringComparer.Ordinal)
        Try
            ' An empty or missing topic list returns without contacting the server. Because every
            ' failure also returns the empty dictionary, callers see "no matches" in all these
            ' cases alike.
            If topics Is Nothing OrElse topics.Count = 0 Then Return res
            Dim req = New With {
                .grade = grade, .subject = If(subject, ""),
                .topics = topics.ToArray(), .areas = If(areas, New List(Of String)).ToArray()}
            Dim body = PostBody(BaseUrl() & "/api/kandict/match", JsonSerializer.Serialize(req, _json), "application/json", False)
            If body Is Nothing Then Return res
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return res
                Dim items As New JsonElement
                If doc.RootElement.TryGetProperty("items", items) AndAlso items.ValueKind = JsonValueKind.Array Then
                    For Each it In items.EnumerateArray()
                        Dim tp As String = GetAny(it, "topic")
                        ' Items with no topic cannot be keyed and are skipped.
                        If String.IsNullOrEmpty(tp) Then Continue For
                        Dim ar As New List(Of String)
                        Dim arar As New JsonElement
                        ' Blank area strings are dropped. If an element is not a string, GetString
                        ' throws, and the empty catch lets res be returned with whatever topics
                        ' were gathered before that point.
                        If it.TryGetProperty("areas", arar) AndAlso arar.ValueKind = JsonValueKind.Array Then
                            For Each e In arar.EnumerateArray()
                                Dim v = e.GetString()
                                If Not String.IsNullOrEmpty(v) Then ar.Add(v)
                            Next
                        End If
                        ' A topic left with no usable areas is omitted, and a topic repeated in
                        ' the reply overwrites its earlier list.
                        If ar.Count > 0 Then res(tp) = ar
                    Next
                End If
            End Using
        Catch
        End Try
        Return res
    End Function


    ''' [7] 확인영역 AI 의미 매칭 — 서버가 프롬프트 조립·OpenAI 호출·후처리를 전부 수행.
    ''' 클라이언트는 시·학교·로그인·PC·학년과 확인영역(이름·설명·필요 수)·후보(id·과목·단원·주제·해설)만 실어 보내고
    ''' 서버가 돌려준 (id,area,conf,why) 리스트를 그대로 넘긴다. 실패·미연결·AI 실패=Nothing(폼은 기존 해시 매칭으로 폴백).
    Public Function KanAiMatch(ByVal hak As Integer,
                               ByVal areas As List(Of Tuple(Of String, String, Integer)),
                               ByVal cands As List(Of Tuple(Of Integer, String, String, String, String))) As List(Of Tuple(Of Integer, String, Integer, String))
        Try
            ' Cleared first so that, after a successful return, a caller reading LastFormError
            ' finds it empty rather than an earlier message.
            LastFormError = ""
            ' Empty inputs return Nothing without setting LastFormError.
            If areas Is Nothing OrElse areas.Count = 0 OrElse cands Is Nothing OrElse cands.Count = 0 Then Return Nothing

            ' ── 모의 매칭 ────────────────────────────────
            ' Env EASYEDU_DRAFT_MOCK=1 이면 서버 호출(PostBody)을 우회하고,
            ' 각 영역 코드(앞 2자리)가 후보 텍스트에 포함되는지로 모의 결과를 즉시 만든다.
            If Environment.GetEnvironmentVariable("EASYEDU_DRAFT_MOCK") = "1" Then
                Dim mockItems As New List(Of Tuple(Of Integer, String, Integer, String))
                ' (Item1: cand_id, Item2: area, Item3: conf_score, Item4: why)
                Dim usedSnap As New HashSet(Of Integer)
                For Each a In areas
                    ' For example, an area name "A1 x" with need 2 becomes "A1x" and then the
                    ' prefix "A1". The first two unclaimed candidates whose joined text contains
                    ' "A1" each get one result.
                    Dim aCode As String = If(a.Item1, "").Replace(" ", "")
                    If aCode.Length < 2 Then Continue For
                    aCode = aCode.Substring(0, 2)
                    Dim cnt As Integer = 0
                    For Each c In cands
                        ' Math.Max lets an area whose need is 0 or negative still take one
                        ' candidate.
                        If cnt >= Math.Max(1, a.Item3) Then Exit For
                        If usedSnap.Contains(c.Item1) Then Continue For

                        ' VB's & treats a null tuple item as empty, so missing candidate fields do
                        ' not throw here.
                        Dim hay = (c.Item2 & c.Item3 & c.Item4 & c.Item5).Replace(" ", "")
                        If hay.Contains(aCode) Then
                            usedSnap.Add(c.Item1)
                            cnt += 1
                            ' Every mock result gets the fixed confidence 70 and carries the full
                            ' area name, not the two-character prefix.
                            mockItems.Add(Tuple.Create(c.Item1, a.Item1, 70, "모의 — '" & aCode & "' 포함"))
                        End If
                    Next
                Next
                Return mockItems
            End If


            ' ── 실 서버 호출 ──────────────────
            Dim machineId As String = ""
            ' MachineName can throw; the request then goes out with an empty pc value instead of
            ' failing.
            Try : machineId = Environment.MachineName : Catch : End Try
            ' Tuple items are mapped to named JSON fields (name/desc/need for areas,
            ' id/subj/unit/topic/haek for candidates), with null strings sent as "".
            Dim req = New With {
                .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName(),
                .user = ChatWebApi.MyLoginId(), .pc = machineId,
                .hak = hak,
                .areas = areas.Select(Function(a) New With {.name = If(a.Item1, ""), .desc = If(a.Item2, ""), .need = a.Item3}).ToList(),
                .cands = cands.Select(Function(c) New With {.id = c.Item1, .subj = If(c.Item2, ""), .unit = If(c.Item3, ""), .topic = If(c.Item4, ""), .haek = If(c.Item5, "")}).ToList()
            }
            Dim body = PostBody(BaseUrl() & "/api/ai/kanmatch", JsonSerializer.Serialize(req, _json), "application/json", True)
            If body Is Nothing Then
                ' Only this path and the error branches below put a message in LastFormError; an
                ' empty-input return leaves it blank.
                LastFormError = "서버가 응답하지 않습니다(" & BaseUrl() & ")"
                Return Nothing
            End If
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    ' A missing "msg" falls back to a fixed failure text.
                    Dim m As New JsonElement : LastFormError = If(doc.RootElement.TryGetProperty("msg", m), m.GetString(), "AI 의미 매칭 실패") : Return Nothing
                End If
                Dim res As New List(Of Tuple(Of Integer, String, Integer, String))
                Dim arr As New JsonElement
                If doc.RootElement.TryGetProperty("items", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                    For Each it In arr.EnumerateArray()
                        Dim idE As New JsonElement, areaE As New JsonElement, cfE As New JsonElement, whyE As New JsonElement
                        ' Items lacking "id" or "area" are skipped. The confidence defaults to 0
                        ' when "conf" is absent or not a number, and "why" defaults to "" when
                        ' absent or null.
                        If it.TryGetProperty("id", idE) AndAlso it.TryGetProperty("area", areaE) Then
                            Dim cf As Integer = 0 : If it.TryGetProperty("conf", cfE) AndAlso cfE.ValueKind = JsonValueKind.Number Then cf = cfE.GetInt32()
                            Dim why As String = If(it.TryGetProperty("why", whyE), If(whyE.GetString(), ""), "")
                            ' GetInt32 throws on a non-integer id. The catch then stores the
                            ' exception message in LastFormError and discards all results gathered
                            ' so far.
                            res.Add(Tuple.Create(idE.GetInt32(), If(areaE.GetString(), ""), cf, why))
                        End If
                    Next
                End If
                Return res
            End Using
        Catch ex As Exception
            LastFormError = ex.Message : Return Nothing
        End Try
    End Function

#End Region

#Region "맞춤 지도안"

    ''' [차시 AI 초안] 저장된 초안 목록 — (id, topic, subj, count, used, date, where).
    ''' 실패/미연결=빈 리스트
    Public Function AiDraftList(ByVal band As Integer, ByVal subj As String,
                               ByVal topic As String) As List(Of Tuple(Of Integer, String, String, Integer, Integer, String, String))
        ' Created before the Try so that every failure path, including exceptions, returns this
        ' same empty list.
        Dim res As New List(Of Tuple(Of Integer, String, String, Integer, Integer, String, String))
        Try
            Dim req = New With {.band = band, .subj = If(subj, ""), .topic = If(topic, "")}
            Dim body = PostBody(BaseUrl() & "/api/curri/gen/list", JsonSerializer.Serialize(req, _json), "application/json", False)
            If body Is Nothing Then Return res
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return res
                Dim arr As New JsonElement
                ' There is no array-kind check here. A non-array "items" makes EnumerateArray
                ' throw, and the catch returns the list still empty.
                If Not (doc.RootElement.TryGetProperty("items", arr)) Then Return res
                For Each it As JsonElement In arr.EnumerateArray()
                    ' The reply key "where_" fills the last slot. Here date comes before where,
                    ' while LessonList orders them where then date.
                    res.Add(Tuple.Create(GetInt(it, "id"), GetStr(it, "topic"), GetStr(it, "subj"),
                                         GetInt(it, "count"), GetInt(it, "used"),
                                         GetStr(it, "date"), GetStr(it, "where_")))
                Next
            End Using
        Catch
        End Try
        Return res
    End Function

    ''' 지도안 만들기 — 클라이언트는 대상(학년·학기·과목·단원·주제·차·레벨코드)과 확인영역들을 실어 보내고
    ''' 서버가 서식 지시서·프롬프트 조립·OpenAI 호출·후처리를 전부 수행.
    ''' 응답의 수업 지도안 본문을 그대로 돌려준다. 실패/미연결=Nothing (note=메시지).
    Public Function LessonMake(ByVal grade As Integer, ByVal semester As Integer,
                               ByVal subj As String, ByVal subjName As String,
                               ByVal unit As String, ByVal topic As String,
                               ByVal cha As String, ByVal code As String,
                               ByVal areas As String, ByVal around As String) As Tuple(Of String, String)
        Try
            Dim machineId As String = ""
            Try : machineId = Environment.MachineName : Catch : End Try
            Dim req = New With {
                .grade = grade, .semester = semester, .subj = If(subj, ""), .subjName = If(subjName, ""),
                .unit = If(unit, ""), .topic = If(topic, ""), .cha = If(cha, ""), .code = If(code, ""),
                .areas = If(areas, ""), .around = If(around, ""),
                .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName(),
                .user = ChatWebApi.MyLoginId(), .pc = machineId}
            ' The anonymous object carries both the lesson target fields and the user identity
            ' fields in one flat JSON body.
            Dim body = PostBody(BaseUrl() & "/api/lesson/make", JsonSerializer.Serialize(req, _json), "application/json", True)
            ' A Nothing plan marks failure; the second item then holds the message to show.
            If body Is Nothing Then Return Tuple.Create(CStr(Nothing), "서버에 연결하지 못했습니다")
            Using doc As JsonDocument = JsonDocument.Parse(body)
                Dim m As New JsonElement
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    ' A failure reply without "msg" uses a fixed Korean fallback message.
                    Return Tuple.Create(CStr(Nothing), If(doc.RootElement.TryGetProperty("msg", m), m.GetString(), "지도안을 만들지 못했습니다"))
                End If
                Dim planE As New JsonElement, noteE As New JsonElement
                ' On success a missing "plan" or "note" key gives an empty string rather than
                ' Nothing.
                Dim plan As String = If(doc.RootElement.TryGetProperty("plan", planE), planE.GetString(), "")
                Dim note As String = If(doc.RootElement.TryGetProperty("note", noteE), noteE.GetString(), "")
                Return Tuple.Create(plan, note)
            End Using
        Catch ex As Exception
            ' Exceptions are reported the same way as server failures, with the exception message
            ' as the note.
            Return Tuple.Create(CStr(Nothing), ex.Message)
        End Try
    End Function

    ''' 최근 캐시된 지도안 목록(최신순) — (id, topic, subj, unit, used, where, date). 실패=Nothing.
    Public Function LessonList(ByVal grade As Integer, ByVal subj As String,
                               ByVal topic As String) As List(Of Tuple(Of Integer, String, String, String, Integer, String, String))
        ' Failure returns Nothing, while an ok reply without items returns an empty list, so
        ' callers can tell the two apart.
        Try
            Dim req = New With {.grade = grade, .subj = If(subj, ""), .topic = If(topic, "")}
            Dim body = PostBody(BaseUrl() & "/api/lesson/list", JsonSerializer.Serialize(req, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                Dim res As New List(Of Tuple(Of Integer, String, String, String, Integer, String, String))
                Dim arr As New JsonElement
                If doc.RootElement.TryGetProperty("items", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                    For Each it In arr.EnumerateArray()
                        Dim idE As New JsonElement : Dim usedE As New JsonElement
                        ' Absent "id" or "used" default to 0. GetInt32 throws on non-integer
                        ' values, which sends the whole call to the catch and returns Nothing.
                        res.Add(Tuple.Create(If(it.TryGetProperty("id", idE), idE.GetInt32(), 0),
                                             GetStr(it, "topic"), GetStr(it, "subj"), GetStr(it, "unit"),
                                             If(it.TryGetProperty("used", usedE), usedE.GetInt32(), 0),
                                             GetStr(it, "where_"), GetStr(it, "date")))
                    Next
                End If
                Return res
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' 저장된 지도안 한 건 본문을 그대로 돌려준다. 실패=Nothing.
    Public Function LessonGet(ByVal id As Integer) As String
        Try
            Dim req = New With {.id = id}
            Dim body = PostBody(BaseUrl() & "/api/lesson/get", JsonSerializer.Serialize(req, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                Dim planE As New JsonElement
                ' An ok reply without "plan" also gives Nothing, the same value as failure.
                Return If(doc.RootElement.TryGetProperty("plan", planE), planE.GetString(), Nothing)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' [차시 AI 초안] 저장된 초안 그리드 로드. 저장 컬럼 순서대로 DataTable 반환. 실패=Nothing
    Public Function AiDraftGet(ByVal id As Integer) As DataTable
        Try
            Dim req = New With {.id = id}
            Dim body = PostBody(BaseUrl() & "/api/curri/gen/get", JsonSerializer.Serialize(req, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                Dim dt As New DataTable
                ' CurriRowCols sets both the columns and the keys read from each row. Because
                ' CurriGenerate uses the same list, saved and freshly generated drafts load into
                ' tables of the same shape.
                For Each c In CurriRowCols : dt.Columns.Add(c, GetType(String)) : Next
                Dim arr As New JsonElement
                ' Saved rows come under "rows", not "items" as in the list calls; a missing array
                ' gives an empty table.
                If doc.RootElement.TryGetProperty("rows", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                    For Each it In arr.EnumerateArray()
                        Dim r As DataRow = dt.NewRow()
                        For Each c In CurriRowCols : r(c) = GetStr(it, c) : Next
                        dt.Rows.Add(r)
                    Next
                End If
                Return dt
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' [차시 AI 초안] 생산(1주제 선택→생산).
    ''' 서버가 프롬프트 조립·OpenAI 호출·파싱·캐시 적재 전부. 서버 실패=Tuple(Nothing,msg), 미연결/예외=Nothing.
    Public Function CurriGenerate(ByVal topic As String, ByVal count As Integer,
                                 ByVal grade As Integer, ByVal semester As Integer, ByVal band As Integer,
                                 ByVal subj As String,
                                 Optional ByVal areas As List(Of String) = Nothing,
                                 Optional ByVal subjs As List(Of String) = Nothing,
                                 Optional ByVal subjName As String = "") As Tuple(Of DataTable, String)
        Try
            Dim machineId As String = ""
            Try : machineId = Environment.MachineName : Catch : End Try
            ' Null lists are sent as empty lists, and null strings as "".
            Dim req = New With {
                .topic = If(topic, ""), .count = count, .grade = grade, .semester = semester,
                .band = band, .subj = If(subj, ""), .areas = If(areas, New List(Of String)),
                .subjs = If(subjs, New List(Of String)), .subjName = If(subjName, ""),
                .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName(),
                .user = ChatWebApi.MyLoginId(), .pc = machineId}
            Dim body = PostBody(BaseUrl() & "/api/curri/generate", JsonSerializer.Serialize(req, _json), "application/json", True)
            ' There are three outcomes: Nothing for no connection or an exception, a tuple with a
            ' Nothing table and a message for a server refusal, and a tuple with the table and
            ' note for success.
            If body Is Nothing Then Return Nothing
            Using doc As JsonDocument = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    ' CType gives the tuple its DataTable type even though the table slot is
                    ' Nothing.
                    Dim m As New JsonElement : Return Tuple.Create(CType(Nothing, DataTable), If(doc.RootElement.TryGetProperty("msg", m), m.GetString(), "생성 실패"))
                End If
                Dim dt As New DataTable
                For Each c In CurriRowCols : dt.Columns.Add(c, GetType(String)) : Next
                Dim arr As New JsonElement
                If doc.RootElement.TryGetProperty("rows", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                    For Each it In arr.EnumerateArray()
                        Dim r As DataRow = dt.NewRow()
                        ' Every cell is read with GetStr under its column name, so a row missing a
                        ' key gets whatever GetStr returns for that case.
                        For Each c In CurriRowCols : r(c) = GetStr(it, c) : Next
                        dt.Rows.Add(r)
                    Next
                End If
                Dim noteE As New JsonElement
                ' The note travels beside the table so callers can show server remarks even on
                ' success.
                Dim note As String = If(doc.RootElement.TryGetProperty("note", noteE), noteE.GetString(), "")
                Return Tuple.Create(dt, note)
            End Using
        Catch
            Return Nothing
        End Try
    End Function

#End Region

End Module
End Namespace
