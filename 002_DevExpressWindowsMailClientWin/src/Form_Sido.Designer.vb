<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form_Sido
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form_Sido))
        Me.Panel_Out = New System.Windows.Forms.Panel()
        Me.autologinCheck = New System.Windows.Forms.CheckBox()
        Me.Thak = New System.Windows.Forms.ComboBox()
        Me.Panel13 = New System.Windows.Forms.Panel()
        Me.Panel12 = New System.Windows.Forms.Panel()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Panel16 = New System.Windows.Forms.Panel()
        Me.school_pass = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Panel11 = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.tsido = New System.Windows.Forms.ComboBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.tschool = New System.Windows.Forms.TextBox()
        Me.Panel_Main = New System.Windows.Forms.Panel()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.MainNoticeLine5 = New System.Windows.Forms.Label()
        Me.MainNoticeLine6 = New System.Windows.Forms.Label()
        Me.MainNoticeLine7 = New System.Windows.Forms.Label()
        Me.MainNoticeLine8 = New System.Windows.Forms.Label()
        Me.MainNoticeLine9 = New System.Windows.Forms.Label()
        Me.MainNoticeLine10 = New System.Windows.Forms.Label()
        Me.MainNoticeLine11 = New System.Windows.Forms.Label()
        Me.MainNoticeLine12 = New System.Windows.Forms.Label()
        Me.MainNoticeLine13 = New System.Windows.Forms.Label()
        Me.MainNoticeLine14 = New System.Windows.Forms.Label()
        Me.MainNoticeLine15 = New System.Windows.Forms.Label()
        Me.MainNoticeLine16 = New System.Windows.Forms.Label()
        Me.MainNoticeLine17 = New System.Windows.Forms.Label()
        Me.MainNoticeLine4 = New System.Windows.Forms.Label()
        Me.MainNoticeLine3 = New System.Windows.Forms.Label()
        Me.MainNoticeLine2 = New System.Windows.Forms.Label()
        Me.MainNoticeLine1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.ClassIdBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Panel10 = New System.Windows.Forms.Panel()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Panel7 = New System.Windows.Forms.Panel()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Panel8 = New System.Windows.Forms.Panel()
        Me.TextBox22 = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.TextBox11 = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.Tpass2 = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.tpass = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Panel_Title = New System.Windows.Forms.Panel()
        Me.Logo = New System.Windows.Forms.PictureBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label_Title = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Panel_Out.SuspendLayout()
        Me.Panel12.SuspendLayout()
        Me.Panel16.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel_Main.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.Panel_Title.SuspendLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel_Out
        '
        Me.Panel_Out.BackColor = System.Drawing.Color.White
        Me.Panel_Out.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Out.Controls.Add(Me.autologinCheck)
        Me.Panel_Out.Controls.Add(Me.Thak)
        Me.Panel_Out.Controls.Add(Me.Panel13)
        Me.Panel_Out.Controls.Add(Me.Panel12)
        Me.Panel_Out.Controls.Add(Me.Panel11)
        Me.Panel_Out.Controls.Add(Me.Panel_Main)
        Me.Panel_Out.Controls.Add(Me.Label8)
        Me.Panel_Out.Controls.Add(Me.Label10)
        Me.Panel_Out.Controls.Add(Me.Panel10)
        Me.Panel_Out.Controls.Add(Me.Panel7)
        Me.Panel_Out.Controls.Add(Me.Panel6)
        Me.Panel_Out.Controls.Add(Me.Panel_Title)
        Me.Panel_Out.Controls.Add(Me.Label2)
        Me.Panel_Out.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_Out.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Out.Name = "Panel_Out"
        Me.Panel_Out.Size = New System.Drawing.Size(477, 312)
        Me.Panel_Out.TabIndex = 103
        '
        'autologinCheck
        '
        Me.autologinCheck.AutoSize = True
        Me.autologinCheck.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.autologinCheck.ForeColor = System.Drawing.Color.Black
        Me.autologinCheck.Location = New System.Drawing.Point(195, 647)
        Me.autologinCheck.Name = "autologinCheck"
        Me.autologinCheck.Size = New System.Drawing.Size(130, 19)
        Me.autologinCheck.TabIndex = 175
        Me.autologinCheck.Text = "로그인시 비번 사용"
        Me.autologinCheck.UseVisualStyleBackColor = True
        '
        'Thak
        '
        Me.Thak.BackColor = System.Drawing.Color.White
        Me.Thak.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Thak.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Thak.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Thak.FormattingEnabled = True
        Me.Thak.Items.AddRange(New Object() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "전담"})
        Me.Thak.Location = New System.Drawing.Point(47, 647)
        Me.Thak.Name = "Thak"
        Me.Thak.Size = New System.Drawing.Size(81, 28)
        Me.Thak.TabIndex = 15
        Me.Thak.Text = "3학년"
        '
        'Panel13
        '
        Me.Panel13.BackColor = System.Drawing.Color.White
        Me.Panel13.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel13.Location = New System.Drawing.Point(47, 651)
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New System.Drawing.Size(85, 31)
        Me.Panel13.TabIndex = 174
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
        Me.Panel12.Location = New System.Drawing.Point(4, 41)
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
        Me.Label4.Location = New System.Drawing.Point(265, 23)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(66, 13)
        Me.Label4.TabIndex = 169
        Me.Label4.Text = "비번 보이기"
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
        Me.Label22.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label22.ForeColor = System.Drawing.Color.Gray
        Me.Label22.Location = New System.Drawing.Point(34, 49)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(79, 15)
        Me.Label22.TabIndex = 142
        Me.Label22.Text = "학교비밀번호"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button5.BackgroundImage = Nothing
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular)
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(125, 111)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(216, 40)
        Me.Button5.TabIndex = 163
        Me.Button5.Text = "학교 비밀번호 확인"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Panel16
        '
        Me.Panel16.BackColor = System.Drawing.Color.White
        Me.Panel16.BackgroundImage = Nothing
        Me.Panel16.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel16.Controls.Add(Me.school_pass)
        Me.Panel16.Location = New System.Drawing.Point(124, 39)
        Me.Panel16.Name = "Panel16"
        Me.Panel16.Size = New System.Drawing.Size(216, 38)
        Me.Panel16.TabIndex = 143
        '
        'school_pass
        '
        Me.school_pass.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.school_pass.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.school_pass.Location = New System.Drawing.Point(10, 7)
        Me.school_pass.MaxLength = 8
        Me.school_pass.Name = "school_pass"
        Me.school_pass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.school_pass.Size = New System.Drawing.Size(186, 22)
        Me.school_pass.TabIndex = 21
        Me.school_pass.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label23.ForeColor = System.Drawing.Color.Gray
        Me.Label23.Location = New System.Drawing.Point(348, 52)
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
        Me.Panel11.Controls.Add(Me.Button3)
        Me.Panel11.Controls.Add(Me.Label25)
        Me.Panel11.Controls.Add(Me.Label26)
        Me.Panel11.Controls.Add(Me.Label27)
        Me.Panel11.Controls.Add(Me.Label28)
        Me.Panel11.Controls.Add(Me.Label29)
        Me.Panel11.Controls.Add(Me.Label30)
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
        Me.Panel11.Controls.Add(Me.Label46)
        Me.Panel11.Controls.Add(Me.Panel1)
        Me.Panel11.Controls.Add(Me.Panel3)
        Me.Panel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(163, Byte), Integer), CType(CType(163, Byte), Integer), CType(CType(163, Byte), Integer))
        Me.Panel11.Location = New System.Drawing.Point(4, 45)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(468, 260)
        Me.Panel11.TabIndex = 171
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button3.BackgroundImage = Nothing
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular)
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(124, 162)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(216, 40)
        Me.Button3.TabIndex = 164
        Me.Button3.Text = "확인"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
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
        Me.Label43.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular)
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(348, 115)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(55, 15)
        Me.Label43.TabIndex = 140
        Me.Label43.Text = "초등학교"
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular)
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(62, 115)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(43, 15)
        Me.Label45.TabIndex = 136
        Me.Label45.Text = "학교명"
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular)
        Me.Label46.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Label46.Location = New System.Drawing.Point(62, 70)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(43, 15)
        Me.Label46.TabIndex = 114
        Me.Label46.Location = New System.Drawing.Point(62, 73)
        Me.Label46.Text = "시도명"
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.tsido)
        Me.Panel1.Location = New System.Drawing.Point(124, 58)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(216, 38)
        Me.Panel1.TabIndex = 115
        '
        'tsido
        '
        Me.tsido.BackColor = System.Drawing.Color.White
        Me.tsido.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.tsido.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.tsido.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tsido.ForeColor = System.Drawing.Color.Black
        Me.tsido.FormattingEnabled = True
        Me.tsido.Location = New System.Drawing.Point(9, 3)
        Me.tsido.Name = "tsido"
        Me.tsido.Size = New System.Drawing.Size(192, 29)
        Me.tsido.TabIndex = 15
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BackgroundImage = Nothing
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.tschool)
        Me.Panel3.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.Panel3.Location = New System.Drawing.Point(124, 104)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(216, 38)
        Me.Panel3.TabIndex = 137
        '
        'tschool
        '
        Me.tschool.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tschool.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.tschool.ImeMode = System.Windows.Forms.ImeMode.Hangul
        Me.tschool.Location = New System.Drawing.Point(10, 7)
        Me.tschool.Name = "tschool"
        Me.tschool.Size = New System.Drawing.Size(185, 22)
        Me.tschool.TabIndex = 21
        '
        'Panel_Main
        '
        Me.Panel_Main.BackColor = System.Drawing.Color.White
        Me.Panel_Main.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel_Main.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_Main.Controls.Add(Me.Button6)
        Me.Panel_Main.Controls.Add(Me.Label47)
        Me.Panel_Main.Controls.Add(Me.PictureBox2)
        Me.Panel_Main.Controls.Add(Me.Label44)
        Me.Panel_Main.Controls.Add(Me.Button2)
        Me.Panel_Main.Controls.Add(Me.Label16)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine5)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine6)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine7)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine8)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine9)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine10)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine11)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine12)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine13)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine14)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine15)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine16)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine17)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine4)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine3)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine2)
        Me.Panel_Main.Controls.Add(Me.MainNoticeLine1)
        Me.Panel_Main.Controls.Add(Me.Label3)
        Me.Panel_Main.Controls.Add(Me.Panel2)
        Me.Panel_Main.Controls.Add(Me.Label1)
        Me.Panel_Main.Controls.Add(Me.Label6)
        Me.Panel_Main.Location = New System.Drawing.Point(630, 343)
        Me.Panel_Main.Name = "Panel_Main"
        Me.Panel_Main.Size = New System.Drawing.Size(468, 260)
        Me.Panel_Main.TabIndex = 102
        Me.Panel_Main.Visible = False
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.Button6.BackgroundImage = Nothing
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(343, 63)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(87, 36)
        Me.Button6.TabIndex = 173
        Me.Button6.Text = "학교 찾기"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.Label47.ForeColor = System.Drawing.Color.Black
        Me.Label47.Location = New System.Drawing.Point(135, 72)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(120, 17)
        Me.Label47.TabIndex = 172
        Me.Label47.Text = "투클초등학교[경기]"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackgroundImage = Global.Resource_UI.입력바
        Me.PictureBox2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.PictureBox2.Location = New System.Drawing.Point(128, 63)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(206, 36)
        Me.PictureBox2.TabIndex = 2197
        Me.PictureBox2.TabStop = False
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(259, 70)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(34, 17)
        Me.Label44.TabIndex = 171
        Me.Label44.Text = "경기"
        Me.Label44.Visible = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.Transparent
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Image = Global.Resource_UI.GreenButton
        Me.Button2.Location = New System.Drawing.Point(124, 129)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(206, 36)
        Me.Button2.TabIndex = 164
        Me.Button2.Text = "확 인"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Label16
        '
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label16.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular)
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Image = Global.Resource_UI.LightButton
        Me.Label16.Location = New System.Drawing.Point(124, 191)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(206, 36)
        Me.Label16.TabIndex = 169
        Me.Label16.Text = "비밀번호 변경/찾기"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label16.Visible = False
        '
        'MainNoticeLine5
        '
        Me.MainNoticeLine5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine5.Location = New System.Drawing.Point(391, 459)
        Me.MainNoticeLine5.Name = "MainNoticeLine5"
        Me.MainNoticeLine5.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine5.TabIndex = 162
        Me.MainNoticeLine5.Text = resources.GetString("L5.Text")
        '
        'MainNoticeLine6
        '
        Me.MainNoticeLine6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine6.Location = New System.Drawing.Point(395, 488)
        Me.MainNoticeLine6.Name = "MainNoticeLine6"
        Me.MainNoticeLine6.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine6.TabIndex = 161
        Me.MainNoticeLine6.Text = resources.GetString("L6.Text")
        '
        'MainNoticeLine7
        '
        Me.MainNoticeLine7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine7.Location = New System.Drawing.Point(392, 516)
        Me.MainNoticeLine7.Name = "MainNoticeLine7"
        Me.MainNoticeLine7.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine7.TabIndex = 160
        Me.MainNoticeLine7.Text = resources.GetString("L7.Text")
        '
        'MainNoticeLine8
        '
        Me.MainNoticeLine8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine8.Location = New System.Drawing.Point(395, 542)
        Me.MainNoticeLine8.Name = "MainNoticeLine8"
        Me.MainNoticeLine8.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine8.TabIndex = 159
        Me.MainNoticeLine8.Text = resources.GetString("L8.Text")
        '
        'MainNoticeLine9
        '
        Me.MainNoticeLine9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine9.Location = New System.Drawing.Point(395, 570)
        Me.MainNoticeLine9.Name = "MainNoticeLine9"
        Me.MainNoticeLine9.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine9.TabIndex = 158
        Me.MainNoticeLine9.Text = resources.GetString("L9.Text")
        '
        'MainNoticeLine10
        '
        Me.MainNoticeLine10.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine10.Location = New System.Drawing.Point(392, 597)
        Me.MainNoticeLine10.Name = "MainNoticeLine10"
        Me.MainNoticeLine10.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine10.TabIndex = 157
        Me.MainNoticeLine10.Text = resources.GetString("L10.Text")
        '
        'MainNoticeLine11
        '
        Me.MainNoticeLine11.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine11.Location = New System.Drawing.Point(392, 623)
        Me.MainNoticeLine11.Name = "MainNoticeLine11"
        Me.MainNoticeLine11.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine11.TabIndex = 156
        Me.MainNoticeLine11.Text = resources.GetString("L11.Text")
        '
        'MainNoticeLine12
        '
        Me.MainNoticeLine12.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine12.Location = New System.Drawing.Point(391, 640)
        Me.MainNoticeLine12.Name = "MainNoticeLine12"
        Me.MainNoticeLine12.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine12.TabIndex = 155
        Me.MainNoticeLine12.Text = resources.GetString("L12.Text")
        '
        'MainNoticeLine13
        '
        Me.MainNoticeLine13.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine13.Location = New System.Drawing.Point(391, 667)
        Me.MainNoticeLine13.Name = "MainNoticeLine13"
        Me.MainNoticeLine13.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine13.TabIndex = 154
        Me.MainNoticeLine13.Text = resources.GetString("L13.Text")
        '
        'MainNoticeLine14
        '
        Me.MainNoticeLine14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine14.Location = New System.Drawing.Point(673, 325)
        Me.MainNoticeLine14.Name = "MainNoticeLine14"
        Me.MainNoticeLine14.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine14.TabIndex = 153
        Me.MainNoticeLine14.Text = resources.GetString("L14.Text")
        '
        'MainNoticeLine15
        '
        Me.MainNoticeLine15.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine15.Location = New System.Drawing.Point(673, 355)
        Me.MainNoticeLine15.Name = "MainNoticeLine15"
        Me.MainNoticeLine15.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine15.TabIndex = 152
        Me.MainNoticeLine15.Text = resources.GetString("L15.Text")
        '
        'MainNoticeLine16
        '
        Me.MainNoticeLine16.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine16.Location = New System.Drawing.Point(673, 384)
        Me.MainNoticeLine16.Name = "MainNoticeLine16"
        Me.MainNoticeLine16.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine16.TabIndex = 151
        Me.MainNoticeLine16.Text = resources.GetString("L16.Text")
        '
        'MainNoticeLine17
        '
        Me.MainNoticeLine17.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine17.Location = New System.Drawing.Point(673, 421)
        Me.MainNoticeLine17.Name = "MainNoticeLine17"
        Me.MainNoticeLine17.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine17.TabIndex = 150
        Me.MainNoticeLine17.Text = resources.GetString("L17.Text")
        '
        'MainNoticeLine4
        '
        Me.MainNoticeLine4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine4.Location = New System.Drawing.Point(391, 420)
        Me.MainNoticeLine4.Name = "MainNoticeLine4"
        Me.MainNoticeLine4.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine4.TabIndex = 149
        Me.MainNoticeLine4.Text = resources.GetString("L4.Text")
        '
        'MainNoticeLine3
        '
        Me.MainNoticeLine3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine3.Location = New System.Drawing.Point(391, 385)
        Me.MainNoticeLine3.Name = "MainNoticeLine3"
        Me.MainNoticeLine3.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine3.TabIndex = 148
        Me.MainNoticeLine3.Text = resources.GetString("L3.Text")
        '
        'MainNoticeLine2
        '
        Me.MainNoticeLine2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine2.Location = New System.Drawing.Point(391, 356)
        Me.MainNoticeLine2.Name = "MainNoticeLine2"
        Me.MainNoticeLine2.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine2.TabIndex = 147
        Me.MainNoticeLine2.Text = resources.GetString("L2.Text")
        '
        'MainNoticeLine1
        '
        Me.MainNoticeLine1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.MainNoticeLine1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.MainNoticeLine1.Location = New System.Drawing.Point(395, 325)
        Me.MainNoticeLine1.Name = "MainNoticeLine1"
        Me.MainNoticeLine1.Size = New System.Drawing.Size(248, 17)
        Me.MainNoticeLine1.TabIndex = 146
        Me.MainNoticeLine1.Text = resources.GetString("L1.Text")
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(175, 237)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(106, 17)
        Me.Label3.TabIndex = 141
        Me.Label3.Text = "예) 2-1,  전-영어"
        Me.Label3.Visible = False
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BackgroundImage = Global.Resource_UI.입력바
        Me.Panel2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel2.Controls.Add(Me.ClassIdBox)
        Me.Panel2.Location = New System.Drawing.Point(78, 198)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(206, 36)
        Me.Panel2.TabIndex = 139
        Me.Panel2.Visible = False
        '
        'ClassIdBox
        '
        Me.ClassIdBox.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.ClassIdBox.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.ClassIdBox.ForeColor = System.Drawing.Color.Black
        Me.ClassIdBox.Location = New System.Drawing.Point(10, 6)
        Me.ClassIdBox.Name = "ClassIdBox"
        Me.ClassIdBox.Size = New System.Drawing.Size(107, 18)
        Me.ClassIdBox.TabIndex = 21
        Me.ClassIdBox.Text = "3-테스트"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label1.ForeColor = System.Drawing.Color.Gray
        Me.Label1.Location = New System.Drawing.Point(21, 198)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(51, 30)
        Me.Label1.TabIndex = 136
        Me.Label1.Text = "학년-반" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(아이디)"
        Me.Label1.Visible = False
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.ForeColor = System.Drawing.Color.Gray
        Me.Label6.Location = New System.Drawing.Point(76, 70)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(47, 15)
        Me.Label6.TabIndex = 114
        Me.Label6.Text = "학교명 "
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(201, 677)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(152, 17)
        Me.Label8.TabIndex = 167
        Me.Label8.Text = "비번수정 : 2022-05-02 "
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(184, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(181, 666)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(152, 17)
        Me.Label10.TabIndex = 167
        Me.Label10.Text = "비번수정 : 2022-05-02 "
        '
        'Panel10
        '
        Me.Panel10.BackColor = System.Drawing.Color.FromArgb(CType(CType(44, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.Panel10.BackgroundImage = Nothing
        Me.Panel10.Controls.Add(Me.Label18)
        Me.Panel10.Controls.Add(Me.Label19)
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel10.ForeColor = System.Drawing.Color.White
        Me.Panel10.Location = New System.Drawing.Point(0, 310)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(475, 27)
        Me.Panel10.TabIndex = 170
        Me.Panel10.Visible = False
        '
        'Label18
        '
        Me.Label18.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label18.AutoSize = True
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.RoyalBlue
        Me.Label18.Location = New System.Drawing.Point(389, 9)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(75, 12)
        Me.Label18.TabIndex = 106
        Me.Label18.Text = "관리자 메뉴"
        Me.Label18.Visible = False
        '
        'Label19
        '
        Me.Label19.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label19.AutoSize = True
        Me.Label19.BackColor = System.Drawing.Color.Transparent
        Me.Label19.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label19.ForeColor = System.Drawing.Color.Gray
        Me.Label19.Location = New System.Drawing.Point(12, 7)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(249, 12)
        Me.Label19.TabIndex = 105
        Me.Label19.Text = "최근 비밀번호 변경 : 비밀번호 변경 이력없음"
        Me.Label19.Visible = False
        '
        'Panel7
        '
        Me.Panel7.BackColor = System.Drawing.Color.White
        Me.Panel7.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel7.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel7.Controls.Add(Me.Button4)
        Me.Panel7.Controls.Add(Me.Panel8)
        Me.Panel7.Controls.Add(Me.Label11)
        Me.Panel7.Controls.Add(Me.Label12)
        Me.Panel7.Controls.Add(Me.Panel9)
        Me.Panel7.Controls.Add(Me.Label13)
        Me.Panel7.Controls.Add(Me.Label14)
        Me.Panel7.Controls.Add(Me.Label15)
        Me.Panel7.Location = New System.Drawing.Point(630, 606)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(468, 260)
        Me.Panel7.TabIndex = 168
        Me.Panel7.Visible = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.Transparent
        Me.Button4.BackgroundImage = CType(resources.GetObject("Button4.BackgroundImage"), System.Drawing.Image)
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Regular)
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(142, 130)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(206, 36)
        Me.Button4.TabIndex = 166
        Me.Button4.Text = "비밀번호 변경하기"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Panel8
        '
        Me.Panel8.BackColor = System.Drawing.Color.White
        Me.Panel8.BackgroundImage = CType(resources.GetObject("Panel8.BackgroundImage"), System.Drawing.Image)
        Me.Panel8.Controls.Add(Me.TextBox22)
        Me.Panel8.Location = New System.Drawing.Point(142, 77)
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
        Me.Label11.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label11.ForeColor = System.Drawing.Color.Gray
        Me.Label11.Location = New System.Drawing.Point(40, 87)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(95, 15)
        Me.Label11.TabIndex = 164
        Me.Label11.Text = "변경할 비밀번호"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label12.ForeColor = System.Drawing.Color.Gray
        Me.Label12.Location = New System.Drawing.Point(53, 41)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(83, 15)
        Me.Label12.TabIndex = 142
        Me.Label12.Text = "현재 비밀번호"
        '
        'Panel9
        '
        Me.Panel9.BackColor = System.Drawing.Color.White
        Me.Panel9.BackgroundImage = CType(resources.GetObject("Panel9.BackgroundImage"), System.Drawing.Image)
        Me.Panel9.Controls.Add(Me.TextBox11)
        Me.Panel9.Location = New System.Drawing.Point(142, 32)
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
        Me.Label13.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular)
        Me.Label13.ForeColor = System.Drawing.Color.Gray
        Me.Label13.Location = New System.Drawing.Point(354, 42)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(38, 15)
        Me.Label13.TabIndex = 144
        Me.Label13.Text = "6자리"
        '
        'Label14
        '
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Image = Global.Resource_UI.MiddleLight
        Me.Label14.Location = New System.Drawing.Point(80, 217)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(153, 32)
        Me.Label14.TabIndex = 168
        Me.Label14.Text = "비밀번호 찾기"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label15.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Image = Global.Resource_UI.MiddleLight
        Me.Label15.Location = New System.Drawing.Point(239, 217)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(153, 32)
        Me.Label15.TabIndex = 169
        Me.Label15.Text = "비밀번호 메일로 받기"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel6
        '
        Me.Panel6.BackColor = System.Drawing.Color.White
        Me.Panel6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel6.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel6.Controls.Add(Me.Panel5)
        Me.Panel6.Controls.Add(Me.Label9)
        Me.Panel6.Controls.Add(Me.Label7)
        Me.Panel6.Controls.Add(Me.Button1)
        Me.Panel6.Controls.Add(Me.Label20)
        Me.Panel6.Controls.Add(Me.Panel4)
        Me.Panel6.Controls.Add(Me.Label5)
        Me.Panel6.Location = New System.Drawing.Point(630, 59)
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
        Me.Panel5.Location = New System.Drawing.Point(167, 103)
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
        Me.Label9.ForeColor = System.Drawing.Color.Gray
        Me.Label9.Location = New System.Drawing.Point(59, 109)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(91, 17)
        Me.Label9.TabIndex = 164
        Me.Label9.Text = "비밀번호 확인"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label7.ForeColor = System.Drawing.Color.Gray
        Me.Label7.Location = New System.Drawing.Point(88, 67)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(60, 17)
        Me.Label7.TabIndex = 142
        Me.Label7.Text = "비밀번호"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.LightBlue
        Me.Button1.Location = New System.Drawing.Point(171, 167)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(146, 30)
        Me.Button1.TabIndex = 163
        Me.Button1.Text = "등록하기"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(295, 143)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(172, 21)
        Me.Label20.TabIndex = 170
        Me.Label20.Text = "비밀번호 삭제(초기화)"
        Me.Label20.Visible = False
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.White
        Me.Panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel4.Controls.Add(Me.tpass)
        Me.Panel4.Location = New System.Drawing.Point(166, 62)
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
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.Gray
        Me.Label5.Location = New System.Drawing.Point(320, 68)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(42, 17)
        Me.Label5.TabIndex = 144
        Me.Label5.Text = "6자리"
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
        Me.Panel_Title.Size = New System.Drawing.Size(475, 36)
        Me.Panel_Title.TabIndex = 99
        '
        'Logo
        '
        Me.Logo.BackColor = System.Drawing.Color.Transparent
        Me.Logo.BackgroundImage = Global.Resource_UI.특별실
        Me.Logo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Logo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Logo.Location = New System.Drawing.Point(7, 7)
        Me.Logo.Name = "Logo"
        Me.Logo.Size = New System.Drawing.Size(22, 22)
        Me.Logo.TabIndex = 2195
        Me.Logo.TabStop = False
        '
        'Label17
        '
        Me.Label17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("맑은 고딕", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label17.ForeColor = System.Drawing.Color.White
        Me.Label17.Image = Nothing
        Me.Label17.Text = "✕"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label17.Location = New System.Drawing.Point(437, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(38, 36)
        Me.Label17.TabIndex = 97
        '
        'Label_Title
        '
        Me.Label_Title.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label_Title.AutoSize = True
        Me.Label_Title.BackColor = System.Drawing.Color.Transparent
        Me.Label_Title.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label_Title.ForeColor = System.Drawing.Color.White
        Me.Label_Title.Location = New System.Drawing.Point(34, 8)
        Me.Label_Title.Name = "Label_Title"
        Me.Label_Title.Size = New System.Drawing.Size(69, 12)
        Me.Label_Title.TabIndex = 95
        Me.Label_Title.Text = "사용자 등록"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Gray
        Me.Label2.Location = New System.Drawing.Point(44, 613)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 17)
        Me.Label2.TabIndex = 138
        Me.Label2.Text = "학년"
        '
        'Form_Sido
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(212, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ClientSize = New System.Drawing.Size(477, 312)
        Me.Controls.Add(Me.Panel_Out)
        Me.DoubleBuffered = True
        Me.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.Black
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form_Sido"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "등록화면"
        Me.Panel_Out.ResumeLayout(False)
        Me.Panel_Out.PerformLayout()
        Me.Panel12.ResumeLayout(False)
        Me.Panel12.PerformLayout()
        Me.Panel16.ResumeLayout(False)
        Me.Panel16.PerformLayout()
        Me.Panel11.ResumeLayout(False)
        Me.Panel11.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel_Main.ResumeLayout(False)
        Me.Panel_Main.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel10.ResumeLayout(False)
        Me.Panel10.PerformLayout()
        Me.Panel7.ResumeLayout(False)
        Me.Panel7.PerformLayout()
        Me.Panel8.ResumeLayout(False)
        Me.Panel8.PerformLayout()
        Me.Panel9.ResumeLayout(False)
        Me.Panel9.PerformLayout()
        Me.Panel6.ResumeLayout(False)
        Me.Panel6.PerformLayout()
        Me.Panel5.ResumeLayout(False)
        Me.Panel5.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.Panel4.PerformLayout()
        Me.Panel_Title.ResumeLayout(False)
        Me.Panel_Title.PerformLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel_Out As Panel
    Friend WithEvents Panel_Main As Panel
    Friend WithEvents Panel_Title As Panel
    Friend WithEvents Label_Title As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents tsido As ComboBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Panel4 As Panel
    Friend WithEvents tpass As TextBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents ClassIdBox As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel3 As Panel
    Friend WithEvents tschool As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents MainNoticeLine5 As Label
    Friend WithEvents MainNoticeLine6 As Label
    Friend WithEvents MainNoticeLine7 As Label
    Friend WithEvents MainNoticeLine8 As Label
    Friend WithEvents MainNoticeLine9 As Label
    Friend WithEvents MainNoticeLine10 As Label
    Friend WithEvents MainNoticeLine11 As Label
    Friend WithEvents MainNoticeLine12 As Label
    Friend WithEvents MainNoticeLine13 As Label
    Friend WithEvents MainNoticeLine14 As Label
    Friend WithEvents MainNoticeLine15 As Label
    Friend WithEvents MainNoticeLine16 As Label
    Friend WithEvents MainNoticeLine17 As Label
    Friend WithEvents MainNoticeLine4 As Label
    Friend WithEvents MainNoticeLine3 As Label
    Friend WithEvents MainNoticeLine2 As Label
    Friend WithEvents MainNoticeLine1 As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Tpass2 As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Panel6 As Panel
    Friend WithEvents Label8 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents Panel7 As Panel
    Friend WithEvents Label10 As Label
    Friend WithEvents Button4 As Button
    Friend WithEvents Panel8 As Panel
    Friend WithEvents TextBox22 As TextBox
    Friend WithEvents Label11 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Panel9 As Panel
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Panel10 As Panel
    Friend WithEvents Label18 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Panel12 As Panel
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Button5 As Button
    Friend WithEvents Panel16 As Panel
    Friend WithEvents school_pass As TextBox
    Friend WithEvents Label23 As Label
    Friend WithEvents Panel11 As Panel
    Friend WithEvents Button3 As Button
    Friend WithEvents Label25 As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Label27 As Label
    Friend WithEvents Label28 As Label
    Friend WithEvents Label29 As Label
    Friend WithEvents Label30 As Label
    Friend WithEvents Label31 As Label
    Friend WithEvents Label32 As Label
    Friend WithEvents Label33 As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents Label35 As Label
    Friend WithEvents Label36 As Label
    Friend WithEvents Label37 As Label
    Friend WithEvents Label38 As Label
    Friend WithEvents Label39 As Label
    Friend WithEvents Label40 As Label
    Friend WithEvents Label41 As Label
    Friend WithEvents Label43 As Label
    Friend WithEvents Label45 As Label
    Friend WithEvents Label46 As Label
    Friend WithEvents Label47 As Label
    Friend WithEvents Label44 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Panel13 As Panel
    Friend WithEvents Thak As ComboBox
    Friend WithEvents Button6 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents autologinCheck As CheckBox
    Friend WithEvents Logo As PictureBox
    Friend WithEvents PictureBox2 As PictureBox
End Class
