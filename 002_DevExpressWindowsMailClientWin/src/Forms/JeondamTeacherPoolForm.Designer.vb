Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        headerPanel = New Panel()
        lblTitle = New Label()
        lblSubtitle = New Label()
        btnLoad = New Button()
        btnWeeklyAlloc = New Button()
        gridHost = New Panel()
        fpTeacher = New FarPoint.Win.Spread.FpSpread()
        fpTeacher_Sheet1 = New FarPoint.Win.Spread.SheetView()
        lblNote = New Label()
        footerPanel = New Panel()
        lblStatus = New Label()
        lblProper = New Label()
        btnLastYear = New Button()
        btnSave = New Button()
        btnMoveUp = New Button()
        btnMoveDown = New Button()
        btnBasicTime = New Button()
        btnRoster = New Button()
        btnHwp = New Button()
        headerPanel.SuspendLayout()
        gridHost.SuspendLayout()
        CType(fpTeacher, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(fpTeacher_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        footerPanel.SuspendLayout()
        SuspendLayout()
        ' 
        ' headerPanel
        ' 
        headerPanel.BackColor = Color.FromArgb(47, 111, 180)
        headerPanel.Controls.Add(btnRoster)
        headerPanel.Controls.Add(btnWeeklyAlloc)
        headerPanel.Controls.Add(btnBasicTime)
        headerPanel.Controls.Add(lblSubtitle)
        headerPanel.Controls.Add(lblTitle)
        headerPanel.Dock = DockStyle.Top
        headerPanel.Location = New Point(0, 0)
        headerPanel.Name = "headerPanel"
        headerPanel.Size = New Size(1180, 82)
        headerPanel.TabIndex = 0
        ' 
        ' lblTitle
        ' 
        lblTitle.AutoSize = True
        lblTitle.Font = New Font("맑은 고딕", 15F, FontStyle.Bold)
        lblTitle.ForeColor = Color.White
        lblTitle.Location = New Point(26, 16)
        lblTitle.Name = "lblTitle"
        lblTitle.Text = "전담/비교과 시간배당"
        lblTitle.TabIndex = 0
        ' 
        ' lblSubtitle (hidden)
        ' 
        lblSubtitle.AutoSize = True
        lblSubtitle.Font = New Font("맑은 고딕", 9.5F)
        lblSubtitle.ForeColor = Color.FromArgb(210, 230, 246)
        lblSubtitle.Location = New Point(28, 52)
        lblSubtitle.Name = "lblSubtitle"
        lblSubtitle.Text = ""
        lblSubtitle.Visible = False
        lblSubtitle.TabIndex = 1
        ' 
        ' btnHwp (전담 시간표 한글 출력)
        ' 
        btnHwp.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnHwp.BackColor = Color.FromArgb(228, 183, 105)
        btnHwp.FlatAppearance.BorderSize = 0
        btnHwp.FlatStyle = FlatStyle.Flat
        btnHwp.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnHwp.ForeColor = Color.White
        btnHwp.Location = New Point(668, 24)
        btnHwp.Name = "btnHwp"
        btnHwp.Size = New Size(176, 36)
        btnHwp.TabIndex = 6
        btnHwp.Text = "전담 시간표 한글 출력"
        btnHwp.TextAlign = ContentAlignment.MiddleCenter
        btnHwp.UseVisualStyleBackColor = False
        btnHwp.Cursor = Cursors.Hand
        ' 
        ' btnRoster (전담아이디 추가·수정)
        ' 
        btnRoster.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnRoster.BackColor = Color.FromArgb(28, 102, 164)
        btnRoster.FlatAppearance.BorderSize = 0
        btnRoster.FlatStyle = FlatStyle.Flat
        btnRoster.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnRoster.ForeColor = Color.White
        btnRoster.Location = New Point(824, 24)
        btnRoster.Name = "btnRoster"
        btnRoster.Size = New Size(216, 36)
        btnRoster.TabIndex = 5
        btnRoster.Text = "전담아이디 추가·수정 (명부)"
        btnRoster.TextAlign = ContentAlignment.MiddleCenter
        btnRoster.UseVisualStyleBackColor = False
        btnRoster.Cursor = Cursors.Hand
        ' 
        ' btnLoad (조회)
        ' 
        btnLoad.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnLoad.BackColor = Color.White
        btnLoad.FlatAppearance.BorderSize = 0
        btnLoad.FlatStyle = FlatStyle.Flat
        btnLoad.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnLoad.ForeColor = Color.FromArgb(47, 111, 180)
        btnLoad.Location = New Point(1052, 24)
        btnLoad.Name = "btnLoad"
        btnLoad.Size = New Size(104, 36)
        btnLoad.TabIndex = 2
        btnLoad.Text = "🔄  조회"
        btnLoad.TextAlign = ContentAlignment.MiddleCenter
        btnLoad.UseVisualStyleBackColor = False
        btnLoad.Cursor = Cursors.Hand
        ' 
        ' btnWeeklyAlloc (전담주당 수업시수 배당)
        ' 
        btnWeeklyAlloc.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnWeeklyAlloc.BackColor = Color.FromArgb(52, 152, 219)
        btnWeeklyAlloc.FlatAppearance.BorderSize = 0
        btnWeeklyAlloc.FlatStyle = FlatStyle.Flat
        btnWeeklyAlloc.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        btnWeeklyAlloc.ForeColor = Color.White
        btnWeeklyAlloc.Location = New Point(904, 22)
        btnWeeklyAlloc.Name = "btnWeeklyAlloc"
        btnWeeklyAlloc.Size = New Size(252, 40)
        btnWeeklyAlloc.TabIndex = 3
        btnWeeklyAlloc.Text = "전담주당 수업시수 배당  →"
        btnWeeklyAlloc.TextAlign = ContentAlignment.MiddleCenter
        btnWeeklyAlloc.UseVisualStyleBackColor = False
        btnWeeklyAlloc.Cursor = Cursors.Hand
        ' 
        ' gridHost
        ' 
        gridHost.BackColor = Color.FromArgb(245, 248, 252)
        gridHost.Controls.Add(fpTeacher)
        gridHost.Dock = DockStyle.Fill
        gridHost.Location = New Point(0, 82)
        gridHost.Name = "gridHost"
        gridHost.Padding = New Padding(18, 6, 18, 8)
        gridHost.Size = New Size(1180, 604)
        gridHost.TabIndex = 1
        ' 
        ' fpTeacher
        ' 
        fpTeacher.AccessibleDescription = "fpTeacher"
        fpTeacher.BackColor = Color.White
        fpTeacher.Dock = DockStyle.Fill
        fpTeacher.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        fpTeacher.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        fpTeacher.Name = "fpTeacher"
        fpTeacher.TabIndex = 0
        ' 
        ' fpTeacher_Sheet1
        ' 
        fpTeacher_Sheet1.Reset()
        fpTeacher_Sheet1.SheetName = "Sheet1"
        fpTeacher_Sheet1.RowCount = 21
        fpTeacher_Sheet1.ColumnCount = 17
        fpTeacher_Sheet1.FrozenRowCount = 1
        fpTeacher_Sheet1.ColumnHeader.Visible = False
        fpTeacher_Sheet1.RowHeader.Visible = False
        fpTeacher_Sheet1.GrayAreaBackColor = Color.White
        fpTeacher_Sheet1.DefaultStyle.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        fpTeacher_Sheet1.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        fpTeacher.Sheets.Clear()
        fpTeacher.Sheets.Add(fpTeacher_Sheet1)
        ' 
        ' lblNote
        ' 
        lblNote.Dock = DockStyle.Bottom
        lblNote.Font = New Font("맑은 고딕", 9F)
        lblNote.ForeColor = Color.FromArgb(120, 130, 140)
        lblNote.Location = New Point(0, 686)
        lblNote.Name = "lblNote"
        lblNote.Padding = New Padding(20, 0, 0, 0)
        lblNote.Size = New Size(1180, 30)
        lblNote.TabIndex = 2
        lblNote.Text = "* 이름은 명부에서 옵니다(여기선 못 고침) · 과목수만큼 고르고 전담학년 체크"
        lblNote.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' footerPanel
        ' 
        footerPanel.BackColor = Color.FromArgb(236, 240, 244)
        footerPanel.Controls.Add(btnSave)
        footerPanel.Controls.Add(btnMoveUp)
        footerPanel.Controls.Add(btnMoveDown)
        footerPanel.Controls.Add(btnLastYear)
        footerPanel.Controls.Add(lblProper)
        footerPanel.Controls.Add(lblStatus)
        footerPanel.Dock = DockStyle.Bottom
        footerPanel.Location = New Point(0, 716)
        footerPanel.Name = "footerPanel"
        footerPanel.Size = New Size(1180, 58)
        footerPanel.TabIndex = 3
        ' 
        ' lblStatus
        ' 
        lblStatus.Font = New Font("맑은 고딕", 9.5F)
        lblStatus.ForeColor = Color.FromArgb(100, 112, 124)
        lblStatus.Location = New Point(22, 0)
        lblStatus.Name = "lblStatus"
        lblStatus.Size = New Size(700, 58)
        lblStatus.TabIndex = 0
        lblStatus.Text = ""
        lblStatus.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lblProper
        ' 
        lblProper.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        lblProper.ForeColor = Color.FromArgb(100, 112, 124)
        lblProper.Location = New Point(740, 0)
        lblProper.Name = "lblProper"
        lblProper.Size = New Size(760, 58)
        lblProper.TabIndex = 1
        lblProper.Text = ""
        lblProper.TextAlign = ContentAlignment.MiddleLeft
        lblProper.Cursor = Cursors.Hand
        ' 
        ' btnLastYear (작년 자료 불러오기)
        ' 
        btnLastYear.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        btnLastYear.BackColor = Color.FromArgb(180, 120, 40)
        btnLastYear.FlatAppearance.BorderSize = 0
        btnLastYear.FlatStyle = FlatStyle.Flat
        btnLastYear.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btnLastYear.ForeColor = Color.White
        btnLastYear.Location = New Point(12, 10)
        btnLastYear.Name = "btnLastYear"
        btnLastYear.Size = New Size(170, 40)
        btnLastYear.TabIndex = 2
        btnLastYear.Text = "📅  작년 자료 불러오기"
        btnLastYear.TextAlign = ContentAlignment.MiddleCenter
        btnLastYear.UseVisualStyleBackColor = False
        btnLastYear.Cursor = Cursors.Hand
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnSave.BackColor = Color.FromArgb(46, 160, 120)
        btnSave.FlatAppearance.BorderSize = 0
        btnSave.FlatStyle = FlatStyle.Flat
        btnSave.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        btnSave.ForeColor = Color.White
        btnSave.Location = New Point(1036, 10)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(122, 40)
        btnSave.TabIndex = 1
        btnSave.Text = "💾  저장"
        btnSave.TextAlign = ContentAlignment.MiddleCenter
        btnSave.UseVisualStyleBackColor = False
        btnSave.Cursor = Cursors.Hand
        ' 
        ' btnMoveUp
        ' 
        btnMoveUp.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnMoveUp.BackColor = Color.FromArgb(28, 102, 164)
        btnMoveUp.FlatAppearance.BorderSize = 0
        btnMoveUp.FlatStyle = FlatStyle.Flat
        btnMoveUp.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnMoveUp.ForeColor = Color.White
        btnMoveUp.Location = New Point(788, 10)
        btnMoveUp.Name = "btnMoveUp"
        btnMoveUp.Size = New Size(96, 40)
        btnMoveUp.TabIndex = 2
        btnMoveUp.Text = "▲ 위로"
        btnMoveUp.TextAlign = ContentAlignment.MiddleCenter
        btnMoveUp.UseVisualStyleBackColor = False
        btnMoveUp.Cursor = Cursors.Hand
        ' 
        ' btnMoveDown
        ' 
        btnMoveDown.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnMoveDown.BackColor = Color.FromArgb(28, 102, 164)
        btnMoveDown.FlatAppearance.BorderSize = 0
        btnMoveDown.FlatStyle = FlatStyle.Flat
        btnMoveDown.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnMoveDown.ForeColor = Color.White
        btnMoveDown.Location = New Point(890, 10)
        btnMoveDown.Name = "btnMoveDown"
        btnMoveDown.Size = New Size(96, 40)
        btnMoveDown.TabIndex = 3
        btnMoveDown.Text = "▼ 아래로"
        btnMoveDown.TextAlign = ContentAlignment.MiddleCenter
        btnMoveDown.UseVisualStyleBackColor = False
        btnMoveDown.Cursor = Cursors.Hand
        ' 
        ' btnBasicTime (전담 기본시간표 작성)
        ' 
        btnBasicTime.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnBasicTime.BackColor = Color.FromArgb(41, 128, 185)
        btnBasicTime.FlatAppearance.BorderSize = 0
        btnBasicTime.FlatStyle = FlatStyle.Flat
        btnBasicTime.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
        btnBasicTime.ForeColor = Color.White
        btnBasicTime.Location = New Point(664, 22)
        btnBasicTime.Name = "btnBasicTime"
        btnBasicTime.Size = New Size(232, 40)
        btnBasicTime.TabIndex = 4
        btnBasicTime.Text = "전담 기본시간표 작성  →"
        btnBasicTime.TextAlign = ContentAlignment.MiddleCenter
        btnBasicTime.UseVisualStyleBackColor = False
        btnBasicTime.Cursor = Cursors.Hand
        ' 
        ' JeondamTeacherPoolForm
        ' 
        AutoScaleMode = AutoScaleMode.None
        BackColor = Color.FromArgb(245, 248, 252)
        ClientSize = New Size(1376, 788)
        Controls.Add(gridHost)
        Controls.Add(lblNote)
        Controls.Add(footerPanel)
        Controls.Add(headerPanel)
        FormBorderStyle = FormBorderStyle.Sizable
        MaximizeBox = True
        MinimizeBox = True
        MinimumSize = New Size(1100, 700)
        Name = "JeondamTeacherPoolForm"
        StartPosition = FormStartPosition.CenterParent
        Text = "전담/비교과 시간배당"
        headerPanel.ResumeLayout(False)
        headerPanel.PerformLayout()
        gridHost.ResumeLayout(False)
        CType(fpTeacher, System.ComponentModel.ISupportInitialize).EndInit()
        CType(fpTeacher_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        footerPanel.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents headerPanel As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSubtitle As Label
    Friend WithEvents btnLoad As Button
    Friend WithEvents btnWeeklyAlloc As Button
    Friend WithEvents btnRoster As Button
    Friend WithEvents btnHwp As Button
    Friend WithEvents gridHost As Panel
    Friend WithEvents fpTeacher As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpTeacher_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents lblNote As Label
    Friend WithEvents footerPanel As Panel
    Friend WithEvents lblStatus As Label
    Friend WithEvents lblProper As Label
    Friend WithEvents btnLastYear As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnMoveUp As Button
    Friend WithEvents btnMoveDown As Button
    Friend WithEvents btnBasicTime As Button

    Private Sub FillExtraAreaAndSummary()
        Try
            비교과구역채우기()
        Catch ex As Exception
        End Try
        Try
            아래요약채우기()
        Catch ex As Exception
        End Try
    End Sub

    Private Sub ResetYearColumn()
        연도칸자리207()
    End Sub

    Private Sub ReapplyYearColumn()
        연도칸자리207()
    End Sub

    Private Sub PromptBulkFill()
        Dim input As String = DevExpress.XtraEditors.XtraInputBox.Show("선택한 칸에 몇 시간씩 넣을까요?", "일괄입력", "1")
        If If(input, "").Trim() <> "" Then 블록일괄(input.Trim())
    End Sub

    Private Sub ClearBulkFill()
        블록일괄("")
    End Sub

    Private Sub DismissPopup()
        ClosePopup()
    End Sub

End Class
End Namespace
