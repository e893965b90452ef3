' Lets a user pick a textbook publisher for each subject of one grade (3 to 6), shows the saved
' picks of the paired grade beside them as read-only reference, and saves the picks. The
' constructor registers the per-subject controls, lays out the rows for the current subject list,
' fills each publisher list, loads saved picks and reference picks, and applies edit rights; the
' grade buttons repeat the same sequence. Saved picks are read from the server API first, then
' from the legacy MariaDB web database, then from the local SQLite 설정 table. Saving writes the
' local SQLite table in one transaction, then the per-semester selection tables and curriculum
' auto-fill, then the web through the API with a MariaDB fallback.
Imports System.Data.SQLite
Imports DevExpress.XtraEditors
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Public Class TextbookSelectForm
    Inherits EduXtraForm
    ''' <summary>
    ''' Root folder handed to EasyEduDb.Initialize whenever EasyEduDb.DbPath is still empty, so each
    ''' local database access in this form can run first.
    ''' </summary>
    Private ReadOnly basePath As String = AppSettings.GetBasePath()

    ''' <summary>
    ''' Grade whose picks are edited; every load and save key is built from it, and the grade
    ''' buttons overwrite it.
    ''' </summary>
    Private thak As Integer = AppSettings.gHaknyun
    Private tyear As String = AppSettings.gYear

    ''' <summary>
    ''' The three maps are keyed by the subject names used in subjects34/subjects56, and they must
    ''' hold every name in those arrays: OnSave indexes allSubjectCombos without checking the key.
    ''' </summary>
    Private ReadOnly allSubjectCombos As New Dictionary(Of String, DevExpress.XtraEditors.ComboBoxEdit)
    ''' <summary>
    ''' Each array is ordered label, combo, homepage button; UpdateSubjectVisibility, the button
    ''' styling loop and OnWebButtonClick rely on indexes 0, 1 and 2 holding exactly these.
    ''' </summary>
    Private ReadOnly allSubjectSets As New Dictionary(Of String, Control())
    Private ReadOnly allSubjectRefs As New Dictionary(Of String, DevExpress.XtraEditors.TextEdit)
    ''' <summary>
    ''' Index i belongs to grade i + 3, as UpdateGradeButtons assumes.
    ''' </summary>
    Private gradeButtons() As Button

    ' 학년군 매핑
    ' 대원칙: "3-4학년 = 7과목 (실과 제외) / 5-6학년만 실과 포함"
    '   thak=3 (3-4학년 군): 사회, 수학, 과학, 체육, 음악, 미술, 영어 (7개)
    '   thak=4 (3-4학년 군): 사회, 수학, 과학, 체육, 음악, 미술, 영어 (7개)
    '   thak=5 (5-6학년 군): 사회, 수학, 과학, 실과, 체육, 음악, 미술, 영어 (8개)
    '   thak=6 (5-6학년 군): 사회, 수학, 과학, 실과, 체육, 음악, 미술, 영어 (8개)
    Private ReadOnly subjects34() As String = {"사회", "수학", "과학", "체육", "음악", "미술", "영어"}
    ''' <summary>
    ''' Array order is row order on screen. Storage keys use only a subject's first character, which
    ''' is distinct for every entry in both arrays, so no two subjects of one grade share a key.
    ''' </summary>
    Private ReadOnly subjects56() As String = {"사회", "수학", "과학", "실과", "체육", "음악", "미술", "영어"}

    Public Sub New()
        MyBase.New()
        InitializeComponent()

        ' 아이콘 설정
        Try
            ' Uses the first embedded resource whose name ends with the icon file name; if none
            ' matches or loading throws, the form keeps its default icon.
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rn In asm.GetManifestResourceNames()
                If rn.EndsWith("EasyEdu.ico") Then
                    Using st = asm.GetManifestResourceStream(rn)
                        Me.Icon = New Icon(st)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try

        ' Grades below 3 are raised to 3. Values above 6 pass through and fall into the grade 5–6
        ' branches of GetCurrentSubjects and RefGrade, with no grade button highlighted.
        If thak < 3 Then thak = 3

        ' Order matters: the control maps must exist before layout, and the permission step runs
        ' last so its read-only notice replaces any status text the loads set.
        SetupControls()
        UpdateSubjectVisibility()
        LoadPublishers()
        LoadSaved()
        LoadRefSaved()
        ' 부분 권한 적용
        ' 교무/담임: 보기+저장, 일반교사: 보기만
        편집권한적용()
    End Sub

    ''' <summary>
    ''' Rights are evaluated again when the form is shown; any failure there is ignored, so the
    ''' state set in the constructor stays.
    ''' </summary>
    Private Sub TextbookSelectForm_Shown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Shown
        Try
            ' 부분 권한 적용
            ' 외부 오픈 시점에 권한 변동 가능 → Shown 시 재평가
            편집권한적용()
        Catch
        End Try
        EduStartAnchor.Apply(Me)
    End Sub

    Private Sub SetupControls()
        ' 교과 컨트롤 그룹 등록
        allSubjectSets("국어") = {lbl국어, cbo국어, btnWeb국어}
        ' Subjects outside the current grade's array are registered too but stay hidden, because
        ' UpdateSubjectVisibility hides every set before showing the listed ones.
        allSubjectSets("사회") = {lbl사회, cbo사회, btnWeb사회}
        allSubjectSets("도덕") = {lbl도덕, cbo도덕, btnWeb도덕}
        allSubjectSets("수학") = {lbl수학, cbo수학, btnWeb수학}
        allSubjectSets("과학") = {lbl과학, cbo과학, btnWeb과학}
        allSubjectSets("실과") = {lbl실과, cbo실과, btnWeb실과}
        allSubjectSets("체육") = {lbl체육, cbo체육, btnWeb체육}
        allSubjectSets("음악") = {lbl음악, cbo음악, btnWeb음악}
        allSubjectSets("미술") = {lbl미술, cbo미술, btnWeb미술}
        allSubjectSets("영어") = {lbl영어, cbo영어, btnWeb영어}
        allSubjectSets("바른생활") = {lbl바른생활, cbo바른생활, btnWeb바른생활}
        allSubjectSets("슬기로운생활") = {lbl슬기, cbo슬기, btnWeb슬기}
        allSubjectSets("즐거운생활") = {lbl즐거운, cbo즐거운, btnWeb즐거운}

        ' 콤보 매핑
        allSubjectCombos("국어") = cbo국어
        allSubjectCombos("사회") = cbo사회
        allSubjectCombos("도덕") = cbo도덕
        allSubjectCombos("수학") = cbo수학
        allSubjectCombos("과학") = cbo과학
        allSubjectCombos("실과") = cbo실과
        allSubjectCombos("체육") = cbo체육
        allSubjectCombos("음악") = cbo음악
        allSubjectCombos("미술") = cbo미술
        allSubjectCombos("영어") = cbo영어
        allSubjectCombos("바른생활") = cbo바른생활
        allSubjectCombos("슬기로운생활") = cbo슬기
        allSubjectCombos("즐거운생활") = cbo즐거운

        ' 참고 필드 매핑 (교과명 → txtRef 교과명)
        allSubjectRefs("사회") = txtRef사회
        ' Only subjects that can appear in subjects34/subjects56 get a reference box; LoadRefSaved
        ' and UpdateSubjectVisibility skip any subject missing here.
        allSubjectRefs("수학") = txtRef수학
        allSubjectRefs("과학") = txtRef과학
        allSubjectRefs("실과") = txtRef실과
        allSubjectRefs("체육") = txtRef체육
        allSubjectRefs("음악") = txtRef음악
        allSubjectRefs("미술") = txtRef미술
        allSubjectRefs("영어") = txtRef영어

        ' 참고 필드: 편집 불가, 읽기전용, 가운데 정렬
        For Each c In allSubjectRefs.Values
            ' Reference boxes only display the paired grade's saved pick, so they take no input
            ' and no tab focus.
            c.Properties.ReadOnly = True
            c.TabStop = False
            c.Properties.Appearance.Font = New Font("맑은 고딕", 11)
            c.Properties.Appearance.Options.UseFont = True
            c.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            c.Properties.Appearance.Options.UseTextOptions = True
            ' ReadOnly 상태에서도 밝게 유지 (흐려지는 것 방지)
            c.Properties.AppearanceReadOnly.Font = New Font("맑은 고딕", 11)
            ' AppearanceReadOnly is set separately because the editor uses it instead of
            ' Appearance while ReadOnly is true.
            c.Properties.AppearanceReadOnly.BackColor = Color.FromArgb(245, 247, 250)
            c.Properties.AppearanceReadOnly.ForeColor = Color.FromArgb(95, 100, 110)
            c.Properties.AppearanceReadOnly.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            c.Properties.AppearanceReadOnly.Options.UseFont = True
            c.Properties.AppearanceReadOnly.Options.UseBackColor = True
            c.Properties.AppearanceReadOnly.Options.UseForeColor = True
            c.Properties.AppearanceReadOnly.Options.UseTextOptions = True
        Next

        ' Must be assigned before UpdateGradeButtons runs at the end of this method.
        gradeButtons = {btnGrade3, btnGrade4, btnGrade5, btnGrade6}
        lblYear.Text = tyear & " 학년도"

        ' 학교정보: 시도 / 학교명
        Dim infoLines As New List(Of String)
        If Not String.IsNullOrWhiteSpace(AppSettings.gCity) Then infoLines.Add(AppSettings.gCity.Trim())
        If Not String.IsNullOrWhiteSpace(AppSettings.gSchool) Then infoLines.Add(AppSettings.gSchool.Trim())
        ' Joins only the non-blank parts with two spaces; with neither city nor school set the
        ' label is empty.
        lblIdentity.Text = String.Join("  ", infoLines)

        ' ComboBoxEdit 스타일
        For Each combo In allSubjectCombos.Values
            ' With the wheel disabled, scrolling over the form cannot silently change a selected
            ' publisher.
            combo.Properties.AllowMouseWheel = False
            ' Replaces whatever buttons the designer added with a single standard drop-down
            ' button.
            combo.Properties.Buttons.Clear()
            combo.Properties.Buttons.Add(New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo))
            combo.Properties.Appearance.Font = New Font("맑은 고딕", 11)
            combo.Properties.Appearance.Options.UseFont = True
            combo.Properties.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
            combo.Properties.Appearance.Options.UseTextOptions = True
            ' 드롭다운 목록 폰트
            combo.Properties.AppearanceDropDown.Font = New Font("맑은 고딕", 11)
            combo.Properties.AppearanceDropDown.Options.UseFont = True
        Next

        ' 홈페이지 버튼 스타일
        For Each objArr In allSubjectSets.Values
            ' The third control of each set must be a SimpleButton, or this cast throws and
            ' construction stops.
            Dim btn = CType(objArr(2), DevExpress.XtraEditors.SimpleButton)
            btn.Text = "홈페이지 →"
            btn.Appearance.BackColor = Color.FromArgb(240, 246, 252)
            btn.Appearance.ForeColor = Color.FromArgb(47, 111, 180)
            btn.Appearance.BorderColor = Color.FromArgb(47, 111, 180)
            btn.Appearance.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
            btn.Appearance.Options.UseBackColor = True
            btn.Appearance.Options.UseForeColor = True
            btn.Appearance.Options.UseBorderColor = True
            btn.Appearance.Options.UseFont = True
        Next

        ' 학년 버튼 + 저장 버튼 둥근 모서리
        For Each btn In gradeButtons
            ' The region is built from the button's size at this moment and is not rebuilt if the
            ' button is resized later.
            RoundControl(btn, 8)
        Next
        RoundControl(btnSave, 8)

        UpdateGradeButtons()
    End Sub

    ''' <summary>
    ''' r is the width and height of each corner arc's bounding box. For w=100, h=40, r=8 the arcs
    ''' sit at (0,0), (91,0), (91,31) and (0,31); the -1 keeps the right and bottom edges inside the
    ''' control.
    ''' </summary>
    Private Sub RoundControl(c As Control, r As Integer)
        Dim w = c.Width
        Dim h = c.Height
        ' A control with no size yet gets no region rather than a degenerate one.
        If w <= 0 OrElse h <= 0 Then Exit Sub
        Dim path As New Drawing2D.GraphicsPath()
        path.AddArc(0, 0, r, r, 180, 90)
        path.AddArc(w - r - 1, 0, r, r, 270, 90)
        path.AddArc(w - r - 1, h - r - 1, r, r, 0, 90)
        path.AddArc(0, h - r - 1, r, r, 90, 90)
        path.CloseFigure()
        c.Region = New Region(path)
    End Sub

    ''' <summary>현재 학년에 존재하는 교과 목록 반환</summary>
    Private Function GetCurrentSubjects() As String()
        ' Grades 3 and 4 give the seven-subject list; every other value gives the eight-subject
        ' list that includes 실과.
        Select Case thak
            Case 3, 4
                Return subjects34
            Case Else  ' 5, 6
                Return subjects56
        End Select
    End Function

    ''' <summary>3↔4, 5↔6 쌍에서 상대 학년</summary>
    Private Function RefGrade() As Integer
        ' Any value other than 3, 4 or 5 is treated as grade 6 and paired with 5.
        Select Case thak
            Case 3 : Return 4
            Case 4 : Return 3
            Case 5 : Return 6
            Case Else : Return 5
        End Select
    End Function

    ''' <summary>학년에 따라 교과 표시/숨김 + 참고 열 머리말</summary>
    Private Sub UpdateSubjectVisibility()
        ' Layout state is rebuilt from scratch on every call, so it is safe to call again after a
        ' grade change.
        Dim subjects = GetCurrentSubjects()
        Dim rGrade = RefGrade()

        ' 전부 숨기기
        For Each kv In allSubjectSets
            For Each c As Control In kv.Value
                c.Visible = False
            Next
        Next
        For Each c As Control In allSubjectRefs.Values
            c.Visible = False
        Next

        ' 열 위치: thak < rGrade 면 thak이 왼쪽, rGrade가 오른쪽
        '          thak > rGrade 면 rGrade가 왼쪽, thak이 오른쪽
        Dim leftX As Integer, rightX As Integer
        Dim selColor = Color.FromArgb(41, 105, 175)
        Dim refColor = Color.FromArgb(130, 135, 145)
        ' The lower grade always takes the left column. For thak=4, rGrade=3, so combos go to
        ' x=484 and reference boxes to x=112, with headers "3학년 (참고)" left and "4학년 (선택)" right.
        If thak < rGrade Then
            leftX = 112 : rightX = 484
            lblColLeft.Text = thak & "학년 (선택)"
            lblColRight.Text = rGrade & "학년 (참고)"
            lblColLeft.ForeColor = selColor
            lblColRight.ForeColor = refColor
        Else
            leftX = 484 : rightX = 112
            lblColLeft.Text = rGrade & "학년 (참고)"
            lblColRight.Text = thak & "학년 (선택)"
            lblColLeft.ForeColor = refColor
            lblColRight.ForeColor = selColor
        End If

        ' 열 머리말 위치 (항상 같은 위치)
        lblColLeft.Location = New Point(112, 34)
        lblColRight.Location = New Point(484, 34)
        lblColLeft.Size = New Size(360, 28)
        lblColRight.Size = New Size(360, 28)
        lblColLeft.Visible = True
        lblColRight.Visible = True

        ' 과목 표시 + 행 위치 계산
        Dim visibleCount As Integer = 0

        For Each subName As String In subjects
            If allSubjectSets.ContainsKey(subName) Then
                Dim objs = allSubjectSets(subName)
                ' Rows are 52 pixels apart from y=72, so the eighth row (visibleCount 7) starts at
                ' y=436.
                Dim rowY = 72 + visibleCount * 52

                ' 콤보 (선택 열)
                objs(1).Location = New Point(leftX, rowY)
                objs(1).Size = New Size(360, 38)
                objs(1).Visible = True
                ' The height is read back after setting the size, so the label, reference box and
                ' button match whatever height the combo actually took.
                Dim rowH = objs(1).Height

                ' 과목 라벨 (왼쪽)
                CType(objs(0), Label).TextAlign = ContentAlignment.MiddleRight
                objs(0).Location = New Point(16, rowY)
                objs(0).Size = New Size(90, rowH)
                objs(0).Visible = True

                ' 참고 필드 (참고 열)
                If allSubjectRefs.ContainsKey(subName) Then
                    allSubjectRefs(subName).Location = New Point(rightX, rowY)
                    allSubjectRefs(subName).Size = New Size(360, rowH)
                    allSubjectRefs(subName).Visible = True
                End If

                ' 홈페이지 버튼 (맨 오른쪽)
                objs(2).Location = New Point(856, rowY)
                objs(2).Size = New Size(150, rowH)
                objs(2).Visible = True

                visibleCount += 1
            End If
        Next

        ' GroupBox 크기 조정
        grpSubjects.Text = "검정교과서 선택 — " & Math.Min(thak, rGrade) & "·" & Math.Max(thak, rGrade) & "학년군 함께 보기"
        ' For 8 rows: 72 + 416 + 15 = 503, and the form height below becomes 102 + 503 + 26 + 48 +
        ' 20 = 699; for 7 rows these are 451 and 647.
        Dim groupH = 72 + visibleCount * 52 + 15
        grpSubjects.Size = New Size(grpSubjects.Width, groupH)

        ' 폼 크기 조정
        Dim formH = 102 + groupH + 26 + 48 + 20
        Me.ClientSize = New Size(Me.ClientSize.Width, formH)
    End Sub

    ''' <summary>
    ''' Highlights only the button whose grade equals thak, in a darker fill with a larger bold
    ''' font; the others get the light style.
    ''' </summary>
    Private Sub UpdateGradeButtons()
        For i As Integer = 0 To gradeButtons.Length - 1
            Dim grade = i + 3
            Dim isActive = (grade = thak)

            gradeButtons(i).BackColor = If(isActive, Color.FromArgb(41, 105, 175), Color.FromArgb(219, 234, 247))
            gradeButtons(i).ForeColor = If(isActive, Color.White, Color.FromArgb(41, 110, 170))
            gradeButtons(i).Font = New Font("맑은 고딕", If(isActive, 10, 9), If(isActive, FontStyle.Bold, FontStyle.Regular))
        Next
    End Sub

    Private Sub LoadPublishers()
        Dim subjects = GetCurrentSubjects()
        Dim total = 0
        Me.Cursor = Cursors.WaitCursor
        Try
            For Each subName As String In subjects
                If Not allSubjectCombos.ContainsKey(subName) Then Continue For
                Dim cbo = allSubjectCombos(subName)
                ' The list is rebuilt per grade; the blank first entry lets the user clear a pick,
                ' which OnSave treats as a deletion.
                cbo.Properties.Items.Clear()
                cbo.Properties.Items.Add("")

                Dim pubs As List(Of String) = Nothing
                ' A failure for one subject leaves only its blank entry and does not stop the
                ' other subjects.
                Try
                    pubs = LoadPublishersFromWeb(subName)
                Catch
                End Try

                If pubs IsNot Nothing AndAlso pubs.Count > 0 Then
                    cbo.Properties.Items.AddRange(pubs.ToArray())
                    ' Counts subjects that received a non-empty list, not publishers; the warning
                    ' below shows only when no subject got one.
                    total += 1
                End If
            Next
        Finally
            ' Restores the cursor even if filling a list throws.
            Me.Cursor = Cursors.Default
        End Try

        If total = 0 Then
            Try : statusLabel.Text = "  * 출판사 목록을 받지 못했습니다 — 인터넷 연결을 확인해 주세요." : Catch : End Try
        End If
    End Sub

    ' 부분 권한 적용: 본인 학년 담임 + 교무/연구 = 편집 / 그 외 = 보기만
    ' 교과서는 담임이 본인 학년 운영 책임 영역이므로 학년별로 편집 권한을 나눔
    Private Sub 편집권한적용()
        Dim canEdit As Boolean = False
        Try
            ' A failed rights check leaves canEdit False, so the form falls back to view-only.
            ' gHaknyun is compared with the grade on screen, so a homeroom teacher can edit only
            ' while their own grade is selected.
            canEdit = AppSettings.Is교무연구() OrElse (AppSettings.Is담임() AndAlso AppSettings.gHaknyun = thak)
        Catch
        End Try

        ' 1) 출판사 콤보 ReadOnly
        Try
            For Each kv In allSubjectCombos
                ' Read-only combos still show their saved text but cannot be changed.
                kv.Value.Properties.ReadOnly = Not canEdit
            Next
        Catch
        End Try

        ' 2) 저장 버튼 숨김
        Try
            ' Without the save button OnSave cannot be reached, so view-only users cannot write
            ' anything.
            Me.btnSave.Visible = canEdit
        Catch
        End Try

        ' 3) 안내 메시지
        Try
            If Not canEdit Then
                statusLabel.Text = "  * " & thak & "학년 검인정은 " & thak & "학년 담임 선생님과 교무·연구 담당만 고칠 수 있습니다 (보기만)"
            End If
        Catch
        End Try
    End Sub

    Private Sub GradeButton_Click(sender As Object, e As EventArgs) Handles btnGrade3.Click, btnGrade4.Click, btnGrade5.Click, btnGrade6.Click
        Dim btn = CType(sender, Button)
        ' Each grade button's Tag must hold its grade number as an integer, or CInt throws.
        thak = CInt(btn.Tag)

        UpdateGradeButtons()

        ' 리스트 초기화
        For Each cbo In allSubjectCombos.Values
            ' Needed because LoadSaved only sets subjects it finds, so without this a pick from
            ' the previous grade would stay in a shared combo.
            cbo.Text = ""
        Next

        UpdateSubjectVisibility()
        LoadPublishers()
        LoadSaved()
        LoadRefSaved()
        ' 학년 변경 후 권한 즉시 재적용
        편집권한적용()
    End Sub

    ''' <summary>
    ''' Returns the publisher list for one subject of the current grade; Nothing means it failed,
    ''' and an empty list means the web database could not be reached or held no rows.
    ''' </summary>
    Private Function LoadPublishersFromWeb(subj As String) As List(Of String)
        Try
            ' 출판사 목록 키: 고정 접두어 + 학년 + 과목 첫 글자
            Dim sj = If(subj IsNot Nothing AndAlso subj.Length > 0, subj.Substring(0, 1), "")
            Dim serverId = "경기사랑해요" & thak & sj
            Dim res As New List(Of String)

            ' === 서버 API 우선 ===
            If EduApiClient.UseServerApi() Then
                Dim pubs = EduApiClient.GumPublishers(tyear, serverId)
                ' Any non-Nothing API answer, even an empty list, is final; MariaDB is tried only
                ' when the API is off or returns Nothing.
                If pubs IsNot Nothing Then Return pubs
            End If

            ' === 웹 DB(MariaDB) fallback ===
            Dim web As New MariaDB()
            web.DBConnect = LegacyWebDb.Conn
            If web.Connect() Then
                web.Close()
                ' The table name carries tyear, so each year's lists are read from their own
                ' table; "order by num" keeps the stored order for the drop-down.
                If web.ExecuteRead("Select gum From gumbasic" & tyear & " Where myid='" & serverId.Replace("'", "''") & "' order by num") Then
                    While web.ReadNext()
                        Dim p As String = web.Read(0)
                        ' Blank rows are dropped and entries are trimmed before they reach the
                        ' combo.
                        If p IsNot Nothing AndAlso p.Trim() <> "" Then
                            res.Add(p.Trim())
                        End If
                    End While
                End If
                web.Close()
                web.Exit()
            End If
            Return res
        Catch
            Return Nothing
        End Try
    End Function

    Private Function MakeMyId(subj As String) As String
        Return MakeMyIdFor(thak, subj)
    End Function

    ''' <summary>
    ''' Builds the storage key for a grade and subject: city, school name without its school-level
    ''' suffix, grade, and the subject's first character. City "서울", school "한빛초등학교", grade 4 and 과학
    ''' give "서울한빛4과".
    ''' </summary>
    Private Function MakeMyIdFor(grade As Integer, subj As String) As String
        Dim city = AppSettings.gCity
        Dim school As String = AppSettings.gSchool
        school = school.Replace("초등학교", "").Replace("중학교", "").Replace("고등학교", "").Trim()
        ' An empty subject keeps the key without a subject character; a Nothing subject or school
        ' would throw here.
        Dim sj = If(subj.Length > 0, subj.Substring(0, 1), subj)
        Return city & school & grade & sj
    End Function

    ''' <summary>참고 학년(3↔4, 5↔6)의 선택된 교과서 로드</summary>
    Private Sub LoadRefSaved()
        ' Reads the paired grade's picks into the reference boxes; the local table is tried only
        ' when the API produced no non-blank pick at all.
        Dim refGr = RefGrade()
        Dim subjects = GetCurrentSubjects()

        ' 참고 필드 초기화
        For Each c In allSubjectRefs.Values
            c.Text = ""
        Next

        ' Keyed by subject name in both branches, so the display loop below does not care which
        ' source filled it.
        Dim cache As New Dictionary(Of String, String)

        ' 서버 API 우선
        Try
            If EduApiClient.UseServerApi() Then
                Dim serverKeys As New List(Of String)()
                Dim keyBySub As New Dictionary(Of String, String)()
                For Each s In subjects
                    Dim k = MakeMyIdFor(refGr, s)
                    keyBySub(s) = k
                    serverKeys.Add(k)
                Next
                Dim gum = EduApiClient.GumSelected(serverKeys)
                If gum IsNot Nothing Then
                    For Each s In subjects
                        Dim k As String = keyBySub(s)
                        ' Blank answers count as not chosen and are not cached.
                        If gum.ContainsKey(k) AndAlso gum(k).Trim() <> "" Then
                            cache(s) = gum(k).Trim()
                        End If
                    Next
                End If
            End If
        Catch
        End Try

        ' 로컬 DB fallback
        If cache.Count = 0 Then
            Try
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
                Using db = EasyEduDb.GetConnection()
                    ' Local keys have the form 검인정_{grade}_{subject}; stripping the prefix leaves
                    ' the subject name that OnSave wrote, which is then matched against the
                    ' current subject list.
                    Using cmd As New SQLiteCommand("SELECT 키, 값 FROM 설정 WHERE 키 LIKE '검인정_" & refGr & "_%'", db)
                        Using reader = cmd.ExecuteReader()
                            While reader.Read()
                                Dim key As String = reader.GetString(0).Replace("검인정_" & refGr & "_", "")
                                Dim val As String = reader.GetString(1)
                                If val.Trim() <> "" Then
                                    cache(key) = val.Trim()
                                End If
                            End While
                        End Using
                    End Using
                End Using
            Catch
            End Try
        End If

        ' 참고 필드에 값 세팅
        Dim displayCount = 0
        For Each sub_ In subjects
            If Not allSubjectRefs.ContainsKey(sub_) Then Continue For
            Dim refText As String
            If cache.ContainsKey(sub_) Then
                refText = cache(sub_)
                displayCount += 1
            Else
                ' Subjects without a saved pick show this marker instead of staying empty.
                refText = "(미선택)"
            End If
            allSubjectRefs(sub_).Text = refText
        Next
    End Sub

    ''' <summary>
    ''' Fills the current grade's combos with saved picks, trying three sources in turn. The first
    ''' source that yields at least one non-blank pick sets the status and returns; in every other
    ''' case the local SQLite step at the end still runs.
    ''' </summary>
    Private Sub LoadSaved()
        Dim subjects = GetCurrentSubjects()
        Dim serverChecked As Boolean = False

        ' 서버 API 우선, 서버 확인 실패 시에만 웹 테이블 직접 접속
        If EduApiClient.UseServerApi() Then
            Dim keyBySub As New Dictionary(Of String, String)()
            Dim serverKeys As New List(Of String)()
            For Each subName As String In subjects
                Dim k = MakeMyId(subName)
                keyBySub(subName) = k
                serverKeys.Add(k)
            Next
            Dim gum = EduApiClient.GumSelected(serverKeys)
            If gum IsNot Nothing Then
                ' A non-Nothing API answer marks the server as reachable, so the MariaDB step
                ' below is skipped even if the answer holds no picks.
                serverChecked = True
                Dim serverCount = 0
                For Each subName As String In subjects
                    Dim k As String = keyBySub(subName)
                    ' Only non-blank picks are applied; combos of subjects without a pick keep
                    ' their current text, which GradeButton_Click has already cleared.
                    If gum.ContainsKey(k) AndAlso gum(k).Trim() <> "" AndAlso allSubjectCombos.ContainsKey(subName) Then
                        allSubjectCombos(subName).Text = gum(k).Trim()
                        serverCount += 1
                    End If
                Next

                If serverCount > 0 Then
                    Dim stDateSrv = ""
                    Try
                        If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
                        Using dbA = EasyEduDb.GetConnection()
                            ' The per-grade stamp written by OnSave is appended to the status when
                            ' it exists; a failed lookup only leaves it out.
                            Using cmdST = New SQLiteCommand("SELECT 값 FROM 설정 WHERE 키='검인정_최종저장_" & thak & "'", dbA)
                                Dim ver = cmdST.ExecuteScalar()
                                If ver IsNot Nothing Then stDateSrv = " | 저장: " & ver.ToString()
                            End Using
                        End Using
                    Catch
                    End Try
                    statusLabel.Text = "  *웹 DB에서 로드됨 (" & thak & "학년, " & serverCount & "건)" & stDateSrv
                    Return
                End If
                ' Reached when the server answered but held no picks; this message stays unless
                ' the local step below finds a save stamp.
                statusLabel.Text = "  * 아직 고른 교과서가 없습니다 (" & thak & "학년)"
            End If
        End If

        If Not serverChecked Then
            ' 웹 DB에서 과목별 로드
            Try
                Dim web As New MariaDB()
                web.DBConnect = LegacyWebDb.Conn
                If web.Connect() Then
                    Dim gcount = 0
                    For Each subName As String In subjects
                        Dim myid = MakeMyId(subName)
                        web.Close()
                        ' Queried once per subject; only the first row is used.
                        If web.ExecuteRead("Select gum From gum Where myid='" & myid.Replace("'", "''") & "'") Then
                            If web.ReadNext() Then
                                Dim val As String = web.Read(0)
                                If val IsNot Nothing AndAlso val.Trim() <> "" Then
                                    If allSubjectCombos.ContainsKey(subName) Then
                                        allSubjectCombos(subName).Text = val.Trim()
                                        gcount += 1
                                    End If
                                End If
                            End If
                        End If
                    Next
                    web.Close()
                    web.Exit()
                    If gcount > 0 Then
                        Dim stDate = ""
                        Try
                            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
                            Using db = EasyEduDb.GetConnection()
                                Using cmdST = New SQLiteCommand("SELECT 값 FROM 설정 WHERE 키='검인정_최종저장_" & thak & "'", db)
                                    Dim ver = cmdST.ExecuteScalar()
                                    If ver IsNot Nothing Then stDate = " | 저장: " & ver.ToString()
                                End Using
                            End Using
                        Catch
                        End Try
                        statusLabel.Text = "  *웹 DB에서 로드됨 (" & thak & "학년, " & gcount & "건)" & stDate
                        Return
                    End If
                    ' As at the server branch, the local step still runs after this message.
                    statusLabel.Text = "  * 아직 고른 교과서가 없습니다 (" & thak & "학년)"
                End If
            Catch
            End Try
        End If

        ' 로컬 DB fallback
        Try
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
            Using db = EasyEduDb.GetConnection()
                ' Loads every stored value for this grade, blanks included, so a subject saved as
                ' empty shows empty here.
                Using cmd As New SQLiteCommand("SELECT 키, 값 FROM 설정 WHERE 키 LIKE '검인정_" & thak & "_%'", db)
                    Using reader = cmd.ExecuteReader()
                        While reader.Read()
                            Dim key As String = reader.GetString(0).Replace("검인정_" & thak & "_", "")
                            Dim val As String = reader.GetString(1)
                            If allSubjectCombos.ContainsKey(key) Then
                                allSubjectCombos(key).Text = val
                            End If
                        End While
                    End Using
                End Using
                ' Prefers the per-grade stamp and falls back to the stamp shared by all grades; if
                ' neither exists the status set earlier is kept.
                Using cmd2 = New SQLiteCommand("SELECT 값 FROM 설정 WHERE 키='검인정_최종저장_" & thak & "'", db)
                    Dim ver = cmd2.ExecuteScalar()
                    If ver IsNot Nothing Then
                        statusLabel.Text = "  *로컬에서 로드 — " & ver.ToString()
                    Else
                        Using cmd3 = New SQLiteCommand("SELECT 값 FROM 설정 WHERE 키='검인정_최종저장'", db)
                            Dim ver2 = cmd3.ExecuteScalar()
                            If ver2 IsNot Nothing Then
                                statusLabel.Text = "  *로컬에서 로드: " & ver2.ToString()
                            End If
                        End Using
                    End If
                End Using
            End Using
        Catch
        End Try
    End Sub

    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        ' Shows the history recorded under the same "검인정" key that OnSave writes to.
        DevExpress.WindowsMailClient.Win.Modules.저장이력.보기(Me, "검인정", "검인정 교과서 저장 이력")
    End Sub

    Private Sub OnSave(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim subjects = GetCurrentSubjects()
        Try
            ' 1) 로컬 DB 임시저장
            Dim stamp = thak & "-" & AppSettings.gBan & " (" & DateTime.Now.ToString("yyyy.MM.dd HH:mm") & ")"
            Dim localSavedCount = 0
            Try
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
                Using db = EasyEduDb.GetConnection()
                    ' All subject keys and both stamps commit together; if any statement throws,
                    ' the transaction is disposed without Commit and nothing from this step is
                    ' kept.
                    Using tx = db.BeginTransaction()
                        For Each subName As String In subjects
                            ' Blank picks are saved too, so clearing a subject overwrites its
                            ' earlier local value.
                            Dim val = If(allSubjectCombos(subName).Text, "")
                            Using cmd As New SQLiteCommand("INSERT OR REPLACE INTO 설정 (키, 값) VALUES (@k, @v)", db, tx)
                                cmd.Parameters.AddWithValue("@k", "검인정_" & thak & "_" & subName)
                                cmd.Parameters.AddWithValue("@v", val)
                                cmd.ExecuteNonQuery()
                            End Using
                        Next
                        ' This stamp is shared by all grades and is overwritten by whichever grade
                        ' saves last; the per-grade stamp below keeps each grade's own time.
                        Using cmd2 As New SQLiteCommand("INSERT OR REPLACE INTO 설정 (키, 값) VALUES ('검인정_최종저장', @v)", db, tx)
                            cmd2.Parameters.AddWithValue("@v", stamp)
                            cmd2.ExecuteNonQuery()
                        End Using
                        ' 학년별 최종저장 (충돌 안전)
                        Using cmd3 As New SQLiteCommand("INSERT OR REPLACE INTO 설정 (키, 값) VALUES (@k, @v)", db, tx)
                            cmd3.Parameters.AddWithValue("@k", "검인정_최종저장_" & thak)
                            cmd3.Parameters.AddWithValue("@v", thak & "학년 " & stamp)
                            cmd3.ExecuteNonQuery()
                        End Using
                        tx.Commit()
                    End Using
                End Using
                ' 2) 로컬 학교검인정선택 테이블에 저장 (학년 단위)
                Try
                    For Each subName As String In subjects
                        Dim val = (If(allSubjectCombos(subName).Text, "")).Trim()
                        ' The selection tables are keyed by the subject's first character, the
                        ' same as the web keys.
                        Dim subj = If(subName.Length > 0, subName.Substring(0, 1), "")
                        If subj = "" Then Continue For
                        If val = "" Then
                            EasyEduDb.Delete학교검인정선택(thak, "", subj, Me.tyear)
                            EasyEduDb.Delete학교검인정선택(thak, "", subj, Me.tyear)
                        Else
                            ' One pick is written for both semesters, and the curriculum auto-fill
                            ' runs for each.
                            EasyEduDb.Save학교검인정선택(thak, "1학기", subj, val, Me.tyear, "")
                            EasyEduDb.Save학교검인정선택(thak, "2학기", subj, val, Me.tyear, "")
                            ' 3) 검인정 저장 즉시 교육과정2 작업본 자동 채움
                            Try
                                ' The count goes up once per semester that reports True, so one
                                ' subject can add 2 to the note shown in the message.
                                If CurriculumSeedBuilder.AutoFillSubjectWebFirst(thak, "1학기", subj, subName, val, Me.tyear) Then localSavedCount += 1
                                If CurriculumSeedBuilder.AutoFillSubjectWebFirst(thak, "2학기", subj, subName, val, Me.tyear) Then localSavedCount += 1
                            Catch ex As Exception
                                Debug.WriteLine("교육과정2 자동채움 실패: " & ex.Message)
                            End Try
                        End If
                    Next
                Catch exz As Exception
                    Debug.WriteLine("학교검인정선택 저장 실패: " & exz.Message)
                End Try
            Catch
                ' 로컬 DB 저장 실패해도 웹 저장은 시도
            End Try

            ' 웹 DB 저장 — myid+gum+Bigo만
            Dim webOk = ""
            Try
                Dim city = AppSettings.gCity
                Dim school As String = AppSettings.gSchool
                ' Without city and school the web keys cannot be built, so the web save is skipped
                ' and reported as such.
                If city = "" OrElse school = "" Then
                    webOk = "웹 스킵(학교정보 없음)"
                Else
                    ' === 서버 API 우선 저장 ===
                    If EduApiClient.UseServerApi() Then
                        Dim selections As New List(Of Dictionary(Of String, String))
                        Dim savedCount = 0
                        For Each subName As String In subjects
                            Dim val = (If(allSubjectCombos(subName).Text, "")).Trim()
                            If val <> "" Then savedCount += 1
                            ' Every subject is sent, blanks included, so the server can clear
                            ' removed picks; savedCount counts only non-blank ones.
                            selections.Add(New Dictionary(Of String, String) From {
                                {"myid", MakeMyId(subName)},
                                {"gum", val},
                                {"bigo", stamp}
                            })
                        Next
                        Dim ok = EduApiClient.GumSave(selections)
                        ' Only an explicit True counts as saved; False or Nothing leaves webOk
                        ' empty, which triggers the MariaDB fallback.
                        If ok.HasValue AndAlso ok.Value Then
                            webOk = savedCount & "건 웹 저장"
                        End If
                        ' ok=False 또는 Nothing → 아래 웹 DB(MariaDB) fallback
                    End If

                    If webOk = "" Then
                        Dim web As New MariaDB()
                        web.DBConnect = LegacyWebDb.Conn
                        If web.Connect() Then
                            Dim savedCount = 0, insFail = False
                            web.Close()
                            web.Execute("START TRANSACTION")
                            For Each subName As String In subjects
                                Dim myid = MakeMyId(subName)
                                Dim val = If(allSubjectCombos(subName).Text, "")
                                web.Close()
                                ' Each subject's old row is deleted first, so a blank pick leaves
                                ' no row and a non-blank pick replaces the old one.
                                web.Execute("Delete From gum Where myid='" & myid.Replace("'", "''") & "'")
                                If val <> "" Then
                                    web.Close()
                                    If web.Execute("INSERT INTO gum (myid, gum, Bigo) VALUES ('" & myid.Replace("'", "''") & "', '" & val.Replace("'", "''") & "', '" & stamp.Replace("'", "''") & "')") Then
                                        savedCount += 1
                                    Else
                                        ' Stops at the first failed insert; the rollback below
                                        ' then undoes this run's changes.
                                        insFail = True : Exit For
                                    End If
                                End If
                            Next
                            ' A failed insert rolls back every delete, so the rows saved before stay.
                            web.Close()
                            web.Execute(If(insFail, "ROLLBACK", "COMMIT"))
                            web.Close()
                            web.Exit()
                            ' The text is shown both in the status bar and in the message box.
                            webOk = If(insFail, "웹 저장 실패", savedCount & "건 웹 저장")
                        Else
                            webOk = "웹 연결 실패"
                        End If
                    End If
                End If
            Catch ex As Exception
                webOk = "웹 오류: " & ex.Message
            End Try

            ' Appended to the message box only, not to the status bar.
            Dim autoFillNote As String = If(localSavedCount > 0, Environment.NewLine & "(빈 교과 " & localSavedCount & "개 작업본 자동 채움)", "")
            statusLabel.Text = "  *저장완료: " & stamp & " | " & webOk
            ' A failure to record history does not affect the save result.
            Try : DevExpress.WindowsMailClient.Win.Modules.저장이력.기록("검인정", thak & "학년 교과서 선택 · " & stamp) : Catch : End Try
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("검인정 교과서 설정이 저장되었습니다." & Environment.NewLine & webOk & autoFillNote, "저장 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' Reached for errors outside the inner handlers, such as a failed combo lookup or a
            ' failure while showing the result.
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("저장 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnWebButtonClick(sender As Object, e As EventArgs) Handles btnWeb국어.Click, btnWeb사회.Click, btnWeb도덕.Click, btnWeb수학.Click, btnWeb과학.Click, btnWeb실과.Click, btnWeb체육.Click, btnWeb음악.Click, btnWeb미술.Click, btnWeb영어.Click, btnWeb바른생활.Click, btnWeb슬기.Click, btnWeb즐거운.Click
        Dim btn = CType(sender, DevExpress.XtraEditors.SimpleButton)
        Dim pubName As String = ""
        For Each kv In allSubjectSets
            ' Finds the subject by matching the clicked button against index 2 of each set, then
            ' reads that subject's combo text.
            If Object.ReferenceEquals(kv.Value(2), btn) Then
                If allSubjectCombos.ContainsKey(kv.Key) Then pubName = allSubjectCombos(kv.Key).Text.Trim()
                Exit For
            End If
        Next
        If pubName = "" Then
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("먼저 출판사를 선택하세요.", "홈페이지", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Any trimmed non-empty text is looked up as a publisher name, whether it came from the
        ' list or was typed.
        Dim url = GetPublisherUrl(pubName)
        ' VB string comparison treats Nothing as equal to "", so a Nothing result also reports
        ' that no homepage is known.
        If url = "" Then
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("'" & pubName & "' 출판사의 홈페이지 정보가 없습니다.", "홈페이지", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Try
            ' UseShellExecute is needed for Process.Start to open a URL in the default browser;
            ' without it, starting a URL fails on .NET Core and later.
            Process.Start(New ProcessStartInfo(url) With {.UseShellExecute = True})
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("홈페이지 열기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' The caller treats both "" and Nothing from this lookup as no known homepage.
    ''' </summary>
    Private Shared Function GetPublisherUrl(pubName As String) As String
        ' 출판사 URL은 TextbookLinks 한 곳에서 관리합니다.
        Return DevExpress.WindowsMailClient.Win.Modules.Today.TextbookLinks.PublisherUrl(pubName)
    End Function

End Class
End Namespace
