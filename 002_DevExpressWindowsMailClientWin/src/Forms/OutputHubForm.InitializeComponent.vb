Namespace Forms
Partial Class OutputHubForm
    Inherits EduXtraForm

    Private Sub InitializeComponent()
        Me.pnlHeader = New Panel()
        Me.lblTitle = New Label()
        Me.lblSub = New Label()
        Me.pnlLeft = New Panel()
        Me.lblDocCap = New Label()
        Me.lstDoc = New ListBox()
        Me.pnlRight = New Panel()
        Me.lblCondCap = New Label()
        Me.lblGrade = New Label()
        Me.cboGrade = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblBan = New Label()
        Me.cboBan = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblHakki = New Label()
        Me.cboHakki = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblSubject = New Label()
        Me.cboSubject = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblForm = New Label()
        Me.cboForm = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblHint = New Label()
        Me.btnPreview = New Button()
        Me.btnClose = New Button()
        Me.btnBundle = New Button()
        Me.btnAiForm = New Button()
        Me.btnFormBox = New Button()
        Me.btnHwpAsm = New Button()
        Me.pnlFooter = New Panel()
        Me.pnlPreview = New Panel()
        Me.lblPreviewCap = New Label()
        Me.pnl과목열 = New FlowLayoutPanel()
        Me.lblFillCap = New Label()
        Me.chk성취 = New CheckBox()
        Me.chk평가 = New CheckBox()
        Me.chk관련 = New CheckBox()
        Me.chk비고 = New CheckBox()
        Me.chk학습활동 = New CheckBox()
        Me.chk쪽수 = New CheckBox()
        Me.chk준비물 = New CheckBox()
        Me.chk차시 = New CheckBox()
        Me.chk증배 = New CheckBox()
        Me.lblShapeCap = New Label()
        Me.chk병합 = New CheckBox()
        Me.chk누계 = New CheckBox()
        Me.chk빈줄 = New CheckBox()
        Me.lblPaperCap = New Label()
        Me.btnA4 = New Button()
        Me.btnA4W = New Button()
        Me.btnA3 = New Button()
        Me.lbl열생김1 = New Label()
        Me.lbl열생김2 = New Label()
        Me.lblDocOptCap = New Label()
        Me.pnl문서옵션 = New FlowLayoutPanel()
        Me.pnlPageTabs = New Panel()
        Me.btnPage공식 = New Button()
        Me.btnPage학부모 = New Button()
        CType(Me.cboGrade.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboBan.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboHakki.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboSubject.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboForm.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeader.SuspendLayout()
        Me.pnlLeft.SuspendLayout()
        Me.pnlPageTabs.SuspendLayout()
        Me.pnlRight.SuspendLayout()
        Me.pnlPreview.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblSub)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1440, 54)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = False
        Me.lblTitle.BackColor = Color.Transparent
        Me.lblTitle.Font = New Font("맑은 고딕", 13.0!, FontStyle.Bold)
        Me.lblTitle.ForeColor = Color.White
        Me.lblTitle.Location = New System.Drawing.Point(18, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(200, 54)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "출력"
        Me.lblTitle.TextAlign = ContentAlignment.MiddleLeft
        '
        'lblSub
        '
        Me.lblSub.AutoSize = False
        Me.lblSub.BackColor = Color.Transparent
        Me.lblSub.Font = New Font("맑은 고딕", 9.5!)
        Me.lblSub.ForeColor = Color.FromArgb(CType(CType(195, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.lblSub.Location = New System.Drawing.Point(220, 0)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(1180, 54)
        Me.lblSub.TabIndex = 1
        Me.lblSub.Text = "뽑을 것을 고르고 [미리보기]를 누르십시오. 화면으로 먼저 본 뒤 한글·워드로 내보냅니다."
        Me.lblSub.TextAlign = ContentAlignment.MiddleLeft
        '
        'pnlLeft
        '
        Me.pnlLeft.BackColor = Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.pnlLeft.Controls.Add(Me.lstDoc)
        Me.pnlLeft.Controls.Add(Me.lblDocCap)
        Me.pnlLeft.Controls.Add(Me.pnlPageTabs)
        Me.pnlLeft.Dock = DockStyle.Left
        Me.pnlLeft.Location = New System.Drawing.Point(0, 54)
        Me.pnlLeft.Name = "pnlLeft"
        Me.pnlLeft.Padding = New Padding(16, 14, 8, 14)
        Me.pnlLeft.Size = New System.Drawing.Size(340, 766)
        Me.pnlLeft.TabIndex = 1
        '
        'lblDocCap
        '
        Me.lblDocCap.Dock = DockStyle.Top
        Me.lblDocCap.BackColor = Color.Transparent
        Me.lblDocCap.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.lblDocCap.ForeColor = Color.FromArgb(CType(CType(195, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.lblDocCap.Location = New System.Drawing.Point(16, 14)
        Me.lblDocCap.Name = "lblDocCap"
        Me.lblDocCap.Size = New System.Drawing.Size(336, 30)
        Me.lblDocCap.TabIndex = 0
        Me.lblDocCap.Text = "무엇을 뽑을까요   (하나만 고릅니다)"
        Me.lblDocCap.TextAlign = ContentAlignment.MiddleLeft
        '
        'pnlPageTabs
        '
        Me.pnlPageTabs.BackColor = Color.Transparent
        Me.pnlPageTabs.Controls.Add(Me.btnPage공식)
        Me.pnlPageTabs.Controls.Add(Me.btnPage학부모)
        Me.pnlPageTabs.Dock = DockStyle.Top
        Me.pnlPageTabs.Location = New System.Drawing.Point(16, 14)
        Me.pnlPageTabs.Name = "pnlPageTabs"
        Me.pnlPageTabs.Size = New System.Drawing.Size(316, 44)
        Me.pnlPageTabs.TabIndex = 2
        '
        'btnPage공식
        '
        Me.btnPage공식.FlatAppearance.BorderColor = Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnPage공식.FlatStyle = FlatStyle.Flat
        Me.btnPage공식.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
        Me.btnPage공식.Location = New System.Drawing.Point(0, 2)
        Me.btnPage공식.Name = "btnPage공식"
        Me.btnPage공식.Size = New System.Drawing.Size(154, 36)
        Me.btnPage공식.TabIndex = 0
        Me.btnPage공식.Text = "학교공식"
        Me.btnPage공식.TextAlign = ContentAlignment.MiddleCenter
        Me.btnPage공식.UseVisualStyleBackColor = False
        '
        'btnPage학부모
        '
        Me.btnPage학부모.FlatAppearance.BorderColor = Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnPage학부모.FlatStyle = FlatStyle.Flat
        Me.btnPage학부모.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
        Me.btnPage학부모.Location = New System.Drawing.Point(162, 2)
        Me.btnPage학부모.Name = "btnPage학부모"
        Me.btnPage학부모.Size = New System.Drawing.Size(154, 36)
        Me.btnPage학부모.TabIndex = 1
        Me.btnPage학부모.Text = "학부모용"
        Me.btnPage학부모.TextAlign = ContentAlignment.MiddleCenter
        Me.btnPage학부모.UseVisualStyleBackColor = False
        '
        'lstDoc
        '
        Me.lstDoc.BackColor = Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lstDoc.BorderStyle = BorderStyle.None
        Me.lstDoc.Dock = DockStyle.Fill
        Me.lstDoc.DrawMode = DrawMode.OwnerDrawVariable
        Me.lstDoc.Font = New Font("맑은 고딕", 11.0!)
        Me.lstDoc.IntegralHeight = False
        Me.lstDoc.ItemHeight = 52
        Me.lstDoc.Location = New System.Drawing.Point(16, 44)
        Me.lstDoc.Name = "lstDoc"
        Me.lstDoc.Size = New System.Drawing.Size(336, 454)
        Me.lstDoc.TabIndex = 1
        '
        'pnlRight
        '
        Me.pnlRight.BackColor = Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.pnlRight.AutoScroll = True
        Me.pnlRight.Controls.Add(Me.lblDocOptCap)
        Me.pnlRight.Controls.Add(Me.pnl문서옵션)
        Me.pnlRight.Controls.Add(Me.lbl열생김1)
        Me.pnlRight.Controls.Add(Me.lbl열생김2)
        Me.pnlRight.Controls.Add(Me.lblFillCap)
        Me.pnlRight.Controls.Add(Me.chk성취)
        Me.pnlRight.Controls.Add(Me.chk평가)
        Me.pnlRight.Controls.Add(Me.chk관련)
        Me.pnlRight.Controls.Add(Me.chk비고)
        Me.pnlRight.Controls.Add(Me.chk학습활동)
        Me.pnlRight.Controls.Add(Me.chk쪽수)
        Me.pnlRight.Controls.Add(Me.chk준비물)
        Me.pnlRight.Controls.Add(Me.chk차시)
        Me.pnlRight.Controls.Add(Me.chk증배)
        Me.pnlRight.Controls.Add(Me.lblShapeCap)
        Me.pnlRight.Controls.Add(Me.chk병합)
        Me.pnlRight.Controls.Add(Me.chk누계)
        Me.pnlRight.Controls.Add(Me.chk빈줄)
        Me.pnlRight.Controls.Add(Me.cboForm)
        Me.pnlRight.Controls.Add(Me.lblForm)
        Me.pnlRight.Controls.Add(Me.cboSubject)
        Me.pnlRight.Controls.Add(Me.lblSubject)
        Me.pnlRight.Controls.Add(Me.cboHakki)
        Me.pnlRight.Controls.Add(Me.lblHakki)
        Me.pnlRight.Controls.Add(Me.cboBan)
        Me.pnlRight.Controls.Add(Me.lblBan)
        Me.pnlRight.Controls.Add(Me.cboGrade)
        Me.pnlRight.Controls.Add(Me.lblGrade)
        Me.pnlRight.Controls.Add(Me.lblCondCap)
        Me.pnlRight.Dock = DockStyle.Left
        Me.pnlRight.Location = New System.Drawing.Point(340, 54)
        Me.pnlRight.Name = "pnlRight"
        Me.pnlRight.Size = New System.Drawing.Size(360, 766)
        Me.pnlRight.TabIndex = 2
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.pnlPreview.Controls.Add(Me.pnl과목열)
        Me.pnlPreview.Controls.Add(Me.lblPreviewCap)
        Me.pnlPreview.Controls.Add(Me.lblHint)
        Me.pnlPreview.Dock = DockStyle.Fill
        Me.pnlPreview.Location = New System.Drawing.Point(700, 54)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(740, 766)
        Me.pnlPreview.TabIndex = 3
        '
        'lblPreviewCap
        '
        Me.lblPreviewCap.AutoSize = False
        Me.lblPreviewCap.BackColor = Color.Transparent
        Me.lblPreviewCap.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.lblPreviewCap.ForeColor = Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblPreviewCap.Location = New System.Drawing.Point(20, 12)
        Me.lblPreviewCap.Name = "lblPreviewCap"
        Me.lblPreviewCap.Size = New System.Drawing.Size(520, 28)
        Me.lblPreviewCap.TabIndex = 0
        Me.lblPreviewCap.Text = "이렇게 나옵니다   (고른 칸만 나타납니다)"
        Me.lblPreviewCap.TextAlign = ContentAlignment.MiddleLeft
        '
        'pnl과목열
        '
        Me.pnl과목열.BackColor = Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.pnl과목열.BorderStyle = BorderStyle.None
        Me.pnl과목열.Location = New System.Drawing.Point(20, 42)
        Me.pnl과목열.Name = "pnl과목열"
        Me.pnl과목열.Padding = New Padding(8, 4, 4, 2)
        Me.pnl과목열.Size = New System.Drawing.Size(700, 62)
        Me.pnl과목열.Visible = False
        '
        'lblCondCap
        '
        Me.lblCondCap.AutoSize = False
        Me.lblCondCap.BackColor = Color.Transparent
        Me.lblCondCap.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.lblCondCap.ForeColor = Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblCondCap.Location = New System.Drawing.Point(26, 14)
        Me.lblCondCap.Name = "lblCondCap"
        Me.lblCondCap.Size = New System.Drawing.Size(300, 30)
        Me.lblCondCap.TabIndex = 0
        Me.lblCondCap.Text = "어떤 것으로"
        Me.lblCondCap.TextAlign = ContentAlignment.MiddleLeft
        '
        'lblGrade
        '
        Me.lblGrade.AutoSize = False
        Me.lblGrade.BackColor = Color.Transparent
        Me.lblGrade.Font = New Font("맑은 고딕", 9.5!)
        Me.lblGrade.ForeColor = Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblGrade.Location = New System.Drawing.Point(26, 52)
        Me.lblGrade.Name = "lblGrade"
        Me.lblGrade.Size = New System.Drawing.Size(120, 22)
        Me.lblGrade.TabIndex = 1
        Me.lblGrade.Text = "학년"
        Me.lblGrade.TextAlign = ContentAlignment.MiddleLeft
        '
        'cboGrade
        '
        Me.cboGrade.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboGrade.Properties.Appearance.Font = New Font("맑은 고딕", 10.5!)
        Me.cboGrade.Properties.Appearance.Options.UseFont = True
        Me.cboGrade.Location = New System.Drawing.Point(26, 76)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.Size = New System.Drawing.Size(120, 27)
        Me.cboGrade.TabIndex = 2
        '
        'lblBan
        '
        Me.lblBan.AutoSize = False
        Me.lblBan.BackColor = Color.Transparent
        Me.lblBan.Font = New Font("맑은 고딕", 9.5!)
        Me.lblBan.ForeColor = Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblBan.Location = New System.Drawing.Point(196, 52)
        Me.lblBan.Name = "lblBan"
        Me.lblBan.Size = New System.Drawing.Size(120, 22)
        Me.lblBan.TabIndex = 3
        Me.lblBan.Text = "반"
        Me.lblBan.TextAlign = ContentAlignment.MiddleLeft
        '
        'cboBan
        '
        Me.cboBan.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboBan.Properties.Appearance.Font = New Font("맑은 고딕", 10.5!)
        Me.cboBan.Properties.Appearance.Options.UseFont = True
        Me.cboBan.Location = New System.Drawing.Point(196, 76)
        Me.cboBan.Name = "cboBan"
        Me.cboBan.Size = New System.Drawing.Size(120, 27)
        Me.cboBan.TabIndex = 4
        '
        'lblHakki
        '
        Me.lblHakki.AutoSize = False
        Me.lblHakki.BackColor = Color.Transparent
        Me.lblHakki.Font = New Font("맑은 고딕", 9.5!)
        Me.lblHakki.ForeColor = Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblHakki.Location = New System.Drawing.Point(26, 118)
        Me.lblHakki.Name = "lblHakki"
        Me.lblHakki.Size = New System.Drawing.Size(120, 22)
        Me.lblHakki.TabIndex = 5
        Me.lblHakki.Text = "학기"
        Me.lblHakki.TextAlign = ContentAlignment.MiddleLeft
        '
        'cboHakki
        '
        Me.cboHakki.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboHakki.Properties.Appearance.Font = New Font("맑은 고딕", 10.5!)
        Me.cboHakki.Properties.Appearance.Options.UseFont = True
        Me.cboHakki.Location = New System.Drawing.Point(26, 142)
        Me.cboHakki.Name = "cboHakki"
        Me.cboHakki.Size = New System.Drawing.Size(120, 27)
        Me.cboHakki.TabIndex = 6
        '
        'lblSubject
        '
        Me.lblSubject.AutoSize = False
        Me.lblSubject.BackColor = Color.Transparent
        Me.lblSubject.Font = New Font("맑은 고딕", 9.5!)
        Me.lblSubject.ForeColor = Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblSubject.Location = New System.Drawing.Point(196, 118)
        Me.lblSubject.Name = "lblSubject"
        Me.lblSubject.Size = New System.Drawing.Size(120, 22)
        Me.lblSubject.TabIndex = 7
        Me.lblSubject.Text = "과목"
        Me.lblSubject.TextAlign = ContentAlignment.MiddleLeft
        '
        'cboSubject
        '
        Me.cboSubject.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboSubject.Properties.Appearance.Font = New Font("맑은 고딕", 10.5!)
        Me.cboSubject.Properties.Appearance.Options.UseFont = True
        Me.cboSubject.Location = New System.Drawing.Point(196, 142)
        Me.cboSubject.Name = "cboSubject"
        Me.cboSubject.Size = New System.Drawing.Size(120, 27)
        Me.cboSubject.TabIndex = 8
        '
        'lblForm
        '
        Me.lblForm.AutoSize = False
        Me.lblForm.BackColor = Color.Transparent
        Me.lblForm.Font = New Font("맑은 고딕", 9.5!)
        Me.lblForm.ForeColor = Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblForm.Location = New System.Drawing.Point(26, 184)
        Me.lblForm.Name = "lblForm"
        Me.lblForm.Size = New System.Drawing.Size(290, 22)
        Me.lblForm.TabIndex = 9
        Me.lblForm.Text = "양식"
        Me.lblForm.TextAlign = ContentAlignment.MiddleLeft
        '
        'cboForm
        '
        Me.cboForm.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboForm.Properties.Appearance.Font = New Font("맑은 고딕", 10.5!)
        Me.cboForm.Properties.Appearance.Options.UseFont = True
        Me.cboForm.Location = New System.Drawing.Point(26, 208)
        Me.cboForm.Name = "cboForm"
        Me.cboForm.Size = New System.Drawing.Size(290, 27)
        Me.cboForm.TabIndex = 10
        '
        'lblHint
        '
        Me.lblHint.BackColor = Color.Transparent
        Me.lblHint.Font = New Font("맑은 고딕", 9.5!)
        Me.lblHint.ForeColor = Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.lblHint.Location = New System.Drawing.Point(22, 560)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Size = New System.Drawing.Size(720, 80)
        Me.lblHint.TabIndex = 11
        Me.lblHint.Text = ""
        '
        'lblFillCap
        '
        Me.lblFillCap.AutoSize = False
        Me.lblFillCap.BackColor = Color.Transparent
        Me.lblFillCap.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.lblFillCap.ForeColor = Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblFillCap.Location = New System.Drawing.Point(26, 258)
        Me.lblFillCap.Name = "lblFillCap"
        Me.lblFillCap.Size = New System.Drawing.Size(260, 24)
        Me.lblFillCap.Text = "넣을 칸"
        Me.lblFillCap.TextAlign = ContentAlignment.MiddleLeft
        '
        'chk성취
        '
        Me.chk성취.AutoSize = False
        Me.chk성취.Font = New Font("맑은 고딕", 9.5!)
        Me.chk성취.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk성취.Location = New System.Drawing.Point(26, 290)
        Me.chk성취.Name = "chk성취"
        Me.chk성취.Size = New System.Drawing.Size(170, 24)
        Me.chk성취.Text = "성취기준 포함"
        Me.chk성취.UseVisualStyleBackColor = True
        '
        'chk평가
        '
        Me.chk평가.AutoSize = False
        Me.chk평가.Font = New Font("맑은 고딕", 9.5!)
        Me.chk평가.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk평가.Location = New System.Drawing.Point(26, 316)
        Me.chk평가.Name = "chk평가"
        Me.chk평가.Size = New System.Drawing.Size(170, 24)
        Me.chk평가.Text = "평가계획 포함"
        Me.chk평가.UseVisualStyleBackColor = True
        '
        'chk관련
        '
        Me.chk관련.AutoSize = False
        Me.chk관련.Font = New Font("맑은 고딕", 9.5!)
        Me.chk관련.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk관련.Location = New System.Drawing.Point(26, 342)
        Me.chk관련.Name = "chk관련"
        Me.chk관련.Size = New System.Drawing.Size(200, 24)
        Me.chk관련.Text = "관련영역 포함"
        Me.chk관련.UseVisualStyleBackColor = True
        '
        'chk비고
        '
        Me.chk비고.AutoSize = False
        Me.chk비고.Font = New Font("맑은 고딕", 9.5!)
        Me.chk비고.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk비고.Location = New System.Drawing.Point(26, 368)
        Me.chk비고.Name = "chk비고"
        Me.chk비고.Size = New System.Drawing.Size(200, 24)
        Me.chk비고.Text = "비고란 포함"
        Me.chk비고.UseVisualStyleBackColor = True
        '
        'chk학습활동
        '
        Me.chk학습활동.AutoSize = False
        Me.chk학습활동.Font = New Font("맑은 고딕", 9.5!)
        Me.chk학습활동.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk학습활동.Location = New System.Drawing.Point(26, 394)
        Me.chk학습활동.Name = "chk학습활동"
        Me.chk학습활동.Size = New System.Drawing.Size(220, 24)
        Me.chk학습활동.Text = "학습활동(내용) 포함"
        Me.chk학습활동.UseVisualStyleBackColor = True
        '
        'chk쪽수
        '
        Me.chk쪽수.AutoSize = False
        Me.chk쪽수.Font = New Font("맑은 고딕", 9.5!)
        Me.chk쪽수.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk쪽수.Location = New System.Drawing.Point(26, 420)
        Me.chk쪽수.Name = "chk쪽수"
        Me.chk쪽수.Size = New System.Drawing.Size(200, 24)
        Me.chk쪽수.Text = "쪽수"
        Me.chk쪽수.UseVisualStyleBackColor = True
        '
        'chk준비물
        '
        Me.chk준비물.AutoSize = False
        Me.chk준비물.Font = New Font("맑은 고딕", 9.5!)
        Me.chk준비물.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk준비물.Location = New System.Drawing.Point(26, 446)
        Me.chk준비물.Name = "chk준비물"
        Me.chk준비물.Size = New System.Drawing.Size(250, 24)
        Me.chk준비물.Text = "준비물"
        Me.chk준비물.UseVisualStyleBackColor = True
        '
        'chk차시
        '
        Me.chk차시.AutoSize = False
        Me.chk차시.Font = New Font("맑은 고딕", 9.5!)
        Me.chk차시.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk차시.Location = New System.Drawing.Point(26, 472)
        Me.chk차시.Name = "chk차시"
        Me.chk차시.Size = New System.Drawing.Size(200, 24)
        Me.chk차시.Text = "차시"
        Me.chk차시.UseVisualStyleBackColor = True
        '
        'chk증배
        '
        Me.chk증배.AutoSize = False
        Me.chk증배.Font = New Font("맑은 고딕", 9.5!)
        Me.chk증배.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk증배.Location = New System.Drawing.Point(26, 498)
        Me.chk증배.Name = "chk증배"
        Me.chk증배.Size = New System.Drawing.Size(250, 24)
        Me.chk증배.Text = "시수증배(감축) 표시"
        Me.chk증배.UseVisualStyleBackColor = True
        '
        'lbl열생김1
        '
        Me.lbl열생김1.AutoSize = False
        Me.lbl열생김1.BackColor = Color.Transparent
        Me.lbl열생김1.Font = New Font("맑은 고딕", 9.0!)
        Me.lbl열생김1.ForeColor = Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.lbl열생김1.Location = New System.Drawing.Point(226, 290)
        Me.lbl열생김1.Name = "lbl열생김1"
        Me.lbl열생김1.Size = New System.Drawing.Size(96, 24)
        Me.lbl열생김1.Text = "→ 열 생김"
        Me.lbl열생김1.TextAlign = ContentAlignment.MiddleRight
        '
        'lbl열생김2
        '
        Me.lbl열생김2.AutoSize = False
        Me.lbl열생김2.BackColor = Color.Transparent
        Me.lbl열생김2.Font = New Font("맑은 고딕", 9.0!)
        Me.lbl열생김2.ForeColor = Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.lbl열생김2.Location = New System.Drawing.Point(206, 316)
        Me.lbl열생김2.Name = "lbl열생김2"
        Me.lbl열생김2.Size = New System.Drawing.Size(116, 24)
        Me.lbl열생김2.Text = "→ 주제 아래"
        Me.lbl열생김2.TextAlign = ContentAlignment.MiddleRight
        '
        'lblDocOptCap
        '
        Me.lblDocOptCap.AutoSize = False
        Me.lblDocOptCap.BackColor = Color.Transparent
        Me.lblDocOptCap.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.lblDocOptCap.ForeColor = Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblDocOptCap.Location = New System.Drawing.Point(26, 258)
        Me.lblDocOptCap.Name = "lblDocOptCap"
        Me.lblDocOptCap.Size = New System.Drawing.Size(260, 24)
        Me.lblDocOptCap.Text = "넣을 칸"
        Me.lblDocOptCap.TextAlign = ContentAlignment.MiddleLeft
        Me.lblDocOptCap.Visible = False
        '
        'pnl문서옵션
        '
        Me.pnl문서옵션.AutoScroll = False
        Me.pnl문서옵션.BackColor = Color.Transparent
        Me.pnl문서옵션.FlowDirection = FlowDirection.TopDown
        Me.pnl문서옵션.Location = New System.Drawing.Point(24, 288)
        Me.pnl문서옵션.Name = "pnl문서옵션"
        Me.pnl문서옵션.Size = New System.Drawing.Size(300, 330)
        Me.pnl문서옵션.WrapContents = False
        Me.pnl문서옵션.Visible = False
        '
        'lblShapeCap
        '
        Me.lblShapeCap.AutoSize = False
        Me.lblShapeCap.BackColor = Color.Transparent
        Me.lblShapeCap.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.lblShapeCap.ForeColor = Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblShapeCap.Location = New System.Drawing.Point(26, 536)
        Me.lblShapeCap.Name = "lblShapeCap"
        Me.lblShapeCap.Size = New System.Drawing.Size(260, 24)
        Me.lblShapeCap.Text = "표 모양"
        Me.lblShapeCap.TextAlign = ContentAlignment.MiddleLeft
        '
        'chk병합
        '
        Me.chk병합.AutoSize = False
        Me.chk병합.BackColor = Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(222, Byte), Integer))
        Me.chk병합.FlatStyle = FlatStyle.Flat
        Me.chk병합.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
        Me.chk병합.ForeColor = Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.chk병합.Location = New System.Drawing.Point(26, 566)
        Me.chk병합.Name = "chk병합"
        Me.chk병합.Padding = New Padding(6, 0, 0, 0)
        Me.chk병합.Size = New System.Drawing.Size(260, 30)
        Me.chk병합.Text = "기간 열 셀병합 (일반교과)"
        Me.chk병합.UseVisualStyleBackColor = False
        '
        'chk누계
        '
        Me.chk누계.AutoSize = False
        Me.chk누계.Font = New Font("맑은 고딕", 9.5!)
        Me.chk누계.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk누계.Location = New System.Drawing.Point(26, 604)
        Me.chk누계.Name = "chk누계"
        Me.chk누계.Size = New System.Drawing.Size(200, 24)
        Me.chk누계.Text = "누계 표시"
        Me.chk누계.UseVisualStyleBackColor = True
        '
        'chk빈줄
        '
        Me.chk빈줄.AutoSize = False
        Me.chk빈줄.Font = New Font("맑은 고딕", 9.5!)
        Me.chk빈줄.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.chk빈줄.Location = New System.Drawing.Point(26, 630)
        Me.chk빈줄.Name = "chk빈줄"
        Me.chk빈줄.Size = New System.Drawing.Size(200, 24)
        Me.chk빈줄.Text = "빈 줄 감추기"
        Me.chk빈줄.UseVisualStyleBackColor = True
        '
        'lblPaperCap
        '
        Me.lblPaperCap.AutoSize = False
        Me.lblPaperCap.BackColor = Color.Transparent
        Me.lblPaperCap.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.lblPaperCap.ForeColor = Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblPaperCap.Location = New System.Drawing.Point(26, 664)
        Me.lblPaperCap.Name = "lblPaperCap"
        Me.lblPaperCap.Size = New System.Drawing.Size(260, 24)
        Me.lblPaperCap.Text = "용지"
        Me.lblPaperCap.TextAlign = ContentAlignment.MiddleLeft
        '
        'btnA4
        '
        Me.btnA4.FlatStyle = FlatStyle.Flat
        Me.btnA4.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
        Me.btnA4.Location = New System.Drawing.Point(26, 692)
        Me.btnA4.Name = "btnA4"
        Me.btnA4.Size = New System.Drawing.Size(58, 30)
        Me.btnA4.Text = "A4"
        Me.btnA4.TextAlign = ContentAlignment.MiddleCenter
        Me.btnA4.UseVisualStyleBackColor = False
        '
        'btnA4W
        '
        Me.btnA4W.FlatStyle = FlatStyle.Flat
        Me.btnA4W.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
        Me.btnA4W.Location = New System.Drawing.Point(90, 692)
        Me.btnA4W.Name = "btnA4W"
        Me.btnA4W.Size = New System.Drawing.Size(80, 30)
        Me.btnA4W.Text = "A4 가로"
        Me.btnA4W.TextAlign = ContentAlignment.MiddleCenter
        Me.btnA4W.UseVisualStyleBackColor = False
        '
        'btnA3
        '
        Me.btnA3.FlatStyle = FlatStyle.Flat
        Me.btnA3.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
        Me.btnA3.Location = New System.Drawing.Point(176, 692)
        Me.btnA3.Name = "btnA3"
        Me.btnA3.Size = New System.Drawing.Size(58, 30)
        Me.btnA3.Text = "A3"
        Me.btnA3.TextAlign = ContentAlignment.MiddleCenter
        Me.btnA3.UseVisualStyleBackColor = False
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Controls.Add(Me.btnPreview)
        Me.pnlFooter.Controls.Add(Me.btnAiForm)
        Me.pnlFooter.Controls.Add(Me.btnFormBox)
        Me.pnlFooter.Controls.Add(Me.btnHwpAsm)
        Me.pnlFooter.Dock = DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 820)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(1440, 60)
        Me.pnlFooter.TabIndex = 3
        '
        'btnPreview
        '
        Me.btnPreview.BackColor = Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnPreview.FlatStyle = FlatStyle.Flat
        Me.btnPreview.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.btnPreview.ForeColor = Color.White
        Me.btnPreview.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        Me.btnPreview.Location = New System.Drawing.Point(1188, 12)
        Me.btnPreview.Name = "btnPreview"
        Me.btnPreview.Size = New System.Drawing.Size(130, 36)
        Me.btnPreview.TabIndex = 0
        Me.btnPreview.Text = "크게 보기"
        Me.btnPreview.TextAlign = ContentAlignment.MiddleCenter
        Me.btnPreview.UseVisualStyleBackColor = False
        '
        'btnAiForm
        '
        Me.btnAiForm.BackColor = Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.btnAiForm.FlatStyle = FlatStyle.Flat
        Me.btnAiForm.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
        Me.btnAiForm.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.btnAiForm.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        Me.btnAiForm.Location = New System.Drawing.Point(16, 12)
        Me.btnAiForm.Name = "btnAiForm"
        Me.btnAiForm.Size = New System.Drawing.Size(150, 36)
        Me.btnAiForm.TabIndex = 3
        Me.btnAiForm.Text = "AI 양식 만들기"
        Me.btnAiForm.TextAlign = ContentAlignment.MiddleCenter
        Me.btnAiForm.UseVisualStyleBackColor = False
        '
        'btnFormBox
        '
        Me.btnFormBox.BackColor = Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.btnFormBox.FlatStyle = FlatStyle.Flat
        Me.btnFormBox.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
        Me.btnFormBox.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.btnFormBox.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        Me.btnFormBox.Location = New System.Drawing.Point(176, 12)
        Me.btnFormBox.Name = "btnFormBox"
        Me.btnFormBox.Size = New System.Drawing.Size(140, 36)
        Me.btnFormBox.TabIndex = 4
        Me.btnFormBox.Text = "양식 보관함"
        Me.btnFormBox.TextAlign = ContentAlignment.MiddleCenter
        Me.btnFormBox.UseVisualStyleBackColor = False
        '
        'btnHwpAsm
        '
        Me.btnHwpAsm.BackColor = Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.btnHwpAsm.FlatStyle = FlatStyle.Flat
        Me.btnHwpAsm.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
        Me.btnHwpAsm.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.btnHwpAsm.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Left), AnchorStyles)
        Me.btnHwpAsm.Location = New System.Drawing.Point(326, 12)
        Me.btnHwpAsm.Name = "btnHwpAsm"
        Me.btnHwpAsm.Size = New System.Drawing.Size(150, 36)
        Me.btnHwpAsm.TabIndex = 5
        Me.btnHwpAsm.Text = "한글 문서 조립"
        Me.btnHwpAsm.TextAlign = ContentAlignment.MiddleCenter
        Me.btnHwpAsm.UseVisualStyleBackColor = False
        '
        'btnBundle
        '
        Me.btnBundle.BackColor = Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.btnBundle.FlatStyle = FlatStyle.Flat
        Me.btnBundle.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
        Me.btnBundle.ForeColor = Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.btnBundle.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        Me.btnBundle.Location = New System.Drawing.Point(1004, 12)
        Me.btnBundle.Name = "btnBundle"
        Me.btnBundle.Size = New System.Drawing.Size(172, 36)
        Me.btnBundle.TabIndex = 2
        Me.btnBundle.Text = "여러 개 묶어 뽑기…"
        Me.btnBundle.TextAlign = ContentAlignment.MiddleCenter
        Me.btnBundle.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnClose.FlatStyle = FlatStyle.Flat
        Me.btnClose.Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold)
        Me.btnClose.ForeColor = Color.White
        Me.btnClose.Anchor = CType((AnchorStyles.Bottom Or AnchorStyles.Right), AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(1330, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 36)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'OutputHubForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1440, 880)
        Me.Controls.Add(Me.pnlPreview)
        Me.Controls.Add(Me.pnlRight)
        Me.Controls.Add(Me.pnlLeft)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New Font("맑은 고딕", 9.75!)
        Me.Name = "OutputHubForm"
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.WindowState = FormWindowState.Maximized
        Me.Text = "출력"
        CType(Me.cboGrade.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboBan.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboHakki.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboSubject.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboForm.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlLeft.ResumeLayout(False)
        Me.pnlPageTabs.ResumeLayout(False)
        Me.pnlRight.ResumeLayout(False)
        Me.pnlPreview.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
End Namespace
