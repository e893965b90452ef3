' Holds callbacks for the year timetable form. Most of them hand their work to BeginInvoke, so it
' runs on the UI thread after the current event handler has returned. The Run…VerifyAndClose
' routines share one pattern: run a single check, append any exception text to that check's own
' log file in the application base directory, and then close the form in a Finally block.
' CheckSisuFormHealth inspects sisuForm and does one of three things: shows it again if it is
' hidden, recreates it if it is missing or collapsed, or otherwise realigns it with the band. The
' remaining members are thin forwarders to grid and band helpers.
Namespace Forms
Partial Class YearTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Calls HideRestoreArrows directly and synchronously, unlike the deferred callbacks below.
    ''' </summary>
    Private Sub RunHideRestoreArrows()
        HideRestoreArrows()
    End Sub

    Private Sub CheckSisuTableAfterLoad()
        ' BeginInvoke queues the call on the form's message loop, so 시수표진단 runs with the literal
        ' "뜬직후" only after the caller's current event has finished.
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             시수표진단("뜬직후")
                                         End Sub))
    End Sub

    Private Sub MaximizeAndPositionSisu()
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             ' Maximizing and positioning sit in separate Try
                                             ' blocks, so a failure to maximize still lets
                                             ' PositionSisuDefault run; both errors are swallowed
                                             ' silently.
                                             Try
                                                 Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
                                             Catch
                                             End Try
                                             Try
                                                 ' Runs after the window state has changed, so
                                                 ' positioning works from the maximized window rather
                                                 ' than its earlier size.
                                                 PositionSisuDefault()
                                             Catch
                                             End Try
                                         End Sub))
    End Sub

    Private Sub PromptFitLabels()
        ' Deferred with BeginInvoke so that Ask창체표기맞춤 (which may show a prompt) starts only after
        ' the caller's event has completed.
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Ask창체표기맞춤()
                                         End Sub))
    End Sub

    Private Sub RunSisuAutoFit()
        ' RunAiSisuFit is queued rather than called directly, so it does not run inside the
        ' caller's event.
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             RunAiSisuFit()
                                         End Sub))
    End Sub

    Private Sub WriteSnapshotAndEnterRestore()
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             ' The snapshot's own Try keeps a failed
                                             ' WriteYearSnapshot from blocking EnterRestoreView.
                                             Try : WriteYearSnapshot() : Catch : End Try   ' 연도 상태 남기기
                                             EnterRestoreView(0)   ' 뜰 때 현재 상태로 시작
                                         End Sub))
    End Sub

    Private Sub RunChangcheVerifyAndClose()   ' 창체 검증
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             ' The outer Try exists only for its Finally: the form
                                             ' closes whether the check succeeds, throws, or the
                                             ' log write itself fails.
                                             Try
                                                 Try
                                                     RunChangTestForVerify()
                                                 Catch ex As Exception
                                                     Try
                                                         ' AppendAllText creates changche_verify.log if it is
                                                         ' missing and adds to it otherwise, so exceptions
                                                         ' from repeated runs accumulate. A failure to write
                                                         ' the log is swallowed.
                                                         System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "changche_verify.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    Private Sub RunFullSortVerifyAndClose()   ' 전체 정렬 검증
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Try
                                                 Try
                                                     ' DumpMarchForVerify runs only if RunFullSort(False)
                                                     ' returns without throwing; a sort exception skips
                                                     ' the dump and goes straight to logging.
                                                     RunFullSort(False)
                                                     DumpMarchForVerify()
                                                 Catch ex As Exception
                                                     Try
                                                         System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "fullsort_verify.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    Private Sub RunBsjToggleVerifyAndClose()
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Try
                                                 Try
                                                     ' Same pattern as above, logging to bsjtoggle.log.
                                                     RunBsjToggleVerify()
                                                 Catch ex As Exception
                                                     Try
                                                         System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "bsjtoggle.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    Private Sub RunSemFilterVerifyAndClose()   ' 학기 필터 검증
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Try
                                                 Try
                                                     ' Same pattern, logging to semfilter.log.
                                                     RunSemFilterVerify()
                                                 Catch ex As Exception
                                                     Try
                                                         System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "semfilter.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    Private Sub RunBigoVerifyAndClose()   ' 비고 검증
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Try
                                                 Try
                                                     ' Same pattern, logging to bigotest.log.
                                                     RunBigoVerify()
                                                 Catch ex As Exception
                                                     Try
                                                         System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "bigotest.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    Private Sub RunSisuFlowVerifyAndClose()   ' 시수 흐름 검증
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Try
                                                 Try
                                                     ' Same pattern, logging to sisuflow.log.
                                                     RunSisuFlowVerify()
                                                 Catch ex As Exception
                                                     Try
                                                         System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "sisuflow.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    Private Sub RunSpecialDutyVerifyAndClose()   ' 전담시간적용 검증
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Try
                                                 Try
                                                     ' Works on whichever sheet of Spread is active when
                                                     ' the queued call runs.
                                                     Dim sh = Spread.ActiveSheet
                                                     Apply전담Cells(sh)
                                                     ' ApplyCellStyles follows Apply전담Cells so that the
                                                     ' styles reflect the cells just applied, before the
                                                     ' summary reads them.
                                                     ApplyCellStyles()
                                                     ' 연두 starts at 0 and is the value written into the
                                                     ' header. The log therefore shows 0 unless
                                                     ' Build전담적용요약 changes it through its parameter.
                                                     Dim 연두 As Integer = 0
                                                     Dim 표 = Build전담적용요약(sh, 연두)
                                                     ' On success the whole file is overwritten
                                                     ' (WriteAllText with a UTF-8 BOM), so an exception
                                                     ' entry from an earlier run is replaced. The header
                                                     ' carries the grade thak, class tban, a timestamp
                                                     ' and btnSpecial.Text, followed by a blank line and
                                                     ' then the summary table.
                                                     System.IO.File.WriteAllText(
                                                         System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "jeondamapply.log"),
                                                         $"=== 전담시간적용 검증 {thak}학년 {tban}반 {DateTime.Now:yyyy-MM-dd HH:mm:ss} ===" _
                                                         & Chr(13) & Chr(10) _
                                                         & $"단추 글자 = '{btnSpecial.Text}' · 연두 칸 = {연두}" _
                                                         & Chr(13) & Chr(10) & Chr(13) & Chr(10) & 표,
                                                         New System.Text.UTF8Encoding(True))
                                                 Catch ex As Exception
                                                     Try
                                                         ' Only the exception path appends to
                                                         ' jeondamapply.log.
                                                         System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "jeondamapply.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    Private Sub RunSpecialCellVerifyAndClose()   ' 전담칸 검증
        Me.BeginInvoke(New MethodInvoker(Sub()
                                             Try
                                                 Try
                                                     ' Unlike the other checks, Run전담칸검증 receives the log
                                                     ' path and writes the file itself. An exception is
                                                     ' appended to that same file.
                                                     Run전담칸검증(
                                                         System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "jeondamcell.log"))
                                                 Catch ex As Exception
                                                     Try
                                                         System.IO.File.AppendAllText(
                                                             System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "jeondamcell.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 End Try
                                             Finally
                                                 Me.Close()
                                             End Try
                                         End Sub))
    End Sub

    ''' <summary>
    ''' Forwarder with no extra logic.
    ''' </summary>
    Private Sub RefreshRoomNotes()
        ApplyRoomNotesToGrid()
    End Sub

    Private Sub RefreshAssignedRoomGrid()
        Apply배정특별실ToGrid()
    End Sub

    ''' <summary>
    ''' Passes True to 칸복사하기; CopyCellsSecondary is the same call with False.
    ''' </summary>
    Private Sub CopyCellsPrimary()
        칸복사하기(True)
    End Sub

    Private Sub CopyCellsSecondary()
        칸복사하기(False)
    End Sub

    ''' <summary>
    ''' Forwarder to 칸붙이기하기.
    ''' </summary>
    Private Sub PasteCells()
        칸붙이기하기()
    End Sub

    ''' <summary>
    ''' Forwarder to 칸지우기하기.
    ''' </summary>
    Private Sub ClearCells()
        칸지우기하기()
    End Sub

    Private Sub PositionAndSyncSisuBand()
        ' Positions the window first and syncs the band afterwards, which is the same order
        ' CheckSisuFormHealth uses.
        PositionSisuOverBand() : SyncBandToSisu()
    End Sub

    Private Sub SyncBandWithSisu()
        SyncBandToSisu()
    End Sub

    Private Sub RepositionSisuOverBand()
        PositionSisuOverBand()
    End Sub

    Private Sub CheckSisuFormHealth()   ' 시수창 상태 점검
        ' The outer Try/Catch swallows every error, so a failed check never propagates to its
        ' caller.
        Try
            ' Once this form is disposed, _시수보루타이머 is stopped, so the check stops repeating
            ' against a dead form.
            If Me.IsDisposed Then
                _시수보루타이머.Stop()
                Exit Sub
            End If
            ' When SisuFormClosedPref returns True, nothing is checked or revived.
            If SisuFormClosedPref() Then Exit Sub

            ' An empty 무너진이유 means healthy. The checks are ordered so that each later test touches
            ' sisuForm only after it is known to exist, to be undisposed and to have a handle.
            Dim 무너진이유 As String = ""
            If sisuForm Is Nothing Then
                무너진이유 = "Nothing"
            ElseIf sisuForm.IsDisposed Then
                무너진이유 = "Disposed"
            ElseIf Not sisuForm.IsHandleCreated Then
                무너진이유 = "핸들없음"
            ElseIf Not sisuForm.Visible Then
                ' 숨겨진 것이면 다시 보여 제자리에 놓는다
                Try
                    ' The hidden case logs to 120sisu.log under StartupPath, which is not the
                    ' BaseDirectory used by the verification logs.
                    System.IO.File.AppendAllText(
                        System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "120sisu.log"),
                        DateTime.Now.ToString("MM-dd HH:mm:ss ") & "시수창 숨김 — 다시 보임" & vbCrLf)
                Catch
                End Try
                ' The window is shown and brought to the front before it is repositioned, so the
                ' position is applied to a visible window.
                Try
                    Me.sisuForm.Visible = True
                    Me.sisuForm.BringToFront()
                Catch
                End Try
                Try : PositionSisuOverBand() : SyncBandToSisu() : Catch : End Try
                ' Leaves early, so a merely hidden window is never recreated.
                Exit Sub
            ElseIf sisuForm.Width < 60 OrElse sisuForm.Height < 40 Then
                무너진이유 = "크기 " & sisuForm.Size.ToString()
            End If

            ' For example, a 50×300 window fails the Width < 60 test. 무너진이유 becomes "크기 {Width=50,
            ' Height=300}", and the window is recreated.
            If 무너진이유 <> "" Then
                ' 시수창이 무너져 있으면 되살린다
                Try
                    System.IO.File.AppendAllText(
                        System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "120sisu.log"),
                        DateTime.Now.ToString("MM-dd HH:mm:ss ") & "시수창 무너짐(" & 무너진이유 & ") — 되살림" & vbCrLf)
                Catch
                End Try
                ' Whatever broke, the window is rebuilt, and UpdateHoursSummary(False) refills it.
                ' A failure in the refill is swallowed, but a failure in the rebuild falls through
                ' to the outer Catch.
                CreateSisuFloatingForm()
                Try : UpdateHoursSummary(False) : Catch : End Try
            Else
                ' On the healthy path each call realigns the window and the band, each in its own
                ' Try, so a positioning error still lets the sync run.
                Try : PositionSisuOverBand() : Catch : End Try
                Try : SyncBandToSisu() : Catch : End Try
                ' _시수첫점검 is set here and never cleared in this code, so the healthy bounds are
                ' logged only once for this form instance.
                If Not Me._시수첫점검 Then
                    Me._시수첫점검 = True
                    Try
                        System.IO.File.AppendAllText(
                            System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "120sisu.log"),
                            DateTime.Now.ToString("MM-dd HH:mm:ss ") & "첫 점검 성함 — " & sisuForm.Bounds.ToString() & vbCrLf)
                    Catch
                    End Try
                End If
            End If
        Catch
        End Try
    End Sub

    Private Function GetCellCenter(p As Point) As Point
        ' The row p.Y is passed first and the column p.X second.
        Dim r = 셀사각(p.Y, p.X)
        ' Integer division gives the centre. For example, a rectangle at (100, 40) sized 65×21
        ' yields (100 + 32, 40 + 10) = (132, 50).
        Return New Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)
    End Function

End Class
End Namespace
