Partial Class form_user
    Inherits System.Windows.Forms.Form

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하여 수정합니다.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(form_user))
        Me.Panel_Out = New System.Windows.Forms.Panel
        Me.Label14 = New System.Windows.Forms.Label
        Me.dgvUser = New System.Windows.Forms.DataGridView
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Button7 = New System.Windows.Forms.Button
        Me.chk교무연구 = New System.Windows.Forms.CheckBox
        Me.Button6 = New System.Windows.Forms.Button
        Me.Label54 = New System.Windows.Forms.Label
        Me.Panel12 = New System.Windows.Forms.Panel
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Button5 = New System.Windows.Forms.Button
        Me.Panel16 = New System.Windows.Forms.Panel
        Me.school_pass = New System.Windows.Forms.TextBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.Panel11 = New System.Windows.Forms.Panel
        Me.Label42 = New System.Windows.Forms.Label
        Me.LinkLabel2 = New System.Windows.Forms.LinkLabel
        Me.Button3 = New System.Windows.Forms.Button
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Panel6 = New System.Windows.Forms.Panel
        Me.Panel5 = New System.Windows.Forms.Panel
        Me.Tpass2 = New System.Windows.Forms.TextBox
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label71 = New System.Windows.Forms.Label
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label20 = New System.Windows.Forms.Label
        Me.Panel4 = New System.Windows.Forms.Panel
        Me.tpass = New System.Windows.Forms.TextBox
        Me.Label51 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label40 = New System.Windows.Forms.Label
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label43 = New System.Windows.Forms.Label
        Me.Label45 = New System.Windows.Forms.Label
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.tschool = New System.Windows.Forms.TextBox
        Me.Panel_Main = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Tban = New System.Windows.Forms.ComboBox
        Me.tgroup = New System.Windows.Forms.ComboBox
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.lblRosterReg = New System.Windows.Forms.Label
        Me.Label50 = New System.Windows.Forms.Label
        Me.lsido = New System.Windows.Forms.Label
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.loginpass = New System.Windows.Forms.CheckBox
        Me.Label48 = New System.Windows.Forms.Label
        Me.Panel14 = New System.Windows.Forms.Panel
        Me.GradeCombo = New System.Windows.Forms.ComboBox
        Me.lschool = New System.Windows.Forms.Label
        Me.PictureBox2 = New System.Windows.Forms.PictureBox
        Me.Label44 = New System.Windows.Forms.Label
        Me.FifthLabel = New System.Windows.Forms.Label
        Me.SixthLabel = New System.Windows.Forms.Label
        Me.SeventhLabel = New System.Windows.Forms.Label
        Me.EighthLabel = New System.Windows.Forms.Label
        Me.NinthLabel = New System.Windows.Forms.Label
        Me.TenthLabel = New System.Windows.Forms.Label
        Me.EleventhLabel = New System.Windows.Forms.Label
        Me.TwelfthLabel = New System.Windows.Forms.Label
        Me.ThirteenthLabel = New System.Windows.Forms.Label
        Me.FourteenthLabel = New System.Windows.Forms.Label
        Me.FifteenthLabel = New System.Windows.Forms.Label
        Me.SixteenthLabel = New System.Windows.Forms.Label
        Me.SeventeenthLabel = New System.Windows.Forms.Label
        Me.FourthLabel = New System.Windows.Forms.Label
        Me.ThirdLabel = New System.Windows.Forms.Label
        Me.SecondLabel = New System.Windows.Forms.Label
        Me.FirstLabel = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.name1 = New System.Windows.Forms.TextBox
        Me.cmbRosterName = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label60 = New System.Windows.Forms.Label
        Me.Panel10 = New System.Windows.Forms.Panel
        Me.Panel_Title = New System.Windows.Forms.Panel
        Me.Logo = New System.Windows.Forms.PictureBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label_Title = New System.Windows.Forms.Label
        Me.Panel7 = New System.Windows.Forms.Panel
        Me.Button4 = New System.Windows.Forms.Button
        Me.Panel8 = New System.Windows.Forms.Panel
        Me.TextBox22 = New System.Windows.Forms.TextBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label120 = New System.Windows.Forms.Label
        Me.Panel9 = New System.Windows.Forms.Panel
        Me.TextBox11 = New System.Windows.Forms.TextBox
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Panel_Out.SuspendLayout()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel12.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel_Main.SuspendLayout()
        Me.Panel1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel14.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel_Title.SuspendLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel_Out
        '
        Me.Panel_Out.BackColor = System.Drawing.Color.White
        Me.Panel_Out.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Out.Controls.Add(Me.Label14)
        Me.Panel_Out.Controls.Add(Me.dgvUser)
        Me.Panel_Out.Controls.Add(Me.Label19)
        Me.Panel_Out.Controls.Add(Me.Label18)
        Me.Panel_Out.Controls.Add(Me.Button7)
        Me.Panel_Out.Controls.Add(Me.chk교무연구)
        Me.Panel_Out.Controls.Add(Me.Button6)
        Me.Panel_Out.Controls.Add(Me.Label54)
        Me.Panel_Out.Controls.Add(Me.Panel12)
        Me.Panel_Out.Controls.Add(Me.Panel11)
        Me.Panel_Out.Controls.Add(Me.Panel_Main)
        Me.Panel_Out.Controls.Add(Me.Panel10)
        Me.Panel_Out.Controls.Add(Me.Panel_Title)
        Me.Panel_Out.Controls.Add(Me.Panel7)
        Me.Panel_Out.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Out.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Out.Name = "Panel_Out"
        Me.Panel_Out.Size = New System.Drawing.Size(610, 780)
        Me.Panel_Out.TabIndex = 103
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(16, 688)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(160, 40)
        Me.Label14.Visible = False
        Me.Label14.TabIndex = 168
        Me.Label14.Text = "비밀번호 찾기"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'dgvUser
        '
        Me.dgvUser.AllowUserToAddRows = False
        Me.dgvUser.AllowUserToDeleteRows = False
        Me.dgvUser.AllowUserToResizeRows = False
        Me.dgvUser.BackgroundColor = System.Drawing.Color.White
        Me.dgvUser.ColumnHeadersHeight = 34
        Me.dgvUser.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvUser.Location = New System.Drawing.Point(14, 360)
        Me.dgvUser.MultiSelect = False
        Me.dgvUser.Name = "dgvUser"
        Me.dgvUser.ReadOnly = True
        Me.dgvUser.RowHeadersVisible = False
        Me.dgvUser.RowHeadersWidth = 62
        Me.dgvUser.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvUser.Size = New System.Drawing.Size(582, 238)
        Me.dgvUser.TabIndex = 2209
        '
        'Label19
        '
        Me.Label19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(628, 341)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(249, 12)
        Me.Label19.TabIndex = 105
        Me.Label19.Text = "최근 비밀번호 변경 : 비밀번호 변경 이력없음"
        Me.Label19.Visible = False
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label18.Location = New System.Drawing.Point(-81, 541)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(69, 12)
        Me.Label18.TabIndex = 2207
        Me.Label18.Text = "관리자 메뉴"
        Me.Label18.Visible = False
        '
        'Button7
        '
        Me.Button7.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(36, Byte), Integer), CType(CType(38, Byte), Integer))
        Me.Button7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.Button7.FlatAppearance.BorderSize = 1
        Me.Button7.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(58, Byte), Integer), CType(CType(54, Byte), Integer))
        Me.Button7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button7.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button7.ForeColor = System.Drawing.Color.White
        Me.Button7.Location = New System.Drawing.Point(375, 629)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(84, 30)
        Me.Button7.TabIndex = 2206
        Me.Button7.Text = "삭제"
        '
        'chk교무연구
        '
        Me.chk교무연구.AutoSize = True
        Me.chk교무연구.BackColor = System.Drawing.Color.Transparent
        Me.chk교무연구.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.chk교무연구.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.chk교무연구.Location = New System.Drawing.Point(134, 328)
        Me.chk교무연구.Name = "chk교무연구"
        Me.chk교무연구.Size = New System.Drawing.Size(300, 24)
        Me.chk교무연구.TabIndex = 90
        Me.chk교무연구.Text = "교무·연구 담당"
        Me.chk교무연구.UseVisualStyleBackColor = False
        Me.Button7.UseVisualStyleBackColor = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(471, 624)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(125, 40)
        Me.Button6.TabIndex = 2205
        Me.Button6.Text = "등록"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Label54
        '
        Me.Label54.AutoSize = True
        Me.Label54.Font = New System.Drawing.Font("맑은 고딕", 16.5!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Label54.Location = New System.Drawing.Point(164, 46)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(281, 30)
        Me.Label54.TabIndex = 2204
        Me.Label54.Text = "사용자 등록  (2026학년도)"
        '
        'Panel12
        '
        Me.Panel12.BackColor = System.Drawing.Color.White
        Me.Panel12.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel12.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel12.Controls.Add(Me.Label4)
        Me.Panel12.Controls.Add(Me.Label21)
        Me.Panel12.Controls.Add(Me.Label22)
        Me.Panel12.Controls.Add(Me.Button5)
        Me.Panel12.Controls.Add(Me.Panel16)
        Me.Panel12.Controls.Add(Me.Label23)
        Me.Panel12.Location = New System.Drawing.Point(682, 588)
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New System.Drawing.Size(468, 260)
        Me.Panel12.TabIndex = 168
        Me.Panel12.Visible = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("맑은 고딕", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(264, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 169
        Me.Label4.Text = "비번 보이기"
        Me.Label4.Visible = False
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(121, 78)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(226, 30)
        Me.Label21.TabIndex = 164
        Me.Label21.Text = "학교에서 설정한 비밀번호를 입력하세요." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "( 사용신청시 설정한 비밀번호)"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(34, 49)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(79, 15)
        Me.Label22.TabIndex = 142
        Me.Label22.Text = "학교비밀번호"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(124, 129)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(206, 36)
        Me.Button5.TabIndex = 163
        Me.Button5.Text = "학교 비밀번호 확인"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.Color.White
        Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel16.Controls.Add(Me.school_pass)
        Me.Panel16.Location = New System.Drawing.Point(124, 39)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(206, 36)
        Me.Panel16.TabIndex = 143
        '
        'school_pass
        '
        Me.school_pass.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.school_pass.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.school_pass.Location = New System.Drawing.Point(10, 9)
        Me.school_pass.MaxLength = 8
        Me.school_pass.Name = "school_pass"
        Me.school_pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.school_pass.Size = New System.Drawing.Size(142, 18)
        Me.school_pass.TabIndex = 21
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(336, 52)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(38, 15)
        Me.Label23.TabIndex = 144
        Me.Label23.Text = "8자리"
        '
        'Panel11
        '
        Me.Panel11.BackColor = System.Drawing.Color.White
        Me.Panel11.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel11.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel11.Controls.Add(Me.Label42)
        Me.Panel11.Controls.Add(Me.LinkLabel2)
        Me.Panel11.Controls.Add(Me.Button3)
        Me.Panel11.Controls.Add(Me.Label25)
        Me.Panel11.Controls.Add(Me.Label26)
        Me.Panel11.Controls.Add(Me.Label27)
        Me.Panel11.Controls.Add(Me.Label28)
        Me.Panel11.Controls.Add(Me.Label29)
        Me.Panel11.Controls.Add(Me.Label30)
        Me.Panel11.Controls.Add(Me.Panel6)
        Me.Panel11.Controls.Add(Me.Label31)
        Me.Panel11.Controls.Add(Me.Label32)
        Me.Panel11.Controls.Add(Me.Label33)
        Me.Panel11.Controls.Add(Me.Label34)
        Me.Panel11.Controls.Add(Me.Label35)
        Me.Panel11.Controls.Add(Me.Label36)
        Me.Panel11.Controls.Add(Me.Label37)
        Me.Panel11.Controls.Add(Me.Label38)
        Me.Panel11.Controls.Add(Me.Label39)
        Me.Panel11.Controls.Add(Me.Label40)
        Me.Panel11.Controls.Add(Me.Label41)
        Me.Panel11.Controls.Add(Me.Label43)
        Me.Panel11.Controls.Add(Me.Label45)
        Me.Panel11.Controls.Add(Me.Panel3)
        Me.Panel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(163, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(163, Byte), Integer))
        Me.Panel11.Location = New System.Drawing.Point(682, 78)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(468, 260)
        Me.Panel11.TabIndex = 171
        Me.Panel11.Visible = False
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))
        Me.Label42.Location = New System.Drawing.Point(121, 214)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(160, 30)
        Me.Label42.TabIndex = 171
        Me.Label42.Text = "* 신청후 바로 사용가능" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "* 교내 모든 선생님 사용가능"
        Me.Label42.Visible = False
        '
        'LinkLabel2
        '
        Me.LinkLabel2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LinkLabel2.DisabledLinkColor = System.Drawing.Color.White
        Me.LinkLabel2.Font = New System.Drawing.Font("맑은 고딕", 11.25!)
        Me.LinkLabel2.ForeColor = System.Drawing.Color.White
        Me.LinkLabel2.Image = CType(resources.GetObject("LinkLabel2.Image"), System.Drawing.Image)
        Me.LinkLabel2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.LinkLabel2.LinkColor = System.Drawing.Color.White
        Me.LinkLabel2.Location = New System.Drawing.Point(124, 193)
        Me.LinkLabel2.Name = "LinkLabel2"
        Me.LinkLabel2.Size = New System.Drawing.Size(206, 36)
        Me.LinkLabel2.TabIndex = 170
        Me.LinkLabel2.TabStop = True
        Me.LinkLabel2.Text = "투클 무료 사용신청 하기"
        Me.LinkLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LinkLabel2.Visible = False
        Me.LinkLabel2.VisitedLinkColor = System.Drawing.Color.SteelBlue
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("맑은 고딕", 11.25!)
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(124, 146)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(206, 36)
        Me.Button3.TabIndex = 164
        Me.Button3.Text = "확인"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Label25
        '
        Me.Label25.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(391, 459)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(248, 17)
        Me.Label25.TabIndex = 162
        Me.Label25.Text = resources.GetString("Label25.Text")
        '
        'Label26
        '
        Me.Label26.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(395, 488)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(248, 17)
        Me.Label26.TabIndex = 161
        Me.Label26.Text = resources.GetString("Label26.Text")
        '
        'Label27
        '
        Me.Label27.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(392, 516)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(248, 17)
        Me.Label27.TabIndex = 160
        Me.Label27.Text = resources.GetString("Label27.Text")
        '
        'Label28
        '
        Me.Label28.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(395, 542)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(248, 17)
        Me.Label28.TabIndex = 159
        Me.Label28.Text = resources.GetString("Label28.Text")
        '
        'Label29
        '
        Me.Label29.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(395, 570)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(248, 17)
        Me.Label29.TabIndex = 158
        Me.Label29.Text = resources.GetString("Label29.Text")
        '
        'Label30
        '
        Me.Label30.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(392, 597)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(248, 17)
        Me.Label30.TabIndex = 157
        Me.Label30.Text = resources.GetString("Label30.Text")
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.Panel5)
        Me.Panel6.Controls.Add(Me.Label9)
        Me.Panel6.Controls.Add(Me.Label71)
        Me.Panel6.Controls.Add(Me.Button1)
        Me.Panel6.Controls.Add(Me.Label20)
        Me.Panel6.Controls.Add(Me.Panel4)
        Me.Panel6.Controls.Add(Me.Label51)
        Me.Panel6.Location = New System.Drawing.Point(17, 253)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(468, 260)
        Me.Panel6.TabIndex = 167
        Me.Panel6.Visible = False
        '
        'Panel5
        '
        Me.Panel5.BackColor = System.Drawing.Color.White
        Me.Panel5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel5.Controls.Add(Me.Tpass2)
        Me.Panel5.Location = New System.Drawing.Point(210, 103)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(150, 30)
        Me.Panel5.TabIndex = 165
        '
        'Tpass2
        '
        Me.Tpass2.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.Tpass2.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Tpass2.Location = New System.Drawing.Point(3, 5)
        Me.Tpass2.MaxLength = 6
        Me.Tpass2.Name = "Tpass2"
        Me.Tpass2.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.Tpass2.Size = New System.Drawing.Size(142, 20)
        Me.Tpass2.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(59, 109)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 17)
        Me.Label9.TabIndex = 164
        Me.Label9.Text = "비밀번호 확인"
        '
        'Label71
        '
        Me.Label71.AutoSize = True
        Me.Label71.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label71.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label71.Location = New System.Drawing.Point(88, 67)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(60, 17)
        Me.Label71.TabIndex = 142
        Me.Label71.Text = "비밀번호"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(210, 167)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(146, 30)
        Me.Button1.TabIndex = 163
        Me.Button1.Text = "등록하기"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(295, 143)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(170, 21)
        Me.Label20.TabIndex = 170
        Me.Label20.Text = "비밀번호 삭제(초기화)"
        Me.Label20.Visible = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.tpass)
        Me.Panel4.Location = New System.Drawing.Point(210, 62)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(150, 30)
        Me.Panel4.TabIndex = 143
        '
        'tpass
        '
        Me.tpass.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tpass.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tpass.Location = New System.Drawing.Point(3, 5)
        Me.tpass.MaxLength = 6
        Me.tpass.Name = "tpass"
        Me.tpass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tpass.Size = New System.Drawing.Size(142, 20)
        Me.tpass.TabIndex = 21
        '
        'Label51
        '
        Me.Label51.AutoSize = True
        Me.Label51.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label51.Location = New System.Drawing.Point(365, 68)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(41, 17)
        Me.Label51.TabIndex = 144
        Me.Label51.Text = "6자리"
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(392, 623)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(248, 17)
        Me.Label31.TabIndex = 156
        Me.Label31.Text = resources.GetString("Label31.Text")
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(391, 640)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(248, 17)
        Me.Label32.TabIndex = 155
        Me.Label32.Text = resources.GetString("Label32.Text")
        '
        'Label33
        '
        Me.Label33.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(391, 667)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(248, 17)
        Me.Label33.TabIndex = 154
        Me.Label33.Text = resources.GetString("Label33.Text")
        '
        'Label34
        '
        Me.Label34.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(673, 325)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(248, 17)
        Me.Label34.TabIndex = 153
        Me.Label34.Text = resources.GetString("Label34.Text")
        '
        'Label35
        '
        Me.Label35.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(673, 355)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(248, 17)
        Me.Label35.TabIndex = 152
        Me.Label35.Text = resources.GetString("Label35.Text")
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(673, 384)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(248, 17)
        Me.Label36.TabIndex = 151
        Me.Label36.Text = resources.GetString("Label36.Text")
        '
        'Label37
        '
        Me.Label37.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(673, 421)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(248, 17)
        Me.Label37.TabIndex = 150
        Me.Label37.Text = resources.GetString("Label37.Text")
        '
        'Label38
        '
        Me.Label38.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(391, 420)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(248, 17)
        Me.Label38.TabIndex = 149
        Me.Label38.Text = resources.GetString("Label38.Text")
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(391, 385)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(248, 17)
        Me.Label39.TabIndex = 148
        Me.Label39.Text = resources.GetString("Label39.Text")
        '
        'Label40
        '
        Me.Label40.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(391, 356)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(248, 17)
        Me.Label40.TabIndex = 147
        Me.Label40.Text = resources.GetString("Label40.Text")
        '
        'Label41
        '
        Me.Label41.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(395, 325)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(248, 17)
        Me.Label41.TabIndex = 146
        Me.Label41.Text = resources.GetString("Label41.Text")
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(337, 112)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(55, 15)
        Me.Label43.TabIndex = 140
        Me.Label43.Text = "초등학교"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(75, 112)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(43, 15)
        Me.Label45.TabIndex = 136
        Me.Label45.Text = "학교명"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.tschool)
        Me.Panel3.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.Panel3.Location = New System.Drawing.Point(125, 100)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(206, 36)
        Me.Panel3.TabIndex = 137
        '
        'tschool
        '
        Me.tschool.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tschool.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.tschool.Location = New System.Drawing.Point(10, 9)
        Me.tschool.Name = "tschool"
        Me.tschool.Size = New System.Drawing.Size(142, 18)
        Me.tschool.TabIndex = 21
        '
        'Panel_Main
        '
        Me.Panel_Main.BackColor = System.Drawing.Color.White
        Me.Panel_Main.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel_Main.Controls.Add(Me.Label1)
        Me.Panel_Main.Controls.Add(Me.Label7)
        Me.Panel_Main.Controls.Add(Me.Label6)
        Me.Panel_Main.Controls.Add(Me.Panel1)
        Me.Panel_Main.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.lblRosterReg)
        Me.Panel_Main.Controls.Add(Me.Label3)
        Me.Panel_Main.Controls.Add(Me.Label50)
        Me.Panel_Main.Controls.Add(Me.lsido)
        Me.Panel_Main.Controls.Add(Me.PictureBox1)
        Me.Panel_Main.Controls.Add(Me.loginpass)
        Me.Panel_Main.Controls.Add(Me.Label48)
        Me.Panel_Main.Controls.Add(Me.Panel14)
        Me.Panel_Main.Controls.Add(Me.lschool)
        Me.Panel_Main.Controls.Add(Me.PictureBox2)
        Me.Panel_Main.Controls.Add(Me.Label44)
        Me.Panel_Main.Controls.Add(Me.FifthLabel)
        Me.Panel_Main.Controls.Add(Me.SixthLabel)
        Me.Panel_Main.Controls.Add(Me.SeventhLabel)
        Me.Panel_Main.Controls.Add(Me.EighthLabel)
        Me.Panel_Main.Controls.Add(Me.NinthLabel)
        Me.Panel_Main.Controls.Add(Me.TenthLabel)
        Me.Panel_Main.Controls.Add(Me.EleventhLabel)
        Me.Panel_Main.Controls.Add(Me.TwelfthLabel)
        Me.Panel_Main.Controls.Add(Me.ThirteenthLabel)
        Me.Panel_Main.Controls.Add(Me.FourteenthLabel)
        Me.Panel_Main.Controls.Add(Me.FifteenthLabel)
        Me.Panel_Main.Controls.Add(Me.SixteenthLabel)
        Me.Panel_Main.Controls.Add(Me.SeventeenthLabel)
        Me.Panel_Main.Controls.Add(Me.FourthLabel)
        Me.Panel_Main.Controls.Add(Me.ThirdLabel)
        Me.Panel_Main.Controls.Add(Me.SecondLabel)
        Me.Panel_Main.Controls.Add(Me.FirstLabel)
        Me.Panel_Main.Controls.Add(Me.Label46)
        Me.Panel_Main.Controls.Add(Me.Panel2)
        Me.Panel_Main.Controls.Add(Me.Label5)
        Me.Panel_Main.Controls.Add(Me.Label60)
        Me.Panel_Main.Location = New System.Drawing.Point(14, 86)
        Me.Panel_Main.Name = "Panel_Main"
        Me.Panel_Main.Size = New System.Drawing.Size(582, 250)
        Me.Panel_Main.TabIndex = 102
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(433, 250)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(118, 34)
        Me.Label1.TabIndex = 2207
        Me.Label1.Text = "확인"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(431, 151)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(21, 17)
        Me.Label7.TabIndex = 2200
        Me.Label7.Text = "반"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(256, 151)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(31, 15)
        Me.Label6.TabIndex = 2199
        Me.Label6.Text = "학년"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Tban)
        Me.Panel1.Controls.Add(Me.tgroup)
        Me.Panel1.Location = New System.Drawing.Point(294, 140)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(129, 38)
        Me.Panel1.TabIndex = 2201
        '
        'Tban
        '
        Me.Tban.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Tban.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.Tban.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Tban.ForeColor = System.Drawing.Color.Black
        Me.Tban.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.Tban.Location = New System.Drawing.Point(6, 9)
        Me.Tban.Name = "Tban"
        Me.Tban.Size = New System.Drawing.Size(82, 20)
        Me.Tban.TabIndex = 21
        Me.Tban.Text = "3-테스트"
        '
        'tgroup
        '
        Me.tgroup.BackColor = System.Drawing.Color.White
        Me.tgroup.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tgroup.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tgroup.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tgroup.ForeColor = System.Drawing.Color.Black
        Me.tgroup.FormattingEnabled = True
        Me.tgroup.Items.AddRange(New Object() {"교장실", "교무실", "행정실", "보건실", "급식실", "과학실", "도서실", "기타"})
        Me.tgroup.Location = New System.Drawing.Point(3, 3)
        Me.tgroup.Name = "tgroup"
        Me.tgroup.Size = New System.Drawing.Size(123, 28)
        Me.tgroup.TabIndex = 22
        Me.tgroup.Visible = False
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(427, 204)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(99, 17)
        Me.Label12.TabIndex = 2206
        Me.Label12.Text = "예시 : 교무부장"
        Me.Label12.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(433, 83)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 36)
        Me.Label3.TabIndex = 2205
        Me.Label3.Text = "학교명등록"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblRosterReg
        '
        Me.lblRosterReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(112, Byte), Integer))
        Me.lblRosterReg.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblRosterReg.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.lblRosterReg.ForeColor = System.Drawing.Color.White
        Me.lblRosterReg.Location = New System.Drawing.Point(16, 629)
        Me.lblRosterReg.Name = "lblRosterReg"
        Me.lblRosterReg.Size = New System.Drawing.Size(130, 30)
        Me.lblRosterReg.TabIndex = 2206
        Me.lblRosterReg.Text = "전체 학반 등록"
        Me.lblRosterReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label50
        '
        Me.Label50.AutoSize = True
        Me.Label50.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label50.Location = New System.Drawing.Point(28, 35)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(43, 15)
        Me.Label50.TabIndex = 2204
        Me.Label50.Text = "시도명"
        '
        'lsido
        '
        Me.lsido.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lsido.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.lsido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lsido.Location = New System.Drawing.Point(123, 25)
        Me.lsido.Name = "lsido"
        Me.lsido.Size = New System.Drawing.Size(296, 36)
        Me.lsido.TabIndex = 2203
        Me.lsido.Text = "경기"
        Me.lsido.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PictureBox1.Location = New System.Drawing.Point(119, 24)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(304, 38)
        Me.PictureBox1.TabIndex = 2202
        Me.PictureBox1.TabStop = False
        '
        'loginpass
        '
        Me.loginpass.AutoSize = True
        Me.loginpass.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.loginpass.ForeColor = System.Drawing.Color.Black
        Me.loginpass.Location = New System.Drawing.Point(28, 257)
        Me.loginpass.Name = "loginpass"
        Me.loginpass.Size = New System.Drawing.Size(186, 19)
        Me.loginpass.TabIndex = 175
        Me.loginpass.Text = "로그인 시 개인 비밀번호 사용"
        Me.loginpass.UseVisualStyleBackColor = True
        '
        'Label48
        '
        Me.Label48.AutoSize = True
        Me.Label48.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label48.Location = New System.Drawing.Point(28, 259)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(117, 17)
        Me.Label48.TabIndex = 2201
        Me.Label48.Text = "개인비번 사용여부"
        Me.Label48.Visible = False
        '
        'Panel14
        '
        Me.Panel14.BackColor = System.Drawing.Color.White
        Me.Panel14.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel14.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel14.Controls.Add(Me.GradeCombo)
        Me.Panel14.Location = New System.Drawing.Point(119, 140)
        Me.Panel14.Name = "Panel14"
        Me.Panel14.Size = New System.Drawing.Size(127, 38)
        Me.Panel14.TabIndex = 2198
        '
        'GradeCombo
        '
        Me.GradeCombo.BackColor = System.Drawing.Color.White
        Me.GradeCombo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.GradeCombo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.GradeCombo.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.GradeCombo.ForeColor = System.Drawing.Color.Black
        Me.GradeCombo.FormattingEnabled = True
        Me.GradeCombo.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "전담", "비교과"})
        Me.GradeCombo.Location = New System.Drawing.Point(4, 5)
        Me.GradeCombo.Name = "thak"
        Me.GradeCombo.Size = New System.Drawing.Size(116, 28)
        Me.GradeCombo.TabIndex = 15
        '
        'lschool
        '
        Me.lschool.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lschool.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.lschool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer), CType(CType(45, Byte), Integer))
        Me.lschool.Location = New System.Drawing.Point(123, 83)
        Me.lschool.Name = "lschool"
        Me.lschool.Size = New System.Drawing.Size(296, 36)
        Me.lschool.TabIndex = 172
        Me.lschool.Text = "예시초등학교"
        Me.lschool.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.White
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PictureBox2.Location = New System.Drawing.Point(119, 82)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(304, 38)
        Me.PictureBox2.TabIndex = 2197
        Me.PictureBox2.TabStop = False
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(604, 287)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(34, 17)
        Me.Label44.TabIndex = 171
        Me.Label44.Text = "경기"
        Me.Label44.Visible = False
        '
        'FifthLabel
        '
        Me.FifthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.FifthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.FifthLabel.Location = New System.Drawing.Point(471, 459)
        Me.FifthLabel.Name = "L5"
        Me.FifthLabel.Size = New System.Drawing.Size(248, 17)
        Me.FifthLabel.TabIndex = 162
        Me.FifthLabel.Text = resources.GetString("L5.Text")
        '
        'SixthLabel
        '
        Me.SixthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.SixthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.SixthLabel.Location = New System.Drawing.Point(475, 488)
        Me.SixthLabel.Name = "L6"
        Me.SixthLabel.Size = New System.Drawing.Size(248, 17)
        Me.SixthLabel.TabIndex = 161
        Me.SixthLabel.Text = resources.GetString("L6.Text")
        '
        'SeventhLabel
        '
        Me.SeventhLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.SeventhLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.SeventhLabel.Location = New System.Drawing.Point(472, 516)
        Me.SeventhLabel.Name = "L7"
        Me.SeventhLabel.Size = New System.Drawing.Size(248, 17)
        Me.SeventhLabel.TabIndex = 160
        Me.SeventhLabel.Text = resources.GetString("L7.Text")
        '
        'EighthLabel
        '
        Me.EighthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.EighthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.EighthLabel.Location = New System.Drawing.Point(475, 542)
        Me.EighthLabel.Name = "L8"
        Me.EighthLabel.Size = New System.Drawing.Size(248, 17)
        Me.EighthLabel.TabIndex = 159
        Me.EighthLabel.Text = resources.GetString("L8.Text")
        '
        'NinthLabel
        '
        Me.NinthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.NinthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.NinthLabel.Location = New System.Drawing.Point(475, 570)
        Me.NinthLabel.Name = "L9"
        Me.NinthLabel.Size = New System.Drawing.Size(248, 17)
        Me.NinthLabel.TabIndex = 158
        Me.NinthLabel.Text = resources.GetString("L9.Text")
        '
        'TenthLabel
        '
        Me.TenthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.TenthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.TenthLabel.Location = New System.Drawing.Point(472, 597)
        Me.TenthLabel.Name = "L10"
        Me.TenthLabel.Size = New System.Drawing.Size(248, 17)
        Me.TenthLabel.TabIndex = 157
        Me.TenthLabel.Text = resources.GetString("L10.Text")
        '
        'EleventhLabel
        '
        Me.EleventhLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.EleventhLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.EleventhLabel.Location = New System.Drawing.Point(472, 623)
        Me.EleventhLabel.Name = "L11"
        Me.EleventhLabel.Size = New System.Drawing.Size(248, 17)
        Me.EleventhLabel.TabIndex = 156
        Me.EleventhLabel.Text = resources.GetString("L11.Text")
        '
        'TwelfthLabel
        '
        Me.TwelfthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.TwelfthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.TwelfthLabel.Location = New System.Drawing.Point(471, 640)
        Me.TwelfthLabel.Name = "L12"
        Me.TwelfthLabel.Size = New System.Drawing.Size(248, 17)
        Me.TwelfthLabel.TabIndex = 155
        Me.TwelfthLabel.Text = resources.GetString("L12.Text")
        '
        'ThirteenthLabel
        '
        Me.ThirteenthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ThirteenthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.ThirteenthLabel.Location = New System.Drawing.Point(471, 667)
        Me.ThirteenthLabel.Name = "L13"
        Me.ThirteenthLabel.Size = New System.Drawing.Size(248, 17)
        Me.ThirteenthLabel.TabIndex = 154
        Me.ThirteenthLabel.Text = resources.GetString("L13.Text")
        '
        'FourteenthLabel
        '
        Me.FourteenthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.FourteenthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.FourteenthLabel.Location = New System.Drawing.Point(673, 325)
        Me.FourteenthLabel.Name = "L14"
        Me.FourteenthLabel.Size = New System.Drawing.Size(248, 17)
        Me.FourteenthLabel.TabIndex = 153
        Me.FourteenthLabel.Text = resources.GetString("L14.Text")
        '
        'FifteenthLabel
        '
        Me.FifteenthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.FifteenthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.FifteenthLabel.Location = New System.Drawing.Point(673, 355)
        Me.FifteenthLabel.Name = "L15"
        Me.FifteenthLabel.Size = New System.Drawing.Size(248, 17)
        Me.FifteenthLabel.TabIndex = 152
        Me.FifteenthLabel.Text = resources.GetString("L15.Text")
        '
        'SixteenthLabel
        '
        Me.SixteenthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.SixteenthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.SixteenthLabel.Location = New System.Drawing.Point(673, 384)
        Me.SixteenthLabel.Name = "L16"
        Me.SixteenthLabel.Size = New System.Drawing.Size(248, 17)
        Me.SixteenthLabel.TabIndex = 151
        Me.SixteenthLabel.Text = resources.GetString("L16.Text")
        '
        'SeventeenthLabel
        '
        Me.SeventeenthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.SeventeenthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.SeventeenthLabel.Location = New System.Drawing.Point(673, 421)
        Me.SeventeenthLabel.Name = "L17"
        Me.SeventeenthLabel.Size = New System.Drawing.Size(248, 17)
        Me.SeventeenthLabel.TabIndex = 150
        Me.SeventeenthLabel.Text = resources.GetString("L17.Text")
        '
        'FourthLabel
        '
        Me.FourthLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.FourthLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.FourthLabel.Location = New System.Drawing.Point(471, 420)
        Me.FourthLabel.Name = "L4"
        Me.FourthLabel.Size = New System.Drawing.Size(248, 17)
        Me.FourthLabel.TabIndex = 149
        Me.FourthLabel.Text = resources.GetString("L4.Text")
        '
        'ThirdLabel
        '
        Me.ThirdLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ThirdLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.ThirdLabel.Location = New System.Drawing.Point(471, 385)
        Me.ThirdLabel.Name = "L3"
        Me.ThirdLabel.Size = New System.Drawing.Size(248, 17)
        Me.ThirdLabel.TabIndex = 148
        Me.ThirdLabel.Text = resources.GetString("L3.Text")
        '
        'SecondLabel
        '
        Me.SecondLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.SecondLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.SecondLabel.Location = New System.Drawing.Point(471, 356)
        Me.SecondLabel.Name = "L2"
        Me.SecondLabel.Size = New System.Drawing.Size(248, 17)
        Me.SecondLabel.TabIndex = 147
        Me.SecondLabel.Text = resources.GetString("L2.Text")
        '
        'FirstLabel
        '
        Me.FirstLabel.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.FirstLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.FirstLabel.Location = New System.Drawing.Point(475, 325)
        Me.FirstLabel.Name = "L1"
        Me.FirstLabel.Size = New System.Drawing.Size(248, 17)
        Me.FirstLabel.TabIndex = 146
        Me.FirstLabel.Text = resources.GetString("L1.Text")
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label46.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label46.Location = New System.Drawing.Point(28, 151)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(48, 15)
        Me.Label46.TabIndex = 114
        Me.Label46.Text = "학년-반"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.cmbRosterName)
        Me.Panel2.Controls.Add(Me.name1)
        Me.Panel2.Location = New System.Drawing.Point(119, 198)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(304, 38)
        Me.Panel2.TabIndex = 139
        '
        'name1
        '
        Me.name1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.name1.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.name1.ForeColor = System.Drawing.Color.Black
        Me.name1.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.name1.Location = New System.Drawing.Point(13, 8)
        Me.name1.Name = "name1"
        Me.name1.Size = New System.Drawing.Size(269, 20)
        Me.name1.TabIndex = 21
        Me.name1.Text = "3-테스트"
        '
        'cmbRosterName
        '
        Me.cmbRosterName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRosterName.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.cmbRosterName.Location = New System.Drawing.Point(10, 4)
        Me.cmbRosterName.Name = "cmbRosterName"
        Me.cmbRosterName.Size = New System.Drawing.Size(272, 28)
        Me.cmbRosterName.TabIndex = 30
        Me.cmbRosterName.Visible = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(28, 209)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(55, 15)
        Me.Label5.TabIndex = 136
        Me.Label5.Text = "담임교사"
        '
        'Label60
        '
        Me.Label60.AutoSize = True
        Me.Label60.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label60.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label60.Location = New System.Drawing.Point(28, 93)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(43, 15)
        Me.Label60.TabIndex = 114
        Me.Label60.Text = "학교명"
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel10.ForeColor = System.Drawing.Color.White
        Me.Panel10.Location = New System.Drawing.Point(0, 757)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(608, 21)
        Me.Panel10.TabIndex = 170
        Me.Panel10.Visible = False
        '
        'Panel_Title
        '
        Me.Panel_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Panel_Title.Controls.Add(Me.Logo)
        Me.Panel_Title.Controls.Add(Me.Label17)
        Me.Panel_Title.Controls.Add(Me.Label_Title)
        Me.Panel_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Title.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Title.Name = "Panel_Title"
        Me.Panel_Title.Size = New System.Drawing.Size(608, 36)
        Me.Panel_Title.TabIndex = 99
        '
        'Logo
        '
        Me.Logo.BackColor = System.Drawing.Color.Transparent
        Me.Logo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Logo.Location = New System.Drawing.Point(10, 7)
        Me.Logo.Name = "Logo"
        Me.Logo.Size = New System.Drawing.Size(26, 26)
        Me.Logo.TabIndex = 2195
        Me.Logo.TabStop = False
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Location = New System.Drawing.Point(568, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(36, 36)
        Me.Label17.TabIndex = 97
        Me.Label17.Text = "✕"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label_Title
        '
        Me.Label_Title.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Title.AutoSize = True
        Me.Label_Title.BackColor = System.Drawing.Color.Transparent
        Me.Label_Title.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_Title.ForeColor = System.Drawing.Color.White
        Me.Label_Title.Location = New System.Drawing.Point(36, 14)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(0, 19)
        Me.Label_Title.TabIndex = 95
        Me.Label_Title.Visible = False
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.White
        Me.Panel7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.Button4)
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Controls.Add(Me.Label11)
        Me.Panel7.Controls.Add(Me.Label120)
        Me.Panel7.Controls.Add(Me.Panel9)
        Me.Panel7.Controls.Add(Me.Label13)
        Me.Panel7.Controls.Add(Me.Label15)
        Me.Panel7.Location = New System.Drawing.Point(700, 349)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(468, 260)
        Me.Panel7.TabIndex = 168
        Me.Panel7.Visible = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(195, 130)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(206, 36)
        Me.Button4.TabIndex = 166
        Me.Button4.Text = "비밀번호 변경하기"
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.White
        Me.Panel8.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel8.Controls.Add(Me.TextBox22)
        Me.Panel8.Location = New System.Drawing.Point(195, 77)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(206, 36)
        Me.Panel8.TabIndex = 165
        '
        'TextBox22
        '
        Me.TextBox22.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox22.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.TextBox22.Location = New System.Drawing.Point(10, 9)
        Me.TextBox22.MaxLength = 6
        Me.TextBox22.Name = "TextBox22"
        Me.TextBox22.Size = New System.Drawing.Size(142, 18)
        Me.TextBox22.TabIndex = 21
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(40, 87)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(95, 15)
        Me.Label11.TabIndex = 164
        Me.Label11.Text = "변경할 비밀번호"
        '
        'Label120
        '
        Me.Label120.AutoSize = True
        Me.Label120.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label120.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label120.Location = New System.Drawing.Point(40, 41)
        Me.Label120.Name = "Label120"
        Me.Label120.Size = New System.Drawing.Size(83, 15)
        Me.Label120.TabIndex = 142
        Me.Label120.Text = "현재 비밀번호"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.White
        Me.Panel9.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel9.Controls.Add(Me.TextBox11)
        Me.Panel9.Location = New System.Drawing.Point(195, 32)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(206, 36)
        Me.Panel9.TabIndex = 143
        '
        'TextBox11
        '
        Me.TextBox11.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.TextBox11.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.TextBox11.Location = New System.Drawing.Point(10, 9)
        Me.TextBox11.MaxLength = 6
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New System.Drawing.Size(142, 18)
        Me.TextBox11.TabIndex = 21
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(408, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 15)
        Me.Label13.TabIndex = 144
        Me.Label13.Text = "6자리"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label15.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(239, 217)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(220, 32)
        Me.Label15.TabIndex = 169
        Me.Label15.Text = "비밀번호 메일로 받기"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'form_user
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(610, 692)
        Me.Controls.Add(Me.Panel_Out)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "form_user"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "등록화면"
        Me.Panel_Out.ResumeLayout(False)
        Me.Panel_Out.PerformLayout()
        CType(Me.dgvUser, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel_Main.ResumeLayout(False)
        Me.Panel_Main.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel14.ResumeLayout(False)
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
