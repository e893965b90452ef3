' A form for building a document template from a chosen starting point: a catalog entry, a saved
' entry from the local box, or a blank page. The user's description and up to three pasted
' pictures are sent for generation on a background task. `_model` holds the current model JSON and
' is the single shared state. The starting-point handlers and a successful generation write it.
' Preview, the HWPX and DOCX export callbacks and sharing all read it. `_busy` blocks new
' selections and new requests while a generation is in flight, and each preview replaces the
' previous preview window.
Imports DevExpress.XtraRichEdit.API.Native
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
Public Class AiFormForm
    Inherits EduXtraForm
    ''' <summary>
    ''' Every preview, export and share reads this value; it stays unchanged when a generation
    ''' fails, so the last good model survives.
    ''' </summary>
    Private _model As String = ""        ' 빈 문자열 = 빈 종이에서 새로 만들기, 아니면 재작성할 model JSON
    Private _baseName As String = ""
    ''' <summary>
    ''' True from the start of 생성하기 until its UI callback runs; both tree selection and the make
    ''' button return early while it is set.
    ''' </summary>
    Private _busy As Boolean = False
    ''' <summary>
    ''' At most one preview window is tracked; 미리보기열기 closes this one before opening a new one.
    ''' </summary>
    Private _pv As OutputPreviewForm = Nothing
    ' 양식함에서 고친 양식을 들여올 때 Shown에서 시작점.
    Private _pendingModel As String = ""
    ''' <summary>
    ''' Both pending values are applied once in Shown and then cleared.
    ''' </summary>
    Private _pendingName As String = ""

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Nothing arguments become "" through If, so the Shown check only needs to compare with "".
    ''' </summary>
    Public Sub New(ByVal baseModel As String, ByVal baseName As String)
        InitializeComponent()
        _pendingModel = If(baseModel, "")
        _pendingName = If(baseName, "")
    End Sub

    Private Sub AiFormForm_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        목록채우기()
        Try
            ' The font setup sits in its own Try, so a failure leaves the editor's default font
            ' and does not stop the form loading.
            txtDesc.Document.DefaultCharacterProperties.FontName = "맑은 고딕"
            txtDesc.Document.DefaultCharacterProperties.FontSize = 10.5F
        Catch
        End Try
    End Sub

    ' 양식함에서 들여온 양식이 있으면 Shown에서 시작점으로 적용.
    Private Sub AiFormForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
        Try
            ' Clearing after use means a later Shown cannot apply the imported model a second
            ' time.
            If _pendingModel <> "" Then
                시작점적용(_pendingModel, If(_pendingName = "", "가져온 양식", _pendingName))
                _pendingModel = "" : _pendingName = ""
            End If
            ' The value is a catalog key without the "stock:" prefix; selecting the node raises
            ' AfterSelect, which builds and previews it.
            Dim v = Environment.GetEnvironmentVariable("EASYEDU_AIPICK")
            If v <> "" Then 노드고르기(v)
            ' 입력창 그림 파이프라인 자동 확인용 — 그림을 직접 붙여 넣어 입력창 글과 [그림n] 위치, base64를 출력함(눈으로 확인).
            ' EASYEDU_AIIMGCLEAR=1 이면 입력창 글을 지운 뒤 다시 뽑아 상태를 확인.
            Dim t = Environment.GetEnvironmentVariable("EASYEDU_AIIMGTEST")
            ' The value is a semicolon-separated list of image paths, and missing files are
            ' skipped. With two valid paths the editor holds 글0, image, 글1, image, 글2, and
            ' extraction should give "글0[그림1]글1[그림2]글2" with two base64 entries.
            If t <> "" Then
                Dim doc = txtDesc.Document
                Dim n = 0
                doc.AppendText("글0")
                For Each p In t.Split(";"c)
                    If Not System.IO.File.Exists(p) Then Continue For
                    n += 1
                    doc.Images.Append(System.Drawing.Image.FromFile(p))
                    doc.AppendText("글" & n)
                Next
                Dim picked = 문서추출()
                Try
                    Dim sb As New System.Text.StringBuilder
                    sb.AppendLine("desc=[" & picked.Item1 & "] imgs=" & picked.Item2.Count)
                    For k = 0 To picked.Item2.Count - 1
                        sb.AppendLine("b64len" & (k + 1) & "=" & picked.Item2(k).Length)
                    Next
                    If picked.Item2.Count > 0 Then
                        ' Only the first image's base64 is written out; the log records each
                        ' image's length.
                        System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "aiimgtest.b64"), picked.Item2(0))
                    End If
                    If Environment.GetEnvironmentVariable("EASYEDU_AIIMGCLEAR") = "1" Then
                        ' Re-extracting after setting Text to "" shows whether the pasted images
                        ' left the document as well.
                        txtDesc.Text = ""
                        Dim after = 문서추출()
                        sb.AppendLine("afterClear desc=[" & after.Item1 & "] imgs=" & after.Item2.Count)
                    End If
                    System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "aiimgtest.log"), sb.ToString())
                Catch
                End Try
            End If
        Catch
        End Try
    End Sub

    ' ── 시작할 양식 고르기: 갈래별 표준양식(코드) + 「내 양식함」 + 빈 종이 ──
    Private Sub 목록채우기()
        ' BeginUpdate is paired with EndUpdate in Finally, so the tree redraws even if building it
        ' throws.
        Try
            tvStart.BeginUpdate()
            tvStart.Nodes.Clear()
            ' 갈래 이름 — 표준양식 카탈로그에 적힌 갈래(시간표/학사/행사/진도)를 표시명으로.
            Dim 갈래 As New Dictionary(Of String, String) From {
                {"시간표", "우리 반 시간표"}, {"학사", "학사일정 안내"}, {"행사", "행사 안내"}, {"진도", "학습 안내(진도)"}}
            ' Maps a category key to its parent node, so each category gets one bold parent,
            ' created when its first catalog item appears. A key missing from 갈래 is shown under
            ' its raw name.
            Dim 묶음 As New Dictionary(Of String, System.Windows.Forms.TreeNode)
            For Each 항목 In StockFormCatalog.목록()
                Dim 부모 As System.Windows.Forms.TreeNode = Nothing
                If Not 묶음.TryGetValue(항목.갈래, 부모) Then
                    Dim 표시명 As String = Nothing
                    부모 = tvStart.Nodes.Add(If(갈래.TryGetValue(항목.갈래, 표시명), 표시명, 항목.갈래))
                    부모.NodeFont = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
                    부모.ForeColor = System.Drawing.Color.FromArgb(40, 60, 90)
                    묶음(항목.갈래) = 부모
                End If
                Dim n = 부모.Nodes.Add(항목.이름)
                ' The "stock:" prefix is how AfterSelect tells catalog entries from box entries.
                n.Tag = "stock:" & 항목.키
                n.ToolTipText = 항목.설명
            Next
            Dim 상자 = tvStart.Nodes.Add("내 양식함")
            상자.NodeFont = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            상자.ForeColor = System.Drawing.Color.FromArgb(40, 60, 90)
            ' A database failure is swallowed, so the box stays empty and gets the placeholder
            ' below.
            Try
                For Each r As System.Data.DataRow In DevExpress.WindowsMailClient.Win.Data.EasyEduDb.List양식함().Rows
                    Dim n = 상자.Nodes.Add(r("이름").ToString())
                    n.Tag = "box:" & r("id").ToString()
                Next
            Catch
            End Try
            If 상자.Nodes.Count = 0 Then
                ' The placeholder has no Tag, so selecting it does nothing in AfterSelect.
                Dim n = 상자.Nodes.Add("(아직 보관한 양식이 없습니다)")
                n.ForeColor = System.Drawing.Color.FromArgb(150, 160, 172)
            End If
            Dim 새로 = tvStart.Nodes.Add("빈 종이에서 새로 만들기")
            새로.Tag = "blank"
            새로.ForeColor = System.Drawing.Color.FromArgb(90, 105, 120)
            tvStart.ExpandAll()
            If tvStart.Nodes.Count > 0 Then tvStart.Nodes(0).EnsureVisible()
        Finally
            tvStart.EndUpdate()
        End Try
    End Sub

    ' EASYEDU_AIPICK=stk_* — 화면 자동 확인용: 그 갈래 노드를 고른다.
    Private Sub 노드고르기(ByVal 키 As String)
        ' Only category parents and their direct children are searched, and the first match wins.
        For Each 갈래 As System.Windows.Forms.TreeNode In tvStart.Nodes
            For Each 노드 As System.Windows.Forms.TreeNode In 갈래.Nodes
                If TryCast(노드.Tag, String) = "stock:" & 키 Then
                    tvStart.SelectedNode = 노드 : Exit Sub
                End If
            Next
        Next
    End Sub

    Private Sub tvStart_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs) _
            Handles tvStart.AfterSelect
        If _busy Then Exit Sub
        Dim tag = TryCast(e.Node.Tag, String)
        ' In VB a Nothing string equals "", so category headers and the placeholder, which have no
        ' Tag, exit here.
        If tag = "" Then Exit Sub
        Try
            ' Blank resets the model and name and disables sharing; an already open preview is
            ' left as it is.
            If tag = "blank" Then
                _model = "" : _baseName = ""
                lblDescCap.Text = "어떤 양식이 필요하십니까? — 통째로 설명해 주십시오"
                lblStatus.Text = "예) ""학부모 총회 안내문 — 위에 학교명 크게, 학사일정 표, 아래에 담임 이름"""
                btnShare.Enabled = False
                Exit Sub
            End If
            ' The wait cursor is restored in Finally, including on the early Exit Sub paths below.
            Cursor = Cursors.WaitCursor
            Dim 시작 As String = ""
            Dim 이름 As String = e.Node.Text
            If tag.StartsWith("stock:") Then
                ' 표준양식 — 자료가 이미 있으면 우리 양식으로 — 비어 있으면 거르고 안내
                시작 = StockFormCatalog.모델만들기(tag.Substring("stock:".Length), AppSettings.gHaknyun, AppSettings.gBan)
                ' An empty model from the catalog means the class's data has not been entered yet,
                ' so nothing is applied.
                If 시작 = "" Then
                    lblStatus.Text = "「" & 이름 & "」을(를) 만들 자료가 아직 없습니다 — 해당 자료를 먼저 입력해 주십시오."
                    Exit Sub
                End If
            ElseIf tag.StartsWith("box:") Then
                Dim id = 0
                ' A non-numeric id leaves 시작 as "", which exits at the next check.
                If Integer.TryParse(tag.Substring("box:".Length), id) Then
                    시작 = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get양식함(id)
                End If
                If 시작 = "" Then Exit Sub
            End If
            시작점적용(시작, 이름)
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Shared by tree selection and the imported-form path, this opens the preview at once so the
    ''' user sees the starting layout before asking for changes.
    ''' </summary>
    Private Sub 시작점적용(ByVal model As String, ByVal 이름 As String)
        _model = model
        _baseName = 이름
        lblDescCap.Text = "무엇을 바꿀까요? — 「" & 이름 & "」에서 시작합니다"
        lblStatus.Text = "지금 모습은 미리보기 창에 있습니다. 그대로 써도 되고, 바꿀 점을 적어 AI에 맡겨도 됩니다."
        btnShare.Enabled = True
        ' 선택 시 곧바로 미리보기가 떠, 원본 모양을 보고 결정합니다.
        미리보기열기()
    End Sub

    ' ── 입력창(설명+그림) 문서에서 설명텍스트와 그림들을 끌어냄 ──
    ' 글·그림을 문서 순서대로 잇고 그림 자리에 [그림n] 표식을 둔다.
    Private Function 문서추출() As Tuple(Of String, List(Of String))
        ' Walks the document in position order, copying the text between images and putting a
        ' numbered [그림n] marker where each image sits. The base64 list order therefore matches the
        ' marker numbers.
        Dim doc = txtDesc.Document
        ' 글·그림을 이어 읽되, 그림 자리에 [그림n] 순서 표식. 그림 목록은 순서대로 별도로 모음.
        Dim imgs As New List(Of DocumentImage)
        For Each im As DocumentImage In doc.Images : imgs.Add(im) : Next
        ' Sorting by start position makes marker n refer to the nth image in the text, whatever
        ' order doc.Images returns them in.
        imgs.Sort(Function(a, b) a.Range.Start.ToInt().CompareTo(b.Range.Start.ToInt()))
        Dim sb As New System.Text.StringBuilder
        Dim v As New List(Of String)
        Dim prev = doc.Range.Start.ToInt()
        For k = 0 To imgs.Count - 1
            Dim at = imgs(k).Range.Start.ToInt()
            ' Text before the image is copied only when there is a gap, so adjacent images give
            ' consecutive markers.
            If at > prev Then sb.Append(doc.GetText(doc.CreateRange(prev, at - prev)))
            sb.Append(String.Format("[그림{0}]", k + 1))
            ' Max keeps the cursor from moving backward if image ranges overlap, so no text is
            ' copied twice.
            prev = System.Math.Max(prev, imgs(k).Range.End.ToInt())
            v.Add(그림base64(imgs(k).Image.NativeImage))
        Next
        ' 본문 끝까지 남은 글을 붙인다.
        Dim remaining = doc.Range.End.ToInt() - prev
        If remaining > 0 Then sb.Append(doc.GetText(doc.CreateRange(prev, remaining)))
        ' Trimming makes a document with only whitespace around images count as an empty
        ' description in btnMake_Click.
        Return Tuple.Create(sb.ToString().Trim(), v)
    End Function

    ' 그림을 장변 1568 이하로 축소해 PNG base64로.
    Private Shared Function 그림base64(ByVal src As System.Drawing.Image) As String
        ' The scale is capped at 1, so images are only shrunk. For example, 3136x2000 gives s=0.5
        ' and becomes 1568x1000, while 1000x800 stays the same size.
        Dim s = System.Math.Min(1.0, 1568.0 / System.Math.Max(src.Width, src.Height))
        ' Max(1, …) keeps each side at least one pixel for extremely thin images.
        Dim W = System.Math.Max(1, CInt(src.Width * s)), H = System.Math.Max(1, CInt(src.Height * s))
        Using dst As New System.Drawing.Bitmap(W, H)
            Using g = System.Drawing.Graphics.FromImage(dst)
                g.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
                g.DrawImage(src, 0, 0, W, H)
            End Using
            Using ms As New System.IO.MemoryStream
                dst.Save(ms, System.Drawing.Imaging.ImageFormat.Png)
                Return Convert.ToBase64String(ms.ToArray())
            End Using
        End Using
    End Function

    Private Sub btnMake_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnMake.Click
        If _busy Then Exit Sub
        Dim picked = 문서추출()
        Dim desc = picked.Item1, imgs = picked.Item2
        ' More than three images are rejected before any request is made.
        If imgs.Count > 3 Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "그림은 3장까지 붙일 수 있습니다." & vbCrLf & "본문에서 그림을 지워 3장 이하로 줄여 주세요.", Me.Text) : Exit Sub
        ' 설명이 비어도 그림을 붙여 자연어로 짚어 주면 된다(사용자 명) — 그림만 있을 때 기본 지시문.
        If desc = "" AndAlso imgs.Count > 0 Then desc = "붙인 그림에 표시한 대로 고쳐 주세요."
        ' With no text and no images, the message depends on whether a starting model exists,
        ' pointing to selection or to describing changes.
        If desc = "" Then
            If _model = "" Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "왼쪽에서 시작할 양식을 고르거나," & vbCrLf & "어떤 양식이 필요한지 적어 주세요.", Me.Text)
            Else
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "무엇을 바꿀지 적어 주세요." & vbCrLf & "그대로 쓰시려면 [양식함에 보관]하거나 미리보기에서 바로 뽑으면 됩니다.", Me.Text)
            End If
        Else
            생성하기(desc, _model, If(_model = "", "만드는 중입니다… (수십 초 걸릴 수 있습니다)", "고치는 중입니다… (수십 초 걸릴 수 있습니다)"), imgs)
        End If
    End Sub

    ''' <summary>
    ''' Sends the description, the current model ("" means build from scratch) and the images to the
    ''' service. The result is then applied on the UI thread.
    ''' </summary>
    Private Sub 생성하기(ByVal desc As String, ByVal baseModel As String, ByVal 안내 As String, Optional ByVal imgs As List(Of String) = Nothing)
        _busy = True
        btnMake.Enabled = False
        lblStatus.Text = 안내
        If imgs Is Nothing Then imgs = New List(Of String)
        ' The blocking call runs off the UI thread; LastFormError is read right after it on the
        ' same worker, before any UI work.
        Task.Run(Sub()
                     Dim r = DevExpress.WindowsMailClient.Win.Services.EduApiClient.FormGenerate(desc, baseModel, imgs)
                     Dim err = DevExpress.WindowsMailClient.Win.Services.EduApiClient.LastFormError
                     Try
                         ' UI changes are marshalled with BeginInvoke; if that call throws, the
                         ' exception is swallowed and the result is dropped.
                         BeginInvoke(New System.Action(Sub()
                                                           _busy = False
                                                           btnMake.Enabled = True
                                                           ' A Nothing tuple or an empty model is treated as
                                                           ' failure; `_model` is kept and only the status
                                                           ' shows the error.
                                                           If r Is Nothing OrElse (r.Item1 Is Nothing OrElse r.Item1 = "") Then
                                                               lblStatus.Text = "만들지 못했습니다: " & err
                                                           Else
                                                               ' The new model replaces the old one, so the next
                                                               ' request revises this result rather than the
                                                               ' original.
                                                               _model = r.Item1
                                                               lblStatus.Text = "다 만들었습니다" & If(r.Item2 IsNot Nothing AndAlso r.Item2 <> "", " — " & r.Item2, "") _
                                                                   & " · 미리보기를 확인하고, 더 바꿀 점이 있으면 다시 적으십시오."
                                                               lblDescCap.Text = "무엇을 더 바꿀까요?"
                                                               ' 만든 모습은 미리보기 창에 자동으로 올라온다 — 거기서 내보내거나, 이 창에 더 바꿀 점을 다시 적으면 됩니다.
                                                               btnShare.Enabled = True
                                                               ' Setting Text to "" also removes pasted images, so
                                                               ' the next extraction starts empty.
                                                               txtDesc.Text = "" ' 이미 반영됨 — 다음 지시를 받으려고 창을 비웁니다.
                                                               ' 만들었으면 미리보기를 바로 새로고침한다.
                                                               미리보기열기()
                                                           End If
                                                       End Sub))
                     Catch
                     End Try
                 End Sub)
    End Sub

    ''' <summary>
    ''' Builds the document from `_model` for the class stored in settings and a fixed "1학기", writes
    ''' it as an HTML file, and opens a new preview window. The preview is wired with callbacks that
    ''' export to HWPX or DOCX.
    ''' </summary>
    Private Sub 미리보기열기()
        If _model = "" Then Exit Sub
        Dim haknyun = AppSettings.gHaknyun, ban = AppSettings.gBan
        Dim doc = FormSlotFiller.Build(_model, haknyun, ban, "1학기")
        If doc Is Nothing Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "양식을 그리지 못했습니다. 바꿀 점을 적어 다시 만들어 보십시오.", Me.Text) : Exit Sub
        Dim 이름 = 모델이름또는("AI 양식")
        Dim html = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "AI양식_미리보기.html")
        ' An empty path from the HTML writer is treated as failure and stops here, before the old
        ' preview is closed.
        If DocModelHtml.Write(doc, 이름, html) = "" Then Exit Sub
        Try
            ' A failure while closing the old preview is ignored so the new one still opens.
            If _pv IsNot Nothing AndAlso Not _pv.IsDisposed Then _pv.Close()
        Catch
        End Try
        Dim pv As New OutputPreviewForm
        pv.Setup(이름, html, "")
        Dim 갈래 = 모델갈래()
        ' The default category "자유" maps to an empty gallery kind.
        pv.GalleryKind = If(갈래 = "자유", "", 갈래)
        ' The callbacks ignore their argument and capture this name and window; the export
        ' rebuilds from `_model` at click time.
        pv.MakeHwp = Function(tag) 한글로(이름, pv)
        pv.MakeDocx = Function(tag) 워드로(이름)
        pv.Show(Me)
        _pv = pv
    End Sub

    ''' <summary>
    ''' Exports call this instead of reusing the preview's document, so they always reflect the
    ''' current `_model`.
    ''' </summary>
    Private Function 문서다시() As Hwpx문서
        Return FormSlotFiller.Build(_model, AppSettings.gHaknyun, AppSettings.gBan, "1학기")
    End Function

    Private Function 한글로(ByVal 이름 As String, ByVal owner As Form) As String
        Dim doc = 문서다시()
        If doc Is Nothing Then Return ""
        Dim out = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
        ' A second-resolution timestamp in the file name keeps successive exports from overwriting
        ' each other.
        Dim path = System.IO.Path.Combine(out, 파일이름(이름) & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").hwpx")
        Dim saved = HwpxWriter.Write(doc, path)
        If saved <> "" Then
            ' The saved file is opened with its associated program, and failure to launch is
            ' ignored; the path is still returned.
            Try : Process.Start(saved) : Catch : End Try
        End If
        Return saved
    End Function

    Private Function 워드로(ByVal 이름 As String) As String
        Dim doc = 문서다시()
        If doc Is Nothing Then Return ""
        Dim out = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
        Dim path = System.IO.Path.Combine(out, 파일이름(이름) & "(" & DateTime.Now.ToString("yyyy-MM-dd-HHmmss") & ").docx")
        ' Unlike the HWPX export, the DOCX file is only written and not opened.
        Return DocxWriter.Write(doc, path)
    End Function

    ''' <summary>
    ''' Replaces each invalid file-name character with "_" (for example "a/b" becomes "a_b"); a
    ''' Nothing or blank name falls back to "양식".
    ''' </summary>
    Private Shared Function 파일이름(ByVal s As String) As String
        Dim x = If(s, "양식")
        For Each c In System.IO.Path.GetInvalidFileNameChars() : x = x.Replace(c, "_"c) : Next
        Return If(x.Trim() = "", "양식", x.Trim())
    End Function

    ''' <summary>
    ''' Name priority is the model's own name, then the starting point's name, then the given
    ''' default.
    ''' </summary>
    Private Function 모델이름또는(ByVal dft As String) As String
        Dim n = FormSlotFiller.모델이름(_model)
        If n <> "" Then Return n
        Return If(_baseName <> "", _baseName, dft)
    End Function

    ''' <summary>
    ''' Reads the top-level "갈래" string from the model JSON. A parse error, a missing property or a
    ''' non-string value gives "자유".
    ''' </summary>
    Private Function 모델갈래() As String
        Try
            Using doc = System.Text.Json.JsonDocument.Parse(_model)
                Dim el As System.Text.Json.JsonElement = Nothing
                If doc.RootElement.TryGetProperty("갈래", el) AndAlso el.ValueKind = System.Text.Json.JsonValueKind.String Then Return If(el.GetString(), "자유")
            End Using
        Catch
        End Try
        Return "자유"
    End Function

    ''' <summary>
    ''' Saves to the server first, then always to the local box with the returned id, or 0 when the
    ''' server gave none. Either way the tree is rebuilt so the box shows the new entry.
    ''' </summary>
    Private Sub btnShare_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnShare.Click
        If _model = "" Then Exit Sub
        ' When the model has no name, the trimmed description text becomes the fallback name.
        Dim 이름 = 모델이름또는(txtDesc.Text.Trim())
        Cursor = Cursors.WaitCursor
        Try
            Dim id = DevExpress.WindowsMailClient.Win.Services.EduApiClient.FormShareSave(이름, txtDesc.Text.Trim(), 모델갈래(), _model)
            ' A local save failure is swallowed, so the status below reports only the server
            ' result.
            Try : DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Save양식함(이름, 모델갈래(), _model, If(id.HasValue, id.Value, 0)) : Catch : End Try
            목록채우기()
            ' No id from the server means the entry is stored only locally, and the last error, if
            ' any, is shown in brackets.
            If Not id.HasValue Then
                lblStatus.Text = "지금은 목록에 올리지 못해 내 양식으로만 저장했습니다" & If(DevExpress.WindowsMailClient.Win.Services.EduApiClient.LastFormError <> "", "(" & DevExpress.WindowsMailClient.Win.Services.EduApiClient.LastFormError & ")", "") & " — 연결되면 다시 확정해 주십시오."
            Else
                lblStatus.Text = "「" & 이름 & "」을(를) 「선생님들이 만든 양식」에 올렸습니다. 내 양식으로도 저장했습니다."
            End If
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClose_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnClose.Click
        Close()
    End Sub

End Class
End Namespace
