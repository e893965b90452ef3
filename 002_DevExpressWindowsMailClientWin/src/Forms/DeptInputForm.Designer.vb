Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DeptInputForm
    Inherits EduXtraForm

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer = Nothing

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너에 필요합니다.
    'Windows Form 디자이너를 사용하여 수정할 수 있습니다.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.infoPanel = New System.Windows.Forms.Panel()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblYear = New System.Windows.Forms.Label()
        Me.gridHost = New System.Windows.Forms.Panel()
        Me.fpDept = New FarPoint.Win.Spread.FpSpread()
        Me.fpDept_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.lblNote = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.headerPanel.SuspendLayout()
        Me.infoPanel.SuspendLayout()
        Me.gridHost.SuspendLayout()
        CType(Me.fpDept, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpDept_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.btnLoad)
        Me.headerPanel.Controls.Add(Me.lblSubtitle)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1050, 82)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(26, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "학교 업무 부서 목록"
        Me.lblTitle.TabIndex = 0
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lblSubtitle.Location = New System.Drawing.Point(28, 52)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = "우리 학교 부서 전체 — 학교·학년 행사의 담당 부서를 고를 때 씁니다 (저장은 교무·연구 담당)"
        Me.lblSubtitle.TabIndex = 1
        '
        'btnLoad
        '
        Me.btnLoad.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnLoad.BackColor = System.Drawing.Color.White
        Me.btnLoad.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnLoad.FlatAppearance.BorderSize = 0
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoad.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnLoad.Location = New System.Drawing.Point(922, 24)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(104, 36)
        Me.btnLoad.TabIndex = 2
        Me.btnLoad.Text = "🔄  조회"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoad.UseVisualStyleBackColor = False
        Me.btnLoad.Visible = False
        '
        'infoPanel
        '
        Me.infoPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.infoPanel.Controls.Add(Me.lblYear)
        Me.infoPanel.Controls.Add(Me.lblSchool)
        Me.infoPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.infoPanel.Location = New System.Drawing.Point(0, 82)
        Me.infoPanel.Name = "infoPanel"
        Me.infoPanel.Size = New System.Drawing.Size(1050, 58)
        Me.infoPanel.TabIndex = 1
        Me.infoPanel.Visible = False
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblSchool.ForeColor = System.Drawing.Color.White
        Me.lblSchool.Location = New System.Drawing.Point(24, 12)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Padding = New System.Windows.Forms.Padding(14, 7, 14, 7)
        Me.lblSchool.Text = "🏫  {학교명} 업무부서"
        Me.lblSchool.TabIndex = 0
        '
        'lblYear
        '
        Me.lblYear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblYear.AutoSize = True
        Me.lblYear.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblYear.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblYear.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.lblYear.Location = New System.Drawing.Point(892, 12)
        Me.lblYear.Name = "lblYear"
        Me.lblYear.Padding = New System.Windows.Forms.Padding(14, 7, 14, 7)
        Me.lblYear.Text = "📅  {학년도} 학년도"
        Me.lblYear.TabIndex = 1
        '
        'gridHost
        '
        Me.gridHost.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.gridHost.Controls.Add(Me.fpDept)
        Me.gridHost.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridHost.Location = New System.Drawing.Point(0, 140)
        Me.gridHost.Name = "gridHost"
        Me.gridHost.Padding = New System.Windows.Forms.Padding(18, 6, 18, 8)
        Me.gridHost.Size = New System.Drawing.Size(1050, 552)
        Me.gridHost.TabIndex = 2
        '
        'fpDept
        '
        Me.fpDept.AccessibleDescription = "fpDept"
        Me.fpDept.BackColor = System.Drawing.Color.White
        Me.fpDept.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpDept.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpDept.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpDept.Name = "fpDept"
        Me.fpDept.TabIndex = 0
        '
        'fpDept_Sheet1
        '
        Me.fpDept_Sheet1.Reset()
        Me.fpDept_Sheet1.SheetName = "Sheet1"
        Me.fpDept_Sheet1.RowCount = 21
        Me.fpDept_Sheet1.ColumnCount = 3
        Me.fpDept_Sheet1.FrozenRowCount = 1
        Me.fpDept_Sheet1.ColumnHeader.Visible = False
        Me.fpDept_Sheet1.RowHeader.Visible = False
        Me.fpDept_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpDept_Sheet1.Columns(0).Width = 40.0!
        Me.fpDept_Sheet1.Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpDept_Sheet1.Columns(0).Locked = True
        Me.fpDept_Sheet1.Columns(1).Width = 300.0!
        Me.fpDept_Sheet1.Columns(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpDept_Sheet1.Columns(2).Width = 200.0!
        Me.fpDept_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.fpDept_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpDept.Sheets.Clear()
        Me.fpDept.Sheets.Add(Me.fpDept_Sheet1)
        '
        'lblNote
        '
        Me.lblNote.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblNote.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblNote.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblNote.Location = New System.Drawing.Point(0, 692)
        Me.lblNote.Name = "lblNote"
        Me.lblNote.Padding = New System.Windows.Forms.Padding(20, 0, 0, 0)
        Me.lblNote.Size = New System.Drawing.Size(1050, 30)
        Me.lblNote.TabIndex = 3
        Me.lblNote.Text = "* 여기 적은 부서가 학교·학년행사 입력의 담당 부서 목록으로 나옵니다. 내 부서를 고르는 곳이 아니라 학교 전체 목록입니다."
        Me.lblNote.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.btnSave)
        Me.footerPanel.Controls.Add(Me.lblStatus)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 722)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1050, 58)
        Me.footerPanel.TabIndex = 4
        '
        'lblStatus
        '
        Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(124, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(22, 0)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(600, 58)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = ""
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(906, 10)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(122, 40)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "💾  저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'DeptInputForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(245, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(600, 624)
        Me.Controls.Add(Me.gridHost)
        Me.Controls.Add(Me.lblNote)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.infoPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "DeptInputForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "학교 업무 부서 목록"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.infoPanel.ResumeLayout(False)
        Me.infoPanel.PerformLayout()
        Me.gridHost.ResumeLayout(False)
        CType(Me.fpDept, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpDept_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents btnLoad As System.Windows.Forms.Button
    Friend WithEvents infoPanel As System.Windows.Forms.Panel
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblYear As System.Windows.Forms.Label
    Friend WithEvents gridHost As System.Windows.Forms.Panel
    Friend WithEvents fpDept As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpDept_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblNote As System.Windows.Forms.Label
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnSave As System.Windows.Forms.Button

End Class
End Namespace
