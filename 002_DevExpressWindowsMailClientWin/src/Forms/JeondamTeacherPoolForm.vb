' Builds the per-slot teacher grid for a semester plan on an FpSpread sheet whose columns sit at
' fixed indices. It derives the grade and class column positions and draws thick separator
' borders. It loads and caches the school's special-room list with capacities and fills empty room
' cells from it. It can also copy the current plan to the other semester after comparing it with
' that semester's server totals. The room list and its capacities are cached per sido|schoolFull
' and reset when that identity changes, so every room lookup goes through 방목록207.
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Number of teacher slots scanned by the room suggester; slot g maps to a letter with Chr(65 +
    ''' g - 1), so the slots run from A to T.
    ''' </summary>
    Private Const SLOT_COUNT As Integer = 20

    Private Const COL_SEQ As Integer = 0
    Private Const COL_SLOT As Integer = 1
    Private Const COL_NAME As Integer = 2
    Private Const COL_TARGET As Integer = 3
    Private Const COL_SUBJCNT As Integer = 4
    Private Const COL_SUBJDISP As Integer = 5
    ''' <summary>
    ''' The subject columns start here, at 6, and run up to the grade selector at 11.
    ''' </summary>
    Private Const COL_SUBJ1 As Integer = 6
    Private Const COL_GRADESEL As Integer = 11
    Private Const COL_GRADE1 As Integer = 13
    Private Const COL_BASIS As Integer = 19
    Private Const COL_TIME As Integer = 20
    Private Const COL_DIFF As Integer = 21
    Private Const COL_DESC As Integer = 22

    Private Const MAX_BAN As Integer = 8
    Private Const COLS_PER_GRADE As Integer = 9
    ''' <summary>
    ''' Each grade block has 9 columns: a summary column followed by MAX_BAN class columns. Grade 6,
    ''' class 8 lands on 76, just before COL_ALLOC_SUM.
    ''' </summary>
    Private Const COL_G_BASE As Integer = 23

    Private Const COL_ALLOC_SUM As Integer = 77
    Private Const COL_GRAND As Integer = 78
    Private Const COL_SUM_OTHER As Integer = 79
    Private Const COL_BIGO As Integer = 81
    ''' <summary>
    ''' COL_BIGO and COL_LAST are both 81, so the remarks column is the sheet's last column.
    ''' </summary>
    Private Const COL_LAST As Integer = 81

    Private Const ROWS_PER_SLOT As Integer = 4
    Private Const HEADER_ROWS As Integer = 2

    Private _방목록캐시 As String()

    Private _타학기캐시키 As String
    Private _타전담칸캐시 As Dictionary(Of Integer, Integer)
    Private _타비교과칸캐시 As Dictionary(Of Integer, Integer)

    Private _비교과자리 As BigyoRoster.비교과자리
    Private cboYear207 As ComboBox
    Private _popup As Form
    Private fpMatrix As FpSpread
    Private lblMatrixTotal As Label
    ''' <summary>
    ''' The matrix sheet uses its own column indices, separate from the teacher grid's COL_
    ''' constants.
    ''' </summary>
    Private Const MC_SUBJ As Integer = 0
    Private Const MC_SUM As Integer = 7
    Private Const MC_ROOM As Integer = 8

    Private resultPanel As Panel
    Private dgvResult As DataGridView
    Private Const 안개수 As Integer = 3
    Private lbl학기다름 As Label
    ''' <summary>
    ''' Keys have the form "slot|key" with summed hours for the other semester; Nothing means it is
    ''' not loaded, so the copy-to-other-semester prompt is skipped.
    ''' </summary>
    Private _타학기서버과목합 As Dictionary(Of String, Integer)

    Private btnAITalk As Button

    Private _btnLoadOrigColor As Color
    Private _btnSaveOrigColor As Color
    Private _lblSave As Label
    ''' <summary>
    ''' Slot rows kept from the last load; 다른학기도저장물음 turns them into the slot list sent with the
    ''' other semester's sync.
    ''' </summary>
    Private _마지막slots As List(Of Dictionary(Of String, String))

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    <DllImport("user32.dll")>
    Private Shared Function PrintWindow(h As IntPtr, hdc As IntPtr, f As UInteger) As Boolean
    End Function

    ''' <summary>
    ''' Grade g's summary column is 23 + (g - 1) * 9; for example, g = 3 gives 41.
    ''' </summary>
    Private Function 학년요약열(g As Integer) As Integer
        Return COL_G_BASE + (g - 1) * COLS_PER_GRADE
    End Function
    ''' <summary>
    ''' Class b of grade g comes b columns after its summary column; for example, g = 2, b = 3 gives
    ''' 32 + 3 = 35.
    ''' </summary>
    Private Function 학년반열(g As Integer, b As Integer) As Integer
        Return 학년요약열(g) + b
    End Function
    Private Shared Sub 면얹기(s As SheetView, r As Integer, c As Integer,
                           왼 As ComplexBorderSide,
                           위 As ComplexBorderSide,
                           오 As ComplexBorderSide,
                           아래 As ComplexBorderSide)
        JeondamGridStyle.면얹기(s, r, c, 왼, 위, 오, 아래)
    End Sub
    ''' <summary>
    ''' True for the first class column of each grade (24, 33, 42, 51, 60, 69) and for the
    ''' allocation-sum and remarks columns. These are the columns that open a visual block.
    ''' </summary>
    Private Function 학년시작열인가(c As Integer) As Boolean
        For g As Integer = 1 To 6
            If c = 학년반열(g, 1) Then Return True
        Next
        If c = COL_ALLOC_SUM OrElse c = COL_BIGO Then Return True
        Return False
    End Function
    Private Sub 세로끝선긋기(s As SheetView)
        Try
            ' Rows 0 and 1 are headers, so drawing starts at row 2. Hidden rows are skipped.
            Dim nRow As Integer = Math.Min(s.RowCount - 1, ROW_FIN_YR)
            For r As Integer = 2 To nRow
                If Not s.GetRowVisible(r) Then Continue For
                For Each c As Integer In {COL_ALLOC_SUM, COL_BIGO}
                    Dim rr As Integer = r
                    Try
                        ' Inside a merged cell the border has to go on the span's anchor row, so
                        ' rr is moved there. A failed span lookup keeps the current row.
                        Dim sp As CellRange = s.GetSpanCell(r, c)
                        If sp IsNot Nothing Then rr = sp.Row
                    Catch
                    End Try
                    면얹기(s, rr, c, New ComplexBorderSide(clr구분선, 2), Nothing,
                           If(c = COL_BIGO, New ComplexBorderSide(clr구분선, 2), Nothing), Nothing)
                Next
            Next
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' Finds which grade and class a column index belongs to. Any other column returns a
    ''' two-element array {0, 0}.
    ''' </summary>
    Private Function 반칸찾기(col As Integer) As Integer()
        For g As Integer = 1 To 6
            For b As Integer = 1 To MAX_BAN
                If col = 학년반열(g, b) Then Return New Integer() {g, b}
            Next
        Next
        Return New Integer(1) {}
    End Function
    Private ReadOnly Property ROW_BAN_SUM As Integer
        Get
            Return 82
        End Get
    End Property

    Private Function 방목록207() As String()
        ' The cache is keyed by region and school together, so switching school drops both the
        ' room list and the capacities.
        Dim 신원 As String = sido & "|" & schoolFull
        If _방목록신원 <> 신원 Then
            _방목록캐시 = Nothing
            _방용량.Clear()
            _방목록신원 = 신원
        End If
        If _방목록캐시 IsNot Nothing Then Return _방목록캐시
        ' The list always begins with an empty entry, so a list of length 1 means no rooms were
        ' loaded.
        Dim 목록 As New List(Of String) From {""}
        Try
            Dim 방행들 As List(Of Dictionary(Of String, String)) = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukClassLoad(sido, schoolFull)
            If 방행들 IsNot Nothing Then
                For Each 방행 As Dictionary(Of String, String) In 방행들
                    Dim 이름 As String = If(방행("name"), "").Trim()
                    Dim 수 As Integer = 1
                    ' A missing or unparsable count ends up as at least 1: a failed TryParse
                    ' yields 0, and Math.Max then raises it to 1.
                    If 방행.ContainsKey("count") Then Integer.TryParse(If(방행("count"), "1"), 수)
                    If 이름 <> "" AndAlso Not 목록.Contains(이름) Then
                        목록.Add(이름)
                        _방용량(이름) = Math.Max(1, 수)
                    End If
                Next
            End If
        Catch
        End Try
        ' The list is cached even if the service call threw. Only the blank entry is kept in that
        ' case, and it stays until the school identity changes.
        _방목록캐시 = 목록.ToArray()
        Return _방목록캐시
    End Function
    ''' <summary>
    ''' Returns the trimmed name if it is a known room. If no rooms are loaded, the name passes
    ''' through unchanged. Otherwise an unknown name is recorded once in _걸러진방 and cleared to "".
    ''' </summary>
    Private Function 방정본화(rm As String) As String
        Dim t As String = If(rm, "").Trim()
        If t = "" Then Return ""
        Dim 목록 As String() = 방목록207()
        If 목록.Contains(t) Then Return t
        If 목록.Length <= 1 Then Return t
        If Not _걸러진방.Contains(t) Then _걸러진방.Add(t)
        Return ""
    End Function
    Private Sub 학기다름배지갱신()
        Try
            If btn학기(1) Is Nothing Then Exit Sub
            If lbl학기다름 Is Nothing Then
                ' The label is created once and added to the parent of the second semester button.
                ' Later calls only move it and toggle its visibility.
                lbl학기다름 = New Label() With {
                    .Text = "⚠ 1·2학기 다름",
                    .AutoSize = True,
                    .Font = New Font("맑은 고딕", 8.75F, FontStyle.Bold),
                    .ForeColor = Color.FromArgb(255, 205, 120),
                    .BackColor = Color.Transparent,
                    .Visible = False
                }
                btn학기(2).Parent.Controls.Add(lbl학기다름)
                lbl학기다름.BringToFront()
            End If
            lbl학기다름.Location = New Point(btn학기(2).Right + 10, btn학기(2).Top + 7)
            lbl학기다름.Visible = JeondamPlanStore.두학기다른가(_sel안)
        Catch
        End Try
    End Sub
    Private Sub 다른학기도저장물음()
        Try
            Dim 이번학기 As String = JeondamPlanStore.학기
            Dim 다른학기 As String = If(이번학기 = "1학기", "2학기", "1학기")
            If _타학기서버과목합 Is Nothing Then Exit Sub
            ' An empty server map means the other semester has no allocation at all, so no
            ' comparison is needed.
            Dim 빔 As Boolean = (_타학기서버과목합.Count = 0)
            Dim 같음 As Boolean = False
            If Not 빔 Then
                같음 = True
                Try
                    For Each t As DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.TeacherAlloc In SnapshotFromGrid()
                        Dim 이번총 As New Dictionary(Of String, Integer)
                        ' Per-key totals come from the class-level map when it has entries.
                        ' Otherwise each triple adds hours times that key's class count; for
                        ' example, 2 hours across 5 classes adds 10.
                        If t.BanMap IsNot Nothing AndAlso t.BanMap.Count > 0 Then
                            For Each gKv In t.BanMap
                                For Each bKv In gKv.Value
                                    For Each sKv In bKv.Value
                                        이번총(gKv.Key) = If(이번총.ContainsKey(gKv.Key), 이번총(gKv.Key), 0) + sKv.Value
                                    Next
                                Next
                            Next
                        Else
                            If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()
                            For Each tr In t.GetHourTriples()
                                Dim 학급수 As Integer = If(_classMapCache IsNot Nothing AndAlso _classMapCache.ContainsKey(tr.Item2), _classMapCache(tr.Item2), 0)
                                이번총(tr.Item1) = If(이번총.ContainsKey(tr.Item1), 이번총(tr.Item1), 0) + tr.Item3 * 학급수
                            Next
                        End If
                        Dim sp As String = If(t.Slot, "").Trim()
                        For Each kv In 이번총
                            Dim key As String = sp & "|" & kv.Key
                            Dim 서버 As Integer = If(_타학기서버과목합.ContainsKey(key), _타학기서버과목합(key), 0)
                            ' Any key whose local total differs from the server's total under
                            ' "slot|key" marks the semesters as different, and the scan stops.
                            If 서버 <> kv.Value Then 같음 = False : Exit For
                        Next
                        If 같음 Then
                            For Each key In _타학기서버과목합.Keys
                                ' The reverse check: a server key for this slot with positive
                                ' hours but no local total also counts as a difference.
                                If key.StartsWith(sp & "|") AndAlso _타학기서버과목합(key) > 0 AndAlso Not 이번총.ContainsKey(key.Substring(sp.Length + 1)) Then 같음 = False : Exit For
                            Next
                        End If
                        If Not 같음 Then Exit For
                    Next
                Catch
                End Try
            End If
            ' If the other semester is empty and the current one is 1학기, the copy happens without
            ' asking. Otherwise a No answer cancels the copy.
            Dim 양학기빔같음 As Boolean = (빔 AndAlso 이번학기 = "1학기")
            If Not 양학기빔같음 Then
                If Not (DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(If(빔, 다른학기 & "에 배정이 없습니다. 같게 저장할까요?",
                                If(같음, 다른학기 & " 배정이 지금 것과 같습니다. " & 다른학기 & "도 같게 다시 저장할까요?",
                                   다른학기 & " 배정이 지금 것과 다릅니다. " & 다른학기 & "도 같게 저장할까요?")),
                                 "연간(두 학기) 저장", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes) Then Exit Sub
            End If
            Dim 보낼 As List(Of DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.TeacherAlloc) = SnapshotFromGrid()
            Dim prev학기 As String = JeondamPlanStore.학기
            ' The store's semester is switched only for the duration of Save안. Finally restores it
            ' even when the save throws, so later saves still target the current semester.
            Try
                JeondamPlanStore.학기 = 다른학기
                JeondamPlanStore.Save안(_sel안, 보낼)
            Finally
                JeondamPlanStore.학기 = prev학기
            End Try
            Dim slots다른 As List(Of Dictionary(Of String, String)) = Nothing
            If _마지막slots IsNot Nothing Then
                slots다른 = New List(Of Dictionary(Of String, String))
                For Each sl In _마지막slots
                    ' Slots with a blank jname are left out of the list sent for the other
                    ' semester.
                    If If(sl("jname"), "").Trim() = "" Then Continue For
                    slots다른.Add(New Dictionary(Of String, String) From {
                        {"id", sl("id")}, {"name", sl("jname")}, {"subjects", sl("subject")},
                        {"grades", sl("grade")}, {"gCount", sl("gCount")}})
                Next
            End If
            Dim r = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamAllocSync.계획을208로(sido, schoolFull, tyear, 다른학기, _banHours, _subjHours, True, slots다른)
            If r.오류 <> "" Then
                Me.lblStatus.Text &= "   ⚠" & 다른학기 & " 반영: " & r.오류
            Else
                ' In the first message only {1} (rows) and {2} (hours) are used; {0} is the
                ' semester name in the second.
                Me.lblStatus.Text &= String.Format(If(양학기빔같음, "   · 2학기 배정이 없어 1학기 내용을 2학기에도 저장했습니다({1}줄 {2}시간)", "   · {0}에도 같게 저장했습니다({1}줄 {2}시간)"), 다른학기, r.줄수, r.시간합)
            End If
            학기다름배지갱신()
        Catch ex As Exception
            Me.lblStatus.Text &= "   ⚠다른 학기 저장 실패: " & ex.Message
        End Try
    End Sub
    Private Sub 특별실자동제안()
        Try
            Dim s = Me.fpTeacher.ActiveSheet
            Dim 방들 As String() = 방목록207()
            Dim 채운칸 As Integer = 0
            ' Starts from how many times each room is already assigned, so new suggestions respect
            ' the existing load.
            Dim 사용 As New Dictionary(Of String, Integer)(StringComparer.Ordinal)
            For Each kv In _방배정
                Dim rr As String = If(kv.Value, "").Trim()
                If rr <> "" Then 사용(rr) = If(사용.ContainsKey(rr), 사용(rr), 0) + 1
            Next
            For g As Integer = 1 To SLOT_COUNT
                Dim 첫 As Integer = 슬롯첫행(g)
                If Not s.Rows(첫).Visible Then Continue For
                ' Each visible slot covers _슬롯줄수(g) rows from its first row, with at least one row
                ' checked.
                Dim 마 As Integer = Math.Max(0, _슬롯줄수(g) - 1)
                For 오 As Integer = 0 To 마
                    Dim 행 As Integer = 첫 + 오
                    ' Rooms already filled in and rows with no subject text are left untouched.
                    If If(s.Cells(행, COL_ROOM).Value, "").ToString().Trim() <> "" Then Continue For
                    Dim sg As String = If(s.Cells(행, COL_SUBJDISP).Value, "").ToString().Trim()
                    If sg = "" Then Continue For
                    Dim 후보 As New List(Of String)
                    For Each rm As String In 방들
                        ' A room is a candidate when its name contains the subject text.
                        If rm <> "" AndAlso rm.Contains(sg) Then 후보.Add(rm)
                    Next
                    If 후보.Count = 0 Then Continue For
                    Dim 고름 As String = ""
                    For Each rm As String In 후보
                        Dim 찬 As Integer = If(사용.ContainsKey(rm), 사용(rm), 0)
                        Dim 용량 As Integer = If(_방용량.ContainsKey(rm), _방용량(rm), 1)
                        ' The first candidate still under its capacity is taken.
                        If 찬 < 용량 Then 고름 = rm : Exit For
                    Next
                    ' If every candidate is full, the least-used candidate is taken. OrderBy is
                    ' stable, so ties go to the earliest in list order.
                    If 고름 = "" Then 고름 = 후보.OrderBy(Function(x) If(사용.ContainsKey(x), 사용(x), 0)).First()
                    s.Cells(행, COL_ROOM).Value = 고름
                    ' The assignment key joins the slot letter, "-교사", a ChrW(2) separator and the
                    ' subject. For example, slot 3 with the same subject on two rows shares one
                    ' "C-…" key, and the later row's room wins.
                    Dim 키 As String = Chr(65 + g - 1) & "-교사" & ChrW(2) & sg
                    _방배정(키) = 고름
                    사용(고름) = If(사용.ContainsKey(고름), 사용(고름), 0) + 1
                    채운칸 += 1
                Next
            Next
            방경고칠()
            Dim 겹침 As Integer = 0
            For g As Integer = 1 To SLOT_COUNT
                Dim 첫 As Integer = 슬롯첫행(g)
                If Not s.Rows(첫).Visible Then Continue For
                Dim 마 As Integer = Math.Max(0, _슬롯줄수(g) - 1)
                For 오 As Integer = 0 To 마
                    ' After 방경고칠, cells with this yellow background are counted as suspected room
                    ' clashes.
                    If s.Cells(첫 + 오, COL_ROOM).BackColor = Color.FromArgb(255, 249, 196) Then 겹침 += 1
                Next
            Next
            ' A clash warning takes precedence over the fill report, so only one of the two
            ' messages is added.
            If 겹침 > 0 Then
                Me.lblStatus.Text &= String.Format("   ⚠특별실 겹침 의심 {0}칸(노란 칸) — 동시사용 수(특별실 등록)를 확인하세요.", 겹침)
            ElseIf 채운칸 > 0 Then
                Me.lblStatus.Text &= String.Format("   · 특별실 {0}칸을 과목 이름으로 제안해 채웠습니다(바꿀 수 있습니다).", 채운칸)
            End If
        Catch
        End Try
    End Sub
    ''' <summary>
    ''' The active sum column depends on the semester: 79 for 2학기 and 77 otherwise.
    ''' </summary>
    Private Function 현열() As Integer
        Return If(JeondamPlanStore.학기 = "2학기", COL_SUM_OTHER, COL_ALLOC_SUM)
    End Function

End Class
End Namespace
