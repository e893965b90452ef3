Namespace Forms

Partial Class AnnualCalendarForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer = Nothing

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.btnSemAll = New System.Windows.Forms.Button()
        Me.btnSem2 = New System.Windows.Forms.Button()
        Me.btnSem1 = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.cboEventSource = New DevExpress.XtraEditors.ComboBoxEdit()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.splitMain = New System.Windows.Forms.SplitContainer()
        Me.fp1 = New FarPoint.Win.Spread.FpSpread()
        Me.fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.fp2 = New FarPoint.Win.Spread.FpSpread()
        Me.fp2_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        CType(Me.cboEventSource.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitMain.Panel1.SuspendLayout()
        Me.splitMain.Panel2.SuspendLayout()
        Me.splitMain.SuspendLayout()
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fp1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fp2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fp2_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.btnSemAll)
        Me.headerPanel.Controls.Add(Me.btnSem2)
        Me.headerPanel.Controls.Add(Me.btnSem1)
        Me.headerPanel.Controls.Add(Me.btnClose)
        Me.headerPanel.Controls.Add(Me.cboEventSource)
        Me.headerPanel.Controls.Add(Me.lblSchool)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1382, 62)
        Me.headerPanel.TabIndex = 0
        '
        'btnSemAll
        '
        Me.btnSemAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(165, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.btnSemAll.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSemAll.FlatAppearance.BorderSize = 0
        Me.btnSemAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSemAll.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.btnSemAll.ForeColor = System.Drawing.Color.White
        Me.btnSemAll.Location = New System.Drawing.Point(695, 15)
        Me.btnSemAll.Name = "btnSemAll"
        Me.btnSemAll.Size = New System.Drawing.Size(98, 32)
        Me.btnSemAll.TabIndex = 6
        Me.btnSemAll.Text = "1+2학기"
        Me.btnSemAll.UseVisualStyleBackColor = False
        '
        'btnSem2
        '
        Me.btnSem2.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.btnSem2.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSem2.FlatAppearance.BorderSize = 0
        Me.btnSem2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSem2.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.btnSem2.ForeColor = System.Drawing.Color.White
        Me.btnSem2.Location = New System.Drawing.Point(620, 15)
        Me.btnSem2.Name = "btnSem2"
        Me.btnSem2.Size = New System.Drawing.Size(70, 32)
        Me.btnSem2.TabIndex = 5
        Me.btnSem2.Text = "2학기"
        Me.btnSem2.UseVisualStyleBackColor = False
        '
        'btnSem1
        '
        Me.btnSem1.BackColor = System.Drawing.Color.FromArgb(CType(CType(30, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(210, Byte), Integer))
        Me.btnSem1.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSem1.FlatAppearance.BorderSize = 0
        Me.btnSem1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSem1.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
        Me.btnSem1.ForeColor = System.Drawing.Color.White
        Me.btnSem1.Location = New System.Drawing.Point(545, 15)
        Me.btnSem1.Name = "btnSem1"
        Me.btnSem1.Size = New System.Drawing.Size(70, 32)
        Me.btnSem1.TabIndex = 4
        Me.btnSem1.Text = "1학기"
        Me.btnSem1.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1302, 16)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(70, 30)
        Me.btnClose.TabIndex = 3
        Me.btnClose.Text = "닫기"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'cboEventSource
        '
        Me.cboEventSource.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboEventSource.EditValue = "학교행사"
        Me.cboEventSource.Location = New System.Drawing.Point(1142, 14)
        Me.cboEventSource.Name = "cboEventSource"
        Me.cboEventSource.Properties.Appearance.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cboEventSource.Properties.Appearance.Options.UseFont = True
        Me.cboEventSource.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.cboEventSource.Properties.Items.AddRange(New Object() {"학교행사", "1학년행사", "2학년행사", "3학년행사", "4학년행사", "5학년행사", "6학년행사"})
        Me.cboEventSource.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.HideTextEditor
        Me.cboEventSource.Size = New System.Drawing.Size(150, 34)
        Me.cboEventSource.TabIndex = 2
        '
        'lblSchool
        '
        Me.lblSchool.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblSchool.ForeColor = System.Drawing.Color.White
        Me.lblSchool.Location = New System.Drawing.Point(962, 18)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(175, 26)
        Me.lblSchool.TabIndex = 1
        Me.lblSchool.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(10, 14)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(459, 38)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "연간 학사일정 및 학교 행사 일람표"
        '
        'splitMain
        '
        Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitMain.Location = New System.Drawing.Point(0, 50)
        Me.splitMain.Name = "splitMain"
        Me.splitMain.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'splitMain.Panel1
        '
        Me.splitMain.Panel1.Controls.Add(Me.fp1)
        Me.splitMain.Panel1MinSize = 100
        '
        'splitMain.Panel2
        '
        Me.splitMain.Panel2.Controls.Add(Me.fp2)
        Me.splitMain.Panel2MinSize = 100
        Me.splitMain.Size = New System.Drawing.Size(1382, 1055)
        Me.splitMain.SplitterDistance = 520
        Me.splitMain.TabIndex = 1
        '
        'fp1
        '
        Me.fp1.AccessibleDescription = "fp1, Sheet1, Row 0, Column 0"
        Me.fp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fp1.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.fp1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fp1.Location = New System.Drawing.Point(0, 0)
        Me.fp1.MessageBoxCaption = "Spread"
        Me.fp1.Name = "fp1"
        Me.fp1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fp1_Sheet1})
        Me.fp1.Size = New System.Drawing.Size(1382, 520)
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
        Me.fp1_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fp1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'fp2
        '
        Me.fp2.AccessibleDescription = "fp2, Sheet1, Row 0, Column 0"
        Me.fp2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fp2.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.fp2.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fp2.Location = New System.Drawing.Point(0, 0)
        Me.fp2.MessageBoxCaption = "Spread"
        Me.fp2.Name = "fp2"
        Me.fp2.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fp2_Sheet1})
        Me.fp2.Size = New System.Drawing.Size(1382, 531)
        Me.fp2.TabIndex = 0
        Me.fp2.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'fp2_Sheet1
        '
        Me.fp2_Sheet1.Reset()
        Me.fp2_Sheet1.SheetName = "Sheet1"
        '  Formulas and custom names must be loaded with R1C1 reference style
        Me.fp2_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fp2_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.fp2_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.fp2_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.fp2_Sheet1.DefaultStyle.Locked = False
        Me.fp2_Sheet1.DefaultStyle.Parent = ""
        Me.fp2_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.fp2_Sheet1.FilterBar.DefaultStyle.Parent = ""
        Me.fp2_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.fp2_Sheet1.FilterBarHeaderStyle.Parent = ""
        Me.fp2_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.fp2_Sheet1.SheetCornerStyle.Locked = False
        Me.fp2_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fp2_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblFooter)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 1105)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1382, 30)
        Me.footerPanel.TabIndex = 2
        '
        'lblFooter
        '
        Me.lblFooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblFooter.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblFooter.ForeColor = System.Drawing.Color.White
        Me.lblFooter.Location = New System.Drawing.Point(0, 0)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Padding = New System.Windows.Forms.Padding(10, 0, 0, 0)
        Me.lblFooter.Size = New System.Drawing.Size(1382, 30)
        Me.lblFooter.TabIndex = 0
        Me.lblFooter.Text = "  수업일수: 1학기 0일 / 2학기 0일 / 연간 0일"
        Me.lblFooter.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'AnnualCalendarForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1382, 1135)
        Me.Controls.Add(Me.splitMain)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(900, 600)
        Me.Name = "AnnualCalendarForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "연간 학사일정 및 학교 행사 일람표"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        CType(Me.cboEventSource.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.Panel1.ResumeLayout(False)
        Me.splitMain.Panel2.ResumeLayout(False)
        CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitMain.ResumeLayout(False)
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fp1_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fp2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fp2_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnSem1 As System.Windows.Forms.Button
    Friend WithEvents btnSem2 As System.Windows.Forms.Button
    Friend WithEvents btnSemAll As System.Windows.Forms.Button
    Friend WithEvents cboEventSource As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents splitMain As System.Windows.Forms.SplitContainer
    Friend WithEvents fp1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fp1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents fp2 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fp2_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblFooter As System.Windows.Forms.Label
End Class

End Namespace
