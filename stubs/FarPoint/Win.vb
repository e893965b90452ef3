' Stand-in for the FarPoint Spread grid library, which can't be had here: cell borders and the
' FarPoint.Win enums, plus GrapeCity.Spreadsheet.Win.BaseStyleInfo. Only what the programs call.
Imports System.Drawing

Namespace FarPoint.Win

    Public Enum VisualStyles
        Auto
        [On]
        Off
        [False]
    End Enum

    Public Enum RenderStyle
        Normal
        Stretch
        Tile
    End Enum

    Public Enum ComplexBorderSideStyle
        None
        ThinLine
        MediumLine
        ThickLine
        DoubleLine
        Dotted
        Dashed
    End Enum

    Public Enum BevelBorderType
        Lowered
        Raised
    End Enum

    ''' <summary>A cell border: draws itself inside a cell rectangle.</summary>
    Public Interface IBorder
        Sub Paint(g As Graphics, r As Rectangle)
    End Interface

    Public Class ComplexBorderSide
        Public Shared ReadOnly Property Empty As ComplexBorderSide
            Get
                Return New ComplexBorderSide(ComplexBorderSideStyle.None)
            End Get
        End Property
        Public Property Color As Color = Color.Black
        Public Property Width As Integer = 1
        Public Property Style As ComplexBorderSideStyle = ComplexBorderSideStyle.ThinLine
        Public ReadOnly Property Draw As Boolean
            Get
                Return Style <> ComplexBorderSideStyle.None AndAlso Width > 0
            End Get
        End Property
        Public Sub New()
        End Sub
        Public Sub New(style As ComplexBorderSideStyle)
            Me.Style = style
        End Sub
        Public Sub New(style As ComplexBorderSideStyle, color As Color)
            Me.Style = style : Me.Color = color
        End Sub
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
        Public Sub New(color As Color, width As Integer)
            Me.Color = color : Me.Width = width
        End Sub
        Public Sub New(color As Color, width As Integer, dashStyle As Drawing2D.DashStyle, compoundArray As Single(), dashPattern As Single())
            Me.Color = color : Me.Width = width
            If dashStyle = Drawing2D.DashStyle.Dot Then Style = ComplexBorderSideStyle.Dotted
            If dashStyle = Drawing2D.DashStyle.Dash Then Style = ComplexBorderSideStyle.Dashed
        End Sub
        Friend Sub PaintLine(g As Graphics, x1 As Integer, y1 As Integer, x2 As Integer, y2 As Integer)
            If Not Draw Then Return
            Using p As New Pen(Color, If(Style = ComplexBorderSideStyle.DoubleLine, 3, Width))
                If Style = ComplexBorderSideStyle.Dotted Then p.DashStyle = Drawing2D.DashStyle.Dot
                If Style = ComplexBorderSideStyle.Dashed Then p.DashStyle = Drawing2D.DashStyle.Dash
                g.DrawLine(p, x1, y1, x2, y2)
            End Using
        End Sub
    End Class

    Public Class ComplexBorder
        Implements IBorder
        Public Property Left As ComplexBorderSide
        Public Property Top As ComplexBorderSide
        Public Property Right As ComplexBorderSide
        Public Property Bottom As ComplexBorderSide
        Public Sub New(side As ComplexBorderSide)
            Me.New(side, side, side, side)
        End Sub
        Public Sub New(left As ComplexBorderSide, top As ComplexBorderSide, right As ComplexBorderSide, bottom As ComplexBorderSide)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub
        ''' <summary>
        ''' The diagonal side and the diagonalUp and diagonalDown flags are dropped in this stub, so
        ''' no diagonal line is ever kept or drawn, unlike FarPoint's ComplexBorder, which keeps a
        ''' diagonal side and draws it when either flag is set.
        ''' </summary>
        Public Sub New(left As ComplexBorderSide, top As ComplexBorderSide, right As ComplexBorderSide, bottom As ComplexBorderSide,
                       diagonal As ComplexBorderSide, diagonalUp As Boolean, diagonalDown As Boolean)
            Me.New(left, top, right, bottom)
        End Sub
        Public Sub Paint(g As Graphics, r As Rectangle) Implements IBorder.Paint
            If Left IsNot Nothing Then Left.PaintLine(g, r.Left, r.Top, r.Left, r.Bottom - 1)
            If Top IsNot Nothing Then Top.PaintLine(g, r.Left, r.Top, r.Right - 1, r.Top)
            If Right IsNot Nothing Then Right.PaintLine(g, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1)
            If Bottom IsNot Nothing Then Bottom.PaintLine(g, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1)
        End Sub
    End Class

    Public Class LineBorder
        Implements IBorder
        Public Property Color As Color
        Public Property Thickness As Integer = 1
        Public Property Left As Boolean = True
        Public Property Top As Boolean = True
        Public Property Right As Boolean = True
        Public Property Bottom As Boolean = True
        Public Sub New(color As Color)
            Me.Color = color
        End Sub
        Public Sub New(color As Color, thickness As Integer)
            Me.Color = color : Me.Thickness = thickness
        End Sub
        Public Sub New(color As Color, thickness As Integer, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean)
            Me.New(color, thickness)
            Me.Left = left : Me.Top = top : Me.Right = right : Me.Bottom = bottom
        End Sub
        Public Sub Paint(g As Graphics, r As Rectangle) Implements IBorder.Paint
            Dim side As New ComplexBorderSide(Color, Thickness)
            Dim none As ComplexBorderSide = Nothing
            Call New ComplexBorder(If(Left, side, none), If(Top, side, none), If(Right, side, none), If(Bottom, side, none)).Paint(g, r)
        End Sub
    End Class

    Public Class BevelBorder
        Implements IBorder
        Public Property Type As BevelBorderType
        Public Sub New(type As BevelBorderType)
            Me.Type = type
        End Sub
        Public Sub Paint(g As Graphics, r As Rectangle) Implements IBorder.Paint
            Dim light As Color = SystemColors.ControlLightLight, dark As Color = SystemColors.ControlDark
            If Type = BevelBorderType.Lowered Then
                Dim t As Color = light : light = dark : dark = t
            End If
            Call New ComplexBorder(New ComplexBorderSide(light), New ComplexBorderSide(light),
                                   New ComplexBorderSide(dark), New ComplexBorderSide(dark)).Paint(g, r)
        End Sub
    End Class

    Public Class CompoundBorder
        Implements IBorder
        Public Property Outer As IBorder
        Public Property Inner As IBorder
        Public Sub New(outer As IBorder, inner As IBorder)
            Me.Outer = outer : Me.Inner = inner
        End Sub
        Public Sub Paint(g As Graphics, r As Rectangle) Implements IBorder.Paint
            If Outer IsNot Nothing Then Outer.Paint(g, r)
            r.Inflate(-1, -1)
            If Inner IsNot Nothing Then Inner.Paint(g, r)
        End Sub
    End Class

End Namespace

Namespace GrapeCity.Spreadsheet.Win

    ''' <summary>Style values that are set; an unset value falls back to the next style in the chain.</summary>
    Public Class BaseStyleInfo
        Friend ReadOnly Values As New Dictionary(Of String, Object)

        Friend Function GetV(Of T)(name As String, dflt As T) As T
            Dim v As Object = Nothing
            If Values.TryGetValue(name, v) Then Return CType(v, T)
            Return dflt
        End Function
        Friend Sub SetV(name As String, v As Object)
            Values(name) = v
        End Sub

        Public Property Font As Font
            Get
                Return GetV(Of Font)("Font", Nothing)
            End Get
            Set(value As Font)
                SetV("Font", value)
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return GetV("Locked", False)
            End Get
            Set(value As Boolean)
                SetV("Locked", value)
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return GetV("ForeColor", Color.Empty)
            End Get
            Set(value As Color)
                SetV("ForeColor", value)
            End Set
        End Property
    End Class

End Namespace
