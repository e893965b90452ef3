' Stand-in for the web API server the 002 client posts to (EduApiClient and the classes around it: EasyEduWebApi,
' NoticeWebApi, EzAccountClient, ServerApiClient ...), which can't be had here: every /api/ path but /api/ye/ and
' /api/chat/, plus /health. Requests carry X-Edu-Key (STUB_EDU_API_KEY, YOUR_EDU_API_KEY); admin posts also
' X-Edu-Admin-Key (STUB_EDU_ADMIN_KEY, YOUR_EDU_ADMIN_KEY).
' Data lives in MariaDB table edu_doc, one row per saved thing: a save keeps its request's plain fields as the
' "head" row (seq 0) and each element of its list as an item row (seq 1..), the head's fields copied into each
' item; k is the key whose rows a save replaces. Most paths are rows of the tables below; the ones that compute
' more are in EduApiShare, EduApiStats, EduApiFiles and EduApiAi. Loads answer every plain value as a string.
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Text.Encodings.Web

Module EduApi
    Public Class Row
        Public Id As Long, Seq As Integer, Data As JsonObject, Stamp As String, Hits As Integer, Time As String
    End Class

    ' path -> kind | key fields | list field of the items ("." = the request is the one item) |
    '         item key fields (a save replaces only the items of the same key; "+" = a save only adds)
    Private ReadOnly Saves As New Dictionary(Of String, String) From {
        {"haksa/save", "haksa|sido,school,year|items|"}, {"haksa/sample/save", "haksa.sample|sido,school,year|items|"},
        {"gong/save", "gong|sido,school,year|items|"}, {"gong/sample/save", "gong.sample|sido,school,year|items|"},
        {"gong/default/save", "gongdefault|year|items|"}, {"hangsa/save", "hangsa|sido,school,year|items|"},
        {"hangsa2/save", "hangsa2|sido,school,year,hak|rows|"}, {"bigyo/save", "bigyo|sido,school,year,classId|items|"},
        {"sigan/save", "sigan|sido,school,year,hak,ban,hakki||"}, {"sisu/save", "sisu|sido,school,year||"},
        {"sisu/stamp/save", "sisustamp|sido,school,year||"},
        {"yearsigan/save", "yearsigan|sido,school,year|items|hak,ban,semester"},
        {"yearsigan/jeondamt/save", "yearsiganj|sido,school,year|items|teacher,semester"},
        {"jeondam/teacher/save", "jeondam|sido,school,year|items|teacher,semester"},
        {"kkan/save", "kkan|sido,school,hak|items|"}, {"gradeclass/save", "gradeclass|sido,school|items|"},
        {"gradesetting/set", "gradesetting|sido,school,year,grade|.|key"},
        {"shareowner/set", "shareowner|sido,school,year,item,grade||"}, {"shareaudit/write", "shareaudit|sido,school,year|.|+"},
        {"tuk/class/save", "tukclass|sido,school|rooms|"}, {"tuk/teacher/save", "tukteacher|sido,school,year|slots|"},
        {"tuk/teacher2/save", "tukteacher2|sido,school,year,hakki|rows|"},
        {"tuk/plan/save", "tukplan|sido,school,year,hakki,teacher|cells|"},
        {"tuk/bo/save", "tukbo|sido,school,year,date,myid|rows|"}, {"tuk/total/save", "tuktotal|sido,school,hakki|rows|"},
        {"sijeong/save", "sijeong|sido,school,year|rows|"}, {"work/save", "work|myid|items|"},
        {"yemun/save", "yemun|category,hakki,ju,wol|texts|"},
        {"yemun/school/save", "yemunschool|year,sido,school,hakki,ju,ban|texts|"},
        {"curri/share/save", "currishare|sido,school,ban,grade,hakki,code,year|rows|"},
        {"teacher/save", "teacher|sido,school,year,jname||"},
        {"weekly/save", "weekly|sido,school,year,hak,ban,hakki,week,type||"}, {"docstyle/share", "docstyle||.|+"}}

    ' path -> kind | filter fields (see Matches) | renames out=field, where _id and
    '         _time are the row's number and save time. "^kind": the heads of the saves instead of their items.
    Private ReadOnly Lists As New Dictionary(Of String, String) From {
        {"haksa/load", "haksa|sido,school,year|"}, {"gong/load", "gong|sido,school,year|"}, {"gong/default", "gongdefault|year|"},
        {"hangsa/load", "hangsa|sido,school,year|"}, {"hangsa2/load", "hangsa2|sido,school,year,hak|"},
        {"bigyo/load", "bigyo|sido,school,year|owner=classId"}, {"yearsigan/load", "yearsigan|sido,school,year,semester?|"},
        {"yearsigan/jeondamt/load", "yearsiganj|sido,school,year|"}, {"jeondam/teacher/load", "jeondam|sido,school,year|"},
        {"kkan/load", "kkan|sido,school,hak|"}, {"gradeclass/load", "gradeclass|sido,school|updtDt=now"},
        {"tuk/class/load", "tukclass|sido,school|"},
        {"tuk/teacher/load", "tukteacher|sido,school,year|name=jname,subjects=subject,grades=grade,makeName=makerId,makeTime=_time"},
        {"tuk/plan/load", "tukplan|sido,school,year,hakki?,teacher|"}, {"tuk/bo/load", "tukbo|sido,school,year,date,myid|write=writeId,maketime=_time"},
        {"tuk/total/load", "tuktotal|sido,school,hakki|"}, {"sijeong/load", "sijeong|sido,school,year|"},
        {"sijeong/old", "sijeongold|sido,school|"}, {"work/load", "work|myid|"},
        {"yemun/query", "yemun|category,hakki,ju,wol|id=_id"}, {"yemun/pool", "yemun||id=_id"},
        {"yemun/year", "yemunschool|year,hakki,ju|id=_id"}, {"yemun/school/query", "yemunschool|year,sido,school,hakki,ju|id=_id"},
        {"sigan/list", "^sigan|year,hak,hakki,sido?|date=_time"}, {"sisu/list", "^sisu|year,sido?|date=_time"},
        {"kkan/schools", "^kkan|hak|ksido=sido,kschool=school"}, {"tuk/plan/teachers", "^tukplan|sido,school,year|tname=jname,cnt=count"}}

    ' path -> kind | filter fields: the latest matching head with found = true, or found = false
    Private ReadOnly Heads As New Dictionary(Of String, String) From {
        {"sisu/load", "sisu|sido,school,year"}, {"sigan/load", "sigan|sido,school,year,hak,ban,hakki"},
        {"haksa/susilsu", "haksa|sido,school,year"}, {"shareowner/get", "shareowner|sido,school,year,item,grade"},
        {"meal/get", "meal|sido,school,date"}}

    ' path -> kind | filter fields: removes the matching rows
    Private ReadOnly Deletes As New Dictionary(Of String, String) From {
        {"shareowner/clear", "shareowner|sido,school,year,item,grade"}, {"tuk/bo/delete", "tukbo|sido,school,year,date,myid"},
        {"tuk/total/clear", "tuktotal|sido,school,hakki"}, {"shareaudit/deletebyitem", "shareaudit|sido,school,year,item"},
        {"curri/share/delete", "currishare|sido,school,ban,grade,hakki,code,year"}}

    Public ReadOnly Opts As New JsonSerializerOptions With {.Encoder = JavaScriptEncoder.UnsafeRelaxedJsonEscaping}

    ''' <summary>The paths this stand-in (with EduApiFiles) answers; /api/chat/ is the chat stand-in's.</summary>
    Public Function Serves(p As String) As Boolean
        Return (p.StartsWith("/api/") AndAlso Not p.StartsWith("/api/chat/")) OrElse p = "/health" OrElse p.StartsWith("/blob/") OrElse p = "/list" OrElse p = "/down"
    End Function

    Public Sub Handle(ctx As HttpListenerContext, p As String)
        If p.StartsWith("/blob/") Then
            EduApiFiles.Blob(ctx, p.Substring(6))
            Return
        End If
        If p = "/list" OrElse p = "/down" Then
            EduApiFiles.FileService(ctx, p)
            Return
        End If
        If p = "/health" Then
            Dim db As Boolean
            Try
                Using cn = OpenDb()
                    db = CLng(Cmd(cn, "select count(*) from edu_doc").ExecuteScalar()) >= 0
                End Using
            Catch
            End Try
            Reply(ctx, 200, "{""ok"":true,""db"":" & If(db, "true", "false") & "}", "application/json")
            Return
        End If
        If p = "/api/account/reset" Then
            EduApiShare.ResetLink(ctx)
            Return
        End If
        Serve(ctx, Function(cn, req) Answer(cn, p.Substring(5), req, ctx))
    End Sub

    ''' <summary>Checks X-Edu-Key, reads the request (JSON body, or a GET's query) and replies answer's JSON; 404 for Nothing.</summary>
    Public Sub Serve(ctx As HttpListenerContext, answer As Func(Of MySqlConnection, JsonObject, JsonNode))
        If ctx.Request.Headers("X-Edu-Key") <> Setting("STUB_EDU_API_KEY", "YOUR_EDU_API_KEY") Then
            Reply(ctx, 401, "{""ok"":false,""msg"":""invalid key""}", "application/json")
            Return
        End If
        Dim req As JsonObject
        If ctx.Request.HttpMethod = "GET" Then
            req = New JsonObject
            For Each n As String In ctx.Request.QueryString.Keys
                If n IsNot Nothing Then req(n) = ctx.Request.QueryString(n)
            Next
        Else
            Dim body = Encoding.UTF8.GetString(ReadBody(ctx))
            req = If(String.IsNullOrWhiteSpace(body), New JsonObject, JsonNode.Parse(body).AsObject())
        End If
        Dim res As JsonNode
        Using cn = OpenDb()
            res = answer(cn, req)
        End Using
        If res Is Nothing Then
            Reply(ctx, 404, "{""ok"":false,""msg"":""unknown api""}", "application/json")
        Else
            Reply(ctx, 200, res.ToJsonString(Opts), "application/json; charset=utf-8")
        End If
    End Sub

    Private Function Answer(cn As MySqlConnection, op As String, req As JsonObject, ctx As HttpListenerContext) As JsonNode
        Dim res = If(EduApiShare.Answer(cn, op, req, ctx), If(EduApiFiles.Answer(cn, op, req, ctx),
                  If(EduApiStats.Answer(cn, op, req), EduApiAi.Answer(cn, op, req))))
        If res IsNot Nothing Then Return res
        Dim spec As String = Nothing
        If Saves.TryGetValue(op, spec) Then Return Ok("count", Save(cn, spec, req))
        If Lists.TryGetValue(op, spec) Then
            Dim f = spec.Split("|"c)
            Dim arr As New JsonArray
            For Each r In Rows(cn, KindOf(f(0).TrimStart("^"c), req), f(0).StartsWith("^"), req, f(1))
                arr.Add(Out(r, f(2)))
            Next
            Return arr
        End If
        If Heads.TryGetValue(op, spec) Then
            Dim f = spec.Split("|"c)
            Dim r = Rows(cn, KindOf(f(0), req), True, req, f(1)).LastOrDefault()
            Dim o = If(r Is Nothing, New JsonObject, Out(r))
            o("found") = r IsNot Nothing
            Return o
        End If
        If Deletes.TryGetValue(op, spec) Then
            Dim f = spec.Split("|"c)
            Dim n = 0
            For Each h In {True, False}
                For Each r In Rows(cn, f(0), h, req, f(1))
                    n += Cmd(cn, "delete from edu_doc where id = @p0", r.Id).ExecuteNonQuery()
                Next
            Next
            Return Ok("count", n)
        End If
        Return Nothing
    End Function

    ''' <summary>A load's kind; kind "sample" in the request asks for a school's work copy (haksa, gong).</summary>
    Private Function KindOf(kind As String, req As JsonObject) As String
        Return kind & If(S(req, "kind") = "sample", ".sample", "")
    End Function

    ''' <summary>Stores a save as its spec says (see Saves); the number of items.</summary>
    Public Function Save(cn As MySqlConnection, spec As String, req As JsonObject) As Integer
        Dim f = spec.Split("|"c)
        Dim kind = f(0), itemKeys = f(3)
        Dim items = ItemsOf(req, f(2))
        Dim head As New JsonObject
        For Each kv In req
            If Not TypeOf kv.Value Is JsonArray AndAlso Not TypeOf kv.Value Is JsonObject Then head(kv.Key) = kv.Value?.DeepClone()
        Next
        head("count") = items.Count
        Dim gk = KeyOf(head, f(1))
        Dim stamp = S(req, "stamp")
        If stamp = "" Then stamp = S(req, "logTag")
        If itemKeys <> "+" Then
            Cmd(cn, "delete from edu_doc where kind = @p0 and k = @p1" & If(itemKeys = "", "", " and seq = 0"), kind, gk).ExecuteNonQuery()
            Insert(cn, kind, gk, 0, head, stamp)
        End If
        For i = 0 To items.Count - 1
            Dim it = items(i)
            For Each kv In head
                If Not it.ContainsKey(kv.Key) Then it(kv.Key) = kv.Value?.DeepClone()
            Next
            Dim k = gk
            If itemKeys <> "" AndAlso itemKeys <> "+" Then
                k &= "|" & KeyOf(it, itemKeys)
                Cmd(cn, "delete from edu_doc where kind = @p0 and k = @p1", kind, k).ExecuteNonQuery()
            End If
            Insert(cn, kind, k, i + 1, it, stamp)
        Next
        Return items.Count
    End Function

    Public Function Insert(cn As MySqlConnection, kind As String, k As String, seq As Integer, data As JsonObject, Optional stamp As String = "") As Long
        Dim c = Cmd(cn, "insert into edu_doc (kind, k, seq, data, stamp) values (@p0, @p1, @p2, @p3, @p4)", kind, k, seq, data.ToJsonString(Opts), If(stamp, ""))
        c.ExecuteNonQuery()
        Return c.LastInsertedId
    End Function

    ''' <summary>Keeps data as the one head row of key k, in place of what k held.</summary>
    Public Function Put(cn As MySqlConnection, kind As String, k As String, data As JsonObject, Optional stamp As String = "") As Long
        Cmd(cn, "delete from edu_doc where kind = @p0 and k = @p1", kind, k).ExecuteNonQuery()
        Return Insert(cn, kind, k, 0, data, stamp)
    End Function

    Public Sub Update(cn As MySqlConnection, r As Row)
        Cmd(cn, "update edu_doc set data = @p0, hits = @p1 where id = @p2", r.Data.ToJsonString(Opts), r.Hits, r.Id).ExecuteNonQuery()
    End Sub

    ''' <summary>The list field's elements as objects: an array becomes x1..xn, a plain value "text".</summary>
    Private Function ItemsOf(req As JsonObject, field As String) As List(Of JsonObject)
        Dim lst As New List(Of JsonObject)
        If field = "." Then lst.Add(New JsonObject)
        Dim arr = If(field = "" OrElse field = ".", Nothing, TryCast(req(field), JsonArray))
        If arr Is Nothing Then Return lst
        For Each e In arr
            If TypeOf e Is JsonObject Then
                lst.Add(e.DeepClone().AsObject())
            ElseIf TypeOf e Is JsonArray Then
                Dim o As New JsonObject
                For Each c In e.AsArray()
                    o("x" & (o.Count + 1)) = c?.DeepClone()
                Next
                lst.Add(o)
            Else
                lst.Add(New JsonObject From {{"text", e?.DeepClone()}})
            End If
        Next
        Return lst
    End Function

    ''' <summary>The rows of a kind (heads or items), in save order, whose fields match the request's.</summary>
    ''' <remarks>k: only the rows of that key; id: only that row.</remarks>
    Public Function Rows(cn As MySqlConnection, kind As String, heads As Boolean, Optional req As JsonObject = Nothing, Optional fields As String = "",
                         Optional k As String = Nothing, Optional id As Long = 0) As List(Of Row)
        Dim lst As New List(Of Row)
        Using rd = Cmd(cn, "select id, seq, data, stamp, hits, updated from edu_doc where kind = @p0 and " & If(heads, "seq = 0", "seq > 0") &
                           If(k Is Nothing, "", " and k = @p1") & If(id = 0, "", " and id = @p2") & " order by id", kind, If(k, ""), id).ExecuteReader()
            While rd.Read()
                Dim r As New Row With {.Id = rd.GetInt64(0), .Seq = rd.GetInt32(1), .Data = JsonNode.Parse(rd.GetString(2)).AsObject(),
                    .Stamp = rd.GetString(3), .Hits = rd.GetInt32(4), .Time = rd.GetDateTime(5).ToString("yyyy-MM-dd HH:mm:ss")}
                If req Is Nothing OrElse Matches(r.Data, req, fields) Then lst.Add(r)
            End While
        End Using
        Return lst
    End Function

    ''' <summary>True when each of the fields the request names holds the same value in d, empty included; a field
    ''' written "name?" matches all when the request gives it empty.</summary>
    Public Function Matches(d As JsonObject, req As JsonObject, fields As String) As Boolean
        For Each f In fields.Split(","c, StringSplitOptions.RemoveEmptyEntries)
            Dim n = f.TrimEnd("?"c), v = Norm(n, S(req, n))
            If req.ContainsKey(n) AndAlso Not (v = "" AndAlso f.EndsWith("?")) AndAlso Norm(n, S(d, n)) <> v Then Return False
        Next
        Return True
    End Function

    Public Function KeyOf(o As JsonObject, fields As String) As String
        Return String.Join("|", fields.Split(","c, StringSplitOptions.RemoveEmptyEntries).Select(Function(f) Norm(f, S(o, f))))
    End Function

    ''' <summary>A key value: school names compare in full ("○○초" and "○○" as "○○초등학교").</summary>
    Public Function Norm(field As String, v As String) As String
        v = v.Trim()
        If field <> "school" OrElse v = "" OrElse v.EndsWith("초등학교") Then Return v
        Return If(v.EndsWith("초"), v & "등학교", v & "초등학교")
    End Function

    ''' <summary>A row as the client reads it: each plain value as a string, then the renames (out=field, _id, _time).</summary>
    Public Function Out(r As Row, Optional renames As String = "") As JsonObject
        Dim o As New JsonObject
        For Each kv In r.Data
            If kv.Value Is Nothing OrElse TypeOf kv.Value Is JsonValue Then o(kv.Key) = S(r.Data, kv.Key)
        Next
        For Each rn In renames.Split(","c, StringSplitOptions.RemoveEmptyEntries)
            Dim p = rn.Split("="c)
            o(p(0)) = If(p(1) = "_id", r.Id.ToString(), If(p(1) = "_time", r.Time, S(r.Data, p(1))))
        Next
        Return o
    End Function

    ''' <summary>A field as text: a string as it is, a number or true/false as written, missing or null as "".</summary>
    Public Function S(o As JsonObject, name As String) As String
        Dim v As JsonNode = Nothing
        If o Is Nothing OrElse Not o.TryGetPropertyValue(name, v) OrElse v Is Nothing Then Return ""
        If v.GetValueKind() = JsonValueKind.String Then Return v.GetValue(Of String)()
        Return If(TypeOf v Is JsonValue, v.ToJsonString(), "")
    End Function

    Public Function Num(o As JsonObject, name As String) As Long
        Dim n As Long
        Long.TryParse(S(o, name), n)
        Return n
    End Function

    ''' <summary>{ok: true} with the given name/value pairs.</summary>
    Public Function Ok(ParamArray kv() As Object) As JsonObject
        Dim o As New JsonObject From {{"ok", True}}
        For i = 0 To kv.Length - 2 Step 2
            o(CStr(kv(i))) = If(TypeOf kv(i + 1) Is JsonNode, DirectCast(kv(i + 1), JsonNode), JsonSerializer.SerializeToNode(kv(i + 1)))
        Next
        Return o
    End Function

    Public Function Fail(msg As String) As JsonObject
        Return New JsonObject From {{"ok", False}, {"msg", msg}}
    End Function

    Public Function Arr(items As IEnumerable(Of JsonNode)) As JsonArray
        Return New JsonArray(items.ToArray())
    End Function

    Public Function Strs(values As IEnumerable(Of String)) As JsonArray
        Return New JsonArray(values.Select(Function(v) CType(JsonValue.Create(v), JsonNode)).ToArray())
    End Function
End Module
