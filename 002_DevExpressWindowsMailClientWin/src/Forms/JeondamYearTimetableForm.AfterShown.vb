Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

#Region "Shown 뒤에 돌리는 일(시연·점검)"

    ''' <summary>
    ''' BeginInvoke posts the call to the form's message queue, so the run starts on the UI thread
    ''' only after the current event handler, and anything queued ahead of it, has returned.
    ''' </summary>
    Private Sub QueueJeondamAiSisuFit(sender As Object, e As EventArgs)
        BeginInvoke(New MethodInvoker(AddressOf RunJeondamAiSisuFit))
    End Sub

    Private Sub QueueBasicTimetableAiChain(sender As Object, e As EventArgs)
        BeginInvoke(New MethodInvoker(AddressOf Run전담기본시간표AI연쇄))
    End Sub

    Private Sub QueueHealthCheck(sender As Object, e As EventArgs)
        BeginInvoke(New MethodInvoker(AddressOf RunJ건강진단))
    End Sub

    Private Sub QueueWordFix(sender As Object, e As EventArgs)
        BeginInvoke(New MethodInvoker(AddressOf RunJ말로고치기))
    End Sub

    Private Sub QueueFocusInitialWeek(sender As Object, e As EventArgs)
        BeginInvoke(New MethodInvoker(AddressOf FocusInitialWeek))
    End Sub

    ''' <summary>화면이 뜬 뒤 시수창을 띠 위에 맞추고, 시험 실행(EASYEDU_TESTRUN=1)이면 시수창 사진을 남긴다.</summary>
    Private Sub QueueSisuLayoutAndTests(sender As Object, e As EventArgs)
        ' Positioning and syncing share one Try, so a throw in PositionSisuOverBand also skips
        ' SyncBandToSisu. The capture sits in its own Try, so it still runs after a failed layout.
        ' Only the exact value "1" turns it on; an unset variable reads as Nothing and does not
        ' match.
        BeginInvoke(New MethodInvoker(Sub()
                                          Try : PositionSisuOverBand() : SyncBandToSisu() : Catch : End Try
                                          If Environment.GetEnvironmentVariable("EASYEDU_TESTRUN") = "1" Then
                                              Try : CaptureSisuShots() : Catch : End Try
                                          End If
                                      End Sub))
    End Sub

    Private Sub StartTimer3000Check(sender As Object, e As EventArgs)
        ' Each call builds a fresh state object, and its Tick handler is bound to that object. The
        ' Tick event is the Windows Forms timer's, so the check runs on the UI thread, first
        ' firing 3000 ms after Start.
        Dim st As New ThreeSecondCheckState(Nothing) With {._timetableForm = Me, ._delayTimer = New Timer With {.Interval = 3000}}
        AddHandler st._delayTimer.Tick, AddressOf st.OnDelayElapsed
        st._delayTimer.Start()
    End Sub

    Private Sub StartTimer4000Check(sender As Object, e As EventArgs)
        Dim st As New FocusProbeRunner(Nothing) With {._timetableForm = Me, ._probeTimer = New Timer With {.Interval = 4000}}
        AddHandler st._probeTimer.Tick, AddressOf st.OnProbeTimerTick
        st._probeTimer.Start()
    End Sub

    Private Sub StartTimer4000Follow(sender As Object, e As EventArgs)
        Dim st As New ClipboardProbeRunner(Nothing) With {._timetableForm = Me, ._clipboardTimer = New Timer With {.Interval = 4000}}
        AddHandler st._clipboardTimer.Tick, AddressOf st.OnClipboardTimerTick
        st._clipboardTimer.Start()
    End Sub

    Private Sub StartTimer3500Check(sender As Object, e As EventArgs)
        Dim st As New TeacherComboProbe(Nothing) With {._timetableForm = Me, ._teacherTimer = New Timer With {.Interval = 3500}}
        AddHandler st._teacherTimer.Tick, AddressOf st.OnTeacherTimerTick
        st._teacherTimer.Start()
    End Sub

    ''' <summary>
    ''' 화면이 뜬 뒤 시트의 자동 클립보드를 다시 끄고(칸 복사는 우리 복사·붙이기만), 2.5초마다 시수창이 살아 있는지 살핀다.
    ''' </summary>
    Private Sub StartTimer2500ClipboardOff(sender As Object, e As EventArgs)
        ' This sits in its own Try, so a failure here still lets the watch timer start.
        Try : SpreadView.AutoClipboard = False : Catch : End Try
        Dim st As New SisuFormWatch(Nothing) With {.Owner = Me, .WatchTimer = New Timer With {.Interval = 2500}}
        AddHandler st.WatchTimer.Tick, AddressOf st.OnStartTimerTick
        st.WatchTimer.Start()
    End Sub

    ''' <summary>격리 창(EASYEDU_JEONDAM_SAFE=1)으로 열었을 때 — 안전 검사를 돌려 기록한다.</summary>
    Private Sub OpenSafeSandbox()
        RunJeondamSafeCheck()
    End Sub

    ''' <summary>EASYEDU_RESTOREVIEW=1 — 다시 열 때 저장본 복원 화면으로 들어간다.</summary>
    Private Sub TryRestoreSavedView()
        Try : EnterRestoreView() : Catch : End Try
    End Sub

