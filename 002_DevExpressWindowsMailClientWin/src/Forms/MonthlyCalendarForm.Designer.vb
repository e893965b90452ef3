Namespace Forms
Partial Class MonthlyCalendarForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents cboEventSource As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents gridPanel As System.Windows.Forms.Panel
    Friend WithEvents fp1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fp1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblFooter As System.Windows.Forms.Label

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.cboEventSource = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.gridPanel = New System.Windows.Forms.Panel()
        Me.fp1 = New FarPoint.Win.Spread.FpSpread()
        Me.fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        CType(Me.cboEventSource.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gridPanel.SuspendLayout()
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fp1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.cboEventSource)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1382, 62)
        Me.headerPanel.TabIndex = 0
        '
        'cboEventSource
        '
        Me.cboEventSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEventSource.EditValue = "학교행사"
        Me.cboEventSource.Location = New System.Drawing.Point(1220, 14)
        Me.cboEventSource.Name = "cboEventSource"
        Me.cboEventSource.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cboEventSource.Properties.Appearance.Options.UseFont = True
        Me.cboEventSource.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboEventSource.Properties.Items.AddRange(New Object() {"학교행사", "1학년행사", "2학년행사", "3학년행사", "4학년행사", "5학년행사", "6학년행사"})
        Me.cboEventSource.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboEventSource.Size = New System.Drawing.Size(150, 34)
        Me.cboEventSource.TabIndex = 2
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(1382, 62)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "학사일정 및 주요행사"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'gridPanel
        '
        Me.gridPanel.Controls.Add(Me.fp1)
        Me.gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPanel.Location = New System.Drawing.Point(0, 62)
        Me.gridPanel.Name = "gridPanel"
        Me.gridPanel.Padding = New System.Windows.Forms.Padding(5)
        Me.gridPanel.Size = New System.Drawing.Size(1382, 1047)
        Me.gridPanel.TabIndex = 1
        '
        'fp1
        '
        Me.fp1.AccessibleDescription = "fp1, Sheet1, Row 0, Column 0"
        Me.fp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fp1.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.fp1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fp1.Location = New System.Drawing.Point(5, 5)
        Me.fp1.MessageBoxCaption = "Spread"
        Me.fp1.Name = "fp1"
        Me.fp1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fp1_Sheet1})
        Me.fp1.Size = New System.Drawing.Size(1372, 1037)
        Me.fp1.TabIndex = 0
        Me.fp1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fp1_Sheet1
        '
        Me.fp1_Sheet1.Reset()
        Me.fp1_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.fp1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fp1_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.fp1_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.fp1_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.fp1_Sheet1.DefaultStyle.Locked = False
        Me.fp1_Sheet1.DefaultStyle.Parent = ""
        Me.fp1_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.fp1_Sheet1.FilterBar.DefaultStyle.Parent = ""
        Me.fp1_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.fp1_Sheet1.FilterBarHeaderStyle.Parent = ""
        Me.fp1_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.fp1_Sheet1.SheetCornerStyle.Locked = False
        Me.fp1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblFooter)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1107)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1382, 28)
        Me.footerPanel.TabIndex = 2
        '
        'lblFooter
        '
        Me.lblFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFooter.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblFooter.ForeColor = System.Drawing.Color.White
        Me.lblFooter.Location = New System.Drawing.Point(0, 0)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Size = New System.Drawing.Size(1382, 28)
        Me.lblFooter.TabIndex = 0
        Me.lblFooter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'MonthlyCalendarForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1382, 1135)
        Me.Controls.Add(Me.gridPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "MonthlyCalendarForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "학사일정 및 주요행사"
        Me.headerPanel.ResumeLayout(False)
        CType(Me.cboEventSource.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gridPanel.ResumeLayout(False)
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fp1_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
