Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HaksaOutputForm
    Inherits EduXtraForm

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents btnHwpOpen As System.Windows.Forms.Button
    Friend WithEvents btnDocx As System.Windows.Forms.Button
    Friend WithEvents btnSusilsu As System.Windows.Forms.Button
    Friend WithEvents btnWebLink As System.Windows.Forms.Button
    Friend WithEvents webView As Microsoft.Web.WebView2.WinForms.WebView2

    Private components As System.ComponentModel.IContainer

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnHwpOpen = New System.Windows.Forms.Button()
        Me.btnDocx = New System.Windows.Forms.Button()
        Me.btnSusilsu = New System.Windows.Forms.Button()
        Me.btnWebLink = New System.Windows.Forms.Button()
        Me.webView = New Microsoft.Web.WebView2.WinForms.WebView2()
        Me.pnlHeader.SuspendLayout()
        CType(Me.webView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.btnSusilsu)
        Me.pnlHeader.Controls.Add(Me.btnWebLink)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Controls.Add(Me.btnHwpOpen)
        Me.pnlHeader.Controls.Add(Me.btnDocx)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1384, 54)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = False
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(18, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(760, 54)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "학사일정 출력 — 보이는 양식 그대로 변환됩니다"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnHwpOpen
        '
        Me.btnHwpOpen.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwpOpen.BackColor = System.Drawing.Color.White
        Me.btnHwpOpen.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwpOpen.FlatAppearance.BorderSize = 0
        Me.btnHwpOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwpOpen.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwpOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
        '
        'btnSusilsu
        '
        Me.btnSusilsu.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnSusilsu.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSusilsu.FlatAppearance.BorderSize = 0
        Me.btnSusilsu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSusilsu.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSusilsu.ForeColor = System.Drawing.Color.White
        Me.btnSusilsu.Location = New System.Drawing.Point(18, 10)
        Me.btnSusilsu.Name = "btnSusilsu"
        Me.btnSusilsu.Size = New System.Drawing.Size(158, 34)
        Me.btnSusilsu.TabIndex = 3
        Me.btnSusilsu.Text = "수업일수 주별"
        Me.btnSusilsu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSusilsu.UseVisualStyleBackColor = False
        Me.btnSusilsu.Visible = False
        '
        'btnWebLink
        '
        Me.btnWebLink.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWebLink.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.btnWebLink.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnWebLink.FlatAppearance.BorderSize = 0
        Me.btnWebLink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWebLink.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnWebLink.ForeColor = System.Drawing.Color.White
        Me.btnWebLink.Location = New System.Drawing.Point(944, 10)
        Me.btnWebLink.Name = "btnWebLink"
        Me.btnWebLink.Size = New System.Drawing.Size(140, 34)
        Me.btnWebLink.TabIndex = 4
        Me.btnWebLink.Text = "링크 만들기"
        Me.btnWebLink.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnWebLink.UseVisualStyleBackColor = False
        '
        'btnHwpOpen
        '
        Me.btnHwpOpen.Location = New System.Drawing.Point(1096, 10)
        Me.btnHwpOpen.Name = "btnHwpOpen"
        Me.btnHwpOpen.Size = New System.Drawing.Size(136, 34)
        Me.btnHwpOpen.TabIndex = 1
        Me.btnHwpOpen.Text = "한글로 열기"
        Me.btnHwpOpen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwpOpen.UseVisualStyleBackColor = False
        '
        'btnDocx
        '
        Me.btnDocx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDocx.BackColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(233, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.btnDocx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDocx.FlatAppearance.BorderSize = 0
        Me.btnDocx.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDocx.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDocx.ForeColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
        Me.btnDocx.Location = New System.Drawing.Point(1240, 10)
        Me.btnDocx.Name = "btnDocx"
        Me.btnDocx.Size = New System.Drawing.Size(126, 34)
        Me.btnDocx.TabIndex = 2
        Me.btnDocx.Text = "DOCX 저장"
        Me.btnDocx.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDocx.UseVisualStyleBackColor = False
        '
        'webView
        '
        Me.webView.AllowExternalDrop = False
        Me.webView.CreationProperties = Nothing
        Me.webView.DefaultBackgroundColor = System.Drawing.Color.White
        Me.webView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webView.Location = New System.Drawing.Point(0, 54)
        Me.webView.Name = "webView"
        Me.webView.Size = New System.Drawing.Size(1384, 807)
        Me.webView.TabIndex = 1
        Me.webView.ZoomFactor = 1.0R
        '
        'HaksaOutputForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1384, 861)
        Me.Controls.Add(Me.webView)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "HaksaOutputForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "학사일정 출력 (웹 미리보기)"
        Me.pnlHeader.ResumeLayout(False)
        CType(Me.webView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
