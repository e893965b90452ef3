Imports System.ComponentModel
Imports System.Media
Imports System.IO
Imports System.IO.Compression
Imports System.Text
Imports System.Runtime.InteropServices
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraLayout
Imports DevExpress.XtraScheduler
Imports FarPoint.Win.Spread
Imports Microsoft.Web.WebView2.WinForms
Imports Font = System.Drawing.Font
Imports FontStyle = System.Drawing.FontStyle
Imports Color = System.Drawing.Color
Imports System.Data.SQLite
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data


Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' 나중(리본) 부분에서도 쓰려고 밖으로 챙겨둔 값

        ' 현재 과목

        ' 변경 감지
        '   currentSubjectName: 현재 과목 표시 이름
        ' 미저장 표식

        ' 스냅샷 이후 셀이 바뀌었는지

#Region " 검증 도우미 "

        ' 한 판 돌리기 — 실행 전후의 내용 목록을 비교하고, 되살리기 1회로 원래대로 돌아오는지 본다.
        Private Sub 검증한판(sb As StringBuilder, 이름 As String, rows As List(Of Integer), 실행 As Action, 지우기 As Boolean)
            ' 검증한판 never throws: it snapshots the sheet, runs 실행 once, appends count, order and
            ' unchanged-content checks to sb, then calls the undo handler once and checks that the
            ' sheet is back to the first snapshot.
            Try
                Dim sh As SheetView = fpSpread.ActiveSheet
                ' These three snapshots are all taken before 실행 runs. The first is compared with
                ' the matching after-snapshot and again with the sheet after the single undo.
                Dim beforeCount As List(Of String) = 내용목록(sh, "")
                Dim beforeOrder As List(Of String) = 내용목록(sh, "")
                ' 임자 있는 줄의 내용은 언제나 그대로여야 한다(안 건드림) → 기준을 찍어 둔다.
                Dim beforeOwned As List(Of String) = 내용목록(sh, "")
                ' 임자 없는 줄(지우기 대상)의 내용
                Dim 임자있는내용 As List(Of String) = New List(Of String)()
                ' ownedChips counts the selected rows that IsShiftProtected reports as protected.
                ' Those rows are skipped, so only non-empty 내용한줄 text from unprotected rows goes
                ' into 임자있는내용, the content expected to vanish when 지우기 is True.
                Dim ownedChips As Integer = 0
                ' Example: rows {3,4,5} with row 4 protected and row 5 empty gives ownedChips = 1,
                ' and 임자있는내용 holds only row 3's text.
                For Each r In rows
                    If IsShiftProtected(sh, r) Then ownedChips += 1 : Continue For
                    Dim 한내용 As String = 내용한줄(sh, r)
                    If 한내용 <> "" Then 임자있는내용.Add(한내용)
                Next
                실행.Invoke

                ' The after-snapshots are taken straight after 실행, before the undo, so each
                ' before/after pair covers exactly one action.
                Dim afterCount As List(Of String) = 내용목록(sh, "")
                Dim afterOrder As List(Of String) = 내용목록(sh, "")
                Dim afterOwned As List(Of String) = 내용목록(sh, "")
                ' The header line joins the row numbers with "·" and adds a note only when
                ' protected rows were mixed into the selection.
                sb.AppendLine(이름 & " (줄 " & String.Join("·", rows) &
                              If(ownedChips > 0, " · 임자 있는 줄 " & ownedChips & "개 섞임", "") & ")")
                ' With 12 entries before, 2 collected texts and 지우기 True, the expected count is
                ' 10. Without 지우기 the count must stay at 12.
                Dim expect = beforeCount.Count - If(지우기, 임자있는내용.Count, 0)
                sb.AppendLine("   차시 전 " & beforeCount.Count & "개 → 후 " & afterCount.Count & "개 (기대 " & expect & ")  " &
                              If(afterCount.Count = expect, "합격", "🔴불합격"))

                ' 임자 없는 줄의 차례 — 지우기되는 내용을 뺀 나머지 순서가 그대로여야 한다.
                Dim orderExpect As List(Of String) = New List(Of String)(beforeOrder)
                ' List.Remove drops only the first equal entry per collected text, so a duplicated
                ' text is removed once for each time it was collected.
                If 지우기 Then
                    For Each t In 임자있는내용 : orderExpect.Remove(t) : Next
                End If
                sb.AppendLine("   임자 없는 줄 차례: " & If(목록같음(orderExpect, afterOrder),
                                                  "그대로(합격)", "🔴어긋남 — " & 첫차이(orderExpect, afterOrder)))
                ' 임자 있는 줄의 내용은 움직임이 있어도 안 사라지고 그대로여야 한다.
                sb.AppendLine("   임자 있는 줄 불변: " & If(목록같음(beforeOwned, afterOwned),
                                                  "합격", "🔴불합격 — " & 첫차이(beforeOwned, afterOwned)))
                ' The removed texts are listed only for delete runs, because otherwise 임자있는내용 is
                ' not expected to disappear.
                If 지우기 Then sb.AppendLine("   빠진 내용: " & String.Join(" / ", 임자있는내용))

                ' 되살리기까지 — 원래대로 돌아오는지(무더기 실행취소로, 한 번이면).
                OnUndoLeft(Nothing, EventArgs.Empty)
                ' This snapshot comes after exactly one OnUndoLeft call with a null sender. The
                ' undo check passes only if the content equals the first snapshot element by
                ' element, so the action must be undoable in a single step.
                Dim backCount As List(Of String) = 내용목록(sh, "")
                sb.AppendLine("   되살리기 **1회** → " & backCount.Count & "개, 원래와 " &
                              If(목록같음(beforeCount, backCount), "일치(합격)", "🔴어긋남 — " & 첫차이(beforeCount, backCount)))
            Catch ex As Exception
                ' An exception in the action, the snapshots or the undo ends this run's report
                ' with one line, and any checks not yet written are dropped.
                sb.AppendLine(이름 & " 예외: " & ex.Message)
            End Try
        End Sub

        ' 목록이 같은지 — 길이와 차례가 다 같으면 True.
        Private Function 목록같음(a As List(Of String), b As List(Of String)) As Boolean
            ' Counts are compared first so the index loop below stays in range for both lists. Two
            ' empty lists are equal.
            If a.Count <> b.Count Then Return False
            For i As Integer = 0 To a.Count - 1
                If a(i) <> b(i) Then Return False
            Next
            Return True
        End Function

        ' 어디서 어긋나는지 찾아 알려준다.
        Private Function 첫차이(a As List(Of String), b As List(Of String)) As String
            ' Only the shared prefix is scanned. Example: a = [x,y,z] and b = [x,q] report index 1
            ' as "[y] ↔ [q]". If the prefix matches but the lengths differ, the counts are
            ' reported. Equal lists return "", so callers use this only after 목록같음 has failed.
            Dim m As Integer = Math.Min(a.Count, b.Count)
            For i As Integer = 0 To m - 1
                If a(i) <> b(i) Then Return "첫 어긋남 " & i & "번째: [" & a(i) & "] ↔ [" & b(i) & "]"
            Next
            If a.Count <> b.Count Then Return "개수 " & a.Count & " ↔ " & b.Count
            Return ""
        End Function

        ' 줄 번호 다시 매기기 — 자료 있는 줄에 위에서부터 +1 씩 차례대로 붙인다.
        Private Sub RenumberSeq(s As SheetView)
            ' Row 0 is never numbered because the loop starts at 1. Numbers go into column 0, and
            ' also into column 20 in the non-창체 layout.
            Dim 창체 = Is창체양식()
            Dim cnt As Integer = 1
            For i As Integer = 1 To s.RowCount - 1
                ' In the non-창체 layout a protected row keeps its cells untouched but still uses up
                ' a number. Example: data, protected, data gives 1, (unchanged), 3.
                If IsShiftProtected(s, i) AndAlso Not 창체 Then
                    cnt += 1
                    Continue For
                End If
                Dim 그줄있음 As Boolean
                If 창체 Then
                    ' +1 또는 +3 칸에 내용이 있는 줄만 번호를 붙인다.
                    그줄있음 = Not String.IsNullOrWhiteSpace(SafeGet(s, i, 1)) OrElse
                               Not String.IsNullOrWhiteSpace(SafeGet(s, i, 3))
                Else
                    ' +22 또는 +24 칸, 또는 +31(시수) 칸에 내용이 있으면 자료 있는 줄이다.
                    그줄있음 = Not (String.IsNullOrWhiteSpace(SafeGet(s, i, 22)) AndAlso String.IsNullOrWhiteSpace(SafeGet(s, i, 24))) _
                               OrElse Not String.IsNullOrWhiteSpace(SafeGet(s, i, 31))
                End If
                ' Rows without data get their number cleared, so after deleting or moving rows no
                ' old number stays behind on an empty row.
                If 그줄있음 Then
                    s.Cells(i, 0).Value = cnt
                    If Not 창체 Then s.Cells(i, 20).Value = cnt
                    cnt += 1
                Else
                    s.Cells(i, 0).Value = Nothing
                    If Not 창체 Then s.Cells(i, 20).Value = Nothing
                End If
            Next
        End Sub
