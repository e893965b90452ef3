Namespace Forms
Partial Class ChatForm
    Inherits EduStdForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerSubLabel = New System.Windows.Forms.Label()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.roomPanel = New System.Windows.Forms.Panel()
        Me.roomTitleLabel = New System.Windows.Forms.Label()
        Me.btnRoom1 = New System.Windows.Forms.Button()
        Me.btnRoom4 = New System.Windows.Forms.Button()
        Me.btnRoom5 = New System.Windows.Forms.Button()
        Me.btnRoom6 = New System.Windows.Forms.Button()
        Me.btnRoom7 = New System.Windows.Forms.Button()
        Me.btnRoom8 = New System.Windows.Forms.Button()
        Me.roomSeparator = New System.Windows.Forms.Label()
        Me.btnRoom9 = New System.Windows.Forms.Button()
        Me.btnRoom10 = New System.Windows.Forms.Button()
        Me.btnRoom11 = New System.Windows.Forms.Button()
        Me.workHeader = New System.Windows.Forms.Label()
        Me.gradeHeader = New System.Windows.Forms.Label()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.messagesFlow = New System.Windows.Forms.FlowLayoutPanel()
        Me.titlePanel = New System.Windows.Forms.Panel()
        Me.lblRoomTitle = New System.Windows.Forms.Label()
        Me.lblSecure = New System.Windows.Forms.Label()
        Me.lblSearchIcon = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearchPrev = New System.Windows.Forms.Button()
        Me.btnSearchNext = New System.Windows.Forms.Button()
        Me.lblSearchCount = New System.Windows.Forms.Label()
        Me.inputPanel = New System.Windows.Forms.Panel()
        Me.uploadBar = New System.Windows.Forms.Panel()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.btnSend = New System.Windows.Forms.Button()
        Me.btnAttach = New System.Windows.Forms.Button()
        Me.btnCapture = New System.Windows.Forms.Button()
        Me.btnVoice = New System.Windows.Forms.Button()
        Me.newMsgButton = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.roomPanel.SuspendLayout()
        Me.mainPanel.SuspendLayout()
        Me.titlePanel.SuspendLayout()
        Me.inputPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.lblSecure)
        Me.headerPanel.Controls.Add(Me.headerSubLabel)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1000, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerSubLabel
        '
        Me.headerSubLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.headerSubLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerSubLabel.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.headerSubLabel.ForeColor = System.Drawing.Color.White
        Me.headerSubLabel.Location = New System.Drawing.Point(360, 22)
        Me.headerSubLabel.Name = "headerSubLabel"
        Me.headerSubLabel.Size = New System.Drawing.Size(624, 26)
        Me.headerSubLabel.TabIndex = 1
        Me.headerSubLabel.Text = "○○초 김선생"
        Me.headerSubLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(18, 14)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(180, 28)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "이지에듀 채팅"
        '
        'roomPanel
        '
        Me.roomPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.roomPanel.Controls.Add(Me.roomTitleLabel)
        Me.roomPanel.Controls.Add(Me.btnRoom1)
        Me.roomPanel.Controls.Add(Me.btnRoom4)
        Me.roomPanel.Controls.Add(Me.btnRoom5)
        Me.roomPanel.Controls.Add(Me.btnRoom6)
        Me.roomPanel.Controls.Add(Me.btnRoom7)
        Me.roomPanel.Controls.Add(Me.btnRoom8)
        Me.roomPanel.Controls.Add(Me.roomSeparator)
        Me.roomPanel.Controls.Add(Me.btnRoom9)
        Me.roomPanel.Controls.Add(Me.workHeader)
        Me.roomPanel.Controls.Add(Me.gradeHeader)
        Me.roomPanel.Controls.Add(Me.btnRoom10)
        Me.roomPanel.Controls.Add(Me.btnRoom11)
        Me.roomPanel.AutoScroll = True
        Me.roomPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.roomPanel.Location = New System.Drawing.Point(0, 62)
        Me.roomPanel.Name = "roomPanel"
        Me.roomPanel.Size = New System.Drawing.Size(200, 658)
        Me.roomPanel.TabIndex = 1
        '
        'roomTitleLabel
        '
        Me.roomTitleLabel.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(65, Byte), Integer))
        Me.roomTitleLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.roomTitleLabel.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.roomTitleLabel.ForeColor = System.Drawing.Color.White
        Me.roomTitleLabel.Location = New System.Drawing.Point(0, 0)
        Me.roomTitleLabel.Name = "roomTitleLabel"
        Me.roomTitleLabel.Size = New System.Drawing.Size(200, 40)
        Me.roomTitleLabel.TabIndex = 0
        Me.roomTitleLabel.Text = "채팅방"
        Me.roomTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnRoom9
        '
        Me.btnRoom9.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.btnRoom9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom9.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom9.Location = New System.Drawing.Point(8, 48)
        Me.btnRoom9.Name = "btnRoom9"
        Me.btnRoom9.Size = New System.Drawing.Size(184, 52)
        Me.btnRoom9.TabIndex = 1
        Me.btnRoom9.Tag = "school"
        Me.btnRoom9.Text = "🏫 우리학교"
        Me.btnRoom9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom9.UseVisualStyleBackColor = False
        '
        'roomSeparator
        '
        Me.roomSeparator.BackColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(230, Byte), Integer))
        Me.roomSeparator.Location = New System.Drawing.Point(16, 110)
        Me.roomSeparator.Name = "roomSeparator"
        Me.roomSeparator.Size = New System.Drawing.Size(168, 1)
        Me.roomSeparator.TabIndex = 2
        '
        'workHeader
        '
        Me.workHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.workHeader.Font = New System.Drawing.Font("맑은 고딕", 11.5!, System.Drawing.FontStyle.Bold)
        Me.workHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.workHeader.Location = New System.Drawing.Point(8, 116)
        Me.workHeader.Name = "workHeader"
        Me.workHeader.Size = New System.Drawing.Size(184, 22)
        Me.workHeader.TabIndex = 3
        Me.workHeader.Text = "  업무관련"
        Me.workHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRoom1
        '
        Me.btnRoom1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom1.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom1.Location = New System.Drawing.Point(8, 142)
        Me.btnRoom1.Name = "btnRoom1"
        Me.btnRoom1.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom1.TabIndex = 4
        Me.btnRoom1.Tag = "work"
        Me.btnRoom1.Text = "업무방"
        Me.btnRoom1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom1.UseVisualStyleBackColor = True
        '
        'gradeHeader
        '
        Me.gradeHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(225, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.gradeHeader.Font = New System.Drawing.Font("맑은 고딕", 11.5!, System.Drawing.FontStyle.Bold)
        Me.gradeHeader.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.gradeHeader.Location = New System.Drawing.Point(8, 198)
        Me.gradeHeader.Name = "gradeHeader"
        Me.gradeHeader.Size = New System.Drawing.Size(184, 22)
        Me.gradeHeader.TabIndex = 7
        Me.gradeHeader.Text = "  학년구분"
        Me.gradeHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRoom4
        '
        Me.btnRoom4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom4.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom4.Location = New System.Drawing.Point(8, 226)
        Me.btnRoom4.Name = "btnRoom4"
        Me.btnRoom4.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom4.TabIndex = 8
        Me.btnRoom4.Tag = "g1"
        Me.btnRoom4.Text = "1학년"
        Me.btnRoom4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom4.UseVisualStyleBackColor = True
        '
        'btnRoom5
        '
        Me.btnRoom5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom5.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom5.Location = New System.Drawing.Point(8, 278)
        Me.btnRoom5.Name = "btnRoom5"
        Me.btnRoom5.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom5.TabIndex = 9
        Me.btnRoom5.Tag = "g2"
        Me.btnRoom5.Text = "2학년"
        Me.btnRoom5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom5.UseVisualStyleBackColor = True
        '
        'btnRoom6
        '
        Me.btnRoom6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom6.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom6.Location = New System.Drawing.Point(8, 330)
        Me.btnRoom6.Name = "btnRoom6"
        Me.btnRoom6.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom6.TabIndex = 10
        Me.btnRoom6.Tag = "g3"
        Me.btnRoom6.Text = "3학년"
        Me.btnRoom6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom6.UseVisualStyleBackColor = True
        '
        'btnRoom7
        '
        Me.btnRoom7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom7.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom7.Location = New System.Drawing.Point(8, 382)
        Me.btnRoom7.Name = "btnRoom7"
        Me.btnRoom7.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom7.TabIndex = 11
        Me.btnRoom7.Tag = "g4"
        Me.btnRoom7.Text = "4학년"
        Me.btnRoom7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom7.UseVisualStyleBackColor = True
        '
        'btnRoom8
        '
        Me.btnRoom8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom8.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom8.Location = New System.Drawing.Point(8, 434)
        Me.btnRoom8.Name = "btnRoom8"
        Me.btnRoom8.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom8.TabIndex = 12
        Me.btnRoom8.Tag = "g5"
        Me.btnRoom8.Text = "5학년"
        Me.btnRoom8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom8.UseVisualStyleBackColor = True
        '
        'btnRoom10
        '
        Me.btnRoom10.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom10.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom10.Location = New System.Drawing.Point(8, 486)
        Me.btnRoom10.Name = "btnRoom10"
        Me.btnRoom10.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom10.TabIndex = 13
        Me.btnRoom10.Tag = "g6"
        Me.btnRoom10.Text = "6학년"
        Me.btnRoom10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom10.UseVisualStyleBackColor = True
        '
        'btnRoom11
        '
        Me.btnRoom11.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRoom11.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnRoom11.Location = New System.Drawing.Point(8, 538)
        Me.btnRoom11.Name = "btnRoom11"
        Me.btnRoom11.Size = New System.Drawing.Size(184, 46)
        Me.btnRoom11.TabIndex = 14
        Me.btnRoom11.Tag = "jeondam"
        Me.btnRoom11.Text = "전담"
        Me.btnRoom11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRoom11.UseVisualStyleBackColor = True
        '
        'mainPanel
        '
        Me.mainPanel.Controls.Add(Me.newMsgButton)
        Me.mainPanel.Controls.Add(Me.messagesFlow)
        Me.mainPanel.Controls.Add(Me.titlePanel)
        Me.mainPanel.Controls.Add(Me.inputPanel)
        Me.mainPanel.Controls.Add(Me.uploadBar)
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Location = New System.Drawing.Point(200, 62)
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Size = New System.Drawing.Size(800, 658)
        Me.mainPanel.TabIndex = 2
        '
        'messagesFlow
        '
        Me.messagesFlow.AutoScroll = True
        Me.messagesFlow.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.messagesFlow.Dock = System.Windows.Forms.DockStyle.Fill
        Me.messagesFlow.FlowDirection = System.Windows.Forms.FlowDirection.TopDown
        Me.messagesFlow.Location = New System.Drawing.Point(0, 44)
        Me.messagesFlow.Name = "messagesFlow"
        Me.messagesFlow.Padding = New System.Windows.Forms.Padding(12)
        Me.messagesFlow.Size = New System.Drawing.Size(800, 538)
        Me.messagesFlow.TabIndex = 1
        Me.messagesFlow.WrapContents = False
        '
        'titlePanel
        '
        Me.titlePanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.titlePanel.Controls.Add(Me.lblRoomTitle)
        Me.titlePanel.Controls.Add(Me.lblSearchIcon)
        Me.titlePanel.Controls.Add(Me.txtSearch)
        Me.titlePanel.Controls.Add(Me.btnSearchPrev)
        Me.titlePanel.Controls.Add(Me.btnSearchNext)
        Me.titlePanel.Controls.Add(Me.lblSearchCount)
        Me.titlePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.titlePanel.Location = New System.Drawing.Point(0, 0)
        Me.titlePanel.Name = "titlePanel"
        Me.titlePanel.Size = New System.Drawing.Size(800, 44)
        Me.titlePanel.TabIndex = 0
        '
        'lblRoomTitle
        '
        Me.lblRoomTitle.AutoSize = True
        Me.lblRoomTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblRoomTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(155, Byte), Integer))
        Me.lblRoomTitle.Location = New System.Drawing.Point(16, 8)
        Me.lblRoomTitle.Name = "lblRoomTitle"
        Me.lblRoomTitle.Size = New System.Drawing.Size(80, 24)
        Me.lblRoomTitle.TabIndex = 0
        Me.lblRoomTitle.Text = "채팅방"
        '
        'lblSecure
        '
        Me.lblSecure.AutoSize = True
        Me.lblSecure.BackColor = System.Drawing.Color.Transparent
        Me.lblSecure.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblSecure.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSecure.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(225, Byte), Integer), CType(CType(165, Byte), Integer))
        Me.lblSecure.Location = New System.Drawing.Point(212, 22)
        Me.lblSecure.Name = "lblSecure"
        Me.lblSecure.Text = "🔒 암호화"
        Me.lblSecure.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblSearchIcon
        '
        Me.lblSearchIcon.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearchIcon.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.lblSearchIcon.Location = New System.Drawing.Point(414, 9)
        Me.lblSearchIcon.Name = "lblSearchIcon"
        Me.lblSearchIcon.Size = New System.Drawing.Size(26, 26)
        Me.lblSearchIcon.TabIndex = 0
        Me.lblSearchIcon.Text = "🔍"
        Me.lblSearchIcon.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtSearch
        '
        Me.txtSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtSearch.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.txtSearch.Location = New System.Drawing.Point(442, 8)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(196, 28)
        Me.txtSearch.TabIndex = 1
        '
        'btnSearchPrev
        '
        Me.btnSearchPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearchPrev.BackColor = System.Drawing.Color.White
        Me.btnSearchPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearchPrev.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSearchPrev.FlatAppearance.BorderSize = 1
        Me.btnSearchPrev.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnSearchPrev.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSearchPrev.Location = New System.Drawing.Point(648, 8)
        Me.btnSearchPrev.Name = "btnSearchPrev"
        Me.btnSearchPrev.Size = New System.Drawing.Size(34, 28)
        Me.btnSearchPrev.TabIndex = 2
        Me.btnSearchPrev.TabStop = False
        Me.btnSearchPrev.Text = "▲"
        Me.btnSearchPrev.UseVisualStyleBackColor = False
        '
        'btnSearchNext
        '
        Me.btnSearchNext.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearchNext.BackColor = System.Drawing.Color.White
        Me.btnSearchNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearchNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSearchNext.FlatAppearance.BorderSize = 1
        Me.btnSearchNext.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnSearchNext.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSearchNext.Location = New System.Drawing.Point(686, 8)
        Me.btnSearchNext.Name = "btnSearchNext"
        Me.btnSearchNext.Size = New System.Drawing.Size(34, 28)
        Me.btnSearchNext.TabIndex = 3
        Me.btnSearchNext.TabStop = False
        Me.btnSearchNext.Text = "▼"
        Me.btnSearchNext.UseVisualStyleBackColor = False
        '
        'lblSearchCount
        '
        Me.lblSearchCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSearchCount.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblSearchCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSearchCount.Location = New System.Drawing.Point(346, 11)
        Me.lblSearchCount.Name = "lblSearchCount"
        Me.lblSearchCount.Size = New System.Drawing.Size(64, 22)
        Me.lblSearchCount.TabIndex = 4
        Me.lblSearchCount.Text = "0/0건"
        Me.lblSearchCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'inputPanel
        '
        Me.inputPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.inputPanel.Controls.Add(Me.btnVoice)
        Me.inputPanel.Controls.Add(Me.btnAttach)
        Me.inputPanel.Controls.Add(Me.btnCapture)
        Me.inputPanel.Controls.Add(Me.txtInput)
        Me.inputPanel.Controls.Add(Me.btnSend)
        Me.inputPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.inputPanel.Location = New System.Drawing.Point(0, 582)
        Me.inputPanel.Name = "inputPanel"
        Me.inputPanel.Size = New System.Drawing.Size(800, INPUT_H_SMALL)
        Me.inputPanel.TabIndex = 2
        '
        'txtInput
        '
        Me.txtInput.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtInput.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.txtInput.Location = New System.Drawing.Point(192, 12)
        Me.txtInput.Multiline = True
        Me.txtInput.AcceptsReturn = True
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(468, 52)
        Me.txtInput.TabIndex = 0
        '
        'btnSend
        '
        Me.btnSend.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSend.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSend.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnSend.ForeColor = System.Drawing.Color.White
        Me.btnSend.Location = New System.Drawing.Point(672, 12)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(116, 52)
        Me.btnSend.TabIndex = 1
        Me.btnSend.Text = "전송"
        Me.btnSend.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSend.UseVisualStyleBackColor = False
        '
        'btnAttach
        '
        Me.btnAttach.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnAttach.BackColor = System.Drawing.Color.White
        Me.btnAttach.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAttach.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnAttach.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.btnAttach.Location = New System.Drawing.Point(12, 12)
        Me.btnAttach.Name = "btnAttach"
        Me.btnAttach.Size = New System.Drawing.Size(52, 52)
        Me.btnAttach.TabIndex = 2
        Me.btnAttach.TabStop = False
        Me.btnAttach.Text = "첨부"
        Me.btnAttach.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAttach.UseVisualStyleBackColor = False
        '
        'btnCapture
        '
        Me.btnCapture.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnCapture.BackColor = System.Drawing.Color.White
        Me.btnCapture.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCapture.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnCapture.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.btnCapture.Location = New System.Drawing.Point(72, 12)
        Me.btnCapture.Name = "btnCapture"
        Me.btnCapture.Size = New System.Drawing.Size(52, 52)
        Me.btnCapture.TabIndex = 6
        Me.btnCapture.TabStop = False
        Me.btnCapture.Text = "캡처"
        Me.btnCapture.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCapture.UseVisualStyleBackColor = False
        Me.btnCapture.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnVoice
        '
        Me.btnVoice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnVoice.BackColor = System.Drawing.Color.White
        Me.btnVoice.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVoice.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnVoice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.btnVoice.Location = New System.Drawing.Point(132, 12)
        Me.btnVoice.Name = "btnVoice"
        Me.btnVoice.Size = New System.Drawing.Size(52, 52)
        Me.btnVoice.TabIndex = 7
        Me.btnVoice.TabStop = False
        Me.btnVoice.Text = "음성"
        Me.btnVoice.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnVoice.UseVisualStyleBackColor = False
        Me.btnVoice.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'newMsgButton
        '
        Me.newMsgButton.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.newMsgButton.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.newMsgButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.newMsgButton.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.newMsgButton.ForeColor = System.Drawing.Color.White
        Me.newMsgButton.Location = New System.Drawing.Point(330, 530)
        Me.newMsgButton.Name = "newMsgButton"
        Me.newMsgButton.Size = New System.Drawing.Size(150, 34)
        Me.newMsgButton.TabIndex = 3
        Me.newMsgButton.TabStop = False
        Me.newMsgButton.Text = "새 메시지 ↓"
        Me.newMsgButton.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.newMsgButton.UseVisualStyleBackColor = False
        Me.newMsgButton.Visible = False
        '
        'ChatForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1000, 720)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.roomPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(760, 560)
        Me.Name = "ChatForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EASYEDU 교육과정 2026 - 이지에듀 채팅"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.roomPanel.ResumeLayout(False)
        Me.mainPanel.ResumeLayout(False)
        Me.titlePanel.ResumeLayout(False)
        Me.titlePanel.PerformLayout()
        Me.inputPanel.ResumeLayout(False)
        Me.inputPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerSubLabel As Label
    Friend WithEvents headerLabel As Label
    Friend WithEvents roomPanel As Panel
    Friend WithEvents roomTitleLabel As Label
    Friend WithEvents btnRoom1 As Button
End Class
End Namespace
