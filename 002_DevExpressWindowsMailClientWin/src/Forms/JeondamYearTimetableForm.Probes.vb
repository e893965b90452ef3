' These are UI-thread helpers for the Jeondam year timetable form. They run the AI fit assist,
' check weekly hours against the allocation, and run timed probes that log the form's state and
' save screenshots. Most classes are one timer-driven step: a Tick handler stops its own timer,
' does the work and, when a further step is needed, builds the next helper and starts that
' helper's timer. Helpers share state by reference: copy constructors pass field references on,
' and back-links are set by hand right after each New. Every probe writes its log or PNG to
' Application.StartupPath. The focus, clipboard and teacher probes end the whole process with
' Environment.Exit(0).
Imports System.IO
Imports System.Text
Imports System.Threading
Imports System.Drawing.Imaging
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports FarPoint.Win.Spread

Namespace Forms

    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

#Region "AI 보조 시간표"

        Partial Friend NotInheritable Class AiAssistRunner

            ''' <summary>
            ''' Asks the form for AI fit moves, lists each one in ItemsView, then recounts placed
            ''' hours for every result row whose key has a required-hours entry. The request runs on
            ''' the UI thread, so the dialog is blocked until it returns.
            ''' </summary>
            Friend Sub RunAiAssist()
                ' The button stays disabled during the request so a second click cannot start an
                ' overlapping run.
                AskAiButton.Enabled = False
                Dim originalText As String = AskAiButton.Text
                AskAiButton.Text = "AI 생각 중..."
                Actions.Dialog.Cursor = Cursors.WaitCursor
                Try
                    Dim message As String = ""
                    ' The message passed here is shown in StatusLabel afterwards and stays empty
                    ' unless this call fills it. The slots and cell values are passed in as they
                    ' stand before any move is applied.
                    Dim moves As List(Of AiFitMove) = Actions.Context._form.RequestJeondamAiFitAssist(Actions.Context._requiredHours, Actions.Context._slots, Actions.Context._cellValues, message)
                    For Each move As AiFitMove In moves
                        ' Moves are appended to the shared list and never cleared, so moves from
                        ' earlier runs stay queued for Apply.
                        Actions.Context._aiMoves.Add(move)
                        ' An empty After means the move deletes Before, shown as "X → (지움)". Any
                        ' non-empty After is shown as a fill of a blank, "(빈칸) → After", and
                        ' Before is not shown.
                        Dim changeText As String = If(move.After = "", String.Format("{0} → (지움)", move.Before), String.Format("(빈칸) → {0}", move.After))
                        Dim item As New ListViewItem(New String() {move.Week, move.DayName, CStr(move.Period) & "교시", changeText & "  ★AI", "AI 보조"})
                        item.ForeColor = Color.FromArgb(30, 130, 90)
                        ItemsView.Items.Add(item)
                    Next
                    ' Each row's Text is a hours key. Cells are matched by turning the cell value
                    ' into a key with JAiFitKey, then combining it with slot(4) through
                    ' JAiFitSemKey.
                    For Each row As ListViewItem In ResultView.Items
                        Dim key As String = row.Text
                        If Actions.Context._requiredHours.ContainsKey(key) Then
                            Dim matched As Integer = 0
                            For Each slot As Integer() In Actions.Context._slots
                                ' Cell values are keyed "row,col" from slot(0) and slot(1). Every
                                ' slot needs an entry here, because the Dictionary indexer throws
                                ' on a missing key.
                                Dim value As String = Actions.Context._cellValues(CStr(slot(0)) & "," & CStr(slot(1)))
                                If value <> "" AndAlso Actions.Context._form.JAiFitSemKey(Actions.Context._form.JAiFitKey(value), slot(4)) = key Then
                                    matched += 1
                                End If
                            Next
                            ' Column 4 gets the matched count, with a check mark when it equals
                            ' the requirement. For example, a required 3 with 3 matched shows "3
                            ' ✓", and 2 matched shows "2".
                            row.SubItems(4).Text = matched.ToString() & If(matched = Actions.Context._requiredHours(key), " ✓", "")
                            If matched = Actions.Context._requiredHours(key) Then
                                row.SubItems(4).ForeColor = Color.FromArgb(30, 140, 70)
                            End If
                        End If
                    Next
                    StatusLabel.Text = message
                    StatusLabel.ForeColor = Color.FromArgb(30, 110, 80)
                    ' Apply becomes available once any move, from this run or an earlier one, has
                    ' been collected.
                    ApplyButton.Enabled = Actions.Context._aiMoves.Count > 0
                    ' With no moves, the caption is restored and the button re-enabled so the user
                    ' can ask again. With moves, the button stays disabled and reads as done.
                    AskAiButton.Text = If(moves.Count > 0, "AI 보조 완료", originalText)
                    If moves.Count = 0 Then AskAiButton.Enabled = True
                Finally
                    ' The Finally restores the cursor even when the request throws.
                    Actions.Dialog.Cursor = Cursors.Default
                End Try
            End Sub
        End Class

        Partial Friend NotInheritable Class AssistContext
            ''' <summary>
            ''' Subject key to required hours. Only keys found here get their result rows recounted.
            ''' </summary>
            Public _requiredHours As Dictionary(Of String, Integer)
            ''' <summary>
            ''' Each slot array gives the row in index 0 and the column in index 1; index 4 is
            ''' passed to JAiFitSemKey.
            ''' </summary>
            Public _slots As List(Of Integer())
            ''' <summary>
            ''' Cell text keyed by "row,col", read from the same slots.
            ''' </summary>
            Public _cellValues As Dictionary(Of String, String)
            Public _form As JeondamYearTimetableForm

            ''' <summary>
            ''' Copies only references, so the new context and the old one share the same
            ''' dictionaries and lists.
            ''' </summary>
            Public Sub New(other As AssistContext)
                If other IsNot Nothing Then
                    _requiredHours = other._requiredHours
                    _slots = other._slots
                    _cellValues = other._cellValues
                    _aiMoves = other._aiMoves
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Runs the dialog unattended. On Shown it starts a timer, and on the tick it saves two
        ''' snapshots, before and after toggling details, then closes the dialog. _runner must be
        ''' set before Shown fires, because both handlers reach the form through it.
        ''' </summary>
        Friend NotInheritable Class AutoRunController
            Public _shownTimer As System.Windows.Forms.Timer
            Public _snapshotSaver As SnapshotSaver(Of String)
            Public _runner As AiAssistRunner

            Public Sub New(other As AutoRunController)
                If other IsNot Nothing Then
                    _shownTimer = other._shownTimer
                    _snapshotSaver = other._snapshotSaver
                End If
            End Sub

            Friend Sub OnShown(sender As Object, e As EventArgs)
                HandleShown()
            End Sub

            Friend Sub HandleShown()
                _runner.Actions.Context._form.JAiFit로그("dlg Shown")
                ' The timer delays the capture so the dialog has painted before the first
                ' snapshot.
                _shownTimer.Start()
            End Sub

            Friend Sub OnCaptureTimerTick(sender As Object, e As EventArgs)
                CaptureAndClose()
            End Sub

            Friend Sub CaptureAndClose()
                _shownTimer.Stop()
                _runner.Actions.Context._form.JAiFit로그("캡처 시작")
                ' The saver receives the target file name. Whatever it writes is its own affair.
                _snapshotSaver.Invoke("aifit_preview.png")
                ' DoEvents lets the expanded details layout paint before the second snapshot is
                ' taken.
                _runner.ToggleDetailsButton.PerformClick()
                Application.DoEvents()
                _snapshotSaver.Invoke("aifit_preview_detail.png")
                _runner.Actions.Context._form.JAiFit로그("캡처 끝 → 닫기")
                ' Any exception from Close is swallowed, so the tick handler never throws.
                Try
                    _runner.Actions.Dialog.Close()
                Catch ex As Exception
                End Try
            End Sub
        End Class

