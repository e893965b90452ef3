' Draws a day, week or month calendar view of the yearly timetable sheet, and attaches curriculum
' text to each subject cell. On each paint, BuildOccMap walks the sheet and gives every recognised
' subject cell a running occurrence number within its code and semester. MvCellContent uses that
' number as an index into the curriculum rows that GetCurriRowsCal parses from the database JSON
' and caches in mvCurriCache. MultiHost_Paint clears the hit-test lists and arrow rectangles, then
' lets the view routines refill them. DrawNavBar, FillRound and MvRoundPath are drawing helpers
' that the view routines share.
Imports System.IO
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm


        ''' <summary>
        ''' Returns a map from calendar day to the trimmed "휴일명" text for the current thak. Keys use
        ''' .Date, so any time part is dropped, and a later row for the same day overwrites an
        ''' earlier one.
        ''' </summary>
        Private Function BuildHolNameMap() As Dictionary(Of Date, String)
            Dim m As New Dictionary(Of Date, String)
            Try
                Dim dt As DataTable = EasyEduDb.Get공휴일(thak)
                If dt IsNot Nothing Then
                    For Each r As DataRow In dt.Rows
                        Dim d As Date
                        ' Dots become dashes before parsing, so dotted date text can be read by
                        ' Date.TryParse. Rows whose "날짜" still fails to parse are skipped.
                        If Date.TryParse(r("날짜").ToString().Replace(".", "-"), d) Then
                            m(d.Date) = r("휴일명").ToString().Trim()
                        End If
                    Next
                End If
            Catch
            End Try
            ' On any exception the map holds the rows read so far, which may be none.
            Return m
        End Function
        ''' <summary>
        ''' Finds the sheet row and the first column of the weekday block for a date. (DayOfWeek +
        ''' 6) Mod 7 makes Monday 0. For example, Wednesday (3) gives 2 and Sunday (0) gives 6.
        ''' Weekend days (5 and 6) and dates with no week row return False, and gridRow and baseCol
        ''' may then be left unset.
        ''' </summary>
        Private Function GridLocOf(d As Date, ByRef gridRow As Integer, ByRef dayIdx As Integer, ByRef baseCol As Integer) As Boolean
            dayIdx = (CInt(d.DayOfWeek) + 6) Mod 7
            If dayIdx > 4 Then Return False
            gridRow = FindWeekRow(d)
            If gridRow < 0 Then Return False
            baseCol = dayCols(dayIdx)
            Return True
        End Function
        ''' <summary>
        ''' Acts as a whitelist. Each listed code returns itself, except "창", which returns "종". Any
        ''' other text, including empty text, returns "", and BuildOccMap then skips the cell.
        ''' </summary>
        Private Function MapCurriCode(val As String) As String
            Select Case val
                Case "국" : Return "국"
                Case "수" : Return "수"
                Case "바" : Return "바"
                Case "슬" : Return "슬"
                Case "즐" : Return "즐"
                Case "통" : Return "통"
                Case "창" : Return "종"
                Case "자" : Return "자"
                Case "동" : Return "동"
                Case "진" : Return "진"
                Case "입" : Return "입"
                Case "학" : Return "학"
                Case "도" : Return "도"
                Case "사" : Return "사"
                Case "과" : Return "과"
                Case "체" : Return "체"
                Case "음" : Return "음"
                Case "미" : Return "미"
                Case "영" : Return "영"
                Case "실" : Return "실"
                Case "정" : Return "정"
                Case "보" : Return "보"
                Case "한" : Return "한"
                Case "독" : Return "독"
                Case "환" : Return "환"
                Case "외" : Return "외"
                Case "인" : Return "인"
                Case "문" : Return "문"
                Case Else : Return ""
            End Select
        End Function
        ''' <summary>
        ''' Rebuilds mvOccMap from scratch, keyed "row_col", with the tuple (code, semester,
        ''' occurrence). Cells are counted in sheet order: row by row, Monday to Friday, then by
        ''' column offset. Occurrence numbers are 1-based, so the nth cell with a code in a semester
        ''' matches the nth curriculum row for that code.
        ''' </summary>
        Private Sub BuildOccMap()
            mvOccMap.Clear()
            Try
                Dim sh = Spread.ActiveSheet
                ' When thak is 2 or less and chkBaSeulJeul is unchecked, "바", "슬" and "즐" are
                ' counted under "통" and share one sequence.
                Dim single1 As Boolean = (thak <= 2 AndAlso (Not chkBaSeulJeul.Checked))
                Dim sem1Cnt As New Dictionary(Of String, Integer)
                Dim sem2Cnt As New Dictionary(Of String, Integer)

                ' Data rows start at row 2. A row with no week Monday is skipped.
                For dataRow As Integer = 2 To sh.RowCount - 1
                    Dim rowDate As Date? = WeekMonday(sh, dataRow)
                    If Not rowDate.HasValue Then Continue For
                    For di As Integer = 0 To 4
                        Dim d As Date = rowDate.Value.AddDays(di)
                        ' March to July is semester 1, and every other month is semester 2. For
                        ' example, a September day gives 2.
                        Dim sem As Integer = If(d.Month >= 3 AndAlso d.Month <= 7, 1, 2)
                        Dim bc As Integer = dayCols(di)
                        For oc As Integer = 0 To 9
                            Dim c As Integer = bc + oc
                            ' Each weekday block has at most 10 columns from dayCols(di), cut off
                            ' at the sheet edge or at COL_BIGO.
                            If c >= sh.ColumnCount OrElse c >= COL_BIGO Then Exit For
                            Dim code As String = MapCurriCode(SafeGetText(sh, dataRow, c).Trim())
                            If code = "" Then Continue For
                            Dim normCode As String = code
                            If single1 AndAlso (code = "바" OrElse code = "슬" OrElse code = "즐") Then
                                normCode = "통"
                            End If
                            Dim dict = If(sem = 1, sem1Cnt, sem2Cnt)
                            ' For example, the third "국" cell in semester 1 gets occ 3.
                            Dim occ As Integer = If(dict.ContainsKey(normCode), dict(normCode), 0) + 1
                            dict(normCode) = occ
                            mvOccMap(CStr(dataRow) & "_" & CStr(c)) = Tuple.Create(normCode, sem, occ)
                        Next
                    Next
                Next
            Catch
            End Try
        End Sub
        ''' <summary>
        ''' Returns the curriculum rows for a code and semester, cached under "code|1학기" or
        ''' "code|2학기". Empty results are cached as well, so a failed or empty fetch is not asked
        ''' for again while the cache entry exists.
        ''' </summary>
        Private Function GetCurriRowsCal(code As String, sem As Integer) As List(Of String())
            Dim semH As String = If(sem = 1, "1학기", "2학기")
            Dim ck As String = code & "|" & semH
            Dim cached As List(Of String()) = Nothing
            If mvCurriCache.TryGetValue(ck, cached) Then Return cached
            Dim result As New List(Of String())
            Try
                Dim isCh As Boolean = CurriculumSeedBuilder.IsChangcheCode(code)
                Dim colMap As Dictionary(Of String, Integer) = _
                If(isCh, CurriculumSeedBuilder.CurriChangcheColMap, CurriculumSeedBuilder.CurriSubjectColMap)
                Dim json As String = EasyEduDb.Get교육과정2(thak, semH, code, AppSettings.gYear)
                ' A null or empty reply, or one of 10 characters or fewer, counts as no data.
                If String.IsNullOrEmpty(json) OrElse json.Length <= 10 Then
                    mvCurriCache(ck) = result : Return result
                End If
                Dim rowsKey As String = """rows"":["
                Dim ri As Integer = json.IndexOf(rowsKey)
                If ri < 0 Then mvCurriCache(ck) = result : Return result
                Dim idx As Integer = ri + rowsKey.Length : Dim ridx As Integer = 0
                While idx < json.Length
                    ' Skips whitespace and commas between row objects. Any other character that is
                    ' not '{', such as the closing ']', ends the walk.
                    While idx < json.Length AndAlso (json(idx) = " "c OrElse json(idx) = ","c _
                                                        OrElse json(idx) = ControlChars.Cr _
                                                        OrElse json(idx) = ControlChars.Lf _
                                                        OrElse json(idx) = ControlChars.Tab) : idx += 1 : End While
                    If idx >= json.Length OrElse json(idx) <> "{"c Then Exit While
                    ' FindMatchingBrace gives the index of the object's closing brace, and a
                    ' negative result stops parsing.
                    Dim bEnd As Integer = CurriculumGridJson.FindMatchingBrace(json, idx)
                    If bEnd < 0 Then Exit While
                    Dim objS As String = json.Substring(idx, bEnd - idx + 1) : idx = bEnd + 1
                    Dim cells() As String = CurriculumGridJson.ExtractJsonArray(objS, "cells")
                    ' ridx counts every object, and the first one (index 0) is always dropped,
                    ' whatever it contains.
                    Dim rid As Integer = ridx : ridx += 1
                    If rid = 0 Then Continue While
                    If cells Is Nothing OrElse cells.Length = 0 Then Continue While
                    Dim hasData As Boolean = False
                    ' A row is kept only if "ju", "de" or "so" is non-empty. Result indices
                    ' therefore count only rows with content, which is what the occurrence numbers
                    ' index into.
                    For Each k In New String() {"ju", "de", "so"}
                        If CellValueOf(cells, colMap, k) <> "" Then hasData = True : Exit For
                    Next
                    If Not hasData Then Continue While
                    result.Add(cells)
                End While
            Catch
            End Try
            ' If an exception occurs, whatever was collected before it is still cached and
            ' returned.
            mvCurriCache(ck) = result
            Return result
        End Function
        ''' <summary>
        ''' Looks up a column index by key and returns the trimmed cell. A missing key, an
        ''' out-of-range index or a Nothing cell gives "".
        ''' </summary>
        Private Function CellValueOf(cells As String(), colMap As Dictionary(Of String, Integer), key As String) As String
            If cells Is Nothing Then Return ""
            Dim ci As Integer = -1
            If colMap.TryGetValue(key, ci) AndAlso ci >= 0 AndAlso ci < cells.Length _
                Then Return If(cells(ci), "").Trim()
            Return ""
        End Function
        ''' <summary>
        ''' Resolves a sheet cell to its curriculum row through the occurrence tuple. The 3rd
        ''' occurrence reads rows(2). When a code has more cells than curriculum rows, the later
        ''' cells get five empty strings.
        ''' </summary>
        Private Function MvCellContent(r As Integer, c As Integer) As String()
            ' 반환: [주제목, 차시, 세부제목, 설계소제목, 단원제목]  (항상 5개)
            Dim e5 = New String() {"", "", "", "", ""}
            Dim occTup As Tuple(Of String, Integer, Integer) = Nothing
            If Not mvOccMap.TryGetValue(CStr(r) & "_" & CStr(c), occTup) Then Return e5
            Dim rows = GetCurriRowsCal(occTup.Item1, occTup.Item2)
            Dim ri As Integer = occTup.Item3 - 1
            If ri < 0 OrElse ri >= rows.Count Then Return e5

            Dim cells = rows(ri)
            Dim isCh As Boolean = CurriculumSeedBuilder.IsChangcheCode(occTup.Item1)
            Dim cm = If(isCh, CurriculumSeedBuilder.CurriChangcheColMap, _
                                 CurriculumSeedBuilder.CurriSubjectColMap)
            Dim deTitle As String = CellValueOf(cells, cm, "de")
            Dim juTitle As String = CellValueOf(cells, cm, "ju")
            Dim soTitle As String = CellValueOf(cells, cm, "so")
            Dim cha As String = CellValueOf(cells, cm, "cha")
            ' The main title prefers "de" and falls back to "ju". "ju" is also returned on its own
            ' as the fifth element.
            Dim mainTitle As String = If(deTitle <> "", deTitle, juTitle)
            Dim subTitle As String
            ' Changche codes use "chang", then "kall". Other codes join the distinct non-empty k1
            ' to k3 values with " · ", so "A", "A", "B" gives "A · B", and they fall back to
            ' "kall" when all three are empty.
            If isCh Then
                subTitle = CellValueOf(cells, cm, "chang")
                If subTitle = "" Then subTitle = CellValueOf(cells, cm, "kall")
            Else
                Dim subs As New List(Of String)
                For Each k In {"k1", "k2", "k3"}
                    Dim v As String = CellValueOf(cells, cm, k)
                    If v <> "" AndAlso Not subs.Contains(v) Then subs.Add(v)
                Next
                subTitle = String.Join(" · ", subs)
                If subTitle = "" Then subTitle = CellValueOf(cells, cm, "kall")
            End If
            Return New String() {mainTitle, cha, subTitle, soTitle, juTitle}
        End Function
        Private Sub MultiHost_Paint(sender As Object, e As PaintEventArgs)
            Dim g = e.Graphics
            g.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            g.Clear(Color.White)

            ' The hit lists and arrow rectangles are cleared before drawing so that only regions
            ' drawn in this pass can be clicked. Mode 0 just leaves a white surface.
            mvChipHit.Clear() : mvEmptyHit.Clear() : mvDayHit.Clear()
            mvPrevRect = Rectangle.Empty : mvNextRect = Rectangle.Empty : mvAddRect = Rectangle.Empty

            ' The occurrence map is rebuilt on every paint, so it follows the current sheet
            ' contents.
            If multiViewMode >= 1 Then BuildOccMap()

            Try
                Select Case multiViewMode
                    Case 3 : DrawMonthView(g)
                    Case 2 : DrawWeekView(g)
                    Case 1 : DrawDayView(g)
                End Select
                ' The drag chip is drawn after the view so that it sits on top. It is 96×26,
                ' centred horizontally on the cursor and placed above it. cc(0) fills it, cc(2)
                ' outlines it and cc(1) colours its text.
                If mvDragging AndAlso mvDragVal <> "" Then
                    Dim cc = CalCellColor("", mvDragVal)
                    Dim dr As New Rectangle(mvDragPt.X - 48, mvDragPt.Y - 30, 96, 26)
                    FillRound(g, dr, 5, cc(0), cc(2))
                    Using bb As New SolidBrush(cc(1)), df As New Font("맑은 고딕", 10, FontStyle.Bold), dsf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                        g.DrawString(SubjFull(mvDragVal), df, bb, New RectangleF(dr.X, dr.Y, dr.Width, dr.Height), dsf)
                    End Using
                End If
            Catch ex As Exception
                ' A drawing failure is painted in red at (20, 40) instead of leaving the paint
                ' handler.
                g.DrawString("보기 오류: " & ex.Message, New Font("맑은 고딕", 10), Brushes.Red, 20, 40)
            End Try
        End Sub
        ''' <summary>
        ''' Lays out the arrows and label over a span of at least 300 px. For example, a 100 px
        ''' label gives Max(300, 100 + 68 + 24) = 300, and a 250 px label gives 342. The next arrow
        ''' sits at 14 + total − 34. The fixed return value of 46 is the height the bar takes up
        ''' above the view content.
        ''' </summary>
        Private Function DrawNavBar(g As Graphics, label As String) As Integer
            Dim w As Integer = multiHost.ClientSize.Width
            Using f As New Font("맑은 고딕", 14, FontStyle.Bold)
                Dim lw As Integer = CInt(Math.Ceiling(g.MeasureString(label, f).Width))
                Dim total As Integer = Math.Max(300, lw + 34 * 2 + 24)
                mvPrevRect = New Rectangle(14, 8, 34, 30)
                mvNextRect = New Rectangle(14 + total - 34, 8, 34, 30)
                Dim textRect As New RectangleF(mvPrevRect.Right, 6, mvNextRect.Left - mvPrevRect.Right, 32)
                Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    Using af As New Font("맑은 고딕", 13, FontStyle.Bold), tb As New SolidBrush(Color.FromArgb(40, 60, 90))
                        g.DrawString("◀", af, Brushes.Gray, mvPrevRect.Location)
                        g.DrawString(label, f, tb, textRect, sf)
                        g.DrawString("▶", af, Brushes.Gray, mvNextRect.Location)
                    End Using
                End Using
            End Using
            Return 46
        End Function
        ''' <summary>
        ''' Builds a closed rounded rectangle from four quarter-arcs of diameter 2·rad, going
        ''' clockwise from the top-left corner. The caller owns the returned path and disposes it.
        ''' </summary>
        Private Function MvRoundPath(r As Rectangle, rad As Integer) As System.Drawing.Drawing2D.GraphicsPath
            Dim p As New System.Drawing.Drawing2D.GraphicsPath() : Dim d As Integer = rad * 2
            p.AddArc(r.X, r.Y, d, d, 180, 90)
            p.AddArc(r.Right - d, r.Y, d, d, 270, 90)
            p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
            p.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
            p.CloseFigure() : Return p
        End Function

        ''' <summary>
        ''' Uses the same corner path as MvRoundPath, fills it and then outlines it, so the border
        ''' is drawn over the fill edge. The path, brush and pen are disposed here.
        ''' </summary>
        Private Sub FillRound(g As Graphics, r As Rectangle, rad As Integer, bg As Color, border As Color)
            Using p As New System.Drawing.Drawing2D.GraphicsPath()
                Dim d As Integer = rad * 2
                p.AddArc(r.X, r.Y, d, d, 180, 90)
                p.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                p.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                p.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                p.CloseFigure()
                Using b As New SolidBrush(bg) : g.FillPath(b, p) : End Using
                Using pn As New Pen(border) : g.DrawPath(pn, p) : End Using
            End Using
        End Sub

    End Class
End Namespace
