' Builds and shows the modal AI hours-fit dialog for the 전담 timetable, and adds headless helpers
' that reload, fully sort and read back the sheet. The dialog flow computes a plan once through
' BuildJeondamAiFitPlan and fills an AssistContext with it. The context is shared through
' AiFitDialogActions, which owns the Form and the apply, close and base-fix handlers, and through
' AiAssistRunner, which holds the controls and their layout and toggle handlers. Another entry
' sorts the sheet and refreshes totals before starting the fit. A badge refresh resolves the
' server teacher id and runs a HourCheckWorker on the thread pool without waiting for it.
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' 열 인덱스 상수


    ''' <summary>
    ''' [인공지능 시수맞춤] 한 번에 — 계산·확인창·적용·자세히.
    ''' </summary>
    Private Sub RunJeondamAiSisuFitOnce()
        ' The context carries the plan from the planner to the dialog handlers and is given this
        ' form so those handlers can reach it.
        Dim ctx As New AssistContext(Nothing)
        ctx._form = Me
        JAiFit로그("Once 진입 hakki=" & hakki & " 2연속=" & If(_jai2연속.HasValue, _jai2연속.Value.ToString(), "기본"))
        J겹침재료읽기()
        ctx._requiredHours = Nothing
        Dim currentHours As Dictionary(Of String, Integer) = Nothing
        Dim afterHours As Dictionary(Of String, Integer) = Nothing
        Dim unresolved As List(Of String) = Nothing
        ctx._slots = Nothing
        ctx._cellValues = Nothing
        Try
            ' BuildJeondamAiFitPlan returns the move list and fills the hour maps, the unresolved
            ' list, the slots and the cell values through its arguments, which were cleared just
            ' above. The log line reads requiredHours and unresolved counts, so a failure there or
            ' in planning also lands in the Catch.
            ctx._moves = BuildJeondamAiFitPlan(ctx._requiredHours, currentHours, afterHours, unresolved, ctx._slots, ctx._cellValues)
            JAiFit로그("계획 moves=" & CStr(ctx._moves.Count) & " kijun=" & CStr(ctx._requiredHours.Count) & " 미해결=" & CStr(unresolved.Count))
        Catch ex As Exception
            ' On a planning error the full exception goes to the log, the user sees only the
            ' message, and no dialog is built.
            JAiFit로그("계획 오류: " & ex.ToString())
            EduMsg.Show("시수맞춤 계획 생성 오류: " & ex.Message, "인공지능 시수맞춤", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        Dim actions As New AiFitDialogActions(Nothing)
        actions.Context = ctx
        ' The Form is created before the Try so the Finally can dispose it whether building the
        ' controls, showing the dialog or a handler fails.
        actions.Dialog = New Form()
        Try
            Dim ui As New AiAssistRunner(Nothing)
            ui.Actions = actions
            ui.Actions.Dialog.Text = "인공지능 시수맞춤 (전담)"
            ui.Actions.Dialog.StartPosition = FormStartPosition.CenterParent
            ui.Actions.Dialog.Size = New Size(760, 470)
            ui.Actions.Dialog.MinimumSize = New Size(620, 400)
            ui.Actions.Dialog.Font = New Font("맑은 고딕", 9.5F)
            ui.Actions.Dialog.ShowIcon = False
            ui.Actions.Dialog.ShowInTaskbar = False
            ui.Actions.Dialog.MinimizeBox = False
            ui.Actions.Dialog.MaximizeBox = False
            ui.Actions.Dialog.BackColor = Color.White

            ' This bottom-docked panel holds the action buttons, none of which gets a Location, so
            ' OnResize is what positions them.
            ui.HeaderPanel = New Panel With {
                .Dock = DockStyle.Bottom,
                .Height = 56,
                .BackColor = Color.FromArgb(238, 243, 248)}

            ui.ApplyButton = New Button With {
                .Text = "적용",
                .Size = New Size(110, 36),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(47, 111, 180),
                .ForeColor = Color.White,
                .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Cursor = Cursors.Hand}
            ui.ApplyButton.FlatAppearance.BorderSize = 0

            ui.RightButton = New Button With {
                .Text = "닫기",
                .Size = New Size(96, 36),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.White,
                .ForeColor = Color.FromArgb(90, 90, 90),
                .Font = New Font("맑은 고딕", 9.5F),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Cursor = Cursors.Hand}
            ui.RightButton.FlatAppearance.BorderColor = Color.FromArgb(206, 212, 220)
            AddHandler ui.RightButton.Click, AddressOf ui.Actions.OnCloseClick

            ' Shown only when the planner left unresolved items; its click is wired further down
            ' to OnLayoutRequested.
            ui.AskAiButton = New Button With {
                .Text = "🤖 AI 보조로 마저 풀기",
                .Size = New Size(190, 36),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.FromArgb(46, 160, 120),
                .ForeColor = Color.White,
                .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Cursor = Cursors.Hand,
                .Visible = unresolved IsNot Nothing AndAlso unresolved.Count > 0}
            ui.AskAiButton.FlatAppearance.BorderSize = 0
            ui.ExtraButton = Nothing
            AddHandler ui.HeaderPanel.Resize, AddressOf ui.OnResize
            ui.HeaderPanel.Controls.Add(ui.ApplyButton)
            ui.HeaderPanel.Controls.Add(ui.RightButton)
            ui.HeaderPanel.Controls.Add(ui.AskAiButton)

            ui.ContentPanel = New Panel With {
                .Dock = DockStyle.Top,
                .Height = 40,
                .BackColor = Color.FromArgb(246, 249, 253)}

            ' The three states mirror the nullable _jai2연속: Indeterminate when it has no value
            ' (the grey subject default the hint explains), Checked for True, Unchecked for False.
            ' Any change goes to OnCheckChanged, and the tooltip says a change rebuilds the plan.
            ui.ContinuousCheck = New CheckBox With {
                .Text = "같은 날 2연속 허용",
                .AutoSize = True,
                .Location = New Point(18, 10),
                .Font = New Font("맑은 고딕", 9.5F),
                .ForeColor = Color.FromArgb(38, 52, 74),
                .ThreeState = True,
                .CheckState = If(Not _jai2연속.HasValue, CheckState.Indeterminate, If(_jai2연속.Value, CheckState.Checked, CheckState.Unchecked))}

            Dim hintLabel As New Label With {
                .AutoSize = True,
                .Location = New Point(190, 12),
                .Font = New Font("맑은 고딕", 9.0F),
                .ForeColor = Color.FromArgb(110, 120, 135),
                .Text = "(회색 = 과목 기본값)"}
            Dim tip As New ToolTip()
            tip.SetToolTip(ui.ContinuousCheck, "과목 기본값(전국 실측): 과학·실과 켬, 영어·체육·음악 끔. 바꾸면 계획을 다시 짭니다.")
            tip.SetToolTip(hintLabel, "과목 기본값(전국 실측): 과학·실과 켬, 영어·체육·음악 끔. 바꾸면 계획을 다시 짭니다.")
            AddHandler ui.ContinuousCheck.CheckStateChanged, AddressOf ui.OnCheckChanged

            ui.ToolButton = New Button With {
                .Text = "기본시간표 조정",
                .Size = New Size(130, 28),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.White,
                .ForeColor = Color.FromArgb(31, 90, 160),
                .Font = New Font("맑은 고딕", 9.0F),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Cursor = Cursors.Hand,
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
            ui.ToolButton.FlatAppearance.BorderColor = Color.FromArgb(150, 190, 220)
            AddHandler ui.ContentPanel.Resize, AddressOf ui.OnPanelResize
            AddHandler ui.ToolButton.Click, AddressOf ui.Actions.OnApplyBaseFixClick
            ui.ContentPanel.Controls.Add(ui.ContinuousCheck)
            ui.ContentPanel.Controls.Add(hintLabel)
            ui.ContentPanel.Controls.Add(ui.ToolButton)

            Dim statusText As String
            If ui.Actions.Context._moves.Count = 0 Then
                statusText = "이미 기준시수와 일치하거나 조정할 항목이 없습니다."
            Else
                ' The count is the total number of planned moves, so 12 moves puts 12 into {0}.
                statusText = String.Format("학기별로 {0}칸을 조정합니다(줄이기=학기말부터 · 채우기=빠진 주 곁부터). 고정·행사·공휴일·복수학반 칸은 건드리지 않습니다.", ui.Actions.Context._moves.Count)
            End If
            ' Unresolved items are appended on a new line, joined with " / ", and the label colour
            ' below switches to red in the same case.
            If unresolved IsNot Nothing AndAlso unresolved.Count > 0 Then
                statusText = statusText & vbCrLf & "미해결: " & String.Join(" / ", unresolved)
            End If

            ui.StatusLabel = New Label With {
                .Dock = DockStyle.Bottom,
                .Height = 44,
                .Text = statusText,
                .Font = New Font("맑은 고딕", 8.75F),
                .ForeColor = If(unresolved Is Nothing OrElse unresolved.Count <= 0, Color.FromArgb(90, 105, 120), Color.FromArgb(200, 60, 40)),
                .Padding = New Padding(16, 4, 12, 2)}

            ui.ResultView = New ListView With {
                .Dock = DockStyle.Fill,
                .View = View.Details,
                .FullRowSelect = True,
                .HeaderStyle = ColumnHeaderStyle.Nonclickable,
                .Font = New Font("맑은 고딕", 9.5F),
                .BorderStyle = BorderStyle.None,
                .MultiSelect = False}
            ui.ResultView.Columns.Add("과목(학반)·학기", 150)
            ui.ResultView.Columns.Add("기준시수", 90, HorizontalAlignment.Right)
            ui.ResultView.Columns.Add("현재", 90, HorizontalAlignment.Right)
            ui.ResultView.Columns.Add("차이", 90, HorizontalAlignment.Right)
            ui.ResultView.Columns.Add("맞춤 후", 100, HorizontalAlignment.Right)

            ' One row per key of requiredHours. A key missing from currentHours counts as 0
            ' current, and a key missing from afterHours, or a null afterHours, shows the current
            ' value as the after value.
            For Each pair As KeyValuePair(Of String, Integer) In ui.Actions.Context._requiredHours
                Dim current As Integer = If(currentHours.ContainsKey(pair.Key), currentHours(pair.Key), 0)
                ' diff is current minus required. With required 34, current 36 gives +2 in red,
                ' current 32 gives -2 in blue, and 0 stays uncoloured.
                Dim diff As Integer = current - pair.Value
                Dim afterValue As Integer = If(afterHours Is Nothing OrElse Not afterHours.ContainsKey(pair.Key), current, afterHours(pair.Key))
                Dim cells(4) As String
                cells(0) = pair.Key
                cells(1) = pair.Value.ToString()
                cells(2) = current.ToString()
                cells(3) = If(diff = 0, "0", If(diff > 0, "+" & CStr(diff), diff.ToString()))
                ' A check mark, coloured green below, marks rows whose after value equals the
                ' required hours.
                cells(4) = afterValue.ToString() & If(afterValue = pair.Value, " ✓", "")
                Dim item As New ListViewItem(cells)
                ' Without this the item's own style overrides the per-subitem colours set below.
                item.UseItemStyleForSubItems = False
                If diff > 0 Then
                    item.SubItems(3).ForeColor = Color.FromArgb(200, 60, 40)
                End If
                If diff < 0 Then
                    item.SubItems(3).ForeColor = Color.FromArgb(40, 90, 200)
                End If
                If afterValue = pair.Value Then
                    item.SubItems(4).ForeColor = Color.FromArgb(30, 140, 70)
                End If
                ui.ResultView.Items.Add(item)
            Next

            ui.ItemsView = New ListView With {
                .Dock = DockStyle.Fill,
                .View = View.Details,
                .FullRowSelect = True,
                .HeaderStyle = ColumnHeaderStyle.Nonclickable,
                .Font = New Font("맑은 고딕", 9.0F),
                .BorderStyle = BorderStyle.None,
                .MultiSelect = False}
            ui.ItemsView.Columns.Add("주", 56)
            ui.ItemsView.Columns.Add("요일", 52)
            ui.ItemsView.Columns.Add("교시", 56)
            ui.ItemsView.Columns.Add("변경 내용", 220)
            ui.ItemsView.Columns.Add("왜", 300)

            For Each mv As AiFitMove In ui.Actions.Context._moves
                ' A move either fills an empty cell (After is non-empty) or clears one (After is
                ' empty, so Before is shown). A null Why shows as blank.
                Dim change As String = If(mv.After <> "", String.Format("(빈칸) → {0}", mv.After), String.Format("{0} → (지움)", mv.Before))
                ui.ItemsView.Items.Add(New ListViewItem(New String() {mv.Week, mv.DayName, CStr(mv.Period) & "교시", change, If(mv.Why, "")}))
            Next

            Dim moveHeader As New Label With {
                .Dock = DockStyle.Top,
                .Height = 30,
                .Text = "  변경할 칸 (빠진 주 곁부터)",
                .Font = New Font("맑은 고딕", 9.5F),
                .ForeColor = Color.White,
                .BackColor = Color.FromArgb(47, 111, 180),
                .TextAlign = ContentAlignment.MiddleLeft}
            Dim summaryHeader As New Label With {
                .Dock = DockStyle.Top,
                .Height = 30,
                .Text = "  학반별 시수 — 학기별 (기준 · 현재 · 맞춤 후)",
                .Font = New Font("맑은 고딕", 9.5F),
                .ForeColor = Color.White,
                .BackColor = Color.FromArgb(47, 111, 180),
                .TextAlign = ContentAlignment.MiddleLeft}

            ' Hidden until OnToggleDetails shows it. ItemsView is added before moveHeader because
            ' WinForms docks the last-added control first, so the header takes the top and the
            ' list fills the rest.
            ui.DetailsPanel = New Panel With {
                .Dock = DockStyle.Bottom,
                .Height = 280,
                .Visible = False}
            ui.DetailsPanel.Controls.Add(ui.ItemsView)
            ui.DetailsPanel.Controls.Add(moveHeader)

            ui.ToggleDetailsButton = New Button With {
                .Text = "자세히 ▾",
                .Size = New Size(96, 36),
                .FlatStyle = FlatStyle.Flat,
                .BackColor = Color.White,
                .ForeColor = Color.FromArgb(60, 80, 110),
                .Font = New Font("맑은 고딕", 9.5F),
                .TextAlign = ContentAlignment.MiddleCenter,
                .Cursor = Cursors.Hand}
            ui.ToggleDetailsButton.FlatAppearance.BorderColor = Color.FromArgb(206, 212, 220)
            AddHandler ui.ToggleDetailsButton.Click, AddressOf ui.OnToggleDetails
            ' ExtraButton, left Nothing earlier, now refers to the toggle button that is added to
            ' the bottom panel with the other buttons.
            ui.ExtraButton = ui.ToggleDetailsButton
            ui.HeaderPanel.Controls.Add(ui.ToggleDetailsButton)
            AddHandler ui.AskAiButton.Click, AddressOf ui.OnLayoutRequested

            ' With no moves the apply button is disabled, though OnBackupAndApply is still
            ' attached.
            If ui.Actions.Context._moves.Count = 0 Then
                ui.ApplyButton.Enabled = False
            End If
            AddHandler ui.ApplyButton.Click, AddressOf ui.Actions.OnBackupAndApply

            ' Add order sets docking: HeaderPanel (added last) takes the outer bottom, then
            ' StatusLabel above it, ContentPanel at the top, summaryHeader under it, DetailsPanel
            ' above the status, and ResultView, added first, fills what remains.
            ui.Actions.Dialog.Controls.Add(ui.ResultView)
            ui.Actions.Dialog.Controls.Add(ui.DetailsPanel)
            ui.Actions.Dialog.Controls.Add(summaryHeader)
            ui.Actions.Dialog.Controls.Add(ui.ContentPanel)
            ui.Actions.Dialog.Controls.Add(ui.StatusLabel)
            ui.Actions.Dialog.Controls.Add(ui.HeaderPanel)

            ' When EASYEDU_AIFIT is exactly "1", the dialog's Shown event and a 1500 ms timer
            ' drive AutoRunController, whose snapshot saver is the dialog's CaptureDialogTo.
            If Environment.GetEnvironmentVariable("EASYEDU_AIFIT") = "1" Then
                Dim auto As New AutoRunController(Nothing)
                auto._runner = ui
                auto._shownTimer = New System.Windows.Forms.Timer With {.Interval = 1500}
                auto._snapshotSaver = AddressOf auto._runner.Actions.CaptureDialogTo
                AddHandler auto._runner.Actions.Dialog.Shown, AddressOf auto.OnShown
                AddHandler auto._shownTimer.Tick, AddressOf auto.OnCaptureTimerTick
            End If

            JAiFit로그("ShowDialog 직전")
            ' Modal with this form as owner. After it closes, the rebuild and base-fix flags are
            ' logged as the dialog left them.
            ui.Actions.Dialog.ShowDialog(Me)
            JAiFit로그("ShowDialog 끝 재계획=" & CStr(_jaiWantRebuild) & " 기본시간표=" & CStr(_jaiWantBaseFix))
        Finally
            ' Runs even when an exception escapes the Try, since there is no Catch here and the
            ' exception still propagates to the caller.
            If actions.Dialog IsNot Nothing Then
                actions.Dialog.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Stops first if BlockIfRestoreView reports a block. It then runs the full sort, the hours
    ''' summary and the fit in that order, and any exception in the chain becomes a warning box.
    ''' </summary>
    Public Sub Run전담기본시간표AI연쇄()
        Try
            If BlockIfRestoreView() Then Exit Sub
            RunFullSort(False, False)
            UpdateHoursSummary()
            RunJeondamAiSisuFit()
        Catch ex As Exception
            EduMsg.Show("이어가기 중 문제가 생겼습니다: " & ex.Message, "인공지능 시수맞춤", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>배지(시간표 만들기/수정 아이콘) 갱신 — fire-and-forget.</summary>
    Private Sub J배지갱신Async()
        ' The worker keeps a reference to this form and is filled here, then run on the thread
        ' pool without being awaited, so this method returns at once.
        Dim worker As New HourCheckWorker(Nothing)
        worker._ownerForm = Me
        Dim teacher As String = If(teacherName, "")
        ' Nothing happens without a teacher name or when the server API is off.
        If teacher = "" OrElse Not EduApiClient.UseServerApi() Then Exit Sub
        _배지교사 = teacher
        worker._fitTrack = ""
        Try
            ' A lookup that throws leaves _fitTrack empty, and the check below then stops the
            ' refresh.
            worker._fitTrack = ResolveServerTeacherId(teacher)
        Catch ex As Exception
        End Try
        If String.IsNullOrEmpty(worker._fitTrack) Then Exit Sub
        worker._fitClass = If(AppSettings.gSchool, "").Trim()
        ' A school name without the suffix gets it appended, so "한빛" becomes "한빛초등학교". An empty
        ' school name stays empty.
        If worker._fitClass <> "" AndAlso Not worker._fitClass.EndsWith("초등학교") Then worker._fitClass = worker._fitClass & "초등학교"
        worker._fitYear = If(AppSettings.gCity, "")
        worker._fitTeacher = tyear
        ' Task.Run on the worker's RunHourCheck, so the worker runs off the UI thread.
        Task.Run(New Action(AddressOf worker.RunHourCheck))
    End Sub

    ''' <summary>
    ''' Reloads and fully sorts, then returns the per-semester counts that JAiFit학기별집계 computes from
    ''' the active sheet.
    ''' </summary>
    Public Function HeadlessFullSortSemCounts() As Dictionary(Of String, Integer)
        LoadData()
        RunFullSort(False, False)
        Dim sheet As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
        ' The value JAiFit학기별집계 returns through extra is discarded.
        Dim extra As Integer = 0
        Return JAiFit학기별집계(sheet, extra)
    End Function

    ''' <summary>
    ''' Reloads and fully sorts, then returns one "yyyyMMdd|day|period|text|tag" line per non-empty
    ''' timetable cell of the active sheet.
    ''' </summary>
    Public Function HeadlessFullSortCells() As List(Of String)
        Dim result As New List(Of String)()
        LoadData()
        RunFullSort(False, False)
        Dim sheet As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
        Dim baseYear As Integer = 0
        Integer.TryParse(tyear, baseYear)
        ' A tyear that does not parse falls back to the current year.
        If baseYear = 0 Then baseYear = DateTime.Now.Year
        ' Rows start at index 2, and summary and second-semester separator rows are skipped.
        For r As Integer = 2 To sheet.RowCount - 1
            Dim rowTag As String = If(sheet.Cells(r, 0).Tag, "").ToString()
            If rowTag = "summary" OrElse rowTag = "sem2_separator" Then
                Continue For
            End If
            Dim dateText As String = SafeGetText(sheet, r, 1).Trim()
            Dim dashPos As Integer = dateText.IndexOf("-"c)
            If Not (dashPos > 0) Then
                Continue For
            End If
            ' Only the part before the first dash is used. Spaces are removed, a trailing dot is
            ' trimmed, and the rest is split on dots: "3. 4.-3. 8." gives "3.4", then month 3 and
            ' day 4.
            Dim parts() As String = dateText.Substring(0, dashPos).Replace(" ", "").TrimEnd("."c).Split("."c)
            If parts.Length < 2 Then
                Continue For
            End If
            Dim monthValue As Integer = 0
            Dim dayValue As Integer = 0
            If Not Integer.TryParse(parts(0), monthValue) OrElse Not Integer.TryParse(parts(1), dayValue) Then
                Continue For
            End If
            ' Months 1 and 2 belong to the following calendar year, so month 2 with base year Y
            ' becomes Y+1. Other months stay in Y.
            Dim rowYear As Integer = If(monthValue <= 2, baseYear + 1, baseYear)
            Dim monday As DateTime
            Try
                ' An impossible month or day makes the constructor throw, and that row is skipped.
                monday = New DateTime(rowYear, monthValue, dayValue)
            Catch ex As Exception
                Continue For
            End Try
            ' offset is DayOfWeek minus 1: Monday gives 0, Thursday gives 3 and is moved back
            ' three days, Sunday gives -1 and Saturday gives 5, and both are left as they are.
            Dim offset As Integer = CInt(monday.DayOfWeek) - 1
            If offset > 0 AndAlso Not (offset > 4) Then monday = monday.AddDays(-offset)
            For d As Integer = 0 To 4
                For p As Integer = 0 To 9
                    ' Each day has ten period columns starting at dayCols(d). Columns past the
                    ' sheet or at or beyond COL_BIGO are skipped.
                    Dim col As Integer = dayCols(d) + p
                    If col >= sheet.ColumnCount OrElse Not (col < COL_BIGO) Then
                        Continue For
                    End If
                    ' Line feeds become "^" and carriage returns are dropped so each cell stays on
                    ' one output line.
                    Dim cellText As String = SafeGetText(sheet, r, col).Trim().Replace(vbLf, "^").Replace(vbCr, "")
                    Dim cellTag As String = If(sheet.Cells(r, col).Tag, "").ToString()
                    If cellText = "" AndAlso cellTag = "" Then
                        Continue For
                    End If
                    ' The date is the row's Monday plus d days, the day field is the 0-based d,
                    ' and the period is 1-based, so d=2 and p=0 on a Monday row give the Wednesday
                    ' date, "2" and "1".
                    result.Add(monday.AddDays(d).ToString("yyyyMMdd") & "|" & CStr(d) & "|" & CStr(p + 1) & "|" & cellText & "|" & cellTag)
                Next
            Next
        Next
        Return result
    End Function
End Class
End Namespace
