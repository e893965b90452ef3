' Edits the school's city and name and the list of grade/class (학반) rows with their teachers, then
' commits one class as the current class. Load fills the combos from DB settings or AppSettings,
' and LoadGrid rebuilds a three-column grid from EasyEduDb.Get학반목록. Selecting a grid row copies
' that row back into the input fields. Add/update and delete write through EasyEduDb and reload
' the grid, while Keep비번 reads each class's stored password so saving leaves it unchanged.
' btnSave_Click updates AppSettings, then the DB settings, then the registry values under RegPath,
' and closes with OK; the shared isLoading flag mutes the selection and grade handlers while
' controls are being filled.
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
' ============================================================
'  RegisterForm.vb
'  - 시작 화면의 버튼 호출
'  - 좌: 시·도 / 학교명, 하단: 학반 그리드(행 선택→수정)
'  - 학년·반·교사 입력 후 [추가/수정]
'  - 비번은 시작화면 [비번등록]에서 설정 (UI에서 빼고, 기존값 보존)
' ============================================================
Partial Public Class RegisterForm : Inherits EduXtraForm
    ''' <summary>
    ''' Subkey under HKEY_CURRENT_USER that WriteReg opens or creates on each write.
    ''' </summary>
    Private Const RegPath As String = "Software\MibeVia\EasyeduTogether"

    ' 목록 로딩 중 셀 선택 자동입력 무반응
    Private isLoading As Boolean = False

    ' 로드
    Private Sub RegisterForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 교무·연구 담당 선생님 체크박스(저장): 현재값 반영
        Try
            ' Only the exact stored value "1" checks the box; a missing setting or a failed read
            ' leaves it unchecked.
            chk교무연구.Checked = (EasyEduDb.GetSetting("교무연구담당", "") = "1")
        Catch : End Try

        ' isLoading stays True until the end of Load, so setting cmbHak.Text and binding the grid
        ' below neither runs OnHakChanged's clearing nor copies a grid row into the fields.
        isLoading = True
        ' 시도 콤보
        cmbSido.Items.AddRange(New String() {"서울", "경기", "부산", "대구", "인천", "울산", "광주",
                                             "대전", "강원", "충남", "충북", "전남", "전북",
                                             "경남", "경북", "제주", "세종", "재외한국"})
        ' 학년 1~6, 반 1~9
        For i = 1 To 6 : cmbHak.Items.Add(i.ToString()) : Next
        For i = 1 To 9 : cmbBan.Items.Add(i.ToString()) : Next

        ' 학년 콤보 선택 → 반 기본값 자동
        AddHandler cmbHak.SelectedIndexChanged, AddressOf OnHakChanged

        ' 현재 데이터 로드
        Dim city As String = SafeSetting("시도", AppSettings.gCity)
        ' A non-empty DB setting wins; the AppSettings global is used only when the setting is
        ' empty or the read throws.
        Dim school As String = SafeSetting("학교명", AppSettings.gSchool)
        cmbSido.Text = city
        ' For example, "X초등학교" is shown as "X", and btnSave_Click appends the suffix again before
        ' storing.
        txtSchool.Text = NoSuffix(school)                 ' 내부엔 "초등학교" 부착, 화면엔 약칭만
        ' Stored values outside the combo ranges (grades 1..6, classes 1..9) leave that combo
        ' blank.
        If AppSettings.gHaknyun >= 1 AndAlso AppSettings.gHaknyun <= 6 Then cmbHak.Text = AppSettings.gHaknyun.ToString()
        If AppSettings.gBan >= 1 AndAlso AppSettings.gBan <= 9 Then cmbBan.Text = AppSettings.gBan.ToString()
        txtTeacher.Text = AppSettings.gTeacher

        ' LoadGrid ends by clearing the current cell and the selection, so no row is preselected
        ' when the form opens.
        LoadGrid()

        ' ── 슈퍼관리자 진단: 이 화면이 어느 DB를 읽었는지
        ShowDbInfoForSuperAdmin()

        ' 둥근 버튼
        ApplyRound(btnAddUpdate, 8)
        ' Each region is built from the button's size at load time.
        ApplyRound(btnDelete, 8)
        ApplyRound(btnSave, 8)
        ApplyRound(btnCancel, 8)
        isLoading = False
    End Sub
    ' ────────────── 슈퍼관리자 진단: 화면이 읽은 DB 경로 표시 ──────────────
    Private Sub ShowDbInfoForSuperAdmin()
        ' The whole body is wrapped so a failure in the admin check or in the label update cannot
        ' interrupt Load.
        Try
            If Not AppSettings.IsSuperAdmin() Then
                lblDbInfo.Visible = False : Return
            End If
            Dim db As String = ""
            ' If DbPath throws, db stays empty and the label shows "(DB 없음)".
            Try : db = EasyEduDb.DbPath : Catch : End Try
            lblDbInfo.Text = "◇ 이 화면이 읽은 자료: " & If(db = "", "(DB 없음)", db)
            lblDbInfo.Visible = True
        Catch : End Try
    End Sub
    ' 학반 목록의 "일반 교사" 이름 중 입력값과 같은 것 있는지 검사
    Private Function IsNonHomeroomName(nm As String) As Boolean
        ' Returns True only when some row has a non-empty 구분 other than "담임" and its trimmed 교사명
        ' equals nm exactly. Homeroom rows, a table without a 구분 column, and read errors all give
        ' False.
        Try
            Dim dt As DataTable = EasyEduDb.Get학반목록()
            For Each r As DataRow In dt.Rows
                Dim 구분 As String = If(dt.Columns.Contains("구분"), SafeStr(r("구분")), "")
                If 구분 = "" OrElse 구분 = "담임" Then Continue For
                If SafeStr(r("교사명")).Trim() = nm Then Return True
            Next
        Catch : End Try
        Return False
    End Function

    ' 둥근 영역 (WinForms 표준)
    Private Sub ApplyRound(b As Control, radius As Integer)
        Try
            Using p = RoundRect(b.Width, b.Height, radius)
                b.Region = New Region(p)
            End Using
        Catch : End Try
    End Sub
    ''' <summary>
    ''' Four quarter-circle arcs of diameter 2*radius are added clockwise from the top-left corner,
    ''' and CloseFigure joins them with the straight edges. For a 100x30 button with radius 8, d is
    ''' 16, so the right arcs start at x=83 and the bottom arcs at y=13; the -1 keeps the arcs
    ''' inside the last pixel column and row.
    ''' </summary>
    Private Function RoundRect(w As Integer, h As Integer, radius As Integer) As GraphicsPath
        Dim p As New GraphicsPath()
        Dim d As Integer = radius * 2
        p.AddArc(0, 0, d, d, 180, 90)
        p.AddArc(w - d - 1, 0, d, d, 270, 90)
        p.AddArc(w - d - 1, h - d - 1, d, d, 0, 90)
        p.AddArc(0, h - d - 1, d, d, 90, 90)
        p.CloseFigure()
        Return p
    End Function

    ' 그리드 로드
    Private Sub LoadGrid()
        ' The rows are copied into a fresh string table, so the grid shows only 학년, 반 and 교사, and
        ' the column names read by the selection code stay fixed.
        Dim dt As New DataTable()
        dt.Columns.Add("학년") : dt.Columns.Add("반")
        dt.Columns.Add("교사")
        Try
            Dim src As DataTable = EasyEduDb.Get학반목록()
            For Each r As DataRow In src.Rows
                dt.Rows.Add(r("학년").ToString(), r("반").ToString(), SafeStr(r("교사명")))
            Next
        Catch : End Try
        dgvClasses.DataSource = dt

        ' The layout is in its own Try so that a missing column cannot skip the selection reset
        ' below.
        Try
            dgvClasses.Columns("학년").Width = 60
            dgvClasses.Columns("반").Width = 50
            dgvClasses.Columns("교사").Width = 210
            For Each col As DataGridViewColumn In dgvClasses.Columns
                col.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                col.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            dgvClasses.Columns("교사").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        Catch : End Try
        ' btnSave_Click takes the current class from CurrentRow first, so after a reload that row
        ' is empty until something reselects a row.
        dgvClasses.CurrentCell = Nothing
        dgvClasses.ClearSelection()
    End Sub

    ' 행 선택 → 입력란 채움 (수정 준비)
    Private Sub dgvClasses_SelectionChanged(sender As Object, e As EventArgs) Handles dgvClasses.SelectionChanged
        If isLoading Then Return
        If dgvClasses.CurrentRow Is Nothing Then Return
        ' ToInt gives 0 for blank or non-numeric cells, such as the new-row placeholder, and a 0
        ' stops the fill.
        Dim hak As Integer = ToInt(dgvClasses.CurrentRow.Cells("학년").Value)
        Dim ban As Integer = ToInt(dgvClasses.CurrentRow.Cells("반").Value)
        If hak = 0 OrElse ban = 0 Then Return
        ' The teacher name is read again from the DB row rather than from the grid cell; if that
        ' class no longer exists, the fields keep their old values.
        Dim r As DataRow = EasyEduDb.Get학반(hak, ban)
        If r Is Nothing Then Return
        cmbHak.Text = hak.ToString()
        cmbBan.Text = ban.ToString()
        txtTeacher.Text = SafeStr(r("교사명"))
    End Sub

    ' 비번 정보 유지 (UI에 없으니 기존값 그대로 돌려줌; 없으면 기본값 0/"")
    Private Sub Keep비번(hak As Integer, ban As Integer, ByRef usePw As Boolean, ByRef pw As String)
        ' The defaults are set first so callers get False and "" when the row is missing or the
        ' read throws; usePw is True only when 비번사용 parses to 1.
        usePw = False : pw = ""
        Try
            Dim r As DataRow = EasyEduDb.Get학반(hak, ban)
            If r IsNot Nothing Then
                usePw = (ToInt(r("비번사용")) = 1)
                pw = SafeStr(r("비번"))
            End If
        Catch : End Try
    End Sub

    ' 추가 / 수정
    Private Sub btnAddUpdate_Click(sender As Object, e As EventArgs) Handles btnAddUpdate.Click
        If cmbHak.Text = "" OrElse cmbBan.Text = "" Then Warn("학년과 반을 선택하세요.") : Return
        If txtTeacher.Text.Trim() = "" Then Warn("교사명을 입력하세요.") : Return

        ' Keep비번 has to run before Save학반 so the stored 비번사용 and 비번 are passed back unchanged;
        ' otherwise saving a class would reset its password to the defaults.
        Dim hak As Integer = CInt(cmbHak.Text)
        Dim ban As Integer = CInt(cmbBan.Text)
        Try
            Dim usePw As Boolean = False : Dim pw As String = ""
            Keep비번(hak, ban, usePw, pw)
            EasyEduDb.Save학반(hak, ban, txtTeacher.Text.Trim(), usePw, pw, Nothing, True)
        Catch ex As Exception
            Warn("학반 저장 오류: " & ex.Message) : Return
        End Try
        ' Reloading clears the selection, so SelectGridRow reselects the saved class, which makes
        ' it the current row for btnSave_Click.
        LoadGrid()
        SelectGridRow(hak, ban)
    End Sub

    ' 삭제
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        If cmbHak.Text = "" OrElse cmbBan.Text = "" Then Warn("삭제할 학반을 선택하세요.") : Return
        Dim hak As Integer = CInt(cmbHak.Text)
        Dim ban As Integer = CInt(cmbBan.Text)
        If EduMsg.Show(hak & "학년 " & ban & "반을 삭제할까요?", "삭제",
                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        ' When the delete fails, the grid is not reloaded. After a successful delete, the fields
        ' still hold the deleted class's values.
        Try : EasyEduDb.Delete학반(hak, ban) : Catch ex As Exception : Warn("삭제 오류: " & ex.Message) : Return : End Try
        LoadGrid()
    End Sub

    ' 저장
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If cmbSido.Text = "" Then Warn("시·도를 선택하세요.") : Return
        If txtSchool.Text.Trim() = "" Then Warn("학교명을 입력하세요.") : Return

        ' 학반 최소 1개 보장 + 현재학년/반 결정
        Dim ct As DataTable = EasyEduDb.Get학반목록()
        ' When no class exists yet, the typed values are saved as the first class, keeping any
        ' stored password, and ct is read again so the fallback below has a row.
        If ct.Rows.Count = 0 Then
            If Not (cmbHak.Text <> "" AndAlso cmbBan.Text <> "") OrElse txtTeacher.Text.Trim() = "" Then
                Warn("학반을 1개 이상 등록하세요. (학년·반·교사 입력 후 [추가/수정])") : Return
            Else
                Dim u0 As Boolean = False : Dim p0 As String = ""
                Keep비번(CInt(cmbHak.Text), CInt(cmbBan.Text), u0, p0)
                EasyEduDb.Save학반(CInt(cmbHak.Text), CInt(cmbBan.Text), txtTeacher.Text.Trim(), u0, p0, Nothing, True)
                ct = EasyEduDb.Get학반목록()
            End If
        End If

        Dim city As String = cmbSido.Text
        Dim schoolShort As String = NoSuffix(txtSchool.Text.Trim())
        Dim schoolFull As String = schoolShort & "초등학교"

        ' Priority for the current class is the grid's current row, then the combo values, then
        ' the first row of ct. With no grid selection and combos 3 and 2, the result is 3-2.
        Dim curHak As Integer = 0 : Dim curBan As Integer = 0
        If dgvClasses.CurrentRow IsNot Nothing Then
            curHak = ToInt(dgvClasses.CurrentRow.Cells("학년").Value)
            curBan = ToInt(dgvClasses.CurrentRow.Cells("반").Value)
        End If
        If curHak = 0 AndAlso cmbHak.Text <> "" Then curHak = CInt(cmbHak.Text)
        If curBan = 0 AndAlso cmbBan.Text <> "" Then curBan = CInt(cmbBan.Text)
        ' Both assignments belong to the single-line If, so a missing grade replaces the class as
        ' well, even when cmbBan had a value.
        If curHak = 0 Then curHak = ToInt(ct.Rows(0)("학년")) : curBan = ToInt(ct.Rows(0)("반"))

        ' 현재 학반의 교사명 (없으면 입력값)
        Dim crow As DataRow = EasyEduDb.Get학반(curHak, curBan)
        ' The teacher stored for the current class wins over the text box, which is used only when
        ' that class has no row.
        Dim teachName As String = If(crow IsNot Nothing, SafeStr(crow("교사명")), txtTeacher.Text.Trim())

        ' ── 메모리 캐시 즉시 갱신 (트리·톡·결재 모두 바로 반영) ─────────────
        AppSettings.gCity = city
        ' The full name with the suffix is kept in memory and in 학교명, while the short name goes to
        ' 학교약칭 and 투클학교명.
        AppSettings.gSchool = schoolFull
        AppSettings.gHaknyun = curHak
        AppSettings.gBan = curBan

        ' These globals are already changed if the DB save below fails and returns, even though
        ' the form stays open.
        AppSettings.gTeacher = teachName
        ' ── 전체 DB 저장 (SetSetting 먼저! WriteReg 이후 쓰면 캐시 리셋됨) ────
        Try
            EasyEduDb.SetSetting("시도", city)
            EasyEduDb.SetSetting("학교명", schoolFull)
            EasyEduDb.SetSetting("학교약칭", schoolShort)
            EasyEduDb.SetSetting("학기", AppSettings.gHakki)
            EasyEduDb.SetSetting("현재학년", curHak.ToString())
            EasyEduDb.SetSetting("현재반", curBan.ToString())
            EasyEduDb.SetSetting("교사명", teachName)
            ' 교무·연구 담당 선생님
            Try : EasyEduDb.SetSetting("교무연구담당", If(chk교무연구.Checked, "1", "0")) : Catch : End Try
            ' ★ 이 선생님이 '교무·연구 담당'인지 서버에 반영
            Try : Services.GyomuRole.서버에반영(chk교무연구.Checked) : Catch : End Try
        Catch ex As Exception : Warn("DB 저장 오류: " & ex.Message) : Return : End Try

        ' ── 레지스트리 저장 (DB 저장 완료 후에 실행해야 덮어쓰이지 않음) ─────
        WriteReg("시도명", city)
        WriteReg("학교명", schoolFull)
        ' IDs take the form grade-class: curHak 4 and curBan 2 give "4-2", with group name "4학년".
        WriteReg("이지에듀아이디", curHak & "-" & curBan)
        WriteReg("이지에듀그룹명", curHak & "학년")
        WriteReg("이지에듀버전", AppSettings.gYear)
        WriteReg("투클시도명", city)
        WriteReg("투클학교명", schoolShort)
        WriteReg("학반아이디", curHak & "-" & curBan)

        ' ★ 학교/학반 바뀌면 채팅 식별 정보 다시 읽기
        Try : Services.ChatWebApi.ReloadIdentity() : Catch : End Try

        ' OK tells the caller that settings were committed.
        Me.DialogResult = DialogResult.OK
        Me.Close()
    End Sub

    ' 취소
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel writes no settings, but classes added or deleted earlier on this form stay in the
        ' DB.
        Me.DialogResult = DialogResult.Cancel : Me.Close()
    End Sub

    ' 학년 변경 → 반 비었으면 1, 입력된 교사명이 일반 교사 이름이면 비움
    Private Sub OnHakChanged()
        ' Ignored while Load fills the controls.
        If isLoading Then Return
        ' A blank class defaults to 1; a class that is already chosen is kept.
        If cmbBan.Text.Trim() = "" Then cmbBan.Text = "1"
        Dim nm As String = txtTeacher.Text.Trim()
        If nm <> "" AndAlso IsNonHomeroomName(nm) Then txtTeacher.Text = ""
    End Sub

    ' ── 헬퍼 ─────────────────────────────────────────────────────
    Private Sub SelectGridRow(hak As Integer, ban As Integer)
        ' The loop stops at the first match; if no row matches, nothing is selected and
        ' CurrentCell is unchanged.
        For Each row As DataGridViewRow In dgvClasses.Rows
            If ToInt(row.Cells("학년").Value) = hak AndAlso ToInt(row.Cells("반").Value) = ban Then
                row.Selected = True : dgvClasses.CurrentCell = row.Cells(0) : Exit For
            End If
        Next
    End Sub

    Private Function NoSuffix(s As String) As String
        If s Is Nothing Then Return ""
        ' Only a trailing suffix is removed, and 4 is its length: "X초등학교" becomes "X", while a
        ' name without the suffix is returned as is.
        If s.EndsWith("초등학교") Then Return s.Substring(0, s.Length - 4)
        Return s
    End Function

    Private Function SafeSetting(키 As String, 폴백 As String) As String
        Try
            Dim v As String = EasyEduDb.GetSetting(키, "")
            ' An empty stored value counts as missing, and a fallback of Nothing becomes "".
            If v <> "" Then Return v
        Catch : End Try
        Return If(폴백, "")
    End Function

    Private Function SafeStr(o As Object) As String
        If o Is Nothing OrElse o Is DBNull.Value Then Return ""
        ' The value is trimmed, so cells holding only spaces compare equal to "".
        Return o.ToString().Trim()
    End Function

    Private Function ToInt(o As Object) As Integer
        ' TryParse leaves 0 on failure, so empty and non-numeric values both map to 0, which
        ' callers treat as no value.
        Dim n As Integer = 0 : Integer.TryParse(SafeStr(o), n) : Return n
    End Function

    Private Sub Warn(msg As String)
        EduMsg.Show(msg, "등록", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub WriteReg(name As String, value As String)
        Try
            ' Values are stored as strings, and any error is ignored so a registry failure does
            ' not stop the save.
            Using key As RegistryKey = Registry.CurrentUser.CreateSubKey(RegPath) : key.SetValue(name, value) : End Using
        Catch : End Try
    End Sub

End Class
End Namespace
