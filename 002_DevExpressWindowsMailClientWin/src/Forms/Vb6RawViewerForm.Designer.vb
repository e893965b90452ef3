Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Vb6RawViewerForm
    Inherits EduXtraForm

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents cboFile As ComboBox
    Friend WithEvents btnOpen As Button
    Friend WithEvents lblInfo As Label
    Friend WithEvents fpView As FarPoint.Win.Spread.FpSpread
    Friend WithEvents btnPrevSample As Button
    Friend WithEvents btnNextSample As Button

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.cboFile = New System.Windows.Forms.ComboBox()
        Me.btnOpen = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.fpView = New FarPoint.Win.Spread.FpSpread()
        Me.btnPrevSample = New System.Windows.Forms.Button()
        Me.btnNextSample = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        CType(Me.fpView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Controls.Add(Me.cboFile)
        Me.pnlHeader.Controls.Add(Me.btnOpen)
        Me.pnlHeader.Controls.Add(Me.lblInfo)
        Me.pnlHeader.Controls.Add(Me.btnPrevSample)
        Me.pnlHeader.Controls.Add(Me.btnNextSample)
        '
        'btnPrevSample
        '
        Me.btnPrevSample.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrevSample.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnPrevSample.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnPrevSample.FlatAppearance.BorderSize = 0
        Me.btnPrevSample.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrevSample.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnPrevSample.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.btnPrevSample.Location = New System.Drawing.Point(1130, 12)
        Me.btnPrevSample.Name = "btnPrevSample"
        Me.btnPrevSample.Size = New System.Drawing.Size(96, 32)
        Me.btnPrevSample.Text = "◀ 이전"
        Me.btnPrevSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrevSample.UseVisualStyleBackColor = False
        Me.btnPrevSample.Visible = False
        '
        'btnNextSample
        '
        Me.btnNextSample.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnNextSample.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.btnNextSample.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnNextSample.FlatAppearance.BorderSize = 0
        Me.btnNextSample.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNextSample.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnNextSample.ForeColor = System.Drawing.Color.FromArgb(CType(CType(31, Byte), Integer), CType(CType(94, Byte), Integer), CType(CType(146, Byte), Integer))
        Me.btnNextSample.Location = New System.Drawing.Point(1232, 12)
        Me.btnNextSample.Name = "btnNextSample"
        Me.btnNextSample.Size = New System.Drawing.Size(96, 32)
        Me.btnNextSample.Text = "다음 ▶"
        Me.btnNextSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNextSample.UseVisualStyleBackColor = False
        Me.btnNextSample.Visible = False
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1400, 56)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(18, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(230, 56)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "VB6 원본 보기"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboFile
        '
        Me.cboFile.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFile.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cboFile.Location = New System.Drawing.Point(250, 14)
        Me.cboFile.Name = "cboFile"
        Me.cboFile.Size = New System.Drawing.Size(520, 28)
        Me.cboFile.TabIndex = 1
        '
        'btnOpen
        '
        Me.btnOpen.BackColor = System.Drawing.Color.White
        Me.btnOpen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOpen.FlatAppearance.BorderSize = 0
        Me.btnOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOpen.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.btnOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
        Me.btnOpen.Location = New System.Drawing.Point(786, 13)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(110, 30)
        Me.btnOpen.TabIndex = 2
        Me.btnOpen.Text = "파일 열기"
        Me.btnOpen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOpen.UseVisualStyleBackColor = False
        '
        'lblInfo
        '
        Me.lblInfo.BackColor = System.Drawing.Color.Transparent
        Me.lblInfo.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblInfo.Location = New System.Drawing.Point(910, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(480, 56)
        Me.lblInfo.TabIndex = 3
        Me.lblInfo.Text = ""
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fpView
        '
        Me.fpView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpView.Location = New System.Drawing.Point(0, 56)
        Me.fpView.Name = "fpView"
        Me.fpView.Size = New System.Drawing.Size(1400, 744)
        Me.fpView.TabIndex = 1
        '
        'Vb6RawViewerForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1400, 800)
        Me.Controls.Add(Me.fpView)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "Vb6RawViewerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "VB6 원본 보기 — 액면 그대로"
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.fpView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
