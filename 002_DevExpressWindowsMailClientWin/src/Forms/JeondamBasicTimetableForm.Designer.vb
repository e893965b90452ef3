Namespace Forms
Partial Class JeondamBasicTimetableForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents teacherListPanel As Panel
    Friend WithEvents lblTeacherListTitle As Label
    Friend WithEvents lstTeachers As ListBox

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents btnHwp As Button
    Friend WithEvents filterPanel As Panel
    Friend WithEvents lblHakki As Label
    Friend WithEvents cboHakki As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblTeacher As Label
    Friend WithEvents cboTeacher As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblGrade As Label
    Friend WithEvents spinGrade As DevExpress.XtraEditors.SpinEdit
    Friend WithEvents btnReload As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSpecialRoom As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnApplyToYear As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnHwpExport As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents mainPanel As Panel
    Friend WithEvents lblGridInfo As Label
    Friend WithEvents fpMain As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpMain_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents summaryPanel As Panel
    Friend WithEvents lblSummaryTitle As Label
    Friend WithEvents fpSummary As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpSummary_Sheet1 As FarPoint.Win.Spread.SheetView

    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnRename As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPrint As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnDownload As DevExpress.XtraEditors.SimpleButton

    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.filterPanel = New System.Windows.Forms.Panel()
        Me.lblHakki = New System.Windows.Forms.Label()
        Me.cboHakki = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblTeacher = New System.Windows.Forms.Label()
        Me.cboTeacher = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblGrade = New System.Windows.Forms.Label()
        Me.spinGrade = New DevExpress.XtraEditors.SpinEdit()
        Me.btnReload = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSpecialRoom = New DevExpress.XtraEditors.SimpleButton()
        Me.btnApplyToYear = New DevExpress.XtraEditors.SimpleButton()
        Me.btnHwpExport = New DevExpress.XtraEditors.SimpleButton()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.lblGridInfo = New System.Windows.Forms.Label()
        Me.fpMain = New FarPoint.Win.Spread.FpSpread()
        Me.fpMain_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.summaryPanel = New System.Windows.Forms.Panel()
        Me.lblSummaryTitle = New System.Windows.Forms.Label()
        Me.fpSummary = New FarPoint.Win.Spread.FpSpread()
        Me.fpSummary_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.btnRename = New DevExpress.XtraEditors.SimpleButton()
        Me.btnPrint = New DevExpress.XtraEditors.SimpleButton()
        Me.btnDownload = New DevExpress.XtraEditors.SimpleButton()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.teacherListPanel = New System.Windows.Forms.Panel()
        Me.lblTeacherListTitle = New System.Windows.Forms.Label()
        Me.lstTeachers = New System.Windows.Forms.ListBox()
        Me.headerPanel.SuspendLayout()
        Me.filterPanel.SuspendLayout()
        CType(Me.cboHakki.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboTeacher.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.spinGrade.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.mainPanel.SuspendLayout()
        CType(Me.fpMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpMain_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.summaryPanel.SuspendLayout()
        CType(Me.fpSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSummary_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolbarPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnHwp)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1320, 62)
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(28, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(400, 62)
        Me.headerLabel.Text = "전담기본시간표 작성"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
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
        Me.btnHwp.Location = New System.Drawing.Point(1262, 4)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(54, 54)
        Me.btnHwp.TabIndex = 1
        Me.btnHwp.Text = "HWP"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        '
        'filterPanel
        '
        Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.filterPanel.Controls.Add(Me.lblHakki)
        Me.filterPanel.Controls.Add(Me.cboHakki)
        Me.filterPanel.Controls.Add(Me.lblTeacher)
        Me.filterPanel.Controls.Add(Me.cboTeacher)
        Me.filterPanel.Controls.Add(Me.lblGrade)
        Me.filterPanel.Controls.Add(Me.spinGrade)
        Me.filterPanel.Controls.Add(Me.btnReload)
        Me.filterPanel.Controls.Add(Me.btnSpecialRoom)
        Me.filterPanel.Controls.Add(Me.btnApplyToYear)
        Me.filterPanel.Controls.Add(Me.btnHwpExport)
        Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.filterPanel.Name = "filterPanel"
        Me.filterPanel.Size = New System.Drawing.Size(1320, 55)
        '
        'lblHakki
        '
        Me.lblHakki.AutoSize = True
        Me.lblHakki.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblHakki.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblHakki.Location = New System.Drawing.Point(20, 15)
        Me.lblHakki.Name = "lblHakki"
        Me.lblHakki.Text = "학기:"
        '
        'cboHakki
        '
        Me.cboHakki.Location = New System.Drawing.Point(62, 11)
        Me.cboHakki.Name = "cboHakki"
        Me.cboHakki.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboHakki.Properties.Items.AddRange(New Object() {"1학기", "2학기"})
        Me.cboHakki.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboHakki.Size = New System.Drawing.Size(90, 28)
        '
        'lblTeacher
        '
        Me.lblTeacher.AutoSize = True
        Me.lblTeacher.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblTeacher.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblTeacher.Location = New System.Drawing.Point(168, 15)
        Me.lblTeacher.Name = "lblTeacher"
        Me.lblTeacher.Text = "전담교사:"
        '
        'cboTeacher
        '
        Me.cboTeacher.Location = New System.Drawing.Point(240, 11)
        Me.cboTeacher.Name = "cboTeacher"
        Me.cboTeacher.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboTeacher.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
        Me.cboTeacher.Size = New System.Drawing.Size(140, 28)
        '
        'lblGrade
        '
        Me.lblGrade.AutoSize = True
        Me.lblGrade.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.lblGrade.Location = New System.Drawing.Point(396, 15)
        Me.lblGrade.Name = "lblGrade"
        Me.lblGrade.Text = "전담학년:"
        '
        'spinGrade
        '
        Me.spinGrade.Location = New System.Drawing.Point(468, 11)
        Me.spinGrade.Name = "spinGrade"
        Me.spinGrade.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.spinGrade.Properties.MaxValue = New Decimal(New Integer() {6, 0, 0, 0})
        Me.spinGrade.Properties.MinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.spinGrade.Properties.IsFloatValue = False
        Me.spinGrade.Properties.Mask.EditMask = "N00"
        Me.spinGrade.Properties.DisplayFormat.FormatString = "{0}학년"
        Me.spinGrade.Properties.DisplayFormat.FormatType = DevExpress.Utils.FormatType.Custom
        Me.spinGrade.Size = New System.Drawing.Size(75, 28)
        Me.spinGrade.EditValue = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'btnReload
        '
        Me.btnReload.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnReload.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnReload.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnReload.Appearance.Options.UseBackColor = True
        Me.btnReload.Appearance.Options.UseFont = True
        Me.btnReload.Appearance.Options.UseForeColor = True
        Me.btnReload.Appearance.Options.UseTextOptions = True
        Me.btnReload.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnReload.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnReload.Location = New System.Drawing.Point(555, 10)
        Me.btnReload.Name = "btnReload"
        Me.btnReload.Size = New System.Drawing.Size(140, 30)
        Me.btnReload.Text = "시간표 불러오기"
        '
        'btnSpecialRoom
        '
        Me.btnSpecialRoom.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSpecialRoom.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnSpecialRoom.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnSpecialRoom.Appearance.Options.UseBackColor = True
        Me.btnSpecialRoom.Appearance.Options.UseFont = True
        Me.btnSpecialRoom.Appearance.Options.UseForeColor = True
        Me.btnSpecialRoom.Appearance.Options.UseTextOptions = True
        Me.btnSpecialRoom.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnSpecialRoom.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnSpecialRoom.Location = New System.Drawing.Point(703, 10)
        Me.btnSpecialRoom.Name = "btnSpecialRoom"
        Me.btnSpecialRoom.Size = New System.Drawing.Size(150, 30)
        Me.btnSpecialRoom.Text = "특별실/전담 관리"
        '
        'btnApplyToYear
        '
        Me.btnApplyToYear.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.btnApplyToYear.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnApplyToYear.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnApplyToYear.Appearance.Options.UseBackColor = True
        Me.btnApplyToYear.Appearance.Options.UseFont = True
        Me.btnApplyToYear.Appearance.Options.UseForeColor = True
        Me.btnApplyToYear.Appearance.Options.UseTextOptions = True
        Me.btnApplyToYear.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnApplyToYear.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnApplyToYear.Location = New System.Drawing.Point(861, 10)
        Me.btnApplyToYear.Name = "btnApplyToYear"
        Me.btnApplyToYear.Size = New System.Drawing.Size(160, 30)
        Me.btnApplyToYear.Text = "연간시간표에 적용"
        '
        'btnHwpExport
        '
        Me.btnHwpExport.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnHwpExport.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnHwpExport.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnHwpExport.Appearance.Options.UseBackColor = True
        Me.btnHwpExport.Appearance.Options.UseFont = True
        Me.btnHwpExport.Appearance.Options.UseForeColor = True
        Me.btnHwpExport.Appearance.Options.UseTextOptions = True
        Me.btnHwpExport.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnHwpExport.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnHwpExport.Location = New System.Drawing.Point(1029, 10)
        Me.btnHwpExport.Name = "btnHwpExport"
        Me.btnHwpExport.Size = New System.Drawing.Size(100, 30)
        Me.btnHwpExport.Text = "HWP 출력"
        '
        'mainPanel
        '
        Me.mainPanel.BackColor = System.Drawing.Color.White
        Me.mainPanel.Controls.Add(Me.fpMain)
        Me.mainPanel.Controls.Add(Me.lblGridInfo)
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Name = "mainPanel"
        '
        'lblGridInfo
        '
        Me.lblGridInfo.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblGridInfo.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblGridInfo.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.lblGridInfo.ForeColor = System.Drawing.Color.White
        Me.lblGridInfo.Name = "lblGridInfo"
        Me.lblGridInfo.Padding = New System.Windows.Forms.Padding(15, 0, 0, 0)
        Me.lblGridInfo.Size = New System.Drawing.Size(1320, 36)
        Me.lblGridInfo.Text = "2026학년도 1학기                       전담 학년                       전담교사:"
        Me.lblGridInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fpMain
        '
        Me.fpMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpMain.Name = "fpMain"
        Me.fpMain.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpMain_Sheet1})
        Me.fpMain.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpMain.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpMain.TabStop = False
        '
        'fpMain_Sheet1
        '
        Me.fpMain_Sheet1.Reset()
        Me.fpMain_Sheet1.SheetName = "Sheet1"
        Me.fpMain_Sheet1.RowCount = 10
        Me.fpMain_Sheet1.ColumnCount = 21
        '
        'summaryPanel
        '
        Me.summaryPanel.BackColor = System.Drawing.Color.White
        Me.summaryPanel.Controls.Add(Me.fpSummary)
        Me.summaryPanel.Controls.Add(Me.lblSummaryTitle)
        Me.summaryPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.summaryPanel.Name = "summaryPanel"
        Me.summaryPanel.Size = New System.Drawing.Size(1650, 130)
        '
        'lblSummaryTitle
        '
        Me.lblSummaryTitle.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSummaryTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblSummaryTitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lblSummaryTitle.ForeColor = System.Drawing.Color.White
        Me.lblSummaryTitle.Padding = New System.Windows.Forms.Padding(15, 6, 0, 6)
        Me.lblSummaryTitle.Size = New System.Drawing.Size(1320, 34)
        Me.lblSummaryTitle.Text = "주당 시간 (요일 x 교시별 카운트)"
        '
        'fpSummary
        '
        Me.fpSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSummary.Name = "fpSummary"
        Me.fpSummary.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpSummary_Sheet1})
        Me.fpSummary.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpSummary.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpSummary.TabStop = False
        '
        'fpSummary_Sheet1
        '
        Me.fpSummary_Sheet1.Reset()
        Me.fpSummary_Sheet1.SheetName = "Sheet1"
        Me.fpSummary_Sheet1.RowCount = 2
        Me.fpSummary_Sheet1.ColumnCount = 6
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Controls.Add(Me.btnRename)
        Me.toolbarPanel.Controls.Add(Me.btnPrint)
        Me.toolbarPanel.Controls.Add(Me.btnDownload)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1320, 50)
        '
        'btnSave
        '
        Me.btnSave.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnSave.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnSave.Appearance.Options.UseBackColor = True
        Me.btnSave.Appearance.Options.UseFont = True
        Me.btnSave.Appearance.Options.UseForeColor = True
        Me.btnSave.Appearance.Options.UseTextOptions = True
        Me.btnSave.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnSave.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.Location = New System.Drawing.Point(1090, 10)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(100, 30)
        Me.btnSave.Text = "저장"
        '
        'btnClose
        '
        Me.btnClose.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnClose.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnClose.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnClose.Appearance.Options.UseBackColor = True
        Me.btnClose.Appearance.Options.UseFont = True
        Me.btnClose.Appearance.Options.UseForeColor = True
        Me.btnClose.Appearance.Options.UseTextOptions = True
        Me.btnClose.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Location = New System.Drawing.Point(1200, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 30)
        Me.btnClose.Text = "닫기"
        '
        'btnRename
        '
        Me.btnRename.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRename.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnRename.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnRename.Appearance.Options.UseBackColor = True
        Me.btnRename.Appearance.Options.UseFont = True
        Me.btnRename.Appearance.Options.UseForeColor = True
        Me.btnRename.Appearance.Options.UseTextOptions = True
        Me.btnRename.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnRename.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnRename.Location = New System.Drawing.Point(20, 10)
        Me.btnRename.Name = "btnRename"
        Me.btnRename.Size = New System.Drawing.Size(160, 30)
        Me.btnRename.Text = "다른 반에 적용"
        '
        'btnPrint
        '
        Me.btnPrint.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnPrint.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnPrint.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Appearance.Options.UseBackColor = True
        Me.btnPrint.Appearance.Options.UseFont = True
        Me.btnPrint.Appearance.Options.UseForeColor = True
        Me.btnPrint.Appearance.Options.UseTextOptions = True
        Me.btnPrint.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnPrint.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnPrint.Location = New System.Drawing.Point(188, 10)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 30)
        Me.btnPrint.Text = "인쇄"
        '
        'btnDownload
        '
        Me.btnDownload.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnDownload.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnDownload.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnDownload.Appearance.Options.UseBackColor = True
        Me.btnDownload.Appearance.Options.UseFont = True
        Me.btnDownload.Appearance.Options.UseForeColor = True
        Me.btnDownload.Appearance.Options.UseTextOptions = True
        Me.btnDownload.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnDownload.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnDownload.Location = New System.Drawing.Point(276, 10)
        Me.btnDownload.Name = "btnDownload"
        Me.btnDownload.Size = New System.Drawing.Size(140, 30)
        Me.btnDownload.Text = "투게더 다운로드"
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1320, 36)
        '
        'footerLabel
        '
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(28, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1320, 36)
        Me.footerLabel.Text = "EASYEDU 교육과정 2026  |  전담기본시간표"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'teacherListPanel
        '
        Me.teacherListPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.teacherListPanel.Controls.Add(Me.lstTeachers)
        Me.teacherListPanel.Controls.Add(Me.lblTeacherListTitle)
        Me.teacherListPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.teacherListPanel.Name = "teacherListPanel"
        Me.teacherListPanel.Padding = New System.Windows.Forms.Padding(8, 6, 8, 8)
        Me.teacherListPanel.Size = New System.Drawing.Size(190, 700)
        '
        'lblTeacherListTitle
        '
        Me.lblTeacherListTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblTeacherListTitle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTeacherListTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblTeacherListTitle.Height = 30
        Me.lblTeacherListTitle.Name = "lblTeacherListTitle"
        Me.lblTeacherListTitle.Text = "전담 명단"
        Me.lblTeacherListTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstTeachers
        '
        Me.lstTeachers.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTeachers.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstTeachers.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.lstTeachers.IntegralHeight = False
        Me.lstTeachers.ItemHeight = 28
        Me.lstTeachers.Name = "lstTeachers"
        '
        'JeondamBasicTimetableForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1650, 900)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.teacherListPanel)
        Me.Controls.Add(Me.summaryPanel)
        Me.Controls.Add(Me.filterPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JeondamBasicTimetableForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 전담기본시간표 작성"
        Me.headerPanel.ResumeLayout(False)
        Me.filterPanel.ResumeLayout(False)
        Me.filterPanel.PerformLayout()
        CType(Me.cboHakki.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboTeacher.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.spinGrade.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.mainPanel.ResumeLayout(False)
        CType(Me.fpMain_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.summaryPanel.ResumeLayout(False)
        CType(Me.fpSummary_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
