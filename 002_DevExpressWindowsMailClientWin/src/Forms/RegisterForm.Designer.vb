Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RegisterForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer = Nothing
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    '''<summary>
    ''' Required method for Designer support - do not modify
    ''' the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSido = New System.Windows.Forms.Label()
        Me.cmbSido = New System.Windows.Forms.ComboBox()
        Me.lblSchool = New System.Windows.Forms.Label()
        Me.txtSchool = New System.Windows.Forms.TextBox()
        Me.lblClasses = New System.Windows.Forms.Label()
        Me.dgvClasses = New System.Windows.Forms.DataGridView()
        Me.lblHak = New System.Windows.Forms.Label()
        Me.cmbHak = New System.Windows.Forms.ComboBox()
        Me.lblBan = New System.Windows.Forms.Label()
        Me.cmbBan = New System.Windows.Forms.ComboBox()
        Me.lblTeacher = New System.Windows.Forms.Label()
        Me.txtTeacher = New System.Windows.Forms.TextBox()
        Me.chkPass = New System.Windows.Forms.CheckBox()
        Me.chk교무연구 = New System.Windows.Forms.CheckBox()
        Me.txtPass = New System.Windows.Forms.TextBox()
        Me.lblPassHint = New System.Windows.Forms.Label()
        Me.btnAddUpdate = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.headerPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(720, 52)
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "학교 · 학반 등록"
        '
        'lblSido
        '
        Me.lblSido.AutoSize = True
        Me.lblSido.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblSido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblSido.Location = New System.Drawing.Point(28, 84)
        Me.lblSido.Name = "lblSido"
        Me.lblSido.Text = "시 · 도"
        '
        'cmbSido
        '
        Me.cmbSido.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSido.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmbSido.Location = New System.Drawing.Point(95, 80)
        Me.cmbSido.Name = "cmbSido"
        Me.cmbSido.Size = New System.Drawing.Size(210, 26)
        '
        'lblSchool
        '
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblSchool.Location = New System.Drawing.Point(330, 84)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Text = "학교명"
        '
        'txtSchool
        '
        Me.txtSchool.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.txtSchool.Location = New System.Drawing.Point(400, 80)
        Me.txtSchool.Name = "txtSchool"
        Me.txtSchool.Size = New System.Drawing.Size(290, 26)
        '
        'lblClasses
        '
        Me.lblClasses.AutoSize = True
        Me.lblClasses.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblClasses.ForeColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblClasses.Location = New System.Drawing.Point(28, 124)
        Me.lblClasses.Name = "lblClasses"
        Me.lblClasses.Text = "등록된 학반  (행 선택 → 수정)"
        '
        'dgvClasses
        '
        Me.dgvClasses.AllowUserToAddRows = False
        Me.dgvClasses.AllowUserToDeleteRows = False
        Me.dgvClasses.AllowUserToResizeRows = False
        Me.dgvClasses.BackgroundColor = System.Drawing.Color.White
        Me.dgvClasses.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.dgvClasses.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dgvClasses.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.dgvClasses.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.dgvClasses.Location = New System.Drawing.Point(28, 148)
        Me.dgvClasses.MultiSelect = False
        Me.dgvClasses.Name = "dgvClasses"
        Me.dgvClasses.ReadOnly = True
        Me.dgvClasses.RowHeadersVisible = False
        Me.dgvClasses.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvClasses.Size = New System.Drawing.Size(360, 270)
        Me.dgvClasses.TabIndex = 10
        '
        'lblHak
        '
        Me.lblHak.AutoSize = True
        Me.lblHak.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblHak.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblHak.Location = New System.Drawing.Point(410, 152)
        Me.lblHak.Name = "lblHak"
        Me.lblHak.Text = "학년"
        '
        'cmbHak
        '
        Me.cmbHak.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHak.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmbHak.Location = New System.Drawing.Point(480, 148)
        Me.cmbHak.Name = "cmbHak"
        Me.cmbHak.Size = New System.Drawing.Size(85, 26)
        Me.cmbHak.TabIndex = 11
        '
        'lblBan
        '
        Me.lblBan.AutoSize = True
        Me.lblBan.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblBan.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblBan.Location = New System.Drawing.Point(580, 152)
        Me.lblBan.Name = "lblBan"
        Me.lblBan.Text = "반"
        '
        'cmbBan
        '
        Me.cmbBan.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDown
        Me.cmbBan.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmbBan.Location = New System.Drawing.Point(620, 148)
        Me.cmbBan.Name = "cmbBan"
        Me.cmbBan.Size = New System.Drawing.Size(70, 26)
        Me.cmbBan.TabIndex = 12
        '
        'lblTeacher
        '
        Me.lblTeacher.AutoSize = True
        Me.lblTeacher.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lblTeacher.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblTeacher.Location = New System.Drawing.Point(410, 196)
        Me.lblTeacher.Name = "lblTeacher"
        Me.lblTeacher.Text = "교사명"
        '
        'txtTeacher
        '
        Me.txtTeacher.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.txtTeacher.Location = New System.Drawing.Point(480, 192)
        Me.txtTeacher.Name = "txtTeacher"
        Me.txtTeacher.Size = New System.Drawing.Size(210, 26)
        Me.txtTeacher.TabIndex = 13
        '
        'chkPass
        '
        Me.chkPass.AutoSize = True
        Me.chkPass.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chkPass.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.chkPass.Location = New System.Drawing.Point(412, 238)
        Me.chkPass.Name = "chkPass"
        Me.chkPass.Size = New System.Drawing.Size(110, 24)
        Me.chkPass.TabIndex = 14
        Me.chkPass.Text = "비번 사용"
        Me.chkPass.UseVisualStyleBackColor = True
        Me.chkPass.Visible = False
        '
        'chk교무연구
        '
        Me.chk교무연구.AutoSize = True
        Me.chk교무연구.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk교무연구.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.chk교무연구.Location = New System.Drawing.Point(412, 382)
        Me.chk교무연구.Name = "chk교무연구"
        Me.chk교무연구.Size = New System.Drawing.Size(280, 24)
        Me.chk교무연구.TabIndex = 15
        Me.chk교무연구.Text = "교무·연구 담당"
        Me.chk교무연구.UseVisualStyleBackColor = True
        '
        'txtPass
        '
        Me.txtPass.Enabled = False
        Me.txtPass.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.txtPass.Location = New System.Drawing.Point(480, 264)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(9679)
        Me.txtPass.Size = New System.Drawing.Size(210, 26)
        Me.txtPass.TabIndex = 15
        Me.txtPass.Visible = False
        '
        'lblPassHint
        '
        Me.lblPassHint.AutoSize = True
        Me.lblPassHint.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.lblPassHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.lblPassHint.Location = New System.Drawing.Point(412, 244)
        Me.lblPassHint.Name = "lblPassHint"
        Me.lblPassHint.Text = "비밀번호는 시작 화면 [비번등록]에서 설정합니다."
        '
        'btnAddUpdate
        '
        Me.btnAddUpdate.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnAddUpdate.FlatAppearance.BorderSize = 0
        Me.btnAddUpdate.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAddUpdate.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnAddUpdate.ForeColor = System.Drawing.Color.White
        Me.btnAddUpdate.Location = New System.Drawing.Point(412, 330)
        Me.btnAddUpdate.Name = "btnAddUpdate"
        Me.btnAddUpdate.Size = New System.Drawing.Size(130, 38)
        Me.btnAddUpdate.TabIndex = 16
        Me.btnAddUpdate.Text = "추가 / 수정"
        Me.btnAddUpdate.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAddUpdate.UseVisualStyleBackColor = False
        Me.btnAddUpdate.Cursor = Cursors.Hand
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnDelete.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(235, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnDelete.ForeColor = System.Drawing.Color.FromArgb(CType(CType(165, Byte), Integer), CType(CType(42, Byte), Integer), CType(CType(42, Byte), Integer))
        Me.btnDelete.Location = New System.Drawing.Point(560, 330)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(130, 38)
        Me.btnDelete.TabIndex = 17
        Me.btnDelete.Text = "삭제"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelete.UseVisualStyleBackColor = False
        Me.btnDelete.Cursor = Cursors.Hand
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(412, 420)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(130, 40)
        Me.btnSave.TabIndex = 18
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = Cursors.Hand
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(560, 420)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(130, 40)
        Me.btnCancel.Text = "취소"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Cursor = Cursors.Hand
        '
        'RegisterForm
        '
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(720, 480)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnAddUpdate)
        Me.Controls.Add(Me.lblPassHint)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.chkPass)
        Me.Controls.Add(Me.chk교무연구)
        Me.Controls.Add(Me.txtTeacher)
        Me.Controls.Add(Me.lblTeacher)
        Me.Controls.Add(Me.cmbBan)
        Me.Controls.Add(Me.lblBan)
        Me.Controls.Add(Me.cmbHak)
        Me.Controls.Add(Me.lblHak)
        Me.Controls.Add(Me.dgvClasses)
        Me.Controls.Add(Me.lblClasses)
        Me.Controls.Add(Me.txtSchool)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.cmbSido)
        Me.Controls.Add(Me.lblSido)
        Me.Controls.Add(Me.headerPanel)
        Me.lblDbInfo.AutoSize = False
        Me.lblDbInfo.Font = New System.Drawing.Font("맑은 고딕", 8.0!)
        Me.lblDbInfo.ForeColor = System.Drawing.Color.FromArgb(120, 128, 138)
        Me.lblDbInfo.Location = New System.Drawing.Point(14, 458)
        Me.lblDbInfo.Name = "lblDbInfo"
        Me.lblDbInfo.Size = New System.Drawing.Size(694, 18)
        Me.lblDbInfo.Text = ""
        Me.lblDbInfo.Visible = False
        Me.Controls.Add(Me.lblDbInfo)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RegisterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "등록"
        CType(Me.dgvClasses, System.ComponentModel.ISupportInitialize).EndInit()
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSido As System.Windows.Forms.Label
    Friend WithEvents cmbSido As System.Windows.Forms.ComboBox
    Friend WithEvents lblSchool As System.Windows.Forms.Label
    Friend WithEvents txtSchool As System.Windows.Forms.TextBox
    Friend WithEvents lblClasses As System.Windows.Forms.Label
    Friend WithEvents dgvClasses As System.Windows.Forms.DataGridView
    Friend WithEvents lblHak As System.Windows.Forms.Label
    Friend WithEvents cmbHak As System.Windows.Forms.ComboBox
    Friend WithEvents lblBan As System.Windows.Forms.Label
    Friend WithEvents cmbBan As System.Windows.Forms.ComboBox
    Friend WithEvents lblTeacher As System.Windows.Forms.Label
    Friend WithEvents txtTeacher As System.Windows.Forms.TextBox
    Friend WithEvents chkPass As System.Windows.Forms.CheckBox
    Friend WithEvents chk교무연구 As System.Windows.Forms.CheckBox
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents lblPassHint As System.Windows.Forms.Label
    Friend WithEvents btnAddUpdate As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    ' 슈퍼관리자 진단: 이 화면이 읽은 DB 경로 한 줄 표시용 라벨
    Friend WithEvents lblDbInfo As New System.Windows.Forms.Label
End Class
End Namespace
