Imports System.IO
Imports System.Text
Imports System.Text.Json
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class EduCurriculumEditForm

#Region " 단추 모양 (TallallForm 과 같은 모양: 켜짐=파란 바탕·흰 글자, 꺼짐=연회색 바탕·짙은 글자) "

    ' 마우스를 올렸을 때의 바탕·글자색
    Private Sub SetHover(btn As SimpleButton, back As Color, fore As Color)
        ' Sets only the hovered appearance. The Use flags make these colours override the skin's
        ' defaults; without them the colours set here would not show while the mouse is over the
        ' button.
        If btn Is Nothing Then Return
        btn.AppearanceHovered.BackColor = back
        btn.AppearanceHovered.ForeColor = fore
        btn.AppearanceHovered.Options.UseBackColor = True
        btn.AppearanceHovered.Options.UseForeColor = True
    End Sub

    Private Sub SetBtnActive(btn As SimpleButton)
        ' Only one subject button is lit at a time, and activeSubjectBtn records which one.
        ' Passing the button that is already lit skips the switch-off and simply repaints it.
        If btn Is Nothing Then Return
        ' 앞서 켜 둔 탭은 끈다
        If activeSubjectBtn IsNot Nothing AndAlso activeSubjectBtn IsNot btn Then SetBtnInactive(activeSubjectBtn)
        btn.Appearance.BackColor = clrBlue
        btn.Appearance.ForeColor = Color.White
        btn.Appearance.Options.UseBackColor = True
        btn.Appearance.Options.UseForeColor = True
        btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
        ' Recorded so that the next call can switch this button off before lighting another.
        activeSubjectBtn = btn
    End Sub

    Private Sub SetBtnInactive(btn As SimpleButton)
        If btn Is Nothing Then Return
        ' The off look is light grey with dark text, but hovering shows the blue/white on look as
        ' a preview. This does not clear activeSubjectBtn, so SetBtnActive is the only place that
        ' changes which tab counts as lit.
        btn.Appearance.BackColor = Color.FromArgb(235, 238, 242)
        btn.Appearance.ForeColor = Color.FromArgb(50, 50, 50)
        btn.Appearance.Options.UseBackColor = True
        btn.Appearance.Options.UseForeColor = True
        SetHover(btn, clrBlue, Color.White)
        btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
    End Sub

    ' 학기 단추 — 전담 교육과정 편집 창과 같은 칠하기를 쓴다
    Private Sub UpdateSemesterButtons()
        ' Painting is handed to JeondamCurriculumForm.학기단추칠하기, which gets the current hakki and
        ' all three buttons, so both forms show semester buttons the same way.
        JeondamCurriculumForm.학기단추칠하기(hakki, btn1학기, btn2학기, btn연간)
    End Sub

#End Region

