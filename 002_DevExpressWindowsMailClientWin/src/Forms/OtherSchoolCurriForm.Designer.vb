Namespace Forms
    Partial Class OtherSchoolCurriForm
        Inherits EduXtraForm

        'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then
                    components.Dispose()
                End If
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        'Windows Form 디자이너에 필요합니다.
        Private components As System.ComponentModel.IContainer

        Friend WithEvents headerPanel As System.Windows.Forms.Panel
        Friend WithEvents headerLabel As System.Windows.Forms.Label
        Friend WithEvents lblScope As System.Windows.Forms.Label
        Friend WithEvents filterPanel As System.Windows.Forms.Panel
        Friend WithEvents lblGrade As System.Windows.Forms.Label
        Friend WithEvents lblHakki As System.Windows.Forms.Label
        Friend WithEvents cboHakki As System.Windows.Forms.ComboBox
        Friend WithEvents lblSubj As System.Windows.Forms.Label
        Friend WithEvents cboSubj As System.Windows.Forms.ComboBox
        Friend WithEvents lblSido As System.Windows.Forms.Label
        Friend WithEvents cboSido As System.Windows.Forms.ComboBox
        Friend WithEvents btnSearch As System.Windows.Forms.Button
        Friend WithEvents lblCount As System.Windows.Forms.Label
        Friend WithEvents lvSchools As System.Windows.Forms.ListView
        Friend WithEvents colSchool As System.Windows.Forms.ColumnHeader
        Friend WithEvents colSubj As System.Windows.Forms.ColumnHeader
        Friend WithEvents colCha As System.Windows.Forms.ColumnHeader
        Friend WithEvents colDown As System.Windows.Forms.ColumnHeader
        Friend WithEvents colTime As System.Windows.Forms.ColumnHeader
        Friend WithEvents dgvPreview As System.Windows.Forms.DataGridView
        Friend WithEvents footerPanel As System.Windows.Forms.Panel
        Friend WithEvents lblHint As System.Windows.Forms.Label
        Friend WithEvents btnAll As System.Windows.Forms.Button
        Friend WithEvents btnKOnly As System.Windows.Forms.Button
        Friend WithEvents btnContent As System.Windows.Forms.Button
        Friend WithEvents btnCompare As System.Windows.Forms.Button
        Friend WithEvents btnCloseX As System.Windows.Forms.Button

        <System.Diagnostics.DebuggerStepThrough()>
        Private Sub InitializeComponent()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.headerLabel = New System.Windows.Forms.Label()
            Me.lblScope = New System.Windows.Forms.Label()
            Me.filterPanel = New System.Windows.Forms.Panel()
            Me.lblGrade = New System.Windows.Forms.Label()
            Me.lblHakki = New System.Windows.Forms.Label()
            Me.cboHakki = New System.Windows.Forms.ComboBox()
            Me.lblSubj = New System.Windows.Forms.Label()
            Me.cboSubj = New System.Windows.Forms.ComboBox()
            Me.lblSido = New System.Windows.Forms.Label()
            Me.cboSido = New System.Windows.Forms.ComboBox()
            Me.btnSearch = New System.Windows.Forms.Button()
            Me.lblCount = New System.Windows.Forms.Label()
            Me.lvSchools = New System.Windows.Forms.ListView()
            Me.colSchool = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.colSubj = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.colCha = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.colDown = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.colTime = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
            Me.dgvPreview = New System.Windows.Forms.DataGridView()
            Me.footerPanel = New System.Windows.Forms.Panel()
            Me.lblHint = New System.Windows.Forms.Label()
            Me.btnAll = New System.Windows.Forms.Button()
            Me.btnKOnly = New System.Windows.Forms.Button()
            Me.btnContent = New System.Windows.Forms.Button()
            Me.btnCompare = New System.Windows.Forms.Button()
            Me.btnCloseX = New System.Windows.Forms.Button()
            Me.headerPanel.SuspendLayout()
            Me.filterPanel.SuspendLayout()
            Me.footerPanel.SuspendLayout()
            CType(Me.dgvPreview, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'headerPanel
            '
            Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.headerPanel.Controls.Add(Me.headerLabel)
            Me.headerPanel.Controls.Add(Me.lblScope)
            Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.headerPanel.Name = "headerPanel"
            Me.headerPanel.Size = New System.Drawing.Size(1300, 52)
            '
            'headerLabel
            '
            Me.headerLabel.AutoSize = True
            Me.headerLabel.BackColor = System.Drawing.Color.Transparent
            Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
            Me.headerLabel.ForeColor = System.Drawing.Color.White
            Me.headerLabel.Location = New System.Drawing.Point(18, 12)
            Me.headerLabel.Name = "headerLabel"
            Me.headerLabel.Text = "다른 학교 교육과정 참고"
            '
            'lblScope
            '
            Me.lblScope.AutoSize = True
            Me.lblScope.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lblScope.BackColor = System.Drawing.Color.Transparent
            Me.lblScope.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.lblScope.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(252, Byte), Integer))
            Me.lblScope.Location = New System.Drawing.Point(1040, 18)
            Me.lblScope.Name = "lblScope"
            Me.lblScope.Text = "0학년 · 0000 전국 공유"
            '
            'filterPanel
            '
            Me.filterPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(252, Byte), Integer))
            Me.filterPanel.Controls.Add(Me.lblGrade)
            Me.filterPanel.Controls.Add(Me.lblHakki)
            Me.filterPanel.Controls.Add(Me.cboHakki)
            Me.filterPanel.Controls.Add(Me.lblSubj)
            Me.filterPanel.Controls.Add(Me.cboSubj)
            Me.filterPanel.Controls.Add(Me.lblSido)
            Me.filterPanel.Controls.Add(Me.cboSido)
            Me.filterPanel.Controls.Add(Me.btnSearch)
            Me.filterPanel.Controls.Add(Me.lblCount)
            Me.filterPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.filterPanel.Name = "filterPanel"
            Me.filterPanel.Size = New System.Drawing.Size(1300, 48)
            '
            'lblGrade
            '
            Me.lblGrade.AutoSize = True
            Me.lblGrade.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.lblGrade.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
            Me.lblGrade.Location = New System.Drawing.Point(18, 15)
            Me.lblGrade.Name = "lblGrade"
            Me.lblGrade.Text = "학년  -"
            '
            'lblHakki
            '
            Me.lblHakki.AutoSize = True
            Me.lblHakki.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.lblHakki.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
            Me.lblHakki.Location = New System.Drawing.Point(120, 15)
            Me.lblHakki.Name = "lblHakki"
            Me.lblHakki.Text = "학기"
            '
            'cboHakki
            '
            Me.cboHakki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboHakki.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.cboHakki.Location = New System.Drawing.Point(158, 11)
            Me.cboHakki.Name = "cboHakki"
            Me.cboHakki.Size = New System.Drawing.Size(84, 25)
            '
            'lblSubj
            '
            Me.lblSubj.AutoSize = True
            Me.lblSubj.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.lblSubj.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
            Me.lblSubj.Location = New System.Drawing.Point(258, 15)
            Me.lblSubj.Name = "lblSubj"
            Me.lblSubj.Text = "과목"
            '
            'cboSubj
            '
            Me.cboSubj.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboSubj.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.cboSubj.Location = New System.Drawing.Point(296, 11)
            Me.cboSubj.Name = "cboSubj"
            Me.cboSubj.Size = New System.Drawing.Size(150, 25)
            '
            'lblSido
            '
            Me.lblSido.AutoSize = True
            Me.lblSido.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.lblSido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
            Me.lblSido.Location = New System.Drawing.Point(462, 15)
            Me.lblSido.Name = "lblSido"
            Me.lblSido.Text = "시도"
            '
            'cboSido
            '
            Me.cboSido.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
            Me.cboSido.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.cboSido.Location = New System.Drawing.Point(500, 11)
            Me.cboSido.Name = "cboSido"
            Me.cboSido.Size = New System.Drawing.Size(100, 25)
            '
            'btnSearch
            '
            Me.btnSearch.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnSearch.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnSearch.FlatAppearance.BorderSize = 0
            Me.btnSearch.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnSearch.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnSearch.ForeColor = System.Drawing.Color.White
            Me.btnSearch.Location = New System.Drawing.Point(614, 9)
            Me.btnSearch.Name = "btnSearch"
            Me.btnSearch.Size = New System.Drawing.Size(70, 30)
            Me.btnSearch.Text = "찾기"
            Me.btnSearch.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnSearch.UseVisualStyleBackColor = False
            '
            'lblCount
            '
            Me.lblCount.AutoSize = True
            Me.lblCount.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.lblCount.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(140, Byte), Integer))
            Me.lblCount.Location = New System.Drawing.Point(698, 16)
            Me.lblCount.Name = "lblCount"
            Me.lblCount.Text = ""
            '
            'lvSchools
            '
            Me.lvSchools.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
            Me.lvSchools.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colSchool, Me.colSubj, Me.colCha, Me.colDown, Me.colTime})
            Me.lvSchools.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.lvSchools.FullRowSelect = True
            Me.lvSchools.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Clickable
            Me.lvSchools.HideSelection = False
            Me.lvSchools.Location = New System.Drawing.Point(16, 116)
            Me.lvSchools.MultiSelect = False
            Me.lvSchools.Name = "lvSchools"
            Me.lvSchools.Size = New System.Drawing.Size(474, 536)
            Me.lvSchools.UseCompatibleStateImageBehavior = False
            Me.lvSchools.View = System.Windows.Forms.View.Details
            '
            'colSchool
            '
            Me.colSchool.Text = "학교"
            Me.colSchool.Width = 166
            '
            'colSubj
            '
            Me.colSubj.Text = "과목"
            Me.colSubj.Width = 76
            '
            'colCha
            '
            Me.colCha.Text = "차시"
            Me.colCha.Width = 62
            '
            'colDown
            '
            Me.colDown.Text = "받음"
            Me.colDown.Width = 62
            '
            'colTime
            '
            Me.colTime.Text = "올린날"
            Me.colTime.Width = 90
            '
            'dgvPreview
            '
            Me.dgvPreview.AllowUserToAddRows = False
            Me.dgvPreview.AllowUserToDeleteRows = False
            Me.dgvPreview.AllowUserToResizeRows = False
            Me.dgvPreview.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.dgvPreview.BackgroundColor = System.Drawing.Color.White
            Me.dgvPreview.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            Me.dgvPreview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            Me.dgvPreview.Location = New System.Drawing.Point(506, 116)
            Me.dgvPreview.Name = "dgvPreview"
            Me.dgvPreview.ReadOnly = True
            Me.dgvPreview.RowHeadersVisible = False
            Me.dgvPreview.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
            Me.dgvPreview.Size = New System.Drawing.Size(778, 536)
            '
            'footerPanel
            '
            Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(252, Byte), Integer))
            Me.footerPanel.Controls.Add(Me.lblHint)
            Me.footerPanel.Controls.Add(Me.btnCompare)
            Me.footerPanel.Controls.Add(Me.btnAll)
            Me.footerPanel.Controls.Add(Me.btnKOnly)
            Me.footerPanel.Controls.Add(Me.btnContent)
            Me.footerPanel.Controls.Add(Me.btnCloseX)
            Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.footerPanel.Name = "footerPanel"
            Me.footerPanel.Size = New System.Drawing.Size(1300, 54)
            '
            'lblHint
            '
            Me.lblHint.AutoSize = True
            Me.lblHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.lblHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(125, Byte), Integer), CType(CType(140, Byte), Integer))
            Me.lblHint.Location = New System.Drawing.Point(16, 18)
            Me.lblHint.Name = "lblHint"
            Me.lblHint.Text = "가져온 내용은 편집 화면의 빈 행에 추가됩니다."
            '
            'btnAll
            '
            Me.btnAll.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(158, Byte), Integer), CType(CType(96, Byte), Integer))
            Me.btnAll.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnAll.FlatAppearance.BorderSize = 0
            Me.btnAll.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnAll.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnAll.ForeColor = System.Drawing.Color.White
            Me.btnAll.Location = New System.Drawing.Point(734, 11)
            Me.btnAll.Name = "btnAll"
            Me.btnAll.Size = New System.Drawing.Size(180, 32)
            Me.btnAll.Text = "모두 가져오기"
            Me.btnAll.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnAll.UseVisualStyleBackColor = False
            '
            'btnKOnly
            '
            Me.btnKOnly.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnKOnly.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnKOnly.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnKOnly.FlatAppearance.BorderSize = 0
            Me.btnKOnly.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnKOnly.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnKOnly.ForeColor = System.Drawing.Color.White
            Me.btnKOnly.Location = New System.Drawing.Point(924, 11)
            Me.btnKOnly.Name = "btnKOnly"
            Me.btnKOnly.Size = New System.Drawing.Size(130, 32)
            Me.btnKOnly.Text = "관련영역만"
            Me.btnKOnly.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnKOnly.UseVisualStyleBackColor = False
            '
            'btnContent
            '
            Me.btnContent.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnContent.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnContent.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnContent.FlatAppearance.BorderSize = 0
            Me.btnContent.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnContent.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnContent.ForeColor = System.Drawing.Color.White
            Me.btnContent.Location = New System.Drawing.Point(1064, 11)
            Me.btnContent.Name = "btnContent"
            Me.btnContent.Size = New System.Drawing.Size(120, 32)
            Me.btnContent.Text = "내용만"
            Me.btnContent.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnContent.UseVisualStyleBackColor = False
            '
            'btnCompare
            '
            Me.btnCompare.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnCompare.BackColor = System.Drawing.Color.FromArgb(CType(CType(122, Byte), Integer), CType(CType(96, Byte), Integer), CType(CType(180, Byte), Integer))
            Me.btnCompare.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnCompare.FlatAppearance.BorderSize = 0
            Me.btnCompare.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnCompare.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnCompare.ForeColor = System.Drawing.Color.White
            Me.btnCompare.Location = New System.Drawing.Point(594, 11)
            Me.btnCompare.Name = "btnCompare"
            Me.btnCompare.Size = New System.Drawing.Size(130, 32)
            Me.btnCompare.Text = "비교 보기"
            Me.btnCompare.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnCompare.UseVisualStyleBackColor = False
            '
            'btnCloseX
            '
            Me.btnCloseX.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnCloseX.BackColor = System.Drawing.Color.FromArgb(CType(CType(91, Byte), Integer), CType(CType(107, Byte), Integer), CType(CType(128, Byte), Integer))
            Me.btnCloseX.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnCloseX.FlatAppearance.BorderSize = 0
            Me.btnCloseX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnCloseX.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            Me.btnCloseX.ForeColor = System.Drawing.Color.White
            Me.btnCloseX.Location = New System.Drawing.Point(1194, 11)
            Me.btnCloseX.Name = "btnCloseX"
            Me.btnCloseX.Size = New System.Drawing.Size(90, 32)
            Me.btnCloseX.Text = "닫기"
            Me.btnCloseX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnCloseX.UseVisualStyleBackColor = False
            '
            'OtherSchoolCurriForm
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.ClientSize = New System.Drawing.Size(1300, 720)
            Me.Controls.Add(Me.lvSchools)
            Me.Controls.Add(Me.dgvPreview)
            Me.Controls.Add(Me.filterPanel)
            Me.Controls.Add(Me.headerPanel)
            Me.Controls.Add(Me.footerPanel)
            Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "OtherSchoolCurriForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "EASYEDU 교육과정 2026 - 다른 학교 교육과정 참고"
            Me.headerPanel.ResumeLayout(False)
            Me.headerPanel.PerformLayout()
            Me.filterPanel.ResumeLayout(False)
            Me.filterPanel.PerformLayout()
            Me.footerPanel.ResumeLayout(False)
            Me.footerPanel.PerformLayout()
            CType(Me.dgvPreview, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub

    End Class
End Namespace
