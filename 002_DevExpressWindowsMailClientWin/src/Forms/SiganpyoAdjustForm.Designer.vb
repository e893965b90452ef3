Namespace Forms
Partial Class SiganpyoAdjustForm
    Inherits EduXtraForm

    ' 참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    ' Windows Form 디자이너를 사용하여 수정하십시오.  
    ' 코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim ScrollBarRenderer11 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer
    Dim NamedStyle35 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Color1319639105076716024836")
    Dim NamedStyle36 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Font1649639105076716024836")
    Dim NamedStyle1 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style1")
    Dim NamedStyle2 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style2")
    Dim NamedStyle3 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style3")
    Dim NamedStyle4 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style4")
    Dim NamedStyle5 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style5")
    Dim NamedStyle6 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style6")
    Dim NamedStyle7 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style7")
    Dim NamedStyle8 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style8")
    Dim NamedStyle9 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style9")
    Dim NamedStyle10 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style10")
    Dim NamedStyle11 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style11")
    Dim NamedStyle12 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style12")
    Dim NamedStyle13 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style13")
    Dim NamedStyle14 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style14")
    Dim NamedStyle15 As FarPoint.Win.Spread.NamedStyle = New FarPoint.Win.Spread.NamedStyle("Style15")
    Dim TipAppearance1 As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
    Dim ScrollBarRenderer6 As FarPoint.Win.Spread.FlatScrollBarRenderer = New FarPoint.Win.Spread.FlatScrollBarRenderer
    Dim inputmap1 As FarPoint.Win.Spread.InputMap
    Dim inputmap2 As FarPoint.Win.Spread.InputMap
    Dim inputmap3 As FarPoint.Win.Spread.InputMap
    Dim inputmap4 As FarPoint.Win.Spread.InputMap
    Dim inputmap5 As FarPoint.Win.Spread.InputMap
    Dim inputmap6 As FarPoint.Win.Spread.InputMap
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SiganpyoAdjustForm))
    Me.headerPanel = New System.Windows.Forms.Panel()
    Me.btnDownload = New System.Windows.Forms.Button()
    Me.btnHwp1 = New System.Windows.Forms.Button()
    Me.lblOldData = New System.Windows.Forms.Label()
    Me.lblHwpNumbers = New System.Windows.Forms.Label()
    Me.headerLabel = New System.Windows.Forms.Label()
    Me.instructionLabel = New System.Windows.Forms.Label()
    Me.gradeButtonPanel = New System.Windows.Forms.FlowLayoutPanel()
    Me.lblGrade = New System.Windows.Forms.Label()
    Me.btnGrade전 = New System.Windows.Forms.Button()
    Me.btnGrade1 = New System.Windows.Forms.Button()
    Me.btnGrade2 = New System.Windows.Forms.Button()
    Me.btnGrade3 = New System.Windows.Forms.Button()
    Me.btnGrade4 = New System.Windows.Forms.Button()
    Me.btnGrade5 = New System.Windows.Forms.Button()
    Me.btnGrade6 = New System.Windows.Forms.Button()
    Me.btnSave = New System.Windows.Forms.Button()
    Me.btnHistory = New System.Windows.Forms.Button()
    Me.tabPanel = New System.Windows.Forms.Panel()
    Me.btnTabAnnual = New System.Windows.Forms.Button()
    Me.btnTabSemester = New System.Windows.Forms.Button()
    Me.cboGradeTop = New System.Windows.Forms.ComboBox()
    Me.btnBasicSetting = New System.Windows.Forms.Button()
    Me.btnLoadDefault = New DevExpress.XtraEditors.SimpleButton()
    Me.btnOtherSchool = New DevExpress.XtraEditors.SimpleButton()
    Me.btnLastYear = New System.Windows.Forms.Button()
    Me.btnGradeShare = New System.Windows.Forms.Button()
    Me.btnAutoDraft = New DevExpress.XtraEditors.SimpleButton()
    Me.toolbarPanel = New System.Windows.Forms.Panel()
    Me.btnClose = New System.Windows.Forms.Button()
    Me.configPanel = New System.Windows.Forms.Panel()
    Me.cboRatio = New System.Windows.Forms.ComboBox()
    Me.ratioLabel = New System.Windows.Forms.Label()
    Me.btnPreset1618 = New DevExpress.XtraEditors.SimpleButton()
    Me.btnPreset1717 = New DevExpress.XtraEditors.SimpleButton()
    Me.btnPreset1816 = New DevExpress.XtraEditors.SimpleButton()
    Me.btnRatio = New DevExpress.XtraEditors.SimpleButton()
    Me.btnMore = New DevExpress.XtraEditors.SimpleButton()
    Me.configInfoLabel = New System.Windows.Forms.Label()
    Me.footerPanel = New System.Windows.Forms.Panel()
    Me.footerInfoLabel = New System.Windows.Forms.Label()
    Me.fpSpread12 = New FarPoint.Win.Spread.FpSpread()
    Me.fpSpread12_Sheet1 = New FarPoint.Win.Spread.SheetView()
    Me.fpSpread36 = New FarPoint.Win.Spread.FpSpread()
    Me.fpSpreadAll = New FarPoint.Win.Spread.FpSpread()
    Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
    inputmap1 = New FarPoint.Win.Spread.InputMap()
    inputmap2 = New FarPoint.Win.Spread.InputMap()
    inputmap3 = New FarPoint.Win.Spread.InputMap()
    inputmap4 = New FarPoint.Win.Spread.InputMap()
    inputmap5 = New FarPoint.Win.Spread.InputMap()
    inputmap6 = New FarPoint.Win.Spread.InputMap()
    Me.headerPanel.SuspendLayout()
    Me.gradeButtonPanel.SuspendLayout()
    Me.tabPanel.SuspendLayout()
    Me.toolbarPanel.SuspendLayout()
    Me.footerPanel.SuspendLayout()
    CType(Me.fpSpread12, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.fpSpread12_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.fpSpread36, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.fpSpreadAll, System.ComponentModel.ISupportInitialize).BeginInit()
    CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
    Me.SuspendLayout()
    '
    'headerPanel
    '
    Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.headerPanel.Controls.Add(Me.btnDownload)
    Me.headerPanel.Controls.Add(Me.btnHwp1)
    Me.headerPanel.Controls.Add(Me.lblOldData)
    Me.headerPanel.Controls.Add(Me.lblHwpNumbers)
    Me.headerPanel.Controls.Add(Me.headerLabel)
    Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.headerPanel.Location = New System.Drawing.Point(0, 0)
    Me.headerPanel.Name = "headerPanel"
    Me.headerPanel.Size = New System.Drawing.Size(1344, 62)
    Me.headerPanel.TabIndex = 0
    '
    'btnDownload
    '
    Me.btnDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnDownload.Location = New System.Drawing.Point(1286, 8)
    Me.btnDownload.Name = "btnDownload"
    Me.btnDownload.Size = New System.Drawing.Size(46, 46)
    Me.btnDownload.TabIndex = 8
    Me.btnDownload.Tag = "download"
    Me.btnDownload.Text = "다운"
    '
    'btnHwp1
    '
    Me.btnHwp1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnHwp1.Location = New System.Drawing.Point(1228, 8)
    Me.btnHwp1.Name = "btnHwp1"
    Me.btnHwp1.Size = New System.Drawing.Size(46, 46)
    Me.btnHwp1.TabIndex = 3
    Me.btnHwp1.Tag = "hwp"
    Me.btnHwp1.Text = "출력"
    '
    'lblOldData
    '
    Me.lblOldData.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblOldData.AutoSize = True
    Me.lblOldData.BackColor = System.Drawing.Color.Transparent
    Me.lblOldData.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
    Me.lblOldData.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.lblOldData.Location = New System.Drawing.Point(907, 0)
    Me.lblOldData.Name = "lblOldData"
    Me.lblOldData.Size = New System.Drawing.Size(0, 15)
    Me.lblOldData.TabIndex = 2
    Me.lblOldData.Visible = False
    '
    'lblHwpNumbers
    '
    Me.lblHwpNumbers.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.lblHwpNumbers.BackColor = System.Drawing.Color.Transparent
    Me.lblHwpNumbers.Font = New System.Drawing.Font("맑은 고딕", 8.0!)
    Me.lblHwpNumbers.ForeColor = System.Drawing.Color.FromArgb(CType(CType(215, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.lblHwpNumbers.Location = New System.Drawing.Point(924, 0)
    Me.lblHwpNumbers.Name = "lblHwpNumbers"
    Me.lblHwpNumbers.Size = New System.Drawing.Size(300, 0)
    Me.lblHwpNumbers.TabIndex = 1
    Me.lblHwpNumbers.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    Me.lblHwpNumbers.Visible = False
    '
    'headerLabel
    '
    Me.headerLabel.BackColor = System.Drawing.Color.Transparent
    Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
    Me.headerLabel.ForeColor = System.Drawing.Color.White
    Me.headerLabel.Location = New System.Drawing.Point(20, 0)
    Me.headerLabel.Name = "headerLabel"
    Me.headerLabel.Size = New System.Drawing.Size(333, 62)
    Me.headerLabel.TabIndex = 0
    Me.headerLabel.Text = "교육과정 시간 배당"
    Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'instructionLabel
    '
    Me.instructionLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
    Me.instructionLabel.Dock = System.Windows.Forms.DockStyle.Top
    Me.instructionLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.instructionLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(130, Byte), Integer))
    Me.instructionLabel.Location = New System.Drawing.Point(0, 62)
    Me.instructionLabel.Name = "instructionLabel"
    Me.instructionLabel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
    Me.instructionLabel.Size = New System.Drawing.Size(1344, 31)
    Me.instructionLabel.TabIndex = 1
    Me.instructionLabel.Text = "파란 칸 = 본교 증감  ·  감소 (-)  ·  증가 (+)      │      학자(학교자율시간) = 한 학기 단위 — 3·4학년 29시간, " & _
    "5·6학년 32시간 (연간 0·29·58 / 0·32·64) · 다른 값은 빨간 글자"
    Me.instructionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'gradeButtonPanel
    '
    Me.gradeButtonPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
    Me.gradeButtonPanel.Controls.Add(Me.lblGrade)
    Me.gradeButtonPanel.Controls.Add(Me.btnGrade전)
    Me.gradeButtonPanel.Controls.Add(Me.btnGrade1)
    Me.gradeButtonPanel.Controls.Add(Me.btnGrade2)
    Me.gradeButtonPanel.Controls.Add(Me.btnGrade3)
    Me.gradeButtonPanel.Controls.Add(Me.btnGrade4)
    Me.gradeButtonPanel.Controls.Add(Me.btnGrade5)
    Me.gradeButtonPanel.Controls.Add(Me.btnGrade6)
    Me.gradeButtonPanel.Dock = System.Windows.Forms.DockStyle.Left
    Me.gradeButtonPanel.Location = New System.Drawing.Point(0, 113)
    Me.gradeButtonPanel.Name = "gradeButtonPanel"
    Me.gradeButtonPanel.Size = New System.Drawing.Size(122, 838)
    Me.gradeButtonPanel.TabIndex = 2
    '
    'lblGrade
    '
    Me.lblGrade.AutoSize = True
    Me.lblGrade.BackColor = System.Drawing.Color.Transparent
    Me.lblGrade.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.lblGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(170, Byte), Integer))
    Me.lblGrade.Location = New System.Drawing.Point(5, 3)
    Me.lblGrade.Margin = New System.Windows.Forms.Padding(5, 3, 10, 0)
    Me.lblGrade.Name = "lblGrade"
    Me.lblGrade.Size = New System.Drawing.Size(59, 15)
    Me.lblGrade.TabIndex = 0
    Me.lblGrade.Text = "학년 선택"
    '
    'btnGrade전
    '
    Me.btnGrade전.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnGrade전.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnGrade전.FlatAppearance.BorderSize = 0
    Me.btnGrade전.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGrade전.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnGrade전.ForeColor = System.Drawing.Color.White
    Me.btnGrade전.Location = New System.Drawing.Point(3, 20)
    Me.btnGrade전.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.btnGrade전.Name = "btnGrade전"
    Me.btnGrade전.Size = New System.Drawing.Size(100, 46)
    Me.btnGrade전.TabIndex = 1
    Me.btnGrade전.Tag = "전"
    Me.btnGrade전.Text = "전학년"
    Me.btnGrade전.UseVisualStyleBackColor = False
    '
    'btnGrade1
    '
    Me.btnGrade1.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnGrade1.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnGrade1.FlatAppearance.BorderSize = 0
    Me.btnGrade1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGrade1.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnGrade1.ForeColor = System.Drawing.Color.White
    Me.btnGrade1.Location = New System.Drawing.Point(3, 68)
    Me.btnGrade1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.btnGrade1.Name = "btnGrade1"
    Me.btnGrade1.Size = New System.Drawing.Size(100, 46)
    Me.btnGrade1.TabIndex = 2
    Me.btnGrade1.Tag = "1"
    Me.btnGrade1.Text = "1학년"
    Me.btnGrade1.UseVisualStyleBackColor = False
    '
    'btnGrade2
    '
    Me.btnGrade2.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnGrade2.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnGrade2.FlatAppearance.BorderSize = 0
    Me.btnGrade2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGrade2.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnGrade2.ForeColor = System.Drawing.Color.White
    Me.btnGrade2.Location = New System.Drawing.Point(3, 116)
    Me.btnGrade2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.btnGrade2.Name = "btnGrade2"
    Me.btnGrade2.Size = New System.Drawing.Size(100, 46)
    Me.btnGrade2.TabIndex = 3
    Me.btnGrade2.Tag = "2"
    Me.btnGrade2.Text = "2학년"
    Me.btnGrade2.UseVisualStyleBackColor = False
    '
    'btnGrade3
    '
    Me.btnGrade3.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnGrade3.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnGrade3.FlatAppearance.BorderSize = 0
    Me.btnGrade3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGrade3.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnGrade3.ForeColor = System.Drawing.Color.White
    Me.btnGrade3.Location = New System.Drawing.Point(3, 164)
    Me.btnGrade3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.btnGrade3.Name = "btnGrade3"
    Me.btnGrade3.Size = New System.Drawing.Size(100, 46)
    Me.btnGrade3.TabIndex = 4
    Me.btnGrade3.Tag = "3"
    Me.btnGrade3.Text = "3학년"
    Me.btnGrade3.UseVisualStyleBackColor = False
    '
    'btnGrade4
    '
    Me.btnGrade4.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnGrade4.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnGrade4.FlatAppearance.BorderSize = 0
    Me.btnGrade4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGrade4.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnGrade4.ForeColor = System.Drawing.Color.White
    Me.btnGrade4.Location = New System.Drawing.Point(3, 212)
    Me.btnGrade4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.btnGrade4.Name = "btnGrade4"
    Me.btnGrade4.Size = New System.Drawing.Size(100, 46)
    Me.btnGrade4.TabIndex = 5
    Me.btnGrade4.Tag = "4"
    Me.btnGrade4.Text = "4학년"
    Me.btnGrade4.UseVisualStyleBackColor = False
    '
    'btnGrade5
    '
    Me.btnGrade5.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnGrade5.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnGrade5.FlatAppearance.BorderSize = 0
    Me.btnGrade5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGrade5.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnGrade5.ForeColor = System.Drawing.Color.White
    Me.btnGrade5.Location = New System.Drawing.Point(3, 260)
    Me.btnGrade5.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.btnGrade5.Name = "btnGrade5"
    Me.btnGrade5.Size = New System.Drawing.Size(100, 46)
    Me.btnGrade5.TabIndex = 6
    Me.btnGrade5.Tag = "5"
    Me.btnGrade5.Text = "5학년"
    Me.btnGrade5.UseVisualStyleBackColor = False
    '
    'btnGrade6
    '
    Me.btnGrade6.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnGrade6.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnGrade6.FlatAppearance.BorderSize = 0
    Me.btnGrade6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnGrade6.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnGrade6.ForeColor = System.Drawing.Color.White
    Me.btnGrade6.Location = New System.Drawing.Point(3, 308)
    Me.btnGrade6.Margin = New System.Windows.Forms.Padding(3, 2, 3, 0)
    Me.btnGrade6.Name = "btnGrade6"
    Me.btnGrade6.Size = New System.Drawing.Size(100, 46)
    Me.btnGrade6.TabIndex = 7
    Me.btnGrade6.Tag = "6"
    Me.btnGrade6.Text = "6학년"
    Me.btnGrade6.UseVisualStyleBackColor = False
    '
    'btnSave
    '
    Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(174, Byte), Integer), CType(CType(96, Byte), Integer))
    Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnSave.FlatAppearance.BorderSize = 0
    Me.btnSave.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(83, Byte), Integer))
    Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnSave.ForeColor = System.Drawing.Color.White
    Me.btnSave.Location = New System.Drawing.Point(1174, 5)
    Me.btnSave.Name = "btnSave"
    Me.btnSave.Size = New System.Drawing.Size(94, 34)
    Me.btnSave.TabIndex = 1
    Me.btnSave.Text = "저장"
    Me.btnSave.UseVisualStyleBackColor = False
    '
    'btnHistory
    '
    Me.btnHistory.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
    Me.btnHistory.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnHistory.FlatAppearance.BorderSize = 0
    Me.btnHistory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnHistory.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnHistory.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(90, Byte), Integer))
    Me.btnHistory.Location = New System.Drawing.Point(1072, 5)
    Me.btnHistory.Name = "btnHistory"
    Me.btnHistory.Size = New System.Drawing.Size(94, 34)
    Me.btnHistory.TabIndex = 0
    Me.btnHistory.Text = "저장 이력"
    Me.btnHistory.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnHistory.UseVisualStyleBackColor = False
    '
    'tabPanel
    '
    Me.tabPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.tabPanel.Controls.Add(Me.cboRatio)
    Me.tabPanel.Controls.Add(Me.btnTabAnnual)
    Me.tabPanel.Controls.Add(Me.ratioLabel)
    Me.tabPanel.Controls.Add(Me.btnTabSemester)
    Me.tabPanel.Controls.Add(Me.cboGradeTop)
    Me.tabPanel.Controls.Add(Me.btnAutoDraft)
    Me.tabPanel.Controls.Add(Me.btnMore)
    Me.tabPanel.Controls.Add(Me.btnLastYear)
    Me.tabPanel.Controls.Add(Me.btnGradeShare)
    Me.tabPanel.Controls.Add(Me.btnLoadDefault)
    Me.tabPanel.Controls.Add(Me.btnOtherSchool)
    Me.tabPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.tabPanel.Location = New System.Drawing.Point(122, 113)
    Me.tabPanel.Name = "tabPanel"
    Me.tabPanel.Padding = New System.Windows.Forms.Padding(16, 8, 0, 0)
    Me.tabPanel.Size = New System.Drawing.Size(1222, 50)
    Me.tabPanel.TabIndex = 9
    '
    'btnTabAnnual
    '
    Me.btnTabAnnual.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnTabAnnual.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnTabAnnual.FlatAppearance.BorderSize = 0
    Me.btnTabAnnual.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnTabAnnual.Font = New System.Drawing.Font("맑은 고딕", 11.5!, System.Drawing.FontStyle.Bold)
    Me.btnTabAnnual.ForeColor = System.Drawing.Color.White
    Me.btnTabAnnual.Location = New System.Drawing.Point(16, 11)
    Me.btnTabAnnual.Name = "btnTabAnnual"
    Me.btnTabAnnual.Size = New System.Drawing.Size(196, 37)
    Me.btnTabAnnual.TabIndex = 0
    Me.btnTabAnnual.Tag = "annual"
    Me.btnTabAnnual.Text = "📅 연간 시수"
    Me.btnTabAnnual.UseVisualStyleBackColor = False
    '
    'btnTabSemester
    '
    Me.btnTabSemester.BackColor = System.Drawing.Color.White
    Me.btnTabSemester.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnTabSemester.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(240, Byte), Integer))
    Me.btnTabSemester.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnTabSemester.Font = New System.Drawing.Font("맑은 고딕", 11.5!, System.Drawing.FontStyle.Bold)
    Me.btnTabSemester.ForeColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(91, Byte), Integer), CType(CType(133, Byte), Integer))
    Me.btnTabSemester.Location = New System.Drawing.Point(216, 11)
    Me.btnTabSemester.Name = "btnTabSemester"
    Me.btnTabSemester.Size = New System.Drawing.Size(210, 37)
    Me.btnTabSemester.TabIndex = 1
    Me.btnTabSemester.Tag = "semester"
    Me.btnTabSemester.Text = "📗 1·2학기 배분"
    Me.btnTabSemester.UseVisualStyleBackColor = False
    '
    'cboGradeTop
    '
    Me.cboGradeTop.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboGradeTop.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
    Me.cboGradeTop.FormattingEnabled = True
    Me.cboGradeTop.Items.AddRange(New Object() {"전학년", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
    Me.cboGradeTop.Location = New System.Drawing.Point(124, 15)
    Me.cboGradeTop.Name = "cboGradeTop"
    Me.cboGradeTop.Size = New System.Drawing.Size(96, 26)
    Me.cboGradeTop.TabIndex = 2
    '
    'btnBasicSetting
    '
    Me.btnBasicSetting.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
    Me.btnBasicSetting.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.btnBasicSetting.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnBasicSetting.FlatAppearance.BorderSize = 0
    Me.btnBasicSetting.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnBasicSetting.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
    Me.btnBasicSetting.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(140, Byte), Integer))
    Me.btnBasicSetting.Location = New System.Drawing.Point(6, 895)
    Me.btnBasicSetting.Name = "btnBasicSetting"
    Me.btnBasicSetting.Size = New System.Drawing.Size(110, 44)
    Me.btnBasicSetting.TabIndex = 3
    Me.btnBasicSetting.Text = "⚙ 기본설정"
    Me.btnBasicSetting.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
    Me.btnBasicSetting.UseVisualStyleBackColor = False
    '
    'btnLoadDefault
    '
    Me.btnLoadDefault.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.btnLoadDefault.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnLoadDefault.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(140, Byte), Integer))
    Me.btnLoadDefault.Appearance.Options.UseBackColor = True
    Me.btnLoadDefault.Appearance.Options.UseFont = True
    Me.btnLoadDefault.Appearance.Options.UseForeColor = True
    Me.btnLoadDefault.AppearanceHovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnLoadDefault.AppearanceHovered.ForeColor = System.Drawing.Color.White
    Me.btnLoadDefault.AppearanceHovered.Options.UseBackColor = True
    Me.btnLoadDefault.AppearanceHovered.Options.UseForeColor = True
    Me.btnLoadDefault.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnLoadDefault.Location = New System.Drawing.Point(872, 11)
    Me.btnLoadDefault.Name = "btnLoadDefault"
    Me.btnLoadDefault.Size = New System.Drawing.Size(145, 33)
    Me.btnLoadDefault.TabIndex = 6
    Me.btnLoadDefault.Text = "기본시수불러오기"
    '
    'btnOtherSchool
    '
    Me.btnOtherSchool.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.btnOtherSchool.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnOtherSchool.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(140, Byte), Integer))
    Me.btnOtherSchool.Appearance.Options.UseBackColor = True
    Me.btnOtherSchool.Appearance.Options.UseFont = True
    Me.btnOtherSchool.Appearance.Options.UseForeColor = True
    Me.btnOtherSchool.AppearanceHovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnOtherSchool.AppearanceHovered.ForeColor = System.Drawing.Color.White
    Me.btnOtherSchool.AppearanceHovered.Options.UseBackColor = True
    Me.btnOtherSchool.AppearanceHovered.Options.UseForeColor = True
    Me.btnOtherSchool.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnOtherSchool.Location = New System.Drawing.Point(1037, 11)
    Me.btnOtherSchool.Name = "btnOtherSchool"
    Me.btnOtherSchool.Size = New System.Drawing.Size(130, 31)
    Me.btnOtherSchool.TabIndex = 7
    Me.btnOtherSchool.Text = "다른학교자료"
    '
    'btnLastYear
    '
    Me.btnLastYear.Location = New System.Drawing.Point(760, 11)
    Me.btnLastYear.Name = "btnLastYear"
    Me.btnLastYear.Size = New System.Drawing.Size(100, 34)
    Me.btnLastYear.TabIndex = 8
    Me.btnLastYear.Text = "작년자료"
    '
    'btnGradeShare
    '
    Me.btnGradeShare.Location = New System.Drawing.Point(870, 11)
    Me.btnGradeShare.Name = "btnGradeShare"
    Me.btnGradeShare.Size = New System.Drawing.Size(130, 34)
    Me.btnGradeShare.TabIndex = 9
    Me.btnGradeShare.Text = "학년 공유본 받기"
    '
    'btnAutoDraft
    '
    Me.btnAutoDraft.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.btnAutoDraft.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnAutoDraft.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(140, Byte), Integer))
    Me.btnAutoDraft.Appearance.Options.UseBackColor = True
    Me.btnAutoDraft.Appearance.Options.UseFont = True
    Me.btnAutoDraft.Appearance.Options.UseForeColor = True
    Me.btnAutoDraft.AppearanceHovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnAutoDraft.AppearanceHovered.ForeColor = System.Drawing.Color.White
    Me.btnAutoDraft.AppearanceHovered.Options.UseBackColor = True
    Me.btnAutoDraft.AppearanceHovered.Options.UseForeColor = True
    Me.btnAutoDraft.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnAutoDraft.Location = New System.Drawing.Point(640, 11)
    Me.btnAutoDraft.Name = "btnAutoDraft"
    Me.btnAutoDraft.Size = New System.Drawing.Size(110, 31)
    Me.btnAutoDraft.TabIndex = 9
    Me.btnAutoDraft.Text = "자동 짜기"
    '
    'btnMore
    '
    Me.btnMore.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(250, Byte), Integer))
    Me.btnMore.Appearance.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
    Me.btnMore.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(140, Byte), Integer))
    Me.btnMore.Appearance.Options.UseBackColor = True
    Me.btnMore.Appearance.Options.UseFont = True
    Me.btnMore.Appearance.Options.UseForeColor = True
    Me.btnMore.AppearanceHovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnMore.AppearanceHovered.ForeColor = System.Drawing.Color.White
    Me.btnMore.AppearanceHovered.Options.UseBackColor = True
    Me.btnMore.AppearanceHovered.Options.UseForeColor = True
    Me.btnMore.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnMore.Location = New System.Drawing.Point(600, 11)
    Me.btnMore.Name = "btnMore"
    Me.btnMore.Size = New System.Drawing.Size(38, 31)
    Me.btnMore.TabIndex = 10
    Me.btnMore.Text = "⋯"
    Me.btnMore.ToolTip = "자리가 좁아 접힌 단추"
    Me.btnMore.Visible = False
    '
    'toolbarPanel
    '
    Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
    Me.toolbarPanel.Controls.Add(Me.btnClose)
    Me.toolbarPanel.Controls.Add(Me.btnSave)
    Me.toolbarPanel.Controls.Add(Me.btnHistory)
    Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.toolbarPanel.Location = New System.Drawing.Point(0, 951)
    Me.toolbarPanel.Name = "toolbarPanel"
    Me.toolbarPanel.Size = New System.Drawing.Size(1344, 44)
    Me.toolbarPanel.TabIndex = 9
    '
    'btnClose
    '
    Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
    Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
    Me.btnClose.FlatAppearance.BorderSize = 0
    Me.btnClose.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(155, Byte), Integer))
    Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
    Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnClose.ForeColor = System.Drawing.Color.White
    Me.btnClose.Location = New System.Drawing.Point(1274, 5)
    Me.btnClose.Name = "btnClose"
    Me.btnClose.Size = New System.Drawing.Size(60, 34)
    Me.btnClose.TabIndex = 2
    Me.btnClose.Text = "닫기"
    Me.btnClose.UseVisualStyleBackColor = False
    '
    'configPanel
    '
    Me.configPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
    Me.configPanel.Dock = System.Windows.Forms.DockStyle.Top
    Me.configPanel.Location = New System.Drawing.Point(0, 93)
    Me.configPanel.Name = "configPanel"
    Me.configPanel.Size = New System.Drawing.Size(1344, 20)
    Me.configPanel.TabIndex = 3
    '
    'cboRatio
    '
    Me.cboRatio.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
    Me.cboRatio.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
    Me.cboRatio.FormattingEnabled = True
    Me.cboRatio.Location = New System.Drawing.Point(432, 15)
    Me.cboRatio.Name = "cboRatio"
    Me.cboRatio.Size = New System.Drawing.Size(176, 25)
    Me.cboRatio.TabIndex = 2
    '
    'ratioLabel
    '
    Me.ratioLabel.AutoSize = True
    Me.ratioLabel.BackColor = System.Drawing.Color.Transparent
    Me.ratioLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
    Me.ratioLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.ratioLabel.Location = New System.Drawing.Point(584, 20)
    Me.ratioLabel.Name = "ratioLabel"
    Me.ratioLabel.Size = New System.Drawing.Size(86, 17)
    Me.ratioLabel.TabIndex = 1
    Me.ratioLabel.Text = "수업일수비례"
    '
    'btnPreset1618
    '
    Me.btnPreset1618.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
    Me.btnPreset1618.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnPreset1618.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnPreset1618.Appearance.Options.UseBackColor = True
    Me.btnPreset1618.Appearance.Options.UseFont = True
    Me.btnPreset1618.Appearance.Options.UseForeColor = True
    Me.btnPreset1618.AppearanceHovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnPreset1618.AppearanceHovered.ForeColor = System.Drawing.Color.White
    Me.btnPreset1618.AppearanceHovered.Options.UseBackColor = True
    Me.btnPreset1618.AppearanceHovered.Options.UseForeColor = True
    Me.btnPreset1618.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnPreset1618.Location = New System.Drawing.Point(614, 28)
    Me.btnPreset1618.Name = "btnPreset1618"
    Me.btnPreset1618.Size = New System.Drawing.Size(66, 36)
    Me.btnPreset1618.TabIndex = 5
    Me.btnPreset1618.Tag = "16/18"
    Me.btnPreset1618.Text = "16/18"
    '
    'btnPreset1717
    '
    Me.btnPreset1717.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
    Me.btnPreset1717.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnPreset1717.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnPreset1717.Appearance.Options.UseBackColor = True
    Me.btnPreset1717.Appearance.Options.UseFont = True
    Me.btnPreset1717.Appearance.Options.UseForeColor = True
    Me.btnPreset1717.AppearanceHovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnPreset1717.AppearanceHovered.ForeColor = System.Drawing.Color.White
    Me.btnPreset1717.AppearanceHovered.Options.UseBackColor = True
    Me.btnPreset1717.AppearanceHovered.Options.UseForeColor = True
    Me.btnPreset1717.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnPreset1717.Location = New System.Drawing.Point(542, 28)
    Me.btnPreset1717.Name = "btnPreset1717"
    Me.btnPreset1717.Size = New System.Drawing.Size(66, 36)
    Me.btnPreset1717.TabIndex = 4
    Me.btnPreset1717.Tag = "17/17"
    Me.btnPreset1717.Text = "17/17"
    '
    'btnPreset1816
    '
    Me.btnPreset1816.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(249, Byte), Integer))
    Me.btnPreset1816.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnPreset1816.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnPreset1816.Appearance.Options.UseBackColor = True
    Me.btnPreset1816.Appearance.Options.UseFont = True
    Me.btnPreset1816.Appearance.Options.UseForeColor = True
    Me.btnPreset1816.AppearanceHovered.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnPreset1816.AppearanceHovered.ForeColor = System.Drawing.Color.White
    Me.btnPreset1816.AppearanceHovered.Options.UseBackColor = True
    Me.btnPreset1816.AppearanceHovered.Options.UseForeColor = True
    Me.btnPreset1816.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnPreset1816.Location = New System.Drawing.Point(470, 28)
    Me.btnPreset1816.Name = "btnPreset1816"
    Me.btnPreset1816.Size = New System.Drawing.Size(66, 36)
    Me.btnPreset1816.TabIndex = 3
    Me.btnPreset1816.Tag = "18/16"
    Me.btnPreset1816.Text = "18/16"
    '
    'btnRatio
    '
    Me.btnRatio.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
    Me.btnRatio.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.btnRatio.Appearance.ForeColor = System.Drawing.Color.White
    Me.btnRatio.Appearance.Options.UseBackColor = True
    Me.btnRatio.Appearance.Options.UseFont = True
    Me.btnRatio.Appearance.Options.UseForeColor = True
    Me.btnRatio.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
    Me.btnRatio.Location = New System.Drawing.Point(280, 28)
    Me.btnRatio.Name = "btnRatio"
    Me.btnRatio.Size = New System.Drawing.Size(180, 36)
    Me.btnRatio.TabIndex = 2
    Me.btnRatio.Tag = "DAYS"
    Me.btnRatio.Text = "수업일수에 비례"
    '
    'configInfoLabel
    '
    Me.configInfoLabel.BackColor = System.Drawing.Color.Transparent
    Me.configInfoLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
    Me.configInfoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
    Me.configInfoLabel.Location = New System.Drawing.Point(15, 5)
    Me.configInfoLabel.Name = "configInfoLabel"
    Me.configInfoLabel.Size = New System.Drawing.Size(400, 22)
    Me.configInfoLabel.TabIndex = 0
    Me.configInfoLabel.Text = "본교기준 1,2학기 시수 편성 (아래버튼 클릭):"
    Me.configInfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'footerPanel
    '
    Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
    Me.footerPanel.Controls.Add(Me.footerInfoLabel)
    Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
    Me.footerPanel.Location = New System.Drawing.Point(0, 995)
    Me.footerPanel.Name = "footerPanel"
    Me.footerPanel.Size = New System.Drawing.Size(1344, 30)
    Me.footerPanel.TabIndex = 7
    '
    'footerInfoLabel
    '
    Me.footerInfoLabel.BackColor = System.Drawing.Color.Transparent
    Me.footerInfoLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
    Me.footerInfoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
    Me.footerInfoLabel.Location = New System.Drawing.Point(15, 0)
    Me.footerInfoLabel.Name = "footerInfoLabel"
    Me.footerInfoLabel.Size = New System.Drawing.Size(500, 30)
    Me.footerInfoLabel.TabIndex = 0
    Me.footerInfoLabel.Text = "수업일수비례 (52:48)"
    Me.footerInfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
    '
    'fpSpread12
    '
    Me.fpSpread12.AccessibleDescription = "fpSpread12, Sheet1, Row 0, Column 0"
    Me.fpSpread12.Dock = System.Windows.Forms.DockStyle.Fill
    Me.fpSpread12.EditModeReplace = True
    ScrollBarRenderer11.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(121, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(121, Byte), Integer))
    ScrollBarRenderer11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    ScrollBarRenderer11.BorderActiveColor = System.Drawing.Color.FromArgb(CType(CType(171, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(171, Byte), Integer))
    ScrollBarRenderer11.TrackBarBackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(219, Byte), Integer))
    Me.fpSpread12.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
    Me.fpSpread12.HorizontalScrollBar.Name = ""
    Me.fpSpread12.HorizontalScrollBar.Renderer = ScrollBarRenderer11
    Me.fpSpread12.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    Me.fpSpread12.Location = New System.Drawing.Point(122, 163)
    Me.fpSpread12.MessageBoxCaption = "Spread"
    Me.fpSpread12.Name = "fpSpread12"
    NamedStyle35.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    NamedStyle35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
    NamedStyle35.Locked = False
    NamedStyle36.BackColor = System.Drawing.Color.Empty
    NamedStyle36.ForeColor = System.Drawing.Color.Empty
    NamedStyle1.BackColor = System.Drawing.Color.Empty
    NamedStyle1.ForeColor = System.Drawing.Color.Empty
    NamedStyle1.Locked = True
    NamedStyle2.BackColor = System.Drawing.Color.Empty
    NamedStyle2.ForeColor = System.Drawing.Color.Empty
    NamedStyle2.Locked = True
    NamedStyle3.BackColor = System.Drawing.Color.Empty
    NamedStyle3.ForeColor = System.Drawing.Color.Empty
    NamedStyle3.Locked = True
    NamedStyle4.BackColor = System.Drawing.Color.Empty
    NamedStyle4.ForeColor = System.Drawing.Color.Empty
    NamedStyle4.Locked = True
    NamedStyle5.BackColor = System.Drawing.Color.Empty
    NamedStyle5.ForeColor = System.Drawing.Color.Empty
    NamedStyle5.Locked = True
    NamedStyle6.BackColor = System.Drawing.Color.Empty
    NamedStyle6.ForeColor = System.Drawing.Color.Empty
    NamedStyle6.Locked = True
    NamedStyle7.BackColor = System.Drawing.Color.Empty
    NamedStyle7.ForeColor = System.Drawing.Color.Empty
    NamedStyle7.Locked = True
    NamedStyle8.BackColor = System.Drawing.Color.Empty
    NamedStyle8.ForeColor = System.Drawing.Color.Empty
    NamedStyle8.Locked = True
    NamedStyle9.BackColor = System.Drawing.Color.Empty
    NamedStyle9.ForeColor = System.Drawing.Color.Empty
    NamedStyle9.Locked = True
    NamedStyle10.BackColor = System.Drawing.Color.Empty
    NamedStyle10.ForeColor = System.Drawing.Color.Empty
    NamedStyle10.Locked = True
    NamedStyle11.BackColor = System.Drawing.Color.Empty
    NamedStyle11.ForeColor = System.Drawing.Color.Empty
    NamedStyle11.Locked = True
    NamedStyle12.BackColor = System.Drawing.Color.Empty
    NamedStyle12.ForeColor = System.Drawing.Color.Empty
    NamedStyle12.Locked = True
    NamedStyle13.BackColor = System.Drawing.Color.Empty
    NamedStyle13.ForeColor = System.Drawing.Color.Empty
    NamedStyle13.Locked = True
    NamedStyle14.BackColor = System.Drawing.Color.Empty
    NamedStyle14.ForeColor = System.Drawing.Color.Empty
    NamedStyle14.Locked = True
    NamedStyle15.BackColor = System.Drawing.Color.Empty
    NamedStyle15.ForeColor = System.Drawing.Color.Empty
    NamedStyle15.Locked = True
    Me.fpSpread12.NamedStyles.AddRange(New FarPoint.Win.Spread.NamedStyle() {NamedStyle35, NamedStyle36, NamedStyle1, NamedStyle2, NamedStyle3, NamedStyle4, NamedStyle5, NamedStyle6, NamedStyle7, NamedStyle8, NamedStyle9, NamedStyle10, NamedStyle11, NamedStyle12, NamedStyle13, NamedStyle14, NamedStyle15})
    Me.fpSpread12.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpSpread12_Sheet1})
    Me.fpSpread12.Size = New System.Drawing.Size(1222, 788)
    Me.fpSpread12.TabIndex = 4
    Me.fpSpread12.TabStripRatio = 0.6R
    TipAppearance1.BackColor = System.Drawing.SystemColors.Info
    TipAppearance1.Font = New System.Drawing.Font("맑은 고딕", 8.0!)
    TipAppearance1.ForeColor = System.Drawing.SystemColors.InfoText
    Me.fpSpread12.TextTipAppearance = TipAppearance1
    ScrollBarRenderer6.ArrowColor = System.Drawing.Color.FromArgb(CType(CType(121, Byte), Integer), CType(CType(121, Byte), Integer), CType(CType(121, Byte), Integer))
    ScrollBarRenderer6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
    ScrollBarRenderer6.BorderActiveColor = System.Drawing.Color.FromArgb(CType(CType(171, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(171, Byte), Integer))
    ScrollBarRenderer6.TrackBarBackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(219, Byte), Integer))
    Me.fpSpread12.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
    Me.fpSpread12.VerticalScrollBar.Name = ""
    Me.fpSpread12.VerticalScrollBar.Renderer = ScrollBarRenderer6
    Me.fpSpread12.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    inputmap1.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
    inputmap1.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)
    inputmap1.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.None)
    inputmap1.Parent = New FarPoint.Win.Spread.InputMap()
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Back, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke("="c), FarPoint.Win.Spread.SpreadActions.StartEditingFormula)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardCopy)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.V, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardPasteAll)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.X, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardCut)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Insert, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardCopy)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Delete, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ClipboardCut)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Insert, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ClipboardPasteAll)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F4, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ShowSubEditor)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.SelectRow)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.Undo)
    inputmap1.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Y, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.Redo)
    Me.fpSpread12.SetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused, FarPoint.Win.Spread.OperationMode.Normal, inputmap1)
    inputmap2.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)
    inputmap2.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.None)
    inputmap2.Parent = New FarPoint.Win.Spread.InputMap()
    inputmap2.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.C, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardCopy)
    inputmap2.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Insert, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardCopy)
    inputmap2.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.Undo)
    inputmap2.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Y, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.Redo)
    Me.fpSpread12.SetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused, FarPoint.Win.Spread.OperationMode.ReadOnly, inputmap2)
    inputmap3.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
    inputmap3.Parent = New FarPoint.Win.Spread.InputMap()
    inputmap3.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
    inputmap3.Parent.Put(New FarPoint.Win.Spread.Keystroke("="c), FarPoint.Win.Spread.SpreadActions.StartEditingFormula)
    inputmap3.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Alt), FarPoint.Win.Spread.SpreadActions.ComboShowList)
    inputmap3.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Alt), FarPoint.Win.Spread.SpreadActions.ComboShowList)
    inputmap3.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F4, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ShowSubEditor)
    inputmap3.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Z, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.Undo)
    inputmap3.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Y, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.Redo)
    Me.fpSpread12.SetInputMap(FarPoint.Win.Spread.InputMapMode.WhenFocused, FarPoint.Win.Spread.OperationMode.RowMode, inputmap3)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StopEditing)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.None)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumn)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextColumn)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousColumn)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToNextColumn)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumn)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextColumn)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousColumn)
    inputmap4.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToNextColumn)
    inputmap4.Parent = New FarPoint.Win.Spread.InputMap()
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToNextRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToNextColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToNextRow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToNextColumnVisual)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousPageOfRows)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextPageOfRows)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousPageOfColumns)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextPageOfColumns)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousPageOfRows)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToNextPageOfRows)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousPageOfColumns)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToNextPageOfColumns)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToFirstColumn)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToLastColumn)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToFirstCell)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToLastCell)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToFirstColumn)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToLastColumn)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToFirstCell)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToLastCell)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.SelectColumn)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Space, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.SelectSheet)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.CancelEditing)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StopEditing)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.CSEStopEditing)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextColumnWrap)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumnWrap)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F2, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ClearCell)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Oemplus, System.Windows.Forms.Keys.Alt), FarPoint.Win.Spread.SpreadActions.AutoSum)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F3, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.DateTimeNow)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F4, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ShowSubEditor)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Alt), FarPoint.Win.Spread.SpreadActions.ComboShowList)
    inputmap4.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Alt), FarPoint.Win.Spread.SpreadActions.ComboShowList)
    Me.fpSpread12.SetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused, FarPoint.Win.Spread.OperationMode.Normal, inputmap4)
    inputmap5.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.None)
    inputmap5.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.None)
    inputmap5.Parent = New FarPoint.Win.Spread.InputMap()
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToPreviousRow)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToNextRow)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToPreviousColumnVisual)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToNextColumnVisual)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToPreviousPageOfRows)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToNextPageOfRows)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ScrollToPreviousPageOfColumns)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ScrollToNextPageOfColumns)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToFirstColumn)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ScrollToLastColumn)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ScrollToFirstCell)
    inputmap5.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ScrollToLastCell)
    Me.fpSpread12.SetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused, FarPoint.Win.Spread.OperationMode.ReadOnly, inputmap5)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StopEditing)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumn)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextColumn)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousColumn)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.ExtendToNextColumn)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumn)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextColumn)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToPreviousColumn)
    inputmap6.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.ExtendToNextColumn)
    inputmap6.Parent = New FarPoint.Win.Spread.InputMap()
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousRow)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextRow)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumnVisual)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextColumnVisual)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousRow)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextRow)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Left, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumnVisual)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Right, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextColumnVisual)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToPreviousPageOfRows)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextPageOfRows)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageUp, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToPreviousPageOfColumns)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.PageDown, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToNextPageOfColumns)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToFirstColumn)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToLastColumn)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Home, System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToFirstCell)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.[End], System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.MoveToLastCell)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Escape, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.CancelEditing)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.StopEditing)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Return, System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.Control), FarPoint.Win.Spread.SpreadActions.CSEStopEditing)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.MoveToNextColumnWrap)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Tab, System.Windows.Forms.Keys.Shift), FarPoint.Win.Spread.SpreadActions.MoveToPreviousColumnWrap)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F2, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ClearCell)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F3, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.DateTimeNow)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.F4, System.Windows.Forms.Keys.None), FarPoint.Win.Spread.SpreadActions.ShowSubEditor)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Down, System.Windows.Forms.Keys.Alt), FarPoint.Win.Spread.SpreadActions.ComboShowList)
    inputmap6.Parent.Put(New FarPoint.Win.Spread.Keystroke(System.Windows.Forms.Keys.Up, System.Windows.Forms.Keys.Alt), FarPoint.Win.Spread.SpreadActions.ComboShowList)
    Me.fpSpread12.SetInputMap(FarPoint.Win.Spread.InputMapMode.WhenAncestorOfFocused, FarPoint.Win.Spread.OperationMode.RowMode, inputmap6)
    Me.fpSpread12.SetViewportLeftColumn(0, 0, 18)
    Me.fpSpread12.SetActiveViewport(0, 0, -1)
    '
    'fpSpread12_Sheet1
    '
    Me.fpSpread12_Sheet1.Reset()
    Me.fpSpread12_Sheet1.SheetName = "Sheet1"
    Me.fpSpread12_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
    ' Formulas and custom names must be loaded with R1C1 reference style 
    Me.fpSpread12_Sheet1.ColumnCount = 25
    Me.fpSpread12_Sheet1.RowCount = 100
    Me.fpSpread12_Sheet1.AddCustomName("Print_Area", "Sheet1!R1C1", 0, 0, True, Nothing)
    Me.fpSpread12_Sheet1.ColumnFooter.Columns.Default.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.[None]
    Me.fpSpread12_Sheet1.ColumnFooter.DefaultStyle.Locked = False
    Me.fpSpread12_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
    Me.fpSpread12_Sheet1.ColumnHeader.AutoText = FarPoint.Win.Spread.HeaderAutoText.Numbers
    Me.fpSpread12_Sheet1.ColumnHeader.Columns.Default.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.[None]
    Me.fpSpread12_Sheet1.ColumnHeader.DefaultStyle.Locked = False
    Me.fpSpread12_Sheet1.ColumnHeader.Visible = False
    Me.fpSpread12_Sheet1.Columns.Default.SortIndicator = FarPoint.Win.Spread.Model.SortIndicator.[None]
    Me.fpSpread12_Sheet1.Columns.Get(0).Width = 22.0!
    Me.fpSpread12_Sheet1.Columns.Get(1).Visible = False
    Me.fpSpread12_Sheet1.Columns.Get(2).Width = 78.0!
    Me.fpSpread12_Sheet1.Columns.Get(3).Visible = False
    Me.fpSpread12_Sheet1.Columns.Get(4).StyleName = "Style1"
    Me.fpSpread12_Sheet1.Columns.Get(4).Width = 103.0!
    Me.fpSpread12_Sheet1.Columns.Get(5).StyleName = "Style2"
    Me.fpSpread12_Sheet1.Columns.Get(5).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(6).StyleName = "Style3"
    Me.fpSpread12_Sheet1.Columns.Get(6).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(7).StyleName = "Style4"
    Me.fpSpread12_Sheet1.Columns.Get(7).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(8).StyleName = "Style5"
    Me.fpSpread12_Sheet1.Columns.Get(8).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(9).StyleName = "Style6"
    Me.fpSpread12_Sheet1.Columns.Get(9).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(10).StyleName = "Style7"
    Me.fpSpread12_Sheet1.Columns.Get(10).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(11).StyleName = "Style8"
    Me.fpSpread12_Sheet1.Columns.Get(11).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(12).StyleName = "Style9"
    Me.fpSpread12_Sheet1.Columns.Get(12).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(13).StyleName = "Style10"
    Me.fpSpread12_Sheet1.Columns.Get(13).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(14).StyleName = "Style11"
    Me.fpSpread12_Sheet1.Columns.Get(14).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(15).StyleName = "Style12"
    Me.fpSpread12_Sheet1.Columns.Get(15).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(16).StyleName = "Style13"
    Me.fpSpread12_Sheet1.Columns.Get(16).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(17).StyleName = "Style14"
    Me.fpSpread12_Sheet1.Columns.Get(17).Width = 81.0!
    Me.fpSpread12_Sheet1.Columns.Get(18).StyleName = "Style15"
    Me.fpSpread12_Sheet1.Columns.Get(18).Width = 72.0!
    Me.fpSpread12_Sheet1.Columns.Get(19).Width = 72.0!
    Me.fpSpread12_Sheet1.Columns.Get(20).Width = 72.0!
    Me.fpSpread12_Sheet1.DefaultStyle.BackColor = System.Drawing.Color.White
    Me.fpSpread12_Sheet1.DefaultStyle.Locked = False
    Me.fpSpread12_Sheet1.DefaultStyle.Parent = ""
    Me.fpSpread12_Sheet1.FilterBar.DefaultStyle.Locked = False
    Me.fpSpread12_Sheet1.FilterBar.DefaultStyle.Parent = ""
    Me.fpSpread12_Sheet1.FilterBarHeaderStyle.Locked = False
    Me.fpSpread12_Sheet1.FilterBarHeaderStyle.Parent = ""
    Me.fpSpread12_Sheet1.FrozenColumnCount = 18
    Me.fpSpread12_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
    Me.fpSpread12_Sheet1.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
    Me.fpSpread12_Sheet1.PrintInfo.ColEnd = 0
    Me.fpSpread12_Sheet1.PrintInfo.ColStart = 0
    Me.fpSpread12_Sheet1.PrintInfo.JobName = "Spread"
    Me.fpSpread12_Sheet1.PrintInfo.PageEnd = 4
    Me.fpSpread12_Sheet1.PrintInfo.PageStart = 1
    Me.fpSpread12_Sheet1.PrintInfo.RowEnd = 0
    Me.fpSpread12_Sheet1.PrintInfo.RowStart = 0
    Me.fpSpread12_Sheet1.PrintInfo.ShowColor = True
    Me.fpSpread12_Sheet1.PrintInfo.ShowColumnHeader = FarPoint.Win.Spread.PrintHeader.Show
    Me.fpSpread12_Sheet1.PrintInfo.ShowRowHeader = FarPoint.Win.Spread.PrintHeader.Show
    Me.fpSpread12_Sheet1.PrintInfo.UseMax = False
    Me.fpSpread12_Sheet1.PrintInfo.ZoomFactor = 1.0!
    Me.fpSpread12_Sheet1.Protect = True
    Me.fpSpread12_Sheet1.RowHeader.Columns.Default.Resizable = False
    Me.fpSpread12_Sheet1.RowHeader.DefaultStyle.Locked = False
    Me.fpSpread12_Sheet1.RowHeader.Visible = False
    Me.fpSpread12_Sheet1.Rows.Default.Height = 38.0!
    Me.fpSpread12_Sheet1.Rows.Get(0).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(0).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(1).Height = 14.0!
    Me.fpSpread12_Sheet1.Rows.Get(2).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(3).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(4).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(5).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(6).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(7).Height = 34.0!
    Me.fpSpread12_Sheet1.Rows.Get(7).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(8).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(9).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(10).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(11).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(12).Height = 34.0!
    Me.fpSpread12_Sheet1.Rows.Get(12).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(13).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(14).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(15).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(16).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(17).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(18).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(18).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(19).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(20).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(21).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(22).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(23).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(23).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(24).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(25).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(26).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(27).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(28).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(29).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(29).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(30).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(31).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(32).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(33).Height = 27.0!
    Me.fpSpread12_Sheet1.Rows.Get(34).Height = 6.0!
    Me.fpSpread12_Sheet1.Rows.Get(35).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(36).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(36).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(37).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(37).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(38).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(38).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(39).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(39).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(40).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(40).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(41).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(41).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(42).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(42).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(43).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(43).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(44).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(44).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(45).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(45).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(46).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(46).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(47).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(47).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(48).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(49).Height = 14.0!
    Me.fpSpread12_Sheet1.Rows.Get(50).Height = 36.0!
    Me.fpSpread12_Sheet1.Rows.Get(51).Height = 11.0!
    Me.fpSpread12_Sheet1.Rows.Get(51).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(52).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(53).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(54).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(55).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(56).Height = 34.0!
    Me.fpSpread12_Sheet1.Rows.Get(56).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(57).Height = 34.0!
    Me.fpSpread12_Sheet1.Rows.Get(57).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(58).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(59).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(60).Height = 33.0!
    Me.fpSpread12_Sheet1.Rows.Get(61).Height = 34.0!
    Me.fpSpread12_Sheet1.Rows.Get(61).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(62).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(62).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(63).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(64).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(65).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(66).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(67).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(67).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(68).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(68).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(69).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(70).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(71).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(72).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(72).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(73).Height = 26.0!
    Me.fpSpread12_Sheet1.Rows.Get(74).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(75).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(76).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(77).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(78).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(78).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(79).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(79).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(80).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(81).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(82).Height = 30.0!
    Me.fpSpread12_Sheet1.Rows.Get(83).Height = 35.0!
    Me.fpSpread12_Sheet1.Rows.Get(83).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(84).Height = 54.0!
    Me.fpSpread12_Sheet1.Rows.Get(85).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(86).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(87).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(88).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(89).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(90).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(91).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(92).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(93).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(94).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(95).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(96).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(97).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(98).Visible = False
    Me.fpSpread12_Sheet1.Rows.Get(99).Visible = False
    Me.fpSpread12_Sheet1.SheetCornerStyle.Locked = False
    Me.fpSpread12_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Bottom
    Me.fpSpread12_Sheet1.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
    Me.fpSpread12_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
    '
    'fpSpread36
    '
    Me.fpSpread36.AccessibleDescription = ""
    Me.fpSpread36.Dock = System.Windows.Forms.DockStyle.Fill
    Me.fpSpread36.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
    Me.fpSpread36.HorizontalScrollBar.Name = ""
    Me.fpSpread36.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    Me.fpSpread36.Location = New System.Drawing.Point(122, 163)
    Me.fpSpread36.MessageBoxCaption = "Spread"
    Me.fpSpread36.Name = "fpSpread36"
    Me.fpSpread36.Size = New System.Drawing.Size(1222, 788)
    Me.fpSpread36.TabIndex = 5
    Me.fpSpread36.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
    Me.fpSpread36.VerticalScrollBar.Name = ""
    Me.fpSpread36.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    Me.fpSpread36.Visible = False
    '
    'fpSpreadAll
    '
    Me.fpSpreadAll.AccessibleDescription = ""
    Me.fpSpreadAll.Dock = System.Windows.Forms.DockStyle.Fill
    Me.fpSpreadAll.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
    Me.fpSpreadAll.HorizontalScrollBar.Name = ""
    Me.fpSpreadAll.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    Me.fpSpreadAll.Location = New System.Drawing.Point(122, 163)
    Me.fpSpreadAll.MessageBoxCaption = "Spread"
    Me.fpSpreadAll.Name = "fpSpreadAll"
    Me.fpSpreadAll.Size = New System.Drawing.Size(1222, 788)
    Me.fpSpreadAll.TabIndex = 6
    Me.fpSpreadAll.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
    Me.fpSpreadAll.VerticalScrollBar.Name = ""
    Me.fpSpreadAll.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
    Me.fpSpreadAll.Visible = False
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
    Me.fpHelper.TabIndex = 8
    Me.fpHelper.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
    Me.fpHelper.VerticalScrollBar.Name = ""
    Me.fpHelper.Visible = False
    '
    'SiganpyoAdjustForm
    '
    Me.Appearance.Options.UseFont = True
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
    Me.ClientSize = New System.Drawing.Size(1344, 1025)
    Me.Controls.Add(Me.fpHelper)
    Me.Controls.Add(Me.fpSpread12)
    Me.Controls.Add(Me.fpSpread36)
    Me.Controls.Add(Me.fpSpreadAll)
    Me.Controls.Add(Me.btnBasicSetting)
    Me.Controls.Add(Me.tabPanel)
    Me.Controls.Add(Me.gradeButtonPanel)
    Me.Controls.Add(Me.toolbarPanel)
    Me.Controls.Add(Me.footerPanel)
    Me.Controls.Add(Me.configPanel)
    Me.Controls.Add(Me.instructionLabel)
    Me.Controls.Add(Me.headerPanel)
    Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
    Me.IconOptions.Icon = CType(resources.GetObject("SiganpyoAdjustForm.IconOptions.Icon"), System.Drawing.Icon)
    Me.MaximizeBox = True
    Me.MinimizeBox = False
    Me.MinimumSize = New System.Drawing.Size(1290, 700)
    Me.Name = "SiganpyoAdjustForm"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
    Me.Text = "EASYEDU 교육과정 2026 - 교육과정 시간 배당"
    Me.headerPanel.ResumeLayout(False)
    Me.headerPanel.PerformLayout()
    Me.gradeButtonPanel.ResumeLayout(False)
    Me.gradeButtonPanel.PerformLayout()
    Me.tabPanel.ResumeLayout(False)
    Me.tabPanel.PerformLayout()
    Me.toolbarPanel.ResumeLayout(False)
    Me.footerPanel.ResumeLayout(False)
    CType(Me.fpSpread12, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.fpSpread12_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.fpSpread36, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.fpSpreadAll, System.ComponentModel.ISupportInitialize).EndInit()
    CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
    Me.ResumeLayout(False)

End Sub
End Class
End Namespace
