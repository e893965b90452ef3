' Runs the splash form on its own background STA thread with its own message loop so the caller
' keeps working. A close request may arrive before the form or its handle exists, so it is
' recorded under _sync and PostClose is tried both from CloseSplash and from HandleCreated,
' posting the fade-out at most once.
Imports System.Threading

''' <summary>
''' 스플래시를 별도 STA 스레드에서 띄워 메인 폼 로드를 막지 않는다.
''' </summary>
Public Module SplashScreen
    Private _thread As Thread
    Private _form As SplashForm
    Private ReadOnly _sync As New Object()
    Private _closeRequested As Boolean
    Private _closePosted As Boolean

    Public Sub ShowSplash()
        Try
            ' A second call while the splash thread is alive is ignored.
            If _thread IsNot Nothing AndAlso _thread.IsAlive Then Return
            SyncLock _sync
                ' Clearing both flags lets a later splash be closed again.
                _closeRequested = False
                _closePosted = False
            End SyncLock
            _thread = New Thread(AddressOf RunSplash)
            _thread.SetApartmentState(ApartmentState.STA)
            _thread.IsBackground = True
            _thread.Start()
        Catch
        End Try
    End Sub

    Public Sub CloseSplash()
        Try
            SyncLock _sync
                _closeRequested = True
                Dim frm = _form
                If frm Is Nothing OrElse frm.IsDisposed Then Return

                PostClose(frm)
            End SyncLock
        Catch
        End Try
    End Sub

    Private Sub PostClose(frm As SplashForm)
        SyncLock _sync
            ' BeginInvoke needs a window handle; without one the request stays pending until
            ' OnSplashHandleCreated retries.
            If _closeRequested AndAlso Not _closePosted AndAlso frm.IsHandleCreated Then
                _closePosted = True
                ' Runs the fade on the splash thread that owns the form without blocking the
                ' caller.
                frm.BeginInvoke(New MethodInvoker(Sub() frm.FadeOutAndClose()))
            End If
        End SyncLock
    End Sub

    Private Sub OnSplashHandleCreated(sender As Object, e As EventArgs)
        Try
            PostClose(DirectCast(sender, SplashForm))
        Catch
        End Try
    End Sub

    Private Sub RunSplash()
        Try
            _form = New SplashForm()
            AddHandler _form.HandleCreated, AddressOf OnSplashHandleCreated
            ' Blocks this thread in the splash's message loop until the form closes.
            Application.Run(_form)
        Catch
        End Try
    End Sub
End Module
