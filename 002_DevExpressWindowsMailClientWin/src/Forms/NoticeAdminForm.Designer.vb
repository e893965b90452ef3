Namespace Forms
Partial Class NoticeAdminForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label

    Friend WithEvents toolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents lblScope As System.Windows.Forms.Label
    Friend WithEvents cboScope As System.Windows.Forms.ComboBox
    Friend WithEvents btnNew As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents lblListHdr As System.Windows.Forms.Label
    Friend WithEvents lstNotices As System.Windows.Forms.ListBox

    Friend WithEvents editPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTagC As System.Windows.Forms.Label
    Friend WithEvents cboTag As System.Windows.Forms.ComboBox
    Friend WithEvents lblDateC As System.Windows.Forms.Label
    Friend WithEvents txtDate As System.Windows.Forms.TextBox
    Friend WithEvents chkUrgent As System.Windows.Forms.CheckBox
    Friend WithEvents lblTitleC As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblBodyC As System.Windows.Forms.Label
    Friend WithEvents txtBody As System.Windows.Forms.TextBox
    Friend WithEvents lbl첨부 As System.Windows.Forms.Label
    Friend WithEvents lst첨부 As System.Windows.Forms.ListBox
    Friend WithEvents btn첨부 As System.Windows.Forms.Button
    Friend WithEvents btn첨부빼기 As System.Windows.Forms.Button

    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents footerLabel As System.Windows.Forms.Label

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.lblScope = New System.Windows.Forms.Label()
        Me.cboScope = New System.Windows.Forms.ComboBox()
        Me.btnNew = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.lblListHdr = New System.Windows.Forms.Label()
        Me.lstNotices = New System.Windows.Forms.ListBox()
        Me.editPanel = New System.Windows.Forms.Panel()
        Me.lblTagC = New System.Windows.Forms.Label()
        Me.cboTag = New System.Windows.Forms.ComboBox()
        Me.lblDateC = New System.Windows.Forms.Label()
        Me.txtDate = New System.Windows.Forms.TextBox()
        Me.chkUrgent = New System.Windows.Forms.CheckBox()
        Me.lblTitleC = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.lblBodyC = New System.Windows.Forms.Label()
        Me.txtBody = New System.Windows.Forms.TextBox()
        Me.lbl첨부 = New System.Windows.Forms.Label()
        Me.lst첨부 = New System.Windows.Forms.ListBox()
        Me.btn첨부 = New System.Windows.Forms.Button()
        Me.btn첨부빼기 = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.toolbarPanel.SuspendLayout()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        Me.editPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1040, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(0, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Padding = New System.Windows.Forms.Padding(18, 0, 0, 0)
        Me.headerLabel.Size = New System.Drawing.Size(1040, 62)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "공지 관리"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(245, 245, 248)
        Me.toolbarPanel.Controls.Add(Me.lblScope)
        Me.toolbarPanel.Controls.Add(Me.cboScope)
        Me.toolbarPanel.Controls.Add(Me.btnNew)
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Controls.Add(Me.btnDelete)
        Me.toolbarPanel.Controls.Add(Me.btnUp)
        Me.toolbarPanel.Controls.Add(Me.btnDown)
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 64)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1040, 58)
        Me.toolbarPanel.TabIndex = 1
        '
        'lblScope
        '
        Me.lblScope.AutoSize = True
        Me.lblScope.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblScope.ForeColor = System.Drawing.Color.FromArgb(60, 70, 80)
        Me.lblScope.Location = New System.Drawing.Point(16, 19)
        Me.lblScope.Name = "lblScope"
        Me.lblScope.Size = New System.Drawing.Size(44, 19)
        Me.lblScope.TabIndex = 0
        Me.lblScope.Text = "구분"
        '
        'cboScope
        '
        Me.cboScope.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScope.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cboScope.FormattingEnabled = True
        Me.cboScope.Location = New System.Drawing.Point(68, 15)
        Me.cboScope.Name = "cboScope"
        Me.cboScope.Size = New System.Drawing.Size(300, 27)
        Me.cboScope.TabIndex = 1
        '
        'btnNew
        '
        Me.btnNew.BackColor = System.Drawing.Color.FromArgb(92, 184, 92)
        Me.btnNew.FlatAppearance.BorderSize = 0
        Me.btnNew.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNew.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnNew.ForeColor = System.Drawing.Color.White
        Me.btnNew.Location = New System.Drawing.Point(380, 10)
        Me.btnNew.Name = "btnNew"
        Me.btnNew.Size = New System.Drawing.Size(104, 38)
        Me.btnNew.TabIndex = 2
        Me.btnNew.Text = "새 공지"
        Me.btnNew.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNew.UseVisualStyleBackColor = False
        Me.btnNew.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(228, 183, 105)
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(492, 10)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(104, 38)
        Me.btnSave.TabIndex = 3
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(220, 80, 80)
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.ForeColor = System.Drawing.Color.White
        Me.btnDelete.Location = New System.Drawing.Point(604, 10)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(104, 38)
        Me.btnDelete.TabIndex = 4
        Me.btnDelete.Text = "삭제"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelete.UseVisualStyleBackColor = False
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnUp
        '
        Me.btnUp.BackColor = System.Drawing.Color.FromArgb(52, 152, 219)
        Me.btnUp.FlatAppearance.BorderSize = 0
        Me.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUp.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnUp.ForeColor = System.Drawing.Color.White
        Me.btnUp.Location = New System.Drawing.Point(716, 10)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(96, 38)
        Me.btnUp.TabIndex = 8
        Me.btnUp.Text = "▲ 위로"
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUp.UseVisualStyleBackColor = False
        Me.btnUp.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnDown
        '
        Me.btnDown.BackColor = System.Drawing.Color.FromArgb(52, 152, 219)
        Me.btnDown.FlatAppearance.BorderSize = 0
        Me.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDown.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnDown.ForeColor = System.Drawing.Color.White
        Me.btnDown.Location = New System.Drawing.Point(820, 10)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(108, 38)
        Me.btnDown.TabIndex = 9
        Me.btnDown.Text = "▼ 아래로"
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDown.UseVisualStyleBackColor = False
        Me.btnDown.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(936, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 38)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.BackColor = System.Drawing.Color.FromArgb(225, 230, 236)
        Me.splitMain.Location = New System.Drawing.Point(0, 122)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Panel1.Controls.Add(Me.lstNotices)
        Me.splitMain.Panel1.Controls.Add(Me.lblListHdr)
        Me.splitMain.Panel1.Padding = New System.Windows.Forms.Padding(8, 8, 4, 8)
        Me.splitMain.Panel2.Controls.Add(Me.editPanel)
        Me.splitMain.Panel2.Padding = New System.Windows.Forms.Padding(4, 8, 8, 8)
        Me.splitMain.Size = New System.Drawing.Size(1040, 492)
        Me.splitMain.SplitterDistance = 430
        Me.splitMain.SplitterWidth = 6
        Me.splitMain.TabIndex = 2
        '
        'lblListHdr
        '
        Me.lblListHdr.BackColor = System.Drawing.Color.FromArgb(236, 240, 245)
        Me.lblListHdr.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblListHdr.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblListHdr.ForeColor = System.Drawing.Color.FromArgb(40, 70, 110)
        Me.lblListHdr.Location = New System.Drawing.Point(8, 8)
        Me.lblListHdr.Name = "lblListHdr"
        Me.lblListHdr.Padding = New System.Windows.Forms.Padding(8, 0, 0, 0)
        Me.lblListHdr.Size = New System.Drawing.Size(418, 32)
        Me.lblListHdr.TabIndex = 0
        Me.lblListHdr.Text = "공지 목록 (클릭하면 오른쪽에서 편집)"
        Me.lblListHdr.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lstNotices
        '
        Me.lstNotices.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstNotices.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstNotices.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.lstNotices.FormattingEnabled = True
        Me.lstNotices.HorizontalScrollbar = True
        Me.lstNotices.IntegralHeight = False
        Me.lstNotices.ItemHeight = 21
        Me.lstNotices.Location = New System.Drawing.Point(8, 40)
        Me.lstNotices.Name = "lstNotices"
        Me.lstNotices.Size = New System.Drawing.Size(418, 444)
        Me.lstNotices.TabIndex = 1
        '
        'editPanel
        '
        Me.editPanel.BackColor = System.Drawing.Color.White
        Me.editPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.editPanel.Controls.Add(Me.lblTagC)
        Me.editPanel.Controls.Add(Me.cboTag)
        Me.editPanel.Controls.Add(Me.lblDateC)
        Me.editPanel.Controls.Add(Me.txtDate)
        Me.editPanel.Controls.Add(Me.chkUrgent)
        Me.editPanel.Controls.Add(Me.lblTitleC)
        Me.editPanel.Controls.Add(Me.txtTitle)
        Me.editPanel.Controls.Add(Me.lblBodyC)
        Me.editPanel.Controls.Add(Me.txtBody)
        Me.editPanel.Controls.Add(Me.lbl첨부)
        Me.editPanel.Controls.Add(Me.lst첨부)
        Me.editPanel.Controls.Add(Me.btn첨부)
        Me.editPanel.Controls.Add(Me.btn첨부빼기)
        Me.editPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.editPanel.Location = New System.Drawing.Point(4, 8)
        Me.editPanel.Name = "editPanel"
        Me.editPanel.Padding = New System.Windows.Forms.Padding(18, 14, 18, 14)
        Me.editPanel.Size = New System.Drawing.Size(592, 476)
        Me.editPanel.TabIndex = 0
        '
        'lblTagC
        '
        Me.lblTagC.AutoSize = True
        Me.lblTagC.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTagC.ForeColor = System.Drawing.Color.FromArgb(60, 70, 80)
        Me.lblTagC.Location = New System.Drawing.Point(22, 22)
        Me.lblTagC.Name = "lblTagC"
        Me.lblTagC.Size = New System.Drawing.Size(44, 19)
        Me.lblTagC.TabIndex = 0
        Me.lblTagC.Text = "분류"
        '
        'cboTag
        '
        Me.cboTag.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTag.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cboTag.FormattingEnabled = True
        Me.cboTag.Location = New System.Drawing.Point(26, 48)
        Me.cboTag.Name = "cboTag"
        Me.cboTag.Size = New System.Drawing.Size(150, 27)
        Me.cboTag.TabIndex = 1
        '
        'lblDateC
        '
        Me.lblDateC.AutoSize = True
        Me.lblDateC.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblDateC.ForeColor = System.Drawing.Color.FromArgb(60, 70, 80)
        Me.lblDateC.Location = New System.Drawing.Point(210, 22)
        Me.lblDateC.Name = "lblDateC"
        Me.lblDateC.Size = New System.Drawing.Size(110, 19)
        Me.lblDateC.TabIndex = 2
        Me.lblDateC.Text = "날짜 (MM-DD)"
        '
        'txtDate
        '
        Me.txtDate.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.txtDate.Location = New System.Drawing.Point(214, 48)
        Me.txtDate.MaxLength = 10
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New System.Drawing.Size(110, 27)
        Me.txtDate.TabIndex = 3
        '
        'chkUrgent
        '
        Me.chkUrgent.AutoSize = True
        Me.chkUrgent.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chkUrgent.ForeColor = System.Drawing.Color.FromArgb(192, 57, 43)
        Me.chkUrgent.Location = New System.Drawing.Point(360, 50)
        Me.chkUrgent.Name = "chkUrgent"
        Me.chkUrgent.Size = New System.Drawing.Size(178, 23)
        Me.chkUrgent.TabIndex = 4
        Me.chkUrgent.Text = "긴급 (D-day 빨강 강조)"
        Me.chkUrgent.UseVisualStyleBackColor = True
        '
        'lblTitleC
        '
        Me.lblTitleC.AutoSize = True
        Me.lblTitleC.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitleC.ForeColor = System.Drawing.Color.FromArgb(60, 70, 80)
        Me.lblTitleC.Location = New System.Drawing.Point(22, 92)
        Me.lblTitleC.Name = "lblTitleC"
        Me.lblTitleC.Size = New System.Drawing.Size(44, 19)
        Me.lblTitleC.TabIndex = 5
        Me.lblTitleC.Text = "제목"
        '
        'txtTitle
        '
        Me.txtTitle.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtTitle.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.txtTitle.Location = New System.Drawing.Point(26, 118)
        Me.txtTitle.MaxLength = 200
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(512, 29)
        Me.txtTitle.TabIndex = 6
        '
        'lblBodyC
        '
        Me.lblBodyC.AutoSize = True
        Me.lblBodyC.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblBodyC.ForeColor = System.Drawing.Color.FromArgb(60, 70, 80)
        Me.lblBodyC.Location = New System.Drawing.Point(22, 164)
        Me.lblBodyC.Name = "lblBodyC"
        Me.lblBodyC.Size = New System.Drawing.Size(44, 19)
        Me.lblBodyC.TabIndex = 7
        Me.lblBodyC.Text = "본문"
        '
        'txtBody
        '
        Me.txtBody.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.txtBody.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.txtBody.Location = New System.Drawing.Point(26, 190)
        Me.txtBody.Multiline = True
        Me.txtBody.Name = "txtBody"
        Me.txtBody.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtBody.Size = New System.Drawing.Size(512, 186)
        Me.txtBody.TabIndex = 8
        '
        'lbl첨부
        '
        Me.lbl첨부.AutoSize = True
        Me.lbl첨부.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left
        Me.lbl첨부.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lbl첨부.ForeColor = System.Drawing.Color.FromArgb(70, 85, 105)
        Me.lbl첨부.Location = New System.Drawing.Point(26, 386)
        Me.lbl첨부.Name = "lbl첨부"
        Me.lbl첨부.Text = "첨부"
        '
        'lst첨부
        '
        Me.lst첨부.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
        Me.lst첨부.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lst첨부.ItemHeight = 18
        Me.lst첨부.Location = New System.Drawing.Point(76, 384)
        Me.lst첨부.Name = "lst첨부"
        Me.lst첨부.Size = New System.Drawing.Size(340, 76)
        Me.lst첨부.TabIndex = 9
        '
        'btn첨부
        '
        Me.btn첨부.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btn첨부.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btn첨부.FlatAppearance.BorderSize = 0
        Me.btn첨부.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn첨부.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.btn첨부.ForeColor = System.Drawing.Color.White
        Me.btn첨부.Location = New System.Drawing.Point(426, 384)
        Me.btn첨부.Name = "btn첨부"
        Me.btn첨부.Size = New System.Drawing.Size(112, 34)
        Me.btn첨부.TabIndex = 10
        Me.btn첨부.Text = "파일 첨부"
        Me.btn첨부.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn첨부.UseVisualStyleBackColor = False
        Me.btn첨부.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btn첨부빼기
        '
        Me.btn첨부빼기.Anchor = System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right
        Me.btn첨부빼기.BackColor = System.Drawing.Color.White
        Me.btn첨부빼기.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(150, 190, 220)
        Me.btn첨부빼기.FlatAppearance.BorderSize = 1
        Me.btn첨부빼기.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btn첨부빼기.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.btn첨부빼기.ForeColor = System.Drawing.Color.FromArgb(50, 72, 100)
        Me.btn첨부빼기.Location = New System.Drawing.Point(426, 424)
        Me.btn첨부빼기.Name = "btn첨부빼기"
        Me.btn첨부빼기.Size = New System.Drawing.Size(112, 34)
        Me.btn첨부빼기.TabIndex = 11
        Me.btn첨부빼기.Text = "빼기"
        Me.btn첨부빼기.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btn첨부빼기.UseVisualStyleBackColor = False
        Me.btn첨부빼기.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 614)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1040, 34)
        Me.footerPanel.TabIndex = 3
        '
        'footerLabel
        '
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(180, 195, 215)
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1040, 34)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  저장하면 홈 화면에 바로 나옵니다"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NoticeAdminForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1040, 648)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = False
        Me.Name = "NoticeAdminForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "공지 관리"
        Me.headerPanel.ResumeLayout(False)
        Me.toolbarPanel.ResumeLayout(False)
        Me.toolbarPanel.PerformLayout()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        Me.editPanel.ResumeLayout(False)
        Me.editPanel.PerformLayout()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub
End Class
End Namespace
