' Serves as a hub window: a left rail of ten numbered step buttons, a row of count cards and a
' "current input" status table. Each rail button opens its step's form at most once through
' OpenSingle, which reuses an open instance of the same type, makes the hub its owner, positions
' it and pushes it to the front. RefreshCounts fills the cards and status rows from the server
' API, the local LanleNixDb store and, on a worker thread, the older database, then marks rail
' buttons done. The rail is built in the constructor before OnShown calls RefreshCounts, because
' the labels and dictionaries must exist first. When LANLENIX_WINCHECK or LANLENIX_HUB085CAP is
' "1", OnShown instead runs a scripted window check or a timed capture sequence that writes a log
' under the start-up folder and then ends the program.
Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Text
Imports System.Windows.Forms
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms
Partial Public Class TukMainForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Read once when the form is built; every load and count in RefreshCounts uses this year.
    ''' </summary>
    Private ReadOnly tyear As String = AppSettings.gYear
    ''' <summary>
    ''' Filled from AppSettings.gCity in the constructor, with Nothing turned into an empty string.
    ''' </summary>
    Private sido As String = ""
    ''' <summary>
    ''' The school name with "초등학교" appended when missing. The background counts and BigyoLoad use
    ''' this form, while several other loads pass AppSettings.gSchool as it is.
    ''' </summary>
    Private schoolFull As String = ""

    ' 카드 숫자 라벨 5장 — 중복 카드는 있으면 빨강, 없으면 초록
    Private lblVRoom, lblVTeacher, lblVBigyo, lblVDup, lblVClash As Label
    ' 현재 입력 상황 표 — 행 값 라벨 키별 핸들
    Private ReadOnly statusVals As New Dictionary(Of String, Label)
    ' 일 순서 단추 — 현황 표시용 핸들 (키별 · BuildRail이 채움)
    Private ReadOnly railBtns As New Dictionary(Of String, Button)
    ''' <summary>
    ''' Each rail key maps to its original caption, so SetRailDone can rebuild the text instead of
    ''' stacking check marks, and 창수검증 can use it as a heading.
    ''' </summary>
    Private ReadOnly railBase As New Dictionary(Of String, String)

    ' 단추로 폼을 열다 난 마지막 오류 — 창수검증이 읽는다
    Private 마지막오류 As String = ""
    ' 일 순서 키 → 창 여는 방법 — 창수검증이 부른다
    Private ReadOnly railOpen As New Dictionary(Of String, Action)
    ' 방금 연 폼 — OpenSingle이 채우고 창수검증이 읽는다
    Private 최근연폼 As Form = Nothing

    ' 맨 위 창 알아내기 — GetTopWindow에서 출발해 GW_HWNDNEXT 순서로 내려가며
    ' 후보 목록 가운데 가장 앞 순서에 있는 창을 돌려준다.
    <DllImport("user32.dll", EntryPoint:="GetTopWindow")>
    Private Shared Function GetTopWindow(h As IntPtr) As IntPtr
    End Function
    ''' <summary>
    ''' With GW_HWNDNEXT this returns the window just below the given one in the z-order, which is
    ''' how 맨위창 walks downward.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="GetWindow")>
    Private Shared Function GetWindow(h As IntPtr, cmd As UInteger) As IntPtr
    End Function
    ''' <summary>
    ''' The Win32 GetWindow command for "next window below".
    ''' </summary>
    Private Const GW_HWNDNEXT As UInteger = 2

    ''' <summary>
    ''' Walks the top-level z-order from the top, and at each handle compares it with the Handle of
    ''' every visible candidate, so the first match is the frontmost candidate. Disposed or hidden
    ''' candidates are skipped, so their Handle is never read.
    ''' </summary>
    Private Function 맨위창(후보 As List(Of Form)) As Form
        Try
            Dim h As IntPtr = GetTopWindow(IntPtr.Zero)
            Dim 지켜 As Integer = 0
            ' The 5000-step cap stops the walk even if the window chain never reaches a zero
            ' handle.
            While h <> IntPtr.Zero AndAlso 지켜 < 5000
                For Each f In 후보
                    If f Is Nothing OrElse f.IsDisposed OrElse Not f.Visible Then Continue For
                    If f.Handle = h Then Return f
                Next
                h = GetWindow(h, GW_HWNDNEXT)
                지켜 += 1
            End While
        Catch
        End Try
        ' Nothing means that no visible candidate was found in the z-order, or that a call threw
        ' and the error was dropped.
        Return Nothing
    End Function

    ' 창 자리 (CenterOnHub)
    Private Structure RECTt
        ''' <summary>
        ''' The fields are in the Win32 RECT order (left, top, right, bottom), so the structure can
        ''' be filled by reference from GetWindowRect.
        ''' </summary>
        Public Left, Top, Right, Bottom As Integer
    End Structure
    <DllImport("user32.dll", EntryPoint:="GetWindowRect")>
    Private Shared Function GetWindowRect(h As IntPtr, ByRef r As RECTt) As Boolean
    End Function

    ' 창을 맨 앞으로 올리기 (RaiseToTop)
    <DllImport("user32.dll", EntryPoint:="SetForegroundWindow")>
    Private Shared Function SetForegroundWindow(h As IntPtr) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="GetForegroundWindow")>
    Private Shared Function GetForegroundWindow() As IntPtr
    End Function
    <DllImport("user32.dll", EntryPoint:="GetWindowThreadProcessId")>
    Private Shared Function GetWindowThreadProcessId(h As IntPtr, ByRef pid As UInteger) As UInteger
    End Function
    ''' <summary>
    ''' RaiseToTop joins this thread's input state to the foreground window's thread for a moment,
    ''' so the foreground change is accepted from another thread.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="AttachThreadInput")>
    Private Shared Function AttachThreadInput(a As UInteger, b As UInteger, attach As Boolean) As Boolean
    End Function
    <DllImport("user32.dll", EntryPoint:="BringWindowToTop")>
    Private Shared Function BringWindowToTop(h As IntPtr) As Boolean
    End Function
    <DllImport("kernel32.dll", EntryPoint:="GetCurrentThreadId")>
    Private Shared Function GetCurrentThreadId() As UInteger
    End Function

    ''' <summary>
    ''' The order matters: settings and the local database come first, then the rail, cards and
    ''' status table are built, because RefreshCounts (run from OnShown) writes into labels that
    ''' these builders create.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        sido = If(AppSettings.gCity, "")
        schoolFull = If(AppSettings.gSchool, "")
        ' For example, a setting of "가나" becomes "가나초등학교", while "가나초등학교" is left unchanged. An
        ' empty setting stays empty.
        If schoolFull <> "" AndAlso Not schoolFull.EndsWith("초등학교") Then schoolFull &= "초등학교"
        Try
            ' The local store is initialised only if no path has been set yet. Any failure is
            ' dropped, so the hub still opens without local data.
            If LanleNixDb.DbPath = "" Then LanleNixDb.Initialize(AppSettings.GetBasePath())
        Catch
        End Try
        BuildRail()
        BuildCards()
        BuildStatus()
        Dim footer As String = ""
        Try
            ' The footer text comes from the server. If the call fails or returns nothing, no
            ' footer label is added.
            footer = EduApiClient.WebDbFooter("tuk")
        Catch
        End Try
        If footer <> "" Then
            Dim lblFooter As New Label With {
                .Text = "   " & footer, .Dock = DockStyle.Bottom, .Height = 26,
                .Font = New Font("맑은 고딕", 9.0!), .ForeColor = Color.FromArgb(120, 132, 148),
                .BackColor = Color.FromArgb(244, 247, 250), .TextAlign = ContentAlignment.MiddleLeft}
            Controls.Add(lblFooter)
            ' SendToBack moves the footer to the other end of the z-order from the designer
            ' panels, which changes the order in which it is docked against them.
            lblFooter.SendToBack()
        End If
        Try
            Text = "특별실 / 전담 관리"
        Catch
        End Try
        ' The hub always opens maximized. Child forms are then placed relative to the screen it is
        ' on.
        WindowState = FormWindowState.Maximized
    End Sub

    ''' <summary>
    ''' This handler writes anything only when LANLENIX_WINCHECK is "1". It then appends the close
    ''' reason and the current stack trace to wincheck_close.log. A failed write is ignored, so it
    ''' never blocks closing.
    ''' </summary>
    Private Sub 허브닫힘덫(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Environment.GetEnvironmentVariable("LANLENIX_WINCHECK") <> "1" Then Return
        Try
            File.AppendAllText(Path.Combine(Application.StartupPath, "wincheck_close.log"), "허브(212) 닫힘 — 까닭=" & e.CloseReason.ToString() & vbCrLf & Environment.StackTrace & vbCrLf & vbCrLf, Encoding.UTF8)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Counts are refreshed after the window is first shown rather than in the constructor. The two
    ''' environment switches then start optional automated runs.
    ''' </summary>
    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        RefreshCounts()
        ' BeginInvoke queues the check to run after OnShown returns, so the hub has finished
        ' showing before the first rail form is opened.
        If Environment.GetEnvironmentVariable("LANLENIX_WINCHECK") = "1" Then BeginInvoke(New MethodInvoker(AddressOf 창수검증))
        If Environment.GetEnvironmentVariable("LANLENIX_HUB085CAP") = "1" Then
            ' This step counter is shared by the timer's Tick handler below, and each tick moves
            ' the script one stage forward.
            Dim [Step] As Integer = 0
            Dim Log As New StringBuilder()
            ' Looks through every open JeondamYearTimetableForm, logs its Sisu상태글 text and, when
            ' capName is not empty, saves a picture of the form at its current size under the
            ' start-up folder. Errors go into the log instead of being raised.
            Dim Capture As TagCaptionAction(Of String, String) =
                Sub(tag As String, capName As String)
                    Try
                        For Each o As Object In Application.OpenForms
                            Dim yearForm As JeondamYearTimetableForm = TryCast(o, JeondamYearTimetableForm)
                            If yearForm IsNot Nothing Then
                                Log.AppendLine(tag & " — 시수표: " & yearForm.Sisu상태글())
                                If capName <> "" Then
                                    Using bmp As New Bitmap(yearForm.Width, yearForm.Height)
                                        yearForm.DrawToBitmap(bmp, New Rectangle(0, 0, yearForm.Width, yearForm.Height))
                                        bmp.Save(Path.Combine(Application.StartupPath, capName))
                                    End Using
                                End If
                            End If
                        Next
                    Catch ex As Exception
                        Log.AppendLine(tag & " EX " & ex.Message)
                    End Try
                End Sub
            ' A tick every 4 s runs four stages. Stage 1 opens ⑥. Stage 2 captures and opens ⑤.
            ' Stage 3 opens ⑥ again. Stage 4 captures, writes hub085.log and exits. Any exception
            ' writes the log so far and exits.
            Dim capTimer As New Timer With {.Interval = 4000}
            AddHandler capTimer.Tick,
                Sub()
                    [Step] += 1
                    Try
                        Select Case [Step]
                            Case 1
                                ' railOpen was filled by BuildRail in the constructor, so the "s5"
                                ' and "s4" keys are present when the timer fires.
                                railOpen("s5").Invoke()
                            Case 2
                                Capture.Invoke("①첫 열기", "hub085_1.png")
                                railOpen("s4").Invoke()
                            Case 3
                                Log.AppendLine("②088 열음")
                                railOpen("s5").Invoke()
                            Case 4
                                Capture.Invoke("③⑥ 다시 클릭 뒤", "hub085_2.png")
                                File.WriteAllText(Path.Combine(Application.StartupPath, "hub085.log"), Log.ToString())
                                ' Environment.Exit ends the process at once, without the normal
                                ' form-closing sequence.
                                Environment.Exit(0)
                        End Select
                    Catch ex As Exception
                        Log.AppendLine("단계" & [Step] & " EX " & ex.ToString())
                        Try
                            File.WriteAllText(Path.Combine(Application.StartupPath, "hub085.log"), Log.ToString())
                        Catch
                        End Try
                        Environment.Exit(0)
                    End Try
                End Sub
            capTimer.Start()
        End If
    End Sub

    ' === WINCHECK 전용: 열림 규칙 점검 ===
    Private Sub 창수검증()
        ' Presses the listed rail keys in order through railOpen, waits for each opened window to
        ' settle, and then records every open form. For each press it checks two rules: no more
        ' than two visible forms of the 전담 group, and the form just opened is frontmost. The
        ' failure count decides PASS or FAIL in wincheck.log, and then the application exits.
        Dim 기록 As New StringBuilder()
        Dim 틀림 As Integer = 0
        기록.AppendLine("== 창 규칙 검증 (전담 갈래 = 둘까지 · 방금 누른 창이 맨 위) ==")
        기록.AppendLine("차례대로 「일 순서」 단추를 누르며 그때그때 떠 있는 창을 적는다.")
        기록.AppendLine("")

        ' 일 순서의 창 여는 방법(railOpen)을 그대로 부른다
        Dim 누를 = {"s0", "s1", "s2", "s4", "s5", "sb", "s6", "s3", "s7"}
        ' The key order here differs from the rail order. "s1b" is not in the list, so its form is
        ' never pressed during the check.
        For Each key In 누를
            Dim a As Action = Nothing
            ' Keys that have no opener, or a Nothing opener, are skipped without counting as a
            ' failure.
            If Not railOpen.TryGetValue(key, a) OrElse a Is Nothing Then Continue For
            ' The rail caption is used as the heading, or the raw key when no caption was stored.
            Dim 제목 As String = If(railBase.ContainsKey(key), railBase(key), key)
            마지막오류 = ""
            ' The railOpen action calls OpenSingle without the button's Try block, so an exception
            ' from building or showing the form lands in this Catch and counts as one failure.
            Try
                a()
            Catch ex As Exception
                기록.AppendLine("[" & 제목 & "] 열기 실패: " & ex.ToString())
                틀림 += 1
                Continue For
            End Try
            ' 마지막오류 is assigned only in the rail button's Click handler. A non-empty value here is
            ' reported line by line as a form that fell over while opening.
            If 마지막오류 <> "" Then
                기록.AppendLine("▶ 누름: " & 제목.Trim())
                기록.AppendLine("   [✗] 폼이 열리다 넘어졌다:")
                ' The error text is split on both CRLF and LF, so each line of a stack trace gets
                ' its own indent.
                For Each 줄 In 마지막오류.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
                    기록.AppendLine("       " & 줄)
                Next
                기록.AppendLine("")
                틀림 += 1
                Continue For
            End If
            ' The loop pumps messages 71 times with 60 ms sleeps, about 4.3 s. That covers
            ' ForceFront's four 250 ms re-raises and any queued 앞으로예약 work before the windows are
            ' sampled.
            Dim t As Integer = 0
            Do
                Application.DoEvents()
                System.Threading.Thread.Sleep(60)
                t += 1
            Loop While t <= 70
            ' Only visible, not-disposed forms whose type 창관리.갈래알아내기 puts in the 전담 group are
            ' counted against the two-window limit.
            Dim 떠있는전담 As New List(Of Form)
            ' OpenForms is copied into a list first, so the checks below work on one fixed
            ' snapshot even if forms open or close in the meantime.
            Dim 열린전체 As New List(Of Form)
            For Each f As Form In Application.OpenForms
                열린전체.Add(f)
            Next
            For Each f In 열린전체
                If f Is Nothing OrElse f.IsDisposed OrElse Not f.Visible Then Continue For
                If DevExpress.WindowsMailClient.Win.Utils.창관리.갈래알아내기(f.GetType()) = DevExpress.WindowsMailClient.Win.Utils.창관리.갈래.전담 Then _
                    떠있는전담.Add(f)
            Next
            기록.AppendLine("▶ 누름: " & 제목.Trim())
            기록.AppendLine("   [열린 창 전부 " & 열린전체.Count & "]")
            ' Every form in the snapshot is logged, including hidden or disposed ones, with its
            ' group, to make a failure easier to read.
            For Each f In 열린전체
                If f Is Nothing Then Continue For
                기록.AppendLine("       - " & f.GetType().Name & " 보임=" & (Not f.IsDisposed AndAlso f.Visible) & " 버려짐=" & f.IsDisposed & " 갈래=" & DevExpress.WindowsMailClient.Win.Utils.창관리.갈래알아내기(f.GetType()).ToString())
            Next
            기록.AppendLine("   떠 있는 전담 창 " & 떠있는전담.Count & "개")
            For Each f In 떠있는전담
                기록.AppendLine("     · " & f.GetType().Name & "  자리(" & f.Left & "," & f.Top & ")  크기 " & f.Width & "×" & f.Height & "  상태=" & f.WindowState.ToString())
            Next
            ' 규칙: 전담 갈래는 둘까지
            If 떠있는전담.Count > 2 Then
                기록.AppendLine("   [✗] 둘을 넘었다 — 규칙 어긋남")
                틀림 += 1
            Else
                기록.AppendLine("   [✓] 둘 이하")
            End If
            ' 맨 위 창 = 방금 연 창 (있으면)
            Dim 제일앞 As Form = 맨위창(열린전체)
            ' The form to judge is the one OpenSingle last recorded in 최근연폼.
            Dim 방금열린 As Form = 최근연폼
            ' If that form is missing or disposed, the last visible 전담 form in OpenForms order is
            ' judged instead.
            If (방금열린 Is Nothing OrElse 방금열린.IsDisposed) AndAlso 떠있는전담.Count > 0 Then 방금열린 = 떠있는전담(떠있는전담.Count - 1)
            ' Missing data is logged with "[-]" and is not counted as a failure. Only a different
            ' frontmost form adds to 틀림.
            If 방금열린 Is Nothing OrElse 방금열린.IsDisposed Then
                기록.AppendLine("   [-] 잰 창이 없다")
            ElseIf 제일앞 Is Nothing Then
                기록.AppendLine("   [-] 맨 위 창을 알아내지 못했다")
            ElseIf 제일앞 Is 방금열린 Then
                기록.AppendLine("   [✓] 맨 위 = 방금 연 창(" & 방금열린.GetType().Name & ")")
            Else
                기록.AppendLine("   [✗] 맨 위가 " & 제일앞.GetType().Name & " — 방금 연 " & 방금열린.GetType().Name & " 이 아니다")
                틀림 += 1
            End If
            기록.AppendLine("")
        Next
        기록.AppendLine(If(틀림 = 0, "*** 모두 통과 [✓]PASS ***", "*** 어긋남 " & 틀림 & "건 [✗]FAIL ***"))
        ' A failed write of the log is ignored, and the application still exits afterwards.
        Try
            File.WriteAllText(Path.Combine(Application.StartupPath, "wincheck.log"), 기록.ToString(), Encoding.UTF8)
        Catch
        End Try
        ' Application.Exit closes the forms in the normal way, unlike Environment.Exit in the
        ' capture script.
        Try : Application.Exit() : Catch : End Try
    End Sub

    ''' <summary>
    ''' The form is set to maximized before it is shown, so it appears at full size directly. A
    ''' failure to set the state is ignored.
    ''' </summary>
    Private Sub ShowMaximized(f As Form)
        Try : f.WindowState = FormWindowState.Maximized : Catch : End Try
        f.Show()
    End Sub

    ''' <summary>
    ''' Re-reads every source and repaints all cards and status rows, including a new background
    ''' count.
    ''' </summary>
    Private Sub OnRefresh(sender As Object, e As EventArgs) Handles btnRefresh.Click
        RefreshCounts()
    End Sub

    ' 일 순서 단추 — 위에서부터 ①~⑩, 아래에 옛 프로그램 단추
    Private Sub BuildRail()
        ' Each step is a key, a caption and a factory. The key links the button, its caption in
        ' railBase, its opener in railOpen and the RefreshCounts call that marks it done.
        pnlRail.BackColor = Color.FromArgb(30, 58, 102)
        Dim lblHead As New Label With {
            .Text = "일  순  서", .Font = New Font("맑은 고딕", 9.5!), .ForeColor = Color.FromArgb(159, 180, 207),
            .BackColor = Color.FromArgb(30, 58, 102), .Dock = DockStyle.Top, .Height = 26,
            .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(8, 0, 0, 0)}
        ' A factory builds a new form on each call. OpenSingle decides whether to keep that form
        ' or discard it in favour of one already open.
        Dim steps As New List(Of Tuple(Of String, String, Func(Of Form)))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s0", "①  학반/전담/비교과 (정본)", Function() New SchoolClassForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s1", "②  특별실 등록", Function() New SpecialRoomForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s1b", "③  시정표(급식시간포함)", Function() New SijeongForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s2", "④  전담/비교과 시간배당", Function() New JeondamTeacherPoolForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s4", "⑤  전담 기본시간표", Function() New JeondamBasicTukForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s5", "⑥  전담 연간시간표", Function() New JeondamYearTimetableForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("sb", "⑦  비교과 시간표", Function() New BigyoHangsaForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s6", "⑧  특별실 전체 배정", Function() New SpecialRoomAssignForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s3", "⑨  주당 배당·시수비교", Function() New JeondamWeeklyAllocForm()))
        steps.Add(Tuple.Create(Of String, String, Func(Of Form))("s7", "⑩  보결 계획", Function() New BogyeolForm()))

        ' The legacy button is docked at the bottom of the rail and starts Tukexe.exe instead of
        ' opening a form.
        Dim btnLegacy As New Button With {
            .Text = "(과도기)  옛 특별실/전담 프로그램", .Dock = DockStyle.Bottom, .Height = 38,
            .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 9.75!), .ForeColor = Color.FromArgb(150, 168, 192),
            .BackColor = Color.FromArgb(24, 48, 86), .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
        btnLegacy.FlatAppearance.BorderSize = 0
        btnLegacy.FlatAppearance.MouseOverBackColor = Color.FromArgb(47, 80, 130)
        AddHandler btnLegacy.Click, Sub() LaunchTukExeLegacy()
        pnlRail.Controls.Add(btnLegacy)

        ' Buttons are added from ⑩ back to ①, so on this docked rail ① appears at the top under
        ' the heading.
        For idx As Integer = steps.Count - 1 To 0 Step -1
            ' Opener is declared inside the loop body, so each lambda captures that iteration's
            ' factory rather than the last one.
            Dim Opener As Func(Of Form)
            Dim item = steps(idx)
            Dim btn As New Button With {
                .Text = item.Item2, .Dock = DockStyle.Top, .Height = 50, .FlatStyle = FlatStyle.Flat,
                .Font = New Font("맑은 고딕", 11.5!), .ForeColor = Color.White, .BackColor = Color.FromArgb(30, 58, 102),
                .TextAlign = ContentAlignment.MiddleLeft, .Padding = New Padding(8, 0, 8, 0), .Cursor = Cursors.Hand}
            btn.FlatAppearance.BorderSize = 0
            btn.FlatAppearance.MouseOverBackColor = Color.FromArgb(47, 80, 130)
            Opener = item.Item3
            ' This stored action has no error handling of its own, so callers such as 창수검증 and the
            ' capture timer see the exceptions themselves.
            railOpen(item.Item1) = Sub() OpenSingle(Opener)
            AddHandler btn.Click,
                Sub()
                    ' A click stores the full exception text for 창수검증, and shows a message box
                    ' only when WINCHECK mode is off, so automated runs never stop at a dialog.
                    Try
                        OpenSingle(Opener)
                    Catch ex As Exception
                        마지막오류 = ex.ToString()
                        If Environment.GetEnvironmentVariable("LANLENIX_WINCHECK") <> "1" Then EduMsg.Show("폼을 열지 못했습니다: " & ex.Message, "특별실·전담", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    End Try
                End Sub
            railBtns(item.Item1) = btn
            railBase(item.Item1) = item.Item2
            pnlRail.Controls.Add(btn)
        Next
        pnlRail.Controls.Add(lblHead)
        lblHead.Dock = DockStyle.Top
        lblHead.BringToFront()
        ' The heading is moved to the last index of the rail's controls. That index, not the
        ' BringToFront call before it, decides where it docks relative to the buttons.
        pnlRail.Controls.SetChildIndex(lblHead, pnlRail.Controls.Count - 1)
    End Sub

    ''' <summary>
    ''' Despite the name, this places the form 300 px right and 180 px below the top-left of the
    ''' working area of the screen under the hub's centre, pulled back to fit. With a 1920×1040 area
    ''' and a 1000×700 form it goes to (300,180). A 1800-wide form gets x = 1920-1800 = 120. A form
    ''' wider than the area is pinned to the left edge by Math.Max.
    ''' </summary>
    Private Sub CenterOnHub(f As Form)
        Try
            ' The form is switched to Normal for a moment, so the new Location sets its restore
            ' position. It is maximized again at the end if it was before.
            Dim wasMax As Boolean = f.WindowState = FormWindowState.Maximized
            If f.WindowState <> FormWindowState.Normal Then f.WindowState = FormWindowState.Normal
            f.StartPosition = FormStartPosition.Manual
            Dim r As New RECTt()
            Dim area As Rectangle
            Dim x, y As Integer
            ' The hub's own window rectangle picks the screen. An empty or failed rectangle falls
            ' back to the screen that holds the hub control.
            If GetWindowRect(Handle, r) AndAlso r.Right > r.Left Then
                Dim mid As New Point((r.Left + r.Right) \ 2, (r.Top + r.Bottom) \ 2)
                area = Screen.FromPoint(mid).WorkingArea
            Else
                area = Screen.FromControl(Me).WorkingArea
            End If
            x = area.Left + 300
            y = area.Top + 180
            If x + f.Width > area.Right Then x = area.Right - f.Width
            If y + f.Height > area.Bottom Then y = area.Bottom - f.Height
            f.Location = New Point(Math.Max(area.Left, x), Math.Max(area.Top, y))
            If wasMax Then f.WindowState = FormWindowState.Maximized
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A form is always built first so its type is known. If an open form has exactly that type,
    ''' the new one is disposed and the existing one is reused, so each form type has at most one
    ''' window. Otherwise 자리비우기 runs for the type before the new form is adopted, placed, shown,
    ''' registered and raised. Both paths record the result in 최근연폼 and finish with 앞으로예약.
    ''' </summary>
    Private Sub OpenSingle(opener As Func(Of Form))
        Dim fresh As Form = opener.Invoke()
        Dim formType As Type = fresh.GetType()
        For Each existing As Form In Application.OpenForms
            ' The type must be an exact match, so a subclass of an open form's type counts as a
            ' different window.
            If existing.GetType() Is formType AndAlso Not existing.IsDisposed AndAlso existing IsNot fresh Then
                ' The new form's constructor has already run by this point, and only the window
                ' itself is discarded.
                fresh.Dispose()
                AdoptChild(existing)
                CenterOnHub(existing)
                DevExpress.WindowsMailClient.Win.Utils.창관리.등록(existing)
                ForceFront(existing)
                최근연폼 = existing
                DevExpress.WindowsMailClient.Win.Utils.창관리.앞으로예약(existing)
                Return
            End If
        Next
        DevExpress.WindowsMailClient.Win.Utils.창관리.자리비우기(formType)
        AdoptChild(fresh)
        CenterOnHub(fresh)
        fresh.Show()
        DevExpress.WindowsMailClient.Win.Utils.창관리.등록(fresh)
        ' The form is centred again after Show because its load code runs during Show and can
        ' change its size. The second pass uses the final size for the fit check.
        CenterOnHub(fresh)
        ForceFront(fresh)
        최근연폼 = fresh
        DevExpress.WindowsMailClient.Win.Utils.창관리.앞으로예약(fresh)
    End Sub

    ''' <summary>
    ''' Makes the hub the owner, so the child stays above the hub and minimizes with it. Modal forms
    ''' and the hub itself are skipped. So is any form already in the hub's own owner chain, up to
    ''' 16 levels, because owning it would form a loop.
    ''' </summary>
    Private Sub AdoptChild(f As Form)
        Try
            If f Is Nothing OrElse f.IsDisposed OrElse f.Modal Then Return
            If ReferenceEquals(f, Me) Then Return
            Dim p As Form = Me
            Dim guard As Integer = 0
            While p IsNot Nothing AndAlso guard < 16
                If ReferenceEquals(p, f) Then Return
                p = p.Owner
                guard += 1
            End While
            f.Owner = Me
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Restores a minimized form, raises it at once, and then raises it again on four 250 ms ticks,
    ''' five raises over about one second. The timer stops and disposes itself after the fourth
    ''' tick, or at once if the form has been disposed.
    ''' </summary>
    Private Sub ForceFront(f As Form)
        Try
            If f Is Nothing OrElse f.IsDisposed Then Return
            If f.WindowState = FormWindowState.Minimized Then f.WindowState = FormWindowState.Normal
            RaiseToTop(f)
            Dim _timer As New Timer With {.Interval = 250}
            Dim tries As Integer = 0
            AddHandler _timer.Tick,
                Sub()
                    tries += 1
                    If f.IsDisposed Then
                        _timer.Stop()
                        _timer.Dispose()
                    Else
                        RaiseToTop(f)
                        If tries >= 4 Then
                            _timer.Stop()
                            _timer.Dispose()
                        End If
                    End If
                End Sub
            _timer.Start()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The WinForms show, bring-to-front and activate calls run first, then the Win32 calls.
    ''' GetWindowThreadProcessId returns 0 when there is no foreground window, and in that case, or
    ''' when this thread already owns the foreground, no input attach is made.
    ''' </summary>
    Private Sub RaiseToTop(f As Form)
        Try
            If f Is Nothing OrElse f.IsDisposed Then Return
            f.Show()
            f.BringToFront()
            f.Activate()
            Dim hwnd As IntPtr = f.Handle
            Dim pid As UInteger = 0
            Dim fgThread As UInteger = GetWindowThreadProcessId(GetForegroundWindow(), pid)
            Dim myThread As UInteger = GetCurrentThreadId()
            If fgThread <> myThread AndAlso fgThread <> 0 Then
                ' The attach is undone straight after the two calls, so this thread does not stay
                ' joined to the other thread's input queue.
                AttachThreadInput(fgThread, myThread, True)
                BringWindowToTop(hwnd)
                SetForegroundWindow(hwnd)
                AttachThreadInput(fgThread, myThread, False)
            Else
                BringWindowToTop(hwnd)
                SetForegroundWindow(hwnd)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The caption is rebuilt from railBase each time. Calling with done = True twice still shows a
    ''' single "   ✔", and done = False removes it. Unknown keys are ignored.
    ''' </summary>
    Private Sub SetRailDone(key As String, done As Boolean)
        If Not railBtns.ContainsKey(key) Then Return
        Dim btn As Button = railBtns(key)
        btn.Text = railBase(key) & If(done, "   ✔", "")
        btn.ForeColor = Color.White
    End Sub

    ''' <summary>
    ''' The legacy program is looked up only in the start-up folder. If it cannot be started the
    ''' error is dropped, and if the file is missing a message is shown.
    ''' </summary>
    Private Sub LaunchTukExeLegacy()
        Dim exe As String = Path.Combine(Application.StartupPath, "Tukexe.exe")
        If File.Exists(exe) Then
            Try
                Process.Start(exe)
            Catch
            End Try
        Else
            EduMsg.Show("특별실 프로그램(Tukexe.exe)을 찾을 수 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        End If
    End Sub

    ''' <summary>
    ''' Returns the card panel and hands its value label back through valLbl, so BuildCards can
    ''' store it directly in a field. The caption label is added after the fill label, so the
    ''' caption docks as the top strip and the value fills the rest.
    ''' </summary>
    Private Function MakeCard(title As String, ByRef valLbl As Label) As Panel
        Dim card As New Panel With {.Width = 170, .Height = 84, .BackColor = Color.White}
        card.Padding = New Padding(1)
        Dim inner As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White}
        Dim cap As New Label With {
            .Text = title, .Dock = DockStyle.Top, .Height = 26, .Font = New Font("맑은 고딕", 9.0!),
            .ForeColor = Color.FromArgb(123, 142, 160), .TextAlign = ContentAlignment.BottomLeft,
            .Padding = New Padding(12, 0, 0, 0)}
        valLbl = New Label With {
            .Text = "…", .Dock = DockStyle.Fill, .Font = New Font("맑은 고딕", 16.0!, FontStyle.Bold),
            .ForeColor = Color.FromArgb(33, 97, 140), .TextAlign = ContentAlignment.MiddleLeft,
            .Padding = New Padding(12, 0, 0, 4)}
        inner.Controls.Add(valLbl)
        inner.Controls.Add(cap)
        ' The grey background shows through the 1 px padding around the white inner panel, which
        ' draws a thin border.
        card.BackColor = Color.FromArgb(226, 233, 240)
        card.Controls.Add(inner)
        Return card
    End Function

    ''' <summary>
    ''' Five cards are laid out in one row without wrapping. The designer's refresh button is then
    ''' taken out of headerPanel and added as a sixth tile of the same 170×84 size. If moving it
    ''' fails, the button is left where it was.
    ''' </summary>
    Private Sub BuildCards()
        Dim flow As New FlowLayoutPanel With {.Dock = DockStyle.Fill, .WrapContents = False, .BackColor = Color.Transparent}
        Dim cardRoom As Panel = MakeCard("특별실", lblVRoom)
        Dim cardTeacher As Panel = MakeCard("전담교사", lblVTeacher)
        Dim cardBigyo As Panel = MakeCard("비교과", lblVBigyo)
        Dim cardDup As Panel = MakeCard("전담시간 중복", lblVDup)
        Dim cardClash As Panel = MakeCard("특별실 중복", lblVClash)
        For Each card In New Panel() {cardRoom, cardTeacher, cardBigyo, cardDup, cardClash}
            card.Margin = New Padding(0, 0, 12, 0)
            flow.Controls.Add(card)
        Next
        Try
            headerPanel.Controls.Remove(btnRefresh)
            btnRefresh.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            btnRefresh.Size = New Size(170, 84)
            btnRefresh.Margin = New Padding(0, 0, 12, 0)
            btnRefresh.FlatAppearance.BorderSize = 1
            btnRefresh.FlatAppearance.BorderColor = Color.FromArgb(179, 198, 216)
            btnRefresh.Text = "🔄  새로고침"
            flow.Controls.Add(btnRefresh)
        Catch
        End Try
        pnlCards.Controls.Add(flow)
    End Sub

    ' 현재 입력 상황 표 — 표 줄 하나(이름 왼쪽 · 값 오른쪽)
    Private Sub AddStatusRow(host As Panel, key As String, name As String)
        ' Each row is a 270 px name label on the left, a value label filling the rest and a 1 px
        ' separator at the bottom. Only the value label is kept, in statusVals under the given
        ' key.
        Dim row As New Panel With {.Dock = DockStyle.Top, .Height = 38, .BackColor = Color.White}
        Dim nm As New Label With {
            .Text = name, .Dock = DockStyle.Left, .Width = 270,
            .Font = New Font("맑은 고딕", 10.75!), .ForeColor = Color.FromArgb(44, 62, 80), .TextAlign = ContentAlignment.MiddleLeft,
            .Padding = New Padding(14, 0, 0, 0)}
        Dim val As New Label With {
            .Text = "…", .Dock = DockStyle.Fill, .Font = New Font("맑은 고딕", 10.75!),
            .ForeColor = Color.FromArgb(33, 97, 140), .TextAlign = ContentAlignment.MiddleLeft}
        Dim sep As New Panel With {.Dock = DockStyle.Bottom, .Height = 1, .BackColor = Color.FromArgb(240, 244, 248)}
        row.Controls.Add(val) : row.Controls.Add(nm) : row.Controls.Add(sep)
        statusVals(key) = val
        ' BringToFront on each new row moves it to the front of the host's controls, which sets
        ' where it docks among the rows added before it.
        host.Controls.Add(row) : row.BringToFront()
    End Sub

    ' 현재 입력 상황 표 — 일 순서 ①~⑩과 같은 순서
    Private Sub BuildStatus()
        ' Same bordered-panel method as the cards: a grey frame with 1 px padding around a white
        ' body.
        Dim frame As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.FromArgb(226, 233, 240), .Padding = New Padding(1)}
        Dim body As New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White}
        Dim head As New Label With {
            .Text = "  현재 입력 상황", .Dock = DockStyle.Top, .Height = 32,
            .Font = New Font("맑은 고딕", 9.75!, FontStyle.Bold), .ForeColor = Color.FromArgb(33, 97, 140),
            .BackColor = Color.FromArgb(234, 242, 248), .TextAlign = ContentAlignment.MiddleLeft}
        body.Controls.Add(New Panel With {.Dock = DockStyle.Fill, .BackColor = Color.White})
        AddStatusRow(body, "r0", "① 전담·비교과 명단")
        AddStatusRow(body, "r1", "② 특별실 등록")
        AddStatusRow(body, "rsij", "③ 시정표(급식시간포함)")
        AddStatusRow(body, "r2", "④ 전담/비교과 시간배당")
        AddStatusRow(body, "r4", "⑤ 전담 기본시간표")
        AddStatusRow(body, "r5", "⑥ 전담 연간시간표")
        AddStatusRow(body, "rb", "⑦ 비교과 시간표")
        AddStatusRow(body, "r6", "⑧ 특별실 전체 배정")
        AddStatusRow(body, "r3", "⑨ 주당 배당·시수비교")
        AddStatusRow(body, "r7", "⑩ 보결 계획")
        body.Controls.Add(head)
        head.BringToFront()
        ' As on the rail, the heading is moved to the last child index after all rows have been
        ' added.
        body.Controls.SetChildIndex(head, body.Controls.Count - 1)
        frame.Controls.Add(body)
        pnlStatus.Controls.Add(frame)
    End Sub

    ''' <summary>
    ''' Keys without a row are ignored. Good values turn green, and all others return to the default
    ''' blue.
    ''' </summary>
    Private Sub SetStatus(key As String, text As String, Optional good As Boolean = False)
        If Not statusVals.ContainsKey(key) Then Return
        statusVals(key).Text = text
        statusVals(key).ForeColor = If(good, Color.FromArgb(30, 132, 73), Color.FromArgb(33, 97, 140))
    End Sub

    ''' <summary>
    ''' Runs on the UI thread and reads each source in turn, with every read guarded so a failure
    ''' leaves that item at its fallback. The teacher list found here also drives the basic and year
    ''' timetable rows. Duplicate and room-clash counts are handed to a worker thread and posted
    ''' back with BeginInvoke.
    ''' </summary>
    Private Sub RefreshCounts()
        ' -1 means the server was not used or failed, which differs from a real server answer of
        ' 0.
        Dim roomCount As Integer = -1
        Dim localRooms As Integer = 0
        Try
            localRooms = LanleNixDb.Get학교특별실상세().Rows.Count
        Catch
        End Try
        Try
            If EduApiClient.UseServerApi() Then
                Dim school As String = If(AppSettings.gSchool, "").Trim()
                If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                Dim rooms = EduApiClient.TukClassLoad(sido, school)
                If rooms IsNot Nothing Then roomCount = rooms.Count
            End If
        Catch
        End Try
        Dim note As String = ""
        ' Server off (-1) with 3 local rooms shows "3실 등록  (이 PC)". Server 0 with 3 local rooms
        ' adds "(이 PC · 서버 0)". A server answer of 5 is used as it is. No rooms from either source
        ' gives 0 and "미입력".
        If roomCount <= 0 AndAlso localRooms > 0 Then
            note = If(roomCount = 0, "  (이 PC · 서버 0)", "  (이 PC)")
            roomCount = localRooms
        ElseIf roomCount < 0 Then
            roomCount = 0
        End If
        lblVRoom.Text = roomCount & "실"
        SetStatus("r1", If(roomCount > 0, roomCount & "실 등록" & note, "미입력"), roomCount > 0)
        SetRailDone("s1", roomCount > 0)

        ' 전담·비교과 명단
        Dim teachers As New List(Of String)
        Dim bigyoCount As Integer = 0
        ' Set only when GradeClassLoad returns a list. An empty list still counts as a server
        ' answer.
        Dim serverOk As Boolean = False
        Try
            Dim classes = EduApiClient.GradeClassLoad(sido, If(AppSettings.gSchool, ""))
            If classes IsNot Nothing Then
                serverOk = True
                For Each row In classes
                    ' A row whose grade is "전담" adds its class text as a teacher name, and a row
                    ' with "비교과" adds one to the count. Rows with a blank class are skipped, and
                    ' the same name listed twice is counted twice.
                    Dim grade As String = If(row("grade"), "").ToString()
                    Dim cls As String = If(row("class"), "").ToString().Trim()
                    If cls = "" Then Continue For
                    If grade = "전담" Then teachers.Add(cls)
                    If grade = "비교과" Then bigyoCount += 1
                Next
            End If
        Catch
        End Try
        ' The local teacher list is used only when the server gave no answer. The 비교과 count then
        ' stays 0, and its card shows "—".
        If Not serverOk Then
            Try
                teachers = LanleNixDb.Get전담교사목록(tyear)
            Catch
            End Try
        End If
        lblVTeacher.Text = teachers.Count & "명"
        lblVBigyo.Text = If(serverOk, bigyoCount & "명", "—")
        SetStatus("r0", If(teachers.Count > 0, "전담 " & teachers.Count & "명 · 비교과 " & bigyoCount & "명 등록" & If(serverOk, "", " (서버 안 됨 — 기본시간표 입력자 기준)"), "미입력 — 학반 설정에서 먼저 등록"), teachers.Count > 0)
        ' Steps ① and ④ are both marked done as soon as at least one teacher is known.
        SetRailDone("s0", teachers.Count > 0)
        SetRailDone("s2", teachers.Count > 0)
        SetStatus("r2", If(teachers.Count > 0, teachers.Count & "명 등록", "미입력"), teachers.Count > 0)

        ' 비교과 시간표
        Dim bigyoDone As Integer = 0
        Try
            Dim plans = EduApiClient.BigyoLoad(sido, schoolFull, tyear)
            If plans IsNot Nothing Then
                ' Counts distinct owners of plan rows. For example, rows owned by A, A and B give
                ' 2 entered.
                Dim owners As New HashSet(Of String)
                For Each row In plans
                    Dim owner As String = If(row.ContainsKey("owner"), row("owner"), "")
                    If owner <> "" Then owners.Add(owner)
                Next
                bigyoDone = owners.Count
            End If
        Catch
        End Try
        ' The status row turns green only when every 비교과 person has entered, while the rail mark
        ' needs just one.
        SetStatus("rb", If(bigyoCount > 0, bigyoDone & " / " & bigyoCount & "명 입력", "—"), bigyoCount > 0 AndAlso bigyoDone >= bigyoCount)
        SetRailDone("sb", bigyoDone > 0)
        ' Step ⑩ is optional, so its row always shows the same neutral text.
        SetStatus("r7", "선택 입력", False)

        ' 시정표
        Try
            ' The store is refreshed from the server first. If that fails, the counts below use
            ' whatever the store already holds.
            SijeongStore.서버에서받기(tyear)
        Catch
        End Try
        Try
            Dim entered As Integer = 0
            Dim total As Integer = 0
            ' A class counts as entered when its read result has 물려받음 False. With 12 classes and 9
            ' entered the row shows "9 / 12학급 입력", and the rail mark needs all 12.
            For Each cls In SijeongStore.학급목록()
                total += 1
                If Not SijeongStore.읽기(cls.Item1, cls.Item2, "").물려받음 Then entered += 1
            Next
            SetStatus("rsij", If(entered > 0, entered & " / " & total & "학급 입력", "—"), entered > 0)
            SetRailDone("s1b", total > 0 AndAlso entered >= total)
        Catch
            SetStatus("rsij", "—", False)
        End Try

        ' 전담 기본시간표
        Dim basicDone As Integer = 0
        ' Set when the server returned timetable rows. Only then is the local per-teacher check
        ' skipped.
        Dim serverBasic As Boolean = False
        Dim makers As New List(Of String)
        Try
            If EduApiClient.UseServerApi() Then
                Dim rows = EduApiClient.TukTeacherLoad(sido, If(AppSettings.gSchool, ""), tyear)
                If rows IsNot Nothing Then
                    serverBasic = True
                    For Each row In rows
                        Dim hours As Integer = 0
                        ' A value such as "3시간" parses to 3. Text that cannot be parsed gives 0,
                        ' and such a row is not counted.
                        Integer.TryParse(If(row("timeNum"), "").Replace("시간", "").Trim(), hours)
                        If If(row("name"), "").Trim() <> "" AndAlso hours > 0 Then
                            basicDone += 1
                            Dim maker As String = If(row("makeName"), "").Trim()
                            ' Distinct names of the people who entered rows, leaving out "명부동기화",
                            ' are listed after the count.
                            If maker <> "" AndAlso maker <> "명부동기화" AndAlso Not makers.Contains(maker) Then makers.Add(maker)
                        End If
                    Next
                End If
            End If
        Catch
        End Try
        ' The local fallback counts a teacher as done when at least one basic timetable row exists
        ' for that teacher name.
        If Not serverBasic Then
            For Each teacherName In teachers
                Try
                    Dim dt As DataTable = LanleNixDb.Get전담교사기본시간표(teacherName, "", tyear)
                    Dim has As Boolean = dt IsNot Nothing AndAlso dt.Rows.Count > 0
                    If Not has Then
                        Dim dt2 As DataTable = LanleNixDb.Get전담교사기본시간표(teacherName, "", tyear)
                        has = dt2 IsNot Nothing AndAlso dt2.Rows.Count > 0
                    End If
                    If has Then basicDone += 1
                Catch
                End Try
            Next
        End If
        ' With 4 teachers and 3 done this reads "3 / 4명 입력", followed by the names of the people
        ' who entered rows when any are known.
        Dim basicText As String = If(teachers.Count = 0, "—", basicDone & " / " & teachers.Count & "명 입력")
        If makers.Count > 0 Then basicText = basicText & "   · 입력: " & String.Join(", ", makers)
        SetStatus("r4", basicText, teachers.Count > 0 AndAlso basicDone >= teachers.Count)
        SetRailDone("s4", teachers.Count > 0 AndAlso basicDone >= teachers.Count)

        ' 전담 연간시간표
        Dim allNames As New HashSet(Of String)
        ' Three name sets are kept: all sources together, the local yearly store only, and the
        ' server only. The status row shows all three counts.
        Dim localNames As New HashSet(Of String)
        Dim serverNames As New HashSet(Of String)
        Try
            For Each pair In LanleNixDb.GetAllJeondamTeachers("연간", tyear)
                ' 이름만 normalises each name before it is compared. The teacher names are passed
                ' through the same function below, so the two sides match.
                Dim nm As String = JeondamGridStyle.이름만(If(pair.Item1, "")).Trim()
                If nm <> "" Then
                    allNames.Add(nm)
                    localNames.Add(nm)
                End If
            Next
        Catch
        End Try
        Try
            If EduApiClient.UseServerApi() Then
                Dim rows = EduApiClient.LoadYearSiganJeondam(sido, If(AppSettings.gSchool, ""), tyear)
                If rows IsNot Nothing Then
                    For Each row In rows
                        Dim nm As String = JeondamGridStyle.이름만(If(row.ContainsKey("교사명"), row("교사명"), "")).Trim()
                        If nm <> "" Then
                            allNames.Add(nm)
                            serverNames.Add(nm)
                        End If
                    Next
                End If
            End If
        Catch
        End Try
        ' Both semester tables add names only to allNames. A teacher found only there counts
        ' toward the total but toward neither the server nor the local figure.
        For Each hakki In New String() {"1학기", "2학기"}
            Try
                Dim dt As DataTable = LanleNixDb.Get전담시간표(hakki, tyear)
                If dt IsNot Nothing AndAlso dt.Columns.Contains("교사명") Then
                    For Each dr As DataRow In dt.Rows
                        Dim nm As String = JeondamGridStyle.이름만(If(dr("교사명"), "").ToString()).Trim()
                        If nm <> "" Then allNames.Add(nm)
                    Next
                End If
            Catch
            End Try
        Next
        Dim yearAny As Integer = 0
        Dim yearServer As Integer = 0
        Dim yearLocal As Integer = 0
        For Each teacherName In teachers
            Dim nm As String = JeondamGridStyle.이름만(teacherName).Trim()
            If allNames.Contains(nm) Then yearAny += 1
            If serverNames.Contains(nm) Then yearServer += 1
            If localNames.Contains(nm) Then yearLocal += 1
        Next
        ' With 5 teachers found 5, 3 and 2 times this reads "5 / 5명 입력  (서버 3 · 이 PC 2)", because
        ' the sources can overlap.
        SetStatus("r5", If(teachers.Count = 0, "—", yearAny & " / " & teachers.Count & "명 입력  (서버 " & yearServer & " · 이 PC " & yearLocal & ")"), teachers.Count > 0 AndAlso yearAny >= teachers.Count)
        SetRailDone("s5", teachers.Count > 0 AndAlso yearAny >= teachers.Count)

        ' 중복·배당 — 서버(또는 옛 DB)에서 백그라운드로 센다
        lblVDup.Text = "…"
        ' The placeholders stay until the worker thread posts its result back.
        lblVClash.Text = "…"
        SetStatus("r3", "서버 확인 중…", False)
        SetStatus("r6", "서버 확인 중…", False)
        ' Room name maps to capacity, built on the UI thread before queueing, so the worker only
        ' reads this dictionary. A capacity that cannot be parsed becomes 0 in TryParse and then 1
        ' through Math.Max.
        Dim Limits As New Dictionary(Of String, Integer)
        Try
            Dim roomTable As DataTable = LanleNixDb.Get학교특별실상세()
            If roomTable IsNot Nothing Then
                For Each dr As DataRow In roomTable.Rows
                    Dim roomName As String = If(dr(0), "").ToString().Trim()
                    Dim cap As Integer = 1
                    If roomTable.Columns.Count > 1 Then Integer.TryParse(If(dr(1), "1").ToString(), cap)
                    If roomName <> "" Then Limits(roomName) = Math.Max(1, cap)
                Next
            End If
        Catch
        End Try
        ' Each count starts at -1, meaning "not known". Server answers come first, and a negative
        ' server result is left as unknown.
        System.Threading.ThreadPool.QueueUserWorkItem(
            Sub()
                Dim _teacher1Count As Integer = -1
                Dim _teacher2Count As Integer = -1
                Dim _duplicateCount As Integer = -1
                Dim _clashCount As Integer = -1
                If EduApiClient.UseServerApi() Then
                    Try
                        Dim counts As Tuple(Of Integer, Integer) = EduApiClient.TukTeacher2Count(sido, schoolFull, tyear)
                        If counts IsNot Nothing Then
                            _teacher1Count = counts.Item1
                            _teacher2Count = counts.Item2
                        End If
                    Catch
                    End Try
                    Try
                        Dim dup As Integer = EduApiClient.TukPlanDupCount(sido, schoolFull, tyear)
                        If dup >= 0 Then _duplicateCount = dup
                    Catch
                    End Try
                    Try
                        Dim clash As Integer = EduApiClient.TukPlanClashCount(sido, schoolFull, tyear)
                        If clash >= 0 Then _clashCount = clash
                    Catch
                    End Try
                End If
                ' The older database is queried when any teacher or duplicate count is still
                ' unknown, or when the clash count is unknown. Each query fills only the counts
                ' that are still negative.
                If Not (_teacher1Count >= 0 AndAlso _teacher2Count >= 0 AndAlso _duplicateCount >= 0) OrElse _clashCount < 0 Then
                    Dim db As New Connector3.MariaDB()
                    Try
                        db.DBConnect = LegacyWebDb.ConnTuk
                        If db.Connect() Then
                            db.Close()
                            ' These count the TB_TEACHER2 rows for each semester. The text values
                            ' are passed through EscW before being placed in the SQL.
                            If _teacher1Count < 0 Then _teacher1Count = db.ExecuteCount(String.Format("Select Count(xID) From TB_TEACHER2 Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xHakki='1학기'", EscW(sido), EscW(schoolFull), EscW(tyear)))
                            db.Close()
                            If _teacher2Count < 0 Then _teacher2Count = db.ExecuteCount(String.Format("Select Count(xID) From TB_TEACHER2 Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xHakki='2학기'", EscW(sido), EscW(schoolFull), EscW(tyear)))
                            ' Each group of the same teacher, semester, day and period with more
                            ' than one plan row counts once. Two rows in one slot give 1, and so
                            ' do three.
                            If _duplicateCount < 0 Then
                                _duplicateCount = 0
                                db.Close()
                                If db.ExecuteRead(String.Format("Select xTeacher, xHakki, xDay, xTime, Count(xID) c From TB_PLAN Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xTeacher <> '' Group by xTeacher, xHakki, xDay, xTime Having Count(xID) > 1", EscW(sido), EscW(schoolFull), EscW(tyear))) Then
                                    While db.ReadNext()
                                        _duplicateCount += 1
                                    End While
                                End If
                            End If
                            ' Rows are grouped by room, semester, day and period. A group counts
                            ' as a clash when its row count is above the room's capacity from
                            ' Limits, or above 1 for a room not in Limits. With a capacity of 2,
                            ' three rows clash and two do not.
                            If _clashCount < 0 Then
                                _clashCount = 0
                                db.Close()
                                If db.ExecuteRead(String.Format("Select xTName, xHakki, xDay, xTime, Count(xID) c From TB_PLAN Where xSido='{0}' And xSchool='{1}' And xYear='{2}' And xTName <> '' Group by xTName, xHakki, xDay, xTime", EscW(sido), EscW(schoolFull), EscW(tyear))) Then
                                    While db.ReadNext()
                                        Dim roomKey As String = If(db.Read(0), "").ToString().Trim()
                                        Dim used As Integer = 0
                                        ' Column 4 is the Count(xID) value of each group.
                                        Integer.TryParse(If(db.Read(4), "0").ToString(), used)
                                        Dim limit As Integer = 1
                                        If Limits.ContainsKey(roomKey) Then limit = Limits(roomKey)
                                        If used > limit Then _clashCount += 1
                                    End While
                                End If
                            End If
                            db.Close()
                            db.[Exit]()
                        End If
                    Catch
                        ' On any failure the connection is closed and shut down, with each step
                        ' guarded on its own. Counts not filled by then stay at -1.
                        Try : db.Close() : Catch : End Try
                        Try : db.[Exit]() : Catch : End Try
                    End Try
                End If
                ' BeginInvoke runs the update on the UI thread. If the form's handle is already
                ' gone when the work ends, the call throws and the result is dropped.
                Try
                    BeginInvoke(New UiCallback(
                        Sub()
                            ' Unknown teacher counts for both semesters are treated as no
                            ' connection. The duplicate and clash counts are then not shown.
                            If _teacher1Count < 0 AndAlso _teacher2Count < 0 Then
                                lblVDup.Text = "서버 —"
                                lblVClash.Text = "서버 —"
                                SetStatus("r3", "특별실/전담 서버 연결 안 됨", False)
                                SetStatus("r6", "특별실/전담 서버 연결 안 됨", False)
                            Else
                                ' Unknown counts are clamped to 0 for display. For example, 20 and
                                ' -1 give "1학기 20행 · 2학기 0행 입력".
                                Dim rows1 As Integer = Math.Max(0, _teacher1Count)
                                Dim rows2 As Integer = Math.Max(0, _teacher2Count)
                                SetStatus("r3", If(rows1 + rows2 > 0, "1학기 " & rows1 & "행 · 2학기 " & rows2 & "행 입력", "미입력"), rows1 + rows2 > 0)
                                SetRailDone("s3", rows1 + rows2 > 0)
                                lblVDup.Text = Math.Max(0, _duplicateCount) & "건"
                                ' Red when duplicates were found. Otherwise the number turns
                                ' green, including an unknown count shown as "0건".
                                lblVDup.ForeColor = If(_duplicateCount > 0, Color.FromArgb(192, 57, 43), Color.FromArgb(30, 132, 73))
                                lblVClash.Text = Math.Max(0, _clashCount) & "건"
                                lblVClash.ForeColor = If(_clashCount > 0, Color.FromArgb(192, 57, 43), Color.FromArgb(30, 132, 73))
                                SetStatus("r6", If(Not (_duplicateCount > 0 OrElse _clashCount > 0), "중복 없음 ✔", "전담시간 중복 " & Math.Max(0, _duplicateCount) & "건 · 특별실 중복 " & Math.Max(0, _clashCount) & "건 — ⑥에서 확인"), _duplicateCount <= 0 AndAlso Not (_clashCount > 0))
                                ' The ⑧ rail mark needs both counts to be exactly 0, so an unknown
                                ' (-1) count never marks it, even though the status row above may
                                ' show green.
                                SetRailDone("s6", _duplicateCount = 0 AndAlso _clashCount = 0)
                            End If
                        End Sub))
                Catch
                End Try
            End Sub)
    End Sub

    ''' <summary>
    ''' Nothing becomes an empty string, each backslash is doubled and each single quote is doubled.
    ''' For example, "a\b" becomes "a\\b" and "O'K" becomes "O''K".
    ''' </summary>
    Private Shared Function EscW(t As String) As String
        Return If(t, "").Replace("\", "\\").Replace("'", "''")
    End Function

End Class
End Namespace
