' Checks on each call whether the owner's floating sisuForm is still usable, and repairs it. If
' the owner is disposed, it stops WatchTimer and returns. A hidden form is shown again and
' realigned. A missing, disposed, handle-less or undersized form is logged to 085sisu.log in the
' startup folder, rebuilt with CreateSisuFloatingForm and then refilled with UpdateHoursSummary. A
' healthy form is only realigned with the band. Each step sits in its own Try, and an outer Try
' swallows anything left, so no failure escapes the caller.
Imports System.IO

Namespace Forms

    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

        Partial Friend NotInheritable Class SisuFormWatch

            ' 시수표 창이 살아 있는지 점검하고, 무너졌으면 되살린다
            Friend Sub CheckSisuForm()
                Try
                    ' Once the owner is gone, stopping the timer ends all further checks.
                    If Owner.IsDisposed Then
                        WatchTimer.Stop()
                        Return
                    End If

                    ' An empty string means healthy; any text names the state that forces a
                    ' rebuild and goes into the log line.
                    Dim problem As String = ""
                    If Owner.sisuForm Is Nothing Then
                        problem = "Nothing"
                    ElseIf Owner.sisuForm.IsDisposed Then
                        problem = "Disposed"
                    ElseIf Not Owner.sisuForm.IsHandleCreated Then
                        problem = "핸들없음"
                    Else
                        ' A form that is only hidden is reshown instead of rebuilt. The Return
                        ' skips the size check and the first-check log for this call.
                        If Not Owner.sisuForm.Visible Then
                            Try
                                File.AppendAllText(Path.Combine(Application.StartupPath, "085sisu.log"), Date.Now.ToString("MM-dd HH:mm:ss ") & "시수표 숨김 — 다시 보임" & vbCrLf)
                            Catch
                            End Try
                            Try
                                Owner.sisuForm.Visible = True
                                Owner.sisuForm.BringToFront()
                            Catch
                            End Try
                            Try
                                Owner.PositionSisuOverBand()
                                Owner.SyncBandToSisu()
                            Catch
                            End Try
                            Return
                        End If
                        ' For example, a 50x300 form counts as collapsed because its width is
                        ' under 60, and its Size text is logged.
                        If Owner.sisuForm.Width < 60 OrElse Owner.sisuForm.Height < 40 Then problem = "크기 " & Owner.sisuForm.Size.ToString()
                    End If

                    If problem <> "" Then
                        Try
                            File.AppendAllText(Path.Combine(Application.StartupPath, "085sisu.log"), Date.Now.ToString("MM-dd HH:mm:ss ") & "시수표 무너짐(" & problem & ") — 되살림" & vbCrLf)
                        Catch
                        End Try
                        ' This rebuild has no Try of its own. If it throws, the outer Catch ends
                        ' the call and UpdateHoursSummary does not run.
                        Owner.CreateSisuFloatingForm()
                        Try
                            Owner.UpdateHoursSummary()
                        Catch
                        End Try
                    Else
                        Try
                            Owner.PositionSisuOverBand()
                        Catch
                        End Try
                        Try
                            Owner.SyncBandToSisu()
                        Catch
                        End Try
                        ' The flag lives on Owner, so the state line is written only on the first
                        ' healthy check.
                        If Not Owner._시수첫점검 Then
                            Owner._시수첫점검 = True
                            Try
                                File.AppendAllText(Path.Combine(Application.StartupPath, "085sisu.log"), Date.Now.ToString("MM-dd HH:mm:ss ") & "첫 점검 성함 — " & Owner.Sisu상태글() & vbCrLf)
                            Catch
                            End Try
                        End If
                    End If
                Catch
                End Try
            End Sub
        End Class

    End Class

End Namespace
