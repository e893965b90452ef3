' Stand-in for the FarPoint Spread grid library, which can't be had here: the sheet model. A SheetView keeps
' its cells (value, tag, note, style) in rows; inserting, removing or sorting rows moves their cells, spans
' and selections. Headers keep cells of their own. Only the members the programs call.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread.Model
Imports ICellType = FarPoint.Win.Spread.CellType.ICellType

Namespace FarPoint.Win.Spread

    Friend Enum Area
        Data
        ColumnHeader
        RowHeader
    End Enum

    Friend Class CellData
        Public Value As Object
        Public Tag As Object
        Public Note As String
        Public NoteStyle As NoteStyle
        Public CanFocus As Boolean = True
        Public Style As New StyleInfo()
    End Class

    ''' <summary>A row or a column: its size and settings; a data row also holds its cells.</summary>
    Friend Class LineData
        Public Size As Single = -1
        Public Visible As Boolean = True
        Public Resizable As Boolean = True
        Public CanFocus As Boolean = True
        Public Tag As Object
        Public Label As String
        Public StyleName As String
        Public MergePolicy As MergePolicy
        Public SortIndicator As SortIndicator
        Public Style As New StyleInfo()
        Public Cells As New Dictionary(Of Integer, CellData)
        Public HeadCells As New Dictionary(Of Integer, CellData)
    End Class

    Public Class SheetView
        Implements ISupportInitialize

        Friend Owner As FpSpread
        Friend RowLines As New List(Of LineData)
        Friend ColLines As New List(Of LineData)
        Friend HeadRowLines As New List(Of LineData)
        Friend HeadColLines As New List(Of LineData)
        Friend Spans As New List(Of CellRange)
        Friend HeadSpans As New List(Of CellRange)
        Friend Selections As New List(Of CellRange)
        Friend DefaultRowHeight As Single = 20
        Friend DefaultColumnWidth As Single = 60
        Friend DefaultHeadWidth As Single = 40
        Friend CustomNames As New Dictionary(Of String, String)
        Private _activeRow, _activeCol As Integer

        Public Event CellChanged As SheetViewEventHandler

        Public Sub New()
            Reset()
        End Sub
        Public Sub New(sheetName As String)
            Reset()
            Me.SheetName = sheetName
        End Sub

        ''' <summary>Back to an empty sheet with default settings.</summary>
        Public Sub Reset()
            RowLines.Clear() : ColLines.Clear() : HeadRowLines.Clear() : HeadColLines.Clear()
            Spans.Clear() : HeadSpans.Clear() : Selections.Clear()
            HeadRowLines.Add(New LineData()) : HeadColLines.Add(New LineData())
            DefaultStyle = New StyleInfo() : SheetCornerStyle = New StyleInfo()
            ColumnFooterSheetCornerStyle = New StyleInfo() : FilterBarHeaderStyle = New StyleInfo()
            ColumnHeader = New ColumnHeader(Me) : RowHeader = New RowHeader(Me)
            ColumnFooter = New ColumnFooter(Me) : FilterBar = New FilterBar()
            AlternatingRows = New AlternatingRows()
            _activeRow = 0 : _activeCol = 0
            FrozenRowCount = 0 : FrozenColumnCount = 0 : TopRow = 0 : LeftColumn = 0
            Protect = True : OperationMode = OperationMode.Normal : SelectionPolicy = SelectionPolicy.MultiRange
            HorizontalGridLine = New GridLine() : VerticalGridLine = New GridLine()
            SelectionBackColor = Color.Empty : SelectionForeColor = Color.Empty : LockBackColor = Color.Empty
            GrayAreaBackColor = SystemColors.ControlDark
            PrintInfo = New PrintInfo()
            Repaint()
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            Repaint()
        End Sub

        Friend Sub Repaint()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub

        ' ---- Settings kept as given ----
        Public Property SheetName As String = "Sheet1"
        Public Property DefaultStyle As StyleInfo
        Public Property DefaultStyleName As String
        Public Property SheetCornerStyle As StyleInfo
        Public Property ColumnFooterSheetCornerStyle As StyleInfo
        Public Property FilterBarHeaderStyle As StyleInfo
        Public Property GrayAreaBackColor As Color
        Public Property LockBackColor As Color
        Public Property SelectionBackColor As Color
        Public Property SelectionForeColor As Color
        Public Property SelectionFont As Font
        Public Property HorizontalGridLine As GridLine
        Public Property VerticalGridLine As GridLine
        Public Property Protect As Boolean
        Public Property OperationMode As OperationMode
        Public Property SelectionPolicy As SelectionPolicy
        Public Property SelectionUnit As SelectionUnit
        Public Property ReferenceStyle As ReferenceStyle
        Public Property FrozenRowCount As Integer
        Public Property FrozenColumnCount As Integer
        Public Property PrintInfo As PrintInfo
        Public Property ZoomFactor As Single = 1
        Public Property AlternatingRows As AlternatingRows
        ''' <summary>
        ''' Any object is kept here as given and nothing is taken from it when the sheet is drawn.
        ''' In FarPoint Spread, ActiveSkin takes a SheetSkin, and its colors and styles are applied
        ''' to the sheet.
        ''' </summary>
        Public Property ActiveSkin As Object
        Public Property AllowTableCorner As Boolean
        Public Property AutoCalculation As Boolean = True
        Public Property Redraw As Boolean = True
        Public Property StartingRowNumber As Integer = 1
        Public Property StartingColumnNumber As Integer = 1
        Public ReadOnly Property Cells As New Cells(Me, Area.Data)
        Public ReadOnly Property Rows As New Rows(Me, Area.Data)
        Public ReadOnly Property Columns As New Columns(Me, Area.Data)
        Public Property ColumnHeader As ColumnHeader
        Public Property RowHeader As RowHeader
        Public Property ColumnFooter As ColumnFooter
        Public Property FilterBar As FilterBar
        ''' <summary>First scrollable row and column shown.</summary>
        Public Property TopRow As Integer
        Public Property LeftColumn As Integer

        Public Property RowHeaderVisible As Boolean
            Get
                Return RowHeader.Visible
            End Get
            Set(value As Boolean)
                RowHeader.Visible = value
            End Set
        End Property
        Public Property ColumnHeaderVisible As Boolean
            Get
                Return ColumnHeader.Visible
            End Get
            Set(value As Boolean)
                ColumnHeader.Visible = value
            End Set
        End Property
        Public Property ColumnHeaderRowCount As Integer
            Get
                Return ColumnHeader.RowCount
            End Get
            Set(value As Integer)
                ColumnHeader.RowCount = value
            End Set
        End Property
        Public Property RowHeaderColumnCount As Integer
            Get
                Return RowHeader.ColumnCount
            End Get
            Set(value As Integer)
                RowHeader.ColumnCount = value
            End Set
        End Property

        ' ---- Size ----
        Friend Shared Sub Resize(lines As List(Of LineData), n As Integer)
            n = Math.Max(0, n)
            If lines.Count > n Then lines.RemoveRange(n, lines.Count - n)
            While lines.Count < n : lines.Add(New LineData()) : End While
        End Sub

        Public Property RowCount As Integer
            Get
                Return RowLines.Count
            End Get
            Set(value As Integer)
                Resize(RowLines, value)
                Spans.RemoveAll(Function(s) s.Row >= value)
                Selections.RemoveAll(Function(s) s.Row >= value)
                Repaint()
            End Set
        End Property

        Public Property ColumnCount As Integer
            Get
                Return ColLines.Count
            End Get
            Set(value As Integer)
                Resize(ColLines, value)
                For Each l In RowLines.Concat(HeadRowLines)
                    For Each k In l.Cells.Keys.Where(Function(c) c >= value).ToList() : l.Cells.Remove(k) : Next
                Next
                Spans.RemoveAll(Function(s) s.Column >= value)
                HeadSpans.RemoveAll(Function(s) s.Column >= value)
                Selections.RemoveAll(Function(s) s.Column >= value)
                Repaint()
            End Set
        End Property

        ''' <summary>Inserts empty rows; the rows below move down with their cells, spans and selections.</summary>
        Public Sub AddRows(row As Integer, count As Integer)
            If count <= 0 Then Return
            For i = 1 To count : RowLines.Insert(Math.Min(Math.Max(row, 0), RowLines.Count), New LineData()) : Next
            ShiftRows(row, count)
        End Sub

        ''' <summary>Removes rows; the rows below move up.</summary>
        Public Sub RemoveRows(row As Integer, count As Integer)
            If row < 0 OrElse row >= RowLines.Count OrElse count <= 0 Then Return
            count = Math.Min(count, RowLines.Count - row)
            RowLines.RemoveRange(row, count)
            Spans.RemoveAll(Function(s) s.Row >= row AndAlso s.Row < row + count)
            Selections.RemoveAll(Function(s) s.Row >= row AndAlso s.Row < row + count)
            ShiftRows(row + count, -count)
        End Sub

        Private Sub ShiftRows(from As Integer, delta As Integer)
            Dim shift = Function(list As List(Of CellRange)) list.Select(Function(s) If(s.Row >= from, New CellRange(s.Row + delta, s.Column, s.RowCount, s.ColumnCount), s)).ToList()
            Spans = shift(Spans) : Selections = shift(Selections)
            If _activeRow >= from Then _activeRow = Math.Max(0, _activeRow + delta)
            Repaint()
        End Sub

        ''' <summary>Sorts the rows (with their cells) by the values of one column; rows with no value there go last.</summary>
        Public Sub SortRows(column As Integer, ascending As Boolean, showIndicator As Boolean)
            Dim key = Function(l As LineData) As Object
                          Dim d As CellData = Nothing
                          Return If(l.Cells.TryGetValue(column, d), d.Value, Nothing)
                      End Function
            Dim blank = Function(l As LineData) key(l) Is Nothing OrElse Convert.ToString(key(l)) = ""
            Dim filled = RowLines.Where(Function(l) Not blank(l))
            RowLines = If(ascending, filled.OrderBy(key, New ValueComparer()), filled.OrderByDescending(key, New ValueComparer())).
                       Concat(RowLines.Where(blank)).ToList()
            If showIndicator AndAlso column >= 0 AndAlso column < ColLines.Count Then
                ColLines(column).SortIndicator = If(ascending, SortIndicator.Ascending, SortIndicator.Descending)
            End If
            Repaint()
        End Sub

        Private Class ValueComparer
            Implements IComparer(Of Object)
            Public Function Compare(x As Object, y As Object) As Integer Implements IComparer(Of Object).Compare
                Dim a As String = If(x Is Nothing, "", Convert.ToString(x)), b As String = If(y Is Nothing, "", Convert.ToString(y))
                Dim da, db As Double
                If Double.TryParse(a, da) AndAlso Double.TryParse(b, db) Then Return da.CompareTo(db)
                Return String.Compare(a, b, StringComparison.CurrentCulture)
            End Function
        End Class

        ' ---- Cell storage and styles ----
        Friend Function LinesOf(a As Area, rows As Boolean) As List(Of LineData)
            If rows Then Return If(a = Area.ColumnHeader, HeadRowLines, RowLines)
            Return If(a = Area.RowHeader, HeadColLines, ColLines)
        End Function

        Friend Function CellAt(a As Area, r As Integer, c As Integer, create As Boolean) As CellData
            Dim rows = LinesOf(a, True), cols = LinesOf(a, False)
            If r < 0 OrElse c < 0 OrElse r >= rows.Count OrElse c >= cols.Count Then Return Nothing
            Dim dict = If(a = Area.RowHeader, rows(r).HeadCells, rows(r).Cells)
            Dim d As CellData = Nothing
            If Not dict.TryGetValue(c, d) AndAlso create Then
                d = New CellData() : dict(c) = d
            End If
            Return d
        End Function

        Friend Function NamedStyleOf(name As String) As StyleInfo
            If name Is Nothing OrElse Owner Is Nothing Then Return Nothing
            Return Owner.NamedStyles.Find(name)
        End Function

        Friend Function AreaDefault(a As Area) As StyleInfo
            Select Case a
                Case Area.ColumnHeader : Return ColumnHeader.DefaultStyle
                Case Area.RowHeader : Return RowHeader.DefaultStyle
                Case Else : Return DefaultStyle
            End Select
        End Function

        ''' <summary>The styles a cell's look comes from, nearest first.</summary>
        Friend Iterator Function StyleChain(a As Area, r As Integer, c As Integer) As IEnumerable(Of StyleInfo)
            Dim d = CellAt(a, r, c, False)
            If d IsNot Nothing Then Yield d.Style
            ' Headers take no style from the data rows and columns they share.
            Dim rows = If(a = Area.RowHeader, New List(Of LineData), LinesOf(a, True))
            Dim cols = If(a = Area.ColumnHeader, New List(Of LineData), LinesOf(a, False))
            If r >= 0 AndAlso r < rows.Count Then
                Yield rows(r).Style
                If rows(r).StyleName IsNot Nothing Then Yield NamedStyleOf(rows(r).StyleName)
            End If
            If c >= 0 AndAlso c < cols.Count Then
                Yield cols(c).Style
                If cols(c).StyleName IsNot Nothing Then Yield NamedStyleOf(cols(c).StyleName)
            End If
            If a = Area.Data AndAlso AlternatingRows.Count > 1 AndAlso r >= 0 AndAlso r Mod AlternatingRows.Count > 0 Then
                Dim alt = AlternatingRows(r Mod AlternatingRows.Count)
                Dim s As New StyleInfo()
                If Not alt.BackColor.IsEmpty Then s.BackColor = alt.BackColor
                If Not alt.ForeColor.IsEmpty Then s.ForeColor = alt.ForeColor
                Yield s
            End If
            Dim def = AreaDefault(a)
            Yield def
            If def.Parent IsNot Nothing Then Yield NamedStyleOf(def.Parent)
            If a = Area.Data AndAlso DefaultStyleName IsNot Nothing Then Yield NamedStyleOf(DefaultStyleName)
        End Function

        Friend Function EffV(Of T)(a As Area, r As Integer, c As Integer, name As String, dflt As T) As T
            For Each s In StyleChain(a, r, c)
                Dim v As Object = Nothing
                If s IsNot Nothing AndAlso s.Values.TryGetValue(name, v) Then Return CType(v, T)
            Next
            Return dflt
        End Function

        Friend Function TypeAt(a As Area, r As Integer, c As Integer) As ICellType
            Return If(EffV(Of ICellType)(a, r, c, "CellType", Nothing), PlainType)
        End Function
        Friend Shared ReadOnly PlainType As New CellType.BaseCellType()

        Friend Sub RaiseCellChanged(r As Integer, c As Integer)
            RaiseEvent CellChanged(Me, New SheetViewEventArgs(r, c))
            Repaint()
        End Sub

        Public Function GetStyleInfo(row As Integer, column As Integer) As StyleInfo
            Dim s As New StyleInfo()
            For Each st In StyleChain(Area.Data, row, column).Reverse()
                If st IsNot Nothing Then
                    For Each kv In st.Values : s.Values(kv.Key) = kv.Value : Next
                End If
            Next
            Return s
        End Function

        ' ---- Values ----
        Public Function GetValue(row As Integer, column As Integer) As Object
            Return Cells(row, column).Value
        End Function
        Public Sub SetValue(row As Integer, column As Integer, value As Object)
            Cells(row, column).Value = value
        End Sub
        Public Function GetText(row As Integer, column As Integer) As String
            Return Cells(row, column).Text
        End Function
        Public Sub SetText(row As Integer, column As Integer, value As String)
            Cells(row, column).Text = value
        End Sub

        ''' <summary>Empties the cells of a block; with dataOnly False their styles go too.</summary>
        Public Sub ClearRange(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer, dataOnly As Boolean)
            For Each rc In Expand(New CellRange(row, column, rowCount, columnCount))
                Dim d = CellAt(Area.Data, rc.X, rc.Y, False)
                If d Is Nothing Then Continue For
                d.Value = Nothing
                If Not dataOnly Then RowLines(rc.X).Cells.Remove(rc.Y)
            Next
            Repaint()
        End Sub

        ''' <summary>Every (row, column) of a block, within the sheet; -1 means all rows or columns.</summary>
        Friend Iterator Function Expand(range As CellRange) As IEnumerable(Of Point)
            Dim r0 = If(range.Row < 0, 0, range.Row), n = If(range.Row < 0, RowCount, range.RowCount)
            Dim c0 = If(range.Column < 0, 0, range.Column), m = If(range.Column < 0, ColumnCount, range.ColumnCount)
            For r = r0 To Math.Min(r0 + n, RowCount) - 1
                For c = c0 To Math.Min(c0 + m, ColumnCount) - 1
                    Yield New Point(r, c)
                Next
            Next
        End Function

        ''' <summary>The shown text of a block: tab between columns, a line break between rows.</summary>
        Public Function GetClip(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer) As String
            Dim r0 = If(row < 0, 0, row), n = If(row < 0, Me.RowCount, rowCount)
            Dim c0 = If(column < 0, 0, column), m = If(column < 0, Me.ColumnCount, columnCount)
            Dim lines As New List(Of String)
            For r = r0 To Math.Min(r0 + n, Me.RowCount) - 1
                Dim fields As New List(Of String)
                For c = c0 To Math.Min(c0 + m, Me.ColumnCount) - 1 : fields.Add(Cells(r, c).Text) : Next
                lines.Add(String.Join(vbTab, fields))
            Next
            Return String.Join(vbCrLf, lines)
        End Function

        ''' <summary>Puts tab/line-separated text into a block, as if typed into each cell.</summary>
        Public Sub SetClip(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer, value As String)
            If value Is Nothing Then Return
            Dim lines = value.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            For i = 0 To Math.Min(lines.Length, If(rowCount < 0, Integer.MaxValue, rowCount)) - 1
                Dim fields = lines(i).Split(ChrW(9))
                For j = 0 To Math.Min(fields.Length, If(columnCount < 0, Integer.MaxValue, columnCount)) - 1
                    If row + i < Me.RowCount AndAlso column + j < Me.ColumnCount Then Cells(row + i, column + j).Text = fields(j)
                Next
            Next
        End Sub

        Public Function GetPreferredRowHeight(row As Integer) As Single
            Return Rows(row).GetPreferredHeight()
        End Function

        Public Function GetRowVisible(row As Integer) As Boolean
            Return Rows(row).Visible
        End Function
        Public Sub SetRowVisible(row As Integer, visible As Boolean)
            Rows(row).Visible = visible
        End Sub
        Public Function GetColumnVisible(column As Integer) As Boolean
            Return Columns(column).Visible
        End Function
        Public Sub SetColumnVisible(column As Integer, visible As Boolean)
            Columns(column).Visible = visible
        End Sub
        Public Function GetColumnWidth(column As Integer) As Single
            Return Columns(column).Width
        End Function
        Public Sub SetColumnWidth(column As Integer, width As Single)
            Columns(column).Width = width
        End Sub

        ''' <summary>The cell of the column header (header row, column).</summary>
        Public Function ColumnHeaders(row As Integer, column As Integer) As Cell
            Return ColumnHeader.Cells(row, column)
        End Function

        Public Sub AddCustomName(name As String, formula As String, baseRow As Integer, baseColumn As Integer, isFormula As Boolean, comment As String)
            ' Only the name and the formula text are kept in this stub; the base row and column,
            ' the formula flag and the comment are ignored. In FarPoint Spread, the base cell
            ' anchors the relative references of the named expression.
            CustomNames(name) = formula
        End Sub

        ' ---- Spans ----
        Friend Shared Sub AddSpan(list As List(Of CellRange), r As Integer, c As Integer, rc As Integer, cc As Integer)
            list.RemoveAll(Function(s) s.Row < r + rc AndAlso r < s.Row + s.RowCount AndAlso s.Column < c + cc AndAlso c < s.Column + s.ColumnCount)
            If rc > 1 OrElse cc > 1 Then list.Add(New CellRange(r, c, rc, cc))
        End Sub
        Friend Shared Function SpanAt(list As List(Of CellRange), r As Integer, c As Integer) As CellRange
            Return list.FirstOrDefault(Function(s) s.Contains(r, c))
        End Function

        Public Sub AddSpanCell(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            AddSpan(Spans, row, column, rowCount, columnCount) : Repaint()
        End Sub
        Public Sub RemoveSpanCell(row As Integer, column As Integer)
            Spans.RemoveAll(Function(s) s.Row = row AndAlso s.Column = column) : Repaint()
        End Sub
        ''' <summary>The span that covers the cell, or Nothing.</summary>
        Public Function GetSpanCell(row As Integer, column As Integer) As CellRange
            Return SpanAt(Spans, row, column)
        End Function
        Public Sub AddColumnHeaderSpanCell(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            AddSpan(HeadSpans, row, column, rowCount, columnCount) : Repaint()
        End Sub
        Public Sub RemoveColumnHeaderSpanCell(row As Integer, column As Integer)
            HeadSpans.RemoveAll(Function(s) s.Row = row AndAlso s.Column = column) : Repaint()
        End Sub

        ' ---- Active cell and selections ----
        Public Property ActiveRowIndex As Integer
            Get
                Return _activeRow
            End Get
            Set(value As Integer)
                _activeRow = value : Repaint()
            End Set
        End Property
        Public Property ActiveColumnIndex As Integer
            Get
                Return _activeCol
            End Get
            Set(value As Integer)
                _activeCol = value : Repaint()
            End Set
        End Property
        Public Sub SetActiveCell(row As Integer, column As Integer)
            _activeRow = row : _activeCol = column : Repaint()
        End Sub
        Public Sub SetActiveCell(row As Integer, column As Integer, clearSelection As Boolean)
            If clearSelection Then Selections.Clear()
            SetActiveCell(row, column)
        End Sub

        Public Sub AddSelection(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            If SelectionPolicy = SelectionPolicy.Single OrElse SelectionPolicy = SelectionPolicy.Range Then Selections.Clear()
            Selections.Add(New CellRange(row, column, rowCount, columnCount))
            Repaint()
        End Sub
        Public Sub RemoveSelection(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            Selections.RemoveAll(Function(s) s.Row < row + rowCount AndAlso row < s.Row + s.RowCount AndAlso
                                             s.Column < column + columnCount AndAlso column < s.Column + s.ColumnCount)
            Repaint()
        End Sub
        Public Sub ClearSelection()
            Selections.Clear() : Repaint()
        End Sub
        Public Function GetSelections() As CellRange()
            Return Selections.ToArray()
        End Function
        ''' <summary>The selection with that index, or Nothing.</summary>
        Public Function GetSelection(index As Integer) As CellRange
            Return If(index >= 0 AndAlso index < Selections.Count, Selections(index), Nothing)
        End Function
        Public ReadOnly Property SelectionCount As Integer
            Get
                Return Selections.Count
            End Get
        End Property
        Public ReadOnly Property IsBlockSelected As Boolean
            Get
                Return Selections.Any(Function(s) s.Row < 0 OrElse s.Column < 0 OrElse s.RowCount > 1 OrElse s.ColumnCount > 1)
            End Get
        End Property
        Friend Function IsSelected(r As Integer, c As Integer) As Boolean
            Return Selections.Any(Function(s) s.Contains(r, c))
        End Function
    End Class

    ''' <summary>A cell, row or column (or a block of them): the style settings read and written through it.</summary>
    Public MustInherit Class StyledRange
        Friend MustOverride Function GetStyle(Of T)(name As String, dflt As T) As T
        Friend MustOverride Sub SetStyle(name As String, value As Object)

        Public Property Locked As Boolean
            Get
                Return GetStyle("Locked", False)
            End Get
            Set(value As Boolean)
                SetStyle("Locked", value)
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return GetStyle("BackColor", Color.Empty)
            End Get
            Set(value As Color)
                SetStyle("BackColor", value)
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return GetStyle("ForeColor", Color.Empty)
            End Get
            Set(value As Color)
                SetStyle("ForeColor", value)
            End Set
        End Property
        Public Property Font As Font
            Get
                Return GetStyle(Of Font)("Font", Nothing)
            End Get
            Set(value As Font)
                SetStyle("Font", value)
            End Set
        End Property
        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return GetStyle("HorizontalAlignment", CellHorizontalAlignment.General)
            End Get
            Set(value As CellHorizontalAlignment)
                SetStyle("HorizontalAlignment", value)
            End Set
        End Property
        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return GetStyle("VerticalAlignment", CellVerticalAlignment.General)
            End Get
            Set(value As CellVerticalAlignment)
                SetStyle("VerticalAlignment", value)
            End Set
        End Property
        Public Property CellType As ICellType
            Get
                Return GetStyle(Of ICellType)("CellType", Nothing)
            End Get
            Set(value As ICellType)
                SetStyle("CellType", value)
            End Set
        End Property
        Public Property Border As IBorder
            Get
                Return GetStyle(Of IBorder)("Border", Nothing)
            End Get
            Set(value As IBorder)
                SetStyle("Border", value)
            End Set
        End Property
        Public Property TextIndent As Integer
            Get
                Return GetStyle("TextIndent", 0)
            End Get
            Set(value As Integer)
                SetStyle("TextIndent", value)
            End Set
        End Property
    End Class

    ''' <summary>A cell or a block of cells (inclusive corners) of one area; reads from the first cell, writes to all.</summary>
    Public Class Cell
        Inherits StyledRange
        Private ReadOnly _s As SheetView, _a As Area, _r As Integer, _c As Integer, _r2 As Integer, _c2 As Integer

        Friend Sub New(s As SheetView, a As Area, r As Integer, c As Integer, r2 As Integer, c2 As Integer)
            _s = s : _a = a : _r = r : _c = c : _r2 = r2 : _c2 = c2
        End Sub

        Private Function Anchor() As CellData
            Return _s.CellAt(_a, _r, _c, False)
        End Function

        Private Sub ForEach(act As Action(Of CellData, Integer, Integer))
            For r = _r To _r2
                For c = _c To _c2
                    Dim d = _s.CellAt(_a, r, c, True)
                    If d IsNot Nothing Then act(d, r, c)
                Next
            Next
            If _a = Area.Data Then _s.RaiseCellChanged(_r, _c) Else _s.Repaint()
        End Sub

        Friend Overrides Function GetStyle(Of T)(name As String, dflt As T) As T
            Return _s.EffV(_a, _r, _c, name, dflt)
        End Function
        Friend Overrides Sub SetStyle(name As String, value As Object)
            ForEach(Sub(d, r, c) d.Style.SetV(name, value))
        End Sub

        Public ReadOnly Property Row As Integer
            Get
                Return _r
            End Get
        End Property
        Public ReadOnly Property Column As Integer
            Get
                Return _c
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim d = Anchor()
                Return If(d Is Nothing, Nothing, d.Value)
            End Get
            Set(value As Object)
                ForEach(Sub(d, r, c) d.Value = value)
            End Set
        End Property

        ''' <summary>The shown form of the value; setting it parses the text by the cell type.</summary>
        Public Property Text As String
            Get
                Return _s.TypeAt(_a, _r, _c).Format(Value)
            End Get
            Set(value As String)
                ForEach(Sub(d, r, c) d.Value = _s.TypeAt(_a, r, c).Parse(If(value, "")))
            End Set
        End Property

        Public Property Tag As Object
            Get
                Dim d = Anchor()
                Return If(d Is Nothing, Nothing, d.Tag)
            End Get
            Set(value As Object)
                ForEach(Sub(d, r, c) d.Tag = value)
            End Set
        End Property

        Public Property Note As String
            Get
                Dim d = Anchor()
                Return If(d Is Nothing, Nothing, d.Note)
            End Get
            Set(value As String)
                ForEach(Sub(d, r, c) d.Note = value)
            End Set
        End Property

        Public Property NoteStyle As NoteStyle
            Get
                Dim d = Anchor()
                Return If(d Is Nothing, NoteStyle.PopupNote, d.NoteStyle)
            End Get
            Set(value As NoteStyle)
                ForEach(Sub(d, r, c) d.NoteStyle = value)
            End Set
        End Property

        Public Property CanFocus As Boolean
            Get
                Dim d = Anchor()
                Return d Is Nothing OrElse d.CanFocus
            End Get
            Set(value As Boolean)
                ForEach(Sub(d, r, c) d.CanFocus = value)
            End Set
        End Property

        Public Sub ResetCellType()
            ForEach(Sub(d, r, c) d.Style.Values.Remove("CellType"))
        End Sub
        Public Property VisualStyles As VisualStyles
            Get
                Return GetStyle("VisualStyles", VisualStyles.Auto)
            End Get
            Set(value As VisualStyles)
                SetStyle("VisualStyles", value)
            End Set
        End Property

        Private ReadOnly Property SpanList As List(Of CellRange)
            Get
                Return If(_a = Area.ColumnHeader, _s.HeadSpans, _s.Spans)
            End Get
        End Property
        Public Property RowSpan As Integer
            Get
                Dim sp = SheetView.SpanAt(SpanList, _r, _c)
                Return If(sp IsNot Nothing AndAlso sp.Row = _r AndAlso sp.Column = _c, sp.RowCount, 1)
            End Get
            Set(value As Integer)
                SheetView.AddSpan(SpanList, _r, _c, value, ColumnSpan) : _s.Repaint()
            End Set
        End Property
        Public Property ColumnSpan As Integer
            Get
                Dim sp = SheetView.SpanAt(SpanList, _r, _c)
                Return If(sp IsNot Nothing AndAlso sp.Row = _r AndAlso sp.Column = _c, sp.ColumnCount, 1)
            End Get
            Set(value As Integer)
                SheetView.AddSpan(SpanList, _r, _c, RowSpan, value) : _s.Repaint()
            End Set
        End Property
    End Class

    Public Class Cells
        Private ReadOnly _s As SheetView, _a As Area
        Friend Sub New(s As SheetView, a As Area)
            _s = s : _a = a
        End Sub
        Default Public ReadOnly Property Item(row As Integer, column As Integer) As Cell
            Get
                Return New Cell(_s, _a, row, column, row, column)
            End Get
        End Property
        Default Public ReadOnly Property Item(row As Integer, column As Integer, row2 As Integer, column2 As Integer) As Cell
            Get
                Return New Cell(_s, _a, row, column, row2, column2)
            End Get
        End Property
        Public Function [Get](row As Integer, column As Integer) As Cell
            Return Item(row, column)
        End Function
        Public Function [Get](row As Integer, column As Integer, row2 As Integer, column2 As Integer) As Cell
            Return Item(row, column, row2, column2)
        End Function
    End Class

    ''' <summary>A row or column (or a run of them) of one area; index -1 is the area's default.</summary>
    Public MustInherit Class LineBase
        Inherits StyledRange
        Friend ReadOnly S As SheetView, A As Area, I1 As Integer, I2 As Integer, IsRow As Boolean

        Friend Sub New(s As SheetView, a As Area, i1 As Integer, i2 As Integer, isRow As Boolean)
            Me.S = s : Me.A = a : Me.I1 = i1 : Me.I2 = i2 : Me.IsRow = isRow
        End Sub

        Friend Function Lines() As List(Of LineData)
            Return S.LinesOf(A, IsRow)
        End Function
        Friend Function First() As LineData
            Dim l = Lines()
            Return If(I1 >= 0 AndAlso I1 < l.Count, l(I1), Nothing)
        End Function
        Friend Sub ForEach(act As Action(Of LineData))
            Dim l = Lines()
            For i = Math.Max(I1, 0) To Math.Min(I2, l.Count - 1) : act(l(i)) : Next
            S.Repaint()
        End Sub
        Private Function StyleOf() As StyleInfo
            Dim f = First()
            Return If(f IsNot Nothing, f.Style, S.AreaDefault(A))
        End Function
        Friend Overrides Function GetStyle(Of T)(name As String, dflt As T) As T
            Return StyleOf().GetV(name, dflt)
        End Function
        Friend Overrides Sub SetStyle(name As String, value As Object)
            If I1 < 0 Then S.AreaDefault(A).SetV(name, value) : S.Repaint() : Return
            ForEach(Sub(l) l.Style.SetV(name, value))
        End Sub

        Friend Property Size As Single
            Get
                Dim f = First()
                If f IsNot Nothing AndAlso f.Size >= 0 Then Return f.Size
                If IsRow Then Return S.DefaultRowHeight
                Return If(A = Area.RowHeader, S.DefaultHeadWidth, S.DefaultColumnWidth)
            End Get
            Set(value As Single)
                If I1 >= 0 Then
                    ForEach(Sub(l) l.Size = value)
                ElseIf IsRow Then
                    S.DefaultRowHeight = value
                ElseIf A = Area.RowHeader Then
                    S.DefaultHeadWidth = value
                Else
                    S.DefaultColumnWidth = value
                End If
                S.Repaint()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Dim f = First()
                Return f Is Nothing OrElse f.Visible
            End Get
            Set(value As Boolean)
                ForEach(Sub(l) l.Visible = value)
            End Set
        End Property
        Public Property Resizable As Boolean
            Get
                Dim f = First()
                Return f Is Nothing OrElse f.Resizable
            End Get
            Set(value As Boolean)
                ForEach(Sub(l) l.Resizable = value)
            End Set
        End Property
        Public Property CanFocus As Boolean
            Get
                Dim f = First()
                Return f Is Nothing OrElse f.CanFocus
            End Get
            Set(value As Boolean)
                ForEach(Sub(l) l.CanFocus = value)
            End Set
        End Property
        Public Property Tag As Object
            Get
                Dim f = First()
                Return If(f Is Nothing, Nothing, f.Tag)
            End Get
            Set(value As Object)
                ForEach(Sub(l) l.Tag = value)
            End Set
        End Property
        ''' <summary>The header text of the row or column.</summary>
        Public Property Label As String
            Get
                Dim f = First()
                Return If(f Is Nothing, Nothing, f.Label)
            End Get
            Set(value As String)
                ForEach(Sub(l) l.Label = value)
            End Set
        End Property
        Public Property StyleName As String
            Get
                Dim f = First()
                Return If(f Is Nothing, Nothing, f.StyleName)
            End Get
            Set(value As String)
                ForEach(Sub(l) l.StyleName = value)
            End Set
        End Property
        Public Property MergePolicy As MergePolicy
            Get
                Dim f = First()
                Return If(f Is Nothing, MergePolicy.None, f.MergePolicy)
            End Get
            Set(value As MergePolicy)
                ForEach(Sub(l) l.MergePolicy = value)
            End Set
        End Property
    End Class

    Public Class Row
        Inherits LineBase
        Friend Sub New(s As SheetView, a As Area, i1 As Integer, i2 As Integer)
            MyBase.New(s, a, i1, i2, True)
        End Sub
        Public ReadOnly Property Index As Integer
            Get
                Return I1
            End Get
        End Property
        Public Property Height As Single
            Get
                Return Size
            End Get
            Set(value As Single)
                Size = value
            End Set
        End Property

        ''' <summary>The height that shows every cell's text of the row (wrapped where the cell type wraps).</summary>
        Public Function GetPreferredHeight() As Single
            Dim h As Single = S.DefaultRowHeight
            Dim cols = S.LinesOf(A, False)
            For c = 0 To cols.Count - 1
                Dim d = S.CellAt(A, I1, c, False)
                If d Is Nothing OrElse d.Value Is Nothing Then Continue For
                Dim t = S.TypeAt(A, I1, c)
                Dim text = t.Format(d.Value)
                If text = "" Then Continue For
                Dim font = If(S.EffV(Of Font)(A, I1, c, "Font", Nothing), Control.DefaultFont)
                Dim w = If(cols(c).Size >= 0, cols(c).Size, S.DefaultColumnWidth)
                Dim wrap = TypeOf t Is CellType.BaseCellType AndAlso DirectCast(t, CellType.BaseCellType).WrapText
                Dim sz = TextRenderer.MeasureText(text, font, New Size(CInt(Math.Max(1, w - 4)), Integer.MaxValue),
                                                  If(wrap, TextFormatFlags.WordBreak, TextFormatFlags.Default))
                h = Math.Max(h, sz.Height + 2)
            Next
            Return h
        End Function
    End Class

    Public Class Column
        Inherits LineBase
        Friend Sub New(s As SheetView, a As Area, i1 As Integer, i2 As Integer)
            MyBase.New(s, a, i1, i2, False)
        End Sub
        Public ReadOnly Property Index As Integer
            Get
                Return I1
            End Get
        End Property
        Public Property Width As Single
            Get
                Return Size
            End Get
            Set(value As Single)
                Size = value
            End Set
        End Property
        Public Property SortIndicator As SortIndicator
            Get
                Dim f = First()
                Return If(f Is Nothing, SortIndicator.None, f.SortIndicator)
            End Get
            Set(value As SortIndicator)
                ForEach(Sub(l) l.SortIndicator = value)
            End Set
        End Property
    End Class

    Public Class Rows
        Private ReadOnly _s As SheetView, _a As Area
        Friend Sub New(s As SheetView, a As Area)
            _s = s : _a = a
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(_s, _a, index, index)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer, index2 As Integer) As Row
            Get
                Return New Row(_s, _a, index, index2)
            End Get
        End Property
        Public Function [Get](index As Integer) As Row
            Return Item(index)
        End Function
        Public Function [Get](index As Integer, index2 As Integer) As Row
            Return Item(index, index2)
        End Function
        Public ReadOnly Property [Default] As Row
            Get
                Return New Row(_s, _a, -1, -1)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _s.LinesOf(_a, True).Count
            End Get
        End Property
        Public Sub Add(row As Integer, count As Integer)
            If _a = Area.ColumnHeader Then
                For i = 1 To count : _s.HeadRowLines.Insert(Math.Min(row, _s.HeadRowLines.Count), New LineData()) : Next
            Else
                _s.AddRows(row, count)
            End If
        End Sub
        Public Sub Remove(row As Integer, count As Integer)
            If _a = Area.ColumnHeader Then
                _s.HeadRowLines.RemoveRange(row, Math.Min(count, _s.HeadRowLines.Count - row))
            Else
                _s.RemoveRows(row, count)
            End If
        End Sub
    End Class

    Public Class Columns
        Private ReadOnly _s As SheetView, _a As Area
        Friend Sub New(s As SheetView, a As Area)
            _s = s : _a = a
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return New Column(_s, _a, index, index)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer, index2 As Integer) As Column
            Get
                Return New Column(_s, _a, index, index2)
            End Get
        End Property
        Public Function [Get](index As Integer) As Column
            Return Item(index)
        End Function
        Public Function [Get](index As Integer, index2 As Integer) As Column
            Return Item(index, index2)
        End Function
        Public ReadOnly Property [Default] As Column
            Get
                Return New Column(_s, _a, -1, -1)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return _s.LinesOf(_a, False).Count
            End Get
        End Property
    End Class

    Public Class ColumnHeader
        Private ReadOnly _s As SheetView
        Friend Sub New(s As SheetView)
            _s = s
            Cells = New Cells(s, Area.ColumnHeader) : Rows = New Rows(s, Area.ColumnHeader) : Columns = New Columns(s, Area.ColumnHeader)
        End Sub
        Public ReadOnly Property Cells As Cells
        Public ReadOnly Property Rows As Rows
        Public ReadOnly Property Columns As Columns
        Public Property Visible As Boolean = True
        Public Property DefaultStyle As New StyleInfo()
        Public Property AutoText As HeaderAutoText = HeaderAutoText.Letters
        Public Property AutoTextIndex As Integer = -1
        Public Property RowCount As Integer
            Get
                Return _s.HeadRowLines.Count
            End Get
            Set(value As Integer)
                SheetView.Resize(_s.HeadRowLines, value) : _s.Repaint()
            End Set
        End Property
    End Class

    Public Class RowHeader
        Private ReadOnly _s As SheetView
        Friend Sub New(s As SheetView)
            _s = s
            Cells = New Cells(s, Area.RowHeader) : Rows = New Rows(s, Area.RowHeader) : Columns = New Columns(s, Area.RowHeader)
        End Sub
        Public ReadOnly Property Cells As Cells
        Public ReadOnly Property Rows As Rows
        Public ReadOnly Property Columns As Columns
        Public Property Visible As Boolean = True
        Public Property DefaultStyle As New StyleInfo()
        Public Property AutoText As HeaderAutoText = HeaderAutoText.Numbers
        Public Property AutoTextIndex As Integer = -1
        Public Property ColumnCount As Integer
            Get
                Return _s.HeadColLines.Count
            End Get
            Set(value As Integer)
                SheetView.Resize(_s.HeadColLines, value)
                For Each l In _s.RowLines
                    For Each k In l.HeadCells.Keys.Where(Function(c) c >= value).ToList() : l.HeadCells.Remove(k) : Next
                Next
                _s.Repaint()
            End Set
        End Property
    End Class

    ''' <summary>The column footer: not shown by the stand-in; its settings are kept.</summary>
    Public Class ColumnFooter
        Friend Sub New(s As SheetView)
            Columns = New Columns(s, Area.Data)
        End Sub
        Public ReadOnly Property Columns As Columns
        Public Property Visible As Boolean
        Public Property RowCount As Integer = 1
        Public Property DefaultStyle As New StyleInfo()
    End Class

    Public Class FilterBar
        Inherits Component
        Public Property Visible As Boolean
        Public Property DefaultStyle As New StyleInfo()
    End Class

    ''' <summary>The view of a spread that raised an event; gives its sheets.</summary>
    Public Class SpreadView
        Private ReadOnly _spread As FpSpread
        Friend Sub New(spread As FpSpread)
            _spread = spread
        End Sub
        Public ReadOnly Property Sheets As SheetViewCollection
            Get
                Return _spread.Sheets
            End Get
        End Property
        Public ReadOnly Property Owner As FpSpread
            Get
                Return _spread
            End Get
        End Property
    End Class

    Public Class SheetViewCollection
        Inherits System.Collections.ObjectModel.Collection(Of SheetView)
        Private ReadOnly _spread As FpSpread
        Friend Sub New(spread As FpSpread)
            _spread = spread
        End Sub
        Public Sub AddRange(sheets As SheetView())
            For Each s In sheets : Add(s) : Next
        End Sub
        ' 시트 수를 정하면 모자란 만큼 빈 시트를 붙이고 남는 만큼 뒤에서 뗀다.
        Public Shadows Property Count As Integer
            Get
                Return MyBase.Count
            End Get
            Set(value As Integer)
                While MyBase.Count < value : Add(New SheetView()) : End While
                While MyBase.Count > Math.Max(0, value) : RemoveAt(MyBase.Count - 1) : End While
            End Set
        End Property
        Protected Overrides Sub InsertItem(index As Integer, item As SheetView)
            item.Owner = _spread
            MyBase.InsertItem(index, item)
            _spread.SheetsChanged()
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As SheetView)
            item.Owner = _spread
            MyBase.SetItem(index, item)
            _spread.SheetsChanged()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index)
            _spread.SheetsChanged()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems()
            _spread.SheetsChanged()
        End Sub
    End Class

End Namespace
