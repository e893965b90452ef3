' Keeps a file-based undo history for the curriculum grid, and adds two headless routines that
' clear or probe the saved data and return a text report. Each snapshot is the whole active sheet
' written as tab-separated text to a numbered slot file in a folder per grade, semester and
' subject. undoIndex names the slot that matches the grid, and -1 turns the history off.
' InitUndoSystem must run first to set the folder and index; callers then use TakeSnapshot before
' changes, while UndoBack, UndoForward and JumpToSnapshot restore slots through
' RestoreSnapshotFile. A snapshot whose text equals the current slot is deleted again, so the
' history only grows when the grid changed.
Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports FarPoint.Win.Spread

Namespace Forms


Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

    ' ============================================================================
    ' 070 전담교육과정 입력 (전담선생님용)
    ' - DB 저장 키: (학년, 학기, 교과코드, 연도) — 반(Ban) 없음. 같은 학년·과목의
    '   모든 담당 반이 한 벌의 데이터를 공유한다.
    ' - 적용일시는 반별 보조정보이며 반마다 달라도 된다.

    ' 백버튼(복원) 스냅샷 — 준비에 실패하면 undoIndex = -1

    Public Function HeadlessCleanTestText() As String
        ' Backs up the stored JSON first and aborts with the report if that write fails. It then
        ' records an undo slot, blanks every non-empty data cell outside the skipped columns, and
        ' saves only when something was cleared.
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 070 전담교육과정 시험 입력 정리 ===")
        Try
            ' Any hakki value containing "1" is treated as the first semester; every other value
            ' maps to the second.
            Dim semLabel As String = If(hakki.Contains("1"), "1학기", "2학기")
            sb.AppendLine(String.Format("대상: {0} {1}학년 {2} {3}", currentSubjectName, thak, semLabel, tyear))
            Dim json As String = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교육과정2(thak, semLabel, currentSubject, tyear)
            Dim backupDir As String = Path.Combine(basePath, "프로그램자료", "백업", "전담교육과정")
            ' A failure here is ignored; the file write below then fails and returns the report
            ' before any cell is touched.
            Try
                Directory.CreateDirectory(backupDir)
            Catch ex As Exception
            End Try
            Dim backupPath As String = Path.Combine(backupDir, String.Format("지우기전_{0}학년_{1}_{2}_{3:yyyyMMdd_HHmmss}.json", thak, semLabel, currentSubject, DateTime.Now))
            Try
                ' A null DB result is still backed up as an empty file. UTF8Encoding(True) writes
                ' a byte-order mark.
                File.WriteAllText(backupPath, If(json, ""), New UTF8Encoding(True))
                sb.AppendLine("원본 보관: " & backupPath)
            Catch ex As Exception
                sb.AppendLine("원본 보관 실패(중단): " & ex.Message)
                Return sb.ToString()
            End Try
            ' Taken before clearing, so the pre-clear grid can be restored from the history.
            TakeSnapshot()
            Dim skipCols As New HashSet(Of Integer)(New Integer() {20, 22, 24, 27, 31})
            Dim sheet As SheetView = fpSpread.ActiveSheet
            Dim cleared As New List(Of String)()
            ' Starts below the frozen rows, so header rows are never cleared.
            For r As Integer = sheet.FrozenRowCount To sheet.RowCount - 1
                For col As Integer = 0 To sheet.ColumnCount - 1
                    If skipCols.Contains(col) Then Continue For
                    ' Whitespace-only cells count as empty and are neither cleared nor listed.
                    Dim cellText As String = SafeGetCell(sheet, r, col).Trim()
                    If cellText = "" Then Continue For
                    cleared.Add(String.Format("r{0} c{1} = '{2}'", r, col, cellText))
                    Try
                        ' A cell whose clear throws is still counted and listed in the report.
                        sheet.Cells(r, col).Value = Nothing
                    Catch ex As Exception
                    End Try
                Next
            Next
            sb.AppendLine("지운 칸 " & cleared.Count & "개")
            For Each line As String In cleared
                sb.AppendLine("  " & line)
            Next
            ' isDirty is set before OnSave, which is called with no sender or event args.
            If cleared.Count > 0 Then
                isDirty = True
                OnSave(Nothing, Nothing)
                sb.AppendLine("저장 완료")
            Else
                sb.AppendLine("지울 것이 없어 저장하지 않음")
            End If
        Catch ex As Exception
            sb.AppendLine("정리 오류: " & ex.ToString())
        End Try
        Return sb.ToString()
    End Function

    Public Function HeadlessBanTest() As String
        ' Checks that every assigned class sees the same shared data. Empty data is seeded with
        ' six sample rows and saved. Each assignment is then loaded in turn, its first data rows
        ' and row-header dates are recorded, and the first assignment is reloaded at the end.
        Dim sb As New StringBuilder()
        sb.AppendLine("=== 070 전담교육과정 반별 데이터 검사 ===")
        sb.AppendLine("DB 키: 교육과정2(학년, 학기, 교과코드, 연도) — 반 없음")
        sb.AppendLine("담당목록: " & String.Join(", ", _assigns.Select(Function(a) a.Caption)))
        Try
            Dim semLabel As String = If(hakki.Contains("1"), "1학기", "2학기")
            Dim json As String = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교육과정2(thak, semLabel, currentSubject, tyear)
            sb.AppendLine(String.Format("[시작] {0} {1}학년 {2}: DB 데이터 {3}자", currentSubjectName, thak, semLabel, If(json Is Nothing, 0, json.Length)))
            ' A result of 10 characters or fewer counts as empty; for example, "[]" (length 2)
            ' triggers seeding.
            If json Is Nothing OrElse Not (json.Length > 10) Then
                Dim sheet As SheetView = fpSpread.ActiveSheet
                Dim samples As String()() = {
                    New String() {"1. 온도와 열", "온도를 측정해 볼까요", "1"},
                    New String() {"1. 온도와 열", "열의 이동 알아보기", "2"},
                    New String() {"1. 온도와 열", "단열이 되는 물질", "3"},
                    New String() {"2. 태양계와 별", "태양이 하는 일", "1"},
                    New String() {"2. 태양계와 별", "행성의 크기 비교", "2"},
                    New String() {"2. 태양계와 별", "별과 별자리 찾기", "3"}}
                For i As Integer = 0 To samples.Length - 1
                    ' Sample i goes to the i-th row after the frozen rows, so the six samples fill
                    ' consecutive rows.
                    Dim rowIdx As Integer = sheet.FrozenRowCount + i
                    sheet.Cells(rowIdx, 22).Value = samples(i)(0)
                    sheet.Cells(rowIdx, 24).Value = samples(i)(1)
                    sheet.Cells(rowIdx, 27).Value = samples(i)(2)
                    ' Column 31 receives the same text as column 24.
                    sheet.Cells(rowIdx, 31).Value = samples(i)(1)
                Next
                ' Rows are renumbered before saving so the stored order matches the seeded rows.
                RenumberSeq(sheet)
                isDirty = True
                OnSave(Nothing, Nothing)
                sb.AppendLine("[주입] 비어 있어 샘플 6행 저장함(단원 2개 × 3차시)")
            Else
                sb.AppendLine("[주입] 이미 데이터가 있어 그대로 검사함(덮어쓰지 않음)")
            End If
            For idx As Integer = 0 To _assigns.Count - 1
                Dim asg As Assign = _assigns(idx)
                ' isLoading is cleared in Finally, so a failed load cannot leave the flag stuck
                ' on.
                isLoading = True
                Try
                    ApplySelectedAssign(idx)
                    LoadSubjectData(currentSubject)
                Finally
                    isLoading = False
                End Try
                Dim view As SheetView = fpSpread.ActiveSheet
                Dim contents As New List(Of String)()
                Dim dates As New List(Of String)()
                ' Reads at most six rows. For example, with FrozenRowCount 1 and RowCount 4, only
                ' rows 1 to 3 are read.
                For r As Integer = view.FrozenRowCount To Math.Min(view.FrozenRowCount + 5, view.RowCount - 1)
                    Dim content As String = SafeGetCell(view, r, 24).Trim()
                    ' Cells whose text contains "입력" are left out of the content list.
                    If content <> "" AndAlso Not content.Contains("입력") Then contents.Add(content)
                    Dim dateText As String = ""
                    Try
                        ' The apply date is read from the first row-header column; a failed read
                        ' leaves it blank.
                        dateText = If(view.RowHeader.Cells(r, 0).Text, "").Trim()
                    Catch ex As Exception
                    End Try
                    If dateText <> "" Then dates.Add(dateText)
                Next
                sb.AppendLine(String.Format("{0} → 내용[{1}행]: {2}", asg.Caption, contents.Count, String.Join(" / ", contents)))
                ' Indents by the caption's length so the date line sits under the content line.
                sb.AppendLine(String.Format("{0}   적용일시: {1}", New String(" "c, asg.Caption.Length), If(dates.Count = 0, "(없음)", String.Join(", ", dates))))
            Next
            ' Always ends on assignment 0, whichever assignment was selected before the check.
            isLoading = True
            Try
                ApplySelectedAssign(0)
                LoadSubjectData(currentSubject)
            Finally
                isLoading = False
            End Try
            sb.AppendLine("[판정] 같은 학년·과목의 서로 다른 반은 내용이 같아야 하고(공용 한 벌),")
            sb.AppendLine("       적용일시만 달라야 한다. 학년이 다르면 내용도 달라야 한다.")
        Catch ex As Exception
            sb.AppendLine("검사 오류: " & ex.ToString())
        End Try
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Swaps the active row with the row delta away, in the data columns only. The snapshot is
    ''' taken before the bounds check, but TakeSnapshot discards it when nothing changed.
    ''' </summary>
    Private Sub MoveActiveRow(delta As Integer)
        If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
        TakeSnapshot()
        Dim sheet As SheetView = fpSpread.ActiveSheet
        Dim fromRow As Integer = sheet.ActiveRowIndex
        Dim toRow As Integer = fromRow + delta
        ' Row 0 can be neither source nor target. For example, delta -1 on row 1 gives toRow 0 and
        ' the move is rejected; the last row cannot move down.
        If Not (fromRow >= 1 AndAlso toRow >= 1) OrElse Not (toRow < sheet.RowCount) Then Return
        ' Only columns listed in _dataCols and inside the sheet move; all other columns stay with
        ' their row.
        For Each col As Integer In _dataCols
            If col < sheet.ColumnCount Then
                Dim tmp As Object = sheet.Cells(fromRow, col).Value
                sheet.Cells(fromRow, col).Value = sheet.Cells(toRow, col).Value
                sheet.Cells(toRow, col).Value = tmp
            End If
        Next
        Try
            ' Moves the active cell along with the data so repeated moves keep acting on the same
            ' row.
            sheet.SetActiveCell(toRow, sheet.ActiveColumnIndex)
        Catch ex As Exception
        End Try
        isDirty = True
        Try
            ' Apply dates are refilled after the swap; any failure there is ignored.
            FillApplyDates()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for a null sheet, an index outside the sheet, or a null value, so callers can
    ''' Trim without checks.
    ''' </summary>
    Private Shared Function SafeGetCell(s As SheetView, row As Integer, col As Integer) As String
        If Not (s IsNot Nothing AndAlso row >= 0 AndAlso row < s.RowCount AndAlso col >= 0) OrElse Not (col < s.ColumnCount) Then
            Return ""
        End If
        Dim v As Object = s.Cells(row, col).Value
        Return If(v Is Nothing, "", v.ToString())
    End Function

    ''' <summary>
    ''' Escapes a cell so it fits one tab-separated line. Backslashes are doubled first so later
    ''' escapes stay unambiguous. CRLF is replaced before lone LF or CR, so "a" CRLF "b" becomes one
    ''' \n, not two.
    ''' </summary>
    Private Shared Function EscCell(v As String) As String
        If String.IsNullOrEmpty(v) Then Return ""
        Return v.Replace("\", "\\").Replace(vbTab, "\t").Replace(vbCrLf, "\n").Replace(vbLf, "\n").Replace(vbCr, "\n")
    End Function

    ''' <summary>
    ''' Reverses EscCell. Text with no backslash is returned as is. Any \n becomes CRLF, so a lone
    ''' LF or CR comes back as CRLF after a round trip.
    ''' </summary>
    Private Shared Function UnescCell(v As String) As String
        If String.IsNullOrEmpty(v) Then Return ""
        If v.IndexOf("\"c) < 0 Then Return v
        Dim sb As New StringBuilder(v.Length)
        Dim i As Integer = 0
        While i < v.Length
            ' A trailing lone backslash fails this test and is copied literally; an unknown escape
            ' such as \x keeps only the x.
            If v(i) = "\"c AndAlso i + 1 < v.Length Then
                Select Case v(i + 1)
                    Case "\"c
                        sb.Append("\"c)
                    Case "t"c
                        sb.Append(vbTab)
                    Case "n"c
                        sb.Append(vbCrLf)
                    Case Else
                        sb.Append(v(i + 1))
                End Select
                i += 2
            Else
                sb.Append(v(i))
                i += 1
            End If
        End While
        Return sb.ToString()
    End Function

    Private Function GetUndoSlotPath(idx As Integer) As String
        ' Slots are four-digit padded, so slot 7 is snap_0007.txt; callers use slots 1 to 9999.
        Return Path.Combine(undoFolder, "snap_" & idx.ToString("D4") & ".txt")
    End Function

    ''' <summary>
    ''' The first line holds the row and column counts; each later line is one row of escaped cells
    ''' joined by tabs. The sheet is read after RemoveEventRows, and FillApplyDates runs after the
    ''' file is written.
    ''' </summary>
    Private Sub WriteSnapshotFile(path As String)
        If fpSpread.Sheets.Count = 0 Then Return
        RemoveEventRows()
        Dim sheet As SheetView = fpSpread.ActiveSheet
        Dim sb As New StringBuilder()
        sb.Append(sheet.RowCount).Append(vbTab).Append(sheet.ColumnCount).AppendLine()
        For r As Integer = 0 To sheet.RowCount - 1
            For c As Integer = 0 To sheet.ColumnCount - 1
                If c > 0 Then sb.Append(vbTab)
                sb.Append(EscCell(SafeGetCell(sheet, r, c)))
            Next
            sb.AppendLine()
        Next
        ' Encoding.UTF8 adds a byte-order mark, which ReadAllLines with the same encoding strips
        ' again.
        File.WriteAllText(path, sb.ToString(), Encoding.UTF8)
        Try
            FillApplyDates()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Returns False for no sheets, an empty file, or a header without two integers; otherwise it
    ''' writes the file's cells into the active sheet.
    ''' </summary>
    Private Function RestoreSnapshotFile(path As String) As Boolean
        If fpSpread.Sheets.Count = 0 Then Return False
        Dim lines As String() = File.ReadAllLines(path, Encoding.UTF8)
        If lines.Length < 1 Then Return False
        Dim header As String() = lines(0).Split(ControlChars.Tab)
        Dim rowCount As Integer
        Dim colCount As Integer
        If Not (header.Length >= 2 AndAlso Integer.TryParse(header(0), rowCount)) OrElse Not Integer.TryParse(header(1), colCount) Then Return False
        Dim sheet As SheetView = fpSpread.ActiveSheet
        RemoveEventRows()
        Dim wasLoading As Boolean = isLoading
        isLoading = True
        Try
            ' The sheet is only grown to the saved row count, never shrunk, and columns are never
            ' added.
            If sheet.RowCount < rowCount Then sheet.RowCount = rowCount
            ' Restores only the rows actually present. A header of 30 rows in a file of 21 lines
            ' restores rows 0 to 19.
            For r As Integer = 0 To Math.Min(rowCount, lines.Length - 1) - 1
                Dim cells As String() = lines(r + 1).Split(ControlChars.Tab)
                For c As Integer = 0 To Math.Min(colCount, cells.Length) - 1
                    If Not (c < sheet.ColumnCount) Then Exit For
                    Try
                        ' Values come back as strings, whatever type the cell held before;
                        ' per-cell failures are skipped.
                        sheet.SetValue(r, c, UnescCell(cells(c)))
                    Catch ex As Exception
                    End Try
                Next
            Next
        Finally
            ' The caller's isLoading value is put back rather than forced to False, so nested
            ' loads keep their flag.
            isLoading = wasLoading
        End Try
        Try
            FillApplyDates()
        Catch ex As Exception
        End Try
        Return True
    End Function

    ''' <summary>
    ''' The folder is keyed by grade, hakki and subject, so each combination has its own history.
    ''' Any failure sets undoIndex to -1, which disables every undo method.
    ''' </summary>
    Private Sub InitUndoSystem()
        Try
            undoFolder = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "전담교육과정", "undo_" & thak & "학년", hakki & "_" & currentSubject)
            Directory.CreateDirectory(undoFolder)
            Dim nextSlot As Integer = 1
            ' Finds the first missing slot. With snap_0001 to snap_0003 present, nextSlot is 4.
            For i As Integer = 1 To 9999
                If Not File.Exists(GetUndoSlotPath(i)) Then
                    nextSlot = i
                    Exit For
                End If
            Next
            WriteSnapshotFile(GetUndoSlotPath(nextSlot))
            ' If the opening state equals the last slot, the new file is dropped and the history
            ' resumes at that slot (3 in that example).
            If nextSlot > 1 AndAlso SnapFilesEqual(GetUndoSlotPath(nextSlot), GetUndoSlotPath(nextSlot - 1)) Then
                Try
                    File.Delete(GetUndoSlotPath(nextSlot))
                Catch ex As Exception
                End Try
                undoIndex = nextSlot - 1
            Else
                undoIndex = nextSlot
            End If
        Catch ex As Exception
            undoIndex = -1
        End Try
    End Sub

    ''' <summary>
    ''' Writes the grid into the slot after the current one, so any forward slot there is always
    ''' replaced or removed. If the result equals the current slot, it is deleted and undoIndex
    ''' stays put. Errors are swallowed.
    ''' </summary>
    Private Sub TakeSnapshot()
        If undoIndex < 0 OrElse undoFolder = "" Then Return
        Try
            WriteSnapshotFile(GetUndoSlotPath(undoIndex + 1))
            If SnapFilesEqual(GetUndoSlotPath(undoIndex + 1), GetUndoSlotPath(undoIndex)) Then
                Try
                    File.Delete(GetUndoSlotPath(undoIndex + 1))
                Catch ex As Exception
                End Try
                Return
            End If
            undoIndex += 1
        Catch ex As Exception
        End Try
    End Sub

    Private Function SnapFilesEqual(p1 As String, p2 As String) As Boolean
        Try
            ' A missing file counts as different, so a comparison against a slot that does not
            ' exist never deletes the new snapshot.
            If Not File.Exists(p1) OrElse Not File.Exists(p2) Then Return False
            Return File.ReadAllText(p1, Encoding.UTF8) = File.ReadAllText(p2, Encoding.UTF8)
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Lists slots 1 onward, up to the first missing file, newest first. A date header entry is
    ''' added whenever the day text changes, and the choice is wired to jump, back and forward.
    ''' </summary>
    Private Sub ShowRestorePopup()
        Try
            Dim popup As New RestorePopupForm()
            Dim entries As New List(Of RestorePopupForm.Entry)()
            Dim slots As New List(Of Integer)()
            For i As Integer = 1 To 9999
                If File.Exists(GetUndoSlotPath(i)) Then
                    slots.Add(i)
                Else
                    Exit For
                End If
            Next
            Dim lastDate As String = ""
            For pos As Integer = slots.Count - 1 To 0 Step -1
                Dim slot As Integer = slots(pos)
                Dim written As DateTime = DateTime.MinValue
                Try
                    ' If the write time cannot be read, DateTime.MinValue is shown instead.
                    written = File.GetLastWriteTime(GetUndoSlotPath(slot))
                Catch ex As Exception
                End Try
                Dim dateText As String = written.ToString("MM-dd (ddd)")
                If dateText <> lastDate Then
                    entries.Add(New RestorePopupForm.Entry() With {.IsDateHeader = True, .Idx = -1, .TimeText = dateText})
                    lastDate = dateText
                End If
                entries.Add(New RestorePopupForm.Entry() With {.Idx = slot, .TimeText = written.ToString("HH:mm"), .IsCurrent = (slot = undoIndex)})
            Next
            ' A disabled history (-1) is shown as 0.
            Dim currentText As String = "지금: 자료복원" & Math.Max(0, undoIndex)
            Try
                Dim currentPath As String = GetUndoSlotPath(undoIndex)
                If undoIndex > 0 AndAlso File.Exists(currentPath) Then currentText &= File.GetLastWriteTime(currentPath).ToString(" · MM/dd HH:mm")
            Catch ex As Exception
            End Try
            ' Matches UndoBack, which never restores below slot 1.
            Dim canBack As Boolean = undoIndex > 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex - 1))
            Dim canForward As Boolean = undoIndex >= 1 AndAlso File.Exists(GetUndoSlotPath(undoIndex + 1))
            popup.Setup(entries, currentText,
                        Sub(k As Integer) JumpToSnapshot(k),
                        Sub() UndoBackAndLabel(),
                        Sub() UndoForwardAndLabel(),
                        canBack, canForward)
            Dim anchor As Point = lbl자료복원.PointToScreen(New Point(lbl자료복원.Width, lbl자료복원.Height + 4))
            Dim area As Rectangle = Screen.FromControl(lbl자료복원).WorkingArea
            ' Aligns the popup's right edge with the label's right edge, kept within the screen's
            ' working area. With anchor X 500 and width 300, X is 200; near the bottom, Y is
            ' lifted so the popup fits.
            popup.Location = New Point(Math.Max(area.Left, Math.Min(anchor.X - popup.Width, area.Right - popup.Width)), Math.Min(anchor.Y, area.Bottom - popup.Height))
            popup.Show(Me)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Used as the popup's back callback so the label refreshes after the move.
    ''' </summary>
    Private Sub UndoBackAndLabel()
        UndoBack()
        UpdateUndoLabel()
    End Sub

    Private Sub UndoForwardAndLabel()
        UndoForward()
        UpdateUndoLabel()
    End Sub

    ''' <summary>
    ''' Saves the current grid over the current slot before restoring slot k, so edits since the
    ''' last snapshot remain reachable from that slot. It returns silently when slot k is missing or
    ''' fails to restore.
    ''' </summary>
    Private Sub JumpToSnapshot(k As Integer)
        If undoIndex < 0 OrElse k = undoIndex Then Return
        Try
            If Not File.Exists(GetUndoSlotPath(k)) Then Return
            WriteSnapshotFile(GetUndoSlotPath(undoIndex))
            If Not RestoreSnapshotFile(GetUndoSlotPath(k)) Then Return
            undoIndex = k
            isDirty = True
            UpdateUndoLabel()
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("복원 실패: " & ex.Message, "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub UndoBack()
        If undoIndex < 0 Then Return
        Try
            ' The current state is snapshotted, when it differs from the current slot, even when there
            ' is no earlier slot to go back to. An unchanged state keeps the forward slot.
            Dim nowPath As String = Path.Combine(undoFolder, "snap_now.txt")
            ' A temporary file is compared first because calling TakeSnapshot directly would
            ' overwrite the forward slot even when nothing changed.
            WriteSnapshotFile(nowPath)
            If Not SnapFilesEqual(nowPath, GetUndoSlotPath(undoIndex)) Then TakeSnapshot()
            File.Delete(nowPath)
            ' After a snapshot, undoIndex has already advanced. From slot 5 with edits, the edits
            ' go to 6 and back returns to 5; without edits, back goes to 4.
            Dim target As Integer = undoIndex - 1
            ' Slot 0 is never used, so slot 1 is the oldest reachable state.
            If target < 1 OrElse Not File.Exists(GetUndoSlotPath(target)) Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("더 뒤로 갈 사진이 없습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If Not RestoreSnapshotFile(GetUndoSlotPath(target)) Then Return
            undoIndex = target
            isDirty = True
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("뒤로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Restores the next slot directly, without writing the current grid to any slot first.
    ''' </summary>
    Private Sub UndoForward()
        If undoIndex < 0 Then Return
        Try
            Dim target As Integer = undoIndex + 1
            If Not File.Exists(GetUndoSlotPath(target)) Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("더 앞으로 갈 사진이 없습니다.", "자료복원", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            If Not RestoreSnapshotFile(GetUndoSlotPath(target)) Then Return
            undoIndex = target
            isDirty = True
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("앞으로 가기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
End Namespace
