Namespace Forms

    Partial Public Class JeondamPlanCheckForm
        Inherits EduXtraForm

        Private components As System.ComponentModel.IContainer

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then components.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        Friend WithEvents headerPanel As Panel
        Friend WithEvents headerLabel As Label
        Friend WithEvents lblHeadHint As Label
        Friend WithEvents lblSummary As Label
        Friend WithEvents lvItems As ListView
        Friend WithEvents lblWhy As Label
        Friend WithEvents btnClear As Button
        Friend WithEvents btnClose As Button

        Private Sub InitializeComponent()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.headerLabel = New System.Windows.Forms.Label()
            Me.lblHeadHint = New System.Windows.Forms.Label()
            Me.lblSummary = New System.Windows.Forms.Label()
            Me.lvItems = New System.Windows.Forms.ListView()
            Me.lblWhy = New System.Windows.Forms.Label()
            Me.btnClear = New System.Windows.Forms.Button()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.headerPanel.SuspendLayout()
            Me.SuspendLayout()
            '
            'headerPanel
            '
            Me.headerPanel.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(195, Byte), Integer))
            Me.headerPanel.Controls.Add(Me.headerLabel)
            Me.headerPanel.Controls.Add(Me.lblHeadHint)
            Me.headerPanel.Dock = System.Windows.Forms.DockStyle.Top
            Me.headerPanel.Height = 72
            Me.headerPanel.Name = "headerPanel"
            '
            'headerLabel
            '
            Me.headerLabel.AutoSize = True
            Me.headerLabel.Font = New System.Drawing.Font("맑은 고딕", 16.0!, System.Drawing.FontStyle.Bold)
            Me.headerLabel.ForeColor = System.Drawing.Color.White
            Me.headerLabel.Location = New System.Drawing.Point(24, 16)
            Me.headerLabel.Name = "headerLabel"
            Me.headerLabel.Text = "전담 시간표 점검"
            '
            'lblHeadHint
            '
            Me.lblHeadHint.AutoSize = True
            Me.lblHeadHint.BackColor = System.Drawing.Color.Transparent
            Me.lblHeadHint.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
            Me.lblHeadHint.ForeColor = System.Drawing.Color.FromArgb(CType(CType(214, Byte), Integer), CType(CType(232, Byte), Integer), CType(CType(248, Byte), Integer))
            Me.lblHeadHint.Location = New System.Drawing.Point(26, 46)
            Me.lblHeadHint.Name = "lblHeadHint"
            Me.lblHeadHint.Text = "등록한 과목·담당학년과 시간표에 깔린 수업이 다른 자리를 찾습니다 — 자료는 바꾸" &
    "지 않습니다"
            '
            'lblSummary
            '
            Me.lblSummary.AutoSize = False
            Me.lblSummary.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
            Me.lblSummary.ForeColor = System.Drawing.Color.FromArgb(CType(CType(185, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(40, Byte), Integer))
            Me.lblSummary.Location = New System.Drawing.Point(24, 88)
            Me.lblSummary.Name = "lblSummary"
            Me.lblSummary.Size = New System.Drawing.Size(940, 26)
            Me.lblSummary.Text = ""
            '
            'lvItems
            '
            Me.lvItems.View = System.Windows.Forms.View.Details
            Me.lvItems.FullRowSelect = True
            Me.lvItems.GridLines = True
            Me.lvItems.MultiSelect = False
            Me.lvItems.HideSelection = False
            Me.lvItems.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
            Me.lvItems.Location = New System.Drawing.Point(24, 122)
            Me.lvItems.Name = "lvItems"
            Me.lvItems.Size = New System.Drawing.Size(940, 300)
            Me.lvItems.Columns.Add("자리", 150)
            Me.lvItems.Columns.Add("명부에 등록한 것", 250)
            Me.lvItems.Columns.Add("시간표에 깔린 것", 380)
            Me.lvItems.Columns.Add("칸", 60)
            '
            'lblWhy
            '
            Me.lblWhy.AutoSize = False
            Me.lblWhy.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            Me.lblWhy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(105, Byte), Integer), CType(CType(125, Byte), Integer))
            Me.lblWhy.Location = New System.Drawing.Point(24, 432)
            Me.lblWhy.Name = "lblWhy"
            Me.lblWhy.Size = New System.Drawing.Size(940, 72)
            Me.lblWhy.Text = "전담 시간표는 사람이 아니라 「자리(A~T)」에 붙어 있습니다." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "그래서 그 자리를 맡던 선생님이 바뀌면 예전 시간표가 그대로 남아," &
    " 새로 오신 분 것처럼 보입니다." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "위 목록이 그런 자리입니다. 예전 것이 맞다면 [이 자리 시간표 비우" &
    "기]로 지우고 다시 짜 주세요."
            '
            'btnClear
            '
            Me.btnClear.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(57, Byte), Integer), CType(CType(43, Byte), Integer))
            Me.btnClear.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnClear.FlatAppearance.BorderSize = 0
            Me.btnClear.Cursor = System.Windows.Forms.Cursors.Hand
            Me.btnClear.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
            Me.btnClear.ForeColor = System.Drawing.Color.White
            Me.btnClear.Location = New System.Drawing.Point(24, 516)
            Me.btnClear.Name = "btnClear"
            Me.btnClear.Size = New System.Drawing.Size(230, 44)
            Me.btnClear.Text = "이 자리 시간표 비우기"
            Me.btnClear.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnClear.UseVisualStyleBackColor = False
            '
            'btnClose
            '
            Me.btnClose.BackColor = System.Drawing.Color.FromArgb(CType(CType(236, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(245, Byte), Integer))
            Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
            Me.btnClose.FlatAppearance.BorderSize = 0
            Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 11.0!)
            Me.btnClose.Location = New System.Drawing.Point(844, 516)
            Me.btnClose.Name = "btnClose"
            Me.btnClose.Size = New System.Drawing.Size(120, 44)
            Me.btnClose.Text = "닫기"
            Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            Me.btnClose.UseVisualStyleBackColor = False
            '
            'JeondamPlanCheckForm
            '
            Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
            Me.ClientSize = New System.Drawing.Size(988, 580)
            Me.Controls.Add(Me.headerPanel)
            Me.Controls.Add(Me.lblSummary)
            Me.Controls.Add(Me.lvItems)
            Me.Controls.Add(Me.lblWhy)
            Me.Controls.Add(Me.btnClear)
            Me.Controls.Add(Me.btnClose)
            Me.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.Name = "JeondamPlanCheckForm"
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
            Me.Text = "전담 시간표 점검"
            Me.headerPanel.ResumeLayout(False)
            Me.headerPanel.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

    End Class

End Namespace
