' Nested helper classes of StartForm hold the state for deferred UI work driven by WinForms timers
' and BeginInvoke. They cover a roster comparison log, a pass-existence fetch that is marshalled
' back to the form and retried, a delayed window close, a fade-in, startup timers, an automatic
' register click, and a startup chain of StartupContext, WindowReadyPoller and StartupPresenter.
' The one-shot handlers stop and dispose their own timer before acting, so each runs once. The
' fade and poll timers keep ticking until their condition is met.
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class StartForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class HakbanItemLoader
        ''' <summary>
        ''' Read by WriteRosterCheckLog, where a Nothing list throws inside the Try, so no log is
        ''' written.
        ''' </summary>
        Public ClassIds As List(Of String)

        ''' <summary>
        ''' Copies the reference, so both loaders share one list, and a Nothing source leaves
        ''' ClassIds as Nothing.
        ''' </summary>
        Public Sub New(other As HakbanItemLoader)
            If other IsNot Nothing Then ClassIds = other.ClassIds
        End Sub

        ''' <summary>
        ''' 자동 동기화 후 "내 반" 콤보(=내 로컬 DB 명부)에, 서버 명부에는 없고
        ''' JSON/webview 에서 들어온 반을 검사해 tmp\roster_check.log 로 남긴다.
        ''' </summary>
        Friend Sub WriteRosterCheckLog()
            Try
                Dim serverIds As System.Collections.Generic.HashSet(Of String) = DevExpress.WindowsMailClient.Win.Services.RosterLocalSync.서버명부아이디()
                Dim sb As New System.Text.StringBuilder()
                sb.AppendLine(System.DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  콤보(내 DB) " & CStr(ClassIds.Count) & "개: " & String.Join(", ", ClassIds))
                ' A Nothing set means the server roster could not be read, so only the combo line
                ' and a skip note are written.
                If serverIds Is Nothing Then
                    sb.AppendLine("서버 명부: 못 읽음(확인 생략)")
                Else
                    Dim jsonOnly As New System.Collections.Generic.List(Of String)()
                    For Each b As String In ClassIds
                        ' Entries containing "[" are never compared or reported. Example: ClassIds
                        ' {"1-1","1-2","[x]"} against server {"1-1"} gives jsonOnly {"1-2"}.
                        If b.Contains("[") Then Continue For
                        If Not serverIds.Contains(b) Then jsonOnly.Add(b)
                    Next
                    sb.AppendLine("서버 명부 " & CStr(serverIds.Count) & "개: " & String.Join(", ", serverIds))
                    sb.AppendLine("서버 명부에 없는 반: " & If(jsonOnly.Count = 0, "없음", String.Join(", ", jsonOnly)))
                End If
                Dim logDir As String = System.IO.Path.Combine(Application.StartupPath, "tmp")
                System.IO.Directory.CreateDirectory(logDir)
                ' Each run overwrites the previous log, written as UTF-8 with a BOM. Any failure,
                ' including a missing directory permission, is swallowed so the caller is never
                ' interrupted.
                System.IO.File.WriteAllText(System.IO.Path.Combine(logDir, "roster_check.log"), sb.ToString(), New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class PassExistsChecker
        Public ClassId As String
        Public OwnerForm As StartForm

        ''' <summary>
        ''' A Status of -1 marks a failed fetch when WebPassExists throws. The result is always
        ''' handed to the form's UI thread through BeginInvoke rather than applied here.
        ''' </summary>
        Friend Sub FetchPassExists()
            Dim result As New PassExistsUpdate()
            result.Checker = Me
            result.Status = -1
            Try
                result.Status = OwnerForm.WebPassExists(ClassId)
            Catch
            End Try
            Try
                OwnerForm.BeginInvoke(New UiCallback(AddressOf result.ApplyFetchResult))
            Catch
                ' The callback will never run, so the fetching flag is cleared here instead, or it
                ' would stay set.
                OwnerForm.passUiFetching = False
            End Try
        End Sub
    End Class

    Friend NotInheritable Class PassExistsUpdate
        Public Status As Integer
        Public Checker As PassExistsChecker

        ''' <summary>
        ''' Runs on the UI thread, and passUiFetching is cleared first in every case. A success is
        ''' cached per class and resets the form-wide retry count. A failure schedules a 4000 ms
        ''' retry only while fewer than three retries have been made, so three failures in a row
        ''' raise the count from 0 to 3, and the next failure schedules nothing until a success
        ''' resets it.
        ''' </summary>
        Friend Sub ApplyFetchResult()
            Checker.OwnerForm.passUiFetching = False
            If Status >= 0 Then
                Checker.OwnerForm.passExistsCache(Checker.ClassId) = Status
                Checker.OwnerForm.passRetryCount = 0
            ElseIf Checker.OwnerForm.passRetryCount < 3 Then
                Dim scheduler As New PassRetryScheduler()
                scheduler.Result = Me
                Checker.OwnerForm.passRetryCount += 1
                scheduler.RetryTimer = New System.Windows.Forms.Timer() With {.Interval = 4000}
                AddHandler scheduler.RetryTimer.Tick, AddressOf scheduler.OnRetryTick
                scheduler.RetryTimer.Start()
            End If
            ' For the currently selected class the UI is drawn directly from this result, with a
            ' failure shown as 0. Otherwise UpdatePassUI is called.
            If Checker.OwnerForm.현재학반ID() = Checker.ClassId Then
                Checker.OwnerForm.UpdatePassUICore(If(Status < 0, 0, Status))
            Else
                Checker.OwnerForm.UpdatePassUI()
            End If
        End Sub
    End Class

    Friend NotInheritable Class PassRetryScheduler
        Public RetryTimer As System.Windows.Forms.Timer
        Public Result As PassExistsUpdate

        Friend Sub OnRetryTick(sender As Object, e As EventArgs)
            RefreshAfterRetry()
        End Sub

        ''' <summary>
        ''' One-shot. A refetch happens only if the form is alive, the class is still current, and
        ''' no status was cached during the 4 s wait.
        ''' </summary>
        Friend Sub RefreshAfterRetry()
            RetryTimer.Stop()
            RetryTimer.Dispose()
            If Not Result.Checker.OwnerForm.IsDisposed AndAlso Result.Checker.OwnerForm.현재학반ID() = Result.Checker.ClassId AndAlso Not Result.Checker.OwnerForm.passExistsCache.ContainsKey(Result.Checker.ClassId) Then
                Result.Checker.OwnerForm.RefreshPassExistsAsync(Result.Checker.ClassId)
            End If
        End Sub
    End Class

    Friend NotInheritable Class WindowCloseTimer
        Public CloseTimer As System.Windows.Forms.Timer
        Public Holder As WindowHolder

        Friend Sub OnCloseTick(sender As Object, e As EventArgs)
            CloseWindow()
        End Sub

        ''' <summary>
        ''' One-shot. Errors from closing, such as an already closed window, are ignored.
        ''' </summary>
        Friend Sub CloseWindow()
            CloseTimer.Stop()
            CloseTimer.Dispose()
            Try
                Holder.Window.Close()
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class WindowHolder
        ''' <summary>
        ''' CloseWindow reads this field at tick time, so it closes whatever window is stored when
        ''' the timer fires.
        ''' </summary>
        Public Window As form_user
    End Class

    Friend NotInheritable Class FadeInState
        Public FadeTimer As System.Windows.Forms.Timer
        Public OwnerForm As StartForm

        Friend Sub OnFadeTick(sender As Object, e As EventArgs)
            StepFadeIn()
        End Sub

        ''' <summary>
        ''' Each tick adds 0.16, capped at 1.0. From 0 that gives 0.16, 0.32, 0.48, 0.64, 0.80, 0.96
        ''' and then 1.0, and the tick after reaching 1.0 stops the timer and closes the splash.
        ''' </summary>
        Friend Sub StepFadeIn()
            Try
                If OwnerForm.IsDisposed OrElse OwnerForm.Opacity >= 1.0 Then
                    FadeTimer.Stop()
                    FadeTimer.Dispose()
                    Try
                        SplashScreen.CloseSplash()
                    Catch
                    End Try
                    Return
                End If
                OwnerForm.Opacity = Math.Min(1.0, OwnerForm.Opacity + 0.16)
            Catch
                ' On any error the timer stops but the splash is left for other code to close.
                FadeTimer.Stop()
                FadeTimer.Dispose()
            End Try
        End Sub
    End Class

    Friend NotInheritable Class ShownTimerState
        Public StartFadeTimer As System.Windows.Forms.Timer
        Public ShowTimer As System.Windows.Forms.Timer
        Public OwnerForm As StartForm

        Friend Sub OnStartFadeTick(sender As Object, e As EventArgs)
            BeginFadeIn()
        End Sub

        ''' <summary>
        ''' One-shot hand-off to the form's FadeInStart.
        ''' </summary>
        Friend Sub BeginFadeIn()
            StartFadeTimer.Stop()
            StartFadeTimer.Dispose()
            OwnerForm.FadeInStart()
        End Sub

        Friend Sub OnShowTick(sender As Object, e As EventArgs)
            FinishStartup()
        End Sub

        ''' <summary>
        ''' Forces full opacity and closes the splash whatever stage the fade has reached, so it
        ''' also ends a fade that is still running.
        ''' </summary>
        Friend Sub FinishStartup()
            ShowTimer.Stop()
            ShowTimer.Dispose()
            Try
                If Not OwnerForm.IsDisposed Then OwnerForm.Opacity = 1.0
            Catch
            End Try
            Try
                SplashScreen.CloseSplash()
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class AutoRegisterTrigger
        Public Timer As System.Windows.Forms.Timer
        Public OwnerForm As StartForm

        Friend Sub OnTick(sender As Object, e As EventArgs)
            InvokeRegisterClick()
        End Sub

        ''' <summary>
        ''' The timer is stopped first so the click handler runs only once. The call is bracketed by
        ''' two 시험로그 entries.
        ''' </summary>
        Friend Sub InvokeRegisterClick()
            Timer.Stop()
            Timer.Dispose()
            OwnerForm.시험로그("btnRegister_Click 직접 호출")
            OwnerForm.btnRegister_Click(OwnerForm.btnRegister, EventArgs.Empty)
            OwnerForm.시험로그("호출 복귀")
        End Sub
    End Class

    Friend NotInheritable Class WindowReadyPoller
        Public Attempts As Integer
        Public PollTimer As System.Windows.Forms.Timer
        Public Holder As StartupContext

        Friend Sub OnPollTick(sender As Object, e As EventArgs)
            PollWindowReady()
        End Sub

        ''' <summary>
        ''' Each 150 ms tick waits while the form is not fully opaque, for up to 30 attempts (about
        ''' 4.5 s). It then forces opacity, closes the splash and schedules the presenter 400 ms
        ''' later. A presenter object is built on every tick but used only on the final one.
        ''' </summary>
        Friend Sub PollWindowReady()
            Dim presenter As New StartupPresenter()
            presenter.Poller = Me
            Attempts += 1
            If Holder.Owner.IsDisposed Then
                PollTimer.Stop()
                PollTimer.Dispose()
            Else
                If Holder.Owner.Opacity < 1.0 AndAlso Attempts < 30 Then Return
                PollTimer.Stop()
                PollTimer.Dispose()
                Try
                    Holder.Owner.Opacity = 1.0
                Catch
                End Try
                Try
                    SplashScreen.CloseSplash()
                Catch
                End Try
                presenter.PresentTimer = New System.Windows.Forms.Timer() With {.Interval = 400}
                AddHandler presenter.PresentTimer.Tick, AddressOf presenter.OnPresentTick
                presenter.PresentTimer.Start()
            End If
        End Sub
    End Class

    Friend NotInheritable Class StartupPresenter
        Public PresentTimer As System.Windows.Forms.Timer
        Public Poller As WindowReadyPoller

        Friend Sub OnPresentTick(sender As Object, e As EventArgs)
            PresentStartupWindow()
        End Sub

        Friend Sub PresentStartupWindow()
            PresentTimer.Stop()
            PresentTimer.Dispose()
            ' The form may have been disposed during the 400 ms delay.
            If Poller.Holder.Owner.IsDisposed Then Return
            Try
                Poller.Holder.Owner.Activate()
            Catch
            End Try
            Try
                ' Failures are logged through LogErr instead of propagating out of the timer tick.
                UpdateService.PresentStartup(Poller.Holder.Update)
            Catch ex As Exception
                Poller.Holder.Owner.LogErr("PresentStartup", ex)
            End Try
        End Sub
    End Class

    Friend NotInheritable Class StartupContext
        Public Update As UpdateService.UpdateInfo
        Public Owner As StartForm

        ''' <summary>
        ''' Starts the chain from context to poller to presenter. The poller keeps this context so
        ''' later steps can reach Owner and Update.
        ''' </summary>
        Friend Sub StartPolling()
            Dim poller As New WindowReadyPoller()
            poller.Holder = Me
            poller.PollTimer = New System.Windows.Forms.Timer() With {.Interval = 150}
            poller.Attempts = 0
            AddHandler poller.PollTimer.Tick, AddressOf poller.OnPollTick
            poller.PollTimer.Start()
        End Sub
    End Class

End Class
End Namespace
