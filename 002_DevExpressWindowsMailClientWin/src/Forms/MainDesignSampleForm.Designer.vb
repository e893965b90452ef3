Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainDesignSampleForm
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
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.lblToolTitle = New System.Windows.Forms.Label()
        Me.btnTheme1 = New System.Windows.Forms.Button()
        Me.btnTheme2 = New System.Windows.Forms.Button()
        Me.btnTheme3 = New System.Windows.Forms.Button()
        Me.btnTheme4 = New System.Windows.Forms.Button()
        Me.contentPanel = New System.Windows.Forms.Panel()
        Me.toolbarPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(104, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnTheme4)
        Me.toolbarPanel.Controls.Add(Me.btnTheme3)
        Me.toolbarPanel.Controls.Add(Me.btnTheme2)
        Me.toolbarPanel.Controls.Add(Me.btnTheme1)
        Me.toolbarPanel.Controls.Add(Me.lblToolTitle)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolbarPanel.Height = 60
        Me.toolbarPanel.Name = "toolbarPanel"
        '
        'lblToolTitle
        '
        Me.lblToolTitle.AutoSize = True
        Me.lblToolTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblToolTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblToolTitle.ForeColor = System.Drawing.Color.White
        Me.lblToolTitle.Location = New System.Drawing.Point(24, 16)
        Me.lblToolTitle.Name = "lblToolTitle"
        Me.lblToolTitle.Text = "메인폼 디자인 샘플"
        '
        'btnTheme1
        '
        Me.btnTheme1.BackColor = System.Drawing.Color.White
        Me.btnTheme1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTheme1.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnTheme1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(104, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.btnTheme1.Location = New System.Drawing.Point(270, 12)
        Me.btnTheme1.Name = "btnTheme1"
        Me.btnTheme1.Size = New System.Drawing.Size(150, 36)
        Me.btnTheme1.TabIndex = 0
        Me.btnTheme1.Text = "① 소프트카드"
        Me.btnTheme1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTheme1.UseVisualStyleBackColor = False
        Me.btnTheme1.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnTheme2
        '
        Me.btnTheme2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnTheme2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTheme2.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnTheme2.ForeColor = System.Drawing.Color.White
        Me.btnTheme2.Location = New System.Drawing.Point(430, 12)
        Me.btnTheme2.Name = "btnTheme2"
        Me.btnTheme2.Size = New System.Drawing.Size(150, 36)
        Me.btnTheme2.TabIndex = 1
        Me.btnTheme2.Text = "② 따뜻한교실"
        Me.btnTheme2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTheme2.UseVisualStyleBackColor = False
        Me.btnTheme2.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnTheme3
        '
        Me.btnTheme3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnTheme3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTheme3.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnTheme3.ForeColor = System.Drawing.Color.White
        Me.btnTheme3.Location = New System.Drawing.Point(590, 12)
        Me.btnTheme3.Name = "btnTheme3"
        Me.btnTheme3.Size = New System.Drawing.Size(150, 36)
        Me.btnTheme3.TabIndex = 2
        Me.btnTheme3.Text = "③ 사계절"
        Me.btnTheme3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTheme3.UseVisualStyleBackColor = False
        Me.btnTheme3.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnTheme4
        '
        Me.btnTheme4.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnTheme4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnTheme4.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnTheme4.ForeColor = System.Drawing.Color.White
        Me.btnTheme4.Location = New System.Drawing.Point(750, 12)
        Me.btnTheme4.Name = "btnTheme4"
        Me.btnTheme4.Size = New System.Drawing.Size(150, 36)
        Me.btnTheme4.TabIndex = 3
        Me.btnTheme4.Text = "④ 런치패드"
        Me.btnTheme4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnTheme4.UseVisualStyleBackColor = False
        Me.btnTheme4.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'contentPanel
        '
        Me.contentPanel.BackColor = System.Drawing.Color.White
        Me.contentPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.contentPanel.Name = "contentPanel"
        Me.contentPanel.AutoScroll = True
        '
        'MainDesignSampleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1500, 900)
        Me.Controls.Add(Me.contentPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "MainDesignSampleForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EASYEDU 교육과정 2026 — 메인폼 디자인 샘플"
        Me.toolbarPanel.ResumeLayout(False)
        Me.toolbarPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents lblToolTitle As Label
    Friend WithEvents btnTheme1 As Button
    Friend WithEvents btnTheme2 As Button
    Friend WithEvents btnTheme3 As Button
    Friend WithEvents btnTheme4 As Button
    Friend WithEvents contentPanel As Panel
End Class
End Namespace
