Namespace Forms
    Partial Class GradePromiseForm
        Inherits EduXtraForm

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(disposing As Boolean)
            Try
                If disposing AndAlso components IsNot Nothing Then components.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub

        Private components As System.ComponentModel.IContainer

        Private Sub InitializeComponent()
            Me.headerPanel = New System.Windows.Forms.Panel()
            Me.headerLabel = New System.Windows.Forms.Label()
            Me.lblSec1 = New System.Windows.Forms.Label()
            Me.lblSec2 = New System.Windows.Forms.Label()
            Me.lblSec3 = New System.Windows.Forms.Label()
            Me.pnlDiv1 = New System.Windows.Forms.Panel()
            Me.pnlDiv2 = New System.Windows.Forms.Panel()
            Me.lblSisuHint = New System.Windows.Forms.Label()
            Me.lblFrameHint = New System.Windows.Forms.Label()
            Me.lblWho = New System.Windows.Forms.Label()
            Me.btnOthers = New System.Windows.Forms.Button()
            Me.btnFitChangche = New System.Windows.Forms.Button()
            Me.btnSave = New System.Windows.Forms.Button()
            Me.btnClose = New System.Windows.Forms.Button()
            Me.headerPanel.SuspendLayout()
            Me.SuspendLayout()

            Dim y줄높이 As Integer = S(줄높이0)
            Dim y첫줄 As Integer = S(첫줄Y0)

            ' 머리 띠
            headerPanel.BackColor = Color.FromArgb(41, 128, 195)
            headerPanel.Controls.Add(headerLabel)
            headerPanel.Dock = DockStyle.Top
            headerPanel.Height = S(56)
            headerPanel.Name = "headerPanel"

            headerLabel.AutoSize = True
            headerLabel.Font = New Font("맑은 고딕", 16, FontStyle.Bold)
            headerLabel.ForeColor = Color.White
            headerLabel.Location = New Point(S(20), S(12))
            headerLabel.Name = "headerLabel"
            headerLabel.Text = "기본설정"

            ' ───── 영역 머리 ───── '
            lblSec1 = 머리라벨("", 150, 70)
            lblSec1.Font = F105B
            lblSec2 = 머리라벨("", 465, 70)
            lblSec2.Font = F105B
            lblSec3 = 머리라벨("", 837, 70)
            lblSec3.Font = F105B
            Me.Controls.Add(lblSec1) : Me.Controls.Add(lblSec2) : Me.Controls.Add(lblSec3)

            ' 묶음 사이 경계선
            For Each p In {pnlDiv1, pnlDiv2}
                Dim v As Panel = p
                v.BackColor = Color.FromArgb(222, 230, 240)
                v.Size = New Size(1, S(266))
                v.Top = S(68)
            Next
            pnlDiv1.Left = S(268) : pnlDiv2.Left = S(660)
            Me.Controls.Add(pnlDiv1) : Me.Controls.Add(pnlDiv2)

            ' ───── 열 머리 ───── '
            lblModeSplit = 머리라벨("", 120, 96)
            lblModeTong = 머리라벨("", 220, 96)
            Me.Controls.Add(lblModeSplit)
            Me.Controls.Add(lblModeTong)
            lblHJa = 머리라벨("", 314, 96)
            lblHDong = 머리라벨("", 386, 96)
            lblHJin = 머리라벨("", 458, 96)
            lblHSum = 머리라벨("", 570, 96)
            Me.Controls.Add(lblHJa) : Me.Controls.Add(lblHDong) : Me.Controls.Add(lblHJin) : Me.Controls.Add(lblHSum)
            Dim 요일머리() As String = {"월", "화", "수", "목", "금"}
            For i As Integer = 0 To 4
                lblHDay(i) = 머리라벨(요일머리(i), 697 + i * 52, 96)
                Me.Controls.Add(lblHDay(i))
            Next
            lblHMax = 머리라벨("", 972, 96)
            Me.Controls.Add(lblHMax)

            For i As Integer = 0 To 5
                pnlRow(i) = New Panel()
                pnlRow(i).Location = New Point(S(12), y첫줄 + i * y줄높이 - S(2))
                pnlRow(i).Size = New Size(S(996), y줄높이)
                pnlRow(i).BackColor = If(i Mod 2 = 1, Color.FromArgb(240, 246, 252), Color.White)
                Me.Controls.Add(pnlRow(i))

                Dim 줄중앙 As Integer = S(2)

                ' 학년 라벨
                lblGm(i) = 학년라벨(i + 1, 8, 줄중앙)
                lblGm(i).Font = F12B : lblGm(i).ForeColor = Color.FromArgb(44, 62, 80)
                pnlRow(i).Controls.Add(lblGm(i))

                ' 교시제 — 분리/통합
                pnlM(i) = New Panel()
                pnlM(i).Location = New Point(S(68), 줄중앙)
                pnlM(i).Size = New Size(S(180), S(31))
                pnlM(i).BackColor = pnlRow(i).BackColor
                rdoSplit(i) = New RadioButton() : rdoSplit(i).AutoSize = False
                rdoSplit(i).Location = New Point(S(28), S(3)) : rdoSplit(i).Size = New Size(S(24), S(24))
                rdoSplit(i).Text = "" : rdoSplit(i).Cursor = Cursors.Hand
                rdoTong(i) = New RadioButton() : rdoTong(i).AutoSize = False
                rdoTong(i).Location = New Point(S(128), S(3)) : rdoTong(i).Size = New Size(S(24), S(24))
                rdoTong(i).Text = "" : rdoTong(i).Cursor = Cursors.Hand
                pnlM(i).Controls.Add(rdoSplit(i))
                pnlM(i).Controls.Add(rdoTong(i))
                pnlRow(i).Controls.Add(pnlM(i))
                lblGs(i) = Nothing

                numJa(i) = 숫자칸(270, 줄중앙, 64, 300)
                numDong(i) = 숫자칸(342, 줄중앙, 64, 300)
                numJin(i) = 숫자칸(414, 줄중앙, 64, 300)
                lblSum(i) = New Label()
                lblSum(i).AutoSize = False : lblSum(i).Font = F12
                lblSum(i).Location = New Point(S(486), 줄중앙) : lblSum(i).Size = New Size(S(172), S(30))
                lblSum(i).TextAlign = ContentAlignment.MiddleLeft : lblSum(i).Text = ""
                pnlRow(i).Controls.Add(numJa(i))
                pnlRow(i).Controls.Add(numDong(i))
                pnlRow(i).Controls.Add(numJin(i))
                pnlRow(i).Controls.Add(lblSum(i))
                lblGf(i) = Nothing

                For d As Integer = 0 To 4
                    numDay(i, d) = 숫자칸(662 + d * 52, 줄중앙, 46, 8)
                    pnlRow(i).Controls.Add(numDay(i, d))
                Next
                numMaxP(i) = 숫자칸(932, 줄중앙, 56, 8)
                pnlRow(i).Controls.Add(numMaxP(i))
            Next

            lblSisuHint.Visible = False : lblSisuHint.Name = "lblSisuHint"
            lblFrameHint.AutoSize = True : lblFrameHint.Font = F105 : lblFrameHint.ForeColor = C흐린
            lblFrameHint.Location = New Point(S(674), S(340)) : lblFrameHint.Name = "lblFrameHint"
            lblFrameHint.Text = "연간시간표 최대시수  (0 = 제한 없음)"

            lblWho.AutoSize = False : lblWho.Font = F105 : lblWho.ForeColor = C흐린
            lblWho.Location = New Point(S(500), S(418)) : lblWho.Size = New Size(S(500), S(20))
            lblWho.TextAlign = ContentAlignment.MiddleRight : lblWho.Cursor = Cursors.Hand
            lblWho.Name = "lblWho" : lblWho.Text = ""

            ' [다른 학교는?] — 밝은 보조 단추
            btnOthers.BackColor = Color.FromArgb(236, 240, 245) : btnOthers.FlatStyle = FlatStyle.Flat
            btnOthers.FlatAppearance.BorderSize = 0 : btnOthers.Cursor = Cursors.Hand
            btnOthers.Font = New Font("맑은 고딕", 11.5F) : btnOthers.ForeColor = Color.FromArgb(30, 80, 160)
            btnOthers.Location = New Point(S(24), S(372)) : btnOthers.Name = "btnOthers"
            btnOthers.Size = New Size(S(140), S(40)) : btnOthers.TabIndex = 6
            btnOthers.Text = "다른 학교는?" : btnOthers.TextAlign = ContentAlignment.MiddleCenter
            btnOthers.UseVisualStyleBackColor = False

            ' [창체 영역별 시수 맞추기] — btnOthers와 같은 모양
            btnFitChangche.BackColor = Color.FromArgb(236, 240, 245) : btnFitChangche.FlatStyle = FlatStyle.Flat
            btnFitChangche.FlatAppearance.BorderSize = 0 : btnFitChangche.Cursor = Cursors.Hand
            btnFitChangche.Font = New Font("맑은 고딕", 11.5F) : btnFitChangche.ForeColor = Color.FromArgb(30, 80, 160)
            btnFitChangche.Location = New Point(S(172), S(372)) : btnFitChangche.Name = "btnFitChangche"
            btnFitChangche.Size = New Size(S(220), S(40)) : btnFitChangche.TabIndex = 8
            btnFitChangche.Text = "창체 영역별 시수 맞추기" : btnFitChangche.TextAlign = ContentAlignment.MiddleCenter
            btnFitChangche.UseVisualStyleBackColor = False

            ' 저장 — 채워진 파랑
            btnSave.BackColor = Color.FromArgb(29, 78, 134) : btnSave.FlatStyle = FlatStyle.Flat
            btnSave.FlatAppearance.BorderSize = 0
            btnSave.Font = F12B : btnSave.ForeColor = Color.White
            btnSave.Location = New Point(S(772), S(372)) : btnSave.Name = "btnSave"
            btnSave.Size = New Size(S(120), S(40)) : btnSave.TabIndex = 9
            btnSave.Text = "저장" : btnSave.TextAlign = ContentAlignment.MiddleCenter
            btnSave.UseVisualStyleBackColor = False

            ' 닫기 — 밝은 보조 단추
            btnClose.BackColor = Color.FromArgb(236, 240, 245) : btnClose.FlatStyle = FlatStyle.Flat
            btnClose.FlatAppearance.BorderSize = 0
            btnClose.Font = F12 : btnClose.Location = New Point(S(900), S(372)) : btnClose.Name = "btnClose"
            btnClose.Size = New Size(S(100), S(40)) : btnClose.TabIndex = 10
            btnClose.Text = "닫기" : btnClose.TextAlign = ContentAlignment.MiddleCenter
            btnClose.UseVisualStyleBackColor = False

            ' 폼
            Me.AutoScaleMode = AutoScaleMode.None
            Me.ClientSize = New Size(S(1024), S(446))
            Me.Controls.Add(Me.headerPanel)
            Me.Controls.Add(Me.lblSisuHint) : Me.Controls.Add(Me.lblFrameHint) : Me.Controls.Add(Me.lblWho)
            Me.Controls.Add(Me.btnOthers) : Me.Controls.Add(Me.btnFitChangche) : Me.Controls.Add(Me.btnSave) : Me.Controls.Add(Me.btnClose)
            Me.Font = F12
            Me.FormBorderStyle = FormBorderStyle.FixedSingle
            Me.MaximizeBox = False : Me.MinimizeBox = False
            Me.Name = "GradePromiseForm"
            Me.StartPosition = FormStartPosition.CenterParent
            Me.Text = "기본설정"

            headerPanel.ResumeLayout(False) : headerPanel.PerformLayout()
            Me.ResumeLayout(False)
            Me.PerformLayout()
        End Sub

        Friend WithEvents headerPanel As Panel
        Friend WithEvents headerLabel As Label
        Friend pnlRow(5) As Panel
        Friend WithEvents lblSec1 As Label
        Friend WithEvents lblSec2 As Label
        Friend WithEvents lblSec3 As Label
        Friend WithEvents pnlDiv1 As Panel
        Friend WithEvents pnlDiv2 As Panel
        Friend WithEvents lblModeTong As Label
        Friend WithEvents lblModeSplit As Label
        Friend lblGm(5) As Label
        Friend pnlM(5) As Panel, rdoTong(5) As RadioButton, rdoSplit(5) As RadioButton
        Friend WithEvents lblHJa, lblHDong, lblHJin As Label
        Friend WithEvents lblHSum As Label
        Friend WithEvents lblSisuHint As Label
        Friend lblGs(5) As Label
        Friend numJa(5) As NumericUpDown, numDong(5) As NumericUpDown, numJin(5) As NumericUpDown
        Friend lblSum(5) As Label
        Friend WithEvents lblFrameHint As Label
        Friend WithEvents lblHMax As Label
        Friend lblHDay(4) As Label
        Friend lblGf(5) As Label
        Friend numDay(5, 4) As NumericUpDown
        Friend numMaxP(5) As NumericUpDown
        Friend WithEvents lblWho As Label
        Friend WithEvents btnOthers As Button
        Friend WithEvents btnFitChangche As Button
        Friend WithEvents btnSave As Button, btnClose As Button
    End Class
End Namespace
