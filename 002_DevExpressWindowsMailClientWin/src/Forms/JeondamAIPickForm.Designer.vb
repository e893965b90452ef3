Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class JeondamAIPickForm
    Inherits DevExpress.XtraEditors.XtraForm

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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.headerPanel = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.lblSubtitle = New System.Windows.Forms.Label()
        Me.fpPick = New FarPoint.Win.Spread.FpSpread()
        Me.fpPick_Sheet1 = New FarPoint.Win.Spread.SheetView()
        Me.pnlTalk = New System.Windows.Forms.Panel()
        Me.lblTalk = New System.Windows.Forms.Label()
        Me.txtTalk = New System.Windows.Forms.TextBox()
        Me.bottomPanel = New System.Windows.Forms.Panel()
        Me.chkAll = New System.Windows.Forms.CheckBox()
        Me.prgRun = New System.Windows.Forms.ProgressBar()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.lblHint = New System.Windows.Forms.Label()
        Me.btnAssign = New System.Windows.Forms.Button()
        Me.btnRetry = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.btnEditCond = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        CType(Me.fpPick, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.fpPick_Sheet1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.headerPanel.SuspendLayout()
        Me.pnlTalk.SuspendLayout()
        Me.bottomPanel.SuspendLayout()
        Me.SuspendLayout()

        Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.headerPanel.Controls.Add(Me.lblTitle)
        Me.headerPanel.Controls.Add(Me.lblSubtitle)
        Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.headerPanel.Name = "headerPanel"
        Me.headerPanel.Size = New System.Drawing.Size(1120, 76)

        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(22, 12)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "자동 배정 — 고르고 배정"

        Me.lblSubtitle.AutoSize = True
        Me.lblSubtitle.BackColor = System.Drawing.Color.Transparent
        Me.lblSubtitle.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblSubtitle.ForeColor = System.Drawing.Color.FromArgb(205, 224, 244)
        Me.lblSubtitle.Location = New System.Drawing.Point(24, 46)
        Me.lblSubtitle.Name = "lblSubtitle"
        Me.lblSubtitle.Text = "☑ 한 교사만 다시 배정합니다 — ☑를 푼 교사의 배정은 그대로 둡니다."

        Me.fpPick.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fpPick.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpPick.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Me.fpPick.Name = "fpPick"
        Me.fpPick.Sheets.AddRange(New FarPoint.Win.Spread.SheetView() {Me.fpPick_Sheet1})
        Me.fpPick.TabStripPolicy = FarPoint.Win.Spread.TabStripPolicy.Always

        Me.fpPick_Sheet1.Reset()
        Me.fpPick_Sheet1.SheetName = "선택"

        Me.pnlTalk.BackColor = System.Drawing.Color.FromArgb(244, 247, 250)
        Me.pnlTalk.Controls.Add(Me.lblTalk)
        Me.pnlTalk.Controls.Add(Me.txtTalk)
        Me.pnlTalk.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlTalk.Name = "pnlTalk"
        Me.pnlTalk.Size = New System.Drawing.Size(1120, 46)

        Me.lblTalk.AutoSize = True
        Me.lblTalk.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.lblTalk.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.lblTalk.Location = New System.Drawing.Point(22, 13)
        Me.lblTalk.Name = "lblTalk"
        Me.lblTalk.Text = "말로 조건 (선택)"

        Me.txtTalk.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTalk.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.txtTalk.Location = New System.Drawing.Point(152, 10)
        Me.txtTalk.Name = "txtTalk"
        Me.txtTalk.Size = New System.Drawing.Size(944, 27)

        Me.prgRun.Dock = System.Windows.Forms.DockStyle.Top
        Me.prgRun.Height = 6
        Me.prgRun.Style = System.Windows.Forms.ProgressBarStyle.Marquee
        Me.prgRun.MarqueeAnimationSpeed = 25
        Me.prgRun.Name = "prgRun"
        Me.prgRun.Visible = False

        Me.bottomPanel.BackColor = System.Drawing.Color.FromArgb(236, 240, 244)
        Me.bottomPanel.Controls.Add(Me.prgRun)
        Me.bottomPanel.Controls.Add(Me.chkAll)
        Me.bottomPanel.Controls.Add(Me.btnReset)
        Me.bottomPanel.Controls.Add(Me.lblHint)
        Me.bottomPanel.Controls.Add(Me.btnAssign)
        Me.bottomPanel.Controls.Add(Me.btnRetry)
        Me.bottomPanel.Controls.Add(Me.btnApply)
        Me.bottomPanel.Controls.Add(Me.btnEditCond)
        Me.bottomPanel.Controls.Add(Me.btnClose)
        Me.bottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.bottomPanel.Name = "bottomPanel"
        Me.bottomPanel.Size = New System.Drawing.Size(1120, 62)

        Me.chkAll.AutoSize = True
        Me.chkAll.Checked = True
        Me.chkAll.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkAll.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.chkAll.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.chkAll.Location = New System.Drawing.Point(22, 18)
        Me.chkAll.Name = "chkAll"
        Me.chkAll.Text = "전체 선택/해제"
        Me.chkAll.UseVisualStyleBackColor = True

        Me.btnReset.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnReset.BackColor = System.Drawing.Color.FromArgb(46, 139, 87)
        Me.btnReset.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnReset.FlatAppearance.BorderSize = 0
        Me.btnReset.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReset.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnReset.ForeColor = System.Drawing.Color.White
        Me.btnReset.Location = New System.Drawing.Point(700, 11)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(132, 40)
        Me.btnReset.Text = "처음부터 배정"
        Me.btnReset.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnReset.UseVisualStyleBackColor = False

        Me.lblHint.AutoSize = True
        Me.lblHint.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.lblHint.ForeColor = System.Drawing.Color.FromArgb(110, 120, 132)
        Me.lblHint.Location = New System.Drawing.Point(170, 22)
        Me.lblHint.Name = "lblHint"
        Me.lblHint.Text = "과목·학년은 미리 골라 둘 수 있습니다. 고른 것만 지키고, 비운 것은 AI가 알아서 합니다(학년을 하나도 안 켜면 전 학년)."

        Me.btnAssign.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAssign.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnAssign.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAssign.FlatAppearance.BorderSize = 0
        Me.btnAssign.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAssign.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnAssign.ForeColor = System.Drawing.Color.White
        Me.btnAssign.Location = New System.Drawing.Point(846, 11)
        Me.btnAssign.Name = "btnAssign"
        Me.btnAssign.Size = New System.Drawing.Size(150, 40)
        Me.btnAssign.Text = "배정"
        Me.btnAssign.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAssign.UseVisualStyleBackColor = False

        Me.btnRetry.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRetry.BackColor = System.Drawing.Color.White
        Me.btnRetry.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRetry.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnRetry.FlatAppearance.BorderSize = 1
        Me.btnRetry.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRetry.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnRetry.ForeColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnRetry.Location = New System.Drawing.Point(700, 11)
        Me.btnRetry.Name = "btnRetry"
        Me.btnRetry.Size = New System.Drawing.Size(134, 40)
        Me.btnRetry.Text = "다시 배정"
        Me.btnRetry.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnRetry.UseVisualStyleBackColor = False
        Me.btnRetry.Visible = False

        Me.btnApply.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnApply.BackColor = System.Drawing.Color.FromArgb(29, 78, 134)
        Me.btnApply.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnApply.FlatAppearance.BorderSize = 0
        Me.btnApply.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnApply.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnApply.ForeColor = System.Drawing.Color.White
        Me.btnApply.Location = New System.Drawing.Point(846, 11)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(150, 40)
        Me.btnApply.Text = "적용"
        Me.btnApply.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnApply.UseVisualStyleBackColor = False
        Me.btnApply.Visible = False

        Me.btnEditCond.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnEditCond.BackColor = System.Drawing.Color.White
        Me.btnEditCond.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnEditCond.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(206, 214, 224)
        Me.btnEditCond.FlatAppearance.BorderSize = 1
        Me.btnEditCond.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnEditCond.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.btnEditCond.ForeColor = System.Drawing.Color.FromArgb(60, 70, 84)
        Me.btnEditCond.Location = New System.Drawing.Point(560, 11)
        Me.btnEditCond.Name = "btnEditCond"
        Me.btnEditCond.Size = New System.Drawing.Size(118, 40)
        Me.btnEditCond.Text = "조건 고치기"
        Me.btnEditCond.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnEditCond.UseVisualStyleBackColor = False
        Me.btnEditCond.Visible = False

        Me.btnClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClose.BackColor = System.Drawing.Color.White
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(206, 214, 224)
        Me.btnClose.FlatAppearance.BorderSize = 1
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(60, 70, 84)
        Me.btnClose.Location = New System.Drawing.Point(1008, 11)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(90, 40)
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False

        Me.CancelButton = Me.btnClose
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(1120, 612)
        Me.Controls.Add(Me.fpPick)
        Me.Controls.Add(Me.headerPanel)
        Me.Controls.Add(Me.pnlTalk)
        Me.Controls.Add(Me.bottomPanel)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "JeondamAIPickForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "자동 배정"
        CType(Me.fpPick, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.fpPick_Sheet1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.headerPanel.ResumeLayout(False)
        Me.headerPanel.PerformLayout()
        Me.pnlTalk.ResumeLayout(False)
        Me.pnlTalk.PerformLayout()
        Me.bottomPanel.ResumeLayout(False)
        Me.bottomPanel.PerformLayout()
        Me.ResumeLayout(False)
    End Sub

    Friend WithEvents headerPanel As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblSubtitle As System.Windows.Forms.Label
    Friend WithEvents fpPick As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpPick_Sheet1 As FarPoint.Win.Spread.SheetView
    Friend WithEvents pnlTalk As System.Windows.Forms.Panel
    Friend WithEvents lblTalk As System.Windows.Forms.Label
    Friend WithEvents txtTalk As System.Windows.Forms.TextBox
    Friend WithEvents bottomPanel As System.Windows.Forms.Panel
    Friend WithEvents chkAll As System.Windows.Forms.CheckBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents prgRun As System.Windows.Forms.ProgressBar
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents btnAssign As System.Windows.Forms.Button
    Friend WithEvents btnRetry As System.Windows.Forms.Button
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnEditCond As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
