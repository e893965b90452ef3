Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class TallallForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New DevExpress.XtraEditors.PanelControl()
        Me.headerLabel = New DevExpress.XtraEditors.LabelControl()
        Me.checkPanel = New DevExpress.XtraEditors.PanelControl()
        Me.cboSemester = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.btnConfirm = New DevExpress.XtraEditors.SimpleButton()
        Me.infoLabel = New DevExpress.XtraEditors.LabelControl()
        Me.footerPanel = New DevExpress.XtraEditors.PanelControl()
        Me.footerLabel = New DevExpress.XtraEditors.LabelControl()
        Me.fpResult = New FarPoint.Win.Spread.FpSpread()
        Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
        CType(Me.headerPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.headerPanel.SuspendLayout()
        CType(Me.checkPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.checkPanel.SuspendLayout()
        CType(Me.cboSemester.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.footerPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        CType(Me.fpResult, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.Appearance.BackColor = System.Drawing.Color.FromArgb(41, 171, 226)
        Me.headerPanel.Appearance.Options.UseBackColor = True
        Me.headerPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(2078, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.Appearance.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.Appearance.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Appearance.Options.UseFont = True
        Me.headerLabel.Appearance.Options.UseForeColor = True
        Me.headerLabel.Appearance.Options.UseTextOptions = True
        Me.headerLabel.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.headerLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.headerLabel.Location = New System.Drawing.Point(15, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(200, 62)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "연간교육과정"
        '
        'checkPanel
        '
        Me.checkPanel.Appearance.BackColor = System.Drawing.Color.FromArgb(245, 245, 248)
        Me.checkPanel.Appearance.Options.UseBackColor = True
        Me.checkPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.checkPanel.Controls.Add(Me.cboSemester)
        Me.checkPanel.Controls.Add(Me.btnConfirm)
        Me.checkPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.checkPanel.Location = New System.Drawing.Point(0, 60)
        Me.checkPanel.Name = "checkPanel"
        Me.checkPanel.Size = New System.Drawing.Size(2078, 52)
        Me.checkPanel.TabIndex = 1
        '
        'cboSemester
        '
        Me.cboSemester.Location = New System.Drawing.Point(10, 11)
        Me.cboSemester.Name = "cboSemester"
        Me.cboSemester.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboSemester.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboSemester.Size = New System.Drawing.Size(80, 28)
        Me.cboSemester.TabIndex = 0
        '
        'btnConfirm
        '
        Me.btnConfirm.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnConfirm.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnConfirm.Appearance.Options.UseFont = True
        Me.btnConfirm.Location = New System.Drawing.Point(1988, 5)
        Me.btnConfirm.Name = "btnConfirm"
        Me.btnConfirm.Size = New System.Drawing.Size(80, 30)
        Me.btnConfirm.TabIndex = 1
        Me.btnConfirm.Text = "확 인"
        '
        'infoLabel
        '
        Me.infoLabel.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.infoLabel.Appearance.ForeColor = System.Drawing.Color.FromArgb(80, 80, 80)
        Me.infoLabel.Appearance.Options.UseFont = True
        Me.infoLabel.Appearance.Options.UseForeColor = True
        Me.infoLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.infoLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoLabel.Location = New System.Drawing.Point(0, 112)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.infoLabel.Size = New System.Drawing.Size(2078, 28)
        Me.infoLabel.TabIndex = 2
        Me.infoLabel.Text = "  1학년 1반 · 창의적체험활동(종합)"
        '
        'footerPanel
        '
        Me.footerPanel.Appearance.BackColor = System.Drawing.Color.FromArgb(60, 60, 65)
        Me.footerPanel.Appearance.Options.UseBackColor = True
        Me.footerPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1225)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(2078, 32)
        Me.footerPanel.TabIndex = 3
        '
        'footerLabel
        '
        Me.footerLabel.Appearance.Font = New System.Drawing.Font("맑은 고딕", 8.25!)
        Me.footerLabel.Appearance.ForeColor = System.Drawing.Color.FromArgb(160, 160, 160)
        Me.footerLabel.Appearance.Options.UseFont = True
        Me.footerLabel.Appearance.Options.UseForeColor = True
        Me.footerLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Size = New System.Drawing.Size(2078, 32)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  LANLENIX 교육과정 2026"
        '
        'fpResult
        '
        Me.fpResult.AccessibleDescription = ""
        Me.fpResult.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpResult.Location = New System.Drawing.Point(0, 140)
        Me.fpResult.Name = "fpResult"
        Me.fpResult.Size = New System.Drawing.Size(2078, 1085)
        Me.fpResult.TabIndex = 4
        '
        'fpHelper
        '
        Me.fpHelper.AccessibleDescription = ""
        Me.fpHelper.Location = New System.Drawing.Point(0, 0)
        Me.fpHelper.Name = "fpHelper"
        Me.fpHelper.Size = New System.Drawing.Size(0, 0)
        Me.fpHelper.TabIndex = 5
        Me.fpHelper.Visible = False
        '
        'TallallForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(2078, 1257)
        Me.Controls.Add(Me.fpResult)
        Me.Controls.Add(Me.fpHelper)
        Me.Controls.Add(Me.infoLabel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.checkPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "TallallForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "LANLENIX 교육과정 2026 - 연간교육과정"
        CType(Me.headerPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.headerPanel.ResumeLayout(False)
        CType(Me.checkPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.checkPanel.ResumeLayout(False)
        CType(Me.cboSemester.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.footerPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        CType(Me.fpResult, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents headerPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents headerLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents checkPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cboSemester As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents btnConfirm As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents infoLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents footerPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents footerLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents fpResult As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread

End Class
End Namespace
