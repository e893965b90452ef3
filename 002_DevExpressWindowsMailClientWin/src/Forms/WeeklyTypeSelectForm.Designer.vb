Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WeeklyTypeSelectForm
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
    Private components As System.ComponentModel.IContainer = Nothing

    Friend WithEvents pnlHeader As System.Windows.Forms.Panel
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents grpType As System.Windows.Forms.GroupBox
    Friend WithEvents rdHoriz As System.Windows.Forms.RadioButton
    Friend WithEvents rdVert As System.Windows.Forms.RadioButton
    Friend WithEvents rdSubject As System.Windows.Forms.RadioButton
    Friend WithEvents rdJeondam As System.Windows.Forms.RadioButton
    Friend WithEvents pnlPreviewH As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviewV As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviewS As System.Windows.Forms.Panel
    Friend WithEvents pnlPreviewJ As System.Windows.Forms.Panel
    Friend WithEvents lblH1 As System.Windows.Forms.Label
    Friend WithEvents lblH2 As System.Windows.Forms.Label
    Friend WithEvents lblH3 As System.Windows.Forms.Label
    Friend WithEvents lblH4 As System.Windows.Forms.Label
    Friend WithEvents lblH5 As System.Windows.Forms.Label
    Friend WithEvents lblV1 As System.Windows.Forms.Label
    Friend WithEvents lblV2 As System.Windows.Forms.Label
    Friend WithEvents lblV3 As System.Windows.Forms.Label
    Friend WithEvents lblV4 As System.Windows.Forms.Label
    Friend WithEvents lblV5 As System.Windows.Forms.Label
    Friend WithEvents lblV6 As System.Windows.Forms.Label
    Friend WithEvents lblS1 As System.Windows.Forms.Label
    Friend WithEvents lblS2 As System.Windows.Forms.Label
    Friend WithEvents lblS3 As System.Windows.Forms.Label
    Friend WithEvents lblS4 As System.Windows.Forms.Label
    Friend WithEvents lblS5 As System.Windows.Forms.Label
    Friend WithEvents lblJ1 As System.Windows.Forms.Label
    Friend WithEvents lblJ2 As System.Windows.Forms.Label
    Friend WithEvents lblJ3 As System.Windows.Forms.Label
    Friend WithEvents lblJ4 As System.Windows.Forms.Label
    Friend WithEvents grpOption As System.Windows.Forms.GroupBox
    Friend WithEvents rdYearSync As System.Windows.Forms.RadioButton
    Friend WithEvents rdClassic As System.Windows.Forms.RadioButton
    Friend WithEvents lblClass As System.Windows.Forms.Label
    Friend WithEvents lblHint As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents btnOk As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnCancel As DevExpress.XtraEditors.SimpleButton

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.pnlHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.grpType = New System.Windows.Forms.GroupBox()
        Me.rdHoriz = New System.Windows.Forms.RadioButton()
        Me.rdVert = New System.Windows.Forms.RadioButton()
        Me.rdSubject = New System.Windows.Forms.RadioButton()
        Me.rdJeondam = New System.Windows.Forms.RadioButton()
        Me.pnlPreviewH = New System.Windows.Forms.Panel()
        Me.pnlPreviewV = New System.Windows.Forms.Panel()
        Me.pnlPreviewS = New System.Windows.Forms.Panel()
        Me.pnlPreviewJ = New System.Windows.Forms.Panel()
        Me.lblH1 = New System.Windows.Forms.Label()
        Me.lblH2 = New System.Windows.Forms.Label()
        Me.lblH3 = New System.Windows.Forms.Label()
        Me.lblH4 = New System.Windows.Forms.Label()
        Me.lblH5 = New System.Windows.Forms.Label()
        Me.lblV1 = New System.Windows.Forms.Label()
        Me.lblV2 = New System.Windows.Forms.Label()
        Me.lblV3 = New System.Windows.Forms.Label()
        Me.lblV4 = New System.Windows.Forms.Label()
        Me.lblV5 = New System.Windows.Forms.Label()
        Me.lblV6 = New System.Windows.Forms.Label()
        Me.lblS1 = New System.Windows.Forms.Label()
        Me.lblS2 = New System.Windows.Forms.Label()
        Me.lblS3 = New System.Windows.Forms.Label()
        Me.lblS4 = New System.Windows.Forms.Label()
        Me.lblS5 = New System.Windows.Forms.Label()
        Me.lblJ1 = New System.Windows.Forms.Label()
        Me.lblJ2 = New System.Windows.Forms.Label()
        Me.lblJ3 = New System.Windows.Forms.Label()
        Me.lblJ4 = New System.Windows.Forms.Label()
        Me.grpOption = New System.Windows.Forms.GroupBox()
        Me.rdYearSync = New System.Windows.Forms.RadioButton()
        Me.rdClassic = New System.Windows.Forms.RadioButton()
        Me.lblClass = New System.Windows.Forms.Label()
        Me.lblHint = New System.Windows.Forms.Label()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnOk = New DevExpress.XtraEditors.SimpleButton()
        Me.btnCancel = New DevExpress.XtraEditors.SimpleButton()
        Me.grpType.SuspendLayout()
        Me.grpOption.SuspendLayout()
        Me.pnlHeader.SuspendLayout()
        Me.pnlPreviewH.SuspendLayout()
        Me.pnlPreviewV.SuspendLayout()
        Me.pnlPreviewS.SuspendLayout()
        Me.pnlPreviewJ.SuspendLayout()
        Me.SuspendLayout()
        '
        'pnlHeader
        '
        Me.pnlHeader.BackColor = LanleNixColors.HeaderBg
        Me.pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlHeader.Height = 46
        '
        'lblTitle
        '
        Me.lblTitle.Text = "주간학습 형태 설정하기"
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 9)
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.pnlHeader.Controls.Add(Me.lblTitle)
        '
        'grpType
        '
        Me.grpType.Text = "■ 주간학습 형태"
        Me.grpType.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.grpType.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.grpType.Location = New System.Drawing.Point(25, 70)
        Me.grpType.Size = New System.Drawing.Size(810, 260)
        '
        'Radio Buttons - Type
        '
        Me.ConfigTypeRadio(Me.rdHoriz, "가로형 주간학습", 1, 25, 32)
        Me.ConfigTypeRadio(Me.rdVert, "세로형 주간학습", 2, 225, 32)
        Me.ConfigTypeRadio(Me.rdSubject, "과목형(학년용)", 3, 425, 32)
        Me.ConfigTypeRadio(Me.rdJeondam, "전담교사용", 7, 625, 32)
        Me.grpType.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdHoriz, Me.rdVert, Me.rdSubject, Me.rdJeondam})
        '
        'Preview panels
        '
        Me.ConfigPreviewPanel(Me.pnlPreviewH, System.Drawing.Color.FromArgb(232, 245, 255), 25, 75, 185, 165)
        Me.ConfigPreviewPanel(Me.pnlPreviewV, System.Drawing.Color.FromArgb(255, 248, 232), 225, 75, 185, 165)
        Me.ConfigPreviewPanel(Me.pnlPreviewS, System.Drawing.Color.FromArgb(232, 255, 240), 425, 75, 185, 165)
        Me.ConfigPreviewPanel(Me.pnlPreviewJ, System.Drawing.Color.FromArgb(245, 240, 255), 625, 75, 160, 165)

        Me.ConfigPreviewLabel(Me.lblH1, "월 국 1-7", 10, 12)
        Me.ConfigPreviewLabel(Me.lblH2, "(26일) 수 3-9", 10, 34)
        Me.ConfigPreviewLabel(Me.lblH3, "     읽기 1-7", 10, 56)
        Me.ConfigPreviewLabel(Me.lblH4, "     바생 1-5", 10, 78)
        Me.ConfigPreviewLabel(Me.lblH5, "     즐생 1-5", 10, 100)
        Me.pnlPreviewH.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblH1, Me.lblH2, Me.lblH3, Me.lblH4, Me.lblH5})

        Me.ConfigPreviewLabel(Me.lblV1, "월(26일)", 10, 12)
        Me.ConfigPreviewLabel(Me.lblV2, "말 듣", 10, 32)
        Me.ConfigPreviewLabel(Me.lblV3, "1교시", 10, 58)
        Me.ConfigPreviewLabel(Me.lblV4, "★듣는 사람이 알", 10, 80)
        Me.ConfigPreviewLabel(Me.lblV5, "기 쉽게 말할 때에", 10, 102)
        Me.ConfigPreviewLabel(Me.lblV6, "4-7쪽", 10, 124)
        Me.pnlPreviewV.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblV1, Me.lblV2, Me.lblV3, Me.lblV4, Me.lblV5, Me.lblV6})

        Me.ConfigPreviewLabel(Me.lblS1, "말.쓰  4-7 ▲말", 8, 12)
        Me.ConfigPreviewLabel(Me.lblS2, "       8-9 ▲체", 8, 34)
        Me.ConfigPreviewLabel(Me.lblS3, "      10-13 ▲성", 8, 56)
        Me.ConfigPreviewLabel(Me.lblS4, "읽 기  8-13", 8, 82)
        Me.ConfigPreviewLabel(Me.lblS5, "      8-13", 8, 104)
        Me.pnlPreviewS.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblS1, Me.lblS2, Me.lblS3, Me.lblS4, Me.lblS5})

        Me.ConfigPreviewLabel(Me.lblJ1, "요일  학년-반", 8, 12)
        Me.ConfigPreviewLabel(Me.lblJ2, "        4-1", 8, 38)
        Me.ConfigPreviewLabel(Me.lblJ3, "월     4-2", 8, 60)
        Me.ConfigPreviewLabel(Me.lblJ4, "(7일)  4-3", 8, 82)
        Me.pnlPreviewJ.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblJ1, Me.lblJ2, Me.lblJ3, Me.lblJ4})

        Me.grpType.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlPreviewH, Me.pnlPreviewV, Me.pnlPreviewS, Me.pnlPreviewJ})
        '
        'grpOption
        '
        Me.grpOption.Text = "■ 주간학습안내 옵션"
        Me.grpOption.Font = New System.Drawing.Font("맑은 고딕", 11.0!, System.Drawing.FontStyle.Bold)
        Me.grpOption.ForeColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.grpOption.Location = New System.Drawing.Point(25, 350)
        Me.grpOption.Size = New System.Drawing.Size(560, 80)
        '
        'rdYearSync
        '
        Me.rdYearSync.Text = "연간시간표와 동일"
        Me.rdYearSync.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.rdYearSync.ForeColor = System.Drawing.Color.FromArgb(40, 40, 40)
        Me.rdYearSync.Location = New System.Drawing.Point(30, 38)
        Me.rdYearSync.AutoSize = True
        Me.rdYearSync.Tag = 4
        '
        'rdClassic
        '
        Me.rdClassic.Text = "기존 방식 (진도 변경 가능)"
        Me.rdClassic.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.rdClassic.ForeColor = System.Drawing.Color.FromArgb(40, 40, 40)
        Me.rdClassic.Location = New System.Drawing.Point(260, 38)
        Me.rdClassic.AutoSize = True
        Me.rdClassic.Tag = 3
        Me.grpOption.Controls.AddRange(New System.Windows.Forms.Control() {Me.rdYearSync, Me.rdClassic})
        '
        'lblClass
        '
        Me.lblClass.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblClass.ForeColor = System.Drawing.Color.FromArgb(0, 80, 160)
        Me.lblClass.Location = New System.Drawing.Point(30, 445)
        Me.lblClass.AutoSize = True
        '
        'lblHint
        '
        Me.lblHint.Text = "기존방식은 진도변경이 가능합니다."
        Me.lblHint.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.lblHint.ForeColor = System.Drawing.Color.FromArgb(90, 90, 90)
        Me.lblHint.Location = New System.Drawing.Point(30, 478)
        Me.lblHint.MaximumSize = New System.Drawing.Size(780, 0)
        Me.lblHint.AutoSize = True
        '
        'lblStatus
        '
        Me.lblStatus.Text = "원하시는 주간학습 형태를 선택하세요"
        Me.lblStatus.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.lblStatus.ForeColor = System.Drawing.Color.FromArgb(200, 40, 40)
        Me.lblStatus.Location = New System.Drawing.Point(30, 540)
        Me.lblStatus.AutoSize = True
        '
        'btnOk
        '
        Me.btnOk.Text = "확     인"
        Me.btnOk.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnOk.Size = New System.Drawing.Size(170, 54)
        Me.btnOk.Location = New System.Drawing.Point(455, 528)
        Me.btnOk.Appearance.BackColor = System.Drawing.Color.FromArgb(47, 111, 180)
        Me.btnOk.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnOk.Appearance.Options.UseBackColor = True
        Me.btnOk.Appearance.Options.UseForeColor = True
        Me.btnOk.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        '
        'btnCancel
        '
        Me.btnCancel.Text = "취     소"
        Me.btnCancel.Font = New System.Drawing.Font("맑은 고딕", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Size = New System.Drawing.Size(150, 54)
        Me.btnCancel.Location = New System.Drawing.Point(640, 528)
        Me.btnCancel.Appearance.BackColor = System.Drawing.Color.FromArgb(140, 155, 170)
        Me.btnCancel.Appearance.ForeColor = System.Drawing.Color.White
        Me.btnCancel.Appearance.Options.UseBackColor = True
        Me.btnCancel.Appearance.Options.UseForeColor = True
        Me.btnCancel.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        '
        'WeeklyTypeSelectForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(820, 605)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.pnlHeader, Me.grpType, Me.grpOption, Me.lblClass, Me.lblHint, Me.lblStatus, Me.btnOk, Me.btnCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.BackColor = System.Drawing.Color.White
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        Me.Text = "주간학습 형태 설정하기"

        Me.AcceptButton = Me.btnOk
        Me.CancelButton = Me.btnCancel

        Me.grpType.ResumeLayout(False)
        Me.grpType.PerformLayout()
        Me.grpOption.ResumeLayout(False)
        Me.grpOption.PerformLayout()
        Me.pnlHeader.ResumeLayout(False)
        Me.pnlHeader.PerformLayout()
        Me.pnlPreviewH.ResumeLayout(False)
        Me.pnlPreviewH.PerformLayout()
        Me.pnlPreviewV.ResumeLayout(False)
        Me.pnlPreviewV.PerformLayout()
        Me.pnlPreviewS.ResumeLayout(False)
        Me.pnlPreviewS.PerformLayout()
        Me.pnlPreviewJ.ResumeLayout(False)
        Me.pnlPreviewJ.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
