' Edits the events of one date, either school-wide rows in the SQLite table 학교행사 or one grade's
' rows in 학년행사. The constructor sets the date and source, makes sure settings and the database
' path are ready, builds the related-area list, lays out named controls for the chosen table, then
' loads that date's rows into dateEvents and fills the form from the first. Loading, filling and
' saving find controls again by the names BuildUI gave them. Choosing a name in the event combo
' refills the form, saving writes the shown event in one transaction, and deleting removes the
' table's events on the date.
Imports System.Data.SQLite
Imports System.Reflection
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    ''' <summary>
    ''' Both layouts share one class: EventSource decides which controls exist, and every method
    ''' that reads or writes a field skips it when its control is absent from the current layout.
    ''' </summary>
    Public Class EventEditDialog
        Inherits EduXtraForm

        ' ── 매개변수 ──────────────────────────────────────────────────────
        Public Property EventDate As DateTime
        ''' <summary>
        ''' Only the exact text "학교행사" selects the school table and layout. Any other value is read
        ''' as a grade from its first character by GetGradeFromSource, so a source such as "5학년"
        ''' gives grade 5.
        ''' </summary>
        Public Property EventSource As String = "학교행사"
        ''' <summary>
        ''' Decides whether SaveEvent deletes a stored row before inserting and whether DeleteEvent
        ''' does anything at all; the load step run from the constructor overwrites this default.
        ''' </summary>
        Public Property IsNewEvent As Boolean = True
        ''' <summary>
        ''' Becomes True only after a successful save or delete, just before the form closes, so a
        ''' caller can read it once the dialog is gone.
        ''' </summary>
        Public Property DataChanged As Boolean = False

        ' ── 상수 (frmSchEvent 와 동일) ──────────────────────────────────
        Private ReadOnly dayNames() As String =
            {"일", "월", "화", "수", "목", "금", "토"}

        ''' <summary>
        ''' Subject lists for the grade layout: BuildUI uses subjects12 for grades up to 2,
        ''' subjects34 for 3 and 4, and subjects56 above that. The leading empty string lets a blank
        ''' subject be chosen.
        ''' </summary>
        Private subjects12() As String = {"", "창체활동", "안전", "행사", "기초", "경험", "인성"}
        Private subjects34() As String = {"", "창체활동", "안전", "행사", "체육", "미술", "음악", "영어", "경험", "인성"}
        Private subjects56() As String = {"", "창체활동", "안전", "행사", "체육", "미술", "음악", "영어", "실과", "경험", "인성"}
        ''' <summary>
        ''' Offered only in the school-wide layout's 적용과목 combo.
        ''' </summary>
        Private subjectsSchool() As String = {"", "창의적체험활동", "국어", "수학", "통합", "행사일", "학자"}
        ''' <summary>
        ''' Shared by both layouts for the 영역(과목) combo; the chosen text is stored in the 영역 column.
        ''' </summary>
        Private ReadOnly areaItemsList() As String = {"", "자율자치활동", "동아리활동", "진로활동"}

        ''' <summary>
        ''' Feeds both the start and the end period combos; whatever text is chosen or typed is
        ''' stored as it stands.
        ''' </summary>
        Private ReadOnly timeItems() As String =
        {"", "1교시", "2교시", "3교시", "4교시", "5교시", "6교시", "7교시", "8교시"}

        ''' <summary>
        ''' The cboGradeText handler in BuildUI turns these texts into checkbox states: "전학년" checks
        ''' all six, a comma list checks each listed digit, and a "from~to" text checks the whole
        ''' range.
        ''' </summary>
        Private ReadOnly gradeItems() As String =
            {"전학년", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년",
             "1,2학년", "3,4학년", "5,6학년", "1,2,3학년", "4,5,6학년",
             "1~4학년", "3~6학년"}
        Private ReadOnly deptItems() As String =
            {"", "교무부", "연구부", "생활지도부", "체육부", "방과후부", "과학부", "정보부"}

        ''' <summary>
        ''' Filled by LoadRelItems before BuildUI runs; the same array feeds all three related-area
        ''' combos.
        ''' </summary>
        Private relItems() As String
        ''' <summary>
        ''' Set by the field initializer before the constructor body runs, so it is ready for the
        ''' settings and database setup there.
        ''' </summary>
        Private ReadOnly basePath As String = AppSettings.GetBasePath()

        ' ── 내부 상태 ─────────────────────────────────────────────────────
        Private _foundRow As DataRow = Nothing
        ''' <summary>
        ''' Rows of the loaded table whose date equals EventDate, in table order. They back the
        ''' event-name list, the name lookups in OnEventSelected and SaveEvent, and the stored date
        ''' texts that DeleteEvent matches.
        ''' </summary>
        Private dateEvents As New List(Of DataRow)()

        ' ════════════════════════════════════════════════════════════════
        ' 생성자
        ' ════════════════════════════════════════════════════════════════
        Public Sub New(eventDateParam As DateTime, source As String)
            InitializeComponent()
            ' Both values must be in place before the caption and layout steps below, which branch
            ' on EventSource and format EventDate.
            Me.EventDate = eventDateParam
            Me.EventSource = source

            ' ── ICO 로드: 리소스 스트림으로 읽기 (코드 출력 디렉토리에 .ico 미배포 문제 해결) ──
            Try
                ' The icon comes from the first embedded resource whose name ends with
                ' EasyEdu.ico; any failure here is ignored and the form keeps its default icon.
                Dim asm = Assembly.GetExecutingAssembly()
                For Each resName In asm.GetManifestResourceNames()
                    If resName.EndsWith("EasyEdu.ico") Then
                        Using stIco = asm.GetManifestResourceStream(resName)
                            Me.Icon = New Icon(stIco)
                        End Using
                        Exit For
                    End If
                Next
            Catch
            End Try

            ' ── 캡션 ──────────────────────────────────────────────────────
            If EventSource = "학교행사" Then
                lblTitle.Text = "학교 행사 입력/수정"
            Else
                ' The title shows the parsed leading digit, so a source starting with "3" gives
                ' "3학년 행사 입력/수정", and an unparsable source shows grade 1.
                Dim g = GetGradeFromSource()
                lblTitle.Text = g & "학년 행사 입력/수정"
            End If
            ' DayOfWeek counts from Sunday as 0, which matches dayNames starting with 일; a Tuesday
            ' therefore shows as "(화)".
            lblDate.Text = $"{EventDate.ToString("yyyy.MM.dd")} ({dayNames(CInt(EventDate.DayOfWeek))})"

            ' ── AppSettings 및 EasyEduDb 초기화 ────────────────────────────
            ' basePath 는 필드 초기화(Private ReadOnly basePath As String = AppSettings.GetBasePath())
            ' 에서 이미 설정되어 있음

            ' gYear 미설정 시 data.dat 에서 명시적으로 로드 (타이밍 안전장치)
            If AppSettings.gYear = "" OrElse AppSettings.gYear = "0" Then
                AppSettings.LoadFromDatFile(basePath)
            End If

            Try
                ' Initialization errors are swallowed here; SaveEvent and DeleteEvent test DbPath
                ' again and initialize before touching the database.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
            Catch
            End Try

            ' Must run before BuildUI, which hands relItems to the three related-area combos, and
            ' BuildUI must run before LoadExistingEvent, which finds every field by its control
            ' name.
            LoadRelItems()

            ' ── UI 구성 (레이아웃 생성) ──────────────────────────────────
            BuildUI()

            ' ── 기존 데이터 로드 및 ComboBox 채우기 ────────────────────
            LoadExistingEvent()
        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' 버튼 이벤트
        ' ════════════════════════════════════════════════════════════════
        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click

            ' SaveEvent closes the dialog itself after a successful write and leaves it open on a
            ' validation or database error.
            SaveEvent()
        End Sub

        Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click

            ' DeleteEvent asks for confirmation and closes the dialog itself on success.
            DeleteEvent()
        End Sub

        Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click

            ' Closing here leaves DataChanged False, so nothing is reported as changed.
            Me.Close()
        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' 관련영역 목록
        ' ════════════════════════════════════════════════════════════════
        Private Sub LoadRelItems()
            ' 미리 로드된 값이 없으면 메모리 테이블에서 로드 시도
            If AppSettings.gRelatedAreas.Count = 0 Then
                ' A load failure is ignored; the fixed list below is then used because
                ' gRelatedAreas stays empty.
                Try
                    AppSettings.LoadRelatedAreas()
                Catch
                End Try
            End If

            Dim list As New List(Of String)
            ' The leading empty entry lets each related-area combo be set back to blank.
            list.Add("")
            If AppSettings.gRelatedAreas.Count > 0 Then
                list.AddRange(AppSettings.gRelatedAreas)
            Else
                ' Used only when the settings hold no related areas at all.
                list.AddRange(New String() {
                    "자율자치활동", "동아리활동", "진로활동",
                    "학교폭력예방교육", "학교폭력예방및신변보호교육", "폭력예방및신변보호",
                    "약물 및 사이버 중독예방", "약물오남용예방교육",
                    "성폭력예방교육", "성교육", "성희롱예방교육",
                    "아동학대예방교육", "실종유괴예방교육",
                    "교통안전교육", "생활안전교육", "재난안전교육",
                    "보건교육", "감염병예방교육", "응급처치교육",
                    "민주시민교육", "인권교육", "다문화교육", "통일교육",
                    "환경교육", "경제교육", "미디어리터러시교육",
                    "진로교육", "독서교육", "정보통신윤리교육"})
            End If
            relItems = list.ToArray()
        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' UI 구성 (순수 코드)
        ' ════════════════════════════════════════════════════════════════
        Private Sub BuildUI()
            ' Clearing first means each control below is created fresh, so a name lookup never
            ' finds a control left from an earlier layout.
            contentPanel.Controls.Clear()
            ' Every row takes 38 pixels: the editor is 28 high and its label sits 4 pixels lower
            ' to line up with the editor's text.
            Dim y As Integer = 10

            If EventSource = "학교행사" Then
                ' ── 학교행사 입력 폼 ─────────────────────────────────────────
                ' 행사명 (편집 가능 ComboBox - txtEvent 와 동일 역할)
                Dim txtEventCmb As ComboBoxEdit = AddComboEdit("행사명", "txtEvent", {}, y)
                ' The helpers take y ByRef but never change it, so each caller advances y itself
                ' after adding a row.
                y += 38
                ' Free typing lets a new event name be entered as well as a stored one picked from
                ' the list that LoadExistingEvent fills.
                txtEventCmb.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
                ' Any change of the event name, picked or typed, goes to OnEventSelected, which
                ' loads the matching row or clears the form.
                AddHandler txtEventCmb.EditValueChanged, AddressOf OnEventSelected
                ' 적용학년 (콤보박스 - ComboBox 버튼 표시)
                Dim cboGrade As ComboBoxEdit = AddComboEdit("적용학년", "cboGradeText", gradeItems, y)
                y += 38
                ' 학년체크 (학교행사: 1~6학년 체크박스)
                AddCheckRow("학년체크", y)
                y += 38
                ' Changing the grade text rewrites all six checkboxes. For "1~4학년" the tilde is at
                ' index 1, the digits on either side give 1 and 4, and grades 1 to 4 are checked;
                ' for "3,4학년" there is no tilde, the range stays 0 to 0, and only the digits 3 and
                ' 4 are found; empty text unchecks all.
                AddHandler cboGrade.EditValueChanged,
                    Sub()
                        Dim gText = If(cboGrade.Text, "")
                        ' "1~4학년" 처럼 범위로 적힌 학년
                        Dim rangeFrom As Integer = 0
                        Dim rangeTo As Integer = 0
                        Dim tildeAt = gText.IndexOf("~"c)
                        If tildeAt > 0 AndAlso tildeAt + 1 < gText.Length Then
                            ' Only one character on each side of the tilde is read, so the range
                            ' works for single-digit grades; a non-digit leaves that bound at 0.
                            Integer.TryParse(gText.Substring(tildeAt - 1, 1), rangeFrom)
                            Integer.TryParse(gText.Substring(tildeAt + 1, 1), rangeTo)
                        End If
                        For i = 1 To 6
                            Dim chk = GetControl(Of CheckEdit)("chkGrade" & i)
                            If chk IsNot Nothing Then
                                ' 학년 선택 시 무조건 해당 체크박스 상태를 동기화
                                If gText.Contains("전학년") Then chk.Checked = True Else chk.Checked = gText.Contains(i.ToString()) OrElse (i >= rangeFrom AndAlso i <= rangeTo)
                            End If
                        Next
                    End Sub
                AddComboEdit("시작시간", "cboStart", timeItems, y)
                y += 38
                AddComboEdit("종료시간", "cboEnd", timeItems, y)
                y += 38
                AddComboEdit("적용과목", "cboSubject", subjectsSchool, y)
                y += 38
                AddComboEdit("영역(과목)", "cboArea", areaItemsList, y)
                y += 38
                AddTextEdit("학습주제", "txtTopic", y)
                y += 38
                AddComboEdit("관련영역1", "cboRel1", relItems, y)
                y += 38
                AddComboEdit("관련영역2", "cboRel2", relItems, y)
                y += 38
                AddComboEdit("관련영역3", "cboRel3", relItems, y)
                y += 38
                ' txtDetail, cboGradeText and the grade checkboxes exist only in this layout, so
                ' code that looks for them under the grade layout gets Nothing and skips them.
                AddTextEdit("상세(세부)", "txtDetail", y)
                y += 38
                AddComboEdit("업무부서", "cboDept", deptItems, y)
                y += 38
                AddTextEdit("비고", "txtBigo", y)
                y += 38
            Else
                ' ── 학년행사 입력 폼 (frmSchEvent 동일 구조) ─────────────────
                Dim g = GetGradeFromSource()
                ' The grade picks the subject list: 1 and 2 use subjects12, 3 and 4 use
                ' subjects34, 5 or more use subjects56; GetGradeFromSource's fallback of 1 lands
                ' in subjects12.
                Dim gSubjects() As String
                If g <= 2 Then
                    gSubjects = subjects12
                ElseIf g <= 4 Then
                    gSubjects = subjects34
                Else
                    gSubjects = subjects56
                End If

                ' 순서: 행사명 → (학년체크 제거됨) → 시작시간 → 종료시간 → 적용과목 → 영역(과목) → 학습주제 → 관련영역1 → 관련영역2 → 관련영역3 → 비고 → 업무부서 → 차시 → 쪽수 → 준비물 → 평가계획 → 학습활동
                ' 행사명 (편집 가능 ComboBox)
                Dim txtEventGradeCmb As ComboBoxEdit = AddComboEdit("행사명", "txtEvent", {}, y)
                ' The same control name as in the school layout, so OnEventSelected,
                ' LoadExistingEvent and SaveEvent work for both layouts without branching.
                y += 38
                txtEventGradeCmb.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
                AddHandler txtEventGradeCmb.EditValueChanged, AddressOf OnEventSelected
                AddComboEdit("시작시간", "cboStart", timeItems, y)
                y += 38
                AddComboEdit("종료시간", "cboEnd", timeItems, y)
                y += 38
                AddComboEdit("적용과목", "cboSubject", gSubjects, y)
                y += 38
                AddComboEdit("영역(과목)", "cboArea", areaItemsList, y)
                y += 38
                AddTextEdit("학습주제", "txtTopic", y)
                y += 38
                AddComboEdit("관련영역1", "cboRel1", relItems, y)
                y += 38
                AddComboEdit("관련영역2", "cboRel2", relItems, y)
                y += 38
                AddComboEdit("관련영역3", "cboRel3", relItems, y)
                y += 38
                AddTextEdit("비고", "txtBigo", y)
                y += 38
                AddComboEdit("업무부서", "cboDept", deptItems, y)
                y += 38
                ' These lesson fields exist only in the grade layout and map to same-named columns
                ' of 학년행사.
                AddTextEdit("차시", "txtChasi", y)
                y += 38
                AddTextEdit("쪽수", "txtPage", y)
                y += 38
                AddTextEdit("준비물", "txtPrep", y)
                y += 38
                AddTextEdit("평가계획", "txtEval", y)
                y += 38
                AddTextEdit("학습활동", "txtActivity", y)
                y += 38
            End If
        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' 컨트롤 추가 헬퍼
        ' ════════════════════════════════════════════════════════════════
        Private Function AddTextEdit(labelText As String, name As String,
                                     ByRef y As Integer) As TextEdit
            ' The label sits at x 10, 90 wide and right-aligned, and the editor starts at x 105
            ' and is 460 wide; the label gets no name, so name lookups only ever find editors.
            Dim lbl As New LabelControl()
            lbl.Text = labelText
            lbl.Location = New Point(10, y + 4)
            lbl.AutoSize = False
            lbl.Size = New Size(90, 20)
            lbl.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            lbl.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            contentPanel.Controls.Add(lbl)

            Dim txt As New TextEdit()
            ' This name is the only link to the field: GetControl, the fill code and the save code
            ' look it up, so a changed name here makes those lookups return Nothing and the field
            ' is silently skipped.
            txt.Name = name
            txt.Location = New Point(105, y)
            txt.Size = New Size(460, 28)
            txt.Font = New Font("맑은 고딕", 10)
            contentPanel.Controls.Add(txt)

            Return txt
        End Function

        ''' <summary>
        ''' Same label and editor geometry as AddTextEdit; the combo keeps a single dropdown button
        ''' and allows typing.
        ''' </summary>
        Private Function AddComboEdit(labelText As String, name As String,
                                      items() As String,
                                      ByRef y As Integer) As ComboBoxEdit
            Dim lbl As New LabelControl()
            lbl.Text = labelText
            lbl.Location = New Point(10, y + 4)
            lbl.AutoSize = False
            lbl.Size = New Size(90, 20)
            lbl.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            lbl.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            contentPanel.Controls.Add(lbl)

            Dim cmb As New ComboBoxEdit()
            cmb.Name = name
            cmb.Location = New Point(105, y)
            cmb.Size = New Size(460, 28)
            cmb.Font = New Font("맑은 고딕", 10)
            ' 드롭다운 버튼 하나만 표시
            cmb.Properties.Buttons.Clear()
            cmb.Properties.Buttons.Add(New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo))
            cmb.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.Standard
            ' A Nothing array leaves the list empty; the event-name combo gets an empty array here
            ' and its list is filled later by LoadExistingEvent.
            If items IsNot Nothing Then cmb.Properties.Items.AddRange(items)
            contentPanel.Controls.Add(cmb)

            Return cmb
        End Function

        ''' <summary>
        ''' Adds six checkboxes named chkGrade1 to chkGrade6, 75 pixels apart from x 105, so the
        ''' sixth starts at 480 and ends at 550, inside the 565 right edge of the editors above.
        ''' </summary>
        Private Sub AddCheckRow(labelText As String, ByRef y As Integer)
            Dim lbl As New LabelControl()
            lbl.Text = labelText
            lbl.Location = New Point(10, y + 4)
            lbl.AutoSize = False
            lbl.Size = New Size(90, 20)
            lbl.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            lbl.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Far
            contentPanel.Controls.Add(lbl)

            For i As Integer = 1 To 6
                Dim chk As New CheckEdit()
                chk.Name = "chkGrade" & i
                chk.Text = i & "학년"
                chk.Location = New Point(105 + (i - 1) * 75, y)
                chk.Size = New Size(70, 24)
                chk.Font = New Font("맑은 고딕", 9)
                contentPanel.Controls.Add(chk)
            Next
        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' 이름으로 컨트롤 찾기
        ' ════════════════════════════════════════════════════════════════
        Private Function GetControl(Of T As Control)(name As String) As T
            ' Find also searches nested controls and returns every match; the first is used, and
            ' DirectCast throws InvalidCastException if that control is not a T.
            Dim found() As Control = contentPanel.Controls.Find(name, True)
            If found.Length > 0 Then Return DirectCast(found(0), T)
            ' No match gives Nothing, and each caller in this class tests for Nothing before using
            ' the result.
            Return Nothing
        End Function

        ' ════════════════════════════════════════════════════════════════
        ' 콤보박스에서 행사명 선택 시 해당 행사 데이터 표시
        ' ════════════════════════════════════════════════════════════════
        Private Sub OnEventSelected()
            ' Any exception is swallowed, so a failed lookup leaves the form as it was.
            Try
                Dim txtEvent = GetControl(Of ComboBoxEdit)("txtEvent")
                If txtEvent Is Nothing Then Return

                ' A Nothing EditValue becomes an empty name, which matches no loaded row unless a
                ' stored name is blank.
                Dim selectedName As String = If(txtEvent.EditValue IsNot Nothing, txtEvent.EditValue.ToString(), "")
                ' This is the first list entry added by LoadExistingEvent; choosing it switches
                ' the form to new-event mode.
                If selectedName = "(새 행사 추가)" Then
                    ' 새 행사 추가: 입력 필드 모두 초기화
                    txtEvent.Text = ""
                    ' Every editor except the name combo is emptied and every checkbox unchecked;
                    ' labels are not editors and keep their text.
                    For Each ctrl As Control In contentPanel.Controls
                        If TypeOf ctrl Is TextEdit AndAlso CType(ctrl, TextEdit).Name <> "txtEvent" Then
                            CType(ctrl, TextEdit).Text = ""
                        ElseIf TypeOf ctrl Is ComboBoxEdit AndAlso CType(ctrl, ComboBoxEdit).Name <> "txtEvent" Then
                            CType(ctrl, ComboBoxEdit).Text = ""
                        ElseIf TypeOf ctrl Is CheckEdit Then
                            CType(ctrl, CheckEdit).Checked = False
                        End If
                    Next
                    ' _foundRow still holds the earlier row, but SaveEvent ignores it while
                    ' IsNewEvent is True, so the next save only inserts.
                    IsNewEvent = True
                    Return
                End If

                ' Names are compared trimmed and exactly; with duplicate names on the date the
                ' first row wins. A typed name that matches nothing leaves IsNewEvent as it was,
                ' so after a stored event was loaded, saving under the new name replaces that
                ' event.
                For Each row As DataRow In dateEvents
                    If row("행사명").ToString().Trim() = selectedName Then
                        _foundRow = row
                        FillFieldsFromRow(row)
                        IsNewEvent = False
                        Exit For
                    End If
                Next
            Catch
            End Try
        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' 행 데이터를 UI 필드에 채우기
        ' ════════════════════════════════════════════════════════════════
        Private Sub FillFieldsFromRow(row As DataRow)
            ' An error stops filling at that point, and the remaining fields keep whatever they
            ' held before.
            Try
                ' 행사명
                Dim txtEvent = GetControl(Of ComboBoxEdit)("txtEvent")
                ' Fields absent from the current layout come back as Nothing and are skipped, so
                ' this one method serves both layouts.
                If txtEvent IsNot Nothing Then txtEvent.Text = SafeGet(row, "행사명")

                ' 시작시간, 종료시간
                Dim cmbStart = GetControl(Of ComboBoxEdit)("cboStart")
                If cmbStart IsNot Nothing Then cmbStart.Text = SafeGet(row, "시작시간")

                Dim cmbEnd = GetControl(Of ComboBoxEdit)("cboEnd")
                If cmbEnd IsNot Nothing Then cmbEnd.Text = SafeGet(row, "종료시간")

                ' 적용과목
                Dim cmbSubject = GetControl(Of ComboBoxEdit)("cboSubject")
                If cmbSubject IsNot Nothing Then cmbSubject.Text = SafeGet(row, "적용과목")

                ' 영역(과목)
                Dim cmbArea = GetControl(Of ComboBoxEdit)("cboArea")
                If cmbArea IsNot Nothing Then cmbArea.Text = SafeGet(row, "영역")

                ' 학습주제
                Dim txtTopic = GetControl(Of TextEdit)("txtTopic")
                If txtTopic IsNot Nothing Then txtTopic.Text = SafeGet(row, "학습주제")

                ' 관련영역
                Dim cmbRel1 = GetControl(Of ComboBoxEdit)("cboRel1")
                If cmbRel1 IsNot Nothing Then cmbRel1.Text = SafeGet(row, "관련영역1")

                Dim cmbRel2 = GetControl(Of ComboBoxEdit)("cboRel2")
                If cmbRel2 IsNot Nothing Then cmbRel2.Text = SafeGet(row, "관련영역2")

                Dim cmbRel3 = GetControl(Of ComboBoxEdit)("cboRel3")
                If cmbRel3 IsNot Nothing Then cmbRel3.Text = SafeGet(row, "관련영역3")

                ' 비고
                Dim txtBigo = GetControl(Of TextEdit)("txtBigo")
                If txtBigo IsNot Nothing Then txtBigo.Text = SafeGet(row, "비고")

                ' 적용학년 (학교행사: cboGradeText 콤보박스, 학년행사: 없음)
                Dim cmbGrade = GetControl(Of ComboBoxEdit)("cboGradeText")
                ' Setting the grade text fires the cboGradeText handler, which rewrites the
                ' checkboxes from the text; the loop below runs afterwards, so the stored 학년1 to
                ' 학년6 columns decide the final state.
                If cmbGrade IsNot Nothing Then cmbGrade.Text = SafeGet(row, "적용학년")

                ' 상세
                Dim txtDetail = GetControl(Of TextEdit)("txtDetail")
                If txtDetail IsNot Nothing Then txtDetail.Text = SafeGet(row, "상세")

                ' 업무부서
                Dim cmbDept = GetControl(Of ComboBoxEdit)("cboDept")
                If cmbDept IsNot Nothing Then cmbDept.Text = SafeGet(row, "업무부서")

                ' 차시
                Dim txtChasi = GetControl(Of TextEdit)("txtChasi")
                If txtChasi IsNot Nothing Then txtChasi.Text = SafeGet(row, "차시")

                ' 쪽수
                Dim txtPage = GetControl(Of TextEdit)("txtPage")
                If txtPage IsNot Nothing Then txtPage.Text = SafeGet(row, "쪽수")

                ' 준비물
                Dim txtPrep = GetControl(Of TextEdit)("txtPrep")
                If txtPrep IsNot Nothing Then txtPrep.Text = SafeGet(row, "준비물")

                ' 평가계획
                Dim txtEval = GetControl(Of TextEdit)("txtEval")
                If txtEval IsNot Nothing Then txtEval.Text = SafeGet(row, "평가계획")

                ' 학습활동
                Dim txtActivity = GetControl(Of TextEdit)("txtActivity")
                If txtActivity IsNot Nothing Then txtActivity.Text = SafeGet(row, "학습활동")

                ' 학년 체크박스 (학교행사에만 있음)
                For i As Integer = 1 To 6
                    Dim chk = GetControl(Of CheckEdit)("chkGrade" & i)
                    If chk IsNot Nothing Then
                        ' SaveEvent writes "1" or "0" into these columns, so rows saved by this
                        ' dialog read back as checked or unchecked correctly.
                        Dim val = SafeGet(row, "학년" & i)
                        ' "True", "1", "O" and "o" count as checked in this method.
                        chk.Checked = (val = "True" OrElse val = "1" OrElse val = "O" OrElse val = "o")
                    End If
                Next
            Catch
            End Try
        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' 학년 추출 (학교행사이면 0 반환)
        ' ════════════════════════════════════════════════════════════════
        Private Function GetGradeFromSource() As Integer
            If EventSource = "학교행사" Then Return 0
            Try
                ' Only the first character is parsed, so "3학년" gives 3 and a two-digit number
                ' would give its first digit; an empty or non-digit source throws and the Catch
                ' returns 1.
                Return Integer.Parse(EventSource.Substring(0, 1))
            Catch
                Return 1
            End Try
        End Function

        ' ════════════════════════════════════════════════════════════════
        ' 기존 데이터 로드 및 행사명 콤보박스 채우기
        ' ════════════════════════════════════════════════════════════════
        Private Sub LoadExistingEvent()
            Try
                ' Every comparison below is against this text, so a stored date must end up in the
                ' same yyyy.MM.dd form to be treated as this date.
                Dim dateKey As String = EventDate.ToString("yyyy.MM.dd")
                ' 학교행사: 학교행사 테이블 전체를 읽어 해당 날짜만 사용
                ' 학년행사: 학년행사 테이블(학년=N) 을 읽어 해당 날짜만 사용
                Dim resultTable As DataTable = Nothing
                If EventSource = "학교행사" Then
                    resultTable = EasyEduDb.Get학교행사()
                Else
                    Dim g = GetGradeFromSource()
                    resultTable = EasyEduDb.Get학년행사(g)
                End If
                ' An empty or missing table returns before the name combo is filled, so in that
                ' case its list lacks even the "(새 행사 추가)" entry and dateEvents stays empty.
                If resultTable Is Nothing OrElse resultTable.Rows.Count = 0 Then
                    ' 데이터 없음 → 새 행사 입력 모드 (이미 UI 빌드됨)
                    IsNewEvent = True
                    Return
                End If

                ' Cleared before refilling so rows never pile up across loads.
                dateEvents.Clear()
                Dim row As DataRow = Nothing
                For Each r As DataRow In resultTable.Rows
                    ' Dashes become dots, then the text is parsed with the current culture and
                    ' reformatted, so a dash-separated value with a single-digit month or day
                    ' becomes zero-padded and can equal dateKey; text that fails to parse is
                    ' compared as it stands.
                    Dim rowDateStr As String = r("날짜").ToString().Trim().Replace("-", ".")
                    ' yyyy-MM-dd 등 다른 포맷 모두 처리
                    Dim rowParsed As DateTime
                    If DateTime.TryParse(rowDateStr, rowParsed) Then
                        rowDateStr = rowParsed.ToString("yyyy.MM.dd")
                    End If
                    If rowDateStr = dateKey Then
                        dateEvents.Add(r)
                    End If
                Next

                ' 행사명 콤보박스 채우기
                Dim txtEvent = GetControl(Of ComboBoxEdit)("txtEvent")
                If txtEvent IsNot Nothing Then
                    ' ComboBoxEdit: Items 클리어 후 추가
                    txtEvent.Properties.Items.Clear()

                    ' 첫 번째 항목: 새 행사 추가
                    txtEvent.Properties.Items.Add("(새 행사 추가)")

                    ' 해당 날짜의 행사명들 추가 (dateEvents 순서 그대로 유지)
                    For Each r As DataRow In dateEvents
                        Dim rowName = r("행사명").ToString().Trim()
                        ' Names are added as stored, so two events with the same name appear
                        ' twice, yet either entry selects the first matching row.
                        txtEvent.Properties.Items.Add(rowName)
                    Next

                    ' 첫 번째 행사명 설정 (자동 로드)
                    ' dateEvents 순서와 동일한 첫 번째 행사 선택
                    If dateEvents.Count > 0 Then
                        Dim firstEventName = dateEvents(0)("행사명").ToString().Trim()
                        ' Setting EditValue raises EditValueChanged, so OnEventSelected fills the
                        ' form from this row before the direct fill below writes the same values
                        ' again.
                        txtEvent.EditValue = firstEventName
                    Else
                        ' With no event on this date the name combo starts blank and its list
                        ' holds only the new-event entry.
                        txtEvent.EditValue = ""
                    End If
                End If

                ' row 변수 설정: dateEvents의 첫 번째 행 사용
                If dateEvents.Count > 0 Then
                    row = dateEvents(0)
                End If

                If row Is Nothing Then
                    ' 해당 날짜 데이터 없음 → 새 행사 입력 모드
                    IsNewEvent = True
                    Return
                End If

                ' 데이터가 있으면 첫 번째 행사 데이터 로드
                IsNewEvent = False
                ' SaveEvent falls back to this row to decide which stored event to replace when
                ' the name in the combo matches none of dateEvents.
                _foundRow = row

                ' 첫 번째 행사 데이터를 직접 로드
                Dim currentRow = row

                ' 행사명
                Dim txtEvent2 = GetControl(Of ComboBoxEdit)("txtEvent")
                If txtEvent2 IsNot Nothing Then txtEvent2.Text = SafeGet(currentRow, "행사명")

                ' 시작시간, 종료시간
                Dim cmbStart = GetControl(Of ComboBoxEdit)("cboStart")
                If cmbStart IsNot Nothing Then cmbStart.Text = SafeGet(currentRow, "시작시간")

                Dim cmbEnd = GetControl(Of ComboBoxEdit)("cboEnd")
                If cmbEnd IsNot Nothing Then cmbEnd.Text = SafeGet(currentRow, "종료시간")

                ' 적용과목
                Dim cmbSubject = GetControl(Of ComboBoxEdit)("cboSubject")
                If cmbSubject IsNot Nothing Then cmbSubject.Text = SafeGet(currentRow, "적용과목")

                ' 영역(과목)
                Dim cmbArea = GetControl(Of ComboBoxEdit)("cboArea")
                If cmbArea IsNot Nothing Then cmbArea.Text = SafeGet(currentRow, "영역")

                ' 학습주제
                Dim txtTopic = GetControl(Of TextEdit)("txtTopic")
                If txtTopic IsNot Nothing Then txtTopic.Text = SafeGet(currentRow, "학습주제")

                ' 관련영역
                Dim cmbRel1 = GetControl(Of ComboBoxEdit)("cboRel1")
                If cmbRel1 IsNot Nothing Then cmbRel1.Text = SafeGet(currentRow, "관련영역1")

                Dim cmbRel2 = GetControl(Of ComboBoxEdit)("cboRel2")
                If cmbRel2 IsNot Nothing Then cmbRel2.Text = SafeGet(currentRow, "관련영역2")

                Dim cmbRel3 = GetControl(Of ComboBoxEdit)("cboRel3")
                If cmbRel3 IsNot Nothing Then cmbRel3.Text = SafeGet(currentRow, "관련영역3")

                ' 비고
                Dim txtBigo = GetControl(Of TextEdit)("txtBigo")
                If txtBigo IsNot Nothing Then txtBigo.Text = SafeGet(currentRow, "비고")

                ' 업무부서
                Dim cmbDept = GetControl(Of ComboBoxEdit)("cboDept")
                If cmbDept IsNot Nothing Then cmbDept.Text = SafeGet(currentRow, "업무부서")

                ' Only the fields of the current layout are filled here, unlike FillFieldsFromRow,
                ' which tries every field and relies on absent controls being skipped.
                If EventSource = "학교행사" Then
                    ' 적용학년
                    Dim cmbGrade = GetControl(Of ComboBoxEdit)("cboGradeText")
                    If cmbGrade IsNot Nothing Then
                        ' The grade handler rewrites the checkboxes from this text; the loop right
                        ' after it lets the stored grade columns set the final state.
                        cmbGrade.Text = SafeGet(currentRow, "적용학년")
                    End If
                    For i As Integer = 1 To 6
                        Dim chk = GetControl(Of CheckEdit)("chkGrade" & i)
                        If chk IsNot Nothing Then
                            Dim val = SafeGet(currentRow, "학년" & i)
                            chk.Checked = (val = "True" OrElse val = "1" OrElse val = "O" OrElse val = "o")
                        End If
                    Next
                    ' 상세
                    Dim txtDetail = GetControl(Of TextEdit)("txtDetail")
                    If txtDetail IsNot Nothing Then txtDetail.Text = SafeGet(currentRow, "상세")
                Else
                    ' 차시, 쪽수, 준비물, 평가계획, 학습활동
                    Dim txtChasi = GetControl(Of TextEdit)("txtChasi")
                    If txtChasi IsNot Nothing Then txtChasi.Text = SafeGet(currentRow, "차시")

                    Dim txtPage = GetControl(Of TextEdit)("txtPage")
                    If txtPage IsNot Nothing Then txtPage.Text = SafeGet(currentRow, "쪽수")

                    Dim txtPrep = GetControl(Of TextEdit)("txtPrep")
                    If txtPrep IsNot Nothing Then txtPrep.Text = SafeGet(currentRow, "준비물")

                    Dim txtEval = GetControl(Of TextEdit)("txtEval")
                    If txtEval IsNot Nothing Then txtEval.Text = SafeGet(currentRow, "평가계획")

                    Dim txtActivity = GetControl(Of TextEdit)("txtActivity")
                    If txtActivity IsNot Nothing Then txtActivity.Text = SafeGet(currentRow, "학습활동")
                End If

            Catch ex As Exception
                ' 레코드 없음 → 새 행사 (이미 UI 빌드됨)
                IsNewEvent = True
            End Try
        End Sub


        ' ════════════════════════════════════════════════════════════════
        ' 행 데이터 안전 조회
        ' ════════════════════════════════════════════════════════════════
        Private Function SafeGet(row As DataRow, colName As String) As String
            ' A missing column gives "", DBNull prints as "" through ToString, and any other
            ' error, such as a Nothing row, is caught and also gives "", so callers never receive
            ' Nothing.
            Try
                If row.Table.Columns.Contains(colName) Then
                    Return row(colName).ToString().Trim()
                End If
            Catch
            End Try
            Return ""
        End Function

        ' ════════════════════════════════════════════════════════════════
        ' 저장
        ' ════════════════════════════════════════════════════════════════
        Private Sub SaveEvent()
            ' Validation runs outside the Try: an empty or whitespace-only name stops the save
            ' with a warning and puts focus on the name box.
            Dim txtEvent = GetControl(Of ComboBoxEdit)("txtEvent")
            If txtEvent Is Nothing OrElse txtEvent.Text.Trim() = "" Then
                EduMsg.Show("행사명을 입력하세요.", "알림",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                If txtEvent IsNot Nothing Then txtEvent.Focus()
                Return
            End If

            Try
                ' EasyEduDb 초기화 (DbPath 가 비어 있으면 초기화)
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
                ' This is the text a saved row stores, the same form the loader compares against,
                ' so the event is found again on the next open.
                Dim dateKey As String = EventDate.ToString("yyyy.MM.dd")
                Dim dayName As String = dayNames(CInt(EventDate.DayOfWeek))
                ' The pattern matches year, two-digit month and two-digit day in that order with
                ' anything between them; month 3 and day 7 give "%<year>%03%07%", which fits both
                ' dot and dash storage.
                Dim dateLike As String = "%" & EventDate.Year & "%" &
                                         EventDate.Month.ToString("00") & "%" &
                                         EventDate.Day.ToString("00") & "%"

                ' One connection and one transaction hold the schema check, the delete and the
                ' insert; Commit is reached only when all of them ran without throwing.
                Using conn = EasyEduDb.GetConnection()
                    Using tx = conn.BeginTransaction()
                        ' 기존 dateEvents 중 편집 대상 행사명 결정
                        ' txtEvent ComboBox에서 현재 선택된 행사명 사용
                        Dim targetEventName As String = ""
                        Dim targetDate As String = ""
                        Dim txtEventForFilter = GetControl(Of ComboBoxEdit)("txtEvent")
                        ' Only an existing event is replaced. The combo's name is looked up in
                        ' dateEvents first, and that row's stored date text is kept so the delete
                        ' also matches a date not stored in zero-padded form.
                        If Not IsNewEvent AndAlso txtEventForFilter IsNot Nothing Then
                            ' txtEvent ComboBox에 선택된 행사명 찾기
                            For Each r As DataRow In dateEvents
                                If r("행사명").ToString().Trim() = txtEventForFilter.Text.Trim() Then
                                    targetEventName = txtEventForFilter.Text.Trim()
                                    targetDate = r("날짜").ToString()
                                    Exit For
                                End If
                            Next
                            ' fallback: 현재 불러온 행사
                            If targetEventName = "" AndAlso _foundRow IsNot Nothing Then
                                targetEventName = _foundRow("행사명").ToString().Trim()
                                targetDate = _foundRow("날짜").ToString()
                            End If
                        End If

                        If EventSource = "학교행사" Then
                            ' ── 학교행사 테이블 (날짜 linked) ─────────
                            If Not IsNewEvent AndAlso targetEventName <> "" Then
                                Using dCmd As New SQLiteCommand(
                                    "DELETE FROM 학교행사 WHERE (날짜 LIKE @dateLike OR 날짜=@rowDate) AND 행사명=@name", conn)
                                    dCmd.Parameters.AddWithValue("@dateLike", dateLike)
                                    dCmd.Parameters.AddWithValue("@rowDate", targetDate)
                                    dCmd.Parameters.AddWithValue("@name", targetEventName)
                                    dCmd.ExecuteNonQuery()
                                End Using
                            End If

                            ' 적용학년 텍스트
                            Dim cboGradeText = GetControl(Of ComboBoxEdit)("cboGradeText")
                            Dim gradeCbText As String = If(cboGradeText IsNot Nothing, cboGradeText.Text, "")

                            ' 학년 체크박스
                            Dim gradeChecked(5) As String
                            ' Checkbox states are stored as "1" or "0" in 학년1 to 학년6, a form the
                            ' loaders read back as checked or unchecked.
                            For i = 1 To 6
                                Dim chk = GetControl(Of CheckEdit)("chkGrade" & i)
                                gradeChecked(i - 1) = If(chk IsNot Nothing AndAlso chk.Checked, "1", "0")
                            Next

                            Dim cboStart = GetControl(Of ComboBoxEdit)("cboStart")
                            Dim cboEnd = GetControl(Of ComboBoxEdit)("cboEnd")
                            Dim cboSubject = GetControl(Of ComboBoxEdit)("cboSubject")
                            Dim cboArea = GetControl(Of ComboBoxEdit)("cboArea")
                            Dim txtTopic = GetControl(Of TextEdit)("txtTopic")
                            Dim cmbRel1 = GetControl(Of ComboBoxEdit)("cboRel1")
                            Dim cmbRel2 = GetControl(Of ComboBoxEdit)("cboRel2")
                            Dim cmbRel3 = GetControl(Of ComboBoxEdit)("cboRel3")
                            Dim txtDetail = GetControl(Of TextEdit)("txtDetail")
                            Dim cmbDept = GetControl(Of ComboBoxEdit)("cboDept")
                            Dim txtBigo = GetControl(Of TextEdit)("txtBigo")

                            Using cmd As New SQLiteCommand(
                                "INSERT INTO 학교행사 " &
                                "(순번,날짜,요일,행사명,적용학년," &
                                "학년1,학년2,학년3,학년4,학년5,학년6," &
                                "시작시간,종료시간,적용과목,영역,학습주제," &
                                "관련영역1,관련영역2,관련영역3,상세,업무부서,비고) " &
                                "VALUES (@순번,@날짜,@요일,@행사명,@적용학년," &
                                "@학년1,@학년2,@학년3,@학년4,@학년5,@학년6," &
                                "@시작시간,@종료시간,@적용과목,@영역,@학습주제," &
                                "@관련영역1,@관련영역2,@관련영역3,@상세,@업무부서,@비고)", conn)
                                ' 순번 is always written as 0 by this dialog.
                                cmd.Parameters.AddWithValue("@순번", 0)
                                cmd.Parameters.AddWithValue("@날짜", dateKey)
                                cmd.Parameters.AddWithValue("@요일", dayName)
                                ' The trimmed name is stored, matching the trimmed comparisons
                                ' used when loading and replacing.
                                cmd.Parameters.AddWithValue("@행사명", txtEvent.Text.Trim())
                                cmd.Parameters.AddWithValue("@적용학년", gradeCbText)
                                cmd.Parameters.AddWithValue("@학년1", gradeChecked(0))
                                cmd.Parameters.AddWithValue("@학년2", gradeChecked(1))
                                cmd.Parameters.AddWithValue("@학년3", gradeChecked(2))
                                cmd.Parameters.AddWithValue("@학년4", gradeChecked(3))
                                cmd.Parameters.AddWithValue("@학년5", gradeChecked(4))
                                cmd.Parameters.AddWithValue("@학년6", gradeChecked(5))
                                cmd.Parameters.AddWithValue("@시작시간", If(cboStart IsNot Nothing, cboStart.Text, ""))
                                cmd.Parameters.AddWithValue("@종료시간", If(cboEnd IsNot Nothing, cboEnd.Text, ""))
                                cmd.Parameters.AddWithValue("@적용과목", If(cboSubject IsNot Nothing, cboSubject.Text, ""))
                                cmd.Parameters.AddWithValue("@영역", If(cboArea IsNot Nothing, cboArea.Text, ""))
                                ' Other values are stored untrimmed, exactly as typed or picked; a
                                ' control missing from the layout stores an empty string.
                                cmd.Parameters.AddWithValue("@학습주제", If(txtTopic IsNot Nothing, txtTopic.Text, ""))
                                cmd.Parameters.AddWithValue("@관련영역1", If(cmbRel1 IsNot Nothing, cmbRel1.Text, ""))
                                cmd.Parameters.AddWithValue("@관련영역2", If(cmbRel2 IsNot Nothing, cmbRel2.Text, ""))
                                cmd.Parameters.AddWithValue("@관련영역3", If(cmbRel3 IsNot Nothing, cmbRel3.Text, ""))
                                cmd.Parameters.AddWithValue("@상세", If(txtDetail IsNot Nothing, txtDetail.Text, ""))
                                cmd.Parameters.AddWithValue("@업무부서", If(cmbDept IsNot Nothing, cmbDept.Text, ""))
                                cmd.Parameters.AddWithValue("@비고", If(txtBigo IsNot Nothing, txtBigo.Text, ""))
                                cmd.ExecuteNonQuery()
                            End Using
                        Else
                            ' ── 학년행사 테이블 (학년=N 분리) ──────────
                            Using chkCmd As New SQLiteCommand(
                                "SELECT name FROM sqlite_master WHERE type='table' AND name='학년행사'", conn)
                                ' ExecuteScalar returns Nothing when sqlite_master has no row for
                                ' the table, and that is the cue to create it.
                                Dim tblExists = chkCmd.ExecuteScalar()
                                If tblExists Is Nothing Then
                                    ' 테이블 없으면 생성 (안전장치)
                                    Using mkCmd As New SQLiteCommand(
                                        "CREATE TABLE 학년행사 (" &
                                        "id INTEGER PRIMARY KEY AUTOINCREMENT," &
                                        "학년 INTEGER NOT NULL," &
                                        "순번 INTEGER, " &
                                        "날짜 TEXT NOT NULL, " &
                                        "요일 TEXT, " &
                                        "행사명 TEXT NOT NULL," &
                                        "시작시간 TEXT, " &
                                        "종료시간 TEXT, " &
                                        "적용과목 TEXT, " &
                                        "영역 TEXT, " &
                                        "학습주제 TEXT," &
                                        "관련영역1 TEXT, " &
                                        "관련영역2 TEXT, " &
                                        "관련영역3 TEXT," &
                                        "비고 TEXT, " &
                                        "업무부서 TEXT, " &
                                        "차시 TEXT, " &
                                        "쪽수 TEXT, " &
                                        "준비물 TEXT, " &
                                        "평가계획 TEXT, " &
                                        "학습활동 TEXT," &
                                        "수정일 TEXT DEFAULT (datetime('now','localtime'))" &
                                        ")", conn)
                                        mkCmd.ExecuteNonQuery()
                                    End Using
                                Else
                                    ' 테이블이 있으면 누락된 컬럼 ALTER TABLE 로 보충 (idempotent)
                                    Dim existingCols As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                                    Using colCmd As New SQLiteCommand("PRAGMA table_info(학년행사)", conn)
                                        Using rdr = colCmd.ExecuteReader()
                                            While rdr.Read()
                                                existingCols.Add(Convert.ToString(rdr("name")))
                                            End While
                                        End Using
                                    End Using
                                    ' The list covers every column the insert names except 학년, 날짜
                                    ' and 행사명, plus 수정일, so a table lacking some of them gains
                                    ' them before the insert runs.
                                    Dim required As (Name As String, Type As String)() =
                                {
                                    ("순번", "INTEGER"), ("요일", "TEXT"),
                                    ("시작시간", "TEXT"), ("종료시간", "TEXT"),
                                    ("적용과목", "TEXT"), ("영역", "TEXT"),
                                    ("학습주제", "TEXT"), ("관련영역1", "TEXT"),
                                    ("관련영역2", "TEXT"), ("관련영역3", "TEXT"),
                                    ("비고", "TEXT"), ("업무부서", "TEXT"),
                                    ("차시", "TEXT"), ("쪽수", "TEXT"),
                                    ("준비물", "TEXT"), ("평가계획", "TEXT"),
                                    ("학습활동", "TEXT"), ("수정일", "TEXT")
                                }
                                    For Each col As (Name As String, Type As String) In required
                                        If Not existingCols.Contains(col.Name) Then
                                            ' A failed ALTER is ignored; if the column is still
                                            ' missing, the insert below throws and the whole save
                                            ' reports an error.
                                            Try
                                                Using alterCmd As New SQLiteCommand(
                                                    "ALTER TABLE 학년행사 ADD COLUMN " & col.Name & " " & col.Type, conn)
                                                    alterCmd.ExecuteNonQuery()
                                                End Using
                                            Catch
                                            End Try
                                        End If
                                    Next
                                End If
                            End Using
                            ' The grade number is written into 학년 and limits the delete to that
                            ' grade's rows.
                            Dim g = GetGradeFromSource()
                            If Not IsNewEvent AndAlso targetEventName <> "" Then
                                Using dCmd As New SQLiteCommand(
                                    "DELETE FROM 학년행사 WHERE 학년=@학년 AND (날짜 LIKE @dateLike OR 날짜=@rowDate) AND 행사명=@name", conn)
                                    dCmd.Parameters.AddWithValue("@학년", g)
                                    dCmd.Parameters.AddWithValue("@dateLike", dateLike)
                                    dCmd.Parameters.AddWithValue("@rowDate", targetDate)
                                    dCmd.Parameters.AddWithValue("@name", targetEventName)
                                    dCmd.ExecuteNonQuery()
                                End Using
                            End If

                            Dim cboStart = GetControl(Of ComboBoxEdit)("cboStart")
                            Dim cboEnd = GetControl(Of ComboBoxEdit)("cboEnd")
                            Dim cboSubject = GetControl(Of ComboBoxEdit)("cboSubject")
                            Dim cboArea = GetControl(Of ComboBoxEdit)("cboArea")
                            Dim txtTopic = GetControl(Of TextEdit)("txtTopic")
                            Dim cmbRel1 = GetControl(Of ComboBoxEdit)("cboRel1")
                            Dim cmbRel2 = GetControl(Of ComboBoxEdit)("cboRel2")
                            Dim cmbRel3 = GetControl(Of ComboBoxEdit)("cboRel3")
                            Dim txtBigo = GetControl(Of TextEdit)("txtBigo")
                            Dim cmbDept = GetControl(Of ComboBoxEdit)("cboDept")
                            Dim txtChasi = GetControl(Of TextEdit)("txtChasi")
                            Dim txtPage = GetControl(Of TextEdit)("txtPage")
                            Dim txtPrep = GetControl(Of TextEdit)("txtPrep")
                            Dim txtEval = GetControl(Of TextEdit)("txtEval")
                            Dim txtActivity = GetControl(Of TextEdit)("txtActivity")

                            ' 수정일 is not supplied; in a table created above it takes the local
                            ' time from its default.
                            Using cmd As New SQLiteCommand(
                                "INSERT INTO 학년행사 " &
                                "(학년,순번,날짜,요일,행사명,시작시간,종료시간,적용과목,영역,학습주제," &
                                "관련영역1,관련영역2,관련영역3,비고,업무부서,차시,쪽수,준비물,평가계획,학습활동) " &
                                "VALUES (@학년,@순번,@날짜,@요일,@행사명,@시작시간,@종료시간," &
                                "@적용과목,@영역,@학습주제,@관련영역1,@관련영역2,@관련영역3," &
                                "@비고,@업무부서,@차시,@쪽수,@준비물,@평가계획,@학습활동)", conn)
                                cmd.Parameters.AddWithValue("@학년", g)
                                cmd.Parameters.AddWithValue("@순번", 0)
                                cmd.Parameters.AddWithValue("@날짜", dateKey)
                                cmd.Parameters.AddWithValue("@요일", dayName)
                                cmd.Parameters.AddWithValue("@행사명", txtEvent.Text.Trim())
                                cmd.Parameters.AddWithValue("@시작시간", If(cboStart IsNot Nothing, cboStart.Text, ""))
                                cmd.Parameters.AddWithValue("@종료시간", If(cboEnd IsNot Nothing, cboEnd.Text, ""))
                                cmd.Parameters.AddWithValue("@적용과목", If(cboSubject IsNot Nothing, cboSubject.Text, ""))
                                cmd.Parameters.AddWithValue("@영역", If(cboArea IsNot Nothing, cboArea.Text, ""))
                                cmd.Parameters.AddWithValue("@학습주제", If(txtTopic IsNot Nothing, txtTopic.Text, ""))
                                cmd.Parameters.AddWithValue("@관련영역1", If(cmbRel1 IsNot Nothing, cmbRel1.Text, ""))
                                cmd.Parameters.AddWithValue("@관련영역2", If(cmbRel2 IsNot Nothing, cmbRel2.Text, ""))
                                cmd.Parameters.AddWithValue("@관련영역3", If(cmbRel3 IsNot Nothing, cmbRel3.Text, ""))
                                cmd.Parameters.AddWithValue("@비고", If(txtBigo IsNot Nothing, txtBigo.Text, ""))
                                cmd.Parameters.AddWithValue("@업무부서", If(cmbDept IsNot Nothing, cmbDept.Text, ""))
                                cmd.Parameters.AddWithValue("@차시", If(txtChasi IsNot Nothing, txtChasi.Text, ""))
                                cmd.Parameters.AddWithValue("@쪽수", If(txtPage IsNot Nothing, txtPage.Text, ""))
                                cmd.Parameters.AddWithValue("@준비물", If(txtPrep IsNot Nothing, txtPrep.Text, ""))
                                cmd.Parameters.AddWithValue("@평가계획", If(txtEval IsNot Nothing, txtEval.Text, ""))
                                cmd.Parameters.AddWithValue("@학습활동", If(txtActivity IsNot Nothing, txtActivity.Text, ""))
                                cmd.ExecuteNonQuery()
                            End Using
                        End If

                        ' Only after this commit does the code below set DataChanged and close the
                        ' form.
                        tx.Commit()
                    End Using
                End Using

                DataChanged = True
                Me.Close()
            Catch ex As Exception
                ' On any error the dialog stays open with the entered values intact, and the
                ' message includes the stack trace.
                EduMsg.Show("저장 오류: " & ex.Message & Environment.NewLine & ex.StackTrace, "오류",
                    MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

        End Sub

        ' ════════════════════════════════════════════════════════════════
        ' 삭제 (해당 날짜의 행사 전체 삭제)
        ' ════════════════════════════════════════════════════════════════
        Private Sub DeleteEvent()
            ' A form in new-event mode has no stored row to delete.
            If IsNewEvent Then
                EduMsg.Show("삭제할 행사가 없습니다.", "알림",
                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim result = EduMsg.Show("이 날짜의 행사를 삭제하시겠습니까?", "삭제 확인",
                       MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Any answer but Yes cancels without touching the database.
            If result <> DialogResult.Yes Then Return

            Try
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
                ' Same pattern as in SaveEvent: month 3 and day 7 give "%<year>%03%07%".
                Dim dateLike As String = "%" & EventDate.Year & "%" &
                                         EventDate.Month.ToString("00") & "%" &
                                         EventDate.Day.ToString("00") & "%"
                Using conn = EasyEduDb.GetConnection()
                    ' Unlike save, this removes every event on the date (for a grade, every event
                    ' of that grade on the date), not just the one shown. Each loaded row's own
                    ' date text is matched too, so a date stored as "2027.5.4" is also removed.
                    For Each rowDate In dateEvents.Select(Function(r) r("날짜").ToString()).Distinct().DefaultIfEmpty(EventDate.ToString("yyyy.MM.dd"))
                        ' One delete runs per distinct stored date text; with no loaded rows the
                        ' formatted date is used instead, so at least one delete always runs.
                        If EventSource = "학교행사" Then
                            ' 학교행사: 날짜 linked → 해당 날짜의 모든 행 삭제
                            Using cmd As New SQLiteCommand(
                                "DELETE FROM 학교행사 WHERE 날짜 LIKE @dateLike OR 날짜=@rowDate", conn)
                                cmd.Parameters.AddWithValue("@dateLike", dateLike)
                                cmd.Parameters.AddWithValue("@rowDate", rowDate)
                                cmd.ExecuteNonQuery()
                            End Using
                        Else
                            ' 학년행사: 학년 분리 테이블 → 해당 날짜의 모든 행 삭제
                            Dim g = GetGradeFromSource()
                            ' The grade condition keeps other grades' events on the same date.
                            Using cmd As New SQLiteCommand(
                                "DELETE FROM 학년행사 WHERE 학년=@학년 AND (날짜 LIKE @dateLike OR 날짜=@rowDate)", conn)
                                cmd.Parameters.AddWithValue("@학년", g)
                                cmd.Parameters.AddWithValue("@dateLike", dateLike)
                                cmd.Parameters.AddWithValue("@rowDate", rowDate)
                                cmd.ExecuteNonQuery()
                            End Using
                        End If
                    Next
                End Using

                ' Set only after every delete ran without throwing.
                DataChanged = True
                Me.Close()
            Catch ex As Exception
                ' Unlike the save error, this message leaves out the stack trace; the dialog stays
                ' open.
                EduMsg.Show("삭제 오류: " & ex.Message, "오류",
                   MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub


    End Class
End Namespace
