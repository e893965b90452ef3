' Keeps a numbered series of snapshot files of the curriculum sheet so the user can step back and
' forward through earlier states, and holds helpers that renumber lesson marks and open a subject
' sharing dialog. A timer tick writes the next snapshot only when _cellChangedSinceSnap is set and
' isLoading is false. InitUndoSystem picks the folder and the starting slot. If it fails, it
' leaves undoIndex at -1, and then TakeSnapshot and both arrow handlers do nothing. The lesson
' helpers rewrite "n/N" marks in column 27 and "(k/N)" suffixes in column 31. The sharing dialog
' is built entirely in code and handed to a CurriculumShareActions instance that owns its event
' handlers.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.Text.Json

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

#Region " 변수 및 구조 "
        ' 보기 전용 모드 — True면 스냅샷을 찍지 않음

#End Region

#Region " ▼▼▼ [추가] Undo(되돌리기) 기능 - 모든 선생님 적용 ▼▼▼ "
        ' undoIndex : 지금 보고 있는 스냅샷 번호
        ' undoFolder : 스냅샷 파일을 두는 폴더
        ' 마지막 스냅샷 후에 칸이 실제로 바뀌었는지


        ' GetUndoSlotPath: idx번 스냅샷 파일 경로 리턴
        Private Function GetUndoSlotPath(ByVal idx As Integer) As String
            ' The number is zero-padded to four digits, so idx 7 gives snap_0007.txt. The names
            ' then sort numerically and match the 1..9999 range that InitUndoSystem scans.
            Return System.IO.Path.Combine(undoFolder, "snap_" & idx.ToString("D4") & ".txt")
        End Function


        ' InitUndoSystem: 스냅샷 폴더를 정하고 다음 번호를 찾음
        '  1. 1번부터 검사해서 없는 첫 번호를 찾음
        '  2. 직전 파일이 지금 내용과 같으면 그 번호를 이어서 씀
        Private Sub InitUndoSystem()
            ' Any exception, from creating the folder or reading or writing a file, ends here and
            ' sets undoIndex to -1, which switches the undo system off for this form.
            Try
                ' 폴더 결정
                undoFolder = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "교육과정편집", "undo_" & thak & "학년", hakki & "_" & currentSubject)
                System.IO.Directory.CreateDirectory(undoFolder)

                ' 1. 없는 첫 번호 찾기
                Dim firstNewIdx As Integer = 1
                ' The scan stops at the first gap. With snap_0001 to snap_0003 and snap_0005 on
                ' disk, firstNewIdx is 4. If every slot from 1 to 9999 exists, firstNewIdx stays
                ' 1.
                For ii As Integer = 1 To 9999
                    Dim slotPath As String = GetUndoSlotPath(ii)
                    If Not System.IO.File.Exists(slotPath) Then
                        firstNewIdx = ii
                        Exit For
                    End If
                Next

                ' 2. 직전 파일이 지금 내용과 같으면 그 번호로
                If firstNewIdx > 1 AndAlso SameAsSnapshot(GetUndoSlotPath(firstNewIdx - 1)) Then
                    undoIndex = firstNewIdx - 1
                    _cellChangedSinceSnap = False
                    UpdateUndoLabel()
                    UpdateUndoButtons()
                    Return
                End If

                ' 아니면 새 번호로 지금 내용 저장
                undoIndex = firstNewIdx
                ' The current state goes into the first free slot, so a file exists at undoIndex
                ' from the start, for OnUndoLeft to overwrite and OnUndoRight to compare against.
                WriteSnapshotFile(GetUndoSlotPath(undoIndex))
                _cellChangedSinceSnap = False
                UpdateUndoLabel()
                UpdateUndoButtons()

            Catch
                undoIndex = -1
            End Try
        End Sub

        ' 다음 번호로 스냅샷 저장
        Private Sub TakeSnapshot()
            ' 보기전용 모드면 아무 일도 안 함
            If isViewOnly Then Return

            ' The method stops here when initialization failed (undoIndex -1) or no folder was
            ' set.
            If undoIndex < 0 OrElse undoFolder = "" Then Return

            Try
                ' The next number is always used. After stepping back from 5 to 3, this overwrites
                ' slot 4. Slot 5 stays on disk and OnUndoRight can still reach it.
                undoIndex += 1
                WriteSnapshotFile(GetUndoSlotPath(undoIndex))
                _cellChangedSinceSnap = False
                UpdateUndoLabel()
                UpdateUndoButtons()
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Steps one snapshot back, toward slot 1, which is the oldest.
        ''' </summary>
        Private Sub OnUndoLeft(ByVal sender As Object, ByVal e As EventArgs) Handles btn되살리기.Click
            If undoIndex < 0 Then Exit Sub
            ' The live sheet is written into the current slot before moving. Edits made since the
            ' last timer snapshot are therefore kept and can be reached again with OnUndoRight.
            Try
                ' 현재 내용을 지금 번호에 저장 후 이동
                WriteSnapshotFile(GetUndoSlotPath(undoIndex))

                ' 이동할 파일이 있나 체크
                Dim targetIdx As Integer = undoIndex - 1
                Dim targetPath As String = GetUndoSlotPath(targetIdx)
                ' Slot 0 never exists as a target. A gap in the numbering also stops the move, and
                ' undoIndex stays unchanged in both cases.
                If targetIdx < 1 OrElse Not System.IO.File.Exists(targetPath) Then
                    EduMsg.Show("더 뒤로 갈 사진이 없습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' undoIndex moves only when the restore reports success. isDirty marks the
                ' restored content as an unsaved change. Clearing the flag keeps the next timer
                ' tick from snapshotting the state just restored.
                If RestoreSnapshotFile(targetPath) Then
                    undoIndex = targetIdx
                    isDirty = True
                    _cellChangedSinceSnap = False
                    UpdateUndoLabel()
                    UpdateUndoButtons()
                End If
            Catch ex As Exception
                EduMsg.Show("뒤로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' Steps one snapshot forward. Unlike OnUndoLeft, it does not write the live sheet into the
        ''' current slot before moving.
        ''' </summary>
        Private Sub OnUndoRight(ByVal sender As Object, ByVal e As EventArgs) Handles btn되살리기우.Click
            If undoIndex < 0 Then Exit Sub
            Try
                ' 다음 번호 파일이 있어야 이동 가능
                Dim targetIdx As Integer = undoIndex + 1
                ' Forward is possible only while the next-numbered file exists. For example, after
                ' going back from 5 to 4, slot 5 is still there.
                If Not System.IO.File.Exists(GetUndoSlotPath(targetIdx)) Then
                    EduMsg.Show("더 앞으로 갈 사진이 없습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                If RestoreSnapshotFile(GetUndoSlotPath(targetIdx)) Then
                    undoIndex = targetIdx
                    isDirty = True
                    _cellChangedSinceSnap = False
                    UpdateUndoLabel()
                    UpdateUndoButtons()
                End If
            Catch ex As Exception
                EduMsg.Show("앞으로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ' 타이머 틱 - 칸이 바뀌었으면 스냅샷 저장
        Private Sub OnUndoTimerTick(ByVal sender As Object, ByVal e As EventArgs) Handles undoTimer.Tick
            ' In view-only mode no snapshots are taken, even if cells changed.
            If isViewOnly Then Return
            ' The isLoading check stops data loading, which may set the change flag, from
            ' producing snapshots.
            If _cellChangedSinceSnap AndAlso Not isLoading Then
                TakeSnapshot()
            End If
        End Sub

        ''' <summary>
        ''' The label text is fixed and does not show the slot number. The Nothing check lets this
        ''' run before the label exists.
        ''' </summary>
        Private Sub UpdateUndoLabel()
            If lbl자료복원 Is Nothing Then Exit Sub
            lbl자료복원.Text = "자료복원 ▾"
        End Sub
#End Region
#Region "▼▼▼ [추가] 차시 편집 보조 ▼▼▼"

        ' 창체 과목은 시수를 증·감할 수 없음
        Private Function CanEditSisu() As Boolean
            ' Because the set is Static, it is built once per form instance rather than on every
            ' call. It holds the IsChangcheCode codes plus "종" and "창".
            Static ExtraActivityCodes As HashSet(Of String) = New HashSet(Of String)(New String() {
                "종", "창", "자", "동", "봉", "진", "정",
                "입", "보", "한", "독", "환", "외", "안", "인",
                "문", "특"
            })

            ' The notice is shown here, so callers only need to stop when False comes back.
            If ExtraActivityCodes.Contains(currentSubject) Then
                EduMsg.Show("창체의 시수는 증·감할 수 없습니다." & vbCrLf &
                                             "해당 과목 탭에서 편집하세요.",
                                             "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return False
            End If

            Return True
        End Function
        ' 끝의 "(n/N)" 차시 표기를 떼어냄
        Private Shared Function StripChasi(ByVal topic As String) As String
            ' A null topic becomes empty. For example, "Fractions (3/4)" gives "Fractions", while
            ' "Unit (A)" has no slash and is returned unchanged.
            Dim s As String = If(topic, "").TrimEnd()
            If s.EndsWith(")") Then
                Dim p As Integer = s.LastIndexOf("("c)
                ' p > 0 requires text before the parenthesis, so "(1/2)" on its own is left as it
                ' is.
                If p > 0 AndAlso s.Substring(p).Contains("/") Then
                    Return s.Substring(0, p).TrimEnd()
                End If
            End If
            Return s
        End Function
#End Region

#Region "▼▼▼ [추가] 과목 공유 ▼▼▼"
        ''' <summary>
        ''' Builds the sharing dialog, fills a CurriculumInfo describing this subject, and shows the
        ''' dialog modally. Nothing happens when server data is not allowed, when no sheet is
        ''' active, on the "종" tab, without server API access, or when gHaknyun is outside 1 to 6.
        ''' </summary>
        Private Sub ShowSubjectShareDialog()
            ' 금지 차단
            If Not AppSettings.서버자료허용() Then Return

            Dim shareVm As CurriculumInfo = Nothing
            Dim shareCtx As ShareContext = Nothing
            Dim shareActs As CurriculumShareActions = Nothing
            Try
                shareVm = New CurriculumInfo(shareVm)
                shareVm.EditForm = Me

                If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Exit Sub

                ' 창체 종합 탭은 보기 화면
                If currentSubject = "종" Then
                    EduMsg.Show("창체 종합은 보기 화면입니다." & vbCrLf &
                                "개별 창체 탭에서 주고받아 주세요.",
                                "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' Sharing requires the server API, and the method exits before any dialog is
                ' built.
                If DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi() = False Then
                    EduMsg.Show("인터넷이 연결돼야 쓸 수 있어요.", "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                ' 학년 1~6만 통과
                If AppSettings.gHaknyun < 1 OrElse AppSettings.gHaknyun > 6 Then
                    EduMsg.Show("전담 선생님은 전담 교육과정 화면의 [과목 공유]를 써 주세요.", "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                End If

                shareVm.Province = AppSettings.gCity
                shareVm.SchoolName = AppSettings.gSchool
                shareVm.Year = tyear
                ' Any hakki containing "1" maps to 1학기. Every other value maps to 2학기.
                shareVm.Semester = If(hakki.Contains("1"), "1학기", "2학기")
                shareVm.SubjectCode = currentSubject
                shareVm.SubjectName = currentSubjectName
                ' The upload name defaults to the class number. A prefixed teacher name replaces
                ' it for 전담 or 비교과 teachers, and if both apply the 비- prefix wins because it is
                ' assigned last. An exception in these checks keeps the last name that was
                ' assigned.
                shareVm.SchoolId = AppSettings.gBan.ToString()
                Try
                    If AppSettings.Is전담() Then shareVm.SchoolId = "전-" & If(AppSettings.gTeacher, "").Trim()
                    If AppSettings.Is비교과() Then shareVm.SchoolId = "비-" & If(AppSettings.gTeacher, "").Trim()
                Catch
                End Try
                shareVm.Approval = ""
                Try
                    ' Approval is filled only from grade 3 upward and only when a cached entry
                    ' exists for this subject. Otherwise it stays empty.
                    If AppSettings.gHaknyun >= 3 AndAlso cachedSchoolByCode IsNot Nothing AndAlso cachedSchoolByCode.ContainsKey(currentSubject) Then
                        shareVm.Approval = cachedSchoolByCode(currentSubject).Trim()
                    End If
                Catch
                End Try

                shareCtx = New ShareContext(shareCtx)
                shareCtx.Curriculum = shareVm
                ' A fresh form serves as the dialog window. The Finally block at the end disposes
                ' it however the dialog closes.
                shareCtx.ParentForm = New EduXtraForm()
                Try
                    shareActs = New CurriculumShareActions(shareActs)
                    shareActs.Context = shareCtx
                    shareActs.Context.ParentForm.Text = "과목 공유(" & shareActs.Context.Curriculum.SubjectName & ")"
                    shareActs.Context.ParentForm.ClientSize = New Size(760, 560)
                    shareActs.Context.ParentForm.StartPosition = FormStartPosition.CenterParent
                    shareActs.Context.ParentForm.Font = New Font("맑은 고딕", 10)
                    shareActs.Context.ParentForm.BackColor = Color.White
                    shareActs.Context.ParentForm.FormBorderStyle = FormBorderStyle.FixedDialog
                    shareActs.Context.ParentForm.MinimizeBox = False : shareActs.Context.ParentForm.MaximizeBox = False : shareActs.Context.ParentForm.ShowInTaskbar = False

                    ' 머리 — 학년·학기·과목
                    shareActs.HeaderPanel = New Panel() With {.Dock = DockStyle.Top, .Height = 66}

                    ' 숫자면 '학년-반', 아니면 그대로
                    shareActs.FormatBanName =
                        Function(b As String) If(IsNumeric(b), AppSettings.gHaknyun & "-" & b, b)
                    ' FormatBanName turns a numeric SchoolId such as "3" in grade 5 into "5-3". A
                    ' prefixed teacher name is shown unchanged.
                    shareActs.SubtitleText = AppSettings.gHaknyun & "학년 " & shareActs.Context.Curriculum.Semester & " · " & shareActs.Context.Curriculum.SubjectName & "   ·   올리는 이름: " & shareActs.FormatBanName.Invoke(shareActs.Context.Curriculum.SchoolId)
                    ' Header painting is delegated to shareActs, which draws its own content on
                    ' the panel.
                    AddHandler shareActs.HeaderPanel.Paint, AddressOf shareActs.PaintHeader

                    ' 안내 문구
                    Dim dLbl As New Label() With {
                        .Text = "같은 학년 선생님끼리 과목 교육과정을 주고받습니다." & vbCrLf &
                                "올리면 내가 올렸던 같은 과목은 사라지고 **가장 최근 것만** 남습니다.",
                        .Font = New Font("맑은 고딕", 10),
                        .ForeColor = Color.FromArgb(60, 70, 85),
                        .Location = New Point(22, 78), .Size = New Size(716, 44)}

                    shareActs.FilterCheckBox = New CheckBox() With {
                        .Text = "우리 학교만 보기", .Checked = True, .AutoSize = True,
                        .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                        .Location = New Point(24, 126)}

                    shareActs.ResultGrid = New DataGridView() With {
                        .Location = New Point(24, 154), .Size = New Size(712, 306),
                        .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                        .Font = New Font("맑은 고딕", 10), .BackgroundColor = Color.White,
                        .BorderStyle = BorderStyle.FixedSingle,
                        .AllowUserToAddRows = False, .AllowUserToDeleteRows = False,
                        .AllowUserToResizeRows = False, .RowHeadersVisible = False,
                        .MultiSelect = False, .ReadOnly = True,
                        .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                        .EnableHeadersVisualStyles = False, .ColumnHeadersHeight = 34,
                        .ScrollBars = ScrollBars.Vertical}
                    shareActs.ResultGrid.RowTemplate.Height = 30
                    shareActs.ResultGrid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(47, 111, 180)
                    shareActs.ResultGrid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                    shareActs.ResultGrid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    shareActs.ResultGrid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    shareActs.ResultGrid.AlternatingRowsDefaultCellStyle.BackColor = Color.White
                    shareActs.ResultGrid.GridColor = Color.FromArgb(226, 232, 240)

                    shareActs.StatusLabel = New Label() With {
                        .AutoSize = True, .Font = New Font("맑은 고딕", 9.5F),
                        .ForeColor = Color.FromArgb(90, 100, 115), .Location = New Point(24, 470)}

                    ' OnCompleted points at LoadSharedList, so whatever shareActs invokes through
                    ' it reloads the shared list.
                    shareActs.OnCompleted = New Action(AddressOf shareActs.LoadSharedList)

                    ' mkBtn places every button on the bottom row at y 500 with height 40. White
                    ' buttons get dark text and keep a border. Coloured buttons get white text and
                    ' no border.
                    Dim mkBtn As Func(Of String, Integer, Integer, Color, Button) =
                        Function(t As String, x As Integer, w As Integer, bc As Color) As Button
                            Dim b As New Button() With {.Text = t, .Size = New Size(w, 40), .Location = New Point(x, 500),
                                .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
                                .TextAlign = ContentAlignment.MiddleCenter,
                                .FlatStyle = FlatStyle.Flat, .BackColor = bc, .Cursor = Cursors.Hand,
                                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
                            b.ForeColor = If(bc = Color.White, Color.FromArgb(52, 73, 94), Color.White)
                            b.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
                            If bc <> Color.White Then b.FlatAppearance.BorderSize = 0
                            Return b
                        End Function

                    Dim btnUp As Button = mkBtn.Invoke("⬆ " & shareActs.Context.Curriculum.SubjectName & " 공유", 24, 170, Color.FromArgb(19, 141, 117))
                    Dim btnDown As Button = mkBtn.Invoke("⬇ 다운로드 적용", 206, 150, Color.FromArgb(47, 111, 180))
                    Dim btnDel As Button = mkBtn.Invoke("내가 올린 것 내리기", 368, 160, Color.White)
                    ' The withdraw button is created and wired but starts hidden.
                    btnDel.Visible = False
                    Dim btnClose As Button = mkBtn.Invoke("닫기", 640, 96, Color.White)
                    btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                    ' Clicking Close returns Cancel and closes the modal dialog. Setting
                    ' CancelButton below makes Esc do the same.
                    btnClose.DialogResult = DialogResult.Cancel

                    AddHandler btnUp.Click, AddressOf shareActs.OnShareClick
                    AddHandler btnDown.Click, AddressOf shareActs.OnReceiveClick
                    AddHandler btnDel.Click, AddressOf shareActs.OnWithdrawClick
                    AddHandler shareActs.FilterCheckBox.CheckedChanged, AddressOf shareActs.OnNotifyChanged

                    shareActs.Context.ParentForm.Controls.AddRange(New Control() {dLbl, shareActs.FilterCheckBox, shareActs.ResultGrid, shareActs.StatusLabel, btnUp, btnDown, btnDel, btnClose})
                    ' The header is added after the other controls and brought to front, so the
                    ' top-docked panel sits above them in z-order.
                    shareActs.Context.ParentForm.Controls.Add(shareActs.HeaderPanel)
                    shareActs.HeaderPanel.BringToFront()

                    DevExpress.WindowsMailClient.Win.Utils.Utils.MakeHeaderDraggable(shareActs.HeaderPanel, shareActs.Context.ParentForm)
                    shareActs.Context.ParentForm.CancelButton = btnClose
                    ' The list is first filled when the dialog is shown, not while it is being
                    ' built.
                    AddHandler shareActs.Context.ParentForm.Shown, AddressOf shareActs.OnRefreshRequested

                    ' The dialog is modal to this form. Its result is not used.
                    If shareActs.Context.ParentForm.ShowDialog(Me) = DialogResult.OK Then
                    End If
                Finally
                    ' The dialog form is disposed here whether it closed normally or through an
                    ' exception.
                    If shareCtx.ParentForm IsNot Nothing Then shareCtx.ParentForm.Dispose()
                End Try

            Catch ex As Exception
                EduMsg.Show("과목 공유 오류: " & ex.Message, "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub
#End Region

        ' 차시 정렬
        ' 선택한 행의 단원명과 같은 행들에 1/N ~ N/N 을 매김
        Private Sub OnChasiSort()
            ' Numbers every row whose column 24 matches the active row's topic, across the whole
            ' sheet and not only contiguous rows. For example, matching rows 3, 4 and 9 get 1/3,
            ' 2/3 and 3/3 in column 27.
            Try
                If fpSpread.Sheets.Count = 0 Then Exit Sub
                ' The "종" tab and all creative activity codes are excluded.
                If currentSubject = "종" OrElse IsChangcheCode(currentSubject) Then
                    EduMsg.Show("창의적 체험활동은 차시 정렬 대상이 아닙니다." & vbCrLf &
                                "교과에서 단원명이 있는 행을 고르고 눌러 주세요.",
                                "차시 정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                Dim s As SheetView = fpSpread.ActiveSheet
                Dim r As Integer = s.ActiveRowIndex
                ' Row 0 is never a valid choice. The counting loops below also start at row 1.
                If r < 1 Then
                    EduMsg.Show("단원명이 있는 행을 먼저 클릭해 주세요.",
                                "차시 정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                ' Topics shorter than two characters after trimming are rejected as if no row were
                ' chosen.
                Dim topic As String = SafeGet(s, r, 24).Trim()
                If topic.Length < 2 Then
                    EduMsg.Show("단원명이 있는 행을 먼저 클릭해 주세요.",
                                "차시 정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If

                ' The snapshot is taken before any cell changes, so undo can return to the
                ' unsorted numbering. Failures are ignored so sorting still runs.
                Try : TakeSnapshot() : Catch : End Try

                ' ⓐ 같은 단원명 행 수 세기
                Dim total As Integer = 0
                For i As Integer = 1 To s.RowCount - 1
                    If SafeGet(s, i, 24).Trim() = topic Then total += 1
                Next
                ' total is at least 1 here because the active row itself matches, so this is only
                ' a guard.
                If total = 0 Then Return

                ' ⓑ 앞에서부터 1/N ~ N/N 매기기
                Dim idx As Integer = 0
                For i As Integer = 1 To s.RowCount - 1
                    If SafeGet(s, i, 24).Trim() <> topic Then Continue For
                    idx += 1
                    ' The mark is written even when the row already had a different total. Write
                    ' failures on single cells are skipped.
                    Try : s.Cells(i, 27).Value = idx & "/" & CStr(total) : Catch : End Try
                Next

                isDirty = True
                ' Setting the flag lets the next timer tick save the sorted state as a new
                ' snapshot.
                _cellChangedSinceSnap = True
                EduMsg.Show("'" & topic & "' " & CStr(total) & "차시를 1/" & CStr(total) &
                            " ~ " & CStr(total) & "/" & CStr(total) & " 로 정렬했습니다.",
                            "차시 정렬", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                EduMsg.Show("차시 정렬 오류: " & ex.Message, "차시 정렬", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        ' 창의적 체험활동 코드인지
        Private Function IsChangcheCode(ByVal code As String) As Boolean
            ' The list holds the creative activity codes without "종" and "창". A null code becomes
            ' empty and matches nothing.
            Return {"자", "동", "봉", "진", "정", "입", "보", "한", "독", "환",
                    "외", "안", "인", "문", "특"}.Contains(If(code, ""))
        End Function

        ' 차시 칼럼(n/N)을 행 증감에 맞춰 다시 매김
        '       - anchor - 증감이 일어난 행
        '       - delta  - 늘어나거나 줄어든 차시 수
        Private Sub RenumberChasiColumn(ByVal s As SheetView, ByVal anchor As Integer, ByVal delta As Integer)
            ' Rewrites the "n/N" marks in one block after the row count at anchor changes by
            ' delta, setting every N in the block to the old N plus delta. Any failure is
            ' swallowed, so the sheet may be left partly renumbered.
            Try
                If delta = 0 Then Exit Sub

                ' anchor 주변에서 기준 차시 수 찾기
                Dim tgtC As Integer = 0 : Dim toff As Integer = -1
                ' The anchor row is tried first, then the row above, then the row below. The first
                ' one holding a valid "n/N" gives the reference total tgtC and row toff.
                For Each rr As Integer In New Integer() {anchor, anchor - 1, anchor + 1}
                    If rr < 1 OrElse rr > s.RowCount - 1 Then Continue For
                    Dim c As Integer = ParseChasi(SafeGet(s, rr, 27))
                    If c > 0 Then tgtC = c : toff = rr : Exit For
                Next
                ' The method stops when no neighbour holds a mark or when the new total would drop
                ' below 1. For example, N = 1 with delta -1 stops here.
                If toff < 0 OrElse tgtC + delta < 1 Then Exit Sub

                ' "n/N" 에서 n 읽기
                Dim seqRank As StartTimeFunc(Of String, Integer) =
                    Function(t0 As String) As Integer
                        Dim i As Integer = If(t0, "").IndexOf("/"c)
                        Dim a As Integer
                        If i > 0 AndAlso Integer.TryParse(t0.Substring(0, i).Trim(), a) Then Return a
                        Return 0
                    End Function
                ' tgtRank is the n of the reference row and seeds the order checks in both walks.
                Dim tgtRank As Integer = seqRank(SafeGet(s, toff, 27).Trim())

                ' (1) 위로 범위 찾기
                Dim top As Integer = toff, cntA As Integer = 0, lastRank As Integer = tgtRank
                ' The upward walk extends top while the marks with N = tgtC keep n the same or
                ' falling. Up to three rows with other contents are skipped between such marks,
                ' and a fourth in a row ends the walk.
                For rr As Integer = toff - 1 To 1 Step -1
                    Dim tA As String = SafeGet(s, rr, 27).Trim()
                    Dim cA As Integer = ParseChasi(tA)
                    If cA = tgtC Then
                        Dim rk As Integer = seqRank(tA)
                        ' A larger n above means an earlier block with the same total has started,
                        ' so the range stops before it.
                        If rk > lastRank Then Exit For
                        top = rr : cntA = 0 : lastRank = rk
                    Else : cntA += 1 : If cntA > 3 Then Exit For
                    End If
                Next
                ' (2) 아래로 범위 찾기
                Dim bottom As Integer = toff
                cntA = 0 : lastRank = tgtRank
                ' The downward walk mirrors the upward one: n must not fall, so a restart at 1
                ' after 3 ends the block.
                For rr As Integer = toff + 1 To s.RowCount - 1
                    Dim tB As String = SafeGet(s, rr, 27).Trim()
                    Dim cB As Integer = ParseChasi(tB)
                    If cB = tgtC Then
                        Dim rk As Integer = seqRank(tB)
                        If rk < lastRank Then Exit For
                        bottom = rr : cntA = 0 : lastRank = rk
                    Else : cntA += 1 : If cntA > 3 Then Exit For
                    End If
                Next

                ' (3) 범위 안의 n/N 다시 쓰기
                For rr As Integer = top To bottom
                    Dim tCell As String = SafeGet(s, rr, 27).Trim()
                    Dim sl As Integer = tCell.IndexOf("/"c)
                    If sl <= 0 Then Continue For
                    Dim oldN As Integer, totN As Integer
                    If Not Integer.TryParse(tCell.Substring(0, sl).Trim(), oldN) Then Continue For
                    If Not Integer.TryParse(tCell.Substring(sl + 1).Trim(), totN) Then Continue For
                    If totN <> tgtC Then Continue For
                    Dim newN As Integer = oldN
                    ' Trace with rows 5 to 7 holding 1/3, 2/3 and 3/3 and anchor 6. With delta +1
                    ' they become 1/4, 2/4 and 4/4. With delta -1 they become 1/2, 1/2 and 2/2,
                    ' because Math.Max keeps n at 1 or above.
                    If delta > 0 Then
                        If rr > anchor Then newN = oldN + 1
                    ElseIf delta < 0 Then
                        If rr >= anchor Then newN = Math.Max(1, oldN - 1)
                    End If
                    Try : s.Cells(rr, 27).Value = newN & "/" & CStr(tgtC + delta) : Catch : End Try
                Next
            Catch
            End Try
        End Sub

        ' "n/N" 형식이면 N, 아니면 0
        Private Function ParseChasi(ByVal t As String) As Integer
            ' Only the total is returned. "3/5" gives 5, while "0/5", "/5", "3/x" and null all
            ' give 0, which callers treat as no mark.
            Try
                t = If(t, "").Trim()
                Dim sl As Integer = t.IndexOf("/"c)
                If sl <= 0 Then Return 0
                Dim oldN As Integer
                If Not Integer.TryParse(t.Substring(0, sl).Trim(), oldN) Then Return 0
                Dim totN As Integer
                If Not Integer.TryParse(t.Substring(sl + 1).Trim(), totN) Then Return 0
                If oldN < 1 OrElse totN < 1 Then Return 0
                Return totN
            Catch
                Return 0
            End Try
        End Function

        ' anchor 주위에서 같은 주제가 이어지는 행들의 "(k/N)" 표기를 다시 매김
        Private Sub RenumberChasiAround(ByVal s As SheetView, ByVal anchor As Integer)
            ' Rows 0 and beyond the last row are ignored.
            If anchor < 1 OrElse anchor > s.RowCount - 1 Then Exit Sub
            ' The topic is read from column 31 with any "(n/N)" suffix removed, so rows that
            ' differ only in their suffix are treated as the same topic.
            Dim baseT As String = StripChasi(SafeGet(s, anchor, 31))
            ' An empty topic leaves the sheet untouched.
            If baseT = "" Then Exit Sub
            Dim top As Integer = anchor
            ' The block grows upward while the row above has a column 0 fore colour that
            ' IsFixedColor does not flag and its stripped topic is the same. The downward loop
            ' uses the same test.
            Do While top - 1 >= 1 AndAlso Not IsFixedColor(s.Cells(top - 1, 0).ForeColor)
                If StripChasi(SafeGet(s, top - 1, 31)) <> baseT Then Exit Do
                top -= 1
            Loop
            Dim bottom As Integer = anchor
            Do While bottom + 1 <= s.RowCount - 1 AndAlso Not IsFixedColor(s.Cells(bottom + 1, 0).ForeColor)
                If StripChasi(SafeGet(s, bottom + 1, 31)) <> baseT Then Exit Do
                bottom += 1
            Loop
            Dim total As Integer = bottom - top + 1
            For k As Integer = 0 To total - 1
                ' A block of three "Fractions" rows becomes "Fractions (1/3)" to "Fractions
                ' (3/3)". A block of one gets the bare topic with no suffix.
                Dim newT As String = If(total > 1, baseT & " (" & (k + 1) & "/" & total & ")", baseT)
                Try : s.Cells(top + k, 31).Value = newT : Catch : End Try
            Next
        End Sub

    End Class
End Namespace
