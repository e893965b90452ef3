' Handles clicks and bulk input on the teacher-pool grid, and builds the per-teacher
' subject-by-grade assignment popup. 블록일괄 writes one hour value into every editable cell of the
' current selections. Cells in the non-curricular band go into the _비교과sisu arrays, and grade
' cells go through 반칸고침; the touched slots are then recalculated, and 비교과묶음저장 later uploads the
' edited bundles. 클릭처리 sends each grid click to cell selection, room-combo editing, grade
' expansion or Show배정Popup. Show배정Popup builds a borderless form whose FpSpread is kept in
' fpMatrix and filled from _subjHours or from default weekly hours. Three Shown handlers run test
' hooks that are switched on by environment variables.
Option Strict Off
Option Explicit On
Imports DevExpress.WindowsMailClient.Win.Core
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Controls
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class JeondamTeacherPoolForm
        Inherits EduXtraForm

#Region "변수"
        ' 비교과 묶음 식별: 행 순서대로 묶음 번호(num)와 갈래 이름.

        '   교사별 과목별 학년별 시수 { 교사 → { 과목 → { 학년 → 시수 } } }

        ' 전담과목 배정 팝업

#End Region

        ' 선택한 범위의 칸에 같은 시수를 한꺼번에 넣는다. 빈값이나 0이면 지운다.
        Private Function 블록일괄(ByVal 값 As String) As Integer
            ' 고침수 counts the cells actually written. It is the return value and also picks the
            ' status message.
            Dim 고침수 As Integer = 0
            Try
                Dim fp = fpTeacher.ActiveSheet
                Dim sels = fp.GetSelections()
                ' With no selection the function returns 0 without showing any message.
                If sels Is Nothing OrElse sels.Length = 0 Then Return 0

                Dim v As Integer = 0
                ' Null, blank, whitespace or "0" all mean clear, so 넣을글 becomes "" and the
                ' targeted cells are emptied.
                Dim 빈값 As Boolean = (값 Is Nothing OrElse 값.Trim() = "" OrElse 값.Trim() = "0")
                ' For example, "abc" fails TryParse, so a message is shown, 0 is returned and no
                ' cell is touched.
                If Not 빈값 AndAlso Not Integer.TryParse(값.Trim(), v) Then
                    EduMsg.Show(Me, "숫자만 넣을 수 있습니다.", "일괄입력") : Return 0
                End If
                ' Only 0..30 inclusive is accepted; "31" or "-1" is rejected before any write.
                If Not 빈값 AndAlso (v < 0 OrElse v > 30) Then
                    EduMsg.Show(Me, "0에서 30 사이만 넣을 수 있습니다.", "일괄입력") : Return 0
                End If

                Dim 넣을글 As String = If(빈값, "", v.ToString())
                Const H As Integer = 15 ' 반별 칸 자리수
                ' 묶음목록 maps each grade to its list of class numbers. A class's position in that
                ' list becomes its offset inside the grade's block of H cells.
                Dim 묶음목록 As Dictionary(Of Integer, List(Of Integer)) =
                JeondamAllocSync.반목록읽기(sido, schoolFull)
                ' These HashSets collect each touched grade-row slot and each non-curricular row
                ' offset once, so every slot is recalculated only once after the loop.
                Dim 고친행 As New HashSet(Of Integer)
                Dim 고친비교과 As New HashSet(Of Integer)

                ' The inner Try/Finally resets _suppressGrid even when a cell write throws partway
                ' through the selection.
                _suppressGrid = True
                Try
                    For Each sel In sels
                        ' A Row or Column below zero marks a whole-column or whole-row selection,
                        ' so it is widened to the full sheet extent.
                        Dim r0 = sel.Row, r1 = sel.RowCount, c0 = sel.Column, c1 = sel.ColumnCount
                        If r0 < 0 Then r0 = 0 : r1 = fp.RowCount
                        If c0 < 0 Then c0 = 0 : c1 = fp.ColumnCount
                        ' Loops are clamped to the sheet bounds. For example, a selection starting
                        ' at row 5 with 100 rows on a 40-row sheet stops at row 39.
                        For r = r0 To Math.Min(fp.RowCount - 1, r0 + r1 - 1)
                            For c = c0 To Math.Min(fp.ColumnCount - 1, c0 + c1 - 1)

                                ' 〔비교과 칸〕 잠기지 않은 칸, 학년·반이 있는 칸에만 값을 넣는다.
                                If r >= ROW_BG_FIRST AndAlso r < ROW_BG_FIRST + BG갈래.Length Then
                                    ' Band rows run from ROW_BG_FIRST to ROW_BG_FIRST +
                                    ' BG갈래.Length - 1. Locked cells there are skipped silently.
                                    If fp.Cells(r, c).Locked Then Continue For
                                    ' Cells with no grade, with a grade missing from 묶음목록, or with
                                    ' a class position outside 0..H-1 are skipped.
                                    Dim bg = 반칸찾기(c) ' {학년, 반}  — [0]=0 이면 학년 영역이 아님
                                    If bg(0) < 1 OrElse Not 묶음목록.ContainsKey(bg(0)) Then Continue For
                                    Dim 그반idx = 묶음목록(bg(0)).IndexOf(bg(1))
                                    If 그반idx < 0 OrElse 그반idx >= H Then Continue For
                                    ' 행q0 is the row offset within the band. BG번호 turns that
                                    ' offset into the bundle number used as the key in _비교과sisu.
                                    Dim 행q0 = r - ROW_BG_FIRST
                                    Dim 묶음번호 = BG번호(행q0)
                                    ' A bundle that is not yet stored gets a 95-element array of
                                    ' empty strings, created on first write.
                                    If Not _비교과sisu.ContainsKey(묶음번호) Then _비교과sisu(묶음번호) = Enumerable.Repeat("", 95).ToArray()
                                    ' Index is (grade - 1) * H + class position. For example,
                                    ' grade 2 with its class at list index 3 gives (2 - 1) * 15 +
                                    ' 3 = 18.
                                    _비교과sisu(묶음번호)((bg(0) - 1) * H + 그반idx) = 넣을글
                                    ' The value is written to both the array and the grid. The
                                    ' array is what 비교과묶음저장 sends to the server.
                                    fp.Cells(r, c).Value = 넣을글
                                    고친비교과.Add(행q0) : 고침수 += 1
                                    ' Continue For keeps band cells out of the grade-cell logic
                                    ' below.
                                    Continue For
                                End If

                                ' 〔학년 칸〕 크림칸만
                                If Not 크림칸인가(fp, r, c) Then Continue For
                                ' A grade of 0 from 반칸찾기 means the column is outside any grade
                                ' area.
                                Dim q = 반칸찾기(c)
                                If q(0) < 1 Then Continue For
                                fp.Cells(r, c).Value = 넣을글
                                반칸고침(fp, r, q(0), q(1), False)
                                ' Slot numbers below 1 are not recorded, so such rows are written
                                ' but not recalculated.
                                Dim slot = 행슬롯(r)
                                If slot >= 1 Then 고친행.Add(slot)
                                고침수 += 1
                            Next
                        Next
                    Next
                Finally
                    _suppressGrid = False
                End Try

                ' 모든슬롯줄맞추기 runs once, then RecalcTeacherTime runs on each touched slot's first
                ' row. Balance and the result panel are refreshed only after _suppressGrid is
                ' cleared.
                If 고친행.Count > 0 Then
                    _suppressGrid = True
                    모든슬롯줄맞추기()
                    For Each slot In 고친행
                        RecalcTeacherTime(fp, 슬롯첫행(slot))
                    Next
                    _suppressGrid = False
                    UpdateBalanceStatus(fp)
                    UpdateResultPanel()
                End If

                If 고친비교과.Count > 0 Then
                    ' _비교과고침 accumulates across calls. Nothing is uploaded here, which matches the
                    ' status note about pressing save.
                    _비교과고침.UnionWith(고친비교과)
                    비교과합계다시그리기()
                End If
                ' A failure while refreshing the lower summary is ignored, so it cannot undo or
                ' hide the writes already made.
                Try : 아래요약채우기() : Catch : End Try

                If 고침수 > 0 Then
                    ' For example, entering "4" over three writable cells shows "3칸에 4시간씩 넣었습니다."
                    lblStatus.Text = If(빈값, $"{고침수}칸을 지웠습니다.",
                $"{고침수}칸에 {v}시간씩 넣었습니다.") & If(고친비교과.Count > 0, "  (비교과는 [저장]을 누르면 서버에 담깁니다)", "")
                Else
                    lblStatus.Text = "선택한 범위에 고칠 수 있는 칸이 없습니다."
                End If
            Catch ex As Exception
                ' An exception can be raised after _suppressGrid was set True again for the
                ' recalculation, so it is cleared here as well.
                _suppressGrid = False
                EduMsg.Show(Me, "일괄 처리 중 오류: " & ex.Message, "일괄입력")
            End Try
            ' After an exception, the return value is the number of cells written before it was
            ' raised.
            Return 고침수
        End Function

        ' 고친 비교과 묶음만 한 번에 묶어 서버로 올린다.
        ' num은 묶음번호, sisu는 그 묶음의 칸들을 구분자(2번 문자)로 결합한 것이다.
        Private Sub 비교과묶음저장(ByVal 고친비교과 As HashSet(Of Integer))
            ' Any error during the upload is shown as a message and is not rethrown.
            Try
                ' When EASYEDU_TESTRUN is "1" the server is never contacted.
                If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then Return
                ' makeTime carries only the current date formatted as yyyy-MM-dd.
                Dim stamp As String = DateTime.Now.ToString("yyyy-MM-dd")
                Dim rows As New List(Of Dictionary(Of String, String))
                ' The set holds band row offsets. Each is turned into its bundle number, and
                ' bundles with no stored array are skipped.
                For Each q In 고친비교과
                    Dim num As Integer = BG번호(q)
                    If Not _비교과sisu.ContainsKey(num) Then Continue For
                    rows.Add(New Dictionary(Of String, String) From {
                        {"num", num.ToString()},
                        {"sisu", String.Join(ChrW(2), _비교과sisu(num))},
                        {"makeName", AppSettings.외부아이디()},
                        {"makeTime", stamp}})
                Next
                ' With no bundle rows, nothing is sent, and the label row is not sent either.
                If rows.Count = 0 Then Return
                ' 비교과 자리 이름표가 있으면 80번으로 함께 올린다.
                If _비교과자리 IsNot Nothing AndAlso _비교과자리.이름표글 <> "" Then
                    ' The label text travels as an extra row whose num is 80, so it shares the
                    ' key space with bundle numbers.
                    rows.Add(New Dictionary(Of String, String) From {
                        {"num", 80.ToString()},
                        {"sisu", _비교과자리.이름표글},
                        {"makeName", AppSettings.외부아이디()},
                        {"makeTime", stamp}})
                End If
                ' The semester comes from JeondamPlanStore.학기, and a negative return from the
                ' update is reported as a failed save.
                Dim 학기 As String = JeondamPlanStore.학기
                If EduApiClient.TukTeacher2UpdateRows(sido, schoolFull, tyear, 학기, rows) < 0 Then
                    EduMsg.Show(Me, "비교과 시수를 서버에 저장하지 못했습니다.", "저장")
                End If

                ' 다른 학기 자료가 서버에 있으면 같은 행을 그쪽에도 저장한다.
                Try
                    ' Any semester value other than "1학기" maps to "1학기" as the other semester.
                    Dim 다른학기 As String = If(학기 = "1학기", "2학기", "1학기")
                    ' The rows are written to the other semester only when its load returns that
                    ' semester in Item1. Errors in this step are swallowed, and the second write's
                    ' result is not checked.
                    Dim r = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, 다른학기)
                    If r IsNot Nothing AndAlso If(r.Item1, "") = 다른학기 Then
                        EduApiClient.TukTeacher2UpdateRows(sido, schoolFull, tyear, 다른학기, rows)
                    End If
                Catch
                End Try
            Catch ex As Exception
                ' Only errors from the main save reach this message; errors from the
                ' other-semester step were already swallowed.
                EduMsg.Show(Me, "비교과 저장 중 오류: " & ex.Message, "저장")
            End Try
        End Sub

        ' 검증용: EASYEDU_207RESET=1 일 때만 초기화창을 띄운다.
        Private Sub 시험초기화창() Handles Me.Shown
            ' Runs only when EASYEDU_207RESET is exactly "1". BeginInvoke defers the work past
            ' Shown, and the 2500 ms Sleep then runs on the UI thread before Show초기화창 opens.
            Try
                If Environment.GetEnvironmentVariable("EASYEDU_207RESET") <> "1" Then Return
                BeginInvoke(New VoidAction(Sub()
                                               Try
                                                   System.Threading.Thread.Sleep(2500)
                                                   Show초기화창()
                                               Catch
                                               End Try
                                           End Sub))
            Catch
            End Try
        End Sub

        ' 검증용: EASYEDU_207POP 에 글이 있으면 확인창을 띄운다.
        Private Sub 시험팝업() Handles Me.Shown
            ' Shows the text of EASYEDU_207POP in a message box once the form has been shown.
            Try
                Dim 확인제목 As String = Environment.GetEnvironmentVariable("EASYEDU_207POP")
                If String.IsNullOrEmpty(확인제목) Then Return
                BeginInvoke(New VoidAction(Sub()
                                               EduMsg.Show(Me, 확인제목, "확인")
                                           End Sub))
            Catch
            End Try
        End Sub

        ' 검증용: EASYEDU_207BLK 에 값이 있으면 그 값으로 일괄입력을 돌린다.
        Private Sub 시험블록() Handles Me.Shown
            ' Runs 블록일괄 with the value of EASYEDU_207BLK against whatever selection exists when
            ' the queued call runs; its count is discarded.
            Try
                Dim 값 As String = Environment.GetEnvironmentVariable("EASYEDU_207BLK")
                If String.IsNullOrEmpty(값) Then Return
                BeginInvoke(New VoidAction(Sub() 블록일괄(값)))
            Catch
            End Try
        End Sub

