Namespace Forms

Partial Class SchoolRegisterForm

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle    As System.Windows.Forms.Label
    Friend WithEvents lblSido     As System.Windows.Forms.Label
    Friend WithEvents cmbSido     As System.Windows.Forms.ComboBox
    Friend WithEvents lblSchool   As System.Windows.Forms.Label
    Friend WithEvents txtSchool   As System.Windows.Forms.TextBox
    Friend WithEvents lblSuffix   As System.Windows.Forms.Label
    Friend WithEvents btnSave     As System.Windows.Forms.Button
    Friend WithEvents btnCancel   As System.Windows.Forms.Button

    Private components As System.ComponentModel.IContainer = Nothing

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel  = New System.Windows.Forms.Panel
        Me.lblTitle     = New System.Windows.Forms.Label
        Me.lblSido      = New System.Windows.Forms.Label
        Me.cmbSido      = New System.Windows.Forms.ComboBox
        Me.lblSchool    = New System.Windows.Forms.Label
        Me.txtSchool    = New System.Windows.Forms.TextBox
        Me.lblSuffix    = New System.Windows.Forms.Label
        Me.btnSave      = New System.Windows.Forms.Button
        Me.btnCancel    = New System.Windows.Forms.Button
        Me.headerPanel.SuspendLayout()
        Me.SuspendLayout()

        ' ══════════════════════════════════════════
        '  1) 헤더 패널
        ' ══════════════════════════════════════════
        Me.headerPanel.BackColor = EasyEduColors.HeaderBg
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Location = New System.Drawing.Point(0, 0)
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(500, 52)

        ' 타이틀 (흰색)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(28, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "학교 등록"

        ' ══════════════════════════════════════════
        '  2) 입력 영역
        ' ══════════════════════════════════════════

        ' ── 시도 레이블 ──
        Me.lblSido.AutoSize = True
        Me.lblSido.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblSido.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblSido.Location = New System.Drawing.Point(36, 110)
        Me.lblSido.Name = "lblSido"
        Me.lblSido.Text = "시 · 도"

        ' ── 시도 콤보박스 ──
        Me.cmbSido.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSido.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.cmbSido.Location = New System.Drawing.Point(132, 104)
        Me.cmbSido.Name = "cmbSido"
        Me.cmbSido.Size = New System.Drawing.Size(262, 34)

        ' ── 학교명 레이블 ──
        Me.lblSchool.AutoSize = True
        Me.lblSchool.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblSchool.ForeColor = System.Drawing.Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.lblSchool.Location = New System.Drawing.Point(36, 172)
        Me.lblSchool.Name = "lblSchool"
        Me.lblSchool.Text = "학교명"

        ' ── 학교명 텍스트박스 ──
        Me.txtSchool.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtSchool.Font = New System.Drawing.Font("맑은 고딕", 12.0!)
        Me.txtSchool.Location = New System.Drawing.Point(132, 166)
        Me.txtSchool.Name = "txtSchool"
        Me.txtSchool.Size = New System.Drawing.Size(262, 34)

        ' ── 초등학교 접미사 ──
        Me.lblSuffix.AutoSize = True
        Me.lblSuffix.Font = New System.Drawing.Font("맑은 고딕", 11.5!)
        Me.lblSuffix.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.lblSuffix.Location = New System.Drawing.Point(402, 172)
        Me.lblSuffix.Name = "lblSuffix"
        Me.lblSuffix.Text = "초등학교"

        ' ── 확인 버튼 (메인 블루) ──
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 12.5!)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(132, 236)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(150, 48)
        Me.btnSave.Text = "확인"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand

        ' ── 취소 버튼 (흰색/테두리) ──
        Me.btnCancel.BackColor = System.Drawing.Color.White
        Me.btnCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 12.5!)
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(294, 236)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(100, 48)
        Me.btnCancel.Text = "취소"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand

        ' ══════════════════════════════════════════
        '  3) 폼
        ' ══════════════════════════════════════════
        Me.AcceptButton = Me.btnSave
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(500, 324)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblSuffix)
        Me.Controls.Add(Me.txtSchool)
        Me.Controls.Add(Me.lblSchool)
        Me.Controls.Add(Me.cmbSido)
        Me.Controls.Add(Me.lblSido)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SchoolRegisterForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "학교 등록"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class

End Namespace
