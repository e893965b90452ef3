Namespace Forms
Partial Class SchoolShareForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.filterPanel = New System.Windows.Forms.Panel()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblRole = New System.Windows.Forms.Label()
        Me.bodyPanel = New System.Windows.Forms.Panel()
        Me.grpSchool = New System.Windows.Forms.GroupBox()
        Me.lblSchoolGuide = New System.Windows.Forms.Label()
        Me.chkHaksa = New System.Windows.Forms.CheckBox()
        Me.chkGong = New System.Windows.Forms.CheckBox()
        Me.chkSisu = New System.Windows.Forms.CheckBox()
        Me.chkSchoolHangsa = New System.Windows.Forms.CheckBox()
        Me.lblWay = New System.Windows.Forms.Label()
        Me.rdoNotify = New System.Windows.Forms.RadioButton()
        Me.rdoForce = New System.Windows.Forms.RadioButton()
        Me.lblOwner = New System.Windows.Forms.Label()
        Me.btnOwner = New System.Windows.Forms.Button()
        Me.lblSchoolLast = New System.Windows.Forms.Label()
        Me.btnUploadSchool = New System.Windows.Forms.Button()
        Me.grpGrade = New System.Windows.Forms.GroupBox()
        Me.lblGradeGuide = New System.Windows.Forms.Label()
        Me.chkGHaksa = New System.Windows.Forms.CheckBox()
        Me.chkGGong = New System.Windows.Forms.CheckBox()
        Me.chkGHangsa = New System.Windows.Forms.CheckBox()
        Me.chkGProgress = New System.Windows.Forms.CheckBox()
        Me.lblGradeSoon = New System.Windows.Forms.Label()
        Me.btnUploadGrade = New System.Windows.Forms.Button()
        Me.grpPersonal = New System.Windows.Forms.GroupBox()
        Me.lblPersonalGuide = New System.Windows.Forms.Label()
        Me.lblPersonalSoon = New System.Windows.Forms.Label()
        Me.btnUploadPersonal = New System.Windows.Forms.Button()
        Me.grpTogether = New System.Windows.Forms.GroupBox()
        Me.lblTogetherGuide = New System.Windows.Forms.Label()
        Me.chkTHangsa = New System.Windows.Forms.CheckBox()
        Me.chkTGong = New System.Windows.Forms.CheckBox()
        Me.chkTGHangsa = New System.Windows.Forms.CheckBox()
        Me.lblTogetherSoon = New System.Windows.Forms.Label()
        Me.btnUploadTogether = New System.Windows.Forms.Button()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.lblLastSave = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.filterPanel.SuspendLayout()
        Me.bodyPanel.SuspendLayout()
        Me.grpSchool.SuspendLayout()
        Me.grpGrade.SuspendLayout()
        Me.grpPersonal.SuspendLayout()
        Me.grpTogether.SuspendLayout()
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
        Me.headerPanel.Size = New System.Drawing.Size(920, 42)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(14, 7)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(230, 30)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "학교 전체 공유"
        '
        'filterPanel
        '
        Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.filterPanel.Controls.Add(Me.lblRole)
        Me.filterPanel.Controls.Add(Me.lblSchool)
        Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.filterPanel.Location = New System.Drawing.Point(0, 62)
        Me.filterPanel.Name = "filterPanel"
        Me.filterPanel.Size = New System.Drawing.Size(920, 40)
        Me.filterPanel.TabIndex = 1
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSchool.Location = New System.Drawing.Point(14, 9)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(80, 21)
        Me.lblSchool.TabIndex = 0
        Me.lblSchool.Text = ""
        '
        'lblRole
        '
        Me.lblRole.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRole.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblRole.Location = New System.Drawing.Point(420, 9)
        Me.lblRole.Name = "lblRole"
        Me.lblRole.Size = New System.Drawing.Size(464, 22)
        Me.lblRole.TabIndex = 1
        Me.lblRole.Text = ""
        Me.lblRole.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bodyPanel
        '
        Me.bodyPanel.AutoScroll = True
        Me.bodyPanel.BackColor = System.Drawing.Color.White
        Me.bodyPanel.Controls.Add(Me.grpSchool)
        Me.bodyPanel.Controls.Add(Me.grpGrade)
        Me.bodyPanel.Controls.Add(Me.grpPersonal)
        Me.bodyPanel.Controls.Add(Me.grpTogether)
        Me.bodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bodyPanel.Location = New System.Drawing.Point(0, 112)
        Me.bodyPanel.Name = "bodyPanel"
        Me.bodyPanel.Padding = New System.Windows.Forms.Padding(0, 4, 0, 8)
        Me.bodyPanel.Size = New System.Drawing.Size(920, 610)
        Me.bodyPanel.TabIndex = 2
        '
        'grpSchool
        '
        Me.grpSchool.Controls.Add(Me.lblSchoolGuide)
        Me.grpSchool.Controls.Add(Me.chkHaksa)
        Me.grpSchool.Controls.Add(Me.chkGong)
        Me.grpSchool.Controls.Add(Me.chkSisu)
        Me.grpSchool.Controls.Add(Me.chkSchoolHangsa)
        Me.grpSchool.Controls.Add(Me.lblWay)
        Me.grpSchool.Controls.Add(Me.rdoNotify)
        Me.grpSchool.Controls.Add(Me.rdoForce)
        Me.grpSchool.Controls.Add(Me.lblOwner)
        Me.grpSchool.Controls.Add(Me.btnOwner)
        Me.grpSchool.Controls.Add(Me.lblSchoolLast)
        Me.grpSchool.Controls.Add(Me.btnUploadSchool)
        Me.grpSchool.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpSchool.Location = New System.Drawing.Point(16, 12)
        Me.grpSchool.Name = "grpSchool"
        Me.grpSchool.Size = New System.Drawing.Size(884, 210)
        Me.grpSchool.TabIndex = 0
        Me.grpSchool.TabStop = False
        Me.grpSchool.Text = "■ 학교자료 업로드 (학교 전체 공유)"
        '
        'lblSchoolGuide
        '
        Me.lblSchoolGuide.AutoSize = True
        Me.lblSchoolGuide.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lblSchoolGuide.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblSchoolGuide.Location = New System.Drawing.Point(16, 28)
        Me.lblSchoolGuide.Name = "lblSchoolGuide"
        Me.lblSchoolGuide.Size = New System.Drawing.Size(400, 17)
        Me.lblSchoolGuide.TabIndex = 0
        Me.lblSchoolGuide.Text = "● 학교교육과정 담당자(교무·연구)가 학교 공통자료를 전체에 공유합니다."
        '
        'chkHaksa
        '
        Me.chkHaksa.Checked = True
        Me.chkHaksa.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHaksa.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkHaksa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.chkHaksa.Location = New System.Drawing.Point(20, 60)
        Me.chkHaksa.Name = "chkHaksa"
        Me.chkHaksa.Size = New System.Drawing.Size(108, 28)
        Me.chkHaksa.TabIndex = 1
        Me.chkHaksa.Text = "학사일정"
        '
        'chkGong
        '
        Me.chkGong.Checked = True
        Me.chkGong.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGong.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkGong.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.chkGong.Location = New System.Drawing.Point(132, 60)
        Me.chkGong.Name = "chkGong"
        Me.chkGong.Size = New System.Drawing.Size(90, 28)
        Me.chkGong.TabIndex = 2
        Me.chkGong.Text = "공휴일"
        '
        'chkSisu
        '
        Me.chkSisu.Checked = True
        Me.chkSisu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSisu.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkSisu.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.chkSisu.Location = New System.Drawing.Point(226, 60)
        Me.chkSisu.Name = "chkSisu"
        Me.chkSisu.Size = New System.Drawing.Size(108, 28)
        Me.chkSisu.TabIndex = 3
        Me.chkSisu.Text = "시수배당"
        '
        'chkSchoolHangsa
        '
        Me.chkSchoolHangsa.Checked = True
        Me.chkSchoolHangsa.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkSchoolHangsa.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkSchoolHangsa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.chkSchoolHangsa.Location = New System.Drawing.Point(338, 60)
        Me.chkSchoolHangsa.Name = "chkSchoolHangsa"
        Me.chkSchoolHangsa.Size = New System.Drawing.Size(108, 28)
        Me.chkSchoolHangsa.TabIndex = 4
        Me.chkSchoolHangsa.Text = "학교행사"
        '
        'lblWay
        '
        Me.lblWay.AutoSize = True
        Me.lblWay.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblWay.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblWay.Location = New System.Drawing.Point(20, 100)
        Me.lblWay.Name = "lblWay"
        Me.lblWay.Size = New System.Drawing.Size(78, 17)
        Me.lblWay.TabIndex = 5
        Me.lblWay.Text = "반영 방식:"
        '
        'rdoNotify
        '
        Me.rdoNotify.Checked = True
        Me.rdoNotify.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.rdoNotify.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.rdoNotify.Location = New System.Drawing.Point(108, 98)
        Me.rdoNotify.Name = "rdoNotify"
        Me.rdoNotify.Size = New System.Drawing.Size(210, 26)
        Me.rdoNotify.TabIndex = 6
        Me.rdoNotify.TabStop = True
        Me.rdoNotify.Text = "받기 알림만"
        '
        'rdoForce
        '
        Me.rdoForce.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.rdoForce.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.rdoForce.Location = New System.Drawing.Point(330, 98)
        Me.rdoForce.Name = "rdoForce"
        Me.rdoForce.Size = New System.Drawing.Size(200, 26)
        Me.rdoForce.TabIndex = 7
        Me.rdoForce.Text = "전체 즉시 적용 (담당자)"
        '
        'lblOwner
        '
        Me.lblOwner.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lblOwner.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblOwner.Location = New System.Drawing.Point(20, 140)
        Me.lblOwner.Name = "lblOwner"
        Me.lblOwner.Size = New System.Drawing.Size(500, 22)
        Me.lblOwner.TabIndex = 8
        Me.lblOwner.Text = "담당자: (미지정)"
        Me.lblOwner.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnOwner
        '
        Me.btnOwner.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnOwner.FlatAppearance.BorderSize = 0
        Me.btnOwner.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOwner.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnOwner.ForeColor = System.Drawing.Color.White
        Me.btnOwner.Location = New System.Drawing.Point(540, 134)
        Me.btnOwner.Name = "btnOwner"
        Me.btnOwner.Size = New System.Drawing.Size(180, 34)
        Me.btnOwner.TabIndex = 9
        Me.btnOwner.Text = "담당자 잠금 / 해제"
        Me.btnOwner.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOwner.UseVisualStyleBackColor = False
        Me.btnOwner.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'lblSchoolLast
        '
        Me.lblSchoolLast.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.lblSchoolLast.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.lblSchoolLast.Location = New System.Drawing.Point(20, 176)
        Me.lblSchoolLast.Name = "lblSchoolLast"
        Me.lblSchoolLast.Size = New System.Drawing.Size(690, 22)
        Me.lblSchoolLast.TabIndex = 10
        Me.lblSchoolLast.Text = "최종 업로드: -"
        Me.lblSchoolLast.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnUploadSchool
        '
        Me.btnUploadSchool.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(184, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.btnUploadSchool.FlatAppearance.BorderSize = 0
        Me.btnUploadSchool.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUploadSchool.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnUploadSchool.ForeColor = System.Drawing.Color.White
        Me.btnUploadSchool.Location = New System.Drawing.Point(734, 74)
        Me.btnUploadSchool.Name = "btnUploadSchool"
        Me.btnUploadSchool.Size = New System.Drawing.Size(132, 54)
        Me.btnUploadSchool.TabIndex = 11
        Me.btnUploadSchool.Text = "업로드"
        Me.btnUploadSchool.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUploadSchool.UseVisualStyleBackColor = False
        Me.btnUploadSchool.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'grpGrade
        '
        Me.grpGrade.Controls.Add(Me.lblGradeGuide)
        Me.grpGrade.Controls.Add(Me.chkGHaksa)
        Me.grpGrade.Controls.Add(Me.chkGGong)
        Me.grpGrade.Controls.Add(Me.chkGHangsa)
        Me.grpGrade.Controls.Add(Me.chkGProgress)
        Me.grpGrade.Controls.Add(Me.lblGradeSoon)
        Me.grpGrade.Controls.Add(Me.btnUploadGrade)
        Me.grpGrade.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpGrade.Location = New System.Drawing.Point(16, 232)
        Me.grpGrade.Name = "grpGrade"
        Me.grpGrade.Size = New System.Drawing.Size(884, 140)
        Me.grpGrade.TabIndex = 1
        Me.grpGrade.TabStop = False
        Me.grpGrade.Text = "■ 학년자료 업로드 (동학년 공유)"
        '
        'lblGradeGuide
        '
        Me.lblGradeGuide.AutoSize = True
        Me.lblGradeGuide.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lblGradeGuide.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblGradeGuide.Location = New System.Drawing.Point(16, 28)
        Me.lblGradeGuide.Name = "lblGradeGuide"
        Me.lblGradeGuide.Size = New System.Drawing.Size(320, 17)
        Me.lblGradeGuide.TabIndex = 0
        Me.lblGradeGuide.Text = "● 동학년 선생님들과 학년 공통자료(진도·연간시간표 등)를 공유합니다."
        '
        'chkGHaksa
        '
        Me.chkGHaksa.Enabled = False
        Me.chkGHaksa.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkGHaksa.Location = New System.Drawing.Point(20, 60)
        Me.chkGHaksa.Name = "chkGHaksa"
        Me.chkGHaksa.Size = New System.Drawing.Size(108, 28)
        Me.chkGHaksa.TabIndex = 1
        Me.chkGHaksa.Text = "학사일정"
        '
        'chkGGong
        '
        Me.chkGGong.Enabled = False
        Me.chkGGong.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkGGong.Location = New System.Drawing.Point(132, 60)
        Me.chkGGong.Name = "chkGGong"
        Me.chkGGong.Size = New System.Drawing.Size(90, 28)
        Me.chkGGong.TabIndex = 2
        Me.chkGGong.Text = "공휴일"
        '
        'chkGHangsa
        '
        Me.chkGHangsa.Enabled = False
        Me.chkGHangsa.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkGHangsa.Location = New System.Drawing.Point(226, 60)
        Me.chkGHangsa.Name = "chkGHangsa"
        Me.chkGHangsa.Size = New System.Drawing.Size(108, 28)
        Me.chkGHangsa.TabIndex = 3
        Me.chkGHangsa.Text = "학년행사"
        '
        'chkGProgress
        '
        Me.chkGProgress.Enabled = False
        Me.chkGProgress.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkGProgress.Location = New System.Drawing.Point(338, 60)
        Me.chkGProgress.Name = "chkGProgress"
        Me.chkGProgress.Size = New System.Drawing.Size(120, 28)
        Me.chkGProgress.TabIndex = 4
        Me.chkGProgress.Text = "진도내용"
        '
        'lblGradeSoon
        '
        Me.lblGradeSoon.AutoSize = True
        Me.lblGradeSoon.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblGradeSoon.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblGradeSoon.Location = New System.Drawing.Point(20, 100)
        Me.lblGradeSoon.Name = "lblGradeSoon"
        Me.lblGradeSoon.Size = New System.Drawing.Size(200, 15)
        Me.lblGradeSoon.TabIndex = 5
        Me.lblGradeSoon.Text = "▶ 다음 단계에서 연결됩니다."
        '
        'btnUploadGrade
        '
        Me.btnUploadGrade.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnUploadGrade.Enabled = False
        Me.btnUploadGrade.FlatAppearance.BorderSize = 0
        Me.btnUploadGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUploadGrade.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnUploadGrade.ForeColor = System.Drawing.Color.White
        Me.btnUploadGrade.Location = New System.Drawing.Point(734, 58)
        Me.btnUploadGrade.Name = "btnUploadGrade"
        Me.btnUploadGrade.Size = New System.Drawing.Size(132, 50)
        Me.btnUploadGrade.TabIndex = 6
        Me.btnUploadGrade.Text = "학년 공유"
        Me.btnUploadGrade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUploadGrade.UseVisualStyleBackColor = False
        '
        'grpPersonal
        '
        Me.grpPersonal.Controls.Add(Me.lblPersonalGuide)
        Me.grpPersonal.Controls.Add(Me.lblPersonalSoon)
        Me.grpPersonal.Controls.Add(Me.btnUploadPersonal)
        Me.grpPersonal.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpPersonal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpPersonal.Location = New System.Drawing.Point(16, 382)
        Me.grpPersonal.Name = "grpPersonal"
        Me.grpPersonal.Size = New System.Drawing.Size(884, 90)
        Me.grpPersonal.TabIndex = 2
        Me.grpPersonal.TabStop = False
        Me.grpPersonal.Text = "■ 개인자료 백업 (공유 안 됨)"
        '
        'lblPersonalGuide
        '
        Me.lblPersonalGuide.AutoSize = True
        Me.lblPersonalGuide.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lblPersonalGuide.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblPersonalGuide.Location = New System.Drawing.Point(16, 28)
        Me.lblPersonalGuide.Name = "lblPersonalGuide"
        Me.lblPersonalGuide.Size = New System.Drawing.Size(320, 17)
        Me.lblPersonalGuide.TabIndex = 0
        Me.lblPersonalGuide.Text = "● 우리반 개인자료를 서버에 백업합니다. (다른 선생님과 공유되지 않음)"
        '
        'lblPersonalSoon
        '
        Me.lblPersonalSoon.AutoSize = True
        Me.lblPersonalSoon.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblPersonalSoon.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblPersonalSoon.Location = New System.Drawing.Point(20, 56)
        Me.lblPersonalSoon.Name = "lblPersonalSoon"
        Me.lblPersonalSoon.Size = New System.Drawing.Size(200, 15)
        Me.lblPersonalSoon.TabIndex = 1
        Me.lblPersonalSoon.Text = "▶ 다음 단계에서 연결됩니다."
        '
        'btnUploadPersonal
        '
        Me.btnUploadPersonal.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnUploadPersonal.Enabled = False
        Me.btnUploadPersonal.FlatAppearance.BorderSize = 0
        Me.btnUploadPersonal.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUploadPersonal.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnUploadPersonal.ForeColor = System.Drawing.Color.White
        Me.btnUploadPersonal.Location = New System.Drawing.Point(734, 28)
        Me.btnUploadPersonal.Name = "btnUploadPersonal"
        Me.btnUploadPersonal.Size = New System.Drawing.Size(132, 50)
        Me.btnUploadPersonal.TabIndex = 2
        Me.btnUploadPersonal.Text = "개인 백업"
        Me.btnUploadPersonal.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUploadPersonal.UseVisualStyleBackColor = False
        '
        'grpTogether
        '
        Me.grpTogether.Controls.Add(Me.lblTogetherGuide)
        Me.grpTogether.Controls.Add(Me.chkTHangsa)
        Me.grpTogether.Controls.Add(Me.chkTGong)
        Me.grpTogether.Controls.Add(Me.chkTGHangsa)
        Me.grpTogether.Controls.Add(Me.lblTogetherSoon)
        Me.grpTogether.Controls.Add(Me.btnUploadTogether)
        Me.grpTogether.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpTogether.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpTogether.Location = New System.Drawing.Point(16, 482)
        Me.grpTogether.Name = "grpTogether"
        Me.grpTogether.Size = New System.Drawing.Size(884, 116)
        Me.grpTogether.TabIndex = 3
        Me.grpTogether.TabStop = False
        Me.grpTogether.Text = "■ 투게더알리미 앱 저장"
        '
        'lblTogetherGuide
        '
        Me.lblTogetherGuide.AutoSize = True
        Me.lblTogetherGuide.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Regular)
        Me.lblTogetherGuide.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblTogetherGuide.Location = New System.Drawing.Point(16, 28)
        Me.lblTogetherGuide.Name = "lblTogetherGuide"
        Me.lblTogetherGuide.Size = New System.Drawing.Size(320, 17)
        Me.lblTogetherGuide.TabIndex = 0
        Me.lblTogetherGuide.Text = "● 학교 일정을 학부모 투게더알리미 앱에 저장합니다."
        '
        'chkTHangsa
        '
        Me.chkTHangsa.Enabled = False
        Me.chkTHangsa.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkTHangsa.Location = New System.Drawing.Point(20, 58)
        Me.chkTHangsa.Name = "chkTHangsa"
        Me.chkTHangsa.Size = New System.Drawing.Size(108, 28)
        Me.chkTHangsa.TabIndex = 1
        Me.chkTHangsa.Text = "학교행사"
        '
        'chkTGong
        '
        Me.chkTGong.Enabled = False
        Me.chkTGong.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkTGong.Location = New System.Drawing.Point(132, 58)
        Me.chkTGong.Name = "chkTGong"
        Me.chkTGong.Size = New System.Drawing.Size(90, 28)
        Me.chkTGong.TabIndex = 2
        Me.chkTGong.Text = "공휴일"
        '
        'chkTGHangsa
        '
        Me.chkTGHangsa.Enabled = False
        Me.chkTGHangsa.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Regular)
        Me.chkTGHangsa.Location = New System.Drawing.Point(226, 58)
        Me.chkTGHangsa.Name = "chkTGHangsa"
        Me.chkTGHangsa.Size = New System.Drawing.Size(140, 28)
        Me.chkTGHangsa.TabIndex = 3
        Me.chkTGHangsa.Text = "우리 학년행사"
        '
        'lblTogetherSoon
        '
        Me.lblTogetherSoon.AutoSize = True
        Me.lblTogetherSoon.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblTogetherSoon.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.lblTogetherSoon.Location = New System.Drawing.Point(20, 92)
        Me.lblTogetherSoon.Name = "lblTogetherSoon"
        Me.lblTogetherSoon.Size = New System.Drawing.Size(200, 15)
        Me.lblTogetherSoon.TabIndex = 4
        Me.lblTogetherSoon.Text = "▶ 다음 단계에서 연결됩니다."
        '
        'btnUploadTogether
        '
        Me.btnUploadTogether.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnUploadTogether.Enabled = False
        Me.btnUploadTogether.FlatAppearance.BorderSize = 0
        Me.btnUploadTogether.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUploadTogether.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnUploadTogether.ForeColor = System.Drawing.Color.White
        Me.btnUploadTogether.Location = New System.Drawing.Point(734, 46)
        Me.btnUploadTogether.Name = "btnUploadTogether"
        Me.btnUploadTogether.Size = New System.Drawing.Size(132, 50)
        Me.btnUploadTogether.TabIndex = 5
        Me.btnUploadTogether.Text = "앱 저장"
        Me.btnUploadTogether.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUploadTogether.UseVisualStyleBackColor = False
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 722)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(920, 48)
        Me.toolbarPanel.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(814, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 32)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblLastSave)
        Me.footerPanel.Controls.Add(Me.lblNotice)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 770)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(920, 30)
        Me.footerPanel.TabIndex = 4
        '
        'lblNotice
        '
        Me.lblNotice.AutoSize = False
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblNotice.Location = New System.Drawing.Point(8, 0)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lblNotice.Size = New System.Drawing.Size(620, 30)
        Me.lblNotice.TabIndex = 0
        Me.lblNotice.Text = "* 개인 저장은 자유입니다. '업로드'를 눌러야 학교 전체 선생님에게 배포됩니다."
        '
        'lblLastSave
        '
        Me.lblLastSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLastSave.AutoSize = False
        Me.lblLastSave.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblLastSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblLastSave.Location = New System.Drawing.Point(530, 0)
        Me.lblLastSave.Name = "lblLastSave"
        Me.lblLastSave.Padding = New System.Windows.Forms.Padding(0, 6, 8, 0)
        Me.lblLastSave.Size = New System.Drawing.Size(382, 30)
        Me.lblLastSave.TabIndex = 1
        Me.lblLastSave.Text = ""
        Me.lblLastSave.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SchoolShareForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New System.Drawing.Size(920, 800)
        Me.Controls.Add(Me.bodyPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.filterPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Name = "SchoolShareForm"
        Me.Text = "학교 전체 공유"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.filterPanel.ResumeLayout(False)
        Me.filterPanel.PerformLayout()
        Me.bodyPanel.ResumeLayout(False)
        Me.grpSchool.ResumeLayout(False)
        Me.grpSchool.PerformLayout()
        Me.grpGrade.ResumeLayout(False)
        Me.grpGrade.PerformLayout()
        Me.grpPersonal.ResumeLayout(False)
        Me.grpPersonal.PerformLayout()
        Me.grpTogether.ResumeLayout(False)
        Me.grpTogether.PerformLayout()
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents filterPanel As System.Windows.Forms.Panel
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblRole As System.Windows.Forms.Label
    Friend WithEvents bodyPanel As System.Windows.Forms.Panel
    Friend WithEvents grpSchool As System.Windows.Forms.GroupBox
    Friend WithEvents lblSchoolGuide As System.Windows.Forms.Label
    Friend WithEvents chkHaksa As System.Windows.Forms.CheckBox
    Friend WithEvents chkGong As System.Windows.Forms.CheckBox
    Friend WithEvents chkSisu As System.Windows.Forms.CheckBox
    Friend WithEvents chkSchoolHangsa As System.Windows.Forms.CheckBox
    Friend WithEvents lblWay As System.Windows.Forms.Label
    Friend WithEvents rdoNotify As System.Windows.Forms.RadioButton
    Friend WithEvents rdoForce As System.Windows.Forms.RadioButton
    Friend WithEvents lblOwner As System.Windows.Forms.Label
    Friend WithEvents btnOwner As System.Windows.Forms.Button
    Friend WithEvents lblSchoolLast As System.Windows.Forms.Label
    Friend WithEvents btnUploadSchool As System.Windows.Forms.Button
    Friend WithEvents grpGrade As System.Windows.Forms.GroupBox
    Friend WithEvents lblGradeGuide As System.Windows.Forms.Label
    Friend WithEvents chkGHaksa As System.Windows.Forms.CheckBox
    Friend WithEvents chkGGong As System.Windows.Forms.CheckBox
    Friend WithEvents chkGHangsa As System.Windows.Forms.CheckBox
    Friend WithEvents chkGProgress As System.Windows.Forms.CheckBox
    Friend WithEvents lblGradeSoon As System.Windows.Forms.Label
    Friend WithEvents btnUploadGrade As System.Windows.Forms.Button
    Friend WithEvents grpPersonal As System.Windows.Forms.GroupBox
    Friend WithEvents lblPersonalGuide As System.Windows.Forms.Label
    Friend WithEvents lblPersonalSoon As System.Windows.Forms.Label
    Friend WithEvents btnUploadPersonal As System.Windows.Forms.Button
    Friend WithEvents grpTogether As System.Windows.Forms.GroupBox
    Friend WithEvents lblTogetherGuide As System.Windows.Forms.Label
    Friend WithEvents chkTHangsa As System.Windows.Forms.CheckBox
    Friend WithEvents chkTGong As System.Windows.Forms.CheckBox
    Friend WithEvents chkTGHangsa As System.Windows.Forms.CheckBox
    Friend WithEvents lblTogetherSoon As System.Windows.Forms.Label
    Friend WithEvents btnUploadTogether As System.Windows.Forms.Button
    Friend WithEvents toolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblNotice As System.Windows.Forms.Label
    Friend WithEvents lblLastSave As System.Windows.Forms.Label

End Class
End Namespace
