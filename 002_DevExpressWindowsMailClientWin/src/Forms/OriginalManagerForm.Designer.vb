Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OriginalManagerForm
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
        pnlHeader = New Panel()
        lblTitle = New Label()
        lblCrumb = New Label()
        lblUser = New Label()
        pnlSide = New Panel()
        lblSideHead = New Label()
        treeSubject = New TreeView()
        lblPubHead = New Label()
        btnHakki1 = New Button()
        btnHakki2 = New Button()
        cboPublisher = New ComboBox()
        pnlMain = New Panel()
        fpSpread = New FarPoint.Win.Spread.FpSpread()
        pnlToolbar = New Panel()
        btnSave = New Button()
        pnlFooter = New Panel()
        lblChasi = New Label()
        lblTotSisu = New Label()
        lblBaedang = New Label()
        lblJindo = New Label()
        lblLastSave = New Label()
        lblSavePath = New Label()
        components = New System.ComponentModel.Container()
        ttMain = New ToolTip(components)
        mnuGrid = New ContextMenuStrip(components)
        mnuViewLog = New ToolStripMenuItem()
        mnuGridSep1 = New ToolStripSeparator()
        mnuDeleteOriginal = New ToolStripMenuItem()
        pnlHeader.SuspendLayout()
        pnlSide.SuspendLayout()
        pnlMain.SuspendLayout()
        pnlToolbar.SuspendLayout()
        pnlFooter.SuspendLayout()
        CType(fpSpread, System.ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' pnlHeader
        ' 
        pnlHeader.BackColor = LanleNixColors.HeaderBg
        pnlHeader.Controls.Add(lblUser)
        pnlHeader.Controls.Add(lblCrumb)
        pnlHeader.Controls.Add(lblTitle)
        pnlHeader.Dock = DockStyle.Top
        pnlHeader.Location = New Point(0, 0)
        pnlHeader.Name = "pnlHeader"
        pnlHeader.Size = New Size(1200, 60)
        pnlHeader.TabIndex = 0
        ' 
        ' lblTitle
        ' 
        lblTitle.AutoSize = True
        lblTitle.Font = New Font("맑은 고딕", 15F, FontStyle.Bold)
        lblTitle.ForeColor = Color.White
        lblTitle.Location = New Point(20, 16)
        lblTitle.Name = "lblTitle"
        lblTitle.Text = "LANLENIX 교육과정 원본 관리 (관리자)"
        lblTitle.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lblCrumb
        ' 
        lblCrumb.AutoSize = True
        lblCrumb.Font = New Font("맑은 고딕", 11F)
        lblCrumb.ForeColor = Color.FromArgb(CByte(225), CByte(240), CByte(250))
        lblCrumb.Location = New Point(470, 22)
        lblCrumb.Name = "lblCrumb"
        lblCrumb.Text = "3학년 · 1학기 · 국어"
        lblCrumb.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lblUser
        ' 
        lblUser.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblUser.AutoSize = True
        lblUser.Font = New Font("맑은 고딕", 10F)
        lblUser.ForeColor = Color.White
        lblUser.Location = New Point(980, 22)
        lblUser.Name = "lblUser"
        lblUser.Text = "관리자"
        lblUser.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' pnlSide
        ' 
        pnlSide.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        pnlSide.Controls.Add(treeSubject)
        pnlSide.Controls.Add(lblSideHead)
        pnlSide.Dock = DockStyle.Left
        pnlSide.Location = New Point(0, 60)
        pnlSide.Name = "pnlSide"
        pnlSide.Size = New Size(280, 654)
        pnlSide.TabIndex = 1
        ' 
        ' lblSideHead
        ' 
        lblSideHead.BackColor = Color.FromArgb(CByte(28), CByte(104), CByte(170))
        lblSideHead.Dock = DockStyle.Top
        lblSideHead.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        lblSideHead.ForeColor = Color.White
        lblSideHead.Location = New Point(0, 0)
        lblSideHead.Name = "lblSideHead"
        lblSideHead.Padding = New Padding(16, 0, 0, 0)
        lblSideHead.Size = New Size(280, 38)
        lblSideHead.Text = "학년 · 교과 트리"
        lblSideHead.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' treeSubject
        ' 
        treeSubject.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        treeSubject.BorderStyle = BorderStyle.None
        treeSubject.Dock = DockStyle.Fill
        treeSubject.DrawMode = TreeViewDrawMode.OwnerDrawText
        treeSubject.Font = New Font("맑은 고딕", 11F)
        treeSubject.ForeColor = Color.White
        treeSubject.FullRowSelect = True
        treeSubject.HideSelection = False
        treeSubject.ItemHeight = 32
        treeSubject.Location = New Point(0, 38)
        treeSubject.Name = "treeSubject"
        treeSubject.ShowLines = False
        treeSubject.ShowPlusMinus = True
        treeSubject.ShowRootLines = False
        treeSubject.Size = New Size(280, 416)
        treeSubject.TabIndex = 0
        ' 
        ' lblPubHead
        ' 
        lblPubHead.AutoSize = True
        lblPubHead.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        lblPubHead.ForeColor = Color.FromArgb(CByte(44), CByte(62), CByte(80))
        lblPubHead.Location = New Point(200, 19)
        lblPubHead.Name = "lblPubHead"
        lblPubHead.Text = "검인정:"
        ' 
        ' btnHakki1
        ' 
        btnHakki1.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnHakki1.Cursor = Cursors.Hand
        btnHakki1.FlatAppearance.BorderSize = 0
        btnHakki1.FlatStyle = FlatStyle.Flat
        btnHakki1.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnHakki1.ForeColor = Color.White
        btnHakki1.Location = New Point(14, 11)
        btnHakki1.Name = "btnHakki1"
        btnHakki1.Size = New Size(78, 36)
        btnHakki1.TabIndex = 0
        btnHakki1.Text = "1학기"
        btnHakki1.TextAlign = ContentAlignment.MiddleCenter
        btnHakki1.UseVisualStyleBackColor = False
        ' 
        ' btnHakki2
        ' 
        btnHakki2.BackColor = Color.White
        btnHakki2.Cursor = Cursors.Hand
        btnHakki2.FlatAppearance.BorderColor = Color.FromArgb(CByte(180), CByte(200), CByte(215))
        btnHakki2.FlatAppearance.BorderSize = 1
        btnHakki2.FlatStyle = FlatStyle.Flat
        btnHakki2.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnHakki2.ForeColor = Color.FromArgb(CByte(90), CByte(110), CByte(130))
        btnHakki2.Location = New Point(96, 11)
        btnHakki2.Name = "btnHakki2"
        btnHakki2.Size = New Size(78, 36)
        btnHakki2.TabIndex = 1
        btnHakki2.Text = "2학기"
        btnHakki2.TextAlign = ContentAlignment.MiddleCenter
        btnHakki2.UseVisualStyleBackColor = False
        ' 
        ' cboPublisher
        ' 
        cboPublisher.DropDownStyle = ComboBoxStyle.DropDownList
        cboPublisher.FlatStyle = FlatStyle.Flat
        cboPublisher.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        cboPublisher.Location = New Point(272, 13)
        cboPublisher.MaxDropDownItems = 20
        cboPublisher.Name = "cboPublisher"
        cboPublisher.Size = New Size(300, 32)
        cboPublisher.TabIndex = 2
        ' 
        ' pnlMain
        ' 
        pnlMain.Controls.Add(fpSpread)
        pnlMain.Controls.Add(pnlToolbar)
        pnlMain.Dock = DockStyle.Fill
        pnlMain.Location = New Point(280, 60)
        pnlMain.Name = "pnlMain"
        pnlMain.Size = New Size(920, 654)
        pnlMain.TabIndex = 2
        ' 
        ' fpSpread
        ' 
        fpSpread.AccessibleDescription = "fpSpread"
        fpSpread.ContextMenuStrip = mnuGrid
        fpSpread.Dock = DockStyle.Fill
        fpSpread.Location = New Point(0, 58)
        fpSpread.Name = "fpSpread"
        fpSpread.Size = New Size(920, 596)
        fpSpread.TabIndex = 1
        ' 
        ' pnlToolbar
        ' 
        pnlToolbar.BackColor = Color.FromArgb(CByte(247), CByte(250), CByte(252))
        pnlToolbar.Controls.Add(btnSave)
        pnlToolbar.Controls.Add(cboPublisher)
        pnlToolbar.Controls.Add(lblPubHead)
        pnlToolbar.Controls.Add(btnHakki2)
        pnlToolbar.Controls.Add(btnHakki1)
        pnlToolbar.Dock = DockStyle.Top
        pnlToolbar.Location = New Point(0, 0)
        pnlToolbar.Name = "pnlToolbar"
        pnlToolbar.Size = New Size(920, 58)
        pnlToolbar.TabIndex = 0
        ' 
        ' btnSave
        ' 
        btnSave.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btnSave.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnSave.Cursor = Cursors.Hand
        btnSave.FlatAppearance.BorderSize = 0
        btnSave.FlatStyle = FlatStyle.Flat
        btnSave.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnSave.ForeColor = Color.White
        btnSave.Location = New Point(756, 11)
        btnSave.Name = "btnSave"
        btnSave.Size = New Size(150, 36)
        btnSave.TabIndex = 3
        btnSave.Text = "웹서버 저장"
        btnSave.TextAlign = ContentAlignment.MiddleCenter
        btnSave.UseVisualStyleBackColor = False
        ' 
        ' ttMain
        ' 
        ttMain.SetToolTip(btnSave, "저장합니다")
        ' 
        ' mnuGrid
        ' 
        mnuGrid.Font = New Font("맑은 고딕", 9.5F)
        mnuGrid.Items.AddRange(New ToolStripItem() {mnuViewLog, mnuGridSep1, mnuDeleteOriginal})
        mnuGrid.Name = "mnuGrid"
        ' 
        ' mnuViewLog
        ' 
        mnuViewLog.Name = "mnuViewLog"
        mnuViewLog.Text = "저장 이력 보기"
        ' 
        ' mnuGridSep1
        ' 
        mnuGridSep1.Name = "mnuGridSep1"
        ' 
        ' mnuDeleteOriginal
        ' 
        mnuDeleteOriginal.ForeColor = Color.FromArgb(CByte(200), CByte(60), CByte(60))
        mnuDeleteOriginal.Name = "mnuDeleteOriginal"
        mnuDeleteOriginal.Text = "이 원본 삭제(로컬)"
        ' 
        ' pnlFooter
        ' 
        pnlFooter.BackColor = Color.FromArgb(CByte(44), CByte(62), CByte(80))
        pnlFooter.Controls.Add(lblLastSave)
        pnlFooter.Controls.Add(lblSavePath)
        pnlFooter.Controls.Add(lblJindo)
        pnlFooter.Controls.Add(lblBaedang)
        pnlFooter.Controls.Add(lblTotSisu)
        pnlFooter.Controls.Add(lblChasi)
        pnlFooter.Dock = DockStyle.Bottom
        pnlFooter.Location = New Point(0, 714)
        pnlFooter.Name = "pnlFooter"
        pnlFooter.Size = New Size(1200, 46)
        pnlFooter.TabIndex = 3
        ' 
        ' lblChasi
        ' 
        lblChasi.AutoSize = True
        lblChasi.Font = New Font("맑은 고딕", 10F)
        lblChasi.ForeColor = Color.White
        lblChasi.Location = New Point(24, 14)
        lblChasi.Name = "lblChasi"
        lblChasi.Text = "차시 합계 0"
        ' 
        ' lblTotSisu
        ' 
        lblTotSisu.AutoSize = True
        lblTotSisu.Font = New Font("맑은 고딕", 10F)
        lblTotSisu.ForeColor = Color.FromArgb(CByte(210), CByte(222), CByte(234))
        lblTotSisu.Location = New Point(184, 14)
        lblTotSisu.Name = "lblTotSisu"
        lblTotSisu.Text = "총 시수 0"
        ' 
        ' lblBaedang
        ' 
        lblBaedang.AutoSize = True
        lblBaedang.Font = New Font("맑은 고딕", 10F)
        lblBaedang.ForeColor = Color.FromArgb(CByte(210), CByte(222), CByte(234))
        lblBaedang.Location = New Point(320, 14)
        lblBaedang.Name = "lblBaedang"
        lblBaedang.Text = "배당 시수 0"
        ' 
        ' lblJindo
        ' 
        lblJindo.AutoSize = True
        lblJindo.Font = New Font("맑은 고딕", 10F)
        lblJindo.ForeColor = Color.FromArgb(CByte(210), CByte(222), CByte(234))
        lblJindo.Location = New Point(480, 14)
        lblJindo.Name = "lblJindo"
        lblJindo.Text = "진도율 0%"
        ' 
        ' lblSavePath
        ' 
        lblSavePath.AutoSize = True
        lblSavePath.Font = New Font("맑은 고딕", 9.5F)
        lblSavePath.ForeColor = Color.FromArgb(CByte(170), CByte(185), CByte(200))
        lblSavePath.Location = New Point(620, 15)
        lblSavePath.Name = "lblSavePath"
        lblSavePath.Text = "저장 위치 -"
        ' 
        ' lblLastSave
        ' 
        lblLastSave.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        lblLastSave.AutoSize = True
        lblLastSave.Font = New Font("맑은 고딕", 9.5F)
        lblLastSave.ForeColor = Color.FromArgb(CByte(190), CByte(205), CByte(220))
        lblLastSave.Location = New Point(980, 15)
        lblLastSave.Name = "lblLastSave"
        lblLastSave.Text = "마지막 저장 -"
        lblLastSave.TextAlign = ContentAlignment.MiddleRight
        ' 
        ' OriginalManagerForm
        ' 
        AutoScaleDimensions = New SizeF(96F, 96F)
        AutoScaleMode = AutoScaleMode.None
        BackColor = Color.White
        ClientSize = New Size(1200, 760)
        Controls.Add(pnlMain)
        Controls.Add(pnlSide)
        Controls.Add(pnlFooter)
        Controls.Add(pnlHeader)
        Font = New Font("맑은 고딕", 9F)
        MinimumSize = New Size(1100, 680)
        Name = "OriginalManagerForm"
        StartPosition = FormStartPosition.CenterScreen
        Text = "LANLENIX 교육과정 원본 관리"
        pnlHeader.ResumeLayout(False)
        pnlHeader.PerformLayout()
        pnlSide.ResumeLayout(False)
        pnlMain.ResumeLayout(False)
        pnlToolbar.ResumeLayout(False)
        pnlToolbar.PerformLayout()
        pnlFooter.ResumeLayout(False)
        pnlFooter.PerformLayout()
        CType(fpSpread, System.ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
    End Sub

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblCrumb As Label
    Friend WithEvents lblUser As Label
    Friend WithEvents pnlSide As Panel
    Friend WithEvents lblSideHead As Label
    Friend WithEvents treeSubject As TreeView
    Friend WithEvents lblPubHead As Label
    Friend WithEvents btnHakki1 As Button
    Friend WithEvents btnHakki2 As Button
    Friend WithEvents cboPublisher As ComboBox
    Friend WithEvents ttMain As ToolTip
    Friend WithEvents pnlMain As Panel
    Friend WithEvents fpSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents pnlToolbar As Panel
    Friend WithEvents btnSave As Button
    Friend WithEvents mnuGrid As ContextMenuStrip
    Friend WithEvents mnuViewLog As ToolStripMenuItem
    Friend WithEvents mnuGridSep1 As ToolStripSeparator
    Friend WithEvents mnuDeleteOriginal As ToolStripMenuItem
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents lblChasi As Label
    Friend WithEvents lblTotSisu As Label
    Friend WithEvents lblBaedang As Label
    Friend WithEvents lblJindo As Label
    Friend WithEvents lblLastSave As Label
    Friend WithEvents lblSavePath As Label

End Class
End Namespace
