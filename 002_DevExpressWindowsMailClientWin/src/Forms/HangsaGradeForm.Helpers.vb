' Helper objects nested in the grade form that carry state into deferred callbacks: scripted
' grid-entry stages driven by timers, a web save that hands its result back to the UI thread, and
' closures run after combo closes, cell moves, popup clicks, exports and row insertion. Each timer
' stage works as a one-shot link: it stops and disposes its own timer, clears the owner form's
' isLoading flag, edits the grid inside a try that swallows errors, then starts a new timer on a
' fresh log stage that records cell values and background colours. The fill stages and the popup
' apply path change the form's own fields, such as isLoading, isDirty and _relLastBlock. Copy
' constructors copy only data fields, never the owner form or parent reference, so callers must
' set those before use.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Controls

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

#Region "날짜 자동 입력 단계"

    Partial Friend NotInheritable Class DateFillStartStage

        ''' <summary>
        ''' Stopping and disposing _stepTimer first makes this tick fire only once. The grid edit
        ''' selects cell (1,1), opens the editor, writes a fixed date string and commits it with
        ''' StopCellEditing. Any failure is swallowed, so the typing stage is still scheduled 1500
        ''' ms later.
        ''' </summary>
        Friend Sub RunDateFill()
            ' The back-reference is set by hand because the copy constructor never copies
            ' _parentStage; RunTypingMode reaches _state._typingAction through it.
            Dim typing As New DateFillTypingStage(Nothing)
            typing._parentStage = Me
            _stepTimer.Stop()
            _stepTimer.Dispose()
            _state._ownerForm.isLoading = False
            Try
                _state._ownerForm.Grid.ActiveSheet.SetActiveCell(1, 1)
                _state._ownerForm.Grid.EditMode = True
                ' EditingControl is Nothing when edit mode did not open an editor, and the text is
                ' then skipped, but StopCellEditing is still called.
                If _state._ownerForm.Grid.EditingControl IsNot Nothing Then _state._ownerForm.Grid.EditingControl.Text = "2026.01.20"
                _state._ownerForm.Grid.StopCellEditing()
            Catch ex As Exception
            End Try
            ' The next timer is created outside the Try, so it is scheduled even when the grid
            ' edit threw.
            typing._typingTimer = New Timer() With {.Interval = 1500}
            AddHandler typing._typingTimer.Tick, AddressOf typing.OnTypingTick
            typing._typingTimer.Start()
        End Sub
    End Class

    Friend NotInheritable Class DateFillTypingStage
        Public _typingTimer As Timer
        Public _parentStage As DateFillStartStage

        ''' <summary>
        ''' Only the timer is copied. _parentStage stays Nothing until the caller assigns it.
        ''' </summary>
        Public Sub New(other As DateFillTypingStage)
            If other IsNot Nothing Then _typingTimer = other._typingTimer
        End Sub

        Friend Sub OnTypingTick(sender As Object, e As EventArgs)
            RunTypingMode()
        End Sub

        ''' <summary>
        ''' The timer is stopped before the action runs, so a slow action cannot be re-entered by
        ''' another tick. There is no Try here: a missing _parentStage, _state or _typingAction
        ''' throws from the Tick handler.
        ''' </summary>
        Friend Sub RunTypingMode()
            _typingTimer.Stop()
            _typingTimer.Dispose()
            _parentStage._state._typingAction.Invoke("모드3(타이핑)")
        End Sub
    End Class

    Friend NotInheritable Class RowCopyTimerState
        Public _typingAction As Action(Of String)
        Public _ownerForm As HangsaGradeForm

        ''' <summary>
        ''' Copies only _typingAction; _ownerForm must be assigned separately.
        ''' </summary>
        Public Sub New(other As RowCopyTimerState)
            If other IsNot Nothing Then _typingAction = other._typingAction
        End Sub
    End Class

#End Region

#Region "관련 영역 자동 입력 단계"

    Friend NotInheritable Class RelHintTicker
        Public _stepTimer As Timer
        Public _ownerForm As HangsaGradeForm

        Public Sub New(other As RelHintTicker)
            If other IsNot Nothing Then _stepTimer = other._stepTimer
        End Sub

        Friend Sub OnStepTick(sender As Object, e As EventArgs)
            RunRelatedAreaFill()
        End Sub

        ''' <summary>
        ''' The area text falls back to a fixed literal unless relatedAreaItems has at least two
        ''' entries, in which case the second item (index 1) is used. A four-row block in column 9
        ''' is selected around active cell (2,9) before the editor text is set and committed. The
        ''' log stage runs 1200 ms later.
        ''' </summary>
        Friend Sub RunRelatedAreaFill()
            Dim logStage As New RelatedAreaLogStage(Nothing)
            logStage._parentStage = Me
            _stepTimer.Stop()
            _stepTimer.Dispose()
            _ownerForm.isLoading = False
            Try
                Dim areaText As String = "생활안전"
                If _ownerForm.relatedAreaItems IsNot Nothing AndAlso _ownerForm.relatedAreaItems.Length > 1 Then areaText = _ownerForm.relatedAreaItems(1)
                Dim sheet As SheetView = _ownerForm.Grid.ActiveSheet
                sheet.SetActiveCell(2, 9)
                sheet.ClearSelection()
                ' AddSelection(row 2, column 9, 4 rows, 1 column) covers rows 2 to 5, the same
                ' rows the log stage reads back.
                sheet.AddSelection(2, 9, 4, 1)
                _ownerForm.Grid.EditMode = True
                If _ownerForm.Grid.EditingControl IsNot Nothing Then _ownerForm.Grid.EditingControl.Text = areaText
                _ownerForm.Grid.StopCellEditing()
            Catch ex As Exception
            End Try
            logStage._stepTimer = New Timer() With {.Interval = 1200}
            AddHandler logStage._stepTimer.Tick, AddressOf logStage.OnStepTick
            logStage._stepTimer.Start()
        End Sub
    End Class

    Friend NotInheritable Class RelatedAreaLogStage
        Public _stepTimer As Timer
        Public _parentStage As RelHintTicker

        Public Sub New(other As RelatedAreaLogStage)
            If other IsNot Nothing Then _stepTimer = other._stepTimer
        End Sub

        Friend Sub OnStepTick(sender As Object, e As EventArgs)
            RunRelatedAreaLog()
        End Sub

        ''' <summary>
        ''' Writes one line per row 2 to 5 with the SafeGetText value and the cell's BackColor.
        ''' WriteAllText replaces the whole of relhint.log, which is a relative path and so lands in
        ''' the process's current directory, as UTF-8 with a byte-order mark.
        ''' </summary>
        Friend Sub RunRelatedAreaLog()
            _stepTimer.Stop()
            _stepTimer.Dispose()
            Try
                Dim sheet As SheetView = _parentStage._ownerForm.Grid.ActiveSheet
                Dim sb As New StringBuilder()
                For row As Integer = 2 To 5
                    sb.AppendLine("r" & row & " 값=" & _parentStage._ownerForm.SafeGetText(sheet, row, 9) & " | 배경=" & sheet.Cells(row, 9).BackColor.ToString())
                Next
                File.WriteAllText("relhint.log", sb.ToString(), New UTF8Encoding(True))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class ColorRefreshTicker
        Public _stepTimer As Timer
        Public _ownerForm As HangsaGradeForm

        Public Sub New(other As ColorRefreshTicker)
            If other IsNot Nothing Then _stepTimer = other._stepTimer
        End Sub

        Friend Sub OnStepTick(sender As Object, e As EventArgs)
            RunHolidayPopup()
        End Sub

        ''' <summary>
        ''' The block in column 9, rows 2 to 5, is selected just while 블록기억갱신 runs, then cleared
        ''' before the popup opens. With no live selection, RunCellPopupApply falls back to
        ''' _relLastBlock instead of the sheet selection. The loop clicks the first popup button, in
        ''' Controls order, whose text is not "(지우기)", the value RunCellPopupApply treats as
        ''' clearing.
        ''' </summary>
        Friend Sub RunHolidayPopup()
            Dim logStage As New HolidayLogStage(Nothing)
            logStage._parentStage = Me
            _stepTimer.Stop()
            _stepTimer.Dispose()
            _ownerForm.isLoading = False
            Try
                Dim sheet As SheetView = _ownerForm.Grid.ActiveSheet
                sheet.ClearSelection()
                sheet.AddSelection(2, 9, 4, 1)
                _ownerForm.블록기억갱신()
                sheet.SetActiveCell(2, 9)
                sheet.ClearSelection()
                _ownerForm.Show행사팝업(2, 9)
                If _ownerForm._hsPopup IsNot Nothing Then
                    For Each ctl As Control In _ownerForm._hsPopup.Controls
                        Dim btn As Button = TryCast(ctl, Button)
                        If btn IsNot Nothing AndAlso btn.Text <> "(지우기)" Then
                            ' InvokeOnClick raises the button's Click event exactly as a user
                            ' click would, and Exit For keeps it to one button.
                            _ownerForm.InvokeOnClick(btn, EventArgs.Empty)
                            Exit For
                        End If
                    Next
                End If
            Catch ex As Exception
            End Try
            logStage._stepTimer = New Timer() With {.Interval = 1200}
            AddHandler logStage._stepTimer.Tick, AddressOf logStage.OnStepTick
            logStage._stepTimer.Start()
        End Sub
    End Class

    Friend NotInheritable Class HolidayLogStage
        Public _stepTimer As Timer
        Public _parentStage As ColorRefreshTicker

        Public Sub New(other As HolidayLogStage)
            If other IsNot Nothing Then _stepTimer = other._stepTimer
        End Sub

        Friend Sub OnStepTick(sender As Object, e As EventArgs)
            RunHolidayLog()
        End Sub

        ''' <summary>
        ''' Reads the same rows and column as RunRelatedAreaLog and overwrites the same relhint.log,
        ''' so only the later stage's output remains.
        ''' </summary>
        Friend Sub RunHolidayLog()
            _stepTimer.Stop()
            _stepTimer.Dispose()
            Try
                Dim sheet As SheetView = _parentStage._ownerForm.Grid.ActiveSheet
                Dim sb As New StringBuilder()
                For row As Integer = 2 To 5
                    sb.AppendLine("r" & row & " 값=" & _parentStage._ownerForm.SafeGetText(sheet, row, 9) & " | 배경=" & sheet.Cells(row, 9).BackColor.ToString())
                Next
                File.WriteAllText("relhint.log", sb.ToString(), New UTF8Encoding(True))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class AlignTicker
        Public _stepTimer As Timer
        Public _ownerForm As HangsaGradeForm

        Public Sub New(other As AlignTicker)
            If other IsNot Nothing Then _stepTimer = other._stepTimer
        End Sub

        Friend Sub OnStepTick(sender As Object, e As EventArgs)
            RunRelatedHintFill()
        End Sub

        ''' <summary>
        ''' Same flow as RunRelatedAreaFill, but the area text goes into the single cell at row 1,
        ''' column COL_REL2, with no block selection.
        ''' </summary>
        Friend Sub RunRelatedHintFill()
            Dim logStage As New RelatedHintLogStage(Nothing)
            logStage._parentStage = Me
            _stepTimer.Stop()
            _stepTimer.Dispose()
            _ownerForm.isLoading = False
            Try
                Dim areaText As String = "생활안전"
                If _ownerForm.relatedAreaItems IsNot Nothing AndAlso _ownerForm.relatedAreaItems.Length > 1 Then areaText = _ownerForm.relatedAreaItems(1)
                _ownerForm.Grid.ActiveSheet.SetActiveCell(1, COL_REL2)
                _ownerForm.Grid.EditMode = True
                If _ownerForm.Grid.EditingControl IsNot Nothing Then _ownerForm.Grid.EditingControl.Text = areaText
                _ownerForm.Grid.StopCellEditing()
            Catch ex As Exception
            End Try
            logStage._stepTimer = New Timer() With {.Interval = 1200}
            AddHandler logStage._stepTimer.Tick, AddressOf logStage.OnStepTick
            logStage._stepTimer.Start()
        End Sub
    End Class

    Friend NotInheritable Class RelatedHintLogStage
        Public _stepTimer As Timer
        Public _parentStage As AlignTicker

        Public Sub New(other As RelatedHintLogStage)
            If other IsNot Nothing Then _stepTimer = other._stepTimer
        End Sub

        Friend Sub OnStepTick(sender As Object, e As EventArgs)
            RunRelatedHintLog()
        End Sub

        Friend Sub RunRelatedHintLog()
            _stepTimer.Stop()
            _stepTimer.Dispose()
            Try
                Dim sheet As SheetView = _parentStage._ownerForm.Grid.ActiveSheet
                ' Appends rather than overwrites, so the earlier contents of relhint.log stay. The
                ' leading vbCrLf puts this line after them.
                File.AppendAllText("relhint.log", vbCrLf & "고침후 값=" & _parentStage._ownerForm.SafeGetText(sheet, 1, COL_REL2) & " | 배경=" & sheet.Cells(1, COL_REL2).BackColor.ToString(), New UTF8Encoding(True))
            Catch ex As Exception
            End Try
        End Sub
    End Class

#End Region

#Region "웹 서버 저장"

    Friend NotInheritable Class SaveJob
        Public _gradeYear As Integer
        Public _eventTable As DataTable
        Public _ownerForm As HangsaGradeForm

        ''' <summary>
        ''' Copies year and table only; _ownerForm must be assigned before RunWebSave.
        ''' </summary>
        Public Sub New(other As SaveJob)
            If other IsNot Nothing Then
                _gradeYear = other._gradeYear
                _eventTable = other._eventTable
            End If
        End Sub

        ''' <summary>
        ''' The message is the web call's return value, or "웹 저장 실패: " plus the exception text when
        ''' the call throws. Only an exact "OK" records the share's current stamp as received.
        ''' ShowSaveResult is posted with BeginInvoke so it runs on the form's UI thread. If posting
        ''' fails, for example when the form's handle is gone, the error is swallowed and the footer
        ''' is not updated.
        ''' </summary>
        Friend Sub RunWebSave()
            Dim callback As New WebSaveResultCallback(Nothing)
            callback._parentWorker = Me
            Try
                callback._resultMessage = EasyEduWebApi.Save학년행사ToWeb(_gradeYear, _eventTable, True)
                ' This PC made the share itself, so it is recorded as received (as the share button does).
                If callback._resultMessage = "OK" Then SchoolShareState.SetReceivedStamp("hangsa", SchoolShareState.GetShareInfo("hangsa").Stamp)
            Catch ex As Exception
                callback._resultMessage = "웹 저장 실패: " & ex.Message
            End Try
            Try
                _ownerForm.BeginInvoke(New MethodInvoker(AddressOf callback.ShowSaveResult))
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class WebSaveResultCallback
        Public _resultMessage As String
        Public _parentWorker As SaveJob

        Public Sub New(other As WebSaveResultCallback)
            If other IsNot Nothing Then _resultMessage = other._resultMessage
        End Sub

        ''' <summary>
        ''' In VB, comparing Nothing with "" is True, so a Nothing message counts as success. For
        ''' example, "OK" turns the placeholder into "웹 저장 완료". Replace does nothing when the footer
        ''' no longer holds the placeholder text.
        ''' </summary>
        Friend Sub ShowSaveResult()
            Dim ok As Boolean = _resultMessage = "" OrElse _resultMessage.StartsWith("OK") OrElse _resultMessage.Contains("건")
            _parentWorker._ownerForm.footerLabel.Text = _parentWorker._ownerForm.footerLabel.Text.Replace("웹 저장 중...", If(ok, "웹 저장 완료", "웹 저장 실패(" & _resultMessage & ")"))
        End Sub
    End Class