#End Region

#Region "IAppSession 구현 — 완료/변경 감지"

        ''' <summary>
        ''' In the view-only 전담/비교과 modes this always reports nothing unsaved. Otherwise the answer
        ''' is isDirty.
        ''' </summary>
        Public Overrides Function 미저장있음() As Boolean
            ' 조회 전용 화면(전담/비교과) — 닫을 때 묻지 않는다.
            If AppSettings.Is전담() OrElse AppSettings.Is비교과() Then Return False
            Return isDirty
        End Function
        ''' <summary>
        ''' OnSave is called with a null sender, so the success message box is suppressed. OnSave
        ''' catches its own failures and shows them, so the result comes from isDirty afterwards: a
        ''' database failure sets it back to True and this returns False.
        ''' </summary>
        Public Overrides Function 지금저장() As Boolean
            ' 조회 전용 화면(전담/비교과) — 저장할 것이 없다, 그냥 지난다.
            If AppSettings.Is전담() OrElse AppSettings.Is비교과() Then Return True
            Try
                OnSave(Nothing, EventArgs.Empty)
            Catch
                Return False
            End Try
            Return Not isDirty
        End Function

        Public Overrides Function 저장이름() As String
            Return "교육과정 편집"   ' 화면과 같은 이름 — 묵었다고 묻기에 쓴다.
        End Function

#End Region

#Region "이벤트"
        ' 전담/비교과에서는 이 화면이 담임 교육과정 조회 전용이라 저장을 막는다.
        Private Sub OnSave(sender As Object, e As EventArgs) Handles btn저장적용.Click
            ' This guard also covers direct button clicks. 지금저장 already returns before reaching
            ' here in these modes.
            If AppSettings.Is전담() OrElse AppSettings.Is비교과() Then
                EduMsg.Show("이 화면은 담임 교육과정입니다. 조회만 할 수 있습니다." & vbCrLf &
                            "전담 교육과정은 [전담 교육과정편집]에서 고치십시오.",
                            "조회 전용", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' 연간 보기 — 2학기 시작 줄을 찾아 그 위쪽 한 부는 1학기, 아래쪽 한 부는 2학기로 나눠 적는다.
            If hakki = "연간" Then
                ' Save연간분리 returning False leaves isDirty and _cellChangedSinceSnap untouched, so
                ' the form still counts as unsaved.
                If Save연간분리() Then
                    isDirty = False
                    _cellChangedSinceSnap = False
                    Try
                        ' The footer update is wrapped so that a label failure cannot turn a
                        ' finished save into an error.
                        footerLabel.Text = $"  저장 완료(1·2학기 나눠 저장)  |  {Date.Now:HH:mm:ss}"
                    Catch
                    End Try
                Else
                    EduMsg.Show("2학기 시작 위치를 찾지 못해 저장하지 못했습니다." & vbCrLf &
                                "[1학기]/[2학기]로 바꿔 저장해 주세요.",
                                "연간 저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                Return
            End If
            ' 창체 종합('종')과 학교자율('학')은 별도로 저장한다.
            If currentSubject = "종" Then SaveChangcheSummary() : Return
            If currentSubject = "학" Then SaveSchoolAutonomySummary() : Return
            ' 통합교과는 교과가 빈 줄이 있으면 저장하지 않고 빈 줄을 안내한다.
            If currentSubject = "통" Then
                Dim 빈줄 As Integer = -1
                ' 통합교과빈줄 returns one message per problem and sets 빈줄 by reference to the first
                ' empty row. It starts at -1.
                Dim 빈원인들 = 통합교과빈줄(빈줄)
                If 빈원인들.Count > 0 Then
                    Cursor = Cursors.Default
                    EduMsg.Show("교과가 빈 줄이 있어 저장할 수 없습니다 — 빈 칸을 채워 주세요." & vbCrLf &
                                String.Join(vbCrLf, 빈원인들),
                                "교과 빈 줄 확인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    ' 첫 빈 줄로 가 주어(교과 칸)를 연다 — 채울 줄을 찾아 준다.
                    Try
                        ' Column 29 holds the 통합교과 subject, the same column that is copied into
                        ' column 5 further down before saving.
                        fpSpread.ActiveSheet.SetActiveCell(빈줄, 29)
                        fpSpread.ShowActiveCell(FarPoint.Win.Spread.VerticalPosition.Center, FarPoint.Win.Spread.HorizontalPosition.Center)
                    Catch
                    End Try
                    Return
                End If
            End If

            ' The snapshot is taken only after every validation above has passed.
            TakeSnapshot()

            Cursor = Cursors.WaitCursor
            Try
                ' Any hakki value containing "1" maps to 1학기; every other value, including one
                ' without a digit, maps to 2학기.
                Dim hk As String = If(hakki.Contains("1"), "1학기", "2학기")

                ' Example: thak "3" gives basePath\3학년교육과정\교육과정내용. Creating the folder here makes
                ' sure the sheet file save below has a place to write.
                Dim 교육과정내용dir As String = Path.Combine(basePath, $"{thak}학년교육과정", "교육과정내용")
                If Not Directory.Exists(교육과정내용dir) Then
                    Directory.CreateDirectory(교육과정내용dir)
                End If

                ' 통합교과는 +29 칸의 값을 +5 칸으로 옮긴다.
                If currentSubject = "통" AndAlso fpSpread.Sheets.Count > 0 Then
                    Dim shSub = fpSpread.ActiveSheet
                    If 28 < shSub.ColumnCount AndAlso 5 < shSub.ColumnCount Then
                        For rr As Integer = 1 To shSub.RowCount - 1
                            ' A failure on one row is ignored, so the copy from column 29 to
                            ' column 5 carries on for the remaining rows.
                            Try
                                shSub.Cells(rr, 5).Value = shSub.Cells(rr, 29).Value
                            Catch
                            End Try
                        Next
                    End If
                End If

                ' isDirty is cleared before the writes; the database failure path further down
                ' sets it back to True.
                isDirty = False

                ' 저장 전에 비교과·행사 원본을 되돌리고, 되돌린 것이 있으면 저장 뒤에 다시 채운다.
                Dim 비교과복원수 As Integer = 0
                ' The restore counts decide whether rows are refilled after saving. If a restore
                ' throws, its count stays 0 and no refill happens.
                Try
                    비교과복원수 = 비교과원본복원()
                Catch
                End Try
                Dim 행사복원수 As Integer = 0
                Try
                    행사복원수 = 행사원본복원()
                Catch
                End Try

                ' Both DB writes are always tried. db오류 keeps the last failure, so an error from
                ' SaveSubjectToDb replaces one from SaveSubjectToDb2. The error is rethrown only
                ' after the sheet file is written and the rows are refilled.
                Dim db오류 As Exception = Nothing
                Try : SaveSubjectToDb2(hk) : Catch ex2 As Exception : db오류 = ex2 : End Try   ' ★ 과목별 사본 테이블
                Try
                    SaveSubjectToDb(hk)
                Catch ex As Exception
                    db오류 = ex
                    Debug.WriteLine("SaveSubjectToDb 오류: " & ex.Message)
                    Try
                        ' The failure is appended in UTF-8 to 130save.log in the application base
                        ' folder, with time, grade, term and subject. A failure to write the log
                        ' is ignored.
                        Dim logPath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "130save.log")
                        File.AppendAllText(logPath,
                            $"{DateTime.Now:yyyy-MM-dd HH:mm:ss}  [실패] {thak}학년 {hk} {currentSubject} : {ex}" & vbCrLf & vbCrLf,
                            System.Text.Encoding.UTF8)
                    Catch
                    End Try

                End Try

                ' Example: thak "3", 1학기 and subject "통" give "31학기통.ss7". This file save runs
                ' even when the DB write failed, and its own failure is silently ignored.
                Dim bookPath As String = Path.Combine(교육과정내용dir, $"{thak}{hk}{currentSubject}.ss7")
                Try
                    fpSpread.Save(bookPath, False)
                Catch
                End Try

                ' Rows are refilled only when something was restored beforehand, which puts the
                ' screen back the way it was before the save.
                If 비교과복원수 > 0 Then
                    Try : Fill비교과Rows() : Catch : End Try
                End If
                If 행사복원수 > 0 Then
                    Try : FillEventRows() : Catch : End Try
                End If
                ' DB에 적지 못했으면 미저장으로 되돌리고 아래 오류 안내로 넘긴다.
                If db오류 IsNot Nothing Then isDirty = True : Throw db오류

                ' 연간시간표 DB에도 반영한다.
                Try : SyncToAnnualTimetable() : Catch : End Try

                ' This line and everything after it run only when no DB error was captured,
                ' because the rethrow above jumps to the Catch.
                RaiseCurriChangedSelf()

                ' A null sender, as from 지금저장, saves without a message; only a real button click
                ' shows the confirmation.
                If Not sender Is Nothing Then
                    EduMsg.Show($"'{currentSubjectName}' 교육과정 내용이 저장되었습니다.",
                                "저장 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
                UpdateFooter()

                ' 저장하면 관련 영역 실천 기록 창 새로고침 (열려 있을 때)
                Try
                    ' The related-area window is refreshed only if it is open and not disposed.
                    ' Any error during the refresh is ignored.
                    If relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed Then
                        relAreaForm.RefreshData(thak)
                    End If
                Catch
                End Try
            Catch ex As Exception
                ' This catches the rethrown DB error as well as any other failure. The Finally
                ' restores the cursor on every path after WaitCursor was set.
                EduMsg.Show($"저장 실패: {ex.Message}",
                            "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
            End Try
        End Sub

        ' ==================================================================
        ' 행 고정 / 고정 해제
        ' ==================================================================

        Private Sub OnFixedTimeClick(sender As Object, e As EventArgs) Handles btn고정시간.Click
            ' The 종 summary tab has no editable rows, so fixing is refused there before any
            ' selection is read.
            If currentSubject = "종" Then
                EduMsg.Show("종합에서는 행 편집이 불가합니다." & vbCrLf & "해당 과목 탭에서 편집하세요.",
                            "창체종합", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If fpSpread.Sheets.Count = 0 Then Return
            Dim sh As SheetView = fpSpread.ActiveSheet
            Dim rows As New List(Of Integer)()
            ' Distinct row indexes are collected from every selection range, leaving out header
            ' row 0. When the selection yields nothing, the active row is used if it is 1 or more.
            For Each rng As FarPoint.Win.Spread.Model.CellRange In sh.GetSelections()
                For r As Integer = rng.Row To rng.Row + rng.RowCount - 1
                    If r >= 1 AndAlso Not rows.Contains(r) Then rows.Add(r)
                Next
            Next
            If rows.Count = 0 Then
                Dim activeRow As Integer = sh.ActiveRowIndex
                If Not activeRow < 1 Then rows.Add(activeRow)
            End If
            If rows.Count = 0 Then
                EduMsg.Show("고정할 행을 선택하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' Sorting makes rows get fixed top to bottom, whatever order the selections were made
            ' in.
            rows.Sort()
            Dim fixedCnt As Integer = 0
            Dim skipCnt As Integer = 0
            For Each r In rows
                ' 미적용 줄은 건너뛴다.
                Try
                    ' A row-header text of "미적용" marks a row to skip. A missing header column or a
                    ' read error just skips this check.
                    If sh.RowHeader.Columns.Count > 0 Then
                        Dim hv As Object = sh.RowHeader.Cells(r, 0).Value
                        If hv IsNot Nothing Then
                            Dim ht As String = hv.ToString()
                            If ht = "미적용" Then
                                skipCnt += 1
                                Continue For
                            End If
                        End If
                    End If
                Catch
                End Try
                ' 이미 고정된 줄도 건너뛴다.
                Try
                    ' A column-0 forecolor that IsFixedColor accepts counts as already fixed.
                    Dim fc As Color = sh.Cells(r, 0).ForeColor
                    If IsFixedColor(fc) Then
                        skipCnt += 1
                        Continue For
                    End If
                Catch
                End Try
                ' The second argument is True when more than one row was picked. A False result
                ' counts as skipped.
                If FixSingleRow(r, rows.Count > 1) Then
                    fixedCnt += 1
                Else
                    skipCnt += 1
                End If
            Next
            If fixedCnt > 0 Then
                EduMsg.Show($"{fixedCnt}개 행이 고정되었습니다.{If(skipCnt > 0, vbCrLf & $"({skipCnt}개 행 건너뜀)", "")}",
                            "고정 완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            ElseIf skipCnt > 0 Then
                EduMsg.Show("선택된 행이 모두 미적용이거나 이미 고정되어 있습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                FixCurrentRow()
            End If
        End Sub

        Private Sub OnUnfixTimeClick(sender As Object, e As EventArgs) Handles btn고정해제.Click
            If fpSpread.Sheets.Count = 0 Then Return
            Dim sh As SheetView = fpSpread.ActiveSheet
            Dim rows As New List(Of Integer)()
            For Each rng As FarPoint.Win.Spread.Model.CellRange In sh.GetSelections()
                For r As Integer = rng.Row To rng.Row + rng.RowCount - 1
                    If r >= 1 AndAlso Not rows.Contains(r) Then rows.Add(r)
                Next
            Next
            If rows.Count = 0 Then
                Dim activeRow As Integer = sh.ActiveRowIndex
                If Not activeRow < 1 Then rows.Add(activeRow)
            End If
            If rows.Count = 0 Then
                EduMsg.Show("해제할 행을 선택하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' A row counts as fixed if either its forecolor or TryGetFixedTag says so; one of the
            ' two is enough.
            Dim fixedRows As New List(Of Integer)()
            For Each r In rows
                Try
                    Dim fixedDate As String = ""
                    Dim fixedPeriod As Integer = 0
                    If IsFixedColor(sh.Cells(r, 0).ForeColor) OrElse TryGetFixedTag(sh, r, fixedDate, fixedPeriod) Then fixedRows.Add(r)
                Catch
                End Try
            Next
            If fixedRows.Count = 0 Then
                EduMsg.Show("선택된 행 중 고정된 행이 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ' This uses the same term mapping as OnSave: hakki containing "1" means 1학기, anything
            ' else 2학기.
            Dim hk As String = If(hakki.Contains("1"), "1학기", "2학기")
            Dim unfixedCnt As Integer = 0
            Dim noDbCnt As Integer = 0
            For Each r In fixedRows
                Try
                    ' The screen mark is cleared even when Unfix한줄 deleted no DB record. An
                    ' exception skips that row entirely and it is not counted.
                    Dim deleted As Integer = Unfix한줄(sh, r, hk)
                    UnmarkRowAsFixed(r)
                    unfixedCnt += 1
                    If deleted = 0 Then noDbCnt += 1
                Catch
                End Try
            Next
            ' Only the change on screen marks the form unsaved; the DB deletions have already been
            ' committed.
            If unfixedCnt > 0 Then isDirty = True
        End Sub
#End Region

#Region "고정해제 검증"
        ' 한 줄 고정해제 — 칸의 고정 표식(없으면 줄 머리)에서 (날짜|교시) 열쇠를 만들어
        ' 두 학기의 고정시간 DB에서 같은 줄을 지운다. 못 지웠으면 과목·순번으로 찾아 지운다.
        ' 지운 DB 줄 수를 돌려준다.
        Private Function Unfix한줄(s As SheetView, row As Integer, hk As String) As Integer
            Dim deleted As Integer = 0
            Try
                ' The key has the form "normalized date|period", so both sides of the comparison
                ' below must be built the same way.
                Dim key As String = ""
                Dim fixedDate As String = ""
                Dim fixedPeriod As Integer = 0
                ' The cell's fixed tag takes priority; the row header is only a fallback source
                ' for the key.
                If TryGetFixedTag(s, row, fixedDate, fixedPeriod) Then
                    key = NormalizeFixedDate(fixedDate) & "|" & fixedPeriod
                Else
                    key = RowHeaderToDateKey(s, row)
                End If
                If key <> "" Then
                    ' Both terms are searched whatever hk is, because the key holds only the date
                    ' and period.
                    For Each term As String In New String() {"1학기", "2학기"}
                        Dim dt As DataTable = EasyEduDb.Get교과고정시간(thak, term, tyear, -1)
                        If dt Is Nothing Then Continue For
                        For Each dr As DataRow In dt.Rows
                            ' Database dates also go through NormalizeFixedDate, so a different
                            ' date format does not stop a match.
                            Dim rowKey As String = NormalizeFixedDate(dr("날짜").ToString()) & "|" & Convert.ToInt32(dr("교시"))
                            If rowKey = key Then deleted += EasyEduDb.Delete교과고정시간ByDate(thak, dr("날짜").ToString(), Convert.ToInt32(dr("교시")))
                        Next
                    Next
                    ' The annual timetable is updated once from the key's two parts, and only if
                    ' something was deleted.
                    If deleted > 0 Then
                        Dim parts As String() = key.Split("|"c)
                        UpdateAnnualTimetableFixed(parts(0), CInt(parts(1)), False)
                    End If
                End If
                ' Fallback by order: seq counts rows 1 through row that have data in column 22 or
                ' 24. Example: data in rows 1, 2 and 4 with row = 4 gives seq 3.
                If deleted = 0 Then
                    ' 이 줄까지 자료 있는 줄 수 = 순번
                    Dim seq As Integer = 0
                    For z As Integer = 1 To row
                        If Not String.IsNullOrWhiteSpace(SafeGet(s, z, 22)) OrElse Not String.IsNullOrWhiteSpace(SafeGet(s, z, 24)) Then seq += 1
                    Next
                    Dim bySubject As DataTable = EasyEduDb.Get교과고정시간BySubject(thak, hk, tyear, currentSubject, -1)
                    If bySubject IsNot Nothing Then
                        For Each dr As DataRow In bySubject.Rows
                            ' Only the first record whose 순번 equals seq is deleted, and the loop
                            ' then exits.
                            If Convert.ToInt32(dr("순번")) = seq Then
                                Dim d As String = dr("날짜").ToString()
                                Dim p As Integer = Convert.ToInt32(dr("교시"))
                                deleted += EasyEduDb.Delete교과고정시간(thak, hk, tyear, d, p, -1)
                                If deleted > 0 Then UpdateAnnualTimetableFixed(d, p, False)
                                Exit For
                            End If
                        Next
                    End If
                End If
            Catch
            End Try
            ' If an exception occurs, the count gathered so far is still returned.
            Return deleted
        End Function

        ' 고정해제 검증 — 화면의 고정 줄(앞 3개)을 풀어 보고 DB의 고정 레코드가 줄어드는지 로그로 남긴다.
        Private Sub Run고정해제검증()
            ' Run고정해제검증 takes the subject tab from the EASYEDU_UNFIXTEST variable, loads it,
            ' counts fixed records in both terms, unfixes the first three fixed rows, writes
            ' unfixtest.log and closes the form.
            Dim sb As New StringBuilder()
            Try
                Dim tab As String = Environment.GetEnvironmentVariable("EASYEDU_UNFIXTEST")
                Dim hk As String = If(hakki.Contains("1"), "1학기", "2학기")
                sb.AppendLine($"=== 고정해제 검증 {Date.Now:HH:mm:ss} · {thak}학년 {tban}반 탭={tab} ===")
                currentSubject = tab
                LoadSubjectData(tab)
                Dim sh As SheetView = fpSpread.ActiveSheet
                ' countFixed adds up the fixed-time records of both terms for this grade and year,
                ' so deletions in either term show up in the difference.
                Dim countFixed = Function()
                                     Dim total As Integer = 0
                                     For Each term As String In New String() {"1학기", "2학기"}
                                         Dim dt As DataTable = EasyEduDb.Get교과고정시간(thak, term, tyear, -1)
                                         If dt IsNot Nothing Then total += dt.Rows.Count
                                     Next
                                     Return total
                                 End Function
                Dim beforeCnt As Integer = countFixed()
                sb.AppendLine($"고정 레코드(두 학기): {beforeCnt}")
                Dim fixedRows As New List(Of Integer)()
                For r As Integer = 1 To sh.RowCount - 1
                    Dim fixedDate As String = ""
                    Dim fixedPeriod As Integer = 0
                    ' These are the same fixed-row criteria as in OnUnfixTimeClick.
                    If IsFixedColor(sh.Cells(r, 0).ForeColor) OrElse TryGetFixedTag(sh, r, fixedDate, fixedPeriod) Then fixedRows.Add(r)
                Next
                sb.AppendLine($"화면의 고정 줄: {fixedRows.Count}개")
                ' At most three rows are unfixed. Unlike the button handler, the rows are not
                ' unmarked on screen and isDirty is not set.
                For Each fr In fixedRows.Take(3)
                    Dim header As String = ""
                    Try
                        header = Convert.ToString(sh.RowHeader.Cells(fr, 0).Value)
                    Catch
                    End Try
                    Dim tagDate As String = ""
                    Dim tagPeriod As Integer = 0
                    ' The key is built the same way as inside Unfix한줄, only so it can be written
                    ' to the log.
                    Dim key As String = If(TryGetFixedTag(sh, fr, tagDate, tagPeriod), NormalizeFixedDate(tagDate) & "|" & tagPeriod, RowHeaderToDateKey(sh, fr))
                    Dim deleted As Integer = Unfix한줄(sh, fr, hk)
                    sb.AppendLine($"  r{fr} [{header}] 키={key} 삭제={deleted}")
                Next
                Dim afterCnt As Integer = countFixed()
                sb.AppendLine($"남은 고정 레코드: {afterCnt} (지워짐 {beforeCnt - afterCnt})")
                ' The run passes if at least one record disappeared across both terms.
                sb.AppendLine(If(fixedRows.Count = 0, "=== 고정 줄 없음 ===",
                              If(beforeCnt - afterCnt > 0, "=== 통과 — DB에서 지워짐 ===", "=== 실패 — DB가 안 지워짐 ===")))
            Catch ex As Exception
                sb.AppendLine("예외: " & ex.ToString())
            End Try
            Try
                ' The log is overwritten on every run and written as UTF-8 with a byte-order mark;
                ' a write failure is ignored.
                File.WriteAllText(Path.Combine(Application.StartupPath, "unfixtest.log"), sb.ToString(), New UTF8Encoding(True))
            Catch
            End Try
            Try
                ' The form closes after logging, whether the check passed, failed or threw.
                MyBase.Close()
            Catch
            End Try
        End Sub
#End Region

#Region "ToolBarButtonClick — 버튼 동작"

        Private Sub OnDeptClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn업무부서.Click
            ShowDeptDialog()
        End Sub

        Private Sub OnSiteClick(ByVal sender As Object, ByVal e As EventArgs) Handles btn차시사이트.Click
            ShowSiteDialog()
        End Sub

#End Region


    End Class
End Namespace
