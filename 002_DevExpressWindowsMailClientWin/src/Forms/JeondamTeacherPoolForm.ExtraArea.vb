' Fills and maintains the lower, extracurricular part of the teacher-pool spread sheet, plus the
' row-layout and slot helpers the form uses. 비교과구역채우기 loads each category's hours from the server,
' decides which category rows to show, writes the hours into the grade/class columns and builds a
' subtotal row. Later single-cell edits go through 비교과칸고침, which updates the in-memory _비교과sisu
' arrays and calls 비교과합계다시그리기 to rebuild only the sums. Hours are kept as 95-entry string arrays
' indexed by (grade − 1) × 15 + class position, and every row position below ROW_BAN_SUM is
' chained from one property to the next. 줄지도만들기 maps slot rows, which 방경고칠 reads to flag rooms
' booked beyond capacity.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Columns
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Utils

Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class JeondamTeacherPoolForm
        Inherits EduXtraForm

        ' ─── 화면 칸 구성: 열 번호 / 줄 번호 ───

        '   key: 방이름 → 한 시간에 함께 들어가도 되는 수업 개수

        ' ─── 특별실 등록에 없어 비운 방 이름들

        Private Sub 비교과구역채우기()
            ' Any exception in the whole fill is logged with its full text and the sheet is left
            ' as far as it got; nothing is rethrown.
            Try
                ' The record of edited category rows is reset, because every row is rebuilt from
                ' server data below.
                _비교과고침.Clear()
                Dim sh As SheetView = fpTeacher.ActiveSheet
                If sh Is Nothing Then Return
                ' Grows the sheet so that rows up to ROW_FIN_YR exist; a sheet that is already
                ' larger is left as it is.
                If sh.RowCount < 필요한줄수 Then sh.RowCount = 필요한줄수
                Dim 이번학기 As String = JeondamPlanStore.학기
                ' Per grade, the list of class numbers; a class's position in this list is used
                ' both for its array index and for its column.
                Dim 반목록 As Dictionary(Of Integer, List(Of Integer)) = JeondamAllocSync.반목록읽기(sido, schoolFull)
                Dim sisu As New Dictionary(Of Integer, String())()
                ' Each returned row gives a category number under "num" and its hours as one
                ' string, split on character code 2 into per-class entries.
                Dim res = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, 이번학기)
                If res IsNot Nothing AndAlso res.Item2 IsNot Nothing Then
                    For Each r In res.Item2
                        Dim num As Integer = 0
                        ' Rows whose num is missing or not an integer are skipped; a later row
                        ' with the same num overwrites an earlier one.
                        If Integer.TryParse(If(r.ContainsKey("num"), r("num"), ""), num) Then
                            sisu(num) = If(r.ContainsKey("sisu"), If(r("sisu"), ""), "").Split(ChrW(2))
                        End If
                    Next
                End If

                Dim 있음 As Boolean = False
                ' Looks for any category with at least one positive whole-number entry; blanks,
                ' zeros and non-numbers don't count.
                For Each v As Integer In BG번호
                    Dim 시수있음 As Boolean = sisu.ContainsKey(v) AndAlso sisu(v).Any(Function(t)
                                                                                      Dim m As Integer = 0
                                                                                      Return Integer.TryParse(t.Trim(), m) AndAlso m > 0
                                                                                  End Function)
                    If 시수있음 Then
                        있음 = True
                        Exit For
                    End If
                Next

                ' When the current semester has no hours, the other semester's data is loaded for
                ' the category numbers only, so the area shows annual figures instead of empty
                ' rows; a failure here leaves the empty data in place.
                If Not 있음 Then
                    Try
                        ' Any semester value other than "1학기" selects "1학기".
                        Dim 다른학기 As String = If(이번학기 = "1학기", "2학기", "1학기")
                        Dim res2 = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, 다른학기)
                        If res2 IsNot Nothing AndAlso res2.Item2 IsNot Nothing Then
                            For Each r In res2.Item2
                                Dim num As Integer = 0
                                If Integer.TryParse(If(r.ContainsKey("num"), r("num"), ""), num) AndAlso BG번호.Contains(num) Then
                                    sisu(num) = If(r.ContainsKey("sisu"), If(r("sisu"), ""), "").Split(ChrW(2))
                                End If
                            Next
                            줄로그("비교과구역: " & 이번학기 & " 자리가 비어 " & 다른학기 & " 것(연간)을 보여줌")
                        End If
                    Catch
                    End Try
                End If

                Dim titleRow As Integer = ROW_BG_TITLE
                Try
                    ' The title row stays hidden; the area's label is drawn in column 1 of the
                    ' first category row instead.
                    sh.Rows(titleRow).Visible = False
                Catch
                End Try

                Try
                    ' The roster assignment is computed once and cached in _비교과자리 across fills; it
                    ' is built from the current semester's list even when the hours came from the
                    ' other semester.
                    If _비교과자리 Is Nothing Then
                        Dim 명단 As List(Of Dictionary(Of String, String)) = Nothing
                        Try
                            Dim 학기2 As String = JeondamPlanStore.학기
                            Dim res3 = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, 학기2)
                            If res3 IsNot Nothing Then 명단 = res3.Item2
                        Catch
                        End Try
                        _비교과자리 = BigyoRoster.자리정하기(sido, schoolFull, 명단)
                    End If
                Catch
                End Try

                ' Hours are remapped to the cached assignment before any row is drawn.
                sisu = BigyoRoster.시수재배치(_비교과자리, sisu)
                Dim 합 As New Dictionary(Of Integer, Integer)()

                For ci As Integer = 0 To BG갈래.Length - 1
                    Dim row As Integer = ROW_BG_FIRST + ci
                    Dim 보임 As Boolean = True
                    If _비교과자리 IsNot Nothing Then
                        ' The first five categories show only when the assignment gives them a
                        ' non-empty name; later ones show only when there is at least one 강사.
                        ' Without an assignment, every row is shown.
                        If ci <= 4 Then
                            보임 = (If(_비교과자리.이름들(ci), "") <> "")
                        Else
                            보임 = _비교과자리.강사들.Count > 0
                        End If
                    End If

                    If Not 보임 Then
                        Try
                            sh.Rows(row).Visible = False
                        Catch
                        End Try
                    Else
                        Try
                            ' A span left from an earlier layout is removed before the row is
                            ' reset.
                            sh.RemoveSpanCell(row, 1)
                        Catch
                        End Try
                        Try
                            sh.Rows(row).Visible = True
                            sh.Rows(row).Height = 28.0F
                        Catch
                        End Try

                        ' Clears and locks every column through COL_GRADESEL's neighbours up to
                        ' COL_GRAND; only the class columns are unlocked further down.
                        For col As Integer = 0 To COL_GRAND
                            With sh.Cells(row, col)
                                .Value = ""
                                .Locked = True
                                .BackColor = Color.FromArgb(246, 252, 247)
                                .HorizontalAlignment = CellHorizontalAlignment.Center
                                .VerticalAlignment = CellVerticalAlignment.Center
                            End With
                        Next

                        Dim 표시 As String = If(BG갈래(ci) = "외부강사", "강사", BG갈래(ci))
                        Dim 머리 As String = "비-" & 표시
                        If ci <= 4 AndAlso _비교과자리 IsNot Nothing Then
                            머리 = _비교과자리.이름들(ci)
                            표시 = 머리.Replace("비-", "")
                            ' Categories flagged by the assignment keep their row but are labelled
                            ' as missing from the roster.
                            If _비교과자리.명부에없음.Contains(ci) Then 표시 &= " (명부에 없음)"
                        End If

                        sh.Cells(row, 2).Value = 머리
                        sh.Cells(row, 2).ForeColor = Color.FromArgb(120, 135, 125)
                        sh.Cells(row, COL_GRADESEL).Value = 표시
                        sh.Cells(row, COL_GRADESEL).ForeColor = Color.FromArgb(35, 110, 60)
                        sh.Cells(row, 5).Value = 표시
                        sh.Cells(row, 5).ForeColor = Color.FromArgb(35, 110, 60)
                        sh.Cells(row, 5).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)

                        Dim ct As String() = If(sisu.ContainsKey(BG번호(ci)), sisu(BG번호(ci)), Nothing)
                        ' Keeps a 95-entry copy per category number for later edits. Arrays of 95
                        ' or more are cloned whole; a shorter one, e.g. 40 entries, fills indexes
                        ' 0–39 and leaves 40–94 as ""; a missing one becomes all blank.
                        _비교과sisu(BG번호(ci)) = If(ct IsNot Nothing AndAlso ct.Length >= 95, CType(ct.Clone(), String()), Enumerable.Repeat("", 95).ToArray())
                        If ct IsNot Nothing AndAlso ct.Length < 95 Then
                            For k As Integer = 0 To ct.Length - 1
                                _비교과sisu(BG번호(ci))(k) = ct(k)
                            Next
                        End If

                        Dim 줄합 As Integer = 0
                        For g As Integer = 1 To 6
                            If 반목록.ContainsKey(g) Then
                                Dim 반들 As List(Of Integer) = 반목록(g)
                                ' At most 15 classes per grade are placed. For example, grade 3's
                                ' second listed class (ban 1) uses index (3−1)×15+1 = 31, and
                                ' grade 6 ends at 89, inside the 95 entries.
                                For ban As Integer = 0 To Math.Min(반들.Count, 15) - 1
                                    Dim 반칸 As Integer = 학년반열(g, 반들(ban))
                                    ' Class cells are unlocked even when there is no data, so
                                    ' hours can still be typed in.
                                    sh.Cells(row, 반칸).Locked = False
                                    Dim idx As Integer = (g - 1) * 15 + ban
                                    If ct Is Nothing OrElse idx >= ct.Length Then Continue For
                                    Dim 시수 As Integer = 0
                                    ' Only positive whole numbers are shown; each is highlighted
                                    ' and added to both the row total and its column total.
                                    If Integer.TryParse(ct(idx).Trim(), 시수) AndAlso 시수 > 0 Then
                                        sh.Cells(row, 반칸).Value = 시수
                                        sh.Cells(row, 반칸).BackColor = Color.FromArgb(235, 248, 238)
                                        줄합 += 시수
                                        합(반칸) = If(합.ContainsKey(반칸), 합(반칸), 0) + 시수
                                    End If
                                Next
                            End If
                        Next

                        ' The row total, e.g. "12시간", sits in COL_ALLOC_SUM, spanning 4 columns.
                        If 줄합 > 0 Then sh.Cells(row, COL_ALLOC_SUM).Value = CStr(줄합) & "시간"
                        Try
                            sh.AddSpanCell(row, COL_ALLOC_SUM, 1, 4)
                        Catch
                        End Try
                    End If
                Next

                ' A thick top border on the first category row separates this area from the rows
                ' above.
                For col As Integer = 0 To sh.ColumnCount - 1
                    면얹기(sh, ROW_BG_FIRST, col, Nothing, New ComplexBorderSide(clr연구분선, 2), Nothing, Nothing)
                Next

                Dim 글칸 As New TextCellType() With {.Multiline = True, .WordWrap = True}
                sh.Cells(ROW_BG_FIRST, 1).CellType = 글칸
                sh.Cells(ROW_BG_FIRST, 1).Value = "비교과" & vbCrLf & "(연간)"
                ' The "연간" label in column 81 spans the category rows plus the subtotal row, while
                ' the column 1 label spans only the category rows.
                sh.Cells(ROW_BG_FIRST, 81).Value = "연간"
                sh.Cells(ROW_BG_FIRST, 81).ForeColor = Color.FromArgb(35, 110, 60)
                sh.Cells(ROW_BG_FIRST, 81).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Try
                    sh.AddSpanCell(ROW_BG_FIRST, 81, BG갈래.Length + 1, 1)
                Catch
                End Try
                sh.Cells(ROW_BG_FIRST, 1).ForeColor = Color.FromArgb(35, 110, 60)
                sh.Cells(ROW_BG_FIRST, 1).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Try
                    sh.AddSpanCell(ROW_BG_FIRST, 1, BG갈래.Length, 1)
                Catch
                End Try

                ' The subtotal row comes directly after the last category row.
                Dim sumRow As Integer = ROW_BG_SUM
                Try
                    sh.Rows(sumRow).Visible = True
                    sh.Rows(sumRow).Height = 30.0F
                Catch
                End Try
                Try
                    sh.RemoveSpanCell(sumRow, 0)
                Catch
                End Try

                For col As Integer = 0 To COL_GRAND
                    With sh.Cells(sumRow, col)
                        .Value = ""
                        .Locked = True
                        .BackColor = JeondamGridStyle.합줄바탕
                        .ForeColor = Color.FromArgb(35, 110, 60)
                        .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
                        .HorizontalAlignment = CellHorizontalAlignment.Center
                        .VerticalAlignment = CellVerticalAlignment.Center
                    End With
                Next

                sh.Cells(sumRow, 0).Value = "비교과 소계"
                Try
                    ' "비교과 소계" spans columns 0 through COL_ROOM − 1.
                    sh.AddSpanCell(sumRow, 0, 1, COL_ROOM)
                Catch
                End Try

                Dim 총합 As Integer = 0
                ' Only columns with a positive total get a value; the rest stay blank from the
                ' reset above.
                For Each kv In 합
                    sh.Cells(sumRow, kv.Key).Value = kv.Value
                    총합 += kv.Value
                Next
                If 총합 > 0 Then sh.Cells(sumRow, COL_ALLOC_SUM).Value = CStr(총합) & "시간"
                Try
                    sh.AddSpanCell(sumRow, COL_ALLOC_SUM, 1, 4)
                Catch
                End Try

                줄로그("비교과구역: 채움 완료 · 줄 " & CStr(BG갈래.Length) & " · RowCount=" & CStr(sh.RowCount) & " · 첫줄=" & CStr(ROW_BG_TITLE))
            Catch ex As Exception
                줄로그("비교과구역 오류: " & ex.ToString())
            End Try
        End Sub

        ''' <summary>
        ''' Recomputes row totals and the subtotal row from _비교과sisu without reloading.
        ''' _suppressGrid is raised so the sheet's own writes are not handled as edits, and Finally
        ''' restores its earlier value.
        ''' </summary>
        Private Sub 비교과합계다시그리기()
            Dim 이전 As Boolean = _suppressGrid
            _suppressGrid = True
            Try
                Try
                    Dim sh As SheetView = fpTeacher.ActiveSheet
                    ' Does nothing unless the sheet already reaches the subtotal row.
                    If sh Is Nothing OrElse sh.RowCount <= ROW_BG_SUM Then Return
                    Dim 반목록 As Dictionary(Of Integer, List(Of Integer)) = JeondamAllocSync.반목록읽기(sido, schoolFull)
                    Dim 합 As New Dictionary(Of Integer, Integer)()
                    ' All class columns are collected so the subtotal cells can be cleared before
                    ' the new totals go in.
                    Dim 반칸들 As New List(Of Integer)()

                    For g As Integer = 1 To 6
                        If 반목록.ContainsKey(g) Then
                            Dim 반들 As List(Of Integer) = 반목록(g)
                            For ban As Integer = 0 To Math.Min(반들.Count, 15) - 1
                                반칸들.Add(학년반열(g, 반들(ban)))
                            Next
                        End If
                    Next

                    ' Hidden category rows are recounted too, from whatever array they hold.
                    For i As Integer = 0 To BG갈래.Length - 1
                        Dim row As Integer = ROW_BG_FIRST + i
                        Dim num As Integer = BG번호(i)
                        Dim arr As String() = If(_비교과sisu.ContainsKey(num), _비교과sisu(num), Nothing)
                        Dim 줄합 As Integer = 0
                        If arr IsNot Nothing Then
                            For g As Integer = 1 To 6
                                If 반목록.ContainsKey(g) Then
                                    Dim 반들 As List(Of Integer) = 반목록(g)
                                    For ban As Integer = 0 To Math.Min(반들.Count, 15) - 1
                                        Dim idx As Integer = (g - 1) * 15 + ban
                                        If idx >= arr.Length Then Continue For
                                        Dim 시수 As Integer = 0
                                        ' A null entry counts as blank.
                                        If Integer.TryParse(If(arr(idx), "").Trim(), 시수) AndAlso 시수 > 0 Then
                                            줄합 += 시수
                                            Dim 반칸 As Integer = 학년반열(g, 반들(ban))
                                            합(반칸) = If(합.ContainsKey(반칸), 합(반칸), 0) + 시수
                                        End If
                                    Next
                                End If
                            Next
                        End If
                        ' Unlike the full fill, a zero row total is written back as blank, so a
                        ' row emptied by editing loses its old figure.
                        sh.Cells(row, COL_ALLOC_SUM).Value = If(줄합 > 0, CStr(줄합) & "시간", "")
                    Next

                    Dim sumRow As Integer = ROW_BG_SUM
                    ' Clearing first means a column whose total fell to zero shows blank rather
                    ' than its old number.
                    For Each 반칸 As Integer In 반칸들
                        sh.Cells(sumRow, 반칸).Value = ""
                    Next

                    Dim 총합 As Integer = 0
                    For Each kv In 합
                        sh.Cells(sumRow, kv.Key).Value = kv.Value
                        총합 += kv.Value
                    Next
                    sh.Cells(sumRow, COL_ALLOC_SUM).Value = If(총합 > 0, CStr(총합) & "시간", "")
                Catch ex As Exception
                    줄로그("비교과합계다시그리기 오류: " & ex.Message)
                End Try
            Finally
                _suppressGrid = 이전
            End Try
        End Sub

        ''' <summary>
        ''' Handles an edit of one cell. The row gives the category index, and 반칸찾기 turns the column
        ''' into {grade, class}. Cells outside the category rows, columns with no grade, classes not
        ''' in the grade's list, and list positions of 15 or more are ignored.
        ''' </summary>
        Private Sub 비교과칸고침(ByVal row As Integer, ByVal col As Integer)
            Dim 이전 As Boolean = _suppressGrid
            Try
                Dim idx As Integer = row - ROW_BG_FIRST
                If idx < 0 OrElse idx >= BG갈래.Length Then Return
                Dim 학년반 As Integer() = 반칸찾기(col)
                If 학년반(0) < 1 Then Return
                Dim sh As SheetView = fpTeacher.ActiveSheet
                Dim 반목록 As Dictionary(Of Integer, List(Of Integer)) = JeondamAllocSync.반목록읽기(sido, schoolFull)
                If Not 반목록.ContainsKey(학년반(0)) Then Return
                Dim pos As Integer = 반목록(학년반(0)).IndexOf(학년반(1))
                If pos < 0 OrElse pos >= 15 Then Return
                Dim num As Integer = BG번호(idx)
                ' A category with no stored array gets a blank 95-entry one.
                If Not _비교과sisu.ContainsKey(num) Then _비교과sisu(num) = Enumerable.Repeat("", 95).ToArray()
                Dim arr As String() = _비교과sisu(num)
                Dim 시수 As Integer = 0
                ' Text that does not parse or is not positive stores "", clearing that class. For
                ' example, grade 2 at position 4 writes index (2−1)×15+4 = 19.
                Integer.TryParse(If(sh.Cells(row, col).Text, "").Trim(), 시수)
                arr((학년반(0) - 1) * 15 + pos) = If(시수 > 0, 시수.ToString(), "")
                ' The edited category index is recorded.
                _비교과고침.Add(idx)
                비교과합계다시그리기()
                Try
                    아래요약채우기()
                Catch
                End Try
                ' The change stays local until the semester is saved.
                lblStatus.Text = "비교과 시수를 고쳤습니다 — [" & JeondamPlanStore.학기 & " 저장]을 누르면 서버에 담깁니다."
            Catch ex As Exception
                ' On failure the error is logged and the flag goes back to its value before this
                ' call.
                줄로그("비교과칸고침 오류: " & ex.ToString())
                _suppressGrid = 이전
            End Try
        End Sub

        ''' <summary>
        ''' Opens the plan form as a single instance. The factory runs only when a new form is
        ''' created, so the FormClosed handler is attached once per form; closing it refills this
        ''' area and the summary.
        ''' </summary>
        Private Sub 비교과창열기()
            Try
                창관리.하나만열기(GetType(BigyoTimePlanForm), Function()
                                                           Dim frm As New BigyoTimePlanForm()
                                                           AddHandler frm.FormClosed, AddressOf FillExtraAreaAndSummary
                                                           Return frm
                                                       End Function, Me)
            Catch ex As Exception
                EduMsg.Show("비교과 화면 열기 오류: " & ex.Message, "비교과", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Marks room cells in yellow when more rows in the visible slots use a room than it allows
        ''' at once, and reports this in the status label.
        ''' </summary>
        Private Sub 방경고칠()
            Try
                Dim sh As SheetView = fpTeacher.ActiveSheet
                ' Names are compared ordinally after trimming, so names that differ only in case
                ' count as different rooms.
                Dim 방별 As New Dictionary(Of String, List(Of Integer))(StringComparer.Ordinal)
                For slot As Integer = 1 To SLOT_COUNT
                    Dim first As Integer = 슬롯첫행(slot)
                    If sh.Rows(first).Visible Then
                        ' Reads the slot's 줄수 rows, at least one; e.g. 3 reads rows first through
                        ' first+2.
                        For k As Integer = 0 To Math.Max(0, _슬롯줄수(slot) - 1)
                            Dim row As Integer = first + k
                            Dim 방 As String = If(sh.Cells(row, COL_ROOM).Value, "").ToString().Trim()
                            ' Every scanned cell is reset to white first, so highlights from an
                            ' earlier pass disappear.
                            sh.Cells(row, COL_ROOM).BackColor = Color.White
                            If 방 = "" Then Continue For
                            If Not 방별.ContainsKey(방) Then 방별(방) = New List(Of Integer)()
                            방별(방).Add(row)
                        Next
                    End If
                Next

                Dim 겹침 As New List(Of String)()
                For Each kv In 방별
                    ' Rooms without a configured capacity allow one use.
                    Dim 용량 As Integer = If(_방용량.ContainsKey(kv.Key), _방용량(kv.Key), 1)
                    ' For example, a room with capacity 2 used on 3 rows gets all 3 cells
                    ' highlighted and the entry "room 3명(동시사용 2)".
                    If kv.Value.Count > 용량 Then
                        For Each r As Integer In kv.Value
                            sh.Cells(r, COL_ROOM).BackColor = Color.FromArgb(255, 249, 196)
                        Next
                        겹침.Add(String.Format("{0} {1}명(동시사용 {2})", kv.Key, kv.Value.Count, 용량))
                    End If
                Next

                If 겹침.Count > 0 Then lblStatus.Text = "⚠특별실이 중복되었습니다 — " & String.Join(" · ", 겹침) & "  (노란 칸)"
                ' The message about removed room names takes priority, with any conflict message
                ' appended after it.
                If _걸러진방.Count > 0 Then lblStatus.Text = "⚠특별실 등록에 없는 이름 「" & String.Join("·", _걸러진방) & "」은 비웠습니다 — 특별실 등록 목록의 이름으로 다시 골라 주세요." & If(겹침.Count > 0, "   " & lblStatus.Text, "")
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Slot s starts at row (s−1)×4+2, so slot 1 is row 2 and slot 2 is row 6. All four rows
        ''' are mapped whatever the slot's 줄수, and a 줄수 below 1 is raised to 1.
        ''' </summary>
        Private Sub 줄지도만들기()
            _행슬롯.Clear()
            For slot As Integer = 1 To SLOT_COUNT
                Dim first As Integer = (slot - 1) * 4 + 2
                _슬롯첫행(slot) = first
                If _슬롯줄수(slot) < 1 Then _슬롯줄수(slot) = 1
                For k As Integer = 0 To 3
                    _행슬롯(first + k) = slot
                Next
            Next
        End Sub

        ''' <summary>
        ''' Four rows follow ROW_BAN_SUM in order: yearly standard, weekly standard, weekly JD,
        ''' weekly 1CHA; the extracurricular title is fifth.
        ''' </summary>
        Private ReadOnly Property ROW_YR_STD As Integer
            Get
                Return ROW_BAN_SUM + 1
            End Get
        End Property

        Private ReadOnly Property ROW_WK_STD As Integer
            Get
                Return ROW_BAN_SUM + 2
            End Get
        End Property

        Private ReadOnly Property ROW_WK_JD As Integer
            Get
                Return ROW_BAN_SUM + 3
            End Get
        End Property

        Private ReadOnly Property ROW_WK_1CHA As Integer
            Get
                Return ROW_BAN_SUM + 4
            End Get
        End Property

        Private ReadOnly Property ROW_BG_TITLE As Integer
            Get
                Return ROW_BAN_SUM + 5
            End Get
        End Property

        Private ReadOnly Property ROW_BG_FIRST As Integer
            Get
                Return ROW_BG_TITLE + 1
            End Get
        End Property

        ''' <summary>
        ''' Depends on the category count. With 6 categories, for example, ROW_BG_FIRST is
        ''' ROW_BAN_SUM+6 and ROW_BG_SUM is ROW_BAN_SUM+12.
        ''' </summary>
        Private ReadOnly Property ROW_BG_SUM As Integer
            Get
                Return ROW_BG_FIRST + BG갈래.Length
            End Get
        End Property

        Private ReadOnly Property ROW_BG_WEEK As Integer
            Get
                Return ROW_BG_SUM + 1
            End Get
        End Property

        ''' <summary>
        ''' The final rows follow the subtotal row: week at +1, then S1, S2 and the year row at +2,
        ''' +3 and +4.
        ''' </summary>
        Private ReadOnly Property ROW_FIN_S1 As Integer
            Get
                Return ROW_BG_SUM + 2
            End Get
        End Property

        Private ReadOnly Property ROW_FIN_S2 As Integer
            Get
                Return ROW_BG_SUM + 3
            End Get
        End Property

        Private ReadOnly Property ROW_FIN_YR As Integer
            Get
                Return ROW_BG_SUM + 4
            End Get
        End Property

        ''' <summary>
        ''' This is one more than the last row index, so ROW_FIN_YR exists; with 6 categories it is
        ''' ROW_BAN_SUM+17.
        ''' </summary>
        Private ReadOnly Property 필요한줄수 As Integer
            Get
                Return ROW_FIN_YR + 1
            End Get
        End Property

        ''' <summary>
        ''' Falls back to the slot number itself when it is outside 1–20 or not yet mapped.
        ''' </summary>
        Private Function 슬롯첫행(ByVal slot As Integer) As Integer
            If slot < 1 OrElse slot > 20 Then Return slot
            If _슬롯첫행(slot) <= 0 Then Return slot
            Return _슬롯첫행(slot)
        End Function

        ''' <summary>
        ''' Uses the map first; unmapped rows 1–20 fall back to the same number, and any other row
        ''' gives 0, meaning no slot.
        ''' </summary>
        Private Function 행슬롯(ByVal row As Integer) As Integer
            Dim s As Integer
            If _행슬롯.TryGetValue(row, s) Then Return s
            If row >= 1 AndAlso row <= 20 Then Return row
            Return 0
        End Function
        ''' <summary>
        ''' SlotName is indexed from zero; a row with no slot gives "".
        ''' </summary>
        Private Function 행슬롯이름(ByVal row As Integer) As String
            Dim s = 행슬롯(row)
            If s < 1 Then Return ""
            Return SlotName(s - 1)
        End Function

        ''' <summary>
        ''' The list is rebuilt on each read, so a change to gChangcheSplit takes effect at once. It
        ''' has 6 subjects, then creative activities as three split items or one, then 7 more: 16 or
        ''' 14 entries in all.
        ''' </summary>
        Private ReadOnly Property subjectItems As String()
            Get
                Dim arr As New List(Of String) From {"과학", "실과", "체육", "음악", "미술", "영어"}
                If AppSettings.gChangcheSplit Then
                    arr.AddRange({"창(자)", "창(동)", "창(진)"})
                Else
                    arr.Add("창체")
                End If
                arr.AddRange({"바생", "슬생", "즐생", "국어", "사회", "도덕", "수학"})
                Return arr.ToArray()
            End Get
        End Property

    End Class
End Namespace
