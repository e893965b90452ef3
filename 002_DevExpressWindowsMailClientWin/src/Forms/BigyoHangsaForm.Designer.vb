Imports DevExpress.WindowsMailClient.Data

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    Private Const INITIAL_DATA_ROWS As Integer = 60
    Private Const COL_REL1 As Integer = 12
    Private Const COL_REL3 As Integer = 14
    Private Const COL_BIGO As Integer = 16

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerLabel = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnHwp = New System.Windows.Forms.Button()
        Me.lblStats = New System.Windows.Forms.Label()
        Me.toolPanel = New System.Windows.Forms.Panel()
        Me.btnAddRow = New System.Windows.Forms.Button()
        Me.btnDelRow = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnShareLive = New System.Windows.Forms.Button()
        Me.btnStats = New System.Windows.Forms.Button()
        Me.btnRefOther = New System.Windows.Forms.Button()
        Me.lblFilter = New System.Windows.Forms.Label()
        Me.cboOwnerFilter = New System.Windows.Forms.ComboBox()
        Me.btnFontDown = New System.Windows.Forms.Button()
        Me.btnFontUp = New System.Windows.Forms.Button()
        Me.lblRole = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.footerLabel = New System.Windows.Forms.Label()
        Me.infoLabel = New System.Windows.Forms.Label()
        Me.Spread = New FarPoint.Win.Spread.FpSpread()
        Me.headerPanel.SuspendLayout
        Me.toolPanel.SuspendLayout
        Me.footerPanel.SuspendLayout
        CType(Me.Spread,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SuspendLayout
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.headerLabel)
        Me.headerPanel.Controls.Add(Me.btnHwp)
        Me.headerPanel.Controls.Add(Me.btnClose)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1650, 62)
        Me.headerPanel.TabIndex = 0
        '
        'headerLabel
        '
        Me.headerLabel.BackColor = System.Drawing.Color.Transparent
        Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16!, System.Drawing.FontStyle.Bold)
        Me.headerLabel.ForeColor = System.Drawing.Color.White
        Me.headerLabel.Location = New System.Drawing.Point(16, 8)
        Me.headerLabel.Name = "headerLabel"
        Me.headerLabel.Size = New System.Drawing.Size(700, 46)
        Me.headerLabel.TabIndex = 0
        Me.headerLabel.Text = "비교과 수업현황"
        Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(30,Byte),Integer), CType(CType(150,Byte),Integer), CType(CType(210,Byte),Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 9!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1548, 14)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 34)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = false
        '
        'btnHwp
        '
        Me.btnHwp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnHwp.BackColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(132,Byte),Integer), CType(CType(62,Byte),Integer))
        Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnHwp.FlatAppearance.BorderSize = 0
        Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 9!, System.Drawing.FontStyle.Bold)
        Me.btnHwp.ForeColor = System.Drawing.Color.White
        Me.btnHwp.Location = New System.Drawing.Point(1432, 14)
        Me.btnHwp.Name = "btnHwp"
        Me.btnHwp.Size = New System.Drawing.Size(108, 34)
        Me.btnHwp.TabIndex = 2
        Me.btnHwp.Text = "한글 출력"
        Me.btnHwp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnHwp.UseVisualStyleBackColor = false
        '
        'lblStats
        '
        Me.lblStats.BackColor = System.Drawing.Color.FromArgb(CType(CType(226,Byte),Integer), CType(CType(240,Byte),Integer), CType(CType(252,Byte),Integer))
        Me.lblStats.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblStats.Font = New System.Drawing.Font("맑은 고딕", 12.5!, System.Drawing.FontStyle.Bold)
        Me.lblStats.ForeColor = System.Drawing.Color.FromArgb(CType(CType(20,Byte),Integer), CType(CType(70,Byte),Integer), CType(CType(130,Byte),Integer))
        Me.lblStats.Location = New System.Drawing.Point(0, 120)
        Me.lblStats.Name = "lblStats"
        Me.lblStats.Padding = New System.Windows.Forms.Padding(16, 0, 0, 0)
        Me.lblStats.Size = New System.Drawing.Size(1650, 34)
        Me.lblStats.TabIndex = 2
        Me.lblStats.Text = "비교과 교사별 시간통계"
        Me.lblStats.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'toolPanel
        '
        Me.toolPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(248,Byte),Integer), CType(CType(250,Byte),Integer), CType(CType(252,Byte),Integer))
        Me.toolPanel.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.toolPanel.Controls.Add(Me.btnAddRow)
        Me.toolPanel.Controls.Add(Me.btnDelRow)
        Me.toolPanel.Controls.Add(Me.btnSave)
        Me.toolPanel.Controls.Add(Me.btnShareLive)
        Me.toolPanel.Controls.Add(Me.btnStats)
        Me.toolPanel.Controls.Add(Me.btnRefOther)
        Me.toolPanel.Controls.Add(Me.lblFilter)
        Me.toolPanel.Controls.Add(Me.cboOwnerFilter)
        Me.toolPanel.Controls.Add(Me.btnFontDown)
        Me.toolPanel.Controls.Add(Me.btnFontUp)
        Me.toolPanel.Controls.Add(Me.lblRole)
        Me.toolPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolPanel.Location = New System.Drawing.Point(0, 62)
        Me.toolPanel.Name = "toolPanel"
        Me.toolPanel.Size = New System.Drawing.Size(1650, 58)
        Me.toolPanel.TabIndex = 1
        '
        'btnAddRow
        '
        Me.btnAddRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(30,Byte),Integer), CType(CType(150,Byte),Integer), CType(CType(210,Byte),Integer))
        Me.btnAddRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAddRow.FlatAppearance.BorderSize = 0
        Me.btnAddRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddRow.Font = New System.Drawing.Font("맑은 고딕", 9!, System.Drawing.FontStyle.Bold)
        Me.btnAddRow.ForeColor = System.Drawing.Color.White
        Me.btnAddRow.Location = New System.Drawing.Point(12, 12)
        Me.btnAddRow.Name = "btnAddRow"
        Me.btnAddRow.Size = New System.Drawing.Size(115, 34)
        Me.btnAddRow.TabIndex = 0
        Me.btnAddRow.Text = "+ 행추가"
        Me.btnAddRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAddRow.UseVisualStyleBackColor = false
        '
        'btnDelRow
        '
        Me.btnDelRow.BackColor = System.Drawing.Color.FromArgb(CType(CType(30,Byte),Integer), CType(CType(150,Byte),Integer), CType(CType(210,Byte),Integer))
        Me.btnDelRow.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelRow.FlatAppearance.BorderSize = 0
        Me.btnDelRow.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelRow.Font = New System.Drawing.Font("맑은 고딕", 9!, System.Drawing.FontStyle.Bold)
        Me.btnDelRow.ForeColor = System.Drawing.Color.White
        Me.btnDelRow.Location = New System.Drawing.Point(132, 12)
        Me.btnDelRow.Name = "btnDelRow"
        Me.btnDelRow.Size = New System.Drawing.Size(115, 34)
        Me.btnDelRow.TabIndex = 1
        Me.btnDelRow.Text = "- 행삭제"
        Me.btnDelRow.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelRow.UseVisualStyleBackColor = false
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228,Byte),Integer), CType(CType(183,Byte),Integer), CType(CType(105,Byte),Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(262, 12)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(190, 34)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "학반에 공유저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = false
        '
        'btnShareLive
        '
        Me.btnShareLive.BackColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(150,Byte),Integer), CType(CType(90,Byte),Integer))
        Me.btnShareLive.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShareLive.FlatAppearance.BorderSize = 0
        Me.btnShareLive.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShareLive.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnShareLive.ForeColor = System.Drawing.Color.White
        Me.btnShareLive.Location = New System.Drawing.Point(414, 12)
        Me.btnShareLive.Name = "btnShareLive"
        Me.btnShareLive.Size = New System.Drawing.Size(220, 34)
        Me.btnShareLive.TabIndex = 3
        Me.btnShareLive.Text = "학교 전체 실시간 반영"
        Me.btnShareLive.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShareLive.UseVisualStyleBackColor = false
        '
        'btnStats
        '
        Me.btnStats.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnStats.BackColor = System.Drawing.Color.FromArgb(CType(CType(103,Byte),Integer), CType(CType(78,Byte),Integer), CType(CType(167,Byte),Integer))
        Me.btnStats.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnStats.FlatAppearance.BorderSize = 0
        Me.btnStats.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnStats.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnStats.ForeColor = System.Drawing.Color.White
        Me.btnStats.Location = New System.Drawing.Point(1500, 12)
        Me.btnStats.Name = "btnStats"
        Me.btnStats.Size = New System.Drawing.Size(138, 34)
        Me.btnStats.TabIndex = 8
        Me.btnStats.Text = "학급별 통계"
        Me.btnStats.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnStats.UseVisualStyleBackColor = false
        '
        'btnRefOther
        '
        Me.btnRefOther.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.btnRefOther.BackColor = System.Drawing.Color.White
        Me.btnRefOther.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefOther.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(47,Byte),Integer), CType(CType(111,Byte),Integer), CType(CType(180,Byte),Integer))
        Me.btnRefOther.FlatAppearance.BorderSize = 1
        Me.btnRefOther.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefOther.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnRefOther.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47,Byte),Integer), CType(CType(111,Byte),Integer), CType(CType(180,Byte),Integer))
        Me.btnRefOther.Location = New System.Drawing.Point(1354, 12)
        Me.btnRefOther.Name = "btnRefOther"
        Me.btnRefOther.Size = New System.Drawing.Size(138, 34)
        Me.btnRefOther.TabIndex = 12
        Me.btnRefOther.Text = "다른학교 참고"
        Me.btnRefOther.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefOther.UseVisualStyleBackColor = false
        '
        'lblFilter
        '
        Me.lblFilter.Font = New System.Drawing.Font("맑은 고딕", 11.5!, System.Drawing.FontStyle.Bold)
        Me.lblFilter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60,Byte),Integer), CType(CType(70,Byte),Integer), CType(CType(80,Byte),Integer))
        Me.lblFilter.Location = New System.Drawing.Point(470, 12)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(110, 34)
        Me.lblFilter.TabIndex = 4
        Me.lblFilter.Text = "담당자 보기"
        Me.lblFilter.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'cboOwnerFilter
        '
        Me.cboOwnerFilter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOwnerFilter.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.cboOwnerFilter.Location = New System.Drawing.Point(588, 14)
        Me.cboOwnerFilter.Name = "cboOwnerFilter"
        Me.cboOwnerFilter.Size = New System.Drawing.Size(210, 32)
        Me.cboOwnerFilter.TabIndex = 5
        '
        'btnFontDown
        '
        Me.btnFontDown.BackColor = EasyEduColors.BtnBlue
        Me.btnFontDown.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFontDown.FlatAppearance.BorderSize = 0
        Me.btnFontDown.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFontDown.Font = New System.Drawing.Font("맑은 고딕", 9!, System.Drawing.FontStyle.Bold)
        Me.btnFontDown.ForeColor = System.Drawing.Color.White
        Me.btnFontDown.Location = New System.Drawing.Point(812, 12)
        Me.btnFontDown.Name = "btnFontDown"
        Me.btnFontDown.Size = New System.Drawing.Size(48, 34)
        Me.btnFontDown.TabIndex = 6
        Me.btnFontDown.Text = "가-"
        Me.btnFontDown.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFontDown.UseVisualStyleBackColor = false
        '
        'btnFontUp
        '
        Me.btnFontUp.BackColor = EasyEduColors.BtnBlue
        Me.btnFontUp.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFontUp.FlatAppearance.BorderSize = 0
        Me.btnFontUp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFontUp.Font = New System.Drawing.Font("맑은 고딕", 9!, System.Drawing.FontStyle.Bold)
        Me.btnFontUp.ForeColor = System.Drawing.Color.White
        Me.btnFontUp.Location = New System.Drawing.Point(866, 12)
        Me.btnFontUp.Name = "btnFontUp"
        Me.btnFontUp.Size = New System.Drawing.Size(48, 34)
        Me.btnFontUp.TabIndex = 7
        Me.btnFontUp.Text = "가+"
        Me.btnFontUp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFontUp.UseVisualStyleBackColor = false
        '
        'lblRole
        '
        Me.lblRole.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.lblRole.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblRole.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47,Byte),Integer), CType(CType(111,Byte),Integer), CType(CType(180,Byte),Integer))
        Me.lblRole.Location = New System.Drawing.Point(880, 12)
        Me.lblRole.Name = "lblRole"
        Me.lblRole.Size = New System.Drawing.Size(462, 34)
        Me.lblRole.AutoEllipsis = true
        Me.lblRole.TabIndex = 3
        Me.lblRole.Text = "[본건으로 처음에는 열때는 담임 보고 공유하게 열리면 처음에는 빈화면 나오고 공" &Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"유 담임 자기이름에 클릭했을때 외에는 전체보고 에러로그 남겨줘."&Global.Microsoft.VisualBasic.ChrW(13)&Global.Microsoft.VisualBasic.ChrW(10)&"마우스가 드레그 했을때 서로 붙는거 해달량 ctrl+c, ctrl"& _ 
    "+v 해줘"
        Me.lblRole.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(50,Byte),Integer), CType(CType(50,Byte),Integer), CType(CType(55,Byte),Integer))
        Me.footerPanel.Controls.Add(Me.footerLabel)
        Me.footerPanel.Controls.Add(Me.infoLabel)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Location = New System.Drawing.Point(0, 864)
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1650, 36)
        Me.footerPanel.TabIndex = 3
        '
        'footerLabel
        '
        Me.footerLabel.BackColor = System.Drawing.Color.Transparent
        Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170,Byte),Integer), CType(CType(175,Byte),Integer), CType(CType(180,Byte),Integer))
        Me.footerLabel.Location = New System.Drawing.Point(0, 0)
        Me.footerLabel.Name = "footerLabel"
        Me.footerLabel.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.footerLabel.Size = New System.Drawing.Size(1650, 36)
        Me.footerLabel.TabIndex = 0
        Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  비교과 수업현황 (학교 공유)"
        Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'infoLabel
        '
        Me.infoLabel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right),System.Windows.Forms.AnchorStyles)
        Me.infoLabel.BackColor = System.Drawing.Color.Transparent
        Me.infoLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.infoLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(170,Byte),Integer), CType(CType(175,Byte),Integer), CType(CType(180,Byte),Integer))
        Me.infoLabel.Location = New System.Drawing.Point(1390, 6)
        Me.infoLabel.Name = "infoLabel"
        Me.infoLabel.Padding = New System.Windows.Forms.Padding(0, 0, 16, 0)
        Me.infoLabel.Size = New System.Drawing.Size(256, 24)
        Me.infoLabel.TabIndex = 1
        Me.infoLabel.Text = "0건 · 2026"
        Me.infoLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Spread
        '
        Me.Spread.AccessibleDescription = ""
        Me.Spread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Spread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.Spread.Location = New System.Drawing.Point(0, 120)
        Me.Spread.Name = "fp1"
        Me.Spread.Size = New System.Drawing.Size(1650, 744)
        Me.Spread.TabIndex = 2
        Me.Spread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        '
        'BigyoHangsaForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10!, 25!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1650, 900)
        Me.Controls.Add(Me.Spread)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.lblStats)
        Me.Controls.Add(Me.toolPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9!)
        Me.MinimumSize = New System.Drawing.Size(1000, 600)
        Me.Name = "BigyoHangsaForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "EASYEDU 교육과정 2026 - 비교과 행사"
        Me.headerPanel.ResumeLayout(false)
        Me.toolPanel.ResumeLayout(false)
        Me.footerPanel.ResumeLayout(false)
        CType(Me.Spread,System.ComponentModel.ISupportInitialize).EndInit
        Me.ResumeLayout(false)

