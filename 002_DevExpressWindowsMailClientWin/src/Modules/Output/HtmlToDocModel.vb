' Converts an HTML document made of h1, div.sub, h2, table and div.note blocks into an Hwpx문서,
' using regular expressions rather than a DOM. 변환 narrows the input to the body, walks the five
' block kinds in document order and appends styled paragraphs, passing each table to 표변환. 표변환
' reads th/td cells, lays rowspan/colspan onto an occupancy grid to find the column count and
' per-column px hints, and scales those hints into widths that sum to 지면.본문폭. 속성, 수, 폭 and 글
' extract attributes, positive integers, px widths and plain text. A document that yields no table
' returns Nothing.
Option Strict On
Imports System.Text.RegularExpressions

Namespace Modules.Output
    ''' <summary>
    ''' 공용 HTML 행정문서(교직원 초안)를 파싱해 <see cref="Hwpx문서"/> 로 변환한다.
    ''' HTML 의 h1/.sub/h2/table/.note 구조를 그대로 훑어가며 Hwpx문단/Hwpx표 로 번역.
    ''' </summary>
    Public NotInheritable Class HtmlToDocModel

        ''' <summary>
        ''' The private constructor leaves only the shared members usable.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary> rowspan/colspan 을 펼쳐 격자(2D)로 만든 한 칸 </summary>
        Private Class 칸정보
            Public 글 As String = ""
            Public 머리 As Boolean = False
            Public ColSpan As Integer = 1
            Public RowSpan As Integer = 1
            ''' <summary>
            ''' The px width from the inline style, or 0 if none; it is used only when the cell
            ''' spans a single column.
            ''' </summary>
            Public 폭힌트 As Integer = 0
            Public 배경 As String = ""
            Public 색 As String = "#000000"
            Public 굵게 As Boolean = False
            Public 정렬 As String = "CENTER"
        End Class

        ''' <summary>
        ''' Blank html gives Nothing. A non-empty 제목대체 replaces the text of every h1. With h2마다장,
        ''' each h2 after the first starts a new page.
        ''' </summary>
        Public Shared Function 변환(html As String,
                                   Optional 지면 As EduDocStyle.지면규격 = Nothing,
                                   Optional 제목대체 As String = "",
                                   Optional h2마다장 As Boolean = False) As Hwpx문서
            If String.IsNullOrWhiteSpace(html) Then Return Nothing
            If 지면 Is Nothing Then 지면 = EduDocStyle.지면규격.콤팩트()

            Dim 본문 As String = html
            ' The greedy, Singleline capture runs from the first body tag to the last </body>;
            ' without a body tag, the whole html is scanned.
            Dim bm As Match = Regex.Match(html, "<body[^>]*>(.*)</body>",
                                          RegexOptions.IgnoreCase Or RegexOptions.Singleline)
            If bm.Success Then 본문 = bm.Groups(1).Value

            Dim doc As New Hwpx문서 With {.용지가로 = False}
            지면.여백적용(doc)

            Dim 표개수 As Integer = 0
            ' Both flags become True after the first h1 or h2, so only later headings receive a
            ' page break.
            Dim 첫제목 As Boolean = False
            Dim 첫h2 As Boolean = False
            ' Matches come back in document order, and each sets exactly one named group. Lazy
            ' groups end at the first matching close tag. div.sub and div.note are recognised only
            ' when class is the first attribute, double-quoted and exactly that word.
            Dim 블록들 = Regex.Matches(본문,
                "<h1[^>]*>(?<h1>.*?)</h1>|<div\s+class=""sub""[^>]*>(?<sub>.*?)</div>|<h2[^>]*>(?<h2>.*?)</h2>|(?<tbl><table[^>]*>.*?</table>)|<div\s+class=""note""[^>]*>(?<note>.*?)</div>",
                RegexOptions.IgnoreCase Or RegexOptions.Singleline)

            For Each m As Match In 블록들
                If m.Groups("h1").Success Then
                    Dim 제목텍스트 As String = 글(m.Groups("h1").Value)
                    If 제목대체 <> "" Then 제목텍스트 = 제목대체
                    doc.블록들.Add(New Hwpx문단 With {.Text = 제목텍스트, .SizePt = 지면.제목pt,
                                   .Bold = True, .Underline = True, .Color = "#1F3864", .Align = "CENTER",
                                   .PageBreak = 첫제목})
                    doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 6})
                    첫제목 = True
                ElseIf m.Groups("sub").Success Then
                    ' The first span is taken as the school name and the second as the date line;
                    ' " · " joins them only when both are non-empty.
                    Dim spans = Regex.Matches(m.Groups("sub").Value, "<span[^>]*>(.*?)</span>",
                                              RegexOptions.Singleline)
                    Dim 학교명 As String = If(spans.Count > 0, 글(spans(0).Groups(1).Value), "")
                    Dim 날짜줄 As String = If(spans.Count > 1, 글(spans(1).Groups(1).Value), "")
                    Dim 우측 As String = If(학교명 <> "" AndAlso 날짜줄 <> "", 학교명 & " · " & 날짜줄,
                                            학교명 & 날짜줄)
                    If 우측 <> "" Then
                        doc.블록들.Add(New Hwpx문단 With {.Text = 우측, .SizePt = 지면.부제pt,
                                       .Align = "RIGHT", .Color = "#5C6B7C"})
                    End If
                ElseIf m.Groups("h2").Success Then
                    doc.블록들.Add(New Hwpx문단 With {.Text = 글(m.Groups("h2").Value),
                                   .SizePt = 지면.머리pt + 1, .Bold = True,
                                   .Color = "#1F3864", .Align = "LEFT",
                                   .PageBreak = (h2마다장 AndAlso 첫h2)})
                    첫h2 = True
                ElseIf m.Groups("tbl").Success Then
                    Dim 표 As Hwpx표 = 표변환(m.Groups("tbl").Value, 지면)
                    If 표 IsNot Nothing Then
                        doc.블록들.Add(표)
                        ' A small spacer follows each table. 표개수 counts only tables that 표변환 could
                        ' build.
                        doc.블록들.Add(New Hwpx문단 With {.Text = "", .SizePt = 3})
                        표개수 += 1
                    End If
                ElseIf m.Groups("note").Success Then
                    doc.블록들.Add(New Hwpx문단 With {.Text = 글(m.Groups("note").Value),
                                   .SizePt = 지면.각주pt, .Color = "#6A7A8B", .Align = "LEFT"})
                End If
            Next

            ' Headings and notes alone do not make a document: without a table, the result is
            ' Nothing.
            If 표개수 = 0 Then Return Nothing
            Return doc
        End Function

        ''' <summary> 한 &lt;table&gt;을 Hwpx표로. rowspan/colspan 펼친 뒤 폭 배분. </summary>
        Private Shared Function 표변환(tblHtml As String, 지면 As EduDocStyle.지면규격) As Hwpx표
            ' Rows with no th/td cells are not kept, and a table with no kept rows returns
            ' Nothing.
            Dim 행들 As New List(Of List(Of 칸정보))
            For Each tr As Match In Regex.Matches(tblHtml, "<tr[^>]*>(.*?)</tr>",
                                                  RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Dim 그줄 As New List(Of 칸정보)
                For Each cell As Match In Regex.Matches(tr.Groups(1).Value,
                                                        "<(?<tag>th|td)(?<attr>[^>]*)>(?<in>.*?)</\k<tag>>",
                                                        RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                    Dim attr As String = cell.Groups("attr").Value
                    Dim cls As String = 속성(attr, "class")
                    Dim style As String = 속성(attr, "style")
                    Dim c As New 칸정보 With {
                        .글 = 글(cell.Groups("in").Value),
                        .머리 = (cell.Groups("tag").Value.ToLowerInvariant() = "th"),
                        .ColSpan = 수(속성(attr, "colspan"), 1),
                        .RowSpan = 수(속성(attr, "rowspan"), 1),
                        .폭힌트 = 폭(style)
                    }
                    ' 머리·그룹·합계 칸: 옅은 배경 + 굵게, 머리 칸은 짙은 남색 글자
                    If c.머리 OrElse cls.Contains("grp") OrElse cls.Contains("sum") Then
                        c.배경 = If(c.머리, "#D9E2F3", "#EEF2F9") : c.굵게 = True
                        If c.머리 Then c.색 = "#1F3864"
                    End If
                    If cls.Contains("sun") OrElse cls.Contains("sat") Then c.색 = "#C0392B"   ' 토·일 → 붉은색
                    If cls.Contains("warn") Then c.색 = "#C0392B"                              ' 경고 칸도 붉은색
                    If cls.Contains("wknd") Then c.배경 = "#EFEFEF"
                    If cls.Contains("cur") Then c.배경 = "#FFF2CC"
                    If cls.Contains("jayul") Then c.배경 = "#FCE8E6"      ' 자율 행사 행
                    ' Other class checks are substring matches; "l" is compared as a whole token
                    ' because a substring test would hit almost any class name.
                    If cls.Split(" "c).Contains("l") OrElse cls.Contains("evt") Then c.정렬 = "LEFT"
                    ' 인라인 배경(background:#hex)이 있으면 클래스 배경보다 우선 — 담임 구분색 보존
                    Dim bg As Match = Regex.Match(style, "background\s*:\s*(#[0-9a-fA-F]{3,6})")
                    ' Only #hex colours of 3 to 6 digits are taken; named or rgb() colours leave
                    ' the class-based fill in place.
                    If bg.Success Then c.배경 = bg.Groups(1).Value
                    ' font-weight:bold 인라인도 굵게로
                    If style.Contains("font-weight:bold") Then c.굵게 = True
                    그줄.Add(c)
                Next
                If 그줄.Count > 0 Then 행들.Add(그줄)
            Next
            If 행들.Count = 0 Then Return Nothing

            ' The column count is the largest colspan sum of any single row; cells pushed right by
            ' rowspans from earlier rows do not widen it.
            Dim 열수 As Integer = 0
            For Each r In 행들
                Dim acc As Integer = 0
                For Each c In r : acc += c.ColSpan : Next
                열수 = Math.Max(열수, acc)
            Next
            If 열수 = 0 Then Return Nothing

            Dim 폭합 As Integer() = New Integer(열수 - 1) {}
            ' Each cell goes to the first free column of its row and marks its rowspan×colspan
            ' rectangle, clipped to the grid. For example, with row 0 as th rowspan=2, th, th and
            ' row 1 as td, td, column 0 of row 1 is taken, so the two tds land in columns 1 and 2.
            Dim 채움 As Boolean(,) = New Boolean(행들.Count - 1, 열수 - 1) {}
            For ri As Integer = 0 To 행들.Count - 1
                Dim 열 As Integer = 0
                For Each c In 행들(ri)
                    While 열 < 열수 AndAlso 채움(ri, 열) : 열 += 1 : End While
                    If 열 >= 열수 Then Exit For
                    Dim r0 As Integer = ri, r1 As Integer = Math.Min(행들.Count - 1, ri + c.RowSpan - 1)
                    For rr As Integer = r0 To r1
                        Dim cc0 As Integer = 열, cc1 As Integer = Math.Min(열수 - 1, 열 + c.ColSpan - 1)
                        For cc As Integer = cc0 To cc1 : 채움(rr, cc) = True : Next
                    Next
                    ' The first single-column hint found for a column wins; later hints for that
                    ' column are ignored.
                    If c.ColSpan = 1 AndAlso c.폭힌트 > 0 AndAlso 폭합(열) = 0 Then 폭합(열) = c.폭힌트
                    열 += c.ColSpan
                Next
            Next

            ' 명시열수 counts the columns without a hint, and 명시폭합 sums the hinted widths.
            Dim 명시열수 As Integer = 0
            Dim 명시폭합 As Integer = 0
            For k As Integer = 0 To 열수 - 1
                If 폭합(k) > 0 Then
                    명시폭합 += 폭합(k)
                Else
                    명시열수 += 1
                End If
            Next
            Dim 무명칸폭 As Integer = 0
            ' Unhinted columns get the average hinted width, at least 30, or 60 if no column has a
            ' hint. For example, hints 70 and 130 plus two unhinted columns give 200\2 = 100 each.
            If 명시열수 > 0 Then
                무명칸폭 = Math.Max(30, If(명시폭합 > 0, 명시폭합 \ Math.Max(1, 열수 - 명시열수), 60))
            End If
            For k As Integer = 0 To 열수 - 1
                If 폭합(k) = 0 Then 폭합(k) = 무명칸폭
            Next

            ' Widths are scaled in Long to avoid overflow, and the last column absorbs rounding.
            ' For example, ratios 70/130/100/100 (sum 400) on 본문폭 40000 give 7000, 13000, 10000
            ' and 10000.
            Dim 비율합 As Integer = 폭합.Sum()
            Dim 열폭() As Integer = New Integer(열수 - 1) {}
            Dim usedWidth As Integer = 0
            For k As Integer = 0 To 열수 - 2
                열폭(k) = CInt(CLng(지면.본문폭) * 폭합(k) \ 비율합)
                usedWidth += 열폭(k)
            Next
            열폭(열수 - 1) = 지면.본문폭 - usedWidth

            Dim T As New Hwpx표 With {.열폭 = 열폭, .바깥테두리색 = 지면.바깥테두리}
            ' Wide tables shrink the text: 14 or more columns use 7pt, 10–13 columns use 7.5pt,
            ' and narrower tables use 지면.본문pt.
            Dim 글pt As Single = If(열수 >= 14, 7.0!, If(열수 >= 10, 7.5!, 지면.본문pt))
            For ri As Integer = 0 To 행들.Count - 1
                ' A row is a header row only if every cell in it came from th.
                Dim 머리행 As Boolean = 행들(ri).All(Function(x) x.머리)
                Dim L As New Hwpx표줄 With {.머리행 = 머리행, .높이 = If(머리행, 1200, 1250)}
                For Each c In 행들(ri)
                    Dim 칸 As New Hwpx표칸()
                    칸.배경 = c.배경
                    칸.ColSpan = c.ColSpan
                    칸.RowSpan = c.RowSpan
                    칸.테두리색 = "#9FB0C6"
                    칸.가로정렬 = c.정렬
                    ' Each line that 글 produced from a <br> becomes its own Hwpx칸줄.
                    For Each 줄글 In c.글.Split(ControlChars.Lf)
                        칸.줄들.Add(New Hwpx칸줄() With {.Text = 줄글, .SizePt = 글pt,
                                                        .Bold = c.굵게, .Color = c.색})
                    Next
                    ' Guarantees every cell has at least one line.
                    If 칸.줄들.Count = 0 Then 칸.줄들.Add(New Hwpx칸줄() With {.Text = "", .SizePt = 글pt})
                    L.칸들.Add(칸)
                Next
                T.줄들.Add(L)
            Next
            Return T
        End Function

        ''' <summary>
        ''' Returns the first double-quoted name="..." value, or ""; single-quoted or unquoted
        ''' values are not recognised.
        ''' </summary>
        Private Shared Function 속성(attr As String, name As String) As String
            Dim m As Match = Regex.Match(attr, name & "\s*=\s*""([^""]*)""",
                                         RegexOptions.IgnoreCase)
            Return If(m.Success, m.Groups(1).Value, "")
        End Function
        ''' <summary>
        ''' Accepts only positive integers, so a missing or "0" colspan or rowspan falls back to 1.
        ''' </summary>
        Private Shared Function 수(s As String, 기본 As Integer) As Integer
            Dim v As Integer
            If Integer.TryParse((If(s, "")).Trim(), v) AndAlso v > 0 Then Return v
            Return 기본
        End Function
        ''' <summary>
        ''' Reads only px widths; a percentage or a missing width gives 0, meaning no hint.
        ''' </summary>
        Private Shared Function 폭(style As String) As Integer
            Dim m As Match = Regex.Match(If(style, ""), "width\s*:\s*(\d+)px",
                                         RegexOptions.IgnoreCase)
            If m.Success Then Return CInt(m.Groups(1).Value)
            Return 0
        End Function

        ''' <summary>
        ''' Turns markup into plain text. &lt;br&gt; becomes a line break, tags are stripped, five
        ''' entities are decoded, and whitespace within each line is collapsed and trimmed. Leading
        ''' and trailing empty lines are dropped. For example, "&lt;b&gt;A&lt;/b&gt;&amp;nbsp;
        ''' B&lt;br/&gt; C " becomes "A B" and "C" on two lines.
        ''' </summary>
        Private Shared Function 글(h As String) As String
            Dim t As String = If(h, "")
            t = Regex.Replace(t, "<br\s*/?>", vbLf, RegexOptions.IgnoreCase)
            t = Regex.Replace(t, "<[^>]+>", "")
            t = t.Replace("&nbsp;", " ").Replace("&amp;", "&") _
                 .Replace("&lt;", "<").Replace("&gt;", ">").Replace("&quot;", """")
            Dim 줄들() As String = t.Split(ControlChars.Lf)
            Dim 정리 = From s In 줄들 Select Regex.Replace(s, "\s+", " ").Trim()
            Return String.Join(vbLf, 정리.ToArray()).Trim(ControlChars.Lf)
        End Function
    End Class
End Namespace
