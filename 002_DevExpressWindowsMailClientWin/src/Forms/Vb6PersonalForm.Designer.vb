Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Vb6PersonalForm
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

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSchool As Label
    Friend WithEvents pnlTop As Panel
    Friend WithEvents lblYear As Label
    Friend WithEvents cboYear As ComboBox
    Friend WithEvents btnList As Button
    Friend WithEvents lblIdentity As Label
    Friend WithEvents cboIdentity As ComboBox
    Friend WithEvents btnRun As Button
    Friend WithEvents txtLog As TextBox

    'Windows Form 디자이너를 지원하는 데 필요한 메서드입니다.
    '이 메서드의 내용을 코드 편집기로 수정하지 마십시오.
    Private Sub InitializeComponent()
        pnlHeader = New Panel()
        lblTitle = New Label()
        lblSchool = New Label()
        pnlTop = New Panel()
        lblYear = New Label()
        cboYear = New ComboBox()
        btnList = New Button()
        lblIdentity = New Label()
        cboIdentity = New ComboBox()
        btnRun = New Button()
        txtLog = New TextBox()
        pnlHeader.SuspendLayout()
        pnlTop.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlHeader
        ' 
        pnlHeader.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        pnlHeader.Controls.Add(lblTitle)
        pnlHeader.Controls.Add(lblSchool)
        pnlHeader.Dock = DockStyle.Top
        pnlHeader.Location = New Point(0, 0)
        pnlHeader.Name = "pnlHeader"
        pnlHeader.Size = New Size(1000, 62)
        pnlHeader.TabIndex = 0
        ' 
        ' lblTitle
        ' 
        lblTitle.BackColor = Color.Transparent
        lblTitle.Font = New Font("맑은 고딕", 14F, FontStyle.Bold)
        lblTitle.ForeColor = Color.White
        lblTitle.Location = New Point(22, 8)
        lblTitle.Name = "lblTitle"
        lblTitle.Size = New Size(600, 30)
        lblTitle.TabIndex = 0
        lblTitle.Text = "VB6 개인자료 가져오기"
        lblTitle.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' lblSchool
        ' 
        lblSchool.BackColor = Color.Transparent
        lblSchool.Font = New Font("맑은 고딕", 9.5F)
        lblSchool.ForeColor = Color.FromArgb(CByte(210), CByte(232), CByte(248))
        lblSchool.Location = New Point(24, 36)
        lblSchool.Name = "lblSchool"
        lblSchool.Size = New Size(760, 22)
        lblSchool.TabIndex = 1
        lblSchool.Text = "서버의 개인자료 업로드를 가져옵니다"
        lblSchool.TextAlign = ContentAlignment.MiddleLeft
        ' 
        ' pnlTop
        ' 
        pnlTop.BackColor = Color.White
        pnlTop.Controls.Add(lblYear)
        pnlTop.Controls.Add(cboYear)
        pnlTop.Controls.Add(btnList)
        pnlTop.Controls.Add(lblIdentity)
        pnlTop.Controls.Add(cboIdentity)
        pnlTop.Controls.Add(btnRun)
        pnlTop.Dock = DockStyle.Top
        pnlTop.Location = New Point(0, 62)
        pnlTop.Name = "pnlTop"
        pnlTop.Size = New Size(1000, 64)
        pnlTop.TabIndex = 1
        ' 
        ' lblYear
        ' 
        lblYear.AutoSize = True
        lblYear.Font = New Font("맑은 고딕", 10.5F)
        lblYear.ForeColor = Color.FromArgb(CByte(80), CByte(80), CByte(80))
        lblYear.Location = New Point(25, 20)
        lblYear.Name = "lblYear"
        lblYear.Text = "연도"
        ' 
        ' cboYear
        ' 
        cboYear.DropDownStyle = ComboBoxStyle.DropDownList
        cboYear.Font = New Font("맑은 고딕", 10.5F)
        cboYear.Location = New Point(70, 16)
        cboYear.Name = "cboYear"
        cboYear.Size = New Size(150, 28)
        cboYear.TabIndex = 1
        ' 
        ' btnList
        ' 
        btnList.BackColor = Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnList.Cursor = Cursors.Hand
        btnList.FlatAppearance.BorderSize = 0
        btnList.FlatStyle = FlatStyle.Flat
        btnList.Font = New Font("맑은 고딕", 10F)
        btnList.ForeColor = Color.White
        btnList.Location = New Point(250, 14)
        btnList.Name = "btnList"
        btnList.Size = New Size(150, 34)
        btnList.TabIndex = 2
        btnList.Text = "업로드 목록조회"
        btnList.TextAlign = ContentAlignment.MiddleCenter
        btnList.UseVisualStyleBackColor = False
        ' 
        ' lblIdentity
        ' 
        lblIdentity.AutoSize = True
        lblIdentity.Font = New Font("맑은 고딕", 10.5F)
        lblIdentity.ForeColor = Color.FromArgb(CByte(80), CByte(80), CByte(80))
        lblIdentity.Location = New Point(440, 20)
        lblIdentity.Name = "lblIdentity"
        lblIdentity.Text = "가져올 신분(학년반)"
        ' 
        ' cboIdentity
        ' 
        cboIdentity.DropDownStyle = ComboBoxStyle.DropDownList
        cboIdentity.Font = New Font("맑은 고딕", 10.5F)
        cboIdentity.Location = New Point(585, 16)
        cboIdentity.Name = "cboIdentity"
        cboIdentity.Size = New Size(170, 28)
        cboIdentity.TabIndex = 4
        ' 
        ' btnRun
        ' 
        btnRun.BackColor = Color.FromArgb(CByte(220), CByte(80), CByte(80))
        btnRun.Cursor = Cursors.Hand
        btnRun.FlatAppearance.BorderSize = 0
        btnRun.FlatStyle = FlatStyle.Flat
        btnRun.Font = New Font("맑은 고딕", 10F, FontStyle.Bold)
        btnRun.ForeColor = Color.White
        btnRun.Location = New Point(785, 14)
        btnRun.Name = "btnRun"
        btnRun.Size = New Size(180, 34)
        btnRun.TabIndex = 5
        btnRun.Text = "다운로드 + 가져오기"
        btnRun.TextAlign = ContentAlignment.MiddleCenter
        btnRun.UseVisualStyleBackColor = False
        ' 
        ' txtLog
        ' 
        txtLog.BackColor = Color.White
        txtLog.Dock = DockStyle.Fill
        txtLog.Font = New Font("맑은 고딕", 9.5F)
        txtLog.Location = New Point(0, 126)
        txtLog.Multiline = True
        txtLog.Name = "txtLog"
        txtLog.ReadOnly = True
        txtLog.ScrollBars = ScrollBars.Vertical
        txtLog.Size = New Size(1000, 494)
        txtLog.TabIndex = 2
        ' 
        ' Vb6PersonalForm
        ' 
        AutoScaleDimensions = New SizeF(7F, 15F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(1000, 620)
        Controls.Add(txtLog)
        Controls.Add(pnlTop)
        Controls.Add(pnlHeader)
        Font = New Font("맑은 고딕", 9F)
        Name = "Vb6PersonalForm"
        StartPosition = FormStartPosition.CenterScreen
        Text = "VB6 개인자료 가져오기"
        pnlHeader.ResumeLayout(False)
        pnlTop.ResumeLayout(False)
        pnlTop.PerformLayout()
        ResumeLayout(False)
        PerformLayout()
    End Sub
End Class
End Namespace
