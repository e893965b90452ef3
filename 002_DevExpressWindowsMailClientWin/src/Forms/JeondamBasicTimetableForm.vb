' A FarPoint Spread editor for one specialist teacher's weekly base timetable: the top grid is 8
' periods by 5 days, with four cells per day for subject, grade, class and room, and the bottom
' grid counts weekly hours per subject, grade and class. LoadData fills the grid from EasyEduDb
' for the chosen teacher, semester and year, and OnSave writes a DataTable with the same columns
' back. Every load runs with isLoading raised so the change handlers stay silent, and it clears
' isDirty. Each switch of teacher or semester offers to save first. ApplyEditLock makes the grid
' read-only unless the timetable is the logged-in teacher's own or was unlocked by password in
' this window.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
''' <summary>
''' 전담기본시간표 작성
''' - 상단: 8교시 x 5요일(슬롯 4개=과목/학년/반/특별실)
''' - 하단: 주당시간 요약 (과목코드·학년·반별 주당 시간)
''' </summary>
Public Class JeondamBasicTimetableForm
    Inherits EduXtraForm

    '======================================================================
    ' 상태
    '======================================================================
    Private hakki As String = "1학기"
    ''' <summary>
    ''' Year and semester are the keys, together with teacherName, for every load and save.
    ''' </summary>
    Private tyear As String = AppSettings.gYear
    ''' <summary>
    ''' An empty name makes LoadData leave the grid cleared and load nothing.
    ''' </summary>
    Private teacherName As String = ""
    ''' <summary>
    ''' Grade used to fill blank grade cells. It is kept within 1 to 6 by the constructor but taken
    ''' unchecked from spinGrade.
    ''' </summary>
    Private currentGrade As Integer = 1
    Private ReadOnly basePath As String
    ''' <summary>
    ''' Set by user edits and auto-fills, and cleared only by LoadData or a successful OnSave. The
    ''' save prompts check it, and a save that fails leaves it set.
    ''' </summary>
    Private isDirty As Boolean = False
    ''' <summary>
    ''' Raised around programmatic grid and combo changes so that OnMainCellChanged and the
    ''' selection handlers return early instead of marking edits or reloading.
    ''' </summary>
    Private isLoading As Boolean = False

    ' EASYEDU2024 원본: 8교시 x 5요일, 슬롯 4개 = 21열
    Private Const PERIOD_COUNT As Integer = 8
    ''' <summary>
    ''' Day d owns columns 1 + d*4 to 4 + d*4, so the grid has 1 + 5*4 = 21 columns. Friday (d = 4),
    ''' for example, spans columns 17 to 20.
    ''' </summary>
    Private Const DAY_COUNT As Integer = 5
    ''' <summary>
    ''' Number of cells per day: subject, grade, class and room.
    ''' </summary>
    Private Const SLOT_WIDTH As Integer = 4     ' 과목/학년/반/특별실
    ''' <summary>
    ''' Serves both as the header text and as the key for matching the stored day names in LoadData.
    ''' A stored day not in this array is skipped.
    ''' </summary>
    Private ReadOnly dayNames() As String = {"월", "화", "수", "목", "금"}

    ' 슬롯 내부 열 오프셋
    Private Const OFF_SUBJECT As Integer = 0
    ''' <summary>
    ''' Offsets are added to a day's base column. With Wednesday's base of 9, for example, the class
    ''' cell is column 11 and the room cell is column 12.
    ''' </summary>
    Private Const OFF_GRADE As Integer = 1
    Private Const OFF_BAN As Integer = 2
    Private Const OFF_ROOM As Integer = 3

    ' 콤보 리스트
    Private ReadOnly subjectList() As String = {
        "국어", "사회", "도덕", "수학", "과학", "실과",
        "체육", "음악", "미술", "영어", "바생", "슬생",
        "즐생", "창(창)", "창(자)", "창(동)", "창(진)", "삭제"}
    ''' <summary>
    ''' These lists are fixed and cannot be edited in the cells. The "삭제" entry at the end of the
    ''' subject list is a command, not a subject: picking it clears the whole slot, and the summary
    ''' skips it.
    ''' </summary>
    Private ReadOnly gradeList() As String = {"6학년", "5학년", "4학년", "3학년", "2학년", "1학년"}
    Private ReadOnly banList() As String = {"1반", "2반", "3반", "4반", "5반", "6반", "7반", "8반", "9반", "10반"}

    '----------------------------------------------------------------------
    Private specialRoomList As New List(Of String)

    '======================================================================
    ' 생성자
    '======================================================================
    Public Sub New()
        InitializeComponent()
        ' 앱 아이콘
        Try
            ' Loads the window icon from the first embedded resource whose name ends with the icon
            ' file name. Any failure keeps the default icon.
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each rsName In asm.GetManifestResourceNames()
                If rsName.EndsWith("EasyEdu.ico") Then
                    Using stream = asm.GetManifestResourceStream(rsName)
                        Me.Icon = New Icon(stream)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try
        ' An empty session semester falls back to "1학기". Grade values outside 1 to 6 fall back to
        ' 1.
        hakki = If(AppSettings.gHakki = "", "1학기", AppSettings.gHakki)
        tyear = AppSettings.gYear
        teacherName = AppSettings.gTeacher
        currentGrade = If(AppSettings.gHaknyun >= 1 AndAlso AppSettings.gHaknyun <= 6, AppSettings.gHaknyun, 1)

        basePath = AppSettings.GetBasePath()

        ' Opens the database only if no path is set yet. A failure here is ignored, and the later
        ' DB calls then fail inside their own Try blocks.
        If EasyEduDb.DbPath = "" Then
            Try
                EasyEduDb.Initialize(basePath)
            Catch
            End Try
        End If

        ' Styles btnHwp the same way other forms style their export buttons.
        EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)

        ' Restored in the constructor, before the form is shown, so the StartPosition chosen there
        ' still takes effect.
        RestoreFormBounds()

        ' 로그인 세션값으로 상단 콤보 연동
        cboHakki.EditValue = hakki
        ' Seeds the top controls from the session values before any data is loaded.
        spinGrade.EditValue = currentGrade
        ' Must run before LoadData because it decides teacherName. The special-room list must be
        ' loaded before BuildMainGrid, because the room combo copies it only once.
        InitTeacherCombo()

        ' The room combo cell type takes an array snapshot of this list, so it has to be filled
        ' before BuildMainGrid.
        LoadSpecialRoomList()

        BuildMainGrid()

        ' Raising the flag keeps the text written by LoadData from firing OnMainCellChanged and
        ' marking the form dirty.
        isLoading = True
        LoadData()
        isLoading = False

        ' The header is written before the lock is applied, because ApplyEditLock replaces the
        ' footer text that UpdateHeader sets.
        UpdateHeader()
        UpdateSummary()

        ' 전담 보안 — 자신의 시간표만 편집 허용 / 그 외는 보기 전용
        ApplyEditLock()
    End Sub

    '======================================================================
    ' 전담 보안: 자신의 전담 시간표만 수정 허용
    ' ----------------------------------------------------------------------
    ' • 로그인 교사 본인의 전담 시간표는 비밀번호 없이 수정 가능
    ' • 다른 교사의 전담 시간표는 보기 전용(OperationMode.ReadOnly)
    ' • 해당 교사의 로그인 비밀번호를 확인하면 이 창 안에서 수정 허용
    '======================================================================
    Private myName As String = ""
    ''' <summary>
    ''' Teachers whose password was verified in this window. The set lives only as long as the form
    ''' instance, so each unlock ends when the window closes.
    ''' </summary>
    Private unlockedTeachers As New HashSet(Of String)
    ''' <summary>
    ''' Result of the last ApplyEditLock call. It gates OnSave, 미저장있음 and 지금저장.
    ''' </summary>
    Private editAllowed As Boolean = True

    ' fpMain / fpSummary 읽기전용 alias
    Friend ReadOnly Property fpBasic As FarPoint.Win.Spread.FpSpread
        Get
            ' Read-only aliases that return the same two grid controls under other names.
            Return fpMain
        End Get
    End Property

    Friend ReadOnly Property fpMatrix As FarPoint.Win.Spread.FpSpread
        Get
            Return fpSummary
        End Get
    End Property

    ''' <summary>
    ''' Rebuilds the list from the school's stored rooms. If that call throws, a fixed default list
    ''' is used instead.
    ''' </summary>
    Private Sub LoadSpecialRoomList()
        specialRoomList.Clear()
        Try
            specialRoomList.AddRange(EasyEduDb.Get학교특별실())
        Catch ex As Exception
            ' Only an exception triggers the fallback. A call that returns an empty list leaves
            ' the room combo with no items, but it stays free-text editable.
            Debug.WriteLine("LoadSpecialRoomList 오류: " & ex.Message)
            ' 기본 특별실 목록
            specialRoomList.AddRange({"체육관", "운동장", "강당", "음악실", "미술실", "과학실", "컴퓨터실", "영어실", "도서실", "기타"})
        End Try
    End Sub

    ' 전담교사 콤보 + 전담 명단 사이드바
    Private Sub InitTeacherCombo()
        ' 전담 보안: 로그인한 교사가 누구인지 확인 → 본인 시간표만 편집
        myName = If(AppSettings.gTeacher, "").Trim()

        ' --- (1) 상단 전담교사 콤보 ---
        cboTeacher.Properties.Items.Clear()
        ' Gets the roster by city, school and year, with a null city or school passed as an empty
        ' string. A failing call leaves the list as Nothing, which is treated like an empty
        ' roster.
        Dim list As List(Of String) = Nothing
        Try
            ' Any exception from the roster lookup is ignored on purpose and handled by the
            ' empty-roster branch below.
            list = JeondamRosterSync.GetRoster(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), tyear)
        Catch
        End Try
        If list IsNot Nothing AndAlso list.Count > 0 Then
            For Each nm In list
                cboTeacher.Properties.Items.Add(nm)
            Next
            ' Picks the logged-in teacher if they are on the roster, otherwise the first name.
            ' With roster {"A","B"} and myName "B", for example, the combo shows "B".
            cboTeacher.EditValue = If(myName <> "" AndAlso cboTeacher.Properties.Items.Contains(myName), myName, cboTeacher.Properties.Items(0).ToString())
            teacherName = cboTeacher.EditValue.ToString()
        Else
            teacherName = ""
        End If

        ' --- (2) 좌상단 전담 명단 사이드바 ---
        lstTeachers.BeginUpdate()
        lstTeachers.Items.Clear()
        ' The side list mirrors the combo items one to one, so an empty roster leaves both
        ' controls empty.
        For Each item As Object In cboTeacher.Properties.Items
            lstTeachers.Items.Add(item.ToString())
        Next
        Dim idx = lstTeachers.Items.IndexOf(teacherName)
        ' Selecting here raises OnTeacherPicked, which returns at once because the picked name
        ' already equals teacherName.
        If idx >= 0 Then lstTeachers.SelectedIndex = idx
        lstTeachers.EndUpdate()
    End Sub

    ' 좌상단 목록에서 교사 선택 → 해당 교사 시간표 로드 (핵심)
    Private Sub OnTeacherPicked(sender As Object, e As EventArgs) Handles lstTeachers.SelectedIndexChanged
        ' Ignores programmatic selections and a cleared selection.
        If isLoading OrElse lstTeachers.SelectedItem Is Nothing Then Return
        Dim picked As String = lstTeachers.SelectedItem.ToString()
        ' Re-selecting the current teacher does nothing, which also stops the selection restore
        ' below from reloading.
        If picked = teacherName Then Return
        ' A save that fails, or is refused because the view is read-only, leaves isDirty set. That
        ' is treated like Cancel, and the previous teacher is selected again.
        If isDirty Then
            Dim res = EduMsg.Show("교사를 바꾸기 전에 저장하시겠습니까?", "확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If res = DialogResult.Yes Then OnSave(Nothing, Nothing)
            If res = DialogResult.Cancel OrElse (res = DialogResult.Yes AndAlso isDirty) Then
                ' The selection is put back under isLoading so this handler does not run again for
                ' the restore.
                isLoading = True
                Dim b = lstTeachers.Items.IndexOf(teacherName)
                If b >= 0 Then lstTeachers.SelectedIndex = b
                isLoading = False
                Return
            End If
        End If
        teacherName = picked
        ' Sets the combo too, under isLoading, so OnTeacherChanged does not load the same data a
        ' second time.
        isLoading = True
        cboTeacher.EditValue = picked
        LoadData()
        isLoading = False
        UpdateHeader()
        UpdateSummary()
        ' 교사 변경 시 수정 잠금 재적용
        ApplyEditLock()
    End Sub

    ' 포커스/수정 전환 + 잠금 버튼/안내문구 동기화
    ' 전담 보안: 본인 전담 시간표이면 즉시 편집 허용, 다른 교사는 보기 전용.
    ' 비밀번호 확인(Verify) 된 교사는 일시 해제(unlockedTeachers).
    Private Sub ApplyEditLock()
        ' A null teacher name is treated as empty before the ownership check.
        Dim t As String = If(teacherName, "").Trim()
        ' Editing is allowed for the logged-in teacher's own timetable or for a teacher unlocked
        ' by password in this window. Every other timetable is read-only.
        editAllowed = JeondamAuth.IsMine(myName, t) OrElse unlockedTeachers.Contains(t)
        Try
            ' ReadOnly operation mode blocks cell edits. EditModePermanent keeps a cell in edit
            ' mode only when editing is allowed.
            fpMain.ActiveSheet.OperationMode = If(editAllowed, OperationMode.Normal, OperationMode.ReadOnly)
            fpMain.EditModePermanent = editAllowed
        Catch
        End Try
        Try
            If editAllowed Then
                ' The green text tells the own-timetable case apart from a password unlock. The
                ' red text in the else branch explains how to unlock.
                footerLabel.Text = If(JeondamAuth.IsMine(myName, t),
                    "내 시간표 — 자유롭게 수정할 수 있습니다.",
                    t & " 시간표 — 비밀번호 확인됨, 수정할 수 있습니다.")
                footerLabel.ForeColor = Color.FromArgb(30, 110, 60)
            Else
                footerLabel.Text = t & " 시간표 — 보기 전용입니다. 수정하려면 [수정 잠금 해제]로 " & t & " 님의 로그인 비밀번호를 입력하세요."
                footerLabel.ForeColor = Color.FromArgb(190, 70, 40)
            End If
        Catch
        End Try
        ' 잠금 버튼 텍스트 갱신
        SyncLockButtons(t)
    End Sub

    ' 잠금 관련 버튼 텍스트 동기화
    Private Sub SyncLockButtons(ByVal t As String)
        Try
            ' btnRename is the single lock button. Its text is an info label for one's own
            ' timetable and otherwise shows whether an unlock is in effect.
            If JeondamAuth.IsMine(myName, t) Then
                btnRename.Text = "잠금 안내"
            Else
                btnRename.Text = If(editAllowed, "수정 중 (" & t & ")", "수정 잠금 해제")
            End If
        Catch
        End Try
    End Sub

    ' 통합 잠금 단추: 자신의 시간표는 비번 없이 수정.
    ' 남의 전담 시간표를 보고 있을 때 수정하려면 해당 교사의 비밀번호 확인
    ' → 이 창 안에서 수정 풀림.
    Private Sub OnLockOrSetPass()
        ' With no teacher selected there is nothing to unlock.
        Dim t As String = If(teacherName, "").Trim()
        If t = "" Then Return
        ' 자신: 비번 없이 편집 가능이므로 확인창 자체가 생기지 않음 — 안내만
        If JeondamAuth.IsMine(myName, t) Then
            EduMsg.Show("내 시간표는 로그인 비밀번호로 보호됩니다.", "전담 시간표 잠금", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Asks for a password only when viewing someone else's timetable that is still locked.
        If editAllowed Then Return ' 이미 수정 중이면 무시
        Dim pw As String = InputPass(t & " 님의 로그인 비밀번호를 입력하세요.")
        ' Nothing means the dialog was cancelled. An empty string means OK was pressed with a
        ' blank field, and it is still passed to Verify.
        If pw Is Nothing Then Return
        ' A successful check adds the teacher to the unlocked set and reapplies the lock. A failed
        ' check shows either the lockout message or the wrong-password message, depending on
        ' EzAccountClient.LastWasLocked.
        If JeondamAuth.Verify(t, pw) Then
            unlockedTeachers.Add(t)
            ApplyEditLock()
            EduMsg.Show("확인되었습니다. 이 창을 닫을 때까지 " & t & " 시간표를 수정할 수 있습니다.", "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            EduMsg.Show(If(EzAccountClient.LastWasLocked(), "비밀번호를 여러 번 틀려 10분 동안 잠겼습니다. 조금 뒤에 다시 해 주세요.", "비밀번호가 맞지 않습니다."), "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ' 입력 다이로그(비밀번호 마스킹)
    Private Function InputPass(ByVal prompt As String) As String
        ' Builds a modal password dialog at run time. The Using block disposes the dialog and its
        ' child controls once a result is read.
        Using dlg As New DevExpress.XtraEditors.XtraForm()
            dlg.Text = "비밀번호"
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.Size = New Size(420, 190)
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.ShowIcon = False
            dlg.ShowInTaskbar = False
            dlg.MinimizeBox = False
            dlg.MaximizeBox = False
            dlg.Font = New Font("맑은 고딕", 10)
            Dim lbl As New Label() With {.Text = prompt, .Location = New Point(20, 18), .AutoSize = False, .Size = New Size(370, 40)}
            Dim txt As New DevExpress.XtraEditors.TextEdit() With {.Location = New Point(20, 62), .Width = 370}
            ' Masks the input so the typed password is not shown.
            txt.Properties.PasswordChar = "●"c
            Dim btnOk = New DevExpress.XtraEditors.SimpleButton() With {.Text = "확인", .Location = New Point(212, 108), .Size = New Size(80, 30), .DialogResult = DialogResult.OK}
            Dim btnCn = New DevExpress.XtraEditors.SimpleButton() With {.Text = "취소", .Location = New Point(300, 108), .Size = New Size(80, 30), .DialogResult = DialogResult.Cancel}
            ' The OK and Cancel buttons are bound to the Enter and Esc keys.
            dlg.AcceptButton = btnOk : dlg.CancelButton = btnCn
            dlg.Controls.AddRange(New Control() {lbl, txt, btnOk, btnCn})
            ' Focuses the text box only after the dialog is visible, because focus cannot be set
            ' before it is shown.
            AddHandler dlg.Shown, Sub() txt.Focus()
            ' Returns the text only for OK. Closing or cancelling returns Nothing.
            If dlg.ShowDialog(Me) = DialogResult.OK Then Return txt.Text
            Return Nothing
        End Using
    End Function

    '======================================================================
    ' 메인 그리드 구성
    '======================================================================
    Private Sub BuildMainGrid()
        ' Builds the fixed layout. Rows 0 and 1 are headers and rows 2 to 9 hold periods 1 to 8,
        ' so period p is row 1 + p. Column 0 holds the period labels.
        Dim sheet = fpMain.ActiveSheet
        sheet.RowCount = PERIOD_COUNT + 2          ' 0:요일헤더, 1:슬롯소제목, 2..9:교시
        ' 1 + 5*4 = 21 columns.
        sheet.ColumnCount = 1 + DAY_COUNT * SLOT_WIDTH  ' 0:교시열, 이후 20열

        ' --- 요일 헤더 (Row 0): 슬롯 4칸 스팬 ---
        sheet.Cells(0, 0).Text = ""
        For d As Integer = 0 To DAY_COUNT - 1
            ' The first cell of each day's block. Its text and style cover the whole block through
            ' the span.
            Dim topCol As Integer = 1 + d * SLOT_WIDTH
            sheet.Cells(0, topCol).Text = dayNames(d)
            ' Merges row 0 across the four slot columns, so each day name sits centred over its
            ' four cells.
            sheet.AddSpanCell(0, topCol, 1, SLOT_WIDTH)

            Dim hc = sheet.Cells(0, topCol)
            hc.BackColor = Color.FromArgb(47, 111, 180)
            hc.ForeColor = Color.White
            hc.Font = New Font("맑은 고딕", 11, FontStyle.Regular)
            hc.HorizontalAlignment = CellHorizontalAlignment.Center
            hc.VerticalAlignment = CellVerticalAlignment.Center
        Next

        ' Blank corner cell above the period labels.
        sheet.Cells(0, 0).BackColor = Color.FromArgb(230, 238, 248)

        ' --- 슬롯 소제목 (Row 1): 과목/학년/반/특별실 ---
        sheet.Cells(1, 0).Text = "교시"
        With sheet.Cells(1, 0)
            .BackColor = Color.FromArgb(230, 238, 248)
            .Font = New Font("맑은 고딕", 8.5F, FontStyle.Regular)
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = CellVerticalAlignment.Center
        End With

        Dim slotLabels() As String = {"과목", "학년", "반", "특별실"}
        For d As Integer = 0 To DAY_COUNT - 1
            For s As Integer = 0 To SLOT_WIDTH - 1
                Dim c As Integer = 1 + d * SLOT_WIDTH + s
                sheet.Cells(1, c).Text = slotLabels(s)
                With sheet.Cells(1, c)
                    .BackColor = Color.FromArgb(230, 238, 248)
                    .Font = New Font("맑은 고딕", 8, FontStyle.Regular)
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .VerticalAlignment = CellVerticalAlignment.Center
                End With
            Next
        Next

        ' --- 교시 헤더 (Col 0, Row 2..9) ---
        For p As Integer = 1 To PERIOD_COUNT
            ' Period p goes to row 1 + p. For example, period 1 is row 2 and period 8 is row 9.
            Dim r As Integer = 1 + p
            sheet.Cells(r, 0).Text = p & "교시"
            With sheet.Cells(r, 0)
                .BackColor = Color.FromArgb(235, 240, 250)
                .Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
            End With
        Next

        ' --- 열 너비 ---
        sheet.Columns(0).Width = 70
        ' Column widths repeat per day: subject 96, grade 76, class 60 and room 84.
        For d As Integer = 0 To DAY_COUNT - 1
            Dim c0 As Integer = 1 + d * SLOT_WIDTH
            sheet.Columns(c0 + OFF_SUBJECT).Width = 96
            sheet.Columns(c0 + OFF_GRADE).Width = 76
            sheet.Columns(c0 + OFF_BAN).Width = 60
            sheet.Columns(c0 + OFF_ROOM).Width = 84
        Next

        ' --- 행 높이 ---
        sheet.Rows(0).Height = 42
        sheet.Rows(1).Height = 36
        For r = 2 To sheet.RowCount - 1
            sheet.Rows(r).Height = 55
        Next

        ' --- 콤보박스 ---
        ApplyCellComboBoxes()

        ' --- 데이터 행 공통 정렬/폰트 ---
        For r As Integer = 2 To sheet.RowCount - 1
            For c As Integer = 1 To sheet.ColumnCount - 1
                sheet.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                sheet.Cells(r, c).Font = New Font("맑은 고딕", 10)
            Next
        Next

        ' --- 요일별 교대색 ---
        For r As Integer = 2 To sheet.RowCount - 1
            For d As Integer = 0 To DAY_COUNT - 1
                Dim rowBase As Integer = 1 + d * SLOT_WIDTH
                ' Days with odd index (Tuesday and Thursday) get a light tint, so neighbouring day
                ' blocks stand apart.
                Dim rowBg As Color = If(d Mod 2 = 1, Color.FromArgb(245, 248, 252), Color.White)
                For s As Integer = 0 To SLOT_WIDTH - 1
                    sheet.Cells(r, rowBase + s).BackColor = rowBg
                Next
            Next
        Next

        sheet.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(210, 218, 228))
        sheet.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(225, 230, 238))

        ' --- 요일간 굵은 테두리 ---
        Dim boldBorder As New FarPoint.Win.ComplexBorderSide(Color.Black, 2)
        Dim thinBorder As New FarPoint.Win.ComplexBorderSide(Color.Transparent, 0)
        ' Starts at d = 1, so the first column of Tuesday through Friday (columns 5, 9, 13 and 17)
        ' gets the divider and Monday does not.
        For d As Integer = 1 To DAY_COUNT - 1
            Dim c As Integer = 1 + d * SLOT_WIDTH
            For r As Integer = 0 To sheet.RowCount - 1
                sheet.Cells(r, c).Border = New FarPoint.Win.ComplexBorder(boldBorder, thinBorder, thinBorder, thinBorder)
            Next
        Next

        sheet.RowHeader.Visible = False
        sheet.ColumnHeader.Visible = False
        ' Freezing keeps the period labels and both header rows in view while scrolling.
        sheet.FrozenColumnCount = 1
        sheet.FrozenRowCount = 2
        sheet.OperationMode = OperationMode.Normal
    End Sub

    '======================================================================
    ' 콤보박스 등록
    '======================================================================
    Private Sub ApplyCellComboBoxes()
        ' Puts a dropdown on every data cell. Each kind of cell shares one cell-type instance.
        Dim sheet = fpMain.ActiveSheet

        ' Subject, grade and class allow only list items. The room cell type allows free text for
        ' rooms not in the list.
        Dim ctSubject As New ComboBoxCellType()
        ctSubject.Items = subjectList
        ctSubject.Editable = False

        Dim ctGrade As New ComboBoxCellType()
        ctGrade.Items = gradeList
        ctGrade.Editable = False

        Dim ctBan As New ComboBoxCellType()
        ctBan.Items = banList
        ctBan.Editable = False

        Dim ctRoom As New ComboBoxCellType()
        ' A copy of the list at build time. Later changes to specialRoomList do not reach this
        ' dropdown.
        ctRoom.Items = specialRoomList.ToArray()
        ctRoom.Editable = True

        For p As Integer = 1 To PERIOD_COUNT
            Dim r As Integer = 1 + p
            For d As Integer = 0 To DAY_COUNT - 1
                Dim base As Integer = 1 + d * SLOT_WIDTH
                sheet.Cells(r, base + OFF_SUBJECT).CellType = ctSubject
                sheet.Cells(r, base + OFF_GRADE).CellType = ctGrade
                sheet.Cells(r, base + OFF_BAN).CellType = ctBan
                sheet.Cells(r, base + OFF_ROOM).CellType = ctRoom
            Next
        Next
    End Sub

    '======================================================================
    ' 하단 요약 매트릭스
    '======================================================================
    Private Sub UpdateSummary()
        ' Recounts every filled slot into the two-row summary grid. Each key is a code plus grade
        ' plus "-" plus class, and the columns appear in the order keys are first met: Monday
        ' periods 1 to 8, then Tuesday, and so on.
        Try
            Dim mainSheet = fpMain.ActiveSheet
            Dim countMap As New Dictionary(Of String, Integer)
            Dim colOrder As New List(Of String)
            Dim totalCount As Integer = 0

            For d As Integer = 0 To DAY_COUNT - 1
                Dim baseCol As Integer = 1 + d * SLOT_WIDTH
                For p As Integer = 1 To PERIOD_COUNT
                    Dim r As Integer = 1 + p
                    ' Slots with a blank subject or "삭제" are not counted.
                    Dim subj = If(mainSheet.Cells(r, baseCol + OFF_SUBJECT).Text, "").Trim()
                    If String.IsNullOrWhiteSpace(subj) OrElse subj = "삭제" Then Continue For

                    Dim grade = If(mainSheet.Cells(r, baseCol + OFF_GRADE).Text, "").Trim()
                    Dim ban = If(mainSheet.Cells(r, baseCol + OFF_BAN).Text, "").Trim()

                    ' 주당시간 매핑 EDU2024 원본
                    Dim code As String
                    ' Subjects starting with "창(" keep their full name. Every other subject is cut
                    ' to its first character. For example, "수학" in "5학년" "3반" gives key "수5-3",
                    ' and "창(자)" in "4학년" "1반" gives "창(자)4-1".
                    If subj.StartsWith("창(") Then
                        code = subj
                    Else
                        code = If(subj.Length >= 1, subj.Substring(0, 1), subj)
                    End If

                    ' Strips the suffixes to get bare numbers. A blank grade or class leaves an
                    ' empty part, so "수" with neither gives "수-".
                    Dim gNo = grade.Replace("학년", "").Trim()
                    Dim bNo = ban.Replace("반", "").Trim()
                    Dim colKey = code & gNo & "-" & bNo

                    ' New keys are recorded in colOrder so the columns keep first-seen order,
                    ' which a Dictionary does not promise.
                    If Not countMap.ContainsKey(colKey) Then
                        countMap(colKey) = 0
                        colOrder.Add(colKey)
                    End If
                    countMap(colKey) += 1
                    totalCount += 1
                Next
            Next

            Dim sumSheet = fpSummary.ActiveSheet
            ' One label column, one column per key and a total column. The minimum of 3 keeps one
            ' empty data column when nothing is counted.
            Dim summaryColCount = colOrder.Count + 2
            If summaryColCount < 3 Then summaryColCount = 3
            sumSheet.RowCount = 2
            sumSheet.ColumnCount = summaryColCount

            sumSheet.Cells(0, 0).Text = ""
            For i = 0 To colOrder.Count - 1
                sumSheet.Cells(0, i + 1).Text = colOrder(i)
            Next
            sumSheet.Cells(0, summaryColCount - 1).Text = "계"
            sumSheet.Cells(1, 0).Text = "주당시간"
            For i = 0 To colOrder.Count - 1
                sumSheet.Cells(1, i + 1).Text = countMap(colOrder(i)).ToString()
            Next
            sumSheet.Cells(1, summaryColCount - 1).Text = totalCount.ToString()

            Dim gridAvailW As Integer = fpSummary.Width - 4
            Dim labelColW As Integer = 100
            Dim totalColW As Integer = 90
            ' Shares the width left after the label and total columns among the data columns, with
            ' at least 65 each. A 800-pixel grid with 4 keys gives (796 - 190) \ 4 = 151.
            Dim dataColW As Integer = Math.Max(65, (gridAvailW - labelColW - totalColW) \ Math.Max(colOrder.Count, 1))
            sumSheet.Columns(0).Width = labelColW
            For i = 1 To summaryColCount - 2
                sumSheet.Columns(i).Width = dataColW
            Next
            sumSheet.Columns(summaryColCount - 1).Width = totalColW
            sumSheet.Rows(0).Height = 40
            sumSheet.Rows(1).Height = 45

            For r As Integer = 0 To 1
                For c As Integer = 0 To summaryColCount - 1
                    With sumSheet.Cells(r, c)
                        .HorizontalAlignment = CellHorizontalAlignment.Center
                        .VerticalAlignment = CellVerticalAlignment.Center

                        If r = 0 Then
                            .Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                            .BackColor = Color.FromArgb(47, 111, 180)
                            .ForeColor = Color.White
                        ElseIf c = 0 Then
                            .Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                            .BackColor = Color.FromArgb(230, 238, 248)
                            .ForeColor = Color.FromArgb(60, 80, 110)
                        ElseIf c = summaryColCount - 1 Then
                            .Font = New Font("맑은 고딕", 12, FontStyle.Regular)
                            .BackColor = Color.FromArgb(230, 238, 248)
                            .ForeColor = Color.FromArgb(47, 111, 180)
                        Else
                            .Font = New Font("맑은 고딕", 11, FontStyle.Regular)
                            .BackColor = Color.White
                            .ForeColor = Color.FromArgb(45, 55, 72)
                        End If
                    End With
                Next
            Next

            sumSheet.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(190, 205, 220))
            sumSheet.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(210, 218, 228))
            sumSheet.RowHeader.Visible = False
            sumSheet.ColumnHeader.Visible = False
            sumSheet.GrayAreaBackColor = Color.White

            ' Any exception in this method is swallowed, so the summary may go stale instead of
            ' raising an error.
            lblSummaryTitle.Text = $"주당시간  |  총 {totalCount}시간"

        Catch ex As Exception
        End Try
    End Sub

    '======================================================================
    ' 데이터 조회 / 저장
    '======================================================================
    Private Sub LoadData()
        ' The grid is cleared first, so a missing teacher or a failed query leaves it empty
        ' instead of showing the previous teacher's data.
        ClearMainGrid()
        ' With no teacher selected, only the clear happens.
        If String.IsNullOrEmpty(teacherName) Then Return
        Try
            Dim table = EasyEduDb.Get전담교사기본시간표(teacherName, hakki, tyear)
            Dim sheet = fpMain.ActiveSheet

            For Each row As DataRow In table.Rows
                Dim dayName = row("요일").ToString()
                Dim period As Integer = Convert.ToInt32(row("교시"))
                Dim subject = row("과목").ToString()
                ' The grade, class and room columns are optional in the result and default to 0 or
                ' empty. A DBNull value in a numeric column makes Convert throw, which stops the
                ' loop and keeps only the rows placed so far.
                Dim grade As Integer = If(table.Columns.Contains("대상학년"), Convert.ToInt32(row("대상학년")), 0)
                Dim ban As Integer = If(table.Columns.Contains("대상반"), Convert.ToInt32(row("대상반")), 0)
                Dim room As String = If(table.Columns.Contains("특별실"), row("특별실").ToString(), "")

                ' Rows whose day is not in dayNames or whose period is outside 1 to 8 are skipped.
                Dim dayIdx As Integer = Array.IndexOf(dayNames, dayName)
                If dayIdx < 0 OrElse period < 1 OrElse period > PERIOD_COUNT Then Continue For
                ' For example, Tuesday period 3 lands at row 4, with base column 5.
                Dim r As Integer = 1 + period
                Dim baseCol As Integer = 1 + dayIdx * SLOT_WIDTH

                sheet.Cells(r, baseCol + OFF_SUBJECT).Text = subject
                ' A value of 0 means no grade or class and leaves the cell blank. This matches
                ' OnSave, which stores 0 for blank or unparsable text.
                If grade > 0 Then sheet.Cells(r, baseCol + OFF_GRADE).Text = grade & "학년"
                If ban > 0 Then sheet.Cells(r, baseCol + OFF_BAN).Text = ban & "반"
                If Not String.IsNullOrEmpty(room) Then sheet.Cells(r, baseCol + OFF_ROOM).Text = room
            Next

        Catch ex As Exception
            Debug.WriteLine("LoadData 오류: " & ex.Message)
        End Try
        ' Runs after the Try block, so even a failed load counts as clean.
        isDirty = False
    End Sub

    Private Sub ClearMainGrid()
        Dim sheet = fpMain.ActiveSheet
        ' Clears only the data area, rows 2 and up and columns 1 and up, so the headers stay.
        For r As Integer = 2 To sheet.RowCount - 1
            For c As Integer = 1 To sheet.ColumnCount - 1
                sheet.Cells(r, c).Text = ""
            Next
        Next
    End Sub

    Private Sub OnMainCellChanged(sender As Object, e As ChangeEventArgs) Handles fpMain.Change
        ' Edits made by LoadData and the auto-fill code are ignored.
        If isLoading Then Return
        Try
            Dim sheet = fpMain.ActiveSheet
            Dim row As Integer = e.Row
            Dim col As Integer = e.Column
            ' Header rows and the period column are not data.
            If row < 2 OrElse col < 1 Then Return

            ' EDU2024 CellChanged 로직
            Dim ck = col - 1
            ' For example, column 10 gives ck 9, day 2, offset 1 (grade) and slot base column 9.
            Dim day = ck \ SLOT_WIDTH
            ' The slot offset picks the rule: subject and grade edits auto-fill, while class and
            ' room edits only mark the form dirty.
            Dim off = ck Mod SLOT_WIDTH
            Dim baseCol = 1 + day * SLOT_WIDTH

            ' Each rule below only fills cells that are blank, so values already entered are never
            ' overwritten.
            If off = OFF_SUBJECT Then
                Dim s = sheet.Cells(row, col).Text
                If s Is Nothing Then s = ""
                ' Picking "삭제" empties all four cells of the slot, so OnSave and UpdateSummary
                ' skip it.
                If s = "삭제" Then
                    ' 원본: 삭제 선택 시 슬롯 4칸 모두 빈칸
                    For d As Integer = 0 To 3
                        sheet.Cells(row, baseCol + d).Text = ""
                    Next
                ElseIf Not String.IsNullOrWhiteSpace(s) Then
                    ' 원본: 빈칸이면 현재 학년/반 자동 입력
                    With sheet.Cells(row, baseCol + OFF_GRADE)   ' 학년
                        If String.IsNullOrWhiteSpace(.Text) Then
                            .Text = currentGrade & "학년"
                        End If
                    End With
                    With sheet.Cells(row, baseCol + OFF_BAN)   ' 반
                        If String.IsNullOrWhiteSpace(.Text) Then
                            ' Uses the session class if it is 1 to 10, otherwise 1. This is the
                            ' same range as banList.
                            Dim ban As Integer = If(AppSettings.gBan >= 1 AndAlso AppSettings.gBan <= 10, AppSettings.gBan, 1)
                            .Text = ban & "반"
                        End If
                    End With
                End If
            ElseIf off = OFF_GRADE Then
                ' 원본: 학년 선택 시 빈 반이면 현재 반 자동 입력
                Dim gv = sheet.Cells(row, col).Text
                If Not String.IsNullOrWhiteSpace(gv) Then
                    With sheet.Cells(row, baseCol + OFF_BAN)   ' 반
                        If String.IsNullOrWhiteSpace(.Text) Then
                            Dim ban As Integer = If(AppSettings.gBan >= 1 AndAlso AppSettings.gBan <= 10, AppSettings.gBan, 1)
                            .Text = ban & "반"
                        End If
                    End With
                End If
            End If

            ' Every data-cell edit marks the form dirty, even one that leaves the value unchanged.
            isDirty = True
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Fills the grade cell of each slot that has a subject but no grade, using currentGrade. Class
    ''' cells are left as they are.
    ''' </summary>
    Private Sub FillEmptyGrades()
        ' 원본 lblGrade.Click: 빈 셀('')은 건드리지 않음
        ' 과목이 있는 칸의 인접 빈 학년칸만 현재 학년으로 채움
        Try
            Dim sheet = fpMain.ActiveSheet
            ' Keeps these writes from running OnMainCellChanged, which would auto-fill class cells
            ' as well.
            isLoading = True
            ' r runs over periods 1 to 8, so the grid row is 1 + r.
            For r As Integer = 1 To PERIOD_COUNT
                For d As Integer = 0 To DAY_COUNT - 1
                    Dim base As Integer = 1 + d * SLOT_WIDTH
                    ' 과목 칸이 비어있으면 건너뜀
                    Dim subj = If(sheet.Cells(1 + r, base + OFF_SUBJECT).Text, "")
                    If String.IsNullOrWhiteSpace(subj) Then Continue For
                    ' 학년 칸이 비어있을 때만 현재 학년 입력
                    Dim gCell = sheet.Cells(1 + r, base + OFF_GRADE)
                    If String.IsNullOrWhiteSpace(gCell.Text) Then
                        gCell.Text = currentGrade & "학년"
                        isDirty = True
                    End If
                Next
            Next
            ' The flag is lowered on both the normal and the exception path so that later edits
            ' are still tracked.
            isLoading = False
        Catch
            isLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' A read-only view never reports unsaved changes, even if isDirty is set.
    ''' </summary>
    Public Overrides Function 미저장있음() As Boolean
        Return isDirty AndAlso editAllowed
    End Function

    ''' <summary>
    ''' Saves without a confirmation box, because sender is Nothing. Success is judged by isDirty
    ''' afterwards: OnSave handles its own errors, and a failed save leaves the flag set, which
    ''' returns False.
    ''' </summary>
    Public Overrides Function 지금저장() As Boolean
        If Not editAllowed Then Return True
        Try
            OnSave(Nothing, EventArgs.Empty)
        Catch
            Return False
        End Try
        ' A read-only view returns True above, since there is nothing it may save.
        Return Not isDirty
    End Function

    Public Overrides Function 저장이름() As String
        Return "전담 기본시간표"
    End Function

    Private Sub OnSave(sender As Object, e As EventArgs) Handles btnSave.Click

        ' 전담 보안: 읽기 전용 시간표에서 저장 시도 시 안내
        If Not editAllowed Then
            EduMsg.Show(teacherName & " 시간표는 보기 전용입니다. [수정 잠금 해제]로 " & teacherName & " 님의 비밀번호를 먼저 입력하세요.", "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' Builds a table with the same column names and types that LoadData reads, so a saved
        ' timetable loads back into the same cells.
        Try
            ' One row is written per filled slot, in day order and then period order.
            Dim dt As New DataTable()
            dt.Columns.Add("요일", GetType(String))
            dt.Columns.Add("교시", GetType(Integer))
            dt.Columns.Add("과목", GetType(String))
            dt.Columns.Add("대상학년", GetType(Integer))
            dt.Columns.Add("대상반", GetType(Integer))
            dt.Columns.Add("특별실", GetType(String))

            Dim sheet = fpMain.ActiveSheet
            For d As Integer = 0 To DAY_COUNT - 1
                Dim baseCol As Integer = 1 + d * SLOT_WIDTH
                For p As Integer = 1 To PERIOD_COUNT
                    Dim r As Integer = 1 + p
                    Dim subject = If(sheet.Cells(r, baseCol + OFF_SUBJECT).Text, "").Trim()
                    ' Slots without a subject are not stored, even if grade, class or room were
                    ' filled in.
                    If String.IsNullOrEmpty(subject) Then Continue For

                    Dim gText = If(sheet.Cells(r, baseCol + OFF_GRADE).Text, "")
                    Dim bText = If(sheet.Cells(r, baseCol + OFF_BAN).Text, "")
                    Dim rText = If(sheet.Cells(r, baseCol + OFF_ROOM).Text, "")

                    Dim g As Integer = 0, b As Integer = 0
                    ' Strips the suffix and parses the number. Blank or non-numeric text leaves 0.
                    ' For example, "5학년" gives 5 and "" gives 0.
                    Integer.TryParse(gText.Replace("학년", "").Trim(), g)
                    Integer.TryParse(bText.Replace("반", "").Trim(), b)

                    dt.Rows.Add(dayNames(d), p, subject, g, b, rText)
                Next
            Next

            ' If this call throws, the Catch below shows the error and isDirty stays set, so the
            ' save prompts treat the save as failed.
            EasyEduDb.Save전담교사기본시간표(teacherName, hakki, tyear, dt)

            ' 다른 학기가 비어 있으면 같은 내용으로 함께 저장
            Dim otherHakki = If(hakki = "1학기", "2학기", "1학기")
            ' Tracks whether the copy to the other semester happened, so the footer can say both
            ' semesters were saved.
            Dim bothSaved As Boolean = False
            Try
                Dim otherCheck = EasyEduDb.Get전담교사기본시간표(teacherName, otherHakki, tyear)
                ' Copies to the other semester only if it has no rows there and this timetable is
                ' not empty, so an existing other-semester timetable is never overwritten. Errors
                ' in this step are ignored.
                If otherCheck.Rows.Count = 0 AndAlso dt.Rows.Count > 0 Then
                    EasyEduDb.Save전담교사기본시간표(teacherName, otherHakki, tyear, dt)
                    footerLabel.Text = $"  1,2학기 모두 저장됨  |  {teacherName}  |  {Date.Now:HH:mm:ss}"
                    bothSaved = True
                End If
            Catch
            End Try
            ' Reached only after the main save succeeded.
            isDirty = False

            ' 사용자 저장버튼(수동)으로 호출된 경우만 알림, 교사전환 자동저장은 조용히
            If sender IsNot Nothing Then
                EduMsg.Show("전담기본시간표가 저장되었습니다.", "저장 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            ' Shows the single-semester footer unless the footer already announced that both
            ' semesters were saved.
            If Not bothSaved Then footerLabel.Text = $"  저장 완료  |  {hakki}  |  {teacherName}  |  {Date.Now:HH:mm:ss}"
            UpdateSummary()

        Catch ex As Exception
            EduMsg.Show("저장 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same save, revert and reload steps as a teacher switch, but keyed on the
    ''' semester.
    ''' </summary>
    Private Sub OnHakkiChanged(sender As Object, e As EventArgs) Handles cboHakki.SelectedIndexChanged
        If isLoading Then Return
        If isDirty Then
            Dim res = EduMsg.Show("학기를 바꾸기 전에 저장하시겠습니까?",
                                          "확인",
                                          MessageBoxButtons.YesNoCancel,
                                          MessageBoxIcon.Question)
            ' Yes saves first, then continues with the switch unless the save failed.
            If res = DialogResult.Yes Then OnSave(Nothing, Nothing)
            If res = DialogResult.Cancel OrElse (res = DialogResult.Yes AndAlso isDirty) Then
                ' The combo is put back under isLoading so this handler does not react to its own
                ' revert.
                isLoading = True
                cboHakki.EditValue = hakki
                isLoading = False
                Return
            End If
        End If

        ' The new semester is applied only after any pending save has finished.
        hakki = cboHakki.EditValue.ToString()

        isLoading = True
        LoadData()
        isLoading = False
        UpdateHeader()
        UpdateSummary()
    End Sub

    ''' <summary>
    ''' The combo version of OnTeacherPicked. It also ignores an empty combo value.
    ''' </summary>
    Private Sub OnTeacherChanged(sender As Object, e As EventArgs) Handles cboTeacher.SelectedIndexChanged
        If isLoading OrElse cboTeacher.EditValue Is Nothing Then Return
        If isDirty Then
            Dim res = EduMsg.Show("교사를 바꾸기 전에 저장하시겠습니까?",
                                          "확인",
                                          MessageBoxButtons.YesNoCancel,
                                          MessageBoxIcon.Question)
            If res = DialogResult.Yes Then OnSave(Nothing, Nothing)
            If res = DialogResult.Cancel OrElse (res = DialogResult.Yes AndAlso isDirty) Then
                isLoading = True
                cboTeacher.EditValue = teacherName
                isLoading = False
                Return
            End If
        End If

        ' After the switch, the lock is reapplied because edit rights depend on the teacher.
        teacherName = cboTeacher.EditValue.ToString()

        isLoading = True
        LoadData()
        isLoading = False
        UpdateHeader()
        UpdateSummary()
        ApplyEditLock()
    End Sub

    ''' <summary>
    ''' Grade changes do not reload data. They only fill blank grade cells of filled slots and
    ''' refresh the header.
    ''' </summary>
    Private Sub OnGradeChanged(sender As Object, e As EventArgs) Handles spinGrade.EditValueChanged
        If isLoading Then Return
        ' currentGrade comes straight from the spin editor, without the 1 to 6 check the
        ' constructor applies.
        currentGrade = CInt(spinGrade.EditValue)
        ' 과목이 있는 빈 학년칸만 채움 (이미 입력된 학년은 덮어쓰지 않음)
        FillEmptyGrades()
        UpdateHeader()
    End Sub

    ''' <summary>
    ''' Writes no data apart from the save it may trigger. It then shows a notice.
    ''' </summary>
    Private Sub OnApplyToYear(sender As Object, e As EventArgs) Handles btnApplyToYear.Click
        ' 원본 방식: 전담기본시간표 저장 → 연간시간표에서 자동 반영
        If isDirty Then
            Dim res = EduMsg.Show("먼저 저장한 후 적용합니다. 계속하시겠습니까?",
                                  "확인", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If res = DialogResult.No Then Return
            OnSave(Nothing, Nothing)
            ' Stops if the save was refused or failed, so the notice never shows while changes are
            ' still pending.
            If isDirty Then Return
        End If
        EduMsg.Show("전담 기본시간표가 저장되어 있어, 연간시간표가 자동으로 반영합니다." & vbCrLf &
                    "각 학반의 연간시간표를 열면 해당 셀이 전담 과목으로 표시됩니다.",
                    "적용 안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub OnSpecialRoomManager(sender As Object, e As EventArgs) Handles btnSpecialRoom.Click
        EduMsg.Show("특별실 / 전담시간표 관리 폼은 추후 구현됩니다." & vbCrLf &
                    "현재는 셀 콤보에서 직접 선택하세요.",
                    "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Private Sub OnHwpExport(sender As Object, e As EventArgs) Handles btnHwpExport.Click, btnHwp.Click
        EduMsg.Show("HWP 출력은 추후 Modules\Sisupyo\HwpExporter 와 연동 예정입니다.",
                    "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' The rename button serves as the lock button. Its text is set by SyncLockButtons.
    ''' </summary>
    Private Sub OnRenameToOtherClass(sender As Object, e As EventArgs) Handles btnRename.Click
        ' (수정 중 / 수정 잠금 해제) 단추 — 통합 핸들러로 위임
        OnLockOrSetPass()
    End Sub

    ''' <summary>
    ''' Prints only the main grid, not the summary. Errors are shown in a message box.
    ''' </summary>
    Private Sub OnPrint(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            fpMain.PrintSheet(fpMain.ActiveSheet)
        Catch ex As Exception
            EduMsg.Show("인쇄 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub OnTogetherDownload(sender As Object, e As EventArgs) Handles btnDownload.Click
        EduMsg.Show("준비 중입니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>
    ''' Reloads without asking, so unsaved edits are discarded and isDirty is cleared by LoadData.
    ''' </summary>
    Private Sub OnReloadClick(sender As Object, e As EventArgs) Handles btnReload.Click
        ' 원본 btnReload_Click: 전담시간표 불러온 뒤 요약도 갱신
        isLoading = True
        ' The flag stops the reload's writes from counting as edits.
        LoadData()
        isLoading = False
        UpdateSummary()
    End Sub

    Private Sub OnCloseClick(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The summary is rebuilt each time the user leaves a cell, so hour counts follow edits once
    ''' the cell is left.
    ''' </summary>
    Private Sub OnMainLeaveCell(sender As Object, e As LeaveCellEventArgs) Handles fpMain.LeaveCell
        UpdateSummary()
    End Sub

    ''' <summary>
    ''' Refreshes the grid info line and the footer. The footer text is replaced again by
    ''' ApplyEditLock and OnSave where they run afterwards.
    ''' </summary>
    Private Sub UpdateHeader()
        headerLabel.Text = "전담기본시간표 작성"
        lblGridInfo.Text = $"  {tyear}학년도 {hakki}                                전담 학년                                전담교사:  {If(teacherName, "")}"
        footerLabel.Text = $"  전담기본시간표  |  {hakki}  |  {teacherName}"
    End Sub

    ' 창 위치 저장/복원 - 마지막 창 위치로 다음 열 때 자동 배치
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"

    ''' <summary>
    ''' Asks whether to save pending changes. Cancel stops the close, otherwise the window position
    ''' is saved before the base handler runs.
    ''' </summary>
    Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
        If isDirty Then
            Dim res = EduMsg.Show("변경사항을 저장하시겠습니까?", "확인",
                                  MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            ' A failed save keeps the form open like Cancel, which also skips saving the position.
            If res = DialogResult.Yes Then OnSave(Nothing, Nothing)
            If res = DialogResult.Cancel OrElse (res = DialogResult.Yes AndAlso isDirty) Then
                e.Cancel = True
                Return
            End If
        End If

        ' 창 위치 보존
        SaveFormBounds()

        ' The base handler runs only when the close goes ahead.
        MyBase.OnFormClosing(e)
    End Sub

    ' 윈도우 레지스트리에 창 위치 저장
    Private Sub SaveFormBounds()
        Try
            ' Registry.SetValue with a full key path creates the key if it is missing. Only the
            ' position is stored, not the size.
            Microsoft.Win32.Registry.SetValue(REG_KEY, "JeondamBasic_X", Me.Left)
            Microsoft.Win32.Registry.SetValue(REG_KEY, "JeondamBasic_Y", Me.Top)
        Catch
        End Try
    End Sub

    ' 윈도우 레지스트리에서 창 위치 복원 적용
    Private Sub RestoreFormBounds()
        Try
            ' A missing key or value yields Nothing, and the form then keeps its designer start
            ' position.
            Dim x As Object = Microsoft.Win32.Registry.GetValue(REG_KEY, "JeondamBasic_X", Nothing)
            Dim y As Object = Microsoft.Win32.Registry.GetValue(REG_KEY, "JeondamBasic_Y", Nothing)
            ' Both coordinates are needed before the saved position is used. A value that CInt
            ' cannot convert throws, and the Catch keeps the default position.
            If x IsNot Nothing AndAlso y IsNot Nothing Then
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New Point(CInt(x), CInt(y))
                ' Screen.FromPoint returns the screen that holds the point, or the nearest one. If
                ' the saved window rectangle lies entirely outside that screen's working area, for
                ' example after a monitor was removed, the form is centred instead.
                Dim scr = Screen.FromPoint(Me.Location)
                If Not scr.WorkingArea.IntersectsWith(New Rectangle(Me.Location, Me.Size)) Then
                    Me.StartPosition = FormStartPosition.CenterScreen
                End If
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
