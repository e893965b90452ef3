' Builds and maintains the specialist-teacher list grid, and regenerates or cancels the
' auto-scheduling preview for one teacher and subject. 재료읽기 loads class lists, weekly hour
' allocations and default rooms into form fields, and BuildListGrid, 경고칠하기 and the room combo use
' those fields to draw the list. 자동짜기다시 combines other teachers' saved cells with this teacher's
' cells as currently shown on the timetable, then returns a new preview state with the attempt
' count raised. Room tables use keys of the form "teacherId|subject", and a room picked in the
' list overrides the server default.
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model
Imports System.Web
Imports Microsoft.Web.WebView2.WinForms
Imports Microsoft.Web.WebView2.Core
Imports System.ComponentModel
Imports System.Text.Json

Namespace Forms

Partial Public Class JeondamBasicTukForm
    Inherits EduXtraForm

    ' 화면 그리기

    ' 반이 어느 학년에서 위치 몇번째인지 알려주는 도움책

    ' 교사별·과목별 주간 배당 시수표

    ' 기본 전용교실 자동 짜기

    ' 모양 요소

    ' 「✦ 자동으로 짜기」 미리보기 상태

    ' 배당시수표에 기록된 학기

    ' 특별실 목록

    Private Function 자동짜기다시(옛 As 미리보기상태) As 미리보기상태
        ' The cursor is saved here so the Finally block can restore it on every exit path,
        ' including the early Nothing returns.
        Dim 원래커서 As Cursor = Me.Cursor
        Try
            Me.Cursor = Cursors.WaitCursor
            ' The last argument here is True, whereas 재료읽기 passes False.
            Dim 자료 As JeondamAutoPlan.재료 = JeondamAutoPlan.재료모으기(sido, schoolFull, tyear, hakki, True)
            ' Only targets for this teacher and subject are scheduled, and targets without a row
            ' are skipped.
            Dim 내목표 As List(Of JeondamAutoPlan.목표) = 자료.목표들.Where(Function(t) t.줄 IsNot Nothing AndAlso t.줄.교사id = 옛.대상id AndAlso t.줄.과목 = 옛.대상과목).ToList()
            ' Other teachers come from stored data, but this teacher's own cells come from the
            ' grid below, so unsaved edits on screen count as occupied.
            Dim 남의칸 As List(Of JeondamAutoPlan.칸) = 자료.기존.Where(Function(t) t.교사id <> 옛.대상id).ToList()
            Dim 내칸 As List(Of JeondamAutoPlan.칸) = 화면칸읽기(옛.대상id)
            Dim 있는칸 As List(Of JeondamAutoPlan.칸) = 남의칸.Concat(내칸).ToList()
            ' Server default rooms are copied first, then any non-blank room chosen in the list
            ' overwrites the entry for the same key.
            Dim 방표 As New Dictionary(Of String, String)(자료.기본방, StringComparer.Ordinal)
            For Each 쌍 As KeyValuePair(Of String, String) In _기본방
                If If(쌍.Value, "").Trim() <> "" Then 방표(쌍.Key) = 쌍.Value.Trim()
            Next
            Dim 예상연간 As String = ""
            ' Stays -1 on the shuffled path, because only the annual-fit path fills this value and
            ' 예상연간.
            Dim 오차합 As Integer = -1
            Dim 결과 As JeondamAutoPlan.결과
            If 옛.연간맞춤 Then
                결과 = 연간맞춰짜기(옛.대상id, 옛.대상과목, 내칸, 방표, 옛.옵션, 옛.시도횟수 * 5, 예상연간, 오차합, 옛.새로짜기 AndAlso 내칸.Count = 0)
            Else
                ' The seed is derived, so the same _재시도씨앗 reproduces the same order. For example,
                ' seed 2 gives 2*7919+17 = 15855.
                Dim RandomSource As New Random(_재시도씨앗 * 7919 + 17)
                ' Sorting by a random key shuffles the targets, so each retry tries placing them
                ' in a different order.
                Dim 섞은목표 As List(Of JeondamAutoPlan.목표) = 내목표.OrderBy(Function(t) RandomSource.Next()).ToList()
                결과 = JeondamAutoPlan.짜기(섞은목표, 있는칸, 자료.방수용, 자료.울타리, 방표, 옛.옵션)
            End If
            ' Room-blocked slots are judged against existing cells plus everything just placed, so
            ' new placements are taken into account.
            Dim 방빈시간 As List(Of String) = JeondamAutoPlan.방때문에빈시간(옛.대상id, 내목표, 있는칸.Concat(결과.놓음).ToList(), 자료.방수용, 방표)
            Dim 새칸 As List(Of JeondamAutoPlan.칸) = 결과.놓음.Where(Function(t) t.교사id = 옛.대상id).ToList()
            ' If nothing could be placed for this teacher, there is no preview. For a fresh plan,
            ' the grid is first restored to the cells it had before.
            If 새칸.Count = 0 Then
                If 옛.새로짜기 AndAlso 옛.원래칸 IsNot Nothing Then
                    표비우기(옛.그리드)
                    칸되그리기(옛.그리드, 옛.원래칸)
                End If
                Return Nothing
            End If
            ' Most fields carry over from the old state, but the grid is re-read from the active
            ' one and the attempt count goes up by one.
            Return New 미리보기상태 With {
                .대상id = 옛.대상id,
                .대상이름 = 옛.대상이름,
                .대상과목 = 옛.대상과목,
                .내칸 = 내칸,
                .새칸 = 새칸,
                .남은과목 = 옛.남은과목,
                .목표합 = 내목표.Sum(Function(t) t.시수),
                .채운 = 결과.채운시수,
                .자리없음 = 결과.못놓음.Count,
                .못놓은것 = 결과.못놓음,
                .방빈시간 = 방빈시간,
                .교사명 = 옛.교사명,
                .그리드 = 활성그리드(),
                .학기 = hakki,
                .옵션 = 옛.옵션,
                .시도횟수 = 옛.시도횟수 + 1,
                .연간맞춤 = 옛.연간맞춤,
                .예상연간 = 예상연간,
                .오차합 = 오차합,
                .새로짜기 = 옛.새로짜기,
                .원래칸 = 옛.원래칸
            }
        Catch ex As Exception
            EduMsg.Show(Me, "다시 짜다 문제가 생겼습니다: " & ex.Message, "자동으로 짜기")
            Return Nothing
        Finally
            Me.Cursor = 원래커서
        End Try
    End Function

    Private Sub btnPreviewCancel_Click(sender As Object, e As EventArgs)
        미리보기취소()
    End Sub

    ''' <summary>
    ''' Clears preview cells, then gives every fresh-plan fragment its original cells back before
    ''' dropping the preview state.
    ''' </summary>
    Private Sub 미리보기취소()
        If _preview Is Nothing Then Return
        미리보기칸비우기()
        For Each 조각 As 미리보기상태 In 조각들()
            If 조각.새로짜기 AndAlso 조각.원래칸 IsNot Nothing Then
                표비우기(조각.그리드)
                칸되그리기(조각.그리드, 조각.원래칸)
            End If
        Next
        _preview = Nothing
        pnlPreview.Visible = False
        ' Layout and week refresh errors are ignored, so cancelling always hides the panel.
        Try
            Grid레이아웃()
        Catch
        End Try
        Try
            UpdateWeek()
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Scans 6 periods by 5 weekdays, where each weekday uses four columns: subject, grade, class
    ''' and room. Read errors end the scan and return the cells gathered so far.
    ''' </summary>
    Private Function 화면칸읽기(교사id As String) As List(Of JeondamAutoPlan.칸)
        Dim 목록 As New List(Of JeondamAutoPlan.칸)()
        Try
            Dim 시트 As SheetView = 활성그리드().ActiveSheet
            For 교시 As Integer = 0 To 5
                For 요일 As Integer = 0 To 4
                    ' Weekday 2 (Wednesday) starts at column 8, so its room is in column 11.
                    Dim 열 As Integer = 요일 * 4
                    Dim 과목 As String = If(시트.Cells(교시, 열 + 0).Text, "").Trim()
                    Dim 학년칸 As String = If(시트.Cells(교시, 열 + 1).Text, "").Trim()
                    Dim 반칸 As String = If(시트.Cells(교시, 열 + 2).Text, "").Trim()
                    If 과목 = "" OrElse 학년칸 = "" OrElse 반칸 = "" Then Continue For
                    Dim 학년 As Integer = 0
                    ' Only leading digits count as the grade, so "3학년" gives 3, and text starting
                    ' with a non-digit gives 0 and is skipped.
                    Integer.TryParse(New String(학년칸.TakeWhile(AddressOf Char.IsDigit).ToArray()), 학년)
                    Dim 반 As Integer = BanOf(반칸)
                    ' Periods are stored 1-based, so row 0 becomes period 1.
                    If 학년 <= 0 OrElse 반 <= 0 Then Continue For
                    목록.Add(New JeondamAutoPlan.칸 With {.교사id = 교사id, .요일 = 요일, .교시 = 교시 + 1, .과목 = 과목, .학년 = 학년, .반 = 반, .특별실 = If(시트.Cells(교시, 열 + 3).Text, "").Trim()})
                Next
            Next
        Catch
        End Try
        Return 목록
    End Function

    ''' <summary>
    ''' Draws a two-row header. Fixed and trailing columns span both rows, while each grade gets its
    ''' label in row 0 over its class numbers in row 1.
    ''' </summary>
    Private Sub BuildListGrid()
        Dim 시트 As SheetView = fpList.ActiveSheet
        Dim 머리 As String() = {"구분", "전담아이디", "전담과목", "담당학년", "특별실 ▾"}
        Dim 너비 As Integer() = {70, 108, 92, 116, 92}
        시트.RowCount = 0
        시트.ColumnCount = LC_COUNT
        시트.ColumnHeader.Visible = True
        시트.ColumnHeader.RowCount = 2
        시트.RowHeader.Visible = False
        ' Existing spans are removed first so a rebuild does not add spans on top of old ones.
        Try
            For 줄 As Integer = 0 To 1
                For 열 As Integer = 0 To LC_DESC
                    Try
                        시트.RemoveColumnHeaderSpanCell(줄, 열)
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
        For i As Integer = 0 To 머리.Length - 1
            시트.Columns(i).Width = 너비(i)
            시트.ColumnHeader.Cells(0, i).Value = 머리(i)
            Try
                시트.AddColumnHeaderSpanCell(0, i, 2, 1)
            Catch
            End Try
        Next
        For 학년 As Integer = 1 To 6
            Dim 반들 As List(Of Integer) = If(_반목록.ContainsKey(학년), _반목록(학년), New List(Of Integer)())
            ' Each grade has eight class slots. With 10 classes, only classes 1–8 get visible
            ' columns.
            Dim 반수 As Integer = Math.Min(반들.Count, 8)
            For 번째 As Integer = 1 To 8
                Dim 열 As Integer = 반열(학년, 번째)
                시트.Columns(열).Width = 27.0F
                ' Unused slots stay in the sheet but are hidden, so the column positions given by
                ' 반열 stay fixed.
                Dim 보임 As Boolean = 번째 <= 반수
                Try
                    시트.Columns(열).Visible = 보임
                Catch
                End Try
                시트.ColumnHeader.Cells(1, 열).Value = If(보임, 반들(번째 - 1).ToString(), "")
                시트.ColumnHeader.Cells(0, 열).Value = ""
            Next
            ' The grade label spans exactly the visible class columns and is skipped when a grade
            ' has no classes.
            If 반수 > 0 Then
                시트.ColumnHeader.Cells(0, 반열(학년, 1)).Value = 학년 & "학년"
                Try
                    시트.AddColumnHeaderSpanCell(0, 반열(학년, 1), 1, 반수)
                Catch
                End Try
            End If
        Next
        Dim 끝머리 As String() = {"합계", "총계", "저장하신분", "저장일시", "비고"}
        Dim 끝열 As Integer() = {LC_SUM, LC_GRAND, LC_MAKENAME, LC_MAKETIME, LC_DESC}
        Dim 끝너비 As Integer() = {62, 62, 88, 116, 152}
        For i As Integer = 0 To 끝머리.Length - 1
            시트.Columns(끝열(i)).Width = 끝너비(i)
            시트.ColumnHeader.Cells(0, 끝열(i)).Value = 끝머리(i)
            Try
                시트.AddColumnHeaderSpanCell(0, 끝열(i), 2, 1)
            Catch
            End Try
        Next
        For 줄 As Integer = 0 To 1
            For 열 As Integer = 0 To LC_DESC
                With 시트.ColumnHeader.Cells(줄, 열)
                    .BackColor = HeadBlue
                    .ForeColor = Color.White
                    .HorizontalAlignment = CellHorizontalAlignment.Center
                    .VerticalAlignment = CellVerticalAlignment.Center
                End With
                ' A heavy border marks where each grade's block starts.
                If 학년시작열인가(열) Then JeondamGridStyle.면얹기(시트.ColumnHeader.Cells(줄, 열), JeondamGridStyle.굵은선(), Nothing, Nothing, Nothing)
            Next
        Next
        시트.ColumnHeader.Rows(0).Height = 26.0F
        시트.ColumnHeader.Rows(1).Height = 22.0F
        For 열 As Integer = 0 To LC_DESC
            시트.Columns(열).HorizontalAlignment = CellHorizontalAlignment.Center
        Next
        시트.OperationMode = OperationMode.Normal
        시트.SelectionPolicy = SelectionPolicy.Single
        시트.Protect = True
        ' Freezing the first five columns keeps the category, ID, subject, grade and room columns
        ' visible while the grade blocks scroll.
        Try
            시트.FrozenColumnCount = 5
        Catch
        End Try
        Try
            fpList.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
            fpList.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        Catch
        End Try
        fpList.Font = New Font("맑은 고딕", 10.5F)
    End Sub

    ''' <summary>
    ''' Resets all lookup tables before loading, so a failed load leaves them empty instead of
    ''' stale.
    ''' </summary>
    Private Sub 재료읽기()
        _배당학기 = hakki
        _반목록 = New Dictionary(Of Integer, List(Of Integer))()
        _배당 = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))(StringComparer.Ordinal)
        ' The previous room choices are kept so they can win over freshly loaded defaults further
        ' down.
        Dim 옛방 As Dictionary(Of String, String) = _기본방
        _기본방 = New Dictionary(Of String, String)(StringComparer.Ordinal)
        Try
            Dim 교사들 As List(Of Dictionary(Of String, String)) = EduApiClient.TukTeacherLoad(sido, schoolFull, tyear)
            If 교사들 IsNot Nothing Then
                For Each 교사 As Dictionary(Of String, String) In 교사들
                    Dim id As String = If(교사.ContainsKey("id"), If(교사("id"), "").Trim(), "")
                    ' Subjects and rooms are matched by position. For "국어, 음악" and "|음악실", 국어 gets
                    ' no room and 음악 gets 음악실.
                    Dim 과목들 As String() = If(교사.ContainsKey("subjects"), If(교사("subjects"), ""), "").Split(New String() {", "}, StringSplitOptions.RemoveEmptyEntries)
                    Dim 방들 As String() = If(교사.ContainsKey("room"), If(교사("room"), ""), "").Split("|"c)
                    For j As Integer = 0 To 과목들.Length - 1
                        Dim 방 As String = If(j < 방들.Length, 방들(j).Trim(), "")
                        ' When the room list has only one entry (as in the fallback), no room name
                        ' is rejected.
                        If 방 <> "" AndAlso 방이름목록().Length > 1 AndAlso Not 방이름목록().Contains(방) Then 방 = ""
                        Dim 방키 As String = id & "|" & 과목들(j).Trim()
                        ' A teacher-record room is added only when no earlier choice exists for
                        ' that key.
                        If id <> "" AndAlso 방 <> "" AndAlso Not 옛방.ContainsKey(방키) Then 옛방(방키) = 방
                    Next
                Next
            End If
        Catch
        End Try
        ' Class lists and default rooms are replaced from gathered data, then the kept choices are
        ' laid back over them.
        Try
            Dim 자료 As JeondamAutoPlan.재료 = JeondamAutoPlan.재료모으기(sido, schoolFull, tyear, hakki, False)
            If 자료 Is Nothing Then Return
            _반목록 = 자료.반목록
            _기본방 = 자료.기본방
            If 옛방 IsNot Nothing Then
                For Each 쌍 As KeyValuePair(Of String, String) In 옛방
                    If If(쌍.Value, "").Trim() <> "" Then _기본방(쌍.Key) = 쌍.Value.Trim()
                Next
            End If
            For Each 항목 As JeondamAutoPlan.목표 In 자료.목표들
                If 항목 Is Nothing OrElse 항목.줄 Is Nothing Then Continue For
                Dim 키 As String = 항목.줄.교사id & "|" & 항목.줄.과목
                If Not _배당.ContainsKey(키) Then _배당(키) = New Dictionary(Of Integer, Dictionary(Of Integer, Integer))()
                If Not _배당(키).ContainsKey(항목.학년) Then _배당(키)(항목.학년) = New Dictionary(Of Integer, Integer)()
                ' Allocation is nested as key → grade → class → weekly hours. A repeated target
                ' for the same class overwrites the earlier one.
                _배당(키)(항목.학년)(항목.반) = 항목.시수
            Next
        Catch ex As Exception
            EduMsg.Show(Me, "배당 자료를 읽다 문제가 생겼습니다: " & ex.Message, "전담 시간표")
        End Try
    End Sub

    ''' <summary>
    ''' Each warning maps a list row to the grades where that teacher's subject is missing.
    ''' </summary>
    Private Sub 경고칠하기(s As SheetView)
        Dim 연빨강 As Color = Color.FromArgb(255, 226, 226)
        Dim 진빨강 As Color = Color.FromArgb(192, 40, 40)
        For Each 경고 As KeyValuePair(Of Integer, List(Of Integer)) In _경고줄
            Dim 줄 As Integer = 경고.Key
            ' Rows outside both the teacher list and the sheet are skipped.
            If 줄 < 0 OrElse 줄 >= teachers.Count OrElse 줄 >= s.RowCount Then Continue For
            Dim 교사 As TeacherRow = teachers(줄)
            For Each 학년 As Integer In 경고.Value
                Dim 반들 As List(Of Integer) = If(_반목록.ContainsKey(학년), _반목록(학년), New List(Of Integer)())
                Dim 반수 As Integer = Math.Min(반들.Count, 8)
                For 번째 As Integer = 1 To 반수
                    Dim 열 As Integer = 반열(학년, 번째)
                    ' Only filled class cells are tinted, so empty slots stay uncoloured.
                    If If(s.Cells(줄, 열).Text, "").Trim() = "" Then Continue For
                    s.Cells(줄, 열).BackColor = 연빨강
                    s.Cells(줄, 열).ForeColor = 진빨강
                Next
            Next
            ' Grades are joined with "·", so grades 3 and 5 give "⚠3·5학년엔 … 없어요".
            s.Cells(줄, LC_DESC).Text = "⚠" & String.Join("·", 경고.Value) & "학년엔 " & 교사.Subject & " 없어요"
            s.Cells(줄, LC_DESC).ForeColor = 진빨강
            s.Cells(줄, LC_DESC).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            s.Cells(줄, LC_SUBJ).ForeColor = 진빨강
            s.Cells(줄, LC_SUBJ).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
        Next
    End Sub

    ''' <summary>
    ''' Loads the room names once and caches them. If loading fails, the cache is a one-element
    ''' list, so later calls do not retry.
    ''' </summary>
    Private Function 방이름목록() As String()
        If _방이름 Is Nothing Then
            Try
                _방이름 = ReadRooms()
            Catch
                _방이름 = New String() {""}
            End Try
        End If
        Return _방이름
    End Function

    Private Sub 특별실칸꾸미기(s As SheetView, row As Integer)
        Try
            Dim 고르기 As New ComboBoxCellType With {.Editable = False, .Items = 방이름목록(), .MaxDrop = 20}
            With s.Cells(row, LC_ROOM)
                .CellType = 고르기
                ' The sheet is protected, so the room cell has to be unlocked to make the combo
                ' selectable.
                .Locked = False
                .BackColor = Color.White
                .ForeColor = Color.FromArgb(20, 30, 45)
                .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
            End With
            JeondamGridStyle.면얹기(s.Cells(row, LC_ROOM), New FarPoint.Win.ComplexBorderSide(clr고침테두리, 1), New FarPoint.Win.ComplexBorderSide(clr고침테두리, 1), New FarPoint.Win.ComplexBorderSide(clr고침테두리, 1), New FarPoint.Win.ComplexBorderSide(clr고침테두리, 1))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Stores the picked room, then pushes it into this teacher's visible timetable cells if the
    ''' timetable can be edited.
    ''' </summary>
    Private Sub On특별실고름(row As Integer)
        If row < 0 OrElse row >= teachers.Count Then Return
        Dim 시트 As SheetView = fpList.ActiveSheet
        Dim 교사 As TeacherRow = teachers(row)
        Dim 방 As String = If(시트.Cells(row, LC_ROOM).Text, "").Trim()
        Dim 키 As String = 교사.Id & "|" & 교사.Subject
        _기본방(키) = 방
        ' The timetable shown must be this teacher's, so the method stops if selecting the row did
        ' not take effect.
        If curIdx <> row Then
            SelectTeacher(row)
            If curIdx <> row Then Return
        End If
        ' When editing is not allowed, the list is reloaded, but the room choice stays in _기본방 for
        ' later auto-scheduling.
        If Not EnsureEditable() Then
            LoadTeachers()
        Else
            Dim 표 As SheetView = 활성그리드().ActiveSheet
            Dim 바꾼수 As Integer = 0
            For 교시 As Integer = 0 To 5
                For 요일 As Integer = 0 To 4
                    Dim 열 As Integer = 요일 * 4
                    ' Matching is by subject text only, so every cell with this subject gets the
                    ' room.
                    If If(표.Cells(교시, 열 + 0).Text, "").Trim() <> If(교사.Subject, "").Trim() Then Continue For
                    ' Cells that already have this room are not counted, so the message reports
                    ' real changes.
                    If If(표.Cells(교시, 열 + 3).Text, "") = 방 Then Continue For
                    표.Cells(교시, 열 + 3).Text = 방
                    바꾼수 += 1
                Next
            Next
            ' The form is marked dirty only when a cell changed. Otherwise, the room is kept for
            ' the next auto-schedule.
            If 바꾼수 > 0 Then
                dirty = True
                lblWho.Text = String.Format("* {0} 선생님 {1} — 특별실을 「{2}」로 {3}칸 바꿨습니다. [전담 시간표 저장하기]를 눌러야 남습니다.", 교사.Name, 교사.Subject, If(방 = "", "(없음)", 방), 바꾼수)
            Else
                lblWho.Text = String.Format("* {0} 선생님 {1} — 아직 짜 둔 칸이 없어, [✦ 자동으로 짜기] 때 「{2}」를 씁니다.", 교사.Name, 교사.Subject, If(방 = "", "(없음)", 방))
            End If
        End If
    End Sub

End Class

End Namespace
