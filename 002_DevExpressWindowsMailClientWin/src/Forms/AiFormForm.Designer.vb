Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AiFormForm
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

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSub As System.Windows.Forms.Label
    Friend WithEvents pnlMain As System.Windows.Forms.Panel
    Friend WithEvents lblListCap As System.Windows.Forms.Label
    Friend WithEvents tvStart As System.Windows.Forms.TreeView
    Friend WithEvents lblDescCap As System.Windows.Forms.Label
    Friend WithEvents txtDesc As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents btnMake As System.Windows.Forms.Button
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents lblSlotHint As System.Windows.Forms.Label
    Friend WithEvents pnlFooter As System.Windows.Forms.Panel
    Friend WithEvents btnShare As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    'NOTE: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    'Windows Form 디자이너를 사용하여 수정할 수 있습니다.  
    'code 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblSub = New System.Windows.Forms.Label()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.pnlMain = New System.Windows.Forms.Panel()
        Me.lblListCap = New System.Windows.Forms.Label()
        Me.tvStart = New System.Windows.Forms.TreeView()
        Me.lblDescCap = New System.Windows.Forms.Label()
        Me.txtDesc = New DevExpress.XtraRichEdit.RichEditControl()
        Me.btnMake = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.lblSlotHint = New System.Windows.Forms.Label()
        Me.pnlFooter = New System.Windows.Forms.Panel()
        Me.btnShare = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.pnlHeader.SuspendLayout()
        Me.pnlMain.SuspendLayout()
        Me.pnlFooter.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(29, Byte), Integer), CType(CType(78, Byte), Integer), CType(CType(134, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblSub)
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1220, 54)
        Me.pnlHeader.TabIndex = 0
        '
        'lblSub
        '
        Me.lblSub.BackColor = System.Drawing.Color.Transparent
        Me.lblSub.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSub.ForeColor = System.Drawing.Color.FromArgb(CType(CType(186, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.lblSub.Location = New System.Drawing.Point(200, 0)
        Me.lblSub.Name = "lblSub"
        Me.lblSub.Size = New System.Drawing.Size(1000, 54)
        Me.lblSub.TabIndex = 1
        Me.lblSub.Text = "왼쪽에서 시작할 양식을 고르고, 무엇을 바꿀지만 적으십시오. AI가 고쳐 만들고 우리 학교 자료가 채워집니다."
        Me.lblSub.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(18, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(180, 54)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "AI 양식 만들기"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'pnlMain
        '
        Me.pnlMain.BackColor = System.Drawing.Color.White
        Me.pnlMain.Controls.Add(Me.lblListCap)
        Me.pnlMain.Controls.Add(Me.tvStart)
        Me.pnlMain.Controls.Add(Me.lblDescCap)
        Me.pnlMain.Controls.Add(Me.txtDesc)
        Me.pnlMain.Controls.Add(Me.btnMake)
        Me.pnlMain.Controls.Add(Me.lblStatus)
        Me.pnlMain.Controls.Add(Me.lblSlotHint)
        Me.pnlMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.pnlMain.Location = New System.Drawing.Point(0, 54)
        Me.pnlMain.Name = "pnlMain"
        Me.pnlMain.Padding = New System.Windows.Forms.Padding(24, 18, 24, 8)
        Me.pnlMain.Size = New System.Drawing.Size(1220, 566)
        Me.pnlMain.TabIndex = 1
        '
        'lblListCap
        '
        Me.lblListCap.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblListCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblListCap.Location = New System.Drawing.Point(24, 18)
        Me.lblListCap.Name = "lblListCap"
        Me.lblListCap.Size = New System.Drawing.Size(330, 28)
        Me.lblListCap.TabIndex = 0
        Me.lblListCap.Text = "어떤 양식에서 시작할까요?"
        '
        'tvStart
        '
        Me.tvStart.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.tvStart.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvStart.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.tvStart.FullRowSelect = True
        Me.tvStart.HideSelection = False
        Me.tvStart.Indent = 16
        Me.tvStart.ItemHeight = 30
        Me.tvStart.Location = New System.Drawing.Point(28, 50)
        Me.tvStart.Name = "tvStart"
        Me.tvStart.ShowLines = False
        Me.tvStart.ShowPlusMinus = True
        Me.tvStart.ShowRootLines = False
        Me.tvStart.Size = New System.Drawing.Size(330, 504)
        Me.tvStart.TabIndex = 1
        '
        'lblDescCap
        '
        Me.lblDescCap.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDescCap.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblDescCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.lblDescCap.Location = New System.Drawing.Point(384, 18)
        Me.lblDescCap.Name = "lblDescCap"
        Me.lblDescCap.Size = New System.Drawing.Size(812, 28)
        Me.lblDescCap.TabIndex = 2
        Me.lblDescCap.Text = "왼쪽에서 시작할 양식을 먼저 고르십시오"
        '
        'txtDesc
        '
        Me.txtDesc.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
        Me.txtDesc.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDesc.LayoutUnit = DevExpress.XtraRichEdit.DocumentLayoutUnit.Pixel
        Me.txtDesc.Location = New System.Drawing.Point(388, 50)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtDesc.Options.HorizontalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Hidden
        Me.txtDesc.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtDesc.Options.VerticalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Auto
        Me.txtDesc.Size = New System.Drawing.Size(808, 160)
        Me.txtDesc.TabIndex = 3
        '
        'btnMake
        '
        Me.btnMake.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnMake.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnMake.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnMake.ForeColor = System.Drawing.Color.White
        Me.btnMake.Location = New System.Drawing.Point(388, 300)
        Me.btnMake.Name = "btnMake"
        Me.btnMake.Size = New System.Drawing.Size(190, 40)
        Me.btnMake.TabIndex = 4
        Me.btnMake.Text = "AI로 고쳐 만들기"
        Me.btnMake.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnMake.UseVisualStyleBackColor = False
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(120, Byte), Integer))
        Me.lblStatus.Location = New System.Drawing.Point(594, 300)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(602, 40)
        Me.lblStatus.TabIndex = 5
        Me.lblStatus.Text = "양식을 고르면 곧바로 미리보기가 열립니다."
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblSlotHint
        '
        Me.lblSlotHint.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblSlotHint.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSlotHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(132, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.lblSlotHint.Location = New System.Drawing.Point(388, 354)
        Me.lblSlotHint.Name = "lblSlotHint"
        Me.lblSlotHint.Size = New System.Drawing.Size(808, 200)
        Me.lblSlotHint.TabIndex = 6
        Me.lblSlotHint.Text = "예) ""제목을 더 크게, 표 테두리는 초록색으로"" · ""마지막에 보호자 확인란을 넣어 주세요""" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "그림으로도 짚을 수 있습니다 — 화면을 복사해 입력창 글 속에 Ctrl+V로 붙이고 " &
            """이 그림의 제목처럼""같이 적으십시오(3장까지)." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "쓸 수 있는 자료 자리: 학사일정 · 기본시간표 · 연간시간표 · 학년행사 · 학교행사 · 진도요약" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "그 자리에 우리 학교 자료가 채워집니다. 다른 학교가 이 양식을 받" &
            "으면 그 학교 자료로 채워집니다."
        '
        'pnlFooter
        '
        Me.pnlFooter.BackColor = System.Drawing.Color.FromArgb(CType(CType(238, Byte), Integer), CType(CType(243, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.pnlFooter.Controls.Add(Me.btnClose)
        Me.pnlFooter.Controls.Add(Me.btnShare)
        Me.pnlFooter.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlFooter.Location = New System.Drawing.Point(0, 620)
        Me.pnlFooter.Name = "pnlFooter"
        Me.pnlFooter.Size = New System.Drawing.Size(1220, 60)
        Me.pnlFooter.TabIndex = 2
        '
        'btnShare
        '
        Me.btnShare.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnShare.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnShare.Enabled = False
        Me.btnShare.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShare.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnShare.ForeColor = System.Drawing.Color.White
        Me.btnShare.Location = New System.Drawing.Point(956, 12)
        Me.btnShare.Name = "btnShare"
        Me.btnShare.Size = New System.Drawing.Size(150, 36)
        Me.btnShare.TabIndex = 1
        Me.btnShare.Text = "이 양식 확정"
        Me.btnShare.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShare.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(140, Byte), Integer))
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnClose.ForeColor = System.Drawing.Color.White
        Me.btnClose.Location = New System.Drawing.Point(1116, 12)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 36)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'AiFormForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1220, 680)
        Me.Controls.Add(Me.pnlMain)
        Me.Controls.Add(Me.pnlFooter)
        Me.Controls.Add(Me.pnlHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.Name = "AiFormForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AI 양식 만들기"
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlMain.ResumeLayout(False)
        Me.pnlMain.PerformLayout()
        Me.pnlFooter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