#End Region

#Region "콤보/셀 이동 후처리"

    Friend NotInheritable Class ComboTimeContext
        Public _timeSearchColumn As Integer
        Public _owner As ComboCloseContext

        ''' <summary>
        ''' _timeSearchColumn is passed in the argument position where RunCellPopupApply passes a
        ''' row index.
        ''' </summary>
        Friend Sub RunTimeSearch()
            _owner._ownerForm.Apply시간수색(_owner._ownerForm.Grid.ActiveSheet, _timeSearchColumn)
        End Sub
    End Class

    Friend NotInheritable Class ComboCloseContext
        Public _hintColumn As Integer
        Public _ownerForm As HangsaGradeForm

        ''' <summary>
        ''' The pending edit is committed first so the hint sees the new cell value. Each step has
        ''' its own Try, so the hint still runs if committing fails.
        ''' </summary>
        Friend Sub RunRelatedHint()
            Try
                _ownerForm.Grid.StopCellEditing()
            Catch ex As Exception
            End Try
            Try
                _ownerForm.Apply관련영역힌트(_ownerForm.Grid.ActiveSheet, _hintColumn)
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class LeaveCellContext
        Public _timeSearchColumn As Integer
        Public _ownerForm As HangsaGradeForm

        ''' <summary>
        ''' Unlike ComboCloseContext, there is no commit and no Try, so exceptions reach the caller.
        ''' </summary>
        Friend Sub RunTimeSearch()
            _ownerForm.Apply시간수색(_ownerForm.Grid.ActiveSheet, _timeSearchColumn)
        End Sub
    End Class

    Friend NotInheritable Class LeaveHintContext
        Public _hintColumn As Integer
        Public _ownerForm As HangsaGradeForm

        Friend Sub RunRelatedHint()
            _ownerForm.Apply관련영역힌트(_ownerForm.Grid.ActiveSheet, _hintColumn)
        End Sub
    End Class

#End Region

#Region "한글(HWP) 출력"

    Friend NotInheritable Class HwpExportContext
        Public _sourceFilePath As String
        Public _reportTitle As String
        Public _reportCategory As String
        Public _context As ExportContext

        ''' <summary>
        ''' A new exporter is built on every call. An empty or Nothing tag falls back to
        ''' _context._defaultTag. The returned text is fixed and does not depend on the export
        ''' outcome.
        ''' </summary>
        Friend Function ExportHwp(tag As String) As String
            Dim exporter As New HangsaHwpExporter(_sourceFilePath, _context._ownerForm.thak, _reportTitle, _reportCategory, _context._ownerForm.Grid)
            exporter.Export(If(tag = "", _context._defaultTag, tag))
            Return "열었습니다"
        End Function

        ''' <summary>
        ''' Same tag fallback as ExportHwp, but the exporter's own DOCX result string is returned.
        ''' </summary>
        Friend Function ExportDocx(tag As String) As String
            Dim exporter As New HangsaHwpExporter(_sourceFilePath, _context._ownerForm.thak, _reportTitle, _reportCategory, _context._ownerForm.Grid)
            Return exporter.ExportDocx(If(tag = "", _context._defaultTag, tag))
        End Function
    End Class

    Friend NotInheritable Class ExportContext
        Public _defaultTag As String
        Public _ownerForm As HangsaGradeForm
    End Class

#End Region

#Region "행사 팝업"

    Friend NotInheritable Class ButtonClickClosure
        Public _cellValue As String
        Public _popupSheet As PopupContext

        Public Sub New(other As ButtonClickClosure)
            If other IsNot Nothing Then _cellValue = other._cellValue
        End Sub

        Friend Sub OnPopupItemClick(sender As Object, e As EventArgs)
            RunCellPopupApply()
        End Sub

        ''' <summary>
        ''' "(지우기)" writes an empty string. Column 4 runs 종료콤보갱신 for non-clear values, and columns 4
        ''' or 5 rerun Apply시간수색 for that row. Related-area columns may fill a whole block. isDirty
        ''' is set after any successful write, and the popup is hidden even if something threw.
        ''' </summary>
        Friend Sub RunCellPopupApply()
            Try
                Dim sheet As SheetView = _popupSheet._sheet
                Dim position As PopupCellPosition = _popupSheet._position
                Dim newValue As String = If(_cellValue = "(지우기)", "", _cellValue)
                sheet.Cells(position._row, position._column).Value = newValue
                If position._column = 4 AndAlso _cellValue <> "(지우기)" Then
                    Try
                        position._ownerForm.종료콤보갱신(sheet, position._row)
                    Catch ex As Exception
                    End Try
                End If
                If position._column = 4 OrElse position._column = 5 Then
                    Try
                        position._ownerForm.Apply시간수색(sheet, position._row)
                    Catch ex As Exception
                    End Try
                End If
                ' The related-area columns are COL_REL1, COL_REL2 and COL_REL3.
                If position._column = COL_REL1 OrElse position._column = COL_REL2 OrElse position._column = COL_REL3 Then
                    ' The live first selection is used when it spans more than one cell. Otherwise
                    ' _relLastBlock is used, which covers the case where the selection was cleared
                    ' before the popup opened.
                    Dim block As CellRange = If(sheet.SelectionCount > 0, sheet.GetSelection(0), Nothing)
                    If block Is Nothing OrElse Not (block.RowCount * block.ColumnCount > 1) Then block = position._ownerForm._relLastBlock
                    ' The block must start at row 1 or lower, cover more than one cell, and
                    ' contain the clicked cell. For example, with Row=2, RowCount=4, Column=9,
                    ' ColumnCount=1 and a click at (3,9): 3 is within 2..5 and 9 is within 9..9,
                    ' so rows 2 to 5 are filled.
                    If block IsNot Nothing AndAlso block.Row >= 1 AndAlso block.Column >= 0 AndAlso (block.RowCount > 1 OrElse block.ColumnCount > 1) AndAlso (position._row >= block.Row AndAlso position._row < block.Row + block.RowCount AndAlso position._column >= block.Column) AndAlso position._column < block.Column + block.ColumnCount Then
                        ' The last row is clamped to sheet.RowCount-1, so a remembered block that
                        ' outgrew the sheet cannot index past its end.
                        For r As Integer = block.Row To Math.Min(block.Row + block.RowCount - 1, sheet.RowCount - 1)
                            For c As Integer = block.Column To block.Column + block.ColumnCount - 1
                                ' Only columns COL_REL1, COL_REL2 and COL_REL3 are written inside the block.
                                ' Any other column in the block keeps its value.
                                If c <> COL_REL1 AndAlso c <> COL_REL2 AndAlso c <> COL_REL3 Then Continue For
                                sheet.Cells(r, c).Value = newValue
                            Next
                            ' The hint is reapplied once per block row, after all its related-area
                            ' cells are written.
                            position._ownerForm.Apply관련영역힌트(sheet, r)
                        Next
                        ' Clearing the remembered block means a later single-cell pick does not
                        ' fill the old block again.
                        position._ownerForm._relLastBlock = Nothing
                    Else
                        position._ownerForm.Apply관련영역힌트(sheet, position._row)
                    End If
                End If
                position._ownerForm.isDirty = True
            Catch ex As Exception
            End Try
            _popupSheet._position._ownerForm.Hide행사팝업()
        End Sub
    End Class

    Friend NotInheritable Class PopupContext
        Public _sheet As SheetView
        Public _position As PopupCellPosition

        ''' <summary>
        ''' Only the sheet is copied; _position must be assigned by the caller.
        ''' </summary>
        Public Sub New(other As PopupContext)
            If other IsNot Nothing Then _sheet = other._sheet
        End Sub
    End Class

    Friend NotInheritable Class PopupCellPosition
        Public _row As Integer
        Public _column As Integer
        Public _ownerForm As HangsaGradeForm

        ''' <summary>
        ''' Copies row and column; _ownerForm must be set separately.
        ''' </summary>
        Public Sub New(other As PopupCellPosition)
            If other IsNot Nothing Then
                _row = other._row
                _column = other._column
            End If
        End Sub
    End Class

