Partial Class Form_1Start
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart2()
        Dim EnhancedColumnHeaderRenderer15 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer15 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        Dim EnhancedColumnHeaderRenderer16 As FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedColumnHeaderRenderer()
        Dim EnhancedRowHeaderRenderer16 As FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer = New FarPoint.Win.Spread.CellType.EnhancedRowHeaderRenderer()
        '
        'EnhancedColumnHeaderRenderer15
        '
        EnhancedColumnHeaderRenderer15.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer15.BackColor = System.Drawing.SystemColors.Control
        EnhancedColumnHeaderRenderer15.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedColumnHeaderRenderer15.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedColumnHeaderRenderer15.Name = "EnhancedColumnHeaderRenderer15"
        EnhancedColumnHeaderRenderer15.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer15.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer15.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedColumnHeaderRenderer15.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer15.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer15.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer15.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer15.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer15
        '
        EnhancedRowHeaderRenderer15.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer15.BackColor = System.Drawing.SystemColors.Control
        EnhancedRowHeaderRenderer15.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        EnhancedRowHeaderRenderer15.ForeColor = System.Drawing.SystemColors.ControlText
        EnhancedRowHeaderRenderer15.Name = "EnhancedRowHeaderRenderer15"
        EnhancedRowHeaderRenderer15.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer15.PictureZoomEffect = False
        EnhancedRowHeaderRenderer15.RightToLeft = System.Windows.Forms.RightToLeft.No
        EnhancedRowHeaderRenderer15.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer15.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer15.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer15.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer15.ZoomFactor = 1.0!
        '
        'EnhancedColumnHeaderRenderer16
        '
        EnhancedColumnHeaderRenderer16.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer16.Name = "EnhancedColumnHeaderRenderer16"
        EnhancedColumnHeaderRenderer16.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer16.PictureZoomEffect = False
        EnhancedColumnHeaderRenderer16.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedColumnHeaderRenderer16.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedColumnHeaderRenderer16.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedColumnHeaderRenderer16.TextRotationAngle = 0.0R
        EnhancedColumnHeaderRenderer16.ZoomFactor = 1.0!
        '
        'EnhancedRowHeaderRenderer16
        '
        EnhancedRowHeaderRenderer16.ActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer16.Name = "EnhancedRowHeaderRenderer16"
        EnhancedRowHeaderRenderer16.NormalGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer16.PictureZoomEffect = False
        EnhancedRowHeaderRenderer16.SelectedActiveBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(253, Byte), Integer))
        EnhancedRowHeaderRenderer16.SelectedBackgroundColor = System.Drawing.Color.FromArgb(CType(CType(223, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer))
        EnhancedRowHeaderRenderer16.SelectedGridLineColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(230, Byte), Integer))
        EnhancedRowHeaderRenderer16.TextRotationAngle = 0.0R
        EnhancedRowHeaderRenderer16.ZoomFactor = 1.0!
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'hs
        '
        Me.hs.BackColor = System.Drawing.Color.White
        Me.hs.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.hs.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.hs.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.S10, Me.ToolStripSeparator8, Me.s40, Me.ToolStripSeparator3, Me.S20, Me.ToolStripSeparator1, Me.S30})
        Me.hs.Name = "ContextMenuStrip2"
        Me.hs.Size = New System.Drawing.Size(347, 118)
        '
        'S10
        '
        Me.S10.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.S10.ForeColor = System.Drawing.Color.Black
        Me.S10.Name = "S10"
        Me.S10.Size = New System.Drawing.Size(346, 24)
        Me.S10.Text = "이지에듀사용자 선별 예문 조회"
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        Me.ToolStripSeparator8.Size = New System.Drawing.Size(343, 6)
        Me.ToolStripSeparator8.Visible = False
        '
        's40
        '
        Me.s40.Name = "s40"
        Me.s40.Size = New System.Drawing.Size(346, 24)
        Me.s40.Text = "이지에듀사용자 완성형 예문 조회"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(343, 6)
        '
        'S20
        '
        Me.S20.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.S20.ForeColor = System.Drawing.Color.Black
        Me.S20.Name = "S20"
        Me.S20.Size = New System.Drawing.Size(346, 24)
        Me.S20.Text = "동학년예문 조회"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(343, 6)
        Me.ToolStripSeparator1.Visible = False
        '
        'S30
        '
        Me.S30.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.S30.ForeColor = System.Drawing.Color.Black
        Me.S30.Name = "S30"
        Me.S30.Size = New System.Drawing.Size(346, 24)
        Me.S30.Text = "나의 완성형예문 조회"
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog1"
        '
        '스케줄
        '
        Me.스케줄.BackColor = System.Drawing.Color.White
        Me.스케줄.Font = New System.Drawing.Font("굴림", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.스케줄.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.스케줄.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator2, Me.학부모상담, Me.ToolStripSeparator5, Me.학부모녹색, Me.ToolStripSeparator4})
        Me.스케줄.Name = "ContextMenuStrip2"
        Me.스케줄.Size = New System.Drawing.Size(317, 70)
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(313, 6)
        '
        '학부모상담
        '
        Me.학부모상담.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.학부모상담.ForeColor = System.Drawing.Color.Black
        Me.학부모상담.Name = "학부모상담"
        Me.학부모상담.Size = New System.Drawing.Size(316, 24)
        Me.학부모상담.Text = "학부모 상담 스케줄"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(313, 6)
        '
        '학부모녹색
        '
        Me.학부모녹색.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.학부모녹색.ForeColor = System.Drawing.Color.Black
        Me.학부모녹색.Name = "학부모녹색"
        Me.학부모녹색.Size = New System.Drawing.Size(316, 24)
        Me.학부모녹색.Text = "학부모 녹색(교통봉사) 스케줄"
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        Me.ToolStripSeparator4.Size = New System.Drawing.Size(313, 6)
        '
        'Panel_Ttile
        '
        Me.Panel_Ttile.BackColor = System.Drawing.Color.White
        Me.Panel_Ttile.BackgroundImage = Resource_Messenger.background_sentence
        Me.Panel_Ttile.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Panel_Ttile.Controls.Add(Me.Label6)
        Me.Panel_Ttile.Controls.Add(Me.Button8)
        Me.Panel_Ttile.Controls.Add(Me.cPanel)
        Me.Panel_Ttile.Controls.Add(Me.JPanel)
        Me.Panel_Ttile.Controls.Add(Me.Button2)
        Me.Panel_Ttile.Controls.Add(Me.hPanel)
        Me.Panel_Ttile.Controls.Add(Me.Button6)
        Me.Panel_Ttile.Controls.Add(Me.Panel3)
        Me.Panel_Ttile.Controls.Add(Me.Button5)
        Me.Panel_Ttile.Controls.Add(Me.Button3)
        Me.Panel_Ttile.Controls.Add(Me.Button1)
        Me.Panel_Ttile.Controls.Add(Me.kPanel)
        Me.Panel_Ttile.Controls.Add(Me.my_email)
        Me.Panel_Ttile.Controls.Add(Me.Panel4)
        Me.Panel_Ttile.Controls.Add(Me.MYINFO)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox3)
        Me.Panel_Ttile.Controls.Add(Me.Button18)
        Me.Panel_Ttile.Controls.Add(Me.Button17)
        Me.Panel_Ttile.Controls.Add(Me.Button16)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Title)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Max)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Close)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Min)
        Me.Panel_Ttile.Controls.Add(Me.PictureBox_Icon)
        Me.Panel_Ttile.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel_Ttile.Location = New System.Drawing.Point(0, 0)
        Me.Panel_Ttile.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Panel_Ttile.Name = "Panel_Ttile"
        Me.Panel_Ttile.Size = New System.Drawing.Size(2960, 243)
        Me.Panel_Ttile.TabIndex = 116
        '
        'Label6
        '
        Me.Label6.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label6.Location = New System.Drawing.Point(2703, 106)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 34)
        Me.Label6.TabIndex = 2212
        Me.Label6.Text = "로그아웃"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Button8.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button8.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button8.FlatAppearance.BorderSize = 0
        Me.Button8.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button8.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Button8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Button8.ForeColor = System.Drawing.Color.White
        Me.Button8.Location = New System.Drawing.Point(2414, 152)
        Me.Button8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(237, 82)
        Me.Button8.TabIndex = 2211
        Me.Button8.Text = "관리자 삭제"
        Me.Button8.UseVisualStyleBackColor = False
        Me.Button8.Visible = False
        '
        'cPanel
        '
        Me.cPanel.BackColor = System.Drawing.Color.Transparent
        Me.cPanel.Controls.Add(Me.C5)
        Me.cPanel.Controls.Add(Me.C3)
        Me.cPanel.Controls.Add(Me.C4)
        Me.cPanel.Controls.Add(Me.C2)
        Me.cPanel.Controls.Add(Me.C1)
        Me.cPanel.Location = New System.Drawing.Point(18, 184)
        Me.cPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cPanel.Name = "cPanel"
        Me.cPanel.Size = New System.Drawing.Size(950, 56)
        Me.cPanel.TabIndex = 2202
        '
        'C5
        '
        Me.C5.AutoSize = True
        Me.C5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.C5.ForeColor = System.Drawing.Color.White
        Me.C5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.C5.LinkColor = System.Drawing.Color.White
        Me.C5.Location = New System.Drawing.Point(794, 9)
        Me.C5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.C5.Name = "C5"
        Me.C5.Size = New System.Drawing.Size(106, 28)
        Me.C5.TabIndex = 2181
        Me.C5.TabStop = True
        Me.C5.Text = "자율(안전)"
        Me.C5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C3
        '
        Me.C3.AutoSize = True
        Me.C3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.C3.ForeColor = System.Drawing.Color.White
        Me.C3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.C3.LinkColor = System.Drawing.Color.White
        Me.C3.Location = New System.Drawing.Point(375, 9)
        Me.C3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.C3.Name = "C3"
        Me.C3.Size = New System.Drawing.Size(106, 28)
        Me.C3.TabIndex = 2180
        Me.C3.TabStop = True
        Me.C3.Text = "자율(행사)"
        Me.C3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C4
        '
        Me.C4.AutoSize = True
        Me.C4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.C4.ForeColor = System.Drawing.Color.White
        Me.C4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.C4.LinkColor = System.Drawing.Color.White
        Me.C4.Location = New System.Drawing.Point(566, 9)
        Me.C4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.C4.Name = "C4"
        Me.C4.Size = New System.Drawing.Size(146, 28)
        Me.C4.TabIndex = 2179
        Me.C4.TabStop = True
        Me.C4.Text = "자율(창의주제)"
        Me.C4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C2
        '
        Me.C2.AutoSize = True
        Me.C2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.C2.ForeColor = System.Drawing.Color.White
        Me.C2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.C2.LinkColor = System.Drawing.Color.White
        Me.C2.Location = New System.Drawing.Point(192, 9)
        Me.C2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.C2.Name = "C2"
        Me.C2.Size = New System.Drawing.Size(106, 28)
        Me.C2.TabIndex = 2177
        Me.C2.TabStop = True
        Me.C2.Text = "자율(적응)"
        Me.C2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'C1
        '
        Me.C1.AutoSize = True
        Me.C1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.C1.ForeColor = System.Drawing.Color.White
        Me.C1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.C1.LinkColor = System.Drawing.Color.White
        Me.C1.Location = New System.Drawing.Point(15, 9)
        Me.C1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.C1.Name = "C1"
        Me.C1.Size = New System.Drawing.Size(106, 28)
        Me.C1.TabIndex = 2175
        Me.C1.TabStop = True
        Me.C1.Text = "자율(자치)"
        Me.C1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'JPanel
        '
        Me.JPanel.BackColor = System.Drawing.Color.Transparent
        Me.JPanel.Controls.Add(Me.J14)
        Me.JPanel.Controls.Add(Me.J13)
        Me.JPanel.Controls.Add(Me.J12)
        Me.JPanel.Controls.Add(Me.J11)
        Me.JPanel.Controls.Add(Me.J10)
        Me.JPanel.Controls.Add(Me.J9)
        Me.JPanel.Controls.Add(Me.J8)
        Me.JPanel.Controls.Add(Me.J7)
        Me.JPanel.Controls.Add(Me.J5)
        Me.JPanel.Controls.Add(Me.J3)
        Me.JPanel.Controls.Add(Me.J4)
        Me.JPanel.Controls.Add(Me.J6)
        Me.JPanel.Controls.Add(Me.J2)
        Me.JPanel.Controls.Add(Me.J1)
        Me.JPanel.Location = New System.Drawing.Point(18, 184)
        Me.JPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.JPanel.Name = "JPanel"
        Me.JPanel.Size = New System.Drawing.Size(1671, 56)
        Me.JPanel.TabIndex = 2201
        '
        'J14
        '
        Me.J14.AutoSize = True
        Me.J14.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J14.ForeColor = System.Drawing.Color.White
        Me.J14.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J14.LinkColor = System.Drawing.Color.White
        Me.J14.Location = New System.Drawing.Point(1516, 9)
        Me.J14.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J14.Name = "J14"
        Me.J14.Size = New System.Drawing.Size(132, 28)
        Me.J14.TabIndex = 2190
        Me.J14.TabStop = True
        Me.J14.Text = "학교생활적응"
        Me.J14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J13
        '
        Me.J13.AutoSize = True
        Me.J13.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J13.ForeColor = System.Drawing.Color.White
        Me.J13.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J13.LinkColor = System.Drawing.Color.White
        Me.J13.Location = New System.Drawing.Point(1413, 9)
        Me.J13.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J13.Name = "J13"
        Me.J13.Size = New System.Drawing.Size(92, 28)
        Me.J13.TabIndex = 2189
        Me.J13.TabStop = True
        Me.J13.Text = "갈등관리"
        Me.J13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J12
        '
        Me.J12.AutoSize = True
        Me.J12.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J12.ForeColor = System.Drawing.Color.White
        Me.J12.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J12.LinkColor = System.Drawing.Color.White
        Me.J12.Location = New System.Drawing.Point(1308, 9)
        Me.J12.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J12.Name = "J12"
        Me.J12.Size = New System.Drawing.Size(92, 28)
        Me.J12.TabIndex = 2188
        Me.J12.TabStop = True
        Me.J12.Text = "규칙준수"
        Me.J12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J11
        '
        Me.J11.AutoSize = True
        Me.J11.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J11.ForeColor = System.Drawing.Color.White
        Me.J11.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J11.LinkColor = System.Drawing.Color.White
        Me.J11.Location = New System.Drawing.Point(1208, 9)
        Me.J11.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J11.Name = "J11"
        Me.J11.Size = New System.Drawing.Size(92, 28)
        Me.J11.TabIndex = 2187
        Me.J11.TabStop = True
        Me.J11.Text = "학습태도"
        Me.J11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J10
        '
        Me.J10.AutoSize = True
        Me.J10.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J10.ForeColor = System.Drawing.Color.White
        Me.J10.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J10.LinkColor = System.Drawing.Color.White
        Me.J10.Location = New System.Drawing.Point(1106, 9)
        Me.J10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J10.Name = "J10"
        Me.J10.Size = New System.Drawing.Size(92, 28)
        Me.J10.TabIndex = 2186
        Me.J10.TabStop = True
        Me.J10.Text = "개인성향"
        Me.J10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J9
        '
        Me.J9.AutoSize = True
        Me.J9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J9.ForeColor = System.Drawing.Color.White
        Me.J9.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J9.LinkColor = System.Drawing.Color.White
        Me.J9.Location = New System.Drawing.Point(963, 9)
        Me.J9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J9.Name = "J9"
        Me.J9.Size = New System.Drawing.Size(132, 28)
        Me.J9.TabIndex = 2185
        Me.J9.TabStop = True
        Me.J9.Text = "지속가능발전"
        Me.J9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J8
        '
        Me.J8.AutoSize = True
        Me.J8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J8.ForeColor = System.Drawing.Color.White
        Me.J8.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J8.LinkColor = System.Drawing.Color.White
        Me.J8.Location = New System.Drawing.Point(820, 9)
        Me.J8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J8.Name = "J8"
        Me.J8.Size = New System.Drawing.Size(132, 28)
        Me.J8.TabIndex = 2183
        Me.J8.TabStop = True
        Me.J8.Text = "세계시민의식"
        Me.J8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J7
        '
        Me.J7.AutoSize = True
        Me.J7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J7.ForeColor = System.Drawing.Color.White
        Me.J7.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J7.LinkColor = System.Drawing.Color.White
        Me.J7.Location = New System.Drawing.Point(698, 9)
        Me.J7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J7.Name = "J7"
        Me.J7.Size = New System.Drawing.Size(112, 28)
        Me.J7.TabIndex = 2182
        Me.J7.TabStop = True
        Me.J7.Text = "공동체의식"
        Me.J7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J5
        '
        Me.J5.AutoSize = True
        Me.J5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J5.ForeColor = System.Drawing.Color.White
        Me.J5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J5.LinkColor = System.Drawing.Color.White
        Me.J5.Location = New System.Drawing.Point(471, 9)
        Me.J5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J5.Name = "J5"
        Me.J5.Size = New System.Drawing.Size(92, 28)
        Me.J5.TabIndex = 2181
        Me.J5.TabStop = True
        Me.J5.Text = "정리정돈"
        Me.J5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J3
        '
        Me.J3.AutoSize = True
        Me.J3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J3.ForeColor = System.Drawing.Color.White
        Me.J3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J3.LinkColor = System.Drawing.Color.White
        Me.J3.Location = New System.Drawing.Point(240, 9)
        Me.J3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J3.Name = "J3"
        Me.J3.Size = New System.Drawing.Size(112, 28)
        Me.J3.TabIndex = 2180
        Me.J3.TabStop = True
        Me.J3.Text = "나눔과봉사"
        Me.J3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J4
        '
        Me.J4.AutoSize = True
        Me.J4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J4.ForeColor = System.Drawing.Color.White
        Me.J4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J4.LinkColor = System.Drawing.Color.White
        Me.J4.Location = New System.Drawing.Point(366, 9)
        Me.J4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J4.Name = "J4"
        Me.J4.Size = New System.Drawing.Size(92, 28)
        Me.J4.TabIndex = 2179
        Me.J4.TabStop = True
        Me.J4.Text = "관계지향"
        Me.J4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J6
        '
        Me.J6.AutoSize = True
        Me.J6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J6.ForeColor = System.Drawing.Color.White
        Me.J6.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J6.LinkColor = System.Drawing.Color.White
        Me.J6.Location = New System.Drawing.Point(572, 9)
        Me.J6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J6.Name = "J6"
        Me.J6.Size = New System.Drawing.Size(112, 28)
        Me.J6.TabIndex = 2178
        Me.J6.TabStop = True
        Me.J6.Text = "성실과정직"
        Me.J6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J2
        '
        Me.J2.AutoSize = True
        Me.J2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J2.ForeColor = System.Drawing.Color.White
        Me.J2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J2.LinkColor = System.Drawing.Color.White
        Me.J2.Location = New System.Drawing.Point(138, 9)
        Me.J2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J2.Name = "J2"
        Me.J2.Size = New System.Drawing.Size(92, 28)
        Me.J2.TabIndex = 2177
        Me.J2.TabStop = True
        Me.J2.Text = "예의범절"
        Me.J2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'J1
        '
        Me.J1.AutoSize = True
        Me.J1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.J1.ForeColor = System.Drawing.Color.White
        Me.J1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.J1.LinkColor = System.Drawing.Color.White
        Me.J1.Location = New System.Drawing.Point(15, 9)
        Me.J1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.J1.Name = "J1"
        Me.J1.Size = New System.Drawing.Size(112, 28)
        Me.J1.TabIndex = 2175
        Me.J1.TabStop = True
        Me.J1.Text = "존중과배려"
        Me.J1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.Button2.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button2.FlatAppearance.BorderSize = 0
        Me.Button2.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button2.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.Button2.ForeColor = System.Drawing.Color.White
        Me.Button2.Location = New System.Drawing.Point(2660, 152)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(180, 52)
        Me.Button2.TabIndex = 2208
        Me.Button2.Text = "동학년 예문"
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'hPanel
        '
        Me.hPanel.BackColor = System.Drawing.Color.Transparent
        Me.hPanel.Controls.Add(Me.h10)
        Me.hPanel.Controls.Add(Me.h9)
        Me.hPanel.Controls.Add(Me.h8)
        Me.hPanel.Controls.Add(Me.h7)
        Me.hPanel.Controls.Add(Me.h5)
        Me.hPanel.Controls.Add(Me.h3)
        Me.hPanel.Controls.Add(Me.h4)
        Me.hPanel.Controls.Add(Me.h6)
        Me.hPanel.Controls.Add(Me.h2)
        Me.hPanel.Controls.Add(Me.h1)
        Me.hPanel.Location = New System.Drawing.Point(18, 184)
        Me.hPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.hPanel.Name = "hPanel"
        Me.hPanel.Size = New System.Drawing.Size(1666, 56)
        Me.hPanel.TabIndex = 2200
        '
        'h10
        '
        Me.h10.AutoSize = True
        Me.h10.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h10.ForeColor = System.Drawing.Color.White
        Me.h10.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h10.LinkColor = System.Drawing.Color.White
        Me.h10.Location = New System.Drawing.Point(1269, 9)
        Me.h10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h10.Name = "h10"
        Me.h10.Size = New System.Drawing.Size(201, 28)
        Me.h10.TabIndex = 2186
        Me.h10.TabStop = True
        Me.h10.Text = "학업흥미/자기주도성"
        Me.h10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h9
        '
        Me.h9.AutoSize = True
        Me.h9.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h9.ForeColor = System.Drawing.Color.White
        Me.h9.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h9.LinkColor = System.Drawing.Color.White
        Me.h9.Location = New System.Drawing.Point(1070, 9)
        Me.h9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h9.Name = "h9"
        Me.h9.Size = New System.Drawing.Size(181, 28)
        Me.h9.TabIndex = 2185
        Me.h9.TabStop = True
        Me.h9.Text = "문제해결력/창의성"
        Me.h9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h8
        '
        Me.h8.AutoSize = True
        Me.h8.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h8.ForeColor = System.Drawing.Color.White
        Me.h8.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h8.LinkColor = System.Drawing.Color.White
        Me.h8.Location = New System.Drawing.Point(938, 9)
        Me.h8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h8.Name = "h8"
        Me.h8.Size = New System.Drawing.Size(112, 28)
        Me.h8.TabIndex = 2183
        Me.h8.TabStop = True
        Me.h8.Text = "독서사고력"
        Me.h8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h7
        '
        Me.h7.AutoSize = True
        Me.h7.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h7.ForeColor = System.Drawing.Color.White
        Me.h7.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h7.LinkColor = System.Drawing.Color.White
        Me.h7.Location = New System.Drawing.Point(798, 9)
        Me.h7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h7.Name = "h7"
        Me.h7.Size = New System.Drawing.Size(126, 28)
        Me.h7.TabIndex = 2182
        Me.h7.TabStop = True
        Me.h7.Text = "예체능(미술)"
        Me.h7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h5
        '
        Me.h5.AutoSize = True
        Me.h5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h5.ForeColor = System.Drawing.Color.White
        Me.h5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h5.LinkColor = System.Drawing.Color.White
        Me.h5.Location = New System.Drawing.Point(528, 9)
        Me.h5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h5.Name = "h5"
        Me.h5.Size = New System.Drawing.Size(126, 28)
        Me.h5.TabIndex = 2181
        Me.h5.TabStop = True
        Me.h5.Text = "예체능(체육)"
        Me.h5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h3
        '
        Me.h3.AutoSize = True
        Me.h3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h3.ForeColor = System.Drawing.Color.White
        Me.h3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h3.LinkColor = System.Drawing.Color.White
        Me.h3.Location = New System.Drawing.Point(249, 9)
        Me.h3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h3.Name = "h3"
        Me.h3.Size = New System.Drawing.Size(126, 28)
        Me.h3.TabIndex = 2180
        Me.h3.TabStop = True
        Me.h3.Text = "교과(성취도)"
        Me.h3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h4
        '
        Me.h4.AutoSize = True
        Me.h4.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h4.ForeColor = System.Drawing.Color.White
        Me.h4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h4.LinkColor = System.Drawing.Color.White
        Me.h4.Location = New System.Drawing.Point(388, 9)
        Me.h4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h4.Name = "h4"
        Me.h4.Size = New System.Drawing.Size(126, 28)
        Me.h4.TabIndex = 2179
        Me.h4.TabStop = True
        Me.h4.Text = "교과(잠재력)"
        Me.h4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h6
        '
        Me.h6.AutoSize = True
        Me.h6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h6.ForeColor = System.Drawing.Color.White
        Me.h6.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h6.LinkColor = System.Drawing.Color.White
        Me.h6.Location = New System.Drawing.Point(663, 9)
        Me.h6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h6.Name = "h6"
        Me.h6.Size = New System.Drawing.Size(126, 28)
        Me.h6.TabIndex = 2178
        Me.h6.TabStop = True
        Me.h6.Text = "예체능(음악)"
        Me.h6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h2
        '
        Me.h2.AutoSize = True
        Me.h2.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h2.ForeColor = System.Drawing.Color.White
        Me.h2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h2.LinkColor = System.Drawing.Color.White
        Me.h2.Location = New System.Drawing.Point(128, 9)
        Me.h2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h2.Name = "h2"
        Me.h2.Size = New System.Drawing.Size(106, 28)
        Me.h2.TabIndex = 2177
        Me.h2.TabStop = True
        Me.h2.Text = "교과(수학)"
        Me.h2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'h1
        '
        Me.h1.AutoSize = True
        Me.h1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.h1.ForeColor = System.Drawing.Color.White
        Me.h1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.h1.LinkColor = System.Drawing.Color.White
        Me.h1.Location = New System.Drawing.Point(15, 9)
        Me.h1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.h1.Name = "h1"
        Me.h1.Size = New System.Drawing.Size(106, 28)
        Me.h1.TabIndex = 2175
        Me.h1.TabStop = True
        Me.h1.Text = "교과(국어)"
        Me.h1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Button6.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button6.FlatAppearance.BorderSize = 0
        Me.Button6.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button6.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Button6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button6.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button6.ForeColor = System.Drawing.Color.White
        Me.Button6.Location = New System.Drawing.Point(1366, 56)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(254, 50)
        Me.Button6.TabIndex = 2199
        Me.Button6.Text = "나의 과거 예문"
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.ComboBox1)
        Me.Panel3.Location = New System.Drawing.Point(1088, 56)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(126, 57)
        Me.Panel3.TabIndex = 2193
        '
        'ComboBox1
        '
        Me.ComboBox1.BackColor = System.Drawing.Color.White
        Me.ComboBox1.Enabled = False
        Me.ComboBox1.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.ComboBox1.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.ItemHeight = 32
        Me.ComboBox1.Items.AddRange(New Object() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
        Me.ComboBox1.Location = New System.Drawing.Point(3, 6)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(0)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(114, 40)
        Me.ComboBox1.TabIndex = 3
        Me.ComboBox1.Text = "1학년"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Button5.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button5.FlatAppearance.BorderSize = 0
        Me.Button5.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button5.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Button5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button5.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button5.ForeColor = System.Drawing.Color.Black
        Me.Button5.Location = New System.Drawing.Point(738, 57)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(300, 52)
        Me.Button5.TabIndex = 2198
        Me.Button5.Text = "행동특성 및 종합의견 예문"
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Button3.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button3.FlatAppearance.BorderSize = 0
        Me.Button3.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button3.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button3.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button3.ForeColor = System.Drawing.Color.Black
        Me.Button3.Location = New System.Drawing.Point(378, 57)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(300, 52)
        Me.Button3.TabIndex = 2197
        Me.Button3.Text = "창의적 체험활동 예문"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.Button1.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(139, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(74, Byte), Integer))
        Me.Button1.FlatAppearance.BorderSize = 0
        Me.Button1.FlatAppearance.MouseDownBackColor = System.Drawing.Color.FromArgb(CType(CType(57, Byte), Integer), CType(CType(139, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.Button1.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(137, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(18, 57)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(300, 52)
        Me.Button1.TabIndex = 2165
        Me.Button1.Text = "교과학습 예문"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'kPanel
        '
        Me.kPanel.BackColor = System.Drawing.Color.Transparent
        Me.kPanel.Controls.Add(Me.k10)
        Me.kPanel.Controls.Add(Me.k9)
        Me.kPanel.Controls.Add(Me.LinkLabel10)
        Me.kPanel.Controls.Add(Me.k8)
        Me.kPanel.Controls.Add(Me.k7)
        Me.kPanel.Controls.Add(Me.k6)
        Me.kPanel.Controls.Add(Me.k3)
        Me.kPanel.Controls.Add(Me.k4)
        Me.kPanel.Controls.Add(Me.k5)
        Me.kPanel.Controls.Add(Me.k2)
        Me.kPanel.Controls.Add(Me.k1)
        Me.kPanel.Location = New System.Drawing.Point(18, 128)
        Me.kPanel.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.kPanel.Name = "kPanel"
        Me.kPanel.Size = New System.Drawing.Size(1134, 56)
        Me.kPanel.TabIndex = 2175
        '
        'k10
        '
        Me.k10.AutoSize = True
        Me.k10.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k10.ForeColor = System.Drawing.Color.White
        Me.k10.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k10.LinkColor = System.Drawing.Color.Yellow
        Me.k10.Location = New System.Drawing.Point(1052, 9)
        Me.k10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k10.Name = "k10"
        Me.k10.Size = New System.Drawing.Size(60, 31)
        Me.k10.TabIndex = 2186
        Me.k10.TabStop = True
        Me.k10.Text = "국어"
        Me.k10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k10.Visible = False
        '
        'k9
        '
        Me.k9.AutoSize = True
        Me.k9.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k9.ForeColor = System.Drawing.Color.White
        Me.k9.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k9.LinkColor = System.Drawing.Color.Yellow
        Me.k9.Location = New System.Drawing.Point(936, 9)
        Me.k9.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k9.Name = "k9"
        Me.k9.Size = New System.Drawing.Size(60, 31)
        Me.k9.TabIndex = 2185
        Me.k9.TabStop = True
        Me.k9.Text = "국어"
        Me.k9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k9.Visible = False
        '
        'LinkLabel10
        '
        Me.LinkLabel10.AutoSize = True
        Me.LinkLabel10.LinkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LinkLabel10.Location = New System.Drawing.Point(6000, 12)
        Me.LinkLabel10.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.LinkLabel10.Name = "LinkLabel10"
        Me.LinkLabel10.Size = New System.Drawing.Size(44, 18)
        Me.LinkLabel10.TabIndex = 2184
        Me.LinkLabel10.TabStop = True
        Me.LinkLabel10.Text = "국어"
        '
        'k8
        '
        Me.k8.AutoSize = True
        Me.k8.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k8.ForeColor = System.Drawing.Color.White
        Me.k8.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k8.LinkColor = System.Drawing.Color.Yellow
        Me.k8.Location = New System.Drawing.Point(820, 9)
        Me.k8.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k8.Name = "k8"
        Me.k8.Size = New System.Drawing.Size(60, 31)
        Me.k8.TabIndex = 2183
        Me.k8.TabStop = True
        Me.k8.Text = "국어"
        Me.k8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k8.Visible = False
        '
        'k7
        '
        Me.k7.AutoSize = True
        Me.k7.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k7.ForeColor = System.Drawing.Color.White
        Me.k7.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k7.LinkColor = System.Drawing.Color.Yellow
        Me.k7.Location = New System.Drawing.Point(705, 9)
        Me.k7.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k7.Name = "k7"
        Me.k7.Size = New System.Drawing.Size(60, 31)
        Me.k7.TabIndex = 2182
        Me.k7.TabStop = True
        Me.k7.Text = "국어"
        Me.k7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k7.Visible = False
        '
        'k6
        '
        Me.k6.AutoSize = True
        Me.k6.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k6.ForeColor = System.Drawing.Color.White
        Me.k6.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k6.LinkColor = System.Drawing.Color.Yellow
        Me.k6.Location = New System.Drawing.Point(588, 9)
        Me.k6.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k6.Name = "k6"
        Me.k6.Size = New System.Drawing.Size(60, 31)
        Me.k6.TabIndex = 2181
        Me.k6.TabStop = True
        Me.k6.Text = "국어"
        Me.k6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k6.Visible = False
        '
        'k3
        '
        Me.k3.AutoSize = True
        Me.k3.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k3.ForeColor = System.Drawing.Color.White
        Me.k3.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k3.LinkColor = System.Drawing.Color.Yellow
        Me.k3.Location = New System.Drawing.Point(243, 9)
        Me.k3.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k3.Name = "k3"
        Me.k3.Size = New System.Drawing.Size(60, 31)
        Me.k3.TabIndex = 2180
        Me.k3.TabStop = True
        Me.k3.Text = "국어"
        Me.k3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k3.Visible = False
        '
        'k4
        '
        Me.k4.AutoSize = True
        Me.k4.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k4.ForeColor = System.Drawing.Color.White
        Me.k4.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k4.LinkColor = System.Drawing.Color.Yellow
        Me.k4.Location = New System.Drawing.Point(358, 9)
        Me.k4.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k4.Name = "k4"
        Me.k4.Size = New System.Drawing.Size(60, 31)
        Me.k4.TabIndex = 2179
        Me.k4.TabStop = True
        Me.k4.Text = "국어"
        Me.k4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k4.Visible = False
        '
        'k5
        '
        Me.k5.AutoSize = True
        Me.k5.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k5.ForeColor = System.Drawing.Color.White
        Me.k5.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k5.LinkColor = System.Drawing.Color.Yellow
        Me.k5.Location = New System.Drawing.Point(472, 9)
        Me.k5.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k5.Name = "k5"
        Me.k5.Size = New System.Drawing.Size(60, 31)
        Me.k5.TabIndex = 2178
        Me.k5.TabStop = True
        Me.k5.Text = "국어"
        Me.k5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k5.Visible = False
        '
        'k2
        '
        Me.k2.AutoSize = True
        Me.k2.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k2.ForeColor = System.Drawing.Color.White
        Me.k2.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k2.LinkColor = System.Drawing.Color.Yellow
        Me.k2.Location = New System.Drawing.Point(129, 9)
        Me.k2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k2.Name = "k2"
        Me.k2.Size = New System.Drawing.Size(60, 31)
        Me.k2.TabIndex = 2177
        Me.k2.TabStop = True
        Me.k2.Text = "국어"
        Me.k2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k2.Visible = False
        '
        'k1
        '
        Me.k1.AutoSize = True
        Me.k1.Font = New System.Drawing.Font("맑은 고딕", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.k1.ForeColor = System.Drawing.Color.White
        Me.k1.LinkBehavior = System.Windows.Forms.LinkBehavior.NeverUnderline
        Me.k1.LinkColor = System.Drawing.Color.Yellow
        Me.k1.Location = New System.Drawing.Point(15, 9)
        Me.k1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.k1.Name = "k1"
        Me.k1.Size = New System.Drawing.Size(60, 31)
        Me.k1.TabIndex = 2175
        Me.k1.TabStop = True
        Me.k1.Text = "국어"
        Me.k1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.k1.Visible = False
        '
        'my_email
        '
        Me.my_email.AutoSize = True
        Me.my_email.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(53, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.my_email.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.my_email.ForeColor = System.Drawing.Color.White
        Me.my_email.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.my_email.Location = New System.Drawing.Point(48, 6)
        Me.my_email.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.my_email.Name = "my_email"
        Me.my_email.Size = New System.Drawing.Size(213, 28)
        Me.my_email.TabIndex = 2196
        Me.my_email.Text = "teacher@mail.example"
        Me.my_email.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel4
        '
        Me.Panel4.BackColor = System.Drawing.Color.Transparent
        Me.Panel4.Controls.Add(Me.ComboBox2)
        Me.Panel4.Location = New System.Drawing.Point(1220, 56)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(126, 57)
        Me.Panel4.TabIndex = 2195
        '
        'ComboBox2
        '
        Me.ComboBox2.BackColor = System.Drawing.Color.White
        Me.ComboBox2.FlatStyle = System.Windows.Forms.FlatStyle.System
    End Sub

End Class
