' Moves rich-editor content to and from storage forms. 문서추출 splits a document into its plain text
' and a list of PNG byte arrays for the embedded pictures. The RTF routines save the whole
' document as RTF bytes, replace it from them, or append to it. 그림넣기 appends a picture scaled to a
' width, and 임시파일 writes bytes to a named file under the temp folder. Every routine catches its
' own exceptions and reports failure through Nothing, False, an empty string or a partial result
' instead of throwing.
Imports System.IO
Imports System.Text
Imports DevExpress.XtraDialogs
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Utils
Namespace Utils
''' <summary>RichEdit ↔ 본문컬럼(RTF) + 이미지 pl 변환</summary>
Public Module RichDocIO
    ''' <summary>에디터의 순수 텍스트 + pl 로 추출할 이미지들(리치 문서 내 그림).</summary>
    Public Function 문서추출(ed As DevExpress.XtraRichEdit.RichEditControl) As Tuple(Of String, List(Of Byte()))
        ' On any failure the tuple still comes back, with the text left empty and whatever
        ' pictures were collected before the error.
        Dim pl As New List(Of Byte())
        Dim s As String = ""
        Try
            Dim doc = ed.Document
            ' 문서 내 그림(리치 문서에 박아 넣은 그림) → pl 로
            Dim imgs As New List(Of DevExpress.XtraRichEdit.API.Native.DocumentImage)
            For Each im In doc.Images
                imgs.Add(im)
            Next
            ' Pictures are sorted by start position so the text between them can be cut out in a
            ' single forward pass.
            imgs.Sort(Function(a, b) a.Range.Start.ToInt().CompareTo(b.Range.Start.ToInt()))
            Dim sb As New StringBuilder()
            ' p is the cursor: the first document position not yet copied into the text.
            Dim p As Integer = doc.Range.Start.ToInt()
            For i As Integer = 0 To imgs.Count - 1
                Dim a As Integer = imgs(i).Range.Start.ToInt()
                ' Example: with p at 0 and a picture whose range runs from 10 to 11, positions 0
                ' to 9 are copied as text, then p moves to 11, so the picture itself adds nothing
                ' to the text.
                If a > p Then sb.Append(doc.GetText(doc.CreateRange(p, a - p)))
                ' Math.Max keeps the cursor from moving backwards when picture ranges overlap.
                p = Math.Max(p, imgs(i).Range.[End].ToInt())
                ' Pictures that fail to encode are skipped, so the list can hold fewer entries
                ' than the document has pictures.
                Dim b = RichDocIO.그림png(imgs(i).Image.NativeImage)
                If b IsNot Nothing Then pl.Add(b)
            Next
            ' Copies the text after the last picture, or the whole document when there are no
            ' pictures.
            Dim r As Integer = doc.Range.[End].ToInt() - p
            If r > 0 Then sb.Append(doc.GetText(doc.CreateRange(p, r)))
            s = sb.ToString().Trim()
        Catch : End Try
        Return Tuple.Create(s, pl)
    End Function
    ''' <summary>
    ''' Encodes any Image as PNG bytes; returns Nothing for a null image or a failed save.
    ''' </summary>
    Public Function 그림png(img As Image) As Byte()
        If img Is Nothing Then Return Nothing
        Try
            Using mem As New MemoryStream()
                img.Save(mem, System.Drawing.Imaging.ImageFormat.Png)
                Return mem.ToArray()
            End Using
        Catch
            Return Nothing
        End Try
    End Function
#Region " RTF 바이트열 (문서 본문 ↔ 본문컬럼 RTF BLOB) "
    ''' <summary>
    ''' Saves the whole document, with its formatting and pictures, as one RTF byte array; returns
    ''' Nothing on failure.
    ''' </summary>
    Public Function RTF바이트(ed As DevExpress.XtraRichEdit.RichEditControl) As Byte()
        Try
            Using mem As New MemoryStream()
                ed.SaveDocument(mem, DevExpress.XtraRichEdit.DocumentFormat.Rtf)
                Return mem.ToArray()
            End Using
        Catch
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Replaces the editor's whole content; null or empty bytes return False without touching the
    ''' editor.
    ''' </summary>
    Public Function RTF펼치기(ed As DevExpress.XtraRichEdit.RichEditControl, bytes As Byte()) As Boolean
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return False
        Try
            Using mem As New MemoryStream(bytes)
                ed.LoadDocument(mem, DevExpress.XtraRichEdit.DocumentFormat.Rtf)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>RTF 를 기 문서 맨 뒤에 이어붙임 (다건 번호별 편집 불러오기).</summary>
    Public Function RTF이어붙이기(ed As DevExpress.XtraRichEdit.RichEditControl, bytes As Byte()) As Boolean
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return False
        Try
            Using mem As New MemoryStream(bytes)
                ed.Document.AppendDocumentContent(mem, DevExpress.XtraRichEdit.DocumentFormat.Rtf)
            End Using
            Return True
        Catch
            Return False
        End Try
    End Function
    ''' <summary>문서 맨 뒤에 그림 삽입 — 편집기 폭(maxW) 초과 시 비례 축소.</summary>
    Public Sub 그림넣기(ed As DevExpress.XtraRichEdit.RichEditControl, img As Image, maxW As Single)
        If img Is Nothing Then Return
        Try
            Dim iv = ed.Document.Images.Append(img)
            ' Example: with maxW 400 and a picture 800 wide and 600 high, k is 0.5 and the size
            ' becomes 400 by 300, so the aspect ratio is kept; a maxW of zero or less turns
            ' scaling off.
            If maxW > 0 AndAlso iv.Size.Width > maxW Then
                Dim k = maxW / iv.Size.Width
                iv.Size = New SizeF(iv.Size.Width * k, iv.Size.Height * k)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>지정 이름으로 임시 폴더에 파일 생성 → 경로 반환 (파일첨부 다운로드).</summary>
    Public Function 임시파일(bytes As Byte(), 이름 As String) As String
        If bytes Is Nothing OrElse bytes.Length = 0 Then Return ""
        Try
            Dim d = IO.Path.Combine(IO.Path.GetTempPath(), "EasyEduSend")
            IO.Directory.CreateDirectory(d)
            ' GetFileName strips any directory part from 이름, and the full-path check below rejects
            ' names that would still land outside the folder. In both cases, and on any error, the
            ' result is an empty string. An existing file with the same name is overwritten.
            Dim n = IO.Path.GetFileName(이름)
            If String.IsNullOrEmpty(n) OrElse n = "." OrElse n = ".." Then Return ""
            Dim f = IO.Path.GetFullPath(IO.Path.Combine(d, n))
            ' Trailing separators are trimmed so this string matches what GetDirectoryName returns
            ' for a file directly inside the folder.
            Dim dirFull = IO.Path.GetFullPath(d).TrimEnd(IO.Path.DirectorySeparatorChar, IO.Path.AltDirectorySeparatorChar)
            If Not String.Equals(IO.Path.GetDirectoryName(f), dirFull, StringComparison.OrdinalIgnoreCase) Then Return ""
            IO.File.WriteAllBytes(f, bytes)
            Return f
        Catch
            Return ""
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Sets up a plain editing surface: simple view, pixel units, no rulers, no horizontal
    ''' scrollbar, a vertical scrollbar only when needed, and a 12-point default font for new text.
    ''' </summary>
    Public Sub 에디터차림(ed As DevExpress.XtraRichEdit.RichEditControl)
        Try
            ed.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
            ed.LayoutUnit = DevExpress.XtraRichEdit.DocumentLayoutUnit.Pixel
            ed.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
            ed.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
            ed.Options.HorizontalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Hidden
            ed.Options.VerticalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Auto
            ed.Document.DefaultCharacterProperties.FontName = "맑은 고딕"
            ed.Document.DefaultCharacterProperties.FontSize = 12
        Catch
        End Try
    End Sub
End Module
End Namespace
