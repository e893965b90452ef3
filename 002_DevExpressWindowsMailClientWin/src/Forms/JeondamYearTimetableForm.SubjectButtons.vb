' Subject buttons write abbreviated subject names into the editable cells of the active timetable
' sheet. They either fill every cell of the last remembered selection, or fill one cell and then
' step one column right. selTimer_Tick copies the active cell and selection into lastActiveRow,
' lastActiveCol and lastSelections only while the grid has focus, and OnSubjectButtonClick reads
' those fields rather than the live selection, so the values stay as they were when the grid last
' had focus. ApplySubjectToCell decides cell by cell whether a write is allowed. Any accepted
' write or grid edit sets isDirty and refreshes the hour totals. The remaining handlers cover the
' confirmed upload, saving under another class number and the full re-sort, and on close they save
' window positions and release the preview window.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

        ' ======================================================================
        ' =========================== [ 1단계: 변수 및 상수 선언 ]
        ' ======================================================================

        ' 반 번호 최대값

        ' 마지막 선택 셀 저장 (Timer로 추적, 중간 SelectionChanged 덮어쓰기 방지)


        ' ======================================================================
        ' =========================== [ 1-b: 확정 업로드 EduDb → API → 홈 알림 ]
        ' ======================================================================
        Private Sub ConfirmShareToHomeroom()
            ' Stops at once when EnsureEditable reports the timetable can't be edited, so nothing
            ' is saved or uploaded.
            If Not EnsureEditable() Then Return

            ' The text from 실시간대상학반 is used only in the confirmation prompt, so the user sees the
            ' target before anything is sent.
            Dim tgt As String = 실시간대상학반()
            Dim ok = EduMsg.Show(
                "전담연간시간표를 저장하고 학교에 확정본으로 올립니다. 계속할까요?" & Environment.NewLine & "대상: " & tgt,
                "확정 보내기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Any answer other than Yes cancels before any save.
            If ok <> DialogResult.Yes Then Return

            Me.Cursor = Cursors.WaitCursor
            ' res holds the outcome: the upload's returned text, or an error text built from the
            ' exception, so a throw in either SaveData or the upload ends in the same failure
            ' message.
            Dim res As String = ""
            Try
                ' 1) 로컬 저장 (메모리)
                SaveData()
                ' 2) 명시적 확정 업로드
                res = EasyEduWebApi.Save전담연간ToWeb(False)
            Catch ex As Exception
                res = "오류: " & ex.Message
            Finally
                ' The cursor is reset in Finally, so it never stays a wait cursor even when
                ' SaveData or the upload throws.
                Me.Cursor = Cursors.Default
            End Try

            ' Only the exact text OK counts as success; any other returned text is shown to the
            ' user as the failure reason.
            If res = "OK" Then
                ' ★ 내가 올린 stamp 는 '이미 본 것'으로 마킹 → 나중에 받기/자동확인이
                '   내가 모르는 새 갱신을 확인 필요로 정확히 판별하도록 한다.
                Try
                    ' The stamp is read back from GetShareInfo after the upload; if either call
                    ' throws, the error is swallowed and the success message still appears.
                    SchoolShareState.SetReceivedStamp("jeondam",
                        SchoolShareState.GetShareInfo("jeondam").Stamp)
                Catch
                End Try
                EduMsg.Show("확정본을 올렸습니다." & Environment.NewLine &
                            "담임 선생님이 홈 알림 또는 [자료 받기]에서 받아 가면 연간시간표에 표시됩니다.",
                            "담임에게 확정 보내기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                EduMsg.Show("확정본 올리기 실패: " & res, "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Sub

        ' ======================================================================
        ' =========================== [ 2단계: 폼 덮어씌우기 (이벤트 핸들러 연결) ]
        ' ======================================================================

        Private Sub btnSubjectFind_Click(sender As Object, e As EventArgs) Handles btnSubjectFind.Click
            ' Passes the same arguments straight to OnSubjectFindClick.
            OnSubjectFindClick(sender, e)
        End Sub

        Private Sub cboSemester_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSemester.SelectedIndexChanged
            ' Skips semester changes raised while the form or the annual data is loading, so
            ' filling the combo box doesn't run OnSemesterChanged.
            If isLoading OrElse isLoadingAnnual Then Return
            OnSemesterChanged(sender, e)
        End Sub


        ' ======================================================================
        ' =========================== [ 3단계: 버튼 및 셀 전체 수정 ]
        ' ======================================================================

        ' ======================================================================
        ' ========[ OnSubjectButtonClick: 과목버튼 상하좌우 스마트입력 ]===========
        ' ------------------------------------------------------------------------
        ' 동작 순서 (버튼 클릭 시점에 사용):
        '   1) 선택(범위) 확인  → lastSelections 사용
        '   2) 비어있으면 방향키 기준 셀 결정 (lastActiveRow / lastActiveCol)
        '   3) 셀 쓰기: 다중 선택이면 범위 전체, 아니면 단일 셀
        '   4) 단일 셀 쓰기 후 lastActiveCol 한 칸 앞으로 진행
        ' ======================================================================
        Private Sub OnSubjectButtonClick(sender As Object, e As EventArgs) Handles btn국어.Click, btn사회.Click, btn수학.Click, btn과학.Click, btn도덕.Click, btn체육.Click, btn음악.Click, btn미술.Click, btn영어.Click, btn실과.Click, btn창체.Click, btn슬기.Click, btn바른생활.Click, btn즐거운생활.Click
            Dim btn As Button = DirectCast(sender, Button)
            ' The button's Tag carries the full subject name; a button whose Tag is Nothing would
            ' throw here.
            Dim subjectName As String = btn.Tag.ToString()
            If SpreadView.Sheets.Count = 0 Then Return
            Dim s As SheetView = SpreadView.ActiveSheet
            If s Is Nothing Then Return

            ' The abbreviation defaults to the first character, e.g. 국어 gives 국; the lines below
            ' set it explicitly for the listed multi-character names.
            Dim shortName As String = Strings.Left(subjectName, 1)
            If subjectName = "바른생활" Then shortName = "바"
            If subjectName = "슬기" Then shortName = "슬"
            If subjectName = "즐거운생활" Then shortName = "즐"
            If subjectName = "창체" Then shortName = "창"
            If subjectName = "실과" Then shortName = "실" ' ★ '실과' 버튼 지원

            Dim cellCount As Integer = 0
            Dim isMulti As Boolean = False

            ' ---------- 1) 선택 영역 진단 ----------
            If lastSelections IsNot Nothing AndAlso lastSelections.Length > 0 Then
                ' tc adds up the cells of all stored ranges: one 2x3 range plus one 1x1 range
                ' gives 7, so isMulti is true, while a lone 1x1 range gives 1 and takes the
                ' single-cell path.
                Dim tc = 0
                For Each sel In lastSelections
                    tc += sel.RowCount * sel.ColumnCount
                Next
                isMulti = (tc > 1)
            End If
            ' Builds a trace of the stored ranges for debug output only; it has no effect on what
            ' is written.
            Dim dbg_CLICK As String = $"CLICK: isMulti={isMulti} lastSel={If(lastSelections IsNot Nothing, lastSelections.Length.ToString(), "null")} "
            If lastSelections IsNot Nothing Then
                For Each sl In lastSelections
                    dbg_CLICK &= $"[r{sl.Row} c{sl.Column} {sl.RowCount}x{sl.ColumnCount}] "
                Next
            End If
            System.Diagnostics.Debug.WriteLine(dbg_CLICK)

            ' ---------- 2) 쓰기 (★ 다중 선택이면 먼저 처리) ----------
            If isMulti Then
                ' ★ 다중 선택: lastSelections 각 범위 순회
                For Each rng In lastSelections
                    ' Each range expands to inclusive bounds: Row 3, RowCount 2, Column 10,
                    ' ColumnCount 3 covers rows 3 to 4 and columns 10 to 12, six cells, each
                    ' handed to ApplySubjectToCell, which may refuse some.
                    Dim r1 As Integer = rng.Row
                    Dim r2 As Integer = rng.Row + rng.RowCount - 1
                    For rr = r1 To r2
                        Dim c1 As Integer = rng.Column
                        Dim c2 As Integer = rng.Column + rng.ColumnCount - 1
                        For cc = c1 To c2
                            ' cellCount counts only cells ApplySubjectToCell actually wrote, so
                            ' refused cells never mark the form dirty.
                            If ApplySubjectToCell(s, rr, cc, shortName) Then cellCount += 1
                        Next
                    Next
                Next
                ' Clearing the stored ranges keeps the next click from rewriting the same block;
                ' selTimer_Tick refills the field only when the grid has focus and reports a
                ' selection.
                lastSelections = Nothing
            Else
                ' ★ 단일 선택: 버튼 클릭 시점에 선택된 셀에 쓴다
                Dim row As Integer = If(lastActiveRow >= 0, lastActiveRow, s.ActiveRowIndex)
                Dim col As Integer = If(lastActiveCol >= 0, lastActiveCol, s.ActiveColumnIndex)

                If ApplySubjectToCell(s, row, col, shortName) Then cellCount += 1

                ' ★ 클릭 후 이동: 쓴 뒤 한 칸 오른쪽으로
                If col < 67 Then
                    ' Advancing stops at column 67, the last writable column: from 66 the cursor
                    ' moves to 67, from 67 it stays. Both lastActiveCol and the sheet's active
                    ' cell move, so a quick second click writes the next cell even before the
                    ' timer ticks.
                    lastActiveCol = col + 1
                    ' Errors while moving the sheet's active cell are ignored; lastActiveCol has
                    ' already advanced.
                    Try
                        s.ActiveRowIndex = row
                        s.ActiveColumnIndex = col + 1
                    Catch
                    End Try
                End If
            End If

            ' ---------- 4) 후속 작업 ----------
            If cellCount > 0 Then
                ' Runs only when at least one cell was written.
                isDirty = True

                ' A failure in UpdateWeeklyHours is swallowed, so UpdateHoursSummary still runs.
                Try
                    UpdateWeeklyHours()
                Catch
                End Try
                UpdateHoursSummary()
            End If
        End Sub

        ' ======================================================================
        ' =============== [ ★ ApplySubjectToCell: 단일 셀에 값 쓰기 ] ============
        ' ----------------------------------------------------------------------
        ' 후보에서 제외: 휴/대/행/재 셀, fixed/holiday/event/vacation/summary/sem2_separator/bigyo 태그 셀
        ' 나머지는 FormatCellText 로 반/교사 포맷 처리 후 기입
        ' ======================================================================
        Private Function ApplySubjectToCell(ByVal s As SheetView, ByVal r As Integer, ByVal c As Integer, ByVal shortName As String) As Boolean
            ' (1) 값 입력 가능 범위
            If r < 2 OrElse c < 8 OrElse c > 67 Then Return False

            ' (2) 보이는 행/열만
            If Not s.Rows(r).Visible Then Return False
            ' Writable cells are rows from 2 and columns 8 to 67, the same block fp1_Change
            ' watches. Hidden rows and columns are skipped, so a range spanning hidden columns
            ' fills only the visible ones.
            If Not s.Columns(c).Visible Then Return False

            ' (3) 태그 기반 차단 (행사 전담, 기본시간표 편성 셀 등은 건너뛰기)
            Dim tag As String = If(s.Cells(r, c).Tag, "").ToString()

            ' A cell with no Tag becomes an empty string and passes this check. Any of the listed
            ' tags makes the cell unwritable here.
            If tag = "fixed" OrElse tag = "holiday" OrElse tag = "event" OrElse
               tag = "vacation" OrElse tag = "summary" OrElse
               tag = "sem2_separator" OrElse tag = "bigyo" Then Return False

            ' Cells whose trimmed text is already one of these four markers are kept, so a subject
            ' never overwrites them.
            Dim txt As String = SafeGetText(s, r, c).Trim()
            If txt = "휴" OrElse txt = "대" OrElse txt = "행" OrElse txt = "재" Then Return False

            ' (4) 약어 → 전체명 변환 (있으면)
            Dim writeText As String = shortName
            ' The raw abbreviation is written unless it is a key of subjectColMap or one of the
            ' listed extra codes. In that case FormatCellText builds the text from it together
            ' with selectedGrade and selectedBan.
            If shortName <> "" AndAlso shortName <> "휴" AndAlso shortName <> "대" AndAlso shortName <> "행" AndAlso shortName <> "재" Then
                If subjectColMap.ContainsKey(shortName) OrElse shortName = "자" OrElse shortName = "동" OrElse shortName = "진" OrElse shortName = "입" OrElse shortName = "창" Then
                    writeText = FormatCellText(shortName, selectedGrade, selectedBan)
                End If
            End If

            ' Returns True after writing even if the new text equals the old one, so the caller
            ' still counts the cell.
            s.Cells(r, c).Value = writeText
            Return True
        End Function

        ' ======================================================================
        ' =========================== [ 선택 추적 Timer ]
        ' ----------------------------------------------------------------------
        ' 과목 버튼 클릭 시점에 쓰기 위해 마지막 활성 셀(lastActiveRow/Col)과
        ' 선택 범위(lastSelections)를 Timer 로 저장한다.
        ' ======================================================================
        Private Sub selTimer_Tick(sender As Object, e As EventArgs) Handles selTimer.Tick
            ' Focus 있을 때만 추적 (사이드바 클릭 등 중간 변화 방지)
            If Not SpreadView.Focused Then Return
            ' Any exception is swallowed and leaves the stored values from earlier ticks in place.
            Try
                Dim sv = SpreadView.ActiveSheet
                If sv Is Nothing Then Return
                ' Row and column are stored on every focused tick. lastSelections is replaced only
                ' when the sheet reports at least one selection, so an empty result keeps the
                ' older ranges.
                lastActiveRow = sv.ActiveRowIndex
                lastActiveCol = sv.ActiveColumnIndex

                Dim sels = sv.GetSelections()
                If sels IsNot Nothing AndAlso sels.Length > 0 Then
                    Dim arr(sels.Length - 1) As FarPoint.Win.Spread.Model.CellRange
                    Dim dbg As String = $"sels={sels.Length}: "
                    For i As Integer = 0 To sels.Length - 1
                        ' Each selection is rebuilt as a new CellRange with the same row, column
                        ' and counts, so the stored array holds its own range objects.
                        arr(i) = New FarPoint.Win.Spread.Model.CellRange(sels(i).Row, sels(i).Column, sels(i).RowCount, sels(i).ColumnCount)
                        dbg &= $"[r{sels(i).Row} c{sels(i).Column} {sels(i).RowCount}x{sels(i).ColumnCount}] "
                    Next
                    lastSelections = arr
                End If
            Catch
            End Try
        End Sub

        ' ======================================================================
        ' =========================== [ 수정 감지 ]
        ' ======================================================================
        Private Sub fp1_Change(ByVal sender As Object, ByVal e As FarPoint.Win.Spread.ChangeEventArgs)
            ' Ignores changes made while loading, so filling the grid doesn't set isDirty.
            If isLoading OrElse isLoadingAnnual Then Return
            Dim rowIdx As Integer = e.Row
            Dim colIdx As Integer = e.Column
            ' Only edits inside the writable block (rows from 2, columns 8 to 67) mark the form
            ' dirty and refresh the hour totals. This matches what OnSubjectButtonClick does after
            ' a write.
            If rowIdx >= 2 AndAlso colIdx >= 8 AndAlso colIdx <= 67 Then
                isDirty = True
                Try
                    UpdateWeeklyHours()
                Catch
                End Try
                UpdateHoursSummary()
            End If
        End Sub

        ' ======================================================================
        ' =========================== [ 종료 이벤트 ]
        ' ======================================================================
        Private Sub JeondamYearTimetableForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            ' 1. 이벤트 구독 해제
            Try
                ' Unsubscribes from the shared HangsaChanged event so it no longer calls into this
                ' form; an error here doesn't stop the rest of the closing work.
                RemoveHandler EasyEduDb.HangsaChanged, AddressOf OnHangsaChangedExternal
            Catch
            End Try

            ' ★ 플래그 먼저 설정
            isMainClosing = True

            ' 2. 미리보기 창(SisuPreviewForm)이 있다면 숨기기
            If sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed Then
                Try
                    ' The preview is only hidden here; FormClosed closes and disposes it.
                    sisuForm.Hide()
                Catch
                End Try
            End If

            ' 3. 메인 폼의 시간표 폼(자신) 창의 위치 저장
            Try
                ' Position values go under FormSettings in the current user's registry hive, below
                ' AppSettings.RegRoot.
                Dim key As String = $"HKEY_CURRENT_USER\{AppSettings.RegRoot}\FormSettings"
                ' 최대화 상태에서도 정상 복원 좌표를 저장
                Dim rb As Rectangle = If(WindowState = FormWindowState.Normal, Bounds, RestoreBounds)

                ' When the form is maximized or minimized, RestoreBounds gives the normal-size
                ' rectangle, so the saved coordinates describe a usable window.
                My.Computer.Registry.SetValue(key, "JeondamSiganpyoLeft", rb.Left)
                My.Computer.Registry.SetValue(key, "JeondamSiganpyoTop", rb.Top)
                My.Computer.Registry.SetValue(key, "JeondamSiganpyoWidth", rb.Width)
                My.Computer.Registry.SetValue(key, "JeondamSiganpyoHeight", rb.Height)
                ' The window state is stored as its integer value. These writes and
                ' sisuForm.SavePosition share one Try, so an exception skips whatever follows it.
                My.Computer.Registry.SetValue(key, "JeondamSiganpyoState", CInt(WindowState))

                ' 4. SisuPreviewForm에서도 자기 위치 저장
                If sisuForm IsNot Nothing Then sisuForm.SavePosition()
            Catch
            End Try
        End Sub

        Private Sub JeondamYearTimetableForm_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
            ' ★ sisuForm 이 남아 있으면 닫고 참조를 정리한다.
            Try
                ' Closes and disposes the preview window only if it is still alive, then clears
                ' the reference whether or not that succeeded.
                If sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed Then
                    sisuForm.Close()
                    sisuForm.Dispose()
                End If
            Catch
            End Try
            sisuForm = Nothing
        End Sub


        ' ======================================================================
        ' =========================== [ 다른 반 이름으로 저장 ]
        ' ======================================================================
        Private Sub btnSaveOther_Click(sender As Object, e As EventArgs) Handles btnSaveOther.Click
            ' Asks for a class number with the current one prefilled; a null or empty answer ends
            ' the handler without a message.
            Dim input As String = InputDialog.묻기(Me, "다른 반 이름으로 저장", "저장할 반 번호를 입력하세요 (예: 2)", selectedBan.ToString(), False)
            If String.IsNullOrEmpty(input) Then Return

            Dim saveBan As Integer
            ' Valid class numbers run from 1 to 20, matching the range in the
            ' warning.
            If Not Integer.TryParse(input, saveBan) OrElse saveBan < 1 OrElse saveBan > 20 Then
                EduMsg.Show("유효한 반 번호를 입력하세요 (1~20)", "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Return
            End If
            ' The current class number is refused with an information message.
            If saveBan = selectedBan Then
                EduMsg.Show("현재 반과 같은 번호입니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' The confirmation warns that existing data for the target class will be overwritten.
            Dim msg As String = $"{selectedGrade}학년 {saveBan}반으로 저장합니다. 기존 데이터가 덮어씌워집니다. 계속하시겠습니까?"
            If EduMsg.Show(msg, "확인", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

            Try
                ' SaveToDb is called with selectedBan set to the target and restored in Finally.
                ' With current class 3 and input 2, the save runs as class 2 and selectedBan
                ' returns to 3 even if it throws, after which the outer Catch reports the error.
                Dim origBan As Integer = selectedBan
                selectedBan = saveBan
                Try
                    SaveToDb()
                Finally
                    selectedBan = origBan
                End Try
                EduMsg.Show($"{selectedGrade}학년 {saveBan}반으로 저장 완료!", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ' ======================================================================
        ' =========================== [ 기본시간표로 전체정렬 ]
        ' ======================================================================
        Private Sub btnFullSort_Click(sender As Object, e As EventArgs) Handles btnFullSort.Click
            ' After Yes, control passes to RunFullSort for the current grade and class; any other
            ' answer leaves the grid untouched.
            Dim msg As String = $"'{selectedGrade}학년 {selectedBan}반'의 기본계획으로 전체정렬(학사,공휴,행사,기본시간표) 됩니다." & vbCrLf & "진행하시겠습니까?"
            If EduMsg.Show(msg, "★기본시간표로 전체정렬", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            RunFullSort(True, False)
        End Sub
    End Class
End Namespace
