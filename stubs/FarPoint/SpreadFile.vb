' Stand-in for the FarPoint Spread grid library's file saving, which can't be had here: the stand-in writes and
' reads its own XML (sheets, sizes, header and data cells with values, tags, notes and plain styles, spans).
Imports System.Drawing
Imports System.Globalization
Imports System.Xml.Linq
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.CellType

Namespace FarPoint.Win.Spread

    Friend Module SpreadFile

        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Private Function ValueAttr(name As String, v As Object) As XAttribute
            If v Is Nothing OrElse TypeOf v Is DBNull Then Return Nothing
            Dim code As String
            Select Case True
                Case TypeOf v Is String : code = "s"
                Case TypeOf v Is Boolean : code = "b"
                Case TypeOf v Is Integer : code = "i"
                Case TypeOf v Is Long : code = "l"
                Case TypeOf v Is Double, TypeOf v Is Single : code = "d"
                Case TypeOf v Is Decimal : code = "m"
                Case TypeOf v Is Date : Return New XAttribute(name, "t" & CDate(v).ToString("o", Inv))
                Case Else : Return Nothing
            End Select
            Return New XAttribute(name, code & Convert.ToString(v, Inv))
        End Function

        Private Function ReadValue(a As XAttribute) As Object
            If a Is Nothing Then Return Nothing
            Dim t = a.Value.Substring(1)
            Select Case a.Value(0)
                Case "b"c : Return Boolean.Parse(t)
                Case "i"c : Return Integer.Parse(t, Inv)
                Case "l"c : Return Long.Parse(t, Inv)
                Case "d"c : Return Double.Parse(t, Inv)
                Case "m"c : Return Decimal.Parse(t, Inv)
                Case "t"c : Return Date.Parse(t, Inv, DateTimeStyles.RoundtripKind)
                Case Else : Return t
            End Select
        End Function

        Private Function StyleElems(st As StyleInfo) As IEnumerable(Of XObject)
            Dim res As New List(Of XObject)
            For Each kv In st.Values
                Dim v = kv.Value
                Select Case True
                    Case TypeOf v Is Color : res.Add(New XAttribute(kv.Key, "c" & CType(v, Color).ToArgb().ToString(Inv)))
                    Case TypeOf v Is Font
                        Dim f = CType(v, Font)
                        res.Add(New XAttribute(kv.Key, "f" & f.Name & "|" & f.Size.ToString(Inv) & "|" & CInt(f.Style)))
                    Case TypeOf v Is [Enum] : res.Add(New XAttribute(kv.Key, "e" & CInt(v)))
                    ' Only the settings that TypeProps picks out are written for a cell type
                    ' (text, numbers, flags, enums, dates and text lists). ReadStyle rebuilds the
                    ' cell type only when its class is in the stub assembly and has a
                    ' parameterless constructor. Any other setting or cell type is lost across
                    ' Save and Load, while the library's own files keep the full cell type.
                    Case TypeOf v Is ICellType
                        res.Add(New XElement("CellType", New XAttribute("Key", kv.Key), New XAttribute("Type", v.GetType().FullName),
                            TypeProps(v.GetType()).Select(Function(p) PropElem(p.Name, p.GetValue(v)))))
                    ' A value of any other kind, such as a border object, gets no attribute from
                    ' ValueAttr and is left out of the file. So a border set through
                    ' StyleInfo.Border is gone after Save and Load here, while the library's own
                    ' files keep borders.
                    Case Else
                        Dim a = ValueAttr(kv.Key, v)
                        If a IsNot Nothing Then res.Add(a)
                End Select
            Next
            Return res
        End Function

        Private Sub ReadStyle(st As StyleInfo, e As XElement)
            For Each a In e.Attributes()
                Dim t = a.Value.Substring(1)
                Select Case a.Value(0)
                    Case "c"c : st.SetV(a.Name.LocalName, Color.FromArgb(Integer.Parse(t, Inv)))
                    Case "f"c
                        Dim p = t.Split("|"c)
                        st.SetV(a.Name.LocalName, New Font(p(0), Single.Parse(p(1), Inv), CType(CInt(p(2)), FontStyle)))
                    Case "e"c
                        Dim prop = GetType(StyleInfo).GetProperty(a.Name.LocalName)
                        If prop IsNot Nothing Then st.SetV(a.Name.LocalName, [Enum].ToObject(prop.PropertyType, CInt(t)))
                    Case Else
                        st.SetV(a.Name.LocalName, ReadValue(a))
                End Select
            Next
            For Each x In e.<CellType>
                Dim ty = GetType(BaseCellType).Assembly.GetType(x.@Type)
                If ty Is Nothing OrElse ty.GetConstructor(Type.EmptyTypes) Is Nothing Then Continue For
                Dim ct = Activator.CreateInstance(ty)
                For Each pe In x.<P>
                    Dim prop = TypeProps(ty).FirstOrDefault(Function(p) p.Name = pe.@N)
                    If prop Is Nothing Then Continue For
                    If prop.PropertyType Is GetType(String()) Then
                        prop.SetValue(ct, pe.<I>.Select(Function(i) i.Value).ToArray())
                    ElseIf pe.Attribute("V") IsNot Nothing Then
                        prop.SetValue(ct, PropValue(prop.PropertyType, pe.@V))
                    End If
                Next
                st.SetV(x.@Key, ct)
            Next
        End Sub

        ''' <summary>A cell type's plain settings (text, numbers, flags, dates, lists of text).</summary>
        Private Function TypeProps(t As Type) As IEnumerable(Of Reflection.PropertyInfo)
            Return t.GetProperties().Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso p.GetIndexParameters().Length = 0 AndAlso
                (p.PropertyType.IsPrimitive OrElse p.PropertyType.IsEnum OrElse p.PropertyType Is GetType(String) OrElse
                 p.PropertyType Is GetType(Date) OrElse p.PropertyType Is GetType(String())))
        End Function

        Private Function PropElem(name As String, v As Object) As XElement
            Dim e As New XElement("P", New XAttribute("N", name))
            If TypeOf v Is String() Then
                e.Add(CType(v, String()).Select(Function(i) New XElement("I", i)))
            ElseIf TypeOf v Is Date Then
                e.Add(New XAttribute("V", CDate(v).ToString("o", Inv)))
            ElseIf TypeOf v Is [Enum] Then
                e.Add(New XAttribute("V", Convert.ToInt64(v).ToString(Inv)))
            ElseIf v IsNot Nothing Then
                e.Add(New XAttribute("V", Convert.ToString(v, Inv)))
            End If
            Return e
        End Function

        Private Function PropValue(t As Type, text As String) As Object
            If t Is GetType(Date) Then Return Date.Parse(text, Inv, DateTimeStyles.RoundtripKind)
            If t.IsEnum Then Return [Enum].ToObject(t, Long.Parse(text, Inv))
            Return Convert.ChangeType(text, t, Inv)
        End Function

        Private Function CellElem(tag As String, col As Integer, d As CellData, dataOnly As Boolean) As XElement
            Dim e As New XElement(tag, New XAttribute("I", col), ValueAttr("V", d.Value), ValueAttr("Tag", d.Tag),
                                  If(d.Note Is Nothing, Nothing, New XAttribute("Note", d.Note)))
            If Not dataOnly AndAlso d.Style.Values.Count > 0 Then e.Add(New XElement("Style", StyleElems(d.Style)))
            Return e
        End Function

        Private Function LineElem(tag As String, l As LineData, i As Integer, dataOnly As Boolean) As XElement
            Dim e As New XElement(tag, New XAttribute("I", i), New XAttribute("Size", l.Size.ToString(Inv)),
                                  New XAttribute("Visible", l.Visible), ValueAttr("Tag", l.Tag),
                                  If(l.Label Is Nothing, Nothing, New XAttribute("Label", l.Label)))
            If Not dataOnly AndAlso l.Style.Values.Count > 0 Then e.Add(New XElement("Style", StyleElems(l.Style)))
            For Each kv In l.Cells : e.Add(CellElem("C", kv.Key, kv.Value, dataOnly)) : Next
            For Each kv In l.HeadCells : e.Add(CellElem("H", kv.Key, kv.Value, dataOnly)) : Next
            Return e
        End Function

        Private Function SpanElems(tag As String, list As List(Of CellRange)) As IEnumerable(Of XElement)
            Return list.Select(Function(s) New XElement(tag, New XAttribute("R", s.Row), New XAttribute("C", s.Column),
                                                         New XAttribute("RC", s.RowCount), New XAttribute("CC", s.ColumnCount)))
        End Function

        Public Sub Save(spread As FpSpread, stream As IO.Stream, dataOnly As Boolean)
            Dim root As New XElement("Spread", New XAttribute("Active", spread.ActiveSheetIndex))
            For Each s In spread.Sheets
                Dim e As New XElement("Sheet", New XAttribute("Name", s.SheetName),
                    New XAttribute("RowHeight", s.DefaultRowHeight.ToString(Inv)), New XAttribute("ColumnWidth", s.DefaultColumnWidth.ToString(Inv)),
                    New XAttribute("HeadWidth", s.DefaultHeadWidth.ToString(Inv)),
                    New XAttribute("FrozenRows", s.FrozenRowCount), New XAttribute("FrozenColumns", s.FrozenColumnCount),
                    New XAttribute("ColumnHeaderVisible", s.ColumnHeader.Visible), New XAttribute("RowHeaderVisible", s.RowHeader.Visible),
                    New XAttribute("ColumnAutoText", CInt(s.ColumnHeader.AutoText)), New XAttribute("RowAutoText", CInt(s.RowHeader.AutoText)),
                    New XAttribute("Rows", s.RowCount), New XAttribute("Columns", s.ColumnCount),
                    New XAttribute("HeadRows", s.HeadRowLines.Count), New XAttribute("HeadColumns", s.HeadColLines.Count))
                If Not dataOnly Then
                    e.Add(New XElement("Default", StyleElems(s.DefaultStyle)), New XElement("ColumnHeaderDefault", StyleElems(s.ColumnHeader.DefaultStyle)),
                          New XElement("RowHeaderDefault", StyleElems(s.RowHeader.DefaultStyle)))
                End If
                For i = 0 To s.RowLines.Count - 1
                    Dim l = s.RowLines(i)
                    If l.Size >= 0 OrElse Not l.Visible OrElse l.Tag IsNot Nothing OrElse l.Label IsNot Nothing OrElse l.Cells.Count > 0 OrElse l.HeadCells.Count > 0 OrElse l.Style.Values.Count > 0 Then
                        e.Add(LineElem("Row", l, i, dataOnly))
                    End If
                Next
                For i = 0 To s.ColLines.Count - 1 : e.Add(LineElem("Col", s.ColLines(i), i, dataOnly)) : Next
                For i = 0 To s.HeadRowLines.Count - 1 : e.Add(LineElem("HeadRow", s.HeadRowLines(i), i, dataOnly)) : Next
                For i = 0 To s.HeadColLines.Count - 1 : e.Add(LineElem("HeadCol", s.HeadColLines(i), i, dataOnly)) : Next
                e.Add(SpanElems("Span", s.Spans), SpanElems("HeadSpan", s.HeadSpans))
                root.Add(e)
            Next
            root.Save(stream)
        End Sub

        Private Sub ReadLine(l As LineData, e As XElement)
            l.Size = Single.Parse(e.@Size, Inv) : l.Visible = Boolean.Parse(e.@Visible)
            l.Tag = ReadValue(e.Attribute("Tag")) : l.Label = e.@Label
            If e.<Style>.Any() Then ReadStyle(l.Style, e.<Style>.First())
            For Each c In e.Elements()
                If c.Name <> "C" AndAlso c.Name <> "H" Then Continue For
                Dim d As New CellData With {.Value = ReadValue(c.Attribute("V")), .Tag = ReadValue(c.Attribute("Tag")), .Note = c.@Note}
                If c.<Style>.Any() Then ReadStyle(d.Style, c.<Style>.First())
                If c.Name = "C" Then l.Cells(CInt(c.@I)) = d Else l.HeadCells(CInt(c.@I)) = d
            Next
        End Sub

        Public Sub Load(spread As FpSpread, stream As IO.Stream)
            Dim root = XElement.Load(stream)
            If root.Name <> "Spread" Then Throw New IO.InvalidDataException("Not a spread file of this program.")
            spread.Sheets.Clear()
            For Each e In root.<Sheet>
                Dim s As New SheetView(e.@Name)
                s.DefaultRowHeight = Single.Parse(e.@RowHeight, Inv) : s.DefaultColumnWidth = Single.Parse(e.@ColumnWidth, Inv)
                s.DefaultHeadWidth = Single.Parse(e.@HeadWidth, Inv)
                s.RowCount = CInt(e.@Rows) : s.ColumnCount = CInt(e.@Columns)
                s.ColumnHeader.RowCount = CInt(e.@HeadRows) : s.RowHeader.ColumnCount = CInt(e.@HeadColumns)
                s.FrozenRowCount = CInt(e.@FrozenRows) : s.FrozenColumnCount = CInt(e.@FrozenColumns)
                s.ColumnHeader.Visible = Boolean.Parse(e.@ColumnHeaderVisible) : s.RowHeader.Visible = Boolean.Parse(e.@RowHeaderVisible)
                s.ColumnHeader.AutoText = CType(CInt(e.@ColumnAutoText), HeaderAutoText) : s.RowHeader.AutoText = CType(CInt(e.@RowAutoText), HeaderAutoText)
                If e.<Default>.Any() Then ReadStyle(s.DefaultStyle, e.<Default>.First())
                If e.<ColumnHeaderDefault>.Any() Then ReadStyle(s.ColumnHeader.DefaultStyle, e.<ColumnHeaderDefault>.First())
                If e.<RowHeaderDefault>.Any() Then ReadStyle(s.RowHeader.DefaultStyle, e.<RowHeaderDefault>.First())
                For Each x In e.<Row> : ReadLine(s.RowLines(CInt(x.@I)), x) : Next
                For Each x In e.<Col> : ReadLine(s.ColLines(CInt(x.@I)), x) : Next
                For Each x In e.<HeadRow> : ReadLine(s.HeadRowLines(CInt(x.@I)), x) : Next
                For Each x In e.<HeadCol> : ReadLine(s.HeadColLines(CInt(x.@I)), x) : Next
                For Each x In e.<Span> : s.Spans.Add(New CellRange(CInt(x.@R), CInt(x.@C), CInt(x.@RC), CInt(x.@CC))) : Next
                For Each x In e.<HeadSpan> : s.HeadSpans.Add(New CellRange(CInt(x.@R), CInt(x.@C), CInt(x.@RC), CInt(x.@CC))) : Next
                spread.Sheets.Add(s)
            Next
            spread.ActiveSheetIndex = Math.Min(CInt(root.@Active), Math.Max(0, spread.Sheets.Count - 1))
        End Sub

    End Module

End Namespace
