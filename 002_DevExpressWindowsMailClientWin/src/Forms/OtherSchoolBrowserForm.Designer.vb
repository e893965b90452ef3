Namespace Forms

    Partial Public Class OtherSchoolBrowserForm
        Inherits EduXtraForm

        Private components As System.ComponentModel.IContainer = Nothing

        Friend WithEvents headerPanel As System.Windows.Forms.Panel
        Friend WithEvents headerLabel As System.Windows.Forms.Label
        Friend WithEvents filterPanel As System.Windows.Forms.Panel
        Friend WithEvents lblSido As System.Windows.Forms.Label
        Friend WithEvents cboSido As System.Windows.Forms.ComboBox
        Friend WithEvents lblSchoolSearch As System.Windows.Forms.Label
        Friend WithEvents txtSchool As System.Windows.Forms.TextBox
        Friend WithEvents chkNationwide As System.Windows.Forms.CheckBox
        Friend WithEvents btnSearch As System.Windows.Forms.Button
        Friend WithEvents btnStat As System.Windows.Forms.Button ' "전국 행사 통계" / "학교 자료 보기"
        Friend WithEvents cboMonth As System.Windows.Forms.ComboBox ' 월선택 (기본 전체 달)
        Friend WithEvents cboGrade As System.Windows.Forms.ComboBox ' 학년행사 — 상단 학년 선택 콤보
        Friend WithEvents lblInfo As System.Windows.Forms.Label
        Friend WithEvents mainPanel As System.Windows.Forms.Panel
        Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
        Friend WithEvents dgvSchools As System.Windows.Forms.DataGridView
        Friend WithEvents dgvPreview As System.Windows.Forms.DataGridView
        Friend WithEvents toolbarPanel As System.Windows.Forms.Panel
        Friend WithEvents btnPrev As System.Windows.Forms.Button
        Friend WithEvents btnNext As System.Windows.Forms.Button
        Friend WithEvents btnApplySel As System.Windows.Forms.Button
        Friend WithEvents btnApplyAll As System.Windows.Forms.Button
        Friend WithEvents btnClose As System.Windows.Forms.Button
        Friend WithEvents footerPanel As System.Windows.Forms.Panel
        Friend WithEvents lblStatus As System.Windows.Forms.Label
        Friend WithEvents lblCount As System.Windows.Forms.Label

        Protected Overloads Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.headerLabel = New System.Windows.Forms.Label()
            Me.filterPanel = New System.Windows.Forms.Panel()
            Me.lblSido = New System.Windows.Forms.Label()
            Me.cboSido = New System.Windows.Forms.ComboBox()
            Me.lblSchoolSearch = New System.Windows.Forms.Label()
            Me.txtSchool = New System.Windows.Forms.TextBox()
            Me.chkNationwide = New System.Windows.Forms.CheckBox()
            Me.btnSearch = New System.Windows.Forms.Button()
            Me.btnStat = New System.Windows.Forms.Button()
            Me.cboMonth = New System.Windows.Forms.ComboBox()
            Me.cboGrade = New System.Windows.Forms.ComboBox()
            Me.lblInfo = New System.Windows.Forms.Label()
            Me.mainPanel = New System.Windows.Forms.Panel()
            Me.splitMain = New System.Windows.Forms.SplitContainer()
            Me.dgvSchools = New System.Windows.Forms.DataGridView()
            Me.dgvPreview = New System.Windows.Forms.DataGridView()
            Me.toolbarPanel = New System.Windows.Forms.Panel()
            Me.btnPrev = New System.Windows.Forms.Button()
            Me.btnNext = New System.Windows.Forms.Button()
            Me.btnApplySel = New System.Windows.Forms.Button()
            Me.btnApplyAll = New System.Windows.Forms.Button()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.footerPanel = New System.Windows.Forms.Panel()
            Me.lblStatus = New System.Windows.Forms.Label()
            Me.lblCount = New System.Windows.Forms.Label()
            Me.headerPanel.SuspendLayout()
            Me.filterPanel.SuspendLayout()
            Me.mainPanel.SuspendLayout()
            CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.splitMain.Panel1.SuspendLayout()
            Me.splitMain.Panel2.SuspendLayout()
            Me.splitMain.SuspendLayout()
            CType(Me.dgvSchools, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.dgvPreview, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.toolbarPanel.SuspendLayout()
            Me.footerPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'headerPanel
            '
            Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.headerPanel.Controls.Add(Me.headerLabel)
            Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.headerPanel.Location = New System.Drawing.Point(0, 0)
            Me.headerPanel.Name = "headerPanel"
            Me.headerPanel.Size = New System.Drawing.Size(1020, 62)
            Me.headerPanel.TabIndex = 0
            '
            'headerLabel
            '
            Me.headerLabel.AutoSize = True
            Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
            Me.headerLabel.ForeColor = System.Drawing.Color.White
            Me.headerLabel.Location = New System.Drawing.Point(14, 14)
            Me.headerLabel.Name = "headerLabel"
            Me.headerLabel.Size = New System.Drawing.Size(300, 30)
            Me.headerLabel.TabIndex = 0
            Me.headerLabel.Text = "다른 학교 자료 참고"
            '
            'filterPanel
            '
            Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
            Me.filterPanel.Controls.Add(Me.lblInfo)
            Me.filterPanel.Controls.Add(Me.btnStat)
            Me.filterPanel.Controls.Add(Me.cboMonth)
            Me.filterPanel.Controls.Add(Me.cboGrade)
            Me.filterPanel.Controls.Add(Me.btnSearch)
            Me.filterPanel.Controls.Add(Me.txtSchool)
            Me.filterPanel.Controls.Add(Me.lblSchoolSearch)
            Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.filterPanel.Location = New System.Drawing.Point(0, 62)
            Me.filterPanel.Name = "filterPanel"
            Me.filterPanel.Size = New System.Drawing.Size(1020, 52)
            Me.filterPanel.TabIndex = 1
            '
            'lblSido
            '
            Me.lblSido.AutoSize = True
            Me.lblSido.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
            Me.lblSido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
            Me.lblSido.Location = New System.Drawing.Point(16, 16)
            Me.lblSido.Name = "lblSido"
            Me.lblSido.Size = New System.Drawing.Size(38, 19)
            Me.lblSido.TabIndex = 0
            Me.lblSido.Text = "시도"
            '
            'cboSido
            '
            Me.cboSido.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboSido.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.cboSido.Location = New System.Drawing.Point(60, 13)
            Me.cboSido.Name = "cboSido"
            Me.cboSido.Size = New System.Drawing.Size(110, 26)
            Me.cboSido.TabIndex = 1
            '
            'lblSchoolSearch
            '
            Me.lblSchoolSearch.AutoSize = True
            Me.lblSchoolSearch.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
            Me.lblSchoolSearch.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
            Me.lblSchoolSearch.Location = New System.Drawing.Point(16, 16)
            Me.lblSchoolSearch.Name = "lblSchoolSearch"
            Me.lblSchoolSearch.Size = New System.Drawing.Size(60, 19)
            Me.lblSchoolSearch.TabIndex = 2
            Me.lblSchoolSearch.Text = "행사검색"
            '
            'txtSchool
            '
            Me.txtSchool.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.txtSchool.Location = New System.Drawing.Point(82, 13)
            Me.txtSchool.Name = "txtSchool"
            Me.txtSchool.Size = New System.Drawing.Size(180, 25)
            Me.txtSchool.TabIndex = 3
            '
            'chkNationwide
            '
            Me.chkNationwide.AutoSize = True
            Me.chkNationwide.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.chkNationwide.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
            Me.chkNationwide.Location = New System.Drawing.Point(426, 16)
            Me.chkNationwide.Name = "chkNationwide"
            Me.chkNationwide.Size = New System.Drawing.Size(74, 21)
            Me.chkNationwide.TabIndex = 4
            Me.chkNationwide.Text = "전국"
            Me.chkNationwide.UseVisualStyleBackColor = True
            '
            'btnSearch
            '
            Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnSearch.FlatAppearance.BorderSize = 0
            Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnSearch.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnSearch.ForeColor = System.Drawing.Color.White
            Me.btnSearch.Location = New System.Drawing.Point(276, 11)
            Me.btnSearch.Name = "btnSearch"
            Me.btnSearch.Size = New System.Drawing.Size(110, 30)
            Me.btnSearch.TabIndex = 5
            Me.btnSearch.Text = "사례 찾기"
            Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnSearch.UseVisualStyleBackColor = False
            Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
            '
            'btnStat
            '
            Me.btnStat.BackColor = System.Drawing.Color.White
            Me.btnStat.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnStat.FlatAppearance.BorderSize = 1
            Me.btnStat.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnStat.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnStat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnStat.Location = New System.Drawing.Point(396, 11)
            Me.btnStat.Name = "btnStat"
            Me.btnStat.Size = New System.Drawing.Size(150, 30)
            Me.btnStat.TabIndex = 7
            Me.btnStat.Text = "📊 전국 행사 통계"
            Me.btnStat.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnStat.UseVisualStyleBackColor = False
            Me.btnStat.Cursor = System.Windows.Forms.Cursors.Hand
            '
            'cboGrade
            '
            Me.cboGrade.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboGrade.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.cboGrade.Location = New System.Drawing.Point(658, 13)
            Me.cboGrade.Name = "cboGrade"
            Me.cboGrade.Size = New System.Drawing.Size(90, 26)
            Me.cboGrade.TabIndex = 9
            Me.cboGrade.Visible = False
            '
            'cboMonth
            '
            Me.cboMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboMonth.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.cboMonth.Location = New System.Drawing.Point(554, 13)
            Me.cboMonth.Name = "cboMonth"
            Me.cboMonth.Size = New System.Drawing.Size(96, 26)
            Me.cboMonth.TabIndex = 8
            Me.cboMonth.Visible = False
            '
            'lblInfo
            '
            Me.lblInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lblInfo.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
            Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.lblInfo.Location = New System.Drawing.Point(700, 16)
            Me.lblInfo.Name = "lblInfo"
            Me.lblInfo.Size = New System.Drawing.Size(308, 22)
            Me.lblInfo.TabIndex = 6
            Me.lblInfo.Text = ""
            Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            '
            'mainPanel
            '
            Me.mainPanel.BackColor = System.Drawing.Color.White
            Me.mainPanel.Controls.Add(Me.splitMain)
            Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.mainPanel.Location = New System.Drawing.Point(0, 114)
            Me.mainPanel.Name = "mainPanel"
            Me.mainPanel.Padding = New System.Windows.Forms.Padding(1)
            Me.mainPanel.Size = New System.Drawing.Size(1020, 486)
            Me.mainPanel.TabIndex = 2
            '
            'splitMain  —  왼쪽: 학교 목록, 오른쪽: 자료 미리보기
            '
            Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
            Me.splitMain.Location = New System.Drawing.Point(1, 1)
            Me.splitMain.Name = "splitMain"
            Me.splitMain.Panel1.Controls.Add(Me.dgvSchools)
            Me.splitMain.Panel1.Padding = New System.Windows.Forms.Padding(0, 0, 4, 0)
            Me.splitMain.Panel2.Controls.Add(Me.dgvPreview)
            Me.splitMain.Size = New System.Drawing.Size(1018, 484)
            Me.splitMain.SplitterDistance = 340
            Me.splitMain.SplitterWidth = 6
            Me.splitMain.TabIndex = 0
            '
            'dgvSchools  —  학교 목록
            '
            Me.dgvSchools.AllowUserToAddRows = False
            Me.dgvSchools.AllowUserToDeleteRows = False
            Me.dgvSchools.AllowUserToResizeRows = False
            Me.dgvSchools.BackgroundColor = System.Drawing.Color.White
            Me.dgvSchools.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.dgvSchools.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            Me.dgvSchools.Dock = System.Windows.Forms.DockStyle.Fill
            Me.dgvSchools.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
            Me.dgvSchools.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.dgvSchools.MultiSelect = False
            Me.dgvSchools.Name = "dgvSchools"
            Me.dgvSchools.ReadOnly = True
            Me.dgvSchools.RowHeadersVisible = False
            Me.dgvSchools.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dgvSchools.TabIndex = 0
            '
            'dgvPreview  —  미리보기
            '
            Me.dgvPreview.AllowUserToAddRows = False
            Me.dgvPreview.AllowUserToDeleteRows = False
            Me.dgvPreview.AllowUserToResizeRows = False
            Me.dgvPreview.BackgroundColor = System.Drawing.Color.White
            Me.dgvPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.dgvPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            Me.dgvPreview.Dock = System.Windows.Forms.DockStyle.Fill
            Me.dgvPreview.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
            Me.dgvPreview.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.dgvPreview.Name = "dgvPreview"
            Me.dgvPreview.ReadOnly = True
            Me.dgvPreview.RowHeadersVisible = False
            Me.dgvPreview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
            Me.dgvPreview.TabIndex = 1
            '
            'toolbarPanel
            '
            Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
            Me.toolbarPanel.Controls.Add(Me.btnClose)
            Me.toolbarPanel.Controls.Add(Me.btnApplyAll)
            Me.toolbarPanel.Controls.Add(Me.btnApplySel)
            Me.toolbarPanel.Controls.Add(Me.btnNext)
            Me.toolbarPanel.Controls.Add(Me.btnPrev)
            Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.toolbarPanel.Location = New System.Drawing.Point(0, 600)
            Me.toolbarPanel.Name = "toolbarPanel"
            Me.toolbarPanel.Size = New System.Drawing.Size(1020, 48)
            Me.toolbarPanel.TabIndex = 3
            '
            'btnPrev
            '
            Me.btnPrev.BackColor = System.Drawing.Color.White
            Me.btnPrev.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(210, Byte), Integer))
            Me.btnPrev.FlatAppearance.BorderSize = 1
            Me.btnPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnPrev.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnPrev.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(88, Byte), Integer))
            Me.btnPrev.Location = New System.Drawing.Point(12, 9)
            Me.btnPrev.Name = "btnPrev"
            Me.btnPrev.Size = New System.Drawing.Size(96, 30)
            Me.btnPrev.TabIndex = 0
            Me.btnPrev.Text = "◀ 이전 학교"
            Me.btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnPrev.UseVisualStyleBackColor = False
            Me.btnPrev.Cursor = System.Windows.Forms.Cursors.Hand
            '
            'btnNext
            '
            Me.btnNext.BackColor = System.Drawing.Color.White
            Me.btnNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(210, Byte), Integer))
            Me.btnNext.FlatAppearance.BorderSize = 1
            Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnNext.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnNext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(88, Byte), Integer))
            Me.btnNext.Location = New System.Drawing.Point(112, 9)
            Me.btnNext.Name = "btnNext"
            Me.btnNext.Size = New System.Drawing.Size(96, 30)
            Me.btnNext.TabIndex = 1
            Me.btnNext.Text = "다음 학교 ▶"
            Me.btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnNext.UseVisualStyleBackColor = False
            Me.btnNext.Cursor = System.Windows.Forms.Cursors.Hand
            '
            'btnApplySel
            '
            Me.btnApplySel.BackColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(99, Byte), Integer))
            Me.btnApplySel.FlatAppearance.BorderSize = 0
            Me.btnApplySel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnApplySel.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnApplySel.ForeColor = System.Drawing.Color.White
            Me.btnApplySel.Location = New System.Drawing.Point(258, 9)
            Me.btnApplySel.Name = "btnApplySel"
            Me.btnApplySel.Size = New System.Drawing.Size(190, 30)
            Me.btnApplySel.TabIndex = 2
            Me.btnApplySel.Text = "◀ 선택한 행 담기"
            Me.btnApplySel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnApplySel.UseVisualStyleBackColor = False
            Me.btnApplySel.Cursor = System.Windows.Forms.Cursors.Hand
            '
            'btnApplyAll
            '
            Me.btnApplyAll.BackColor = System.Drawing.Color.White
            Me.btnApplyAll.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(99, Byte), Integer))
            Me.btnApplyAll.FlatAppearance.BorderSize = 1
            Me.btnApplyAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnApplyAll.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnApplyAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(156, Byte), Integer), CType(CType(99, Byte), Integer))
            Me.btnApplyAll.Location = New System.Drawing.Point(456, 9)
            Me.btnApplyAll.Name = "btnApplyAll"
            Me.btnApplyAll.Size = New System.Drawing.Size(120, 30)
            Me.btnApplyAll.TabIndex = 3
            Me.btnApplyAll.Text = "전체 담기"
            Me.btnApplyAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnApplyAll.UseVisualStyleBackColor = False
            Me.btnApplyAll.Cursor = System.Windows.Forms.Cursors.Hand
            '
            'btnClose
            '
            Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnClose.FlatAppearance.BorderSize = 0
            Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnClose.ForeColor = System.Drawing.Color.White
            Me.btnClose.Location = New System.Drawing.Point(940, 9)
            Me.btnClose.Name = "btnClose"
            Me.btnClose.Size = New System.Drawing.Size(70, 30)
            Me.btnClose.TabIndex = 4
            Me.btnClose.Text = "닫기"
            Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnClose.UseVisualStyleBackColor = False
            Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
            '
            'footerPanel
            '
            Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
            Me.footerPanel.Controls.Add(Me.lblCount)
            Me.footerPanel.Controls.Add(Me.lblStatus)
            Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.footerPanel.Location = New System.Drawing.Point(0, 648)
            Me.footerPanel.Name = "footerPanel"
            Me.footerPanel.Size = New System.Drawing.Size(1020, 28)
            Me.footerPanel.TabIndex = 4
            '
            'lblStatus
            '
            Me.lblStatus.AutoSize = False
            Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Regular)
            Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
            Me.lblStatus.Location = New System.Drawing.Point(8, 0)
            Me.lblStatus.Name = "lblStatus"
            Me.lblStatus.Padding = New System.Windows.Forms.Padding(0, 5, 0, 0)
            Me.lblStatus.Size = New System.Drawing.Size(620, 28)
            Me.lblStatus.TabIndex = 0
            Me.lblStatus.Text = "* 다른 학교 자료는 참고용입니다. 고른 행만 내 표 빈칸에 담깁니다(덮어쓰지 않음)."
            '
            'lblCount
            '
            Me.lblCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lblCount.AutoSize = False
            Me.lblCount.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
            Me.lblCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(230, Byte), Integer))
            Me.lblCount.Location = New System.Drawing.Point(630, 0)
            Me.lblCount.Name = "lblCount"
            Me.lblCount.Padding = New System.Windows.Forms.Padding(0, 5, 8, 0)
            Me.lblCount.Size = New System.Drawing.Size(382, 28)
            Me.lblCount.TabIndex = 1
            Me.lblCount.Text = ""
            Me.lblCount.TextAlign = System.Drawing.ContentAlignment.TopRight
            '
            'OtherSchoolBrowserForm
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.ClientSize = New System.Drawing.Size(1020, 676)
            Me.Controls.Add(Me.mainPanel)
            Me.Controls.Add(Me.toolbarPanel)
            Me.Controls.Add(Me.footerPanel)
            Me.Controls.Add(Me.filterPanel)
            Me.Controls.Add(Me.headerPanel)
            Me.MinimumSize = New System.Drawing.Size(820, 520)
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Name = "OtherSchoolBrowserForm"
            Me.Text = "다른 학교 자료 참고"
            Me.headerPanel.ResumeLayout(False)
            Me.headerPanel.PerformLayout()
            Me.filterPanel.ResumeLayout(False)
            Me.filterPanel.PerformLayout()
            Me.mainPanel.ResumeLayout(False)
            Me.splitMain.Panel1.ResumeLayout(False)
            Me.splitMain.Panel2.ResumeLayout(False)
            CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
            Me.splitMain.ResumeLayout(False)
            CType(Me.dgvSchools, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.dgvPreview, System.ComponentModel.ISupportInitialize).EndInit()
            Me.toolbarPanel.ResumeLayout(False)
            Me.footerPanel.ResumeLayout(False)
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
