Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread

Namespace Forms
Partial Class SchoolDaysStats2Form
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso (components IsNot Nothing) Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim EnhancedFocusIndicatorRenderer2 As FarPoint.Win.Spread.EnhancedFocusIndicatorRenderer = New FarPoint.Win.Spread.EnhancedFocusIndicatorRenderer()
        Me.fpSem1 = New FarPoint.Win.Spread.FpSpread()
        Me.fpSem1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.fpSem2 = New FarPoint.Win.Spread.FpSpread()
        Me.fpSem2_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.panelTop = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lbl1 = New DevExpress.XtraEditors.LabelControl()
        Me.lbl2 = New DevExpress.XtraEditors.LabelControl()
        Me.btnClose = New DevExpress.XtraEditors.SimpleButton()
        Me.panelFooter = New System.Windows.Forms.Panel()
        Me.splitContainer = New System.Windows.Forms.SplitContainer()
        CType(Me.fpSem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSem1_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSem2_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.panelTop.SuspendLayout()
        Me.panelFooter.SuspendLayout()
        CType(Me.splitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.splitContainer.Panel1.SuspendLayout()
        Me.splitContainer.Panel2.SuspendLayout()
        Me.splitContainer.SuspendLayout()
        Me.SuspendLayout()
        '
        'fpSem1
        '
        Me.fpSem1.AccessibleDescription = ""
        Me.fpSem1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSem1.FocusRenderer = EnhancedFocusIndicatorRenderer2
        Me.fpSem1.Location = New System.Drawing.Point(14, 70)
        Me.fpSem1.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.fpSem1.MessageBoxCaption = "Spread"
        Me.fpSem1.Name = "fpSem1"
        Me.fpSem1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpSem1_Sheet1})
        Me.fpSem1.Size = New System.Drawing.Size(831, 736)
        Me.fpSem1.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2007
        Me.fpSem1.TabIndex = 0
        '
        'fpSem1_Sheet1
        '
        Me.fpSem1_Sheet1.Reset()
        Me.fpSem1_Sheet1.SheetName = "1학기"
        Me.fpSem1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpSem1_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Default
        Me.fpSem1_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.fpSem1_Sheet1.ColumnFooter.DefaultStyle.Parent = "ColumnFooterEnhanced"
        Me.fpSem1_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.fpSem1_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerEnhanced"
        Me.fpSem1_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.fpSem1_Sheet1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderEnhanced"
        Me.fpSem1_Sheet1.DefaultStyle.Locked = False
        Me.fpSem1_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.fpSem1_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.fpSem1_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.fpSem1_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderEnhanced"
        Me.fpSem1_Sheet1.SheetCornerStyle.Locked = False
        Me.fpSem1_Sheet1.SheetCornerStyle.Parent = "CornerEnhanced"
        Me.fpSem1_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpSem1_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'fpSem2
        '
        Me.fpSem2.AccessibleDescription = ""
        Me.fpSem2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSem2.FocusRenderer = EnhancedFocusIndicatorRenderer2
        Me.fpSem2.Location = New System.Drawing.Point(7, 70)
        Me.fpSem2.Margin = New System.Windows.Forms.Padding(6, 8, 6, 8)
        Me.fpSem2.MessageBoxCaption = "Spread"
        Me.fpSem2.Name = "fpSem2"
        Me.fpSem2.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpSem2_Sheet1})
        Me.fpSem2.Size = New System.Drawing.Size(832, 736)
        Me.fpSem2.Skin = FarPoint.Win.Spread.DefaultSpreadSkins.Office2007
        Me.fpSem2.TabIndex = 0
        '
        'fpSem2_Sheet1
        '
        Me.fpSem2_Sheet1.Reset()
        Me.fpSem2_Sheet1.SheetName = "2학기"
        Me.fpSem2_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpSem2_Sheet1.ActiveSkin = FarPoint.Win.Spread.DefaultSkins.Default
        Me.fpSem2_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.fpSem2_Sheet1.ColumnFooter.DefaultStyle.Parent = "ColumnFooterEnhanced"
        Me.fpSem2_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.fpSem2_Sheet1.ColumnFooterSheetCornerStyle.Parent = "CornerEnhanced"
        Me.fpSem2_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.fpSem2_Sheet1.ColumnHeader.DefaultStyle.Parent = "ColumnHeaderEnhanced"
        Me.fpSem2_Sheet1.DefaultStyle.Locked = False
        Me.fpSem2_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.fpSem2_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.fpSem2_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.fpSem2_Sheet1.RowHeader.DefaultStyle.Parent = "RowHeaderEnhanced"
        Me.fpSem2_Sheet1.SheetCornerStyle.Locked = False
        Me.fpSem2_Sheet1.SheetCornerStyle.Parent = "CornerEnhanced"
        Me.fpSem2_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpSem2_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'panelTop
        '
        Me.panelTop.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.panelTop.Controls.Add(Me.lblTitle)
        Me.panelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.panelTop.Location = New System.Drawing.Point(0, 0)
        Me.panelTop.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.panelTop.Name = "panelTop"
        Me.panelTop.Size = New System.Drawing.Size(1714, 77)
        Me.panelTop.TabIndex = 3
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(36, 15)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(386, 38)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "연간 수업일수 (1·2학기 주별)"
        '
        'lbl1
        '
        Me.lbl1.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lbl1.Appearance.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lbl1.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lbl1.Appearance.Options.UseBackColor = True
        Me.lbl1.Appearance.Options.UseFont = True
        Me.lbl1.Appearance.Options.UseForeColor = True
        Me.lbl1.Appearance.Options.UseTextOptions = True
        Me.lbl1.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lbl1.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lbl1.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lbl1.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl1.Location = New System.Drawing.Point(14, 17)
        Me.lbl1.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(831, 53)
        Me.lbl1.TabIndex = 1
        Me.lbl1.Text = "1학기 수업일수"
        '
        'lbl2
        '
        Me.lbl2.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(235, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lbl2.Appearance.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lbl2.Appearance.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lbl2.Appearance.Options.UseBackColor = True
        Me.lbl2.Appearance.Options.UseFont = True
        Me.lbl2.Appearance.Options.UseForeColor = True
        Me.lbl2.Appearance.Options.UseTextOptions = True
        Me.lbl2.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.lbl2.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        Me.lbl2.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Me.lbl2.Dock = System.Windows.Forms.DockStyle.Top
        Me.lbl2.Location = New System.Drawing.Point(7, 17)
        Me.lbl2.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(832, 53)
        Me.lbl2.TabIndex = 2
        Me.lbl2.Text = "2학기 수업일수"
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.Appearance.BackColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(170, Byte), Integer))
        Me.btnClose.Appearance.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnClose.Appearance.Options.UseBackColor = True
        Me.btnClose.Appearance.Options.UseFont = True
        Me.btnClose.Appearance.Options.UseForeColor = True
        Me.btnClose.Appearance.Options.UseTextOptions = True
        Me.btnClose.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(1497, 20)
        Me.btnClose.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(200, 63)
        Me.btnClose.TabIndex = 0
        Me.btnClose.Text = "닫기"
        '
        'panelFooter
        '
        Me.panelFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.panelFooter.Controls.Add(Me.btnClose)
        Me.panelFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.panelFooter.Location = New System.Drawing.Point(0, 900)
        Me.panelFooter.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.panelFooter.Name = "panelFooter"
        Me.panelFooter.Size = New System.Drawing.Size(1714, 100)
        Me.panelFooter.TabIndex = 4
        '
        'splitContainer
        '
        Me.splitContainer.BackColor = System.Drawing.Color.White
        Me.splitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.splitContainer.Location = New System.Drawing.Point(0, 77)
        Me.splitContainer.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.splitContainer.Name = "splitContainer"
        '
        'splitContainer.Panel1
        '
        Me.splitContainer.Panel1.Controls.Add(Me.fpSem1)
        Me.splitContainer.Panel1.Controls.Add(Me.lbl1)
        Me.splitContainer.Panel1.Padding = New System.Windows.Forms.Padding(14, 17, 7, 17)
        '
        'splitContainer.Panel2
        '
        Me.splitContainer.Panel2.Controls.Add(Me.fpSem2)
        Me.splitContainer.Panel2.Controls.Add(Me.lbl2)
        Me.splitContainer.Panel2.Padding = New System.Windows.Forms.Padding(7, 17, 14, 17)
        Me.splitContainer.Size = New System.Drawing.Size(1714, 823)
        Me.splitContainer.SplitterDistance = 852
        Me.splitContainer.SplitterWidth = 9
        Me.splitContainer.TabIndex = 2
        '
        'SchoolDaysStats2Form
        '
        Me.AcceptButton = Me.btnClose
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(1714, 1000)
        Me.Controls.Add(Me.splitContainer)
        Me.Controls.Add(Me.panelFooter)
        Me.Controls.Add(Me.panelTop)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Margin = New System.Windows.Forms.Padding(4, 5, 4, 5)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SchoolDaysStats2Form"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "연간 수업일수 (1·2학기 주별)"
        CType(Me.fpSem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSem1_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSem2_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.panelTop.ResumeLayout(False)
        Me.panelTop.PerformLayout()
        Me.panelFooter.ResumeLayout(False)
        Me.splitContainer.Panel1.ResumeLayout(False)
        Me.splitContainer.Panel2.ResumeLayout(False)
        CType(Me.splitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.splitContainer.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Private WithEvents fpSem1 As FarPoint.Win.Spread.FpSpread
    Private fpSem1_Sheet1 As FarPoint.Win.Spread.SheetView
    Private WithEvents fpSem2 As FarPoint.Win.Spread.FpSpread
    Private fpSem2_Sheet1 As FarPoint.Win.Spread.SheetView
    Private panelTop As Panel
    Private lblTitle As Label
    Private lbl1 As LabelControl
    Private lbl2 As LabelControl
    Private WithEvents btnClose As SimpleButton
    Private panelFooter As Panel
    Private splitContainer As SplitContainer
End Class
End Namespace
