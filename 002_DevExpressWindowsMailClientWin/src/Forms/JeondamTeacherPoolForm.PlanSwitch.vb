' Partial code of the teacher-allocation form that moves assignment data between the grid and
' numbered plans (안), switches and pulls semesters through JeondamPlanStore, and runs the data
' reset and backup-restore dialogs. SnapshotFromGrid turns visible slot rows into TeacherAlloc
' entries, and ApplySnapshotToGrid does the reverse. SwitchTo안 saves the current grid under the
' old plan number before loading the new one, and RebuildAllRowsFromSubjHours draws an empty or
' hours-only grid. State shared across these methods: _subjHours, _banHours, _방배정, _sel안, _보는것,
' and _suppressGrid, which is raised while cells are written and lowered before pairing,
' recalculation and summary refreshes. The reset and restore dialogs call JeondamResetService, and
' on OK they reread the screen through 화면다시읽기207.
Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm


#Region "1학기 자료 그대로 펴기"

    ''' <summary>
    ''' Fills the grid from the first semester's canonical plan while the store keeps whatever
    ''' semester was current. Nothing is saved here; the grid only becomes stored data when the user
    ''' saves.
    ''' </summary>
    Private Sub 일학기그대로펴기()
        ' back is read first so that both the normal path and the Catch can put the store's 학기
        ' back. Without it, a failed lookup could leave the store on 1학기 and later saves would
        ' land there.
        Dim back = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.학기
        Try
            ' 1학기에 저장해 둔 정본안이 있으면 그것을, 없으면 빈 표로 시작한다.
            ' The store reads and writes by its current 학기, so it is switched to the first
            ' semester only long enough to find and load that semester's canonical plan, then set
            ' back at the next step.
            DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.학기 = "1학기"
            ' Get정본안 runs while the store is on 1학기, so it returns the number that SwitchTo안 last
            ' marked canonical in that semester.
            Dim 정본n = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Get정본안()
            ' Load안 is only called when Has안 confirms a stored plan; otherwise base stays Nothing
            ' and the empty-table branch runs.
            Dim base As List(Of DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.TeacherAlloc) =
                If(DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Has안(정본n),
                   DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Load안(정본n), Nothing)
            ' The semester is restored before any grid work, so ApplySnapshotToGrid (which updates
            ' the title's semester and the saved fingerprint) runs under the original semester.
            DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.학기 = back
            ' A stored but empty plan is treated the same as a missing one.
            If base IsNot Nothing AndAlso base.Count > 0 Then
                ApplySnapshotToGrid(base)
                lblStatus.Text = "2학기 — 1학기 자료(안" & 정본n & ")를 그대로 폈습니다. " &
                                 "고쳐서 [저장]하면 2학기 자료가 됩니다"
            Else
                ' Clearing both hour maps and rebuilding leaves every visible slot row with blank
                ' subject cells, blank labels and unchecked grades.
                _subjHours.Clear() : _banHours.Clear()
                RebuildAllRowsFromSubjHours()
                lblStatus.Text = "2학기 — 1학기에도 저장된 배정안이 없어 빈 표로 시작합니다"
            End If
        Catch
            ' Only the semester is restored on failure; the error is otherwise swallowed, and the
            ' grid may be half updated.
            DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.학기 = back
        End Try
    End Sub
#End Region

#Region "안 전환 — 배정 결과를 안에 담아 옮기기"

    ''' <summary>
    ''' Switches to plan n. For example, viewing 안2 and choosing 3 saves the grid as 안2, marks 3
    ''' canonical, then loads 안3 or starts it empty.
    ''' </summary>
    Private Sub SwitchTo안(ByVal n As Integer)
        Try
            ' Numbers outside 1..5 and view-only mode do nothing, so no save or canonical change
            ' happens.
            If n < 1 OrElse n > 5 OrElse _보기만 Then Return
            ' 지금 보던 것이 '안'이면 현재 표를 그 안에 담아 둔다.
            If _보는것 = "안" Then
                ' The save must come before _sel안 changes, because _sel안 names the plan being
                ' saved. In the reverse order, the current grid would overwrite the target plan.
                ' While the server copy is shown (_보는것 not "안"), nothing is saved.
                DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
            End If
            _sel안 = n
            _보는것 = "안"
            ' 지금 보는 안을 정본으로 표시한다.
            DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Set정본안(n)
            If DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Has안(n) Then
                ApplySnapshotToGrid(DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Load안(n))
            Else
                ' A plan never saved starts from empty hour maps. _방배정 is left as it was on this
                ' path.
                _subjHours.Clear() : _banHours.Clear()
                RebuildAllRowsFromSubjHours()
            End If
            ' Runs after _sel안 and _보는것 are set, so the buttons and label reflect the new plan.
            UpdateSelAnLook()
        Catch
        End Try
    End Sub

    ' _subjHours/_banHours(데이터)를 기준으로 선생님행·지문을 전부 다시 그린다.
    ' (비어 있으면 빈 표로 시작)
    Private Sub RebuildAllRowsFromSubjHours()
        Try
            ' Cells are addressed by fixed columns: 4 is the subject count, 5 the joined subject
            ' list, 6..10 up to five subjects, and grade checkboxes start at COL_GRADE1.
            Dim sheet = fpTeacher.ActiveSheet
            ' Raised while cells are rewritten, and lowered again on both the normal and the Catch
            ' path.
            _suppressGrid = True
            For n As Integer = 1 To SLOT_COUNT
                ' Hidden slot rows are skipped entirely and keep their old cell values.
                If Not sheet.Rows(슬롯첫행(n)).Visible Then Continue For
                Dim slot As String = SlotName(n - 1)
                ' A slot with no entry gets Nothing and falls to the branch that blanks its
                ' labels.
                Dim hoursMap = If(_subjHours.ContainsKey(slot), _subjHours(slot), Nothing)

                ' 1) 기존 내용 비우기 (과목 칸, 학년 6칸)
                For c As Integer = 6 To 10 : sheet.Cells(슬롯첫행(n), c).Value = Nothing : Next
                ' Grade cells are set to False rather than Nothing, because SnapshotFromGrid only
                ' counts a Boolean True and the checkboxes need a Boolean value.
                For g As Integer = 1 To 6 : sheet.Cells(슬롯첫행(n), COL_GRADE1 + g - 1).Value = False : Next

                If hoursMap IsNot Nothing AndAlso hoursMap.Count > 0 Then
                    ' Subjects are placed in the map's key order, with no sorting here, unlike
                    ' ApplySnapshotToGrid.
                    Dim order As New List(Of String)(hoursMap.Keys)
                    ' The grade set is the union of the grade keys of all subjects. For example,
                    ' one subject with grades {3,4} and another with {4,5} check grades 3, 4 and
                    ' 5.
                    Dim gradeSet As New HashSet(Of Integer)()
                    For Each kv In hoursMap
                        For Each gk In kv.Value.Keys : gradeSet.Add(gk) : Next
                    Next
                    ' 2) 과목을 '맨 앞'에서부터 빈칸 없이 채운다.
                    For c As Integer = 6 To 10 : sheet.Cells(슬롯첫행(n), c).Value = Nothing : Next
                    ' At most five subjects fit columns 6..10. With seven subjects, only the first
                    ' five get cells, while the count reads "7과목" and column 5 lists all seven.
                    For i As Integer = 0 To Math.Min(order.Count - 1, 4)
                        sheet.Cells(슬롯첫행(n), 6 + i).Value = order(i)
                    Next
                    sheet.Cells(슬롯첫행(n), 4).Value = Math.Max(1, order.Count) & "과목"
                    sheet.Cells(슬롯첫행(n), 5).Value = String.Join(", ", order)
                    '   학년 체크
                    For g As Integer = 1 To 6
                        sheet.Cells(슬롯첫행(n), COL_GRADE1 + g - 1).Value = gradeSet.Contains(g)
                    Next
                Else
                    ' A slot without hours ends with empty labels, its subject cells already
                    ' cleared above.
                    sheet.Cells(슬롯첫행(n), 4).Value = ""
                    sheet.Cells(슬롯첫행(n), 5).Value = ""
                End If
                ' Rebuilt after the grade checkboxes change, so the row's combo matches the new
                ' grades.
                RebuildGradeCombo(슬롯첫행(n))
            Next
            ' The flag is lowered before pairing and time recalculation, so those steps run with
            ' normal grid handling.
            _suppressGrid = False
            ' 두 칸 지문은 통합이므로 짝을 맞추고, 지문을 배정 시수로 새로 적는다.
            모든슬롯줄맞추기()
            For n As Integer = 1 To SLOT_COUNT
                ' Times are recalculated only for visible rows, matching the rows rewritten above.
                If sheet.Rows(슬롯첫행(n)).Visible Then RecalcTeacherTime(sheet, 슬롯첫행(n))
            Next
            UpdateBalanceStatus(sheet)
            ' Each summary refresh has its own Try, so a failure in one does not stop the next.
            Try : 비교과구역채우기() : Catch : End Try
            Try : 우측요약갱신() : Catch : End Try
            Try : 아래요약채우기() : Catch : End Try
        Catch
            ' On any failure the flag still comes down, so the grid is not left with its handling
            ' switched off.
            _suppressGrid = False
            모든슬롯줄맞추기()   ' 틀이 뒤틀려도 두 칸 지문 짝은 맞춰 둔다
        End Try
    End Sub

#End Region


    Private Sub Update학기Look()
        Try
            ' Button looks follow the store's 학기 string. Any value other than "1학기" or "2학기"
            ' leaves both semester buttons white.
            Dim cur = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.학기
            ' 1학기 그대로 복사는 2학기 전용 — 1학기 화면에서는 숨긴다.
            If btnPull1학기 IsNot Nothing Then
                btnPull1학기.Visible = (cur = "2학기") AndAlso Not _보기만
                ' Runs after the pull button's visibility changes, so the mid bar lays out again
                ' without a gap or overlap.
                LayoutMidBar()
            End If
            For n = 1 To 2
                If btn학기(n) Is Nothing Then Continue For
                Dim [on] = (cur = n.ToString() & "학기")
                btn학기(n).BackColor = If([on], Color.FromArgb(21, 115, 71), Color.White)
                btn학기(n).ForeColor = If([on], Color.White, Color.FromArgb(60, 70, 90))
            Next
        Catch
        End Try
    End Sub

    Private Sub UpdateSelAnLook()
        ' Refreshes the semester buttons first, so every plan switch also refreshes them.
        Update학기Look()
        Try
            ' Only buttons 안1..안3 are refreshed here, even though SwitchTo안 accepts up to 5.
            For n = 1 To 3
                Dim b = btn안(n)
                If b Is Nothing Then Continue For
                ' A plan gets the ● mark when it is stored, or when it is the selected plan and
                ' the grid already has hour data, even if unsaved. For example, an unsaved 안2 with
                ' one slot of hours shows "안2 ●".
                Dim chk = ((n = _sel안 AndAlso _subjHours.Count > 0) OrElse
                           DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamPlanStore.Has안(n))
                b.Text = "안" & n & If(chk, " ●", "")
                ' Only the selected plan is highlighted, and only while plans are being viewed; in
                ' server view all buttons look unselected.
                If n = _sel안 AndAlso _보는것 = "안" Then
                    b.BackColor = Color.FromArgb(47, 111, 180)
                    b.ForeColor = Color.White
                    b.FlatAppearance.BorderColor = Color.FromArgb(31, 92, 146)
                Else
                    b.BackColor = Color.White
                    b.ForeColor = Color.FromArgb(47, 111, 180)
                    b.FlatAppearance.BorderColor = Color.FromArgb(150, 185, 225)
                End If
            Next
            ' 현재 화면이 정본인지 표시
            If _lblJeongbon IsNot Nothing Then
                ' In server view the label names the server copy and which plan is canonical;
                ' otherwise it names the local plan being viewed.
                _lblJeongbon.Text = If(_보는것 = "서버", "서버 정본을 보는 중 · 안" & _sel안 & "이 정본", "안" & _sel안 & "을 보는 중(이 PC)")
            End If
        Catch
        End Try
    End Sub

    ' 현재 안 번호(1~5), 범위 밖이면 1
    Private Function Sel안() As Integer
        ' For example, a _sel안 of 0 or 7 returns 1, while 4 returns 4.
        Return If(_sel안 >= 1 AndAlso _sel안 <= 5, _sel안, 1)
    End Function

    ' 화면 → 슬롯별 배정
    Private Function SnapshotFromGrid() As List(Of DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.TeacherAlloc)
        ' Produces one TeacherAlloc per visible slot row that has a teacher name. Target comes
        ' from column 3, subjects from columns 6..10, grades from the checkboxes, and rooms from
        ' the COL_ROOM cells below the slot's first row.
        Dim list As New List(Of DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.TeacherAlloc)
        Dim s = fpTeacher.ActiveSheet
        For n = 1 To SLOT_COUNT
            If Not s.Rows(슬롯첫행(n)).Visible Then Continue For
            ' An empty cell reads as "", and 이름만 is applied before the check, so a row with no
            ' usable name is skipped.
            Dim nm As String = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamGridStyle.이름만(If(s.Cells(슬롯첫행(n), 2).Value, "").ToString())
            If nm = "" Then Continue For   ' 이름이 없으면 담지 않는다
            Dim t As New DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.TeacherAlloc()
            t.Slot = SlotName(n - 1)
            t.Name = nm
            ' 과목은 왼쪽부터 채워져 왔으므로 순서대로 모은다.
            For c = 6 To 10
                ' Blank subject cells are skipped, so gaps between filled cells close up in the
                ' list.
                Dim v = If(s.Cells(슬롯첫행(n), c).Value, "").ToString().Trim()
                If v <> "" Then t.Subjects.Add(v)
            Next
            ' 학년 체크칸(1~6학년)
            For g = 1 To 6
                Dim gv = s.Cells(슬롯첫행(n), COL_GRADE1 + g - 1).Value
                ' Only an actual Boolean True counts as checked. A text value such as "True" would
                ' be ignored.
                If gv IsNot Nothing AndAlso TypeOf gv Is Boolean AndAlso CBool(gv) Then t.Grades.Add(g)
            Next
            Dim tgt As Integer = 20
            ' TryParse sets tgt to 0 when parsing fails, which is why the default 20 is applied
            ' again below. For example, "" gives 20, "18" gives 18 and "-3" gives 20.
            Integer.TryParse(If(s.Cells(슬롯첫행(n), 3).Value, "").ToString().Trim(), tgt)
            t.Target = If(tgt > 0, tgt, 20)
            ' 과목별 시수와 반별 시수
            Dim slotKey As String = SlotName(n - 1)
            ' Hour maps are attached only when the slot has a non-empty entry; otherwise the
            ' TeacherAlloc keeps its own default.
            If _subjHours.ContainsKey(slotKey) AndAlso _subjHours(slotKey).Count > 0 Then t.HoursMap = _subjHours(slotKey)
            If _banHours.ContainsKey(slotKey) AndAlso _banHours(slotKey).Count > 0 Then t.BanMap = _banHours(slotKey)
            ' 과목별 방 배정
            For i = 0 To Math.Min(t.Subjects.Count, 4) - 1
                ' 방정본화 is applied before the empty check, and the same function is applied again
                ' on restore.
                Dim room = 방정본화(If(s.Cells(슬롯첫행(n) + i, COL_ROOM).Value, "").ToString())
                If room <> "" Then
                    t.RoomMap(t.Subjects(i)) = room
                    ' Snapshotting also writes into _방배정, using the slot & Chr(2) & subject key
                    ' that ApplySnapshotToGrid rebuilds, so the grid's rooms become the current
                    ' room map.
                    _방배정(slotKey & Chr(2) & t.Subjects(i)) = room
                End If
            Next
            list.Add(t)
        Next
        Return list
    End Function

    '================================================================
    ' 스냅샷을 화면에 복원 — 복원 중에는 표 이벤트를 멈춘다
    '================================================================
    Private Sub ApplySnapshotToGrid(ByVal list As List(Of DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.TeacherAlloc))
        ' Writes a list of TeacherAlloc entries back to the grid. The maps are cleared first so
        ' nothing from the previous plan survives. Slot rows that no entry reaches are not
        ' rewritten and keep their cell values.
        Dim s = fpTeacher.ActiveSheet
        _suppressGrid = True
        _subjHours.Clear()
        _banHours.Clear()
        _방배정.Clear()
        _걸러진방.Clear()
        Try
            For Each t In list
                ' 과목별 방 배정 복원
                If t.RoomMap IsNot Nothing AndAlso Not String.IsNullOrEmpty(t.Slot) Then
                    For Each kv In t.RoomMap
                        Dim r = 방정본화(kv.Value)
                        If r <> "" Then _방배정(t.Slot & Chr(2) & kv.Key) = r
                    Next
                End If
                ' 과목별 시수 복원 (있는 것만)
                If t.HoursMap IsNot Nothing AndAlso t.HoursMap.Count > 0 AndAlso Not String.IsNullOrEmpty(t.Slot) Then _subjHours(t.Slot) = t.HoursMap
                ' 반별 시수 복원
                If t.BanMap IsNot Nothing AndAlso t.BanMap.Count > 0 AndAlso Not String.IsNullOrEmpty(t.Slot) Then _banHours(t.Slot) = t.BanMap
                ' 슬롯(선생님) 있는 곳을 찾고 없으면 같은 이름 행이라도
                Dim rowIdx As Integer = -1
                For n = 1 To SLOT_COUNT
                    If SlotName(n - 1) = t.Slot Then rowIdx = 슬롯첫행(n) : Exit For
                Next
                If rowIdx < 0 Then
                    For n = 1 To SLOT_COUNT
                        If DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamGridStyle.이름만(If(s.Cells(슬롯첫행(n), 2).Value, "").ToString()) = t.Name Then rowIdx = 슬롯첫행(n) : Exit For
                    Next
                End If
                If rowIdx < 0 Then Continue For
                ' 과목을 정렬해 과목 칸에 기입
                SortSubj(t.Subjects)
                ' The subject cells are cleared first, so a row that had more subjects before
                ' loses the extras.
                For c = 6 To 10 : s.Cells(rowIdx, c).Value = Nothing : Next
                For i = 0 To Math.Min(t.Subjects.Count - 1, 4) : s.Cells(rowIdx, 6 + i).Value = t.Subjects(i) : Next
                ' An entry with no subjects shows "1과목" with an empty list in column 5.
                s.Cells(rowIdx, 4).Value = Math.Max(1, t.Subjects.Count) & "과목"
                s.Cells(rowIdx, 5).Value = String.Join(", ", t.Subjects)
                For g = 1 To 6 : s.Cells(rowIdx, COL_GRADE1 + g - 1).Value = t.Grades.Contains(g) : Next
                RebuildGradeCombo(rowIdx)
                ' The target goes back to column 3, where SnapshotFromGrid reads it, so a
                ' save-then-load round trip keeps it.
                s.Cells(rowIdx, 3).Value = t.Target
            Next
        Catch
        End Try
        ' The flag comes down even if the loop threw, because that Catch swallows the error and
        ' the code continues here.
        _suppressGrid = False
        ' 과목을 슬롯 행에 옮겨 기입한 뒤에는 두 칸 지문 짝을 맞추고 지문을 새로 적는다.
        모든슬롯줄맞추기()
        For n = 1 To SLOT_COUNT
            If s.Rows(슬롯첫행(n)).Visible Then RecalcTeacherTime(s, 슬롯첫행(n))
        Next
        UpdateBalanceStatus(s)
        Try : 비교과구역채우기() : Catch : End Try
        Try : 우측요약갱신() : Catch : End Try
        ' 다른 학기 비교 캐시 무효화
        _타학기캐시키 = Nothing
        ' 아래 요약표를 다시 그린다.
        Try : 아래요약채우기() : Catch : End Try
        ' 제목의 학기 표시 갱신
        제목학기표시()
        ' 이 상태가 "저장된 자료"의 기준(Dirty 판단)
        _저장본지문 = 스냅지문()
    End Sub

#Region "자료 관리 — 맨 아래바 (초기화 / 복원)"

    ''' <summary>
    ''' Opens a modal reset dialog with all four items checked and 1학기 chosen. 실행 checks the
    ''' selection, asks for confirmation, calls the reset service and closes with OK, which triggers
    ''' a reread. Cancel closes without touching data.
    ''' </summary>
    Private Sub Show초기화창()
        Try
            Using f As New DevExpress.XtraEditors.XtraForm()
                f.Text = "자료 초기화"
                f.StartPosition = FormStartPosition.CenterParent
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False : f.MaximizeBox = False : f.ShowIcon = False
                f.ShowInTaskbar = False
                f.ClientSize = New Size(480, 348)
                f.BackColor = Color.White
                f.Font = New Font("맑은 고딕", 9.5!)

                Dim title As New Label() With {.Text = "  전담/비교과 자료 초기화", .Dock = DockStyle.Top,
                    .Height = 46, .BackColor = Color.FromArgb(192, 57, 43), .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 13.0!, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft}
                Dim [sub] As New Label() With {.Text = "고른 것을 비웁니다 — 지우기 전에 자동으로 백업합니다.",
                    .Location = New Point(20, 62), .Size = New Size(440, 22), .ForeColor = Color.FromArgb(100, 112, 124)}

                Dim chkT As New CheckBox() With {.Text = "전담 배당", .Location = New Point(24, 106), .AutoSize = True, .Checked = True}
                Dim chkB As New CheckBox() With {.Text = "비교과 시수", .Location = New Point(24, 134), .AutoSize = True, .Checked = True}
                Dim chkH As New CheckBox() With {.Text = "전담 기본시간표", .Location = New Point(24, 162), .AutoSize = True, .Checked = True}
                Dim chkJ As New CheckBox() With {.Text = "전담 연간시간표", .Location = New Point(24, 190), .AutoSize = True, .Checked = True}

                Dim lblSem As New Label() With {.Text = "학기", .Location = New Point(24, 228),
                    .AutoSize = True, .Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)}
                Dim rb1 As New RadioButton() With {.Text = "1학기", .Location = New Point(80, 226), .AutoSize = True, .Checked = True}
                Dim rb2 As New RadioButton() With {.Text = "2학기", .Location = New Point(150, 226), .AutoSize = True}
                Dim rbA As New RadioButton() With {.Text = "1,2학기", .Location = New Point(220, 226), .AutoSize = True}

                Dim red As New Label() With {.Text = "지운 것은 [복원…]으로 되돌릴 수 있습니다.",
                    .Location = New Point(24, 262), .Size = New Size(430, 22),
                    .ForeColor = Color.FromArgb(130, 142, 154), .Font = New Font("맑은 고딕", 9.0!)}

                Dim btnBack As New DevExpress.XtraEditors.SimpleButton() With {.Text = "복원…",
                    .Location = New Point(24, 296), .Size = New Size(100, 36)}
                ' 복원… opens the restore dialog on top of this one. That dialog rereads the screen
                ' itself, and this dialog stays open.
                AddHandler btnBack.Click, AddressOf Show복원창
                Dim bRunInit = New DevExpress.XtraEditors.SimpleButton() With {.Text = "실행", .Location = New Point(256, 296), .Size = New Size(100, 36)}
                bRunInit.Appearance.ForeColor = Color.FromArgb(192, 57, 43)
                Dim bCancel = New DevExpress.XtraEditors.SimpleButton() With {.Text = "취소", .Location = New Point(364, 296), .Size = New Size(96, 36)}
                bCancel.DialogResult = DialogResult.Cancel
                f.CancelButton = bCancel

                AddHandler bRunInit.Click, Sub()
                                               Try
                                                   ' what is used only for the empty check and the
                                                   ' confirmation text; the service calls read the
                                                   ' checkboxes directly.
                                                   Dim what As String = ""
                                                   If chkT.Checked Then what &= "전담배당 "
                                                   If chkB.Checked Then what &= "비교과시수 "
                                                   If chkH.Checked Then what &= "전담기본시간표 "
                                                   If chkJ.Checked Then what &= "전담연간시간표 "
                                                   If what.Trim() = "" Then
                                                       DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(f, "고른 항목이 없습니다.", "자료 초기화")
                                                       Return
                                                   End If
                                                   ' semText is display text only; semName below is
                                                   ' what the service receives.
                                                   Dim semText As String = If(rb1.Checked, "1학기", If(rb2.Checked, "2학기", "1,2학기"))
                                                   If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Ask(f,
                                                           "고른 항목을 " & semText & " 자료에서 지웁니다.  (지우기 전에 자동 백업)" & vbCrLf & vbCrLf &
                                                           what.Trim() & vbCrLf & vbCrLf & "계속하시겠습니까?", "자료 초기화") <>
                                                       System.Windows.Forms.DialogResult.Yes Then Return
                                                   ' semName is "" when 1,2학기 is chosen, meaning both
                                                   ' semesters.
                                                   Dim semName As String = If(rb1.Checked, "1학기", If(rb2.Checked, "2학기", ""))  ' ""=양쪽
                                                   ' The 비교과 reset runs on its own, independent of the
                                                   ' three 전담 boxes.
                                                   If chkB.Checked Then DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamResetService.비교과초기화(semName)
                                                   ' The 기본/연간 시간표 flags go through 전담초기화 too, which
                                                   ' clears the 전담 배당 only when that box is checked.
                                                   If chkT.Checked OrElse chkH.Checked OrElse chkJ.Checked Then DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamResetService.전담초기화(semName, chkH.Checked, chkJ.Checked, chkT.Checked)
                                                   ' Reached only when both service calls return
                                                   ' without throwing. On an exception the message is
                                                   ' shown and the dialog stays open without OK.
                                                   f.DialogResult = System.Windows.Forms.DialogResult.OK
                                               Catch ex As Exception
                                                   DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(f, "초기화 중 오류: " & ex.Message, "자료 초기화")
                                               End Try
                                           End Sub

                f.Controls.AddRange(New Control() {[sub], chkT, chkB, chkH, chkJ, lblSem, rb1, rb2, rbA, red, btnBack, bRunInit, bCancel, title})
                ' The reread runs only after a completed reset, after the dialog has closed.
                If f.ShowDialog(Me) = DialogResult.OK Then 화면다시읽기207()
            End Using
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "초기화 창 오류: " & ex.Message, "자료 초기화")
        End Try
    End Sub

    Private Sub Show복원창()
        Try
            ' Each entry pairs a backup path (Item1) with its display text (Item2). The list box
            ' index lines up with this list.
            Dim 목록 = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamResetService.백업목록()
            ' With no backups, a message is shown instead of an empty dialog.
            If 목록.Count = 0 Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "백업 파일이 없습니다.", "복원") : Return
            End If

            Using f As New DevExpress.XtraEditors.XtraForm()
                f.Text = "복원"
                f.StartPosition = FormStartPosition.CenterParent
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False : f.MaximizeBox = False : f.ShowIcon = False
                f.ShowInTaskbar = False
                f.ClientSize = New Size(520, 380)
                f.BackColor = Color.White
                f.Font = New Font("맑은 고딕", 9.5!)

                Dim title As New Label() With {.Text = "  백업에서 복원", .Dock = DockStyle.Top,
                    .Height = 46, .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 13.0!, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft}
                Dim help As New Label() With {.Text = "되돌릴 백업을 고르세요. 복원 직전의 지금 자료도 다시 백업합니다.",
                    .Location = New Point(20, 56), .Size = New Size(480, 20), .ForeColor = Color.FromArgb(100, 112, 124)}

                Dim lb As New ListBox() With {.Location = New Point(20, 84), .Size = New Size(480, 220),
                    .Font = New Font("맑은 고딕", 9.5!)}
                For Each t In 목록 : lb.Items.Add(t.Item2) : Next
                ' Preselecting the first entry is possible because the list is known to be
                ' non-empty here.
                lb.SelectedIndex = 0

                Dim bRestore As New DevExpress.XtraEditors.SimpleButton() With {.Text = "복원", .Location = New Point(300, 322), .Size = New Size(100, 36)}
                Dim bClose As New DevExpress.XtraEditors.SimpleButton() With {.Text = "닫기", .Location = New Point(408, 322), .Size = New Size(92, 36)}
                bClose.DialogResult = DialogResult.Cancel : f.CancelButton = bClose

                AddHandler bRestore.Click, Sub()
                                               Try
                                                   Dim i = lb.SelectedIndex
                                                   ' Guards against no selection, so 목록(i) is never
                                                   ' read out of range.
                                                   If i < 0 OrElse i >= 목록.Count Then
                                                       DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(f, "복원할 백업을 고르세요.", "복원") : Return
                                                   End If
                                                   Dim path = 목록(i).Item1
                                                   If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Ask(f,
                                                           lb.Items(i).ToString() & " 백업으로 되돌립니다." & vbCrLf & vbCrLf &
                                                           "(지금 자료는 복원 직전에 자동 백업됩니다)" & vbCrLf & vbCrLf & "되돌리시겠습니까?", "복원") <>
                                                       System.Windows.Forms.DialogResult.Yes Then Return
                                                   ' 복원 returns False when the file cannot be read.
                                                   ' Then the dialog stays open, so another backup can
                                                   ' be chosen.
                                                   If DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamResetService.복원(path) Then
                                                       f.DialogResult = System.Windows.Forms.DialogResult.OK
                                                   Else
                                                       DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(f, "복원할 파일을 읽지 못했습니다.", "복원")
                                                   End If
                                               Catch ex As Exception
                                                   DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(f, "복원 중 오류: " & ex.Message, "복원")
                                               End Try
                                           End Sub

                f.Controls.AddRange(New Control() {help, lb, bRestore, bClose, title})
                ' The screen is reread only when a restore succeeded and closed the dialog with
                ' OK.
                If f.ShowDialog(Me) = DialogResult.OK Then 화면다시읽기207()
            End Using
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "복원 창 오류: " & ex.Message, "복원")
        End Try
    End Sub

    ' 초기화·복원 직후 — 디스크의 새 자료를 다시 읽어 그린다
    Private Sub 화면다시읽기207()
        ' Reloads everything after a reset or restore. LoadTeachers runs with grid handling held
        ' back, then the summaries, balance status and result panel are refreshed, each in its own
        ' Try so one failure does not stop the rest.
        Try
            ' 자료를 읽는 동안 표 이벤트를 멈춘다
            _suppressGrid = True
            LoadTeachers()
            _suppressGrid = False
            Try : 비교과구역채우기() : Catch : End Try
            Try : 아래요약채우기() : Catch : End Try
            Try : UpdateBalanceStatus(fpTeacher.ActiveSheet) : Catch : End Try
            Try : UpdateResultPanel() : Catch : End Try
        Catch
            ' If LoadTeachers throws, the flag is still lowered, but the summary refreshes are
            ' skipped.
            _suppressGrid = False
        End Try
    End Sub
#End Region

End Class
End Namespace
