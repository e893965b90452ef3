' An administrator screen for editing curriculum originals, one per grade, semester, subject and
' publisher, in a spreadsheet grid. Selecting a subject node or a semester button updates the cur*
' fields. RefreshPublishers then rebuilds the publisher combo and settles curPublisher, and only
' after that can LoadCurrent reset the grid template and fill it. The fill comes from the web
' through a TTL cache, or from the local master DB JSON when the web has no rows. After the form
' is shown, a thread-pool job preloads the same cache keys for the current grade, so both caches
' are guarded by locks. Saving backs up the master DB, stores local JSON, writes a .ss7 copy,
' drops the cache key and uploads the rows to the web.
Imports System.Drawing.Drawing2D
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class OriginalManagerForm
    Inherits EduXtraForm

#Region " 상태 "
    ''' <summary>
    ''' Current selection shared by every load, save and label method. InitFromSettings replaces
    ''' these defaults, and the tree, semester and combo handlers change them later.
    ''' </summary>
    Private curGrade As Integer = 3
    Private curHakki As String = "1학기"
    Private curSubjectCode As String = "국"
    Private curSubjectName As String = "국어"
    ''' <summary>
    ''' Starts empty, so the first RefreshPublishers cannot find it in the list and replaces it with
    ''' the first sorted publisher.
    ''' </summary>
    Private curPublisher As String = ""

    ''' <summary>
    ''' The year is captured once when the form is built, so a later change to AppSettings.gYear
    ''' does not reach keys, file names or saves made by this form.
    ''' </summary>
    Private ReadOnly tyear As String = AppSettings.gYear
    ''' <summary>
    ''' Background colour of the active semester button, applied by StyleHakki.
    ''' </summary>
    Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrChipOff As Color = Color.FromArgb(74, 150, 200)

    ' 프로그램자료 폴더 (파일 백업 포함 경로)
    Private ReadOnly ss9Dir As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료")

    ''' <summary>
    ''' Maps one-letter subject codes to display names. BuildTree and AfterSelect fall back to the
    ''' bare code when a code is missing here.
    ''' </summary>
    Private ReadOnly subjectNames As New Dictionary(Of String, String) From {
        {"국", "국어"},   {"수", "수학"},   {"사", "사회"},  {"과", "과학"},
        {"영", "영어"},   {"음", "음악"},   {"미", "미술"},  {"체", "체육"},
        {"도", "도덕"},   {"실", "실과"},
        {"바", "바른생활"}, {"슬", "슬기로운생활"}, {"즐", "즐거운생활"}, {"통", "통합교과"}
    }
    ''' <summary>
    ''' Colour of the dot drawn before each subject node. treeSubject_DrawNode uses white for any
    ''' code not listed.
    ''' </summary>
    Private ReadOnly subjectDots As New Dictionary(Of String, Color) From {
        {"국", Color.FromArgb(231, 76, 60)},
        {"수", Color.FromArgb(39, 174, 96)},
        {"사", Color.FromArgb(243, 156, 18)},
        {"과", Color.FromArgb(22, 160, 133)},
        {"영", Color.FromArgb(142, 68, 173)},
        {"음", Color.FromArgb(211, 84, 0)},
        {"미", Color.FromArgb(133, 193, 233)},
        {"체", Color.FromArgb(192, 57, 43)},
        {"도", Color.FromArgb(127, 140, 141)},
        {"실", Color.FromArgb(52, 73, 94)},
        {"바", Color.FromArgb(26, 188, 156)},
        {"슬", Color.FromArgb(155, 89, 182)},
        {"즐", Color.FromArgb(241, 196, 15)},
        {"통", Color.FromArgb(52, 152, 219)}
    }

    ''' <summary>
    ''' Subject codes for grades 1–2, 3–4 and 5–6, chosen by CodesForGrade. Their order sets the
    ''' tree order and the preload order. The first entry is the subject SelectInitialSubject picks.
    ''' </summary>
    Private ReadOnly codes12() As String = {"국", "수", "바", "슬", "즐", "통"}
    Private ReadOnly codes34() As String = {"국", "사", "도", "수", "과", "체", "음", "미", "영"}
    Private ReadOnly codes56() As String = {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영"}

    ''' <summary>
    ''' Sorted publisher names currently in the combo. isRefreshingPubs is true while the combo is
    ''' being refilled, so SelectedIndexChanged does not start a second load.
    ''' </summary>
    Private curPublishers As New List(Of String)
    Private isRefreshingPubs As Boolean = False
    ''' <summary>
    ''' Label text that AddNewPublisherOriginal refuses to accept as a publisher name.
    ''' </summary>
    Private Const NewPubItem As String = "+ 새 출판사 등록…"

    ' 웹 출판사 목록(GradeHaksuList) 캐시 — 학년|학기 단위. keyed-by-code 출판사 콤보용.
    Private ReadOnly webPubCache As New Dictionary(Of String, DataTable)
    ''' <summary>
    ''' isLoading is true for the duration of LoadCurrent. curSourceInfo records whether the grid
    ''' came from the web or the local fallback and is appended to the breadcrumb label.
    ''' </summary>
    Private isLoading As Boolean = False
    Private curSourceInfo As String = ""
    ''' <summary>
    ''' The template path last opened and its row count. LoadGridTemplate compares against these to
    ''' clear the open sheet instead of reopening the file.
    ''' </summary>
    Private loadedTemplateFile As String = ""
    Private loadedTemplateRows As Integer = 0

    ' CurriGet 결과 캐시 — 헤더 선로딩과 과목 클릭이 동일 키를 쓰므로 프리필이 곧바로 적중.
    ' Tuple(uploadDate). 키: grade|hakki|code|webPub. TTL 안에서만 유효.
    Private ReadOnly curriGetCache As New Dictionary(Of String, Tuple(Of DataTable, String, Date))
    ''' <summary>
    ''' curriGetLock guards every read and write of curriGetCache across the UI and preload threads.
    ''' With a 300-second TTL, an entry stored at second 0 is served until just before second 300,
    ''' and the first lookup at or after 300 fetches again.
    ''' </summary>
    Private ReadOnly curriGetLock As New Object
    Private Const CurriCacheTtlSec As Integer = 300

    ''' <summary>
    ''' Read once when the form is built; toggling the variable later has no effect on this
    ''' instance.
    ''' </summary>
    Private ReadOnly perfOn As Boolean = _
        System.Environment.GetEnvironmentVariable("LANLENIX_910_PERF") = "1"
    Private Sub PerfLog(msg As String)
        ' Logging is on only when LANLENIX_910_PERF is exactly "1". Write errors are swallowed.
        If Not perfOn Then Return
        Try
            System.IO.File.AppendAllText(
                System.IO.Path.Combine(System.AppContext.BaseDirectory, "910load.log"),
                Date.Now.ToString("HH:mm:ss.fff") & "  " & msg & System.Environment.NewLine,
                New System.Text.UTF8Encoding(True))
        Catch : End Try
    End Sub
#End Region

#Region " 초기화 "
    ''' <summary>
    ''' InitializeComponent must run first because the button rounding and lblUser assignment touch
    ''' controls it creates. Tree building and the first data load wait until OnLoad.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ApplyRoundedButtons()
        InitFromSettings()
        ' Re-stretches the columns whenever the spread is resized, because the final width is not
        ' known when the template opens.
        AddHandler fpSpread.SizeChanged, AddressOf OnGridSizeChanged
    End Sub

    ' ★ 시트/캔버스 크기가 바뀌면(폼이 화면에 제대로 맞춰질 때) 마지막 열을
    '   다시 늘려 빈 영역 없이 꽉 채운다. LoadGridTemplate 시점엔 쉬트 폭이
    '   아직 확정 전이라 여기서 한 번 더 호출.
    Private Sub OnGridSizeChanged(sender As Object, e As EventArgs)
        Try : StretchLastColumn() : Catch : End Try
    End Sub

    Private Sub InitFromSettings()
        ' A grade outside 1..6 falls back to 3. The semester is second only when the setting
        ' contains "2", so an empty value or anything else selects the first semester.
        curGrade = If(AppSettings.gHaknyun >= 1 AndAlso AppSettings.gHaknyun <= 6, AppSettings.gHaknyun, 3)
        curHakki = If(AppSettings.gHakki.Contains("2"), "2학기", "1학기")
        lblUser.Text = If(AppSettings.gTeacher <> "", AppSettings.gTeacher & " 선생님", "관리자")
    End Sub

    ''' <summary>
    ''' Order matters here. BuildTree creates the nodes, UpdateHakkiButtons styles the semester
    ''' buttons, and SelectInitialSubject sets SelectedNode, which fires AfterSelect. The first
    ''' publisher refresh and grid load therefore run synchronously before the form appears.
    ''' </summary>
    Protected Overrides Sub OnLoad(e As EventArgs)
        MyBase.OnLoad(e)
        Try
            ' The path label is optional; any failure reading MasterDbPath leaves the designer
            ' text in place.
            lblSavePath.Text = "저장 위치  " & LanleNixDb.MasterDbPath & " + 웹DB(전국)"
        Catch : End Try
        BuildTree()
        UpdateHakkiButtons()
        SelectInitialSubject()
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' 원본 관리 메뉴는 관리자 전용 — 교사가 어떤 경로로든 진입 시 폼을 닫는다.
        If Not AppSettings.IsHQ() Then
            EduMsg.Show("quarivio 관리자 전용 기능입니다.", "원본 관리",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Me.Close()
        Else
            Try : StretchLastColumn() : Catch : End Try
            ' ★ 캐시 속도 개선: 화면이 뜬 뒤 백그라운드 스레드에서 선로딩.
            '   BuildTree+SelectInitialSubject가 이미 국어 첫 클릭을 흘렸고
            '   (LoadCurrent·CurriGetCached로 warm), 캐시는 스레드 안전.
            '   따라서 같은 키는 TTL 창 동안 적중 — 다른 과목 클릭마다 CurriGet를 기다리지 않음.
            Try
                ' The preload runs on a pool thread and touches only the caches and the database,
                ' not controls. Its exceptions are caught inside PreloadCurrentGrade, so nothing
                ' escapes the pool thread.
                System.Threading.ThreadPool.QueueUserWorkItem(Sub()
                                                                  PreloadCurrentGrade()
                                                              End Sub)
            Catch : End Try
            ' BeginInvoke defers the scenario until OnShown has returned, so it runs on the UI
            ' thread after the first paint.
            If perfOn Then BeginInvoke(New MethodInvoker(AddressOf RunPerfScenario))
        End If
    End Sub

    ' ★ 실측 시나리오: 화면이 뜬 뒤 잠시 대기(이때 910load.log 1건이 초기 로드),
    '   이어서 다른 과목 클릭을 재현해 추가 로그를 남긴다.
    Private Sub RunPerfScenario()
        Try
            ' Pumps messages in 50 ms steps for about three seconds, keeping the window responsive
            ' while it idles before the simulated clicks.
            Dim stopAt As Date = Date.Now.AddSeconds(3)
            While Date.Now < stopAt
                Application.DoEvents()
                System.Threading.Thread.Sleep(50)
            End While
            PerfLog("════ 실측 시나리오 시작 (초기 국어 로드는 위 로그) ════")
            ' Selects these subjects under the current grade in turn. The repeated codes measure
            ' cache hits. Assigning SelectedNode raises AfterSelect at once, and DoEvents lets the
            ' result paint. A code missing from the grade, such as 사 in grades 1–2, matches no
            ' node and is skipped.
            For Each code In New String() {"수", "사", "과", "수", "사"}
                For Each g As TreeNode In treeSubject.Nodes
                    If TryCast(g.Tag, String) <> "G:" & curGrade Then Continue For
                    For Each s As TreeNode In g.Nodes
                        If TryCast(s.Tag, String) = "S:" & curGrade & ":" & code Then
                            treeSubject.SelectedNode = s
                            Application.DoEvents()
                        End If
                    Next
                Next
            Next
            PerfLog("════ 실측 시나리오 종료 ════")
        Catch ex As Exception
            PerfLog("시나리오 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The save button uses radius 18 and the semester buttons radius 15. Each Resize handler
    ''' rebuilds the Region for the new size.
    ''' </summary>
    Private Sub ApplyRoundedButtons()
        RoundButton(btnSave, 18)
        AddHandler btnSave.Resize, Sub() RoundButton(btnSave, 18)
        For Each b In {btnHakki1, btnHakki2}
            RoundButton(b, 15)
            ' ★ 모서리 둥근 버튼 Region은 크기 변화 때마다 다시 잡아줘야
            '   테두리가 들쭉날쭉하지 않고 계속 매끄럽게 유지됩니다.
            Dim bt = b
            AddHandler bt.Resize, Sub() RoundButton(bt, 15)
        Next
    End Sub

    ''' <summary>
    ''' The radius is clamped to half the shorter side. A 100×24 button asked for 18 gets rd =
    ''' min(18, 12) = 12, so its ends become semicircles. The arcs run clockwise from the top-left,
    ''' and the -1 keeps the right and bottom arcs inside the control. The previous Region is
    ''' disposed only after the new one is assigned. Zero-size buttons are skipped.
    ''' </summary>
    Private Sub RoundButton(b As Button, radius As Integer)
        If b.Width <= 0 OrElse b.Height <= 0 Then Return
        Dim rd As Integer = Math.Min(radius, Math.Min(b.Width, b.Height) \ 2)
        Using path As New GraphicsPath()
        path.AddArc(0, 0, rd * 2, rd * 2, 180, 90)
        path.AddArc(b.Width - rd * 2 - 1, 0, rd * 2, rd * 2, 270, 90)
        path.AddArc(b.Width - rd * 2 - 1, b.Height - rd * 2 - 1, rd * 2, rd * 2, 0, 90)
        path.AddArc(0, b.Height - rd * 2 - 1, rd * 2, rd * 2, 90, 90)
        path.CloseFigure()
        Dim oldRegion = b.Region
        b.Region = New Region(path)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub
#End Region

#Region " TreeView "
    ''' <summary>
    ''' Builds six grade nodes tagged "G:g", each with subject children tagged "S:g:code". DrawNode,
    ''' AfterSelect, SelectInitialSubject and RunPerfScenario all parse these exact tag formats.
    ''' Only the current grade's node is expanded, and BeginUpdate/EndUpdate prevent repaint during
    ''' the rebuild.
    ''' </summary>
    Private Sub BuildTree()
        treeSubject.BeginUpdate()
        treeSubject.Nodes.Clear()
        For g = 1 To 6
            Dim gNode As New TreeNode(g & "학년") With {.Tag = "G:" & g}
            For Each code In CodesForGrade(g)
                Dim nm As String = If(subjectNames.ContainsKey(code), subjectNames(code), code)
                Dim sNode As New TreeNode(nm) With {.Tag = "S:" & g & ":" & code}
                gNode.Nodes.Add(sNode)
            Next
            treeSubject.Nodes.Add(gNode)
        Next
        For Each n As TreeNode In treeSubject.Nodes
            If TryCast(n.Tag, String) = "G:" & curGrade Then n.Expand()
        Next
        treeSubject.EndUpdate()
    End Sub

    ''' <summary>
    ''' Grades at or below 2, including 0 or negatives, get codes12; 3–4 get codes34; anything above
    ''' 4 gets codes56. For example, grade 3 gives the nine-subject list.
    ''' </summary>
    Private Function CodesForGrade(ByVal g As Integer) As String()
        If g <= 2 Then Return codes12
        If g <= 4 Then Return codes34
        Return codes56
    End Function

    ''' <summary>
    ''' Picks the first subject under the current grade, for example 국어 for grade 3. Setting
    ''' SelectedNode triggers AfterSelect, which performs the load. If no grade node matches,
    ''' nothing is selected and nothing loads.
    ''' </summary>
    Private Sub SelectInitialSubject()
        For Each n As TreeNode In treeSubject.Nodes
            If TryCast(n.Tag, String) = "G:" & curGrade AndAlso n.Nodes.Count > 0 Then
                treeSubject.SelectedNode = n.Nodes(0)
                Return
            End If
        Next
    End Sub

    ''' <summary>
    ''' Owner-drawn nodes. The whole row from x = 0 to the tree width is filled white when selected,
    ''' or with the tree back colour otherwise. Subject nodes get a 10-px coloured dot centred
    ''' vertically, with the text shifted 24 px right. Grade nodes are drawn in bold at 11 pt. The
    ''' font is created and disposed on every draw.
    ''' </summary>
    Private Sub treeSubject_DrawNode(sender As Object, e As DrawTreeNodeEventArgs) Handles treeSubject.DrawNode
        Dim g = e.Graphics
        Dim r = e.Node.Bounds
        Dim rowR As New Rectangle(0, r.Top, treeSubject.Width, r.Height)
        Dim tag As String = TryCast(e.Node.Tag, String)
        Dim isS As Boolean = tag IsNot Nothing AndAlso tag.StartsWith("S:")
        Dim sel As Boolean = (e.Node Is treeSubject.SelectedNode)

        If sel Then
            Using bw As New SolidBrush(Color.White) : g.FillRectangle(bw, rowR) : End Using
        Else
            Using bb As New SolidBrush(treeSubject.BackColor) : g.FillRectangle(bb, rowR) : End Using
        End If

        Dim txt As Color = If(sel, Color.FromArgb(28, 104, 170), Color.White)

        Dim textLeft As Integer = r.Left + 4
        If isS Then
            ' A tag such as "S:3:수" splits into {"S", "3", "수"}, so p(2) is the subject code.
            Dim p() = tag.Split(":"c)
            Dim code As String = p(2)
            Dim dc As Color = If(subjectDots.ContainsKey(code), subjectDots(code), Color.White)
            Dim cy As Integer = r.Top + r.Height \ 2
            Using db As New SolidBrush(dc) : g.FillEllipse(db, textLeft + 6, cy - 5, 10, 10) : End Using
            textLeft += 24
        Else
            textLeft += 2
        End If

        Dim f As Font = If(isS, New Font("맑은 고딕", 10.5F), New Font("맑은 고딕", 11.0F, FontStyle.Bold))
        TextRenderer.DrawText(g, e.Node.Text, f, New Rectangle(textLeft, r.Top, treeSubject.Width - textLeft, r.Height), txt, TextFormatFlags.VerticalCenter)
        f.Dispose()
    End Sub

    ''' <summary>
    ''' For subject nodes, the grade and subject are taken from the tag. Publishers are refreshed
    ''' before the load because LoadCurrent keys on curPublisher. Grade nodes only repaint.
    ''' Invalidate is needed because the selection highlight is drawn by DrawNode.
    ''' </summary>
    Private Sub treeSubject_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles treeSubject.AfterSelect
        Dim tag As String = TryCast(e.Node.Tag, String)
        If tag Is Nothing Then Return
        If tag.StartsWith("S:") Then
            Dim p() = tag.Split(":"c)
            ' Clicking a subject under another grade also switches curGrade; the semester stays
            ' unchanged.
            curGrade = Integer.Parse(p(1))
            curSubjectCode = p(2)
            curSubjectName = If(subjectNames.ContainsKey(curSubjectCode), subjectNames(curSubjectCode), curSubjectCode)
            RefreshPublishers()
            LoadCurrent()
        End If
        treeSubject.Invalidate()
    End Sub
#End Region

#Region " 학기 / 출판사 콤보 "
    Private Sub UpdateHakkiButtons()
        If curHakki = "1학기" Then
            StyleHakki(btnHakki1, True) : StyleHakki(btnHakki2, False)
        Else
            StyleHakki(btnHakki1, False) : StyleHakki(btnHakki2, True)
        End If
    End Sub

    ''' <summary>
    ''' The active button is blue and borderless; the inactive one is white with a 1-px light
    ''' border.
    ''' </summary>
    Private Sub StyleHakki(b As Button, ByVal on_ As Boolean)
        If on_ Then
            b.BackColor = clrBlue : b.ForeColor = Color.White : b.FlatAppearance.BorderSize = 0
        Else
            b.BackColor = Color.White : b.ForeColor = Color.FromArgb(90, 110, 130)
            b.FlatAppearance.BorderColor = Color.FromArgb(180, 200, 215) : b.FlatAppearance.BorderSize = 1
        End If
    End Sub

    ''' <summary>
    ''' Sets state, restyles the buttons, refreshes publishers, then loads, in that order. Clicking
    ''' the semester that is already active still reloads.
    ''' </summary>
    Private Sub btnHakki1_Click(sender As Object, e As EventArgs) Handles btnHakki1.Click
        curHakki = "1학기" : UpdateHakkiButtons() : RefreshPublishers() : LoadCurrent()
    End Sub
    Private Sub btnHakki2_Click(sender As Object, e As EventArgs) Handles btnHakki2.Click
        curHakki = "2학기" : UpdateHakkiButtons() : RefreshPublishers() : LoadCurrent()
    End Sub

    ''' <summary>
    ''' Merges three sources in order: the master list, locally stored originals, and the web list
    ''' filtered to the current code. Names are trimmed, and blanks and exact duplicates are
    ''' dropped. Each source sits in its own Try, so a failure skips only that source. If nothing is
    ''' found, "국정" is used.
    ''' </summary>
    Private Sub RefreshPublishers()
        Dim swRefresh = Stopwatch.StartNew()
        Dim swMasterList As Long = 0
        curPublishers.Clear()
        ' ★ LanleNixMaster 등재 출판사
        Try
            Dim allSub = LanleNixDb.GetAll검인정마스터(curGrade, curHakki, tyear)
            If allSub IsNot Nothing AndAlso allSub.ContainsKey(curSubjectCode) Then
                For Each s In allSub(curSubjectCode)
                    Dim v As String = (If(s, "")).Trim()
                    If v <> "" AndAlso Not curPublishers.Contains(v) Then curPublishers.Add(v)
                Next
            End If
        Catch : End Try
        ' 로컬 원본 보유 출판사 — 새 출판사 등록으로 추가한 출판사가 마스터 행이 없어도
        ' 콤보에서 즉시 인식되어 이후 로드 시 빈 원본으로 떨어지지 않게 한다.
        Try
            Dim localPubs = LanleNixDb.Get교육과정원본출판사목록(curGrade, curHakki, curSubjectCode, tyear)
            If localPubs IsNot Nothing Then
                For Each lr As DataRow In localPubs.Rows
                    Dim v As String = lr("출판사").ToString().Trim()
                    If v <> "" AndAlso Not curPublishers.Contains(v) Then curPublishers.Add(v)
                Next
            End If
        Catch : End Try
        ' ★ 웹 출판사 목록(GradeHaksuList) 캐시 — 이 서비스에 실제 등재된 출판사까지
        '   합쳐야, 새로 등록된 출판사가 로컬 마스터에 아직 동기화되지 않았어도
        '   콤보에 즉시 노출된다.
        Try
            Dim swWebF = Stopwatch.StartNew()
            Dim webList = GetWebPubList(curGrade, curHakki)
            swMasterList = swWebF.ElapsedMilliseconds
            If webList IsNot Nothing Then
                For Each wr As DataRow In webList.Rows
                    If wr("code").ToString() <> curSubjectCode Then Continue For
                    Dim wp As String = wr("pub").ToString().Trim()
                    If wp <> "" AndAlso Not curPublishers.Contains(wp) Then curPublishers.Add(wp)
                Next
            End If
        Catch : End Try
        If curPublishers.Count = 0 Then curPublishers.Add("국정")
        ' Sorting puts "기본" first, "국정" second, and everything else in culture order. For example,
        ' {"천재", "국정", "동아"} becomes {"국정", "동아", "천재"}.
        curPublishers.Sort(Function(a, b)
                               Dim ra As Integer = PubRank(a), rb As Integer = PubRank(b)
                               If ra <> rb Then Return ra.CompareTo(rb)
                               Return String.Compare(a, b, StringComparison.CurrentCulture)
                           End Function)
        ' Keeps the current publisher if it still exists for this subject; otherwise the first
        ' sorted entry becomes current.
        If Not curPublishers.Contains(curPublisher) Then curPublisher = curPublishers(0)
        ' Setting SelectedItem would raise SelectedIndexChanged, so the flag blocks that handler.
        ' Every caller runs LoadCurrent itself. The Finally block clears the flag even if filling
        ' the combo throws.
        isRefreshingPubs = True
        Try
            cboPublisher.BeginUpdate()
            cboPublisher.Items.Clear()
            For Each p In curPublishers : cboPublisher.Items.Add(p) : Next
            cboPublisher.SelectedItem = curPublisher
        Finally
            cboPublisher.EndUpdate() : isRefreshingPubs = False
        End Try
        ' swMasterList holds the time spent in GetWebPubList, which the log labels as the web list
        ' time.
        PerfLog($"RefreshPublishers {curGrade}학년 {curHakki} {curSubjectCode}: 총 {swRefresh.ElapsedMilliseconds}ms (웹 CurriList {swMasterList}ms)")
    End Sub

    ' ★ 기본/국정 자료를 상단에 배치하는 우선순위
    Private Function PubRank(p As String) As Integer
        ' Any name other than these two ranks 2, so among those ties the culture string comparison
        ' decides the order.
        If p = "기본" Then Return 0
        If p = "국정" Then Return 1
        Return 2
    End Function

    ' ★ 학년·학기별 웹 출판사 목록 조회 — CurriList 결과를 캐시한다.
    Private Function GetWebPubList(ByVal grade As Integer, ByVal hakki As String) As DataTable
        ' The key is grade and semester, such as "3|1학기". The network call happens outside the
        ' lock so a slow request does not block other threads. Two threads that miss at the same
        ' time may both fetch, and the later write wins.
        Dim k As String = grade & "|" & hakki
        SyncLock webPubCache
            If webPubCache.ContainsKey(k) Then Return webPubCache(k)
        End SyncLock
        Dim dt As DataTable = Nothing
        Try : dt = EduApiClient.CurriList(grade, hakki, tyear) : Catch : End Try
        ' A table CurriList returned stays cached for the life of the form with no expiry. A
        ' Nothing result is not cached, so the next call asks again.
        If dt Is Nothing Then Return Nothing
        ' Stores the table and returns it while still holding the lock.
        SyncLock webPubCache : webPubCache(k) = dt : Return webPubCache(k) : End SyncLock
    End Function

    ' ★ CurriGet 결과 캐시 헬퍼 — 성공결과 · 실패(Nothing) 모두 TTL 내 재호출을 절감한다.
    Private Function CurriGetCached(ByVal grade As Integer, ByVal hakki As String,
                                     ByVal code As String, ByVal webPub As String) As Tuple(Of DataTable, String)
        ' The key "grade|hakki|code|webPub" must match the one InvalidateCurriCache builds. A hit
        ' requires an entry younger than the TTL. A cached failure returns Nothing without calling
        ' the service again.
        Dim k As String = grade & "|" & hakki & "|" & code & "|" & webPub
        SyncLock curriGetLock
            Dim ent As Tuple(Of DataTable, String, Date) = Nothing
            If curriGetCache.TryGetValue(k, ent) AndAlso (Date.Now - ent.Item3).TotalSeconds < CurriCacheTtlSec Then
                PerfLog("  CurriGet 캐시 적중: " & k & If(ent.Item1 Is Nothing, " (실패캐시)", " (" & ent.Item1.Rows.Count & "행)"))
                Return If(ent.Item1 Is Nothing, Nothing, Tuple.Create(ent.Item1, ent.Item2))
            End If
        End SyncLock
        Dim r As Tuple(Of DataTable, String) = Nothing
        ' Exceptions from CurriGet are treated like a Nothing result. The fetch runs outside the
        ' lock so the preload thread and UI thread do not wait on each other's network calls.
        Try : r = EduApiClient.CurriGet(grade, hakki, code, webPub, tyear) : Catch : End Try
        SyncLock curriGetLock
            ' A failed fetch is stored as a Nothing table with an empty upload string. Either way
            ' the freshly fetched r is returned to this caller, not the stored tuple.
            curriGetCache(k) = Tuple.Create(If(r IsNot Nothing, r.Item1, Nothing), If(r IsNot Nothing, r.Item2, ""), Date.Now)
        End SyncLock
        Return r
    End Function

    ' ★ 저장 직후 해당 키의 캐시를 무효화 — 다음 로드/클릭은 최신 웹본을 받아온다.
    Private Sub InvalidateCurriCache(ByVal grade As Integer, ByVal hakki As String,
                                      ByVal code As String, ByVal webPub As String)
        SyncLock curriGetLock
            ' Callers must pass the publisher already converted by ToWebPublisher, as the read
            ' path does, or the remove will miss the cached entry.
            curriGetCache.Remove(grade & "|" & hakki & "|" & code & "|" & webPub)
        End SyncLock
    End Sub

    ' ★ 백그라운드 선로딩 — 화면 무관, UI 비접근 스레드용.
    '   현재 학년 전 과목을 순회하며 콤보 목록+첫 출판사 조합의 CurriGet을 캐시에 적재한다.
    Private Sub PreloadCurrentGrade()
        Try
            ' Grade and semester are copied once so that clicks on the UI thread during the loop
            ' cannot mix keys from two selections.
            Dim g As Integer = curGrade, h As String = curHakki
            Dim sw = Stopwatch.StartNew()
            Dim allSub As Dictionary(Of String, List(Of String)) = Nothing
            ' The publisher list is built from the master list and web list with the same ranking
            ' as RefreshPublishers, but without locally stored originals. Its first entry matches
            ' the combo's default only when local originals add nothing that sorts earlier.
            Try : allSub = LanleNixDb.GetAll검인정마스터(g, h, tyear) : Catch : End Try
            Dim webList = GetWebPubList(g, h)
            For Each code In CodesForGrade(g)
                ' Stops between subjects once the form has been disposed.
                If Me.IsDisposed Then Return
                Dim pubs As New List(Of String)
                If allSub IsNot Nothing AndAlso allSub.ContainsKey(code) Then
                    For Each s In allSub(code)
                        Dim v As String = (If(s, "")).Trim()
                        If v <> "" AndAlso Not pubs.Contains(v) Then pubs.Add(v)
                    Next
                End If
                If webList IsNot Nothing Then
                    For Each wr As DataRow In webList.Rows
                        If wr("code").ToString() <> code Then Continue For
                        Dim wp As String = wr("pub").ToString().Trim()
                        If wp <> "" AndAlso Not pubs.Contains(wp) Then pubs.Add(wp)
                    Next
                End If
                If pubs.Count = 0 Then pubs.Add("국정")
                pubs.Sort(Function(a, b)
                              Dim ra As Integer = PubRank(a), rb As Integer = PubRank(b)
                              If ra <> rb Then Return ra.CompareTo(rb)
                              Return String.Compare(a, b, StringComparison.CurrentCulture)
                          End Function)
                ' Only the top-ranked publisher per subject is prefetched, because that is the one
                ' RefreshPublishers selects when the previous publisher is not in the new list.
                CurriGetCached(g, h, code, CurriculumSeedBuilder.ToWebPublisher(pubs(0)))
            Next
            PerfLog("선로딩 완료: " & g & "학년 " & h & " (" & sw.ElapsedMilliseconds & "ms)")
        Catch ex As Exception
            PerfLog("선로딩 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while the combo is being refilled, when the selection is empty, or when it equals
    ''' the current publisher. Otherwise the grid is reloaded without rebuilding the list.
    ''' </summary>
    Private Sub cboPublisher_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPublisher.SelectedIndexChanged
        If isRefreshingPubs Then Return
        Dim p As String = TryCast(cboPublisher.SelectedItem, String)
        If String.IsNullOrEmpty(p) Then Return
        ' LanleNixMaster 등재 출판사 — 기존 동작: 상태 갱신 후 로드.
        ' (출판사별 원본이 없으면 LoadCurrent가 기본 빈 틀로 폴백)
        If p = curPublisher Then Return
        curPublisher = p : LoadCurrent()
    End Sub
#End Region

#Region " Grid / 로드 "
    Private Sub LoadGridTemplate()
        Dim templatePath As String = ""
        Try
            ' The template path depends only on whether the subject code is a changche code, so
            ' most subjects share one template and take the fast path below.
            templatePath = CurriculumSeedBuilder.FormTemplatePath(CurriculumSeedBuilder.IsChangcheCode(curSubjectCode))
        Catch : End Try

        ' Fast path when the same template is already open. Extra rows are trimmed back to the
        ' recorded count, for example 55 rows back to a template's 40, and every value from row 1
        ' down is cleared while row 0 is kept. If anything throws, loadedTemplateFile is cleared
        ' and the code falls through to reopen the file.
        If templatePath <> "" AndAlso templatePath = loadedTemplateFile AndAlso fpSpread.Sheets.Count > 0 Then
            Try
                Dim s = fpSpread.ActiveSheet
                If loadedTemplateRows > 0 AndAlso s.RowCount > loadedTemplateRows Then s.RowCount = loadedTemplateRows
                For r As Integer = 1 To s.RowCount - 1
                    For c As Integer = 0 To s.ColumnCount - 1
                        If s.Cells(r, c).Value IsNot Nothing Then s.Cells(r, c).Value = Nothing
                    Next
                Next
                Return
            Catch
                loadedTemplateFile = ""
            End Try
        End If

        If templatePath <> "" AndAlso System.IO.File.Exists(templatePath) Then
            ' A failed Open forgets the path so the next call tries the file again instead of
            ' taking the fast path.
            Try : fpSpread.Open(templatePath) : loadedTemplateFile = templatePath : Catch : loadedTemplateFile = "" : End Try
        End If

        Try
            If fpSpread.Sheets.Count > 0 Then
                ' Unlocks and unprotects the sheet so every cell is editable on this screen.
                fpSpread.ActiveSheet.DefaultStyle.Locked = False
                fpSpread.ActiveSheet.Protect = False
                ' ★ 빈 영역(그리드 외곽)을 흰색이 아닌 기본 색으로 두면 서식을 그대로
                '   출력할 때 회색 구역이 그려진다. 흰색으로 채워 출력물과 동일하게 보이게 한다.
                fpSpread.ActiveSheet.GrayAreaBackColor = Color.White
                ' ★ 행 번호 칸(좌측 회색 열)을 숨겨 출력물과 동일하게 보이게 한다.
                fpSpread.ActiveSheet.RowHeader.Visible = False
                ' ★ 진단: 템플릿이 면지 색/고정 배경을 품은 경우를 찾아 흰색으로 리셋한다
                '   (진단 로그가 ‘원인=① 템플릿 자체’로 확정).
                ResetDataAreaBackColor(fpSpread.ActiveSheet)
            End If
            fpSpread.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        Catch : End Try
        Try : StretchLastColumn() : Catch : End Try
        ' Records the row count of the freshly opened template; the fast path trims back to this
        ' number.
        Try : loadedTemplateRows = If(fpSpread.Sheets.Count > 0, fpSpread.ActiveSheet.RowCount, 0) : Catch : End Try
    End Sub

    ' ★ 진단 (원인=① 템플릿 자체): 템플릿 .ss7이 데이터 영역에 면지색을 박아 둔
    '   경우가 있어, 셀 배경을 흰색으로 강제 리셋한다. 향후 의도된 색을 넣으려면
    '   이 메서드 대신 장식 요소(라벨/제목 영역)만 칠하는 방식으로 바뀌어야 한다.
    Private Sub ResetDataAreaBackColor(s As FarPoint.Win.Spread.SheetView)
        Dim n As Integer = 0
        ' Scans every column of every row except row 0. Any explicit colour that is not white is
        ' replaced. Up to eight samples and a total count go to the performance log.
        For r As Integer = 1 To s.RowCount - 1
            For c As Integer = 0 To s.ColumnCount - 1
                Dim bg As Color = s.Cells(r, c).BackColor
                If Not bg.IsEmpty AndAlso bg.ToArgb() <> Color.White.ToArgb() Then
                    If n < 8 Then PerfLog($"  템플릿 배경잔재 샘플: 행{r} 열{c} = {bg}")
                    s.Cells(r, c).BackColor = Color.White
                    n += 1
                End If
            Next
        Next
        If n > 0 Then PerfLog("  템플릿 배경잔재 총 " & n & "개 셀 → 흰색 리셋 (원인=① 템플릿 자체)")
    End Sub

    ''' <summary>
    ''' Scales every column by one ratio, not just the last. The available width is the client width
    ''' minus the row-header width minus 24 px. If that is not positive, the panel width minus 30 is
    ''' used instead. Columns are only widened: with a total of 800 and an available width of 1000
    ''' the ratio is 1.25, so a 100-px column becomes 125.
    ''' </summary>
    Private Sub StretchLastColumn()
        If fpSpread.Sheets.Count = 0 Then Return
        Dim s As FarPoint.Win.Spread.SheetView = fpSpread.ActiveSheet
        If s.ColumnCount = 0 Then Return
        Dim totalW As Single = 0
        For c As Integer = 0 To s.ColumnCount - 1 : totalW += s.Columns(c).Width : Next
        Dim hdrW As Single = If(s.RowHeader.Visible AndAlso s.RowHeader.ColumnCount > 0, s.RowHeader.Columns(0).Width, 0)
        Dim gridW As Single = fpSpread.ClientSize.Width - hdrW - 24
        If gridW <= 0 Then gridW = pnlMain.ClientSize.Width - hdrW - 30
        ' Returns without change when the available width is within 10 px of the total or smaller,
        ' so shrinking the form never narrows the columns.
        If totalW <= 0 OrElse gridW <= totalW + 10 Then Return
        Dim ratio As Single = gridW / totalW
        For c As Integer = 0 To s.ColumnCount - 1
            s.Columns(c).Width = s.Columns(c).Width * ratio
        Next
    End Sub

    ''' <summary>
    ''' Resets the template, then tries the web copy through the cache. Only when the web yields no
    ''' rows does it read the local JSON. If both are empty, the cleared template stays on screen.
    ''' Labels and footer stats are recomputed last. Errors are written to Debug and swallowed, and
    ''' Finally restores the cursor and flag.
    ''' </summary>
    Private Sub LoadCurrent()
        isLoading = True
        Cursor = Cursors.WaitCursor
        Dim sw = Stopwatch.StartNew()
        Dim swGrid = Stopwatch.StartNew()
        Dim tGrid As Long = 0, tCurri As Long = 0, tApply As Long = 0, tFb As Long = 0, tTail As Long = 0
        Dim suspended As Boolean = False
        ' ResumeLayout in Finally runs only if SuspendLayout succeeded, keeping the two calls
        ' paired.
        Try : fpSpread.SuspendLayout() : suspended = True : Catch : End Try
        Try
            LoadGridTemplate()                 ' ② 템플릿 로드/리셋
            tGrid = swGrid.ElapsedMilliseconds
            curSourceInfo = ""
            Dim filled As Boolean = False

            ' ★ 웹 우선: 웹에 축적된 최신 원본을 기준으로 표시
            If fpSpread.Sheets.Count > 0 Then
                Try
                    swGrid.Restart()
                    Dim dlW = CurriGetCached(curGrade, curHakki, curSubjectCode, CurriculumSeedBuilder.ToWebPublisher(curPublisher))  ' ① 웹 조회
                    tCurri = swGrid.ElapsedMilliseconds
                    If dlW IsNot Nothing AndAlso dlW.Item1 IsNot Nothing AndAlso dlW.Item1.Rows.Count > 0 Then
                        ' Sheets with up to 60 columns ask ApplyRowsToGrid to fit column widths;
                        ' wider sheets do not.
                        Dim fitW = (fpSpread.ActiveSheet.ColumnCount <= 60)  ' 열 수 60 이하 — 열 폭 맞춤
                        swGrid.Restart()
                        CurriculumSeedBuilder.ApplyRowsToGrid(fpSpread.ActiveSheet, dlW.Item1, fitW, Nothing) : tApply = swGrid.ElapsedMilliseconds  ' ③ 기입
                        filled = True
                        ' The crumb shows the web source and, when the service returned a
                        ' non-empty upload string, that value after "업로드".
                        curSourceInfo = "웹 기준" & If(dlW.Item2 <> "", " · 업로드 " & dlW.Item2, "")
                    End If
                Catch : End Try
            End If

            ' 웹 자료 없음 → 로컬 SQLite 폴백
            If Not filled Then
                swGrid.Restart()
                Dim jsonData As String = Nothing
                Try : jsonData = LanleNixDb.Get교육과정원본(curGrade, curHakki, curSubjectCode, curPublisher, tyear) : Catch : End Try
                ' Local JSON of 10 characters or fewer is treated as no data, and the grid stays
                ' as a blank template.
                If jsonData IsNot Nothing AndAlso jsonData.Length > 10 AndAlso fpSpread.Sheets.Count > 0 Then
                    ' 로컬 마스터 원본(웹 임포트분 포함) 폴백 — 앱이 소유한 JSON
                    CurriculumGridJson.ApplyJsonToSheet(fpSpread.ActiveSheet, jsonData, 0, Nothing, False)
                    curSourceInfo = "로컬 폴백(마스터DB)"
                End If
                tFb = swGrid.ElapsedMilliseconds
            End If
            swGrid.Restart()
            UpdateHeaderLabels()
            UpdateFooterStats()
            UpdateLastSavedLabel()
            tTail = swGrid.ElapsedMilliseconds
        Catch ex As Exception : Debug.WriteLine("LoadCurrent: " & ex.Message)
        Finally
            If suspended Then
                Try : fpSpread.ResumeLayout() : Catch : End Try
            End If
            Cursor = Cursors.Default : isLoading = False
            PerfLog($"LoadCurrent {curGrade}학년 {curHakki} {curSubjectCode}({curPublisher}) [{curSourceInfo}]: 총 {sw.ElapsedMilliseconds}ms | ①CurriGet {tCurri}ms | ②템플릿 {tGrid}ms | ③기입 {tApply}ms | 폴백JSON {tFb}ms | ④기타(통계·라벨) {tTail}ms")
        End Try
    End Sub

    Private Sub UpdateHeaderLabels()
        ' The breadcrumb shows grade, semester, subject and publisher, followed by the source note
        ' when there is one.
        lblCrumb.Text = $"{curGrade}학년 · {curHakki} · {curSubjectName} ({curPublisher})" & If(curSourceInfo <> "", "   —  " & curSourceInfo, "")
    End Sub

    Private Sub UpdateLastSavedLabel()
        Try
            ' Scans the locally stored publisher rows for an exact, untrimmed match on
            ' curPublisher; the last matching row's 수정일 is shown. Any failure shows a bare dash.
            Dim dt = LanleNixDb.Get교육과정원본출판사목록(curGrade, curHakki, curSubjectCode, tyear)
            Dim u As String = ""
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    If r("출판사").ToString() = curPublisher Then u = r("수정일").ToString()
                Next
            End If
            lblLastSave.Text = If(u <> "", "마지막 저장 " & u, "마지막 저장 - (저장된 원본 없음)")
        Catch : lblLastSave.Text = "마지막 저장 -" : End Try
    End Sub

    Private Sub UpdateFooterStats()
        Try
            ' With no sheet, all four footer labels are set to zero and the method returns.
            If fpSpread.Sheets.Count = 0 Then lblChasi.Text = "차시 합계 0" : lblTotSisu.Text = "총 시수 0" : lblBaedang.Text = "배당 시수 0" : lblJindo.Text = "진도율 0%" : Return
            Dim s = fpSpread.ActiveSheet

            ' ★ 열 찾기 — (1) 헤더 행(0..HeaderRowCount-1) 텍스트에서 매칭,
            '   (2) 그래도 못 찾으면 데이터 행 상단 5행으로 폴백 (셀 값이 라벨로
            '   채워진 구버전 원본/템플릿 호환). SafeGet으로 통합/2행 헤더도 OK.
            Dim colChasi As Integer = -1
            Dim colHangmok As Integer = -1
            Try
                ' Header text is compared with spaces and line breaks removed, so a header written
                ' as "차 시" or split over two lines still matches. The first column matching each
                ' label wins.
                Dim hdrRC As Integer = s.ColumnHeader.RowCount - 1
                For hr As Integer = 0 To hdrRC
                    For c As Integer = 0 To s.ColumnCount - 1
                        Dim raw As String = If(s.ColumnHeader.Cells(hr, c).Text, "").Replace(" ", "").Replace(vbCr, "").Replace(vbLf, "")
                        If colChasi < 0 AndAlso raw = "차시" Then colChasi = c
                        If colHangmok < 0 AndAlso (raw.Contains("학습주제") OrElse raw.Contains("학습제제") OrElse raw = "학습제") Then colHangmok = c
                    Next
                Next
            Catch : End Try
            ' The fallback runs only when neither column was found in the headers. It scans rows 0
            ' through min(5, RowCount-1), which is up to six rows.
            If colChasi < 0 AndAlso colHangmok < 0 Then
                For r As Integer = 0 To Math.Min(5, s.RowCount - 1)
                    For c As Integer = 0 To s.ColumnCount - 1
                        Dim t As String = CurriculumGridJson.SafeGet(s, r, c).Replace(" ", "")
                        If colChasi < 0 AndAlso t = "차시" Then colChasi = c
                        If colHangmok < 0 AndAlso (t.Contains("학습주제") OrElse t.Contains("학습제제") OrElse t = "학습제") Then colHangmok = c
                    Next
                Next
            End If

            ' Each counted row adds 1 to both totals, so 차시 and 총 시수 always show the same number.
            Dim cCh As Integer = 0, cSi As Integer = 0
            For r As Integer = 0 To s.RowCount - 1
                If colChasi >= 0 Then
                    Dim v = CurriculumGridJson.SafeGet(s, r, colChasi).Trim()
                    ' Only the part before the first slash is parsed. "3/4" counts as 3; "0",
                    ' "1000" or non-numeric text do not count. sl > 0 means a leading slash is not
                    ' cut. When no 차시 column exists, rows with non-blank topic text are counted
                    ' instead.
                    Dim sl As Integer = v.IndexOf("/"c) : If sl > 0 Then v = v.Substring(0, sl).Trim()
                    Dim num As Integer
                    If Integer.TryParse(v, num) AndAlso num >= 1 AndAlso num <= 999 Then cCh += 1 : cSi += 1
                Else
                    If colHangmok >= 0 AndAlso Not String.IsNullOrWhiteSpace(CurriculumGridJson.SafeGet(s, r, colHangmok)) Then cCh += 1 : cSi += 1
                End If
            Next
            Dim man As Integer = GetBaedangSisu()
            ' CInt rounds to nearest with ties to even: 17 rows out of 34 gives 50%, and 1 row out
            ' of 3 gives 33.33, shown as 33%. An allotment of 0 shows 0%.
            Dim pct As Integer = If(man > 0, CInt(cSi * 100 / man), 0)
            lblChasi.Text = "차시 합계 " & cCh : lblTotSisu.Text = "총 시수 " & cSi : lblBaedang.Text = "배당 시수 " & man : lblJindo.Text = "진도율 " & pct & "%"
        Catch : End Try
    End Sub

    Private Function GetBaedangSisu() As Integer
        Try
            ' Setting keys look like "배당시수_3_1학기_국". A missing or non-numeric value yields 0.
            Dim val = LanleNixDb.GetSetting("배당시수_" & curGrade & "_" & curHakki & "_" & curSubjectCode, "")
            Dim n As Integer : If Integer.TryParse(val, n) Then Return n
        Catch : End Try
        Return 0
    End Function
#End Region

#Region " 저장 "
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If fpSpread.Sheets.Count = 0 Then Return
        ' Row 0 onward is serialized. An empty "{}" or any JSON under 12 characters is treated as
        ' nothing to save.
        Dim json As String = CurriculumGridJson.SheetToJson(fpSpread.ActiveSheet, 0, -1)
        If json = "{}" OrElse json.Length < 12 Then
            EduMsg.Show("저장할 데이터가 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        Try
            ' The master DB is copied before the local save. A failed local save shows an error
            ' and stops before the .ss7 backup, the cache invalidation and the upload.
            BackupMasterDb()
            LanleNixDb.Save교육과정원본(curGrade, curHakki, curSubjectCode, curSubjectName, curPublisher, tyear, json, "admin")
            UpdateLastSavedLabel()
        Catch ex As Exception
            EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        ' ★ .ss7 백업 (웹 반영과 독립 — 웹 실패해도 로컬 원본은 확보됨)
        Dim bakName As String = BackupGridToSs7()

        ' ★ 저장 시점에 웹 DB로 업로드 — 로컬 원본과 완전 일치(코드·출판사 단위).
        '   웹 반영 성공 여부를 추적해 토스트에 정확히 안내한다 (거짓 경고 방지).
        Dim webOk As Boolean = False
        Dim webInfo As String = ""
        Dim tgtKey As String = curSubjectName & " " & curGrade & "학년 " & curHakki & " (" & curPublisher & ")"
        Cursor = Cursors.WaitCursor
        ' ★ 캐시 무효화 — 이 키는 방금 웹에서 변경됐으므로, 다음 로드/클릭은
        '   갱신된 웹본을 받아온다 (정상은 TTL 후 자연 재조회).
        InvalidateCurriCache(curGrade, curHakki, curSubjectCode, CurriculumSeedBuilder.ToWebPublisher(curPublisher))
        Try
            ' When ExtractRowsForWeb finds no lesson rows, the upload is skipped and the result
            ' still counts as success for the message.
            Dim dt = CurriculumSeedBuilder.ExtractRowsForWeb(fpSpread.ActiveSheet)
            If dt.Rows.Count = 0 Then
                ' ★ ExtractRowsForWeb가 빈 DT를 돌려준 경우 — 마스터 스켈레톤을 그대로
                '   덮어쓰면 원본이 사라진다. 사용자가 차시/학습제제 없는 빈 그리드를
                '   저장한 것이므로 웹 반영은 생략한다.
                webOk = True
                webInfo = "웹 반영 생략 — 업로드할 차시 내용 없음"
            Else
                ' CurriSave returns a nullable row count. A value means success; Nothing means the
                ' server did not accept it.
                Dim wid = EduApiClient.CurriSave(curGrade, curHakki, curSubjectCode, curSubjectName,
                                                 CurriculumSeedBuilder.ToWebPublisher(curPublisher),
                                                 tyear, dt, AppSettings.gTeacher,
                                                 AppSettings.gSchool, AppSettings.gCity, Environment.MachineName)
                If wid.HasValue Then
                    webOk = True
                    webInfo = "웹(전국) 반영 완료 " & Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " (" & wid.Value & "행)"
                Else
                    webInfo = "⚠ 웹 반영 실패 — 인터넷/서버 확인 후 다시 [저장] 하세요."
                End If
            End If
        Catch ex As Exception
            webInfo = "⚠ 웹 반영 실패(" & ex.Message & ") — 인터넷/서버 확인 후 다시 [저장] 하세요."
        Finally
            Cursor = Cursors.Default
        End Try

        ' ★ 저장 결과 토스트 (안내창)
        Dim msg As String = "저장했습니다." & vbCrLf & tgtKey
        ' The information box appears on web success or when the upload was skipped. Otherwise a
        ' warning says the local save succeeded but the upload did not.
        If webOk Then
            EduMsg.Show(msg, "저장", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            EduMsg.Show("저장했지만 인터넷에는 올리지 못했습니다 — 나중에 다시 [저장]을 눌러 주세요." & vbCrLf & tgtKey, "저장",
                        MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    Private Function BackupGridToSs7() As String
        Try
            If fpSpread.Sheets.Count = 0 Then Return ""
            ' Files go under 프로그램자료/원본백업/<year>, and the folder is created when missing.
            Dim backupDir As String = System.IO.Path.Combine(ss9Dir, "원본백업", tyear)
            If Not System.IO.Directory.Exists(backupDir) Then System.IO.Directory.CreateDirectory(backupDir)
            Dim hakkiCode As String = If(curHakki.Contains("2"), "2", "1")
            Dim pubSuffix As String = ""
            Dim pub As String = (If(curPublisher, "")).Trim()
            ' Blank, "기본" and "국정" get no publisher suffix. Other names have characters invalid in
            ' file names replaced by underscores, so grade 3, second semester, 수, publisher "동아"
            ' gives "32학기수_동아_<yyyyMMdd_HHmmss>.ss7".
            If pub <> "" AndAlso pub <> "기본" AndAlso pub <> "국정" Then
                For Each ch In System.IO.Path.GetInvalidFileNameChars() : pub = pub.Replace(ch, "_"c) : Next
                pubSuffix = "_" & pub
            End If
            Dim fileName As String = $"{curGrade}{hakkiCode}학기{curSubjectCode}{pubSuffix}_{DateTime.Now.ToString("yyyyMMdd_HHmmss")}.ss7"
            fpSpread.Save(System.IO.Path.Combine(backupDir, fileName), False)
            Return fileName
        Catch ex As Exception
            Debug.WriteLine("BackupGridToSs7: " & ex.Message)
            ' Failures are written to Debug and return an empty name instead of throwing into the
            ' save flow.
            Return ""
        End Try
    End Function

    ' ★ 마스터 DB 백업 (.db 파일 복사)
    Private Sub BackupMasterDb()
        Try
            Dim dbPath = LanleNixDb.MasterDbPath
            ' A missing DB file returns silently. Copy errors are written only to Debug, so
            ' callers go on saving even if no backup was made. Two backups in the same second
            ' overwrite each other.
            If Not System.IO.File.Exists(dbPath) Then Return
            Dim dbDir = System.IO.Path.Combine(ss9Dir, "DB백업")
            If Not System.IO.Directory.Exists(dbDir) Then System.IO.Directory.CreateDirectory(dbDir)
            Dim ts = DateTime.Now.ToString("yyyyMMdd_HHmmss")
            Dim destPath = System.IO.Path.Combine(dbDir, "LanleNixMaster_" & ts & ".db")
            System.IO.File.Copy(dbPath, destPath, True)
        Catch ex As Exception
            Debug.WriteLine("BackupMasterDb: " & ex.Message)
        End Try
    End Sub

    ' ★ ">  새 출판사 등록" — 콤보 선택값과 무관하게, 지금 화면의
    '   학년·학기·과목 조합을 기준으로 출판사 이름을 입력받아 원본을 신규 생성한다.
    '   기본 빈 틀은 기존과 동일하게 ss7 템플릿을 사용한다.
    Private Sub AddNewPublisherOriginal()
        ' ★ 기준 과목을 표시해 "현재 트리에서 선택한 과목에" 분명히 묶인다는 점을 알려준다.
        ' 실수로 다른 과목의 C트리를 클릭해도 바로 드러나도록 학년/학기/과목을 안내문에 명시.
        Dim name As String = InputBox($"{curGrade}학년 {curHakki} {curSubjectName} — 새 출판사 이름을 입력하세요." & vbCrLf &
                                      "(예: 동아출판, 천재교육(홍길동)… / 국정 자료는 ""기본"")",
                                      "새 출판사 등록", "").Trim()
        ' InputBox returns an empty string on Cancel, so Cancel and a blank entry both do nothing.
        If name = "" Then Return
        If name = NewPubItem Then Return
        ' A name already in the combo switches to that publisher. RefreshPublishers keeps it
        ' because it is in the list.
        If curPublishers.Contains(name) Then
            ' 이미 존재 → 해당 출판사로 전환
            curPublisher = name
            RefreshPublishers()
            LoadCurrent()
            Return
        End If
        ' A name stored locally but not shown in the combo is reported and switched to.
        ' RefreshPublishers then picks it up from the local list.
        Dim existing As String = LanleNixDb.Get교육과정원본(curGrade, curHakki, curSubjectCode, name, tyear)
        If existing IsNot Nothing AndAlso existing.Length > 10 Then
            EduMsg.Show($"'{curSubjectName} {curGrade}학년 {curHakki} ({name})' 원본이 이미 있습니다." & vbCrLf &
                        "기존 원본을 편집 후 저장하세요.",
                        "새 출판사 등록", MessageBoxButtons.OK, MessageBoxIcon.Information)
            curPublisher = name : RefreshPublishers() : LoadCurrent()
            Return
        End If
        If EduMsg.Show($"'{curSubjectName} {curGrade}학년 {curHakki} ({name})' 빈 원본을 새로 만듭니다." & vbCrLf &
                    "계속하시겠습니까?",
                    "새 출판사 등록", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Try
            BackupMasterDb()

            ' 로컬 마스터 빈 틀(JSON) 생성 → 로컬 원본 저장.
            LoadGridTemplate()
            Dim newJson As String = CurriculumGridJson.SheetToJson(fpSpread.ActiveSheet, 0, -1)
            LanleNixDb.Save교육과정원본(curGrade, curHakki, curSubjectCode, curSubjectName, name, tyear, newJson, "admin")
            ' Setting curPublisher before RefreshPublishers keeps the new name selected, because
            ' the local list now contains it.
            curPublisher = name : RefreshPublishers() : LoadCurrent()
            EduMsg.Show("빈 원본을 생성했습니다. 내용을 입력 후 [웹서버 저장] 하세요.", "새 출판사 등록", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("새 출판사 등록 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub mnuViewLog_Click(sender As Object, e As EventArgs) Handles mnuViewLog.Click
        Try
            ' 저장 이력을 모달로 표시
            Using dlg As New CurriSaveLogForm(tyear)
                ' The log dialog receives the form's year and is shown modally, then disposed.
                dlg.ShowDialog(Me)
            End Using
        Catch ex As Exception
            EduMsg.Show("저장 이력 조회 오류: " & ex.Message, "저장 이력", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' ★ 현재 과목·출판사의 로컬 원본을 삭제한다 (관리자). 서버 DB는 지우지 않는다.
    Private Sub mnuDeleteOriginal_Click(sender As Object, e As EventArgs) Handles mnuDeleteOriginal.Click
        Dim data As String = LanleNixDb.Get교육과정원본(curGrade, curHakki, curSubjectCode, curPublisher, tyear)
        If data Is Nothing OrElse data.Length < 10 Then
            EduMsg.Show("삭제할 원본이 없습니다.", "삭제", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If EduMsg.Show($"'{curSubjectName} {curGrade}학년 {curHakki} ({curPublisher})' 원본을 삭제합니다." & vbCrLf & vbCrLf &
                    "이 작업은 되돌릴 수 없습니다. 계속하시겠습니까?",
                    "삭제 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        Try
            BackupMasterDb()
            ' Only the local original is deleted. RefreshPublishers may still list the publisher
            ' if the master or web list contains it, and LoadCurrent will then show the web copy
            ' if one exists.
            LanleNixDb.Delete교육과정원본(curGrade, curHakki, curSubjectCode, curPublisher, tyear)
            ' 출판사 콤보와 그리드를 갱신.
            RefreshPublishers()
            LoadCurrent()
            EduMsg.Show("삭제되었습니다.", "삭제", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("삭제 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
#End Region

End Class
End Namespace
