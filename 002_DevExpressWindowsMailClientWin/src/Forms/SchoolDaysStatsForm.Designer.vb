Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SchoolDaysStatsForm
    Inherits EduXtraForm

    'Form은(는) 구성 요소 목록을 정리하는 Dispose를 재정의합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

	Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents mainPanel As System.Windows.Forms.Panel
	Friend WithEvents toolbarPanel As System.Windows.Forms.Panel
	Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents dgvStat As System.Windows.Forms.DataGridView
    Friend WithEvents lblSemSummary As System.Windows.Forms.Label
    Friend WithEvents cardGong As System.Windows.Forms.Panel
    Friend WithEvents lblGongTitle As System.Windows.Forms.Label
    Friend WithEvents lblGongSub As System.Windows.Forms.Label
    Friend WithEvents lblGongList As System.Windows.Forms.Label
    Friend WithEvents cardJaer As System.Windows.Forms.Panel
    Friend WithEvents lblJaerTitle As System.Windows.Forms.Label
    Friend WithEvents lblJaerList As System.Windows.Forms.Label
    Friend WithEvents cardVac As System.Windows.Forms.Panel
    Friend WithEvents lblVacTitle As System.Windows.Forms.Label
    Friend WithEvents lblVacContent As System.Windows.Forms.Label
    Friend WithEvents cardRef As System.Windows.Forms.Panel
    Friend WithEvents lblRefTitle As System.Windows.Forms.Label
    Friend WithEvents lblRefContent As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.dgvStat = New System.Windows.Forms.DataGridView()
        Me.lblSemSummary = New System.Windows.Forms.Label()
        Me.cardGong = New System.Windows.Forms.Panel()
        Me.lblGongTitle = New System.Windows.Forms.Label()
        Me.lblGongSub = New System.Windows.Forms.Label()
        Me.lblGongList = New System.Windows.Forms.Label()
        Me.cardJaer = New System.Windows.Forms.Panel()
        Me.lblJaerTitle = New System.Windows.Forms.Label()
        Me.lblJaerList = New System.Windows.Forms.Label()
        Me.cardVac = New System.Windows.Forms.Panel()
        Me.lblVacTitle = New System.Windows.Forms.Label()
        Me.lblVacContent = New System.Windows.Forms.Label()
        Me.cardRef = New System.Windows.Forms.Panel()
        Me.lblRefTitle = New System.Windows.Forms.Label()
        Me.lblRefContent = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.toolbarPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        CType(Me.dgvStat, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cardGong.SuspendLayout()
        Me.cardJaer.SuspendLayout()
        Me.cardVac.SuspendLayout()
        Me.cardRef.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1382, 62)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(28, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(280, 62)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "수업일수 통계"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mainPanel
        '
        Me.mainPanel.AutoScroll = False
        Me.mainPanel.BackColor = System.Drawing.Color.White
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Padding = New System.Windows.Forms.Padding(28, 20, 28, 20)
        Me.mainPanel.TabIndex = 1
        Me.mainPanel.Controls.Add(Me.cardRef)
        Me.mainPanel.Controls.Add(Me.cardVac)
        Me.mainPanel.Controls.Add(Me.cardJaer)
        Me.mainPanel.Controls.Add(Me.cardGong)
        Me.mainPanel.Controls.Add(Me.lblSemSummary)
        Me.mainPanel.Controls.Add(Me.dgvStat)
        Me.mainPanel.Controls.Add(Me.lblSchool)
        Me.mainPanel.Controls.Add(Me.lblYear)
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 1061)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1382, 44)
        Me.toolbarPanel.TabIndex = 2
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
        Me.btnClose.Location = New System.Drawing.Point(1282, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(88, 30)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblInfo)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1105)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1382, 30)
        Me.footerPanel.TabIndex = 3
        '
        'lblInfo
        '
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfo.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(28, 0, 28, 0)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "EasyEdu"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblYear.ForeColor = System.Drawing.Color.Gray
        Me.lblYear.Location = New System.Drawing.Point(20, 5)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Text = "2026학년도"
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblSchool.ForeColor = System.Drawing.Color.Gray
        Me.lblSchool.Location = New System.Drawing.Point(700, 5)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Text = "학교명"
        '
        'dgvStat
        '
        Me.dgvStat.AllowUserToAddRows = False
        Me.dgvStat.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.dgvStat.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgvStat.BackgroundColor = System.Drawing.Color.White
        Me.dgvStat.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dgvStat.ColumnHeadersHeight = 42
        Me.dgvStat.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvStat.EnableHeadersVisualStyles = False
        Me.dgvStat.GridColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.dgvStat.Location = New System.Drawing.Point(28, 30)
        Me.dgvStat.Name = "dgvStat"
        Me.dgvStat.ReadOnly = True
        Me.dgvStat.RowHeadersVisible = False
        Me.dgvStat.RowTemplate.Height = 34
        Me.dgvStat.Size = New System.Drawing.Size(1326, 360)
        Me.dgvStat.TabIndex = 10
        '
        'lblSemSummary
        '
        Me.lblSemSummary.AutoSize = True
        Me.lblSemSummary.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblSemSummary.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSemSummary.Location = New System.Drawing.Point(28, 410)
        Me.lblSemSummary.Name = "lblSemSummary"
        Me.lblSemSummary.Text = "1학기:    일      2학기:    일      연간:    일"
        '
        'cardGong
        '
        Me.cardGong.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cardGong.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.cardGong.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cardGong.Controls.Add(Me.lblGongList)
        Me.cardGong.Controls.Add(Me.lblGongSub)
        Me.cardGong.Controls.Add(Me.lblGongTitle)
        Me.cardGong.Location = New System.Drawing.Point(28, 445)
        Me.cardGong.Name = "cardGong"
        Me.cardGong.Size = New System.Drawing.Size(1326, 70)
        Me.cardGong.TabIndex = 12
        '
        'lblGongTitle
        '
        Me.lblGongTitle.AutoSize = True
        Me.lblGongTitle.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblGongTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblGongTitle.Location = New System.Drawing.Point(10, 5)
        Me.lblGongTitle.Name = "lblGongTitle"
        Me.lblGongTitle.Text = "공휴일"
        '
        'lblGongSub
        '
        Me.lblGongSub.AutoSize = True
        Me.lblGongSub.Font = New System.Drawing.Font("맑은 고딕", 7.5!)
        Me.lblGongSub.ForeColor = System.Drawing.Color.Gray
        Me.lblGongSub.Location = New System.Drawing.Point(10, 22)
        Me.lblGongSub.Name = "lblGongSub"
        Me.lblGongSub.Text = "(토,일,방학제외)"
        '
        'lblGongList
        '
        Me.lblGongList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblGongList.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblGongList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblGongList.Location = New System.Drawing.Point(95, 8)
        Me.lblGongList.Name = "lblGongList"
        Me.lblGongList.Size = New System.Drawing.Size(1216, 56)
        Me.lblGongList.Text = ""
        '
        'cardJaer
        '
        Me.cardJaer.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cardJaer.BackColor = System.Drawing.Color.FromArgb(CType(CType(252, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.cardJaer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cardJaer.Controls.Add(Me.lblJaerList)
        Me.cardJaer.Controls.Add(Me.lblJaerTitle)
        Me.cardJaer.Location = New System.Drawing.Point(28, 525)
        Me.cardJaer.Name = "cardJaer"
        Me.cardJaer.Size = New System.Drawing.Size(1326, 42)
        Me.cardJaer.TabIndex = 13
        '
        'lblJaerTitle
        '
        Me.lblJaerTitle.AutoSize = True
        Me.lblJaerTitle.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblJaerTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.lblJaerTitle.Location = New System.Drawing.Point(10, 8)
        Me.lblJaerTitle.Name = "lblJaerTitle"
        Me.lblJaerTitle.Text = "재량휴업일"
        '
        'lblJaerList
        '
        Me.lblJaerList.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblJaerList.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblJaerList.ForeColor = System.Drawing.Color.FromArgb(CType(CType(130, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.lblJaerList.Location = New System.Drawing.Point(95, 8)
        Me.lblJaerList.Name = "lblJaerList"
        Me.lblJaerList.Size = New System.Drawing.Size(1216, 24)
        Me.lblJaerList.Text = ""
        '
        'cardVac
        '
        Me.cardVac.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.cardVac.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cardVac.Controls.Add(Me.lblVacContent)
        Me.cardVac.Controls.Add(Me.lblVacTitle)
        Me.cardVac.Location = New System.Drawing.Point(28, 580)
        Me.cardVac.Name = "cardVac"
        Me.cardVac.Size = New System.Drawing.Size(655, 160)
        Me.cardVac.TabIndex = 14
        '
        'lblVacTitle
        '
        Me.lblVacTitle.AutoSize = True
        Me.lblVacTitle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblVacTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.lblVacTitle.Location = New System.Drawing.Point(10, 8)
        Me.lblVacTitle.Name = "lblVacTitle"
        Me.lblVacTitle.Text = "방  학"
        '
        'lblVacContent
        '
        Me.lblVacContent.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblVacContent.ForeColor = System.Drawing.Color.Black
        Me.lblVacContent.Location = New System.Drawing.Point(80, 10)
        Me.lblVacContent.Name = "lblVacContent"
        Me.lblVacContent.Size = New System.Drawing.Size(560, 140)
        Me.lblVacContent.Text = ""
        '
        'cardRef
        '
        Me.cardRef.BackColor = System.Drawing.Color.FromArgb(CType(CType(248, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.cardRef.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.cardRef.Controls.Add(Me.lblRefContent)
        Me.cardRef.Controls.Add(Me.lblRefTitle)
        Me.cardRef.Location = New System.Drawing.Point(699, 580)
        Me.cardRef.Name = "cardRef"
        Me.cardRef.Size = New System.Drawing.Size(655, 340)
        Me.cardRef.TabIndex = 15
        '
        'lblRefTitle
        '
        Me.lblRefTitle.AutoSize = True
        Me.lblRefTitle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblRefTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblRefTitle.Location = New System.Drawing.Point(10, 8)
        Me.lblRefTitle.Name = "lblRefTitle"
        Me.lblRefTitle.Text = "참  고"
        '
        'lblRefContent
        '
        Me.lblRefContent.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblRefContent.ForeColor = System.Drawing.Color.Black
        Me.lblRefContent.Location = New System.Drawing.Point(20, 32)
        Me.lblRefContent.Name = "lblRefContent"
        Me.lblRefContent.Size = New System.Drawing.Size(625, 300)
        Me.lblRefContent.Text = ""
        '
        'SchoolDaysStatsForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1382, 1135)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SchoolDaysStatsForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "수업일수 통계"
        Me.headerPanel.ResumeLayout(False)
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        CType(Me.dgvStat, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cardGong.ResumeLayout(False)
        Me.cardJaer.ResumeLayout(False)
        Me.cardVac.ResumeLayout(False)
        Me.cardRef.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub



End Class
End Namespace
