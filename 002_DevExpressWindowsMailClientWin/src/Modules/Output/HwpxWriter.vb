' Builds a .hwpx document by loading a blank template archive into memory, editing its
' Contents/header.xml and Contents/section0.xml as UTF-8 text, and writing every entry back into a
' new zip. Write first walks the document's blocks and collects each distinct character,
' border-fill and paragraph style into three key-to-id pools. The ids in each pool start one past
' the largest id already in the matching template list. It then appends the matching definitions
' to the header through 목록에추가, rewrites page size and margins in the section, and renders
' paragraphs and tables through 문단Xml and 표Xml, which look up the same keys again. The
' registration pass and 표Xml must place table cells with identical occupancy logic, or a key
' looked up during rendering is missing from a pool. Any exception, missing template part or
' unmatched required pattern makes Write return an empty string.
Option Strict On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.IO.Compression

Namespace Modules.Output

    ' ══════════════════════════════════════════════════════════════════
    '  HwpxWriter
    ' ══════════════════════════════════════════════════════════════════
    ' 목적: Hwpx문서 → .hwpx 파일 저장
    '
    ' 원리: 빈 양식(hwpx템플릿.hwpx 안의 header.xml + section0.xml)을
    '       뼈대로 쓴다. header 는 양식 것에 없는 글자모양(charPr)·
    '       테두리(borderFill)·문단모양(paraPr)·폰트(hh:font)를 XML 로
    '       덧붙이고, section0 은 객체 트리를 순회해 본문/표 XML 을
    '       구역 끝에 이어 붙인 뒤 용지·여백을 반영해 저장.
    '
    ' 표는 줄(행)마다 칸을 차지맵으로 배치해 겹침/rowSpan 을 처리하고
    ' <hp:tr> 행 구조를 만든다.
    ' ══════════════════════════════════════════════════════════════════
    Public NotInheritable Class HwpxWriter

        ''' <summary>
        ''' Private constructor with an empty body; every member is Shared, so the class is used
        ''' without an instance.
        ''' </summary>
        Private Sub New()
        End Sub

        ' ─────────────────────────────────────────────────────────
        ' 글꼴 정책: 모든 문자를 함초롬바탕 하나로 통일 (표시·추출·편집 단순화)
        '   - header <hh:charPr> 안에 <hh:fontRef ... hangul="(id)" .../> 를
        '     넣어 문자 단위로 이 face id 를 쓰게 한다.
        '   - <hh:fontface lang="X" fontCnt="N"> 각 카테고리(HANGUL/LATIN/
        '     HANJA/JAPANESE/OTHER/SYMBOL/USER) 마지막에
        '     <hh:font id="N" face="함초롬바탕"/> 를 추가하고 fontCnt 를 늘린다.
        ' ─────────────────────────────────────────────────────────
        Private Const 글꼴 As String = "함초롬바탕"

        ''' <summary>
        ''' Hwpx문서 를 지정 경로의 .hwpx 로 저장.
        ''' 빈 양식(hwpx템플릿.hwpx)의 header.xml + section0.xml 에 모든 글꼴을
        ''' 함초롬바탕으로 통일한 머리말/문단모양을 주입한다.
        ''' 성공 시 저장 경로, 실패 시 빈 문자열.
        ''' </summary>
        Public Shared Function Write(문서 As Hwpx문서, 저장경로 As String) As String
            ' The whole save runs inside one Try. Any exception, such as an unreadable template, a
            ' bad number in the XML or a pool key not found, ends in an empty string, the same
            ' result as the explicit early returns.
            Try
                ' The template is resolved relative to AppSettings.GetBasePath(). Without it
                ' nothing is written.
                Dim 양식경로 = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "hwpx템플릿.hwpx")
                If Not File.Exists(양식경로) Then Return ""

                ' Every template entry is copied into memory, keyed by its full path. The two XML
                ' parts can then be edited as text while all other parts are written back byte for
                ' byte.
                Dim 파일들 As New Dictionary(Of String, Byte())
                Using fs = New FileStream(양식경로, FileMode.Open, FileAccess.Read)
                    Using zs As New ZipArchive(fs, ZipArchiveMode.Read)
                        For Each ent In zs.Entries
                            Using ms As New MemoryStream()
                                Using s = ent.Open()
                                    s.CopyTo(ms)
                                End Using
                                파일들(ent.FullName) = ms.ToArray()
                            End Using
                        Next
                    End Using
                End Using

                ' Both parts are required. A template that lacks either one yields an empty string
                ' before anything is written.
                If Not 파일들.ContainsKey("Contents/header.xml") OrElse
                   Not 파일들.ContainsKey("Contents/section0.xml") Then Return ""

                Dim header = Encoding.UTF8.GetString(파일들("Contents/header.xml"))
                Dim section = Encoding.UTF8.GetString(파일들("Contents/section0.xml"))

                ' ── 1) 글자모양/테두리/문단모양 id 풀 구성 ────────────────
                Dim charStart As Integer = 목록다음id(header, "charProperties")
                ' Each pool's first new id is one past the largest id="..." inside that list in
                ' the template; for example, borderFills holding ids 1 and 2 gives 3. A -1 means
                ' the list element was not found, and the save is abandoned.
                Dim bfStart As Integer = 목록다음id(header, "borderFills")
                Dim paraStart As Integer = 목록다음id(header, "paraProperties")
                If charStart < 0 OrElse bfStart < 0 OrElse paraStart < 0 Then Return ""

                ' Each pool maps a normalized style key to the header id assigned to it. A new key
                ' gets start + current count, so ids are consecutive in registration order, and a
                ' repeated key keeps its first id.
                Dim charPool As New Dictionary(Of String, Integer)
                Dim bfPool As New Dictionary(Of String, Integer)
                Dim paraPool As New Dictionary(Of String, Integer)

                ' The character key joins the size (at most two decimals), the bold flag, the
                ' underline flag and the normalized colour with '|'. For example, 10.5pt bold
                ' black text gives "10.5|1|0|#000000". The header loop later splits this same
                ' string to rebuild the charPr, so the field order here and there must match.
                Dim charKey = Function(sz As Single, b As Boolean, ul As Boolean, c As String) _
                    sz.ToString("0.##") & "|" & If(b, "1", "0") & "|" & If(ul, "1", "0") & "|" & 색정리(c)
                ' The border-fill key joins background, border colour, no-border flag, bold flag
                ' and the edge string. An outer table border with colour 000000 becomes
                ' "|#000000|0|1|". Edge letters are kept in the order given, so "LT" and "TL" are
                ' different keys.
                Dim bfKey = Function(bg As String, bc As String, no As Boolean, 굵게 As Boolean, 모서리 As String) _
                    색정리(bg) & "|" & 색정리(bc) & "|" & If(no, "1", "0") & "|" & If(굵게, "1", "0") & "|" & 모서리

                ' 본문/표가 요구하는 글자모양·테두리·문단모양을 등록한다.
                ' (키가 같으면 이미 배정한 id 를 재사용하고, 없으면 새로 배정)
                Dim 등록글자 = Sub(sz As Single, b As Boolean, ul As Boolean, c As String)
                                  ' Registering the same style twice does nothing the second time,
                                  ' because the key is already present.
                                  Dim k = charKey(sz, b, ul, c)
                                  If Not charPool.ContainsKey(k) Then charPool(k) = charStart + charPool.Count
                              End Sub
                Dim 등록테두리 = Sub(bg As String, bc As String, no As Boolean, 굵게 As Boolean, 모서리 As String)
                                   Dim k = bfKey(bg, bc, no, 굵게, 모서리)
                                   If Not bfPool.ContainsKey(k) Then bfPool(k) = bfStart + bfPool.Count
                               End Sub
                ' The paragraph pool is keyed only by normalized alignment, so it holds at most
                ' three entries: LEFT, CENTER and RIGHT.
                Dim 등록문단 = Sub(al As String)
                                  Dim k = 정렬정리(al)
                                  If Not paraPool.ContainsKey(k) Then paraPool(k) = paraStart + paraPool.Count
                              End Sub

                ' This first pass over the blocks only registers styles and produces no XML.
                ' Blocks that are neither paragraphs nor tables are skipped here and in the
                ' rendering pass.
                For Each 블록 In 문서.블록들
                    Dim 문단 = TryCast(블록, Hwpx문단)
                    If 문단 IsNot Nothing Then
                        등록글자(문단.SizePt, 문단.Bold, 문단.Underline, 문단.Color)
                        등록문단(문단.Align)
                    Else
                        ' For a table, the outer border is registered first as bold with no edge
                        ' letters. 표Xml looks up the same key for the borderFillIDRef of <hp:tbl>.
                        Dim 표 = TryCast(블록, Hwpx표)
                        If 표 Is Nothing Then Continue For
                        등록테두리("", 표.바깥테두리색, False, True, "")
                        Dim rowCnt As Integer = 표.줄들.Count
                        ' The column count comes from the column-width array, not from the cells.
                        ' A Nothing array means 0 columns, so no cell of that table is placed.
                        Dim colCnt As Integer = If(표.열폭 Is Nothing, 0, 표.열폭.Length)
                        ' Header rows are only the leading run of rows flagged 머리행. With rows
                        ' flagged T, T, F, T, headCnt is 2; the fourth row does not count.
                        Dim headCnt As Integer = 0
                        While headCnt < rowCnt AndAlso 표.줄들(headCnt).머리행
                            headCnt += 1
                        End While
                        ' 표Xml 과 같은 차지맵 배치로 칸마다 테두리 키를 정한다.
                        Dim occupied(Math.Max(0, rowCnt - 1), Math.Max(0, colCnt - 1)) As Boolean
                        ' The occupancy grid is declared at least 1×1, so the declaration also
                        ' works for a table with no rows or columns.
                        For ri = 0 To rowCnt - 1
                            Dim ci As Integer = 0
                            For Each cell As Hwpx표칸 In 표.줄들(ri).칸들
                                ' Slots already covered by a row span from above are skipped. If
                                ' row 0 has a cell with RowSpan 2 at column 0, row 1's first cell
                                ' starts at column 1.
                                While ci < colCnt AndAlso occupied(ri, ci)
                                    ci += 1
                                End While
                                ' A cell that finds no free column left in its row is dropped,
                                ' here and in 표Xml alike.
                                If ci >= colCnt Then Exit For

                                ' Spans are clamped to the remaining grid and to at least 1. A
                                ' ColSpan of 5 starting at column 2 of a 4-column table becomes 2,
                                ' and a span of 0 or less becomes 1.
                                Dim cs = Math.Max(1, Math.Min(cell.ColSpan, colCnt - ci))
                                Dim rs = Math.Max(1, Math.Min(cell.RowSpan, rowCnt - ri))
                                Dim 굵은변 As String
                                ' Every slot the cell covers is marked, so later cells in this row
                                ' and in following rows skip those slots.
                                For rr = ri To ri + rs - 1
                                    For cc = ci To ci + cs - 1
                                        occupied(rr, cc) = True
                                    Next
                                Next
                                굵은변 = 변합치기(모서리표(ci, ri, cs, rs, colCnt, rowCnt), cell.굵은변)
                                ' The edge string is L/R/T/B from the cell's position plus any
                                ' letters in the cell's own 굵은변 that are not already present. "H"
                                ' is added when the cell's last covered row is the last header
                                ' row; with two header rows, a cell in row 1 with RowSpan 1 gets
                                ' H.
                                If headCnt > 0 AndAlso (ri + rs = headCnt) Then 굵은변 &= "H"
                                ' A borderless cell drops the position letters and the H and keeps
                                ' only its own 굵은변. Only those sides are drawn, as solid lines in
                                ' the border-fill loop.
                                If cell.테두리없음 Then 굵은변 = If(cell.굵은변, "")
                                등록테두리(cell.배경, cell.테두리색, cell.테두리없음, False, 굵은변)
                                등록문단(cell.가로정렬)
                                ' An empty cell still needs a run, so the 10pt black style that
                                ' 표Xml uses for it is registered here.
                                If cell.줄들.Count = 0 Then 등록글자(10.0F, False, False, "#000000")
                                For Each run As Hwpx칸줄 In cell.줄들
                                    등록글자(run.SizePt, run.Bold, run.Underline, run.Color)
                                Next
                                ' ci moves past the columns just covered, and the next cell then
                                ' skips any occupied slots.
                                ci += cs
                            Next
                        Next
                    End If
                Next

                ' 양식의 구역 정의 문단에 쓸 1pt 기본 글자모양
                등록글자(1.0F, False, False, "#000000")
                If charPool.Count = 0 Then 등록글자(10.0F, False, False, "#000000")

                ' 문단모양이 하나도 없으면 왼쪽 정렬 하나를 등록한다.
                If paraPool.Count = 0 Then 등록문단("LEFT")

                ' ── 2) header: fontface 확장 + charPr/borderFill/paraPr 주입
                '
                ' [글꼴 통일] 각 한글 글꼴 카테고리(hh:fontface) 끝에 함초롬바탕을
                '  기존 글꼴 수(fontCnt)를 id 로 덧붙인다. charPr 의 hh:fontRef 는
                '  카테고리마다 이 id 를 가리켜 모든 문자가 한 글꼴을 쓰게 한다.
                Dim fontById As New Dictionary(Of String, Integer)
                ' One font is appended to each <hh:fontface> list. Its id equals the old fontCnt,
                ' and fontCnt is raised by one; fontCnt="3" becomes fontCnt="4" with the new font
                ' as id 3. The id is recorded per lang for fontRef. The lazy .*? with Singleline
                ' keeps each match inside one fontface element.
                header = Regex.Replace(header,
                    "<hh:fontface lang=""(\w+)"" fontCnt=""(\d+)"">(.*?)</hh:fontface>",
                    Function(fm As Match)
                        Dim lang As String = fm.Groups(1).Value
                        Dim fid As Integer = Integer.Parse(fm.Groups(2).Value)
                        fontById(lang) = fid
                        Dim fontxml As String =
                            "<hh:font id=""" & fid & """ face=""" & 글꼴 &
                            """ type=""TTF"" isEmbedded=""0"">" &
                            "<hh:typeInfo familyType=""FCAT_GOTHIC"" weight=""6"" proportion=""4"" " &
                            "contrast=""0"" strokeVariation=""1"" armStyle=""1"" letterform=""1"" " &
                            "midline=""1"" xHeight=""1""/></hh:font>"
                        Return "<hh:fontface lang=""" & lang & """ fontCnt=""" & (fid + 1) & """>" &
                               fm.Groups(3).Value & fontxml & "</hh:fontface>"
                    End Function,
                    RegexOptions.Singleline)

                ' fontface 에서 덧붙인 글꼴 id 조회 (charPr 의 fontRef 에 사용).
                Dim 글꼴id = Function(lang As String) If(fontById.ContainsKey(lang), fontById(lang), 0)

                ' A language not found among the fontface elements falls back to id 0. The same
                ' fontRef string is shared by every generated charPr.
                Dim fontRefXml As String =
                    "<hh:fontRef hangul=""" & 글꼴id("HANGUL") & """ latin=""" & 글꼴id("LATIN") &
                    """ hanja=""" & 글꼴id("HANJA") & """ japanese=""" & 글꼴id("JAPANESE") &
                    """ other=""" & 글꼴id("OTHER") & """ symbol=""" & 글꼴id("SYMBOL") &
                    """ user=""" & 글꼴id("USER") & """/>"

                Dim sb As New StringBuilder()
                ' charPr elements are written in id order, so the appended list follows the ids
                ' assigned in the pool.
                For Each kv In charPool.OrderBy(Function(x) x.Value)
                    Dim parts = kv.Key.Split("|"c)
                    ' The size field of the key is parsed back and multiplied by 100 for height; a
                    ' key starting with "10.5" gives height 1050.
                    Dim height = CInt(Single.Parse(parts(0)) * 100)
                    Dim b As Boolean = (parts(1) = "1")
                    Dim ul As Boolean = (parts(2) = "1")
                    Dim c As String = parts(3)
                    ' Every generated charPr points at border fill 2. textColor is taken straight
                    ' from the key, which is an empty string when no colour was given.
                    sb.Append("<hh:charPr id=""" & kv.Value & """ height=""" & height &
                        """ textColor=""" & c & """ shadeColor=""none"" " &
                        "useFontSpace=""0"" useKerning=""0"" symMark=""NONE"" " &
                        "borderFillIDRef=""2"">")
                    ' hh:fontRef — 모든 글자를 함초롬바탕(카테고리마다 덧붙인 id)으로 표시.
                    sb.Append(fontRefXml)
                    ' Ratio, spacing, relative size and offset are identical for every language
                    ' and every generated charPr. Only height, colour, bold and underline vary
                    ' between them.
                    sb.Append("<hh:ratio hangul=""95"" latin=""95"" hanja=""95"" japanese=""95"" other=""95"" symbol=""95"" user=""95""/>")
                    sb.Append("<hh:spacing hangul=""-4"" latin=""-4"" hanja=""-4"" japanese=""-4"" other=""-4"" symbol=""-4"" user=""-4""/>")
                    sb.Append("<hh:relSz hangul=""100"" latin=""100"" hanja=""100"" japanese=""100"" other=""100"" symbol=""100"" user=""100""/>")
                    sb.Append("<hh:offset hangul=""0"" latin=""0"" hanja=""0"" japanese=""0"" other=""0"" symbol=""0"" user=""0""/>")
                    ' 굵게 — <hh:bold/> 로 실제 굵게 만든다.
                    If b Then sb.Append("<hh:bold/>")
                    ' 밑줄 — 아래줄(BOTTOM), 모양은 DOUBLE_SLIM.
                    sb.Append("<hh:underline type=""" & If(ul, "BOTTOM", "NONE") &
                        """ shape=""DOUBLE_SLIM"" color=""#000000""/>")
                    ' Strikeout, outline and shadow are written explicitly as off for each charPr.
                    sb.Append("<hh:strikeout shape=""NONE"" color=""#000000""/>")
                    sb.Append("<hh:outline type=""NONE""/>")
                    sb.Append("<hh:shadow type=""NONE"" color=""#C0C0C0"" offsetX=""10"" offsetY=""10""/>")
                    sb.Append("</hh:charPr>")
                Next
                ' 목록에추가 raises itemCnt by the number of new styles and inserts them just before
                ' the closing tag of charProperties.
                header = 목록에추가(header, "charProperties", sb.ToString(), charPool.Count)

                ' 테두리: 선 없음이면 NONE, 아니면 SOLID.
                '  - <hc:fillBrush> 는 배경색이 빈문자열·'#'일 때 생략.
                Dim bfSb As New StringBuilder()
                ' Each key is split back into its fields. The Length checks give a false bold flag
                ' and an empty edge string if fields are missing.
                For Each kv In bfPool.OrderBy(Function(x) x.Value)
                    Dim p = kv.Key.Split("|"c)
                    Dim bg As String = p(0), bc As String = p(1)
                    Dim no As Boolean = (p(2) = "1")
                    Dim 굵게 As Boolean = p.Length > 3 AndAlso (p(3) = "1")
                    Dim 모서리 As String = If(p.Length > 4, p(4), "")
                    Dim tk As String = If(no, "NONE", "SOLID")
                    bfSb.Append("<hh:borderFill id=""" & kv.Value &
                        """ threeD=""0"" shadow=""0"" centerLine=""NONE"" breakCellSeparateLine=""0"">")
                    bfSb.Append("<hh:slash type=""NONE"" Crooked=""0"" isCounter=""0""/>" &
                                "<hh:backSlash type=""NONE"" Crooked=""0"" isCounter=""0""/>")
                    For Each s In {"leftBorder", "rightBorder", "topBorder", "bottomBorder"}
                        ' The first letter of each side name, upper-cased, is checked against the
                        ' edge string: leftBorder→L, rightBorder→R, topBorder→T, bottomBorder→B.
                        Dim sd = s.Substring(0, 1).ToUpperInvariant()
                        ' 두께: 선 없음 0.1 mm, 굵게이거나 모서리에 든 변 0.4 mm, 그 밖 0.12 mm.
                        Dim tw As String =
                            If(no, "0.1 mm",
                            If(굵게 OrElse 모서리.Contains(sd), "0.4 mm", "0.12 mm"))
                        ' A normal cell with edges "LT" gets left and top SOLID 0.4 mm, and right
                        ' and bottom SOLID 0.12 mm. The same cell marked borderless with its own
                        ' edges "B" gets only the bottom side SOLID 0.4 mm; the other sides are
                        ' NONE 0.1 mm.
                        Dim tc As String = tk
                        If no AndAlso 모서리.Contains(sd) Then
                            ' 선 없는 칸이라도 모서리에 든 변은 굵은 실선으로 그린다.
                            tc = "SOLID"
                            tw = "0.4 mm"
                        End If
                        ' This check runs after the edge rule, so a header-bottom cell's bottom
                        ' side becomes DOUBLE_SLIM 0.5 mm even when B is also in its edges.
                        ' Borderless cells never reach it, because their H is stripped earlier and
                        ' no is also checked here.
                        If s = "bottomBorder" AndAlso 모서리.Contains("H") AndAlso (no = False) Then
                            ' 머리행 마지막 줄의 아래선은 두 줄(DOUBLE_SLIM)로 긋는다.
                            tc = "DOUBLE_SLIM"
                            tw = "0.5 mm"
                        End If
                        bfSb.Append("<hh:" & s & " type=""" & tc & """ width=""" & tw &
                            """ color=""" & bc & """/>")
                    Next
                    bfSb.Append("<hh:diagonal type=""SOLID"" width=""0.1 mm"" color=""#000000""/>")
                    ' A fill is written only for a real colour. 색정리 leaves a lone "#" as "#",
                    ' which is why that value is also excluded.
                    If bg <> "" AndAlso bg <> "#" Then
                        bfSb.Append("<hc:fillBrush><hc:winBrush faceColor=""" & bg &
                            """ hatchColor=""#000000"" alpha=""0""/></hc:fillBrush>")
                    End If
                    bfSb.Append("</hh:borderFill>")
                Next
                header = 목록에추가(header, "borderFills", bfSb.ToString(), bfPool.Count)

                ' 문단모양: 양식 0번(기본)을 복제해 정렬만 바꾼 것을 추가
                Dim pm = Regex.Match(header, "<hh:paraPr id=""0"".*?</hh:paraPr>", RegexOptions.Singleline)
                If Not pm.Success Then Return ""
                Dim psb As New StringBuilder()
                For Each kv In paraPool.OrderBy(Function(x) x.Value)
                    Dim p = pm.Value
                    p = p.Replace("<hh:paraPr id=""0""", "<hh:paraPr id=""" & kv.Value & """")
                    p = Regex.Replace(p, "<hh:align horizontal=""\w+""", "<hh:align horizontal=""" & kv.Key & """")
                    ' 격자 맞춤을 끄고 줄간격을 125% 로 둔다.
                    p = p.Replace("snapToGrid=""1""", "snapToGrid=""0""")
                    ' Only a PERCENT-type line-spacing value is replaced with 125. Other spacing
                    ' types are kept as in the template.
                    p = Regex.Replace(p, "(<hh:lineSpacing type=""PERCENT"" value="")\d+", "${1}125")
                    psb.Append(p)
                Next
                header = 목록에추가(header, "paraProperties", psb.ToString(), paraPool.Count)

                ' ── 3) section0: 용지 크기 ─────────────────────────────────
                '  우선순위: 용지폭/높이(명시값) → 용지가로(양식 폭·높이 맞바꿈) → 양식값.
                If 문서.용지폭 > 0 AndAlso 문서.용지높이 > 0 Then
                    ' Explicit width and height take priority and set landscape="WIDELY". The
                    ' pattern needs landscape, width and height in exactly this order on
                    ' <hp:pagePr>; otherwise the section is left unchanged.
                    section = Regex.Replace(section,
                        "<hp:pagePr landscape=""\w+"" width=""\d+"" height=""\d+""",
                        "<hp:pagePr landscape=""WIDELY"" width=""" & 문서.용지폭 &
                        """ height=""" & 문서.용지높이 & """")
                ElseIf 문서.용지가로 Then
                    ' 가로 용지: 양식의 폭과 높이를 맞바꾼다.
                    section = Regex.Replace(section, "<hp:pagePr landscape=""\w+"" width=""(\d+)"" height=""(\d+)""",
                        Function(m As Match) "<hp:pagePr landscape=""WIDELY"" width=""" & m.Groups(2).Value &
                                    """ height=""" & m.Groups(1).Value & """")
                End If

                ' ── [여백지정] 문서 여백값 적용 ──
                '  문서에 여백이 하나라도 있으면 머리말/꼬리말 여백은 0 으로 두고,
                '  왼/오른/위/아래는 문서값(0 이하면 기본 8504/8504/5668/4252)으로 바꾼다.
                If 문서.여백왼 > 0 OrElse 문서.여백오른 > 0 OrElse
                   문서.여백위 > 0 OrElse 문서.여백아래 > 0 Then
                    ' Header and footer margins are zeroed first. Each side then takes the
                    ' document's value if it is positive, else the default in the code; setting
                    ' only 여백왼=7000 gives left 7000 with the other three sides at their defaults.
                    ' The [^/]*? prefix keeps each match inside one <hp:margin .../> element and
                    ' is written back unchanged through group 1.
                    section = Regex.Replace(section, "(<hp:margin[^/]*?)header=""\d+"" footer=""\d+""",
                        Function(m As Match) m.Groups(1).Value & "header=""0"" footer=""0""")
                    section = Regex.Replace(section,
                        "(<hp:margin[^/]*?)left=""\d+"" right=""\d+"" top=""\d+"" bottom=""\d+""",
                        Function(m As Match) m.Groups(1).Value & "left=""" & If(문서.여백왼 > 0, 문서.여백왼, 8504) &
                            """ right=""" & If(문서.여백오른 > 0, 문서.여백오른, 8504) &
                            """ top=""" & If(문서.여백위 > 0, 문서.여백위, 5668) &
                            """ bottom=""" & If(문서.여백아래 > 0, 문서.여백아래, 4252) & """")
                End If

                ' ── 4) 객체 트리 순회 → 본문/표 XML 생성, 끝에 삽입 ────────
                Dim bodySb As New StringBuilder()
                ' This second pass renders blocks in document order. Styles are looked up with the
                ' same key functions used during registration, so a key missing from a pool throws
                ' and ends in an empty result.
                For Each b In 문서.블록들
                    If TypeOf b Is Hwpx문단 Then
                        Dim p = DirectCast(b, Hwpx문단)
                        bodySb.Append(문단Xml(p, charPool(charKey(p.SizePt, p.Bold, p.Underline, p.Color)),
                                              paraPool(정렬정리(p.Align))))
                    ElseIf TypeOf b Is Hwpx표 Then
                        Dim t = DirectCast(b, Hwpx표)
                        bodySb.Append(표Xml(t, charPool, bfPool, paraPool, charKey, bfKey))
                    End If
                Next
                ' The generated body is inserted just before the last </hs:sec>, after the
                ' template's own paragraphs. Anything after that tag in the template is dropped
                ' and replaced by a single closing tag.
                Dim insIdx = section.LastIndexOf("</hs:sec>", StringComparison.Ordinal)
                If insIdx < 0 Then Return ""
                section = section.Substring(0, insIdx) & bodySb.ToString() & "</hs:sec>"

                ' ── 4-b) 양식의 구역 정의 문단(secPr 를 담은 문단) 글자모양 ──
                '  charPrIDRef="0" 을 1pt 기본 글자모양 id 로 바꾼다.
                Dim baseId As Integer = charPool(charKey(1.0F, False, False, "#000000"))
                ' Only a run with charPrIDRef="0" that directly wraps <hp:secPr> is pointed at the
                ' 1pt style id. Table paragraphs from 표Xml also use charPrIDRef="0" but are
                ' followed by <hp:tbl>, so they are left unchanged.
                section = Regex.Replace(section,
                    "(<hp:p [^>]*><hp:run charPrIDRef="")0(""><hp:secPr)",
                    "${1}" & baseId & "${2}")

                파일들("Contents/header.xml") = Encoding.UTF8.GetBytes(header)
                파일들("Contents/section0.xml") = Encoding.UTF8.GetBytes(section)

                ' The target folder is created if needed. A bare file name has an empty directory
                ' part and skips this step.
                Dim 폴더 As String = Path.GetDirectoryName(저장경로)
                If Not String.IsNullOrEmpty(폴더) Then Directory.CreateDirectory(폴더)
                ' FileMode.Create overwrites any existing file at the target path.
                Using fs = New FileStream(저장경로, FileMode.Create, FileAccess.Write)
                    Using zs As New ZipArchive(fs, ZipArchiveMode.Create)
                        Dim order As New List(Of String)(파일들.Keys)
                        ' The mimetype entry is put first and written with NoCompression. The
                        ' other entries follow in the dictionary's key order, all with Optimal
                        ' compression.
                        order.Remove("mimetype")
                        order.Insert(0, "mimetype")
                        For Each k In order
                            Dim cl = If(k = "mimetype", CompressionLevel.NoCompression, CompressionLevel.Optimal)
                            Dim zentry = zs.CreateEntry(k, cl)
                            Using stream = zentry.Open()
                                stream.Write(파일들(k), 0, 파일들(k).Length)
                            End Using
                        Next
                    End Using
                End Using
                Return 저장경로
            Catch
                Return ""
            End Try
        End Function

        ' ═════════════════ id 풀 / 증분 / 주입 ══════════════════════

        Private Shared Function 목록다음id(header As String, 목록 As String) As Integer
            ' Finds the <hh:목록 itemCnt=...> element and returns one past the largest id attribute
            ' anywhere inside it, including ids of nested elements. An empty list gives 0, and a
            ' list not found gives -1.
            Dim m = Regex.Match(header,
                "<hh:" & 목록 & " itemCnt=""\d+"">(.*?)</hh:" & 목록 & ">", RegexOptions.Singleline)
            If Not m.Success Then Return -1
            Dim max As Integer = -1
            For Each mm As Match In Regex.Matches(m.Groups(1).Value, " id=""(\d+)""")
                Dim v As Integer = Integer.Parse(mm.Groups(1).Value)
                If v > max Then max = v
            Next
            Return max + 1
        End Function

        Private Shared Function 목록에추가(header As String, 목록 As String,
                                       추가xml As String, 추가수 As Integer) As String
            ' Inserts 추가xml before the list's closing tag and raises itemCnt by 추가수; itemCnt="7"
            ' plus 3 new items becomes itemCnt="10". Zero additions, or a list not found, leave
            ' the header unchanged.
            If 추가수 = 0 Then Return header
            Dim cm = Regex.Match(header, "<hh:" & 목록 & " itemCnt=""(\d+)"">")
            If Not cm.Success Then Return header
            Dim cur As Integer = Integer.Parse(cm.Groups(1).Value)
            header = header.Remove(cm.Index, cm.Length).Insert(cm.Index, "<hh:" & 목록 & " itemCnt=""" & (cur + 추가수) & """>")
            Dim endTag As String = "</hh:" & 목록 & ">"
            ' The search for the closing tag starts at the opening tag, so the first closing tag
            ' after that position is used.
            Dim closeIdx As Integer = header.IndexOf(endTag, cm.Index, StringComparison.Ordinal)
            If closeIdx < 0 Then Return header
            Return header.Insert(closeIdx, 추가xml)
        End Function

        ' ═════════════════ 객체 트리 → XML ═════════════════════════

        ''' <summary>변 문자열 a 에 b 의 문자 중 a 에 없는 것만 덧붙인다.</summary>
        Private Shared Function 변합치기(a As String, b As String) As String
            ' Nothing counts as empty on either side. For example, a="LT" and b="TB" give "LTB".
            Dim r As String = If(a, "")
            Dim add As String = If(b, "")
            For Each ch In add
                If Not r.Contains(ch) Then r &= ch
            Next
            Return r
        End Function

        ''' <summary>
        ''' 모서리표: 칸 (ci,ri) 의 표 안 위치를 L/R/T/B 모서리로 표현.
        '''   L=왼쪽 열 끝 / R=오른쪽 열 끝 / T=첫 행 / B=마지막 행
        ''' </summary>
        Private Shared Function 모서리표(ci As Integer, ri As Integer, cs As Integer, rs As Integer,
                                     colCnt As Integer, rowCnt As Integer) As String
            ' In a 3×3 table, a cell at column 1, row 2 with single spans gives "B". A cell at
            ' column 0, row 0 with ColSpan 3 gives "LRT". The >= tests suit spans already clamped
            ' to the grid.
            Dim r As String = ""
            If ci = 0 Then r &= "L"
            If ci + cs >= colCnt Then r &= "R"
            If ri = 0 Then r &= "T"
            If ri + rs >= rowCnt Then r &= "B"
            Return r
        End Function

        ''' <summary>
        ''' Writes one paragraph holding a single run with XML-escaped text. The page-break flag
        ''' maps to pageBreak "1" or "0", and every paragraph gets id 0.
        ''' </summary>
        Private Shared Function 문단Xml(p As Hwpx문단, charId As Integer, paraId As Integer) As String
            Return "<hp:p id=""0"" paraPrIDRef=""" & paraId & """ styleIDRef=""0"" " &
                   "pageBreak=""" & If(p.PageBreak, "1", "0") & """ columnBreak=""0"" merged=""0"">" &
                   "<hp:run charPrIDRef=""" & charId & """><hp:t>" & Esc(p.Text) & "</hp:t></hp:run></hp:p>"
        End Function

        ''' <summary>
        ''' 표: &lt;hp:tr&gt; 행 구조로 생성. 줄마다 칸을 차지맵(겹침·rowSpan)으로
        ''' 배치하고, 칸 위치(모서리)와 굵은변으로 셀 테두리를 정한다.
        ''' </summary>
        Private Shared Function 표Xml(t As Hwpx표,
            charPool As Dictionary(Of String, Integer), bfPool As Dictionary(Of String, Integer),
            paraPool As Dictionary(Of String, Integer),
            charKey As Func(Of Single, Boolean, Boolean, String, String),
            bfKey As Func(Of String, String, Boolean, Boolean, String, String)) As String

            ' A table with no column widths or no rows renders nothing, although its outer border
            ' was still registered.
            If t.열폭 Is Nothing OrElse t.열폭.Length = 0 OrElse t.줄들.Count = 0 Then Return ""
            Dim colCnt As Integer = t.열폭.Length
            Dim rowCnt As Integer = t.줄들.Count

            ' Header rows are counted the same way as in the registration pass. The two counts
            ' must agree or the border-fill lookups below fail.
            Dim headCnt As Integer = 0
            While headCnt < rowCnt AndAlso t.줄들(headCnt).머리행
                headCnt += 1
            End While

            ' Table width is the sum of the column widths. Height is the sum of the row heights,
            ' using 282 for any row whose height is not positive; rows of 500, 0 and 300 give
            ' 1082.
            Dim totalW As Integer = t.열폭.Sum()
            Dim 행높이기본 As Integer = 282
            Dim totalH As Integer = t.줄들.Sum(Function(r) If(r.높이 > 0, r.높이, 행높이기본))
            Dim outerBfId As Integer = bfPool(bfKey("", t.바깥테두리색, False, True, ""))

            Dim sb As New StringBuilder()
            ' The table sits inside its own paragraph, whose run uses the template's ids 0 for
            ' paraPrIDRef and charPrIDRef. This paragraph is closed after </hp:tbl>.
            sb.Append("<hp:p id=""0"" paraPrIDRef=""0"" styleIDRef=""0"" pageBreak=""0"" columnBreak=""0"" merged=""0""><hp:run charPrIDRef=""0"">")
            ' repeatHeader is set to "1", and each cell of a row flagged 머리행 is written with
            ' header="1".
            sb.Append("<hp:tbl id=""0"" zOrder=""0"" numberingType=""TABLE"" textWrap=""TOP_AND_BOTTOM"" textFlow=""BOTH_SIDES"" lock=""0"" dropcapstyle=""None"" pageBreak=""CELL"" repeatHeader=""1"" rowCnt=""" & rowCnt & """ colCnt=""" &
                colCnt & """ cellSpacing=""0"" borderFillIDRef=""" & outerBfId & """ noAdjust=""0"">")
            sb.Append("<hp:sz width=""" & totalW & """ widthRelTo=""ABSOLUTE"" height=""" & totalH & """ heightRelTo=""ABSOLUTE"" protect=""0""/>")
            sb.Append("<hp:pos treatAsChar=""0"" affectLSpacing=""0"" flowWithText=""1"" allowOverlap=""0"" holdAnchorAndSO=""0"" vertRelTo=""PARA"" horzRelTo=""PARA"" vertAlign=""TOP"" horzAlign=""LEFT"" vertOffset=""0"" horzOffset=""0""/>")
            sb.Append("<hp:outMargin left=""141"" right=""141"" top=""141"" bottom=""141""/>")
            sb.Append("<hp:inMargin left=""141"" right=""141"" top=""141"" bottom=""141""/>")

            ' This occupancy grid mirrors the registration pass. The early return guarantees at
            ' least one row and one column here.
            Dim occupied(rowCnt - 1, colCnt - 1) As Boolean

            For ri = 0 To rowCnt - 1
                Dim row = t.줄들(ri)
                Dim rowH As Integer = If(row.높이 > 0, row.높이, 행높이기본)
                sb.Append("<hp:tr>")
                Dim ci As Integer = 0

                For Each c In row.칸들
                    While ci < colCnt AndAlso occupied(ri, ci)
                        ci += 1
                    End While
                    ' A cell that finds no free column left is not written, matching the
                    ' registration pass.
                    If ci >= colCnt Then Exit For

                    Dim cs = Math.Max(1, Math.Min(c.ColSpan, colCnt - ci))
                    Dim rs = Math.Max(1, Math.Min(c.RowSpan, rowCnt - ri))
                    For rr = ri To ri + rs - 1
                        For cc = ci To ci + cs - 1
                            occupied(rr, cc) = True
                        Next
                    Next

                    ' Cell width is the sum of the spanned column widths. Height is the row
                    ' height, or with RowSpan > 1 the sum of the spanned rows' heights with the
                    ' same 282 default; RowSpan 2 over rows of 400 and 0 gives 682.
                    Dim w As Integer = 0
                    For k = ci To ci + cs - 1 : w += t.열폭(k) : Next
                    Dim h As Integer = rowH
                    If rs > 1 Then
                        h = 0
                        For rr = ri To ri + rs - 1
                            h += If(t.줄들(rr).높이 > 0, t.줄들(rr).높이, 행높이기본)
                        Next
                    End If

                    ' The edge string is built exactly as in the registration pass, so the bfKey
                    ' lookup finds the id registered there.
                    Dim 굵은변 As String = 변합치기(모서리표(ci, ri, cs, rs, colCnt, rowCnt), c.굵은변)
                    If headCnt > 0 AndAlso (ri + rs = headCnt) Then
                        굵은변 &= "H"
                    End If
                    If c.테두리없음 Then 굵은변 = If(c.굵은변, "")

                    Dim bfId As Integer = bfPool(bfKey(c.배경, c.테두리색, c.테두리없음, False, 굵은변))
                    ' Only the top-left cell at (0,0) carries the table's 필드이름, escaped, as its
                    ' name attribute. Every other cell gets an empty name.
                    Dim field As String = If(ri = 0 AndAlso ci = 0, Esc(If(t.필드이름, "")), "")

                    sb.Append("<hp:tc name=""" & field & """ header=""" & If(row.머리행, "1", "0") &
                        """ hasMargin=""1"" protect=""0"" editable=""1"" dirty=""0"" borderFillIDRef=""" & bfId & """>")
                    sb.Append("<hp:subList id="""" textDirection=""HORIZONTAL"" lineWrap=""BREAK"" " &
                        "vertAlign=""CENTER"" linkListIDRef=""0"" linkListNextIDRef=""0"" " &
                        "textWidth=""0"" textHeight=""0"" hasTextRef=""0"" hasNumRef=""0"">")

                    ' Each text line of the cell becomes its own paragraph with the cell's
                    ' alignment. An empty cell gets one empty paragraph in the 10pt black style
                    ' registered for it.
                    Dim paraId As Integer = paraPool(정렬정리(c.가로정렬))
                    If c.줄들.Count = 0 Then
                        sb.Append("<hp:p id=""0"" paraPrIDRef=""" & paraId &
                            """ styleIDRef=""0"" pageBreak=""0"" columnBreak=""0"" merged=""0"">" &
                            "<hp:run charPrIDRef=""" & charPool(charKey(10.0F, False, False, "#000000")) & """><hp:t></hp:t></hp:run></hp:p>")
                    Else
                        For Each brun In c.줄들
                            Dim cid As Integer = charPool(charKey(brun.SizePt, brun.Bold, brun.Underline, brun.Color))
                            sb.Append("<hp:p id=""0"" paraPrIDRef=""" & paraId &
                                """ styleIDRef=""0"" pageBreak=""0"" columnBreak=""0"" merged=""0"">" &
                                "<hp:run charPrIDRef=""" & cid & """><hp:t>" & Esc(brun.Text) & "</hp:t></hp:run></hp:p>")
                        Next
                    End If
                    sb.Append("</hp:subList>")
                    ' Address, span and size use the placed column ci, not the cell's index in the
                    ' row, so cells after a row-spanned slot are shifted right.
                    sb.Append("<hp:cellAddr colAddr=""" & ci & """ rowAddr=""" & ri & """/>")
                    sb.Append("<hp:cellSpan colSpan=""" & cs & """ rowSpan=""" & rs & """/>")
                    sb.Append("<hp:cellSz width=""" & w & """ height=""" & h & """/>")
                    Dim 정렬 As String = 정렬정리(c.가로정렬)
                    ' Cell margins follow alignment: LEFT gives left 200 and right 200, CENTER
                    ' gives 0 and 0, RIGHT gives 0 and 200. Top and bottom are always 220.
                    Dim mLeft As String = If(정렬 = "LEFT", "200", "0")
                    Dim mRight As String = If(정렬 = "CENTER", "0", "200")
                    sb.Append("<hp:cellMargin left=""" & mLeft & """ right=""" & mRight & """ top=""220"" bottom=""220""/>")
                    sb.Append("</hp:tc>")
                    ci += cs
                Next
                sb.Append("</hp:tr>")
            Next
            sb.Append("</hp:tbl><hp:t/></hp:run></hp:p>")
            Return sb.ToString()
        End Function

        Private Shared Function 정렬정리(a As String) As String
            ' Case and surrounding spaces are ignored. Anything other than CENTER or RIGHT,
            ' including Nothing, becomes LEFT; " center " gives CENTER and "JUSTIFY" gives LEFT.
            Select Case (If(a, "")).Trim().ToUpperInvariant()
                Case "CENTER" : Return "CENTER"
                Case "RIGHT" : Return "RIGHT"
                Case Else : Return "LEFT"
            End Select
        End Function

        ' 색은 앞뒤 공백을 빼고 '#' 을 붙여 대문자로 정리한다.
        Private Shared Function 색정리(c As String) As String
            ' " ff0000 " becomes "#FF0000", and Nothing or blanks become "". This normalization
            ' lets "ff0000" and "#FF0000" share one pool entry.
            Dim s As String = (If(c, "")).Trim()
            If s = "" Then Return ""
            If Not s.StartsWith("#") Then s = "#" & s
            Return s.ToUpperInvariant()
        End Function

        Private Shared Function Esc(s As String) As String
            ' Escapes the four characters that matter in element text and double-quoted
            ' attributes. & is replaced first, so entities added afterwards are not escaped again;
            ' Nothing becomes an empty string.
            If s Is Nothing Then Return ""
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
        End Function
    End Class
End Namespace
