Namespace Forms
Partial Public Class StartForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel    = New System.Windows.Forms.Panel()
        Me.lblSub         = New System.Windows.Forms.Label()
        Me.lblTitle       = New System.Windows.Forms.Label()
        Me.logoLbl        = New System.Windows.Forms.Label()
        Me.btnPass        = New System.Windows.Forms.Button()
        Me.btnRegister    = New System.Windows.Forms.Button()
        Me.lblTeacher     = New System.Windows.Forms.Label()
        Me.lblTeacherName = New System.Windows.Forms.Label()
        Me.cmbHakban      = New System.Windows.Forms.ComboBox()
        Me.lblPassCap     = New System.Windows.Forms.Label()
        Me.lblFindPass    = New System.Windows.Forms.Label()
        Me.lblHome        = New System.Windows.Forms.Label()
        Me.txtPass        = New System.Windows.Forms.TextBox()
        Me.chkSavePass    = New System.Windows.Forms.CheckBox()
        Me.lblShowPass    = New System.Windows.Forms.Label()
        Me.lblChangePass  = New System.Windows.Forms.Label()
        Me.lblHakbanCap   = New System.Windows.Forms.Label()
        Me.lblSchool      = New System.Windows.Forms.Label()
        Me.footerPanel    = New System.Windows.Forms.Panel()
        Me.btnUpdate      = New System.Windows.Forms.LinkLabel()
        Me.btnDbTest      = New System.Windows.Forms.LinkLabel()
        Me.btnResetTiles  = New System.Windows.Forms.LinkLabel()
        Me.btnDarkMode    = New System.Windows.Forms.LinkLabel()
        Me.btnCollapse    = New System.Windows.Forms.Button()
        Me.lblVer         = New System.Windows.Forms.Label()
        Me.lblPermission  = New System.Windows.Forms.Label()
        Me.tileControl    = New DevExpress.XtraEditors.TileControl()
        Me.grpEdu         = New DevExpress.XtraEditors.TileGroup()
        Me.tileCurri      = New DevExpress.XtraEditors.TileItem()
        Me.tileWeekly     = New DevExpress.XtraEditors.TileItem()
        Me.tileEval       = New DevExpress.XtraEditors.TileItem()
        Me.grpCollab      = New DevExpress.XtraEditors.TileGroup()
        Me.tileChat       = New DevExpress.XtraEditors.TileItem()
        Me.tileAlrimi     = New DevExpress.XtraEditors.TileItem()
        Me.tileResearch   = New DevExpress.XtraEditors.TileItem()
        Me.tileTnote      = New DevExpress.XtraEditors.TileItem()
        Me.tileTdrive     = New DevExpress.XtraEditors.TileItem()
        Me.tileEduMaterial  = New DevExpress.XtraEditors.TileItem()
        Me.tileWorkMaterial = New DevExpress.XtraEditors.TileItem()
        Me.grpEtc         = New DevExpress.XtraEditors.TileGroup()
        Me.tilePlan       = New DevExpress.XtraEditors.TileItem()
        Me.tileTuk        = New DevExpress.XtraEditors.TileItem()
        Me.tileSpecial    = New DevExpress.XtraEditors.TileItem()
        Me.tileUserMgr    = New DevExpress.XtraEditors.TileItem()
        Me.tileRemote     = New DevExpress.XtraEditors.TileItem()
        Me.grpHelp        = New DevExpress.XtraEditors.TileGroup()
        Me.tileHelp       = New DevExpress.XtraEditors.TileItem()
        Me.tileOnboarding = New DevExpress.XtraEditors.TileItem()
        Me.tileTip        = New DevExpress.XtraEditors.TileItem()
        Me.tileMunjang    = New DevExpress.XtraEditors.TileItem()
        Me.tileSurvey     = New DevExpress.XtraEditors.TileItem()
        Me.headerPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor  = LanleNixColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.btnCollapse)
        Me.headerPanel.Controls.Add(Me.btnRegister)
        Me.headerPanel.Controls.Add(Me.btnPass)
        Me.headerPanel.Controls.Add(Me.lblFindPass)
        Me.headerPanel.Controls.Add(Me.lblChangePass)
        Me.headerPanel.Controls.Add(Me.lblShowPass)
        Me.headerPanel.Controls.Add(Me.chkSavePass)
        Me.headerPanel.Controls.Add(Me.txtPass)
        Me.headerPanel.Controls.Add(Me.lblPassCap)
        Me.headerPanel.Controls.Add(Me.cmbHakban)
        Me.headerPanel.Controls.Add(Me.lblHakbanCap)
        Me.headerPanel.Controls.Add(Me.lblSchool)
        Me.headerPanel.Controls.Add(Me.lblTeacher)
        Me.headerPanel.Controls.Add(Me.lblTeacherName)
        Me.headerPanel.Controls.Add(Me.lblSub)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Controls.Add(Me.logoLbl)
        Me.headerPanel.Dock     = System.Windows.Forms.DockStyle.Left
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name     = "headerPanel"
        Me.headerPanel.Size     = New System.Drawing.Size(SIDE_W_FULL, 950)
        '
        'logoLbl
        '
        Me.logoLbl.BackColor = System.Drawing.Color.White
        Me.logoLbl.Font      = New System.Drawing.Font("Segoe UI", 15.0!, System.Drawing.FontStyle.Bold)
        Me.logoLbl.ForeColor  = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(182, Byte), Integer))
        Me.logoLbl.Location   = New System.Drawing.Point(44, 50)
        Me.logoLbl.Name       = "logoLbl"
        Me.logoLbl.Size       = New System.Drawing.Size(54, 54)
        Me.logoLbl.TabIndex   = 2
        Me.logoLbl.Text       = ""
        Me.logoLbl.TextAlign  = System.Drawing.ContentAlignment.MiddleCenter
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize  = True
        Me.lblTitle.Font      = New System.Drawing.Font("Segoe UI", 25.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor  = System.Drawing.Color.White
        Me.lblTitle.Location   = New System.Drawing.Point(42, 74)
        Me.lblTitle.Name       = "lblTitle"
        Me.lblTitle.Text       = "Lanlenix 2026"
        Me.lblTitle.TabIndex   = 0
        '
        'lblSub
        '
        Me.lblSub.AutoSize  = True
        Me.lblSub.Font      = New System.Drawing.Font("Segoe UI", 10.0!)
        Me.lblSub.ForeColor  = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.lblSub.Location   = New System.Drawing.Point(46, 176)
        Me.lblSub.Name       = "lblSub"
        Me.lblSub.Text       = "Curriculum Management"
        Me.lblSub.TabIndex   = 1
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize    = False
        Me.lblSchool.BackColor   = System.Drawing.Color.White
        Me.lblSchool.BorderStyle  = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblSchool.Font        = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.lblSchool.ForeColor   = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lblSchool.Location    = New System.Drawing.Point(44, 194)
        Me.lblSchool.Name        = "lblSchool"
        Me.lblSchool.Padding     = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblSchool.Size        = New System.Drawing.Size(237, 30)
        Me.lblSchool.Text        = "○○초등학교 [시도]"
        Me.lblSchool.TextAlign   = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblSchool.TabIndex    = 0
        '
        'lblHakbanCap
        '
        Me.lblHakbanCap.AutoSize  = True
        Me.lblHakbanCap.Font      = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblHakbanCap.ForeColor  = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblHakbanCap.Location   = New System.Drawing.Point(44, 252)
        Me.lblHakbanCap.Name       = "lblHakbanCap"
        Me.lblHakbanCap.Text       = "학년-반"
        Me.lblHakbanCap.TabIndex   = 1
        '
        'cmbHakban
        '
        Me.cmbHakban.DropDownStyle  = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHakban.FlatStyle      = System.Windows.Forms.FlatStyle.Flat
        Me.cmbHakban.Font           = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.cmbHakban.Location       = New System.Drawing.Point(44, 276)
        Me.cmbHakban.Name           = "cmbHakban"
        Me.cmbHakban.Size           = New System.Drawing.Size(237, 30)
        Me.cmbHakban.TabIndex       = 2
        '
        'lblPassCap
        '
        Me.lblPassCap.AutoSize    = True
        Me.lblPassCap.BackColor   = System.Drawing.Color.Transparent
        Me.lblPassCap.Font        = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblPassCap.ForeColor   = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblPassCap.Location    = New System.Drawing.Point(44, 330)
        Me.lblPassCap.Name        = "lblPassCap"
        Me.lblPassCap.Text        = ""
        Me.lblPassCap.TabIndex    = 6
        Me.lblPassCap.Visible     = False
        '
        'txtPass
        '
        Me.txtPass.BorderStyle  = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtPass.Font         = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.txtPass.Location     = New System.Drawing.Point(44, 354)
        Me.txtPass.Name         = "txtPass"
        Me.txtPass.PasswordChar = ChrW(&H25CF)
        Me.txtPass.Size         = New System.Drawing.Size(237, 30)
        Me.txtPass.TabIndex     = 7
        Me.txtPass.Visible      = False
        '
        'lblShowPass
        '
        Me.lblShowPass.AutoSize  = False
        Me.lblShowPass.BackColor = System.Drawing.Color.Transparent
        Me.lblShowPass.Cursor    = System.Windows.Forms.Cursors.Hand
        Me.lblShowPass.ForeColor  = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblShowPass.Location   = New System.Drawing.Point(406, 426)
        Me.lblShowPass.Name       = "lblShowPass"
        Me.lblShowPass.Size       = New System.Drawing.Size(30, 24)
        Me.lblShowPass.Text       = ""
        Me.lblShowPass.TabIndex   = 8
        Me.lblShowPass.Visible    = False
        '
        'chkSavePass
        '
        Me.chkSavePass.AutoSize  = True
        Me.chkSavePass.BackColor = System.Drawing.Color.Transparent
        Me.chkSavePass.Font      = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.chkSavePass.ForeColor = System.Drawing.Color.White
        Me.chkSavePass.Location  = New System.Drawing.Point(44, 390)
        Me.chkSavePass.Name      = "chkSavePass"
        Me.chkSavePass.Text      = "비번 저장"
        Me.chkSavePass.TabIndex  = 9
        Me.chkSavePass.Visible   = False
        '
        'lblChangePass
        '
        Me.lblChangePass.AutoSize  = True
        Me.lblChangePass.BackColor = System.Drawing.Color.Transparent
        Me.lblChangePass.Cursor    = System.Windows.Forms.Cursors.Hand
        Me.lblChangePass.Font      = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Underline)
        Me.lblChangePass.ForeColor  = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblChangePass.Location   = New System.Drawing.Point(377, 509)
        Me.lblChangePass.Name       = "lblChangePass"
        Me.lblChangePass.Text       = "비번변경"
        Me.lblChangePass.TabIndex   = 10
        Me.lblChangePass.Visible    = False
        '
        'lblFindPass
        '
        Me.lblFindPass.AutoSize  = True
        Me.lblFindPass.BackColor = System.Drawing.Color.Transparent
        Me.lblFindPass.Cursor    = System.Windows.Forms.Cursors.Hand
        Me.lblFindPass.Font      = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Underline)
        Me.lblFindPass.ForeColor  = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblFindPass.Location   = New System.Drawing.Point(304, 509)
        Me.lblFindPass.Name       = "lblFindPass"
        Me.lblFindPass.Text       = "비번찾기"
        Me.lblFindPass.TabIndex   = 11
        Me.lblFindPass.Visible    = False
        '
        'lblTeacher
        '
        Me.lblTeacher.AutoSize  = True
        Me.lblTeacher.Font      = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblTeacher.ForeColor  = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblTeacher.Location   = New System.Drawing.Point(44, 170)
        Me.lblTeacher.Name       = "lblTeacher"
        Me.lblTeacher.Text       = "학교명"
        Me.lblTeacher.TabIndex   = 3
        '
        'lblTeacherName
        '
        Me.lblTeacherName.AutoSize  = True
        Me.lblTeacherName.Font      = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblTeacherName.ForeColor  = System.Drawing.Color.White
        Me.lblTeacherName.Location   = New System.Drawing.Point(44, 317)
        Me.lblTeacherName.Name       = "lblTeacherName"
        Me.lblTeacherName.Text       = ""
        Me.lblTeacherName.TabIndex   = 12
        '
        'btnRegister
        '
        Me.btnRegister.BackColor   = System.Drawing.Color.White
        Me.btnRegister.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnRegister.FlatStyle   = System.Windows.Forms.FlatStyle.Flat
        Me.btnRegister.Font        = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnRegister.ForeColor   = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(123, Byte), Integer), CType(CType(188, Byte), Integer))
        Me.btnRegister.Location    = New System.Drawing.Point(161, 374)
        Me.btnRegister.Name        = "btnRegister"
        Me.btnRegister.Size        = New System.Drawing.Size(120, 28)
        Me.btnRegister.TabIndex    = 4
        Me.btnRegister.Text        = "등록"
        '
        'btnCollapse
        '
        Me.btnCollapse.Anchor      = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnCollapse.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btnCollapse.Cursor      = System.Windows.Forms.Cursors.Hand
        Me.btnCollapse.FlatAppearance.BorderSize = 0
        Me.btnCollapse.FlatStyle   = System.Windows.Forms.FlatStyle.Flat
        Me.btnCollapse.Font        = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.btnCollapse.ForeColor   = System.Drawing.Color.White
        Me.btnCollapse.Location    = New System.Drawing.Point(288, 8)
        Me.btnCollapse.Name        = "btnCollapse"
        Me.btnCollapse.Size        = New System.Drawing.Size(24, 24)
        Me.btnCollapse.TabIndex    = 9
        Me.btnCollapse.Text        = "◀"
        Me.btnCollapse.TextAlign   = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCollapse.UseVisualStyleBackColor = False
        Me.btnRegister.TextAlign   = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRegister.UseVisualStyleBackColor = False
        Me.btnRegister.Cursor    = System.Windows.Forms.Cursors.Hand
        '
        'btnPass
        '
        Me.btnPass.BackColor   = System.Drawing.Color.FromArgb(CType(CType(72, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.btnPass.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.btnPass.FlatStyle   = System.Windows.Forms.FlatStyle.Flat
        Me.btnPass.Font        = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.btnPass.ForeColor   = System.Drawing.Color.White
        Me.btnPass.AutoSize    = False
        Me.btnPass.Location    = New System.Drawing.Point(211, 313)
        Me.btnPass.Name        = "btnPass"
        Me.btnPass.Padding     = New System.Windows.Forms.Padding(0)
        Me.btnPass.Size        = New System.Drawing.Size(70, 24)
        Me.btnPass.TabIndex    = 5
        Me.btnPass.Text        = "비번등록"
        Me.btnPass.TextAlign   = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPass.UseVisualStyleBackColor = False
        Me.btnPass.Cursor    = System.Windows.Forms.Cursors.Hand
        '
        'tileControl
        '
        Me.tileControl.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.tileControl.Dock      = System.Windows.Forms.DockStyle.Fill
        Me.tileControl.Groups.Add(Me.grpEdu)
        Me.tileControl.Groups.Add(Me.grpCollab)
        Me.tileControl.Groups.Add(Me.grpEtc)
        Me.tileControl.Location  = New System.Drawing.Point(0, 124)
        Me.tileControl.Name      = "tileControl"
        Me.tileControl.Padding   = New System.Windows.Forms.Padding(24, 18, 24, 18)
        Me.tileControl.Size      = New System.Drawing.Size(1000, 512)
        Me.tileControl.TabIndex  = 2
        Me.tileControl.Text      = "tileControl"
        '
        'grpEdu
        '
        Me.grpEdu.Items.Add(Me.tileCurri)
        Me.grpEdu.Items.Add(Me.tileWeekly)
        Me.grpEdu.Items.Add(Me.tileEduMaterial)
        Me.grpEdu.Name = "grpEdu"
        '
        'tileCurri
        '
        Me.tileCurri.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileCurri.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileCurri.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileCurri.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileCurri.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileCurri.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileCurri.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileCurri.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileCurri1 As New DevExpress.XtraEditors.TileItemElement()
        tileCurri1.Text          = "교육과정"
        tileCurri1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileCurri.Elements.Add(tileCurri1)
        Me.tileCurri.ItemSize    = DevExpress.XtraEditors.TileItemSize.Wide
        Me.tileCurri.Name        = "tileCurri"
        Me.tileCurri.Tag         = "curri"
        '
        'tileWeekly
        '
        Me.tileWeekly.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileWeekly.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileWeekly.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileWeekly.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileWeekly.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileWeekly.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileWeekly.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileWeekly.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileWeekly1 As New DevExpress.XtraEditors.TileItemElement()
        tileWeekly1.Text          = "주간학습"
        tileWeekly1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileWeekly.Elements.Add(tileWeekly1)
        Me.tileWeekly.Name = "tileWeekly"
        Me.tileWeekly.Tag  = "weekly"
        '
        'tileEval
        '
        Me.tileEval.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileEval.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileEval.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileEval.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 8.5F, System.Drawing.FontStyle.Bold)
        Me.tileEval.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileEval.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileEval.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileEval.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileEval1 As New DevExpress.XtraEditors.TileItemElement()
        tileEval1.Text          = "평가/반편성"
        tileEval1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileEval.Elements.Add(tileEval1)
        Me.tileEval.Name = "tileEval"
        Me.tileEval.Tag  = "eval"
        '
        'grpCollab
        '
        Me.grpCollab.Items.Add(Me.tileChat)
        Me.grpCollab.Items.Add(Me.tileAlrimi)
        Me.grpCollab.Items.Add(Me.tileResearch)
        Me.grpCollab.Items.Add(Me.tileTnote)
        Me.grpCollab.Items.Add(Me.tileTdrive)
        Me.grpCollab.Items.Add(Me.tileEval)
        Me.grpCollab.Items.Add(Me.tileWorkMaterial)
        Me.grpCollab.Items.Add(Me.tileMunjang)
        Me.grpCollab.Items.Add(Me.tileSurvey)
        Me.grpCollab.Name = "grpCollab"
        '
        'tileChat
        '
        Me.tileChat.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileChat.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileChat.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileChat.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileChat.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileChat.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileChat.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileChat.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileChat1 As New DevExpress.XtraEditors.TileItemElement()
        tileChat1.Text          = "이지에듀 채팅"
        tileChat1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileChat.Elements.Add(tileChat1)
        Me.tileChat.ItemSize    = DevExpress.XtraEditors.TileItemSize.Wide
        Me.tileChat.Name        = "tileChat"
        Me.tileChat.Tag         = "chat"
        '
        'tileAlrimi
        '
        Me.tileAlrimi.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileAlrimi.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileAlrimi.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileAlrimi.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileAlrimi.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileAlrimi.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileAlrimi.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileAlrimi.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileAlrimi1 As New DevExpress.XtraEditors.TileItemElement()
        tileAlrimi1.Text          = "반편성"
        tileAlrimi1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileAlrimi.Elements.Add(tileAlrimi1)
        Me.tileAlrimi.Name = "tileAlrimi"
        Me.tileAlrimi.Tag  = "banpyeon"
        '
        'tileResearch
        '
        Me.tileResearch.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileResearch.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileResearch.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileResearch.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.tileResearch.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileResearch.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileResearch.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileResearch.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileResearch1 As New DevExpress.XtraEditors.TileItemElement()
        tileResearch1.Text          = "함문서"
        tileResearch1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileResearch.Elements.Add(tileResearch1)
        Me.tileResearch.Name = "tileResearch"
        Me.tileResearch.Tag  = "research"
        '
        'tileTnote
        '
        Me.tileTnote.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTnote.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTnote.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileTnote.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileTnote.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileTnote.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileTnote.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileTnote.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileTnote1 As New DevExpress.XtraEditors.TileItemElement()
        tileTnote1.Text          = "교무수첩"
        tileTnote1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileTnote.Elements.Add(tileTnote1)
        Me.tileTnote.Name = "tileTnote"
        Me.tileTnote.Tag  = "tnote"
        '
        'tileTdrive
        '
        Me.tileTdrive.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTdrive.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTdrive.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileTdrive.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileTdrive.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileTdrive.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileTdrive.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileTdrive.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileTdrive1 As New DevExpress.XtraEditors.TileItemElement()
        tileTdrive1.Text          = "드라이브"
        tileTdrive1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileTdrive.Elements.Add(tileTdrive1)
        Me.tileTdrive.Name = "tileTdrive"
        Me.tileTdrive.Tag  = "tdrive"
        '
        'tileEduMaterial
        '
        Me.tileEduMaterial.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileEduMaterial.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileEduMaterial.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileEduMaterial.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileEduMaterial.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileEduMaterial.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileEduMaterial.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileEduMaterial.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileEduMaterial1 As New DevExpress.XtraEditors.TileItemElement()
        tileEduMaterial1.Text          = "학습자료"
        tileEduMaterial1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileEduMaterial.Elements.Add(tileEduMaterial1)
        Me.tileEduMaterial.Name = "tileEduMaterial"
        Me.tileEduMaterial.Tag  = "edumaterial"
        '
        'tileWorkMaterial
        '
        Me.tileWorkMaterial.AppearanceItem.Normal.BackColor  = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileWorkMaterial.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileWorkMaterial.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileWorkMaterial.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileWorkMaterial.AppearanceItem.Normal.Options.UseBackColor  = True
        Me.tileWorkMaterial.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileWorkMaterial.AppearanceItem.Normal.Options.UseForeColor  = True
        Me.tileWorkMaterial.AppearanceItem.Normal.Options.UseFont       = True
        Dim tileWorkMaterial1 As New DevExpress.XtraEditors.TileItemElement()
        tileWorkMaterial1.Text          = "업무자료"
        tileWorkMaterial1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileWorkMaterial.Elements.Add(tileWorkMaterial1)
        Me.tileWorkMaterial.Name = "tileWorkMaterial"
        Me.tileWorkMaterial.Tag  = "workmaterial"
        '
        'grpEtc
        '
        Me.grpEtc.Items.Add(Me.tilePlan)
        Me.grpEtc.Items.Add(Me.tileTuk)
        Me.grpEtc.Items.Add(Me.tileHelp)
        Me.grpEtc.Items.Add(Me.tileOnboarding)
        Me.grpEtc.Items.Add(Me.tileTip)
        Me.grpEtc.Items.Add(Me.tileRemote)
        Me.grpEtc.Items.Add(Me.tileSpecial)
        Me.grpEtc.Items.Add(Me.tileUserMgr)
        Me.grpEtc.Name = "grpEtc"
        '
        'tilePlan
        '
        Me.tilePlan.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tilePlan.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tilePlan.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tilePlan.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tilePlan.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tilePlan.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tilePlan.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tilePlan.AppearanceItem.Normal.Options.UseFont        = True
        Dim tilePlan1 As New DevExpress.XtraEditors.TileItemElement()
        tilePlan1.Text          = "투게더"
        tilePlan1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tilePlan.Elements.Add(tilePlan1)
        Me.tilePlan.Name = "tilePlan"
        Me.tilePlan.Tag  = "plan"
        '
        'tileTuk
        '
        Me.tileTuk.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTuk.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTuk.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileTuk.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileTuk.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileTuk.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileTuk.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileTuk.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileTuk1 As New DevExpress.XtraEditors.TileItemElement()
        tileTuk1.Text          = "오늘 수업"
        tileTuk1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileTuk.Elements.Add(tileTuk1)
        Me.tileTuk.Name = "tileTuk"
        Me.tileTuk.Tag  = "tuk"
        '
        'tileSpecial
        '
        Me.tileSpecial.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileSpecial.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileSpecial.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileSpecial.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileSpecial.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileSpecial.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileSpecial.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileSpecial.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileSpecial1 As New DevExpress.XtraEditors.TileItemElement()
        tileSpecial1.Text          = "특별실"
        tileSpecial1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileSpecial.Elements.Add(tileSpecial1)
        Me.tileSpecial.Name = "tileSpecial"
        Me.tileSpecial.Tag  = "special"
        '
        'tileUserMgr
        '
        Me.tileUserMgr.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileUserMgr.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileUserMgr.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileUserMgr.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileUserMgr.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileUserMgr.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileUserMgr.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileUserMgr.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileUserMgr1 As New DevExpress.XtraEditors.TileItemElement()
        tileUserMgr1.Text          = ""
        tileUserMgr1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileUserMgr.Elements.Add(tileUserMgr1)
        Me.tileUserMgr.Name = "tileUserMgr"
        Me.tileUserMgr.Tag  = "addprog"
        '
        'tileRemote
        '
        Me.tileRemote.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileRemote.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileRemote.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileRemote.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileRemote.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileRemote.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileRemote.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileRemote.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileRemote1 As New DevExpress.XtraEditors.TileItemElement()
        tileRemote1.Text          = "원격지원"
        tileRemote1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileRemote.Elements.Add(tileRemote1)
        Me.tileRemote.Name = "tileRemote"
        Me.tileRemote.Tag  = "remote"
        '
        'grpHelp
        '
        Me.grpHelp.Name = "grpHelp"
        '
        'tileHelp
        '
        Me.tileHelp.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileHelp.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileHelp.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileHelp.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileHelp.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileHelp.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileHelp.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileHelp.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileHelp1 As New DevExpress.XtraEditors.TileItemElement()
        tileHelp1.Text          = "도움말"
        tileHelp1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileHelp.Elements.Add(tileHelp1)
        Me.tileHelp.Name = "tileHelp"
        Me.tileHelp.Tag  = "help"
        '
        'tileOnboarding
        '
        Me.tileOnboarding.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileOnboarding.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileOnboarding.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileOnboarding.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileOnboarding.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileOnboarding.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileOnboarding.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileOnboarding.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileOnboarding1 As New DevExpress.XtraEditors.TileItemElement()
        tileOnboarding1.Text          = "처음 안내"
        tileOnboarding1.TextAlignment  = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileOnboarding.Elements.Add(tileOnboarding1)
        Me.tileOnboarding.Name = "tileOnboarding"
        Me.tileOnboarding.Tag  = "onboarding"
        '
        'tileTip
        '
        Me.tileTip.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTip.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileTip.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileTip.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileTip.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileTip.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileTip.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileTip.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileTip1 As New DevExpress.XtraEditors.TileItemElement()
        tileTip1.Text          = "팁"
        tileTip1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileTip.Elements.Add(tileTip1)
        Me.tileTip.Name = "tileTip"
        Me.tileTip.Tag  = "tip"
        '
        'tileMunjang
        '
        Me.tileMunjang.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileMunjang.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileMunjang.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileMunjang.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileMunjang.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileMunjang.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileMunjang.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileMunjang.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileMunjang1 As New DevExpress.XtraEditors.TileItemElement()
        tileMunjang1.Text          = "내문장"
        tileMunjang1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileMunjang.Elements.Add(tileMunjang1)
        Me.tileMunjang.Name = "tileMunjang"
        Me.tileMunjang.Tag  = "munjang"
        '
        'tileSurvey
        '
        Me.tileSurvey.AppearanceItem.Normal.BackColor   = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileSurvey.AppearanceItem.Normal.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.tileSurvey.AppearanceItem.Normal.ForeColor  = System.Drawing.Color.White
        Me.tileSurvey.AppearanceItem.Normal.Font       = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.tileSurvey.AppearanceItem.Normal.Options.UseBackColor   = True
        Me.tileSurvey.AppearanceItem.Normal.Options.UseBorderColor = True
        Me.tileSurvey.AppearanceItem.Normal.Options.UseForeColor   = True
        Me.tileSurvey.AppearanceItem.Normal.Options.UseFont        = True
        Dim tileSurvey1 As New DevExpress.XtraEditors.TileItemElement()
        tileSurvey1.Text          = "설문"
        tileSurvey1.TextAlignment = DevExpress.XtraEditors.TileItemContentAlignment.MiddleCenter
        Me.tileSurvey.Elements.Add(tileSurvey1)
        Me.tileSurvey.Name = "tileSurvey"
        Me.tileSurvey.Tag  = "survey"
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnUpdate)
        Me.footerPanel.Controls.Add(Me.btnDbTest)
        Me.footerPanel.Controls.Add(Me.btnResetTiles)
        Me.footerPanel.Controls.Add(Me.btnDarkMode)
        Me.footerPanel.Controls.Add(Me.lblHome)
        Me.footerPanel.Controls.Add(Me.lblPermission)
        Me.footerPanel.Controls.Add(Me.lblVer)
        Me.footerPanel.Dock     = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 656)
        Me.footerPanel.Name     = "footerPanel"
        Me.footerPanel.Size     = New System.Drawing.Size(1000, 34)
        Me.footerPanel.TabIndex = 3
        '
        'lblVer
        '
        Me.lblVer.Anchor    = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.lblVer.AutoSize  = True
        Me.lblVer.Font      = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblVer.BackColor = System.Drawing.Color.Transparent
        Me.lblVer.ForeColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.lblVer.Location  = New System.Drawing.Point(24, 8)
        Me.lblVer.Name      = "lblVer"
        Me.lblVer.Text      = "버전"
        Me.lblVer.TabIndex  = 0
        '
        'lblPermission
        '
        Me.lblPermission.Anchor    = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.lblPermission.AutoSize  = True
        Me.lblPermission.Cursor    = System.Windows.Forms.Cursors.Hand
        Me.lblPermission.Font      = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblPermission.BackColor = System.Drawing.Color.Transparent
        Me.lblPermission.ForeColor = System.Drawing.Color.FromArgb(CType(CType(205, Byte), Integer), CType(CType(208, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.lblPermission.Location  = New System.Drawing.Point(690, 8)
        Me.lblPermission.Name      = "lblPermission"
        Me.lblPermission.Text      = "사용권한 : "
        Me.lblPermission.TabIndex  = 2
        Me.lblPermission.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblHome
        '
        Me.lblHome.Anchor    = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.lblHome.AutoSize  = True
        Me.lblHome.BackColor = System.Drawing.Color.Transparent
        Me.lblHome.Cursor    = System.Windows.Forms.Cursors.Hand
        Me.lblHome.Font      = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Underline)
        Me.lblHome.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(200, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblHome.Location  = New System.Drawing.Point(812, 8)
        Me.lblHome.Name      = "lblHome"
        Me.lblHome.Text      = "홈페이지  www.lanlenix.example"
        Me.lblHome.TabIndex  = 3
        '
        'btnUpdate
        '
        Me.btnUpdate.Anchor           = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.btnUpdate.AutoSize         = True
        Me.btnUpdate.BackColor        = System.Drawing.Color.Transparent
        Me.btnUpdate.Cursor           = System.Windows.Forms.Cursors.Hand
        Me.btnUpdate.Font             = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnUpdate.LinkBehavior     = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.btnUpdate.LinkColor        = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnUpdate.ActiveLinkColor  = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnUpdate.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnUpdate.Location         = New System.Drawing.Point(280, 8)
        Me.btnUpdate.Name             = "btnUpdate"
        Me.btnUpdate.Size             = New System.Drawing.Size(78, 19)
        Me.btnUpdate.TabIndex         = 1
        Me.btnUpdate.Text             = "수동업데이트"
        '
        'btnDbTest
        '
        Me.btnDbTest.Anchor           = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.btnDbTest.AutoSize         = True
        Me.btnDbTest.BackColor        = System.Drawing.Color.Transparent
        Me.btnDbTest.Cursor           = System.Windows.Forms.Cursors.Hand
        Me.btnDbTest.Font             = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnDbTest.LinkBehavior     = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.btnDbTest.LinkColor        = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnDbTest.ActiveLinkColor  = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDbTest.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnDbTest.Location         = New System.Drawing.Point(390, 8)
        Me.btnDbTest.Name             = "btnDbTest"
        Me.btnDbTest.Size             = New System.Drawing.Size(96, 19)
        Me.btnDbTest.TabIndex         = 4
        Me.btnDbTest.Text             = "인터넷 연결 확인"
        '
        'btnResetTiles
        '
        Me.btnResetTiles.Anchor           = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.btnResetTiles.AutoSize         = True
        Me.btnResetTiles.BackColor        = System.Drawing.Color.Transparent
        Me.btnResetTiles.Cursor           = System.Windows.Forms.Cursors.Hand
        Me.btnResetTiles.Font             = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnResetTiles.LinkBehavior     = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.btnResetTiles.LinkColor        = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnResetTiles.ActiveLinkColor  = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnResetTiles.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnResetTiles.Location         = New System.Drawing.Point(520, 8)
        Me.btnResetTiles.Name             = "btnResetTiles"
        Me.btnResetTiles.TabIndex         = 5
        Me.btnResetTiles.Text             = "화면 초기화"
        '
        'btnDarkMode
        '
        Me.btnDarkMode.Anchor           = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left
        Me.btnDarkMode.AutoSize         = True
        Me.btnDarkMode.BackColor        = System.Drawing.Color.Transparent
        Me.btnDarkMode.Cursor           = System.Windows.Forms.Cursors.Hand
        Me.btnDarkMode.Font             = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnDarkMode.LinkBehavior     = System.Windows.Forms.LinkBehavior.HoverUnderline
        Me.btnDarkMode.LinkColor        = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnDarkMode.ActiveLinkColor  = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDarkMode.VisitedLinkColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnDarkMode.Location         = New System.Drawing.Point(625, 8)
        Me.btnDarkMode.Name             = "btnDarkMode"
        Me.btnDarkMode.TabIndex         = 6
        Me.btnDarkMode.Text             = "🌙 다크 모드"
        '
        'StartForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode       = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize          = New System.Drawing.Size(1100, 680)
        Me.Controls.Add(Me.tileControl)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font            = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize     = New System.Drawing.Size(1118, 600)
        Me.Name            = "StartForm"
        Me.StartPosition   = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text            = "LANLENIX 교육과정"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.footerPanel.ResumeLayout(False)
        Me.footerPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
