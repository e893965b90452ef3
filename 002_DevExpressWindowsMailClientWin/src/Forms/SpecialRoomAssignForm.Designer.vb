Namespace Forms
Partial Class SpecialRoomAssignForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.cboHakki = New System.Windows.Forms.ComboBox()
        Me.cboRoomFilter = New System.Windows.Forms.ComboBox()
        Me.chkDetail = New System.Windows.Forms.CheckBox()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.btnClearAll = New System.Windows.Forms.Button()
        Me.btnCheck = New System.Windows.Forms.Button()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.gridHost = New System.Windows.Forms.Panel()
        Me.fpAssign = New FarPoint.Win.Spread.FpSpread()
        Me.fpAssign_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.helpPanel = New System.Windows.Forms.Panel()
        Me.helpLabel = New System.Windows.Forms.Label()
        Me.helpExample = New System.Windows.Forms.Label()
        Me.helpGreen = New System.Windows.Forms.Label()
        Me.helpAfter = New System.Windows.Forms.Label()
        Me.helpDupTitle = New System.Windows.Forms.Label()
        Me.helpDupSwatch = New System.Windows.Forms.Panel()
        Me.helpDupText = New System.Windows.Forms.Label()
        Me.helpBusySwatch = New System.Windows.Forms.Panel()
        Me.helpTimeSwatch = New System.Windows.Forms.Panel()
        Me.helpTimeText = New System.Windows.Forms.Label()
        Me.helpBusyText = New System.Windows.Forms.Label()
        Me.helpFoot = New System.Windows.Forms.Label()
        Me.cboYear = New System.Windows.Forms.ComboBox()
        Me.lblYearCap = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.gridHost.SuspendLayout()
        CType(Me.fpAssign, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpAssign_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnLoad)
        Me.headerPanel.Controls.Add(Me.btnHwp)
        Me.headerPanel.Controls.Add(Me.btnClearAll)
        Me.headerPanel.Controls.Add(Me.btnRestore)
        Me.headerPanel.Controls.Add(Me.chkDetail)
        Me.headerPanel.Controls.Add(Me.cboRoomFilter)
        Me.headerPanel.Controls.Add(Me.cboYear)
        Me.headerPanel.Controls.Add(Me.btnCheck)
        Me.headerPanel.Controls.Add(Me.cboHakki)
        Me.headerPanel.Controls.Add(Me.lblSubtitle)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1000, 100)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(26, 14)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "특별실 전체 배정"
        Me.lblTitle.TabIndex = 0
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lblSubtitle.Location = New System.Drawing.Point(28, 52)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = ""
        Me.lblSubtitle.Visible = False
        Me.lblSubtitle.TabIndex = 1
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.White
        Me.btnHwp.Location = New System.Drawing.Point(934, 12)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(116, 36)
        Me.btnHwp.TabIndex = 6
        Me.btnHwp.Text = "한글 변환"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'cboHakki
        '
        Me.cboHakki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHakki.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cboHakki.Location = New System.Drawing.Point(330, 55)
        Me.cboHakki.Name = "cboHakki"
        Me.cboHakki.Size = New System.Drawing.Size(96, 33)
        Me.cboHakki.TabIndex = 2
        '
        'cboYear
        '
        Me.cboYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboYear.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.cboYear.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.cboYear.Location = New System.Drawing.Point(26, 56)
        Me.cboYear.Name = "cboYear"
        Me.cboYear.Size = New System.Drawing.Size(126, 31)
        Me.cboYear.TabIndex = 9
        '
        'cboRoomFilter
        '
        Me.cboRoomFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRoomFilter.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cboRoomFilter.Location = New System.Drawing.Point(164, 56)
        Me.cboRoomFilter.Name = "cboRoomFilter"
        Me.cboRoomFilter.Size = New System.Drawing.Size(150, 31)
        Me.cboRoomFilter.TabIndex = 10
        '
        'chkDetail
        '
        Me.chkDetail.AutoSize = True
        Me.chkDetail.Checked = True
        Me.chkDetail.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkDetail.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chkDetail.ForeColor = System.Drawing.Color.White
        Me.chkDetail.Location = New System.Drawing.Point(444, 61)
        Me.chkDetail.Name = "chkDetail"
        Me.chkDetail.Text = "전담교사 표시"
        Me.chkDetail.TabIndex = 11
        '
        'btnRestore
        '
        Me.btnRestore.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnRestore.FlatAppearance.BorderSize = 0
        Me.btnRestore.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRestore.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnRestore.ForeColor = System.Drawing.Color.White
        Me.btnRestore.Location = New System.Drawing.Point(700, 55)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(160, 33)
        Me.btnRestore.TabIndex = 12
        Me.btnRestore.Text = "1학기 자료 불러오기"
        Me.btnRestore.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRestore.UseVisualStyleBackColor = False
        Me.btnRestore.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRestore.Visible = False
        '
        'btnClearAll
        '
        Me.btnClearAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(42, Byte), Integer), CType(CType(42, Byte), Integer))
        Me.btnClearAll.FlatAppearance.BorderSize = 0
        Me.btnClearAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClearAll.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnClearAll.ForeColor = System.Drawing.Color.White
        Me.btnClearAll.Location = New System.Drawing.Point(596, 55)
        Me.btnClearAll.Name = "btnClearAll"
        Me.btnClearAll.Size = New System.Drawing.Size(84, 33)
        Me.btnClearAll.TabIndex = 13
        Me.btnClearAll.Text = "초기화"
        Me.btnClearAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClearAll.UseVisualStyleBackColor = False
        Me.btnClearAll.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCheck
        '
        Me.btnCheck.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCheck.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnCheck.FlatAppearance.BorderSize = 0
        Me.btnCheck.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCheck.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnCheck.ForeColor = System.Drawing.Color.White
        Me.btnCheck.Location = New System.Drawing.Point(678, 12)
        Me.btnCheck.Name = "btnCheck"
        Me.btnCheck.Size = New System.Drawing.Size(128, 36)
        Me.btnCheck.TabIndex = 3
        Me.btnCheck.Text = "겹침 검사"
        Me.btnCheck.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCheck.UseVisualStyleBackColor = False
        Me.btnCheck.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnLoad
        '
        Me.btnLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoad.BackColor = System.Drawing.Color.White
        Me.btnLoad.FlatAppearance.BorderSize = 0
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoad.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnLoad.Location = New System.Drawing.Point(818, 12)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(104, 36)
        Me.btnLoad.TabIndex = 4
        Me.btnLoad.Text = "🔄  조회"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoad.UseVisualStyleBackColor = False
        Me.btnLoad.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'gridHost
        '
        Me.gridHost.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.gridHost.Controls.Add(Me.fpAssign)
        Me.gridHost.Controls.Add(Me.helpPanel)
        Me.gridHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridHost.Location = New System.Drawing.Point(0, 82)
        Me.gridHost.Name = "gridHost"
        Me.gridHost.Padding = New System.Windows.Forms.Padding(14, 6, 14, 6)
        Me.gridHost.Size = New System.Drawing.Size(1000, 630)
        Me.gridHost.TabIndex = 1
        '
        'fpAssign
        '
        Me.fpAssign.AccessibleDescription = "fpAssign"
        Me.fpAssign.BackColor = System.Drawing.Color.White
        Me.fpAssign.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpAssign.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpAssign.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpAssign.Name = "fpAssign"
        Me.fpAssign.TabIndex = 0
        '
        'fpAssign_Sheet1
        '
        Me.fpAssign_Sheet1.Reset()
        Me.fpAssign_Sheet1.SheetName = "Sheet1"
        Me.fpAssign_Sheet1.RowCount = 1
        Me.fpAssign_Sheet1.ColumnCount = 7
        Me.fpAssign_Sheet1.FrozenRowCount = 1
        Me.fpAssign_Sheet1.FrozenColumnCount = 2
        Me.fpAssign_Sheet1.ColumnHeader.Visible = False
        Me.fpAssign_Sheet1.RowHeader.Visible = False
        Me.fpAssign_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpAssign_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.fpAssign_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpAssign.Sheets.Clear()
        Me.fpAssign.Sheets.Add(Me.fpAssign_Sheet1)
        '
        'lblNote
        '
        Me.lblNote.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblNote.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblNote.Location = New System.Drawing.Point(0, 712)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.lblNote.Size = New System.Drawing.Size(1000, 30)
        Me.lblNote.TabIndex = 2
        Me.lblNote.Text = "* 같은 특별실은 동시사용 수만큼 줄로 나옵니다"
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'helpPanel
        '
        Me.helpPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.helpPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.helpPanel.Controls.Add(Me.helpFoot)
        Me.helpPanel.Controls.Add(Me.helpBusyText)
        Me.helpPanel.Controls.Add(Me.helpBusySwatch)
        Me.helpPanel.Controls.Add(Me.helpTimeSwatch)
        Me.helpPanel.Controls.Add(Me.helpTimeText)
        Me.helpPanel.Controls.Add(Me.helpDupText)
        Me.helpPanel.Controls.Add(Me.helpDupSwatch)
        Me.helpPanel.Controls.Add(Me.helpDupTitle)
        Me.helpPanel.Controls.Add(Me.helpAfter)
        Me.helpPanel.Controls.Add(Me.helpGreen)
        Me.helpPanel.Controls.Add(Me.helpExample)
        Me.helpPanel.Controls.Add(Me.helpLabel)
        Me.helpPanel.Dock = System.Windows.Forms.DockStyle.Right
        Me.helpPanel.Name = "helpPanel"
        Me.helpPanel.Padding = New System.Windows.Forms.Padding(14, 12, 12, 12)
        Me.helpPanel.Size = New System.Drawing.Size(320, 618)
        Me.helpPanel.TabIndex = 2
        '
        'helpLabel
        '
        Me.helpLabel.AutoSize = True
        Me.helpLabel.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.helpLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.helpLabel.Location = New System.Drawing.Point(14, 10)
        Me.helpLabel.Name = "helpLabel"
        Me.helpLabel.TabIndex = 0
        Me.helpLabel.Text = "■ 입력 방법 (더블클릭 · 엔터)"
        '
        'helpExample
        '
        Me.helpExample.AutoSize = True
        Me.helpExample.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.helpExample.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(119, Byte), Integer), CType(CType(189, Byte), Integer))
        Me.helpExample.Location = New System.Drawing.Point(34, 38)
        Me.helpExample.Name = "helpExample"
        Me.helpExample.TabIndex = 1
        Me.helpExample.Text = "3학년 1반   →   3-1" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3학년 사랑반  →  3-사랑"
        '
        'helpGreen
        '
        Me.helpGreen.AutoSize = True
        Me.helpGreen.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.helpGreen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.helpGreen.Location = New System.Drawing.Point(34, 84)
        Me.helpGreen.Name = "helpGreen"
        Me.helpGreen.TabIndex = 2
        Me.helpGreen.Text = "녹색 글씨 = 전담 시간" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(전담 시간표에서 수정 가능)"
        '
        'helpAfter
        '
        Me.helpAfter.AutoSize = True
        Me.helpAfter.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.helpAfter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.helpAfter.Location = New System.Drawing.Point(14, 132)
        Me.helpAfter.Name = "helpAfter"
        Me.helpAfter.TabIndex = 3
        Me.helpAfter.Text = "■ 6~8교시 = 방과후 활용 가능"
        '
        'helpDupTitle
        '
        Me.helpDupTitle.AutoSize = True
        Me.helpDupTitle.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.helpDupTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.helpDupTitle.Location = New System.Drawing.Point(14, 166)
        Me.helpDupTitle.Name = "helpDupTitle"
        Me.helpDupTitle.TabIndex = 4
        Me.helpDupTitle.Text = "■ 색으로 알려 드립니다"
        '
        'helpDupSwatch
        '
        Me.helpDupSwatch.BackColor = System.Drawing.Color.Yellow
        Me.helpDupSwatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.helpDupSwatch.Location = New System.Drawing.Point(34, 198)
        Me.helpDupSwatch.Name = "helpDupSwatch"
        Me.helpDupSwatch.Size = New System.Drawing.Size(22, 20)
        Me.helpDupSwatch.TabIndex = 5
        '
        'helpDupText
        '
        Me.helpDupText.AutoSize = False
        Me.helpDupText.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.helpDupText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.helpDupText.Location = New System.Drawing.Point(64, 194)
        Me.helpDupText.Size = New System.Drawing.Size(232, 70)
        Me.helpDupText.Name = "helpDupText"
        Me.helpDupText.TabIndex = 6
        Me.helpDupText.Text = "한 반이 같은 시간에" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "두 장소의 특별실에" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "들어가 있습니다"
        '
        'helpBusySwatch
        '
        Me.helpBusySwatch.BackColor = System.Drawing.Color.GreenYellow
        Me.helpBusySwatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.helpBusySwatch.Location = New System.Drawing.Point(34, 264)
        Me.helpBusySwatch.Name = "helpBusySwatch"
        Me.helpBusySwatch.Size = New System.Drawing.Size(22, 20)
        Me.helpBusySwatch.TabIndex = 7
        '
        'helpTimeSwatch
        '
        Me.helpTimeSwatch.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.helpTimeSwatch.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.helpTimeSwatch.Location = New System.Drawing.Point(34, 314)
        Me.helpTimeSwatch.Name = "helpTimeSwatch"
        Me.helpTimeSwatch.Size = New System.Drawing.Size(22, 20)
        Me.helpTimeSwatch.TabIndex = 10
        '
        'helpTimeText
        '
        Me.helpTimeText.AutoSize = False
        Me.helpTimeText.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.helpTimeText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.helpTimeText.Location = New System.Drawing.Point(64, 310)
        Me.helpTimeText.Size = New System.Drawing.Size(232, 48)
        Me.helpTimeText.Name = "helpTimeText"
        Me.helpTimeText.TabIndex = 11
        Me.helpTimeText.Text = "다른 학년과 시각이 겹칩니다" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(학년마다 교시 시각이 다릅니다)"
        '
        'helpBusyText
        '
        Me.helpBusyText.AutoSize = False
        Me.helpBusyText.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.helpBusyText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.helpBusyText.Location = New System.Drawing.Point(64, 260)
        Me.helpBusyText.Size = New System.Drawing.Size(232, 48)
        Me.helpBusyText.Name = "helpBusyText"
        Me.helpBusyText.TabIndex = 8
        Me.helpBusyText.Text = "그 반은 이 시간에" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "전담 수업을 받습니다"
        '
        'helpFoot
        '
        Me.helpFoot.AutoSize = True
        Me.helpFoot.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.helpFoot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(43, Byte), Integer))
        Me.helpFoot.Location = New System.Drawing.Point(14, 396)
        Me.helpFoot.MaximumSize = New System.Drawing.Size(280, 0)
        Me.helpFoot.Name = "helpFoot"
        Me.helpFoot.TabIndex = 9
        Me.helpFoot.Text = "전담시간표·특별실 현황은 우리학교 일정관리 프로그램에서 확인할 수 있습니다."
        Me.helpFoot.Visible = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnUndo)
        Me.footerPanel.Controls.Add(Me.btnSave)
        Me.footerPanel.Controls.Add(Me.lblStatus)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 742)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1000, 58)
        Me.footerPanel.TabIndex = 3
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(22, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(600, 58)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = ""
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblStatus.AutoEllipsis = True
        '
        'btnUndo
        '
        Me.btnUndo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnUndo.BackColor = System.Drawing.Color.White
        Me.btnUndo.FlatAppearance.BorderSize = 1
        Me.btnUndo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(185, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnUndo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUndo.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnUndo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnUndo.Location = New System.Drawing.Point(722, 10)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(110, 40)
        Me.btnUndo.Text = "↺  자료복구"
        Me.btnUndo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUndo.UseVisualStyleBackColor = False
        Me.btnUndo.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(61, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSave.Location = New System.Drawing.Point(856, 10)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(122, 40)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "💾  저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'SpecialRoomAssignForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1400, 800)
        Me.Controls.Add(Me.gridHost)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "SpecialRoomAssignForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "특별실 전체 배정"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.gridHost.ResumeLayout(False)
        CType(Me.fpAssign, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpAssign_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents cboHakki As System.Windows.Forms.ComboBox
    Friend WithEvents cboRoomFilter As System.Windows.Forms.ComboBox
    Friend WithEvents chkDetail As System.Windows.Forms.CheckBox
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    Friend WithEvents btnClearAll As System.Windows.Forms.Button
    Friend WithEvents btnCheck As System.Windows.Forms.Button

End Class
End Namespace
