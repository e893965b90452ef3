Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread

Namespace Forms
Partial Class EduCurriculumEditForm

    ' 과목 탭 (코드, 글자) — 화면 순서대로
    Private Shared ReadOnly 탭글자 As String()() = {
        New String() {"국", "국 어"}, New String() {"수", "수 학"}, New String() {"바", "바른생활"}, New String() {"슬", "슬기로운생활"},
        New String() {"즐", "즐거운생활"}, New String() {"통", "통 합"}, New String() {"사", "사 회"}, New String() {"도", "도 덕"},
        New String() {"과", "과 학"}, New String() {"실", "실 과"}, New String() {"체", "체 육"}, New String() {"음", "음 악"},
        New String() {"미", "미 술"}, New String() {"영", "영 어"}, New String() {"학", "학교자율"}, New String() {"종", "창체종합"},
        New String() {"창", "창 체"}, New String() {"자", "자 율"}, New String() {"동", "동아리"}, New String() {"봉", "봉 사"},
        New String() {"진", "진 로"}, New String() {"입", "입학초기"}, New String() {"안", "안 전"}, New String() {"환", "환 경"},
        New String() {"독", "독 서"}, New String() {"인", "인 성"}, New String() {"정", "정 보"}, New String() {"보", "보 건"},
        New String() {"한", "한 자"}, New String() {"외", "외국어"}, New String() {"문", "문 화"}, New String() {"기", "기 타"}
    }

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        undoTimer = New Timer(components)
        Dim blue As Color = Color.FromArgb(47, 111, 180)
        Dim 단추 = Function(text As String, w As Integer, tag As String) As SimpleButton
                     Dim b As New SimpleButton() With {.Text = text, .Size = New Size(w, 32), .Tag = tag, .Cursor = Cursors.Hand}
                     b.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                     b.Appearance.BackColor = Color.White : b.Appearance.ForeColor = blue
                     b.Appearance.Options.UseFont = True : b.Appearance.Options.UseBackColor = True : b.Appearance.Options.UseForeColor = True
                     b.Appearance.Options.UseTextOptions = True
                     b.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                     Return b
                 End Function

        ' ── 머리줄: 과목 제목 · 학년/학기 · 학기 단추 · 새창 ──
        headerPanel = New Panel() With {.Dock = DockStyle.Top, .Height = 58, .BackColor = EasyEduColors.HeaderBg, .Name = "headerPanel"}
        headerLabel = New Label() With {.AutoSize = False, .Location = New Point(16, 0), .Size = New Size(230, 58), .Name = "headerLabel",
            .Font = New Font("맑은 고딕", 16.0F, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.Transparent,
            .TextAlign = ContentAlignment.MiddleLeft, .Text = "교육과정 편집"}
        lblClassInfo = New Label() With {.AutoSize = False, .Location = New Point(250, 0), .Size = New Size(150, 58), .Name = "lblClassInfo",
            .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold), .ForeColor = Color.White, .BackColor = Color.Transparent,
            .TextAlign = ContentAlignment.MiddleLeft}
        btn1학기 = 단추("1학기", 76, "1학기") : btn1학기.Location = New Point(410, 13) : btn1학기.Name = "btn1학기"
        btn2학기 = 단추("2학기", 76, "2학기") : btn2학기.Location = New Point(494, 13) : btn2학기.Name = "btn2학기"
        btn연간 = 단추("연간", 84, "연간") : btn연간.Location = New Point(578, 13) : btn연간.Name = "btn연간"
        btn새창 = 단추("새창", 76, "") : btn새창.Location = New Point(670, 13) : btn새창.Name = "btn새창"
        btn다른학교자료 = 단추("다른학교 자료", 110, "") : btn다른학교자료.Name = "btn다른학교자료"
        headerPanel.Controls.AddRange(New Control() {headerLabel, lblClassInfo, btn1학기, btn2학기, btn연간, btn새창, btn다른학교자료})

        ' ── 과목 탭 ──
        subjectTabPanel = New FlowLayoutPanel() With {.Dock = DockStyle.Top, .Height = 42, .WrapContents = False, .AutoScroll = False,
            .BackColor = Color.FromArgb(244, 247, 250), .Padding = New Padding(12, 5, 12, 3), .Name = "subjectTabPanel"}
        For Each t In 탭글자
            Dim b As New SimpleButton() With {.Text = t(1), .Tag = t(0), .Size = New Size(60, 32), .Margin = New Padding(0, 0, 4, 0),
                                              .Cursor = Cursors.Hand, .Name = "tab" & t(0)}
            b.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            b.Appearance.Options.UseFont = True
            b.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            subjectTabPanel.Controls.Add(b)
            Select Case t(0)
                Case "국" : tab국 = b
                Case "수" : tab수 = b
                Case "바" : tab바 = b
                Case "슬" : tab슬 = b
                Case "즐" : tab즐 = b
                Case "통" : tab통 = b
                Case "사" : tab사 = b
                Case "도" : tab도 = b
                Case "과" : tab과 = b
                Case "실" : tab실 = b
                Case "체" : tab체 = b
                Case "음" : tab음 = b
                Case "미" : tab미 = b
                Case "영" : tab영 = b
                Case "학" : tab학 = b
                Case "종" : tab종 = b
                Case "창" : tab창 = b
                Case "자" : tab자 = b
                Case "동" : tab동 = b
                Case "봉" : tab봉 = b
                Case "진" : tab진 = b
                Case "입" : tab입 = b
                Case "안" : tab안 = b
                Case "환" : tab환 = b
                Case "독" : tab독 = b
                Case "인" : tab인 = b
                Case "정" : tab정 = b
                Case "보" : tab보 = b
                Case "한" : tab한 = b
                Case "외" : tab외 = b
                Case "문" : tab문 = b
                Case "기" : tab기 = b
            End Select
        Next

        ' ── 출판사 줄 ──
        publisherPanel = New FlowLayoutPanel() With {.Dock = DockStyle.Top, .Height = 38, .WrapContents = False, .Name = "publisherPanel",
            .BackColor = Color.FromArgb(252, 250, 240), .Padding = New Padding(15, 4, 15, 4)}
        lblPublisherLabel = New Label() With {.AutoSize = True, .Text = "출판사 자료:", .Margin = New Padding(0, 7, 8, 0),
            .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(80, 80, 80), .Name = "lblPublisherLabel"}
        btnPubBasic = 단추("기본", 70, "기본") : btnPubBasic.Size = New Size(70, 28) : btnPubBasic.Name = "btnPubBasic"
        lblPubNotice = New Label() With {.AutoSize = True, .Margin = New Padding(8, 7, 0, 0), .Name = "lblPubNotice",
            .Font = New Font("맑은 고딕", 9.0F), .ForeColor = Color.FromArgb(150, 110, 40), .Text = "검인정 출판사를 고르면 샘플 자료를 받을 수 있습니다."}
        publisherPanel.Controls.AddRange(New Control() {lblPublisherLabel, btnPubBasic, lblPubNotice})

        ' ── 정보 줄 · 겹침 알림 띠 ──
        infoPanel = New Panel() With {.Dock = DockStyle.Top, .Height = 28, .BackColor = Color.FromArgb(240, 245, 252), .Name = "infoPanel"}
        lblInfo = New Label() With {.Dock = DockStyle.Fill, .Padding = New Padding(15, 0, 0, 0), .TextAlign = ContentAlignment.MiddleLeft,
            .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(41, 80, 140), .Name = "lblInfo",
            .Text = "기준시수: -    편성시수: -    입력차시: -"}
        infoPanel.Controls.Add(lblInfo)
        겹침배너Panel = New Panel() With {.Dock = DockStyle.Top, .Height = 30, .BackColor = Color.FromArgb(255, 236, 214), .Visible = False, .Name = "겹침배너Panel"}
        lbl겹침배너 = New Label() With {.Dock = DockStyle.Fill, .Padding = New Padding(15, 0, 0, 0), .TextAlign = ContentAlignment.MiddleLeft,
            .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold), .ForeColor = Color.FromArgb(170, 70, 20), .Name = "lbl겹침배너"}
        btn겹침자세히 = New Button() With {.Dock = DockStyle.Right, .Width = 90, .Text = "자세히", .FlatStyle = FlatStyle.Flat, .Name = "btn겹침자세히"}
        겹침배너Panel.Controls.Add(lbl겹침배너) : 겹침배너Panel.Controls.Add(btn겹침자세히)

        ' ── 표 ──
        fpSpread = New FpSpread() With {.Dock = DockStyle.Fill, .Name = "fpSpread"}
        fpHelper = New FpSpread() With {.Visible = False, .Size = New Size(0, 0), .Name = "fpHelper"}

        ' ── 아래 단추 줄 (SetupFloatingToolbar 가 도구 줄로 다시 배치한다) ──
        buttonPanel = New Panel() With {.Dock = DockStyle.Bottom, .Height = 50, .BackColor = Color.FromArgb(244, 247, 250), .Name = "buttonPanel"}
        btnFontDown = 단추("가-", 56, "") : btnFontUp = 단추("가+", 56, "")
        btn입력 = 단추("입력", 104, "") : btn삭제 = 단추("삭제", 80, "")
        btn위로 = 단추("▲ 위로", 104, "") : btn아래로 = 단추("▼ 아래로", 110, "")
        btn증배 = 단추("시수증배", 104, "") : btn감축 = 단추("시수감축", 104, "")
        btn고정시간 = 단추("고정시간", 96, "") : btn고정해제 = 단추("고정해제", 96, "") : btn고정보기 = 단추("고정보기", 96, "")
        btn저장적용 = 단추("저장 및 적용", 128, "")
        btn되살리기 = 단추("◀", 40, "") : btn되살리기우 = 단추("▶", 40, "")
        lbl자료복원 = New Label() With {.AutoSize = True, .Text = "자료복원 ▾", .Name = "lbl자료복원"}
        btn검인정설정 = 단추("검인정 설정", 112, "")
        btn연간시간표 = 단추("연간시간표", 100, "") : btn학년행사 = 단추("학년행사", 90, "")
        btn업무부서 = 단추("업무부서", 90, "") : btn차시사이트 = 단추("차시사이트", 96, "")
        btn관련영역현황 = 단추("관련영역현황", 112, "") : btnSs7가져오기 = 단추("ss7 가져오기", 110, "")
        btn닫기 = 단추("닫기", 80, "")
        chk축소 = New CheckBox() With {.AutoSize = True, .Text = "축소보기", .Name = "chk축소"}
        buttonPanel.Controls.AddRange(New Control() {btn검인정설정, btn되살리기, btn되살리기우, lbl자료복원, chk축소, btn학년행사, btn연간시간표,
                                                     btn관련영역현황, btn업무부서, btn차시사이트, btnSs7가져오기, btn닫기})

        ' ── 바닥줄 ──
        footerPanel = New Panel() With {.Dock = DockStyle.Bottom, .Height = 26, .BackColor = Color.FromArgb(44, 62, 80), .Name = "footerPanel"}
        footerLabel = New Label() With {.Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleLeft, .Name = "footerLabel",
            .Font = New Font("맑은 고딕", 8.25F), .ForeColor = Color.FromArgb(180, 195, 215), .Text = "  EASYEDU 교육과정 2026  |  교육과정 편집"}
        footerPanel.Controls.Add(footerLabel)

        ' ── 폼 ──
        SuspendLayout()
        AutoScaleMode = AutoScaleMode.None
        BackColor = Color.White
        ClientSize = New Size(1500, 860)
        Font = New Font("맑은 고딕", 9.0F)
        KeyPreview = True
        StartPosition = FormStartPosition.CenterScreen
        Name = "EduCurriculumEditForm"
        Text = "EASYEDU 교육과정 2026 - 교육과정 편집"
        Controls.Add(fpSpread)
        Controls.Add(fpHelper)
        Controls.Add(buttonPanel)
        Controls.Add(footerPanel)
        Controls.Add(겹침배너Panel)
        Controls.Add(infoPanel)
        Controls.Add(publisherPanel)
        Controls.Add(subjectTabPanel)
        Controls.Add(headerPanel)
        ResumeLayout(False)
    End Sub

End Class
End Namespace
