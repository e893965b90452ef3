' Adds lessons and curriculum items to the related area picked on the left, either from rows
' selected by hand in the add sheet or through an automatic adjustment that both adds to short
' areas and removes from over-full ones. The manual path gathers and filters rows, then saves them
' through a BatchAddState whose RunSave runs under EduBusy. The automatic path first asks for an
' area scope and builds a preview with AutoAddPreviewWorker. It then shows the preview in
' KanAutoPreviewForm and applies the checked items with ApplyPendingWorker. Both paths reload the
' data inside a CaptureViewKeep and RestoreViewKeep pair, and with VerifySilent set they skip
' prompts so they can run without a user, while VerifyPickScope drives the scope dialog from a
' timer.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class RelatedAreaMapperForm
    Inherits EduXtraForm

#Region "변수 및 상수 선언"

#End Region

    ''' <summary>
    ''' Requires an area chosen on the left and an add sheet with more than one row; row 0 is never
    ''' collected, so a sheet of one row or fewer ends without any message.
    ''' </summary>
    Private Sub OnAddBatch(sender As Object, e As EventArgs) Handles btnAddBatch.Click
        Dim state As BatchAddState = Nothing
        Try
            state = New BatchAddState(state)
            state.OwnerForm = Me
            If _selectedAreaName = "" Then EduMsg.Show("좌측에서 관련영역을 먼저 선택하세요.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
            Dim sv = fpAdd.ActiveSheet : If sv Is Nothing OrElse sv.RowCount <= 1 Then Return

            ' 선택 수집
            Dim idxSet As New HashSet(Of Integer)
            ' A range with a negative Row is a whole-column selection and adds every row from 1
            ' up; a normal range is clipped to rows 1 through RowCount-1, so a range over rows 0
            ' to 3 adds 1, 2 and 3, and the set drops duplicates from overlapping ranges.
            For Each r As FarPoint.Win.Spread.Model.CellRange In sv.GetSelections()
                If r.Row < 0 Then
                    For y As Integer = 1 To sv.RowCount - 1 : idxSet.Add(y) : Next
                Else
                    For y As Integer = r.Row To r.Row + r.RowCount - 1
                        If y >= 1 AndAlso y < sv.RowCount Then idxSet.Add(y)
                    Next
                End If
            Next
            ' With no selection range, the active cell's row is used, unless it is row 0.
            If idxSet.Count = 0 AndAlso sv.ActiveRowIndex >= 1 Then idxSet.Add(sv.ActiveRowIndex)
            If idxSet.Count = 0 Then EduMsg.Show("추가할 행을 선택하세요. (여러 행은 드래그/Shift/Ctrl)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return

            ' 교과/차시 동시 지원. 15열 Tag가 있는 행은 교과용, 없는 행은 차시용(번호 있는 것만).
            state.AreaName = _selectedAreaName
            state.PairItems = New List(Of Tuple(Of String, Integer))()                   ' 차시용: (차시명, 번호)
            state.Curri2Items = New List(Of CurriculumSeedBuilder.Curri2AreaEdit)()      ' 교과용
            Dim skipCount As Integer = 0

            For Each y In idxSet
                ' Column 15 holds the number and column 16 the lesson name; a row missing either
                ' value, or whose number does not parse as an integer, is dropped without being
                ' counted.
                Dim nObj = sv.Cells(y, 15).Value   ' NUMBER
                Dim hObj = sv.Cells(y, 16).Value   ' HAKSEUB (차시명)
                If nObj Is Nothing OrElse hObj Is Nothing Then Continue For

                ' Text in column 15's Tag marks a curriculum row, which is kept even with a number
                ' of zero or below; a lesson row needs a positive number, so number 0 drops it
                ' silently.
                Dim isKyo = Not String.IsNullOrEmpty(TryCast(sv.Cells(y, 15).Tag, String))
                Dim num As Integer = 0
                If Not Integer.TryParse(nObj.ToString(), num) Then Continue For
                If Not isKyo AndAlso num <= 0 Then Continue For   ' 차시: 번호 있는 것만

                ' Columns 10 and 11 give the row's current areas and column 12 its anchor; all
                ' three and the selected area go through NormArea before comparing, and a row that
                ' already matches the selected area in any of them is counted in skipCount.
                Dim cur = AddRowRawArea(sv, y, 10)
                Dim kan = AddRowRawArea(sv, y, 11)
                Dim anc = AddRowRawArea(sv, y, 12)
                Dim na = NormArea(_selectedAreaName)
                ' 매핑 금지 규칙: 원래 소속영역(10/11)과 앵커(12)에는 넣지 않음.
                If NormArea(cur) = na OrElse NormArea(kan) = na OrElse NormArea(anc) = na Then skipCount += 1 : Continue For

                If isKyo Then
                    Dim sat As Boolean = False
                    ' When no edit comes back, a set sat flag counts the row in skipCount,
                    ' reported with the already-mapped rows; a Nothing result without sat is
                    ' dropped uncounted.
                    Dim ed = BuildCurriEditFromAddRow(sv, y, state.AreaName, sat)
                    If ed IsNot Nothing Then state.Curri2Items.Add(ed) Else If sat Then skipCount += 1
                Else
                    state.PairItems.Add(Tuple.Create(hObj.ToString(), num))
                End If
            Next
            ' Nothing is saved when both lists end up empty; the message still reports how many
            ' rows were skipped.
            If state.PairItems.Count = 0 AndAlso state.Curri2Items.Count = 0 Then EduMsg.Show($"추가할 새 차시가 없습니다. (이미 매핑/만석 {skipCount}건)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return

            ' The save runs through EduBusy.Run with state's RunSave as the work, after the area
            ' name and both lists have been filled in.
            EduBusy.Run(Me, "수동 추가", AddressOf state.RunSave, False)

            ' The data is reloaded between CaptureViewKeep and RestoreViewKeep, so the view state
            ' taken before the reload is put back afterward.
            Dim ks = CaptureViewKeep() : LoadData() : LoadAddPanelData() : RestoreViewKeep(ks)
            Dim skipStr = If(skipCount > 0, $"  (이미 매핑/만석 {skipCount}건 제외)", "")
            ' The count is the sum of both lists: 3 lesson pairs and 2 curriculum edits give 5건
            ' with (교과 2건 포함) appended, and skipStr adds the skip count only when it is above
            ' zero.
            Dim doneText = $"{state.PairItems.Count + state.Curri2Items.Count}건을 '{state.AreaName}'에 추가했습니다." & If(state.Curri2Items.Count > 0, $"  (교과 {state.Curri2Items.Count}건 포함)", "") & skipStr
            footerLabel.Text = $"  {doneText} ({DateTime.Now:HH:mm:ss})"
            If Not VerifySilent Then EduMsg.Show(doneText, "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            ' Any exception in the batch, including from the save or the reload, ends here with a
            ' message, and the footer is then left unchanged.
            EduMsg.Show("일괄추가 오류: " & ex.Message)
        End Try
    End Sub

    ' ──────────────────────────────────────────────────────────────
    ' [자동추가조정] — "부족"(추가) + "초과"(제거).
    '   조정할 영역 범위를 먼저 고르고, 미리보기에서 체크한 항목만 적용한다.
    ' ──────────────────────────────────────────────────────────────
    Private Sub OnAutoAdd(sender As Object, e As EventArgs) Handles btnAutoAdd.Click
        ' The worker starts scoped to the area selected on the left; unless VerifySilent is set,
        ' the scope dialog then narrows FilterKey and SelectedAreas.
        Dim worker As New AutoAddPreviewWorker()
        worker.OwnerForm = Me
        ' Topic falls back to 전체 and the subject name to 전과목 when nothing is selected; a subject
        ' name missing from _subjectCodeMap becomes an empty code.
        worker.Topic = If(cboHakki.SelectedItem Is Nothing, "전체", cboHakki.SelectedItem.ToString())
        Dim _subjName As String = If(cboSubject.SelectedItem Is Nothing, "전과목", cboSubject.SelectedItem.ToString())
        worker.SubjectName = If(_subjectCodeMap.ContainsKey(_subjName), _subjectCodeMap(_subjName), "")
        worker.FilterKey = _selectedAreaName
        worker.SelectedAreas = Nothing
        If Not VerifySilent Then
            ' Nothing from the picker means a cancel or nothing to adjust, and the whole action
            ' stops.
            worker.SelectedAreas = PickKanAreaScope(worker.FilterKey)   ' Nothing이면 취소
            If worker.SelectedAreas Is Nothing Then Return
            ' A single picked area becomes FilterKey with SelectedAreas cleared, so the run is
            ' labelled with that area; zero or several picked areas clear FilterKey and keep the
            ' list as the scope.
            If worker.SelectedAreas.Count = 1 Then
                ' 딱 1개 → 조정 이름표를 그 영역으로
                worker.FilterKey = worker.SelectedAreas(0)
                worker.SelectedAreas = Nothing
            ElseIf worker.SelectedAreas.Count = 0 Then
                worker.FilterKey = ""
            Else
                worker.FilterKey = ""
            End If
        End If

        ' Result is cleared first, so a preview run that never sets it falls into the check below
        ' with the fixed failure text.
        worker.Result = Nothing
        EduBusy.Run(Me, "자동추가조정", AddressOf worker.RunPreview, False)

        ' 이동 후보·제거 대상이 없으면 조정할 게 없다.
        If worker.Result Is Nothing OrElse (worker.Result.TotalMapped <= 0 AndAlso worker.Result.Removed.Count = 0) Then
            ' Shows the preview's own Message when a result exists, and a fixed text otherwise.
            EduMsg.Show(If(worker.Result IsNot Nothing, worker.Result.Message, "미리보기를 만들지 못했습니다."), "안내", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
        End If

        ' 적용 전 확인
        If Not VerifySilent Then
            ' Only an explicit Yes continues; No or closing the box ends without changes.
            If EduMsg.Show(Me, BuildAdjustPlanText(worker.Result, worker.FilterKey), "자동추가조정 계획",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        End If

        ' capPath is FilterKey's quota from ByAreaQuota, and 0 when FilterKey is empty, as it is
        ' whenever several areas were picked, or has no quota entry.
        Dim capPath = If(String.IsNullOrEmpty(worker.FilterKey) OrElse Not worker.Result.ByAreaQuota.ContainsKey(worker.FilterKey), 0, worker.Result.ByAreaQuota(worker.FilterKey))

        ' VerifySilent(자동화)면 스티키를 띄우지 않고 바로 진행한다.
        worker.Dialog = If(VerifySilent, Nothing, EduBusy.ShowSticky(Me, "자동추가조정", "미리보기를 준비하고 있습니다…"))
        Using frm As New KanAutoPreviewForm(worker.FilterKey, worker.Result, thak, tyear, capPath)
            Dim applier As New ApplyPendingWorker()
            ' applier.Parent is the preview worker, so its Dialog and OnCloseClick are reached
            ' through applier from here on.
            applier.Parent = worker
            AddHandler frm.Shown, AddressOf applier.Parent.OnCloseClick
            Dim dr As DialogResult
            Try
                dr = frm.ShowDialog(Me)
            Finally
                EduBusy.CloseSticky(applier.Parent.Dialog)
            End Try
            ' Only OK continues, and only the items checked in the preview are applied; an empty
            ' check list ends without any work.
            If dr <> DialogResult.OK Then Return
            applier.PendingList = frm.CheckedItems
            If applier.PendingList.Count = 0 Then Return
            ' applyTotal counts checked items whose 동작 is anything but 제거, and PendingCount ends
            ' up holding the 제거 count: 5 checked items with 2 removals give applyTotal 3 and
            ' PendingCount 2.
            Dim applyTotal = applier.PendingList.FindAll(Function(x) x.동작 <> "제거").Count
            applier.PendingCount = applier.PendingList.Count - applyTotal
            applier.AppliedCount = 0

            ' AppliedCount starts at 0 and is read after RunApply; the reload and the change event
            ' happen only when it is above 0.
            EduBusy.Run(Me, "자동추가조정", AddressOf applier.RunApply, False)
            ' 적용된 게 있으면 데이터 재적재
            If applier.AppliedCount > 0 Then
                Dim ks = CaptureViewKeep()
                LoadData()
                RestoreViewKeep(ks)
                ' An exception from the change notification is swallowed, so it cannot stop the
                ' report below.
                Try : EasyEduDb.Raise교육과정Changed(thak) : Catch : End Try
            End If
            ' applyTotal counts checked additions, not confirmed ones, and the shortfall is shown
            ' apart: with 5 checked, 3 additions, 2 removals and 4 applied, the text reads 3차시를
            ' 넣었습니다 · 2차시를 뺐습니다 (1차시는 적용 안 됨).
            Dim purpose = $"{applyTotal}차시를 넣었습니다" &
                If(applier.PendingCount > 0, $" · {applier.PendingCount}차시를 뺐습니다", "") &
                If(applier.AppliedCount < applier.PendingList.Count, $" ({applier.PendingList.Count - applier.AppliedCount}차시는 적용 안 됨)", "")
            footerLabel.Text = $"  {purpose} ({DateTime.Now:HH:mm:ss})"
            If Not VerifySilent Then EduMsg.Show(Me, purpose, "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Using
    End Sub

    ' 검증용: 영역 선택창을 띄워 두고, 타이머가 채운 결과를 돌려준다.
    Friend Function VerifyPickScope(ByVal defaultArea As String, ByVal capPath As String) As String
        ' closer shares this form, the screenshot path and the summary text with its Tick handler;
        ' the 400 ms timer runs on the UI thread, and its ticks keep arriving while
        ' PickKanAreaScope waits in a modal dialog or message box, because those loops keep
        ' pumping messages.
        Dim closer As AutoAddDialogCloser = Nothing
        closer = New AutoAddDialogCloser(closer)
        closer.OwnerForm = Me
        closer.ScreenshotPath = capPath
        closer.Summary = "(안 뜸)"   ' 아무 화면도 못 떴다면 이것이 남는다
        closer.Timer = New System.Windows.Forms.Timer With {.Interval = 400}
        AddHandler closer.Timer.Tick, AddressOf closer.OnTick
        closer.Timer.Start()
        ' Any exception from the picker is swallowed and its returned list is ignored; only what
        ' OnTick wrote into Summary is returned.
        Try : PickKanAreaScope(defaultArea) : Catch : End Try
        ' Disposing the timer after the picker returns stops further ticks on this closer.
        Try : closer.Timer.Dispose() : Catch : End Try
        Return closer.Summary
    End Function

    ' 자동추가조정: 기준과 어긋난 영역만 표로 보여 주고(영역명/기준/편성/차이/할 일), 체크한 영역을 돌려준다.
    ' 취소하거나 고를 것이 없으면 Nothing.
    Private Function PickKanAreaScope(ByVal defaultArea As String) As List(Of String)
        Dim diffState As AreaDiffState = Nothing
        diffState = New AreaDiffState(diffState)
        Dim summary As DataTable = Nothing
        Try
            ' A failed load is reported as an error, and Nothing is returned.
            summary = RelatedAreaService.GetStatusSummary(thak)
        Catch ex As Exception
            EduMsg.Show(Me, "관련영역 현황 조회 오류: " & ex.Message, "관련영역 자동추가조정", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return Nothing
        End Try
        Dim handlers As AdjustPanelHandlers = Nothing
        ' A missing or empty summary table is reported and returns Nothing, which callers treat as
        ' a cancel.
        If summary Is Nothing OrElse summary.Rows.Count = 0 Then
            EduMsg.Show(Me, "우리학교 관련영역 목록이 비어 있습니다." & vbCrLf & "[계획설정]에서 영역을 먼저 정해 주세요.", "관련영역 자동추가조정")
            Return Nothing
        End If

        Dim names As New List(Of String)()
        Dim plans As New List(Of Integer)()
        Dim totals As New List(Of Integer)()
        ' Weights holds total minus plan for each listed area, in the same order as names, plans
        ' and totals, and the grid reads it by row index through handlers.Weights.
        diffState.Weights = New List(Of Integer)()
        Dim matchedCount As Integer = 0
        ' Names on both sides go through StripBuho and Trim before comparing; a Nothing
        ' defaultArea becomes an empty string first.
        Dim target As String = RelatedAreaService.StripBuho(If(defaultArea, "")).Trim()
        Dim defaultIndex As Integer = -1
        For Each row As DataRow In summary.Rows
            ' Rows with a blank name or 비고 of 목록밖 are ignored entirely; 비고 of 0 only adds to
            ' matchedCount, and every other row is listed.
            Dim note As String = Convert.ToString(row("비고")).Trim()
            Dim areaName As String = Convert.ToString(row("영역명")).Trim()
            If areaName = "" OrElse note = "목록밖" Then Continue For
            If note = "0" Then
                matchedCount += 1
            Else
                Dim stripped = RelatedAreaService.StripBuho(areaName).Trim()
                Dim plan = Convert.ToInt32(row("계획"))
                Dim total = Convert.ToInt32(row("합계"))
                ' defaultIndex records the position the row is about to take, so if several rows
                ' strip to the same name the last one wins.
                If stripped = target Then defaultIndex = names.Count
                names.Add(stripped)
                plans.Add(plan)
                totals.Add(total)
                ' Plan 10 with total 13 gives +3, and plan 10 with total 8 gives -2.
                diffState.Weights.Add(total - plan)
            End If
        Next

        ' When every remaining row had 비고 0, the message reports how many matched and Nothing is
        ' returned.
        If names.Count = 0 Then
            EduMsg.Show(Me, "모든 영역이 기준 시수에 맞아 조정할 것이 없습니다." & vbCrLf & $"(기준과 같은 {matchedCount}개 영역은 목록에서 뺐습니다)", "관련영역 자동추가조정")
            Return Nothing
        End If

        Dim picked As List(Of String) = Nothing
        Dim hasDefault As Boolean = defaultIndex >= 0
        Using dlg As New EduXtraForm()
            ' handlers holds the grid, header panel, summary label and weights, and its methods
            ' serve as the dialog's paint, grid and select-all handlers, so they all work on this
            ' one shared state.
            handlers = New AdjustPanelHandlers(handlers)
            handlers.Weights = diffState
            dlg.Text = "관련영역 자동추가조정"
            dlg.ClientSize = New Size(700, 620)
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.Font = New Font("맑은 고딕", 10.0F)
            dlg.BackColor = Color.White
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.MinimizeBox = False
            dlg.MaximizeBox = False
            dlg.ShowInTaskbar = False

            handlers.Panel = New Panel With {.Dock = DockStyle.Top, .Height = 66}
            handlers.Subtitle = $"기준과 어긋난 {names.Count}개 영역"
            AddHandler handlers.Panel.Paint, AddressOf handlers.PaintHeader

            handlers.Grid = New DataGridView With {
                .Location = New Point(24, 84),
                .Size = New Size(652, 450),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
                .Font = New Font("맑은 고딕", 10.0F),
                .BackgroundColor = Color.White,
                .BorderStyle = BorderStyle.FixedSingle,
                .CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal,
                .GridColor = Color.FromArgb(226, 232, 240),
                .AllowUserToAddRows = False,
                .AllowUserToDeleteRows = False,
                .AllowUserToResizeRows = False,
                .AllowUserToResizeColumns = False,
                .AllowUserToOrderColumns = False,
                .RowHeadersVisible = False,
                .MultiSelect = False,
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                .EnableHeadersVisualStyles = False,
                .ColumnHeadersHeight = 34,
                .ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
                .ScrollBars = ScrollBars.Vertical}
            handlers.Grid.RowTemplate.Height = 32
            handlers.Grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(33, 37, 42)
            handlers.Grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
            handlers.Grid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            handlers.Grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            handlers.Grid.ColumnHeadersDefaultCellStyle.SelectionBackColor = Color.FromArgb(33, 37, 42)
            handlers.Grid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(214, 232, 248)
            handlers.Grid.DefaultCellStyle.SelectionForeColor = Color.FromArgb(20, 20, 20)
            handlers.Grid.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(248, 250, 252)

            Dim colChk As New DataGridViewCheckBoxColumn With {.Name = "chk", .HeaderText = "", .Width = 44, .Resizable = DataGridViewTriState.False}
            colChk.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim colName As New DataGridViewTextBoxColumn With {.Name = "영역명", .HeaderText = "관련영역", .ReadOnly = True, .AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill, .MinimumWidth = 200}
            colName.DefaultCellStyle.Padding = New Padding(6, 0, 0, 0)
            Dim colPlan As New DataGridViewTextBoxColumn With {.Name = "기준", .HeaderText = "기준", .Width = 62, .ReadOnly = True}
            colPlan.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim colTotal As New DataGridViewTextBoxColumn With {.Name = "편성", .HeaderText = "편성", .Width = 62, .ReadOnly = True}
            colTotal.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            Dim colDiff As New DataGridViewTextBoxColumn With {.Name = "차이", .HeaderText = "차이", .Width = 66, .ReadOnly = True}
            colDiff.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            colDiff.DefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            Dim colTodo As New DataGridViewTextBoxColumn With {.Name = "할일", .HeaderText = "할 일", .Width = 104, .ReadOnly = True}
            colTodo.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            colTodo.DefaultCellStyle.Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            handlers.Grid.Columns.AddRange(New DataGridViewColumn() {colChk, colName, colPlan, colTotal, colDiff, colTodo})

            For idx As Integer = 0 To names.Count - 1
                Dim diff As Integer = handlers.Weights.Weights(idx)
                ' A positive difference is shown with a + sign and becomes 제거; zero or negative
                ' becomes 추가 with the absolute value, so -2 shows as -2 and 추가 2. When the default
                ' area is listed only its row starts checked, otherwise every row starts checked.
                Dim todo As String = If(diff > 0, $"제거 {diff}", $"추가 {Math.Abs(diff)}")
                handlers.Grid.Rows.Add(New Object() {If(hasDefault, idx = defaultIndex, True), names(idx), plans(idx), totals(idx), If(diff > 0, $"+{diff}", diff.ToString()), todo})
            Next
            AddHandler handlers.Grid.CellFormatting, AddressOf handlers.FormatCell
            AddHandler handlers.Grid.CurrentCellDirtyStateChanged, AddressOf handlers.OnDirtyCheck
            If hasDefault Then
                Try
                    ' The default row is scrolled to sit two rows below the top, or at the top for
                    ' the first rows; a failure to set the scroll position is ignored.
                    handlers.Grid.FirstDisplayedScrollingRowIndex = Math.Max(0, defaultIndex - 2)
                Catch
                End Try
            End If

            Dim btnAll As New Button With {.Text = "모두 체크", .Size = New Size(96, 32), .Location = New Point(24, 552), .Font = New Font("맑은 고딕", 9.5F), .TextAlign = ContentAlignment.MiddleCenter, .FlatStyle = FlatStyle.Flat, .BackColor = Color.White, .ForeColor = Color.FromArgb(52, 73, 94)}
            Dim btnNone As New Button With {.Text = "모두 해제", .Size = New Size(96, 32), .Location = New Point(128, 552), .Font = New Font("맑은 고딕", 9.5F), .TextAlign = ContentAlignment.MiddleCenter, .FlatStyle = FlatStyle.Flat, .BackColor = Color.White, .ForeColor = Color.FromArgb(52, 73, 94)}
            btnAll.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
            btnNone.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
            Dim btnNext As New Button With {.Text = "다음 ▶", .Size = New Size(120, 40), .Location = New Point(448, 548), .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter, .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(19, 141, 117), .ForeColor = Color.White, .DialogResult = DialogResult.OK, .Cursor = Cursors.Hand}
            btnNext.FlatAppearance.BorderSize = 0
            btnNext.FlatAppearance.MouseOverBackColor = Color.FromArgb(24, 160, 133)
            Dim btnCancel As New Button With {.Text = "취소", .Size = New Size(96, 40), .Location = New Point(580, 548), .Font = New Font("맑은 고딕", 10.5F), .TextAlign = ContentAlignment.MiddleCenter, .FlatStyle = FlatStyle.Flat, .BackColor = Color.White, .ForeColor = Color.FromArgb(52, 73, 94), .DialogResult = DialogResult.Cancel, .Cursor = Cursors.Hand}
            btnCancel.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
            For Each btn As Button In New Button() {btnAll, btnNone, btnNext, btnCancel}
                RoundControl(btn, 8)
            Next

            handlers.SummaryLabel = New Label With {.AutoSize = False, .Size = New Size(200, 34), .Location = New Point(242, 551), .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold), .ForeColor = Color.FromArgb(19, 141, 117), .TextAlign = ContentAlignment.MiddleRight}
            ' OnChanged is invoked once right away, so the summary label reflects the initial
            ' check marks before the dialog opens.
            handlers.OnChanged = New VoidAction(AddressOf handlers.UpdateSummary)
            handlers.SetChecked = New ValueAction(Of Boolean)(AddressOf handlers.SetAllChecks)
            AddHandler btnAll.Click, AddressOf handlers.OnSelectAll
            AddHandler btnNone.Click, AddressOf handlers.OnDeselectAll
            AddHandler handlers.Grid.CellValueChanged, AddressOf handlers.OnCellClick
            handlers.OnChanged.Invoke()

            dlg.Controls.AddRange(New Control() {handlers.SummaryLabel, handlers.Grid, btnAll, btnNone, btnNext, btnCancel})
            ' The header panel is added after the other controls and brought to the front, so
            ' nothing is drawn over it.
            dlg.Controls.Add(handlers.Panel)
            handlers.Panel.BringToFront()
            ' Enter acts as 다음 and Esc as 취소; both buttons set DialogResult themselves, and only
            ' 다음 gives OK.
            dlg.AcceptButton = btnNext
            dlg.CancelButton = btnCancel
            ' Anything but OK, including closing the window, returns Nothing.
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return Nothing

            picked = New List(Of String)()
            For r As Integer = 0 To handlers.Grid.Rows.Count - 1
                ' The name is read from the row's own 영역명 cell, so sorting the grid does not
                ' change which area is picked. An empty check cell counts as unchecked.
                If CBool(If(handlers.Grid.Rows(r).Cells("chk").Value, False)) Then picked.Add(Convert.ToString(handlers.Grid.Rows(r).Cells("영역명").Value))
            Next
            ' Confirming with no rows checked shows a hint and returns Nothing, the same as a
            ' cancel for the caller.
            If picked.Count = 0 Then
                EduMsg.Show(Me, "조정할 영역을 표에서 체크해 주세요.", "관련영역 자동추가조정")
                Return Nothing
            End If
        End Using
        Return picked
    End Function

    ''' <summary>
    ''' Hands the result and area name straight to the service's builder and returns its text
    ''' unchanged.
    ''' </summary>
    Friend Function BuildAdjustPlanText(ByVal r As RelatedAreaService.AutoAddResult, ByVal areaName As String) As String
        Return RelatedAreaService.BuildAdjustPlanText(r, areaName)
    End Function

End Class
End Namespace
