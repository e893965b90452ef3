' Builds the FarPoint Spread layout on fpTeacher's active sheet: a two-row header, a formatted
' first row for each teacher slot, per-grade class columns with merged grade headers, and semester
' summary headers. It then wires the grid's edit, clipboard, combo, mouse, key and button events.
' SetupSpread depends on members shared with the rest of the partial class: the row lookups 필요한줄수
' and 슬롯첫행, the COL_ constants, the colours and _classMapCache. ApplyCompactView only hides
' columns and never makes any visible again.
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    Private Sub SetupSpread()
        ' Called before 필요한줄수 and any 슬롯첫행 lookup are read below.
        Call 줄지도만들기()

        ' Every later step formats this one sheet, so other sheets of fpTeacher are left as they
        ' are.
        Dim sheet As SheetView = fpTeacher.ActiveSheet

        ' One font instance is shared by every data cell in the stripe loop and is the base for
        ' the bold variants made from it.
        Dim fntData As New Font("맑은 고딕", 10, FontStyle.Bold)

        ' 행 수 확보
        If sheet.RowCount < 필요한줄수 Then sheet.RowCount = 필요한줄수

        ' Gray area 배경색
        Try
            ' Any exception here is swallowed so the rest of the layout still runs.
            sheet.GrayAreaBackColor = Color.FromArgb(240, 243, 247)
        Catch
        End Try

        ' 헤더 행 높이
        sheet.Rows(0).Height = 30
        ' Rows 0 and 1 form the header band; data rows start at row 2.
        sheet.Rows(1).Height = 26

        Dim r As Integer
        Dim headers As String()
        Dim cmbMain As FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim cmbSub As FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim cmbGrade As FarPoint.Win.Spread.CellType.ComboBoxCellType
        Dim chkGrade As FarPoint.Win.Spread.CellType.CheckBoxCellType

        ' 행 높이
        For r = 2 To sheet.RowCount - 1
            ' This runs after the row count is raised, so every data row, including the newly
            ' added ones, gets height 34.
            sheet.Rows(r).Height = 34
        Next

        ' The count only grows, never shrinks. It must reach 82 because column 81 is used directly
        ' as the remark column further down.
        If sheet.ColumnCount < 82 Then sheet.ColumnCount = 82

        ' 열 순서: 순/구분/전담아이디/목표시간/전담과목수/전담과목/과목1~5/담당학년/특별실/1~6학년/시간 근거/주당시간/목표대비/비고
        headers = New String() {"순", "구분", "전담아이디", "목표시간", "전담 과목수", "전담과목", "과목1", "과목2", "과목3", "과목4", "과목5", "담당학년", "특별실", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "시간 근거", "주당시간", "목표대비", "비 고"}
        Dim n As Integer
        For n = 0 To headers.Length - 1
            Try
                ' Each fixed header spans rows 0 and 1 in a single column. A failed span is
                ' ignored, and the header text is still written to row 0.
                sheet.AddSpanCell(0, n, 2, 1)
            Catch
            End Try
            sheet.Cells(0, n).Value = headers(n)
            sheet.Cells(0, n).BackColor = clrHeaderBg
            sheet.Cells(0, n).ForeColor = Color.White
            sheet.Cells(0, n).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            sheet.Cells(0, n).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(0, n).VerticalAlignment = CellVerticalAlignment.Center
            sheet.Cells(0, n).Locked = True
        Next

        sheet.Columns(0).Width = 44
        sheet.Columns(1).Width = 80
        sheet.Columns(2).Width = 120
        sheet.Columns(3).Width = 84
        sheet.Columns(4).Width = 92
        sheet.Columns(5).Width = 160
        Dim ci As Integer
        For ci = 6 To 10
            sheet.Columns(ci).Width = 72
        Next
        ' COL_GRADESEL, COL_ROOM and the width of column 2 get new values near the end of the
        ' method, and those later values are the ones that stay.
        sheet.Columns(COL_GRADESEL).Width = 146
        sheet.Columns(COL_ROOM).Width = 92
        Dim gc As Integer
        For gc = COL_GRADE1 To 18
            sheet.Columns(gc).Width = 52
        Next
        sheet.Columns(COL_BASIS).Width = 250
        sheet.Columns(COL_TIME).Width = 168
        sheet.Columns(COL_DIFF).Width = 96
        sheet.Columns(COL_DESC).Width = 200

        ' These combo and checkbox cell types are created once and shared by every slot row, so
        ' changing one of them changes all rows.
        cmbMain = New FarPoint.Win.Spread.CellType.ComboBoxCellType()
        cmbMain.Items = New String() {"1과목", "2과목", "3과목", "4과목"}
        cmbSub = New FarPoint.Win.Spread.CellType.ComboBoxCellType()
        cmbSub.Items = subjectItems
        cmbSub.MaxDrop = 20
        ' With Editable set, a subject cell can hold typed text that is not in subjectItems.
        cmbSub.Editable = True
        cmbGrade = New FarPoint.Win.Spread.CellType.ComboBoxCellType()
        cmbGrade.Items = New String() {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년"}
        cmbGrade.Editable = True
        chkGrade = New FarPoint.Win.Spread.CellType.CheckBoxCellType()

        ' ──────────────────────────────────────────────────────────────
        ' 슬롯행 초기화: 순/구분/전담아이디/목표시간/전담과목 열 템플릿 설정
        ' ──────────────────────────────────────────────────────────────
        Dim q As Integer
        Dim 짝수행 As Boolean
        Dim txtBasis As FarPoint.Win.Spread.CellType.TextCellType
        Dim t As Integer
        Dim u As Integer
        Dim v As Integer
        For q = 1 To SLOT_COUNT
            ' Only the first row of each slot is formatted. The slot number is 1-based, while
            ' SlotName is indexed from 0.
            sheet.Cells(슬롯첫행(q), 0).Value = q
            sheet.Cells(슬롯첫행(q), 0).Locked = True
            sheet.Cells(슬롯첫행(q), 0).BackColor = clrSeqBg
            sheet.Cells(슬롯첫행(q), 0).ForeColor = Color.FromArgb(100, 110, 120)
            sheet.Cells(슬롯첫행(q), 0).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(슬롯첫행(q), 1).Value = SlotName(q - 1)
            sheet.Cells(슬롯첫행(q), 1).Locked = True
            sheet.Cells(슬롯첫행(q), 1).BackColor = clrSeqBg
            sheet.Cells(슬롯첫행(q), 1).HorizontalAlignment = CellHorizontalAlignment.Center

            짝수행 = (q Mod 2 = 0)
            For t = 2 To COL_DESC
                ' The stripe runs from column 2 through COL_DESC. For example, q = 2 gets
                ' clrAltRow and q = 3 gets white. Columns 2, 5, COL_TIME and COL_DIFF are painted
                ' clrSeqBg after this loop, so the order of these steps decides their final
                ' colour.
                sheet.Cells(슬롯첫행(q), t).BackColor = If(짝수행, clrAltRow, Color.White)
                sheet.Cells(슬롯첫행(q), t).Font = fntData
            Next

            sheet.Cells(슬롯첫행(q), 2).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(슬롯첫행(q), 2).Locked = True
            sheet.Cells(슬롯첫행(q), 2).BackColor = clrSeqBg
            sheet.Cells(슬롯첫행(q), 2).ForeColor = Color.FromArgb(33, 97, 140)
            sheet.Cells(슬롯첫행(q), 5).Locked = True
            sheet.Cells(슬롯첫행(q), 5).BackColor = clrSeqBg
            sheet.Cells(슬롯첫행(q), 5).ForeColor = Color.FromArgb(33, 97, 140)
            sheet.Cells(슬롯첫행(q), 5).HorizontalAlignment = CellHorizontalAlignment.Center

            ' 목표시간
            sheet.Cells(슬롯첫행(q), 3).Value = 20
            sheet.Cells(슬롯첫행(q), 3).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(슬롯첫행(q), 3).BackColor = Color.FromArgb(255, 250, 235)
            sheet.Cells(슬롯첫행(q), 3).ForeColor = Color.FromArgb(120, 80, 0)
            sheet.Cells(슬롯첫행(q), 3).Font = New Font(fntData, FontStyle.Bold)

            ' 전담과목수
            sheet.Cells(슬롯첫행(q), 4).CellType = cmbMain

            ' 과목1~5
            For u = 6 To 10
                sheet.Cells(슬롯첫행(q), u).CellType = cmbSub
                sheet.Cells(슬롯첫행(q), u).HorizontalAlignment = CellHorizontalAlignment.Center
            Next

            ' 담당학년
            sheet.Cells(슬롯첫행(q), COL_GRADESEL).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            sheet.Cells(슬롯첫행(q), COL_GRADESEL).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(슬롯첫행(q), COL_GRADESEL).Locked = True
            ' Column 4 carries the cmbMain combo but is locked here, so the user cannot edit it
            ' directly.
            sheet.Cells(슬롯첫행(q), 4).Locked = True

            ' 1~6학년
            For v = COL_GRADE1 To 18
                sheet.Cells(슬롯첫행(q), v).CellType = chkGrade
                sheet.Cells(슬롯첫행(q), v).HorizontalAlignment = CellHorizontalAlignment.Center
            Next

            ' 시간 근거
            txtBasis = New FarPoint.Win.Spread.CellType.TextCellType()
            txtBasis.Multiline = True
            txtBasis.WordWrap = True
            sheet.Cells(슬롯첫행(q), COL_BASIS).CellType = txtBasis
            sheet.Cells(슬롯첫행(q), COL_BASIS).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(슬롯첫행(q), COL_BASIS).VerticalAlignment = CellVerticalAlignment.Center
            sheet.Cells(슬롯첫행(q), COL_BASIS).Locked = True
            sheet.Cells(슬롯첫행(q), COL_BASIS).Font = New Font("맑은 고딕", 9)
            sheet.Cells(슬롯첫행(q), COL_BASIS).ForeColor = Color.FromArgb(70, 90, 110)

            ' 주당시간
            sheet.Cells(슬롯첫행(q), COL_TIME).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(슬롯첫행(q), COL_TIME).Locked = True
            sheet.Cells(슬롯첫행(q), COL_TIME).BackColor = clrSeqBg
            sheet.Cells(슬롯첫행(q), COL_TIME).ForeColor = Color.FromArgb(33, 97, 140)

            ' 목표대비
            sheet.Cells(슬롯첫행(q), COL_DIFF).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(슬롯첫행(q), COL_DIFF).Locked = True
            sheet.Cells(슬롯첫행(q), COL_DIFF).BackColor = clrSeqBg
            sheet.Cells(슬롯첫행(q), COL_DIFF).Font = New Font(fntData, FontStyle.Bold)

            ' 비고
            sheet.Cells(슬롯첫행(q), COL_DESC).CellType = New FarPoint.Win.Spread.CellType.TextCellType()
            ' The remark cell is the only cell in this block that is explicitly unlocked.
            sheet.Cells(슬롯첫행(q), COL_DESC).Locked = False
            sheet.Cells(슬롯첫행(q), COL_DESC).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        ' ── 학년별 요약열(숨김) 및 반별 열 헤더
        Dim grade As Integer
        Dim sumCol As Integer
        Dim classCount As Integer
        Dim cls As Integer
        Dim classCol As Integer
        For grade = 1 To 6
            ' The per-grade summary column gets a header and is then hidden.
            sumCol = 학년요약열(grade)
            sheet.Cells(0, sumCol).Value = CStr(grade) & "학년 ⊞"
            sheet.Cells(0, sumCol).BackColor = clrHeaderBg
            sheet.Cells(0, sumCol).ForeColor = Color.White
            sheet.Cells(0, sumCol).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            sheet.Cells(0, sumCol).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(0, sumCol).Locked = True
            sheet.Columns(sumCol).Width = 76
            sheet.Columns(sumCol).Visible = False

            For cls = 1 To 8
                ' Eight class columns are prepared for each grade whatever the school's real class
                ' count. Row 1 holds the class label, and row 0 gets the header styling so the
                ' merged grade title above it matches.
                classCol = 학년반열(grade, cls)
                sheet.Cells(1, classCol).Value = CStr(cls) & "반"
                sheet.Cells(1, classCol).BackColor = Color.FromArgb(90, 130, 185)
                sheet.Cells(1, classCol).ForeColor = Color.White
                sheet.Cells(1, classCol).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                sheet.Cells(1, classCol).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(1, classCol).Locked = True
                sheet.Cells(0, classCol).BackColor = clrHeaderBg
                sheet.Cells(0, classCol).ForeColor = Color.White
                sheet.Cells(0, classCol).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                sheet.Cells(0, classCol).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(0, classCol).Locked = True
                sheet.Columns(classCol).Width = 38
            Next

            ' 학급수만큼 학년 헤더 병합
            classCount = 8
            Try
                ' The map is fetched once and reused for later grades and later calls. If the
                ' fetch throws or returns Nothing, it is tried again on the next grade.
                If _classMapCache Is Nothing Then _classMapCache = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.학급수맵()
                ' The count is clamped to 1..8. For example, 5 merges five columns starting at the
                ' class-1 column, 0 becomes 1, and 12 becomes 8.
                If _classMapCache IsNot Nothing AndAlso _classMapCache.ContainsKey(grade) Then classCount = Math.Max(1, Math.Min(8, _classMapCache(grade)))
            Catch
            End Try
            sheet.Cells(0, 학년반열(grade, 1)).Value = CStr(grade) & "학년"
            Try
                sheet.AddSpanCell(0, 학년반열(grade, 1), 1, classCount)
            Catch
            End Try
        Next

        ' ── 병합헤더 행(Row0): 소계(1학기)/총계/소계(2학기)/평균(연간) + 비고 추가
        sheet.Cells(0, COL_ALLOC_SUM).Value = "소계" & vbCrLf & "(1학기)"
        sheet.Cells(0, COL_ALLOC_SUM).BackColor = clrHeaderBg
        sheet.Cells(0, COL_ALLOC_SUM).ForeColor = Color.White
        sheet.Cells(0, COL_ALLOC_SUM).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
        sheet.Cells(0, COL_ALLOC_SUM).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(0, COL_ALLOC_SUM).Locked = True
        sheet.Columns(COL_ALLOC_SUM).Width = 84
        Try
            sheet.AddSpanCell(0, COL_ALLOC_SUM, 2, 1)
        Catch
        End Try

        sheet.Cells(0, COL_GRAND).Value = "총계"
        ' The grand-total column is hidden, but its header cell is still styled further down.
        sheet.Columns(COL_GRAND).Visible = False

        ' Each tuple holds a column index, its header text and its width.
        Dim hdrs = New Tuple(Of Integer, String, Integer)() _
            {Tuple.Create(COL_SUM_OTHER, "소계" & vbCrLf & "(2학기)", 84),
             Tuple.Create(COL_AVG,       "평균(연간)", 84),
             Tuple.Create(81,            "비 고", 160)}
        Dim Hdr As Tuple(Of Integer, String, Integer)
        For Each Hdr In hdrs
            sheet.Cells(0, Hdr.Item1).Value = Hdr.Item2
            sheet.Cells(0, Hdr.Item1).BackColor = clrHeaderBg
            sheet.Cells(0, Hdr.Item1).ForeColor = Color.White
            sheet.Cells(0, Hdr.Item1).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            sheet.Cells(0, Hdr.Item1).HorizontalAlignment = CellHorizontalAlignment.Center
            sheet.Cells(0, Hdr.Item1).Locked = True
            sheet.Columns(Hdr.Item1).Width = Hdr.Item3
            Try
                sheet.AddSpanCell(0, Hdr.Item1, 2, 1)
            Catch
            End Try
        Next
        ' Centering is set on the whole column 81, not just on its header cell.
        sheet.Columns(81).HorizontalAlignment = CellHorizontalAlignment.Center

        sheet.Cells(0, COL_GRAND).BackColor = clrHeaderBg
        sheet.Cells(0, COL_GRAND).ForeColor = Color.White
        sheet.Cells(0, COL_GRAND).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
        sheet.Cells(0, COL_GRAND).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(0, COL_GRAND).Locked = True

        ' These are the final visibility and width settings, and they override the widths set
        ' earlier. Seq, target time, basis, weekly time, target difference and COL_DESC are
        ' hidden, so column 81 is the visible remark column.
        sheet.Columns(COL_BASIS).Visible = False          ' COL_BASIS: 열 숨기기
        sheet.Columns(0).Visible = False   ' 순 열 숨기기
        sheet.Columns(1).Width = 70
        sheet.Columns(2).Width = 98
        sheet.Columns(5).Width = 108
        sheet.Columns(COL_GRADESEL).Width = 80
        sheet.Columns(COL_TIME).Visible = False
        sheet.Columns(COL_DESC).Visible = False
        sheet.Columns(3).Visible = False
        sheet.Columns(COL_DIFF).Visible = False

        ' ── 학년 블록 시작 열 왼쪽에 2px 구분선
        Dim gradeNo As Integer
        For gradeNo = 1 To 6
            ' The first class column of each grade receives a 2-pixel clr구분선 side on every row,
            ' header rows included. Rows added after this loop do not get it.
            Dim blockCol As Integer = 학년반열(gradeNo, 1)
            For rowIdx As Integer = 0 To sheet.RowCount - 1
                면얹기(sheet, rowIdx, blockCol, New FarPoint.Win.ComplexBorderSide(clr구분선, 2), Nothing, Nothing, Nothing)
            Next
        Next

        ' ── Grid 선
        sheet.HorizontalGridLine = New GridLine(GridLineType.Flat, clrGridLine)
        ' Both grid line directions use the same flat colour.
        sheet.VerticalGridLine = New GridLine(GridLineType.Flat, clrGridLine)

        ' ════════════════════════════════════════════════════════
        ' [이벤트 연결] Spread 이벤트 핸들러
        ' ════════════════════════════════════════════════════════
        AddHandler fpTeacher.EditChange, AddressOf OnGridEditChange
        ' AddHandler adds another subscription each time it runs, so calling SetupSpread twice
        ' would make every handler fire twice.
        AddHandler fpTeacher.Change, AddressOf OnGridChange
        AddHandler fpTeacher.ClipboardPasted, AddressOf OnGridClipboardPasted

        Try
            ' The same key bindings are applied both when the grid itself has focus and when a
            ' child of it, such as an open editor, has focus.
            Dim modes() As InputMapMode = {InputMapMode.WhenFocused, InputMapMode.WhenAncestorOfFocused}
            Dim m As InputMapMode

            For Each m In modes
                Dim imap As InputMap = fpTeacher.GetInputMap(m)
                imap.Put(New FarPoint.Win.Spread.Keystroke(Keys.C, Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardCopy)
                ' Ctrl+X is unbound, so cut has no shortcut.
                imap.Remove(New FarPoint.Win.Spread.Keystroke(Keys.X, Keys.Control))
                ' Ctrl+V pastes values only, so cell types and formatting set above are not
                ' overwritten by pasted content.
                imap.Put(New FarPoint.Win.Spread.Keystroke(Keys.V, Keys.Control), FarPoint.Win.Spread.SpreadActions.ClipboardPasteValues)
                ' [유지] Enter키 → 편집모드 진입
                imap.Put(New FarPoint.Win.Spread.Keystroke(Keys.Return, Keys.None), FarPoint.Win.Spread.SpreadActions.StartEditing)
            Next
        Catch ex As Exception
        End Try

        ' 콤보박스 닫힐 때
        AddHandler fpTeacher.ComboCloseUp, AddressOf OnGridComboClose

        ' Editing is not always on, and typing into a cell replaces its content instead of
        ' appending to it.
        Me.fpTeacher.EditModePermanent = False
        Me.fpTeacher.EditModeReplace = True

        ' The form is maximized here as part of grid setup.
        Me.WindowState = FormWindowState.Maximized

        AddHandler fpTeacher.MouseDown, AddressOf OnGridMouseDown
        AddHandler fpTeacher.MouseMove, AddressOf OnGridMouseMove
        AddHandler fpTeacher.MouseUp, AddressOf OnGridMouseUp
        AddHandler fpTeacher.KeyDown, AddressOf OnGridKeyDown

        ' ▶ 우클릭 메뉴 만들기
        블록메뉴만들기()


        AddHandler fpTeacher.CellDoubleClick, AddressOf OnGridCellDoubleClick
        AddHandler fpTeacher.ButtonClicked, AddressOf OnGridButtonClicked

    End Sub

    ''' <summary>
    ''' 배치뷰: 전담과목수 미사용, 1~6학년 숨김.
    ''' fpTeacher.ActiveSheet 기준.
    ''' </summary>
    Private Sub ApplyCompactView()
        ' Only hides columns. Nothing here makes columns 4, 6–10 or the grade columns visible
        ' again.
        Dim sheet = fpTeacher.ActiveSheet
        ' 전담과목수 숨김
        sheet.Columns(4).Visible = False
        ' 과목1~5 숨김
        Dim ci As Integer
        For ci = 6 To 10
            sheet.Columns(ci).Visible = False
        Next
        ' 1~6학년 숨김
        Dim gc As Integer
        For gc = COL_GRADE1 To 18
            sheet.Columns(gc).Visible = False
        Next
    End Sub

End Class
End Namespace
