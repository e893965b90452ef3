Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WeeklyPrintPreviewForm
    Inherits EduXtraForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.webView = New System.Windows.Forms.WebBrowser()
        Me.footPanel = New System.Windows.Forms.Panel()
        Me.btnStyle = New System.Windows.Forms.Button()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.btnDocx = New System.Windows.Forms.Button()
        Me.btnWeb = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.footPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1280, 52)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "출력 미리보기"
        '
        'webView
        '
        Me.webView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.webView.Location = New System.Drawing.Point(0, 52)
        Me.webView.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webView.Name = "webView"
        Me.webView.ScriptErrorsSuppressed = True
        Me.webView.Size = New System.Drawing.Size(1280, 706)
        Me.webView.TabIndex = 1
        '
        'footPanel
        '
        Me.footPanel.BackColor = System.Drawing.Color.White
        Me.footPanel.Controls.Add(Me.btnStyle)
        Me.footPanel.Controls.Add(Me.btnHwp)
        Me.footPanel.Controls.Add(Me.btnDocx)
        Me.footPanel.Controls.Add(Me.btnWeb)
        Me.footPanel.Controls.Add(Me.btnClose)
        Me.footPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footPanel.Location = New System.Drawing.Point(0, 758)
        Me.footPanel.Name = "footPanel"
        Me.footPanel.Size = New System.Drawing.Size(1280, 62)
        Me.footPanel.TabIndex = 2
        '
        'btnStyle
        '
        Me.btnStyle.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnStyle.BackColor = System.Drawing.Color.White
        Me.btnStyle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStyle.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnStyle.FlatAppearance.BorderSize = 1
        Me.btnStyle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStyle.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnStyle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnStyle.Location = New System.Drawing.Point(20, 13)
        Me.btnStyle.Name = "btnStyle"
        Me.btnStyle.Size = New System.Drawing.Size(120, 38)
        Me.btnStyle.TabIndex = 4
        Me.btnStyle.Text = "양식 설정"
        Me.btnStyle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnStyle.UseVisualStyleBackColor = False
        Me.btnStyle.Visible = False
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.White
        Me.btnHwp.Location = New System.Drawing.Point(766, 13)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(120, 38)
        Me.btnHwp.TabIndex = 0
        Me.btnHwp.Text = "한글(HWP)"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        '
        'btnDocx
        '
        Me.btnDocx.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnDocx.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnDocx.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDocx.FlatAppearance.BorderSize = 0
        Me.btnDocx.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDocx.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnDocx.ForeColor = System.Drawing.Color.White
        Me.btnDocx.Location = New System.Drawing.Point(896, 13)
        Me.btnDocx.Name = "btnDocx"
        Me.btnDocx.Size = New System.Drawing.Size(120, 38)
        Me.btnDocx.TabIndex = 1
        Me.btnDocx.Text = "워드(DOCX)"
        Me.btnDocx.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDocx.UseVisualStyleBackColor = False
        '
        'btnWeb
        '
        Me.btnWeb.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnWeb.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(152, Byte), Integer), CType(CType(219, Byte), Integer))
        Me.btnWeb.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnWeb.FlatAppearance.BorderSize = 0
        Me.btnWeb.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWeb.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnWeb.ForeColor = System.Drawing.Color.White
        Me.btnWeb.Location = New System.Drawing.Point(1026, 13)
        Me.btnWeb.Name = "btnWeb"
        Me.btnWeb.Size = New System.Drawing.Size(110, 38)
        Me.btnWeb.TabIndex = 2
        Me.btnWeb.Text = "웹 출력"
        Me.btnWeb.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnWeb.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.White
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 1
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnClose.Location = New System.Drawing.Point(1156, 13)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 38)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'WeeklyPrintPreviewForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(1280, 820)
        Me.Controls.Add(Me.webView)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.footPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimizeBox = False
        Me.Name = "WeeklyPrintPreviewForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "출력 미리보기"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.footPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents webView As System.Windows.Forms.WebBrowser
    Friend WithEvents footPanel As System.Windows.Forms.Panel
    Friend WithEvents btnStyle As System.Windows.Forms.Button
    Friend WithEvents btnHwp As System.Windows.Forms.Button
    Friend WithEvents btnDocx As System.Windows.Forms.Button
    Friend WithEvents btnWeb As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
