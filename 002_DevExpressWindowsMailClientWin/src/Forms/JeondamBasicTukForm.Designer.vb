Option Strict Off
Option Explicit On

Namespace Forms
Partial Class JeondamBasicTukForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.btnHwpTop = New System.Windows.Forms.Button()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.toolPanel = New System.Windows.Forms.Panel()
        Me.lblSelect = New System.Windows.Forms.Label()
        Me.cboHakki = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnQuery = New DevExpress.XtraEditors.SimpleButton()
        Me.listPanel = New System.Windows.Forms.Panel()
        Me.fpList = New FarPoint.Win.Spread.FpSpread()
        Me.fpList_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.btnBar = New System.Windows.Forms.Panel()
        Me.pnlPreview = New System.Windows.Forms.Panel()
        Me.lblPreview = New System.Windows.Forms.Label()
        Me.lblPreviewYear = New System.Windows.Forms.Label()
        Me.btnPreviewApply = New System.Windows.Forms.Button()
        Me.btnPreviewRetry = New System.Windows.Forms.Button()
        Me.btnPreviewCancel = New System.Windows.Forms.Button()
        Me.btnYear = New System.Windows.Forms.Button()
        Me.lblWho = New System.Windows.Forms.Label()
        Me.btnNew = New DevExpress.XtraEditors.SimpleButton()
        Me.btnAutoPlan = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRefit = New DevExpress.XtraEditors.SimpleButton()
        Me.btnShowFree = New DevExpress.XtraEditors.SimpleButton()
        Me.lblFreeLegend = New System.Windows.Forms.Label()
        Me.lblCheck = New System.Windows.Forms.Label()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCopy = New DevExpress.XtraEditors.SimpleButton()
        Me.btnHwpAll = New DevExpress.XtraEditors.SimpleButton()
        Me.btnLoadOther = New DevExpress.XtraEditors.SimpleButton()
        Me.gridPanel = New System.Windows.Forms.Panel()
        Me.fpGrid = New FarPoint.Win.Spread.FpSpread()
        Me.fpGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pnlSide = New System.Windows.Forms.Panel()
        Me.lstTeachers = New System.Windows.Forms.ListBox()
        Me.pnlSemPick = New System.Windows.Forms.Panel()
        Me.chkShowSem1 = New System.Windows.Forms.CheckBox()
        Me.chkShowSem2 = New System.Windows.Forms.CheckBox()
        Me.pnlInfo = New System.Windows.Forms.Panel()
        Me.lblInfoMain = New System.Windows.Forms.Label()
        Me.btnAllocDetail = New DevExpress.XtraEditors.SimpleButton()
        Me.lblHakkiNow = New System.Windows.Forms.Label()
        Me.fpGrid2 = New FarPoint.Win.Spread.FpSpread()
        Me.fpGrid2_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.lblSem1 = New System.Windows.Forms.Label()
        Me.lblSem2 = New System.Windows.Forms.Label()
        Me.summaryPanel = New System.Windows.Forms.Panel()
        Me.lblSummary = New System.Windows.Forms.Label()
        Me.fpSummary = New FarPoint.Win.Spread.FpSpread()
        Me.fpSummary_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.toolPanel.SuspendLayout()
        CType(Me.cboHakki.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.listPanel.SuspendLayout()
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.btnBar.SuspendLayout()
        Me.gridPanel.SuspendLayout()
        CType(Me.fpGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpGrid2_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.summaryPanel.SuspendLayout()
        CType(Me.fpSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSummary_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Controls.Add(Me.btnHwpTop)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1300, 60)
        '
        'btnHwpTop
        '
        Me.btnHwpTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwpTop.BackColor = System.Drawing.Color.White
        Me.btnHwpTop.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwpTop.FlatAppearance.BorderSize = 0
        Me.btnHwpTop.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwpTop.Font = New System.Drawing.Font("맑은 고딕", 7.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwpTop.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.btnHwpTop.Location = New System.Drawing.Point(1225, 2)
        Me.btnHwpTop.Name = "btnHwpTop"
        Me.btnHwpTop.Size = New System.Drawing.Size(54, 54)
        Me.btnHwpTop.Text = "HWP"
        Me.btnHwpTop.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwpTop.UseVisualStyleBackColor = False
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(24, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "전담 기본시간표 작성"
        '
        'toolPanel
        '
        Me.toolPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolPanel.Visible = False
        Me.toolPanel.Controls.Add(Me.cboHakki)
        Me.toolPanel.Controls.Add(Me.lblSelect)
        Me.toolPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolPanel.Name = "toolPanel"
        Me.toolPanel.Size = New System.Drawing.Size(1300, 44)
        '
        'lblSelect
        '
        Me.lblSelect.AutoSize = True
        Me.lblSelect.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSelect.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblSelect.Location = New System.Drawing.Point(20, 12)
        Me.lblSelect.Name = "lblSelect"
        Me.lblSelect.Text = "왼쪽에서 전담교사를 고르고, 위 표에서 과목 줄을 고르세요"
        '
        'cboHakki
        '
        Me.cboHakki.Location = New System.Drawing.Point(280, 8)
        Me.cboHakki.Name = "cboHakki"
        Me.cboHakki.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboHakki.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboHakki.Size = New System.Drawing.Size(110, 24)
        '
        'btnQuery
        '
        Me.btnQuery.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnQuery.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnQuery.Appearance.Options.UseBackColor = True
        Me.btnQuery.Appearance.Options.UseForeColor = True
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(80, 32)
        Me.btnQuery.Location = New System.Drawing.Point(12, 11)
        Me.btnQuery.Text = "조회"
        '
        'listPanel
        '
        Me.listPanel.Controls.Add(Me.fpList)
        Me.listPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.listPanel.Name = "listPanel"
        Me.listPanel.Padding = New System.Windows.Forms.Padding(10, 6, 10, 4)
        Me.listPanel.Size = New System.Drawing.Size(1300, 470)
        '
        'fpList
        '
        Me.fpList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpList.Name = "fpList"
        Me.fpList.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpList_Sheet1})
        Me.fpList.TabStop = False
        '
        'fpList_Sheet1
        '
        Me.fpList_Sheet1.Reset()
        Me.fpList_Sheet1.SheetName = "Sheet1"
        '
        'pnlPreview
        '
        Me.pnlPreview.BackColor = System.Drawing.Color.FromArgb(255, 236, 170)
        Me.pnlPreview.Controls.Add(Me.lblPreview)
        Me.pnlPreview.Controls.Add(Me.lblPreviewYear)
        Me.pnlPreview.Controls.Add(Me.btnPreviewApply)
        Me.pnlPreview.Controls.Add(Me.btnPreviewRetry)
        Me.pnlPreview.Controls.Add(Me.btnPreviewCancel)
        Me.pnlPreview.Location = New System.Drawing.Point(10, 2)
        Me.pnlPreview.Name = "pnlPreview"
        Me.pnlPreview.Size = New System.Drawing.Size(1300, 44)
        Me.pnlPreview.Visible = False
        '
        'lblPreview
        '
        Me.lblPreview.AutoSize = False
        Me.lblPreview.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.lblPreview.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblPreview.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.lblPreview.AutoSize = True
        Me.lblPreview.Location = New System.Drawing.Point(14, 0)
        Me.lblPreview.Name = "lblPreview"
        Me.lblPreview.Size = New System.Drawing.Size(600, 44)
        Me.lblPreview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblPreviewYear
        '
        Me.lblPreviewYear.AutoSize = True
        Me.lblPreviewYear.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblPreviewYear.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(20, Byte), Integer))
        Me.lblPreviewYear.Location = New System.Drawing.Point(14, 44)
        Me.lblPreviewYear.Name = "lblPreviewYear"
        Me.lblPreviewYear.Size = New System.Drawing.Size(10, 20)
        Me.lblPreviewYear.Visible = False
        '
        'btnPreviewApply
        '
        Me.btnPreviewApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPreviewApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnPreviewApply.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPreviewApply.FlatAppearance.BorderSize = 0
        Me.btnPreviewApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPreviewApply.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnPreviewApply.ForeColor = System.Drawing.Color.White
        Me.btnPreviewApply.Location = New System.Drawing.Point(990, 6)
        Me.btnPreviewApply.Name = "btnPreviewApply"
        Me.btnPreviewApply.Size = New System.Drawing.Size(96, 32)
        Me.btnPreviewApply.Text = "적용"
        Me.btnPreviewApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPreviewApply.UseVisualStyleBackColor = False
        '
        'btnPreviewRetry
        '
        Me.btnPreviewRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPreviewRetry.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.btnPreviewRetry.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPreviewRetry.FlatAppearance.BorderSize = 0
        Me.btnPreviewRetry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPreviewRetry.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnPreviewRetry.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnPreviewRetry.Location = New System.Drawing.Point(1094, 6)
        Me.btnPreviewRetry.Name = "btnPreviewRetry"
        Me.btnPreviewRetry.Size = New System.Drawing.Size(96, 32)
        Me.btnPreviewRetry.Text = "다시 짜기"
        Me.btnPreviewRetry.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPreviewRetry.UseVisualStyleBackColor = False
        '
        'btnPreviewCancel
        '
        Me.btnPreviewCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnPreviewCancel.BackColor = System.Drawing.Color.White
        Me.btnPreviewCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPreviewCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnPreviewCancel.FlatAppearance.BorderSize = 1
        Me.btnPreviewCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPreviewCancel.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btnPreviewCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(100, Byte), Integer))
        Me.btnPreviewCancel.Location = New System.Drawing.Point(1198, 6)
        Me.btnPreviewCancel.Name = "btnPreviewCancel"
        Me.btnPreviewCancel.Size = New System.Drawing.Size(86, 32)
        Me.btnPreviewCancel.Text = "취소"
        Me.btnPreviewCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPreviewCancel.UseVisualStyleBackColor = False
        '
        'btnBar
        '
        Me.btnBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.btnBar.Controls.Add(Me.btnAutoPlan)
        Me.btnBar.Controls.Add(Me.btnRefit)
        Me.btnBar.Controls.Add(Me.btnShowFree)
        Me.btnBar.Controls.Add(Me.lblFreeLegend)
        Me.btnBar.Controls.Add(Me.btnHwpAll)
        Me.btnBar.Controls.Add(Me.btnLoadOther)
        Me.btnBar.Controls.Add(Me.btnCopy)
        Me.btnBar.Controls.Add(Me.btnSave)
        Me.btnBar.Controls.Add(Me.btnYear)
        Me.btnBar.Controls.Add(Me.btnNew)
        Me.btnBar.Controls.Add(Me.lblWho)
        Me.btnBar.Controls.Add(Me.lblCheck)
        Me.btnBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.btnBar.Name = "btnBar"
        Me.btnBar.Size = New System.Drawing.Size(1300, 46)
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblWho.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblWho.Location = New System.Drawing.Point(16, 13)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Text = "* 전담교사를 먼저 선택하세요."
        '
        'lblCheck
        '
        Me.lblCheck.AutoSize = True
        Me.lblCheck.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCheck.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.lblCheck.Location = New System.Drawing.Point(584, 13)
        Me.lblCheck.Name = "lblCheck"
        Me.lblCheck.Text = ""
        '
        'btnNew
        '
        Me.btnNew.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNew.Location = New System.Drawing.Point(730, 8)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(96, 30)
        Me.btnNew.Text = "새로작성"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSave.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnSave.Appearance.Options.UseBackColor = True
        Me.btnSave.Appearance.Options.UseFont = True
        Me.btnSave.Appearance.Options.UseForeColor = True
        Me.btnSave.Location = New System.Drawing.Point(834, 8)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(170, 30)
        Me.btnSave.Text = "전담 시간표 저장하기"
        '
        'btnYear
        '
        Me.btnYear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnYear.BackColor = System.Drawing.Color.White
        Me.btnYear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnYear.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnYear.FlatAppearance.BorderSize = 1
        Me.btnYear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnYear.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnYear.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnYear.Location = New System.Drawing.Point(1012, 8)
        Me.btnYear.Name = "btnYear"
        Me.btnYear.Size = New System.Drawing.Size(150, 30)
        Me.btnYear.TabIndex = 31
        Me.btnYear.Text = "전담 연간시간표 ▸"
        Me.btnYear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnYear.UseVisualStyleBackColor = False
        '
        'btnCopy
        '
        Me.btnCopy.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCopy.Location = New System.Drawing.Point(1012, 8)
        Me.btnCopy.Name = "btnCopy"
        Me.btnCopy.Size = New System.Drawing.Size(160, 30)
        Me.btnCopy.Text = "복사/붙여넣기/지우기"
        '
        'btnAutoPlan
        '
        Me.btnAutoPlan.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.btnAutoPlan.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAutoPlan.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnAutoPlan.Appearance.Options.UseBackColor = True
        Me.btnAutoPlan.Appearance.Options.UseFont = True
        Me.btnAutoPlan.Appearance.Options.UseForeColor = True
        Me.btnAutoPlan.Location = New System.Drawing.Point(230, 8)
        Me.btnAutoPlan.Name = "btnAutoPlan"
        Me.btnAutoPlan.Size = New System.Drawing.Size(150, 30)
        Me.btnAutoPlan.Text = "✦ 자동으로 짜기"
        '
        'btnRefit
        '
        Me.btnRefit.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.btnRefit.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnRefit.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(30, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.btnRefit.Appearance.Options.UseBackColor = True
        Me.btnRefit.Appearance.Options.UseFont = True
        Me.btnRefit.Appearance.Options.UseForeColor = True
        Me.btnRefit.Location = New System.Drawing.Point(388, 8)
        Me.btnRefit.Name = "btnRefit"
        Me.btnRefit.Size = New System.Drawing.Size(178, 30)
        Me.btnRefit.Text = "배당에 맞춰 다시 맞추기"
        Me.btnRefit.Visible = False
        '
        'btnShowFree
        '
        Me.btnShowFree.Appearance.BackColor = System.Drawing.Color.White
        Me.btnShowFree.Appearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnShowFree.Appearance.Options.UseBorderColor = True
        Me.btnShowFree.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnShowFree.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnShowFree.Appearance.Options.UseBackColor = True
        Me.btnShowFree.Appearance.Options.UseFont = True
        Me.btnShowFree.Appearance.Options.UseForeColor = True
        Me.btnShowFree.Location = New System.Drawing.Point(388, 8)
        Me.btnShowFree.Name = "btnShowFree"
        Me.btnShowFree.Size = New System.Drawing.Size(180, 30)
        Me.btnShowFree.Text = "배정가능시간"
        '
        'lblFreeLegend
        '
        Me.lblFreeLegend.AutoSize = True
        Me.lblFreeLegend.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblFreeLegend.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.lblFreeLegend.Location = New System.Drawing.Point(830, 13)
        Me.lblFreeLegend.Name = "lblFreeLegend"
        Me.lblFreeLegend.Text = ""
        '
        'btnHwpAll
        '
        Me.btnHwpAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwpAll.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnHwpAll.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnHwpAll.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnHwpAll.Appearance.Options.UseBackColor = True
        Me.btnHwpAll.Appearance.Options.UseFont = True
        Me.btnHwpAll.Appearance.Options.UseForeColor = True
        Me.btnHwpAll.Location = New System.Drawing.Point(390, 8)
        Me.btnHwpAll.Name = "btnHwpAll"
        Me.btnHwpAll.Size = New System.Drawing.Size(164, 30)
        Me.btnHwpAll.Text = "전담 시간표 한글 출력"
        '
        'btnLoadOther
        '
        Me.btnLoadOther.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoadOther.Location = New System.Drawing.Point(562, 8)
        Me.btnLoadOther.Name = "btnLoadOther"
        Me.btnLoadOther.Size = New System.Drawing.Size(160, 30)
        Me.btnLoadOther.Text = "다른 학기 불러오기"
        '
        'gridPanel
        '
        Me.gridPanel.BackColor = System.Drawing.Color.White
        Me.gridPanel.Controls.Add(Me.pnlPreview)
        Me.gridPanel.Controls.Add(Me.lblSem1)
        Me.gridPanel.Controls.Add(Me.lblSem2)
        Me.gridPanel.Controls.Add(Me.fpGrid2)
        Me.gridPanel.Controls.Add(Me.fpGrid)
        Me.gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPanel.Name = "gridPanel"
        Me.gridPanel.Padding = New System.Windows.Forms.Padding(10, 4, 10, 4)
        '
        'fpGrid
        '
        Me.fpGrid.Name = "fpGrid"
        Me.fpGrid.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpGrid_Sheet1})
        '
        'fpGrid_Sheet1
        '
        Me.fpGrid_Sheet1.Reset()
        Me.fpGrid_Sheet1.SheetName = "Sheet1"
        '
        'pnlSide
        '
        Me.pnlSide.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.pnlSide.Controls.Add(Me.lstTeachers)
        Me.pnlSide.Controls.Add(Me.pnlSemPick)
        '
        'pnlSemPick
        '
        Me.pnlSemPick.BackColor = System.Drawing.Color.FromArgb(CType(CType(24, Byte), Integer), CType(CType(48, Byte), Integer), CType(CType(88, Byte), Integer))
        Me.pnlSemPick.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlSemPick.Height = 44
        Me.pnlSemPick.Name = "pnlSemPick"
        Me.pnlSemPick.Controls.Add(Me.chkShowSem1)
        Me.pnlSemPick.Controls.Add(Me.chkShowSem2)
        '
        'chkShowSem1
        '
        Me.chkShowSem1.AutoSize = True
        Me.chkShowSem1.Checked = True
        Me.chkShowSem1.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.chkShowSem1.ForeColor = System.Drawing.Color.White
        Me.chkShowSem1.BackColor = System.Drawing.Color.Transparent
        Me.chkShowSem1.Location = New System.Drawing.Point(16, 11)
        Me.chkShowSem1.Name = "chkShowSem1"
        Me.chkShowSem1.Text = "1학기"
        Me.chkShowSem1.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'chkShowSem2
        '
        Me.chkShowSem2.AutoSize = True
        Me.chkShowSem2.Checked = True
        Me.chkShowSem2.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.chkShowSem2.ForeColor = System.Drawing.Color.White
        Me.chkShowSem2.BackColor = System.Drawing.Color.Transparent
        Me.chkShowSem2.Location = New System.Drawing.Point(96, 11)
        Me.chkShowSem2.Name = "chkShowSem2"
        Me.chkShowSem2.Text = "2학기"
        Me.chkShowSem2.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'pnlSide
        '
        Me.pnlSide.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlSide.Name = "pnlSide"
        Me.pnlSide.Padding = New System.Windows.Forms.Padding(0, 18, 0, 8)
        Me.pnlSide.Width = 240
        '
        'lstTeachers
        '
        Me.lstTeachers.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.lstTeachers.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lstTeachers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTeachers.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lstTeachers.ItemHeight = 64
        Me.lstTeachers.Name = "lstTeachers"
        '
        'pnlInfo
        '
        Me.pnlInfo.BackColor = System.Drawing.Color.White
        Me.pnlInfo.Controls.Add(Me.lblInfoMain)
        Me.pnlInfo.Controls.Add(Me.btnAllocDetail)
        Me.pnlInfo.Controls.Add(Me.lblHakkiNow)
        Me.pnlInfo.Controls.Add(Me.btnQuery)
        Me.pnlInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlInfo.Height = 56
        Me.pnlInfo.Name = "pnlInfo"
        '
        'lblInfoMain
        '
        Me.lblInfoMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfoMain.Name = "lblInfoMain"
        Me.lblInfoMain.Padding = New System.Windows.Forms.Padding(240, 0, 8, 0)
        Me.lblInfoMain.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnAllocDetail
        '
        Me.btnAllocDetail.Location = New System.Drawing.Point(104, 11)
        Me.btnAllocDetail.Size = New System.Drawing.Size(120, 32)
        Me.btnAllocDetail.Name = "btnAllocDetail"
        Me.btnAllocDetail.Text = "배당 자세히 ▾"
        Me.btnAllocDetail.Width = 130
        '
        'lblHakkiNow
        '
        Me.lblHakkiNow.AutoSize = False
        Me.lblHakkiNow.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(110, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.lblHakkiNow.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblHakkiNow.ForeColor = System.Drawing.Color.White
        Me.lblHakkiNow.Location = New System.Drawing.Point(246, 11)
        Me.lblHakkiNow.Name = "lblHakkiNow"
        Me.lblHakkiNow.Size = New System.Drawing.Size(150, 32)
        Me.lblHakkiNow.Text = "지금 편집  1학기"
        Me.lblHakkiNow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'fpGrid2
        '
        Me.fpGrid2.Name = "fpGrid2"
        Me.fpGrid2.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpGrid2_Sheet1})
        '
        'fpGrid2_Sheet1
        '
        Me.fpGrid2_Sheet1.Reset()
        Me.fpGrid2_Sheet1.SheetName = "Sheet1"
        '
        'lblSem1
        '
        Me.lblSem1.Name = "lblSem1"
        Me.lblSem1.Text = "1학기"
        Me.lblSem1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSem2
        '
        Me.lblSem2.Name = "lblSem2"
        Me.lblSem2.Text = "2학기"
        Me.lblSem2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'summaryPanel
        '
        Me.summaryPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.summaryPanel.Controls.Add(Me.fpSummary)
        Me.summaryPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.summaryPanel.Name = "summaryPanel"
        Me.summaryPanel.Padding = New System.Windows.Forms.Padding(16, 4, 16, 4)
        Me.summaryPanel.Size = New System.Drawing.Size(1300, 82)
        '
        'fpSummary
        '
        Me.fpSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSummary.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.fpSummary.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpSummary.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpSummary.Name = "fpSummary"
        Me.fpSummary.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpSummary_Sheet1})
        '
        'fpSummary_Sheet1
        '
        Me.fpSummary_Sheet1.Reset()
        Me.fpSummary_Sheet1.SheetName = "Sheet1"
        '
        'lblSummary
        '
        Me.lblSummary.Name = "lblSummary"
        Me.lblSummary.Visible = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1300, 28)
        '
        'footerLabel
        '
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(24, 0, 0, 0)
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  전담 기본시간표"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'JeondamBasicTukForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1820, 1060)
        Me.Controls.Add(Me.gridPanel)
        Me.Controls.Add(Me.btnBar)
        Me.Controls.Add(Me.listPanel)
        Me.Controls.Add(Me.pnlInfo)
        Me.Controls.Add(Me.toolPanel)
        Me.Controls.Add(Me.summaryPanel)
        Me.Controls.Add(Me.pnlSide)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(1300, 720)
        Me.Name = "JeondamBasicTukForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EASYEDU 교육과정 2026 - 전담 기본시간표"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.toolPanel.ResumeLayout(False)
        Me.toolPanel.PerformLayout()
        CType(Me.cboHakki.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.listPanel.ResumeLayout(False)
        CType(Me.fpList_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.btnBar.ResumeLayout(False)
        Me.btnBar.PerformLayout()
        Me.gridPanel.ResumeLayout(False)
        CType(Me.fpGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpGrid, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpGrid2_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSummary_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.summaryPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
