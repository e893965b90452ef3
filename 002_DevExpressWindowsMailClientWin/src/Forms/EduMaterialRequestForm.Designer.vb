Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EduMaterialRequestForm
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

    Friend WithEvents noticePanel As Panel
    Friend WithEvents lblNotice As Label
    Friend WithEvents lblTitle As Label
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents cboCat As ComboBox
    Friend WithEvents lblMemo As Label
    Friend WithEvents txtMemo As TextBox
    Friend WithEvents btnReg As Button

    'Windows Form 디자이너를 사용하여 수정하십시오.  
    'Windows Form 디자이너에는 코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.noticePanel = New System.Windows.Forms.Panel()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.cboCat = New System.Windows.Forms.ComboBox()
        Me.lblMemo = New System.Windows.Forms.Label()
        Me.txtMemo = New System.Windows.Forms.TextBox()
        Me.btnReg = New System.Windows.Forms.Button()
        Me.noticePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'noticePanel
        '
        Me.noticePanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.noticePanel.Controls.Add(Me.lblNotice)
        Me.noticePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.noticePanel.Location = New System.Drawing.Point(0, 0)
        Me.noticePanel.Name = "noticePanel"
        Me.noticePanel.Size = New System.Drawing.Size(760, 52)
        Me.noticePanel.TabIndex = 0
        '
        'lblNotice
        '
        Me.lblNotice.AutoSize = True
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.lblNotice.Location = New System.Drawing.Point(20, 15)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Text = "※ 필요한 자료를 요청하는 글입니다. 개인정보가 포함되지 않도록 주의해 주세요."
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblTitle.Location = New System.Drawing.Point(28, 84)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "제   목"
        '
        'txtTitle
        '
        Me.txtTitle.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.txtTitle.Location = New System.Drawing.Point(120, 80)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(450, 33)
        Me.txtTitle.TabIndex = 1
        '
        'cboCat
        '
        Me.cboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCat.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.cboCat.Location = New System.Drawing.Point(588, 80)
        Me.cboCat.Name = "cboCat"
        Me.cboCat.Size = New System.Drawing.Size(140, 33)
        Me.cboCat.TabIndex = 2
        '
        'lblMemo
        '
        Me.lblMemo.AutoSize = True
        Me.lblMemo.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblMemo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblMemo.Location = New System.Drawing.Point(28, 134)
        Me.lblMemo.Name = "lblMemo"
        Me.lblMemo.Text = "해당자료" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "참고사항"
        '
        'txtMemo
        '
        Me.txtMemo.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.txtMemo.Location = New System.Drawing.Point(120, 130)
        Me.txtMemo.Multiline = True
        Me.txtMemo.Name = "txtMemo"
        Me.txtMemo.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtMemo.Size = New System.Drawing.Size(608, 230)
        Me.txtMemo.TabIndex = 3
        '
        'btnReg
        '
        Me.btnReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnReg.FlatAppearance.BorderSize = 0
        Me.btnReg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReg.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.btnReg.ForeColor = System.Drawing.Color.White
        Me.btnReg.Location = New System.Drawing.Point(538, 380)
        Me.btnReg.Name = "btnReg"
        Me.btnReg.Size = New System.Drawing.Size(190, 50)
        Me.btnReg.TabIndex = 4
        Me.btnReg.Text = "등록"
        Me.btnReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnReg.UseVisualStyleBackColor = False
        Me.btnReg.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'EduMaterialRequestForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(760, 452)
        Me.Controls.Add(Me.btnReg)
        Me.Controls.Add(Me.txtMemo)
        Me.Controls.Add(Me.lblMemo)
        Me.Controls.Add(Me.cboCat)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.noticePanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EduMaterialRequestForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "자료 요청"
        Me.noticePanel.ResumeLayout(False)
        Me.noticePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
