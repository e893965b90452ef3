Namespace Forms
Partial Class WeeklyHorizForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.btnHwpCircle = New System.Windows.Forms.Button()
        Me.btnWebCircle = New System.Windows.Forms.Button()
        Me.menuPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.bookPanel = New System.Windows.Forms.Panel()
        Me.lblWeekDays = New System.Windows.Forms.Label()
        Me.lblBookOfWeek = New System.Windows.Forms.Label()
        Me.txtBookOfWeek = New System.Windows.Forms.TextBox()
        Me.infoPanel = New System.Windows.Forms.Panel()
        Me.chkKeepMaterials = New System.Windows.Forms.CheckBox()
        Me.lblDateInfo = New System.Windows.Forms.Label()
        Me.lblDajim = New System.Windows.Forms.Label()
        Me.txtDajim = New System.Windows.Forms.TextBox()
        Me.toolPanel = New System.Windows.Forms.Panel()
        Me.btnPumsetting = New System.Windows.Forms.Button()
        Me.btnSiganpyo = New System.Windows.Forms.Button()
        Me.btnPrevWeek = New System.Windows.Forms.Button()
        Me.btnNextWeek = New System.Windows.Forms.Button()
        Me.cmbWeekJump = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblWeekInfo = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnHwpAll = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnHome = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.fpSpread1 = New FarPoint.Win.Spread.FpSpread()
        Me.fpHeader = New FarPoint.Win.Spread.FpSpread()
        Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
        Me.gridPanel = New System.Windows.Forms.Panel()
        Me.contextMenu = New System.Windows.Forms.ContextMenuStrip()
        Me.headerPanel.SuspendLayout()
        Me.bookPanel.SuspendLayout()
        Me.infoPanel.SuspendLayout()
        Me.toolPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.gridPanel.SuspendLayout()
        CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.btnSiganpyo)
        Me.headerPanel.Controls.Add(Me.btnPrevWeek)
        Me.headerPanel.Controls.Add(Me.cmbWeekJump)
        Me.headerPanel.Controls.Add(Me.btnNextWeek)
        Me.headerPanel.Controls.Add(Me.lblWeekInfo)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Controls.Add(Me.btnHwpCircle)
        Me.headerPanel.Controls.Add(Me.btnWebCircle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1600, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(14, 8)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(300, 46)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "가로형 주간학습"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.btnWebCircle.Location = New System.Drawing.Point(1184, 10)
        Me.btnWebCircle.Name = "btnWebCircle"
        Me.btnWebCircle.Size = New System.Drawing.Size(42, 42)
        Me.btnWebCircle.TabIndex = 11
        Me.btnWebCircle.Text = "WEB"
        '
        'menuPanel
        '
        Me.menuPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.menuPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.menuPanel.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight
        Me.menuPanel.Location = New System.Drawing.Point(0, 62)
        Me.menuPanel.Name = "menuPanel"
        Me.menuPanel.Padding = New System.Windows.Forms.Padding(5, 8, 5, 8)
        Me.menuPanel.Size = New System.Drawing.Size(1600, 44)
        Me.menuPanel.AutoSize = True
        Me.menuPanel.WrapContents = True
        Me.menuPanel.TabIndex = 1
        '
        'bookPanel
        '
        Me.bookPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.bookPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.bookPanel.Name = "bookPanel"
        Me.bookPanel.Size = New System.Drawing.Size(1600, 30)
        Me.bookPanel.TabIndex = 7

        '
        'lblWeekDays
        '
        Me.lblWeekDays.AutoSize = True
        Me.lblWeekDays.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblWeekDays.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblWeekDays.Location = New System.Drawing.Point(10, 7)
        Me.lblWeekDays.Name = "lblWeekDays"
        Me.lblWeekDays.Text = "(6일)"
        Me.lblWeekDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBookOfWeek
        '
        Me.lblBookOfWeek.AutoSize = True
        Me.lblBookOfWeek.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblBookOfWeek.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.lblBookOfWeek.Location = New System.Drawing.Point(130, 7)
        Me.lblBookOfWeek.Name = "lblBookOfWeek"
        Me.lblBookOfWeek.Text = "이번 주 읽을 책 :"
        Me.lblBookOfWeek.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBookOfWeek
        '
        Me.txtBookOfWeek.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtBookOfWeek.Location = New System.Drawing.Point(310, 5)
        Me.txtBookOfWeek.Name = "txtBookOfWeek"
        Me.txtBookOfWeek.Size = New System.Drawing.Size(700, 23)

        '
        'infoPanel
        '
        Me.infoPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.infoPanel.Controls.Add(Me.chkKeepMaterials)
        Me.infoPanel.Controls.Add(Me.lblDateInfo)
        Me.infoPanel.Controls.Add(Me.lblWeekDays)
        Me.infoPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoPanel.Name = "infoPanel"
        Me.infoPanel.Size = New System.Drawing.Size(1600, 30)
        Me.infoPanel.TabIndex = 2

        '
        'lblDateInfo
        '
        Me.lblDateInfo.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDateInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblDateInfo.Location = New System.Drawing.Point(72, 6)
        Me.lblDateInfo.Name = "lblDateInfo"
        Me.lblDateInfo.Size = New System.Drawing.Size(460, 20)
        Me.lblDateInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblDajim
        '
        Me.lblDajim.AutoSize = True
        Me.lblDajim.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDajim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblDajim.Location = New System.Drawing.Point(548, 7)
        Me.lblDajim.Name = "lblDajim"
        Me.lblDajim.Text = "이번주 나의 다짐 :"
        Me.lblDajim.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDajim
        '
        Me.txtDajim.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.txtDajim.Location = New System.Drawing.Point(688, 5)
        Me.txtDajim.Name = "txtDajim"
        Me.txtDajim.Size = New System.Drawing.Size(440, 23)

        '
        'chkKeepMaterials
        '
        Me.chkKeepMaterials.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkKeepMaterials.AutoSize = True
        Me.chkKeepMaterials.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkKeepMaterials.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.chkKeepMaterials.Location = New System.Drawing.Point(1420, 7)
        Me.chkKeepMaterials.Name = "chkKeepMaterials"
        Me.chkKeepMaterials.Text = "준비물 내용유지"
        Me.chkKeepMaterials.Checked = True

        '
        'gridPanel
        '
        Me.gridPanel.BackColor = System.Drawing.Color.White
        Me.gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPanel.Name = "gridPanel"
        Me.gridPanel.Controls.Add(Me.fpSpread1)
        Me.gridPanel.Controls.Add(Me.fpHeader)
        '
        'fpHeader
        '
        Me.fpHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.fpHeader.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpHeader.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpHeader.Location = New System.Drawing.Point(0, 0)
        Me.fpHeader.Name = "fpHeader"
        Me.fpHeader.Size = New System.Drawing.Size(1600, 100)
        Me.fpHeader.TabIndex = 5

        '
        'fpSpread1
        '
        Me.fpSpread1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpSpread1.Location = New System.Drawing.Point(0, 100)
        Me.fpSpread1.Name = "fpSpread1"
        Me.fpSpread1.Size = New System.Drawing.Size(1600, 552)
        Me.fpSpread1.TabIndex = 3

        '
        'fpHelper (숨김)
        '
        Me.fpHelper.Location = New System.Drawing.Point(0, 0)
        Me.fpHelper.Name = "fpHelper"
        Me.fpHelper.Size = New System.Drawing.Size(0, 0)
        Me.fpHelper.Visible = False

        '
        'toolPanel
        '
        Me.toolPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnPumsetting)
        Me.headerPanel.Controls.Add(Me.btnRefresh)
        Me.toolPanel.Controls.Add(Me.btnHwpAll)
        Me.toolPanel.Controls.Add(Me.btnPrint)
        Me.toolPanel.Controls.Add(Me.btnHome)
        Me.toolPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolPanel.Name = "toolPanel"
        Me.toolPanel.Size = New System.Drawing.Size(1600, 44)
        Me.toolPanel.TabIndex = 8
        Me.toolPanel.Visible = False
        '
        'btnPumsetting
        '
        Me.btnPumsetting.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnPumsetting.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPumsetting.FlatAppearance.BorderSize = 0
        Me.btnPumsetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPumsetting.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnPumsetting.ForeColor = System.Drawing.Color.White
        Me.btnPumsetting.Location = New System.Drawing.Point(330, 14)
        Me.btnPumsetting.Name = "btnPumsetting"
        Me.btnPumsetting.Size = New System.Drawing.Size(98, 34)
        Me.btnPumsetting.TabIndex = 1
        Me.btnPumsetting.Text = "폼설정 ▼"
        Me.btnPumsetting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPumsetting.UseVisualStyleBackColor = False
        '
        'btnSiganpyo
        '
        Me.btnSiganpyo.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnSiganpyo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSiganpyo.FlatAppearance.BorderSize = 0
        Me.btnSiganpyo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSiganpyo.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSiganpyo.ForeColor = System.Drawing.Color.White
        Me.btnSiganpyo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnSiganpyo.Location = New System.Drawing.Point(1008, 14)
        Me.btnSiganpyo.Name = "btnSiganpyo"
        Me.btnSiganpyo.Size = New System.Drawing.Size(110, 34)
        Me.btnSiganpyo.TabIndex = 2
        Me.btnSiganpyo.Text = "연간시간표"
        Me.btnSiganpyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSiganpyo.UseVisualStyleBackColor = False
        '
        'btnPrevWeek
        '
        Me.btnPrevWeek.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnPrevWeek.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrevWeek.FlatAppearance.BorderSize = 0
        Me.btnPrevWeek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrevWeek.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnPrevWeek.ForeColor = System.Drawing.Color.White
        Me.btnPrevWeek.Location = New System.Drawing.Point(544, 14)
        Me.btnPrevWeek.Name = "btnPrevWeek"
        Me.btnPrevWeek.Size = New System.Drawing.Size(96, 34)
        Me.btnPrevWeek.TabIndex = 3
        Me.btnPrevWeek.Text = "◀ 이전주"
        Me.btnPrevWeek.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrevWeek.UseVisualStyleBackColor = False
        '
        'btnNextWeek
        '
        Me.btnNextWeek.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnNextWeek.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNextWeek.FlatAppearance.BorderSize = 0
        Me.btnNextWeek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextWeek.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnNextWeek.ForeColor = System.Drawing.Color.White
        Me.btnNextWeek.Location = New System.Drawing.Point(900, 14)
        Me.btnNextWeek.Name = "btnNextWeek"
        Me.btnNextWeek.Size = New System.Drawing.Size(96, 34)
        Me.btnNextWeek.TabIndex = 4
        Me.btnNextWeek.Text = "다음주 ▶"
        Me.btnNextWeek.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNextWeek.UseVisualStyleBackColor = False
        '
        'cmbWeekJump
        '
        Me.cmbWeekJump.Location = New System.Drawing.Point(652, 14)
        Me.cmbWeekJump.Name = "cmbWeekJump"
        Me.cmbWeekJump.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.cmbWeekJump.Properties.Appearance.Options.UseFont = True
        Me.cmbWeekJump.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.cmbWeekJump.Properties.Appearance.Options.UseTextOptions = True
        Me.cmbWeekJump.Properties.Appearance.BackColor = System.Drawing.Color.White
        Me.cmbWeekJump.Properties.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.cmbWeekJump.Properties.Appearance.Options.UseBackColor = True
        Me.cmbWeekJump.Properties.Appearance.Options.UseForeColor = True
        Me.cmbWeekJump.Properties.AppearanceDropDown.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.cmbWeekJump.Properties.AppearanceDropDown.Options.UseFont = True
        Me.cmbWeekJump.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.cmbWeekJump.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbWeekJump.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cmbWeekJump.Size = New System.Drawing.Size(236, 34)
        Me.cmbWeekJump.TabIndex = 5
        '
        'lblWeekInfo
        '
        Me.lblWeekInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWeekInfo.AutoSize = True
        Me.lblWeekInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblWeekInfo.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblWeekInfo.ForeColor = System.Drawing.Color.Yellow
        Me.lblWeekInfo.Location = New System.Drawing.Point(1246, 17)
        Me.lblWeekInfo.Name = "lblWeekInfo"
        Me.lblWeekInfo.TabIndex = 5
        Me.lblWeekInfo.Text = ""
        '
        'btnRefresh
        '
        Me.btnRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRefresh.FlatAppearance.BorderSize = 0
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRefresh.ForeColor = System.Drawing.Color.White
        Me.btnRefresh.Location = New System.Drawing.Point(440, 14)
        Me.btnRefresh.Size = New System.Drawing.Size(92, 34)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Text = "새로고침"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnHwpAll
        '
        Me.btnHwpAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwpAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnHwpAll.FlatAppearance.BorderSize = 0
        Me.btnHwpAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwpAll.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwpAll.ForeColor = System.Drawing.Color.White
        Me.btnHwpAll.Location = New System.Drawing.Point(1312, 7)
        Me.btnHwpAll.Size = New System.Drawing.Size(100, 30)
        Me.btnHwpAll.Name = "btnHwpAll"
        Me.btnHwpAll.Text = "한글변환"
        Me.btnHwpAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwpAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwpAll.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnPrint.FlatAppearance.BorderSize = 0
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrint.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Location = New System.Drawing.Point(1422, 7)
        Me.btnPrint.Size = New System.Drawing.Size(80, 30)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Text = "인쇄"
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnHome
        '
        Me.btnHome.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnHome.FlatAppearance.BorderSize = 0
        Me.btnHome.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHome.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnHome.ForeColor = System.Drawing.Color.White
        Me.btnHome.Location = New System.Drawing.Point(1512, 7)
        Me.btnHome.Size = New System.Drawing.Size(80, 30)
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Text = "닫기"
        Me.btnHome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHome.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHome.UseVisualStyleBackColor = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1600, 30)
        Me.footerPanel.TabIndex = 4
        '
        'footerLabel
        '
        Me.footerLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  가로형 주간학습"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'WeeklyHorizForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1600, 820)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(1200, 600)
        Me.Name = "WeeklyHorizForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 가로형 주간학습"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.Controls.Add(Me.gridPanel)
        Me.Controls.Add(Me.fpHelper)
        Me.Controls.Add(Me.infoPanel)
        Me.Controls.Add(Me.menuPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.toolPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.headerPanel.ResumeLayout(False)
        Me.bookPanel.ResumeLayout(False)
        Me.bookPanel.PerformLayout()
        Me.infoPanel.ResumeLayout(False)
        Me.infoPanel.PerformLayout()
        Me.toolPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.gridPanel.ResumeLayout(False)
        CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHeader, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents btnHwpCircle As System.Windows.Forms.Button
    Friend WithEvents btnWebCircle As System.Windows.Forms.Button
    Friend WithEvents menuPanel As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents bookPanel As System.Windows.Forms.Panel
    Friend WithEvents lblWeekDays As System.Windows.Forms.Label
    Friend WithEvents lblBookOfWeek As System.Windows.Forms.Label
    Friend WithEvents txtBookOfWeek As System.Windows.Forms.TextBox
    Friend WithEvents infoPanel As System.Windows.Forms.Panel

End Class
End Namespace
