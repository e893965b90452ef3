' Builds the curriculum grid's right-click menu and wires the grid's cell events, opens another
' school's rows in a locked view-only copy of the form, and starts row drag-and-drop. The Change
' handler writes edited cells to the database using each row's Tag; it skips this while isLoading
' or _suppressChange is raised. EnterViewOnlyMode raises isLoading while it fills the grid for
' that reason, and the drag code raises _suppressChange around DoDragDrop. EnterViewOnlyMode
' stores the rows, label and opener form, which the take button later hands back to the opener.
' Mouse-down arms _dragStartRow and _dragStartPoint, and mouse-move consumes them.
Imports System.Drawing.Drawing2D
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports DevExpress.XtraEditors
Imports System.Text
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' AI 생성 메뉴 색 (연초록)

    ' =====================================================================
    '  필드 정의
    ' =====================================================================

    ' 학년/반/학년도
    ' 과목 전환

    Private WithEvents undoTimer As Timer

    ' 창체 과목

    ' 드래그앤드롭 상태

    ' 드래그앤드롭 중 ChangeEvent 억제 플래그
    ' (SetArrayFormula 등 내부 SetValue 호출이 ChangeEvent 를 유발할 때 일시 비활성화)

    ' 다른 학교 자료 보기 전용 모드

    ' 관리 관련영역버튼

    ' 관련영역 팝업

    Public Function 활성셀설명() As String
        ' Builds a multi-line diagnostic text for the active cell. It reports the row, column and
        ' subject tab, the row header text, the first selection range and the non-empty values of
        ' a few fixed columns. Any exception is returned as an error string instead of being
        ' thrown.
        Try
            If fpSpread Is Nothing OrElse fpSpread.Sheets.Count = 0 Then Return "시트 없음"
            Dim 시트 = fpSpread.ActiveSheet
            Dim 행 = 시트.ActiveRowIndex
            Dim 열 = 시트.ActiveColumnIndex
            Dim sb As New StringBuilder
            sb.AppendLine($"활성 셀: 행 {행} · 열 {열} · 과목탭 {currentSubject}")
            Try
                ' Column 0 of the row header holds the date-period text. A failure here is
                ' swallowed so the rest of the description is still built.
                sb.AppendLine("적용날짜: " & Convert.ToString(시트.RowHeader.Cells(행, 0).Value))
            Catch
            End Try
            Try
                Dim sels = 시트.GetSelections()
                If sels IsNot Nothing AndAlso sels.Length > 0 Then
                    ' Only the first selection is reported. Its last row is Row + RowCount - 1, so
                    ' Row 5 with RowCount 3 prints "5 ~ 7".
                    sb.AppendLine($"선택 영역: 행 {sels(0).Row} ~ {sels(0).Row + sels(0).RowCount - 1} · 열 {sels(0).Column} 폭 {sels(0).ColumnCount}")
                Else
                    sb.AppendLine("선택 영역: 없음")
                End If
            Catch
            End Try
            ' These are the sampled columns. The bounds check below skips any column past the
            ' sheet's width, so narrower subject sheets don't throw.
            Dim cols = {0, 1, 3, 20, 24, 31}
            For Each c In cols
                If c < 시트.ColumnCount Then
                    Dim v = Convert.ToString(시트.Cells(행, c).Value)
                    ' Values longer than 40 characters are cut to their first 40. A 55-character
                    ' topic shows only 40, and empty cells are left out.
                    If v <> "" Then sb.AppendLine($"  c{c} = {If(v.Length > 40, v.Substring(0, 40), v)}")
                End If
            Next
            Return sb.ToString()
        Catch ex As Exception
            Return "오류: " & ex.Message
        End Try
    End Function

    Private Sub EnterViewOnlyMode(rows As DataTable, srcLabel As String, opener As EduCurriculumEditForm)
        ' 보기 전용 진입: 쓰기 기능 숨김. 가져오기 때만 원래 편집 창 갱신.
        isViewOnly = True
        viewOnlyRows = rows
        ' A Nothing label falls back to the default name through the two-argument If. Any other
        ' string passed in is kept as given.
        viewOnlyLabel = If(srcLabel, "다른학교")
        viewOnlyOpener = opener
        Try
            Try
                ' Stopping undoTimer keeps its Tick handler from running while the sheet shows the
                ' other school's rows. A failure to stop it is ignored.
                undoTimer.Stop()
            Catch
            End Try

            ' The grid is refilled only when there are rows and at least one sheet. Otherwise it
            ' keeps whatever it already shows.
            If rows IsNot Nothing AndAlso rows.Rows.Count > 0 AndAlso fpSpread.Sheets.Count > 0 Then
                ' isLoading is raised so the Change handler returns at its first guard and the
                ' refill writes nothing to the database. The previous value is restored in Finally
                ' even if ApplyRowsToGrid throws.
                Dim prevLoading = isLoading : isLoading = True
                Try
                    ' The flag is true when the current subject tab is one of changcheSubjects.
                    ' ApplyRowsToGrid receives it to handle those subjects differently.
                    Dim 창체 = (Array.IndexOf(changcheSubjects, currentSubject) >= 0)
                    DevExpress.WindowsMailClient.Win.Modules.CurriculumSeedBuilder.ApplyRowsToGrid(fpSpread.ActiveSheet, rows, 창체, Nothing)
                Finally
                    isLoading = prevLoading
                End Try
            End If
            ' The rows just loaded are not user edits, so the form starts clean.
            isDirty = False
            Try
                Dim sh0 = fpSpread.ActiveSheet
                ' Every cell is locked and the sheet is protected. The double-click handler's
                ' unlock paths check isViewOnly first, so they cannot reopen cells in this mode.
                sh0.Cells(0, 0, sh0.RowCount - 1, sh0.ColumnCount - 1).Locked = True
                sh0.Protect = True
            Catch
            End Try

            ' 쓰기 버튼 전면 비활성
            For Each c As Control In New Control() {btn저장적용, btn되살리기, btn되살리기우, lbl자료복원, btn다른학교자료, btn1학기, btn2학기, btn새창, btn관련영역편집}
                ' Each write control is hidden on its own. A Nothing entry is skipped, and an
                ' error on one control does not stop the rest.
                Try
                    If c IsNot Nothing Then c.Visible = False
                Catch
                End Try
            Next
            Try : buttonPanel.Visible = False : Catch : End Try
            Try : publisherPanel.Visible = False : Catch : End Try
            Try : subjectTabPanel.Enabled = False : Catch : End Try

            ' The window title shows the source label followed by the view-only marker.
            Text = viewOnlyLabel & "  (보기 전용)"
            Try : headerLabel.Text = "다른학교 자료 — 보기 전용" : lblClassInfo.Text = viewOnlyLabel : Catch : End Try

            ' 가져오기 — 모드 선택 콜백
            Dim btnTake As New SimpleButton()
            ' The take button is created at run time and added to the header panel. Its click
            ' opens the mode menu in OnTakeFromCompareView.
            btnTake.Text = "◀ 이 자료 가져오기"
            btnTake.Size = New Size(150, 30)
            btnTake.Appearance.Font = New Font("맑은 고딕", 9.5, FontStyle.Bold)
            AddHandler btnTake.Click, AddressOf OnTakeFromCompareView
            headerPanel.Controls.Add(btnTake)
            btnTake.BringToFront()
            Dim layout = Sub()
                             ' This places the button 12 pixels right of buttonPanel's right edge,
                             ' or at 1 if that would be smaller, and centres it vertically. A
                             ' 50-pixel header with the 30-pixel button gives Y = 10.
                             Dim m = Math.Max(1, buttonPanel.Right + 12)
                             btnTake.Location = New Point(m, (headerPanel.Height - btnTake.Height) \ 2)
                         End Sub
            layout.Invoke()
            ' The layout reruns whenever the header panel resizes, so the button stays centred.
            ' The outer Catch swallows any failure, which leaves the later steps undone.
            AddHandler headerPanel.Resize, Sub() layout()
        Catch
        End Try
    End Sub

    Private Sub OnTakeFromCompareView(sender As Object, e As EventArgs)
        ' There is nothing to take when no rows were stored or the table is empty.
        If viewOnlyRows Is Nothing OrElse viewOnlyRows.Rows.Count = 0 Then Return
        ' Rows are merged into the form that opened this view. If that form is gone, the user is
        ' told to reopen it instead.
        If viewOnlyOpener Is Nothing OrElse viewOnlyOpener.IsDisposed Then
            EduMsg.Show("원래 편집 창이 닫혀 있어 가져올 수 없습니다." & vbCrLf &
                        "편집 창을 다시 열고 [다른학교 자료]에서 가져오세요.", "다른학교 자료",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' 모드 선택
        Dim mnu As New ContextMenuStrip()
        mnu.Font = New Font("맑은 고딕", 9.5)
        ' Each item calls its own take routine, which chooses how much of the other school's data
        ' is merged.
        mnu.Items.Add("모두 (내용+관련영역)", Nothing, Sub() TakeAllFromCompareView())
        mnu.Items.Add("내용만", Nothing, Sub() TakeContentFromCompareView())
        mnu.Items.Add("관련영역만", Nothing, Sub() TakeRelatedAreaFromCompareView())
        Dim ctl = TryCast(sender, Control)
        ' The menu drops down under the button when the sender is a control. Otherwise it appears
        ' at the cursor.
        If ctl IsNot Nothing Then mnu.Show(ctl, New Point(0, ctl.Height)) Else mnu.Show(Cursor.Position)
    End Sub

    Private Sub TakeFromCompareView(mode As String)
        Try
            ' The merge runs on the opener, not on this view-only form. It receives the mode
            ' string and the source label, and then the opener is brought to the front. Errors are
            ' shown to the user rather than thrown.
            viewOnlyOpener.MergeOtherSchoolRows(viewOnlyRows, mode, viewOnlyLabel)
            viewOnlyOpener.Activate()
        Catch ex As Exception
            EduMsg.Show("가져오기 오류: " & ex.Message, "다른학교 자료",
                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub BuildContextMenu()
        ' Creates the row menu and its items and attaches their click handlers. It also attaches
        ' the grid's LeaveCell, CellClick, Change and CellDoubleClick handlers. Each call attaches
        ' these handlers again.
        Dim menu As New ContextMenuStrip()
        menu.Font = New Font("맑은 고딕", 10)
        menu.BackColor = Color.White
        menu.ShowImageMargin = False

        ' ── 행추가/삭제 ──
        Dim miInsert As New ToolStripMenuItem("  행 삽입 (위)")
        miInsert.ForeColor = Color.FromArgb(47, 111, 180)
        Dim miInsertDown As New ToolStripMenuItem("  행 삽입 (아래)")
        miInsertDown.ForeColor = Color.FromArgb(47, 111, 180)
        Dim miDelete As New ToolStripMenuItem("  행삭제")
        miDelete.ForeColor = Color.FromArgb(192, 57, 43)
        ' The menu and the three row-edit items are kept in fields so other members of the class
        ' can reach them after this method returns.
        _ctxRowMenu = menu
        _miInsert = miInsert : _miInsertDown = miInsertDown : _miDelete = miDelete

        ' ── 행이동 ──
        Dim miMoveUp As New ToolStripMenuItem("  ▲ 위로 이동")
        Dim miMoveDown As New ToolStripMenuItem("  ▼ 아래로 이동")

        ' ── 고정시간 ──
        Dim miFixedSet As New ToolStripMenuItem("  ● 고정시간 설정")
        miFixedSet.ForeColor = AppSettings.ClrFixedFg
        Dim miFixedClear As New ToolStripMenuItem("  ○ 고정 해제")

        Dim miFixedList As New ToolStripMenuItem("  고정시간 전체보기")
        miFixedList.ForeColor = AppSettings.ClrFixedFg
        ' Each item's lambda only forwards to an Invoke or Run routine, so the same actions can be
        ' reached from elsewhere.
        AddHandler miFixedSet.Click, Sub() InvokeFixedTime()
        AddHandler miFixedClear.Click, Sub() InvokeUnfixTimeClick()
        AddHandler miFixedList.Click, Sub() InvokeFixedView()

        Dim miUndo As New ToolStripMenuItem("  되살리기")
        Dim miSave As New ToolStripMenuItem("  원본으로 저장 (관리자)")
        miSave.ForeColor = Color.FromArgb(192, 57, 43)

        AddHandler miMoveUp.Click, Sub() InvokeMoveUp()
        AddHandler miMoveDown.Click, Sub() InvokeMoveDown()
        AddHandler miInsert.Click, Sub() InvokeInsertRow()
        AddHandler miInsertDown.Click, Sub() InvokeInsertRowBelow()
        AddHandler miDelete.Click, Sub() InvokeDeleteRow()

        Dim miTabSave As New ToolStripMenuItem("  저장(적용)")
        miTabSave.ForeColor = Color.FromArgb(211, 162, 56)
        miTabSave.Font = New Font("맑은 고딕", 10, FontStyle.Bold)

        Dim miOpen As New ToolStripMenuItem("  원본 불러오기")
        miOpen.ForeColor = Color.FromArgb(47, 111, 180)

        ' ── 과거편성 참조 (현재 숨김) ──
        Dim miTabRef As New ToolStripMenuItem("  📚 남들은 어떻게 추가했나")
        miTabRef.ForeColor = Color.FromArgb(47, 111, 180)
        ' This item is still wired and added to the menu, but stays hidden.
        miTabRef.Visible = False
        Dim miSuggestRel As New ToolStripMenuItem("  🔗 관련영역 추천 (전국 사전)")
        miSuggestRel.ForeColor = Color.FromArgb(47, 111, 180)
        Dim miAIGen As New ToolStripMenuItem("  ✨ AI 교육과정 생성 (주제→차시)")
        ' AI_GREEN is the light-green colour reserved for the AI generation item.
        miAIGen.ForeColor = AI_GREEN

        AddHandler miTabSave.Click, Sub() InvokeSave()
        AddHandler miUndo.Click, Sub() InvokeUndoLeft()
        AddHandler miSave.Click, Sub() RunSaveAsOriginal()
        AddHandler miOpen.Click, Sub() RunLoadFromOriginal()
        AddHandler miTabRef.Click, Sub() ShowPyeongseongPickerClicked()
        AddHandler miSuggestRel.Click, Sub() ShowKanDictPickerClicked() ' 관련영역 추천
        AddHandler miAIGen.Click, Sub() ShowCurriGeneratorClicked()

        ' 조립 — 영역별 구분선
        menu.Items.AddRange(New ToolStripItem() {
            miInsert, miInsertDown, miDelete,
            New ToolStripSeparator(),
            miMoveUp, miMoveDown,
            New ToolStripSeparator(),
            miFixedSet, miFixedClear, miFixedList,
            New ToolStripSeparator(),
            miTabSave, miUndo,
            New ToolStripSeparator(),
            miSave, miOpen, miTabRef, miSuggestRel, miAIGen
        })

        ' 원본으로 저장은 본점에서만 노출
        If Not AppSettings.IsHQ() Then miSave.Visible = False

        ' ── 관련영역 팝업: 다른 셀로 이동하면 닫기 ──
        AddHandler fpSpread.LeaveCell, Sub(s2, ev2)
                                           ' The related-area popup records the cell it was opened
                                           ' for. Moving to any other row or column closes it, and
                                           ' when no popup exists the handler does nothing.
                                           If _areaPopup Is Nothing Then Return
                                           If ev2.NewRow <> _areaPopupRow OrElse ev2.NewColumn <> _areaPopupCol Then Hide영역팝업()
                                       End Sub

        AddHandler fpSpread.CellClick, Sub(sender, ev)
                                           ' Row 0 is skipped, so clicks there never reach the
                                           ' rest of the handler.
                                           If ev.Row < 1 Then Return
                                           Dim sh = fpSpread.ActiveSheet
                                           Dim c = sh.Cells(ev.Row, ev.Column)
                                       End Sub

        ' ── TAG 참조 갱신: 그리드 셀 편집 시 DB 동기화 ──
        AddHandler fpSpread.Change, Sub(s2, ev2)
                                        ' The guards run in a fixed order: loading, suppressed
                                        ' changes, then the header row. Only after them is the
                                        ' row's Tag read.
                                        If isLoading Then Return
                                        If _suppressChange Then Return  ' ✨ 자동 채움 중 — TAG 갱신 불필요
                                        If ev2.Row < 1 Then Return
                                        Dim sh = fpSpread.ActiveSheet
                                        Dim row = ev2.Row, col = ev2.Column
                                        Try
                                            ' The Tag must hold "id|number". For example, "A12|3"
                                            ' gives id "A12" and number 3. A missing Tag, no "|",
                                            ' an empty id or a number that is not positive ends
                                            ' the handler without a write.
                                            Dim rowTag = sh.Rows(row).Tag
                                            If rowTag Is Nothing Then Return
                                            Dim tagStr = rowTag.ToString()
                                            If Not tagStr.Contains("|") Then Return

                                            Dim parts = tagStr.Split("|"c)
                                            Dim actID = parts(0)
                                            ' If the number does not parse, TryParse leaves 0, and
                                            ' the next check rejects it.
                                            Dim actNum As Integer = 0 : Integer.TryParse(parts(1), actNum)
                                            If actID = "" OrElse actNum <= 0 Then Return

                                            '  컬럼 인덱스 → DB 컬럼명 매핑
                                            Dim dbCol As String = Nothing
                                            ' Only these grid columns are saved. An edit in any
                                            ' other column returns without touching the database.
                                            Select Case col
                                                Case 24 : dbCol = "행사명"
                                                Case 27 : dbCol = "차시"
                                                Case 31 : dbCol = "학습주제"
                                                Case 34 : dbCol = "학습활동"
                                                Case 36 : dbCol = "쪽수"
                                                Case 38 : dbCol = "준비물"
                                                Case 41 : dbCol = "관련영역1"
                                                Case 42 : dbCol = "관련영역2"
                                                Case 43 : dbCol = "관련영역3"
                                                Case 45 : dbCol = "평가계획"
                                                Case 46 : dbCol = "비고"
                                            End Select
                                            If dbCol Is Nothing Then Return

                                            Dim cellVal = SafeGet(sh, row, col)
                                            ' thak, the activity id and the number together select
                                            ' the record whose named field is updated. isDirty is
                                            ' set only after that call succeeds.
                                            EasyEduDb.Update학년행사Field(thak, actID, actNum, dbCol, cellVal)
                                            isDirty = True
                                        Catch ex As Exception
                                            ' On a database error the edited value stays in the
                                            ' grid and the user sees the message.
                                            EduMsg.Show("DB 반영 오류: " & ex.Message, "교육과정 편집",
                                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                                        End Try
                                    End Sub

        ' ── 더블클릭 ──
        AddHandler fpSpread.CellDoubleClick, Sub(s2, ev2)
                                                 ' The first cell's fore colour decides the action.
                                                 ' The event colour opens the event popup, or unlocks
                                                 ' the row when its header does not parse. The
                                                 ' non-curricular colour opens that popup. A
                                                 ' fixed-time colour asks before unlocking. Any other
                                                 ' row opens the achievement picker when HaekColumn
                                                 ' is clicked. Row 0 is ignored.
                                                 If ev2.Row < 1 Then Return
                                                 Dim sh = fpSpread.ActiveSheet
                                                 Dim r = ev2.Row
                                                 Dim fc = sh.Cells(r, 0).ForeColor
                                                 If fc.ToArgb() = AppSettings.ClrEventFg.ToArgb() Then
                                                     Try
                                                         Dim 날짜 = "" : Dim 교시 = 0
                                                         If RowHeader날짜교시(sh, r, 날짜, 교시) Then
                                                             YearTimetableForm.행사팝업열기(Me, thak, 날짜, 교시, Cursor.Position)
                                                             ' The event popup takes priority. The unlock code
                                                             ' below runs only when the header has no usable date
                                                             ' and period, or the popup call throws.
                                                             Return
                                                         End If
                                                     Catch
                                                     End Try
                                                     ' In view-only mode the row stays locked.
                                                     If isViewOnly Then Return
                                                     Dim cc = CurDataCols()
                                                     For Each c In cc
                                                         If c < sh.ColumnCount Then
                                                             Try : sh.Cells(r, c).Locked = False : Catch : End Try
                                                         End If
                                                     Next
                                                     ' Columns 38 and 45 are unlocked in addition to
                                                     ' CurDataCols. The Change handler maps them to the
                                                     ' 준비물 and 평가계획 fields.
                                                     Try : sh.Cells(r, 38).Locked = False : Catch : End Try
                                                     Try : sh.Cells(r, 45).Locked = False : Catch : End Try
                                                     sh.SetActiveCell(r, ev2.Column)
                                                     Return
                                                 ElseIf fc.ToArgb() = AppSettings.ClrBigyoRowFg.ToArgb() Then
                                                     Try
                                                         Dim 날짜 = "" : Dim 교시 = 0
                                                         If RowHeader날짜교시(sh, r, 날짜, 교시) Then
                                                             YearTimetableForm.비교과팝업열기(Me, thak, tban, 날짜, 교시,
                                                                                               Cursor.Position)
                                                         End If
                                                     Catch
                                                     End Try
                                                     ' Non-curricular rows only open the popup and are
                                                     ' never unlocked here.
                                                     Return
                                                 End If
                                                 If IsFixedColor(fc) Then
                                                     If isViewOnly Then Return
                                                     ' The prompt uses the topic in column 31, or the
                                                     ' event name in column 24 when the topic is empty.
                                                     Dim 주제 = SafeGet(sh, r, 31)
                                                     If 주제 = "" Then 주제 = SafeGet(sh, r, 24)
                                                     Dim rr = EduMsg.Show(
                                                     $"「{주제}」 고정시간 행을 편집하시겠습니까?{vbCrLf}{vbCrLf}편집 후 저장(적용)하면 반영됩니다.",
                                                     "고정시간 편집", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                                                     If rr = DialogResult.Yes Then
                                                         Dim cc = CurDataCols()
                                                         For Each c In cc
                                                             If c < sh.ColumnCount Then
                                                                 Try : sh.Cells(r, c).Locked = False : Catch : End Try
                                                             End If
                                                         Next
                                                         Try : sh.Cells(r, 38).Locked = False : Catch : End Try
                                                         Try : sh.Cells(r, 45).Locked = False : Catch : End Try
                                                         sh.SetActiveCell(r, ev2.Column)
                                                     End If
                                                 Else
                                                     If ev2.Column = HaekColumn() Then
                                                         ShowSeongchwiPicker(sh, r, ev2.Column)
                                                         Return
                                                     End If
                                                 End If
                                             End Sub
    End Sub

    Public Sub 줄로이동(날짜 As String, 교시 As Integer, Optional 과목코드 As String = "")
        Try
            BeginInvoke(Sub()
                        End Sub)
        Catch
        End Try
    End Sub

    ' 비교과 팝업: RowHeader에서 날짜/교시 추출 (행사 경로와 동일)
    Private Function RowHeader날짜교시(ByVal sh As SheetView, ByVal row As Integer,
                                   ByRef 날짜 As String, ByRef 교시 As Integer) As Boolean
        날짜 = "" : 교시 = 0
        ' The header text has the form month.day, an optional part in parentheses, a dash and a
        ' period. "3.15(월)-2" gives period 2 and month 3, day 15. The result is the zero-padded
        ' text year-03-15, with the year taken from tyear or else the current year.
        Try
            Dim hv = sh.RowHeader.Cells(row, 0).Value
            Dim rawH As String = If(hv Is Nothing, "", hv.ToString().Trim())
            If rawH = "" Then Return False
            Dim dashIdx = rawH.LastIndexOf("-"c)
            ' The last dash splits off the period. A header with no dash, or one starting with it,
            ' is rejected.
            If dashIdx <= 0 Then Return False
            ' A non-numeric period leaves 교시 at 0, which makes the final check return False.
            Integer.TryParse(rawH.Substring(dashIdx + 1), 교시)
            Dim dateStr = rawH.Substring(0, dashIdx)
            Dim parenIdx = dateStr.IndexOf("("c)
            If parenIdx > 0 Then dateStr = dateStr.Substring(0, parenIdx)
            Dim dp = dateStr.Split("."c)
            ' Only exactly two dot-separated parts are accepted. Any other shape leaves 날짜 empty
            ' and returns False.
            If dp.Length = 2 Then
                Dim mo As Integer = 0 : Dim da As Integer = 0
                Integer.TryParse(dp(0).Trim(), mo)
                Integer.TryParse(dp(1).Trim(), da)
                Dim yr As Integer = CInt(Val(If(tyear <> "", tyear, Date.Now.Year.ToString())))
                ' January and February are placed in the following calendar year. "2.10-1" with
                ' base year Y gives (Y+1)-02-10.
                If mo <= 2 Then yr += 1
                If mo > 0 AndAlso da > 0 Then 날짜 = String.Format("{0}-{1:D2}-{2:D2}", yr, mo, da)
            End If
            Return 날짜 <> "" AndAlso 교시 > 0
        Catch
            Return False
        End Try
    End Function
    Private Function GetRowFromMousePt(pt As Point) As Integer
        ' Returns the grid row under a client point, using the sheet view at position (0, 0). It
        ' returns -1 when there is no sheet or no cell there, or when the lookup throws.
        Try
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return -1
            Dim cell As CellRange = Nothing
            Try
                cell = fpSpread.GetCellFromPixel(0, 0, pt.X, pt.Y)
            Catch
            End Try
            If cell IsNot Nothing AndAlso cell.Row >= 0 Then Return cell.Row
        Catch
        End Try
        Return -1
    End Function
    Private Sub OnSpreadDragMouseDown(sender As Object, e As MouseEventArgs)
        ' Only the left button can arm a drag.
        If e.Button <> MouseButtons.Left Then Return
        Try
            Dim row = GetRowFromMousePt(e.Location)
            ' A drag may start only on a data row (row 1 or below) and in column 0 or 1. Anywhere
            ' else the state is disarmed with -1.
            If row < 1 Then _dragStartRow = -1 : Return
            Dim cell = fpSpread.GetCellFromPixel(0, 0, e.X, e.Y)
            If cell Is Nothing OrElse cell.Column > 1 Then _dragStartRow = -1 : Return
            _dragStartRow = row
            ' The press point is stored so mouse-move can measure distance against the system drag
            ' threshold.
            _dragStartPoint = e.Location
        Catch
            _dragStartRow = -1
        End Try
    End Sub
    Private Sub OnSpreadDragMouseMove(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Return
        ' The drag does not start until the pointer leaves the system drag rectangle on either
        ' axis. With a 4 by 4 size, a move of dx 2, dy 5 starts it because dy is not below 4.
        If _dragStartRow < 1 Then Return
        Dim dx = Math.Abs(e.X - _dragStartPoint.X)
        Dim dy = Math.Abs(e.Y - _dragStartPoint.Y)
        If dx < SystemInformation.DragSize.Width AndAlso
           dy < SystemInformation.DragSize.Height Then Return
        Try
            ' If no payload can be built for the row, the state is disarmed and nothing is
            ' dragged.
            Dim payload = BuildDragPayload(_dragStartRow)
            If payload Is Nothing Then _dragStartRow = -1 : Return
            ' The state is disarmed before the modal DoDragDrop, so later move events cannot start
            ' a second drag.
            _dragStartRow = -1
            _suppressChange = True
            fpSpread.Focus()
            Try
                Dim effects As DragDropEffects
                ' Fixed-time and event rows may only be copied. Other rows allow copy or move,
                ' which matches what OnSpreadDragOver offers.
                If payload.IsFixedRow OrElse payload.IsEventRow Then
                    effects = DragDropEffects.Copy
                Else
                    effects = DragDropEffects.Copy Or DragDropEffects.Move
                End If
                fpSpread.DoDragDrop(payload, effects)
            Finally
                ' Finally clears the flag after the drop completes or throws. The outer Catch
                ' clears it as well when the payload step fails.
                _suppressChange = False
            End Try
        Catch
            _suppressChange = False
        End Try
    End Sub
    Private Sub OnSpreadDragOver(sender As Object, e As DragEventArgs)
        ' Only this form's curriculum payload is accepted. Any other data shows the no-drop
        ' cursor.
        If Not e.Data.GetDataPresent(GetType(CurriculumDragPayload)) Then
            e.Effect = DragDropEffects.None : Return
        End If
        ' Bit 8 of KeyState is the Ctrl key. Holding it turns a move into a copy, while fixed-time
        ' and event rows are always copied.
        Dim ctrlDown As Boolean = (e.KeyState And 8) = 8
        Dim payload = DirectCast(e.Data.GetData(GetType(CurriculumDragPayload)), CurriculumDragPayload)
        If payload Is Nothing Then
            e.Effect = DragDropEffects.None
        ElseIf payload.IsFixedRow OrElse payload.IsEventRow Then
            e.Effect = DragDropEffects.Copy
        ElseIf ctrlDown Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.Move
        End If
    End Sub

End Class
End Namespace