#Region " 학기 전환 · 새 창 · 과목 탭 "

    ' 1학기 / 2학기 / 연간 단추 — Tag 가 그 학기 이름
    Private Sub OnSemesterClick(sender As Object, e As EventArgs) Handles btn1학기.Click, btn2학기.Click, btn연간.Click
        ' A button with no Tag gives Nothing, which VB's = treats as equal to "", so such a click
        ' is ignored. So is a click on the semester already shown.
        Dim sem As String = CStr(CType(sender, SimpleButton).Tag)
        If sem = "" OrElse sem = hakki Then Return
        ' The conflict check comes before the save prompt, so nothing is saved when the switch is
        ' refused.
        If HasConflictingInstance(sem, currentSubject) Then
            EduMsg.Show($"다른 창에서 같은 학기·교과({sem} {currentSubjectName})를 편집 중입니다.",
                        "듀얼 편집", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        ' Yes saves and then switches, and Cancel stays put. No switches without saving, and the
        ' edits are lost because SwitchSemester clears isDirty.
        If isDirty Then
            Dim r = EduMsg.Show("바뀐 내용을 저장하시겠습니까?", "학기 전환", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
            If r = DialogResult.Cancel Then Return
            If r = DialogResult.Yes Then OnSave(Nothing, Nothing)
        End If
        SwitchSemester(sem)
    End Sub

    ''' <summary>학기를 바꾸고 그 학기 자료로 다시 읽는다. 학기에 매인 기억(비교과 원본·시간표 캐시)은 비운다.</summary>
    Friend Sub SwitchSemester(sem As String)
        ' An empty name is ignored. Everything cached for the old semester is cleared before the
        ' reload, so the load never reads stale per-semester data.
        If String.IsNullOrEmpty(sem) Then Return
        hakki = sem
        ' Each Clear is wrapped on its own, so a failure on one collection does not stop the
        ' switch.
        Try : _비교과원본.Clear() : Catch : End Try
        Try : _행사원본.Clear() : Catch : End Try
        _시간표과목캐시 = Nothing
        _수업없는시각캐시 = Nothing
        _사용기타 = Nothing
        ' Unsaved edits are dropped here. Callers that want them kept must save first, as
        ' OnSemesterClick does.
        isDirty = False
        UpdateSemesterButtons()
        ' isLoading stays True for the whole load and is reset in Finally even if LoadSubjectData
        ' throws.
        isLoading = True
        Try
            LoadSubjectData(currentSubject)
        Finally
            isLoading = False
        End Try
        ' The undo system is rebuilt after the load, so its history starts from the newly loaded
        ' semester; a failure here is ignored.
        Try : InitUndoSystem() : Catch : End Try
        UpdateHeader()
        UpdateInfoPanel()
    End Sub

    ' 새창 — 같은 과목의 다른 학기를 옆 창으로 연다 (최대 4창, 타일 배치)
    Private Sub OnNewWindowClick(sender As Object, e As EventArgs) Handles btn새창.Click
        ' Unlike a semester switch, this saves without asking.
        If isDirty Then OnSave(Nothing, Nothing)
        ' Any hakki containing "1" opens "2학기", and every other value, including "연간", opens
        ' "1학기". For example, "1학기" gives "2학기" and "연간" gives "1학기".
        Dim other As String = If(hakki.Contains("1"), "2학기", "1학기")
        Dim f = CurriculumTileEngine.AddOneWith(other, currentSubject)
        ' Tiles are rearranged only when AddOneWith returned a form; Nothing means no window was
        ' added.
        If f IsNot Nothing Then CurriculumTileEngine.Rearrange()
    End Sub

    ''' <summary>
    ''' 시간표 창에서 바슬즐·창체 나눔 모드가 바뀌었을 때 — 탭 보이기·잠금을 다시 정하고 지금 과목을 다시 읽는다.
    ''' 저장하지 않은 내용은 먼저 저장한다.
    ''' </summary>
    Public Sub RefreshForMode()
        ' Disposed and view-only windows are left alone. Unlike SwitchSemester, this keeps the
        ' other caches and the undo history, and isDirty is cleared only by the save.
        If IsDisposed OrElse isViewOnly Then Return
        If isDirty Then OnSave(Nothing, Nothing)
        _사용기타 = Nothing
        UpdateSubjectTabsVisibility()
        isLoading = True
        Try
            LoadSubjectData(currentSubject)
        Finally
            isLoading = False
        End Try
        UpdateHeader()
        UpdateInfoPanel()
    End Sub

    ' 과목 탭을 코드로 고른다 (탭 단추를 누른 것과 같다)
    Private Sub SelectSubjectTab(code As String)
        ' An unknown code, or tabs not built yet, does nothing.
        If allTabButtons Is Nothing OrElse Not allTabButtons.ContainsKey(code) Then Return
        Dim btn = allTabButtons(code)
        ' The tab is made visible first, so a hidden subject can still be chosen by code.
        btn.Visible = True
        OnSubjectTabClick(btn, EventArgs.Empty)
    End Sub

    ' ⋯ 더보기 — 숨겨 둔 도구 단추를 메뉴로 보인다
    Private Sub OnShowMoreTools(sender As Object, e As EventArgs)
        ' A new menu is built on each click, listing whichever of the fixed buttons exist.
        Dim menu As New ContextMenuStrip()
        For Each b As SimpleButton In New SimpleButton() {btn업무부서, btn차시사이트, btnSs7가져오기, btn이름정리, btn관련영역추천, btn편성참고, btn닫기}
            If b Is Nothing Then Continue For
            ' Copied into a local so each lambda holds its own button rather than the loop
            ' variable.
            Dim target = b
            ' InvokeOnClick raises the button's Click as if it had been pressed, which also works
            ' for buttons kept hidden.
            menu.Items.Add(b.Text, Nothing, Sub() InvokeOnClick(target, EventArgs.Empty))
        Next
        Dim c = TryCast(sender, Control)
        ' The menu opens under the bottom-left corner of the clicked control, or at the mouse
        ' position when the sender is not a control.
        If c IsNot Nothing Then menu.Show(c, New Point(0, c.Height)) Else menu.Show(Cursor.Position)
    End Sub

    ' 출력 미리보기를 닫은 뒤 — 미리보기가 바꿔 둔 과목 탭·조회·머리글을 지금 과목에 다시 맞춘다
    Private Sub On출력폼닫힘(sender As Object, e As FormClosedEventArgs)
        ' The whole handler is wrapped so that a failure after the form is torn down never escapes
        ' the FormClosed event.
        Try
            If IsDisposed Then Return
            ' Lights the current subject's tab again.
            If allTabButtons IsNot Nothing AndAlso allTabButtons.ContainsKey(currentSubject) Then SetBtnActive(allTabButtons(currentSubject))
            Try : UpdateJohoeFilter() : Catch : End Try
            UpdateHeader()
            UpdateInfoPanel()
        Catch
        End Try
    End Sub

#End Region

#Region " 통합 교과 빈 줄 · 학교자율 · 행 색 "

    ''' <summary>
    ''' 통합 탭에서 교과(열 29)가 빈 내용 줄을 그 날짜·교시의 연간시간표 칸(바/슬/즐/국/수)으로 채운다.
    ''' 첫빈행부터 본다. 채운 줄 수를 돌려준다.
    ''' </summary>
    Private Function 통합행자동채우기(빈줄들 As List(Of String), 첫빈행 As Integer) As Integer
        ' Returns 0 when there is nothing to fill or no sheet.
        If 빈줄들 Is Nothing OrElse 빈줄들.Count = 0 OrElse fpSpread.Sheets.Count = 0 Then Return 0
        Dim sh = fpSpread.ActiveSheet
        ' Columns 22, 24, 29 and 31 are read, so the sheet needs more than 31 columns.
        If sh.ColumnCount <= 31 Then Return 0
        ' Keys have the form "month.day|period". For example, an entry on 3/4 in period 2 gives
        ' "3.4|2". A later entry with the same key overwrites an earlier one.
        Dim 칸 As New Dictionary(Of String, String)
        For Each en In GetSubjectScheduleFromDb()
            칸(en.EntryDate.Month & "." & en.EntryDate.Day & "|" & en.Period) = en.Value
        Next
        Dim filled As Integer = 0
        ' Scanning starts at 첫빈행 but never before row 1, so row 0 is always skipped.
        For r As Integer = Math.Max(1, 첫빈행) To sh.RowCount - 1
            ' Rows with both column 31 and column 24 empty are not content lines.
            If SafeGet(sh, r, 31).Trim() = "" AndAlso SafeGet(sh, r, 24).Trim() = "" Then Continue For
            ' "행사" rows are skipped, and rows that already have column 29 set are never
            ' overwritten.
            If SafeGet(sh, r, 22).Trim() = "행사" OrElse SafeGet(sh, r, 29).Trim() <> "" Then Continue For
            Dim parts = RowHeaderToDateKey(sh, r).Split("|"c)
            ' The header key must split on "|" into exactly two parts: a date part and a period.
            If parts.Length <> 2 Then Continue For
            Dim v As String = Nothing
            ' The period goes through Val then CInt, so a non-numeric period becomes 0. The lookup
            ' only hits when 시각열쇠 yields the same "month.day|period" form built above.
            If Not 칸.TryGetValue(시각열쇠(parts(0), CInt(Val(parts(1)))), v) Then Continue For
            Dim 교과 As String = ""
            ' Only these five timetable values map to a subject. Any other value leaves 교과 empty,
            ' and the row is skipped.
            Select Case v
                Case "바" : 교과 = "바생"
                Case "슬" : 교과 = "슬생"
                Case "즐" : 교과 = "즐생"
                Case "국" : 교과 = "국어"
                Case "수" : 교과 = "수학"
            End Select
            If 교과 = "" Then Continue For
            sh.Cells(r, 29).Value = 교과
            filled += 1
        Next
        ' The form is marked dirty only when at least one row was filled.
        If filled > 0 Then isDirty = True
        Return filled
    End Function

    ' 학교자율('학')은 일반 교과와 같은 길로 읽는다 (교과 양식 · 교육과정2 '학' · 연간시간표 적용날짜)
    Private _학일반로드 As Boolean

    Private Sub LoadSchoolAutonomySummaryCore()
        ' The flag is True only while LoadSubjectDataCore("학") runs and is reset in Finally even
        ' on failure, so code reading it can tell this load from a normal one.
        _학일반로드 = True
        Try
            LoadSubjectDataCore("학")
        Finally
            _학일반로드 = False
        End Try
    End Sub

    ' 행 종류별 바탕색 (색 우선순위 순: 일반, 공휴일, 행사, 비교과, 전담, 고정, 미적용)
    Private Function 행종류색들() As Color()
        ' The array index is the row-kind number, from 0 (white, general) to 6 (disabled).
        ' GetRowKind and GetSubjectRowColor both rely on this order.
        Return {Color.White, AppSettings.ClrHolidayBg, AppSettings.ClrEventBg, AppSettings.ClrBigyoRowBg,
                AppSettings.ClrJeondamRowBg, AppSettings.ClrFixedBg, AppSettings.ClrDisabledBg}
    End Function

    ' 행의 순번 자리 — 행 머리글과 같은 행 번호
    Private Function SeqRow(row As Integer) As Integer
        ' Returns the row index unchanged.
        Return row
    End Function

    ' 행 머리글 바탕색으로 행 종류를 읽는다 (ApplyScheduleToRowHeader 가 칠한 색)
    Private Function GetRowKind(row As Integer) As Integer
        Try
            ' The kind is recovered from the colour already painted on the row header cell,
            ' compared as ARGB.
            Dim hb = fpSpread.ActiveSheet.RowHeader.Cells(row, 0).BackColor.ToArgb()
            Dim cs = 행종류색들()
            ' The search starts at 1, so white is never matched. The first equal colour wins, so
            ' if two settings share a colour the lower kind is returned. A failure or no match
            ' gives 0.
            For k As Integer = 1 To cs.Length - 1
                If cs(k).ToArgb() = hb Then Return k
            Next
        Catch
        End Try
        Return 0
    End Function

    Private Function GetSubjectRowColor(kind As Integer, row As Integer) As Color
        Dim cs = 행종류색들()
        ' Kind 0 or an out-of-range kind gives white. The colour depends on kind alone.
        Return If(kind > 0 AndAlso kind < cs.Length, cs(kind), Color.White)
    End Function

    ' 행의 칸 (DataRow 판)
    Private Function SafeGet(r As DataRow, col As String) As String
        ' A Nothing row, a missing column or DBNull all read as "".
        If r Is Nothing OrElse Not r.Table.Columns.Contains(col) OrElse r(col) Is DBNull.Value Then Return ""
        Return r(col).ToString()
    End Function

    Private Shared Function fmtDate(s As String) As String
        Dim d As Date
        ' A value that parses as a date, using the current culture, is reformatted as
        ' "yyyy-MM-dd". Anything else is returned unchanged, and Nothing becomes "".
        If Date.TryParse(If(s, ""), d) Then Return d.ToString("yyyy-MM-dd")
        Return If(s, "")
    End Function

#End Region

#Region " 자가 점검 (환경변수로만 켜진다) "

    ' EASYEDU_130TEST — 과목 점검 결과를 130test.log 에 남긴다
    Private Sub RunSelfTest()
        Dim text As String
        Try
            ' An exception from the audit is written into the log text instead of being raised.
            text = RunSubjectAudit(thak)
        Catch ex As Exception
            text = "오류: " & ex.Message
        End Try
        점검기록("130test.log", "=== 130 자가점검 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===" & Environment.NewLine & text)
    End Sub

    Private Shared Sub 점검기록(file As String, text As String)
        Try
            ' Appends as UTF-8 to a file next to the executable. Write failures are swallowed.
            System.IO.File.AppendAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file), text & Environment.NewLine, Encoding.UTF8)
        Catch
        End Try
    End Sub

    ' EASYEDU_DUALTEST — 새창 세 번 뒤 열린 창 상태
    Friend NotInheritable Class DualTestLogger
        Public StateCheckTimer As Timer
        Public Sub New(arg As DualTestLogger)
            ' The copy constructor copies only the timer.
            If arg IsNot Nothing Then StateCheckTimer = arg.StateCheckTimer
        End Sub
        Friend Sub OnStateCheckTick(sender As Object, e As EventArgs)
            ' Stopped first, so the check runs once per start.
            StateCheckTimer.Stop()
            Dim sb As New StringBuilder("=== dualtest " & DateTime.Now.ToString("HH:mm:ss") & " ===" & Environment.NewLine)
            ' Closed windows still in OpenInstances are skipped, and the count below also excludes
            ' them.
            For Each f In OpenInstances
                If f.IsDisposed Then Continue For
                sb.AppendLine($"  [{f.Tag}] {f.GradeLevel}학년 {f.Semester} {f.SubjectCode} 위치={f.Bounds}")
            Next
            sb.AppendLine("  열린 창 " & OpenInstances.Where(Function(f) Not f.IsDisposed).Count() & "개 (최대 " & CurriculumTileEngine.MAX_INSTANCES & ")")
            점검기록("dualtest.log", sb.ToString())
        End Sub
    End Class

    ' EASYEDU_OUTBTN — 출력 단추를 눌러 본다
    Friend NotInheritable Class OutputButtonHandler
        Public Host As EduCurriculumEditForm
        Public OutputCheckTimer As Timer
        Public Sub New(arg As OutputButtonHandler)
            ' Only Host is copied. OutputCheckTimer must be set separately before the tick fires,
            ' since the handler stops it.
            If arg IsNot Nothing Then Host = arg.Host
        End Sub
        Friend Sub OnOutputCheckTick(sender As Object, e As EventArgs)
            OutputCheckTimer.Stop()
            Try
                ' On success the log records how many forms are open after the output form opens;
                ' on failure it records the exception message.
                Host.InvokeOpenOutputForm()
                점검기록("outbtn.log", DateTime.Now.ToString("HH:mm:ss") & " 출력 단추 — 열린 창 " & Application.OpenForms.Count & "개")
            Catch ex As Exception
                점검기록("outbtn.log", DateTime.Now.ToString("HH:mm:ss") & " 출력 단추 오류: " & ex.Message)
            End Try
        End Sub
    End Class

    ' EASYEDU_YEARBTN — 연간시간표 단추를 누른 뒤 열린 창 목록
    Friend NotInheritable Class AnnualTimetableScope
        Public Log As StringBuilder
        Public YearDumpTimer As Timer
        Public Sub New(arg As AnnualTimetableScope)
            ' Only Log is copied, and it must be non-Nothing before the tick, since every open
            ' form is appended to it.
            If arg IsNot Nothing Then Log = arg.Log
        End Sub
        Friend Sub OnYearDumpTick(sender As Object, e As EventArgs)
            YearDumpTimer.Stop()
            For Each f As Form In Application.OpenForms
                Log.AppendLine("열린 창: " & f.GetType().Name & " [" & f.Text & "]")
            Next
            점검기록("yearbtn.log", Log.ToString())
        End Sub
    End Class

    ' EASYEDU_ROWDUMP — 행 머리글과 주요 칸을 덤프
    Friend NotInheritable Class RowDumpTester
        Public Host As EduCurriculumEditForm
        Public RowDumpTimer As Timer
        Public Sub New(arg As RowDumpTester)
            If arg IsNot Nothing Then Host = arg.Host
        End Sub
        Friend Sub OnRowDumpTick(sender As Object, e As EventArgs)
            RowDumpTimer.Stop()
            ' The header names the subject and semester current when the tick fires.
            Dim sb As New StringBuilder("=== rowdump [" & Host.currentSubject & "] " & Host.hakki & " ===" & Environment.NewLine)
            Try
                Dim sh = Host.fpSpread.ActiveSheet
                For r As Integer = 0 To sh.RowCount - 1
                    Dim cells As New List(Of String)
                    ' Only the columns from CurDataCols are read. Empty cells are left out, and
                    ' line feeds become spaces so each row stays on one log line.
                    For Each c In Host.CurDataCols()
                        Dim v = Host.SafeGet(sh, r, c)
                        If v <> "" Then cells.Add("c" & c & "=" & v.Replace(vbLf, " "))
                    Next
                    ' Rows with no data in those columns are not logged.
                    If cells.Count = 0 Then Continue For
                    sb.AppendLine("r" & r & " [" & Convert.ToString(sh.RowHeader.Cells(r, 0).Value) & "] " & String.Join(" | ", cells))
                Next
            Catch ex As Exception
                sb.AppendLine("오류: " & ex.Message)
            End Try
            점검기록("rowdump.log", sb.ToString())
        End Sub
    End Class

    ' EASYEDU_JEUNGBAE — 활성 행에서 시수증배를 한 번 돌리고 앞뒤 행 수를 남긴다
    Friend NotInheritable Class JeungbaeTester
        Public Host As EduCurriculumEditForm
        Public JeungbaeTimer As Timer
        Public Sub New(arg As JeungbaeTester)
            If arg IsNot Nothing Then Host = arg.Host
        End Sub
        Friend Sub OnJeungbaeTick(sender As Object, e As EventArgs)
            JeungbaeTimer.Stop()
            Try
                Dim sh = Host.fpSpread.ActiveSheet
                Dim before = sh.RowCount
                ' The row count and column-31 topic are read before OnIncrease. The active row
                ' index, row count and dirty flag are read after it, so the log shows the change.
                Dim topic = Host.SafeGet(sh, sh.ActiveRowIndex, 31)
                Host.OnIncrease(Nothing, EventArgs.Empty)
                점검기록("jeungbae.log", DateTime.Now.ToString("HH:mm:ss") & $" 증배 r{sh.ActiveRowIndex} [{topic}] 행 {before}→{sh.RowCount} dirty={Host.isDirty}")
            Catch ex As Exception
                점검기록("jeungbae.log", "증배 오류: " & ex.Message)
            End Try
        End Sub
    End Class

    ' EASYEDU_EVENTSAFE
    Friend NotInheritable Class EventSafeChecker
        Public Host As EduCurriculumEditForm
        Public EventSafeTimer As Timer
        Public Sub New(arg As EventSafeChecker)
            If arg IsNot Nothing Then Host = arg.Host
        End Sub
        Friend Sub OnEventSafeTick(sender As Object, e As EventArgs)
            EventSafeTimer.Stop()
            ' Stopped first, so the check runs once.
            Host.RunEventSafeCheck()
        End Sub
    End Class

    ' EASYEDU_SAMPLESAFE
    Friend NotInheritable Class EightSecondTimerScope
        Public Host As EduCurriculumEditForm
        Public SampleSafeTimer As Timer
        Public Sub New(arg As EightSecondTimerScope)
            If arg IsNot Nothing Then Host = arg.Host
        End Sub
        Friend Sub OnSampleSafeTick(sender As Object, e As EventArgs)
            SampleSafeTimer.Stop()
            ' Stopped first, so the check runs once.
            Host.RunSampleSafeCheck()
        End Sub
    End Class

    ' EASYEDU_BLOCKROW
    Friend NotInheritable Class BlockRowChecker
        Public Host As EduCurriculumEditForm
        Public BlockCheckTimer As Timer
        Public Sub New(arg As BlockRowChecker)
            If arg IsNot Nothing Then Host = arg.Host
        End Sub
        Friend Sub OnBlockCheckTick(sender As Object, e As EventArgs)
            BlockCheckTimer.Stop()
            ' Stopped first, so the check runs once.
            Host.Run블록행검증()
        End Sub
    End Class

    ' EASYEDU_BLOCKROW_MENU — 행 우클릭 메뉴를 활성 행에 띄운다
    Friend NotInheritable Class RowMenuOpener
        Public Host As EduCurriculumEditForm
        Public RowMenuTimer As Timer
        Public Sub New(arg As RowMenuOpener)
            If arg IsNot Nothing Then Host = arg.Host
        End Sub
        Friend Sub OnRowMenuTick(sender As Object, e As EventArgs)
            RowMenuTimer.Stop()
            ' With no row menu, nothing is shown or logged.
            If Host._ctxRowMenu Is Nothing Then Return
            ' Shown at a fixed point inside the spread rather than at a real row position.
            Host._ctxRowMenu.Show(Host.fpSpread, New Point(60, 60))
            점검기록("blockrow.log", DateTime.Now.ToString("HH:mm:ss") & " 행 메뉴 " & Host._ctxRowMenu.Items.Count & "개 항목")
        End Sub
    End Class

#End Region

#Region " 타일·행 찾기·겹침 세기 상태 "

    ' 다른 창이 밀어준 연간시간표 일정을 이 창 행 머리글에 바로 적용
    Friend NotInheritable Class ScheduleApplier
        Public Owner As EduCurriculumEditForm
        Public Entries As List(Of YearGridEntry)
        Friend Sub ApplySchedule()
            ' Entries arriving after this window closed are dropped.
            If Owner.IsDisposed Then Return
            Owner.ApplyScheduleToRowHeader(Entries)
        End Sub
    End Class

    ' 순번(우선) 또는 단원·주제 글자로 교육과정 줄을 찾아 고른다
    Friend NotInheritable Class RowSelector
        Public Owner As EduCurriculumEditForm
        Public PreferredRow As Integer
        Public SearchText As String
        Public Sub New(arg As RowSelector)
            ' In a single-line If, all three colon-separated assignments run only when arg is not
            ' Nothing.
            If arg IsNot Nothing Then Owner = arg.Owner : PreferredRow = arg.PreferredRow : SearchText = arg.SearchText
        End Sub
        Friend Sub SelectRow()
            If Owner.fpSpread.Sheets.Count = 0 Then Return
            Dim sh = Owner.fpSpread.ActiveSheet
            ' The sequence number sits in column 0 in the 창체 layout and in column 20 otherwise.
            Dim seqCol As Integer = If(Owner.Is창체양식(), 0, 20)
            Dim target As Integer = -1
            ' PreferredRow is compared as text with the trimmed cell, so 12 matches " 12 ". A
            ' value of 0 or less skips this search, and a match here wins over the text search.
            If PreferredRow > 0 Then
                For r As Integer = 0 To sh.RowCount - 1
                    If Owner.SafeGet(sh, r, seqCol).Trim() = PreferredRow.ToString() Then target = r : Exit For
                Next
            End If
            Dim word As String = If(SearchText, "").Trim()
            ' The text search runs only when no sequence number matched. It checks columns 1, 3,
            ' 24 and 31 of each row in order, with case-sensitive Contains, and the first hit
            ' wins.
            If target < 0 AndAlso word <> "" Then
                For r As Integer = 0 To sh.RowCount - 1
                    For Each c In {1, 3, 24, 31}
                        ' This Exit For leaves only the column loop; the check below leaves the
                        ' row loop.
                        If Owner.SafeGet(sh, r, c).Contains(word) Then target = r : Exit For
                    Next
                    If target >= 0 Then Exit For
                Next
            End If
            If target < 0 Then Return
            ' The cursor goes to column 3 in the 창체 layout and to column 31 otherwise, and the
            ' window is brought to the front.
            sh.SetActiveCell(target, If(Owner.Is창체양식(), 3, 31))
            Owner.fpSpread.ShowActiveCell(VerticalPosition.Center, HorizontalPosition.Nearest)
            Owner.Activate()
        End Sub
    End Class

    ' 학교자율 겹침 점검 — 원본(교육과정·교육과정2)에 같은 줄이 몇 번, 어느 학기로 있는지 센다
    Friend NotInheritable Class DuplicateLessonTracker
        Public Formatter As Func(Of Object, String)
        Public MaxCounts As Dictionary(Of String, Integer)
        Public Semesters As Dictionary(Of String, String)
        Public Sub New(arg As DuplicateLessonTracker)
            If arg IsNot Nothing Then Formatter = arg.Formatter : MaxCounts = arg.MaxCounts : Semesters = arg.Semesters
        End Sub
        ' 화면 열쇠와 같은 꼴("교과코드|단원|차시|주제")
        Private Function 열쇠(r As DataRow) As String
            ' 교과코드 is used raw and the other parts pass through Formatter, which must be set, so
            ' keys match those built for the screen.
            Return r("교과코드").ToString() & "|" & Formatter(r("단원명")) & "|" & Formatter(r("차시")) & "|" & Formatter(r("학습주제"))
        End Function
        Friend Sub CountDuplicates(dt As DataTable)
            If dt Is Nothing Then Return
            ' Ordinal comparison, so keys differing only in case or culture rules stay separate.
            Dim cnt As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            For Each r As DataRow In dt.Rows
                Dim k = 열쇠(r)
                cnt(k) = If(cnt.ContainsKey(k), cnt(k), 0) + 1
            Next
            For Each kv In cnt
                ' Keeps the largest count seen across tables, not the sum. For example, a key
                ' found twice in one table and three times in another ends at 3.
                If Not MaxCounts.ContainsKey(kv.Key) OrElse MaxCounts(kv.Key) < kv.Value Then MaxCounts(kv.Key) = kv.Value
            Next
        End Sub
        Friend Sub RecordSemesters(dt As DataTable)
            If dt Is Nothing Then Return
            For Each r As DataRow In dt.Rows
                Dim k = 열쇠(r)
                ' The first semester seen for a key is kept; later tables do not replace it.
                If Not Semesters.ContainsKey(k) Then Semesters(k) = r("학기").ToString()
            Next
        End Sub
        ' 화면에 원본보다 많이 나온 줄 = 겹침
        Friend Function ExceedsLimit(kv As KeyValuePair(Of String, List(Of String))) As Boolean
            ' Keys absent from MaxCounts are allowed one line. For example, 3 screen lines against
            ' a maximum of 2 exceed the limit.
            Dim n As Integer = 1
            If MaxCounts IsNot Nothing AndAlso MaxCounts.ContainsKey(kv.Key) Then n = MaxCounts(kv.Key)
            Return kv.Value.Count > n
        End Function
        ' 여러 줄이지만 원본도 그만큼 있는 것 = 정상
        Friend Function IsDuplicateWithinLimit(kv As KeyValuePair(Of String, List(Of String))) As Boolean
            ' For example, 2 lines with a maximum of 2 gives True, while a single line gives
            ' False.
            Return kv.Value.Count > 1 AndAlso Not ExceedsLimit(kv)
        End Function
    End Class

    ' 월간계획: 원본 표의 머리 행을 새 시트로 옮기고 달별 조각을 모은다
    Friend NotInheritable Class SheetHeaderCopier
        Public SourceSheet As SheetView
        Public TitlePrefix As String
        Public Sections As List(Of Tuple(Of String, String))
        Friend Sub CopyHeaderRow(target As SheetView)
            ' The target is reset to a single row with the source's column count. Only row 0's
            ' values, colours, alignment and the column widths are copied.
            target.ColumnCount = SourceSheet.ColumnCount
            target.RowCount = 1
            For c As Integer = 0 To SourceSheet.ColumnCount - 1
                target.Columns(c).Width = SourceSheet.Columns(c).Width
                target.Cells(0, c).Value = SourceSheet.Cells(0, c).Value
                target.Cells(0, c).BackColor = SourceSheet.Cells(0, c).BackColor
                target.Cells(0, c).ForeColor = SourceSheet.Cells(0, c).ForeColor
                target.Cells(0, c).HorizontalAlignment = SourceSheet.Cells(0, c).HorizontalAlignment
            Next
        End Sub
    End Class

    Friend NotInheritable Class MonthSection
        Public Header As SheetHeaderCopier
        Public MonthText As String
        Public Sheet As SheetView
        ' 모으던 달 조각을 (제목, 표 HTML)로 넘긴다. 머리 행만 있는 조각은 버린다.
        Friend Sub AddMonthSection()
            ' A Nothing sheet, or one holding only the header row, is dropped.
            If Sheet Is Nothing OrElse Sheet.RowCount <= 1 Then Return
            ' The title is TitlePrefix followed by MonthText and "월". For example, MonthText "3"
            ' appends "3월", and an empty MonthText leaves the prefix alone. Header.Sections must
            ' already exist.
            Dim title As String = If(Header.TitlePrefix, "") & If(MonthText = "", "", MonthText & "월")
            Header.Sections.Add(Tuple.Create(title, Modules.Output.SpreadHtmlBuilder.TableFragment(Sheet)))
        End Sub
    End Class

#End Region

#Region " AI 초안 미리보기 닫기 · 초안 보관함 "

    ''' <summary>AI 생성 미리보기 창의 [◀ 뒤로]·[닫기].</summary>
    Friend NotInheritable Class CurriGenerateCloser
        Public OwnerCapture As DraftTableHolder
        Public ParentForm As Form
        Public Sub New(other As CurriGenerateCloser)
            If other IsNot Nothing Then OwnerCapture = other.OwnerCapture : ParentForm = other.ParentForm
        End Sub
        ' 뒤로 — 미리보기를 닫고 생성 창을 다시 연다
        Friend Sub OnGenerateClicked(sender As Object, e As EventArgs)
            ' Retry is set before closing, so the caller can tell the back button from a plain
            ' close.
            ParentForm.DialogResult = DialogResult.Retry
            ParentForm.Close()
            Dim f = OwnerCapture.Form
            ' BeginInvoke queues the reopening on the owner's message loop, so it runs after this
            ' handler and the close finish. It is skipped if the owner form is gone.
            If f IsNot Nothing AndAlso Not f.IsDisposed Then f.BeginInvoke(New MethodInvoker(AddressOf f.InvokeCurriGenerator))
        End Sub
        Friend Sub OnCloseClicked(sender As Object, e As EventArgs)
            ' Cancel marks a plain close.
            ParentForm.DialogResult = DialogResult.Cancel
            ParentForm.Close()
        End Sub
    End Class

    ''' <summary>서버에 보관된 AI 초안 (목록·본문)</summary>
    Friend NotInheritable Class EduDataRepository
        Public NotInheritable Class AiDraftRow
            Public draftId As Integer
            Public topic As String
            Public subj As String
            Public totalUnit As Integer
            Public useCount As Integer
            Public makeDate As String
        End Class

        Public Function GetAiDraftList(band As Integer, subj As String) As List(Of AiDraftRow)
            ' The tuple items are mapped by position, Item1 to Item6, into the row fields.
            Return EduApiClient.AiDraftList(band, subj, "").Select(Function(t) New AiDraftRow With {
                .draftId = t.Item1, .topic = t.Item2, .subj = t.Item3, .totalUnit = t.Item4, .useCount = t.Item5, .makeDate = t.Item6}).ToList()
        End Function

        Public Function GetAiDraftTable(id As Integer) As DataTable
            Return EduApiClient.AiDraftGet(id)
        End Function
    End Class

    ''' <summary>수업 지도안 JSON 읽기</summary>
    Friend NotInheritable Class AiMakeDialog
        ' key 를 깊이 우선으로 찾는다. 없으면 기본값(Undefined).
        Friend Shared Function FindKey(el As JsonElement, key As String) As JsonElement
            ' Each object's own properties are checked before any descent, with exact
            ' case-sensitive names. For example, {"a":{"k":1},"k":2} returns 2.
            Select Case el.ValueKind
                Case JsonValueKind.Object
                    For Each p In el.EnumerateObject()
                        If p.NameEquals(key) Then Return p.Value
                    Next
                    For Each p In el.EnumerateObject()
                        Dim f = FindKey(p.Value, key)
                        If f.ValueKind <> JsonValueKind.Undefined Then Return f
                    Next
                Case JsonValueKind.Array
                    ' Array elements are searched in order, and the first element that yields a
                    ' match wins.
                    For Each it In el.EnumerateArray()
                        Dim f = FindKey(it, key)
                        If f.ValueKind <> JsonValueKind.Undefined Then Return f
                    Next
            End Select
            ' Nothing is the default JsonElement, whose ValueKind is Undefined. Scalars and misses
            ' end here.
            Return Nothing
        End Function
    End Class

#End Region

End Class
End Namespace
