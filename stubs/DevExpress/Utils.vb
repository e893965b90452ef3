' Stand-in for the DevExpress.Utils part of the DevExpress WinForms library (appearance, text options, formats,
' SVG images, drawing cache, flyout panel). Written from the program's calls; shared by every other stand-in file.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

Namespace DevExpress.Utils

    ''' <summary>
    ''' Gives plain value holders for appearance, text options, formats, images and a flyout panel,
    ''' drawn or applied through GDI+ and WinForms controls. An AppearanceObject owns its
    ''' AppearanceOptions and TextOptions, and changes to any of the three raise its Changed event.
    ''' The enums declare only the members the program uses.
    ''' </summary>
    Public Enum DefaultBoolean
        [True]
        [False]
        [Default]
    End Enum
    Public Enum HorzAlignment
        [Default]
        Near
        Center
        Far
    End Enum
    Public Enum VertAlignment
        [Default]
        Top
        Center
        Bottom
    End Enum
    Public Enum WordWrap
        [Default]
        Wrap
        NoWrap
    End Enum
    ''' <summary>
    ''' Has only Default and EllipsisCharacter, so EllipsisCharacter is 1 here, while the library's
    ''' Trimming has more members and gives it another number.
    ''' </summary>
    Public Enum Trimming
        [Default]
        EllipsisCharacter
    End Enum
    ''' <summary>
    ''' Lacks the library's Numeric member, so DateTime and Custom carry other integer values than
    ''' in the library.
    ''' </summary>
    Public Enum FormatType
        None
        DateTime
        Custom
    End Enum

    ' Which values of an AppearanceObject are in force. Setting a value turns its flag on.
    Public Class AppearanceOptions
        Private ReadOnly _owner As AppearanceObject
        Private _useFont, _useFore, _useBack, _useBorder, _useText As Boolean
        Friend Sub New(owner As AppearanceObject)
            _owner = owner
        End Sub
        Private Sub Set_(ByRef field As Boolean, value As Boolean)
            If field = value Then Return
            field = value
            If _owner IsNot Nothing Then _owner.OnChanged()
        End Sub
        Public Property UseFont As Boolean
            Get
                Return _useFont
            End Get
            Set(value As Boolean)
                Set_(_useFont, value)
            End Set
        End Property
        Public Property UseForeColor As Boolean
            Get
                Return _useFore
            End Get
            Set(value As Boolean)
                Set_(_useFore, value)
            End Set
        End Property
        Public Property UseBackColor As Boolean
            Get
                Return _useBack
            End Get
            Set(value As Boolean)
                Set_(_useBack, value)
            End Set
        End Property
        Public Property UseBorderColor As Boolean
            Get
                Return _useBorder
            End Get
            Set(value As Boolean)
                Set_(_useBorder, value)
            End Set
        End Property
        Public Property UseTextOptions As Boolean
            Get
                Return _useText
            End Get
            Set(value As Boolean)
                Set_(_useText, value)
            End Set
        End Property
    End Class

    Public Class TextOptions
        Private ReadOnly _owner As AppearanceObject
        Private _h As HorzAlignment, _v As VertAlignment, _wrap As WordWrap, _trim As Trimming
        Friend Sub New(owner As AppearanceObject)
            _owner = owner
        End Sub
        Private Sub Changed()
            If _owner IsNot Nothing Then _owner.Options.UseTextOptions = True : _owner.OnChanged()
        End Sub
        Public Property HAlignment As HorzAlignment
            Get
                Return _h
            End Get
            Set(value As HorzAlignment)
                _h = value : Changed()
            End Set
        End Property
        Public Property VAlignment As VertAlignment
            Get
                Return _v
            End Get
            Set(value As VertAlignment)
                _v = value : Changed()
            End Set
        End Property
        Public Property WordWrap As WordWrap
            Get
                Return _wrap
            End Get
            Set(value As WordWrap)
                _wrap = value : Changed()
            End Set
        End Property
        Public Property Trimming As Trimming
            Get
                Return _trim
            End Get
            Set(value As Trimming)
                _trim = value : Changed()
            End Set
        End Property

        ' The WinForms alignment for these options; Default keeps the given fallback.
        Public Function ToContentAlignment(fallback As ContentAlignment) As ContentAlignment
            Dim col As Integer = Array.IndexOf({HorzAlignment.Near, HorzAlignment.Center, HorzAlignment.Far}, _h)
            Dim row As Integer = Array.IndexOf({VertAlignment.Top, VertAlignment.Center, VertAlignment.Bottom}, _v)
            Dim f As Integer = CInt(fallback), fRow As Integer = 0, fCol As Integer = 0
            While f >= 16 : f >>= 4 : fRow += 1 : End While
            fCol = If(f = 1, 0, If(f = 2, 1, 2))
            If col < 0 Then col = fCol
            If row < 0 Then row = fRow
            Return CType((1 << col) << (4 * row), ContentAlignment)
        End Function

        Public Function ToStringFormat() As StringFormat
            Dim sf As New StringFormat()
            sf.Alignment = If(_h = HorzAlignment.Center, StringAlignment.Center, If(_h = HorzAlignment.Far, StringAlignment.Far, StringAlignment.Near))
            sf.LineAlignment = If(_v = VertAlignment.Top, StringAlignment.Near, If(_v = VertAlignment.Bottom, StringAlignment.Far, StringAlignment.Center))
            If _wrap = WordWrap.NoWrap Then sf.FormatFlags = sf.FormatFlags Or StringFormatFlags.NoWrap
            If _trim = Trimming.EllipsisCharacter Then sf.Trimming = StringTrimming.EllipsisCharacter
            Return sf
        End Function
    End Class

    ' Look of a control or a part of it: kept as values; controls listen to Changed and apply what WinForms knows.
    Public Class AppearanceObject
        Private _font As Font
        Private _fore, _back, _back2, _border As Color
        Private _gradient As LinearGradientMode
        Public Event Changed As EventHandler
        Public ReadOnly Property Options As AppearanceOptions
        Public ReadOnly Property TextOptions As TextOptions

        Public Sub New()
            Options = New AppearanceOptions(Me)
            TextOptions = New TextOptions(Me)
        End Sub

        Friend Sub OnChanged()
            RaiseEvent Changed(Me, EventArgs.Empty)
        End Sub

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(value As Font)
                _font = value : Options.UseFont = value IsNot Nothing : OnChanged()
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return _fore
            End Get
            Set(value As Color)
                _fore = value : Options.UseForeColor = Not value.IsEmpty : OnChanged()
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return _back
            End Get
            Set(value As Color)
                _back = value : Options.UseBackColor = Not value.IsEmpty : OnChanged()
            End Set
        End Property
        Public Property BackColor2 As Color
            Get
                Return _back2
            End Get
            Set(value As Color)
                _back2 = value : OnChanged()
            End Set
        End Property
        Public Property BorderColor As Color
            Get
                Return _border
            End Get
            Set(value As Color)
                _border = value : Options.UseBorderColor = Not value.IsEmpty : OnChanged()
            End Set
        End Property
        Public Property GradientMode As LinearGradientMode
            Get
                Return _gradient
            End Get
            Set(value As LinearGradientMode)
                _gradient = value : OnChanged()
            End Set
        End Property

        ' Puts the values in force on a WinForms control.
        Public Sub ApplyTo(c As Control)
            If c Is Nothing Then Return
            If Options.UseFont AndAlso _font IsNot Nothing Then c.Font = _font
            If Options.UseForeColor AndAlso Not _fore.IsEmpty Then c.ForeColor = _fore
            If Options.UseBackColor AndAlso Not _back.IsEmpty Then c.BackColor = _back
        End Sub

        Public Sub FillRectangle(cache As Drawing.GraphicsCache, bounds As Rectangle)
            If _back.IsEmpty Then Return
            If Not _back2.IsEmpty AndAlso bounds.Width > 0 AndAlso bounds.Height > 0 Then
                Using br As New LinearGradientBrush(bounds, _back, _back2, _gradient)
                    cache.Graphics.FillRectangle(br, bounds)
                End Using
            Else
                Using br As New SolidBrush(_back)
                    cache.Graphics.FillRectangle(br, bounds)
                End Using
            End If
        End Sub

        Public Sub DrawString(cache As Drawing.GraphicsCache, text As String, bounds As Rectangle)
            Using br As New SolidBrush(If(_fore.IsEmpty, SystemColors.ControlText, _fore)), sf = TextOptions.ToStringFormat()
                cache.Graphics.DrawString(text, If(_font, Control.DefaultFont), br, bounds, sf)
            End Using
        End Sub
    End Class

    ' How a value is shown as text.
    Public Class FormatInfo
        Public Property FormatType As FormatType
        Public Property FormatString As String = ""
    End Class

    ' An image with its own size, as the image options of menu elements and splash screens keep it.
    Public Class ImageOptions
        Public Property Image As Image
        Public Property SvgImage As Svg.SvgImage
        Public Property SvgImageSize As Size
    End Class

    ' The form of a flyout panel relative to its owner.
    Public Class FlyoutPanelOptions
        Public Property AnchorType As Win.PopupToolWindowAnchor
        Public Property AnimationType As Win.PopupToolWindowAnimation
        Public Property CloseOnOuterClick As Boolean
    End Class
    Public Class FlyoutPanelButtonOptions
        Public Property ShowButtonPanel As Boolean
    End Class

    ' A panel that pops up next to (below) its owner control and hides again.
    Public Class FlyoutPanel
        Inherits Panel
        Public ReadOnly Property Options As New FlyoutPanelOptions()
        Public ReadOnly Property OptionsButtonPanel As New FlyoutPanelButtonOptions()
        Public Property OwnerControl As Control
        Private _host As Form

        ''' <summary>
        ''' AnimationType is not used: the popup appears at once with no slide animation, and no
        ''' button panel is shown even when ShowButtonPanel is set. The panel is moved into its own
        ''' borderless host form the first time it is shown.
        ''' </summary>
        Public Sub ShowPopup()
            If OwnerControl Is Nothing Then Return
            Dim owner = OwnerControl.FindForm()
            ' The popup is as large as the panel, or as its content if that is larger.
            Dim sz = Size
            For Each c As Control In Controls
                sz = New Size(Math.Max(sz.Width, c.Right), Math.Max(sz.Height, c.Bottom))
            Next
            If _host Is Nothing OrElse _host.IsDisposed Then
                _host = New Form With {.FormBorderStyle = FormBorderStyle.None, .ShowInTaskbar = False,
                                       .StartPosition = FormStartPosition.Manual}
                _host.Controls.Add(Me)
                Dock = DockStyle.Fill
                If Options.CloseOnOuterClick Then AddHandler _host.Deactivate, Sub() HidePopup()
            End If
            _host.ClientSize = sz
            ' Below the owner (the one anchor the program uses).
            _host.Location = OwnerControl.PointToScreen(New Point(0, OwnerControl.Height))
            If owner IsNot Nothing Then _host.Show(owner) Else _host.Show()
        End Sub

        Public Sub HidePopup()
            If _host IsNot Nothing AndAlso Not _host.IsDisposed Then _host.Hide()
        End Sub
    End Class

    Public Class FlyoutPanelControl
        Inherits Panel
    End Class
End Namespace

Namespace DevExpress.Utils.Win
    Public Enum PopupToolWindowAnchor
        Bottom
    End Enum
    Public Enum PopupToolWindowAnimation
        Slide
    End Enum
End Namespace

Namespace DevExpress.Utils.Svg
    ' An SVG image kept as its XML text (WinForms cannot draw SVG; controls take it and show no picture for it).
    Public Class SvgImage
        Public ReadOnly Property Xml As String
        Public Sub New(xml As String)
            Me.Xml = xml
        End Sub
        Public Shared Function FromFile(path As String) As SvgImage
            Return New SvgImage(IO.File.ReadAllText(path))
        End Function
    End Class
End Namespace

Namespace DevExpress.Utils.Drawing
    ' Drawing helpers over a Graphics, as custom-draw event arguments hand it out.
    Public Class GraphicsCache
        Public ReadOnly Property Graphics As Graphics
        Public Sub New(g As Graphics)
            Graphics = g
        End Sub
        Public Sub FillEllipse(brush As Brush, r As Rectangle)
            Graphics.FillEllipse(brush, r)
        End Sub
    End Class
End Namespace

Namespace DevExpress.Images
    ' The built-in image gallery: here, SVG files found under the program's folder by the same relative path.
    Public Class ImageResourceCache
        Public Shared ReadOnly Property [Default] As New ImageResourceCache()
        Public Function GetSvgImage(uri As String) As Utils.Svg.SvgImage
            If String.IsNullOrEmpty(uri) Then Return Nothing
            Dim p = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, System.Uri.UnescapeDataString(uri).Replace("/"c, IO.Path.DirectorySeparatorChar))
            Return If(IO.File.Exists(p), Utils.Svg.SvgImage.FromFile(p), Nothing)
        End Function
    End Class
End Namespace

Namespace DevExpress.Data.Internal
    ' Finds a type of an assembly by its full name.
    Public NotInheritable Class SafeTypeResolver
        Public Shared Function GetKnownType(asm As Reflection.Assembly, typeName As String, throwOnError As Boolean, resolver As Object) As Type
            If asm Is Nothing Then Return Type.GetType(typeName, throwOnError)
            Return asm.GetType(typeName, throwOnError)
        End Function
    End Class
End Namespace