#End Region

#Region "출력 양식 / 날짜 팝업"

    Friend NotInheritable Class CalendarClosure
        Public _templateCode As String
        Public _ownerForm As HangsaGradeForm

        Public Sub New(other As CalendarClosure)
            If other IsNot Nothing Then _templateCode = other._templateCode
        End Sub

        ''' <summary>
        ''' Template code "1" goes to the form's own HWP button handler, and any other code opens
        ''' through OutputHubForm under the "hangsagrade" key. Failures are appended to floatpop.log
        ''' beside the executable, and a failure while writing that log is swallowed too.
        ''' </summary>
        Friend Sub RunPrintForm()
            Try
                If _templateCode = "1" Then
                    _ownerForm.btnHwpForm1_Click(Nothing, EventArgs.Empty)
                Else
                    OutputHubForm.문서로열기(_ownerForm, "hangsagrade", _templateCode, _ownerForm.thak, 0, "", "")
                End If
            Catch ex As Exception
                Try
                    File.AppendAllText(Path.Combine(Application.StartupPath, "floatpop.log"), "100 단추 부르다 터짐: " & ex.Message & Environment.NewLine)
                Catch logEx As Exception
                End Try
            End Try
        End Sub
    End Class

    Friend NotInheritable Class CellClickState
        Public _dateColumn As Integer
        Public _ownerForm As HangsaGradeForm

        Public Sub New(other As CellClickState)
            If other IsNot Nothing Then _dateColumn = other._dateColumn
        End Sub

        ''' <summary>
        ''' Commits any open edit before the date popup opens for _dateColumn, so the popup does not
        ''' compete with a live editor. A commit failure does not stop the popup.
        ''' </summary>
        Friend Sub RunDateSelect()
            Try
                _ownerForm.Grid.StopCellEditing()
            Catch ex As Exception
            End Try
            _ownerForm.Show날짜팝업(_dateColumn)
        End Sub
    End Class

    Friend NotInheritable Class DateEntryState
        Public _row As Integer
        Public _ownerForm As HangsaGradeForm

        Public Sub New(other As DateEntryState)
            If other IsNot Nothing Then _row = other._row
        End Sub

        Friend Sub RunDateCleanup()
            _ownerForm.날짜입력정리(_row)
        End Sub
    End Class

#End Region

#Region "행 삽입 메뉴"

    Friend NotInheritable Class RowInsertMenuHandlers
        Public _activeRow As Integer
        Public _insertRowMenuItem As ToolStripMenuItem
        Public _rowContextMenu As ContextMenuStrip
        Public _ownerForm As HangsaGradeForm

        Public Sub New(other As RowInsertMenuHandlers)
            If other IsNot Nothing Then
                _activeRow = other._activeRow
                _insertRowMenuItem = other._insertRowMenuItem
                _rowContextMenu = other._rowContextMenu
            End If
        End Sub

        Friend Sub OnRowMenuOpening(sender As Object, e As EventArgs)
            CaptureActiveRow()
        End Sub

        ''' <summary>
        ''' Leaves _activeRow unchanged when there are no sheets. Row 0, the header, and any
        ''' negative index are stored as -1, which disables insertion.
        ''' </summary>
        Friend Sub CaptureActiveRow()
            If _ownerForm.Grid.Sheets.Count = 0 Then Return
            _activeRow = _ownerForm.Grid.ActiveSheet.ActiveRowIndex
            If _activeRow < 1 Then _activeRow = -1
        End Sub

        Friend Sub OnInsertRowClick(sender As Object, e As EventArgs)
            InsertRowBelow()
        End Sub

        ''' <summary>
        ''' The new row goes directly below the sheet's current active row, and each column is
        ''' filled from the captured _activeRow. For example, active row 3 inserts row 4 and copies
        ''' row 3 into it. Per-cell copy errors are skipped so one bad column does not stop the
        ''' rest. Styling, sequence numbers and alternating colours are reapplied before the
        ''' snapshot is taken.
        ''' </summary>
        Friend Sub InsertRowBelow()
            If _ownerForm.Grid.Sheets.Count = 0 OrElse _activeRow < 1 Then Return
            Dim sheet As SheetView = _ownerForm.Grid.ActiveSheet
            Dim currentRow As Integer = sheet.ActiveRowIndex
            If currentRow < 1 Then Return
            Dim newRow As Integer = currentRow + 1
            sheet.AddRows(newRow, 1)
            _ownerForm.ApplyRowStyle(sheet, newRow)
            For col As Integer = 0 To sheet.ColumnCount - 1
                Try
                    sheet.Cells(newRow, col).Value = sheet.Cells(_activeRow, col).Value
                Catch ex As Exception
                End Try
            Next
            _ownerForm.ReapplyWeekdayColor(sheet, newRow)
            _ownerForm.RenumberHangsaSeq(sheet)
            _ownerForm.ReapplyAltRowColors(sheet)
            sheet.SetActiveCell(newRow, 1)
            _ownerForm.isDirty = True
            _ownerForm.TakeSnapshot()
        End Sub

        Friend Sub OnSheetCellClick(sender As Object, e As CellClickEventArgs)
            ' Any click outside the popup's own cell hides the popup before the button is checked.
            If e.Row <> _ownerForm._hsPopupRow OrElse e.Column <> _ownerForm._hsPopupCol Then _ownerForm.Hide행사팝업()
            ' Left clicks on data rows (1 and below) open the popup for that cell, and a popup
            ' failure is swallowed.
            If e.Button = MouseButtons.Left AndAlso e.Row >= 1 Then
                Try
                    _ownerForm.Show행사팝업(e.Row, e.Column)
                Catch ex As Exception
                End Try
            End If
            ' The right-clicked cell is activated first so CaptureActiveRow reads it. The screen
            ' cursor position is converted to grid client coordinates because Show takes a point
            ' relative to the grid.
            If e.Button = MouseButtons.Right AndAlso e.Row >= 1 Then
                _ownerForm.Grid.ActiveSheet.SetActiveCell(e.Row, e.Column)
                CaptureActiveRow()
                _insertRowMenuItem.Enabled = _activeRow >= 1
                _rowContextMenu.Show(_ownerForm.Grid, _ownerForm.Grid.PointToClient(System.Windows.Forms.Cursor.Position))
            End If
        End Sub
    End Class

