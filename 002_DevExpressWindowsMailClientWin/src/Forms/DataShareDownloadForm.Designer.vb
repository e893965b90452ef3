Namespace Forms
Partial Class DataShareDownloadForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents filterPanel As Panel
    Friend WithEvents lblSchool As Label
    Friend WithEvents lblRole As Label
    Friend WithEvents bodyPanel As Panel
    Friend WithEvents grpSchool As GroupBox
    Friend WithEvents grpGrade As GroupBox
    Friend WithEvents grpPersonal As GroupBox
    Friend WithEvents grpTogether As GroupBox
    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents btnClose As Button
    Friend WithEvents footerPanel As Panel
    Friend WithEvents lblNotice As Label
    Friend WithEvents lblLastSave As Label

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.filterPanel = New System.Windows.Forms.Panel()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblRole = New System.Windows.Forms.Label()
        Me.bodyPanel = New System.Windows.Forms.Panel()
        Me.grpSchool = New System.Windows.Forms.GroupBox()
        Me.grpGrade = New System.Windows.Forms.GroupBox()
        Me.grpPersonal = New System.Windows.Forms.GroupBox()
        Me.grpTogether = New System.Windows.Forms.GroupBox()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.lblLastSave = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.filterPanel.SuspendLayout()
        Me.bodyPanel.SuspendLayout()
        Me.toolbarPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(952, 42)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(14, 7)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(230, 30)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "자료 받기"
        '
        'filterPanel
        '
        Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.filterPanel.Controls.Add(Me.lblRole)
        Me.filterPanel.Controls.Add(Me.lblSchool)
        Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.filterPanel.Location = New System.Drawing.Point(0, 52)
        Me.filterPanel.Name = "filterPanel"
        Me.filterPanel.Size = New System.Drawing.Size(952, 40)
        Me.filterPanel.TabIndex = 1
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.lblSchool.Location = New System.Drawing.Point(14, 9)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(80, 21)
        Me.lblSchool.TabIndex = 0
        Me.lblSchool.Text = ""
        '
        'lblRole
        '
        Me.lblRole.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblRole.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblRole.Location = New System.Drawing.Point(452, 9)
        Me.lblRole.Name = "lblRole"
        Me.lblRole.Size = New System.Drawing.Size(464, 22)
        Me.lblRole.TabIndex = 1
        Me.lblRole.Text = ""
        Me.lblRole.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bodyPanel
        '
        Me.bodyPanel.AutoScroll = True
        Me.bodyPanel.BackColor = System.Drawing.Color.White
        Me.bodyPanel.Controls.Add(Me.grpSchool)
        Me.bodyPanel.Controls.Add(Me.grpGrade)
        Me.bodyPanel.Controls.Add(Me.grpPersonal)
        Me.bodyPanel.Controls.Add(Me.grpTogether)
        Me.bodyPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.bodyPanel.Location = New System.Drawing.Point(0, 102)
        Me.bodyPanel.Name = "bodyPanel"
        Me.bodyPanel.Padding = New System.Windows.Forms.Padding(0, 4, 0, 8)
        Me.bodyPanel.Size = New System.Drawing.Size(952, 620)
        Me.bodyPanel.TabIndex = 2
        '
        'grpSchool
        '
        Me.grpSchool.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.grpSchool.Location = New System.Drawing.Point(16, 12)
        Me.grpSchool.Name = "grpSchool"
        Me.grpSchool.Size = New System.Drawing.Size(900, 200)
        Me.grpSchool.TabIndex = 0
        Me.grpSchool.TabStop = False
        Me.grpSchool.Text = ""
        '
        'grpGrade
        '
        Me.grpGrade.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(79, Byte), Integer), CType(CType(176, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.grpGrade.Location = New System.Drawing.Point(16, 232)
        Me.grpGrade.Name = "grpGrade"
        Me.grpGrade.Size = New System.Drawing.Size(900, 160)
        Me.grpGrade.TabIndex = 1
        Me.grpGrade.TabStop = False
        Me.grpGrade.Text = ""
        '
        'grpPersonal
        '
        Me.grpPersonal.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpPersonal.ForeColor = System.Drawing.Color.FromArgb(CType(CType(126, Byte), Integer), CType(CType(101, Byte), Integer), CType(CType(178, Byte), Integer))
        Me.grpPersonal.Location = New System.Drawing.Point(16, 412)
        Me.grpPersonal.Name = "grpPersonal"
        Me.grpPersonal.Size = New System.Drawing.Size(900, 130)
        Me.grpPersonal.TabIndex = 2
        Me.grpPersonal.TabStop = False
        Me.grpPersonal.Text = ""
        '
        'grpTogether
        '
        Me.grpTogether.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.grpTogether.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(158, Byte), Integer))
        Me.grpTogether.Location = New System.Drawing.Point(16, 562)
        Me.grpTogether.Name = "grpTogether"
        Me.grpTogether.Size = New System.Drawing.Size(900, 96)
        Me.grpTogether.TabIndex = 3
        Me.grpTogether.TabStop = False
        Me.grpTogether.Text = ""
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 722)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(952, 48)
        Me.toolbarPanel.TabIndex = 3
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(20, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(136, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(846, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(92, 32)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand

        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(62, Byte), Integer), CType(CType(58, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblLastSave)
        Me.footerPanel.Controls.Add(Me.lblNotice)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 770)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(952, 30)
        Me.footerPanel.TabIndex = 4
        '
        'lblNotice
        '
        Me.lblNotice.AutoSize = False
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.lblNotice.Location = New System.Drawing.Point(8, 0)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lblNotice.Size = New System.Drawing.Size(640, 30)
        Me.lblNotice.TabIndex = 0
        Me.lblNotice.Text = ""
        '
        'lblLastSave
        '
        Me.lblLastSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLastSave.AutoSize = False
        Me.lblLastSave.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblLastSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(190, Byte), Integer), CType(CType(215, Byte), Integer), CType(CType(205, Byte), Integer))
        Me.lblLastSave.Location = New System.Drawing.Point(560, 0)
        Me.lblLastSave.Name = "lblLastSave"
        Me.lblLastSave.Padding = New System.Windows.Forms.Padding(0, 6, 8, 0)
        Me.lblLastSave.Size = New System.Drawing.Size(384, 30)
        Me.lblLastSave.TabIndex = 1
        Me.lblLastSave.Text = ""
        Me.lblLastSave.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Form
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New System.Drawing.Size(952, 800)
        Me.Controls.Add(Me.bodyPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.filterPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Name = "DataShareDownloadForm"
        Me.Text = "자료 받기"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.filterPanel.ResumeLayout(False)
        Me.filterPanel.PerformLayout()
        Me.bodyPanel.ResumeLayout(False)
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
