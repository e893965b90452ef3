Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RestorePopupForm
    Inherits System.Windows.Forms.Form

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
        pnlHeader = New System.Windows.Forms.Panel()
        lblTitle = New System.Windows.Forms.Label()
        lblNow = New System.Windows.Forms.Label()
        lstItems = New System.Windows.Forms.ListBox()
        pnlBottom = New System.Windows.Forms.Panel()
        btnPrev = New System.Windows.Forms.Button()
        btnNext = New System.Windows.Forms.Button()
        btnClose = New System.Windows.Forms.Button()
        pnlHeader.SuspendLayout()
        pnlBottom.SuspendLayout()
        SuspendLayout()
        ' 
        ' pnlHeader
        ' 
        pnlHeader.BackColor = System.Drawing.Color.FromArgb(CByte(47), CByte(111), CByte(180))
        pnlHeader.Controls.Add(lblTitle)
        pnlHeader.Controls.Add(lblNow)
        pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        pnlHeader.Height = 46
        pnlHeader.Name = "pnlHeader"
        ' 
        ' lblTitle
        ' 
        lblTitle.AutoSize = False
        lblTitle.Dock = System.Windows.Forms.DockStyle.Left
        lblTitle.Font = New System.Drawing.Font("맑은 고딕", 12F, System.Drawing.FontStyle.Bold)
        lblTitle.ForeColor = System.Drawing.Color.White
        lblTitle.Name = "lblTitle"
        lblTitle.Size = New System.Drawing.Size(130, 46)
        lblTitle.Text = "  자료복원"
        lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        ' 
        ' lblNow
        ' 
        lblNow.AutoSize = False
        lblNow.Dock = System.Windows.Forms.DockStyle.Right
        lblNow.Font = New System.Drawing.Font("맑은 고딕", 9F)
        lblNow.ForeColor = System.Drawing.Color.FromArgb(CByte(220), CByte(236), CByte(250))
        lblNow.Name = "lblNow"
        lblNow.Size = New System.Drawing.Size(230, 46)
        lblNow.Text = ""
        lblNow.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        lblNow.Padding = New System.Windows.Forms.Padding(0, 0, 14, 0)
        ' 
        ' lstItems
        ' 
        lstItems.BorderStyle = System.Windows.Forms.BorderStyle.None
        lstItems.Dock = System.Windows.Forms.DockStyle.Fill
        lstItems.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        lstItems.ItemHeight = 34
        lstItems.Font = New System.Drawing.Font("맑은 고딕", 10F)
        lstItems.IntegralHeight = False
        lstItems.Name = "lstItems"
        lstItems.BackColor = System.Drawing.Color.White
        ' 
        ' pnlBottom
        ' 
        pnlBottom.BackColor = System.Drawing.Color.FromArgb(CByte(244), CByte(247), CByte(250))
        pnlBottom.Controls.Add(btnPrev)
        pnlBottom.Controls.Add(btnNext)
        pnlBottom.Controls.Add(btnClose)
        pnlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        pnlBottom.Height = 52
        pnlBottom.Name = "pnlBottom"
        ' 
        ' btnPrev
        ' 
        btnPrev.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnPrev.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CByte(200), CByte(212), CByte(224))
        btnPrev.BackColor = System.Drawing.Color.White
        btnPrev.Cursor = System.Windows.Forms.Cursors.Hand
        btnPrev.Font = New System.Drawing.Font("맑은 고딕", 9.5F)
        btnPrev.ForeColor = System.Drawing.Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnPrev.Location = New System.Drawing.Point(14, 9)
        btnPrev.Name = "btnPrev"
        btnPrev.Size = New System.Drawing.Size(96, 34)
        btnPrev.Text = "◀ 이전으로"
        btnPrev.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        btnPrev.UseVisualStyleBackColor = False
        ' 
        ' btnNext
        ' 
        btnNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnNext.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CByte(200), CByte(212), CByte(224))
        btnNext.BackColor = System.Drawing.Color.White
        btnNext.Cursor = System.Windows.Forms.Cursors.Hand
        btnNext.Font = New System.Drawing.Font("맑은 고딕", 9.5F)
        btnNext.ForeColor = System.Drawing.Color.FromArgb(CByte(47), CByte(111), CByte(180))
        btnNext.Location = New System.Drawing.Point(118, 9)
        btnNext.Name = "btnNext"
        btnNext.Size = New System.Drawing.Size(96, 34)
        btnNext.Text = "다음으로 ▶"
        btnNext.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        btnNext.UseVisualStyleBackColor = False
        ' 
        ' btnClose
        ' 
        btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        btnClose.FlatAppearance.BorderSize = 0
        btnClose.BackColor = System.Drawing.Color.FromArgb(CByte(91), CByte(107), CByte(128))
        btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.5F)
        btnClose.ForeColor = System.Drawing.Color.White
        btnClose.Location = New System.Drawing.Point(332, 9)
        btnClose.Name = "btnClose"
        btnClose.Size = New System.Drawing.Size(74, 34)
        btnClose.Text = "닫기"
        btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        btnClose.UseVisualStyleBackColor = False
        ' 
        ' RestorePopupForm
        ' 
        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        ClientSize = New System.Drawing.Size(420, 560)
        Controls.Add(lstItems)
        Controls.Add(pnlBottom)
        Controls.Add(pnlHeader)
        Font = New System.Drawing.Font("맑은 고딕", 9F)
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Name = "RestorePopupForm"
        ShowInTaskbar = False
        StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Text = "자료복원"
        pnlHeader.ResumeLayout(False)
        pnlBottom.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblNow As System.Windows.Forms.Label
    Friend WithEvents lstItems As System.Windows.Forms.ListBox
    Friend WithEvents pnlBottom As System.Windows.Forms.Panel
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
