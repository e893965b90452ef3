' Holds the start screen form's Win32 interop, window styling, header dragging, default tile
' layout and UI state fields, plus the handoff to an earlier start screen of the same program. A
' left mouse press on the header, footer or their labels does one of three things: it expands the
' collapsed side panel, routes a click on a painted header icon, or starts a native window drag.
' 기존시작화면닫고이어받기 posts WM_CLOSE to every other same-named process whose main window has an empty
' title. It then waits on the shared _singleInstanceMutex, which must be assigned before the call;
' otherwise the error is caught and the method returns False. 기존시작화면앞으로 uses the same empty-title
' test to raise the first such window instead of closing it.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    Partial Public Class StartForm
        Inherits EduXtraForm

        ' ── 레지스트리 경로 [S] ──────────────────────────────
        Private Const RegPath As String = "Software\LanlenixInfo\LanlenixTogether"
        ' ── Windows API [S] ──────────────────────────────────
        Private Declare Function DwmSetWindowAttribute Lib "dwmapi.dll" _
            (hwnd As IntPtr, attr As Integer, ByRef value As Integer, size As Integer) As Integer
        Private Const DWMWA_CAPTION_COLOR As Integer = 35
        Private Const DWMWA_TEXT_COLOR As Integer = 36
        Private Declare Function ReleaseCapture Lib "user32.dll" () As Boolean
        Private Declare Function SendMessage Lib "user32.dll" _
            (hWnd As IntPtr, Msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
        ''' <summary>
        ''' Together with ReleaseCapture, this message makes Windows treat a press anywhere on the
        ''' borderless form as a press on a title bar, which starts the system's own move loop.
        ''' </summary>
        Private Const WM_NCLBUTTONDOWN As Integer = &HA1
        Private Const HT_CAPTION As Integer = 2
        ''' <summary>
        ''' PostMessage only queues the message and returns, so an old window that is slow to close
        ''' cannot block this process.
        ''' </summary>
        Private Declare Function PostMessage_ Lib "user32.dll" Alias "PostMessageW" _
            (hWnd As IntPtr, msg As UInteger, w As IntPtr, l As IntPtr) As Boolean
        Private Declare Function SetForegroundWindow_ Lib "user32.dll" Alias "SetForegroundWindow" _
            (hWnd As IntPtr) As Boolean
        Private Declare Function ShowWindow_ Lib "user32.dll" Alias "ShowWindow" _
            (hWnd As IntPtr, nCmdShow As Integer) As Boolean
        Private Declare Sub SwitchToThisWindow_ Lib "user32.dll" Alias "SwitchToThisWindow" _
            (hWnd As IntPtr, fAltTab As Boolean)
        Private Declare Function SetWindowPos_ Lib "user32.dll" Alias "SetWindowPos" _
            (hWnd As IntPtr, hWndInsertAfter As IntPtr, x As Integer, y As Integer, cx As Integer, cy As Integer, uFlags As UInteger) As Boolean
        ' ── Windows API [E] ──────────────────────────────────

        Protected Overrides ReadOnly Property CreateParams As CreateParams
            Get
                Dim cp As CreateParams = MyBase.CreateParams
                ' WS_EX_COMPOSITED makes Windows paint the form and all its child controls
                ' double-buffered, which reduces flicker when many tiles and labels redraw
                ' together.
                cp.ExStyle = cp.ExStyle Or &H2000000  ' WS_EX_COMPOSITED [E]
                Return cp
            End Get
        End Property


        ' 헤더 마우스 드래그 [S] ──────────────────────────────
        Private Sub DragForm_MouseDown(sender As Object, e As MouseEventArgs) _
            Handles headerPanel.MouseDown, lblTitle.MouseDown, logoLbl.MouseDown,
                    lblSub.MouseDown, lblHakbanCap.MouseDown, lblTeacher.MouseDown,
                    footerPanel.MouseDown, lblSchool.MouseDown, lblVer.MouseDown

            ' 축소 상태 헤더 클릭 → 확대
            If sender Is headerPanel AndAlso sideCollapsed AndAlso e.Button = MouseButtons.Left Then
                ' Any left click on the collapsed header only expands it. "0" is stored under the
                ' same registry value so the next start opens expanded, and the Return keeps the
                ' click from also starting a drag.
                SetSideCollapsed(False)
                WriteReg("시작패널접힘", "0")
                Return
            End If

            ' 왼쪽 패널 아이콘 클릭 [S]
            ' 확대 상태에서 돋보기/비번찾기/돋보기(비번표시)/변경 클릭 시 드래그 대신 처리
            If sender Is headerPanel AndAlso 비번칸표시 AndAlso e.Button = MouseButtons.Left AndAlso
               (EyeRect().Contains(e.Location) OrElse FindRect().Contains(e.Location) OrElse ChangeRect().Contains(e.Location)) Then
                HandleIconClick(e.Location)
                Return
            End If
            ' 왼쪽 패널 아이콘 클릭 [E]

            If e.Button = MouseButtons.Left Then
                ' The control that got MouseDown holds mouse capture; releasing it first is what
                ' lets the posted caption press take over the mouse.
                ReleaseCapture()
                SendMessage(Handle, WM_NCLBUTTONDOWN, CType(HT_CAPTION, IntPtr), IntPtr.Zero)
            End If
        End Sub
        ' 헤더 마우스 드래그 [E] ──────────────────────────────

        Public Shared 재시작으로시작 As Boolean = False

        ' 설계창 [S] ───────────────────────────────────────
        Private Shared ReadOnly DEFAULT_TILE_LAYOUT As String()() = {
            New String() {"tileCurri", "0", "Wide"},
            New String() {"tileWeekly", "0", "Default"},
            New String() {"tileTuk", "0", "Default"},
            New String() {"tileEval", "0", "Default"},
            New String() {"tileMunjang", "0", "Default"},
            New String() {"tileChat", "1", "Wide"},
            New String() {"tilePlan", "1", "Default"},
            New String() {"tileSpecial", "1", "Default"},
            New String() {"tileSurvey", "1", "Default"},
            New String() {"tileTnote", "1", "Default"},
            New String() {"tileOnboarding", "2", "Wide"},
            New String() {"tileTip", "2", "Default"},
            New String() {"tileRemote", "2", "Default"},
            New String() {"tileHelp", "2", "Default"},
            New String() {"tileUserMgr", "2", "Default"},
            New String() {"tileResearch", "-1", "Default"},
            New String() {"tileAlrimi", "-1", "Default"},
            New String() {"tileEduMaterial", "-1", "Default"},
            New String() {"tileWorkMaterial", "-1", "Default"},
            New String() {"tileTdrive", "-1", "Default"}
        }
        ' 설계창 [E] ───────────────────────────────────────

        ' 타일 권한 [S] ──────────────────────────────────
        Private Shared ReadOnly 교직원차단모듈 As String() = {"curri"}
        ' 타일 권한 [E] ──────────────────────────────────

        Private startupChecked As Boolean = False
        Private rightTile As XtraEditors.TileItem

        Private tileSizeMenu As ContextMenuStrip ' 타일 우클릭 크기 조절 메뉴 [S]
        Private deleteMenuSep As ToolStripSeparator ' 숨기기 메뉴 움직일 구분자 [S]
        Private deleteMenuItem As ToolStripItem ' 고정타일/기본타일 메뉴 및 닫기 버튼 숨기기 [S]
        Private hideMenuItem As ToolStripItem ' 기본타일 숨기기 메뉴 [S]
        Private ReadOnly hiddenTiles As New Dictionary(Of String, XtraEditors.TileItem) ' 사용자가 내린 타일 보관 [S]
        Private 중복으로종료 As Boolean = False

        Private isDarkMode As Boolean = False

        '너비조정
        Private sideCollapsed As Boolean = False
        ''' <summary>
        ''' Side panel widths in pixels: 320 when expanded, 48 when collapsed via SetSideCollapsed.
        ''' </summary>
        Private Const SIDE_W_FULL As Integer = 320
        Private Const SIDE_W_MINI As Integer = 48
        Private ReadOnly collapsedHidden As New List(Of Control)
        Private isLoadingCombo As Boolean = False

        ' [S 학교변경비번얼보기]
        Private 등록창연시각 As Date = Date.MaxValue
        Private 등록창열기전학교 As String = ""
        ' [E 학교변경비번얼보기]
        Private lastHakbanText As String = ""
        Private passVerified As Boolean = False          ' 비번 검증 완료 여부
        Private baseRegisterTop As Integer = -1          ' 학교등록단추의 기준 Top
        Private baseRegisterPassTop As Integer = -1  ' passVerified=True 일 때 버튼 Top
        ''' <summary>
        ''' Integer results cached per string key, so repeated lookups for the same key can reuse
        ''' the stored value.
        ''' </summary>
        Private ReadOnly passExistsCache As New Dictionary(Of String, Integer)
        Private passUiFetching As Boolean = False
        Private passRetryCount As Integer = 0
        Private 비번칸표시 As Boolean = False
        Private _designTops As Dictionary(Of Control, Integer) = Nothing
        ''' <summary>
        ''' Shared tooltip for the painted header icons; tipRect remembers the area it was last
        ''' shown for.
        ''' </summary>
        Private iconTip As New ToolTip() With {.InitialDelay = 250, .ReshowDelay = 100}
        Private tipRect As Rectangle = Rectangle.Empty
        Private components As System.ComponentModel.IContainer = Nothing

        Friend WithEvents headerPanel As Panel
        Friend WithEvents lblTitle As Label
        Friend WithEvents logoLbl As Label
        Friend WithEvents lblSub As Label
        Friend WithEvents lblSchool As Label
        Friend WithEvents lblHakbanCap As Label
        Friend WithEvents cmbHakban As ComboBox
        Friend WithEvents lblPassCap As Label
        Friend WithEvents txtPass As TextBox
        Friend WithEvents chkSavePass As CheckBox
        Friend WithEvents lblShowPass As Label
        Friend WithEvents lblChangePass As Label
        Friend WithEvents lblFindPass As Label
        Friend WithEvents lblHome As Label
        Friend WithEvents lblTeacher As Label
        Friend WithEvents lblTeacherName As Label
        Friend WithEvents btnRegister As Button
        Friend WithEvents btnPass As Button
        Friend WithEvents footerPanel As Panel
        Friend WithEvents lblVer As Label
        Friend WithEvents lblPermission As Label
        Friend WithEvents btnUpdate As LinkLabel
        Friend WithEvents btnDbTest As LinkLabel
        Friend WithEvents tileControl As XtraEditors.TileControl
        Friend WithEvents grpEdu As XtraEditors.TileGroup
        Friend WithEvents tileCurri As XtraEditors.TileItem
        Friend WithEvents tileWeekly As XtraEditors.TileItem
        Friend WithEvents tileEval As XtraEditors.TileItem
        Friend WithEvents grpCollab As XtraEditors.TileGroup
        Friend WithEvents tileChat As XtraEditors.TileItem
        Friend WithEvents tileAlrimi As XtraEditors.TileItem
        Friend WithEvents tileResearch As XtraEditors.TileItem
        Friend WithEvents tileTnote As XtraEditors.TileItem
        Friend WithEvents tileTdrive As XtraEditors.TileItem
        Friend WithEvents tileEduMaterial As XtraEditors.TileItem
        Friend WithEvents tileWorkMaterial As XtraEditors.TileItem
        Friend WithEvents grpEtc As XtraEditors.TileGroup
        Friend WithEvents tilePlan As XtraEditors.TileItem
        Friend WithEvents tileTuk As XtraEditors.TileItem
        Friend WithEvents tileSpecial As XtraEditors.TileItem
        Friend WithEvents tileUserMgr As XtraEditors.TileItem
        Friend WithEvents tileRemote As XtraEditors.TileItem
        Friend WithEvents grpHelp As XtraEditors.TileGroup
        Friend WithEvents btnResetTiles As LinkLabel
        Friend WithEvents btnDarkMode As LinkLabel
        Friend WithEvents btnCollapse As Button
        Friend WithEvents tileHelp As XtraEditors.TileItem
        Friend WithEvents tileOnboarding As XtraEditors.TileItem
        Friend WithEvents tileTip As XtraEditors.TileItem
        Friend WithEvents tileMunjang As XtraEditors.TileItem
        Friend WithEvents tileSurvey As XtraEditors.TileItem

        Public Sub New()
            ' The timer is reset and logged before InitializeComponent, so the next log entry
            ' measures designer setup alone.
            StartupTimer.Reset("00 시작화면")
            StartupTimer.Log("00 시작화면", "시작")
            InitializeComponent()
            ' The empty Catch keeps the designer's title text if building the year text fails, so
            ' construction still finishes.
            Try
                lblTitle.Text = "Lanlenix " & AppSettings.gYear
            Catch
            End Try
            StartupTimer.Log("00 시작화면", "InitializeComponent")
        End Sub

        ' ── 기존 시작화면 닫고 이어받기 [S] ─────────────────
        ' 이 프로세스(Me)는 비번 입력을 마치고 클릭 이벤트까지 이미 처리한 상태.
        ' 이제 떠 있던 시작화면(이전 창)을 닫아주면 전환 완료.
        Private Shared _singleInstanceMutex As System.Threading.Mutex
        Private Function 기존시작화면닫고이어받기() As Boolean
            Try
                ' Own process id, used below so this instance never sends WM_CLOSE to itself.
                Dim selfId = System.Diagnostics.Process.GetCurrentProcess().Id
                '기존 시작화면(2.GO! 대기) 프로세스 찾아서 크래시 없이 종료 요청
                ' Environment.Exit 대신 WM_CLOSE 사용 → MainForm 크래시 중복 대화상자 차단
                Dim myName = System.Diagnostics.Process.GetCurrentProcess().ProcessName
                ' Each candidate gets its own Try, because reading a process's window handle or
                ' title can throw once it has exited; one failure then skips only that process.
                For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName(myName)
                    Try
                        Try
                            StartupGuard.시작로그("후보 " & p.Id.ToString() & " 핸들=" & p.MainWindowHandle.ToString() & " 제목=[" & p.MainWindowTitle & "]")
                        Catch : End Try
                        If p.Id <> selfId AndAlso p.MainWindowHandle <> IntPtr.Zero Then
                            ' Only windows whose main title is empty are treated as old start
                            ' screens. Same-named processes with a titled main window are left
                            ' running.
                            If (p.MainWindowTitle & "") = "" Then
                                ' &H10UI is WM_CLOSE, so the old window closes through its normal
                                ' close path instead of being terminated.
                                Dim ok = PostMessage_(p.MainWindowHandle, &H10UI, IntPtr.Zero, IntPtr.Zero)
                                Try
                                    StartupGuard.시작로그("옛 시작화면 " & p.Id.ToString() & " 창 " & p.MainWindowHandle.ToString() & " WM_CLOSE 보냄=" & ok)
                                Catch : End Try
                            End If
                        End If
                    Catch
                    End Try
                Next

                ' mutex 인수인계 (최대 10초 대기)
                Try
                    ' WaitOne returns False after 10,000 ms without ownership. In that case the
                    ' handoff reports failure rather than running alongside the old instance.
                    Dim got = _singleInstanceMutex.WaitOne(10000)
                    Try
                        StartupGuard.시작로그("이어받기 WaitOne=" & got.ToString())
                    Catch : End Try
                    Return got
                Catch ae As System.Threading.AbandonedMutexException
                    Try
                        StartupGuard.시작로그("이어받기 버려진 뮤텍스 → 획득")
                    Catch : End Try
                    Return True
                End Try
            Catch ex As Exception
                Try
                    StartupGuard.시작로그("이어받기 예외: " & ex.Message)
                Catch : End Try
                ' Any other failure, including an unassigned mutex, ends the handoff as not
                ' acquired.
                Return False
            End Try
        End Function


        ' 이어받기 대상 찾아 앞으로 [S] ──────────────────────
        Private Sub 기존시작화면앞으로()
            Dim selfId = System.Diagnostics.Process.GetCurrentProcess().Id
            Dim myName = System.Diagnostics.Process.GetCurrentProcess().ProcessName
            For Each p As System.Diagnostics.Process In System.Diagnostics.Process.GetProcessesByName(myName)
                Try
                    ' Skips this process and processes without a main window; the empty-title test
                    ' below matches the one used when closing.
                    If p.Id = selfId OrElse p.MainWindowHandle = IntPtr.Zero Then Continue For
                    If (p.MainWindowTitle & "") <> "" Then Continue For
                    ' 9 is SW_RESTORE, which un-minimises the window before it is brought forward.
                    ShowWindow_(p.MainWindowHandle, 9)
                    ' Windows may refuse SetForegroundWindow from a background process, so
                    ' SwitchToThisWindow is tried when it returns False.
                    If Not SetForegroundWindow_(p.MainWindowHandle) Then SwitchToThisWindow_(p.MainWindowHandle, True)
                    ' HWND_TOPMOST then HWND_NOTOPMOST, with NOSIZE, NOMOVE and SHOWWINDOW: the
                    ' window is lifted above all others and then loses the topmost flag, so it
                    ' ends in front without staying pinned.
                    SetWindowPos_(p.MainWindowHandle, New IntPtr(-1), 0, 0, 0, 0, Convert.ToUInt32(&H1 Or &H2 Or &H40))
                    SetWindowPos_(p.MainWindowHandle, New IntPtr(-2), 0, 0, 0, 0, Convert.ToUInt32(&H1 Or &H2 Or &H40))
                Catch
                    ' A failure on one candidate moves on to the next one.
                    Continue For
                End Try
                ' Stops after the first window that was raised without error, so at most one old
                ' start screen is brought forward.
                Exit Sub
            Next
        End Sub


    End Class

End Namespace
