' Stand-in for the DevExpress XtraRichEdit control and its Document API: text and formatting live in a
' RichTextBox; each picture is a U+FFFC mark in the text plus an entry in the document's picture list.
Imports System.IO

Namespace DevExpress.XtraRichEdit
    Public Enum RichEditViewType
        Simple
    End Enum
    Public Enum DocumentLayoutUnit
        Pixel
    End Enum
    Public Enum RichEditRulerVisibility
        Hidden
    End Enum
    Public Enum RichEditScrollbarVisibility
        Auto
        Hidden
    End Enum
    Public Enum DocumentFormat
        Rtf
    End Enum

    Public Class RichEditControl
        Inherits RichTextBox

        ''' <summary>
        ''' ActiveViewType and LayoutUnit are only stored and change nothing in this stub, while in
        ''' the library they switch the view and the unit used for layout.
        ''' </summary>
        Public Property ActiveViewType As RichEditViewType
        Public Property LayoutUnit As DocumentLayoutUnit
        Public ReadOnly Property Options As RichEditControlOptions
        Public ReadOnly Property Document As API.Native.Document

        Public Sub New()
            Options = New RichEditControlOptions(Me)
            Document = New API.Native.Document(Me)
        End Sub

        ''' <summary>
        ''' The format argument is ignored and the whole stream is read as UTF-8 text that must be
        ''' RTF, whereas the library's LoadDocument reads the stream in the format it is given.
        ''' </summary>
        Public Sub LoadDocument(stream As Stream, format As DocumentFormat)
            Using r As New StreamReader(stream, System.Text.Encoding.UTF8)
                Rtf = r.ReadToEnd()
            End Using
            Document.Images.Sync()
        End Sub

        ''' <summary>
        ''' The format argument is ignored and the control's RTF is always written as UTF-8 bytes,
        ''' whereas the library saves in the format it is given.
        ''' </summary>
        Public Sub SaveDocument(stream As Stream, format As DocumentFormat)
            Dim b = System.Text.Encoding.UTF8.GetBytes(Rtf)
            stream.Write(b, 0, b.Length)
        End Sub

        Friend Sub ApplyScrollbars()
            Dim v = Options.VerticalScrollbar.Visibility = RichEditScrollbarVisibility.Auto
            Dim h = Options.HorizontalScrollbar.Visibility = RichEditScrollbarVisibility.Auto
            ScrollBars = If(v AndAlso h, RichTextBoxScrollBars.Both, If(v, RichTextBoxScrollBars.Vertical, If(h, RichTextBoxScrollBars.Horizontal, RichTextBoxScrollBars.None)))
        End Sub
    End Class

    Public Class RichEditControlOptions
        Public ReadOnly Property HorizontalRuler As New HorizontalRulerOptions()
        Public ReadOnly Property VerticalRuler As New VerticalRulerOptions()
        Public ReadOnly Property HorizontalScrollbar As HorizontalScrollbarOptions
        Public ReadOnly Property VerticalScrollbar As VerticalScrollbarOptions
        Friend Sub New(owner As RichEditControl)
            HorizontalScrollbar = New HorizontalScrollbarOptions(owner)
            VerticalScrollbar = New VerticalScrollbarOptions(owner)
        End Sub
    End Class

    Public Class HorizontalRulerOptions
        Public Property Visibility As RichEditRulerVisibility
    End Class
    Public Class VerticalRulerOptions
        Public Property Visibility As RichEditRulerVisibility
    End Class

    Public Class HorizontalScrollbarOptions
        Private ReadOnly _owner As RichEditControl
        Private _v As RichEditScrollbarVisibility
        Friend Sub New(owner As RichEditControl)
            _owner = owner
        End Sub
        Public Property Visibility As RichEditScrollbarVisibility
            Get
                Return _v
            End Get
            Set(value As RichEditScrollbarVisibility)
                _v = value : _owner.ApplyScrollbars()
            End Set
        End Property
    End Class

    Public Class VerticalScrollbarOptions
        Private ReadOnly _owner As RichEditControl
        Private _v As RichEditScrollbarVisibility
        Friend Sub New(owner As RichEditControl)
            _owner = owner
        End Sub
        Public Property Visibility As RichEditScrollbarVisibility
            Get
                Return _v
            End Get
            Set(value As RichEditScrollbarVisibility)
                _v = value : _owner.ApplyScrollbars()
            End Set
        End Property
    End Class
End Namespace

