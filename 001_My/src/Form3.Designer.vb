<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form3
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form3))
        Me.Up = New System.Windows.Forms.Panel()
        Me.Up_information = New System.Windows.Forms.Panel()
        Me.Logo = New System.Windows.Forms.PictureBox()
        Me.SettingButton = New System.Windows.Forms.Button()
        Me.school = New System.Windows.Forms.Label()
        Me.내아이디라벨 = New System.Windows.Forms.Label()
        Me.MenuButton = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Weekday = New System.Windows.Forms.Panel()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.BigScreen = New System.Windows.Forms.Button()
        Me.MiddleScreen = New System.Windows.Forms.Button()
        Me.SmallScreen = New System.Windows.Forms.Button()
        Me.DateMove = New System.Windows.Forms.Panel()
        Me.DateLabel = New System.Windows.Forms.Label()
        Me.DateTimePicker1 = New System.Windows.Forms.DateTimePicker()
        Me.RightDayButton = New System.Windows.Forms.Button()
        Me.RightWeekButton = New System.Windows.Forms.Button()
        Me.LeftWeekButton = New System.Windows.Forms.Button()
        Me.LeftDayButton = New System.Windows.Forms.Button()
        Me.DateBackground = New System.Windows.Forms.PictureBox()
        Me.Up_Window = New System.Windows.Forms.Panel()
        Me.Button18 = New System.Windows.Forms.Button()
        Me.Button17 = New System.Windows.Forms.Button()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.PictureBox_Title = New System.Windows.Forms.PictureBox()
        Me.Up.SuspendLayout()
        Me.Up_information.SuspendLayout()
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Weekday.SuspendLayout()
        Me.DateMove.SuspendLayout()
        CType(Me.DateBackground, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Up_Window.SuspendLayout()
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Up
        '
        Me.Up.BackColor = System.Drawing.Color.White
        Me.Up.Controls.Add(Me.Up_information)
        Me.Up.Controls.Add(Me.Up_Window)
        Me.Up.Dock = System.Windows.Forms.DockStyle.Top
        Me.Up.Location = New System.Drawing.Point(0, 0)
        Me.Up.Name = "Up"
        Me.Up.Size = New System.Drawing.Size(1278, 123)
        Me.Up.TabIndex = 2
        '
        'Up_information
        '
        Me.Up_information.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Up_information.Controls.Add(Me.Logo)
        Me.Up_information.Controls.Add(Me.SettingButton)
        Me.Up_information.Controls.Add(Me.school)
        Me.Up_information.Controls.Add(Me.내아이디라벨)
        Me.Up_information.Controls.Add(Me.MenuButton)
        Me.Up_information.Controls.Add(Me.Panel1)
        Me.Up_information.Controls.Add(Me.DateMove)
        Me.Up_information.Location = New System.Drawing.Point(0, 25)
        Me.Up_information.Name = "Up_information"
        Me.Up_information.Size = New System.Drawing.Size(1278, 98)
        Me.Up_information.TabIndex = 2182
        '
        'Logo
        '
        Me.Logo.BackgroundImage = Global.My.Resources.Resource_Messenger.투클
        Me.Logo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Logo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Logo.Location = New System.Drawing.Point(15, 10)
        Me.Logo.Name = "Logo"
        Me.Logo.Size = New System.Drawing.Size(62, 32)
        Me.Logo.TabIndex = 2193
        Me.Logo.TabStop = False
        '
        'SettingButton
        '
        Me.SettingButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SettingButton.BackgroundImage = Global.My.Resources.Resource_Messenger.setting
        Me.SettingButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SettingButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SettingButton.FlatAppearance.BorderSize = 0
        Me.SettingButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.SettingButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.SettingButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SettingButton.Location = New System.Drawing.Point(1181, 12)
        Me.SettingButton.Name = "SettingButton"
        Me.SettingButton.Size = New System.Drawing.Size(35, 35)
        Me.SettingButton.TabIndex = 2194
        Me.SettingButton.UseVisualStyleBackColor = True
        '
        'school
        '
        Me.school.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.school.BackColor = System.Drawing.Color.White
        Me.school.Cursor = System.Windows.Forms.Cursors.Hand
        Me.school.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.school.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.school.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.school.Location = New System.Drawing.Point(83, 7)
        Me.school.Name = "school"
        Me.school.Size = New System.Drawing.Size(184, 21)
        Me.school.TabIndex = 2190
        Me.school.Text = "[경기] 투게더초등학교"
        Me.school.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        '내아이디라벨
        '
        Me.내아이디라벨.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.내아이디라벨.BackColor = System.Drawing.Color.White
        Me.내아이디라벨.Cursor = System.Windows.Forms.Cursors.Hand
        Me.내아이디라벨.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.내아이디라벨.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.내아이디라벨.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.내아이디라벨.Location = New System.Drawing.Point(84, 25)
        Me.내아이디라벨.Name = "내아이디라벨"
        Me.내아이디라벨.Size = New System.Drawing.Size(135, 23)
        Me.내아이디라벨.TabIndex = 2191
        Me.내아이디라벨.Text = "3-1"
        Me.내아이디라벨.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MenuButton
        '
        Me.MenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuButton.BackgroundImage = Global.My.Resources.Resource_Messenger.Menu
        Me.MenuButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MenuButton.FlatAppearance.BorderSize = 0
        Me.MenuButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.MenuButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.MenuButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MenuButton.Location = New System.Drawing.Point(1231, 12)
        Me.MenuButton.Name = "MenuButton"
        Me.MenuButton.Size = New System.Drawing.Size(35, 35)
        Me.MenuButton.TabIndex = 2184
        Me.MenuButton.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.Beige
        Me.Panel1.Controls.Add(Me.Weekday)
        Me.Panel1.Controls.Add(Me.Label12)
        Me.Panel1.Controls.Add(Me.BigScreen)
        Me.Panel1.Controls.Add(Me.MiddleScreen)
        Me.Panel1.Controls.Add(Me.SmallScreen)
        Me.Panel1.Location = New System.Drawing.Point(0, 58)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1278, 40)
        Me.Panel1.TabIndex = 2198
        '
        'Weekday
        '
        Me.Weekday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.Weekday.BackColor = System.Drawing.Color.Beige
        Me.Weekday.Controls.Add(Me.Button6)
        Me.Weekday.Controls.Add(Me.Button1)
        Me.Weekday.Controls.Add(Me.Button2)
        Me.Weekday.Controls.Add(Me.Button4)
        Me.Weekday.Controls.Add(Me.Button3)
        Me.Weekday.Controls.Add(Me.Button5)
        Me.Weekday.Location = New System.Drawing.Point(499, 1)
        Me.Weekday.Name = "Weekday"
        Me.Weekday.Size = New System.Drawing.Size(279, 38)
        Me.Weekday.TabIndex = 2184
        '
        'Button6
        '
        Me.Button6.BackgroundImage = Global.My.Resources.Resource_Messenger.Leaf
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button6.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(3, 2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(58, 34)
        Me.Button6.TabIndex = 2189
        Me.Button6.Text = "오늘"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackgroundImage = Global.My.Resources.Resource_Messenger.Weekday
        Me.Button1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(67, 9)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(33, 23)
        Me.Button1.TabIndex = 2184
        Me.Button1.Text = "월"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackgroundImage = Global.My.Resources.Resource_Messenger.Weekday
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(106, 9)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(33, 23)
        Me.Button2.TabIndex = 2185
        Me.Button2.Text = "화"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackgroundImage = Global.My.Resources.Resource_Messenger.Weekday
        Me.Button4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button4.FlatAppearance.BorderSize = 0
        Me.Button4.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button4.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Button4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button4.ForeColor = System.Drawing.Color.White
        Me.Button4.Location = New System.Drawing.Point(147, 9)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(33, 23)
        Me.Button4.TabIndex = 2186
        Me.Button4.Text = "수"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackgroundImage = Global.My.Resources.Resource_Messenger.Weekday
        Me.Button3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.White
        Me.Button3.Location = New System.Drawing.Point(186, 9)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(33, 23)
        Me.Button3.TabIndex = 2187
        Me.Button3.Text = "목"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.BackgroundImage = Global.My.Resources.Resource_Messenger.Weekday
        Me.Button5.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.Button5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.White
        Me.Button5.Location = New System.Drawing.Point(225, 9)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(33, 23)
        Me.Button5.TabIndex = 2188
        Me.Button5.Text = "금"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label12.Font = New System.Drawing.Font("맑은 고딕", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.Label12.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label12.Location = New System.Drawing.Point(3, 1)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(104, 37)
        Me.Label12.TabIndex = 2192
        Me.Label12.Text = "12:37"
        '
        'BigScreen
        '
        Me.BigScreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BigScreen.BackColor = System.Drawing.Color.Beige
        Me.BigScreen.BackgroundImage = CType(resources.GetObject("BigScreen.BackgroundImage"), System.Drawing.Image)
        Me.BigScreen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.BigScreen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.BigScreen.FlatAppearance.BorderSize = 0
        Me.BigScreen.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.BigScreen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.BigScreen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BigScreen.Location = New System.Drawing.Point(1239, 6)
        Me.BigScreen.Name = "BigScreen"
        Me.BigScreen.Size = New System.Drawing.Size(26, 26)
        Me.BigScreen.TabIndex = 2197
        Me.BigScreen.UseVisualStyleBackColor = False
        '
        'MiddleScreen
        '
        Me.MiddleScreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MiddleScreen.BackColor = System.Drawing.Color.Beige
        Me.MiddleScreen.BackgroundImage = CType(resources.GetObject("MiddleScreen.BackgroundImage"), System.Drawing.Image)
        Me.MiddleScreen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MiddleScreen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.MiddleScreen.FlatAppearance.BorderSize = 0
        Me.MiddleScreen.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.MiddleScreen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.MiddleScreen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MiddleScreen.Location = New System.Drawing.Point(1211, 6)
        Me.MiddleScreen.Name = "MiddleScreen"
        Me.MiddleScreen.Size = New System.Drawing.Size(26, 26)
        Me.MiddleScreen.TabIndex = 2195
        Me.MiddleScreen.UseVisualStyleBackColor = False
        '
        'SmallScreen
        '
        Me.SmallScreen.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SmallScreen.BackColor = System.Drawing.Color.Beige
        Me.SmallScreen.BackgroundImage = CType(resources.GetObject("SmallScreen.BackgroundImage"), System.Drawing.Image)
        Me.SmallScreen.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SmallScreen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.SmallScreen.FlatAppearance.BorderSize = 0
        Me.SmallScreen.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.SmallScreen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.SmallScreen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SmallScreen.Location = New System.Drawing.Point(1183, 6)
        Me.SmallScreen.Name = "SmallScreen"
        Me.SmallScreen.Size = New System.Drawing.Size(26, 26)
        Me.SmallScreen.TabIndex = 2196
        Me.SmallScreen.UseVisualStyleBackColor = False
        '
        'DateMove
        '
        Me.DateMove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.DateMove.Controls.Add(Me.DateLabel)
        Me.DateMove.Controls.Add(Me.DateTimePicker1)
        Me.DateMove.Controls.Add(Me.RightDayButton)
        Me.DateMove.Controls.Add(Me.RightWeekButton)
        Me.DateMove.Controls.Add(Me.LeftWeekButton)
        Me.DateMove.Controls.Add(Me.LeftDayButton)
        Me.DateMove.Controls.Add(Me.DateBackground)
        Me.DateMove.Location = New System.Drawing.Point(407, 6)
        Me.DateMove.Name = "DateMove"
        Me.DateMove.Size = New System.Drawing.Size(463, 46)
        Me.DateMove.TabIndex = 2182
        '
        'DateLabel
        '
        Me.DateLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.DateLabel.AutoSize = True
        Me.DateLabel.BackColor = System.Drawing.Color.Transparent
        Me.DateLabel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.DateLabel.Font = New System.Drawing.Font("맑은 고딕", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.DateLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.DateLabel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.DateLabel.Location = New System.Drawing.Point(153, 8)
        Me.DateLabel.Name = "DateLabel"
        Me.DateLabel.Size = New System.Drawing.Size(157, 32)
        Me.DateLabel.TabIndex = 2180
        Me.DateLabel.Text = " 8월 3일 (수)"
        Me.DateLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DateTimePicker1
        '
        Me.DateTimePicker1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DateTimePicker1.CalendarFont = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.DateTimePicker1.CalendarForeColor = System.Drawing.Color.DarkOliveGreen
        Me.DateTimePicker1.CalendarMonthBackground = System.Drawing.Color.Transparent
        Me.DateTimePicker1.CalendarTitleForeColor = System.Drawing.Color.DarkCyan
        Me.DateTimePicker1.CustomFormat = "M월 d일 dddd"
        Me.DateTimePicker1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.DateTimePicker1.Format = System.Windows.Forms.DateTimePickerFormat.Custom
        Me.DateTimePicker1.Location = New System.Drawing.Point(316, 16)
        Me.DateTimePicker1.Name = "DateTimePicker1"
        Me.DateTimePicker1.Size = New System.Drawing.Size(21, 23)
        Me.DateTimePicker1.TabIndex = 2179
        '
        'RightDayButton
        '
        Me.RightDayButton.BackgroundImage = Global.My.Resources.Resource_Messenger.Arrow1R
        Me.RightDayButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.RightDayButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RightDayButton.FlatAppearance.BorderSize = 0
        Me.RightDayButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.RightDayButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.RightDayButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RightDayButton.Location = New System.Drawing.Point(335, 0)
        Me.RightDayButton.Name = "RightDayButton"
        Me.RightDayButton.Size = New System.Drawing.Size(64, 46)
        Me.RightDayButton.TabIndex = 2183
        Me.RightDayButton.UseVisualStyleBackColor = True
        '
        'RightWeekButton
        '
        Me.RightWeekButton.BackgroundImage = Global.My.Resources.Resource_Messenger.ArrowDR
        Me.RightWeekButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.RightWeekButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.RightWeekButton.FlatAppearance.BorderSize = 0
        Me.RightWeekButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.RightWeekButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.RightWeekButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RightWeekButton.Location = New System.Drawing.Point(399, 0)
        Me.RightWeekButton.Name = "RightWeekButton"
        Me.RightWeekButton.Size = New System.Drawing.Size(64, 46)
        Me.RightWeekButton.TabIndex = 2182
        Me.RightWeekButton.UseVisualStyleBackColor = True
        '
        'LeftWeekButton
        '
        Me.LeftWeekButton.BackgroundImage = Global.My.Resources.Resource_Messenger.ArrowD
        Me.LeftWeekButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.LeftWeekButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LeftWeekButton.FlatAppearance.BorderSize = 0
        Me.LeftWeekButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.LeftWeekButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.LeftWeekButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LeftWeekButton.Location = New System.Drawing.Point(0, 0)
        Me.LeftWeekButton.Name = "LeftWeekButton"
        Me.LeftWeekButton.Size = New System.Drawing.Size(64, 46)
        Me.LeftWeekButton.TabIndex = 2181
        Me.LeftWeekButton.UseVisualStyleBackColor = True
        '
        'LeftDayButton
        '
        Me.LeftDayButton.BackgroundImage = Global.My.Resources.Resource_Messenger.Arrow1
        Me.LeftDayButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.LeftDayButton.Cursor = System.Windows.Forms.Cursors.Hand
        Me.LeftDayButton.FlatAppearance.BorderSize = 0
        Me.LeftDayButton.FlatAppearance.MouseDownBackColor = System.Drawing.Color.Transparent
        Me.LeftDayButton.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Transparent
        Me.LeftDayButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LeftDayButton.Location = New System.Drawing.Point(64, 0)
        Me.LeftDayButton.Name = "LeftDayButton"
        Me.LeftDayButton.Size = New System.Drawing.Size(64, 46)
        Me.LeftDayButton.TabIndex = 2174
        Me.LeftDayButton.UseVisualStyleBackColor = True
        '
        'DateBackground
        '
        Me.DateBackground.BackgroundImage = Global.My.Resources.Resource_Messenger.DayBackground
        Me.DateBackground.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateBackground.Location = New System.Drawing.Point(0, 0)
        Me.DateBackground.Name = "DateBackground"
        Me.DateBackground.Size = New System.Drawing.Size(463, 46)
        Me.DateBackground.TabIndex = 2175
        Me.DateBackground.TabStop = False
        '
        'Up_Window
        '
        Me.Up_Window.Controls.Add(Me.Button18)
        Me.Up_Window.Controls.Add(Me.Button17)
        Me.Up_Window.Controls.Add(Me.Button16)
        Me.Up_Window.Controls.Add(Me.PictureBox_Title)
        Me.Up_Window.Dock = System.Windows.Forms.DockStyle.Top
        Me.Up_Window.Location = New System.Drawing.Point(0, 0)
        Me.Up_Window.Name = "Up_Window"
        Me.Up_Window.Size = New System.Drawing.Size(1278, 25)
        Me.Up_Window.TabIndex = 2173
        '
        'Button18
        '
        Me.Button18.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button18.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button18.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button18.FlatAppearance.BorderSize = 0
        Me.Button18.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.Button18.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button18.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button18.Font = New System.Drawing.Font("굴림", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button18.ForeColor = System.Drawing.Color.White
        Me.Button18.Location = New System.Drawing.Point(1181, 0)
        Me.Button18.Name = "Button18"
        Me.Button18.Size = New System.Drawing.Size(34, 23)
        Me.Button18.TabIndex = 2172
        Me.Button18.Text = "-"
        Me.Button18.UseVisualStyleBackColor = False
        '
        'Button17
        '
        Me.Button17.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button17.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button17.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button17.FlatAppearance.BorderSize = 0
        Me.Button17.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.Button17.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
        Me.Button17.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button17.Font = New System.Drawing.Font("굴림", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button17.ForeColor = System.Drawing.Color.White
        Me.Button17.Location = New System.Drawing.Point(1212, 0)
        Me.Button17.Name = "Button17"
        Me.Button17.Size = New System.Drawing.Size(34, 23)
        Me.Button17.TabIndex = 2171
        Me.Button17.Text = "□"
        Me.Button17.UseVisualStyleBackColor = False
        '
        'Button16
        '
        Me.Button16.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button16.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button16.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button16.FlatAppearance.BorderSize = 0
        Me.Button16.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.Button16.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Red
        Me.Button16.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button16.Font = New System.Drawing.Font("굴림", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button16.ForeColor = System.Drawing.Color.White
        Me.Button16.Location = New System.Drawing.Point(1244, 0)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(34, 23)
        Me.Button16.TabIndex = 2170
        Me.Button16.Text = "X"
        Me.Button16.UseVisualStyleBackColor = False
        '
        'PictureBox_Title
        '
        Me.PictureBox_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox_Title.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox_Title.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Title.Name = "PictureBox_Title"
        Me.PictureBox_Title.Size = New System.Drawing.Size(1278, 25)
        Me.PictureBox_Title.TabIndex = 121
        Me.PictureBox_Title.TabStop = False
        '
        'Form3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1278, 785)
        Me.Controls.Add(Me.Up)
        Me.Name = "Form3"
        Me.Text = "Form3"
        Me.Up.ResumeLayout(False)
        Me.Up_information.ResumeLayout(False)
        CType(Me.Logo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Weekday.ResumeLayout(False)
        Me.DateMove.ResumeLayout(False)
        Me.DateMove.PerformLayout()
        CType(Me.DateBackground, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Up_Window.ResumeLayout(False)
        CType(Me.PictureBox_Title, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Up As Panel
    Friend WithEvents Up_information As Panel
    Friend WithEvents Label12 As Label
    Friend WithEvents Logo As PictureBox
    Friend WithEvents Weekday As Panel
    Friend WithEvents Button6 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents SettingButton As Button
    Friend WithEvents MenuButton As Button
    Friend WithEvents 내아이디라벨 As Label
    Friend WithEvents school As Label
    Friend WithEvents DateMove As Panel
    Friend WithEvents DateLabel As Label
    Friend WithEvents DateTimePicker1 As DateTimePicker
    Friend WithEvents RightDayButton As Button
    Friend WithEvents RightWeekButton As Button
    Friend WithEvents LeftWeekButton As Button
    Friend WithEvents LeftDayButton As Button
    Friend WithEvents DateBackground As PictureBox
    Friend WithEvents Up_Window As Panel
    Friend WithEvents Button18 As Button
    Friend WithEvents Button17 As Button
    Friend WithEvents Button16 As Button
    Friend WithEvents PictureBox_Title As PictureBox
    Friend WithEvents BigScreen As Button
    Friend WithEvents SmallScreen As Button
    Friend WithEvents MiddleScreen As Button
    Friend WithEvents Panel1 As Panel
End Class
