' Builds a school-year calendar notice for parents as tables, bulleted paragraphs and coloured
' cells, appended to an Hwpx문서 in one of five layouts. Append is the only public entry point: it
' normalises the layout name, uses HaksaNoticeHtml to group the items into schedule, event and
' holiday lists, writes a heading, hands off to one layout routine and closes with a footer line.
' Every routine only appends to 문서.블록들, so the order of calls is the order in the document. P, 등분
' and 비율분 are the shared helpers for paragraphs and column widths.
Namespace Modules.Output
''' <summary>학사일정 가정통신문의 편집 양식 5종을 Hwpx문서(표·글머리·셀색)로 만든다.</summary>
Public NotInheritable Class HaksaNoticeDoc

#Region "디자인 참고값"
    ''' <summary>
    ''' Total width that 등분 and 비율분 divide into columns; every width array they return adds up to
    ''' exactly this value.
    ''' </summary>
    Private Const 본문폭 As Integer = 42520
    Private Const 남색 As String = "#22406E"
    Private Const 진글 As String = "#1F2A3A"
    Private Const 본글 As String = "#33414F"
    Private Const 파랑 As String = "#22578F"
    Private Const 빨강 As String = "#C0392B"
    Private Const 진빨강 As String = "#B03A2E"
    Private Const 회색 As String = "#7A8794"
    Private Const 연회색 As String = "#8B98A6"
    Private Const 연선 As String = "#E7EDF3"
#End Region

    ''' <summary>
    ''' Private constructor: every member is Shared, so the class is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

#Region "문단·배열 그릇"

    ''' <summary>
    ''' Shortcut for a body paragraph: text, size in points, bold flag, hex colour and alignment
    ''' keyword.
    ''' </summary>
    Private Shared Function P(t As String, s As Single, b As Boolean,
                              c As String, a As String) As Hwpx문단
        Return New Hwpx문단 With {.Text = t, .SizePt = s, .Bold = b, .Color = c, .Align = a}
    End Function

    ''' <summary>
    ''' Splits 본문폭 into n integer widths and gives the remainder to the first columns, one unit
    ''' each, so the sum is exact. For n = 7, 42520 \ 7 = 6074 and 42520 - 6074 * 7 = 2, so the
    ''' first two columns get 6075 and the other five get 6074. Callers pass n of at least 1.
    ''' </summary>
    Private Shared Function 등분(n As Integer) As Integer()
        Dim r(n - 1) As Integer
        Dim w As Integer = 본문폭 \ n
        Dim m As Integer = 본문폭 - w * n
        For i As Integer = 0 To n - 1
            r(i) = w + If(i < m, 1, 0)
        Next
        Return r
    End Function

    ''' <summary>
    ''' Proportional widths: every column but the last is rounded with CInt, and the last takes
    ''' whatever is left, so rounding never changes the total. For (2.6, 1.4) the total is 4, the
    ''' first width is 42520 * 2.6 / 4 = 27638, and the last is 42520 - 27638 = 14882.
    ''' </summary>
    Private Shared Function 비율분(ParamArray r() As Double) As Integer()
        Dim total As Double = r.Sum()
        Dim w(r.Length - 1) As Integer
        Dim acc As Integer = 0
        For i As Integer = 0 To r.Length - 2
            w(i) = CInt(본문폭 * r(i) / total)
            acc += w(i)
        Next
        w(r.Length - 1) = 본문폭 - acc
        Return w
    End Function
#End Region

#Region "본체"

    ''' <summary>학사일정 본문을 문서 끝에 덧붙인다.</summary>
    Public Shared Sub Append(문서 As Hwpx문서,
                             항목들 As List(Of HaksaNoticeHtml.항목),
                             디자인 As String, 학교 As String, 학년도 As String,
                             시작연도 As Integer, 쉬는날넣나 As Boolean,
                             행사넣나 As Boolean, 보호자칸 As Boolean)
        ' A Nothing layout name becomes "letter". The name is trimmed and lower-cased, and any
        ' value other than the four editorial names falls back to the letter layout.
        Dim d As String = (If(디자인, "letter")).Trim().ToLowerInvariant()
        If d <> "cal" AndAlso d <> "flow" AndAlso d <> "table" AndAlso d <> "card" Then
            d = "letter"
        End If

        ' Schedule items are always grouped. Events and holidays become empty lists when their
        ' flag is off, so each layout sees Count = 0 and leaves out those sections and legend
        ' entries.
        Dim 일정들 = HaksaNoticeHtml.날짜묶기(항목들, HaksaNoticeHtml.갈래_일정)
        Dim 행사들 = If(행사넣나, HaksaNoticeHtml.날짜묶기(항목들, HaksaNoticeHtml.갈래_행사),
                               New List(Of HaksaNoticeHtml.날))
        ' Holidays are grouped by date and then passed through 이어묶기. Each result carries a 날짜 to
        ' 끝날 span, which the calendar expands day by day.
        Dim 휴일들 = If(쉬는날넣나, HaksaNoticeHtml.이어묶기(HaksaNoticeHtml.날짜묶기(항목들, HaksaNoticeHtml.갈래_휴일)),
                                 New List(Of HaksaNoticeHtml.날))

        ' A tiny page-break paragraph is added only when the document already has content. A
        ' notice written into an empty document therefore starts on the first page with no blank
        ' page before it.
        If 문서.블록들.Count > 0 Then 문서.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 2, .PageBreak = True})

        ' 머리말 — 디자인에 따라 구성이 조금씩 다르다.
        If d = "letter" Then
            ' 가정통신문: 기관명 띠 + 제목 + 안내문.
            Dim 머리표 As New Hwpx표 With {.열폭 = 비율분(2.6, 1.4), .바깥테두리색 = 남색}
            ' The header band is one row of two borderless cells: the school name on the left, and
            ' on the right a cell with two small stacked grey lines.
            Dim 해더줄 As New Hwpx표줄
            해더줄.칸들.Add(New Hwpx표칸(학교, 14, True, 진글) With {.가로정렬 = "LEFT", .테두리없음 = True})
            Dim 오른칸 As New Hwpx표칸 With {.가로정렬 = "RIGHT", .테두리없음 = True}
            오른칸.줄들.Add(New Hwpx칸줄 With {.Text = "가정통신문", .SizePt = 8.5F, .Color = 연회색})
            오른칸.줄들.Add(New Hwpx칸줄 With {.Text = 학년도 & "학년도", .SizePt = 8.5F, .Color = 연회색})
            해더줄.칸들.Add(오른칸)
            머리표.줄들.Add(해더줄)
            문서.블록들.Add(머리표)
            문서.블록들.Add(P(학년도 & "학년도 학사일정 안내", 19, True, 진글, "CENTER"))
            문서.블록들.Add(P("가정에서 한 해의 일정을 함께 살펴 주시기 바랍니다.", 10, False, 회색, "CENTER"))
            문서.블록들.Add(P("학부모님께", 10.5F, False, 본글, "LEFT"))
            문서.블록들.Add(P("늘 학교 교육활동에 관심과 사랑을 보내 주셔서 깊이 감사드립니다. " &
                              학년도 & "학년도 주요 학사일정을 아래와 같이 안내해 드리오니, 가정에서" &
                              " 미리 살펴보시고 자녀의 학교생활에 도움이 되도록 지도해 주시기 바랍니다.",
                              10.5F, False, 본글, "LEFT"))
        Else
            ' 편집본 계열: 제목·부제만.
            문서.블록들.Add(P(학년도 & "학년도 학사일정 안내", 20, True, 진글, "CENTER"))
            문서.블록들.Add(P(학교 &
                              (If(d = "flow", " · 한 해의 흐름", "")),
                              10, False, 회색, "CENTER"))
        End If

        ' 디자인별 본체.
        Select Case d
            ' Only the calendar needs 시작연도, to place months in the right year. Only the letter
            ' layout takes the school name and the guardian-slip flag.
            Case "cal" : 달력그리기(문서, 일정들, 행사들, 휴일들, 시작연도)
            Case "flow" : 흐름띠그리기(문서, 일정들, 행사들, 휴일들)
            Case "table" : 표그리기(문서, 일정들, 행사들, 휴일들)
            Case "card" : 카드그리기(문서, 일정들, 행사들, 휴일들)
            Case Else : 통신문그리기(문서, 일정들, 행사들, 휴일들, 학교, 보호자칸)
        End Select

        문서.블록들.Add(P("자세한 내용은 학교 알림장·홈페이지를 확인해 주세요.",
                         9, False, 연회색, "CENTER"))
    End Sub

    ''' <summary>범례(★ 주요 학사일정 · ● 쉬는 날 · ■ 학교 행사)를 넣는다.</summary>
    Private Shared Sub 범례넣기(문서 As Hwpx문서, 행사있나 As Boolean, 휴일있나 As Boolean)
        ' The legend is always three equal cells. A missing holiday or event entry keeps its cell
        ' with empty text, so each symbol stays in a fixed column.
        Dim 범례표 As New Hwpx표 With {.열폭 = 등분(3), .바깥테두리색 = "#FFFFFF"}
        Dim 범례줄 As New Hwpx표줄
        범례줄.칸들.Add(New Hwpx표칸("★ 주요 학사일정", 10, True, 진글) With {.테두리없음 = True})
        범례줄.칸들.Add(New Hwpx표칸(If(휴일있나, "● 쉬는 날", ""), 10, True, 빨강) With {.테두리없음 = True})
        범례줄.칸들.Add(New Hwpx표칸(If(행사있나, "■ 학교 행사", ""), 10, True, 파랑) With {.테두리없음 = True})
        범례표.줄들.Add(범례줄)
        문서.블록들.Add(범례표)
    End Sub

    ''' <summary>쉬는 날 칩(날짜·이름) 묶음을 넣는다.</summary>
    Private Shared Sub 휴일칩넣기(문서 As Hwpx문서, 휴일 As List(Of HaksaNoticeHtml.날), 제목 As String)
        ' With no holidays nothing is written, not even the heading.
        If 휴일.Count = 0 Then Return
        문서.블록들.Add(P(제목, 12, True, 빨강, "LEFT"))
        Dim 표 As New Hwpx표 With {.열폭 = 등분(4), .바깥테두리색 = "#F5D2D2"}
        ' Holidays are laid out four chips per row. With 6 holidays the loop runs for i = 0 and i
        ' = 4, and the second row holds 2 chips plus 2 borderless filler cells, so every row has
        ' the four cells that 등분(4) expects.
        For i = 0 To 휴일.Count - 1 Step 4
            Dim 줄 As New Hwpx표줄
            For k = 0 To 3
                If i + k < 휴일.Count Then
                    Dim x = 휴일(i + k)
                    Dim 칸 As New Hwpx표칸 With {.배경 = "#FDECEC", .테두리색 = "#F5D2D2"}
                    칸.줄들.Add(New Hwpx칸줄 With {.Text = HaksaNoticeHtml.기간글(x),
                                                   .SizePt = 10, .Bold = True, .Color = 진빨강})
                    칸.줄들.Add(New Hwpx칸줄 With {.Text = x.이름, .SizePt = 8.5F, .Color = "#A2544C"})
                    줄.칸들.Add(칸)
                Else
                    줄.칸들.Add(New Hwpx표칸 With {.테두리없음 = True})
                End If
            Next
            표.줄들.Add(줄)
        Next
        문서.블록들.Add(표)
    End Sub
