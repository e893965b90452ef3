Namespace Forms
Partial Class ImportVb6Form
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents pnlHeader As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents lblSubTitle As Label

    Friend WithEvents pnlPath As Panel
    Friend WithEvents lblPathCaption As Label
    Friend WithEvents txtBasePath As TextBox
    Friend WithEvents btnBrowse As Button

    Friend WithEvents pnlCheckArea As Panel
    Friend WithEvents chk1 As CheckBox, chk2 As CheckBox, chk3 As CheckBox, chk4 As CheckBox, chk5 As CheckBox
    Friend WithEvents chk6 As CheckBox, chk7 As CheckBox, chk8 As CheckBox, chk9 As CheckBox, chk10 As CheckBox

    Friend WithEvents lblDesc1 As Label, lblDesc2 As Label, lblDesc3 As Label, lblDesc4 As Label, lblDesc5 As Label
    Friend WithEvents lblDesc6 As Label, lblDesc7 As Label, lblDesc8 As Label, lblDesc9 As Label, lblDesc10 As Label

    Friend WithEvents pnlProgress As Panel
    Friend WithEvents lblProgress As Label
    Friend WithEvents progressBar As ProgressBar
    Friend WithEvents lblCount As Label

    Friend WithEvents txtLog As TextBox

    Friend WithEvents pnlBottom As Panel
    Friend WithEvents btnRun As Button
    Friend WithEvents btnSelectAll As Button
    Friend WithEvents btnDeselectAll As Button
    Friend WithEvents btnClose As Button

    Private Sub InitializeComponent()
        Me.SuspendLayout()

        Me.Text = "VB6 자료 불러오기"
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(700, 700)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Sizable
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.BackColor = System.Drawing.Color.White
        Me.Font = New System.Drawing.Font("맑은 고딕", 9.0!)

        pnlHeader = New Panel()
        pnlHeader.Dock = DockStyle.Top
        pnlHeader.Height = 55
        pnlHeader.BackColor = clrDeepBlue

        lblTitle = New Label()
        lblTitle.Text = "VB6 자료 불러오기"
        lblTitle.Font = New System.Drawing.Font("맑은 고딕", 14.0!, System.Drawing.FontStyle.Bold)
        lblTitle.ForeColor = System.Drawing.Color.White
        lblTitle.AutoSize = True
        lblTitle.Location = New System.Drawing.Point(16, 8)

        lblSubTitle = New Label()
        lblSubTitle.Text = "예전 프로그램 자료를 불러옵니다"
        lblSubTitle.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        lblSubTitle.ForeColor = System.Drawing.Color.White
        lblSubTitle.AutoSize = True
        lblSubTitle.Location = New System.Drawing.Point(16, 32)

        pnlHeader.Controls.Add(lblTitle)
        pnlHeader.Controls.Add(lblSubTitle)

        pnlPath = New Panel()
        pnlPath.Location = New System.Drawing.Point(0, 55)
        pnlPath.Size = New System.Drawing.Size(700, 40)
        pnlPath.BackColor = System.Drawing.Color.FromArgb(245, 248, 250)

        lblPathCaption = New Label()
        lblPathCaption.Text = "경로:"
        lblPathCaption.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        lblPathCaption.AutoSize = True
        lblPathCaption.Location = New System.Drawing.Point(20, 10)

        txtBasePath = New TextBox()
        txtBasePath.Font = New System.Drawing.Font("맑은 고딕", 9.5!)
        txtBasePath.Location = New System.Drawing.Point(65, 8)
        txtBasePath.Size = New System.Drawing.Size(530, 25)
        txtBasePath.ReadOnly = True
        txtBasePath.BackColor = System.Drawing.Color.White
        txtBasePath.Text = AppSettings.GetBasePath()

        btnBrowse = New Button()
        btnBrowse.Text = "찾기..."
        btnBrowse.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        btnBrowse.Size = New System.Drawing.Size(70, 26)
        btnBrowse.Location = New System.Drawing.Point(600, 7)
        btnBrowse.FlatStyle = FlatStyle.Flat
        btnBrowse.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(180, 190, 200)
        btnBrowse.BackColor = System.Drawing.Color.White
        btnBrowse.TextAlign = ContentAlignment.MiddleCenter
        btnBrowse.Cursor = Cursors.Hand

        pnlPath.Controls.Add(lblPathCaption)
        pnlPath.Controls.Add(txtBasePath)
        pnlPath.Controls.Add(btnBrowse)

        pnlCheckArea = New Panel()
        pnlCheckArea.Location = New System.Drawing.Point(0, 95)
        pnlCheckArea.Size = New System.Drawing.Size(650, 280)
        pnlCheckArea.Padding = New Padding(20, 10, 20, 10)

        Dim names = {"1. 학사일정", "2. 학교행사", "3. 학년행사", "4. 종합시수표", "5. 기본시간표",
                     "6. 연간시간표", "7. 고정시간", "8. 교육과정내용", "9. 공휴일", "10. 원본(교육과정)"}
        Dim descs = {"(6개 파일)", "(1개 파일)", "(6개 파일)", "(6개 파일)", "(학년x반x2학기)",
                     "(학년x반x2학기)", "(학년x반x2학기)", "(학년x학기x교과)", "(6개 파일)", "(검인정 .ss7)"}

        Dim chks(9) As CheckBox
        Dim lbls(9) As Label
        For i = 0 To 9
            Dim c As New CheckBox()
            c.Text = names(i)
            c.Checked = True
            c.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
            c.AutoSize = True
            Dim col As Integer = i Mod 2
            Dim row As Integer = i \ 2
            c.Location = New System.Drawing.Point(30 + col * 310, 12 + row * 45)

            Dim d As New Label()
            d.Text = descs(i)
            d.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            d.ForeColor = System.Drawing.Color.Gray
            d.AutoSize = True
            d.Location = New System.Drawing.Point(c.Location.X + 160, c.Location.Y + 3)

            chks(i) = c
            lbls(i) = d

            pnlCheckArea.Controls.Add(c)
            pnlCheckArea.Controls.Add(d)
        Next

        chk1 = chks(0)
        chk2 = chks(1)
        chk3 = chks(2)
        chk4 = chks(3)
        chk5 = chks(4)
        chk6 = chks(5)
        chk7 = chks(6)
        chk8 = chks(7)
        chk9 = chks(8)
        chk10 = chks(9)
        lblDesc1 = lbls(0)
        lblDesc2 = lbls(1)
        lblDesc3 = lbls(2)
        lblDesc4 = lbls(3)
        lblDesc5 = lbls(4)
        lblDesc6 = lbls(5)
        lblDesc7 = lbls(6)
        lblDesc8 = lbls(7)
        lblDesc9 = lbls(8)
        lblDesc10 = lbls(9)

        pnlProgress = New Panel()
        pnlProgress.Location = New System.Drawing.Point(0, 375)
        pnlProgress.Size = New System.Drawing.Size(650, 80)
        pnlProgress.Padding = New Padding(20, 5, 20, 5)

        lblProgress = New Label()
        lblProgress.Text = "준비 중..."
        lblProgress.Font = New System.Drawing.Font("맑은 고딕", 10.0!)
        lblProgress.AutoSize = True
        lblProgress.Location = New System.Drawing.Point(20, 5)

        progressBar = New ProgressBar()
        progressBar.Location = New System.Drawing.Point(20, 28)
        progressBar.Size = New System.Drawing.Size(610, 22)
        progressBar.Minimum = 0
        progressBar.Maximum = 100
        progressBar.Value = 0

        lblCount = New Label()
        lblCount.Text = "성공: 0 / 실패: 0 / 총 0"
        lblCount.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        lblCount.ForeColor = System.Drawing.Color.FromArgb(100, 110, 120)
        lblCount.AutoSize = True
        lblCount.Location = New System.Drawing.Point(20, 55)

        pnlProgress.Controls.Add(lblProgress)
        pnlProgress.Controls.Add(progressBar)
        pnlProgress.Controls.Add(lblCount)

        txtLog = New TextBox()
        txtLog.Multiline = True
        txtLog.ReadOnly = True
        txtLog.ScrollBars = ScrollBars.Vertical
        txtLog.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        txtLog.BackColor = clrLogBg
        txtLog.Location = New System.Drawing.Point(0, 455)
        txtLog.Size = New System.Drawing.Size(650, 165)
        txtLog.Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right

        pnlBottom = New Panel()
        pnlBottom.Dock = DockStyle.Bottom
        pnlBottom.Height = 50
        pnlBottom.BackColor = System.Drawing.Color.FromArgb(245, 245, 248)

        btnRun = New Button()
        btnRun.Text = "실행"
        btnRun.Size = New System.Drawing.Size(120, 35)
        btnRun.Location = New System.Drawing.Point(220, 8)
        btnRun.BackColor = clrDeepBlue
        btnRun.ForeColor = System.Drawing.Color.White
        btnRun.FlatStyle = FlatStyle.Flat
        btnRun.FlatAppearance.BorderSize = 0
        btnRun.Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
        btnRun.TextAlign = ContentAlignment.MiddleCenter
        btnRun.Cursor = Cursors.Hand

        btnSelectAll = New Button()
        btnSelectAll.Text = "전체선택"
        btnSelectAll.Size = New System.Drawing.Size(90, 35)
        btnSelectAll.Location = New System.Drawing.Point(btnRun.Right + 8, 8)
        btnSelectAll.FlatStyle = FlatStyle.Flat
        btnSelectAll.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 200, 205)
        btnSelectAll.BackColor = System.Drawing.Color.White
        btnSelectAll.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        btnSelectAll.TextAlign = ContentAlignment.MiddleCenter
        btnSelectAll.Cursor = Cursors.Hand

        btnDeselectAll = New Button()
        btnDeselectAll.Text = "전체해제"
        btnDeselectAll.Size = New System.Drawing.Size(90, 35)
        btnDeselectAll.Location = New System.Drawing.Point(btnSelectAll.Right + 8, 8)
        btnDeselectAll.FlatStyle = FlatStyle.Flat
        btnDeselectAll.FlatAppearance.BorderColor = System.Drawing.Color.FromArgb(200, 200, 205)
        btnDeselectAll.BackColor = System.Drawing.Color.White
        btnDeselectAll.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        btnDeselectAll.TextAlign = ContentAlignment.MiddleCenter
        btnDeselectAll.Cursor = Cursors.Hand

        btnClose = New Button()
        btnClose.Text = "닫기"
        btnClose.Size = New System.Drawing.Size(90, 35)
        btnClose.Location = New System.Drawing.Point(btnDeselectAll.Right + 8, 8)
        btnClose.BackColor = clrSoftGray
        btnClose.ForeColor = System.Drawing.Color.White
        btnClose.FlatStyle = FlatStyle.Flat
        btnClose.FlatAppearance.BorderSize = 0
        btnClose.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        btnClose.TextAlign = ContentAlignment.MiddleCenter
        btnClose.Cursor = Cursors.Hand

        pnlBottom.Controls.Add(btnRun)
        pnlBottom.Controls.Add(btnSelectAll)
        pnlBottom.Controls.Add(btnDeselectAll)
        pnlBottom.Controls.Add(btnClose)

        Me.Controls.Add(txtLog)
        Me.Controls.Add(pnlProgress)
        Me.Controls.Add(pnlCheckArea)
        Me.Controls.Add(pnlPath)
        Me.Controls.Add(pnlHeader)
        Me.Controls.Add(pnlBottom)

        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
End Class
End Namespace
