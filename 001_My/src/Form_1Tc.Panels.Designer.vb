Partial Class Form_1Tc
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Me.hs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SEL10, Me.ToolStripSeparator3, Me.SEL20, Me.ToolStripSeparator1})
        Me.hs.Name = "hs"
        Me.SEL10.Name = "SEL10"
        Me.SEL10.Text = "HWP 또는 PDF 가정통신문 불러오기"
        Me.SEL20.Name = "SEL20"
        Me.SEL20.Text = "웹게시판 가정통신문 만들기"
        Me.스케줄.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.학부모상담, Me.ToolStripSeparator5, Me.학부모녹색, Me.ToolStripSeparator4})
        Me.스케줄.Name = "스케줄"
        Me.학부모상담.Name = "학부모상담"
        Me.학부모상담.Text = "학부모 상담 스케줄"
        Me.학부모녹색.Name = "학부모녹색"
        Me.학부모녹색.Text = "학부모 녹색(교통봉사) 스케줄"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        'Panel_Ttile: title strip, school information and the row of links under it
        Me.Panel_Ttile.BackColor = System.Drawing.Color.White
        Me.Panel_Ttile.Controls.Add(Me.Up_information)
        Me.Panel_Ttile.Controls.Add(Me.LinkLabel13)
        Me.Panel_Ttile.Controls.Add(Me.LinkLabel7)
        Me.Panel_Ttile.Controls.Add(Me.Label16)
        Me.Panel_Ttile.Controls.Add(Me.Label13)
        Me.Panel_Ttile.Controls.Add(Me.Label1)
        Me.Panel_Ttile.Controls.Add(Me.CheckBox1)
        Me.Panel_Ttile.Controls.Add(Me.Button18)
        Me.Panel_Ttile.Controls.Add(Me.Button17)
        Me.Panel_Ttile.Controls.Add(Me.Button16)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Icon)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Min)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Max)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Close)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Title)
        Me.Panel_Ttile.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Ttile.Name = "Panel_Ttile"
        Me.Panel_Ttile.Size = New System.Drawing.Size(1278, 150)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Me.Up_information.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Up_information.Controls.Add(Me.Logo)
        Me.Up_information.Controls.Add(Me.Label17)
        Me.Up_information.Controls.Add(Me.내아이디라벨)
        Me.Up_information.Controls.Add(Me.SettingButton)
        Me.Up_information.Controls.Add(Me.MenuButton)
        Me.Up_information.Controls.Add(Me.DateMove)
        Me.Up_information.Controls.Add(Me.Panel4)
        Me.Up_information.Location = New System.Drawing.Point(0, 25)
        Me.Up_information.Name = "Up_information"
        Me.Up_information.Size = New System.Drawing.Size(1278, 98)
        Me.Logo.BackgroundImage = Global.My.Resources.Resource_Messenger.투클
        Me.Logo.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Logo.Location = New System.Drawing.Point(15, 10)
        Me.Logo.Name = "Logo"
        Me.Logo.Size = New System.Drawing.Size(62, 32)
        Me.Label17.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(83, 7)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(184, 21)
        Me.Label17.Text = "[경기] 투게더초등학교"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart5()
        Me.SettingButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.SettingButton.BackgroundImage = Global.My.Resources.Resource_Messenger.setting
        Me.SettingButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.SettingButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.SettingButton.Location = New System.Drawing.Point(1181, 12)
        Me.SettingButton.Name = "SettingButton"
        Me.SettingButton.Size = New System.Drawing.Size(35, 35)
        Me.MenuButton.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MenuButton.BackgroundImage = Global.My.Resources.Resource_Messenger.Menu
        Me.MenuButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.MenuButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.MenuButton.Location = New System.Drawing.Point(1231, 12)
        Me.MenuButton.Name = "MenuButton"
        Me.MenuButton.Size = New System.Drawing.Size(35, 35)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart6()
        'Panel4: clock, weekday buttons and the three screen sizes
        Me.Panel4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.BackColor = System.Drawing.Color.Beige
        Me.Panel4.Controls.Add(Me.Label7)
        Me.Panel4.Controls.Add(Me.Button8)
        Me.Panel4.Controls.Add(Me.Button7)
        Me.Panel4.Controls.Add(Me.Weekday)
        Me.Panel4.Controls.Add(Me.SmallScreen)
        Me.Panel4.Controls.Add(Me.MiddleScreen)
        Me.Panel4.Controls.Add(Me.BigScreen)
        Me.Panel4.Location = New System.Drawing.Point(0, 58)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1278, 40)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart7()
        Me.Button8.Location = New System.Drawing.Point(420, 8)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(25, 25)
        Me.Button7.Location = New System.Drawing.Point(455, 8)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(25, 25)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart8()
        Me.Weekday.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.Weekday.Controls.Add(Me.Button6)
        Me.Weekday.Controls.Add(Me.Button1)
        Me.Weekday.Controls.Add(Me.Button2)
        Me.Weekday.Controls.Add(Me.Button4)
        Me.Weekday.Controls.Add(Me.Button3)
        Me.Weekday.Controls.Add(Me.Button5)
        Me.Weekday.Location = New System.Drawing.Point(499, 1)
        Me.Weekday.Name = "Weekday"
        Me.Weekday.Size = New System.Drawing.Size(279, 38)
        Me.Button6.BackgroundImage = Global.My.Resources.Resource_Messenger.Leaf
        Me.Button6.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Location = New System.Drawing.Point(3, 2)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(58, 34)
        Me.Button6.Text = "오늘"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart9()
        Dim days As System.Windows.Forms.Button() = {Me.Button1, Me.Button2, Me.Button4, Me.Button3, Me.Button5}
        Dim names As String() = {"월", "화", "수", "목", "금"}
        For i As Integer = 0 To days.Length - 1
            days(i).BackgroundImage = Global.My.Resources.Resource_Messenger.Weekday
            days(i).BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
            days(i).FlatStyle = System.Windows.Forms.FlatStyle.Flat
            days(i).Location = New System.Drawing.Point(67 + 39 * i, 9)
            days(i).Size = New System.Drawing.Size(33, 23)
            days(i).Text = names(i)
        Next
        Me.Button1.Name = "Button1"
        Me.Button2.Name = "Button2"
        Me.Button4.Name = "Button4"
        Me.Button3.Name = "Button3"
        Me.Button5.Name = "Button5"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart10()
        Dim sizes As System.Windows.Forms.Button() = {Me.SmallScreen, Me.MiddleScreen, Me.BigScreen}
        For i As Integer = 0 To sizes.Length - 1
            sizes(i).Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            sizes(i).BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
            sizes(i).FlatStyle = System.Windows.Forms.FlatStyle.Flat
            sizes(i).Location = New System.Drawing.Point(1183 + 28 * i, 6)
            sizes(i).Size = New System.Drawing.Size(26, 26)
        Next
        Me.SmallScreen.BackgroundImage = Global.My.Resources.Resource_Messenger.Small
        Me.SmallScreen.Name = "SmallScreen"
        Me.MiddleScreen.BackgroundImage = Global.My.Resources.Resource_Messenger.Middle
        Me.MiddleScreen.Name = "MiddleScreen"
        Me.BigScreen.BackgroundImage = Global.My.Resources.Resource_Messenger.Big
        Me.BigScreen.Name = "BigScreen"
        Me.Label7.Font = New System.Drawing.Font("맑은 고딕", 15.75!)
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(3, 1)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(104, 37)
        Me.Label7.Text = "12:37"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart11()
        Me.내아이디라벨.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.내아이디라벨.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.내아이디라벨.Location = New System.Drawing.Point(84, 25)
        Me.내아이디라벨.Name = "내아이디라벨"
        Me.내아이디라벨.Size = New System.Drawing.Size(135, 23)
        Me.내아이디라벨.Text = "3-1"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart12()
        'DateMove: the date between the day and week arrows
        Me.DateMove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom), System.Windows.Forms.AnchorStyles)
        Me.DateMove.Controls.Add(Me.Label20)
        Me.DateMove.Controls.Add(Me.RightDayButton)
        Me.DateMove.Controls.Add(Me.RightWeekButton)
        Me.DateMove.Controls.Add(Me.LeftWeekButton)
        Me.DateMove.Controls.Add(Me.LeftDayButton)
        Me.DateMove.Controls.Add(Me.DateBackground)
        Me.DateMove.Location = New System.Drawing.Point(407, 6)
        Me.DateMove.Name = "DateMove"
        Me.DateMove.Size = New System.Drawing.Size(463, 46)
        Me.Label20.AutoSize = True
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Font = New System.Drawing.Font("맑은 고딕", 18.0!, System.Drawing.FontStyle.Bold)
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(153, 8)
        Me.Label20.Name = "Label20"
        Me.Label20.Text = " 8월 3일 (수)"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart13()
        Dim arrows As System.Windows.Forms.Button() = {Me.LeftWeekButton, Me.LeftDayButton, Me.RightDayButton, Me.RightWeekButton}
        Dim x As Integer() = {0, 64, 335, 399}
        For i As Integer = 0 To arrows.Length - 1
            arrows(i).BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
            arrows(i).FlatStyle = System.Windows.Forms.FlatStyle.Flat
            arrows(i).Location = New System.Drawing.Point(x(i), 0)
            arrows(i).Size = New System.Drawing.Size(64, 46)
        Next
        Me.LeftWeekButton.BackgroundImage = Global.My.Resources.Resource_Messenger.ArrowD
        Me.LeftWeekButton.Name = "LeftWeekButton"
        Me.LeftDayButton.BackgroundImage = Global.My.Resources.Resource_Messenger.Arrow1
        Me.LeftDayButton.Name = "LeftDayButton"
        Me.RightDayButton.BackgroundImage = Global.My.Resources.Resource_Messenger.Arrow1R
        Me.RightDayButton.Name = "RightDayButton"
        Me.RightWeekButton.BackgroundImage = Global.My.Resources.Resource_Messenger.ArrowDR
        Me.RightWeekButton.Name = "RightWeekButton"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart14()
        Me.DateBackground.BackgroundImage = Global.My.Resources.Resource_Messenger.DayBackground
        Me.DateBackground.Dock = System.Windows.Forms.DockStyle.Top
        Me.DateBackground.Name = "DateBackground"
        Me.DateBackground.Size = New System.Drawing.Size(463, 46)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart15()
        Dim buttons As System.Windows.Forms.Button() = {Me.Button18, Me.Button17, Me.Button16}
        Dim texts As String() = {"-", "□", "X"}
        For i As Integer = 0 To buttons.Length - 1
            buttons(i).Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            buttons(i).BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
            buttons(i).FlatAppearance.BorderSize = 0
            buttons(i).FlatStyle = System.Windows.Forms.FlatStyle.Flat
            buttons(i).ForeColor = System.Drawing.Color.White
            buttons(i).Location = New System.Drawing.Point(1181 + 32 * i, 0)
            buttons(i).Size = New System.Drawing.Size(34, 23)
            buttons(i).Text = texts(i)
            buttons(i).UseVisualStyleBackColor = False
        Next
        Me.Button18.Name = "Button18"
        Me.Button17.Name = "Button17"
        Me.Button16.Name = "Button16"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart16()
        Me.PictureBox_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox_Title.Name = "PictureBox_Title"
        Me.PictureBox_Title.Size = New System.Drawing.Size(1278, 25)
        Dim boxes As System.Windows.Forms.PictureBox() = {Me.PictureBox_Min, Me.PictureBox_Max, Me.PictureBox_Close}
        For i As Integer = 0 To boxes.Length - 1
            boxes(i).Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            boxes(i).Location = New System.Drawing.Point(1185 + 32 * i, 2)
            boxes(i).Size = New System.Drawing.Size(20, 20)
            boxes(i).SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Next
        Me.PictureBox_Min.Name = "PictureBox_Min"
        Me.PictureBox_Max.Name = "PictureBox_Max"
        Me.PictureBox_Close.Name = "PictureBox_Close"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart17()
        Me.PictureBox_Icon.Image = Global.My.Resources.Resource_Messenger.타이틀아이콘
        Me.PictureBox_Icon.Location = New System.Drawing.Point(4, 5)
        Me.PictureBox_Icon.Name = "PictureBox_Icon"
        Me.PictureBox_Icon.Size = New System.Drawing.Size(16, 14)
        Me.PictureBox_Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart18()
        Dim row As System.Windows.Forms.Control() = {Me.LinkLabel13, Me.LinkLabel7, Me.Label16, Me.Label13, Me.Label1, Me.CheckBox1}
        Dim names As String() = {"LinkLabel13", "LinkLabel7", "Label16", "Label13", "Label1", "CheckBox1"}
        For i As Integer = 0 To row.Length - 1
            row(i).Location = New System.Drawing.Point(15 + 105 * i, 127)
            row(i).Name = names(i)
            row(i).Size = New System.Drawing.Size(100, 20)
            row(i).Text = names(i)
        Next
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart19()
        'Rpanlel: the right side with its links, the information list and the web view
        Me.Rpanlel.BackColor = System.Drawing.Color.White
        Me.Rpanlel.Controls.Add(Me.LinkLabel16)
        Me.Rpanlel.Controls.Add(Me.LinkLabel11)
        Me.Rpanlel.Controls.Add(Me.LinkLabel5)
        Me.Rpanlel.Controls.Add(Me.Combo_01)
        Me.Rpanlel.Controls.Add(Me.Panel3)
        Me.Rpanlel.Controls.Add(Me.WebE)
        Me.Rpanlel.Dock = System.Windows.Forms.DockStyle.Right
        Me.Rpanlel.Name = "Rpanlel"
        Me.Rpanlel.Size = New System.Drawing.Size(330, 609)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart20()
        Dim links As System.Windows.Forms.LinkLabel() = {Me.LinkLabel16, Me.LinkLabel11, Me.LinkLabel5}
        Dim names As String() = {"LinkLabel16", "LinkLabel11", "LinkLabel5"}
        For i As Integer = 0 To links.Length - 1
            links(i).Location = New System.Drawing.Point(10 + 105 * i, 8)
            links(i).Name = names(i)
            links(i).Size = New System.Drawing.Size(100, 20)
            links(i).Text = names(i)
        Next
        Me.Combo_01.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.Combo_01.Location = New System.Drawing.Point(10, 32)
        Me.Combo_01.Name = "Combo_01"
        Me.Combo_01.Size = New System.Drawing.Size(310, 23)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart21()
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.CheckBox2, Me.PictureBox4, Me.LinkLabel14, Me.LinkLabel15, Me.LinkLabel6, Me.LinkLabel3, Me.LinkLabel4, Me.LinkLabel1, Me.LinkLabel2})
        Me.Panel3.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label2, Me.Label3, Me.Label4, Me.Label5, Me.Label6, Me.Label8, Me.Label9, Me.Label10, Me.Label19})
        Me.Panel3.Location = New System.Drawing.Point(0, 62)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(330, 280)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart22()
        Me.CheckBox2.Location = New System.Drawing.Point(10, 4)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(200, 20)
        Me.CheckBox2.Text = "CheckBox2"
        Me.PictureBox4.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox4.Location = New System.Drawing.Point(10, 28)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(310, 3)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart23()
        'The links of the information list, one per row beside its caption
        Dim links As System.Windows.Forms.LinkLabel() = {Me.LinkLabel1, Me.LinkLabel2, Me.LinkLabel3, Me.LinkLabel4, Me.LinkLabel6, Me.LinkLabel14, Me.LinkLabel15}
        Dim names As String() = {"LinkLabel1", "LinkLabel2", "LinkLabel3", "LinkLabel4", "LinkLabel6", "LinkLabel14", "LinkLabel15"}
        For i As Integer = 0 To links.Length - 1
            links(i).Location = New System.Drawing.Point(120, 38 + 26 * i)
            links(i).Name = names(i)
            links(i).Size = New System.Drawing.Size(200, 20)
            links(i).Text = names(i)
        Next
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart24()
        'The captions of the information list
        Dim labels As System.Windows.Forms.Label() = {Me.Label2, Me.Label3, Me.Label4, Me.Label5, Me.Label6, Me.Label8, Me.Label9, Me.Label10, Me.Label19}
        Dim names As String() = {"Label2", "Label3", "Label4", "Label5", "Label6", "Label8", "Label9", "Label10", "Label19"}
        For i As Integer = 0 To labels.Length - 1
            labels(i).Location = New System.Drawing.Point(10, 38 + 26 * i)
            labels(i).Name = names(i)
            labels(i).Size = New System.Drawing.Size(105, 20)
            labels(i).Text = names(i)
        Next
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart25()
        Me.WebE.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.WebE.Location = New System.Drawing.Point(0, 345)
        Me.WebE.Name = "WebE"
        Me.WebE.Size = New System.Drawing.Size(330, 264)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart26()
        'Panel1: the menu of links on the left
        Me.Panel1.BackColor = System.Drawing.Color.Beige
        Me.Panel1.Controls.AddRange(New System.Windows.Forms.Control() {Me.PictureBox3, Me.Link_1, Me.LinkLabel12, Me.LinkLabel10, Me.LinkLabel9, Me.LinkLabel8, Me.LinkLabel22, Me.LinkLabel21, Me.LinkLabel20, Me.LinkLabel18, Me.LinkLabel17, Me.Label24})
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(150, 609)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart27()
        Dim links As System.Windows.Forms.LinkLabel() = {Me.LinkLabel12, Me.LinkLabel10, Me.LinkLabel9, Me.LinkLabel8, Me.LinkLabel22, Me.LinkLabel21, Me.LinkLabel20, Me.LinkLabel18, Me.LinkLabel17}
        Dim names As String() = {"LinkLabel12", "LinkLabel10", "LinkLabel9", "LinkLabel8", "LinkLabel22", "LinkLabel21", "LinkLabel20", "LinkLabel18", "LinkLabel17"}
        For i As Integer = 0 To links.Length - 1
            links(i).Location = New System.Drawing.Point(15, 50 + 28 * i)
            links(i).Name = names(i)
            links(i).Size = New System.Drawing.Size(125, 20)
            links(i).Text = names(i)
        Next
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart28()
        Me.Link_1.Location = New System.Drawing.Point(15, 15)
        Me.Link_1.Name = "Link_1"
        Me.Link_1.Size = New System.Drawing.Size(125, 20)
        Me.Link_1.Text = "Link_1"
        Me.PictureBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.PictureBox3.Location = New System.Drawing.Point(10, 40)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(130, 3)
        Me.Label24.Location = New System.Drawing.Point(15, 310)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(125, 20)
        Me.Label24.Text = "Label24"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart29()
        'Panel2: the timetable grid, over the hidden work sheets in Panelhide
        Me.Panel2.Controls.Add(Me.Edge_use)
        Me.Panel2.Controls.Add(Me.Fp1)
        Me.Panel2.Controls.Add(Me.Panelhide)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(798, 609)
        Me.Panelhide.Controls.AddRange(New System.Windows.Forms.Control() {Me.Spread, Me.Sp1, Me.spnn, Me.sp11, Me.sp2})
        Me.Panelhide.Name = "Panelhide"
        Me.Panelhide.Size = New System.Drawing.Size(400, 270)
        Me.Panelhide.Visible = False
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart30()
        Me.Spread.Location = New System.Drawing.Point(0, 0)
        Me.Spread.Name = "Spread"
        Me.Spread.Size = New System.Drawing.Size(400, 50)
        Me.Sp1.Location = New System.Drawing.Point(0, 55)
        Me.Sp1.Name = "Sp1"
        Me.Sp1.Size = New System.Drawing.Size(400, 50)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart31()
        Me.spnn.Location = New System.Drawing.Point(0, 110)
        Me.spnn.Name = "spnn"
        Me.spnn.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.spnn_Sheet1})
        Me.spnn.Size = New System.Drawing.Size(400, 50)
        Me.spnn_Sheet1.Reset()
        Me.spnn_Sheet1.SheetName = "Sheet1"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart32()
        Me.sp11.Location = New System.Drawing.Point(0, 165)
        Me.sp11.Name = "sp11"
        Me.sp11.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sp11_Sheet1})
        Me.sp11.Size = New System.Drawing.Size(400, 50)
        Me.sp11_Sheet1.Reset()
        Me.sp11_Sheet1.SheetName = "Sheet1"
        Me.sp2.Location = New System.Drawing.Point(0, 220)
        Me.sp2.Name = "sp2"
        Me.sp2.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.sp2_Sheet1})
        Me.sp2.Size = New System.Drawing.Size(400, 50)
        Me.sp2_Sheet1.Reset()
        Me.sp2_Sheet1.SheetName = "Sheet1"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart33()
        'Fp1: the timetable; column 12 holds the class guidance that Form_viewGong writes back
        Me.Fp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Fp1.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Fp1.Name = "Fp1"
        Me.Fp1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.Fp1_Sheet1})
        Me.Fp1.Size = New System.Drawing.Size(798, 609)
        Me.Fp1_Sheet1.Reset()
        Me.Fp1_Sheet1.SheetName = "Sheet1"
        Me.Fp1_Sheet1.ColumnCount = 13
        Me.Fp1_Sheet1.RowCount = 40
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart34()
        Me.Edge_use.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Edge_use.AutoSize = True
        Me.Edge_use.Location = New System.Drawing.Point(700, 585)
        Me.Edge_use.Name = "Edge_use"
        Me.Edge_use.Text = "Edge_use"
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart35()
        'Panel_Lower: status line with the resize grip
        Me.Panel_Lower.Controls.AddRange(New System.Windows.Forms.Control() {Me.Label12, Me.Label11, Me.updatetext, Me.PictureBox2})
        Me.Panel_Lower.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel_Lower.Name = "Panel_Lower"
        Me.Panel_Lower.Size = New System.Drawing.Size(1278, 26)
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(5, 5)
        Me.Label12.Name = "Label12"
        Me.Label12.Text = "Label12"
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(200, 5)
        Me.Label11.Name = "Label11"
        Me.Label11.Text = "Label11"
        Me.updatetext.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.updatetext.AutoSize = True
        Me.updatetext.Location = New System.Drawing.Point(1100, 5)
        Me.updatetext.Name = "updatetext"
        Me.updatetext.Text = "schoolnotes.example"
        Me.PictureBox2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox2.Cursor = System.Windows.Forms.Cursors.SizeNWSE
        Me.PictureBox2.Location = New System.Drawing.Point(1260, 8)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(18, 18)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart36()
        Me.MonthCalendar1.Location = New System.Drawing.Point(160, 160)
        Me.MonthCalendar1.Name = "MonthCalendar1"
        Me.MonthCalendar1.Visible = False
        Me.Timer1.Interval = 1000
        '
        'Form_1Tc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1278, 785)
        Me.Controls.Add(Me.MonthCalendar1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Rpanlel)
        Me.Controls.Add(Me.Panel_Lower)
        Me.Controls.Add(Me.Panel_Ttile)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "Form_1Tc"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "투게더알리미"
        Me.hs.ResumeLayout(False)
        Me.스케줄.ResumeLayout(False)
        For Each p As System.Windows.Forms.Control In New System.Windows.Forms.Control() {Me.Weekday, Me.Panel4, Me.DateMove, Me.Up_information, Me.Panel_Ttile, Me.Panel3, Me.Rpanlel, Me.Panel1, Me.Panelhide, Me.Panel2, Me.Panel_Lower}
            p.ResumeLayout(False)
            p.PerformLayout()
        Next
        For Each c As System.ComponentModel.ISupportInitialize In New Object() {Me.Logo, Me.DateBackground, Me.PictureBox_Title, Me.PictureBox_Max, Me.PictureBox_Close, Me.PictureBox_Min, Me.PictureBox_Icon, Me.PictureBox4, Me.WebE, Me.PictureBox3, Me.Spread, Me.Sp1, Me.spnn, Me.spnn_Sheet1, Me.sp11, Me.sp11_Sheet1, Me.sp2, Me.sp2_Sheet1, Me.Fp1, Me.Fp1_Sheet1, Me.PictureBox2}
            c.EndInit()
        Next
        Me.ResumeLayout(False)
    End Sub

End Class
