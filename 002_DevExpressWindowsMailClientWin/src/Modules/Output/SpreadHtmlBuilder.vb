' Renders FarPoint Spread sheets as standalone, print-ready HTML pages. Visible cells, merged
' spans, colours, bold, font size and horizontal alignment are copied into inline styles. Build,
' BuildMany and BuildManyFromFragments each write the same skeleton: title, optional subtitle,
' caller-supplied top HTML, then one or more tables from TableHtml or prebuilt fragments. Each
' saves the page as UTF-8 and returns the path, or "" on any failure. TableFragment exposes
' TableHtml on its own so that tables can be collected first and joined later. The pill helpers
' return markup whose script selects a view by writing location.hash.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Modules.Output
    ''' <summary>
    ''' Spread 화면(셀 내용 + 배경색/글자색/정렬/굵기/크기)을 "인쇄용 HTML" 한 벌로 생성한다.
    ''' 엑셀 변환 제외 결과를 HTML 로 보여 줄 때 사용 — 인쇄화면과 동일한 문서 배경으로 렌더된다.
    ''' </summary>
    Public Class SpreadHtmlBuilder

        ''' <summary>단일(페이지 합치기 없는) 화면을 통째로 HTML 파일로 굽는다. 출력 경로 반환.</summary>
        Public Shared Function Build(sheet As SheetView, title As String, subtitle As String,
                                     outPath As String, Optional anchor As String = "",
                                     Optional topHtml As String = "",
                                     Optional generalLeft As Boolean = False) As String
            ' A missing sheet returns the same empty string used for every failure below, and no
            ' file is written.
            If sheet Is Nothing Then Return ""
            Try
                Dim sb As New StringBuilder(65536)
                sb.AppendLine("<!DOCTYPE html><html lang=""ko""><head><meta charset=""utf-8"">")
                sb.Append("<title>").Append(Esc(title)).AppendLine("</title>")
                sb.AppendLine(StyleBlock())
                sb.AppendLine("</head><body>")
                ' The script sets the hash only when the URL has none, so a hash already present
                ' (for example after a pill click) wins over this default anchor.
                If anchor <> "" Then sb.Append("<script>if(!location.hash){location.hash='").Append(anchor).AppendLine("';}</script>")
                sb.Append("<h1>").Append(Esc(title)).AppendLine("</h1>")
                If subtitle <> "" Then sb.Append("<p class=""sub"">").Append(Esc(subtitle)).AppendLine("</p>")
                If topHtml <> "" Then sb.AppendLine(topHtml)
                ' Passing Nothing and -1 means no summary rows are appended to this table;
                ' generalLeft is handed down to StyleAttr for every cell.
                sb.AppendLine(TableHtml(sheet, Nothing, -1, generalLeft))
                sb.AppendLine("</body></html>")
                Dim dir = Path.GetDirectoryName(outPath)
                ' For a bare file name the directory comes back empty (VB treats Nothing as "" in
                ' this comparison too), so nothing is created and the file lands in the current
                ' directory.
                If dir <> "" AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
                ' UTF8Encoding(False) writes no byte-order mark; the meta charset tag in the head
                ' already declares utf-8.
                File.WriteAllText(outPath, sb.ToString(), New UTF8Encoding(False))
                Return outPath
            Catch
                ' Any exception from Spread access or file IO ends up here, so callers must treat
                ' "" as "no file produced".
                Return ""
            End Try
        End Function

        ''' <summary>양식 빵 버튼(필터) 한 줄을 만든다, pickFmt 로 해시를 갱신한다. v25_4.</summary>
        Public Shared Function YangsikPillsHtml(items As IEnumerable(Of Tuple(Of String, String)),
                                                Optional defaultTag As String = "",
                                                Optional disabledTags As IEnumerable(Of String) = Nothing,
                                                Optional label As String = "한글 변환 양식:") As String
            ' Disabled tags are matched case-insensitively; a null entry becomes "", which can
            ' never match because items with an empty tag are skipped below.
            Dim dis As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            If disabledTags IsNot Nothing Then
                For Each t In disabledTags : dis.Add(If(t, "")) : Next
            End If
            Dim sb As New StringBuilder()
            sb.AppendLine("<div style=""margin:0 0 14px;display:flex;gap:10px;align-items:center;flex-wrap:wrap"">")
            sb.AppendLine("<span style=""color:#5a6b80;font-size:10pt"">" & Esc(If(label, "")) & "</span>")
            Dim firstEnabled As String = ""
            For Each t As Tuple(Of String, String) In items
                ' Null items and items without a tag are dropped entirely, not even shown as
                ' disabled.
                If t Is Nothing OrElse If(t.Item1, "") = "" Then Continue For
                ' A disabled item becomes a plain dashed span without the fmt class, so pickFmt
                ' never highlights it and it cannot be clicked.
                If dis.Contains(t.Item1) Then
                    sb.AppendLine("<span title=""양식 파일이 없어 고를 수 없습니다"" style=""padding:7px 18px;border-radius:18px;border:1px dashed #d5dde5;color:#aab6c2;font-size:10.5pt"">" & Esc(t.Item2) & "</span>")
                Else
                    If firstEnabled = "" Then firstEnabled = t.Item1
                    sb.AppendLine("<button type=""button"" class=""fmt"" data-tag=""" & Esc(t.Item1) & """ onclick=""pickFmt('" & t.Item1 & "')"" style=""padding:7px 18px;border-radius:18px;border:1px solid #c3cfda;background:#fff;color:#345;cursor:pointer;font-family:inherit;font-size:10.5pt"">" & Esc(t.Item2) & "</button>")
                End If
            Next
            sb.AppendLine("</div>")
            ' If the default is empty or disabled, the first enabled tag is used instead. Example:
            ' items A, B, C with A disabled and defaultTag "A" gives "B". With nothing enabled the
            ' default becomes "", and the load script highlights no button.
            If defaultTag = "" OrElse dis.Contains(defaultTag) Then defaultTag = firstEnabled
            sb.AppendLine("<script>")
            ' pickFmt writes the hash first and then restyles every .fmt button, so exactly the
            ' buttons whose data-tag equals t get the filled blue look.
            sb.AppendLine("function pickFmt(t){location.hash=t;")
            sb.AppendLine(" document.querySelectorAll('.fmt').forEach(function(b){var on=b.getAttribute('data-tag')===t;")
            sb.AppendLine("  b.style.background=on?'#2982c3':'#fff';b.style.color=on?'#fff':'#334455';")
            sb.AppendLine("  b.style.borderColor=on?'#2982c3':'#c3cfda';b.style.fontWeight=on?'bold':'normal';});}")
            sb.AppendLine("document.addEventListener('DOMContentLoaded',function(){")
            ' On load the decoded hash (first '#' removed) takes priority; only an empty hash
            ' falls back to the server-chosen default.
            sb.AppendLine(" var h=decodeURIComponent(location.hash||'').replace('#','');")
            sb.AppendLine(" pickFmt(h||'" & defaultTag & "');});")
            sb.AppendLine("</script>")
            Return sb.ToString()
        End Function

        ''' <summary>과목 줄 + 양식 줄 두 줄 빵 필터. 각각 한 번 클릭으로 고르고 둘 다 location.hash
        ''' 를 "과목태그.양식태그" 로 세팅한다(해시 변화 = 실제 파일 전환).</summary>
        Public Shared Function TwoRowPillsHtml(subjItems As IEnumerable(Of Tuple(Of String, String)),
                                               fmtItems As IEnumerable(Of Tuple(Of String, String)),
                                               activeSubj As String, activeFmt As String) As String
            Dim sb As New StringBuilder()
            ' Each pill carries class pk plus pk-s or pk-f. Its selected colours are baked in at
            ' render time from activeSubj/activeFmt, not applied by script.
            Dim pill = Function(kind As String, tag As String, label As String, selected As Boolean) _
                "<button type=""button"" class=""pk pk-" & kind & """ data-v=""" & Esc(tag) & """ onclick=""pk('" & kind & "','" & tag & "')"" style=""padding:7px 18px;border-radius:18px;border:1px solid #c3cfda;cursor:pointer;font-family:inherit;font-size:10.5pt;" & If(selected, "background:#2982c3;color:#fff", "background:#fff;color:#345") & """>" & Esc(label) & "</button>"
            sb.AppendLine("<div style=""margin:0 0 8px;display:flex;gap:10px;align-items:center;flex-wrap:wrap"">")
            sb.AppendLine("<span style=""color:#5a6b80;font-size:10pt"">과목:</span>")
            For Each t In subjItems
                ' A subject pill is drawn selected only when its tag equals activeSubj exactly
                ' under VB string comparison.
                sb.AppendLine(pill("s", t.Item1, t.Item2, (activeSubj = t.Item1)))
            Next
            sb.AppendLine("</div>")
            sb.AppendLine("<div style=""margin:0 0 14px;display:flex;gap:10px;align-items:center;flex-wrap:wrap"">")
            sb.AppendLine("<span style=""color:#5a6b80;font-size:10pt"">양식:</span>")
            For Each t In fmtItems
                sb.AppendLine(pill("f", t.Item1, t.Item2, (activeFmt = t.Item1)))
            Next
            sb.AppendLine("</div>")
            sb.AppendLine("<script>")
            ' Both halves are seeded from the current selection so that clicking in one row keeps
            ' the other row's value.
            sb.AppendLine("var pkS='" & activeSubj & "', pkF='" & activeFmt & "';")
            ' pk changes one half and writes "subject.format". Example: pkS "m" and a click on
            ' format "b" gives "#m.b". The buttons are not restyled here, so the highlight only
            ' changes when the page is produced again.
            sb.AppendLine("function pk(kind,v){ if(kind==='s'){pkS=v;}else{pkF=v;} location.hash = pkS + '.' + pkF; }")
            sb.AppendLine("</script>")
            Return sb.ToString()
        End Function

        ''' <summary>단일 화면의 표(table) 부분만 생성한다(CA8: 화면/2페이지 HTML 합치기용).
        ''' 앵커·제목·빵 줄은 넣지 않고, 인쇄용 색·폰트까지 포함한 순수 표 마크업을 돌려준다.</summary>
        Public Shared Function TableFragment(sheet As SheetView) As String
            If sheet Is Nothing Then Return ""
            Try
                ' Uses TableHtml defaults: no summary rows, no label span and General alignment
                ' left to the CSS centre. Any Spread error yields "".
                Return TableHtml(sheet)
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>여러 조각(과목별 빵 패널)을 한 파일로 합쳐 같은 HTML 에 굽는다(→ 한 번에 변환/인쇄).
        ''' parts = 라벨 + 표 마크업. 출력 경로 반환.</summary>
        Public Shared Function BuildManyFromFragments(parts As IEnumerable(Of Tuple(Of String, String)),
                                                      title As String, subtitle As String,
                                                      outPath As String, Optional topHtml As String = "") As String
            Try
                ' Only pre-sizes the buffer for multi-table documents; it is not a limit.
                Dim sb As New StringBuilder(131072)
                sb.AppendLine("<!DOCTYPE html><html lang=""ko""><head><meta charset=""utf-8"">")
                sb.Append("<title>").Append(Esc(title)).AppendLine("</title>")
                sb.AppendLine(StyleBlock())
                sb.AppendLine("</head><body>")
                sb.Append("<h1>").Append(Esc(title)).AppendLine("</h1>")
                If subtitle <> "" Then sb.Append("<p class=""sub"">").Append(Esc(subtitle)).AppendLine("</p>")
                If topHtml <> "" Then sb.AppendLine(topHtml)
                For Each p As Tuple(Of String, String) In parts
                    ' A part with empty markup is skipped together with its heading; a part with
                    ' no label gets no h2.
                    If p Is Nothing OrElse If(p.Item2, "") = "" Then Continue For
                    If p.Item1 <> "" Then sb.Append("<h2>").Append(Esc(p.Item1)).AppendLine("</h2>")
                    ' The label is escaped, but the markup is inserted verbatim as HTML, which is
                    ' what lets TableFragment output pass through intact.
                    sb.AppendLine(p.Item2)
                Next
                sb.AppendLine("</body></html>")
                Dim dir = Path.GetDirectoryName(outPath)
                If dir <> "" AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
                File.WriteAllText(outPath, sb.ToString(), New UTF8Encoding(False))
                Return outPath
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>여러 화면을 한 문서에 묶는다. sides 를 주면 첫 화면 본문 옆으로 들어감,
        ''' 나머지는 페이지 브레이크로 이어짐.</summary>
        Public Shared Function BuildMany(sheets As IEnumerable(Of Tuple(Of SheetView, String)),
                                         title As String, subtitle As String,
                                         outPath As String, Optional sideHtml As String = "",
                                         Optional topHtml As String = "",
                                         Optional mainExtraRows As List(Of AlignedRow) = Nothing,
                                         Optional mainLabelSpanUpTo As Integer = -1,
                                         Optional altViewHtml As String = "") As String
            Try
                Dim sb As New StringBuilder(131072)
                sb.AppendLine("<!DOCTYPE html><html lang=""ko""><head><meta charset=""utf-8"">")
                sb.Append("<title>").Append(Esc(title)).AppendLine("</title>")
                sb.AppendLine(StyleBlock())
                sb.AppendLine("</head><body>")
                sb.Append("<h1>").Append(Esc(title)).AppendLine("</h1>")
                If subtitle <> "" Then sb.Append("<p class=""sub"">").Append(Esc(subtitle)).AppendLine("</p>")
                If topHtml <> "" Then sb.AppendLine(topHtml)
                ' Null tuples and null sheets are filtered out first, so list(0) below is always a
                ' real sheet.
                Dim list = New List(Of Tuple(Of SheetView, String))()
                For Each t In sheets
                    If t IsNot Nothing AndAlso t.Item1 IsNot Nothing Then list.Add(t)
                Next
                ' With an alternate view, all normal content is wrapped in viewNormal, which is
                ' closed again just before viewWeekly opens.
                If altViewHtml <> "" Then sb.AppendLine("<div id=""viewNormal"">")
                ' The side-by-side layout needs both side HTML and at least one sheet; otherwise
                ' every sheet is emitted in sequence with page breaks.
                If sideHtml <> "" AndAlso list.Count > 0 Then
                    ' 첫 화면: 좌측에 본문, 옆으로 삽입표 + 안내문 배치.
                    sb.AppendLine("<div style=""display:flex;gap:18px;align-items:flex-start"">")
                    sb.AppendLine("<div style=""flex:0 0 auto"">")
                    If list(0).Item2 <> "" Then sb.Append("<h2>").Append(Esc(list(0).Item2)).AppendLine("</h2>")
                    ' Only the first sheet receives the summary rows and label span.
                    sb.AppendLine(TableHtml(list(0).Item1, mainExtraRows, mainLabelSpanUpTo))
                    sb.AppendLine("</div>")
                    sb.AppendLine("<div style=""flex:0 0 auto;display:flex;flex-direction:column;gap:14px"">")
                    sb.AppendLine(sideHtml)
                    ' Every remaining sheet is stacked in the right-hand column under sideHtml,
                    ' with no page breaks and no summary rows.
                    For k As Integer = 1 To list.Count - 1
                        sb.AppendLine("<div>")
                        If list(k).Item2 <> "" Then sb.Append("<h2>").Append(Esc(list(k).Item2)).AppendLine("</h2>")
                        sb.AppendLine(TableHtml(list(k).Item1))
                        sb.AppendLine("</div>")
                    Next
                    sb.AppendLine("</div>")
                    sb.AppendLine("</div>")
                Else
                    Dim first = True
                    For Each t In list
                        ' A break div goes before every sheet except the first; the .pagebreak
                        ' rule in StyleBlock forces a new printed page there.
                        If Not first Then sb.AppendLine("<div class=""pagebreak""></div>")
                        If t.Item2 <> "" Then sb.Append("<h2>").Append(Esc(t.Item2)).AppendLine("</h2>")
                        ' mainLabelSpanUpTo is passed to every sheet, but TableHtml only uses it
                        ' when summary rows are present, and only the first sheet gets those.
                        sb.AppendLine(TableHtml(t.Item1, If(first, mainExtraRows, Nothing), mainLabelSpanUpTo))
                        first = False
                    Next
                End If
                ' 주간조회 전환 패널 — 해시(#...weekly)로 위/아래를 보였다 숨긴다(일반/주간은 같은 파일).
                If altViewHtml <> "" Then
                    sb.AppendLine("</div>")
                    sb.AppendLine("<div id=""viewWeekly"" style=""display:none"">")
                    sb.AppendLine(altViewHtml)
                    sb.AppendLine("</div>")
                    ' syncView shows the weekly panel whenever the hash contains "weekly"
                    ' anywhere, and the normal panel otherwise. It runs once immediately (both
                    ' divs are already parsed at this point) and again on every hashchange.
                    sb.AppendLine("<script>" &
                        "function syncView(){var w=location.hash.indexOf('weekly')>=0;" &
                        "var n=document.getElementById('viewNormal'),k=document.getElementById('viewWeekly');" &
                        "if(n)n.style.display=w?'none':'';if(k)k.style.display=w?'':'none';}" &
                        "window.addEventListener('hashchange',syncView);syncView();</script>")
                End If
                sb.AppendLine("</body></html>")
                Dim dir = Path.GetDirectoryName(outPath)
                If dir <> "" AndAlso Not Directory.Exists(dir) Then Directory.CreateDirectory(dir)
                File.WriteAllText(outPath, sb.ToString(), New UTF8Encoding(False))
                Return outPath
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' One summary row appended under a table. Label is drawn right-aligned across the label
        ''' span. Values is keyed by sheet column index, not visible position. Bold applies to every
        ''' cell of the row, and Color is written into each cell's CSS as given.
        ''' </summary>
        Public Class AlignedRow
            Public Label As String = ""
            Public Values As New Dictionary(Of Integer, String)() ' 열 인덱스 → 표시 문자열
            Public Bold As Boolean = False
            Public Color As String = ""
        End Class

        ''' <summary>
        ''' Builds one table in four steps: pick visible columns and rows, write column widths, emit
        ''' cells while resolving merged spans against the visible set, then append any summary rows
        ''' aligned to the same visible columns.
        ''' </summary>
        Private Shared Function TableHtml(sheet As SheetView,
                                          Optional extraRows As List(Of AlignedRow) = Nothing,
                                          Optional labelSpanUpTo As Integer = -1,
                                          Optional generalLeft As Boolean = False) As String
            Dim sb As New StringBuilder(32768)

            ' 표시되는 열만 (화면에서 숨긴 열은 제외 — 단순화·충실함)
            Dim cols As New List(Of Integer)()
            ' A column is kept only if it is Visible and its width is positive. If reading the
            ' width fails, the width stays 0 and the column is dropped.
            For c = 0 To sheet.ColumnCount - 1
                Dim w As Integer = 0
                Try : w = CInt(sheet.Columns(c).Width) : Catch : End Try
                Dim vis As Boolean = True
                Try : vis = sheet.Columns(c).Visible : Catch : End Try
                If vis AndAlso w > 0 Then cols.Add(c)
            Next
            Dim rows As New List(Of Integer)()
            ' Rows are filtered only by Visible; their height is not checked.
            For r = 0 To sheet.RowCount - 1
                Dim vis As Boolean = True
                Try : vis = sheet.Rows(r).Visible : Catch : End Try
                If vis Then rows.Add(r)
            Next
            ' With no visible row or column, a placeholder paragraph replaces the whole table, and
            ' summary rows are not drawn either.
            If cols.Count = 0 OrElse rows.Count = 0 Then Return "<p>보여 줄 내용이 없습니다.</p>"

            ' Holds "row,column" keys of cells already covered by an emitted span, so they produce
            ' no td of their own.
            Dim skip As New HashSet(Of String)()
            Dim colSet As New HashSet(Of Integer)(cols)
            Dim rowSet As New HashSet(Of Integer)(rows)

            sb.AppendLine("<table>")
            ' 열 너비 — 화면에서 넓히면 인쇄에서도 같이 넓어지도록 px 로 명시
            sb.Append("<colgroup>")
            For Each c In cols
                Dim w As Integer = 24
                Try : w = CInt(sheet.Columns(c).Width) : Catch : End Try
                ' Screen width is scaled by 0.75 and clamped to at least 16. Example: 100 → 75px;
                ' 20 → 15 → 16.
                sb.Append("<col style=""width:").Append(Math.Max(16, CInt(w * 0.75))).Append("px"">")
            Next
            sb.AppendLine("</colgroup>")

            For Each r In rows
                sb.Append("<tr>")
                For Each c In cols
                    ' Covered cells are skipped because their area is already taken by a
                    ' rowspan/colspan emitted earlier.
                    If skip.Contains(r & "," & c) Then Continue For
                    Dim rs As Integer = 1, cs As Integer = 1
                    Dim [partial] As Boolean = False
                    Dim tr As Integer = r, tc As Integer = c
                    Try
                        Dim sp As CellRange = sheet.GetSpanCell(r, c)
                        If sp IsNot Nothing Then
                            ' This cell is inside a span but is not its top-left anchor. A visible
                            ' anchor lies in an earlier row, or earlier in this row, so it was
                            ' already emitted and this cell is skipped. If the anchor is hidden,
                            ' this cell is drawn instead, using the anchor's text.
                            If sp.Row <> r OrElse sp.Column <> c Then
                                If rowSet.Contains(sp.Row) AndAlso colSet.Contains(sp.Column) Then
                                    skip.Add(r & "," & c)
                                    Continue For
                                Else
                                    ' Partial cells are never added to skip, so every visible cell
                                    ' of a span with a hidden anchor gets its own 1x1 td repeating
                                    ' the anchor's text.
                                    [partial] = True
                                    tr = sp.Row : tc = sp.Column
                                End If
                            End If
                            If Not [partial] Then
                                ' Math.Max guards against a span reporting zero rows or columns.
                                Dim sr As Integer = Math.Max(1, sp.RowCount)
                                Dim sc As Integer = Math.Max(1, sp.ColumnCount)
                                ' Only visible rows and columns count toward the emitted span.
                                ' Example: a span over columns 4–6 with column 5 hidden gives cs =
                                ' 2, so colspan="2".
                                rs = 0 : cs = 0
                                For r2 = r To r + sr - 1
                                    If rowSet.Contains(r2) Then rs += 1
                                Next
                                For c2 = c To c + sc - 1
                                    If colSet.Contains(c2) Then cs += 1
                                Next
                                If rs < 1 Then rs = 1
                                If cs < 1 Then cs = 1
                                ' Every other cell in the span is marked, hidden ones included;
                                ' hidden ones are never visited, so that is harmless.
                                For r2 = r To r + sr - 1
                                    For c2 = c To c + sc - 1
                                        If r2 <> r OrElse c2 <> c Then skip.Add(r2 & "," & c2)
                                    Next
                                Next
                            End If
                        End If
                    Catch
                    End Try
                    Dim txt As String = ""
                    ' Text comes from the anchor (tr, tc), but the style below still comes from
                    ' the visible cell (r, c) itself.
                    Try : txt = If(sheet.Cells(tr, tc).Text, "") : Catch : End Try
                    sb.Append("<td").Append(SpanAttr(rs, cs)).Append(StyleAttr(sheet, r, c, generalLeft)).Append(">")
                    ' helper 표가 만든 여러 줄(vbLf)·선행공백(공백*n)을 살려서 그대로 냄.
                    ' vbCrLf 는 먼저, 단독 vbLf 도 <br> 로. pre-wrap 이니 연속 공백은 별도 치환 없이 보존됨.
                    sb.Append(If(txt.Trim() = "", "&nbsp;", Esc(txt).Replace(vbCrLf, "<br>").Replace(vbLf, "<br>")))
                    sb.Append("</td>")
                Next
                sb.AppendLine("</tr>")
            Next

            ' 합계행 등 행을 합치지 않고, 표시 열에 정렬 반영해 그린다. v25_4.
            If extraRows IsNot Nothing AndAlso extraRows.Count > 0 Then
                ' The label spans the visible columns whose index is at most labelSpanUpTo.
                ' Example: visible columns 0, 2, 3, 5 with labelSpanUpTo 3 gives labSpan 3, and
                ' only column 5 receives a value cell.
                Dim labSpan As Integer = 0
                For Each c In cols
                    If c <= labelSpanUpTo Then labSpan += 1
                Next
                ' The label always takes at least one cell, in place of the first visible column.
                If labSpan < 1 Then
                    labSpan = 1
                    ' Pointing labelSpanUpTo at the first visible column makes the value loop skip
                    ' exactly that column, so each summary row still has as many cells as the
                    ' table has visible columns. The change is local to this call.
                    labelSpanUpTo = cols(0)
                End If
                For Each er As AlignedRow In extraRows
                    sb.Append("<tr>")
                    ' The same style string is used for the label and value cells. Value cells set
                    ' no text-align, so they take the centred td default from StyleBlock.
                    Dim est As String = "background:#f2f6fb;font-size:9.5pt;" &
                        If(er.Bold, "font-weight:700;", "") &
                        If(er.Color <> "", "color:" & er.Color & ";", "")
                    sb.Append("<td colspan=""").Append(labSpan).Append(""" style=""").Append(est).Append("text-align:right;padding-right:10px"">").Append(Esc(er.Label)).Append("</td>")
                    For Each c In cols
                        If c <= labelSpanUpTo Then Continue For
                        Dim v As String = ""
                        ' A missing key gives a blank cell; values for hidden columns or for
                        ' columns under the label are never drawn.
                        If Not er.Values.TryGetValue(c, v) Then v = ""
                        sb.Append("<td style=""").Append(est).Append(""">").Append(If(v.Trim() = "", "&nbsp;", Esc(v))).Append("</td>")
                    Next
                    sb.AppendLine("</tr>")
                Next
            End If
            sb.AppendLine("</table>")
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' A 1 yields no attribute, so ordinary cells stay as plain td.
        ''' </summary>
        Private Shared Function SpanAttr(rs As Integer, cs As Integer) As String
            Dim s As String = ""
            If rs > 1 Then s &= " rowspan=""" & rs & """"
            If cs > 1 Then s &= " colspan=""" & cs & """"
            Return s
        End Function

        ''' <summary>
        ''' Only non-default looks are written: white backgrounds, black text and transparent or
        ''' empty colours are skipped so that the stylesheet defaults apply. Whatever was appended
        ''' before an exception is kept.
        ''' </summary>
        Private Shared Function StyleAttr(sheet As SheetView, r As Integer, c As Integer, Optional generalLeft As Boolean = False) As String
            Dim sb As New StringBuilder()
            Try
                Dim spreadCell As Cell = sheet.Cells(r, c)
                ' 배경/글자색 — 의미 있는(비어 있지 않고 투명하지 않은) 색만 적용
                Dim bg As Color = spreadCell.BackColor
                ' A > 0 excludes fully transparent colours; alpha is otherwise ignored because Hex
                ' writes RGB only.
                If Not bg.IsEmpty AndAlso bg <> Color.White AndAlso bg.A > 0 Then sb.Append("background:").Append(Hex(bg)).Append(";")
                Dim fg As Color = spreadCell.ForeColor
                If Not fg.IsEmpty AndAlso fg <> Color.Black AndAlso fg.A > 0 Then sb.Append("color:").Append(Hex(fg)).Append(";")
                ' 굵기/크기
                Dim f As Font = spreadCell.Font
                If f IsNot Nothing Then
                    If f.Bold Then sb.Append("font-weight:700;")
                    ' CInt rounds the point size, for example 9.75pt → 10pt.
                    sb.Append("font-size:").Append(CInt(f.SizeInPoints)).Append("pt;")
                End If
                ' 가로 정렬 — 기본(General)은 화면과 같이 둔다.
                ' 표준표는 양쪽 다 열 머리의 '가운데' 지정으로 찍히므로, 기본 정렬이면
                ' 화면처럼 가운데로 읽게 한다(text-align:center).
                ' 합계표는 화면(엑셀 원본)과 같이 기본 정렬 = 왼쪽(열 머리가 오른쪽이면
                ' 화면이 조용히 왼쪽으로 떨어지는 관례 — 소정근로 '월 급여' 등).
                ' 둘 다 명시값(좌/우/가운데)은 그대로 따른다.
                Select Case spreadCell.HorizontalAlignment
                    Case CellHorizontalAlignment.Center : sb.Append("text-align:center;")
                    Case CellHorizontalAlignment.Right : sb.Append("text-align:right;")
                    Case CellHorizontalAlignment.Left : sb.Append("text-align:left;")
                    ' For General or any other value, no text-align is written unless generalLeft
                    ' is set, so the td default from StyleBlock (centre) applies.
                    Case Else
                        If generalLeft Then sb.Append("text-align:left;")
                End Select
                ' 연속 공백으로 주석 라인업 하는 화면(본봉표·가산금표 등) — 공백을 그대로 살려 표시.
                Dim txt As String = ""
                Try : txt = If(spreadCell.Text, "") : Catch : End Try
                ' Three consecutive spaces switch the cell to pre and monospace. Because this
                ' text-align comes later in the same style, it overrides any alignment written
                ' above.
                If txt.Contains("   ") Then sb.Append("white-space:pre;font-family:Consolas,'Courier New',monospace;text-align:left;")
            Catch
            End Try
            ' An empty builder means no style attribute at all.
            Return If(sb.Length = 0, "", " style=""" & sb.ToString() & """")
        End Function

        ''' <summary>
        ''' Example: R=41, G=130, B=195 gives "#2982C3"; alpha is dropped.
        ''' </summary>
        Private Shared Function Hex(c As Color) As String
            Return "#" & c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
        End Function

        Private Shared Function Esc(s As String) As String
            ' Only &, < and > are replaced; a null input gives "".
            If s Is Nothing Then Return ""
            ' & must be replaced first, or the &lt; and &gt; just produced would turn into
            ' &amp;lt; and &amp;gt;.
            Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
        End Function

        ''' <summary>
        ''' Returns the CSS shared by every builder. td centres text by default, which is why
        ''' StyleAttr leaves General alignment alone. Inline cell backgrounds override the even-row
        ''' stripe, because inline styles beat stylesheet rules. In print, the page background and
        ''' stripes turn white.
        ''' </summary>
        Private Shared Function StyleBlock() As String
            ' 인쇄 색을 화면에 그대로 반영 — Spread 에 입힌 background/font-weight/font-size 가 인라인
            ' 스타일로 나간다. @page landscape 는 유지. 화면용 배경(#eef2f6 등)과 보더는 유지하고,
            ' @media print 에서 머리/본문 색을 인쇄용으로 변경한다(실제 인쇄 시 흰 바탕).
            Return "<style>" &
                "@page{size:A4 landscape;margin:10mm;}" &
                "body{font-family:'맑은 고딕',Malgun Gothic,sans-serif;margin:0;padding:24px 28px;background:#eef2f6;color:#26313c;}" &
                "h1{font-size:18pt;margin:0 0 3px;color:#173a5e;padding-left:12px;border-left:6px solid #2982c3;line-height:1.25;}" &
                "h2{font-size:13pt;margin:24px 0 8px;color:#164a8c;padding-left:10px;border-left:4px solid #8fb8dd;}" &
                "p.sub{margin:0 0 16px;color:#5a6b80;font-size:10pt;padding-left:18px;}" &
                "table{border-collapse:collapse;width:auto;margin:0 0 10px;table-layout:fixed;background:#fff;border:1px solid #c3cfda;box-shadow:0 2px 10px rgba(15,40,70,.08);}" &
                "td{border:1px solid #dde5ec;padding:5px 6px;font-size:9.5pt;word-break:keep-all;vertical-align:middle;text-align:center;}" &
                "tr:nth-child(even) td{background:#f7fafc;}" &
                ".pagebreak{page-break-before:always;}" &
                "@media print{" &
                "body{background:#fff;margin:0;padding:0;} " &
                "h1{font-size:15pt;border-left-width:5px;} " &
                "table{box-shadow:none;} " &
                "tr:nth-child(even) td{background:#fff;}" &
                "}" &
                "</style>"
        End Function

    End Class
End Namespace
