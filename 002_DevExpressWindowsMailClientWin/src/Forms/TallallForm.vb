' Builds a class's teaching-progress table in a FarPoint spread grid for one grade, class,
' semester and subject. It pairs the dated periods of the yearly timetable with curriculum rows
' read from the database. Subject buttons, the grade and semester combos, and F5/F6 all lead to
' LoadSubjectData, which reopens a template sheet and rewrites it from currentSubject, thak, tban,
' hakki and tyear. The preview path (Show진도표미리보기 → BuildTallallPreview → Build양식조각목록) reads the
' loaded grid back into HTML fragments per layout, switching currentSubject and reloading as it
' goes, so callers save and restore the subject around it. Specialist and non-subject period maps
' are cached per grade and overlaid on matching rows. Shared Run* functions drive a hidden
' instance of the form and return comparison text.
Imports System.Text
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing.Drawing2D

Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
Partial Public Class TallallForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Windows DWM call used by the constructor to recolor the title bar; the value is passed by
    ''' reference with a size of 4 because it is an Integer.
    ''' </summary>
    <Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    ' -------------------- 논리 변수 --------------------
    Private thak As Integer = 1   ' 학년
    ''' <summary>
    ''' Class number; like thak it is raised to at least 1 from AppSettings in the constructor and
    ''' is passed to every database read, the exporters and the titles.
    ''' </summary>
    Private tban As Integer = 1   ' 학급
    ''' <summary>
    ''' Semester text, set from the semester combo's EditValue; it is passed as-is to the timetable
    ''' and curriculum readers and the exporters.
    ''' </summary>
    Private hakki As String = "1학기"  ' 학기
    ''' <summary>
    ''' School year as text; LoadSubjectData converts it with Val for the specialist map and uses
    ''' the current calendar year when it is empty.
    ''' </summary>
    Private tyear As String = AppSettings.gYear
    ''' <summary>
    ''' Root folder under which the grid templates and the preview HTML temp file are resolved.
    ''' </summary>
    Private ReadOnly basePath As String = AppSettings.GetBasePath()

    ' ========= 진도표 양식 목록 (코드, 이름) =========
    Private Shared ReadOnly 진도양식목록 As Tuple(Of String, String)() = New Tuple(Of String, String)() _
    {
        Tuple.Create("t1", "진도표"),
        Tuple.Create("tp", "평가계획 포함"),
        Tuple.Create("th", "성취기준 포함"),
        Tuple.Create("ts", "간단(차시 누계)"),
        Tuple.Create("tm", "월간계획")
    }
    ''' <summary>
    ''' One-character subject code that decides which template opens, which timetable codes are
    ''' collected, which curriculum is read and which columns the layouts read; preview and bulk
    ''' export overwrite it while they run.
    ''' </summary>
    Private currentSubject As String = "창"   ' 현재 선택된 과목 코드
    ''' <summary>
    ''' Display name paired with currentSubject for titles, labels and fragment headings; every path
    ''' that changes the code sets this too.
    ''' </summary>
    Private currentSubjectName As String = "창의적체험활동(종합)"
    ''' <summary>
    ''' Keyed by "date|period" (see rowKey in LoadSubjectData); Nothing means not yet loaded. The
    ''' grade combo clears it so the next load rereads it for the new grade.
    ''' </summary>
    Private _jdMap150 As Dictionary(Of String, Tuple(Of String, String)) = Nothing    ' 전담시각맵 (지연로드)
    ''' <summary>
    ''' Same key form as _jdMap150; when both maps hold a key, this one wins in LoadSubjectData.
    ''' </summary>
    Private _bigyoMap150 As Dictionary(Of String, Tuple(Of String, String, String)) = Nothing ' 비교과시각맵 (지연로드)
    ''' <summary>
    ''' Chooses one of the four looks in SetBtnActive/SetBtnInactive and whether
    ''' CreateSubjectButtons gives buttons rounded corners; the constructor sets 1 and no other
    ''' shown code changes it.
    ''' </summary>
    Private btnStyle As Integer = 1        ' 버튼 스타일 (1~4)
    ''' <summary>
    ''' OnSubjectBtnClick uses this to reset the previous button's look; CreateSubjectButtons sets
    ''' it again whenever the buttons are recreated.
    ''' </summary>
    Private activeSubjectBtn As SimpleButton = Nothing  ' 현재 선택된 버튼

    ' 파란색 상수
    Private ReadOnly clrBlue As Color = Color.FromArgb(41, 171, 226)

    ' 전과목 로드 중 여부 — true면 양식조각이 과목명을 제목으로 붙임
    Private _building전과목 As Boolean = False

    ' 필수 생성자
    Public Sub New()
        InitializeComponent()

        ' 앱 아이콘 적용
        Try
            ' The icon is matched by suffix among embedded resource names because the full name
            ' carries a namespace prefix; the first match wins, and any failure leaves the default
            ' icon.
            Dim asm = Reflection.Assembly.GetExecutingAssembly()
            For Each resName In asm.GetManifestResourceNames()
                If resName.EndsWith("LanleNix.ico") Then
                    Using stream = asm.GetManifestResourceStream(resName)
                        Me.Icon = New Icon(stream)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try

        ' Sets the caption color from LanleNixColors, then the caption text color from dw; if the
        ' DWM call fails, the exception is ignored and the standard frame stays.
        Try
            ' 타이틀바 제목/버튼 글자색 변경 (DWM 캡션색)
            DwmSetWindowAttribute(Handle, 35, LanleNixColors.HeaderCaptionRef, 4)
            Dim dw As Integer = 16777215  ' 흰색
            DwmSetWindowAttribute(Handle, 36, dw, 4)
        Catch
        End Try

        ' Grade and class come from application settings; Math.Max turns 0 or negatives into 1 so
        ' the combo index thak - 1 below is not negative.
        thak = Math.Max(1, AppSettings.gHaknyun)
        tban = Math.Max(1, AppSettings.gBan)

        ' 키보드 프리뷰
        Me.KeyPreview = True
        ' KeyPreview lets the form see F5/F6 before the focused control, such as the grid, handles
        ' them.
        AddHandler Me.KeyDown, AddressOf OnFormKeyDown

        ' 과목 버튼 생성
        btnStyle = 1
        ' The buttons must exist before LoadSubjectData runs, because building them can change
        ' currentSubject when it is not in this grade's list.
        CreateSubjectButtons()

        ' 학년 콤보박스
        Dim cboGrade As New ComboBoxEdit()
        ' The grade combo is built in code and added to checkPanel; its text editor is hidden, so
        ' a grade can be chosen only from the list.
        cboGrade.Location = New Point(10, 11)
        cboGrade.Size = New Size(70, 28)
        cboGrade.Properties.TextEditStyle = TextEditStyles.HideTextEditor
        cboGrade.Properties.Items.AddRange(New String() _
            {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"})
        ' The index is set before the handler is attached, so this initial selection does not
        ' trigger a reload.
        cboGrade.SelectedIndex = thak - 1
        ' On a grade change, both period maps are cleared so LoadSubjectData rereads them, the
        ' buttons are rebuilt for the new grade's subject list, and the grid is reloaded.
        AddHandler cboGrade.SelectedIndexChanged, Sub()
                                                      thak = cboGrade.SelectedIndex + 1
                                                      _jdMap150 = Nothing : _bigyoMap150 = Nothing
                                                      CreateSubjectButtons()
                                                      LoadSubjectData()
                                                  End Sub
        checkPanel.Controls.Add(cboGrade)

        ' 학기 콤보박스 이동
        cboSemester.Location = New Point(85, 11)
        ' As with the grade combo, SelectedIndex is set before AddHandler, so construction does
        ' not cause an extra load.
        cboSemester.Properties.Items.AddRange(New String() {"1학기", "2학기"})
        cboSemester.SelectedIndex = 0
        ' hakki takes the combo text ("1학기" or "2학기"), the same form as the value set at startup.
        AddHandler cboSemester.SelectedIndexChanged, Sub()
                                                         hakki = CStr(cboSemester.EditValue)
                                                         LoadSubjectData()
                                                     End Sub
        ' The confirm button is hidden; CreateSubjectButtons and the Shown handler skip it when
        ' handling the panel's buttons.
        btnConfirm.Visible = False

        ' UpdateInfo and the first LoadSubjectData run before the window is shown, so the grid is
        ' already filled when it first appears.
        hakki = "1학기"
        UpdateInfo()
        LoadSubjectData()

        ' 검증 전용: 환경변수 LANLENIX_TALL_DUMP=1 이면 창 열림 직후 그리드 내용을 파일로 덤프 후 닫기
        If Environment.GetEnvironmentVariable("LANLENIX_TALL_DUMP") = "1" Then
            ' Verification mode: on Shown, BeginInvoke queues the dump so it runs after the show
            ' has been processed; the form closes in Finally whether or not the dump succeeds, and
            ' any exception is appended to the same log file.
            AddHandler Me.Shown, Sub()
                                     Me.BeginInvoke(New MethodInvoker(Sub()
                                                                          Try
                                                                              DumpForVerify()
                                                                          Catch ex As Exception
                                                                              Try
                                                                                  IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tallall_verify.log"), "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                                              Catch
                                                                              End Try
                                                                          Finally
                                                                              Me.Close()
                                                                          End Try
                                                                      End Sub))
                                 End Sub
        End If
        ' 체크패널 컨트롤 세로 가운데 정렬
        AddHandler Me.Shown, Sub()
                                 ' Centers each button vertically in the panel; for example, a
                                 ' client height of 33 and a button height of 23 give Top = 5. The
                                 ' hidden confirm button is not moved.
                                 For Each ctrl As Control In checkPanel.Controls
                                     If TypeOf ctrl Is SimpleButton AndAlso ctrl IsNot btnConfirm Then ctrl.Top = CInt((checkPanel.ClientSize.Height - ctrl.Height) / 2)
                                 Next
                                 ' Only the semester combo is recentered; the grade combo keeps
                                 ' its fixed Top of 11.
                                 cboSemester.Top = CInt((checkPanel.ClientSize.Height - cboSemester.Height) / 2)
                             End Sub
        ' 창 모서리 드래그로 크기조절
        DevExpress.WindowsMailClient.Win.Utils.ResizeGripHelper.AddResizeGrip(Me, Me.footerPanel)
    End Sub

    ' -------------------- 과목 선택 버튼 --------------------
    Private Sub CreateSubjectButtons()
        ' 기존 과목 버튼 제거
        Dim toRemove As New List(Of Control)
        ' Removes every SimpleButton except btnConfirm, so both subject and tool buttons are
        ' recreated below; the combos are other control types and stay in the panel.
        For Each ctrl As Control In checkPanel.Controls
            If TypeOf ctrl Is SimpleButton AndAlso ctrl IsNot btnConfirm Then toRemove.Add(ctrl)
        Next
        For Each ctrl In toRemove
            checkPanel.Controls.Remove(ctrl)
        Next

        ' 학년별 과목 목록: (과목코드, 표시 이름)
        ' 1~2학년:  국어 바생 슬생 즐생 통합 창체(종합) 학교자율
        ' 3~4학년:  국어 사회 도덕 수학 과학 체육 음악 미술 영어 창체(종합) 학교자율
        ' 5~6학년:  국어 사회 도덕 수학 과학 실과 체육 음악 미술 영어 창체(종합) 학교자율
        Dim subjects As String()()
        ' These arrays hold the same codes and names as SubjectListFor, which preview, bulk export
        ' and the Run* checks use; if only one is changed, the buttons and those lists disagree.
        If thak < 3 Then
            subjects = New String()() {
                New String() {"국", "국어"},
                New String() {"바", "바생"},
                New String() {"슬", "슬생"},
                New String() {"즐", "즐생"},
                New String() {"통", "통합"},
                New String() {"창", "창체(종합)"},
                New String() {"학", "학교자율"}}
        ElseIf thak < 5 Then
            subjects = New String()() {
                New String() {"국", "국어"},
                New String() {"사", "사회"},
                New String() {"도", "도덕"},
                New String() {"수", "수학"},
                New String() {"과", "과학"},
                New String() {"체", "체육"},
                New String() {"음", "음악"},
                New String() {"미", "미술"},
                New String() {"영", "영어"},
                New String() {"창", "창체(종합)"},
                New String() {"학", "학교자율"}}
        Else
            subjects = New String()() {
                New String() {"국", "국어"},
                New String() {"사", "사회"},
                New String() {"도", "도덕"},
                New String() {"수", "수학"},
                New String() {"과", "과학"},
                New String() {"실", "실과"},
                New String() {"체", "체육"},
                New String() {"음", "음악"},
                New String() {"미", "미술"},
                New String() {"영", "영어"},
                New String() {"창", "창체(종합)"},
                New String() {"학", "학교자율"}}
        End If

        ' Cleared so the loop can tell whether currentSubject appears in this grade's list.
        activeSubjectBtn = Nothing
        ' Subject buttons start at x = 175, to the right of the grade combo (x 10–80) and the
        ' semester combo placed at x 85.
        Dim x As Integer = 175

        For Each s In subjects
            Dim btn As New SimpleButton()
            btn.Text = s(1)
            btn.Tag = s(0)
            btn.Font = New Font("맑은 고딕", 8.5F)
            ' Width grows with text length and has a floor of 55: "국어" (2 characters) gives 42,
            ' raised to 55; "창체(종합)" (6 characters) gives 90.
            Dim w As Integer = Math.Max(55, btn.Text.Length * 12 + 18)
            Dim h As Integer = 23
            btn.Size = New Size(w, h)
            btn.Location = New Point(x, 5)
            btn.Cursor = System.Windows.Forms.Cursors.Hand

            ' 둥근 모서리 (Style 3)
            If btnStyle = 3 Then
                ' Style 3 clips the button to a rounded rectangle made of four 90° arcs of radius
                ' 8, one per corner, traced clockwise from the top-left.
                Dim path As New GraphicsPath()
                Dim r As Integer = 8
                path.AddArc(0, 0, r * 2, r * 2, 180, 90)
                path.AddArc(w - r * 2, 0, r * 2, r * 2, 270, 90)
                path.AddArc(w - r * 2, h - r * 2, r * 2, r * 2, 0, 90)
                path.AddArc(0, h - r * 2, r * 2, r * 2, 90, 90)
                path.CloseFigure()
                btn.Region = New Region(path)
            End If

            ' Every button gets the inactive look first; the one whose Tag equals currentSubject
            ' is then switched to active and remembered.
            SetBtnInactive(btn)
            If s(0) = currentSubject Then
                SetBtnActive(btn)
                activeSubjectBtn = btn
            End If

            AddHandler btn.Click, AddressOf OnSubjectBtnClick
            checkPanel.Controls.Add(btn)
            ' Each button starts 6 px after the previous one; x carries on into the tool-button
            ' row below.
            x += w + 6
        Next

        ' 현재 과목이 목록에 없으면 첫 과목 버튼을 선택
        If activeSubjectBtn Is Nothing Then
            ' Used when a grade change removed the current subject (for example "바" after
            ' switching to grade 3): the first subject button added, 국어, becomes current. Only the
            ' code and name change here; the caller reloads the grid.
            For Each c As Control In checkPanel.Controls
                Dim b = TryCast(c, SimpleButton)
                If b IsNot Nothing AndAlso b IsNot btnConfirm Then
                    SetBtnActive(b) : activeSubjectBtn = b
                    currentSubject = CStr(b.Tag) : currentSubjectName = b.Text
                    Exit For
                End If
            Next
        End If

        ' 툴바 버튼: HWP(현재), 전과목HWP, 시수표
        x += 20
        ' Tool buttons start 20 px after the last subject button; their Tag has a "tool_" prefix,
        ' so it cannot equal a one-character subject code.
        Dim toolBtns As String()() = {
            New String() {"HWP(F5)", "hwp"},
            New String() {"전과목HWP(F6)", "allhwp"},
            New String() {"시수표", "sisu"}
        }
        For Each tb In toolBtns
            Dim btn As New SimpleButton()
            btn.Text = tb(0)
            btn.Tag = "tool_" & tb(1)
            btn.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
            ' Bold tool buttons use a wider formula with a floor of 70: "전과목HWP(F6)" (10
            ' characters) gives 130, and "시수표" gives 53, raised to 70.
            Dim w As Integer = Math.Max(70, btn.Text.Length * 11 + 20)
            btn.Size = New Size(w, 23)
            btn.Location = New Point(x, 5)
            btn.Cursor = System.Windows.Forms.Cursors.Hand
            btn.Appearance.BackColor = If(tb(1) = "hwp", clrBlue, Color.FromArgb(30, 145, 200))
            btn.Appearance.ForeColor = Color.White
            btn.Appearance.Options.UseBackColor = True
            btn.Appearance.Options.UseForeColor = True
            btn.AppearanceHovered.BackColor = Color.FromArgb(20, 120, 170)
            btn.AppearanceHovered.ForeColor = Color.White
            btn.AppearanceHovered.Options.UseBackColor = True
            btn.AppearanceHovered.Options.UseForeColor = True
            btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            Select Case tb(1)
                ' The first tool button goes directly to OutputHubForm with the current grade,
                ' class and semester, while F5 goes through Show진도표미리보기.
                Case "hwp" : AddHandler btn.Click, Sub() OutputHubForm.문서로열기(Me, "jd_gwamok", "", thak, tban, hakki, "")
                Case "allhwp" : AddHandler btn.Click, AddressOf OnHwpExportAll
                Case "sisu" : AddHandler btn.Click, AddressOf OnSisupyo
            End Select
            checkPanel.Controls.Add(btn)
            x += w + 6
        Next

    End Sub

    ''' <summary>
    ''' Applies the selected look for btnStyle. Styles 1, 3 and 4 use a blue fill with white text
    ''' and differ in border style (style 3 also gets its rounded region at creation); style 2 uses
    ''' blue text and outline on white.
    ''' </summary>
    Private Sub SetBtnActive(btn As SimpleButton)
        Select Case btnStyle
            Case 1  ' 파란 배경 + 흰 글자
                btn.Appearance.BackColor = clrBlue
                btn.Appearance.ForeColor = Color.White
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            Case 2  ' 흰 배경 + 파란 테두리/글자
                btn.Appearance.BackColor = Color.White
                btn.Appearance.ForeColor = clrBlue
                btn.Appearance.BorderColor = clrBlue
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.Appearance.Options.UseBorderColor = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
            Case 3  ' 둥근 + 파란 배경 + 흰 글자
                btn.Appearance.BackColor = clrBlue
                btn.Appearance.ForeColor = Color.White
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            Case 4  ' 파란 배경 + 흰 글자 (기본 테두리)
                btn.Appearance.BackColor = clrBlue
                btn.Appearance.ForeColor = Color.White
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
        End Select
    End Sub

    ''' <summary>
    ''' Counterpart of SetBtnActive for the same btnStyle. Styles 1–3 also set hover colors so an
    ''' inactive button shows a blue look under the mouse; style 4 turns off the custom colors and
    ''' uses the skin.
    ''' </summary>
    Private Sub SetBtnInactive(btn As SimpleButton)
        Select Case btnStyle
            Case 1  ' 연한 회색 배경 + 짙은 글자
                btn.Appearance.BackColor = Color.FromArgb(235, 238, 242)
                btn.Appearance.ForeColor = Color.FromArgb(50, 50, 50)
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.AppearanceHovered.BackColor = clrBlue
                btn.AppearanceHovered.ForeColor = Color.White
                btn.AppearanceHovered.Options.UseBackColor = True
                btn.AppearanceHovered.Options.UseForeColor = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            Case 2  ' 흰 배경 + 연한 테두리 + 짙은 글자
                btn.Appearance.BackColor = Color.White
                btn.Appearance.ForeColor = Color.FromArgb(80, 80, 80)
                btn.Appearance.BorderColor = Color.FromArgb(190, 195, 200)
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.Appearance.Options.UseBorderColor = True
                btn.AppearanceHovered.BackColor = Color.FromArgb(230, 245, 255)
                btn.AppearanceHovered.ForeColor = clrBlue
                btn.AppearanceHovered.BorderColor = clrBlue
                btn.AppearanceHovered.Options.UseBackColor = True
                btn.AppearanceHovered.Options.UseForeColor = True
                btn.AppearanceHovered.Options.UseBorderColor = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
            Case 3  ' 둥근 + 연한 회색 배경 + 짙은 글자
                btn.Appearance.BackColor = Color.FromArgb(235, 238, 242)
                btn.Appearance.ForeColor = Color.FromArgb(50, 50, 50)
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.AppearanceHovered.BackColor = clrBlue
                btn.AppearanceHovered.ForeColor = Color.White
                btn.AppearanceHovered.Options.UseBackColor = True
                btn.AppearanceHovered.Options.UseForeColor = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            Case 4  ' 기본 모양
                btn.Appearance.Options.UseBackColor = False
                btn.Appearance.Options.UseForeColor = False
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.Default
        End Select
    End Sub

    ''' <summary>
    ''' Moves the active look from the previous button to the clicked one, then takes the clicked
    ''' button's Tag and text as the current subject before reloading the grid.
    ''' </summary>
    Private Sub OnSubjectBtnClick(sender As Object, e As EventArgs)
        Dim btn = CType(sender, SimpleButton)
        If activeSubjectBtn IsNot Nothing Then SetBtnInactive(activeSubjectBtn)
        SetBtnActive(btn)
        activeSubjectBtn = btn
        currentSubject = CStr(btn.Tag)
        currentSubjectName = btn.Text
        LoadSubjectData()
    End Sub

    ''' <summary>
    ''' Adds a white toolbar button with blue text to headerPanel; x is an offset from the panel's
    ''' right edge (a negative value places it inside), and the right anchor keeps that distance
    ''' when the form resizes. A Nothing handler leaves it without a click action.
    ''' </summary>
    Private Sub CreateToolBtn(text As String, x As Integer, w As Integer, handler As EventHandler)
        Dim btn As New SimpleButton()
        btn.Text = text
        btn.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        btn.Size = New Size(w, 38)
        btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btn.Location = New Point(headerPanel.Width + x, 11)
        btn.Appearance.BackColor = Color.White
        btn.Appearance.ForeColor = clrBlue
        btn.Appearance.Options.UseBackColor = True
        btn.Appearance.Options.UseForeColor = True
        btn.AppearanceHovered.BackColor = clrBlue
        btn.AppearanceHovered.ForeColor = Color.White
        btn.AppearanceHovered.Options.UseBackColor = True
        btn.AppearanceHovered.Options.UseForeColor = True
        btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        btn.Cursor = System.Windows.Forms.Cursors.Hand
        If handler IsNot Nothing Then AddHandler btn.Click, handler
        headerPanel.Controls.Add(btn)
    End Sub

    ''' <summary>
    ''' Adds a 45×45 button clipped to a circle, placed from headerPanel's right edge like
    ''' CreateToolBtn; the text "HWP" gets a slightly larger font, and "닫기" turns red on hover
    ''' instead of blue.
    ''' </summary>
    Private Sub CreateCircleBtn(text As String, x As Integer, bg As Color, fg As Color, action As Action)
        Dim btn As New SimpleButton()
        btn.Text = text
        btn.Font = New Font("맑은 고딕", If(text = "HWP", 8.5F, 8.0F), FontStyle.Bold)
        btn.Size = New Size(45, 45)
        btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        btn.Location = New Point(headerPanel.Width + x, 8)
        btn.Appearance.BackColor = bg
        btn.Appearance.ForeColor = fg
        btn.Appearance.Options.UseBackColor = True
        btn.Appearance.Options.UseForeColor = True
        btn.AppearanceHovered.BackColor = If(text = "닫기", Color.FromArgb(200, 60, 60), clrBlue)
        btn.AppearanceHovered.ForeColor = Color.White
        btn.AppearanceHovered.Options.UseBackColor = True
        btn.AppearanceHovered.Options.UseForeColor = True
        btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        ' 원형 설정
        Dim path As New GraphicsPath()
        path.AddEllipse(0, 0, 45, 45)
        btn.Region = New Region(path)
        btn.Cursor = System.Windows.Forms.Cursors.Hand
        If action IsNot Nothing Then AddHandler btn.Click, Sub() action()
        headerPanel.Controls.Add(btn)
    End Sub

    Private Sub OnSisupyo(sender As Object, e As EventArgs)
        ' Opens SisupyoForm through 창관리.하나만열기, passing the form type, a factory that creates it,
        ' and this form.
        DevExpress.WindowsMailClient.Win.Utils.창관리.하나만열기(GetType(SisupyoForm), Function() New SisupyoForm(), Me)
    End Sub

    ' -------------------- 키보드 단축키 --------------------
    Private Sub OnFormKeyDown(sender As Object, e As KeyEventArgs)
        ' F5 previews the current subject and F6 previews all subjects; Handled stops the key from
        ' also reaching the focused control.
        Select Case e.KeyCode
            Case Keys.F5
                e.Handled = True
                OnHwpExport()
            Case Keys.F6
                e.Handled = True
                OnHwpExportAll(Nothing, EventArgs.Empty)
        End Select
    End Sub

    Private Sub OnHwpExport()
        ' 출력허브: 과목 선택/양식/운영(미리보기·출력·인쇄) 한 창.
        Show진도표미리보기(currentSubject)
    End Sub

    ' 출력허브로 연다. 미리보기를 만들 수 없으면 바로 HWP로 내보냄.
    Private Sub Show진도표미리보기(defaultTag As String)
        ' Building the preview can switch currentSubject (a chip for another subject, or the
        ' all-subjects pass), so the subject is saved here and restored when the preview window
        ' closes.
        Dim savedSubject = currentSubject, savedName = currentSubjectName
        Dim handover = BuildTallallPreview(defaultTag)
        ' An empty result means no preview could be built (no grid, no rows, or an exception), so
        ' the current subject is exported at once without a preview window.
        If handover = "" Then
            Dim ex = New DevExpress.WindowsMailClient.Win.Modules.Tallall.TallallHwpExporter(basePath, thak, tban, hakki, tyear)
            ex.ExportSingleSubject(fpResult, currentSubject, currentSubjectName)
            Return
        End If

        Dim dlg = New OutputPreviewForm()
        ' handover is the HTML file path, and defaultTag is the chip selection it was built for.
        dlg.Setup(CStr(thak) & "학년 " & CStr(tban) & "반 진도표", handover, defaultTag)
        dlg.DocKind = "tallall" : dlg.DocGrade = thak : dlg.DocBan = tban
        ' 태그 = "과목코드.양식"
        dlg.MakeHtml = Function(tag As String) BuildTallallPreview(If(tag = "", currentSubject, tag))
        ' HWP 출력: 단일과목(tag 과목코드) 또는 전과목("all").
        dlg.MakeHwp = Function(tag As String) As String
                          ' "all" runs the bulk export. Any other tag exports currentSubject as it
                          ' stands when the button is used, and MakeHtml sets that to the subject
                          ' of the last chip rendered.
                          If tag = "all" Then
                              RunExportAllSubjects()
                          Else
                              Dim h = New DevExpress.WindowsMailClient.Win.Modules.Tallall.TallallHwpExporter(basePath, thak, tban, hakki, tyear)
                              h.ExportSingleSubject(fpResult, currentSubject, currentSubjectName)
                          End If
                          Return "열었습니다"
                      End Function
        ' 공문(docx): 단일과목만 지원. 전과목은 "" 반환.
        dlg.MakeDocx = Function(tag As String) As String
                           ' The docx export handles one subject only; "" is returned for "all".
                           If tag = "all" Then Return ""
                           Dim d = New DevExpress.WindowsMailClient.Win.Modules.Tallall.TallallHwpExporter(basePath, thak, tban, hakki, tyear)
                           Return d.ExportSingleSubjectDocx(fpResult, currentSubject, currentSubjectName)
                       End Function
        ' On close, the saved subject is reloaded only if the preview left a different one; errors
        ' during that reload are ignored.
        AddHandler dlg.FormClosed, Sub()
                                       Try
                                           If currentSubject <> savedSubject Then
                                               currentSubject = savedSubject : currentSubjectName = savedName : LoadSubjectData()
                                           End If
                                       Catch
                                       End Try
                                   End Sub
        ' Shown modeless with this form as owner, so the grid stays usable while the preview is
        ' open.
        dlg.Show(Me)
    End Sub

    ' 과목→진도양식 미리보기 HTML을 만들어 경로를 반환.
    ' activeTag = "과목코드.양식"(예 "국.ts"). 빈 문자열이면 현재 과목 + "t1".
    Private Function BuildTallallPreview(Optional activeTag As String = "") As String
        ' Any exception makes the function return "", which callers treat as "no preview".
        Try
            If fpResult Is Nothing Then Return ""
            Dim subjList As String()() = GetCurrentSubjectList()

            ' 태그 "과목코드.양식" 분리
            Dim subjTag As String = currentSubject, pillTag As String = "t1"
            ' Tag parsing: "국.ts" gives subject 국 and layout ts; "all" or "국." keep layout t1; an
            ' empty tag keeps the current subject with t1.
            If activeTag <> "" Then
                Dim p = activeTag.Split("."c)
                subjTag = p(0)
                If p.Length >= 2 AndAlso p(1) <> "" Then pillTag = p(1)
            End If

            ' 과목 목록. "all"=전과목.
            Dim subjOpts As New List(Of Tuple(Of String, String))
            ' The first chip is "all", so the all-subjects page and the single subjects share one
            ' chip row.
            subjOpts.Add(Tuple.Create("all", "전과목"))
            For Each s In subjList
                subjOpts.Add(Tuple.Create(s(0), s(1)))
            Next
            ' 과목/양식 선택 칩 (2줄)
            Dim actionBar As String = SpreadHtmlBuilder.TwoRowPillsHtml(subjOpts, 진도양식목록, subjTag, pillTag)

            ' The same temp path is passed for every build, single-subject or all-subjects.
            Dim toolbarTempHtml As String = IO.Path.Combine(basePath, "프로그램자료", "Temp", "진도표미리보기.html")

            ' 전과목: 학년 과목 전부를 차례 로드 → 양식 조각 모아 한 페이지 통합.
            If subjTag = "all" Then
                ' All subjects: each subject in the grade list is loaded into the grid in turn and
                ' its fragments appended; the flag makes the fragment builder title each fragment
                ' with the subject name, and DoEvents lets the window repaint between loads.
                Dim allFrags As New List(Of Tuple(Of String, String))
                _building전과목 = True
                Try
                    For Each s In subjList
                        currentSubject = s(0) : currentSubjectName = s(1) : LoadSubjectData() : Application.DoEvents()
                        For Each fr In Build양식조각목록(pillTag)
                            allFrags.Add(fr)
                        Next
                    Next
                Finally
                    ' Reset in Finally so the flag does not stay set after an exception in the
                    ' loop. currentSubject is left on the last subject loaded; the preview
                    ' window's close handler restores it.
                    _building전과목 = False
                End Try
                ' Returns "" when no subject produced a fragment.
                If allFrags.Count = 0 Then Return ""
                Return SpreadHtmlBuilder.BuildManyFromFragments(allFrags, CStr(thak) & "학년 " & CStr(tban) & "반 전과목 " & 양식이름(pillTag), AppSettings.gSchool & "   ·   " & tyear & "학년도   ·   " & hakki, toolbarTempHtml, actionBar)
            End If

            ' 단일과목: 요청과목과 현재과목이 다르면 요청과목으로 전환.
            If subjTag <> currentSubject Then
                ' A code not in this grade's list leaves currentSubject unchanged, so whatever is
                ' loaded is used.
                For Each s In subjList
                    If s(0) = subjTag Then
                        currentSubject = s(0) : currentSubjectName = s(1) : LoadSubjectData() : Application.DoEvents()
                        Exit For
                    End If
                Next
            End If
            If fpResult.Sheets.Count = 0 Then Return ""
            Dim frags = Build양식조각목록(pillTag)   ' (소제목, 표)
            If frags.Count = 0 Then Return ""
            ' 소제목 없는 단일 조각이면 그 조각만
            If frags.Count = 1 AndAlso frags(0).Item1 = "" Then
                Return SpreadHtmlBuilder.BuildManyFromFragments(New Tuple(Of String, String)() {Tuple.Create("", frags(0).Item2)}, CStr(thak) & "학년 " & CStr(tban) & "반 " & currentSubjectName & " " & 양식이름(pillTag), AppSettings.gSchool & "   ·   " & tyear & "학년도   ·   " & hakki, toolbarTempHtml, actionBar)
            End If
            ' The page title is "<grade>학년 <class>반 <subject> <layout name>"; for example, grade 3
            ' class 2, 국어, tp gives "3학년 2반 국어 평가계획 포함 진도표". The subtitle joins school, year and
            ' semester.
            Return SpreadHtmlBuilder.BuildManyFromFragments(frags, CStr(thak) & "학년 " & CStr(tban) & "반 " & currentSubjectName & " " & 양식이름(pillTag), AppSettings.gSchool & "   ·   " & tyear & "학년도   ·   " & hakki, toolbarTempHtml, actionBar)
        Catch
            Return ""
        End Try
    End Function

    ' 양식코드 → 표시이름 (칩/제목)
    Private Shared Function 양식이름(fmt As String) As String
        ' Looks up the layout's display name and lengthens the names ending in "포함": "평가계획 포함"
        ' becomes "평가계획 포함 진도표". Unknown codes and t1 both give "진도표".
        For Each pf In 진도양식목록
            If pf.Item1 = fmt Then Return pf.Item2.Replace(" 포함", " 포함 진도표")
        Next
        Return "진도표"
    End Function

    ' 양식조각목록: 그리드에서 양식별 "표 HTML" 조각 목록. 각 조각 = (소제목, 표).
    '  t1 = 그리드 그대로(1개) · 나머지 = 지정 열만 재구성한 표(월간계획은 월별로 분할 → 여러 개).
    '  전과목이면 각 조각에 과목명이 제목으로 붙음(월별이면 "과목 · n월").
    Private Function Build양식조각목록(fmt As String) As List(Of Tuple(Of String, String))
        ' Always returns a list, possibly empty; any exception is swallowed, and the fragments
        ' added up to that point are returned.
        Dim out As New List(Of Tuple(Of String, String))()
        Try
            If fpResult.Sheets.Count = 0 Then Return out
            Dim s = fpResult.ActiveSheet
            ' t1 copies the whole loaded sheet unchanged as one fragment.
            If fmt = "t1" Then
                Dim whole As String = SpreadHtmlBuilder.TableFragment(s)
                If whole <> "" Then out.Add(Tuple.Create(If(_building전과목, currentSubjectName, ""), whole))  ' 전과목 통합 시 과목명 제목
                Return out
            End If
            ' The activity form stores values in different columns than the subject form (see
            ' LoadSubjectData), so the source columns below depend on this; String.Contains
            ' matches any single code in the list, including "학".
            Dim hasHaek As Boolean = "창자동봉진안환독인학종".Contains(currentSubject)
            Dim haek As New List(Of String)
            ' Only th needs achievement standards. They are reread from the curriculum rows, with
            ' 창 read as 종 as in LoadSubjectData, and matched to grid rows by position; a failure
            ' leaves the list short, and missing entries become "".
            If fmt = "th" Then
                Try
                    Dim cc = If(currentSubject = "창", "종", currentSubject)
                    Dim hmap = If(CurriculumSeedBuilder.IsChangcheCode(cc), CurriculumSeedBuilder.CurriChangcheColMap, CurriculumSeedBuilder.CurriSubjectColMap)
                    For Each c In LoadCurriculumRows(cc)
                        haek.Add(MC(c, hmap, "haek"))
                    Next
                Catch
                End Try
            End If
            ' 그리드 행 수집
            Dim rows As New List(Of String())
            Dim ti As Integer = 0, ai As Integer = 0
            ' Data rows start at row 4, where LoadSubjectData starts writing. j2 is the
            ' lesson-count column in both forms (V(14) or V(44)), and pyeong is the evaluation
            ' plan (V(39) or V(59)).
            For row As Integer = 4 To s.RowCount - 1
                Dim wCell = GC(s, row, V(2)).Trim()
                Dim hCell = GC(s, row, If(hasHaek, V(6), V(3))).Trim()
                Dim dCell = GC(s, row, V(7)).Trim()
                Dim jok0 = GC(s, row, V(22)).Trim()
                Dim danwon = GC(s, row, V(12)).Trim()
                Dim j1 = GC(s, row, If(hasHaek, V(13), V(47))).Trim()
                Dim j2 = GC(s, row, If(hasHaek, V(14), V(44))).Trim()
                Dim pyeong = GC(s, row, If(hasHaek, V(39), V(59))).Trim()
                ' A row with no week, unit or period text is skipped when the next row has a week,
                ' and ends the scan otherwise; one blank gap is passed over, but two blanks in a
                ' row or a blank last row stop it.
                If wCell = "" AndAlso danwon = "" AndAlso hCell = "" Then
                    If row + 1 >= s.RowCount OrElse GC(s, row + 1, V(2)).Trim() = "" Then Exit For   ' 빈행 종료
                    Continue For   ' 빈 행 건너뜀
                End If
                ' Stops at a row whose unit cell mentions a total.
                If danwon.Contains("합시수") OrElse danwon.Contains("합계") Then Exit For   ' 하단 요약행 종료
                ti += 1
                ' ai advances on every collected row, so the n-th collected row gets the n-th
                ' standard; ti is the running lesson count written to the 누계 column.
                Dim jCell As String = If(ai < haek.Count, haek(ai), "")
                ai += 1
                rows.Add(New String() {wCell, hCell, dCell, jok0, danwon, j1, j2, pyeong, jCell, ti.ToString()})
            Next
            If rows.Count = 0 Then Return out
            ' 양식 열순서. 행 = (주,기간,요일,교시,단원명,학습주제,차시,평가계획,성취기준,누계)
            Dim cols As New List(Of Tuple(Of String, Integer))
            cols.Add(Tuple.Create("주", 40))
            cols.Add(Tuple.Create(If(hasHaek, "날짜", "기간"), 92))
            cols.Add(Tuple.Create("요일", 46))
            cols.Add(Tuple.Create("교시", 46))
            cols.Add(Tuple.Create("단원명", 180))
            cols.Add(Tuple.Create("학습주제", 320))
            cols.Add(Tuple.Create("차시", 56))
            Select Case fmt
                Case "tp" : cols.Add(Tuple.Create("평가계획", 220))
                Case "th" : cols.Add(Tuple.Create("성취기준", 300))
                Case "ts"
                    ' 간단: ①주 ②기간 ③단원명 ④차시 ⑤누계
                    cols.Clear()
                    cols.Add(Tuple.Create("주", 40))
                    cols.Add(Tuple.Create(If(hasHaek, "날짜", "기간"), 92))
                    cols.Add(Tuple.Create("단원명", 200))
                    cols.Add(Tuple.Create("차시", 56))
                    cols.Add(Tuple.Create("누계", 56))
            End Select
            ' 양식시트: cols로 제목행만 있는 빈 표
            Dim mkSheet = Function() As SheetView
                              ' Builds a one-row sheet that holds only the styled header row; fill
                              ' appends the data rows.
                              Dim sheet As New SheetView() With {.ColumnCount = cols.Count, .RowCount = 1}
                              For col As Integer = 0 To cols.Count - 1
                                  sheet.Columns(col).Width = cols(col).Item2
                                  sheet.Cells(0, col).Value = cols(col).Item1
                                  sheet.Cells(0, col).BackColor = Color.FromArgb(52, 96, 148)
                                  sheet.Cells(0, col).ForeColor = Color.White
                                  sheet.Cells(0, col).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                                  sheet.Cells(0, col).HorizontalAlignment = CellHorizontalAlignment.Center
                              Next
                              Return sheet
                          End Function
            ' 양식행채우기: 수집 1행 → 양식표 1행
            Dim fill = Sub(sheet As SheetView, rowData As String())
                           ' Appends one row and maps the collected array to the layout's columns:
                           ' indices 0–6, plus 7 (plan) for tp or 8 (standard) for th; ts takes 0,
                           ' 1, 4, 6 and 9. Cells in narrow columns (92 px or less) are centered.
                           sheet.RowCount += 1
                           Dim r As Integer = sheet.RowCount - 1
                           Dim outCells As New List(Of String)
                           If fmt = "ts" Then
                               outCells.AddRange(New String() {rowData(0), rowData(1), rowData(4), rowData(6), rowData(9)})   ' 주,기간,단원명,차시,누계
                           Else
                               outCells.AddRange(New String() {rowData(0), rowData(1), rowData(2), rowData(3), rowData(4), rowData(5), rowData(6)})
                               If fmt = "tp" Then outCells.Add(rowData(7))
                               If fmt = "th" Then outCells.Add(rowData(8))
                           End If
                           For p As Integer = 0 To outCells.Count - 1
                               sheet.Cells(r, p).Value = outCells(p)
                               If cols(p).Item2 <= 92 Then sheet.Cells(r, p).HorizontalAlignment = CellHorizontalAlignment.Center
                           Next
                       End Sub
            ' tm splits rows into one fragment per month, read from the text before the first '.'
            ' of the period/date cell; for example, "3.15" gives "3". A cell with no '.', or one
            ' starting with '.', stays in the current month.
            If fmt = "tm" Then
                ' 월간계획: 월(첫 '.' 앞)별로 쪽 분리
                Dim curMonth As String = ""
                Dim cur As SheetView = Nothing
                For Each rd As String() In rows
                    Dim m As String = ""
                    Dim dd = rd(1) : Dim p = dd.IndexOf("."c)
                    If p > 0 Then m = dd.Substring(0, p).Trim()
                    If m = "" Then m = curMonth
                    If m <> curMonth Then
                        ' On a month change, the finished sheet is emitted only if it has data
                        ' rows (RowCount > 1, since row 0 is the header); titles are "<month>월",
                        ' prefixed with "<subject> · " in the all-subjects pass.
                        If cur IsNot Nothing AndAlso cur.RowCount > 1 Then out.Add(Tuple.Create(If(_building전과목, currentSubjectName & " · ", "") & curMonth & "월", SpreadHtmlBuilder.TableFragment(cur)))
                        curMonth = m : cur = mkSheet()
                    End If
                    ' Creates a sheet for a first row whose month is empty, since no change was
                    ' detected and no sheet exists yet.
                    If cur Is Nothing Then cur = mkSheet()
                    fill(cur, rd)
                Next
                ' Emits the last month's sheet, which the loop never closes.
                If cur IsNot Nothing AndAlso cur.RowCount > 1 Then out.Add(Tuple.Create(If(_building전과목, currentSubjectName & " · ", "") & curMonth & "월", SpreadHtmlBuilder.TableFragment(cur)))
            Else
                ' tp/th/ts: 단일 조각(전과목이면 과목명 제목)
                Dim t As SheetView = mkSheet()
                For Each rd As String() In rows
                    fill(t, rd)
                Next
                ' Emitted only if at least one data row was filled.
                If t.RowCount > 1 Then out.Add(Tuple.Create(If(_building전과목, currentSubjectName, ""), SpreadHtmlBuilder.TableFragment(t)))
            End If
        Catch
        End Try
        Return out
    End Function

    ''' <summary>
    ''' Friend hook that builds the default preview (current subject, t1) without opening a window.
    ''' </summary>
    Friend Function BuildPreviewForVerify() As String
        Return BuildTallallPreview()
    End Function

    ' 전과목 미리보기/출력
    Private Sub OnHwpExportAll(sender As Object, e As EventArgs)
        ' Opens the preview window on the all-subjects page.
        Show진도표미리보기("all")
    End Sub

    Private Sub RunExportAllSubjects()
        ' The exporter calls back with each subject code, and the callback loads that subject into
        ' fpResult so the exporter reads the right grid; a code missing from the list keeps the
        ' previous subject name.
        Dim allSubjs = GetCurrentSubjectList()
        Dim hwpExporter As New TallallHwpExporter(basePath, thak, tban, hakki, tyear)
        Dim savedSubject As String = currentSubject, savedName As String = currentSubjectName
        hwpExporter.ExportAllSubjects(fpResult, allSubjs,
            Sub(gwamokCode As String)
                currentSubject = gwamokCode
                For Each s In allSubjs
                    If s(0) = gwamokCode Then
                        currentSubjectName = s(1)
                        Exit For
                    End If
                Next
                LoadSubjectData()
            End Sub)
        ' Restores and reloads the subject shown before the export, since the callbacks left the
        ' last exported subject in the grid.
        currentSubject = savedSubject
        currentSubjectName = savedName
        LoadSubjectData()
    End Sub

    Private Function GetCurrentSubjectList() As String()()
        Return SubjectListFor(thak)
    End Function

    ' 학년별 과목 목록. Public — 다른 창이 같은 매핑을 재사용.
    Public Shared Function SubjectListFor(thak As Integer) As String()()
        ' Grades below 3 (including 0 or negatives) get the seven-entry integrated list, 3–4 get
        ' eleven subjects, and 5 and above add 실과 for twelve.
        If thak < 3 Then
            Return New String()() {
                New String() {"국", "국어"}, New String() {"바", "바생"}, New String() {"슬", "슬생"},
                New String() {"즐", "즐생"}, New String() {"통", "통합"}, New String() {"창", "창체(종합)"}, New String() {"학", "학교자율"}}
        ElseIf thak < 5 Then
            Return New String()() {
                New String() {"국", "국어"}, New String() {"사", "사회"}, New String() {"도", "도덕"}, New String() {"수", "수학"},
                New String() {"과", "과학"}, New String() {"체", "체육"}, New String() {"음", "음악"}, New String() {"미", "미술"},
                New String() {"영", "영어"}, New String() {"창", "창체(종합)"}, New String() {"학", "학교자율"}}
        Else
            Return New String()() {
                New String() {"국", "국어"}, New String() {"사", "사회"}, New String() {"도", "도덕"}, New String() {"수", "수학"},
                New String() {"과", "과학"}, New String() {"실", "실과"}, New String() {"체", "체육"}, New String() {"음", "음악"},
                New String() {"미", "미술"}, New String() {"영", "영어"}, New String() {"창", "창체(종합)"}, New String() {"학", "학교자율"}}
        End If
    End Function

    ' -------------------- 정보 라벨 --------------------
    Private Sub UpdateInfo()
        ' The class part comes from AppSettings.반라벨; LoadSubjectData later overwrites the footer
        ' with the hour total.
        infoLabel.Text = $"  {thak}학년 {AppSettings.반라벨(tban)} · {hakki} · {currentSubjectName}"
        footerLabel.Text = $"  LANLENIX 교육과정 {tyear}  |  {thak}학년 {tban}반"
    End Sub

    ' -------------------- 교육과정2 행 로드 --------------------
    Private Function LoadCurriculumRows(curriCode As String) As List(Of String())
        Dim rows As New List(Of String())
        ' The map depends on whether the code is an activity code; here it is used only to test
        ' the ju, de and so cells.
        Dim colMap = If(CurriculumSeedBuilder.IsChangcheCode(curriCode),
                        CurriculumSeedBuilder.CurriChangcheColMap,
                        CurriculumSeedBuilder.CurriSubjectColMap)

        Dim rsData As String = ""
        ' A database failure is treated as no data and gives an empty list.
        Try
            rsData = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교육과정2(thak, hakki, curriCode, tyear)
        Catch
        End Try

        ' Empty or very short payloads (under 10 characters) give no rows.
        If String.IsNullOrEmpty(rsData) OrElse rsData.Length < 10 Then Return rows

        Dim rowsMarker As String = """rows"":["
        Dim rowsPos As Integer = rsData.IndexOf(rowsMarker)
        If rowsPos < 0 Then Return rows

        ' Parses the JSON text by hand: from just after "rows":[, it skips spaces, commas, line
        ' breaks and tabs, takes each {...} object found with FindMatchingBrace, and pulls out its
        ' "cells" array. A ']' ends the array; any other unexpected character or an unmatched
        ' brace stops parsing and keeps the rows gathered so far.
        Dim scanPos As Integer = rowsPos + rowsMarker.Length
        Dim dataRow As Integer = 0
        While scanPos < rsData.Length
            While scanPos < rsData.Length AndAlso (rsData(scanPos) = " "c OrElse rsData(scanPos) = ","c OrElse rsData(scanPos) = vbCr OrElse rsData(scanPos) = vbLf OrElse rsData(scanPos) = vbTab)
                scanPos += 1
            End While
            If scanPos >= rsData.Length OrElse rsData(scanPos) = "]"c Then Exit While
            If rsData(scanPos) <> "{"c Then
                Exit While
            End If
            Dim matchEnd As Integer = CurriculumGridJson.FindMatchingBrace(rsData, scanPos)
            If matchEnd < 0 Then
                Exit While
            End If
            Dim rowBlock As String = rsData.Substring(scanPos, matchEnd - scanPos + 1)
            scanPos = matchEnd + 1
            Dim cellsArr As String() = CurriculumGridJson.ExtractJsonArray(rowBlock, "cells")

            ' 첫 행(머리행)은 건너뛰기
            Dim thisJr = dataRow : dataRow += 1
            ' The first object is the header row and is dropped; dataRow counts objects, so the
            ' header is skipped even if it has no cells.
            If thisJr = 0 Then Continue While
            If cellsArr Is Nothing OrElse cellsArr.Length = 0 Then Continue While
            ' 주제/단원/소단원이 모두 빈 행 건너뜀
            Dim hasValue = False
            ' Rows with empty ju, de and so cells are dropped, so positions in the returned list
            ' count only filled curriculum rows, and LoadSubjectData pairs them with timetable
            ' periods by position.
            For Each kwStr In {"ju", "de", "so"}
                If MC(cellsArr, colMap, kwStr) <> "" Then hasValue = True : Exit For
            Next
            If Not hasValue Then Continue While
            rows.Add(cellsArr)
        End While

        Return rows
    End Function

    ' -------------------- 셀 키워드→열매핑으로 값 조회 --------------------
    Private Function MC(cells As String(), colMap As Dictionary(Of String, Integer), key As String) As String
        ' Returns "" for null cells, a key missing from the map, or an index outside the array; a
        ' null cell value also gives "", and other values are trimmed.
        If cells Is Nothing Then Return ""
        Dim col As Integer = -1
        If Not colMap.TryGetValue(key, col) OrElse col < 0 OrElse col >= cells.Length Then Return ""
        Return If(cells(col), "").Trim()
    End Function

    Private Sub ShowNoDataNotice(rSheet As SheetView)
        Try
            ' Ensures row 4 exists for the notice; the span starts at V(3) and covers up to 30
            ' columns without going past the last column, and a span failure is ignored.
            If rSheet.RowCount < 6 Then rSheet.RowCount = 6
            Try
                rSheet.AddSpanCell(4, V(3), 1, Math.Min(30, rSheet.ColumnCount - V(3)))
            Catch
            End Try

            rSheet.Rows(4).Height = 70
            Dim nc As Cell = rSheet.Cells(4, V(3))
            nc.Value = "연간시간표 자료가 없습니다.  연간시간표를 먼저 작성하세요."
            nc.Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            nc.ForeColor = Color.FromArgb(120, 120, 120)
            nc.HorizontalAlignment = CellHorizontalAlignment.Center
            nc.VerticalAlignment = CellVerticalAlignment.Center
        Catch
        End Try
    End Sub

    ' VB6 열번호(1-base) → Spread 열 인덱스(0-base)
    Private Function V(vb6Col As Integer) As Integer
        ' For example, V(2) = 1 and V(22) = 21; RunJindoRows uses the converted indices directly.
        Return vb6Col - 1
    End Function

    Private Function GC(s As SheetView, r As Integer, c As Integer) As String
        ' Negative indices and any cell access error give "", so callers can read past the sheet's
        ' edge without checks.
        If r < 0 OrElse c < 0 Then Return ""
        Try
            Dim cellVal As Object = s.Cells(r, c).Value
            If cellVal Is Nothing Then Return ""
            Return cellVal.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

#Region "Verify — 로드 결과 덤프 (환경변수 LANLENIX_TALL_DUMP=1)"
    ' 로드 직후 그리드를 행별 '주 기간 요일 교시 | 내용 | 차시 | 영역/기간' 으로 기록
    Private Sub DumpForVerify()
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine($"=== 진도표 DB 검증  {Date.Now:HH:mm:ss}  ({thak}학년 {tban}반 {hakki} {currentSubjectName}) ===")
        Dim s As SheetView = fpResult.ActiveSheet
        ' The lesson-count column depends on the form: V(14) for activity codes and V(44)
        ' otherwise, where LoadSubjectData writes chaOut.
        Dim chasiCol As Integer = If("창자동봉진안환독인학종".Contains(currentSubject), V(14), V(44))
        Dim placed As Integer = 0
        For r As Integer = 4 To s.RowCount - 1
            ' The summary row is found at raw column 2 (= V(3)), where LoadSubjectData writes
            ' "합시수", with the total at raw column 6.
            If GC(s, r, 2) = "합시수" Then
                sb.AppendLine("합시수=" & GC(s, r, 6))
            Else
                Dim wk As String = GC(s, r, V(2))
                Dim dw As String = GC(s, r, V(7))
                ' Rows with neither week nor day are not counted; placed counts every other row,
                ' but only weeks 1–5 are written in detail, and a non-numeric week parses to 0 and
                ' is left out.
                If wk = "" AndAlso dw = "" Then Continue For
                placed += 1
                Dim wn As Integer = 0
                Integer.TryParse(wk, wn)
                If wn >= 1 AndAlso wn <= 5 Then sb.AppendLine($"주{wk} {GC(s, r, V(3))} {dw} {GC(s, r, V(22))}교시 | 내용={Trunc(GC(s, r, V(12)), 16)} / {Trunc(GC(s, r, V(13)), 16)} | 차시={GC(s, r, chasiCol)} | 영역/기간={Trunc(GC(s, r, V(15)), 10)}")
            End If
        Next
        sb.AppendLine("총 배치 행수=" & CStr(placed))
        ' Overwrites the log in the program folder; the constructor's exception handler appends to
        ' the same file.
        IO.File.WriteAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tallall_verify.log"), sb.ToString(), System.Text.Encoding.UTF8)
    End Sub

    Private Function Trunc(s As String, n As Integer) As String
        If s Is Nothing Then Return ""
        ' Cuts to n characters; shorter strings are returned unchanged.
        Return If(s.Length > n, s.Substring(0, n), s)
    End Function
#End Region

    ' -------------------- 진도행 공급자 ↔ 그리드 대조 덤프 --------------------
    Public Shared Function RunJindoRows(grade As Integer) As String
        Dim sb As New System.Text.StringBuilder()
        ' The constructor reads this setting, so it is set before construction; the new value
        ' stays in AppSettings after this function returns.
        AppSettings.gHaknyun = grade
        Dim form As TallallForm = Nothing
        Try
            form = New TallallForm()
            form.StartPosition = FormStartPosition.Manual
            ' Shown off-screen so the Shown handlers and layout run without being visible; the
            ' eight DoEvents passes let queued messages run before the checks.
            form.Location = New Point(-6000, -6000)
            form.Show()
            For i = 1 To 8
                Application.DoEvents()
            Next
            sb.AppendLine($"── {grade}학년 진도행 공급자 대조 ── {Date.Now:yyyy-MM-dd HH:mm:ss}")
            sb.AppendLine($"학반={form.thak}-{form.tban} 학기={form.hakki} 연도={form.tyear}")

            Dim subjList = form.GetCurrentSubjectList()
            For Each s In subjList
                Dim subj = s(0)
                ' For each subject, the row provider's list is built separately, the grid is
                ' loaded for the same subject, and the row counts and first-row texts are
                ' compared.
                Dim prov = DevExpress.WindowsMailClient.Win.Modules.Tallall.JindoRowProvider.Build(form.thak, form.tban, form.hakki, form.tyear, subj)
                ' 그리드 행수를 얻으려면 실제 로드가 1회 필요 — 과목 로드 후 대조
                form.과목로드ForExport(subj, s(1))
                For i = 1 To 3
                    Application.DoEvents()
                Next
                Dim sh = form.FpResultForExport.ActiveSheet
                Dim isChang As Boolean = "창자동봉진안환독인학종".Contains(subj)
                Dim gridCnt As Integer = 0
                Dim firstDan As String = "", firstHak As String = ""
                ' Counts grid rows using raw indices 1 (= V(2), week) and 11 (= V(12), unit); a
                ' blank row followed by a filled one is counted, and the scan stops at two blanks
                ' in a row, a blank last row, or a total row.
                For row As Integer = 4 To sh.RowCount - 1
                    Dim wCell = If(sh.Cells(row, 1).Value?.ToString(), "").Trim()
                    Dim danwon = If(sh.Cells(row, 11).Value?.ToString(), "").Trim()
                    If wCell = "" AndAlso danwon = "" Then
                        If row + 1 >= sh.RowCount Then Exit For
                        Dim nx = If(sh.Cells(row + 1, 1).Value?.ToString(), "").Trim()
                        If nx = "" Then Exit For
                    End If
                    If danwon.Contains("합시수") OrElse danwon.Contains("합계") Then Exit For
                    gridCnt += 1
                    If gridCnt = 1 Then
                        firstDan = danwon
                        ' First content cell: raw 12 (= V(13)) for activity codes, and raw 46 (=
                        ' V(47), unit name) otherwise.
                        firstHak = If(sh.Cells(row, If(isChang, 12, 46)).Value?.ToString(), "").Trim()
                    End If
                Next
                Dim dJ As String = "", dH As String = ""
                If prov.Count > 0 Then
                    ' Picks the provider fields that correspond to those grid columns for each
                    ' form.
                    dJ = If(isChang, prov(0).단원, prov(0).대주제)
                    dH = If(isChang, prov(0).학습내용, prov(0).학습주제)
                End If
                ' "OK" only when the counts are equal; the first-row texts are printed but not
                ' compared.
                Dim matchTxt As String = If(prov.Count = gridCnt, "OK", "◆다름◆")
                sb.AppendLine($"{subj} {s(1)}: 공급자 {prov.Count}줄 / 그리드 {gridCnt}줄  [{matchTxt}]")
                sb.AppendLine($"    첫줄 공급자 = [{dJ}] [{dH}]")
                sb.AppendLine($"    첫줄 그리드 = [{firstDan}] [{firstHak}]")
                ' 전담/비교과/행사 비율
                Dim cj As Integer = 0, cb As Integer = 0, ce As Integer = 0
                ' Counts provider rows tagged jeondam, bigyo and event; the line is written only
                ' if there is at least one.
                For Each r In prov
                    Select Case r.태그
                        Case "jeondam" : cj += 1
                        Case "bigyo" : cb += 1
                        Case "event" : ce += 1
                    End Select
                Next
                If cj + cb + ce > 0 Then sb.AppendLine($"    태그: 전담 {cj} · 비교과 {cb} · 행사 {ce}")
                ' 옵션 재료 비율
                Dim cp As Integer = 0, cs As Integer = 0
                ' Counts provider rows that carry a plan or a standard, the material the tp and th
                ' layouts can show.
                For Each r In prov
                    If r.평가계획.Trim() <> "" Then cp += 1
                    If r.성취기준.Trim() <> "" Then cs += 1
                Next
                sb.AppendLine($"    옵션재료: 평가계획 {cp}줄 · 성취기준 {cs}줄")
            Next
        Catch ex As Exception
            ' The stack trace is kept so a failure part-way still leaves the results gathered so
            ' far plus where it stopped.
            sb.AppendLine("예외: " & ex.Message & vbCrLf & ex.StackTrace)
        Finally
            Try
                ' Closing in Finally releases the hidden form even when a step throws.
                If form IsNot Nothing Then form.Close()
            Catch
            End Try
        End Try
        Return sb.ToString()
    End Function

    ' -------------------- 진도표 미리보기 검증 --------------------
    Public Shared Function RunTallPrint(grade As Integer) As String
        Dim sb As New System.Text.StringBuilder()
        AppSettings.gHaknyun = grade
        Dim form As TallallForm = Nothing
        Try
            form = New TallallForm()
            form.StartPosition = FormStartPosition.Manual
            form.Location = New Point(-6000, -6000)
            form.Show()
            For i = 1 To 8
                Application.DoEvents()
            Next
            sb.AppendLine($"── {grade}학년 진도표 미리보기 검증 ── {Date.Now:yyyy-MM-dd HH:mm:ss}")
            ' -1 marks a map that was never loaded.
            sb.AppendLine($"전담맵={If(form._jdMap150 Is Nothing, -1, form._jdMap150.Count)} 비교과맵={If(form._bigyoMap150 Is Nothing, -1, form._bigyoMap150.Count)} 학기={form.hakki} 학반={form.thak}-{form.tban}")

            ' 전담시각맵 키 샘플
            If form._jdMap150 IsNot Nothing Then
                Dim sampleCount As Integer = 0
                For Each key In form._jdMap150.Keys
                    sb.AppendLine($"  전담키샘플: [{key}]")
                    sampleCount += 1
                    If sampleCount >= 3 Then Exit For
                Next
            End If

            ' One case per layout code plus the all-subjects page; each tag goes through the same
            ' parsing as the preview chips.
            Dim cases As String() = {"창.t1", "국.tp", "국.th", "국.ts", "창.tm", "all.t1"}
            For Each caseTag In cases
                ' Each case names its subject, so BuildTallallPreview loads that subject when it
                ' differs from the one the previous case left.
                Dim output As String = form.BuildTallallPreview(caseTag)
                If output = "" Then
                    sb.AppendLine($"{caseTag}: FAIL")
                Else
                    Dim html As String = IO.File.ReadAllText(output)
                    ' Counts table rows and the overlay labels LoadSubjectData writes ("전담 수업",
                    ' "담당:"), to check that overlays reached the HTML.
                    sb.AppendLine($"{caseTag}: {output} (표 행 {System.Text.RegularExpressions.Regex.Matches(html, "<tr").Count}  전담표기 {System.Text.RegularExpressions.Regex.Matches(html, "전담 수업").Count}  담당표기 {System.Text.RegularExpressions.Regex.Matches(html, "담당:").Count})")
                    ' 검토용 사본 저장
                    Try
                        ' The copy is named after the case tag and placed next to the temp file,
                        ' overwriting an earlier run's copy; copy errors are ignored.
                        IO.File.Copy(output, IO.Path.Combine(IO.Path.GetDirectoryName(output), "진도표검증_" & caseTag & ".html"), True)
                    Catch
                    End Try
                End If
            Next
        Catch ex As Exception
            sb.AppendLine("예외: " & ex.Message)
        Finally
            Try
                If form IsNot Nothing Then form.Close()
            Catch
            End Try
        End Try
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Friend hook that loads a given subject into the grid, as RunJindoRows needs before counting
    ''' rows.
    ''' </summary>
    Friend Sub 과목로드ForExport(code As String, name As String)
        currentSubject = code
        currentSubjectName = name
        LoadSubjectData()
    End Sub

    ''' <summary>
    ''' Gives the shared check functions read access to the grid after a load.
    ''' </summary>
    Friend ReadOnly Property FpResultForExport As FpSpread
        Get
            Return fpResult
        End Get
    End Property

    ' -------------------- 진도표 로드 --------------------
    Private Sub LoadSubjectData()
        ' Labels are refreshed first, so they show the new subject even if loading fails.
        UpdateInfo()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Try
            ' Activity codes, including "학", use the activity template and column layout; all
            ' others use the subject template.
            Dim isChangche As Boolean = "창자동봉진안환독인학종".Contains(currentSubject)
            Dim ssFile As String = IO.Path.Combine(basePath, "프로그램자료", If(isChangche, "창체진도표폼.ss7", "과목진도표폼12.ss7"))
            ' Reopening the template resets the sheet before writing; if the file is missing, the
            ' grid keeps what the previous load left.
            If IO.File.Exists(ssFile) Then fpResult.Open(ssFile)

            Dim dataLoaded As Boolean = True
            Try
                ' With no sheet, the method returns early; the outer Finally still resets the
                ' cursor, but the window title is not updated.
                Dim rSheet As SheetView = If(fpResult Is Nothing OrElse fpResult.Sheets.Count = 0, Nothing, fpResult.ActiveSheet)

                If rSheet Is Nothing Then Return

                ' 학교자율/융합 겸용
                Dim genUseSet As New HashSet(Of String) From {currentSubject}
                ' genUseSet lists the timetable codes whose periods belong to this subject: 학 and
                ' 융 share periods, 창 collects the fifteen activity codes below, and 통 in grades
                ' 1–2 also takes 바, 슬 and 즐.
                If currentSubject = "학" Then genUseSet.Add("융")
                If currentSubject = "융" Then genUseSet.Add("학")

                ' 창체 통합 코드
                If currentSubject = "창" Then
                    For Each c In New String() {"종", "자", "동", "봉", "진", "안", "환", "독", "인", "기", "정", "보", "한", "외", "문"}
                        genUseSet.Add(c)
                    Next
                End If

                ' 1~2학년 통합: 바생/슬생/즐생 포함
                If currentSubject = "통" AndAlso thak <= 2 Then genUseSet.Add("바") : genUseSet.Add("슬") : genUseSet.Add("즐")

                ' 연간시간표 그리드에서 진도행 구축
                Dim gridWeeks = DevExpress.WindowsMailClient.Win.Modules.YearTime.YearGridDbReader.ReadWeeks(thak, tban, hakki, tyear, "")
                ' Period entries are drawn from the weeks using genUseSet.
                Dim gridEntries = DevExpress.WindowsMailClient.Win.Modules.YearTime.YearGridDbReader.FlattenEntries(gridWeeks, genUseSet, True)
                ' 연간시간표 자료가 없으면 안내만 표시
                If gridWeeks.Count = 0 Then
                    ' With no timetable weeks, only the notice is shown; the rows, summary,
                    ' merging and overlays are skipped.
                    ShowNoDataNotice(rSheet)
                    footerLabel.Text = $"  LANLENIX 교육과정 {tyear}  |  {thak}학년 {tban}반  |  연간시간표 자료 없음"
                    Me.Text = $"LANLENIX 교육과정 {tyear} - {currentSubjectName} ({thak}학년 {tban}반 {hakki})"
                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    Return
                End If
                ' 진도행은 일자→교시 순
                gridEntries.Sort(Function(a, b)
                                     ' Entries are ordered by date, then period, so grid rows are
                                     ' chronological, and curriculum rows are assigned in that
                                     ' order.
                                     Dim q As Integer = a.EntryDate.CompareTo(b.EntryDate)
                                     If q <> 0 Then Return q
                                     Return a.Period.CompareTo(b.Period)
                                 End Function)
                ' 창 reads the curriculum stored under 종.
                Dim curriCode As String = If(currentSubject = "창", "종", currentSubject)
                Dim curriRows As List(Of String()) = LoadCurriculumRows(curriCode)
                ' 교육과정 열매핑
                Dim colMap As Dictionary(Of String, Integer) = If(CurriculumSeedBuilder.IsChangcheCode(curriCode), CurriculumSeedBuilder.CurriChangcheColMap, CurriculumSeedBuilder.CurriSubjectColMap)

                ' 전담/비교과 맵은 초회 로드 시와 학년을 바꾼 뒤에만 읽기
                Dim rowStart As Integer = 4
                ' The specialist and non-subject maps are read on the first load in this form and
                ' again after a grade change, which clears them. Other loads reuse them.
                If _jdMap150 Is Nothing Then
                    ' Val reads the leading number of tyear; an empty tyear uses the current
                    ' calendar year.
                    Dim refYear As Integer = CInt(Val(If(tyear <> "", tyear, DateTime.Now.Year.ToString())))
                    _jdMap150 = YearTimetableForm.전담시각맵(thak, tban, refYear)
                    _bigyoMap150 = YearTimetableForm.비교과시각맵(thak, tban)
                End If

                ' --- 행 단위 빌드: 그리드행 순서 = 진도행 순서, i = 교육과정 행 인덱스 ---
                Dim i As Integer = 0
                For Each e In gridEntries
                    ' Pairs the i-th timetable entry with the i-th curriculum row; once curriculum
                    ' rows run out, r is Nothing and every MC lookup returns "", so later rows get
                    ' no curriculum text.
                    Dim r As String() = If(i < curriRows.Count, curriRows(i), Nothing)
                    i += 1

                    ' Grows the sheet by 20 rows when the template runs out.
                    If rowStart >= rSheet.RowCount Then rSheet.RowCount = rowStart + 20
                    ' Week, day and period go into the same columns in both forms.
                    rSheet.Cells(rowStart, V(2)).Value = e.WeekNo.ToString()
                    rSheet.Cells(rowStart, V(7)).Value = e.DayOfWeek
                    rSheet.Cells(rowStart, V(22)).Value = e.Period.ToString()

                    If isChangche Then
                        ' 창체(종합) 양식
                        rSheet.Cells(rowStart, V(3)).Value = e.DateStr
                        rSheet.Cells(rowStart, V(6)).Value = e.DateStr

                        ' The timetable value may be a bare code or "창(x)": "창(자)" gives
                        ' Substring(2, 1) = "자" and then "자율자치활동". 창 and 종 give no name, so the
                        ' area falls back to the curriculum's chang cell, then "창의적체험활동".
                        Dim ciText As String = e.Value.Trim()
                        ' "창(자)" 형식이면 괄호 안 1글자 사용
                        If ciText.StartsWith("창(") AndAlso ciText.Length >= 4 Then ciText = ciText.Substring(2, 1)

                        Dim cheName As String = ""
                        Select Case ciText
                            Case "자" : cheName = "자율자치활동"
                            Case "동" : cheName = "동아리활동"
                            Case "봉" : cheName = "봉사활동"
                            Case "진" : cheName = "진로활동"
                            Case "안" : cheName = "안전교육"
                            Case "환" : cheName = "환경교육"
                            Case "독" : cheName = "독서교육"
                            Case "인" : cheName = "인성교육"
                            Case "학" : cheName = "학교자율"
                            Case "창", "종" : cheName = ""
                        End Select

                        Dim subOut As String = MC(r, colMap, "de")
                        Dim juOut As String = MC(r, colMap, "ju")
                        Dim chaOut As String = MC(r, colMap, "cha")
                        Dim shOut As String = MC(r, colMap, "chang")
                        Dim k1 As String = MC(r, colMap, "k1")
                        Dim k2 As String = MC(r, colMap, "k2")
                        Dim k3 As String = MC(r, colMap, "k3")
                        Dim plan As String = MC(r, colMap, "py")
                        Dim ebigo As String = MC(r, colMap, "bigo")
                        ' An event period with no curriculum unit is labelled 행사.
                        If e.Tag = "event" AndAlso subOut = "" Then subOut = "행사"
                        rSheet.Cells(rowStart, V(8)).Value = "1"
                        rSheet.Cells(rowStart, V(12)).Value = subOut                                     ' 학습주제
                        rSheet.Cells(rowStart, V(13)).Value = juOut                                      ' 학습내용
                        rSheet.Cells(rowStart, V(14)).Value = chaOut                                     ' 차시
                        rSheet.Cells(rowStart, V(15)).Value = If(cheName <> "", cheName, If(shOut <> "", shOut, "창의적체험활동"))  ' 영역
                        ' 계획 세 줄 묶음
                        Dim 변하듀 As String = ""
                        ' Joins the non-empty k1–k3 with line breaks: k1 "A", k2 "", k3 "C" give
                        ' "A", a line break, then "C". The joined text goes into two plan columns,
                        ' and each part into its own column.
                        If k1 <> "" Then 변하듀 = k1
                        If k2 <> "" Then 변하듀 = If(변하듀 <> "", 변하듀 & Environment.NewLine & k2, k2)
                        If k3 <> "" Then 변하듀 = If(변하듀 <> "", 변하듀 & Environment.NewLine & k3, k3)
                        rSheet.Cells(rowStart, V(19)).Value = 변하듀
                        rSheet.Cells(rowStart, V(20)).Value = 변하듀
                        rSheet.Cells(rowStart, V(36)).Value = k1
                        rSheet.Cells(rowStart, V(37)).Value = k2
                        rSheet.Cells(rowStart, V(38)).Value = k3
                        rSheet.Cells(rowStart, V(39)).Value = plan
                        rSheet.Cells(rowStart, V(42)).Value = ebigo
                    Else
                        ' --- 교과 양식 ---
                        rSheet.Cells(rowStart, V(3)).Value = e.WeekPeriod.Trim()

                        ' 1~2학년 통합: 해당 시간의 과목(바생/슬생/즐생)을 과목 열에 표시
                        If currentSubject = "통" AndAlso thak <= 2 Then
                            ' For 통 in grades 1–2, the period's own code names the strand (바 → 바생
                            ' and so on); when one is found, V(46) is made visible under the
                            ' heading "과목" and holds it, and haekNae is not written there below.
                            Dim tongCode As String = ""
                            Select Case e.Value.Trim()
                                Case "바" : tongCode = "바생"
                                Case "슬" : tongCode = "슬생"
                                Case "즐" : tongCode = "즐생"
                            End Select
                            If tongCode <> "" Then
                                rSheet.Cells(rowStart, V(46)).Value = tongCode
                                rSheet.Columns(V(46)).Visible = True
                                rSheet.Columns(V(46)).Width = 50
                                rSheet.ColumnHeader.Cells(rSheet.ColumnHeader.RowCount - 1, V(46)).Value = "과목"
                            End If
                        End If

                        Dim subOut As String = MC(r, colMap, "de")   ' 단원
                        Dim haekOut As String = MC(r, colMap, "so")  ' 소단원
                        Dim chaOut As String = MC(r, colMap, "cha") ' 차시
                        Dim danwon As String = MC(r, colMap, "ju")  ' 단원명
                        Dim haekju As String = MC(r, colMap, "hal") ' 학습주제
                        Dim haekNae As String = MC(r, colMap, "jok") ' 학습내용
                        Dim k1 As String = MC(r, colMap, "k1")
                        Dim k2 As String = MC(r, colMap, "k2")
                        Dim k3 As String = MC(r, colMap, "k3")
                        Dim plan As String = MC(r, colMap, "py")
                        Dim bigo As String = MC(r, colMap, "bigo")
                        ' An event with no unit gets 행사 as its unit and the curriculum's ju text
                        ' as its sub-unit.
                        If e.Tag = "event" AndAlso subOut = "" Then subOut = "행사" : haekOut = danwon
                        ' Subject rows without a unit get no curriculum content, only week, day,
                        ' period and period label.
                        If Not String.IsNullOrEmpty(subOut) Then
                            rSheet.Cells(rowStart, V(8)).Value = "1"
                            rSheet.Cells(rowStart, V(12)).Value = subOut
                            rSheet.Cells(rowStart, V(13)).Value = haekOut
                            rSheet.Cells(rowStart, V(40)).Value = subOut
                            rSheet.Cells(rowStart, V(41)).Value = subOut
                            rSheet.Cells(rowStart, V(43)).Value = haekOut
                            rSheet.Cells(rowStart, V(44)).Value = chaOut
                            ' 1~2학년 통합은 과목 열에 과목명이 이미 들어감
                            If currentSubject <> "통" OrElse thak > 2 Then
                                rSheet.Cells(rowStart, V(46)).Value = haekNae
                            End If
                            rSheet.Cells(rowStart, V(47)).Value = danwon
                            rSheet.Cells(rowStart, V(48)).Value = haekju
                            rSheet.Cells(rowStart, V(50)).Value = haekNae
                            Dim 변하듀 As String = ""
                            If k1 <> "" Then 변하듀 = k1
                            If k2 <> "" Then 변하듀 = If(변하듀 <> "", 변하듀 & Environment.NewLine & k2, k2)
                            If k3 <> "" Then 변하듀 = If(변하듀 <> "", 변하듀 & Environment.NewLine & k3, k3)
                            rSheet.Cells(rowStart, V(52)).Value = 변하듀
                            rSheet.Cells(rowStart, V(55)).Value = k1
                            rSheet.Cells(rowStart, V(56)).Value = k2
                            rSheet.Cells(rowStart, V(57)).Value = k3
                            rSheet.Cells(rowStart, V(59)).Value = plan        ' 평가계획
                            rSheet.Cells(rowStart, V(62)).Value = bigo        ' 비고
                        End If
                    End If

                    ' 행사/고정 행은 글자를 파란색으로
                    If e.Tag = "event" OrElse e.Tag = "fixed" Then
                        ' Event and fixed rows get blue text across columns 0 to 65, capped at the
                        ' sheet's last column.
                        Dim jdColor As Color = Color.FromArgb(0, 0, 200)
                        Dim lastC As Integer = Math.Min(65, rSheet.ColumnCount - 1)
                        For c As Integer = 0 To lastC
                            rSheet.Cells(rowStart, c).ForeColor = jdColor
                        Next
                    End If

                    ' 전담/비교과 행 — 내용 대체 + 배경색/글자색
                    Dim rowKey As String = e.DateStr.Trim() & "|" & CStr(e.Period)
                    ' The overlay lookup uses "<DateStr>|<period>"; for example, a DateStr of
                    ' "3.4" and period 2 give "3.4|2". A non-subject entry wins over a specialist
                    ' one, and an empty jBg means no overlay.
                    Dim jBg As Color = Color.Empty, jFg As Color = Color.Empty
                    Dim jZe As String = "", jBigo As String = ""
                    If _bigyoMap150 IsNot Nothing AndAlso _bigyoMap150.ContainsKey(rowKey) Then
                        jZe = _bigyoMap150(rowKey).Item1
                        ' The responsible person, when present, is appended as "  (담당: …)".
                        jBigo = _bigyoMap150(rowKey).Item2 & (If(_bigyoMap150(rowKey).Item3 <> "", "  (담당: " & _bigyoMap150(rowKey).Item3 & ")", ""))
                        jBg = AppSettings.ClrBigyoRowBg : jFg = AppSettings.ClrBigyoRowFg
                    ElseIf _jdMap150 IsNot Nothing AndAlso _jdMap150.ContainsKey(rowKey) Then
                        Dim subjPart As String = "", clsPart As String = ""
                        ' JeondamCell.Split breaks the map's stored cell text into subject and
                        ' class parts; only the subject part is shown.
                        DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamCell.Split(_jdMap150(rowKey).Item2, subjPart, clsPart)
                        jZe = "전담 수업" & If(subjPart <> "", " (" & subjPart & ")", "")
                        jBigo = "전담 " & _jdMap150(rowKey).Item1 & " 선생님 수업"
                        jBg = AppSettings.ClrJeondamRowBg : jFg = AppSettings.ClrJeondamRowFg
                    End If
                    If Not jBg.IsEmpty Then
                        If isChangche Then
                            ' The overlay replaces the topic and content cells and blanks the
                            ' lesson, plan, evaluation and note columns, so the curriculum text
                            ' written above is removed from these rows; the subject branch also
                            ' checks each index against ColumnCount.
                            rSheet.Cells(rowStart, V(12)).Value = jZe                                 ' 학습주제 = 전담 수업
                            rSheet.Cells(rowStart, V(13)).Value = jBigo                               ' 학습내용 = 전담 OO 선생님 수업
                            For Each ccol As Integer In New Integer() {14, 19, 20, 36, 37, 38, 39, 42}
                                rSheet.Cells(rowStart, V(ccol)).Value = ""
                            Next
                        Else
                            rSheet.Cells(rowStart, V(12)).Value = jZe
                            rSheet.Cells(rowStart, V(13)).Value = jBigo
                            rSheet.Cells(rowStart, V(40)).Value = jZe
                            rSheet.Cells(rowStart, V(41)).Value = jZe
                            rSheet.Cells(rowStart, V(43)).Value = jBigo
                            rSheet.Cells(rowStart, V(47)).Value = jBigo
                            For Each ccol As Integer In New Integer() {44, 46, 48, 50, 52, 55, 56, 57, 59, 62}
                                If V(ccol) < rSheet.ColumnCount Then rSheet.Cells(rowStart, V(ccol)).Value = ""
                            Next
                        End If
                        Dim jLast As Integer = Math.Min(65, rSheet.ColumnCount - 1)
                        ' Overlay colors cover columns 0 to 65, capped at the last column, and
                        ' replace any blue event text set above.
                        For ccol As Integer = 0 To jLast
                            rSheet.Cells(rowStart, ccol).BackColor = jBg
                            rSheet.Cells(rowStart, ccol).ForeColor = jFg
                        Next
                    End If

                    rowStart += 1
                Next

                ' 행 높이: 계획 열의 줄 수에 맞춤
                Dim rCol As Integer = If(isChangche, V(19), V(52)) ' 계획 열: 창체 col 19, 교과 col 52
                ' Row height follows the line count of the plan column: 3 lines give 3 × 24 + 6 =
                ' 78, and a single line gives 30, raised to the 34 minimum.
                For rr As Integer = 4 To rowStart - 1
                    Dim txt As String = GC(rSheet, rr, rCol)
                    Dim lines As Integer = 1
                    If txt <> "" Then lines = txt.Split({Environment.NewLine}, StringSplitOptions.None).Length
                    rSheet.Rows(rr).Height = Math.Max(34, lines * 24 + 6)
                Next

                ' 계획 열 줄바꿈
                rSheet.Columns(rCol).CellType = New TextCellType() With {.WordWrap = True}
                ' These two widths are set for both forms, because V(52) and V(50) are used
                ' regardless of isChangche.
                rSheet.Columns(V(52)).Width = 280 : rSheet.Columns(V(50)).Width = 140

                ' 주/기간 열에서 같은 값이 이어지면 셀 병합
                Dim isMasterIdx As New List(Of Integer)
                ' Merges runs of equal, non-empty values in the week and period columns. For weeks
                ' "1", "1", "2" in rows 4–6 (rowStart 7): row 5 extends the run, row 6 differs, so
                ' rows 4–5 are spanned; row 6 alone stays unspanned.
                For Each colLetter As Integer In New Integer() {V(2), V(3)}
                    Dim gStartIdx As Integer = 4
                    Dim gEndIdx As Integer = 5
                    While gEndIdx < rowStart
                        Dim pval As String = GC(rSheet, gStartIdx, colLetter)
                        Dim cval As String = GC(rSheet, gEndIdx, colLetter)
                        If cval = pval AndAlso pval <> "" Then
                            gEndIdx += 1
                        Else
                            If gEndIdx - gStartIdx > 1 Then
                                rSheet.AddSpanCell(gStartIdx, colLetter, gEndIdx - gStartIdx, 1)
                            End If
                            If colLetter = V(2) Then isMasterIdx.Add(gEndIdx - 1)
                            gStartIdx = gEndIdx : gEndIdx += 1
                        End If
                    End While
                    If gEndIdx - gStartIdx > 1 Then
                        rSheet.AddSpanCell(gStartIdx, colLetter, gEndIdx - gStartIdx, 1)
                    End If
                Next

                ' The sheet is locked for editing, and LockBackColor Transparent keeps locked
                ' cells from being tinted.
                rSheet.Protect = True
                rSheet.LockBackColor = Color.Transparent
                fpResult.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never

                ' Summary row after the last entry: raw column 2 gets "합시수" and raw column 6 the
                ' entry count. For example, 34 entries give rowStart 38, RowCount 39 and a total
                ' of 34; this also trims extra template rows.
                If rowStart > 4 Then
                    rSheet.RowCount = rowStart + 1
                    rSheet.Cells(rowStart, 2).Value = "합시수" : rSheet.Cells(rowStart, 6).Value = rowStart - 4
                End If

                ' rowStart - 4 is the number of entries written, shown as hours.
                footerLabel.Text = $"  LANLENIX 교육과정 {tyear}  |  {thak}학년 {tban}반  |  {currentSubjectName} {rowStart - 4}시간"
            Catch ex As Exception
                ' In verification mode load errors are logged; otherwise they are shown in a
                ' message. Either way, the title is still updated below.
                If Environment.GetEnvironmentVariable("LANLENIX_TALL_DUMP") = "1" Then
                    Try
                        IO.File.AppendAllText(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "tallall_verify.log"), "로드 예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                    Catch
                    End Try
                Else
                    DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("진도표 로드 오류: " & ex.Message & Environment.NewLine & ex.StackTrace, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            End Try

            Me.Text = $"LANLENIX 교육과정 {tyear} - {currentSubjectName} ({thak}학년 {tban}반 {hakki})"

        Catch ex As Exception
            ' The outer catch covers the template open and the title update.
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("로딩 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End Try
    End Sub

End Class
End Namespace
