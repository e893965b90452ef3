Namespace Forms
Partial Class LastYearDownForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents lblGrp1 As System.Windows.Forms.Label
    Friend WithEvents chk학교행사 As System.Windows.Forms.CheckBox
    Friend WithEvents chk학교시수 As System.Windows.Forms.CheckBox
    Friend WithEvents lblGrp2 As System.Windows.Forms.Label
    Friend WithEvents chk학년행사 As System.Windows.Forms.CheckBox
    Friend WithEvents chk학년시수 As System.Windows.Forms.CheckBox
    Friend WithEvents lblGrp3 As System.Windows.Forms.Label
    Friend WithEvents chk진도1 As System.Windows.Forms.CheckBox
    Friend WithEvents chk진도2 As System.Windows.Forms.CheckBox
    Friend WithEvents lblGrp4 As System.Windows.Forms.Label
    Friend WithEvents chk기본연간 As System.Windows.Forms.CheckBox
    Friend WithEvents btnRun As System.Windows.Forms.Button
    Friend WithEvents progressBar As System.Windows.Forms.ProgressBar
    Friend WithEvents lblProgress As System.Windows.Forms.Label
    Friend WithEvents txtLog As System.Windows.Forms.TextBox
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.lblGrp1 = New System.Windows.Forms.Label()
        Me.chk학교행사 = New System.Windows.Forms.CheckBox()
        Me.chk학교시수 = New System.Windows.Forms.CheckBox()
        Me.lblGrp2 = New System.Windows.Forms.Label()
        Me.chk학년행사 = New System.Windows.Forms.CheckBox()
        Me.chk학년시수 = New System.Windows.Forms.CheckBox()
        Me.lblGrp3 = New System.Windows.Forms.Label()
        Me.chk진도1 = New System.Windows.Forms.CheckBox()
        Me.chk진도2 = New System.Windows.Forms.CheckBox()
        Me.lblGrp4 = New System.Windows.Forms.Label()
        Me.chk기본연간 = New System.Windows.Forms.CheckBox()
        Me.btnRun = New System.Windows.Forms.Button()
        Me.progressBar = New System.Windows.Forms.ProgressBar()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.txtLog = New System.Windows.Forms.TextBox()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(760, 52)
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 13.0F, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Location = New System.Drawing.Point(20, 13)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Text = "작년도 자료다운"
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.FromArgb(227, 242, 249)
        Me.lblInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblInfo.Font = New System.Drawing.Font("맑은 고딕", 9.0F)
        Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(30, 90, 120)
        Me.lblInfo.Location = New System.Drawing.Point(20, 64)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Padding = New System.Windows.Forms.Padding(10, 0, 8, 0)
        Me.lblInfo.Size = New System.Drawing.Size(720, 30)
        Me.lblInfo.Text = "구버전 이지에듀에서 우리 학교가 올려둔 자료를 받아 이 프로그램에 저장합니다."
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblGrp1
        '
        Me.lblGrp1.AutoSize = True
        Me.lblGrp1.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.lblGrp1.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.lblGrp1.Location = New System.Drawing.Point(24, 110)
        Me.lblGrp1.Name = "lblGrp1"
        Me.lblGrp1.Text = "학교자료"
        '
        'chk학교행사
        '
        Me.chk학교행사.AutoSize = True
        Me.chk학교행사.Checked = True
        Me.chk학교행사.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.chk학교행사.Location = New System.Drawing.Point(150, 108)
        Me.chk학교행사.Name = "chk학교행사"
        Me.chk학교행사.Text = "학교행사"
        '
        'chk학교시수
        '
        Me.chk학교시수.AutoSize = True
        Me.chk학교시수.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.chk학교시수.Location = New System.Drawing.Point(300, 108)
        Me.chk학교시수.Name = "chk학교시수"
        Me.chk학교시수.Text = "시간배당 (전학년)"
        '
        'lblGrp2
        '
        Me.lblGrp2.AutoSize = True
        Me.lblGrp2.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.lblGrp2.ForeColor = System.Drawing.Color.FromArgb(79, 146, 60)
        Me.lblGrp2.Location = New System.Drawing.Point(24, 146)
        Me.lblGrp2.Name = "lblGrp2"
        Me.lblGrp2.Text = "학년자료"
        '
        'chk학년행사
        '
        Me.chk학년행사.AutoSize = True
        Me.chk학년행사.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.chk학년행사.Location = New System.Drawing.Point(150, 144)
        Me.chk학년행사.Name = "chk학년행사"
        Me.chk학년행사.Text = "학년행사"
        '
        'chk학년시수
        '
        Me.chk학년시수.AutoSize = True
        Me.chk학년시수.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.chk학년시수.Location = New System.Drawing.Point(300, 144)
        Me.chk학년시수.Name = "chk학년시수"
        Me.chk학년시수.Text = "시간배당 (우리 학년)"
        '
        'lblGrp3
        '
        Me.lblGrp3.AutoSize = True
        Me.lblGrp3.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.lblGrp3.ForeColor = System.Drawing.Color.FromArgb(192, 86, 63)
        Me.lblGrp3.Location = New System.Drawing.Point(24, 182)
        Me.lblGrp3.Name = "lblGrp3"
        Me.lblGrp3.Text = "진도내용"
        '
        'chk진도1
        '
        Me.chk진도1.AutoSize = True
        Me.chk진도1.Checked = True
        Me.chk진도1.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.chk진도1.Location = New System.Drawing.Point(150, 180)
        Me.chk진도1.Name = "chk진도1"
        Me.chk진도1.Text = "1학기 (과목별 + 고정시간)"
        '
        'chk진도2
        '
        Me.chk진도2.AutoSize = True
        Me.chk진도2.Checked = True
        Me.chk진도2.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.chk진도2.Location = New System.Drawing.Point(400, 180)
        Me.chk진도2.Name = "chk진도2"
        Me.chk진도2.Text = "2학기 (과목별 + 고정시간)"
        '
        'lblGrp4
        '
        Me.lblGrp4.AutoSize = True
        Me.lblGrp4.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
        Me.lblGrp4.ForeColor = System.Drawing.Color.FromArgb(126, 101, 178)
        Me.lblGrp4.Location = New System.Drawing.Point(24, 218)
        Me.lblGrp4.Name = "lblGrp4"
        Me.lblGrp4.Text = "시간표"
        '
        'chk기본연간
        '
        Me.chk기본연간.AutoSize = True
        Me.chk기본연간.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.chk기본연간.Location = New System.Drawing.Point(150, 216)
        Me.chk기본연간.Name = "chk기본연간"
        Me.chk기본연간.Text = "기본시간표 + 연간시간표 (1·2학기)"
        '
        'btnRun
        '
        Me.btnRun.BackColor = System.Drawing.Color.FromArgb(20, 150, 136)
        Me.btnRun.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRun.FlatAppearance.BorderSize = 0
        Me.btnRun.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRun.Font = New System.Drawing.Font("맑은 고딕", 10.5F, System.Drawing.FontStyle.Bold)
        Me.btnRun.ForeColor = System.Drawing.Color.White
        Me.btnRun.Location = New System.Drawing.Point(606, 148)
        Me.btnRun.Name = "btnRun"
        Me.btnRun.Size = New System.Drawing.Size(134, 68)
        Me.btnRun.Text = "▼ 받기 시작"
        Me.btnRun.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRun.UseVisualStyleBackColor = False
        '
        'progressBar
        '
        Me.progressBar.Location = New System.Drawing.Point(20, 254)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(720, 18)
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Font = New System.Drawing.Font("맑은 고딕", 9.0F)
        Me.lblProgress.ForeColor = System.Drawing.Color.FromArgb(90, 98, 108)
        Me.lblProgress.Location = New System.Drawing.Point(22, 278)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Text = "받을 항목을 선택하고 [받기 시작]을 누르세요."
        '
        'txtLog
        '
        Me.txtLog.BackColor = System.Drawing.Color.FromArgb(250, 251, 253)
        Me.txtLog.Font = New System.Drawing.Font("맑은 고딕", 9.0F)
        Me.txtLog.Location = New System.Drawing.Point(20, 302)
        Me.txtLog.Multiline = True
        Me.txtLog.Name = "txtLog"
        Me.txtLog.ReadOnly = True
        Me.txtLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtLog.Size = New System.Drawing.Size(720, 220)
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(243, 247, 252)
        Me.footerPanel.Controls.Add(Me.btnClose)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(760, 52)
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.5F, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(650, 9)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 34)
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'LastYearDownForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0F, 15.0F)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(760, 592)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblGrp1)
        Me.Controls.Add(Me.chk학교행사)
        Me.Controls.Add(Me.chk학교시수)
        Me.Controls.Add(Me.lblGrp2)
        Me.Controls.Add(Me.chk학년행사)
        Me.Controls.Add(Me.chk학년시수)
        Me.Controls.Add(Me.lblGrp3)
        Me.Controls.Add(Me.chk진도1)
        Me.Controls.Add(Me.chk진도2)
        Me.Controls.Add(Me.lblGrp4)
        Me.Controls.Add(Me.chk기본연간)
        Me.Controls.Add(Me.btnRun)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.txtLog)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0F)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LastYearDownForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "작년도 자료다운"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
