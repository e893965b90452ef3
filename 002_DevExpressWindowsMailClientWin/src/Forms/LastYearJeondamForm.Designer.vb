Imports System.Windows.Forms

Namespace Forms
Partial Class LastYearJeondamForm
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSubtitle As Label
    Friend WithEvents lblYearCap As Label
    Friend WithEvents cboYear As ComboBox
    Friend WithEvents lstTeachers As ListView
    Friend WithEvents lblNotice As TextBox
    Friend WithEvents pnlFooter As Panel
    Friend WithEvents btnApplyAll As Button
    Friend WithEvents btnApplyShape As Button
    Friend WithEvents btnClose As Button

    Private components As System.ComponentModel.IContainer = Nothing

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private Sub InitializeComponent()
        Me.pnlHeader = New Panel()
        Me.lblTitle = New Label()
        Me.lblSubtitle = New Label()
        Me.cboYear = New ComboBox()
        Me.lblYearCap = New Label()
        Me.lstTeachers = New ListView()
        Me.lblNotice = New TextBox()
        Me.pnlFooter = New Panel()
        Me.btnApplyAll = New Button()
        Me.btnApplyShape = New Button()
        Me.btnClose = New Button()
        Me.pnlHeader.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(28, Byte), Integer), CType(CType(86, Byte), Integer), CType(CType(150, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblYearCap)
        Me.pnlHeader.Controls.Add(Me.cboYear)
        Me.pnlHeader.Controls.Add(Me.lblSubtitle)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = DockStyle.Top
        Me.pnlHeader.Location = New Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New Size(1000, 86)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 15.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New Point(26, 16)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "작년 전담 배정 불러오기"
        Me.lblTitle.TabIndex = 0
        '
        'lblSubtitle
        '
        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lblSubtitle.Location = New Point(28, 54)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = "작년에 어떻게 배정했는지 보고, 가져올 것만 골라 넣습니다."
        Me.lblSubtitle.TabIndex = 1
        '
        'lblYearCap
        '
        Me.lblYearCap.AutoSize = True
        Me.lblYearCap.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Me.lblYearCap.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblYearCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(210, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(246, Byte), Integer))
        Me.lblYearCap.Location = New Point(742, 34)
        Me.lblYearCap.Name = "lblYearCap"
        Me.lblYearCap.Text = "어느 해"
        Me.lblYearCap.TabIndex = 2
        '
        'cboYear
        '
        Me.cboYear.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Me.cboYear.DropDownStyle = ComboBoxStyle.DropDownList
        Me.cboYear.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.cboYear.Location = New Point(812, 30)
        Me.cboYear.Name = "cboYear"
        Me.cboYear.Size = New Size(150, 25)
        Me.cboYear.TabIndex = 3
        '
        'lstTeachers
        '
        Me.lstTeachers.CheckBoxes = True
        Me.lstTeachers.Dock = DockStyle.Fill
        Me.lstTeachers.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lstTeachers.FullRowSelect = True
        Me.lstTeachers.GridLines = True
        Me.lstTeachers.HideSelection = False
        Me.lstTeachers.Location = New Point(0, 86)
        Me.lstTeachers.Name = "lstTeachers"
        Me.lstTeachers.Size = New Size(1000, 392)
        Me.lstTeachers.TabIndex = 1
        Me.lstTeachers.UseCompatibleStateImageBehavior = False
        Me.lstTeachers.View = View.Details
        '
        'lblNotice
        '
        Me.lblNotice.BackColor = System.Drawing.Color.FromArgb(CType(CType(253, Byte), Integer), CType(CType(248, Byte), Integer), CType(CType(232, Byte), Integer))
        Me.lblNotice.BorderStyle = BorderStyle.None
        Me.lblNotice.Dock = DockStyle.Bottom
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(CType(CType(96, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(40, Byte), Integer))
        Me.lblNotice.Location = New Point(0, 452)
        Me.lblNotice.Multiline = True
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.ReadOnly = True
        Me.lblNotice.ScrollBars = ScrollBars.Vertical
        Me.lblNotice.Size = New Size(1000, 142)
        Me.lblNotice.TabIndex = 2
        Me.lblNotice.TabStop = False
        Me.lblNotice.Text = ""
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(244, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.btnApplyAll)
        Me.pnlFooter.Controls.Add(Me.btnApplyShape)
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Dock = DockStyle.Bottom
        Me.pnlFooter.Location = New Point(0, 594)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New Size(1000, 66)
        Me.pnlFooter.TabIndex = 3
        '
        'btnApplyAll
        '
        Me.btnApplyAll.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Me.btnApplyAll.BackColor = System.Drawing.Color.FromArgb(CType(CType(38, Byte), Integer), CType(CType(120, Byte), Integer), CType(CType(190, Byte), Integer))
        Me.btnApplyAll.FlatAppearance.BorderSize = 0
        Me.btnApplyAll.FlatStyle = FlatStyle.Flat
        Me.btnApplyAll.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnApplyAll.ForeColor = System.Drawing.Color.White
        Me.btnApplyAll.Location = New Point(520, 14)
        Me.btnApplyAll.Name = "btnApplyAll"
        Me.btnApplyAll.Size = New Size(180, 40)
        Me.btnApplyAll.TabIndex = 0
        Me.btnApplyAll.Text = "가져오기"
        Me.btnApplyAll.TextAlign = ContentAlignment.MiddleCenter
        Me.btnApplyAll.UseVisualStyleBackColor = False
        Me.btnApplyAll.Cursor = Cursors.Hand
        '
        'btnApplyShape
        '
        Me.btnApplyShape.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Me.btnApplyShape.BackColor = System.Drawing.Color.White
        Me.btnApplyShape.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(180, Byte), Integer), CType(CType(196, Byte), Integer), CType(CType(212, Byte), Integer))
        Me.btnApplyShape.FlatStyle = FlatStyle.Flat
        Me.btnApplyShape.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnApplyShape.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(110, Byte), Integer))
        Me.btnApplyShape.Location = New Point(712, 14)
        Me.btnApplyShape.Name = "btnApplyShape"
        Me.btnApplyShape.Size = New Size(180, 40)
        Me.btnApplyShape.TabIndex = 1
        Me.btnApplyShape.Text = "과목·학년만 넣기"
        Me.btnApplyShape.TextAlign = ContentAlignment.MiddleCenter
        Me.btnApplyShape.UseVisualStyleBackColor = False
        Me.btnApplyShape.Cursor = Cursors.Hand
        '
        'btnClose
        '
        Me.btnClose.Anchor = AnchorStyles.Right Or AnchorStyles.Top
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(230, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 0
        Me.btnClose.FlatStyle = FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(94, Byte), Integer))
        Me.btnClose.Location = New Point(904, 14)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New Size(80, 40)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        Me.btnClose.Cursor = Cursors.Hand
        '
        'LastYearJeondamForm
        '
        Me.AutoScaleMode = AutoScaleMode.None
        Me.ClientSize = New Size(1000, 660)
        Me.Controls.Add(Me.lstTeachers)
        Me.Controls.Add(Me.lblNotice)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.Name = "LastYearJeondamForm"
        Me.StartPosition = FormStartPosition.CenterParent
        Me.Text = "작년 전담 배정 불러오기"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
