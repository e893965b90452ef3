' Lets an administrator edit the per-lesson website links of a curriculum table kept on the
' server. The grade and term combos drive LoadSubjectList, which merges this year's and last
' year's subject lists into _subjects. Picking a subject fills the publisher combo, and picking a
' publisher or pressing load fetches rows into _rows, which the grid binds to. The _loaded* fields
' record which table is on screen, so save and import target it even if the combos change later.
' _dirty marks unsaved edits and puts a discard prompt in front of reloads and closing. The shared
' helpers copy links from the newest old SQLite backup into matching rows.
Imports System.ComponentModel
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Today
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Public Class ChasiLinkForm
    Inherits EduXtraForm

    ' ── 과목 목록 + 표(행) = 서버 — 서버가 원본 ──────────
    '   과목 목록   : EduApiClient.CurriList
    '   표 받기     : EduApiClient.CurriGet
    '   저장        : EduApiClient.CurriSave
    '
    '   이 링크 관리 화면은 관리자 전용이다.
    Private _rows As DataTable = Nothing          ' [sun, de, so, cha, jok, ju, site, site2, site3, site4]
    ' 과목 목록 원천 — 과목코드·이름·출판사 (서버 CurriList) + 콤보는 표시명("(코드)")만.
    Private _subjects As New List(Of Tuple(Of String, String, String))
    ''' <summary>
    ''' Set by any cell edit or by an import that changed rows; cleared only by a successful load or
    ''' save.
    ''' </summary>
    Private _dirty As Boolean = False             ' 저장 안 한 변경 있음
    ' 지금 표(_rows)를 받아온 학년·학기·과목·출판사
    Private _loadedGrade As Integer = 0
    Private _loadedHakki As String = ""
    Private _loadedCode As String = ""
    Private _loadedName As String = ""
    Private _loadedPub As String = ""

    ' 사이트 4칸 = 주소칸(편집 가능, 노란색) / 나머지 칸(읽기전용)
    Private Shared ReadOnly SiteCols() As String = {"site", "site2", "site3", "site4"}
    ''' <summary>
    ''' ShowCols and ShowNames are parallel arrays, so index c pairs a column with its header; the
    ''' save error message maps a site column back to its header through this pairing.
    ''' </summary>
    Private Shared ReadOnly ShowCols() As String = {"sun", "de", "so", "cha", "jok", "ju", "site", "site2", "site3", "site4"}
    Private Shared ReadOnly ShowNames() As String = {"순", "대단원", "소단원", "차시", "쪽수", "학습주제", "사이트1", "사이트2", "사이트3", "사이트4"}

    ''' <summary>
    ''' The grid columns are built once here, so rebinding a new _rows never regenerates or reorders
    ''' them; setting the combo defaults fires their handlers, but those skip loading while the form
    ''' is not yet visible.
    ''' </summary>
    Public Sub New()
        InitializeComponent()

        ' 학년·학기 콤보 (기본 = 현재 학년·학기)
        For i = 1 To 6
            cboGrade.Items.Add(i.ToString & "학년")
        Next
        cboHakki.Items.AddRange(New Object() {"1학기", "2학기"})
        ' Clamped into 0..5: a grade setting of 0 gives -1 and then index 0 (grade 1); a setting
        ' of 9 gives 8 and then 5 (grade 6).
        cboGrade.SelectedIndex = Math.Max(0, Math.Min(5, AppSettings.gHaknyun - 1))
        cboHakki.SelectedIndex = If(AppSettings.gHakki = "2학기", 1, 0)

        ' ── 그리드: 보여줄 칸(차시 링크: 순·대단원·소단원·차시·쪽수·학습주제 + 사이트1~4) ──
        '   사이트 칸만 편집, 나머지는 읽기전용.  '사이트4'만 폭을 나눠받아 오른쪽
        '   끝까지 채운다(고정폭이면 창 넓을 때 오른쪽에 빈 칸 생김).
        dgv.AutoGenerateColumns = False
        For c As Integer = 0 To ShowCols.Length - 1
            Dim col As New DataGridViewTextBoxColumn
            col.DataPropertyName = ShowCols(c)
            col.HeaderText = ShowNames(c)
            col.Name = "col_" & ShowCols(c)
            ' IndexOf returns -1 for non-site columns, so only the four site columns stay
            ' editable; the double-click handler also relies on this flag to recognise a site
            ' cell.
            col.ReadOnly = Array.IndexOf(SiteCols, ShowCols(c)) < 0   ' 사이트 칸외 전부 읽기전용
            col.SortMode = DataGridViewColumnSortMode.NotSortable
            Select Case ShowCols(c)
                Case "sun" : col.Width = 40
                Case "de" : col.Width = 130
                Case "so" : col.Width = 170
                Case "cha" : col.Width = 50
                Case "jok" : col.Width = 70
                Case "ju" : col.Width = 220
                Case Else : col.Width = 150   ' 사이트1~4
            End Select
            If Not col.ReadOnly Then        ' 편집 가능(주소) 칸
                col.DefaultCellStyle.BackColor = Color.FromArgb(255, 253, 231)   ' 연한 노란색
                col.MinimumWidth = 110      ' (오른쪽 '사이트4'는 아래에서 폭을 나눠받아 채운다)
            End If
            dgv.Columns.Add(col)
        Next
        ' Fill lets the last site column take the leftover width while the others keep their fixed
        ' widths.
        dgv.Columns("col_site4").AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        If Not AppSettings.IsHQ() Then
            EduMsg.Show(Me, "이지에듀 관리자 전용 기능입니다.", Me.Text)
            Me.Close() : Return
        End If
        ' The first server call happens here rather than in the constructor, after the admin check
        ' has passed.
        LoadSubjectList()
    End Sub

    '───────────────────────────────────────────────────────────────────────────
    '  과목 목록 / 출판사
    '───────────────────────────────────────────────────────────────────────────
    Private Function Grade() As Integer
        ' Index 0..5 maps to grade 1..6.
        Return cboGrade.SelectedIndex + 1
    End Function

    Private Function Hakki() As String
        Return If(cboHakki.SelectedIndex = 1, "2학기", "1학기")
    End Function

    ''' <summary>
    ''' Rebuilds _subjects and both combos from scratch; it leaves _rows, the grid and the _loaded*
    ''' snapshot as they are until a new table is loaded.
    ''' </summary>
    Private Sub LoadSubjectList()
        _subjects.Clear()
        cboSubject.Items.Clear()
        cboPub.Items.Clear()

        Dim yr As Integer = AppSettings.gYearInt
        ' 올해 목록에 전년도 목록을 보탠다 (과목코드|출판사 중복 제거)
        Dim seen As New HashSet(Of String)
        ' The current year is visited first, so when a code|publisher pair appears in both years,
        ' the current year's name wins the dedupe.
        For y As Integer = yr To yr - 1 Step -1
            Dim dt As DataTable = Nothing
            ' A failed or null response for one year is skipped, so the other year can still
            ' supply subjects.
            Try : dt = EduApiClient.CurriList(Grade, Hakki, y.ToString) : Catch : End Try
            If dt Is Nothing Then Continue For
            For Each r As DataRow In dt.Rows
                Dim c As String = Convert.ToString(r("code")), n As String = Convert.ToString(r("name")), p As String = Convert.ToString(r("pub"))
                If seen.Add(c & "|" & p) Then _subjects.Add(Tuple.Create(c, n, p))
            Next
        Next

        If _subjects.Count = 0 Then
            lblStatus.Text = Grade() & "학년 " & Hakki() & " 표준 교육과정 목록을 서버에서 못 받았습니다." : Return
        End If
        ' Ordinal sort on name+code+publisher orders the subject combo by name, and orders each
        ' subject's publishers for the publisher combo.
        _subjects.Sort(Function(a, b) String.Compare(a.Item2 & a.Item1 & a.Item3, b.Item2 & b.Item1 & b.Item3, StringComparison.Ordinal))
        Dim shown As New HashSet(Of String)
        ' Items read "name (code)", which SelectedCode and SelectedName parse back.
        For Each g In _subjects
            ' 같은 과목(코드+이름)은 출판사가 여럿이어도 한 번만
            If shown.Add(g.Item1 & "|" & g.Item2) Then cboSubject.Items.Add(g.Item2 & " (" & g.Item1 & ")")
        Next
        ' Items.Clear reset the index to -1, so this always fires the subject handler, which
        ' selects the first publisher and so triggers LoadRows.
        If cboSubject.Items.Count > 0 Then cboSubject.SelectedIndex = 0
        lblStatus.Text = Grade() & "학년 " & Hakki() & " 과목 " & cboSubject.Items.Count & "개"
    End Sub

    ' 표시명 → 과목코드 (괄호 안 `(코드)` 추출 — 마지막 '(' 기준, 과목명에 괄호가 있어도 안전)
    Private Function SelectedCode() As String
        ' For "Math (M3)", LastIndexOf finds the last '(' and the substring "M3)" trims to "M3";
        ' no selection yields "".
        Dim s As String = If(cboSubject.SelectedItem, "").ToString
        Dim i As Integer = s.LastIndexOf("("c)
        Return If(i >= 0, s.Substring(i + 1).TrimEnd(")"c), "")
    End Function

    ' 표시명 → 과목명 (괄호 앞)
    Private Function SelectedName() As String
        Dim s As String = If(cboSubject.SelectedItem, "").ToString
        Dim i As Integer = s.LastIndexOf("("c)
        ' Text without '(' is returned whole as the name.
        Return If(i >= 0, s.Substring(0, i).Trim, s)
    End Function

    Private Sub cboSubject_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSubject.SelectedIndexChanged
        ' 과목 → 출판사 목록 (목록 순서)
        cboPub.Items.Clear()
        Dim code As String = SelectedCode()
        ' Publishers are added in _subjects order, each once; selecting the first one starts the
        ' row load.
        For Each g In _subjects
            If g.Item1 = code AndAlso Not cboPub.Items.Contains(g.Item3) Then
                cboPub.Items.Add(g.Item3)
            End If
        Next
        If cboPub.Items.Count > 0 Then cboPub.SelectedIndex = 0
    End Sub

    Private Sub cboGrade_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboGrade.SelectedIndexChanged, cboHakki.SelectedIndexChanged
        ' Reloads the subject list only after the form is shown; during construction the combos
        ' are filled without server calls.
        If Me.Visible Then LoadSubjectList()
    End Sub

    Private Sub cboPub_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboPub.SelectedIndexChanged
        ' The index is -1 while the combo is being cleared, so rebuilding the list does not
        ' trigger a load.
        If Not Me.Visible OrElse cboPub.SelectedIndex < 0 Then Return
        ' Answering No keeps the edited table and its snapshot, even though the combos now show
        ' another selection.
        If _dirty AndAlso Not 버릴까() Then Return
        LoadRows()
    End Sub

    Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
        If _dirty AndAlso Not 버릴까() Then Return
        LoadRows()
    End Sub

    '───────────────────────────────────────────────────────────────────────────
    '  표(행) 받기/보기/저장
    '───────────────────────────────────────────────────────────────────────────
    Private Sub LoadRows()
        ' Fetches the table for the current combo selection and, on success, binds it and
        ' refreshes the snapshot and status.
        Dim 과목 As String = SelectedCode(), 출판사 As String = If(cboPub.SelectedItem, "").ToString
        If 과목 = "" OrElse 출판사 = "" Then lblStatus.Text = "과목·출판사를 고르세요." : Return
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim t = EduApiClient.CurriGet(Grade, Hakki(), 과목, 출판사, AppSettings.gYear)
            ' A null result is treated the same as an empty table.
            _rows = If(t Is Nothing, Nothing, t.Item1)
            ' On an empty result the grid is unbound, while _dirty and the _loaded* fields are
            ' left unchanged; save and import both return early on a table with no rows.
            If _rows Is Nothing OrElse _rows.Rows.Count = 0 Then
                dgv.DataSource = Nothing
                lblStatus.Text = "서버에 " & Grade() & "학년 " & Hakki() & " " & SelectedName() & "(" & 출판사 & ") 표가 없습니다." : Return
            End If
            dgv.DataSource = _rows        ' 칸 레이아웃은 생성자에서 이미 고정 — 다시 불러와도 순서 안 섞임
            _dirty = False
            _loadedGrade = Grade() : _loadedHakki = Hakki() : _loadedCode = 과목 : _loadedName = SelectedName() : _loadedPub = 출판사
            ' Item2 of the fetch result is shown as the time the table was received.
            lblStatus.Text = Grade() & "학년 " & Hakki() & " " & SelectedName() & "(" & 출판사 & ") " & _rows.Rows.Count & "행 · 링크 있는 행 " & CountLinked() & " · 받은 시각 " & t.Item2
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Function CountLinked() As Integer
        If _rows Is Nothing Then Return 0
        Dim n As Integer = 0
        For Each r As DataRow In _rows.Rows
            For Each c In SiteCols
                ' Exit For counts a row once however many site cells are filled; a row with site
                ' and site3 set adds 1.
                If Convert.ToString(r(c)).Trim <> "" Then n += 1 : Exit For
            Next
        Next
        Return n
    End Function

    Private Sub dgv_CellValueChanged(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellValueChanged
        ' Row index -1 is the header row, so header changes do not mark the table dirty.
        If e.RowIndex >= 0 Then _dirty = True
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        If _rows Is Nothing OrElse _rows.Rows.Count = 0 Then Return
        ' Commits the cell being edited into _rows, so validation and the save both see it.
        dgv.EndEdit()
        Dim 과목 As String = _loadedCode, 출판사 As String = _loadedPub
        ' 유효성 — 링크 칸은 http:// 또는 https:// 로 시작하거나 비어 있어야
        For Each r As DataRow In _rows.Rows
            For Each c In SiteCols
                Dim v As String = Convert.ToString(r(c)).Trim
                ' Trimmed values are written back before checking, so whitespace is stripped even
                ' when validation then stops the save.
                r(c) = v
                If v <> "" AndAlso Not (v.StartsWith("http://", StringComparison.OrdinalIgnoreCase) OrElse v.StartsWith("https://", StringComparison.OrdinalIgnoreCase)) Then
                    EduMsg.Show(Me, "주소는 http:// 또는 https:// 로 시작해야 합니다." & vbCrLf & "순 " & r("sun") & " " & ShowNames(Array.IndexOf(ShowCols, c)) & ": " & v, Me.Text)
                    Return
                End If
            Next
        Next
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Grade, term, subject and publisher come from the load snapshot, not from the combos.
            Dim saved = EduApiClient.CurriSave(_loadedGrade, _loadedHakki, 과목, _loadedName, 출판사, AppSettings.gYear, _rows, AppSettings.gTeacher, AppSettings.gSchool, AppSettings.gCity, "")
            ' A value means success; that value is shown as the saved row count.
            If saved.HasValue Then
                _dirty = False
                ' The cache is cleared only after a successful save.
                Modules.Today.ChasiLinkService.ClearCache()   ' 캐시 비움 — 다음에 열 때 새 표를 받도록
                lblStatus.Text = "저장됨 — " & _loadedGrade & "학년 " & _loadedHakki & " " & _loadedName & "(" & 출판사 & ") " & saved.Value & "행 · 링크 있는 행 " & CountLinked()
            Else
                ' _dirty stays set on failure, so closing or reloading still prompts.
                EduMsg.Show(Me, "서버 저장에 실패했습니다." & vbCrLf & EduApiClient.LastServerError, Me.Text)
            End If
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnOpen_Click(sender As Object, e As EventArgs) Handles btnOpen.Click
        ' "링크 열어보기" — 클릭한 칸(사이트1~4)의 주소로 브라우저
        Try
            ' A missing current cell or a null value becomes "".
            Dim v As String = If(dgv.CurrentCell Is Nothing, "", If(dgv.CurrentCell.Value, "").ToString).Trim
            ' The check is on the cell text rather than the column, so any selected cell whose
            ' text starts with "http" is opened.
            If v.StartsWith("http", StringComparison.OrdinalIgnoreCase) Then
                ' UseShellExecute hands the URL to the shell, which opens it in the default
                ' browser.
                Process.Start(New ProcessStartInfo(v) With {.UseShellExecute = True})
            Else
                lblStatus.Text = "사이트 칸을 고른 뒤 누르세요."
            End If
        Catch ex As Exception
            lblStatus.Text = "열기 실패: " & ex.Message
        End Try
    End Sub

    Private Sub dgv_CellDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles dgv.CellDoubleClick
        ' 사이트1~4 칸을 더블클릭하면 바로 열기
        If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
        ' ReadOnly is false only for site columns; btnOpen_Click reads CurrentCell, which is
        ' expected to be the clicked cell.
        If Not dgv.Columns(e.ColumnIndex).ReadOnly Then btnOpen_Click(sender, EventArgs.Empty)
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        If _dirty AndAlso Not 버릴까() Then Return
        Me.Close()
    End Sub

    Private Function 버릴까() As Boolean
        ' Returns True only for Yes; No makes the callers keep the edits and abort.
        Return EduMsg.Show(Me, "저장하지 않은 링크가 있습니다. 버리고 계속할까요?", Me.Text,
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
    End Function

    '───────────────────────────────────────────────────────────────────────────
    '  옛 링크 가져오기 — 바뀌기 전 옛 프로그램 링크를 표에 끌어온다 (공용)
    '    원본: 프로그램자료\DB백업 의 tb_kyo1_사랑해요원본_*.sqlite 중 가장 최신
    '──────────────────────────────────────────────────────────────────────────
    Public Shared Function OldBackupPath() As String
        ' Returns the backup whose file name sorts last, or "" when the folder or the files are
        ' missing or the lookup throws.
        Try
            Dim dir As String = System.IO.Path.Combine(AppSettings.GetBasePath, "프로그램자료", "DB백업")
            If Not System.IO.Directory.Exists(dir) Then Return ""
            Dim fs() As String = System.IO.Directory.GetFiles(dir, "tb_kyo1_사랑해요원본_*.sqlite")
            If fs.Length = 0 Then Return ""
            Array.Sort(fs) : Return fs(fs.Length - 1)
        Catch : Return "" : End Try
    End Function

    ' 출판사 매칭 — 같은 출판사끼리만 (앞 두 글자 비교, "YBM"으로 시작하면 세 글자: "YBM시사" vs "YBM" 보완)
    Public Shared Function SamePublisher(ByVal fgum As String, ByVal pub As String) As Boolean
        ' A blank or "기본" publisher matches only a blank or "기본" fgum. Otherwise the prefix length
        ' comes from pub alone: "YBM시사" vs "YBM" compares 3 characters and matches, and a name
        ' shorter than the prefix matches only exactly.
        Dim a As String = If(fgum, "").Trim, b As String = If(pub, "").Trim
        If b = "" OrElse b = "기본" Then Return (a = "" OrElse a = "기본")
        If a = "" Then Return False
        If a = b Then Return True
        Dim n As Integer = If(b.StartsWith("YBM", StringComparison.OrdinalIgnoreCase), 3, 2)
        If a.Length < n OrElse b.Length < n Then Return False
        Return String.Equals(a.Substring(0, n), b.Substring(0, n), StringComparison.OrdinalIgnoreCase)
    End Function

    ' 화면의 행 표에 옛 링크를 끌어온다 — 반환 = 채운 행 수, 후보 = 링크 있는 옛 행 수
    Public Shared Function ImportOldLinks(ByVal rows As DataTable, ByVal 학년 As Integer, ByVal 학기 As String, ByVal code As String,
                                          ByVal pub As String, ByVal backup As String, ByRef 후보 As Integer) As Integer
        후보 = 0
        ' Returns the number of rows that gained at least one link and sets 후보 to the old
        ' candidate rows; a missing table or file gives 0 with 후보 = 0.
        If rows Is Nothing OrElse backup = "" OrElse Not System.IO.File.Exists(backup) Then Return 0
        ' 옛 테이블에서 같은 과목 + 같은 출판사 행을 읽는다 (fso=소단원, fjok=쪽수)
        Dim old As New List(Of String())
        ' Opened read-only, so importing never writes to the backup.
        Using cn As New System.Data.SQLite.SQLiteConnection("Data Source=" & backup & ";Version=3;Read Only=True;")
            cn.Open()
            ' Grade and term are bound as text parameters; publisher filtering happens afterwards
            ' in code through SamePublisher.
            Using cmd As New System.Data.SQLite.SQLiteCommand("SELECT fso, fjok, fju, fgum, fsite, fsite2, fsite3, fsite4, fsite5, fde, fcha FROM tb_kyo1 WHERE fgrade=@g AND fhaki=@h AND fsub=@s", cn)
                cmd.Parameters.AddWithValue("@g", 학년.ToString)
                cmd.Parameters.AddWithValue("@h", 학기)
                cmd.Parameters.AddWithValue("@s", code)
                Using RD = cmd.ExecuteReader
                    While RD.Read
                        Dim row(10) As String
                        ' NULL columns become "", so the later Norm and Trim calls never receive
                        ' null.
                        For i = 0 To 10 : row(i) = If(RD.IsDBNull(i), "", Convert.ToString(RD.GetValue(i))) : Next   ' 인덱스 0~10 = fso..fcha
                        If Not SamePublisher(row(3), pub) Then Continue While   ' fgum 출판사가 다르면 제외
                        ' A row qualifies if "http" appears anywhere in its five link columns
                        ' (case-sensitive), including fsite5, which has no grid column.
                        If (row(4) & row(5) & row(6) & row(7) & row(8)).Contains("http") Then old.Add(row)   ' 링크칸 5개 중 하나라도 http 있어야 후보
                    End While
                End Using
            End Using
        End Using
        후보 = old.Count
        If old.Count = 0 Then Return 0
        Dim changed As Integer = 0
        For Each r As DataRow In rows.Rows
            Dim sjok As String = ChasiLinkService.Norm(Convert.ToString(r("so"))), jokkey As String = ChasiLinkService.PageKey(Convert.ToString(r("jok"))), ju As String = ChasiLinkService.Norm(Convert.ToString(r("ju")))
            ' Rows with a blank 소단원 are never matched.
            If sjok = "" Then Continue For
            Dim o As String() = Nothing
            ' The matching stages run in strict priority; within a stage, the first old row in
            ' reader order wins.
            For Each p In old   ' 1단계 소단원 + 쪽수
                If ChasiLinkService.Norm(p(0)) = sjok AndAlso ChasiLinkService.PageKey(p(1)) = jokkey Then o = p : Exit For
            Next
            If o Is Nothing AndAlso ju <> "" Then   ' 2단계 소단원 + 학습주제
                For Each p In old
                    If ChasiLinkService.Norm(p(0)) = sjok AndAlso ChasiLinkService.Norm(p(2)) = ju Then o = p : Exit For
                Next
            End If
            ' Stages 3 and 4 run only when the row has a 차시 value; stage 3 compares the row's 소단원
            ' with the old fde column.
            Dim cha As String = ChasiLinkService.Norm(Convert.ToString(r("cha")))   ' 3단계 옛 대단원(fde) = 소단원 + 차시
            If o Is Nothing AndAlso cha <> "" Then
                For Each p In old
                    If ChasiLinkService.Norm(p(9)) = sjok AndAlso ChasiLinkService.Norm(p(10)) = cha Then o = p : Exit For
                Next
                If o Is Nothing Then
                    For Each p In old        ' 4단계 소단원 + 차시 (맨 끝 후순위)
                        If ChasiLinkService.Norm(p(0)) = sjok AndAlso ChasiLinkService.Norm(p(10)) = cha Then o = p : Exit For
                    Next
                End If
            End If
            If o Is Nothing Then Continue For
            Dim linked As New List(Of String)   ' 옛 행의 링크 주소 목록
            ' Collects up to five distinct old addresses that start with "http" in any case.
            For k As Integer = 4 To 8   ' fsite..fsite5
                Dim v As String = o(k).Trim
                If v.StartsWith("http", StringComparison.OrdinalIgnoreCase) AndAlso Not linked.Contains(v) Then linked.Add(v)   ' http 주소를 하나씩, 같은 주소는 한 번만
            Next
            If linked.Count = 0 Then Continue For
            Dim anyChanged As Boolean = False
            For Each v In linked
                ' Each address already present in any site column is skipped, and the rest go into
                ' the first empty site column. For a row with site="A" and old links A, B, C: A is
                ' skipped, B goes to site2 and C to site3. Links that do not fit once all four
                ' columns are full are dropped.
                Dim already As Boolean = False   ' 이미 있으면 건너뛰기 — 순서대로 훑어 빈 칸에만 넣기
                For Each c In SiteCols
                    If Convert.ToString(r(c)).Trim = v Then already = True
                Next
                If already Then Continue For
                For Each c In SiteCols
                    If Convert.ToString(r(c)).Trim = "" Then r(c) = v : anyChanged = True : Exit For
                Next
            Next
            ' A row counts once, however many links it received.
            If anyChanged Then changed += 1
        Next
        Return changed
    End Function

    Private Sub btnImportOld_Click(sender As Object, e As EventArgs) Handles btnImportOld.Click
        If _rows Is Nothing OrElse _rows.Rows.Count = 0 Then lblStatus.Text = "먼저 [불러오기]로 표를 받으세요." : Return
        Dim backup As String = OldBackupPath()
        If backup = "" Then EduMsg.Show(Me, "옛 링크 원본 백업(프로그램자료\DB백업\tb_kyo1_사랑해요원본_*.sqlite)이 없습니다.", Me.Text) : Return
        ' Commits any in-progress edit, so the import's duplicate and empty checks see it.
        dgv.EndEdit()
        ' The import targets the loaded table's snapshot, not the current combos.
        Dim could As Integer = 0, changed As Integer = ImportOldLinks(_rows, _loadedGrade, _loadedHakki, _loadedCode, _loadedPub, backup, could)
        ' The DataTable was changed directly, so the grid is repainted; a positive count marks the
        ' table dirty so closing prompts.
        dgv.Refresh() : If changed > 0 Then _dirty = True
        lblStatus.Text = "옛 링크 후보 " & could & "행 중 " & changed & "행에 채움(소단원+쪽수 일치) · 링크 있는 행 " & CountLinked() & If(changed > 0, " — [저장]을 눌러야 서버에 반영됩니다.", "")
    End Sub

End Class
End Namespace
