' Shows a whole-school timetable in a FarPoint Spread grid with three selectable layouts, and
' exports it as a preview, HWPX or DOCX. The constructor sets the icon and caption colours, loads
' school settings if none are present yet, picks the layout from the registry and then from
' environment variables, and fills the semester box. Load maximizes the form, covers the grid with
' a loading panel, and then runs either the demo or the real load. The layout buttons all go
' through SetDesign, which saves the choice and re-renders. Export and the self-test both switch
' to layout 2 first and then drive the same export functions.
Imports System.IO
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Utils


Namespace Forms
Partial Public Class SchoolAllTimetableForm
    Inherits EduXtraForm

    ' ============================================================
    ' 학교 전체 시간표 한눈에 보기
    '
    ' 디자인 시안 3종: 1안(A) · 2안(B, 원본 시간표 형태) · 3안(C)
    ' 선택은 레지스트리에 저장(다음에 열 때 그대로).
    ' ============================================================

    Private ReadOnly basePath As String = AppSettings.GetBasePath()
    ''' <summary>
    ''' A full path that includes the hive name, because My.Computer.Registry.GetValue and SetValue
    ''' both take the hive as a prefix of the key name.
    ''' </summary>
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings\AllTimetable"

    ''' <summary>
    ''' Index-aligned with dayNames, so dayKeys(i) and dayNames(i) always name the same weekday,
    ''' Monday through Saturday.
    ''' </summary>
    Private ReadOnly dayKeys() As String = {"mon", "tue", "wed", "thu", "fri", "sat"}
    Private ReadOnly dayNames() As String = {"월", "화", "수", "목", "금", "토"}
    Private Const MAX_PERIOD As Integer = 8

    Private parsed As New Dictionary(Of String, Dictionary(Of Integer, WeekData))
    Private classStamp As New Dictionary(Of String, String)
    Private extraStamp As New Dictionary(Of String, String)
    Private jeondam As New Dictionary(Of String, Dictionary(Of Integer, WeekData))
    Private teacherOf As New Dictionary(Of String, String)
    ''' <summary>
    ''' Its Count is what the self-test expects the per-class document to hold, one table per entry.
    ''' </summary>
    Private classList As New List(Of Integer())
    ''' <summary>
    ''' Keyed by week number and looked up with CurrentWeekNum() for the export subtitle; a
    ''' SortedDictionary keeps the keys in ascending week order.
    ''' </summary>
    Private weekLabels As New SortedDictionary(Of Integer, String)

    Private extraKeys As New List(Of String)
    Private extraLabels As New Dictionary(Of String, String)
    Private extraCat As New Dictionary(Of String, String)
    Private extraTeacherWeek As New Dictionary(Of String, Dictionary(Of Integer, String()))
    Private extraBigyoEvents As New Dictionary(Of String, List(Of Object()))
    Private planOverlay As New Dictionary(Of String, Dictionary(Of Integer, String()))
    Private planTeacherOverlay As New Dictionary(Of String, Dictionary(Of Integer, String()))
    Private bigyoOverlay As New Dictionary(Of Integer, List(Of Object()))

    Private loadingBusy As Boolean = False
    Private suppressEvents As Boolean = False
    Private designStyle As Integer = 1
    Private demoMode As Boolean = False

    Private cardHost As FlowLayoutPanel = Nothing

    Private calForm As HangsaCalendarForm = Nothing
    ' 로딩(계산) 중 표를 가리는 흰 덮개. SpreadGrid 와 정확히 겹치므로 다른 화면 상태가 비치지 않음
    Private loadCover As Panel = Nothing

    Private rosterRows As List(Of Dictionary(Of String, String)) = Nothing

    Private components As System.ComponentModel.IContainer = Nothing

    <System.Runtime.InteropServices.DllImport("dwmapi.dll", EntryPoint:="DwmSetWindowAttribute")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    ' ---- 색상 ----
    Private Shared ReadOnly CINK As Color = Color.FromArgb(44, 58, 73)  ' 기본 글자색
    ''' <summary>
    ''' Maps a cell category string to its foreground colour from AppSettings; any other string,
    ''' including Nothing, falls back to the default ink colour CINK.
    ''' </summary>
    Private Shared Function CatColor(cat As String) As Color
        Select Case cat
            Case "jeondam" : Return AppSettings.ClrJeondamFg
            Case "event" : Return AppSettings.ClrEventFg
            Case "holiday" : Return AppSettings.ClrHolidayFg
            Case "fixed" : Return AppSettings.ClrFixedFg
            Case "bigyo" : Return AppSettings.ClrBigyoFg
        End Select
        Return CINK
    End Function
    ''' <summary>
    ''' Blends c into w with weight cw per channel: cw = 1 gives c and cw = 0 gives w. For example,
    ''' c = (200,100,0), w = white and cw = 0.25 gives R = 50 + 191.25, which rounds to 241, then G
    ''' = 216 and B = 191. Keep cw between 0 and 1, or a channel can leave 0–255 and Color.FromArgb
    ''' throws.
    ''' </summary>
    Private Shared Function Mix(c As Color, w As Color, cw As Double) As Color
        Return Color.FromArgb(CInt(c.R * cw + w.R * (1 - cw)), CInt(c.G * cw + w.G * (1 - cw)), CInt(c.B * cw + w.B * (1 - cw)))
    End Function
    ''' <summary>
    ''' The background counterpart of CatColor, with the same category strings; unknown categories
    ''' get plain white.
    ''' </summary>
    Private Shared Function SoftBg(cat As String) As Color
        Select Case cat
            Case "jeondam" : Return AppSettings.ClrJeondamBg
            Case "event" : Return AppSettings.ClrEventBg
            Case "holiday" : Return AppSettings.ClrHolidayBg
            Case "fixed" : Return AppSettings.ClrFixedBg
            Case "bigyo" : Return AppSettings.ClrBigyoBg
        End Select
        Return Color.White
    End Function

    Public Sub New()
        InitializeComponent()
        Try
            ' Takes the first embedded resource whose name ends with the icon file name. If none
            ' matches, or loading fails, the form keeps its default icon.
            Dim asm As System.Reflection.Assembly = System.Reflection.Assembly.GetExecutingAssembly()
            For Each resName As String In asm.GetManifestResourceNames()
                If resName.EndsWith("EasyEdu.ico") Then
                    Using ms_ As System.IO.Stream = asm.GetManifestResourceStream(resName)
                        Me.Icon = New System.Drawing.Icon(ms_)
                    End Using
                    Exit For
                End If
            Next
        Catch : End Try

        Try
            ' Reading Handle forces the window to be created, so the DWM calls below have a real
            ' hwnd. Their HRESULT is ignored, so a system that rejects these attributes just keeps
            ' the standard caption.
            Dim h As IntPtr = Me.Handle
            ' DWMWA_CAPTION_COLOR = 35 : 타이틀바 색상
            Dim cap As Integer = EasyEduColors.HeaderCaptionRef
            DwmSetWindowAttribute(h, 35, cap, 4)
            ' DWMWA_TEXT_COLOR = 36 : 타이틀 글자색 (흰색)
            Dim txt As Integer = &HFFFFFF
            DwmSetWindowAttribute(h, 36, txt, 4)
        Catch : End Try

        ' 학교 정보를 아직 받지 않았으면 .dat 에서 불러온다
        Try
            ' Loads school settings from the .dat file only when no year is set yet, treating both
            ' "" and "0" as unset.
            If (AppSettings.gYear = "" OrElse AppSettings.gYear = "0") Then AppSettings.LoadFromDatFile(basePath)
        Catch : End Try

        ' 디자인 시안: 기본 B(2안) / 마지막 선택 1안(A)·2안(B)·3안(C) 레지스트리 저장
        designStyle = 2
        Try
            ' Precedence: the default is 2, a stored registry value of 1–3 replaces it, and
            ' EASYEDU_TT_STYLE replaces both. For example, registry 3 with the variable set to "1"
            ' gives 1, while registry 5 is ignored and the default 2 stays. The environment choice
            ' is not written back; only SetDesign saves.
            Dim sv As Object = My.Computer.Registry.GetValue(REG_KEY, "Style", Nothing)
            If sv IsNot Nothing Then
                Dim sn As Integer
                If Integer.TryParse(sv.ToString(), sn) AndAlso sn >= 1 AndAlso sn <= 3 Then designStyle = sn
            End If
        Catch : End Try

        ' (시각 검증용) 환경변수로 시작 디자인/데모/학기 지정
        Dim styleEnv As String = Environment.GetEnvironmentVariable("EASYEDU_TT_STYLE")
        If styleEnv = "1" OrElse styleEnv = "2" OrElse styleEnv = "3" Then designStyle = CInt(styleEnv)
        demoMode = (Environment.GetEnvironmentVariable("EASYEDU_TT_DEMO") = "1")

        ' The flag stays raised while the semester box is filled and its first item selected, and
        ' is lowered right after.
        suppressEvents = True
        cboSem.Items.AddRange({"연간", "1학기", "2학기"})
        Dim semv As String = "연간"
        Dim semEnv As String = Environment.GetEnvironmentVariable("EASYEDU_TT_SEM")
        ' Only the three exact item texts are accepted from EASYEDU_TT_SEM; anything else leaves
        ' the annual view selected.
        If semEnv = "1학기" OrElse semEnv = "2학기" OrElse semEnv = "연간" Then semv = semEnv
        cboSem.SelectedItem = semv
        suppressEvents = False

        lblSchool.Text = If(demoMode, "이지에듀초등학교 (예시)", AppSettings.gSchool)
        headerLabel.Text = "학교 전체 시간표 한눈에 보기" & DesignSuffix()
        ApplyStyleButtons()
    End Sub

    Private Sub btnViewA_Click(sender As Object, e As EventArgs) Handles btnViewA.Click
        SetDesign(1)
    End Sub
    Private Sub btnViewB_Click(sender As Object, e As EventArgs) Handles btnViewB.Click
        SetDesign(2)
    End Sub
    Private Sub btnViewC_Click(sender As Object, e As EventArgs) Handles btnViewC.Click
        SetDesign(3)
    End Sub

    Private Sub SetDesign(n As Integer)
        ' Clicking the layout that is already active does nothing: no registry write and no
        ' re-render.
        If n = designStyle Then Return
        designStyle = n
        Try
            ' Saving comes before re-rendering, and a failed registry write is ignored, so the
            ' layout still changes for this session.
            My.Computer.Registry.SetValue(REG_KEY, "Style", n)
        Catch : End Try
        headerLabel.Text = "학교 전체 시간표 한눈에 보기" & DesignSuffix()
        ApplyStyleButtons()
        RenderWeek()
    End Sub

    ''' <summary>선택된 시안 버튼은 색을 넣어 두드러지게, 나머지는 흰 바탕에 파란 글자.</summary>
    Private Sub ApplyStyleButtons()
        Dim btns As Button() = {btnViewA, btnViewB, btnViewC}
        For i As Integer = 0 To 2
            ' Button index i stands for layout i + 1, so btnViewA is 1, btnViewB is 2 and btnViewC
            ' is 3.
            Dim sel As Boolean = (designStyle = i + 1)
            If sel Then
                btns(i).BackColor = Color.FromArgb(47, 111, 180)
                btns(i).ForeColor = Color.White
                btns(i).FlatAppearance.BorderColor = Color.FromArgb(47, 111, 180)
            Else
                btns(i).BackColor = Color.White
                btns(i).ForeColor = Color.FromArgb(47, 111, 180)
                btns(i).FlatAppearance.BorderColor = Color.FromArgb(180, 200, 220)
            End If
        Next
    End Sub

    Private Function DesignSuffix() As String
        Return ""
    End Function

    Private Sub SchoolAllTimetableForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 화면 전체로
        Try
            Me.WindowState = FormWindowState.Maximized
        Catch : End Try
        SetupLeftCalendar()
        ' 표에는 시간표 대신 로딩(계산) 중 덮개를 띄운다.
        ShowLoadingCover(True)
        ' The cover is shown before loading starts, so the grid never shows a half-built table
        ' while the data is read.
        If demoMode Then LoadDemo() Else StartLoad()
    End Sub

    ''' <summary>타 화면이 비치지 않도록 SpreadGrid 와 완전히 겹치는 흰 덮개에 계산 중 문구를 띄우거나 내린다.</summary>
    Private Sub ShowLoadingCover(on_ As Boolean)
        Try
            If on_ Then
                ' The cover is built lazily and rebuilt if it has been disposed; the same panel is
                ' reused on later calls.
                If loadCover Is Nothing OrElse loadCover.IsDisposed Then
                    loadCover = New Panel() With {.BackColor = Color.White}
                    Dim lbl As New Label() With {.Text = "학교 전체 시간표를 받고 있습니다…" & Environment.NewLine & Environment.NewLine & _
                        "학급 수에 따라 몇 초 걸립니다.", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter, _
                        .Font = New Font("맑은 고딕", 12.0F), .ForeColor = Color.FromArgb(120, 132, 145)}
                    loadCover.Controls.Add(lbl)
                End If
                Dim parent As Control = SpreadGrid.Parent
                ' With no parent to attach to, nothing is shown, and loading simply runs
                ' uncovered.
                If parent Is Nothing Then Return
                ' SpreadGrid 와 정확히 같은 자리·크기·도킹으로 겹쳐 다른 화면이 비치지 않게 한다
                loadCover.Bounds = SpreadGrid.Bounds
                loadCover.Anchor = SpreadGrid.Anchor
                loadCover.Dock = SpreadGrid.Dock
                ' The cover is added as a sibling of SpreadGrid in the same parent; BringToFront
                ' puts it above the grid in z-order.
                If Not parent.Controls.Contains(loadCover) Then parent.Controls.Add(loadCover)
                loadCover.BringToFront()
                loadCover.Visible = True
            Else
                ' Hiding only clears Visible and keeps the panel for the next load.
                If loadCover IsNot Nothing AndAlso Not loadCover.IsDisposed Then loadCover.Visible = False
            End If
        Catch : End Try
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        If demoMode Then LoadDemo() Else StartLoad()
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ' =================== 출력 (전체표 HWP) ===================
    Private Sub btnHwpAll_Click(sender As Object, e As EventArgs) Handles btnHwpAll.Click
        Try
            ' 원본 시간표형태(B안)으로 화면을 바꾸고, 그 화면을 잡아온다. (선택은 되돌리지 않음)
            If designStyle <> 2 Then SetDesign(2)
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            If sheet Is Nothing OrElse sheet.RowCount = 0 Then
                EduMsg.Show(Me, "먼저 시간표를 불러와 주세요.", "전체표 HWP")
                Return
            End If
            Dim tmp As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "전체시간표미리보기.html")
            ' Writes the HTML preview to the Temp path; an empty return string is treated as
            ' failure.
            Dim prev As String = DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.Build(sheet, 전체표제목(), 전체표부제(), tmp, "", "", False)
            If prev = "" Then
                EduMsg.Show(Me, "미리보기를 만들지 못했습니다.", "전체표 HWP")
                Return
            End If
            ' 전체표 모델로 HWPX(만든 뒤 연다) / DOCX 생성
            Dim form As New OutputPreviewForm()
            form.Setup(전체표제목(), prev, "")
            form.DocKind = "schoolall" : form.DocGrade = 0 : form.DocBan = 0
            ' Opens the new HWPX file with its associated program. A launch failure is ignored,
            ' but the path is still returned to the preview form.
            form.MakeHwp = Function(tag As String)
                               Dim f As String = 전체표모델로내보내기(False)
                               If f <> "" Then
                                   Try
                                       Process.Start(f)
                                   Catch : End Try
                               End If
                               Return f
                           End Function
            ' Same export as MakeHwp but with True to produce DOCX, and the result is not opened.
            form.MakeDocx = Function(tag As String) 전체표모델로내보내기(True)
            form.Show(Me)
        Catch ex As Exception
            EduMsg.Show(Me, "출력 중 문제가 생겼습니다: " & ex.Message, "전체표 HWP")
        End Try
    End Sub

    ''' <summary>외부 자동점검용(UI 흐름 + HWPX). 한 번 데모로 채워 생성하고 결과를 logPath(UTF-8)에 쓴다.</summary>
    Public Sub RunAllHwpSelfTest(logPath As String)
        Dim log As New System.Text.StringBuilder()
        Try
            ' The self-test leaves the form in demo mode, so later clicks on btnLoad also load
            ' demo data.
            demoMode = True
            LoadDemo()                      ' 데모 데이터로 표를 채운다
            If designStyle <> 2 Then SetDesign(2)  ' 원본 시간표형태
            Dim sheet As SheetView = SpreadGrid.ActiveSheet
            If sheet Is Nothing Then
                log.AppendLine("FAIL: 매트릭스 시트 없음")
            Else
                log.AppendLine("매트릭스 시트: 행" & sheet.RowCount & " · 열" & sheet.ColumnCount & "  (제목=" & 전체표제목() & " / 부제=" & 전체표부제() & ")")
                ' (1) 전체표 고유 모델 → HWPX
                Dim p1 As String = 전체표모델로내보내기(False)
                log.AppendLine("HWPX 경로: " & p1)
                If p1 <> "" AndAlso File.Exists(p1) Then
                    Dim sz As Long = New FileInfo(p1).Length
                    ' A file larger than 800 bytes counts as PASS; a missing file is logged as a
                    ' separate FAIL.
                    log.AppendLine("파일 크기: " & sz & " bytes → " & If(sz > 800, "PASS", "FAIL(너무 작음)"))
                Else
                    log.AppendLine("FAIL: HWPX 파일이 생성되지 않음")
                End If
            End If
            ' (2) 학급별 — 학급마다 표가 하나씩 나와야 한다
            Try
                Dim doc As DevExpress.WindowsMailClient.Win.Modules.Output.Hwpx문서 = 학급별문서()
                Dim tbl As Integer = 0
                If doc IsNot Nothing Then
                    For Each bb As Object In doc.블록들
                        If TypeOf bb Is DevExpress.WindowsMailClient.Win.Modules.Output.Hwpx표 Then tbl += 1
                    Next
                End If
                Dim p2 As String = 학급별모델로내보내기(False)
                Dim sz2 As Long = If(p2 <> "" AndAlso File.Exists(p2), New FileInfo(p2).Length, 0)
                ' PASS needs one table per class, at least one table, and a file larger than 800
                ' bytes. For example, 12 classes with 12 tables and 5000 bytes passes; 11 tables
                ' gives "확인 필요".
                log.AppendLine("[학급별] 표 " & tbl & "개(학급수 " & classList.Count & ") · 파일 " & sz2 & " bytes → " _
                    & If(tbl = classList.Count AndAlso tbl > 0 AndAlso sz2 > 800, "PASS", "확인 필요"))
                log.AppendLine("[학급별] 경로: " & p2)
            Catch ex2 As Exception
                log.AppendLine("[학급별] 예외: " & ex2.Message)
            End Try
        Catch ex As Exception
            log.AppendLine("ERROR: " & ex.ToString())
        End Try
        ' UTF8Encoding(True) writes a byte-order mark. A failure to write the log is ignored, so
        ' the caller sees no log file.
        Try : File.WriteAllText(logPath, log.ToString(), New System.Text.UTF8Encoding(True)) : Catch : End Try
    End Sub

    Private Function 전체표제목() As String
        Return AppSettings.gSchool & " 전체 시간표"
    End Function
    Private Function 전체표부제() As String
        Dim semw As String = ""
        Try
            If cboSem IsNot Nothing AndAlso cboSem.SelectedItem IsNot Nothing Then semw = cboSem.SelectedItem.ToString()
        Catch : End Try
        Dim wl As String = ""
        ' When the week has no label, TryGetValue leaves wl as Nothing, and VB compares Nothing as
        ' equal to "", so only the semester text is used.
        Try : weekLabels.TryGetValue(CurrentWeekNum(), wl) : Catch : End Try
        ' Example: "1학기" with label "3주" gives "1학기  3주". With no semester selected, Trim drops
        ' the leading spaces.
        Return (semw & If(wl <> "", "  " & wl, "")).Trim()
    End Function
End Class
End Namespace
