Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EduMaterialUploadForm
    Inherits EduXtraForm

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    Private Sub InitializeComponent()
        Me.noticePanel = New System.Windows.Forms.Panel()
        Me.lblNotice = New System.Windows.Forms.Label()
        Me.btnLoad = New System.Windows.Forms.Button()
        Me.btnExplorer = New System.Windows.Forms.Button()
        Me.lvFiles = New System.Windows.Forms.ListView()
        Me.colName = New System.Windows.Forms.ColumnHeader()
        Me.colSize = New System.Windows.Forms.ColumnHeader()
        Me.lblDropHint = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.lblCat = New System.Windows.Forms.Label()
        Me.cboCat = New System.Windows.Forms.ComboBox()
        Me.lblMemo = New System.Windows.Forms.Label()
        Me.txtMemo = New System.Windows.Forms.TextBox()
        Me.chkNotice = New System.Windows.Forms.CheckBox()
        Me.btnReg = New System.Windows.Forms.Button()
        Me.noticePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'noticePanel
        '
        Me.noticePanel.BackColor = System.Drawing.Color.FromArgb(238, 244, 250)
        Me.noticePanel.Controls.Add(Me.lblNotice)
        Me.noticePanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.noticePanel.Location = New System.Drawing.Point(0, 0)
        Me.noticePanel.Name = "noticePanel"
        Me.noticePanel.Size = New System.Drawing.Size(820, 52)
        Me.noticePanel.TabIndex = 0
        '
        'lblNotice
        '
        Me.lblNotice.AutoSize = True
        Me.lblNotice.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblNotice.ForeColor = System.Drawing.Color.FromArgb(200, 50, 50)
        Me.lblNotice.Location = New System.Drawing.Point(20, 15)
        Me.lblNotice.Name = "lblNotice"
        Me.lblNotice.Text = "※ 자료를 등록하기 전에, 개인정보가 포함되어 있지 않은지 꼭 한 번 확인해 주세요."
        '
        'btnLoad
        '
        Me.btnLoad.BackColor = System.Drawing.Color.FromArgb(236, 240, 245)
        Me.btnLoad.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnLoad.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnLoad.ForeColor = System.Drawing.Color.FromArgb(60, 60, 60)
        Me.btnLoad.Location = New System.Drawing.Point(24, 78)
        Me.btnLoad.Name = "btnLoad"
        Me.btnLoad.Size = New System.Drawing.Size(96, 84)
        Me.btnLoad.TabIndex = 1
        Me.btnLoad.Text = "📂" & vbCrLf & "문서 불러오기"
        Me.btnLoad.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnLoad.UseVisualStyleBackColor = False
        Me.btnLoad.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'btnExplorer
        '
        Me.btnExplorer.BackColor = System.Drawing.Color.FromArgb(236, 240, 245)
        Me.btnExplorer.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnExplorer.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnExplorer.ForeColor = System.Drawing.Color.FromArgb(60, 60, 60)
        Me.btnExplorer.Location = New System.Drawing.Point(24, 176)
        Me.btnExplorer.Name = "btnExplorer"
        Me.btnExplorer.Size = New System.Drawing.Size(96, 70)
        Me.btnExplorer.TabIndex = 2
        Me.btnExplorer.Text = "📁" & vbCrLf & "탐색기"
        Me.btnExplorer.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnExplorer.UseVisualStyleBackColor = False
        Me.btnExplorer.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'lvFiles
        '
        Me.lvFiles.AllowDrop = True
        Me.lvFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colName, Me.colSize})
        Me.lvFiles.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lvFiles.FullRowSelect = True
        Me.lvFiles.GridLines = True
        Me.lvFiles.HideSelection = False
        Me.lvFiles.Location = New System.Drawing.Point(136, 78)
        Me.lvFiles.Name = "lvFiles"
        Me.lvFiles.Size = New System.Drawing.Size(660, 268)
        Me.lvFiles.TabIndex = 3
        Me.lvFiles.UseCompatibleStateImageBehavior = False
        Me.lvFiles.View = System.Windows.Forms.View.Details
        '
        'colName
        '
        Me.colName.Text = "파일명"
        Me.colName.Width = 500
        '
        'colSize
        '
        Me.colSize.Text = "크기"
        Me.colSize.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.colSize.Width = 140
        '
        'lblDropHint
        '
        Me.lblDropHint.AutoSize = True
        Me.lblDropHint.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.lblDropHint.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.lblDropHint.Location = New System.Drawing.Point(560, 318)
        Me.lblDropHint.Name = "lblDropHint"
        Me.lblDropHint.Text = "(파일 또는 폴더를 끌어 넣으세요.)"
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.FromArgb(60, 60, 60)
        Me.lblTitle.Location = New System.Drawing.Point(24, 366)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "제   목"
        '
        'txtTitle
        '
        Me.txtTitle.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.txtTitle.Location = New System.Drawing.Point(96, 362)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(420, 30)
        Me.txtTitle.TabIndex = 4
        '
        'lblCat
        '
        Me.lblCat.AutoSize = True
        Me.lblCat.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblCat.ForeColor = System.Drawing.Color.FromArgb(60, 60, 60)
        Me.lblCat.Location = New System.Drawing.Point(540, 366)
        Me.lblCat.Name = "lblCat"
        Me.lblCat.Text = "분류"
        '
        'cboCat
        '
        Me.cboCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCat.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.cboCat.Location = New System.Drawing.Point(588, 362)
        Me.cboCat.Name = "cboCat"
        Me.cboCat.Size = New System.Drawing.Size(208, 32)
        Me.cboCat.TabIndex = 5
        '
        'lblMemo
        '
        Me.lblMemo.AutoSize = True
        Me.lblMemo.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblMemo.ForeColor = System.Drawing.Color.FromArgb(60, 60, 60)
        Me.lblMemo.Location = New System.Drawing.Point(24, 410)
        Me.lblMemo.Name = "lblMemo"
        Me.lblMemo.Text = "참고사항"
        '
        'txtMemo
        '
        Me.txtMemo.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
        Me.txtMemo.Location = New System.Drawing.Point(96, 406)
        Me.txtMemo.Multiline = True
        Me.txtMemo.Name = "txtMemo"
        Me.txtMemo.Size = New System.Drawing.Size(700, 56)
        Me.txtMemo.TabIndex = 6
        '
        'chkNotice
        '
        Me.chkNotice.AutoSize = True
        Me.chkNotice.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chkNotice.Location = New System.Drawing.Point(96, 474)
        Me.chkNotice.Name = "chkNotice"
        Me.chkNotice.Text = "공지로 등록 (상단 고정)"
        Me.chkNotice.AutoSize = True
        Me.chkNotice.TabIndex = 7
        '
        'btnReg
        '
        Me.btnReg.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnReg.FlatAppearance.BorderSize = 0
        Me.btnReg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReg.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.btnReg.ForeColor = System.Drawing.Color.White
        Me.btnReg.Location = New System.Drawing.Point(606, 470)
        Me.btnReg.Name = "btnReg"
        Me.btnReg.Size = New System.Drawing.Size(190, 48)
        Me.btnReg.TabIndex = 8
        Me.btnReg.Text = "등록"
        Me.btnReg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnReg.UseVisualStyleBackColor = False
        Me.btnReg.Cursor = System.Windows.Forms.Cursors.Hand
        '
        'EduMaterialUploadForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(820, 540)
        Me.Controls.Add(Me.btnReg)
        Me.Controls.Add(Me.chkNotice)
        Me.Controls.Add(Me.txtMemo)
        Me.Controls.Add(Me.lblMemo)
        Me.Controls.Add(Me.cboCat)
        Me.Controls.Add(Me.lblCat)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.lblDropHint)
        Me.Controls.Add(Me.lvFiles)
        Me.Controls.Add(Me.btnExplorer)
        Me.Controls.Add(Me.btnLoad)
        Me.Controls.Add(Me.noticePanel)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "EduMaterialUploadForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "자료 등록"
        Me.noticePanel.ResumeLayout(False)
        Me.noticePanel.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents noticePanel As Panel
    Friend WithEvents lblNotice As Label
    Friend WithEvents btnLoad As Button
    Friend WithEvents btnExplorer As Button
    Friend WithEvents lvFiles As ListView
    Friend WithEvents colName As ColumnHeader
    Friend WithEvents colSize As ColumnHeader
    Friend WithEvents lblDropHint As Label
    Friend WithEvents lblTitle As Label
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents lblCat As Label
    Friend WithEvents cboCat As ComboBox
    Friend WithEvents lblMemo As Label
    Friend WithEvents txtMemo As TextBox
    Friend WithEvents chkNotice As CheckBox
    Friend WithEvents btnReg As Button
End Class
End Namespace
