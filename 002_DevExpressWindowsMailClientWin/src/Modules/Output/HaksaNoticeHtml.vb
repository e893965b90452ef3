' Turns a list of dated school-calendar entries into an HTML fragment for a year notice, in one of
' five layouts, and wraps finished fragments into a printable page. Build first groups the raw 항목
' by category with 날짜묶기 and, for holidays only, joins consecutive days into ranges with 이어묶기. It
' then writes a shared header, hands the three lists of 날 to the renderer for the chosen layout,
' and closes with a shared footer. The renderers share the date formatters, the 중요도 ranking and
' the 휴일칩 and 범례 helpers. Css supplies the class rules every layout relies on, and BuildPage
' inlines that stylesheet once around any number of Build results.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Text

Namespace Modules.Output
    '==============================================================
    '  학사 안내 — HTML 생성기
    '
    '  편집표에 적힌 원재료(조건만 맞으면 알아서 묶이는 목록)를
    '  폼이 만들어 넘겨 주면, 여기서는 그것을 홈페이지에서
    '  보여 줄 HTML로만 바꾼다. DB는 알지 못한다.
    '
    '  • 디자인 5무늬: 달력 / 흐름띠 / 표 / 카드 / 통신문
    '  • 한 해(3월~2월)를 한 화면에, 굵은 제목·작은 글씨
    '  • 쉬는 날은 '며칠~며칠'로 한 줄로 묶는다
    '  • 인쇄용이면 장마다 한 장(page-break)
    '  • 줄간격·여백·가운데 정렬로, 도장과 보호자 서명란까지 인쇄물로
    '==============================================================
    Public NotInheritable Class HaksaNoticeHtml

        ''' <summary>
        ''' Layout keys accepted by Build; the incoming value is trimmed and lower-cased before it
        ''' is compared with these, so they stay lower-case, and any other value falls back to 통신문.
        ''' </summary>
        Public Const 달력 As String = "cal"
        Public Const 흐름띠 As String = "flow"
        Public Const 표 As String = "table"
        Public Const 카드 As String = "card"
        Public Const 통신문 As String = "letter"

        ''' <summary>
        ''' The constructor is private, so the class cannot be instantiated from outside and is used
        ''' only through its Shared members.
        ''' </summary>
        Private Sub New()
        End Sub


        '==============================================================
        '  폼이 넘겨 줄 원재료
        '==============================================================
        Public Class 항목
            ''' <summary>
            ''' Only the Date part is used for grouping, so any time of day on this value is
            ''' ignored.
            ''' </summary>
            Public 날짜 As Date
            Public 이름 As String = ""
            ''' <summary>
            ''' Must equal one of the 갈래_ constants exactly; 날짜묶기 compares with plain string
            ''' equality, so an entry whose category matches none of them is dropped from every
            ''' list.
            ''' </summary>
            Public 갈래 As String = 갈래_일정        ' 일정 / 행사 / 휴일
        End Class

        '  묶이면 한 줄이 되는 '날'(쉬는 날은 기간으로)
        Public Class 날
            ''' <summary>
            ''' Start of the range; for a single day it equals 끝날, and only 이어묶기 makes the two
            ''' differ.
            ''' </summary>
            Public 날짜 As Date
            Public 끝날 As Date
            Public 이름 As String = ""
            Public 갈래 As String = ""
        End Class

        '----------------------------------------------------------
        '  한 갈래의 항목을 '날'로 묶는다. 같은 날이면
        '  이름을 이어 붙인다("운동회 · 상담주간").
        '----------------------------------------------------------
        Public Const 갈래_일정 As String = "일정"
        Public Const 갈래_행사 As String = "행사"
        Public Const 갈래_휴일 As String = "휴일"

        ''' <summary>
        ''' Indexed by the numeric DayOfWeek value, where Sunday is 0, which is also the order of
        ''' the calendar's weekday header.
        ''' </summary>
        Private Shared ReadOnly 요일글 As String() = {"일", "월", "화", "수", "목", "금", "토"}

        ''' <summary>
        ''' Ampersands are replaced first so that the entities added for the angle brackets are not
        ''' escaped a second time; "A&lt;B &amp; C" becomes "A&amp;lt;B &amp;amp; C". Nothing
        ''' becomes an empty string.
        ''' </summary>
        Private Shared Function H(ByVal s As String) As String
            If s Is Nothing Then Return ""
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

        Friend Shared Function 요일(ByVal d As Date) As String
            Return 요일글(CInt(d.DayOfWeek))
        End Function

        ''' <summary>
        ''' No zero padding, so April 6 prints as "4.6"; used where space is tight, in chips, keys
        ''' and cards.
        ''' </summary>
        Friend Shared Function 짧은날(ByVal d As Date) As String
            Return d.Month & "." & d.Day
        End Function

        ''' <summary>
        ''' Full form with weekday, e.g. "4월 6일 (월)".
        ''' </summary>
        Friend Shared Function 긴날(ByVal d As Date) As String
            Return d.Month & "월 " & d.Day & "일 (" & 요일(d) & ")"
        End Function

        ''' <summary>
        ''' Builds one single-day 날 per calendar date for one category, sorted by date. Names on the
        ''' same date are trimmed, blanks removed and duplicates dropped before being joined with "
        ''' · ". For example, two 행사 on May 5 named "운동회" and " 운동회 " give one 날 named "운동회". A null
        ''' list gives an empty result, and null items are skipped.
        ''' </summary>
        Friend Shared Function 날짜묶기(ByVal 항목들 As List(Of 항목), ByVal 갈래 As String) As List(Of 날)
            Dim 결과 As New List(Of 날)
            If 항목들 Is Nothing Then Return 결과
            Dim 고른 = 항목들.Where(Function(x) x IsNot Nothing AndAlso x.갈래 = 갈래) _
                             .OrderBy(Function(x) x.날짜).ToList()
            ' Grouping on the Date part merges entries that differ only in time; ordering the
            ' groups by key keeps the result sorted, which 이어묶기 and the table layout depend on.
            For Each 무리 In 고른.GroupBy(Function(x) x.날짜.Date).OrderBy(Function(x) x.Key)
                Dim 이름들 = 무리.Select(Function(x) If(x.이름, "").Trim()) _
                                  .Where(Function(s) s <> "").Distinct().ToList()
                ' A date whose names are all empty after trimming produces no row at all, rather
                ' than an unnamed one.
                If 이름들.Count = 0 Then Continue For
                결과.Add(New 날 With {.날짜 = 무리.Key, .끝날 = 무리.Key,
                                     .이름 = String.Join(" · ", 이름들), .갈래 = 갈래})
            Next
            Return 결과
        End Function

        '----------------------------------------------------------
        '  날짜가 이어지는 날들을 한 줄로 묶는다(쉬는 날의 '며칠~며칠').
        '----------------------------------------------------------
        Friend Shared Function 이어묶기(ByVal 날들 As List(Of 날)) As List(Of 날)
            ' Expects the input sorted by date, as 날짜묶기 returns it. Each day that starts exactly
            ' one day after the last kept range's end extends that range; any gap starts a new
            ' one. For example Oct 3 "개천절" and Oct 4 "재량휴업일" become one 날 from Oct 3 to Oct 4
            ' named "개천절 · 재량휴업일", while Oct 3 and Oct 5 stay as two rows.
            Dim 결과 As New List(Of 날)
            For Each 날 In 날들
                If 결과.Count > 0 Then
                    Dim 앞 = 결과(결과.Count - 1)
                    ' Compares the previous range's end plus one day with this start, so a run of
                    ' any length keeps extending one day at a time.
                    If 앞.끝날.AddDays(1).Date = 날.날짜.Date Then
                        앞.끝날 = 날.날짜
                        ' The joined name is split back on the separator and de-duplicated, so a
                        ' three-day "추석" run keeps the single name "추석" rather than repeating it.
                        Dim 이름들 = (앞.이름 & " · " & 날.이름).Split(New String() {" · "}, StringSplitOptions.None) _
                                       .Select(Function(s) s.Trim()).Where(Function(s) s <> "").Distinct().ToList()
                        ' Keeps chips and cells short: with four or more distinct names, only the
                        ' first three are kept and " 외" is appended.
                        If 이름들.Count > 3 Then
                            앞.이름 = String.Join(" · ", 이름들.Take(3)) & " 외"
                        Else
                            앞.이름 = String.Join(" · ", 이름들)
                        End If
                        ' Skips the Add below, because this day has been absorbed into the
                        ' previous range.
                        Continue For
                    End If
                End If
                결과.Add(New 날 With {.날짜 = 날.날짜, .끝날 = 날.끝날, .이름 = 날.이름, .갈래 = 날.갈래})
            Next
            Return 결과
        End Function

        '  '4월 6일~7일' / '4월 6일' 처럼 기간을 보기 좋게
        Friend Shared Function 기간글(ByVal d As 날) As String
            ' Short range text: "4.6" for one day, "4.6 ~ 4.7" for a range, including across
            ' months, e.g. "12.30 ~ 1.2".
            If d.날짜.Date = d.끝날.Date Then Return 짧은날(d.날짜)
            Return 짧은날(d.날짜) & " ~ " & 짧은날(d.끝날)
        End Function

        Friend Shared Function 기간긴글(ByVal d As 날) As String
            If d.날짜.Date = d.끝날.Date Then Return 긴날(d.날짜)
            ' A range that crosses a month repeats the month on both ends, e.g. "12월 30일 ~ 1월 2일";
            ' within one month the second month is left out, "4월 6일 ~ 7일"; a single day gets the
            ' weekday form from 긴날.
            If d.날짜.Month <> d.끝날.Month Then Return d.날짜.Month & "월 " & d.날짜.Day & "일 ~ " & d.끝날.Month & "월 " & d.끝날.Day & "일"
            Return d.날짜.Month & "월 " & d.날짜.Day & "일 ~ " & d.끝날.Day & "일"
        End Function

        '  일정 가운데 입학·시업·졸업·종업·방학·개학 -> 주요 학사일정
        '  행사 가운데 참여 행사 -> 그다음
        Friend Shared Function 중요도(ByVal d As 날) As Integer
            ' Lower numbers sort first in the key and card layouts. Matching is by substring, so a
            ' 일정 named "여름방학식" ranks 0 and one named "현장체험학습" ranks 2; a 행사 named "학부모 총회" ranks
            ' 1. Anything outside the 일정 category takes the else branch.
            Dim nm As String = d.이름
            '  0 : ★ 주요 학사일정
            '  1 : ■ 참여 행사
            '  2 : ★ 그 밖의 일정
            '  3 : ■ 그 밖의 행사
            If d.갈래 = 갈래_일정 Then
                If nm.Contains("입학") OrElse nm.Contains("시업") OrElse nm.Contains("졸업") OrElse nm.Contains("종업") OrElse nm.Contains("방학") OrElse nm.Contains("개학") Then Return 0
                Return 2
            Else
                If 참여행사냐(nm) Then Return 1
                Return 3
            End If
        End Function

        '  참여행사냐 - 학생 입장에서 능동적으로 참여하는 행사냐.
        '               (입학식/총회/공개수업/놀이마당/발표회/참관/운동회/학예 등)
        Public Shared Function 참여행사냐(ByVal 이름 As String) As Boolean
            ' A null name is treated as empty and so matches nothing.
            Dim nm = If(이름, "")
            ' Substring test against these words; the list also holds "상담주간", which the comment
            ' above does not name.
            Dim 참여어 As String() = {"입학", "총회", "공개수업", "놀이마당", "발표회", "참관", "운동회", "학예", "상담주간"}
            For Each w In 참여어
                If nm.Contains(w) Then Return True
            Next
            Return False
        End Function


        '==============================================================
        '  HTML 조립
        '==============================================================
        Public Shared Function Build(ByVal 항목들 As List(Of 항목), ByVal 디자인 As String,
                                     ByVal 학교 As String, ByVal 학년도 As String,
                                     ByVal 시작연도 As Integer,
                                     ByVal 쉬는날넣나 As Boolean,
                                     ByVal 행사넣나 As Boolean,
                                     ByVal 보호자칸 As Boolean) As String
            ' Null becomes the letter layout, and surrounding spaces and capitals are removed, so
            ' " CAL " selects the calendar.
            Dim dz = (If(디자인, 통신문)).Trim().ToLowerInvariant()
            ' After this line dz always holds one of the five keys, which is why the Select Case
            ' below can send everything else to the letter layout.
            If dz <> 달력 AndAlso dz <> 흐름띠 AndAlso dz <> 표 AndAlso dz <> 카드 Then dz = 통신문

            ' Schedule items are always included, while events and holidays can be turned off by
            ' the two flags, which leaves their lists empty so every renderer simply skips them.
            Dim 일정 = 날짜묶기(항목들, 갈래_일정)
            Dim 행사 = If(행사넣나, 날짜묶기(항목들, 갈래_행사), New List(Of 날)())
            ' Holidays are the only category joined into multi-day ranges; events and schedule
            ' items stay one row per date.
            Dim 휴일 = If(쉬는날넣나, 이어묶기(날짜묶기(항목들, 갈래_휴일)), New List(Of 날)())

            Dim sb As New StringBuilder()
            ' The outer hk class is what the print rule in BuildPage breaks pages on, and
            ' hk-<design> leaves room for per-layout styling; both divs are closed at the end of
            ' Build.
            sb.AppendLine("<div class='hk hk-" & dz & "'><div class='hk-card'>")

            ' The letter layout gets a school letterhead and a greeting in place of the plain
            ' subtitle; every other layout shows the title and a subtitle with the school name.
            If dz = 통신문 Then
                '  ⑤ 가정통신문 머리말
                sb.AppendLine("<div class='hk-letterhead'><div class='sch'>" & H(학교) & "</div>" _
                              & "<div class='no'>가정통신문<br>" & H(학년도) & "학년도</div></div>")
                sb.AppendLine("<h1 class='hk-title ctr'>" & H(학년도) & "학년도 학사일정 안내</h1>")
                sb.AppendLine("<p class='hk-sub ctr'>가정에서 한 해의 일정을 함께 살펴 주시기 바랍니다.</p>")
                sb.AppendLine("<div class='greet'>학부모님께<br>늘 학교 교육활동에 관심과 사랑을 보내 주셔서 " _
                              & "<b>깊이 감사드립니다.</b> " & H(학년도) & "학년도 주요 학사일정을 아래와 같이 안내해 드리오니, " _
                              & "가정에서 미리 살펴보시고 자녀의 학교생활에 도움이 되도록 지도해 주시기 바랍니다.</div>")
            Else
                sb.AppendLine("<h1 class='hk-title ctr'>" & H(학년도) & "학년도 학사일정 안내</h1>")
                ' The CSS gives a subtitle that directly follows the centred title a heavy bottom
                ' rule, so this line also acts as the header divider.
                sb.AppendLine("<p class='hk-sub ctr'>" & H(학교) & If(dz = 흐름띠, " · 한 해의 흐름", "") & "</p>")
            End If

            ' Each renderer appends to the same builder between the header written above and the
            ' footer written below.
            Select Case dz
                Case 달력
                    달력그리기(sb, 일정, 행사, 휴일, 시작연도)
                Case 흐름띠
                    흐름띠그리기(sb, 일정, 행사, 휴일)
                Case 표
                    표그리기(sb, 일정, 행사, 휴일)
                Case 카드
                    카드그리기(sb, 일정, 행사, 휴일)
                Case Else
                    통신문그리기(sb, 일정, 행사, 휴일, 학교, 보호자칸)
            End Select

            ' Written for every layout, after the body, just before the two wrapper divs are
            ' closed.
            sb.AppendLine("<p class='hk-foot'>자세한 내용은 학교 알림장·홈페이지를 확인해 주세요.</p>")
            sb.AppendLine("</div></div>")
            Return sb.ToString()
        End Function

        '  범례: 행사/휴일 칩이 있느냐에 따라서만
        Private Shared Sub 범례(ByVal sb As StringBuilder, ByVal 행사있나 As Boolean,
                                ByVal 휴일있나 As Boolean)
            ' The schedule marker is always shown; holiday and event markers appear only when
            ' their lists have entries, matching the colours used in the calendar cells and table
            ' markers.
            sb.Append("<div class='hk-leg'><span class='lg lg-j'>★ 주요 학사일정</span>")
            If 휴일있나 Then sb.Append("<span class='lg lg-h'>● 쉬는 날</span>")
            If 행사있나 Then sb.Append("<span class='lg lg-e'>■ 학교 행사</span>")
            sb.AppendLine("</div>")
        End Sub


        '==============================================================
        '  ① 달력 — 3월부터 12달
        '==============================================================
        Private Shared Sub 달력그리기(ByVal sb As StringBuilder, ByVal 일정 As List(Of 날),
                                      ByVal 행사 As List(Of 날), ByVal 휴일 As List(Of 날),
                                      ByVal 시작연도 As Integer)
            범례(sb, 행사.Count > 0, 휴일.Count > 0)
            '  날짜 -> (종류 약자, 글)  종류: j 일정 / e 행사 / h 휴일
            '  같은 칸에는 먼저 넣은 것이 남는다: j(★ 일정) > e(■ 행사) > h(● 쉬는 날)
            Dim 칸 As New Dictionary(Of Date, String())
            ' Stores the first category seen for a date and ignores later ones, so the order of
            ' the three loops below sets the priority.
            Dim 넣기 = Sub(dd As Date, g As String, nm As String)
                           If Not 칸.ContainsKey(dd.Date) Then 칸(dd.Date) = {g, nm}
                       End Sub
            ' Schedule first, then events, then holidays: if May 5 is both a 일정 and a 휴일, its cell
            ' gets m-j.
            For Each x In 일정 : 넣기(x.날짜, "j", x.이름) : Next
            For Each x In 행사 : 넣기(x.날짜, "e", x.이름) : Next
            '  쉬는 날은 기간 전체
            For Each x In 휴일
                ' Every day of a holiday range, both ends included, gets its own key, so a range
                ' from Oct 3 to Oct 5 colours three cells.
                Dim dd = x.날짜.Date
                While dd <= x.끝날.Date
                    넣기(dd, "h", x.이름)
                    dd = dd.AddDays(1)
                End While
            Next

            sb.AppendLine("<div class='hk-months'>")
            ' Twelve months starting in March: i = 0 to 9 gives March to December of 시작연도, and i =
            ' 10 and 11 give 13 and 14, which the branch below turns into January and February of
            ' the next year.
            For i = 0 To 11
                Dim y = 시작연도 + If(i <= 9, 0, 1)
                Dim m = 3 + i
                If m > 12 Then
                    m -= 12 : y = 시작연도 + 1
                End If
                ' The first weekday of this date decides how many blank cells precede day 1.
                Dim 첫날 As New Date(y, m, 1)
                Dim 날수 = Date.DaysInMonth(y, m)
                sb.AppendLine("<div class='mon'>")
                ' Only January and February show a year, namely 시작연도 + 1 in parentheses, so
                ' readers can tell the year has turned.
                sb.AppendLine("<div class='mon-t'>" & m & "월" & If(y <> 시작연도, " (" & y & ")", "") & "</div>")
                sb.AppendLine("<div class='mon-g'>")
                ' Seven header cells fill the first row of the seven-column grid set by mon-g.
                For w = 0 To 6
                    sb.Append("<div class='wd wd" & w & "'>" & 요일글(w) & "</div>")
                Next
                ' Sunday is 0, so a month starting on Friday gets five empty cells and day 1 lands
                ' in the sixth column.
                Dim 빈 = CInt(첫날.DayOfWeek)
                For k = 1 To 빈
                    sb.Append("<div class='dy'></div>")
                Next
                For dday = 1 To 날수
                    Dim d As New Date(y, m, dday)
                    ' d0 and d6 colour Sundays and Saturdays, and an m- class added below
                    ' overrides them with the category colours.
                    Dim 칸클래스 = "dy d" & CInt(d.DayOfWeek)
                    ' The lookup works because d is built at midnight, and 칸 was keyed with .Date
                    ' values.
                    If 칸.ContainsKey(d) Then 칸클래스 &= " m-" & 칸(d)(0)
                    sb.Append("<div class='" & 칸클래스 & "'>" & dday & "</div>")
                Next
                sb.AppendLine("</div></div>")
            Next
            sb.AppendLine("</div>")

            '  중요도 순으로 다섯 개를 골라 날짜순으로
            Dim 모든 = 일정.Concat(행사)
            ' Ranks by importance and then date, keeps the first five, and re-sorts those by date
            ' for display. If there are seven rank-0 items, only the five earliest appear and no
            ' event makes the list. The CSS lays hk-keys out in five columns to match.
            Dim 중요한 = 모든.OrderBy(Function(x) 중요도(x)).ThenBy(Function(x) x.날짜).Take(5).OrderBy(Function(x) x.날짜).ToList()
            If 중요한.Count > 0 Then
                sb.AppendLine("<div class='hk-keys'>")
                For Each x In 중요한
                    sb.AppendLine("<div class='key'><div class='k1'>" & 기간글(x) & "</div><div class='k2'>" & H(x.이름) & "</div></div>")
                Next
                sb.AppendLine("</div>")
            End If
        End Sub


        '==============================================================
        '  ② 흐름 띠 — 4칸 (1학기 · 여름방학 · 2학기 · 겨울방학)
        '==============================================================
        Private Shared Sub 흐름띠그리기(ByVal sb As StringBuilder, ByVal 일정 As List(Of 날),
                                        ByVal 행사 As List(Of 날), ByVal 휴일 As List(Of 날))
            '  중요한 주요학사일정
            Dim 중요한 = (From x In 일정 Where 중요도(x) = 0 Order By x.날짜).Take(4).ToList()
            ' Up to four rank-0 schedule items, taken in date order, become pins above the band;
            ' those with "방학" in the name get the red pin-r style. flow-pins has four columns in
            ' the CSS.
            If 중요한.Count > 0 Then
                sb.AppendLine("<div class='flow-pins'>")
                For Each x In 중요한
                    Dim cls = If(x.이름.Contains("방학"), "pin pin-r", "pin")
                    sb.AppendLine("<div class='" & cls & "'>" & 기간글(x) & " (" & 요일(x.날짜) & ") " & H(x.이름) & "</div>")
                Next
                sb.AppendLine("</div>")
            End If

            ' The band is fixed and not computed from dates; the CSS gives its columns the ratio 5
            ' : 1.2 : 5 : 1.2 for term, vacation, term, vacation.
            sb.AppendLine("<div class='flow-band'>")
            sb.AppendLine("<div class='seg seg1'><b>1학기</b></div>")
            sb.AppendLine("<div class='seg segv'><b>여름방학</b></div>")
            sb.AppendLine("<div class='seg seg2'><b>2학기</b></div>")
            sb.AppendLine("<div class='seg segw'><b>겨울방학</b></div>")
            sb.AppendLine("</div>")

            sb.Append("<div class='flow-ruler'>")
            ' Twelve labels from March to February, placed in the twelve-column flow-ruler grid
            ' under the band.
            For Each m In New Integer() {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
                sb.Append("<span>" & m & "월</span>")
            Next
            sb.AppendLine("</div>")

            ' Every event is listed with the long date form; holidays follow as chips.
            If 행사.Count > 0 Then
                sb.AppendLine("<h2 class='hk-h2 h-e'>■ 학교 행사 — 가정에서 함께 살펴 주세요</h2>")
                sb.AppendLine("<div class='hk-rows'>")
                For Each x In 행사
                    sb.AppendLine("<div class='rw'><div class='rw-d'>" & 기간긴글(x) & "</div><div class='rw-t'>" & H(x.이름) & "</div></div>")
                Next
                sb.AppendLine("</div>")
            End If

            휴일칩(sb, 휴일, "● 쉬는 날 — 학교에 오지 않는 날입니다")
        End Sub

        ''' <summary>
        ''' With no holidays nothing is written, not even the heading, so callers can call this
        ''' unconditionally.
        ''' </summary>
        Private Shared Sub 휴일칩(ByVal sb As StringBuilder, ByVal 휴일 As List(Of 날), ByVal 제목 As String)
            If 휴일.Count = 0 Then Return
            sb.AppendLine("<h2 class='hk-h2 h-h'>" & H(제목) & "</h2>")
            sb.AppendLine("<div class='hk-chips'>")
            For Each x In 휴일
                sb.AppendLine("<div class='chip'><div class='c1'>" & 기간글(x) & "</div><div class='c2'>" & H(x.이름) & "</div></div>")
            Next
            sb.AppendLine("</div>")
        End Sub


        '==============================================================
        '  ③ 표 — 3열(월 | 날짜 | 내용), 한 달=한 덩어리로 세로 합치기
        '==============================================================
        Private Shared Sub 표그리기(ByVal sb As StringBuilder, ByVal 일정 As List(Of 날),
                                    ByVal 행사 As List(Of 날), ByVal 휴일 As List(Of 날))
            범례(sb, 행사.Count > 0, 휴일.Count > 0)
            ' All three categories, sorted by start date so that each month's rows are adjacent
            ' for the grouping below.
            Dim 전부 = 일정.Concat(행사).Concat(휴일).OrderBy(Function(x) x.날짜).ToList()
            ' With no rows, only the legend above is written and the table is omitted.
            If 전부.Count = 0 Then Return
            sb.AppendLine("<div class='hk-tbl'>")
            sb.AppendLine("<div class='th'>월</div><div class='th'>날짜</div><div class='th'>내용</div>")
            Dim i = 0
            ' Consumes the sorted list one run of same-month rows at a time; TakeWhile stops at
            ' the first row of another month.
            While i < 전부.Count
                Dim 이달 = 전부(i).날짜.Month
                Dim 묶음 = 전부.Skip(i).TakeWhile(Function(x) x.날짜.Month = 이달).ToList()
                ' The month cell spans as many grid rows as the run has entries and fills the
                ' first of the three columns; each entry then adds two cells for the date and
                ' content columns.
                sb.AppendLine("<div class='tm' style='grid-row: span " & 묶음.Count & "'>" & 이달 & "월</div>")
                For Each x In 묶음
                    ' Day numbers are shown here; the month comes from the spanning cell, except for an end in another month.
                    Dim 날자 = If(x.날짜.Date = x.끝날.Date, x.날짜.Day & "일 (" & 요일(x.날짜) & ")", x.날짜.Day & "일 ~ " & If(x.끝날.Month <> x.날짜.Month, x.끝날.Month & "월 ", "") & x.끝날.Day & "일")
                    ' Holidays take the last branch and get ●; schedule rows are also written in
                    ' bold.
                    Dim 표식 = If(x.갈래 = 갈래_일정, "<b class='sj'>★</b>", If(x.갈래 = 갈래_행사, "<b class='se'>■</b>", "<b class='sh'>●</b>"))
                    Dim 굵게 = If(x.갈래 = 갈래_일정, " bold", "")
                    sb.AppendLine("<div class='td'>" & 날자 & "</div><div class='td tl" & 굵게 & "'>" & 표식 & " " & H(x.이름) & "</div>")
                Next
                ' Moves past the whole run, so the next pass starts at the first row of the next
                ' month.
                i += 묶음.Count
            End While
            sb.AppendLine("</div>")
        End Sub


        '==============================================================
        '  ④ 카드 — 큰 숫자로 이름을 붙인 카드
        '==============================================================
        Private Shared Sub 카드그리기(ByVal sb As StringBuilder, ByVal 일정 As List(Of 날),
                                      ByVal 행사 As List(Of 날), ByVal 휴일 As List(Of 날))
            '  중요 일정 카드(앞의 6개)
            Dim 모든 = 일정.Concat(행사)
            ' Same ranking as the calendar keys, but six items, which the three-column hk-bigcards
            ' grid shows as two rows.
            Dim 중요 = 모든.OrderBy(Function(x) 중요도(x)).ThenBy(Function(x) x.날짜).Take(6).OrderBy(Function(x) x.날짜).ToList()
            Dim 카드들 As New HashSet(Of String)
            ' The date plus the name identifies what already became a card, so the leftover list
            ' below can leave those items out.
            For Each x In 중요 : 카드들.Add(x.날짜.ToString("yyyyMMdd") & x.이름) : Next
            If 중요.Count > 0 Then
                sb.AppendLine("<h2 class='hk-h2 h-j'>★ 꼭 기억해 주세요</h2>")
                sb.AppendLine("<div class='hk-bigcards'>")
                Dim idx = 0
                For Each x In 중요
                    ' The first and last cards are drawn dark; with one card, index 0 is both.
                    Dim cls = If(idx = 0 OrElse idx = 중요.Count - 1, "bc bc-dark", "bc")
                    sb.AppendLine("<div class='" & cls & "'><div class='b1'>" & 기간글(x) & "</div><div class='b2'>" _
                                  & If(x.날짜.Date = x.끝날.Date, 요일(x.날짜) & "요일", "") & "</div><div class='b3'>" & H(x.이름) & "</div></div>")
                    idx += 1
                Next
                sb.AppendLine("</div>")
            End If
            '  나머지 행사
            Dim 나머지 = (일정.Concat(행사)).Where(Function(x) Not 카드들.Contains(x.날짜.ToString("yyyyMMdd") & x.이름)).OrderBy(Function(x) x.날짜).ToList()
            ' The remaining schedule and event days that were not turned into cards, in date
            ' order, shown with the long date form.
            If 나머지.Count > 0 Then
                sb.AppendLine("<h2 class='hk-h2 h-e'>■ 그 밖의 학교 행사</h2>")
                sb.AppendLine("<div class='hk-rows'>")
                For Each x In 나머지
                    sb.AppendLine("<div class='rw'><div class='rw-d'>" & 기간긴글(x) & "</div><div class='rw-t'>" & H(x.이름) & "</div></div>")
                Next
                sb.AppendLine("</div>")
            End If
            휴일칩(sb, 휴일, "● 학교에 오지 않는 날")
        End Sub


        '==============================================================
        '  ⑤ 가정통신문 — 학교 머리말·인사말·표·유의사항·학교장 직인·보호자 확인란
        '==============================================================
        Private Shared Sub 통신문그리기(ByVal sb As StringBuilder, ByVal 일정 As List(Of 날),
                                        ByVal 행사 As List(Of 날), ByVal 휴일 As List(Of 날),
                                        ByVal 학교 As String, ByVal 보호자칸 As Boolean)
            ' Holidays are kept out of this table and shown as chips right after it.
            Dim 전부 = 일정.Concat(행사).OrderBy(Function(x) x.날짜).ToList()
            If 전부.Count > 0 Then
                sb.AppendLine("<h2 class='hk-h2 h-e'>■ 주요 학사일정</h2>")
                sb.AppendLine("<div class='hk-tbl2'>")
                sb.AppendLine("<div class='th'>날짜</div><div class='th'>내용</div>")
                For Each x In 전부
                    ' Schedule rows are bold, which the CSS colours blue in hk-tbl2.
                    Dim 굵게 = If(x.갈래 = 갈래_일정, " bold", "")
                    sb.AppendLine("<div class='td'>" & 기간긴글(x) & "</div><div class='td tl" & 굵게 & "'>" & H(x.이름) & "</div>")
                Next
                sb.AppendLine("</div>")
            End If
            휴일칩(sb, 휴일, "● 학교에 오지 않는 날 (공휴일 · 재량휴업일)")

            ' Fixed notes written whatever the data contains.
            sb.AppendLine("<ul class='hk-notes'>")
            sb.AppendLine("<li>학사일정은 학교 사정에 따라 바뀔 수 있으며, 바뀔 때에는 다시 안내해 드립니다.</li>")
            sb.AppendLine("<li>재량휴업일에는 학교 급식이 없으니 가정에서 미리 준비해 주시기 바랍니다.</li>")
            sb.AppendLine("<li>공개수업일에는 많은 참여를 부탁드립니다.</li>")
            sb.AppendLine("</ul>")

            '  학교장 직인 — 이름 뒤에 "장"을 붙인다
            sb.AppendLine("<div class='hk-sign'>" & H(학교) & "장</div>")

            '  보호자 확인란(통신문 맨 아래) — 선택
            If 보호자칸 Then
                ' The blank lines for writing come from the empty i elements, which the CSS
                ' renders as 110px-wide underlines.
                sb.AppendLine("<div class='hk-confirm'><div class='cf-t'>■ 보호자 확인란 (담임 선생님께 보내 주세요)</div>" _
                    & "<div class='cf-r'><span>학년 · 반 :<i></i></span><span>학생 이름 :<i></i></span><span>보호자 성명 :<i></i>(서명)</span></div></div>")
            End If
        End Sub


        '==============================================================
        '  공용 CSS
        '==============================================================
        Public Shared Function Css() As String
            ' A single stylesheet covers all five layouts, so one copy serves a page that mixes
            ' them. Several grids match the counts used by the renderers: five key columns, four
            ' pins, twelve ruler months, three card columns and seven weekday columns. The string
            ' starts with a line feed and ends with an empty string.
            Return _
        vbLf &
        ".hk{padding:10px 0 22px}" & vbLf &
        ".hk > .hk-card{max-width:900px;margin:0 auto;padding:26px 30px 20px;background:#fff;" & vbLf &
        "  border:1px solid #D7DFE8;border-radius:14px;box-sizing:border-box}" & vbLf &
        ".hk-title{margin:0 0 4px;font-size:28px;font-weight:800;color:#1F2A3A;letter-spacing:-.5px}" & vbLf &
        ".hk-title.ctr{text-align:center}" & vbLf &
        ".hk-sub{margin:0 0 6px;font-size:13.5px;color:#7A8794}" & vbLf &
        ".hk-sub.ctr{text-align:center}" & vbLf &
        ".hk-card > .hk-title.ctr + .hk-sub.ctr{border-bottom:3px solid #22406E;padding-bottom:14px;margin-bottom:16px}" & vbLf &
        ".hk-foot{margin:18px 0 0;padding-top:12px;border-top:1px dashed #D7DFE8;" & vbLf &
        "  text-align:center;font-size:12px;color:#8B98A6}" & vbLf &
        ".hk-leg{text-align:center;margin:0 0 14px;font-size:12.5px}" & vbLf &
        ".hk-leg .lg{margin:0 10px;font-weight:700}" & vbLf &
        ".hk-leg .lg-j{color:#1F2A3A}" & vbLf &
        ".hk-leg .lg-h{color:#C0392B}" & vbLf &
        ".hk-leg .lg-e{color:#22578F}" & vbLf &
        ".hk-h2{margin:20px 0 10px;font-size:16px;font-weight:800;color:#1F2A3A;" & vbLf &
        "  border-left:5px solid #22406E;padding-left:9px}" & vbLf &
        ".hk-h2.h-h{border-left-color:#C0392B}" & vbLf &
        ".hk-h2.h-e{border-left-color:#22578F}" & vbLf &
        ".hk-h2.h-j{border-left-color:#22406E}" & vbLf &
        vbLf &
        "/* 줄 목록 */" & vbLf &
        ".hk-rows{display:grid;grid-template-columns:1fr;gap:2px}" & vbLf &
        ".hk-rows .rw{display:grid;grid-template-columns:160px 1fr;background:#F5F8FB}" & vbLf &
        ".hk-rows .rw:nth-child(even){background:#FAFCFD}" & vbLf &
        ".hk-rows .rw-d{padding:9px 12px;font-size:13.5px;font-weight:700;color:#2B3A52;" & vbLf &
        "  background:#EAF0F6;white-space:nowrap}" & vbLf &
        ".hk-rows .rw-t{padding:9px 14px;font-size:13.5px;color:#33414F}" & vbLf &
        vbLf &
        "/* 쉬는 날 칩 */" & vbLf &
        ".hk-chips{display:grid;grid-template-columns:repeat(4,1fr);gap:8px}" & vbLf &
        ".hk-chips .chip{background:#FDECEC;border:1px solid #F5D2D2;border-radius:9px;" & vbLf &
        "  padding:9px 6px;text-align:center}" & vbLf &
        ".hk-chips .chip .c1{font-size:13.5px;font-weight:800;color:#B03A2E}" & vbLf &
        ".hk-chips .chip .c2{margin-top:2px;font-size:11.5px;color:#A2544C}" & vbLf &
        vbLf &
        "/* ① 달력 */" & vbLf &
        ".hk-months{display:grid;grid-template-columns:repeat(3,1fr);gap:12px}" & vbLf &
        ".hk-months .mon{border:1px solid #E1E8EF;border-radius:10px;padding:8px 8px 10px}" & vbLf &
        ".hk-months .mon-t{text-align:center;font-size:14px;font-weight:800;color:#1F2A3A;margin-bottom:6px}" & vbLf &
        ".hk-months .mon-g{display:grid;grid-template-columns:repeat(7,1fr);gap:2px}" & vbLf &
        ".hk-months .wd{text-align:center;font-size:10.5px;font-weight:700;color:#5A6B80;padding:2px 0}" & vbLf &
        ".hk-months .wd0{color:#C0392B}" & vbLf &
        ".hk-months .wd6{color:#22578F}" & vbLf &
        ".hk-months .dy{text-align:center;font-size:11px;color:#33414F;padding:4px 0;border-radius:6px}" & vbLf &
        ".hk-months .dy.d0{color:#C0392B}" & vbLf &
        ".hk-months .dy.d6{color:#22578F}" & vbLf &
        ".hk-months .dy.m-h{background:#FBDCDC;color:#B03A2E;font-weight:800}" & vbLf &
        ".hk-months .dy.m-e{background:#DCE8F6;color:#22578F;font-weight:800}" & vbLf &
        ".hk-months .dy.m-j{background:#22406E;color:#fff;font-weight:800}" & vbLf &
        ".hk-keys{display:grid;grid-template-columns:repeat(5,1fr);gap:8px;margin-top:16px;" & vbLf &
        "  padding-top:14px;border-top:1px dashed #D7DFE8}" & vbLf &
        ".hk-keys .key{background:#F1F6FB;border:1px solid #DCE6F0;border-radius:9px;padding:9px 4px;text-align:center}" & vbLf &
        ".hk-keys .key .k1{font-size:14px;font-weight:800;color:#22406E}" & vbLf &
        ".hk-keys .key .k2{margin-top:2px;font-size:11px;color:#4A5B6B}" & vbLf &
        vbLf &
        "/* ② 흐름 띠 */" & vbLf &
        ".flow-pins{display:grid;grid-template-columns:repeat(4,1fr);gap:8px;margin-bottom:8px}" & vbLf &
        ".flow-pins .pin{background:#22406E;color:#fff;border-radius:7px;padding:7px 8px;" & vbLf &
        "  font-size:12.5px;font-weight:700;text-align:center}" & vbLf &
        ".flow-pins .pin-r{background:#B03A2E}" & vbLf &
        ".flow-band{display:grid;grid-template-columns:5fr 1.2fr 5fr 1.2fr;gap:0;border-radius:8px;overflow:hidden}" & vbLf &
        ".flow-band .seg{padding:18px 6px;text-align:center;font-size:15px}" & vbLf &
        ".flow-band .seg1{background:#1F4E79;color:#fff}" & vbLf &
        ".flow-band .seg2{background:#2E76B4;color:#fff}" & vbLf &
        ".flow-band .segv,.flow-band .segw{background:#FBEAEA;color:#B03A2E}" & vbLf &
        ".flow-ruler{display:grid;grid-template-columns:repeat(12,1fr);margin:6px 0 4px;" & vbLf &
        "  border-top:1px solid #E1E8EF;padding-top:5px}" & vbLf &
        ".flow-ruler span{text-align:center;font-size:10.5px;color:#95A2B0}" & vbLf &
        vbLf &
        "/* ③ 표 */" & vbLf &
        ".hk-tbl{display:grid;grid-template-columns:96px 190px 1fr;border:1px solid #C9D5E1}" & vbLf &
        ".hk-tbl .th{background:#22406E;color:#fff;font-size:13px;font-weight:800;" & vbLf &
        "  padding:10px 6px;text-align:center}" & vbLf &
        ".hk-tbl .tm{display:flex;align-items:center;justify-content:center;background:#EDF3F9;" & vbLf &
        "  font-size:14px;font-weight:800;color:#22406E;border-top:1px solid #DCE4EC}" & vbLf &
        ".hk-tbl .td{padding:9px 10px;font-size:13px;color:#33414F;text-align:center;" & vbLf &
        "  border-top:1px solid #E7EDF3}" & vbLf &
        ".hk-tbl .td.tl{text-align:left}" & vbLf &
        ".hk-tbl .td.bold{font-weight:800;color:#1F2A3A}" & vbLf &
        ".hk-tbl .sj{color:#22406E}" & vbLf &
        ".hk-tbl .se{color:#22578F}" & vbLf &
        ".hk-tbl .sh{color:#C0392B}" & vbLf &
        vbLf &
        "/* ④ 카드 */" & vbLf &
        ".hk-bigcards{display:grid;grid-template-columns:repeat(3,1fr);gap:10px}" & vbLf &
        ".hk-bigcards .bc{border:1px solid #DCE6F0;background:#F5F9FC;border-radius:10px;" & vbLf &
        "  padding:14px 8px;text-align:center}" & vbLf &
        ".hk-bigcards .bc-dark{background:#22406E;border-color:#22406E}" & vbLf &
        ".hk-bigcards .bc .b1{font-size:22px;font-weight:800;color:#22406E}" & vbLf &
        ".hk-bigcards .bc .b2{font-size:11.5px;color:#7A8794;margin-top:1px}" & vbLf &
        ".hk-bigcards .bc .b3{margin-top:7px;font-size:15px;font-weight:800;color:#1F2A3A}" & vbLf &
        ".hk-bigcards .bc-dark .b1,.hk-bigcards .bc-dark .b3{color:#fff}" & vbLf &
        ".hk-bigcards .bc-dark .b2{color:#C7D6E6}" & vbLf &
        vbLf &
        "/* ⑤ 가정통신문 */" & vbLf &
        ".hk-letterhead{display:flex;justify-content:space-between;align-items:flex-end;" & vbLf &
        "  border-bottom:2px solid #22406E;padding-bottom:8px;margin-bottom:18px}" & vbLf &
        ".hk-letterhead .sch{font-size:19px;font-weight:800;color:#1F2A3A}" & vbLf &
        ".hk-letterhead .no{font-size:11.5px;color:#8B98A6;text-align:right;line-height:1.5}" & vbLf &
        ".greet{background:#F3F8FC;border:1px solid #DDE8F1;border-radius:9px;" & vbLf &
        "  padding:14px 16px;font-size:13.5px;line-height:1.75;color:#33414F;margin-bottom:6px}" & vbLf &
        ".hk-tbl2{display:grid;grid-template-columns:200px 1fr;border:1px solid #C9D5E1}" & vbLf &
        ".hk-tbl2 .th{background:#22406E;color:#fff;font-size:13px;font-weight:800;padding:10px 6px;text-align:center}" & vbLf &
        ".hk-tbl2 .td{padding:9px 12px;font-size:13.5px;color:#33414F;text-align:center;border-top:1px solid #E7EDF3}" & vbLf &
        ".hk-tbl2 .td.tl{text-align:left}" & vbLf &
        ".hk-tbl2 .td.bold{font-weight:800;color:#22578F}" & vbLf &
        ".hk-notes{margin:14px 0 0;padding-left:20px;font-size:13px;color:#33414F;line-height:2}" & vbLf &
        ".hk-sign{margin:18px 0 6px;text-align:center;font-size:18px;font-weight:800;" & vbLf &
        "  letter-spacing:8px;color:#1F2A3A}" & vbLf &
        ".hk-confirm{border:2px solid #22406E;border-radius:9px;padding:12px 16px;margin-top:12px}" & vbLf &
        ".hk-confirm .cf-t{font-size:13.5px;font-weight:800;color:#1F2A3A;margin-bottom:10px}" & vbLf &
        ".hk-confirm .cf-r{display:grid;grid-template-columns:repeat(3,1fr);gap:10px;font-size:12.5px;color:#4A5B6B}" & vbLf &
        ".hk-confirm .cf-r i{display:inline-block;width:110px;border-bottom:1px solid #8B98A6;margin:0 6px}" & vbLf &
        ""
        End Function


        '==============================================================
        '  인쇄용 페이지 — 장마다 한 장
        '==============================================================
        Public Shared Function BuildPage(ByVal 장들 As List(Of String), ByVal 문서제목 As String) As String
            ' Wraps already-built fragments into one complete HTML document with the stylesheet
            ' inlined once.
            Dim sb As New StringBuilder()
            sb.AppendLine("<!doctype html><html lang='ko'><head><meta charset='utf-8'>")
            ' The document title is escaped like any text, while the fragments added below are
            ' inserted as they are.
            sb.AppendLine("<title>" & H(문서제목) & "</title>")
            sb.AppendLine("<style>")
            sb.AppendLine("*{box-sizing:border-box}")
            sb.AppendLine("body{margin:0;font-family:'맑은 고딕','Malgun Gothic',sans-serif;background:#EEF2F7}")
            ' When printing, the grey background turns white and each .hk block written by Build
            ' ends with a page break, so each notice starts on a new sheet.
            sb.AppendLine("@media print{body{background:#fff} .hk{page-break-after:always}}")
            sb.AppendLine(Css())
            sb.AppendLine("</style></head><body>")
            ' Fragments appear in list order; an empty list still gives a valid document with an
            ' empty body.
            For Each p In 장들
                sb.AppendLine(p)
            Next
            sb.AppendLine("</body></html>")
            Return sb.ToString()
        End Function


    End Class
End Namespace
