' Builds and runs the header buttons and the settings menu of the vertical weekly plan sheet.
' CreateExtraButtons adds a hidden menu panel under the header with view toggles, an approval
' toggle, a plan-mode button and one toggle per footer slot. Each view toggle is registered in
' toggleButtons so UpdateToggleButtonLook can recolor it from IsShown. Footer-slot visibility is
' kept in WeeklyContentShare, and other toggles are kept in viewToggles and saved to the
' current-user registry. The period-shift buttons lead to MoveChasi, which works only in the
' existing-form mode; it remaps a cell block to a neighbouring lesson from a per-subject
' curriculum cache and saves the row.
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class WeeklyPlanForm
    Inherits EduXtraForm

    ' WeeklyPlanForm (Vertical format version)

    ' 건명 개수(1~10)

    ' ── 주안형태 ──
    '   연간동일(기본): 진도 변경 없음, 시간표 기준 지도내용
    '   기존형태: 한차시 ←/→로 진도 배분 변경

    ' ═══════════════════════════════════════════════════════════
    '  폼설정 메뉴 — 머리글 바로 아래에 메뉴패널 표시 (토글)
    ' ═══════════════════════════════════════════════════════════

    ' ═══════════════════════════════════════════════════════════
    '  교육과정 캐시 (한차시 빠른 렌더용)
    ' ═══════════════════════════════════════════════════════════

    ' ═══════════════════════════════════════════════════════════
    '  주간모드 연동 이벤트 핸들러
    '   - 다른 폼에서 같은 주간모드 사용 중 모드가 바뀌면 여기서 잡힘
    ' ═══════════════════════════════════════════════════════════
    Private Sub OnWeeklyModeChanged(origin As Object, 연도 As String, 학기 As String, 학년 As Integer, 반 As Integer)
        ' 자기 발화(self)면 스킵
        If origin Is Me Then Return
        ' Only events for the same grade, class, year and term as this form apply; a change made
        ' for another class's plan is ignored.
        If 학년 <> thak OrElse 반 <> tban OrElse 연도 <> tyear OrElse 학기 <> hakki Then Return
        ' BeginInvoke needs a live window handle, so a disposed form or one whose handle is not
        ' yet created returns before the call.
        If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
        Try
            ' The work is posted to this form's UI thread. The outer Try swallows a BeginInvoke
            ' failure if the handle goes away between the check and the call.
            Me.BeginInvoke(Sub()
                               ' Re-reads the saved mode first, so the button text and the
                               ' reloaded week both use the value the other form stored.
                               WeeklyMode.SyncFromSaved(tyear, hakki, thak, tban)
                               Update주안형태Button()
                               Try : LoadWeekData() : Catch : End Try
                           End Sub)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Unhooking the shared WeeklyMode event first stops later mode changes from calling into this
    ''' closing form.
    ''' </summary>
    Private Sub WeeklyPlanForm_FormClosing(sender As Object, e As FormClosingEventArgs)
        ' 이벤트 핸들러 분리
        RemoveHandler WeeklyMode.모드변경됨, AddressOf OnWeeklyModeChanged
        SaveFormBounds()

        ' Saves the sheet to 주간학습폼.ss9 in a folder under the base path, creating the folder on
        ' first use. Any I/O error is swallowed, so closing the form goes ahead.
        Try
            Dim sheetFolder As String = IO.Path.Combine(AppSettings.GetBasePath(), "닷넷양식")
            If Not IO.Directory.Exists(sheetFolder) Then IO.Directory.CreateDirectory(sheetFolder)
            PlanSpread.Save(IO.Path.Combine(sheetFolder, "주간학습폼.ss9"), False)
        Catch
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  추가 버튼 생성 (폼설정 + 보기토글 + 주안형태)
    '   - btnPumsetting: headerPanel에 배치 (클릭 시 menuPanel 토글)
    '   - menuPanel: FlowLayoutPanel, headerPanel 위치에 끼워넣기
    ' ═══════════════════════════════════════════════════════════
    Private Sub CreateExtraButtons()
        ' Everything is in one Try: if a step throws, the controls after it are not built and the
        ' error goes only to the debug output.
        Try
            ' ── 폼설정 메뉴패널 ──
            ' Controls.SetChildIndex를 사용하여 headerPanel 바로 아래 위치시킴
            menuPanel = New FlowLayoutPanel() With {
                .BackColor = Color.FromArgb(240, 245, 252),
                .Dock = DockStyle.Top,
                .FlowDirection = FlowDirection.LeftToRight,
                .WrapContents = True,
                .AutoSize = True,
                .Padding = New Padding(5, 8, 5, 8),
                .Visible = False,
                .Name = "menuPanel"
            }
            Me.Controls.Add(menuPanel)
            ' Giving menuPanel the header's child index pushes headerPanel one place back in
            ' z-order. Top-docked controls are laid out from the back, so the header docks first
            ' and the menu panel sits directly below it.
            Me.Controls.SetChildIndex(menuPanel, Me.Controls.GetChildIndex(headerPanel))

            ' 메뉴패널 하단 경계선
            AddHandler menuPanel.Paint, Sub(ps, pe)
                                            Using p As New Pen(Color.FromArgb(196, 206, 220))
                                                ' Draws a one-pixel bottom border; Height - 1 keeps
                                                ' the line inside the panel's client area.
                                                pe.Graphics.DrawLine(p, 0, menuPanel.Height - 1, menuPanel.Width, menuPanel.Height - 1)
                                            End Using
                                        End Sub

            ' ── 폼설정 단추: headerPanel 내부에 노출 (클릭 시 menuPanel 토글) ──
            btnPumsetting = New Button() With {
                .Text = "폼설정 ▼",
                .FlatStyle = FlatStyle.Flat,
                .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                .Cursor = Cursors.Hand,
                .ForeColor = Color.White,
                .BackColor = Color.FromArgb(28, 102, 164),
                .Size = New Size(98, 34),
                .Location = New Point(330, 14),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left,
                .TextAlign = ContentAlignment.MiddleCenter
            }
            btnPumsetting.FlatAppearance.BorderSize = 0
            AddHandler btnPumsetting.Click, AddressOf ToggleSettingsMenu
            headerPanel.Controls.Add(btnPumsetting)
            btnPumsetting.BringToFront()
            EasyEduDesign.ApplyPremiumButton(btnPumsetting, Color.FromArgb(28, 102, 164), 9, Nothing)

            ' ── 한차시 이동 단추 (머리글 우측) ──
            Dim navBtnColor = Color.FromArgb(76, 175, 105)
            ' The two shift buttons sit at fixed positions, 1186 and 1286, which is a 96-pixel
            ' width plus a 4-pixel gap. They are anchored top-left, so they do not follow the
            ' right edge when the form is resized.
            Dim btnChasiLeft = New Button() With {
                .Text = "◀ 한차시",
                .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                .Size = New Size(96, 32),
                .Location = New Point(1186, 15),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left,
                .TextAlign = ContentAlignment.MiddleCenter
            }
            EasyEduDesign.ApplyPremiumButton(btnChasiLeft, navBtnColor, 8, Nothing)
            AddHandler btnChasiLeft.Click, AddressOf MoveChasiPrevious
            headerPanel.Controls.Add(btnChasiLeft)
            btnChasiLeft.BringToFront()

            Dim btnChasiRight = New Button() With {
                .Text = "한차시 ▶",
                .Font = New Font("맑은 고딕", 9, FontStyle.Bold),
                .Size = New Size(96, 32),
                .Location = New Point(1286, 15),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Left,
                .TextAlign = ContentAlignment.MiddleCenter
            }
            EasyEduDesign.ApplyPremiumButton(btnChasiRight, navBtnColor, 8, Nothing)
            AddHandler btnChasiRight.Click, AddressOf MoveChasiNext
            headerPanel.Controls.Add(btnChasiRight)
            btnChasiRight.BringToFront()

            ' ── 보기토글 단추 ──
            Dim tabNames = New String() {"단원명", "학습제재", "차시", "준비물참고", "관련영역"}
            ' Each toggle's Tag is its label with spaces removed. That Tag is the key shared by
            ' toggleButtons, viewToggles and IsShown.
            For Each tab As String In tabNames
                Dim b = New Button() With {.Text = tab, .Tag = tab.Replace(" ", "")}
                Style메뉴단추(b)
                AddHandler b.Click, AddressOf OnViewToggleClick
                menuPanel.Controls.Add(b)
                ' The button must be registered before UpdateToggleButtonLook runs, because the
                ' look is found through toggleButtons; an unregistered tag returns early.
                toggleButtons(b.Tag.ToString()) = b
                UpdateToggleButtonLook(b.Tag.ToString())
            Next

            ' ── 결재란 토글 ──
            Dim approval As New ApprovalSettingsHandler(Nothing)
            approval.OwnerForm = Me
            approval.ApprovalToggleButton = New Button() With {.Text = "결재란", .Tag = "결재란"}
            Style메뉴단추(approval.ApprovalToggleButton)
            ' If reading the saved setting throws, the button keeps the plain white look from
            ' Style메뉴단추.
            Try
                Set토글단추(approval.ApprovalToggleButton, ApprovalConfigForm.LoadSetting(thak, tban, tyear).Item1)
            Catch
            End Try
            AddHandler approval.ApprovalToggleButton.Click, AddressOf approval.OnApprovalClick
            menuPanel.Controls.Add(approval.ApprovalToggleButton)

            ' ── 가정통신/시수계 토글 ──
            For Each extraName In New String() {"가정통신", "시수계"}
                Dim btn = New Button() With {.Text = extraName, .Tag = extraName}
                Style메뉴단추(btn)
                AddHandler btn.Click, AddressOf OnViewToggleClick
                menuPanel.Controls.Add(btn)
                toggleButtons(extraName) = btn
                UpdateToggleButtonLook(extraName)
            Next

            ' ── 주안형태 토글 ──
            Dim dummyBtn = New Button() With {.Text = "주안형태(첫주)", .Tag = "주안형태(첫주)"}
            Style메뉴단추(dummyBtn)
            AddHandler dummyBtn.Click, AddressOf ShowTypeSelector
            menuPanel.Controls.Add(dummyBtn)

            ' AutoSize with GrowAndShrink lets the button fit whichever of the two mode labels
            ' Update주안형태Button writes into it.
            btn주안형태 = New Button() With {
                .FlatStyle = FlatStyle.Flat,
                .Font = New Font("맑은 고딕", 8.5, FontStyle.Bold),
                .Cursor = Cursors.Hand,
                .AutoSize = True,
                .AutoSizeMode = AutoSizeMode.GrowAndShrink,
                .MinimumSize = New Size(0, 28),
                .Margin = New Padding(8, 0, 2, 0),
                .Padding = New Padding(10, 2, 10, 2),
                .TextAlign = ContentAlignment.MiddleCenter,
                .UseCompatibleTextRendering = False
            }
            btn주안형태.FlatAppearance.BorderColor = Color.FromArgb(47, 111, 180)
            btn주안형태.FlatAppearance.BorderSize = 1
            AddHandler btn주안형태.Click, AddressOf On주안형태Toggle
            menuPanel.Controls.Add(btn주안형태)
            ' The flow break puts the footer-slot toggles that follow on a new row of the panel.
            menuPanel.SetFlowBreak(btn주안형태, True)
            Update주안형태Button()

            ' ── 사용자 건명들 (footerSlots 전체, 빈 값 제외, "기념일"은 뒤에) ──
            Dim slotNames As New List(Of String)()
            ' Skips blank slots and those set to 없음 or (없음), and labels the rest through
            ' FooterLabelOf. SlotNameOfTag repeats this filter so tags can be mapped back to
            ' slots.
            For Each 건명 In footerSlots
                Dim t = If(건명, "").Trim()
                If t = "" OrElse t = "없음" OrElse t = "(없음)" Then Continue For
                slotNames.Add(FooterLabelOf(t))
            Next
            ' 기념일 is always added after the user's slots.
            slotNames.Add("기념일")

            For Each lbl In slotNames
                ' For example, a label "체험 학습" gets the tag "체험학습"; SlotNameOfTag matches tags in
                ' this same space-free form.
                Dim cb = New Button() With {.Text = lbl, .Tag = lbl.Replace(" ", "")}
                Style메뉴단추(cb)
                AddHandler cb.Click, AddressOf OnViewToggleClick
                menuPanel.Controls.Add(cb)
                toggleButtons(cb.Tag.ToString()) = cb
                UpdateToggleButtonLook(cb.Tag.ToString())
            Next

        Catch ex As Exception
            Debug.WriteLine("CreateExtraButtons 오류: " & ex.Message)
        End Try
    End Sub

    ' ── 메뉴단추 스타일 ──
    '   크기는 내용에 따라 자동 조절.
    Private Sub Style메뉴단추(b As Button)
        b.FlatStyle = FlatStyle.Flat
        b.FlatAppearance.BorderColor = Color.FromArgb(196, 206, 220)
        b.FlatAppearance.BorderSize = 1
        b.FlatAppearance.MouseOverBackColor = Color.FromArgb(228, 240, 252)
        b.FlatAppearance.MouseDownBackColor = Color.FromArgb(208, 228, 248)
        b.Font = New Font("맑은 고딕", 9, FontStyle.Bold)
        b.Margin = New Padding(3, 3, 3, 3)
        b.Padding = New Padding(10, 3, 10, 3)
        b.TextAlign = ContentAlignment.MiddleCenter
        b.AutoEllipsis = False
        ' AutoSize is off so the width computed below is kept.
        b.AutoSize = False
        ' 내용 길이에 맞춰 크기 조절
        Dim txtW = TextRenderer.MeasureText(b.Text, b.Font).Width + 32
        ' The width is the measured text plus 32 pixels for padding and border, with a floor of
        ' 96. Text 40 px wide gives 72, raised to 96; text 90 px wide gives 122. The height is
        ' always 30.
        b.Size = New Size(Math.Max(96, txtW), 30)
        b.UseCompatibleTextRendering = False
        b.BackColor = Color.White
        b.ForeColor = Color.FromArgb(55, 70, 95)
        b.Cursor = Cursors.Hand
    End Sub

    ''' <summary>
    ''' Uses a filled-blue "on" scheme, unlike the white/grey scheme of UpdateToggleButtonLook. Here
    ''' it is called only for the approval button; a Nothing button is ignored.
    ''' </summary>
    Private Sub Set토글단추(btn As Button, isOn As Boolean)
        If btn Is Nothing Then Return
        If isOn Then
            btn.BackColor = Color.FromArgb(47, 111, 180)
            btn.ForeColor = Color.White
            btn.FlatAppearance.BorderColor = Color.FromArgb(31, 100, 150)
        Else
            btn.BackColor = Color.White
            btn.ForeColor = Color.FromArgb(55, 70, 95)
            btn.FlatAppearance.BorderColor = Color.FromArgb(196, 206, 220)
        End If
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  폼설정 메뉴패널 토글
    '   Visible 토글 + 버튼 텍스트 ▲/▼ 갱신
    ' ═══════════════════════════════════════════════════════════
    Private Sub Toggle폼설정Menu()
        ' Does nothing until CreateExtraButtons has built the panel.
        If menuPanel Is Nothing Then Return
        menuPanel.Visible = Not menuPanel.Visible
        btnPumsetting.Text = If(menuPanel.Visible, "폼설정 ▲", "폼설정 ▼")
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  주안형태 유틸
    ' ═══════════════════════════════════════════════════════════
    ' 주안형태 버튼 텍스트 갱신
    Private Sub Update주안형태Button()
        ' Guards calls made before CreateExtraButtons has created the button.
        If btn주안형태 Is Nothing Then Return
        ' The label and colors come only from WeeklyMode's current state. The blue fill marks the
        ' existing-form mode, the only mode in which lesson shifts are allowed.
        If WeeklyMode.Is기존형태() Then
            btn주안형태.Text = "주안형태: 기존형태 ◀▶"
            btn주안형태.BackColor = Color.FromArgb(47, 111, 180)
            btn주안형태.ForeColor = Color.White
        Else
            btn주안형태.Text = "주안형태: 연간동일 (고정)"
            btn주안형태.BackColor = Color.White
            btn주안형태.ForeColor = Color.FromArgb(47, 111, 180)
        End If
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  단위계획 형태선택 창 표시
    ' ═══════════════════════════════════════════════════════════
    Private Sub ShowTypeSelectDialog(Optional resetToFirstWeek As Boolean = False)
        Try
            ' Jumps to week 1 and reloads only when not already on week 1, which avoids a needless
            ' reload.
            If resetToFirstWeek Then
                If currentWeek <> 1 Then
                    currentWeek = 1
                    Try : LoadWeekData() : Catch : End Try
                End If
            End If

            Using dlg As New WeeklyTypeSelectForm()
                dlg.SelectedType = WeeklyTypeSelectForm.GetSavedType(tyear, hakki, thak, tban)
                ' A saved type below 1 falls back to 2, the vertical layout this form shows.
                If dlg.SelectedType < 1 Then dlg.SelectedType = 2
                dlg.SelectedOption = WeeklyTypeSelectForm.GetSavedOption(tyear, hakki, thak, tban)

                ' Cancelling leaves the mode and the open form unchanged.
                If dlg.ShowDialog(Me) <> DialogResult.OK Then Return

                ' 주안형태 옵션을 WeeklyMode에 반영
                WeeklyMode.Set기존형태(dlg.SelectedOption = 3)
                Update주안형태Button()

                Dim targetForm As Form = Nothing
                ' Type 2 stays on this form and reloads. Types 1, 3 and 7 open another form. Any
                ' other value leaves targetForm Nothing, so nothing more happens.
                Select Case dlg.SelectedType
                    Case 2 ' 주간 학습 안내 (세로형) — 현재 폼
                        LoadWeekData()
                        footerLabel.Text = "  ✓ 형태 설정 저장 — 세로형, " + WeeklyMode.ModeName()
                        Return
                    Case 1 ' 주간 학습 안내 (가로형)
                        targetForm = New WeeklyHorizForm()
                    Case 3 ' 주제 중심 주간 생활
                        targetForm = New WeeklySubjectForm()
                    Case 7 ' 교과 중심 주간 생활
                        targetForm = New WeeklyJeondamForm()
                End Select

                If targetForm IsNot Nothing Then
                    targetForm.Show()
                    AddHandler targetForm.FormClosed, AddressOf CloseForm
                    ' Hiding rather than closing keeps this form alive while the other form is
                    ' open.
                    Me.Hide()
                End If
            End Using
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 형태선택 오류: " + ex.Message
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  주안형태 토글 핸들러
    '   클릭 시 연간동일↔기존형태 토글, 지도내용 표시 갱신
    ' ═══════════════════════════════════════════════════════════
    Private Sub On주안형태Toggle(sender As Object, e As EventArgs)
        ' tgt is the mode after the toggle; True means the existing-form mode.
        Dim tgt As Boolean = Not WeeklyMode.Is기존형태()
        Dim msg As String = If(tgt, "기존형태(진도 변경)로 바꿀까요?", "연간시간표와 같게 바꿀까요?")
        If EduMsg.Show(msg, "주안형태 변경", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> Windows.Forms.DialogResult.Yes Then Return
        ' The option is saved before the notification goes out, so listeners calling SyncFromSaved
        ' read the new value. Passing Me as origin makes this form skip its own event.
        WeeklyMode.SaveOption(tyear, hakki, thak, tban, tgt)
        WeeklyMode.NotifyModeChanged(Me, tyear, hakki, thak, tban)
        Update주안형태Button()
        ' A reload failure is swallowed, and the footer message is still shown.
        Try
            LoadWeekData()
        Catch ex As Exception
        End Try
        footerLabel.Text = "  주안형태 → " & WeeklyMode.ModeName() & If(tgt, "  (한차시 ←/→ 가능, 연간시간표 불변)", "  (연간시간표 진도 그대로)")
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  한차시 이동 (현재 날짜 칸 배분 변경)
    '   direction=+1 다음 차시, -1 이전 차시
    '   현재 선택된 날짜 블록의 교육과정을 옆 차시로 재배분
    ' ═══════════════════════════════════════════════════════════
    Private Sub MoveChasi(direction As Integer)
        ' ── 건명 행에서 한차시 클릭 → 건명만 이동 ──
        Try
            ' A row in the footer area moves only that slot's content and skips the mode check.
            ' Each slot takes two rows from FooterStartRow; with a start of 20, row 23 maps to
            ' slot (23-20)\2 = 1.
            Dim footerSheet = PlanSpread.ActiveSheet
            Dim footerRow = footerSheet.ActiveRowIndex
            Dim footStart = FooterStartRow()
            If footerRow >= footStart AndAlso footerRow <= footStart + SlotCount * 2 - 1 Then
                MoveFooterContent(footerSlots((footerRow - footStart) \ 2), direction)
                Return
            End If
        Catch
        End Try

        ' 연간동일 옵션에서는 차시이동 불가
        If Not WeeklyMode.Is기존형태() Then
            EduMsg.Show("지금 옵션(연간시간표와 동일)에서는 한차시 이동을 쓸 수 없습니다.", "주안형태", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Try
            Dim s = PlanSpread.ActiveSheet
            Dim r As Integer = s.ActiveRowIndex
            Dim c As Integer = s.ActiveColumnIndex
            ' Columns 1 to 5 are the weekday columns; column 0 is rejected.
            If c < 1 OrElse c > 5 Then
                footerLabel.Text = "  ⚠ 요일 칸을 먼저 선택하세요"
                Return
            End If
            ' Period rows run from row 2 up to, but not including, the materials row.
            If r < 2 OrElse r >= MaterialRow() Then
                footerLabel.Text = "  ⚠ 교시 칸을 먼저 선택하세요"
                Return
            End If
            ' Each period takes three rows starting at row 2. Row 7 gives (7-2)\3+1 = 2, the
            ' second period. PeriodTop returns that period's first row, which holds the subject
            ' name.
            Dim perNumber As Integer = (r - 2) \ 3 + 1
            Dim startRow As Integer = PeriodTop(perNumber)
            Dim subNm As String = SafeCellText(s, startRow, c)
            If subNm = "" Then
                footerLabel.Text = "  ⚠ 과목이 비어있어 차시이동 불가"
                Return
            End If
            Dim code As String = SubNameToCode(subNm)
            ' When the name has no known code, its first character is used as the code.
            If code = "" Then code = subNm.Substring(0, 1)
            Dim rows = LoadCurriculumCached(code)
            If rows Is Nothing OrElse rows.Count = 0 Then
                footerLabel.Text = $"  ⚠ {subNm} 교육과정 데이터 없음"
                Return
            End If

            ' Reads the current lesson from the top cell's Tag; for example, "3/12" gives 3. With
            ' no Tag, sun becomes 0 for a forward shift, giving lesson 1, or 1 for a backward
            ' shift, giving 0, which is refused as the first lesson.
            Dim sun As Integer = ParseSun(Convert.ToString(s.Cells(startRow, c).Tag))
            If sun <= 0 Then
                sun = If(direction > 0, 0, 1)
            End If
            Dim next_ As Integer = sun + direction
            If next_ < 1 Then
                footerLabel.Text = "  ⚠ 첫 차시"
                Return
            End If
            ' The limit is the number of curriculum rows; at 12 of 12, a forward shift is refused
            ' with "(12/12)".
            If next_ > rows.Count Then
                footerLabel.Text = $"  ⚠ 마지막 차시({sun}/{rows.Count})"
                Return
            End If

            ' isSavingCell stays raised while the block is written and saved. The Finally clears
            ' it even when an exception is thrown.
            isSavingCell = True
            ApplyCurriculumToBlock(s, startRow, c, next_, rows)
            ' Weekday columns 1–5 become day indices 0–4 for the database row.
            Dim dayIdx As Integer = c - 1
            SaveCellRowToDb(dayIdx, perNumber)
            footerLabel.Text = $"  {subNm} 차시이동: {sun} → {next_}"
        Catch ex As Exception
            footerLabel.Text = "  차시이동 오류: " & ex.Message
        Finally
            isSavingCell = False
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  교육과정 캐시 로더
    ' ═══════════════════════════════════════════════════════════
    Private Function LoadCurriculumCached(과목코드 As String) As List(Of CurriculumRow)
        ' Results are cached per code, including empty ones; a failed load is not cached, so it is
        ' retried on the next call.
        If curriculumCache.ContainsKey(과목코드) Then Return curriculumCache(과목코드)
        Dim rows As New List(Of CurriculumRow)()
        Try
            ' The cache key is the subject code alone, while the query also uses thak, hakki and
            ' tyear from this form.
            rows = WeeklyPlanService.ParseCurriculumJson(EasyEduDb.Get교육과정2(thak, hakki, 과목코드, tyear), False)
            curriculumCache(과목코드) = rows
        Catch
        End Try
        Return rows
    End Function

    ''' <summary>
    ''' Takes the text before the first slash, so " 4/15 " gives 4. A slash at index 0 leaves the
    ''' whole string, which fails to parse; blank or non-numeric input returns 0.
    ''' </summary>
    Private Shared Function ParseSun(chasi As String) As Integer
        If String.IsNullOrWhiteSpace(chasi) Then Return 0
        Dim s = chasi.Trim()
        Dim slashIdx = s.IndexOf("/"c)
        If slashIdx > 0 Then s = s.Substring(0, slashIdx)
        Dim n As Integer = 0
        Integer.TryParse(s.Trim(), n)
        Return n
    End Function

    Private Sub ApplyCurriculumToBlock(s As SheetView, top As Integer, c As Integer, sun As Integer, rows As List(Of CurriculumRow))
        Dim row As CurriculumRow = Nothing
        ' Looks first for the row whose Sun equals the lesson number. Failing that, it takes
        ' position sun-1 in the list; an out-of-range lesson leaves the block unchanged.
        For Each r In rows
            If r.Sun = sun Then row = r : Exit For
        Next
        If row Is Nothing AndAlso sun >= 1 AndAlso sun <= rows.Count Then
            row = rows(sun - 1)
        End If
        If row Is Nothing Then Return

        ' The topic is preferred over the activity. The unit cell becomes "unit_topic", so unit
        ' "1. 수" with topic "덧셈" gives "1. 수_덧셈"; either part alone is used as it is.
        Dim nameBase As String = If(row.학습주제 <> "", row.학습주제, row.학습활동)
        Dim unitDisplay As String = ""
        If row.단원명 <> "" Then
            unitDisplay = row.단원명
            If nameBase <> "" Then unitDisplay &= "_" & nameBase
        ElseIf nameBase <> "" Then
            unitDisplay = nameBase
        End If
        s.Cells(top + 1, c).Value = unitDisplay
        ' The page cell is overwritten only when the row has a page, so an older value can remain.
        If row.쪽수 <> "" Then s.Cells(top + 2, c).Value = row.쪽수
        ' The Tag becomes the row's own 차시 text, or "sun/count" such as "5/20". ParseSun reads
        ' this Tag back on the next shift.
        s.Cells(top, c).Tag = If(Not String.IsNullOrWhiteSpace(row.차시), row.차시, sun & "/" & rows.Count)
    End Sub

    ' === 머리글 편집 ===
    Private Sub OnHeaderEditClick(sender As Object, e As EventArgs)
        Try
            Using dlg As New HeaderEditDialog(thak, tban, tyear)
                ' The header display is refreshed only when the dialog returns OK.
                If dlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    UpdateWeekDisplay()
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("머리글 편집 오류: " & ex.Message, "오류")
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════
    '  토글 key ↔ footerSlots 매핑 (몸말 표시행 개폐)
    ' ═══════════════════════════════════════════════════════════
    Private Function IsShown(name As String) As Boolean
        ' Footer-slot toggles read the shared slot visibility; all other toggles read viewToggles.
        ' A missing key defaults to shown, except 관련영역, which defaults to hidden.
        Dim slot = SlotNameOfTag(name)
        If slot <> "" Then Return WeeklyContentShare.SlotVisible(slot)
        Dim v As Boolean
        If viewToggles.TryGetValue(name, v) Then Return v
        If name = "관련영역" Then Return False
        Return True
    End Function

    Private Function SlotNameOfTag(tag As String) As String
        ' footerSlots 건명 중 토글키(공백 제거 표시행 이름)가 tag와 일치하면 반환
        Try
            For Each 건명 In footerSlots
                Dim t = If(건명, "").Trim()
                If t = "" OrElse t = "없음" OrElse t = "(없음)" Then Continue For
                ' The comparison uses the label with spaces removed, matching the button Tags. The
                ' label is returned with its spaces, which is the form WeeklyContentShare is keyed
                ' by.
                If FooterLabelOf(t).Replace(" ", "") = tag Then Return FooterLabelOf(t)
            Next
        Catch
        End Try
        Return ""
    End Function

    Private Sub LoadViewToggles()
        ' Cleared first, so the stored value replaces any previous state rather than merging with
        ' it.
        viewToggles.Clear()
        Try
            ' Stored as comma-separated name:1 or name:0 pairs, for example "단원명:1,관련영역:0". An
            ' item without exactly one colon is skipped.
            Dim val = TryCast(Microsoft.Win32.Registry.GetValue("HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyVert", "ViewToggles", ""), String)
            If String.IsNullOrEmpty(val) Then Return
            For Each item In val.Split(","c)
                Dim parts = item.Split(":"c)
                If parts.Length = 2 Then viewToggles(parts(0)) = (parts(1) = "1")
            Next
        Catch
        End Try
        ' 기념일은 저장된 토글과 무관하게 기본 표시
        viewToggles.Remove("기념일")
        ' 가정통신/시수계: 저장된 토글 초기화
        viewToggles.Remove("가정통신")
        viewToggles.Remove("시수계")
    End Sub

    Private Sub SaveViewToggles()
        Try
            Dim parts As New List(Of String)
            For Each kvp In viewToggles
                ' Shown and hidden entries are both written; a missing key reads back as the default.
                parts.Add(kvp.Key & If(kvp.Value, ":1", ":0"))
            Next
            ' The whole dictionary is written each time, replacing the previous stored string.
            Microsoft.Win32.Registry.SetValue("HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyVert", "ViewToggles", String.Join(",", parts))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Each click flips the current IsShown value rather than the button's look, so a default such
    ''' as hidden 관련영역 becomes shown on the first click.
    ''' </summary>
    Private Sub OnViewToggleClick(sender As Object, e As EventArgs)
        Dim btn = CType(sender, Button)
        Dim name As String = If(btn.Tag IsNot Nothing, btn.Tag.ToString(), "")
        If name = "" Then Return
        ' 건명(footerSlots) 토글 → 주간계획안 건명 공유설정
        Dim slot = SlotNameOfTag(name)
        If slot <> "" Then
            ' Footer-slot visibility is saved only to the shared setting; viewToggles is not
            ' touched.
            WeeklyContentShare.SaveSlotVisible(slot, Not IsShown(name))
        Else
            viewToggles(name) = Not IsShown(name)
            SaveViewToggles()
        End If
        UpdateToggleButtonLook(name)
        ' 단원명/관련영역/학습제재는 전체 재로드, 나머지는 표시만 갱신
        If name = "단원명" OrElse name = "관련영역" OrElse name = "학습제재" Then
            Try
                LoadWeekData()
            Catch
            End Try
        Else
            Try
                ApplyViewToggles(PlanSpread.ActiveSheet)
            Catch
            End Try
        End If
        ' The message reads IsShown after the change, so it reports the new state.
        footerLabel.Text = $"  {name} {If(IsShown(name), "표시", "숨김")}"
    End Sub

    Private Sub UpdateToggleButtonLook(tag As String)
        Dim btn As Button = Nothing
        ' Buttons not in toggleButtons, such as the approval and type-selector buttons, are left
        ' unchanged.
        If Not toggleButtons.TryGetValue(tag, btn) Then Return
        If IsShown(tag) Then
            btn.BackColor = Color.White
            btn.ForeColor = Color.Black
        Else
            btn.BackColor = Color.FromArgb(225, 228, 233)
            btn.ForeColor = Color.FromArgb(150, 155, 165)
        End If
    End Sub

End Class
End Namespace
