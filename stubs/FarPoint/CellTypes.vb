' Stand-in for the FarPoint Spread grid library, which can't be had here: cell types (how a value is shown,
' parsed back from typed text and painted) and the header renderers (kept as settings).
Imports System.Drawing
Imports System.Windows.Forms

Namespace FarPoint.Win.Spread.CellType

    Public Interface ICellType
        Function Format(value As Object) As String
        Function Parse(text As String) As Object
        Sub PaintCell(g As Graphics, r As Rectangle, appearance As Appearance, value As Object,
                      isSelected As Boolean, isLocked As Boolean, zoomFactor As Single)
    End Interface

    Public Class BaseCellType
        Implements ICellType

        ''' <summary>The shown text of a value.</summary>
        Public Overridable Function Format(value As Object) As String Implements ICellType.Format
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return ""
            Return Convert.ToString(value)
        End Function

        ''' <summary>The value for typed text.</summary>
        Public Overridable Function Parse(text As String) As Object Implements ICellType.Parse
            Return text
        End Function

        Friend Overridable ReadOnly Property WrapText As Boolean
            Get
                Return False
            End Get
        End Property

        ''' <summary>
        ''' zoomFactor is ignored, so the fill and text keep their size at any zoom, while FarPoint
        ''' Spread scales a cell's painting by the zoom factor.
        ''' </summary>
        Public Overridable Sub PaintCell(g As Graphics, r As Rectangle, appearance As Appearance, value As Object,
                                         isSelected As Boolean, isLocked As Boolean, zoomFactor As Single) Implements ICellType.PaintCell
            Dim back As Color = If(isSelected AndAlso Not appearance.SelectionBackColor.IsEmpty, appearance.SelectionBackColor, appearance.BackColor)
            If Not back.IsEmpty Then
                Using b As New SolidBrush(back) : g.FillRectangle(b, r) : End Using
            End If
            PaintText(g, r, appearance, Format(value), isSelected)
        End Sub

        Friend Sub PaintText(g As Graphics, r As Rectangle, appearance As Appearance, text As String, isSelected As Boolean)
            If String.IsNullOrEmpty(text) Then Return
            Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
            flags = flags Or If(WrapText OrElse text.Contains(vbLf), TextFormatFlags.WordBreak, TextFormatFlags.SingleLine)
            Select Case appearance.HorizontalAlignment
                Case CellHorizontalAlignment.Center : flags = flags Or TextFormatFlags.HorizontalCenter
                Case CellHorizontalAlignment.Right : flags = flags Or TextFormatFlags.Right
            End Select
            Select Case appearance.VerticalAlignment
                Case CellVerticalAlignment.Top : flags = flags Or TextFormatFlags.Top
                Case CellVerticalAlignment.Center : flags = flags Or TextFormatFlags.VerticalCenter
                Case Else : flags = flags Or TextFormatFlags.Bottom
            End Select
            Dim fore As Color = If(isSelected AndAlso Not appearance.SelectionForeColor.IsEmpty, appearance.SelectionForeColor, appearance.ForeColor)
            If fore.IsEmpty Then fore = Color.Black
            r.Inflate(-2, -1)
            TextRenderer.DrawText(g, text, If(appearance.Font, Control.DefaultFont), r, fore, flags)
        End Sub
    End Class

    ''' <summary>A cell type edited in a text box.</summary>
    Public Class EditBaseCellType
        Inherits BaseCellType
        Public Property [ReadOnly] As Boolean
        Public Property WordWrap As Boolean
        Public Property AllowEditorVerticalAlign As Boolean
        Public Property StringTrim As StringTrimming
        ''' <summary>Static cells show their text and open no editor.</summary>
        Public Property [Static] As Boolean
        Public Property DropDownButton As Boolean
        Public Property EnableSubEditor As Boolean
        Friend Overrides ReadOnly Property WrapText As Boolean
            Get
                Return WordWrap
            End Get
        End Property
    End Class

    Public Class TextCellType
        Inherits EditBaseCellType
        Public Property Multiline As Boolean
        Public Property MaxLength As Integer = 255
        ''' <summary>
        ''' Format is not overridden, so a cell with PasswordChar set shows its text in plain,
        ''' unlike FarPoint Spread, which masks the shown text with that character.
        ''' </summary>
        Public Property PasswordChar As Char
    End Class

    ''' <summary>
    ''' Parse is inherited and hands back the typed text as a String, unlike FarPoint Spread's
    ''' GeneralCellType, which turns typed numbers and dates into values of those types.
    ''' </summary>
    Public Class GeneralCellType
        Inherits EditBaseCellType
    End Class

    ''' <summary>
    ''' Painting goes through the base Format, so RTF markup in the value shows as raw text, whereas
    ''' FarPoint Spread renders it as formatted rich text.
    ''' </summary>
    Public Class RichTextCellType
        Inherits EditBaseCellType
        Public Property Multiline As Boolean
    End Class

    Public Enum DateTimeFormat
        ShortDate
        LongDate
        ShortDateWithTime
        TimeOnly
        UserDefined
    End Enum

    Public Class DateTimeCellType
        Inherits EditBaseCellType
        Public Property DateTimeFormat As DateTimeFormat = DateTimeFormat.ShortDate
        Public Property UserDefinedFormat As String = ""
        Public Property MinimumDate As Date = Date.MinValue
        Public Property MaximumDate As Date = Date.MaxValue
        Public Property MaximumTime As TimeSpan = TimeSpan.FromDays(1)
        Public Property TimeDefault As Date
        Public Property Calendar As Globalization.Calendar
        Public Property SpinButton As Boolean
        Public Property CalendarSurroundingDaysColor As Color
        Public Property DateSeparator As String
        Private ReadOnly Property Pattern As String
            Get
                Select Case DateTimeFormat
                    Case DateTimeFormat.UserDefined : Return UserDefinedFormat
                    Case DateTimeFormat.LongDate : Return "D"
                    Case DateTimeFormat.ShortDateWithTime : Return "g"
                    Case DateTimeFormat.TimeOnly : Return "t"
                    Case Else : Return "d"
                End Select
            End Get
        End Property
        Public Overrides Function Format(value As Object) As String
            If TypeOf value Is Date Then Return CDate(value).ToString(Pattern)
            Return MyBase.Format(value)
        End Function
        Public Overrides Function Parse(text As String) As Object
            Dim d As Date
            If Date.TryParseExact(text, Pattern, Nothing, Globalization.DateTimeStyles.None, d) OrElse Date.TryParse(text, d) Then
                If d < MinimumDate Then d = MinimumDate
                If d > MaximumDate Then d = MaximumDate
                Return d
            End If
            Return text
        End Function
    End Class

    ''' <summary>
    ''' No PaintCell override draws a drop-down button, so the cell shows only its text until it is
    ''' edited; FarPoint Spread draws the button according to ButtonDrawMode.
    ''' </summary>
    Public Class ComboBoxCellType
        Inherits BaseCellType
        Public Property Items As String() = New String() {}
        Public Property ItemData As String()
        Public Property Editable As Boolean
        Public Property MaxDrop As Integer = 8
    End Class

    Public Class CheckBoxCellType
        Inherits BaseCellType
        Public Property Caption As String = ""
        Public Property TextTrue As String
        Public Property TextFalse As String
        Public Property TextIndeterminate As String
        Public Property ThreeState As Boolean
        Friend Shared Function IsChecked(value As Object) As Boolean
            If value Is Nothing OrElse TypeOf value Is DBNull Then Return False
            If TypeOf value Is Boolean Then Return CBool(value)
            Dim s As String = value.ToString()
            Return s = "1" OrElse s.Equals("True", StringComparison.OrdinalIgnoreCase)
        End Function
        Public Overrides Function Format(value As Object) As String
            Dim t As String = If(IsChecked(value), TextTrue, TextFalse)
            Return If(t, Caption)
        End Function
        Public Overrides Function Parse(text As String) As Object
            Return text = "1" OrElse text.Equals("True", StringComparison.OrdinalIgnoreCase) OrElse (TextTrue IsNot Nothing AndAlso text = TextTrue)
        End Function
        Public Overrides Sub PaintCell(g As Graphics, r As Rectangle, appearance As Appearance, value As Object,
                                       isSelected As Boolean, isLocked As Boolean, zoomFactor As Single)
            MyBase.PaintCell(g, Rectangle.FromLTRB(r.Left + 16, r.Top, r.Right, r.Bottom), appearance, value, isSelected, isLocked, zoomFactor)
            Dim box As New Rectangle(r.Left + 3, r.Top + (r.Height - 12) \ 2, 12, 12)
            ControlPaint.DrawCheckBox(g, box, If(IsChecked(value), ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
        End Sub
    End Class

    Public Class ButtonCellType
        Inherits BaseCellType
        Public Property Text As String = ""
        Public Property ButtonColor As Color = SystemColors.Control
        Public Property TextColor As Color = SystemColors.ControlText
        Public Property UseVisualStyleBackColor As Boolean
        Public Overrides Sub PaintCell(g As Graphics, r As Rectangle, appearance As Appearance, value As Object,
                                       isSelected As Boolean, isLocked As Boolean, zoomFactor As Single)
            r.Inflate(-1, -1)
            Using b As New SolidBrush(ButtonColor) : g.FillRectangle(b, r) : End Using
            ControlPaint.DrawBorder3D(g, r, Border3DStyle.Raised)
            Dim a As New Appearance With {.Font = appearance.Font, .ForeColor = TextColor,
                .HorizontalAlignment = CellHorizontalAlignment.Center, .VerticalAlignment = CellVerticalAlignment.Center}
            PaintText(g, r, a, If(Text <> "", Text, Format(value)), False)
        End Sub
    End Class

    Public Class ImageCellType
        Inherits BaseCellType
        Public Property Style As RenderStyle = RenderStyle.Normal
        Public Overrides Sub PaintCell(g As Graphics, r As Rectangle, appearance As Appearance, value As Object,
                                       isSelected As Boolean, isLocked As Boolean, zoomFactor As Single)
            Dim img = TryCast(value, Image)
            If img Is Nothing Then
                MyBase.PaintCell(g, r, appearance, value, isSelected, isLocked, zoomFactor)
            ElseIf Style = RenderStyle.Stretch Then
                g.DrawImage(img, r)
            Else
                g.DrawImageUnscaledAndClipped(img, r)
            End If
        End Sub
    End Class

    Public Class FilterBarCellType
        Inherits BaseCellType
        Public Property FormatString As String
    End Class

    ' ---- Header renderers: settings only; the grid paints headers itself ----

    Public Class ColumnHeaderRenderer
        Inherits BaseCellType
        Public Property Name As String
        Public Property BackColor As Color
        Public Property ForeColor As Color
        Public Property Font As Font
        Public Property RightToLeft As RightToLeft
        Public Property PictureZoomEffect As Boolean
        Public Property TextRotationAngle As Double
        Public Property ZoomFactor As Single = 1
    End Class

    Public Class EnhancedColumnHeaderRenderer
        Inherits ColumnHeaderRenderer
        Public Property ActiveBackgroundColor As Color
        Public Property NormalGridLineColor As Color
        Public Property SelectedActiveBackgroundColor As Color
        Public Property SelectedBackgroundColor As Color
        Public Property SelectedGridLineColor As Color
    End Class

    Public Class EnhancedRowHeaderRenderer
        Inherits EnhancedColumnHeaderRenderer
    End Class

    Public Class FlatColumnFooterRenderer
        Inherits ColumnHeaderRenderer
    End Class

    Public Class FlatCornerHeaderRenderer
        Inherits BaseCellType
        Public Property ActiveForeColor As Color
        Public Property ActiveMouseOverForeColor As Color
        Public Property GridLineColor As Color
        Public Property NormalTriangleColor As Color
    End Class

    Public Class FlatCornerFooterRenderer
        Inherits FlatCornerHeaderRenderer
    End Class

End Namespace
