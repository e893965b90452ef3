' Stand-in for the 002 web API (see EduApi): the paths that do more than keep and hand back rows — class
' passwords (/api/account/*), notices, share stamps and the schools that shared, error reports and suggestion
' status, grade settings, the specialist-teacher extras, curriculum and textbook choices, shared forms and styles,
' shared related-area files. HQ password STUB_HQ_PW (YOUR_HQ_PW); HQ addresses STUB_HQ_IPS (comma list, none).
Imports System.Security.Cryptography
Imports System.Text.Json
Imports System.Text.Json.Nodes

''' <summary>
''' Answers the share-side API operations by their op string. Answer sends account/ ops to Account,
''' and notice/ ops plus the goldenbell path to Notice. It handles stamps, reference schools, error
''' reports, suggestion status, tokens and grade settings itself. Ops left after its Select go to
''' Tuk when they start with tuk/, or else to Shared_, which returns Nothing for an op it does not
''' know.
''' </summary>
Module EduApiShare
    ' share/stamp table -> kind of the save that records it
    Private ReadOnly StampKinds As New Dictionary(Of String, String) From {
        {"education_schedule_h2", "haksa"}, {"gong", "gong"}, {"edu_school_events_h2", "hangsa"}, {"sisu", "sisustamp"},
        {"jeondam", "jeondam"}, {"hangsa2", "hangsa2"}}
    ' refschools domain -> kind
    Private ReadOnly DomainKinds As New Dictionary(Of String, String) From {
        {"학사일정", "haksa"}, {"학년행사", "hangsa2"}, {"학교행사", "hangsa"}, {"비교과", "bigyo"}}

    Public Function Answer(cn As MySqlConnection, op As String, req As JsonObject, ctx As HttpListenerContext) As JsonNode
        If op.StartsWith("account/") Then Return Account(cn, op.Substring(8), req, ctx)
        If op.StartsWith("notice/") OrElse op = "tos/public/goldenbell" Then Return Notice(cn, op, req)
        Select Case op
            Case "share/stamp", "share/rawstamp"
                Dim kind As String = Nothing
                If Not StampKinds.TryGetValue(S(req, "table"), kind) Then Return New JsonObject From {{"stamp", ""}}
                Dim r = Rows(cn, kind, True, req, If(op = "share/rawstamp", "sido,school,year,hak", "sido,school,year")).LastOrDefault()
                Return New JsonObject From {{"stamp", If(r?.Stamp, "")}}
            Case "refschools"
                Dim kind As String = Nothing
                If Not DomainKinds.TryGetValue(S(req, "domain"), kind) Then Return New JsonArray
                Dim fields = "year" & If(S(req, "nationwide") = "true", "", ",sido?") & If(kind = "hangsa2" AndAlso Num(req, "hak") > 0, ",hak", "")
                Dim arr As New JsonArray
                For Each k In {"share", "sample"}.Where(Function(x) S(req, "kind") = "all" OrElse S(req, "kind") = x OrElse (x = "share" AndAlso S(req, "kind") = ""))
                    For Each g In Rows(cn, kind & If(k = "sample", ".sample", ""), True, req, fields).GroupBy(Function(r) KeyOf(r.Data, "sido,school"))
                        arr.Add(New JsonObject From {{"kind", k}, {"sido", S(g.Last().Data, "sido")}, {"school", Norm("school", S(g.Last().Data, "school"))}, {"stamp", g.Last().Stamp}})
                    Next
                Next
                Return arr
            Case "bigyo/refschools"
                Dim arr As New JsonArray
                For Each g In Rows(cn, "bigyo", True, req, "year").GroupBy(Function(r) KeyOf(r.Data, "sido,school"))
                    arr.Add(New JsonObject From {{"sido", S(g.Last().Data, "sido")}, {"school", Norm("school", S(g.Last().Data, "school"))}, {"stamp", g.Last().Time}})
                Next
                Return arr
            Case "shareaudit/recent"
                Dim arr As New JsonArray
                For Each r In Rows(cn, "shareaudit", False, req, "sido,school,year").AsEnumerable().Reverse().Take(CInt(Math.Max(1, Num(req, "n"))))
                    arr.Add(Out(r))
                Next
                Return arr

            Case "error/report"
                Dim r = Rows(cn, "error", True, k:=S(req, "sig")).LastOrDefault()
                Dim d = req.DeepClone().AsObject()
                d("count") = If(r Is Nothing, 0, Num(r.Data, "count")) + 1
                d("status") = If(r Is Nothing, "접수", S(r.Data, "status"))
                d("fixedVer") = If(r Is Nothing, "", S(r.Data, "fixedVer"))
                Put(cn, "error", S(req, "sig"), d)
                Return Ok()
            Case "error/fixedver"
                Dim r = Rows(cn, "error", True, k:=S(req, "sig")).LastOrDefault()
                If r Is Nothing Then Return Fail("보고된 적 없는 오류입니다")
                Return Ok("status", S(r.Data, "status"), "ver", S(r.Data, "fixedVer"))
            Case "error/list"
                If S(req, "pw") <> Setting("STUB_HQ_PW", "YOUR_HQ_PW") Then Return Fail("비밀번호가 맞지 않습니다")
                Return Ok("items", Arr(Rows(cn, "error", True).Select(Function(r) Out(r))))
            Case "suggest/status"
                Return Arr(Rows(cn, "suggest", True, req, "room").Select(Function(r) Out(r)))
            Case "suggest/status/set"
                If S(req, "token") <> Setting("STUB_HQ_PW", "YOUR_HQ_PW") AndAlso Not IsHqIp(ctx) Then Return Fail("권한이 없습니다")
                Dim d = req.DeepClone().AsObject()
                d.Remove("token")
                Put(cn, "suggest", KeyOf(req, "room,msgNum"), d)
                Return Ok()
            Case "myip"
                Return Ok("ip", ctx.Request.RemoteEndPoint.Address.ToString(), "admin", IsHqIp(ctx))
            Case "portal/token"
                Dim token = Convert.ToHexString(RandomNumberGenerator.GetBytes(16)).ToLowerInvariant()
                Dim d = req.DeepClone().AsObject()
                d("token") = token
                Put(cn, "portaltoken", token, d)
                Return Ok("token", token)

            Case "kkan/count"
                Return New JsonObject From {{"count", Rows(cn, "kkan", False, req, "sido,school,hak").Count}}
            Case "gradesetting/get"
                Return Ok("items", Arr(Rows(cn, "gradesetting", False, req, "sido,school,year,grade").Select(Function(r) Out(r, "time=_time"))))
            Case "gradesetting/stats"
                Dim items As New JsonArray
                For Each g In Rows(cn, "gradesetting", False, req, "year,grade,key").GroupBy(Function(r) S(r.Data, "val")).OrderByDescending(Function(x) x.Count())
                    items.Add(New JsonObject From {{"val", g.Key}, {"cnt", g.Count()}})
                Next
                Return Ok("items", items)
        End Select
        If op.StartsWith("tuk/") Then Return Tuk(cn, op.Substring(4), req)
        Return Shared_(cn, op, req, ctx)
    End Function

    Private Function IsHqIp(ctx As HttpListenerContext) As Boolean
        Return Setting("STUB_HQ_IPS", "").Split(","c).Select(Function(x) x.Trim()).Contains(ctx.Request.RemoteEndPoint.Address.ToString())
    End Function

    ' ── class passwords: 5 wrong passwords within 10 minutes lock the id for 10 minutes ──
    Private Function Account(cn As MySqlConnection, op As String, req As JsonObject, ctx As HttpListenerContext) As JsonNode
        Dim key = KeyOf(req, "sido,school,id")
        Dim row = Rows(cn, "account", True, k:=key).LastOrDefault()
        Dim acc = If(row?.Data, New JsonObject)
        Dim has = S(acc, "pw") <> ""
        Dim lockUntil As DateTime
        Dim isLocked = has AndAlso DateTime.TryParse(S(acc, "lockUntil"), lockUntil) AndAlso lockUntil > Now
        Dim log = Sub(what As String) Insert(cn, "accountlog", key, 1, New JsonObject From {{"text", Now.ToString("yyyy-MM-dd HH:mm") & " " & what}})
        Select Case op
            Case "exists" : Return Ok("exists", has)
            Case "history" : Return Ok("items", Strs(Rows(cn, "accountlog", False, k:=key).Select(Function(r) S(r.Data, "text"))))
            Case "regno"
                Dim school = Norm("school", S(req, "school"))
                Dim n = CLng(Cmd(cn, "select count(*) from g4_item_order where school_area = @p0 and school_name in (@p1, @p2) and regi_number <> '' and regi_number = @p3",
                                 S(req, "sido"), school, If(school = "", "", school.Substring(0, school.Length - 4)), S(req, "regno").Trim()).ExecuteScalar())
                Return If(n > 0, Ok(), Fail("학교 등록번호가 맞지 않습니다"))
            Case "make"
                If has Then Return Fail("이미 비밀번호가 있습니다")
                acc("pw") = Hash(S(req, "pw"))
                Put(cn, "account", key, acc)
                log("비밀번호 정함")
                Return Ok()
            Case "forget"
                If Not has Then Return Fail("비밀번호가 없는 학반입니다")
                acc("resetKey") = Convert.ToHexString(RandomNumberGenerator.GetBytes(16)).ToLowerInvariant()
                Put(cn, "account", key, acc)
                Dim link = "http://" & If(ctx.Request.Headers("Host"), "127.0.0.1:" & Port) & "/api/account/reset?key=" & S(acc, "resetKey")
                File.WriteAllText(Path.Combine(OutboxDir, Now.ToString("yyyyMMdd-HHmmss-fff") & "_account_forget.eml"),
                    "To: " & S(req, "email") & vbCrLf & "Subject: 학반 비밀번호 지우기" & vbCrLf & vbCrLf & S(req, "school") & " " & S(req, "id") &
                    " 학반 비밀번호를 지우려면 아래 주소를 여세요." & vbCrLf & link & vbCrLf & S(req, "note") & vbCrLf)
                log("비밀번호 지우기 요청 " & S(req, "email"))
                Return Ok("note", S(req, "email") & " 로 메일을 보냈습니다")
            Case "verify", "setpw", "deletepw"
                If op = "setpw" AndAlso Not has Then
                    acc("pw") = Hash(S(req, "newPw"))
                    Put(cn, "account", key, acc)
                    log("비밀번호 정함")
                    Return Ok()
                End If
                If op = "verify" AndAlso Not has Then Return If(S(req, "pw") = "1111", Ok(), Fail("비밀번호가 맞지 않습니다"))
                If Not has Then Return Fail("비밀번호가 없는 학반입니다")
                If isLocked Then Return Locked("10분 동안 잠겼습니다")
                If Hash(S(req, If(op = "setpw", "oldPw", "pw"))) <> S(acc, "pw") Then
                    Dim first As DateTime
                    If Not DateTime.TryParse(S(acc, "firstFail"), first) OrElse first < Now.AddMinutes(-10) Then
                        acc("firstFail") = Now.ToString("s") : acc("fails") = 0
                    End If
                    acc("fails") = Num(acc, "fails") + 1
                    If Num(acc, "fails") >= 5 Then acc("lockUntil") = Now.AddMinutes(10).ToString("s") : acc("fails") = 0
                    Put(cn, "account", key, acc)
                    log("비밀번호 틀림")
                    Dim msg = If(op = "setpw", "지금 비밀번호가 맞지 않습니다", "비밀번호가 맞지 않습니다")
                    Return If(acc.ContainsKey("lockUntil") AndAlso S(acc, "lockUntil") > Now.ToString("s"), Locked(msg & " — 10분 동안 잠겼습니다"), Fail(msg))
                End If
                acc("fails") = 0
                acc.Remove("lockUntil")
                If op = "setpw" Then acc("pw") = Hash(S(req, "newPw")) : log("비밀번호 바꿈")
                If op = "deletepw" Then acc("pw") = "" : log("비밀번호 지움")
                Put(cn, "account", key, acc)
                Return Ok()
        End Select
        Return Nothing
    End Function

    Private Function Locked(msg As String) As JsonObject
        Dim o = Fail(msg)
        o("locked") = True
        Return o
    End Function

    Private Function Hash(pw As String) As String
        Return Convert.ToHexString(SHA256.HashData(Encoding.UTF8.GetBytes(pw)))
    End Function

    ''' <summary>GET /api/account/reset?key=: the link of a "forget" mail removes that class password.</summary>
    Public Sub ResetLink(ctx As HttpListenerContext)
        Dim key = If(ctx.Request.QueryString("key"), "")
        Dim done = 0
        Using cn = OpenDb()
            For Each r In Rows(cn, "account", True).Where(Function(x) key <> "" AndAlso S(x.Data, "resetKey") = key)
                r.Data("pw") = "" : r.Data.Remove("resetKey")
                Update(cn, r)
                Dim k = CStr(Cmd(cn, "select k from edu_doc where id = @p0", r.Id).ExecuteScalar())
                Insert(cn, "accountlog", k, 1, New JsonObject From {{"text", Now.ToString("yyyy-MM-dd HH:mm") & " 메일 링크로 비밀번호 지움"}})
                done += 1
            Next
        End Using
        MailService.Page(ctx, done, "학반 비밀번호를 지웠습니다. 프로그램에서 새로 정하세요.")
    End Sub

    ' ── notices: scope "edu" (nationwide) or "school", kind "notice" or "sched"; "ord" keeps the order ──
    Private Function Notice(cn As MySqlConnection, op As String, req As JsonObject) As JsonNode
        Dim all = Rows(cn, "notice", True).OrderByDescending(Function(r) Num(r.Data, "ord")).ToList()
        Dim pick = Function(scope As String, kind As String, withSchool As Boolean) all.Where(Function(r) S(r.Data, "scope") = scope AndAlso S(r.Data, "kind") = kind AndAlso
                       (Not withSchool OrElse Matches(r.Data, req, "sido,school,year")))
        Dim shown = Function(rs As IEnumerable(Of Row)) New JsonArray(rs.Select(Function(r) CType(New JsonObject From {
                       {"tag", S(r.Data, "tag")}, {"title", S(r.Data, "title")}, {"body", S(r.Data, "body")}, {"date", S(r.Data, "date")},
                       {"urgent", S(r.Data, "urgent")}, {"author", S(r.Data, "author")}, {"files", S(r.Data, "files")}}, JsonNode)).ToArray())
        Select Case op
            Case "notice/ensure" : Return Ok()
            Case "notice/edu", "tos/public/goldenbell" : Return shown(pick("edu", "notice", False))
            Case "notice/school" : Return shown(pick("school", "notice", True))
            Case "notice/manage"
                Dim edu = S(req, "scope") = "edu"
                Return New JsonArray(all.Where(Function(r) S(r.Data, "scope") = S(req, "scope") AndAlso S(r.Data, "kind") = S(req, "kind") AndAlso
                                                Matches(r.Data, req, If(edu, "year", "sido,school,year"))).
                    Select(Function(r) CType(Strs({r.Id.ToString(), S(r.Data, "tag"), S(r.Data, "title"), S(r.Data, "body"), S(r.Data, "date"),
                                                    S(r.Data, "urgent"), S(r.Data, "files")}), JsonNode)).ToArray())
            Case "notice/schedules"
                Return New JsonArray(pick("school", "sched", True).Concat(pick("edu", "sched", False).Where(Function(r) Matches(r.Data, req, "year"))).
                    OrderBy(Function(r) S(r.Data, "date")).Select(Function(r) CType(Strs({Right(S(r.Data, "date"), 5), S(r.Data, "title"), S(r.Data, "urgent")}), JsonNode)).ToArray())
            Case "notice/save"
                Dim d = req.DeepClone().AsObject()
                d("urgent") = If(S(req, "urgent") = "true", "1", "0")
                If S(req, "scope") = "edu" Then d("sido") = "" : d("school") = ""
                Dim old = all.FirstOrDefault(Function(r) r.Id = Num(req, "id"))
                If Num(req, "id") <> 0 AndAlso old Is Nothing Then Return Fail("없는 공지입니다")
                d("ord") = If(old Is Nothing, If(all.Count = 0, 0, all.Max(Function(r) Num(r.Data, "ord"))) + 1, Num(old.Data, "ord"))
                If old Is Nothing Then
                    Insert(cn, "notice", "", 0, d)
                Else
                    old.Data = d
                    Update(cn, old)
                End If
                Return Ok()
            Case "notice/swap"
                Dim a = all.FirstOrDefault(Function(r) r.Id = Num(req, "id1")), b = all.FirstOrDefault(Function(r) r.Id = Num(req, "id2"))
                If a Is Nothing OrElse b Is Nothing Then Return Fail("없는 공지입니다")
                Dim t = a.Data("ord").DeepClone()
                a.Data("ord") = b.Data("ord").DeepClone() : b.Data("ord") = t
                Update(cn, a) : Update(cn, b)
                Return Ok()
            Case "notice/delete"
                Return New JsonObject From {{"ok", Cmd(cn, "delete from edu_doc where kind = 'notice' and id = @p0", Num(req, "id")).ExecuteNonQuery() > 0}}
        End Select
        Return Nothing
    End Function

    ' ── specialist-teacher extras, computed from the saved plans, slots and substitutions ──
    Private Function Tuk(cn As MySqlConnection, op As String, req As JsonObject) As JsonNode
        Select Case op
            Case "teacher2/load"
                ' The asked semester's rows, or else the other semester's (useHakki tells which).
                Dim use = S(req, "hakki")
                Dim rs = Rows(cn, "tukteacher2", False, req, "sido,school,year,hakki")
                If rs.Count = 0 Then
                    Dim other = req.DeepClone().AsObject()
                    other("hakki") = If(use = "1학기", "2학기", "1학기")
                    Dim ors = Rows(cn, "tukteacher2", False, other, "sido,school,year,hakki")
                    If ors.Count > 0 Then rs = ors : use = S(other, "hakki")
                End If
                Return New JsonObject From {{"useHakki", use}, {"rows", Arr(rs.Select(Function(r) Out(r)))}}
            Case "teacher2/updrows"
                Dim rs = Rows(cn, "tukteacher2", False, req, "sido,school,year,hakki")
                Dim n = 0
                For Each u In req("rows").AsArray().OfType(Of JsonObject)()
                    If Not rs.Any(Function(x) S(x.Data, "num") = S(u, "num")) Then
                        For Each f In {"sido", "school", "year", "hakki"} : u(f) = S(req, f) : Next
                        Insert(cn, "tukteacher2", KeyOf(req, "sido,school,year,hakki"), rs.Count + n + 1, u.DeepClone().AsObject())
                        n += 1
                    End If
                    For Each r In rs.Where(Function(x) S(x.Data, "num") = S(u, "num"))
                        For Each f In {"makeName", "makeTime", "sisu"} : r.Data(f) = S(u, f) : Next
                        Update(cn, r)
                        n += 1
                    Next
                Next
                Return Ok("count", n)
            Case "teacher2/count"
                Dim rs = Rows(cn, "tukteacher2", False, req, "sido,school,year")
                Return New JsonObject From {{"h1", rs.Where(Function(r) S(r.Data, "hakki") = "1학기").Count()}, {"h2", rs.Where(Function(r) S(r.Data, "hakki") = "2학기").Count()}}
            Case "teacher/sync"
                ' The slots follow the roster: names no longer on it go, new names get a slot.
                Dim roster = req("roster").AsArray().Select(Function(x) x?.ToString().Trim()).Where(Function(x) x <> "").ToList()
                Dim rs = Rows(cn, "tukteacher", False, req, "sido,school,year")
                Dim gone = 0, added = 0
                Dim taken = rs.Where(Function(r) roster.Contains(S(r.Data, "jname"))).Select(Function(r) S(r.Data, "id")).ToList()
                For Each r In rs.Where(Function(x) S(x.Data, "jname") <> "" AndAlso Not roster.Contains(S(x.Data, "jname")))
                    gone += Cmd(cn, "delete from edu_doc where id = @p0", r.Id).ExecuteNonQuery()
                Next
                For Each name In roster.Where(Function(x) Not rs.Any(Function(r) S(r.Data, "jname") = x))
                    ' the first slot id (A … T) no kept name holds, as the client places it
                    Dim slot = "ABCDEFGHIJKLMNOPQRST".FirstOrDefault(Function(c) Not taken.Any(Function(t) t.StartsWith(c)))
                    If slot = Nothing Then Exit For
                    taken.Add(slot)
                    Dim d = New JsonObject From {{"id", slot & "-교사"}, {"jname", name}, {"sido", S(req, "sido")}, {"school", S(req, "school")}, {"year", S(req, "year")}}
                    Insert(cn, "tukteacher", KeyOf(req, "sido,school,year"), rs.Count + added + 1, d)
                    added += 1
                Next
                Return Ok("msg", "명부에 맞춤: 새로 " & added & "명, 뺌 " & gone & "명")
            Case "plan/others"
                Return Counted(Rows(cn, "tukplan", False, req, "sido,school,year,hakki").
                    Where(Function(r) S(r.Data, "teacher") <> S(req, "teacher") AndAlso S(r.Data, "room") <> "").
                    GroupBy(Function(r) KeyOf(r.Data, "room,day,time")), {"room", "day", "time"})
            Case "plan/realcount"
                Return Counted(Rows(cn, "tukplan", False, req, "sido,school,year,hakki").GroupBy(Function(r) KeyOf(r.Data, "teacher,grade,cls")), {"teacher", "grade", "cls"})
            Case "plan/dupcount"
                ' cells a teacher holds twice at one time
                Return New JsonObject From {{"dup", Rows(cn, "tukplan", False, req, "sido,school,year").
                    GroupBy(Function(r) KeyOf(r.Data, "hakki,teacher,day,time")).Sum(Function(g) g.Count() - 1)}}
            Case "plan/clashcount"
                ' times when one class is given to two teachers
                Return New JsonObject From {{"clash", Rows(cn, "tukplan", False, req, "sido,school,year").
                    GroupBy(Function(r) KeyOf(r.Data, "hakki,day,time,grade,cls")).Count(Function(g) g.Select(Function(r) S(r.Data, "teacher")).Distinct().Count() > 1)}}
            Case "bo/history"
                Dim target = S(req, "target")
                Return Arr(Rows(cn, "tukbo", False, req, "sido,school,year").
                    Where(Function(r) target = "" OrElse S(r.Data, "myid") = target OrElse S(r.Data, "myids").Contains(target)).
                    Select(Function(r) Out(r, "write=writeId,maketime=_time")))
        End Select
        Return Nothing
    End Function

    ''' <summary>One row per group: the named fields of its first row and cnt, the group's size.</summary>
    Private Function Counted(groups As IEnumerable(Of IGrouping(Of String, Row)), names As String()) As JsonArray
        Dim arr As New JsonArray
        For Each g In groups
            Dim o As New JsonObject
            For Each n In names : o(n) = S(g.First().Data, n) : Next
            o("cnt") = g.Count()
            arr.Add(o)
        Next
        Return arr
    End Function

    ' ── curriculum, textbooks, sentences, forms, styles, shared related-area files ──
    Private Function Shared_(cn As MySqlConnection, op As String, req As JsonObject, ctx As HttpListenerContext) As JsonNode
        Dim admin = ctx.Request.Headers("X-Edu-Admin-Key") = Setting("STUB_EDU_ADMIN_KEY", "YOUR_EDU_ADMIN_KEY")
        Select Case op
            Case "curri/save", "curri/log/list", "gum/master/save"
                If Not admin Then Return Fail("관리자 키가 맞지 않습니다")
                If op = "gum/master/save" Then Return Ok("count", Save(cn, "gummaster|year,myid|pubs|", req))
                If op = "curri/log/list" Then
                    Return Ok("items", Arr(Rows(cn, "currilog", True, req, "year").AsEnumerable().Reverse().Take(CInt(Math.Max(1, Num(req, "limit")))).
                                            Select(Function(r) Out(r, "time=_time"))))
                End If
                Dim n = Save(cn, "curri|grade,hakki,code,pub,year|rows|", req)
                Dim logRow As New JsonObject
                For Each f In {"year", "user", "school", "pc", "grade", "hakki", "code", "name", "pub"} : logRow(f) = S(req, f) : Next
                logRow("ip") = ctx.Request.RemoteEndPoint.Address.ToString()
                logRow("rows") = n.ToString()
                Insert(cn, "currilog", "", 0, logRow)
                Return Ok("count", n)
            Case "curri/list", "curri/share/list"
                Dim share = op = "curri/share/list"
                Dim items As New JsonArray
                For Each r In Rows(cn, If(share, "currishare", "curri"), True, req, If(share, "grade,hakki,year,sido?,school?", "grade,hakki,year"))
                    Dim o = Out(r, "time=_time")
                    o("rowCount") = Num(r.Data, "count")
                    If share Then o("down") = r.Hits
                    items.Add(o)
                Next
                Return Ok("items", items)
            Case "curri/get", "curri/share/get"
                Dim share = op = "curri/share/get"
                Dim fields = If(share, "sido,school,ban,grade,hakki,code,year", "grade,hakki,code,pub,year")
                Dim head = Rows(cn, If(share, "currishare", "curri"), True, req, fields).LastOrDefault()
                If head Is Nothing Then Return Fail("올라온 교육과정이 없습니다")
                head.Hits += 1
                Update(cn, head)
                Return Ok("rows", Arr(Rows(cn, If(share, "currishare", "curri"), False, k:=KeyOf(head.Data, fields)).Select(Function(r) Out(r))), "time", head.Time)
            Case "gum/save"
                ' the textbook choices live in table gum (myid -> 검인정), as the other programs read them
                Dim n = 0
                For Each it In req("items").AsArray().OfType(Of JsonObject)()
                    Cmd(cn, "delete from gum where myid = @p0", S(it, "myid")).ExecuteNonQuery()
                    n += Cmd(cn, "insert into gum (myid, gum) values (@p0, @p1)", S(it, "myid"), S(it, "gum")).ExecuteNonQuery()
                Next
                Return Ok("count", n)
            Case "gum/selected"
                Dim o As New JsonObject
                For Each id In req("myids").AsArray().Select(Function(x) x?.ToString())
                    Dim g = Cmd(cn, "select gum from gum where myid = @p0", If(id, "")).ExecuteScalar()
                    If g IsNot Nothing Then o(If(id, "")) = CStr(g)
                Next
                Return o
            Case "gum/publishers"
                Return Strs(Rows(cn, "gummaster", False, req, "year,myid").Select(Function(r) S(r.Data, "text")))
            Case "yemun/delete", "yemun/school/delete"
                Dim kind = If(op = "yemun/delete", "yemun", "yemunschool")
                Return New JsonObject From {{"ok", Cmd(cn, "delete from edu_doc where kind = @p0 and id = @p1", kind, Num(req, "id")).ExecuteNonQuery() > 0}}

            Case "form/share"
                Return Ok("id", Insert(cn, "form", "", 0, req.DeepClone().AsObject()))
            Case "form/list"
                Dim items As New JsonArray
                For Each r In Rows(cn, "form", True, req, "kind?,sido?,school?,user?")
                    Dim o = Out(r, "time=_time")
                    o.Remove("model")
                    o("id") = r.Id : o("down") = r.Hits
                    items.Add(o)
                Next
                Return Ok("items", items)
            Case "form/get"
                Dim r = Rows(cn, "form", True, id:=Num(req, "id")).FirstOrDefault()
                If r Is Nothing Then Return Fail("없는 양식입니다")
                r.Hits += 1
                Update(cn, r)
                Return Ok("model", S(r.Data, "model"), "name", S(r.Data, "name"))
            Case "form/delete"
                Dim r = Rows(cn, "form", True, req, "sido,school", id:=Num(req, "id")).FirstOrDefault()
                If r Is Nothing Then Return Fail("지울 수 있는 양식이 아닙니다")
                Cmd(cn, "delete from edu_doc where id = @p0", r.Id).ExecuteNonQuery()
                Return Ok()
            Case "docstyle/list"
                Return Ok("items", New JsonArray(Rows(cn, "docstyle", False).Select(Function(r) CType(New JsonObject From {
                    {"num", r.Id}, {"school", S(r.Data, "school")}, {"name", S(r.Data, "name")}, {"style", S(r.Data, "style")}, {"date", r.Time}}, JsonNode)).ToArray()))

            Case "kanshare/upload"
                Dim k = KeyOf(req, "sido,school,year,hak,ban")
                Dim old = Rows(cn, "kanshare", True, k:=k).LastOrDefault()
                If old IsNot Nothing AndAlso S(req, "fp") <> "" AndAlso S(old.Data, "fp") = S(req, "fp") Then Return Ok("skipped", True)
                Put(cn, "kanshare", k, req.DeepClone().AsObject())
                Return Ok("skipped", False)
            Case "kanshare/list", "kanshare/mine"
                Dim items As New JsonArray
                For Each r In Rows(cn, "kanshare", True, req, If(op = "kanshare/list", "year?,hak,sido?,school?", "sido,school,year"))
                    Dim o = Out(r, "id=_id,updated=_time")
                    o("size") = ((S(r.Data, "dataBase64").Length \ 4) * 3).ToString()
                    o.Remove("dataBase64")
                    items.Add(o)
                Next
                Return Ok("items", items)
            Case "kanshare/download"
                Dim r = Rows(cn, "kanshare", True, id:=Num(req, "id")).FirstOrDefault()
                Return If(r Is Nothing, Fail("없는 자료입니다"), Ok("dataBase64", S(r.Data, "dataBase64")))
        End Select
        Return Nothing
    End Function
End Module
