' Builds a yearly academic calendar table for one grade, or for the whole school, either as an
' HTML string or as an Hwpx document object. Both paths first call 자료만들기, which gathers per-day
' event tokens, the holiday dictionary and per-month class-day counts into one 자료 record. They
' then lay out two sheets, March–August and September–February. Each month takes three columns
' (day, weekday, content), and rows run 1 to 31, with merged blank cells past a month's end. A
' class-day totals row follows each sheet, and only the second sheet gets the semester summary
' row.
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Modules.Output
'==============================================================================
'  연간 학사일정 및 학교 행사 일람표 문서 (HTML / Hwpx)
'------------------------------------------------------------------------------
'  입력: 학사일정입력 자료에서 일자별 행사를 뽑고 학사일정계산기로
'        월별·학기별 수업일수를 계산합니다.
'  출력: 월 여섯 개를 한 장에 나란히 놓고, 월 열 하나를
'        날짜(일)·요일·내용 3칸으로 펼친 표입니다. 주말·공휴일은 띠로 칠하고,
'        합계행에 월별 수업일수를, 마지막 묶음에는 학기별 요약글을 붙입니다.
'==============================================================================
Public Class HaksaIlramDoc

    Private Const 띠회색 As String = "#D9D9D9"

    ''' <summary>
    ''' Per-build snapshot read by every layout helper: 표시 maps a date to its event tokens, 공휴 maps
    ''' holiday dates to a pair whose Boolean decides shading in 띠인가, and 수업 holds class-day counts
    ''' keyed by month number.
    ''' </summary>
    Private Class 자료
        Public yr As Integer
        Public 표시 As Dictionary(Of Date, List(Of String))  ' 일자 → 행사 토큰
        Public 공휴 As Dictionary(Of Date, Tuple(Of String, Boolean))
        Public 수업 As New Dictionary(Of Integer, Integer)   ' 월 → 수업일수
        Public 일학기 As Integer
        Public 이학기 As Integer
    End Class

    ''' <summary>
    ''' Returns Nothing when 학사입력 yields Nothing; both builders pass that on, as an empty string for
    ''' HTML or Nothing for Hwpx. The year always comes from AppSettings.gYear.
    ''' </summary>
    Private Shared Function 자료만들기(hak As Integer, Optional 학교행사냐 As Boolean = False) As 자료
        Dim L = HaksaDocCommon.학사입력(hak)
        If L Is Nothing Then Return Nothing

        Dim b As New 자료 With {.yr = CInt(AppSettings.gYear),
                                 .표시 = HaksaDocCommon.일자별표시(hak, 학교행사냐),
                                 .공휴 = HaksaDocCommon.공휴사전(hak)}
        ' The holiday dates become a set handed to both calculator calls, each time together with
        ' a fresh empty set.
        Dim d As New HashSet(Of Date)(b.공휴.Keys)
        For Each 월 In HaksaDocCommon.학년도달
            Dim 펼친 = 학사일정계산기.월별수업일수_학기분리(L, hak, 월, d, New HashSet(Of Date))
            ' Both parts of the semester split are added, so a month counted as 12 and 3 stores
            ' 15.
            b.수업(월) = 펼친.Item1 + 펼친.Item2
        Next
        Dim 학년 = 학사일정계산기.학년수업일수(L, hak, d, New HashSet(Of Date))
        b.일학기 = 학년.일학기 : b.이학기 = 학년.이학기
        Return b
    End Function

    ' 그날 행사 제목들(중복 제외)
    Private Shared Function 내용글(m As 자료, d As Date) As String
        ' d.Date drops any time part so lookups match date keys; Distinct removes repeated tokens,
        ' so tokens A, A, B render as "A, B".
        If Not m.표시.ContainsKey(d.Date) Then Return ""
        Return String.Join(", ", m.표시(d.Date).Distinct())
    End Function

    ' 주말이거나, 공휴사전에 있고 Item2 가 False 인 날
    Private Shared Function 띠인가(m As 자료, d As Date) As Boolean
        ' Weekends are always shaded. Other days are shaded only when they are in 공휴 with Item2
        ' False, and dates absent from 공휴 stay unshaded.
        If d.DayOfWeek = DayOfWeek.Sunday OrElse d.DayOfWeek = DayOfWeek.Saturday Then Return True
        Return m.공휴.ContainsKey(d) AndAlso Not m.공휴(d).Item2
    End Function

    ' 합계행 요약글
    Private Shared Function 요약글(m As 자료) As String
        ' The total adds the two semester counts, e.g. 95 and 96 give "계:191일".
        Return "※ 수업일수 : 1학기 " & CStr(m.일학기) & "일, 2학기 " & CStr(m.이학기) & "일  계:" &
               CStr(m.일학기 + m.이학기) & "일"
    End Function

    ' HTML 문서 본문
    Public Shared Function Build(hak As Integer) As String
        Return 만들기HTML(hak, False)
    End Function
    Public Shared Function BuildSchool(hak As Integer) As String
        Return 만들기HTML(hak, True)  ' 학교행사냐=True
    End Function
    Private Shared Function 만들기HTML(hak As Integer, 학교행사냐 As Boolean) As String
        Dim b = 자료만들기(hak, 학교행사냐)
        If b Is Nothing Then Return ""
        Dim 소속 = If(학교행사냐, AppSettings.gSchool,
                                       AppSettings.gSchool & " " & hak & "학년")
        Dim sb As New System.Text.StringBuilder
        sb.Append(EduDocStyle.문서머리("연간 학사일정 및 학교 행사 일람표"))
        ' 한 장 = 월 여섯 개. 요약글은 마지막 묶음에만 붙는다.
        Dim 꼬리달 As Integer() = {9, 10, 11, 12, 1, 2}
        For Each 묶음 In {New Integer() {3, 4, 5, 6, 7, 8}, 꼬리달}
            sb.AppendLine("<div class=""sheet"">")  ' 한 장 = 월 여섯 개
            sb.Append(EduDocStyle.제목줄("연간 학사일정 및 학교 행사 일람표", b.yr & "학년도", 소속))
            sb.AppendLine("<table style=""font-size:10.5px"">")
            ' 월 열 하나 = 날짜(일)·요일·내용 3칸.
            ' [월머리]
            sb.Append("<tr>")
            For Each 월 In 묶음
                sb.Append($"<th colspan=""3"">{월}월</th>")
            Next
            sb.AppendLine("</tr>")
            ' 행(행마다 여섯 달을 이어서)
            For 행 = 1 To 31
                sb.Append("<tr>")
                For Each 월 In 묶음
                    ' 달연도 gives the calendar year of the month within the school year. Rows past
                    ' DaysInMonth, e.g. row 30 of February, become one blank cell spanning three
                    ' columns, so every row keeps 18 columns.
                    Dim 년 = HaksaDocCommon.달연도(b.yr, 월)
                    If 행 > Date.DaysInMonth(년, 월) Then
                        sb.Append("<td colspan=""3"" style=""border:none""></td>")
                    Else
                        Dim d As New Date(년, 월, 행)
                        ' The red "sun" class covers weekends and any 공휴 date. Shading comes from
                        ' 띠인가, so a holiday whose Item2 is True is red but not shaded.
                        Dim 일색 = If(d.DayOfWeek = DayOfWeek.Sunday OrElse d.DayOfWeek = DayOfWeek.Saturday OrElse b.공휴.ContainsKey(d), " class=""sun""", "")
                        Dim 띠 = If(띠인가(b, d), " style=""background:#efefef""", "")
                        sb.Append($"<td{일색}{띠} style=""width:22px"">{행}</td>")
                        sb.Append($"<td{일색}{띠} style=""width:24px"">{HaksaDocCommon.요일한글(d)}</td>")
                        Dim mm = 내용글(b, d)
                        sb.Append($"<td class=""evt{If(b.공휴.ContainsKey(d), " sun", "")}""{띠}>{mm}</td>")
                    End If
                Next
                sb.AppendLine("</tr>")
            Next
            ' [월마다 수업일수]
            sb.Append("<tr class=""sum"">")
            Dim 첫 As Boolean = True
            For Each 월 In 묶음
                ' Each month adds a two-column label cell and a one-column count cell; only the
                ' first month shows the "수업일" label.
                sb.Append($"<td colspan=""2"" style=""font-size:9px"">{If(첫, "수업일", "")}</td><td>{b.수업(월)}</td>")
                첫 = False
            Next
            sb.AppendLine("</tr>")
            If 묶음 Is 꼬리달 Then
                ' The colspan of 18 is six months times three columns.
                sb.AppendLine($"<tr class=""sum""><td colspan=""18"">{요약글(b)}</td></tr>")
            End If
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
        Next
        sb.Append(EduDocStyle.문서끝())
        Return sb.ToString()
    End Function

    ' Hwpx문서
    Public Shared Function BuildDoc(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
        Return 만들기Doc(hak, 지면, False)
    End Function
    Public Shared Function BuildDocSchool(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing) As Hwpx문서
        Return 만들기Doc(hak, 지면, True)
    End Function
    Private Shared Function 만들기Doc(hak As Integer, 지면 As EduDocStyle.지면규격, 학교행사냐 As Boolean) As Hwpx문서
        Dim b = 자료만들기(hak, 학교행사냐)
        If b Is Nothing Then Return Nothing
        Dim 소속 = If(학교행사냐, AppSettings.gSchool,
                                       AppSettings.gSchool & " " & hak & "학년")
        ' Without a given layout, the compact preset supplies margins, widths and point sizes.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()

        Dim d As New Hwpx문서 With {.용지가로 = False}
        지면.여백적용(d)
        ' Integer division. With 본문폭 60000, 월폭 is 10000 and 월실폭 is 7500; the day and weekday
        ' columns are fixed at 1250 each.
        Dim 월폭 = 지면.본문폭 \ 6          ' 가로 한 장(=본문폭)에 월 여섯 개
        Dim 월실폭 = 월폭 - 1250 - 1250     ' 날짜(일)칸·요일칸을 뺀 내용칸 폭

        ' Eighteen widths, three per month; the loop below fills them in day, weekday, content
        ' order.
        Dim 열폭(17) As Integer
        For i = 0 To 5
            열폭(i * 3) = 1250            ' 날짜(일)칸
            열폭(i * 3 + 1) = 1250        ' 요일칸
            열폭(i * 3 + 2) = If(i = 5, 지면.본문폭 - 월폭 * 5 - 2500, 월실폭)  ' 내용칸 — 마지막 월은 남는 폭까지
        Next
        Dim 각주pt = 지면.각주pt
        Dim 첫장 As Boolean = True
        Dim 꼬리달배열 As Integer() = {9, 10, 11, 12, 1, 2}
        ' The title paragraph gets PageBreak only when it is not the first, so the second group
        ' starts a new page.
        For Each 그룹 In {New Integer() {3, 4, 5, 6, 7, 8}, 꼬리달배열}
            Dim 꼬리달 As Boolean = (그룹 Is 꼬리달배열)
            ' 머리말 — 제목·부제
            d.블록들.Add(New Hwpx문단 With {.Text = "연간 학사일정 및 학교 행사 일람표",
                                            .SizePt = 지면.제목pt, .Bold = True, .Underline = True,
                                            .Color = "#1F3864", .Align = "CENTER", .PageBreak = Not 첫장})
            첫장 = False
            d.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6.0F})
            d.블록들.Add(New Hwpx문단 With {.Text = b.yr & "학년도 · " & 소속,
                                            .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            Dim t = New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
            ' 머리줄(월)
            Dim 머리줄 = New Hwpx표줄 With {.머리행 = True, .높이 = 1500}
            For Each 월 In 그룹
                Dim 머리칸 = New Hwpx표칸(월 & "월", 지면.머리pt, True, "#1F3864")
                머리칸.배경 = "#D9E2F3"
                머리칸.ColSpan = 3
                머리칸.테두리색 = "#9FB0C6"
                머리줄.칸들.Add(머리칸)
            Next
            t.줄들.Add(머리줄)
            ' 그룹 사전측정
            Dim 본문pt = 각주pt
            ' Line height is 125% of the font size times 100, e.g. 8pt gives 1000.
            Dim 줄높이 = CInt(본문pt * 100.0F * 1.25F)
            Dim 행덧 As New List(Of Integer)
            For 행 = 1 To 31
                Dim 줄수 = 1
                For Each 월 In 그룹
                    Dim 년 = HaksaDocCommon.달연도(b.yr, 월)
                    If 행 > Date.DaysInMonth(년, 월) Then Continue For
                    Dim 글 As String = 내용글(b, New Date(년, 월, 행))
                    ' Text is measured against 열폭(2), the first month's content width. This equals
                    ' every month's width except possibly the last, which can be wider by the
                    ' division remainder.
                    If 글 <> "" Then 줄수 = Math.Max(줄수, HaksaDocCommon.칸줄수(New String() {글}, 열폭(2), 본문pt))
                Next
                행덧.Add(Math.Max(1050, 줄수 * 줄높이 + 500))
            Next
            ' The last group reserves 1600 for the summary row added below with that same height.
            Dim 예산 As Integer = HaksaDocCommon.몸통예산(지면, 1500, 1500, 1000, 4050) - If(꼬리달, 1600, 0)
            ' One extra height, 행보탬, derived from the measured heights and the budget, is added to
            ' every date row.
            Dim 행보탬 As Integer = HaksaDocCommon.행덧(행덧, 예산)
            ' 날짜(일)·요일·내용 행
            For 행 = 1 To 31
                ' 행덧 is zero-based and filled in row order, hence 행 - 1. Each measured height is
                ' at least 1050, or lines times line height plus 500, e.g. 2 lines × 1000 + 500 =
                ' 2500.
                Dim 날짜줄 = New Hwpx표줄 With {.높이 = 행덧(행 - 1) + 행보탬}
                For Each 월 In 그룹
                    Dim 년 = HaksaDocCommon.달연도(b.yr, 월)
                    If 행 > Date.DaysInMonth(년, 월) Then
                        ' 그 달에 없는 날은 3칸을 합친 빈칸 하나로
                        Dim 빈 = New Hwpx표칸("", 각주pt, False, "#000000")
                        빈.ColSpan = 3
                        빈.테두리색 = "#9FB0C6"
                        날짜줄.칸들.Add(빈)
                    Else
                        Dim cellDate As New Date(년, 월, 행)
                        ' Same red rule as the HTML: weekends and every 공휴 date, independent of
                        ' shading.
                        Dim 일색 = (cellDate.DayOfWeek = DayOfWeek.Sunday OrElse cellDate.DayOfWeek = DayOfWeek.Saturday OrElse b.공휴.ContainsKey(cellDate))
                        Dim 띠 = If(띠인가(b, cellDate), "#EFEFEF", "")
                        Dim 글색 = If(일색, "#C0392B", "#000000")
                        Dim 날짜칸 = New Hwpx표칸(행.ToString, 각주pt, False, 글색)
                        날짜칸.배경 = 띠
                        날짜칸.테두리색 = "#9FB0C6"
                        날짜줄.칸들.Add(날짜칸)
                        Dim 요일칸 = New Hwpx표칸(HaksaDocCommon.요일한글(cellDate), 각주pt, False, 글색)
                        요일칸.배경 = 띠
                        요일칸.테두리색 = "#9FB0C6"
                        날짜줄.칸들.Add(요일칸)
                        ' Built from a line list rather than the text constructor so the cell can
                        ' be left-aligned, with red text only for holidays.
                        Dim 내용칸 = New Hwpx표칸()
                        내용칸.가로정렬 = "LEFT"
                        내용칸.테두리색 = "#9FB0C6"
                        내용칸.배경 = 띠
                        내용칸.줄들.Add(New Hwpx칸줄 With {.Text = 내용글(b, cellDate),
                                                           .SizePt = 각주pt,
                                                           .Color = If(b.공휴.ContainsKey(cellDate), "#C0392B", "#000000")})
                        날짜줄.칸들.Add(내용칸)
                    End If
                Next
                t.줄들.Add(날짜줄)
            Next
            ' 월마다 수업일수
            Dim 합계줄 = New Hwpx표줄 With {.높이 = 1500}
            Dim 첫 As Boolean = True
            For Each 월 In 그룹
                Dim 라벨칸 = New Hwpx표칸(If(첫, "수업일", ""), 각주pt, False, "#1F3864")
                라벨칸.ColSpan = 2
                라벨칸.테두리색 = "#9FB0C6"
                라벨칸.배경 = "#EEF2F9"
                합계줄.칸들.Add(라벨칸)
                ' Counts use the header size and bold to stand out from the labels.
                Dim 수칸 = New Hwpx표칸(b.수업(월).ToString, 지면.머리pt, True, "#1F3864")
                수칸.테두리색 = "#9FB0C6"
                수칸.배경 = "#EEF2F9"
                합계줄.칸들.Add(수칸)
                첫 = False
            Next
            t.줄들.Add(합계줄)

            ' 마지막 묶음의 집계줄: 요약글 한 칸
            If 꼬리달 Then
                Dim 요약줄 = New Hwpx표줄 With {.높이 = 1600}
                Dim 요약 = New Hwpx표칸(요약글(b), 지면.머리pt, True, "#1F3864")
                요약.ColSpan = 18
                요약.테두리색 = "#9FB0C6"
                요약.배경 = "#EEF2F9"
                요약줄.칸들.Add(요약)
                t.줄들.Add(요약줄)
            End If
            d.블록들.Add(t)
        Next
        ' Both groups have been added as separate tables, each preceded by its own title and
        ' subtitle.
        Return d
    End Function
End Class
End Namespace
