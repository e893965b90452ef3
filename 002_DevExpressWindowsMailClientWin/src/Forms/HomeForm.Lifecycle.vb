' Runs the home window's start-up and shut-down and restores its saved placement. When shown, it
' places the window in one of two ways: a fixed capture layout on the primary screen, or maximized
' on a chosen monitor with timers watching the placement. It then seeds curriculum data once per
' school year, posts layout and the fade-in to a later message cycle, and starts background loads
' and delayed test actions that all share one HomeContext. On closing, it offers to save dirty
' child forms and closes them, clamps and writes the window bounds to the registry, and may upload
' a changed school database. RestoreWindowState reads those bounds back, and the sidebar's
' recent-work elements are rebuilt from stored history.
Imports DevExpress.XtraEditors
Imports DevExpress.XtraBars.Navigation
Imports DevExpress.XtraEditors.Drawing
Imports DevExpress.XtraEditors.ViewInfo
Imports DevExpress.XtraEditors.Paint
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class HomeForm
        Inherits EduXtraForm

        ''' <summary>
        ''' The context is created before the base call so that the guard, loaders and timer actions
        ''' below all share this one HomeContext, with Home pointing at this form.
        ''' </summary>
        Protected Overrides Sub OnShown(e As EventArgs)
            Dim _ctx As New HomeContext(Nothing)
            _ctx.Home = Me
            MyBase.OnShown(e)

            ' 자리 보정 (다른 폼과 같은 사전 방식)
            Dim seat As Screen
            ' Any failure while placing the window is swallowed, so the seeding, layout and
            ' loading steps further down still run.
            Try
                ' Size.Empty removes any upper size limit, while the user cannot shrink the window
                ' below 1340×800.
                Me.MaximumSize = Size.Empty
                Me.MinimumSize = New Size(1340, 800)
                ' Capture mode applies only when the variable is exactly "1"; an unset variable or
                ' any other value takes the normal placement path.
                If Environment.GetEnvironmentVariable("EASYEDU_CAPTURE") = "1" Then
                    ' 캡처 모드 — 홈 화면만 주모니터에 일정한 크기로 놓는다.
                    '   ※ '시작 모니터' 설정은 바꾸지 않는다.
                    Dim prim As Screen = Screen.PrimaryScreen
                    Me.WindowState = FormWindowState.Normal
                    Me.StartPosition = FormStartPosition.Manual
                    ' 일정한 창 크기 (기준 1460×968)
                    Me.Size = New Size(1460, 968)
                    ' The window sits 30 pixels in from the top-left of the primary working area,
                    ' so a working area starting at (0,0) puts it at (30,30).
                    Me.Location = New Point(prim.WorkingArea.X + 30,
                                            prim.WorkingArea.Y + 30)
                    ' 캡처 창은 다른 창에 가리지 않도록 항상 위
                    Me.WindowState = FormWindowState.Normal
                    Me.TopMost = True
                Else
                    ' The guard receives the shared context here; its two timers are attached
                    ' further down, once the window has been placed and maximized.
                    Dim _guard As New WindowPlacementGuard(Nothing)
                    _guard.Context = _ctx
                    Me.TopMost = False
                    ' 다른 폼과 같은 방식으로 시작 모니터에 놓은 뒤 최대화
                    seat = EduCapture.시작모니터()
                    ' 개발 중에는 보조 모니터에 띄운다 — '시작 모니터' 설정과 무관
                    If Environment.GetEnvironmentVariable("EASYEDU_DEVSIDE") = "1" Then
                        ' SideMonitor may return Nothing, in which case the starting monitor from
                        ' 시작모니터 is kept.
                        Dim _side As Screen = EduCapture.SideMonitor()
                        If _side IsNot Nothing Then seat = _side
                    End If
                    ' Normal + Manual 로 미리 자리를 잡은 뒤 최대화한다.
                    _자리보정중 = True
                    ' _자리보정중 stays True only while these four steps run, and the Finally block
                    ' resets it even if one of them throws.
                    Try
                        ' Normal state and Manual start are set before Location so the location
                        ' applies to the restored window; maximizing afterwards happens on the
                        ' monitor that contains that location.
                        Me.StartPosition = FormStartPosition.Manual
                        Me.WindowState = FormWindowState.Normal
                        Me.Location = seat.WorkingArea.Location
                        Me.WindowState = FormWindowState.Maximized
                    Finally
                        _자리보정중 = False
                    End Try
                    보통자리바로잡기()
                    ' The first-check timer fires after 700 ms and the monitoring timer every 2500
                    ' ms; both handlers belong to the guard, which holds the shared context.
                    _guard.FirstTimer = New Timer() With {.Interval = 700}
                    AddHandler _guard.FirstTimer.Tick, AddressOf _guard.OnFirstTick
                    _guard.FirstTimer.Start()
                    _guard.MonitorTimer = New Timer() With {.Interval = 2500}
                    AddHandler _guard.MonitorTimer.Tick, AddressOf _guard.OnMonitorTick
                    _guard.MonitorTimer.Start()
                    ' 창 위치 기록 — EDU_HOMEPOSLOG=1 일 때만
                    If Environment.GetEnvironmentVariable("EASYEDU_HOMEPOSLOG") = "1" Then
                        ' The logger samples every 300 ms into its StringBuilder, measured from
                        ' Started, and reads placement through the guard it is given.
                        Dim _posLog As New WindowPositionLogger(Nothing)
                        _posLog.Guard = _guard
                        _posLog.Log = New System.Text.StringBuilder()
                        _posLog.Started = DateTime.Now
                        _posLog.Timer = New Timer() With {.Interval = 300}
                        AddHandler _posLog.Timer.Tick, AddressOf _posLog.OnTick
                        _posLog.Timer.Start()
                    End If
                End If
            Catch
            End Try

            Try
                ' The form registers itself as the shared home form; OnFormClosing clears this
                ' only if it still points at this instance.
                EduCapture.홈폼 = Me
            Catch
            End Try

            ' 기본 차시 씨앗 — 학년도당 한 번, 화면에 띄우지 않고 백그라운드로 채운다.
            ' 한번 박으면 설정('교육과정기본씨앗_<학년도>')에 표시해 다음부터는 건너뛴다.
            Try
                ' The setting key carries the school year, so each year is seeded once. Success
                ' stores a timestamp and subject count; if the background task throws, the setting
                ' stays empty and seeding runs again on the next show.
                If EasyEduDb.GetSetting("교육과정기본씨앗_" & AppSettings.gYear, "") = "" Then
                    System.Threading.Tasks.Task.Run(Sub()
                                                        Try
                                                            ' The returned count is used both in the stored
                                                            ' setting and in the log line below.
                                                            Dim _건수 As Integer = EasyEduDb.Seed교육과정기본(AppSettings.gYear)
                                                            EasyEduDb.SetSetting("교육과정기본씨앗_" & AppSettings.gYear,
                                                                DateTime.Now.ToString("yyyy-MM-dd HH:mm") & " " & _건수 & "과목")
                                                            ' A line is appended to curriseed.log next to the
                                                            ' executable, using a UTF-8 encoding constructed to
                                                            ' emit a byte-order mark.
                                                            IO.File.AppendAllText(IO.Path.Combine(AppContext.BaseDirectory, "curriseed.log"),
                                                                DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " 기본 차시 씨앗 " &
                                                                _건수 & "과목(" & AppSettings.gYear & "학년도)" & Environment.NewLine,
                                                                New System.Text.UTF8Encoding(True))
                                                        Catch
                                                        End Try
                                                    End Sub)
                End If
            Catch
            End Try

            ' 화면/패널 크기가 확정된 뒤의 사이클에 배치한다
            BeginInvoke(New MethodInvoker(Sub()
                                              ' BeginInvoke runs this after the Shown handler
                                              ' returns, when sizes are settled. The outer Finally
                                              ' ensures FadeIn starts even if a layout step
                                              ' throws.
                                              Try
                                                  ' SuspendLayout is paired with ResumeLayout(True) in
                                                  ' the inner Finally, so layout is resumed, and
                                                  ' pending layout performed, even after a failure.
                                                  SuspendLayout()
                                                  Try
                                                      LayoutTop()
                                                      LayoutBoard()
                                                      ' 지연 배치분
                                                      For Each deferredAct As Action In deferredLayouts
                                                          deferredAct()
                                                      Next
                                                  Finally
                                                      Try
                                                          ResumeLayout(True)
                                                      Catch
                                                      End Try
                                                  End Try
                                              Finally
                                                  ' 배치가 실패해도 FadeIn은 반드시 돈다
                                                  FadeIn()
                                              End Try
                                          End Sub))

            ' 학년·반·학년도로 비동기 불러오기
            Try
                ' The grade goes into PageIndex, the class into PageSize and the school year into
                ' SearchText, with 1 given to SafeInt as the fallback. LoadAlerts then runs on a
                ' pool thread.
                Dim _rosterLoad As New AlertLoader2(Nothing)
                _rosterLoad.Context = _ctx
                _rosterLoad.PageIndex = SafeInt(Function() AppSettings.gHaknyun, 1)
                _rosterLoad.PageSize = SafeInt(Function() AppSettings.gBan, 1)
                _rosterLoad.SearchText = AppSettings.gYear
                System.Threading.Tasks.Task.Run(New Action(AddressOf _rosterLoad.LoadAlerts))
            Catch
            End Try

            ' 이 컴퓨터 버전 + 업데이트 상태 — 상단 우측
            홈버전_서버붙이기()

            ' 작업 이력 — EDU_SHOWHIST=1 일 때만 띄운다.
            If Environment.GetEnvironmentVariable("EASYEDU_SHOWHIST") = "1" Then
                ' Posting the history view defers it until the Shown handler has finished.
                BeginInvoke(New MethodInvoker(Sub() ShowWorkHistory()))
            End If

            ' 로스터 안내 (프로그램당 한 번)
            If Not rosterGateShown Then
                ' The flag is set before the task starts, so a later Shown does not start another
                ' check.
                rosterGateShown = True
                ' 부족안내문 runs on a pool thread. An empty message means there is nothing to show;
                ' otherwise ShowRoster is marshalled back to the UI thread through BeginInvoke.
                System.Threading.Tasks.Task.Run(Sub()
                                                    Try
                                                        Dim _confirm As New RosterConfirmAction(Nothing)
                                                        _confirm.Home = Me
                                                        _confirm.Message = RosterGate.부족안내문()
                                                        If _confirm.Message = "" Then Return
                                                        BeginInvoke(New MethodInvoker(AddressOf _confirm.ShowRoster))
                                                    Catch
                                                    End Try
                                                End Sub)
            End If

            ' EDU_ANCHORTEST=1 일 때 3초 뒤 실행
            If Environment.GetEnvironmentVariable("EASYEDU_ANCHORTEST") = "1" Then
                ' This test action fires after 3000 ms with the shared context.
                Dim _anchorTest As New TextbookOpenAction(Nothing)
                _anchorTest.Context = _ctx
                _anchorTest.Timer = New Timer() With {.Interval = 3000}
                AddHandler _anchorTest.Timer.Tick, AddressOf _anchorTest.OnTick
                _anchorTest.Timer.Start()
            End If

            ' [홈메뉴] EDU_HOMEMENU 값의 메뉴를, Shown 초기화에 덮이지
            ' 않도록 지연 후 연다.
            _ctx.MenuText = If(Environment.GetEnvironmentVariable("EASYEDU_HOMEMENU"), "").Trim()
            ' An unset variable becomes "" through If(..., ""), and Trim turns whitespace-only
            ' values into "", so only a real menu name schedules the invoker.
            If _ctx.MenuText <> "" Then
                Dim _menuInvoke As New MenuItemInvoker(Nothing)
                _menuInvoke.Context = _ctx
                _menuInvoke.Timer = New Timer() With {.Interval = 3000}
                AddHandler _menuInvoke.Timer.Tick, AddressOf _menuInvoke.OnTick
                _menuInvoke.Timer.Start()
            End If

            ' 학년·반 — EDU_HAKBANTEST=1 일 때 3초 뒤 실행
            If Environment.GetEnvironmentVariable("EASYEDU_HAKBANTEST") = "1" Then
                ' Like the anchor test, this runs once the 3000 ms timer ticks and reads the
                ' shared context.
                Dim _hakban As New HakbanRefreshAction(Nothing)
                _hakban.Context = _ctx
                _hakban.Timer = New Timer() With {.Interval = 3000}
                AddHandler _hakban.Timer.Tick, AddressOf _hakban.OnTick
                _hakban.Timer.Start()
            End If

            ' 공지 — 그리고, 불러오고, 공유 확인
            RenderNotices()
            ' RenderNotices draws whatever is already held, then LoadNoticesAsync and
            ' CheckSharesAsync refresh in the background.
            LoadNoticesAsync()
            CheckSharesAsync()

            ' 관리폼 수정 즉시 반영 — 이 인스턴스에 묶고 닫힐 때 푼다.
            AddHandler NoticeAdminForm.NoticeChanged, AddressOf OnNoticeChanged
            ' NoticeChanged is reached through the NoticeAdminForm type, so the subscription
            ' outlives this instance unless it is removed. RemoveHandler with the same AddressOf
            ' removes exactly the delegate added above.
            AddHandler Me.FormClosed,
                Sub(s2, e2)
                    RemoveHandler NoticeAdminForm.NoticeChanged, AddressOf OnNoticeChanged
                End Sub

            ' 비교과행사 자동 열기 (최초 1회)
            If Not autoOpenedBigyo AndAlso Is비교과() Then
                ' The flag is set before posting, so the event form opens at most once even if
                ' Shown runs again.
                autoOpenedBigyo = True
                ' The recent entry is recorded and the cards rebuilt before launching, so the
                ' sidebar already lists the form when it opens.
                BeginInvoke(New MethodInvoker(Sub()
                                                  Try
                                                      RecordRecent("비교과행사")
                                                      RebuildRecentCards()
                                                      Me.LaunchForm(Of BigyoHangsaForm)()
                                                  Catch
                                                  End Try
                                              End Sub))
            End If
        End Sub

        ' 관리폼에서 공지를 건드리면 홈을 다시 불러온다.
        ' 다른 스레드에서 불릴 수 있어 BeginInvoke로 넘긴다.
        Private Sub OnNoticeChanged()
            Try
                ' The disposed check skips BeginInvoke on a closed form; any remaining failure,
                ' such as a missing handle, is swallowed by the Catch.
                If Me.IsDisposed Then Return
                Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(Sub() LoadNoticesAsync()))
            Catch
            End Try
        End Sub

        Private Sub ShowSharePolicyNoticeOnce()
        End Sub

        '=== 등장 효과 ===
        Private Sub FadeIn()
            Try
                ' The starter ticks every 50 ms. If setting it up throws, Opacity is set straight
                ' to 1 so the window is fully opaque without the timer.
                Dim _fade As New FadeInStarter()
                _fade.Home = Me
                _fade.Timer = New Timer() With {.Interval = 50}
                AddHandler _fade.Timer.Tick, AddressOf _fade.OnTick
                _fade.Timer.Start()
            Catch
                Opacity = 1.0
            End Try
        End Sub

        '=== 창 닫기 — 정상 경로에서 자식 창까지 정리 ===

        Protected Overrides Sub OnFormClosing(e As FormClosingEventArgs)
            ' 종료 전 저장 확인
            If Not 종료중 Then
                ' When the app is not already shutting down, open forms that report unsaved
                ' changes are collected. Both EduXtraForm and EduStdForm are checked; other form
                ' types are ignored.
                Dim _dirty As New List(Of Form), _dirtyNames As New List(Of String)
                Try
                    For Each _frm As Form In Application.OpenForms
                        If _frm Is Me OrElse _frm.IsDisposed Then Continue For
                        Dim _ex = TryCast(_frm, EduXtraForm)
                        If _ex IsNot Nothing Then
                            If _ex.미저장있음() Then _dirty.Add(_frm) : _dirtyNames.Add(_ex.저장이름())
                        Else
                            Dim _st = TryCast(_frm, EduStdForm)
                            If _st IsNot Nothing AndAlso _st.미저장있음() Then _dirty.Add(_frm) : _dirtyNames.Add(_st.저장이름())
                        End If
                    Next
                Catch
                End Try
                If _dirty.Count > 0 Then
                    ' At most three names are listed. For example, five dirty forms show three
                    ' names followed by "…외 2개".
                    Dim _names = If(_dirtyNames.Count > 3, _dirtyNames.GetRange(0, 3), _dirtyNames)
                    Dim _msg = "저장하지 않은 내용이 있습니다." & vbCrLf & vbCrLf &
                               "  · " & String.Join(vbCrLf & "  · ", _names) &
                               If(_dirtyNames.Count > 3, vbCrLf & "  · …외 " & (_dirtyNames.Count - 3) & "개", "") &
                               vbCrLf & vbCrLf & "저장하고 끝낼까요?" & vbCrLf &
                               "[예] 저장하고 끝내기   [아니요] 저장 없이 끝내기   [취소] 계속 쓰기"
                    Dim _ans = EduMsg.Show(_msg, "프로그램 끝내기",
                               MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                    ' Cancel stops the close and returns before 종료중 is set, so the next close
                    ' attempt asks again. No skips saving and carries on closing.
                    If _ans = DialogResult.Cancel Then
                        e.Cancel = True
                        Return
                    ElseIf _ans = DialogResult.Yes Then
                        ' Each save has its own Try, so one failing form does not stop the others
                        ' from saving.
                        For Each _frm As Form In _dirty
                            Try
                                Dim _ex = TryCast(_frm, EduXtraForm)
                                If _ex IsNot Nothing Then
                                    _ex.지금저장()
                                Else
                                    Dim _st = TryCast(_frm, EduStdForm)
                                    If _st IsNot Nothing Then _st.지금저장()
                                End If
                            Catch
                            End Try
                        Next
                    End If
                End If

                ' 종료 중 표지를 켜서, 자식 창이 다시 '저장?'을 묻지 않게 한다.
                종료중 = True

                ' 홈 창을 닫으면 다른 창도 같이 닫는다.
                Try
                    ' OpenForms is copied into a list first, because closing a form removes it
                    ' from that collection while it is being walked. DoEvents then lets the close
                    ' messages run.
                    Dim _close As New List(Of Form)
                    For Each _frm As Form In Application.OpenForms
                        If _frm IsNot Me Then _close.Add(_frm)
                    Next
                    For Each _frm As Form In _close
                        Try
                            _frm.Close()
                        Catch
                        End Try
                    Next
                    Application.DoEvents()
                Catch
                End Try
            End If

            ' Only a reference to this instance is cleared, so a newer home form stays registered.
            Try
                If EduCapture.홈폼 Is Me Then EduCapture.홈폼 = Nothing
            Catch
            End Try

            ' 창의 자리를 레지스트리에 기록 (다음 실행 때 이어서)
            Try
                ' Exit Try skips saving the geometry in capture mode, so the fixed capture size
                ' never overwrites the saved placement.
                If Environment.GetEnvironmentVariable("EASYEDU_CAPTURE") = "1" Then Exit Try
                Dim _ws = Me.WindowState
                ' RestoreBounds gives the normal-state rectangle when the window is maximized or
                ' minimized.
                Dim _b = If(_ws = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)
                Try
                    Dim _wa = Screen.FromHandle(Me.Handle).WorkingArea
                    ' The rectangle is clamped inside the working area. With X 0, width 1920 and a
                    ' 400-wide window at X 1800, Min(1800, 1520) and Max(0, 1520) give 1520. A
                    ' window wider than the area snaps to its left edge.
                    _b.X = If(_b.Width <= _wa.Width, Math.Max(_wa.X, Math.Min(_b.X, _wa.Right - _b.Width)), _wa.X)
                    _b.Y = If(_b.Height <= _wa.Height, Math.Max(_wa.Y, Math.Min(_b.Y, _wa.Bottom - _b.Height)), _wa.Y)
                Catch
                End Try
                Dim _rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey(WinKey)
                _rk.SetValue("X", _b.X) : _rk.SetValue("Y", _b.Y)
                _rk.SetValue("W", _b.Width) : _rk.SetValue("H", _b.Height)
                ' Only maximized is stored as 2; normal and minimized both store 0, and
                ' RestoreWindowState maximizes only for 2.
                _rk.SetValue("State", If(_ws = FormWindowState.Maximized, 2, 0))
                _rk.Close()
            Catch
            End Try

            ' 온라인 모드에서 학교 DB가 마지막 업로드 뒤에 바뀌었으면 종료 전 한 번 업로드한다.
            Try
                ' The file's last-write ticks are compared with DbUploadMtime. If TryParse fails,
                ' _up stays 0, so any existing file counts as changed.
                If _onlineMode Then
                    Dim _dbPath = DataDownloadForm.DbFilePath()
                    If IO.File.Exists(_dbPath) Then
                        Dim _mt = New IO.FileInfo(_dbPath).LastWriteTime.Ticks
                        Dim _up As Long = 0
                        Long.TryParse(ReadMain("DbUploadMtime"), _up)
                        If _mt > _up Then
                            Dim gC = AppSettings.gCity, gS = AppSettings.gSchool, gSlot = OnlineSlot()
                            If gC <> "" AndAlso gS <> "" AndAlso gS <> "이지에듀" Then
                                ' The upload runs synchronously during closing. MarkSynced runs
                                ' only when it reports success, so a failed upload is tried again
                                ' at the next exit.
                                Dim _ok = EduApiClient.UploadDbFile(gC, gS, gSlot, _dbPath,
                                                                   AppSettings.gYear, Nothing)
                                If _ok Then MarkSynced(gC, gS, gSlot, _dbPath)
                            End If
                        End If
                    End If
                End If
            Catch
            End Try

            ' The base handler runs last, after saving and cleanup; the Cancel path returns early
            ' without reaching it.
            MyBase.OnFormClosing(e)
        End Sub

        '=== 창 위치 복원 ===
        Private Function RestoreWindowState() As Boolean
            Try
                Dim _rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(WinKey)
                If _rk Is Nothing Then Return False
                ' The defaults make missing values fail later checks; for example, a missing W
                ' reads as 0 and fails the 300-pixel test.
                Dim X = CInt(_rk.GetValue("X", -99999))
                Dim Y = CInt(_rk.GetValue("Y", -99999))
                Dim W = CInt(_rk.GetValue("W", 0))
                Dim H = CInt(_rk.GetValue("H", 0))
                Dim st = CInt(_rk.GetValue("State", 0))
                _rk.Close()
                ' Saved sizes below 300 pixels in either dimension are rejected, and the caller
                ' gets False.
                If W < 300 OrElse H < 300 Then Return False
                Dim r As New Rectangle(X, Y, W, H)
                Dim onScreen As Boolean = False
                ' The rectangle must overlap at least one monitor's working area, so bounds saved
                ' on a monitor that is no longer attached are ignored.
                For Each scr As Screen In Screen.AllScreens
                    If scr.WorkingArea.IntersectsWith(r) Then onScreen = True : Exit For
                Next
                If Not onScreen Then Return False
                Me.StartPosition = FormStartPosition.Manual
                Me.WindowState = FormWindowState.Normal
                Me.Bounds = r
                ' Bounds are applied in Normal state first, so maximizing keeps them as the
                ' restore size.
                If st = 2 Then Me.WindowState = FormWindowState.Maximized
                Return True
            Catch
                Return False
            End Try
        End Function

        '=== 화면 구성 ===
        Private Sub BuildUI()
            ' The sidebar is added after the fill body, and WinForms docks later-added controls
            ' first, so the sidebar takes its 312 pixels on the left and the body fills the rest.
            Me.BackColor = cPage
            Me.Font = MF(9.0F, False)
            Dim _body As PanelControl = SolidPanel(cPage)
            _body.Dock = DockStyle.Fill
            Me.Controls.Add(_body)
            Dim _sidebar As PanelControl = BuildSidebar()
            _sidebar.Dock = DockStyle.Left
            _sidebar.Width = 312
            Me.Controls.Add(_sidebar)
            topPanel = BuildTop()
            topPanel.Dock = DockStyle.Top
            topPanel.Height = 152
            _body.Controls.Add(BuildBoard())
            _body.Controls.Add(topPanel)
            _body.Controls.Add(BuildFooter())
            RebuildRecentCards()
            ' LayoutTop runs whenever the top panel resizes, plus once now for the initial size.
            AddHandler topPanel.SizeChanged, Sub(s, e) LayoutTop()
            LayoutTop()
            RefreshLastSave()
        End Sub

        ' 자료를 다시 읽어 최근 목록·점검사항·공지를 새로 그린다
        Public Sub 자료다시읽기()
            ' Each refresh has its own Try, so a failure in one does not skip the others.
            Try
                RebuildRecentCards()
            Catch
            End Try
            Try
                _점검사항마지막 = DateTime.MinValue
                챙길것다시모으기()
            Catch
            End Try
            Try
                LoadNoticesAsync()
            Catch
            End Try
        End Sub

        '─────────────────────────────────────────────────────────────────────
        ' 카드 빌드 — AccordionControl 안에 최근 작업 요소로 다시 넣는다
        '─────────────────────────────────────────────────────────────────────

        Private Sub RebuildRecentCards()
            ' Nothing is rebuilt before the accordion exists or after it has been disposed.
            If accSide Is Nothing OrElse accSide.IsDisposed Then Return
            Try
                ' 이전 카드 요소 제거
                For Each oldEl As DevExpress.XtraBars.Navigation.AccordionControlElement In recentEls
                    ' Only elements tracked in recentEls are removed, so the fixed elements at the
                    ' top stay in place.
                    accSide.Elements.Remove(oldEl)
                Next
                recentEls.Clear()

                Dim items = BuildHistoryElements()

                ' 최대 7번째 위치에 차례대로 삽입
                Dim recentCount = Math.Min(FIXED_TOP_COUNT, accSide.Elements.Count)
                ' Inserting at the same index in reverse keeps the original order. With index 6
                ' and items A, B, C, inserting C, then B, then A leaves A, B, C at positions 6, 7
                ' and 8.
                For i As Integer = items.Count - 1 To 0 Step -1
                    accSide.Elements.Insert(recentCount, items(i))
                Next
                recentEls.AddRange(items)
                _이력숨김 = False
                ApplyMinimize()
            Catch
            End Try
        End Sub

        ' 요소 목록 빌드 — 최근 기록(없으면 기본값)에서 메뉴 항목만 요소로 만든다
        Private Function BuildRecentElements() As List(Of AccordionControlElement)
            ' Stored lines come from ReadRecentRaw, or from DefaultRecents when there are none.
            ' The name is the text before the first "|" on each line.
            Dim items As New List(Of AccordionControlElement)()
            Dim lines As List(Of String) = ReadRecentRaw()
            If lines.Count = 0 Then lines = DefaultRecents()
            For Each line In lines
                Dim parts = line.Split("|"c)
                Dim name = parts(0).Trim()

                ' 빈 값이나 메뉴가 아닌 항목은 건너뜀
                If name = "" OrElse IsNonMenuItem(name) Then Continue For

                ' menuActions에 없으면 건너뜀
                If Not menuActions.ContainsKey(name) Then Continue For

                Dim el As New DevExpress.XtraBars.Navigation.AccordionControlElement()
                el.Style = ElementStyle.Item

                ' Text는 갈래가 있으면 "갈래 · 항목", 없으면 항목
                Dim gr As String = "" : _항목갈래.TryGetValue(name, gr)
                ' With group G and item N the text is "G · N". An empty group, or one equal to the
                ' item, shows just the item.
                el.Text = If(gr = "" OrElse gr = name, name, gr & " · " & name)
                el.Hint = name

                ' 폰트 설정 — 10.5pt
                el.Appearance.Normal.Font = MF(10.5F, False)
                el.Appearance.Normal.Options.UseFont = True

                ' 요소 선택 시 실행할 동작
                el.Tag = menuActions(name)

                ' Tag holds the menu action, so selecting the element runs the same action as the
                ' menu entry.
                items.Add(el)
            Next
            Return items
        End Function

        ''' <summary>
        ''' Only visible EduXtraForm windows are returned; EduStdForm and hidden forms are left out.
        ''' </summary>
        Private Function OpenedChildForms() As List(Of Form)
            ' 열려 있고 보이는 EduXtraForm 자식 폼을 반환. 홈 본인은 제외.
            Dim opened As New List(Of Form)()
            Try
                For Each _frm As Form In Application.OpenForms
                    If _frm Is Me OrElse _frm.IsDisposed Then Continue For
                    ' EduXtraForm 만 대상
                    If TypeOf _frm Is EduXtraForm Then
                        ' 보이는 창만 목록에 포함
                        If _frm.Visible Then
                            opened.Add(_frm)
                        End If
                    End If
                Next
            Catch
            End Try

            Return opened

        End Function

        ''' <summary>
        ''' Forms are closed one at a time, with DoEvents after each so its closing handlers can
        ''' run. A form still visible and not disposed means the close was cancelled, so it returns
        ''' False and leaves the remaining forms open.
        ''' </summary>
        Private Function CloseOpenedForms() As Boolean
            ' 열린 창을 닫고 성공 여부 반환 (저장 취소 시 False)
            Dim opened As List(Of Form)
            Dim _frm As Form
            Try
                opened = OpenedChildForms()
                For Each _frm In opened
                    If _frm.IsDisposed Then Continue For
                    _frm.Close()
                    Application.DoEvents()

                    ' 창이 닫혔는지 확인 (저장 확인에서 취소하면 닫히지 않음)
                    If Not _frm.IsDisposed AndAlso _frm.Visible Then Return False

                Next

            Catch ex As Exception

                ' On an exception the error is only written to debug output, and the method still
                ' returns True.
                Debug.WriteLine("CloseOpenedForms 오류: " & ex.Message)

            End Try

            Return True

        End Function

    End Class
End Namespace
