Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AllSubjectForm
    Inherits EduXtraForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.headerPanel = New DevExpress.XtraEditors.PanelControl()
        Me.headerLabel = New DevExpress.XtraEditors.LabelControl()
        Me.checkPanel = New DevExpress.XtraEditors.PanelControl()
        Me.cboSemester = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.infoLabel = New DevExpress.XtraEditors.LabelControl()
        Me.footerPanel = New DevExpress.XtraEditors.PanelControl()
        Me.footerLabel = New DevExpress.XtraEditors.LabelControl()
        Me.fpAll = New FarPoint.Win.Spread.FpSpread()
        Me.fpSigan = New FarPoint.Win.Spread.FpSpread()
        CType(Me.headerPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.headerPanel.SuspendLayout()
        CType(Me.checkPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.checkPanel.SuspendLayout()
        CType(Me.cboSemester.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.footerPanel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        CType(Me.fpAll, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSigan, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(226, Byte), Integer))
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
        Me.headerLabel.Size = New System.Drawing.Size(250, 62)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "전과목진도표"
        '
        'checkPanel
        '
        Me.checkPanel.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.checkPanel.Appearance.Options.UseBackColor = True
        Me.checkPanel.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.checkPanel.Controls.Add(Me.cboSemester)
        Me.checkPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.checkPanel.Location = New System.Drawing.Point(0, 60)
        Me.checkPanel.Name = "checkPanel"
        Me.checkPanel.Size = New System.Drawing.Size(2078, 52)
        Me.checkPanel.TabIndex = 1
        '
        'cboSemester
        '
        Me.cboSemester.Location = New System.Drawing.Point(85, 11)
        Me.cboSemester.Name = "cboSemester"
        Me.cboSemester.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboSemester.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboSemester.Size = New System.Drawing.Size(80, 28)
        Me.cboSemester.TabIndex = 0
        '
        'infoLabel
        '
        Me.infoLabel.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.infoLabel.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.infoLabel.Appearance.Options.UseFont = True
        Me.infoLabel.Appearance.Options.UseForeColor = True
        Me.infoLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.infoLabel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoLabel.Location = New System.Drawing.Point(0, 112)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.infoLabel.Size = New System.Drawing.Size(2078, 28)
        Me.infoLabel.TabIndex = 2
        Me.infoLabel.Text = "  전과목진도표"
        '
        'footerPanel
        '
        Me.footerPanel.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(65, Byte), Integer))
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
        Me.footerLabel.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.footerLabel.Appearance.Options.UseFont = True
        Me.footerLabel.Appearance.Options.UseForeColor = True
        Me.footerLabel.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Size = New System.Drawing.Size(2078, 32)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026"
        '
        'fpAll
        '
        Me.fpAll.AccessibleDescription = ""
        Me.fpAll.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpAll.Location = New System.Drawing.Point(0, 140)
        Me.fpAll.Name = "fpAll"
        Me.fpAll.Size = New System.Drawing.Size(2078, 1085)
        Me.fpAll.TabIndex = 4
        '
        'fpSigan
        '
        Me.fpSigan.AccessibleDescription = ""
        Me.fpSigan.Location = New System.Drawing.Point(0, 0)
        Me.fpSigan.Name = "fpSigan"
        Me.fpSigan.Size = New System.Drawing.Size(0, 0)
        Me.fpSigan.TabIndex = 5
        Me.fpSigan.Visible = False
        '
        'AllSubjectForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(2078, 1257)
        Me.Controls.Add(Me.fpAll)
        Me.Controls.Add(Me.fpSigan)
        Me.Controls.Add(Me.infoLabel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.checkPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "AllSubjectForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 전과목진도표"
        CType(Me.headerPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.headerPanel.ResumeLayout(False)
        CType(Me.checkPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.checkPanel.ResumeLayout(False)
        CType(Me.cboSemester.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.footerPanel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        CType(Me.fpAll, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSigan, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents headerLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents checkPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents cboSemester As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents infoLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents footerPanel As DevExpress.XtraEditors.PanelControl
    Friend WithEvents footerLabel As DevExpress.XtraEditors.LabelControl
    Friend WithEvents fpAll As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpSigan As FarPoint.Win.Spread.FpSpread
End Class
End Namespace