#End Region

#Region "기타 헬퍼"

    Friend NotInheritable Class RoundRegionApplier
        Public _targetControl As Control
        Public _cornerRadius As Integer
        Public _ownerForm As HangsaGradeForm

        Friend Sub OnRoundRegionTick(sender As Object, e As EventArgs)
            ApplyRoundRegionNow()
        End Sub

        ''' <summary>
        ''' Each call reapplies the stored corner radius to the same control.
        ''' </summary>
        Friend Sub ApplyRoundRegionNow()
            _ownerForm.ApplyRoundRegion(_targetControl, _cornerRadius)
        End Sub
    End Class

    Friend NotInheritable Class ClearAreaSheetHolder
        Public _sheet As SheetView
    End Class

    Friend NotInheritable Class AreaComboContext
        Public _row As Integer
        Public _sheetHolder As ClearAreaSheetHolder

        ''' <summary>
        ''' The value is cleared before the cell type becomes a plain text cell, which drops any
        ''' earlier editor type. The cell then takes the off background and is locked. Errors, such
        ''' as an unset holder or an out-of-range row, are swallowed.
        ''' </summary>
        Friend Sub ResetAreaCell()
            Try
                _sheetHolder._sheet.Cells(_row, 7).Value = Nothing
                _sheetHolder._sheet.Cells(_row, 7).CellType = New TextCellType()
                _sheetHolder._sheet.Cells(_row, 7).BackColor = HangsaGradeForm.AreaOffBg
                _sheetHolder._sheet.Cells(_row, 7).Locked = True
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Partial Friend NotInheritable Class DatePeriodLocator
        Public [Date] As String
        Public Period As Integer
        Public GradeForm As HangsaGradeForm

        ''' <summary>
        ''' Copies Date and Period; GradeForm stays Nothing until assigned.
        ''' </summary>
        Public Sub New(other As DatePeriodLocator)
            If other IsNot Nothing Then
                [Date] = other.[Date]
                Period = other.Period
            End If
        End Sub
    End Class

#End Region

End Class
End Namespace
