Namespace Forms
Partial Class FooterSlotConfigForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblHint = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.cmb1 = New System.Windows.Forms.ComboBox()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.cmb2 = New System.Windows.Forms.ComboBox()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.cmb3 = New System.Windows.Forms.ComboBox()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.cmb4 = New System.Windows.Forms.ComboBox()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.cmb5 = New System.Windows.Forms.ComboBox()
        Me.lbl6 = New System.Windows.Forms.Label()
        Me.cmb6 = New System.Windows.Forms.ComboBox()
        Me.lbl7 = New System.Windows.Forms.Label()
        Me.cmb7 = New System.Windows.Forms.ComboBox()
        Me.lbl8 = New System.Windows.Forms.Label()
        Me.cmb8 = New System.Windows.Forms.ComboBox()
        Me.lbl9 = New System.Windows.Forms.Label()
        Me.cmb9 = New System.Windows.Forms.ComboBox()
        Me.lbl10 = New System.Windows.Forms.Label()
        Me.cmb10 = New System.Windows.Forms.ComboBox()
        Me.lblFixed = New System.Windows.Forms.Label()
        Me.btnOk = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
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
        Me.headerPanel.Size = New System.Drawing.Size(470, 52)
        Me.headerPanel.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "하단에 표시할 분류 고르기"
        Me.lblTitle.TabIndex = 0
        '
        'lblHint
        '
        Me.lblHint.AutoSize = True
        Me.lblHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(110, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer))
        Me.lblHint.Location = New System.Drawing.Point(22, 64)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Text = "한 칸이 두 줄을 씁니다. 안 쓸 칸은 (없음)으로 두세요. 최대 10칸."
        Me.lblHint.TabIndex = 1
        '
        'lbl1
        '
        Me.lbl1.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl1.Location = New System.Drawing.Point(30, 98)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(90, 28)
        Me.lbl1.Text = "1번 칸"
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl1.TabIndex = 2
        '
        'cmb1
        '
        Me.cmb1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb1.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb1.Location = New System.Drawing.Point(130, 96)
        Me.cmb1.Name = "cmb1"
        Me.cmb1.Size = New System.Drawing.Size(300, 30)
        Me.cmb1.TabIndex = 3
        '
        'lbl2
        '
        Me.lbl2.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl2.Location = New System.Drawing.Point(30, 142)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(90, 28)
        Me.lbl2.Text = "2번 칸"
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl2.TabIndex = 4
        '
        'cmb2
        '
        Me.cmb2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb2.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb2.Location = New System.Drawing.Point(130, 140)
        Me.cmb2.Name = "cmb2"
        Me.cmb2.Size = New System.Drawing.Size(300, 30)
        Me.cmb2.TabIndex = 5
        '
        'lbl3
        '
        Me.lbl3.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl3.Location = New System.Drawing.Point(30, 186)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(90, 28)
        Me.lbl3.Text = "3번 칸"
        Me.lbl3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl3.TabIndex = 6
        '
        'cmb3
        '
        Me.cmb3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb3.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb3.Location = New System.Drawing.Point(130, 184)
        Me.cmb3.Name = "cmb3"
        Me.cmb3.Size = New System.Drawing.Size(300, 30)
        Me.cmb3.TabIndex = 7
        '
        'lbl4
        '
        Me.lbl4.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl4.Location = New System.Drawing.Point(30, 230)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.Size = New System.Drawing.Size(90, 28)
        Me.lbl4.Text = "4번 칸"
        Me.lbl4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl4.TabIndex = 8
        '
        'cmb4
        '
        Me.cmb4.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb4.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb4.Location = New System.Drawing.Point(130, 228)
        Me.cmb4.Name = "cmb4"
        Me.cmb4.Size = New System.Drawing.Size(300, 30)
        Me.cmb4.TabIndex = 9
        '
        'lbl5
        '
        Me.lbl5.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl5.Location = New System.Drawing.Point(30, 274)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.Size = New System.Drawing.Size(90, 28)
        Me.lbl5.Text = "5번 칸"
        Me.lbl5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl5.TabIndex = 10
        '
        'cmb5
        '
        Me.cmb5.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb5.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb5.Location = New System.Drawing.Point(130, 272)
        Me.cmb5.Name = "cmb5"
        Me.cmb5.Size = New System.Drawing.Size(300, 30)
        Me.cmb5.TabIndex = 11
        '
        'lbl6
        '
        Me.lbl6.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl6.Location = New System.Drawing.Point(30, 318)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.Size = New System.Drawing.Size(90, 28)
        Me.lbl6.Text = "6번 칸"
        Me.lbl6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl6.TabIndex = 12
        '
        'cmb6
        '
        Me.cmb6.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb6.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb6.Location = New System.Drawing.Point(130, 316)
        Me.cmb6.Name = "cmb6"
        Me.cmb6.Size = New System.Drawing.Size(300, 30)
        Me.cmb6.TabIndex = 13
        '
        'lbl7
        '
        Me.lbl7.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl7.Location = New System.Drawing.Point(30, 362)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.Size = New System.Drawing.Size(90, 28)
        Me.lbl7.Text = "7번 칸"
        Me.lbl7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl7.TabIndex = 14
        '
        'cmb7
        '
        Me.cmb7.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb7.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb7.Location = New System.Drawing.Point(130, 360)
        Me.cmb7.Name = "cmb7"
        Me.cmb7.Size = New System.Drawing.Size(300, 30)
        Me.cmb7.TabIndex = 15
        '
        'lbl8
        '
        Me.lbl8.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl8.Location = New System.Drawing.Point(30, 406)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.Size = New System.Drawing.Size(90, 28)
        Me.lbl8.Text = "8번 칸"
        Me.lbl8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl8.TabIndex = 16
        '
        'cmb8
        '
        Me.cmb8.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb8.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb8.Location = New System.Drawing.Point(130, 404)
        Me.cmb8.Name = "cmb8"
        Me.cmb8.Size = New System.Drawing.Size(300, 30)
        Me.cmb8.TabIndex = 17
        '
        'lbl9
        '
        Me.lbl9.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl9.Location = New System.Drawing.Point(30, 450)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.Size = New System.Drawing.Size(90, 28)
        Me.lbl9.Text = "9번 칸"
        Me.lbl9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl9.TabIndex = 18
        '
        'cmb9
        '
        Me.cmb9.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb9.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb9.Location = New System.Drawing.Point(130, 448)
        Me.cmb9.Name = "cmb9"
        Me.cmb9.Size = New System.Drawing.Size(300, 30)
        Me.cmb9.TabIndex = 19
        '
        'lbl10
        '
        Me.lbl10.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lbl10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(75, Byte), Integer))
        Me.lbl10.Location = New System.Drawing.Point(30, 494)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.Size = New System.Drawing.Size(90, 28)
        Me.lbl10.Text = "10번 칸"
        Me.lbl10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lbl10.TabIndex = 20
        '
        'cmb10
        '
        Me.cmb10.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb10.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.cmb10.Location = New System.Drawing.Point(130, 492)
        Me.cmb10.Name = "cmb10"
        Me.cmb10.Size = New System.Drawing.Size(300, 30)
        Me.cmb10.TabIndex = 21
        '
        'lblFixed
        '
        Me.lblFixed.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblFixed.ForeColor = System.Drawing.Color.FromArgb(CType(CType(140, Byte), Integer), CType(CType(150, Byte), Integer), CType(CType(160, Byte), Integer))
        Me.lblFixed.Location = New System.Drawing.Point(30, 534)
        Me.lblFixed.Name = "lblFixed"
        Me.lblFixed.Size = New System.Drawing.Size(410, 26)
        Me.lblFixed.Text = "고른 칸 뒤에 기념일 · 가정통신 · 시수누계가 차례로 붙습니다. (고정)"
        Me.lblFixed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblFixed.TabIndex = 22
        '
        'btnOk
        '
        Me.btnOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(46, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.btnOk.FlatAppearance.BorderSize = 0
        Me.btnOk.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnOk.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnOk.ForeColor = System.Drawing.Color.White
        Me.btnOk.Location = New System.Drawing.Point(238, 574)
        Me.btnOk.Name = "btnOk"
        Me.btnOk.Size = New System.Drawing.Size(95, 36)
        Me.btnOk.Text = "확인"
        Me.btnOk.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnOk.UseVisualStyleBackColor = False
        Me.btnOk.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnOk.TabIndex = 23
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Location = New System.Drawing.Point(343, 574)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(95, 36)
        Me.btnCancel.Text = "취소"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.TabIndex = 24
        '
        'FooterSlotConfigForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(470, 626)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOk)
        Me.Controls.Add(Me.lblFixed)
        Me.Controls.Add(Me.cmb10)
        Me.Controls.Add(Me.lbl10)
        Me.Controls.Add(Me.cmb9)
        Me.Controls.Add(Me.lbl9)
        Me.Controls.Add(Me.cmb8)
        Me.Controls.Add(Me.lbl8)
        Me.Controls.Add(Me.cmb7)
        Me.Controls.Add(Me.lbl7)
        Me.Controls.Add(Me.cmb6)
        Me.Controls.Add(Me.lbl6)
        Me.Controls.Add(Me.cmb5)
        Me.Controls.Add(Me.lbl5)
        Me.Controls.Add(Me.cmb4)
        Me.Controls.Add(Me.lbl4)
        Me.Controls.Add(Me.cmb3)
        Me.Controls.Add(Me.lbl3)
        Me.Controls.Add(Me.cmb2)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.cmb1)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.lblHint)
        Me.Controls.Add(Me.headerPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FooterSlotConfigForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "하단 표시 분류 설정"
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents cmb1 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents cmb2 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents cmb3 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl4 As System.Windows.Forms.Label
    Friend WithEvents cmb4 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl5 As System.Windows.Forms.Label
    Friend WithEvents cmb5 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl6 As System.Windows.Forms.Label
    Friend WithEvents cmb6 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl7 As System.Windows.Forms.Label
    Friend WithEvents cmb7 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl8 As System.Windows.Forms.Label
    Friend WithEvents cmb8 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl9 As System.Windows.Forms.Label
    Friend WithEvents cmb9 As System.Windows.Forms.ComboBox
    Friend WithEvents lbl10 As System.Windows.Forms.Label
    Friend WithEvents cmb10 As System.Windows.Forms.ComboBox
    Friend WithEvents lblFixed As System.Windows.Forms.Label
    Friend WithEvents btnOk As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
