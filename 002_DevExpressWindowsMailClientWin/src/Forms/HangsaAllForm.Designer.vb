Namespace Forms
Partial Public Class HangsaAllForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.btnHwpForm1 = New System.Windows.Forms.Button()
        Me.toolPanel = New System.Windows.Forms.Panel()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.cboGradeFilter = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.cboDeptFilter = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.btnDelRow = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.lblRestoreCount = New System.Windows.Forms.Label()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.btnRedo = New System.Windows.Forms.Button()
        Me.btnFontDown = New System.Windows.Forms.Button()
        Me.btnFontUp = New System.Windows.Forms.Button()
        Me.btnRefOther = New System.Windows.Forms.Button()
        Me.btnLastYear = New System.Windows.Forms.Button()
        Me.btnApplyGrade = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnShareLive = New System.Windows.Forms.Button()
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblGrip = New System.Windows.Forms.Label()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.SpreadGrid = New FarPoint.Win.Spread.FpSpread()
        Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
        Me.inputFormPanel = New System.Windows.Forms.Panel()
        Me.lblInputDate = New System.Windows.Forms.Label()
        Me.dpInputDate = New System.Windows.Forms.DateTimePicker()
        Me.lblInputDayCap = New System.Windows.Forms.Label()
        Me.lblInputDayVal = New System.Windows.Forms.Label()
        Me.lblInputEvent = New System.Windows.Forms.Label()
        Me.txtInputEvent = New System.Windows.Forms.TextBox()
        Me.lblInputGrade = New System.Windows.Forms.Label()
        Me.cboInputGrade = New System.Windows.Forms.ComboBox()
        Me.lblInputStart = New System.Windows.Forms.Label()
        Me.cboInputStart = New System.Windows.Forms.ComboBox()
        Me.lblInputEnd = New System.Windows.Forms.Label()
        Me.cboInputEnd = New System.Windows.Forms.ComboBox()
        Me.lblInputSubject = New System.Windows.Forms.Label()
        Me.cboInputSubject = New System.Windows.Forms.ComboBox()
        Me.lblInputArea = New System.Windows.Forms.Label()
        Me.cboInputArea = New System.Windows.Forms.ComboBox()
        Me.lblInputTopic = New System.Windows.Forms.Label()
        Me.txtInputTopic = New System.Windows.Forms.TextBox()
        Me.lblInputRel1 = New System.Windows.Forms.Label()
        Me.cboInputRel1 = New System.Windows.Forms.ComboBox()
        Me.lblInputRel2 = New System.Windows.Forms.Label()
        Me.cboInputRel2 = New System.Windows.Forms.ComboBox()
        Me.lblInputRel3 = New System.Windows.Forms.Label()
        Me.cboInputRel3 = New System.Windows.Forms.ComboBox()
        Me.lblInputDept = New System.Windows.Forms.Label()
        Me.cboInputDept = New System.Windows.Forms.ComboBox()
        Me.lblInputNote = New System.Windows.Forms.Label()
        Me.txtInputNote = New System.Windows.Forms.TextBox()
        Me.btnToggleDetail = New System.Windows.Forms.Button()
        Me.btnInputClear = New System.Windows.Forms.Button()
        Me.btnInputAdd = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.toolPanel.SuspendLayout()
        Me.toolbarPanel.SuspendLayout()
        CType(Me.cboGradeFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboDeptFilter.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        CType(Me.SpreadGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.inputFormPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Controls.Add(Me.btnLastYear)
        Me.headerPanel.Controls.Add(Me.btnApplyGrade)
        Me.headerPanel.Controls.Add(Me.btnHwpForm1)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1856, 62)
        Me.headerPanel.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(30, CType(CType(150, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(20, CType(CType(130, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1754, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 34)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "닫기"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(16, 5)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(220, 52)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "학교전체행사"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHwpForm1
        '
        Me.btnHwpForm1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwpForm1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwpForm1.Location = New System.Drawing.Point(1690, 4)
        Me.btnHwpForm1.Name = "btnHwpForm1"
        Me.btnHwpForm1.Size = New System.Drawing.Size(54, 54)
        Me.btnHwpForm1.TabIndex = 6
        Me.btnHwpForm1.Text = "출력"
        '
        'toolPanel
        '
        Me.toolPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.toolPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.toolPanel.Controls.Add(Me.cboGradeFilter)
        Me.toolPanel.Controls.Add(Me.cboDeptFilter)
        Me.toolPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolPanel.Location = New System.Drawing.Point(0, 62)
        Me.toolPanel.Name = "toolPanel"
        Me.toolPanel.Size = New System.Drawing.Size(1856, 44)
        Me.toolPanel.TabIndex = 1
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Controls.Add(Me.btnFontDown)
        Me.toolbarPanel.Controls.Add(Me.btnFontUp)
        Me.toolbarPanel.Controls.Add(Me.btnRefOther)
        Me.toolbarPanel.Controls.Add(Me.btnRedo)
        Me.toolbarPanel.Controls.Add(Me.lblRestoreCount)
        Me.toolbarPanel.Controls.Add(Me.btnUndo)
        Me.toolbarPanel.Controls.Add(Me.btnDelRow)
        Me.toolbarPanel.Controls.Add(Me.btnAddRow)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 1027)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1856, 44)
        Me.toolbarPanel.TabIndex = 8
        '
        'cboGradeFilter
        '
        Me.cboGradeFilter.EditValue = "전체학년 행사조회"
        Me.cboGradeFilter.Location = New System.Drawing.Point(12, 6)
        Me.cboGradeFilter.Name = "cboGradeFilter"
        Me.cboGradeFilter.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.cboGradeFilter.Properties.Appearance.Options.UseFont = True
        Me.cboGradeFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboGradeFilter.Properties.Items.AddRange(New Object() {"전체학년 행사조회", "1학년 행사조회", "2학년 행사조회", "3학년 행사조회", "4학년 행사조회", "5학년 행사조회", "6학년 행사조회"})
        Me.cboGradeFilter.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboGradeFilter.Size = New System.Drawing.Size(230, 32)
        Me.cboGradeFilter.TabIndex = 0
        '
        'cboDeptFilter
        '
        Me.cboDeptFilter.EditValue = "전체부서 보기"
        Me.cboDeptFilter.Location = New System.Drawing.Point(250, 6)
        Me.cboDeptFilter.Name = "cboDeptFilter"
        Me.cboDeptFilter.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.cboDeptFilter.Properties.Appearance.Options.UseFont = True
        Me.cboDeptFilter.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboDeptFilter.Properties.Items.AddRange(New Object() {"전체부서 보기", "교무부", "연구부", "생활지도부", "체육부", "방과후부", "과학부", "정보부"})
        Me.cboDeptFilter.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboDeptFilter.Size = New System.Drawing.Size(170, 32)
        Me.cboDeptFilter.TabIndex = 1
        '
        'btnAddRow
        '
        Me.btnAddRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnAddRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAddRow.FlatAppearance.BorderSize = 0
        Me.btnAddRow.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnAddRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddRow.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAddRow.ForeColor = System.Drawing.Color.White
        Me.btnAddRow.Location = New System.Drawing.Point(12, 5)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(90, 34)
        Me.btnAddRow.TabIndex = 2
        Me.btnAddRow.Text = "+ 행 추가"
        Me.btnAddRow.UseVisualStyleBackColor = False
        '
        'btnDelRow
        '
        Me.btnDelRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnDelRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelRow.FlatAppearance.BorderSize = 0
        Me.btnDelRow.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnDelRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelRow.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnDelRow.ForeColor = System.Drawing.Color.White
        Me.btnDelRow.Location = New System.Drawing.Point(108, 5)
        Me.btnDelRow.Name = "btnDelRow"
        Me.btnDelRow.Size = New System.Drawing.Size(90, 34)
        Me.btnDelRow.TabIndex = 3
        Me.btnDelRow.Text = "- 행 삭제"
        Me.btnDelRow.UseVisualStyleBackColor = False
        '
        'btnRestore
        '
        Me.btnRestore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnRestore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRestore.FlatAppearance.BorderSize = 0
        Me.btnRestore.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(70, Byte), Integer))
        Me.btnRestore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRestore.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
        Me.btnRestore.ForeColor = System.Drawing.Color.White
        Me.btnRestore.Location = New System.Drawing.Point(1544, 5)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(90, 34)
        Me.btnRestore.TabIndex = 4
        Me.btnRestore.Text = "백업열기"
        Me.btnRestore.UseVisualStyleBackColor = False
        '
        'lblRestoreCount
        '
        Me.lblRestoreCount.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblRestoreCount.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblRestoreCount.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblRestoreCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblRestoreCount.Location = New System.Drawing.Point(268, 5)
        Me.lblRestoreCount.Name = "lblRestoreCount"
        Me.lblRestoreCount.Size = New System.Drawing.Size(170, 34)
        Me.lblRestoreCount.TabIndex = 5
        Me.lblRestoreCount.Text = "자료복원0"
        Me.lblRestoreCount.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnUndo
        '
        Me.btnUndo.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnUndo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUndo.FlatAppearance.BorderSize = 0
        Me.btnUndo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnUndo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUndo.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnUndo.ForeColor = System.Drawing.Color.White
        Me.btnUndo.Location = New System.Drawing.Point(220, 5)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(42, 34)
        Me.btnUndo.TabIndex = 17
        Me.btnUndo.Text = "◀"
        Me.btnUndo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUndo.UseVisualStyleBackColor = False
        '
        'btnRedo
        '
        Me.btnRedo.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.btnRedo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRedo.FlatAppearance.BorderSize = 0
        Me.btnRedo.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnRedo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRedo.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnRedo.ForeColor = System.Drawing.Color.White
        Me.btnRedo.Location = New System.Drawing.Point(444, 5)
        Me.btnRedo.Name = "btnRedo"
        Me.btnRedo.Size = New System.Drawing.Size(42, 34)
        Me.btnRedo.TabIndex = 18
        Me.btnRedo.Text = "▶"
        Me.btnRedo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRedo.UseVisualStyleBackColor = False
        '
        'btnFontDown
        '
        Me.btnFontDown.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.btnFontDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFontDown.FlatAppearance.BorderSize = 0
        Me.btnFontDown.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnFontDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFontDown.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFontDown.ForeColor = System.Drawing.Color.White
        Me.btnFontDown.Location = New System.Drawing.Point(510, 5)
        Me.btnFontDown.Name = "btnFontDown"
        Me.btnFontDown.Size = New System.Drawing.Size(48, 34)
        Me.btnFontDown.TabIndex = 19
        Me.btnFontDown.Text = "가-"
        Me.btnFontDown.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFontDown.UseVisualStyleBackColor = False
        '
        'btnFontUp
        '
        Me.btnFontUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(73, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.btnFontUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFontUp.FlatAppearance.BorderSize = 0
        Me.btnFontUp.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnFontUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFontUp.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFontUp.ForeColor = System.Drawing.Color.White
        Me.btnFontUp.Location = New System.Drawing.Point(562, 5)
        Me.btnFontUp.Name = "btnFontUp"
        Me.btnFontUp.Size = New System.Drawing.Size(48, 34)
        Me.btnFontUp.TabIndex = 20
        Me.btnFontUp.Text = "가+"
        Me.btnFontUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFontUp.UseVisualStyleBackColor = False
        '
        'btnRefOther
        '
        Me.btnRefOther.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRefOther.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefOther.FlatAppearance.BorderSize = 0
        Me.btnRefOther.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefOther.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRefOther.ForeColor = System.Drawing.Color.White
        Me.btnRefOther.Location = New System.Drawing.Point(624, 5)
        Me.btnRefOther.Name = "btnRefOther"
        Me.btnRefOther.Size = New System.Drawing.Size(150, 34)
        Me.btnRefOther.TabIndex = 21
        Me.btnRefOther.Text = "다른학교 참고"
        Me.btnRefOther.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefOther.UseVisualStyleBackColor = False
        '
        'btnLastYear
        '
        Me.btnLastYear.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnLastYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLastYear.FlatAppearance.BorderSize = 0
        Me.btnLastYear.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnLastYear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLastYear.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnLastYear.ForeColor = System.Drawing.Color.White
        Me.btnLastYear.Location = New System.Drawing.Point(610, 14)
        Me.btnLastYear.Name = "btnLastYear"
        Me.btnLastYear.Size = New System.Drawing.Size(125, 34)
        Me.btnLastYear.TabIndex = 15
        Me.btnLastYear.Text = "작년자료"
        Me.btnLastYear.UseVisualStyleBackColor = False
        '
        'btnApplyGrade
        '
        Me.btnApplyGrade.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnApplyGrade.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnApplyGrade.FlatAppearance.BorderSize = 0
        Me.btnApplyGrade.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(30, CType(CType(110, Byte), Integer), CType(CType(175, Byte), Integer))
        Me.btnApplyGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApplyGrade.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnApplyGrade.ForeColor = System.Drawing.Color.White
        Me.btnApplyGrade.Location = New System.Drawing.Point(740, 14)
        Me.btnApplyGrade.Name = "btnApplyGrade"
        Me.btnApplyGrade.Size = New System.Drawing.Size(170, 34)
        Me.btnApplyGrade.TabIndex = 16
        Me.btnApplyGrade.Text = "학년 적용"
        Me.btnApplyGrade.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(170, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(1644, 5)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(100, 34)
        Me.btnSave.TabIndex = 9
        Me.btnSave.Text = "저장"
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnShareLive
        '
        Me.btnShareLive.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShareLive.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnShareLive.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShareLive.FlatAppearance.BorderSize = 0
        Me.btnShareLive.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.btnShareLive.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShareLive.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnShareLive.ForeColor = System.Drawing.Color.White
        Me.btnShareLive.Location = New System.Drawing.Point(1294, 5)
        Me.btnShareLive.Name = "btnShareLive"
        Me.btnShareLive.Size = New System.Drawing.Size(240, 34)
        Me.btnShareLive.TabIndex = 10
        Me.btnShareLive.Text = "학교 전체 실시간 반영"
        Me.btnShareLive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShareLive.UseVisualStyleBackColor = False
        '
        'infoLabel
        '
        Me.infoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.infoLabel.BackColor = System.Drawing.Color.FromArgb(50, 50, CType(CType(55, Byte), Integer))
        Me.infoLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.infoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.infoLabel.Location = New System.Drawing.Point(1600, 4)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Padding = New System.Windows.Forms.Padding(0, 0, 16, 0)
        Me.infoLabel.Size = New System.Drawing.Size(240, 24)
        Me.infoLabel.TabIndex = 8
        Me.infoLabel.Text = "0건 · 2026"
        Me.infoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(50, 50, CType(CType(55, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblGrip)
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Controls.Add(Me.infoLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1071)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1856, 32)
        Me.footerPanel.TabIndex = 3
        '
        'lblGrip
        '
        Me.lblGrip.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGrip.BackColor = System.Drawing.Color.Transparent
        Me.lblGrip.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.lblGrip.Font = New System.Drawing.Font("Marlett", 12.0!)
        Me.lblGrip.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblGrip.Location = New System.Drawing.Point(1834, 22)
        Me.lblGrip.Name = "lblGrip"
        Me.lblGrip.Size = New System.Drawing.Size(22, 22)
        Me.lblGrip.TabIndex = 1
        Me.lblGrip.Text = "o"
        Me.lblGrip.TextAlign = System.Drawing.ContentAlignment.BottomRight
        '
        'footerLabel
        '
        Me.footerLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170, Byte), Integer), CType(CType(175, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1856, 32)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  학교전체행사 편집"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SpreadGrid
        '
        Me.SpreadGrid.AccessibleDescription = ""
        Me.SpreadGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SpreadGrid.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.SpreadGrid.HorizontalScrollBar.Name = ""
        Me.SpreadGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.SpreadGrid.Location = New System.Drawing.Point(0, 179)
        Me.SpreadGrid.MessageBoxCaption = "Spread"
        Me.SpreadGrid.Name = "fp1"
        Me.SpreadGrid.Size = New System.Drawing.Size(1856, 892)
        Me.SpreadGrid.TabIndex = 2
        Me.SpreadGrid.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.SpreadGrid.VerticalScrollBar.Name = ""
        Me.SpreadGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fpHelper
        '
        Me.fpHelper.AccessibleDescription = ""
        Me.fpHelper.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.fpHelper.HorizontalScrollBar.Name = ""
        Me.fpHelper.Location = New System.Drawing.Point(0, 0)
        Me.fpHelper.MessageBoxCaption = "Spread"
        Me.fpHelper.Name = "fpHelper"
        Me.fpHelper.Size = New System.Drawing.Size(0, 0)
        Me.fpHelper.TabIndex = 99
        Me.fpHelper.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
        Me.fpHelper.VerticalScrollBar.Name = ""
        Me.fpHelper.Visible = False
        '
        'inputFormPanel
        '
        Me.inputFormPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.inputFormPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.inputFormPanel.Controls.Add(Me.lblInputDate)
        Me.inputFormPanel.Controls.Add(Me.dpInputDate)
        Me.inputFormPanel.Controls.Add(Me.lblInputDayCap)
        Me.inputFormPanel.Controls.Add(Me.lblInputDayVal)
        Me.inputFormPanel.Controls.Add(Me.lblInputEvent)
        Me.inputFormPanel.Controls.Add(Me.txtInputEvent)
        Me.inputFormPanel.Controls.Add(Me.lblInputGrade)
        Me.inputFormPanel.Controls.Add(Me.cboInputGrade)
        Me.inputFormPanel.Controls.Add(Me.lblInputStart)
        Me.inputFormPanel.Controls.Add(Me.cboInputStart)
        Me.inputFormPanel.Controls.Add(Me.lblInputEnd)
        Me.inputFormPanel.Controls.Add(Me.cboInputEnd)
        Me.inputFormPanel.Controls.Add(Me.lblInputSubject)
        Me.inputFormPanel.Controls.Add(Me.cboInputSubject)
        Me.inputFormPanel.Controls.Add(Me.lblInputArea)
        Me.inputFormPanel.Controls.Add(Me.cboInputArea)
        Me.inputFormPanel.Controls.Add(Me.lblInputTopic)
        Me.inputFormPanel.Controls.Add(Me.txtInputTopic)
        Me.inputFormPanel.Controls.Add(Me.lblInputRel1)
        Me.inputFormPanel.Controls.Add(Me.cboInputRel1)
        Me.inputFormPanel.Controls.Add(Me.lblInputRel2)
        Me.inputFormPanel.Controls.Add(Me.cboInputRel2)
        Me.inputFormPanel.Controls.Add(Me.lblInputRel3)
        Me.inputFormPanel.Controls.Add(Me.cboInputRel3)
        Me.inputFormPanel.Controls.Add(Me.lblInputDept)
        Me.inputFormPanel.Controls.Add(Me.cboInputDept)
        Me.inputFormPanel.Controls.Add(Me.lblInputNote)
        Me.inputFormPanel.Controls.Add(Me.txtInputNote)
        Me.inputFormPanel.Controls.Add(Me.btnToggleDetail)
        Me.inputFormPanel.Controls.Add(Me.btnInputClear)
        Me.inputFormPanel.Controls.Add(Me.btnInputAdd)
        Me.inputFormPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.inputFormPanel.Location = New System.Drawing.Point(0, 135)
        Me.inputFormPanel.Name = "inputFormPanel"
        Me.inputFormPanel.Size = New System.Drawing.Size(1856, 116)
        Me.inputFormPanel.TabIndex = 5
        Me.inputFormPanel.Visible = False
        '
        'lblInputDate
        '
        Me.lblInputDate.AutoSize = True
        Me.lblInputDate.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputDate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputDate.Location = New System.Drawing.Point(16, 2)
        Me.lblInputDate.Name = "lblInputDate"
        Me.lblInputDate.Size = New System.Drawing.Size(40, 20)
        Me.lblInputDate.Text = "날짜"
        '
        'dpInputDate
        '
        Me.dpInputDate.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.dpInputDate.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.dpInputDate.CustomFormat = "yyyy.MM.dd"
        Me.dpInputDate.Location = New System.Drawing.Point(14, 24)
        Me.dpInputDate.Name = "dpInputDate"
        Me.dpInputDate.Size = New System.Drawing.Size(165, 31)
        '
        'lblInputDayCap
        '
        Me.lblInputDayCap.AutoSize = True
        Me.lblInputDayCap.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputDayCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputDayCap.Location = New System.Drawing.Point(192, 2)
        Me.lblInputDayCap.Name = "lblInputDayCap"
        Me.lblInputDayCap.Size = New System.Drawing.Size(40, 20)
        Me.lblInputDayCap.Text = "요일"
        '
        'lblInputDayVal
        '
        Me.lblInputDayVal.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.lblInputDayVal.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblInputDayVal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblInputDayVal.Location = New System.Drawing.Point(190, 26)
        Me.lblInputDayVal.Name = "lblInputDayVal"
        Me.lblInputDayVal.Size = New System.Drawing.Size(60, 28)
        Me.lblInputDayVal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblInputEvent
        '
        Me.lblInputEvent.AutoSize = True
        Me.lblInputEvent.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputEvent.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputEvent.Location = New System.Drawing.Point(262, 2)
        Me.lblInputEvent.Name = "lblInputEvent"
        Me.lblInputEvent.Text = "행사명"
        '
        'txtInputEvent
        '
        Me.txtInputEvent.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtInputEvent.Location = New System.Drawing.Point(260, 24)
        Me.txtInputEvent.Name = "txtInputEvent"
        Me.txtInputEvent.Size = New System.Drawing.Size(220, 31)
        '
        'lblInputGrade
        '
        Me.lblInputGrade.AutoSize = True
        Me.lblInputGrade.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputGrade.Location = New System.Drawing.Point(492, 2)
        Me.lblInputGrade.Name = "lblInputGrade"
        Me.lblInputGrade.Text = "적용학년"
        '
        'cboInputGrade
        '
        Me.cboInputGrade.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputGrade.FormattingEnabled = True
        Me.cboInputGrade.Items.AddRange(New Object() {"전학년", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "1,2학년", "3,4학년", "5,6학년", "2,3,4,5,6학년", "3,4,5,6학년", "4,5,6학년"})
        Me.cboInputGrade.Location = New System.Drawing.Point(490, 24)
        Me.cboInputGrade.Name = "cboInputGrade"
        Me.cboInputGrade.Size = New System.Drawing.Size(130, 29)
        '
        'lblInputStart
        '
        Me.lblInputStart.AutoSize = True
        Me.lblInputStart.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputStart.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputStart.Location = New System.Drawing.Point(632, 2)
        Me.lblInputStart.Name = "lblInputStart"
        Me.lblInputStart.Text = "시작"
        '
        'cboInputStart
        '
        Me.cboInputStart.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputStart.FormattingEnabled = True
        Me.cboInputStart.Items.AddRange(New Object() {"1교시", "2교시", "3교시", "4교시", "5교시", "6교시", "7교시", "8교시"})
        Me.cboInputStart.Location = New System.Drawing.Point(630, 24)
        Me.cboInputStart.Name = "cboInputStart"
        Me.cboInputStart.Size = New System.Drawing.Size(105, 29)
        '
        'lblInputEnd
        '
        Me.lblInputEnd.AutoSize = True
        Me.lblInputEnd.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputEnd.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputEnd.Location = New System.Drawing.Point(747, 2)
        Me.lblInputEnd.Name = "lblInputEnd"
        Me.lblInputEnd.Text = "종료"
        '
        'cboInputEnd
        '
        Me.cboInputEnd.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputEnd.FormattingEnabled = True
        Me.cboInputEnd.Items.AddRange(New Object() {"1교시", "2교시", "3교시", "4교시", "5교시", "6교시", "7교시", "8교시"})
        Me.cboInputEnd.Location = New System.Drawing.Point(745, 24)
        Me.cboInputEnd.Name = "cboInputEnd"
        Me.cboInputEnd.Size = New System.Drawing.Size(105, 29)
        '
        'lblInputSubject
        '
        Me.lblInputSubject.AutoSize = True
        Me.lblInputSubject.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputSubject.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputSubject.Location = New System.Drawing.Point(862, 2)
        Me.lblInputSubject.Name = "lblInputSubject"
        Me.lblInputSubject.Text = "적용과목"
        '
        'cboInputSubject
        '
        Me.cboInputSubject.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputSubject.FormattingEnabled = True
        Me.cboInputSubject.Items.AddRange(New Object() {"", "창체(종합)", "자율", "동아리", "진로", "기타", "국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "통합", "행사일", "학자"})
        Me.cboInputSubject.Location = New System.Drawing.Point(860, 24)
        Me.cboInputSubject.Name = "cboInputSubject"
        Me.cboInputSubject.Size = New System.Drawing.Size(130, 29)
        '
        'lblInputArea
        '
        Me.lblInputArea.AutoSize = True
        Me.lblInputArea.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputArea.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputArea.Location = New System.Drawing.Point(1002, 2)
        Me.lblInputArea.Name = "lblInputArea"
        Me.lblInputArea.Text = "영역(과목)"
        '
        'cboInputArea
        '
        Me.cboInputArea.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputArea.FormattingEnabled = True
        Me.cboInputArea.Items.AddRange(New Object() {"", "자율자치활동", "동아리활동", "진로활동"})
        Me.cboInputArea.Location = New System.Drawing.Point(1000, 24)
        Me.cboInputArea.Name = "cboInputArea"
        Me.cboInputArea.Size = New System.Drawing.Size(130, 29)
        '
        'lblInputTopic
        '
        Me.lblInputTopic.AutoSize = True
        Me.lblInputTopic.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputTopic.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputTopic.Location = New System.Drawing.Point(16, 58)
        Me.lblInputTopic.Name = "lblInputTopic"
        Me.lblInputTopic.Text = "학습주제"
        '
        'txtInputTopic
        '
        Me.txtInputTopic.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtInputTopic.Location = New System.Drawing.Point(14, 80)
        Me.txtInputTopic.Name = "txtInputTopic"
        Me.txtInputTopic.Size = New System.Drawing.Size(280, 31)
        '
        'lblInputRel1
        '
        Me.lblInputRel1.AutoSize = True
        Me.lblInputRel1.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputRel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputRel1.Location = New System.Drawing.Point(306, 58)
        Me.lblInputRel1.Name = "lblInputRel1"
        Me.lblInputRel1.Text = "관련영역1"
        '
        'cboInputRel1
        '
        Me.cboInputRel1.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputRel1.FormattingEnabled = True
        Me.cboInputRel1.Location = New System.Drawing.Point(304, 80)
        Me.cboInputRel1.Name = "cboInputRel1"
        Me.cboInputRel1.Size = New System.Drawing.Size(165, 29)
        '
        'lblInputRel2
        '
        Me.lblInputRel2.AutoSize = True
        Me.lblInputRel2.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputRel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputRel2.Location = New System.Drawing.Point(481, 58)
        Me.lblInputRel2.Name = "lblInputRel2"
        Me.lblInputRel2.Text = "관련영역2"
        '
        'cboInputRel2
        '
        Me.cboInputRel2.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputRel2.FormattingEnabled = True
        Me.cboInputRel2.Location = New System.Drawing.Point(479, 80)
        Me.cboInputRel2.Name = "cboInputRel2"
        Me.cboInputRel2.Size = New System.Drawing.Size(165, 29)
        '
        'lblInputRel3
        '
        Me.lblInputRel3.AutoSize = True
        Me.lblInputRel3.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputRel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputRel3.Location = New System.Drawing.Point(656, 58)
        Me.lblInputRel3.Name = "lblInputRel3"
        Me.lblInputRel3.Text = "관련영역3"
        '
        'cboInputRel3
        '
        Me.cboInputRel3.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputRel3.FormattingEnabled = True
        Me.cboInputRel3.Location = New System.Drawing.Point(654, 80)
        Me.cboInputRel3.Name = "cboInputRel3"
        Me.cboInputRel3.Size = New System.Drawing.Size(165, 29)
        '
        'lblInputDept
        '
        Me.lblInputDept.AutoSize = True
        Me.lblInputDept.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputDept.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputDept.Location = New System.Drawing.Point(831, 58)
        Me.lblInputDept.Name = "lblInputDept"
        Me.lblInputDept.Text = "부서"
        '
        'cboInputDept
        '
        Me.cboInputDept.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.cboInputDept.FormattingEnabled = True
        Me.cboInputDept.Location = New System.Drawing.Point(829, 80)
        Me.cboInputDept.Name = "cboInputDept"
        Me.cboInputDept.Size = New System.Drawing.Size(160, 29)
        '
        'lblInputNote
        '
        Me.lblInputNote.AutoSize = True
        Me.lblInputNote.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblInputNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblInputNote.Location = New System.Drawing.Point(1001, 58)
        Me.lblInputNote.Name = "lblInputNote"
        Me.lblInputNote.Text = "비고"
        '
        'txtInputNote
        '
        Me.txtInputNote.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.txtInputNote.Location = New System.Drawing.Point(999, 80)
        Me.txtInputNote.Name = "txtInputNote"
        Me.txtInputNote.Size = New System.Drawing.Size(260, 31)
        '
        'btnToggleDetail
        '
        Me.btnToggleDetail.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnToggleDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer))
        Me.btnToggleDetail.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToggleDetail.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.btnToggleDetail.FlatAppearance.BorderSize = 1
        Me.btnToggleDetail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggleDetail.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnToggleDetail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.btnToggleDetail.Location = New System.Drawing.Point(1710, 12)
        Me.btnToggleDetail.Name = "btnToggleDetail"
        Me.btnToggleDetail.Size = New System.Drawing.Size(130, 38)
        Me.btnToggleDetail.Text = "▼ 상세 입력"
        Me.btnToggleDetail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnInputClear
        '
        Me.btnInputClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInputClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.btnInputClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInputClear.FlatAppearance.BorderSize = 0
        Me.btnInputClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInputClear.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnInputClear.ForeColor = System.Drawing.Color.White
        Me.btnInputClear.Location = New System.Drawing.Point(1600, 12)
        Me.btnInputClear.Name = "btnInputClear"
        Me.btnInputClear.Size = New System.Drawing.Size(100, 38)
        Me.btnInputClear.Text = "초기화"
        Me.btnInputClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnInputAdd
        '
        Me.btnInputAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnInputAdd.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnInputAdd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInputAdd.FlatAppearance.BorderSize = 0
        Me.btnInputAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInputAdd.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnInputAdd.ForeColor = System.Drawing.Color.White
        Me.btnInputAdd.Location = New System.Drawing.Point(1480, 12)
        Me.btnInputAdd.Name = "btnInputAdd"
        Me.btnInputAdd.Size = New System.Drawing.Size(110, 38)
        Me.btnInputAdd.Text = "입력 추가"
        Me.btnInputAdd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'HangsaAllForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1856, 1115)
        Me.Controls.Add(Me.SpreadGrid)
        Me.Controls.Add(Me.inputFormPanel)
        Me.Controls.Add(Me.toolPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.fpHelper)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(1000, 600)
        Me.Name = "HangsaAllForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 학교전체행사"
        Me.headerPanel.ResumeLayout(False)
        Me.toolPanel.ResumeLayout(False)
        Me.toolbarPanel.ResumeLayout(False)
        CType(Me.cboGradeFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboDeptFilter.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        CType(Me.SpreadGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
        Me.inputFormPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
