' Handles input from the timetable palette, whose menu items and buttons carry an abbreviation in
' their Tag. The code writes that abbreviation into the active sheet at the palette's row and
' column, or into every cell of the last multi-cell selection, and then recounts hours. Every
' handler follows the same order: check the sheet and position, choose single or range mode from
' lastSelections, write cells with isLoading set, set isDirty, then call UpdateWeeklyHours and
' UpdateHoursSummary. The button handlers also move the active cell right and hide the palette.
' CalcJeondamHours does the counting over columns 8 to 67, and BuildRowSemesterFlags marks which
' rows belong to the second semester.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' ▶ 입력 팔레트 관련 변수

    Private Sub OnPaletteMenuClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Menu-item handler: the clicked item's Tag is the abbreviation to write, and an empty Tag
        ' clears the cell. It neither hides the palette nor moves the active cell. "전" and "특"
        ' only restyle the existing text instead of replacing it.
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim abbr As String = item.Tag.ToString()
        ' Nothing happens when the spread has no sheets or the palette position is above row 2 or
        ' left of column 8.
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim sheet As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
        If paletteRow < 2 OrElse paletteCol < 8 Then Return

        ' "전" keeps the cell's text and only makes it green and bold. It returns before isLoading,
        ' isDirty or any recount, so this restyle is not treated as an edit.
        If abbr = "전" Then
            Dim existCell As String = SafeGetText(sheet, paletteRow, paletteCol).Trim()
            If existCell = "" Then
                EduMsg.Show("과목을 먼저 입력하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.FromArgb(0, 150, 34)
            sheet.Cells(paletteRow, paletteCol).Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Return
        End If
        ' "특" works like "전" but uses a brown color. An empty cell is refused with a message
        ' because there is no text to mark.
        If abbr = "특" Then
            Dim existCell As String = SafeGetText(sheet, paletteRow, paletteCol).Trim()
            If existCell = "" Then
                EduMsg.Show("과목을 먼저 입력하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.FromArgb(128, 64, 0)
            sheet.Cells(paletteRow, paletteCol).Font = New System.Drawing.Font("맑은 고딕", 10.0!, System.Drawing.FontStyle.Bold)
            Return
        End If

        isLoading = True

        ' Range mode depends on the total cell count of all stored selections, not the number of
        ' ranges. One 2x3 range gives 6 and selects range mode; a single 1x1 range gives 1 and
        ' falls back to the palette cell.
        Dim isRangeSelectionLocal As Boolean = False
        If lastSelections IsNot Nothing AndAlso lastSelections.Length > 0 Then
            Dim totalCount As Integer = 0
            For Each r As FarPoint.Win.Spread.Model.CellRange In lastSelections
                totalCount = totalCount + r.RowCount * r.ColumnCount
            Next
            isRangeSelectionLocal = totalCount > 1
        End If

        ' In range mode, each cell of each stored range goes to ApplySubjectToCell, which decides
        ' per cell what to write.
        If isRangeSelectionLocal Then
            For Each range As FarPoint.Win.Spread.Model.CellRange In lastSelections
                For r As Integer = range.Row To range.Row + range.RowCount - 1
                    For c As Integer = range.Column To range.Column + range.ColumnCount - 1
                        ApplySubjectToCell(sheet, r, c, abbr)
                    Next
                Next
            Next
            ' Clearing lastSelections makes the next click target a single cell again unless a new
            ' selection is stored.
            lastSelections = Nothing
        Else
            If abbr = "" Then
                ' ★ 지우기(backspace/delete)
                sheet.Cells(paletteRow, paletteCol).Value = ""
                sheet.Cells(paletteRow, paletteCol).BackColor = System.Drawing.Color.White
                sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.Black
                sheet.Cells(paletteRow, paletteCol).Tag = Nothing ' ★ tag를 Nothing으로 초기화
            Else
                ' "휴", "대", "행" and "재" are written as they are. Other abbreviations go through
                ' FormatCellText with the selected grade and class only if they are keys of
                ' subjectColMap or one of "자", "동", "진", "입", "창"; anything else is written
                ' unchanged.
                Dim writeVal As String = abbr
                If abbr <> "" AndAlso abbr <> "휴" AndAlso abbr <> "대" AndAlso
                       abbr <> "행" AndAlso abbr <> "재" Then
                    If subjectColMap.ContainsKey(abbr) OrElse abbr = "자" OrElse abbr = "동" OrElse abbr = "진" OrElse abbr = "입" OrElse abbr = "창" Then
                        writeVal = FormatCellText(abbr, selectedGrade, selectedBan)
                    End If
                End If
                sheet.Cells(paletteRow, paletteCol).Value = writeVal
                sheet.Cells(paletteRow, paletteCol).Tag = Nothing ' ★ tag를 Nothing으로 초기화
                ' In grade 1 or 2, "통", "바", "슬" and "즐" get the ClrTonghapBg background. Every
                ' other value, and every value in grade 3 and above, goes back to white.
                If selectedGrade <= 2 AndAlso (abbr = "통" OrElse abbr = "바" OrElse abbr = "슬" OrElse abbr = "즐") Then
                    sheet.Cells(paletteRow, paletteCol).BackColor = AppSettings.ClrTonghapBg
                Else
                    sheet.Cells(paletteRow, paletteCol).BackColor = System.Drawing.Color.White
                End If
                sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.Black
            End If
        End If

        isLoading = False

        ' isDirty is also set by the clear case, so an erase counts as a change to the timetable.
        isDirty = True

        ' ▶ "통" 입력 시 1·2학년 -> "바/슬" 2칸 분리
        '   3학년은 분리 없이 "통" 단칸 유지 → ConvertTongToBarSeulJeul 호출 제외
        If abbr = "통" AndAlso selectedGrade <= 2 Then
            ' Any exception from ConvertTongToBarSeulJeul is swallowed so that the hour recount
            ' below still runs.
            Try
                ConvertTongToBarSeulJeul()
            Catch
            End Try
        End If


        ' Failures in UpdateWeeklyHours are ignored, but UpdateHoursSummary is called outside the
        ' Try, so its exceptions reach the caller.
        Try
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary()

    End Sub


    ''' <summary>
    ''' Direct-entry version of the menu handler. It writes the raw Tag text with no FormatCellText,
    ''' no "전"/"특" handling and no grade-based background, and it skips cells whose Tag marks them
    ''' as locked.
    ''' </summary>
    Private Sub OnPaletteMenuClickDirect(ByVal sender As Object, ByVal e As EventArgs)
        Dim item As ToolStripMenuItem = CType(sender, ToolStripMenuItem)
        Dim abbr As String = item.Tag.ToString()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim sheet As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
        If paletteRow < 2 OrElse paletteCol < 8 Then Return

        isLoading = True

        Dim isRangeSelectionLocal As Boolean = False
        If lastSelections IsNot Nothing AndAlso lastSelections.Length > 0 Then
            Dim totalCount As Integer = 0
            For Each r As FarPoint.Win.Spread.Model.CellRange In lastSelections
                totalCount = totalCount + r.RowCount * r.ColumnCount
            Next
            isRangeSelectionLocal = totalCount > 1
        End If

        If isRangeSelectionLocal Then
            ' ★ 범위 선택 시 — 잠긴 셀(비교과/행사/공휴일 등) 건너뛰기
            For Each range As FarPoint.Win.Spread.Model.CellRange In lastSelections
                For r As Integer = range.Row To range.Row + range.RowCount - 1
                    For c As Integer = range.Column To range.Column + range.ColumnCount - 1
                        ' A Nothing Tag reads as an empty string, so untagged cells are always
                        ' writable. Writing a cell clears its Tag, which also removes any earlier
                        ' non-locking tag.
                        Dim cellTag As String = If(sheet.Cells(r, c).Tag, "").ToString()
                        If (cellTag = "fixed" OrElse cellTag = "holiday" OrElse cellTag = "event" OrElse cellTag = "vacation" OrElse cellTag = "summary") OrElse cellTag = "sem2_separator" Then
                            Continue For
                        End If
                        sheet.Cells(r, c).Value = abbr
                        sheet.Cells(r, c).Tag = Nothing ' ★ tag를 Nothing으로 초기화
                        sheet.Cells(r, c).BackColor = System.Drawing.Color.White
                        sheet.Cells(r, c).ForeColor = System.Drawing.Color.Black
                    Next
                Next
            Next
            lastSelections = Nothing
        Else
            ' ★ 단일 셀 직접입력도 잠긴 셀 건너뛰기
            Dim singleTag As String = If(sheet.Cells(paletteRow, paletteCol).Tag, "").ToString()
            If Not (singleTag = "fixed" OrElse singleTag = "holiday" OrElse singleTag = "event" OrElse singleTag = "vacation") Then
                sheet.Cells(paletteRow, paletteCol).Value = abbr
                sheet.Cells(paletteRow, paletteCol).Tag = Nothing ' ★ tag를 Nothing으로 초기화
                sheet.Cells(paletteRow, paletteCol).BackColor = System.Drawing.Color.White
                sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.Black
            End If
        End If

        isLoading = False

        isDirty = True


        Try
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary()

    End Sub

    ''' <summary>
    ''' Button handler for direct entry and the only handler here that records undo state. It
    ''' gathers the target cells with 수담기 before any write and passes the result to 수기록 after the
    ''' writes, so that order must be kept. It also hides the palette on each early return.
    ''' </summary>
    Private Sub OnPaletteButtonClickDirect(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim abbr As String = btn.Tag.ToString()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then
            HidePalette()
            Return
        End If
        Dim sheet As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
        ' Columns right of 67 are rejected as well as columns left of 8. This matches the column
        ' range that CalcJeondamHours scans.
        If paletteRow < 2 OrElse paletteCol < 8 OrElse paletteCol > 67 Then
            HidePalette()
            Return
        End If

        ' ★ 범위 선택 여부 확인
        Dim isRangeSelectionLocal As Boolean = False
        If lastSelections IsNot Nothing AndAlso lastSelections.Length > 0 Then
            Dim totalCount As Integer = 0
            For Each r As FarPoint.Win.Spread.Model.CellRange In lastSelections
                totalCount = totalCount + r.RowCount * r.ColumnCount
            Next
            isRangeSelectionLocal = totalCount > 1
        End If

        ' ★ [되살리기] 작업 전 셀 상태 수집
        Dim undoStack As 되살리기수
        If isRangeSelectionLocal Then
            ' ★ [되살리기] 범위선택 시 전체 대상 셀 리스트로 undo 수집
            Dim targetPoints As New List(Of Point)
            ' Points are built as (column, row), so X is the column and Y the row. Every cell of
            ' the selection is listed, including locked cells that the write loop skips. The label
            ' carries the count: a 3x2 range gives "과목 입력 6칸" with a nonempty Tag and "지움 6칸" with
            ' an empty one.
            For Each range As FarPoint.Win.Spread.Model.CellRange In lastSelections
                For rr As Integer = range.Row To range.Row + range.RowCount - 1
                    For cc As Integer = range.Column To range.Column + range.ColumnCount - 1
                        targetPoints.Add(New Point(cc, rr))
                    Next
                Next
            Next
            undoStack = 수담기(sheet, targetPoints, If(abbr = "", $"지움 {targetPoints.Count}칸", $"과목 입력 {targetPoints.Count}칸"))
        Else
            undoStack = 수담기(sheet, {New Point(paletteCol, paletteRow)}, If(abbr = "", "지움", "과목 입력"))
        End If

        isLoading = True

        If isRangeSelectionLocal Then
            ' ★ 범위 선택: 잠긴 셀은 건너뛰고 Tag+Cells 직접 설정
            For Each range As FarPoint.Win.Spread.Model.CellRange In lastSelections
                For r As Integer = range.Row To range.Row + range.RowCount - 1
                    For c As Integer = range.Column To range.Column + range.ColumnCount - 1
                        Dim cellTag As String = If(sheet.Cells(r, c).Tag, "").ToString()
                        If (cellTag = "fixed" OrElse cellTag = "holiday" OrElse cellTag = "event" OrElse cellTag = "vacation" OrElse cellTag = "summary") OrElse cellTag = "sem2_separator" Then
                            Continue For
                        End If
                        sheet.Cells(r, c).Value = abbr
                        sheet.Cells(r, c).Tag = Nothing
                        sheet.Cells(r, c).BackColor = System.Drawing.Color.White
                        sheet.Cells(r, c).ForeColor = System.Drawing.Color.Black
                    Next
                Next
            Next
            lastSelections = Nothing
        Else
            ' 단일 셀 직접입력: 직접 설정
            Dim singleTag As String = If(sheet.Cells(paletteRow, paletteCol).Tag, "").ToString()
            If Not (singleTag = "fixed" OrElse singleTag = "holiday" OrElse singleTag = "event" OrElse singleTag = "vacation") Then
                sheet.Cells(paletteRow, paletteCol).Value = abbr
                sheet.Cells(paletteRow, paletteCol).Tag = Nothing
                sheet.Cells(paletteRow, paletteCol).BackColor = System.Drawing.Color.White
                sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.Black
            End If
        End If

        ' 수기록 runs only after every write has finished, so the state it records covers the whole
        ' range.
        isLoading = False
        ' ★ [되살리기] 작업 후 상태 기록 + UndoStack 추가
        수기록(undoStack)

        isDirty = True

        Try
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary()

        ' 다음 칸으로 이동
        If paletteCol < 67 Then
            ' The next column on the same row becomes active. From column 20 the cursor moves to
            ' 21; at column 67 the active cell stays where it was.
            sheet.ActiveColumnIndex = paletteCol + 1
            sheet.ActiveRowIndex = paletteRow
        End If

        HidePalette()
    End Sub


    ''' <summary>
    ''' Button version of OnPaletteMenuClick. It writes the plain abbreviation without
    ''' FormatCellText, runs the 통 split when needed, moves the cursor right and hides the palette.
    ''' It records no undo state.
    ''' </summary>
    Private Sub OnPaletteButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim btn As Button = CType(sender, Button)
        Dim abbr As String = btn.Tag.ToString()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then
            HidePalette()
            Return
        End If
        Dim sheet As FarPoint.Win.Spread.SheetView = SpreadView.ActiveSheet
        If paletteRow < 2 OrElse paletteCol < 8 OrElse paletteCol > 67 Then
            HidePalette()
            Return
        End If

        Dim isRangeSelectionLocal As Boolean = False
        If lastSelections IsNot Nothing AndAlso lastSelections.Length > 0 Then
            Dim totalCount As Integer = 0
            For Each r As FarPoint.Win.Spread.Model.CellRange In lastSelections
                totalCount = totalCount + r.RowCount * r.ColumnCount
            Next
            isRangeSelectionLocal = totalCount > 1
        End If

        ' The cell's text is read before any write so that the split check below can see what the
        ' cell held before this click.
        Dim prevVal As String = SafeGetText(sheet, paletteRow, paletteCol).Trim()

        isLoading = True

        If isRangeSelectionLocal Then
            ' ★ 범위 선택 modifier: 일괄 적용
            For Each range As FarPoint.Win.Spread.Model.CellRange In lastSelections
                For r As Integer = range.Row To range.Row + range.RowCount - 1
                    For c As Integer = range.Column To range.Column + range.ColumnCount - 1
                        ApplySubjectToCell(sheet, r, c, abbr)
                    Next
                Next
            Next
            lastSelections = Nothing
        Else
            Dim existCell As String = SafeGetText(sheet, paletteRow, paletteCol).Trim()
            If abbr = "" Then
                sheet.Cells(paletteRow, paletteCol).Value = ""
                sheet.Cells(paletteRow, paletteCol).BackColor = System.Drawing.Color.White
                sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.Black
                sheet.Cells(paletteRow, paletteCol).Tag = Nothing ' ★ tag를 Nothing으로 초기화
            Else
                sheet.Cells(paletteRow, paletteCol).Value = abbr
                sheet.Cells(paletteRow, paletteCol).Tag = Nothing ' ★ tag를 Nothing으로 초기화
                ' Same background rule as the menu handler: in grade 1 or 2, "통", "바", "슬" or "즐"
                ' get ClrTonghapBg and everything else is white.
                If selectedGrade <= 2 AndAlso (abbr = "통" OrElse abbr = "바" OrElse abbr = "슬" OrElse abbr = "즐") Then
                    sheet.Cells(paletteRow, paletteCol).BackColor = AppSettings.ClrTonghapBg
                Else
                    sheet.Cells(paletteRow, paletteCol).BackColor = System.Drawing.Color.White
                End If
                sheet.Cells(paletteRow, paletteCol).ForeColor = System.Drawing.Color.Black
            End If
        End If
        isLoading = False
        isDirty = True

        ' ▶ 1·2학년 "통" -> "바/슬" 2칸 분리
        If selectedGrade <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit Then
            ' The split runs only for grade 1 or 2, and only when AppSettings.gBaSeulJeulSplit is
            ' False. Either the new value or the previous one being "통", "바", "슬" or "즐" triggers
            ' it, so clearing a cell that held "바" also reruns ConvertTongToBarSeulJeul.
            Dim isTong As Boolean = (abbr = "통" OrElse abbr = "바" OrElse abbr = "슬" OrElse abbr = "즐")
            ' 현재 셀 값이 "통/바/슬/즐"인지 확인
            Dim wasStacked As Boolean = (prevVal = "통" OrElse prevVal = "바" OrElse prevVal = "슬" OrElse prevVal = "즐")

            If isTong OrElse wasStacked Then
                Try
                    ConvertTongToBarSeulJeul()
                Catch
                End Try
                ' Hours are recounted here with isLoading held True, then recounted again below
                ' after isLoading is back to False.
                isLoading = True
                Try
                    UpdateWeeklyHours()
                Catch
                End Try
                UpdateHoursSummary()
                isLoading = False
            End If
        End If


        ' ▶ 시수 재계산
        Try
            ' This recount runs on every click, whether or not the split above ran.
            UpdateWeeklyHours()
        Catch
        End Try
        UpdateHoursSummary()


        ' 다음 칸으로 이동
        If paletteCol < 67 Then
            sheet.ActiveColumnIndex = paletteCol + 1
            sheet.ActiveRowIndex = paletteRow
        End If

        HidePalette()
    End Sub


    ''' <summary>
    ''' Closing is handed to 연간시수공용.팔레트닫기 with the form, the panel and the current palette position.
    ''' </summary>
    Private Sub HidePalette()
        연간시수공용.팔레트닫기(Me, palettePanel, paletteRow, paletteCol)
    End Sub
    Private Function CalcSubjectHours() As Dictionary(Of String, Integer)
        ' Counts over the active sheet from row 2 to its last row, because an end row of -1 means
        ' the rest of the sheet.
        Return CalcJeondamHours(SpreadView.ActiveSheet, 2, -1)
    End Function

    ''' <summary>
    ''' 시트 전체를 스캔해 행별 학기 소속을 판정한다.
    ''' </summary>
    Private Function BuildRowSemesterFlags(ByVal sheet As FarPoint.Win.Spread.SheetView) As Boolean()
        ' The flags array has one entry per row, True meaning the row is in the second semester.
        ' With no sheet or zero rows it still returns a single False flag, because the upper bound
        ' is clamped to 0.
        Dim totalRows As Integer = If(sheet Is Nothing, 0, sheet.RowCount)
        Dim flags(System.Math.Max(totalRows - 1, 0)) As Boolean
        If sheet Is Nothing OrElse totalRows = 0 Then Return flags

        ' A row whose column 0 is tagged "sem2_separator" decides the result directly: only the
        ' rows after it are True. With the separator at row 10, rows 11 onward are flagged, and
        ' row 10 and all rows above it stay False.
        Dim separatorRow As Integer = -1
        For r As Integer = 0 To totalRows - 1
            Dim t As String = If(sheet.Cells(r, 0).Tag, "").ToString()
            If t = "sem2_separator" Then
                separatorRow = r
                Exit For
            End If
        Next

        If separatorRow >= 0 Then
            For r As Integer = separatorRow + 1 To totalRows - 1
                flags(r) = True
            Next
            Return flags
        End If

        ' Without a separator, the integer before the first "." in column 1 decides, and text with
        ' no dot or starting with one is ignored. Rows without a number keep the previous row's
        ' state. "9.3" sets True, "3.2" sets False and "1.5" sets True.
        Dim inSem2 As Boolean = False
        For r As Integer = 0 To totalRows - 1
            Dim gradeText As String = SafeGetText(sheet, r, 1).Trim()
            If gradeText <> "" Then
                Dim gNum As Integer = 0
                Dim dotPos As Integer = gradeText.IndexOf(".")
                If dotPos > 0 Then
                    Integer.TryParse(gradeText.Substring(0, dotPos).Trim(), gNum)
                End If
                If gNum > 0 Then
                    inSem2 = (gNum >= 8) OrElse (gNum >= 1 AndAlso gNum <= 2)
                End If
            End If
            flags(r) = inSem2
        Next
        Return flags
    End Function

    ''' <summary>
    ''' 지정 행 범위(8~67열)를 스캔해 과목별 시수를 센다.
    ''' </summary>
    Private Function CalcJeondamHours(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal scanStartRow As Integer, ByVal scanEndRow As Integer) As Dictionary(Of String, Integer)
        ' Counts one hour per valid entry line, keyed by the entry text, over columns 8 to 67. A
        ' negative scanEndRow means the last row; otherwise it is clamped to RowCount-1. With -1
        ' and 50 rows, lastRow is 49.
        Dim parsedGrade As Integer, parsedBan As Integer
        Dim result As New Dictionary(Of String, Integer)
        If sheet Is Nothing Then Return result

        ' An entry counts only if its abbreviation or its full text is in validSubjects.
        Dim validSet As New HashSet(Of String)(validSubjects)
        Dim lastRow As Integer = If(scanEndRow < 0, sheet.RowCount - 1, System.Math.Min(scanEndRow, sheet.RowCount - 1))
        For r As Integer = scanStartRow To lastRow
            Dim rowTag As String = If(sheet.Cells(r, 0).Tag, "").ToString()
            ' Summary and separator rows are detected by the Tag of column 0 only.
            If rowTag = "summary" OrElse rowTag = "sem2_separator" Then
                Continue For
            End If
            For c As Integer = 8 To 67
                ' The scan stops early when the sheet has fewer than 68 columns.
                If c >= sheet.ColumnCount Then Exit For
                Dim cellTag As String = If(sheet.Cells(r, c).Tag, "").ToString()
                If cellTag = "holiday" OrElse cellTag = "vacation" OrElse cellTag = "fixed" OrElse cellTag = "summary" Then
                    Continue For
                End If

                Dim cellText As String
                ' Cells tagged "bigyo" or "event" count from their stored original value, looked
                ' up by the key "row,column" (for example "5,12"). They count only when the
                ' matching countable flag is True; their displayed text is never used.
                If cellTag = "bigyo" Then
                    Dim bigyoKey As String = CStr(r) & "," & CStr(c)
                    If Not (bigyoCountable.ContainsKey(bigyoKey) AndAlso bigyoCountable(bigyoKey)) OrElse Not bigyoOrigValue.ContainsKey(bigyoKey) Then Continue For
                    cellText = bigyoOrigValue(bigyoKey).Trim()
                ElseIf cellTag = "event" Then
                    Dim eventKey As String = CStr(r) & "," & CStr(c)
                    If Not (eventCountable.ContainsKey(eventKey) AndAlso eventCountable(eventKey)) OrElse Not eventOrigValue.ContainsKey(eventKey) Then Continue For
                    cellText = eventOrigValue(eventKey).Trim()
                Else
                    cellText = SafeGetText(sheet, r, c).Trim()
                End If
                If cellText = "" Then Continue For

                ' vbLf(0) and vbCrLf(0) are the LF and CR characters. A cell with several lines
                ' separated by either counts each nonempty line on its own.
                Dim lines() As String = cellText.Split(New Char() {vbLf(0), vbCrLf(0)}, StringSplitOptions.RemoveEmptyEntries)
                For Each line As String In lines
                    Dim entry As String = line.Trim()
                    If entry = "" Then Continue For
                    Dim abbr As String = GetAbbrFromKey(entry)
                    If Not validSet.Contains(abbr) AndAlso Not validSet.Contains(entry) Then
                        Continue For
                    End If
                    ' "휴", "대", "행" and "재" can pass the validity check but never add an hour.
                    If abbr = "휴" OrElse abbr = "대" OrElse abbr = "행" OrElse abbr = "재" Then
                        Continue For
                    End If
                    Dim countKey As String = entry
                    ' Entries whose abbreviation starts with "창" or equals "입" are merged by the
                    ' grade and class from ParseJeondamKey. Grade 2, class 3 gives "창2-3"; grade 2
                    ' with no class gives "창2학년"; no grade gives "창". "입" entries therefore land
                    ' under "창" keys too.
                    If abbr.StartsWith("창") OrElse abbr = "입" Then
                        Dim subjName As String = ""
                        ParseJeondamKey(entry, subjName, parsedGrade, parsedBan)
                        If parsedGrade > 0 AndAlso parsedBan > 0 Then
                            countKey = String.Format("창{0}-{1}", parsedGrade, parsedBan)
                        ElseIf parsedGrade > 0 Then
                            countKey = String.Format("창{0}학년", parsedGrade)
                        Else
                            countKey = "창"
                        End If
                    End If
                    ' The first occurrence of a key starts at 1, and each later line with the same
                    ' key adds one.
                    If result.ContainsKey(countKey) Then
                        result(countKey) += 1
                    Else
                        result(countKey) = 1
                    End If
                Next
            Next
        Next
        Return result
    End Function

End Class
End Namespace
