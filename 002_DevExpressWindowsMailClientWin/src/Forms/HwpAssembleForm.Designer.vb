Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class HwpAssembleForm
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

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlDoc = New System.Windows.Forms.Panel()
        Me.lblDoc = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.pnlKind = New System.Windows.Forms.Panel()
        Me.rdoClass = New System.Windows.Forms.RadioButton()
        Me.rdoSchool = New System.Windows.Forms.RadioButton()
        Me.lstItems = New System.Windows.Forms.ListBox()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.btnInsert = New System.Windows.Forms.Button()
        Me.btnRefreshData = New System.Windows.Forms.Button()
        Me.btnDocBox = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblHint = New System.Windows.Forms.Label()
        Me.pnlAutoBar = New System.Windows.Forms.Panel()
        Me.btnAuto = New System.Windows.Forms.Button()
        Me.pnlAuto = New System.Windows.Forms.Panel()
        Me.clbAuto = New System.Windows.Forms.CheckedListBox()
        Me.pnlAutoFoot = New System.Windows.Forms.Panel()
        Me.btnAutoInsert = New System.Windows.Forms.Button()
        Me.btnAutoCancel = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        Me.pnlDoc.SuspendLayout()
        Me.pnlKind.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.pnlAutoBar.SuspendLayout()
        Me.pnlAuto.SuspendLayout()
        Me.pnlAutoFoot.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(420, 46)
        Me.pnlHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(420, 46)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "  한글 문서에 표 채우기"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlDoc
        '
        Me.pnlDoc.BackColor = System.Drawing.Color.FromArgb(240, 245, 251)
        Me.pnlDoc.Controls.Add(Me.btnRefresh)
        Me.pnlDoc.Controls.Add(Me.lblDoc)
        Me.pnlDoc.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlDoc.Location = New System.Drawing.Point(0, 46)
        Me.pnlDoc.Name = "pnlDoc"
        Me.pnlDoc.Size = New System.Drawing.Size(420, 40)
        Me.pnlDoc.TabIndex = 1
        '
        'lblDoc
        '
        Me.lblDoc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblDoc.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblDoc.ForeColor = System.Drawing.Color.FromArgb(60, 70, 84)
        Me.lblDoc.Location = New System.Drawing.Point(0, 0)
        Me.lblDoc.Name = "lblDoc"
        Me.lblDoc.Padding = New System.Windows.Forms.Padding(12, 0, 0, 0)
        Me.lblDoc.Size = New System.Drawing.Size(340, 40)
        Me.lblDoc.TabIndex = 0
        Me.lblDoc.Text = "한글에서 문서를 먼저 열어 주세요"
        Me.lblDoc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRefresh
        '
        Me.btnRefresh.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRefresh.FlatAppearance.BorderSize = 0
        Me.btnRefresh.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefresh.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnRefresh.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnRefresh.Location = New System.Drawing.Point(340, 0)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(80, 40)
        Me.btnRefresh.TabIndex = 1
        Me.btnRefresh.Text = "새로 확인"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'pnlKind
        '
        Me.pnlKind.Controls.Add(Me.rdoSchool)
        Me.pnlKind.Controls.Add(Me.rdoClass)
        Me.pnlKind.Controls.Add(Me.btnDocBox)
        Me.pnlKind.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlKind.Location = New System.Drawing.Point(0, 86)
        Me.pnlKind.Name = "pnlKind"
        Me.pnlKind.Padding = New System.Windows.Forms.Padding(12, 6, 0, 0)
        Me.pnlKind.Size = New System.Drawing.Size(420, 36)
        Me.pnlKind.TabIndex = 2
        '
        'rdoClass
        '
        Me.rdoClass.Checked = True
        Me.rdoClass.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdoClass.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.rdoClass.Location = New System.Drawing.Point(12, 6)
        Me.rdoClass.Name = "rdoClass"
        Me.rdoClass.Size = New System.Drawing.Size(140, 30)
        Me.rdoClass.TabIndex = 0
        Me.rdoClass.TabStop = True
        Me.rdoClass.Text = "학급교육과정용"
        Me.rdoClass.UseVisualStyleBackColor = True
        '
        'rdoSchool
        '
        Me.rdoSchool.Dock = System.Windows.Forms.DockStyle.Left
        Me.rdoSchool.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.rdoSchool.Location = New System.Drawing.Point(152, 6)
        Me.rdoSchool.Name = "rdoSchool"
        Me.rdoSchool.Size = New System.Drawing.Size(140, 30)
        Me.rdoSchool.TabIndex = 1
        Me.rdoSchool.Text = "학교교육과정용"
        Me.rdoSchool.UseVisualStyleBackColor = True
        '
        'btnDocBox
        '
        Me.btnDocBox.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDocBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnDocBox.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 185, 214)
        Me.btnDocBox.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDocBox.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.btnDocBox.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnDocBox.Location = New System.Drawing.Point(310, 6)
        Me.btnDocBox.Name = "btnDocBox"
        Me.btnDocBox.Size = New System.Drawing.Size(110, 30)
        Me.btnDocBox.TabIndex = 2
        Me.btnDocBox.Text = "서버 문서함"
        Me.btnDocBox.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDocBox.UseVisualStyleBackColor = True
        '
        'pnlAutoBar
        '
        Me.pnlAutoBar.Controls.Add(Me.btnAuto)
        Me.pnlAutoBar.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAutoBar.Location = New System.Drawing.Point(0, 122)
        Me.pnlAutoBar.Name = "pnlAutoBar"
        Me.pnlAutoBar.Padding = New System.Windows.Forms.Padding(12, 4, 12, 4)
        Me.pnlAutoBar.Size = New System.Drawing.Size(420, 44)
        Me.pnlAutoBar.TabIndex = 6
        '
        'btnAuto
        '
        Me.btnAuto.BackColor = System.Drawing.Color.FromArgb(234, 241, 249)
        Me.btnAuto.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAuto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAuto.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 200, 224)
        Me.btnAuto.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAuto.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAuto.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnAuto.Location = New System.Drawing.Point(12, 4)
        Me.btnAuto.Name = "btnAuto"
        Me.btnAuto.Size = New System.Drawing.Size(396, 36)
        Me.btnAuto.TabIndex = 0
        Me.btnAuto.Text = "🔍 자리 자동 찾기 — 문서를 읽고 넣을 곳을 제안합니다"
        Me.btnAuto.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAuto.UseVisualStyleBackColor = False
        '
        'pnlAuto
        '
        Me.pnlAuto.Controls.Add(Me.clbAuto)
        Me.pnlAuto.Controls.Add(Me.pnlAutoFoot)
        Me.pnlAuto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlAuto.Location = New System.Drawing.Point(0, 166)
        Me.pnlAuto.Name = "pnlAuto"
        Me.pnlAuto.Size = New System.Drawing.Size(420, 192)
        Me.pnlAuto.TabIndex = 7
        Me.pnlAuto.Visible = False
        '
        'clbAuto
        '
        Me.clbAuto.CheckOnClick = True
        Me.clbAuto.Dock = System.Windows.Forms.DockStyle.Fill
        Me.clbAuto.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.clbAuto.IntegralHeight = False
        Me.clbAuto.Location = New System.Drawing.Point(0, 0)
        Me.clbAuto.Name = "clbAuto"
        Me.clbAuto.Size = New System.Drawing.Size(420, 144)
        Me.clbAuto.TabIndex = 0
        '
        'pnlAutoFoot
        '
        Me.pnlAutoFoot.Controls.Add(Me.btnAutoInsert)
        Me.pnlAutoFoot.Controls.Add(Me.btnAutoCancel)
        Me.pnlAutoFoot.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlAutoFoot.Location = New System.Drawing.Point(0, 144)
        Me.pnlAutoFoot.Name = "pnlAutoFoot"
        Me.pnlAutoFoot.Padding = New System.Windows.Forms.Padding(12, 6, 12, 6)
        Me.pnlAutoFoot.Size = New System.Drawing.Size(420, 48)
        Me.pnlAutoFoot.TabIndex = 1
        '
        'btnAutoInsert
        '
        Me.btnAutoInsert.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnAutoInsert.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAutoInsert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnAutoInsert.FlatAppearance.BorderSize = 0
        Me.btnAutoInsert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAutoInsert.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAutoInsert.ForeColor = System.Drawing.Color.White
        Me.btnAutoInsert.Location = New System.Drawing.Point(12, 6)
        Me.btnAutoInsert.Name = "btnAutoInsert"
        Me.btnAutoInsert.Size = New System.Drawing.Size(296, 36)
        Me.btnAutoInsert.TabIndex = 0
        Me.btnAutoInsert.Text = "체크한 곳에 한꺼번에 넣기"
        Me.btnAutoInsert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAutoInsert.UseVisualStyleBackColor = False
        '
        'btnAutoCancel
        '
        Me.btnAutoCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnAutoCancel.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 208, 218)
        Me.btnAutoCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAutoCancel.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.btnAutoCancel.Location = New System.Drawing.Point(308, 6)
        Me.btnAutoCancel.Name = "btnAutoCancel"
        Me.btnAutoCancel.Size = New System.Drawing.Size(100, 36)
        Me.btnAutoCancel.TabIndex = 1
        Me.btnAutoCancel.Text = "돌아가기"
        Me.btnAutoCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAutoCancel.UseVisualStyleBackColor = True
        '
        'lstItems
        '
        Me.lstItems.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstItems.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.lstItems.FormattingEnabled = True
        Me.lstItems.IntegralHeight = False
        Me.lstItems.ItemHeight = 24
        Me.lstItems.Location = New System.Drawing.Point(0, 122)
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(420, 236)
        Me.lstItems.TabIndex = 3
        '
        'lblHint
        '
        Me.lblHint.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.lblHint.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
        Me.lblHint.ForeColor = System.Drawing.Color.FromArgb(120, 130, 144)
        Me.lblHint.Location = New System.Drawing.Point(0, 358)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Padding = New System.Windows.Forms.Padding(12, 0, 12, 0)
        Me.lblHint.Size = New System.Drawing.Size(420, 34)
        Me.lblHint.TabIndex = 4
        Me.lblHint.Text = "한글에서 넣을 자리에 커서를 두고 [커서 자리에 넣기]를 누르세요. 저장은 한글에서 직접 합니다."
        Me.lblHint.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlFooter
        '
        Me.pnlFooter.Controls.Add(Me.btnInsert)
        Me.pnlFooter.Controls.Add(Me.btnRefreshData)
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 392)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Padding = New System.Windows.Forms.Padding(12, 8, 12, 10)
        Me.pnlFooter.Size = New System.Drawing.Size(420, 58)
        Me.pnlFooter.TabIndex = 5
        '
        'btnInsert
        '
        Me.btnInsert.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnInsert.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnInsert.Dock = System.Windows.Forms.DockStyle.Fill
        Me.btnInsert.FlatAppearance.BorderSize = 0
        Me.btnInsert.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInsert.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnInsert.ForeColor = System.Drawing.Color.White
        Me.btnInsert.Location = New System.Drawing.Point(12, 8)
        Me.btnInsert.Name = "btnInsert"
        Me.btnInsert.Size = New System.Drawing.Size(296, 40)
        Me.btnInsert.TabIndex = 0
        Me.btnInsert.Text = "커서 자리에 넣기"
        Me.btnInsert.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnInsert.UseVisualStyleBackColor = False
        '
        'btnRefreshData
        '
        Me.btnRefreshData.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefreshData.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnRefreshData.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(160, 185, 214)
        Me.btnRefreshData.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRefreshData.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.btnRefreshData.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnRefreshData.Location = New System.Drawing.Point(188, 8)
        Me.btnRefreshData.Name = "btnRefreshData"
        Me.btnRefreshData.Size = New System.Drawing.Size(120, 40)
        Me.btnRefreshData.TabIndex = 2
        Me.btnRefreshData.Text = "자료 새로 고침"
        Me.btnRefreshData.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRefreshData.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 208, 218)
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btnClose.Location = New System.Drawing.Point(308, 8)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 40)
        Me.btnClose.TabIndex = 1
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'HwpAssembleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(420, 450)
        Me.Controls.Add(Me.pnlAuto)
        Me.Controls.Add(Me.lstItems)
        Me.Controls.Add(Me.pnlAutoBar)
        Me.Controls.Add(Me.lblHint)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlKind)
        Me.Controls.Add(Me.pnlDoc)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.MinimizeBox = False
        Me.MaximizeBox = False
        Me.Name = "HwpAssembleForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "한글 문서에 표 채우기"
        Me.TopMost = True
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlDoc.ResumeLayout(False)
        Me.pnlKind.ResumeLayout(False)
        Me.pnlFooter.ResumeLayout(False)
        Me.pnlAutoBar.ResumeLayout(False)
        Me.pnlAuto.ResumeLayout(False)
        Me.pnlAutoFoot.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents pnlDoc As System.Windows.Forms.Panel
    Friend WithEvents lblDoc As System.Windows.Forms.Label
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents pnlKind As System.Windows.Forms.Panel
    Friend WithEvents rdoClass As System.Windows.Forms.RadioButton
    Friend WithEvents rdoSchool As System.Windows.Forms.RadioButton
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents btnInsert As System.Windows.Forms.Button
    Friend WithEvents btnRefreshData As System.Windows.Forms.Button
    Friend WithEvents btnDocBox As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents pnlAutoBar As System.Windows.Forms.Panel
    Friend WithEvents btnAuto As System.Windows.Forms.Button
    Friend WithEvents pnlAuto As System.Windows.Forms.Panel
    Friend WithEvents clbAuto As System.Windows.Forms.CheckedListBox
    Friend WithEvents pnlAutoFoot As System.Windows.Forms.Panel
    Friend WithEvents btnAutoInsert As System.Windows.Forms.Button
    Friend WithEvents btnAutoCancel As System.Windows.Forms.Button
End Class
End Namespace
