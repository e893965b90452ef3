Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BasicFitPreviewForm
    Inherits DevExpress.XtraEditors.XtraForm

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

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSummary = New System.Windows.Forms.Label()
        Me.fpPrev = New FarPoint.Win.Spread.FpSpread()
        Me.fpPrev_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.bottomPanel = New System.Windows.Forms.Panel()
        Me.btnRetry = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        CType(Me.fpPrev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpPrev_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.headerPanel.SuspendLayout()
        Me.bottomPanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'headerPanel
        '
        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Controls.Add(Me.lblSummary)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(980, 64)
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(16, 8)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "자동 짜기 미리보기 — 이 시간표대로면 연간 시수"
        '
        'lblSummary
        '
        Me.lblSummary.AutoSize = True
        Me.lblSummary.BackColor = System.Drawing.Color.Transparent
        Me.lblSummary.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblSummary.ForeColor = System.Drawing.Color.FromArgb(CType(CType(222, Byte), Integer), CType(CType(238, Byte), Integer), CType(CType(250, Byte), Integer))
        Me.lblSummary.Location = New System.Drawing.Point(18, 38)
        Me.lblSummary.Name = "lblSummary"
        Me.lblSummary.Text = ""
        '
        'fpPrev
        '
        Me.fpPrev.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpPrev.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpPrev.Name = "fpPrev"
        Me.fpPrev.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpPrev_Sheet1})
        Me.fpPrev.TabStop = False
        Me.fpPrev.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always
        '
        'fpPrev_Sheet1
        '
        Me.fpPrev_Sheet1.Reset()
        Me.fpPrev_Sheet1.SheetName = "미리보기"
        '
        'bottomPanel
        '
        Me.bottomPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer), CType(CType(252, Byte), Integer))
        Me.bottomPanel.Controls.Add(Me.btnRetry)
        Me.bottomPanel.Controls.Add(Me.btnApply)
        Me.bottomPanel.Controls.Add(Me.btnCancel)
        Me.bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomPanel.Name = "bottomPanel"
        Me.bottomPanel.Size = New System.Drawing.Size(980, 54)
        '
        'btnRetry
        '
        Me.btnRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRetry.BackColor = System.Drawing.Color.FromArgb(CType(CType(228, Byte), Integer), CType(CType(183, Byte), Integer), CType(CType(105, Byte), Integer))
        Me.btnRetry.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRetry.DialogResult = System.Windows.Forms.DialogResult.Retry
        Me.btnRetry.FlatAppearance.BorderSize = 0
        Me.btnRetry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRetry.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnRetry.ForeColor = System.Drawing.Color.White
        Me.btnRetry.Location = New System.Drawing.Point(488, 10)
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Size = New System.Drawing.Size(140, 34)
        Me.btnRetry.Text = "🎲 다른 안 보기"
        Me.btnRetry.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRetry.UseVisualStyleBackColor = False
        Me.btnRetry.Visible = False
        '
        'btnApply
        '
        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackColor = System.Drawing.Color.FromArgb(CType(CType(47, Byte), Integer), CType(CType(111, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.btnApply.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnApply.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnApply.ForeColor = System.Drawing.Color.White
        Me.btnApply.Location = New System.Drawing.Point(640, 10)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(220, 34)
        Me.btnApply.Text = "저장 → 연간·AI 맞춤"
        Me.btnApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnApply.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer))
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.FlatAppearance.BorderSize = 0
        Me.btnCancel.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.btnCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(84, Byte), Integer))
        Me.btnCancel.Location = New System.Drawing.Point(872, 10)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 34)
        Me.btnCancel.Text = "취소"
        Me.btnCancel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'BasicFitPreviewForm
        '
        Me.AcceptButton = Me.btnApply
        Me.CancelButton = Me.btnCancel
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(980, 380)
        Me.Controls.Add(Me.fpPrev)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.bottomPanel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "BasicFitPreviewForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "자동 짜기 미리보기"
        CType(Me.fpPrev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpPrev_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.bottomPanel.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents headerPanel As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSummary As Label
    Friend WithEvents fpPrev As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpPrev_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents bottomPanel As Panel
    Friend WithEvents btnRetry As Button
    Friend WithEvents btnApply As Button
    Friend WithEvents btnCancel As Button
End Class
End Namespace
