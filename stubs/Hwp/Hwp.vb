' Stand-in for the Hangul word processor's automation object (HwpObjectLib, made by CreateObject("HWPFrame.HwpObject")),
' a host program that can't be had here. A plain stand-in keeps one open document in memory: rows of cells, each cell
' plain text that may hold one field, with a caret and a cell block for the table actions the exporters run.
' Open reads a template or a saved file: an HTML page (<table>/<tr>/<td>, <p>; <span data-field="name">text</span> is a field), a
' zipped HWPX/DOCX package (its paragraphs), or plain text: one line a paragraph, a line "|a|b|" a table row of cells,
' and "{name}" a field. SaveAs writes the document, whatever the format asked, as a plain readable HTML page that keeps
' its fields, so Open can read it back.
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Text.RegularExpressions

Namespace HwpObjectLib

    Friend Class HwpCell
        Public Raw As String = ""          ' fixed text, with "{Field}" where the field stands
        Public Field As String = ""
        Public Value As String = ""
        Public Styles As New List(Of String)   ' the shape actions run on it
        Public Css As String = ""              ' the style it was read with
        Public Image As Byte()
        Public RowSpan As Integer = 1
        Public ColSpan As Integer = 1
        Public Hidden As Boolean           ' merged into the cell above or to the left

        Public Sub New(raw As String, Optional value As String = "")
            Me.Raw = raw
            Field = Regex.Match(raw, "\{([^{}]+)\}").Groups(1).Value
            Me.Value = value
        End Sub

        Public ReadOnly Property Text As String
            Get
                Return If(Field = "", Raw, Raw.Replace("{" & Field & "}", Value))
            End Get
        End Property
    End Class

    Friend Class HwpRow
        Public Cells As New List(Of HwpCell)
        Public Table As Object             ' rows of one table share it; Nothing for a paragraph
        Public Height As Integer = 20      ' points
        Public PageBreak As Boolean
    End Class

    <ProgId("HWPFrame.HwpObject")>
    Public Class IHwpObject
        Private Const PageHeight As Integer = 750
        Private _rows As New List(Of HwpRow)
        Private _row, _col As Integer
        Private _anchor As Point?          ' start of the cell block
        Private _extend As Boolean
        Private _path As String = ""
        Private _messageBoxMode As Integer
        Private ReadOnly _modules As New List(Of String)

        Public ReadOnly Property XHwpWindows As New IXHwpWindows(Me)
        Public ReadOnly Property XHwpDocuments As New IXHwpDocuments(Me)
        Public ReadOnly Property HAction As New DHwpAction(Me, "")
        Public ReadOnly Property HParameterSet As New HParameterSet

        Friend ReadOnly Property Path As String
            Get
                Return _path
            End Get
        End Property

        ''' <summary>
        ''' This stub only records the module type and data as one string and reports success, and
        ''' nothing ever consults it, whereas in Hangul a registered module takes part in checking
        ''' file access when documents are opened and saved.
        ''' </summary>
        Public Function RegisterModule(moduleType As String, moduleData As Object) As Boolean
            _modules.Add(moduleType & ":" & CStr(moduleData))
            Return True
        End Function

        Public Function SetMessageBoxMode(mode As Integer) As Integer
            SetMessageBoxMode = _messageBoxMode
            _messageBoxMode = mode
        End Function

        ''' <summary>
        ''' The format and arg arguments are ignored here: the kind of file is judged only from its
        ''' own first bytes and text, while Hangul opens the file according to the format it is
        ''' given.
        ''' </summary>
        Public Function Open(filename As String, Optional format As String = "", Optional arg As String = "") As Boolean
            If Not File.Exists(filename) Then Return False
            _rows = Read(filename)
            _path = filename
            _row = 0 : _col = 0 : _anchor = Nothing
            XHwpWindows.Item(0).Refresh()
            Return True
        End Function

        Public Function SaveAs(filename As String, Optional format As String = "", Optional arg As String = "") As Boolean
            File.WriteAllText(filename, ToHtml(IO.Path.GetFileNameWithoutExtension(filename)), Encoding.UTF8)
            _path = filename
            Return True
        End Function

        Public Sub Clear(Optional [option] As Object = Nothing)
            _rows = New List(Of HwpRow)
            _path = ""
            _row = 0 : _col = 0 : _anchor = Nothing
            XHwpWindows.Item(0).Refresh()
        End Sub

        Public Sub Quit()
            Clear()
            XHwpWindows.Item(0).Visible = False
        End Sub

        ''' <summary>
        ''' Pages are estimated here from fixed row heights against a 750-point page, with no layout
        ''' of text, unlike Hangul, which reports the pages of the document as it has laid them out.
        ''' </summary>
        Public ReadOnly Property PageCount As Integer
            Get
                Dim pages = 1, used = 0
                For Each r In _rows
                    used += If(r.PageBreak, PageHeight + 1, r.Height)
                    If used > PageHeight Then pages += 1 : used = If(r.PageBreak, 0, r.Height)
                Next
                Return pages
            End Get
        End Property

        ' ── fields ──
        Private Function Fields(name As String) As IEnumerable(Of HwpCell)
            Return _rows.SelectMany(Function(r) r.Cells).Where(Function(c) c.Field = name)
        End Function

        Public Function FieldExist(field As String) As Boolean
            Return Fields(field).Any()
        End Function

        Public Function GetFieldText(field As String) As String
            Dim c = Fields(field).FirstOrDefault()
            Return If(c Is Nothing, "", c.Value)
        End Function

        ''' <summary>
        ''' The field name is matched whole here, so several names joined by character 2 in one call
        ''' match no cell and fill nothing, unlike Hangul, which takes such a list of names with a
        ''' matching list of texts.
        ''' </summary>
        Public Sub PutFieldText(field As String, text As String)
            For Each c In Fields(field)
                c.Value = If(text, "")
            Next
        End Sub

        ''' <summary>
        ''' The text, start and select arguments are ignored in this stub: the caret goes to the
        ''' first cell holding the field and nothing is selected, while Hangul uses them to place
        ''' the caret at the field's start or end and to select it.
        ''' </summary>
        Public Function MoveToField(field As String, Optional text As Boolean = True, Optional start As Boolean = True, Optional [select] As Boolean = False) As Boolean
            For r = 0 To _rows.Count - 1
                Dim c = _rows(r).Cells.FindIndex(Function(x) x.Field = field)
                If c >= 0 Then
                    _row = r : _col = c : _anchor = Nothing
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function GetCurFieldName(Optional [option] As Integer = 0) As String
            Dim c = Current()
            Return If(c Is Nothing, "", c.Field)
        End Function

        ' ── actions ──
        Public Function CreateAction(actId As String) As DHwpAction
            Return New DHwpAction(Me, actId)
        End Function

        ''' <summary>
        ''' setId is ignored and the set always starts empty here, unlike Hangul, which creates the
        ''' parameter set named by setId with that set's own items.
        ''' </summary>
        Public Function CreateSet(setId As String) As DHwpParameterSet
            Return New DHwpParameterSet
        End Function

        ''' <summary>
        ''' Only the action names handled in Execute, plus names starting with CharShape,
        ''' ParagraphShape or TableCellShade, do anything in this stub; any other name returns
        ''' False, where Hangul runs its whole range of actions.
        ''' </summary>
        Public Function Run(actId As String) As Boolean
            Return Execute(actId, Nothing)
        End Function

        Friend Function Execute(actId As String, parameters As DHwpParameterSet) As Boolean
            ' Table actions need the caret in a table.
            If actId.StartsWith("Table") AndAlso (_row >= _rows.Count OrElse _rows(_row).Table Is Nothing) Then Return False
            Select Case actId
                Case "MoveDocBegin" : _row = 0 : _col = 0 : _anchor = Nothing
                Case "MoveDocEnd" : _row = Math.Max(0, _rows.Count - 1) : _col = 0 : _anchor = Nothing
                Case "BreakPage"
                    _rows.Insert(Math.Min(_row + 1, _rows.Count), New HwpRow With {.PageBreak = True})
                    _row = Math.Min(_row + 1, _rows.Count - 1)
                ' Only FileName is read here; KeepSection, KeepCharshape and KeepParashape are
                ' ignored, and the file's rows go in after the caret's row, whereas Hangul applies
                ' those Keep options when it inserts the file.
                Case "InsertFile"
                    Dim name = CStr(parameters?.Item("FileName"))
                    If name = "" OrElse Not File.Exists(name) Then Return False
                    Dim added = Read(name)
                    _rows.InsertRange(Math.Min(_row + 1, _rows.Count), added)
                    _row = Math.Min(_row + added.Count, _rows.Count - 1)
                Case "TableLowerCell" : Return MoveTo(_row + 1, _col, True)
                Case "TableUpperCell" : Return MoveTo(_row - 1, _col, True)
                Case "TableRightCell" : Return MoveTo(_row, _col + 1, False)
                Case "TableLeftCell" : Return MoveTo(_row, _col - 1, False)
                Case "TableCellBlock" : _anchor = New Point(_col, _row) : _extend = False
                Case "TableCellBlockExtend", "TableCellBlockExtendAbs"
                    If _anchor Is Nothing Then _anchor = New Point(_col, _row)
                    _extend = True
                Case "TableColPageDown"
                    If _anchor Is Nothing Then _anchor = New Point(_col, _row)
                    _extend = True
                    While _row + 1 < _rows.Count AndAlso _rows(_row + 1).Table IsNot Nothing AndAlso _rows(_row + 1).Table Is _rows(_row).Table
                        _row += 1
                    End While
                Case "Cancel" : _anchor = Nothing
                Case "TableResizeDown", "TableResizeUp"
                    For Each r In BlockRows()
                        r.Height = Math.Max(1, r.Height + If(actId = "TableResizeDown", 1, -1))
                    Next
                Case "TableMergeCell" : Merge()
                Case "TableDeleteRow"
                    Dim rows = BlockRows()
                    _rows.RemoveAll(Function(r) rows.Contains(r))
                    _row = Math.Max(0, Math.Min(_row, _rows.Count - 1)) : _anchor = Nothing
                Case "TableDeleteColumn"
                    Dim first = Math.Min(_col, If(_anchor?.X, _col)), last = Math.Max(_col, If(_anchor?.X, _col))
                    For Each r In _rows.Where(Function(x) x.Table IsNot Nothing AndAlso x.Table Is _rows(_row).Table)
                        For c = Math.Min(last, r.Cells.Count - 1) To first Step -1
                            r.Cells.RemoveAt(c)
                        Next
                    Next
                    _col = Math.Max(0, first - 1) : _anchor = Nothing
                Case "MoveSelParaEnd" : Return Current() IsNot Nothing      ' the rest of the cell; Delete clears it
                Case "Delete"
                    Dim c = Current()
                    If c Is Nothing Then Return False
                    c.Raw = "" : c.Field = "" : c.Value = "" : c.Image = Nothing
                Case "Paste"
                    Dim c = Current()
                    If c Is Nothing Then Return False
                    If Clipboard.ContainsImage() Then
                        Using ms As New MemoryStream
                            Clipboard.GetImage().Save(ms, Drawing.Imaging.ImageFormat.Png)
                            c.Image = ms.ToArray()
                        End Using
                    Else
                        c.Raw &= Clipboard.GetText()
                    End If
                Case Else
                    If Current() Is Nothing OrElse Not Regex.IsMatch(actId, "^(CharShape|ParagraphShape|TableCellShade)") Then Return False
                    For Each c In BlockCells()
                        c.Styles.Add(actId)
                    Next
            End Select
            XHwpWindows.Item(0).Refresh()
            Return True
        End Function

        Private Function Current() As HwpCell
            If _row >= _rows.Count OrElse _col >= _rows(_row).Cells.Count Then Return Nothing
            Return _rows(_row).Cells(_col)
        End Function

        ' Moves the caret inside the table; a plain block moves along, an extended one grows.
        Private Function MoveTo(row As Integer, col As Integer, vertical As Boolean) As Boolean
            If row < 0 OrElse row >= _rows.Count OrElse _rows(row).Table Is Nothing OrElse _rows(row).Table IsNot _rows(_row).Table Then Return False
            If col < 0 OrElse (Not vertical AndAlso col >= _rows(row).Cells.Count) Then Return False
            _row = row : _col = Math.Min(col, _rows(row).Cells.Count - 1)
            If _anchor IsNot Nothing AndAlso Not _extend Then _anchor = New Point(_col, _row)
            Return True
        End Function

        Private Function BlockRows() As List(Of HwpRow)
            Dim a = If(_anchor, New Point(_col, _row))
            Return _rows.GetRange(Math.Min(a.Y, _row), Math.Abs(a.Y - _row) + 1)
        End Function

        Private Function BlockCells() As List(Of HwpCell)
            Dim a = If(_anchor, New Point(_col, _row))
            Dim first = Math.Min(a.X, _col), last = Math.Max(a.X, _col)
            Return BlockRows().SelectMany(Function(r) r.Cells.Where(Function(c, i) i >= first AndAlso i <= last)).ToList()
        End Function

        ' The block's first cell spans the block and takes the texts of the cells it covers.
        Private Sub Merge()
            Dim cells = BlockCells()
            If cells.Count < 2 Then Return
            Dim a = If(_anchor, New Point(_col, _row))
            Dim first = cells(0)
            first.Value = String.Join(vbLf, cells.Select(Function(c) c.Text).Where(Function(t) t <> ""))
            If first.Field = "" Then first.Raw = first.Value
            first.RowSpan = Math.Abs(a.Y - _row) + 1
            first.ColSpan = Math.Abs(a.X - _col) + 1
            For Each c In cells.Skip(1)
                c.Hidden = True : c.Field = ""      ' a merged-away cell keeps no field
            Next
            _row = Math.Min(a.Y, _row) : _col = Math.Min(a.X, _col) : _anchor = Nothing
        End Sub

        ' ── reading and writing ──
        Private Shared Function Read(filename As String) As List(Of HwpRow)
            Dim bytes = File.ReadAllBytes(filename)
            If bytes.Length > 1 AndAlso bytes(0) = AscW("P"c) AndAlso bytes(1) = AscW("K"c) Then Return ReadPackage(filename)
            Dim text = File.ReadAllText(filename)
            If text.TrimStart().StartsWith("<") Then Return ReadHtml(text)
            Dim rows As New List(Of HwpRow)
            Dim table As Object = Nothing
            For Each line In text.Replace(vbCr, "").Split(ChrW(10))
                If line.StartsWith("|") Then
                    If table Is Nothing Then table = New Object
                    Dim row As New HwpRow With {.Table = table}
                    row.Cells.AddRange(line.Trim().Trim("|"c).Split("|"c).Select(Function(c) New HwpCell(c.Trim())))
                    rows.Add(row)
                Else
                    table = Nothing
                    If line.Trim() <> "" Then rows.Add(Paragraph(New HwpCell(line)))
                End If
            Next
            Return rows
        End Function

        Private Shared Function Paragraph(cell As HwpCell) As HwpRow
            Dim row As New HwpRow
            row.Cells.Add(cell)
            Return row
        End Function

        Private Shared Function Plain(html As String) As String
            html = Regex.Replace(html, "<br[^>]*>", vbLf, RegexOptions.IgnoreCase)
            Return WebUtility.HtmlDecode(Regex.Replace(html, "<[^>]*>", "")).Trim()
        End Function

        Private Shared Function ReadHtml(html As String) As List(Of HwpRow)
            Const opt = RegexOptions.IgnoreCase Or RegexOptions.Singleline
            Dim rows As New List(Of HwpRow)
            html = Regex.Replace(html, "<(script|style|head)[^>]*>.*?</\1>", "", opt)
            For Each part As Match In Regex.Matches(html, "<table[^>]*>(.*?)</table>|<hr[^>]*page[^>]*>|<(p|h\d|li)\b([^>]*)>(.*?)</\2>", opt)
                If part.Value.StartsWith("<hr", StringComparison.OrdinalIgnoreCase) Then
                    rows.Add(New HwpRow With {.PageBreak = True})
                ElseIf part.Groups(1).Success Then
                    Dim table As New Object
                    For Each tr As Match In Regex.Matches(part.Groups(1).Value, "<tr[^>]*>(.*?)</tr>", opt)
                        Dim row As New HwpRow With {.Table = table}
                        For Each td As Match In Regex.Matches(tr.Groups(1).Value, "<t[dh]([^>]*)>(.*?)</t[dh]>", opt)
                            row.Cells.Add(HtmlCell(td.Groups(1).Value, td.Groups(2).Value))
                        Next
                        rows.Add(row)
                    Next
                ElseIf Plain(part.Groups(4).Value) <> "" OrElse part.Groups(4).Value.Contains("data-field") Then
                    rows.Add(Paragraph(HtmlCell(part.Groups(3).Value, part.Groups(4).Value)))
                End If
            Next
            Return rows
        End Function

        ' A field stands in the cell as <span data-field="name">value</span>.
        Private Shared Function HtmlCell(attributes As String, inner As String) As HwpCell
            Dim field = Regex.Match(inner, "<span data-field=""([^""]*)""[^>]*>(.*?)</span>", RegexOptions.Singleline)
            Dim cell = If(field.Success, New HwpCell(Plain(inner.Replace(field.Value, "{" & WebUtility.HtmlDecode(field.Groups(1).Value) & "}")), Plain(field.Groups(2).Value)), New HwpCell(Plain(inner)))
            cell.Css = Regex.Match(attributes, "style=""([^""]*)""").Groups(1).Value
            Return cell
        End Function

        ' The paragraphs of a zipped HWPX or DOCX: each <..:p> element's text is one paragraph.
        Private Shared Function ReadPackage(filename As String) As List(Of HwpRow)
            Dim rows As New List(Of HwpRow)
            Using zip = ZipFile.OpenRead(filename)
                For Each entry In zip.Entries.Where(Function(e) Regex.IsMatch(e.FullName, "(section\d+|document)\.xml$", RegexOptions.IgnoreCase)).OrderBy(Function(e) e.FullName)
                    Using reader As New StreamReader(entry.Open())
                        For Each p As Match In Regex.Matches(reader.ReadToEnd(), "<(\w+):p\b[^>]*>(.*?)</\1:p>", RegexOptions.Singleline)
                            Dim text = Plain(p.Groups(2).Value)
                            If text <> "" Then rows.Add(Paragraph(New HwpCell(text)))
                        Next
                    End Using
                Next
            End Using
            Return rows
        End Function

        Private Shared ReadOnly ShapeCss As New Dictionary(Of String, String) From {
            {"CharShapeBold", "font-weight:bold"}, {"CharShapeTextColorRed", "color:red"}, {"CharShapeTextColorBlue", "color:blue"},
            {"ParagraphShapeAlignCenter", "text-align:center"}, {"ParagraphShapeAlignLeft", "text-align:left"}, {"TableCellShadeInc", "background:#e0e0e0"}}

        Private Shared Function CellHtml(tag As String, c As HwpCell) As String
            Dim style = c.Css & ";" & String.Join(";", c.Styles.Distinct().Where(Function(s) ShapeCss.ContainsKey(s)).Select(Function(s) ShapeCss(s)))
            Dim bigger = c.Styles.Where(Function(s) s = "CharShapeHeightIncrease").Count()
            If bigger > 0 Then style &= ";font-size:" & (100 + 10 * bigger) & "%"
            Dim text = Esc(c.Raw)
            If c.Field <> "" Then text = text.Replace(Esc("{" & c.Field & "}"), "<span data-field=""" & Esc(c.Field) & """>" & Esc(c.Value) & "</span>")
            Return "<" & tag &
                If(c.RowSpan > 1, " rowspan=""" & c.RowSpan & """", "") & If(c.ColSpan > 1, " colspan=""" & c.ColSpan & """", "") &
                If(style.Trim(";"c) = "", "", " style=""" & style.Trim(";"c) & """") & ">" &
                If(c.Image Is Nothing, "", "<img src=""data:image/png;base64," & Convert.ToBase64String(c.Image) & """>") &
                text.Replace(vbLf, "<br>") & "</" & tag & ">"
        End Function

        Private Shared Function Esc(text As String) As String
            Return text.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;").Replace("""", "&quot;")
        End Function

        Friend Function ToHtml(title As String) As String
            Dim sb As New StringBuilder("<!DOCTYPE html>" & vbLf & "<html><head><meta charset=""utf-8""><title>" & Esc(title) & "</title></head><body>" & vbLf)
            Dim table As Object = Nothing
            For Each r In _rows
                If table IsNot Nothing AndAlso r.Table IsNot table Then sb.Append("</table>" & vbLf)
                If r.Table IsNot Nothing AndAlso r.Table IsNot table Then sb.Append("<table border=""1"" style=""border-collapse:collapse"">" & vbLf)
                table = r.Table
                If r.PageBreak Then
                    sb.Append("<hr class=""page"" style=""page-break-after:always"">" & vbLf)
                ElseIf table Is Nothing Then
                    sb.Append(CellHtml("p", r.Cells(0)) & vbLf)
                Else
                    sb.Append("<tr style=""height:" & r.Height & "pt"">" & String.Concat(r.Cells.Where(Function(c) Not c.Hidden).Select(Function(c) CellHtml("td", c))) & "</tr>" & vbLf)
                End If
            Next
            If table IsNot Nothing Then sb.Append("</table>" & vbLf)
            Return sb.Append("</body></html>" & vbLf).ToString()
        End Function

        ' The document as plain text, for the window.
        Friend Function PlainText() As String
            Return String.Join(vbCrLf, _rows.Select(Function(r) If(r.PageBreak, "――――", String.Join(vbTab, r.Cells.Where(Function(c) Not c.Hidden).Select(Function(c) c.Text.Replace(vbLf, " "))))))
        End Function
    End Class

    ' ── actions and their parameter sets ──
    Public Class DHwpParameterSet
        Private ReadOnly _items As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Public Sub SetItem(itemId As String, value As Object)
            _items(itemId) = value
        End Sub

        Public Function Item(itemId As String) As Object
            Dim value As Object = Nothing
            _items.TryGetValue(itemId, value)
            Return value
        End Function

        Friend Sub Reset()
            _items.Clear()
        End Sub
    End Class

    Public Class HInsertFile
        Public ReadOnly Property HSet As New DHwpParameterSet

        Public Property filename As String
            Get
                Return CStr(HSet.Item("FileName"))
            End Get
            Set(value As String)
                HSet.SetItem("FileName", value)
            End Set
        End Property

        Public Property KeepSection As Integer
            Get
                Return CInt(If(HSet.Item("KeepSection"), 0))
            End Get
            Set(value As Integer)
                HSet.SetItem("KeepSection", value)
            End Set
        End Property

        Public Property KeepCharshape As Integer
            Get
                Return CInt(If(HSet.Item("KeepCharshape"), 0))
            End Get
            Set(value As Integer)
                HSet.SetItem("KeepCharshape", value)
            End Set
        End Property

        Public Property KeepParashape As Integer
            Get
                Return CInt(If(HSet.Item("KeepParashape"), 0))
            End Get
            Set(value As Integer)
                HSet.SetItem("KeepParashape", value)
            End Set
        End Property
    End Class

    Public Class HParameterSet
        Public ReadOnly Property HInsertFile As New HInsertFile
    End Class

    ' One action (CreateAction), or, with no name, the HAction runner that takes the action's name.
    Public Class DHwpAction
        Private ReadOnly _hwp As IHwpObject
        Private ReadOnly _actId As String

        Friend Sub New(hwp As IHwpObject, actId As String)
            _hwp = hwp
            _actId = actId
        End Sub

        Public Function CreateSet() As DHwpParameterSet
            Return New DHwpParameterSet
        End Function

        Public Function Run() As Boolean
            Return _hwp.Execute(_actId, Nothing)
        End Function

        ''' <summary>
        ''' This stub empties the set instead of filling it with the action's current defaults as
        ''' Hangul does, so every item read afterwards is Nothing until the caller sets it.
        ''' </summary>
        Public Function GetDefault(parameters As DHwpParameterSet) As Boolean
            parameters.Reset()
            Return True
        End Function

        Public Function GetDefault(actId As String, parameters As DHwpParameterSet) As Boolean
            parameters.Reset()
            Return True
        End Function

        Public Function Execute(parameters As DHwpParameterSet) As Boolean
            Return _hwp.Execute(_actId, parameters)
        End Function

        Public Function Execute(actId As String, parameters As DHwpParameterSet) As Boolean
            Return _hwp.Execute(actId, parameters)
        End Function
    End Class

    ' ── the window and the document list ──
    Public Class IXHwpWindow
        Private ReadOnly _hwp As IHwpObject
        Private _form As Form
        Private _view As TextBox

        Friend Sub New(hwp As IHwpObject)
            _hwp = hwp
        End Sub

        ' A plain window showing the document's text.
        Public Property Visible As Boolean
            Get
                Return _form IsNot Nothing AndAlso _form.Visible
            End Get
            Set(value As Boolean)
                If value AndAlso _form Is Nothing Then
                    _view = New TextBox With {.Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Dock = DockStyle.Fill}
                    _form = New Form With {.Size = New Size(900, 700)}
                    _form.Controls.Add(_view)
                    Refresh()
                End If
                If _form IsNot Nothing Then _form.Visible = value
            End Set
        End Property

        Public ReadOnly Property WindowHandle As IntPtr
            Get
                Visible = True
                Return _form.Handle
            End Get
        End Property

        Friend Sub Refresh()
            If _form Is Nothing Then Return
            _form.Text = IO.Path.GetFileName(_hwp.Path) & " - 한글"
            _view.Text = _hwp.PlainText()
        End Sub
    End Class

    Public Class IXHwpWindows
        Private ReadOnly _window As IXHwpWindow

        Friend Sub New(hwp As IHwpObject)
            _window = New IXHwpWindow(hwp)
        End Sub

        ''' <summary>
        ''' This stub always reports exactly one window, and Item below ignores its index, whereas
        ''' Hangul counts and returns each of its open windows.
        ''' </summary>
        Public ReadOnly Property Count As Integer = 1

        Public ReadOnly Property Item(index As Integer) As IXHwpWindow
            Get
                Return _window
            End Get
        End Property

        Public ReadOnly Property Active_XHwpWindow As IXHwpWindow
            Get
                Return _window
            End Get
        End Property
    End Class

    Public Class IXHwpDocument
        Private ReadOnly _hwp As IHwpObject

        Friend Sub New(hwp As IHwpObject)
            _hwp = hwp
        End Sub

        Public ReadOnly Property FullName As String
            Get
                Return _hwp.Path
            End Get
        End Property

        ' Closes the document; saving is the caller's SaveAs.
        Public Sub Close(Optional isDirty As Boolean = False)
            _hwp.Clear()
        End Sub
    End Class

    Public Class IXHwpDocuments
        Private ReadOnly _document As IXHwpDocument

        Friend Sub New(hwp As IHwpObject)
            _document = New IXHwpDocument(hwp)
        End Sub

        Public Function Item(index As Integer) As IXHwpDocument
            Return _document
        End Function

        Public ReadOnly Property Active_XHwpDocument As IXHwpDocument
            Get
                Return _document
            End Get
        End Property
    End Class

End Namespace

' One file imports the interop assembly's name, Interop.HwpObjectLib, as a namespace.
Namespace Interop.HwpObjectLib
    Friend Class InteropAssembly
    End Class
End Namespace
