Namespace Forms
Partial Public Class WeeklySubjectForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.btnHome = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnHwpCircle = New System.Windows.Forms.Button()
        Me.btnWebCircle = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnNextWeek = New System.Windows.Forms.Button()
        Me.btnPrevWeek = New System.Windows.Forms.Button()
        Me.cmbWeekJump = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnSiganpyo = New System.Windows.Forms.Button()
        Me.btnPumsetting = New System.Windows.Forms.Button()
        Me.lblWeekInfo = New System.Windows.Forms.Label()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.menuPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnMenu머리글편집 = New System.Windows.Forms.Button()
        Me.btnMenu결재란 = New System.Windows.Forms.Button()
        Me.btnMenu단원명 = New System.Windows.Forms.Button()
        Me.btnMenu학습제재 = New System.Windows.Forms.Button()
        Me.btnMenu차시 = New System.Windows.Forms.Button()
        Me.btnMenu인터넷 = New System.Windows.Forms.Button()
        Me.btnMenu학교준비물 = New System.Windows.Forms.Button()
        Me.btnMenu나의다짐 = New System.Windows.Forms.Button()
        Me.btnMenu속담 = New System.Windows.Forms.Button()
        Me.btnMenu퀴즈 = New System.Windows.Forms.Button()
        Me.btnMenu한자 = New System.Windows.Forms.Button()
        Me.btnMenu명언 = New System.Windows.Forms.Button()
        Me.btnMenu가정통신 = New System.Windows.Forms.Button()
        Me.btnMenu시수누계 = New System.Windows.Forms.Button()
        Me.btnMenu주안형태 = New System.Windows.Forms.Button()
        Me.infoPanel = New System.Windows.Forms.Panel()
        Me.chkKeepMaterials = New System.Windows.Forms.CheckBox()
        Me.lblDateInfo = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.fpSpread1 = New FarPoint.Win.Spread.FpSpread()
        Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
        Me.headerPanel.SuspendLayout()
        Me.menuPanel.SuspendLayout()
        Me.infoPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.btnHome)
        Me.headerPanel.Controls.Add(Me.btnPrint)
        Me.headerPanel.Controls.Add(Me.btnHwpCircle)
        Me.headerPanel.Controls.Add(Me.btnWebCircle)
        Me.headerPanel.Controls.Add(Me.btnRefresh)
        Me.headerPanel.Controls.Add(Me.btnNextWeek)
        Me.headerPanel.Controls.Add(Me.btnPrevWeek)
        Me.headerPanel.Controls.Add(Me.cmbWeekJump)
        Me.headerPanel.Controls.Add(Me.btnSiganpyo)
        Me.headerPanel.Controls.Add(Me.btnPumsetting)
        Me.headerPanel.Controls.Add(Me.lblWeekInfo)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1600, 62)
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(12, 11)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(260, 40)
        Me.headerLabel.Text = "과목형 주간학습"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnPumsetting
        '
        Me.btnPumsetting.BackColor = EasyEduColors.BtnBlue
        Me.btnPumsetting.FlatAppearance.BorderSize = 0
        Me.btnPumsetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPumsetting.Font = EasyEduColors.FontBtn
        Me.btnPumsetting.ForeColor = System.Drawing.Color.White
        Me.btnPumsetting.Location = New System.Drawing.Point(330, 14)
        Me.btnPumsetting.Name = "btnPumsetting"
        Me.btnPumsetting.Size = New System.Drawing.Size(98, 34)
        Me.btnPumsetting.Text = "폼설정 ▼"
        Me.btnPumsetting.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPumsetting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnSiganpyo
        '
        Me.btnSiganpyo.BackColor = EasyEduColors.BtnRed
        Me.btnSiganpyo.FlatAppearance.BorderSize = 0
        Me.btnSiganpyo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSiganpyo.Font = EasyEduColors.FontBtn
        Me.btnSiganpyo.ForeColor = System.Drawing.Color.White
        Me.btnSiganpyo.Location = New System.Drawing.Point(1008, 14)
        Me.btnSiganpyo.Name = "btnSiganpyo"
        Me.btnSiganpyo.Size = New System.Drawing.Size(110, 34)
        Me.btnSiganpyo.Text = "연간시간표"
        Me.btnSiganpyo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSiganpyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPrevWeek
        '
        Me.btnPrevWeek.BackColor = EasyEduColors.BtnBlue
        Me.btnPrevWeek.FlatAppearance.BorderSize = 0
        Me.btnPrevWeek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrevWeek.Font = EasyEduColors.FontBtn
        Me.btnPrevWeek.ForeColor = System.Drawing.Color.White
        Me.btnPrevWeek.Location = New System.Drawing.Point(544, 14)
        Me.btnPrevWeek.Name = "btnPrevWeek"
        Me.btnPrevWeek.Size = New System.Drawing.Size(96, 34)
        Me.btnPrevWeek.Text = "이전주"
        Me.btnPrevWeek.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrevWeek.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbWeekJump
        '
        Me.cmbWeekJump.Location = New System.Drawing.Point(652, 14)
        Me.cmbWeekJump.Name = "cmbWeekJump"
        Me.cmbWeekJump.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmbWeekJump.Properties.Appearance.Options.UseFont = True
        Me.cmbWeekJump.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.cmbWeekJump.Properties.Appearance.Options.UseTextOptions = True
        Me.cmbWeekJump.Properties.Appearance.BackColor = System.Drawing.Color.White
        Me.cmbWeekJump.Properties.Appearance.ForeColor = System.Drawing.Color.FromArgb(28, 70, 130)
        Me.cmbWeekJump.Properties.Appearance.Options.UseBackColor = True
        Me.cmbWeekJump.Properties.Appearance.Options.UseForeColor = True
        Me.cmbWeekJump.Properties.AppearanceDropDown.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cmbWeekJump.Properties.AppearanceDropDown.Options.UseFont = True
        Me.cmbWeekJump.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.cmbWeekJump.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbWeekJump.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbWeekJump.Size = New System.Drawing.Size(250, 30)
        Me.cmbWeekJump.TabIndex = 5
        '
        'btnNextWeek
        '
        Me.btnNextWeek.BackColor = EasyEduColors.BtnBlue
        Me.btnNextWeek.FlatAppearance.BorderSize = 0
        Me.btnNextWeek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextWeek.Font = EasyEduColors.FontBtn
        Me.btnNextWeek.ForeColor = System.Drawing.Color.White
        Me.btnNextWeek.Location = New System.Drawing.Point(900, 14)
        Me.btnNextWeek.Name = "btnNextWeek"
        Me.btnNextWeek.Size = New System.Drawing.Size(96, 34)
        Me.btnNextWeek.Text = "다음주"
        Me.btnNextWeek.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNextWeek.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnHwpCircle
        '
        Me.btnHwpCircle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnHwpCircle.Location = New System.Drawing.Point(1132, 10)
        Me.btnHwpCircle.Name = "btnHwpCircle"
        Me.btnHwpCircle.Size = New System.Drawing.Size(42, 42)
        Me.btnHwpCircle.TabIndex = 10
        Me.btnHwpCircle.Text = "HWP"
        '
        'btnWebCircle
        '
        Me.btnWebCircle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnWebCircle.Location = New System.Drawing.Point(958, 10)
        Me.btnWebCircle.Name = "btnWebCircle"
        Me.btnWebCircle.Size = New System.Drawing.Size(42, 42)
        Me.btnWebCircle.TabIndex = 11
        Me.btnWebCircle.Text = "WEB"
        '
        'lblWeekInfo
        '
        Me.lblWeekInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblWeekInfo.AutoSize = True
        Me.lblWeekInfo.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblWeekInfo.ForeColor = System.Drawing.Color.Yellow
        Me.lblWeekInfo.Location = New System.Drawing.Point(1020, 17)
        Me.lblWeekInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWeekInfo.Name = "lblWeekInfo"
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.BackColor = EasyEduColors.BtnBlue
        Me.btnRefresh.FlatAppearance.BorderSize = 0
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = EasyEduColors.FontBtn
        Me.btnRefresh.ForeColor = System.Drawing.Color.White
        Me.btnRefresh.Location = New System.Drawing.Point(440, 14)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(92, 34)
        Me.btnRefresh.Text = "새로고침"
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.BackColor = EasyEduColors.BtnBlue
        Me.btnPrint.FlatAppearance.BorderSize = 0
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrint.Font = EasyEduColors.FontBtn
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Location = New System.Drawing.Point(1400, 16)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 30)
        Me.btnPrint.Text = "인쇄"
        Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnHome
        '
        Me.btnHome.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHome.BackColor = EasyEduColors.BtnBlue
        Me.btnHome.FlatAppearance.BorderSize = 0
        Me.btnHome.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHome.Font = EasyEduColors.FontBtn
        Me.btnHome.ForeColor = System.Drawing.Color.White
        Me.btnHome.Location = New System.Drawing.Point(1490, 16)
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(80, 30)
        Me.btnHome.Text = "닫기"
        Me.btnHome.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrint.Visible = False
        Me.btnHome.Visible = False
        '
        'menuPanel
        '
        Me.menuPanel.BackColor = EasyEduColors.FilterBg
        Me.menuPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.menuPanel.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight
        Me.menuPanel.Location = New System.Drawing.Point(0, 50)
        Me.menuPanel.Name = "menuPanel"
        Me.menuPanel.Padding = New System.Windows.Forms.Padding(5, 3, 5, 3)
        Me.menuPanel.Size = New System.Drawing.Size(1600, 38)
        Me.menuPanel.Controls.Add(Me.btnMenu머리글편집)
        Me.menuPanel.Controls.Add(Me.btnMenu결재란)
        Me.menuPanel.Controls.Add(Me.btnMenu단원명)
        Me.menuPanel.Controls.Add(Me.btnMenu학습제재)
        Me.menuPanel.Controls.Add(Me.btnMenu차시)
        Me.menuPanel.Controls.Add(Me.btnMenu인터넷)
        Me.menuPanel.Controls.Add(Me.btnMenu학교준비물)
        Me.menuPanel.Controls.Add(Me.btnMenu나의다짐)
        Me.menuPanel.Controls.Add(Me.btnMenu속담)
        Me.menuPanel.Controls.Add(Me.btnMenu퀴즈)
        Me.menuPanel.Controls.Add(Me.btnMenu한자)
        Me.menuPanel.Controls.Add(Me.btnMenu명언)
        Me.menuPanel.Controls.Add(Me.btnMenu가정통신)
        Me.menuPanel.Controls.Add(Me.btnMenu시수누계)
        Me.menuPanel.Controls.Add(Me.btnMenu주안형태)
        '
        'btnMenu머리글편집
        '
        Me.btnMenu머리글편집.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu머리글편집.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu머리글편집.FlatAppearance.BorderSize = 1
        Me.btnMenu머리글편집.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu머리글편집.BackColor = System.Drawing.Color.White
        Me.btnMenu머리글편집.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu머리글편집.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu머리글편집.AutoSize = True
        Me.btnMenu머리글편집.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu머리글편집.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu머리글편집.Text = "머리글편집"
        Me.btnMenu머리글편집.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu머리글편집.Name = "btnMenu머리글편집"
        '
        'btnMenu결재란
        '
        Me.btnMenu결재란.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu결재란.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu결재란.FlatAppearance.BorderSize = 1
        Me.btnMenu결재란.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu결재란.BackColor = System.Drawing.Color.White
        Me.btnMenu결재란.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu결재란.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu결재란.AutoSize = True
        Me.btnMenu결재란.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu결재란.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu결재란.Text = "결재란"
        Me.btnMenu결재란.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu결재란.Name = "btnMenu결재란"
        '
        'btnMenu단원명
        '
        Me.btnMenu단원명.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu단원명.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu단원명.FlatAppearance.BorderSize = 1
        Me.btnMenu단원명.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu단원명.BackColor = System.Drawing.Color.White
        Me.btnMenu단원명.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu단원명.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu단원명.AutoSize = True
        Me.btnMenu단원명.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu단원명.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu단원명.Text = "단원명"
        Me.btnMenu단원명.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu단원명.Name = "btnMenu단원명"
        '
        'btnMenu학습제재
        '
        Me.btnMenu학습제재.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu학습제재.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu학습제재.FlatAppearance.BorderSize = 1
        Me.btnMenu학습제재.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu학습제재.BackColor = System.Drawing.Color.White
        Me.btnMenu학습제재.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu학습제재.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu학습제재.AutoSize = True
        Me.btnMenu학습제재.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu학습제재.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu학습제재.Text = "학습제재"
        Me.btnMenu학습제재.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu학습제재.Name = "btnMenu학습제재"
        '
        'btnMenu차시
        '
        Me.btnMenu차시.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu차시.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu차시.FlatAppearance.BorderSize = 1
        Me.btnMenu차시.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu차시.BackColor = System.Drawing.Color.White
        Me.btnMenu차시.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu차시.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu차시.AutoSize = True
        Me.btnMenu차시.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu차시.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu차시.Text = "차시"
        Me.btnMenu차시.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu차시.Name = "btnMenu차시"
        '
        'btnMenu인터넷
        '
        Me.btnMenu인터넷.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu인터넷.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu인터넷.FlatAppearance.BorderSize = 1
        Me.btnMenu인터넷.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu인터넷.BackColor = System.Drawing.Color.White
        Me.btnMenu인터넷.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu인터넷.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu인터넷.AutoSize = True
        Me.btnMenu인터넷.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu인터넷.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu인터넷.Text = "인터넷"
        Me.btnMenu인터넷.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu인터넷.Name = "btnMenu인터넷"
        '
        'btnMenu학교준비물
        '
        Me.btnMenu학교준비물.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu학교준비물.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu학교준비물.FlatAppearance.BorderSize = 1
        Me.btnMenu학교준비물.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu학교준비물.BackColor = System.Drawing.Color.White
        Me.btnMenu학교준비물.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu학교준비물.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu학교준비물.AutoSize = True
        Me.btnMenu학교준비물.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu학교준비물.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu학교준비물.Text = "학교준비물"
        Me.btnMenu학교준비물.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu학교준비물.Name = "btnMenu학교준비물"
        '
        'btnMenu나의다짐
        '
        Me.btnMenu나의다짐.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu나의다짐.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu나의다짐.FlatAppearance.BorderSize = 1
        Me.btnMenu나의다짐.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu나의다짐.BackColor = System.Drawing.Color.White
        Me.btnMenu나의다짐.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu나의다짐.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu나의다짐.AutoSize = True
        Me.btnMenu나의다짐.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu나의다짐.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu나의다짐.Text = "나의다짐"
        Me.btnMenu나의다짐.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu나의다짐.Name = "btnMenu나의다짐"
        '
        'btnMenu속담
        '
        Me.btnMenu속담.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu속담.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu속담.FlatAppearance.BorderSize = 1
        Me.btnMenu속담.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu속담.BackColor = System.Drawing.Color.White
        Me.btnMenu속담.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu속담.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu속담.AutoSize = True
        Me.btnMenu속담.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu속담.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu속담.Text = "속담"
        Me.btnMenu속담.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu속담.Name = "btnMenu속담"
        '
        'btnMenu퀴즈
        '
        Me.btnMenu퀴즈.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu퀴즈.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu퀴즈.FlatAppearance.BorderSize = 1
        Me.btnMenu퀴즈.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu퀴즈.BackColor = System.Drawing.Color.White
        Me.btnMenu퀴즈.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu퀴즈.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu퀴즈.AutoSize = True
        Me.btnMenu퀴즈.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu퀴즈.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu퀴즈.Text = "퀴즈!!"
        Me.btnMenu퀴즈.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu퀴즈.Name = "btnMenu퀴즈"
        '
        'btnMenu한자
        '
        Me.btnMenu한자.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu한자.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu한자.FlatAppearance.BorderSize = 1
        Me.btnMenu한자.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu한자.BackColor = System.Drawing.Color.White
        Me.btnMenu한자.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu한자.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu한자.AutoSize = True
        Me.btnMenu한자.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu한자.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu한자.Text = "한자"
        Me.btnMenu한자.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu한자.Name = "btnMenu한자"
        '
        'btnMenu명언
        '
        Me.btnMenu명언.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu명언.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu명언.FlatAppearance.BorderSize = 1
        Me.btnMenu명언.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu명언.BackColor = System.Drawing.Color.White
        Me.btnMenu명언.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu명언.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu명언.AutoSize = True
        Me.btnMenu명언.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu명언.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu명언.Text = "명언"
        Me.btnMenu명언.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu명언.Name = "btnMenu명언"
        '
        'btnMenu가정통신
        '
        Me.btnMenu가정통신.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu가정통신.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu가정통신.FlatAppearance.BorderSize = 1
        Me.btnMenu가정통신.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu가정통신.BackColor = System.Drawing.Color.White
        Me.btnMenu가정통신.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu가정통신.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu가정통신.AutoSize = True
        Me.btnMenu가정통신.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu가정통신.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu가정통신.Text = "가정통신"
        Me.btnMenu가정통신.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu가정통신.Name = "btnMenu가정통신"
        '
        'btnMenu시수누계
        '
        Me.btnMenu시수누계.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu시수누계.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu시수누계.FlatAppearance.BorderSize = 1
        Me.btnMenu시수누계.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu시수누계.BackColor = System.Drawing.Color.White
        Me.btnMenu시수누계.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu시수누계.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu시수누계.AutoSize = True
        Me.btnMenu시수누계.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu시수누계.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu시수누계.Text = "시수누계"
        Me.btnMenu시수누계.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu시수누계.Name = "btnMenu시수누계"
        '
        'btnMenu주안형태
        '
        Me.btnMenu주안형태.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMenu주안형태.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 180, 180)
        Me.btnMenu주안형태.FlatAppearance.BorderSize = 1
        Me.btnMenu주안형태.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
        Me.btnMenu주안형태.BackColor = System.Drawing.Color.White
        Me.btnMenu주안형태.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnMenu주안형태.Margin = New System.Windows.Forms.Padding(1, 0, 1, 0)
        Me.btnMenu주안형태.AutoSize = True
        Me.btnMenu주안형태.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.btnMenu주안형태.Padding = New System.Windows.Forms.Padding(8, 2, 8, 2)
        Me.btnMenu주안형태.Text = "주안형태(첫주)"
        Me.btnMenu주안형태.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMenu주안형태.Name = "btnMenu주안형태"
        '
        'infoPanel
        '
        Me.infoPanel.BackColor = System.Drawing.Color.White
        Me.infoPanel.Controls.Add(Me.chkKeepMaterials)
        Me.infoPanel.Controls.Add(Me.lblDateInfo)
        Me.infoPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoPanel.Location = New System.Drawing.Point(0, 82)
        Me.infoPanel.Name = "infoPanel"
        Me.infoPanel.Size = New System.Drawing.Size(1600, 30)
        '
        'lblDateInfo
        '
        Me.lblDateInfo.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDateInfo.ForeColor = System.Drawing.Color.FromArgb(40, 80, 140)
        Me.lblDateInfo.Location = New System.Drawing.Point(10, 6)
        Me.lblDateInfo.Name = "lblDateInfo"
        Me.lblDateInfo.Size = New System.Drawing.Size(560, 20)
        Me.lblDateInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkKeepMaterials
        '
        Me.chkKeepMaterials.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkKeepMaterials.AutoSize = True
        Me.chkKeepMaterials.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkKeepMaterials.ForeColor = System.Drawing.Color.FromArgb(40, 80, 140)
        Me.chkKeepMaterials.Location = New System.Drawing.Point(1420, 7)
        Me.chkKeepMaterials.Name = "chkKeepMaterials"
        Me.chkKeepMaterials.Text = "준비물 내용유지"
        Me.chkKeepMaterials.Checked = True
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = EasyEduColors.FooterBg
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1600, 36)
        '
        'footerLabel
        '
        Me.footerLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = EasyEduColors.FontFooter
        Me.footerLabel.ForeColor = EasyEduColors.FooterText
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  과목형 주간학습"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fpSpread1
        '
        Me.fpSpread1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSpread1.Name = "fpSpread1"
        Me.fpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fpHelper
        '
        Me.fpHelper.Location = New System.Drawing.Point(0, 0)
        Me.fpHelper.Name = "fpHelper"
        Me.fpHelper.Size = New System.Drawing.Size(0, 0)
        Me.fpHelper.Visible = False
        '
        'WeeklySubjectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1600, 800)
        Me.Controls.Add(Me.fpSpread1)
        Me.Controls.Add(Me.fpHelper)
        Me.Controls.Add(Me.infoPanel)
        Me.Controls.Add(Me.menuPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.MinimumSize = New System.Drawing.Size(1200, 600)
        Me.Name = "WeeklySubjectForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 과목형 주간학습"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.headerPanel.ResumeLayout(False)
        Me.menuPanel.ResumeLayout(False)
        Me.infoPanel.ResumeLayout(False)
        Me.infoPanel.PerformLayout()
        Me.footerPanel.ResumeLayout(False)
        CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
