Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TodayClassForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.titleLabel = New System.Windows.Forms.Label()
        Me.lblWho = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.split = New System.Windows.Forms.SplitContainer()
        Me.webPage = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.sitePanel = New System.Windows.Forms.Panel()
        Me.btnBack = New System.Windows.Forms.Button()
        Me.btnFwd = New System.Windows.Forms.Button()
        Me.txtUrl = New System.Windows.Forms.TextBox()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.btnOuter = New System.Windows.Forms.Button()
        Me.btnSplit = New System.Windows.Forms.Button()
        Me.webSite = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        CType(Me.split, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.split.Panel1.SuspendLayout()
        Me.split.Panel2.SuspendLayout()
        Me.split.SuspendLayout()
        CType(Me.webPage, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sitePanel.SuspendLayout()
        CType(Me.webSite, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.headerPanel.Controls.Add(Me.titleLabel)
        Me.headerPanel.Controls.Add(Me.lblWho)
        Me.headerPanel.Controls.Add(Me.btnClose)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1400, 62)
        '
        'titleLabel
        '
        Me.titleLabel.AutoSize = True
        Me.titleLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.titleLabel.ForeColor = System.Drawing.Color.White
        Me.titleLabel.Location = New System.Drawing.Point(20, 14)
        Me.titleLabel.Name = "titleLabel"
        Me.titleLabel.Text = "오늘 수업"
        '
        'lblWho
        '
        Me.lblWho.AutoSize = True
        Me.lblWho.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.lblWho.ForeColor = System.Drawing.Color.FromArgb(220, 232, 248)
        Me.lblWho.Location = New System.Drawing.Point(160, 22)
        Me.lblWho.Name = "lblWho"
        Me.lblWho.Text = ""
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(108, 122, 137)
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1306, 17)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(74, 28)
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'split
        '
        Me.split.Dock = System.Windows.Forms.DockStyle.Fill
        Me.split.Location = New System.Drawing.Point(0, 62)
        Me.split.Name = "split"
        Me.split.Panel1.Controls.Add(Me.webPage)
        Me.split.Panel2.Controls.Add(Me.webSite)
        Me.split.Panel2.Controls.Add(Me.sitePanel)
        Me.split.Size = New System.Drawing.Size(1400, 806)
        Me.split.SplitterDistance = 720
        Me.split.SplitterWidth = 6
        Me.split.BackColor = System.Drawing.Color.FromArgb(222, 228, 236)
        Me.split.Panel1MinSize = 360
        Me.split.Panel2MinSize = 300
        '
        'webPage
        '
        Me.webPage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webPage.Location = New System.Drawing.Point(0, 0)
        Me.webPage.Name = "webPage"
        Me.webPage.Size = New System.Drawing.Size(720, 806)
        Me.webPage.ZoomFactor = 1.0R
        '
        'sitePanel
        '
        Me.sitePanel.BackColor = System.Drawing.Color.FromArgb(243, 246, 250)
        Me.sitePanel.Controls.Add(Me.btnBack)
        Me.sitePanel.Controls.Add(Me.btnFwd)
        Me.sitePanel.Controls.Add(Me.txtUrl)
        Me.sitePanel.Controls.Add(Me.btnGo)
        Me.sitePanel.Controls.Add(Me.btnOuter)
        Me.sitePanel.Controls.Add(Me.btnSplit)
        Me.sitePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.sitePanel.Location = New System.Drawing.Point(0, 0)
        Me.sitePanel.Name = "sitePanel"
        Me.sitePanel.Size = New System.Drawing.Size(674, 38)
        '
        'btnBack
        '
        Me.btnBack.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnBack.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 208, 218)
        Me.btnBack.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnBack.Location = New System.Drawing.Point(8, 6)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(34, 26)
        Me.btnBack.Text = "◀"
        Me.btnBack.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnBack.UseVisualStyleBackColor = True
        '
        'btnFwd
        '
        Me.btnFwd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFwd.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 208, 218)
        Me.btnFwd.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnFwd.Location = New System.Drawing.Point(46, 6)
        Me.btnFwd.Name = "btnFwd"
        Me.btnFwd.Size = New System.Drawing.Size(34, 26)
        Me.btnFwd.Text = "▶"
        Me.btnFwd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFwd.UseVisualStyleBackColor = True
        '
        'txtUrl
        '
        Me.txtUrl.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUrl.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.txtUrl.Location = New System.Drawing.Point(88, 7)
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.Size = New System.Drawing.Size(298, 23)
        '
        'btnGo
        '
        Me.btnGo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGo.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGo.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 208, 218)
        Me.btnGo.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnGo.Location = New System.Drawing.Point(392, 6)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(52, 26)
        Me.btnGo.Text = "이동"
        Me.btnGo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'btnSplit
        '
        Me.btnSplit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSplit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSplit.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 208, 218)
        Me.btnSplit.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnSplit.Location = New System.Drawing.Point(450, 6)
        Me.btnSplit.Name = "btnSplit"
        Me.btnSplit.Size = New System.Drawing.Size(90, 26)
        Me.btnSplit.Text = "두 칸으로"
        Me.btnSplit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSplit.UseVisualStyleBackColor = True
        Me.btnSplit.Visible = False
        '
        'btnOuter
        '
        Me.btnOuter.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOuter.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOuter.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 208, 218)
        Me.btnOuter.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnOuter.Location = New System.Drawing.Point(546, 6)
        Me.btnOuter.Name = "btnOuter"
        Me.btnOuter.Size = New System.Drawing.Size(120, 26)
        Me.btnOuter.Text = "브라우저로 열기"
        Me.btnOuter.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOuter.UseVisualStyleBackColor = True
        '
        'webSite
        '
        Me.webSite.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webSite.Location = New System.Drawing.Point(0, 38)
        Me.webSite.Name = "webSite"
        Me.webSite.Size = New System.Drawing.Size(674, 768)
        Me.webSite.ZoomFactor = 1.0R
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(50, 50, 55)
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 868)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1400, 32)
        '
        'footerLabel
        '
        Me.footerLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(170, 175, 180)
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1400, 32)
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  오늘 수업(투클)"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TodayClassForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1400, 900)
        Me.Controls.Add(Me.split)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(900, 600)
        Me.Name = "TodayClassForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "오늘 수업 - EASYEDU 교육과정 2026"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.split.Panel1.ResumeLayout(False)
        Me.split.Panel2.ResumeLayout(False)
        CType(Me.split, System.ComponentModel.ISupportInitialize).EndInit()
        Me.split.ResumeLayout(False)
        CType(Me.webPage, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sitePanel.ResumeLayout(False)
        Me.sitePanel.PerformLayout()
        CType(Me.webSite, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents titleLabel As System.Windows.Forms.Label
    Friend WithEvents lblWho As System.Windows.Forms.Label
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents split As System.Windows.Forms.SplitContainer
    Friend WithEvents webPage As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents sitePanel As System.Windows.Forms.Panel
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnFwd As System.Windows.Forms.Button
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents btnOuter As System.Windows.Forms.Button
    Friend WithEvents btnSplit As System.Windows.Forms.Button
    Friend WithEvents webSite As Microsoft.Web.WebView2.WinForms.WebView2
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents footerLabel As System.Windows.Forms.Label
End Class
End Namespace
