Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class AnnualHoursForm
    Inherits EduXtraForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer = Nothing

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하면 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.gradeButtonPanel = New System.Windows.Forms.FlowLayoutPanel()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerInfoLabel = New System.Windows.Forms.Label()
        Me.fpSpread1 = New FarPoint.Win.Spread.FpSpread()
        Me.fpHelper = New FarPoint.Win.Spread.FpSpread()
        Me.headerPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1000, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(20, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(500, 62)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "연간교육과정 운영시간수"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'gradeButtonPanel
        '
        Me.gradeButtonPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.gradeButtonPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.gradeButtonPanel.FlowDirection = System.Windows.Forms.FlowDirection.LeftToRight
        Me.gradeButtonPanel.Location = New System.Drawing.Point(0, 62)
        Me.gradeButtonPanel.Name = "gradeButtonPanel"
        Me.gradeButtonPanel.Padding = New System.Windows.Forms.Padding(15, 5, 10, 5)
        Me.gradeButtonPanel.Size = New System.Drawing.Size(1000, 44)
        Me.gradeButtonPanel.TabIndex = 1
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.footerInfoLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 600)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1000, 40)
        Me.footerPanel.TabIndex = 3
        '
        'footerInfoLabel
        '
        Me.footerInfoLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerInfoLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.footerInfoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.footerInfoLabel.Location = New System.Drawing.Point(15, 0)
        Me.footerInfoLabel.Name = "footerInfoLabel"
        Me.footerInfoLabel.Size = New System.Drawing.Size(600, 40)
        Me.footerInfoLabel.TabIndex = 0
        Me.footerInfoLabel.Text = ""
        Me.footerInfoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'fpSpread1
        '
        Me.fpSpread1.AccessibleDescription = ""
        Me.fpSpread1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSpread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpSpread1.Location = New System.Drawing.Point(0, 109)
        Me.fpSpread1.Name = "fpSpread1"
        Me.fpSpread1.Size = New System.Drawing.Size(1000, 491)
        Me.fpSpread1.TabIndex = 2
        Me.fpSpread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpSpread1.BorderStyle = System.Windows.Forms.BorderStyle.None
        '
        'fpHelper
        '
        Me.fpHelper.AccessibleDescription = ""
        Me.fpHelper.Location = New System.Drawing.Point(0, 0)
        Me.fpHelper.Name = "fpHelper"
        Me.fpHelper.Size = New System.Drawing.Size(0, 0)
        Me.fpHelper.TabIndex = 4
        Me.fpHelper.Visible = False
        '
        'AnnualHoursForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1000, 640)
        Me.Controls.Add(Me.fpSpread1)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.gradeButtonPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.fpHelper)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimumSize = New System.Drawing.Size(800, 500)
        Me.Name = "AnnualHoursForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 연간교육과정 운영시간수"
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
        Me.headerPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        CType(Me.fpSpread1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpHelper, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents gradeButtonPanel As FlowLayoutPanel
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerInfoLabel As Label
    Friend WithEvents fpSpread1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread
End Class
End Namespace
