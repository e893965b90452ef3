Namespace Forms
Partial Class WeeklyPlanForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.btnWeb = New System.Windows.Forms.Button()
        Me.btnSiganpyo = New System.Windows.Forms.Button()
        Me.btnPrevWeek = New System.Windows.Forms.Button()
        Me.cmbWeekJump = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnNextWeek = New System.Windows.Forms.Button()
        Me.lblWeekInfo = New System.Windows.Forms.Label()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.infoPanel = New System.Windows.Forms.Panel()
        Me.chkKeepMaterials = New System.Windows.Forms.CheckBox()
        Me.lblDateInfo = New System.Windows.Forms.Label()
        Me.lblWeekDays = New System.Windows.Forms.Label()
        Me.lblBookOfWeek = New System.Windows.Forms.Label()
        Me.txtBookOfWeek = New System.Windows.Forms.TextBox()
        Me.lblDajim = New System.Windows.Forms.Label()
        Me.PledgeTextBox = New System.Windows.Forms.TextBox()
        Me.toolBar = New System.Windows.Forms.Panel()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnPrint = New System.Windows.Forms.Button()
        Me.btnHome = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.PlanSpread = New FarPoint.Win.Spread.FpSpread()
        Me.fpSigan = New FarPoint.Win.Spread.FpSpread()
        Me.headerPanel.SuspendLayout()
        Me.infoPanel.SuspendLayout()
        Me.toolBar.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        CType(Me.PlanSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSigan, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.btnHwp)
        Me.headerPanel.Controls.Add(Me.btnWeb)
        Me.headerPanel.Controls.Add(Me.btnSiganpyo)
        Me.headerPanel.Controls.Add(Me.btnPrevWeek)
        Me.headerPanel.Controls.Add(Me.cmbWeekJump)
        Me.headerPanel.Controls.Add(Me.btnNextWeek)
        Me.headerPanel.Controls.Add(Me.btnRefresh)
        Me.headerPanel.Controls.Add(Me.lblWeekInfo)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1600, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(12, 6)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(180, 50)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "주간학습안내"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSiganpyo
        '
        Me.btnSiganpyo.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnSiganpyo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSiganpyo.FlatAppearance.BorderSize = 0
        Me.btnSiganpyo.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnSiganpyo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSiganpyo.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSiganpyo.ForeColor = System.Drawing.Color.White
        Me.btnSiganpyo.Location = New System.Drawing.Point(1008, 14)
        Me.btnSiganpyo.Name = "btnSiganpyo"
        Me.btnSiganpyo.Size = New System.Drawing.Size(110, 34)
        Me.btnSiganpyo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSiganpyo.TabIndex = 1
        Me.btnSiganpyo.Text = "연간시간표"
        Me.btnSiganpyo.UseVisualStyleBackColor = False
        '
        'btnPrevWeek
        '
        Me.btnPrevWeek.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.btnPrevWeek.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrevWeek.FlatAppearance.BorderSize = 0
        Me.btnPrevWeek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrevWeek.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnPrevWeek.ForeColor = System.Drawing.Color.White
        Me.btnPrevWeek.Location = New System.Drawing.Point(544, 14)
        Me.btnPrevWeek.Name = "btnPrevWeek"
        Me.btnPrevWeek.Size = New System.Drawing.Size(96, 34)
        Me.btnPrevWeek.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrevWeek.TabIndex = 2
        Me.btnPrevWeek.Text = "◀ 이전주"
        Me.btnPrevWeek.UseVisualStyleBackColor = False
        '
        'btnNextWeek
        '
        Me.btnNextWeek.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.btnNextWeek.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNextWeek.FlatAppearance.BorderSize = 0
        Me.btnNextWeek.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextWeek.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnNextWeek.ForeColor = System.Drawing.Color.White
        Me.btnNextWeek.Location = New System.Drawing.Point(900, 14)
        Me.btnNextWeek.Name = "btnNextWeek"
        Me.btnNextWeek.Size = New System.Drawing.Size(96, 34)
        Me.btnNextWeek.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNextWeek.TabIndex = 3
        Me.btnNextWeek.Text = "다음주 ▶"
        Me.btnNextWeek.UseVisualStyleBackColor = False
        '
        'cmbWeekJump
        '
        Me.cmbWeekJump.Location = New System.Drawing.Point(652, 14)
        Me.cmbWeekJump.Name = "cmbWeekJump"
        Me.cmbWeekJump.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.cmbWeekJump.Properties.Appearance.Options.UseFont = True
        Me.cmbWeekJump.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.cmbWeekJump.Properties.Appearance.Options.UseTextOptions = True
        Me.cmbWeekJump.Properties.Appearance.BackColor = System.Drawing.Color.White
        Me.cmbWeekJump.Properties.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.cmbWeekJump.Properties.Appearance.Options.UseBackColor = True
        Me.cmbWeekJump.Properties.Appearance.Options.UseForeColor = True
        Me.cmbWeekJump.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cmbWeekJump.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cmbWeekJump.Properties.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Office2003
        Me.cmbWeekJump.Size = New System.Drawing.Size(236, 34)
        Me.cmbWeekJump.TabIndex = 9
        '
        'lblWeekInfo
        '
        Me.lblWeekInfo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblWeekInfo.AutoSize = True
        Me.lblWeekInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblWeekInfo.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblWeekInfo.ForeColor = System.Drawing.Color.Yellow
        Me.lblWeekInfo.Location = New System.Drawing.Point(1246, 17)
        Me.lblWeekInfo.Name = "lblWeekInfo"
        Me.lblWeekInfo.TabIndex = 4
        Me.lblWeekInfo.Text = ""
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.White
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 7.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.btnHwp.Location = New System.Drawing.Point(1132, 10)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(42, 42)
        Me.btnHwp.TabIndex = 10
        Me.btnHwp.Text = "HWP" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "출력"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        '
        'btnWeb
        '
        Me.btnWeb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWeb.BackColor = System.Drawing.Color.White
        Me.btnWeb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnWeb.FlatAppearance.BorderSize = 0
        Me.btnWeb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWeb.Font = New System.Drawing.Font("맑은 고딕", 7.0!, System.Drawing.FontStyle.Bold)
        Me.btnWeb.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.btnWeb.Location = New System.Drawing.Point(1481, 4)
        Me.btnWeb.Name = "btnWeb"
        Me.btnWeb.Size = New System.Drawing.Size(55, 55)
        Me.btnWeb.TabIndex = 11
        Me.btnWeb.Text = "WEB" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "출력"
        Me.btnWeb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnWeb.UseVisualStyleBackColor = False
        '
        'infoPanel
        '
        Me.infoPanel.BackColor = System.Drawing.Color.White
        Me.infoPanel.Controls.Add(Me.chkKeepMaterials)
        Me.infoPanel.Controls.Add(Me.lblDateInfo)
        Me.infoPanel.Controls.Add(Me.lblWeekDays)
        Me.infoPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoPanel.Location = New System.Drawing.Point(0, 62)
        Me.infoPanel.Name = "infoPanel"
        Me.infoPanel.Size = New System.Drawing.Size(1600, 30)
        Me.infoPanel.TabIndex = 1
        '
        'lblDateInfo
        '
        Me.lblDateInfo.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDateInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblDateInfo.Location = New System.Drawing.Point(72, 6)
        Me.lblDateInfo.Name = "lblDateInfo"
        Me.lblDateInfo.Size = New System.Drawing.Size(460, 20)
        Me.lblDateInfo.TabIndex = 0
        Me.lblDateInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblWeekDays
        '
        Me.lblWeekDays.AutoSize = True
        Me.lblWeekDays.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblWeekDays.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblWeekDays.Location = New System.Drawing.Point(10, 7)
        Me.lblWeekDays.Name = "lblWeekDays"
        Me.lblWeekDays.Text = "(6일)"
        Me.lblWeekDays.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblBookOfWeek
        '
        Me.lblBookOfWeek.AutoSize = True
        Me.lblBookOfWeek.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblBookOfWeek.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(30, Byte), Integer))
        Me.lblBookOfWeek.Location = New System.Drawing.Point(520, 15)
        Me.lblBookOfWeek.Name = "lblBookOfWeek"
        Me.lblBookOfWeek.TabIndex = 2
        Me.lblBookOfWeek.Text = "이번 주 읽을 책 :"
        Me.lblBookOfWeek.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtBookOfWeek
        '
        Me.txtBookOfWeek.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.txtBookOfWeek.Location = New System.Drawing.Point(648, 12)
        Me.txtBookOfWeek.Name = "txtBookOfWeek"
        Me.txtBookOfWeek.Size = New System.Drawing.Size(300, 25)
        Me.txtBookOfWeek.TabIndex = 3
        '
        'lblDajim
        '
        Me.lblDajim.AutoSize = True
        Me.lblDajim.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblDajim.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblDajim.Location = New System.Drawing.Point(970, 15)
        Me.lblDajim.Name = "lblDajim"
        Me.lblDajim.TabIndex = 4
        Me.lblDajim.Text = "이번주 나의 다짐 :"
        Me.lblDajim.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PledgeTextBox
        '
        Me.PledgeTextBox.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.PledgeTextBox.Location = New System.Drawing.Point(1105, 12)
        Me.PledgeTextBox.Name = "txtDajim"
        Me.PledgeTextBox.Size = New System.Drawing.Size(305, 25)
        Me.PledgeTextBox.TabIndex = 5
        '
        'chkKeepMaterials
        '
        Me.chkKeepMaterials.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkKeepMaterials.AutoSize = True
        Me.chkKeepMaterials.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chkKeepMaterials.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.chkKeepMaterials.Location = New System.Drawing.Point(1420, 7)
        Me.chkKeepMaterials.Name = "chkKeepMaterials"
        Me.chkKeepMaterials.Size = New System.Drawing.Size(130, 22)
        Me.chkKeepMaterials.TabIndex = 1
        Me.chkKeepMaterials.Text = "준비물 내용유지"
        Me.chkKeepMaterials.Checked = True
        '
        'toolBar
        '
        Me.toolBar.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolBar.Controls.Add(Me.btnPrint)
        Me.toolBar.Controls.Add(Me.btnHome)
        Me.toolBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolBar.Location = New System.Drawing.Point(0, 720)
        Me.toolBar.Name = "toolBar"
        Me.toolBar.Size = New System.Drawing.Size(1600, 44)
        Me.toolBar.TabIndex = 5
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.FlatAppearance.BorderSize = 0
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRefresh.ForeColor = System.Drawing.Color.White
        Me.btnRefresh.Location = New System.Drawing.Point(440, 14)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(92, 34)
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.TabIndex = 0
        Me.btnRefresh.Text = "새로고침"
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnPrint
        '
        Me.btnPrint.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrint.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.btnPrint.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrint.FlatAppearance.BorderSize = 0
        Me.btnPrint.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrint.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnPrint.ForeColor = System.Drawing.Color.White
        Me.btnPrint.Location = New System.Drawing.Point(1424, 7)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(80, 30)
        Me.btnPrint.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrint.TabIndex = 1
        Me.btnPrint.Text = "인쇄"
        Me.btnPrint.UseVisualStyleBackColor = False
        '
        'btnHome
        '
        Me.btnHome.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHome.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(195, Byte), Integer))
        Me.btnHome.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHome.FlatAppearance.BorderSize = 0
        Me.btnHome.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHome.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnHome.ForeColor = System.Drawing.Color.White
        Me.btnHome.Location = New System.Drawing.Point(1514, 7)
        Me.btnHome.Name = "btnHome"
        Me.btnHome.Size = New System.Drawing.Size(80, 30)
        Me.btnHome.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHome.TabIndex = 2
        Me.btnHome.Text = "닫기"
        Me.btnHome.UseVisualStyleBackColor = False
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 764)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1600, 30)
        Me.footerPanel.TabIndex = 2
        '
        'footerLabel
        '
        Me.footerLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Size = New System.Drawing.Size(1600, 30)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  주간학습안내"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PlanSpread
        '
        Me.PlanSpread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PlanSpread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.PlanSpread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.PlanSpread.Location = New System.Drawing.Point(0, 112)
        Me.PlanSpread.Name = "fp1"
        Me.PlanSpread.Size = New System.Drawing.Size(1600, 608)
        Me.PlanSpread.TabIndex = 3
        '
        'fpSigan
        '
        Me.fpSigan.Location = New System.Drawing.Point(0, 0)
        Me.fpSigan.Name = "fpSigan"
        Me.fpSigan.Size = New System.Drawing.Size(100, 100)
        Me.fpSigan.TabIndex = 4
        Me.fpSigan.Visible = False
        '
        'WeeklyPlanForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1600, 800)
        Me.Controls.Add(Me.PlanSpread)
        Me.Controls.Add(Me.infoPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.toolBar)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.fpSigan)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "WeeklyPlanForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "주간학습안내"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.headerPanel.ResumeLayout(False)
        Me.infoPanel.ResumeLayout(False)
        Me.infoPanel.PerformLayout()
        Me.toolBar.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        CType(Me.PlanSpread, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSigan, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmbWeekJump.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents btnHwp As System.Windows.Forms.Button
    Friend WithEvents btnWeb As System.Windows.Forms.Button
    Friend WithEvents btnSiganpyo As System.Windows.Forms.Button
    Friend WithEvents btnPrevWeek As System.Windows.Forms.Button
    Friend WithEvents cmbWeekJump As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnNextWeek As System.Windows.Forms.Button
    Friend WithEvents lblWeekInfo As System.Windows.Forms.Label
    Friend WithEvents infoPanel As System.Windows.Forms.Panel
    Friend WithEvents lblDateInfo As System.Windows.Forms.Label
    Friend WithEvents lblWeekDays As System.Windows.Forms.Label
    Friend WithEvents lblBookOfWeek As System.Windows.Forms.Label
    Friend WithEvents txtBookOfWeek As System.Windows.Forms.TextBox
    Friend WithEvents lblDajim As System.Windows.Forms.Label

End Class
End Namespace
