' Handles subject entry and related editing on the annual timetable spreadsheet. It covers
' switching the 바·슬·즐 subjects between integrated and split mode, filling one or many cells from
' subject buttons, reacting to typed edits, closing the form, and copying the timetable to another
' class. The editable grid is rows 2 and up, columns 8 to 67, and every path that writes there
' recalculates weekly hours and the summary row afterwards. selTimer_Tick records the active cell
' and selection into lastActiveRow, lastActiveCol and lastSelections only while the sheet has
' focus, so those values survive a button click, and OnSubjectButtonClick reads them. Shared flags
' such as isLoading, bsjReverting and isDirty keep handlers from running during loads or re-entry
' and mark unsaved work.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' 바슬즐 모드 전환 확인창 ↔ CheckedChanged 재진입 방지
    ' 웹 업로드 지연전송 미완료 신호

    ''' <summary>바슬즐 통합/분리 모드 전환 (사용자가 설정창 체크박스 클릭 시).
    ''' 통합→분리: 바·슬·즐 칸 음영 제거.
    ''' 분리→통합: 바·슬·즐·통 칸에 통합교과 음영 복구.
    ''' </summary>
    Private Sub chkBaSeulJeul_CheckedChanged(sender As Object, e As EventArgs) Handles chkBaSeulJeul.CheckedChanged
        ' Reverting the checkbox after a cancelled confirm raises this event again, and this flag
        ' makes that second call return at once instead of asking again.
        If bsjReverting Then Return
        If isLoading OrElse isLoadingAnnual Then Return
        ' Only grades 1 and 2 use the mode, so for a higher thak the checkbox change has no
        ' further effect.
        If thak > 2 Then Return
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim s As SheetView = Spread.ActiveSheet

        ' ─ 모드를 바꾸기 전에 확인창으로 예고. 취소 시 체크박스를 원상 복구.
        ' ★ 출력 캡처 시(또는 EASYEDU_BSJ_TOGGLE=1) 확인창 자동 생략
        Dim confirm As String
        ' The confirmation is skipped when EASYEDU_CAPTURE holds any non-empty value, or when
        ' EASYEDU_BSJ_TOGGLE is exactly "1".
        If String.IsNullOrEmpty(Environment.GetEnvironmentVariable("EASYEDU_CAPTURE")) AndAlso
           Environment.GetEnvironmentVariable("EASYEDU_BSJ_TOGGLE") <> "1" Then
            ' Checked already holds the new value inside CheckedChanged, so True here means the
            ' user is switching to split mode.
            If chkBaSeulJeul.Checked Then
                confirm = "바슬즐 분리 모드로 전환합니다." & vbCrLf &
                          "통합교과 음영이 사라지고 바른생활·슬기로운생활·즐거운생활이" & vbCrLf &
                          "각각 별도 과목으로 처리됩니다." & vbCrLf & vbCrLf &
                          "계속할까요?"
            Else
                confirm = "바슬즐 통합 모드로 전환합니다." & vbCrLf &
                          "'통' 입력이 가능해지고 통합교과 음영이 표시됩니다." & vbCrLf & vbCrLf &
                          "계속할까요?"
            End If
            If EduMsg.Show(Me, confirm, "바슬즐 모드 전환",
                           MessageBoxButtons.OKCancel) <> DialogResult.OK Then
                ' Setting Checked back re-enters this handler, and the Finally clears the flag
                ' even if that nested call throws.
                bsjReverting = True
                Try
                    chkBaSeulJeul.Checked = Not chkBaSeulJeul.Checked
                Finally
                    bsjReverting = False
                End Try
                Return
            End If
        End If

        ' 설정 저장
        AppSettings.gBaSeulJeulSplit = chkBaSeulJeul.Checked
        ' 저장: 연도 전체
        Try
            ' The year-wide key is "바슬즐분리_" followed by gYear, storing "1" for split and "0" for
            ' integrated. Failures are swallowed so the on-screen update below still runs.
            EasyEduDb.SetSetting("바슬즐분리_" & AppSettings.gYear, If(chkBaSeulJeul.Checked, "1", "0"))
        Catch
        End Try
        ' 학년별 모드 (학년 연동으로 전파)
        Try
            ' The per-grade key appends "_" and the grade, so grade 1 writes "바슬즐분리_<year>_1".
            ' Because of the earlier thak > 2 return, this check only filters out values below 1.
            If thak >= 1 AndAlso thak <= 2 Then  ' 학년별 분리 모드는 1~2학년만
                EasyEduDb.SetSetting("바슬즐분리_" & AppSettings.gYear & "_" & thak,
                                     If(chkBaSeulJeul.Checked, "1", "0"))
                ' The same "1"/"0" value is pushed under the name 바슬즐분리 for this grade, alongside
                ' the per-grade database setting.
                GradeAgreement.Push("바슬즐분리", thak,
                                    If(chkBaSeulJeul.Checked, "1", "0"), True)
            End If
        Catch
        End Try

        ' ★★ 바슬즐토글 교육과정 동기화 ★★
        ' 모드가 바뀌면 교육과정 자료를 새 모드에 맞춘다. 바뀐 것이 있으면 알림.
        Try
            ' A non-empty return means curriculum data was changed. The toast shows a fixed
            ' message rather than the returned text.
            Dim note As String = BsjCurriculumSync.SyncOnModeChange(
                chkBaSeulJeul.Checked, AppSettings.gYear)
            If note <> "" Then EduToast.Show(Me, "교육과정 자료를 새 모드에 맞췄습니다 (백업 후 반영)", 1500)
        Catch
        End Try

        ' *** 통합 ↔ 분리 전환 시 바슬즐 관련 셀 즉시 갱신 ***
        If chkBaSeulJeul.Checked Then
            ' ─── 분리: 바·슬·즐 칸의 통합 음영 제거 ───
            For r As Integer = 2 To s.RowCount - 1
                ' Hidden rows are left untouched in both modes.
                If Not s.Rows(r).Visible Then Continue For
                ' Columns 8 to 67 form the timetable area, and the Exit For stops early on a sheet
                ' with fewer columns.
                For c As Integer = 8 To 67
                    If c >= s.ColumnCount Then Exit For
                    Dim bsjText As String = SafeGetText(s, r, c).Trim()
                    ' Split mode resets only 바/슬/즐 cells to white and leaves any "통" cell's
                    ' background as it was.
                    If bsjText = "바" OrElse bsjText = "슬" OrElse bsjText = "즐" Then
                        s.Cells(r, c).BackColor = System.Drawing.Color.White
                    End If
                Next
            Next
        Else
            ' ─── 통합: 바·슬·즐·통 칸에 통합교과 음영 ───
            For r As Integer = 2 To s.RowCount - 1
                If Not s.Rows(r).Visible Then Continue For
                For c As Integer = 8 To 67
                    If c >= s.ColumnCount Then Exit For
                    Dim bsjText As String = SafeGetText(s, r, c).Trim()
                    ' Integrated mode shades "통" cells as well as 바/슬/즐.
                    If bsjText = "바" OrElse bsjText = "슬" OrElse bsjText = "즐" OrElse bsjText = "통" Then
                        ' 통합 셀 → ClrTonghapBg
                        s.Cells(r, c).BackColor = AppSettings.ClrTonghapBg
                    End If
                Next
            Next
            Try
                ' This conversion runs only when switching to integrated, after the shading pass,
                ' and errors from it are ignored.
                ConvertTongToBarSeulJeul()
            Catch
            End Try
        End If
        ' 주당시수 재계산 + 합계 행 갱신
        Try
            ' Weekly hours are recomputed before the summary row is refreshed, and the form is
            ' marked dirty because cell colours and settings changed.
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary(False)
        isDirty = True

        ' 버튼 visibility 즉시 갱신 (모드 변경에 따라 통합교과/바슬즐 버튼 표시/숨김)
        Try
            ' Which subject buttons are shown depends on the mode just saved.
            UpdateSubjectButtonsVisibility()
        Catch
        End Try

        ' ─ 열려 있는 교육과정 편집창에 즉시 알림 ─
        Try
            ' Every open curriculum edit window is told to refresh for the new mode; if one
            ' refresh throws, the loop ends for the rest.
            For Each f As Form In Application.OpenForms
                If TypeOf f Is EduCurriculumEditForm Then
                    DirectCast(f, EduCurriculumEditForm).RefreshForMode()
                End If
            Next
        Catch
        End Try

        ' 화면 갱신
        ApplyCellStyles()
        ' Styles are reapplied before the multi-view render so the render sees the final cell
        ' state.
        RenderMultiView()
    End Sub

    ''' <summary>
    ''' Each button's Tag holds the subject name, and its short form is what gets written into the
    ''' cells.
    ''' </summary>
    Private Sub OnSubjectButtonClick(sender As Object, e As EventArgs) _
        Handles btn국어.Click, btn사회.Click, btn수학.Click, btn과학.Click,
                btn도덕.Click, btn체육.Click, btn음악.Click, btn미술.Click,
                btn영어.Click, btn실과.Click, btn창체.Click,
                btn슬기.Click, btn바른생활.Click, btn즐거운생활.Click
        ' ★ 복구 화면에서는 교과 버튼 클릭으로 편집 불가.
        If restoreViewActive Then Return
        Dim btn As Button = DirectCast(sender, Button)
        Dim subjectName As String = btn.Tag.ToString()
        If Spread.Sheets.Count = 0 Then Exit Sub
        Dim s As SheetView = Spread.ActiveSheet
        If s Is Nothing Then Exit Sub

        ' The default short name is the first character, e.g. "국어" → "국". The lines below override
        ' cases where that is not wanted, e.g. "창체(자)" would otherwise become "창" and is set to
        ' "자".
        Dim shortName As String = Strings.Left(subjectName, 1) '최대한 한글자로
        If subjectName = "바른생활" Then shortName = "바"
        If subjectName = "슬기" Then shortName = "슬"
        If subjectName = "즐거운생활" Then shortName = "즐"
        If subjectName = "창체" Then shortName = "창"
        If subjectName = "실과" Then shortName = "실"
        If subjectName = "창체(자)" Then shortName = "자" '연간은 창체(자)(동)(진)입력

        If subjectName = "창체(동)" Then shortName = "동"
        If subjectName = "창체(진)" Then shortName = "진"

        ' nChanged counts only cells ApplySubjectToCell actually wrote, so clicks on protected
        ' cells leave isDirty and the totals alone.
        Dim nChanged As Integer = 0
        Dim isMulti As Boolean = False

        ' ── 멀티셀 선택 판단 ──
        ' lastSelections의 총 셀 수가 2칸 이상이면 멀티셀.
        If lastSelections IsNot Nothing AndAlso lastSelections.Length > 0 Then
            ' The total is the sum of RowCount × ColumnCount over all ranges, e.g. one 2×3 range
            ' gives 6 and means multi-cell, while a single 1×1 range gives 1 and falls to the
            ' single-cell path.
            Dim nSelTotal As Integer = 0
            For Each sel In lastSelections
                nSelTotal += sel.RowCount * sel.ColumnCount
            Next
            isMulti = nSelTotal > 1
        End If
        Dim _msg As String = String.Format(
            "CLICK: isMulti={0} lastSel={1} ",
            isMulti, If(lastSelections IsNot Nothing, lastSelections.Length.ToString(), "null"))
        If lastSelections IsNot Nothing Then
            For Each r In lastSelections
                _msg &= String.Format("[r{0} c{1} {2}x{3}] ",
                    r.Row, r.Column, r.RowCount, r.ColumnCount)
            Next
        End If
        ' Writes the selection shape to the debug output only and does not affect editing.
        System.Diagnostics.Debug.WriteLine(_msg)
        If isMulti Then
            ' ★ 마우스로 선택된 멀티셀만 채움.
            For Each selRange In lastSelections
                ' Every cell of every range is offered to ApplySubjectToCell, which silently skips
                ' cells outside the grid or protected ones.
                Dim startRow As Integer = selRange.Row
                Dim endRow As Integer = selRange.Row + selRange.RowCount - 1
                For r As Integer = startRow To endRow
                    Dim startCol As Integer = selRange.Column
                    Dim endCol As Integer = selRange.Column + selRange.ColumnCount - 1
                    For c As Integer = startCol To endCol
                        If ApplySubjectToCell(s, r, c, shortName) Then nChanged += 1
                    Next
                Next
            Next
            ' Clearing the stored selection makes the next click single-cell unless the timer
            ' records a new selection first.
            lastSelections = Nothing  ' 멀티입력 후 리셋
        Else
            ' ── 단일셀 처리 (기존) ──
            ' lastActiveRow/Col 추적값을 우선 사용 (타이머로 갱신됨).
            ' 추적값이 없으면 ActiveCell 사용.
            Dim targetRow As Integer = If(lastActiveRow >= 0, lastActiveRow, s.ActiveRowIndex)
            Dim targetCol As Integer = If(lastActiveCol >= 0, lastActiveCol, s.ActiveColumnIndex)

            If ApplySubjectToCell(s, targetRow, targetCol, shortName) Then nChanged += 1

            ' ★ 입력 후 오른쪽 칸으로 이동 (67열 미만일 때)
            If targetCol < 67 Then
                ' After a single entry the cursor moves right, e.g. column 20 → 21, so consecutive
                ' clicks fill a row. Column 67 is the last timetable column, so there it stays
                ' put. Both the tracked column and the sheet's active cell are updated so the next
                ' timer tick agrees with them.
                lastActiveCol = targetCol + 1
                Try
                    s.ActiveRowIndex = targetRow
                    s.ActiveColumnIndex = targetCol + 1
                Catch
                End Try
            End If
        End If

        ' ── 실제로 셀이 변경된 경우에만 상태 갱신 ──
        ' 주당시수 재계산 후 합계 행(UpdateHoursSummary)만 갱신.
        If nChanged > 0 Then
            ' Only real changes mark the form dirty and trigger the weekly-hours and summary
            ' recalculation.
            isDirty = True
            Try
                UpdateWeeklyHours()
            Catch
            End Try
            UpdateHoursSummary(False)
        End If
    End Sub

    ''' <summary>주어진 sheet의 (r,c) 셀 1칸에 교과 shortName을 채움.
    '''  성공 시 True. 보호/조건 위반 셀 건너뜀.</summary>
    Private Function ApplySubjectToCell(s As SheetView, r As Integer, c As Integer,
                                         shortName As String) As Boolean
        ' 범위 검사: 행 2 이상, 열 8 이상 67 이하
        If r < 2 OrElse c < 8 OrElse c > 67 Then Return False

        ' Hidden rows and columns are never written, which matters for multi-range fills that span
        ' them.
        If Not s.Rows(r).Visible Then Return False
        If Not s.Columns(c).Visible Then Return False

        ' A missing Tag becomes "" so the comparisons below work on untagged cells.
        Dim tagStr As String = If(s.Cells(r, c).Tag, "").ToString
        If tagStr <> "fixed" AndAlso
            tagStr <> "holiday" AndAlso
            tagStr <> "eventday" AndAlso
            tagStr <> "event" AndAlso
            tagStr <> "vacation" AndAlso
            tagStr <> "summary" AndAlso
            tagStr <> "sem2_separator" Then
            ' 조용한 건너뜀 필터 — 경고 없음
        Else
            ' Cells tagged fixed, holiday, eventday, event, vacation, summary or sem2_separator
            ' are refused, including when clearing.
            Return False
        End If

        ' Cells tagged jeondam are also refused.
        If tagStr = "jeondam" Then Return False

        Dim val As String = SafeGetText(s, r, c).Trim()
        ' Cells already showing 휴, 대, 행 or 재 keep that marker.
        If val = "휴" OrElse val = "대" OrElse val = "행" OrElse val = "재" Then Return False

        ' ★ 울타리 사유가 있는 열에는 교과를 채우지 않음 (빈 칸 지우기는 예외).
        If shortName <> "" AndAlso 울타리까닭(c) <> "" Then
            Return False
        End If

        ' The value is written before the clear-specific restore below, which inspects the same
        ' cell's Tag.
        s.Cells(r, c).Value = shortName

        ' 칸 클리어 시 jtime/ttime Tag/스타일 복원
        If shortName = "" Then
            ' When clearing a cell tagged jtime or ttime, the tag is dropped and the colour and
            ' font are reset to the plain look.
            Dim rowTagStr As String = If(s.Cells(r, c).Tag, "").ToString()
            If rowTagStr = "jtime" OrElse rowTagStr = "ttime" Then
                s.Cells(r, c).Tag = Nothing
                s.Cells(r, c).ForeColor = Color.Black
                s.Cells(r, c).Font = New Font("맑은 고딕", 10.0!, FontStyle.Regular)
            End If
        End If

        ' ★ 합쳐보기 보는 중 라이브 보강: 버튼 입력도 부모 셀 변경으로 취급
        KickDualLive()
        ' True tells the caller the cell was written, so it is counted in nChanged.
        Return True
    End Function

    ' ============ 선택 범위 추적 (멀티셀 교과 채우기용) ============

    Private Sub selTimer_Tick(sender As Object, e As EventArgs) Handles selTimer.Tick
        ' 현재 활성 셀과 선택 범위를 lastSelections에 저장
        Try
            ' The tick can fire while the form or spreadsheet is being disposed, so it stops early
            ' then; any other error is swallowed.
            If Spread Is Nothing OrElse Spread.IsDisposed OrElse Me.IsDisposed Then Return
            ' Without focus the stored values are kept, which preserves the user's selection after
            ' focus moves to a subject button.
            If Not Spread.Focused Then Return  ' focus 없는 상태에서 정리하지 않음

            Dim s As SheetView = Spread.ActiveSheet
            If s Is Nothing Then Return
            ' These tracked indexes take priority over ActiveRowIndex in the single-cell path of
            ' OnSubjectButtonClick.
            lastActiveRow = s.ActiveRowIndex
            lastActiveCol = s.ActiveColumnIndex

            ' GetSelections may return several ranges when the user selected non-contiguous
            ' blocks.
            Dim sels() As CellRange = s.GetSelections()
            If sels IsNot Nothing AndAlso sels.Length > 0 Then
                ' Copying each range into a new CellRange keeps the stored selection independent
                ' of the arrays returned from the sheet.
                Dim tmp(sels.Length - 1) As CellRange
                For ii As Integer = 0 To sels.Length - 1
                    ' 선택 범위 파라미터 정보 저장
                    tmp(ii) = New CellRange(sels(ii).Row, sels(ii).Column, sels(ii).RowCount, sels(ii).ColumnCount)
                Next
                ' lastSelections is replaced only when a selection exists, so an empty result
                ' keeps the previous ranges.
                lastSelections = tmp
            End If
        Catch
        End Try
    End Sub

    ' ============================================
    ' 이벤트
    ' ============================================

    Private Sub fp1_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles Spread.Change
        ' Loads fill cells programmatically, and returning here keeps them from marking the form
        ' dirty.
        If isLoading OrElse isLoadingAnnual Then Exit Sub

        Dim r As Integer = e.Row
        Dim c As Integer = e.Column

        ' 시간표 영역(행2~, 열8~67)에서만 처리
        If r < 2 Then Exit Sub
        ' Edits outside columns 8 to 67, or above row 2, do not affect hours and are ignored.
        If c < 8 OrElse c > 67 Then Exit Sub

        ' A typed edit marks the form dirty, recomputes weekly hours and the summary row, and
        ' updates the dual view the same way a button entry does.
        isDirty = True
        Try
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary(False)
        KickDualLive()  ' ★ 합쳐보기 보는 중: 부모 시간표 입력 라이브 반영
    End Sub

    Private Sub YearTimetableForm_FormClosing(sender As Object,
        e As FormClosingEventArgs)

        ' 1) 미저장 처리
        If 미저장있음() Then
            ' During application shutdown, flagged by HomeForm.종료중, no save prompt appears and
            ' unsaved edits are not saved here.
            If HomeForm.종료중 Then
            Else
                Dim dr As DialogResult =
                EduMsg.Show($"{thak}학년 {tban}반 연간시간표가 바뀌었습니다. 저장하시겠습니까?",
                            "확인", MessageBoxButtons.YesNoCancel,
                            MessageBoxIcon.Question)

                ' Cancel keeps the form open and skips all cleanup below.
                If dr = DialogResult.Cancel Then
                    e.Cancel = True
                    Exit Sub
                End If

                If dr = DialogResult.Yes Then
                    ' A failed save also keeps the form open so the edits are not lost.
                    If 지금저장() = False Then
                        Try
                            EduMsg.Show("저장하지 못했습니다. 창을 닫지 않습니다." &
                                        vbCrLf & "[저장] 단추로 다시 저장해 주세요.", "저장 실패",
                                        MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        Catch
                        End Try
                        e.Cancel = True
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' ★ 웹 업로드 — 창은 바로 닫고(UI 무블로킹), 백그라운드 잡으로 보냅니다.
        '   _webDirty=True일 때만, 비교과·전담은 제외.
        Try
            ' Upload runs only when _webDirty is set, and not while in 비교과 view or when 전담
            ' applies.
            If _webDirty AndAlso Not is비교과조회 AndAlso Not AppSettings.Is전담() Then
                Dim saveLogger As New WebSaveLogger()
                ' The flag is cleared before the job starts, so a later close does not queue a
                ' second upload.
                _webDirty = False
                saveLogger.Year = thak
                saveLogger.Term = tban
                saveLogger.Data = AppSettings.gYear
                ' The job runs on a pool thread and the form closes without waiting for it or
                ' seeing its result.
                Task.Run(New Action(AddressOf saveLogger.SaveAndLog))
            End If
        Catch
        End Try

        ' 이벤트 구독 제거
        Try
            ' The form unsubscribes from every EasyEduDb change event so the closed form is no
            ' longer called; each removal is wrapped separately so one failure does not skip the
            ' others.
            RemoveHandler EasyEduDb.HangsaChanged, AddressOf OnHangsaChangedExternal
        Catch
        End Try

        Try
            RemoveHandler EasyEduDb.학사공휴Changed, AddressOf On학사공휴ChangedExternal
        Catch
        End Try
        Try
            RemoveHandler EasyEduDb.전담Changed, AddressOf On전담ChangedExternal
        Catch
        End Try
        Try
            RemoveHandler EasyEduDb.비교과Changed, AddressOf On비교과ChangedExternal
        Catch
        End Try
        Try
            RemoveHandler EasyEduDb.시수조정Changed, AddressOf On시수조정ChangedExternal
        Catch
        End Try

        ' + 교육과정 이벤트 구독 해지
        Try
            RemoveHandler EasyEduDb.교육과정Changed, AddressOf On교육과정ChangedExternal
        Catch
        End Try
        Try
            RemoveHandler EasyEduDb.교육과정과목Changed, AddressOf On교육과정과목ChangedExternal
        Catch
        End Try

        ' 합쳐보기 떼기(dual)
        If dualMode <> DualKind.None Then
            ' An active dual view is ended before closing.
            Try : EndDualMode(True) : Catch : End Try
        End If
        ' 열려 있는 시수 미리보기 창도 함께 닫는다.
        isMainClosing = True
        If sisuForm IsNot Nothing Then
            Try : sisuForm.Close() : Catch : End Try
        End If
        ' 보는 중이던 창크기·자리 저장
        Try
            Dim root As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            ' When minimized or maximized, RestoreBounds gives the normal-state rectangle, so
            ' reopening restores a usable size.
            Dim rb As System.Drawing.Rectangle = If(Me.WindowState = FormWindowState.Normal,
                Me.Bounds, Me.RestoreBounds)
            My.Computer.Registry.SetValue(root, "SiganpyoLeft", rb.Left)
            My.Computer.Registry.SetValue(root, "SiganpyoTop", rb.Top)
            My.Computer.Registry.SetValue(root, "SiganpyoWidth", rb.Width)
            My.Computer.Registry.SetValue(root, "SiganpyoHeight", rb.Height)
            ' The window state is stored as its integer value next to the bounds.
            My.Computer.Registry.SetValue(root, "SiganpyoState", CInt(Me.WindowState))
            If sisuForm IsNot Nothing Then sisuForm.SavePosition()
        Catch
        End Try
    End Sub

    Private Sub btnSaveOther_Click(sender As Object, e As EventArgs) Handles btnSaveOther.Click
        ' In restore view the copy is refused.
        If BlockIfRestoreView() Then Return  ' 복구 화면 차단
        ' ============================================
        ' 다른 반 이름으로 복사 저장
        ' ============================================
        If is비교과조회 Then
            ' In 비교과 view the homeroom timetable cannot be saved.
            EduMsg.Show("비교과 신분에서는 담임 시간표를 저장할 수 없습니다.", "다른반 이름으로 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If isDirty Then
            Dim dr = EduMsg.Show("저장하지 않은 편집이 있습니다. [예] 저장 후 진행 [아니오] 저장 없이 [취소]", "다른반 이름으로 저장", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If dr = DialogResult.Cancel Then Exit Sub
            ' Yes saves first, No goes ahead with the unsaved edits, and Cancel stops.
            If dr = DialogResult.Yes Then SaveData()
        End If

        ' Nothing means the list could not be fetched and an empty list means the grade has no
        ' classes, so the two get different messages.
        Dim bans As List(Of Integer) = Load정본반목록(CInt(thak))
        If bans Is Nothing Then
            EduMsg.Show("반 명단을 받지 못했습니다 — 잠시 후 다시 시도해 주세요.", "다른반 이름으로 저장", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If
        If bans.Count = 0 Then
            EduMsg.Show($"학교 명부에 {CInt(thak)}학년 반이 없습니다." & vbCrLf &
                        "전체학반설정에서 학반을 먼저 등록해 주십시오.", "다른반 이름으로 저장", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End If

        Dim roomItems = Build반목록(bans)
        Dim dest As 반선택폼.반항목 = Nothing
        Using pick As New 반선택폼
            pick.Setup($"{CInt(thak)}학년 — 저장할 반을 고르세요", roomItems,
                       "기본시간표 1·2학기 + 연간시간표만 저장됩니다")
            If pick.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            dest = pick.고른반
        End Using
        ' Choosing nothing or the current class ends the copy.
        If dest Is Nothing OrElse dest.Ban = tban Then Exit Sub

        If dest.잠김 Then
            ' A locked destination needs its password, keyed as grade-class, e.g. "3-2".
            If Not Verify반비번($"{CInt(thak)}-{dest.Ban}", $"{CInt(thak)}학년 {dest.Ban}반") Then Exit Sub
        End If

        ' A class not yet registered on this PC is registered before copying, and a registration
        ' error stops the copy.
        If dest.로컬미등록 Then
            Dim reg = $"{CInt(thak)}학년 {dest.Ban}반은 아직 이 PC에 등록되어 있지 않습니다." & vbCrLf &
                      "등록하고 저장할까요?" &
                      If(dest.담임 <> "", vbCrLf & vbCrLf & "(담임: " & dest.담임 & ")", "")
            If EduMsg.Show(reg, "다른반 이름으로 저장", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub
            Try
                EasyEduDb.Save학반(CInt(thak), dest.Ban, dest.담임, False, "", dest.반이름, Nothing)
            Catch ex As Exception
                EduMsg.Show("학반 등록 오류: " & ex.Message, "다른반 이름으로 저장", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
        End If

        Dim destLabel = $"{CInt(thak)}학년 {dest.Ban}반" &
                        If(dest.담임 <> "", $"({dest.담임})", "")
        Dim actMsg = $"{destLabel}에 덮어씁니다 — 그 반의 기존 자료는 지워집니다." & vbCrLf & "계속할까요?"
        ' The copy overwrites the destination's data, so the user must confirm explicitly.
        If EduMsg.Show(actMsg, "다른반 이름으로 저장", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Exit Sub

        Try
            ' Copy시간표To returns a message that is shown to the user as is.
            Dim result = Copy시간표To(dest.Ban)
            EduMsg.Show(result, "다른반 이름으로 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("저장 오류: " & ex.Message, "다른반 이름으로 저장", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a sorted, duplicate-free list of class numbers for grade hak from the class list
    ''' returned by EduApiClient.GradeClassLoad.
    ''' </summary>
    Private Function Load정본반목록(hak As Integer) As List(Of Integer)
        Dim jCity As String = If(AppSettings.gCity, "")
        Dim jSchool As String = If(AppSettings.gSchool, "")
        ' The school name gets the suffix 초등학교 if it lacks one, and an empty name is sent
        ' unchanged.
        If jSchool <> "" AndAlso Not jSchool.EndsWith("초등학교") Then jSchool = jSchool & "초등학교"

        Dim 학급목록 As List(Of Dictionary(Of String, String)) = Nothing
        Try
            학급목록 = EduApiClient.GradeClassLoad(jCity, jSchool)
        Catch
            학급목록 = Nothing
        End Try
        ' A failed or null fetch returns Nothing, which the caller treats differently from an
        ' empty list.
        If 학급목록 Is Nothing Then Return Nothing

        Dim bans As New List(Of Integer)
        For Each r As Dictionary(Of String, String) In 학급목록
            Dim gStr As String = If(r.ContainsKey("grade"), If(r("grade"), ""), "")
            Dim jThak As String = gStr.Trim()
            ' The grade text must match exactly, e.g. hak 3 needs "3학년" after trimming.
            If jThak <> CInt(hak) & "학년" Then Continue For
            Dim [cStr] As String = If(r.ContainsKey("class"), If(r("class"), ""), "")
            Dim jBan As Integer = BanNumberOf([cStr])
            ' Numbers below 1, including parse failures, are dropped, and duplicate class numbers
            ' are added once.
            If jBan >= 1 AndAlso Not bans.Contains(jBan) Then bans.Add(jBan)
        Next
        bans.Sort()
        Return bans
    End Function

    ''' <summary>
    ''' Takes the part after the last dash, drops "반" and parses it, e.g. "3-2" → 2 and "2반" → 2.
    ''' Unparsable text returns 0, which the caller discards.
    ''' </summary>
    Private Shared Function BanNumberOf(cls As String) As Integer
        Dim s As String = If(cls, "").Trim()
        Dim dash As Integer = s.LastIndexOf("-"c)
        If dash >= 0 Then s = s.Substring(dash + 1)
        Dim n As Integer = 0
        Integer.TryParse(s.Replace("반", "").Trim(), n)
        Return n
    End Function

End Class
End Namespace
