Namespace Forms
Partial Class DesignSampleForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    #Region "Windows Form Designer generated code"
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents cboTheme As System.Windows.Forms.ComboBox
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblFooter As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents bodyPanel As System.Windows.Forms.Panel
    Friend WithEvents mainLayout As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents grpColors As System.Windows.Forms.GroupBox
    Friend WithEvents pnlColors As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblColor1 As System.Windows.Forms.Label
    Friend WithEvents lblColor2 As System.Windows.Forms.Label
    Friend WithEvents lblColor3 As System.Windows.Forms.Label
    Friend WithEvents lblColor4 As System.Windows.Forms.Label
    Friend WithEvents lblColor5 As System.Windows.Forms.Label
    Friend WithEvents lblColor6 As System.Windows.Forms.Label
    Friend WithEvents lblColor7 As System.Windows.Forms.Label
    Friend WithEvents lblColor8 As System.Windows.Forms.Label
    Friend WithEvents grpButtons As System.Windows.Forms.GroupBox
    Friend WithEvents pnlButtons As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents btnSamplePrimary As System.Windows.Forms.Button
    Friend WithEvents btnSampleGold As System.Windows.Forms.Button
    Friend WithEvents btnSampleDanger As System.Windows.Forms.Button
    Friend WithEvents btnSampleDark As System.Windows.Forms.Button
    Friend WithEvents btnSampleGhost As System.Windows.Forms.Button
    Friend WithEvents btnSampleFlat As System.Windows.Forms.Button
    Friend WithEvents grpLabels As System.Windows.Forms.GroupBox
    Friend WithEvents pnlLabels As System.Windows.Forms.FlowLayoutPanel
    Friend WithEvents lblTag1Hakki As System.Windows.Forms.Label
    Friend WithEvents lblTag2Hakki As System.Windows.Forms.Label
    Friend WithEvents lblTagYear As System.Windows.Forms.Label
    Friend WithEvents lblTagHoliday As System.Windows.Forms.Label
    Friend WithEvents lblTagVacation As System.Windows.Forms.Label
    Friend WithEvents lblTagGrade As System.Windows.Forms.Label
    Friend WithEvents grpInputs As System.Windows.Forms.GroupBox
    Friend WithEvents pnlInputs As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblGrade As System.Windows.Forms.Label
    Friend WithEvents cboGrade As System.Windows.Forms.ComboBox
    Friend WithEvents lblBan As System.Windows.Forms.Label
    Friend WithEvents cboBan As System.Windows.Forms.ComboBox
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents grpGrid As System.Windows.Forms.GroupBox
    Friend WithEvents pnlGrid As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents gridH1 As System.Windows.Forms.Label
    Friend WithEvents gridH2 As System.Windows.Forms.Label
    Friend WithEvents gridH3 As System.Windows.Forms.Label
    Friend WithEvents gridH4 As System.Windows.Forms.Label
    Friend WithEvents gridH5 As System.Windows.Forms.Label
    Friend WithEvents gridR1C1 As System.Windows.Forms.Label
    Friend WithEvents gridR1C2 As System.Windows.Forms.Label
    Friend WithEvents gridR1C3 As System.Windows.Forms.Label
    Friend WithEvents gridR1C4 As System.Windows.Forms.Label
    Friend WithEvents gridR1C5 As System.Windows.Forms.Label
    Friend WithEvents gridR2C1 As System.Windows.Forms.Label
    Friend WithEvents gridR2C2 As System.Windows.Forms.Label
    Friend WithEvents gridR2C3 As System.Windows.Forms.Label
    Friend WithEvents gridR2C4 As System.Windows.Forms.Label
    Friend WithEvents gridR2C5 As System.Windows.Forms.Label
    Friend WithEvents gridR3C1 As System.Windows.Forms.Label
    Friend WithEvents gridR3C2 As System.Windows.Forms.Label
    Friend WithEvents gridR3C3 As System.Windows.Forms.Label
    Friend WithEvents gridR3C4 As System.Windows.Forms.Label
    Friend WithEvents gridR3C5 As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.cboTheme = New System.Windows.Forms.ComboBox()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.bodyPanel = New System.Windows.Forms.Panel()
        Me.mainLayout = New System.Windows.Forms.TableLayoutPanel()
        Me.grpColors = New System.Windows.Forms.GroupBox()
        Me.pnlColors = New System.Windows.Forms.TableLayoutPanel()
        Me.lblColor1 = New System.Windows.Forms.Label()
        Me.lblColor2 = New System.Windows.Forms.Label()
        Me.lblColor3 = New System.Windows.Forms.Label()
        Me.lblColor4 = New System.Windows.Forms.Label()
        Me.lblColor5 = New System.Windows.Forms.Label()
        Me.lblColor6 = New System.Windows.Forms.Label()
        Me.lblColor7 = New System.Windows.Forms.Label()
        Me.lblColor8 = New System.Windows.Forms.Label()
        Me.grpButtons = New System.Windows.Forms.GroupBox()
        Me.pnlButtons = New System.Windows.Forms.FlowLayoutPanel()
        Me.btnSamplePrimary = New System.Windows.Forms.Button()
        Me.btnSampleGold = New System.Windows.Forms.Button()
        Me.btnSampleDanger = New System.Windows.Forms.Button()
        Me.btnSampleDark = New System.Windows.Forms.Button()
        Me.btnSampleGhost = New System.Windows.Forms.Button()
        Me.btnSampleFlat = New System.Windows.Forms.Button()
        Me.grpLabels = New System.Windows.Forms.GroupBox()
        Me.pnlLabels = New System.Windows.Forms.FlowLayoutPanel()
        Me.lblTag1Hakki = New System.Windows.Forms.Label()
        Me.lblTag2Hakki = New System.Windows.Forms.Label()
        Me.lblTagYear = New System.Windows.Forms.Label()
        Me.lblTagHoliday = New System.Windows.Forms.Label()
        Me.lblTagVacation = New System.Windows.Forms.Label()
        Me.lblTagGrade = New System.Windows.Forms.Label()
        Me.grpInputs = New System.Windows.Forms.GroupBox()
        Me.pnlInputs = New System.Windows.Forms.TableLayoutPanel()
        Me.lblGrade = New System.Windows.Forms.Label()
        Me.cboGrade = New System.Windows.Forms.ComboBox()
        Me.lblBan = New System.Windows.Forms.Label()
        Me.cboBan = New System.Windows.Forms.ComboBox()
        Me.lblName = New System.Windows.Forms.Label()
        Me.txtName = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.grpGrid = New System.Windows.Forms.GroupBox()
        Me.pnlGrid = New System.Windows.Forms.TableLayoutPanel()
        Me.gridH1 = New System.Windows.Forms.Label()
        Me.gridH2 = New System.Windows.Forms.Label()
        Me.gridH3 = New System.Windows.Forms.Label()
        Me.gridH4 = New System.Windows.Forms.Label()
        Me.gridH5 = New System.Windows.Forms.Label()
        Me.gridR1C1 = New System.Windows.Forms.Label()
        Me.gridR1C2 = New System.Windows.Forms.Label()
        Me.gridR1C3 = New System.Windows.Forms.Label()
        Me.gridR1C4 = New System.Windows.Forms.Label()
        Me.gridR1C5 = New System.Windows.Forms.Label()
        Me.gridR2C1 = New System.Windows.Forms.Label()
        Me.gridR2C2 = New System.Windows.Forms.Label()
        Me.gridR2C3 = New System.Windows.Forms.Label()
        Me.gridR2C4 = New System.Windows.Forms.Label()
        Me.gridR2C5 = New System.Windows.Forms.Label()
        Me.gridR3C1 = New System.Windows.Forms.Label()
        Me.gridR3C2 = New System.Windows.Forms.Label()
        Me.gridR3C3 = New System.Windows.Forms.Label()
        Me.gridR3C4 = New System.Windows.Forms.Label()
        Me.gridR3C5 = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.bodyPanel.SuspendLayout()
        Me.mainLayout.SuspendLayout()
        Me.grpColors.SuspendLayout()
        Me.pnlColors.SuspendLayout()
        Me.grpButtons.SuspendLayout()
        Me.pnlButtons.SuspendLayout()
        Me.grpLabels.SuspendLayout()
        Me.pnlLabels.SuspendLayout()
        Me.grpInputs.SuspendLayout()
        Me.pnlInputs.SuspendLayout()
        Me.grpGrid.SuspendLayout()
        Me.pnlGrid.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnApply)
        Me.headerPanel.Controls.Add(Me.cboTheme)
        Me.headerPanel.Controls.Add(Me.lblSubtitle)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1650, 108)
        Me.headerPanel.TabIndex = 0
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(61, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
        Me.btnApply.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnApply.ForeColor = System.Drawing.Color.White
        Me.btnApply.Location = New System.Drawing.Point(1440, 30)
        Me.btnApply.Margin = New System.Windows.Forms.Padding(4)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(165, 45)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "테마 적용"
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'cboTheme
        '
        Me.cboTheme.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTheme.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboTheme.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.cboTheme.Items.AddRange(New Object() {"블루", "그레이", "다크", "에메랄드", "퍼플", "앰버", "틸", "로즈", "하늘색"})
        Me.cboTheme.Location = New System.Drawing.Point(1230, 33)
        Me.cboTheme.Margin = New System.Windows.Forms.Padding(4)
        Me.cboTheme.Name = "cboTheme"
        Me.cboTheme.Size = New System.Drawing.Size(193, 33)
        Me.cboTheme.TabIndex = 1
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.BackColor = System.Drawing.Color.Transparent
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblSubtitle.Location = New System.Drawing.Point(42, 66)
        Me.lblSubtitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Size = New System.Drawing.Size(700, 25)
        Me.lblSubtitle.TabIndex = 3
        Me.lblSubtitle.Text = "전체 폼에 적용할 수 있는 표준 디자인 카탈로그 — 색상 / 버튼 / 라벨 / 입력 / 그리드"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(36, 18)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(324, 45)
        Me.lblTitle.TabIndex = 4
        Me.lblTitle.Text = "EasyEdu 디자인 샘플"
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnClose)
        Me.footerPanel.Controls.Add(Me.btnSave)
        Me.footerPanel.Controls.Add(Me.lblFooter)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1017)
        Me.footerPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1650, 78)
        Me.footerPanel.TabIndex = 2
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1455, 18)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(150, 45)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "닫기"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(1275, 18)
        Me.btnSave.Margin = New System.Windows.Forms.Padding(4)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(165, 45)
        Me.btnSave.TabIndex = 0
        Me.btnSave.Text = "저장"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'lblFooter
        '
        Me.lblFooter.AutoSize = True
        Me.lblFooter.BackColor = System.Drawing.Color.Transparent
        Me.lblFooter.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblFooter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.lblFooter.Location = New System.Drawing.Point(36, 27)
        Me.lblFooter.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(463, 25)
        Me.lblFooter.TabIndex = 2
        Me.lblFooter.Text = "EasyEdu · 디자인 표준 v1.0 · 맑은 고딕 · DPI 150%"
        '
        'bodyPanel
        '
        Me.bodyPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.bodyPanel.Controls.Add(Me.mainLayout)
        Me.bodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bodyPanel.Location = New System.Drawing.Point(0, 108)
        Me.bodyPanel.Margin = New System.Windows.Forms.Padding(4)
        Me.bodyPanel.Name = "bodyPanel"
        Me.bodyPanel.Padding = New System.Windows.Forms.Padding(24)
        Me.bodyPanel.Size = New System.Drawing.Size(1650, 909)
        Me.bodyPanel.TabIndex = 1
        '
        'mainLayout
        '
        Me.mainLayout.ColumnCount = 2
        Me.mainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.mainLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.mainLayout.Controls.Add(Me.grpColors, 0, 0)
        Me.mainLayout.Controls.Add(Me.grpButtons, 1, 0)
        Me.mainLayout.Controls.Add(Me.grpLabels, 0, 1)
        Me.mainLayout.Controls.Add(Me.grpInputs, 1, 1)
        Me.mainLayout.Controls.Add(Me.grpGrid, 0, 2)
        Me.mainLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainLayout.Location = New System.Drawing.Point(24, 24)
        Me.mainLayout.Margin = New System.Windows.Forms.Padding(4)
        Me.mainLayout.Name = "mainLayout"
        Me.mainLayout.RowCount = 3
        Me.mainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.mainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 225.0!))
        Me.mainLayout.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.mainLayout.Size = New System.Drawing.Size(1602, 861)
        Me.mainLayout.TabIndex = 0
        '
        'grpColors
        '
        Me.grpColors.Controls.Add(Me.pnlColors)
        Me.grpColors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpColors.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.grpColors.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpColors.Location = New System.Drawing.Point(9, 9)
        Me.grpColors.Margin = New System.Windows.Forms.Padding(9)
        Me.grpColors.Name = "grpColors"
        Me.grpColors.Padding = New System.Windows.Forms.Padding(15, 12, 15, 12)
        Me.grpColors.Size = New System.Drawing.Size(783, 192)
        Me.grpColors.TabIndex = 0
        Me.grpColors.TabStop = False
        Me.grpColors.Text = "  색상 팔레트  "
        '
        'pnlColors
        '
        Me.pnlColors.ColumnCount = 4
        Me.pnlColors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlColors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlColors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlColors.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlColors.Controls.Add(Me.lblColor1, 0, 0)
        Me.pnlColors.Controls.Add(Me.lblColor2, 1, 0)
        Me.pnlColors.Controls.Add(Me.lblColor3, 2, 0)
        Me.pnlColors.Controls.Add(Me.lblColor4, 3, 0)
        Me.pnlColors.Controls.Add(Me.lblColor5, 0, 1)
        Me.pnlColors.Controls.Add(Me.lblColor6, 1, 1)
        Me.pnlColors.Controls.Add(Me.lblColor7, 2, 1)
        Me.pnlColors.Controls.Add(Me.lblColor8, 3, 1)
        Me.pnlColors.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlColors.Location = New System.Drawing.Point(15, 38)
        Me.pnlColors.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlColors.Name = "pnlColors"
        Me.pnlColors.RowCount = 2
        Me.pnlColors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlColors.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlColors.Size = New System.Drawing.Size(753, 142)
        Me.pnlColors.TabIndex = 0
        '
        'lblColor1
        '
        Me.lblColor1.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblColor1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor1.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor1.ForeColor = System.Drawing.Color.White
        Me.lblColor1.Location = New System.Drawing.Point(6, 6)
        Me.lblColor1.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor1.Name = "lblColor1"
        Me.lblColor1.Size = New System.Drawing.Size(176, 59)
        Me.lblColor1.TabIndex = 0
        Me.lblColor1.Text = "Primary ·41,130,195"
        Me.lblColor1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor2
        '
        Me.lblColor2.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.lblColor2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor2.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor2.ForeColor = System.Drawing.Color.White
        Me.lblColor2.Location = New System.Drawing.Point(194, 6)
        Me.lblColor2.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor2.Name = "lblColor2"
        Me.lblColor2.Size = New System.Drawing.Size(176, 59)
        Me.lblColor2.TabIndex = 1
        Me.lblColor2.Text = "Gold ·228,183,105"
        Me.lblColor2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor3
        '
        Me.lblColor3.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblColor3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor3.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor3.ForeColor = System.Drawing.Color.White
        Me.lblColor3.Location = New System.Drawing.Point(382, 6)
        Me.lblColor3.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor3.Name = "lblColor3"
        Me.lblColor3.Size = New System.Drawing.Size(176, 59)
        Me.lblColor3.TabIndex = 2
        Me.lblColor3.Text = "Danger ·200,80,80"
        Me.lblColor3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor4
        '
        Me.lblColor4.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblColor4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor4.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor4.ForeColor = System.Drawing.Color.White
        Me.lblColor4.Location = New System.Drawing.Point(570, 6)
        Me.lblColor4.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor4.Name = "lblColor4"
        Me.lblColor4.Size = New System.Drawing.Size(177, 59)
        Me.lblColor4.TabIndex = 3
        Me.lblColor4.Text = "Dark ·50,50,55"
        Me.lblColor4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor5
        '
        Me.lblColor5.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.lblColor5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor5.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblColor5.Location = New System.Drawing.Point(6, 77)
        Me.lblColor5.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor5.Name = "lblColor5"
        Me.lblColor5.Size = New System.Drawing.Size(176, 59)
        Me.lblColor5.TabIndex = 4
        Me.lblColor5.Text = "Light Blue ·235,243,250"
        Me.lblColor5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor6
        '
        Me.lblColor6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblColor6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor6.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblColor6.Location = New System.Drawing.Point(194, 77)
        Me.lblColor6.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor6.Name = "lblColor6"
        Me.lblColor6.Size = New System.Drawing.Size(176, 59)
        Me.lblColor6.TabIndex = 5
        Me.lblColor6.Text = "Light Orange ·255,245,230"
        Me.lblColor6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor7
        '
        Me.lblColor7.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblColor7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor7.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.lblColor7.Location = New System.Drawing.Point(382, 77)
        Me.lblColor7.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor7.Name = "lblColor7"
        Me.lblColor7.Size = New System.Drawing.Size(176, 59)
        Me.lblColor7.TabIndex = 6
        Me.lblColor7.Text = "Light Red ·255,235,235"
        Me.lblColor7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblColor8
        '
        Me.lblColor8.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.lblColor8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblColor8.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.lblColor8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblColor8.Location = New System.Drawing.Point(570, 77)
        Me.lblColor8.Margin = New System.Windows.Forms.Padding(6)
        Me.lblColor8.Name = "lblColor8"
        Me.lblColor8.Size = New System.Drawing.Size(177, 59)
        Me.lblColor8.TabIndex = 7
        Me.lblColor8.Text = "Alt Row ·245,249,253"
        Me.lblColor8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpButtons
        '
        Me.grpButtons.Controls.Add(Me.pnlButtons)
        Me.grpButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpButtons.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.grpButtons.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpButtons.Location = New System.Drawing.Point(810, 9)
        Me.grpButtons.Margin = New System.Windows.Forms.Padding(9)
        Me.grpButtons.Name = "grpButtons"
        Me.grpButtons.Padding = New System.Windows.Forms.Padding(15, 12, 15, 12)
        Me.grpButtons.Size = New System.Drawing.Size(783, 192)
        Me.grpButtons.TabIndex = 1
        Me.grpButtons.TabStop = False
        Me.grpButtons.Text = "  버튼 스타일  "
        '
        'pnlButtons
        '
        Me.pnlButtons.Controls.Add(Me.btnSamplePrimary)
        Me.pnlButtons.Controls.Add(Me.btnSampleGold)
        Me.pnlButtons.Controls.Add(Me.btnSampleDanger)
        Me.pnlButtons.Controls.Add(Me.btnSampleDark)
        Me.pnlButtons.Controls.Add(Me.btnSampleGhost)
        Me.pnlButtons.Controls.Add(Me.btnSampleFlat)
        Me.pnlButtons.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlButtons.Location = New System.Drawing.Point(15, 38)
        Me.pnlButtons.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlButtons.Name = "pnlButtons"
        Me.pnlButtons.Size = New System.Drawing.Size(753, 142)
        Me.pnlButtons.TabIndex = 0
        '
        'btnSamplePrimary
        '
        Me.btnSamplePrimary.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSamplePrimary.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSamplePrimary.FlatAppearance.BorderSize = 0
        Me.btnSamplePrimary.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSamplePrimary.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSamplePrimary.ForeColor = System.Drawing.Color.White
        Me.btnSamplePrimary.Location = New System.Drawing.Point(6, 6)
        Me.btnSamplePrimary.Margin = New System.Windows.Forms.Padding(6)
        Me.btnSamplePrimary.Name = "btnSamplePrimary"
        Me.btnSamplePrimary.Size = New System.Drawing.Size(210, 54)
        Me.btnSamplePrimary.TabIndex = 0
        Me.btnSamplePrimary.Text = "Primary 버튼"
        Me.btnSamplePrimary.UseVisualStyleBackColor = False
        '
        'btnSampleGold
        '
        Me.btnSampleGold.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSampleGold.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSampleGold.FlatAppearance.BorderSize = 0
        Me.btnSampleGold.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSampleGold.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSampleGold.ForeColor = System.Drawing.Color.White
        Me.btnSampleGold.Location = New System.Drawing.Point(228, 6)
        Me.btnSampleGold.Margin = New System.Windows.Forms.Padding(6)
        Me.btnSampleGold.Name = "btnSampleGold"
        Me.btnSampleGold.Size = New System.Drawing.Size(210, 54)
        Me.btnSampleGold.TabIndex = 1
        Me.btnSampleGold.Text = "Gold 버튼"
        Me.btnSampleGold.UseVisualStyleBackColor = False
        '
        'btnSampleDanger
        '
        Me.btnSampleDanger.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnSampleDanger.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSampleDanger.FlatAppearance.BorderSize = 0
        Me.btnSampleDanger.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSampleDanger.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSampleDanger.ForeColor = System.Drawing.Color.White
        Me.btnSampleDanger.Location = New System.Drawing.Point(450, 6)
        Me.btnSampleDanger.Margin = New System.Windows.Forms.Padding(6)
        Me.btnSampleDanger.Name = "btnSampleDanger"
        Me.btnSampleDanger.Size = New System.Drawing.Size(210, 54)
        Me.btnSampleDanger.TabIndex = 2
        Me.btnSampleDanger.Text = "Danger 버튼"
        Me.btnSampleDanger.UseVisualStyleBackColor = False
        '
        'btnSampleDark
        '
        Me.btnSampleDark.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.btnSampleDark.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSampleDark.FlatAppearance.BorderSize = 0
        Me.btnSampleDark.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSampleDark.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSampleDark.ForeColor = System.Drawing.Color.White
        Me.btnSampleDark.Location = New System.Drawing.Point(6, 72)
        Me.btnSampleDark.Margin = New System.Windows.Forms.Padding(6)
        Me.btnSampleDark.Name = "btnSampleDark"
        Me.btnSampleDark.Size = New System.Drawing.Size(210, 54)
        Me.btnSampleDark.TabIndex = 3
        Me.btnSampleDark.Text = "Dark 버튼"
        Me.btnSampleDark.UseVisualStyleBackColor = False
        '
        'btnSampleGhost
        '
        Me.btnSampleGhost.BackColor = System.Drawing.Color.White
        Me.btnSampleGhost.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSampleGhost.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSampleGhost.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSampleGhost.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSampleGhost.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSampleGhost.Location = New System.Drawing.Point(228, 72)
        Me.btnSampleGhost.Margin = New System.Windows.Forms.Padding(6)
        Me.btnSampleGhost.Name = "btnSampleGhost"
        Me.btnSampleGhost.Size = New System.Drawing.Size(210, 54)
        Me.btnSampleGhost.TabIndex = 4
        Me.btnSampleGhost.Text = "Ghost 버튼"
        Me.btnSampleGhost.UseVisualStyleBackColor = False
        '
        'btnSampleFlat
        '
        Me.btnSampleFlat.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.btnSampleFlat.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSampleFlat.FlatAppearance.BorderSize = 0
        Me.btnSampleFlat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSampleFlat.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSampleFlat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSampleFlat.Location = New System.Drawing.Point(450, 72)
        Me.btnSampleFlat.Margin = New System.Windows.Forms.Padding(6)
        Me.btnSampleFlat.Name = "btnSampleFlat"
        Me.btnSampleFlat.Size = New System.Drawing.Size(210, 54)
        Me.btnSampleFlat.TabIndex = 5
        Me.btnSampleFlat.Text = "Flat 버튼"
        Me.btnSampleFlat.UseVisualStyleBackColor = False
        '
        'grpLabels
        '
        Me.grpLabels.Controls.Add(Me.pnlLabels)
        Me.grpLabels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpLabels.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.grpLabels.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpLabels.Location = New System.Drawing.Point(9, 219)
        Me.grpLabels.Margin = New System.Windows.Forms.Padding(9)
        Me.grpLabels.Name = "grpLabels"
        Me.grpLabels.Padding = New System.Windows.Forms.Padding(15, 12, 15, 12)
        Me.grpLabels.Size = New System.Drawing.Size(783, 207)
        Me.grpLabels.TabIndex = 2
        Me.grpLabels.TabStop = False
        Me.grpLabels.Text = "  정보 태그 라벨  "
        '
        'pnlLabels
        '
        Me.pnlLabels.Controls.Add(Me.lblTag1Hakki)
        Me.pnlLabels.Controls.Add(Me.lblTag2Hakki)
        Me.pnlLabels.Controls.Add(Me.lblTagYear)
        Me.pnlLabels.Controls.Add(Me.lblTagHoliday)
        Me.pnlLabels.Controls.Add(Me.lblTagVacation)
        Me.pnlLabels.Controls.Add(Me.lblTagGrade)
        Me.pnlLabels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlLabels.Location = New System.Drawing.Point(15, 38)
        Me.pnlLabels.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlLabels.Name = "pnlLabels"
        Me.pnlLabels.Size = New System.Drawing.Size(753, 157)
        Me.pnlLabels.TabIndex = 0
        '
        'lblTag1Hakki
        '
        Me.lblTag1Hakki.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.lblTag1Hakki.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTag1Hakki.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTag1Hakki.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblTag1Hakki.Location = New System.Drawing.Point(6, 6)
        Me.lblTag1Hakki.Margin = New System.Windows.Forms.Padding(6)
        Me.lblTag1Hakki.Name = "lblTag1Hakki"
        Me.lblTag1Hakki.Size = New System.Drawing.Size(194, 59)
        Me.lblTag1Hakki.TabIndex = 0
        Me.lblTag1Hakki.Text = "1학기 · 99일"
        Me.lblTag1Hakki.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTag2Hakki
        '
        Me.lblTag2Hakki.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.lblTag2Hakki.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTag2Hakki.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTag2Hakki.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblTag2Hakki.Location = New System.Drawing.Point(212, 6)
        Me.lblTag2Hakki.Margin = New System.Windows.Forms.Padding(6)
        Me.lblTag2Hakki.Name = "lblTag2Hakki"
        Me.lblTag2Hakki.Size = New System.Drawing.Size(194, 59)
        Me.lblTag2Hakki.TabIndex = 1
        Me.lblTag2Hakki.Text = "2학기 · 91일"
        Me.lblTag2Hakki.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTagYear
        '
        Me.lblTagYear.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.lblTagYear.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagYear.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTagYear.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblTagYear.Location = New System.Drawing.Point(418, 6)
        Me.lblTagYear.Margin = New System.Windows.Forms.Padding(6)
        Me.lblTagYear.Name = "lblTagYear"
        Me.lblTagYear.Size = New System.Drawing.Size(224, 59)
        Me.lblTagYear.TabIndex = 2
        Me.lblTagYear.Text = "연간수업일수 · 190일"
        Me.lblTagYear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTagHoliday
        '
        Me.lblTagHoliday.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblTagHoliday.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagHoliday.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTagHoliday.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.lblTagHoliday.Location = New System.Drawing.Point(6, 77)
        Me.lblTagHoliday.Margin = New System.Windows.Forms.Padding(6)
        Me.lblTagHoliday.Name = "lblTagHoliday"
        Me.lblTagHoliday.Size = New System.Drawing.Size(194, 59)
        Me.lblTagHoliday.TabIndex = 3
        Me.lblTagHoliday.Text = "공휴일 · 15일"
        Me.lblTagHoliday.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTagVacation
        '
        Me.lblTagVacation.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.lblTagVacation.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagVacation.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTagVacation.ForeColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.lblTagVacation.Location = New System.Drawing.Point(212, 77)
        Me.lblTagVacation.Margin = New System.Windows.Forms.Padding(6)
        Me.lblTagVacation.Name = "lblTagVacation"
        Me.lblTagVacation.Size = New System.Drawing.Size(194, 59)
        Me.lblTagVacation.TabIndex = 4
        Me.lblTagVacation.Text = "방학 · 50일"
        Me.lblTagVacation.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTagGrade
        '
        Me.lblTagGrade.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblTagGrade.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagGrade.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTagGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblTagGrade.Location = New System.Drawing.Point(418, 77)
        Me.lblTagGrade.Margin = New System.Windows.Forms.Padding(6)
        Me.lblTagGrade.Name = "lblTagGrade"
        Me.lblTagGrade.Size = New System.Drawing.Size(194, 59)
        Me.lblTagGrade.TabIndex = 5
        Me.lblTagGrade.Text = "1학년 1반"
        Me.lblTagGrade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'grpInputs
        '
        Me.grpInputs.Controls.Add(Me.pnlInputs)
        Me.grpInputs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpInputs.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.grpInputs.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpInputs.Location = New System.Drawing.Point(810, 219)
        Me.grpInputs.Margin = New System.Windows.Forms.Padding(9)
        Me.grpInputs.Name = "grpInputs"
        Me.grpInputs.Padding = New System.Windows.Forms.Padding(18, 15, 18, 15)
        Me.grpInputs.Size = New System.Drawing.Size(783, 207)
        Me.grpInputs.TabIndex = 3
        Me.grpInputs.TabStop = False
        Me.grpInputs.Text = "  입력 컨트롤  "
        '
        'pnlInputs
        '
        Me.pnlInputs.ColumnCount = 4
        Me.pnlInputs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.pnlInputs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlInputs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 90.0!))
        Me.pnlInputs.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.pnlInputs.Controls.Add(Me.lblGrade, 0, 0)
        Me.pnlInputs.Controls.Add(Me.cboGrade, 1, 0)
        Me.pnlInputs.Controls.Add(Me.lblBan, 2, 0)
        Me.pnlInputs.Controls.Add(Me.cboBan, 3, 0)
        Me.pnlInputs.Controls.Add(Me.lblName, 0, 1)
        Me.pnlInputs.Controls.Add(Me.txtName, 1, 1)
        Me.pnlInputs.Controls.Add(Me.btnSearch, 3, 1)
        Me.pnlInputs.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlInputs.Location = New System.Drawing.Point(18, 41)
        Me.pnlInputs.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlInputs.Name = "pnlInputs"
        Me.pnlInputs.RowCount = 3
        Me.pnlInputs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.pnlInputs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 54.0!))
        Me.pnlInputs.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.pnlInputs.Size = New System.Drawing.Size(747, 151)
        Me.pnlInputs.TabIndex = 0
        '
        'lblGrade
        '
        Me.lblGrade.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGrade.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblGrade.Location = New System.Drawing.Point(4, 0)
        Me.lblGrade.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblGrade.Name = "lblGrade"
        Me.lblGrade.Size = New System.Drawing.Size(82, 54)
        Me.lblGrade.TabIndex = 0
        Me.lblGrade.Text = "학년"
        Me.lblGrade.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboGrade
        '
        Me.cboGrade.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboGrade.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboGrade.Items.AddRange(New Object() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
        Me.cboGrade.Location = New System.Drawing.Point(93, 6)
        Me.cboGrade.Margin = New System.Windows.Forms.Padding(3, 6, 12, 6)
        Me.cboGrade.Name = "cboGrade"
        Me.cboGrade.Size = New System.Drawing.Size(268, 33)
        Me.cboGrade.TabIndex = 1
        '
        'lblBan
        '
        Me.lblBan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblBan.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblBan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblBan.Location = New System.Drawing.Point(377, 0)
        Me.lblBan.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblBan.Name = "lblBan"
        Me.lblBan.Size = New System.Drawing.Size(82, 54)
        Me.lblBan.TabIndex = 2
        Me.lblBan.Text = "반"
        Me.lblBan.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboBan
        '
        Me.cboBan.Dock = System.Windows.Forms.DockStyle.Fill
        Me.cboBan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboBan.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboBan.Items.AddRange(New Object() {"1반", "2반", "3반", "4반", "5반", "6반"})
        Me.cboBan.Location = New System.Drawing.Point(466, 6)
        Me.cboBan.Margin = New System.Windows.Forms.Padding(3, 6, 12, 6)
        Me.cboBan.Name = "cboBan"
        Me.cboBan.Size = New System.Drawing.Size(269, 33)
        Me.cboBan.TabIndex = 3
        '
        'lblName
        '
        Me.lblName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblName.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblName.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblName.Location = New System.Drawing.Point(4, 54)
        Me.lblName.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(82, 54)
        Me.lblName.TabIndex = 4
        Me.lblName.Text = "이름"
        Me.lblName.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtName
        '
        Me.txtName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlInputs.SetColumnSpan(Me.txtName, 2)
        Me.txtName.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtName.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtName.Location = New System.Drawing.Point(93, 63)
        Me.txtName.Margin = New System.Windows.Forms.Padding(3, 9, 12, 9)
        Me.txtName.Name = "txtName"
        Me.txtName.Size = New System.Drawing.Size(358, 33)
        Me.txtName.TabIndex = 5
        Me.txtName.Text = "홍길동"
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnSearch.FlatAppearance.BorderSize = 0
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearch.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSearch.ForeColor = System.Drawing.Color.White
        Me.btnSearch.Location = New System.Drawing.Point(466, 60)
        Me.btnSearch.Margin = New System.Windows.Forms.Padding(3, 6, 3, 6)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(278, 42)
        Me.btnSearch.TabIndex = 6
        Me.btnSearch.Text = "검색"
        Me.btnSearch.UseVisualStyleBackColor = False
        '
        'grpGrid
        '
        Me.mainLayout.SetColumnSpan(Me.grpGrid, 2)
        Me.grpGrid.Controls.Add(Me.pnlGrid)
        Me.grpGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grpGrid.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.grpGrid.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpGrid.Location = New System.Drawing.Point(9, 444)
        Me.grpGrid.Margin = New System.Windows.Forms.Padding(9)
        Me.grpGrid.Name = "grpGrid"
        Me.grpGrid.Padding = New System.Windows.Forms.Padding(18, 15, 18, 15)
        Me.grpGrid.Size = New System.Drawing.Size(1584, 408)
        Me.grpGrid.TabIndex = 4
        Me.grpGrid.TabStop = False
        Me.grpGrid.Text = "  그리드 샘플 (FpSpread 스타일)  "
        '
        'pnlGrid
        '
        Me.pnlGrid.BackColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.pnlGrid.CellBorderStyle = System.Windows.Forms.TableLayoutPanelCellBorderStyle.[Single]
        Me.pnlGrid.ColumnCount = 5
        Me.pnlGrid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.0!))
        Me.pnlGrid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 25.0!))
        Me.pnlGrid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlGrid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlGrid.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.pnlGrid.Controls.Add(Me.gridH1, 0, 0)
        Me.pnlGrid.Controls.Add(Me.gridH2, 1, 0)
        Me.pnlGrid.Controls.Add(Me.gridH3, 2, 0)
        Me.pnlGrid.Controls.Add(Me.gridH4, 3, 0)
        Me.pnlGrid.Controls.Add(Me.gridH5, 4, 0)
        Me.pnlGrid.Controls.Add(Me.gridR1C1, 0, 1)
        Me.pnlGrid.Controls.Add(Me.gridR1C2, 1, 1)
        Me.pnlGrid.Controls.Add(Me.gridR1C3, 2, 1)
        Me.pnlGrid.Controls.Add(Me.gridR1C4, 3, 1)
        Me.pnlGrid.Controls.Add(Me.gridR1C5, 4, 1)
        Me.pnlGrid.Controls.Add(Me.gridR2C1, 0, 2)
        Me.pnlGrid.Controls.Add(Me.gridR2C2, 1, 2)
        Me.pnlGrid.Controls.Add(Me.gridR2C3, 2, 2)
        Me.pnlGrid.Controls.Add(Me.gridR2C4, 3, 2)
        Me.pnlGrid.Controls.Add(Me.gridR2C5, 4, 2)
        Me.pnlGrid.Controls.Add(Me.gridR3C1, 0, 3)
        Me.pnlGrid.Controls.Add(Me.gridR3C2, 1, 3)
        Me.pnlGrid.Controls.Add(Me.gridR3C3, 2, 3)
        Me.pnlGrid.Controls.Add(Me.gridR3C4, 3, 3)
        Me.pnlGrid.Controls.Add(Me.gridR3C5, 4, 3)
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(18, 41)
        Me.pnlGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.RowCount = 4
        Me.pnlGrid.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 60.0!))
        Me.pnlGrid.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.pnlGrid.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 33.0!))
        Me.pnlGrid.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 34.0!))
        Me.pnlGrid.Size = New System.Drawing.Size(1548, 352)
        Me.pnlGrid.TabIndex = 0
        '
        'gridH1
        '
        Me.gridH1.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.gridH1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridH1.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.gridH1.ForeColor = System.Drawing.Color.White
        Me.gridH1.Location = New System.Drawing.Point(1, 1)
        Me.gridH1.Margin = New System.Windows.Forms.Padding(0)
        Me.gridH1.Name = "gridH1"
        Me.gridH1.Size = New System.Drawing.Size(231, 60)
        Me.gridH1.TabIndex = 0
        Me.gridH1.Text = "순"
        Me.gridH1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridH2
        '
        Me.gridH2.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.gridH2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridH2.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.gridH2.ForeColor = System.Drawing.Color.White
        Me.gridH2.Location = New System.Drawing.Point(233, 1)
        Me.gridH2.Margin = New System.Windows.Forms.Padding(0)
        Me.gridH2.Name = "gridH2"
        Me.gridH2.Size = New System.Drawing.Size(385, 60)
        Me.gridH2.TabIndex = 1
        Me.gridH2.Text = "항목"
        Me.gridH2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridH3
        '
        Me.gridH3.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.gridH3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridH3.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.gridH3.ForeColor = System.Drawing.Color.White
        Me.gridH3.Location = New System.Drawing.Point(619, 1)
        Me.gridH3.Margin = New System.Windows.Forms.Padding(0)
        Me.gridH3.Name = "gridH3"
        Me.gridH3.Size = New System.Drawing.Size(308, 60)
        Me.gridH3.TabIndex = 2
        Me.gridH3.Text = "날짜"
        Me.gridH3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridH4
        '
        Me.gridH4.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.gridH4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridH4.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.gridH4.ForeColor = System.Drawing.Color.White
        Me.gridH4.Location = New System.Drawing.Point(928, 1)
        Me.gridH4.Margin = New System.Windows.Forms.Padding(0)
        Me.gridH4.Name = "gridH4"
        Me.gridH4.Size = New System.Drawing.Size(308, 60)
        Me.gridH4.TabIndex = 3
        Me.gridH4.Text = "담당"
        Me.gridH4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridH5
        '
        Me.gridH5.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.gridH5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridH5.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.gridH5.ForeColor = System.Drawing.Color.White
        Me.gridH5.Location = New System.Drawing.Point(1237, 1)
        Me.gridH5.Margin = New System.Windows.Forms.Padding(0)
        Me.gridH5.Name = "gridH5"
        Me.gridH5.Size = New System.Drawing.Size(310, 60)
        Me.gridH5.TabIndex = 4
        Me.gridH5.Text = "비고"
        Me.gridH5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR1C1
        '
        Me.gridR1C1.BackColor = System.Drawing.Color.White
        Me.gridR1C1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR1C1.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR1C1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR1C1.Location = New System.Drawing.Point(1, 62)
        Me.gridR1C1.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR1C1.Name = "gridR1C1"
        Me.gridR1C1.Size = New System.Drawing.Size(231, 94)
        Me.gridR1C1.TabIndex = 5
        Me.gridR1C1.Text = "1"
        Me.gridR1C1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR1C2
        '
        Me.gridR1C2.BackColor = System.Drawing.Color.White
        Me.gridR1C2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR1C2.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR1C2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR1C2.Location = New System.Drawing.Point(233, 62)
        Me.gridR1C2.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR1C2.Name = "gridR1C2"
        Me.gridR1C2.Size = New System.Drawing.Size(385, 94)
        Me.gridR1C2.TabIndex = 6
        Me.gridR1C2.Text = "시업식"
        Me.gridR1C2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR1C3
        '
        Me.gridR1C3.BackColor = System.Drawing.Color.White
        Me.gridR1C3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR1C3.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR1C3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR1C3.Location = New System.Drawing.Point(619, 62)
        Me.gridR1C3.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR1C3.Name = "gridR1C3"
        Me.gridR1C3.Size = New System.Drawing.Size(308, 94)
        Me.gridR1C3.TabIndex = 7
        Me.gridR1C3.Text = "2026-03-02"
        Me.gridR1C3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR1C4
        '
        Me.gridR1C4.BackColor = System.Drawing.Color.White
        Me.gridR1C4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR1C4.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR1C4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR1C4.Location = New System.Drawing.Point(928, 62)
        Me.gridR1C4.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR1C4.Name = "gridR1C4"
        Me.gridR1C4.Size = New System.Drawing.Size(308, 94)
        Me.gridR1C4.TabIndex = 8
        Me.gridR1C4.Text = "교무"
        Me.gridR1C4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR1C5
        '
        Me.gridR1C5.BackColor = System.Drawing.Color.White
        Me.gridR1C5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR1C5.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR1C5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR1C5.Location = New System.Drawing.Point(1237, 62)
        Me.gridR1C5.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR1C5.Name = "gridR1C5"
        Me.gridR1C5.Size = New System.Drawing.Size(310, 94)
        Me.gridR1C5.TabIndex = 9
        Me.gridR1C5.Text = "전교생"
        Me.gridR1C5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR2C1
        '
        Me.gridR2C1.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.gridR2C1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR2C1.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR2C1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR2C1.Location = New System.Drawing.Point(1, 157)
        Me.gridR2C1.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR2C1.Name = "gridR2C1"
        Me.gridR2C1.Size = New System.Drawing.Size(231, 94)
        Me.gridR2C1.TabIndex = 10
        Me.gridR2C1.Text = "2"
        Me.gridR2C1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR2C2
        '
        Me.gridR2C2.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.gridR2C2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR2C2.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR2C2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR2C2.Location = New System.Drawing.Point(233, 157)
        Me.gridR2C2.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR2C2.Name = "gridR2C2"
        Me.gridR2C2.Size = New System.Drawing.Size(385, 94)
        Me.gridR2C2.TabIndex = 11
        Me.gridR2C2.Text = "입학식"
        Me.gridR2C2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR2C3
        '
        Me.gridR2C3.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.gridR2C3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR2C3.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR2C3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR2C3.Location = New System.Drawing.Point(619, 157)
        Me.gridR2C3.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR2C3.Name = "gridR2C3"
        Me.gridR2C3.Size = New System.Drawing.Size(308, 94)
        Me.gridR2C3.TabIndex = 12
        Me.gridR2C3.Text = "2026-03-02"
        Me.gridR2C3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR2C4
        '
        Me.gridR2C4.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.gridR2C4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR2C4.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR2C4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR2C4.Location = New System.Drawing.Point(928, 157)
        Me.gridR2C4.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR2C4.Name = "gridR2C4"
        Me.gridR2C4.Size = New System.Drawing.Size(308, 94)
        Me.gridR2C4.TabIndex = 13
        Me.gridR2C4.Text = "1학년"
        Me.gridR2C4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR2C5
        '
        Me.gridR2C5.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.gridR2C5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR2C5.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR2C5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR2C5.Location = New System.Drawing.Point(1237, 157)
        Me.gridR2C5.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR2C5.Name = "gridR2C5"
        Me.gridR2C5.Size = New System.Drawing.Size(310, 94)
        Me.gridR2C5.TabIndex = 14
        Me.gridR2C5.Text = "신입생"
        Me.gridR2C5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR3C1
        '
        Me.gridR3C1.BackColor = System.Drawing.Color.White
        Me.gridR3C1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR3C1.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR3C1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR3C1.Location = New System.Drawing.Point(1, 252)
        Me.gridR3C1.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR3C1.Name = "gridR3C1"
        Me.gridR3C1.Size = New System.Drawing.Size(231, 99)
        Me.gridR3C1.TabIndex = 15
        Me.gridR3C1.Text = "3"
        Me.gridR3C1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR3C2
        '
        Me.gridR3C2.BackColor = System.Drawing.Color.White
        Me.gridR3C2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR3C2.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR3C2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR3C2.Location = New System.Drawing.Point(233, 252)
        Me.gridR3C2.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR3C2.Name = "gridR3C2"
        Me.gridR3C2.Size = New System.Drawing.Size(385, 99)
        Me.gridR3C2.TabIndex = 16
        Me.gridR3C2.Text = "여름방학식"
        Me.gridR3C2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR3C3
        '
        Me.gridR3C3.BackColor = System.Drawing.Color.White
        Me.gridR3C3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR3C3.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR3C3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR3C3.Location = New System.Drawing.Point(619, 252)
        Me.gridR3C3.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR3C3.Name = "gridR3C3"
        Me.gridR3C3.Size = New System.Drawing.Size(308, 99)
        Me.gridR3C3.TabIndex = 17
        Me.gridR3C3.Text = "2026-07-24"
        Me.gridR3C3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR3C4
        '
        Me.gridR3C4.BackColor = System.Drawing.Color.White
        Me.gridR3C4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR3C4.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR3C4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR3C4.Location = New System.Drawing.Point(928, 252)
        Me.gridR3C4.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR3C4.Name = "gridR3C4"
        Me.gridR3C4.Size = New System.Drawing.Size(308, 99)
        Me.gridR3C4.TabIndex = 18
        Me.gridR3C4.Text = "교무"
        Me.gridR3C4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridR3C5
        '
        Me.gridR3C5.BackColor = System.Drawing.Color.White
        Me.gridR3C5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridR3C5.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.gridR3C5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.gridR3C5.Location = New System.Drawing.Point(1237, 252)
        Me.gridR3C5.Margin = New System.Windows.Forms.Padding(0)
        Me.gridR3C5.Name = "gridR3C5"
        Me.gridR3C5.Size = New System.Drawing.Size(310, 99)
        Me.gridR3C5.TabIndex = 19
        Me.gridR3C5.Text = "오전종료"
        Me.gridR3C5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DesignSampleForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1650, 1095)
        Me.Controls.Add(Me.bodyPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(1350, 900)
        Me.Name = "DesignSampleForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EasyEdu 디자인 샘플 폼"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.footerPanel.ResumeLayout(False)
        Me.footerPanel.PerformLayout()
        Me.bodyPanel.ResumeLayout(False)
        Me.mainLayout.ResumeLayout(False)
        Me.grpColors.ResumeLayout(False)
        Me.pnlColors.ResumeLayout(False)
        Me.grpButtons.ResumeLayout(False)
        Me.pnlButtons.ResumeLayout(False)
        Me.grpLabels.ResumeLayout(False)
        Me.pnlLabels.ResumeLayout(False)
        Me.grpInputs.ResumeLayout(False)
        Me.pnlInputs.ResumeLayout(False)
        Me.pnlInputs.PerformLayout()
        Me.grpGrid.ResumeLayout(False)
        Me.pnlGrid.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    #End Region
End Class
End Namespace
