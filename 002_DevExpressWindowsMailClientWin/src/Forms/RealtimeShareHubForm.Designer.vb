Namespace Forms
Partial Class RealtimeShareHubForm
    Inherits EduXtraForm

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents infoPanel As Panel
    Friend WithEvents infoLabel As Label
    Friend WithEvents flpCards As FlowLayoutPanel
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label
    Friend WithEvents btnHistory As Button
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnClose As Button

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.infoPanel = New System.Windows.Forms.Panel()
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.flpCards = New System.Windows.Forms.FlowLayoutPanel()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.btnHistory = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.infoPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(940, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = False
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(20, 14)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(600, 34)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "학교/학년 공통 (실시간)"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'infoPanel
        '
        Me.infoPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.infoPanel.Controls.Add(Me.infoLabel)
        Me.infoPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoPanel.Location = New System.Drawing.Point(0, 62)
        Me.infoPanel.Name = "infoPanel"
        Me.infoPanel.Size = New System.Drawing.Size(940, 42)
        Me.infoPanel.TabIndex = 1
        '
        'infoLabel
        '
        Me.infoLabel.AutoSize = False
        Me.infoLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.infoLabel.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.infoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.infoLabel.Location = New System.Drawing.Point(0, 0)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.infoLabel.Size = New System.Drawing.Size(940, 42)
        Me.infoLabel.TabIndex = 0
        Me.infoLabel.Text = "내 신분:     ·  학교자료 담당자: "
        Me.infoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'flpCards
        '
        Me.flpCards.AutoScroll = True
        Me.flpCards.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(241, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.flpCards.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpCards.Location = New System.Drawing.Point(0, 102)
        Me.flpCards.Name = "flpCards"
        Me.flpCards.Padding = New System.Windows.Forms.Padding(12, 8, 12, 8)
        Me.flpCards.Size = New System.Drawing.Size(940, 542)
        Me.flpCards.TabIndex = 2
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnClose)
        Me.footerPanel.Controls.Add(Me.btnRefresh)
        Me.footerPanel.Controls.Add(Me.btnHistory)
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 558)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(940, 56)
        Me.footerPanel.TabIndex = 3
        '
        'footerLabel
        '
        Me.footerLabel.AutoSize = False
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.footerLabel.Location = New System.Drawing.Point(16, 17)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Size = New System.Drawing.Size(360, 22)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "학교 공통은 담당자만 · 적용 시 본인 비번 · 기록 남음"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHistory
        '
        Me.btnHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnHistory.FlatAppearance.BorderSize = 0
        Me.btnHistory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHistory.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnHistory.ForeColor = System.Drawing.Color.White
        Me.btnHistory.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnHistory.Location = New System.Drawing.Point(560, 12)
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.Size = New System.Drawing.Size(140, 32)
        Me.btnHistory.TabIndex = 1
        Me.btnHistory.Text = "공유 이력 보기"
        Me.btnHistory.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHistory.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnRefresh.FlatAppearance.BorderSize = 0
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnRefresh.ForeColor = System.Drawing.Color.White
        Me.btnRefresh.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnRefresh.Location = New System.Drawing.Point(708, 12)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(100, 32)
        Me.btnRefresh.TabIndex = 2
        Me.btnRefresh.Text = "새로고침"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnClose.Location = New System.Drawing.Point(816, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 32)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'RealtimeShareHubForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(1216, 920)
        Me.Controls.Add(Me.flpCards)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.infoPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(760, 520)
        Me.Name = "RealtimeShareHubForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "학교/학년 공통 (실시간)"
        Me.headerPanel.ResumeLayout(False)
        Me.infoPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
