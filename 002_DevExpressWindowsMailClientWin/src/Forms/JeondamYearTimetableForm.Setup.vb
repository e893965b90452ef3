Option Strict On
Imports System.IO
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' ★ 앱 시작 경로에서 "프로그램자료"를 찾아 기준 경로 반환
    Private Function GetBasePath() As String
        ' A non-empty gBasePath always wins. Otherwise the search checks the startup folder and at
        ' most six parents for a "프로그램자료" folder, and falls back to the startup folder if none has
        ' it.
        If AppSettings.gBasePath <> "" Then Return AppSettings.gBasePath
        Dim dir = Application.StartupPath
        For i = 0 To 6
            If Directory.Exists(Path.Combine(dir, "프로그램자료")) Then Return dir
            Dim parent = Path.GetDirectoryName(dir)
            ' At a drive root GetDirectoryName returns Nothing or the same path, so the walk stops
            ' there rather than looping.
            If parent Is Nothing OrElse parent = dir Then Exit For
            dir = parent
        Next
        Return Application.StartupPath
    End Function

    Public Sub New()
        InitializeComponent()

        ' ── 개발용: EASYEDU_AIFIT=1 이면 열기(Show) 시점에 AI 자리 맞추기 실행 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_AIFIT") = "1" AndAlso
           System.Environment.GetEnvironmentVariable("EASYEDU_JCHAINCAP") <> "1" Then
            ' This demo is skipped when EASYEDU_JCHAINCAP is also 1, so only the chain demo runs
            ' on Shown.
            AddHandler Shown, AddressOf QueueJeondamAiSisuFit
        End If
        ' ── 개발용: EASYEDU_JCHAINCAP=1 이면 연쇄 옮기기 시연 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_JCHAINCAP") = "1" Then
            AddHandler Shown, AddressOf QueueBasicTimetableAiChain
        End If
        ' ── 개발용: EASYEDU_JAIHEALTHCAP=1 이면 제약 도우미 '시간 살펴보기'까지 시연 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_JAIHEALTHCAP") = "1" Then
            AddHandler Shown, AddressOf QueueHealthCheck
        End If
        ' ── 개발용: EASYEDU_JAITALKCAP=1 이면 제약 도우미 '이렇게 바꾸기'~[적용]까지 시연 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_JAITALKCAP") = "1" Then
            AddHandler Shown, AddressOf QueueWordFix
        End If
        ' ── 개발용: EASYEDU_JMENUCAP=1 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_JMENUCAP") = "1" Then
            AddHandler Shown, AddressOf StartTimer3000Check
        End If
        ' ── 개발용: EASYEDU_085FOCUSPROBE=1 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_085FOCUSPROBE") = "1" Then
            AddHandler Shown, AddressOf StartTimer4000Check
        End If
        ' ── 개발용: EASYEDU_085CLIPPROBE=1 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_085CLIPPROBE") = "1" Then
            AddHandler Shown, AddressOf StartTimer4000Follow
        End If
        ' ── 개발용: EASYEDU_085TEACHPROBE=1 ──
        If System.Environment.GetEnvironmentVariable("EASYEDU_085TEACHPROBE") = "1" Then
            AddHandler Shown, AddressOf StartTimer3500Check
        End If
        ' 과목 찾기 버튼 — '찾기' 한 단어
        btnSubjectFind.Text = "찾기"
        btnSubjectFind.Size = New Size(56, 30)
        btnSubjectFind.Location = New Point(cboSubject.Right + 8, 7)

        ' 시간표 칸 복사·잘라내기·붙이기 단축키 제거
        '   (데이터 보호 - Ctrl+C/X/V 및 Delete 키 동작 차단)

        Try
            SpreadView.AutoClipboard = False
            ' Both maps are cleared because FarPoint uses the WhenAncestorOfFocused map when a
            ' cell editor inside the grid has focus. Clearing only WhenFocused would leave the
            ' keys live while a cell is being edited.
            For Each mode As InputMapMode In {InputMapMode.WhenFocused, InputMapMode.WhenAncestorOfFocused}
                Dim inputMap = SpreadView.GetInputMap(mode)
                inputMap.Put(New Keystroke(Keys.C, Keys.Control), SpreadActions.None)
                inputMap.Put(New Keystroke(Keys.X, Keys.Control), SpreadActions.None)
                inputMap.Put(New Keystroke(Keys.V, Keys.Control), SpreadActions.None)
                inputMap.Put(New Keystroke(Keys.Delete, Keys.None), SpreadActions.None)
            Next
        Catch
        End Try

        ' 되살리기·과목달기 버튼을 필터 패널 오른쪽 위로 옮김.
        Try
            For Each b In {btnRestore, btnApplyTool}
                footerPanel.Controls.Remove(b)
                filterPanel.Controls.Add(b)
                b.Height = 30
                b.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            Next
            btnApplyTool.Location = New Point(filterPanel.ClientSize.Width - btnApplyTool.Width - 12, 7)
            ' btnRestore sits 8 px left of btnApplyTool. The two are shown and hidden together.
            ' The top-right anchor keeps both in place when the panel resizes.
            btnRestore.Location = New Point(btnApplyTool.Left - 8 - btnRestore.Width, 7)
        Catch
        End Try

        AddHandler Shown, AddressOf StartTimer2500ClipboardOff

        ' A specialist starts at grade 1 class 1. Any other user starts at their own grade and
        ' class.
        If AppSettings.Is전담() Then
            selectedGrade = 1
            selectedBan = 1
        Else
            selectedGrade = AppSettings.gHaknyun
            selectedBan = AppSettings.gBan
        End If
        ' An empty term setting falls back to "1학기".
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
        teacherName = If(AppSettings.gTeacher, "")
        tyear = AppSettings.gYear

        If EasyEduDb.DbPath = "" Then
            Try
                ' A failed DB setup is swallowed so the window still opens. InitTeacherCombo tries
                ' again with AppSettings.GetBasePath.
                EasyEduDb.Initialize(GetBasePath())
            Catch
            End Try
        End If

        SetupSemesterCombo()
        ' InitTeacherCombo settles teacherName, and the grade, subject and lock steps that follow
        ' run after it.
        InitTeacherCombo()
        SetDefaultGradeBanForTeacher()
        CreateGradeButtons()
        SetupSubjectCombo()
        UpdateSubjectButtonsVisibility()

        ' ✨ 교사 이름 영역 디자인 적용
        Try
            ApplyTeacherHeaderDesign()
        Catch
        End Try

        SetupHoursSummaryGrid()
        Apply시수머리글표기()

        ' ★ 3·4학년은 시수 요약 그리드에서 실과 열 숨기기
        If selectedGrade >= 3 AndAlso selectedGrade <= 4 AndAlso fpHoursSummary.Sheets.Count > 0 Then
            Dim sv As SheetView = fpHoursSummary.ActiveSheet
            For ci As Integer = 0 To sv.ColumnCount - 1
                If sv.Cells(0, ci).Value IsNot Nothing AndAlso sv.Cells(0, ci).Value.ToString() = "실과" Then
                    sv.Columns(ci).Visible = False
                    Exit For
                End If
            Next
        End If
        SetupHoursToggleButton()
        CreateSisuFloatingForm()
        ' 한글(HWP) 문서 작성 원형 버튼 — 한글 보고서로 저장
        CreateHwpCircleButton()

        ' 마지막 창 위치/크기 복원
        Try
            Dim rb = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            Dim fx As Integer = CInt(My.Computer.Registry.GetValue(rb, "JeondamSiganpyoLeft", -1))
            Dim fy As Integer = CInt(My.Computer.Registry.GetValue(rb, "JeondamSiganpyoTop", -1))
            Dim fw As Integer = CInt(My.Computer.Registry.GetValue(rb, "JeondamSiganpyoWidth", -1))
            Dim fh As Integer = CInt(My.Computer.Registry.GetValue(rb, "JeondamSiganpyoHeight", -1))
            Dim fs As Integer = CInt(My.Computer.Registry.GetValue(rb, "JeondamSiganpyoState", 0))
            ' A missing value reads as -1, so nothing is restored until a width and height over
            ' 100 have been saved. A non-numeric registry value throws and lands in the Catch,
            ' which maximizes.
            If fw > 100 AndAlso fh > 100 Then
                Dim 가용 = Screen.PrimaryScreen.WorkingArea ' 작업표시줄 제외 영역
                ' A saved top-left outside the primary working area (for example a monitor since
                ' removed) is moved to 60,40 inside it.
                If fx < 가용.Left OrElse fy < 가용.Top OrElse fx >= 가용.Right OrElse fy >= 가용.Bottom Then
                    fx = 가용.Left + 60 : fy = 가용.Top + 40
                End If
                Dim 안전 = Screen.FromRectangle(New Rectangle(fx, fy, fw, fh)).WorkingArea
                ' 너비·높이가 안전 영역을 넘으면 줄이기 → 버튼이 화면 안으로
                If fw > 안전.Width Then fw = 안전.Width
                If fh > 안전.Height Then fh = 안전.Height
                If fx + fw > 안전.Right Then fx = 안전.Right - fw
                If fy + fh > 안전.Bottom Then fy = 안전.Bottom - fh
                If fx < 안전.X Then fx = 안전.X
                If fy < 안전.Y Then fy = 안전.Y
                StartPosition = FormStartPosition.Manual
                Location = New Point(fx, fy)
                Size = New Size(fw, fh)
            End If
            ' The window always opens maximized. The restored bounds become the size it returns to
            ' when un-maximized.
            WindowState = FormWindowState.Maximized
        Catch
            WindowState = FormWindowState.Maximized
        End Try

        isLoading = False

        ' This is called directly so the first grid load happens here. The combo setup above ran
        ' while isLoading was still set.
        OnSemesterChanged(Nothing, EventArgs.Empty)

        ' 편집 권한 잠금 반영 (시간 입력 제어)
        ApplyEditLock()

        ' 다른 폼에서 영향시수 저장 등으로 EasyEduDb.HangsaChanged 가 발화하면 즉시 갱신
        AddHandler EasyEduDb.HangsaChanged, AddressOf OnHangsaChangedExternal

        AddHandler Shown, AddressOf QueueFocusInitialWeek
        AddHandler Shown, AddressOf QueueSisuLayoutAndTests
    End Sub

    ''' <summary>
    ''' 지정한 학기·주차(InitialHakki, InitialWeek)의 줄을 찾아 강조하고 포커스를 준다.
    ''' <para>InitialHakki가 현재 학기와 다르면 학기 콤보를 먼저 맞춘 뒤 대상 시트를 다시 잡는다.</para>
    ''' <para>주차 숫자는 0열에 "1주" 문자열로 들어 있으므로 Replace("주","") 후 정수로 비교한다.</para>
    ''' </summary>
    Private Sub FocusInitialWeek()
        Try
            ' InitialWeek of zero or less means no week was requested.
            If InitialWeek <= 0 Then Exit Sub
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Exit Sub
            Dim sv As SheetView = SpreadView.ActiveSheet

            ' 지정된 학기가 다르면 콤보를 먼저 맞춘다.
            If InitialHakki <> "" AndAlso InitialHakki <> hakki Then
                For i As Integer = 0 To cboSemester.Items.Count - 1
                    If cboSemester.Items(i).ToString() = InitialHakki Then
                        cboSemester.SelectedIndex = i
                        Exit For
                    End If
                Next
                ' 콤보 변경으로 그리드 시트가 전환됐을 수 있으므로 포커스 대상 시트를 다시 잡는다.
                sv = SpreadView.ActiveSheet
            End If

            Dim targetRow As Integer = -1
            ' The first two rows are skipped. Hidden rows are skipped so focus never lands on a
            ' week that cannot be seen.
            For r As Integer = 2 To sv.RowCount - 1
                If Not sv.Rows(r).Visible Then Continue For
                Dim t As String = SafeGetText(sv, r, 0).Trim()      ' "1주"
                If t = "" Then Continue For
                Dim n As Integer = 0
                ' "12주" becomes 12. Text that does not parse after removing "주" is ignored.
                If Integer.TryParse(t.Replace("주", "").Trim(), n) Then
                    If n = InitialWeek Then targetRow = r : Exit For
                End If
            Next
            If targetRow < 0 Then Exit Sub

            ' 이 주 줄만 눈에 띄도록 높이를 올리고 배경을 밝게(지금 주차 강조).
            focusedWeekRow = targetRow
            focusedWeekOldHeight = sv.Rows(targetRow).Height
            ' The taller of 1.6x and +22 is used. Example: height 20 becomes 42, and height 50
            ' becomes 80.
            sv.Rows(targetRow).Height = System.Math.Max(focusedWeekOldHeight * 1.6F, focusedWeekOldHeight + 22.0F)
            ' Columns 0 to 7 are highlighted, and the active cell is then put in column 8.
            For cc As Integer = 0 To 7
                sv.Cells(targetRow, cc).BackColor = Color.FromArgb(255, 235, 130)
                sv.Cells(targetRow, cc).Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                sv.Cells(targetRow, cc).ForeColor = Color.FromArgb(20, 20, 20)
            Next
            SpreadView.ShowRow(0, targetRow, VerticalPosition.Center)   ' 지금 주를 화면 한가운데에
            sv.SetActiveCell(targetRow, 8)                       ' 포커스
            Try
                infoLabel.Text = $"{hakki} {InitialWeek}주차 — 지금 주에 맞춰 표시했습니다."
            Catch
            End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 다른 폼에서 영향시수를 저장하면 발생하는 EasyEduDb.HangsaChanged 이벤트를 받아
    '''  해당 학년의 그리드를 즉시 다시 채운다. UI 스레드 보장을 위해 BeginInvoke 사용.
    ''' </summary>
    Private Sub OnHangsaChangedExternal(학년 As Integer)
        Try
            ' This guards against events raised after the window has been closed.
            If IsDisposed OrElse Disposing Then Exit Sub
            ' 전담 모드는 여러 학년(_allTargetGrades)을 한 화면에 보여준다.
            If Not _allTargetGrades.Contains(학년) AndAlso 학년 <> selectedGrade Then Exit Sub
            If InvokeRequired Then
                ' BeginInvoke returns at once, so the thread raising the event never waits for the
                ' reload.
                BeginInvoke(New VoidAction(Sub() LoadData()))
            Else
                LoadData()
            End If
        Catch
        End Try
    End Sub

    '비밀번호 있는 교사 모아두는 곳
    Private myName As String = ""                                   '나
    ''' <summary>
    ''' Unlocks last only as long as this window. A teacher unlocked once is not asked again here.
    ''' </summary>
    Private unlockedTeachers As New HashSet(Of String)              '이번 창에서 풀어준 선생님들
    Private editAllowed As Boolean = True                           '지금 보는 선생님, 고칠 수 있는가
    Private _권한없음보기 As Boolean = False  ' 전담도 교무·연구도 아님 → 조회만

    ' ★ 조회 출처: "" = 평소, "server" = (관리자) 서버 공유본을 잠깐 빌려 봄
    Private _조회출처 As String = ""
    ' ★ 서버를 보겠다고 했는데 공유본이 안 올라와 있을 때
    Private _서버공유본없음 As Boolean = False

    ' 시수 조정 창 (한 장만 들고 다님)
    Private _sisuAdjustForm As SiganpyoAdjustForm = Nothing

    ' 로그인 교사 ID 캐시

    ' ★ 기본 시간표 캐시
    Private _basicCache As New Dictionary(Of String, DataTable)(StringComparer.Ordinal)
    Private _basicFrom As String = "없음"

    Private _suppressSubjectEvent As Boolean = False

    ' 선택 상태 점검 타이머
    Private WithEvents selTimer As New Timer With {.Interval = 100, .Enabled = True}
    Private _lastSelDebug As String = ""

    Private bigyoOrigValue As New Dictionary(Of String, String)
    Private bigyoOrigTag As New Dictionary(Of String, Object)
    Private bigyoCountable As New Dictionary(Of String, Boolean)
    Private eventOrigValue As New Dictionary(Of String, String)
    Private eventOrigTag As New Dictionary(Of String, Object)
    Private eventCountable As New Dictionary(Of String, Boolean)

    Private _bigyoSkippedByEvent As Integer = 0

    ' 키보드/칸 옮기기 시 포커스(주황) 칸의 행·열·원색을 기억 (주간 토글 후 다시 세우기용)
    Private _초점행 As Integer = -1
    Private _초점열 As Integer = -1
    Private _초점원색 As Color = Color.White
    '  주별·시수별 집계표 머리글 높이 (행별 직접 지정)
    Private _hdrRowH0 As Single = -1
    Private _hdrRowH1 As Single = -1

    Private _되살리기 As New List(Of 되살리기수)            '되돌릴 기록
    Private _다시 As New List(Of 되살리기수)             '다시할 기록
    Private _무르는중 As Boolean = False               '되살리기 하는중
    Private _키마지막때 As DateTime = DateTime.MinValue              '마지막 키 입력 때
    Private _키마지막이름 As String = ""             ' 마지막 친 그 칸 이름

    '  마지막 도구 꼬리표의 칸 정보

    ' 이전 시간표 스냅숏 훑기:
    '   restoreViewActive = True 이면 화면은 '임시 표시' 상태.
    '   restoreSnaps = 훑는 중인 스냅숏 목록, restoreSnapPos = 지금 보는 스냅숏 위치,
    '   preRestoreJson/preRestoreDirty = 훑기 전 상태.
    Private restoreViewActive As Boolean = False
    Private restoreSnapPos As Integer = -1
    Private preRestoreJson As String = ""
    Private preRestoreDirty As Boolean = False

    ' 간단히 보기: 좌우 칸 숨김 토글의 현재 상태
    Private _compactView As Boolean = False
    Private _suppressCompactEvent As Boolean = False            ' 프로그램 코드에 의한 이벤트 재진입 차단 플래그
    Private _시수첫점검 As Boolean = False
    Private _kijun030캐시 As New Dictionary(Of String, Dictionary(Of String, Integer))

    ''' <summary>
    '''   마지막 점검 칸의 행·열·값. -1 = 아직 없음.
    ''' </summary>
    Public LastTestRow As Integer = -1
    Public LastTestCol As Integer = -1
    Public LastTestValue As String = ""

    ' 교사 콤보 채우기: 명단 → 서버 교사 목록 → 이관 전담교사 목록
    Private Sub InitTeacherCombo()
        myName = If(AppSettings.gTeacher, "").Trim()
        cboTeacher.Properties.Items.Clear()
        Dim roster As List(Of String) = Nothing
        Dim school As String = If(AppSettings.gSchool, "")
        ' The "초등학교" suffix is added for SyncNames and the server teacher list. GetRoster still
        ' gets the school name as stored.
        If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
        Try
            roster = JeondamRosterSync.GetRoster(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), tyear)
            Try
                JeondamRosterSync.SyncNames(If(AppSettings.gCity, ""), school, tyear, roster)
            Catch
            End Try
        Catch
        End Try

        ' The server teacher list is used only when the roster is missing or empty.
        If roster Is Nothing OrElse roster.Count = 0 Then
            Try
                Dim rows As List(Of Dictionary(Of String, String)) = EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), school, tyear)
                If rows IsNot Nothing Then
                    Dim names As New List(Of String)
                    For Each row In rows
                        ' If a row has no "name" key, the lookup throws. The Catch then leaves
                        ' roster as it was.
                        Dim nm As String = If(row("name"), "").Trim()
                        If nm <> "" Then names.Add(nm)
                    Next
                    roster = names
                End If
            Catch
            End Try
        End If

        If roster IsNot Nothing Then
            For Each rosterName In roster
                cboTeacher.Properties.Items.Add(rosterName)
            Next
        End If

        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            For Each t In EasyEduDb.Get이관전담교사목록(tyear)
                ' Blank names and names already listed are skipped, so the transferred-teacher
                ' list adds no duplicates.
                If t <> "" AndAlso Not cboTeacher.Properties.Items.Contains(t) Then cboTeacher.Properties.Items.Add(t)
            Next
        Catch
        End Try

        Dim envTeacher As String = System.Environment.GetEnvironmentVariable("EASYEDU_JEONDAM_TEACHER")
        ' The environment override applies only when that name is in the combo.
        If Not String.IsNullOrEmpty(envTeacher) AndAlso cboTeacher.Properties.Items.Contains(envTeacher) Then teacherName = envTeacher
        If Not String.IsNullOrEmpty(teacherName) AndAlso cboTeacher.Properties.Items.Contains(teacherName) Then
            cboTeacher.EditValue = teacherName
        ElseIf cboTeacher.Properties.Items.Count > 0 Then
            ' With no usable saved name, the first listed teacher is shown. An empty list leaves
            ' teacherName as "".
            cboTeacher.SelectedIndex = 0
            teacherName = cboTeacher.EditValue.ToString()
        Else
            teacherName = ""
        End If
    End Sub

    ' 지정한 교사의 시간표로 전환 (콤보에 있을 때만)
    Public Sub 교사보기(name As String)
        Try
            ' Names not in the combo are ignored, and the current teacher stays.
            If Not String.IsNullOrEmpty(name) AndAlso cboTeacher.Properties.Items.Contains(name) Then cboTeacher.EditValue = name
        Catch
        End Try
    End Sub

    ' 편집 권한에 따라 시트 모드·버튼·안내 문구 반영
    Private Sub ApplyEditLock()
        Dim t As String = If(teacherName, "").Trim()
        editAllowed = Not IsLocked(t)
        _권한없음보기 = False
        Try
            _권한없음보기 = Not AppSettings.Is전담() AndAlso Not AppSettings.Is교무연구()
        Catch
        End Try
        ' View-only users can never edit, even for a teacher who is unlocked.
        If _권한없음보기 Then editAllowed = False
        Try
            SpreadView.ActiveSheet.OperationMode = If(editAllowed, OperationMode.Normal, OperationMode.ReadOnly)
        Catch
        End Try
        Try
            For Each c As Control In New Control() {btnSave, btnFullSort, btnShareLive, btnAutoFit, btnRestore, btnApplyTool, subjectPanel, lblEditHint}
                If c IsNot Nothing Then c.Visible = editAllowed
            Next
        Catch
        End Try
        Try
            If editAllowed Then
                footerLabel.Text = If(JeondamAuth.IsMine(myName, t), "  내 전담연간시간표 — 자유롭게 수정할 수 있습니다.", "  " & t & " 선생님 시간표 — 지금은 고칠 수 있습니다.")
            ElseIf _권한없음보기 Then
                If _서버공유본없음 Then
                    footerLabel.Text = "  " & t & " 선생님 시간표 — 조회 전용입니다. 서버에 등록된 공유본이 없습니다. 전담 선생님이 [전체 시간표에 등록]하면 여기서 볼 수 있습니다."
                Else
                    footerLabel.Text = "  " & t & " 선생님 시간표 — 조회 전용입니다 (서버 공유본). 고치기·저장은 전담 선생님 본인 또는 교무·연구 담당만 할 수 있습니다."
                End If
            Else
                footerLabel.Text = "  " & t & " 선생님 시간표 — 조회 전용입니다. [잠금 해제]로 그 선생님 비밀번호를 넣으면 고칠 수 있습니다."
            End If
            ' The unlock button is offered only when a password could help. It is hidden for
            ' view-only users.
            If btnUnlock IsNot Nothing Then btnUnlock.Visible = Not editAllowed AndAlso Not _권한없음보기
            Try
                If btnWebSave IsNot Nothing Then btnWebSave.Visible = Not _권한없음보기
            Catch
            End Try
        Catch
        End Try
        Try
            J배지갱신Async()
        Catch
        End Try
    End Sub

    ' 본인·교무연구·이미 푼 교사·비밀번호 없는 교사는 잠기지 않음
    Private Function IsLocked(t As String) As Boolean
        ' The checks run in order: own timetable, then the 교무연구 role, then earlier unlocks, then
        ' the password state.
        If JeondamAuth.IsMine(myName, t) Then
            Return False
        ElseIf AppSettings.Is교무연구() Then
            Return False
        ElseIf unlockedTeachers.Contains(t) Then
            Return False
        ElseIf JeondamAuth.잠겼나(t) <> 1 Then
            unlockedTeachers.Add(t)
            Return False
        Else
            Return True
        End If
    End Function

    ' 고치기 전에 권한 확인 — 잠긴 교사는 비밀번호로 풀기
    Private Function EnsureEditable() As Boolean
        If _권한없음보기 Then
            Try
                ShareGuard.전담본인또는교무연구("전담 연간시간표 고치기")
            Catch
            End Try
            ' View-only users always get False, after ShareGuard has had its say.
            Return False
        End If
        Dim t As String = If(teacherName, "").Trim()
        If Not IsLocked(t) Then Return True
        Dim pw As String = InputPass(JeondamGridStyle.표시아이디(t) & " 시간표를 고치려면 그 선생님의 로그인 비밀번호를 넣으십시오.")
        ' Nothing means the prompt was cancelled. An empty string still goes to Verify.
        If pw Is Nothing Then Return False
        If JeondamAuth.Verify(t, pw) Then
            unlockedTeachers.Add(t)
            ' The lock is applied again so the grid mode, buttons and footer switch to editable
            ' right away.
            ApplyEditLock()
            Return True
        End If
        EduMsg.Show(If(EzAccountClient.LastWasLocked(), "비밀번호를 여러 번 틀려 10분 동안 잠겼습니다. 조금 뒤에 다시 해 주세요.", "비밀번호가 맞지 않습니다."), "전담 연간시간표", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Return False
    End Function

End Class
End Namespace