#End Region

#Region "시수창 자리"

    Private Sub AlignSisuWithBand(sender As Object, e As EventArgs)
        Try : PositionSisuOverBand() : SyncBandToSisu() : Catch : End Try
    End Sub

    Private Sub RefreshSisuPosition(sender As Object, e As EventArgs)
        Try : PositionSisuOverBand() : Catch : End Try
    End Sub

#End Region

#Region "칸 편집 메뉴 · 고정 해제 · 비고 · 한글"

    Private Sub CopyCells()
        셀복사()
    End Sub

    ''' <summary>
    ''' The copy must come before the clear, or the clipboard would receive the already emptied
    ''' cells.
    ''' </summary>
    Private Sub CutCells()
        셀복사()
        셀지우기()
    End Sub

    Private Sub PasteCells()
        셀붙이기()
    End Sub

    ''' <summary>고정시간 칸 하나를 풀어 준다 — 그 학년·학기·날짜·교시의 교과고정시간 줄을 지우고 칸을 보통 칸으로.</summary>
    Private Sub UnFixCell(row As Integer, col As Integer)
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim sh As SheetView = SpreadView.ActiveSheet
        Dim di As CellDateInfo = GetDateFromCell(row, col)
        If di Is Nothing Then Return
        Dim abbr As String = "", grade As Integer = 0, ban As Integer = 0
        ' ParseJeondamKey fills abbr, grade and ban by reference. When the cell text has no
        ' readable grade, grade stays 0 and the form's selectedGrade is used instead.
        ParseJeondamKey(SafeGetText(sh, row, col).Trim(), abbr, grade, ban)
        If grade <= 0 Then grade = selectedGrade
        Dim d As Date
        ' The semester comes from the month. Months 3 to 7 give "1학기", and months 1, 2 and 8 to 12
        ' give "2학기", so month 9 maps to "2학기". A DateStr that fails to parse falls to "1학기".
        Dim 학기 As String = If(Date.TryParse(di.DateStr, d) AndAlso (d.Month < 3 OrElse d.Month > 7), "2학기", "1학기")
        Try
            ' If the delete throws, the message is shown and the method returns before any cell is
            ' restyled, so the screen still shows the fixed cell.
            EasyEduDb.Delete교과고정시간(grade, 학기, AppSettings.gYear, di.DateStr, di.Period, -1)
        Catch ex As Exception
            EduMsg.Show("고정 해제 오류: " & ex.Message, "고정 해제", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End Try
        ' With its Tag cleared, the cell counts as an ordinary movable cell for JAiFit보통칸 and the
        ' fit planner.
        sh.Cells(row, col).Tag = Nothing
        sh.Cells(row, col).Locked = False
        sh.Cells(row, col).ForeColor = AppSettings.ClrNormalFg
        sh.Cells(row, col).BackColor = Color.White
        sh.Cells(row, col).Font = New Font("맑은 고딕", 10.0F, FontStyle.Regular)
        ' The hour totals are recomputed after the cell changes, and any failure there is ignored.
        Try : UpdateWeeklyHours() : UpdateHoursSummary() : Catch : End Try
    End Sub

    ''' <summary>비고란을 공휴일·학년행사 자료로 다시 채운다(비고 머리 칸 클릭).</summary>
    Private Sub RefillBigo()
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
        Dim sh As SheetView = SpreadView.ActiveSheet
        ' If the sheet has too few columns to hold the note column, nothing is changed.
        If COL_BIGO >= sh.ColumnCount Then Return
        ' The previous isLoading value is restored in Finally rather than forced to False, so an
        ' outer load already in progress keeps its flag even if something here throws.
        Dim wasLoading As Boolean = isLoading
        isLoading = True
        Try
            ' Rows 0 and 1 are skipped, as in the other sheet scans. Rows whose column-0 Tag marks
            ' a summary or a semester separator keep their note cell.
            For r As Integer = 2 To sh.RowCount - 1
                Dim rt As String = If(sh.Cells(r, 0).Tag, "").ToString()
                If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
                sh.Cells(r, COL_BIGO).Value = ""
            Next
            LoadEventsFromDb()
            Try : Apply비교과Cells(sh) : Catch : End Try
            ApplyCellStyles()
        Finally
            isLoading = wasLoading
        End Try
        ' isDirty is set only when the refill finishes; an exception leaves through Finally before
        ' reaching this line.
        isDirty = True
    End Sub

    ''' <summary>한글 출력(출력 허브를 못 열 때) — 지금 보는 학기로 전담 연간시간표를 한글로 만든다.</summary>
    Private Sub ExportToHwp()
        Try
            ' hakki is the semester currently shown, so the export follows whatever semester the
            ' user is viewing.
            ExportHwpForTest(hakki)
        Catch ex As Exception
            EduMsg.Show("HWP 출력 중 오류: " & ex.Message, "전담 연간시간표 한글변환", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' [전체 시간표에 등록] 뒷일(작업 스레드): 전담 연간시간표를 학교 공유로 올리고, 시간표 그림을
    ''' 한글출력자료 폴더에 남긴 뒤 단추와 안내줄을 되돌린다.
    ''' </summary>
    Private Sub BuildAllOwnTimetableImages(teacher As String, grade As Integer, ban As Integer, year As String,
                                           ByRef ok As Boolean, ByRef msg As String)
        ' This runs off the UI thread. ok and msg are returned by reference, and msg first holds
        ' the text returned by the web upload.
        ok = False : msg = ""
        Try
            msg = Services.EasyEduWebApi.Save전담연간ToWeb(False)
            Dim folder As String = Path.Combine(GetBasePath(), "한글출력자료")
            Directory.CreateDirectory(folder)
            ' A Nothing teacher name puts "전담" into the file name.
            Dim png As String = Path.Combine(folder, String.Format("전담연간시간표_{0}_{1}.png", If(teacher, "전담"), year))
            ' Invoke is synchronous, so drawing the control happens on the UI thread and this
            ' worker waits until the PNG is written. Only then is ok set. Math.Max(1, …) keeps the
            ' Bitmap constructor from receiving a zero width or height, which it rejects.
            Invoke(New MethodInvoker(Sub()
                                         Using bmp As New Bitmap(Math.Max(1, SpreadView.Width), Math.Max(1, SpreadView.Height))
                                             SpreadView.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
                                             bmp.Save(png, System.Drawing.Imaging.ImageFormat.Png)
                                         End Using
                                     End Sub))
            ok = True
        Catch ex As Exception
            ' A failure in either the upload or the image replaces the upload message, and ok
            ' stays False.
            msg = "등록 오류: " & ex.Message
        End Try
        ' The message is copied to a local because a lambda cannot capture ByRef parameters.
        Dim 결과 As String = msg
        Try
            ' A closed form or a form without a handle cannot take BeginInvoke. The surrounding
            ' Try also covers the form closing between this check and the call.
            If IsDisposed OrElse Not IsHandleCreated Then Return
            BeginInvoke(New MethodInvoker(Sub()
                                              btnWebSave.Enabled = True
                                              infoLabel.Text = If(결과, "")
                                          End Sub))
        Catch
        End Try
    End Sub

#End Region

#Region "행사 수정 창 — 다시 읽기와 화면 자리"

    ''' <summary>적용과목 → 관련 창체 영역(행사 수정 창에서 영역을 절로 고른다).</summary>
    Private Shared ReadOnly gSubjectToArea As New Dictionary(Of String, String) From {
        {"자율", "자율"}, {"동아리", "동아리"}, {"봉사", "동아리"}, {"진로", "진로"}}

    ''' <summary>
    ''' This holds the (row, column) of the active cell from SaveState, or Nothing when that read
    ''' failed.
    ''' </summary>
    Private _저장자리 As Tuple(Of Integer, Integer) = Nothing

    ''' <summary>다시 읽기 전의 고른 칸 자리를 적어 둔다.</summary>
    Private Sub SaveState()
        Try
            Dim sh = SpreadView.ActiveSheet
            _저장자리 = Tuple.Create(sh.ActiveRowIndex, sh.ActiveColumnIndex)
        Catch
            _저장자리 = Nothing
        End Try
    End Sub

    Private Sub ApplySavedState()
        If _저장자리 Is Nothing Then Return
        Try
            Dim sh = SpreadView.ActiveSheet
            ' The position is restored only if it still falls inside the reloaded sheet. ShowRow
            ' then scrolls viewport 0 so that row sits in the middle.
            If _저장자리.Item1 < sh.RowCount AndAlso _저장자리.Item2 < sh.ColumnCount Then
                sh.SetActiveCell(_저장자리.Item1, _저장자리.Item2)
                SpreadView.ShowRow(0, _저장자리.Item1, VerticalPosition.Center)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>행사를 고친 뒤 그 학기 표를 다시 읽는다(전담 표는 모든 학년 칸을 함께 보인다).</summary>
    Private Sub LoadGradeTimetable(grade As Integer, sem As String)
        ' An empty sem keeps the semester currently shown.
        If Not String.IsNullOrEmpty(sem) Then hakki = sem
        LoadData()
    End Sub

    ''' <summary>알림 창을 이 창의 글꼴·주인으로 맞춘다.</summary>
    Private Sub _addDlg(dlg As 글꼴QuDialog)
        dlg.Font = Me.Font
    End Sub

