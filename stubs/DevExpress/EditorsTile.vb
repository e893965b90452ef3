' Stand-in for the tile control of the DevExpress WinForms library (TileControl, TileGroup, TileItem, TileItemElement).
' The tiles are drawn as coloured blocks, groups side by side, and a click on a tile raises ItemClick / RightItemClick.
' Written from the program's calls.
Imports System.Collections.ObjectModel
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraEditors

    ''' <summary>
    ''' Tiles are placed into a table of rectangles by TileControl.LayoutTiles whenever an item,
    ''' group or size setting changes, unless a BeginUpdate or BeginInit is still open. They are
    ''' then painted as filled blocks with their elements, and the mouse handlers hit-test that same
    ''' table to highlight the hovered tile and raise ItemClick or RightItemClick. Items and groups
    ''' keep a reference back to their owner, which is how every change reaches the control's
    ''' RefreshTiles.
    ''' </summary>
    Public Enum TileItemSize
        Small
        Medium
        Wide
        Large
    End Enum
    Public Enum TileItemContentAlignment
        [Default]
        MiddleCenter
    End Enum
    Public Enum TileControlImageToTextAlignment
        None
        Left
    End Enum

    Public Class TileItemEventArgs
        Inherits EventArgs
        Public ReadOnly Property Item As TileItem
        Public Sub New(item As TileItem)
            Me.Item = item
        End Sub
    End Class
    Public Delegate Sub TileItemClickEventHandler(sender As Object, e As TileItemEventArgs)

    Public Class TileItemAppearances
        Public ReadOnly Property Normal As New AppearanceObject()
        Public ReadOnly Property Hovered As New AppearanceObject()
    End Class

    Public Class TileItemElement
        Public Property Text As String = ""
        Public Property TextAlignment As TileItemContentAlignment
        Public Property Image As Image
        Public Property ImageAlignment As TileItemContentAlignment
        Public Property ImageSize As Size
        Public Property ImageToTextAlignment As TileControlImageToTextAlignment
    End Class

    Public Class TileItemElementCollection
        Inherits Collection(Of TileItemElement)
    End Class

    Public Class TileItem
        Inherits Component
        Private _size As TileItemSize = TileItemSize.Medium
        Private _visible As Boolean = True
        Friend Group As TileGroup
        Public ReadOnly Property Elements As New TileItemElementCollection()
        Public ReadOnly Property AppearanceItem As New TileItemAppearances()
        Public Property Name As String = ""
        Public Property Tag As Object
        Public Property ItemSize As TileItemSize
            Get
                Return _size
            End Get
            Set(value As TileItemSize)
                _size = value : Changed()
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
        Friend ReadOnly Property Control As TileControl
            Get
                Return If(Group Is Nothing, Nothing, Group.Control)
            End Get
        End Property
        Private Sub Changed()
            If Control IsNot Nothing Then Control.RefreshTiles()
        End Sub
    End Class

    Public Class TileItemCollection
        Inherits Collection(Of TileItem)
        Private ReadOnly _group As TileGroup
        Friend Sub New(group As TileGroup)
            _group = group
        End Sub
        Private Sub Changed()
            If _group.Control IsNot Nothing Then _group.Control.RefreshTiles()
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As TileItem)
            ' A tile sits in one group at a time.
            If item.Group IsNot Nothing AndAlso item.Group IsNot _group Then item.Group.Items.Remove(item)
            MyBase.InsertItem(index, item) : item.Group = _group : Changed()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            If Me(index).Group Is _group Then Me(index).Group = Nothing
            MyBase.RemoveItem(index) : Changed()
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As TileItem)
            MyBase.SetItem(index, item) : item.Group = _group : Changed()
        End Sub
        Protected Overrides Sub ClearItems()
            For Each it In Me
                If it.Group Is _group Then it.Group = Nothing
            Next
            MyBase.ClearItems() : Changed()
        End Sub
    End Class

    Public Class TileGroup
        Inherits Component
        Friend Control As TileControl
        Public ReadOnly Property Items As TileItemCollection
        Public Property Name As String = ""
        Public Sub New()
            Items = New TileItemCollection(Me)
        End Sub
    End Class

    Public Class TileGroupCollection
        Inherits Collection(Of TileGroup)
        Private ReadOnly _owner As TileControl
        Friend Sub New(owner As TileControl)
            _owner = owner
        End Sub
        Protected Overrides Sub InsertItem(index As Integer, item As TileGroup)
            MyBase.InsertItem(index, item) : item.Control = _owner : _owner.RefreshTiles()
        End Sub
        Protected Overrides Sub RemoveItem(index As Integer)
            Me(index).Control = Nothing
            MyBase.RemoveItem(index) : _owner.RefreshTiles()
        End Sub
        Protected Overrides Sub SetItem(index As Integer, item As TileGroup)
            MyBase.SetItem(index, item) : item.Control = _owner : _owner.RefreshTiles()
        End Sub
        Protected Overrides Sub ClearItems()
            For Each g In Me
                g.Control = Nothing
            Next
            MyBase.ClearItems() : _owner.RefreshTiles()
        End Sub
    End Class

    ' Groups of tiles side by side (four medium tiles wide), each group filled row by row.
    Public Class TileControl
        Inherits Panel
        Implements ISupportInitialize
        Private _updating As Integer
        Private ReadOnly _bounds As New Dictionary(Of TileItem, Rectangle)
        Private _hot As TileItem
        Private _itemSize As Integer = 120, _indentItems As Integer = 12, _indentGroups As Integer = 56
        Public ReadOnly Property Groups As TileGroupCollection
        ''' <summary>
        ''' AllowDrag and AllowDragTilesBetweenGroups are only stored in this stub, and no mouse
        ''' code here ever moves a tile; in DevExpress these properties let the user drag tiles to
        ''' reorder them.
        ''' </summary>
        Public Property AllowDrag As Boolean
        Public Property AllowDragTilesBetweenGroups As Boolean
        Public Event ItemClick As TileItemClickEventHandler
        Public Event RightItemClick As TileItemClickEventHandler

        Public Sub New()
            Groups = New TileGroupCollection(Me)
            DoubleBuffered = True
            AutoScroll = True
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        Public Property ItemSize As Integer
            Get
                Return _itemSize
            End Get
            Set(value As Integer)
                _itemSize = value : RefreshTiles()
            End Set
        End Property
        Public Property IndentBetweenItems As Integer
            Get
                Return _indentItems
            End Get
            Set(value As Integer)
                _indentItems = value : RefreshTiles()
            End Set
        End Property
        Public Property IndentBetweenGroups As Integer
            Get
                Return _indentGroups
            End Get
            Set(value As Integer)
                _indentGroups = value : RefreshTiles()
            End Set
        End Property

        Public Sub BeginUpdate()
            _updating += 1
        End Sub
        Public Sub EndUpdate()
            If _updating > 0 Then _updating -= 1
            RefreshTiles()
        End Sub
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
            BeginUpdate()
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
            EndUpdate()
        End Sub

        Friend Sub RefreshTiles()
            If _updating > 0 Then Return
            LayoutTiles()
            Invalidate()
        End Sub

        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e)
            RefreshTiles()
        End Sub

        Private Function TileSize(it As TileItem) As Size
            Dim u = _itemSize, g = _indentItems
            Select Case it.ItemSize
                Case TileItemSize.Small : Return New Size((u - g) \ 2, (u - g) \ 2)
                Case TileItemSize.Wide : Return New Size(2 * u + g, u)
                Case TileItemSize.Large : Return New Size(2 * u + g, 2 * u + g)
                Case Else : Return New Size(u, u)
            End Select
        End Function

        Private Sub LayoutTiles()
            _bounds.Clear()
            Dim groupWidth = 4 * _itemSize + 3 * _indentItems
            Dim gx = Padding.Left, gy = Padding.Top, bandBottom = gy, maxRight = 0
            For Each grp In Groups
                ' Here a group that would pass the client width wraps to a new band below, so the
                ' control scrolls vertically; the DevExpress TileControl, in its default
                ' horizontal orientation, keeps groups in one row and scrolls sideways.
                If gx > Padding.Left AndAlso gx + groupWidth > ClientSize.Width - Padding.Right Then
                    gx = Padding.Left : gy = bandBottom + _indentGroups
                End If
                Dim x = 0, y = 0, rowH = 0, bottom = 0
                For Each it In grp.Items
                    If Not it.Visible Then Continue For
                    Dim sz = TileSize(it)
                    If x > 0 AndAlso x + sz.Width > groupWidth Then x = 0 : y += rowH + _indentItems : rowH = 0
                    _bounds(it) = New Rectangle(gx + x, gy + y, sz.Width, sz.Height)
                    x += sz.Width + _indentItems
                    rowH = Math.Max(rowH, sz.Height)
                    bottom = y + rowH
                Next
                bandBottom = Math.Max(bandBottom, gy + bottom)
                maxRight = Math.Max(maxRight, gx + groupWidth)
                gx += groupWidth + _indentGroups
            Next
            AutoScrollMinSize = New Size(maxRight + Padding.Right, bandBottom + Padding.Bottom)
        End Sub

        Private Function HitTile(p As Point) As TileItem
            p.Offset(-AutoScrollPosition.X, -AutoScrollPosition.Y)
            For Each kv In _bounds
                If kv.Value.Contains(p) Then Return kv.Key
            Next
            Return Nothing
        End Function

        Private Shared Function ToContent(a As TileItemContentAlignment, fallback As ContentAlignment) As ContentAlignment
            Return If(a = TileItemContentAlignment.MiddleCenter, ContentAlignment.MiddleCenter, fallback)
        End Function

        Private Shared Function Place(area As Rectangle, sz As Size, a As ContentAlignment) As Rectangle
            Dim n = CInt(a), row = 0
            While n >= 16 : n >>= 4 : row += 1 : End While
            Dim col = If(n = 1, 0, If(n = 2, 1, 2))
            Dim x = area.X + col * (area.Width - sz.Width) \ 2
            Dim y = area.Y + row * (area.Height - sz.Height) \ 2
            Return New Rectangle(x, y, sz.Width, sz.Height)
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim g = e.Graphics
            g.TranslateTransform(AutoScrollPosition.X, AutoScrollPosition.Y)
            For Each kv In _bounds
                Dim it = kv.Key, r = kv.Value
                Dim n = it.AppearanceItem.Normal, h = it.AppearanceItem.Hovered
                Dim back = If(n.Options.UseBackColor, n.BackColor, Color.SteelBlue)
                Dim border = If(n.Options.UseBorderColor, n.BorderColor, back)
                If it Is _hot Then
                    If h.Options.UseBackColor Then back = h.BackColor Else back = ControlPaint.Light(back, 0.2F)
                    If h.Options.UseBorderColor Then border = h.BorderColor
                End If
                Using br As New SolidBrush(back), pen As New Pen(border, 2)
                    g.FillRectangle(br, r)
                    g.DrawRectangle(pen, r.X + 1, r.Y + 1, r.Width - 2, r.Height - 2)
                End Using
                Dim font = If(n.Options.UseFont AndAlso n.Font IsNot Nothing, n.Font, Me.Font)
                Dim fore = If(n.Options.UseForeColor, n.ForeColor, Color.White)
                Dim area = Rectangle.Inflate(r, -8, -6)
                For Each el In it.Elements
                    Dim imgSz = If(el.Image Is Nothing, Size.Empty, If(el.ImageSize.IsEmpty, el.Image.Size, el.ImageSize))
                    Dim txtSz = If(String.IsNullOrEmpty(el.Text), Size.Empty, TextRenderer.MeasureText(g, el.Text, font))
                    Dim textAlign = ToContent(el.TextAlignment, ContentAlignment.BottomLeft)
                    If el.Image IsNot Nothing AndAlso Not txtSz.IsEmpty AndAlso el.ImageToTextAlignment = TileControlImageToTextAlignment.Left Then
                        ' Picture and text as one block, the picture left of the text.
                        Dim gap = 6
                        Dim b = Place(area, New Size(imgSz.Width + gap + txtSz.Width, Math.Max(imgSz.Height, txtSz.Height)), textAlign)
                        Dim imgR As New Rectangle(b.X, b.Y + (b.Height - imgSz.Height) \ 2, imgSz.Width, imgSz.Height)
                        g.DrawImage(el.Image, imgR)
                        TextRenderer.DrawText(g, el.Text, font, New Rectangle(imgR.Right + gap, b.Y + (b.Height - txtSz.Height) \ 2, txtSz.Width, txtSz.Height), fore, TextFormatFlags.NoPadding)
                    Else
                        If el.Image IsNot Nothing Then g.DrawImage(el.Image, Place(area, imgSz, ToContent(el.ImageAlignment, ContentAlignment.MiddleCenter)))
                        If Not txtSz.IsEmpty Then TextRenderer.DrawText(g, el.Text, font, Place(area, New Size(Math.Min(txtSz.Width, area.Width), txtSz.Height), textAlign), fore, TextFormatFlags.EndEllipsis)
                    End If
                Next
            Next
            g.ResetTransform()
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim it = HitTile(e.Location)
            If it IsNot _hot Then _hot = it : Cursor = If(it Is Nothing, Cursors.Default, Cursors.Hand) : Invalidate()
        End Sub
        Protected Overrides Sub OnMouseLeave(e As EventArgs)
            MyBase.OnMouseLeave(e)
            If _hot IsNot Nothing Then _hot = Nothing : Invalidate()
        End Sub
        Protected Overrides Sub OnMouseClick(e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim it = HitTile(e.Location)
            If it Is Nothing Then Return
            If e.Button = MouseButtons.Left Then
                RaiseEvent ItemClick(Me, New TileItemEventArgs(it))
            ElseIf e.Button = MouseButtons.Right Then
                RaiseEvent RightItemClick(Me, New TileItemEventArgs(it))
            End If
        End Sub
    End Class
End Namespace
