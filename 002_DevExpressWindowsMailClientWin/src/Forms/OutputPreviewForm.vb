' Shows a generated output document as HTML inside an embedded WebView2. From there the user can
' export it to .hwpx or .docx, insert it into an open HWP document, or upload it as a web link.
' The host assigns the delegate properties and calls Setup before showing the form. The form can
' also be docked into a host control taken from the shared 담을자리 slot when it is constructed. A
' collapsible sidebar lists shared and locally saved form models; choosing one, or having the AI
' rework one, renders a temporary preview and sets _galleryModel, which switches every export
' button from the delegate path to the model path. Navigation by the page's location hash picks
' which screen tag the delegates build, filtered through TagMap and the no-template checks.
Imports System.IO
Imports Microsoft.Web.WebView2.Core
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    ''' <summary>
    ''' 출력물 HTML을 창 안(WebView2)에 보여 주는 미리보기 폼.
    ''' 보이는 그대로 한글(.hwpx) / 워드(.docx)로 내보내거나, 열린 한글에 넣거나, 웹 링크로 올린다.
    ''' </summary>
    Public Class OutputPreviewForm

        ' 다음에 만들 미리보기 폼을 넣을 자리(창 안 미리보기용).
        Public Shared 담을자리 As Control = Nothing

        ''' <summary>태그 → 한글(HWP) 파일을 만들어 여는 함수.</summary>
        Public Property MakeHwp As Func(Of String, String)

        ''' <summary>태그 → 그 화면의 미리보기 HTML 파일 경로를 만드는 함수(화면 태그가 바뀌면 다시 그린다).</summary>
        Public Property MakeHtml As Func(Of String, String)

        ''' <summary>태그 → 워드(.docx) 파일을 만들고 그 경로를 돌려주는 함수.</summary>
        Public Property MakeDocx As Func(Of String, String)

        ''' <summary>보이는 화면 태그 → 변환에 쓸 태그. 비어 있지 않으면 여기 없는 태그는 기본 태그로 바꾼다.</summary>
        Public Property TagMap As Dictionary(Of String, String)

        ''' <summary>한글 양식이 없는 화면 태그 목록.</summary>
        Public Property NoTemplateTags As HashSet(Of String)

        ''' <summary>태그를 받아 한글 양식이 없는 화면이면 True 를 돌려주는 함수.</summary>
        Public Property NoTemplateWhen As Func(Of String, Boolean)

        ''' <summary>링크 만들기에 쓰는 문서 종류·학년·반. 종류가 비어 있으면 링크 버튼을 감춘다.</summary>
        Public Property DocKind As String = ""
        ''' <summary>
        ''' Grade values outside 1..6 and class values below 1 make the gallery fall back to the
        ''' app-wide settings. Both values are also sent unchanged when upload addresses are
        ''' requested for the web link.
        ''' </summary>
        Public Property DocGrade As Integer = 0
        Public Property DocBan As Integer = 0

        '==== AI 양식 사이드바(출력물 모양 바꾸기) ====
        ''' <summary>지금 문서의 갈래. 안 주면 DocKind 에서 짐작한다.</summary>
        Public Property GalleryKind As String = ""

        ''' <summary>태그 → 지금 문서의 Hwpx문서(AI 양식·이어 넣기용).</summary>
        Public Property MakeDoc As Func(Of String, Hwpx문서)

        ''' <summary>
        ''' Path of the HTML currently shown. Tag navigation, gallery previews and 원래대로 all replace
        ''' it, and the web link upload reads whatever file it names at that moment.
        ''' </summary>
        Private _htmlPath As String = ""
        ''' <summary>
        ''' Tag passed to Setup. It is used whenever the page hash is empty, or when TagMap is
        ''' non-empty and has no entry for the hash.
        ''' </summary>
        Private _defaultTag As String = ""
        ''' <summary>
        ''' Last tag for which MakeHtml built a page. It is seeded with _defaultTag once WebView2 is
        ''' ready, and only when MakeHtml is set.
        ''' </summary>
        Private _viewTag As String = ""
        ''' <summary>
        ''' Incremented before each re-navigation and appended as ?v=N, so each reload of a reused
        ''' file path gets a URL that differs from the previous one.
        ''' </summary>
        Private _reloadTick As Integer = 0

        ''' <summary>
        ''' Captured once in 사이드바준비 from _htmlPath at Shown time. Later tag navigation does not
        ''' update it, so 원래대로 returns to this file and re-applies the current _viewTag as the hash.
        ''' </summary>
        Private _origHtml As String = ""          ' 갤러리 전의 원래 문서 파일(되돌리기용)
        ''' <summary>
        ''' When non-empty, a gallery or AI model is active. This routes HWP, DOCX and append
        ''' through the model path and stops OnSourceChanged from rebuilding pages.
        ''' </summary>
        Private _galleryModel As String = ""      ' 지금 보여 주는 양식 모델 JSON(확정·출력용)
        Private _galleryName As String = ""
        Private _galleryKindNow As String = ""    ' 사이드바 목록을 채울 때 쓰는 갈래
        ''' <summary>
        ''' Expanded sidebar width, read from the designer value before the panel is collapsed to 34
        ''' logical units. The expand toggle restores it.
        ''' </summary>
        Private _sideWidth As Integer = 0         ' 펼쳤을 때 폭
        ''' <summary>
        ''' Set while an AI request is running. It blocks a second request and any gallery selection
        ''' until the UI callback clears it.
        ''' </summary>
        Private _aiBusy As Boolean = False
        ''' <summary>
        ''' Cached document built by MakeDoc, paired with _공식원본태그, the tag it was built for. Both
        ''' 모델문서 and 공식모델뽑기 rebuild the cache when the effective tag differs.
        ''' </summary>
        Private _공식원본 As Hwpx문서 = Nothing
        Private _공식원본태그 As String = ""
        ''' <summary>
        ''' Host captured from 담을자리 during construction. The first Show call consumes it and clears
        ''' it.
        ''' </summary>
        Private _담길자리 As Control = Nothing
        Private _확대중 As Boolean = False

        Public Sub New()
            InitializeComponent()
            ' Case-insensitive comparers, so screen tags that differ only in letter case hit the
            ' same map entry and the same no-template entry.
            TagMap = New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            NoTemplateTags = New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' 버튼 표시·둥근 모양·사이드바는 레이아웃이 끝난 Shown 시점에 잡는다.
            AddHandler Me.Shown, Sub(s, ev)
                                     ' Properties can only be assigned after the constructor
                                     ' returns, so button visibility is decided here, once the
                                     ' host has set DocKind and the delegates.
                                     btnWebLink.Visible = DocKind <> ""
                                     btnDocx.Visible = (MakeDocx IsNot Nothing)
                                     btnHwpOpen.Visible = (MakeHwp IsNot Nothing)
                                     ' Radius 17 gives an arc diameter of 34. On a button shorter
                                     ' than 34 px the diameter clamps to its height, so the ends
                                     ' become full half-circles.
                                     For Each b In {btnHwpOpen, btnDocx, btnWebLink, btnHwpAppend}
                                         RoundControl(b, 17)
                                     Next
                                     머리줄배치()
                                     사이드바준비()
                                 End Sub
            ' 머리줄배치 first re-shows the web link and append buttons. Because of that, buttons
            ' hidden at a narrow width come back when the header grows again.
            AddHandler pnlHeader.Resize, Sub(s, ev) 머리줄배치()
            Try
                ' Read-and-clear of the shared slot. A disposed host is ignored. Only the flags
                ' are set here; the form is actually added to the host later, in Show through
                ' 자리에넣기.
                Dim holder = 담을자리
                OutputHubForm.미리보기로그("013 생성 — 담을자리=" & If(holder Is Nothing, "(없음)", holder.Name))
                If holder IsNot Nothing AndAlso Not holder.IsDisposed Then
                    담을자리 = Nothing
                    _담길자리 = holder
                    Me.TopLevel = False
                    Me.FormBorderStyle = FormBorderStyle.None
                    Me.Dock = DockStyle.Fill
                End If
            Catch
            End Try
        End Sub

        '==== 머리줄: 버튼을 오른쪽부터 놓고, 제목과 겹치면 링크·이어 넣기 버튼부터 감춘다 ====
        Private Sub 머리줄배치()
            Try
                If lblTitle Is Nothing OrElse pnlHeader Is Nothing Then Return
                ' Buttons are packed leftward from an 18 px right margin.
                Dim rightEdge = pnlHeader.Width - 18
                ' Buttons are dropped in this order when space runs out: the web link first, then
                ' the append button.
                Dim hideOrder As Button() = {btnWebLink, btnHwpAppend}
                If btnWebLink IsNot Nothing Then btnWebLink.Visible = DocKind <> ""
                ' The append button follows MakeHwp here, even though the append handler itself
                ' works from MakeDoc or a gallery model.
                If btnHwpAppend IsNot Nothing Then btnHwpAppend.Visible = (MakeHwp IsNot Nothing)
                Dim hidden = 0
                ' Each pass lays out the visible buttons right to left with 12 px gaps. If the
                ' leftmost button comes within 16 px of the title, the next button in hideOrder is
                ' hidden and the layout retries. Example: header 800 wide, four 100 px buttons,
                ' title ending at 400. The lefts are 682, 570, 458 and 346; 346 < 416, so the web
                ' link is hidden. The retry gives 682, 570, 458, and 458 ≥ 416 ends the loop.
                Do
                    Dim x = rightEdge
                    Dim leftmost = rightEdge
                    For Each b In New Button() {btnDocx, btnHwpOpen, btnHwpAppend, btnWebLink}
                        If b Is Nothing OrElse Not b.Visible Then Continue For
                        x -= b.Width
                        b.Left = x
                        b.Top = (pnlHeader.Height - b.Height) \ 2
                        leftmost = x
                        x -= 12
                    Next
                    ' After two hides the loop stops even if the buttons still overlap the title.
                    If leftmost >= lblTitle.Right + 16 OrElse hidden >= hideOrder.Length Then Exit Do
                    If hideOrder(hidden) IsNot Nothing Then hideOrder(hidden).Visible = False
                    hidden += 1
                Loop
                ' The subtitle is hidden when docked. Otherwise it sits 14 px right of the title
                ' and shows only if it ends more than 12 px before the leftmost visible button.
                If lblSub IsNot Nothing Then
                    If Not Me.TopLevel Then
                        lblSub.Visible = False
                    Else
                        lblSub.Left = lblTitle.Right + 14
                        Dim limit = pnlHeader.Width
                        For Each b In New Button() {btnWebLink, btnHwpAppend, btnHwpOpen, btnDocx}
                            If b IsNot Nothing AndAlso b.Visible Then limit = Math.Min(limit, b.Left)
                        Next
                        lblSub.Visible = lblSub.Right < limit - 12
                    End If
                End If
            Catch
            End Try
        End Sub

        ' 양식함 갈래 → 모양만 고치는 모델 갈래. 못 짐작하면 "".
        Friend Shared Function 갤러리갈래(dk As String) As String
            ' Case-sensitive match on the document kind, with Nothing treated as empty. Any other
            ' value returns "", so the caller falls back to the '공식' kind or skips the sidebar.
            Select Case If(dk, "")
                Case "basic" : Return "시간표"
                Case "haksa" : Return "학사"
                Case "hangsa", "hangsaall" : Return "행사"
                Case "jindonotice" : Return "진도"
            End Select
            Return ""
        End Function

        ' 갤러리 샘플에 쓸 학년·반 — 문서에 정해진 것이 없으면 앱 기준(최소 1).
        Private Function 갤러리학년() As Integer
            ' A grade is accepted only in 1..6; otherwise the app setting is used, raised to at
            ' least 1. Example: DocGrade 0 with a setting of 0 gives 1.
            Return If(DocGrade >= 1 AndAlso DocGrade <= 6, DocGrade, Math.Max(1, AppSettings.gHaknyun))
        End Function
        Private Function 갤러리반() As Integer
            ' Class has no upper bound: any DocBan of 1 or more is used as given.
            Return If(DocBan >= 1, DocBan, Math.Max(1, AppSettings.gBan))
        End Function

        Private Sub 사이드바준비()
            Try
                ' An explicit GalleryKind wins over the mapping from DocKind.
                _galleryKindNow = If(GalleryKind <> "", GalleryKind, 갤러리갈래(DocKind))
                ' 갈래를 못 짐작해도 MakeDoc 가 있으면 AI 칸을 쓸 수 있게 '공식' 갈래로 연다.
                If _galleryKindNow = "" AndAlso MakeDoc Is Nothing Then Exit Sub
                If _galleryKindNow = "" Then _galleryKindNow = "공식"
                ' Snapshot of the page shown at Shown time. If Setup has not run before showing,
                ' this is empty and 원래대로 does nothing.
                _origHtml = _htmlPath
                ' Read before the collapse below overwrites the width.
                _sideWidth = pnlSide.Width
                pnlSide.Visible = True
                사이드바채우기()
                ' 처음 나타날 때는 접힌 상태로 — 화살표(▶)만 보이게 해 둔다.
                tvForms.Visible = False
                pnlAi.Visible = False
                ' LogicalToDeviceUnits scales the 34-unit collapsed strip for the current DPI.
                pnlSide.Width = LogicalToDeviceUnits(34)
                btnSideToggle.Text = "▶"
                If MakeDoc IsNot Nothing Then
                    lblAiStatus.Text = "지금 문서를 그대로 고칠 수 있습니다." & vbCrLf _
                        & "예) 제목을 크게 · 비고 칸 넓게" & vbCrLf _
                        & "※ 모양만 — 자료는 그대로입니다."
                End If
            Catch
            End Try
        End Sub

        ' 사이드바를 접었다 펼친다.
        Private Sub OnSideToggle(sender As Object, e As EventArgs) Handles btnSideToggle.Click
            ' The collapsed or expanded state is read from tvForms.Visible rather than from a
            ' separate flag.
            Dim 펴기 = Not tvForms.Visible
            If 펴기 Then
                tvForms.Visible = True
                pnlAi.Visible = True
                pnlSide.Width = _sideWidth
                btnSideToggle.Text = "◀ 양식 접기"
            Else
                tvForms.Visible = False
                pnlAi.Visible = False
                pnlSide.Width = LogicalToDeviceUnits(34)
                btnSideToggle.Text = "▶"
            End If
        End Sub

        ' 갤러리 목록: '원래대로' + 선생님들이 만든 양식(서버 공유 목록과 이 컴퓨터의 내 양식).
        Private Sub 사이드바채우기()
            Try
                tvForms.BeginUpdate()
                tvForms.Nodes.Clear()
                Dim 글틀 = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                ' The "orig" tag is the value AfterSelect recognises as revert. The group node has
                ' no tag, so selecting it does nothing.
                Dim orig = tvForms.Nodes.Add("↩ 원래대로")
                orig.Tag = "orig" : orig.NodeFont = 글틀
                Dim share = tvForms.Nodes.Add("선생님들이 만든 양식")
                share.NodeFont = 글틀 : share.ForeColor = Color.FromArgb(40, 60, 90)
                ' 목록이 도착할 때까지 자리를 깔아 둔다.
                Dim msgHold = share.Nodes.Add("(불러오는 중…)")
                msgHold.ForeColor = Color.FromArgb(150, 160, 172)
                tvForms.ExpandAll()
                orig.EnsureVisible()
            Finally
                tvForms.EndUpdate()
            End Try

            ' 목록은 백그라운드에서 받고, 그리기는 UI 스레드에서 한다.
            Task.Run(Sub()
                         Dim shareRows As System.Data.DataTable = Nothing
                         ' Each source's failure is swallowed and leaves Nothing. A missing server
                         ' table shows the "visible once connected" note; a missing local table
                         ' simply adds nothing.
                         Try : shareRows = EduApiClient.FormShareList(_galleryKindNow, False) : Catch : End Try
                         Dim localRows As System.Data.DataTable = Nothing
                         Try : localRows = EasyEduDb.List양식함() : Catch : End Try
                         Try
                             ' Tree updates are marshalled to the UI thread. If the form's handle
                             ' is already gone, the resulting exception is swallowed.
                             BeginInvoke(Sub() 공유목록그리기(shareRows, localRows))
                         Catch
                         End Try
                     End Sub)
        End Sub

        ' 공유 목록(서버 순서) + 내 양식을 '선생님들이 만든 양식' 아래에 채운다.
        Private Sub 공유목록그리기(dt As System.Data.DataTable, 로컬 As System.Data.DataTable)
            Try
                Dim share As TreeNode = Nothing
                ' The group is found by its label text, so that text must match the label created
                ' in 사이드바채우기.
                For Each nd As TreeNode In tvForms.Nodes
                    If nd.Text = "선생님들이 만든 양식" Then share = nd : Exit For
                Next
                If share Is Nothing Then Return
                tvForms.BeginUpdate()
                share.Nodes.Clear()
                ' Every server id is recorded before the kind filter. A local row whose 서버번호
                ' matches any listed id, of any kind, is therefore skipped.
                Dim pickedIds As New HashSet(Of Integer)
                If dt IsNot Nothing Then
                    For Each row As System.Data.DataRow In dt.Rows
                        Dim fid = Convert.ToInt32(row("id"))
                        pickedIds.Add(fid)
                        ' 이 문서의 갈래 양식만 보여 준다.
                        If row("kind").ToString() <> _galleryKindNow Then Continue For
                        Dim nd = share.Nodes.Add(row("name").ToString())
                        ' The title row and the detail row carry the same "share:" tag, so
                        ' clicking either one loads the same model.
                        nd.Tag = "share:" & fid
                        nd.ToolTipText = row("user").ToString() & " · " & row("sido").ToString() & " " & row("school").ToString() & " · 받은횟수 " & row("down").ToString()
                        ' 만든 사람과 학교는 한 줄 아래에 따로 보여 준다.
                        Dim sub2 = share.Nodes.Add("    " & row("user").ToString() & " · " & row("school").ToString() & " · 받음 " & row("down").ToString())
                        sub2.Tag = "share:" & fid
                        sub2.ForeColor = Color.FromArgb(130, 142, 155)
                    Next
                Else
                    ' 서버 목록을 받지 못했을 때는 연결되면 채워진다는 말을 남겨 둔다.
                    Dim msg = share.Nodes.Add("연결되면 선생님들이 만든 양식이 보입니다")
                    msg.ForeColor = Color.FromArgb(150, 160, 172)
                End If
                If 로컬 IsNot Nothing Then
                    ' 내 양식은 이 갈래 것만, 이미 서버 목록에 있는 것은 건너뛴다.
                    For Each row As System.Data.DataRow In 로컬.Rows
                        If row("갈래").ToString() <> _galleryKindNow Then Continue For
                        Dim srvId = 0
                        ' A non-numeric or null 서버번호 becomes 0, which means the local entry is
                        ' never treated as already listed on the server.
                        Try : srvId = Convert.ToInt32(row("서버번호")) : Catch : End Try
                        If srvId > 0 AndAlso pickedIds.Contains(srvId) Then Continue For
                        Dim nd = share.Nodes.Add(row("이름").ToString() & " · 내 양식(이 컴퓨터)")
                        nd.Tag = "box:" & row("id").ToString()
                        nd.ForeColor = Color.FromArgb(70, 90, 115)
                    Next
                End If
                ' This message only appears when the server returned a table and nothing matched.
                ' A missing table has already added its own note, so the count is not zero then.
                If share.Nodes.Count = 0 Then
                    Dim msg = share.Nodes.Add("(아직 올라온 양식이 없습니다)")
                    msg.ForeColor = Color.FromArgb(150, 160, 172)
                End If
                share.Expand()
            Catch
            Finally
                tvForms.EndUpdate()
            End Try
        End Sub

        ' 갤러리 항목을 누르면 지금 문서 자료로 채워진 그 양식 모양을 보여 준다.
        Private Sub tvForms_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles tvForms.AfterSelect
            ' Selections are ignored while an AI request is running, so a preview cannot be
            ' swapped mid-request.
            If _aiBusy Then Exit Sub
            Dim t As String = TryCast(e.Node.Tag, String)
            ' Nodes without a string tag (headings, placeholders, messages) are ignored.
            If If(t, "") = "" Then Exit Sub
            If t = "orig" Then
                원래대로()
                Exit Sub
            End If
            Cursor = Cursors.WaitCursor
            Try
                Dim model As String = ""
                Dim 이름 = e.Node.Text
                If t.StartsWith("stock:") Then
                    ' 미리 그려 둔 공식 양식: 고른 것 그대로 이 학교 자료로 채운다.
                    model = StockFormCatalog.모델만들기(t.Substring("stock:".Length), 갤러리학년(), 갤러리반())
                    If model = "" Then lblAiStatus.Text = "「" & 이름 & "」을(를) 만들 자료가 아직 없습니다 — 해당 자료를 먼저 입력해 주십시오." : Exit Sub
                ElseIf t.StartsWith("share:") Then
                    ' 공유 양식: 서버에서 모델을 받는다.
                    Dim fid = 0
                    If Not Integer.TryParse(t.Substring("share:".Length), fid) Then Exit Sub
                    ' The fetch runs synchronously on the UI thread under the wait cursor. Item1
                    ' is the model JSON, and a non-empty Item2 replaces the node text as the
                    ' display name.
                    Dim got = EduApiClient.FormShareGet(fid)
                    If got Is Nothing OrElse (If(got.Item1, "") = "") Then lblAiStatus.Text = "양식을 받지 못했습니다 — 인터넷 연결을 확인해 주십시오." : Exit Sub
                    model = got.Item1
                    If (If(got.Item2, "")) <> "" Then 이름 = got.Item2
                ElseIf t.StartsWith("box:") Then
                    Dim bid = 0
                    If Not Integer.TryParse(t.Substring("box:".Length), bid) Then Exit Sub
                    model = EasyEduDb.Get양식함(bid)
                    If (If(model, "")) = "" Then Exit Sub
                    ' Removes the suffix added when the list was built. Example: "주간표 · 내 양식(이
                    ' 컴퓨터)" becomes "주간표". Because the test is cut > 0, a name that starts with
                    ' the suffix is kept whole.
                    Dim cut = 이름.LastIndexOf(" · 내 양식")
                    If cut > 0 Then 이름 = 이름.Substring(0, cut)
                Else
                    Exit Sub
                End If
                갤러리적용(model, 이름)
            Catch
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        ' AI 모델 → Hwpx문서. '자료자리'가 있는 모델은 공식 원본 문서에 입혀 읽고,
        ' 그렇지 않거나 못 읽으면 자리채움 경로로 만든다.
        Private Function 모델문서(model As String) As Hwpx문서
            ' Only models containing a 자료자리 key are laid over the official document. The official
            ' document is built lazily and kept for later calls on the same tag.
            If (If(model, "")).Contains("""자료자리""") Then
                ' Rebuilds the official document only when none is cached or the effective tag
                ' (_viewTag, else _defaultTag) has changed. A build failure leaves Nothing, which
                ' is passed on to 읽기.
                If MakeDoc IsNot Nothing AndAlso (_공식원본 Is Nothing OrElse _공식원본태그 <> If(_viewTag <> "", _viewTag, _defaultTag)) Then
                    Try
                        _공식원본태그 = If(_viewTag <> "", _viewTag, _defaultTag)
                        _공식원본 = MakeDoc.Invoke(_공식원본태그)
                    Catch
                        _공식원본 = Nothing
                    End Try
                End If
                Dim 갈아 = DocModelJson.읽기(model, _공식원본)
                ' When 읽기 yields Nothing, the slot-filling path below is used instead.
                If 갈아 IsNot Nothing Then Return 갈아
            End If
            ' Slot filling always uses the gallery grade, the gallery class and the fixed first
            ' semester.
            Return FormSlotFiller.Build(model, 갤러리학년(), 갤러리반(), "1학기")
        End Function

        Private Sub 갤러리적용(model As String, 이름 As String)
            ' Every preview is written to the same temp file, so each new one overwrites the last.
            Dim doc = 모델문서(model)
            If doc Is Nothing Then lblAiStatus.Text = "이 양식을 그리지 못했습니다(틀이 손상됐을 수 있습니다)." : Exit Sub
            Dim 경로 = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "양식갤러리_미리보기.html")
            ' An empty return from Write means failure. State is left untouched in that case, so
            ' the previously active model stays in effect.
            If DocModelHtml.Write(doc, 이름, 경로) = "" Then lblAiStatus.Text = "미리보기를 만들지 못했습니다." : Exit Sub
            _galleryModel = model
            _galleryName = 이름
            _htmlPath = 경로
            _reloadTick += 1
            Try
                If webView.CoreWebView2 IsNot Nothing Then
                    ' State is updated even when WebView2 never initialised; only the navigation
                    ' itself is skipped.
                    webView.CoreWebView2.Navigate(New Uri(경로).AbsoluteUri & "?v=" & _reloadTick)
                End If
            Catch
            End Try
            txtFormName.Text = 이름
            ' Confirm is enabled only while a model is shown. 원래대로 disables it again.
            btnConfirm.Enabled = True
            lblAiStatus.Text = "「" & 이름 & "」 — 우리 학교 자료로 채워 보여 드립니다." & vbCrLf _
                & "바꿀 점을 적어 AI에 맡기거나, 그대로 한글·워드로 뽑아도 됩니다."
        End Sub

        Private Sub 원래대로()
            ' Does nothing when the snapshot is missing or its file has been deleted.
            If If(_origHtml, "") = "" OrElse Not File.Exists(_origHtml) Then Exit Sub
            _galleryModel = ""
            _galleryName = ""
            _htmlPath = _origHtml
            _reloadTick += 1
            Try
                If webView.CoreWebView2 IsNot Nothing Then
                    ' Re-adds the current tag as the hash. Since _galleryModel was just cleared,
                    ' OnSourceChanged then sees that hash equal to _viewTag and does not rebuild.
                    webView.CoreWebView2.Navigate(New Uri(_origHtml).AbsoluteUri & "?v=" & _reloadTick & If(_viewTag <> "", "#" & _viewTag, ""))
                End If
            Catch
            End Try
            btnConfirm.Enabled = False
            txtFormName.Text = ""
            lblAiStatus.Text = "원래 문서로 돌아왔습니다."
        End Sub

        ' 지금 보는 화면(태그)의 공식 문서를 모델 JSON으로 뽑는다(AI 고쳐 만들기의 원본).
        Private Function 공식모델뽑기() As String
            If MakeDoc Is Nothing Then Return ""
            Try
                Dim tag = If(_viewTag <> "", _viewTag, _defaultTag)
                ' Reuses the cached document when it was built for the same tag as 모델문서 uses.
                If _공식원본 Is Nothing OrElse _공식원본태그 <> tag Then
                    _공식원본 = MakeDoc.Invoke(tag)
                    _공식원본태그 = tag
                End If
                If _공식원본 Is Nothing Then Return ""
                ' The title comes from the gallery name, then the header label, then the window
                ' caption.
                Dim 제목 = If(_galleryName <> "", _galleryName, If(lblTitle.Text <> "", lblTitle.Text, Me.Text))
                Return DocModelJson.내보내기(_공식원본, 제목)
            Catch
                ' Any export failure also drops the cache, so the next call rebuilds it.
                _공식원본 = Nothing
                Return ""
            End Try
        End Function

        Private Sub OnAiMake(sender As Object, e As EventArgs) Handles btnAiMake.Click
            If _aiBusy Then Exit Sub
            Dim desc = txtAiDesc.Text.Trim()
            If desc = "" Then lblAiStatus.Text = "무엇을 바꿀지 적어 주십시오. 예) ""제목을 크게, 마지막에 확인란""" : Exit Sub
            ' 항상 '지금 문서'의 모양을 그대로 두고 고친다 — 갤러리에서 고른 양식이 없으면
            ' 지금 화면의 공식 모델을 뽑아 원본으로 쓴다.
            Dim src = _galleryModel
            If src = "" Then
                src = 공식모델뽑기()
                If src = "" Then lblAiStatus.Text = "왼쪽 목록에서 양식을 먼저 고른 뒤 고쳐 주십시오." : Exit Sub
            End If
            _aiBusy = True
            btnAiMake.Enabled = False
            lblAiStatus.Text = "다듬는 중입니다… (수십 초 걸릴 수 있습니다)"
            Task.Run(Sub()
                         Dim res = EduApiClient.FormGenerate(desc, src, Nothing)
                         ' The error text is captured in the worker before the switch to the UI
                         ' thread, and is shown in the callback that runs later.
                         Dim fail = EduApiClient.LastFormError
                         Try
                             BeginInvoke(Sub()
                                             _aiBusy = False
                                             btnAiMake.Enabled = True
                                             ' A null result or an empty model counts as failure.
                                             ' The busy flag and button are restored before either
                                             ' branch.
                                             If (If(res?.Item1, "")) = "" Then
                                                 lblAiStatus.Text = "고치지 못했습니다: " & fail
                                                 Return
                                             End If
                                             ' The name comes from the returned model, then the
                                             ' current gallery name, then a short summary of the
                                             ' request.
                                             Dim 이름 = FormSlotFiller.모델이름(res.Item1)
                                             If 이름 = "" Then 이름 = If(_galleryName <> "", _galleryName, 요약(desc))
                                             갤러리적용(res.Item1, 이름)
                                             txtAiDesc.Text = ""
                                             ' Item2, when present, is appended as an extra note
                                             ' below the success text.
                                             lblAiStatus.Text = "다 다듬었습니다 — 더 바꿀 점이 있으면 다시 적으십시오." & If((If(res.Item2, "")) <> "", vbCrLf & res.Item2, "")
                                         End Sub)
                         Catch
                         End Try
                     End Sub)
        End Sub

        Private Shared Function 요약(desc As String) As String
            ' Line breaks become spaces, the text is cut to 24 characters, and a blank result
            ' becomes "내 양식". Example: "제목을 크게\r\n비고 칸 넓게" becomes the 14-character "제목을 크게 비고 칸
            ' 넓게", kept whole.
            Dim s = (If(desc, "")).Replace(vbCrLf, " ").Replace(vbLf, " ").Trim()
            If s.Length > 24 Then s = s.Substring(0, 24)
            Return If(s = "", "내 양식", s)
        End Function

        Private Sub OnConfirm(sender As Object, e As EventArgs) Handles btnConfirm.Click
            ' Confirming only applies to a shown gallery or AI model; the original document cannot
            ' be confirmed.
            If _galleryModel = "" Then Exit Sub
            Dim nm = txtFormName.Text.Trim()
            If nm = "" Then nm = If(_galleryName <> "", _galleryName, "내 양식")
            btnConfirm.Enabled = False
            Cursor = Cursors.WaitCursor
            Try
                ' 공유 목록에 올리고, 받은 서버 번호와 함께 내 양식으로도 저장한다.
                Dim sid = EduApiClient.FormShareSave(nm, txtAiDesc.Text.Trim(), _galleryKindNow, _galleryModel)
                ' Local saving is always attempted. When the upload failed it stores server number
                ' 0, so the list keeps showing this entry as a local form.
                Try : EasyEduDb.Save양식함(nm, _galleryKindNow, _galleryModel, If(sid, 0)) : Catch : End Try
                If sid Is Nothing Then
                    lblAiStatus.Text = "지금은 올리지 못해 내 양식으로만 저장했습니다" & If(EduApiClient.LastFormError <> "", "(" & EduApiClient.LastFormError & ")", "") & " — 연결되면 다시 확정해 주십시오."
                Else
                    lblAiStatus.Text = "「" & nm & "」을(를) 「선생님들이 만든 양식」에 올렸습니다. 내 양식으로도 저장했습니다."
                End If
                사이드바채우기()
            Finally
                Cursor = Cursors.Default
                btnConfirm.Enabled = True
            End Try
        End Sub

        Private Sub 갤러리내보내기(형식 As String)
            ' The document is rebuilt from the model on each export rather than reusing the
            ' preview file.
            Dim doc = 모델문서(_galleryModel)
            If doc Is Nothing Then EduMsg.Show(Me, "이 양식을 그리지 못했습니다.", Me.Text) : Exit Sub
            Dim 이름 = If(_galleryName <> "", _galleryName, "양식")
            ' Invalid file-name characters become underscores.
            For Each bad In Path.GetInvalidFileNameChars()
                이름 = 이름.Replace(bad, "_"c)
            Next
            ' The timestamp runs to the second, so repeated exports of the same name get distinct
            ' files unless they land in the same second.
            Dim 경로 = Path.Combine(AppSettings.GetBasePath(), "한글출력자료", 이름 & "(" & Date.Now.ToString("yyyy-MM-dd-HHmmss") & ")." & 형식)
            Dim 만든 As String
            ' Any format other than "hwpx" is written as DOCX.
            If 형식 = "hwpx" Then 만든 = HwpxWriter.Write(doc, 경로) Else 만든 = DocxWriter.Write(doc, 경로)
            If 만든 <> "" AndAlso File.Exists(만든) Then
                Try : Process.Start(New ProcessStartInfo(만든) With {.UseShellExecute = True}) : Catch : End Try
            Else
                EduMsg.Show(Me, "파일을 만들지 못했습니다.", Me.Text)
            End If
        End Sub

        ' 출력 허브에서 "창 안 미리보기" 모드로 불러질 때 값을 먼저 채운다.
        Public Sub Setup(title As String, htmlPath As String, defaultTag As String)
            ' Must run before the form is shown: Load and the sidebar snapshot both read
            ' _htmlPath.
            Me.Text = title & " — 미리보기"
            lblTitle.Text = title
            _htmlPath = If(htmlPath, "")
            _defaultTag = If(defaultTag, "")
        End Sub

        ' 다른 창 안에 들어 있는가 — '창 안 미리보기(안김)' 모드 판별용.
        Public ReadOnly Property 안겼나 As Boolean
            Get
                Return Not Me.TopLevel
            End Get
        End Property

        ''' <summary>
        ''' Consumes the docking host once; with no host, the form shows as a normal window. These
        ''' overloads shadow the base methods, so a call through a Form-typed reference goes
        ''' straight to the base Show.
        ''' </summary>
        Public Overloads Sub Show(owner As IWin32Window)
            Dim 자리 = _담길자리
            _담길자리 = Nothing
            If 자리 IsNot Nothing Then Me.자리에넣기(자리) Else MyBase.Show(owner)
        End Sub

        Public Overloads Sub Show()
            Dim 자리 = _담길자리
            _담길자리 = Nothing
            If 자리 IsNot Nothing Then Me.자리에넣기(자리) Else MyBase.Show()
        End Sub

        Protected Overrides Sub OnShown(e As EventArgs)
            ' The base call raises Shown, so the constructor's Shown handler runs before the
            ' window is positioned.
            MyBase.OnShown(e)
            Try
                ' Repositions only real windows whose start position was not set manually.
                If Me.TopLevel AndAlso Me.StartPosition <> FormStartPosition.Manual Then
                    창자리잡기()
                End If
            Catch
            End Try
        End Sub

        Public Sub 자리에넣기(host As Control)
            If host Is Nothing OrElse host.IsDisposed Then Exit Sub
            Try
                Me.TopLevel = False
                Me.FormBorderStyle = FormBorderStyle.None
                Me.Dock = DockStyle.Fill
                ' Walks backward so RemoveAt does not shift indices not yet visited. Other preview
                ' forms in the host are removed and disposed, so only one preview stays docked.
                For idx = host.Controls.Count - 1 To 0 Step -1
                    Dim old = TryCast(host.Controls(idx), OutputPreviewForm)
                    If old IsNot Nothing AndAlso old IsNot Me Then
                        host.Controls.RemoveAt(idx)
                        Try : old.Dispose() : Catch : End Try
                    End If
                Next
                host.Controls.Add(Me)
                Me.BringToFront()
                Me.Visible = True
                OutputHubForm.미리보기로그("013 자리에넣기 끝 — 크기=" & Me.Width & "x" & Me.Height)
            Catch
            End Try
        End Sub

        Private Sub 창자리잡기()
            Dim own = Me.Owner
            ' Falls back to the active form when there is no owner, but never to this form itself.
            If own Is Nothing OrElse own.IsDisposed Then own = Form.ActiveForm
            If own Is Me Then own = Nothing
            Dim scr As Screen
            If own IsNot Nothing AndAlso Not own.IsDisposed AndAlso own.IsHandleCreated Then
                scr = Screen.FromControl(own)
            Else
                scr = Screen.PrimaryScreen
            End If
            Dim wa = scr.WorkingArea
            ' Clamps the size to the working area, centres horizontally and pins the top edge.
            ' Example: a 1920x1040 area at (0,0) and a 1400x1200 form give a size of 1400x1040 at
            ' (260,0).
            Dim w = Math.Min(Me.Width, wa.Width)
            Dim h = Math.Min(Me.Height, wa.Height)
            If w <> Me.Width OrElse h <> Me.Height Then Me.Size = New Size(w, h)
            Me.Location = New Point(wa.Left + Math.Max(0, (wa.Width - w) \ 2), wa.Top)
        End Sub

        ' 더블클릭할 때마다 1.6배 확대와 원래 크기를 오간다.
        Public Sub 확대토글()
            Try
                If webView Is Nothing Then Return
                ' Alternates the zoom factor between 1.6 and 1.0.
                _확대중 = Not _확대중
                webView.ZoomFactor = If(_확대중, 1.6, 1.0)
            Catch
            End Try
        End Sub

        Private Sub On웹메시지(sender As Object, e As CoreWebView2WebMessageReceivedEventArgs)
            Try
                ' Only the exact string sent by the injected double-click script triggers the
                ' zoom.
                If e.TryGetWebMessageAsString() = "dblclick" Then 확대토글()
            Catch
            End Try
        End Sub

        ' 한글 양식이 없는 화면이면 변환을 막고 사용자에게 알린다.
        Private Function BlockIfNoTemplate(tag As String) As Boolean
            If Not 막아야하나(tag, TagMap.Count, NoTemplateTags.Count) Then Return False
            EduMsg.Show(Me, "이 화면은 한글 양식이 없어 변환할 수 없습니다." & vbCrLf &
                              "다른 양식을 고른 뒤 눌러 주세요.", Me.Text)
            Return True
        End Function

        ''' <summary>변환할 태그가 비었는데 양식 갈래나 양식 없는 화면이 정해져 있을 때만 막는다.</summary>
        Friend Shared Function 막아야하나(tag As String, 양식갈래수 As Integer, 양식없는화면수 As Integer) As Boolean
            ' Blocks only an empty tag, and only when a map or no-template list exists. With both
            ' counts at 0, an empty tag still converts; a non-empty tag is never blocked here.
            Return (If(tag, "") = "" AndAlso (양식갈래수 <> 0 OrElse 양식없는화면수 <> 0))
        End Function

        Private Sub OnWebLink(sender As Object, e As EventArgs) Handles btnWebLink.Click
            ' 지금 미리보기 HTML을 서버에 올리고 출력물 링크를 받는다.
            If DocKind = "" Then EduMsg.Show(Me, "이 문서는 아직 링크로 만들 수 없습니다.", Me.Text) : Exit Sub
            If _htmlPath = "" OrElse Not File.Exists(_htmlPath) Then EduMsg.Show(Me, "미리보기를 먼저 만들어야 합니다.", Me.Text) : Exit Sub
            btnWebLink.Enabled = False
            Cursor = Cursors.WaitCursor
            Dim 링크주소 As String = ""
            Dim 오류 As String = ""
            Try
                EduBusy.Run(Me, "링크 만들기",
                    Sub(cx)
                        cx.Step("웹에 올리고 있습니다…", 0, 0)
                        ' Item1 of the result is the upload target and Item2 is the public link
                        ' returned to the user.
                        Dim 자리 = EduApiClient.GetOutputPageUrls(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear, DocKind, DocGrade, DocBan)
                        If 자리 Is Nothing Then 오류 = "서버에서 올릴 자리를 받지 못했습니다." : Return
                        ' Uploads the file currently on disk, which is the gallery preview when a
                        ' model is active.
                        Dim html = File.ReadAllText(_htmlPath, System.Text.Encoding.UTF8)
                        If EduApiClient.UploadWeeklyHtml(자리.Item1, html) Then
                            링크주소 = 자리.Item2
                        Else
                            오류 = EduApiClient.LastWeeklyUploadError
                            If 오류 = "" Then 오류 = "올리지 못했습니다."
                        End If
                    End Sub, False)
            Catch ex As Exception
                오류 = ex.Message
            Finally
                Cursor = Cursors.Default
                btnWebLink.Enabled = True
            End Try
            If 링크주소 = "" Then EduMsg.Show(Me, "링크를 만들지 못했습니다." & vbCrLf & 오류, Me.Text) : Exit Sub
            ' 풀어 쓴 주소에 공백이 생기지 않을 때만 눈에 보이는 한글 주소로 보여 준다.
            Dim 보기 = 링크주소
            Try
                ' The link is decoded for display, but the encoded form is kept if decoding would
                ' introduce a space, so the copied address stays one unbroken token.
                Dim 풀 = Uri.UnescapeDataString(링크주소)
                If Not 풀.Contains(" ") Then 보기 = 풀
            Catch : End Try
            ' A clipboard failure is ignored; the dialog still shows the address.
            Try : Clipboard.SetText(보기) : Catch : End Try
            Dim r = EduMsg.Show(Me, "링크를 만들었습니다 — 주소 복사됨. 지금 열어 볼까요?" & vbCrLf & 보기, Me.Text, MessageBoxButtons.YesNo, MessageBoxIcon.Information)
            If r = DialogResult.Yes Then
                Try : Process.Start(보기) : Catch : End Try
            End If
        End Sub

        Private Sub RoundControl(c As Control, radius As Integer)
            ' 아직 크기가 잡히기 전이면 Region 을 주지 않는다.
            If c.Width <= 2 OrElse c.Height <= 2 Then Exit Sub
            ' The arc diameter is twice the radius, capped by the smaller side. Example: a 120x34
            ' button with radius 17 gives 34, so both ends become half-circles. The four arcs run
            ' clockwise from the top-left corner.
            Dim d As Integer = Math.Min(radius * 2, Math.Min(c.Width, c.Height))
            If d < 2 Then Exit Sub
            Using p As New System.Drawing.Drawing2D.GraphicsPath()
                p.AddArc(0, 0, d, d, 180, 90)
                p.AddArc(c.Width - d, 0, d, d, 270, 90)
                p.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
                p.AddArc(0, c.Height - d, d, d, 90, 90)
                p.CloseFigure()
                c.Region = New System.Drawing.Region(p)
            End Using
        End Sub

        ' 창 안 미리보기를 준비하고 HTML을 띄운다. WebView2를 쓸 수 없으면 브라우저로 연다.
        Private Async Sub OutputPreviewForm_Load(sender As Object, e As EventArgs) Handles Me.Load
            ' Without a valid file the form stays blank after the message.
            If _htmlPath = "" OrElse Not File.Exists(_htmlPath) Then
                EduMsg.Show(Me, "미리보기를 만들지 못했습니다.", Me.Text)
                Return
            End If
            Try
                ' A fixed user-data folder under the temp directory, shared by every instance.
                Dim userDataFolder = Path.Combine(Path.GetTempPath(), "EasyEduWebView2")
                Dim webEnvironment = Await CoreWebView2Environment.CreateAsync(Nothing, userDataFolder, Nothing)
                Await webView.EnsureCoreWebView2Async(webEnvironment)
                ' SourceChanged is wired only when MakeHtml exists. Seeding _viewTag means the
                ' initial default hash does not trigger a rebuild.
                If MakeHtml IsNot Nothing Then
                    _viewTag = _defaultTag
                    AddHandler webView.CoreWebView2.SourceChanged, AddressOf OnSourceChanged
                End If
                ' 더블클릭을 폼에 알려 확대를 토글한다.
                Try
                    ' Registered before navigation, so every document loaded later gets the
                    ' double-click listener.
                    Await webView.CoreWebView2.AddScriptToExecuteOnDocumentCreatedAsync("document.addEventListener('dblclick',function(){try{window.chrome.webview.postMessage('dblclick');}catch(e){}});")
                    AddHandler webView.CoreWebView2.WebMessageReceived, AddressOf On웹메시지
                Catch
                End Try
                webView.CoreWebView2.Navigate(New Uri(_htmlPath).AbsoluteUri)
            Catch ex As Exception
                ' Fallback: hands the HTML file to the system, then explains why.
                Try
                    Process.Start(_htmlPath)
                Catch
                End Try
                EduMsg.Show(Me, "이 PC에서는 창 안 미리보기를 쓸 수 없어 브라우저로 열었습니다." & vbCrLf & "(" & ex.Message & ")", Me.Text)
            End Try
        End Sub

        ' 화면 안에서 다른 태그(#...)로 옮기면 그 화면의 HTML을 새로 만들어 다시 띄운다.
        Private Async Sub OnSourceChanged(sender As Object, e As CoreWebView2SourceChangedEventArgs)
            If MakeHtml Is Nothing Then Return
            ' While a gallery model is shown, hash changes never rebuild pages.
            If _galleryModel <> "" Then Return
            Dim tag As String = ""
            Try
                ' ExecuteScriptAsync returns a JSON string, hence the quote trimming. Example:
                ' "\"#A\"" becomes A.
                Dim rawTag As String = Await webView.ExecuteScriptAsync("decodeURIComponent(location.hash)")
                tag = If(rawTag, "").Trim(""""c).TrimStart("#"c).Trim()
            Catch
            End Try
            If tag = "" OrElse String.Equals(tag, _viewTag, StringComparison.OrdinalIgnoreCase) Then Return
            ' A no-template tag keeps the current page and leaves _viewTag unchanged.
            If NoTemplateTags.Contains(tag) Then Return
            Dim htmlPath As String = ""
            Cursor = Cursors.WaitCursor
            Try
                ' A MakeHtml failure is swallowed; an empty or missing path below leaves
                ' everything as it was.
                htmlPath = MakeHtml.Invoke(tag)
            Catch
            Finally
                Cursor = Cursors.Default
            End Try
            If htmlPath = "" OrElse Not File.Exists(htmlPath) Then Return
            _viewTag = tag
            _htmlPath = htmlPath
            _reloadTick += 1
            Try
                ' The hash is kept so the new page opens on the same screen. The SourceChanged
                ' this fires returns early because the tag now equals _viewTag.
                webView.CoreWebView2.Navigate(New Uri(htmlPath).AbsoluteUri & "?v=" & _reloadTick & "#" & tag)
            Catch
            End Try
        End Sub

        ' 지금 보는 화면의 태그를 변환에 쓸 태그로 바꿔 돌려준다(양식이 없는 화면이면 "").
        Private Async Function CurrentTagAsync() As Task(Of String)
            Dim tag As String = ""
            Try
                If webView.CoreWebView2 IsNot Nothing Then
                    Dim rawTag As String = Await webView.ExecuteScriptAsync("decodeURIComponent(location.hash)")
                    rawTag = If(rawTag, "").Trim(""""c).TrimStart("#"c).Trim()
                    If rawTag <> "" Then tag = rawTag
                End If
            Catch
            End Try
            ' An empty hash returns the default tag without the no-template checks.
            If tag = "" Then Return _defaultTag
            If NoTemplateTags.Contains(tag) Then Return ""
            Try
                ' An exception from the predicate is ignored, and the tag is treated as having a
                ' template.
                If NoTemplateWhen IsNot Nothing AndAlso NoTemplateWhen.Invoke(tag) Then Return ""
            Catch
            End Try
            ' With a non-empty map, unknown tags fall back to the default tag. Example: a map
            ' {"x"→"y"} turns hash "X" into "y" (case-insensitive) and "z" into the default tag.
            ' With an empty map the raw tag is returned.
            If TagMap.Count > 0 Then
                If TagMap.ContainsKey(tag) Then Return TagMap(tag)
                Return _defaultTag
            End If
            Return tag
        End Function

        ' 지금 보는 문서를 열려 있는 한글 문서의 커서 자리에 넣는다.
        Private Async Sub OnHwpAppend(sender As Object, e As EventArgs) Handles btnHwpAppend.Click
            If Not AppSettings.한글출력허용() Then Return
            ' Appending needs either an active model or MakeDoc to build the document.
            If _galleryModel = "" AndAlso MakeDoc Is Nothing Then
                EduMsg.Show(Me, "이 문서는 이어 넣기를 지원하지 않습니다.", Me.Text)
                Return
            End If
            Dim hwpDocument As Object = HwpInsert.열린한글잡기()
            If hwpDocument Is Nothing Then
                EduMsg.Show(Me, "한글에서 문서를 먼저 열어 주세요.", Me.Text)
                Return
            End If
            Dim openedDocName = HwpInsert.열린문서이름(hwpDocument)
            Dim displayName = If(openedDocName = "", "(제목 없는 새 문서)", Path.GetFileName(openedDocName))
            If EduMsg.Show(Me, "「" & displayName & "」의 커서 자리에 지금 보는 문서를 넣습니다." & vbCrLf & "계속할까요?", Me.Text, MessageBoxButtons.YesNo) <> DialogResult.Yes Then Return
            btnHwpAppend.Enabled = False
            Cursor = Cursors.WaitCursor
            Try
                Dim document As Hwpx문서 = Nothing
                If _galleryModel <> "" Then
                    document = 모델문서(_galleryModel)
                Else
                    ' The mapped tag, possibly "" for a no-template screen, is passed to MakeDoc
                    ' without the BlockIfNoTemplate check.
                    Dim tag = Await CurrentTagAsync()
                    document = MakeDoc.Invoke(tag)
                End If
                Dim fragmentPath = ""
                ' The fragment file is named by the current time to the second, so two appends in
                ' the same second reuse one path.
                If document IsNot Nothing Then fragmentPath = HwpxWriter.Write(document, Path.Combine(Path.GetTempPath(), "ezfrag_" & Date.Now.ToString("HHmmss") & ".hwpx"))
                ' Fails if nothing was written or the insertion call returns False; the logged
                ' LastError records why.
                If fragmentPath <> "" AndAlso HwpInsert.조각넣기(hwpDocument, fragmentPath) Then
                    lblAiStatus.Text = "「" & displayName & "」에 넣었습니다 — 저장은 한글에서 해 주세요."
                Else
                    OutputHubForm.미리보기로그("이어넣기 실패 — " & HwpInsert.LastError)
                    EduMsg.Show(Me, "넣지 못했습니다. 한글 창이 닫혔거나 커서를 놓을 수 없는 자리입니다.", Me.Text)
                End If
            Catch ex As Exception
                OutputHubForm.미리보기로그("이어넣기 실패 — " & ex.Message)
                EduMsg.Show(Me, "넣지 못했습니다: " & ex.Message, Me.Text)
            Finally
                Cursor = Cursors.Default
                btnHwpAppend.Enabled = True
            End Try
        End Sub

        Private Async Sub OnHwpOpen(sender As Object, e As EventArgs) Handles btnHwpOpen.Click
            If Not AppSettings.한글출력허용() Then Return
            ' Gallery export skips MakeHwp and the template check entirely.
            If _galleryModel <> "" Then
                Cursor = Cursors.WaitCursor
                Try
                    갤러리내보내기("hwpx")
                Finally
                    Cursor = Cursors.Default
                End Try
                Return
            End If
            If MakeHwp Is Nothing Then Return
            Dim tag = Await CurrentTagAsync()
            If BlockIfNoTemplate(tag) Then Return
            btnHwpOpen.Enabled = False
            Cursor = Cursors.WaitCursor
            Try
                ' The path MakeHwp returns is not used here.
                MakeHwp.Invoke(tag)
            Catch ex As Exception
                EduMsg.Show(Me, "한글로 만들지 못했습니다: " & ex.Message, Me.Text)
            Finally
                Cursor = Cursors.Default
                btnHwpOpen.Enabled = True
            End Try
        End Sub

        Private Async Sub OnDocx(sender As Object, e As EventArgs) Handles btnDocx.Click
            If Not AppSettings.한글출력허용() Then Return
            ' Same model route as HWP, written as DOCX.
            If _galleryModel <> "" Then
                Cursor = Cursors.WaitCursor
                Try
                    갤러리내보내기("docx")
                Finally
                    Cursor = Cursors.Default
                End Try
                Return
            End If
            If MakeDocx Is Nothing Then Return
            Dim tag = Await CurrentTagAsync()
            If BlockIfNoTemplate(tag) Then Return
            btnDocx.Enabled = False
            Cursor = Cursors.WaitCursor
            Try
                Dim docxPath = MakeDocx.Invoke(tag)
                ' A success needs both a non-empty path and an existing file.
                If docxPath <> "" AndAlso File.Exists(docxPath) Then
                    Dim opened = False
                    Try
                        Dim startInfo As New ProcessStartInfo(docxPath)
                        startInfo.UseShellExecute = True
                        Process.Start(startInfo)
                        opened = True
                    Catch
                    End Try
                    ' If no program opens the file, Explorer is asked to show the file selected in
                    ' its folder.
                    If Not opened Then
                        Try
                            Process.Start("explorer.exe", "/select,""" & docxPath & """")
                        Catch
                        End Try
                        EduMsg.Show(Me, "워드 파일을 만들었지만 열 프로그램이 없습니다." & vbCrLf & "파일이 있는 폴더를 열었습니다." & vbCrLf & docxPath, Me.Text)
                    End If
                Else
                    ' An empty result is reported as needing HWP installed, since the DOCX is
                    ' built from the HWP form.
                    EduMsg.Show(Me, "워드로 저장하지 못했습니다." & vbCrLf & "이 문서는 한글 양식 그대로 만들기 때문에 한글(HWP)이 있어야 합니다.", Me.Text)
                End If
            Catch ex As Exception
                EduMsg.Show(Me, "워드로 저장하지 못했습니다: " & ex.Message, Me.Text)
            Finally
                Cursor = Cursors.Default
                btnDocx.Enabled = True
            End Try
        End Sub
    End Class

End Namespace
