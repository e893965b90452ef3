' Builds printable HTML learning notices for parents from weekly lesson records, in one of five
' layouts, plus the stylesheet and page wrapper they need. Build sorts the weeks and drops Nothing
' entries, writes a shared header, then hands off to one layout renderer. The letter layout and
' BuildLetterMulti share a table renderer built on 접기, which merges runs of topic-less weeks.
' Several renderers carry the last non-empty unit name forward to choose between "starts this
' unit" and "continues" wording. Fragments are meant to go through BuildPage, whose embedded Css
' matches the jn-* class names written here.
Imports System.Text

Namespace Modules.Output
Public NotInheritable Class JindoNoticeHtml
    ''' <summary>
    ''' Each design key also becomes a CSS class suffix ("jn-" &amp; key), so a key must match a
    ''' .jn-month, .jn-wcard, .jn-flow, .jn-home or .jn-letter block in Css.
    ''' </summary>
    Public Const 월별 As String = "month"
    Public Const 주별카드 As String = "wcard"
    Public Const 단원흐름 As String = "flow"
    Public Const 가정연계 As String = "home"
    Public Const 통신문 As String = "letter"
    ''' <summary>
    ''' All members are Shared, and the private constructor keeps the class from being instantiated.
    ''' </summary>
    Private Sub New()
    End Sub
    ''' <summary>
    ''' Replaces &amp; first so the entities it adds are not escaped again; Nothing becomes "".
    ''' Quotes are left unchanged, and every call site places its result in element text rather than
    ''' in an attribute value.
    ''' </summary>
    Private Shared Function H(ByVal s As String) As String
        If s Is Nothing Then Return ""
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function
    ''' <summary>
    ''' An explicit 기간 text wins when it is non-blank after trimming. Otherwise the text is built
    ''' from 시작 and 끝, with the end day padded to two characters, e.g. Mar 4 to Mar 8 gives "3. 4 ~
    ''' 3. 8" and Mar 4 to Mar 12 gives "3. 4 ~ 3.12". A default (Nothing) 시작 yields "". 접기 later
    ''' splits this text on "~".
    ''' </summary>
    Friend Shared Function 기간글(ByVal w As 주묶음) As String
        Dim p As String = If(w.기간, "").Trim()
        If p <> "" Then Return p
        If w.시작 = Nothing Then Return ""
        Return w.시작.Month & ". " & w.시작.Day & " ~ " & w.끝.Month & "." & w.끝.Day.ToString().PadLeft(2)
    End Function
    ''' <summary>
    ''' The result depends only on the flag: True means the week starts a new unit, False means it
    ''' continues the previous one.
    ''' </summary>
    Friend Shared Function 이어서(ByVal w As 주묶음, ByVal 단원바뀜 As Boolean) As String
        Return If(단원바뀜, "이 단원을 배웁니다.", "앞의 내용을 이어서 배웁니다.")
    End Function
    ''' <summary>
    ''' Returns "" when 주들 is Nothing or holds only Nothing entries, so callers can skip empty
    ''' results. An unknown or Nothing design falls back to the monthly layout.
    ''' </summary>
    Public Shared Function Build(ByVal 주들 As List(Of 주묶음), ByVal 디자인 As String,
                                 ByVal 학교 As String, ByVal 학년도 As String, ByVal 학기 As String,
                                 ByVal 학년 As Integer, ByVal 반라벨 As String, ByVal 담임 As String,
                                 ByVal 과목 As String, ByVal 보호자칸 As Boolean) As String
        ' Coalesces Nothing to the monthly key, then trims and lower-cases so " WCard " still
        ' matches 주별카드.
        Dim style As String = If(디자인, 월별).Trim().ToLowerInvariant()
        If style <> 주별카드 AndAlso style <> 단원흐름 AndAlso style <> 가정연계 AndAlso style <> 통신문 Then style = 월별
        Dim src = If(주들, New List(Of 주묶음))
        ' Sorting by week number matters downstream: the unit-change tracking and 접기's merging of
        ' neighbouring weeks both assume ascending week order.
        Dim lst As List(Of 주묶음) = src.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.주).ToList()
        If lst.Count = 0 Then Return ""
        ' (과목 & "") turns Nothing into "", e.g. 학년 3, 반라벨 "2반", 과목 "수학" gives "3학년 2반 수학 학습 안내".
        Dim title As String = 학년 & "학년 " & 반라벨 & " " & (과목 & "").Trim() & " 학습 안내"
        ' The teacher part is appended only when 담임 is non-blank.
        Dim meta As String = H(학교) & " · " & H(학년도) & "학년도 " & H(학기) & If((담임 & "").Trim() <> "", " · 담임 " & H(담임), "")
        Dim sb As New StringBuilder()
        ' style is by now one of the five constants, so this class always selects one of the
        ' layout blocks in Css.
        sb.AppendLine("<div class='jn jn-" & style & "'><div class='jn-card'>")
        ' The letter layout writes its own letterhead, subtitle and greeting in place of the meta
        ' line, so meta is not used on this branch.
        If style = 통신문 Then
            sb.AppendLine("<div class='jn-letterhead'><span class='sch'>" & H(학교) & "</span><span class='no'>가정통신문<br>" & H(학년도) & "학년도 " & H(학기) & "</span></div>")
            sb.AppendLine("<h1 class='jn-title'>" & H(title) & "</h1>")
            sb.AppendLine("<p class='jn-sub'>" & If((담임 & "").Trim() = "", "", "담임 " & H(담임) & " · ") & H(학년도) & "학년도 " & H(학기) & "</p>")
            sb.AppendLine("<div class='greet'>학부모님께<br>가정에 늘 평안이 함께하기를 바랍니다. 우리 반 <b>" & H(과목) & " 수업에서 배우게 될 내용</b>을 아래와 같이 안내해 드리오니, 가정에서도 함께 살펴보시고 자녀와 이야기 나누어 주시면 학습에 큰 도움이 되겠습니다.</div>")
        Else
            sb.AppendLine("<h1 class='jn-title'>" & H(title) & "</h1>")
            sb.AppendLine("<p class='jn-sub'>" & meta & "</p>")
        End If
        ' Only the letter renderer needs the school, subject and parent-slip flag; the others work
        ' from the sorted weeks alone.
        Select Case style
            Case 월별 : 월별그리기(sb, lst)
            Case 주별카드 : 주별카드그리기(sb, lst)
            Case 단원흐름 : 단원흐름그리기(sb, lst)
            Case 가정연계 : 가정연계그리기(sb, lst)
            Case 통신문 : 통신문그리기(sb, lst, 학교, 과목, 보호자칸)
        End Select
        ' The footer and closing tags are written after whichever renderer ran, so every layout
        ' ends the same way.
        sb.AppendLine("<p class='jn-foot'>학습 내용은 학급 사정에 따라 조정될 수 있습니다.</p>")
        sb.AppendLine("</div></div>")
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Weeks are grouped by the month of 시작; weeks without a start date fall into month key 0.
    ''' Groups are ordered by their earliest week number, not by month, so a school year running
    ''' from September into January keeps teaching order.
    ''' </summary>
    Private Shared Sub 월별그리기(ByVal sb As StringBuilder, ByVal src As List(Of 주묶음))
        sb.AppendLine("<div class='jn-lead'>우리 아이가 <b>이번 달에 무엇을 배우는지</b> 안내해 드립니다. 가정에서 함께 이야기 나누어 주시면 학습에 큰 도움이 됩니다.</div>")
        ' pilSu holds the last non-empty unit seen. It is declared outside the month loop, so a
        ' unit running on from the previous month still reads as continuing.
        Dim pilSu As String = ""
        For Each g In src.GroupBy(Function(x) If(x.시작 = Nothing, 0, x.시작.Month)).OrderBy(Function(x) 첫주(x))
            Dim wl As List(Of 주묶음) = g.OrderBy(Function(x) x.주).ToList()
            Dim mo As Integer = g.Key
            Dim range As String = ""
            ' The month is written only for an end that falls outside the group's month. Example
            ' for group 3 with the first week starting Feb 27 and the last ending Mar 31: a.Month
            ' 2 ≠ 3 gives "2월 27일", b.Month 3 = 3 gives "31일", so the range is "2월 27일 ~ 31일".
            If wl(0).시작 <> Nothing Then
                Dim a As Date = wl(0).시작, b As Date = wl(wl.Count - 1).끝
                range = If(a.Month = mo, "", a.Month & "월 ") & a.Day & "일 ~ " & If(b.Month = mo, "", b.Month & "월 ") & b.Day & "일"
            End If
            sb.AppendLine("<div class='mb'><div class='mb-h'><b>" & mo & "월</b><span>" & H(range) & "</span></div>")
            ' Collects the distinct non-blank units of the month in first-seen order, for the pill
            ' row.
            Dim ps As New List(Of String)
            For Each w As 주묶음 In wl
                Dim u As String = If(w.단원, "").Trim()
                If u <> "" AndAlso Not ps.Contains(u) Then ps.Add(u)
            Next
            If ps.Count > 0 Then
                sb.Append("<div class='mb-u'><span class='ul'>배우는 단원</span>")
                For Each u As String In ps
                    sb.Append("<span class='pill'>" & H(u) & "</span>")
                Next
                sb.AppendLine("</div>")
            End If
            For Each w As 주묶음 In wl
                ' A blank unit following a non-empty one also counts as changed, because ""
                ' differs from pilSu.
                Dim 바뀜 As Boolean = (If(w.단원, "").Trim() <> pilSu)
                sb.Append("<div class='mb-r'><div class='wk'><b>" & w.주 & "주</b><span>" & H(기간글(w)) & "</span></div>")
                ' Topics are joined with " · ", with a session badge only when 차시수 is positive. A
                ' week without topics shows its unit with the same wording 이어서 returns, minus the
                ' final period.
                If w.주제들.Count > 0 Then
                    sb.Append("<div class='ct'>" & H(String.Join(" · ", w.주제들)))
                    If w.차시수 > 0 Then sb.Append("<span class='cha'>" & w.차시수 & "차시</span>")
                    sb.AppendLine("</div>")
                Else
                    sb.AppendLine("<div class='ct dim'>" & H((w.단원 & "").Trim()) & " — " & If(바뀜, "이 단원을 배웁니다", "앞의 내용을 이어서 배웁니다") & "</div>")
                End If
                sb.AppendLine("</div>")
                ' Blank units never overwrite pilSu, so a topic-less, unit-less week does not
                ' reset the comparison for the next week.
                If (w.단원 & "").Trim() <> "" Then pilSu = w.단원.Trim()
            Next
            sb.AppendLine("</div>")
        Next
    End Sub
    ''' <summary>
    ''' The group's smallest week number, used as the sort key that keeps month groups in teaching
    ''' order.
    ''' </summary>
    Private Shared Function 첫주(ByVal g As IGrouping(Of Integer, 주묶음)) As Integer
        Return g.Min(Function(x) x.주)
    End Function
    ''' <summary>
    ''' Writes one dashed card per week into a two-column grid (see .wc-g in Css). Each card holds
    ''' the week, period, session badge, unit marker, and either the topic list or a continuation
    ''' note.
    ''' </summary>
    Private Shared Sub 주별카드그리기(ByVal sb As StringBuilder, ByVal src As List(Of 주묶음))
        sb.AppendLine("<div class='jn-lead c'>&#9986; 한 주씩 오려 알림장에 붙여 두시면 그 주에 배우는 내용을 함께 살펴보실 수 있습니다.</div>")
        sb.AppendLine("<div class='wc-g'>")
        Dim pilSu As String = ""
        For Each w As 주묶음 In src
            ' Same unit-change rule as the monthly layout: compared against the last non-empty
            ' unit, which is updated after the card.
            Dim 바뀜 As Boolean = (If(w.단원, "").Trim() <> pilSu)
            sb.AppendLine("<div class='wc'>")
            sb.Append("<div class='wc-h'><b>" & w.주 & "주</b><span class='dt'>" & H(기간글(w)) & "</span>")
            If w.차시수 > 0 Then sb.Append("<span class='cha'>" & w.차시수 & "차시</span>")
            sb.AppendLine("</div>")
            sb.AppendLine("<div class='wc-b'>")
            If (w.단원 & "").Trim() <> "" Then sb.AppendLine("<div class='un'><b class='mk'>■</b> " & H(w.단원.Trim()) & "</div>")
            If w.주제들.Count > 0 Then
                sb.AppendLine("<ul class='tp'>")
                For Each t As String In w.주제들
                    sb.AppendLine("<li>" & H(t) & "</li>")
                Next
                sb.AppendLine("</ul>")
            Else
                sb.AppendLine("<div class='dim'>" & 이어서(w, 바뀜) & "</div>")
            End If
            sb.AppendLine("</div></div>")
            If (w.단원 & "").Trim() <> "" Then pilSu = w.단원.Trim()
        Next
        sb.AppendLine("</div>")
    End Sub
    ''' <summary>
    ''' Each step in the flow is a run of consecutive weeks sharing a trimmed unit name, numbered
    ''' from 1. A unit that comes back after a different unit starts a new step instead of joining
    ''' the earlier one.
    ''' </summary>
    Private Shared Sub 단원흐름그리기(ByVal sb As StringBuilder, ByVal src As List(Of 주묶음))
        sb.AppendLine("<div class='jn-lead c'>한 학기 동안 <b>이런 순서로 배웁니다.</b> 지금 어느 단원을 배우고 있는지 함께 살펴봐 주세요.</div>")
        Dim units As New List(Of Tuple(Of String, List(Of 주묶음)))()
        For Each w As 주묶음 In src
            Dim nm As String = If(w.단원, "").Trim()
            ' Weeks without a unit are gathered under a placeholder name, so consecutive blank
            ' weeks form one step.
            If nm = "" Then nm = "(단원 없음)"
            ' Comparing only with the last group is what turns the sorted weeks into runs.
            If units.Count > 0 AndAlso units(units.Count - 1).Item1 = nm Then
                units(units.Count - 1).Item2.Add(w)
            Else
                units.Add(Tuple.Create(nm, New List(Of 주묶음) From {w}))
            End If
        Next
        sb.AppendLine("<div class='fl'>")
        Dim k As Integer = 0
        For Each u As Tuple(Of String, List(Of 주묶음)) In units
            k += 1
            Dim wl As List(Of 주묶음) = u.Item2
            Dim range As String = ""
            ' The range needs the first week's start date and uses the last week's end, always
            ' writing both months, e.g. "3월 4일 ~ 3월 29일".
            If wl(0).시작 <> Nothing Then range = wl(0).시작.Month & "월 " & wl(0).시작.Day & "일 ~ " & wl(wl.Count - 1).끝.Month & "월 " & wl(wl.Count - 1).끝.Day & "일"
            ' One week gives "5주"; several give "5주 ~ 8주" from the first and last week in the run.
            Dim nums As String = If(wl.Count = 1, wl(0).주 & "주", wl(0).주 & "주 ~ " & wl(wl.Count - 1).주 & "주")
            sb.AppendLine("<div class='fl-r'><div class='fl-n'>" & k & "</div><div class='fl-c'>")
            sb.AppendLine("<div class='fl-t'>" & H(u.Item1) & "</div>")
            sb.AppendLine("<div class='fl-d'>" & H(range) & " &nbsp;·&nbsp; " & nums & "</div>")
            ' Topics from every week in the run are flattened, blanks dropped, trimmed and
            ' de-duplicated, so a topic repeated across weeks is listed once.
            Dim sms As List(Of String) = wl.SelectMany(Function(x) x.주제들).Where(Function(x) (x & "").Trim() <> "").Select(Function(x) x.Trim()).Distinct().ToList()
            If sms.Count > 0 Then
                sb.AppendLine("<ul class='tp'>")
                For Each s As String In sms
                    sb.AppendLine("<li>" & H(s) & "</li>")
                Next
                sb.AppendLine("</ul>")
            Else
                sb.AppendLine("<div class='dim'>" & If(wl.Count > 1, "이 단원을 " & wl.Count & "주에 걸쳐 배웁니다.", "이 단원을 배웁니다.") & "</div>")
            End If
            sb.AppendLine("</div></div>")
        Next
        sb.AppendLine("</div>")
    End Sub
    ''' <summary>
    ''' Writes a three-column grid of week/period, school content, and an empty lined cell for the
    ''' parent, with one row per entry from 접기. Topic-less weeks of one unit therefore share a row.
    ''' </summary>
    Private Shared Sub 가정연계그리기(ByVal sb As StringBuilder, ByVal src As List(Of 주묶음))
        sb.AppendLine("<div class='jn-lead c'>배우는 내용을 보시고, 오른쪽 칸에 <b>가정에서 함께한 일</b>을 적어 주세요.</div>")
        Dim cols = 접기(src)
        sb.AppendLine("<div class='hm'>")
        sb.AppendLine("<div class='th'>주 · 기간</div><div class='th'>학교에서 배우는 내용</div><div class='th th-y'>집에서 이렇게 도와주세요</div>")
        For Each c In cols
            ' Tuple fields from 접기: Item1 week label, Item2 period, Item3 unit, Item4 topics,
            ' Item5 note used when there are no topics.
            sb.AppendLine("<div class='td wk'><b>" & H(c.Item1) & "</b><span>" & H(c.Item2) & "</span></div>")
            sb.Append("<div class='td ct'>")
            If (c.Item3 & "").Trim() <> "" Then sb.Append("<div class='un'><b class='mk'>■</b> " & H(c.Item3) & "</div>")
            If c.Item4.Count > 0 Then
                For Each t As String In c.Item4
                    sb.Append("<div class='ln'>" & H(t) & "</div>")
                Next
            Else
                sb.Append("<div class='dim'>" & H(c.Item5) & "</div>")
            End If
            sb.AppendLine("</div>")
            sb.AppendLine("<div class='td blank'></div>")
        Next
        sb.AppendLine("</div>")
        sb.AppendLine("<div class='hm-note'>오른쪽 칸은 비워 두었습니다 — 담임 선생님이 안내 말씀을 적어 보내거나, 가정에서 자유롭게 쓰실 수 있습니다.</div>")
    End Sub
    ''' <summary>
    ''' Walks the sorted weeks once. A week with topics becomes its own row. A topic-less week
    ''' absorbs the following weeks that also lack topics and have the same trimmed unit. pilSu
    ''' carries the last non-empty unit between rows, as in the renderers.
    ''' </summary>
    Friend Shared Function 접기(ByVal src As List(Of 주묶음)) As List(Of Tuple(Of String, String, String, List(Of String), String))
        Dim rows As New List(Of Tuple(Of String, String, String, List(Of String), String))()
        Dim i As Integer = 0
        Dim pilSu As String = ""
        While i < src.Count
            Dim w As 주묶음 = src(i)
            Dim un As String = (w.단원 & "").Trim()
            Dim 바뀜 As Boolean = (un <> pilSu)
            If w.주제들.Count = 0 Then
                Dim j As Integer = i
                ' Example: weeks 5, 6 and 7 of unit "A" have no topics and week 8 has topics, so j
                ' stops at week 7 and one row covers 5 to 7.
                While j + 1 < src.Count AndAlso src(j + 1).주제들.Count = 0 AndAlso (src(j + 1).단원 & "").Trim() = un
                    j += 1
                End While
                ' The merged label joins the first and last week numbers with "~", e.g. "5~7주".
                Dim nums As String = If(i = j, w.주 & "주", w.주 & "~" & src(j).주 & "주")
                ' Takes the text before "~" from the first week's period and the text after the
                ' last "~" from the last week's. "3. 4 ~ 3. 8" and "3.18 ~ 3.22" give "3. 4 ~
                ' 3.22". A period without "~" contributes its whole text to both ends.
                Dim range As String = If(i = j, 기간글(w), 기간글(w).Split("~"c)(0).Trim() & " ~ " & 기간글(src(j)).Split("~"c).Last.Trim())
                ' For a merged run that starts a new unit, the note names the week count, e.g. 3
                ' weeks give "이 단원을 3주에 걸쳐 배웁니다."; a run continuing the previous unit gets the
                ' plain continuation sentence.
                Dim noteT As String = If(i = j, 이어서(w, 바뀜), If(바뀜, "이 단원을 " & (j - i + 1) & "주에 걸쳐 배웁니다.", "앞의 내용을 이어서 배웁니다."))
                rows.Add(Tuple.Create(nums, range, un, New List(Of String)(), noteT))
                If un <> "" Then pilSu = un
                ' Skips past every week absorbed into this row.
                i = j + 1
            Else
                rows.Add(Tuple.Create(w.주 & "주", 기간글(w), un, w.주제들, ""))
                If un <> "" Then pilSu = un
                i += 1
            End If
        End While
        Return rows
    End Function
    ''' <summary>
    ''' Writes the three-column letter table (week/period, unit, content). Topics are joined with "
    ''' · " on one line; rows without topics show the note from 접기.
    ''' </summary>
    Private Shared Sub 통신문표그리기(ByVal sb As StringBuilder, ByVal src As List(Of 주묶음))
        Dim rows = 접기(src)
        sb.AppendLine("<div class='lt'>")
        sb.AppendLine("<div class='th'>주 · 기간</div><div class='th'>단원</div><div class='th'>배우는 내용</div>")
        For Each r In rows
            sb.AppendLine("<div class='td wk'><b>" & H(r.Item1) & "</b><span>" & H(r.Item2) & "</span></div>")
            sb.AppendLine("<div class='td un'>" & H(r.Item3) & "</div>")
            If r.Item4.Count > 0 Then
                sb.AppendLine("<div class='td ct'>" & H(String.Join(" · ", r.Item4)) & "</div>")
            Else
                sb.AppendLine("<div class='td ct dim'>" & H(r.Item5) & "</div>")
            End If
        Next
        sb.AppendLine("</div>")
    End Sub
    ''' <summary>
    ''' Writes the single-subject letter body: heading, table, two fixed notes, the school-head
    ''' signature, and, when 보호자칸 is set, a cut line with a parent confirmation slip.
    ''' </summary>
    Private Shared Sub 통신문그리기(ByVal sb As StringBuilder, ByVal src As List(Of 주묶음), ByVal 학교 As String, ByVal 과목 As String, ByVal 보호자칸 As Boolean)
        sb.AppendLine("<h2 class='jn-h2'>배우는 내용</h2>")
        통신문표그리기(sb, src)
        sb.AppendLine("<ul class='jn-bul'>")
        sb.AppendLine("<li>가정에서 자녀와 함께 <b>배운 내용을 이야기</b>해 주시면 학습에 도움이 됩니다.</li>")
        sb.AppendLine("<li>학습 내용은 학급 사정에 따라 조정될 수 있으며, 바뀔 때에는 다시 안내해 드립니다.</li>")
        sb.AppendLine("</ul>")
        sb.AppendLine("<div class='jn-sign'>" & H(학교) & "장</div>")
        If 보호자칸 Then
            sb.AppendLine("<div class='jn-cut'>&#9986; 아래 칸을 적어 담임 선생님께 보내 주세요</div>")
            sb.AppendLine("<div class='jn-confirm'><div class='cf-t'>■ 학부모 확인란</div><div class='cf-r'><span>학년 · 반 <i></i></span><span>학생 이름 <i></i></span><span>보호자 성명 <i></i>(서명)</span></div></div>")
        End If
    End Sub
    ''' <summary>
    ''' Writes one letter with a titled table per subject, taking the subject name from Item1 and
    ''' the weeks from Item2. Tuples that are Nothing or have a Nothing or empty list are skipped,
    ''' and "" is returned if none remain. A list holding only Nothing entries passes this filter
    ''' and yields a heading over a header-only table.
    ''' </summary>
    Public Shared Function BuildLetterMulti(ByVal 절들 As List(Of Tuple(Of String, List(Of 주묶음))), ByVal 학교 As String,
                                            ByVal 학년도 As String, ByVal 학기 As String, ByVal 학년 As Integer,
                                            ByVal 반라벨 As String, ByVal 담임 As String, ByVal 보호자칸 As Boolean) As String
        Dim 과목들 = If(절들, New List(Of Tuple(Of String, List(Of 주묶음)))).Where(Function(t) t IsNot Nothing AndAlso t.Item2 IsNot Nothing AndAlso t.Item2.Count > 0).ToList()
        If 과목들.Count = 0 Then Return ""
        Dim title As String = 학년 & "학년 " & 반라벨 & " 전과목 학습 안내"
        Dim sb As New StringBuilder()
        ' Fixes the jn-letter class so the letter styles apply; the letterhead, greeting, notes,
        ' slip and footer follow the same shape as Build's letter path.
        sb.AppendLine("<div class='jn jn-letter'><div class='jn-card'>")
        sb.AppendLine("<div class='jn-letterhead'><span class='sch'>" & H(학교) & "</span><span class='no'>가정통신문<br>" & H(학년도) & "학년도 " & H(학기) & "</span></div>")
        sb.AppendLine("<h1 class='jn-title'>" & H(title) & "</h1>")
        sb.AppendLine("<p class='jn-sub'>" & If((담임 & "").Trim() = "", "", "담임 " & H(담임) & " · ") & H(학년도) & "학년도 " & H(학기) & "</p>")
        sb.AppendLine("<div class='greet'>학부모님께<br>가정에 늘 평안이 함께하기를 바랍니다. 우리 반에서 <b>배우게 될 내용을 과목별로</b> 아래와 같이 안내해 드리오니, 가정에서도 함께 살펴보시고 자녀와 이야기 나누어 주시면 학습에 큰 도움이 되겠습니다.</div>")
        For Each t In 과목들
            sb.AppendLine("<h2 class='jn-h2'>" & H(t.Item1) & "</h2>")
            통신문표그리기(sb, t.Item2.Where(Function(x) x IsNot Nothing).OrderBy(Function(x) x.주).ToList())
        Next
        sb.AppendLine("<ul class='jn-bul'>")
        sb.AppendLine("<li>가정에서 자녀와 함께 <b>배운 내용을 이야기</b>해 주시면 학습에 도움이 됩니다.</li>")
        sb.AppendLine("<li>학습 내용은 학급 사정에 따라 조정될 수 있으며, 바뀔 때에는 다시 안내해 드립니다.</li>")
        sb.AppendLine("</ul>")
        sb.AppendLine("<div class='jn-sign'>" & H(학교) & "장</div>")
        If 보호자칸 Then
            sb.AppendLine("<div class='jn-cut'>&#9986; 아래 칸을 적어 담임 선생님께 보내 주세요</div>")
            sb.AppendLine("<div class='jn-confirm'><div class='cf-t'>■ 학부모 확인란</div><div class='cf-r'><span>학년 · 반 <i></i></span><span>학생 이름 <i></i></span><span>보호자 성명 <i></i>(서명)</span></div></div>")
        End If
        sb.AppendLine("<p class='jn-foot'>학습 내용은 학급 사정에 따라 조정될 수 있습니다.</p>")
        sb.AppendLine("</div></div>")
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' Shared rules come first, then one block per layout scoped under the class Build writes. For
    ''' example, .jn-letter removes the subtitle rule that the other layouts draw under the title.
    ''' </summary>
    Public Shared Function Css() As String
        Return "
