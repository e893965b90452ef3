Namespace Forms
Partial Class JeondamAutoOptionForm
    Inherits DevExpress.XtraEditors.XtraForm

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.lblTimeCap = New System.Windows.Forms.Label()
        Me.cboFrom = New System.Windows.Forms.ComboBox()
        Me.lblTilde = New System.Windows.Forms.Label()
        Me.cboTo = New System.Windows.Forms.ComboBox()
        Me.lblTimeHint = New System.Windows.Forms.Label()
        Me.chkBlock = New System.Windows.Forms.CheckBox()
        Me.lblSemCap = New System.Windows.Forms.Label()
        Me.rbSem1 = New System.Windows.Forms.RadioButton()
        Me.rbSem2 = New System.Windows.Forms.RadioButton()
        Me.rbSemBoth = New System.Windows.Forms.RadioButton()
        Me.lblBlockHint = New System.Windows.Forms.Label()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblTarget)
        Me.pnlHeader.Controls.Add(Me.lblSubtitle)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(600, 60)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(24, 14)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "어떻게 짤까요"
        Me.lblTitle.TabIndex = 0
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lblSubtitle.Location = New System.Drawing.Point(26, 52)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = ""
        Me.lblSubtitle.Visible = False
        Me.lblSubtitle.TabIndex = 1
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTarget.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblTarget.Location = New System.Drawing.Point(210, 17)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Text = ""
        Me.lblTarget.TabIndex = 2
        '
        'lblTimeCap
        '
        Me.lblTimeCap.AutoSize = True
        Me.lblTimeCap.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblTimeCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblTimeCap.Location = New System.Drawing.Point(34, 128)
        Me.lblTimeCap.Name = "lblTimeCap"
        Me.lblTimeCap.Text = "몇 교시에 넣을까요"
        Me.lblTimeCap.TabIndex = 1
        '
        'cboFrom
        '
        Me.cboFrom.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFrom.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.cboFrom.Location = New System.Drawing.Point(38, 162)
        Me.cboFrom.Name = "cboFrom"
        Me.cboFrom.Size = New System.Drawing.Size(110, 27)
        Me.cboFrom.TabIndex = 2
        '
        'lblTilde
        '
        Me.lblTilde.AutoSize = True
        Me.lblTilde.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.lblTilde.Location = New System.Drawing.Point(156, 166)
        Me.lblTilde.Name = "lblTilde"
        Me.lblTilde.Text = "부터"
        Me.lblTilde.TabIndex = 3
        '
        'cboTo
        '
        Me.cboTo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTo.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.cboTo.Location = New System.Drawing.Point(206, 162)
        Me.cboTo.Name = "cboTo"
        Me.cboTo.Size = New System.Drawing.Size(110, 27)
        Me.cboTo.TabIndex = 4
        '
        'lblTimeHint
        '
        Me.lblTimeHint.AutoSize = False
        Me.lblTimeHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblTimeHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.lblTimeHint.Location = New System.Drawing.Point(36, 182)
        Me.lblTimeHint.Name = "lblTimeHint"
        Me.lblTimeHint.Size = New System.Drawing.Size(530, 44)
        Me.lblTimeHint.Text = ""
        Me.lblTimeHint.Visible = False
        Me.lblTimeHint.TabIndex = 5
        '
        'chkBlock
        '
        Me.chkBlock.AutoSize = True
        Me.chkBlock.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.chkBlock.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.chkBlock.Location = New System.Drawing.Point(38, 214)
        Me.chkBlock.Name = "chkBlock"
        Me.chkBlock.Size = New System.Drawing.Size(300, 25)
        Me.chkBlock.Text = "두 시간 연속"
        '
        'lblSemCap
        '
        Me.lblSemCap.AutoSize = True
        Me.lblSemCap.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblSemCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(74, Byte), Integer), CType(CType(116, Byte), Integer))
        Me.lblSemCap.Location = New System.Drawing.Point(34, 84)
        Me.lblSemCap.Name = "lblSemCap"
        Me.lblSemCap.Text = "학기"
        '
        'rbSem1
        '
        Me.rbSem1.AutoSize = True
        Me.rbSem1.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.rbSem1.Location = New System.Drawing.Point(110, 82)
        Me.rbSem1.Name = "rbSem1"
        Me.rbSem1.Text = "1학기"
        Me.rbSem1.Checked = True
        Me.rbSem1.UseVisualStyleBackColor = True
        '
        'rbSem2
        '
        Me.rbSem2.AutoSize = True
        Me.rbSem2.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.rbSem2.Location = New System.Drawing.Point(200, 82)
        Me.rbSem2.Name = "rbSem2"
        Me.rbSem2.Text = "2학기"
        Me.rbSem2.UseVisualStyleBackColor = True
        '
        'rbSemBoth
        '
        Me.rbSemBoth.AutoSize = True
        Me.rbSemBoth.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.rbSemBoth.Location = New System.Drawing.Point(290, 82)
        Me.rbSemBoth.Name = "rbSemBoth"
        Me.rbSemBoth.Text = "1·2학기 모두"
        Me.rbSemBoth.UseVisualStyleBackColor = True
        '
        'chkBlock
        '
        Me.chkBlock.TabIndex = 6
        Me.chkBlock.UseVisualStyleBackColor = True
        '
        'lblBlockHint
        '
        Me.lblBlockHint.AutoSize = False
        Me.lblBlockHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblBlockHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(132, Byte), Integer))
        Me.lblBlockHint.Location = New System.Drawing.Point(58, 274)
        Me.lblBlockHint.Name = "lblBlockHint"
        Me.lblBlockHint.Size = New System.Drawing.Size(510, 44)
        Me.lblBlockHint.Text = ""
        Me.lblBlockHint.Visible = False
        Me.lblBlockHint.TabIndex = 7
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.btnOk)
        Me.pnlFooter.Controls.Add(Me.btnCancel)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 336)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(600, 64)
        Me.pnlFooter.TabIndex = 8
        '
        'btnOk
        '
        Me.btnOk.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(330, 12)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(150, 40)
        Me.btnOk.TabIndex = 0
        Me.btnOk.Text = "적용"
        Me.btnOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOk.UseVisualStyleBackColor = False
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(492, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(84, 40)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "닫기"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'Form
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(600, 322)
        Me.Controls.Add(Me.lblBlockHint)
        Me.Controls.Add(Me.chkBlock)
        Me.Controls.Add(Me.lblSemCap)
        Me.Controls.Add(Me.rbSem1)
        Me.Controls.Add(Me.rbSem2)
        Me.Controls.Add(Me.rbSemBoth)
        Me.Controls.Add(Me.lblTimeHint)
        Me.Controls.Add(Me.cboTo)
        Me.Controls.Add(Me.lblTilde)
        Me.Controls.Add(Me.cboFrom)
        Me.Controls.Add(Me.lblTimeCap)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.Name = "JeondamAutoOptionForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "자동으로 짜기"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents lblTarget As System.Windows.Forms.Label
    Friend WithEvents lblTimeCap As System.Windows.Forms.Label
    Friend WithEvents cboFrom As System.Windows.Forms.ComboBox
    Friend WithEvents lblTilde As System.Windows.Forms.Label
    Friend WithEvents cboTo As System.Windows.Forms.ComboBox
    Friend WithEvents lblTimeHint As System.Windows.Forms.Label
    Friend WithEvents chkBlock As System.Windows.Forms.CheckBox
    Friend WithEvents lblSemCap As System.Windows.Forms.Label
    Friend WithEvents rbSem1 As System.Windows.Forms.RadioButton
    Friend WithEvents rbSem2 As System.Windows.Forms.RadioButton
    Friend WithEvents rbSemBoth As System.Windows.Forms.RadioButton
    Friend WithEvents lblBlockHint As System.Windows.Forms.Label
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
End Namespace
