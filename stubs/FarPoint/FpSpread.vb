' Stand-in for the FarPoint Spread grid control, which can't be had here. A plain control: it paints the
' active sheet's cells, headers, colours and spans, edits a cell in a TextBox/ComboBox laid over it, runs
' keystrokes through input maps, and raises the grid events where the user causes them. Skins, renderers
' and scroll-bar looks are kept as settings and ignored. Spread files are the stand-in's own XML.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize

        Private _activeSheetIndex As Integer
        Private _editor As Control, _editRow, _editCol As Integer, _editSheet As SheetView
        Private ReadOnly _vScroll As New VScrollBar(), _hScroll As New HScrollBar()
        Private ReadOnly _maps As New Dictionary(Of String, InputMap)
        Private _anchor As Point, _dragging As Boolean, _resizeCol As Integer = -1, _resizeX As Integer

        Public Event CellClick As CellClickEventHandler
        Public Event CellDoubleClick As CellClickEventHandler
        Public Event Change As ChangeEventHandler
        Public Event EditChange As EditorNotifyEventHandler
        Public Event ButtonClicked As EditorNotifyEventHandler
        Public Event ComboCloseUp As EditorNotifyEventHandler
        Public Event LeaveCell As LeaveCellEventHandler
        Public Event EnterCell As EnterCellEventHandler
        Public Event SelectionChanged As SelectionChangedEventHandler
        Public Event ClipboardPasted As ClipboardPastedEventHandler
        Public Event ColumnWidthChanged As ColumnWidthChangedEventHandler
        Public Event LeftChange As LeftChangeEventHandler
        Public Event EditModeOn As EventHandler
        Public Event EditModeOff As EventHandler

        Public Sub New()
            Sheets = New SheetViewCollection(Me)
            SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.ResizeRedraw Or
                     ControlStyles.Selectable Or ControlStyles.UserPaint, True)
            BackColor = SystemColors.Window
            _vScroll.Dock = DockStyle.Right : _hScroll.Dock = DockStyle.Bottom
            Controls.Add(_vScroll) : Controls.Add(_hScroll)
            AddHandler _vScroll.Scroll, Sub() If ActiveSheet IsNot Nothing Then ActiveSheet.TopRow = _vScroll.Value + ActiveSheet.FrozenRowCount : Invalidate()
            AddHandler _hScroll.Scroll, Sub() If ActiveSheet IsNot Nothing Then SetLeft(_hScroll.Value + ActiveSheet.FrozenColumnCount)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Invalidate()
        End Sub

        ' ---- Settings kept as given ----
        Public Property HorizontalScrollBarPolicy As ScrollBarPolicy
        Public Property VerticalScrollBarPolicy As ScrollBarPolicy
        Public Property EditModeReplace As Boolean
        Public Property EditModePermanent As Boolean
        Public Property BorderStyle As BorderStyle = BorderStyle.Fixed3D
        Public Property HorizontalScrollBar As New HorizontalScrollBar()
        Public Property VerticalScrollBar As New VerticalScrollBar()
        Public Property MessageBoxCaption As String
        Public Property FocusRenderer As Object
        Public Property Skin As SpreadSkin
        Public Property PaintSelectionHeader As Boolean = True
        Public Property ButtonDrawMode As ButtonDrawModes
        Public Property AllowDragDrop As Boolean
        Public Property AutoClipboard As Boolean = True
        Public Property ScrollBarTrackPolicy As ScrollBarTrackPolicy
        Public Property SelectionBlockOptions As SelectionBlockOptions = SelectionBlockOptions.Cells Or SelectionBlockOptions.Rows Or SelectionBlockOptions.Columns
        Public Property TabStripPolicy As TabStripPolicy
        Public Property TabStripRatio As Double
        Public Property AllowUserZoom As Boolean
        Public Property AllowUserToTouchZoom As Boolean
        Public Property ClipboardOptions As ClipboardOptions
        Public Property NamedStyles As New NamedStyleCollection()
        Public Property TextTipPolicy As TextTipPolicy
        Public Property TextTipAppearance As TipAppearance
        ''' <summary>
        ''' No mouse handling here drags columns, so setting this lets no column be moved, unlike
        ''' FarPoint Spread, where the user can drag a column header to a new place.
        ''' </summary>
        Public Property AllowColumnMove As Boolean
        Public Property ScrollBarMaxAlign As Boolean
        Public Property ScrollBarShowMax As Boolean
        Public Property VisualStyles As VisualStyles
        ''' <summary>
        ''' No painting here scales by this factor, so cells keep their size at any value, unlike
        ''' FarPoint Spread, which zooms the grid by it.
        ''' </summary>
        Public Property ZoomFactor As Single = 1

        ' ---- Sheets ----
        Public ReadOnly Property Sheets As SheetViewCollection

        Friend Sub SheetsChanged()
            If _activeSheetIndex >= Sheets.Count Then _activeSheetIndex = Math.Max(0, Sheets.Count - 1)
            Invalidate()
        End Sub

        Public Property ActiveSheetIndex As Integer
            Get
                Return _activeSheetIndex
            End Get
            Set(value As Integer)
                CancelEdit()
                _activeSheetIndex = value : Invalidate()
            End Set
        End Property

        ''' <summary>The shown sheet; Nothing while there are no sheets.</summary>
        Public Property ActiveSheet As SheetView
            Get
                Return If(_activeSheetIndex < Sheets.Count, Sheets(_activeSheetIndex), Nothing)
            End Get
            Set(value As SheetView)
                Dim i = Sheets.IndexOf(value)
                If i >= 0 Then ActiveSheetIndex = i
            End Set
        End Property

        ' ---- Layout ----
        Friend Structure Strip
            Public Index, Pos, Size As Integer
        End Structure

        ''' <summary>Visible rows or columns from the frozen ones, then from the first scrolled one, up to the limit.</summary>
        Private Shared Function Layout(lines As List(Of LineData), dflt As Single, frozen As Integer, first As Integer, start As Integer, limit As Integer) As List(Of Strip)
            Dim res As New List(Of Strip), p = start
            Dim idx = Enumerable.Range(0, Math.Min(frozen, lines.Count)).Concat(Enumerable.Range(Math.Max(first, frozen), Math.Max(0, lines.Count - Math.Max(first, frozen))))
            For Each i In idx
                If p > limit Then Exit For
                If Not lines(i).Visible Then Continue For
                Dim sz = CInt(If(lines(i).Size >= 0, lines(i).Size, dflt))
                res.Add(New Strip With {.Index = i, .Pos = p, .Size = sz})
                p += sz
            Next
            Return res
        End Function

        Private Shared Function HeadSize(lines As List(Of LineData), dflt As Single) As Integer
            Return CInt(lines.Where(Function(l) l.Visible).Sum(Function(l) If(l.Size >= 0, l.Size, dflt)))
        End Function

        Friend Class Frame
            Public Sheet As SheetView, HeadW, HeadH As Integer, Rows, Cols, HRows, HCols As List(Of Strip)
            Public Function RowOf(i As Integer) As Strip?
                For Each s In Rows : If s.Index = i Then Return s
                Next
                Return Nothing
            End Function
            Public Function ColOf(i As Integer) As Strip?
                For Each s In Cols : If s.Index = i Then Return s
                Next
                Return Nothing
            End Function
        End Class

        Friend Function MakeFrame(s As SheetView, area As Rectangle, top As Integer, left As Integer, frozen As Boolean) As Frame
            Dim f As New Frame With {.Sheet = s}
            f.HeadW = If(s.RowHeader.Visible, HeadSize(s.HeadColLines, s.DefaultHeadWidth), 0)
            f.HeadH = If(s.ColumnHeader.Visible, HeadSize(s.HeadRowLines, s.DefaultRowHeight), 0)
            f.Rows = Layout(s.RowLines, s.DefaultRowHeight, If(frozen, s.FrozenRowCount, 0), top, area.Top + f.HeadH, area.Bottom)
            f.Cols = Layout(s.ColLines, s.DefaultColumnWidth, If(frozen, s.FrozenColumnCount, 0), left, area.Left + f.HeadW, area.Right)
            f.HRows = If(s.ColumnHeader.Visible, Layout(s.HeadRowLines, s.DefaultRowHeight, 0, 0, area.Top, Integer.MaxValue), New List(Of Strip))
            f.HCols = If(s.RowHeader.Visible, Layout(s.HeadColLines, s.DefaultHeadWidth, 0, 0, area.Left, Integer.MaxValue), New List(Of Strip))
            Return f
        End Function

        Private ReadOnly Property ViewArea As Rectangle
            Get
                Dim r = ClientRectangle
                If _vScroll.Visible Then r.Width -= _vScroll.Width
                If _hScroll.Visible Then r.Height -= _hScroll.Height
                Return r
            End Get
        End Property

        Private Function CurrentFrame() As Frame
            Dim s = ActiveSheet
            Return If(s Is Nothing, Nothing, MakeFrame(s, ViewArea, s.TopRow, s.LeftColumn, True))
        End Function

        ''' <summary>The rectangle of a cell (the whole span for a spanned cell); empty when not shown.</summary>
        Friend Shared Function CellRect(f As Frame, r As Integer, c As Integer) As Rectangle
            Dim sp = f.Sheet.GetSpanCell(r, c)
            Dim r0 = r, c0 = c, rn = 1, cn = 1
            If sp IsNot Nothing Then r0 = sp.Row : c0 = sp.Column : rn = sp.RowCount : cn = sp.ColumnCount
            Dim rs = f.Rows.Where(Function(x) x.Index >= r0 AndAlso x.Index < r0 + rn).ToList()
            Dim cs = f.Cols.Where(Function(x) x.Index >= c0 AndAlso x.Index < c0 + cn).ToList()
            If rs.Count = 0 OrElse cs.Count = 0 Then Return Rectangle.Empty
            Return Rectangle.FromLTRB(cs.Min(Function(x) x.Pos), rs.Min(Function(x) x.Pos),
                                      cs.Max(Function(x) x.Pos + x.Size), rs.Max(Function(x) x.Pos + x.Size))
        End Function

        Public Function GetCellRectangle(rowViewportIndex As Integer, columnViewportIndex As Integer, row As Integer, column As Integer) As Rectangle
            Dim f = CurrentFrame()
            Return If(f Is Nothing, Rectangle.Empty, CellRect(f, row, column))
        End Function

        ''' <summary>The data cell under a point as a one-cell range; -1 everywhere when there is none.</summary>
        Public Function GetCellFromPixel(rowViewportIndex As Integer, columnViewportIndex As Integer, x As Integer, y As Integer) As CellRange
            Dim f = CurrentFrame()
            If f IsNot Nothing Then
                Dim r = f.Rows.Where(Function(s) y >= s.Pos AndAlso y < s.Pos + s.Size).Select(Function(s) s.Index).DefaultIfEmpty(-1).First()
                Dim c = f.Cols.Where(Function(s) x >= s.Pos AndAlso x < s.Pos + s.Size).Select(Function(s) s.Index).DefaultIfEmpty(-1).First()
                If r >= 0 AndAlso c >= 0 Then Return New CellRange(r, c, 1, 1)
            End If
            Return New CellRange(-1, -1, -1, -1)
        End Function

        ''' <summary>
        ''' Only data cells are found, so a point over a column or row header gives HitTestType.None
        ''' here, whereas FarPoint Spread reports ColumnHeader or RowHeader for such points.
        ''' </summary>
        Public Function HitTest(x As Integer, y As Integer) As HitTestInformation
            Dim cr = GetCellFromPixel(0, 0, x, y)
            If cr.Row < 0 Then Return New HitTestInformation(HitTestType.None, Nothing)
            Return New HitTestInformation(HitTestType.Viewport, New ViewportHitTestInformation(cr.Row, cr.Column))
        End Function

        ' ---- Scrolling ----
        Public Function GetViewportTopRow(rowViewportIndex As Integer, columnViewportIndex As Integer) As Integer
            Return If(ActiveSheet Is Nothing, 0, ActiveSheet.TopRow)
        End Function
        Public Function GetViewportTopRow(rowViewportIndex As Integer) As Integer
            Return GetViewportTopRow(rowViewportIndex, 0)
        End Function
        Public Sub SetViewportTopRow(rowViewportIndex As Integer, columnViewportIndex As Integer, row As Integer)
            If ActiveSheet Is Nothing Then Return
            ActiveSheet.TopRow = Math.Max(0, Math.Min(row, ActiveSheet.RowCount - 1)) : Invalidate()
        End Sub
        Public Sub SetViewportTopRow(rowViewportIndex As Integer, row As Integer)
            SetViewportTopRow(rowViewportIndex, 0, row)
        End Sub
        Public Function GetViewportLeftColumn(rowViewportIndex As Integer, columnViewportIndex As Integer) As Integer
            Return If(ActiveSheet Is Nothing, 0, ActiveSheet.LeftColumn)
        End Function
        Public Function GetViewportLeftColumn(columnViewportIndex As Integer) As Integer
            Return GetViewportLeftColumn(0, columnViewportIndex)
        End Function
        Public Sub SetViewportLeftColumn(rowViewportIndex As Integer, columnViewportIndex As Integer, column As Integer)
            SetLeft(column)
        End Sub
        Public Sub SetViewportLeftColumn(columnViewportIndex As Integer, column As Integer)
            SetLeft(column)
        End Sub
        ''' <summary>The stand-in has one viewport: it is always the active one.</summary>
        Public Sub SetActiveViewport(sheetIndex As Integer, rowViewportIndex As Integer, columnViewportIndex As Integer)
            If sheetIndex >= 0 AndAlso sheetIndex < Sheets.Count Then ActiveSheetIndex = sheetIndex
        End Sub

        Private Sub SetLeft(column As Integer)
            Dim s = ActiveSheet
            If s Is Nothing Then Return
            Dim old = s.LeftColumn
            s.LeftColumn = Math.Max(0, Math.Min(column, s.ColumnCount - 1))
            Invalidate()
            If old <> s.LeftColumn Then RaiseEvent LeftChange(Me, New LeftChangeEventArgs(old, s.LeftColumn))
        End Sub

        ''' <summary>Scrolls so the row shows at the given place (Nearest: only if it is not shown).</summary>
        Public Sub ShowRow(rowViewportIndex As Integer, row As Integer, position As VerticalPosition)
            Dim s = ActiveSheet
            If s Is Nothing OrElse row < s.FrozenRowCount OrElse row >= s.RowCount Then Return
            Dim f = CurrentFrame()
            Dim shown = f.Rows.Where(Function(x) x.Index >= s.FrozenRowCount).ToList()
            Dim fits = shown.Where(Function(x) x.Pos + x.Size <= ViewArea.Bottom).Count()
            If position = VerticalPosition.Nearest AndAlso shown.Take(fits).Any(Function(x) x.Index = row) Then Return
            Dim back = If(position = VerticalPosition.Bottom, fits - 1, If(position = VerticalPosition.Center, fits \ 2, 0))
            If position = VerticalPosition.Nearest AndAlso row > s.TopRow Then back = Math.Max(fits - 1, 0)
            s.TopRow = Math.Max(s.FrozenRowCount, row - Math.Max(back, 0))
            Invalidate()
        End Sub

        Public Sub ShowColumn(columnViewportIndex As Integer, column As Integer, position As HorizontalPosition)
            Dim s = ActiveSheet
            If s Is Nothing OrElse column < s.FrozenColumnCount OrElse column >= s.ColumnCount Then Return
            Dim f = CurrentFrame()
            Dim shown = f.Cols.Where(Function(x) x.Index >= s.FrozenColumnCount).ToList()
            Dim fits = shown.Where(Function(x) x.Pos + x.Size <= ViewArea.Right).Count()
            If position = HorizontalPosition.Nearest AndAlso shown.Take(fits).Any(Function(x) x.Index = column) Then Return
            Dim back = If(position = HorizontalPosition.Right, fits - 1, If(position = HorizontalPosition.Center, fits \ 2, 0))
            If position = HorizontalPosition.Nearest AndAlso column > s.LeftColumn Then back = Math.Max(fits - 1, 0)
            SetLeft(Math.Max(s.FrozenColumnCount, column - Math.Max(back, 0)))
        End Sub

        Public Sub ShowCell(rowViewportIndex As Integer, columnViewportIndex As Integer, row As Integer, column As Integer,
                            verticalPosition As VerticalPosition, horizontalPosition As HorizontalPosition)
            ShowRow(rowViewportIndex, row, verticalPosition)
            ShowColumn(columnViewportIndex, column, horizontalPosition)
        End Sub

        Public Sub ShowActiveCell(verticalPosition As VerticalPosition, horizontalPosition As HorizontalPosition)
            If ActiveSheet IsNot Nothing Then ShowCell(0, 0, ActiveSheet.ActiveRowIndex, ActiveSheet.ActiveColumnIndex, verticalPosition, horizontalPosition)
        End Sub

        Private Sub UpdateScrollBars()
            Dim s = ActiveSheet
            Dim vMax = If(s Is Nothing, 0, s.RowCount - s.FrozenRowCount), hMax = If(s Is Nothing, 0, s.ColumnCount - s.FrozenColumnCount)
            Dim f = CurrentFrame()
            Dim allRows = f IsNot Nothing AndAlso s.TopRow <= s.FrozenRowCount AndAlso (f.Rows.Count = 0 OrElse (f.Rows.Last().Index = s.RowCount - 1 AndAlso f.Rows.Last().Pos + f.Rows.Last().Size <= ViewArea.Bottom))
            Dim allCols = f IsNot Nothing AndAlso s.LeftColumn <= s.FrozenColumnCount AndAlso (f.Cols.Count = 0 OrElse (f.Cols.Last().Index = s.ColumnCount - 1 AndAlso f.Cols.Last().Pos + f.Cols.Last().Size <= ViewArea.Right))
            Dim vShow = VerticalScrollBarPolicy = ScrollBarPolicy.Always OrElse (VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded AndAlso Not allRows)
            Dim hShow = HorizontalScrollBarPolicy = ScrollBarPolicy.Always OrElse (HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded AndAlso Not allCols)
            If _vScroll.Visible <> vShow Then _vScroll.Visible = vShow
            If _hScroll.Visible <> hShow Then _hScroll.Visible = hShow
            If s Is Nothing Then Return
            ' A LargeChange of 1 makes a click in the scroll bar's track move a single row or
            ' column, where FarPoint Spread moves by a page of the shown rows or columns.
            _vScroll.Maximum = Math.Max(0, vMax - 1) : _vScroll.LargeChange = 1
            _vScroll.Value = Math.Max(0, Math.Min(_vScroll.Maximum, s.TopRow - s.FrozenRowCount))
            _hScroll.Maximum = Math.Max(0, hMax - 1) : _hScroll.LargeChange = 1
            _hScroll.Value = Math.Max(0, Math.Min(_hScroll.Maximum, s.LeftColumn - s.FrozenColumnCount))
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            Dim s = ActiveSheet
            If s Is Nothing Then Return
            s.TopRow = Math.Max(s.FrozenRowCount, Math.Min(s.RowCount - 1, s.TopRow - Math.Sign(e.Delta) * 3))
            If _editor IsNot Nothing Then StopCellEditing()
            Invalidate()
        End Sub

        ' ---- Painting ----
        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            UpdateScrollBars()
            Dim s = ActiveSheet
            Dim area = ViewArea
            If s Is Nothing Then
                e.Graphics.Clear(SystemColors.ControlDark)
            Else
                Using b As New SolidBrush(s.GrayAreaBackColor) : e.Graphics.FillRectangle(b, area) : End Using
                PaintSheet(e.Graphics, MakeFrame(s, area, s.TopRow, s.LeftColumn, True), True)
            End If
            If BorderStyle <> BorderStyle.None Then ControlPaint.DrawBorder(e.Graphics, ClientRectangle, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            MyBase.OnPaint(e)
        End Sub

        Private Shared Function Appear(s As SheetView, a As Area, r As Integer, c As Integer, font As Font) As Appearance
            Dim ha = s.EffV(a, r, c, "HorizontalAlignment", CellHorizontalAlignment.General)
            If ha = CellHorizontalAlignment.General AndAlso a <> Area.Data Then ha = CellHorizontalAlignment.Center
            If ha = CellHorizontalAlignment.General AndAlso a = Area.Data Then
                Dim d = s.CellAt(a, r, c, False)
                If d IsNot Nothing AndAlso d.Value IsNot Nothing AndAlso (TypeOf d.Value Is Double OrElse TypeOf d.Value Is Integer OrElse TypeOf d.Value Is Decimal) Then ha = CellHorizontalAlignment.Right
            End If
            Dim va = s.EffV(a, r, c, "VerticalAlignment", CellVerticalAlignment.General)
            Return New Appearance With {
                .Font = If(s.EffV(Of Font)(a, r, c, "Font", Nothing), font),
                .ForeColor = s.EffV(a, r, c, "ForeColor", Color.Empty),
                .BackColor = s.EffV(a, r, c, "BackColor", Color.Empty),
                .HorizontalAlignment = ha,
                .VerticalAlignment = If(va = CellVerticalAlignment.General, If(a = Area.Data, CellVerticalAlignment.Bottom, CellVerticalAlignment.Center), va),
                .SelectionForeColor = s.SelectionForeColor, .SelectionBackColor = s.SelectionBackColor}
        End Function

        ''' <summary>Paints headers and cells of one frame of a sheet.</summary>
        Friend Sub PaintSheet(g As Graphics, f As Frame, interactive As Boolean)
            Dim s = f.Sheet
            Dim done As New HashSet(Of CellRange)
            Dim hPen As Pen = If(s.HorizontalGridLine IsNot Nothing AndAlso s.HorizontalGridLine.Type <> GridLineType.None, New Pen(s.HorizontalGridLine.Color), Nothing)
            Dim vPen As Pen = If(s.VerticalGridLine IsNot Nothing AndAlso s.VerticalGridLine.Type <> GridLineType.None, New Pen(s.VerticalGridLine.Color), Nothing)
            For Each rs In f.Rows
                For Each cs In f.Cols
                    Dim r = rs.Index, c = cs.Index
                    Dim rect As New Rectangle(cs.Pos, rs.Pos, cs.Size, rs.Size)
                    Dim sp = s.GetSpanCell(r, c)
                    If sp IsNot Nothing Then
                        If done.Contains(sp) Then Continue For
                        done.Add(sp) : rect = CellRect(f, r, c) : r = sp.Row : c = sp.Column
                    End If
                    Dim a = Appear(s, Area.Data, r, c, Font)
                    If a.BackColor.IsEmpty Then a.BackColor = If(s.Protect AndAlso Not s.LockBackColor.IsEmpty AndAlso s.EffV(Area.Data, r, c, "Locked", False), s.LockBackColor, BackColor)
                    Dim sel = interactive AndAlso s.IsSelected(r, c)
                    If sel AndAlso a.SelectionBackColor.IsEmpty Then a.SelectionBackColor = Blend(a.BackColor, SystemColors.Highlight)
                    Dim d = s.CellAt(Area.Data, r, c, False)
                    Dim st = g.Save()
                    g.SetClip(rect)
                    s.TypeAt(Area.Data, r, c).PaintCell(g, rect, a, If(d Is Nothing, Nothing, d.Value), sel, s.EffV(Area.Data, r, c, "Locked", False), s.ZoomFactor)
                    g.Restore(st)
                    If hPen IsNot Nothing Then g.DrawLine(hPen, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                    If vPen IsNot Nothing Then g.DrawLine(vPen, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
                    Dim border = s.EffV(Of IBorder)(Area.Data, r, c, "Border", Nothing)
                    If border IsNot Nothing Then border.Paint(g, rect)
                    If d IsNot Nothing AndAlso Not String.IsNullOrEmpty(d.Note) Then
                        g.FillPolygon(Brushes.Red, {New Point(rect.Right - 6, rect.Top), New Point(rect.Right - 1, rect.Top), New Point(rect.Right - 1, rect.Top + 5)})
                    End If
                    If interactive AndAlso Focused AndAlso r = s.ActiveRowIndex AndAlso c = s.ActiveColumnIndex Then
                        Using p As New Pen(Color.Black, 2) : g.DrawRectangle(p, rect.X + 1, rect.Y + 1, rect.Width - 3, rect.Height - 3) : End Using
                    End If
                Next
            Next
            If hPen IsNot Nothing Then hPen.Dispose()
            If vPen IsNot Nothing Then vPen.Dispose()
            ' Column header: header rows over the shown columns.
            For Each hr In f.HRows
                For Each cs In f.Cols
                    Dim sp = SheetView.SpanAt(s.HeadSpans, hr.Index, cs.Index)
                    If sp IsNot Nothing AndAlso done.Contains(sp) Then Continue For
                    Dim rect As New Rectangle(cs.Pos, hr.Pos, cs.Size, hr.Size)
                    Dim c = cs.Index, hri = hr.Index
                    If sp IsNot Nothing Then
                        done.Add(sp) : c = sp.Column : hri = sp.Row
                        Dim hs = f.HRows.Where(Function(x) x.Index >= sp.Row AndAlso x.Index < sp.Row + sp.RowCount)
                        Dim cls = f.Cols.Where(Function(x) x.Index >= sp.Column AndAlso x.Index < sp.Column + sp.ColumnCount)
                        rect = Rectangle.FromLTRB(cls.Min(Function(x) x.Pos), hs.Min(Function(x) x.Pos), cls.Max(Function(x) x.Pos + x.Size), hs.Max(Function(x) x.Pos + x.Size))
                    End If
                    PaintHeader(g, rect, s, Area.ColumnHeader, hri, c, HeaderText(s, Area.ColumnHeader, hri, c), interactive AndAlso PaintSelectionHeader AndAlso c = s.ActiveColumnIndex)
                Next
            Next
            ' Row header: header columns beside the shown rows.
            For Each rs In f.Rows
                For Each hc In f.HCols
                    PaintHeader(g, New Rectangle(hc.Pos, rs.Pos, hc.Size, rs.Size), s, Area.RowHeader, rs.Index, hc.Index,
                                HeaderText(s, Area.RowHeader, rs.Index, hc.Index), interactive AndAlso PaintSelectionHeader AndAlso rs.Index = s.ActiveRowIndex)
                Next
            Next
            If f.HRows.Count > 0 AndAlso f.HCols.Count > 0 Then
                Dim corner = Rectangle.FromLTRB(f.HCols(0).Pos, f.HRows(0).Pos, f.HCols.Last().Pos + f.HCols.Last().Size, f.HRows.Last().Pos + f.HRows.Last().Size)
                Dim cb = s.SheetCornerStyle.BackColor
                Using b As New SolidBrush(If(cb.IsEmpty, SystemColors.Control, cb)) : g.FillRectangle(b, corner) : End Using
                ControlPaint.DrawBorder(g, corner, SystemColors.ControlDark, ButtonBorderStyle.Solid)
            End If
        End Sub

        Private Shared Function Blend(a As Color, b As Color) As Color
            If a.IsEmpty Then a = Color.White
            Return Color.FromArgb((a.R * 2 + b.R) \ 3, (a.G * 2 + b.G) \ 3, (a.B * 2 + b.B) \ 3)
        End Function

        Private Sub PaintHeader(g As Graphics, rect As Rectangle, s As SheetView, a As Area, r As Integer, c As Integer, text As String, active As Boolean)
            Dim ap = Appear(s, a, r, c, Font)
            If ap.BackColor.IsEmpty Then ap.BackColor = SystemColors.Control
            If active Then ap.BackColor = Blend(ap.BackColor, SystemColors.Highlight)
            Dim st = g.Save()
            g.SetClip(rect)
            Using b As New SolidBrush(ap.BackColor) : g.FillRectangle(b, rect) : End Using
            s.TypeAt(a, r, c).PaintCell(g, rect, ap, text, False, True, 1)
            g.Restore(st)
            Using p As New Pen(SystemColors.ControlDark)
                g.DrawLine(p, rect.Left, rect.Bottom - 1, rect.Right - 1, rect.Bottom - 1)
                g.DrawLine(p, rect.Right - 1, rect.Top, rect.Right - 1, rect.Bottom - 1)
            End Using
        End Sub

        ''' <summary>A header cell's text: its value, else on the last header line the label or the automatic text.</summary>
        Friend Shared Function HeaderText(s As SheetView, a As Area, r As Integer, c As Integer) As String
            Dim d = s.CellAt(a, r, c, False)
            If d IsNot Nothing AndAlso d.Value IsNot Nothing Then Return s.TypeAt(a, r, c).Format(d.Value)
            If a = Area.ColumnHeader Then
                Dim idx = If(s.ColumnHeader.AutoTextIndex >= 0, s.ColumnHeader.AutoTextIndex, s.HeadRowLines.Count - 1)
                If r <> idx Then Return ""
                If s.ColLines(c).Label IsNot Nothing Then Return s.ColLines(c).Label
                Select Case s.ColumnHeader.AutoText
                    Case HeaderAutoText.Numbers : Return CStr(c + s.StartingColumnNumber)
                    Case HeaderAutoText.Letters
                        If s.ReferenceStyle = ReferenceStyle.R1C1 Then Return CStr(c + s.StartingColumnNumber)
                        Dim n = c + s.StartingColumnNumber, t = ""
                        While n > 0 : n -= 1 : t = ChrW(65 + n Mod 26) & t : n \= 26 : End While
                        Return t
                End Select
                Return ""
            End If
            Dim hidx = If(s.RowHeader.AutoTextIndex >= 0, s.RowHeader.AutoTextIndex, s.HeadColLines.Count - 1)
            If c <> hidx Then Return ""
            If s.RowLines(r).Label IsNot Nothing Then Return s.RowLines(r).Label
            Return If(s.RowHeader.AutoText = HeaderAutoText.Blank, "", CStr(r + s.StartingRowNumber))
        End Function

        ' ---- Mouse ----
        Private Function HeaderHit(f As Frame, x As Integer, y As Integer, ByRef isColHead As Boolean, ByRef isRowHead As Boolean) As Point
            Dim r = f.Rows.Where(Function(s) y >= s.Pos AndAlso y < s.Pos + s.Size).Select(Function(s) s.Index).DefaultIfEmpty(-1).First()
            Dim c = f.Cols.Where(Function(s) x >= s.Pos AndAlso x < s.Pos + s.Size).Select(Function(s) s.Index).DefaultIfEmpty(-1).First()
            isColHead = f.HRows.Count > 0 AndAlso y >= f.HRows(0).Pos AndAlso y < f.HRows(0).Pos + f.HeadH
            isRowHead = f.HCols.Count > 0 AndAlso x >= f.HCols(0).Pos AndAlso x < f.HCols(0).Pos + f.HeadW
            Return New Point(c, r)
        End Function

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            Focus()
            If _editor IsNot Nothing Then StopCellEditing()
            Dim f = CurrentFrame()
            If f Is Nothing Then MyBase.OnMouseDown(e) : Return
            Dim s = f.Sheet
            Dim colHead, rowHead As Boolean
            Dim p = HeaderHit(f, e.X, e.Y, colHead, rowHead)
            If colHead AndAlso e.Button = MouseButtons.Left Then
                Dim edge = f.Cols.FirstOrDefault(Function(x) Math.Abs(e.X - (x.Pos + x.Size)) <= 3)
                If edge.Size > 0 AndAlso s.ColLines(edge.Index).Resizable Then
                    _resizeCol = edge.Index : _resizeX = e.X : MyBase.OnMouseDown(e) : Return
                End If
            End If
            Dim view As New SpreadView(Me)
            If colHead AndAlso p.X >= 0 Then
                If e.Button = MouseButtons.Left Then SelectBlock(New CellRange(-1, p.X, -1, 1), (ModifierKeys And Keys.Control) <> 0)
                RaiseEvent CellClick(Me, New CellClickEventArgs(view, -1, p.X, e.X, e.Y, e.Button, True, False))
            ElseIf rowHead AndAlso p.Y >= 0 Then
                If e.Button = MouseButtons.Left Then SelectBlock(New CellRange(p.Y, -1, 1, -1), (ModifierKeys And Keys.Control) <> 0)
                RaiseEvent CellClick(Me, New CellClickEventArgs(view, p.Y, -1, e.X, e.Y, e.Button, False, True))
            ElseIf p.X >= 0 AndAlso p.Y >= 0 Then
                Dim sp = s.GetSpanCell(p.Y, p.X)
                If sp IsNot Nothing Then p = New Point(sp.Column, sp.Row)
                If e.Button = MouseButtons.Left Then
                    If (ModifierKeys And Keys.Shift) <> 0 AndAlso s.SelectionPolicy <> SelectionPolicy.Single Then
                        ExtendTo(p.Y, p.X)
                    ElseIf MoveActive(p.Y, p.X, (ModifierKeys And Keys.Control) <> 0) Then
                        _anchor = New Point(p.X, p.Y) : _dragging = True
                        ClickCellType(p.Y, p.X)
                    End If
                End If
                RaiseEvent CellClick(Me, New CellClickEventArgs(view, p.Y, p.X, e.X, e.Y, e.Button, False, False))
            End If
            MyBase.OnMouseDown(e)
        End Sub

        ''' <summary>A click on a check box or button cell works it; on a combo box cell it opens the list.</summary>
        Private Sub ClickCellType(r As Integer, c As Integer)
            Dim s = ActiveSheet
            Dim t = s.TypeAt(Area.Data, r, c)
            Dim locked = s.Protect AndAlso s.Cells(r, c).Locked OrElse s.OperationMode = OperationMode.ReadOnly
            If TypeOf t Is CheckBoxCellType AndAlso Not locked Then
                s.Cells(r, c).Value = Not CheckBoxCellType.IsChecked(s.Cells(r, c).Value)
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(New SpreadView(Me), Nothing, r, c))
                RaiseEvent Change(Me, New ChangeEventArgs(New SpreadView(Me), r, c))
            ElseIf TypeOf t Is ButtonCellType AndAlso Not locked Then
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(New SpreadView(Me), Nothing, r, c))
            ElseIf TypeOf t Is ComboBoxCellType AndAlso Not locked Then
                StartEdit(Nothing)
                Dim cb = TryCast(_editor, ComboBox)
                If cb IsNot Nothing Then cb.DroppedDown = True
            End If
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            Dim f = CurrentFrame()
            If _resizeCol >= 0 AndAlso f IsNot Nothing Then
                Dim l = f.Sheet.ColLines(_resizeCol)
                l.Size = Math.Max(4, If(l.Size >= 0, l.Size, f.Sheet.DefaultColumnWidth) + e.X - _resizeX)
                _resizeX = e.X : Invalidate()
            ElseIf _dragging AndAlso e.Button = MouseButtons.Left AndAlso f IsNot Nothing AndAlso f.Sheet.SelectionPolicy <> SelectionPolicy.Single Then
                Dim cr = GetCellFromPixel(0, 0, e.X, e.Y)
                If cr.Row >= 0 AndAlso (cr.Row <> f.Sheet.ActiveRowIndex OrElse cr.Column <> f.Sheet.ActiveColumnIndex OrElse f.Sheet.IsBlockSelected) Then ExtendTo(cr.Row, cr.Column)
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If _resizeCol >= 0 Then
                Dim c = _resizeCol : _resizeCol = -1
                RaiseEvent ColumnWidthChanged(Me, New ColumnWidthChangedEventArgs(c))
            End If
            _dragging = False
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            Dim f = CurrentFrame()
            If f IsNot Nothing Then
                Dim colHead, rowHead As Boolean
                Dim p = HeaderHit(f, e.X, e.Y, colHead, rowHead)
                Dim args As CellClickEventArgs = Nothing
                If colHead AndAlso p.X >= 0 Then
                    args = New CellClickEventArgs(New SpreadView(Me), -1, p.X, e.X, e.Y, e.Button, True, False)
                ElseIf rowHead AndAlso p.Y >= 0 Then
                    args = New CellClickEventArgs(New SpreadView(Me), p.Y, -1, e.X, e.Y, e.Button, False, True)
                ElseIf p.X >= 0 AndAlso p.Y >= 0 Then
                    Dim sp = f.Sheet.GetSpanCell(p.Y, p.X)
                    If sp IsNot Nothing Then p = New Point(sp.Column, sp.Row)
                    args = New CellClickEventArgs(New SpreadView(Me), p.Y, p.X, e.X, e.Y, e.Button, False, False)
                End If
                If args IsNot Nothing Then RaiseEvent CellDoubleClick(Me, args)
                If args IsNot Nothing AndAlso Not args.Cancel AndAlso Not args.ColumnHeader AndAlso Not args.RowHeader AndAlso e.Button = MouseButtons.Left Then StartEdit(Nothing)
            End If
            MyBase.OnMouseDoubleClick(e)
        End Sub

        ' ---- Active cell and selection ----
        Private Function WholeRows(s As SheetView) As Boolean
            Return s.OperationMode = OperationMode.RowMode OrElse s.OperationMode = OperationMode.SingleSelect OrElse
                   s.OperationMode = OperationMode.ExtendedSelect OrElse s.OperationMode = OperationMode.MultiSelect
        End Function

        ''' <summary>Moves the active cell as the user does: LeaveCell (may cancel), selection, EnterCell.</summary>
        Private Function MoveActive(r As Integer, c As Integer, addSelection As Boolean) As Boolean
            Dim s = ActiveSheet
            If s Is Nothing OrElse s.RowCount = 0 OrElse s.ColumnCount = 0 Then Return False
            r = Math.Max(0, Math.Min(r, s.RowCount - 1)) : c = Math.Max(0, Math.Min(c, s.ColumnCount - 1))
            If _editor IsNot Nothing Then StopCellEditing()
            Dim oldR = s.ActiveRowIndex, oldC = s.ActiveColumnIndex
            If oldR <> r OrElse oldC <> c Then
                Dim lv As New LeaveCellEventArgs(New SpreadView(Me), oldR, oldC, r, c)
                RaiseEvent LeaveCell(Me, lv)
                If lv.Cancel Then Return False
                s.SetActiveCell(r, c)
            End If
            Dim block = If(WholeRows(s), New CellRange(r, -1, 1, -1), New CellRange(r, c, 1, 1))
            SelectBlock(block, addSelection AndAlso s.SelectionPolicy = SelectionPolicy.MultiRange)
            _anchor = New Point(c, r)
            ShowCell(0, 0, r, c, VerticalPosition.Nearest, HorizontalPosition.Nearest)
            If oldR <> r OrElse oldC <> c Then RaiseEvent EnterCell(Me, New EnterCellEventArgs(New SpreadView(Me), r, c))
            Return True
        End Function

        Private Sub SelectBlock(block As CellRange, add As Boolean)
            Dim s = ActiveSheet
            If Not add Then s.Selections.Clear()
            s.Selections.Add(block)
            Invalidate()
            RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs(New SpreadView(Me), block))
        End Sub

        ''' <summary>Makes the last selection run from the anchor cell to the given cell.</summary>
        Private Sub ExtendTo(r As Integer, c As Integer)
            Dim s = ActiveSheet
            r = Math.Max(0, Math.Min(r, s.RowCount - 1)) : c = Math.Max(0, Math.Min(c, s.ColumnCount - 1))
            Dim block As CellRange
            If WholeRows(s) Then
                block = New CellRange(Math.Min(r, _anchor.Y), -1, Math.Abs(r - _anchor.Y) + 1, -1)
            Else
                block = New CellRange(Math.Min(r, _anchor.Y), Math.Min(c, _anchor.X), Math.Abs(r - _anchor.Y) + 1, Math.Abs(c - _anchor.X) + 1)
            End If
            If s.Selections.Count > 0 Then s.Selections.RemoveAt(s.Selections.Count - 1)
            _extendEnd = New Point(c, r)
            SelectBlock(block, True)
        End Sub
        Private _extendEnd As Point

        ' ---- Editing ----
        Public ReadOnly Property EditingControl As Control
            Get
                Return _editor
            End Get
        End Property

        Public Property EditMode As Boolean
            Get
                Return _editor IsNot Nothing
            End Get
            Set(value As Boolean)
                If value Then StartEdit(Nothing) Else StopCellEditing()
            End Set
        End Property

        ''' <summary>Opens the editor over the active cell, if the cell can be edited; text given replaces the cell's text.</summary>
        Private Sub StartEdit(initial As String)
            Dim s = ActiveSheet
            If _editor IsNot Nothing OrElse s Is Nothing Then Return
            Dim r = s.ActiveRowIndex, c = s.ActiveColumnIndex
            If r < 0 OrElse c < 0 OrElse r >= s.RowCount OrElse c >= s.ColumnCount Then Return
            If s.OperationMode = OperationMode.ReadOnly OrElse (s.Protect AndAlso s.Cells(r, c).Locked) Then Return
            Dim t = s.TypeAt(Area.Data, r, c)
            ' Cell types not caught here, DateTimeCellType among them, fall through to a plain
            ' TextBox below, so there is no drop-down calendar or spin button as FarPoint Spread's
            ' date-time editor offers.
            If TypeOf t Is CheckBoxCellType OrElse TypeOf t Is ButtonCellType OrElse TypeOf t Is ImageCellType Then Return
            If TypeOf t Is EditBaseCellType AndAlso DirectCast(t, EditBaseCellType).Static Then Return
            Dim f = CurrentFrame()
            Dim rect = CellRect(f, r, c)
            If rect.IsEmpty Then ShowCell(0, 0, r, c, VerticalPosition.Nearest, HorizontalPosition.Nearest) : rect = CellRect(CurrentFrame(), r, c)
            Dim ed As Control
            Dim combo = TryCast(t, ComboBoxCellType)
            If combo IsNot Nothing Then
                Dim cb As New ComboBox With {.DropDownStyle = If(combo.Editable, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList), .MaxDropDownItems = Math.Max(1, combo.MaxDrop)}
                cb.Items.AddRange(combo.Items)
                Dim cur = s.Cells(r, c).Text
                If combo.Editable Then cb.Text = If(initial, cur) Else cb.SelectedIndex = Array.IndexOf(combo.Items, cur)
                ' Closing the list puts the picked item into the cell, then tells the handlers.
                AddHandler cb.DropDownClosed, Sub()
                                                  If _editor Is cb Then StopCellEditing()
                                                  RaiseEvent ComboCloseUp(Me, New EditorNotifyEventArgs(New SpreadView(Me), cb, r, c))
                                              End Sub
                AddHandler cb.SelectedIndexChanged, Sub() RaiseEvent EditChange(Me, New EditorNotifyEventArgs(New SpreadView(Me), cb, r, c))
                ed = cb
            Else
                Dim tct = TryCast(t, TextCellType)
                ' The cell type's PasswordChar is not passed to this TextBox, so typed text shows
                ' in plain while editing, unlike FarPoint Spread, which masks it.
                Dim tb As New TextBox With {.BorderStyle = BorderStyle.None, .Multiline = tct IsNot Nothing AndAlso tct.Multiline,
                                            .WordWrap = tct IsNot Nothing AndAlso tct.WordWrap, .Text = If(initial, s.Cells(r, c).Text)}
                If tct IsNot Nothing AndAlso tct.MaxLength > 0 Then tb.MaxLength = tct.MaxLength
                AddHandler tb.TextChanged, Sub() RaiseEvent EditChange(Me, New EditorNotifyEventArgs(New SpreadView(Me), tb, r, c))
                ed = tb
            End If
            ed.Font = If(s.Cells(r, c).Font, Font)
            Dim back = s.Cells(r, c).BackColor
            ed.BackColor = If(back.IsEmpty, Color.White, back)
            ed.Bounds = New Rectangle(rect.X + 1, rect.Y + 1, Math.Max(8, rect.Width - 2), Math.Max(8, rect.Height - 2))
            AddHandler ed.PreviewKeyDown, Sub(o, e) e.IsInputKey = e.IsInputKey OrElse e.KeyCode = Keys.Tab OrElse e.KeyCode = Keys.Enter OrElse e.KeyCode = Keys.Escape
            AddHandler ed.KeyDown, AddressOf EditorKeyDown
            AddHandler ed.Leave, Sub() If _editor Is ed Then StopCellEditing()
            _editor = ed : _editRow = r : _editCol = c : _editSheet = s
            Controls.Add(ed)
            ed.Focus()
            Dim box = TryCast(ed, TextBox)
            If box IsNot Nothing Then
                If initial IsNot Nothing OrElse Not EditModeReplace Then box.SelectionStart = box.TextLength Else box.SelectAll()
            End If
            RaiseEvent EditModeOn(Me, New EditModeEventArgs(s, r, c))
        End Sub

        ''' <summary>Ends editing and keeps the typed text in the cell (Change is raised when it differs).</summary>
        Public Sub StopCellEditing()
            FinishEdit(True)
        End Sub

        Private Sub CancelEdit()
            FinishEdit(False)
        End Sub

        Private Sub FinishEdit(keep As Boolean)
            Dim ed = _editor
            If ed Is Nothing Then Return
            _editor = Nothing
            Dim s = _editSheet, r = _editRow, c = _editCol
            Dim changed = False
            If keep AndAlso r < s.RowCount AndAlso c < s.ColumnCount AndAlso ed.Text <> s.Cells(r, c).Text Then
                s.Cells(r, c).Text = ed.Text : changed = True
            End If
            Controls.Remove(ed)
            If IsHandleCreated Then BeginInvoke(New Action(AddressOf ed.Dispose)) Else ed.Dispose()
            Focus()
            RaiseEvent EditModeOff(Me, New EditModeEventArgs(s, r, c))
            If changed Then RaiseEvent Change(Me, New ChangeEventArgs(New SpreadView(Me), r, c))
            Invalidate()
        End Sub

        Private Sub EditorKeyDown(sender As Object, e As KeyEventArgs)
            Dim ks As New Keystroke(e.KeyCode, e.Modifiers)
            Dim tb = TryCast(sender, TextBox)
            If e.KeyCode = Keys.Enter AndAlso tb IsNot Nothing AndAlso tb.Multiline AndAlso (e.Alt OrElse e.Shift) Then Return
            If (e.KeyCode = Keys.Up OrElse e.KeyCode = Keys.Down) AndAlso (tb Is Nothing OrElse tb.Multiline) Then Return
            Dim action = ActionFor(InputMapMode.WhenAncestorOfFocused, ks)
            If action Is Nothing Then Return
            e.Handled = True : e.SuppressKeyPress = True
            RunAction(action)
        End Sub

        ' ---- Keyboard ----
        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Tab, Keys.Enter, Keys.Home, Keys.End, Keys.PageUp, Keys.PageDown, Keys.Escape
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            If e.Handled OrElse ActiveSheet Is Nothing Then Return
            Dim action = ActionFor(InputMapMode.WhenFocused, New Keystroke(e.KeyCode, e.Modifiers))
            If action Is Nothing Then action = ActionFor(InputMapMode.WhenAncestorOfFocused, New Keystroke(e.KeyCode, e.Modifiers))
            If action IsNot Nothing Then
                e.Handled = True
                RunAction(action)
            End If
        End Sub

        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If e.Handled OrElse _editor IsNot Nothing OrElse Char.IsControl(e.KeyChar) Then Return
            StartEdit(e.KeyChar.ToString())
            e.Handled = _editor IsNot Nothing
        End Sub

        Private Function MapKey(mode As InputMapMode, op As OperationMode) As String
            Return mode.ToString() & "|" & op.ToString()
        End Function

        Public Function GetInputMap(mode As InputMapMode) As InputMap
            Return GetInputMap(mode, If(ActiveSheet Is Nothing, OperationMode.Normal, ActiveSheet.OperationMode))
        End Function

        Public Function GetInputMap(mode As InputMapMode, operationMode As OperationMode) As InputMap
            Dim m As InputMap = Nothing
            If Not _maps.TryGetValue(MapKey(mode, operationMode), m) Then
                m = DefaultMap(mode)
                _maps(MapKey(mode, operationMode)) = m
            End If
            Return m
        End Function

        Public Sub SetInputMap(mode As InputMapMode, operationMode As OperationMode, value As InputMap)
            _maps(MapKey(mode, operationMode)) = value
        End Sub

        Public Sub SetInputMap(mode As InputMapMode, value As InputMap)
            SetInputMap(mode, If(ActiveSheet Is Nothing, OperationMode.Normal, ActiveSheet.OperationMode), value)
        End Sub

        Private Function ActionFor(mode As InputMapMode, ks As Keystroke) As Object
            Dim m = GetInputMap(mode)
            Return If(m Is Nothing, Nothing, m.Get(ks))
        End Function

        Private Shared Function DefaultMap(mode As InputMapMode) As InputMap
            Dim m As New InputMap()
            Dim put = Sub(k As Keys, mods As Keys, a As SpreadAction) m.Put(New Keystroke(k, mods), a)
            put(Keys.Enter, Keys.None, SpreadActions.MoveToNextRow) : put(Keys.Enter, Keys.Shift, SpreadActions.MoveToPreviousRow)
            put(Keys.Tab, Keys.None, SpreadActions.MoveToNextColumnWrap) : put(Keys.Tab, Keys.Shift, SpreadActions.MoveToPreviousColumnWrap)
            put(Keys.Escape, Keys.None, SpreadActions.CancelEditing)
            put(Keys.Up, Keys.None, SpreadActions.MoveToPreviousRow) : put(Keys.Down, Keys.None, SpreadActions.MoveToNextRow)
            If mode = InputMapMode.WhenAncestorOfFocused Then Return m
            put(Keys.Left, Keys.None, SpreadActions.MoveToPreviousColumn) : put(Keys.Right, Keys.None, SpreadActions.MoveToNextColumn)
            put(Keys.Up, Keys.Shift, SpreadActions.ExtendToPreviousRow) : put(Keys.Down, Keys.Shift, SpreadActions.ExtendToNextRow)
            put(Keys.Left, Keys.Shift, SpreadActions.ExtendToPreviousColumn) : put(Keys.Right, Keys.Shift, SpreadActions.ExtendToNextColumn)
            put(Keys.Home, Keys.None, SpreadActions.MoveToFirstColumn) : put(Keys.End, Keys.None, SpreadActions.MoveToLastColumn)
            put(Keys.Home, Keys.Control, SpreadActions.MoveToFirstCell) : put(Keys.End, Keys.Control, SpreadActions.MoveToLastCell)
            put(Keys.PageUp, Keys.None, SpreadActions.MoveToPreviousPageOfRows) : put(Keys.PageDown, Keys.None, SpreadActions.MoveToNextPageOfRows)
            put(Keys.F2, Keys.None, SpreadActions.StartEditing) : put(Keys.Delete, Keys.None, SpreadActions.ClearCell)
            put(Keys.F4, Keys.None, SpreadActions.ComboShowList) : put(Keys.Down, Keys.Alt, SpreadActions.ComboShowList)
            put(Keys.C, Keys.Control, SpreadActions.ClipboardCopy) : put(Keys.Insert, Keys.Control, SpreadActions.ClipboardCopy)
            put(Keys.X, Keys.Control, SpreadActions.ClipboardCut) : put(Keys.V, Keys.Control, SpreadActions.ClipboardPaste)
            Return m
        End Function

        ''' <summary>Runs a keystroke's action on the active sheet.</summary>
        Private Sub RunAction(action As Object)
            Dim s = ActiveSheet
            Dim name = If(TryCast(action, SpreadAction)?.Name, "")
            If s Is Nothing OrElse name = "None" Then Return
            Select Case name
                Case "StartEditing", "StartEditingFormula" : StartEdit(Nothing)
                Case "StopEditing", "CSEStopEditing" : StopCellEditing()
                Case "CancelEditing" : CancelEdit()
                Case "ComboShowList", "ShowSubEditor"
                    StartEdit(Nothing)
                    Dim cb = TryCast(_editor, ComboBox)
                    If cb IsNot Nothing Then cb.DroppedDown = True
                Case "DateTimeNow"
                    If Not (s.Protect AndAlso s.Cells(s.ActiveRowIndex, s.ActiveColumnIndex).Locked) Then
                        s.Cells(s.ActiveRowIndex, s.ActiveColumnIndex).Value = Date.Now
                        RaiseEvent Change(Me, New ChangeEventArgs(New SpreadView(Me), s.ActiveRowIndex, s.ActiveColumnIndex))
                    End If
                Case "ClearCell" : ClearSelected()
                Case "ClipboardCopy", "ClipboardCut"
                    If Not AutoClipboard Then Return
                    Dim b = Block()
                    Clipboard.SetText(s.GetClip(b.Row, b.Column, b.RowCount, b.ColumnCount) & vbCrLf)
                    If name = "ClipboardCut" Then ClearSelected()
                Case "ClipboardPaste", "ClipboardPasteAll", "ClipboardPasteValues"
                    If Not AutoClipboard OrElse Not Clipboard.ContainsText() Then Return
                    Paste(Clipboard.GetText())
                Case "SelectRow" : SelectBlock(New CellRange(s.ActiveRowIndex, -1, 1, -1), False)
                Case "SelectColumn" : SelectBlock(New CellRange(-1, s.ActiveColumnIndex, -1, 1), False)
                Case "SelectSheet" : SelectBlock(New CellRange(-1, -1, -1, -1), False)
                Case Else
                    If name.StartsWith("MoveTo") Then
                        If _editor IsNot Nothing Then StopCellEditing()
                        Dim p = Target(name.Substring(6), s.ActiveRowIndex, s.ActiveColumnIndex)
                        MoveActive(p.Y, p.X, False)
                    ElseIf name.StartsWith("ExtendTo") AndAlso s.SelectionPolicy <> SelectionPolicy.Single Then
                        Dim from = If(s.IsBlockSelected, _extendEnd, New Point(s.ActiveColumnIndex, s.ActiveRowIndex))
                        If Not s.IsBlockSelected Then _anchor = from
                        Dim p = Target(name.Substring(8), from.Y, from.X)
                        ExtendTo(p.Y, p.X)
                    ElseIf name.StartsWith("ScrollTo") Then
                        Dim p = Target(name.Substring(8), s.TopRow, s.LeftColumn)
                        s.TopRow = Math.Max(s.FrozenRowCount, p.Y) : SetLeft(Math.Max(s.FrozenColumnCount, p.X))
                    End If
            End Select
        End Sub

        ''' <summary>Where a move lands from (r, c), skipping hidden rows and columns.</summary>
        Private Function Target(what As String, r As Integer, c As Integer) As Point
            Dim s = ActiveSheet
            Dim f = CurrentFrame()
            Dim pageRows = Math.Max(1, f.Rows.Count - 1), pageCols = Math.Max(1, f.Cols.Count - 1)
            Dim lastR = s.RowCount - 1, lastC = s.ColumnCount - 1
            Dim stepR = Function(from As Integer, d As Integer) As Integer
                            Dim x = from + d
                            While x >= 0 AndAlso x <= lastR AndAlso Not s.RowLines(x).Visible : x += Math.Sign(d) : End While
                            Return If(x < 0 OrElse x > lastR, from, x)
                        End Function
            Dim stepC = Function(from As Integer, d As Integer) As Integer
                            Dim x = from + d
                            While x >= 0 AndAlso x <= lastC AndAlso Not s.ColLines(x).Visible : x += Math.Sign(d) : End While
                            Return If(x < 0 OrElse x > lastC, from, x)
                        End Function
            Select Case what
                Case "NextRow" : r = stepR(r, 1)
                Case "PreviousRow" : r = stepR(r, -1)
                Case "NextColumn" : c = stepC(c, 1)
                Case "PreviousColumn" : c = stepC(c, -1)
                Case "NextColumnWrap"
                    If stepC(c, 1) <> c Then c = stepC(c, 1) Else If stepR(r, 1) <> r Then r = stepR(r, 1) : c = stepC(-1, 1)
                Case "PreviousColumnWrap"
                    If stepC(c, -1) <> c Then c = stepC(c, -1) Else If stepR(r, -1) <> r Then r = stepR(r, -1) : c = stepC(lastC + 1, -1)
                Case "FirstColumn" : c = 0
                Case "LastColumn" : c = lastC
                Case "FirstCell" : r = 0 : c = 0
                Case "LastCell" : r = lastR : c = lastC
                Case "NextPageOfRows" : r = Math.Min(lastR, r + pageRows)
                Case "PreviousPageOfRows" : r = Math.Max(0, r - pageRows)
                Case "NextPageOfColumns" : c = Math.Min(lastC, c + pageCols)
                Case "PreviousPageOfColumns" : c = Math.Max(0, c - pageCols)
            End Select
            Return New Point(c, r)
        End Function

        ''' <summary>The selected block, or the active cell.</summary>
        Private Function Block() As CellRange
            Dim s = ActiveSheet
            Return If(s.GetSelection(s.SelectionCount - 1), New CellRange(s.ActiveRowIndex, s.ActiveColumnIndex, 1, 1))
        End Function

        Private Sub ClearSelected()
            Dim s = ActiveSheet
            Dim b = Block()
            For Each p In s.Expand(b)
                If s.Protect AndAlso s.Cells(p.X, p.Y).Locked OrElse s.Cells(p.X, p.Y).Value Is Nothing Then Continue For
                s.Cells(p.X, p.Y).Value = Nothing
                RaiseEvent Change(Me, New ChangeEventArgs(New SpreadView(Me), p.X, p.Y))
            Next
        End Sub

        ''' <summary>Pastes tab/line-separated text at the selection's first cell; raises ClipboardPasted.</summary>
        Private Sub Paste(text As String)
            Dim s = ActiveSheet
            Dim b = Block()
            Dim lines = text.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            Dim cols = lines.Max(Function(l) l.Split(ChrW(9)).Length)
            Dim r0 = Math.Max(0, b.Row), c0 = Math.Max(0, b.Column)
            Dim range As New CellRange(r0, c0, Math.Min(lines.Length, s.RowCount - r0), Math.Min(cols, s.ColumnCount - c0))
            For Each p In s.Expand(range)
                Dim fields = lines(p.X - r0).Split(ChrW(9))
                If p.Y - c0 < fields.Length AndAlso Not (s.Protect AndAlso s.Cells(p.X, p.Y).Locked) Then s.Cells(p.X, p.Y).Text = fields(p.Y - c0)
            Next
            RaiseEvent ClipboardPasted(Me, New ClipboardPastedEventArgs(range))
        End Sub

        Protected Overrides Sub OnGotFocus(e As EventArgs)
            MyBase.OnGotFocus(e) : Invalidate()
        End Sub
        Protected Overrides Sub OnLostFocus(e As EventArgs)
            MyBase.OnLostFocus(e) : Invalidate()
        End Sub

        ' ---- Printing ----
        Public Sub PrintSheet(sheetIndex As Integer)
            If sheetIndex >= 0 AndAlso sheetIndex < Sheets.Count Then PrintSheet(Sheets(sheetIndex))
        End Sub

        ''' <summary>Prints the sheet's rows page by page (or shows them in a preview when PrintInfo.Preview).</summary>
        Public Sub PrintSheet(sheet As SheetView)
            Dim info = If(sheet.PrintInfo, New PrintInfo())
            Using doc As New Drawing.Printing.PrintDocument()
                doc.DocumentName = If(info.JobName, sheet.SheetName)
                doc.DefaultPageSettings.Landscape = info.Orientation = PrintOrientation.Landscape
                Dim m = info.Margin
                If m IsNot Nothing AndAlso m.Left + m.Top + m.Right + m.Bottom > 0 Then doc.DefaultPageSettings.Margins = New Drawing.Printing.Margins(m.Left, m.Right, m.Top, m.Bottom)
                Dim top = 0
                AddHandler doc.BeginPrint, Sub() top = 0
                AddHandler doc.PrintPage,
                    Sub(o, e)
                        ' Each page is laid out from column 0, so columns past the page's right
                        ' edge never print, and PrintType and PageOrder are not read. FarPoint
                        ' Spread carries wide sheets over further pages in the page order set.
                        Dim f = MakeFrame(sheet, e.MarginBounds, top, 0, False)
                        Dim full = f.Rows.Where(Function(x) x.Pos + x.Size <= e.MarginBounds.Bottom).ToList()
                        f.Rows = full
                        PaintSheet(e.Graphics, f, False)
                        top = If(full.Count = 0, sheet.RowCount, full.Last().Index + 1)
                        e.HasMorePages = top < sheet.RowCount
                    End Sub
                If info.Preview Then
                    Using dlg As New PrintPreviewDialog With {.Document = doc} : dlg.ShowDialog(FindForm()) : End Using
                ElseIf info.ShowPrintDialog Then
                    Using dlg As New PrintDialog With {.Document = doc}
                        If dlg.ShowDialog(FindForm()) = DialogResult.OK Then doc.Print()
                    End Using
                Else
                    doc.Print()
                End If
            End Using
        End Sub

        ' ---- Files ----
        ''' <summary>Loads sheets saved by Save (the stand-in's XML).</summary>
        Public Sub Open(fileName As String)
            Using fs = IO.File.OpenRead(fileName) : Open(fs) : End Using
        End Sub
        Public Sub Open(stream As IO.Stream)
            CancelEdit()
            SpreadFile.Load(Me, stream)
            Invalidate()
        End Sub
        Public Sub OpenSpreadFile(fileName As String, sheetIndex As Integer)
            Open(fileName)
            If sheetIndex >= 0 AndAlso sheetIndex < Sheets.Count Then ActiveSheetIndex = sheetIndex
        End Sub

        ''' <summary>Writes every sheet to a file; with dataOnly, values without styles.</summary>
        Public Sub Save(fileName As String, dataOnly As Boolean)
            Using fs = IO.File.Create(fileName) : Save(fs, dataOnly) : End Using
        End Sub
        Public Sub Save(stream As IO.Stream, dataOnly As Boolean)
            StopCellEditing()
            SpreadFile.Save(Me, stream, dataOnly)
        End Sub
    End Class

End Namespace
