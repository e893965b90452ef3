' Stand-in for the 002 web API (see EduApi): the statistics over what the schools saved — school calendars
' (haksa/*), holidays, school events (hangsa/*), grade events (hangsa/search), basic timetables (sigan/standard,
' sigan/stat) and the diagnostic counts. A school is a (sido, school) pair; sido "" means all regions.
Imports System.Text.Json.Nodes
Imports System.Text.RegularExpressions

Module EduApiStats
    Private ReadOnly Days As String() = {"월", "화", "수", "목", "금"}

    Public Function Answer(cn As MySqlConnection, op As String, req As JsonObject) As JsonNode
        Dim school = Function(r As EduApi.Row) KeyOf(r.Data, "sido,school")
        Dim hak = CInt(Num(req, "hak"))
        If S(req, "sido") = "" Then req = req.DeepClone().AsObject() : req.Remove("sido")
        Select Case op
            Case "haksa/itemstat"
                ' the dates schools chose for a calendar item, the most chosen first
                Return Arr(Rows(cn, "haksa", False, req, "year,sido").Where(Function(r) S(r.Data, "name") = S(req, "item")).
                    GroupBy(Function(r) KeyOf(r.Data, "date,day,name")).OrderByDescending(Function(g) g.Select(school).Distinct().Count()).
                    Select(Function(g) New JsonObject From {{"date", S(g.First().Data, "date")}, {"day", S(g.First().Data, "day")},
                                                           {"name", S(g.First().Data, "name")}, {"schoolCount", g.Select(school).Distinct().Count()}}))
            Case "haksa/gongdaydist"
                ' how many schools have how many discretionary holidays (재량휴업일)
                Dim gong = Rows(cn, "gong", False, req, "year,sido")
                Return Arr(Rows(cn, "gong", True, req, "year,sido").Select(school).Distinct().
                    GroupBy(Function(sc) gong.Where(Function(r) school(r) = sc AndAlso (S(r.Data, "name").Contains("재량") OrElse S(r.Data, "name").Contains("학교장"))).
                                             Select(Function(r) S(r.Data, "date")).Distinct().Count()).
                    OrderBy(Function(g) g.Key).Select(Function(g) New JsonObject From {{"days", g.Key}, {"schoolCount", g.Count()}}))
            Case "haksa/susilsudist"
                ' school days ("1학기^2학기^연간" of each school's calendar): each distribution and the semester pairs
                Dim sums = Rows(cn, "haksa", True, req, "year,sido").GroupBy(school).Select(Function(g) S(g.Last().Data, "susilsu").Split("^"c).
                    Select(Function(x) CInt(Val(x))).Concat({0, 0, 0}).Take(3).ToArray()).Where(Function(a) a.Any(Function(x) x > 0)).ToList()
                Dim dist = Function(i As Integer) Arr(sums.Where(Function(a) a(i) > 0).GroupBy(Function(a) a(i)).OrderBy(Function(g) g.Key).
                                                    Select(Function(g) New JsonObject From {{"days", g.Key}, {"cnt", g.Count()}}))
                Return New JsonObject From {{"sem1", dist(0)}, {"sem2", dist(1)}, {"year", dist(2)},
                    {"combos", Arr(sums.GroupBy(Function(a) a(0) & "^" & a(1)).Select(Function(g) New JsonObject From {
                        {"s1", g.First()(0)}, {"s2", g.First()(1)}, {"cnt", g.Count()}}))}}
            Case "haksa/gaegyostat"
                ' schools with a founding-day holiday (개교기념일) among those that shared holidays, by month
                Dim gae = Rows(cn, "gong", False, req, "year,sido").Where(Function(r) S(r.Data, "name").Contains("개교")).GroupBy(school).ToList()
                Return New JsonObject From {{"holidaySchools", gae.Count}, {"totalSchools", Rows(cn, "gong", True, req, "year,sido").Select(school).Distinct().Count()},
                    {"months", Arr(gae.GroupBy(Function(g) MonthOf(S(g.First().Data, "date"))).OrderBy(Function(g) g.Key).
                                   Select(Function(g) New JsonObject From {{"month", g.Key}, {"schoolCount", g.Count()}}))}}
            Case "hangsa/topstat", "hangsa/monthdist"
                ' school events (x2 날짜, x4 행사명, x5 적용학년, x7..x12 학년1..6) of the grade and month asked
                Dim ev = Rows(cn, "hangsa", False, req, "year,sido").Where(Function(r) S(r.Data, "x4") <> "" AndAlso
                    (hak = 0 OrElse S(r.Data, "x" & (6 + hak)) <> "" OrElse S(r.Data, "x5").Contains(hak.ToString()) OrElse S(r.Data, "x5").Contains("전"))).ToList()
                If op = "hangsa/monthdist" Then
                    Return Arr(ev.Where(Function(r) S(r.Data, "x4") = S(req, "name")).GroupBy(Function(r) MonthOf(S(r.Data, "x2"))).Where(Function(g) g.Key > 0).
                        OrderBy(Function(g) g.Key).Select(Function(g) New JsonObject From {{"month", g.Key}, {"schoolCount", g.Select(school).Distinct().Count()}}))
                End If
                If Num(req, "month") > 0 Then ev = ev.Where(Function(r) MonthOf(S(r.Data, "x2")) = Num(req, "month")).ToList()
                Dim total = Rows(cn, "hangsa", True, req, "year,sido").Select(school).Distinct().Count()
                Return New JsonObject From {{"totalSchools", total}, {"avgPerSchool", If(total = 0, 0.0, ev.Count / total)},
                    {"items", Arr(ev.GroupBy(Function(r) S(r.Data, "x4")).OrderByDescending(Function(g) g.Select(school).Distinct().Count()).Take(20).
                        Select(Function(g) New JsonObject From {{"name", g.Key}, {"schoolCount", g.Select(school).Distinct().Count()},
                            {"topMonth", g.GroupBy(Function(r) MonthOf(S(r.Data, "x2"))).OrderByDescending(Function(m) m.Count()).First().Key}}))}}
            Case "hangsa/search"
                ' grade events (hangsa2 layout) whose name holds the keyword
                Dim grade = req.DeepClone().AsObject()
                If hak = 0 Then grade.Remove("hak")
                Return Arr(Rows(cn, "hangsa2", False, grade, "year,sido,hak").Where(Function(r) S(r.Data, "x4") <> "" AndAlso S(r.Data, "x4").Contains(S(req, "keyword"))).
                    OrderBy(Function(r) S(r.Data, "x4")).Select(Function(r) New JsonObject From {
                        {"date", S(r.Data, "x2")}, {"name", S(r.Data, "x4")}, {"grades", S(r.Data, "hak")}, {"start", S(r.Data, "x5")},
                        {"subject", S(r.Data, "x7")}, {"detail", S(r.Data, "x19")}, {"topic", S(r.Data, "x9")}, {"hour", S(r.Data, "x15")},
                        {"prep", S(r.Data, "x17")}, {"evalPlan", S(r.Data, "x18")},
                        {"rel", String.Join(",", {"x10", "x11", "x12"}.Select(Function(x) S(r.Data, x)).Where(Function(x) x <> ""))}}))
            Case "sigan/standard", "sigan/stat"
                ' the basic timetables (x1..x5 = "요일^1교시^…^8교시") of one grade and semester
                Dim docs = Rows(cn, "sigan", True, req, "year,hak,hakki,sido").GroupBy(Function(r) KeyOf(r.Data, "sido,school,ban")).
                    Select(Function(g) Enumerable.Range(0, 5).Select(Function(d) S(g.Last().Data, "x" & (d + 1)).Split("^"c).Skip(1).Concat(Enumerable.Repeat("", 8)).
                        Take(8).Select(Function(x) x.Trim()).ToArray()).ToArray()).ToList()
                Dim anyYear = req.DeepClone().AsObject()
                anyYear.Remove("year")
                Dim years = String.Join(",", Rows(cn, "sigan", True, anyYear, "hak,hakki,sido").Select(Function(r) S(r.Data, "year")).Distinct().OrderBy(Function(y) y))
                If docs.Count = 0 Then Return New JsonObject From {{"ok", False}, {"msg", "올라온 시간표가 없습니다"}, {"years", years}}
                If op = "sigan/standard" Then Return Standard(docs, CInt(Num(req, "seed")), years)
                Return Stat(docs, years)
            Case "diag/counts"
                Dim perSchool = Function(kind As String) Arr(Rows(cn, kind, False, req, "year").GroupBy(school).Select(Function(g) New JsonObject From {
                                    {"g", S(g.First().Data, "sido")}, {"d", S(g.First().Data, "school")}, {"w", g.Count().ToString()}}))
                Return New JsonObject From {{"tbHak", Rows(cn, "haksa", False, req, "year").Count}, {"tbGong", Rows(cn, "gong", False, req, "year").Count},
                    {"kKan", Rows(cn, "kkan", False).Count}, {"haksa", perSchool("haksa")}, {"gong", perSchool("gong")}}
        End Select
        Return Nothing
    End Function

    ''' <summary>The subject most classes have in each cell (ties: the seed picks), and how many have it.</summary>
    Private Function Standard(docs As List(Of String()()), seed As Integer, years As String) As JsonObject
        Dim dayLines As New JsonArray, support As New JsonArray
        For d = 0 To 4
            Dim picked As New List(Of String), counts As New JsonArray
            For p = 0 To 7
                Dim groups = docs.Select(Function(doc) doc(d)(p)).Where(Function(x) x <> "").GroupBy(Function(x) x).ToList()
                Dim best = If(groups.Count = 0, 0, groups.Max(Function(g) g.Count()))
                Dim tied = groups.Where(Function(g) g.Count() = best).Select(Function(g) g.Key).OrderBy(Function(x) x, StringComparer.Ordinal).ToList()
                picked.Add(If(tied.Count = 0, "", tied(Math.Abs(seed) Mod tied.Count)))
                counts.Add(best)
            Next
            dayLines.Add(Days(d) & "^" & String.Join("^", picked))
            support.Add(counts)
        Next
        Return Ok("days", dayLines, "support", support, "years", years)
    End Function

    ''' <summary>Per subject its weekly periods per class, by period and back-to-back pairs; per day the usual and the
    ''' spread of the number of periods; the classes counted.</summary>
    Private Function Stat(docs As List(Of String()()), years As String) As JsonObject
        Dim subjects As New JsonArray
        For Each name In docs.SelectMany(Function(doc) doc.SelectMany(Function(x) x)).Where(Function(x) x <> "").Distinct().OrderBy(Function(x) x)
            Dim byPeriod = Enumerable.Range(0, 8).Select(Function(p) docs.Sum(Function(doc) doc.Count(Function(day) day(p) = name))).ToArray()
            Dim pairs = docs.Sum(Function(doc) doc.Sum(Function(day) Enumerable.Range(0, 7).Count(Function(p) day(p) = name AndAlso day(p + 1) = name)))
            subjects.Add(New JsonObject From {{"name", name}, {"total", CInt(Math.Round(byPeriod.Sum() / docs.Count))},
                                             {"blockPairs", pairs}, {"byPeriod", New JsonArray(byPeriod.Select(Function(n) CType(n, JsonNode)).ToArray())}})
        Next
        Dim lessons = Function(day As String()) day.Count(Function(x) x <> "")
        Dim hist = Enumerable.Range(0, 5).Select(Function(d) Enumerable.Range(1, 8).Select(Function(n) docs.Where(Function(doc) lessons(doc(d)) = n).Count()).ToArray()).ToArray()
        Return Ok("totalClasses", docs.Count, "years", years, "subjects", subjects,
                  "dayTopPeriods", New JsonArray(hist.Select(Function(h) CType(Array.IndexOf(h, h.Max()) + If(h.Max() = 0, 0, 1), JsonNode)).ToArray()),
                  "dayHist", New JsonArray(hist.Select(Function(h) CType(New JsonArray(h.Select(Function(n) CType(n, JsonNode)).ToArray()), JsonNode)).ToArray()),
                  "weekTotals", New JsonArray(New JsonObject From {{"periods", CInt(Math.Round(docs.Average(Function(doc) doc.Sum(lessons))))}, {"classes", docs.Count}}))
    End Function

    ''' <summary>The month of a date written "2027-03-02", "03-02" or "3/2"; 0 when there is none.</summary>
    Public Function MonthOf(d As String) As Integer
        Dim n = Regex.Matches(d, "\d+").Select(Function(x) x.Value).ToList()
        Dim m = If(n.Count = 0, 0, CInt(If(n(0).Length = 4, If(n.Count > 1, n(1), "0"), n(0))))
        Return If(m >= 1 AndAlso m <= 12, m, 0)
    End Function
End Module
