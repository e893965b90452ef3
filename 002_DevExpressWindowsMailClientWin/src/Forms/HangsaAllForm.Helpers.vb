' Adds helper routines to the school-event grid form. They position the toolbar checkboxes and
' restore saved view settings, keep the input row's period and subject combos consistent with the
' chosen grade, and duplicate, insert or delete rows on the active Spread sheet. Each of the three
' row operations ends by renumbering rows, clearing _relLastBlock and setting isDirty. A message
' filter closes the event popup on an outside click or Escape, and two text cell types change only
' how a value is painted. Small state classes capture a row, text or timer so an event or timer
' tick can later call back into the owning form; the two delayed classes run one action and then
' start a 1200 ms timer that writes a log line.
Imports System.IO
Imports System.Linq
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class HangsaAllForm
    Inherits EduXtraForm

    ' 툴바 체크박스

    ' 관련영역 마지막 블록 기억

    ' 행사일 입력폼 콤보박스들 배치 및 설정 복원
    Private Sub ArrangeToolbarAndSettings()
        ' Calendar setup runs first; the checkbox placement below depends only on btnLastYear and
        ' the panel size.
        SetupLeftCalendar()

        ' 레이아웃 배치가 끝난 뒤 실행
        BeginInvoke(New UiCallback(Sub() AlignBottomBarToGrid()))

        ' 간단히, 달력 좌우 배치
        Try
            ' Centers both checkboxes vertically using integer division, e.g. panel height 41 and
            ' checkbox height 20 give y = 10.
            Dim y = (toolPanel.ClientSize.Height - chkSimple60.Height) \ 2
            ' 간단히: btnLastYear 왼쪽
            chkSimple60.Location = New Point(btnLastYear.Left - 14 - chkSimple60.Width, y)
            ' 달력: 간단히 왼쪽
            chk달력60.Location = New Point(chkSimple60.Left - 12 - chk달력60.Width, y)
            ' 저장된 상태 복원
            If EasyEduDb.GetSetting("학교행사_간단히보기", "0") = "1" Then chkSimple60.Checked = True
            ' Calendar view defaults the other way: it stays checked unless the stored value is
            ' exactly "0". Any failure in this block is swallowed, so form setup continues.
            If EasyEduDb.GetSetting("학교행사_달력보기", "1") = "0" Then chk달력60.Checked = False
        Catch
        End Try
    End Sub

    Private Sub AlignInputRowWhenReady()
        ' Alignment needs a window handle; before the handle exists the call is skipped, and
        ' nothing here retries it.
        If IsHandleCreated Then AlignInputRowToGrid()
    End Sub

    Private Sub OnAddRequested()
        ' Forwards the add request to AddFromInputForm without extra checks.
        AddFromInputForm()
    End Sub

    Private Sub OnClearRequested()
        ' Forwards the clear request to ClearInputForm.
        ClearInputForm()
    End Sub

    Private Sub ToggleDetailVisible()  '상세정보: 안 보이게 체크박스
        ' Passes the inverse of isDetailVisible, so repeated clicks alternate between shown and
        ' hidden.
        SetDetailVisible(Not isDetailVisible)
    End Sub

    '======================================================================
    ' cboInputStart 변경: 종료교시를 시작교시 이상으로 실시간 갱신
    Private Sub OnStartTimeChanged()
        Dim startText = cboInputStart.Text
        ' An empty start leaves both the end text and the end list unchanged.
        If startText = "" Then Return
        ' 종료 비어 있으면 시작과 동일하게 자동 설정
        If cboInputEnd.Text = "" Then cboInputEnd.Text = startText
        ' Values below 1 mean the text did not yield a period number; the end text may already
        ' have been copied from the start by this point.
        Dim startNum = ParseTimeNumber(startText)
        If startNum < 1 Then Return
        ' cboInputEnd 드롭다운에서 부적합 항목 제거 및 목록 재구성
        cboInputEnd.Items.Clear()
        cboInputEnd.Items.Add("") ' 빈칸 허용
        ' Example: start "3교시" gives startNum 3 and the items "", "3교시" … "8교시". The upper bound
        ' is fixed at 8, so a start above 8 leaves only the blank item.
        For n As Integer = startNum To 8
            cboInputEnd.Items.Add(CStr(n) & "교시")
        Next
    End Sub

    ''' <summary>
    ''' Corrects the end only when both sides parse to 1 or more and the end is earlier. Start 5
    ''' with end 3 becomes "5교시", while an empty end is left alone.
    ''' </summary>
    Private Sub ValidateEndTime()
        Dim startNum = ParseTimeNumber(cboInputStart.Text)
        Dim endNum = ParseTimeNumber(cboInputEnd.Text)
        If startNum >= 1 AndAlso endNum >= 1 AndAlso endNum < startNum Then
            cboInputEnd.Text = CStr(startNum) & "교시"
        End If
    End Sub

    Private Sub RefreshSubjectList()
        Dim sel As String = cboInputGrade.Text
        If sel Is Nothing Then sel = ""

        ' 선택한 것 "그대로" 유지 / "전학년"만 체크 전체
        Dim gradeChecks(5) As Boolean

        ' ParseGradeNumbers fills flags from the text first; the Select Case below only sets flags
        ' to True and never clears them, so the result is the union of both.
        ParseGradeNumbers(sel, gradeChecks)

        ' Labels must match the text exactly; any other text relies solely on ParseGradeNumbers.
        Select Case sel
            Case "전학년"
                For i As Integer = 0 To 5
                    gradeChecks(i) = True
                Next
            Case "1학년" : gradeChecks(0) = True
            Case "2학년" : gradeChecks(1) = True
            Case "3학년" : gradeChecks(2) = True
            Case "4학년" : gradeChecks(3) = True
            Case "5학년" : gradeChecks(4) = True
            Case "6학년" : gradeChecks(5) = True
            Case "1,2학년" : gradeChecks(0) = True : gradeChecks(1) = True
            Case "3,4학년" : gradeChecks(2) = True : gradeChecks(3) = True
            Case "5,6학년" : gradeChecks(4) = True : gradeChecks(5) = True
            Case "3,4,5,6학년" : gradeChecks(2) = True : gradeChecks(3) = True : gradeChecks(4) = True : gradeChecks(5) = True
            Case "4,5,6학년" : gradeChecks(3) = True : gradeChecks(4) = True : gradeChecks(5) = True
            Case "2,3,4,5,6학년" : gradeChecks(1) = True : gradeChecks(2) = True : gradeChecks(3) = True : gradeChecks(4) = True : gradeChecks(5) = True
        End Select

        ' Grades are grouped into bands: indexes 0–1 low, 2–3 mid, 4–5 high; any flag in a band
        ' pulls in that band's subject list.
        Dim hasLow = gradeChecks(0) OrElse gradeChecks(1)
        Dim hasMid = gradeChecks(2) OrElse gradeChecks(3)
        Dim hasHigh = gradeChecks(4) OrElse gradeChecks(5)

        ' isAll is True whenever any band is set, so subjectItemsAll is used only when no grade
        ' was recognized. For example, "" gives the blank item plus all subjects, and "3,4학년"
        ' gives the blank item plus the mid subjects.
        Dim isAll = hasLow OrElse hasMid OrElse hasHigh

        Dim newItems As New List(Of String)
        ' The list always starts with a blank entry, and the Contains checks below drop duplicates
        ' across band lists, keeping first-seen order.
        newItems.Add("")

        If hasLow Then
            For Each s In subjectItemsLow
                If s <> "" AndAlso Not newItems.Contains(s) Then newItems.Add(s)
            Next
        End If
        If hasMid Then
            For Each s In subjectItemsMid
                If s <> "" AndAlso Not newItems.Contains(s) Then newItems.Add(s)
            Next
        End If
        If hasHigh Then
            For Each s In subjectItemsHigh
                If s <> "" AndAlso Not newItems.Contains(s) Then newItems.Add(s)
            Next
        End If
        If Not isAll Then
            For Each s In subjectItemsAll
                If s <> "" AndAlso Not newItems.Contains(s) Then newItems.Add(s)
            Next
        End If

        ' The previous subject is saved before the items are cleared and is put back only if the
        ' rebuilt list still contains it.
        Dim prevSubject = cboInputSubject.Text
        cboInputSubject.Items.Clear()
        cboInputSubject.Items.AddRange(newItems.ToArray())

        If newItems.Contains(prevSubject) Then
            cboInputSubject.Text = prevSubject
        End If
    End Sub

    ' 행사항목(Subject) 변경 시: 학년 미선택이면 경고
    Private Sub WarnGradeRequired()
        ' Only shows a notice; the chosen subject is not cleared.
        If cboInputSubject.Text <> "" AndAlso cboInputGrade.Text = "" Then
            EduMsg.Show("적용학년을 먼저 선택하세요.", "안내",
                MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

    ' ══════════════════════════════════════════════════
    ' 행추가 / 행삭제 / 스탬프
    '=====================================================================
    ' 현재 행을 바로 아래에 복제
    Private Sub DuplicateCurrentRow()
        If SpreadGrid.Sheets.Count = 0 Then Exit Sub
        Dim sv = SpreadGrid.ActiveSheet
        Dim activeRow = sv.ActiveRowIndex
        ' Row 0 and an absent active row (negative index) are never duplicated.
        If activeRow < 1 Then Exit Sub

        ' The copy is inserted directly below. Only Value is copied column by column, and a cell
        ' that throws is skipped without stopping the loop.
        sv.AddRows(activeRow + 1, 1)
        For c As Integer = 0 To sv.ColumnCount - 1
            Try : sv.Cells(activeRow + 1, c).Value = sv.Cells(activeRow, c).Value : Catch : End Try
        Next
        RenumberRows()
        ' Row indexes shifted, so the remembered related-area block is dropped rather than left
        ' pointing at the wrong rows.
        _relLastBlock = Nothing
        isDirty = True
    End Sub

    ' 커서가 놓인 행 아래에 선택한 행 수만큼 빈 행 삽입
    Private Sub InsertBlankRows()
        If SpreadGrid.Sheets.Count = 0 Then Exit Sub
        Dim sv = SpreadGrid.ActiveSheet
        Dim activeRow = sv.ActiveRowIndex
        ' Clamped so insertion never happens above row 2, even with no active row or the cursor on
        ' row 0.
        If activeRow < 1 Then activeRow = 1

        ' Item2 of 선택행범위 is the selected row count. Example: cursor on row 5 with 3 rows selected
        ' inserts rows 6–8, each set to height 30.
        Dim rowsA = 선택행범위(sv).Item2
        sv.AddRows(activeRow + 1, rowsA)  '커서가 놓인 곳에서부터 삽입 행 수만큼 아래로 확장
        For i As Integer = 1 To rowsA
            Try : sv.Rows(activeRow + i).Height = 30 : Catch : End Try
        Next

        RenumberRows()
        _relLastBlock = Nothing
        isDirty = True
    End Sub

    ' 선택 행 삭제: 여러 행이면 확인 후 삭제, 아니면 커서가 놓인 행 삭제
    Private Sub DeleteSelectedRows()
        If SpreadGrid.Sheets.Count = 0 Then Exit Sub
        Dim sv = SpreadGrid.ActiveSheet
        Dim b = 선택행범위(sv)
        ' A multi-row selection needs Yes before RemoveRows removes Item2 rows starting at Item1.
        ' A single row uses the active row instead, with row 0 excluded.
        If b.Item2 > 1 Then
            If EduMsg.Show(String.Format("선택한 {0}개 행을 삭제하시겠습니까?", b.Item2),
                    "행 삭제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            sv.RemoveRows(b.Item1, b.Item2)
        Else
            Dim 선택행 = sv.ActiveRowIndex
            If 선택행 < 1 Then Exit Sub
            sv.RemoveRows(선택행, 1)
        End If

        RenumberRows()
        _relLastBlock = Nothing
        isDirty = True
    End Sub

    ' 스탬프 버튼 → 커서 놓인 행에 스탬프 삽입
    Private Sub AttachSharedStamp()
        공유본스탬프붙이기()
    End Sub

    '=====================================================================
    ' 팝업이 열려 있는 동안 마우스 클릭을 가로채어
    ' 팝업 밖이면 즉시 닫기.
    ' IMessageFilter: 앱 전체 메시지에 끼어들어 처리
    Private Class 팝업닫기필터
        Implements IMessageFilter
        ''' <summary>
        ''' The form reference lets the filter call the form's popup-closing routines.
        ''' </summary>
        Private ReadOnly _f As HangsaAllForm
        Public Sub New(f As HangsaAllForm)
            _f = f
        End Sub
        ''' <summary>
        ''' Runs for every message on the application's thread while the filter is registered, so it
        ''' must stay cheap and never throw; exceptions are swallowed.
        ''' </summary>
        Public Function PreFilterMessage(ByRef m As Message) As Boolean _
            Implements IMessageFilter.PreFilterMessage
            Try
                If m.Msg = &H201 OrElse m.Msg = &HA1 Then
                    ' WM_LBUTTONDOWN(0x201) 또는 WM_NCLBUTTONDOWN(0xA1)
                    ' → 팝업 바깥 클릭이면 즉시 닫기
                    _f.팝업바깥이면닫기()
                ElseIf m.Msg = &H100 AndAlso CInt(m.WParam) = &H1B Then
                    ' WM_KEYDOWN + VK_ESCAPE: 키보드로 팝업 즉시 닫기
                    _f.팝업닫기공개()
                End If
            Catch
            End Try
            ' Always returns False, so the click or key still reaches its target; the filter only
            ' reacts and never consumes the message.
            Return False  ' 메시지 계속 전달
        End Function
    End Class

    '=====================================================================
    ' 날짜 약식 표시 셀타입
    '  화면 표시만 약식
    '   -실제 값은 원본 유지
    '   -월이 2월 초과 → 약식 (예: 4.15)
    '   -그 외(1~2월) 또는 항상연도 → 전체 (예: 2025.1.3)
    '=====================================================================
    Private Class 날짜약식Text
        Inherits TextCellType

        ''' <summary>
        ''' When True, the year is shown for every month, not just January and February.
        ''' </summary>
        Public 항상연도 As Boolean = False

        Public Overrides Sub PaintCell(g As System.Drawing.Graphics, r As Rectangle,
                        appearance As FarPoint.Win.Spread.Appearance, value As Object,
                        isSelected As Boolean, isLocked As Boolean, zoomFactor As Single)
            ' Only the painted value is replaced; the cell's stored value stays unchanged.
            MyBase.PaintCell(g, r, appearance, 약식표시(value), isSelected, isLocked, zoomFactor)
        End Sub

        Private Function 약식표시(value As Object) As Object
            Try
                ' Empty or Nothing values are painted unchanged.
                Dim s As String = If(value Is Nothing, "", value.ToString()).Trim()
                If s = "" Then Return value
                Dim dt As DateTime
                ' Dots and slashes become dashes before parsing with the current culture, so
                ' "2024/3/5" parses as March 5. Text that does not parse is painted as-is.
                If Not DateTime.TryParse(s.Replace(".", "-").Replace("/", "-"), dt) Then
                    Return value
                End If
                ' Example: "2024.2.29" prints "2024.2.29" because its month is 2 or less, while
                ' "2024.11.2" prints "11.2".
                If 항상연도 OrElse dt.Month <= 2 Then
                    Return dt.Year & "." & dt.Month & "." & dt.Day
                Else
                    Return dt.Month & "." & dt.Day
                End If
            Catch
                Return value
            End Try
        End Function
    End Class

    '=====================================================================
    ' 말줄임(…) 지원 행사항목 셀타입
    '   그리드 셀에 말줄임 [EndEllipsis] 표시
    '   셀 값은 전체 문자열 그대로 유지
    '   배경/테두리는 기본 렌더링, 문자열만 TextRenderer로 출력
    '=====================================================================
    Private Class 말줄임TextCellType
        Inherits TextCellType
        Public Sub New()
        End Sub

        Public Overrides Sub PaintCell(g As System.Drawing.Graphics, r As Rectangle,
                                       appearance As FarPoint.Win.Spread.Appearance, value As Object,
                                       isSelected As Boolean, isLocked As Boolean, zoomFactor As Single)
            ' 기본 렌더링: 배경/테두리/선택 표시를 그대로 사용
            ' value=Nothing으로 넘겨 기본 텍스트 출력은 막음
            MyBase.PaintCell(g, r, appearance, Nothing, isSelected, isLocked, zoomFactor)
            ' The base call above drew background and borders with no text, so the string is drawn
            ' here exactly once.
            Dim s As String = If(value Is Nothing, "", value.ToString())
            If s = "" Then Exit Sub

            ' 텍스트 수동 출력
            '   수평 정렬 설정값에 따라 플래그 결정
            Dim flags As TextFormatFlags = TextFormatFlags.EndEllipsis Or
                                           TextFormatFlags.NoPrefix Or
                                           TextFormatFlags.SingleLine Or
                                           TextFormatFlags.VerticalCenter

            ' TextFormatFlags.Default is zero, so Left keeps left alignment. Every other setting,
            ' including general alignment, is centered.
            Select Case appearance.HorizontalAlignment
                Case CellHorizontalAlignment.Left
                    flags = flags Or TextFormatFlags.Default '좌측 정렬
                Case CellHorizontalAlignment.Right
                    flags = flags Or TextFormatFlags.Right
                Case Else                          '나머지 모든 경우에 중앙 정렬
                    flags = flags Or TextFormatFlags.HorizontalCenter
            End Select

            ' Selected cells use the selection foreground color. An empty or fully transparent
            ' color falls back to black so the text is still visible.
            Dim fg As System.Drawing.Color = If(isSelected, appearance.SelectionForeColor, appearance.ForeColor)
            If fg.IsEmpty OrElse fg.A = 0 Then fg = System.Drawing.Color.Black

            ' System.Windows.Forms.TextRenderer로 직접 출력 (TextFormatFlags.EndEllipsis)
            TextRenderer.DrawText(g, s, appearance.Font, r, fg, flags)
        End Sub
    End Class

    ''' <summary>
    ''' Holds three shared predicate fields plus a single shared Instance; because the fields are
    ''' Shared, every caller sees the same delegates.
    ''' </summary>
    <Serializable>
    Friend NotInheritable Class DelegateCache
        Public Shared ReadOnly Instance As DelegateCache = New DelegateCache()
        Public Shared TextMatchPredicate As Func(Of String, Boolean)
        Public Shared TextSelectPredicate As Func(Of String, Boolean)
        Public Shared GuardPredicate As Func(Of Global.DevExpress.WindowsMailClient.Win.Modules.Hangsa.OverlapGuard.걸림, Boolean)

        Public Sub New()
        End Sub
    End Class

    Friend NotInheritable Class ColumnChangeState
        Public Row As Integer
        Public Column As Integer
        Public Owner As HangsaAllForm

        ''' <summary>
        ''' StopCellEditing commits any open edit into the cell before 관련영역변경처리 handles that row and
        ''' column; a failure to stop editing is ignored.
        ''' </summary>
        Friend Sub ApplyEditAndRelate()
            Try
                Owner.SpreadGrid.StopCellEditing()
            Catch
            End Try
            Owner.관련영역변경처리(Row, Column)
        End Sub
    End Class

    ''' <summary>
    ''' Captures the row at creation, so the later callback searches that row of whatever sheet is
    ''' active when it runs.
    ''' </summary>
    Friend NotInheritable Class RowTimeSearchState
        Public Row As Integer
        Public Owner As HangsaAllForm

        Friend Sub ApplyTimeSearch()
            Owner.Apply시간수색(Owner.SpreadGrid.ActiveSheet, Row)
        End Sub
    End Class

    ''' <summary>
    ''' Same pattern with TargetRow: the row is fixed when the state is built, and the sheet is read
    ''' at call time.
    ''' </summary>
    Friend NotInheritable Class EndTimeState
        Public TargetRow As Integer
        Public Owner As HangsaAllForm

        Friend Sub ApplyTimeSearchByIndex()
            Owner.Apply시간수색(Owner.SpreadGrid.ActiveSheet, TargetRow)
        End Sub
    End Class

    ''' <summary>
    ''' Captures a row so the related-area hint can be applied to it later on the then-active sheet.
    ''' </summary>
    Friend NotInheritable Class HintState
        Public Row As Integer
        Public Owner As HangsaAllForm

        Friend Sub ApplyRelatedHint()
            Owner.Apply관련영역힌트(Owner.SpreadGrid.ActiveSheet, Row)
        End Sub
    End Class

    ''' <summary>
    ''' Captures a row for a time search started from an edit.
    ''' </summary>
    Friend NotInheritable Class TimeRangeState
        Public Row As Integer
        Public Owner As HangsaAllForm

        Friend Sub ApplyTimeSearchFromEdit()
            Owner.Apply시간수색(Owner.SpreadGrid.ActiveSheet, Row)
        End Sub
    End Class

    Friend NotInheritable Class CellTextReader
        Public Sheet As SheetView

        ''' <summary>
        ''' The copy constructor copies only Sheet.
        ''' </summary>
        Public Sub New(other As CellTextReader)
            If other IsNot Nothing Then Sheet = other.Sheet
        End Sub

        Friend Function ReadTrimmedText(rq As Integer, cq As Integer) As String
            ' Non-string values such as numbers, dates or Nothing read as "" because TryCast
            ' yields Nothing for them.
            Return If(TryCast(Sheet.Cells(rq, cq).Value, String), "").Trim()
        End Function
    End Class

    Friend NotInheritable Class CellEditCommit
        Public Text As String
        Public Cell As CellEditSheetContext

        Public Sub New(other As CellEditCommit)
            ' Only Text is copied; Cell must be assigned separately before CommitCellEdit runs.
            If other IsNot Nothing Then Text = other.Text
        End Sub

        ''' <summary>
        ''' Event-handler signature so the commit can be wired to a click or timer Tick.
        ''' </summary>
        Friend Sub HandleEditCommitted(sender As Object, e As EventArgs)
            CommitCellEdit()
        End Sub

        Friend Sub CommitCellEdit()
            Try
                ' The "(지우기)" choice clears the cell; any other text is stored as given.
                Dim newText As String = If(Text = "(지우기)", "", Text)
                Cell.Sheet.Cells(Cell.Position.Row, Cell.Position.Column).Value = newText
                ' Raising the start also raises the end when it is empty or earlier. Start "4교시"
                ' with end "2교시" or an empty end (endNum 0) both set the end to "4교시".
                If Cell.Position.Column = COL_START Then
                    Dim startNum = Cell.Position.Form.ParseTimeNumber(newText)
                    Dim endNum = Cell.Position.Form.ParseTimeNumber(Cell.Position.Form.SafeGetText(Cell.Sheet, Cell.Position.Row, COL_END))
                    If startNum >= 1 AndAlso (endNum = 0 OrElse endNum < startNum) Then Cell.Sheet.Cells(Cell.Position.Row, COL_END).Value = CStr(startNum) & "교시"
                End If
                ' Start or end changes refresh the SiSu cell and the time search for the row, each
                ' in its own Try so one failing does not skip the other.
                If Cell.Position.Column = COL_START OrElse Cell.Position.Column = COL_END Then
                    Try
                        Cell.Position.Form.UpdateSiSuCell(Cell.Sheet, Cell.Position.Row)
                    Catch
                    End Try
                    Try
                        Cell.Position.Form.Apply시간수색(Cell.Sheet, Cell.Position.Row)
                    Catch
                    End Try
                End If
                If Cell.Position.Column = COL_SUBJECT Then
                    Try
                        Cell.Position.Form.ApplyAreaCell(Cell.Sheet, Cell.Position.Row, newText)
                    Catch
                    End Try
                    Try
                        ' Choosing "행사일" empties and locks the start and end cells. Any other
                        ' subject unlocks them, so changing away from "행사일" makes the times
                        ' editable again.
                        Dim isEventDay As Boolean = newText = "행사일"
                        If isEventDay Then
                            Cell.Sheet.Cells(Cell.Position.Row, COL_START).Value = Nothing
                            Cell.Sheet.Cells(Cell.Position.Row, COL_END).Value = Nothing
                        End If
                        Cell.Sheet.Cells(Cell.Position.Row, COL_START).Locked = isEventDay
                        Cell.Sheet.Cells(Cell.Position.Row, COL_END).Locked = isEventDay
                        Cell.Position.Form.Apply시간수색(Cell.Sheet, Cell.Position.Row)
                    Catch
                    End Try
                    Try
                        Cell.Position.Form.UpdateSiSuCell(Cell.Sheet, Cell.Position.Row)
                    Catch
                    End Try
                End If
                ' Edits in any of the three related-area columns go through 관련영역변경처리 with the
                ' edited row and column.
                If Cell.Position.Column = COL_REL1 OrElse Cell.Position.Column = COL_REL2 OrElse Cell.Position.Column = COL_REL3 Then Cell.Position.Form.관련영역변경처리(Cell.Position.Row, Cell.Position.Column)
                ' Column index 4 triggers 적용학년동기화 for the row.
                If Cell.Position.Column = 4 Then
                    Try
                        Cell.Position.Form.적용학년동기화(Cell.Sheet, Cell.Position.Row)
                    Catch
                    End Try
                End If
                ' Set only if no unguarded step above threw; for example, a failure writing the
                ' value skips it.
                Cell.Position.Form.isDirty = True
            Catch
            End Try
            ' Outside the Try, so the popup is hidden even when the commit failed.
            Cell.Position.Form.Hide행사팝업()
        End Sub
    End Class

    Friend NotInheritable Class CellEditSheetContext
        Public Sheet As SheetView
        Public Position As CellEditPosition

        Public Sub New(other As CellEditSheetContext)
            ' Copies only Sheet; Position must be assigned separately.
            If other IsNot Nothing Then Sheet = other.Sheet
        End Sub
    End Class

    Friend NotInheritable Class CellEditPosition
        Public Row As Integer
        Public Column As Integer
        Public Form As HangsaAllForm

        ''' <summary>
        ''' Copies Row and Column but not Form.
        ''' </summary>
        Public Sub New(other As CellEditPosition)
            If other IsNot Nothing Then
                Row = other.Row
                Column = other.Column
            End If
        End Sub
    End Class

    Friend NotInheritable Class DelayedCellEdit
        Public Timer As System.Windows.Forms.Timer
        Public Text As String
        Public Owner As HangsaAllForm

        Public Sub New(other As DelayedCellEdit)
            If other IsNot Nothing Then
                Timer = other.Timer
                Text = other.Text
            End If
        End Sub

        Friend Sub HandleDelayTick(sender As Object, e As EventArgs)
            ApplyDelayedEdit()
        End Sub

        Friend Sub ApplyDelayedEdit()
            ' The log state is linked to this instance so its tick can reach Owner through Parent.
            Dim logState As New HintLogState(Nothing)
            logState.Parent = Me
            ' Stopping and disposing first makes this a one-shot timer: the action runs on the
            ' first tick only.
            Timer.Stop()
            Timer.Dispose()
            ' isLoading is cleared before the scripted edit below.
            Owner.isLoading = False
            Try
                ' Activates fixed cell (1, COL_REL2), enters edit mode, puts Text into the editor
                ' and stops editing to commit, the same path as typed input.
                Owner.SpreadGrid.ActiveSheet.SetActiveCell(1, COL_REL2)
                Owner.SpreadGrid.EditMode = True
                If Owner.SpreadGrid.EditingControl IsNot Nothing Then Owner.SpreadGrid.EditingControl.Text = Text
                Owner.SpreadGrid.StopCellEditing()
            Catch
            End Try
            ' 1200 ms later the log state records the resulting value and background color of that
            ' cell.
            logState.Timer = New System.Windows.Forms.Timer() With {.Interval = 1200}
            AddHandler logState.Timer.Tick, AddressOf logState.HandleLogTick
            logState.Timer.Start()
        End Sub
    End Class

    Friend NotInheritable Class HintLogState
        Public Timer As System.Windows.Forms.Timer
        Public Parent As DelayedCellEdit

        Public Sub New(other As HintLogState)
            If other IsNot Nothing Then Timer = other.Timer
        End Sub

        Friend Sub HandleLogTick(sender As Object, e As EventArgs)
            WriteHintLog()
        End Sub

        Friend Sub WriteHintLog()
            ' Also one-shot: the timer is stopped and disposed before logging.
            Timer.Stop()
            Timer.Dispose()
            Try
                Dim sv As SheetView = Parent.Owner.SpreadGrid.ActiveSheet
                ' Appends to relhint060.log relative to the current directory, using UTF-8 with
                ' the byte-order mark enabled; write errors are ignored.
                File.AppendAllText("relhint060.log", vbCrLf & "고침후 값=" & Parent.Owner.SafeGetText(sv, 1, COL_REL2) & " | 배경=" & sv.Cells(1, COL_REL2).BackColor.ToString(), New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class DelayedPopupOpen
        Public Timer As System.Windows.Forms.Timer
        Public Owner As HangsaAllForm

        Public Sub New(other As DelayedPopupOpen)
            If other IsNot Nothing Then Timer = other.Timer
        End Sub

        Friend Sub HandleOpenTick(sender As Object, e As EventArgs)
            OpenPopupAndPick()
        End Sub

        Friend Sub OpenPopupAndPick()
            Dim closeState As New PopupTimerState(Nothing)
            closeState.Host = Me
            ' One-shot like the delayed edit: the opening timer is stopped and disposed before
            ' acting.
            Timer.Stop()
            Timer.Dispose()
            Owner.isLoading = False
            Dim sv As SheetView
            Try
                sv = Owner.SpreadGrid.ActiveSheet
                sv.ClearSelection()
                ' Selects 4 rows from row 2 in COL_REL1 so 블록기억갱신 records that block. The
                ' selection is then cleared and the popup opens at (2, COL_REL1).
                sv.AddSelection(2, COL_REL1, 4, 1)
                Owner.블록기억갱신()
                sv.SetActiveCell(2, COL_REL1)
                sv.ClearSelection()
                Owner.Show행사팝업(2, COL_REL1)
                If Owner._hsPopup IsNot Nothing Then
                    ' Clicks the first button in Controls order whose caption is not "(지우기)", then
                    ' stops; with no popup or no such button nothing is clicked.
                    For Each ctl As Control In Owner._hsPopup.Controls
                        Dim btn As Button = TryCast(ctl, Button)
                        If btn IsNot Nothing AndAlso btn.Text <> "(지우기)" Then
                            Owner.InvokeOnClick(btn, EventArgs.Empty)
                            Exit For
                        End If
                    Next
                End If
            Catch
            End Try
            ' A second 1200 ms timer is started after the pick so WriteRelHintLog runs once the
            ' popup action has settled.
            closeState.LogTimer = New System.Windows.Forms.Timer() With {.Interval = 1200}
            AddHandler closeState.LogTimer.Tick, AddressOf closeState.HandleCloseTick
            closeState.LogTimer.Start()
        End Sub
    End Class

    Partial Friend NotInheritable Class PopupTimerState
        ''' <summary>
        ''' LogTimer is the timer started by OpenPopupAndPick, and Host links back to that delayed
        ''' opener.
        ''' </summary>
        Public LogTimer As System.Windows.Forms.Timer
        Public Host As DelayedPopupOpen

        Public Sub New(other As PopupTimerState)
            ' The copy constructor copies only LogTimer.
            If other IsNot Nothing Then LogTimer = other.LogTimer
        End Sub

        Friend Sub HandleCloseTick(sender As Object, e As EventArgs)
            ' Each tick forwards to WriteRelHintLog.
            WriteRelHintLog()
        End Sub
    End Class

End Class
End Namespace
