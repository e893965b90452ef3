Namespace Forms

    ''' <summary>
    ''' 화면캡처 모드(EASYEDU_CAPTURE=1) 창 배치. 이거 켜면 첫 창을 주화면에 최대화로 띄움.
    ''' </summary>
    Friend Module EduCapture

        ''' <summary>
        ''' Module-wide and never reset, so capture layout applies only to the first window shown in
        ''' the process.
        ''' </summary>
        Private captureUsed As Boolean = False

        '' 홈폼(앱 뼈대 HomeForm) 참조 — 앵커·작업모니터 계산용.
        Public 홈폼 As Form = Nothing

        ''' 캡처 모드일 때 첫 창을 주화면으로 옮긴 뒤 최대화하고 맨 앞에 고정.
        Public Sub ApplyCaptureLayout(f As Form)
            If Environment.GetEnvironmentVariable("EASYEDU_CAPTURE") <> "1" Then Return
            If captureUsed Then Return  '' 첫 창에만 적용 - 나머지는 자기 크기·위치 유지
            captureUsed = True
            Try
                ' Size.Empty removes both limits, so a minimum or maximum size cannot stop the
                ' window from filling the screen.
                f.MinimumSize = Size.Empty   '' 스킨 최소크기 무력화
                f.MaximumSize = Size.Empty
                Dim scrn = Screen.PrimaryScreen
                If scrn IsNot Nothing Then
                    '' 창을 먼저 주화면으로 이동 — 최대화가 주화면 기준이 되도록
                    f.WindowState = FormWindowState.Normal
                    f.StartPosition = FormStartPosition.Manual
                    f.Location = New Point(scrn.WorkingArea.X + 20, scrn.WorkingArea.Y + 20)
                End If
                f.WindowState = FormWindowState.Maximized   '' 이제 주화면서 최대화
                f.TopMost = True   '' 전면 유지 - 최대화 후 지정
                f.Refresh()
            Catch
            End Try
        End Sub

        ''' 일반실행 시: 창위치가 작업모니터 밖(유령 좌표)이면 작업모니터 중앙으로 보정
        Public Sub EnsureOnPrimaryMonitor(f As Form)
            ' Capture and side-monitor modes place windows themselves and are applied first in
            ' OnShown, so this returns early rather than undo them.
            If Environment.GetEnvironmentVariable("EASYEDU_CAPTURE") = "1" Then Return
            If Environment.GetEnvironmentVariable("EASYEDU_DEVSIDE") = "1" Then Return   '' 듀얼모니터 개발격리 - 사이드모니터 배치를 유지
            Try
                Dim scr = 작업모니터()   '' 홈폼과 같은 모니터서 열림
                Dim wa = scr.WorkingArea
                If f.WindowState = FormWindowState.Maximized Then
                    '' 최대화 창이 다른 모니터에 있으면 작업모니터로 옮겨 다시 최대화
                    If Screen.FromControl(f).DeviceName <> scr.DeviceName Then
                        f.WindowState = FormWindowState.Normal
                        f.StartPosition = FormStartPosition.Manual
                        f.Location = New Point(wa.X + 40, wa.Y + 40)
                        f.WindowState = FormWindowState.Maximized
                    End If
                Else
                    ' The window moves only when its centre leaves the working area. For example,
                    ' an 800x600 window at (-2000,100) has its centre at (-1600,400).
                    Dim conceptCenter As New Point(f.Left + f.Width \ 2, f.Top + f.Height \ 2)
                    If Not wa.Contains(conceptCenter) Then
                        ' The window is shrunk to fit, then centred. For example, in a 1920x1040
                        ' area at (0,0), an 800x600 window lands at (560,220).
                        Dim w = Math.Min(f.Width, wa.Width)
                        Dim h = Math.Min(f.Height, wa.Height)
                        f.StartPosition = FormStartPosition.Manual
                        f.SetBounds(wa.X + (wa.Width - w) \ 2, wa.Y + (wa.Height - h) \ 2, w, h)
                    End If
                End If
            Catch
            End Try
        End Sub

        Public Function 주화면가운데(sz As Size) As Rectangle
            Dim wa = Screen.PrimaryScreen.WorkingArea
            ' Each side is at least 200 and at most the working area. For example, 100x900 on
            ' 1920x1040 gives a 200x900 rectangle at (860,70).
            Dim w = Math.Min(Math.Max(sz.Width, 200), wa.Width)
            Dim h = Math.Min(Math.Max(sz.Height, 200), wa.Height)
            Return New Rectangle(wa.X + (wa.Width - w) \ 2, wa.Y + (wa.Height - h) \ 2, w, h)
        End Function

        ''' 저장된 창위치/크기와 겹치는 모니터 — 프로그램 시작에 쓰임. 없거나 유령좌표면 주화면
        Public Function 시작모니터() As Screen
            Try
                Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\MibeVia\EasyeduTogether")
                    If k IsNot Nothing Then
                        Dim w = ToInt(k.GetValue("창너비")), h = ToInt(k.GetValue("창높이"))
                        ' Missing or non-numeric values read as 0, so a saved size under 300
                        ' counts as no saved position.
                        If w >= 300 AndAlso h >= 300 Then
                            Dim r As New Rectangle(ToInt(k.GetValue("창X")), ToInt(k.GetValue("창Y")), w, h)
                            For Each scr In Screen.AllScreens
                                If scr.Bounds.IntersectsWith(r) Then
                                    ' The first screen that overlaps ends the loop, and either
                                    ' branch returns that screen.
                                    If scr.Primary Then Return scr
                                    Return scr
                                End If
                            Next
                        End If
                    End If
                End Using
            Catch
            End Try
            Return Screen.PrimaryScreen
        End Function

        ''' 지금 작업 기준 모니터 — 폼 띄울 때 기본. 홈폼이 있으면 그 모니터.
        Public Function 작업모니터() As Screen
            Try
                ' Only a live home form that has a window handle decides the monitor. Otherwise
                ' the saved position is used.
                If 홈폼 IsNot Nothing AndAlso Not 홈폼.IsDisposed AndAlso 홈폼.IsHandleCreated Then
                    Return Screen.FromControl(홈폼)
                End If
            Catch
            End Try
            Return 시작모니터()
        End Function

        ''' <summary>
        ''' Returns 0 for a null or non-integer registry value, never throwing.
        ''' </summary>
        Private Function ToInt(o As Object) As Integer
            Dim v As Integer
            If o IsNot Nothing AndAlso Integer.TryParse(o.ToString(), v) Then Return v
            Return 0
        End Function

        ''' 사이드 모니터 감지 — X가 멀리 있는(오른쪽 배치) 모니터 우선, 없으면 아무 비주화면. 주화면 1개면 Nothing.
        Public Function SideMonitor() As Screen
            For Each scr In Screen.AllScreens
                ' Screens are checked in AllScreens order. The first whose left edge is at x 3000
                ' or beyond wins, otherwise the first non-primary screen.
                If scr.Bounds.X >= 3000 Then Return scr   '' 주화면 옆(오른쪽)에 있는 사이드 모니터
            Next
            For Each scr In Screen.AllScreens
                If Not scr.Primary Then Return scr
            Next
            Return Nothing
        End Function

        ''' 개발격리(EASYEDU_DEVSIDE=1) — 창을 사이드 모니터로 보냄. 캡처 모드에서는 건드리지 않음. 사이드모니터 없으면 그대로.
        Public Sub ApplyDevSideLayout(f As Form)
            If Environment.GetEnvironmentVariable("EASYEDU_DEVSIDE") <> "1" Then Return
            ' Capture mode takes precedence over side-monitor mode.
            If Environment.GetEnvironmentVariable("EASYEDU_CAPTURE") = "1" Then Return   '' 화면캡처 창은 건드리지 않음
            Dim sm = SideMonitor()
            If sm Is Nothing Then Return
            Try
                Dim wa = sm.WorkingArea
                If f.WindowState = FormWindowState.Maximized Then
                    '' 최대화인 창 → 사이드 모니터로 옮겨 그 모니터에서 다시 최대화
                    f.WindowState = FormWindowState.Normal
                    f.StartPosition = FormStartPosition.Manual
                    f.Location = New Point(wa.X + 20, wa.Y + 20)   '' 먼저 그 화면으로 이동 후 최대화
                    f.WindowState = FormWindowState.Maximized
                Else
                    ' Only the location changes. A window larger than the side working area keeps
                    ' its size and is positioned by the clamped size.
                    Dim w = Math.Min(f.Width, wa.Width)
                    Dim h = Math.Min(f.Height, wa.Height)
                    f.StartPosition = FormStartPosition.Manual
                    f.Location = New Point(wa.X + (wa.Width - w) \ 2, wa.Y + (wa.Height - h) \ 2)
                End If
            Catch
            End Try
        End Sub

    End Module

End Namespace
