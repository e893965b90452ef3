' Turns a list of school events into an HTML notice fragment in one of six layouts, and wraps
' finished fragments into one printable page. Build normalizes the layout name, filters and sorts
' the events once, writes a shared header, then passes the same StringBuilder and sorted list to
' exactly one layout routine before closing the wrapper. The layout routines only append. Several
' re-sort within month groups, but the table layouts print rows in exactly Build's order. Css
' styles the class names every routine emits, and BuildPage embeds Css once and places each Build
' result unchanged in the body, with a print rule that puts each notice on its own page.
Namespace Modules.Output
''' <summary>
''' 취합 행사표를 안내문(Html) 모양으로 만든다. <br/>
''' 「보기」에서 고른 디자인 이름에 따라 칸 배치·색 배분이 달라진다.
''' - plain   : 기본표. 그대로 나열한 일정표.
''' - mcard   : 월별 카드. 달마다 카드를 한 장씩.
''' - cal     : 달력 위 행사. 달력 칸 위에 행사 이름을 얹는다. 학부모님 참여는 노란띠.
''' - two     : 두 줄. 왼쪽 학교 전체 / 오른쪽 우리 학년.
''' - join    : 참여강조. 학부모님 동참 행사를 위로 모은다. (기본값)
''' - letter  : 통신문. 인사말 + 표. 참여는 ★.
''' </summary>
Public NotInheritable Class HangsaNoticeHtml

    ''' <summary>
    ''' Design keys that Build accepts after trimming and lowercasing. The chosen key is appended,
    ''' unescaped, to the outer wrapper's class as hs-{key}, which is why Build replaces any other
    ''' value with 참여강조.
    ''' </summary>
    Public Const 월별카드 As String = "mcard"
    Public Const 달력위 As String = "cal"
    Public Const 두줄 As String = "two"
    Public Const 참여강조 As String = "join"
    Public Const 통신문 As String = "letter"
    Public Const 기본표 As String = "plain"

    ''' <summary>
    ''' Weekday labels indexed by CInt(DayOfWeek), where Sunday is 0 and Saturday is 6. The calendar
    ''' header and its count of leading blank cells both depend on this Sunday-first order.
    ''' </summary>
    Private Shared ReadOnly 요일글() As String = {"일", "월", "화", "수", "목", "금", "토"}

    ''' <summary>
    ''' One event row. 학교냐 True marks a school-wide event and False a grade event. 참여 marks an event
    ''' parents join; in marks and row colours it takes precedence over the school/grade styling.
    ''' </summary>
    Public Class 행사
        Public 날짜 As Date
        Public 이름 As String = ""
        Public 대상 As String = ""
        Public 학교냐 As Boolean = True
        Public 참여 As Boolean = False
    End Class

    ''' <summary>
    ''' Only shared members are used, so construction is blocked.
    ''' </summary>
    Private Sub New()
    End Sub

    Private Shared Function H(ByVal s As String) As String
        If s Is Nothing Then Return ""
        ' Ampersand must be replaced first, or the "&" inside "&lt;" and "&gt;" would be escaped
        ' again into "&amp;lt;". Quotes are left as they are, so the result belongs in element
        ' text, not in attribute values.
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    ''' <summary>
    ''' Writes the month, a dot, then the day padded to two characters so single-digit days line up:
    ''' March 5 gives "3. 5" and March 12 gives "3.12". When 요일붙나 is set, the weekday is added in
    ''' parentheses. Most callers pass e.학교냐, so grade events show no weekday, while 기본표그리기 always
    ''' passes True.
    ''' </summary>
    Friend Shared Function 날글(ByVal e As 행사, ByVal 요일붙나 As Boolean) As String
        Dim c As String = e.날짜.Month & "." & e.날짜.Day.ToString.PadLeft(2)
        If 요일붙나 Then c &= "(" & 요일글(CInt(e.날짜.DayOfWeek)) & ")"
        Return c.Replace("  ", " ")
    End Function

    ''' <summary>이 이름 하나를 학부모님 참여로 볼지. (다른 화면과 같은 기준 하나에서)</summary>
    Public Shared Function 참여행사냐(ByVal 이름 As String) As Boolean
        ' Delegates to HaksaNoticeHtml.참여행사냐. Build itself only reads 행사.참여, so callers must set
        ' that flag before building.
        Return HaksaNoticeHtml.참여행사냐(이름)
    End Function

    Private Shared Function 기호(ByVal e As 행사) As String
        ' Participation wins over the school/grade mark, so a school-wide parent event shows ★,
        ' not ■.
        If e.참여 Then Return "<b class='s-j'>★</b>"
        Return If(e.학교냐, "<b class='s-s'>■</b>", "<b class='s-g'>●</b>")
    End Function

    ''' <summary>행사 목록을 안내문 한 장으로 만든다.</summary>
    Public Shared Function Build(ByVal 행사들 As List(Of 행사), ByVal 디자인 As String, ByVal 학교 As String, ByVal 학년도 As String, ByVal 제목 As String, ByVal 학년 As Integer, ByVal 학년쓰나 As Boolean, ByVal 보호자칸 As Boolean) As String
        ' Nothing falls back to 참여강조, and case and surrounding spaces are ignored: " MCard "
        ' becomes "mcard".
        Dim d As String = If(디자인, 참여강조).Trim.ToLowerInvariant
        ' Any other value, such as "xyz", also becomes 참여강조. This keeps d to one of the six keys
        ' before it is written into the class attribute and matched in the Select Case below.
        If d <> 월별카드 AndAlso d <> 달력위 AndAlso d <> 두줄 AndAlso d <> 통신문 AndAlso d <> 기본표 Then d = 참여강조

        Dim src As List(Of 행사) = If(행사들, New List(Of 행사))
        ' Drops Nothing entries and events with a blank name, then sorts by date and, on the same
        ' date, school-wide (0) before grade (1). Sorting uses the full Date value, so a time of
        ' day, if set, comes before the school/grade key. The table layouts print in this order,
        ' and the calendar takes its first two per day from it.
        Dim L As List(Of 행사) = src.Where(Function(x) x IsNot Nothing AndAlso If(x.이름, "").Trim <> "").OrderBy(Function(x) x.날짜).ThenBy(Function(x) If(x.학교냐, 0, 1)).ToList
        ' With nothing left to show, the result is an empty string with no wrapper, header or
        ' footer.
        If L.Count = 0 Then Return ""

        Dim sb As New System.Text.StringBuilder
        ' Opens two divs that the footer lines close; each layout routine writes only inside them.
        sb.AppendLine("<div class='hs hs-" & d & "'><div class='hs-card'>")

        ' 머리: 통신문만 격식 있는 머리, 나머지는 학교·제목만 가볍게.
        If d = 통신문 Then
            ' Grade text is added only when 학년쓰나 is set; for example, 학년 3 gives " · 3학년". School
            ' and year go through H because they are caller text.
            sb.AppendLine("<div class='hs-letterhead'><span>" & H(학교) & "</span><span>" & H(학년도) & "학년도" & If(학년쓰나, " · " & 학년 & "학년", "") & "</span></div>")
            sb.AppendLine("<h1 class='hs-title ul'>" & H(제목) & "</h1>")
            sb.AppendLine("<div class='greet'>학부모님, 안녕하십니까.<br>자녀의 <b>" & H(학년도) & "학년도 학교 행사</b>를 아래와 같이 안내해 드립니다. <b>★ 표시된 날</b>은 학부모님께서 함께해 주시는 행사이오니 미리 일정을 살펴봐 주시기 바랍니다.</div>")
        Else
            ' The other five layouts share this lighter header plus the legend.
            sb.AppendLine("<p class='hs-sch'>" & H(학교) & "</p>")
            sb.AppendLine("<h1 class='hs-title'>" & H(제목) & "</h1>")
            범례(sb, 학년쓰나)
        End If

        ' Exactly one routine runs. Case Else covers 참여강조, the only key left after the
        ' normalization above.
        Select Case d
            Case 월별카드 : 월별카드그리기(sb, L)
            Case 달력위 : 달력위그리기(sb, L)
            Case 두줄 : 두줄그리기(sb, L, 학년, 학년쓰나)
            Case 통신문 : 통신문그리기(sb, L, 학교, 학년, 학년쓰나, 보호자칸)
            Case 기본표 : 기본표그리기(sb, L, 학년쓰나)
            Case Else : 참여강조그리기(sb, L, 학년, 학년쓰나)
        End Select

        sb.AppendLine("<p class='hs-foot'>행사 일정은 학교 사정에 따라 바뀔 수 있습니다.</p>")
        sb.AppendLine("</div></div>")
        Return sb.ToString
    End Function

    ''' <summary>
    ''' The legend chips mirror the marks from 기호. The grade chip appears only when 학년쓰나 is set,
    ''' while the school and participation chips always appear.
    ''' </summary>
    Private Shared Sub 범례(ByVal sb As System.Text.StringBuilder, ByVal 학년쓰나 As Boolean)
        sb.Append("<div class='hs-leg'><span class='lg lg-s'>■ 학교 전체</span>")
        If 학년쓰나 Then sb.Append("<span class='lg lg-g'>● 우리 학년</span>")
        sb.AppendLine("<span class='lg lg-j'>★ 학부모님 참여</span></div>")
    End Sub

    ' ── ① 월별 카드 ──
    Private Shared Sub 월별카드그리기(ByVal sb As System.Text.StringBuilder, ByVal src As List(Of 행사))
        sb.AppendLine("<div class='hs-mcards'>")
        ' Groups events by the first day of their month. Keeping the year in the key puts March of
        ' two different years on separate cards, even though the card header shows only the month
        ' number.
        For Each g In src.GroupBy(Function(x) New Date(x.날짜.Year, x.날짜.Month, 1)).OrderBy(Function(x) x.Key)
            sb.AppendLine("<div class='mc'><div class='mc-h'>" & g.Key.Month & "월</div><div class='mc-b'>")
            For Each e In g.OrderBy(Function(x) x.날짜)
                ' Participation rows get li-j, which Css gives a pale background, in addition to
                ' the ★ mark.
                Dim 속 As String = If(e.참여, "li li-j", "li")
                ' 대상 & "" turns Nothing into an empty string, so the grey target label appears
                ' only when there is text.
                sb.AppendLine("<div class='" & 속 & "'><span class='dt'>" & 날글(e, e.학교냐) & "</span><span class='mk'>" & 기호(e) & "</span><span class='nm'>" & H(e.이름) & If(e.대상 & "" <> "", "<i>" & H(e.대상) & "</i>", "") & "</span></div>")
            Next
            sb.AppendLine("</div></div>")
        Next
        sb.AppendLine("</div>")
        참여띠(sb, src)
    End Sub

    Private Shared Sub 참여띠(ByVal sb As System.Text.StringBuilder, ByVal src As List(Of 행사))
        ' Takes the four earliest participation events; later ones appear only in the cards above.
        Dim 참여들 = src.Where(Function(x) x.참여).OrderBy(Function(x) x.날짜).Take(4).ToList
        ' No band is written when no event has 참여 set.
        If 참여들.Count = 0 Then Return
        sb.AppendLine("<div class='hs-joinbar'><div class='jb-t'>★ 학부모님께서 함께해 주시는 날</div><div class='jb-b'>")
        For Each e In 참여들
            sb.Append("<span><b>" & e.날짜.Month & "월 " & e.날짜.Day & "일(" & 요일글(CInt(e.날짜.DayOfWeek)) & ")</b> " & H(e.이름) & "</span>")
        Next
        sb.AppendLine("</div><div class='jb-s'>자세한 시각과 장소는 가정통신문으로 따로 안내해 드리겠습니다.</div></div>")
    End Sub

    ' ── ② 달력 위 행사 ──
    Private Shared Sub 달력위그리기(ByVal sb As System.Text.StringBuilder, ByVal src As List(Of 행사))
        ' 행사가 있는 달마다 한 장. 달력 칸 안쪽은 그 날 행사, 두 개까지.
        Dim 달들 = src.Select(Function(x) New Date(x.날짜.Year, x.날짜.Month, 1)).Distinct.OrderBy(Function(x) x).ToList
        sb.AppendLine("<div class='hs-cals'>")
        For Each 달시작 In 달들
            ' One grid per distinct month. DaysInMonth handles leap years, so February 2024 gives
            ' 29 day cells.
            Dim 끝 As Integer = Date.DaysInMonth(달시작.Year, 달시작.Month)
            sb.AppendLine("<div class='cal'><div class='cal-h'>" & 달시작.Month & "월</div>")
            sb.AppendLine("<div class='cal-g'>")
            For w As Integer = 0 To 6
                sb.Append("<div class='wd wd" & w & "'>" & 요일글(w) & "</div>")
            Next
            ' The number of blank cells before day 1 equals the weekday of the 1st. If the 1st is
            ' a Wednesday (3), three empty cells push it under 수 in the Sunday-first header.
            For i As Integer = 1 To CInt(달시작.DayOfWeek)
                sb.Append("<div class='dy'></div>")
            Next
            For day As Integer = 1 To 끝
                Dim 날 = New Date(달시작.Year, 달시작.Month, day)
                ' Matches on the date part only, so an event with a time of day still lands in its
                ' cell. This scans the whole list once for each day of the month.
                Dim 오늘것 As List(Of 행사) = src.Where(Function(x) x.날짜.Date = 날.Date).ToList
                sb.Append("<div class='dy d" & CInt(날.DayOfWeek) & "'><span class='n'>" & day & "</span>")
                ' Shows at most two events per cell, in sorted order, so school-wide events come
                ' before grade events on a crowded day. Any further events that day are not shown
                ' in the cell.
                For Each ev In 오늘것.Take(2)
                    ' Class priority is participation first, then school-wide, then grade.
                    Dim k As String = If(ev.참여, "ev ev-j", If(ev.학교냐, "ev ev-s", "ev ev-g"))
                    ' Names pass through 짧이름 before escaping, which usually limits a cell label to
                    ' six characters plus the ★.
                    sb.Append("<span class='" & k & "'>" & If(ev.참여, "★", "") & H(짧이름(ev.이름)) & "</span>")
                Next
                sb.Append("</div>")
            Next
            sb.AppendLine("</div></div>")
        Next

        ' 학부모님 참여 행사는 따로 노란띠로
        Dim 참여들 As List(Of 행사) = src.Where(Function(x) x.참여).OrderBy(Function(x) x.날짜).Take(4).ToList
        ' The note card sits inside hs-cals, so it takes a grid slot like a month card. It lists
        ' the same first four participation events as 참여띠, one per line.
        If 참여들.Count > 0 Then
            sb.AppendLine("<div class='cal note'><div class='cal-h nh'>꼭 기억해 주세요</div><div class='nb'>")
            sb.AppendLine("<div class='nb-t'>★ 학부모님이 함께하는 날</div>")
            For Each e In 참여들
                sb.AppendLine("<div class='nb-l'>· " & e.날짜.Month & "월 " & e.날짜.Day & "일(" & 요일글(CInt(e.날짜.DayOfWeek)) & ") " & H(e.이름) & "</div>")
            Next
            sb.AppendLine("<div class='nb-s'>자세한 시각과 장소는 가정통신문으로<br>따로 안내해 드리겠습니다.</div>")
            sb.AppendLine("</div></div>")
        End If
        sb.AppendLine("</div>")
    End Sub

    ''' <summary>달력 칸 안에 들어갈 만큼 이름을 줄인다.</summary>
    Friend Shared Function 짧이름(ByVal s As String) As String
        ' Nothing becomes an empty string.
        Dim t As String = If(s, "").Trim
        ' Removes wording that adds little in a tiny cell. 교육주간 is removed before 주간 so no stray
        ' 교육 remains; for example, "독서교육주간" becomes "독서".
        t = t.Replace("교육주간", "").Replace("예방교육", "예방").Replace("주간", "").Trim
        ' Keeps the first six characters. "학교폭력예방교육" becomes "학교폭력예방" after the replacements
        ' above, which is exactly six, so nothing more is cut.
        If t.Length > 6 Then t = t.Substring(0, 6)
        ' If the removals left nothing, as with a name of just "주간", the trimmed original is
        ' returned uncut and may be longer than six characters.
        If t = "" Then t = If(s, "").Trim
        Return t
    End Function

    ' ── ③④ 두 칸 ──
    Private Shared Sub 두줄그리기(ByVal sb As System.Text.StringBuilder, ByVal src As List(Of 행사), ByVal 학년 As Integer, ByVal 학년쓰나 As Boolean)
        sb.AppendLine("<div class='hs-two'>")
        칸하나(sb, src.Where(Function(x) x.학교냐).ToList, "■ 학교 전체 행사", "col-s")
        ' Without 학년쓰나 the grade column is omitted, so grade events do not appear anywhere in this
        ' layout.
        If 학년쓰나 Then 칸하나(sb, src.Where(Function(x) Not x.학교냐).ToList, "● 우리 학년(" & 학년 & "학년) 행사", "col-g")
        sb.AppendLine("</div>")
        sb.AppendLine("<div class='hs-hint'><b>★ 표시는 학부모님께서 함께해 주시는 행사입니다.</b><br>같은 이름의 행사가 양쪽에 있는 것은, 학교 전체 기간 안에서 우리 학년이 실제로 수업하는 날을 따로 적은 것입니다.</div>")
    End Sub

    Private Shared Sub 칸하나(ByVal sb As System.Text.StringBuilder, ByVal L As List(Of 행사), ByVal 머리 As String, ByVal cls As String)
        sb.AppendLine("<div class='col " & cls & "'><div class='col-h'>" & H(머리) & "</div><div class='col-b'>")
        ' Month labels come from the same year-and-month grouping as the month cards. Css narrows
        ' .li to two columns inside hs-two because no mark span is written here.
        For Each g In L.GroupBy(Function(x) New Date(x.날짜.Year, x.날짜.Month, 1)).OrderBy(Function(x) x.Key)
            sb.AppendLine("<div class='mlabel'>" & g.Key.Month & "월</div>")
            For Each e In g.OrderBy(Function(x) x.날짜)
                Dim 속 As String = If(e.참여, "li li-j", "li")
                ' The ★ goes inside the name span, since this list has no separate mark cell.
                sb.AppendLine("<div class='" & 속 & "'><span class='dt'>" & 날글(e, e.학교냐) & "</span><span class='nm'>" & If(e.참여, "<b class='s-j'>★</b> ", "") & H(e.이름) & If(e.대상 & "" <> "", "<i>" & H(e.대상) & "</i>", "") & "</span></div>")
            Next
        Next
        sb.AppendLine("</div></div>")
    End Sub

    ' ── ⑤ 참여강조 ──
    Private Shared Sub 참여강조그리기(ByVal sb As System.Text.StringBuilder, ByVal src As List(Of 행사), ByVal 학년 As Integer, ByVal 학년쓰나 As Boolean)
        ' Takes three cards to match the three-column hs-joincards grid. The heading and cards are
        ' skipped when no event has 참여 set.
        Dim 참여들 As List(Of 행사) = src.Where(Function(x) x.참여).OrderBy(Function(x) x.날짜).Take(3).ToList
        If 참여들.Count > 0 Then
            sb.AppendLine("<h2 class='hs-h2'>★ 학부모님께서 꼭 와 주셔야 하는 날</h2>")
            sb.AppendLine("<div class='hs-joincards'>")
            For Each e In 참여들
                ' H returns an empty string for Nothing, so the j4 line is still written but blank
                ' when there is no target.
                sb.AppendLine("<div class='jc'><div class='j0'>★</div><div class='j1'>" & e.날짜.Month & "월 " & e.날짜.Day & "일</div><div class='j2'>" & 요일글(CInt(e.날짜.DayOfWeek)) & "요일</div><div class='j3'>" & H(e.이름) & "</div><div class='j4'>" & H(e.대상) & "</div></div>")
            Next
            sb.AppendLine("</div>")
        End If

        ' Only the participation events shown as cards are excluded here; any past the first three stay in the lists.
        Dim 나머지 As List(Of 행사) = src.Where(Function(x) Not 참여들.Contains(x)).ToList
        ' This heading is written even when no events remain.
        sb.AppendLine("<h2 class='hs-h2 sub'>그 밖의 행사</h2>")
        sb.AppendLine("<div class='hs-two'>")
        칸하나2(sb, 나머지.Where(Function(x) x.학교냐).ToList, "■ 학교 전체 행사", "col-s")
        If 학년쓰나 Then 칸하나2(sb, 나머지.Where(Function(x) Not x.학교냐).ToList, "● 우리 학년(" & 학년 & "학년) 행사", "col-g")
        sb.AppendLine("</div>")
    End Sub

    Private Shared Sub 칸하나2(ByVal sb As System.Text.StringBuilder, ByVal L As List(Of 행사), ByVal 머리 As String, ByVal cls As String)
        sb.AppendLine("<div class='col " & cls & "'><div class='col-h'>" & H(머리) & "</div><div class='col-b'>")
        ' Unlike 칸하나, there are no month labels and no ★ here. Participation events beyond the
        ' three cards are listed plainly.
        For Each e In L.OrderBy(Function(x) x.날짜)
            sb.AppendLine("<div class='li'><span class='dt'>" & 날글(e, e.학교냐) & "</span><span class='nm'>" & H(e.이름) & If(e.대상 & "" <> "", "<i>" & H(e.대상) & "</i>", "") & "</span></div>")
        Next
        sb.AppendLine("</div></div>")
    End Sub

    ' ── ⑥ 통신문 ──
    Private Shared Sub 통신문그리기(ByVal sb As System.Text.StringBuilder, ByVal src As List(Of 행사), ByVal 학교 As String, ByVal 학년 As Integer, ByVal 학년쓰나 As Boolean, ByVal 보호자칸 As Boolean)
        sb.AppendLine("<h2 class='hs-h2 bar'>행사 일정</h2>")
        sb.AppendLine("<div class='hs-tbl'>")
        sb.AppendLine("<div class='th'>날짜</div><div class='th'>행사명</div><div class='th'>구분</div><div class='th'>대상</div>")
        For Each e In src
            ' Row colour goes to participation first, then grade; school-wide rows get no extra
            ' class.
            Dim c As String = If(e.참여, " r-j", If(e.학교냐, "", " r-g"))
            sb.AppendLine("<div class='td" & c & "'>" & 날글(e, e.학교냐) & "</div>")
            sb.AppendLine("<div class='td tl" & c & If(e.참여, " bold", "") & "'>" & If(e.참여, "★ ", "") & H(e.이름) & "</div>")
            sb.AppendLine("<div class='td" & c & "'><span class='tag " & If(e.학교냐, "tg-s", "tg-g") & "'>" & If(e.학교냐, "학교 전체", "우리 학년") & "</span></div>")
            sb.AppendLine("<div class='td" & c & "'>" & H(If(e.대상, "")) & "</div>")
        Next
        sb.AppendLine("</div>")
        If 보호자칸 Then
            ' The grade is pre-filled only when 학년쓰나 is set. Css renders the empty <i> elements as
            ' underlines to write on.
            sb.AppendLine("<div class='hs-confirm'><div class='cf-t'>보호자 확인</div><div class='cf-r'><span>학년 반 : " & If(학년쓰나, 학년 & "학년", "") & "<i></i>반</span><span>학생 이름 <i></i></span><span>보호자 <i></i>(인)</span></div></div>")
        End If
        ' Closes the letter with the school name followed by 장 as the signature line.
        sb.AppendLine("<div class='hs-sign'>" & H(학교) & "장</div>")
    End Sub

    Private Shared Sub 기본표그리기(ByVal sb As System.Text.StringBuilder, ByVal src As List(Of 행사), ByVal 학년쓰나 As Boolean)
        sb.AppendLine("<div class='hs-tbl plain'>")
        sb.AppendLine("<div class='th'>날짜</div><div class='th'>행사명</div><div class='th'>구분</div><div class='th'>대상</div>")
        For Each e In src
            ' Always shows the weekday, unlike the other layouts, which pass e.학교냐.
            sb.AppendLine("<div class='td'>" & 날글(e, True) & "</div>")
            sb.AppendLine("<div class='td tl'>" & H(e.이름) & "</div>")
            ' Writes plain text here rather than the coloured tag used in 통신문.
            sb.AppendLine("<div class='td'>" & If(e.학교냐, "학교 전체", "우리 학년") & "</div>")
            sb.AppendLine("<div class='td'>" & H(If(e.대상, "")) & "</div>")
        Next
        sb.AppendLine("</div>")
    End Sub

    ' ─────────────────────────────── 스타일 ───────────────────────────────
    Public Shared Function Css() As String
        ' Styles the class names written by the routines above. Some rules are shared: .li is used
        ' by the month cards and both two-column layouts, and .hs-tbl by both table layouts.
        ' Renaming a class on only one side drops its styling.
        Return "
.hs{padding:10px 0 22px}
.hs-card{max-width:900px;margin:0 auto;padding:24px 30px 18px;background:#fff;
  border:1px solid #D7DFE8;border-radius:14px;box-sizing:border-box}
.hs-sch{margin:0;text-align:center;font-size:13px;color:#7A8794;letter-spacing:1px}
.hs-title{margin:4px 0 0;text-align:center;font-size:27px;font-weight:800;color:#1F2A3A;
  border-bottom:3px solid #22406E;padding-bottom:13px}
.hs-title.ul{border-bottom:none;text-decoration:underline;text-underline-offset:8px;
  text-decoration-thickness:3px;text-decoration-color:#22406E}
.hs-leg{text-align:center;margin:12px 0 14px;font-size:12px}
.hs-leg .lg{display:inline-block;margin:0 5px;padding:4px 12px;border-radius:14px;font-weight:700}
.hs-leg .lg-s{background:#E9F0F8;color:#22578F;border:1px solid #CBDCEC}
.hs-leg .lg-g{background:#E7F3EA;color:#1D6B45;border:1px solid #CBE3D3}
.hs-leg .lg-j{background:#FBF3DE;color:#8A6216;border:1px solid #EBDCB4}
.hs-foot{margin:16px 0 0;padding-top:11px;border-top:1px solid #E7EDF3;
  text-align:center;font-size:12px;color:#8B98A6}
.hs-h2{margin:16px 0 10px;font-size:16px;font-weight:800;color:#6B5210}
.hs-h2.sub{color:#33414F;font-size:15px}
.hs-h2.bar{color:#1F2A3A;border-left:5px solid #22406E;padding-left:9px}
.s-s{color:#22578F}
.s-g{color:#1D6B45}
.s-j{color:#B8860B}

/* 목록 줄(여러 디자인이 함께 쓴다) */
.li{display:grid;grid-template-columns:78px 26px 1fr;align-items:center;
  padding:6px 8px;border-bottom:1px dashed #E7EDF3}
.li .dt{font-size:12.5px;font-weight:700;color:#2B3A52;white-space:nowrap}
.li .mk{text-align:center;font-size:11px}
.li .nm{font-size:13.5px;color:#33414F}
.li .nm i{margin-left:6px;font-style:normal;font-size:11px;color:#8B98A6}
.li-j{background:#FDF7E6}

/* ① 월별 카드 */
.hs-mcards{display:grid;grid-template-columns:repeat(2,1fr);gap:12px}
.hs-mcards .mc{border:1px solid #DCE4EC;border-radius:10px;overflow:hidden}
.hs-mcards .mc-h{background:#22406E;color:#fff;font-size:14px;font-weight:800;padding:7px 12px}
.hs-mcards .mc-b{padding:4px 4px 6px}
.hs-joinbar{margin-top:14px;border:1px solid #EBDCB4;background:#FDF9EE;border-radius:10px;padding:12px 14px}
.hs-joinbar .jb-t{font-size:14px;font-weight:800;color:#8A6216;margin-bottom:6px}
.hs-joinbar .jb-b span{margin-right:20px;font-size:13px;color:#33414F}
.hs-joinbar .jb-s{margin-top:5px;font-size:11.5px;color:#9A8A66}

/* ② 달력 위 행사 */
.hs-cals{display:grid;grid-template-columns:repeat(2,1fr);gap:12px}
.hs-cals .cal{border:1px solid #DCE4EC;border-radius:10px;overflow:hidden}
.hs-cals .cal-h{background:#22406E;color:#fff;font-size:13.5px;font-weight:800;padding:6px 12px}
.hs-cals .cal-h.nh{background:#B8860B}
.hs-cals .cal-g{display:grid;grid-template-columns:repeat(7,1fr)}
.hs-cals .wd{text-align:center;font-size:10.5px;font-weight:700;color:#5A6B80;
  padding:4px 0;background:#F4F7FA;border-bottom:1px solid #E7EDF3}
.hs-cals .wd0{color:#C0392B}
.hs-cals .wd6{color:#22578F}
.hs-cals .dy{min-height:48px;padding:3px 2px;border-right:1px solid #EEF2F6;
  border-bottom:1px solid #EEF2F6;font-size:10.5px;color:#33414F}
.hs-cals .dy.d0 .n{color:#C0392B}
.hs-cals .dy.d6 .n{color:#22578F}
.hs-cals .dy .n{display:block;font-weight:700;margin-bottom:2px}
.hs-cals .dy .ev{display:block;font-size:9px;line-height:1.35;padding:1px 3px;
  border-radius:3px;margin-bottom:1px;overflow:hidden}
.hs-cals .ev-s{background:#E3ECF7;color:#22578F}
.hs-cals .ev-g{background:#E4F1E8;color:#1D6B45}
.hs-cals .ev-j{background:#FBF0D5;color:#8A6216;font-weight:700}
.hs-cals .note .nb{padding:10px 12px}
.hs-cals .note .nb-t{font-size:13px;font-weight:800;color:#8A6216;margin-bottom:6px}
.hs-cals .note .nb-l{font-size:12px;color:#33414F;line-height:1.9}
.hs-cals .note .nb-s{margin-top:8px;font-size:11px;color:#9A8A66;line-height:1.6}

/* ③④ 두 칸 */
.hs-two{display:grid;grid-template-columns:1fr 1fr;gap:12px}
.hs-two .col{border:1px solid #DCE4EC;border-radius:10px;overflow:hidden}
.hs-two .col-h{color:#fff;font-size:13.5px;font-weight:800;padding:7px 12px}
.hs-two .col-s .col-h{background:#22406E}
.hs-two .col-g .col-h{background:#1D6B45}
.hs-two .col-b{padding:4px 4px 8px}
.hs-two .mlabel{margin:6px 0 2px;padding-left:8px;font-size:11.5px;font-weight:700;color:#8B98A6}
.hs-two .li{grid-template-columns:78px 1fr}
.hs-hint{margin-top:12px;background:#F5F8FB;border:1px solid #E1E8EF;border-radius:9px;
  padding:11px 14px;font-size:12.5px;color:#4A5B6B;line-height:1.8}
.hs-joincards{display:grid;grid-template-columns:repeat(3,1fr);gap:11px}
.hs-joincards .jc{border:1px solid #E3D3A6;background:#FDF9EE;border-radius:10px;
  padding:13px 8px;text-align:center}
.hs-joincards .j0{font-size:15px;color:#B8860B}
.hs-joincards .j1{font-size:20px;font-weight:800;color:#1F2A3A;margin-top:2px}
.hs-joincards .j2{font-size:11.5px;color:#8B98A6}
.hs-joincards .j3{margin-top:8px;font-size:16px;font-weight:800;color:#1F2A3A}
.hs-joincards .j4{margin-top:4px;font-size:11.5px;color:#7A8794}

/* ⑤⑥ 표 */
.hs-letterhead{display:flex;justify-content:space-between;font-size:12px;color:#7A8794;
  border-bottom:1px solid #D7DFE8;padding-bottom:7px;margin-bottom:14px}
.greet{margin:14px 0 16px;font-size:13.5px;line-height:1.85;color:#33414F}
.hs-tbl{display:grid;grid-template-columns:104px 1fr 108px 108px;border:1px solid #C9D5E1}
.hs-tbl .th{background:#22406E;color:#fff;font-size:12.5px;font-weight:800;padding:9px 4px;text-align:center}
.hs-tbl .td{padding:8px 8px;font-size:12.5px;color:#33414F;text-align:center;border-top:1px solid #E7EDF3}
.hs-tbl .td.tl{text-align:left}
.hs-tbl .td.bold{font-weight:800}
.hs-tbl .r-j{background:#FDF7E6}
.hs-tbl .r-g{background:#F3F9F5}
.hs-tbl .tag{display:inline-block;padding:2px 8px;border-radius:10px;font-size:11px;font-weight:700}
.hs-tbl .tg-s{background:#E9F0F8;color:#22578F;border:1px solid #CBDCEC}
.hs-tbl .tg-g{background:#E7F3EA;color:#1D6B45;border:1px solid #CBE3D3}
.hs-confirm{margin-top:14px;border:1px dashed #9AA7B4;border-radius:9px;padding:12px 16px}
.hs-confirm .cf-t{font-size:13px;font-weight:800;color:#1F2A3A;margin-bottom:9px}
.hs-confirm .cf-r{display:grid;grid-template-columns:repeat(3,1fr);gap:10px;font-size:12.5px;color:#4A5B6B}
.hs-confirm .cf-r i{display:inline-block;width:96px;border-bottom:1px solid #8B98A6;margin:0 5px}
.hs-sign{margin:14px 0 4px;text-align:center;font-size:16px;font-weight:800;letter-spacing:6px;color:#1F2A3A}
"
    End Function

    ''' <summary>책처럼 보거나 인쇄할 수 있는 한 장의 문서로 만든다.</summary>
    Public Shared Function BuildPage(ByVal 장들 As List(Of String), ByVal 문서제목 As String) As String
        ' 장들 must not be Nothing. Each entry is inserted as-is without escaping, since Build has
        ' already escaped the caller text inside it.
        Dim b As New System.Text.StringBuilder
        b.AppendLine("<!doctype html><html lang='ko'><head><meta charset='utf-8'>")
        ' Escapes the document title, like all other caller text.
        b.AppendLine("<title>" & H(문서제목) & "</title>")
        b.AppendLine("<style>")
        b.AppendLine("*{box-sizing:border-box}")
        b.AppendLine("body{margin:0;font-family:'맑은 고딕','Malgun Gothic',sans-serif;background:#EEF2F7}")
        ' When printed, the grey backdrop becomes white and a page break follows each notice's .hs
        ' wrapper, giving one notice per page.
        b.AppendLine("@media print{body{background:#fff} .hs{page-break-after:always}}")
        ' Writes the shared stylesheet once for all notices on the page.
        b.AppendLine(Css())
        b.AppendLine("</style></head><body>")
        For Each 장 In 장들
            b.AppendLine(장)
        Next
        b.AppendLine("</body></html>")
        Return b.ToString
    End Function
End Class
End Namespace
