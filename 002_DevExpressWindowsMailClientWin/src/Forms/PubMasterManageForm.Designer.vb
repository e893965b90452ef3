Imports DevExpress.XtraEditors

Namespace Forms
Partial Class PubMasterManageForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer = Nothing

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.cboYear = New System.Windows.Forms.ComboBox()
        Me.pnlTop = New System.Windows.Forms.Panel()
        Me.pnlSubj = New System.Windows.Forms.Panel()
        Me.btnS0 = New System.Windows.Forms.Button()
        Me.btnS1 = New System.Windows.Forms.Button()
        Me.btnS2 = New System.Windows.Forms.Button()
        Me.btnS3 = New System.Windows.Forms.Button()
        Me.btnS4 = New System.Windows.Forms.Button()
        Me.btnS5 = New System.Windows.Forms.Button()
        Me.btnS6 = New System.Windows.Forms.Button()
        Me.btnS7 = New System.Windows.Forms.Button()
        Me.btnS8 = New System.Windows.Forms.Button()
        Me.btnS9 = New System.Windows.Forms.Button()
        Me.btnG3 = New System.Windows.Forms.Button()
        Me.btnG4 = New System.Windows.Forms.Button()
        Me.btnG5 = New System.Windows.Forms.Button()
        Me.btnG6 = New System.Windows.Forms.Button()
        Me.lblCount = New System.Windows.Forms.Label()
        Me.fpGrid = New FarPoint.Win.Spread.FpSpread()
        Me.pnlBottom = New System.Windows.Forms.Panel()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.btnDelRow = New System.Windows.Forms.Button()
        Me.btnUp = New System.Windows.Forms.Button()
        Me.btnDown = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        Me.pnlTop.SuspendLayout()
        Me.pnlSubj.SuspendLayout()
        Me.pnlBottom.SuspendLayout()
        CType(Me.fpGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = LanleNixColors.HeaderBg
        Me.pnlHeader.Controls.Add(Me.cboYear)
        Me.pnlHeader.Controls.Add(Me.lblYear)
        Me.pnlHeader.Controls.Add(Me.lblSubtitle)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(590, 66)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0F, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "검인정 도서 관리"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5F)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(225, 240, 250)
        Me.lblSubtitle.Location = New System.Drawing.Point(24, 41)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = "학년·교과별 검인정 출판사 목록 (이지에듀 본사 전용)"
        Me.lblSubtitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblYear
        '
        Me.lblYear.AutoSize = True
        Me.lblYear.Font = New System.Drawing.Font("맑은 고딕", 11.0F, System.Drawing.FontStyle.Bold)
        Me.lblYear.ForeColor = System.Drawing.Color.White
        Me.lblYear.Location = New System.Drawing.Point(516, 22)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Text = "학년도"
        Me.lblYear.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboYear
        '
        Me.cboYear.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboYear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cboYear.Font = New System.Drawing.Font("맑은 고딕", 11.0F, System.Drawing.FontStyle.Bold)
        Me.cboYear.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.cboYear.Location = New System.Drawing.Point(416, 18)
        Me.cboYear.Name = "cboYear"
        Me.cboYear.Size = New System.Drawing.Size(92, 30)
        '
        'pnlTop
        '
        Me.pnlTop.BackColor = System.Drawing.Color.FromArgb(247, 250, 252)
        Me.pnlTop.Controls.Add(Me.lblCount)
        Me.pnlTop.Controls.Add(Me.btnG6)
        Me.pnlTop.Controls.Add(Me.btnG5)
        Me.pnlTop.Controls.Add(Me.btnG4)
        Me.pnlTop.Controls.Add(Me.btnG3)
        Me.pnlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlTop.Location = New System.Drawing.Point(0, 66)
        Me.pnlTop.Name = "pnlTop"
        Me.pnlTop.Size = New System.Drawing.Size(590, 56)
        Me.pnlTop.TabIndex = 1
        '
        'btnG3
        '
        Me.btnG3.BackColor = System.Drawing.Color.FromArgb(226, 238, 248)
        Me.btnG3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnG3.FlatAppearance.BorderSize = 0
        Me.btnG3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG3.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnG3.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnG3.Location = New System.Drawing.Point(16, 10)
        Me.btnG3.Name = "btnG3"
        Me.btnG3.Size = New System.Drawing.Size(70, 36)
        Me.btnG3.Text = "3학년"
        Me.btnG3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnG3.UseVisualStyleBackColor = False
        '
        'btnG4
        '
        Me.btnG4.BackColor = System.Drawing.Color.FromArgb(226, 238, 248)
        Me.btnG4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnG4.FlatAppearance.BorderSize = 0
        Me.btnG4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG4.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnG4.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnG4.Location = New System.Drawing.Point(92, 10)
        Me.btnG4.Name = "btnG4"
        Me.btnG4.Size = New System.Drawing.Size(70, 36)
        Me.btnG4.Text = "4학년"
        Me.btnG4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnG4.UseVisualStyleBackColor = False
        '
        'btnG5
        '
        Me.btnG5.BackColor = System.Drawing.Color.FromArgb(226, 238, 248)
        Me.btnG5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnG5.FlatAppearance.BorderSize = 0
        Me.btnG5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG5.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnG5.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnG5.Location = New System.Drawing.Point(168, 10)
        Me.btnG5.Name = "btnG5"
        Me.btnG5.Size = New System.Drawing.Size(70, 36)
        Me.btnG5.Text = "5학년"
        Me.btnG5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnG5.UseVisualStyleBackColor = False
        '
        'btnG6
        '
        Me.btnG6.BackColor = System.Drawing.Color.FromArgb(226, 238, 248)
        Me.btnG6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnG6.FlatAppearance.BorderSize = 0
        Me.btnG6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG6.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnG6.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnG6.Location = New System.Drawing.Point(244, 10)
        Me.btnG6.Name = "btnG6"
        Me.btnG6.Size = New System.Drawing.Size(70, 36)
        Me.btnG6.Text = "6학년"
        Me.btnG6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnG6.UseVisualStyleBackColor = False
        '
        'pnlSubj
        '
        Me.pnlSubj.BackColor = System.Drawing.Color.White
        Me.pnlSubj.Controls.Add(Me.btnS0)
        Me.pnlSubj.Controls.Add(Me.btnS1)
        Me.pnlSubj.Controls.Add(Me.btnS2)
        Me.pnlSubj.Controls.Add(Me.btnS3)
        Me.pnlSubj.Controls.Add(Me.btnS4)
        Me.pnlSubj.Controls.Add(Me.btnS5)
        Me.pnlSubj.Controls.Add(Me.btnS6)
        Me.pnlSubj.Controls.Add(Me.btnS7)
        Me.pnlSubj.Controls.Add(Me.btnS8)
        Me.pnlSubj.Controls.Add(Me.btnS9)
        Me.pnlSubj.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlSubj.Location = New System.Drawing.Point(0, 122)
        Me.pnlSubj.Name = "pnlSubj"
        Me.pnlSubj.Size = New System.Drawing.Size(590, 50)
        Me.pnlSubj.TabIndex = 4
        '
        'btnS0
        '
        Me.btnS0.BackColor = System.Drawing.Color.White
        Me.btnS0.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS0.FlatAppearance.BorderSize = 0
        Me.btnS0.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS0.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS0.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS0.Location = New System.Drawing.Point(12, 8)
        Me.btnS0.Name = "btnS0"
        Me.btnS0.Size = New System.Drawing.Size(52, 34)
        Me.btnS0.Text = "교과0"
        Me.btnS0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS0.UseVisualStyleBackColor = False
        '
        'btnS1
        '
        Me.btnS1.BackColor = System.Drawing.Color.White
        Me.btnS1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS1.FlatAppearance.BorderSize = 0
        Me.btnS1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS1.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS1.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS1.Location = New System.Drawing.Point(69, 8)
        Me.btnS1.Name = "btnS1"
        Me.btnS1.Size = New System.Drawing.Size(52, 34)
        Me.btnS1.Text = "교과1"
        Me.btnS1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS1.UseVisualStyleBackColor = False
        '
        'btnS2
        '
        Me.btnS2.BackColor = System.Drawing.Color.White
        Me.btnS2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS2.FlatAppearance.BorderSize = 0
        Me.btnS2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS2.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS2.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS2.Location = New System.Drawing.Point(126, 8)
        Me.btnS2.Name = "btnS2"
        Me.btnS2.Size = New System.Drawing.Size(52, 34)
        Me.btnS2.Text = "교과2"
        Me.btnS2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS2.UseVisualStyleBackColor = False
        '
        'btnS3
        '
        Me.btnS3.BackColor = System.Drawing.Color.White
        Me.btnS3.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS3.FlatAppearance.BorderSize = 0
        Me.btnS3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS3.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS3.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS3.Location = New System.Drawing.Point(183, 8)
        Me.btnS3.Name = "btnS3"
        Me.btnS3.Size = New System.Drawing.Size(52, 34)
        Me.btnS3.Text = "교과3"
        Me.btnS3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS3.UseVisualStyleBackColor = False
        '
        'btnS4
        '
        Me.btnS4.BackColor = System.Drawing.Color.White
        Me.btnS4.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS4.FlatAppearance.BorderSize = 0
        Me.btnS4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS4.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS4.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS4.Location = New System.Drawing.Point(240, 8)
        Me.btnS4.Name = "btnS4"
        Me.btnS4.Size = New System.Drawing.Size(52, 34)
        Me.btnS4.Text = "교과4"
        Me.btnS4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS4.UseVisualStyleBackColor = False
        '
        'btnS5
        '
        Me.btnS5.BackColor = System.Drawing.Color.White
        Me.btnS5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS5.FlatAppearance.BorderSize = 0
        Me.btnS5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS5.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS5.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS5.Location = New System.Drawing.Point(297, 8)
        Me.btnS5.Name = "btnS5"
        Me.btnS5.Size = New System.Drawing.Size(52, 34)
        Me.btnS5.Text = "교과5"
        Me.btnS5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS5.UseVisualStyleBackColor = False
        '
        'btnS6
        '
        Me.btnS6.BackColor = System.Drawing.Color.White
        Me.btnS6.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS6.FlatAppearance.BorderSize = 0
        Me.btnS6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS6.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS6.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS6.Location = New System.Drawing.Point(354, 8)
        Me.btnS6.Name = "btnS6"
        Me.btnS6.Size = New System.Drawing.Size(52, 34)
        Me.btnS6.Text = "교과6"
        Me.btnS6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS6.UseVisualStyleBackColor = False
        '
        'btnS7
        '
        Me.btnS7.BackColor = System.Drawing.Color.White
        Me.btnS7.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS7.FlatAppearance.BorderSize = 0
        Me.btnS7.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS7.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS7.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS7.Location = New System.Drawing.Point(411, 8)
        Me.btnS7.Name = "btnS7"
        Me.btnS7.Size = New System.Drawing.Size(52, 34)
        Me.btnS7.Text = "교과7"
        Me.btnS7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS7.UseVisualStyleBackColor = False
        '
        'btnS8
        '
        Me.btnS8.BackColor = System.Drawing.Color.White
        Me.btnS8.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS8.FlatAppearance.BorderSize = 0
        Me.btnS8.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS8.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS8.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS8.Location = New System.Drawing.Point(468, 8)
        Me.btnS8.Name = "btnS8"
        Me.btnS8.Size = New System.Drawing.Size(52, 34)
        Me.btnS8.Text = "교과8"
        Me.btnS8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS8.UseVisualStyleBackColor = False
        '
        'btnS9
        '
        Me.btnS9.BackColor = System.Drawing.Color.White
        Me.btnS9.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnS9.FlatAppearance.BorderSize = 0
        Me.btnS9.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnS9.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnS9.ForeColor = System.Drawing.Color.FromArgb(44, 62, 80)
        Me.btnS9.Location = New System.Drawing.Point(525, 8)
        Me.btnS9.Name = "btnS9"
        Me.btnS9.Size = New System.Drawing.Size(52, 34)
        Me.btnS9.Text = "교과9"
        Me.btnS9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnS9.UseVisualStyleBackColor = False
        '
        'lblCount
        '
        Me.lblCount.AutoSize = True
        Me.lblCount.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.lblCount.ForeColor = System.Drawing.Color.FromArgb(90, 105, 120)
        Me.lblCount.Location = New System.Drawing.Point(360, 18)
        Me.lblCount.Name = "lblCount"
        Me.lblCount.Text = "0건"
        Me.lblCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'fpGrid
        '
        Me.fpGrid.AccessibleDescription = "fpGrid"
        Me.fpGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpGrid.Location = New System.Drawing.Point(0, 122)
        Me.fpGrid.Name = "fpGrid"
        Me.fpGrid.Size = New System.Drawing.Size(590, 580)
        Me.fpGrid.TabIndex = 2
        '
        'pnlBottom
        '
        Me.pnlBottom.BackColor = System.Drawing.Color.FromArgb(247, 250, 252)
        Me.pnlBottom.Controls.Add(Me.btnSave)
        Me.pnlBottom.Controls.Add(Me.btnDown)
        Me.pnlBottom.Controls.Add(Me.btnUp)
        Me.pnlBottom.Controls.Add(Me.btnDelRow)
        Me.pnlBottom.Controls.Add(Me.btnAddRow)
        Me.pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlBottom.Location = New System.Drawing.Point(0, 702)
        Me.pnlBottom.Name = "pnlBottom"
        Me.pnlBottom.Size = New System.Drawing.Size(590, 58)
        Me.pnlBottom.TabIndex = 3
        '
        'btnAddRow
        '
        Me.btnAddRow.BackColor = System.Drawing.Color.FromArgb(92, 184, 92)
        Me.btnAddRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAddRow.FlatAppearance.BorderSize = 0
        Me.btnAddRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddRow.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnAddRow.ForeColor = System.Drawing.Color.White
        Me.btnAddRow.Location = New System.Drawing.Point(16, 11)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(96, 36)
        Me.btnAddRow.Text = "행 추가"
        Me.btnAddRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAddRow.UseVisualStyleBackColor = False
        '
        'btnDelRow
        '
        Me.btnDelRow.BackColor = System.Drawing.Color.FromArgb(220, 80, 80)
        Me.btnDelRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelRow.FlatAppearance.BorderSize = 0
        Me.btnDelRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelRow.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnDelRow.ForeColor = System.Drawing.Color.White
        Me.btnDelRow.Location = New System.Drawing.Point(120, 11)
        Me.btnDelRow.Name = "btnDelRow"
        Me.btnDelRow.Size = New System.Drawing.Size(96, 36)
        Me.btnDelRow.Text = "행 삭제"
        Me.btnDelRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelRow.UseVisualStyleBackColor = False
        '
        'btnUp
        '
        Me.btnUp.BackColor = System.Drawing.Color.FromArgb(226, 238, 248)
        Me.btnUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnUp.FlatAppearance.BorderSize = 0
        Me.btnUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnUp.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnUp.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnUp.Location = New System.Drawing.Point(232, 11)
        Me.btnUp.Name = "btnUp"
        Me.btnUp.Size = New System.Drawing.Size(84, 36)
        Me.btnUp.Text = "▲ 위로"
        Me.btnUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnUp.UseVisualStyleBackColor = False
        '
        'btnDown
        '
        Me.btnDown.BackColor = System.Drawing.Color.FromArgb(226, 238, 248)
        Me.btnDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDown.FlatAppearance.BorderSize = 0
        Me.btnDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDown.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnDown.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnDown.Location = New System.Drawing.Point(322, 11)
        Me.btnDown.Name = "btnDown"
        Me.btnDown.Size = New System.Drawing.Size(92, 36)
        Me.btnDown.Text = "▼ 아래로"
        Me.btnDown.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDown.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(478, 11)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(96, 36)
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'PubMasterManageForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0F, 96.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(590, 760)
        Me.Controls.Add(Me.fpGrid)
        Me.Controls.Add(Me.pnlSubj)
        Me.Controls.Add(Me.pnlTop)
        Me.Controls.Add(Me.pnlBottom)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0F)
        Me.MinimumSize = New System.Drawing.Size(560, 680)
        Me.Name = "PubMasterManageForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "LANLENIX 검인정 도서 관리"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlTop.ResumeLayout(False)
        Me.pnlTop.PerformLayout()
        Me.pnlSubj.ResumeLayout(False)
        Me.pnlBottom.ResumeLayout(False)
        CType(Me.fpGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents pnlTop As System.Windows.Forms.Panel
    Friend WithEvents cboYear As System.Windows.Forms.ComboBox
    Friend WithEvents pnlSubj As System.Windows.Forms.Panel
    Friend WithEvents btnS0 As System.Windows.Forms.Button
    Friend WithEvents btnS1 As System.Windows.Forms.Button
    Friend WithEvents btnS2 As System.Windows.Forms.Button
    Friend WithEvents btnS3 As System.Windows.Forms.Button
    Friend WithEvents btnS4 As System.Windows.Forms.Button
    Friend WithEvents btnS5 As System.Windows.Forms.Button
    Friend WithEvents btnS6 As System.Windows.Forms.Button
    Friend WithEvents btnS7 As System.Windows.Forms.Button
    Friend WithEvents btnS8 As System.Windows.Forms.Button
    Friend WithEvents btnS9 As System.Windows.Forms.Button
    Friend WithEvents btnG3 As System.Windows.Forms.Button
    Friend WithEvents btnG4 As System.Windows.Forms.Button
    Friend WithEvents btnG5 As System.Windows.Forms.Button
    Friend WithEvents btnG6 As System.Windows.Forms.Button
    Friend WithEvents lblCount As System.Windows.Forms.Label
    Friend WithEvents fpGrid As FarPoint.Win.Spread.FpSpread
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnAddRow As System.Windows.Forms.Button
    Friend WithEvents btnDelRow As System.Windows.Forms.Button
    Friend WithEvents btnUp As System.Windows.Forms.Button
    Friend WithEvents btnDown As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
End Namespace
