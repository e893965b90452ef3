' Defers validations and simulated UI actions onto the form's message loop, and schedules delayed
' checks through separate helper objects. Methods wrapped in BeginInvoke return at once, and their
' body runs on the UI thread after the current message is handled. Each timer starter builds a
' helper, mostly pointing its Host at this form, then attaches that helper's Tick handler to a new
' Timer and starts it. The helper keeps the timer, so when it stops depends on that helper's code.
' The remaining wrappers call existing handlers with Nothing and EventArgs.Empty, or pass a fixed
' mode string to TakeFromCompareView.
Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    ''' <summary>
    ''' BeginInvoke queues the check instead of running it inside the caller's handler, so it sees
    ''' the form state after the current event finishes. The same pattern is used by the next two
    ''' methods.
    ''' </summary>
    Private Sub RunComprehensiveSaveCheckDeferred()
        BeginInvoke(New MethodInvoker(Sub()
                                          Run종합저장검증()
                                      End Sub))
    End Sub

    Private Sub RunEventValidationDeferred()
        BeginInvoke(New MethodInvoker(Sub()
                                          Run행사학검증()
                                      End Sub))
    End Sub

    Private Sub RunUnfixTimeValidationDeferred()
        BeginInvoke(New MethodInvoker(Sub()
                                          Run고정해제검증()
                                      End Sub))
    End Sub

    ''' <summary>
    ''' The new-window handler is called exactly three times because the loop never exits early.
    ''' Each exception is swallowed, so later attempts still run, and the 8000 ms check timer starts
    ''' even if every attempt failed.
    ''' </summary>
    Private Sub StartNewWindowRetry()
        BeginInvoke(New MethodInvoker(Sub()
                                          ' This helper is built with Nothing and, unlike the
                                          ' other helpers, gets no Host assignment here.
                                          Dim scope As New DualTestLogger(Nothing)
                                          For i As Integer = 1 To 3
                                              Try
                                                  OnNewWindowClick(Nothing, EventArgs.Empty)
                                              Catch ex As Exception
                                              End Try
                                          Next
                                          scope.StateCheckTimer = New Timer() With {.Interval = 8000}
                                          AddHandler scope.StateCheckTimer.Tick, AddressOf scope.OnStateCheckTick
                                          scope.StateCheckTimer.Start()
                                      End Sub))
    End Sub

    ''' <summary>
    ''' Runs synchronously with no BeginInvoke. The Tick fires on the UI thread about 2000 ms after
    ''' the timer starts and keeps firing until the helper stops the timer.
    ''' </summary>
    Private Sub StartShortDelayTimer()
        Dim scope As New OutputButtonHandler(Nothing)
        scope.Host = Me
        scope.OutputCheckTimer = New Timer() With {.Interval = 2000}
        AddHandler scope.OutputCheckTimer.Tick, AddressOf scope.OnOutputCheckTick
        scope.OutputCheckTimer.Start()
    End Sub

    ''' <summary>
    ''' The button's state is logged before the click, so the log shows why a click may have had no
    ''' effect.
    ''' </summary>
    Private Sub ReportAnnualTimetableClick()
        BeginInvoke(New MethodInvoker(Sub()
                                          Dim scope As New AnnualTimetableScope(Nothing)
                                          scope.Log = New System.Text.StringBuilder()
                                          Try
                                              ' The parent name falls back to a fixed placeholder
                                              ' string when the button has no parent.
                                              scope.Log.AppendLine(String.Format("단추: Enabled={0} Visible={1} 크기={2} 부모={3}", btn연간시간표.Enabled, btn연간시간표.Visible, btn연간시간표.Size, If(btn연간시간표.Parent Is Nothing, "없음", btn연간시간표.Parent.Name)))
                                              ' InvokeOnClick raises the button's Click event
                                              ' directly. The button's Enabled and Visible state
                                              ' does not block it.
                                              InvokeOnClick(btn연간시간표, EventArgs.Empty)
                                          Catch ex As Exception
                                              ' The click exception goes into the same log. The
                                              ' 8000 ms dump timer below is then started whether
                                              ' or not the click threw.
                                              scope.Log.AppendLine("클릭 예외: " & ex.ToString())
                                          End Try
                                          scope.YearDumpTimer = New Timer() With {.Interval = 8000}
                                          AddHandler scope.YearDumpTimer.Tick, AddressOf scope.OnYearDumpTick
                                          scope.YearDumpTimer.Start()
                                      End Sub))
    End Sub

    Private Sub StartSevenSecondDelayTimer()
        Dim scope As New RowDumpTester(Nothing)
        scope.Host = Me
        scope.RowDumpTimer = New Timer() With {.Interval = 7000}
        AddHandler scope.RowDumpTimer.Tick, AddressOf scope.OnRowDumpTick
        scope.RowDumpTimer.Start()
    End Sub

    Private Sub StartSevenSecondFollowUpTimer()
        Dim scope As New JeungbaeTester(Nothing)
        scope.Host = Me
        scope.JeungbaeTimer = New Timer() With {.Interval = 7000}
        AddHandler scope.JeungbaeTimer.Tick, AddressOf scope.OnJeungbaeTick
        scope.JeungbaeTimer.Start()
    End Sub

    ''' <summary>
    ''' Any exception from removing the filter is discarded.
    ''' </summary>
    Private Sub RemoveMouseFilter()
        Try
            Application.RemoveMessageFilter(_마우스필터)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Same helper-and-timer pattern with a 6000 ms interval. The next three methods use 8000, 6000
    ''' and 7000 ms.
    ''' </summary>
    Private Sub StartSixSecondTimer()
        Dim scope As New EventSafeChecker(Nothing)
        scope.Host = Me
        scope.EventSafeTimer = New Timer() With {.Interval = 6000}
        AddHandler scope.EventSafeTimer.Tick, AddressOf scope.OnEventSafeTick
        scope.EventSafeTimer.Start()
    End Sub

    Private Sub StartEightSecondTimer()
        Dim scope As New EightSecondTimerScope(Nothing)
        scope.Host = Me
        scope.SampleSafeTimer = New Timer() With {.Interval = 8000}
        AddHandler scope.SampleSafeTimer.Tick, AddressOf scope.OnSampleSafeTick
        scope.SampleSafeTimer.Start()
    End Sub

    Private Sub StartSixSecondFollowUpTimer()
        Dim scope As New BlockRowChecker(Nothing)
        scope.Host = Me
        scope.BlockCheckTimer = New Timer() With {.Interval = 6000}
        AddHandler scope.BlockCheckTimer.Tick, AddressOf scope.OnBlockCheckTick
        scope.BlockCheckTimer.Start()
    End Sub

    Private Sub StartSevenSecondLateTimer()
        Dim scope As New RowMenuOpener(Nothing)
        scope.Host = Me
        scope.RowMenuTimer = New Timer() With {.Interval = 7000}
        AddHandler scope.RowMenuTimer.Tick, AddressOf scope.OnRowMenuTick
        scope.RowMenuTimer.Start()
    End Sub

    ''' <summary>
    ''' Deferred like the validations above, but through a FlushAction delegate instead of
    ''' MethodInvoker.
    ''' </summary>
    Private Sub RunSelfTestDeferred()
        BeginInvoke(New FlushAction(Sub()
                                        RunSelfTest()
                                    End Sub))
    End Sub

    ''' <summary>
    ''' These three wrappers differ only in the mode string they pass to TakeFromCompareView.
    ''' </summary>
    Private Sub TakeAllFromCompareView()
        TakeFromCompareView("모두")
    End Sub

    Private Sub TakeContentFromCompareView()
        TakeFromCompareView("내용만")
    End Sub

    Private Sub TakeRelatedAreaFromCompareView()
        TakeFromCompareView("관련영역만")
    End Sub

    ''' <summary>
    ''' The handler receives Nothing as the sender, so no source control is available to it. The
    ''' same applies to the delete, move and fixed-time wrappers below.
    ''' </summary>
    Private Sub InvokeInsertRow()
        OnInsertRow(Nothing, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Unlike the other wrappers, this one calls InsertRowBelow directly instead of going through
    ''' an event handler.
    ''' </summary>
    Private Sub InvokeInsertRowBelow()
        InsertRowBelow()
    End Sub

    Private Sub InvokeDeleteRow()
        OnDeleteRow(Nothing, EventArgs.Empty)
    End Sub

    Private Sub InvokeMoveUp()
        OnMoveUp(Nothing, EventArgs.Empty)
    End Sub

    Private Sub InvokeMoveDown()
        OnMoveDown(Nothing, EventArgs.Empty)
    End Sub

    Private Sub InvokeFixedTime()
        OnFixedTimeClick(Nothing, EventArgs.Empty)
    End Sub

End Class
End Namespace
