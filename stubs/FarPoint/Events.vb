' Stand-in for the FarPoint Spread grid library, which can't be had here: its enums, event arguments and
' event handler types, as the programs use them.
Imports System.Windows.Forms

Namespace FarPoint.Win.Spread

    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
        Justify
        Distributed
        NotSet
    End Enum

    Public Enum CellVerticalAlignment
        General
        Top
        Center
        Bottom
        Justify
        Distributed
        NotSet
    End Enum

    Public Enum OperationMode
        Normal
        [ReadOnly]
        RowMode
        SingleSelect
        MultiSelect
        ExtendedSelect
    End Enum

    Public Enum GridLineType
        None
        Flat
        Raised
        Lowered
    End Enum

    Public Enum HeaderAutoText
        Blank
        Numbers
        Letters
    End Enum

    Public Enum ScrollBarPolicy
        AsNeeded
        Never
        Always
    End Enum

    Public Enum ScrollBarTrackPolicy
        Off
        Vertical
        Horizontal
        Both
    End Enum

    Public Enum VerticalPosition
        Nearest
        Top
        Center
        Bottom
    End Enum

    Public Enum HorizontalPosition
        Nearest
        Left
        Center
        Right
    End Enum

    Public Enum ButtonDrawModes
        Always = 0
        CurrentCell = 1
        CurrentRow = 2
        CurrentColumn = 4
        AlwaysPrimaryButton = 8
    End Enum

    Public Enum TabStripPolicy
        AsNeeded
        Always
        Never
    End Enum

    Public Enum TextTipPolicy
        Off
        Fixed
        Floating
        FixedFocusOnly
        FloatingFocusOnly
    End Enum

    Public Enum PrintOrientation
        Auto
        Portrait
        Landscape
    End Enum

    Public Enum PrintHeader
        Show
        Hide
        Inherit
    End Enum

    Public Enum PrintPageOrder
        Auto
        DownThenOver
        OverThenDown
    End Enum

    Public Enum PrintType
        All
        CellRange
        CurrentPage
        PageRange
    End Enum

    Public Enum InputMapMode
        WhenFocused
        WhenAncestorOfFocused
    End Enum

    Public Enum NoteStyle
        Hidden
        PopupNote
        StickyNote
    End Enum

    <Flags>
    Public Enum ClipboardOptions
        NoHeaders = 0
        AllHeaders = 3
    End Enum

    <Flags>
    Public Enum SelectionBlockOptions
        None = 0
        Cells = 1
        Rows = 2
        Columns = 4
        Sheet = 8
    End Enum

    Public Enum DefaultSkins
        [Default]
    End Enum

    Public Enum HitTestType
        None
        Viewport
        ColumnHeader
        RowHeader
    End Enum

    ' ---- Event arguments ----

    Public Class CellClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property X As Integer
        Public ReadOnly Property Y As Integer
        Public ReadOnly Property Button As MouseButtons
        Public ReadOnly Property ColumnHeader As Boolean
        Public ReadOnly Property RowHeader As Boolean
        Public Property Cancel As Boolean
        Public Sub New(view As SpreadView, row As Integer, column As Integer, x As Integer, y As Integer,
                       button As MouseButtons, columnHeader As Boolean, rowHeader As Boolean)
            Me.View = view : Me.Row = row : Me.Column = column : Me.X = x : Me.Y = y
            Me.Button = button : Me.ColumnHeader = columnHeader : Me.RowHeader = rowHeader
        End Sub
    End Class

    Public Class ChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(view As SpreadView, row As Integer, column As Integer)
            Me.View = view : Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class EditorNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property EditingControl As Control
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(view As SpreadView, editingControl As Control, row As Integer, column As Integer)
            Me.View = view : Me.EditingControl = editingControl : Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class LeaveCellEventArgs
        Inherits EventArgs
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property NewRow As Integer
        Public ReadOnly Property NewColumn As Integer
        Public Property Cancel As Boolean
        Public Sub New(view As SpreadView, row As Integer, column As Integer, newRow As Integer, newColumn As Integer)
            Me.View = view : Me.Row = row : Me.Column = column : Me.NewRow = newRow : Me.NewColumn = newColumn
        End Sub
    End Class

    Public Class EnterCellEventArgs
        Inherits EventArgs
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(view As SpreadView, row As Integer, column As Integer)
            Me.View = view : Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class SelectionChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property View As SpreadView
        Public ReadOnly Property Range As Model.CellRange
        Public Sub New(view As SpreadView, range As Model.CellRange)
            Me.View = view : Me.Range = range
        End Sub
    End Class

    Public Class ClipboardPastedEventArgs
        Inherits EventArgs
        Public ReadOnly Property CellRange As Model.CellRange
        Public Sub New(range As Model.CellRange)
            CellRange = range
        End Sub
    End Class

    Public Class ColumnWidthChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Property Column As Integer
        Public Sub New(column As Integer)
            Me.Column = column
        End Sub
    End Class

    Public Class LeftChangeEventArgs
        Inherits EventArgs
        Public ReadOnly Property OldLeft As Integer
        Public ReadOnly Property NewLeft As Integer
        Public Sub New(oldLeft As Integer, newLeft As Integer)
            Me.OldLeft = oldLeft : Me.NewLeft = newLeft
        End Sub
    End Class

    Public Class EditModeEventArgs
        Inherits EventArgs
        Public ReadOnly Property Sheet As SheetView
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(sheet As SheetView, row As Integer, column As Integer)
            Me.Sheet = sheet : Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class SheetViewEventArgs
        Inherits EventArgs
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(row As Integer, column As Integer)
            Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Delegate Sub CellClickEventHandler(sender As Object, e As CellClickEventArgs)
    Public Delegate Sub ChangeEventHandler(sender As Object, e As ChangeEventArgs)
    Public Delegate Sub EditorNotifyEventHandler(sender As Object, e As EditorNotifyEventArgs)
    Public Delegate Sub LeaveCellEventHandler(sender As Object, e As LeaveCellEventArgs)
    Public Delegate Sub EnterCellEventHandler(sender As Object, e As EnterCellEventArgs)
    Public Delegate Sub SelectionChangedEventHandler(sender As Object, e As SelectionChangedEventArgs)
    Public Delegate Sub ClipboardPastedEventHandler(sender As Object, e As ClipboardPastedEventArgs)
    Public Delegate Sub ColumnWidthChangedEventHandler(sender As Object, e As ColumnWidthChangedEventArgs)
    Public Delegate Sub LeftChangeEventHandler(sender As Object, e As LeftChangeEventArgs)
    Public Delegate Sub SheetViewEventHandler(sender As Object, e As SheetViewEventArgs)

End Namespace

Namespace FarPoint.Win.Spread.Model

    ''' <summary>A block of cells; -1 for Row or Column means every row or column.</summary>
    Public Class CellRange
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public ReadOnly Property RowCount As Integer
        Public ReadOnly Property ColumnCount As Integer
        Public Sub New(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            Me.Row = row : Me.Column = column : Me.RowCount = rowCount : Me.ColumnCount = columnCount
        End Sub
        Friend Function Contains(r As Integer, c As Integer) As Boolean
            Return (Row < 0 OrElse (r >= Row AndAlso r < Row + RowCount)) AndAlso
                   (Column < 0 OrElse (c >= Column AndAlso c < Column + ColumnCount))
        End Function
        Public Overrides Function ToString() As String
            Return $"{Row},{Column},{RowCount},{ColumnCount}"
        End Function
    End Class

    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum

    Public Enum SelectionPolicy
        [Single]
        Range
        MultiRange
    End Enum

    Public Enum SelectionUnit
        Cell
        Row
        Column
    End Enum

    Public Enum SortIndicator
        None
        Ascending
        Descending
    End Enum

    Public Enum MergePolicy
        None
        Always
        Restricted
    End Enum

End Namespace