#End Region

#Region "달력"

    ''' <summary>
    ''' Draws twelve month grids, from March of 시작연도 through February of the next year, then a strip
    ''' of up to five key dates.
    ''' </summary>
    Private Shared Sub 달력그리기(문서 As Hwpx문서, 일정 As List(Of HaksaNoticeHtml.날),
                               행사 As List(Of HaksaNoticeHtml.날), 휴일 As List(Of HaksaNoticeHtml.날),
                               시작연도 As Integer)
        범례넣기(문서, 행사.Count > 0, 휴일.Count > 0)

        ' 날짜별 표시 글감
        Dim 날표시 As New Dictionary(Of Date, String)
        ' The first mark for a date wins. Schedule items are marked before events, and events
        ' before holidays, so a day that is both a schedule item and a holiday takes the schedule
        ' colour. Keys are reduced to .Date so times of day don't split entries.
        Dim 겉그릇표시 = Sub(dd As Date, g As String)
                            If Not 날표시.ContainsKey(dd.Date) Then 날표시(dd.Date) = g
                        End Sub
        For Each x In 일정 : 겉그릇표시.Invoke(x.날짜, "j") : Next
        For Each x In 행사 : 겉그릇표시.Invoke(x.날짜, "e") : Next
        For Each x In 휴일
            Dim d As Date = x.날짜.Date
            ' Each holiday is expanded into every day from 날짜 to 끝날, both ends included. If 끝날
            ' falls before 날짜, no day is marked.
            Do While d <= x.끝날.Date
                겉그릇표시.Invoke(d, "h")
                d = d.AddDays(1)
            Loop
        Next

        ' Index order matches the DayOfWeek numbering, where Sunday is 0, so 요 lines up with the
        ' leading blank cells below.
        Dim 요일이름() As String = {"일", "월", "화", "수", "목", "금", "토"}
        For 달 = 0 To 11
            ' 달 0 to 9 map to months 3 to 12 of 시작연도. For 달 = 10 and 11 the month comes out as 13
            ' or 14, and the next line turns it into 1 or 2 of the following year. For example, 달
            ' = 10 gives month 13, corrected to January of 시작연도 + 1.
            Dim 년 As Integer = 시작연도 + (If(달 <= 9, 0, 1))
            Dim 월 As Integer = 3 + 달
            If 월 > 12 Then 월 -= 12 : 년 = 시작연도 + 1
            Dim 첫날 As New Date(년, 월, 1)
            Dim 달끝 As Integer = Date.DaysInMonth(년, 월)
            ' Seven equal columns. The title row spans all seven, and only months that fall in the
            ' following year get that year in parentheses after the month name.
            Dim 달표 As New Hwpx표 With {.열폭 = 등분(7), .바깥테두리색 = "#DCE4EC"}
            ' 달 머리줄
            Dim 머리 As New Hwpx표줄 With {.높이 = 700}
            머리.칸들.Add(New Hwpx표칸(월 & "월" & (If(년 <> 시작연도, " (" & 년 & ")", "")),
                                       11, True, 남색) With {.ColSpan = 7, .배경 = "#F1F5FA", .테두리색 = 연선})
            달표.줄들.Add(머리)
            ' 요일 머리
            Dim 요일줄 As New Hwpx표줄
            For 요 = 0 To 6
                Dim 요색 As String = If(요 = 0, 빨강, If(요 = 6, 파랑, "#5A6B80"))
                요일줄.칸들.Add(New Hwpx표칸(요일이름(요), 8.5F, True, 요색) With {.배경 = "#F7FAFC", .테두리색 = 연선})
            Next
            달표.줄들.Add(요일줄)
            ' 날 칸 — 달 시작 요일까지 빈칸 채우고 1일부터 채운다.
            Dim 칸들 As New List(Of Hwpx표칸)
            ' The number of leading blank cells equals the weekday number of the 1st: none when
            ' the month starts on Sunday, three when it starts on Wednesday.
            For k = 1 To CInt(첫날.DayOfWeek)
                칸들.Add(New Hwpx표칸 With {.테두리색 = 연선})
            Next
            For dd = 1 To 달끝
                Dim 날짜 As New Date(년, 월, dd)
                Dim 칸 As New Hwpx표칸 With {.테두리색 = 연선}
                ' Weekend colouring is the default. A marked day overrides both the background and
                ' the text colour, and its number is made bold.
                Dim 글색 As String = If(날짜.DayOfWeek = DayOfWeek.Sunday, 빨강,
                                       If(날짜.DayOfWeek = DayOfWeek.Saturday, 파랑, 본글))
                Dim 굵게 As Boolean = False
                If 날표시.ContainsKey(날짜.Date) Then
                    굵게 = True
                    Select Case 날표시(날짜.Date)
                        Case "j"
                            칸.배경 = 남색 : 글색 = "#FFFFFF"
                        Case "e"
                            칸.배경 = "#DCE8F6" : 글색 = 파랑
                        Case "h"
                            칸.배경 = "#FBDCDC" : 글색 = 진빨강
                    End Select
                End If
                칸.줄들.Add(New Hwpx칸줄 With {.Text = dd.ToString(), .SizePt = 9, .Bold = 굵게, .Color = 글색})
                칸들.Add(칸)
            Next
            ' 달 마지막 행을 7칸으로 채운다.
            While 칸들.Count Mod 7 <> 0
                칸들.Add(New Hwpx표칸 With {.테두리색 = 연선})
            End While
            ' The cells have already been padded to a multiple of 7, so i + k never goes past the
            ' end. For example, 3 blanks plus 31 days is 34 cells, padded to 35, which makes five
            ' week rows. Each month is followed by a small spacer paragraph.
            For i = 0 To 칸들.Count - 1 Step 7
                Dim 줄 As New Hwpx표줄
                For k = 0 To 6
                    줄.칸들.Add(칸들(i + k))
                Next
                달표.줄들.Add(줄)
            Next
            문서.블록들.Add(달표)
            문서.블록들.Add(P("", 3, False, 본글, "LEFT"))
        Next

        ' 꼭 기억할 날 — 중요도 순으로 다섯 개
        Dim 중요들 As List(Of HaksaNoticeHtml.날) = (From x In 일정.Concat(행사)
                                               Order By HaksaNoticeHtml.중요도(x), x.날짜 Take 5 Order By x.날짜).ToList
        ' The key dates come from schedule items and events only. They are sorted by ascending 중요도
        ' and then by date, the first five are taken, and those five are put back in date order.
        ' The strip is left out when neither list has items.
        If 중요들.Count > 0 Then
            문서.블록들.Add(P("★ 꼭 기억할 날", 12, True, 남색, "LEFT"))
            ' One column per key date (1 to 5), so they fit on a single row.
            Dim 중표 As New Hwpx표 With {.열폭 = 등분(중요들.Count), .바깥테두리색 = "#DCE6F0"}
            Dim 중줄 As New Hwpx표줄
            For Each x In 중요들
                Dim k As New Hwpx표칸 With {.배경 = "#F1F6FB", .테두리색 = "#DCE6F0"}
                k.줄들.Add(New Hwpx칸줄 With {.Text = HaksaNoticeHtml.기간글(x), .SizePt = 11, .Bold = True, .Color = 남색})
                k.줄들.Add(New Hwpx칸줄 With {.Text = x.이름, .SizePt = 8.5F, .Color = "#4A5B6B"})
                중줄.칸들.Add(k)
            Next
            중표.줄들.Add(중줄)
            문서.블록들.Add(중표)
        End If

    End Sub
