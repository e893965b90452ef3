Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextbookSelectForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer = Nothing

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.lblIdentity = New System.Windows.Forms.Label()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.btnGrade3 = New System.Windows.Forms.Button()
        Me.btnGrade4 = New System.Windows.Forms.Button()
        Me.btnGrade5 = New System.Windows.Forms.Button()
        Me.btnGrade6 = New System.Windows.Forms.Button()
        Me.grpSubjects = New System.Windows.Forms.GroupBox()
        Me.lbl국어 = New System.Windows.Forms.Label()
        Me.cbo국어 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb국어 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl사회 = New System.Windows.Forms.Label()
        Me.cbo사회 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb사회 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl도덕 = New System.Windows.Forms.Label()
        Me.cbo도덕 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb도덕 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl수학 = New System.Windows.Forms.Label()
        Me.cbo수학 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb수학 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl과학 = New System.Windows.Forms.Label()
        Me.cbo과학 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb과학 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl실과 = New System.Windows.Forms.Label()
        Me.cbo실과 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb실과 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl체육 = New System.Windows.Forms.Label()
        Me.cbo체육 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb체육 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl음악 = New System.Windows.Forms.Label()
        Me.cbo음악 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb음악 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl미술 = New System.Windows.Forms.Label()
        Me.cbo미술 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb미술 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl영어 = New System.Windows.Forms.Label()
        Me.cbo영어 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb영어 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl바른생활 = New System.Windows.Forms.Label()
        Me.cbo바른생활 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb바른생활 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl슬기 = New System.Windows.Forms.Label()
        Me.cbo슬기 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb슬기 = New DevExpress.XtraEditors.SimpleButton()
        Me.lbl즐거운 = New System.Windows.Forms.Label()
        Me.cbo즐거운 = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnWeb즐거운 = New DevExpress.XtraEditors.SimpleButton()
        Me.lblColLeft = New System.Windows.Forms.Label()
        Me.lblColRight = New System.Windows.Forms.Label()
        Me.txtRef사회 = New DevExpress.XtraEditors.TextEdit()
        Me.txtRef수학 = New DevExpress.XtraEditors.TextEdit()
        Me.txtRef과학 = New DevExpress.XtraEditors.TextEdit()
        Me.txtRef실과 = New DevExpress.XtraEditors.TextEdit()
        Me.txtRef체육 = New DevExpress.XtraEditors.TextEdit()
        Me.txtRef음악 = New DevExpress.XtraEditors.TextEdit()
        Me.txtRef미술 = New DevExpress.XtraEditors.TextEdit()
        Me.txtRef영어 = New DevExpress.XtraEditors.TextEdit()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnHistory = New DevExpress.XtraEditors.SimpleButton()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.mainPanel.SuspendLayout()
        Me.grpSubjects.SuspendLayout()
        CType(Me.cbo국어.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo사회.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo도덕.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo수학.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo과학.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo실과.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo체육.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo음악.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo미술.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo영어.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo바른생활.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo슬기.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cbo즐거운.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef사회.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef수학.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef과학.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef실과.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef체육.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef음악.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef미술.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.txtRef영어.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.lblIdentity)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(750, 50)
        Me.headerPanel.TabIndex = 3
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(20, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(400, 50)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "검인정 교과서 선택"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblIdentity
        '
        Me.lblIdentity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblIdentity.BackColor = System.Drawing.Color.Transparent
        Me.lblIdentity.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblIdentity.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblIdentity.Location = New System.Drawing.Point(360, 0)
        Me.lblIdentity.Name = "lblIdentity"
        Me.lblIdentity.Size = New System.Drawing.Size(378, 50)
        Me.lblIdentity.TabIndex = 1
        Me.lblIdentity.Text = ""
        Me.lblIdentity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'mainPanel
        '
        Me.mainPanel.BackColor = System.Drawing.Color.White
        Me.mainPanel.Controls.Add(Me.lblYear)
        Me.mainPanel.Controls.Add(Me.btnGrade3)
        Me.mainPanel.Controls.Add(Me.btnGrade4)
        Me.mainPanel.Controls.Add(Me.btnGrade5)
        Me.mainPanel.Controls.Add(Me.btnGrade6)
        Me.mainPanel.Controls.Add(Me.grpSubjects)
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Location = New System.Drawing.Point(0, 50)
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Size = New System.Drawing.Size(750, 668)
        Me.mainPanel.TabIndex = 0
        '
        'lblYear
        '
        Me.lblYear.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblYear.Location = New System.Drawing.Point(20, 12)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Size = New System.Drawing.Size(120, 30)
        Me.lblYear.TabIndex = 0
        Me.lblYear.Text = "학년도"
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnGrade3
        '
        Me.btnGrade3.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnGrade3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGrade3.FlatAppearance.BorderSize = 0
        Me.btnGrade3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGrade3.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGrade3.ForeColor = System.Drawing.Color.White
        Me.btnGrade3.Location = New System.Drawing.Point(150, 12)
        Me.btnGrade3.Name = "btnGrade3"
        Me.btnGrade3.Size = New System.Drawing.Size(80, 36)
        Me.btnGrade3.TabIndex = 3
        Me.btnGrade3.Tag = 3
        Me.btnGrade3.Text = "3학년"
        Me.btnGrade3.UseVisualStyleBackColor = False
        '
        'btnGrade4
        '
        Me.btnGrade4.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnGrade4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGrade4.FlatAppearance.BorderSize = 0
        Me.btnGrade4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGrade4.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGrade4.ForeColor = System.Drawing.Color.White
        Me.btnGrade4.Location = New System.Drawing.Point(238, 12)
        Me.btnGrade4.Name = "btnGrade4"
        Me.btnGrade4.Size = New System.Drawing.Size(80, 36)
        Me.btnGrade4.TabIndex = 4
        Me.btnGrade4.Tag = 4
        Me.btnGrade4.Text = "4학년"
        Me.btnGrade4.UseVisualStyleBackColor = False
        '
        'btnGrade5
        '
        Me.btnGrade5.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnGrade5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGrade5.FlatAppearance.BorderSize = 0
        Me.btnGrade5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGrade5.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGrade5.ForeColor = System.Drawing.Color.White
        Me.btnGrade5.Location = New System.Drawing.Point(326, 12)
        Me.btnGrade5.Name = "btnGrade5"
        Me.btnGrade5.Size = New System.Drawing.Size(80, 36)
        Me.btnGrade5.TabIndex = 5
        Me.btnGrade5.Tag = 5
        Me.btnGrade5.Text = "5학년"
        Me.btnGrade5.UseVisualStyleBackColor = False
        '
        'btnGrade6
        '
        Me.btnGrade6.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnGrade6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGrade6.FlatAppearance.BorderSize = 0
        Me.btnGrade6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGrade6.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGrade6.ForeColor = System.Drawing.Color.White
        Me.btnGrade6.Location = New System.Drawing.Point(414, 12)
        Me.btnGrade6.Name = "btnGrade6"
        Me.btnGrade6.Size = New System.Drawing.Size(80, 36)
        Me.btnGrade6.TabIndex = 6
        Me.btnGrade6.Tag = 6
        Me.btnGrade6.Text = "6학년"
        Me.btnGrade6.UseVisualStyleBackColor = False
        '
        'grpSubjects
        '
        Me.grpSubjects.Controls.Add(Me.lbl국어)
        Me.grpSubjects.Controls.Add(Me.cbo국어)
        Me.grpSubjects.Controls.Add(Me.btnWeb국어)
        Me.grpSubjects.Controls.Add(Me.lbl사회)
        Me.grpSubjects.Controls.Add(Me.cbo사회)
        Me.grpSubjects.Controls.Add(Me.btnWeb사회)
        Me.grpSubjects.Controls.Add(Me.lbl도덕)
        Me.grpSubjects.Controls.Add(Me.cbo도덕)
        Me.grpSubjects.Controls.Add(Me.btnWeb도덕)
        Me.grpSubjects.Controls.Add(Me.lbl수학)
        Me.grpSubjects.Controls.Add(Me.cbo수학)
        Me.grpSubjects.Controls.Add(Me.btnWeb수학)
        Me.grpSubjects.Controls.Add(Me.lbl과학)
        Me.grpSubjects.Controls.Add(Me.cbo과학)
        Me.grpSubjects.Controls.Add(Me.btnWeb과학)
        Me.grpSubjects.Controls.Add(Me.lbl실과)
        Me.grpSubjects.Controls.Add(Me.cbo실과)
        Me.grpSubjects.Controls.Add(Me.btnWeb실과)
        Me.grpSubjects.Controls.Add(Me.lbl체육)
        Me.grpSubjects.Controls.Add(Me.cbo체육)
        Me.grpSubjects.Controls.Add(Me.btnWeb체육)
        Me.grpSubjects.Controls.Add(Me.lbl음악)
        Me.grpSubjects.Controls.Add(Me.cbo음악)
        Me.grpSubjects.Controls.Add(Me.btnWeb음악)
        Me.grpSubjects.Controls.Add(Me.lbl미술)
        Me.grpSubjects.Controls.Add(Me.cbo미술)
        Me.grpSubjects.Controls.Add(Me.btnWeb미술)
        Me.grpSubjects.Controls.Add(Me.lbl영어)
        Me.grpSubjects.Controls.Add(Me.cbo영어)
        Me.grpSubjects.Controls.Add(Me.btnWeb영어)
        Me.grpSubjects.Controls.Add(Me.lbl바른생활)
        Me.grpSubjects.Controls.Add(Me.cbo바른생활)
        Me.grpSubjects.Controls.Add(Me.btnWeb바른생활)
        Me.grpSubjects.Controls.Add(Me.lbl슬기)
        Me.grpSubjects.Controls.Add(Me.cbo슬기)
        Me.grpSubjects.Controls.Add(Me.btnWeb슬기)
        Me.grpSubjects.Controls.Add(Me.lbl즐거운)
        Me.grpSubjects.Controls.Add(Me.cbo즐거운)
        Me.grpSubjects.Controls.Add(Me.btnWeb즐거운)
        Me.grpSubjects.Controls.Add(Me.lblColLeft)
        Me.grpSubjects.Controls.Add(Me.lblColRight)
        Me.grpSubjects.Controls.Add(Me.txtRef사회)
        Me.grpSubjects.Controls.Add(Me.txtRef수학)
        Me.grpSubjects.Controls.Add(Me.txtRef과학)
        Me.grpSubjects.Controls.Add(Me.txtRef실과)
        Me.grpSubjects.Controls.Add(Me.txtRef체육)
        Me.grpSubjects.Controls.Add(Me.txtRef음악)
        Me.grpSubjects.Controls.Add(Me.txtRef미술)
        Me.grpSubjects.Controls.Add(Me.txtRef영어)
        Me.grpSubjects.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpSubjects.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.grpSubjects.Location = New System.Drawing.Point(20, 79)
        Me.grpSubjects.Name = "grpSubjects"
        Me.grpSubjects.Size = New System.Drawing.Size(1030, 564)
        Me.grpSubjects.TabIndex = 7
        Me.grpSubjects.TabStop = False
        Me.grpSubjects.Text = "검정교과서 선택"
        '
        'lbl국어
        '
        Me.lbl국어.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl국어.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl국어.Location = New System.Drawing.Point(20, 61)
        Me.lbl국어.Name = "lbl국어"
        Me.lbl국어.Size = New System.Drawing.Size(90, 28)
        Me.lbl국어.TabIndex = 0
        Me.lbl국어.Text = "국어"
        Me.lbl국어.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo국어
        '
        Me.cbo국어.Location = New System.Drawing.Point(115, 59)
        Me.cbo국어.Name = "cbo국어"
        Me.cbo국어.Size = New System.Drawing.Size(310, 32)
        Me.cbo국어.TabIndex = 1
        '
        'btnWeb국어
        '
        Me.btnWeb국어.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb국어.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb국어.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb국어.Appearance.Options.UseBackColor = True
        Me.btnWeb국어.Appearance.Options.UseFont = True
        Me.btnWeb국어.Appearance.Options.UseForeColor = True
        Me.btnWeb국어.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb국어.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb국어.Name = "btnWeb국어"
        Me.btnWeb국어.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb국어.TabIndex = 2
        Me.btnWeb국어.Text = "홈페이지 바로가기 →"
        '
        'lbl사회
        '
        Me.lbl사회.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl사회.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl사회.Location = New System.Drawing.Point(20, 61)
        Me.lbl사회.Name = "lbl사회"
        Me.lbl사회.Size = New System.Drawing.Size(90, 28)
        Me.lbl사회.TabIndex = 3
        Me.lbl사회.Text = "사회"
        Me.lbl사회.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo사회
        '
        Me.cbo사회.Location = New System.Drawing.Point(115, 59)
        Me.cbo사회.Name = "cbo사회"
        Me.cbo사회.Size = New System.Drawing.Size(310, 32)
        Me.cbo사회.TabIndex = 4
        '
        'btnWeb사회
        '
        Me.btnWeb사회.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb사회.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb사회.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb사회.Appearance.Options.UseBackColor = True
        Me.btnWeb사회.Appearance.Options.UseFont = True
        Me.btnWeb사회.Appearance.Options.UseForeColor = True
        Me.btnWeb사회.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb사회.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb사회.Name = "btnWeb사회"
        Me.btnWeb사회.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb사회.TabIndex = 5
        Me.btnWeb사회.Text = "홈페이지 바로가기 →"
        '
        'lbl도덕
        '
        Me.lbl도덕.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl도덕.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl도덕.Location = New System.Drawing.Point(20, 61)
        Me.lbl도덕.Name = "lbl도덕"
        Me.lbl도덕.Size = New System.Drawing.Size(90, 28)
        Me.lbl도덕.TabIndex = 6
        Me.lbl도덕.Text = "도덕"
        Me.lbl도덕.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo도덕
        '
        Me.cbo도덕.Location = New System.Drawing.Point(115, 59)
        Me.cbo도덕.Name = "cbo도덕"
        Me.cbo도덕.Size = New System.Drawing.Size(310, 32)
        Me.cbo도덕.TabIndex = 7
        '
        'btnWeb도덕
        '
        Me.btnWeb도덕.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb도덕.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb도덕.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb도덕.Appearance.Options.UseBackColor = True
        Me.btnWeb도덕.Appearance.Options.UseFont = True
        Me.btnWeb도덕.Appearance.Options.UseForeColor = True
        Me.btnWeb도덕.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb도덕.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb도덕.Name = "btnWeb도덕"
        Me.btnWeb도덕.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb도덕.TabIndex = 8
        Me.btnWeb도덕.Text = "홈페이지 바로가기 →"
        '
        'lbl수학
        '
        Me.lbl수학.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl수학.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl수학.Location = New System.Drawing.Point(20, 61)
        Me.lbl수학.Name = "lbl수학"
        Me.lbl수학.Size = New System.Drawing.Size(90, 28)
        Me.lbl수학.TabIndex = 9
        Me.lbl수학.Text = "수학"
        Me.lbl수학.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo수학
        '
        Me.cbo수학.Location = New System.Drawing.Point(115, 59)
        Me.cbo수학.Name = "cbo수학"
        Me.cbo수학.Size = New System.Drawing.Size(310, 32)
        Me.cbo수학.TabIndex = 10
        '
        'btnWeb수학
        '
        Me.btnWeb수학.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb수학.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb수학.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb수학.Appearance.Options.UseBackColor = True
        Me.btnWeb수학.Appearance.Options.UseFont = True
        Me.btnWeb수학.Appearance.Options.UseForeColor = True
        Me.btnWeb수학.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb수학.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb수학.Name = "btnWeb수학"
        Me.btnWeb수학.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb수학.TabIndex = 11
        Me.btnWeb수학.Text = "홈페이지 바로가기 →"
        '
        'lbl과학
        '
        Me.lbl과학.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl과학.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl과학.Location = New System.Drawing.Point(20, 61)
        Me.lbl과학.Name = "lbl과학"
        Me.lbl과학.Size = New System.Drawing.Size(90, 28)
        Me.lbl과학.TabIndex = 12
        Me.lbl과학.Text = "과학"
        Me.lbl과학.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo과학
        '
        Me.cbo과학.Location = New System.Drawing.Point(115, 59)
        Me.cbo과학.Name = "cbo과학"
        Me.cbo과학.Size = New System.Drawing.Size(310, 32)
        Me.cbo과학.TabIndex = 13
        '
        'btnWeb과학
        '
        Me.btnWeb과학.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb과학.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb과학.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb과학.Appearance.Options.UseBackColor = True
        Me.btnWeb과학.Appearance.Options.UseFont = True
        Me.btnWeb과학.Appearance.Options.UseForeColor = True
        Me.btnWeb과학.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb과학.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb과학.Name = "btnWeb과학"
        Me.btnWeb과학.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb과학.TabIndex = 14
        Me.btnWeb과학.Text = "홈페이지 바로가기 →"
        '
        'lbl실과
        '
        Me.lbl실과.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl실과.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl실과.Location = New System.Drawing.Point(20, 61)
        Me.lbl실과.Name = "lbl실과"
        Me.lbl실과.Size = New System.Drawing.Size(90, 28)
        Me.lbl실과.TabIndex = 15
        Me.lbl실과.Text = "실과"
        Me.lbl실과.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo실과
        '
        Me.cbo실과.Location = New System.Drawing.Point(115, 59)
        Me.cbo실과.Name = "cbo실과"
        Me.cbo실과.Size = New System.Drawing.Size(310, 32)
        Me.cbo실과.TabIndex = 16
        '
        'btnWeb실과
        '
        Me.btnWeb실과.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb실과.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb실과.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb실과.Appearance.Options.UseBackColor = True
        Me.btnWeb실과.Appearance.Options.UseFont = True
        Me.btnWeb실과.Appearance.Options.UseForeColor = True
        Me.btnWeb실과.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb실과.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb실과.Name = "btnWeb실과"
        Me.btnWeb실과.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb실과.TabIndex = 17
        Me.btnWeb실과.Text = "홈페이지 바로가기 →"
        '
        'lbl체육
        '
        Me.lbl체육.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl체육.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl체육.Location = New System.Drawing.Point(20, 61)
        Me.lbl체육.Name = "lbl체육"
        Me.lbl체육.Size = New System.Drawing.Size(90, 28)
        Me.lbl체육.TabIndex = 18
        Me.lbl체육.Text = "체육"
        Me.lbl체육.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo체육
        '
        Me.cbo체육.Location = New System.Drawing.Point(115, 59)
        Me.cbo체육.Name = "cbo체육"
        Me.cbo체육.Size = New System.Drawing.Size(310, 32)
        Me.cbo체육.TabIndex = 19
        '
        'btnWeb체육
        '
        Me.btnWeb체육.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb체육.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb체육.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb체육.Appearance.Options.UseBackColor = True
        Me.btnWeb체육.Appearance.Options.UseFont = True
        Me.btnWeb체육.Appearance.Options.UseForeColor = True
        Me.btnWeb체육.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb체육.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb체육.Name = "btnWeb체육"
        Me.btnWeb체육.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb체육.TabIndex = 20
        Me.btnWeb체육.Text = "홈페이지 바로가기 →"
        '
        'lbl음악
        '
        Me.lbl음악.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl음악.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl음악.Location = New System.Drawing.Point(20, 61)
        Me.lbl음악.Name = "lbl음악"
        Me.lbl음악.Size = New System.Drawing.Size(90, 28)
        Me.lbl음악.TabIndex = 21
        Me.lbl음악.Text = "음악"
        Me.lbl음악.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo음악
        '
        Me.cbo음악.Location = New System.Drawing.Point(115, 59)
        Me.cbo음악.Name = "cbo음악"
        Me.cbo음악.Size = New System.Drawing.Size(310, 32)
        Me.cbo음악.TabIndex = 22
        '
        'btnWeb음악
        '
        Me.btnWeb음악.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb음악.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb음악.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb음악.Appearance.Options.UseBackColor = True
        Me.btnWeb음악.Appearance.Options.UseFont = True
        Me.btnWeb음악.Appearance.Options.UseForeColor = True
        Me.btnWeb음악.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb음악.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb음악.Name = "btnWeb음악"
        Me.btnWeb음악.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb음악.TabIndex = 23
        Me.btnWeb음악.Text = "홈페이지 바로가기 →"
        '
        'lbl미술
        '
        Me.lbl미술.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl미술.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl미술.Location = New System.Drawing.Point(20, 61)
        Me.lbl미술.Name = "lbl미술"
        Me.lbl미술.Size = New System.Drawing.Size(90, 28)
        Me.lbl미술.TabIndex = 24
        Me.lbl미술.Text = "미술"
        Me.lbl미술.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo미술
        '
        Me.cbo미술.Location = New System.Drawing.Point(115, 59)
        Me.cbo미술.Name = "cbo미술"
        Me.cbo미술.Size = New System.Drawing.Size(310, 32)
        Me.cbo미술.TabIndex = 25
        '
        'btnWeb미술
        '
        Me.btnWeb미술.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb미술.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb미술.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb미술.Appearance.Options.UseBackColor = True
        Me.btnWeb미술.Appearance.Options.UseFont = True
        Me.btnWeb미술.Appearance.Options.UseForeColor = True
        Me.btnWeb미술.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb미술.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb미술.Name = "btnWeb미술"
        Me.btnWeb미술.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb미술.TabIndex = 26
        Me.btnWeb미술.Text = "홈페이지 바로가기 →"
        '
        'lbl영어
        '
        Me.lbl영어.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl영어.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl영어.Location = New System.Drawing.Point(20, 61)
        Me.lbl영어.Name = "lbl영어"
        Me.lbl영어.Size = New System.Drawing.Size(90, 28)
        Me.lbl영어.TabIndex = 27
        Me.lbl영어.Text = "영어"
        Me.lbl영어.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo영어
        '
        Me.cbo영어.Location = New System.Drawing.Point(115, 59)
        Me.cbo영어.Name = "cbo영어"
        Me.cbo영어.Size = New System.Drawing.Size(310, 32)
        Me.cbo영어.TabIndex = 28
        '
        'btnWeb영어
        '
        Me.btnWeb영어.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb영어.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb영어.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb영어.Appearance.Options.UseBackColor = True
        Me.btnWeb영어.Appearance.Options.UseFont = True
        Me.btnWeb영어.Appearance.Options.UseForeColor = True
        Me.btnWeb영어.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb영어.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb영어.Name = "btnWeb영어"
        Me.btnWeb영어.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb영어.TabIndex = 29
        Me.btnWeb영어.Text = "홈페이지 바로가기 →"
        '
        'lbl바른생활
        '
        Me.lbl바른생활.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl바른생활.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl바른생활.Location = New System.Drawing.Point(20, 61)
        Me.lbl바른생활.Name = "lbl바른생활"
        Me.lbl바른생활.Size = New System.Drawing.Size(90, 28)
        Me.lbl바른생활.TabIndex = 30
        Me.lbl바른생활.Text = "바른생활"
        Me.lbl바른생활.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo바른생활
        '
        Me.cbo바른생활.Location = New System.Drawing.Point(115, 59)
        Me.cbo바른생활.Name = "cbo바른생활"
        Me.cbo바른생활.Size = New System.Drawing.Size(310, 32)
        Me.cbo바른생활.TabIndex = 31
        '
        'btnWeb바른생활
        '
        Me.btnWeb바른생활.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb바른생활.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb바른생활.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb바른생활.Appearance.Options.UseBackColor = True
        Me.btnWeb바른생활.Appearance.Options.UseFont = True
        Me.btnWeb바른생활.Appearance.Options.UseForeColor = True
        Me.btnWeb바른생활.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb바른생활.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb바른생활.Name = "btnWeb바른생활"
        Me.btnWeb바른생활.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb바른생활.TabIndex = 32
        Me.btnWeb바른생활.Text = "홈페이지 바로가기 →"
        '
        'lbl슬기
        '
        Me.lbl슬기.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl슬기.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl슬기.Location = New System.Drawing.Point(20, 61)
        Me.lbl슬기.Name = "lbl슬기"
        Me.lbl슬기.Size = New System.Drawing.Size(90, 28)
        Me.lbl슬기.TabIndex = 33
        Me.lbl슬기.Text = "슬기로운생활"
        Me.lbl슬기.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo슬기
        '
        Me.cbo슬기.Location = New System.Drawing.Point(115, 59)
        Me.cbo슬기.Name = "cbo슬기"
        Me.cbo슬기.Size = New System.Drawing.Size(310, 32)
        Me.cbo슬기.TabIndex = 34
        '
        'btnWeb슬기
        '
        Me.btnWeb슬기.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb슬기.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb슬기.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb슬기.Appearance.Options.UseBackColor = True
        Me.btnWeb슬기.Appearance.Options.UseFont = True
        Me.btnWeb슬기.Appearance.Options.UseForeColor = True
        Me.btnWeb슬기.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb슬기.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb슬기.Name = "btnWeb슬기"
        Me.btnWeb슬기.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb슬기.TabIndex = 35
        Me.btnWeb슬기.Text = "홈페이지 바로가기 →"
        '
        'lbl즐거운
        '
        Me.lbl즐거운.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lbl즐거운.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lbl즐거운.Location = New System.Drawing.Point(20, 61)
        Me.lbl즐거운.Name = "lbl즐거운"
        Me.lbl즐거운.Size = New System.Drawing.Size(90, 28)
        Me.lbl즐거운.TabIndex = 36
        Me.lbl즐거운.Text = "즐거운생활"
        Me.lbl즐거운.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cbo즐거운
        '
        Me.cbo즐거운.Location = New System.Drawing.Point(115, 59)
        Me.cbo즐거운.Name = "cbo즐거운"
        Me.cbo즐거운.Size = New System.Drawing.Size(310, 32)
        Me.cbo즐거운.TabIndex = 37
        '
        'btnWeb즐거운
        '
        Me.btnWeb즐거운.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnWeb즐거운.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb즐거운.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnWeb즐거운.Appearance.Options.UseBackColor = True
        Me.btnWeb즐거운.Appearance.Options.UseFont = True
        Me.btnWeb즐거운.Appearance.Options.UseForeColor = True
        Me.btnWeb즐거운.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnWeb즐거운.Location = New System.Drawing.Point(440, 59)
        Me.btnWeb즐거운.Name = "btnWeb즐거운"
        Me.btnWeb즐거운.Size = New System.Drawing.Size(245, 28)
        Me.btnWeb즐거운.TabIndex = 38
        Me.btnWeb즐거운.Text = "홈페이지 바로가기 →"
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnSave)
        Me.footerPanel.Controls.Add(Me.btnHistory)
        Me.footerPanel.Controls.Add(Me.statusLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 744)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(750, 48)
        Me.footerPanel.TabIndex = 2
        '
        'btnSave
        '
        Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnSave.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(211, Byte), Integer), CType(CType(162, Byte), Integer), CType(CType(56, Byte), Integer))
        Me.btnSave.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnSave.Appearance.Options.UseBackColor = True
        Me.btnSave.Appearance.Options.UseFont = True
        Me.btnSave.Appearance.Options.UseForeColor = True
        Me.btnSave.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnSave.Location = New System.Drawing.Point(630, 8)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(105, 32)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "저  장"
        '
        'btnHistory
        '
        Me.btnHistory.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.btnHistory.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.btnHistory.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnHistory.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnHistory.Appearance.Options.UseBackColor = True
        Me.btnHistory.Appearance.Options.UseFont = True
        Me.btnHistory.Appearance.Options.UseForeColor = True
        Me.btnHistory.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnHistory.Location = New System.Drawing.Point(517, 8)
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.Size = New System.Drawing.Size(105, 32)
        Me.btnHistory.TabIndex = 1
        Me.btnHistory.Text = "저장 이력"
        '
        'statusLabel
        '
        Me.statusLabel.Dock = System.Windows.Forms.DockStyle.Left
        Me.statusLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.statusLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.statusLabel.Location = New System.Drawing.Point(0, 0)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.statusLabel.Size = New System.Drawing.Size(830, 48)
        Me.statusLabel.TabIndex = 1
        Me.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblNote
        '
        Me.lblNote.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.lblNote.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblNote.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.lblNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblNote.Location = New System.Drawing.Point(0, 718)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.lblNote.Size = New System.Drawing.Size(750, 26)
        Me.lblNote.TabIndex = 1
        Me.lblNote.Text = "* 저장된 자료는 학년에서 공유됩니다."
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblColLeft
        '
        Me.lblColLeft.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblColLeft.Location = New System.Drawing.Point(112, 30)
        Me.lblColLeft.Name = "lblColLeft"
        Me.lblColLeft.Size = New System.Drawing.Size(360, 28)
        Me.lblColLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColRight
        '
        Me.lblColRight.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblColRight.Location = New System.Drawing.Point(484, 30)
        Me.lblColRight.Name = "lblColRight"
        Me.lblColRight.Size = New System.Drawing.Size(360, 28)
        Me.lblColRight.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtRef사회
        '
        Me.txtRef사회.Location = New System.Drawing.Point(484, 59)
        Me.txtRef사회.Name = "txtRef사회"
        Me.txtRef사회.Size = New System.Drawing.Size(360, 32)
        '
        'txtRef수학
        '
        Me.txtRef수학.Location = New System.Drawing.Point(484, 111)
        Me.txtRef수학.Name = "txtRef수학"
        Me.txtRef수학.Size = New System.Drawing.Size(360, 32)
        '
        'txtRef과학
        '
        Me.txtRef과학.Location = New System.Drawing.Point(484, 163)
        Me.txtRef과학.Name = "txtRef과학"
        Me.txtRef과학.Size = New System.Drawing.Size(360, 32)
        '
        'txtRef실과
        '
        Me.txtRef실과.Location = New System.Drawing.Point(484, 215)
        Me.txtRef실과.Name = "txtRef실과"
        Me.txtRef실과.Size = New System.Drawing.Size(360, 32)
        '
        'txtRef체육
        '
        Me.txtRef체육.Location = New System.Drawing.Point(484, 267)
        Me.txtRef체육.Name = "txtRef체육"
        Me.txtRef체육.Size = New System.Drawing.Size(360, 32)
        '
        'txtRef음악
        '
        Me.txtRef음악.Location = New System.Drawing.Point(484, 319)
        Me.txtRef음악.Name = "txtRef음악"
        Me.txtRef음악.Size = New System.Drawing.Size(360, 32)
        '
        'txtRef미술
        '
        Me.txtRef미술.Location = New System.Drawing.Point(484, 371)
        Me.txtRef미술.Name = "txtRef미술"
        Me.txtRef미술.Size = New System.Drawing.Size(360, 32)
        '
        'txtRef영어
        '
        Me.txtRef영어.Location = New System.Drawing.Point(484, 423)
        Me.txtRef영어.Name = "txtRef영어"
        Me.txtRef영어.Size = New System.Drawing.Size(360, 32)
        '
        'TextbookSelectForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1070, 792)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "TextbookSelectForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "검인정 교과서 선택"
        Me.headerPanel.ResumeLayout(False)
        Me.mainPanel.ResumeLayout(False)
        Me.grpSubjects.ResumeLayout(False)
        CType(Me.cbo국어.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo사회.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo도덕.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo수학.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo과학.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo실과.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo체육.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo음악.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo미술.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo영어.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo바른생활.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo슬기.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cbo즐거운.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef사회.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef수학.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef과학.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef실과.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef체육.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef음악.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef미술.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.txtRef영어.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents lblIdentity As System.Windows.Forms.Label
    Friend WithEvents mainPanel As System.Windows.Forms.Panel
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents statusLabel As Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents btnGrade3 As System.Windows.Forms.Button
    Friend WithEvents btnGrade4 As System.Windows.Forms.Button
    Friend WithEvents btnGrade5 As System.Windows.Forms.Button
    Friend WithEvents btnGrade6 As System.Windows.Forms.Button
    Friend WithEvents grpSubjects As GroupBox
    Friend WithEvents lbl국어 As System.Windows.Forms.Label
    Friend WithEvents cbo국어 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb국어 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl사회 As System.Windows.Forms.Label
    Friend WithEvents cbo사회 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb사회 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl도덕 As System.Windows.Forms.Label
    Friend WithEvents cbo도덕 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb도덕 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl수학 As System.Windows.Forms.Label
    Friend WithEvents cbo수학 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb수학 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl과학 As System.Windows.Forms.Label
    Friend WithEvents cbo과학 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb과학 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl실과 As System.Windows.Forms.Label
    Friend WithEvents cbo실과 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb실과 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl체육 As System.Windows.Forms.Label
    Friend WithEvents cbo체육 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb체육 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl음악 As System.Windows.Forms.Label
    Friend WithEvents cbo음악 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb음악 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl미술 As System.Windows.Forms.Label
    Friend WithEvents cbo미술 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb미술 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl영어 As System.Windows.Forms.Label
    Friend WithEvents cbo영어 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb영어 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl바른생활 As Label
    Friend WithEvents cbo바른생활 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb바른생활 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl슬기 As Label
    Friend WithEvents cbo슬기 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb슬기 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lbl즐거운 As Label
    Friend WithEvents cbo즐거운 As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnWeb즐거운 As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnHistory As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents lblColLeft As Label
    Friend WithEvents lblColRight As Label
    Friend WithEvents txtRef사회 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRef수학 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRef과학 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRef실과 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRef체육 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRef음악 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRef미술 As DevExpress.XtraEditors.TextEdit
    Friend WithEvents txtRef영어 As DevExpress.XtraEditors.TextEdit
End Class
End Namespace
