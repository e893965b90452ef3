Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ErrorReportForm
    '''<summary>
    '''Required designer variable.
    '''</summary>
    Private components As System.ComponentModel.IContainer

    Friend WithEvents panHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblNotice As System.Windows.Forms.Label
    ' ── 내 보고 (답변이 있으면 한눈에) ──
    Friend WithEvents pnlMine As System.Windows.Forms.Panel
    Friend WithEvents lblMineTitle As System.Windows.Forms.Label
    Friend WithEvents lnkMineAll As System.Windows.Forms.LinkLabel
    Friend pnlMineRow() As System.Windows.Forms.Panel
    Friend lblMineKind() As System.Windows.Forms.Label
    Friend lblMineState() As System.Windows.Forms.Label
    Friend lblMineText() As System.Windows.Forms.Label
    Friend lblMineBadge() As System.Windows.Forms.Label
    Friend WithEvents rbErr As System.Windows.Forms.RadioButton
    Friend WithEvents rbIdea As System.Windows.Forms.RadioButton
    Friend WithEvents rbQna As System.Windows.Forms.RadioButton
    Friend WithEvents lnkMyReports As System.Windows.Forms.LinkLabel
    Friend WithEvents lnkHomepage As System.Windows.Forms.LinkLabel
    Friend WithEvents lblGuide As System.Windows.Forms.Label
    ' ── 검색창 (질문답변에서만 보임) ──
    Friend WithEvents lblSearchHint As System.Windows.Forms.Label
    Friend WithEvents panSearch As System.Windows.Forms.Panel
    Friend WithEvents lblSearchIcon As System.Windows.Forms.Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblContact As System.Windows.Forms.Label
    Friend WithEvents txtContact As System.Windows.Forms.TextBox
    ' ── 본문: 글 + 그림/사진 ──
    Friend WithEvents pnlEditor As System.Windows.Forms.Panel
    Friend WithEvents pnlToolbar As System.Windows.Forms.Panel
    Friend WithEvents cboFont As System.Windows.Forms.ComboBox
    Friend WithEvents cboSize As System.Windows.Forms.ComboBox
    Friend WithEvents btnBold As System.Windows.Forms.Button
    Friend WithEvents btnItalic As System.Windows.Forms.Button
    Friend WithEvents btnUnderline As System.Windows.Forms.Button
    Friend WithEvents btnFontColor As System.Windows.Forms.Button
    Friend WithEvents btnInsImage As System.Windows.Forms.Button
    Friend WithEvents btnAttach As System.Windows.Forms.Button
    Friend WithEvents lblAttachList As System.Windows.Forms.Label
    Friend WithEvents txtBody As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents chkShot As System.Windows.Forms.CheckBox
    Friend WithEvents lblAttach As System.Windows.Forms.Label
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnCapture As System.Windows.Forms.Button
    Friend WithEvents cmsBody As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents miCut As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miPaste As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents miSelAll As System.Windows.Forms.ToolStripMenuItem

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    ''' <summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.cmsBody = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.miCut = New System.Windows.Forms.ToolStripMenuItem()
        Me.miCopy = New System.Windows.Forms.ToolStripMenuItem()
        Me.miPaste = New System.Windows.Forms.ToolStripMenuItem()
        Me.miSelAll = New System.Windows.Forms.ToolStripMenuItem()
        Me.panHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.rbErr = New System.Windows.Forms.RadioButton()
        Me.rbIdea = New System.Windows.Forms.RadioButton()
        Me.rbQna = New System.Windows.Forms.RadioButton()
        Me.lnkMyReports = New System.Windows.Forms.LinkLabel()
        Me.lnkHomepage = New System.Windows.Forms.LinkLabel()
        Me.lblGuide = New System.Windows.Forms.Label()
        Me.lblSearchHint = New System.Windows.Forms.Label()
        Me.panSearch = New System.Windows.Forms.Panel()
        Me.lblSearchIcon = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblContact = New System.Windows.Forms.Label()
        Me.txtContact = New System.Windows.Forms.TextBox()
        Me.pnlEditor = New System.Windows.Forms.Panel()
        Me.pnlToolbar = New System.Windows.Forms.Panel()
        Me.cboFont = New System.Windows.Forms.ComboBox()
        Me.cboSize = New System.Windows.Forms.ComboBox()
        Me.btnBold = New System.Windows.Forms.Button()
        Me.btnItalic = New System.Windows.Forms.Button()
        Me.btnUnderline = New System.Windows.Forms.Button()
        Me.btnFontColor = New System.Windows.Forms.Button()
        Me.btnInsImage = New System.Windows.Forms.Button()
        Me.btnAttach = New System.Windows.Forms.Button()
        Me.lblAttachList = New System.Windows.Forms.Label()
        Me.txtBody = New DevExpress.XtraRichEdit.RichEditControl()
        Me.chkShot = New System.Windows.Forms.CheckBox()
        Me.lblAttach = New System.Windows.Forms.Label()
        Me.btnCapture = New System.Windows.Forms.Button()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.panHeader.SuspendLayout()
        Me.pnlMine = New System.Windows.Forms.Panel()
        Me.lblMineTitle = New System.Windows.Forms.Label()
        Me.lnkMineAll = New System.Windows.Forms.LinkLabel()
        Me.pnlMineRow = New System.Windows.Forms.Panel(4) {}
        Me.lblMineKind = New System.Windows.Forms.Label(4) {}
        Me.lblMineState = New System.Windows.Forms.Label(4) {}
        Me.lblMineText = New System.Windows.Forms.Label(4) {}
        Me.lblMineBadge = New System.Windows.Forms.Label(4) {}
        For r As Integer = 0 To 4
            Me.pnlMineRow(r) = New System.Windows.Forms.Panel()
            Me.lblMineKind(r) = New System.Windows.Forms.Label()
            Me.lblMineState(r) = New System.Windows.Forms.Label()
            Me.lblMineText(r) = New System.Windows.Forms.Label()
            Me.lblMineBadge(r) = New System.Windows.Forms.Label()
        Next
        Me.pnlMine.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmsBody
        '
        Me.cmsBody.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmsBody.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.miCut, Me.miCopy, Me.miPaste, Me.miSelAll})
        Me.cmsBody.Name = "cmsBody"
        '
        'miCut
        '
        Me.miCut.Name = "miCut"
        Me.miCut.ShortcutKeyDisplayString = "Ctrl+X"
        Me.miCut.Text = "잘라내기"
        '
        'miCopy
        '
        Me.miCopy.Name = "miCopy"
        Me.miCopy.ShortcutKeyDisplayString = "Ctrl+C"
        Me.miCopy.Text = "복사"
        '
        'miPaste
        '
        Me.miPaste.Name = "miPaste"
        Me.miPaste.ShortcutKeyDisplayString = "Ctrl+V"
        Me.miPaste.Text = "붙여넣기 (그림 가능)"
        '
        'miSelAll
        '
        Me.miSelAll.Name = "miSelAll"
        Me.miSelAll.ShortcutKeyDisplayString = "Ctrl+A"
        Me.miSelAll.Text = "모두 선택"
        '
        'panHeader
        '
        Me.panHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.panHeader.Controls.Add(Me.lblTitle)
        Me.panHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHeader.Location = New System.Drawing.Point(0, 0)
        Me.panHeader.Name = "panHeader"
        Me.panHeader.Size = New System.Drawing.Size(1060, 60)
        Me.panHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = False
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(520, 36)
        Me.lblTitle.Text = "📋 오류보고·제안"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNotice
        '
        Me.lblNotice.AutoSize = True
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.lblNotice.Location = New System.Drawing.Point(26, 80)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Text = "보고는 실시간으로 본사에 전달되어, 최대한 빠르게 업데이트에 반영됩니다."
        '
        'pnlMine
        '
        Me.pnlMine.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.pnlMine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlMine.Location = New System.Drawing.Point(28, 112)
        Me.pnlMine.Name = "pnlMine"
        Me.pnlMine.Size = New System.Drawing.Size(1004, 166)
        Me.pnlMine.TabIndex = 30
        Me.pnlMine.Visible = False
        '
        'lblMineTitle
        '
        Me.lblMineTitle.AutoSize = True
        Me.lblMineTitle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblMineTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.lblMineTitle.Location = New System.Drawing.Point(12, 8)
        Me.lblMineTitle.Name = "lblMineTitle"
        Me.lblMineTitle.Text = "📋 내가 보낸 보고"
        '
        'lnkMineAll
        '
        Me.lnkMineAll.AutoSize = True
        Me.lnkMineAll.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lnkMineAll.LinkColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.lnkMineAll.Location = New System.Drawing.Point(930, 10)
        Me.lnkMineAll.Name = "lnkMineAll"
        Me.lnkMineAll.Text = "전체 보기"
        '
        'pnlMine 안의 5줄 구성
        '
        Me.pnlMine.Controls.Add(Me.lblMineTitle)
        Me.pnlMine.Controls.Add(Me.lnkMineAll)
        For r As Integer = 0 To 4
            Me.pnlMineRow(r).Location = New System.Drawing.Point(10, 34 + r * 26)
            Me.pnlMineRow(r).Size = New System.Drawing.Size(982, 24)
            Me.pnlMineRow(r).Cursor = System.Windows.Forms.Cursors.Hand
            Me.pnlMineRow(r).Name = "pnlMineRow" & r
            Me.pnlMineRow(r).Visible = False
            '
            Me.lblMineKind(r).AutoSize = False
            Me.lblMineKind(r).Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
            Me.lblMineKind(r).ForeColor = System.Drawing.Color.White
            Me.lblMineKind(r).Location = New System.Drawing.Point(0, 2)
            Me.lblMineKind(r).Size = New System.Drawing.Size(44, 20)
            Me.lblMineKind(r).TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            Me.lblMineState(r).AutoSize = False
            Me.lblMineState(r).Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
            Me.lblMineState(r).ForeColor = System.Drawing.Color.White
            Me.lblMineState(r).Location = New System.Drawing.Point(50, 2)
            Me.lblMineState(r).Size = New System.Drawing.Size(56, 20)
            Me.lblMineState(r).TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            '
            Me.lblMineText(r).AutoSize = False
            Me.lblMineText(r).Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.lblMineText(r).ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer))
            Me.lblMineText(r).Location = New System.Drawing.Point(114, 0)
            Me.lblMineText(r).Size = New System.Drawing.Size(740, 24)
            Me.lblMineText(r).TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.lblMineText(r).AutoEllipsis = True
            '
            Me.lblMineBadge(r).AutoSize = False
            Me.lblMineBadge(r).Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.lblMineBadge(r).ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(100, Byte), Integer))
            Me.lblMineBadge(r).Location = New System.Drawing.Point(862, 0)
            Me.lblMineBadge(r).Size = New System.Drawing.Size(116, 24)
            Me.lblMineBadge(r).TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            Me.pnlMineRow(r).Controls.Add(Me.lblMineKind(r))
            Me.pnlMineRow(r).Controls.Add(Me.lblMineState(r))
            Me.pnlMineRow(r).Controls.Add(Me.lblMineText(r))
            Me.pnlMineRow(r).Controls.Add(Me.lblMineBadge(r))
            Me.pnlMine.Controls.Add(Me.pnlMineRow(r))
        Next
        '
        'rbErr
        '
        Me.rbErr.AutoSize = True
        Me.rbErr.Checked = True
        Me.rbErr.Font = New System.Drawing.Font("맑은 고딕", 12.5!)
        Me.rbErr.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.rbErr.Location = New System.Drawing.Point(28, 120)
        Me.rbErr.Name = "rbErr"
        Me.rbErr.TabIndex = 1
        Me.rbErr.TabStop = True
        Me.rbErr.Text = "오류보고"
        '
        'rbIdea
        '
        Me.rbIdea.AutoSize = True
        Me.rbIdea.Font = New System.Drawing.Font("맑은 고딕", 12.5!)
        Me.rbIdea.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.rbIdea.Location = New System.Drawing.Point(196, 120)
        Me.rbIdea.Name = "rbIdea"
        Me.rbIdea.TabIndex = 2
        Me.rbIdea.Text = "기능추가·제안"
        '
        'rbQna
        '
        Me.rbQna.AutoSize = True
        Me.rbQna.Font = New System.Drawing.Font("맑은 고딕", 12.5!)
        Me.rbQna.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.rbQna.Location = New System.Drawing.Point(432, 120)
        Me.rbQna.Name = "rbQna"
        Me.rbQna.TabIndex = 7
        Me.rbQna.Text = "질문"
        '
        'lnkMyReports
        '
        Me.lnkMyReports.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkMyReports.AutoSize = True
        Me.lnkMyReports.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lnkMyReports.LinkColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.lnkMyReports.Location = New System.Drawing.Point(26, 846)
        Me.lnkMyReports.Name = "lnkMyReports"
        Me.lnkMyReports.TabIndex = 8
        Me.lnkMyReports.Text = "📋 내가 보낸 보고 보기"
        '
        'lnkHomepage
        '
        Me.lnkHomepage.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lnkHomepage.AutoSize = True
        Me.lnkHomepage.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lnkHomepage.LinkColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lnkHomepage.Location = New System.Drawing.Point(262, 846)
        Me.lnkHomepage.Name = "lnkHomepage"
        Me.lnkHomepage.TabIndex = 9
        Me.lnkHomepage.Text = "홈페이지 게시판에 쓰기"
        '
        'lblContact
        '
        Me.lblContact.AutoSize = True
        Me.lblContact.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblContact.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblContact.Location = New System.Drawing.Point(600, 123)
        Me.lblContact.Name = "lblContact"
        Me.lblContact.Text = "연락처(선택)"
        '
        'txtContact
        '
        Me.txtContact.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtContact.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.txtContact.Location = New System.Drawing.Point(706, 118)
        Me.txtContact.Name = "txtContact"
        Me.txtContact.Size = New System.Drawing.Size(250, 29)
        Me.txtContact.TabIndex = 10
        '
        'lblGuide
        '
        Me.lblGuide.AutoSize = True
        Me.lblGuide.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblGuide.ForeColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblGuide.Location = New System.Drawing.Point(26, 164)
        Me.lblGuide.Name = "lblGuide"
        Me.lblGuide.Text = "어느 화면에서 무엇을 하다 어떻게 되었는지 적어 주세요."
        '
        'lblSearchHint
        '
        Me.lblSearchHint.AutoSize = True
        Me.lblSearchHint.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblSearchHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.lblSearchHint.Location = New System.Drawing.Point(26, 162)
        Me.lblSearchHint.Name = "lblSearchHint"
        Me.lblSearchHint.Text = "먼저 같은 질문이 이미 있는지 찾아보세요"
        Me.lblSearchHint.Visible = False
        '
        'panSearch
        '
        Me.panSearch.BackColor = System.Drawing.Color.White
        Me.panSearch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panSearch.Controls.Add(Me.lblSearchIcon)
        Me.panSearch.Controls.Add(Me.txtSearch)
        Me.panSearch.Location = New System.Drawing.Point(28, 194)
        Me.panSearch.Name = "panSearch"
        Me.panSearch.Size = New System.Drawing.Size(872, 42)
        Me.panSearch.Visible = False
        '
        'lblSearchIcon
        '
        Me.lblSearchIcon.AutoSize = False
        Me.lblSearchIcon.Font = New System.Drawing.Font("맑은 고딕", 13.0!)
        Me.lblSearchIcon.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.lblSearchIcon.Location = New System.Drawing.Point(10, 4)
        Me.lblSearchIcon.Name = "lblSearchIcon"
        Me.lblSearchIcon.Size = New System.Drawing.Size(32, 30)
        Me.lblSearchIcon.Text = "🔍"
        Me.lblSearchIcon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSearch
        '
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSearch.Font = New System.Drawing.Font("맑은 고딕", 13.0!)
        Me.txtSearch.Location = New System.Drawing.Point(46, 7)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(814, 26)
        Me.txtSearch.TabIndex = 4
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSearch.FlatAppearance.BorderSize = 0
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearch.Font = New System.Drawing.Font("맑은 고딕", 11.5!, System.Drawing.FontStyle.Bold)
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Location = New System.Drawing.Point(904, 194)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(128, 42)
        Me.btnSearch.TabIndex = 5
        Me.btnSearch.Text = "🔍 검색"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSearch.UseVisualStyleBackColor = False
        Me.btnSearch.Visible = False
        '
        'pnlEditor
        '
        Me.pnlEditor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlEditor.Controls.Add(Me.txtBody)
        Me.pnlEditor.Controls.Add(Me.pnlToolbar)
        Me.pnlEditor.Location = New System.Drawing.Point(28, 194)
        Me.pnlEditor.Name = "pnlEditor"
        Me.pnlEditor.Size = New System.Drawing.Size(1004, 580)
        Me.pnlEditor.TabIndex = 3
        '
        'txtBody (리치 문서편집기)
        '
        Me.txtBody.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
        Me.txtBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBody.LayoutUnit = DevExpress.XtraRichEdit.DocumentLayoutUnit.Pixel
        Me.txtBody.Location = New System.Drawing.Point(0, 0)
        Me.txtBody.Name = "txtBody"
        Me.txtBody.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtBody.Options.HorizontalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Hidden
        Me.txtBody.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtBody.Options.VerticalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Auto
        Me.txtBody.Size = New System.Drawing.Size(1004, 580)
        Me.txtBody.TabIndex = 0
        '
        'pnlToolbar
        '
        Me.pnlToolbar.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnlToolbar.Controls.Add(Me.cboFont)
        Me.pnlToolbar.Controls.Add(Me.cboSize)
        Me.pnlToolbar.Controls.Add(Me.btnBold)
        Me.pnlToolbar.Controls.Add(Me.btnItalic)
        Me.pnlToolbar.Controls.Add(Me.btnUnderline)
        Me.pnlToolbar.Controls.Add(Me.btnFontColor)
        Me.pnlToolbar.Controls.Add(Me.btnInsImage)
        Me.pnlToolbar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlToolbar.Location = New System.Drawing.Point(0, 0)
        Me.pnlToolbar.Name = "pnlToolbar"
        Me.pnlToolbar.Size = New System.Drawing.Size(1004, 46)
        Me.pnlToolbar.TabIndex = 0
        '
        'cboFont
        '
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cboFont.Location = New System.Drawing.Point(8, 8)
        Me.cboFont.Name = "cboFont"
        Me.cboFont.Size = New System.Drawing.Size(150, 31)
        Me.cboFont.TabIndex = 0
        '
        'cboSize
        '
        Me.cboSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSize.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cboSize.Location = New System.Drawing.Point(166, 8)
        Me.cboSize.Name = "cboSize"
        Me.cboSize.Size = New System.Drawing.Size(64, 31)
        Me.cboSize.TabIndex = 1
        '
        'btnBold
        '
        Me.btnBold.BackColor = System.Drawing.Color.White
        Me.btnBold.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBold.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnBold.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBold.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnBold.Location = New System.Drawing.Point(242, 7)
        Me.btnBold.Name = "btnBold"
        Me.btnBold.Size = New System.Drawing.Size(38, 33)
        Me.btnBold.TabIndex = 2
        Me.btnBold.Text = "가"
        Me.btnBold.UseVisualStyleBackColor = False
        '
        'btnItalic
        '
        Me.btnItalic.BackColor = System.Drawing.Color.White
        Me.btnItalic.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnItalic.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnItalic.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnItalic.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Italic)
        Me.btnItalic.Location = New System.Drawing.Point(284, 7)
        Me.btnItalic.Name = "btnItalic"
        Me.btnItalic.Size = New System.Drawing.Size(38, 33)
        Me.btnItalic.TabIndex = 3
        Me.btnItalic.Text = "가"
        Me.btnItalic.UseVisualStyleBackColor = False
        '
        'btnUnderline
        '
        Me.btnUnderline.BackColor = System.Drawing.Color.White
        Me.btnUnderline.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUnderline.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnUnderline.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUnderline.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Underline)
        Me.btnUnderline.Location = New System.Drawing.Point(326, 7)
        Me.btnUnderline.Name = "btnUnderline"
        Me.btnUnderline.Size = New System.Drawing.Size(38, 33)
        Me.btnUnderline.TabIndex = 4
        Me.btnUnderline.Text = "가"
        Me.btnUnderline.UseVisualStyleBackColor = False
        '
        'btnFontColor
        '
        Me.btnFontColor.BackColor = System.Drawing.Color.White
        Me.btnFontColor.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFontColor.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnFontColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFontColor.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnFontColor.ForeColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnFontColor.Location = New System.Drawing.Point(374, 7)
        Me.btnFontColor.Name = "btnFontColor"
        Me.btnFontColor.Size = New System.Drawing.Size(48, 33)
        Me.btnFontColor.TabIndex = 5
        Me.btnFontColor.Text = "색"
        Me.btnFontColor.UseVisualStyleBackColor = False
        '
        'btnInsImage
        '
        Me.btnInsImage.BackColor = System.Drawing.Color.White
        Me.btnInsImage.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInsImage.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnInsImage.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInsImage.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnInsImage.Location = New System.Drawing.Point(432, 7)
        Me.btnInsImage.Name = "btnInsImage"
        Me.btnInsImage.Size = New System.Drawing.Size(96, 33)
        Me.btnInsImage.TabIndex = 6
        Me.btnInsImage.Text = "🖼 그림"
        Me.btnInsImage.UseVisualStyleBackColor = False
        '
        'btnCapture
        '
        Me.btnCapture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCapture.BackColor = System.Drawing.Color.White
        Me.btnCapture.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCapture.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnCapture.FlatAppearance.BorderSize = 1
        Me.btnCapture.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCapture.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.btnCapture.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnCapture.Location = New System.Drawing.Point(28, 780)
        Me.btnCapture.Name = "btnCapture"
        Me.btnCapture.Size = New System.Drawing.Size(160, 38)
        Me.btnCapture.TabIndex = 11
        Me.btnCapture.Text = "📷 화면 캡처"
        Me.btnCapture.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCapture.UseVisualStyleBackColor = False
        '
        'chkShot
        '
        Me.chkShot.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkShot.AutoSize = True
        Me.chkShot.Checked = True
        Me.chkShot.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkShot.Font = New System.Drawing.Font("맑은 고딕", 11.75!)
        Me.chkShot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.chkShot.Location = New System.Drawing.Point(206, 788)
        Me.chkShot.Name = "chkShot"
        Me.chkShot.TabIndex = 4
        Me.chkShot.Text = "지금 화면 붙이기(스크린샷 첨부)"
        Me.chkShot.Visible = False
        '
        'lblAttach
        '
        Me.lblAttach.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAttach.AutoSize = True
        Me.lblAttach.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblAttach.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.lblAttach.Location = New System.Drawing.Point(520, 790)
        Me.lblAttach.Name = "lblAttach"
        Me.lblAttach.Text = "캡처하면 글 속에 바로 들어가요 (Ctrl+V도 가능)"
        '
        'btnSend
        '
        Me.btnSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSend.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnSend.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSend.FlatAppearance.BorderSize = 0
        Me.btnSend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSend.Font = New System.Drawing.Font("맑은 고딕", 12.5!)
        Me.btnSend.ForeColor = System.Drawing.Color.White
        Me.btnSend.Location = New System.Drawing.Point(780, 834)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(130, 44)
        Me.btnSend.TabIndex = 5
        Me.btnSend.Text = "보내기"
        Me.btnSend.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnCancel.FlatAppearance.BorderSize = 1
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 12.5!)
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(924, 834)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(112, 44)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "취소"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'ErrorReportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(1060, 900)
        Me.Controls.Add(Me.lblNotice)
        Me.Controls.Add(Me.pnlMine)
        Me.Controls.Add(Me.rbErr)
        Me.Controls.Add(Me.rbIdea)
        Me.Controls.Add(Me.rbQna)
        Me.Controls.Add(Me.lnkMyReports)
        Me.Controls.Add(Me.lnkHomepage)
        Me.Controls.Add(Me.lblSearchHint)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.panSearch)
        Me.Controls.Add(Me.lblGuide)
        Me.Controls.Add(Me.lblContact)
        Me.Controls.Add(Me.txtContact)
        Me.Controls.Add(Me.pnlEditor)
        Me.Controls.Add(Me.btnCapture)
        Me.Controls.Add(Me.chkShot)
        ' 첨부(파일): 화면캡처 옆, 색 다르게
        Me.btnAttach.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAttach.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.btnAttach.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAttach.FlatAppearance.BorderSize = 0
        Me.btnAttach.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAttach.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.btnAttach.Location = New System.Drawing.Point(200, 780)
        Me.btnAttach.Name = "btnAttach"
        Me.btnAttach.Size = New System.Drawing.Size(150, 38)
        Me.btnAttach.Text = "📎 파일 첨부"
        Me.btnAttach.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAttach.UseVisualStyleBackColor = False
        ' 첨부한 파일 이름
        Me.lblAttachList.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblAttachList.AutoSize = False
        Me.lblAttachList.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblAttachList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(98, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.lblAttachList.Location = New System.Drawing.Point(364, 782)
        Me.lblAttachList.Name = "lblAttachList"
        Me.lblAttachList.Size = New System.Drawing.Size(150, 36)
        Me.lblAttachList.Text = ""
        Me.lblAttachList.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Controls.Add(Me.btnAttach)
        Me.Controls.Add(Me.lblAttachList)
        Me.Controls.Add(Me.lblAttach)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.panHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(760, 640)
        Me.Name = "ErrorReportForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "오류보고·제안"
        Me.panHeader.ResumeLayout(False)
        Me.panHeader.PerformLayout()
        Me.pnlMine.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

End Class
End Namespace