#End Region

#Region "인공지능 시수맞춤 — 학반별 학기 키"

    ''' <summary>칸 글자 → 시수 키("국4-3"). 학년·반을 읽을 수 있으면 표준 꼴로 다시 쓴다.</summary>
    Friend Function JAiFitKey(v As String) As String
        ' Only the first line of multi-line text is used, so "국4-3" followed by a newline and more
        ' text yields "국4-3".
        Dim t As String = If(v, "").Trim()
        Dim nl As Integer = t.IndexOfAny(New Char() {ChrW(10), ChrW(13)})
        If nl >= 0 Then t = t.Substring(0, nl).Trim()
        Dim abbr As String = "", g As Integer = 0, b As Integer = 0
        ParseJeondamKey(t, abbr, g, b)
        ' Text whose grade or abbreviation cannot be read is returned trimmed but otherwise
        ' unchanged. Readable text is rebuilt by FormatCellText, so differently written forms of
        ' the same class collapse into one key.
        If g <= 0 OrElse abbr = "" Then Return t
        Return FormatCellText(abbr, g, b)
    End Function

    ''' <summary>학기를 붙인 키: "1|국4-3".</summary>
    Friend Function JAiFitSemKey(key As String, sem As Integer) As String
        ' For example, key "국4-3" with sem 1 gives "1|국4-3".
        Return sem & "|" & key
    End Function

    ''' <summary>"2|국4-3" → "국4-3", sem=2. 학기가 붙지 않은 글은 그대로(sem=0).</summary>
    Friend Function JAiFitSemKeySplit(text As String, ByRef sem As Integer) As String
        Dim t As String = If(text, "").Trim()
        sem = 0
        ' A prefix is split only when it is a single digit followed by "|" and at least one more
        ' character. "2|국4-3" gives sem 2 and "국4-3". "1|" alone, and "12|x" where the second
        ' character is not "|", come back unchanged with sem 0.
        If t.Length > 2 AndAlso t(1) = "|"c AndAlso Char.IsDigit(t(0)) Then
            sem = CInt(AscW(t(0)) - AscW("0"c))
            Return t.Substring(2)
        End If
        Return t
    End Function

    ''' <summary>움직일 수 있는 보통 칸인가(공휴일·방학·행사·고정·비교과·합계 칸, 여러 학반 칸은 아님).</summary>
    Private Function JAiFit보통칸(sh As SheetView, r As Integer, c As Integer) As Boolean
        Dim tg As String = If(sh.Cells(r, c).Tag, "").ToString()
        ' Only an empty Tag or "normal" qualifies; any other Tag marks a special cell. Text with a
        ' line break means the cell holds more than one class.
        If tg <> "" AndAlso tg <> "normal" Then Return False
        Dim t As String = SafeGetText(sh, r, c)
        Return t.IndexOfAny(New Char() {ChrW(10), ChrW(13)}) < 0
    End Function

    Private Function JAiFit수업글자(t As String) As Boolean
        If t = "" Then Return False
        Dim abbr As String = GetAbbrFromKey(t)
        ' These four abbreviations are rejected even if validSubjects lists them. Otherwise a
        ' match on either the abbreviation or the whole text counts.
        If abbr = "휴" OrElse abbr = "대" OrElse abbr = "행" OrElse abbr = "재" Then Return False
        Return validSubjects.Contains(abbr) OrElse validSubjects.Contains(t)
    End Function

    ''' <summary>학기 키별 시수(보통 칸만). total에 센 칸 수를 담는다.</summary>
    Private Function JAiFit학기별집계(sh As SheetView, ByRef total As Integer) As Dictionary(Of String, Integer)
        Dim result As New Dictionary(Of String, Integer)
        total = 0
        If sh Is Nothing Then Return result
        Dim flags As Boolean() = BuildRowSemesterFlags(sh)
        For r As Integer = 2 To sh.RowCount - 1
            Dim rt As String = If(sh.Cells(r, 0).Tag, "").ToString()
            If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
            ' A True flag for the row means semester 2. Rows past the end of the flag array count
            ' as semester 1.
            Dim sem As Integer = If(r < flags.Length AndAlso flags(r), 2, 1)
            ' Columns 8 to 67 are scanned, capped at the last column. Unlike
            ' BuildJeondamAiFitPlan, hidden rows and columns are counted here.
            For c As Integer = 8 To Math.Min(67, sh.ColumnCount - 1)
                If Not JAiFit보통칸(sh, r, c) Then Continue For
                Dim t As String = SafeGetText(sh, r, c).Trim()
                If Not JAiFit수업글자(t) Then Continue For
                Dim k As String = JAiFitSemKey(JAiFitKey(t), sem)
                result(k) = If(result.ContainsKey(k), result(k), 0) + 1
                total += 1
            Next
        Next
        Return result
    End Function

    ''' <summary>
    ''' 학반별 학기 시수를 기준에 맞추는 이동 계획.
    ''' 남는 키는 그 학기 끝 주·끝 교시부터 비우고, 모자란 키는 그 학반이 빠진 주의 빈칸부터
    ''' (하루 한도·겹침·말 약속을 지켜) 채운다. 말로 비우라고 한 자리는 먼저 비운다.
    ''' slots 한 칸 = {행, 열, 요일, 교시(0부터), 학기}, work = "행,열" → 글자.
    ''' </summary>
    Private Function BuildJeondamAiFitPlan(ByRef kijun As Dictionary(Of String, Integer),
                                           ByRef assigned As Dictionary(Of String, Integer),
                                           ByRef projected As Dictionary(Of String, Integer),
                                           ByRef unresolved As List(Of String),
                                           Optional ByRef outSlots As List(Of Integer()) = Nothing,
                                           Optional ByRef outWork As Dictionary(Of String, String) = Nothing) As List(Of AiFitMove)
        Dim plan As New List(Of AiFitMove)
        kijun = New Dictionary(Of String, Integer)
        assigned = New Dictionary(Of String, Integer)
        projected = New Dictionary(Of String, Integer)
        unresolved = New List(Of String)
        Dim slots As New List(Of Integer())
        Dim work As New Dictionary(Of String, String)
        ' The caller's outSlots and outWork are these very objects. Because 기록 writes each move
        ' into work, the caller receives work with the rule plan already applied, which
        ' RequestJeondamAiFitAssist then builds on.
        outSlots = slots : outWork = work
        ' With no sheet, the plan and all four outputs come back empty.
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return plan
        Dim sh As SheetView = SpreadView.ActiveSheet
        Dim flags As Boolean() = BuildRowSemesterFlags(sh)
        Dim keys As New HashSet(Of String)
        For r As Integer = 2 To sh.RowCount - 1
            Dim rt As String = If(sh.Cells(r, 0).Tag, "").ToString()
            If rt = "summary" OrElse rt = "sem2_separator" OrElse Not sh.Rows(r).Visible Then Continue For
            Dim sem As Integer = If(r < flags.Length AndAlso flags(r), 2, 1)
            ' Each row has five days of ten periods, starting at column dayCols(d). Hidden or
            ' out-of-range columns, and hidden rows, never become slots.
            For d As Integer = 0 To 4
                For p As Integer = 0 To 9
                    Dim c As Integer = dayCols(d) + p
                    If c >= sh.ColumnCount OrElse Not sh.Columns(c).Visible Then Continue For
                    If Not JAiFit보통칸(sh, r, c) Then Continue For
                    Dim t As String = SafeGetText(sh, r, c).Trim()
                    ' Empty ordinary cells stay in the list as places to fill. Cells holding
                    ' non-lesson text are dropped.
                    If t <> "" AndAlso Not JAiFit수업글자(t) Then Continue For
                    slots.Add(New Integer() {r, c, d, p, sem})
                    work(r & "," & c) = t
                    ' Keys are gathered without a semester, so each one is looked up for both
                    ' semesters below.
                    If t <> "" Then keys.Add(JAiFitKey(t))
                Next
            Next
        Next
        For Each sl In slots
            Dim t As String = work(sl(0) & "," & sl(1))
            If t = "" Then Continue For
            Dim sk As String = JAiFitSemKey(JAiFitKey(t), sl(4))
            assigned(sk) = If(assigned.ContainsKey(sk), assigned(sk), 0) + 1
        Next
        For Each k In keys
            For sem As Integer = 1 To 2
                Dim h As Integer = GetKijunHoursByKeyAndSemester(k, sem)
                ' Only targets above zero are kept, so a key with no positive target is absent
                ' from kijun.
                If h > 0 Then kijun(JAiFitSemKey(k, sem)) = h
            Next
        Next
        Dim diff As New Dictionary(Of String, Integer)
        For Each sk In kijun.Keys.Union(assigned.Keys)
            Dim 둔 As Integer = If(assigned.ContainsKey(sk), assigned(sk), 0)
            ' A key with no target takes its own placed count as the target, so it never gets a
            ' diff and steps ② and ③ leave it alone. With 4 placed against a target of 2, the diff
            ' is +2.
            Dim 기준 As Integer = If(kijun.ContainsKey(sk), kijun(sk), 둔)
            If 둔 <> 기준 Then diff(sk) = 둔 - 기준
        Next

        ' 기록 appends the move with a one-based period and writes the new text into work, so every
        ' later step sees the cells as already changed.
        Dim 기록 = Sub(sl As Integer(), 전 As String, 후 As String, 까닭 As String)
                     plan.Add(New AiFitMove With {.Row = sl(0), .Col = sl(1), .Week = JAiFitWeekLabel(sh, sl(0)), .DayName = JAiFitDayNames(sl(2)),
                                                  .Period = sl(3) + 1, .Before = 전, .After = 후, .Why = 까닭})
                     work(sl(0) & "," & sl(1)) = 후
                 End Sub

        ' ① 말로 비우라고 한 자리 — 시수가 남든 모자라든 먼저 비운다.
        For Each sl In slots
            Dim t As String = work(sl(0) & "," & sl(1))
            If t = "" Then Continue For
            Dim k As String = JAiFitKey(t)
            ' J말이막나 blocks hands-off days, spots to clear, and the subject's forbidden periods. A
            ' key that had no diff drops to -1 here, so step ③ tries to place that hour somewhere
            ' else.
            If Not J말이막나(sl(2), sl(3) + 1, k) Then Continue For
            기록(sl, t, "", "말씀하신 대로 " & JAiFitDayNames(sl(2)) & " " & (sl(3) + 1) & "교시를 비웁니다")
            Dim sk As String = JAiFitSemKey(k, sl(4))
            diff(sk) = If(diff.ContainsKey(sk), diff(sk), 0) - 1
        Next

        ' ② 남는 키 — 학기말(아래 줄)·끝 교시부터 비운다.
        Dim 뒤부터 = slots.OrderByDescending(Function(s) s(0)).ThenByDescending(Function(s) s(3)).ToList()
        ' The keys are copied to a list because diff values change inside the loop.
        For Each sk In diff.Keys.ToList()
            If diff(sk) <= 0 Then Continue For
            Dim sem As Integer = 0
            Dim k As String = JAiFitSemKeySplit(sk, sem)
            For Each sl In 뒤부터
                If diff(sk) <= 0 Then Exit For
                ' Only cells in the key's own semester that still hold that exact key are cleared.
                If sl(4) <> sem OrElse work(sl(0) & "," & sl(1)) = "" OrElse JAiFitKey(work(sl(0) & "," & sl(1))) <> k Then Continue For
                기록(sl, work(sl(0) & "," & sl(1)), "", k & "이(가) " & sem & "학기 기준보다 많아 학기말부터 비웁니다")
                diff(sk) -= 1
            Next
        Next

        ' ③ 모자란 키 — 그 학반이 없는 주의 빈칸부터, 앞 교시부터 채운다.
        Dim 한도 As Integer = Math.Max(1, _jaiDayLimit)
        For Each sk In diff.Keys.ToList()
            If diff(sk) >= 0 Then Continue For
            Dim sem As Integer = 0
            Dim k As String = JAiFitSemKeySplit(sk, sem)
            ' These are the rows, meaning weeks, where this key already appears anywhere.
            Dim 있는줄 As New HashSet(Of Integer)(slots.Where(Function(s) work(s(0) & "," & s(1)) <> "" AndAlso JAiFitKey(work(s(0) & "," & s(1))) = k).Select(Function(s) s(0)))
            ' Empty slots of the same semester are ordered so that weeks without this key come
            ' first. Next come the subject's preferred days, then earlier weeks and earlier
            ' periods.
            Dim 빈칸들 = slots.Where(Function(s) s(4) = sem AndAlso work(s(0) & "," & s(1)) = "") _
                              .OrderBy(Function(s) If(있는줄.Contains(s(0)), 1, 0)) _
                              .ThenBy(Function(s) If(J말선호요일인가(s(2), k), 0, 1)) _
                              .ThenBy(Function(s) s(0)).ThenBy(Function(s) s(3)).ToList()
            Dim 막힌수 As Integer = 0
            For Each sl In 빈칸들
                If diff(sk) >= 0 Then Exit For
                If work(sl(0) & "," & sl(1)) <> "" Then Continue For
                ' A slot is skipped if the key already fills the day limit in that row, if a
                ' spoken constraint forbids it, or if J겹침막나 reports a clash. The skip is counted
                ' for the unresolved note.
                If JAiFitDayCount(work, sl(0), sl(2), k) >= 한도 OrElse J말이막나(sl(2), sl(3) + 1, k) OrElse J겹침막나(sl(2), sl(3) + 1, k, sem) Then
                    막힌수 += 1
                    Continue For
                End If
                기록(sl, "", k, k & "이(가) " & sem & "학기 기준보다 모자라 빈 " & JAiFitDayNames(sl(2)) & " " & (sl(3) + 1) & "교시에 채웁니다")
                diff(sk) += 1
            Next
            If diff(sk) < 0 Then unresolved.Add(sk & " " & (-diff(sk)) & "시간 모자람 — 넣을 빈칸 없음" & If(막힌수 > 0, " (하루 한도·겹침·말 약속으로 막힌 칸 " & 막힌수 & ")", ""))
        Next
        For Each sk In diff.Keys
            If diff(sk) > 0 Then unresolved.Add(sk & " " & diff(sk) & "시간 남음 — 비울 칸 없음")
        Next

        ' projected starts from the counts before any move and then replays each planned move. The
        ' semester comes from row flags, the same way the slots got theirs.
        For Each kv In assigned : projected(kv.Key) = kv.Value : Next
        For Each mv In plan
            Dim sem As Integer = If(mv.Row < flags.Length AndAlso flags(mv.Row), 2, 1)
            If mv.Before <> "" Then
                Dim sk As String = JAiFitSemKey(JAiFitKey(mv.Before), sem)
                projected(sk) = If(projected.ContainsKey(sk), projected(sk), 0) - 1
            End If
            If mv.After <> "" Then
                Dim sk As String = JAiFitSemKey(JAiFitKey(mv.After), sem)
                projected(sk) = If(projected.ContainsKey(sk), projected(sk), 0) + 1
            End If
        Next
        Return plan
    End Function

    ''' <summary>AI 보조 창이 들고 다니는 계획·AI 이동안과, [적용] 때 함께 적용할 목록.</summary>
    Partial Friend NotInheritable Class AssistContext
        Public _moves As New List(Of AiFitMove)
        Public _aiMoves As New List(Of AiFitMove)

        Public ReadOnly Property jsl As List(Of AiFitMove)
            Get
                ' Each read builds a new list with the rule moves first, then the AI moves. Adding
                ' to the result does not change either stored list.
                Return _moves.Concat(_aiMoves).ToList()
            End Get
        End Property
    End Class

