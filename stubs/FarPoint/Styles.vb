' Stand-in for the FarPoint Spread grid library, which can't be had here: styles, named styles, grid lines,
' renderers, skins, scroll bars, print settings and input maps. Look-and-feel settings are kept and ignored.
Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win

Namespace FarPoint.Win.Spread

    ''' <summary>A cell/row/column/area style: only values that were set count, the rest comes from the next style.</summary>
    Public Class StyleInfo
        Inherits GrapeCity.Spreadsheet.Win.BaseStyleInfo

        Public Property BackColor As Color
            Get
                Return GetV("BackColor", Color.Empty)
            End Get
            Set(value As Color)
                SetV("BackColor", value)
            End Set
        End Property
        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return GetV("HorizontalAlignment", CellHorizontalAlignment.General)
            End Get
            Set(value As CellHorizontalAlignment)
                SetV("HorizontalAlignment", value)
            End Set
        End Property
        Public Property VerticalAlignment As CellVerticalAlignment
            Get
                Return GetV("VerticalAlignment", CellVerticalAlignment.General)
            End Get
            Set(value As CellVerticalAlignment)
                SetV("VerticalAlignment", value)
            End Set
        End Property
        Public Property CellType As Global.FarPoint.Win.Spread.CellType.ICellType
            Get
                Return GetV(Of Global.FarPoint.Win.Spread.CellType.ICellType)("CellType", Nothing)
            End Get
            Set(value As Global.FarPoint.Win.Spread.CellType.ICellType)
                SetV("CellType", value)
            End Set
        End Property
        Public Property Border As IBorder
            Get
                Return GetV(Of IBorder)("Border", Nothing)
            End Get
            Set(value As IBorder)
                SetV("Border", value)
            End Set
        End Property
        ''' <summary>Name of the named style this style falls back to.</summary>
        Public Property Parent As String
            Get
                Return GetV(Of String)("Parent", Nothing)
            End Get
            Set(value As String)
                SetV("Parent", value)
            End Set
        End Property
        ''' <summary>
        ''' These four are plain properties and are not kept among Values. So CopyOf does not copy
        ''' them, SpreadFile does not save them, and an unset one does not fall back to the next
        ''' style, as the library's style settings do.
        ''' </summary>
        Public Property NoteIndicatorColor As Color
        Public Property VisualStyles As VisualStyles
        Public Property CellPadding As CellPadding
        Public Property TextIndent As Integer

        Friend Function CopyOf() As StyleInfo
            Dim s As New StyleInfo()
            For Each kv In Values : s.Values(kv.Key) = kv.Value : Next
            Return s
        End Function
    End Class

    Public Class NamedStyle
        Inherits StyleInfo
        Public Property Name As String
        Public Property Renderer As Object
        Public Sub New()
        End Sub
        Public Sub New(name As String)
            Me.Name = name
        End Sub
        Public Sub New(name As String, parent As String)
            Me.Name = name : Me.Parent = parent
        End Sub
    End Class

    Public Class NamedStyleCollection
        Inherits System.Collections.ObjectModel.Collection(Of NamedStyle)
        Public Sub AddRange(styles As NamedStyle())
            For Each s In styles : Add(s) : Next
        End Sub
        Public Function Find(name As String) As NamedStyle
            If name Is Nothing Then Return Nothing
            For Each s In Me
                If s.Name = name Then Return s
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>What a cell type paints with.</summary>
    Public Class Appearance
        Public Property Font As Font
        Public Property ForeColor As Color
        Public Property BackColor As Color
        Public Property SelectionForeColor As Color
        Public Property SelectionBackColor As Color
        Public Property HorizontalAlignment As CellHorizontalAlignment
        Public Property VerticalAlignment As CellVerticalAlignment
        Public Property WordWrap As Boolean
    End Class

    Public Class CellPadding
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
        Public Sub New()
        End Sub
        Public Sub New(all As Integer)
            Left = all : Top = all : Right = all : Bottom = all
        End Sub
        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub
    End Class

    Public Class GridLine
        Public Property Type As GridLineType = GridLineType.Flat
        Public Property Color As Color = Color.LightGray
        Public Sub New()
        End Sub
        Public Sub New(type As GridLineType)
            Me.Type = type
        End Sub
        Public Sub New(type As GridLineType, color As Color)
            Me.Type = type : Me.Color = color
        End Sub
        ''' <summary>
        ''' The highlight and shadow colors and the width are dropped, because this stub's GridLine
        ''' has nowhere to keep them; the library's GridLine keeps all three.
        ''' </summary>
        Public Sub New(type As GridLineType, color As Color, highlight As Color, shadow As Color, width As Integer)
            Me.Type = type : Me.Color = color
        End Sub
    End Class

    Public Class AlternatingRow
        Public Property BackColor As Color
        Public Property ForeColor As Color
    End Class

    Public Class AlternatingRows
        Private ReadOnly _items As New List(Of AlternatingRow) From {New AlternatingRow()}
        Default Public ReadOnly Property Item(index As Integer) As AlternatingRow
            Get
                While _items.Count <= index : _items.Add(New AlternatingRow()) : End While
                Return _items(index)
            End Get
        End Property
        Public Property Count As Integer
            Get
                Return _items.Count
            End Get
            Set(value As Integer)
                While _items.Count < value : _items.Add(New AlternatingRow()) : End While
                If value >= 1 AndAlso _items.Count > value Then _items.RemoveRange(value, _items.Count - value)
            End Set
        End Property
    End Class

    Public Class TipAppearance
        Public Property BackColor As Color = SystemColors.Info
        Public Property ForeColor As Color = SystemColors.InfoText
        Public Property Font As Font
    End Class

    ' ---- Renderers, skins and scroll bars: kept as settings, the stand-in paints plainly ----

    Public Class FlatFocusIndicatorRenderer
        Public Property Thickness As Integer = 1
        Public Property Color As Color = Color.Black
        Public Sub New()
        End Sub
        Public Sub New(thickness As Integer, color As Color)
            Me.Thickness = thickness : Me.Color = color
        End Sub
        Public Sub New(thickness As Integer, color As Color, innerColor As Color)
            Me.New(thickness, color)
        End Sub
    End Class

    Public Class EnhancedFocusIndicatorRenderer
        Inherits FlatFocusIndicatorRenderer
    End Class

    Public Class GradientSelectionRenderer
        Public Property Color1 As Color
        Public Property Color2 As Color
        ''' <summary>
        ''' The mode and alpha arguments are ignored in this stub, which keeps only the two colors;
        ''' the library uses them for the gradient's direction and transparency.
        ''' </summary>
        Public Sub New(color1 As Color, color2 As Color, mode As Drawing2D.LinearGradientMode, alpha As Integer)
            Me.Color1 = color1 : Me.Color2 = color2
        End Sub
    End Class

    Public Class FlatScrollBarRenderer
        Public Property BackColor As Color
        Public Property ArrowColor As Color
        Public Property BorderActiveColor As Color
        Public Property TrackBarBackColor As Color
    End Class

    Public Class FpScrollBarButtonCollection
        Public ReadOnly Property Names As String()
        Public Sub New(names As String)
            Me.Names = names.Split(","c)
        End Sub
    End Class

    Public Class HorizontalScrollBar
        Inherits System.ComponentModel.Component
        Public Property Buttons As FpScrollBarButtonCollection
        Public Property Name As String
        Public Property Renderer As Object
        Public Property TabIndex As Integer
    End Class

    Public Class VerticalScrollBar
        Inherits HorizontalScrollBar
    End Class

    Public Class EnhancedInterfaceRenderer
        Public Enum ButtonStyles
            Flat
            Enhanced
        End Enum
        Public Property ArrowColorDisabled As Color
        Public Property ArrowColorEnabled As Color
        Public Property GrayAreaColor As Color
        Public Property RangeGroupBackgroundColor As Color
        Public Property RangeGroupButtonBorderColor As Color
        Public Property RangeGroupLineColor As Color
        Public Property ScrollBoxBackgroundColor As Color
        Public Property SheetTabBorderColor As Color
        Public Property SheetTabLowerActiveColor As Color
        Public Property SheetTabLowerNormalColor As Color
        Public Property SheetTabUpperActiveColor As Color
        Public Property SheetTabUpperNormalColor As Color
        Public Property SplitBarBackgroundColor As Color
        Public Property SplitBarDarkColor As Color
        Public Property SplitBarLightColor As Color
        Public Property SplitBoxBackgroundColor As Color
        Public Property SplitBoxBorderColor As Color
        Public Property TabStripBackgroundColor As Color
        Public Property TabStripButtonBorderColor As Color
        Public Property TabStripButtonFlatStyle As FlatStyle
        Public Property TabStripButtonLowerActiveColor As Color
        Public Property TabStripButtonLowerNormalColor As Color
        Public Property TabStripButtonLowerPressedColor As Color
        Public Property TabStripButtonStyle As ButtonStyles
        Public Property TabStripButtonUpperActiveColor As Color
        Public Property TabStripButtonUpperNormalColor As Color
        Public Property TabStripButtonUpperPressedColor As Color
    End Class

    Public Class SpreadSkin
        Public Property Name As String
        Public Property DefaultStyle As StyleInfo
        Public Property ColumnHeaderDefaultStyle As StyleInfo
        Public Property RowHeaderDefaultStyle As StyleInfo
        Public Property ColumnFooterDefaultStyle As StyleInfo
        Public Property CornerDefaultStyle As StyleInfo
        Public Property CornerFooterDefaultStyle As StyleInfo
        Public Property FilterBarDefaultStyle As StyleInfo
        Public Property FilterBarHeaderDefaultStyle As StyleInfo
        Public Property FocusRenderer As Object
        Public Property InterfaceRenderer As Object
        Public Property SelectionRenderer As Object
    End Class

    Public Class DefaultSpreadSkins
        ''' <summary>
        ''' The predefined skins here carry only a name, and every style and renderer on them is
        ''' Nothing, unlike the library's built-in skins, which bring their own styles and
        ''' renderers. Each is a single shared instance made once, so a change made to it through
        ''' one reference is seen everywhere it is used.
        ''' </summary>
        Public Shared ReadOnly Property Office2013 As New SpreadSkin With {.Name = "Office2013"}
        Public Shared ReadOnly Property Office2007 As New SpreadSkin With {.Name = "Office2007"}
    End Class

    ' ---- Printing ----

    Public Class PrintMargin
        Public Property Left As Integer
        Public Property Top As Integer
        Public Property Right As Integer
        Public Property Bottom As Integer
        Public Property Header As Integer
        Public Property Footer As Integer
        Public Sub New()
        End Sub
        Public Sub New(left As Integer, top As Integer, right As Integer, bottom As Integer, header As Integer, footer As Integer)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom : Me.Header = header : Me.Footer = footer
        End Sub
    End Class

    Public Class NoPrinterPrintInfo
        Public Property Bounds As Rectangle
        Public Property HardMarginX As Single
        Public Property HardMarginY As Single
        Public Property SupportColor As Boolean
    End Class

    Public Class PrintInfo
        Public Property Header As String
        Public Property Footer As String
        Public Property JobName As String
        Public Property Orientation As PrintOrientation = PrintOrientation.Auto
        Public Property Preview As Boolean
        Public Property ShowGrid As Boolean = True
        Public Property ShowBorder As Boolean = True
        Public Property ShowColor As Boolean = True
        Public Property ShowColumnHeader As PrintHeader = PrintHeader.Show
        Public Property ShowRowHeader As PrintHeader = PrintHeader.Show
        Public Property ShowPrintDialog As Boolean
        Public Property UseSmartPrint As Boolean
        Public Property UseMax As Boolean = True
        Public Property ZoomFactor As Single = 1
        Public Property Margin As New PrintMargin()
        Public Property NoPrinterSetting As NoPrinterPrintInfo
        Public Property ColStart As Integer
        Public Property ColEnd As Integer
        Public Property RowStart As Integer
        Public Property RowEnd As Integer
        Public Property PageStart As Integer
        Public Property PageEnd As Integer
        Public Property PageOrder As PrintPageOrder
        Public Property PrintType As PrintType
    End Class

    ' ---- Keyboard: input maps hold which action a keystroke runs ----

    Public Class Keystroke
        Public ReadOnly Property KeyCode As Keys
        Public ReadOnly Property Modifiers As Keys
        Public Sub New(keyCode As Keys, modifiers As Keys)
            Me.KeyCode = keyCode : Me.Modifiers = modifiers
        End Sub
        Public Sub New(keyChar As Char)
            KeyCode = CType(AscW(Char.ToUpperInvariant(keyChar)), Keys)
        End Sub
        Public Overrides Function Equals(obj As Object) As Boolean
            Dim k = TryCast(obj, Keystroke)
            Return k IsNot Nothing AndAlso k.KeyCode = KeyCode AndAlso k.Modifiers = Modifiers
        End Function
        Public Overrides Function GetHashCode() As Integer
            Return CInt(KeyCode) Xor (CInt(Modifiers) >> 8)
        End Function
    End Class

    Public Class InputMap
        Private ReadOnly _map As New Dictionary(Of Keystroke, Object)
        Public Property Parent As InputMap
        Public Sub Put(key As Keystroke, action As Object)
            _map(key) = action
        End Sub
        Public Sub Remove(key As Keystroke)
            _map.Remove(key)
        End Sub
        Public Sub Clear()
            _map.Clear()
        End Sub
        ''' <summary>The action bound to the keystroke here or in a parent map; Nothing if none.</summary>
        Public Function [Get](key As Keystroke) As Object
            Dim a As Object = Nothing
            If _map.TryGetValue(key, a) Then Return a
            If Parent IsNot Nothing Then Return Parent.Get(key)
            Return Nothing
        End Function
    End Class

    ''' <summary>A named grid action; FpSpread runs it when its keystroke is pressed.</summary>
    Public Class SpreadAction
        Public ReadOnly Property Name As String
        Friend Sub New(name As String)
            Me.Name = name
        End Sub
        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    Public Class SpreadActions
        Public Shared ReadOnly None As New SpreadAction("None")
        Public Shared ReadOnly AutoSum As New SpreadAction("AutoSum")
        Public Shared ReadOnly CancelEditing As New SpreadAction("CancelEditing")
        Public Shared ReadOnly ClearCell As New SpreadAction("ClearCell")
        Public Shared ReadOnly ClipboardCopy As New SpreadAction("ClipboardCopy")
        Public Shared ReadOnly ClipboardCut As New SpreadAction("ClipboardCut")
        Public Shared ReadOnly ClipboardPaste As New SpreadAction("ClipboardPaste")
        Public Shared ReadOnly ClipboardPasteAll As New SpreadAction("ClipboardPasteAll")
        Public Shared ReadOnly ClipboardPasteValues As New SpreadAction("ClipboardPasteValues")
        Public Shared ReadOnly ComboShowList As New SpreadAction("ComboShowList")
        Public Shared ReadOnly CSEStopEditing As New SpreadAction("CSEStopEditing")
        Public Shared ReadOnly DateTimeNow As New SpreadAction("DateTimeNow")
        Public Shared ReadOnly ExtendToFirstCell As New SpreadAction("ExtendToFirstCell")
        Public Shared ReadOnly ExtendToFirstColumn As New SpreadAction("ExtendToFirstColumn")
        Public Shared ReadOnly ExtendToLastCell As New SpreadAction("ExtendToLastCell")
        Public Shared ReadOnly ExtendToLastColumn As New SpreadAction("ExtendToLastColumn")
        Public Shared ReadOnly ExtendToNextColumn As New SpreadAction("ExtendToNextColumn")
        Public Shared ReadOnly ExtendToNextColumnVisual As New SpreadAction("ExtendToNextColumn")
        Public Shared ReadOnly ExtendToNextPageOfColumns As New SpreadAction("ExtendToNextPageOfColumns")
        Public Shared ReadOnly ExtendToNextPageOfRows As New SpreadAction("ExtendToNextPageOfRows")
        Public Shared ReadOnly ExtendToNextRow As New SpreadAction("ExtendToNextRow")
        Public Shared ReadOnly ExtendToPreviousColumn As New SpreadAction("ExtendToPreviousColumn")
        Public Shared ReadOnly ExtendToPreviousColumnVisual As New SpreadAction("ExtendToPreviousColumn")
        Public Shared ReadOnly ExtendToPreviousPageOfColumns As New SpreadAction("ExtendToPreviousPageOfColumns")
        Public Shared ReadOnly ExtendToPreviousPageOfRows As New SpreadAction("ExtendToPreviousPageOfRows")
        Public Shared ReadOnly ExtendToPreviousRow As New SpreadAction("ExtendToPreviousRow")
        Public Shared ReadOnly MoveToFirstCell As New SpreadAction("MoveToFirstCell")
        Public Shared ReadOnly MoveToFirstColumn As New SpreadAction("MoveToFirstColumn")
        Public Shared ReadOnly MoveToLastCell As New SpreadAction("MoveToLastCell")
        Public Shared ReadOnly MoveToLastColumn As New SpreadAction("MoveToLastColumn")
        Public Shared ReadOnly MoveToNextColumn As New SpreadAction("MoveToNextColumn")
        Public Shared ReadOnly MoveToNextColumnVisual As New SpreadAction("MoveToNextColumn")
        Public Shared ReadOnly MoveToNextColumnWrap As New SpreadAction("MoveToNextColumnWrap")
        Public Shared ReadOnly MoveToNextPageOfColumns As New SpreadAction("MoveToNextPageOfColumns")
        Public Shared ReadOnly MoveToNextPageOfRows As New SpreadAction("MoveToNextPageOfRows")
        Public Shared ReadOnly MoveToNextRow As New SpreadAction("MoveToNextRow")
        Public Shared ReadOnly MoveToPreviousColumn As New SpreadAction("MoveToPreviousColumn")
        Public Shared ReadOnly MoveToPreviousColumnVisual As New SpreadAction("MoveToPreviousColumn")
        Public Shared ReadOnly MoveToPreviousColumnWrap As New SpreadAction("MoveToPreviousColumnWrap")
        Public Shared ReadOnly MoveToPreviousPageOfColumns As New SpreadAction("MoveToPreviousPageOfColumns")
        Public Shared ReadOnly MoveToPreviousPageOfRows As New SpreadAction("MoveToPreviousPageOfRows")
        Public Shared ReadOnly MoveToPreviousRow As New SpreadAction("MoveToPreviousRow")
        Public Shared ReadOnly Redo As New SpreadAction("Redo")
        Public Shared ReadOnly ScrollToFirstCell As New SpreadAction("ScrollToFirstCell")
        Public Shared ReadOnly ScrollToFirstColumn As New SpreadAction("ScrollToFirstColumn")
        Public Shared ReadOnly ScrollToLastCell As New SpreadAction("ScrollToLastCell")
        Public Shared ReadOnly ScrollToLastColumn As New SpreadAction("ScrollToLastColumn")
        Public Shared ReadOnly ScrollToNextColumnVisual As New SpreadAction("ScrollToNextColumn")
        Public Shared ReadOnly ScrollToNextPageOfColumns As New SpreadAction("ScrollToNextPageOfColumns")
        Public Shared ReadOnly ScrollToNextPageOfRows As New SpreadAction("ScrollToNextPageOfRows")
        Public Shared ReadOnly ScrollToNextRow As New SpreadAction("ScrollToNextRow")
        Public Shared ReadOnly ScrollToPreviousColumnVisual As New SpreadAction("ScrollToPreviousColumn")
        Public Shared ReadOnly ScrollToPreviousPageOfColumns As New SpreadAction("ScrollToPreviousPageOfColumns")
        Public Shared ReadOnly ScrollToPreviousPageOfRows As New SpreadAction("ScrollToPreviousPageOfRows")
        Public Shared ReadOnly ScrollToPreviousRow As New SpreadAction("ScrollToPreviousRow")
        Public Shared ReadOnly SelectColumn As New SpreadAction("SelectColumn")
        Public Shared ReadOnly SelectRow As New SpreadAction("SelectRow")
        Public Shared ReadOnly SelectSheet As New SpreadAction("SelectSheet")
        Public Shared ReadOnly ShowSubEditor As New SpreadAction("ShowSubEditor")
        Public Shared ReadOnly StartEditing As New SpreadAction("StartEditing")
        Public Shared ReadOnly StartEditingFormula As New SpreadAction("StartEditingFormula")
        Public Shared ReadOnly StopEditing As New SpreadAction("StopEditing")
        Public Shared ReadOnly Undo As New SpreadAction("Undo")
    End Class

    ' ---- Hit testing ----

    Public Class ViewportHitTestInformation
        Public ReadOnly Property Row As Integer
        Public ReadOnly Property Column As Integer
        Public Sub New(row As Integer, column As Integer)
            Me.Row = row : Me.Column = column
        End Sub
    End Class

    Public Class HitTestInformation
        Public ReadOnly Property Type As HitTestType
        Public ReadOnly Property ViewportInfo As ViewportHitTestInformation
        Public Sub New(type As HitTestType, info As ViewportHitTestInformation)
            Me.Type = type : ViewportInfo = info
        End Sub
    End Class

End Namespace