#End Region

        ''' <summary>
        ''' Compares the teacher's base timetable with the hours allocation for terms 1 and 2, then
        ''' posts a one-line summary to the form's footer. The four _fit fields and _ownerForm must
        ''' be set before RunHourCheck.
        ''' </summary>
        Friend NotInheritable Class HourCheckWorker
            Public _fitYear As String
            Public _fitClass As String
            Public _fitTeacher As String
            Public _fitTrack As String
            Public _ownerForm As JeondamYearTimetableForm

            Public Sub New(other As HourCheckWorker)
                If other IsNot Nothing Then
                    _fitYear = other._fitYear
                    _fitClass = other._fitClass
                    _fitTeacher = other._fitTeacher
                    _fitTrack = other._fitTrack
                End If
            End Sub

            Friend Sub RunHourCheck()
                Dim result As HourCheckResult = Nothing
                ' A fresh result holder; its back-link and message are set on the next lines.
                result = New HourCheckResult(result)
                result._worker = Me
                result._resultMessage = ""
                Try
                    Dim parts As New List(Of String)()
                    Dim totalError As Integer = 0
                    Dim termCount As Integer = 0
                    ' A term is counted only when its material has term goals, so a teacher with
                    ' goals in one term reports that term alone.
                    For term As Integer = 1 To 2
                        Dim material As JeondamFitEngine.재료 = JeondamFitEngine.재료모으기(_fitYear, _fitClass, _fitTeacher, term, _fitTrack, Nothing, Nothing, False, "")
                        If material.학기목표.Count <> 0 Then
                            termCount += 1
                            ' 오차합 gives this term's mismatch, measured against the teacher's
                            ' existing cells. The term mismatches are summed into one total.
                            Dim termError As Integer = JeondamFitEngine.오차합(material.내기존칸, material)
                            totalError += termError
                            parts.Add(String.Format("{0}학기 ±{1}", term, termError))
                        End If
                    Next
                    ' When neither term has goals, nothing is posted and the footer stays as it
                    ' is.
                    If termCount = 0 Then Return
                    ' A zero total gives the matching message. Otherwise the terms are joined, for
                    ' example term 1 off by 2 and term 2 off by 0 gives "1학기 ±2 · 2학기 ±0",
                    ' followed by a pointer to the auto-fit command.
                    result._resultMessage = If(totalError = 0, "  ·  기본시간표가 배당과 맞습니다 ✓", "  ·  ⚠ 기본시간표가 배당과 " & String.Join(" · ", parts) & " — [시수자동맞춤]으로 맞출 수 있습니다")
                Catch ex As Exception
                    ' Any failure while gathering or measuring ends the check without touching the
                    ' UI.
                    Return
                End Try
                Try
                    ' BeginInvoke needs a live window handle, so a disposed form, or one not yet
                    ' shown, gets no update.
                    If _ownerForm.IsDisposed OrElse Not _ownerForm.IsHandleCreated Then Return
                    ' The footer update is queued to the form's UI thread.
                    _ownerForm.BeginInvoke(New UiRefreshCallback(AddressOf result.ShowResultOnFooter))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class HourCheckResult
            Public _resultMessage As String
            Public _worker As HourCheckWorker

            Public Sub New(other As HourCheckResult)
                If other IsNot Nothing Then _resultMessage = other._resultMessage
            End Sub

            Friend Sub ShowResultOnFooter()
                ' The result is dropped when the badge teacher no longer equals the current
                ' teacherName, with Nothing compared as "". This keeps a stale check from
                ' labelling another teacher's footer.
                If _worker._ownerForm._배지교사 <> If(_worker._ownerForm.teacherName, "") Then Return
                ' If the footer already carries a result, this one is not appended a second time.
                If _worker._ownerForm.footerLabel.Text.Contains("기본시간표가 배당과") Then Return
                _worker._ownerForm.footerLabel.Text &= _resultMessage
                _worker._ownerForm.JAiFit로그("배지: " & _resultMessage)
            End Sub
        End Class

        Friend NotInheritable Class ThreeSecondCheckState
            Public _delayTimer As System.Windows.Forms.Timer
            Public _timetableForm As JeondamYearTimetableForm

            Public Sub New(other As ThreeSecondCheckState)
                If other IsNot Nothing Then _delayTimer = other._delayTimer
            End Sub

            Friend Sub OnDelayElapsed(sender As Object, e As EventArgs)
                OpenToolsMenu()
            End Sub

            ''' <summary>
            ''' Opens the tools context menu over the middle of SpreadView, then starts an 800 ms
            ''' timer to capture it. Failures are written to jmenu.log instead of being raised.
            ''' </summary>
            Friend Sub OpenToolsMenu()
                _delayTimer.Stop()
                Dim capture As ToolsMenuCapture = Nothing
                Try
                    capture = New ToolsMenuCapture(capture)
                    capture._opener = Me
                    ' The mouse is moved to the sheet's centre in screen coordinates, presumably
                    ' so the menu shown next appears over the sheet.
                    System.Windows.Forms.Cursor.Position = _timetableForm.SpreadView.PointToScreen(New Point(_timetableForm.SpreadView.Width \ 2, _timetableForm.SpreadView.Height \ 2))
                    _timetableForm.ShowToolsContextMenu()
                    ' The capture object owns its own timer and points back here for the form.
                    capture._menuTimer = New System.Windows.Forms.Timer() With {.Interval = 800}
                    AddHandler capture._menuTimer.Tick, AddressOf capture.OnMenuTimerTick
                    capture._menuTimer.Start()
                Catch ex As Exception
                    Try
                        File.WriteAllText(Path.Combine(Application.StartupPath, "jmenu.log"), ex.ToString())
                    Catch ex2 As Exception
                    End Try
                End Try
            End Sub
        End Class

        Friend NotInheritable Class ToolsMenuCapture
            Public _menuTimer As System.Windows.Forms.Timer
            Public _opener As ThreeSecondCheckState

            Public Sub New(other As ToolsMenuCapture)
                If other IsNot Nothing Then _menuTimer = other._menuTimer
            End Sub

            Friend Sub OnMenuTimerTick(sender As Object, e As EventArgs)
                CaptureToolsMenu()
            End Sub

            Friend Sub CaptureToolsMenu()
                _menuTimer.Stop()
                Try
                    ' If no menu is visible, the log records editAllowed next to the failure.
                    If _opener._timetableForm._lastToolCtx Is Nothing OrElse Not _opener._timetableForm._lastToolCtx.Visible Then
                        File.WriteAllText(Path.Combine(Application.StartupPath, "jmenu.log"), "메뉴가 안 떴음 editAllowed=" & CStr(_opener._timetableForm.editAllowed))
                    Else
                        ' Math.Max(1, …) keeps the size at least 1×1, because Bitmap throws for a
                        ' zero width or height.
                        Using shot As New Bitmap(Math.Max(1, _opener._timetableForm._lastToolCtx.Width), Math.Max(1, _opener._timetableForm._lastToolCtx.Height))
                            Using g As Graphics = Graphics.FromImage(shot)
                                Dim hdc As IntPtr = g.GetHdc()
                                ' The menu window draws itself into the bitmap's device context.
                                ' The HDC must be released before the Graphics is disposed and the
                                ' bitmap saved.
                                PrintWindow(_opener._timetableForm._lastToolCtx.Handle, hdc, 2UI)
                                g.ReleaseHdc(hdc)
                            End Using
                            shot.Save(Path.Combine(Application.StartupPath, "jmenu.png"), ImageFormat.Png)
                        End Using
                    End If
                Catch ex As Exception
                    Try
                        File.WriteAllText(Path.Combine(Application.StartupPath, "jmenu.log"), ex.ToString())
                    Catch ex2 As Exception
                    End Try
                End Try
            End Sub
        End Class

        Friend NotInheritable Class FocusProbeRunner
            Public _probeTimer As System.Windows.Forms.Timer
            Public _timetableForm As JeondamYearTimetableForm

            Public Sub New(other As FocusProbeRunner)
                If other IsNot Nothing Then _probeTimer = other._probeTimer
            End Sub

            Friend Sub OnProbeTimerTick(sender As Object, e As EventArgs)
                RunFocusProbe()
            End Sub

            ''' <summary>
            ''' Selects a subject in cboSubject, waits for the form to react, logs the combo and the
            ''' focus cell, saves a screenshot, writes 085focusprobe.log and exits the process.
            ''' </summary>
            Friend Sub RunFocusProbe()
                _probeTimer.Stop()
                Dim log As New StringBuilder()
                Try
                    log.AppendLine("콤보 항목수=" & CStr(_timetableForm.cboSubject.Items.Count) & " 현재=" & If(_timetableForm.cboSubject.SelectedItem, "").ToString())
                    ' Index 1 is used when there are at least two items, otherwise index 0. An
                    ' empty combo throws here, and the exception is logged.
                    If _timetableForm.cboSubject.Items.Count >= 2 Then
                        _timetableForm.cboSubject.SelectedIndex = 1
                    Else
                        _timetableForm.cboSubject.SelectedIndex = 0
                    End If
                    Application.DoEvents()
                    ' Sleeping between two DoEvents calls gives handlers set off by the selection
                    ' time to run, and their painting time to finish.
                    Thread.Sleep(800)
                    Application.DoEvents()
                    log.AppendLine("바꾼 뒤=" & If(_timetableForm.cboSubject.SelectedItem, "").ToString() & " 초점행=" & CStr(_timetableForm._초점행) & " 초점열=" & CStr(_timetableForm._초점열) & " hakki=" & _timetableForm.hakki)
                    ' A focus row below zero means no focus cell is set, so the cell dump is
                    ' skipped.
                    If _timetableForm._초점행 >= 0 AndAlso _timetableForm.fpHoursSummary.ActiveSheet IsNot Nothing Then
                        Dim focusCell As Cell = _timetableForm.fpHoursSummary.ActiveSheet.Cells(_timetableForm._초점행, _timetableForm._초점열)
                        log.AppendLine("초점칸 값=" & focusCell.Text & " 바탕=" & focusCell.BackColor.ToString())
                    End If
                    Using shot As New Bitmap(_timetableForm.Width, _timetableForm.Height)
                        _timetableForm.DrawToBitmap(shot, New Rectangle(0, 0, _timetableForm.Width, _timetableForm.Height))
                        shot.Save(Path.Combine(Application.StartupPath, "focusprobe.png"))
                    End Using
                Catch ex As Exception
                    log.AppendLine("EX " & ex.ToString())
                End Try
                Try
                    File.WriteAllText(Path.Combine(Application.StartupPath, "085focusprobe.log"), log.ToString())
                Catch ex As Exception
                End Try
                ' The process always ends here, whether the probe succeeded or logged an
                ' exception.
                Environment.Exit(0)
            End Sub
        End Class

        Friend NotInheritable Class ClipboardProbeRunner
            Public _clipboardTimer As System.Windows.Forms.Timer
            Public _timetableForm As JeondamYearTimetableForm

            Public Sub New(other As ClipboardProbeRunner)
                If other IsNot Nothing Then _clipboardTimer = other._clipboardTimer
            End Sub

            Friend Sub OnClipboardTimerTick(sender As Object, e As EventArgs)
                RunClipboardProbe()
            End Sub

            ''' <summary>
            ''' Finds the first editable, non-blank cell in the sheet and makes it active, with the
            ''' form on top. It seeds the clipboard, then waits 9 s for copy, delete and paste
            ''' keystrokes sent from outside before checking the results.
            ''' </summary>
            Friend Sub RunClipboardProbe()
                Dim logHolder As ClipboardProbeLog = Nothing
                logHolder = New ClipboardProbeLog(logHolder)
                logHolder._runner = Me
                _clipboardTimer.Stop()
                logHolder._log = New StringBuilder()
                Dim sample As SampleCellContext = Nothing
                Dim roundTrip As ClipboardRoundTripCheck = Nothing
                Try
                    sample = New SampleCellContext(sample)
                    sample._logHolder = logHolder
                    sample._sheet = _timetableForm.SpreadView.ActiveSheet
                    sample._row = -1
                    sample._column = -1
                    ' Rows are scanned from 2 and columns from 8 through 67, top to bottom and
                    ' left to right.
                    For row As Integer = 2 To sample._sheet.RowCount - 1
                        For col As Integer = 8 To 67
                            If _timetableForm.칸고칠수있나(sample._sheet, row, col) AndAlso _timetableForm.SafeGetText(sample._sheet, row, col).Trim() <> "" Then
                                sample._row = row
                                sample._column = col
                                ' This leaves only the column loop; the row check below leaves the
                                ' outer loop.
                                Exit For
                            End If
                        Next
                        If sample._row >= 0 Then
                            Exit For
                        End If
                    Next
                    ' A row of -1 means no candidate cell was found. That is logged, and the
                    ' process exits.
                    If sample._row < 0 Then
                        sample._logHolder._log.AppendLine("표본 칸 없음")
                    Else
                        roundTrip = New ClipboardRoundTripCheck(roundTrip)
                        roundTrip._sampleCell = sample
                        roundTrip._originalCellText = _timetableForm.SafeGetText(roundTrip._sampleCell._sheet, roundTrip._sampleCell._row, roundTrip._sampleCell._column).Trim()
                        ' The form is made topmost and the sheet focused so that outside
                        ' keystrokes reach the active cell.
                        _timetableForm.TopMost = True
                        _timetableForm.Activate()
                        _timetableForm.SpreadView.Focus()
                        roundTrip._sampleCell._sheet.SetActiveCell(roundTrip._sampleCell._row, roundTrip._sampleCell._column)
                        Try
                            ' The clipboard is seeded with a fixed text. A later clipboard equal
                            ' to the cell's original text then shows that a copy took place.
                            Clipboard.SetText("씻김")
                        Catch ex As Exception
                        End Try
                        Application.DoEvents()
                        roundTrip._roundTripTimer = New System.Windows.Forms.Timer() With {.Interval = 9000}
                        AddHandler roundTrip._roundTripTimer.Tick, AddressOf roundTrip.OnRoundTripTimerTick
                        roundTrip._roundTripTimer.Start()
                        ' Returning here skips the log write and the exit; CheckClipboardRoundTrip
                        ' does both when its timer fires.
                        Return
                    End If
                Catch ex As Exception
                    logHolder._log.AppendLine("EX " & ex.ToString())
                End Try
                Try
                    File.WriteAllText(Path.Combine(Application.StartupPath, "085clip.log"), logHolder._log.ToString())
                Catch ex As Exception
                End Try
                Environment.Exit(0)
            End Sub
        End Class

        Friend NotInheritable Class ClipboardRoundTripCheck
            Public _roundTripTimer As System.Windows.Forms.Timer
            Public _originalCellText As String
            Public _sampleCell As SampleCellContext

            Public Sub New(other As ClipboardRoundTripCheck)
                If other IsNot Nothing Then
                    _roundTripTimer = other._roundTripTimer
                    _originalCellText = other._originalCellText
                End If
            End Sub

            Friend Sub OnRoundTripTimerTick(sender As Object, e As EventArgs)
                CheckClipboardRoundTrip()
            End Sub

            ''' <summary>
            ''' Reads the clipboard and the sample cell again, then logs whether the copy worked and
            ''' whether delete-then-paste restored the cell. For example, an original "A" with
            ''' clipboard "A" and cell "A" logs both as OK. A clipboard still holding the seed logs
            ''' the copy as failed.
            ''' </summary>
            Friend Sub CheckClipboardRoundTrip()
                _roundTripTimer.Stop()
                Dim clipText As String = ""
                Try
                    clipText = Clipboard.GetText().Trim()
                Catch ex As Exception
                End Try
                ' The form is reached through the sample, its log holder and that holder's runner.
                ' RunClipboardProbe sets all three links before starting this timer.
                Dim cellText As String = _sampleCell._logHolder._runner._timetableForm.SafeGetText(_sampleCell._sheet, _sampleCell._row, _sampleCell._column).Trim()
                _sampleCell._logHolder._log.AppendLine(String.Format("과녁 칸({0},{1}) 원값='{2}'", _sampleCell._row, _sampleCell._column, _originalCellText))
                _sampleCell._logHolder._log.AppendLine(String.Format("밖에서 ^c·Del·^v 넣은 뒤 — 클립보드='{0}' {1}", clipText, If(clipText = _originalCellText, "(복사 OK)", "(복사 안 됨)")))
                _sampleCell._logHolder._log.AppendLine(String.Format("칸값='{0}' {1}", cellText, If(cellText = _originalCellText, "(지움→붙임 왕복 OK)", "(왕복 안 됨)")))
                Try
                    File.WriteAllText(Path.Combine(Application.StartupPath, "085clip.log"), _sampleCell._logHolder._log.ToString())
                Catch ex As Exception
                End Try
                Environment.Exit(0)
            End Sub
        End Class

        ''' <summary>
        ''' Row and column are -1 until a candidate cell is found.
        ''' </summary>
        Friend NotInheritable Class SampleCellContext
            Public _sheet As SheetView
            Public _row As Integer
            Public _column As Integer
            Public _logHolder As ClipboardProbeLog

            Public Sub New(other As SampleCellContext)
                If other IsNot Nothing Then
                    _sheet = other._sheet
                    _row = other._row
                    _column = other._column
                End If
            End Sub
        End Class

        ''' <summary>
        ''' One StringBuilder shared by the runner and the round-trip check, so both steps write
        ''' into a single 085clip.log.
        ''' </summary>
        Friend NotInheritable Class ClipboardProbeLog
            Public _log As StringBuilder
            Public _runner As ClipboardProbeRunner

            Public Sub New(other As ClipboardProbeLog)
                If other IsNot Nothing Then _log = other._log
            End Sub
        End Class

        Friend NotInheritable Class TeacherComboProbe
            Public _teacherTimer As System.Windows.Forms.Timer
            Public _timetableForm As JeondamYearTimetableForm

            Public Sub New(other As TeacherComboProbe)
                If other IsNot Nothing Then _teacherTimer = other._teacherTimer
            End Sub

            Friend Sub OnTeacherTimerTick(sender As Object, e As EventArgs)
                RunTeacherComboProbe()
            End Sub

            ''' <summary>
            ''' Walks the first five teachers at most. For each it selects the teacher, waits 1.5 s,
            ''' logs the hours-summary form's state and saves teachprobe_N.png, then writes
            ''' 085teachprobe.log and exits.
            ''' </summary>
            Friend Sub RunTeacherComboProbe()
                _teacherTimer.Stop()
                Dim log As New StringBuilder()
                Try
                    Dim probeCount As Integer = Math.Min(_timetableForm.cboTeacher.Properties.Items.Count, 5)
                    For index As Integer = 0 To probeCount - 1
                        Dim state As String
                        ' A selection failure is logged and the loop moves on to wait, log and
                        ' capture that index anyway.
                        Try
                            _timetableForm.cboTeacher.SelectedIndex = index
                        Catch ex As Exception
                            log.AppendLine("고르기EX " & ex.Message)
                        End Try
                        Application.DoEvents()
                        Thread.Sleep(1500)
                        Application.DoEvents()
                        ' The state stays "sisuForm=nothing" when the hours form is missing or
                        ' disposed.
                        state = "sisuForm=nothing"
                        If _timetableForm.sisuForm IsNot Nothing AndAlso Not _timetableForm.sisuForm.IsDisposed Then
                            state = String.Format("sisu vis={0} top={1} 자리={2} ", _timetableForm.sisuForm.Visible, _timetableForm.sisuForm.TopLevel, _timetableForm.sisuForm.Bounds) &
                                String.Format("표 vis={0} {1}x{2} ", _timetableForm.fpHoursSummary.Visible, _timetableForm.fpHoursSummary.Width, _timetableForm.fpHoursSummary.Height) &
                                String.Format("열={0} ", If(_timetableForm.fpHoursSummary.ActiveSheet IsNot Nothing, _timetableForm.fpHoursSummary.ActiveSheet.ColumnCount, -1)) &
                                String.Format("띠높이={0}", _timetableForm.headerPanel.Height)
                        End If
                        log.AppendLine(String.Format("[{0}] {1} — {2}", index, _timetableForm.teacherName, state))
                        Try
                            Using shot As New Bitmap(_timetableForm.Width, _timetableForm.Height)
                                _timetableForm.DrawToBitmap(shot, New Rectangle(0, 0, _timetableForm.Width, _timetableForm.Height))
                                shot.Save(Path.Combine(Application.StartupPath, "teachprobe_" & CStr(index) & ".png"))
                            End Using
                        Catch ex As Exception
                        End Try
                    Next
                Catch ex As Exception
                    log.AppendLine("EX " & ex.ToString())
                End Try
                Try
                    File.WriteAllText(Path.Combine(Application.StartupPath, "085teachprobe.log"), log.ToString())
                Catch ex As Exception
                End Try
                Environment.Exit(0)
            End Sub
        End Class

        Partial Friend NotInheritable Class SisuFormWatch
            Public WatchTimer As System.Windows.Forms.Timer
            Public Owner As JeondamYearTimetableForm

            Public Sub New(other As SisuFormWatch)
                If other IsNot Nothing Then WatchTimer = other.WatchTimer
            End Sub

            ''' <summary>
            ''' Each tick of WatchTimer runs CheckSisuForm.
            ''' </summary>
            Friend Sub OnStartTimerTick(sender As Object, e As EventArgs)
                CheckSisuForm()
            End Sub
        End Class

    End Class

End Namespace