#Region "클릭 → 배정 팝업"
        ''' <summary>
        ''' Checks run in a fixed order: band area, summary rows above row 2, slot range 1..20, room
        ''' column, name lookup, then column type. An earlier match returns before later ones are
        ''' tested.
        ''' </summary>
        Private Sub 클릭처리(row As Integer, col As Integer)

            ' 비교과 영역(제목줄~합계줄)은 잠기지 않은 칸만 선택한다.
            If row >= ROW_BG_TITLE AndAlso row <= ROW_BG_SUM Then
                Try
                    Dim bgSheet = fpTeacher.ActiveSheet
                    If Not bgSheet.Cells(row, col).Locked Then
                        bgSheet.SetActiveCell(row, col)
                        bgSheet.AddSelection(row, col, 1, 1)
                    End If
                Catch
                End Try
                Return
            End If

            ' 첫 줄 학년요약 행: 학년 칸이면 그 학년 묶음 펼치기
            If row < 2 Then
                ' Only the six 학년요약열 columns react on the summary rows; any other click there is
                ' ignored.
                For g = 1 To 6
                    If col = 학년요약열(g) Then
                        학년펼치기(g) : Return
                    End If
                Next
                Return
            End If

            Dim slot = 행슬롯(row)
            ' Rows whose slot is outside 1..20 ignore clicks.
            If slot < 1 OrElse slot > 20 Then Return

            Dim fp = fpTeacher.ActiveSheet

            ' 방 칸은 클릭으로 콤보 펼침
            If col = COL_ROOM Then
                ' The room column enters edit mode only when the cell is unlocked, which lets its
                ' combo be opened.
                Try
                    If Not fp.Cells(row, col).Locked Then
                        fp.SetActiveCell(row, col)
                        fpTeacher.EditMode = True
                    End If
                Catch
                End Try
                Return
            End If

            ' 이름 칸이 비어 있어도 그 슬롯 윗줄에 이름이 있으면 같은 슬롯으로 올려친다.
            Dim r As Integer = row
            ' Column 2 holds the name. If it is blank, the loop walks upward while still in the
            ' same slot and not above row 2, stopping at the first named row. For example, in a
            ' slot spanning rows 10–12 named on row 10, a click on row 12 gives r = 10. With no
            ' named row, the click is ignored.
            If If(fp.Cells(r, 2).Value, "").ToString().Trim() = "" Then
                Dim up = r - 1
                While up >= 2 AndAlso 행슬롯(up) = slot
                    If If(fp.Cells(up, 2).Value, "").ToString().Trim() <> "" Then
                        Exit While
                    End If
                    up -= 1
                End While
                If up >= 2 AndAlso 행슬롯(up) = slot AndAlso If(fp.Cells(up, 2).Value, "").ToString().Trim() <> "" Then
                    r = up
                Else
                    Exit Sub
                End If
            End If

            ' The description column, column 3 and cream cells are only selected, using the
            ' clicked row rather than r.
            If col = COL_DESC Then
                Try
                    fp.SetActiveCell(row, COL_DESC)
                    fp.AddSelection(row, COL_DESC, 1, 1)
                Catch
                End Try
            ElseIf col = 3 Then
                Try
                    fp.SetActiveCell(row, 3)
                    fp.AddSelection(row, 3, 1, 1)
                Catch
                End Try
            ElseIf 크림칸인가(fp, row, col) Then
                Try
                    fp.SetActiveCell(row, col)
                    fp.AddSelection(row, col, 1, 1)
                Catch
                End Try
            ElseIf 팝업여는칸인가(col) Then
                Try
                    ' The popup opens for the named row r, so any row of a slot opens the same
                    ' teacher.
                    Show배정Popup(r)
                Catch ex As Exception
                    ' 이 오류가 조용히 묻히면 행을 눌러도 팝업이 안 뜨는 이유를
                    ' 찾을 길이 없다. 화면에 바로 알려서 원인을 찾는다.
                    EduMsg.Show("배정 창 오류: " & ex.Message, "전담 배정",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Try
                Return
            End If
        End Sub

        Private Function 크림칸인가(s As SheetView, r As Integer, c As Integer) As Boolean
            ' A cell counts as cream only inside COL_G_BASE..COL_ALLOC_SUM-1 with back color
            ' exactly (255, 253, 235). Any other shade, or an exception, returns False.
            If c < COL_G_BASE OrElse c >= COL_ALLOC_SUM Then Return False
            Try
                Dim bc As Color = s.Cells(r, c).BackColor
                Return bc.R = 255 AndAlso bc.G = 253 AndAlso bc.B = 235
            Catch
                Return False
            End Try
        End Function

        ' 배정 팝업을 띄우는 칸인가.
        Private Function 팝업여는칸인가(ByVal c As Integer) As Boolean
            ' Cream cells in the grade block are caught by the earlier branch in 클릭처리, so only
            ' non-cream cells there reach this check.
            Return c = 5 OrElse c = COL_GRADESEL OrElse
               (c >= COL_G_BASE AndAlso c < COL_ALLOC_SUM)
        End Function
#End Region

#Region "배정 팝업 창"
        Private Sub ClosePopup()
            ' Close errors are swallowed, and _popup is cleared either way.
            Try
                If _popup IsNot Nothing AndAlso Not _popup.IsDisposed Then _popup.Close()
            Catch
            End Try
            _popup = Nothing
        End Sub

        Private Sub Show배정Popup(ByVal row As Integer)
            ' Any earlier popup is closed first, so at most one popup exists through _popup.
            ClosePopup()
            Dim fp As SheetView = fpTeacher.ActiveSheet
            ' matrixSlot must be set before SetupRoomCellMtx runs, because that method builds its
            ' room key from it.
            matrixRow = row
            Dim 슬롯키 As String = 행슬롯이름(row)
            matrixSlot = 슬롯키
            Dim 이름 As String = JeondamGridStyle.이름만(If(fp.Cells(row, 2).Value, "").ToString())
            Dim 표시이름 As String = JeondamGridStyle.표시아이디(If(이름 <> "", 이름, 슬롯키))
            matrixTarget = 20
            ' TryParse stores 0 on failure, so blank or non-numeric text in column 3, like a value
            ' of zero or below, falls back to 20.
            Integer.TryParse(If(fp.Cells(row, 3).Value, "").ToString(), matrixTarget)
            If matrixTarget <= 0 Then matrixTarget = 20
            ' The class-count map is loaded once and then reused for later popups.
            If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()

            Dim 팝업창 As New Form With {
                .FormBorderStyle = FormBorderStyle.None,
                .StartPosition = FormStartPosition.Manual,
                .ShowInTaskbar = False,
                .TopMost = True,
                .Size = New System.Drawing.Size(974, 312),
                .BackColor = Color.White}
            ' The popup opens at the cursor inside the working area of the cursor's screen. X is
            ' clamped between Left + 8 and Right - 984 so the 974-pixel width stays on screen.
            Dim wa As Rectangle = Screen.FromPoint(System.Windows.Forms.Cursor.Position).WorkingArea
            팝업창.Location = New System.Drawing.Point(
                Math.Max(wa.Left + 8, Math.Min(System.Windows.Forms.Cursor.Position.X, wa.Right - 984)),
                Math.Max(wa.Top + 8, Math.Min(System.Windows.Forms.Cursor.Position.Y, wa.Bottom - 330)))

            ' 제목줄 (끌어서 창 옮기기)
            Dim 제목 As New Label With {
                .Text = "  " & 표시이름 & "  ·  목표 " & matrixTarget & "시간",
                .Dock = DockStyle.Top,
                .Height = 34,
                .BackColor = Color.FromArgb(47, 111, 180),
                .ForeColor = Color.White,
                .Font = New System.Drawing.Font("맑은 고딕", 12.0F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Cursor = Cursors.SizeAll}
            ' MouseDown stores the press point in label coordinates. MouseMove with the left
            ' button shifts the form by the difference, and because the label moves with the form,
            ' the stored point stays valid.
            Dim 끌기시작 As System.Drawing.Point = System.Drawing.Point.Empty
            AddHandler 제목.MouseDown, Sub(sender As Object, e As MouseEventArgs)
                                         끌기시작 = e.Location
                                     End Sub
            AddHandler 제목.MouseMove, Sub(sender As Object, e As MouseEventArgs)
                                         If e.Button = MouseButtons.Left Then
                                             팝업창.Left += e.X - 끌기시작.X
                                             팝업창.Top += e.Y - 끌기시작.Y
                                         End If
                                     End Sub

            ' 과목 × 학년 표
            Dim 표 As New FpSpread With {.Dock = DockStyle.Fill, .BackColor = Color.FromArgb(232, 239, 246)}
            ' A sheet is created when the new FpSpread has none, so Sheets(0) exists.
            If 표.Sheets.Count = 0 Then 표.Sheets.Count = 1
            표.TabStripPolicy = TabStripPolicy.Always
            표.HorizontalScrollBarPolicy = ScrollBarPolicy.Never
            Dim sh As SheetView = 표.Sheets(0)
            sh.RowHeader.Visible = False
            sh.ColumnCount = 9
            sh.SelectionBackColor = Color.FromArgb(198, 224, 248)
            sh.GrayAreaBackColor = Color.FromArgb(240, 243, 247)
            ' The built-in column header is squashed to height 0. The labels in 머리줄 replace it,
            ' laid out with the same 폭 widths so they line up with the columns.
            sh.ColumnHeader.Rows(0).Height = 0.0F
            ' Columns are 0 subject, 1–6 grades, 7 hour total (locked) and 8 special room.
            Dim 폭 As Integer() = {170, 92, 92, 92, 92, 92, 92, 100, 110}
            For ci = 0 To 8
                sh.Columns(ci).VerticalAlignment = CellVerticalAlignment.Center
                sh.Columns(ci).HorizontalAlignment = CellHorizontalAlignment.Center
                sh.Columns(ci).Width = 폭(ci)
            Next
            sh.Columns(0).Font = New System.Drawing.Font("맑은 고딕", 11.0F, FontStyle.Bold)
            sh.Columns(0).BackColor = Color.FromArgb(236, 243, 250)
            For ci = 1 To 6
                sh.Columns(ci).Font = New System.Drawing.Font("맑은 고딕", 11.0F)
            Next
            sh.Columns(7).BackColor = Color.FromArgb(247, 250, 253)
            sh.Columns(7).ForeColor = Color.FromArgb(20, 70, 120)
            sh.Columns(7).Font = New System.Drawing.Font("맑은 고딕", 11.5F, FontStyle.Bold)
            sh.Columns(7).Locked = True
            fpMatrix = 표

            ' 머리줄
            Dim 머리줄 As New Panel With {.Dock = DockStyle.Top, .Height = 40, .BackColor = Color.FromArgb(47, 111, 180)}
            Dim 머리글 As New List(Of String) From {"과목"}
            For g = 1 To 6
                ' The class count is added to the header only when the map has a positive value
                ' for that grade.
                Dim 반수 As Integer = If(_classMapCache Is Nothing OrElse Not _classMapCache.ContainsKey(g), 0, _classMapCache(g))
                머리글.Add(If(반수 > 0, g & "학년" & vbCrLf & "(" & 반수 & "반)", g & "학년"))
            Next
            머리글.Add("시수")
            머리글.Add("특별실")
            Dim 왼쪽 As Integer = 0
            For ci = 0 To 8
                Dim 칸 As New Label With {
                    .Text = 머리글(ci),
                    .Location = New System.Drawing.Point(왼쪽, 3),
                    .Size = New System.Drawing.Size(폭(ci) - 2, 34),
                    .BackColor = Color.FromArgb(52, 138, 194),
                    .ForeColor = Color.White,
                    .Font = New System.Drawing.Font("맑은 고딕", 9.5F, FontStyle.Bold),
                    .TextAlign = ContentAlignment.MiddleCenter,
                    .BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle}
                머리줄.Controls.Add(칸)
                왼쪽 += 폭(ci)
            Next

            ' 그 교사 줄의 과목(6~10열)과 체크된 학년
            Dim 과목들 As New List(Of String)
            ' Subjects come from columns 6–10 of the teacher's row, trimmed, with blanks and
            ' duplicates dropped.
            For ci = 6 To 10
                Dim 과목 As String = If(fp.Cells(row, ci).Value, "").ToString().Trim()
                If 과목 <> "" AndAlso Not 과목들.Contains(과목) Then 과목들.Add(과목)
            Next
            Dim 학년들 As New List(Of Integer)
            For g = 1 To 6
                ' Only a real Boolean True counts as a checked grade; text or numbers do not.
                Dim 체크 As Object = fp.Cells(row, COL_GRADE1 + g - 1).Value
                If 체크 IsNot Nothing AndAlso TypeOf 체크 Is Boolean AndAlso CBool(체크) Then 학년들.Add(g)
            Next
            ' When the slot has an entry in _subjHours, it alone decides the hours, even if a
            ' grade is missing. Default hours from 주당시수 apply only when the slot has no entry, and
            ' only to checked grades.
            Dim 시수표 As Dictionary(Of String, Dictionary(Of Integer, Integer)) =
                If(_subjHours.ContainsKey(슬롯키), _subjHours(슬롯키), Nothing)
            ' A teacher with no subjects still gets one blank row to fill in.
            If 과목들.Count = 0 Then 과목들.Add("")

            ' _mtxLoading is True while rows are filled, and the change handlers are attached only
            ' afterwards.
            _mtxLoading = True
            sh.RowCount = 과목들.Count
            For ri = 0 To 과목들.Count - 1
                Dim 과목 As String = 과목들(ri)
                sh.Rows(ri).Height = 40.0F
                SetupSubjCell(sh, ri, 과목)
                SetupRoomCellMtx(sh, ri, 과목)
                For g = 1 To 6
                    Dim 시수 As Integer = 0
                    If 시수표 IsNot Nothing AndAlso 과목 <> "" AndAlso 시수표.ContainsKey(과목) AndAlso 시수표(과목).ContainsKey(g) Then
                        시수 = 시수표(과목)(g)
                    ElseIf 시수표 Is Nothing AndAlso 과목 <> "" AndAlso 학년들.Contains(g) Then
                        시수 = JeondamHoursCalc.주당시수(과목, g)
                    End If
                    ' Zero hours leave the cell empty rather than showing 0.
                    If 시수 > 0 Then sh.Cells(ri, g).Value = 시수
                Next
                ApplyRowValidity(ri)
            Next
            _mtxLoading = False
            AddHandler sh.CellChanged, AddressOf OnMatrixCellChanged
            AddHandler 표.ComboCloseUp, AddressOf OnMatrixComboClose

            ' 아래 버튼줄
            Dim 아래줄 As New Panel With {
                .Dock = DockStyle.Bottom,
                .Height = 52,
                .BackColor = Color.FromArgb(232, 239, 246),
                .Padding = New Padding(10, 9, 12, 11)}
            Dim 적용 As New Button With {
                .Text = "적용",
                .Dock = DockStyle.Right,
                .Width = 112,
                .FlatStyle = System.Windows.Forms.FlatStyle.Flat,
                .BackColor = Color.FromArgb(46, 139, 87),
                .ForeColor = Color.White,
                .Font = New System.Drawing.Font("맑은 고딕", 11.0F, FontStyle.Bold),
                .Cursor = Cursors.Hand}
            적용.FlatAppearance.BorderSize = 0
            ' 적용 passes the row and slot key captured when the popup opened.
            AddHandler 적용.Click, Sub(sender As Object, e As EventArgs)
                                     ApplyMatrix(row, 슬롯키)
                                 End Sub
            Dim 추가 As New Button With {
                .Text = "＋ 과목 추가",
                .Dock = DockStyle.Left,
                .Width = 160,
                .FlatStyle = System.Windows.Forms.FlatStyle.Flat,
                .ForeColor = Color.White,
                .Font = New System.Drawing.Font("맑은 고딕", 10.0F, FontStyle.Bold),
                .BackColor = Color.FromArgb(192, 57, 43),
                .Cursor = Cursors.Hand,
                .TextAlign = ContentAlignment.MiddleCenter}
            추가.FlatAppearance.BorderSize = 0
            추가.FlatAppearance.BorderColor = Color.FromArgb(47, 111, 180)
            AddHandler 추가.Click, AddressOf OnMatrixAddRow
            ' lblMatrixTotal is replaced with a new label for each popup.
            lblMatrixTotal = New Label With {
                .Dock = DockStyle.Fill,
                .Font = New System.Drawing.Font("맑은 고딕", 11.0F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleCenter,
                .ForeColor = Color.FromArgb(40, 70, 110)}
            아래줄.Controls.Add(lblMatrixTotal)
            아래줄.Controls.Add(추가)
            아래줄.Controls.Add(적용)

            ' 닫기 단추
            Dim 닫기 As New Button With {
                .Text = "✕",
                .Size = New System.Drawing.Size(30, 26),
                .Location = New System.Drawing.Point(팝업창.Width - 40, 0),
                .Anchor = AnchorStyles.Top Or AnchorStyles.Right,
                .FlatStyle = System.Windows.Forms.FlatStyle.Flat,
                .BackColor = Color.FromArgb(47, 111, 180),
                .ForeColor = Color.White,
                .Font = New System.Drawing.Font("맑은 고딕", 10.0F, FontStyle.Bold),
                .Cursor = Cursors.Hand,
                .TabStop = False}
            닫기.FlatAppearance.BorderSize = 0
            ' The close button uses DismissPopup rather than ClosePopup.
            AddHandler 닫기.Click, Sub(sender As Object, e As EventArgs) DismissPopup()

            팝업창.Controls.Add(표)
            팝업창.Controls.Add(아래줄)
            팝업창.Controls.Add(머리줄)
            팝업창.Controls.Add(제목)
            팝업창.Controls.Add(닫기)
            닫기.BringToFront()
            팝업창.Height = 팝업높이(과목들.Count)
            팝업창.Top = Math.Max(wa.Top + 8, Math.Min(팝업창.Top, wa.Bottom - 팝업창.Height - 8))
            RoundPopup(팝업창)
            _popup = 팝업창
            팝업창.Show(Me)
            ' RecomputeMatrix runs after the form is shown, once all cells and handlers are in
            ' place.
            RecomputeMatrix()
        End Sub

        ' 팝업 높이: 제목 34 + 머리줄 40 + 줄당 40 + 하단버튼줄 52 + 여분 10
        Private Function 팝업높이(ByVal 줄수 As Integer) As Integer
            ' For example, 3 subjects give 74 + 120 + 52 + 10 = 256, and 0 subjects are sized as
            ' one row, giving 176.
            Return 74 + Math.Max(1, 줄수) * 40 + 52 + 10
        End Function

        ' 과목 칸 콤보
        Private Sub SetupSubjCell(sv As SheetView, ri As Integer, m As String)
            Dim ct As New FarPoint.Win.Spread.CellType.ComboBoxCellType()
            ' The leading empty item lets a subject be cleared back to blank.
            Dim lst As New List(Of String) From {""}
            lst.AddRange(subjectItems)
            ct.Items = lst.ToArray()
            ct.Editable = False
            ct.MaxDrop = 16
            sv.Cells(ri, 0).CellType = ct
            sv.Cells(ri, 0).Value = m
            sv.Cells(ri, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
        End Sub

        ' 특별실 칸 콤보 (이미 배정된 방이 있으면 채운다)
        Private Sub SetupRoomCellMtx(sv As SheetView, ri As Integer, m As String)
            Try
                Dim ct As New FarPoint.Win.Spread.CellType.ComboBoxCellType() With {
                    .Editable = False, .MaxDrop = 20}
                ct.Items = 방목록207()
                sv.Cells(ri, 8).CellType = ct
                sv.Cells(ri, 8).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

                ' _방배정 keys join the slot name and the subject with ChrW(2). A blank subject is
                ' never looked up, so its room cell stays empty.
                Dim cur As String = matrixSlot & ChrW(2) & m
                If m <> "" AndAlso _방배정.ContainsKey(cur) Then
                    sv.Cells(ri, 8).Value = _방배정(cur)
                End If
            Catch
            End Try
        End Sub
#End Region

    End Class
End Namespace
