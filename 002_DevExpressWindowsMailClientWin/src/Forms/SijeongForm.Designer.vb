Namespace Forms
Partial Public Class SijeongForm
    Inherits EduXtraForm

    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.pnlBar = New System.Windows.Forms.Panel()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblSuup = New System.Windows.Forms.Label()
        Me.numSuup = New System.Windows.Forms.NumericUpDown()
        Me.lblSwim = New System.Windows.Forms.Label()
        Me.numSwim = New System.Windows.Forms.NumericUpDown()
        Me.lblNoli = New System.Windows.Forms.Label()
        Me.numNoli = New System.Windows.Forms.NumericUpDown()
        Me.rdoByGrade = New System.Windows.Forms.RadioButton()
        Me.rdoByClass = New System.Windows.Forms.RadioButton()
        Me.btnSame = New System.Windows.Forms.Button()
        Me.btnLunch = New System.Windows.Forms.Button()
        Me.btnBulk = New System.Windows.Forms.Button()
        Me.btnCopyUp = New System.Windows.Forms.Button()
        Me.btnFillGrade = New System.Windows.Forms.Button()
        Me.btnStd = New System.Windows.Forms.Button()
        Me.lblDay = New System.Windows.Forms.Label()
        Me.cboDay = New System.Windows.Forms.ComboBox()
        Me.chkSimple = New System.Windows.Forms.CheckBox()
        Me.cboRoom = New System.Windows.Forms.ComboBox()
        Me.pnlGrid = New System.Windows.Forms.Panel()
        Me.pnlWarn = New System.Windows.Forms.Panel()
        Me.lblWarn = New System.Windows.Forms.Label()
        Me.btnFixOld = New System.Windows.Forms.Button()
        Me.btnWarnClose = New System.Windows.Forms.Button()
        Me.pnlSide = New System.Windows.Forms.Panel()
        Me.lblMine = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.lblFoot = New System.Windows.Forms.Label()
        Me.btnToRoom = New System.Windows.Forms.Button()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlWarn.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.pnlBar.SuspendLayout()
        Me.pnlSide.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        CType(Me.numSuup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numSwim, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numNoli, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Controls.Add(Me.lblSub)
        Me.pnlHeader.Controls.Add(Me.btnSave)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1500, 54)
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(18, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "학급 시정표"
        '
        'lblSub
        '
        Me.lblSub.AutoSize = True
        Me.lblSub.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblSub.Location = New System.Drawing.Point(160, 20)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Text = "급식시작시간과 다음교시 시간을 입력하세요  ·  여러 학년은 [급식시간 입력] · 한 학급만 고칠 때는 표의 주황·파랑 칸을 두 번"
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(1400, 12)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(80, 30)
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'pnlBar
        '
        Me.pnlBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(244, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.pnlBar.Controls.Add(Me.lblSchool)
        Me.pnlBar.Controls.Add(Me.lblSuup)
        Me.pnlBar.Controls.Add(Me.numSuup)
        Me.pnlBar.Controls.Add(Me.lblSwim)
        Me.pnlBar.Controls.Add(Me.numSwim)
        Me.pnlBar.Controls.Add(Me.lblNoli)
        Me.pnlBar.Controls.Add(Me.numNoli)
        Me.pnlBar.Controls.Add(Me.rdoByGrade)
        Me.pnlBar.Controls.Add(Me.rdoByClass)
        Me.pnlBar.Controls.Add(Me.btnLunch)
        Me.pnlBar.Controls.Add(Me.btnBulk)
        Me.pnlBar.Controls.Add(Me.btnSame)
        Me.pnlBar.Controls.Add(Me.btnCopyUp)
        Me.pnlBar.Controls.Add(Me.btnFillGrade)
        Me.pnlBar.Controls.Add(Me.chkSimple)
        Me.pnlBar.Controls.Add(Me.btnStd)
        Me.pnlBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlBar.Location = New System.Drawing.Point(0, 54)
        Me.pnlBar.Name = "pnlBar"
        Me.pnlBar.Size = New System.Drawing.Size(1500, 40)
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.lblSchool.Location = New System.Drawing.Point(18, 11)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Text = "우리 학교"
        '
        'rdoByGrade
        '
        Me.rdoByGrade.AutoSize = True
        Me.rdoByGrade.Checked = True
        Me.rdoByGrade.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.rdoByGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.rdoByGrade.Location = New System.Drawing.Point(216, 9)
        Me.rdoByGrade.Name = "rdoByGrade"
        Me.rdoByGrade.Text = "학년별"
        '
        'rdoByClass
        '
        Me.rdoByClass.AutoSize = True
        Me.rdoByClass.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.rdoByClass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.rdoByClass.Location = New System.Drawing.Point(296, 9)
        Me.rdoByClass.Name = "rdoByClass"
        Me.rdoByClass.Text = "학급별"
        '
        'lblSuup
        '
        Me.lblSuup.AutoSize = True
        Me.lblSuup.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblSuup.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblSuup.Location = New System.Drawing.Point(180, 12)
        Me.lblSuup.Name = "lblSuup"
        Me.lblSuup.Text = "수업"
        '
        'numSuup
        '
        Me.numSuup.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.numSuup.Location = New System.Drawing.Point(216, 8)
        Me.numSuup.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.numSuup.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.numSuup.Name = "numSuup"
        Me.numSuup.Size = New System.Drawing.Size(48, 25)
        Me.numSuup.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'lblSwim
        '
        Me.lblSwim.AutoSize = True
        Me.lblSwim.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblSwim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblSwim.Location = New System.Drawing.Point(272, 12)
        Me.lblSwim.Name = "lblSwim"
        Me.lblSwim.Text = "분 · 쉬는"
        '
        'numSwim
        '
        Me.numSwim.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.numSwim.Location = New System.Drawing.Point(336, 8)
        Me.numSwim.Maximum = New Decimal(New Integer() {40, 0, 0, 0})
        Me.numSwim.Minimum = New Decimal(New Integer() {0, 0, 0, 0})
        Me.numSwim.Name = "numSwim"
        Me.numSwim.Size = New System.Drawing.Size(48, 25)
        Me.numSwim.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'lblNoli
        '
        Me.lblNoli.AutoSize = True
        Me.lblNoli.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblNoli.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblNoli.Location = New System.Drawing.Point(392, 12)
        Me.lblNoli.Name = "lblNoli"
        Me.lblNoli.Text = "분 · 중간놀이"
        '
        'numNoli
        '
        Me.numNoli.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.numNoli.Location = New System.Drawing.Point(484, 8)
        Me.numNoli.Maximum = New Decimal(New Integer() {60, 0, 0, 0})
        Me.numNoli.Name = "numNoli"
        Me.numNoli.Size = New System.Drawing.Size(48, 25)
        '
        'btnLunch
        '
        Me.btnLunch.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnLunch.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLunch.FlatAppearance.BorderSize = 0
        Me.btnLunch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLunch.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnLunch.ForeColor = System.Drawing.Color.White
        Me.btnLunch.Location = New System.Drawing.Point(560, 6)
        Me.btnLunch.Name = "btnLunch"
        Me.btnLunch.Size = New System.Drawing.Size(118, 28)
        Me.btnLunch.Text = "✎ 한 학급"
        Me.btnLunch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLunch.UseVisualStyleBackColor = False
        '
        'btnBulk
        '
        Me.btnBulk.BackColor = System.Drawing.Color.FromArgb(CType(CType(196, Byte), Integer), CType(CType(106, Byte), Integer), CType(CType(36, Byte), Integer))
        Me.btnBulk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnBulk.FlatAppearance.BorderSize = 0
        Me.btnBulk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBulk.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnBulk.ForeColor = System.Drawing.Color.White
        Me.btnBulk.Location = New System.Drawing.Point(686, 6)
        Me.btnBulk.Name = "btnBulk"
        Me.btnBulk.Size = New System.Drawing.Size(170, 28)
        Me.btnBulk.Text = "급식시간 입력"
        Me.btnBulk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBulk.UseVisualStyleBackColor = False
        '
        'btnSame
        '
        Me.btnSame.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnSame.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSame.FlatAppearance.BorderSize = 0
        Me.btnSame.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSame.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSame.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.btnSame.Location = New System.Drawing.Point(864, 6)
        Me.btnSame.Name = "btnSame"
        Me.btnSame.Size = New System.Drawing.Size(140, 28)
        Me.btnSame.Text = "고른 학급 → 학년"
        Me.btnSame.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSame.UseVisualStyleBackColor = False
        '
        'btnCopyUp
        '
        Me.btnCopyUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnCopyUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCopyUp.FlatAppearance.BorderSize = 0
        Me.btnCopyUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCopyUp.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCopyUp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.btnCopyUp.Location = New System.Drawing.Point(1012, 6)
        Me.btnCopyUp.Name = "btnCopyUp"
        Me.btnCopyUp.Size = New System.Drawing.Size(110, 28)
        Me.btnCopyUp.Text = "윗 학급대로"
        Me.btnCopyUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCopyUp.UseVisualStyleBackColor = False
        '
        'btnFillGrade
        '
        Me.btnFillGrade.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(247, Byte), Integer))
        Me.btnFillGrade.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFillGrade.FlatAppearance.BorderSize = 0
        Me.btnFillGrade.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFillGrade.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFillGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.btnFillGrade.Location = New System.Drawing.Point(994, 6)
        Me.btnFillGrade.Name = "btnFillGrade"
        Me.btnFillGrade.Size = New System.Drawing.Size(140, 28)
        Me.btnFillGrade.Text = "학년끼리 묶어 채우기"
        Me.btnFillGrade.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFillGrade.UseVisualStyleBackColor = False
        '
        'btnStd
        '
        Me.btnStd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnStd.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(87, Byte), Integer))
        Me.btnStd.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStd.FlatAppearance.BorderSize = 0
        Me.btnStd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStd.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnStd.ForeColor = System.Drawing.Color.White
        Me.btnStd.Location = New System.Drawing.Point(1388, 6)
        Me.btnStd.Name = "btnStd"
        Me.btnStd.Size = New System.Drawing.Size(110, 28)
        Me.btnStd.Text = "기본시간 적용"
        Me.btnStd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnStd.UseVisualStyleBackColor = False
        '
        'cboRoom
        '
        Me.cboRoom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboRoom.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.cboRoom.Location = New System.Drawing.Point(1272, 8)
        Me.cboRoom.Name = "cboRoom"
        Me.cboRoom.Size = New System.Drawing.Size(108, 25)
        '
        'chkSimple
        '
        Me.chkSimple.AutoSize = True
        Me.chkSimple.Checked = True
        Me.chkSimple.Visible = False
        Me.chkSimple.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkSimple.ForeColor = System.Drawing.Color.FromArgb(CType(CType(32, Byte), Integer), CType(CType(54, Byte), Integer), CType(CType(79, Byte), Integer))
        Me.chkSimple.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkSimple.Location = New System.Drawing.Point(1184, 11)
        Me.chkSimple.Name = "chkSimple"
        Me.chkSimple.Text = "간단히 보기"
        Me.chkSimple.UseVisualStyleBackColor = True
        '
        'lblDay
        '
        Me.lblDay.AutoSize = True
        Me.lblDay.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblDay.ForeColor = System.Drawing.Color.FromArgb(CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(114, Byte), Integer))
        Me.lblDay.Location = New System.Drawing.Point(1146, 12)
        Me.lblDay.Name = "lblDay"
        Me.lblDay.Text = "특별실"
        '
        'cboDay
        '
        Me.cboDay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDay.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.cboDay.Location = New System.Drawing.Point(1196, 8)
        Me.cboDay.Name = "cboDay"
        Me.cboDay.Size = New System.Drawing.Size(72, 25)
        '
        'pnlWarn
        '
        Me.pnlWarn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.pnlWarn.Controls.Add(Me.lblWarn)
        Me.pnlWarn.Controls.Add(Me.btnFixOld)
        Me.pnlWarn.Controls.Add(Me.btnWarnClose)
        Me.pnlWarn.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlWarn.Location = New System.Drawing.Point(0, 94)
        Me.pnlWarn.Name = "pnlWarn"
        Me.pnlWarn.Size = New System.Drawing.Size(1500, 46)
        Me.pnlWarn.Visible = False
        '
        'lblWarn
        '
        Me.lblWarn.AutoSize = False
        Me.lblWarn.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblWarn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(95, Byte), Integer), CType(CType(10, Byte), Integer))
        Me.lblWarn.Location = New System.Drawing.Point(18, 6)
        Me.lblWarn.Name = "lblWarn"
        Me.lblWarn.Size = New System.Drawing.Size(1000, 34)
        Me.lblWarn.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFixOld
        '
        Me.btnFixOld.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFixOld.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(138, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnFixOld.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFixOld.FlatAppearance.BorderSize = 0
        Me.btnFixOld.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFixOld.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnFixOld.ForeColor = System.Drawing.Color.White
        Me.btnFixOld.Location = New System.Drawing.Point(1240, 8)
        Me.btnFixOld.Name = "btnFixOld"
        Me.btnFixOld.Size = New System.Drawing.Size(150, 30)
        Me.btnFixOld.Text = "바로잡아 넣기"
        Me.btnFixOld.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFixOld.UseVisualStyleBackColor = False
        '
        'btnWarnClose
        '
        Me.btnWarnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWarnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.btnWarnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnWarnClose.FlatAppearance.BorderSize = 0
        Me.btnWarnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWarnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnWarnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.btnWarnClose.Location = New System.Drawing.Point(1400, 8)
        Me.btnWarnClose.Name = "btnWarnClose"
        Me.btnWarnClose.Size = New System.Drawing.Size(80, 30)
        Me.btnWarnClose.Text = "닫기"
        Me.btnWarnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnWarnClose.UseVisualStyleBackColor = False
        '
        'pnlGrid
        '
        Me.pnlGrid.BackColor = System.Drawing.Color.White
        Me.pnlGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlGrid.Location = New System.Drawing.Point(0, 94)
        Me.pnlGrid.Name = "pnlGrid"
        Me.pnlGrid.Size = New System.Drawing.Size(1200, 700)
        Me.pnlGrid.Controls.Add(Me.cboRoom)
        Me.pnlGrid.Controls.Add(Me.lblDay)
        Me.pnlGrid.Controls.Add(Me.cboDay)
        '
        'pnlSide
        '
        Me.pnlSide.BackColor = System.Drawing.Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(252, Byte), Integer), CType(CType(254, Byte), Integer))
        Me.pnlSide.Controls.Add(Me.lblInfo)
        Me.pnlSide.Controls.Add(Me.lblMine)
        Me.pnlSide.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSide.Location = New System.Drawing.Point(1200, 94)
        Me.pnlSide.Name = "pnlSide"
        Me.pnlSide.Padding = New System.Windows.Forms.Padding(12, 12, 12, 12)
        Me.pnlSide.Size = New System.Drawing.Size(300, 700)
        '
        'lblMine
        '
        Me.lblMine.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(246, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblMine.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblMine.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblMine.ForeColor = System.Drawing.Color.FromArgb(CType(CType(138, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(16, Byte), Integer))
        Me.lblMine.Location = New System.Drawing.Point(12, 12)
        Me.lblMine.Name = "lblMine"
        Me.lblMine.Padding = New System.Windows.Forms.Padding(14, 10, 14, 8)
        Me.lblMine.Size = New System.Drawing.Size(276, 66)
        Me.lblMine.Text = "우리 반"
        '
        'lblInfo
        '
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfo.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(58, Byte), Integer), CType(CType(74, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lblInfo.Location = New System.Drawing.Point(12, 74)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(14, 14, 6, 6)
        Me.lblInfo.Size = New System.Drawing.Size(276, 610)
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(250, Byte), Integer), CType(CType(253, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.lblFoot)
        Me.pnlFooter.Controls.Add(Me.btnToRoom)
        Me.pnlHeader.Controls.Add(Me.btnHwp)
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 794)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(1500, 44)
        '
        'lblFoot
        '
        Me.lblFoot.AutoSize = True
        Me.lblFoot.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblFoot.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(125, Byte), Integer))
        Me.lblFoot.Location = New System.Drawing.Point(18, 14)
        Me.lblFoot.Name = "lblFoot"
        Me.lblFoot.Text = "비어 있는 학급은 학년 → 학교 → 표준형을 따릅니다"
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.White
        Me.btnHwp.Location = New System.Drawing.Point(1364, 10)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(116, 34)
        Me.btnHwp.Text = "한글 변환"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        '
        'btnToRoom
        '
        Me.btnToRoom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnToRoom.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(87, Byte), Integer))
        Me.btnToRoom.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToRoom.FlatAppearance.BorderSize = 0
        Me.btnToRoom.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToRoom.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnToRoom.ForeColor = System.Drawing.Color.White
        Me.btnToRoom.Location = New System.Drawing.Point(1240, 8)
        Me.btnToRoom.Name = "btnToRoom"
        Me.btnToRoom.Size = New System.Drawing.Size(150, 28)
        Me.btnToRoom.Text = "특별실 배정으로"
        Me.btnToRoom.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnToRoom.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.White
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 1
        Me.btnClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnClose.Location = New System.Drawing.Point(1400, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'SijeongForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1500, 838)
        Me.Controls.Add(Me.pnlGrid)
        Me.Controls.Add(Me.pnlWarn)
        Me.Controls.Add(Me.pnlSide)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlBar)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "SijeongForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EASYEDU 교육과정 2026 - 학급 시정표"
        Me.pnlWarn.ResumeLayout(False)
        Me.pnlWarn.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlBar.ResumeLayout(False)
        Me.pnlBar.PerformLayout()
        Me.pnlSide.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlFooter.PerformLayout()
        CType(Me.numSuup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numSwim, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numNoli, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents pnlBar As System.Windows.Forms.Panel
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblSuup As System.Windows.Forms.Label
End Class
End Namespace
