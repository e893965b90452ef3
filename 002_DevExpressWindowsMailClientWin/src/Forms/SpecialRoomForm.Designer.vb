Namespace Forms
Partial Class SpecialRoomForm
    Inherits EduXtraForm

    Friend WithEvents headerPanel As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSubtitle As Label
    Friend WithEvents btnLoad As Button
    Friend WithEvents gridHost As Panel
    Friend WithEvents fpRoom As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpRoom_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblNote As Label
    Friend WithEvents footerPanel As Panel
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnSave As Button

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.gridHost = New System.Windows.Forms.Panel()
        Me.fpRoom = New FarPoint.Win.Spread.FpSpread()
        Me.fpRoom_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.gridHost.SuspendLayout()
        CType(Me.fpRoom, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpRoom_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnLoad)
        Me.headerPanel.Controls.Add(Me.lblSubtitle)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(640, 82)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(26, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "특별실 등록"
        Me.lblTitle.TabIndex = 0
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lblSubtitle.Location = New System.Drawing.Point(28, 52)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = "우리 학교 특별실과 동시사용 수"
        Me.lblSubtitle.TabIndex = 1
        '
        'btnLoad
        '
        Me.btnLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoad.BackColor = System.Drawing.Color.White
        Me.btnLoad.FlatAppearance.BorderSize = 0
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoad.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnLoad.Location = New System.Drawing.Point(512, 24)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(104, 36)
        Me.btnLoad.TabIndex = 2
        Me.btnLoad.Text = "🔄  조회"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoad.UseVisualStyleBackColor = False
        Me.btnLoad.Visible = False
        Me.btnLoad.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'gridHost
        '
        Me.gridHost.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.gridHost.Controls.Add(Me.fpRoom)
        Me.gridHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridHost.Location = New System.Drawing.Point(0, 82)
        Me.gridHost.Name = "gridHost"
        Me.gridHost.Padding = New System.Windows.Forms.Padding(18, 6, 18, 8)
        Me.gridHost.Size = New System.Drawing.Size(640, 454)
        Me.gridHost.TabIndex = 1
        '
        'fpRoom
        '
        Me.fpRoom.AccessibleDescription = "fpRoom"
        Me.fpRoom.BackColor = System.Drawing.Color.White
        Me.fpRoom.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpRoom.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpRoom.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpRoom.Name = "fpRoom"
        Me.fpRoom.TabIndex = 0
        '
        'fpRoom_Sheet1
        '
        Me.fpRoom_Sheet1.Reset()
        Me.fpRoom_Sheet1.SheetName = "Sheet1"
        Me.fpRoom_Sheet1.RowCount = 21
        Me.fpRoom_Sheet1.ColumnCount = 4
        Me.fpRoom_Sheet1.FrozenRowCount = 1
        Me.fpRoom_Sheet1.ColumnHeader.Visible = False
        Me.fpRoom_Sheet1.RowHeader.Visible = False
        Me.fpRoom_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        '
        'SheetView.Columns
        '
        Me.fpRoom_Sheet1.Columns(0).Width = 50.0!
        Me.fpRoom_Sheet1.Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpRoom_Sheet1.Columns(0).Locked = True
        Me.fpRoom_Sheet1.Columns(1).Width = 230.0!
        Me.fpRoom_Sheet1.Columns(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpRoom_Sheet1.Columns(2).Width = 130.0!
        Me.fpRoom_Sheet1.Columns(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpRoom_Sheet1.Columns(3).Width = 180.0!
        '
        'SheetView.DefaultStyle
        '
        Me.fpRoom_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.fpRoom_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        '
        'fpRoom
        '
        Me.fpRoom.Sheets.Clear()
        Me.fpRoom.Sheets.Add(Me.fpRoom_Sheet1)
        '
        'lblNote
        '
        Me.lblNote.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblNote.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblNote.Location = New System.Drawing.Point(0, 536)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.lblNote.Size = New System.Drawing.Size(640, 30)
        Me.lblNote.TabIndex = 2
        Me.lblNote.Text = "* 동시사용: 같은 시간에 이 특별실을 함께 쓸 수 있는 학급 수입니다. (배정 초과 시 경고)"
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnSave)
        Me.footerPanel.Controls.Add(Me.lblStatus)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 566)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(640, 58)
        Me.footerPanel.TabIndex = 3
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(22, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(440, 58)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = ""
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(496, 10)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(122, 40)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "💾  저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'SpecialRoomForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(640, 624)
        Me.Controls.Add(Me.gridHost)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SpecialRoomForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "특별실 등록"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.gridHost.ResumeLayout(False)
        CType(Me.fpRoom, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpRoom_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