.jn{padding:10px 0 22px}
.jn-card{max-width:900px;margin:0 auto;padding:26px 30px 18px;background:#fff;
  border:1px solid #D7DFE8;border-radius:14px;box-sizing:border-box}
.jn-title{margin:0;text-align:center;font-size:27px;font-weight:800;color:#1F2A3A}
.jn-sub{margin:6px 0 0;text-align:center;font-size:13px;color:#7A8794}
.jn-card>.jn-sub{padding-bottom:14px;border-bottom:3px solid #22406E}
.jn-lead{margin:16px 0 16px;padding:11px 15px;background:#F2F6FA;border-left:4px solid #22406E;
  font-size:14px;color:#33414F;line-height:1.75}
.jn-lead.c{background:transparent;border-left:none;text-align:center;color:#5A6B80;padding:0;margin:14px 0 16px}
.jn-foot{margin:16px 0 0;padding-top:11px;border-top:1px dashed #DDE5EC;
  text-align:center;font-size:12px;color:#8B98A6}
.jn-h2{margin:16px 0 10px;font-size:16px;font-weight:800;color:#1F2A3A;
  border-left:5px solid #22406E;padding-left:9px}
.dim{color:#9AA7B4}
.tp{margin:6px 0 0;padding-left:20px}
.tp li{font-size:13.5px;color:#33414F;line-height:1.95}
.cha{display:inline-block;margin-left:8px;padding:1px 8px;border-radius:9px;
  background:#FDF6E3;border:1px solid #EBDCB4;color:#8A6216;font-size:11px;font-weight:700;vertical-align:2px}

/* ① 월별 한 장 */
.jn-month .mb{margin-bottom:16px;border:1px solid #DCE4EC;border-radius:10px;overflow:hidden}
.jn-month .mb-h{background:#22406E;color:#fff;padding:9px 14px}
.jn-month .mb-h b{font-size:17px}
.jn-month .mb-h span{margin-left:10px;font-size:12px;opacity:.85}
.jn-month .mb-u{display:flex;align-items:center;flex-wrap:wrap;gap:7px;
  padding:9px 14px;background:#F5F8FB;border-bottom:1px solid #E7EDF3}
.jn-month .mb-u .ul{font-size:12px;color:#7A8794;margin-right:3px}
.jn-month .pill{padding:4px 13px;border-radius:15px;border:1.5px solid #22406E;
  font-size:13px;font-weight:700;color:#22406E}
.jn-month .mb-r{display:grid;grid-template-columns:150px 1fr;border-bottom:1px solid #EEF2F6}
.jn-month .mb-r:last-child{border-bottom:none}
.jn-month .wk{padding:11px 14px;background:#F7FAFC}
.jn-month .wk b{display:block;font-size:14px;color:#1F2A3A}
.jn-month .wk span{font-size:11.5px;color:#8B98A6}
.jn-month .ct{padding:11px 14px;font-size:13.5px;color:#33414F;line-height:1.75}

/* ② 주별 카드 */
.jn-wcard .wc-g{display:grid;grid-template-columns:1fr 1fr;gap:12px}
.jn-wcard .wc{border:1.5px dashed #B9C7D6;border-radius:10px;overflow:hidden}
.jn-wcard .wc-h{display:flex;align-items:center;gap:9px;padding:8px 13px;
  background:#F2F6FA;border-bottom:1px dashed #C9D5E1}
.jn-wcard .wc-h b{font-size:15px;color:#1F2A3A}
.jn-wcard .wc-h .dt{font-size:12px;color:#7A8794}
.jn-wcard .wc-h .cha{margin-left:auto}
.jn-wcard .wc-b{padding:10px 13px 13px;min-height:64px}
.jn-wcard .un{font-size:13.5px;font-weight:800;color:#22578F}
.jn-wcard .un .mk{color:#22406E;font-size:11px}
.jn-wcard .dim{margin-top:6px;font-size:12.5px}

/* ③ 단원 흐름표 */
.jn-flow .fl{position:relative;padding-left:8px}
.jn-flow .fl-r{position:relative;display:grid;grid-template-columns:44px 1fr;
  align-items:start;margin-bottom:12px}
.jn-flow .fl-r::before{content:'';position:absolute;left:14px;top:26px;bottom:-12px;
  width:2px;background:#D6E0EA}
.jn-flow .fl-r:last-child::before{display:none}
.jn-flow .fl-n{position:relative;z-index:1;width:28px;height:28px;border-radius:50%;
  background:#22406E;color:#fff;font-size:13px;font-weight:800;
  display:flex;align-items:center;justify-content:center;margin-top:2px}
.jn-flow .fl-c{border:1px solid #DCE4EC;border-left:6px solid #22578F;border-radius:9px;
  padding:12px 16px;background:#fff}
.jn-flow .fl-t{font-size:16px;font-weight:800;color:#1F2A3A}
.jn-flow .fl-d{margin-top:3px;font-size:12px;color:#8B98A6}
.jn-flow .dim{margin-top:7px;font-size:13px}

/* ④ 가정 연계형 */
.jn-home .hm{display:grid;grid-template-columns:132px 1.25fr 0.92fr;
  border:1.5px solid #22406E;border-radius:8px;overflow:hidden}
.jn-home .th{background:#22406E;color:#fff;font-size:13px;font-weight:800;
  padding:10px 6px;text-align:center}
.jn-home .th-y{background:#8A6F16}
.jn-home .td{padding:11px 13px;border-top:1px solid #E7EDF3;font-size:13px;color:#33414F}
.jn-home .td.wk{text-align:center;background:#F5F8FB}
.jn-home .td.wk b{display:block;font-size:13.5px;color:#1F2A3A}
.jn-home .td.wk span{font-size:11.5px;color:#8B98A6}
.jn-home .td.ct .un{font-size:13.5px;font-weight:800;color:#22578F;margin-bottom:5px}
.jn-home .td.ct .un .mk{color:#22406E;font-size:11px}
.jn-home .td.ct .ln{font-size:13px;line-height:1.9}
.jn-home .td.blank{background:
  repeating-linear-gradient(to bottom,#FFFDF6 0,#FFFDF6 32px,#F0E7C8 32px,#F0E7C8 33px)}
.jn-home .hm-note{margin-top:12px;padding:10px 14px;background:#FDF9EE;
  border:1px solid #EBDCB4;border-radius:9px;text-align:center;font-size:12.5px;color:#8A6216}

/* ⑤ 가정통신문 */
.jn-letter .jn-letterhead{display:flex;justify-content:space-between;align-items:flex-start;
  border-bottom:2px solid #22406E;padding-bottom:9px;margin-bottom:16px}
.jn-letter .jn-letterhead .sch{font-size:17px;font-weight:800;color:#1F2A3A}
.jn-letter .jn-letterhead .no{font-size:11.5px;color:#7A8794;text-align:right;line-height:1.6}
.jn-letter .jn-title{font-size:25px}
.jn-letter .jn-card>.jn-sub{border-bottom:none;padding-bottom:0}
.jn-letter .greet{margin:16px 0 18px;padding:14px 16px;background:#F5F8FB;border-radius:9px;
  font-size:13.5px;line-height:1.9;color:#33414F}
.jn-letter .lt{display:grid;grid-template-columns:128px 190px 1fr;border:1px solid #C9D5E1}
.jn-letter .lt .th{background:#22406E;color:#fff;font-size:12.5px;font-weight:800;
  padding:9px 4px;text-align:center}
.jn-letter .lt .td{padding:10px 14px 10px 12px;font-size:13px;color:#33414F;border-top:1px solid #E7EDF3}
.jn-letter .lt .td.wk{text-align:center;background:#F7FAFC}
.jn-letter .lt .td.wk b{display:block;font-size:13px;color:#1F2A3A}
.jn-letter .lt .td.wk span{font-size:11.5px;color:#8B98A6}
.jn-letter .lt .td.un{font-weight:700;color:#22578F}
.jn-letter .lt .td.ct{line-height:1.75}
.jn-bul{margin:14px 0 0;padding-left:20px}
.jn-bul li{font-size:13px;color:#33414F;line-height:2}
.jn-sign{margin:18px 0 6px;text-align:center;font-size:17px;font-weight:800;
  letter-spacing:7px;color:#1F2A3A}
.jn-cut{margin:14px 0 10px;text-align:center;font-size:11.5px;color:#8B98A6;
  border-top:1px dashed #A9B6C4;padding-top:9px}
.jn-confirm{border:1.5px solid #22406E;border-radius:9px;padding:13px 17px}
.jn-confirm .cf-t{font-size:13px;font-weight:800;color:#1F2A3A;margin-bottom:10px}
.jn-confirm .cf-r{display:grid;grid-template-columns:repeat(3,1fr);gap:10px;
  font-size:12.5px;color:#4A5B6B}
.jn-confirm .cf-r i{display:inline-block;width:104px;border-bottom:1px solid #8B98A6;margin-left:5px}
"
    End Function
    ''' <summary>
    ''' Wraps already-built fragments, unescaped, in a complete Korean-language document with the
    ''' stylesheet. The print rule breaks the page after each .jn block, so each notice prints on
    ''' its own sheet. 장들 must not be Nothing, since For Each over Nothing throws.
    ''' </summary>
    Public Shared Function BuildPage(ByVal 장들 As List(Of String), ByVal 문서제목 As String) As String
        Dim sb As New StringBuilder()
        sb.AppendLine("<!doctype html><html lang='ko'><head><meta charset='utf-8'>")
        sb.AppendLine("<title>" & H(문서제목) & "</title>")
        sb.AppendLine("<style>")
        sb.AppendLine("*{box-sizing:border-box}")
        sb.AppendLine("body{margin:0;font-family:'맑은 고딕','Malgun Gothic',sans-serif;background:#EEF2F7}")
        sb.AppendLine("@media print{body{background:#fff} .jn{page-break-after:always}}")
        sb.AppendLine(Css())
        sb.AppendLine("</style></head><body>")
        For Each s As String In 장들
            sb.AppendLine(s)
        Next
        sb.AppendLine("</body></html>")
        Return sb.ToString()
    End Function
    ''' <summary>
    ''' One teaching week. 기간 overrides the dates shown; a default 시작 means no date. 주제들 must stay
    ''' non-Nothing because the renderers read its Count directly, and 차시수 appears only when it is
    ''' above zero.
    ''' </summary>
    Public Class 주묶음
        Public 주 As Integer
        Public 기간 As String = ""
        Public 시작 As Date
        Public 끝 As Date
        Public 단원 As String = ""
        Public 주제들 As New List(Of String)()
        Public 차시수 As Integer
    End Class
End Class
End Namespace
