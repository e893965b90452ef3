Imports System.Threading
Imports Microsoft.Win32
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamBasicTukForm
    Inherits EduXtraForm

    ''' <summary>「✦ 자동으로 짜기」 미리보기 — 한 학기에 한 조각, 다른학기는 두 학기를 함께 짤 때의 둘째 조각.</summary>
    Private Class 미리보기상태
        ''' <summary>
        ''' Holds one piece of an auto-plan preview. 다른학기 links the second semester's piece when
        ''' both semesters are planned in one run, and 조각들 follows that link to list the pieces.
        ''' </summary>
        Public 대상id As String = ""
        Public 대상이름 As String = ""
        Public 대상과목 As String = ""
        Public 교사명 As String = ""
        Public 학기 As String = ""
        Public 내칸 As New List(Of JeondamAutoPlan.칸)
        Public 새칸 As New List(Of JeondamAutoPlan.칸)
        ''' <summary>
        ''' 원래칸 is set only when this semester is being replanned from scratch; it keeps the cells
        ''' read from the screen before the grid was wiped. In every other case it stays Nothing.
        ''' </summary>
        Public 원래칸 As List(Of JeondamAutoPlan.칸)
        Public 남은과목 As New List(Of String)
        Public 목표합 As Integer
        Public 채운 As Integer
        Public 자리없음 As Integer
        Public 못놓은것 As New List(Of String)
        Public 방빈시간 As New List(Of String)
        Public 그리드 As FpSpread
        Public 옵션 As JeondamAutoPlan.짜기옵션
        Public 시도횟수 As Integer
        Public 연간맞춤 As Boolean
        Public 예상연간 As String = ""
        ''' <summary>
        ''' -1 is the starting value. 연간맞춰짜기 returns an error total through its ByRef parameter of
        ''' the same name.
        ''' </summary>
        Public 오차합 As Integer = -1
        Public 새로짜기 As Boolean
        Public 다른학기 As 미리보기상태
    End Class

    ''' <summary>명단 불러오기의 뒷일 — 내 줄 찾기, 다른 선생님 잠금 여부 미리 묻기.</summary>
    Private NotInheritable Class TeacherLoadState
        ''' <summary>
        ''' Others pairs an Integer with a teacher name, and only Item2, the name, is sent to the
        ''' lock query. Owner is the form whose unlockedTeachers set collects the results.
        ''' </summary>
        Public Owner As JeondamBasicTukForm
        Public Others As List(Of Tuple(Of Integer, String))
        Public MyKey As String

        ''' <summary>
        ''' Matches a row when its normalized name equals MyKey. MatchFallback is the looser check
        ''' that goes through JeondamAuth.IsMine with the owner's myName.
        ''' </summary>
        Friend Function MatchPrimary(t As TeacherRow) As Boolean
            Return NormNm(t.Name) = MyKey
        End Function

        Friend Function MatchFallback(t As TeacherRow) As Boolean
            Return JeondamAuth.IsMine(Owner.myName, t.Name)
        End Function

        ''' <summary>잠기지 않은 선생님은 미리 풀림 목록에 넣어 고를 때 서버를 다시 묻지 않게 한다.</summary>
        Friend Sub RunBackground()
            ' If the lock query throws for a name, that teacher is skipped. A result of 1 also
            ' skips the teacher. Any other result queues an add to unlockedTeachers on the form's
            ' UI thread through BeginInvoke. If BeginInvoke itself throws, as it does when the
            ' form has no window handle, the loop stops, because no later add could be delivered
            ' either.
            For Each o In Others
                Dim 이름 = o.Item2
                Dim 잠김 As Integer
                Try
                    잠김 = JeondamAuth.잠겼나(이름)
                Catch
                    Continue For
                End Try
                If 잠김 = 1 Then Continue For
                Try
                    Owner.BeginInvoke(New MethodInvoker(Sub() Owner.unlockedTeachers.Add(이름)))
                Catch
                    Exit For
                End Try
            Next
        End Sub
    End Class

    Public Sub New()
        InitializeComponent()
        ' Null settings become empty strings. A school name without the "초등학교" suffix gets it
        ' appended, so "X" becomes "X초등학교", while an empty name stays empty.
        sido = If(AppSettings.gCity, "")
        schoolFull = If(AppSettings.gSchool, "")
        If schoolFull <> "" AndAlso Not schoolFull.EndsWith("초등학교") Then schoolFull &= "초등학교"
        tyear = AppSettings.gYear
        hakki = "1학기"
        teachers = New List(Of TeacherRow)()
        curIdx = -1
        myName = If(AppSettings.gTeacher, "").Trim()
        unlockedTeachers = New HashSet(Of String)()
        declinedTeachers = New HashSet(Of String)()
        ' Both semester keys are seeded here because OnSave indexes hiddenSem(hk) for both grids
        ' without checking that the key exists.
        hiddenSem = New Dictionary(Of String, List(Of Dictionary(Of String, String))) From {
            {"1학기", New List(Of Dictionary(Of String, String))()}, {"2학기", New List(Of Dictionary(Of String, String))()}}
        _배당T2 = New Dictionary(Of String, List(Of Dictionary(Of String, String)))()
        _subjectListSem = New Dictionary(Of String, HashSet(Of String))()
        _sideMap = New List(Of Integer)()
        _반목록 = New Dictionary(Of Integer, List(Of Integer))()
        _배당 = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer)))(StringComparer.Ordinal)
        _기본방 = New Dictionary(Of String, String)(StringComparer.Ordinal)
        dayNames = {"월", "화", "수", "목", "금"}
        clr못고침 = Color.FromArgb(244, 246, 249)
        clr못고침글 = Color.FromArgb(55, 65, 80)
        clr고침테두리 = Color.FromArgb(120, 160, 210)
        HeadBlue = Color.FromArgb(52, 93, 150)
        DayBlue = Color.FromArgb(31, 70, 120)
        clr미리보기 = Color.FromArgb(255, 240, 190)
        _경고줄 = New Dictionary(Of Integer, List(Of Integer))()
        clr짤과목 = Color.FromArgb(255, 244, 214)
        _학기요약캐시 = New Dictionary(Of String, Tuple(Of String, String))()
        _학기줄캐시 = New Dictionary(Of String, List(Of Tuple(Of String, String, String(), Integer)))()
        _미니표원본 = New Dictionary(Of Integer, String())()
        clr놓을수있음 = Color.FromArgb(220, 242, 222)
        clr다른반가능 = Color.FromArgb(255, 246, 208)
        clr겹침 = Color.FromArgb(255, 222, 222)
        clr특별실 = Color.FromArgb(234, 224, 248)
        clr수업밖 = Color.FromArgb(228, 228, 228)
        ' fpGrid is the editing target until the Load handler picks the first visible semester.
        _activeGrid = fpGrid

        AddHandler btnHwpTop.Click, AddressOf btnHwpTop_Click
        AddHandler btnQuery.Click, Sub(s, ev) LoadTeachers()
        AddHandler btnPreviewApply.Click, AddressOf btnPreviewApply_Click
        AddHandler btnPreviewRetry.Click, AddressOf btnPreviewRetry_Click
        AddHandler btnPreviewCancel.Click, AddressOf btnPreviewCancel_Click
        AddHandler btnYear.Click, AddressOf btnYear_Click
        AddHandler btnNew.Click, AddressOf OnNew
        AddHandler btnAutoPlan.Click, AddressOf OnAutoPlan
        AddHandler btnShowFree.Click, AddressOf btnShowFree_Click
        AddHandler btnSave.Click, AddressOf OnSave
        AddHandler btnCopy.Click, AddressOf OnCopy
        AddHandler btnHwpAll.Click, AddressOf btnHwpAll_Click
        AddHandler btnLoadOther.Click, AddressOf OnLoadOther
        AddHandler btnAllocDetail.Click, AddressOf 배당펼침토글
        AddHandler fpList.CellClick, AddressOf OnListClick
        AddHandler fpList.ComboCloseUp, AddressOf OnListComboClose
        ' Both semester grids share the same handlers. Handlers run in the order they are added,
        ' so on EditModeOff OnGridEditEnd runs before 입력확정. Enter changes the active semester only
        ' when a grid other than the current one gets focus.
        For Each g In New FpSpread() {fpGrid, fpGrid2}
            AddHandler g.ComboCloseUp, AddressOf OnGridEdit
            AddHandler g.EditModeOff, AddressOf OnGridEditEnd
            AddHandler g.EditModeOff, AddressOf 입력확정
            AddHandler g.Enter, Sub(s, ev) If s IsNot _activeGrid Then 활성학기바꿈(DirectCast(s, FpSpread))
        Next
        AddHandler lstTeachers.DrawItem, AddressOf 사이드줄그리기
        AddHandler lstTeachers.SelectedIndexChanged, AddressOf 사이드선택바뀜
        AddHandler chkShowSem1.CheckedChanged, AddressOf 학기보임바뀜
        AddHandler chkShowSem2.CheckedChanged, AddressOf 학기보임바뀜
        AddHandler lblWho.TextChanged, AddressOf 상태글바뀜
        AddHandler lblCheck.TextChanged, AddressOf 상태글바뀜
        AddHandler Me.Load, AddressOf 처음불러오기
        ' Every resize lays out the button bar and then the grid area again.
        AddHandler Me.Resize, Sub(s, ev)
                                  BtnBar재배치()
                                  Grid레이아웃()
                              End Sub
    End Sub

    Private Sub 처음불러오기(sender As Object, e As EventArgs)
        Try
            ' The visibility choices are kept under HKEY_CURRENT_USER, and each value defaults to
            ' "0", meaning shown. The flag raised around the two Checked assignments is also
            ' lowered in Catch, so a registry failure cannot leave it set.
            Using k As RegistryKey = Registry.CurrentUser.CreateSubKey("Software\EasyEdu2026\전담기본")
                _학기보임갱신중 = True
                chkShowSem1.Checked = CStr(k.GetValue("Sem1Hidden", "0")) <> "1"
                ' When 1학기 is hidden, 2학기 is forced visible. Stored values "1"/"1" give sem1 off
                ' and sem2 on, so at least one semester is always shown at startup.
                chkShowSem2.Checked = CStr(k.GetValue("Sem2Folded", "0")) <> "1" OrElse Not chkShowSem1.Checked
                _학기보임갱신중 = False
                _sem2접힘 = Not chkShowSem2.Checked
            End Using
        Catch
            _학기보임갱신중 = False
        End Try
        연도칸만들기()
        배당T2읽기()
        ' Both grids must be built before 활성학기바꿈 and LoadTeachers touch their cells.
        BuildTimeGrid(fpGrid)
        BuildTimeGrid(fpGrid2)
        활성학기바꿈(If(chkShowSem1.Checked, fpGrid, fpGrid2))
        LoadTeachers()
        사이드목록채우기()
        BtnBar재배치()
        Grid레이아웃()
        자리보기자동켜기()
    End Sub

    ' 해마다 — 제목 옆 학년도 고르기
    Private Sub 연도칸만들기()
        ' The year combo is created only once. Later calls return at once.
        If cboYear088 IsNot Nothing Then Return
        Dim yr As Integer = 2026
        Integer.TryParse(tyear, yr)
        cboYear088 = New ComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList, .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold), .Width = 120}
        ' Offers the year before, the current year and the year after. For 2026 that gives
        ' 2025학년도, 2026학년도 and 2027학년도.
        For y As Integer = yr - 1 To yr + 1
            cboYear088.Items.Add(CStr(y) & "학년도")
        Next
        cboYear088.SelectedItem = CStr(yr) & "학년도"
        AddHandler cboYear088.SelectedIndexChanged, AddressOf 연도바뀜
        ' The combo is placed in the title label's parent, or in the form itself if the label has
        ' no parent.
        Dim host As Control = If(lblTitle.Parent, CType(Me, Control))
        host.Controls.Add(cboYear088)
        cboYear088.BringToFront()
        연도칸자리()
    End Sub

    Private Sub 연도칸자리()
        Try
            If cboYear088 Is Nothing OrElse lblTitle Is Nothing Then Return
            ' Sits 16 pixels right of the measured title text and is centred vertically on the
            ' label. Math.Max(0, …) stops a combo taller than the label from rising above the
            ' label's top.
            cboYear088.Left = lblTitle.Left + TextRenderer.MeasureText(lblTitle.Text, lblTitle.Font).Width + 16
            cboYear088.Top = lblTitle.Top + Math.Max(0, (lblTitle.Height - cboYear088.Height) \ 2)
        Catch
        End Try
    End Sub

    Private Sub 연도바뀜(sender As Object, e As EventArgs)
        ' Reading "2027학년도" gives "2027". Resetting the selection below raises
        ' SelectedIndexChanged again, but picked then equals tyear, so that nested call returns at
        ' once.
        Dim picked As String = If(cboYear088.SelectedItem, "").ToString().Replace("학년도", "").Trim()
        If picked = "" OrElse picked = tyear Then Return
        If 미리보기중이면막기() Then cboYear088.SelectedItem = tyear & "학년도" : Return
        If dirty AndAlso EduMsg.Show(Me, "저장하지 않은 시간표가 있습니다. 그래도 다른 해로 바꿀까요?", "전담 기본시간표", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            cboYear088.SelectedItem = tyear & "학년도" : Return
        End If
        tyear = picked
        ' Per-year caches and the side-list map are dropped before the allocation data and the
        ' roster are read again for the new year.
        _학기줄캐시.Clear() : _학기요약캐시.Clear() : _sideMap.Clear() : _색재료 = Nothing
        배당T2읽기()
        LoadTeachers()
        사이드목록채우기()
    End Sub

    Private Sub 배당펼침토글(sender As Object, e As EventArgs)
        ' Flips the detail state, relabels the button and redraws the mini table.
        _배당펼침 = Not _배당펼침
        btnAllocDetail.Text = If(_배당펼침, "배당 접기 ▴", "배당 자세히 ▾")
        미니표반영()
    End Sub

    ' 손으로 친 칸을 확정할 때 — 콤보를 닫을 때와 같은 검사·합계
    Private Sub 입력확정(sender As Object, e As EventArgs)
        ' Sends a typed entry through the same OnGridEdit path a combo close uses. It builds event
        ' args for the sheet's active cell, and a negative row or column index means no cell is
        ' active.
        Dim g = TryCast(sender, FpSpread)
        If g Is Nothing OrElse g.ActiveSheet Is Nothing Then Return
        Dim sv = g.ActiveSheet
        If sv.ActiveRowIndex < 0 OrElse sv.ActiveColumnIndex < 0 Then Return
        OnGridEdit(sender, New EditorNotifyEventArgs(Nothing, Nothing, sv.ActiveRowIndex, sv.ActiveColumnIndex))
    End Sub

    Private Function 조각들() As List(Of 미리보기상태)
        ' Returns zero, one or two pieces. The identity check keeps a piece whose 다른학기 points to
        ' itself from being listed twice.
        Dim out As New List(Of 미리보기상태)
        If _preview Is Nothing Then Return out
        out.Add(_preview)
        If _preview.다른학기 IsNot Nothing AndAlso _preview.다른학기 IsNot _preview Then out.Add(_preview.다른학기)
        Return out
    End Function

    Private Sub 표비우기(grid As FpSpread)
        If grid Is Nothing Then Return
        Dim sh As SheetView = grid.ActiveSheet
        ' The time grid is 6 periods by 20 columns, which is 5 days of 4 columns each. loadingGrid
        ' is reset in Finally, so it never stays set if a cell write throws.
        loadingGrid = True
        Try
            For r As Integer = 0 To 5
                For c As Integer = 0 To 19
                    sh.Cells(r, c).Text = ""
                    sh.Cells(r, c).BackColor = Color.White
                Next
            Next
        Finally
            loadingGrid = False
        End Try
    End Sub

    Private Sub 칸되그리기(grid As FpSpread, 칸들 As List(Of JeondamAutoPlan.칸))
        If grid Is Nothing OrElse 칸들 Is Nothing Then Return
        Dim sh As SheetView = grid.ActiveSheet
        loadingGrid = True
        Try
            For Each k In 칸들
                ' 교시 counts from 1 and 요일 from 0. 요일 2 with 교시 3 lands on row 2, columns 8 to 11:
                ' subject, grade, class and room. Cells outside the 6-by-5 range are skipped.
                Dim r As Integer = k.교시 - 1, c0 As Integer = k.요일 * 4
                If r < 0 OrElse r > 5 OrElse k.요일 < 0 OrElse k.요일 > 4 Then Continue For
                sh.Cells(r, c0 + 0).Text = k.과목
                sh.Cells(r, c0 + 1).Text = k.학년 & "학년"
                sh.Cells(r, c0 + 2).Text = k.반 & "반"
                ' A cell with no special room leaves the room column blank.
                sh.Cells(r, c0 + 3).Text = If(k.특별실, "")
            Next
        Finally
            loadingGrid = False
        End Try
    End Sub

    ''' <summary>편집할 학기 표를 바꾼다(1학기 fpGrid / 2학기 fpGrid2).</summary>
    Private Sub 활성학기바꿈(grid As FpSpread)
        If grid Is Nothing Then Return
        _activeGrid = grid
        ' hakki always follows the active grid, so later code that reads hakki gets the semester
        ' being edited.
        hakki = GridHakki(grid)
        ' Border and caption colours mark which semester is active. Styling failures are ignored.
        Try
            fpGrid.BorderStyle = If(grid Is fpGrid, BorderStyle.FixedSingle, BorderStyle.None)
            fpGrid2.BorderStyle = If(grid Is fpGrid2, BorderStyle.FixedSingle, BorderStyle.None)
            lblSem1.ForeColor = If(grid Is fpGrid, Color.FromArgb(31, 110, 165), Color.Gray)
            lblSem2.ForeColor = If(grid Is fpGrid2, Color.FromArgb(214, 96, 24), Color.Gray)
        Catch
        End Try
        학기캡션쓰기()
        ' Tables and the week view are refreshed only when a valid teacher row is selected.
        If curIdx >= 0 AndAlso curIdx < teachers.Count Then
            미니표학기덮기()
            UpdateWeek()
            If _자리보기켬 Then
                Try : 자리색칠() : Catch : End Try
            End If
        End If
    End Sub

    ''' <summary>미리보기 막대, 1학기 표, 2학기 표를 위에서 아래로 놓는다. 숨긴 학기는 자리를 차지하지 않는다.</summary>
    Private Sub Grid레이아웃()
        If gridPanel Is Nothing Then Return
        ' Width never drops below 200 pixels. The preview bar is 44 pixels tall, plus the year
        ' label's height and 4 pixels when that label is showing.
        Dim 폭 As Integer = Math.Max(200, gridPanel.ClientSize.Width - 20)
        Dim y As Integer = 4
        If pnlPreview.Visible Then
            Dim 높이 As Integer = If(lblPreviewYear.Visible, 44 + lblPreviewYear.Height + 4, 44)
            pnlPreview.SetBounds(10, y, 폭, 높이)
            y += 높이 + 4
        End If
        ' 2*24 + 6*38 + 6 = 282 pixels: two header rows and six period rows.
        Dim 표높이 As Integer = 2 * 24 + 6 * 38 + 6
        Dim 보임1 As Boolean = chkShowSem1.Checked
        ' 2학기 shows only if its box is checked and it is not folded. Its caption is placed every
        ' time, even when its grid is hidden.
        Dim 보임2 As Boolean = chkShowSem2.Checked AndAlso Not _sem2접힘
        lblSem1.Visible = 보임1 : fpGrid.Visible = 보임1
        If 보임1 Then
            lblSem1.SetBounds(10, y, 폭, 24) : y += 26
            fpGrid.SetBounds(10, y, 폭, 표높이) : y += 표높이 + 8
        End If
        lblSem2.Visible = True
        lblSem2.SetBounds(10, y, 폭, 24) : y += 26
        fpGrid2.Visible = 보임2
        If 보임2 Then fpGrid2.SetBounds(10, y, 폭, 표높이)
    End Sub

    ''' <summary>적용한 뒤, 특별실이 차서 비워 둔 시간("월3" 꼴)을 지금 표에 옅게 칠한다.</summary>
    Private Sub 방빈칸표시(빈시간 As List(Of String))
        ' An entry such as "월3" maps to day index 0 (the first character in dayNames) and period 3
        ' (from Val), so row 2, columns 0 to 3 are tinted. Unknown days, periods outside 1 to 6,
        ' and slots that already hold a subject are skipped. The Note write may throw, and that is
        ' ignored.
        If 빈시간 Is Nothing OrElse 빈시간.Count = 0 Then Return
        Dim sh As SheetView = 활성그리드().ActiveSheet
        For Each s In 빈시간
            If String.IsNullOrEmpty(s) Then Continue For
            Dim d As Integer = Array.IndexOf(dayNames, s.Substring(0, 1))
            Dim p As Integer = CInt(Val(s.Substring(1)))
            If d < 0 OrElse p < 1 OrElse p > 6 Then Continue For
            If If(sh.Cells(p - 1, d * 4).Text, "").Trim() <> "" Then Continue For
            For j As Integer = 0 To 3
                sh.Cells(p - 1, d * 4 + j).BackColor = clr특별실
            Next
            Try : sh.Cells(p - 1, d * 4 + 1).Note = "특별실이 차서 비운 시간" : Catch : End Try
        Next
        lblCheck.Text = "특별실이 차서 비운 시간: " & String.Join(", ", 빈시간)
        lblCheck.ForeColor = Color.FromArgb(110, 70, 160)
    End Sub

    ''' <summary>지금 표의 겹침(다른 전담과 같은 학반, 특별실 수용 초과)과 배당 대비 모자람을 알린다.</summary>
    Private Sub 시간표점검(t As TeacherRow)
        Dim g As FpSpread = 활성그리드()
        Dim sv As SheetView = g.ActiveSheet
        Dim hk As String = GridHakki(g)
        ' Colours are reset to white except on preview cells, so a running preview keeps its
        ' highlight.
        For r As Integer = 0 To 5
            For c As Integer = 0 To 19
                If Not 미리보기칸인가(sv, r, c) Then sv.Cells(r, c).BackColor = Color.White
            Next
        Next
        Dim 말 As New List(Of String)
        말.AddRange(CheckClassConflicts(t, sv, hk))
        말.AddRange(CheckRoomConflicts(t, sv, hk))
        _잘못칸 = New List(Of Integer())
        For Each m In 말
            ' "월요일 3교시 · …" 꼴에서 요일과 교시를 읽어 그 칸을 칠한다.
            Dim d As Integer = Array.IndexOf(dayNames, m.Substring(0, 1))
            Dim mm = System.Text.RegularExpressions.Regex.Match(m, "(\d+)교시")
            If d < 0 OrElse Not mm.Success Then Continue For
            Dim r As Integer = CInt(mm.Groups(1).Value) - 1
            If r < 0 OrElse r > 5 Then Continue For
            _잘못칸.Add(New Integer() {r, d})
            For j As Integer = 0 To 3
                sv.Cells(r, d * 4 + j).BackColor = clr겹침
            Next
        Next
        Dim 배당 As Integer = 배당합계(curIdx)
        ' The shortfall is the allocation minus the filled cells, and it is 0 when there is no
        ' allocation. A negative value means more cells than allocated, and no message is shown
        ' for that.
        _모자람 = If(배당 > 0, 배당 - 그리드칸수(g), 0)
        If 말.Count > 0 Then
            ' Conflicts take priority over a shortfall. At most three messages are shown, followed
            ' by "…" if there are more.
            lblCheck.Text = "⚠ " & hk & " 겹침 " & 말.Count & "건 — " & String.Join(" / ", 말.Take(3)) & If(말.Count > 3, " …", "")
            lblCheck.ForeColor = Color.FromArgb(192, 40, 40)
        ElseIf _모자람 > 0 Then
            lblCheck.Text = String.Format("{0} 배당 {1}시간 중 {2}시간이 아직 비었습니다.", hk, 배당, _모자람)
            lblCheck.ForeColor = Color.FromArgb(170, 90, 20)
        Else
            lblCheck.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' 연간 맞춤 짜기 — 학사일정으로 이 학기 시수를 셈해 여러 순서로 짜 보고 오차가 가장 작은 안을 고른다.
    ''' </summary>
    Private Function 연간맞춰짜기(id As String, 과목 As String, 내칸 As List(Of JeondamAutoPlan.칸), 방표 As Dictionary(Of String, String),
                             옵션 As JeondamAutoPlan.짜기옵션, 시도수 As Integer, ByRef 예상연간 As String, ByRef 오차합 As Integer,
                             새로 As Boolean) As JeondamAutoPlan.결과
        ' Any hakki other than "2학기" is treated as semester 1. The engine runs 시도수 attempts seeded
        ' by _재시도씨앗. The expected annual text covers existing cells plus newly placed ones. The
        ' caller receives only the placed cells, the unplaced items and the filled hours.
        Dim 학기 As Integer = If(hakki = "2학기", 2, 1)
        Dim m = JeondamFitEngine.재료모으기(sido, schoolFull, tyear, 학기, id, 내칸, 방표, 새로, 과목)
        Dim r = JeondamFitEngine.최적짜기(m, 옵션, 시도수, _재시도씨앗)
        예상연간 = JeondamFitEngine.예상글(m.내기존칸.Concat(r.놓음), m)
        오차합 = r.오차합
        Return New JeondamAutoPlan.결과 With {.놓음 = r.놓음, .못놓음 = r.못놓음, .채운시수 = r.채운시수}
    End Function

    Private Sub OnAutoPlan(sender As Object, e As EventArgs)
        If 미리보기중이면막기() Then Exit Sub
        If curIdx < 0 OrElse curIdx >= teachers.Count Then
            EduMsg.Show(Me, "명단에서 선생님을 먼저 고르세요.", "자동으로 짜기") : Exit Sub
        End If
        If Not EnsureEditable() Then Exit Sub
        Dim t As TeacherRow = teachers(curIdx)
        ' 이 선생님의 과목 줄(과목, 명단 행)
        Dim 줄들 As New List(Of Tuple(Of String, Integer))
        ' A teacher's subject rows are consecutive from 교사첫줄, and the loop stops at the first row
        ' with another Id. Each subject is kept once, with the first row that names it.
        For r As Integer = 교사첫줄(curIdx) To teachers.Count - 1
            If teachers(r).Id <> t.Id Then Exit For
            Dim sj = If(teachers(r).Subject, "").Trim()
            If sj <> "" AndAlso Not 줄들.Any(Function(x) x.Item1 = sj) Then 줄들.Add(Tuple.Create(sj, r))
        Next
        Dim filter As New TeacherSubjectFilter With {.TeacherId = t.Id}
        Dim 후보들 As New Dictionary(Of String, List(Of Tuple(Of String, Integer)))
        ' A semester's candidates are the teacher's subjects that also appear in that semester's
        ' 학기정본줄들. An empty list tells the dialog the semester has nothing to plan.
        For Each hk In {"1학기", "2학기"}
            Dim 과목들 = 학기정본줄들(t.Id, hk).Select(Function(L) L.Item1).ToList()
            후보들(hk) = 줄들.Where(Function(x) 과목들.Contains(x.Item1)).ToList()
        Next
        Dim 글 = Function(hk As String) String.Join("·", 후보들(hk).Select(Function(x) x.Item1)) & " (" & JeondamGridStyle.표시아이디(t.Name) & ")"
        Dim 처음과목 As String = If(t.Subject, "").Trim()
        Dim 옵션 As JeondamAutoPlan.짜기옵션, 학기 As String, 과목 As String
        Using dlg As New JeondamAutoOptionForm(6, 처음과목 & " (" & JeondamGridStyle.표시아이디(t.Name) & ")", 줄들, curIdx)
            dlg.학기설정(hakki, 후보들("1학기").Count > 0, 후보들("2학기").Count > 0, 후보들("1학기"), 후보들("2학기"), 글("1학기"), 글("2학기"), curIdx)
            If dlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            옵션 = dlg.고른옵션
            학기 = dlg.고른학기
            과목 = If(dlg.고른과목 <> "", dlg.고른과목, If(dlg.고른행 >= 0 AndAlso dlg.고른행 < teachers.Count, If(teachers(dlg.고른행).Subject, "").Trim(), 처음과목))
        End Using
        filter.Subject = 과목
        Dim 남은과목 As List(Of String) = 줄들.Select(Function(x) x.Item1).Where(AddressOf filter.IsOtherSubject).ToList()
        ' "모두" plans 1학기 and then 2학기. Any other choice plans just that one semester.
        Dim 학기들 As String() = If(학기 = "모두", {"1학기", "2학기"}, {학기})
        Dim 처음표 As FpSpread = 활성그리드()
        Dim 새로 As Boolean? = Nothing
        Dim 조각 As New List(Of 미리보기상태)
        _재시도씨앗 = 0
        For Each hk In 학기들
            Dim grid As FpSpread = If(hk = "2학기", fpGrid2, fpGrid)
            활성학기바꿈(grid)
            Dim 지금칸 = 화면칸읽기(t.Id)
            Dim 과목칸수 = 지금칸.Where(AddressOf filter.MatchesSubjectOrAll).Count()
            ' The question is asked only for the first semester that already holds cells of the
            ' subject, and the answer is reused for the second. Cancel restores the grid that was
            ' active before and stops.
            If 과목칸수 > 0 AndAlso Not 새로.HasValue Then
                Dim ans = EduMsg.Show(Me, String.Format("{0}에 이미 놓은 {1} {2}칸이 있습니다." & vbLf & "[예] 지우고 새로 짜기   [아니요] 남은 시간만 채우기", hk, 과목, 과목칸수),
                                      "자동으로 짜기", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If ans = DialogResult.Cancel Then 활성학기바꿈(처음표) : Exit Sub
                새로 = (ans = DialogResult.Yes)
            End If
            ' A fresh plan applies only where the semester really has such cells. Answering Yes
            ' for 1학기 while 2학기 has none means 2학기 is only filled.
            Dim 이번새로 As Boolean = 새로.GetValueOrDefault(False) AndAlso 과목칸수 > 0
            Dim 옛 As New 미리보기상태 With {
                .대상id = t.Id, .대상이름 = t.Name, .대상과목 = 과목, .교사명 = t.Name, .학기 = hk,
                .남은과목 = 남은과목, .그리드 = grid, .옵션 = 옵션, .시도횟수 = 0, .연간맞춤 = 옵션.연간맞춤,
                .새로짜기 = 이번새로, .원래칸 = If(이번새로, 지금칸, Nothing)}
            ' The grid is cleared and redrawn with only the other subjects' cells, which frees the
            ' chosen subject's slots. The removed cells stay in 원래칸.
            If 이번새로 Then
                표비우기(grid)
                칸되그리기(grid, 지금칸.Where(AddressOf filter.HasOtherSubject).ToList())
            End If
            ' A Nothing result means nothing new could be placed for that semester, so it adds no
            ' piece.
            Dim 안 = 자동짜기다시(옛)
            If 안 IsNot Nothing Then 조각.Add(안)
        Next
        활성학기바꿈(If(조각.Count > 0, 조각(0).그리드, 처음표))
        If 조각.Count = 0 Then
            EduMsg.Show(Me, 과목 & " — 새로 놓을 자리가 없습니다." & vbLf & "이 학기 배당이 없거나, 배당만큼 이미 다 놓았습니다.", "자동으로 짜기")
            Exit Sub
        End If
        ' The first piece becomes the preview, and a second piece is linked to it through 다른학기.
        _preview = 조각(0)
        If 조각.Count > 1 Then _preview.다른학기 = 조각(1)
        미리보기그리기()
        미리보기막대갱신()
        ' Items that could not be placed get a semester prefix only when two semesters were
        ' planned.
        Dim 못 = 조각.SelectMany(Function(s) s.못놓은것.Select(Function(x) If(조각.Count > 1, s.학기 & " ", "") & x)).ToList()
        If 못.Count > 0 Then
            lblCheck.Text = "못 놓은 것: " & String.Join(" / ", 못)
            lblCheck.ForeColor = Color.FromArgb(180, 40, 40)
        End If
    End Sub

    ''' <summary>[전담 시간표 저장하기] — 두 학기 표를 서버(tuk_plan)에 통째로 저장한다.</summary>
    Private Sub OnSave(sender As Object, e As EventArgs)
        If 미리보기중이면막기() Then Exit Sub
        If curIdx < 0 OrElse curIdx >= teachers.Count Then Exit Sub
        If Not EnsureEditable() Then Exit Sub
        If Not EduApiClient.UseServerApi() Then
            EduMsg.Show(Me, "서버에 연결되어 있지 않아 저장할 수 없습니다.", "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Exit Sub
        End If
        Dim t As TeacherRow = teachers(curIdx)
        ' 2학기가 비었으면 1학기를 그대로 쓸지 묻는다.
        If 그리드칸수(fpGrid2) = 0 AndAlso 그리드칸수(fpGrid) > 0 Then
            If EduMsg.Show(Me, "2학기 시간표가 비어 있습니다. 1학기 시간표를 2학기에도 넣어 저장할까요?", "전담 시간표", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                loadingGrid = True
                For r As Integer = 0 To 5
                    For c As Integer = 0 To 19
                        fpGrid2.ActiveSheet.Cells(r, c).Text = If(fpGrid.ActiveSheet.Cells(r, c).Text, "")
                    Next
                Next
                loadingGrid = False
            End If
        End If
        Dim 겹침 As New List(Of String)
        For Each g In New FpSpread() {fpGrid, fpGrid2}
            Dim hk = GridHakki(g)
            ' Class, room and over-standard checks for both semesters are gathered with a semester
            ' prefix. The first 12 are listed and the rest become "…".
            For Each m In CheckClassConflicts(t, g.ActiveSheet, hk).Concat(CheckRoomConflicts(t, g.ActiveSheet, hk)).Concat(CheckSubjectOverKijun(t, g.ActiveSheet, hk))
                겹침.Add(hk & " " & m)
            Next
        Next
        If 겹침.Count > 0 Then
            If EduMsg.Show(Me, "확인할 것이 있습니다:" & vbLf & String.Join(vbLf, 겹침.Take(12)) & If(겹침.Count > 12, vbLf & "…", "") & vbLf & vbLf & "그래도 저장할까요?",
                           "전담 시간표", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Exit Sub
        End If
        ' The logged-in teacher is recorded as author, falling back to the row's name. The
        ' timestamp is kept to the minute.
        Dim 지은이 As String = If(myName <> "", myName, t.Name)
        Dim 때 As String = DateTime.Now.ToString("yyyy-MM-dd HH:mm")
        Dim 합 As New List(Of String)
        For Each g In New FpSpread() {fpGrid, fpGrid2}
            Dim hk = GridHakki(g)
            Dim sv As SheetView = g.ActiveSheet
            Dim 행들 As New List(Of Dictionary(Of String, String))
            For r As Integer = 0 To 5
                For d As Integer = 0 To 4
                    ' A slot is saved only if subject, grade and class are all filled. Day (0 to
                    ' 4) and time (0 to 5) are zero-based. "3학년" is saved as "3", and the class
                    ' goes through BanOf.
                    Dim c = d * 4
                    Dim sj = If(sv.Cells(r, c).Text, "").Trim()
                    Dim gd = If(sv.Cells(r, c + 1).Text, "").Trim()
                    Dim bn = If(sv.Cells(r, c + 2).Text, "").Trim()
                    If sj = "" OrElse gd = "" OrElse bn = "" Then Continue For
                    행들.Add(New Dictionary(Of String, String) From {
                        {"day", d.ToString()}, {"time", r.ToString()}, {"subject", sj},
                        {"grade", gd.Replace("학년", "").Trim()}, {"cls", CStr(BanOf(bn))},
                        {"room", If(sv.Cells(r, c + 3).Text, "").Trim()}})
                Next
            Next
            ' 표에 없는 7교시 뒤 칸은 읽어 둔 그대로 함께 저장한다.
            행들.AddRange(hiddenSem(hk))
            ' Each semester is a separate server call. -2 means the server refused because of a
            ' conflict, and any other negative value is a failure. Saving stops at the first
            ' failure, so 1학기 may already be stored when 2학기 fails.
            Dim n = EduApiClient.TukPlanSave(sido, schoolFull, tyear, hk, t.Id, t.Name, 지은이, 때, 행들)
            If n = -2 Then
                EduMsg.Show(hk & " — " & If(EduApiClient.LastServerError <> "", EduApiClient.LastServerError, "다른 전담과 겹쳐 서버가 저장을 거부했습니다."), "저장 안 됨", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End If
            If n < 0 Then
                EduMsg.Show(Me, hk & " 시간표를 서버에 저장하지 못했습니다.", "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Exit Sub
            End If
            합.Add(hk & " " & 행들.Count & "칸")
        Next
        ' The form is marked clean only after both semesters are saved, and caches are dropped so
        ' the next reads come from the server.
        dirty = False
        _색재료 = Nothing
        _학기줄캐시.Clear() : _학기요약캐시.Clear()
        lblCheck.Text = JeondamGridStyle.표시아이디(t.Name) & " 시간표 저장 — " & String.Join(" · ", 합)
        lblCheck.ForeColor = Color.FromArgb(21, 115, 71)
    End Sub

    Private Sub 미리보기일괄복사()
        ' Copying is allowed during a preview. Clearing and pasting below are blocked during a
        ' preview and need edit rights, and editAllowed skips the EnsureEditable prompt.
        Dim g = 메뉴그리드()
        If g IsNot Nothing Then CopySelectionText(g.ActiveSheet)
    End Sub

    Private Sub 미리보기일괄지우기()
        If 미리보기중이면막기() Then Return
        Dim g = 메뉴그리드()
        If g Is Nothing Then Return
        If editAllowed OrElse EnsureEditable() Then ClearSelectionCells(g.ActiveSheet)
    End Sub

    Private Sub 미리보기일괄붙여넣기()
        If 미리보기중이면막기() Then Return
        Dim g = 메뉴그리드()
        If g Is Nothing Then Return
        If editAllowed OrElse EnsureEditable() Then PasteTextOnly(g.ActiveSheet)
    End Sub

    ' 우클릭 메뉴가 열린 표 — 모르면 지금 편집하는 표
    Private Function 메뉴그리드() As FpSpread
        ' Uses the grid the context menu was opened on. If that is unknown or not an FpSpread, the
        ' active grid is used.
        Dim g = TryCast(If(_gridMenu IsNot Nothing, _gridMenu.SourceControl, Nothing), FpSpread)
        Return If(g, 활성그리드())
    End Function

    Private Function MakeJeondamBasicHwp(tag As String, list As List(Of Tuple(Of String, String, String, String, String)), sem As String) As String
        Dim exporter = New Modules.Tuk.TukHwpExporter(AppSettings.GetBasePath(), tyear, schoolFull)
        Return exporter.ExportJeondamAll(list, sem)
    End Function

    ''' <summary>워드 파일 — 화면우선이면 미리보기 HTML 을 그대로 .docx 로, 아니면(또는 실패하면) 한글 파일을 바꾼다.</summary>
    Private Function MakeJeondamBasicDocx(tag As String, list As List(Of Tuple(Of String, String, String, String, String)), sem As String,
                                          html As String, 화면우선 As Boolean) As String
        ' The screen HTML is used only when 화면우선 is set and the HTML is not empty. An empty path
        ' from HtmlToDocx falls through to making the HWP file and converting it.
        If 화면우선 AndAlso If(html, "") <> "" Then
            Dim p = Modules.Output.HaksaDoc.HtmlToDocx(html, tag, tyear & "학년도 전담 기본시간표(" & sem & ")")
            If p <> "" Then Return p
        End If
        Return Modules.Output.HwpToDocx.Convert(MakeJeondamBasicHwp(tag, list, sem))
    End Function

    Private Sub miHwpPick_Click()
        창관리.하나만열기(GetType(OutputHubForm), Function() New OutputHubForm(), Me)
    End Sub

    Private Sub btn특별실배정_Click()
        창관리.하나만열기(GetType(SpecialRoomAssignForm), Function() New SpecialRoomAssignForm(), Me)
    End Sub

    Private Function Esc(t As String) As String
        ' Nothing becomes "". Backslashes and single quotes are doubled, so O'K\ becomes O''K\\.
        If t Is Nothing Then Return ""
        Return t.Replace("\", "\\").Replace("'", "''")
    End Function

End Class
End Namespace