Namespace DevExpress.XtraRichEdit.API.Native
    Public Enum UnderlineType
        None
        [Single]
    End Enum

    Public Class DocumentPosition
        Private ReadOnly _pos As Integer
        Friend Sub New(pos As Integer)
            _pos = pos
        End Sub
        Public Function ToInt() As Integer
            Return _pos
        End Function
    End Class

    Public Class DocumentRange
        Public ReadOnly Property Start As DocumentPosition
        Public ReadOnly Property [End] As DocumentPosition
        Friend Sub New(start As Integer, length As Integer)
            Me.Start = New DocumentPosition(start)
            Me.End = New DocumentPosition(start + length)
        End Sub
        Friend ReadOnly Property Length As Integer
            Get
                Return [End].ToInt() - Start.ToInt()
            End Get
        End Property
    End Class

    ' The text of a RichEditControl, read and changed through ranges of character positions.
    Public Class SubDocument
        Friend Const PictureMark As Char = ChrW(&HFFFC)
        Friend ReadOnly Box As RichEditControl
        Public ReadOnly Property Images As DocumentImageCollection

        Friend Sub New(box As RichEditControl)
            Me.Box = box
            Images = New DocumentImageCollection(Me)
        End Sub

        Public ReadOnly Property Range As DocumentRange
            Get
                Return New DocumentRange(0, Box.Text.Length)
            End Get
        End Property

        Public Function CreateRange(start As Integer, length As Integer) As DocumentRange
            Return New DocumentRange(start, length)
        End Function

        Public Function GetText(range As DocumentRange) As String
            Dim t = Box.Text
            Dim s = Math.Max(0, Math.Min(range.Start.ToInt(), t.Length))
            Return t.Substring(s, Math.Max(0, Math.Min(range.Length, t.Length - s)))
        End Function

        ' New text takes the document's default font and colour, not the look of the text before it.
        Public Function AppendText(text As String) As DocumentRange
            Return Insert(If(text, "").Replace(vbCrLf, vbLf), True)
        End Function

        Friend Function Insert(text As String, plain As Boolean) As DocumentRange
            Dim keepStart = Box.SelectionStart, keepLength = Box.SelectionLength
            Dim start = Box.Text.Length
            Box.Select(start, 0)
            Box.SelectedText = text
            Dim r = New DocumentRange(start, Box.Text.Length - start)
            If plain AndAlso r.Length > 0 Then
                Box.Select(start, r.Length)
                Box.SelectionFont = Box.Font
                Box.SelectionColor = Box.ForeColor
            End If
            Box.Select(keepStart, keepLength)
            Return r
        End Function

        ''' <summary>
        ''' The format argument is ignored and the stream is read as UTF-8 RTF, whereas the library
        ''' appends content in the format it is given.
        ''' </summary>
        Public Sub AppendDocumentContent(stream As Stream, format As DocumentFormat)
            Dim rtf As String
            Using r As New StreamReader(stream, System.Text.Encoding.UTF8)
                rtf = r.ReadToEnd()
            End Using
            Dim keepStart = Box.SelectionStart, keepLength = Box.SelectionLength
            Box.Select(Box.Text.Length, 0)
            Box.SelectedRtf = rtf
            Box.Select(keepStart, keepLength)
        End Sub

        Public Function BeginUpdateCharacters(range As DocumentRange) As CharacterProperties
            Return New CharacterProperties(Box, range)
        End Function

        ''' <summary>
        ''' Empty body, so leaving out this call loses nothing here, whereas the library applies the
        ''' changes made since BeginUpdateCharacters only when this call is made.
        ''' </summary>
        Public Sub EndUpdateCharacters(properties As CharacterProperties)
        End Sub
    End Class

    Public Class Document
        Inherits SubDocument
        Public ReadOnly Property DefaultCharacterProperties As CharacterProperties

        Friend Sub New(box As RichEditControl)
            MyBase.New(box)
            DefaultCharacterProperties = New CharacterProperties(box, Nothing)
        End Sub

        Public ReadOnly Property Selection As DocumentRange
            Get
                Return New DocumentRange(Box.SelectionStart, Box.SelectionLength)
            End Get
        End Property

        Public Property Text As String
            Get
                Return Box.Text
            End Get
            Set(value As String)
                Box.Text = If(value, "").Replace(vbCrLf, vbLf)
                Images.Sync()
            End Set
        End Property
    End Class

    ' Character formatting of one range, or of the whole control (the document defaults) when the range
    ' is Nothing. Each change is applied at once; the caller's selection is kept.
    Public Class CharacterProperties
        Private ReadOnly _box As RichEditControl
        Private ReadOnly _range As DocumentRange

        Friend Sub New(box As RichEditControl, range As DocumentRange)
            _box = box : _range = range
        End Sub

        Private Function CurrentFont() As Font
            If _range Is Nothing Then Return _box.Font
            Dim keepStart = _box.SelectionStart, keepLength = _box.SelectionLength
            _box.Select(_range.Start.ToInt(), _range.Length)
            Dim f = If(_box.SelectionFont, _box.Font)
            _box.Select(keepStart, keepLength)
            Return f
        End Function

        Private Sub Apply(font As Font, color As Color)
            If _range Is Nothing Then
                If font IsNot Nothing Then _box.Font = font
                If Not color.IsEmpty Then _box.ForeColor = color
                Return
            End If
            Dim keepStart = _box.SelectionStart, keepLength = _box.SelectionLength
            _box.Select(_range.Start.ToInt(), _range.Length)
            If font IsNot Nothing Then _box.SelectionFont = font
            If Not color.IsEmpty Then _box.SelectionColor = color
            _box.Select(keepStart, keepLength)
        End Sub

        Private Sub SetStyle(style As FontStyle, value As Boolean)
            Dim f = CurrentFont()
            Apply(New Font(f, If(value, f.Style Or style, f.Style And Not style)), Color.Empty)
        End Sub

        Public Property FontName As String
            Get
                Return CurrentFont().FontFamily.Name
            End Get
            Set(value As String)
                Dim f = CurrentFont()
                Apply(New Font(value, f.Size, f.Style), Color.Empty)
            End Set
        End Property

        Public Property FontSize As Single
            Get
                Return CurrentFont().Size
            End Get
            Set(value As Single)
                Dim f = CurrentFont()
                Apply(New Font(f.FontFamily, value, f.Style), Color.Empty)
            End Set
        End Property

        Public Property Bold As Boolean
            Get
                Return CurrentFont().Bold
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Bold, value)
            End Set
        End Property

        Public Property Italic As Boolean
            Get
                Return CurrentFont().Italic
            End Get
            Set(value As Boolean)
                SetStyle(FontStyle.Italic, value)
            End Set
        End Property

        Public Property Underline As UnderlineType
            Get
                Return If(CurrentFont().Underline, UnderlineType.Single, UnderlineType.None)
            End Get
            Set(value As UnderlineType)
                SetStyle(FontStyle.Underline, value = UnderlineType.Single)
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                If _range Is Nothing Then Return _box.ForeColor
                Dim keepStart = _box.SelectionStart, keepLength = _box.SelectionLength
                _box.Select(_range.Start.ToInt(), _range.Length)
                Dim c = _box.SelectionColor
                _box.Select(keepStart, keepLength)
                Return c
            End Get
            Set(value As Color)
                Apply(Nothing, value)
            End Set
        End Property
    End Class

    ' A picture in the document: the n-th picture belongs to the n-th U+FFFC mark of the text.
    Public Class DocumentImage
        Private ReadOnly _doc As SubDocument
        Public ReadOnly Property Image As Office.Utils.OfficeImage
        Public Property Size As SizeF

        Friend Sub New(doc As SubDocument, img As Image)
            _doc = doc
            Image = New Office.Utils.OfficeImage(img)
            Size = New SizeF(img.Width, img.Height)
        End Sub

        Public ReadOnly Property Range As DocumentRange
            Get
                Dim t = _doc.Box.Text
                Dim n = _doc.Images.IndexOf(Me)
                Dim p = -1
                For i = 0 To n
                    p = t.IndexOf(SubDocument.PictureMark, p + 1)
                    If p < 0 Then Exit For
                Next
                If p < 0 Then p = t.Length
                Return New DocumentRange(p, 1)
            End Get
        End Property
    End Class

    Public Class DocumentImageCollection
        Implements IEnumerable(Of DocumentImage)
        Private ReadOnly _doc As SubDocument
        Private ReadOnly _items As New List(Of DocumentImage)

        Friend Sub New(doc As SubDocument)
            _doc = doc
        End Sub

        ' Appends the picture at the end of the document.
        Public Function Append(img As Image) As DocumentImage
            Sync()
            _doc.Insert(SubDocument.PictureMark, False)
            Dim d As New DocumentImage(_doc, img)
            _items.Add(d)
            Return d
        End Function

        Friend Function IndexOf(d As DocumentImage) As Integer
            Return _items.IndexOf(d)
        End Function

        ' Pictures whose marks were deleted from the text are dropped (from the end, as the marks
        ' carry no identity).
        Friend Sub Sync()
            Dim marks = _doc.Box.Text.Count(Function(ch) ch = SubDocument.PictureMark)
            If _items.Count > marks Then _items.RemoveRange(marks, _items.Count - marks)
        End Sub

        Public Function GetEnumerator() As IEnumerator(Of DocumentImage) Implements IEnumerable(Of DocumentImage).GetEnumerator
            Sync()
            Return _items.ToList().GetEnumerator()
        End Function

        Private Function GetEnumerator1() As IEnumerator Implements IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class
End Namespace

Namespace DevExpress.Office.Utils
    Public Class OfficeImage
        Public ReadOnly Property NativeImage As Image
        Friend Sub New(img As Image)
            NativeImage = img
        End Sub
    End Class
End Namespace
