' Sets up and fills the two-semester teacher timetable screen in this form. Picking a teacher in
' the left list runs a fixed chain: it builds the dropdown choices, loads both semester grids,
' applies edit locks, and refreshes the week and side displays. If the plan is locked, it then
' asks for that teacher's password. The room, class and subject lists come first from the server
' API, then from MariaDB or EasyEduDb. The per-semester assignments are cached in _배당T2, which
' 배당T2읽기 fills and the subject and summary helpers read. Canonical rows per teacher and semester
' are memoised in _학기줄캐시.
Imports DevExpress.XtraBars
Imports System.Web
Imports DevExpress.XtraEditors
Imports Connector3
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports System.Net.Http
Imports System.Text.Json
Imports FarPoint.Win.Spread.CellType
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms
Partial Public Class JeondamBasicTukForm
    Inherits EduXtraForm

    ' ─────────────────────────────────────────────────────────────
    '  fpList 왼쪽 목록 단일 선택
    ' ─────────────────────────────────────────────────────────────
    ''' <summary>선생님 선택 시퀀스: ApplyComboColumns → LoadPlan → ApplyEditLock → UpdateWeek</summary>
    Private Sub SelectTeacher(idx As Integer)
        '— 아직 미리보기 중이면 다른 사람 누르는 것으로 취소
        If _preview IsNot Nothing AndAlso idx <> curIdx Then 미리보기취소()
        ' curIdx is updated before any redraw, so every later step in the chain reads the newly
        ' selected teacher.
        curIdx = idx
        fpList.ActiveSheet.SetActiveCell(idx, 0)
        선택줄표시(idx)
        Dim t = teachers(idx)
        ' The dropdown cell types must be in place before LoadPlan writes values into the cells.
        ' ApplyEditLock and UpdateWeek then work on the freshly loaded grids.
        ApplyComboColumns(t)  '— 선생님 전담+배당에서 과목·학년 드롭다운
        LoadPlan(t)
        ApplyEditLock()
        UpdateWeek()
        사이드선택표시(idx)
        정보띠갱신(idx)
        미니표반영()
        학기요약갱신()

        '── 편집권 확인: 본인 아니면 비밀번호 묻기
        If Not editAllowed AndAlso Not JeondamAuth.IsMine(myName, t.Name) AndAlso Not declinedTeachers.Contains(t.Name) Then
            ' The prompt is shown only if all three hold: editing is not already allowed, the plan
            ' is not the user's own, and the user has not already declined for this teacher. A
            ' refused prompt is never repeated while the name stays in declinedTeachers.
            Dim input = InputPass(JeondamGridStyle.표시아이디(t.Name) & " 시간표는 잠겨 있습니다. 수정하려면 그 선생님의 로그인 비밀번호를 넣으십시오. (취소=보기만)")
            If input IsNot Nothing Then
                If JeondamAuth.Verify(t.Name, input) Then
                    unlockedTeachers.Add(t.Name)
                    ' ApplyEditLock runs a second time because unlockedTeachers changed after the
                    ' first pass.
                    ApplyEditLock()  '— 이 선생님 계획에 잠긴 칸만 풀어줌
                Else
                    '— 잠금(10분 5회 실패)인지 단순 오답인지 구분
                    Dim msg As String = If(EzAccountClient.LastWasLocked(), "비밀번호를 여러 번 틀려 10분 동안 잠겼습니다. 조금 뒤에 다시 해 주세요." & vbCrLf & "그동안은 보기 전용으로 엽니다.", "비밀번호가 맞지 않습니다. 보기 전용으로 엽니다.")
                    ' Both failure paths leave the teacher out of unlockedTeachers, so the plan
                    ' stays view-only.
                    EduMsg.Show(msg, "전담 시간표", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                End If
            Else
                ' A Nothing result counts as cancel. The name is remembered so that selecting this
                ' teacher again opens read-only without asking.
                declinedTeachers.Add(t.Name)
            End If
        End If
    End Sub

    ' ─────────────────────────────────────────────────────────────
    '  시간표 FarPoint 시트 초기화: 열/행 레이블·테두리 등
    ' ─────────────────────────────────────────────────────────────
    Private Sub BuildTimeGrid(g As FpSpread)
        ' The sheet is fixed at 6 period rows by 20 columns: five days of four columns each. For
        ' example, day d=2 uses columns 8 to 11.
        Dim s As SheetView = g.ActiveSheet
        s.RowCount = 6
        s.ColumnCount = 20   ' 4 × 5열(과목·학년·반·특별실) = 20열
        s.RowHeader.Visible = True

        ' Removing the handler before adding it keeps exactly one KeyDown subscription, even if
        ' the grid is built more than once.
        RemoveHandler g.KeyDown, AddressOf OnGridKeyDown
        AddHandler g.KeyDown, AddressOf OnGridKeyDown

        '── 열 머리 2행: 1행 요일, 2행 과목/학년/반/특별실
        s.ColumnHeader.RowCount = 2
        For d As Integer = 0 To 4
            Dim c As Integer = d * 4
            s.ColumnHeader.Cells(0, c).Text = dayNames(d)
            s.ColumnHeader.Cells(0, c).BackColor = DayBlue
            s.ColumnHeader.Cells(0, c).ForeColor = Color.White
            s.ColumnHeader.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            Try
                ' The span that merges a day name over its four columns is wrapped in Try, so a
                ' span error cannot stop the rest of the header setup.
                s.AddColumnHeaderSpanCell(0, c, 1, 4)
            Catch
            End Try
            Dim titles = {"과목", "학년", "반", "특별실"}
            For k As Integer = 0 To 3
                s.ColumnHeader.Cells(1, c + k).Text = titles(k)
                s.ColumnHeader.Cells(1, c + k).BackColor = HeadBlue
                s.ColumnHeader.Cells(1, c + k).ForeColor = Color.White
                s.ColumnHeader.Cells(1, c + k).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
            s.Columns(c + 0).Width = 72   '과목
            s.Columns(c + 1).Width = 52   '학년
            s.Columns(c + 2).Width = 44   '반
            s.Columns(c + 3).Width = 64   '특별실
        Next

        '── 행 머리에 번호
        For r As Integer = 0 To 5
            ' Row labels are built from r+1, so row 0 shows "1교시" and row 5 shows "6교시".
            s.Rows(r).Label = (r + 1) & "교시"
            s.Rows(r).Height = 38
            s.RowHeader.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
            s.RowHeader.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
            s.RowHeader.Cells(r, 0).BackColor = HeadBlue
            s.RowHeader.Cells(r, 0).ForeColor = Color.White
            s.RowHeader.Cells(r, 0).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
        Next
        s.RowHeader.Columns(0).Width = 56

        '── 기본 폰트 크기 키우기
        g.Font = New Font("맑은 고딕", 10)

        Try : g.ButtonDrawMode = ButtonDrawModes.Always : Catch : End Try

        For r As Integer = 0 To 5
            For c As Integer = 0 To 19
                s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
            Next
        Next
        s.RowHeader.Cells(0, 0).VerticalAlignment = CellVerticalAlignment.Center

        '── 테두리
        시간표테두리(s)

        ' Turning off AutoClipboard leaves copy and paste to OnGridKeyDown and the context menu
        ' set just below.
        Try : g.AutoClipboard = False : Catch : End Try
        우클릭메뉴만들기()
        g.ContextMenuStrip = _gridMenu
    End Sub

    ''' <summary>
    ''' Any status text change re-runs the layout, because the label widths depend on their text.
    ''' </summary>
    Private Sub 상태글바뀜(sender As Object, e As EventArgs)
        BtnBar재배치()
    End Sub

    ''' <summary>
    ''' Buttons are laid out right to left from a 16-pixel margin, and the labels share the gap that
    ''' is left. For example, with a width of 800, rightEdge starts at 784. A visible btnYear 80
    ''' wide sits at Left 704, and rightEdge moves to 696 for the next button. The whole body is
    ''' inside Try, so a layout error is ignored.
    ''' </summary>
    Private Sub BtnBar재배치()
        Try
            If btnBar Is Nothing Then Return

            Dim rightEdge As Integer = btnBar.ClientSize.Width - 16  '오른쪽 여백 16
            Try : btnCopy.Visible = False : Catch : End Try

            '── 버튼 오른쪽부터 차례로
            For Each b As Control In {btnYear, btnCopy, btnSave, btnNew, btnLoadOther, btnHwpAll}
                ' Hidden or missing buttons are skipped and take no space. btnCopy is hidden just
                ' above, so it never takes a slot.
                If b Is Nothing OrElse Not b.Visible Then Continue For
                b.Top = 8
                b.Left = rightEdge - b.Width
                rightEdge = b.Left - 8
            Next
            btnShowFree.Top = 8 : btnShowFree.Left = 12
            btnAutoPlan.Top = 8 : btnAutoPlan.Left = btnShowFree.Right + 8
            btnRefit.Top = btnAutoPlan.Top : btnRefit.Left = btnAutoPlan.Right + 8

            ' The label area starts after btnRefit when it is visible, otherwise after
            ' btnAutoPlan, and ends 4 pixels before the leftmost right-side button.
            Dim lo As Integer = If(btnRefit.Visible, btnRefit.Right, btnAutoPlan.Right) + 14
            Dim hi As Integer = rightEdge - 4
            Dim space As Integer = Math.Max(0, hi - lo)
            For Each lb As Label In {lblWho, lblCheck, lblFreeLegend}
                lb.AutoSize = False : lb.AutoEllipsis = True
                lb.Top = 13 : lb.Height = 22
                lb.SendToBack()  '★ 버튼을 덮지 않게 항상 뒤에
            Next
            Dim wWho As Integer = 0
            If lblWho.Text.Trim() <> "" Then
                wWho = TextRenderer.MeasureText(lblWho.Text, lblWho.Font).Width + 6
                ' When lblCheck also has text, lblWho is capped at half the free space so the
                ' check text still fits.
                If lblCheck.Text.Trim() <> "" Then wWho = Math.Min(wWho, space \ 2)
                wWho = Math.Min(wWho, space)
            End If
            lblWho.Left = lo : lblWho.Width = wWho : lblWho.Visible = wWho > 0
            Dim start As Integer = lo + wWho + If(wWho > 0, 14, 0)
            Dim wChk As Integer = Math.Max(0, hi - start)
            lblCheck.Left = start : lblCheck.Width = wChk
            lblCheck.Visible = lblCheck.Text.Trim() <> "" AndAlso wChk > 0
            lblFreeLegend.Left = start : lblFreeLegend.Width = wChk
            ' lblCheck and lblFreeLegend use the same slot. The legend shows only while lblCheck
            ' is empty, so they never overlap.
            lblFreeLegend.Visible = lblCheck.Text.Trim() = "" AndAlso wChk > 0
        Catch
        End Try
    End Sub

    ' 6×20열 시간표 테두리: 요일 경계 + 바깥 테두리 + 열 머리 요일 행
    Private Sub 시간표테두리(s As SheetView)
        If s Is Nothing Then Return
        ' nRows is the last row index, not a count, so the loops cover all six rows from 0 to 5.
        Dim line As Color = Color.FromArgb(140, 147, 156), thin As Integer = 3
        Dim nRows As Integer = 5, nCols As Integer = 20
        '초기화
        For r As Integer = 0 To nRows : For c As Integer = 0 To nCols - 1
                Try : s.Cells(r, c).Border = Nothing : Catch : End Try
            Next : Next
        '〔요일 경계〕 각 요일 마지막 열 오른쪽
        Dim th As New FarPoint.Win.LineBorder(line, thin, False, False, True, False)
        ' A thick right border marks the end of each of the first four days, at columns 3, 7, 11
        ' and 15. The last day's edge is drawn by the outer-border pass.
        For d As Integer = 0 To 3
            Dim lc As Integer = d * 4 + 3
            For r As Integer = 0 To nRows : s.Cells(r, lc).Border = th : Next
            Try : s.ColumnHeader.Cells(1, lc).Border = th : Catch : End Try
        Next
        '〔바깥 테두리〕
        For r As Integer = 0 To nRows
            For c As Integer = 0 To nCols - 1
                Dim st As Boolean = (r = 0), sb As Boolean = (r = nRows)
                Dim sl As Boolean = (c = 0), sr As Boolean = (c = nCols - 1)
                ' Outer-edge cells get a new border object that replaces the day-boundary one. sm
                ' puts the right edge back on day-end cells in the top and bottom rows so the
                ' boundary line stays unbroken.
                Dim sm As Boolean = (c Mod 4 = 3 AndAlso Not sr)
                If st OrElse sb OrElse sl OrElse sr Then s.Cells(r, c).Border = New FarPoint.Win.LineBorder(line, thin, sl, st, sr OrElse sm, sb)
            Next
        Next
        Try
            For c As Integer = 0 To nCols - 1
                ' Header row 0 gets a top line on every column, and a right line only at day ends
                ' and the last column.
                Dim sl As Boolean = (c = 0), sr As Boolean = (c = nCols - 1 OrElse (c Mod 4 = 3 AndAlso Not (c = nCols - 1)))
                s.ColumnHeader.Cells(0, c).Border = New FarPoint.Win.LineBorder(line, thin, sl, True, sr, False)
            Next
        Catch
        End Try
    End Sub

    Private Sub ApplyComboColumns(t As TeacherRow)
        ' Both sheets are filled in turn, so _subjectList keeps the "2학기" set after this call.
        ' _subjectListSem holds each semester's own set.
        ApplyComboColumnsTo(t, fpGrid.ActiveSheet, "1학기")
        ApplyComboColumnsTo(t, fpGrid2.ActiveSheet, "2학기")
    End Sub

    Private Sub ApplyComboColumnsTo(t As TeacherRow, s As SheetView, hk As String)
        '── 이 학기에 배당된 과목만 — 없으면 선생님 전체 과목으로 폴백
        Dim semSub = 학기과목들(t, hk)
        Dim subs() As String
        If semSub.Count > 0 Then
            ' A blank choice goes first so a subject cell can be cleared from the dropdown.
            semSub.Insert(0, "")
            subs = semSub.ToArray()
        Else
            ' The leading comma makes the first split element empty, which gives the same blank
            ' first choice. For example, Subjects "음악, 미술" becomes {"", "음악", "미술"} after
            ' trimming.
            subs = ("," & t.Subjects).Split(","c)
            For x = 0 To subs.Length - 1 : subs(x) = subs(x).Trim() : Next
        End If
        Dim grades() As String = ("," & t.Grades).Split(","c)
        For x = 0 To grades.Length - 1 : grades(x) = grades(x).Trim() : Next
        '── 우리 학교 특별실 목록
        Dim rooms() As String = ReadRooms()
        '── 반: [빈문자열] + 학년학급 반
        Dim bans() As String = ReadBanList()

        ' All 24 cells of one column kind share a single ComboBoxCellType. Editable lets users
        ' type values that are not in the list.
        Dim sb As New ComboBoxCellType With {.Editable = True, .Items = subs}
        _subjectList = New HashSet(Of String)(subs)
        _subjectListSem(hk) = New HashSet(Of String)(subs)  ' 이 시트의 학기 전용
        Dim sg As New ComboBoxCellType With {.Editable = True, .Items = grades}
        Dim sban As New ComboBoxCellType With {.Editable = True, .Items = bans}
        Dim sroom As New ComboBoxCellType With {.Editable = True, .Items = rooms, .MaxDrop = 20}

        For r As Integer = 0 To 5
            For d As Integer = 0 To 4
                Dim c = d * 4
                s.Cells(r, c + 0).CellType = sb
                s.Cells(r, c + 1).CellType = sg
                s.Cells(r, c + 2).CellType = sban
                s.Cells(r, c + 3).CellType = sroom
                '과목 열 색(20,110,60)/굵게로 띄움
                s.Cells(r, c + 0).ForeColor = Color.FromArgb(20, 110, 60)
                s.Cells(r, c + 0).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            Next
        Next
    End Sub

    ''' <summary>특별실 드롭 후보 목록 — [빈칸] + 특별실명
    ''' 우선순위: 서버 API(직접 모드면 TB_CLASS) → EasyEduDb 특별실</summary>
    Private Function ReadRooms() As String()
        ' The list always starts with a blank entry, so a result with Count 1 means no rooms were
        ' found.
        Dim tmp As New List(Of String) From {""}   '빈칸 첫째
        ' ① 서버 특별실 목록
        Dim apiRooms = If(EduApiClient.UseServerApi(), EduApiClient.TukClassLoad(sido, schoolFull), Nothing)
        If apiRooms IsNot Nothing Then
            For Each d In apiRooms
                Dim rn = If(d("name"), "").Trim()
                ' Blank names and names already in the list are skipped, so each room appears
                ' once.
                If rn <> "" AndAlso Not tmp.Contains(rn) Then tmp.Add(rn)
            Next
        Else
            Dim dbc As New MariaDB
            Try
                dbc.DBConnect = LegacyWebDb.ConnTuk
                If dbc.Connect Then
                    dbc.Close()
                    If dbc.ExecuteRead($"Select xTName From TB_CLASS Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}' Order by xNum") Then
                        While dbc.ReadNext
                            Dim rn = If(dbc.Read(0), "").ToString().Trim()
                            If rn <> "" AndAlso Not tmp.Contains(rn) Then tmp.Add(rn)
                        End While
                    End If
                    dbc.Close() : dbc.Exit()
                End If
            Catch
                ' Each cleanup call has its own Try, so a failing Close still lets Exit run.
                Try : dbc.Close() : Catch : End Try
                Try : dbc.Exit() : Catch : End Try
            End Try
        End If

        '── 대체: EasyEduDb 특별실 목록
        If tmp.Count > 1 Then Return tmp.ToArray()
        Try
            Dim dt = EasyEduDb.Get학교특별실상세()
            If dt IsNot Nothing Then
                For Each r As System.Data.DataRow In dt.Rows
                    Dim rn = If(r(0), "").ToString().Trim()
                    If rn <> "" AndAlso Not tmp.Contains(rn) Then tmp.Add(rn)
                Next
            End If
        Catch
        End Try
        Return tmp.ToArray()
    End Function

    ''' <summary>반 드롭 후보 목록 — [빈문자열] + N반
    ''' 우선순위: 서버 학년·반 목록 → MariaDB g5_grade_class_info</summary>
    Private Function ReadBanList() As String()
        Dim nums As New List(Of Integer)

        '── ① 서버 학년·반 목록
        Try
            ' The server call is inside Try, so any error leaves nums empty and falls through to
            ' the MariaDB read.
            Dim ggRows = EduApiClient.GradeClassLoad(sido, schoolFull)
            If ggRows IsNot Nothing Then
                For Each d In ggRows
                    Dim gg = If(d("grade"), "").ToString()
                    ' Only rows whose grade ends in "학년" count. Class numbers are merged across
                    ' all grades, so class 2 of every grade yields one "2반".
                    If Not gg.EndsWith("학년") Then Continue For
                    Dim bn = BanOf(If(d("class"), "").ToString())
                    If bn >= 1 AndAlso Not nums.Contains(bn) Then nums.Add(bn)
                Next
            End If
        Catch
        End Try

        '── ② 대체: MariaDB g5_grade_class_info 직접 읽기
        If nums.Count = 0 Then
            Dim db As New MariaDB
            Try
                db.DBConnect = LegacyWebDb.Conn
                If db.Connect() Then
                    db.Close()
                    If db.ExecuteRead($"SELECT grade, class FROM g5_grade_class_info WHERE area='{Esc(sido)}' AND school_name='{Esc(schoolFull)}' ORDER BY grade, sort") Then
                        Do While db.ReadNext()
                            Dim gg = If(db.Read(0), "").ToString()
                            If Not gg.EndsWith("학년") Then Continue Do
                            Dim bn = BanOf(If(db.Read(1), "").ToString())
                            If bn >= 1 AndAlso Not nums.Contains(bn) Then nums.Add(bn)
                        Loop
                    End If
                    db.Close() : db.Exit()
                End If
            Catch
                Try : db.Close() : Catch : End Try
                Try : db.Exit() : Catch : End Try
            End Try
        End If

        ' Numbers are sorted before formatting. For example, {3, 1, 2} gives {"", "1반", "2반",
        ' "3반"}.
        nums.Sort()
        Dim ls As New List(Of String) From {""}   '빈칸
        For Each n In nums : ls.Add(n & "반") : Next
        Return ls.ToArray()
    End Function

    Private Shared Function BanOf(cls As String) As Integer
        Dim t = If(cls, "").Trim()
        Dim i = t.LastIndexOf("-"c) : If i >= 0 Then t = t.Substring(i + 1)   ' "1학년-3" → "3"
        ' The text after the last dash, with "반" removed, is parsed as the number. "3반" gives 3,
        ' while empty or non-numeric text gives 0, which callers drop because they require at
        ' least 1.
        Dim n As Integer = 0 : Integer.TryParse(t.Replace("반", "").Trim(), n) : Return n
    End Function

    Private Sub LoadPlan(t As TeacherRow)
        '── 양쪽 학기 읽기
        LoadPlanInto(t, "1학기", fpGrid)
        LoadPlanInto(t, "2학기", fpGrid2)
        ' dirty is cleared only after both grids are loaded, so loading itself never counts as an
        ' unsaved edit.
        dirty = False
        '2학기 칸이 비었으면 안내
        Try
            ' The hint about an empty second semester appears only when fpGrid2 has no filled
            ' cells after loading.
            If 그리드칸수(fpGrid2) = 0 Then
                footerLabel.Text = "  2학기가 비어 있습니다 — [1학기 → 2학기 복사]를 쓰거나, 저장 때 물음에 따라 주세요."
            End If
        Catch
        End Try
    End Sub

    ''' <summary>학기별(1학기/2학기) 배당을 서버에서 읽어 _배당T2에 담음.</summary>
    Private Sub 배당T2읽기()
        Try
            ' The map is cleared first. When the server API is off it stays empty, and 학기과목들 then
            ' returns nothing, which sends callers to the teacher's full subject list.
            _배당T2.Clear()
            If Not EduApiClient.UseServerApi() Then Return
            For Each hk As String In {"1학기", "2학기"}
                Dim r = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, hk)
                '결과나 목록이 없으면 건너뜀
                If r Is Nothing OrElse r.Item2 Is Nothing Then Continue For
                _배당T2(hk) = r.Item2
            Next
        Catch
        End Try
    End Sub

    ''' <summary>이 선생님의 한 학기 배당 과목 목록 — 없으면 빈 목록(호출 쪽에서 전체 과목으로 폴백)</summary>
    Private Function 학기과목들(t As TeacherRow, hk As String) As List(Of String)
        Dim outl As New List(Of String)
        Try
            If Not _배당T2.ContainsKey(hk) Then Return outl
            For Each m In _배당T2(hk)
                Dim mid = If(m.ContainsKey("id"), m("id"), "").Trim()
                Dim mname = If(m.ContainsKey("jname"), m("jname"), "").Trim()
                ' A row belongs to the teacher if either the id or the jname matches. It is
                ' skipped only when both differ.
                If mid <> t.Id AndAlso mname <> t.Name Then Continue For
                Dim subj = If(m.ContainsKey("subject"), m("subject"), "")
                ' A subject field may hold several comma-separated names. Each is added once,
                ' keeping first-seen order.
                For Each sb In subj.Split(","c)
                    Dim name = sb.Trim()
                    If name <> "" AndAlso Not outl.Contains(name) Then outl.Add(name)
                Next
            Next
        Catch
        End Try
        Return outl
    End Function

    '── 이 선생님의 한 학기 배당 요약 — 과목(학년)·… N시간
    Private Function 학기토막(t As TeacherRow, hk As String) As String
        Try
            If Not _배당T2.ContainsKey(hk) Then Return ""
            Dim blocks As New List(Of String), sum As Integer = 0
            For Each m In _배당T2(hk)
                Dim mid = If(m.ContainsKey("id"), m("id"), "").Trim()
                Dim mname = If(m.ContainsKey("jname"), m("jname"), "").Trim()
                If mid <> t.Id AndAlso mname <> t.Name Then Continue For
                Dim subj = If(m.ContainsKey("subject"), m("subject"), "").Trim()
                Dim gr = If(m.ContainsKey("grade"), m("grade"), "").Trim()
                ' Each matching row adds one block and its hours to the total. For example, rows
                ' ("음악", "3", "2") and ("미술", "", "1") give "음악(3)·미술 3시간".
                If subj <> "" Then blocks.Add(subj & If(gr <> "", "(" & gr & ")", ""))
                Dim tn As Integer = 0
                Integer.TryParse(If(m.ContainsKey("timeNum"), m("timeNum"), "0"), tn)
                sum += tn
            Next
            If blocks.Count = 0 Then Return ""
            Return String.Join("·", blocks) & If(sum > 0, " " & sum & "시간", "")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>이 선생님×학기의 정본 시간표 줄들: (과목, 학년, 90칸 시수, 합계 시간). 결과는 캐시.</summary>
    Private Function 학기정본줄들(id As String, hk As String) As List(Of Tuple(Of String, String, String(), Integer))
        Dim ck As String = id & "|" & hk
        Dim hit As List(Of Tuple(Of String, String, String(), Integer)) = Nothing
        ' The key joins id and semester with "|". Hits return the same list instance, with no
        ' server call.
        If _학기줄캐시.TryGetValue(ck, hit) Then Return hit
        Dim rows As New List(Of Tuple(Of String, String, String(), Integer))
        Try
            ' 서버가 돌려준 학기가 hk 와 다르면 건너뜀 (2학기 요청에 1학기는 허용)
            Dim r = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, hk)
            ' If the server reports no semester, the requested one is assumed.
            Dim hkeff As String = If(r IsNot Nothing, If(r.Item1, hk), hk)
            If r IsNot Nothing AndAlso r.Item2 IsNot Nothing AndAlso (hkeff = hk OrElse (hk = "2학기" AndAlso hkeff = "1학기")) Then
                For Each m In r.Item2
                    Dim num As Integer = 0
                    If Not Integer.TryParse(If(m.ContainsKey("num"), If(m("num"), ""), ""), num) Then Continue For
                    'num 3~41 중 홀수만
                    If num < 3 OrElse num > 41 OrElse num Mod 2 = 0 Then Continue For
                    If (If(m.ContainsKey("id"), If(m("id"), ""), "").Trim()) <> id Then Continue For
                    Dim subj = If(m.ContainsKey("subject"), If(m("subject"), ""), "").Trim()   '과목이 없으면 건너뜀
                    If subj = "" Then Continue For
                    Dim gr = (If(m.ContainsKey("grade"), If(m("grade"), ""), "").Trim().Replace(" ", ""))
                    ' sisu is split on Chr(2) into up to 90 slots. Missing slots stay empty.
                    Dim sisu() As String = (If(m.ContainsKey("sisu"), If(m("sisu"), ""), "")).Split(Chr(2))
                    Dim gv(89) As String, total As Integer = 0
                    For i As Integer = 0 To 89
                        Dim h As Integer = 0 : gv(i) = ""
                        If i < sisu.Length AndAlso Integer.TryParse(sisu(i).Trim(), h) AndAlso h > 0 Then
                            ' Each day uses 15 consecutive slots. For example, i = 17 gives d = 2
                            ' and p = 2. An hour counts only if _반목록 has that day with more than p
                            ' entries.
                            Dim d As Integer = (i \ 15) + 1, p As Integer = i Mod 15      '요일 + 교시 0~14
                            If _반목록.ContainsKey(d) AndAlso p < _반목록(d).Count Then gv(i) = h.ToString() : total += h
                        End If
                    Next
                    rows.Add(Tuple.Create(subj, gr, gv, total))
                Next
            End If
        Catch
        End Try
        ' Failures and empty results are cached too, so a failing teacher and semester pair is not
        ' requested again until the cache is cleared.
        _학기줄캐시(ck) = rows   ' 빈 목록도 캐시
        Return rows
    End Function

    ''' <summary>이 선생님×학기의 정본 줄 요약 — 과목(학년) N시간 · …</summary>
    Private Function 학기배당요약(id As String, hk As String) As String
        Dim parts As New List(Of String)
        For Each row In 학기정본줄들(id, hk)
            ' Each row becomes "subject(grade) N시간". The grade part is left out when empty, and
            ' the parts are joined with " · ".
            parts.Add(row.Item1 & If(row.Item2 <> "", "(" & row.Item2 & ")", "") & " " & row.Item4 & "시간")
        Next
        Return String.Join(" · ", parts)
    End Function

End Class
End Namespace
