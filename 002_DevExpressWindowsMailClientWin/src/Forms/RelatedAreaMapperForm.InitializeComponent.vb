Imports System.ComponentModel
Imports DevExpress.Data.Utils
Imports DevExpress.Utils
Imports DevExpress.Utils.Extensions
Imports DevExpress.Utils.Gesture
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.XtraRichEdit.Model
Imports DevExpress.XtraScheduler.Outlook.Interop
Imports Interop.HwpObjectLib
Imports MySql.Data.Types

Namespace Forms

    Partial Public Class RelatedAreaMapperForm
        Inherits EduXtraForm

        <DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.headerCategoryLabel = New System.Windows.Forms.Label()
            Me.headerSubLabel = New System.Windows.Forms.Label()
            Me.headerLabel = New System.Windows.Forms.Label()
            Me.btnHwp = New System.Windows.Forms.Button()
            Me.btnOtherSample = New System.Windows.Forms.Button()
            Me.filterPanel = New System.Windows.Forms.Panel()
            Me.lblHakkiHint = New System.Windows.Forms.Label()
            Me.cboHakki = New System.Windows.Forms.ComboBox()
            Me.lblSubjectHint = New System.Windows.Forms.Label()
            Me.cboSubject = New System.Windows.Forms.ComboBox()
            Me.lblAreaHint = New System.Windows.Forms.Label()
            Me.cboArea = New System.Windows.Forms.ComboBox()
            Me.btnRefresh = New System.Windows.Forms.Button()
            Me.chkArea1 = New System.Windows.Forms.CheckBox()
            Me.chkArea2 = New System.Windows.Forms.CheckBox()
            Me.chkArea3 = New System.Windows.Forms.CheckBox()
            Me.chkAchievement = New System.Windows.Forms.CheckBox()
            Me.chkActivity = New System.Windows.Forms.CheckBox()
            Me.chkCompact = New System.Windows.Forms.CheckBox()
            Me.lblUpdateInfo = New System.Windows.Forms.Label()
            Me.splitMain = New System.Windows.Forms.SplitContainer()
            Me.fpF1 = New FarPoint.Win.Spread.FpSpread()
            Me.leftTitlePanel = New System.Windows.Forms.Panel()
            Me.btnOpenMaster = New System.Windows.Forms.Button()
            Me.btnOpenEdu = New System.Windows.Forms.Button()
            Me.leftCountLabel = New System.Windows.Forms.Label()
            Me.leftTitleLabel = New System.Windows.Forms.Label()
            Me.splitRight = New System.Windows.Forms.SplitContainer()
            Me.SubjectSpread = New FarPoint.Win.Spread.FpSpread()
            Me.fpAdd = New FarPoint.Win.Spread.FpSpread()
            Me.addToolPanel = New System.Windows.Forms.Panel()
            Me.cboAddSubject = New System.Windows.Forms.ComboBox()
            Me.addAreaLabel = New System.Windows.Forms.Label()
            Me.txtSearch = New System.Windows.Forms.TextBox()
            Me.btnSearch = New System.Windows.Forms.Button()
            Me.chkSearchRel = New System.Windows.Forms.CheckBox()
            Me.chkSearchSubj = New System.Windows.Forms.CheckBox()
            Me.addPanelLabel = New System.Windows.Forms.Label()
            Me.btnAddBatch = New System.Windows.Forms.Button()
            Me.btnAddPanelClose = New System.Windows.Forms.Button()
            Me.rightTitlePanel = New System.Windows.Forms.Panel()
            Me.titleSelectedArea = New System.Windows.Forms.Label()
            Me.btnUnsetFix = New System.Windows.Forms.Button()
            Me.rightCountLabel = New System.Windows.Forms.Label()
            Me.rightTitleLabel = New System.Windows.Forms.Label()
            Me.toolPanel = New System.Windows.Forms.Panel()
            Me.btnClear = New System.Windows.Forms.Button()
            Me.btnAutoAdd = New System.Windows.Forms.Button()
            Me.btnManualAdd = New System.Windows.Forms.Button()
            Me.btnDelete = New System.Windows.Forms.Button()
            Me.btnHwpEdit = New System.Windows.Forms.Button()
            Me.btnHwpSisu = New System.Windows.Forms.Button()
            Me.btnSave = New System.Windows.Forms.Button()
            Me.footerPanel = New System.Windows.Forms.Panel()
            Me.footerLabel = New System.Windows.Forms.Label()
            Me.headerPanel.SuspendLayout()
            Me.filterPanel.SuspendLayout()
            CType(Me.splitMain, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.splitMain.Panel1.SuspendLayout()
            Me.splitMain.Panel2.SuspendLayout()
            Me.splitMain.SuspendLayout()
            CType(Me.fpF1, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.leftTitlePanel.SuspendLayout()
            CType(Me.splitRight, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.splitRight.Panel1.SuspendLayout()
            Me.splitRight.Panel2.SuspendLayout()
            Me.splitRight.SuspendLayout()
            CType(Me.SubjectSpread, System.ComponentModel.ISupportInitialize).BeginInit()
            CType(Me.fpAdd, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.addToolPanel.SuspendLayout()
            Me.rightTitlePanel.SuspendLayout()
            Me.toolPanel.SuspendLayout()
            Me.footerPanel.SuspendLayout()
            Me.SuspendLayout()

            ' ============================================================
            ' 헤더
            ' ============================================================
            Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.headerPanel.Controls.Add(Me.btnHwp)
            Me.headerPanel.Controls.Add(Me.btnOtherSample)
            Me.headerPanel.Controls.Add(Me.headerCategoryLabel)
            Me.headerPanel.Controls.Add(Me.headerSubLabel)
            Me.headerPanel.Controls.Add(Me.headerLabel)
            Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.headerPanel.Location = New System.Drawing.Point(0, 0)
            Me.headerPanel.Name = "headerPanel"
            Me.headerPanel.Size = New System.Drawing.Size(1600, 62)
            Me.headerPanel.TabIndex = 0
            Me.headerLabel.BackColor = System.Drawing.Color.Transparent
            Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            Me.headerLabel.ForeColor = System.Drawing.Color.White
            Me.headerLabel.Location = New System.Drawing.Point(20, 0)
            Me.headerLabel.Name = "headerLabel"
            Me.headerLabel.Size = New System.Drawing.Size(270, 62)
            Me.headerLabel.TabIndex = 0
            Me.headerLabel.Text = "관련영역 매핑 편집"
            Me.headerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.headerCategoryLabel.BackColor = System.Drawing.Color.Transparent
            Me.headerCategoryLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            Me.headerCategoryLabel.ForeColor = System.Drawing.Color.FromArgb(210, 232, 252)
            Me.headerCategoryLabel.Location = New System.Drawing.Point(295, 18)
            Me.headerCategoryLabel.Name = "headerCategoryLabel"
            Me.headerCategoryLabel.Size = New System.Drawing.Size(540, 28)
            Me.headerCategoryLabel.TabIndex = 2
            Me.headerCategoryLabel.Text = "학교자율시간 · 범교과 · 프로젝트학습 · 주제통합"
            Me.headerCategoryLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.headerSubLabel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            Me.headerSubLabel.BackColor = System.Drawing.Color.Transparent
            Me.headerSubLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            Me.headerSubLabel.ForeColor = System.Drawing.Color.FromArgb(220, 240, 255)
            Me.headerSubLabel.Location = New System.Drawing.Point(850, 0)
            Me.headerSubLabel.Name = "headerSubLabel"
            Me.headerSubLabel.Size = New System.Drawing.Size(520, 62)
            Me.headerSubLabel.TabIndex = 1
            Me.headerSubLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.btnHwp.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnHwp.BackColor = System.Drawing.Color.White
            Me.btnHwp.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnHwp.FlatAppearance.BorderSize = 0
            Me.btnHwp.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnHwp.Font = New System.Drawing.Font("맑은 고딕", 7.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(129, Byte))
            Me.btnHwp.ForeColor = System.Drawing.Color.FromArgb(41, 171, 226)
            Me.btnHwp.Location = New System.Drawing.Point(1540, 4)
            Me.btnHwp.Name = "btnHwp"
            Me.btnHwp.Size = New System.Drawing.Size(55, 55)
            Me.btnHwp.TabIndex = 3
            Me.btnHwp.Text = "출력"
            Me.btnHwp.UseVisualStyleBackColor = False
            Me.btnOtherSample.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnOtherSample.BackColor = System.Drawing.Color.White
            Me.btnOtherSample.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnOtherSample.FlatAppearance.BorderSize = 0
            Me.btnOtherSample.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnOtherSample.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnOtherSample.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
            Me.btnOtherSample.Location = New System.Drawing.Point(1386, 16)
            Me.btnOtherSample.Name = "btnOtherSample"
            Me.btnOtherSample.Size = New System.Drawing.Size(140, 31)
            Me.btnOtherSample.TabIndex = 4
            Me.btnOtherSample.Text = "다른학교 샘플"
            Me.btnOtherSample.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnOtherSample.UseVisualStyleBackColor = False

            ' ============================================================
            ' 필터 바
            ' ============================================================
            Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(240, 245, 252)
            Me.filterPanel.Controls.Add(Me.lblHakkiHint)
            Me.filterPanel.Controls.Add(Me.cboHakki)
            Me.filterPanel.Controls.Add(Me.lblSubjectHint)
            Me.filterPanel.Controls.Add(Me.cboSubject)
            Me.filterPanel.Controls.Add(Me.lblAreaHint)
            Me.filterPanel.Controls.Add(Me.cboArea)
            Me.filterPanel.Controls.Add(Me.btnRefresh)
            Me.filterPanel.Controls.Add(Me.btnManualAdd)
            Me.filterPanel.Controls.Add(Me.btnDelete)
            Me.filterPanel.Controls.Add(Me.btnAutoAdd)
            Me.filterPanel.Controls.Add(Me.btnSave)
            Me.leftTitlePanel.Controls.Add(Me.btnHwpSisu)
            Me.btnHwpSisu.Location = New System.Drawing.Point(289, 4)
            Me.filterPanel.Controls.Add(Me.chkAchievement)
            Me.filterPanel.Controls.Add(Me.chkActivity)
            Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.filterPanel.Location = New System.Drawing.Point(0, 62)
            Me.filterPanel.Name = "filterPanel"
            Me.filterPanel.Padding = New System.Windows.Forms.Padding(10, 5, 10, 5)
            Me.filterPanel.Size = New System.Drawing.Size(1700, 50)
            Me.filterPanel.TabIndex = 1
            Me.lblHakkiHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.lblHakkiHint.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.lblHakkiHint.Location = New System.Drawing.Point(18, 12)
            Me.lblHakkiHint.Name = "lblHakkiHint"
            Me.lblHakkiHint.Size = New System.Drawing.Size(50, 26)
            Me.lblHakkiHint.TabIndex = 0
            Me.lblHakkiHint.Text = "학기"
            Me.lblHakkiHint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.cboHakki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboHakki.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.cboHakki.Location = New System.Drawing.Point(68, 10)
            Me.cboHakki.Name = "cboHakki"
            Me.cboHakki.Size = New System.Drawing.Size(100, 33)
            Me.cboHakki.TabIndex = 1
            Me.lblSubjectHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.lblSubjectHint.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.lblSubjectHint.Location = New System.Drawing.Point(180, 12)
            Me.lblSubjectHint.Name = "lblSubjectHint"
            Me.lblSubjectHint.Size = New System.Drawing.Size(50, 26)
            Me.lblSubjectHint.TabIndex = 2
            Me.lblSubjectHint.Text = "교과"
            Me.lblSubjectHint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.cboSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboSubject.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.cboSubject.Location = New System.Drawing.Point(230, 10)
            Me.cboSubject.Name = "cboSubject"
            Me.cboSubject.Size = New System.Drawing.Size(150, 33)
            Me.cboSubject.TabIndex = 3
            Me.lblAreaHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.lblAreaHint.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.lblAreaHint.Location = New System.Drawing.Point(392, 12)
            Me.lblAreaHint.Name = "lblAreaHint"
            Me.lblAreaHint.Size = New System.Drawing.Size(78, 26)
            Me.lblAreaHint.TabIndex = 8
            Me.lblAreaHint.Text = "관련영역"
            Me.lblAreaHint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.cboArea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboArea.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.cboArea.Location = New System.Drawing.Point(470, 10)
            Me.cboArea.Name = "cboArea"
            Me.cboArea.Size = New System.Drawing.Size(200, 33)
            Me.cboArea.TabIndex = 9
            Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnRefresh.FlatAppearance.BorderSize = 0
            Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnRefresh.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnRefresh.ForeColor = System.Drawing.Color.White
            Me.btnRefresh.Location = New System.Drawing.Point(686, 10)
            Me.btnRefresh.Name = "btnRefresh"
            Me.btnRefresh.Size = New System.Drawing.Size(80, 30)
            Me.btnRefresh.TabIndex = 4
            Me.btnRefresh.Text = "새로고침"
            Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnRefresh.UseVisualStyleBackColor = False
            Me.chkArea1.AutoSize = True
            Me.chkArea1.Checked = True
            Me.chkArea1.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkArea1.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkArea1.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkArea1.Location = New System.Drawing.Point(300, 8)
            Me.chkArea1.Name = "chkArea1"
            Me.chkArea1.Size = New System.Drawing.Size(84, 29)
            Me.chkArea1.TabIndex = 10
            Me.chkArea1.Text = "영역1"
            Me.chkArea1.UseVisualStyleBackColor = True
            Me.chkArea2.AutoSize = True
            Me.chkArea2.Checked = True
            Me.chkArea2.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkArea2.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkArea2.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkArea2.Location = New System.Drawing.Point(374, 8)
            Me.chkArea2.Name = "chkArea2"
            Me.chkArea2.Size = New System.Drawing.Size(84, 29)
            Me.chkArea2.TabIndex = 11
            Me.chkArea2.Text = "영역2"
            Me.chkArea2.UseVisualStyleBackColor = True
            Me.chkArea3.AutoSize = True
            Me.chkArea3.Checked = True
            Me.chkArea3.CheckState = System.Windows.Forms.CheckState.Checked
            Me.chkArea3.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkArea3.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkArea3.Location = New System.Drawing.Point(448, 8)
            Me.chkArea3.Name = "chkArea3"
            Me.chkArea3.Size = New System.Drawing.Size(84, 29)
            Me.chkArea3.TabIndex = 12
            Me.chkArea3.Text = "영역3"
            Me.chkArea3.UseVisualStyleBackColor = True
            Me.chkAchievement.AutoSize = False
            Me.chkAchievement.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.chkAchievement.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkAchievement.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkAchievement.Location = New System.Drawing.Point(1282, 10)
            Me.chkAchievement.Name = "chkAchievement"
            Me.chkAchievement.Size = New System.Drawing.Size(88, 30)
            Me.chkAchievement.TabIndex = 13
            Me.chkAchievement.Text = "성취기준"
            Me.chkAchievement.UseVisualStyleBackColor = True
            Me.chkActivity.AutoSize = False
            Me.chkActivity.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.chkActivity.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkActivity.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkActivity.Location = New System.Drawing.Point(1374, 10)
            Me.chkActivity.Name = "chkActivity"
            Me.chkActivity.Size = New System.Drawing.Size(88, 30)
            Me.chkActivity.TabIndex = 14
            Me.chkActivity.Text = "학습활동"
            Me.chkActivity.UseVisualStyleBackColor = True
            Me.chkCompact.AutoSize = False
            Me.chkCompact.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.chkCompact.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkCompact.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkCompact.Location = New System.Drawing.Point(1466, 10)
            Me.chkCompact.Name = "chkCompact"
            Me.chkCompact.Size = New System.Drawing.Size(88, 30)
            Me.chkCompact.TabIndex = 5
            Me.chkCompact.Text = "축소확대"
            Me.chkCompact.UseVisualStyleBackColor = True
            Me.lblUpdateInfo.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.lblUpdateInfo.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
            Me.lblUpdateInfo.ForeColor = System.Drawing.Color.FromArgb(100, 100, 100)
            Me.lblUpdateInfo.Location = New System.Drawing.Point(1350, 9)
            Me.lblUpdateInfo.Name = "lblUpdateInfo"
            Me.lblUpdateInfo.Size = New System.Drawing.Size(230, 26)
            Me.lblUpdateInfo.TabIndex = 6
            Me.lblUpdateInfo.TextAlign = System.Drawing.ContentAlignment.MiddleRight

            ' ============================================================
            ' 메인 SplitContainer (좌: 관련영역 마스터 / 우: 교육과정 매핑)
            ' ============================================================
            Me.splitMain.BackColor = System.Drawing.Color.FromArgb(200, 200, 205)
            Me.splitMain.Dock = System.Windows.Forms.DockStyle.Fill
            Me.splitMain.Location = New System.Drawing.Point(0, 112)
            Me.splitMain.Name = "splitMain"
            Me.splitMain.Panel1.BackColor = System.Drawing.Color.White
            Me.splitMain.Panel1.Controls.Add(Me.fpF1)
            Me.splitMain.Panel1.Controls.Add(Me.leftTitlePanel)
            Me.splitMain.Panel1MinSize = 100
            Me.splitMain.Panel2.BackColor = System.Drawing.Color.White
            Me.splitMain.Panel2.Controls.Add(Me.splitRight)
            Me.splitMain.Panel2.Controls.Add(Me.rightTitlePanel)
            Me.splitMain.Panel2MinSize = 100
            Me.splitMain.Size = New System.Drawing.Size(1600, 1000)
            Me.splitMain.SplitterDistance = 620
            Me.splitMain.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
            Me.splitMain.TabIndex = 2

            ' 좌측: 관련영역 마스터
            Me.fpF1.AccessibleDescription = ""
            Me.fpF1.BackColor = System.Drawing.Color.FromArgb(250, 250, 252)
            Me.fpF1.Dock = System.Windows.Forms.DockStyle.Fill
            Me.fpF1.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
            Me.fpF1.HorizontalScrollBar.Name = ""
            Me.fpF1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.fpF1.Location = New System.Drawing.Point(0, 32)
            Me.fpF1.MessageBoxCaption = "Spread"
            Me.fpF1.Name = "fpF1"
            Me.fpF1.Size = New System.Drawing.Size(500, 968)
            Me.fpF1.TabIndex = 1
            Me.fpF1.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
            Me.fpF1.VerticalScrollBar.Name = ""
            Me.fpF1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.leftTitlePanel.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.leftTitlePanel.Controls.Add(Me.btnOpenMaster)
            Me.filterPanel.Controls.Add(Me.btnOpenEdu)
            Me.leftTitlePanel.Controls.Add(Me.leftCountLabel)
            Me.leftTitlePanel.Controls.Add(Me.leftTitleLabel)
            Me.leftTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.leftTitlePanel.Location = New System.Drawing.Point(0, 0)
            Me.leftTitlePanel.Name = "leftTitlePanel"
            Me.leftTitlePanel.Size = New System.Drawing.Size(500, 32)
            Me.leftTitlePanel.TabIndex = 0
            Me.btnOpenMaster.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnOpenMaster.BackColor = System.Drawing.Color.White
            Me.btnOpenMaster.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnOpenMaster.FlatAppearance.BorderSize = 0
            Me.btnOpenMaster.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnOpenMaster.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
            Me.btnOpenMaster.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.btnOpenMaster.Location = New System.Drawing.Point(198, 4)
            Me.btnOpenMaster.Name = "btnOpenMaster"
            Me.btnOpenMaster.Size = New System.Drawing.Size(85, 24)
            Me.btnOpenMaster.TabIndex = 2
            Me.btnOpenMaster.Text = "계획설정"
            Me.btnOpenMaster.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnOpenMaster.UseVisualStyleBackColor = False
            Me.btnOpenEdu.BackColor = System.Drawing.Color.White
            Me.btnOpenEdu.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnOpenEdu.FlatAppearance.BorderSize = 0
            Me.btnOpenEdu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnOpenEdu.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
            Me.btnOpenEdu.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.btnOpenEdu.Location = New System.Drawing.Point(782, 10)
            Me.btnOpenEdu.Name = "btnOpenEdu"
            Me.btnOpenEdu.Size = New System.Drawing.Size(110, 30)
            Me.btnOpenEdu.TabIndex = 3
            Me.btnOpenEdu.Text = "교육과정편집"
            Me.btnOpenEdu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnOpenEdu.UseVisualStyleBackColor = False
            Me.leftCountLabel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.leftCountLabel.BackColor = System.Drawing.Color.Transparent
            Me.leftCountLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.leftCountLabel.ForeColor = System.Drawing.Color.FromArgb(200, 235, 255)
            Me.leftCountLabel.Location = New System.Drawing.Point(118, 0)
            Me.leftCountLabel.Name = "leftCountLabel"
            Me.leftCountLabel.Size = New System.Drawing.Size(76, 32)
            Me.leftCountLabel.TabIndex = 1
            Me.leftCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.leftTitleLabel.BackColor = System.Drawing.Color.Transparent
            Me.leftTitleLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.leftTitleLabel.ForeColor = System.Drawing.Color.White
            Me.leftTitleLabel.Location = New System.Drawing.Point(8, 0)
            Me.leftTitleLabel.Name = "leftTitleLabel"
            Me.leftTitleLabel.Size = New System.Drawing.Size(190, 32)
            Me.leftTitleLabel.TabIndex = 0
            Me.leftTitleLabel.Text = "관련영역 마스터"
            Me.leftTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

            ' ============================================================
            ' 우측 SplitContainer (위: 교육과정 매핑 그리드 / 아래: 추가 매핑할 내용)
            ' ============================================================
            Me.splitRight.BackColor = System.Drawing.Color.FromArgb(200, 200, 205)
            Me.splitRight.Dock = System.Windows.Forms.DockStyle.Fill
            Me.splitRight.Location = New System.Drawing.Point(0, 32)
            Me.splitRight.Name = "splitRight"
            Me.splitRight.Orientation = System.Windows.Forms.Orientation.Horizontal
            Me.splitRight.Panel1.BackColor = System.Drawing.Color.White
            Me.splitRight.Panel1.Controls.Add(Me.SubjectSpread)
            Me.splitRight.Panel1MinSize = 100
            Me.splitRight.Panel2.BackColor = System.Drawing.Color.White
            Me.splitRight.Panel2.Controls.Add(Me.fpAdd)
            Me.splitRight.Panel2.Controls.Add(Me.addToolPanel)
            Me.splitRight.Panel2MinSize = 100
            Me.splitRight.Size = New System.Drawing.Size(1096, 968)
            Me.splitRight.SplitterDistance = 580
            Me.splitRight.TabIndex = 1

            ' 교육과정 매핑 (위쪽)
            Me.SubjectSpread.AccessibleDescription = ""
            Me.SubjectSpread.BackColor = System.Drawing.Color.FromArgb(250, 250, 252)
            Me.SubjectSpread.Dock = System.Windows.Forms.DockStyle.Fill
            Me.SubjectSpread.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
            Me.SubjectSpread.HorizontalScrollBar.Name = ""
            Me.SubjectSpread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.SubjectSpread.Location = New System.Drawing.Point(0, 0)
            Me.SubjectSpread.MessageBoxCaption = "Spread"
            Me.SubjectSpread.Name = "SubjectSpread"
            Me.SubjectSpread.Size = New System.Drawing.Size(1096, 580)
            Me.SubjectSpread.TabIndex = 0
            Me.SubjectSpread.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
            Me.SubjectSpread.VerticalScrollBar.Name = ""
            Me.SubjectSpread.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded

            ' 추가 매핑할 내용 (아래쪽)
            Me.fpAdd.AccessibleDescription = ""
            Me.fpAdd.BackColor = System.Drawing.Color.FromArgb(250, 250, 252)
            Me.fpAdd.Dock = System.Windows.Forms.DockStyle.Fill
            Me.fpAdd.HorizontalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
            Me.fpAdd.HorizontalScrollBar.Name = ""
            Me.fpAdd.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.fpAdd.Location = New System.Drawing.Point(0, 32)
            Me.fpAdd.MessageBoxCaption = "Spread"
            Me.fpAdd.Name = "fpAdd"
            Me.fpAdd.Size = New System.Drawing.Size(1096, 354)
            Me.fpAdd.TabIndex = 1
            Me.fpAdd.VerticalScrollBar.Buttons = New FarPoint.Win.Spread.FpScrollBarButtonCollection("BackwardLineButton,ThumbTrack,ForwardLineButton")
            Me.fpAdd.VerticalScrollBar.Name = ""
            Me.fpAdd.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            Me.addToolPanel.BackColor = System.Drawing.Color.FromArgb(230, 230, 235)
            Me.addToolPanel.Controls.Add(Me.cboAddSubject)
            Me.addToolPanel.Controls.Add(Me.addAreaLabel)
            Me.addToolPanel.Controls.Add(Me.btnAddBatch)
            Me.addToolPanel.Controls.Add(Me.txtSearch)
            Me.addToolPanel.Controls.Add(Me.btnSearch)
            Me.addToolPanel.Controls.Add(Me.chkSearchRel)
            Me.addToolPanel.Controls.Add(Me.chkSearchSubj)
            Me.addToolPanel.Controls.Add(Me.addPanelLabel)
            Me.addToolPanel.Controls.Add(Me.btnAddPanelClose)
            Me.addToolPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.addToolPanel.Location = New System.Drawing.Point(0, 0)
            Me.addToolPanel.Name = "addToolPanel"
            Me.addToolPanel.Size = New System.Drawing.Size(1096, 32)
            Me.addToolPanel.TabIndex = 0
            Me.cboAddSubject.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboAddSubject.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.cboAddSubject.Location = New System.Drawing.Point(8, 4)
            Me.cboAddSubject.Name = "cboAddSubject"
            Me.cboAddSubject.Size = New System.Drawing.Size(140, 25)
            Me.cboAddSubject.TabIndex = 0
            Me.addAreaLabel.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.addAreaLabel.ForeColor = System.Drawing.Color.FromArgb(0, 0, 190)
            Me.addAreaLabel.Location = New System.Drawing.Point(155, 0)
            Me.addAreaLabel.Name = "addAreaLabel"
            Me.addAreaLabel.Size = New System.Drawing.Size(310, 32)
            Me.addAreaLabel.TabIndex = 7
            Me.addAreaLabel.Text = "좌측에서 관련영역을 선택하세요"
            Me.addAreaLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.txtSearch.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.txtSearch.Location = New System.Drawing.Point(470, 4)
            Me.txtSearch.Name = "txtSearch"
            Me.txtSearch.Size = New System.Drawing.Size(190, 31)
            Me.txtSearch.TabIndex = 2
            Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(92, 184, 92)
            Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnSearch.FlatAppearance.BorderSize = 0
            Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnSearch.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
            Me.btnSearch.ForeColor = System.Drawing.Color.White
            Me.btnSearch.Location = New System.Drawing.Point(665, 3)
            Me.btnSearch.Name = "btnSearch"
            Me.btnSearch.Size = New System.Drawing.Size(70, 26)
            Me.btnSearch.TabIndex = 3
            Me.btnSearch.Text = "조 회"
            Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnSearch.UseVisualStyleBackColor = False
            Me.chkSearchRel.AutoSize = True
            Me.chkSearchRel.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkSearchRel.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkSearchRel.Location = New System.Drawing.Point(835, 5)
            Me.chkSearchRel.Name = "chkSearchRel"
            Me.chkSearchRel.Size = New System.Drawing.Size(74, 25)
            Me.chkSearchRel.TabIndex = 4
            Me.chkSearchRel.Text = "관련성"
            Me.chkSearchRel.UseVisualStyleBackColor = True
            Me.chkSearchRel.Visible = False
            Me.chkSearchSubj.AutoSize = True
            Me.chkSearchSubj.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.chkSearchSubj.ForeColor = System.Drawing.Color.FromArgb(60, 60, 65)
            Me.chkSearchSubj.Location = New System.Drawing.Point(915, 5)
            Me.chkSearchSubj.Name = "chkSearchSubj"
            Me.chkSearchSubj.Size = New System.Drawing.Size(60, 25)
            Me.chkSearchSubj.TabIndex = 5
            Me.chkSearchSubj.Text = "교과"
            Me.chkSearchSubj.UseVisualStyleBackColor = True
            Me.chkSearchSubj.Visible = False
            Me.addPanelLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.addPanelLabel.ForeColor = System.Drawing.Color.FromArgb(0, 0, 190)
            Me.addPanelLabel.Location = New System.Drawing.Point(745, 0)
            Me.addPanelLabel.Name = "addPanelLabel"
            Me.addPanelLabel.Size = New System.Drawing.Size(480, 32)
            Me.addPanelLabel.TabIndex = 0
            Me.addPanelLabel.Text = "* 아래 내용을 클릭하시면 추가 됩니다."
            Me.addPanelLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.btnAddBatch.BackColor = System.Drawing.Color.FromArgb(46, 139, 87)
            Me.btnAddBatch.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnAddBatch.FlatAppearance.BorderSize = 0
            Me.btnAddBatch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnAddBatch.Font = New System.Drawing.Font("맑은 고딕", 8.5!, System.Drawing.FontStyle.Bold)
            Me.btnAddBatch.ForeColor = System.Drawing.Color.White
            Me.btnAddBatch.Location = New System.Drawing.Point(388, 3)
            Me.btnAddBatch.Name = "btnAddBatch"
            Me.btnAddBatch.Size = New System.Drawing.Size(132, 26)
            Me.btnAddBatch.TabIndex = 6
            Me.btnAddBatch.Text = "선택행 추가"
            Me.btnAddBatch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnAddBatch.UseVisualStyleBackColor = False
            Me.btnAddBatch.Visible = False
            Me.btnAddPanelClose.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnAddPanelClose.BackColor = System.Drawing.Color.FromArgb(120, 120, 128)
            Me.btnAddPanelClose.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnAddPanelClose.FlatAppearance.BorderSize = 0
            Me.btnAddPanelClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnAddPanelClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnAddPanelClose.ForeColor = System.Drawing.Color.White
            Me.btnAddPanelClose.Location = New System.Drawing.Point(1000, 3)
            Me.btnAddPanelClose.Name = "btnAddPanelClose"
            Me.btnAddPanelClose.Size = New System.Drawing.Size(90, 26)
            Me.btnAddPanelClose.TabIndex = 1
            Me.btnAddPanelClose.Text = "닫 기"
            Me.btnAddPanelClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnAddPanelClose.UseVisualStyleBackColor = False
            Me.rightTitlePanel.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.rightTitlePanel.Controls.Add(Me.btnUnsetFix)
            Me.rightTitlePanel.Controls.Add(Me.titleSelectedArea)
            Me.rightTitlePanel.Controls.Add(Me.rightCountLabel)
            Me.rightTitlePanel.Controls.Add(Me.rightTitleLabel)
            Me.rightTitlePanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.rightTitlePanel.Location = New System.Drawing.Point(0, 0)
            Me.rightTitlePanel.Name = "rightTitlePanel"
            Me.rightTitlePanel.Size = New System.Drawing.Size(1096, 32)
            Me.rightTitlePanel.TabIndex = 0
            Me.titleSelectedArea.BackColor = System.Drawing.Color.Transparent
            Me.titleSelectedArea.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
            Me.titleSelectedArea.ForeColor = System.Drawing.Color.FromArgb(255, 235, 170)
            Me.titleSelectedArea.Location = New System.Drawing.Point(140, 0)
            Me.titleSelectedArea.Name = "titleSelectedArea"
            Me.titleSelectedArea.Size = New System.Drawing.Size(580, 32)
            Me.titleSelectedArea.TabIndex = 3
            Me.titleSelectedArea.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
            Me.rightCountLabel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right
            Me.rightCountLabel.BackColor = System.Drawing.Color.Transparent
            Me.rightCountLabel.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.rightCountLabel.ForeColor = System.Drawing.Color.FromArgb(200, 200, 210)
            Me.rightCountLabel.Location = New System.Drawing.Point(700, 0)
            Me.rightCountLabel.Name = "rightCountLabel"
            Me.rightCountLabel.Size = New System.Drawing.Size(278, 32)
            Me.rightCountLabel.TabIndex = 1
            Me.rightCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
            Me.btnUnsetFix.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnUnsetFix.BackColor = System.Drawing.Color.FromArgb(228, 183, 105)
            Me.btnUnsetFix.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnUnsetFix.FlatAppearance.BorderSize = 0
            Me.btnUnsetFix.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnUnsetFix.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnUnsetFix.ForeColor = System.Drawing.Color.White
            Me.btnUnsetFix.Location = New System.Drawing.Point(984, 3)
            Me.btnUnsetFix.Name = "btnUnsetFix"
            Me.btnUnsetFix.Size = New System.Drawing.Size(104, 26)
            Me.btnUnsetFix.TabIndex = 4
            Me.btnUnsetFix.Text = "미설정 정리"
            Me.btnUnsetFix.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnUnsetFix.UseVisualStyleBackColor = False
            Me.btnUnsetFix.Visible = False
            Me.rightTitleLabel.BackColor = System.Drawing.Color.Transparent
            Me.rightTitleLabel.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Me.rightTitleLabel.ForeColor = System.Drawing.Color.White
            Me.rightTitleLabel.Location = New System.Drawing.Point(8, 0)
            Me.rightTitleLabel.Name = "rightTitleLabel"
            Me.rightTitleLabel.Size = New System.Drawing.Size(130, 32)
            Me.rightTitleLabel.TabIndex = 0
            Me.rightTitleLabel.Text = "교육과정 매핑"
            Me.rightTitleLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

            ' ============================================================
            ' 하단 통계 바
            ' ============================================================
            Me.toolPanel.BackColor = System.Drawing.Color.FromArgb(230, 238, 248)
            Me.toolPanel.Controls.Add(Me.btnClear)
            Me.toolPanel.Controls.Add(Me.chkArea1)
            Me.toolPanel.Controls.Add(Me.chkArea2)
            Me.toolPanel.Controls.Add(Me.chkArea3)
            Me.filterPanel.Controls.Add(Me.chkCompact)
            Me.toolPanel.Controls.Add(Me.lblUpdateInfo)
            Me.toolPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.toolPanel.Location = New System.Drawing.Point(0, 1112)
            Me.toolPanel.Name = "toolPanel"
            Me.toolPanel.Padding = New System.Windows.Forms.Padding(10, 7, 10, 7)
            Me.toolPanel.Size = New System.Drawing.Size(1600, 44)
            Me.toolPanel.TabIndex = 3
            Me.btnClear.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.btnClear.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnClear.FlatAppearance.BorderSize = 0
            Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnClear.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnClear.ForeColor = System.Drawing.Color.White
            Me.btnClear.Location = New System.Drawing.Point(136, 7)
            Me.btnClear.Name = "btnClear"
            Me.btnClear.Size = New System.Drawing.Size(112, 30)
            Me.btnClear.TabIndex = 1
            Me.btnClear.Text = "전체보기"
            Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnClear.UseVisualStyleBackColor = False
            Me.btnAutoAdd.BackColor = System.Drawing.Color.FromArgb(27, 124, 74)
            Me.btnAutoAdd.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnAutoAdd.FlatAppearance.BorderSize = 0
            Me.btnAutoAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnAutoAdd.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnAutoAdd.ForeColor = System.Drawing.Color.White
            Me.btnAutoAdd.Location = New System.Drawing.Point(1082, 10)
            Me.btnAutoAdd.Name = "btnAutoAdd"
            Me.btnAutoAdd.Size = New System.Drawing.Size(88, 30)
            Me.btnAutoAdd.TabIndex = 2
            Me.btnAutoAdd.Text = "자동추가조정"
            Me.btnAutoAdd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnAutoAdd.UseVisualStyleBackColor = False
            Me.btnManualAdd.BackColor = System.Drawing.Color.FromArgb(52, 152, 219)
            Me.btnManualAdd.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnManualAdd.FlatAppearance.BorderSize = 0
            Me.btnManualAdd.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnManualAdd.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnManualAdd.ForeColor = System.Drawing.Color.White
            Me.btnManualAdd.Location = New System.Drawing.Point(894, 10)
            Me.btnManualAdd.Name = "btnManualAdd"
            Me.btnManualAdd.Size = New System.Drawing.Size(88, 30)
            Me.btnManualAdd.TabIndex = 3
            Me.btnManualAdd.Text = "수동 추가"
            Me.btnManualAdd.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnManualAdd.UseVisualStyleBackColor = False
            Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(220, 80, 80)
            Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnDelete.FlatAppearance.BorderSize = 0
            Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnDelete.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnDelete.ForeColor = System.Drawing.Color.White
            Me.btnDelete.Location = New System.Drawing.Point(988, 10)
            Me.btnDelete.Name = "btnDelete"
            Me.btnDelete.Size = New System.Drawing.Size(88, 30)
            Me.btnDelete.TabIndex = 4
            Me.btnDelete.Text = "영역 삭제"
            Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnDelete.UseVisualStyleBackColor = False
            Me.btnHwpEdit.BackColor = System.Drawing.Color.FromArgb(44, 62, 80)
            Me.btnHwpEdit.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnHwpEdit.FlatAppearance.BorderSize = 0
            Me.btnHwpEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnHwpEdit.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnHwpEdit.ForeColor = System.Drawing.Color.White
            Me.btnHwpEdit.Location = New System.Drawing.Point(1360, 10)
            Me.btnHwpEdit.Name = "btnHwpEdit"
            Me.btnHwpEdit.Size = New System.Drawing.Size(96, 30)
            Me.btnHwpEdit.TabIndex = 6
            Me.btnHwpEdit.Text = "한글 편집"
            Me.btnHwpEdit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnHwpEdit.UseVisualStyleBackColor = False
            Me.btnHwpSisu.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnHwpSisu.BackColor = System.Drawing.Color.White
            Me.btnHwpSisu.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnHwpSisu.FlatAppearance.BorderSize = 0
            Me.btnHwpSisu.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnHwpSisu.Font = New System.Drawing.Font("맑은 고딕", 8.0!, System.Drawing.FontStyle.Bold)
            Me.btnHwpSisu.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
            Me.btnHwpSisu.Location = New System.Drawing.Point(289, 4)
            Me.btnHwpSisu.Name = "btnHwpSisu"
            Me.btnHwpSisu.Size = New System.Drawing.Size(76, 24)
            Me.btnHwpSisu.TabIndex = 4
            Me.btnHwpSisu.Text = "한글 HWP"
            Me.btnHwpSisu.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnHwpSisu.UseVisualStyleBackColor = False
            Me.btnSave.BackColor = System.Drawing.Color.FromArgb(228, 183, 105)
            Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnSave.FlatAppearance.BorderSize = 0
            Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnSave.ForeColor = System.Drawing.Color.FromArgb(60, 60, 60)
            Me.btnSave.Location = New System.Drawing.Point(1176, 10)
            Me.btnSave.Name = "btnSave"
            Me.btnSave.Size = New System.Drawing.Size(90, 30)
            Me.btnSave.TabIndex = 7
            Me.btnSave.Text = "저  장"
            Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnSave.UseVisualStyleBackColor = False

            ' ============================================================
            ' 푸터
            ' ============================================================
            Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(45, 55, 72)
            Me.footerPanel.Controls.Add(Me.footerLabel)
            Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.footerPanel.Location = New System.Drawing.Point(0, 1156)
            Me.footerPanel.Name = "footerPanel"
            Me.footerPanel.Size = New System.Drawing.Size(1600, 30)
            Me.footerPanel.TabIndex = 4
            Me.footerLabel.BackColor = System.Drawing.Color.Transparent
            Me.footerLabel.Dock = System.Windows.Forms.DockStyle.Fill
            Me.footerLabel.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
            Me.footerLabel.ForeColor = System.Drawing.Color.FromArgb(180, 195, 215)
            Me.footerLabel.Location = New System.Drawing.Point(0, 0)
            Me.footerLabel.Name = "footerLabel"
            Me.footerLabel.Padding = New System.Windows.Forms.Padding(12, 0, 12, 0)
            Me.footerLabel.Size = New System.Drawing.Size(1600, 30)
            Me.footerLabel.TabIndex = 0
            Me.footerLabel.Text = "  EASYEDU 교육과정 2026  |  관련영역 매핑"
            Me.footerLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft

            ' ============================================================
            ' 루트 폼
            ' ============================================================
            Me.Appearance.Options.UseFont = True
            Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 25.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.ClientSize = New System.Drawing.Size(1700, 1186)
            Me.Controls.Add(Me.splitMain)
            Me.Controls.Add(Me.toolPanel)
            Me.Controls.Add(Me.footerPanel)
            Me.Controls.Add(Me.filterPanel)
            Me.Controls.Add(Me.headerPanel)
            Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
            Me.MaximizeBox = True
            Me.MinimizeBox = True
            Me.MinimumSize = New System.Drawing.Size(900, 600)
            Me.Name = "RelatedAreaMapperForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "EASYEDU 교육과정 2026 - 관련영역 매핑"
            Me.headerPanel.ResumeLayout(False)
            Me.filterPanel.ResumeLayout(False)
            Me.filterPanel.PerformLayout()
            Me.splitMain.Panel1.ResumeLayout(False)
            Me.splitMain.Panel2.ResumeLayout(False)
            CType(Me.splitMain, System.ComponentModel.ISupportInitialize).EndInit()
            Me.splitMain.ResumeLayout(False)
            CType(Me.fpF1, System.ComponentModel.ISupportInitialize).EndInit()
            Me.leftTitlePanel.ResumeLayout(False)
            Me.splitRight.Panel1.ResumeLayout(False)
            Me.splitRight.Panel2.ResumeLayout(False)
            CType(Me.splitRight, System.ComponentModel.ISupportInitialize).EndInit()
            Me.splitRight.ResumeLayout(False)
            CType(Me.SubjectSpread, System.ComponentModel.ISupportInitialize).EndInit()
            CType(Me.fpAdd, System.ComponentModel.ISupportInitialize).EndInit()
            Me.addToolPanel.ResumeLayout(False)
            Me.addToolPanel.PerformLayout()
            Me.rightTitlePanel.ResumeLayout(False)
            Me.toolPanel.ResumeLayout(False)
            Me.footerPanel.ResumeLayout(False)
            Me.ResumeLayout(False)
        End Sub

    End Class

End Namespace
