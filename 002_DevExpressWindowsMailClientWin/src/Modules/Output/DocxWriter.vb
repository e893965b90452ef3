' Turns a document model of paragraphs and tables into a minimal WordprocessingML package. Write
' walks the blocks, converting each paragraph with 문단Xml and each table with 표Xml, then adds a
' section-properties element for page size and margins and zips five fixed parts to the target
' path. Table conversion first places every cell on a row-by-column grid and then emits cells with
' merge markers. The cells also get edge codes from 모서리표 and 변합치기, which 칸Xml maps to per-side
' borders. All members are shared and stateless, and any exception during Write becomes an
' empty-string result.
Imports System.IO
Imports System.IO.Compression
Imports System.Linq
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Modules.Output
    ''' <summary>문서 모델(Hwpx문서: 문단·표)을 Microsoft Word .docx로 직렬화한다.
    ''' OOXML WordprocessingML. 글자 폭 95%·자간압축을 쓴다.
    ''' 본문을 인쇄용지 자리(용지크기)에 정확히 맞아떨어지도록, 화면의 문서 설정
    ''' (용지·여백)을 sectPr 로 실어 보낸다.</summary>
    Public NotInheritable Class DocxWriter
        ''' <summary>
        ''' The private constructor blocks instantiation, so the class is used only through its
        ''' shared members.
        ''' </summary>
        Private Sub New()
        End Sub

        ''' <summary>저장경로에 .docx 완성. 빈 문서나 실패면 "" 반환.</summary>
        Public Shared Function Write(문서 As Hwpx문서, 저장경로 As String) As String
            ' Any exception, whether from XML building or file I/O, is caught below and reported
            ' as "" rather than thrown.
            Try
                ' A null document or one with no blocks returns "" before anything touches the
                ' disk.
                If 문서 Is Nothing OrElse 문서.블록들.Count = 0 Then Return ""
                Dim 본문 As New StringBuilder()
                ' Blocks that are neither a paragraph nor a table match neither TryCast and add
                ' nothing to the body.
                For Each b In 문서.블록들
                    Dim p = TryCast(b, Hwpx문단)
                    If p IsNot Nothing Then 본문.Append(문단Xml(p)) : Continue For
                    Dim t = TryCast(b, Hwpx표)
                    If t IsNot Nothing Then 본문.Append(표Xml(t)) : Continue For
                Next
                ' sectPr — 페이지 크기·여백 (HWP 절대 치수 / 5를 DXA(1/20pt)로, 1pt=20DXA=100HWPUNIT)
                Dim 실치수 = Function(hwpunit As Integer) CInt(hwpunit / 5)
                Dim page As String
                ' Explicit paper dimensions win over the landscape flag, and landscape orientation
                ' is set only when the width exceeds the height.
                If 문서.용지폭 > 0 AndAlso 문서.용지높이 > 0 Then
                    page = "<w:pgSz w:w=""" & 실치수(문서.용지폭) & """ w:h=""" & 실치수(문서.용지높이) & """" &
                           If(문서.용지폭 > 문서.용지높이, " w:orient=""landscape""", "") & "/>"
                ElseIf 문서.용지가로 Then
                    ' The fallback sizes are one pair with width and height swapped, chosen only
                    ' by 용지가로.
                    page = "<w:pgSz w:w=""16837"" w:h=""11906"" w:orient=""landscape""/>"
                Else
                    page = "<w:pgSz w:w=""11906"" w:h=""16837""/>"
                End If
                ' Each margin that is zero or negative falls back to its own fixed DXA default;
                ' for example, 여백위 = 7000 gives 1400.
                Dim top As Integer = If(문서.여백위 > 0, 실치수(문서.여백위), 1984)
                Dim right As Integer = If(문서.여백오른 > 0, 실치수(문서.여백오른), 1701)
                Dim bottom As Integer = If(문서.여백아래 > 0, 실치수(문서.여백아래), 1701)
                Dim left As Integer = If(문서.여백왼 > 0, 실치수(문서.여백왼), 1701)
                본문.Append("<w:sectPr>" & page & "<w:pgMar w:top=""" & top & """ w:right=""" & right & """ w:bottom=""" & bottom & """ w:left=""" & left & """ w:header=""1134"" w:footer=""850"" w:gutter=""0""/><w:cols w:space=""0""/></w:sectPr>")
                ' Body XML is concatenated unchecked, so paragraph and cell text must already be
                ' escaped by Esc.
                Dim document_ As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><w:document xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:body>" & 본문.ToString() & "</w:body></w:document>"
                ' The Override part names must match the entry names written below, or the package
                ' will not resolve its document and styles parts.
                Dim contentTypes As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><Types xmlns=""http://schemas.openxmlformats.org/package/2006/content-types""><Default Extension=""rels"" ContentType=""application/vnd.openxmlformats-package.relationships+xml""/><Default Extension=""xml"" ContentType=""application/xml""/><Override PartName=""/word/document.xml"" ContentType=""application/vnd.openxmlformats-officedocument.wordprocessingml.document.main+xml""/><Override PartName=""/word/styles.xml"" ContentType=""application/vnd.openxmlformats-officedocument.wordprocessingml.styles+xml""/></Types>"
                Dim rootRels As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/officeDocument"" Target=""word/document.xml""/></Relationships>"
                ' The default run size of 20 half-points is 10 pt, in the same font that RunXml
                ' sets on every run.
                Dim styles As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><w:styles xmlns:w=""http://schemas.openxmlformats.org/wordprocessingml/2006/main""><w:docDefaults><w:rPrDefault><w:rPr><w:rFonts w:ascii=""맑은 고딕"" w:eastAsia=""맑은 고딕""/><w:sz w:val=""20""/></w:rPr></w:rPrDefault></w:docDefaults></w:styles>"
                Dim docRels As String = "<?xml version=""1.0"" encoding=""UTF-8"" standalone=""yes""?><Relationships xmlns=""http://schemas.openxmlformats.org/package/2006/relationships""><Relationship Id=""rId1"" Type=""http://schemas.openxmlformats.org/officeDocument/2006/relationships/styles"" Target=""styles.xml""/></Relationships>"
                ' A folder part is created only when the path has one, so a bare file name is
                ' written relative to the current directory.
                Dim 폴더 As String = Path.GetDirectoryName(저장경로)
                If Not String.IsNullOrEmpty(폴더) Then Directory.CreateDirectory(폴더)
                ' FileMode.Create replaces any existing file at the path.
                Using fs As New FileStream(저장경로, FileMode.Create, FileAccess.Write)
                    ' The archive writes its central directory when disposed, so the path is
                    ' returned only after both Using blocks have closed.
                    Using za As New ZipArchive(fs, ZipArchiveMode.Create)
                        쓰기(za, "[Content_Types].xml", contentTypes)
                        쓰기(za, "_rels/.rels", rootRels)
                        쓰기(za, "word/document.xml", document_)
                        쓰기(za, "word/styles.xml", styles)
                        쓰기(za, "word/_rels/document.xml.rels", docRels)
                    End Using
                End Using
                Return 저장경로
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Each part becomes its own compressed entry, and its content is encoded as UTF-8 to match
        ''' the XML declarations.
        ''' </summary>
        Private Shared Sub 쓰기(za As ZipArchive, 이름 As String, 내용 As String)
            ' Encoding.UTF8.GetBytes emits no byte-order mark, so each entry starts directly with
            ' the XML declaration.
            Dim e = za.CreateEntry(이름, CompressionLevel.Optimal)
            Using s = e.Open()
                Dim b = Encoding.UTF8.GetBytes(내용)
                s.Write(b, 0, b.Length)
            End Using
        End Sub

        ''' <summary>
        ''' Builds one run whose properties carry font, optional bold, color, condensed spacing,
        ''' width and size, and whose text is escaped.
        ''' </summary>
        Private Shared Function RunXml(text As String, sizePt As Single, bold As Boolean, color As String, Optional underline As Boolean = False) As String
            Dim sb As New StringBuilder()
            sb.Append("<w:r><w:rPr><w:rFonts w:ascii=""맑은 고딕"" w:hAnsi=""맑은 고딕"" w:eastAsia=""맑은 고딕""/>")
            If bold Then sb.Append("<w:b/>")
            sb.Append("<w:color w:val=""" & 색(color) & """/>")
            ' 글자 폭 95% + 자간 -6(1/20pt)
            sb.Append("<w:spacing w:val=""-6""/><w:w w:val=""95""/>")
            ' Word sizes are half-points; 10.5 pt gives 21, while 11.25 gives 22.5, which CInt
            ' rounds to 22.
            sb.Append("<w:sz w:val=""" & CInt(sizePt * 2) & """/>")
            If underline Then sb.Append("<w:u w:val=""double""/>")
            sb.Append("</w:rPr>")
            ' Preserve mode keeps leading and trailing spaces that Word would otherwise drop.
            sb.Append("<w:t xml:space=""preserve"">" & Esc(text) & "</w:t></w:r>")
            Return sb.ToString()
        End Function

        Private Shared Function 문단속성(pt As Single) As String
            ' Sets an exact line height of 1.25 times the point size in twentieths, with no space
            ' after; 10 pt gives 250 and 2 pt gives 50.
            Return "<w:spacing w:after=""0"" w:line=""" & CInt(pt * 1.25 * 20) & """ w:lineRule=""exact""/>"
        End Function

        Private Shared Function 문단Xml(p As Hwpx문단) As String
            Dim sb As New StringBuilder()
            ' The alignment string passes through 정렬, so anything other than center or right
            ' becomes left.
            sb.Append("<w:p><w:pPr>" & 문단속성(p.SizePt) & "<w:jc w:val=""" & 정렬(p.Align) & """/></w:pPr>")
            ' The break run comes before the text run, so the paragraph text starts the new page.
            If p.PageBreak Then sb.Append("<w:r><w:br w:type=""page""/></w:r>")
            ' Each paragraph holds exactly one formatted run.
            sb.Append(RunXml(p.Text, p.SizePt, p.Bold, p.Color, p.Underline))
            sb.Append("</w:p>")
            Return sb.ToString()
        End Function

        ''' <summary>표 → w:tbl. 셀병합(gridSpan/vMerge)·칸줄·배경·줄높이를 보존한다.
        ''' 열 좌표는 표의 열폭을 그대로 사용한다.</summary>
        Private Shared Function 표Xml(t As Hwpx표) As String
            ' A table without column widths or rows yields no XML at all, not even the trailing
            ' spacer paragraph.
            If t.열폭 Is Nothing OrElse t.열폭.Length = 0 OrElse t.줄들.Count = 0 Then Return ""
            Dim 열수 As Integer = t.열폭.Length
            Dim 줄수 As Integer = t.줄들.Count
            Dim 실치수 = Function(hwpunit As Integer) CInt(hwpunit / 5) ' HWP 절대 치수 → DXA(1/20pt)
            ' The total width is converted from the summed widths, so rounding can leave it
            ' slightly off from the sum of the gridCol values.
            Dim totalW = 실치수(t.열폭.Sum())
            Dim 외곽색 As String = 색(t.바깥테두리색)
            Dim sb As New StringBuilder()
            sb.Append("<w:tbl><w:tblPr><w:tblW w:w=""" & totalW & """ w:type=""dxa""/>")
            sb.Append("<w:tblBorders>")
            For Each 면 As String In {"top", "left", "bottom", "right"}
                sb.Append("<w:" & 면 & " w:val=""single"" w:color=""" & 외곽색 & """ w:sz=""3""/>")
            Next
            sb.Append("</w:tblBorders><w:tblLayout w:type=""fixed""/>")
            ' Cell margins are top and bottom 44, left 0 and right 40 DXA, and 칸Xml overrides the
            ' left and right margins per cell by alignment.
            sb.Append("<w:tblCellMar><w:top w:w=""44"" w:type=""dxa""/><w:left w:w=""0"" w:type=""dxa""/><w:bottom w:w=""44"" w:type=""dxa""/><w:right w:w=""40"" w:type=""dxa""/></w:tblCellMar></w:tblPr>")
            sb.Append("<w:tblGrid>")
            For Each 폭 In t.열폭
                sb.Append("<w:gridCol w:w=""" & 실치수(폭) & """/>")
            Next
            sb.Append("</w:tblGrid>")
            ' 머리행 수 — 맨 앞에서부터 이어지는 머리행 줄 수
            Dim 머리수 As Integer = 0
            ' Only consecutive header rows from the top are counted; a header row after a body row
            ' does not raise 머리수.
            While 머리수 < 줄수 AndAlso t.줄들(머리수).머리행 : 머리수 += 1 : End While
            ' 칸들 holds each cell's origin slot plus the slots its horizontal span covers in the
            ' same row, and 꼬리 holds the slots it covers in lower rows.
            Dim 칸들(줄수 - 1, 열수 - 1) As Hwpx표칸
            Dim 꼬리(줄수 - 1, 열수 - 1) As Hwpx표칸
            For 줄 = 0 To 줄수 - 1
                Dim 열 = 0
                For Each 표칸 As Hwpx표칸 In t.줄들(줄).칸들
                    ' Skips slots already claimed by spans from earlier cells, so each cell lands
                    ' in the next free column of its row.
                    While 열 < 열수 AndAlso (칸들(줄, 열) IsNot Nothing OrElse 꼬리(줄, 열) IsNot Nothing) : 열 += 1 : End While
                    ' Cells left over once the row's columns are full are dropped.
                    If 열 >= 열수 Then Exit For
                    칸들(줄, 열) = 표칸
                    ' Spans are clamped to at least 1 and to the grid edge; ColSpan 3 starting at
                    ' column 2 of 4 becomes 2.
                    Dim 가로 = Math.Max(1, Math.Min(표칸.ColSpan, 열수 - 열))
                    Dim 세로 = Math.Max(1, Math.Min(표칸.RowSpan, 줄수 - 줄))
                    For r = 줄 To 줄 + 세로 - 1
                        For c = 열 To 열 + 가로 - 1
                            If r = 줄 AndAlso c = 열 Then Continue For
                            ' Every covered slot in a lower row goes into 꼬리; the first column of
                            ' the span is where the continuation cell is emitted.
                            If r > 줄 AndAlso c = 열 Then
                                꼬리(r, c) = 표칸 ' 아래 줄의 첫 열 — 세로 병합 이어짐
                            ElseIf r = 줄 Then
                                칸들(r, c) = 표칸 ' 같은 줄 — 가로 병합 칸
                            Else
                                꼬리(r, c) = 표칸
                            End If
                        Next
                    Next
                    열 += 가로
                Next
            Next
            ' The second pass walks the filled grid row by row and writes one tr per row.
            For 줄 = 0 To 줄수 - 1
                ' Row height is the stored height (282 if unset) in DXA, minus 88, times 0.88,
                ' with a floor of 60; 4800 gives 960, then 872, then 767.
                Dim 줄높이 = Math.Max(60, CInt((실치수(If(t.줄들(줄).높이 > 0, t.줄들(줄).높이, 282)) - 88) * 0.88))
                ' The atLeast rule lets content grow the row, and tblHeader makes Word repeat
                ' header rows on each page.
                sb.Append("<w:tr><w:trPr><w:trHeight w:val=""" & 줄높이 & """ w:hRule=""atLeast""/>" & If(t.줄들(줄).머리행, "<w:tblHeader/>", "") & "</w:trPr>")
                Dim 열 = 0
                While 열 < 열수
                    Dim 본칸 As Hwpx표칸 = 칸들(줄, 열)
                    Dim 꼬칸 As Hwpx표칸 = 꼬리(줄, 열)
                    ' An origin slot that a span from above also covers is written as a
                    ' continuation instead, except in row 0.
                    If 본칸 IsNot Nothing AndAlso (줄 = 0 OrElse 꼬리(줄, 열) Is Nothing) Then
                        Dim 본칸시작 As Boolean = True
                        ' A slot holding the same cell as its left neighbour belongs to a
                        ' horizontal span already written, so only the column advances.
                        If 열 > 0 AndAlso 칸들(줄, 열 - 1) Is 본칸 Then 본칸시작 = False
                        If 본칸시작 Then
                            Dim 가로 = Math.Max(1, Math.Min(본칸.ColSpan, 열수 - 열))
                            Dim 세로 = Math.Max(1, Math.Min(본칸.RowSpan, 줄수 - 줄))
                            Dim 폭 = 0
                            ' Span width is summed in HWP units before one conversion to DXA.
                            For c = 열 To 열 + 가로 - 1 : 폭 += t.열폭(c) : Next
                            ' 바깥 모서리·굵은변 부호, 머리행의 마지막 줄이면 H
                            Dim 이음 As String = 변합치기(모서리표(열, 줄, 가로, 세로, 열수, 줄수), 본칸.굵은변)
                            ' H marks a cell whose bottom edge meets the last header row; with 머리수
                            ' = 1, a row-0 cell with 세로 = 1 gets H.
                            If 머리수 > 0 AndAlso 줄 + 세로 = 머리수 Then 이음 &= "H"
                            ' The restart marker depends on the unclamped RowSpan, while the
                            ' borders use the clamped 세로.
                            sb.Append(칸Xml(본칸, 실치수(폭), 가로, If(본칸.RowSpan > 1, "restart", ""), 이음, 색(t.바깥테두리색)))
                        End If
                        열 += 1
                    ElseIf 꼬칸 IsNot Nothing Then
                        Dim 가로 = Math.Max(1, Math.Min(꼬칸.ColSpan, 열수 - 열))
                        Dim 폭 = 0
                        For c = 열 To 열 + 가로 - 1 : 폭 += t.열폭(c) : Next
                        ' The continuation cell copies only background and border settings, so it
                        ' has no lines and 칸Xml gives it one empty spacer paragraph.
                        Dim 꼬리칸 As New Hwpx표칸() With {.배경 = 꼬칸.배경, .테두리색 = 꼬칸.테두리색, .테두리없음 = 꼬칸.테두리없음}
                        ' Edge codes for a continuation treat the cell as one row high at its
                        ' current position, so only its last row gets B.
                        Dim 꼬리이음 As String = 변합치기(모서리표(열, 줄, 가로, 1, 열수, 줄수), 꼬칸.굵은변)
                        ' The column then jumps by the whole span, so the covered slots to its
                        ' right are not revisited.
                        sb.Append(칸Xml(꼬리칸, 실치수(폭), 가로, "continue", 꼬리이음, 색(t.바깥테두리색)))
                        열 += 가로
                    Else
                        열 += 1
                    End If
                End While
                sb.Append("</w:tr>")
            Next
            sb.Append("</w:tbl>")
            ' Every table is followed by a 2 pt spacer paragraph with an exact line height of 50.
            sb.Append("<w:p><w:pPr>" & 문단속성(2) & "</w:pPr></w:p>")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' Appends characters of b not already present in a, keeping order; "LT" and "TB" give
        ''' "LTB", and null counts as empty.
        ''' </summary>
        Private Shared Function 변합치기(a As String, b As String) As String
            Dim 결과 As String = If(a, "")
            For Each ch In If(b, "")
                If Not 결과.Contains(ch) Then 결과 &= ch
            Next
            Return 결과
        End Function

        ''' <summary>표 바깥 모서리에 닿는 면 — 좌우상하(L/R/T/B) 부호열.</summary>
        Private Shared Function 모서리표(ci As Integer, ri As Integer, cs As Integer, rs As Integer, colCnt As Integer, rowCnt As Integer) As String
            ' Codes the table edges a span touches; column 0 spanning all 3 of 3 columns in row 1
            ' of 4 rows with rs = 1 gives "LR".
            Dim s As String = ""
            If ci = 0 Then s &= "L"
            If ci + cs >= colCnt Then s &= "R"
            If ri = 0 Then s &= "T"
            If ri + rs >= rowCnt Then s &= "B"
            Return s
        End Function

        ''' <summary>표칸 → w:tc. 배경(shd)·셀병합(gridSpan/vMerge)·가로정렬·변별 테두리(tcBorders)를
        ''' 보존한다(글자 크기/굵기/색은 칸줄마다 런에서 보존). 바깥 모서리는 바깥색·굵게.</summary>
        Private Shared Function 칸Xml(칸 As Hwpx표칸, 폭dxa As Integer, gridSpan As Integer, vMerge As String, Optional edge As String = "", Optional 바깥색 As String = "000000") As String
            Dim sb As New StringBuilder()
            sb.Append("<w:tc><w:tcPr><w:tcW w:w=""" & 폭dxa & """ w:type=""dxa""/>")
            If gridSpan > 1 Then sb.Append("<w:gridSpan w:val=""" & gridSpan & """/>")
            If vMerge = "restart" Then sb.Append("<w:vMerge w:val=""restart""/>")
            If vMerge = "continue" Then sb.Append("<w:vMerge/>")
            ' For bordered cells, H on the bottom side takes precedence over an outer B edge, and
            ' the remaining inner sides use the cell color at size 3.
            If Not 칸.테두리없음 Then
                ' 테두리 면별 — 머리행 아래는 겹선, 바깥 모서리는 바깥색·굵게, 나머지는 칸 테두리색
                Dim 테두리색 As String = 색(칸.테두리색)
                sb.Append("<w:tcBorders>")
                For Each 면 As String In {"top", "left", "bottom", "right"}
                    ' The first letter of each side name (T, L, B, R) matches the codes made by
                    ' 모서리표 and 변합치기.
                    Dim 부호 = 면.Substring(0, 1).ToUpperInvariant()
                    If 면 = "bottom" AndAlso edge.Contains("H") Then
                        sb.Append("<w:bottom w:val=""double"" w:color=""" & 테두리색 & """ w:sz=""6""/>")
                    ElseIf edge.Contains(부호) Then
                        sb.Append("<w:" & 면 & " w:val=""single"" w:color=""" & 바깥색 & """ w:sz=""10""/>")
                    Else
                        sb.Append("<w:" & 면 & " w:val=""single"" w:color=""" & 테두리색 & """ w:sz=""3""/>")
                    End If
                Next
                sb.Append("</w:tcBorders>")
            Else
                ' 테두리없음 칸 — 굵은변만 굵게 그리고 나머지 면은 없앤다.
                sb.Append("<w:tcBorders>")
                For Each 면 As String In {"top", "left", "bottom", "right"}
                    Dim 부호 = 면.Substring(0, 1).ToUpperInvariant()
                    ' Cells marked 테두리없음 ignore the edge codes entirely; only sides listed in 굵은변
                    ' are drawn, and the rest are set to nil.
                    If (If(칸.굵은변, "")).Contains(부호) Then
                        sb.Append("<w:" & 면 & " w:val=""single"" w:color=""" & 색(칸.테두리색) & """ w:sz=""10""/>")
                    Else
                        sb.Append("<w:" & 면 & " w:val=""nil""/>")
                    End If
                Next
                sb.Append("</w:tcBorders>")
            End If
            ' Shading is written only when a background is set, and the fill color goes through 색.
            If (If(칸.배경, "")) <> "" Then sb.Append("<w:shd w:val=""clear"" w:fill=""" & 색(칸.배경) & """/>")
            Dim 가로 = 정렬(칸.가로정렬)
            ' 가운데 칸은 좌우 칸여백 0, 왼쪽 칸은 왼 여백 40dxa.
            If 가로 = "center" Then
                ' Centered cells drop both side margins, left-aligned cells get a left margin of
                ' 40 DXA, and right-aligned cells keep the table defaults.
                sb.Append("<w:tcMar><w:left w:w=""0"" w:type=""dxa""/><w:right w:w=""0"" w:type=""dxa""/></w:tcMar>")
            ElseIf 가로 = "left" Then
                sb.Append("<w:tcMar><w:left w:w=""40"" w:type=""dxa""/></w:tcMar>")
            End If
            sb.Append("<w:vAlign w:val=""center""/></w:tcPr>")
            ' A table cell must contain at least one paragraph, so an empty cell gets an 8 pt
            ' spacer paragraph with the cell's alignment.
            If 칸.줄들.Count = 0 Then
                sb.Append("<w:p><w:pPr>" & 문단속성(8) & "<w:jc w:val=""" & 정렬(칸.가로정렬) & """/></w:pPr></w:p>")
            Else
                For Each 줄 In 칸.줄들
                    ' Each cell line becomes its own paragraph with its own exact line height, and
                    ' all of them share the cell's alignment.
                    sb.Append("<w:p><w:pPr>" & 문단속성(줄.SizePt) & "<w:jc w:val=""" & 정렬(칸.가로정렬) & """/></w:pPr>")
                    sb.Append(RunXml(줄.Text, 줄.SizePt, 줄.Bold, 줄.Color, 줄.Underline))
                    sb.Append("</w:p>")
                Next
            End If
            sb.Append("</w:tc>")
            Return sb.ToString()
        End Function

        Private Shared Function 정렬(a As String) As String
            ' Matching ignores case and surrounding spaces; null or any other value maps to left.
            Select Case (If(a, "")).Trim.ToUpperInvariant()
                Case "CENTER" : Return "center"
                Case "RIGHT" : Return "right"
                Case Else : Return "left"
            End Select
        End Function

        Private Shared Function 색(c As String) As String
            ' Trims the text and strips leading # signs, then lowercases what remains without
            ' checking that it is hex; null or blank gives black.
            Dim s As String = (If(c, "")).Trim.TrimStart("#"c)
            If s = "" Then Return "000000"
            Return s.ToLowerInvariant()
        End Function

        Private Shared Function Esc(s As String) As String
            If s Is Nothing Then Return ""
            ' Only &, < and > are escaped, which is enough for element text but not for attribute
            ' values.
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function
    End Class
End Namespace
