Namespace Forms
    Partial Class FooterContentManageForm
        Inherits EduXtraForm

        Private components As System.ComponentModel.IContainer = Nothing

        Friend WithEvents headerPanel As System.Windows.Forms.Panel
        Friend WithEvents lblTitle As System.Windows.Forms.Label
        Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
        Friend WithEvents lblCatHint As System.Windows.Forms.Label
        Friend WithEvents infoPanel As System.Windows.Forms.Panel
        Friend WithEvents lblInfo As System.Windows.Forms.Label
        Friend WithEvents fpGrid As FarPoint.Win.Spread.FpSpread
        Friend WithEvents fpGrid_Sheet1 As FarPoint.Win.Spread.SheetView
        Friend WithEvents footerPanel As System.Windows.Forms.Panel
        Friend WithEvents btnAddRow As System.Windows.Forms.Button
        Friend WithEvents btnDelRow As System.Windows.Forms.Button
        Friend WithEvents btnSave As System.Windows.Forms.Button
        Friend WithEvents lblStatus As System.Windows.Forms.Label

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing AndAlso components IsNot Nothing Then components.Dispose()
            MyBase.Dispose(disposing)
        End Sub

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.lblTitle = New System.Windows.Forms.Label()
            Me.cmbCategory = New System.Windows.Forms.ComboBox()
            Me.lblCatHint = New System.Windows.Forms.Label()
            Me.infoPanel = New System.Windows.Forms.Panel()
            Me.lblInfo = New System.Windows.Forms.Label()
            Me.fpGrid = New FarPoint.Win.Spread.FpSpread()
            Me.fpGrid_Sheet1 = New FarPoint.Win.Spread.SheetView()
            Me.footerPanel = New System.Windows.Forms.Panel()
            Me.btnAddRow = New System.Windows.Forms.Button()
            Me.btnDelRow = New System.Windows.Forms.Button()
            Me.btnSave = New System.Windows.Forms.Button()
            Me.lblStatus = New System.Windows.Forms.Label()
            Me.headerPanel.SuspendLayout()
            Me.infoPanel.SuspendLayout()
            CType(Me.fpGrid, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.fpGrid_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.footerPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'headerPanel
            '
            Me.headerPanel.BackColor = EasyEduColors.HeaderBg
            Me.headerPanel.Controls.Add(Me.lblCatHint)
            Me.headerPanel.Controls.Add(Me.cmbCategory)
            Me.headerPanel.Controls.Add(Me.lblTitle)
            Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.headerPanel.Location = New System.Drawing.Point(0, 0)
            Me.headerPanel.Name = "headerPanel"
            Me.headerPanel.Size = New System.Drawing.Size(1150, 52)
            Me.headerPanel.TabIndex = 0
            '
            'lblTitle
            '
            Me.lblTitle.AutoSize = True
            Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0F, System.Drawing.FontStyle.Bold)
            Me.lblTitle.ForeColor = System.Drawing.Color.White
            Me.lblTitle.Location = New System.Drawing.Point(20, 12)
            Me.lblTitle.Name = "lblTitle"
            Me.lblTitle.Text = "주간학습 특별콘텐츠 관리"
            Me.lblTitle.TabIndex = 0
            '
            'cmbCategory
            '
            Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cmbCategory.Font = New System.Drawing.Font("맑은 고딕", 11.0F, System.Drawing.FontStyle.Bold)
            Me.cmbCategory.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.cmbCategory.Location = New System.Drawing.Point(950, 11)
            Me.cmbCategory.Name = "cmbCategory"
            Me.cmbCategory.Size = New System.Drawing.Size(170, 30)
            Me.cmbCategory.TabIndex = 1
            '
            'lblCatHint
            '
            Me.lblCatHint.AutoSize = True
            Me.lblCatHint.Font = New System.Drawing.Font("맑은 고딕", 9.5F, System.Drawing.FontStyle.Bold)
            Me.lblCatHint.ForeColor = System.Drawing.Color.FromArgb(220, 235, 250)
            Me.lblCatHint.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.lblCatHint.Location = New System.Drawing.Point(868, 17)
            Me.lblCatHint.Name = "lblCatHint"
            Me.lblCatHint.Text = "분류"
            Me.lblCatHint.TabIndex = 2
            '
            'infoPanel
            '
            Me.infoPanel.BackColor = System.Drawing.Color.FromArgb(248, 250, 253)
            Me.infoPanel.Controls.Add(Me.lblInfo)
            Me.infoPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.infoPanel.Location = New System.Drawing.Point(0, 62)
            Me.infoPanel.Name = "infoPanel"
            Me.infoPanel.Size = New System.Drawing.Size(1150, 38)
            Me.infoPanel.TabIndex = 1
            '
            'lblInfo
            '
            Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
            Me.lblInfo.Font = New System.Drawing.Font("맑은 고딕", 9.0F)
            Me.lblInfo.ForeColor = System.Drawing.Color.FromArgb(90, 100, 110)
            Me.lblInfo.Location = New System.Drawing.Point(0, 0)
            Me.lblInfo.Name = "lblInfo"
            Me.lblInfo.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
            Me.lblInfo.Text = "주간학습안내 하단에 매주 순서대로 표시됩니다. 명언은 '제목(인물)'과 '내용'을 함께 입력하면 2줄로 나옵니다."
            Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.lblInfo.TabIndex = 0
            '
            'fpGrid
            '
            Me.fpGrid.BackColor = System.Drawing.Color.White
            Me.fpGrid.Dock = System.Windows.Forms.DockStyle.Fill
            Me.fpGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.fpGrid.Location = New System.Drawing.Point(0, 100)
            Me.fpGrid.Name = "fpGrid"
            Me.fpGrid.Size = New System.Drawing.Size(1150, 608)
            Me.fpGrid.TabIndex = 2
            '
            'fpGrid_Sheet1
            '
            Me.fpGrid_Sheet1.Reset()
            Me.fpGrid_Sheet1.SheetName = "Sheet1"
            Me.fpGrid_Sheet1.ColumnCount = 3
            Me.fpGrid_Sheet1.RowCount = 0
            Me.fpGrid_Sheet1.ColumnHeader.Visible = True
            Me.fpGrid_Sheet1.RowHeader.Visible = False
            Me.fpGrid_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
            Me.fpGrid_Sheet1.Columns(0).Label = "순서"
            Me.fpGrid_Sheet1.Columns(0).Width = 50.0F
            Me.fpGrid_Sheet1.Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            Me.fpGrid_Sheet1.Columns(0).Locked = True
            Me.fpGrid_Sheet1.Columns(1).Label = "내용"
            Me.fpGrid_Sheet1.Columns(1).Width = 470.0F
            Me.fpGrid_Sheet1.Columns(2).Label = "제목·출처"
            Me.fpGrid_Sheet1.Columns(2).Width = 215.0F
            Me.fpGrid_Sheet1.ColumnHeader.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Bold)
            Me.fpGrid_Sheet1.ColumnHeader.DefaultStyle.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.fpGrid_Sheet1.ColumnHeader.DefaultStyle.ForeColor = System.Drawing.Color.White
            Me.fpGrid_Sheet1.ColumnHeader.DefaultStyle.HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
            Me.fpGrid_Sheet1.ColumnHeader.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Me.fpGrid_Sheet1.ColumnHeader.Rows(0).Height = 30.0F
            Me.fpGrid_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
            Me.fpGrid_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            Me.fpGrid.Sheets.Clear()
            Me.fpGrid.Sheets.Add(Me.fpGrid_Sheet1)
            '
            'footerPanel
            '
            Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(50, 50, 55)
            Me.footerPanel.Controls.Add(Me.btnSave)
            Me.footerPanel.Controls.Add(Me.btnDelRow)
            Me.footerPanel.Controls.Add(Me.btnAddRow)
            Me.footerPanel.Controls.Add(Me.lblStatus)
            Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.footerPanel.Location = New System.Drawing.Point(0, 708)
            Me.footerPanel.Name = "footerPanel"
            Me.footerPanel.Size = New System.Drawing.Size(1150, 52)
            Me.footerPanel.TabIndex = 3
            '
            'lblStatus
            '
            Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 9.0F)
            Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(200, 200, 200)
            Me.lblStatus.Location = New System.Drawing.Point(16, 0)
            Me.lblStatus.Name = "lblStatus"
            Me.lblStatus.Size = New System.Drawing.Size(330, 52)
            Me.lblStatus.Text = ""
            Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.lblStatus.TabIndex = 0
            '
            'btnAddRow
            '
            Me.btnAddRow.BackColor = System.Drawing.Color.FromArgb(52, 152, 219)
            Me.btnAddRow.FlatAppearance.BorderSize = 0
            Me.btnAddRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnAddRow.Font = New System.Drawing.Font("맑은 고딕", 9.0F, System.Drawing.FontStyle.Bold)
            Me.btnAddRow.ForeColor = System.Drawing.Color.White
            Me.btnAddRow.Location = New System.Drawing.Point(555, 9)
            Me.btnAddRow.Name = "btnAddRow"
            Me.btnAddRow.Size = New System.Drawing.Size(90, 34)
            Me.btnAddRow.Text = "행 추가"
            Me.btnAddRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnAddRow.UseVisualStyleBackColor = False
            Me.btnAddRow.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnAddRow.TabIndex = 1
            '
            'btnDelRow
            '
            Me.btnDelRow.BackColor = System.Drawing.Color.FromArgb(192, 80, 70)
            Me.btnDelRow.FlatAppearance.BorderSize = 0
            Me.btnDelRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnDelRow.Font = New System.Drawing.Font("맑은 고딕", 9.0F, System.Drawing.FontStyle.Bold)
            Me.btnDelRow.ForeColor = System.Drawing.Color.White
            Me.btnDelRow.Location = New System.Drawing.Point(653, 9)
            Me.btnDelRow.Name = "btnDelRow"
            Me.btnDelRow.Size = New System.Drawing.Size(90, 34)
            Me.btnDelRow.Text = "행 삭제"
            Me.btnDelRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnDelRow.UseVisualStyleBackColor = False
            Me.btnDelRow.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnDelRow.TabIndex = 2
            '
            'btnSave
            '
            Me.btnSave.BackColor = System.Drawing.Color.FromArgb(46, 160, 120)
            Me.btnSave.FlatAppearance.BorderSize = 0
            Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.5F, System.Drawing.FontStyle.Bold)
            Me.btnSave.ForeColor = System.Drawing.Color.White
            Me.btnSave.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnSave.Location = New System.Drawing.Point(1026, 9)
            Me.btnSave.Name = "btnSave"
            Me.btnSave.Size = New System.Drawing.Size(108, 34)
            Me.btnSave.Text = "저장"
            Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnSave.UseVisualStyleBackColor = False
            Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnSave.TabIndex = 3
            '
            'FooterContentManageForm
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.BackColor = System.Drawing.Color.White
            Me.ClientSize = New System.Drawing.Size(1150, 760)
            Me.Controls.Add(Me.fpGrid)
            Me.Controls.Add(Me.footerPanel)
            Me.Controls.Add(Me.infoPanel)
            Me.Controls.Add(Me.headerPanel)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "FooterContentManageForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "주간학습 특별콘텐츠 관리"
            Me.headerPanel.ResumeLayout(False)
            Me.headerPanel.PerformLayout()
            Me.infoPanel.ResumeLayout(False)
            CType(Me.fpGrid, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.fpGrid_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.footerPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub
    End Class
End Namespace
