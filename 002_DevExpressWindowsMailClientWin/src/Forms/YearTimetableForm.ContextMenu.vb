' Builds the right-click menus of the year timetable grid and carries out the actions behind some
' of their items. ShowContextMenu builds the cell menu. It enables cut, copy, delete, pin and
' unpin from the clicked cell's text, the selection held in _고른칸들 and the clip fields, then
' appends the undo/redo pair from AddUndoMenuItems. ShowToolsContextMenu fills a separate menu
' through AddToolMenuItems, and each menu registers 메뉴닫히면정리 before it is shown so the strip and
' its fonts are disposed after closing. 검증_우클릭메뉴 rebuilds the cell menu and turns its items into
' text lines. Run전담시간적용 applies specialist cells and reports a per-teacher summary, while
' Run특별실전담색초기화 clears jtime/ttime markers from row 2 down and from columns 8 to 97.
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' 전담 칸의 주인: key="r,c" / Item1=전담 선생님 / Item2=전담이 적은 원래 글

    ' ── 시수 미리보기 ─────────────────────────────────────────────

    ' ── 색 팔레트 ──────────────────────────────────────────────

    ' ── 전담갱신 ─────────────────────────────────────────────

    ' ── 복사/오려두기/붙여넣기 상태 ──────────────────────────────

    ' ── 되살리기 스냅샷 스택 ────────────────────────────────────
    ' 전담/특별실 표시 색

    ' 우클릭 — 편집 메뉴 + 고정/해제 + 되살리기 + 창체 기타과목 팔레트
    Private Sub ShowContextMenu(row As Integer, col As Integer)
        ' The sheet is read once here, and every later check in this menu uses this same sheet.
        Dim s As FarPoint.Win.Spread.SheetView   ' 우클릭 시점 시트
        ' 색 팔레트가 살아있으면 지움
        HidePalette()
        ' HidePalette has already run, so an open palette is cleared even when no menu appears
        ' because there is no sheet.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
        s = Spread.ActiveSheet
        ' The clicked position goes into paletteRow/paletteCol before any item is built, so it is
        ' already set when any menu item's handler runs later.
        paletteRow = row
        paletteCol = col

        ' A new strip is built on every right-click. Cleanup reads ctx.Font only when the menu
        ' closes, so the font assigned just below is still among the fonts it disposes.
        Dim ctx As New ContextMenuStrip()
        메뉴닫히면정리(ctx)
        ctx.Font = New Font("맑은 고딕", 10.0!)
        ctx.BackColor = Color.White
        ctx.ShowImageMargin = False

        ' 우클릭한 칸이 이미 고른칸 안에 있으면 그대로 둠, 밖이면 풀고 단일 칸으로
        Dim 우클릭칸이고른칸안 As Boolean =
            _고른칸들.Any(Function(p As Point) p.X = row AndAlso p.Y = col)
        ' In _고른칸들, Point.X is the row and Y is the column. With (3,9) and (3,10) selected,
        ' right-clicking (3,10) keeps the selection, while right-clicking (5,9) releases it and
        ' makes (5,9) the active cell. A failing SetActiveCell is swallowed so the menu still
        ' opens.
        If Not 우클릭칸이고른칸안 Then
            고른칸풀기(True)
            Try
                s.SetActiveCell(row, col)
            Catch
            End Try
        End If

        ' 우클릭한 칸이 비어 있고 고른칸도 여러 칸이 아니면 오려두기·복사·지우기는 못 씀
        Dim 클릭칸_텍스트 As String = SafeGetText(s, row, col).Trim()
        ' An empty cell with at most one chosen cell disables cut, copy, delete and pin. An empty
        ' cell inside a three-cell selection leaves them enabled.
        Dim 잘라낼수있음 As Boolean = (클릭칸_텍스트 <> "") OrElse (_고른칸들.Count > 1)
        ' 끼워넣을 게 있는가 — 어느 클립이든 있으면 됨
        Dim 붙여넣을수있음 As Boolean = (_칸클립값 <> "") OrElse (_칸클립목록.Count > 0)

        ' ── 오려두기/복사/끼워넣기 ──────────────
        Dim itemCut As New ToolStripMenuItem("  오려두기") With {
            .ShortcutKeyDisplayString = "Ctrl+X",
            .Enabled = 잘라낼수있음
        }
        ' Cut calls CopyCellsPrimary and Copy calls CopyCellsSecondary. ShortcutKeyDisplayString
        ' only shows the key text; it binds no key.
        AddHandler itemCut.Click, AddressOf CopyCellsPrimary
        ctx.Items.Add(itemCut)

        Dim itemCopy As New ToolStripMenuItem("  복사") With {
            .ShortcutKeyDisplayString = "Ctrl+C",
            .Enabled = 잘라낼수있음
        }
        AddHandler itemCopy.Click, AddressOf CopyCellsSecondary
        ctx.Items.Add(itemCopy)

        Dim itemPaste As New ToolStripMenuItem("  붙여넣기") With {
            .ShortcutKeyDisplayString = "Ctrl+V",
            .Enabled = 붙여넣을수있음
        }
        AddHandler itemPaste.Click, AddressOf PasteCells
        ctx.Items.Add(itemPaste)

        Dim itemDel As New ToolStripMenuItem("  지우기") With {
            .ForeColor = Color.FromArgb(192, 57, 43),
            .ShortcutKeyDisplayString = "Del",
            .Enabled = 잘라낼수있음
        }
        AddHandler itemDel.Click, AddressOf ClearCells
        ctx.Items.Add(itemDel)

        ctx.Items.Add(New ToolStripSeparator())

        ' ── 이 시간 고정 / 고정 해제 — 대상 칸들을 한꺼번에 ──
        Dim 대상칸들 = 고정대상칸들(row, col)
        ' For example, with 3 target cells of which 1 is pinned, 이미고정수=1 and 고정할수=2.
        Dim 이미고정수 As Integer = 대상칸들.Where(Function(p As Point) 이미고정(s, p.X, p.Y)).Count()
        Dim 고정할수 As Integer = 대상칸들.Count - 이미고정수

        ' The "(n칸)" suffix appears only when there is more than one target, e.g. "이 시간 고정 (2칸)".
        ' The item is enabled only if the click qualified for cutting and at least one target is
        ' still unpinned.
        Dim itemFix As New ToolStripMenuItem("  이 시간 고정" & If(대상칸들.Count > 1, $" ({고정할수}칸)", "")) With {.ForeColor = AppSettings.ClrFixedFg,
                                                                                                        .Enabled = 잘라낼수있음 AndAlso 고정할수 > 0}
        AddHandler itemFix.Click, AddressOf 단축키_고정
        ctx.Items.Add(itemFix)

        ' Unpin ignores 잘라낼수있음 and is enabled as soon as one target is pinned. Its count suffix
        ' appears only when more than one target is pinned.
        Dim itemFree As New ToolStripMenuItem("  고정 해제" & If(이미고정수 > 1, $" ({이미고정수}칸)", "")) With {.ForeColor = Color.FromArgb(120, 130, 140),
                                                                                                        .Enabled = 이미고정수 > 0}
        AddHandler itemFree.Click, AddressOf 단축키_빼
        ctx.Items.Add(itemFree)

        ctx.Items.Add(New ToolStripSeparator())
        AddUndoMenuItems(ctx)   ' 실행 취소(되살리기) 메뉴
        ctx.Items.Add(New ToolStripSeparator())

        ' ── 창의적체험활동 기타과목 ───────────────────────────────
        ' 창체 분리 모드에서만 쓸 수 있음
        Dim hasChangcheItem As Boolean = AppSettings.gChangcheSplit

        Dim etcMenu As New ToolStripMenuItem("  창의적체험활동 기타과목")
        ' Each entry is "full name|short name", split on '|' into the two arguments for
        ' MakePaletteItem, giving nine submenu items.
        Dim etcNames As String() = {"정보|정", "보건|보", "한자|한", "독서|독", "환경|환", "외국어|외", "인성|인", "문화|문", "안전|안"}
        For Each etcRaw As String In etcNames
            Dim parts As String() = etcRaw.Split("|"c)
            etcMenu.DropDownItems.Add(MakePaletteItem(parts(0), parts(1)))
        Next
        ' The submenu is always added with all nine items, but it can be used only when
        ' AppSettings.gChangcheSplit is on.
        etcMenu.Enabled = hasChangcheItem
        ctx.Items.Add(etcMenu)
        If Not hasChangcheItem Then
            ' The hint carries its own 8.5pt font. As a top-level item font, it is disposed by the
            ' close cleanup.
            _etcHintItem = New ToolStripMenuItem("※ 창의적체험활동 기타과목은 창체 분리 모드에서 쓸 수 있습니다") With {.Enabled = False, .Font = New Font("맑은 고딕", 8.5!), .ForeColor = Color.FromArgb(120, 130, 140)}
        Else
            ' Cleared in split mode so a hint from an earlier menu is not added again.
            _etcHintItem = Nothing
        End If

        If _etcHintItem IsNot Nothing Then
            ctx.Items.Add(New ToolStripSeparator())
            ctx.Items.Add(_etcHintItem)
        End If

        ' Kept so 검증_우클릭메뉴 can read back the items of the menu just built.
        _마지막우클릭메뉴 = ctx
        ' The cursor's screen position is converted into Spread client coordinates, so the menu
        ' opens at the pointer.
        ctx.Show(Spread, Spread.PointToClient(Cursor.Position))
    End Sub
    ''' <summary>
    ''' Builds the real cell menu, closes it at once and lists its items as text. The disposal
    ''' posted by the Closed handler through BeginInvoke runs only after this method returns, so the
    ''' items are still readable here.
    ''' </summary>
    Friend Function 검증_우클릭메뉴(row As Integer, col As Integer) As List(Of String)
        Dim out As New List(Of String)()
        Try
            ShowContextMenu(row, col)
            If _마지막우클릭메뉴 Is Nothing Then Return out
            _마지막우클릭메뉴.Close()
            For Each it As ToolStripItem In _마지막우클릭메뉴.Items
                If TypeOf it Is ToolStripSeparator Then
                    out.Add("──────")
                    Continue For
                End If
                Dim mi = TryCast(it, ToolStripMenuItem)
                ' For example, a disabled cut item yields "오려두기  [Ctrl+X]  (잠김)", the submenu
                ' yields "창의적체험활동 기타과목  ▶9개", and each separator becomes "──────".
                Dim lab As String = it.Text.Trim()
                If mi IsNot Nothing AndAlso mi.ShortcutKeyDisplayString <> "" Then
                    lab &= "  [" & mi.ShortcutKeyDisplayString & "]"
                End If
                If Not it.Enabled Then lab &= "  (잠김)"
                If mi IsNot Nothing AndAlso mi.DropDownItems.Count > 0 Then
                    lab &= "  ▶" & mi.DropDownItems.Count & "개"
                End If
                out.Add(lab)
            Next
        Catch ex As Exception
            ' Any exception becomes one "오류:" line in the result instead of propagating.
            out.Add("오류: " & ex.Message)
        End Try
        Return out
    End Function

    ' ── 되살리기 / 다시 실행 메뉴 추가 ────────────────────────────
    Private Sub AddUndoMenuItems(ctx As ContextMenuStrip)
        ' The label names the last entry of _되살리기, the step an undo would take back. Undo is
        ' enabled only when _되살리기 has entries, and redo only when _다시 has entries.
        Dim undoLabel As String = "  되살리기" + If(_되살리기.Count > 0, $"  ({_되살리기(_되살리기.Count - 1).이름})", "")
        Dim itemUndo As New ToolStripMenuItem(undoLabel) With {
            .ShortcutKeyDisplayString = "Ctrl+Z",
            .Enabled = (_되살리기.Count > 0)
        }
        AddHandler itemUndo.Click, Sub(s2 As Object, ev2 As EventArgs) 되살리기실행()
        ctx.Items.Add(itemUndo)

        Dim itemRedo As New ToolStripMenuItem("  다시 실행") With {
            .ShortcutKeyDisplayString = "Ctrl+Shift+Z",
            .Enabled = (_다시.Count > 0)
        }
        AddHandler itemRedo.Click, Sub(s2 As Object, ev2 As EventArgs) 다시실행()
        ctx.Items.Add(itemRedo)
    End Sub

    ' 메뉴가 닫힌 뒤 메뉴와 글꼴을 놓아줌
    Private Sub 메뉴닫히면정리(ctx As ContextMenuStrip)
        ' Closed fires while the strip is still handling its own event. BeginInvoke defers
        ' disposal until that handling has finished.
        AddHandler ctx.Closed, Sub(s2 As Object, ev2 As ToolStripDropDownClosedEventArgs)
                                   Me.BeginInvoke(New Action(Sub()
                                                                 ' The posted action may run after the strip has
                                                                 ' already been disposed. In that case it does
                                                                 ' nothing.
                                                                 If ctx.IsDisposed Then Return
                                                                 ' Items without their own font return the strip's
                                                                 ' font object, and the Contains check keeps that
                                                                 ' shared font from being disposed twice.
                                                                 Dim fonts As New List(Of Font) From {ctx.Font}
                                                                 For Each it As ToolStripItem In ctx.Items
                                                                     If Not fonts.Contains(it.Font) Then fonts.Add(it.Font)
                                                                 Next
                                                                 ctx.Dispose()
                                                                 For Each f As Font In fonts
                                                                     f.Dispose()
                                                                 Next
                                                             End Sub))
                               End Sub
    End Sub

    ' ── 도구 메뉴 (≡ 버튼 / 빈 공간 우클릭 공통) ──
    Private Sub ShowToolsContextMenu()
        ' 색 팔레트가 살아있으면 지움
        HidePalette()
        ' Set up the same way as the cell menu: same font, colours and cleanup registration.
        Dim ctx As New ContextMenuStrip()
        메뉴닫히면정리(ctx)
        ctx.Font = New Font("맑은 고딕", 10.0!)
        ctx.BackColor = Color.White
        ctx.ShowImageMargin = False
        ' Passes True, so this menu includes the 전담시간적용 item.
        AddToolMenuItems(ctx, True)
        ctx.Show(Spread, Spread.PointToClient(Cursor.Position))
    End Sub

    ' 도구 모드 버튼들을 메뉴에 심는다
    Private Sub AddToolMenuItems(ctx As ContextMenuStrip, Optional includeSpecialGroup As Boolean = True)
        ' The three form openers behind these items each bring an already open instance to the
        ' front instead of creating a second one.
        Dim itSchedule = New ToolStripMenuItem("  학사일정 열기") With {.ForeColor = Color.FromArgb(30, 80, 160)}
        AddHandler itSchedule.Click, Sub(sender As Object, ev As EventArgs) Open학사일정폼()
        ctx.Items.Add(itSchedule)

        Dim itHolidays As New ToolStripMenuItem("  공휴일 열기") With {.ForeColor = Color.FromArgb(30, 80, 160)}
        AddHandler itHolidays.Click, Sub(sender As Object, ev As EventArgs) Open공휴일폼()
        ctx.Items.Add(itHolidays)

        Dim itHangsa As New ToolStripMenuItem("  행사 열기") With {.ForeColor = Color.FromArgb(30, 80, 160)}
        AddHandler itHangsa.Click, Sub(sender As Object, ev As EventArgs) Open학년행사폼()
        ctx.Items.Add(itHangsa)

        Dim itSiksu As New ToolStripMenuItem("  시간배당 기본설정…") With {.ForeColor = Color.FromArgb(30, 80, 160)}
        ' After the modal dialog closes, when thak is 2 or less, the checkbox is re-synced to
        ' AppSettings.gBaSeulJeulSplit. It is assigned only when the values differ. Errors are
        ' swallowed.
        AddHandler itSiksu.Click, Sub(sender As Object, ev As EventArgs)
                                      Try
                                          Using dlg As New GradePromiseForm()
                                              dlg.ShowDialog(Me)
                                          End Using
                                          If thak <= 2 Then
                                              If chkBaSeulJeul.Checked <> AppSettings.gBaSeulJeulSplit Then chkBaSeulJeul.Checked = AppSettings.gBaSeulJeulSplit
                                          End If
                                      Catch
                                      End Try
                                  End Sub
        ctx.Items.Add(itSiksu)

        ' The label is fixed when the menu is built: "끄기" while sisuForm is visible, otherwise
        ' "켜기".
        Dim itSisu As New ToolStripMenuItem("  시수 미리보기 " & If(sisuForm IsNot Nothing AndAlso sisuForm.Visible, "끄기", "켜기")) With {.ForeColor = Color.FromArgb(30, 80, 160)}
        AddHandler itSisu.Click, Sub(sender As Object, ev As EventArgs)
                                     ToggleSisuForm()
                                     ' 방금 열렸으면 앞으로 가져오고 위치·요약 갱신
                                     If sisuForm IsNot Nothing AndAlso sisuForm.Visible Then
                                         Try
                                             sisuForm.BringToFront()
                                             ClampSisuBelowToolbar()
                                             UpdateHoursSummary(False)
                                         Catch
                                         End Try
                                     End If
                                 End Sub
        ctx.Items.Add(itSisu)

        ctx.Items.Add(New ToolStripSeparator())
        AddUndoMenuItems(ctx)

        ctx.Items.Add(New ToolStripSeparator())
        ' 부분정렬
        Dim itPart As New ToolStripMenuItem("  기본시간표로 부분정렬")
        AddHandler itPart.Click, Sub(sender As Object, ev As EventArgs) RunPartialSort()
        ctx.Items.Add(itPart)

        Dim itAi As New ToolStripMenuItem("  인공지능 정렬")
        AddHandler itAi.Click, Sub(sender As Object, ev As EventArgs) RunAiSisuFit()
        ctx.Items.Add(itAi)

        Dim itAsk As New ToolStripMenuItem("  말로 고치기")
        AddHandler itAsk.Click, Sub(sender As Object, ev As EventArgs) Run말로고치기()
        ctx.Items.Add(itAsk)

        Dim itCheck As New ToolStripMenuItem("  시간표 건강진단")
        AddHandler itCheck.Click, Sub(sender As Object, ev As EventArgs) Run건강진단()
        ctx.Items.Add(itCheck)

        ' 요일 시간 고정 — 토글
        Dim itLock As New ToolStripMenuItem("  요일 시간 고정 — " & AiFitBaseDayText()) With {.Checked = Me.AiFitDayLockOn, .CheckOnClick = False}
        AddHandler itLock.Click, Sub(sender As Object, ev As EventArgs) Toggle요일시간고정()
        ctx.Items.Add(itLock)

        If includeSpecialGroup Then
            ctx.Items.Add(New ToolStripSeparator())

            Dim itSpMark = New ToolStripMenuItem("  전담시간적용")
            AddHandler itSpMark.Click, Sub(sender As Object, ev As EventArgs) Run전담시간적용()
            ctx.Items.Add(itSpMark)
        End If

        ' ── 다른반 이름으로 저장 ───────────────────────────────
        ctx.Items.Add(New ToolStripSeparator())
        Dim itOthe As New ToolStripMenuItem("  다른반 이름으로 저장")
        ' Reuses the button's click handler, passing btnSaveOther as sender.
        AddHandler itOthe.Click, Sub(sender As Object, ev As EventArgs) btnSaveOther_Click(btnSaveOther, EventArgs.Empty)
        ctx.Items.Add(itOthe)

        ' 비고란정렬
        ctx.Items.Add(New ToolStripSeparator())
        Dim itBigo As New ToolStripMenuItem("  비고란정렬") With {.ForeColor = Color.FromArgb(80, 80, 80)}
        AddHandler itBigo.Click, Sub(sender As Object, ev As EventArgs) RefillBigo(True)
        ctx.Items.Add(itBigo)
    End Sub

    ' 요일 시간 고정 토글 후 결과 안내
    Private Sub Toggle요일시간고정()
        Try
            ' The target state is the opposite of the current state. Answering anything other than
            ' Yes returns with nothing changed.
            Dim turningOn As Boolean = Not Me.AiFitDayLockOn
            Dim 기준 = AiFitBaseDayText()
            Dim msg As String = If(turningOn,
                "요일 시간 고정을 켤까요? (기준 " & 기준 & ")",
                "요일 시간 고정을 끌까요? (지금 기준 " & 기준 & ")")
            If EduMsg.Show(Me, msg, "요일 시간 고정", MessageBoxButtons.YesNo,
                         MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            ' The success message is shown only after SetAiFitDayLock returns. An exception there
            ' goes to the warning box instead.
            SetAiFitDayLock(turningOn)
            EduMsg.Show(Me, If(turningOn, "요일 시간 고정을 켰습니다.",
                                          "요일 시간 고정을 껐습니다."),
                       "요일 시간 고정", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("요일 시간 고정 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' ── 다른 창 열기 ───────────────────────────────────
    Private Sub Open학사일정폼()
        ' 학사일정 폼 띄우기 — 이미 열려 있으면 앞으로
        Try
            ' Looks for the first open HaksaForm. If one is found, it is activated and the method
            ' exits; otherwise a new modeless instance is shown.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HaksaForm Then
                    f.Activate()
                    f.BringToFront()
                    Exit Sub
                End If
            Next

            Dim haksaForm As New HaksaForm()
            haksaForm.Show()
        Catch ex As Exception
            EduMsg.Show("학사일정 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
    Private Sub Open공휴일폼()
        ' 공휴일 폼 띄우기 — 이미 열려 있으면 앞으로
        Try
            ' Same pattern for GonghyuForm: an open instance is focused, otherwise a new one is
            ' shown modelessly.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is GonghyuForm Then
                    f.Activate()
                    f.BringToFront()
                    Exit Sub
                End If
            Next

            Dim dlg As New GonghyuForm()
            dlg.Show()
        Catch ex As Exception
            EduMsg.Show("공휴일 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' 행사 폼 — 이미 열려 있으면 포커스 설정
    Private Sub Open학년행사폼()
        Try
            ' Same pattern for HangsaGradeForm. Any error is reported in a warning box.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is HangsaGradeForm Then
                    f.Activate()
                    f.BringToFront()
                    Exit Sub
                End If
            Next

            Dim dlg As New HangsaGradeForm()
            dlg.Show()
        Catch ex As Exception
            EduMsg.Show("행사 열기 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ' ── 특별실/전담 색 표시 ─────────────────────────────────────

    ' 셀에 특별실/전담 마커(Tag) 붙이고 색 입히기
    Private Sub Mark전담특별실(s As SheetView, r As Integer, c As Integer, tagName As String)
        ' The Tag holds the marker name, and the styling step chooses the colour from that same
        ' name.
        s.Cells(r, c).Tag = tagName
        Style전담특별실(s, r, c, tagName)
    End Sub

    ' 전담(jtime)=전담 색 / 그 밖=특별실 색
    Private Sub Style전담특별실(s As SheetView, r As Integer, c As Integer, tagName As String)
        ' Only "jtime" gets Clr전담표시; any other name, such as "ttime", gets Clr특별실표시. Each call
        ' creates a new bold Font for the cell.
        s.Cells(r, c).ForeColor = If(tagName = "jtime", Clr전담표시, Clr특별실표시)
        s.Cells(r, c).Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
    End Sub

    ' 전담 시간 지정 버튼
    Private Sub btnSpecial_Click(sender As Object, e As EventArgs) Handles btnSpecial.Click
        Run전담시간적용()
    End Sub

    Private Sub btnPartSort_Click(sender As Object, e As EventArgs) Handles btnPartSort.Click
        RunPartialSort()
    End Sub

    ' 전담 시간 지정 메인
    Private Sub Run전담시간적용()
        ' Returns before asking anything when there is no active sheet.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return

        Dim 대화답 = EduMsg.Show("전담 연간시간표를 이 반에 적용합니다. 계속할까요?",
                         "전담시간적용", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If 대화답 <> DialogResult.Yes Then Return
        Dim s = Spread.ActiveSheet
        Me.Cursor = Cursors.WaitCursor
        Try
            ' The flag is set and the badge hidden before the cells are applied.
            _전담갱신답 = True
            lblJeondamChangedBadge.Visible = False
            Apply전담Cells(s)
            ' 칸 색 다시 입히기
            ApplyCellStyles()
        Finally
            ' Finally restores the cursor even if applying throws. The summary below runs only
            ' when no exception escaped.
            Me.Cursor = Cursors.Default
        End Try

        Dim jcount As Integer = 0
        ' jcount is filled through ByRef. Here it only feeds the summary text.
        Dim msg As String = Build전담적용요약(s, jcount)
        EduMsg.Show(msg, "전담시간적용", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' 전담 칸을 누가 어디에 배정했는지 읽기 좋게 만듦
    ' (jeondamCellOwner = 칸 → (선생님, 적힌 글))
    Private Function Build전담적용요약(s As SheetView, ByRef jcount As Integer) As String
        ' The scan covers rows 2 to the last row and columns 8 to min(97, last column). It counts
        ' only cells whose Tag is "jeondam".
        jcount = 0
        ' 선생님·장소 줄별 칸 수 — 등장 순서 유지
        Dim perTeacher As New Dictionary(Of String, Integer)
        Dim teachers As New List(Of String)
        For r = 2 To s.RowCount - 1
            For c = 8 To Math.Min(97, s.ColumnCount - 1)
                If If(s.Cells(r, c).Tag?.ToString(), "") <> "jeondam" Then Continue For
                jcount += 1
                ' The key uses jeondamCellOwner's "r,c" format, e.g. row 5, column 12 gives
                ' "5,12".
                Dim key As String = r & "," & c
                Dim teacher As String = "(이름 없음)"
                ' The defaults are "(이름 없음)" and the cell's own text. Each is replaced only when
                ' the owner entry supplies a non-empty teacher or a non-empty parsed subject.
                Dim placeName As String = SafeGetText(s, r, c).Trim()
                If jeondamCellOwner.ContainsKey(key) Then
                    Dim own = jeondamCellOwner(key)
                    ' Item1 = 전담 선생님
                    If own.Item1 <> "" Then teacher = own.Item1
                    Dim parsed As String = ParseJeondamSubject(own.Item2)
                    If parsed <> "" Then placeName = parsed
                End If
                Dim line As String = teacher & " 선생님 · " & placeName
                ' The dictionary holds counts per line, and the teachers list keeps
                ' first-appearance order. For example, cells for A, B, A give "A … 2시간" then "B …
                ' 1시간".
                If perTeacher.ContainsKey(line) Then
                    perTeacher(line) += 1
                Else
                    perTeacher(line) = 1
                    teachers.Add(line)
                End If
            Next
        Next

        ' With no "jeondam" cells, a hint is returned instead of a summary.
        If jcount = 0 Then
            Return "불러올 전담시간표가 없습니다." & vbCrLf &
                   "전담 선생님이 전담 연간시간표에서 저장해야 표시됩니다."
        End If

        Dim sb As New StringBuilder()
        sb.AppendLine("전담 선생님이 올린 전담 연간시간표를 적용했습니다.")
        sb.AppendLine()
        For Each line In teachers
            sb.AppendLine("  · " & line & "  " & perTeacher(line) & "시간")
        Next
        sb.AppendLine()
        sb.AppendLine($"모두 {jcount}칸을 연두색으로 표시했습니다.")
        ' TrimEnd removes the trailing line break left by the last AppendLine.
        Return sb.ToString().TrimEnd()
    End Function

    ''' <summary>
    ''' After confirmation, scans the same row and column range as the summary. Only "jtime"/"ttime"
    ''' tags are cleared; cells tagged "jeondam" are left alone.
    ''' </summary>
    Private Sub Run특별실전담색초기화()
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim ok = EduMsg.Show("밤색은 특별실, 녹색은 전담시간" & vbCrLf & vbCrLf &
                         "표시된 색을 해제합니다. 계속하시겠습니까?",
                         "특별실/전담 색 초기화", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
        If ok <> DialogResult.Yes Then Return
        Dim s = Spread.ActiveSheet
        Dim 칸수 As Integer = 0
        For r_ As Integer = 2 To s.RowCount - 1
            For c_ As Integer = 8 To Math.Min(97, s.ColumnCount - 1)
                Dim t_ As String = If(s.Cells(r_, c_).Tag?.ToString(), "")
                If t_ = "jtime" OrElse t_ = "ttime" Then
                    s.Cells(r_, c_).Tag = Nothing
                    s.Cells(r_, c_).ForeColor = Color.Black
                    ' Each cleared cell gets black text and a new regular font.
                    s.Cells(r_, c_).Font = New Font("맑은 고딕", 10.0!, FontStyle.Regular)
                    칸수 += 1
                End If
            Next
        Next
        If 칸수 > 0 Then
            ' isDirty is set only when at least one cell changed.
            isDirty = True
            EduMsg.Show($"{칸수}칸의 표시 색을 해제했습니다.", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            EduMsg.Show("해제할 표시가 없습니다.", "특별실/전담 색 초기화", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub
End Class
End Namespace