End Sub

    ' ───────── 상단 헤더 ─────────
    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerLabel As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents btnHwp As Button

    ' ───────── 통계 영역 ─────────
    Friend WithEvents lblStats As Label

    ' ───────── 도구 영역 ─────────
    Friend WithEvents toolPanel As Panel
    Friend WithEvents btnAddRow As Button
    Friend WithEvents btnDelRow As Button
    Friend WithEvents btnSave As Button
    Friend WithEvents btnShareLive As Button
    Friend WithEvents btnStats As Button
    Friend WithEvents btnRefOther As Button
    Friend WithEvents lblFilter As Label
    Friend WithEvents cboOwnerFilter As ComboBox
    Friend WithEvents btnFontDown As Button
    Friend WithEvents btnFontUp As Button
    Friend WithEvents lblRole As Label

    ' ───────── Footer ─────────
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label
    Friend WithEvents infoLabel As Label

    ' ───────── Spread ─────────
    Friend WithEvents Spread As FarPoint.Win.Spread.FpSpread

    Private Sub SortByDateHandler()
        SortMineByDate()
    End Sub

    Private Sub SaveHandler()
        OnSave()
    End Sub

    Private Sub CloseHandler()
        Me.Close()
    End Sub

    Private Sub SelectAllCellsDeferred()
        Me.BeginInvoke(New Action(Sub()
                                      EduGridEdit.SelectAllInEditor(Spread)
                                  End Sub))
    End Sub

    Private Sub ZoomGridOut()
        ApplyGridZoom(-0.1F)
    End Sub

    Private Sub ZoomGridIn()
        ApplyGridZoom(+0.1F)
    End Sub

    Private Sub InitLeftCalendarAndLog()
        SetupLeftCalendar()
        MarkLoad("좌측달력")
        FlushLoadLog()
    End Sub

End Class
End Namespace
