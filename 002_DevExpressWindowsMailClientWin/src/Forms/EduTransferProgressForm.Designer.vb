Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EduTransferProgressForm
    Inherits EduXtraForm

    '폼이 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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
    Private components As System.ComponentModel.IContainer = Nothing

    'Windows Form 디자이너를 사용하여 수정하십시오.
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblFile = New System.Windows.Forms.Label()
        Me.lblStat = New System.Windows.Forms.Label()
        Me.panelTrack = New System.Windows.Forms.Panel()
        Me.panelFill = New System.Windows.Forms.Panel()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.panelTrack.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblFile
        '
        Me.lblFile.AutoEllipsis = True
        Me.lblFile.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblFile.ForeColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(41, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblFile.Location = New System.Drawing.Point(20, 18)
        Me.lblFile.Name = "lblFile"
        Me.lblFile.Size = New System.Drawing.Size(424, 24)
        Me.lblFile.TabIndex = 0
        Me.lblFile.Text = "준비하고 있습니다…"
        '
        'lblStat
        '
        Me.lblStat.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblStat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(133, Byte), Integer), CType(CType(149, Byte), Integer), CType(CType(166, Byte), Integer))
        Me.lblStat.Location = New System.Drawing.Point(20, 46)
        Me.lblStat.Name = "lblStat"
        Me.lblStat.Size = New System.Drawing.Size(424, 22)
        Me.lblStat.TabIndex = 1
        Me.lblStat.Text = ""
        '
        'panelTrack
        '
        Me.panelTrack.BackColor = System.Drawing.Color.FromArgb(CType(CType(231, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.panelTrack.Controls.Add(Me.panelFill)
        Me.panelTrack.Location = New System.Drawing.Point(20, 76)
        Me.panelTrack.Name = "panelTrack"
        Me.panelTrack.Size = New System.Drawing.Size(424, 14)
        Me.panelTrack.TabIndex = 2
        '
        'panelFill
        '
        Me.panelFill.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
        Me.panelFill.Location = New System.Drawing.Point(0, 0)
        Me.panelFill.Name = "panelFill"
        Me.panelFill.Size = New System.Drawing.Size(0, 14)
        Me.panelFill.TabIndex = 0
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(216, Byte), Integer), CType(CType(226, Byte), Integer), CType(CType(238, Byte), Integer))
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(184, 106)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(96, 32)
        Me.btnCancel.TabIndex = 3
        Me.btnCancel.Text = "취소"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'EduTransferProgressForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(464, 154)
        Me.ControlBox = False
        Me.Controls.Add(Me.lblFile)
        Me.Controls.Add(Me.lblStat)
        Me.Controls.Add(Me.panelTrack)
        Me.Controls.Add(Me.btnCancel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EduTransferProgressForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "전송"
        Me.panelTrack.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblFile As System.Windows.Forms.Label
    Friend WithEvents lblStat As System.Windows.Forms.Label
    Friend WithEvents panelTrack As System.Windows.Forms.Panel
    Friend WithEvents panelFill As System.Windows.Forms.Panel
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
