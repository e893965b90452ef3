' Stand-in for the chat server the 002 client talks to (ChatWebApi and the report members of ServerApiClient),
' which can't be had here: every POST /api/chat/<op>. Rooms, messages, files, pins, reactions, votes, reads, groups,
' subscriptions and reports live in MariaDB (chat_* tables in schema.sql). School-side rooms are kept apart per
' (sido|school); national rooms (dmx_, grpx_, grade_) share one scope. Push goes through the SignalR hub in
' ChatHub.vb; without a push URL the client polls. Settings: STUB_EDU_API_KEY (YOUR_EDU_API_KEY), STUB_HQ_PW (YOUR_HQ_PW).
Imports System.Text.Json.Nodes

Module ChatApi
    Public Sub Handle(ctx As HttpListenerContext, op As String)
        EduApi.Serve(ctx, Function(cn, req) Answer(cn, op, req))
    End Sub

    Private Function ScopeOf(req As JsonObject, room As String) As String
        Return ChatHub.Scope(room, S(req, "sido"), S(req, "school"))
    End Function

    Private Function Items(rows As IEnumerable(Of JsonNode)) As JsonObject
        Return Ok("items", Arr(rows))
    End Function

    Private Const MsgCols As String = "num, sender_key, sender, content, time, file_id, file_name, reply_to, reply_sender, reply_text, ver, deleted, deleted_by, edited, updated"

    Private Function MsgOf(rd As MySqlDataReader) As JsonObject
        Dim o As New JsonObject From {
            {"num", rd.GetInt64(0)}, {"senderKey", FieldText(rd, 1)}, {"sender", FieldText(rd, 2)}, {"content", FieldText(rd, 3)},
            {"time", FieldText(rd, 4)}, {"fileId", rd.GetInt64(5)}, {"fileName", FieldText(rd, 6)}, {"replyTo", rd.GetInt64(7)},
            {"replySender", FieldText(rd, 8)}, {"replyText", FieldText(rd, 9)}, {"ver", rd.GetInt64(10)}, {"deleted", rd.GetInt32(11) <> 0},
            {"deletedBy", FieldText(rd, 12)}, {"edited", rd.GetInt32(13) <> 0}, {"updatedt", FieldText(rd, 14).Replace(" ", "T")}}
        If rd.GetInt32(11) <> 0 Then o("content") = "(삭제된 메시지)"
        Return o
    End Function

    ''' <summary>Messages of a room in the request's scope.</summary>
    Private Function Messages(cn As MySqlConnection, req As JsonObject, where As String, order As String, max As Long, ParamArray extra() As Object) As JsonObject
        Dim room = S(req, "room"), scope = ScopeOf(req, room)
        Dim vals As New List(Of Object) From {room, scope}
        vals.AddRange(extra)
        Dim sql = "select " & MsgCols & " from chat_msg where room = @p0 and scope = @p1 " & where &
                  " order by num " & order & " limit " & Math.Max(1, Math.Min(1000, max))
        Dim lst As New List(Of JsonObject)
        Using rd = Cmd(cn, sql, vals.ToArray()).ExecuteReader()
            While rd.Read()
                lst.Add(MsgOf(rd))
            End While
        End Using
        If order = "desc" Then lst.Reverse()
        Return Items(lst)
    End Function

    Private Function Answer(cn As MySqlConnection, op As String, req As JsonObject) As JsonNode
        Dim room = S(req, "room"), key = S(req, "key"), user = S(req, "user")
        Select Case op
            Case "recent"
                Dim max = If(Num(req, "max") > 0, Num(req, "max"), 50)
                If Num(req, "since") > 0 Then Return Messages(cn, req, "and num > @p2", "asc", max, Num(req, "since"))
                Return Messages(cn, req, "", "desc", max)
            Case "since"
                Return Messages(cn, req, "and num > @p2", "asc", 1000, Num(req, "since"))
            Case "before"
                Return Messages(cn, req, "and num < @p2", "desc", If(Num(req, "max") > 0, Num(req, "max"), 100), Num(req, "before"))
            Case "floor"
                Dim f = Cmd(cn, "select coalesce(min(num), 1) - 1 from chat_msg where time >= now() - interval 1 year").ExecuteScalar()
                Return Ok("floor", Convert.ToInt64(f))
            Case "send"
                Cmd(cn, "insert into chat_msg (scope, room, sender_key, sender, content, time, file_id, file_name, reply_to, reply_sender, reply_text, dept, ver, updated) " &
                        "values (@p0, @p1, @p2, @p3, @p4, now(), @p5, @p6, @p7, @p8, @p9, @p10, 0, now())",
                    ScopeOf(req, room), room, If(S(req, "senderKey") = "", key, S(req, "senderKey")), S(req, "sender"), S(req, "content"),
                    Num(req, "fileId"), S(req, "fileName"), Num(req, "replyTo"), S(req, "replySender"), S(req, "replyText"), S(req, "dept")).ExecuteNonQuery()
                Dim newNum = Convert.ToInt64(Cmd(cn, "select last_insert_id()").ExecuteScalar())
                Cmd(cn, "update chat_msg set ver = num where num = @p0", newNum).ExecuteNonQuery()
                Return Ok("num", newNum)
            Case "edit"
                Dim n = Cmd(cn, "update chat_msg set content = @p0, edited = 1, ver = ver + 1, updated = now() where num = @p1 and sender_key = @p2 and deleted = 0",
                            S(req, "content"), Num(req, "num"), If(S(req, "senderKey") = "", key, S(req, "senderKey"))).ExecuteNonQuery()
                Return If(n > 0, Ok(), Fail("고칠 수 없는 글입니다"))
            Case "delete"
                Dim n As Integer
                If S(req, "admin") = "true" Then
                    n = Cmd(cn, "update chat_msg set deleted = 1, deleted_by = @p0, ver = ver + 1, updated = now() where num = @p1", S(req, "by"), Num(req, "num")).ExecuteNonQuery()
                Else
                    n = Cmd(cn, "update chat_msg set deleted = 1, deleted_by = @p0, ver = ver + 1, updated = now() where num = @p1 and sender_key = @p2",
                            user, Num(req, "num"), If(S(req, "senderKey") = "", key, S(req, "senderKey"))).ExecuteNonQuery()
                End If
                Return If(n > 0, Ok(), Fail("지울 수 없는 글입니다"))
            Case "delete/mine"
                Dim n = Cmd(cn, "update chat_msg set deleted = 1, deleted_by = @p0, ver = ver + 1, updated = now() where sender_key in (@p1, @p2) and deleted = 0",
                            user, key, S(req, "anonKey")).ExecuteNonQuery()
                Return Ok("count", n)
            Case "file/upload"
                Dim data = Convert.FromBase64String(S(req, "data"))
                Cmd(cn, "insert into chat_file (name, data) values (@p0, @p1)", S(req, "fileName"), data).ExecuteNonQuery()
                Return Ok("fileId", Convert.ToInt64(Cmd(cn, "select last_insert_id()").ExecuteScalar()))
            Case "file/get"
                Using rd = Cmd(cn, "select name, data from chat_file where id = @p0", Num(req, "fileId")).ExecuteReader()
                    If Not rd.Read() Then Return Fail("파일이 없습니다")
                    Return Ok("fileName", rd.GetString(0), "data", Convert.ToBase64String(DirectCast(rd.GetValue(1), Byte())))
                End Using
            Case "unread"
                Dim arr As New List(Of JsonNode)
                Dim reads = TryCast(req("reads"), JsonObject)
                If reads IsNot Nothing Then
                    For Each kv In reads
                        Dim n = Cmd(cn, "select count(*) from chat_msg where room = @p0 and scope = @p1 and num > @p2 and sender_key <> @p3 and deleted = 0",
                                    kv.Key, ScopeOf(req, kv.Key), CLng(kv.Value.ToString()), key).ExecuteScalar()
                        arr.Add(New JsonObject From {{"room", kv.Key}, {"count", Convert.ToInt64(n)}})
                    Next
                End If
                Return Items(arr)
            Case "rooms"
                Return Rooms(cn, req, key, user)
            Case "pin/set"
                Cmd(cn, "replace into chat_pin (scope, room, num, text, sender, owner_key) values (@p0, @p1, @p2, @p3, @p4, @p5)",
                    ScopeOf(req, room), room, Num(req, "num"), S(req, "text"), S(req, "sender"), If(Num(req, "num") > 0, key, "")).ExecuteNonQuery()
                Return Ok()
            Case "pin/get"
                Using rd = Cmd(cn, "select num, text, sender, owner_key from chat_pin where scope = @p0 and room = @p1", ScopeOf(req, room), room).ExecuteReader()
                    If Not rd.Read() Then Return Ok("num", 0, "text", "", "sender", "", "ownerKey", "")
                    Return Ok("num", rd.GetInt64(0), "text", rd.GetString(1), "sender", rd.GetString(2), "ownerKey", rd.GetString(3))
                End Using
            Case "react/list"
                Return Items(ByNums(cn, req, "select num, sender_key, emoji from chat_react where num in ({0})",
                                    Function(rd) New JsonObject From {{"num", rd.GetInt64(0)}, {"senderKey", rd.GetString(1)}, {"emoji", rd.GetString(2)}}))
            Case "react/toggle"
                Dim n = Cmd(cn, "delete from chat_react where num = @p0 and sender_key = @p1 and emoji = @p2", Num(req, "num"), key, S(req, "emoji")).ExecuteNonQuery()
                If n = 0 Then Cmd(cn, "insert into chat_react (num, sender_key, emoji) values (@p0, @p1, @p2)", Num(req, "num"), key, S(req, "emoji")).ExecuteNonQuery()
                Return Ok("on", n = 0)
            Case "vote/list"
                Return Items(ByNums(cn, req, "select num, sender_key, opt from chat_vote where num in ({0})",
                                    Function(rd) New JsonObject From {{"num", rd.GetInt64(0)}, {"senderKey", rd.GetString(1)}, {"opt", rd.GetInt32(2)}}))
            Case "vote"
                Cmd(cn, "replace into chat_vote (num, sender_key, opt) values (@p0, @p1, @p2)", Num(req, "num"), key, Num(req, "opt")).ExecuteNonQuery()
                Return Ok()
            Case "read/list"
                Dim lst As New List(Of JsonNode)
                Using rd = Cmd(cn, "select sender_key, last_num from chat_read where scope = @p0 and room = @p1", ScopeOf(req, room), room).ExecuteReader()
                    While rd.Read()
                        lst.Add(New JsonObject From {{"senderKey", rd.GetString(0)}, {"lastNum", rd.GetInt64(1)}})
                    End While
                End Using
                Return Items(lst)
            Case "read/set"
                Cmd(cn, "insert into chat_read (scope, room, sender_key, last_num) values (@p0, @p1, @p2, @p3) " &
                        "on duplicate key update last_num = greatest(last_num, values(last_num))", ScopeOf(req, room), room, key, Num(req, "lastNum")).ExecuteNonQuery()
                Return Ok()
            Case "participants"
                Dim cross = S(req, "cross") = "true"
                Dim lst As New List(Of JsonNode)
                Using rd = Cmd(cn, "select distinct sender_key from chat_msg where scope = @p0 and sender_key not like 'anon|%'",
                               If(cross, "", S(req, "sido") & "|" & S(req, "school"))).ExecuteReader()
                    While rd.Read()
                        If rd.GetString(0) <> key Then lst.Add(New JsonObject From {{"key", rd.GetString(0)}})
                    End While
                End Using
                Return Items(lst)
            Case "report"
                Cmd(cn, "insert into chat_report (msg_num, reason, reporter_key, note) values (@p0, @p1, @p2, @p3)",
                    Num(req, "msgNum"), S(req, "reason"), S(req, "reporterKey"), S(req, "note")).ExecuteNonQuery()
                Return Ok()
            Case "reports"
                If S(req, "key") <> Setting("STUB_HQ_PW", "YOUR_HQ_PW") Then Return Fail("비밀번호가 맞지 않습니다")
                Dim lst As New List(Of JsonNode)
                Using rd = Cmd(cn, "select id, msg_num, reason from chat_report where status = '' order by id").ExecuteReader()
                    While rd.Read()
                        lst.Add(New JsonObject From {{"id", rd.GetInt64(0)}, {"msgNum", rd.GetInt64(1)}, {"reason", rd.GetString(2)}})
                    End While
                End Using
                Return Items(lst)
            Case "report/resolve"
                If S(req, "key") <> Setting("STUB_HQ_PW", "YOUR_HQ_PW") Then Return Fail("비밀번호가 맞지 않습니다")
                If S(req, "action") = "delete" Then
                    Cmd(cn, "update chat_msg set deleted = 1, deleted_by = '신고 처리', ver = ver + 1, updated = now() where num = @p0", Num(req, "msgNum")).ExecuteNonQuery()
                End If
                Cmd(cn, "update chat_report set status = @p0 where id = @p1", S(req, "action"), Num(req, "id")).ExecuteNonQuery()
                Return Ok()
        End Select
        If op.StartsWith("group/") Then Return Group(cn, op.Substring(6), req, key, user)
        If op.StartsWith("sub/") Then Return Subs(cn, op.Substring(4), req)
        Return Nothing
    End Function

    ''' <summary>Rows of a "... in ({0})" query over the request's nums.</summary>
    Private Function ByNums(cn As MySqlConnection, req As JsonObject, sql As String, row As Func(Of MySqlDataReader, JsonObject)) As List(Of JsonNode)
        Dim nums = If(TryCast(req("nums"), JsonArray), New JsonArray).Select(Function(n) CLng(n.ToString())).ToList()
        Dim lst As New List(Of JsonNode)
        If nums.Count = 0 Then Return lst
        Using rd = Cmd(cn, String.Format(sql, String.Join(",", nums.Select(Function(n, i) "@p" & i))), nums.Cast(Of Object)().ToArray()).ExecuteReader()
            While rd.Read()
                lst.Add(row(rd))
            End While
        End Using
        Return lst
    End Function

    ''' <summary>My 1:1 rooms (dm_ with my id in my school, dmx_ I wrote in), my groups, and their unread counts.</summary>
    Private Function Rooms(cn As MySqlConnection, req As JsonObject, key As String, user As String) As JsonObject
        Dim scope = S(req, "sido") & "|" & S(req, "school")
        Dim dms As New JsonArray, groups As New JsonArray, unread As New JsonObject
        Dim ids As New List(Of String)
        Using rd = Cmd(cn, "select room, max(num), max(time) from chat_msg where ((scope = @p0 and (room like @p1 or room like @p2)) or " &
                           "(scope = '' and room like 'dmx\_%' and room in (select room from chat_msg where sender_key = @p3))) group by room",
                       scope, "dm\_" & user & "\_\_%", "dm\_%\_\_" & user, key).ExecuteReader()
            While rd.Read()
                Dim rid = rd.GetString(0)
                Dim other = ""
                If rid.StartsWith("dm_") Then
                    Dim p = rid.Substring(3).Split(New String() {"__"}, StringSplitOptions.None)
                    other = If(p(0) = user, p(1), p(0))
                End If
                dms.Add(New JsonObject From {{"roomId", rid}, {"otherId", other}, {"lastNum", rd.GetInt64(1)}, {"lastTime", FieldText(rd, 2)}})
                ids.Add(rid)
            End While
        End Using
        Using rd = Cmd(cn, "select g.id, g.cross_room, g.title, (select count(*) from chat_member m2 where m2.room = m.room) from chat_member m " &
                           "join chat_group g on m.room = concat(if(g.cross_room, 'grpx_', 'grp_'), g.id) " &
                           "where (g.cross_room = 0 and g.scope = @p0 and m.id = @p1) or (g.cross_room = 1 and m.id = @p2)", scope, user, key).ExecuteReader()
            While rd.Read()
                Dim rid = If(rd.GetInt32(1) <> 0, "grpx_", "grp_") & rd.GetInt64(0)
                groups.Add(New JsonObject From {{"roomId", rid}, {"title", rd.GetString(2)}, {"memberCount", rd.GetInt64(3)}})
                ids.Add(rid)
            End While
        End Using
        For Each rid In ids
            Dim sc = ScopeOf(req, rid)
            Dim n = Cmd(cn, "select count(*) from chat_msg m where m.room = @p0 and m.scope = @p1 and m.sender_key <> @p2 and m.deleted = 0 and " &
                            "m.num > coalesce((select last_num from chat_read r where r.scope = @p1 and r.room = @p0 and r.sender_key = @p2), 0)",
                        rid, sc, key).ExecuteScalar()
            If Convert.ToInt64(n) > 0 Then unread(rid) = Convert.ToInt64(n)
        Next
        For Each g In groups
            Dim t = Cmd(cn, "select max(time) from chat_msg where room = @p0", g("roomId").ToString()).ExecuteScalar()
            g("lastTime") = If(t Is Nothing OrElse IsDBNull(t), "", CDate(t).ToString("yyyy-MM-dd HH:mm:ss"))
        Next
        Return Ok("dms", dms, "groups", groups, "unread", unread)
    End Function

    Private Function Group(cn As MySqlConnection, op As String, req As JsonObject, key As String, user As String) As JsonNode
        Dim scope = S(req, "sido") & "|" & S(req, "school")
        Dim members = If(TryCast(req("members"), JsonArray), New JsonArray).Select(Function(n) n.ToString()).Where(Function(x) x <> "").Distinct().ToList()
        Select Case op
            Case "create"
                Dim cross = S(req, "cross") = "true"
                Cmd(cn, "insert into chat_group (scope, cross_room, title) values (@p0, @p1, @p2)", If(cross, "", scope), If(cross, 1, 0), S(req, "title")).ExecuteNonQuery()
                Dim rid = If(cross, "grpx_", "grp_") & Convert.ToInt64(Cmd(cn, "select last_insert_id()").ExecuteScalar())
                If Not members.Contains(If(cross, key, user)) Then members.Insert(0, If(cross, key, user))
                For Each m In members
                    Cmd(cn, "insert ignore into chat_member (room, id) values (@p0, @p1)", rid, m).ExecuteNonQuery()
                Next
                Return Ok("room", rid)
            Case "add"
                Dim n = 0
                For Each m In members
                    n += Cmd(cn, "insert ignore into chat_member (room, id) values (@p0, @p1)", S(req, "room"), m).ExecuteNonQuery()
                Next
                Return Ok("added", n)
            Case "find"
                members.Add(user)
                Dim want = String.Join(",", members.Distinct().OrderBy(Function(x) x, StringComparer.Ordinal))
                Using rd = Cmd(cn, "select m.room, group_concat(m.id order by m.id separator ',') from chat_member m join chat_group g on m.room = concat('grp_', g.id) " &
                                   "where g.cross_room = 0 and g.scope = @p0 group by m.room", scope).ExecuteReader()
                    While rd.Read()
                        Dim have = String.Join(",", rd.GetString(1).Split(","c).OrderBy(Function(x) x, StringComparer.Ordinal))
                        If have = want Then Return Ok("room", rd.GetString(0))
                    End While
                End Using
                Return Ok("room", "")
            Case "rename"
                Cmd(cn, "update chat_group set title = @p0 where concat(if(cross_room, 'grpx_', 'grp_'), id) = @p1", S(req, "title"), S(req, "room")).ExecuteNonQuery()
                Return Ok()
            Case "info"
                Dim t = Cmd(cn, "select title from chat_group where concat(if(cross_room, 'grpx_', 'grp_'), id) = @p0", S(req, "room")).ExecuteScalar()
                Return Ok("title", If(t Is Nothing, "", t.ToString()))
            Case "members"
                Dim lst As New List(Of JsonNode)
                Using rd = Cmd(cn, "select m.id, (select c.sender from chat_msg c where c.sender_key = m.id or c.sender_key like concat('%|', m.id) order by c.num desc limit 1) " &
                                   "from chat_member m where m.room = @p0", S(req, "room")).ExecuteReader()
                    While rd.Read()
                        lst.Add(New JsonObject From {{"id", rd.GetString(0)}, {"name", FieldText(rd, 1)}, {"key", If(rd.GetString(0).Contains("|"), rd.GetString(0), "")}})
                    End While
                End Using
                Return Items(lst)
        End Select
        Return Nothing
    End Function

    Private Function Subs(cn As MySqlConnection, op As String, req As JsonObject) As JsonNode
        Dim uk = S(req, "userKey"), room = S(req, "room")
        Select Case op
            Case "join"
                Cmd(cn, "replace into chat_sub (user_key, room, anchor) values (@p0, @p1, @p2)", uk, room, Num(req, "anchor")).ExecuteNonQuery()
                Return Ok()
            Case "leave"
                Cmd(cn, "delete from chat_sub where user_key = @p0 and room = @p1", uk, room).ExecuteNonQuery()
                Return Ok()
            Case "list"
                Dim lst As New List(Of JsonNode)
                Using rd = Cmd(cn, "select room, anchor from chat_sub where user_key = @p0", uk).ExecuteReader()
                    While rd.Read()
                        lst.Add(New JsonObject From {{"room", rd.GetString(0)}, {"anchor", rd.GetInt64(1)}})
                    End While
                End Using
                Return Items(lst)
            Case "activity"
                Dim scope = ScopeOf(req, room)
                Dim maxNo = Convert.ToInt64(Cmd(cn, "select coalesce(max(num), 0) from chat_msg where room = @p0 and scope = @p1", room, scope).ExecuteScalar())
                Dim readNo = Convert.ToInt64(If(Cmd(cn, "select last_num from chat_read where scope = @p0 and room = @p1 and sender_key = @p2", scope, room, uk).ExecuteScalar(), 0))
                Dim today = Convert.ToInt64(Cmd(cn, "select count(*) from chat_msg where room = @p0 and scope = @p1 and time >= curdate()", room, scope).ExecuteScalar()) > 0
                Return Ok("maxNo", maxNo, "readNo", readNo, "today", today)
        End Select
        Return Nothing
    End Function
End Module
