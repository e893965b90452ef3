' In test mode, remembers the foreground window at Arm and, when the app first goes idle, hands
' the foreground back to it if a window of this process took it. A timer repeats the check twice
' more at 700 ms intervals, then disposes itself. GiveBack briefly attaches this thread's input to
' the foreground window's thread, since Windows often refuses SetForegroundWindow from a thread
' without input focus.
Imports System.Runtime.InteropServices
Imports System.Windows.Forms

''' <summary>
''' 시험모드로 띄운 창이 포커스를 가로채지 않게 한다.
''' 시험 창이 처음 그려지는 순간(Idle 한 번)에 포커스를 직전 창으로 돌려준다.
''' </summary>
Friend Module TestFocusGuard
    <DllImport("user32.dll")> Private Function GetForegroundWindow() As IntPtr : End Function
    <DllImport("user32.dll")> Private Function SetForegroundWindow(h As IntPtr) As Boolean : End Function
    <DllImport("user32.dll")> Private Function GetWindowThreadProcessId(h As IntPtr, ByRef pid As UInteger) As UInteger : End Function
    <DllImport("user32.dll")> Private Function AttachThreadInput(idAttach As UInteger, idAttachTo As UInteger, fAttach As Boolean) As Boolean : End Function
    <DllImport("kernel32.dll")> Private Function GetCurrentThreadId() As UInteger : End Function

    ''' <summary>
    ''' Shared by Arm and every GiveBack; zero means there is nothing to return to.
    ''' </summary>
    Private prevFg As IntPtr = IntPtr.Zero

    Public Sub Arm()
        prevFg = GetForegroundWindow()
        If prevFg = IntPtr.Zero Then Return
        ' The handler removes itself on its first call, so the initial give-back runs once per
        ' Arm.
        AddHandler Application.Idle, AddressOf OnFirstIdle
    End Sub

    Private Sub OnFirstIdle(sender As Object, e As EventArgs)
        RemoveHandler Application.Idle, AddressOf OnFirstIdle
        GiveBack()

        ' 창이 만들어지며 포커스를 한 번 더 가져가는 경우를 대비해 0.7초 간격으로 2번 더 확인
        Dim cnt = 0
        ' This timer ticks on the UI thread; with cnt counting ticks, the extra checks run at
        ' about 0.7 s and 1.4 s.
        Dim t As New Timer With {.Interval = 700}
        AddHandler t.Tick, Sub()
                               cnt += 1
                               GiveBack()
                               If cnt >= 2 Then
                                   t.Stop()
                                   t.Dispose()
                               End If
                           End Sub
        t.Start()
    End Sub

    Private Sub GiveBack()
        Try
            If prevFg = IntPtr.Zero Then Return
            Dim fg = GetForegroundWindow()
            If fg = prevFg Then Return
            Dim pid As UInteger = 0
            ' pid is filled through ByRef; the returned thread id is the one input gets attached
            ' to.
            Dim fgThread = GetWindowThreadProcessId(fg, pid)
            If CInt(pid) <> Process.GetCurrentProcess().Id Then Return ' 이 프로세스의 창이 아니면 손대지 않음
            Dim myThread = GetCurrentThreadId()
            ' Attach and detach around the single SetForegroundWindow call so the two threads
            ' share input state only for that moment.
            AttachThreadInput(myThread, fgThread, True)
            SetForegroundWindow(prevFg)
            AttachThreadInput(myThread, fgThread, False)
        Catch
        End Try
    End Sub
End Module
