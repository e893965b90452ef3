Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Modules.Output
'==============================================================================
'  학사일정 및 주요행사 (표준 양식 1호)
'------------------------------------------------------------------------------
'  학기마다 한 장. 주마다 한 줄 — 주·기간·수업일수·그 주의 학사일정과 행사.
'  학기 구간·주차·수업일수는 학사일정계산기로, 날짜별 일정은
'  HaksaDocCommon.일자별표시(공휴일 + 학년행사 또는 학교행사 + 학사항목)로 뽑는다.
'==============================================================================
Public NotInheritable Class HaksaScheduleHtmlBuilder

    ''' <summary>
    ''' This title is used in three places: the HTML document head, the heading of each semester
    ''' sheet, and the first paragraph of each semester page in the Hwpx document.
    ''' </summary>
    Private Const 제목 As String = "학사일정 및 주요행사"

    ''' <summary>
    ''' The constructor is private, so the builder is used only through its shared functions.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Each instance is one table row, covering one week of one semester. 번호 restarts at 1 for each
    ''' semester, and 일정 holds lines that are already formatted and ready to show.
    ''' </summary>
    Private Class 주줄
        Public 학기 As String = ""
        Public 번호 As Integer
        Public 기간 As String = ""
        Public 일수 As Integer
        Public 일정 As New List(Of String)
    End Class

    ' 학사일정이 없으면 Nothing.
    Private Shared Function 자료(hak As Integer, 학교행사냐 As Boolean) As List(Of 주줄)
        ' When there is no input for the grade, the function returns Nothing. Both callers treat
        ' that as having no data to print.
        Dim 입력 = HaksaDocCommon.학사입력(hak)
        If 입력 Is Nothing Then Return Nothing
        ' Only the dates of the holiday dictionary are kept. They are passed to 주차목록 as a set,
        ' together with the vacation set built below.
        Dim 공휴 As New HashSet(Of Date)(HaksaDocCommon.공휴사전(hak).Keys)
        Dim 표시 = HaksaDocCommon.일자별표시(hak, 학교행사냐)
        ' 학기구간공개 fills s1 and s2 by reference. Each element is a date array: (0) is the start of a
        ' segment and (1) is its end, as the loops below read them.
        Dim s1 As List(Of Date()) = Nothing, s2 As List(Of Date()) = Nothing
        학사일정계산기.학기구간공개(입력, hak, s1, s2)
        Dim 줄들 As New List(Of 주줄)
        ' The semester label is paired with its segments. A semester with no segments is skipped,
        ' so it gets no rows and no sheet.
        For Each 학기 In {Tuple.Create("1학기", s1), Tuple.Create("2학기", s2)}
            Dim 구간들 = 학기.Item2
            If 구간들.Count = 0 Then Continue For
            ' 구간 사이(방학)는 수업일수에서 뺀다.
            Dim 방학 As New HashSet(Of Date)
            ' Each gap between consecutive segments counts as vacation. For example, if one
            ' segment ends on 7/19 and the next starts on 8/19, the days 7/20 through 8/18 go into
            ' 방학.
            For i = 1 To 구간들.Count - 1
                Dim d = 구간들(i - 1)(1).AddDays(1)
                Do While d < 구간들(i)(0)
                    방학.Add(d) : d = d.AddDays(1)
                Loop
            Next
            ' The week number restarts for each semester, because n is declared inside the
            ' semester loop.
            Dim n As Integer = 0
            ' Weeks are listed from the start of the first segment to the end of the last segment.
            ' Holidays and vacation days are handed in so the count of class days can leave them
            ' out.
            For Each w In 학사일정계산기.주차목록(구간들(0)(0), 구간들(구간들.Count - 1)(1), 공휴, Nothing, 방학)
                n += 1
                Dim 줄 As New 주줄 With {.학기 = 학기.Item1, .번호 = n, .기간 = w.라벨, .일수 = w.수업일수}
                ' The loop walks every day from the week's start to its end, both included. .Date
                ' drops any time part, so the comparison with the keys of 표시 works by day.
                Dim d = w.시작.Date
                Do While d <= w.종료.Date
                    ' Each entry has the month and day without zero padding, the weekday from 요일한글
                    ' in parentheses, and then all of that day's items joined with ", ".
                    If 표시.ContainsKey(d) Then 줄.일정.Add(d.Month & "." & d.Day & "(" & HaksaDocCommon.요일한글(d) & ") " & String.Join(", ", 표시(d)))
                    d = d.AddDays(1)
                Loop
                줄들.Add(줄)
            Next
        Next
        ' The result can be an empty list when neither semester has segments. Both callers check
        ' Count as well as Nothing.
        Return 줄들
    End Function

    ''' <summary>
    ''' Grade-level documents add the grade after the school name; for example, grade 3 gives
    ''' "&lt;school&gt; 3학년". School-wide documents use the school name alone.
    ''' </summary>
    Private Shared Function 소속(hak As Integer, 학교행사냐 As Boolean) As String
        Return If(학교행사냐, AppSettings.gSchool, AppSettings.gSchool & " " & hak & "학년")
    End Function

    ''' <summary>학년 학사일정(공통 + 학년행사) HTML. 자료가 없으면 "".</summary>
    Public Shared Function Build(hak As Integer) As String
        Return 만들기HTML(hak, False)
    End Function

    ''' <summary>학교 전체 학사일정(공통 + 학교행사) HTML. 자료가 없으면 "".</summary>
    Public Shared Function BuildSchool(hak As Integer) As String
        Return 만들기HTML(hak, True)
    End Function

    Private Shared Function 만들기HTML(hak As Integer, 학교행사냐 As Boolean) As String
        Dim 줄들 = 자료(hak, 학교행사냐)
        ' Nothing and an empty list both give "", which is the no-data result documented for Build
        ' and BuildSchool.
        If 줄들 Is Nothing OrElse 줄들.Count = 0 Then Return ""
        Dim sb As New System.Text.StringBuilder
        sb.Append(EduDocStyle.문서머리(제목))
        ' One sheet is made for each distinct semester, in the order it first appears. Because 자료
        ' adds 1학기 rows before 2학기 rows, that order is 1학기, then 2학기.
        For Each 학기 In 줄들.Select(Function(x) x.학기).Distinct().ToList()
            sb.AppendLine("<div class=""sheet"">")
            sb.Append(EduDocStyle.제목줄(제목, AppSettings.gYear & "학년도 " & 학기, 소속(hak, 학교행사냐)))
            sb.AppendLine("<table>")
            sb.AppendLine("<tr><th style=""width:40px"">주</th><th style=""width:110px"">기 간</th><th style=""width:56px"">수업<br>일수</th><th>학사일정 및 주요행사</th></tr>")
            Dim 계 As Integer = 0
            For Each 줄 In 줄들.Where(Function(x) x.학기 = 학기)
                ' Event text is escaped with & replaced first, so the &lt; and &gt; added
                ' afterwards are not escaped a second time. Several events in one week are
                ' separated by <br>.
                sb.AppendLine($"<tr><td class=""grp"">{줄.번호}</td><td>{줄.기간}</td><td>{줄.일수}</td><td class=""evt"">{String.Join("<br>", 줄.일정.Select(Function(t) t.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")))}</td></tr>")
                계 += 줄.일수
            Next
            ' The total row adds up the class days of this semester's weeks only.
            sb.AppendLine($"<tr class=""sum""><td colspan=""2"">계</td><td>{계}</td><td></td></tr>")
            sb.AppendLine("</table>")
            sb.AppendLine("</div>")
        Next
        sb.Append(EduDocStyle.문서끝())
        Return sb.ToString()
    End Function

    ''' <summary>학년(학교행사냐면 학교 전체) 학사일정 문서(학기마다 표 하나). 자료가 없으면 Nothing.</summary>
    Public Shared Function BuildDoc(hak As Integer, Optional 지면 As EduDocStyle.지면규격 = Nothing, Optional 학교행사냐 As Boolean = False) As Hwpx문서
        Dim 줄들 = 자료(hak, 학교행사냐)
        If 줄들 Is Nothing OrElse 줄들.Count = 0 Then Return Nothing
        ' When no layout is given, the compact layout is used.
        If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()
        Dim doc As New Hwpx문서 With {.용지가로 = False}
        지면.여백적용(doc)
        ' The four base widths are fitted to the page by 열폭맞춤. Their order matches the header
        ' cells: week, period, class days, events.
        Dim 열폭 As Integer() = 지면.열폭맞춤({2000, 6400, 2800, 34154})
        Dim 선 As String = HaksaDocCommon.선색
        Dim 첫장 As Boolean = True
        For Each 학기 In 줄들.Select(Function(x) x.학기).Distinct().ToList()
            ' Every semester title after the first one carries a page break, so each semester
            ' starts on a new page.
            doc.블록들.Add(New Hwpx문단 With {.Text = 제목, .SizePt = 지면.제목pt, .Bold = True, .Underline = True,
                                              .Color = HaksaDocCommon.남색, .Align = "CENTER", .PageBreak = Not 첫장})
            첫장 = False
            ' An empty 6pt paragraph serves as a spacer between the title and the subtitle.
            doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})
            doc.블록들.Add(New Hwpx문단 With {.Text = AppSettings.gYear & "학년도 " & 학기 & " · " & 소속(hak, 학교행사냐),
                                              .SizePt = 지면.부제pt, .Align = "RIGHT", .Color = "#5C6B7C"})
            Dim t As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
            Dim 머리 As New Hwpx표줄 With {.머리행 = True, .높이 = 1500}
            For Each h As String In {"주", "기 간", "수업일수", "학사일정 및 주요행사"}
                머리.칸들.Add(New Hwpx표칸(h, 지면.머리pt, True, HaksaDocCommon.남색) With {.배경 = HaksaDocCommon.머리배경, .테두리색 = 선})
            Next
            t.줄들.Add(머리)
            Dim 계 As Integer = 0
            For Each 줄 In 줄들.Where(Function(x) x.학기 = 학기)
                Dim r As New Hwpx표줄
                r.칸들.Add(New Hwpx표칸(CStr(줄.번호), 지면.본문pt, True, HaksaDocCommon.남색) With {.배경 = HaksaDocCommon.묶음배경, .테두리색 = 선})
                r.칸들.Add(New Hwpx표칸(줄.기간, 지면.본문pt, False, "#000000") With {.테두리색 = 선})
                r.칸들.Add(New Hwpx표칸(CStr(줄.일수), 지면.본문pt, False, "#000000") With {.테두리색 = 선})
                Dim 일정칸 As New Hwpx표칸 With {.가로정렬 = "LEFT", .테두리색 = 선}
                For Each s In 줄.일정
                    일정칸.줄들.Add(New Hwpx칸줄 With {.Text = s, .SizePt = 지면.목록pt})
                Next
                ' A week with no events still gets one empty line, so the cell always holds at
                ' least one 칸줄.
                If 일정칸.줄들.Count = 0 Then 일정칸.줄들.Add(New Hwpx칸줄 With {.Text = "", .SizePt = 지면.목록pt})
                r.칸들.Add(일정칸)
                t.줄들.Add(r)
                계 += 줄.일수
            Next
            ' In the total row, "계" spans the first two columns. This puts the sum directly under
            ' the 수업일수 column.
            Dim 합 As New Hwpx표줄
            합.칸들.Add(New Hwpx표칸("계", 지면.본문pt, True, HaksaDocCommon.남색) With {.ColSpan = 2, .배경 = HaksaDocCommon.묶음배경, .테두리색 = 선})
            합.칸들.Add(New Hwpx표칸(CStr(계), 지면.본문pt, True, HaksaDocCommon.남색) With {.배경 = HaksaDocCommon.묶음배경, .테두리색 = 선})
            합.칸들.Add(New Hwpx표칸("", 지면.본문pt, False, "#000000") With {.배경 = HaksaDocCommon.묶음배경, .테두리색 = 선})
            t.줄들.Add(합)
            doc.블록들.Add(t)
        Next
        Return doc
    End Function
End Class

''' <summary>
''' 출력 허브의 학사 문서를 한글·워드 파일로 낸다 — 표준 학사일정 문서, 그리고 미리보기 HTML 을
''' HtmlToDocModel 로 문서 모델로 바꾼 것.
''' </summary>
Public NotInheritable Class HaksaDoc
    Private Sub New()
    End Sub

    ''' <summary>그 학년(학교행사냐면 학교 전체)의 표준 학사일정 문서(HaksaScheduleHtmlBuilder). 자료가 없으면 Nothing.</summary>
    Public Shared Function Build학년(hak As Integer, tag As String, Optional 학교행사냐 As Boolean = False) As Hwpx문서
        ' Nothing is passed as the layout, so BuildDoc falls back to the compact layout.
        Return HaksaScheduleHtmlBuilder.BuildDoc(hak, Nothing, 학교행사냐)
    End Function

    ''' <summary>미리보기 HTML(또는 그 HTML 파일의 경로)을 문서 모델로 바꿔 .hwpx 로 쓰고 연다(형식 "DOCX" 면 .docx 로 쓴다). 쓴 경로.</summary>
    Public Shared Function HtmlToHwpx(html As String, tag As String, 파일머리 As String,
                                      Optional h2마다장 As Boolean = False, Optional 형식 As String = "HWP") As String
        ' When the argument names an existing file, that file's text is used as the HTML.
        ' Otherwise the argument itself is taken as the HTML.
        If IO.File.Exists(html) Then html = IO.File.ReadAllText(html)
        Dim 문서 As Hwpx문서 = HtmlToDocModel.변환(html, Nothing, "", h2마다장)
        ' If the conversion gives no document, "" is returned and no file is written.
        If 문서 Is Nothing Then Return ""
        ' The format is compared exactly. Only "DOCX" writes a .docx file, and any other value
        ' writes .hwpx.
        If 형식 = "DOCX" Then Return 문서.MakeDocxFile(tag, 파일머리)
        Return 문서.MakeHwpxFile(tag, 파일머리)
    End Function

    ''' <summary>미리보기 HTML 을 .docx 로 쓴다. 쓴 경로.</summary>
    Public Shared Function HtmlToDocx(html As String, tag As String, 파일머리 As String,
                                      Optional h2마다장 As Boolean = False) As String
        Return HtmlToHwpx(html, tag, 파일머리, h2마다장, "DOCX")
    End Function
End Class
End Namespace
