' Adds the automatic-assignment toolbar to the teacher pool form and runs the flows behind it.
' BuildAI배정Bar creates its buttons once and attaches them to midBar, or to headerPanel when midBar
' is Nothing. MoveButtonsToMidBar gathers the Designer buttons into the same strip, and
' LayoutMidBar computes every position. Auto-assign loads the per-grade class map into
' _classMapCache and snapshots the grid. It then opens a pick dialog that previews candidates
' through 미리그리기, and ApplyAIResult saves the chosen plan as the selected and canonical plan. The
' spoken-correction path sends the user's words and a text summary of the grid to
' EduApiClient.AiTalk207, then branches on the reply's "kind" field.
Imports System.Text
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    Private Const COL_ROOM As Integer = 12
    Private Const COL_AVG As Integer = 80

    ''' <summary>
    ''' Strip that hosts the buttons; while it is Nothing, BuildAI배정Bar falls back to headerPanel,
    ''' and MoveButtonsToMidBar and LayoutMidBar return without doing anything.
    ''' </summary>
    Private midBar As Panel
    Private _lblJeongbon As Label
    Private _lbl배정안 As Label
    ''' <summary>
    ''' Per-grade class count, loaded lazily from JeondamHoursCalc.학급수맵 and shared by OnAI배정, 현배정요약
    ''' and 수정안검산; a Nothing result leaves it unset so the next call retries, but an empty map is
    ''' cached and keeps OnAI배정 warning.
    ''' </summary>
    Private _classMapCache As Dictionary(Of Integer, Integer)

#Region "  AI 배정 버튼 — '자동 배정'"

    Private btnAIFit As Button
    Private btnBigyo As Button
    Private btnReset207 As Button
    Private btnPull1학기 As Button
    Private chkLow학년 As CheckBox
    Private progressAI As ProgressBar
    Private lblAIDone As Label   '완료 문장 — 자동 소멸(타이머 8초)
    ''' <summary>
    ''' Created on the first ShowAIDone and reused afterwards, so only one Tick handler is ever
    ''' attached.
    ''' </summary>
    Private _aiDoneTimer As Timer

    ''' <summary> 자동 배정 버튼들 생성. 띠(midBar)가 있으면 거기에, 없으면 headerPanel에 둡니다. </summary>
    Private Sub BuildAI배정Bar()
        Try
            ' Makes the method idempotent: without this guard a second call would add duplicate
            ' buttons and a second Click handler to each.
            If btnAIFit IsNot Nothing Then Return

            ' ── 🤖 자동 배정: 보라색 둥근 버튼 ──
            btnAIFit = New Button With {
                .Text = "🤖  자동 배정", .Size = New Size(150, 40),
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(124, 82, 210),
                .ForeColor = Color.White, .Cursor = Cursors.Hand,
                .Font = New Font("맑은 고딕", 11, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter}
            btnAIFit.FlatAppearance.BorderSize = 0
            ' The button is clipped to a rounded region that is re-clipped on every resize, so
            ' later SetBounds calls in LayoutMidBar keep the corners.
            RoundButton(btnAIFit, 10)
            AddHandler btnAIFit.Click, AddressOf OnAI배정
            ' 간결한 버튼 문구 → 기준은 마우스를 올리면 보이는 칸(ToolTip)으로. 20초 머묾.
            Try
                ' AutoPopDelay of 20000 ms keeps the tip up for 20 seconds; a failure here is
                ' swallowed so the button is still attached below.
                Dim tip As New ToolTip With {.AutoPopDelay = 20000, .InitialDelay = 300, .ReshowDelay = 100}
                tip.SetToolTip(btnAIFit, AI배정기준글())
            Catch
            End Try

            ' 붙이기 자리 = 입력창(상단 띠). 없으면 headerPanel.
            Dim 붙일자리 As Control = If(midBar IsNot Nothing, CType(midBar, Control),
                                     CType(headerPanel, Control))

            ' 자동 배정
            붙일자리.Controls.Add(btnAIFit) : btnAIFit.BringToFront()

            ' ── 비교과(녹색) ──
            btnBigyo = New Button With {
                .Text = "비교과", .Size = New Size(96, 40),
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(76, 140, 87),
                .ForeColor = Color.White, .Cursor = Cursors.Hand,
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter}
            btnBigyo.FlatAppearance.BorderSize = 0
            RoundButton(btnBigyo, 10)
            AddHandler btnBigyo.Click, AddressOf OpenBigyoTimePlanWindow
            붙일자리.Controls.Add(btnBigyo) : btnBigyo.BringToFront()

            ' 초기화
            btnReset207 = New Button With {
                .Text = "초기화", .Size = New Size(96, 40),
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.White,
                .ForeColor = Color.FromArgb(192, 57, 43),  ' 빨강 강조
                .Cursor = Cursors.Hand,
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter}
            btnReset207.FlatAppearance.BorderSize = 2
            btnReset207.FlatAppearance.BorderColor = Color.FromArgb(192, 57, 43)
            AddHandler btnReset207.Click, AddressOf ShowResetDialog
            붙일자리.Controls.Add(btnReset207) : btnReset207.BringToFront()

            ' ── 1학기 자료 불러오기 — 처음엔 숨김 ──
            btnPull1학기 = New Button With {
                .Text = "1학기 자료 불러오기", .Size = New Size(150, 40), .Visible = False,
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(180, 120, 40),
                .ForeColor = Color.White, .Cursor = Cursors.Hand,
                .Font = New Font("맑은 고딕", 9.5, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter}
            ' Starts hidden, and LayoutMidBar reserves room for it only while Visible is True, so
            ' whatever shows it has to run LayoutMidBar again to make space.
            btnPull1학기.FlatAppearance.BorderSize = 0
            RoundButton(btnPull1학기, 10)
            AddHandler btnPull1학기.Click, AddressOf ConfirmLoadSemester1Allocation
            붙일자리.Controls.Add(btnPull1학기) : btnPull1학기.BringToFront()

        Catch
        End Try
    End Sub

    ''' <summary> Designer가 둔 버튼들을 입력창 띠(midBar)로 옮기고 모양을 맞춘 뒤 배치. </summary>
    Private Sub MoveButtonsToMidBar()
        Try
            If midBar Is Nothing Then Return
            ' Adding a control to midBar.Controls takes it out of its Designer parent, since a
            ' WinForms control has a single parent; BringToFront keeps it above the strip's other
            ' children.
            For Each c As Control In {btnRoster, btnMoveUp, btnMoveDown, btnSave, btnLastYear}
                If c IsNot Nothing Then midBar.Controls.Add(c) : c.BringToFront()
            Next
            If chkLow학년 IsNot Nothing Then chkLow학년.Visible = False
            Try : lblNote.Visible = False : Catch : End Try
            ' Designer 버튼 — 평면·외곽선 없는 둥근 사각. 색·글자색은 Designer 선언 그대로 보존.
            For Each a In {btnRoster, btnMoveUp, btnMoveDown, btnSave, btnLastYear}
                ' TryCast skips any entry that is not a Button, so Nothing entries are passed over
                ' here too.
                Dim b As Button = TryCast(a, Button)
                If b Is Nothing Then Continue For
                b.FlatStyle = FlatStyle.Flat
                b.FlatAppearance.BorderSize = 0
                b.Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)
                b.Cursor = Cursors.Hand
                RoundButton(b, 10)
            Next
            ' Runs after fonts and regions are set, so every button gets its final bounds in one
            ' pass.
            LayoutMidBar()
        Catch
        End Try
    End Sub

    ''' <summary> 상단 띠 좌표 계산. 왼쪽 버튼은 순서대로, 저장·초기화는 띠의 우측 끝 기준으로 배치. </summary>
    Private Sub LayoutMidBar()
        Try
            If midBar Is Nothing Then Return
            Dim by As Integer = 10
            ' ── 왼쪽: 버튼 ───────────────────────────────────
            Dim x As Integer = 12
            ' Each placed control advances x by its width plus a gap, so a control that is Nothing
            ' takes no space and everything after it shifts left; here 12 plus 230 gives 242.
            If btnRoster IsNot Nothing Then btnRoster.SetBounds(x, by, 216, 40) : x += 230

            ' 안 1~3
            x += 10
            If _lbl배정안 IsNot Nothing Then _lbl배정안.SetBounds(x, by + 9, 44, 20) : x += 48
            ' Left edge of plan button 1, reused to put _lblJeongbon at by+36 just under the 40 px
            ' row; with the roster and label present, x is 252 for the label, 300 here, buttons
            ' sit at 300, 352 and 404, and btnAIFit starts at 470.
            Dim b안x0 As Integer = x  ' 정본 라벨 정렬용(안1 좌측 기준)
            For i As Integer = 1 To 3
                If btn안(i) IsNot Nothing Then btn안(i).SetBounds(x, by + 4, 48, 30) : x += 52
            Next
            If _lblJeongbon IsNot Nothing Then _lblJeongbon.SetBounds(b안x0, by + 36, 240, 16)
            x += 14

            ' 핵심 버튼(고정 폭) — 자동배정 / 비교과
            If btnAIFit IsNot Nothing Then btnAIFit.SetBounds(x, by, 150, 40) : x += 162
            If btnBigyo IsNot Nothing Then btnBigyo.SetBounds(x, by, 96, 40) : x += 108

            ' 1학기 불러오기(표시 시에만) · 작년 버튼
            If btnPull1학기 IsNot Nothing AndAlso btnPull1학기.Visible Then btnPull1학기.SetBounds(x, by, 150, 40) : x += 162
            If btnLastYear IsNot Nothing Then btnLastYear.SetBounds(x, by, 180, 40) : x += 192

            ' 이동 ▲/▼
            If btnMoveUp IsNot Nothing Then btnMoveUp.SetBounds(x, by, 90, 40) : x += 94
            If btnMoveDown IsNot Nothing Then btnMoveDown.SetBounds(x, by, 90, 40) : x += 94

            ' ── 우측: 저장 / 초기화 ───────────────────
            If btnSave IsNot Nothing Then btnSave.SetBounds(midBar.ClientSize.Width - 128 - 14, by, 128, 40)
            ' Reset sits just left of Save with a 12 px gap. For example, at width 1200
            ' Save starts at 1058 and Reset spans 950 to 1046.
            If btnReset207 IsNot Nothing Then btnReset207.SetBounds(midBar.ClientSize.Width - 128 - 14 - 96 - 12, by, 96, 40)
        Catch
        End Try
    End Sub

    ''' <summary> 버튼 둥근 모서리 — 크기가 바뀔 때마다 Region을 다시 잡음. </summary>
    Private Shared Sub RoundButton(btn As Button, radius As Integer)
        Dim apply As UiCallback =
            Sub()
                ' A button of 2 px or less has no room for corners; the Resize handler reshapes it
                ' once it grows.
                If btn.Width <= 2 OrElse btn.Height <= 2 Then Return
                ' d is the corner arc diameter; four 90° arcs run clockwise from top-left, and
                ' GraphicsPath joins them with straight edges, so a 150x40 button with radius 10
                ' gets 20x20 corner boxes.
                Dim d As Integer = radius * 2
                Using bgPath As New Drawing2D.GraphicsPath()
                bgPath.AddArc(0, 0, d, d, 180, 90)
                bgPath.AddArc(btn.Width - d, 0, d, d, 270, 90)
                bgPath.AddArc(btn.Width - d, btn.Height - d, d, d, 0, 90)
                bgPath.AddArc(0, btn.Height - d, d, d, 90, 90)
                bgPath.CloseFigure()
                ' Each resize builds a new Region, so the replaced one is disposed after the swap
                ' rather than before, keeping the button clipped throughout.
                Dim oldRegion As Region = btn.Region
                btn.Region = New Region(bgPath)
                If oldRegion IsNot Nothing Then oldRegion.Dispose()
                End Using
            End Sub
        ' Shapes once now and again on every Resize; the handler captures btn and radius and is
        ' never removed, so calling this twice on one button attaches two handlers.
        apply() : AddHandler btn.Resize, Sub(sender, e) apply()
    End Sub

    ''' <summary> 자동 배정 — 후보 안 고르기 창을 띄우고, 고른 안을 본표에 적용. </summary>
    Private Sub OnAI배정(sender As Object, e As EventArgs)
        ' Returns silently while _aiRunning is True.
        If _aiRunning Then Return
        Try
            ' The class map is needed both by the pick dialog and by the deviation result, so a
            ' missing or empty map stops here with a server warning.
            If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()
            Dim cm = _classMapCache
            If cm Is Nothing OrElse cm.Count = 0 Then
                EduMsg.Show("학급수 정보를 불러오지 못했습니다(서버). 잠시 후 다시 시도하세요.", "AI 배정",
                            MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' Snapshot taken before the dialog opens; the restore callback redraws from it,
            ' returning the grid to its pre-dialog state after previews.
            Dim teachers = SnapshotFromGrid()
            If teachers.Count = 0 Then
                EduMsg.Show("전담교사 명단이 비어 있습니다. [학반/전담/비교과]에서 먼저 등록하세요.", "AI 배정",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Using pick As New JeondamAIPickForm(teachers, cm)
                ' The dialog previews candidates by redrawing the main grid through these
                ' callbacks; nothing is saved until a result comes back with OK.
                pick.본표미리그리기 = Sub(res) 미리그리기(res)
                pick.본표복원 = Sub() 미리그리기(teachers)
                If pick.ShowDialog(Me) <> DialogResult.OK OrElse pick.결과교사들 Is Nothing Then Return

                ' Save happens before the notice and the special-room suggestion, so a save
                ' failure jumps to the Catch and neither of them runs.
                Dim gap = ApplyAIResult(pick.결과교사들, cm)
                ShowAIDone(gap)
                특별실자동제안()  ' AI 배정 직후 특별실 제안
            End Using
        Catch ex As Exception
            EduMsg.Show("자동 배정 오류: " & ex.Message, "자동 배정",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary> 자동 배정 중 버튼·입력 잠금/해제 + 한 줄 진행 바 표시. </summary>
    Private Sub SetAIBusy(busy As Boolean)
        Try
            If btnAIFit IsNot Nothing Then
                btnAIFit.Enabled = Not busy
                btnAIFit.Text = If(busy, "⏳ 배정 중…", "🤖  자동 배정")
            End If
            ' Save and move are locked together with auto-assign so the grid cannot be saved or
            ' reordered mid-run.
            If btnSave IsNot Nothing Then btnSave.Enabled = Not busy
            If btnMoveUp IsNot Nothing Then btnMoveUp.Enabled = Not busy
            If btnMoveDown IsNot Nothing Then btnMoveDown.Enabled = Not busy
            For i As Integer = 1 To 3
                If btn안(i) IsNot Nothing Then btn안(i).Enabled = Not busy
            Next
            If progressAI IsNot Nothing Then progressAI.Visible = busy
            ' Hides the previous completion notice when a run starts so an old deviation is not
            ' shown alongside the busy state.
            If busy AndAlso lblAIDone IsNot Nothing Then lblAIDone.Visible = False
            Me.Cursor = If(busy, Cursors.WaitCursor, Cursors.Default)
            ' Pumps pending messages so the disabled buttons, progress bar and wait cursor paint
            ' before the caller starts its synchronous work.
            System.Windows.Forms.Application.DoEvents()  ' 바 즉시 반영
        Catch
        End Try
    End Sub

    ''' <summary> 완료 문장 노출 — 자동 소멸(타이머 8초). </summary>
    Private Sub ShowAIDone(gap As Double)
        Try
            If lblAIDone Is Nothing Then Return
            ' The deviation is shown with one decimal, e.g. 1.26 is shown as "1.3".
            lblAIDone.Text = "✅  자동 배정 완료 — 담임 실수업시수 편차 " & gap.ToString("0.0") & "  (목표 ±2 → 학년 고르게)"
            lblAIDone.Visible = True
            If _aiDoneTimer Is Nothing Then
                _aiDoneTimer = New Timer With {.Interval = 8000}
                AddHandler _aiDoneTimer.Tick, AddressOf HideAiDoneNotice
            End If
            ' Stop then Start restarts the countdown, so each completion gets a full 8 seconds
            ' before HideAiDoneNotice runs.
            _aiDoneTimer.Stop() : _aiDoneTimer.Start()
        Catch
        End Try
    End Sub

    ''' <summary> 후보 안을 본표에 미리 그림 — 즉시 저장 없음. </summary>
    Private Sub 미리그리기(teachers As List(Of JeondamHoursCalc.TeacherAlloc))
        ' Only slots present in the list are touched; entries for other slots in _banHours and
        ' _subjHours are left as they were.
        For Each t In teachers
            ' Slot is the dictionary key, so an entry without one cannot be placed and is skipped.
            If String.IsNullOrEmpty(t.Slot) Then Continue For
            ' BanMap is replaced when it is non-empty, and an empty map removes the slot from
            ' _banHours. An empty HoursMap likewise removes the slot from _subjHours.
            If t.BanMap IsNot Nothing AndAlso t.BanMap.Count > 0 Then
                _banHours(t.Slot) = t.BanMap
            ElseIf _banHours.ContainsKey(t.Slot) Then
                _banHours.Remove(t.Slot)
            End If
            If t.HoursMap IsNot Nothing AndAlso t.HoursMap.Count > 0 Then
                _subjHours(t.Slot) = t.HoursMap
            ElseIf _subjHours.ContainsKey(t.Slot) Then
                _subjHours.Remove(t.Slot)
            End If
        Next
        ' Rows and the result panel are rebuilt once, after every slot has been updated, so the
        ' grid reflects the whole list together.
        RebuildAllRowsFromSubjHours()
        UpdateResultPanel()
    End Sub

    ''' <summary> AI 배정 결과를 본표에 적용하고 현재 안으로 저장·정본 지정. 담임 실수업 편차를 돌려줌. </summary>
    Private Function ApplyAIResult(teachers As List(Of JeondamHoursCalc.TeacherAlloc),
                                   cm As Dictionary(Of Integer, Integer)) As Double
        미리그리기(teachers)
        Try
            ' Save the grid snapshot taken after the redraw, so the stored plan matches what the
            ' grid shows. A save failure is passed on to the caller, which reports it.
            JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
            ' Marking the plan canonical only after Save succeeds means a failed save never
            ' promotes an unsaved plan.
            JeondamPlanStore.Set정본안(_sel안)
        Catch
            Throw
        End Try
        UpdateSelAnLook()
        ' The deviation comes from the teachers passed in, not from the saved grid snapshot.
        Return JeondamHoursCalc.담임실수업편차(teachers, cm)
    End Function

    ''' <summary> 자동 배정 버튼의 툴팁 문구. </summary>
    Private Function AI배정기준글() As String
        Return "학년 편차가 가장 적은 안을 찾습니다. 누를 때마다 다른 안이 나옵니다."
    End Function

    ''' <summary> 지금 본표의 배정을 AI에 보낼 요약 문장으로 만듦. </summary>
    Private Function 현배정요약() As String
        Dim sb As New StringBuilder
        Try
            '학년별 학급수
            If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()
            Dim cm = _classMapCache
            sb.Append("학급수: ")
            ' All six grades are always listed, with 0 for a grade missing from the map.
            For g As Integer = 1 To 6
                sb.Append($"{g}학년={If(cm IsNot Nothing AndAlso cm.ContainsKey(g), cm(g), 0)}반 ")
            Next
            sb.AppendLine()
            '교사별 배정(학년×시수)
            Dim teachers = SnapshotFromGrid()
            '교사 이름 목록 — AI가 이 표기 그대로만 쓰게 함
            Dim names As New List(Of String)
            ' Slot names are listed verbatim because 수정안검산 later matches teacher names by exact
            ' string equality.
            For Each t In teachers : names.Add(t.Slot) : Next
            sb.AppendLine("교사 이름(반드시 이 표기 그대로): " & String.Join(", ", names))
            For Each t In teachers
                sb.Append($"{t.Slot} 목표={t.Target}시간 : ")
                Dim parts As New List(Of String)
                ' Each triple is written as Item1, then Item2 as the grade, then Item3 as hours
                ' per class.
                For Each tri In t.GetHourTriples()
                    parts.Add($"{tri.Item1} {tri.Item2}학년 {tri.Item3}시간/반")
                Next
                sb.AppendLine(If(parts.Count > 0, String.Join(", ", parts), "(배정 없음)"))
            Next
            '학년별 담임 실수업시수(편차 기준)
            If cm IsNot Nothing AndAlso cm.Count > 0 Then
                Dim gap = JeondamHoursCalc.담임실수업편차(teachers, cm)
                Dim per = JeondamHoursCalc.담임실수업맵(teachers)
                sb.Append("학년별 담임 실수업: ")
                For g As Integer = 1 To 6
                    ' Only grades with at least one class are printed, so grades without classes
                    ' do not skew the listed values.
                    If cm.ContainsKey(g) AndAlso cm(g) > 0 Then
                        sb.Append($"{g}학년={per(g).ToString("0.0")} ")
                    End If
                Next
                sb.AppendLine($"(편차 {gap.ToString("0.0")})")
            End If
        Catch ex As Exception
            ' The failure note is appended to whatever was already built, so a partial summary is
            ' still returned.
            sb.AppendLine("(요약 실패: " & ex.Message & ")")
        End Try
        Return sb.ToString()
    End Function

    ''' <summary> AI 수정안 방어 검산 — 명부 실존·학년·시수·반수 범위. 문제점 목록 반환(빈 문자열=이상 없음). </summary>
    Private Function 수정안검산(edits As List(Of Tuple(Of String, String, Integer, Integer, Integer))) As String
        ' Each problem is one line; the lines are joined with CRLF, and an empty string means
        ' every edit passed.
        Dim issues As New List(Of String)
        Dim teachers = SnapshotFromGrid()
        If _classMapCache Is Nothing Then
            ' A load failure is swallowed, and then the class-number check compares against 0 for
            ' every grade.
            Try : _classMapCache = JeondamHoursCalc.학급수맵() : Catch : End Try
        End If
        For Each ed In edits
            Dim t = teachers.FirstOrDefault(Function(x) x.Slot = ed.Item1)
            ' An unknown teacher skips the remaining checks for that edit, so it produces only
            ' this one line.
            If t Is Nothing Then issues.Add("명부에 없는 교사: " & ed.Item1) : Continue For
            If ed.Item3 < 1 OrElse ed.Item3 > 6 Then issues.Add(ed.Item1 & ": 학년이 이상함(" & ed.Item3 & ")")
            If ed.Item5 < 0 OrElse ed.Item5 > 10 Then issues.Add(ed.Item1 & ": 시수가 이상함(" & ed.Item5 & ")")
            ' Class number is checked only when positive, e.g. grade 3 with 4 classes accepts 1 to
            ' 4 and flags 5; hours must lie in 0 to 10 inclusive.
            If ed.Item4 > 0 Then
                Dim n As Integer = If(_classMapCache IsNot Nothing AndAlso _classMapCache.ContainsKey(ed.Item3), _classMapCache(ed.Item3), 0)
                If ed.Item4 > n Then issues.Add(ed.Item1 & ": " & ed.Item3 & "학년에 " & ed.Item4 & "반이 없음(반수 " & n & ")")
            End If
        Next
        Return String.Join(vbCrLf, issues)
    End Function

    Private Sub OnAITalk207(sender As Object, e As EventArgs)
        ' 'AI에게 말로 교정' — 사용자 말을 받아 AI에 보내고 답을 보여 줌.
        Dim 말 As String = ""
        ' The dialog is built in code; its controls are disposed with it, which is why the OK
        ' handler copies the text into 말 before closing.
        Using dlg As New Form
            dlg.Text = "AI에게 말로 교정"
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.ClientSize = New Size(640, 250)
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.MinimizeBox = False : dlg.MaximizeBox = False
            dlg.Font = New Font("맑은 고딕", 9.5)
            Dim lb As New Label With {
                .Dock = DockStyle.Top, .Height = 66,
                .Padding = New Padding(14, 10, 14, 2), .ForeColor = Color.FromArgb(80, 95, 110),
                .Text = "자동맞춤이 못 하는 것을 말로 시켜 보세요." & vbCrLf &
                        "  A교사는 그대로 두고 나머지만 다시 · 3반만 2시간으로 · 신규라 저학년 주자" & vbCrLf &
                        "  체육은 한 사람이 다 맡게 · 편차가 왜 이래?"}
            Dim tb As New TextBox With {
                .Multiline = True, .Dock = DockStyle.Fill, .Font = New Font("맑은 고딕", 11),
                .ScrollBars = ScrollBars.Vertical}
            Dim pnlBtn As New Panel With {.Dock = DockStyle.Bottom, .Height = 50, .BackColor = Color.White}
            Dim bOk As New Button With {.Text = "보내기", .Size = New Size(110, 34),
                .Location = New Point(dlg.ClientSize.Width - 240, 8),
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(90, 62, 160), .ForeColor = Color.White,
                .TextAlign = ContentAlignment.MiddleCenter}
            Dim bCancel As New Button With {.Text = "취소", .Size = New Size(100, 34),
                .Location = New Point(dlg.ClientSize.Width - 120, 8),
                .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(120, 130, 140), .ForeColor = Color.White,
                .TextAlign = ContentAlignment.MiddleCenter}
            bOk.FlatAppearance.BorderSize = 0 : bCancel.FlatAppearance.BorderSize = 0
            ' Setting DialogResult on a modal form closes it and makes ShowDialog return that
            ' value.
            AddHandler bOk.Click, Sub(s, ev)
                                      말 = tb.Text
                                      dlg.DialogResult = DialogResult.OK
                                  End Sub
            AddHandler bCancel.Click, Sub(s, ev) dlg.DialogResult = DialogResult.Cancel
            pnlBtn.Controls.AddRange(New Control() {bOk, bCancel})
            dlg.Controls.Add(tb) : dlg.Controls.Add(lb) : dlg.Controls.Add(pnlBtn)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Return
        End Using
        ' Blank input never reaches the server.
        If String.IsNullOrWhiteSpace(말) Then Return
        Me.Cursor = Cursors.WaitCursor
        Dim msg As String = ""
        ' Finally restores the default cursor whether or not the call throws.
        Try : msg = AITalk207실행(말) : Finally : Me.Cursor = Cursors.Default : End Try
        ' An empty message means there is nothing to show, so no box appears.
        If msg <> "" Then EduMsg.Show(Me, msg, "AI에게 말로 교정", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary> AI 말 교정 실행 — ask/explain이면 문장 반환, 제약이면 제약실행, 수정이면 수정안실행. </summary>
    Private Function AITalk207실행(말 As String) As String
        Dim err As String = ""
        Dim re As String = DevExpress.WindowsMailClient.Win.Services.EduApiClient.AiTalk207(
            DevExpress.WindowsMailClient.Win.Services.ShareGuard.MyClassId(), 말, 현배정요약(), err)
        ' An empty reply is treated as a failed call, and err is put into the returned text.
        If String.IsNullOrEmpty(re) Then Return "AI를 부르지 못했습니다: " & err
        Try
            ' r is only valid while doc is alive, which is why 제약실행 and 수정안실행 are called inside
            ' this Using.
            Using doc As JsonDocument = JsonDocument.Parse(re)
                ' GetProperty throws when "result" is absent; that lands in the Catch and is
                ' reported as an unreadable reply.
                Dim r As JsonElement = doc.RootElement.GetProperty("result")
                Dim kind As String = ""
                Dim el As JsonElement
                ' A JSON null gives Nothing, which becomes "", and that falls through to the
                ' unknown-kind message.
                If r.TryGetProperty("kind", el) Then kind = If(el.GetString(), "")

                If kind = "ask" Then
                    ' 모호 — 무엇을 묻는 건지 반문
                    If r.TryGetProperty("ask", el) Then Return If(el.GetString(), "무슨 말씀인지 못 알아들었습니다.")
                    Return "무슨 말씀인지 못 알아들었습니다."

                ElseIf kind = "explain" Then
                    ' 설명 답 — 수정이 아닌 사실
                    If r.TryGetProperty("answer", el) Then Return If(el.GetString(), "")
                    Return "(설명이 비어 있습니다)"

                ElseIf kind = "constraint" Then
                    Return 제약실행(r)
                ElseIf kind = "edit" Then
                    Return 수정안실행(r)
                Else
                    Return "AI 답 갈래를 모르겠습니다: " & kind
                End If
            End Using
        Catch ex As Exception
            Return "AI 답을 읽지 못했습니다: " & ex.Message
        End Try
    End Function

    ''' <summary> AI 말 교정의 제약 분기 — AI가 옮긴 제약을 걸고 다시 맞춤. </summary>
    Private Function 제약실행(root As JsonElement) As String
        ' The constraint is parsed from the result object itself, so its fields sit beside "kind"
        ' and "understood".
        Dim 제 = JeondamHoursCalc.배정제약.FromJson(root)
        If 제.비었나 Then Return "제약으로 옮길 것이 없었습니다."

        ' DoAIFit returns the new deviation, and a negative value is read as failure.
        Dim 관철 = DoAIFit(True, 제)
        If 관철 < 0.0 Then Return "제약을 걸고 다시 맞추지 못했습니다."

        Dim 풀이 As New List(Of String)
        Dim el As JsonElement
        ' Each understood item becomes a bullet line under the deviation line, e.g. "다시 맞췄습니다 — 편차
        ' 1.5" followed by "· …" lines; a missing or non-array field adds nothing.
        If root.TryGetProperty("understood", el) AndAlso el.ValueKind = JsonValueKind.Array Then
            For Each u In el.EnumerateArray() : 풀이.Add("· " & u.GetString()) : Next
        End If
        Return $"다시 맞췄습니다 — 편차 {관철.ToString("0.0")}" &
               If(풀이.Count > 0, vbCrLf & String.Join(vbCrLf, 풀이), "")
    End Function

#End Region

End Class
End Namespace
