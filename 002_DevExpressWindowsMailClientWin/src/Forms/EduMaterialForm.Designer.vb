Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EduMaterialForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private Sub InitializeComponent()
        Me.sidebarPanel = New System.Windows.Forms.Panel()
        Me.btnWork = New System.Windows.Forms.Button()
        Me.btnGSchool = New System.Windows.Forms.Button()
        Me.btnG1 = New System.Windows.Forms.Button()
        Me.btnG2 = New System.Windows.Forms.Button()
        Me.btnG3 = New System.Windows.Forms.Button()
        Me.btnG4 = New System.Windows.Forms.Button()
        Me.btnG5 = New System.Windows.Forms.Button()
        Me.btnG6 = New System.Windows.Forms.Button()
        Me.btnGCommon = New System.Windows.Forms.Button()
        Me.btnGReq = New System.Windows.Forms.Button()
        Me.toolbarPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtSearch = New System.Windows.Forms.TextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.btnReq = New System.Windows.Forms.Button()
        Me.btnReg = New System.Windows.Forms.Button()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.btnEdit = New System.Windows.Forms.Button()
        Me.btnDel = New System.Windows.Forms.Button()
        Me.gridFiles = New DevExpress.XtraGrid.GridControl()
        Me.gvFiles = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.pagingPanel = New System.Windows.Forms.Panel()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.lblPage = New System.Windows.Forms.Label()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.sidebarPanel.SuspendLayout()
        Me.toolbarPanel.SuspendLayout()
        CType(Me.gridFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gvFiles, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pagingPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'sidebarPanel
        '
        Me.sidebarPanel.BackColor = System.Drawing.Color.White
        Me.sidebarPanel.Controls.Add(Me.btnGSchool)
        Me.sidebarPanel.Controls.Add(Me.btnG1)
        Me.sidebarPanel.Controls.Add(Me.btnG2)
        Me.sidebarPanel.Controls.Add(Me.btnG3)
        Me.sidebarPanel.Controls.Add(Me.btnG4)
        Me.sidebarPanel.Controls.Add(Me.btnG5)
        Me.sidebarPanel.Controls.Add(Me.btnG6)
        Me.sidebarPanel.Controls.Add(Me.btnGCommon)
        Me.sidebarPanel.Controls.Add(Me.btnGReq)
        Me.sidebarPanel.Controls.Add(Me.btnWork)
        Me.sidebarPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.sidebarPanel.Location = New System.Drawing.Point(0, 0)
        Me.sidebarPanel.Name = "sidebarPanel"
        Me.sidebarPanel.Size = New System.Drawing.Size(168, 736)
        Me.sidebarPanel.TabIndex = 0
        '
        'btnWork
        '
        Me.btnWork.BackColor = System.Drawing.Color.FromArgb(228, 183, 105)
        Me.btnWork.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.btnWork.FlatAppearance.BorderSize = 0
        Me.btnWork.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnWork.Font = New System.Drawing.Font("맑은 고딕", 11.0F, System.Drawing.FontStyle.Bold)
        Me.btnWork.ForeColor = System.Drawing.Color.White
        Me.btnWork.Location = New System.Drawing.Point(0, 650)
        Me.btnWork.Name = "btnWork"
        Me.btnWork.Size = New System.Drawing.Size(168, 50)
        Me.btnWork.TabIndex = 9
        Me.btnWork.Text = "업무자료실 ▸"
        Me.btnWork.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnWork.UseVisualStyleBackColor = False
        Me.btnWork.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnGSchool
        '
        Me.btnGSchool.FlatAppearance.BorderSize = 0
        Me.btnGSchool.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGSchool.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnGSchool.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnGSchool.Location = New System.Drawing.Point(0, 14)
        Me.btnGSchool.Name = "btnGSchool"
        Me.btnGSchool.Size = New System.Drawing.Size(168, 42)
        Me.btnGSchool.TabIndex = 0
        Me.btnGSchool.Tag = "우리"
        Me.btnGSchool.Text = "우리학교"
        Me.btnGSchool.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGSchool.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnGSchool.UseVisualStyleBackColor = False
        Me.btnGSchool.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnG1
        '
        Me.btnG1.FlatAppearance.BorderSize = 0
        Me.btnG1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG1.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnG1.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnG1.Location = New System.Drawing.Point(0, 56)
        Me.btnG1.Name = "btnG1"
        Me.btnG1.Size = New System.Drawing.Size(168, 42)
        Me.btnG1.TabIndex = 1
        Me.btnG1.Tag = "1학년"
        Me.btnG1.Text = "1학년"
        Me.btnG1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnG1.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnG1.UseVisualStyleBackColor = False
        Me.btnG1.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnG2
        '
        Me.btnG2.FlatAppearance.BorderSize = 0
        Me.btnG2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG2.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnG2.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnG2.Location = New System.Drawing.Point(0, 98)
        Me.btnG2.Name = "btnG2"
        Me.btnG2.Size = New System.Drawing.Size(168, 42)
        Me.btnG2.TabIndex = 2
        Me.btnG2.Tag = "2학년"
        Me.btnG2.Text = "2학년"
        Me.btnG2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnG2.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnG2.UseVisualStyleBackColor = False
        Me.btnG2.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnG3
        '
        Me.btnG3.FlatAppearance.BorderSize = 0
        Me.btnG3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG3.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnG3.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnG3.Location = New System.Drawing.Point(0, 140)
        Me.btnG3.Name = "btnG3"
        Me.btnG3.Size = New System.Drawing.Size(168, 42)
        Me.btnG3.TabIndex = 3
        Me.btnG3.Tag = "3학년"
        Me.btnG3.Text = "3학년"
        Me.btnG3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnG3.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnG3.UseVisualStyleBackColor = False
        Me.btnG3.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnG4
        '
        Me.btnG4.FlatAppearance.BorderSize = 0
        Me.btnG4.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG4.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnG4.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnG4.Location = New System.Drawing.Point(0, 182)
        Me.btnG4.Name = "btnG4"
        Me.btnG4.Size = New System.Drawing.Size(168, 42)
        Me.btnG4.TabIndex = 4
        Me.btnG4.Tag = "4학년"
        Me.btnG4.Text = "4학년"
        Me.btnG4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnG4.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnG4.UseVisualStyleBackColor = False
        Me.btnG4.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnG5
        '
        Me.btnG5.FlatAppearance.BorderSize = 0
        Me.btnG5.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG5.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnG5.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnG5.Location = New System.Drawing.Point(0, 224)
        Me.btnG5.Name = "btnG5"
        Me.btnG5.Size = New System.Drawing.Size(168, 42)
        Me.btnG5.TabIndex = 5
        Me.btnG5.Tag = "5학년"
        Me.btnG5.Text = "5학년"
        Me.btnG5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnG5.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnG5.UseVisualStyleBackColor = False
        Me.btnG5.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnG6
        '
        Me.btnG6.FlatAppearance.BorderSize = 0
        Me.btnG6.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnG6.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnG6.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnG6.Location = New System.Drawing.Point(0, 266)
        Me.btnG6.Name = "btnG6"
        Me.btnG6.Size = New System.Drawing.Size(168, 42)
        Me.btnG6.TabIndex = 6
        Me.btnG6.Tag = "6학년"
        Me.btnG6.Text = "6학년"
        Me.btnG6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnG6.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnG6.UseVisualStyleBackColor = False
        Me.btnG6.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnGCommon
        '
        Me.btnGCommon.FlatAppearance.BorderSize = 0
        Me.btnGCommon.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGCommon.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnGCommon.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnGCommon.Location = New System.Drawing.Point(0, 308)
        Me.btnGCommon.Name = "btnGCommon"
        Me.btnGCommon.Size = New System.Drawing.Size(168, 42)
        Me.btnGCommon.TabIndex = 7
        Me.btnGCommon.Tag = "공통"
        Me.btnGCommon.Text = "공통"
        Me.btnGCommon.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGCommon.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnGCommon.UseVisualStyleBackColor = False
        Me.btnGCommon.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnGReq
        '
        Me.btnGReq.FlatAppearance.BorderSize = 0
        Me.btnGReq.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGReq.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.btnGReq.ForeColor = System.Drawing.Color.FromArgb(74, 91, 110)
        Me.btnGReq.Location = New System.Drawing.Point(0, 350)
        Me.btnGReq.Name = "btnGReq"
        Me.btnGReq.Size = New System.Drawing.Size(168, 42)
        Me.btnGReq.TabIndex = 8
        Me.btnGReq.Tag = "요청"
        Me.btnGReq.Text = "요청"
        Me.btnGReq.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnGReq.Padding = New System.Windows.Forms.Padding(22, 0, 0, 0)
        Me.btnGReq.UseVisualStyleBackColor = False
        Me.btnGReq.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'toolbarPanel
        '
        Me.toolbarPanel.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.toolbarPanel.Controls.Add(Me.lblTitle)
        Me.toolbarPanel.Controls.Add(Me.txtSearch)
        Me.toolbarPanel.Controls.Add(Me.btnSearch)
        Me.toolbarPanel.Controls.Add(Me.btnReq)
        Me.toolbarPanel.Controls.Add(Me.btnReg)
        Me.toolbarPanel.Controls.Add(Me.lblNotice)
        Me.toolbarPanel.Controls.Add(Me.btnEdit)
        Me.toolbarPanel.Controls.Add(Me.btnDel)
        Me.toolbarPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toolbarPanel.Location = New System.Drawing.Point(0, 0)
        Me.toolbarPanel.Name = "toolbarPanel"
        Me.toolbarPanel.Size = New System.Drawing.Size(1320, 104)
        Me.toolbarPanel.TabIndex = 1
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 16.0F, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(18, 14)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "학습자료실"
        '
        'txtSearch
        '
        Me.txtSearch.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.txtSearch.Font = New System.Drawing.Font("맑은 고딕", 10.5F)
        Me.txtSearch.Location = New System.Drawing.Point(170, 20)
        Me.txtSearch.Name = "txtSearch"
        Me.txtSearch.Size = New System.Drawing.Size(240, 27)
        Me.txtSearch.TabIndex = 0
        '
        'btnSearch
        '
        Me.btnSearch.BackColor = System.Drawing.Color.White
        Me.btnSearch.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(240, 244, 248)
        Me.btnSearch.FlatAppearance.BorderSize = 0
        Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSearch.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.btnSearch.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnSearch.Location = New System.Drawing.Point(416, 16)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(70, 31)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "조회"
        Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSearch.UseVisualStyleBackColor = False
        Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnReq
        '
        Me.btnReq.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnReq.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(45, 100, 160)
        Me.btnReq.Enabled = False
        Me.btnReq.FlatAppearance.BorderSize = 0
        Me.btnReq.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReq.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.btnReq.ForeColor = System.Drawing.Color.White
        Me.btnReq.Location = New System.Drawing.Point(510, 16)
        Me.btnReq.Name = "btnReq"
        Me.btnReq.Size = New System.Drawing.Size(110, 31)
        Me.btnReq.TabIndex = 2
        Me.btnReq.Text = "+ 자료요청"
        Me.btnReq.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnReq.UseVisualStyleBackColor = False
        '
        'btnReg
        '
        Me.btnReg.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnReg.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(45, 100, 160)
        Me.btnReg.Enabled = False
        Me.btnReg.FlatAppearance.BorderSize = 0
        Me.btnReg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReg.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.btnReg.ForeColor = System.Drawing.Color.White
        Me.btnReg.Location = New System.Drawing.Point(628, 16)
        Me.btnReg.Name = "btnReg"
        Me.btnReg.Size = New System.Drawing.Size(110, 31)
        Me.btnReg.TabIndex = 3
        Me.btnReg.Text = "+ 자료등록"
        Me.btnReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnReg.UseVisualStyleBackColor = False
        '
        'lblNotice
        '
        Me.lblNotice.AutoSize = True
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(188, 212, 234)
        Me.lblNotice.Location = New System.Drawing.Point(18, 66)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Text = "★★★ 학습자료실의 모든 자료는 전국 학교 간에 서로 공유됩니다"
        '
        'btnEdit
        '
        Me.btnEdit.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnEdit.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnEdit.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(45, 100, 160)
        Me.btnEdit.Enabled = False
        Me.btnEdit.FlatAppearance.BorderSize = 0
        Me.btnEdit.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEdit.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.btnEdit.ForeColor = System.Drawing.Color.White
        Me.btnEdit.Location = New System.Drawing.Point(1148, 62)
        Me.btnEdit.Name = "btnEdit"
        Me.btnEdit.Size = New System.Drawing.Size(74, 30)
        Me.btnEdit.TabIndex = 4
        Me.btnEdit.Text = "수정"
        Me.btnEdit.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnEdit.UseVisualStyleBackColor = False
        '
        'btnDel
        '
        Me.btnDel.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
        Me.btnDel.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnDel.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(45, 100, 160)
        Me.btnDel.Enabled = False
        Me.btnDel.FlatAppearance.BorderSize = 0
        Me.btnDel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDel.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.btnDel.ForeColor = System.Drawing.Color.White
        Me.btnDel.Location = New System.Drawing.Point(1230, 62)
        Me.btnDel.Name = "btnDel"
        Me.btnDel.Size = New System.Drawing.Size(74, 30)
        Me.btnDel.TabIndex = 5
        Me.btnDel.Text = "삭제"
        Me.btnDel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDel.UseVisualStyleBackColor = False
        '
        'gridFiles
        '
        Me.gridFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridFiles.Location = New System.Drawing.Point(168, 104)
        Me.gridFiles.MainView = Me.gvFiles
        Me.gridFiles.Name = "gridFiles"
        Me.gridFiles.Size = New System.Drawing.Size(1152, 692)
        Me.gridFiles.TabIndex = 2
        Me.gridFiles.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.gvFiles})
        '
        'gvFiles
        '
        Me.gvFiles.GridControl = Me.gridFiles
        Me.gvFiles.Name = "gvFiles"
        Me.gvFiles.OptionsBehavior.Editable = False
        Me.gvFiles.OptionsView.ColumnAutoWidth = True
        Me.gvFiles.OptionsView.ShowGroupPanel = False
        '
        'pagingPanel
        '
        Me.pagingPanel.BackColor = System.Drawing.Color.White
        Me.pagingPanel.Controls.Add(Me.btnPrev)
        Me.pagingPanel.Controls.Add(Me.lblPage)
        Me.pagingPanel.Controls.Add(Me.btnNext)
        Me.pagingPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pagingPanel.Location = New System.Drawing.Point(168, 796)
        Me.pagingPanel.Name = "pagingPanel"
        Me.pagingPanel.Size = New System.Drawing.Size(1152, 44)
        Me.pagingPanel.TabIndex = 3
        '
        'btnPrev
        '
        Me.btnPrev.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnPrev.BackColor = System.Drawing.Color.White
        Me.btnPrev.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(216, 226, 238)
        Me.btnPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPrev.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.btnPrev.ForeColor = System.Drawing.Color.FromArgb(90, 100, 115)
        Me.btnPrev.Location = New System.Drawing.Point(476, 7)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(80, 30)
        Me.btnPrev.TabIndex = 0
        Me.btnPrev.Text = "◂ 이전"
        Me.btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnPrev.UseVisualStyleBackColor = False
        Me.btnPrev.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'lblPage
        '
        Me.lblPage.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblPage.Font = New System.Drawing.Font("맑은 고딕", 10.5F, System.Drawing.FontStyle.Bold)
        Me.lblPage.ForeColor = System.Drawing.Color.FromArgb(60, 60, 60)
        Me.lblPage.Location = New System.Drawing.Point(562, 12)
        Me.lblPage.Name = "lblPage"
        Me.lblPage.Size = New System.Drawing.Size(110, 22)
        Me.lblPage.TabIndex = 1
        Me.lblPage.Text = "1 / 1"
        Me.lblPage.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnNext
        '
        Me.btnNext.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.btnNext.BackColor = System.Drawing.Color.White
        Me.btnNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(216, 226, 238)
        Me.btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnNext.Font = New System.Drawing.Font("맑은 고딕", 10.0F)
        Me.btnNext.ForeColor = System.Drawing.Color.FromArgb(90, 100, 115)
        Me.btnNext.Location = New System.Drawing.Point(678, 7)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(80, 30)
        Me.btnNext.TabIndex = 2
        Me.btnNext.Text = "다음 ▸"
        Me.btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnNext.UseVisualStyleBackColor = False
        Me.btnNext.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'EduMaterialForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.FromArgb(231, 238, 246)
        Me.ClientSize = New System.Drawing.Size(1320, 840)
        Me.Controls.Add(Me.gridFiles)
        Me.Controls.Add(Me.pagingPanel)
        Me.Controls.Add(Me.sidebarPanel)
        Me.Controls.Add(Me.toolbarPanel)
        Me.MinimumSize = New System.Drawing.Size(1200, 720)
        Me.Name = "EduMaterialForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "학습자료실"
        Me.sidebarPanel.ResumeLayout(False)
        Me.toolbarPanel.ResumeLayout(False)
        Me.toolbarPanel.PerformLayout()
        CType(Me.gridFiles, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gvFiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pagingPanel.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents sidebarPanel As Panel
    Friend WithEvents btnWork As Button
    Friend WithEvents btnGSchool As System.Windows.Forms.Button
    Friend WithEvents btnG1 As System.Windows.Forms.Button
    Friend WithEvents btnG2 As System.Windows.Forms.Button
    Friend WithEvents btnG3 As System.Windows.Forms.Button
    Friend WithEvents btnG4 As System.Windows.Forms.Button
    Friend WithEvents btnG5 As System.Windows.Forms.Button
    Friend WithEvents btnG6 As System.Windows.Forms.Button
    Friend WithEvents btnGCommon As System.Windows.Forms.Button
    Friend WithEvents btnGReq As System.Windows.Forms.Button
    Friend WithEvents toolbarPanel As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents txtSearch As System.Windows.Forms.TextBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnReq As System.Windows.Forms.Button
    Friend WithEvents btnReg As System.Windows.Forms.Button
    Friend WithEvents lblNotice As System.Windows.Forms.Label
    Friend WithEvents btnEdit As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents gridFiles As DevExpress.XtraGrid.GridControl
    Friend WithEvents gvFiles As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents pagingPanel As Panel
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents lblPage As System.Windows.Forms.Label
    Friend WithEvents btnNext As System.Windows.Forms.Button
End Class
End Namespace
