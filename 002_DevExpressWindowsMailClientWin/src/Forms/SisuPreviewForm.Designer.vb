Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SisuPreviewForm
    Inherits EduStdForm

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
    '수정하려면 Windows Form 디자이너를 사용하세요.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.btnToggle = New System.Windows.Forms.Button()
        Me.btnX = New System.Windows.Forms.Button()
        Me.pnlSideBtns = New System.Windows.Forms.Panel()
        Me.lblSideSummary = New System.Windows.Forms.Label()
        Me.pnlContent = New System.Windows.Forms.Panel()
        Me.pnlOverlayHours = New System.Windows.Forms.Panel()
        Me.lblOverlayJeondamCap = New System.Windows.Forms.Label()
        Me.lblOverlayJeondam = New System.Windows.Forms.Label()
        Me.lblOverlayBigyoCap = New System.Windows.Forms.Label()
        Me.lblOverlayBigyo = New System.Windows.Forms.Label()
        Me.lblOverlayChangCap = New System.Windows.Forms.Label()
        Me.lblOverlayChang = New System.Windows.Forms.Label()
        Me.fpSisu = New FarPoint.Win.Spread.FpSpread()
        Me.fpSisu_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pnlHeader.SuspendLayout()
        Me.pnlContent.SuspendLayout()
        CType(Me.fpSisu, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpSisu_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(36, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(66, Byte), Integer))
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Location = New System.Drawing.Point(0, 0)
        Me.pnlHeader.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlHeader.Name = "pnlHeader"
        Me.pnlHeader.Size = New System.Drawing.Size(1286, 37)
        Me.pnlHeader.TabIndex = 1
        '
        'lblTitle
        '
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTitle.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(1116, 37)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "  시수 미리보기"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnToggle
        '
        Me.btnToggle.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.btnToggle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnToggle.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnToggle.FlatAppearance.BorderSize = 1
        Me.btnToggle.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnToggle.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnToggle.ForeColor = System.Drawing.Color.White
        Me.btnToggle.Location = New System.Drawing.Point(10, 8)
        Me.btnToggle.Margin = New System.Windows.Forms.Padding(4)
        Me.btnToggle.Name = "btnToggle"
        Me.btnToggle.Size = New System.Drawing.Size(118, 30)
        Me.btnToggle.TabIndex = 1
        Me.btnToggle.Text = "▲ 접기"
        Me.btnToggle.UseVisualStyleBackColor = False
        '
        'btnX
        '
        Me.btnX.BackColor = System.Drawing.Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(84, Byte), Integer), CType(CType(129, Byte), Integer))
        Me.btnX.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnX.FlatAppearance.BorderColor = System.Drawing.Color.White
        Me.btnX.FlatAppearance.BorderSize = 1
        Me.btnX.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnX.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnX.ForeColor = System.Drawing.Color.White
        Me.btnX.Location = New System.Drawing.Point(134, 8)
        Me.btnX.Name = "btnX"
        Me.btnX.Size = New System.Drawing.Size(46, 30)
        Me.btnX.TabIndex = 2
        Me.btnX.Text = "✕"
        Me.btnX.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnX.UseVisualStyleBackColor = False
        '
        'pnlSideBtns
        '
        Me.pnlSideBtns.BackColor = System.Drawing.Color.FromArgb(CType(CType(18, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(102, Byte), Integer))
        Me.pnlSideBtns.Controls.Add(Me.btnToggle)
        Me.pnlSideBtns.Controls.Add(Me.btnX)
        Me.pnlSideBtns.Controls.Add(Me.lblSideSummary)
        Me.pnlSideBtns.Controls.Add(Me.lblOverlayJeondamCap)
        Me.pnlSideBtns.Controls.Add(Me.lblOverlayJeondam)
        Me.pnlSideBtns.Controls.Add(Me.lblOverlayBigyoCap)
        Me.pnlSideBtns.Controls.Add(Me.lblOverlayBigyo)
        Me.pnlSideBtns.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlSideBtns.Name = "pnlSideBtns"
        Me.pnlSideBtns.Size = New System.Drawing.Size(190, 279)
        Me.pnlSideBtns.TabIndex = 2
        '
        'lblSideSummary
        '
        Me.lblSideSummary.AutoSize = True
        Me.lblSideSummary.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblSideSummary.ForeColor = System.Drawing.Color.FromArgb(CType(CType(203, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(248, Byte), Integer))
        Me.lblSideSummary.Location = New System.Drawing.Point(12, 46)
        Me.lblSideSummary.MaximumSize = New System.Drawing.Size(168, 0)
        Me.lblSideSummary.Name = "lblSideSummary"
        Me.lblSideSummary.Text = ""
        Me.lblSideSummary.Visible = False
        '
        'pnlContent
        '
        Me.pnlContent.BackColor = System.Drawing.Color.White
        Me.pnlContent.Controls.Add(Me.pnlOverlayHours)
        Me.pnlContent.Controls.Add(Me.fpSisu)
        Me.pnlContent.Dock = System.Windows.Forms.DockStyle.Fill
        '
        'pnlOverlayHours
        '
        Me.pnlOverlayHours.BackColor = System.Drawing.Color.White
        Me.pnlOverlayHours.Controls.Add(Me.lblOverlayChangCap)
        Me.pnlOverlayHours.Controls.Add(Me.lblOverlayChang)
        Me.pnlOverlayHours.Visible = False
        Me.pnlOverlayHours.Dock = System.Windows.Forms.DockStyle.Right
        Me.pnlOverlayHours.Name = "pnlOverlayHours"
        Me.pnlOverlayHours.Padding = New System.Windows.Forms.Padding(18, 14, 12, 12)
        Me.pnlOverlayHours.Size = New System.Drawing.Size(240, 279)
        Me.pnlOverlayHours.TabIndex = 1
        '
        'lblOverlayJeondamCap
        '
        Me.lblOverlayJeondamCap.AutoSize = True
        Me.lblOverlayJeondamCap.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblOverlayJeondamCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblOverlayJeondamCap.Location = New System.Drawing.Point(12, 56)
        Me.lblOverlayJeondamCap.Name = "lblOverlayJeondamCap"
        Me.lblOverlayJeondamCap.Text = "● 전담 수업"
        Me.lblOverlayJeondamCap.TabIndex = 3
        '
        'lblOverlayJeondam
        '
        Me.lblOverlayJeondam.AutoSize = True
        Me.lblOverlayJeondam.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblOverlayJeondam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.lblOverlayJeondam.Location = New System.Drawing.Point(14, 78)
        Me.lblOverlayJeondam.MaximumSize = New System.Drawing.Size(206, 0)
        Me.lblOverlayJeondam.Name = "lblOverlayJeondam"
        Me.lblOverlayJeondam.Text = "0시간"
        Me.lblOverlayJeondam.TabIndex = 4
        '
        'lblOverlayBigyoCap
        '
        Me.lblOverlayBigyoCap.AutoSize = True
        Me.lblOverlayBigyoCap.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblOverlayBigyoCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(159, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(180, Byte), Integer))
        Me.lblOverlayBigyoCap.Location = New System.Drawing.Point(12, 128)
        Me.lblOverlayBigyoCap.Name = "lblOverlayBigyoCap"
        Me.lblOverlayBigyoCap.Text = "● 비교과 수업"
        Me.lblOverlayBigyoCap.TabIndex = 5
        '
        'lblOverlayBigyo
        '
        Me.lblOverlayBigyo.AutoSize = True
        Me.lblOverlayBigyo.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblOverlayBigyo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.lblOverlayBigyo.Location = New System.Drawing.Point(14, 150)
        Me.lblOverlayBigyo.MaximumSize = New System.Drawing.Size(206, 0)
        Me.lblOverlayBigyo.Name = "lblOverlayBigyo"
        Me.lblOverlayBigyo.Text = "0시간"
        Me.lblOverlayBigyo.TabIndex = 6
        '
        'lblOverlayChangCap
        '
        Me.lblOverlayChangCap.Visible = False
        Me.lblOverlayChangCap.AutoSize = True
        Me.lblOverlayChangCap.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblOverlayChangCap.ForeColor = System.Drawing.Color.FromArgb(CType(CType(33, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(73, Byte), Integer))
        Me.lblOverlayChangCap.Location = New System.Drawing.Point(18, 200)
        Me.lblOverlayChangCap.Name = "lblOverlayChangCap"
        Me.lblOverlayChangCap.Text = "● 창체 영역 (연간)"
        Me.lblOverlayChangCap.TabIndex = 7
        '
        'lblOverlayChang
        '
        Me.lblOverlayChang.Visible = False
        Me.lblOverlayChang.AutoSize = True
        Me.lblOverlayChang.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblOverlayChang.ForeColor = System.Drawing.Color.FromArgb(CType(CType(23, Byte), Integer), CType(CType(88, Byte), Integer), CType(CType(60, Byte), Integer))
        Me.lblOverlayChang.Location = New System.Drawing.Point(20, 222)
        Me.lblOverlayChang.MaximumSize = New System.Drawing.Size(206, 0)
        Me.lblOverlayChang.Name = "lblOverlayChang"
        Me.lblOverlayChang.Text = ""
        Me.lblOverlayChang.TabIndex = 8
        '
        'pnlContent
        '
        Me.pnlContent.Location = New System.Drawing.Point(0, 41)
        Me.pnlContent.Margin = New System.Windows.Forms.Padding(4)
        Me.pnlContent.Name = "pnlContent"
        Me.pnlContent.Padding = New System.Windows.Forms.Padding(1)
        Me.pnlContent.Size = New System.Drawing.Size(1286, 279)
        Me.pnlContent.TabIndex = 0
        '
        'fpSisu
        '
        Me.fpSisu.AccessibleDescription = ""
        Me.fpSisu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpSisu.Location = New System.Drawing.Point(1, 1)
        Me.fpSisu.Margin = New System.Windows.Forms.Padding(4)
        Me.fpSisu.MessageBoxCaption = "Spread"
        Me.fpSisu.Name = "fpSisu"
        Me.fpSisu.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpSisu_Sheet1})
        Me.fpSisu.Size = New System.Drawing.Size(1284, 277)
        Me.fpSisu.TabIndex = 0
        '
        'fpSisu_Sheet1
        '
        Me.fpSisu_Sheet1.Reset()
        Me.fpSisu_Sheet1.SheetName = "시수보기"
        Me.fpSisu_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.R1C1
        Me.fpSisu_Sheet1.ColumnFooter.DefaultStyle.Locked = False
        Me.fpSisu_Sheet1.ColumnFooterSheetCornerStyle.Locked = False
        Me.fpSisu_Sheet1.ColumnHeader.DefaultStyle.Locked = False
        Me.fpSisu_Sheet1.DefaultStyle.Locked = False
        Me.fpSisu_Sheet1.DefaultStyle.Parent = ""
        Me.fpSisu_Sheet1.FilterBar.DefaultStyle.Locked = False
        Me.fpSisu_Sheet1.FilterBar.DefaultStyle.Parent = ""
        Me.fpSisu_Sheet1.FilterBarHeaderStyle.Locked = False
        Me.fpSisu_Sheet1.FilterBarHeaderStyle.Parent = ""
        Me.fpSisu_Sheet1.RowHeader.DefaultStyle.Locked = False
        Me.fpSisu_Sheet1.SheetCornerStyle.Locked = False
        Me.fpSisu_Sheet1.SheetCornerStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
        Me.fpSisu_Sheet1.ReferenceStyle = FarPoint.Win.Spread.Model.ReferenceStyle.A1
        '
        'SisuPreviewForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(10.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1286, 320)
        Me.Controls.Add(Me.pnlContent)
        Me.Controls.Add(Me.pnlHeader)
        Me.Controls.Add(Me.pnlSideBtns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(200, Byte), Integer), CType(CType(214, Byte), Integer), CType(CType(228, Byte), Integer))
        Me.Padding = New System.Windows.Forms.Padding(1)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MinimumSize = New System.Drawing.Size(571, 44)
        Me.Name = "SisuPreviewForm"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.TopMost = True
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlContent.ResumeLayout(False)
        CType(Me.fpSisu, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpSisu_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents btnToggle As Button
    Friend WithEvents btnX As Button
    Friend WithEvents lblTitle As Label
    Friend WithEvents pnlSideBtns As Panel
    Friend WithEvents lblSideSummary As Label
    Friend WithEvents pnlContent As Panel
    Friend WithEvents pnlOverlayHours As Panel
    Friend WithEvents lblOverlayJeondamCap As Label
    Friend WithEvents lblOverlayJeondam As Label
    Friend WithEvents lblOverlayBigyoCap As Label
    Friend WithEvents lblOverlayBigyo As Label
    Friend WithEvents lblOverlayChangCap As Label
    Friend WithEvents lblOverlayChang As Label
    Friend WithEvents fpSisu As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpSisu_Sheet1 As FarPoint.Win.Spread.SheetView

End Class
End Namespace
