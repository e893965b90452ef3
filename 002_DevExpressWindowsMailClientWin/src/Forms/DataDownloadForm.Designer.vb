Namespace Forms
Partial Class DataDownloadForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.mainPanel = New System.Windows.Forms.Panel()
        Me.gradePanel = New System.Windows.Forms.Panel()
        Me.lblGradeTitle = New System.Windows.Forms.Label()
        Me.btnScopeOurs = New System.Windows.Forms.Button()
        Me.btnScopeAll = New System.Windows.Forms.Button()
        Me.btnHakki1 = New System.Windows.Forms.Button()
        Me.btnHakki2 = New System.Windows.Forms.Button()
        Me.fpShare = New FarPoint.Win.Spread.FpSpread()
        Me.fpShare_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.lblApplyWarn = New System.Windows.Forms.Label()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.statusLabel = New System.Windows.Forms.Label()
        Me.progressBar = New System.Windows.Forms.ProgressBar()
        Me.headerPanel.SuspendLayout()
        Me.gradePanel.SuspendLayout()
        CType(Me.fpShare, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpShare_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = Global.DevExpress.WindowsMailClient.Win.LanleNixColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(900, 52)
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(20, 0)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(700, 52)
        Me.headerLabel.Text = "자료 다운로드"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'mainPanel
        '
        Me.mainPanel.AutoScroll = True
        Me.mainPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.mainPanel.Controls.Add(Me.gradePanel)
        Me.mainPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainPanel.Name = "mainPanel"
        Me.mainPanel.Padding = New System.Windows.Forms.Padding(15)
        '
        'gradePanel  (학년자료 다운로드)
        '
        Me.gradePanel.BackColor = System.Drawing.Color.White
        Me.gradePanel.Controls.Add(Me.lblGradeTitle)
        Me.gradePanel.Controls.Add(Me.btnScopeOurs)
        Me.gradePanel.Controls.Add(Me.btnScopeAll)
        Me.gradePanel.Controls.Add(Me.btnHakki1)
        Me.gradePanel.Controls.Add(Me.btnHakki2)
        Me.gradePanel.Controls.Add(Me.fpShare)
        Me.gradePanel.Controls.Add(Me.lblApplyWarn)
        Me.gradePanel.Controls.Add(Me.btnApply)
        Me.gradePanel.Location = New System.Drawing.Point(15, 100)
        Me.gradePanel.Name = "gradePanel"
        Me.gradePanel.Size = New System.Drawing.Size(860, 368)
        '
        'lblGradeTitle
        '
        Me.lblGradeTitle.AutoSize = True
        Me.lblGradeTitle.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblGradeTitle.Location = New System.Drawing.Point(12, 10)
        Me.lblGradeTitle.Name = "lblGradeTitle"
        Me.lblGradeTitle.Text = "■ 학년자료 다운로드 — 진도 공유 받기"
        '
        'btnScopeOurs  (진도 공유 토글: [우리학교][다른학교(전국)], 기본 ON = 우리학교)
        '
        Me.btnScopeOurs.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnScopeOurs.FlatAppearance.BorderSize = 0
        Me.btnScopeOurs.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnScopeOurs.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnScopeOurs.ForeColor = System.Drawing.Color.White
        Me.btnScopeOurs.Location = New System.Drawing.Point(14, 46)
        Me.btnScopeOurs.Name = "btnScopeOurs"
        Me.btnScopeOurs.Size = New System.Drawing.Size(126, 34)
        Me.btnScopeOurs.Text = "우리학교"
        Me.btnScopeOurs.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnScopeOurs.UseVisualStyleBackColor = False
        Me.btnScopeOurs.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnScopeAll
        '
        Me.btnScopeAll.BackColor = System.Drawing.Color.White
        Me.btnScopeAll.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnScopeAll.FlatAppearance.BorderSize = 1
        Me.btnScopeAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnScopeAll.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnScopeAll.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnScopeAll.Location = New System.Drawing.Point(142, 46)
        Me.btnScopeAll.Name = "btnScopeAll"
        Me.btnScopeAll.Size = New System.Drawing.Size(158, 34)
        Me.btnScopeAll.Text = "다른학교(전국)"
        Me.btnScopeAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnScopeAll.UseVisualStyleBackColor = False
        Me.btnScopeAll.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnHakki1  (학기 토글, 기본 1학기)
        '
        Me.btnHakki1.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnHakki1.FlatAppearance.BorderSize = 0
        Me.btnHakki1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHakki1.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnHakki1.ForeColor = System.Drawing.Color.White
        Me.btnHakki1.Location = New System.Drawing.Point(330, 46)
        Me.btnHakki1.Name = "btnHakki1"
        Me.btnHakki1.Size = New System.Drawing.Size(96, 34)
        Me.btnHakki1.Text = "1학기"
        Me.btnHakki1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHakki1.UseVisualStyleBackColor = False
        Me.btnHakki1.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnHakki2
        '
        Me.btnHakki2.BackColor = System.Drawing.Color.White
        Me.btnHakki2.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(190, Byte), Integer), CType(CType(200, Byte), Integer))
        Me.btnHakki2.FlatAppearance.BorderSize = 1
        Me.btnHakki2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHakki2.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnHakki2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnHakki2.Location = New System.Drawing.Point(428, 46)
        Me.btnHakki2.Name = "btnHakki2"
        Me.btnHakki2.Size = New System.Drawing.Size(96, 34)
        Me.btnHakki2.Text = "2학기"
        Me.btnHakki2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHakki2.UseVisualStyleBackColor = False
        Me.btnHakki2.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'fpShare  (동학년 진도 공유 목록 — FarPoint FpSpread, 1행 1과목)
        '
        Me.fpShare.BackColor = System.Drawing.Color.White
        Me.fpShare.Location = New System.Drawing.Point(14, 90)
        Me.fpShare.Name = "fpShare"
        Me.fpShare.Size = New System.Drawing.Size(832, 216)
        Me.fpShare.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
        Me.fpShare.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpShare.TabStop = True
        '
        'fpShare_Sheet1  (열 = 학교(시도) | 반 | 과목 | 차시수 | 받은횟수 | 업로드일)
        '
        Me.fpShare_Sheet1.Reset()
        Me.fpShare_Sheet1.SheetName = "Share"
        Me.fpShare_Sheet1.RowCount = 0
        Me.fpShare_Sheet1.ColumnCount = 6
        Me.fpShare_Sheet1.RowHeader.Visible = False
        Me.fpShare_Sheet1.ColumnHeader.Visible = True
        Me.fpShare_Sheet1.ColumnHeader.Rows(0).Height = 32.0!
        Me.fpShare_Sheet1.ColumnHeader.Cells(0, 0).Value = "학교(시도)"
        Me.fpShare_Sheet1.ColumnHeader.Cells(0, 1).Value = "반"
        Me.fpShare_Sheet1.ColumnHeader.Cells(0, 2).Value = "과목"
        Me.fpShare_Sheet1.ColumnHeader.Cells(0, 3).Value = "차시수"
        Me.fpShare_Sheet1.ColumnHeader.Cells(0, 4).Value = "받은횟수"
        Me.fpShare_Sheet1.ColumnHeader.Cells(0, 5).Value = "업로드일"
        Me.fpShare_Sheet1.GrayAreaBackColor = System.Drawing.Color.White
        Me.fpShare_Sheet1.OperationMode = FarPoint.Win.Spread.OperationMode.SingleSelect
        Me.fpShare_Sheet1.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.fpShare_Sheet1.Rows.Default.Height = 30.0!
        Me.fpShare_Sheet1.Columns(0).Width = 292.0!
        Me.fpShare_Sheet1.Columns(0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
        Me.fpShare_Sheet1.Columns(1).Width = 56.0!
        Me.fpShare_Sheet1.Columns(1).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpShare_Sheet1.Columns(2).Width = 128.0!
        Me.fpShare_Sheet1.Columns(2).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpShare_Sheet1.Columns(3).Width = 76.0!
        Me.fpShare_Sheet1.Columns(3).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpShare_Sheet1.Columns(4).Width = 84.0!
        Me.fpShare_Sheet1.Columns(4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpShare_Sheet1.Columns(5).Width = 176.0!
        Me.fpShare_Sheet1.Columns(5).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        Me.fpShare_Sheet1.DefaultStyle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.fpShare_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpShare_Sheet1.DefaultStyle.Locked = True
        Me.fpShare.Sheets.Clear()
        Me.fpShare.Sheets.Add(Me.fpShare_Sheet1)
        '
        'lblApplyWarn
        '
        Me.lblApplyWarn.AutoSize = True
        Me.lblApplyWarn.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblApplyWarn.ForeColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblApplyWarn.Location = New System.Drawing.Point(14, 326)
        Me.lblApplyWarn.Name = "lblApplyWarn"
        Me.lblApplyWarn.Text = "※ 선택한 과목이 내 교육과정(진도내용)을 덮어씁니다. 기존 내용은 사라집니다."
        '
        'btnApply  (선택한 행을 내 교육과정에 적용)
        '
        Me.btnApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnApply.ForeColor = System.Drawing.Color.White
        Me.btnApply.Location = New System.Drawing.Point(676, 314)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(170, 42)
        Me.btnApply.Text = "⬇ 내려받아 적용"
        Me.btnApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnApply.UseVisualStyleBackColor = False
        Me.btnApply.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'statusLabel
        '
        Me.statusLabel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.statusLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.statusLabel.Name = "statusLabel"
        Me.statusLabel.Size = New System.Drawing.Size(900, 30)
        Me.statusLabel.Text = "  준비중 ..."
        Me.statusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'progressBar
        '
        Me.progressBar.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(900, 10)
        '
        'DataDownloadForm
        '
        Me.Appearance.Options.UseFont = True
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(900, 780)
        Me.Controls.Add(Me.mainPanel)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.statusLabel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "DataDownloadForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 자료 다운로드"
        Me.headerPanel.ResumeLayout(False)
        Me.gradePanel.ResumeLayout(False)
        Me.gradePanel.PerformLayout()
        CType(Me.fpShare, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpShare_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents headerLabel As System.Windows.Forms.Label
    Friend WithEvents mainPanel As System.Windows.Forms.Panel
    Friend WithEvents gradePanel As System.Windows.Forms.Panel
    Friend WithEvents lblGradeTitle As System.Windows.Forms.Label
    Friend WithEvents btnScopeOurs As System.Windows.Forms.Button
    Friend WithEvents btnScopeAll As System.Windows.Forms.Button
    Friend WithEvents btnHakki1 As System.Windows.Forms.Button
    Friend WithEvents btnHakki2 As System.Windows.Forms.Button
    Friend WithEvents fpShare As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpShare_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblApplyWarn As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents statusLabel As System.Windows.Forms.Label
    Friend WithEvents progressBar As System.Windows.Forms.ProgressBar
End Class
End Namespace
