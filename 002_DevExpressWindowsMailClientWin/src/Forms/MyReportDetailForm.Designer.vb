Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MyReportDetailForm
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

    Friend WithEvents panHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents chipKind As System.Windows.Forms.Label
    Friend WithEvents chipStatus As System.Windows.Forms.Label
    Friend WithEvents lblMeta As System.Windows.Forms.Label
    Friend WithEvents lblBodyCap As System.Windows.Forms.Label
    Friend WithEvents pnlBody As System.Windows.Forms.Panel
    Friend WithEvents txtBody As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents lblThreadCap As System.Windows.Forms.Label
    Friend WithEvents pnlThread As System.Windows.Forms.Panel
    Friend WithEvents txtThread As DevExpress.XtraRichEdit.RichEditControl
    Friend WithEvents txtReply As System.Windows.Forms.TextBox
    Friend WithEvents btnReply As System.Windows.Forms.Button
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents btnViewImg As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    'Windows Form 디자이너에 필요한 메서드입니다.
    '이 메서드의 내용을 코드 편집기로 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.chipKind = New System.Windows.Forms.Label()
        Me.chipStatus = New System.Windows.Forms.Label()
        Me.lblMeta = New System.Windows.Forms.Label()
        Me.lblBodyCap = New System.Windows.Forms.Label()
        Me.pnlBody = New System.Windows.Forms.Panel()
        Me.txtBody = New DevExpress.XtraRichEdit.RichEditControl()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblThreadCap = New System.Windows.Forms.Label()
        Me.pnlThread = New System.Windows.Forms.Panel()
        Me.txtThread = New DevExpress.XtraRichEdit.RichEditControl()
        Me.txtReply = New System.Windows.Forms.TextBox()
        Me.btnReply = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.btnViewImg = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.panHeader.SuspendLayout()
        Me.pnlBody.SuspendLayout()
        Me.pnlThread.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHeader
        '
        Me.panHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.panHeader.Controls.Add(Me.lblTitle)
        Me.panHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHeader.Location = New System.Drawing.Point(0, 0)
        Me.panHeader.Name = "panHeader"
        Me.panHeader.Size = New System.Drawing.Size(860, 52)
        Me.panHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = False
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 11)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(280, 30)
        Me.lblTitle.Text = "📋 보고 내용"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chipKind
        '
        Me.chipKind.AutoSize = False
        Me.chipKind.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.chipKind.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chipKind.ForeColor = System.Drawing.Color.White
        Me.chipKind.Location = New System.Drawing.Point(24, 66)
        Me.chipKind.Name = "chipKind"
        Me.chipKind.Size = New System.Drawing.Size(46, 24)
        Me.chipKind.Text = "문의"
        Me.chipKind.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chipStatus
        '
        Me.chipStatus.AutoSize = False
        Me.chipStatus.BackColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.chipStatus.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.chipStatus.ForeColor = System.Drawing.Color.White
        Me.chipStatus.Location = New System.Drawing.Point(78, 66)
        Me.chipStatus.Name = "chipStatus"
        Me.chipStatus.Size = New System.Drawing.Size(58, 24)
        Me.chipStatus.Text = "접수"
        Me.chipStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMeta
        '
        Me.lblMeta.AutoSize = True
        Me.lblMeta.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblMeta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(120, Byte), Integer), CType(CType(130, Byte), Integer), CType(CType(145, Byte), Integer))
        Me.lblMeta.Location = New System.Drawing.Point(146, 70)
        Me.lblMeta.Name = "lblMeta"
        Me.lblMeta.Text = "3-2 10:00 보냄"
        '
        'lblBodyCap
        '
        Me.lblBodyCap.AutoSize = True
        Me.lblBodyCap.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblBodyCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.lblBodyCap.Location = New System.Drawing.Point(24, 98)
        Me.lblBodyCap.Name = "lblBodyCap"
        Me.lblBodyCap.Text = "✏️ 내용 — 고쳐서 저장할 수 있어요"
        '
        'pnlBody
        '
        Me.pnlBody.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlBody.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlBody.Controls.Add(Me.txtBody)
        Me.pnlBody.Location = New System.Drawing.Point(24, 120)
        Me.pnlBody.Name = "pnlBody"
        Me.pnlBody.Size = New System.Drawing.Size(812, 300)
        Me.pnlBody.TabIndex = 1
        '
        'txtBody
        '
        Me.txtBody.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
        Me.txtBody.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtBody.LayoutUnit = DevExpress.XtraRichEdit.DocumentLayoutUnit.Pixel
        Me.txtBody.Location = New System.Drawing.Point(0, 0)
        Me.txtBody.Name = "txtBody"
        Me.txtBody.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtBody.Options.HorizontalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Hidden
        Me.txtBody.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtBody.Options.VerticalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Auto
        Me.txtBody.Size = New System.Drawing.Size(812, 300)
        Me.txtBody.TabIndex = 0
        '
        'btnSave
        '
        Me.btnSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(736, 428)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(100, 32)
        Me.btnSave.TabIndex = 2
        Me.btnSave.Text = "수정 저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'lblThreadCap
        '
        Me.lblThreadCap.AutoSize = True
        Me.lblThreadCap.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblThreadCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(100, Byte), Integer), CType(CType(115, Byte), Integer))
        Me.lblThreadCap.Location = New System.Drawing.Point(24, 470)
        Me.lblThreadCap.Name = "lblThreadCap"
        Me.lblThreadCap.Text = "💬 답변·덧글"
        '
        'pnlThread
        '
        Me.pnlThread.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlThread.BackColor = System.Drawing.Color.FromArgb(CType(CType(247, Byte), Integer), CType(CType(249, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.pnlThread.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.pnlThread.Controls.Add(Me.txtThread)
        Me.pnlThread.Location = New System.Drawing.Point(24, 494)
        Me.pnlThread.Name = "pnlThread"
        Me.pnlThread.Size = New System.Drawing.Size(812, 160)
        Me.pnlThread.TabIndex = 3
        '
        'txtThread
        '
        Me.txtThread.ActiveViewType = DevExpress.XtraRichEdit.RichEditViewType.Simple
        Me.txtThread.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtThread.LayoutUnit = DevExpress.XtraRichEdit.DocumentLayoutUnit.Pixel
        Me.txtThread.Name = "txtThread"
        Me.txtThread.Options.HorizontalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtThread.Options.HorizontalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Hidden
        Me.txtThread.Options.VerticalRuler.Visibility = DevExpress.XtraRichEdit.RichEditRulerVisibility.Hidden
        Me.txtThread.Options.VerticalScrollbar.Visibility = DevExpress.XtraRichEdit.RichEditScrollbarVisibility.Auto
        Me.txtThread.ReadOnly = True
        Me.txtThread.Size = New System.Drawing.Size(812, 160)
        Me.txtThread.TabIndex = 0
        '
        'txtReply
        '
        Me.txtReply.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtReply.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtReply.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.txtReply.Location = New System.Drawing.Point(24, 664)
        Me.txtReply.Name = "txtReply"
        Me.txtReply.Size = New System.Drawing.Size(696, 30)
        Me.txtReply.TabIndex = 4
        '
        'btnReply
        '
        Me.btnReply.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReply.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnReply.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReply.FlatAppearance.BorderSize = 0
        Me.btnReply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReply.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnReply.ForeColor = System.Drawing.Color.White
        Me.btnReply.Location = New System.Drawing.Point(730, 663)
        Me.btnReply.Name = "btnReply"
        Me.btnReply.Size = New System.Drawing.Size(106, 32)
        Me.btnReply.TabIndex = 5
        Me.btnReply.Text = "답장 보내기"
        Me.btnReply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnReply.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
        Me.btnDelete.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnDelete.FlatAppearance.BorderSize = 0
        Me.btnDelete.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnDelete.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnDelete.ForeColor = System.Drawing.Color.White
        Me.btnDelete.Location = New System.Drawing.Point(24, 708)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(94, 36)
        Me.btnDelete.TabIndex = 7
        Me.btnDelete.Text = "삭제"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.White
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 1
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnClose.Location = New System.Drawing.Point(742, 708)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(94, 36)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'MyReportDetailForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(860, 760)
        Me.Controls.Add(Me.chipKind)
        Me.Controls.Add(Me.chipStatus)
        Me.Controls.Add(Me.lblMeta)
        Me.Controls.Add(Me.lblBodyCap)
        Me.Controls.Add(Me.pnlBody)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.lblThreadCap)
        Me.Controls.Add(Me.pnlThread)
        Me.Controls.Add(Me.txtReply)
        Me.btnViewImg.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnViewImg.BackColor = System.Drawing.Color.FromArgb(CType(CType(232, Byte), Integer), CType(CType(236, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.btnViewImg.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnViewImg.FlatAppearance.BorderSize = 0
        Me.btnViewImg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnViewImg.ForeColor = System.Drawing.Color.FromArgb(CType(CType(70, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(95, Byte), Integer))
        Me.btnViewImg.Location = New System.Drawing.Point(126, 708)
        Me.btnViewImg.Name = "btnViewImg"
        Me.btnViewImg.Size = New System.Drawing.Size(160, 36)
        Me.btnViewImg.TabIndex = 20
        Me.btnViewImg.Text = "🖥 보낸 그림 보기"
        Me.btnViewImg.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnViewImg.UseVisualStyleBackColor = False
        Me.btnViewImg.Visible = False
        Me.Controls.Add(Me.btnViewImg)
        Me.Controls.Add(Me.btnReply)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.panHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "MyReportDetailForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "보고 내용"
        Me.panHeader.ResumeLayout(False)
        Me.panHeader.PerformLayout()
        Me.pnlBody.ResumeLayout(False)
        Me.pnlThread.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
