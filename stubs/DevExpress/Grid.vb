' Stand-in for the DevExpress XtraGrid (GridControl, GridView, columns, cell events): a DataGridView in
' virtual mode that shows the rows of its DataSource; the view keeps the options and raises the events.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraGrid
    ''' <summary>
    ''' GridControl is a virtual-mode DataGridView, and its assigned GridView reads the DataSource
    ''' into a list and property descriptors in Populate. Populate builds one text column per field,
    ''' and CellValueNeeded is answered from that list. ApplyOptions pushes options and appearances
    ''' onto the DataGridView on binding and on handle creation, and ApplyColumnStyles does so
    ''' before each paint. The view's cell handlers raise RowCellStyle and CustomDrawCell, and
    ''' setting either MainView or the view's GridControl links grid and view both ways.
    ''' </summary>
    Public Class GridControl
        Inherits DataGridView

        Private _mainView As Views.Base.BaseView
        Private _dataSource As Object
        Public ReadOnly Property ViewCollection As New List(Of Views.Base.BaseView)
        Public ReadOnly Property RepositoryItems As New XtraEditors.Repository.RepositoryItemCollection()
        Public ReadOnly Property LookAndFeel As New LookAndFeel.UserLookAndFeel()

        Public Sub New()
            VirtualMode = True
            AllowUserToAddRows = False
            AllowUserToDeleteRows = False
            RowHeadersVisible = False
            SelectionMode = DataGridViewSelectionMode.FullRowSelect
            BackgroundColor = SystemColors.Window
            EnableHeadersVisualStyles = False
        End Sub

        Public Property MainView As Views.Base.BaseView
            Get
                Return _mainView
            End Get
            Set(value As Views.Base.BaseView)
                _mainView = value
                If value IsNot Nothing Then value.GridControl = Me
            End Set
        End Property

        Public Shadows Property DataSource As Object
            Get
                Return _dataSource
            End Get
            Set(value As Object)
                ' The list is read only here, at the moment of assignment, so rows later added to
                ' or removed from the same list stay hidden until DataSource is set again, whereas
                ' the DevExpress grid follows an IBindingList's change notifications. A DataSource
                ' set before MainView is likewise not shown until it is reassigned.
                _dataSource = value
                Dim gv = TryCast(_mainView, Views.Grid.GridView)
                If gv IsNot Nothing Then gv.Populate()
            End Set
        End Property

        Protected Overrides Sub OnHandleCreated(e As EventArgs)
            MyBase.OnHandleCreated(e)
            Dim gv = TryCast(_mainView, Views.Grid.GridView)
            If gv IsNot Nothing Then gv.ApplyOptions()
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim gv = TryCast(_mainView, Views.Grid.GridView)
            If gv IsNot Nothing Then gv.ApplyColumnStyles()
            MyBase.OnPaint(e)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Base
    Public Class BaseView
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String
        Public Overridable Property GridControl As GridControl

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RowCellCustomDrawEventArgs
        Inherits EventArgs
        Public Sub New(column As Columns.GridColumn, cellValue As Object, displayText As String,
                       bounds As Rectangle, cache As Utils.Drawing.GraphicsCache, appearance As AppearanceObject)
            Me.Column = column : Me.CellValue = cellValue : Me.DisplayText = displayText
            Me.Bounds = bounds : Me.Cache = cache : Me.Appearance = appearance
        End Sub
        Public ReadOnly Property Column As Columns.GridColumn
        Public ReadOnly Property CellValue As Object
        Public Property DisplayText As String
        Public ReadOnly Property Bounds As Rectangle
        Public ReadOnly Property Cache As Utils.Drawing.GraphicsCache
        Public ReadOnly Property Appearance As AppearanceObject
        Public Property Handled As Boolean
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Views.Grid
    Public Class GridView
        Inherits Base.BaseView

        Private _grid As GridControl
        Private _list As IList
        Private _props As PropertyDescriptorCollection
        Private _hotRow As Integer = -1
        Public ReadOnly Property Columns As New Columns.GridColumnCollection()
        Public ReadOnly Property OptionsBehavior As New GridOptionsBehavior()
        Public ReadOnly Property OptionsView As New GridOptionsView()
        Public ReadOnly Property OptionsSelection As New GridOptionsSelection()
        Public ReadOnly Property Appearance As New GridViewAppearances()
        Public Property RowHeight As Integer = -1
        Public Property ColumnPanelRowHeight As Integer = -1

        Public Event CustomDrawCell As EventHandler(Of Base.RowCellCustomDrawEventArgs)
        Public Event RowCellStyle As EventHandler(Of RowCellStyleEventArgs)
        Public Event DoubleClick As EventHandler

        Public Overrides Property GridControl As GridControl
            Get
                Return _grid
            End Get
            Set(value As GridControl)
                If _grid Is value Then Return
                If _grid IsNot Nothing Then
                    RemoveHandler _grid.CellValueNeeded, AddressOf Grid_CellValueNeeded
                    RemoveHandler _grid.CellFormatting, AddressOf Grid_CellFormatting
                    RemoveHandler _grid.CellPainting, AddressOf Grid_CellPainting
                    RemoveHandler _grid.CellMouseEnter, AddressOf Grid_CellMouseEnter
                    RemoveHandler _grid.DoubleClick, AddressOf Grid_DoubleClick
                    RemoveHandler _grid.MouseLeave, AddressOf Grid_MouseLeave
                End If
                _grid = value
                If _grid IsNot Nothing Then
                    AddHandler _grid.CellValueNeeded, AddressOf Grid_CellValueNeeded
                    AddHandler _grid.CellFormatting, AddressOf Grid_CellFormatting
                    AddHandler _grid.CellPainting, AddressOf Grid_CellPainting
                    AddHandler _grid.CellMouseEnter, AddressOf Grid_CellMouseEnter
                    AddHandler _grid.DoubleClick, AddressOf Grid_DoubleClick
                    AddHandler _grid.MouseLeave, AddressOf Grid_MouseLeave
                    If _grid.MainView IsNot Me Then _grid.MainView = Me
                End If
            End Set
        End Property

        Public ReadOnly Property RowCount As Integer
            Get
                Return If(_list Is Nothing, 0, _list.Count)
            End Get
        End Property

        Public Property FocusedRowHandle As Integer
            Get
                If _grid Is Nothing OrElse _grid.CurrentCell Is Nothing Then Return Integer.MinValue
                Return _grid.CurrentCell.RowIndex
            End Get
            Set(value As Integer)
                If _grid Is Nothing OrElse value < 0 OrElse value >= _grid.RowCount Then Return
                For Each c As DataGridViewColumn In _grid.Columns
                    If c.Visible Then _grid.CurrentCell = _grid.Rows(value).Cells(c.Index) : Exit For
                Next
            End Set
        End Property

        Public Function GetRowCellValue(rowHandle As Integer, fieldName As String) As Object
            If _list Is Nothing OrElse _props Is Nothing OrElse rowHandle < 0 OrElse rowHandle >= _list.Count Then Return Nothing
            Dim p = _props.Find(fieldName, False)
            Return If(p Is Nothing, Nothing, p.GetValue(_list(rowHandle)))
        End Function

        Public Function GetFocusedRowCellValue(fieldName As String) As Object
            Return GetRowCellValue(FocusedRowHandle, fieldName)
        End Function

        ' Reads the grid's DataSource: columns are made from its fields (when they differ from the present
        ' ones) and the rows are shown through CellValueNeeded.
        Friend Sub Populate()
            If _grid Is Nothing Then Return
            _list = If(_grid.DataSource Is Nothing, Nothing, ListBindingHelper.GetList(_grid.DataSource))
            _props = If(_list Is Nothing, Nothing, ListBindingHelper.GetListItemProperties(_list))
            _grid.RowCount = 0
            Dim names = New List(Of String)
            If _props IsNot Nothing Then
                For Each p As PropertyDescriptor In _props : names.Add(p.Name) : Next
            End If
            If Not names.SequenceEqual(Columns.Select(Function(c) c.FieldName)) Then
                _grid.Columns.Clear()
                Columns.Clear()
                For Each n In names
                    ' Columns are made NotSortable, so clicking a header does nothing here, while
                    ' the DevExpress grid sorts by that column on a header click by default.
                    Dim dc As New DataGridViewTextBoxColumn With {.Name = n, .HeaderText = n, .SortMode = DataGridViewColumnSortMode.NotSortable}
                    _grid.Columns.Add(dc)
                    Columns.Add(New Columns.GridColumn(n, dc))
                Next
            End If
            ApplyOptions()
            _grid.RowCount = RowCount
            _grid.Invalidate()
        End Sub

        Friend Sub ApplyOptions()
            If _grid Is Nothing Then Return
            _grid.ReadOnly = Not OptionsBehavior.Editable
            _grid.ColumnHeadersVisible = OptionsView.ShowColumnHeaders
            _grid.CellBorderStyle = If(OptionsView.ShowVerticalLines = DefaultBoolean.False, DataGridViewCellBorderStyle.SingleHorizontal, DataGridViewCellBorderStyle.Single)
            _grid.MultiSelect = OptionsSelection.MultiSelect
            If RowHeight > 0 Then _grid.RowTemplate.Height = RowHeight
            _grid.AutoSizeRowsMode = If(OptionsView.RowAutoHeight, DataGridViewAutoSizeRowsMode.AllCells, DataGridViewAutoSizeRowsMode.None)
            If ColumnPanelRowHeight > 0 Then
                _grid.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
                _grid.ColumnHeadersHeight = ColumnPanelRowHeight
            End If
            If Not Appearance.HorzLine.BackColor.IsEmpty Then _grid.GridColor = Appearance.HorzLine.BackColor
            CopyAppearance(Appearance.Row, _grid.DefaultCellStyle, False)
            CopyAppearance(Appearance.FocusedRow, _grid.DefaultCellStyle, True)
            CopyAppearance(Appearance.HeaderPanel, _grid.ColumnHeadersDefaultCellStyle, False)
        End Sub

        Private Shared Sub CopyAppearance(a As AppearanceObject, s As DataGridViewCellStyle, selection As Boolean)
            If selection Then
                If Not a.BackColor.IsEmpty Then s.SelectionBackColor = a.BackColor
                If Not a.ForeColor.IsEmpty Then s.SelectionForeColor = a.ForeColor
            Else
                If Not a.BackColor.IsEmpty Then s.BackColor = a.BackColor
                If Not a.ForeColor.IsEmpty Then s.ForeColor = a.ForeColor
                If a.Font IsNot Nothing Then s.Font = a.Font
            End If
        End Sub

        Private Shared Function Align(t As TextOptions, wrapTop As Boolean) As DataGridViewContentAlignment
            Dim top = t.VAlignment = VertAlignment.Top
            Select Case t.HAlignment
                Case HorzAlignment.Center : Return If(top, DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter)
                Case HorzAlignment.Far : Return If(top, DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight)
                Case Else : Return If(top, DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft)
            End Select
        End Function

        ' Column widths and cell appearances set after binding reach the DataGridView here. With
        ' ColumnAutoWidth the visible columns share the grid's width in proportion to their Width.
        Friend Sub ApplyColumnStyles()
            If OptionsView.ColumnAutoWidth Then
                Dim shown = Columns.Where(Function(x) x.Visible).ToList()
                Dim total = shown.Sum(Function(x) Math.Max(1, x.Width))
                Dim avail = _grid.ClientSize.Width - If(_grid.Controls.OfType(Of VScrollBar)().Any(Function(b) b.Visible), SystemInformation.VerticalScrollBarWidth, 0) - 2
                Dim used = 0
                For i = 0 To shown.Count - 1
                    Dim w = If(i = shown.Count - 1, avail - used, CInt(avail * Math.Max(1, shown(i).Width) / total))
                    w = Math.Max(shown(i).Column.MinimumWidth, w)
                    used += w
                    If shown(i).Column.Width <> w Then shown(i).Column.Width = w
                Next
            End If
            For Each c In Columns
                Dim hs = c.Column.HeaderCell.Style
                Dim ha = Align(c.AppearanceHeader.TextOptions, False)
                If hs.Alignment <> ha Then hs.Alignment = ha
                Dim cs = c.Column.DefaultCellStyle
                Dim ca = Align(c.AppearanceCell.TextOptions, False)
                If cs.Alignment <> ca Then cs.Alignment = ca
                Dim wrap = If(c.AppearanceCell.TextOptions.WordWrap = WordWrap.Wrap, DataGridViewTriState.True, DataGridViewTriState.NotSet)
                If cs.WrapMode <> wrap Then cs.WrapMode = wrap
                If Not c.AppearanceCell.ForeColor.IsEmpty AndAlso cs.ForeColor <> c.AppearanceCell.ForeColor Then cs.ForeColor = c.AppearanceCell.ForeColor
            Next
        End Sub

        Private Function ColumnAt(index As Integer) As Columns.GridColumn
            If index < 0 OrElse index >= _grid.Columns.Count Then Return Nothing
            Return TryCast(_grid.Columns(index).Tag, Columns.GridColumn)
        End Function

        Private Sub Grid_CellValueNeeded(sender As Object, e As DataGridViewCellValueEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c IsNot Nothing Then e.Value = GetRowCellValue(e.RowIndex, c.FieldName)
        End Sub

        Private Sub Grid_CellFormatting(sender As Object, e As DataGridViewCellFormattingEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing OrElse e.RowIndex < 0 Then Return
            If e.RowIndex = _hotRow AndAlso OptionsSelection.EnableAppearanceHotTrackedRow = DefaultBoolean.True Then
                If Not Appearance.HotTrackedRow.BackColor.IsEmpty Then e.CellStyle.BackColor = Appearance.HotTrackedRow.BackColor
                If Not Appearance.HotTrackedRow.ForeColor.IsEmpty Then e.CellStyle.ForeColor = Appearance.HotTrackedRow.ForeColor
            End If
            If Not _grid.Focused Then
                If Not Appearance.HideSelectionRow.BackColor.IsEmpty Then e.CellStyle.SelectionBackColor = Appearance.HideSelectionRow.BackColor
                If Not Appearance.HideSelectionRow.ForeColor.IsEmpty Then e.CellStyle.SelectionForeColor = Appearance.HideSelectionRow.ForeColor
            End If
            Dim a As New AppearanceObject()
            RaiseEvent RowCellStyle(Me, New RowCellStyleEventArgs(c, e.Value, a))
            If Not a.BackColor.IsEmpty Then e.CellStyle.BackColor = a.BackColor : e.CellStyle.SelectionBackColor = a.BackColor
            If Not a.ForeColor.IsEmpty Then e.CellStyle.ForeColor = a.ForeColor : e.CellStyle.SelectionForeColor = a.ForeColor
            If a.Font IsNot Nothing Then e.CellStyle.Font = a.Font
        End Sub

        Private Sub Grid_CellPainting(sender As Object, e As DataGridViewCellPaintingEventArgs)
            Dim c = ColumnAt(e.ColumnIndex)
            If c Is Nothing OrElse e.RowIndex < 0 Then Return
            Dim selected = (e.State And DataGridViewElementStates.Selected) <> 0
            Dim a As New AppearanceObject()
            a.BackColor = If(selected, e.CellStyle.SelectionBackColor, e.CellStyle.BackColor)
            a.ForeColor = If(selected, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor)
            a.Font = e.CellStyle.Font
            a.TextOptions.HAlignment = c.AppearanceCell.TextOptions.HAlignment
            a.TextOptions.WordWrap = c.AppearanceCell.TextOptions.WordWrap
            Dim args As New Base.RowCellCustomDrawEventArgs(c, e.Value, Convert.ToString(e.FormattedValue),
                                                           e.CellBounds, New Utils.Drawing.GraphicsCache(e.Graphics), a)
            RaiseEvent CustomDrawCell(Me, args)
            If args.Handled Then
                e.Paint(e.CellBounds, DataGridViewPaintParts.Border)
                e.Handled = True
            End If
        End Sub

        Private Sub Grid_CellMouseEnter(sender As Object, e As DataGridViewCellEventArgs)
            HotTrack(e.RowIndex)
        End Sub

        Private Sub Grid_MouseLeave(sender As Object, e As EventArgs)
            HotTrack(-1)
        End Sub

        Private Sub HotTrack(row As Integer)
            If row = _hotRow Then Return
            Dim old = _hotRow
            _hotRow = row
            If OptionsSelection.EnableAppearanceHotTrackedRow <> DefaultBoolean.True Then Return
            If old >= 0 AndAlso old < _grid.RowCount Then _grid.InvalidateRow(old)
            If _hotRow >= 0 Then _grid.InvalidateRow(_hotRow)
        End Sub

        Private Sub Grid_DoubleClick(sender As Object, e As EventArgs)
            RaiseEvent DoubleClick(Me, e)
        End Sub
    End Class

    Public Class GridOptionsBehavior
        Public Property Editable As Boolean = True
    End Class

    Public Class GridOptionsView
        Public Property ColumnAutoWidth As Boolean = True
        ''' <summary>
        ''' ShowGroupPanel, EnableAppearanceEvenRow and EnableAppearanceFocusedCell in
        ''' GridOptionsSelection are stored but never read by this stub; DevExpress shows a group-by
        ''' panel above the column headers when ShowGroupPanel is true, which is its default.
        ''' </summary>
        Public Property ShowGroupPanel As Boolean = True
        Public Property EnableAppearanceEvenRow As Boolean
        Public Property RowAutoHeight As Boolean
        Public Property ShowColumnHeaders As Boolean = True
        Public Property ShowVerticalLines As DefaultBoolean = DefaultBoolean.True
    End Class

    Public Class GridOptionsSelection
        Public Property EnableAppearanceFocusedCell As Boolean = True
        Public Property EnableAppearanceHotTrackedRow As DefaultBoolean = DefaultBoolean.False
        Public Property MultiSelect As Boolean
    End Class

    Public Class GridViewAppearances
        Public ReadOnly Property FocusedRow As New AppearanceObject()
        Public ReadOnly Property HeaderPanel As New AppearanceObject()
        Public ReadOnly Property HideSelectionRow As New AppearanceObject()
        Public ReadOnly Property HorzLine As New AppearanceObject()
        Public ReadOnly Property HotTrackedRow As New AppearanceObject()
        Public ReadOnly Property Row As New AppearanceObject()
    End Class

    Public Class RowCellStyleEventArgs
        Inherits EventArgs
        Public Sub New(column As Columns.GridColumn, cellValue As Object, appearance As AppearanceObject)
            Me.Column = column : Me.CellValue = cellValue : Me.Appearance = appearance
        End Sub
        Public ReadOnly Property Column As Columns.GridColumn
        Public ReadOnly Property CellValue As Object
        Public ReadOnly Property Appearance As AppearanceObject
    End Class
End Namespace

Namespace DevExpress.XtraGrid.Columns
    Public Class GridColumn
        Friend ReadOnly Column As DataGridViewColumn
        Private _width As Integer
        Public ReadOnly Property FieldName As String
        Public ReadOnly Property AppearanceCell As New AppearanceObject()
        Public ReadOnly Property AppearanceHeader As New AppearanceObject()
        Public ReadOnly Property OptionsColumn As OptionsColumn
        ''' <summary>
        ''' ColumnEdit is only stored, and cells always use the DataGridView's text box column,
        ''' whereas DevExpress uses the assigned repository item as the cell's in-place editor.
        ''' </summary>
        Public Property ColumnEdit As XtraEditors.Repository.RepositoryItem

        Friend Sub New(fieldName As String, column As DataGridViewColumn)
            Me.FieldName = fieldName
            Me.Column = column
            _width = column.Width
            column.Tag = Me
            OptionsColumn = New OptionsColumn(column)
        End Sub

        Public Property Caption As String
            Get
                Return Column.HeaderText
            End Get
            Set(value As String)
                Column.HeaderText = value
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Column.Visible
            End Get
            Set(value As Boolean)
                Column.Visible = value
            End Set
        End Property

        ' With the view's ColumnAutoWidth this is the column's share of the grid's width.
        Public Property Width As Integer
            Get
                Return _width
            End Get
            Set(value As Integer)
                _width = value
                Column.Width = Math.Max(Column.MinimumWidth, value)
            End Set
        End Property
    End Class

    Public Class OptionsColumn
        Private ReadOnly _column As DataGridViewColumn
        Friend Sub New(column As DataGridViewColumn)
            _column = column
        End Sub
        Public Property AllowEdit As Boolean
            Get
                Return Not _column.ReadOnly
            End Get
            Set(value As Boolean)
                _column.ReadOnly = Not value
            End Set
        End Property
    End Class

    Public Class GridColumnCollection
        Inherits System.Collections.ObjectModel.Collection(Of GridColumn)
        Public Function ColumnByFieldName(fieldName As String) As GridColumn
            Return Me.FirstOrDefault(Function(c) c.FieldName = fieldName)
        End Function
    End Class
End Namespace
