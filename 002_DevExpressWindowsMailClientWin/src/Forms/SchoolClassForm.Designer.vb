Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SchoolClassForm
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
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.filterPanel = New System.Windows.Forms.Panel()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.lblClassCount = New System.Windows.Forms.Label()
        Me.gridPanel = New System.Windows.Forms.Panel()
        Me.fp1 = New FarPoint.Win.Spread.FpSpread()
        Me.fp1_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.btnQuery = New System.Windows.Forms.Button()
        Me.btnJeondamDetail = New System.Windows.Forms.Button()
        Me.btnHistory = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.lblLastSave = New System.Windows.Forms.Label()
        Me.headerPanel.SuspendLayout()
        Me.filterPanel.SuspendLayout()
        Me.gridPanel.SuspendLayout()
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.toolbarPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.btnHwp)
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1000, 52)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.AutoSize = True
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(12, 12)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(230, 30)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "학반 / 전담 / 비교과"
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.White
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 7.0!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(171, Byte), Integer), CType(CType(226, Byte), Integer))
        Me.btnHwp.Location = New System.Drawing.Point(946, 4)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(44, 44)
        Me.btnHwp.TabIndex = 1
        Me.btnHwp.Text = "HWP" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "출력"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = False
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'filterPanel
        '
        Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.filterPanel.Controls.Add(Me.lblClassCount)
        Me.filterPanel.Controls.Add(Me.lblSchool)
        Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.filterPanel.Location = New System.Drawing.Point(0, 62)
        Me.filterPanel.Name = "filterPanel"
        Me.filterPanel.Size = New System.Drawing.Size(1000, 50)
        Me.filterPanel.TabIndex = 1
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblSchool.Location = New System.Drawing.Point(12, 14)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Size = New System.Drawing.Size(80, 21)
        Me.lblSchool.TabIndex = 0
        Me.lblSchool.Text = ""
        '
        'lblClassCount
        '
        Me.lblClassCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblClassCount.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblClassCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(55, Byte), Integer))
        Me.lblClassCount.Location = New System.Drawing.Point(500, 14)
        Me.lblClassCount.Name = "lblClassCount"
        Me.lblClassCount.Size = New System.Drawing.Size(488, 22)
        Me.lblClassCount.TabIndex = 1
        Me.lblClassCount.Text = ""
        Me.lblClassCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'gridPanel
        '
        Me.gridPanel.BackColor = System.Drawing.Color.White
        Me.gridPanel.Controls.Add(Me.fp1)
        Me.gridPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridPanel.Location = New System.Drawing.Point(0, 112)
        Me.gridPanel.Name = "gridPanel"
        Me.gridPanel.Size = New System.Drawing.Size(1000, 394)
        Me.gridPanel.TabIndex = 2
        '
        'fp1
        '
        Me.fp1.AccessibleDescription = "fp1, Sheet1"
        Me.fp1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fp1.Location = New System.Drawing.Point(0, 0)
        Me.fp1.Name = "fp1"
        Me.fp1.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fp1_Sheet1})
        Me.fp1.Size = New System.Drawing.Size(1000, 394)
        Me.fp1.TabIndex = 0
        '
        'fp1_Sheet1
        '
        Me.fp1_Sheet1.Reset()
        Me.fp1_Sheet1.SheetName = "Sheet1"
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.toolbarPanel.Controls.Add(Me.btnSave)
        Me.toolbarPanel.Controls.Add(Me.btnClose)
        Me.toolbarPanel.Controls.Add(Me.btnQuery)
        Me.toolbarPanel.Controls.Add(Me.btnJeondamDetail)
        Me.toolbarPanel.Controls.Add(Me.btnHistory)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 506)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1000, 44)
        Me.toolbarPanel.TabIndex = 3
        '
        'btnQuery
        '
        Me.btnQuery.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnQuery.FlatAppearance.BorderSize = 0
        Me.btnQuery.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnQuery.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnQuery.ForeColor = System.Drawing.Color.White
        Me.btnQuery.Location = New System.Drawing.Point(10, 7)
        Me.btnQuery.Name = "btnQuery"
        Me.btnQuery.Size = New System.Drawing.Size(66, 30)
        Me.btnQuery.TabIndex = 0
        Me.btnQuery.Text = "조회"
        Me.btnQuery.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnQuery.UseVisualStyleBackColor = False
        Me.btnQuery.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnJeondamDetail
        '
        Me.btnJeondamDetail.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(102, Byte), Integer), CType(CType(164, Byte), Integer))
        Me.btnJeondamDetail.FlatAppearance.BorderSize = 0
        Me.btnJeondamDetail.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnJeondamDetail.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnJeondamDetail.ForeColor = System.Drawing.Color.White
        Me.btnJeondamDetail.Location = New System.Drawing.Point(86, 7)
        Me.btnJeondamDetail.Name = "btnJeondamDetail"
        Me.btnJeondamDetail.Size = New System.Drawing.Size(160, 30)
        Me.btnJeondamDetail.TabIndex = 5
        Me.btnJeondamDetail.Text = "전담 상세 (과목·시수)"
        Me.btnJeondamDetail.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnJeondamDetail.UseVisualStyleBackColor = False
        Me.btnJeondamDetail.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnHistory
        '
        Me.btnHistory.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.btnHistory.FlatAppearance.BorderSize = 0
        Me.btnHistory.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHistory.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnHistory.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(72, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnHistory.Location = New System.Drawing.Point(252, 7)
        Me.btnHistory.Name = "btnHistory"
        Me.btnHistory.Size = New System.Drawing.Size(100, 30)
        Me.btnHistory.TabIndex = 6
        Me.btnHistory.Text = "저장 이력"
        Me.btnHistory.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHistory.UseVisualStyleBackColor = False
        Me.btnHistory.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(844, 7)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(66, 30)
        Me.btnSave.TabIndex = 1
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(920, 7)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(66, 30)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(45, Byte), Integer), CType(CType(55, Byte), Integer), CType(CType(72, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblLastSave)
        Me.footerPanel.Controls.Add(Me.lblNotice)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 550)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1000, 30)
        Me.footerPanel.TabIndex = 4
        '
        'lblNotice
        '
        Me.lblNotice.AutoSize = False
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblNotice.Location = New System.Drawing.Point(8, 0)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Padding = New System.Windows.Forms.Padding(0, 6, 0, 0)
        Me.lblNotice.Size = New System.Drawing.Size(600, 30)
        Me.lblNotice.TabIndex = 0
        Me.lblNotice.Text = "* 등록된 학반만 상호 연동되며 전체 통계에 포함됩니다.   " & _
    "* 외부강사는 비교과 칸에 「비-통기타강사」처럼 적으세요(수업은 비교과행사에서 날짜로)." & _
    ""
        '
        'lblLastSave
        '
        Me.lblLastSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblLastSave.AutoSize = False
        Me.lblLastSave.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Regular)
        Me.lblLastSave.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(215, Byte), Integer))
        Me.lblLastSave.Location = New System.Drawing.Point(610, 0)
        Me.lblLastSave.Name = "lblLastSave"
        Me.lblLastSave.Padding = New System.Windows.Forms.Padding(0, 6, 8, 0)
        Me.lblLastSave.Size = New System.Drawing.Size(382, 30)
        Me.lblLastSave.TabIndex = 1
        Me.lblLastSave.Text = ""
        Me.lblLastSave.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'SchoolClassForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ClientSize = New System.Drawing.Size(975, 638)
        Me.Controls.Add(Me.gridPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.filterPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Name = "SchoolClassForm"
        Me.Text = "학반 / 전담 / 비교과"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.filterPanel.ResumeLayout(False)
        Me.filterPanel.PerformLayout()
        Me.gridPanel.ResumeLayout(False)
        CType(Me.fp1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.toolbarPanel.ResumeLayout(False)
        Me.footerPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents btnHwp As System.Windows.Forms.Button
    Friend WithEvents filterPanel As System.Windows.Forms.Panel
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents lblClassCount As System.Windows.Forms.Label
    Friend WithEvents gridPanel As System.Windows.Forms.Panel
    Friend WithEvents fp1 As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fp1_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents toolbarPanel As System.Windows.Forms.Panel
    Friend WithEvents btnQuery As System.Windows.Forms.Button
    Friend WithEvents btnJeondamDetail As System.Windows.Forms.Button
    Friend WithEvents btnHistory As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents footerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblNotice As System.Windows.Forms.Label
    Friend WithEvents lblLastSave As System.Windows.Forms.Label
End Class
End Namespace
