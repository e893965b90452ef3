' Stand-in for the menus and navigation of the DevExpress WinForms library (DevExpress.XtraBars: bar manager, popup
' menu, bar buttons; DevExpress.XtraBars.Navigation: the accordion side menu). Popup menus are WinForms context menus;
' the accordion draws its elements as rows, groups fold open and shut, and a click raises ElementClick.
' Written from the program's calls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars

    Public Class BarManager
        Inherits Component
        Public Property Form As Control
        Public ReadOnly Property Items As New List(Of BarItem)()
    End Class

    Public Class ItemClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As BarItem
        Public ReadOnly Property Link As BarItemLink
        Public Sub New(item As BarItem, link As BarItemLink)
            Me.Item = item : Me.Link = link
        End Sub
    End Class
    Public Delegate Sub ItemClickEventHandler(sender As Object, e As ItemClickEventArgs)

    Public Class BarItem
        Inherits Component
        Public Property Caption As String = ""
        Public Property Tag As Object
        Public Event ItemClick As ItemClickEventHandler
        Friend Sub PerformClick(link As BarItemLink)
            RaiseEvent ItemClick(Me, New ItemClickEventArgs(Me, link))
        End Sub
    End Class

    Public Class BarButtonItem
        Inherits BarItem
        Public Sub New(manager As BarManager, caption As String)
            Me.Caption = caption
            If manager IsNot Nothing Then manager.Items.Add(Me)
        End Sub
    End Class

    Public Class BarItemLink
        Public ReadOnly Property Item As BarItem
        Friend Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

    ' A context menu of bar items.
    Public Class PopupMenu
        Inherits Component
        Private ReadOnly _links As New List(Of BarItemLink)()
        Private ReadOnly _manager As BarManager
        Public Sub New(manager As BarManager)
            _manager = manager
        End Sub
        Public Function AddItem(item As BarItem) As BarItemLink
            Dim l As New BarItemLink(item)
            _links.Add(l)
            Return l
        End Function
        ''' <summary>
        ''' Each call builds a new WinForms context menu from the captions of the links added so
        ''' far, then disposes it once it closes. Unlike the DevExpress popup, it shows no item
        ''' images, enabled states or skin.
        ''' </summary>
        Public Sub ShowPopup(screenPoint As Point)
            Dim menu As New ContextMenuStrip()
            For Each l In _links
                Dim link = l
                Dim mi As New ToolStripMenuItem(l.Item.Caption)
                AddHandler mi.Click, Sub() link.Item.PerformClick(link)
                menu.Items.Add(mi)
            Next
            AddHandler menu.Closed, Sub() menu.BeginInvoke(New MethodInvoker(AddressOf menu.Dispose))
            Dim owner = If(_manager Is Nothing, Nothing, _manager.Form)
            If owner IsNot Nothing Then menu.Show(owner, owner.PointToClient(screenPoint)) Else menu.Show(screenPoint)
        End Sub
    End Class
End Namespace

Namespace DevExpress.XtraBars.Navigation

    Public Enum ElementStyle
        Group
        Item
    End Enum
    Public Enum AccordionControlViewType
        Standard
        HamburgerMenu
    End Enum
    Public Enum AccordionControlState
        Normal
        Minimized
    End Enum
    Public Enum ScrollBarMode
        [Default]
        Touch
    End Enum

    Public Class AccordionControlElementAppearances
        Public ReadOnly Property Normal As New AppearanceObject()
        Public ReadOnly Property Hovered As New AppearanceObject()
    End Class

    Public Class ElementClickEventArgs
        Inherits EventArgs
        Public ReadOnly Property Element As AccordionControlElement
        Public Property Handled As Boolean
        Public Sub New(element As AccordionControlElement)
            Me.Element = element
        End Sub
    End Class
    Public Delegate Sub ElementClickEventHandler(sender As Object, e As ElementClickEventArgs)

    Public Class AccordionControlElementCollection
        Inherits Collection(Of AccordionControlElement)
        Private ReadOnly _parent As AccordionControlElement
        Private ReadOnly _control As AccordionControl
        Friend Sub New(parent As AccordionControlElement, control As AccordionControl)
            _parent = parent : _control = control
        End Sub
        Private Sub Changed()
            Dim c = If(_control, If(_parent Is Nothing, Nothing, _parent.AccordionControl))
            If c IsNot Nothing Then c.RefreshElements()
        End Sub
        Public Sub AddRange(items As AccordionControlElement())
            For Each it In items
                Add(it)
            Next
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As AccordionControlElement)
            MyBase.InsertItem(index, item)
            item.OwnerElement = _parent : item.Root = _control
            Changed()
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As AccordionControlElement)
            MyBase.SetItem(index, item)
            item.OwnerElement = _parent : item.Root = _control
            Changed()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            MyBase.RemoveItem(index) : Changed()
        End Sub
        Protected Overrides Sub ClearItems()
            MyBase.ClearItems() : Changed()
        End Sub
    End Class

    Public Class AccordionControlElement
        Inherits Component
        Private _text As String = ""
        Private _style As ElementStyle = ElementStyle.Group
        Private _expanded, _visible As Boolean
        Friend Root As AccordionControl
        Public ReadOnly Property Elements As AccordionControlElementCollection
        Public ReadOnly Property Appearance As New AccordionControlElementAppearances()
        ''' <summary>
        ''' This accordion never draws images set here, whereas DevExpress paints them beside the
        ''' element's text.
        ''' </summary>
        Public ReadOnly Property ImageOptions As New ImageOptions()
        Friend OwnerElement As AccordionControlElement
        Public Property Hint As String = ""
        Public Property Tag As Object

        Public Sub New()
            _visible = True
            Elements = New AccordionControlElementCollection(Me, Nothing)
        End Sub

        Friend ReadOnly Property AccordionControl As AccordionControl
            Get
                If Root IsNot Nothing Then Return Root
                Return If(OwnerElement Is Nothing, Nothing, OwnerElement.AccordionControl)
            End Get
        End Property
        Private Sub Changed()
            If AccordionControl IsNot Nothing Then AccordionControl.RefreshElements()
        End Sub
        Public Property Text As String
            Get
                Return _text
            End Get
            Set(value As String)
                _text = value : Changed()
            End Set
        End Property
        Public Property Style As ElementStyle
            Get
                Return _style
            End Get
            Set(value As ElementStyle)
                _style = value : Changed()
            End Set
        End Property
        Public Property Expanded As Boolean
            Get
                Return _expanded
            End Get
            Set(value As Boolean)
                _expanded = value : Changed()
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(value As Boolean)
                _visible = value : Changed()
            End Set
        End Property
    End Class

    Public Class AccordionOptionsMinimizing
        Private ReadOnly _owner As AccordionControl
        Private _state As AccordionControlState
        Friend Sub New(owner As AccordionControl)
            _owner = owner
        End Sub
        Public Property AllowMinimizing As Boolean = True
        Public Property MinimizedWidth As Integer = 56
        Public Property NormalWidth As Integer = 260
        Public Property State As AccordionControlState
            Get
                Return _state
            End Get
            Set(value As AccordionControlState)
                ' Changing the state here only rebuilds and repaints the rows. The control keeps
                ' its width, and nothing reads MinimizedWidth or NormalWidth, whereas the
                ' DevExpress accordion narrows itself when minimized.
                _state = value : _owner.RefreshElements()
            End Set
        End Property
    End Class

    ' Side menu: a header row (the hamburger button, which folds the menu when allowed), then the visible elements,
    ' children under their group while it is expanded.
    Public Class AccordionControl
        Inherits Panel
        Implements ISupportInitialize
        Private Const HeaderHeight As Integer = 40, GroupHeight As Integer = 38, ItemHeight As Integer = 34
        Private ReadOnly _rows As New List(Of Tuple(Of AccordionControlElement, Rectangle, Integer))()
        Private ReadOnly _tips As New ToolTip()
        Private _hot As AccordionControlElement
        Private _updating As Integer
        Public ReadOnly Property Elements As AccordionControlElementCollection
        Public ReadOnly Property OptionsMinimizing As AccordionOptionsMinimizing
        Public Property ViewType As AccordionControlViewType
        ''' <summary>
        ''' This value is only stored. The panel keeps its standard WinForms scroll bars whatever
        ''' the mode, while DevExpress draws thin touch-style bars for Touch.
        ''' </summary>
        Public Property ScrollBarMode As ScrollBarMode
        Public Event ElementClick As ElementClickEventHandler

        Public Sub New()
            Elements = New AccordionControlElementCollection(Nothing, Me)
            OptionsMinimizing = New AccordionOptionsMinimizing(Me)
            DoubleBuffered = True
            AutoScroll = True
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            _updating += 1
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            If _updating > 0 Then _updating -= 1
            RefreshElements()
        End Sub
        Public Sub BeginUpdate()
            BeginInit()
        End Sub
        Public Sub EndUpdate()
            EndInit()
        End Sub

        Private _bold As Font
        Private ReadOnly Property BoldFont As Font
            Get
                If _bold Is Nothing OrElse _bold.FontFamily.Name <> Font.FontFamily.Name OrElse _bold.Size <> Font.Size Then _bold = New Font(Font, FontStyle.Bold)
                Return _bold
            End Get
        End Property
        Private ReadOnly Property Minimized As Boolean
            Get
                Return OptionsMinimizing.State = AccordionControlState.Minimized
            End Get
        End Property
        Private ReadOnly Property HasHeader As Boolean
            Get
                Return ViewType = AccordionControlViewType.HamburgerMenu
            End Get
        End Property

        Friend Sub RefreshElements()
            If _updating > 0 Then Return
            _rows.Clear()
            Dim y = If(HasHeader, HeaderHeight, 0)
            AddRows(Elements, 0, y)
            AutoScrollMinSize = New Size(0, y)
            Invalidate()
        End Sub

        Private Sub AddRows(list As AccordionControlElementCollection, level As Integer, ByRef y As Integer)
            For Each el In list
                If Not el.Visible Then Continue For
                Dim h = If(el.Style = ElementStyle.Group, GroupHeight, ItemHeight)
                _rows.Add(Tuple.Create(el, New Rectangle(0, y, 0, h), level))
                y += h
                ' When folded, only the top level shows.
                If el.Style = ElementStyle.Group AndAlso el.Expanded AndAlso Not Minimized Then AddRows(el.Elements, level + 1, y)
            Next
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            Dim w = ClientSize.Width
            g.TranslateTransform(0, AutoScrollPosition.Y)
            If HasHeader Then
                Using pen As New Pen(ForeColor, 2)
                    For i = 0 To 2
                        g.DrawLine(pen, 18, 13 + i * 7, 36, 13 + i * 7)
                    Next
                End Using
            End If
            For Each row In _rows
                Dim el = row.Item1, r = New Rectangle(0, row.Item2.Y, w, row.Item2.Height)
                Dim a = el.Appearance.Normal
                If el Is _hot Then
                    Using br As New SolidBrush(If(el.Appearance.Hovered.Options.UseBackColor, el.Appearance.Hovered.BackColor, Color.FromArgb(40, SystemColors.Highlight)))
                        g.FillRectangle(br, r)
                    End Using
                ElseIf a.Options.UseBackColor Then
                    Using br As New SolidBrush(a.BackColor)
                        g.FillRectangle(br, r)
                    End Using
                End If
                Dim font = If(a.Options.UseFont AndAlso a.Font IsNot Nothing, a.Font,
                              If(el.Style = ElementStyle.Group, BoldFont, Me.Font))
                Dim fore = If(a.Options.UseForeColor, a.ForeColor, ForeColor)
                Dim text = el.Text
                ' When minimized, each row shows the first letter of its trimmed text, so "
                ' Orders" shows as "O"; DevExpress shows the element's image there instead.
                If Minimized Then text = If(text.Trim().Length > 0, text.Trim().Substring(0, 1), "")
                Dim tr = New Rectangle(12 + row.Item3 * 8, r.Y, Math.Max(0, w - 40 - row.Item3 * 8), r.Height)
                TextRenderer.DrawText(g, text, font, tr, fore, TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                If el.Style = ElementStyle.Group AndAlso el.Elements.Count > 0 AndAlso Not Minimized Then
                    TextRenderer.DrawText(g, If(el.Expanded, "▴", "▾"), Me.Font, New Rectangle(w - 28, r.Y, 20, r.Height), fore, TextFormatFlags.VerticalCenter)
                End If
            Next
            g.ResetTransform()
        End Sub

        Private Function HitRow(p As Point) As AccordionControlElement
            Dim y = p.Y - AutoScrollPosition.Y
            For Each row In _rows
                If y >= row.Item2.Y AndAlso y < row.Item2.Bottom Then Return row.Item1
            Next
            Return Nothing
        End Function

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim el = HitRow(e.Location)
            If el IsNot _hot Then
                _hot = el
                _tips.SetToolTip(Me, If(el Is Nothing, "", el.Hint))
                Cursor = If(el Is Nothing, Cursors.Default, Cursors.Hand)
                Invalidate()
            End If
        End Sub
        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            If _hot IsNot Nothing Then _hot = Nothing : Invalidate()
        End Sub

        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If e.Button <> MouseButtons.Left Then Return
            If HasHeader AndAlso e.Y - AutoScrollPosition.Y < HeaderHeight Then
                If OptionsMinimizing.AllowMinimizing Then
                    OptionsMinimizing.State = If(Minimized, AccordionControlState.Normal, AccordionControlState.Minimized)
                End If
                Return
            End If
            Dim el = HitRow(e.Location)
            If el Is Nothing Then Return
            Dim args As New ElementClickEventArgs(el)
            RaiseEvent ElementClick(Me, args)
            If args.Handled Then Return
            If el.Style = ElementStyle.Group Then
                ' A click on a group of the folded menu opens the menu first.
                If Minimized Then
                    OptionsMinimizing.State = AccordionControlState.Normal : el.Expanded = True
                Else
                    el.Expanded = Not el.Expanded
                End If
            End If
        End Sub
    End Class
End Namespace