#End Region

End Class

''' <summary>전담 연간시간표의 알림 창 — 부른 창의 글꼴을 따르는 작은 메시지 창.</summary>
Public Class 글꼴QuDialog
    Inherits Form

    ''' <summary>문구와 [확인] 단추로 보이고 누른 결과를 돌려준다(부르는 곳은 vbOKOnly만 쓴다).</summary>
    Public Function ShowQu(message As String, title As String, buttons As MsgBoxStyle, icon As MsgBoxStyle, owner As IWin32Window) As DialogResult
        Text = title
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False : MaximizeBox = False : ShowInTaskbar = False
        ' MaximumSize with height 0 wraps the text at 420 pixels and leaves its height unbounded.
        Dim lbl As New Label With {.Text = message, .AutoSize = True, .MaximumSize = New Size(420, 0), .Location = New Point(20, 20)}
        Controls.Add(lbl)
        ' The button sits 36 pixels below the label, but never above y = 60.
        Dim y As Integer = Math.Max(60, lbl.PreferredSize.Height + 36)
        Controls.Add(New Button With {.Text = "확인", .DialogResult = DialogResult.OK, .Size = New Size(90, 32), .Location = New Point(20, y)})
        ' The width is the label width plus 40, held between 130 and 460. A 200-pixel label gives
        ' 240, and a 500-pixel label gives 460.
        ClientSize = New Size(Math.Max(130, Math.Min(460, lbl.PreferredSize.Width + 40)), y + 48)
        ' With an owner, CenterParent centres the dialog on that window.
        Return If(owner IsNot Nothing, ShowDialog(owner), ShowDialog())
    End Function
End Class
End Namespace
