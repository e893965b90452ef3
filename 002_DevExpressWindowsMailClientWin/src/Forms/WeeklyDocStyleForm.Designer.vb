Imports DevExpress.WindowsMailClient.Win.Utils
Namespace Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WeeklyDocStyleForm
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
    Friend WithEvents grpTheme As System.Windows.Forms.GroupBox
    Friend WithEvents rb기본 As System.Windows.Forms.RadioButton
    Friend WithEvents rb파스텔 As System.Windows.Forms.RadioButton
    Friend WithEvents rb민트 As System.Windows.Forms.RadioButton
    Friend WithEvents rb블루 As System.Windows.Forms.RadioButton
    Friend WithEvents rb네이비 As System.Windows.Forms.RadioButton
    Friend WithEvents grpCols As System.Windows.Forms.GroupBox
    Friend WithEvents chk쪽수 As System.Windows.Forms.CheckBox
    Friend WithEvents chk차시 As System.Windows.Forms.CheckBox
    Friend WithEvents chk비고 As System.Windows.Forms.CheckBox
    Friend WithEvents grpBottom As System.Windows.Forms.GroupBox
    Friend WithEvents chk특콘 As System.Windows.Forms.CheckBox
    Friend WithEvents chk기념일 As System.Windows.Forms.CheckBox
    Friend WithEvents chk가정통신 As System.Windows.Forms.CheckBox
    Friend WithEvents chk시수계 As System.Windows.Forms.CheckBox
    Friend WithEvents grpText As System.Windows.Forms.GroupBox
    Friend WithEvents lbl제목 As System.Windows.Forms.Label
    Friend WithEvents txt제목 As System.Windows.Forms.TextBox
    Friend WithEvents lbl부제 As System.Windows.Forms.Label
    Friend WithEvents txt부제 As System.Windows.Forms.TextBox
    Friend WithEvents chk큰글자 As System.Windows.Forms.CheckBox
    Friend WithEvents grpAi As System.Windows.Forms.GroupBox
    Friend WithEvents txtAi As System.Windows.Forms.TextBox
    Friend WithEvents btnAi As System.Windows.Forms.Button
    Friend WithEvents btnShare As System.Windows.Forms.Button
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnSave As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button

    '참고: 다음 프로시저는 Windows 폼 디자이너에 필요합니다.
    '수정하려면 Windows 폼 디자이너를 사용하십시오.
    '코드 편집기에서는 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.panHeader = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.grpTheme = New System.Windows.Forms.GroupBox()
        Me.rb기본 = New System.Windows.Forms.RadioButton()
        Me.rb파스텔 = New System.Windows.Forms.RadioButton()
        Me.rb민트 = New System.Windows.Forms.RadioButton()
        Me.rb블루 = New System.Windows.Forms.RadioButton()
        Me.rb네이비 = New System.Windows.Forms.RadioButton()
        Me.grpCols = New System.Windows.Forms.GroupBox()
        Me.chk쪽수 = New System.Windows.Forms.CheckBox()
        Me.chk차시 = New System.Windows.Forms.CheckBox()
        Me.chk비고 = New System.Windows.Forms.CheckBox()
        Me.grpBottom = New System.Windows.Forms.GroupBox()
        Me.chk특콘 = New System.Windows.Forms.CheckBox()
        Me.chk기념일 = New System.Windows.Forms.CheckBox()
        Me.chk가정통신 = New System.Windows.Forms.CheckBox()
        Me.chk시수계 = New System.Windows.Forms.CheckBox()
        Me.grpText = New System.Windows.Forms.GroupBox()
        Me.lbl제목 = New System.Windows.Forms.Label()
        Me.txt제목 = New System.Windows.Forms.TextBox()
        Me.lbl부제 = New System.Windows.Forms.Label()
        Me.txt부제 = New System.Windows.Forms.TextBox()
        Me.chk큰글자 = New System.Windows.Forms.CheckBox()
        Me.grpAi = New System.Windows.Forms.GroupBox()
        Me.txtAi = New System.Windows.Forms.TextBox()
        Me.btnAi = New System.Windows.Forms.Button()
        Me.btnShare = New System.Windows.Forms.Button()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnSave = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.panHeader.SuspendLayout()
        Me.grpTheme.SuspendLayout()
        Me.grpAi.SuspendLayout()
        Me.grpCols.SuspendLayout()
        Me.grpBottom.SuspendLayout()
        Me.grpText.SuspendLayout()
        Me.SuspendLayout()
        '
        'panHeader
        '
        Me.panHeader.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.panHeader.Controls.Add(Me.lblTitle)
        Me.panHeader.Dock = System.Windows.Forms.DockStyle.Top
        Me.panHeader.Name = "panHeader"
        Me.panHeader.Size = New System.Drawing.Size(520, 52)
        Me.panHeader.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Font = New System.Drawing.Font("맑은 고딕", 13.0!, System.Drawing.FontStyle.Bold)
        Me.lblTitle.ForeColor = System.Drawing.Color.White
        Me.lblTitle.Location = New System.Drawing.Point(20, 13)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Text = "🖨 출력 양식 설정 — 우리 반 실정에 맞게"
        '
        'grpTheme
        '
        Me.grpTheme.Controls.Add(Me.rb기본)
        Me.grpTheme.Controls.Add(Me.rb파스텔)
        Me.grpTheme.Controls.Add(Me.rb민트)
        Me.grpTheme.Controls.Add(Me.rb블루)
        Me.grpTheme.Controls.Add(Me.rb네이비)
        Me.grpTheme.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grpTheme.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.grpTheme.Location = New System.Drawing.Point(24, 68)
        Me.grpTheme.Name = "grpTheme"
        Me.grpTheme.Size = New System.Drawing.Size(472, 64)
        Me.grpTheme.TabIndex = 0
        Me.grpTheme.TabStop = False
        Me.grpTheme.Text = "디자인"
        '
        'rb기본
        '
        Me.rb기본.AutoSize = True
        Me.rb기본.Checked = True
        Me.rb기본.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.rb기본.Location = New System.Drawing.Point(16, 28)
        Me.rb기본.Name = "rb기본"
        Me.rb기본.Text = "기본"
        '
        'rb파스텔
        '
        Me.rb파스텔.AutoSize = True
        Me.rb파스텔.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.rb파스텔.Location = New System.Drawing.Point(76, 28)
        Me.rb파스텔.Name = "rb파스텔"
        Me.rb파스텔.Text = "🐥 파스텔"
        '
        'rb민트
        '
        Me.rb민트.AutoSize = True
        Me.rb민트.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.rb민트.Location = New System.Drawing.Point(174, 28)
        Me.rb민트.Name = "rb민트"
        Me.rb민트.Text = "☁️ 민트"
        '
        'rb블루
        '
        Me.rb블루.AutoSize = True
        Me.rb블루.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.rb블루.Location = New System.Drawing.Point(262, 28)
        Me.rb블루.Name = "rb블루"
        Me.rb블루.Text = "클래식 블루"
        '
        'rb네이비
        '
        Me.rb네이비.AutoSize = True
        Me.rb네이비.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        Me.rb네이비.Location = New System.Drawing.Point(366, 28)
        Me.rb네이비.Name = "rb네이비"
        Me.rb네이비.Text = "네이비 포멀"
        '
        'grpCols
        '
        Me.grpCols.Controls.Add(Me.chk쪽수)
        Me.grpCols.Controls.Add(Me.chk차시)
        Me.grpCols.Controls.Add(Me.chk비고)
        Me.grpCols.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grpCols.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.grpCols.Location = New System.Drawing.Point(24, 144)
        Me.grpCols.Name = "grpCols"
        Me.grpCols.Size = New System.Drawing.Size(472, 66)
        Me.grpCols.TabIndex = 1
        Me.grpCols.TabStop = False
        Me.grpCols.Text = "표에 넣을 칸 (빼면 남은 칸이 넓어져요)"
        '
        'chk쪽수
        '
        Me.chk쪽수.AutoSize = True
        Me.chk쪽수.Checked = True
        Me.chk쪽수.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk쪽수.Location = New System.Drawing.Point(24, 30)
        Me.chk쪽수.Name = "chk쪽수"
        Me.chk쪽수.Text = "쪽수"
        '
        'chk차시
        '
        Me.chk차시.AutoSize = True
        Me.chk차시.Checked = True
        Me.chk차시.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk차시.Location = New System.Drawing.Point(144, 30)
        Me.chk차시.Name = "chk차시"
        Me.chk차시.Text = "차시"
        '
        'chk비고
        '
        Me.chk비고.AutoSize = True
        Me.chk비고.Checked = True
        Me.chk비고.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk비고.Location = New System.Drawing.Point(264, 30)
        Me.chk비고.Name = "chk비고"
        Me.chk비고.Text = "비고(준비물)"
        '
        'grpBottom
        '
        Me.grpBottom.Controls.Add(Me.chk특콘)
        Me.grpBottom.Controls.Add(Me.chk기념일)
        Me.grpBottom.Controls.Add(Me.chk가정통신)
        Me.grpBottom.Controls.Add(Me.chk시수계)
        Me.grpBottom.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grpBottom.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.grpBottom.Location = New System.Drawing.Point(24, 222)
        Me.grpBottom.Name = "grpBottom"
        Me.grpBottom.Size = New System.Drawing.Size(472, 66)
        Me.grpBottom.TabIndex = 2
        Me.grpBottom.TabStop = False
        Me.grpBottom.Text = "표 아래에 넣을 것"
        '
        'chk특콘
        '
        Me.chk특콘.AutoSize = True
        Me.chk특콘.Checked = True
        Me.chk특콘.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk특콘.Location = New System.Drawing.Point(24, 30)
        Me.chk특콘.Name = "chk특콘"
        Me.chk특콘.Text = "특별콘텐츠"
        '
        'chk기념일
        '
        Me.chk기념일.AutoSize = True
        Me.chk기념일.Checked = True
        Me.chk기념일.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk기념일.Location = New System.Drawing.Point(144, 30)
        Me.chk기념일.Name = "chk기념일"
        Me.chk기념일.Text = "기념일"
        '
        'chk가정통신
        '
        Me.chk가정통신.AutoSize = True
        Me.chk가정통신.Checked = True
        Me.chk가정통신.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk가정통신.Location = New System.Drawing.Point(244, 30)
        Me.chk가정통신.Name = "chk가정통신"
        Me.chk가정통신.Text = "가정통신"
        '
        'chk시수계
        '
        Me.chk시수계.AutoSize = True
        Me.chk시수계.Checked = True
        Me.chk시수계.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.chk시수계.Location = New System.Drawing.Point(354, 30)
        Me.chk시수계.Name = "chk시수계"
        Me.chk시수계.Text = "시수계"
        '
        'grpText
        '
        Me.grpText.Controls.Add(Me.lbl제목)
        Me.grpText.Controls.Add(Me.txt제목)
        Me.grpText.Controls.Add(Me.lbl부제)
        Me.grpText.Controls.Add(Me.txt부제)
        Me.grpText.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grpText.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.grpText.Location = New System.Drawing.Point(24, 300)
        Me.grpText.Name = "grpText"
        Me.grpText.Size = New System.Drawing.Size(472, 118)
        Me.grpText.TabIndex = 3
        Me.grpText.TabStop = False
        Me.grpText.Text = "문구 (비워 두면 기본 문구)"
        '
        'lbl제목
        '
        Me.lbl제목.AutoSize = True
        Me.lbl제목.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lbl제목.Location = New System.Drawing.Point(20, 32)
        Me.lbl제목.Name = "lbl제목"
        Me.lbl제목.Text = "제목"
        '
        'txt제목
        '
        Me.txt제목.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt제목.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.txt제목.Location = New System.Drawing.Point(70, 28)
        Me.txt제목.Name = "txt제목"
        Me.txt제목.Size = New System.Drawing.Size(380, 28)
        '
        'lbl부제
        '
        Me.lbl부제.AutoSize = True
        Me.lbl부제.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.lbl부제.Location = New System.Drawing.Point(20, 74)
        Me.lbl부제.Name = "lbl부제"
        Me.lbl부제.Text = "부제"
        '
        'txt부제
        '
        Me.txt부제.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt부제.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.txt부제.Location = New System.Drawing.Point(70, 70)
        Me.txt부제.Name = "txt부제"
        Me.txt부제.Size = New System.Drawing.Size(380, 28)
        '
        'chk큰글자
        '
        Me.chk큰글자.AutoSize = True
        Me.chk큰글자.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.chk큰글자.ForeColor = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(70, Byte), Integer), CType(CType(85, Byte), Integer))
        Me.chk큰글자.Location = New System.Drawing.Point(48, 428)
        Me.chk큰글자.Name = "chk큰글자"
        Me.chk큰글자.Text = "글자 크게 (학부모가 보기 편하게)"
        '
        'grpAi
        '
        Me.grpAi.Controls.Add(Me.txtAi)
        Me.grpAi.Controls.Add(Me.btnAi)
        Me.grpAi.Font = New System.Drawing.Font("맑은 고딕", 9.75!, System.Drawing.FontStyle.Bold)
        Me.grpAi.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.grpAi.Location = New System.Drawing.Point(24, 464)
        Me.grpAi.Name = "grpAi"
        Me.grpAi.Size = New System.Drawing.Size(472, 74)
        Me.grpAi.TabIndex = 4
        Me.grpAi.TabStop = False
        Me.grpAi.Text = "AI로 정하기 — 말로 적어 주세요 (예: 쪽수 빼고 제목에 강아지 그림)"
        '
        'txtAi
        '
        Me.txtAi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtAi.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        Me.txtAi.Location = New System.Drawing.Point(20, 30)
        Me.txtAi.Name = "txtAi"
        Me.txtAi.Size = New System.Drawing.Size(320, 28)
        '
        'btnAi
        '
        Me.btnAi.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(140, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnAi.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnAi.FlatAppearance.BorderSize = 0
        Me.btnAi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAi.Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
        Me.btnAi.ForeColor = System.Drawing.Color.White
        Me.btnAi.Location = New System.Drawing.Point(350, 28)
        Me.btnAi.Name = "btnAi"
        Me.btnAi.Size = New System.Drawing.Size(102, 32)
        Me.btnAi.Text = "AI로 정하기"
        Me.btnAi.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnAi.UseVisualStyleBackColor = False
        '
        'btnShare
        '
        Me.btnShare.BackColor = System.Drawing.Color.White
        Me.btnShare.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnShare.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnShare.FlatAppearance.BorderSize = 1
        Me.btnShare.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnShare.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnShare.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnShare.Location = New System.Drawing.Point(24, 554)
        Me.btnShare.Name = "btnShare"
        Me.btnShare.Size = New System.Drawing.Size(110, 40)
        Me.btnShare.TabIndex = 5
        Me.btnShare.Text = "양식 공유"
        Me.btnShare.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnShare.UseVisualStyleBackColor = False
        '
        'btnImport
        '
        Me.btnImport.BackColor = System.Drawing.Color.White
        Me.btnImport.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnImport.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnImport.FlatAppearance.BorderSize = 1
        Me.btnImport.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnImport.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        Me.btnImport.ForeColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnImport.Location = New System.Drawing.Point(144, 554)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(110, 40)
        Me.btnImport.TabIndex = 6
        Me.btnImport.Text = "가져오기"
        Me.btnImport.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnImport.UseVisualStyleBackColor = False
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(41, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(185, Byte), Integer))
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.FlatAppearance.BorderSize = 0
        Me.btnSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSave.Font = New System.Drawing.Font("맑은 고딕", 10.5!, System.Drawing.FontStyle.Bold)
        Me.btnSave.ForeColor = System.Drawing.Color.White
        Me.btnSave.Location = New System.Drawing.Point(272, 554)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(110, 40)
        Me.btnSave.TabIndex = 5
        Me.btnSave.Text = "저장"
        Me.btnSave.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnSave.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.White
        Me.btnClose.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(CType(CType(206, Byte), Integer), CType(CType(212, Byte), Integer), CType(CType(220, Byte), Integer))
        Me.btnClose.FlatAppearance.BorderSize = 1
        Me.btnClose.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnClose.Font = New System.Drawing.Font("맑은 고딕", 10.5!)
        Me.btnClose.ForeColor = System.Drawing.Color.FromArgb(CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer), CType(CType(90, Byte), Integer))
        Me.btnClose.Location = New System.Drawing.Point(396, 554)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(100, 40)
        Me.btnClose.TabIndex = 6
        Me.btnClose.Text = "닫기"
        Me.btnClose.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'WeeklyDocStyleForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(520, 614)
        Me.Controls.Add(Me.grpTheme)
        Me.Controls.Add(Me.grpCols)
        Me.Controls.Add(Me.grpBottom)
        Me.Controls.Add(Me.grpText)
        Me.Controls.Add(Me.chk큰글자)
        Me.Controls.Add(Me.grpAi)
        Me.Controls.Add(Me.btnShare)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnSave)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.panHeader)
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.75!)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WeeklyDocStyleForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "출력 양식 설정"
        Me.panHeader.ResumeLayout(False)
        Me.panHeader.PerformLayout()
        Me.grpTheme.ResumeLayout(False)
        Me.grpTheme.PerformLayout()
        Me.grpAi.ResumeLayout(False)
        Me.grpAi.PerformLayout()
        Me.grpCols.ResumeLayout(False)
        Me.grpCols.PerformLayout()
        Me.grpBottom.ResumeLayout(False)
        Me.grpBottom.PerformLayout()
        Me.grpText.ResumeLayout(False)
        Me.grpText.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
