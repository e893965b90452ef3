' Builds the home window of a teacher's workspace and keeps its normal-state window on screen. The
' constructor seeds required data, hides the form with zero opacity, reads the school, term, class
' and teacher from AppSettings into string fields through fallback helpers, and then calls
' BuildUI. The factory helpers here create fonts, gradient, solid and transparent panels, labels,
' and rounded clipping regions. Two paths guard placement: WndProc posts 창을화면안으로 after a restore
' resize, and OnResizeEnd calls it directly; both do nothing while _자리보정중 or _시작배치중 is set.
' 보통자리바로잡기 separately resets the stored restore rectangle when it is too small or lies off the
' working area.
Imports DevExpress.XtraEditors

Namespace Forms
Partial Public Class HomeForm
    Inherits EduXtraForm

    ' ── 색상 팔레트 (v10) ─────────────────────────────────────
    Private ReadOnly cSideTop    As Color = Color.FromArgb(58, 143, 208)
    Private ReadOnly cSideBot    As Color = Color.FromArgb(36, 112, 173)
    Private ReadOnly cTopTop    As Color = Color.FromArgb(58, 143, 208)
    Private ReadOnly cTopBot    As Color = Color.FromArgb(36, 112, 173)
    Private ReadOnly cPage      As Color = Color.FromArgb(238, 243, 248)
    Private ReadOnly _headerColor As Color = Color.FromArgb(31, 94, 146)
    Private ReadOnly cText      As Color = Color.FromArgb(44, 62, 80)
    Private ReadOnly cGray      As Color = Color.FromArgb(120, 134, 148)
    Private ReadOnly cChip      As Color = Color.FromArgb(214, 232, 248)
    Private ReadOnly cOnline    As Color = Color.FromArgb(106, 188, 138)
    Private ReadOnly cIdent     As Color = Color.FromArgb(214, 232, 248)
    Private ReadOnly cIdentBadge  As Color = Color.FromArgb(92, 158, 208)
    Private ReadOnly cGlassText   As Color = Color.FromArgb(31, 94, 146)
    Private ReadOnly cGlassSub    As Color = Color.FromArgb(78, 122, 158)
    Private ReadOnly cWhite     As Color = Color.White
    Private ReadOnly tgImportant As Color = Color.FromArgb(231, 76, 60)
    Private ReadOnly tgSubmit    As Color = Color.FromArgb(224, 138, 46)
    Private ReadOnly tgUrgent    As Color = Color.FromArgb(214, 48, 49)
    Private ReadOnly tgUpdate    As Color = Color.FromArgb(39, 174, 96)
    Private ReadOnly tgNotice    As Color = Color.FromArgb(45, 128, 192)
    Private ReadOnly ddNormal    As Color = Color.FromArgb(154, 167, 179)

    ' ── 사용자 데이터 ─────────────────────────────────────────
    Private sSchool      As String
    Private sYearHak     As String
    Private sGradeClass  As String
    Private sTeacher     As String
    Private sAvatar      As String
    Private sSido        As String

    ' ── UI 레퍼런스 ───────────────────────────────────────────
    Private topPanel     As PanelControl
    Private utilChips As New List(Of Control)
    Private recentCards As New List(Of Control)
    Private recentEls As New List(Of DevExpress.XtraBars.Navigation.AccordionControlElement)

    Private vb6Bar As Panel
    Private boardHost As Panel
    Private boardLeft As Panel
    Private boardRight As Panel
    Private schedGroup As GroupControl
    Private schoolNotices As List(Of String())
    Private eduNotices As List(Of String())
    Private schoolShowAll As Boolean = False
    Private eduShowAll As Boolean = False
    Private Const NoticePreviewCount As Integer = 5

    ' 공유 공지 — 제목 키 / 이름 리스트
    Private shareAlertKeys  As List(Of String) = Nothing
    Private shareAutoNames  As List(Of String) = Nothing
    Private sidePanel    As PanelControl
    Private headPanel    As Control
    Private footPanel    As Control
    Private accCtl As DevExpress.XtraBars.Navigation.AccordionControl
    Private menuActions As New Dictionary(Of String, Action)
    Private autoOpenedBigyo As Boolean = False
    Private _onlineMode    As Boolean = False
    Private chipOnline     As Control = Nothing
    Private _chatChip As Control = Nothing
    Private chipSave     As PanelControl = Nothing
    Private identityChip As PanelControl = Nothing
    Private lblSaveTxt   As LabelControl = Nothing
    Private accSide As DevExpress.XtraBars.Navigation.AccordionControl
    Private alertPanel       As Panel = Nothing
    Private Const FIXED_TOP_COUNT As Integer = 7
    Private deferredLayouts As New List(Of Action)            ' ★ 지연 렌더링
    Private _자리보정중 As Boolean = False   ' 화면에 밀어넣는 동안 스스로 다시 부르는 일을 막는다
    ''' <summary>
    ''' Starts True, so both the WM_SIZE hook and 창을화면안으로 do nothing until it is cleared.
    ''' </summary>
    Private _시작배치중 As Boolean = True
    ''' <summary>
    ''' Caps the homeguard.log stack dumps written by WndProc at 20 per form instance.
    ''' </summary>
    Private _보루기록수 As Integer = 0
    ' 창 자리 기억 열쇠
    Private ReadOnly WinKey As String = AppSettings.RegRoot & "\HomeWin"
    Private _lblMyVer As XtraEditors.LabelControl = Nothing
    Private _footRelayout As Action = Nothing ' 하단 재배치 위임
    Private _이력숨김 As Boolean = False
    ''' <summary>
    ''' The ordinal comparer makes keys match only on exact characters, with no case or culture
    ''' folding.
    ''' </summary>
    Private ReadOnly _항목갈래 As New Dictionary(Of String, String)(StringComparer.Ordinal)

    ''' <summary>
    ''' Before GetWindowPlacement is called, the struct's length must be set to its marshalled size,
    ''' as 보통자리바로잡기 does.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="GetWindowPlacement")>
    Private Shared Function GetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
    End Function
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SetWindowPlacement")>
    Private Shared Function SetWindowPlacement(ByVal hWnd As IntPtr, ByRef lpwndpl As WINDOWPLACEMENT) As Boolean
    End Function
    <System.Runtime.InteropServices.DllImport("user32.dll", EntryPoint:="SendMessage")>
    Private Shared Function SendMessage(ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As IntPtr
    End Function
    Private Const WM_SETREDRAW As Integer = &HB
    Private independentForms As New Dictionary(Of Type, Form)
    Private ReadOnly RecentKey As String = AppSettings.RegRoot & "\Recent"
    Private vb6Items As New List(Of Vb6MenuItem)
    Private vb6Hover As Vb6MenuItem = Nothing
    Private vb6Scale As Double = 1.0
    Private vb6LastW As Integer = -1
    Private vb6Style  As Integer = 0
    Private Const Vb6DesignW As Integer = 992
    Private _점검사항마지막 As DateTime = DateTime.MinValue
    ''' <summary>
    ''' Enabled is set in the initializer, so this WithEvents timer ticks every 2000 ms from the
    ''' moment the form is constructed.
    ''' </summary>
    Private WithEvents _작업폼타이머 As New System.Windows.Forms.Timer() With {.Interval = 2000, .Enabled = True}
    Private _repDot As System.Windows.Forms.Label = Nothing
    Private _myRepToken As Integer = 0
    Private components As System.ComponentModel.IContainer = Nothing

    ''' <summary>
    ''' WS_EX_COMPOSITED makes Windows paint the form and all child controls bottom-to-top through
    ''' one off-screen buffer. This cuts flicker across nested panels, but every repaint becomes
    ''' heavier.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams As System.Windows.Forms.CreateParams
        Get
            Dim cp = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or &H2000000 ' WS_EX_COMPOSITED
            Return cp
        End Get
    End Property
    Private Shared rosterGateShown As Boolean = False
    ''' <summary>
    ''' Public and Shared, so any code can set it and the value applies to every HomeForm instance.
    ''' </summary>
    Public Shared 종료중 As Boolean = False

    ''' <summary>
    ''' An EASYEDU_ASID environment value takes priority over settings. AppSettings.Is비교과 is used
    ''' only when that value is empty or when the lookup throws.
    ''' </summary>
    Private Function Is비교과() As Boolean
        Try
            Dim asid = System.Environment.GetEnvironmentVariable("EASYEDU_ASID")
            If Not String.IsNullOrEmpty(asid) Then
                Dim id = asid.Trim()
                ' A 비- prefix decides the result without any database lookup.
                If id.StartsWith("비-") Then Return True
                Dim r = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학반ById(id)
                ' When a row is found, the result is True only if its 구분 column is exactly 비교과. No
                ' row returns False, with no fallback to settings.
                If r IsNot Nothing Then Return RowStr(r("구분")) = "비교과"
                Return False
            End If
        Catch
        End Try
        Return AppSettings.Is비교과()
    End Function
    Public Sub New()
        InitializeComponent()
        ' home.db 필수 자료 보증 시드
        Try
            ' Any seeding exception is swallowed so the form still opens.
            DevExpress.WindowsMailClient.Win.Services.EssentialSeedService.SeedIfEmpty()
        Catch
        End Try
        Opacity = 0
        ' Context fields are filled before BuildUI runs.
        LoadContext()
        BuildUI()
    End Sub

    ' 사용자 데이터 읽기
    Private Sub LoadContext()
        sSchool = SafeStr(Function() AppSettings.gSchool, "사랑사랑초등학교")
        sYearHak = AppSettings.gYear & "학년도 " & SafeStr(Function() AppSettings.gHakki, "1학기")
        ' SafeInt treats zero or a negative value as missing, so an unset grade becomes 3 and an
        ' unset class becomes 1.
        Dim nHaknyun = SafeInt(Function() AppSettings.gHaknyun, 3)
        Dim nBan = SafeInt(Function() AppSettings.gBan, 1)
        ' 전담·비교과는 반 개념 없이
        If AppSettings.gTeacherType = "전담" OrElse AppSettings.gTeacherType = "비교과" Then
            sGradeClass = ""
        Else
            sGradeClass = nHaknyun & "학년 " & AppSettings.반라벨(nBan)
        End If
        sTeacher = SafeStr(Function() AppSettings.gTeacher, "김선생")
        sSido = SafeStr(Function() AppSettings.gCity, "대전")
        sAvatar = If(sTeacher.Length > 0, sTeacher.Substring(0, 1), "E")
    End Sub
    ''' <summary>
    ''' Returns the getter's value unless it throws or returns null, empty or whitespace. In those
    ''' cases fallback is returned; for example, a blank gSchool yields 사랑사랑초등학교.
    ''' </summary>
    Private Function SafeStr(getter As Func(Of String), fallback As String) As String
        Try
            Dim v = getter.Invoke()
            If Not String.IsNullOrWhiteSpace(v) Then Return v
        Catch
        End Try
        Return fallback
    End Function
    ''' <summary>
    ''' Integer version of SafeStr: an exception and any value of 0 or less both return fallback.
    ''' </summary>
    Private Function SafeInt(getter As Func(Of Integer), fallback As Integer) As Integer
        Try
            Dim v = getter.Invoke()
            If v > 0 Then Return v
        Catch
        End Try
        Return fallback
    End Function
    Private Function MF(size As Single, Optional bold As Boolean = False) As Font
        Return New Font("맑은 고딕", size, If(bold, FontStyle.Bold, FontStyle.Regular))
    End Function
    Private Function EF(size As Single) As Font
        Return New Font("Segoe UI Emoji", size)
    End Function


    ''' <summary>
    ''' Paints a vertical gradient from c1 at the top to c2 at the bottom. UseBackColor must be
    ''' True, or the appearance colors are ignored.
    ''' </summary>
    Private Function GradPanel(c1 As Color, c2 As Color) As PanelControl
        Dim p As New PanelControl()
        p.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        p.Appearance.BackColor = c1
        p.Appearance.BackColor2 = c2
        p.Appearance.GradientMode = System.Drawing.Drawing2D.LinearGradientMode.Vertical
        p.Appearance.Options.UseBackColor = True
        Return p
    End Function
    Private Function SolidPanel(bg As Color) As PanelControl
        Dim p As New PanelControl()
        p.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        p.Appearance.BackColor = bg
        p.Appearance.Options.UseBackColor = True
        Return p
    End Function
    Private Function ClearPanel() As PanelControl
        Dim p As New PanelControl()
        p.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        p.Appearance.Options.UseBackColor = False ' 부모 배경 상속 → 전체가 한 톤
        Return p
    End Function
    ''' <summary>
    ''' Only MiddleCenter produces centered text; every other alignment becomes left (Near), and
    ''' vertical alignment is always centered. AutoSize is off, so the caller must set the bounds.
    ''' </summary>
    Private Function Lbl(text As String, f As Font, fore As Color, Optional align As ContentAlignment = ContentAlignment.MiddleLeft) As LabelControl
        Dim l As New LabelControl()
        l.Text = text : l.Font = f : l.Appearance.ForeColor = fore
        l.Appearance.Options.UseForeColor = True : l.Appearance.Options.UseFont = True
        l.Appearance.TextOptions.HAlignment = If(align = ContentAlignment.MiddleCenter,
                        DevExpress.Utils.HorzAlignment.Center, DevExpress.Utils.HorzAlignment.Near)
        l.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        l.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        Return l
    End Function
    ''' <summary>
    ''' Rounds the control now and again on every size change. The lambda handler is never removed.
    ''' </summary>
    Private Sub RoundCtl(c As Control, r As Integer)
        AddHandler c.SizeChanged, Sub() ApplyRound(c, r)
        ApplyRound(c, r)
    End Sub

    ''' <summary>
    ''' Clips the control to a rounded rectangle built from four corner arcs. For example, a 100×30
    ''' control with r=20 gives d=min(40,30)=30, so both ends become full semicircles.
    ''' </summary>
    Private Sub ApplyRound(c As Control, r As Integer)
        Dim w = c.Width, h = c.Height
        ' Controls too small to round keep their existing region.
        If w <= 2 OrElse h <= 2 Then Return
        ' 지름은 짧은 변을 넘지 않게
        Dim d = System.Math.Min(r * 2, System.Math.Min(w, h))
        If d < 2 Then Return
        Using gp As New System.Drawing.Drawing2D.GraphicsPath()
        gp.AddArc(0, 0, d, d, 180, 90)
        gp.AddArc(w - d, 0, d, d, 270, 90)
        gp.AddArc(w - d, h - d, d, d, 0, 90)
        gp.AddArc(0, h - d, d, d, 90, 90)
        gp.CloseFigure()
        Dim oldRegion = c.Region
        c.Region = New Region(gp)
        ' The replaced Region is disposed because a Region holds a GDI handle.
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub
    ''' <summary>
    ''' Places an optional emoji label 26 px wide at x and the text 30 px to its right; with an
    ''' empty emoji the text starts at x. Both labels use height rowH.
    ''' </summary>
    Private Sub IconText(parent As Control, x As Integer, y As Integer, emoji As String, emSize As Single, txt As String, txtFont As Font, fore As Color, Optional txtWidth As Integer = 180, Optional rowH As Integer = 24)
        If emoji <> "" Then
            Dim em = Lbl(emoji, EF(emSize), fore, ContentAlignment.MiddleCenter)
            em.SetBounds(x, y, 26, rowH)
            parent.Controls.Add(em)
        End If
        Dim t = Lbl(txt, txtFont, fore, ContentAlignment.MiddleLeft)
        t.SetBounds(x + If(emoji = "", 0, 30), y, txtWidth, rowH)
        parent.Controls.Add(t)
    End Sub

    ''' <summary>
    ''' Resets the stored normal-state rectangle to a centered size, capped at 1460×968 and at the
    ''' working area minus 60 px, and raised to MinimumSize where that fits. A 1920×1040 area at the
    ''' origin gives 1460×968 at (230,36). A 1366×728 area gives 1306×668 at (30,30), unless
    ''' MinimumSize is larger.
    ''' </summary>
    Private Sub 보통자리바로잡기()
        Try
            If Not Me.IsHandleCreated Then Return
            Dim wa = Screen.FromHandle(Me.Handle).WorkingArea
            Dim w = Math.Min(1460, wa.Width - 60)
            Dim h = Math.Min(968, wa.Height - 60)
            w = Math.Max(w, Math.Min(Me.MinimumSize.Width, wa.Width))
            h = Math.Max(h, Math.Min(Me.MinimumSize.Height, wa.Height))
            Dim x = wa.X + Math.Max(0, (wa.Width - w) \ 2)
            Dim y = wa.Y + Math.Max(0, (wa.Height - h) \ 2)

            Dim wp As New WINDOWPLACEMENT()
            wp.length = System.Runtime.InteropServices.Marshal.SizeOf(GetType(WINDOWPLACEMENT))
            If Not GetWindowPlacement(Me.Handle, wp) Then Return
            ' The restore rectangle is read as offsets from the working area, so wa.X and wa.Y are
            ' added before comparing it in screen coordinates.
            Dim cur As New Rectangle(wp.rcLeft + wa.X, wp.rcTop + wa.Y, wp.rcRight - wp.rcLeft, wp.rcBottom - wp.rcTop)
            ' The stored position is kept when it is at least 300×300 and lies wholly inside the
            ' working area.
            If cur.Width >= 300 AndAlso cur.Height >= 300 AndAlso wa.Contains(cur) Then Return

            wp.rcLeft = x - wa.X
            wp.rcTop = y - wa.Y
            wp.rcRight = wp.rcLeft + w
            wp.rcBottom = wp.rcTop + h
            wp.flags = 0
            SetWindowPlacement(Me.Handle, wp)
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The base handles the message first. The code then reacts only to WM_SIZE (&amp;H5) with
    ''' SIZE_RESTORED (wParam 0), and only while no correction or startup placement is running and
    ''' the form is visible.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        MyBase.WndProc(m)
        Try
            ' WM_SIZE / SIZE_RESTORED
            If m.Msg = &H5 AndAlso m.WParam.ToInt32() = 0 AndAlso Not Me._자리보정중 AndAlso Not Me._시작배치중 AndAlso Me.Visible Then
                ' 증거: 스택을 기록
                Try
                    If Me._보루기록수 < 20 Then
                        Me._보루기록수 += 1
                        ' Each of the first 20 entries appends bounds, working area and at most
                        ' six stack frames containing EasyEdu or DevExpress.WindowsMailClient to
                        ' homeguard.log beside the executable. Logging failures are ignored.
                        Dim frames = System.Environment.StackTrace.Split(ChrW(10))
                        Dim mine = frames.Where(Function(x) x.Contains("EasyEdu") OrElse x.Contains("DevExpress.WindowsMailClient")).Take(6)
                        Dim p = System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "homeguard.log")
                        System.IO.File.AppendAllText(p, DateTime.Now.ToString("MM-dd HH:mm:ss ") & "SIZE_RESTORED bounds=" & Me.Bounds.ToString() & " 화면=" & System.Windows.Forms.Screen.FromHandle(Me.Handle).WorkingArea.ToString() & ChrW(13) & ChrW(10) & String.Join(ChrW(13) & ChrW(10), mine.Select(Function(x) "    " & x.Trim())) & ChrW(13) & ChrW(10))
                    End If
                Catch
                End Try
                ' The clamp is posted so it runs after the current size message finishes, and
                ' 창을화면안으로 re-checks its guards when it runs.
                Me.BeginInvoke(New Action(AddressOf 창을화면안으로))
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Clamps the normal-state window to its screen's working area. The size shrinks to fit, but
    ''' not below MinimumSize where that fits, and then the origin is pulled inside. For example,
    ''' with a 1920×1040 area at the origin, bounds (1800,100,1000,700) become (920,100,1000,700).
    ''' </summary>
    Private Sub 창을화면안으로()
        If Me._자리보정중 OrElse Me._시작배치중 Then Return
        If Me.WindowState <> FormWindowState.Normal Then Return
        If Not Me.IsHandleCreated OrElse Not Me.Visible Then Return
        Try
            Dim wa = Screen.FromHandle(Me.Handle).WorkingArea
            Dim r = Me.Bounds
            Dim w = Math.Min(r.Width, wa.Width)
            Dim h = Math.Min(r.Height, wa.Height)
            If Me.MinimumSize.Width > 0 Then w = Math.Max(w, Math.Min(Me.MinimumSize.Width, wa.Width))
            If Me.MinimumSize.Height > 0 Then h = Math.Max(h, Math.Min(Me.MinimumSize.Height, wa.Height))
            Dim x = Math.Max(wa.X, Math.Min(r.X, wa.Right - w))
            Dim y = Math.Max(wa.Y, Math.Min(r.Y, wa.Bottom - h))
            ' When nothing changes, Bounds is not set, so no further resize messages are raised.
            If x = r.X AndAlso y = r.Y AndAlso w = r.Width AndAlso h = r.Height Then Return
            ' Setting Bounds raises WM_SIZE again, and this flag makes that nested path return at
            ' once.
            Me._자리보정중 = True
            Try
                Me.Bounds = New Rectangle(x, y, w, h)
            Finally
                Me._자리보정중 = False
            End Try
        Catch
            Me._자리보정중 = False
        End Try
    End Sub

    ''' <summary>
    ''' Also clamps after a user move or resize ends; 창을화면안으로 ignores this call unless the window is
    ''' in Normal state.
    ''' </summary>
    Protected Overrides Sub OnResizeEnd(e As EventArgs)
        MyBase.OnResizeEnd(e)
        창을화면안으로()
    End Sub

End Class

End Namespace
