Namespace Forms
Partial Class BigyoTimePlanForm
    Inherits EduXtraForm

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents headerPanel As Panel
    Friend WithEvents headerTitle As Label
    Friend WithEvents headerSub As Label
    Friend WithEvents footerPanel As Panel
    Friend WithEvents lblFooter As Label
    Friend WithEvents btnSave As Button
    Friend WithEvents btnClose As Button
    Friend WithEvents barPanel As Panel
    Friend WithEvents lblBar1 As Label
    Friend WithEvents cboKind As ComboBox
    Friend WithEvents lblBar2 As Label
    Friend WithEvents cboG1 As ComboBox
    Friend WithEvents lblBar3 As Label
    Friend WithEvents cboG2 As ComboBox
    Friend WithEvents lblBar4 As Label
    Friend WithEvents txtHours As TextBox
    Friend WithEvents lblBar5 As Label
    Friend WithEvents btnFill As Button
    Friend WithEvents btnClear As Button
    Friend WithEvents fpBigyo As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpBigyo_Sheet1 As FarPoint.Win.Spread.SheetView

    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.headerTitle = New System.Windows.Forms.Label()
        Me.headerSub = New System.Windows.Forms.Label()
        Me.footerPanel = New System.Windows.Forms.Panel()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.barPanel = New System.Windows.Forms.Panel()
        Me.lblBar1 = New System.Windows.Forms.Label()
        Me.cboKind = New System.Windows.Forms.ComboBox()
        Me.lblBar2 = New System.Windows.Forms.Label()
        Me.cboG1 = New System.Windows.Forms.ComboBox()
        Me.lblBar3 = New System.Windows.Forms.Label()
        Me.cboG2 = New System.Windows.Forms.ComboBox()
        Me.lblBar4 = New System.Windows.Forms.Label()
        Me.txtHours = New System.Windows.Forms.TextBox()
        Me.lblBar5 = New System.Windows.Forms.Label()
        Me.btnFill = New System.Windows.Forms.Button()
        Me.btnClear = New System.Windows.Forms.Button()
        Me.lblFooter = New System.Windows.Forms.Label()
        Me.fpBigyo = New FarPoint.Win.Spread.FpSpread()
        Me.fpBigyo_Sheet1 = New FarPoint.Win.Spread.SheetView()
        CType(Me.fpBigyo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpBigyo_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.headerPanel.SuspendLayout()
        Me.footerPanel.SuspendLayout()
        Me.barPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.headerSub)
        Me.headerPanel.Controls.Add(Me.headerTitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1180, 74)
        '
        'headerTitle
        '
        Me.headerTitle.AutoSize = True
        Me.headerTitle.BackColor = System.Drawing.Color.Transparent
        Me.headerTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.headerTitle.ForeColor = System.Drawing.Color.White
        Me.headerTitle.Location = New System.Drawing.Point(20, 12)
        Me.headerTitle.Name = "headerTitle"
        Me.headerTitle.Text = "비교과 시간편성(연간)"
        '
        'headerSub
        '
        Me.headerSub.AutoSize = True
        Me.headerSub.BackColor = System.Drawing.Color.Transparent
        Me.headerSub.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.headerSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.headerSub.Location = New System.Drawing.Point(22, 46)
        Me.headerSub.Name = "headerSub"
        Me.headerSub.Text = "사서·보건·영양·상담·기타의 학년·반별 연간 시수를 넣습니다."
        '
        'barPanel
        '
        Me.barPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.barPanel.Controls.Add(Me.lblBar1)
        Me.barPanel.Controls.Add(Me.cboKind)
        Me.barPanel.Controls.Add(Me.lblBar2)
        Me.barPanel.Controls.Add(Me.cboG1)
        Me.barPanel.Controls.Add(Me.lblBar3)
        Me.barPanel.Controls.Add(Me.cboG2)
        Me.barPanel.Controls.Add(Me.lblBar4)
        Me.barPanel.Controls.Add(Me.txtHours)
        Me.barPanel.Controls.Add(Me.lblBar5)
        Me.barPanel.Controls.Add(Me.btnFill)
        Me.barPanel.Controls.Add(Me.btnClear)
        Me.barPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.barPanel.Name = "barPanel"
        Me.barPanel.Size = New System.Drawing.Size(1180, 52)
        '
        'lblBar1
        '
        Me.lblBar1.AutoSize = False
        Me.lblBar1.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblBar1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(97, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.lblBar1.Location = New System.Drawing.Point(20, 11)
        Me.lblBar1.Name = "lblBar1"
        Me.lblBar1.Size = New System.Drawing.Size(108, 30)
        Me.lblBar1.Text = "일괄입력"
        Me.lblBar1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboKind
        '
        Me.cboKind.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboKind.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cboKind.Location = New System.Drawing.Point(132, 14)
        Me.cboKind.Name = "cboKind"
        Me.cboKind.Size = New System.Drawing.Size(120, 25)
        '
        'lblBar2
        '
        Me.lblBar2.AutoSize = False
        Me.lblBar2.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblBar2.Location = New System.Drawing.Point(264, 11)
        Me.lblBar2.Name = "lblBar2"
        Me.lblBar2.Size = New System.Drawing.Size(44, 30)
        Me.lblBar2.Text = "학년"
        Me.lblBar2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cboG1
        '
        Me.cboG1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboG1.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cboG1.Location = New System.Drawing.Point(316, 14)
        Me.cboG1.Name = "cboG1"
        Me.cboG1.Size = New System.Drawing.Size(66, 25)
        '
        'lblBar3
        '
        Me.lblBar3.AutoSize = False
        Me.lblBar3.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblBar3.Location = New System.Drawing.Point(386, 11)
        Me.lblBar3.Name = "lblBar3"
        Me.lblBar3.Size = New System.Drawing.Size(20, 30)
        Me.lblBar3.Text = "~"
        Me.lblBar3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cboG2
        '
        Me.cboG2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboG2.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.cboG2.Location = New System.Drawing.Point(410, 14)
        Me.cboG2.Name = "cboG2"
        Me.cboG2.Size = New System.Drawing.Size(66, 25)
        '
        'lblBar4
        '
        Me.lblBar4.AutoSize = False
        Me.lblBar4.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblBar4.Location = New System.Drawing.Point(486, 11)
        Me.lblBar4.Name = "lblBar4"
        Me.lblBar4.Size = New System.Drawing.Size(44, 30)
        Me.lblBar4.Text = "연간"
        Me.lblBar4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtHours
        '
        Me.txtHours.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.txtHours.Location = New System.Drawing.Point(536, 14)
        Me.txtHours.Name = "txtHours"
        Me.txtHours.Size = New System.Drawing.Size(60, 25)
        Me.txtHours.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lblBar5
        '
        Me.lblBar5.AutoSize = False
        Me.lblBar5.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblBar5.Location = New System.Drawing.Point(602, 11)
        Me.lblBar5.Name = "lblBar5"
        Me.lblBar5.Size = New System.Drawing.Size(64, 30)
        Me.lblBar5.Text = "시간씩"
        Me.lblBar5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnFill
        '
        Me.btnFill.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnFill.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFill.FlatAppearance.BorderSize = 0
        Me.btnFill.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnFill.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnFill.ForeColor = System.Drawing.Color.White
        Me.btnFill.Location = New System.Drawing.Point(676, 11)
        Me.btnFill.Name = "btnFill"
        Me.btnFill.Size = New System.Drawing.Size(96, 30)
        Me.btnFill.Text = "일괄입력"
        Me.btnFill.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnFill.UseVisualStyleBackColor = False
        '
        'btnClear
        '
        Me.btnClear.BackColor = System.Drawing.Color.White
        Me.btnClear.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClear.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(205, Byte), Integer), CType(CType(225, Byte), Integer))
        Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClear.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.btnClear.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(82, Byte), Integer), CType(CType(96, Byte), Integer))
        Me.btnClear.Location = New System.Drawing.Point(782, 11)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(96, 30)
        Me.btnClear.Text = "지우기"
        Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClear.UseVisualStyleBackColor = False
        '
        'fpBigyo
        '
        Me.fpBigyo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpBigyo.Name = "fpBigyo"
        Me.fpBigyo.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpBigyo_Sheet1})
        Me.fpBigyo.EditModeReplace = True
        Me.fpBigyo.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always
        '
        'fpBigyo_Sheet1
        '
        Me.fpBigyo_Sheet1.SheetName = "Sheet1"
        Me.fpBigyo_Sheet1.ColumnCount = 60
        Me.fpBigyo_Sheet1.RowCount = 12
        '
        'footerPanel
        '
        Me.footerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(243, Byte), Integer), CType(CType(247, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.footerPanel.Controls.Add(Me.lblFooter)
        Me.footerPanel.Controls.Add(Me.btnSave)
        Me.footerPanel.Controls.Add(Me.btnClose)
        Me.footerPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.footerPanel.Name = "footerPanel"
        Me.footerPanel.Size = New System.Drawing.Size(1180, 56)
        '
        'lblFooter
        '
        Me.lblFooter.AutoSize = True
        Me.lblFooter.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblFooter.ForeColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(112, Byte), Integer), CType(CType(126, Byte), Integer))
        Me.lblFooter.Location = New System.Drawing.Point(20, 19)
        Me.lblFooter.Name = "lblFooter"
        Me.lblFooter.Text = "크림색 칸에 넣습니다."
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(115, Byte), Integer), CType(CType(71, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(930, 10)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(110, 36)
        Me.btnSave.Text = "저 장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1050, 10)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 36)
        Me.btnClose.Text = "닫 기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'BigyoTimePlanForm
        '
        Me.ClientSize = New System.Drawing.Size(1180, 512)
        Me.Controls.Add(Me.fpBigyo)
        Me.Controls.Add(Me.footerPanel)
        Me.Controls.Add(Me.barPanel)
        Me.Controls.Add(Me.headerPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Name = "BigyoTimePlanForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "비교과 시간편성(연간)"
        CType(Me.fpBigyo_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpBigyo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.footerPanel.ResumeLayout(False)
        Me.footerPanel.PerformLayout()
        Me.barPanel.ResumeLayout(False)
        Me.barPanel.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
End Namespace
