' Wraps the education server's curriculum, shared-repository and drafting endpoints as blocking
' calls that return DataTables, tuples or nullable flags. Each call builds an anonymous object,
' serializes it with _json and posts it to a path under BaseUrl() through PostBody or
' PostBodyAdmin. It then parses the reply and treats the root "ok" flag as the gate for success.
' No reply, a parse error or a missing property ends in Nothing. The share-save, form and draft
' calls also leave a readable reason in LastCurriShareError or LastFormError for the UI.
' Curriculum rows go up and come down keyed by the same CurriRowCols list, so a downloaded table
' has the shape the save calls expect.
Option Strict Off
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json

Namespace Services
Partial Public Module EduApiClient

    '==== 2026 교육과정 수정 ==========================================

    ' 2026 교육과정 수정 — 서버 마지막 실패 사유(폼 생성/학급경영 초안 공용)

    ''' <summary>
    ''' 교육과정 통째 저장 — 서버 갈아끼움(여러 줄). 성공 행 수(서버가 셈) 반환, 실패 시 Nothing.
    ''' (영구 교육과정은 관리자 권한 필요 → 직원 로그인)<br/>
    ''' <paramref name="pc"/>: 저장한 PC 이름(운영 추적) — 비면 이 PC의 MachineName.
    ''' </summary>
    Public Function CurriSave(grade As Integer, hakki As String, code As String, name As String, pub As String, year As String,
                              rows As DataTable,
                              Optional user As String = "", Optional school As String = "",
                              Optional sido As String = "", Optional pc As String = "") As Integer?
        Try
            ' An empty or missing table returns Nothing before any request is made, so callers
            ' cannot tell "nothing to save" apart from a failed save.
            If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return Nothing
            Dim rowList = New List(Of Dictionary(Of String, String))()
            For Each dr As DataRow In rows.Rows
                Dim d = New Dictionary(Of String, String)()
                ' Every row is flattened to a dictionary holding every name in CurriRowCols. A
                ' column the table lacks, or a DBNull cell, becomes "", so the server always
                ' receives the full key set for each row.
                For Each c In CurriRowCols
                    d(c) = If(rows.Columns.Contains(c) AndAlso dr(c) IsNot DBNull.Value, dr(c).ToString(), "")
                Next
                rowList.Add(d)
            Next
            ' A blank or missing pc falls back to this machine's name. If reading it throws, the
            ' value stays "" and the save still proceeds.
            Dim pcName As String = (If(pc, "")).Trim
            If pcName = "" Then
                Try : pcName = Environment.MachineName : Catch : End Try
            End If
            Dim obj = New With {.grade = grade, .hakki = If(hakki, ""), .code = If(code, ""), .name = If(name, ""), .pub = If(pub, ""), .year = If(year, ""), .rows = rowList, .user = If(user, ""), .school = If(school, ""), .sido = If(sido, ""), .pc = pcName}
            ' This is the admin-authenticated post, unlike the list and share calls below. A
            ' Nothing body is treated as no usable reply.
            Dim body As String = PostBodyAdmin(BaseUrl() & "/api/curri/save",
                JsonSerializer.Serialize(obj, _json))
            If body Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(body)
                ' GetProperty throws when "ok" is absent; the outer Catch turns that into Nothing
                ' as well.
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                Dim e As JsonElement = Nothing
                ' The server's count wins when it is numeric. Otherwise the local row count is
                ' reported, e.g. 12 rows sent with no "count" in the reply returns 12.
                If doc.RootElement.TryGetProperty("count", e) AndAlso e.ValueKind = JsonValueKind.Number Then
                    Return e.GetInt32()
                End If
                Return rows.Rows.Count
            End Using
        Catch
            ' Any exception, including malformed JSON, yields Nothing without recording a reason.
            Return Nothing
        End Try
    End Function

    ''' <summary>교육과정 목록 — code·name·pub 행들(사이드바 "목록 보기"용)</summary>
    Public Function CurriList(grade As Integer, hakki As String, year As String) As DataTable
        Try
            Dim obj = New With {.grade = grade, .hakki = If(hakki, ""), .year = If(year, "")}
            ' The list calls pass False as the last PostBody argument, while FormGenerate and the
            ' draft calls pass True.
            Dim body As String = PostBody(BaseUrl() & "/api/curri/list",
                JsonSerializer.Serialize(obj, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            ' The schema is built before parsing, so an ok reply with an empty "items" array still
            ' returns a table with five columns and no rows.
            Dim dt As New DataTable()
            dt.Columns.Add("code", GetType(String))
            dt.Columns.Add("name", GetType(String))
            dt.Columns.Add("pub", GetType(String))
            dt.Columns.Add("time", GetType(String))
            dt.Columns.Add("rowCount", GetType(Long))
            Using doc = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                ' A missing "items" property throws and ends in Nothing rather than an empty
                ' table.
                For Each it In doc.RootElement.GetProperty("items").EnumerateArray()
                    Dim rc As Long = 0
                    Dim e As JsonElement = Nothing
                    ' A rowCount that is absent or not a JSON number is stored as 0.
                    If it.TryGetProperty("rowCount", e) AndAlso e.ValueKind = JsonValueKind.Number Then rc = e.GetInt64()
                    dt.Rows.Add(GetStr(it, "code"), GetStr(it, "name"), GetStr(it, "pub"), GetStr(it, "time"), rc)
                Next
            End Using
            Return dt
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>교육과정 변경 이력(저장 로그) — 직원 로그인(관리자 전용 조회). 실패 시 Nothing.</summary>
    Public Function CurriLogList(year As String, Optional limit As Integer = 100) As DataTable
        Try
            ' limit is forwarded as given; any cap is left to the server.
            Dim obj = New With {.year = If(year, ""), .limit = limit}
            Dim body As String = PostBodyAdmin(BaseUrl() & "/api/curri/log/list",
                JsonSerializer.Serialize(obj, _json))
            If body Is Nothing Then Return Nothing
            Dim dt As New DataTable()
            ' Every log column, grade and rows included, is typed as String and filled through
            ' GetStr, so callers should not expect numeric columns here.
            For Each c In {"time", "user", "school", "pc", "ip", "grade", "hakki", "code", "name", "pub", "rows"}
                dt.Columns.Add(c, GetType(String))
            Next
            Using doc = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                For Each it In doc.RootElement.GetProperty("items").EnumerateArray()
                    dt.Rows.Add(GetStr(it, "time"), GetStr(it, "user"), GetStr(it, "school"), GetStr(it, "pc"), GetStr(it, "ip"),
                                GetStr(it, "grade"), GetStr(it, "hakki"), GetStr(it, "code"), GetStr(it, "name"), GetStr(it, "pub"),
                                GetStr(it, "rows"))
                Next
            End Using
            Return dt
        Catch
            Return Nothing
        End Try
    End Function

    ' 2026 교육과정 수정 — 중앙 공유 데이터실 마지막 실패 사유(UI가 메시지박스로 표시)

    ''' <summary>
    ''' 교육과정 중앙 공유실 저장 — 학교(지역·학교·반)의 "대표(손본)안" 1건을 갈아끼움(upsert).
    ''' </summary>
    Public Function CurriShareSave(sido As String, school As String, ban As String,
                                   grade As Integer, hakki As String, code As String, name As String, pub As String, year As String,
                                   rows As DataTable) As Boolean?
        Try
            ' The empty-table exit returns Nothing without touching LastCurriShareError, so that
            ' field still holds whatever an earlier call left there.
            If rows Is Nothing OrElse rows.Rows.Count = 0 Then Return Nothing
            ' Rows are flattened exactly as in CurriSave, keeping the uploaded shape identical to
            ' what CurriShareGet rebuilds.
            Dim rowList = New List(Of Dictionary(Of String, String))()
            For Each dr As DataRow In rows.Rows
                Dim d = New Dictionary(Of String, String)()
                For Each c In CurriRowCols
                    d(c) = If(rows.Columns.Contains(c) AndAlso dr(c) IsNot DBNull.Value, dr(c).ToString(), "")
                Next
                rowList.Add(d)
            Next
            Dim obj = New With {.sido = If(sido, ""), .school = If(school, ""), .ban = If(ban, ""), .grade = grade, .hakki = If(hakki, ""),
                                .code = If(code, ""), .name = If(name, ""), .pub = If(pub, ""), .year = If(year, ""), .rows = rowList}
            Dim result As String = PostBody(BaseUrl() & "/api/curri/share/save",
                JsonSerializer.Serialize(obj, _json), "application/json", False)
            ' A missing reply records a message that names the base URL, which helps tell a wrong
            ' server address from a server-side refusal.
            If result Is Nothing Then LastCurriShareError = "서버가 응답하지 않습니다(" & BaseUrl() & ")" : Return Nothing
            Using doc = JsonDocument.Parse(result)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Dim m As JsonElement = Nothing
                    ' msg is read with ToString, so a non-string msg is still shown as its JSON
                    ' text. A reply with no msg gets the generic refusal text.
                    LastCurriShareError = If(doc.RootElement.TryGetProperty("msg", m), m.ToString(), "서버가 거절했습니다")
                    Return Nothing
                End If
                ' Success is always True; a refusal or error is Nothing, so this method never
                ' returns False.
                Return True
            End Using
        Catch ex As Exception
            ' The exception text becomes the reason the UI shows.
            LastCurriShareError = ex.Message : Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 학교가 올려둔 "대표(손본)안" 목록 — 지역/학교/반별. items마다 sido·school·ban·code·name·pub·time·rowCount·down.
    ''' </summary>
    Public Function CurriShareList(grade As Integer, hakki As String, year As String,
                                  Optional sido As String = "", Optional school As String = "") As DataTable
        Try
            Dim obj = New With {.grade = grade, .hakki = If(hakki, ""), .year = If(year, ""), .sido = If(sido, ""), .school = If(school, "")}
            Dim body As String = PostBody(BaseUrl() & "/api/curri/share/list",
                JsonSerializer.Serialize(obj, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            Dim dt As New DataTable()
            For Each c In {"sido", "school", "ban", "code", "name", "pub", "time"}
                dt.Columns.Add(c, GetType(String))
            Next
            dt.Columns.Add("rowCount", GetType(Long))
            dt.Columns.Add("down", GetType(Long))
            Using doc = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                For Each it In doc.RootElement.GetProperty("items").EnumerateArray()
                    ' One JsonElement is reused for both lookups. rowCount and down each default
                    ' to 0 when absent or non-numeric.
                    Dim rc As Long = 0 : Dim dn As Long = 0 : Dim e As JsonElement = Nothing
                    If it.TryGetProperty("rowCount", e) AndAlso e.ValueKind = JsonValueKind.Number Then rc = e.GetInt64()
                    If it.TryGetProperty("down", e) AndAlso e.ValueKind = JsonValueKind.Number Then dn = e.GetInt64()
                    dt.Rows.Add(GetStr(it, "sido"), GetStr(it, "school"), GetStr(it, "ban"), GetStr(it, "code"),
                                GetStr(it, "name"), GetStr(it, "pub"), GetStr(it, "time"), rc, dn)
                Next
            End Using
            Return dt
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 공유된 교육과정 1건의 칸값을 내려받는다 — Tuple(Of DataTable, String)(rows, time) / 실패 시 Nothing.
    ''' </summary>
    Public Function CurriShareGet(sido As String, school As String, ban As String,
                                  grade As Integer, hakki As String, code As String, year As String) As Tuple(Of DataTable, String)
        Try
            Dim obj = New With {.sido = If(sido, ""), .school = If(school, ""), .ban = If(ban, ""), .grade = grade,
                                .hakki = If(hakki, ""), .code = If(code, ""), .year = If(year, "")}
            Dim body As String = PostBody(BaseUrl() & "/api/curri/share/get",
                JsonSerializer.Serialize(obj, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then Return Nothing
                Dim dt As New DataTable()
                ' The columns come from CurriRowCols, the same list the save calls flatten with,
                ' so the returned table can be handed back to CurriSave or CurriShareSave
                ' unchanged.
                For Each c In CurriRowCols : dt.Columns.Add(c, GetType(String)) : Next
                ' An ok reply without a "rows" array throws and returns Nothing.
                For Each it In doc.RootElement.GetProperty("rows").EnumerateArray()
                    Dim r = dt.NewRow()
                    For Each c In CurriRowCols : r(c) = GetStr(it, c) : Next
                    dt.Rows.Add(r)
                Next
                ' time is read from the reply root, not from the individual rows.
                Return Tuple.Create(dt, GetStr(doc.RootElement, "time"))
            End Using
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 중앙 공유실 1건을 운영자가 삭제한다 — 서버의 ok 값, 실패 시 Nothing.
    ''' </summary>
    Public Function CurriShareDelete(sido As String, school As String, ban As String,
                                     grade As Integer, hakki As String, code As String, year As String) As Boolean?
        Try
            Dim obj = New With {.sido = If(sido, ""), .school = If(school, ""), .ban = If(ban, ""), .grade = grade,
                                .hakki = If(hakki, ""), .code = If(code, ""), .year = If(year, "")}
            Dim body As String = PostBody(BaseUrl() & "/api/curri/share/delete",
                JsonSerializer.Serialize(obj, _json), "application/json", False)
            If body Is Nothing Then Return Nothing
            Using doc = JsonDocument.Parse(body)
                ' Unlike CurriShareSave, the server's ok flag is returned as is. A refusal gives
                ' False, while no reply or an exception gives Nothing.
                Return doc.RootElement.GetProperty("ok").GetBoolean()
            End Using
        Catch : End Try
        ' Both the no-reply exit and the swallowed exception from the empty Catch end here.
        Return Nothing
    End Function

    '' ============ 2026 교육과정 수정 ==========================================
    ''' <summary>
    ''' 폼 묘사 한 줄 → 폼 생성 요청. 성공 시 Tuple(model JSON, note).
    ''' baseModel(기존 폼 JSON)+images(base64 리스트)를 같이 보낸다.
    ''' 실패 시 Nothing(사유는 LastFormError).
    ''' </summary>
    ''' <param name="desc">묘사(길 수 있음).</param>
    ''' <param name="baseModel">"이 폼 기반" 원본 JSON — 없으면 "".</param>
    ''' <param name="images">첨부 사진들의 base64 문자열. 없으면 빈 리스트.</param>
    Public Function FormGenerate(desc As String, Optional baseModel As String = "", Optional images As List(Of String) = Nothing) As Tuple(Of String, String)
        Try
            ' The reason is cleared first, so after a successful call LastFormError is always "".
            LastFormError = ""
            Dim machineName As String = ""
            Try : machineName = Environment.MachineName : Catch : End Try
            ' A missing image list is sent as an empty array. The sido, school and user fields
            ' come from ChatWebApi for the current login.
            Dim obj = New With {.desc = If(desc, ""), .baseModel = If(baseModel, ""), .images = If(images, New List(Of String)()),
                                .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName(), .user = ChatWebApi.MyLoginId(), .pc = machineName}
            Dim body As String = PostBody(BaseUrl() & "/api/form/generate",
                JsonSerializer.Serialize(obj, _json), "application/json", True)
            If body Is Nothing Then LastFormError = "서버가 응답하지 않습니다(" & BaseUrl() & ")" : Return Nothing
            Using doc = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Dim m As JsonElement = Nothing
                    ' GetString throws if msg is present but not a JSON string; the Catch then
                    ' records that exception's message instead.
                    LastFormError = If(doc.RootElement.TryGetProperty("msg", m), m.GetString(), "생성 실패")
                    Return Nothing
                End If
                ' GetStr reads model and note from the root; callers receive the model as raw JSON
                ' text to parse themselves.
                Return Tuple.Create(GetStr(doc.RootElement, "model"), GetStr(doc.RootElement, "note"))
            End Using
        Catch ex As Exception
            LastFormError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 정리 초안 — 단원별 증감 정리를 받는다.
    ''' 반환 Tuple(Of 초안 JSON문자열, note) — 초안은 {"units":[{name, delta, content, method}]}.
    ''' 실패 시 Nothing + LastFormError.
    ''' </summary>
    ''' <param name="chong">총 증감(음수=감축).</param>
    ''' <param name="units">
    ''' 단원 목록: Item1=단원명, Item2=원래 시수. 리스트 순서=원안 순서.
    ''' </param>
    Public Function DraftJeungbae(hak As Integer, hakki As String, subj As String, subjName As String,
                                  chong As Integer, units As List(Of Tuple(Of String, Integer))) As Tuple(Of String, String)
        Try
            LastFormError = ""
            '' ==== 개발 모의(MOCK) — EASYEDU_DRAFT_MOCK=1 이면 서버를 아예 부르지 않는다.
            '' 기존 응답 shape 그대로 만들어 돌려준다.
            If Environment.GetEnvironmentVariable("EASYEDU_DRAFT_MOCK") = "1" Then
                Dim sb As New StringBuilder("{""units"":[")
                ' The total change is handed out one hour per unit from the first unit until it is
                ' used up. For example, chong = -2 over 4 units gives deltas -1, -1, 0, 0. When
                ' |chong| exceeds the unit count, the leftover is dropped: chong = 5 over 3 units
                ' gives 1, 1, 1.
                Dim remaining = chong
                For i = 0 To units.Count - 1
                    Dim dl As Integer = 0
                    If remaining <> 0 Then dl = If(remaining > 0, 1, -1) : remaining -= dl
                    If i > 0 Then sb.Append(",")
                    ' The unit name is run through JsonSerializer so quotes or backslashes in it
                    ' cannot break the hand-built JSON.
                    sb.Append("{""name"":").Append(JsonSerializer.Serialize(units(i).Item1)).
                       Append(",""delta"":").Append(dl).
                       Append(",""content"":""핵심 성취기준 중심으로 학습 내용을 재구성함""").
                       Append(",""method"":""").Append(If(dl = 0, "원안 유지", If(dl > 0, "프로젝트 활동 차시 증배", "유사 주제 통합으로 감축"))).Append("""}")
                Next
                sb.Append("]}")
                Return Tuple.Create(sb.ToString(), "모의(MOCK) — 서버를 부르지 않았습니다")
            End If
            Dim machineName As String = ""
            Try : machineName = Environment.MachineName : Catch : End Try
            ' Units are sent as name/hours pairs in list order. A Nothing list throws here, or at
            ' units.Count in mock mode, and ends with the exception text in LastFormError.
            Dim obj = New With {
                .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName(), .user = ChatWebApi.MyLoginId(), .pc = machineName,
                .hak = hak, .hakki = If(hakki, ""), .subj = If(subj, ""), .subjName = If(subjName, ""), .chong = chong,
                .units = units.Select(Function(u) New With {.name = u.Item1, .hours = u.Item2}).ToList()}
            Dim body As String = PostBody(BaseUrl() & "/api/draft/jeungbae",
                JsonSerializer.Serialize(obj, _json), "application/json", True)
            If body Is Nothing Then LastFormError = "서버가 응답하지 않습니다(" & BaseUrl() & ")" : Return Nothing
            Using doc = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Dim m As JsonElement = Nothing
                    LastFormError = If(doc.RootElement.TryGetProperty("msg", m), m.GetString(), "초안 실패")
                    Return Nothing
                End If
                ' The draft comes back as a JSON string, not as parsed data.
                Return Tuple.Create(GetStr(doc.RootElement, "draft"), GetStr(doc.RootElement, "note"))
            End Using
        Catch ex As Exception
            LastFormError = ex.Message
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' 칸 자동 매핑 — 정리 키마다 어느 칸에 들어가는지 푼다. Tuple(Of String, Integer)의 List 반환:
    ''' (정리 키, 칸 번호). 칸 배열(번호, 행, 열, 칸글자)과 키 목록을 서버에 준다.
    ''' 실패 시 빈 리스트가 아니라 Nothing + LastFormError.
    ''' </summary>
    ''' <param name="slot">맥락 — 자리코드(예: "p7/sy").</param>
    Public Function DraftTableMap(hak As Integer, slot As String,
                                  칸들 As List(Of Tuple(Of Integer, Integer, Integer, String)),
                                  keys As List(Of String)) As List(Of Tuple(Of String, Integer))
        Try
            LastFormError = ""
            '' ==== 개발 모의(MOCK) — EASYEDU_DRAFT_MOCK=1 이면 서버 없이 키→칸 자동 매핑.
            If Environment.GetEnvironmentVariable("EASYEDU_DRAFT_MOCK") = "1" Then
                ' The mock mapping gives each cell number to at most one key; usedC tracks the
                ' numbers already taken.
                Dim out As New List(Of Tuple(Of String, Integer))
                Dim usedC As New HashSet(Of Integer)
                For Each key In keys
                    ' A key that is Nothing or shorter than two characters is skipped and gets no
                    ' mapping.
                    If (If(key, "")).Length < 2 Then
                        Continue For
                    End If
                    ' The label cell is the first cell whose text starts with the key; a key
                    ' matching no cell is skipped.
                    Dim kc = 칸들.FirstOrDefault(Function(c) (If(c.Item4, "")).StartsWith(key))
                    If kc Is Nothing Then
                        Continue For
                    End If
                    ' The target is the first cell with the label's number whose text contains "k"
                    ' followed by the label's row. For example, a label numbered 3 at row 2 looks
                    ' for a cell numbered 3 containing "k2".
                    Dim pick = 칸들.FirstOrDefault(Function(c) c.Item1 = kc.Item1 AndAlso (If(c.Item4, "")).Contains("k" & kc.Item2))
                    ' A key whose target number is already taken is skipped, so the earlier key in
                    ' the list keeps the cell.
                    If pick Is Nothing OrElse usedC.Contains(pick.Item1) Then
                        Continue For
                    End If
                    usedC.Add(pick.Item1)
                    out.Add(Tuple.Create(key, pick.Item1))
                Next
                Return out
            End If
            Dim machineName As String = ""
            Try : machineName = Environment.MachineName : Catch : End Try
            Dim obj = New With {
                .sido = ChatWebApi.MySido(), .school = ChatWebApi.MySchoolName(), .user = ChatWebApi.MyLoginId(), .pc = machineName,
                .hak = hak, .slot = If(slot, ""),
                .cells = 칸들.Select(Function(c) New With {.no = c.Item1, .r = c.Item2, .c = c.Item3, .text = If(c.Item4, "")}).ToList(),
                .keys = keys}
            Dim body As String = PostBody(BaseUrl() & "/api/draft/tablemap",
                JsonSerializer.Serialize(obj, _json), "application/json", True)
            If body Is Nothing Then LastFormError = "서버가 응답하지 않습니다(" & BaseUrl() & ")" : Return Nothing
            Using doc = JsonDocument.Parse(body)
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Dim m As JsonElement = Nothing
                    LastFormError = If(doc.RootElement.TryGetProperty("msg", m), m.GetString(), "칸 지도 실패")
                    Return Nothing
                End If
                Dim lst = New List(Of Tuple(Of String, Integer))()
                Dim arr As JsonElement = Nothing
                ' An ok reply without a "map" array returns an empty list rather than Nothing, so
                ' an empty result still counts as success.
                If doc.RootElement.TryGetProperty("map", arr) AndAlso arr.ValueKind = JsonValueKind.Array Then
                    For Each it In arr.EnumerateArray()
                        Dim keyE As JsonElement = Nothing : Dim noE As JsonElement = Nothing
                        ' An entry missing key or no is dropped. A null key becomes "", and a
                        ' non-integer no throws, which ends the whole call in Nothing.
                        If it.TryGetProperty("key", keyE) AndAlso it.TryGetProperty("no", noE) Then lst.Add(Tuple.Create(If(keyE.GetString(), ""), noE.GetInt32()))
                    Next
                End If
                Return lst
            End Using
        Catch ex As Exception
            LastFormError = ex.Message
            Return Nothing
        End Try
    End Function
    '' ============ /2026 교육과정 수정 =========================================

End Module
End Namespace
