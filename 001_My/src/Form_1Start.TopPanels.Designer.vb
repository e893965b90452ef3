Partial Class Form_1Start
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart3()
        Me.ComboBox2.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ComboBox2.FormattingEnabled = True
        Me.ComboBox2.ItemHeight = 32
        Me.ComboBox2.Items.AddRange(New Object() {"1학기", "2학기"})
        Me.ComboBox2.Location = New System.Drawing.Point(3, 6)
        Me.ComboBox2.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(114, 40)
        Me.ComboBox2.TabIndex = 3
        Me.ComboBox2.Text = "1학기"
        '
        'MYINFO
        '
        Me.MYINFO.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.MYINFO.BackColor = System.Drawing.Color.Transparent
        Me.MYINFO.Controls.Add(Me.school)
        Me.MYINFO.Controls.Add(Me.내아이디라벨)
        Me.MYINFO.Location = New System.Drawing.Point(2030, 95)
        Me.MYINFO.Name = "MYINFO"
        Me.MYINFO.Size = New System.Drawing.Size(663, 56)
        Me.MYINFO.TabIndex = 2172
        '
        'school
        '
        Me.school.BackColor = System.Drawing.Color.Transparent
        Me.school.Cursor = System.Windows.Forms.Cursors.Hand
        Me.school.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.school.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.school.Location = New System.Drawing.Point(10, 12)
        Me.school.Name = "school"
        Me.school.Size = New System.Drawing.Size(480, 32)
        Me.school.TabIndex = 2126
        Me.school.Text = "[경기] 투게더초등학교"
        Me.school.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        '내아이디라벨
        '
        Me.내아이디라벨.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.내아이디라벨.Cursor = System.Windows.Forms.Cursors.Hand
        Me.내아이디라벨.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.내아이디라벨.ForeColor = System.Drawing.Color.White
        Me.내아이디라벨.Location = New System.Drawing.Point(500, 8)
        Me.내아이디라벨.Name = "내아이디라벨"
        Me.내아이디라벨.Size = New System.Drawing.Size(150, 40)
        Me.내아이디라벨.TabIndex = 2156
        Me.내아이디라벨.Text = "3-1"
        Me.내아이디라벨.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox3
        '
        Me.PictureBox3.BackColor = System.Drawing.Color.FromArgb(CType(CType(162, Byte), Integer), CType(CType(207, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.PictureBox3.BackgroundImage = Global.My.Resources.Resource_Messenger.Sentenceicon_32
        Me.PictureBox3.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.PictureBox3.Location = New System.Drawing.Point(9, 6)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(27, 27)
        Me.PictureBox3.TabIndex = 125
        Me.PictureBox3.TabStop = False
        '
        'Button18, Button17, Button16: minimize, maximize and close on the title strip
        '
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.Button18, Me.Button17, Me.Button16}
            b.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            b.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
            b.FlatAppearance.BorderSize = 0
            b.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Silver
            b.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            b.Font = New System.Drawing.Font("굴림", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            b.ForeColor = System.Drawing.Color.White
            b.Size = New System.Drawing.Size(51, 35)
            b.UseVisualStyleBackColor = False
        Next
        Me.Button18.Location = New System.Drawing.Point(2789, 2)
        Me.Button18.Name = "Button18"
        Me.Button18.TabIndex = 2171
        Me.Button18.Text = "-"
        Me.Button17.Location = New System.Drawing.Point(2843, 2)
        Me.Button17.Name = "Button17"
        Me.Button17.TabIndex = 2170
        Me.Button17.Text = "□"
        Me.Button16.FlatAppearance.MouseOverBackColor = System.Drawing.Color.Red
        Me.Button16.Location = New System.Drawing.Point(2903, 2)
        Me.Button16.Name = "Button16"
        Me.Button16.TabIndex = 2169
        Me.Button16.Text = "X"
        '
        'PictureBox_Title
        '
        Me.PictureBox_Title.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.PictureBox_Title.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox_Title.Location = New System.Drawing.Point(0, 0)
        Me.PictureBox_Title.Name = "PictureBox_Title"
        Me.PictureBox_Title.Size = New System.Drawing.Size(2960, 40)
        Me.PictureBox_Title.TabIndex = 120
        Me.PictureBox_Title.TabStop = False
        '
        'PictureBox_Max, PictureBox_Close, PictureBox_Min: behind the title buttons
        '
        Me.PictureBox_Max.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Max.Location = New System.Drawing.Point(2848, 2)
        Me.PictureBox_Max.Name = "PictureBox_Max"
        Me.PictureBox_Max.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox_Max.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Max.TabIndex = 122
        Me.PictureBox_Max.TabStop = False
        Me.PictureBox_Close.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Close.Location = New System.Drawing.Point(2908, 2)
        Me.PictureBox_Close.Name = "PictureBox_Close"
        Me.PictureBox_Close.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox_Close.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Close.TabIndex = 121
        Me.PictureBox_Close.TabStop = False
        Me.PictureBox_Min.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.PictureBox_Min.Location = New System.Drawing.Point(2794, 2)
        Me.PictureBox_Min.Name = "PictureBox_Min"
        Me.PictureBox_Min.Size = New System.Drawing.Size(30, 30)
        Me.PictureBox_Min.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Min.TabIndex = 123
        Me.PictureBox_Min.TabStop = False
        '
        'PictureBox_Icon
        '
        Me.PictureBox_Icon.Image = Global.My.Resources.Resource_Messenger.타이틀아이콘
        Me.PictureBox_Icon.Location = New System.Drawing.Point(9, 6)
        Me.PictureBox_Icon.Name = "PictureBox_Icon"
        Me.PictureBox_Icon.Size = New System.Drawing.Size(24, 21)
        Me.PictureBox_Icon.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox_Icon.TabIndex = 118
        Me.PictureBox_Icon.TabStop = False
        '
        'B_11 (the applied year, dark) and B_13, B_14 (past years) in Panel8
        '
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.B_11, Me.B_13, Me.B_14}
            b.Anchor = System.Windows.Forms.AnchorStyles.Top
            b.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
            b.FlatAppearance.BorderSize = 0
            b.FlatAppearance.MouseDownBackColor = System.Drawing.Color.SteelBlue
            b.FlatAppearance.MouseOverBackColor = System.Drawing.Color.LightGray
            b.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            b.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            b.ForeColor = System.Drawing.Color.Black
            b.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
            b.Size = New System.Drawing.Size(130, 36)
            b.UseVisualStyleBackColor = False
        Next
        Me.B_11.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.B_11.ForeColor = System.Drawing.Color.White
        Me.B_11.Location = New System.Drawing.Point(42, 51)
        Me.B_11.Name = "B_11"
        Me.B_11.TabIndex = 2162
        Me.B_11.Text = "2023학년도"
        Me.B_13.Location = New System.Drawing.Point(42, 169)
        Me.B_13.Name = "B_13"
        Me.B_13.TabIndex = 2161
        Me.B_13.Text = "2021학년도"
        Me.B_14.Location = New System.Drawing.Point(42, 228)
        Me.B_14.Name = "B_14"
        Me.B_14.TabIndex = 2118
        Me.B_14.Text = "2020학년도"
        '
        'Panel_OutLine
        '
        Me.Panel_OutLine.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Panel_OutLine.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel_OutLine.Controls.Add(Me.교과발달)
        Me.Panel_OutLine.Controls.Add(Me.Panel8)
        Me.Panel_OutLine.Controls.Add(Me.Panel_Ttile)
        Me.Panel_OutLine.Controls.Add(Me.Panel_Lower)
        Me.Panel_OutLine.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel_OutLine.Location = New System.Drawing.Point(0, 0)
        Me.Panel_OutLine.Name = "Panel_OutLine"
        Me.Panel_OutLine.Size = New System.Drawing.Size(2962, 1460)
        Me.Panel_OutLine.TabIndex = 118
        '
        '교과발달
        '
        Me.교과발달.BackColor = System.Drawing.Color.White
        Me.교과발달.Controls.Add(Me.Panel9)
        Me.교과발달.Controls.Add(Me.Panel7)
        Me.교과발달.Dock = System.Windows.Forms.DockStyle.Fill
        Me.교과발달.Location = New System.Drawing.Point(0, 243)
        Me.교과발달.Name = "교과발달"
        Me.교과발달.Size = New System.Drawing.Size(2960, 1181)
        Me.교과발달.TabIndex = 2173
        '
        'Panel7: my selected sentences (FpMy) with its toolbar
        '
        Me.Panel7.BackColor = System.Drawing.Color.Transparent
        Me.Panel7.Controls.Add(Me.Label7)
        Me.Panel7.Controls.Add(Me.Label2)
        Me.Panel7.Controls.Add(Me.ComboBox3)
        Me.Panel7.Controls.Add(Me.Button14)
        Me.Panel7.Controls.Add(Me.Button4)
        Me.Panel7.Controls.Add(Me.Button7)
        Me.Panel7.Controls.Add(Me.Button22)
        Me.Panel7.Controls.Add(Me.Button21)
        Me.Panel7.Controls.Add(Me.Button20)
        Me.Panel7.Controls.Add(Me.FpMy)
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel7.Location = New System.Drawing.Point(0, 0)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(1344, 1181)
        Me.Panel7.TabIndex = 2207
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(45, 57)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(179, 28)
        Me.Label2.TabIndex = 2208
        Me.Label2.Text = "2023학년도 1학기"
        '
        'ComboBox3
        '
        Me.ComboBox3.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ComboBox3.FormattingEnabled = True
        Me.ComboBox3.Items.AddRange(New Object() {"예문정렬", "예문순", "단원명", "영역순"})
        Me.ComboBox3.Location = New System.Drawing.Point(250, 53)
        Me.ComboBox3.Name = "ComboBox3"
        Me.ComboBox3.Size = New System.Drawing.Size(150, 33)
        Me.ComboBox3.TabIndex = 2209
        Me.ComboBox3.Text = "예문정렬"
        '
        'Button4, Button7: save to the same grade, save my sentences
        '
        For Each b As System.Windows.Forms.Button In New System.Windows.Forms.Button() {Me.Button4, Me.Button7}
            b.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            b.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
            b.FlatAppearance.BorderSize = 0
            b.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
            b.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            b.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            b.ForeColor = System.Drawing.Color.White
            b.Size = New System.Drawing.Size(145, 38)
            b.UseVisualStyleBackColor = False
        Next
        Me.Button4.Location = New System.Drawing.Point(615, 51)
        Me.Button4.Name = "Button4"
        Me.Button4.TabIndex = 2201
        Me.Button4.Text = "동학년 저장"
        Me.Button7.Location = New System.Drawing.Point(769, 51)
        Me.Button7.Name = "Button7"
        Me.Button7.TabIndex = 2202
        Me.Button7.Text = "저장"
        '
        'FpMy
        '
        Me.FpMy.AccessibleDescription = "FpMy, Sheet1, Row 0, Column 0, "
        Me.FpMy.AllowDrop = True
        Me.FpMy.AllowUserToTouchZoom = False
        Me.FpMy.AllowUserZoom = False
        Me.FpMy.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FpMy.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.FpMy.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.FpMy.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.FpMy.Location = New System.Drawing.Point(22, 93)
        Me.FpMy.Name = "FpMy"
        Me.FpMy.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.FpMy_Sheet1})
        Me.FpMy.Size = New System.Drawing.Size(1300, 1072)
        Me.FpMy.TabIndex = 2168
        Me.FpMy.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'FpMy_Sheet1
        '
        Me.FpMy_Sheet1.Reset()
        Me.FpMy_Sheet1.SheetName = "Sheet1"
        Me.FpMy_Sheet1.ColumnCount = 9
        Me.FpMy_Sheet1.RowCount = 50
    End Sub

End Class
