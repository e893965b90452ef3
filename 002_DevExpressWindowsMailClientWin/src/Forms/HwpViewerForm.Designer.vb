Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HwpViewerForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    Friend WithEvents toolPanel As System.Windows.Forms.Panel
    Friend WithEvents lblFileName As DevExpress.XtraEditors.LabelControl
    Friend WithEvents btnSaveAs As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnFolder As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnClose As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents pnlHwp As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.toolPanel = New System.Windows.Forms.Panel()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.lblFileName = New DevExpress.XtraEditors.LabelControl()
        Me.btnSaveAs = New DevExpress.XtraEditors.SimpleButton()
        Me.btnFolder = New DevExpress.XtraEditors.SimpleButton()
        Me.pnlHwp = New System.Windows.Forms.Panel()
        Me.toolPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'toolPanel
        '
        Me.toolPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.toolPanel.Controls.Add(Me.lblFileName)
        Me.toolPanel.Controls.Add(Me.btnSaveAs)
        Me.toolPanel.Controls.Add(Me.btnFolder)
        Me.toolPanel.Controls.Add(Me.btnClose)
        Me.toolPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolPanel.Location = New System.Drawing.Point(0, 0)
        Me.toolPanel.Name = "toolPanel"
        Me.toolPanel.Padding = New System.Windows.Forms.Padding(10, 0, 10, 0)
        Me.toolPanel.Size = New System.Drawing.Size(1941, 50)
        Me.toolPanel.TabIndex = 0
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Appearance.BackColor = System.Drawing.Color.White
        Me.btnClose.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.btnClose.Appearance.Options.UseBackColor = True
        Me.btnClose.Appearance.Options.UseFont = True
        Me.btnClose.Appearance.Options.UseForeColor = True
        Me.btnClose.Appearance.Options.UseTextOptions = True
        Me.btnClose.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.Location = New System.Drawing.Point(1791, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(140, 44)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "✕  닫기"
        '
        'lblFileName
        '
        Me.lblFileName.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblFileName.Appearance.ForeColor = System.Drawing.Color.White
        Me.lblFileName.Appearance.Options.UseFont = True
        Me.lblFileName.Appearance.Options.UseForeColor = True
        Me.lblFileName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblFileName.Appearance.Options.UseTextOptions = True
        Me.lblFileName.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lblFileName.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lblFileName.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        Me.lblFileName.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lblFileName.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lblFileName.Location = New System.Drawing.Point(510, 20)
        Me.lblFileName.Name = "lblFileName"
        Me.lblFileName.Size = New System.Drawing.Size(1261, 24)
        Me.lblFileName.TabIndex = 2
        '
        'btnSaveAs
        '
        Me.btnSaveAs.Appearance.BackColor = System.Drawing.Color.White
        Me.btnSaveAs.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSaveAs.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSaveAs.Appearance.Options.UseBackColor = True
        Me.btnSaveAs.Appearance.Options.UseFont = True
        Me.btnSaveAs.Appearance.Options.UseForeColor = True
        Me.btnSaveAs.Appearance.Options.UseTextOptions = True
        Me.btnSaveAs.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnSaveAs.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnSaveAs.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSaveAs.Location = New System.Drawing.Point(12, 8)
        Me.btnSaveAs.Name = "btnSaveAs"
        Me.btnSaveAs.Size = New System.Drawing.Size(300, 44)
        Me.btnSaveAs.TabIndex = 0
        Me.btnSaveAs.Text = "다른이름으로 저장"
        '
        'btnFolder
        '
        Me.btnFolder.Appearance.BackColor = System.Drawing.Color.White
        Me.btnFolder.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnFolder.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnFolder.Appearance.Options.UseBackColor = True
        Me.btnFolder.Appearance.Options.UseFont = True
        Me.btnFolder.Appearance.Options.UseForeColor = True
        Me.btnFolder.Appearance.Options.UseTextOptions = True
        Me.btnFolder.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnFolder.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        Me.btnFolder.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFolder.Location = New System.Drawing.Point(320, 8)
        Me.btnFolder.Name = "btnFolder"
        Me.btnFolder.Size = New System.Drawing.Size(170, 44)
        Me.btnFolder.TabIndex = 1
        Me.btnFolder.Text = "폴더 열기"
        '
        'pnlHwp
        '
        Me.pnlHwp.BackColor = System.Drawing.Color.White
        Me.pnlHwp.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlHwp.Location = New System.Drawing.Point(0, 50)
        Me.pnlHwp.Name = "pnlHwp"
        Me.pnlHwp.Size = New System.Drawing.Size(1941, 1153)
        Me.pnlHwp.TabIndex = 1
        '
        'HwpViewerForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1280, 820)
        Me.Controls.Add(Me.pnlHwp)
        Me.Controls.Add(Me.toolPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(900, 600)
        Me.Name = "HwpViewerForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "한글 편집 화면"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.toolPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
