' Runs the main grid form that lists rows of events and lessons per teacher, and builds the
' per-row editing behaviour. The constructor resets shared state, then calls identity, class-list,
' grid and data loading in a fixed order. Each step is timed with MarkLoad. The right-click menu
' works only on rows whose column 4 holds myId. It hands sharing and deleting to a
' GridClickContext, and it runs copy, paste, insert and date sort through local helpers. New and
' moved rows get their 반 and 과목 dropdowns from classByGrade and 과목목록 before values are written
' into them, so each cell's list matches the row's grade.
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    ''' <summary>
    ''' The order of calls matters. ResolveIdentity must run before the filter default below, which
    ''' reads myId. LoadClassConfig fills classByGrade, which Apply반Combo reads. LoadData runs only
    ''' after currentFilter is decided. Each MarkLoad records the time spent since the previous
    ''' mark.
    ''' </summary>
    Public Sub New()
        isDirty = False
        shareBadge = Nothing
        serverMine = New Dictionary(Of String, String())()
        newKeyCounter = 0
        ' SIG_COLS holds the twelve columns that CopyRow copies, plus column 3 and COL_SISU.
        SIG_COLS = New Integer() {2, 3, 5, 6, 7, 8, 9, COL_END, COL_TOPIC, COL_REL1, COL_REL2, COL_REL3, COL_SISU, COL_BIGO}
        ctxShare = Nothing
        clipRowVals = Nothing
        myId = ""
        myName = ""
        myGubun = "담임"
        편집가능 = False
        isLoading = False
        allRows = Nothing
        currentFilter = ""
        ownerMap = New Dictionary(Of String, String)()
        classByGrade = New Dictionary(Of Integer, List(Of String))()
        bigyoCalForm = Nothing
        suppressMsgBox = False
        ' A flag is on only when the variable equals "1" exactly; an unset variable or any other
        ' value leaves it off.
        autoSaveTest = Environment.GetEnvironmentVariable("EASYEDU_AUTOSAVE") = "1"
        seedWebTest = Environment.GetEnvironmentVariable("EASYEDU_BIGYOSEED") = "1"
        fontHeader = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
        headerBg = Color.FromArgb(47, 111, 180)
        headerFg = Color.White
        gridLineColor = Color.FromArgb(190, 205, 220)
        otherRowBg = Color.FromArgb(245, 247, 250)
        WebConn = LegacyWebDb.Conn
        loadSw = Stopwatch.StartNew()
        lastMarkMs = 0
        loadMarks = New List(Of String)()
        ownerBtnPanel = Nothing
        hangsaChkCache = New Dictionary(Of Integer, List(Of Tuple(Of String, Integer, Integer, String)))()
        schoolHangsaChkCache = New Dictionary(Of Integer, List(Of Tuple(Of String, Integer, Integer, String)))()
        holidaySet = New HashSet(Of String)()
        zoomTip = New ToolTip()
        components = Nothing
        InitializeComponent()
        WindowState = FormWindowState.Maximized
        MarkLoad("폼초기화")
        ResolveIdentity()
        MarkLoad("신분확인")
        LoadClassConfig()
        MarkLoad("학반목록")
        SetupGrid()
        MarkLoad("그리드준비")
        BuildShareBadge()
        AddHandler btnClose.Click, AddressOf CloseHandler
        AddHandler Me.FormClosing, AddressOf OnFormClosing
        AddHandler btnAddRow.Click, AddressOf OnAddRow
        AddHandler btnDelRow.Click, AddressOf OnDelRow
        ' A right-click on the delete button runs OnUndoDelete instead of a delete, and the ⟲ in
        ' the button text points to it.
        AddHandler btnDelRow.MouseUp, Sub(sd, ev)
                                          If ev.Button = MouseButtons.Right Then OnUndoDelete()
                                      End Sub
        btnDelRow.Text = "행삭제 ⟲"
        AddHandler btnSave.Click, AddressOf OnSave
        AddHandler btnShareLive.Click, AddressOf OnShareLive
        AddHandler btnStats.Click, AddressOf OnShowClassStats
        ' A right-click on the stats button runs 옛담당옮기기 instead of the class statistics.
        AddHandler btnStats.MouseUp, Sub(sd, ev)
                                         If ev.Button = MouseButtons.Right Then 옛담당옮기기()
                                     End Sub
        AddHandler btnRefOther.Click, AddressOf OnRefOther
        AddHandler btnHwp.Click, AddressOf OnHwp
        AddHandler Spread.CellDoubleClick, AddressOf OnCellDoubleClick
        AddHandler Spread.Change, AddressOf OnGridChange
        AddHandler Spread.CellClick, AddressOf OnGridCellClick
        AddHandler Spread.EditModeOn, AddressOf SelectAllCellsDeferred
        AddHandler cboOwnerFilter.SelectedIndexChanged, AddressOf cboOwnerFilter_SelectedIndexChanged
        AddHandler btnFontDown.Click, AddressOf ZoomGridOut
        AddHandler btnFontUp.Click, AddressOf ZoomGridIn
        LoadGridZoom()
        Dim filterEnv As String
        For Each btn As Button In New Button() {btnAddRow, btnClose, btnFontDown, btnFontUp}
            EasyEduDesign.ApplyBarButton(btn, EasyEduColors.BtnBlue, Nothing)
        Next
        EasyEduDesign.ApplyBarButton(btnDelRow, EasyEduColors.BtnRed, Nothing)
        EasyEduDesign.ApplyBarButton(btnStats, Color.FromArgb(103, 78, 167), Nothing)
        EasyEduDesign.ApplyBarButton(btnSave, EasyEduColors.BtnGreen, Nothing)
        EasyEduDesign.ApplyBarButton(btnShareLive, EasyEduColors.BtnGreen, Nothing)
        ' A failure while styling the HWP button is swallowed, so the form still opens.
        Try
            EasyEduDesign.ApplyHwpButton(btnHwp, Nothing)
        Catch
        End Try
        ' Shown handlers run after the constructor finishes, in the order they are added. This one
        ' is added before the test hooks, so it runs ahead of them.
        AddHandler Me.Shown, AddressOf InitLeftCalendarAndLog
        filterEnv = Environment.GetEnvironmentVariable("EASYEDU_BIGYO_FILTER")
        ' The environment filter wins, after trimming. Failing that, the filter defaults to the
        ' user's own id, but only if 편집가능 was set by the calls above and an id is known. Otherwise
        ' it stays "".
        If Not String.IsNullOrEmpty(filterEnv) Then currentFilter = filterEnv.Trim()
        If String.IsNullOrEmpty(filterEnv) AndAlso 편집가능 AndAlso myId <> "" Then currentFilter = myId
        LoadData()
        MarkLoad("자료로드마무리")
        ApplyRole()
        MarkLoad("권한적용")
        ' Each test variable only adds a Shown handler, so its hook runs once the form is visible,
        ' after the data has loaded.
        If Environment.GetEnvironmentVariable("EASYEDU_SUBJDUMP") = "1" Then AddHandler Me.Shown, AddressOf DumpSubjectSheet
        If autoSaveTest Then AddHandler Me.Shown, AddressOf StartAutoSaveTest
        If seedWebTest Then AddHandler Me.Shown, AddressOf StartWebSeed
        If Environment.GetEnvironmentVariable("EASYEDU_BIGYOHWP") = "1" Then AddHandler Me.Shown, AddressOf StartHwpTest
        If Environment.GetEnvironmentVariable("EASYEDU_BIGYO_RESAVE") = "1" Then AddHandler Me.Shown, AddressOf SaveAndClose
    End Sub

    Private Sub OnGridCellClick(sender As Object, e As CellClickEventArgs)
        ' The menu opens only on a right-click, only while the grid is filtered to the user's own
        ' rows, and only on row 1 or below; data loops in this file also start at row 1.
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then Return
        If Not 편집가능 OrElse currentFilter <> myId Then Return
        If e.Row < 1 Then Return

        'ㅇ 선택 영역이 있으면 그 행 범위, 없으면 클릭 행을 메뉴 대상으로 사용
        Dim sv = Spread.ActiveSheet
        Dim selStart As Integer = e.Row, selEnd As Integer = e.Row
        ' Only the first selection range is used. For example, Row 3 with RowCount 4 gives rows 3
        ' to 6. A RowCount of zero or less, or an exception, falls back to the clicked row.
        Try
            Dim sels = sv.GetSelections()
            If sels IsNot Nothing AndAlso sels.Length > 0 Then
                selStart = sels(0).Row : selEnd = sels(0).Row + Math.Max(0, sels(0).RowCount - 1)
                If sels(0).RowCount <= 0 Then selStart = e.Row : selEnd = e.Row
            End If
        Catch : End Try
        Dim ctxStart As Integer = selStart, ctxEnd As Integer = selEnd
        ' Share, unshare and delete go through this context, which carries the row range. Copy,
        ' paste and insert use lambdas that capture ctxStart or ctxEnd directly.
        Dim ctxRows As New GridClickContext(Nothing) With {.FromRow = ctxStart, .ToRow = ctxEnd, .ClickArgs = e, .Form = Me}
        ' One ContextMenuStrip is reused and cleared on every right-click, so items from the last
        ' click never pile up.
        If ctxShare Is Nothing Then ctxShare = New ContextMenuStrip()
        ctxShare.Items.Clear()

        Dim selCount As Integer = 0
        ' Counts rows in the range that the user owns and that have a date (column 2) or a period
        ' (column 7). Three such rows give "이 3줄 공유확정"; zero or one gives the singular label, and
        ' the item is still added.
        For rr As Integer = Math.Min(ctxStart, ctxEnd) To Math.Max(ctxStart, ctxEnd)
            If rr >= 1 AndAlso CellText(sv, rr, 4) = myId AndAlso (CellText(sv, rr, 7) <> "" OrElse CellText(sv, rr, 2) <> "") Then selCount += 1
        Next
        Dim shareMenuText As String = If(selCount > 1, "이 " & selCount & "줄 공유확정", "이 줄 공유확정")
        Dim itmShare As New ToolStripMenuItem(shareMenuText)
        AddHandler itmShare.Click, AddressOf ctxRows.OnConfirmRowsClick
        ctxShare.Items.Add(itmShare)

        Dim confirmedCount As Integer = 0
        ' A row counts as confirmed when its Tag key is in serverMine. The revoke item appears
        ' only when at least one owned row in the range is confirmed.
        For rr As Integer = Math.Min(ctxStart, ctxEnd) To Math.Max(ctxStart, ctxEnd)
            If rr < 1 OrElse CellText(sv, rr, 4) <> myId Then Continue For
            Dim rowKey As String = TryCast(sv.Rows(rr).Tag, String)
            If Not String.IsNullOrEmpty(rowKey) AndAlso serverMine.ContainsKey(rowKey) Then confirmedCount += 1
        Next
        If confirmedCount > 0 Then
            Dim revokeText As String = If(confirmedCount > 1, "이 " & confirmedCount & "줄 공유 취소", "이 줄 공유 취소")
            Dim itmRevoke As New ToolStripMenuItem(revokeText)
            AddHandler itmRevoke.Click, AddressOf ctxRows.OnUnshareClick
            ctxShare.Items.Add(itmRevoke)
        End If

        ' 행 편집 메뉴 (복사/붙여넣기/삽입/삭제)
        ctxShare.Items.Add(New ToolStripSeparator())
        Dim itmCopy As New ToolStripMenuItem("행 복사")
        ' Copy and insert-above act on the first row of the range; paste and insert-below act on
        ' its last row.
        AddHandler itmCopy.Click, Sub(s, ev) CopyRow(ctxStart)
        ctxShare.Items.Add(itmCopy)
        Dim itmPaste As New ToolStripMenuItem("복사한 행 붙여넣기(아래에)")
        ' Paste stays disabled until CopyRow has filled clipRowVals.
        itmPaste.Enabled = (clipRowVals IsNot Nothing)
        AddHandler itmPaste.Click, Sub(s, ev) PasteRowBelow(ctxEnd)
        ctxShare.Items.Add(itmPaste)
        Dim itmInsBelow As New ToolStripMenuItem("행 삽입(아래에)")
        AddHandler itmInsBelow.Click, Sub(s, ev) InsertEmptyBelow(ctxEnd)
        ctxShare.Items.Add(itmInsBelow)
        Dim itmInsAbove As New ToolStripMenuItem("행 삽입(위에)")
        AddHandler itmInsAbove.Click, Sub(s, ev) InsertEmptyAbove(ctxStart)
        ctxShare.Items.Add(itmInsAbove)
        Dim itmDel As New ToolStripMenuItem("행 삭제")
        AddHandler itmDel.Click, AddressOf ctxRows.OnDeleteClick
        ctxShare.Items.Add(itmDel)
        '내 행들 날짜순 정렬
        Dim itmSortMine As New ToolStripMenuItem("내 행 날짜순 정렬")
        AddHandler itmSortMine.Click, AddressOf SortByDateHandler
        ctxShare.Items.Add(itmSortMine)

        '학반에 공유저장 (보조)
        ctxShare.Items.Add(New ToolStripSeparator())
        Dim itmShareBatch As New ToolStripMenuItem("학반에 공유저장")
        AddHandler itmShareBatch.Click, AddressOf SaveHandler
        ctxShare.Items.Add(itmShareBatch)

        ' The cursor position is converted to Spread client coordinates, so the menu opens where
        ' the click was.
        ctxShare.Show(Spread, Spread.PointToClient(Cursor.Position))
    End Sub

    ' ---- 행 편집(복사/붙여넣기/삽입/삭제) 유틸 ----
    ' ㅇ 행 복사 — 한 행(원자) 12열을 내부 클립에 보관 (빈 행은 거부)
    '   붙여넣기는 OS 클립보드가 아닌 내부 클립(clipRowVals) 사용.
    Private Sub CopyRow(r As Integer)
        Dim sv = Spread.ActiveSheet
        If r < 1 Then Return
        If CellText(sv, r, 7) = "" AndAlso CellText(sv, r, 2) = "" Then
            Notify("빈 행은 복사할 수 없습니다.", "행 복사") : Return
        End If
        clipRowVals = New String() {
            CellText(sv, r, 2),          '일시
            CellText(sv, r, 5),          '학년
            CellText(sv, r, 6),          '반
            CellText(sv, r, 7),          '교시
            CellText(sv, r, 8),          '과목(콤보 텍스트)
            CellText(sv, r, 9),          '업무
            CellText(sv, r, COL_END),    '종료
            CellText(sv, r, COL_TOPIC),  '주제
            CellText(sv, r, COL_REL1),   '연계(전반)
            CellText(sv, r, COL_REL2),   '연계(후반)
            CellText(sv, r, COL_REL3),   '연계(영정)
            CellText(sv, r, COL_BIGO)    '비고
        }
        Notify("한 행을 복사했습니다. 우클릭 → 붙여넣기로 넣으세요.", "행 복사")
    End Sub

    ' ㅇ 복사한 행 붙여넣기(아래에) — 클립에 담긴 원자를 r 다음 행에 넣음.
    Private Sub PasteRowBelow(r As Integer)
        If clipRowVals Is Nothing Then Return
        Dim sv = Spread.ActiveSheet
        ' A negative index means the row could not be added, so nothing is pasted.
        Dim nr = MakeEmptyRowBelow(r) : If nr < 0 Then Return
        sv.Cells(nr, 2).Value = clipRowVals(0)
        '학년→반/과목 2단 콤보 순서: 반/과목 Apply.
        Dim gi = GradeInt(clipRowVals(1))
        Apply반Combo(sv, nr, gi)
        Apply과목Combo(sv, nr, gi, clipRowVals(4))
        sv.Cells(nr, 5).Value = clipRowVals(1)  '학년
        sv.Cells(nr, 6).Value = clipRowVals(2)  '반
        sv.Cells(nr, 7).Value = clipRowVals(3)  '교시
        sv.Cells(nr, 8).Value = clipRowVals(4)  '과목
        sv.Cells(nr, 9).Value = clipRowVals(5)  '업무
        sv.Cells(nr, COL_END).Value = clipRowVals(6)    '종료
        sv.Cells(nr, COL_TOPIC).Value = clipRowVals(7)  '주제
        sv.Cells(nr, COL_REL1).Value = clipRowVals(8)   '연계(전반)
        sv.Cells(nr, COL_REL2).Value = clipRowVals(9)   '연계(후반)
        sv.Cells(nr, COL_REL3).Value = clipRowVals(10)  '연계(영정)
        sv.Cells(nr, COL_BIGO).Value = clipRowVals(11)  '비고
        '요일 재계산(일시 기준)
        Try
            ' NormDate must give 8 digits. Characters 0–4, 4–6 and 6–8 become year, month and day.
            ' An impossible date throws, the error is swallowed, and column 3 is left empty.
            Dim ds As String = NormDate(clipRowVals(0))
            If ds.Length = 8 Then sv.Cells(nr, 3).Value = WeekdayKor(New Date(CInt(ds.Substring(0, 4)), CInt(ds.Substring(4, 2)), CInt(ds.Substring(6, 2))))
        Catch : End Try
        ' Fills COL_SISU again, since that column is not part of the buffer.
        UpdateSiSu(sv, nr)
        RenumberAndLock() : UpdateInfo() : RefreshShareUI()
        sv.SetActiveCell(nr, 2)
    End Sub

    ' ㅇ 행 삽입(위에)/(아래에) — 빈 행 추가 후 기존 행 뒤로 밀림.
    Private Sub InsertEmptyAbove(r As Integer)
        ' Inserting below r-1 puts the new row at index r and pushes the old row down. For r=5,
        ' MakeEmptyRowBelow(4) creates row 5 and the old row 5 becomes row 6.
        If r < 1 Then Return
        InsertEmptyBelow(r - 1)
    End Sub

    Private Sub InsertEmptyBelow(r As Integer)
        Dim sv = Spread.ActiveSheet
        Dim nr = MakeEmptyRowBelow(r) : If nr < 0 Then Return
        RenumberAndLock() : UpdateInfo() : RefreshShareUI()
        sv.SetActiveCell(nr, 2)
    End Sub

    ' ㅇ r 다음에 빈 행 삽입 후 빈 행 인덱스 반환. 내부에서 작성자/잠금 설정.
    Private Function MakeEmptyRowBelow(r As Integer) As Integer
        Dim sv = Spread.ActiveSheet
        ' A row below 1 is clamped, so the new row lands at index 1. Columns 0 to COL_DAMDANG are
        ' cleared. The null Tag means the row has no serverMine key, so it counts as unconfirmed.
        ' Ownership is set to myId and myName, so the right-click menu treats the row as the
        ' user's own.
        If r < 1 Then r = 0
        Dim nr As Integer = r + 1
        Try
            sv.AddRows(nr, 1)
        Catch
            Return -1
        End Try
        sv.Rows(nr).Height = 36
        For c As Integer = 0 To COL_DAMDANG
            Try : sv.Cells(nr, c).Value = Nothing : Catch : End Try
        Next
        sv.Rows(nr).Tag = Nothing
        sv.Cells(nr, 4).Value = myId : sv.Cells(nr, COL_DAMDANG).Value = myName
        '시수: 자동계산 셀 — 잠금 (수정 불가).
        sv.Cells(nr, COL_SISU).Locked = True
        sv.Cells(nr, COL_SISU).BackColor = System.Drawing.Color.FromArgb(255, 255, 230)
        Return nr
    End Function

    ' 내 행들만 날짜순으로 재배열 (날짜 빈 행은 맨 뒤). 비-내행은 그대로.
    ' 그리드 셀 재작성 대신 (날짜키, 컬럼스냅샷, Tag)을 정렬 후 내 행 위치에 재배치.
    Private Sub SortMineByDate()
        ' Only the user's non-blank rows are collected; other rows keep their place. With fewer
        ' than two, nothing is sorted.
        Dim sv = Spread.ActiveSheet
        Dim myRows As New List(Of Integer)
        For r As Integer = 1 To sv.RowCount - 1
            If CellText(sv, r, 4) <> myId Then Continue For
            If CellText(sv, r, 7) = "" AndAlso CellText(sv, r, 2) = "" Then Continue For
            myRows.Add(r)
        Next
        If myRows.Count < 2 Then Return
        '내 행 스냅샷 수집 후 날짜순 정렬
        Dim snap = New List(Of Tuple(Of String, String(), Object))
        For Each r As Integer In myRows
            Dim v(TOTAL_COLS - 1) As String
            For c As Integer = 0 To COL_DAMDANG : v(c) = CellText(sv, r, c) : Next
            ' The sort key is the NormDate string. A blank date becomes "99999999", so it sorts
            ' after every 8-digit date.
            Dim k As String = NormDate(CellText(sv, r, 2))
            If k = "" Then k = "99999999"
            snap.Add(Tuple.Create(k, v, sv.Rows(r).Tag))
        Next
        snap.Sort(Function(a, b) String.Compare(a.Item1, b.Item1))
        '내 행 위치 i에 정렬된 i번째 행 적용 (콤보 먼저 후 값)
        For i As Integer = 0 To myRows.Count - 1
            Dim r As Integer = myRows(i), s = snap(i)
            ' The combos are rebuilt from the snapshot's grade (index 5) and subject (index 8)
            ' before values go in, so that the 반 and 과목 values match the lists.
            Apply반Combo(sv, r, GradeInt(s.Item2(5)))
            Apply과목Combo(sv, r, GradeInt(s.Item2(5)), s.Item2(8))
            For c As Integer = 0 To COL_DAMDANG
                If c = 0 OrElse c = 1 Then Continue For
                Try : sv.Cells(r, c).Value = s.Item2(c) : Catch : End Try
            Next
            sv.Rows(r).Tag = s.Item3
        Next
        RenumberAndLock() : UpdateInfo() : RefreshShareUI()
    End Sub


    Private Sub Notify(text As String, title As String)
        ' When suppressMsgBox is set, messages go to bigyo_save_test.log instead of a dialog. Line
        ' breaks become " / ", and file errors are ignored.
        If suppressMsgBox Then
            Try
                IO.File.AppendAllText(IO.Path.Combine(AppSettings.GetBasePath(), "bigyo_save_test.log"), "[" & title & "] " & text.Replace(vbCrLf, " / ") & Environment.NewLine)
            Catch
            End Try
        Else
            EduMsg.Show(text, title, MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    Private Sub MarkLoad(stepName As String)
        Try
            ' Stores the time since the previous mark. Marks taken at 120 ms and 450 ms give the
            ' second step "=330ms".
            Dim now As Long = loadSw.ElapsedMilliseconds
            loadMarks.Add(stepName & "=" & (now - lastMarkMs) & "ms")
            lastMarkMs = now
        Catch : End Try
    End Sub
    Private Sub FlushLoadLog()
        Try
            Dim total As Long = loadSw.ElapsedMilliseconds
            ' Writes one line with the time, machine name, every mark and the total elapsed time
            ' since construction.
            Dim line As String = Date.Now.ToString("yyyy-MM-dd HH:mm:ss") & " [" & Environment.MachineName & "] " & String.Join(" ", loadMarks) & " | 총 " & total & "ms"
            IO.File.AppendAllText(IO.Path.Combine(Application.StartupPath, "bigyoload.log"), line & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch : End Try
    End Sub


    Public Sub 행사로이동(eventName As String, Optional ymd As String = "")
        ' Blank names are ignored. BeginInvoke queues the search on the UI thread so it runs after
        ' the current message. An exception, such as one raised before the window handle exists,
        ' is swallowed.
        If String.IsNullOrWhiteSpace(eventName) Then Return
        Try
            BeginInvoke(New UiCallback(Sub()
                                           Dim nav As New EventNavContext(Nothing) With {.SearchText = eventName, .SearchCode = ymd, .Form = Me}
                                           nav.FindAndSelectRow()
                                       End Sub))
        Catch : End Try
    End Sub

    Private Sub LoadClassConfig()
        ' classByGrade is cleared first, so a failed load leaves it empty and the combos fall back
        ' to default class lists.
        classByGrade.Clear()
        Dim city As String = AppSettings.gCity
        Dim school As String = FixSchool(AppSettings.gSchool)
        ' Loading is skipped when city or school is empty, or when FixSchool returns exactly
        ' "초등학교".
        If city <> "" AndAlso school <> "" AndAlso school <> "초등학교" Then
            If EduApiClient.UseServerApi() Then
                Dim rows = EduApiClient.GradeClassLoad(city, school)
                ' A non-null API result ends the load, even if it is empty. A null result falls
                ' through to the database query.
                If rows IsNot Nothing Then
                    For Each row As Dictionary(Of String, String) In rows
                        Dim g As Integer = GradeInt(row("grade"))
                        Dim cls As String = row("class").Trim()
                        ' Only grades 1 to 6 with a non-blank class are kept, and duplicate
                        ' classes within a grade are skipped.
                        If g >= 1 AndAlso g <= 6 AndAlso cls <> "" Then
                            If Not classByGrade.ContainsKey(g) Then classByGrade(g) = New List(Of String)()
                            If Not classByGrade(g).Contains(cls) Then classByGrade(g).Add(cls)
                        End If
                    Next
                    Return
                End If
            End If
            Dim db As MariaDB = Nothing
            Try
                db = New MariaDB()
                db.DBConnect = WebConn
                If db.Connect() Then
                    ' City and school pass through EscSql before they are formatted into the query
                    ' text.
                    Dim q As String = String.Format("SELECT grade, class FROM g5_grade_class_info WHERE area='{0}' AND school_name='{1}' ORDER BY grade, sort", EscSql(city), EscSql(school))
                    db.Close()
                    If db.ExecuteRead(q) Then
                        While db.ReadNext()
                            Dim g As Integer = GradeInt(SafeRead(db, 0))
                            Dim cls As String = SafeRead(db, 1).Trim()
                            If g >= 1 AndAlso g <= 6 AndAlso cls <> "" Then
                                If Not classByGrade.ContainsKey(g) Then classByGrade(g) = New List(Of String)()
                                If Not classByGrade(g).Contains(cls) Then classByGrade(g).Add(cls)
                            End If
                        End While
                    End If
                    db.Exit()
                End If
            Catch ex As Exception
                ' db may still be Nothing if its constructor threw, so a failing Exit is swallowed
                ' as well.
                Try
                    db.Exit()
                Catch
                End Try
            End Try
        End If
    End Sub

    Private Sub Apply반Combo(s As SheetView, r As Integer, gradeInt As Integer)
        Dim items As New List(Of String)()
        ' Uses the grade's loaded classes when there are any; otherwise it uses "1반" to "8반". "전반"
        ' is always last, so an unknown grade gives nine items.
        If gradeInt >= 1 AndAlso classByGrade.ContainsKey(gradeInt) AndAlso classByGrade(gradeInt).Count > 0 Then
            items.AddRange(classByGrade(gradeInt))
        Else
            For i As Integer = 1 To 8
                items.Add(i & "반")
            Next
        End If
        items.Add("전반")
        Dim ct As New ComboBoxCellType()
        ct.Items = items.ToArray()
        ' Non-editable, so the cell accepts only listed values.
        ct.Editable = False
        s.Cells(r, 6).CellType = ct
    End Sub

    Private ReadOnly Property 창체과목 As String()
        Get
            ' gChangcheSplit selects either three separate 창체 entries or a single one.
            If AppSettings.gChangcheSplit Then
                Return New String() {"창체(자)", "창체(동)", "창체(진)"}
            Else
                Return New String() {"창체"}
            End If
        End Get
    End Property

    Private Function 과목목록(gradeInt As Integer) As String()
        If gradeInt >= 1 Then
            Return SubjectCatalog.적용과목목록(gradeInt, True, False)
        Else
            ' With no grade, a blank first entry is followed by every 창체 item and thirteen fixed
            ' subjects: 15 items without the split, 17 with it.
            Dim lst As New List(Of String) From {""}
            lst.AddRange(창체과목)
            lst.AddRange(New String() {"국어", "사회", "도덕", "수학", "과학", "실과", "체육", "음악", "미술", "영어", "통합(바)", "통합(슬)", "통합(즐)"})
            Return lst.ToArray()
        End If
    End Function

    Private Sub Apply과목Combo(s As SheetView, r As Integer, gradeInt As Integer, Optional keepValue As String = "")
        Dim items As New List(Of String)(과목목록(gradeInt))
        ' With no keepValue, the cell's current subject is kept instead.
        Dim keep As String = If(keepValue, "").Trim()
        If keep = "" Then keep = CellText(s, r, 8)
        ' A subject counts as extra when the grade's list lacks it but the no-grade list has it.
        ' It is inserted at index 1 and, when a grade is set, shown in red.
        Dim isExtra As Boolean = keep <> "" AndAlso Not items.Contains(keep) AndAlso Array.IndexOf(과목목록(0), keep) >= 0
        If isExtra Then items.Insert(1, keep)
        Dim ct As New ComboBoxCellType()
        ct.Items = items.ToArray()
        ct.Editable = False
        ct.MaxDrop = 18
        s.Cells(r, 8).CellType = ct
        Try
            If isExtra AndAlso gradeInt >= 1 Then
                s.Cells(r, 8).BackColor = Color.FromArgb(255, 224, 224)
                s.Cells(r, 8).ForeColor = Color.FromArgb(190, 30, 30)
            Else
                s.Cells(r, 8).BackColor = Color.Empty
                s.Cells(r, 8).ForeColor = Color.Empty
            End If
        Catch
        End Try
    End Sub

End Class
End Namespace
