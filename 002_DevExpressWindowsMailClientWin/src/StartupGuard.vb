Imports System.Runtime.InteropServices
Imports System.Threading

''' <summary>
''' 시작 경로 진단용 로그 + 이중 실행 자동 정리
''' (같은 프로그램이 이미 돌고 있는데 또 띄우면, 기존 창을 앞으로 가져오고 이번 실행은 끝냄.
'''  단, 인자 실행(홈 직행·시험 폼)으로 띄운 인스턴스는 정식 실행과 "다른 인스턴스"로 간주 — 정상이므로 건드리지 않음.
'''  시작이 너무 오래 걸려서 창 없이 붙어있는 먹통 인스턴스는 정리하고 재실행.)
''' 로그는 EXE 폴더의 startup.log 에 한 줄씩 기록
''' </summary>
Friend Module StartupGuard

#Region "로그"
    ''' <summary>
    ''' One line per call: timestamp, milliseconds since process start, then the message. Every
    ''' failure is swallowed so logging never stops startup.
    ''' </summary>
    Public Sub 시작로그(msg As String)
        Try
            Dim elapsed As Long = 0
            Try
                ' elapsed stays 0 when the start time cannot be read.
                elapsed = CLng((DateTime.Now - Process.GetCurrentProcess().StartTime).TotalMilliseconds)
            Catch
            End Try
            Dim logPath = IO.Path.Combine(AppContext.BaseDirectory, "startup.log")
            Try
                ' Once the log passes 200,000 bytes it is deleted and restarted, so it never
                ' grows past that.
                If IO.File.Exists(logPath) AndAlso New IO.FileInfo(logPath).Length > 200000 Then
                    IO.File.Delete(logPath)
                End If
            Catch
            End Try
            ' With the UTF-8 BOM encoding, the BOM is written only when the file is new, so
            ' appended lines carry no extra marks.
            IO.File.AppendAllText(logPath, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss.fff") & "  [+" & elapsed & "ms]  " & msg & Environment.NewLine,
                                  New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub
#End Region

#Region "창 앞으로 / 위치 복구 (Win32)"
    <DllImport("user32.dll")> Private Function SetForegroundWindow(h As IntPtr) As Boolean : End Function
    <DllImport("user32.dll")> Private Function ShowWindow(h As IntPtr, cmd As Integer) As Boolean : End Function
    <DllImport("user32.dll")> Private Function IsIconic(h As IntPtr) As Boolean : End Function

    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public L, T, R, B As Integer
    End Structure
    <DllImport("user32.dll")> Private Function GetWindowRect(h As IntPtr, ByRef r As RECT) As Boolean : End Function
    <DllImport("user32.dll")> Private Function SetWindowPos(h As IntPtr, after As IntPtr, x As Integer, y As Integer,
                                                            cx As Integer, cy As Integer, flags As UInteger) As Boolean : End Function
    Private Const SW_RESTORE As Integer = 9
    Private Const SWP_NOSIZE As UInteger = &H1UI
    Private Const SWP_NOZORDER As UInteger = &H4UI
#End Region

#Region "인자 실행 판별용 표시"
    ' 인자 실행으로 띄운 인스턴스를 정식 실행과 구별하기 위한 표시
    Private _argsMarker As EventWaitHandle

    Public Sub 인자실행표시()
        Try
            ' The name holds this process id in the Local namespace, so instances in the same
            ' session can test for it. Keeping the handle in a field keeps the named event
            ' alive for the life of the process.
            _argsMarker = New EventWaitHandle(False, EventResetMode.ManualReset,
                                              "Local\EasyEdu_ArgsRun_" & Process.GetCurrentProcess().Id)
        Catch
        End Try
    End Sub

    Private Function 인자실행인가(pid As Integer) As Boolean
        Dim h As EventWaitHandle = Nothing
        Try
            ' Opening succeeds only while the marking process still holds its handle. Only
            ' existence matters, so the handle is released at once.
            If EventWaitHandle.TryOpenExisting("Local\EasyEdu_ArgsRun_" & pid, h) Then
                h.Dispose()
                Return True
            End If
        Catch
        End Try
        Return False
    End Function
#End Region

    ''' <summary>
    ''' Order: skip self, skip other executables, skip argument-run instances. Then either bring
    ''' the window forward and exit, kill a hung instance and continue, or exit.
    ''' </summary>
    Public Sub 중복실행정리()
        Dim me_ = Process.GetCurrentProcess()
        Dim myPath = ""
        Try : myPath = me_.MainModule.FileName : Catch : End Try
        ' Processes are matched by name first and then by full path, so a same-named copy in
        ' another folder is ignored.
        Dim others() As Process = Process.GetProcessesByName(me_.ProcessName)
        For Each p In others
            Try
                If p.Id = me_.Id Then Continue For '                          자기 자신은 제외
                Dim samePath = False
                ' If the other path cannot be read, samePath stays False and that process is
                ' left alone.
                Try : samePath = String.Equals(p.MainModule.FileName, myPath, StringComparison.OrdinalIgnoreCase) : Catch : End Try
                If Not samePath Then Continue For '                           같은 프로그램이 아니면 건드리지 않음

                '  인자 실행(홈 직행·시험 폼)으로 띄운 인스턴스는
                '  경로가 같아도 "다른 실행"으로 인정 — 정식 실행 인스턴스가 있어도 정상이므로 건드리지 않음.
                If 인자실행인가(p.Id) Then
                    시작로그($"PID {p.Id} 는 인자 실행(홈 직행·시험 폼) → 정식 실행과 별개로 보고 건너뜀")
                    Continue For
                End If

                ' ── 창 찾아서 앞으로 ──
                Dim h As IntPtr = IntPtr.Zero
                Try
                    ' Refresh is needed because Process caches MainWindowHandle, and a stale
                    ' zero would send a live instance down the no-window branch.
                    p.Refresh()
                    h = p.MainWindowHandle
                Catch : End Try
                If h <> IntPtr.Zero Then
                    Try
                        If IsIconic(h) Then ShowWindow(h, SW_RESTORE)
                        ' ★ 위치 복구: 창이 화면 밖이면 주 모니터 가운데로 당김
                        Dim rr As RECT
                        If GetWindowRect(h, rr) Then
                            Dim wr = New Rectangle(rr.L, rr.T, rr.R - rr.L, rr.B - rr.T)
                            ' A window is moved only when it lies wholly outside every
                            ' monitor. Example: a 1920x1040 work area and an 800x600 window
                            ' give left+560, top+220. Max(0, …) pins an oversized window to
                            ' the top-left corner.
                            If Not wr.IntersectsWith(SystemInformation.VirtualScreen) Then
                                Dim wa = Screen.PrimaryScreen.WorkingArea
                                SetWindowPos(h, IntPtr.Zero,
                                             wa.Left + Math.Max(0, (wa.Width - wr.Width) \ 2),
                                             wa.Top + Math.Max(0, (wa.Height - wr.Height) \ 2),
                                             0, 0, SWP_NOZORDER Or SWP_NOSIZE)
                                시작로그($"이미 실행 중 PID {p.Id} 창이 화면 밖 {wr.ToString} → 주 모니터 가운데로")
                            End If
                        End If
                        ' SWP_NOSIZE makes the 0,0 size ignored, and SWP_NOZORDER keeps
                        ' stacking order. Failures while restoring still lead to the exit
                        ' below.
                        SetForegroundWindow(h)
                    Catch : End Try
                    시작로그($"이미 실행 중 PID {p.Id} '{p.MainWindowTitle}' → 앞으로 가져오고 이 실행은 끝냄")
                    Environment.Exit(0)

                Else
                    ' ── 창 핸들을 못 가져온 경우 ──
                    Dim up As Double = 0
                    Try : up = (DateTime.Now - p.StartTime).TotalSeconds : Catch : End Try
                    ' If the start time cannot be read, up stays 0, so the instance counts as
                    ' still starting and this run exits.
                    If up > 45 Then
                        ' 45초 넘게 창을 못 띄운 "먹통" 인스턴스 → 정리 후 이번 실행은 계속
                        시작로그($"이미 실행 중 PID {p.Id} 보이는 창 없음({CInt(up)}초) → 먹통으로 보고 정리")
                        ' After the kill, the loop goes on, waiting up to 3 seconds, and this
                        ' run continues starting.
                        Try : p.Kill() : p.WaitForExit(3000) : Catch : End Try
                    Else
                        ' 45초 이하 → 아직 시작 중인 정상 실행 → 이번 실행 종료
                        시작로그($"이미 실행 중 PID {p.Id} 아직 시작 중({CInt(up)}초) → 이 실행은 끝냄")
                        Environment.Exit(0)
                    End If
                End If
            Catch
            End Try
        Next
    End Sub
End Module
