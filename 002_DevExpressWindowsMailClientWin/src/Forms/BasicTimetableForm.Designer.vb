Namespace Forms
Partial Public Class BasicTimetableForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.filterPanel = New System.Windows.Forms.Panel()
        Me.lblGrade = New System.Windows.Forms.Label()
        Me.btnSem1 = New System.Windows.Forms.Button()
        Me.btnSem2 = New System.Windows.Forms.Button()
        Me.btnSem12 = New System.Windows.Forms.Button()
        Me.pnlChangcheMode = New System.Windows.Forms.Panel()
        Me.chkChangcheSplit = New System.Windows.Forms.CheckBox()
        Me.btnGradePromise = New System.Windows.Forms.Button()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.pnlSem1 = New System.Windows.Forms.Panel()
        Me.fpMain = New FarPoint.Win.Spread.FpSpread()
        Me.lblSem1 = New System.Windows.Forms.Label()
        Me.pnlSem2 = New System.Windows.Forms.Panel()
        Me.fpMain2 = New FarPoint.Win.Spread.FpSpread()
        Me.lblSem2 = New System.Windows.Forms.Label()
        Me.summaryPanel = New System.Windows.Forms.Panel()
        Me.pnlSummary1 = New System.Windows.Forms.Panel()
        Me.fpSummary1 = New FarPoint.Win.Spread.FpSpread()
        Me.pnlSummary2 = New System.Windows.Forms.Panel()
        Me.fpSummary2 = New FarPoint.Win.Spread.FpSpread()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnSpecialRoom = New System.Windows.Forms.Button()
        Me.btnSaveAs = New System.Windows.Forms.Button()
        Me.btnOtherSchool = New System.Windows.Forms.Button()
        Me.btnCopy1To2 = New System.Windows.Forms.Button()
        Me.btnAutoFit = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblRooms = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.filterPanel.SuspendLayout()
        Me.mainPanel.SuspendLayout()
        Me.pnlSem1.SuspendLayout()
        Me.pnlSem2.SuspendLayout()
        Me.summaryPanel.SuspendLayout()
        Me.pnlSummary1.SuspendLayout()
        Me.pnlSummary2.SuspendLayout()
        Me.toolbarPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        CType(Me.fpMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpMain2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSummary1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSummary2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnHwp)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1600, 62)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(28, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(300, 62)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "기본시간표 작성"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.White
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 7.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.btnHwp.Location = New System.Drawing.Point(1525, 4)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(55, 55)
        Me.btnHwp.TabIndex = 1
        Me.btnHwp.Text = "출력"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        '
        'filterPanel
        '
        Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.filterPanel.Controls.Add(Me.lblGrade)
        Me.filterPanel.Controls.Add(Me.btnSem12)
        Me.filterPanel.Controls.Add(Me.btnSem2)
        Me.filterPanel.Controls.Add(Me.btnSem1)
        Me.filterPanel.Controls.Add(Me.pnlChangcheMode)
        Me.pnlChangcheMode.BackColor = System.Drawing.Color.Transparent
        Me.pnlChangcheMode.Controls.Add(Me.chkChangcheSplit)
        Me.pnlChangcheMode.Controls.Add(Me.btnGradePromise)
        Me.btnGradePromise.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnGradePromise.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGradePromise.FlatAppearance.BorderSize = 0
        Me.btnGradePromise.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnGradePromise.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnGradePromise.ForeColor = System.Drawing.Color.White
        Me.btnGradePromise.Location = New System.Drawing.Point(256, 10)
        Me.btnGradePromise.Name = "btnGradePromise"
        Me.btnGradePromise.Size = New System.Drawing.Size(110, 30)
        Me.btnGradePromise.TabIndex = 2
        Me.btnGradePromise.Text = "기본설정"
        Me.btnGradePromise.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnGradePromise.UseVisualStyleBackColor = False
        Me.pnlChangcheMode.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlChangcheMode.Name = "pnlChangcheMode"
        Me.pnlChangcheMode.Size = New System.Drawing.Size(420, 50)
        Me.pnlChangcheMode.TabIndex = 5
        '
        'chkChangcheSplit
        '
        Me.chkChangcheSplit.AutoSize = True
        Me.chkChangcheSplit.BackColor = System.Drawing.Color.Transparent
        Me.chkChangcheSplit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.chkChangcheSplit.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.chkChangcheSplit.ForeColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.chkChangcheSplit.Location = New System.Drawing.Point(28, 14)
        Me.chkChangcheSplit.Name = "chkChangcheSplit"
        Me.chkChangcheSplit.Size = New System.Drawing.Size(220, 22)
        Me.chkChangcheSplit.TabIndex = 0
        Me.chkChangcheSplit.Text = "창체분리(자동진)"
        Me.chkChangcheSplit.UseVisualStyleBackColor = False
        '
        'filterPanel
        '
        Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.filterPanel.Location = New System.Drawing.Point(0, 62)
        Me.filterPanel.Name = "filterPanel"
        Me.filterPanel.Size = New System.Drawing.Size(1600, 50)
        Me.filterPanel.TabIndex = 10
        '
        'btnSem1
        '
        Me.btnSem1.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSem1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSem1.FlatAppearance.BorderSize = 0
        Me.btnSem1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSem1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSem1.ForeColor = System.Drawing.Color.White
        Me.btnSem1.Location = New System.Drawing.Point(28, 10)
        Me.btnSem1.Name = "btnSem1"
        Me.btnSem1.Size = New System.Drawing.Size(82, 30)
        Me.btnSem1.TabIndex = 1
        Me.btnSem1.Text = "1학기"
        Me.btnSem1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSem1.UseVisualStyleBackColor = False
        Me.btnSem1.Visible = False
        '
        'btnSem2
        '
        Me.btnSem2.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSem2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSem2.FlatAppearance.BorderSize = 0
        Me.btnSem2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSem2.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSem2.ForeColor = System.Drawing.Color.White
        Me.btnSem2.Location = New System.Drawing.Point(114, 10)
        Me.btnSem2.Name = "btnSem2"
        Me.btnSem2.Size = New System.Drawing.Size(82, 30)
        Me.btnSem2.TabIndex = 2
        Me.btnSem2.Text = "2학기"
        Me.btnSem2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSem2.UseVisualStyleBackColor = False
        Me.btnSem2.Visible = False
        '
        'btnSem12
        '
        Me.btnSem12.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSem12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSem12.FlatAppearance.BorderSize = 0
        Me.btnSem12.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSem12.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSem12.ForeColor = System.Drawing.Color.White
        Me.btnSem12.Location = New System.Drawing.Point(200, 10)
        Me.btnSem12.Name = "btnSem12"
        Me.btnSem12.Size = New System.Drawing.Size(100, 30)
        Me.btnSem12.TabIndex = 3
        Me.btnSem12.Text = "1·2학기"
        Me.btnSem12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSem12.UseVisualStyleBackColor = False
        Me.btnSem12.Visible = False
        '
        'lblGrade
        '
        Me.lblGrade.BackColor = System.Drawing.Color.Transparent
        Me.lblGrade.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblGrade.Location = New System.Drawing.Point(870, 0)
        Me.lblGrade.Name = "lblGrade"
        Me.lblGrade.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblGrade.Size = New System.Drawing.Size(510, 50)
        Me.lblGrade.TabIndex = 4
        Me.lblGrade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblGrade.Text = "2026학년도    1학년 1반"
        Me.lblGrade.Padding = New System.Windows.Forms.Padding(0, 0, 28, 0)
        '
        'mainPanel
        '
        Me.mainPanel.BackColor = System.Drawing.Color.White
        Me.mainPanel.Controls.Add(Me.pnlSem1)
        Me.mainPanel.Controls.Add(Me.pnlSem2)
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Location = New System.Drawing.Point(0, 112)
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Padding = New System.Windows.Forms.Padding(28, 22, 28, 14)
        Me.mainPanel.Size = New System.Drawing.Size(1600, 540)
        Me.mainPanel.TabIndex = 1
        '
        'pnlSem1
        '
        Me.pnlSem1.BackColor = System.Drawing.Color.White
        Me.pnlSem1.Controls.Add(Me.fpMain)
        Me.pnlSem1.Controls.Add(Me.lblSem1)
        Me.pnlSem1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSem1.Location = New System.Drawing.Point(14, 8)
        Me.pnlSem1.Name = "pnlSem1"
        Me.pnlSem1.Size = New System.Drawing.Size(1572, 528)
        Me.pnlSem1.TabIndex = 0
        '
        'fpMain
        '
        Me.fpMain.BackColor = System.Drawing.Color.White
        Me.fpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpMain.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpMain.Location = New System.Drawing.Point(0, 0)
        Me.fpMain.Name = "fpMain"
        Me.fpMain.Size = New System.Drawing.Size(1572, 528)
        Me.fpMain.TabIndex = 0
        Me.fpMain.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'lblSem1
        '
        Me.lblSem1.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSem1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSem1.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblSem1.ForeColor = System.Drawing.Color.White
        Me.lblSem1.Location = New System.Drawing.Point(0, 0)
        Me.lblSem1.Name = "lblSem1"
        Me.lblSem1.Size = New System.Drawing.Size(1572, 30)
        Me.lblSem1.TabIndex = 1
        Me.lblSem1.Text = "1학기"
        Me.lblSem1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.lblSem1.Visible = True
        '
        'pnlSem2
        '
        Me.pnlSem2.BackColor = System.Drawing.Color.White
        Me.pnlSem2.Controls.Add(Me.fpMain2)
        Me.pnlSem2.Controls.Add(Me.lblSem2)
        Me.pnlSem2.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSem2.Location = New System.Drawing.Point(800, 8)
        Me.pnlSem2.Name = "pnlSem2"
        Me.pnlSem2.Size = New System.Drawing.Size(786, 528)
        Me.pnlSem2.TabIndex = 1
        Me.pnlSem2.Visible = False
        '
        'fpMain2
        '
        Me.fpMain2.BackColor = System.Drawing.Color.White
        Me.fpMain2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpMain2.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpMain2.Location = New System.Drawing.Point(0, 28)
        Me.fpMain2.Name = "fpMain2"
        Me.fpMain2.Size = New System.Drawing.Size(786, 500)
        Me.fpMain2.TabIndex = 0
        Me.fpMain2.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'lblSem2
        '
        Me.lblSem2.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSem2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSem2.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblSem2.ForeColor = System.Drawing.Color.White
        Me.lblSem2.Location = New System.Drawing.Point(0, 0)
        Me.lblSem2.Name = "lblSem2"
        Me.lblSem2.Size = New System.Drawing.Size(786, 30)
        Me.lblSem2.TabIndex = 1
        Me.lblSem2.Text = "2학기"
        Me.lblSem2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'summaryPanel
        '
        Me.summaryPanel.BackColor = System.Drawing.Color.White
        Me.summaryPanel.Controls.Add(Me.pnlSummary1)
        Me.summaryPanel.Controls.Add(Me.pnlSummary2)
        Me.summaryPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.summaryPanel.Location = New System.Drawing.Point(0, 672)
        Me.summaryPanel.Name = "summaryPanel"
        Me.summaryPanel.Padding = New System.Windows.Forms.Padding(28, 4, 28, 14)
        Me.summaryPanel.Size = New System.Drawing.Size(1600, 110)
        Me.summaryPanel.TabIndex = 2
        '
        'pnlSummary1
        '
        Me.pnlSummary1.BackColor = System.Drawing.Color.White
        Me.pnlSummary1.Controls.Add(Me.fpSummary1)
        Me.pnlSummary1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlSummary1.Name = "pnlSummary1"
        Me.pnlSummary1.Padding = New System.Windows.Forms.Padding(0, 0, 12, 0)
        Me.pnlSummary1.TabIndex = 0
        '
        'fpSummary1
        '
        Me.fpSummary1.BackColor = System.Drawing.Color.White
        Me.fpSummary1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSummary1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpSummary1.Name = "fpSummary1"
        Me.fpSummary1.Size = New System.Drawing.Size(784, 94)
        Me.fpSummary1.TabIndex = 0
        Me.fpSummary1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'pnlSummary2
        '
        Me.pnlSummary2.BackColor = System.Drawing.Color.White
        Me.pnlSummary2.Controls.Add(Me.fpSummary2)
        Me.pnlSummary2.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSummary2.Name = "pnlSummary2"
        Me.pnlSummary2.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.pnlSummary2.Size = New System.Drawing.Size(786, 94)
        Me.pnlSummary2.TabIndex = 1
        '
        'fpSummary2
        '
        Me.fpSummary2.BackColor = System.Drawing.Color.White
        Me.fpSummary2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSummary2.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpSummary2.Name = "fpSummary2"
        Me.fpSummary2.Size = New System.Drawing.Size(784, 94)
        Me.fpSummary2.TabIndex = 0
        Me.fpSummary2.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Controls.Add(Me.btnAutoFit)
        Me.toolbarPanel.Controls.Add(Me.btnOtherSchool)
        Me.toolbarPanel.Controls.Add(Me.btnCopy1To2)
        Me.toolbarPanel.Controls.Add(Me.btnSpecialRoom)
        Me.toolbarPanel.Controls.Add(Me.btnSaveAs)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 776)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1600, 44)
        Me.toolbarPanel.TabIndex = 3
        '
        'btnSaveAs
        '
        Me.btnSaveAs.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSaveAs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSaveAs.FlatAppearance.BorderSize = 0
        Me.btnSaveAs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSaveAs.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSaveAs.ForeColor = System.Drawing.Color.White
        Me.btnSaveAs.Location = New System.Drawing.Point(28, 7)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(120, 30)
        Me.btnSaveAs.TabIndex = 0
        Me.btnSaveAs.Text = "다른 반에 적용"
        Me.btnSaveAs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSaveAs.UseVisualStyleBackColor = False
        '
        'btnSpecialRoom
        '
        Me.btnSpecialRoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSpecialRoom.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSpecialRoom.FlatAppearance.BorderSize = 0
        Me.btnSpecialRoom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSpecialRoom.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSpecialRoom.ForeColor = System.Drawing.Color.White
        Me.btnSpecialRoom.Location = New System.Drawing.Point(156, 7)
        Me.btnSpecialRoom.Name = "btnSpecialRoom"
        Me.btnSpecialRoom.Size = New System.Drawing.Size(130, 30)
        Me.btnSpecialRoom.TabIndex = 2
        Me.btnSpecialRoom.Text = "특별실 / 전담"
        Me.btnSpecialRoom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSpecialRoom.UseVisualStyleBackColor = False
        '
        'btnOtherSchool
        '
        Me.btnOtherSchool.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.btnOtherSchool.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOtherSchool.FlatAppearance.BorderSize = 0
        Me.btnOtherSchool.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOtherSchool.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOtherSchool.ForeColor = System.Drawing.Color.White
        Me.btnOtherSchool.Location = New System.Drawing.Point(294, 7)
        Me.btnOtherSchool.Name = "btnOtherSchool"
        Me.btnOtherSchool.Size = New System.Drawing.Size(130, 30)
        Me.btnOtherSchool.TabIndex = 8
        Me.btnOtherSchool.Text = "다른학교 참고"
        Me.btnOtherSchool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOtherSchool.UseVisualStyleBackColor = False
        '
        'btnCopy1To2
        '
        Me.btnCopy1To2.BackColor = System.Drawing.Color.FromArgb(CType(CType(63, Byte), Integer), CType(CType(81, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.btnCopy1To2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCopy1To2.FlatAppearance.BorderSize = 0
        Me.btnCopy1To2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopy1To2.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCopy1To2.ForeColor = System.Drawing.Color.White
        Me.btnCopy1To2.Location = New System.Drawing.Point(432, 7)
        Me.btnCopy1To2.Name = "btnCopy1To2"
        Me.btnCopy1To2.Size = New System.Drawing.Size(150, 30)
        Me.btnCopy1To2.TabIndex = 9
        Me.btnCopy1To2.Text = "1학기 → 2학기 복사"
        Me.btnCopy1To2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCopy1To2.UseVisualStyleBackColor = False
        '
        'btnAutoFit
        '
        Me.btnAutoFit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAutoFit.BackColor = System.Drawing.Color.FromArgb(CType(CType(124, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(178, Byte), Integer))
        Me.btnAutoFit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAutoFit.FlatAppearance.BorderSize = 0
        Me.btnAutoFit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAutoFit.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAutoFit.ForeColor = System.Drawing.Color.White
        Me.btnAutoFit.Location = New System.Drawing.Point(994, 7)
        Me.btnAutoFit.Name = "btnAutoFit"
        Me.btnAutoFit.Size = New System.Drawing.Size(170, 30)
        Me.btnAutoFit.TabIndex = 10
        Me.btnAutoFit.Text = "시수에 맞춰 자동 만들기"
        Me.btnAutoFit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAutoFit.UseVisualStyleBackColor = False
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
        Me.btnSave.Location = New System.Drawing.Point(1176, 7)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(110, 30)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1296, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 30)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblRooms)
        Me.footerPanel.Controls.Add(Me.lblInfo)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 820)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1600, 30)
        Me.footerPanel.TabIndex = 4
        Me.footerPanel.Visible = False
        '
        'lblRooms
        '
        Me.lblRooms.BackColor = System.Drawing.Color.Transparent
        Me.lblRooms.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRooms.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblRooms.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.lblRooms.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblRooms.Location = New System.Drawing.Point(0, 0)
        Me.lblRooms.Name = "lblRooms"
        Me.lblRooms.Padding = New System.Windows.Forms.Padding(28, 0, 28, 0)
        Me.lblRooms.Size = New System.Drawing.Size(1600, 30)
        Me.lblRooms.TabIndex = 1
        Me.lblRooms.Text = ""
        Me.lblRooms.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblRooms.Visible = False
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfo.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(28, 0, 28, 0)
        Me.lblInfo.Size = New System.Drawing.Size(1600, 30)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = ""
        Me.lblInfo.Visible = False
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BasicTimetableForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1400, 720)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.filterPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.summaryPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BasicTimetableForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LANLENIX 교육과정 2026 - 기본시간표 작성"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.headerPanel.ResumeLayout(False)
        Me.filterPanel.ResumeLayout(False)
        Me.pnlSem1.ResumeLayout(False)
        Me.pnlSem2.ResumeLayout(False)
        Me.mainPanel.ResumeLayout(False)
        Me.pnlSummary1.ResumeLayout(False)
        Me.pnlSummary2.ResumeLayout(False)
        Me.summaryPanel.ResumeLayout(False)
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        CType(Me.fpMain, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpMain2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSummary1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSummary2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
