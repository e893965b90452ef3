Namespace Forms

    <Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
    Partial Class OutputPreviewForm
        Inherits EduXtraForm

        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then components.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        Private components As System.ComponentModel.IContainer

        Friend WithEvents pnlHeader As System.Windows.Forms.Panel
        Friend WithEvents lblTitle As System.Windows.Forms.Label
        Friend WithEvents lblSub As System.Windows.Forms.Label
        Friend WithEvents btnHwpOpen As System.Windows.Forms.Button
        Friend WithEvents btnDocx As System.Windows.Forms.Button
        Friend WithEvents btnWebLink As System.Windows.Forms.Button
        Friend WithEvents btnHwpAppend As System.Windows.Forms.Button
        Friend WithEvents webView As Microsoft.Web.WebView2.WinForms.WebView2
        '==== AI 양식 사이드바 ====
        Friend WithEvents pnlSide As System.Windows.Forms.Panel
        Friend WithEvents btnSideToggle As System.Windows.Forms.Button
        Friend WithEvents tvForms As System.Windows.Forms.TreeView
        Friend WithEvents pnlAi As System.Windows.Forms.Panel
        Friend WithEvents lblAiCap As System.Windows.Forms.Label
        Friend WithEvents txtAiDesc As System.Windows.Forms.TextBox
        Friend WithEvents btnAiMake As System.Windows.Forms.Button
        Friend WithEvents lblAiStatus As System.Windows.Forms.Label
        Friend WithEvents lblNameCap As System.Windows.Forms.Label
        Friend WithEvents txtFormName As System.Windows.Forms.TextBox
        Friend WithEvents btnConfirm As System.Windows.Forms.Button

        Private Sub InitializeComponent()
            Me.pnlHeader = New System.Windows.Forms.Panel()
            Me.lblTitle = New System.Windows.Forms.Label()
            Me.lblSub = New System.Windows.Forms.Label()
            Me.btnHwpOpen = New System.Windows.Forms.Button()
            Me.btnDocx = New System.Windows.Forms.Button()
            Me.btnWebLink = New System.Windows.Forms.Button()
            Me.btnHwpAppend = New System.Windows.Forms.Button()
            Me.webView = New Microsoft.Web.WebView2.WinForms.WebView2()
            Me.pnlSide = New System.Windows.Forms.Panel()
            Me.btnSideToggle = New System.Windows.Forms.Button()
            Me.tvForms = New System.Windows.Forms.TreeView()
            Me.pnlAi = New System.Windows.Forms.Panel()
            Me.lblAiCap = New System.Windows.Forms.Label()
            Me.txtAiDesc = New System.Windows.Forms.TextBox()
            Me.btnAiMake = New System.Windows.Forms.Button()
            Me.lblAiStatus = New System.Windows.Forms.Label()
            Me.lblNameCap = New System.Windows.Forms.Label()
            Me.txtFormName = New System.Windows.Forms.TextBox()
            Me.btnConfirm = New System.Windows.Forms.Button()
            Me.pnlHeader.SuspendLayout()
            Me.pnlSide.SuspendLayout()
            Me.pnlAi.SuspendLayout()
            CType(Me.webView, System.ComponentModel.ISupportInitialize).BeginInit()
            Me.SuspendLayout()
            '
            'pnlHeader
            '
            Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
            Me.pnlHeader.Controls.Add(Me.lblTitle)
            Me.pnlHeader.Controls.Add(Me.lblSub)
            Me.pnlHeader.Controls.Add(Me.btnWebLink)
            Me.pnlHeader.Controls.Add(Me.btnHwpAppend)
            Me.pnlHeader.Controls.Add(Me.btnHwpOpen)
            Me.pnlHeader.Controls.Add(Me.btnDocx)
            Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
            Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
            Me.pnlHeader.Name = "pnlHeader"
            Me.pnlHeader.Size = New System.Drawing.Size(1384, 54)
            Me.pnlHeader.TabIndex = 0
            '
            'lblTitle
            '
            Me.lblTitle.AutoSize = True
            Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
            Me.lblTitle.ForeColor = System.Drawing.Color.White
            Me.lblTitle.Location = New System.Drawing.Point(18, 13)
            Me.lblTitle.Name = "lblTitle"
            Me.lblTitle.TabIndex = 0
            Me.lblTitle.Text = "출력 미리보기"
            '
            'lblSub
            '
            Me.lblSub.AutoSize = True
            Me.lblSub.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.lblSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(228, Byte), Integer))
            Me.lblSub.Location = New System.Drawing.Point(220, 19)
            Me.lblSub.Name = "lblSub"
            Me.lblSub.TabIndex = 5
            Me.lblSub.Text = "보이는 그대로 한글 · 워드로 변환됩니다"
            '
            'btnWebLink
            '
            Me.btnWebLink.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnWebLink.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(170, Byte), Integer))
            Me.btnWebLink.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnWebLink.FlatAppearance.BorderSize = 0
            Me.btnWebLink.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(72, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
            Me.btnWebLink.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnWebLink.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Me.btnWebLink.ForeColor = System.Drawing.Color.White
            Me.btnWebLink.Location = New System.Drawing.Point(944, 10)
            Me.btnWebLink.Name = "btnWebLink"
            Me.btnWebLink.Size = New System.Drawing.Size(140, 34)
            Me.btnWebLink.TabIndex = 4
            Me.btnWebLink.Text = "링크 만들기"
            Me.btnWebLink.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnWebLink.UseVisualStyleBackColor = False
            '
            'btnHwpAppend
            '
            Me.btnHwpAppend.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnHwpAppend.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(170, Byte), Integer))
            Me.btnHwpAppend.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnHwpAppend.FlatAppearance.BorderSize = 0
            Me.btnHwpAppend.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(72, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
            Me.btnHwpAppend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnHwpAppend.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Me.btnHwpAppend.ForeColor = System.Drawing.Color.White
            Me.btnHwpAppend.Location = New System.Drawing.Point(784, 10)
            Me.btnHwpAppend.Name = "btnHwpAppend"
            Me.btnHwpAppend.Size = New System.Drawing.Size(150, 34)
            Me.btnHwpAppend.TabIndex = 6
            Me.btnHwpAppend.Text = "열린 한글에 넣기"
            Me.btnHwpAppend.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnHwpAppend.UseVisualStyleBackColor = False
            '
            'btnHwpOpen
            '
            Me.btnHwpOpen.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnHwpOpen.BackColor = System.Drawing.Color.White
            Me.btnHwpOpen.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnHwpOpen.FlatAppearance.BorderSize = 0
            Me.btnHwpOpen.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(250, Byte), Integer))
            Me.btnHwpOpen.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnHwpOpen.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Me.btnHwpOpen.ForeColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
            Me.btnHwpOpen.Location = New System.Drawing.Point(1094, 10)
            Me.btnHwpOpen.Name = "btnHwpOpen"
            Me.btnHwpOpen.Size = New System.Drawing.Size(136, 34)
            Me.btnHwpOpen.TabIndex = 1
            Me.btnHwpOpen.Text = "한글로 열기"
            Me.btnHwpOpen.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnHwpOpen.UseVisualStyleBackColor = False
            '
            'btnDocx
            '
            Me.btnDocx.Anchor = System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right
            Me.btnDocx.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(170, Byte), Integer))
            Me.btnDocx.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnDocx.FlatAppearance.BorderSize = 0
            Me.btnDocx.FlatAppearance.MouseOverBackColor = System.Drawing.Color.FromArgb(CType(CType(72, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(196, Byte), Integer))
            Me.btnDocx.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnDocx.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Me.btnDocx.ForeColor = System.Drawing.Color.White
            Me.btnDocx.Location = New System.Drawing.Point(1240, 10)
            Me.btnDocx.Name = "btnDocx"
            Me.btnDocx.Size = New System.Drawing.Size(126, 34)
            Me.btnDocx.TabIndex = 2
            Me.btnDocx.Text = "DOCX 저장"
            Me.btnDocx.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnDocx.UseVisualStyleBackColor = False
            '
            'pnlSide
            '
            Me.pnlSide.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer))
            Me.pnlSide.Controls.Add(Me.tvForms)
            Me.pnlSide.Controls.Add(Me.pnlAi)
            Me.pnlSide.Controls.Add(Me.btnSideToggle)
            Me.pnlSide.Dock = System.Windows.Forms.DockStyle.Left
            Me.pnlSide.Location = New System.Drawing.Point(0, 54)
            Me.pnlSide.Name = "pnlSide"
            Me.pnlSide.Size = New System.Drawing.Size(300, 807)
            Me.pnlSide.TabIndex = 2
            Me.pnlSide.Visible = False
            '
            'btnSideToggle
            '
            Me.btnSideToggle.BackColor = System.Drawing.Color.FromArgb(CType(CType(226, Byte), Integer), CType(CType(234, Byte), Integer), CType(CType(243, Byte), Integer))
            Me.btnSideToggle.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnSideToggle.Dock = System.Windows.Forms.DockStyle.Top
            Me.btnSideToggle.FlatAppearance.BorderSize = 0
            Me.btnSideToggle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnSideToggle.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnSideToggle.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
            Me.btnSideToggle.Location = New System.Drawing.Point(0, 0)
            Me.btnSideToggle.Name = "btnSideToggle"
            Me.btnSideToggle.Size = New System.Drawing.Size(300, 32)
            Me.btnSideToggle.TabIndex = 0
            Me.btnSideToggle.Text = "◀ 양식 접기"
            Me.btnSideToggle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnSideToggle.UseVisualStyleBackColor = False
            '
            'tvForms
            '
            Me.tvForms.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(250, Byte), Integer))
            Me.tvForms.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.tvForms.Dock = System.Windows.Forms.DockStyle.Fill
            Me.tvForms.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.tvForms.FullRowSelect = True
            Me.tvForms.HideSelection = False
            Me.tvForms.Indent = 14
            Me.tvForms.ItemHeight = 27
            Me.tvForms.Location = New System.Drawing.Point(0, 32)
            Me.tvForms.Name = "tvForms"
            Me.tvForms.ShowLines = False
            Me.tvForms.ShowNodeToolTips = True
            Me.tvForms.ShowPlusMinus = False
            Me.tvForms.ShowRootLines = False
            Me.tvForms.Size = New System.Drawing.Size(300, 493)
            Me.tvForms.TabIndex = 1
            '
            'pnlAi
            '
            Me.pnlAi.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(239, Byte), Integer), CType(CType(247, Byte), Integer))
            Me.pnlAi.Controls.Add(Me.lblAiCap)
            Me.pnlAi.Controls.Add(Me.txtAiDesc)
            Me.pnlAi.Controls.Add(Me.btnAiMake)
            Me.pnlAi.Controls.Add(Me.lblAiStatus)
            Me.pnlAi.Controls.Add(Me.lblNameCap)
            Me.pnlAi.Controls.Add(Me.txtFormName)
            Me.pnlAi.Controls.Add(Me.btnConfirm)
            Me.pnlAi.Dock = System.Windows.Forms.DockStyle.Bottom
            Me.pnlAi.Location = New System.Drawing.Point(0, 525)
            Me.pnlAi.Name = "pnlAi"
            Me.pnlAi.Size = New System.Drawing.Size(300, 282)
            Me.pnlAi.TabIndex = 2
            '
            'lblAiCap
            '
            Me.lblAiCap.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Me.lblAiCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
            Me.lblAiCap.Location = New System.Drawing.Point(10, 8)
            Me.lblAiCap.Name = "lblAiCap"
            Me.lblAiCap.Size = New System.Drawing.Size(280, 24)
            Me.lblAiCap.TabIndex = 0
            Me.lblAiCap.Text = "✨ AI로 고쳐 만들기"
            '
            'txtAiDesc
            '
            Me.txtAiDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtAiDesc.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.txtAiDesc.Location = New System.Drawing.Point(12, 34)
            Me.txtAiDesc.Multiline = True
            Me.txtAiDesc.Name = "txtAiDesc"
            Me.txtAiDesc.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
            Me.txtAiDesc.Size = New System.Drawing.Size(276, 52)
            Me.txtAiDesc.TabIndex = 1
            '
            'btnAiMake
            '
            Me.btnAiMake.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnAiMake.BackColor = System.Drawing.Color.FromArgb(CType(CType(52, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(170, Byte), Integer))
            Me.btnAiMake.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnAiMake.FlatAppearance.BorderSize = 0
            Me.btnAiMake.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnAiMake.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnAiMake.ForeColor = System.Drawing.Color.White
            Me.btnAiMake.Location = New System.Drawing.Point(12, 92)
            Me.btnAiMake.Name = "btnAiMake"
            Me.btnAiMake.Size = New System.Drawing.Size(276, 32)
            Me.btnAiMake.TabIndex = 2
            Me.btnAiMake.Text = "고쳐 만들기"
            Me.btnAiMake.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnAiMake.UseVisualStyleBackColor = False
            '
            'lblAiStatus
            '
            Me.lblAiStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.lblAiStatus.Font = New System.Drawing.Font("맑은 고딕", 8.5!)
            Me.lblAiStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(120, Byte), Integer))
            Me.lblAiStatus.Location = New System.Drawing.Point(12, 127)
            Me.lblAiStatus.Name = "lblAiStatus"
            Me.lblAiStatus.Size = New System.Drawing.Size(276, 48)
            Me.lblAiStatus.TabIndex = 3
            Me.lblAiStatus.Text = "왼쪽 위 목록에서 양식을 고르면 지금 문서 자료로 채워 보여 드립니다."
            '
            'lblNameCap
            '
            Me.lblNameCap.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.lblNameCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer), CType(CType(105, Byte), Integer))
            Me.lblNameCap.Location = New System.Drawing.Point(10, 178)
            Me.lblNameCap.Name = "lblNameCap"
            Me.lblNameCap.Size = New System.Drawing.Size(280, 22)
            Me.lblNameCap.TabIndex = 4
            Me.lblNameCap.Text = "양식 이름"
            '
            'txtFormName
            '
            Me.txtFormName.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.txtFormName.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
            Me.txtFormName.Location = New System.Drawing.Point(12, 200)
            Me.txtFormName.Name = "txtFormName"
            Me.txtFormName.Size = New System.Drawing.Size(276, 25)
            Me.txtFormName.TabIndex = 5
            '
            'btnConfirm
            '
            Me.btnConfirm.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
            Me.btnConfirm.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
            Me.btnConfirm.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnConfirm.Enabled = False
            Me.btnConfirm.FlatAppearance.BorderSize = 0
            Me.btnConfirm.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnConfirm.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
            Me.btnConfirm.ForeColor = System.Drawing.Color.White
            Me.btnConfirm.Location = New System.Drawing.Point(12, 234)
            Me.btnConfirm.Name = "btnConfirm"
            Me.btnConfirm.Size = New System.Drawing.Size(276, 34)
            Me.btnConfirm.TabIndex = 6
            Me.btnConfirm.Text = "이 양식 확정"
            Me.btnConfirm.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnConfirm.UseVisualStyleBackColor = False
            '
            'webView
            '
            Me.webView.AllowExternalDrop = False
            Me.webView.CreationProperties = Nothing
            Me.webView.DefaultBackgroundColor = System.Drawing.Color.White
            Me.webView.Dock = System.Windows.Forms.DockStyle.Fill
            Me.webView.Location = New System.Drawing.Point(0, 54)
            Me.webView.Name = "webView"
            Me.webView.Size = New System.Drawing.Size(1384, 807)
            Me.webView.TabIndex = 1
            Me.webView.ZoomFactor = 1.0R
            '
            'OutputPreviewForm
            '
            Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
            Me.ClientSize = New System.Drawing.Size(1384, 861)
            Me.Controls.Add(Me.webView)
            Me.Controls.Add(Me.pnlSide)
            Me.Controls.Add(Me.pnlHeader)
            Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            Me.Name = "OutputPreviewForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.Text = "출력 미리보기"
            Me.pnlHeader.ResumeLayout(False)
            Me.pnlSide.ResumeLayout(False)
            Me.pnlAi.ResumeLayout(False)
            Me.pnlAi.PerformLayout()
            CType(Me.webView, System.ComponentModel.ISupportInitialize).EndInit()
            Me.ResumeLayout(False)

        End Sub
    End Class

End Namespace