#End Region

#Region "핵심 — 한 줄 흐름 띠"

    Private Shared Sub 흐름띠그리기(문서 As Hwpx문서, 일정 As List(Of HaksaNoticeHtml.날),
                               행사 As List(Of HaksaNoticeHtml.날), 휴일 As List(Of HaksaNoticeHtml.날))
        ' 방학 칩
        Dim 방학 As List(Of HaksaNoticeHtml.날) = (From x In 일정 Where HaksaNoticeHtml.중요도(x) = 0
                                             Order By x.날짜 Take 4).ToList
        ' The top chips are schedule items whose 중요도 is 0, taking the four earliest by date. A
        ' chip turns dark red when its name contains "방학", otherwise it is navy.
        If 방학.Count > 0 Then
            Dim 방학표 As New Hwpx표 With {.열폭 = 등분(방학.Count), .바깥테두리색 = 남색}
            Dim 방줄 As New Hwpx표줄 With {.높이 = 700}
            For Each x In 방학
                Dim 색 As String = If(x.이름.Contains("방학"), 진빨강, 남색)
                방줄.칸들.Add(New Hwpx표칸(HaksaNoticeHtml.기간글(x) & " (" & HaksaNoticeHtml.요일(x.날짜) & ") " & x.이름,
                                           9.5, True, "#FFFFFF") With {.배경 = 색, .테두리색 = 색})
            Next
            방학표.줄들.Add(방줄)
            문서.블록들.Add(방학표)
            문서.블록들.Add(P("", 2, False, 본글, "LEFT"))
        End If

        ' 학기 머리띠 + 월 눈금
        Dim 띠 As New Hwpx표 With {.열폭 = 비율분(5, 1.2, 5, 1.2), .바깥테두리색 = "#1F4E79"}
        ' The semester strip is fixed: four labelled bands in the ratio 5 : 1.2 : 5 : 1.2. It does
        ' not depend on the items.
        Dim 눈금 As New Hwpx표줄 With {.높이 = 1100}
        눈금.칸들.Add(New Hwpx표칸("1학기", 13, True, "#FFFFFF") With {.배경 = "#1F4E79", .테두리색 = "#1F4E79"})
        눈금.칸들.Add(New Hwpx표칸("여름방학", 10, True, 진빨강) With {.배경 = "#FBEAEA", .테두리색 = "#1F4E79"})
        눈금.칸들.Add(New Hwpx표칸("2학기", 13, True, "#FFFFFF") With {.배경 = "#2E76B4", .테두리색 = "#1F4E79"})
        눈금.칸들.Add(New Hwpx표칸("겨울방학", 10, True, 진빨강) With {.배경 = "#FBEAEA", .테두리색 = "#1F4E79"})
        띠.줄들.Add(눈금)
        문서.블록들.Add(띠)
        ' Twelve equal month labels follow in school-year order starting from March. They are
        ' separate from the strip's proportional bands.
        Dim 월표 As New Hwpx표 With {.열폭 = 등분(12), .바깥테두리색 = "#FFFFFF"}
        Dim 월줄 As New Hwpx표줄
        For Each 달 In New Integer() {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
            월줄.칸들.Add(New Hwpx표칸(달 & "월", 7.5, False, "#95A2B0") With {.테두리없음 = True})
        Next
        월표.줄들.Add(월줄)
        문서.블록들.Add(월표)

        ' 학교 행사 포인트
        If 행사.Count > 0 Then
            문서.블록들.Add(P("■ 학교 행사 — 가정에서 함께 살펴 주세요", 12, True, 파랑, "LEFT"))
            ' Each event row has a 1 : 3 width split, which works out to 10630 and 31890, with the
            ' long period text on the left and the name on the right.
            Dim 행표 As New Hwpx표 With {.열폭 = 비율분(1, 3), .바깥테두리색 = "#DCE4EC"}
            For Each x In 행사
                Dim 줄 As New Hwpx표줄
                줄.칸들.Add(New Hwpx표칸(HaksaNoticeHtml.기간긴글(x), 10, True, "#2B3A52") With {.배경 = "#EAF0F6", .테두리색 = 연선})
                줄.칸들.Add(New Hwpx표칸(x.이름, 10, False, 본글) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                행표.줄들.Add(줄)
            Next
            문서.블록들.Add(행표)
        End If
        ' 쉬는 날 — 따로 칩
        휴일칩넣기(문서, 휴일, "● 쉬는 날 — 학교에 오지 않는 날입니다")
    End Sub
#End Region

#Region "학부모 표"

    Private Shared Sub 표그리기(문서 As Hwpx문서, 일정 As List(Of HaksaNoticeHtml.날),
                           행사 As List(Of HaksaNoticeHtml.날), 휴일 As List(Of HaksaNoticeHtml.날))
        범례넣기(문서, 행사.Count > 0, 휴일.Count > 0)
        ' All three kinds are merged into one list sorted by start date. LINQ's OrderBy is stable,
        ' so items with the same date keep their schedule, event, holiday order.
        Dim 목록 As List(Of HaksaNoticeHtml.날) =
            (From x In 일정.Concat(행사).Concat(휴일) Order By x.날짜).ToList
        ' When the list is empty the legend has already been written, so it appears without a
        ' table.
        If 목록.Count = 0 Then Return
        Dim 표 As New Hwpx표 With {.열폭 = 비율분(0.7, 1.25, 2.3), .바깥테두리색 = "#C9D5E1"}
        Dim 머리 As New Hwpx표줄 With {.높이 = 600}
        For Each 이름 As String In {"월", "날짜", "내용"}
            머리.칸들.Add(New Hwpx표칸(이름, 10.5, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
        Next
        표.줄들.Add(머리)
        ' 달별로 묶어 첫 칸에 '○월'을 넣는다.
        Dim i As Integer = 0
        ' Walks the sorted list in runs that share a month number. Each run gets one month cell
        ' that spans all of its rows.
        While i < 목록.Count
            Dim 달 As Integer = 목록(i).날짜.Month
            Dim j As List(Of HaksaNoticeHtml.날) = 목록.Skip(i).TakeWhile(Function(x) x.날짜.Month = 달).ToList()
            Dim 첫칸 As Boolean = True
            For Each x In j
                Dim 줄 As New Hwpx표줄
                ' Only the first row of a run adds the month cell, with RowSpan equal to the run
                ' length. The run's other rows have two cells and rely on that span to fill the
                ' first column.
                If 첫칸 Then
                    줄.칸들.Add(New Hwpx표칸(달 & "월", 11, True, 남색) With {.RowSpan = j.Count,
                                                                                   .배경 = "#EDF3F9",
                                                                                   .테두리색 = "#DCE4EC"})
                    첫칸 = False
                End If
                ' A single day shows the day with HaksaNoticeHtml.요일 text in parentheses. A range
                ' adds the end month only when it differs: a start on the 28th ending on the 3rd
                ' of the next month reads "28일 ~ 3월 3일".
                Dim 날글 As String = If(x.날짜.Date = x.끝날.Date,
                                       x.날짜.Day & "일 (" & HaksaNoticeHtml.요일(x.날짜) & ")",
                                       x.날짜.Day & "일 ~ " & If(x.끝날.Month <> x.날짜.Month, x.끝날.Month & "월 ", "") & x.끝날.Day & "일")
                줄.칸들.Add(New Hwpx표칸(날글, 10, False, 본글) With {.테두리색 = 연선})
                Dim 내용 As String, 글색 As String, 굵게 As Boolean
                ' Any 갈래 other than "일정" or "행사" is styled as a holiday with the ● mark.
                If x.갈래 = "일정" Then
                    내용 = "★ " & x.이름 : 글색 = 진글 : 굵게 = True
                ElseIf x.갈래 = "행사" Then
                    내용 = "■ " & x.이름 : 글색 = 본글 : 굵게 = False
                Else
                    내용 = "● " & x.이름 : 글색 = 빨강 : 굵게 = False
                End If
                줄.칸들.Add(New Hwpx표칸(내용, 10, 굵게, 글색) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                표.줄들.Add(줄)
            Next
            ' Jumps past the whole run, so each item is written exactly once.
            i += j.Count
        End While
        문서.블록들.Add(표)
    End Sub
#End Region

#Region "학부모 카드"

    Private Shared Sub 카드그리기(문서 As Hwpx문서, 일정 As List(Of HaksaNoticeHtml.날),
                               행사 As List(Of HaksaNoticeHtml.날), 휴일 As List(Of HaksaNoticeHtml.날))
        ' 꼭 기억해 주세요
        Dim 중요들 As List(Of HaksaNoticeHtml.날) =
            (From x In 일정.Concat(행사) Order By HaksaNoticeHtml.중요도(x), x.날짜
             Take 6 Order By x.날짜).ToList()
        ' Each shown card gets a key of its yyyyMMdd date plus its name, and the lower event table
        ' leaves out anything with a matching key. Two items with the same date and name share one
        ' key, so both are left out.
        Dim 보인것 As New HashSet(Of String)
        For Each x In 중요들
            보인것.Add(x.날짜.ToString("yyyyMMdd") & x.이름)
        Next
        If 중요들.Count > 0 Then
            문서.블록들.Add(P("★ 꼭 기억해 주세요", 12, True, 남색, "LEFT"))
            ' Cards go three to a row, using equal thirds of the width.
            Dim 세줄 As New Hwpx표 With {.열폭 = 등분(3), .바깥테두리색 = "#DCE6F0"}
            Dim 줄 As Hwpx표줄 = Nothing
            Dim 번호 As Integer = 0
            For Each x In 중요들
                ' A new row is started before the 1st, 4th, 7th card and so on.
                If 번호 Mod 3 = 0 Then
                    줄 = New Hwpx표줄 : 세줄.줄들.Add(줄)
                End If
                ' The earliest and the latest card, by date, are drawn in inverted navy. With a
                ' single card it is both.
                Dim 강조 As Boolean = (번호 = 0 OrElse 번호 = 중요들.Count - 1)
                ' The middle line shows the weekday only for single-day items. Otherwise it holds
                ' a space, so every card keeps three lines and the cards line up.
                Dim 칸 As New Hwpx표칸 With {.배경 = If(강조, 남색, "#F5F9FC"),
                                             .테두리색 = If(강조, 남색, "#DCE6F0")}
                칸.줄들.Add(New Hwpx칸줄 With {.Text = HaksaNoticeHtml.기간글(x), .SizePt = 16, .Bold = True,
                                               .Color = If(강조, "#FFFFFF", 남색)})
                칸.줄들.Add(New Hwpx칸줄 With {.Text = If(x.날짜.Date = x.끝날.Date, HaksaNoticeHtml.요일(x.날짜) & "요일", " "),
                                               .SizePt = 8.5F, .Color = If(강조, "#C7D6E6", 회색)})
                칸.줄들.Add(New Hwpx칸줄 With {.Text = x.이름, .SizePt = 12, .Bold = True,
                                               .Color = If(강조, "#FFFFFF", 진글)})
                줄.칸들.Add(칸)
                번호 += 1
            Next
            ' Pads the last row to three cells with borderless fillers: 4 cards leave a second row
            ' with 1 card and 2 fillers.
            While 줄 IsNot Nothing AndAlso 줄.칸들.Count < 3
                줄.칸들.Add(New Hwpx표칸 With {.테두리없음 = True})
            End While
            문서.블록들.Add(세줄)
        End If

        ' 그 밖의 학교 행사
        Dim 남은행사 As List(Of HaksaNoticeHtml.날) =
            (From x In 일정.Concat(행사)
             Where Not 보인것.Contains(x.날짜.ToString("yyyyMMdd") & x.이름)
             Order By x.날짜).ToList()
        ' The remaining table covers schedule items and events not shown as cards, in date order;
        ' holidays get their own chips afterwards.
        If 남은행사.Count > 0 Then
            문서.블록들.Add(P("■ 그 밖의 학교 행사", 12, True, 파랑, "LEFT"))
            Dim 행표 As New Hwpx표 With {.열폭 = 비율분(1, 3), .바깥테두리색 = "#DCE4EC"}
            For Each x In 남은행사
                Dim 줄 As New Hwpx표줄
                줄.칸들.Add(New Hwpx표칸(HaksaNoticeHtml.기간긴글(x), 10, True, "#2B3A52") With {.배경 = "#EAF0F6", .테두리색 = 연선})
                줄.칸들.Add(New Hwpx표칸(x.이름, 10, False, 본글) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                행표.줄들.Add(줄)
            Next
            문서.블록들.Add(행표)
        End If
        휴일칩넣기(문서, 휴일, "● 학교에 오지 않는 날")
    End Sub
#End Region

#Region "통신문 — 글이 앉은 한 장"

    Private Shared Sub 통신문그리기(문서 As Hwpx문서, 일정 As List(Of HaksaNoticeHtml.날),
                                행사 As List(Of HaksaNoticeHtml.날), 휴일 As List(Of HaksaNoticeHtml.날),
                                학교 As String, 보호자칸 As Boolean)
        '  주요 학사일정 표
        Dim 목록 As List(Of HaksaNoticeHtml.날) = (From x In 일정.Concat(행사) Order By x.날짜).ToList
        ' Schedule items and events share one date-sorted table. The whole section, heading
        ' included, is left out when both lists are empty.
        If 목록.Count > 0 Then
            문서.블록들.Add(P("■ 주요 학사일정", 12, True, 진글, "LEFT"))
            Dim 표 As New Hwpx표 With {.열폭 = 비율분(1.2, 2.8), .바깥테두리색 = "#C9D5E1"}
            Dim 머리 As New Hwpx표줄 With {.높이 = 600}
            머리.칸들.Add(New Hwpx표칸("날짜", 10.5, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            머리.칸들.Add(New Hwpx표칸("내용", 10.5, True, "#FFFFFF") With {.배경 = 남색, .테두리색 = 남색})
            표.줄들.Add(머리)
            For Each x In 목록
                Dim 줄 As New Hwpx표줄
                줄.칸들.Add(New Hwpx표칸(HaksaNoticeHtml.기간긴글(x), 10, False, 본글) With {.테두리색 = 연선})
                ' Schedule items stand out in bold blue. Events use the plain body style.
                Dim 굵게 As Boolean = (x.갈래 = "일정")
                줄.칸들.Add(New Hwpx표칸(x.이름, 10, 굵게, If(굵게, 파랑, 본글)) With {.가로정렬 = "LEFT", .테두리색 = 연선})
                표.줄들.Add(줄)
            Next
            문서.블록들.Add(표)
        End If
        ' 쉬는 날 칩
        휴일칩넣기(문서, 휴일, "● 학교에 오지 않는 날 (공휴일 · 재량휴업일)")
        ' 안내 사항
        문서.블록들.Add(P("· 학사일정은 학교 사정에 따라 바뀔 수 있으며, 바뀔 때에는 다시 안내해 드립니다.", 9.5F, False, 본글, "LEFT"))
        문서.블록들.Add(P("· 재량휴업일에는 학교 급식이 없으니 가정에서 미리 준비해 주시기 바랍니다.", 9.5F, False, 본글, "LEFT"))
        문서.블록들.Add(P("· 공개수업일에는 많은 참여를 부탁드립니다.", 9.5F, False, 본글, "LEFT"))
        ' 맺음말과 기관명
        문서.블록들.Add(P(String.Join(" ", {New String((학교 & "장").ToCharArray())}), 14, True, 진글, "CENTER"))
        ' 보호자 확인란
        If 보호자칸 Then
            확인란넣기(문서)
        End If
    End Sub

    ''' <summary>보호자 확인란을 넣는다.</summary>
    Friend Shared Sub 확인란넣기(문서 As Hwpx문서)
        ' Guardian return slip: a header row spanning the three columns, then one taller row with
        ' three fields to fill in. It is Friend, so other code in the same assembly can add the
        ' slip too.
        Dim 표 As New Hwpx표 With {.열폭 = 등분(3), .바깥테두리색 = 남색}
        Dim 머리 As New Hwpx표줄
        머리.칸들.Add(New Hwpx표칸("■ 보호자 확인란 (담임 선생님께 보내 주세요)", 10.5, True, 진글) With {
                      .ColSpan = 3, .가로정렬 = "LEFT", .테두리색 = 남색})
        표.줄들.Add(머리)
        ' The taller row height leaves room to write by hand in the fields.
        Dim 줄 As New Hwpx표줄 With {.높이 = 800}
        For Each 칸글 In {"학년 · 반 : ____________", "학생 이름 : ____________", "보호자 성명 : __________ (서명)"}
            줄.칸들.Add(New Hwpx표칸(칸글, 10, False, "#4A5B6B") With {.테두리색 = 남색})
        Next
        표.줄들.Add(줄)
        문서.블록들.Add(표)
    End Sub

#End Region
End Class
End Namespace
