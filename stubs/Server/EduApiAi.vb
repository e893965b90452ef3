' Stand-in for the AI model behind the 002 web API (see EduApi), which can't be had here: each AI path answers in
' the shape the client reads, worked out by plain rules from the request alone (timetable fill, sentence rules,
' matching by words, even splits); what it makes (drafts, lesson plans) is kept so the list/get paths find it.
' Also the reference lookups built from the schools' saved curricula: the related-area dictionary (kandict/*),
' achievement standards (seongchwi) and assessment plans (pyeongseong), which nothing here writes.
Imports System.Text.Json
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions

''' <summary>
''' Answer picks the reply by op and returns Nothing for any op it doesn't know, so EduApi.Answer
''' goes on to its Saves, Lists, Heads and Deletes tables. Generated curricula are stored through
''' EduApi.Save under kind currigen, keyed by band, subj, topic, sido, school and user. The list
''' paths read those head rows, and curri/gen/get finds the items again by that key. Lesson plans
''' are stored as head rows with an empty key and are fetched by id. Each get adds one to the row's
''' hits, which the list paths report as "used". FitSolve works on its own copy of the cell
''' contents, so each need sees the moves made for the needs before it. KanDict reads only item rows
''' of kinds curri and currishare.
''' </summary>
Module EduApiAi
    Private ReadOnly DayNames As String() = {"월", "화", "수", "목", "금"}
    ' talkstyle: word in the sentence -> style flag
    Private ReadOnly StyleWords As New Dictionary(Of String, String) From {
        {"쪽수", "pageno"}, {"차시", "chasi"}, {"비고", "memo"}, {"콘텐츠", "content"}, {"기념일", "anniv"}, {"가정통신", "letter"}, {"시수", "sisu"}}

    Public Function Answer(cn As MySqlConnection, op As String, req As JsonObject) As JsonNode
        Select Case op
            Case "aifit/solve" : Return FitSolve(req)
            Case "ai/talk" : Return Talk(S(req, "talk"), If(TryCast(req("subjects"), JsonArray), New JsonArray).Select(Function(x) x?.ToString()).Where(Function(x) x <> ""))
            Case "ai/talk207"
                ' explains from the allocation summary the lines that name a word of the question, else asks again
                Dim words = Regex.Split(S(req, "talk"), "\s+").Where(Function(w) w.Length >= 2).ToList()
                Dim lines = S(req, "context").Split(vbLf).Where(Function(l) words.Any(Function(w) l.Contains(w))).ToList()
                Dim result = If(lines.Count > 0, New JsonObject From {{"kind", "explain"}, {"answer", String.Join(vbLf, lines)}},
                                New JsonObject From {{"kind", "ask"}, {"ask", "'" & S(req, "talk") & "' — 어느 선생님의 무엇을 바꿀지 다시 말씀해 주세요."}})
                Return Ok("result", result)
            Case "ai/talkstyle"
                ' the current style, with the flags the sentence names turned on (or off when it says 빼/없애/지워/숨겨)
                Dim style = If(TryCast(If(S(req, "cur").StartsWith("{"), JsonNode.Parse(S(req, "cur")), Nothing), JsonObject), New JsonObject)
                Dim talk = S(req, "talk"), off = {"빼", "없애", "지워", "숨겨"}.Any(Function(w) talk.Contains(w))
                For Each kv In StyleWords.Where(Function(x) talk.Contains(x.Key))
                    style(kv.Value) = Not off
                Next
                If talk.Contains("크게") OrElse talk.Contains("큰 글") Then style("big") = True
                If talk.Contains("작게") Then style("big") = False
                Dim title = Regex.Match(talk, "제목[^'""]*['""]([^'""]+)")
                If title.Success Then style("title") = title.Groups(1).Value
                style("ok") = True
                Return style
            Case "ai/kanmatch"
                ' each area takes up to "need" lesson candidates that name its first two letters or a word of its description
                Dim used As New HashSet(Of Long), items As New JsonArray
                For Each a In req("areas").AsArray().OfType(Of JsonObject)()
                    Dim code = S(a, "name").Replace(" ", "")
                    Dim words = {If(code.Length >= 2, code.Substring(0, 2), "")}.Concat(Regex.Split(S(a, "desc"), "\s+").Where(Function(w) w.Length >= 2)).Where(Function(w) w <> "").ToList()
                    For Each c In req("cands").AsArray().OfType(Of JsonObject)().Where(Function(x) Not used.Contains(Num(x, "id"))).ToList()
                        If items.Where(Function(i) S(i.AsObject(), "area") = S(a, "name")).Count() >= Math.Max(1, Num(a, "need")) Then Exit For
                        Dim hay = (S(c, "subj") & S(c, "unit") & S(c, "topic") & S(c, "haek")).Replace(" ", "")
                        Dim hit = words.FirstOrDefault(Function(w) hay.Contains(w.Replace(" ", "")))
                        If hit Is Nothing Then Continue For
                        used.Add(Num(c, "id"))
                        items.Add(New JsonObject From {{"id", Num(c, "id")}, {"area", S(a, "name")}, {"conf", If(hit = words(0), 70, 50)}, {"why", "'" & hit & "' 이(가) 들어 있음"}})
                    Next
                Next
                Return Ok("items", items)
            Case "draft/jeungbae"
                ' spreads the change of total hours one by one over the units
                Dim remaining = Num(req, "chong"), units As New JsonArray
                For Each u In req("units").AsArray().OfType(Of JsonObject)()
                    Dim dl = Math.Sign(remaining)
                    remaining -= dl
                    units.Add(New JsonObject From {{"name", S(u, "name")}, {"delta", dl}, {"content", S(u, "name") & " " & (Num(u, "hours") + dl) & "시간"},
                                                   {"method", If(dl = 0, "원안 유지", If(dl > 0, "활동 차시 증배", "유사 주제 통합으로 감축"))}})
                Next
                Return Ok("draft", (New JsonObject From {{"units", units}}).ToJsonString(Opts), "note", "규칙으로 나눈 초안입니다")
            Case "draft/tablemap"
                ' a key goes to the cell that begins with it (one cell each)
                Dim cells = req("cells").AsArray().OfType(Of JsonObject)().ToList()
                Dim map As New JsonArray, taken As New HashSet(Of Long)
                For Each key In req("keys").AsArray().Select(Function(x) If(x?.ToString(), "")).Where(Function(x) x.Length >= 2)
                    Dim c = cells.FirstOrDefault(Function(x) S(x, "text").StartsWith(key) AndAlso Not taken.Contains(Num(x, "no")))
                    If c Is Nothing Then Continue For
                    taken.Add(Num(c, "no"))
                    map.Add(New JsonObject From {{"key", key}, {"no", Num(c, "no")}})
                Next
                Return Ok("map", map)
            Case "form/generate"
                ' the starting form with the description added as a paragraph
                Dim model = If(TryCast(If(S(req, "baseModel").StartsWith("{"), JsonNode.Parse(S(req, "baseModel")), Nothing), JsonObject), New JsonObject)
                If Not model.ContainsKey("이름") Then model("이름") = S(req, "desc").Split(vbLf)(0).Trim()
                If TryCast(model("블록들"), JsonArray) Is Nothing Then model("블록들") = New JsonArray
                model("블록들").AsArray().Add(New JsonObject From {{"종류", "문단"}, {"글", S(req, "desc")}, {"크기", 10}})
                Return Ok("model", model.ToJsonString(Opts), "note", "설명을 문단으로 넣었습니다")
            Case "curri/generate"
                ' the topic split into "count" lessons, the chosen areas taken in turn
                Dim n = CInt(Math.Min(40, Math.Max(1, Num(req, "count"))))
                Dim areas = If(TryCast(req("areas"), JsonArray), New JsonArray).Select(Function(x) If(x?.ToString(), "")).Where(Function(x) x <> "").ToList()
                Dim d = req.DeepClone().AsObject()
                d("rows") = New JsonArray(Enumerable.Range(1, n).Select(Function(i) CType(New JsonObject From {
                    {"sun", i.ToString()}, {"cha", i.ToString()}, {"ju", S(req, "topic") & " (" & i & "/" & n & ")"}, {"sub2", S(req, "subj")},
                    {"k1", If(areas.Count = 0, "", areas((i - 1) Mod areas.Count))}, {"sisu", "1"}}, JsonNode)).ToArray())
                Save(cn, "currigen|band,subj,topic,sido,school,user|rows|", d)
                Return Ok("rows", d("rows").DeepClone(), "note", S(req, "topic") & " 을(를) " & n & "차시로 나눴습니다")
            Case "curri/gen/list", "lesson/list"
                Dim kind = If(op = "lesson/list", "lesson", "currigen")
                Dim items As New JsonArray
                For Each r In Rows(cn, kind, True, req, If(op = "lesson/list", "grade,subj?,topic?", "band,subj?,topic?"))
                    items.Add(New JsonObject From {{"id", r.Id}, {"topic", S(r.Data, "topic")}, {"subj", S(r.Data, "subj")}, {"unit", S(r.Data, "unit")},
                        {"count", Num(r.Data, "count")}, {"used", r.Hits}, {"date", r.Time}, {"where_", S(r.Data, "sido") & " " & S(r.Data, "school")}})
                Next
                Return Ok("items", items)
            Case "curri/gen/get", "lesson/get"
                Dim kind = If(op = "lesson/get", "lesson", "currigen")
                Dim r = Rows(cn, kind, True, id:=Num(req, "id")).FirstOrDefault()
                If r Is Nothing Then Return Fail("없는 초안입니다")
                r.Hits += 1
                Update(cn, r)
                If kind = "lesson" Then Return Ok("plan", S(r.Data, "plan"))
                Return Ok("rows", Arr(Rows(cn, kind, False, k:=KeyOf(r.Data, "band,subj,topic,sido,school,user")).Select(Function(x) Out(x))))
            Case "lesson/make"
                ' a lesson plan laid out from the lesson's own fields
                Dim plan = String.Join(vbCrLf, {
                    S(req, "grade") & "학년 " & S(req, "semester") & "학기 " & S(req, "subjName") & " — " & S(req, "unit"),
                    "차시: " & S(req, "cha") & "   주제: " & S(req, "topic"),
                    "성취기준: " & S(req, "code"), "관련 영역: " & S(req, "areas"),
                    "도입: 앞 차시(" & S(req, "around") & ")를 떠올리며 " & S(req, "topic") & " 에 대해 묻는다.",
                    "전개: " & S(req, "topic") & " 활동을 모둠으로 해 보고 나눈다.", "정리: 배운 것을 한 문장으로 적는다."})
                Dim d = req.DeepClone().AsObject()
                d("plan") = plan
                Insert(cn, "lesson", "", 0, d)
                Return Ok("plan", plan, "note", "규칙으로 짠 지도안입니다")
            Case "kandict/get", "kandict/match"
                Return KanDict(cn, op, req)
            Case "seongchwi/get", "pyeongseong/get"
                Dim kind = op.Split("/"c)(0)
                Return Ok("items", Arr(Rows(cn, kind, True, req, If(kind = "seongchwi", "band,code?", "subject,grade,semester,code?,pub?")).
                    Select(Function(r) Out(r))))
        End Select
        Return Nothing
    End Function

    ''' <summary>aifit/solve: clears surplus cells and fills shortages into empty cells, at most dayLimit of a key a day.
    ''' A key "2|국4-3" goes only to a cell of semester 2.</summary>
    Private Function FitSolve(req As JsonObject) As JsonObject
        Dim slots = req("slots").AsArray().OfType(Of JsonObject)().ToList()
        Dim limit = Math.Max(1, Num(req, "dayLimit"))
        Dim bare = Function(k As String) If(Regex.IsMatch(k, "^\d\|"), k.Substring(2), k)
        Dim cur = slots.ToDictionary(Function(x) Num(x, "i"), Function(x) S(x, "cur"))
        Dim moves As New JsonArray
        For Each nd In req("needs").AsArray().OfType(Of JsonObject)()
            Dim key = S(nd, "key"), need = Num(nd, "need")
            Dim semOk = Function(x As JsonObject) Not Regex.IsMatch(key, "^\d\|") OrElse S(x, "sem") = key.Substring(0, 1)
            For Each x In slots.Where(Function(y) semOk(y)).ToList()
                Dim i = Num(x, "i")
                If need > 0 AndAlso bare(cur(i)) = bare(key) AndAlso cur(i) <> "" Then
                    cur(i) = "" : need -= 1
                    moves.Add(New JsonObject From {{"i", i}, {"after", ""}})
                ElseIf need < 0 AndAlso cur(i) = "" AndAlso
                       slots.Where(Function(y) S(y, "w") = S(x, "w") AndAlso S(y, "d") = S(x, "d") AndAlso bare(cur(Num(y, "i"))) = bare(key)).Count() < limit Then
                    cur(i) = key : need += 1
                    moves.Add(New JsonObject From {{"i", i}, {"after", key}})
                End If
            Next
        Next
        Return Ok("moves", moves)
    End Function

    ''' <summary>ai/talk: the timetable wishes in the sentences, by the same kinds of rule the client knows.</summary>
    Private Function Talk(text As String, subjects As IEnumerable(Of String)) As JsonObject
        Dim empty As New JsonArray, keep As New JsonArray, ban As New JsonObject, prefer As New JsonObject
        Dim understood As New List(Of String), notUnderstood As New List(Of String)
        For Each part In text.Split({".", ",", vbLf, "그리고"}, StringSplitOptions.RemoveEmptyEntries).Select(Function(x) x.Trim()).Where(Function(x) x <> "")
            Dim day = Array.FindIndex(DayNames, Function(d) part.Contains(d & "요일"))
            Dim period = Regex.Match(part, "(\d+)\s*교시")
            Dim p = If(period.Success, CInt(period.Groups(1).Value), 0)
            Dim subj = subjects.FirstOrDefault(Function(x) part.Contains(x))
            If day >= 0 AndAlso {"건드리지", "손대지", "그대로"}.Any(Function(w) part.Contains(w)) Then
                keep.Add(day)
            ElseIf day >= 0 AndAlso subj Is Nothing AndAlso {"비워", "비우", "없애", "빼"}.Any(Function(w) part.Contains(w)) AndAlso p <= 8 Then
                empty.Add(New JsonArray(JsonValue.Create(day), JsonValue.Create(p)))
            ElseIf subj IsNot Nothing AndAlso p >= 1 AndAlso p <= 8 AndAlso {"두지", "넣지", "말"}.Any(Function(w) part.Contains(w)) Then
                If Not ban.ContainsKey(subj) Then ban(subj) = New JsonArray
                ban(subj).AsArray().Add(p)
            ElseIf subj IsNot Nothing AndAlso day >= 0 Then
                If Not prefer.ContainsKey(subj) Then prefer(subj) = New JsonArray
                prefer(subj).AsArray().Add(day)
            Else
                notUnderstood.Add(part)
                Continue For
            End If
            understood.Add(part)
        Next
        Return Ok("empty", empty, "keep_days", keep, "subject_ban", ban, "subject_prefer", prefer,
                  "understood", Strs(understood), "not_understood", Strs(notUnderstood), "ask", If(notUnderstood.Count = 0, "", "'" & notUnderstood(0) & "' 은(는) 무엇을 바꿀까요?"))
    End Function

    ''' <summary>kandict: the related areas (k1..k3) schools gave the lessons (ju) of a grade and subject in their
    ''' saved curricula: per area the schools that use it, the schools holding the topic, their rate, the uses,
    ''' and the usual hours and lesson number.</summary>
    Private Function KanDict(cn As MySqlConnection, op As String, req As JsonObject) As JsonObject
        Dim subject = S(req, "subject"), topic = S(req, "topic")
        Dim saved = Rows(cn, "curri", False).Concat(Rows(cn, "currishare", False)).Where(Function(r) S(r.Data, "grade") = S(req, "grade") AndAlso
            (subject = "" OrElse S(r.Data, "name") = subject OrElse S(r.Data, "sub2") = subject)).ToList()
        Dim uses = saved.SelectMany(Function(r) {"k1", "k2", "k3"}.Select(Function(k) S(r.Data, k)).Where(Function(a) a <> "").
            Select(Function(a) New With {.Area = a, .Topic = S(r.Data, "ju"), .School = KeyOf(r.Data, "sido,school"), .R = r})).ToList()
        If op = "kandict/match" Then
            Dim wanted = If(TryCast(req("areas"), JsonArray), New JsonArray).Select(Function(x) If(x?.ToString(), "")).Where(Function(x) x <> "").ToList()
            Dim items As New JsonArray
            For Each t In req("topics").AsArray().Select(Function(x) If(x?.ToString(), "")).Distinct()
                Dim areas = uses.Where(Function(u) u.Topic = t AndAlso (wanted.Count = 0 OrElse wanted.Contains(u.Area))).GroupBy(Function(u) u.Area).
                    OrderByDescending(Function(g) g.Count()).Select(Function(g) g.Key).ToList()
                If areas.Count > 0 Then items.Add(New JsonObject From {{"topic", t}, {"areas", Strs(areas)}})
            Next
            Return Ok("items", items)
        End If
        uses = uses.Where(Function(u) (topic = "" OrElse u.Topic.Contains(topic)) AndAlso (S(req, "area") = "" OrElse u.Area = S(req, "area"))).ToList()
        Dim holders = saved.Where(Function(r) topic = "" OrElse S(r.Data, "ju").Contains(topic)).Select(Function(r) KeyOf(r.Data, "sido,school")).Distinct().Count()
        Dim usual = Function(vals As IEnumerable(Of String)) If(vals.Where(Function(v) v <> "").GroupBy(Function(v) v).OrderByDescending(Function(g) g.Count()).FirstOrDefault()?.Key, "")
        Return Ok("items", New JsonArray(uses.GroupBy(Function(u) u.Area).OrderByDescending(Function(g) g.Count()).Select(Function(g)
            Dim schools = g.Select(Function(u) u.School).Distinct().Count()
            Return CType(New JsonObject From {{"area", g.Key}, {"grade", S(req, "grade")}, {"subject", subject}, {"topic", If(topic = "", usual(g.Select(Function(u) u.Topic)), topic)},
                {"schools", schools}, {"holders", holders}, {"rate", If(holders = 0, 0, schools * 100 \ holders)}, {"freq", g.Count()},
                {"sisu", usual(g.Select(Function(u) S(u.R.Data, "sisu")))}, {"cha", usual(g.Select(Function(u) S(u.R.Data, "cha")))}}, JsonNode)
        End Function).ToArray()))
    End Function
End Module
