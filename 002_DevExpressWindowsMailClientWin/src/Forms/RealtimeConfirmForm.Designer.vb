Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class RealtimeConfirmForm
    Inherits EduXtraForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents headerPanel As Panel
    Friend WithEvents iconLabel As Label
    Friend WithEvents titleLabel As Label
    Friend WithEvents leadLabel As Label
    Friend WithEvents detailLabel As Label
    Friend WithEvents noteBox As Panel
    Friend WithEvents noteLabel As Label
    Friend WithEvents footerPanel As Panel
    Friend WithEvents btnApply As Button
    Friend WithEvents btnNoApply As Button
    Friend WithEvents btnCancel As Button

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.iconLabel = New System.Windows.Forms.Label()
        Me.titleLabel = New System.Windows.Forms.Label()
        Me.leadLabel = New System.Windows.Forms.Label()
        Me.detailLabel = New System.Windows.Forms.Label()
        Me.noteBox = New System.Windows.Forms.Panel()
        Me.noteLabel = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnNoApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.noteBox.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.iconLabel)
        Me.headerPanel.Controls.Add(Me.titleLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(640, 52)
        Me.headerPanel.TabIndex = 0
        '
        'iconLabel
        '
        Me.iconLabel.AutoSize = False
        Me.iconLabel.Font = New System.Drawing.Font("Segoe UI Emoji", 22.0!)
        Me.iconLabel.ForeColor = System.Drawing.Color.White
        Me.iconLabel.Location = New System.Drawing.Point(22, 4)
        Me.iconLabel.Name = "iconLabel"
        Me.iconLabel.Size = New System.Drawing.Size(46, 44)
        Me.iconLabel.TabIndex = 0
        Me.iconLabel.Text = "📢"
        Me.iconLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'titleLabel
        '
        Me.titleLabel.AutoSize = False
        Me.titleLabel.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.titleLabel.ForeColor = System.Drawing.Color.White
        Me.titleLabel.Location = New System.Drawing.Point(74, 12)
        Me.titleLabel.Name = "titleLabel"
        Me.titleLabel.Size = New System.Drawing.Size(548, 28)
        Me.titleLabel.TabIndex = 1
        Me.titleLabel.Text = "학교 전체 실시간 반영"
        Me.titleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'leadLabel
        '
        Me.leadLabel.AutoSize = False
        Me.leadLabel.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.leadLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(40, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.leadLabel.Location = New System.Drawing.Point(28, 92)
        Me.leadLabel.Name = "leadLabel"
        Me.leadLabel.Size = New System.Drawing.Size(584, 30)
        Me.leadLabel.TabIndex = 1
        Me.leadLabel.Text = "지금 이 자료를 학교 전체에 실시간으로 반영할까요?"
        Me.leadLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'detailLabel
        '
        Me.detailLabel.AutoSize = False
        Me.detailLabel.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.detailLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.detailLabel.Location = New System.Drawing.Point(30, 130)
        Me.detailLabel.Name = "detailLabel"
        Me.detailLabel.Size = New System.Drawing.Size(582, 130)
        Me.detailLabel.TabIndex = 2
        Me.detailLabel.Text = "설명"
        Me.detailLabel.TextAlign = System.Drawing.ContentAlignment.TopLeft
        '
        'noteBox
        '
        Me.noteBox.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.noteBox.Controls.Add(Me.noteLabel)
        Me.noteBox.Location = New System.Drawing.Point(30, 266)
        Me.noteBox.Name = "noteBox"
        Me.noteBox.Size = New System.Drawing.Size(582, 46)
        Me.noteBox.TabIndex = 3
        '
        'noteLabel
        '
        Me.noteLabel.AutoSize = False
        Me.noteLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.noteLabel.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.noteLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.noteLabel.Location = New System.Drawing.Point(0, 0)
        Me.noteLabel.Name = "noteLabel"
        Me.noteLabel.Padding = New System.Windows.Forms.Padding(14, 0, 8, 0)
        Me.noteLabel.Size = New System.Drawing.Size(582, 46)
        Me.noteLabel.TabIndex = 0
        Me.noteLabel.Text = "본인 비밀번호를 넣어야 적용됩니다."
        Me.noteLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer), CType(CType(249, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnApply)
        Me.footerPanel.Controls.Add(Me.btnNoApply)
        Me.footerPanel.Controls.Add(Me.btnCancel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 336)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(640, 80)
        Me.footerPanel.TabIndex = 4
        '
        'btnApply
        '
        Me.btnApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnApply.ForeColor = System.Drawing.Color.White
        Me.btnApply.Location = New System.Drawing.Point(20, 18)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(260, 46)
        Me.btnApply.TabIndex = 0
        Me.btnApply.Text = "실시간 적용"
        Me.btnApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'btnNoApply
        '
        Me.btnNoApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(108, Byte), Integer), CType(CType(118, Byte), Integer), CType(CType(133, Byte), Integer))
        Me.btnNoApply.FlatAppearance.BorderSize = 0
        Me.btnNoApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNoApply.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnNoApply.ForeColor = System.Drawing.Color.White
        Me.btnNoApply.Location = New System.Drawing.Point(292, 18)
        Me.btnNoApply.Name = "btnNoApply"
        Me.btnNoApply.Size = New System.Drawing.Size(150, 46)
        Me.btnNoApply.TabIndex = 1
        Me.btnNoApply.Text = "적용안함"
        Me.btnNoApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNoApply.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(454, 18)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(160, 46)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "취소"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'RealtimeConfirmForm
        '
        Me.AcceptButton = Me.btnApply
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(640, 416)
        Me.Controls.Add(Me.noteBox)
        Me.Controls.Add(Me.detailLabel)
        Me.Controls.Add(Me.leadLabel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RealtimeConfirmForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "실시간 반영 확인"
        Me.headerPanel.ResumeLayout(False)
        Me.noteBox.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
