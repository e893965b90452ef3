' Builds and runs the yearly non-subject hours grid: a FarPoint Spread sheet with one row per
' category and per external instructor, one column per grade and class, and computed totals. The
' constructor runs a fixed order: 표짜기 reads the roster through 명부이름읽기, which fills the category
' labels, visibility flags, instructor list and slot layout. 한번에넣기줄채우기 then builds the bulk-entry
' combos from those same fields, and 서버에서읽기 loads saved hours into the sheet while keeping the raw
' server fields in _서버sisu. Edits and bulk fills call 합다시셈 to refresh the totals. 저장실행 merges
' sheet values back into the kept server fields and writes them to this semester, then copies them
' to the other one. Server numbers 55–59 map to the five category rows, and numbers from
' GANGSA_NUM0 up map to instructor rows in list order.
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports System.Drawing

Namespace Forms

''' <summary>
''' 비교과 시간편성(연간) — 사서·보건·영양·상담·기타와 외부강사의 학년·반별 연간 시수를
''' 넣는 창. 연간 1벌이라 1·2학기에 같이 저장합니다.
'''
''' 자리 모양: 학년(1~6)마다 반 열, 갈래 줄 뒤에 외부강사(명부의 비교과 과목) 줄,
''' 맨 아래 합 줄.
''' </summary>
Partial Public Class BigyoTimePlanForm
    Inherits EduXtraForm

#Region "자리 모양"
    ' 갈래 5개. 서버 번호는 55~59.
    Private ReadOnly 갈래() As String = {"사서", "보건", "영양", "상담", "기타"}
    ''' <summary>
    ''' Indexed in step with 갈래 (0–4). 명부이름읽기 fills each entry with the roster display id, plus a
    ''' marker when the roster has no name for that slot, and 표짜기 writes it into the name column.
    ''' </summary>
    Private _갈래표시() As String = New String(4) {}   ' '갈래 (이름)' — 명부를 읽은 뒤 채움
    ''' <summary>
    ''' Drives both row hiding in 표짜기 and which categories the bulk-entry combo lists. 콤보행 and 콤보gi
    ''' skip the same False entries, which keeps combo indexes aligned with sheet rows.
    ''' </summary>
    Private _갈래보임() As Boolean = New Boolean(4) {} ' 명부에 이름 있으면 True
    ''' <summary>
    ''' Order matters: instructor k sits on sheet row HEADER_ROWS + 5 + k and is saved as server
    ''' number GANGSA_NUM0 + k, so reordering this list moves saved hours between rows.
    ''' </summary>
    Private ReadOnly _강사들 As New List(Of String)     ' 명부 비교과 과목(순)
    ''' <summary>
    ''' With three instructors the numbers are 70, 71 and 72. 서버에서읽기 ignores any server row at or
    ''' beyond 70 + count.
    ''' </summary>
    Private Const GANGSA_NUM0 As Integer = 70            ' 외부강사 서버 번호 70~
    ''' <summary>
    ''' Rebuilt from the roster just before saving, then attached to the outgoing rows by
    ''' BigyoRoster.이름표담기.
    ''' </summary>
    Private _이름표글 As String = ""                    ' 이 표의 이름표 글(담기용)
    ''' <summary>
    ''' Kept so that 서버에서읽기 can pass it to BigyoRoster.시수재배치, which re-maps loaded hours to the
    ''' current slot layout.
    ''' </summary>
    Private _자리배치 As BigyoRoster.비교과자리 = Nothing

    ''' <summary>명부에서 갈래 이름과 외부강사, 자리 배치를 읽어요.</summary>
    Private Sub 명부이름읽기()
        ' Cleared first because the list is appended to below; without the clear, a second call
        ' would duplicate the instructor rows.
        _강사들.Clear()
        Dim ts As List(Of Dictionary(Of String, String)) = Nothing
        Try
            ' A failed roster load leaves ts as Nothing, and the layout is then decided by
            ' BigyoRoster.자리정하기 from Nothing.
            Dim pair = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, hakki)
            If pair IsNot Nothing Then ts = pair.Item2
        Catch
        End Try
        Dim k = BigyoRoster.자리정하기(sido, schoolFull, ts)
        _자리배치 = k ' 시수 칸이 자리를 따라가도록 기억
        ' A slot is shown only when the roster gave it a non-empty name; Nothing counts as empty.
        For i = 0 To 4
            _갈래표시(i) = JeondamGridStyle.표시아이디(k.이름들(i)) & If(k.명부에없음.Contains(i), " (명부에 없음)", "")
            _갈래보임(i) = (If(k.이름들(i), "") <> "")
        Next
        _강사들.AddRange(k.강사들)
        _이름표글 = k.이름표글
    End Sub

    ''' <summary>
    ''' Each setup step is wrapped separately, so one failing step does not stop the others. Only a
    ''' load failure is reported, through the footer and a disabled Save button.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        sido = If(AppSettings.gCity, "")
        schoolFull = If(AppSettings.gSchool, "")
        ' 학교 이름은 '○○초등학교' 꼴로 맞춰요.
        If schoolFull <> "" AndAlso Not schoolFull.EndsWith("초등학교") Then schoolFull &= "초등학교"
        tyear = AppSettings.gYear
        ' The semester comes from JeondamPlanStore. 서버에서읽기 and 저장실행 treat it as the primary
        ' semester and the other one as the copy.
        hakki = JeondamPlanStore.학기
        ' 표짜기 must run before 한번에넣기줄채우기 and 서버에서읽기 because it calls 명부이름읽기, which fills the fields
        ' both of them depend on.
        Try : 표짜기() : Catch : End Try
        Try : 한번에넣기줄채우기() : Catch : End Try
        Try
            서버에서읽기()
        Catch ex As Exception
            ' Save is disabled after a load error, so a grid that may hold only part of the saved
            ' hours cannot be written back.
            lblFooter.Text = "불러오다 문제가 생겼습니다: " & ex.Message & " — 창을 다시 열어 주세요."
            btnSave.Enabled = False
        End Try
        ' 외부강사 수업 날짜는 [비교과행사]에서 — 안내와 연결 버튼.
        Try : 강사안내붙이기() : Catch : End Try
        ' 편집 중 선택 색
        Try
            fpBigyo.ActiveSheet.SelectionBackColor = Color.FromArgb(190, 216, 245)
            fpBigyo.ActiveSheet.SelectionForeColor = Color.Black
        Catch
        End Try
        ' Resizing runs on Shown, once the form is placed and Screen.FromControl can find its
        ' monitor.
        AddHandler Me.Shown, Sub()
                                 Try
                                     표에맞춰크기()
                                 Catch
                                 End Try
                             End Sub
    End Sub
#End Region
#Region "시트: 표 짜기"
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrSep As Color = Color.FromArgb(90, 130, 185)
    ''' <summary>
    ''' Marks the editable cells, which are the cream cells the footer text refers to.
    ''' </summary>
    Private ReadOnly clrInput As Color = Color.FromArgb(255, 253, 235)
    Private ReadOnly clrGrid As Color = Color.FromArgb(185, 205, 225)

    Private Const MAX_BAN As Integer = 8
    Private Const COL_NAME As Integer = 0
    Private Const COL_G_BASE As Integer = 1
    ''' <summary>
    ''' Equals 49 with eight classes: column 0 holds names, columns 1–48 hold six grades of eight
    ''' classes, and column 49 holds the yearly row total.
    ''' </summary>
    Private Const COL_SUM As Integer = MAX_BAN * 6 + 1
    Private Const HEADER_ROWS As Integer = 2
    ' 행: 0 = 제목, 1 = 반 머리, 다음 = 갈래 5줄, 다음 = 외부강사 줄, 맨 아래 = '합'.
    ' '합' 줄 행은 줄 수가 바뀌어 함수로 구해요.
    Private Function 합줄행() As Integer
        ' With three instructors this gives 2 + 5 + 3 = 10, so the sheet gets 11 rows. Hidden
        ' category rows still count, because they keep their row index.
        Return HEADER_ROWS + 갈래.Length + _강사들.Count
    End Function
    ' 콤보에서 고른 줄(갈래 먼저, 다음 강사) → 표 행 번호. 감춘 갈래는 건너뜀.
    Private Function 콤보행(sel As Integer) As Integer
        ' A negative selection means nothing is chosen, and every caller treats a negative row as
        ' nothing to act on.
        If sel < 0 Then Return -1
        ' Walks the combo in the order 한번에넣기줄채우기 built it: visible categories first, then
        ' instructors. Example: visibility {T,F,T,T,F} with two instructors gives sel 0 → row 2,
        ' sel 1 → row 4, sel 2 → row 5, sel 3 → row 7 (the first instructor).
        Dim i As Integer = -1
        For G = 0 To 갈래.Length - 1
            If _갈래보임(G) Then
                i += 1
                If i = sel Then Return HEADER_ROWS + G
            End If
        Next
        For k = 0 To _강사들.Count - 1
            i += 1
            If i = sel Then Return HEADER_ROWS + 갈래.Length + k
        Next
        ' Returned when sel is past the last instructor.
        Return -1
    End Function

    ' 보이는 열·행에 맞춰 창 크기를 맞춰요(화면 작업 영역 안으로).
    Private Sub 표에맞춰크기()
        ' Only visible columns and rows are summed, so hidden class columns and hidden category
        ' rows do not widen or lengthen the form.
        Dim sheet As SheetView = fpBigyo.ActiveSheet
        If sheet Is Nothing Then Return
        Dim 표너비 As Integer = 0
        Dim 표높이 As Integer, 바깥높이 As Integer, 새너비 As Integer, 새높이 As Integer
        Dim 작업영역 As Rectangle
        For c = 0 To sheet.ColumnCount - 1
            If sheet.GetColumnVisible(c) Then 표너비 += CInt(sheet.Columns(c).Width)
        Next
        표높이 = 0
        For r = 0 To sheet.RowCount - 1
            If sheet.GetRowVisible(r) Then 표높이 += CInt(sheet.Rows(r).Height)
        Next
        바깥높이 = ClientSize.Height - fpBigyo.Height
        새너비 = 표너비 + 28
        새높이 = 표높이 + 바깥높이 + 24
        작업영역 = Screen.FromControl(Me).WorkingArea
        새너비 = Math.Min(새너비, 작업영역.Width - 40)
        새높이 = Math.Min(새높이, 작업영역.Height - 40)
        ' The width only grows, through Math.Max with the current width, while the height is set
        ' to fit in either direction. Example: a 900-pixel table gives 928, capped at the
        ' work-area width minus 40, and a form that is already wider keeps its width.
        If 새너비 > ClientSize.Width OrElse 새높이 <> ClientSize.Height Then ClientSize = New Size(Math.Max(새너비, ClientSize.Width), 새높이)
        ' After resizing, the form is pulled left and up so it stays inside the work area, but
        ' never past the work area's left or top edge.
        If Right > 작업영역.Right Then Left = Math.Max(작업영역.Left, 작업영역.Right - Width)
        If Bottom > 작업영역.Bottom Then Top = Math.Max(작업영역.Top, 작업영역.Bottom - Height)
    End Sub
#End Region
#Region "한 번에 넣기 — 학년(+기간) 시수를 한 번에"
    ' '한 번에 넣기' 바(갈래·강사 + 학년 범위 + 시수)를 채워요. 표를 짠 뒤 1번.
    Private Sub 한번에넣기줄채우기()
        ' Items are added in the same order that 콤보행 and 콤보gi count them: visible categories, then
        ' instructors.
        cboKind.Items.Clear()
        For i = 0 To 갈래.Length - 1
            If _갈래보임(i) Then cboKind.Items.Add(_갈래표시(i))
        Next
        For Each 강사 In _강사들 : cboKind.Items.Add(강사) : Next
        ' With no visible category and no instructor, nothing is selected, and 콤보행 later returns
        ' -1.
        If cboKind.Items.Count > 0 Then cboKind.SelectedIndex = 0
        cboG1.Items.Clear() : cboG2.Items.Clear()
        For i = 1 To 6
            cboG1.Items.Add(i & "학년") : cboG2.Items.Add(i & "학년")
        Next
        ' Defaults to the full range, grades 1 to 6.
        cboG1.SelectedIndex = 0 : cboG2.SelectedIndex = 5
        txtHours.Text = "1" ' 0이면 비우기처럼 돼요
    End Sub

    ' '일괄입력'을 누르면 선택한 학년 칸에 시수가 들어가고, '지우기'면 비워요.
    Private Sub btnFill_Click(sender As Object, e As EventArgs) Handles btnFill.Click
        칸채우기(False)
    End Sub
    Private Sub btnClear_Click(sender As Object, e As EventArgs) Handles btnClear.Click
        칸채우기(True)
    End Sub

    ''' <summary>
    ''' Class count per grade. 표짜기 loads it, and 칸채우기 loads it again here if it is still Nothing;
    ''' while it stays Nothing, every grade falls back to five classes.
    ''' </summary>
    Private _classMap As Dictionary(Of Integer, Integer) = Nothing

    ''' <summary>
    ''' Bulk fill or clear for one combo row across a grade range. It validates the input, collects
    ''' the columns of every shown class in those grades, and asks before touching cells that
    ''' already hold hours. It then writes the cells and recomputes the totals; nothing is saved
    ''' until the user presses Save.
    ''' </summary>
    Private Sub 칸채우기(지움 As Boolean)
        Try
            ' The combo index becomes a sheet row; -1 (no selection) ends the method quietly.
            Dim src As Integer = 콤보행(cboKind.SelectedIndex)
            If src < 0 Then Return

            ' ── 1) 학년 범위와 시수 ──────────────────────────────
            Dim G1 As Integer = cboG1.SelectedIndex + 1
            Dim G2 As Integer = cboG2.SelectedIndex + 1
            ' Reversed ranges are swapped, so choosing 5학년 then 2학년 fills grades 2 to 5.
            If G1 > G2 Then
                Dim t As Integer = G1
                G1 = G2
                G2 = t
            End If
            Dim Hours As Integer = 0
            ' Clearing skips the hours check entirely, so an invalid hours box does not block 지우기.
            If Not 지움 Then
                ' Negative or non-numeric hours are refused. A value of 0 is accepted and later
                ' written as an empty cell.
                If Not Integer.TryParse((txtHours.Text & "").Trim(), Hours) OrElse Hours < 0 Then
                    EduMsg.Show(Me, "시간은 0 이상 숫자로 넣어 주세요.", "한 번에 넣기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    txtHours.Focus() : Return
                End If
            End If

            ' ── 2) 범위 안 모든 학반 칸 모으기 ──────────────────────
            If _classMap Is Nothing Then
                Try : _classMap = JeondamHoursCalc.학급수맵() : Catch : End Try
            End If
            Dim sheet = fpBigyo.ActiveSheet
            Dim cells As New List(Of Integer)
            Dim 가득 As Integer = 0
            For G = G1 To G2
                ' A grade missing from the map gets five classes here, the same as 표짜기 shows.
                ' Counts above 8 are cut to 8.
                Dim BanCount As Integer = 5
                ' A mapped count of 0 or less is raised to 1 by Math.Max, so every grade in range
                ' contributes at least one column.
                If _classMap IsNot Nothing AndAlso _classMap.ContainsKey(G) Then BanCount = Math.Max(1, _classMap(G))
                BanCount = Math.Min(BanCount, MAX_BAN)      ' 8반 한계
                For Ban = 1 To BanCount
                    Dim col As Integer = 반열(G, Ban)
                    cells.Add(col)
                    ' A cell holding anything other than blank or "0" counts as already filled,
                    ' and that count drives the overwrite question.
                    Dim 옛 = (sheet.Cells(src, col).Text & "").Trim()
                    If 옛 <> "" AndAlso 옛 <> "0" Then 가득 += 1
                Next
            Next
            If cells.Count = 0 Then
                EduMsg.Show(Me, "그 학년에 등록된 반이 없습니다(전체 학반 설정에서 학반을 먼저 등록해 주세요).", "한 번에 넣기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' ── 3) 이미 넣어 둔 칸이 있으면 물어보기 ─────────────────
            If 가득 > 0 Then
                ' The question appears only when at least one target cell is already filled.
                ' Example: three filled cells with Hours 2 produce a prompt to overwrite them with
                ' 2시간.
                Dim 뜻 = String.Format("{0} · {1}학년~{2}학년 — 이미 넣어 둔 칸 {3}개가 있습니다." & vbCrLf & vbCrLf & "{4} 할까요?",
                    cboKind.Text, G1, G2, 가득, If(지움, "모두 비우기를", Hours & "시간으로 덮어쓰기를"))
                ' Any answer other than Yes leaves every cell unchanged.
                If EduMsg.Show(Me, 뜻, "한 번에 넣기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            End If

            ' ── 4) 모두 넣기 ─────────────────────────────────────
            For Each c In cells : sheet.Cells(src, c).Text = If(지움 OrElse Hours = 0, "", Hours.ToString()) : Next
            합다시셈()

            ' Reports the number of cells touched, including the ones that were empty before.
            lblFooter.Text = String.Format("{0} · {1}학년~{2}학년 {3}칸을 {4} — [저장]을 눌러야 남습니다.",
                cboKind.Text, G1, G2, cells.Count, If(지움, "비웠습니다", Hours & "시간으로 채웠습니다"))
        Catch ex As Exception
            EduMsg.Show(Me, "한 번에 넣다 문제가 생겼습니다: " & ex.Message, "한 번에 넣기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub
#End Region
#Region "자료 읽기·넣기·저장"
    ''' <summary>
    ''' Loads this semester's rows, or the other semester's when this one has no category hours. It
    ''' keeps the raw field arrays for category and instructor numbers and re-maps them to the
    ''' current slot layout. It then writes non-empty values into the sheet and shows who saved
    ''' last.
    ''' </summary>
    Private Sub 서버에서읽기()
        ' Without the server API the grid stays empty and the footer keeps its designer text.
        If Not EduApiClient.UseServerApi() Then Return
        Dim pair = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, hakki)
        If pair Is Nothing Then
            lblFooter.Text = "불러오지 못해 빈 표로 시작합니다."
            Return
        End If
        ' 이 학기에 비교과 시수가 하나도 없으면 다른 학기 것을 보여줘요.
        Try
            ' Only category rows 55–59 are tested. The semester counts as having hours when any
            ' Chr(2)-separated field parses to a number above 0; instructor rows alone do not
            ' count.
            Dim 시수있음 = pair.Item2.Any(Function(r)
                                          Dim n As Integer = 0
                                          Integer.TryParse(r("num") & "", n)
                                          Return n >= 55 AndAlso n <= 59 AndAlso
                                              (r("sisu") & "").Split(Chr(2)).Any(Function(a)
                                                                                    Dim v As Integer = 0
                                                                                    Return Integer.TryParse(a.Trim(), v) AndAlso v > 0
                                                                                End Function)
                                      End Function)
            If Not 시수있음 Then
                ' Yearly data is saved to both semesters, so the other semester's copy stands in
                ' for this one, and saving writes it back to both.
                Dim 다른 = If(hakki = "1학기", "2학기", "1학기")
                Dim 주머니 = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, 다른)
                ' If the other semester also fails to load, the original pair without hours is
                ' kept.
                If 주머니 IsNot Nothing AndAlso 주머니.Item2 IsNot Nothing Then
                    pair = 주머니
                    lblFooter.Text = hakki & " 자리가 비어 " & 다른 & " 것을 보여줍니다 — [저장]하면 1·2학기에 함께 저장됩니다."
                End If
            End If
        Catch
        End Try
        Dim sheet = fpBigyo.ActiveSheet
        ' Cleared so that numbers from an earlier load do not carry into this one.
        _서버sisu.Clear()
        For Each 한줄 In pair.Item2
            Dim num As Integer = 0 : Integer.TryParse(한줄("num") & "", num)
            ' Only category numbers and instructor numbers that have a row on the sheet are kept.
            ' An instructor number at or beyond GANGSA_NUM0 + count has no row and is dropped.
            If (num >= 55 AndAlso num <= 59) OrElse (num >= GANGSA_NUM0 AndAlso num < GANGSA_NUM0 + _강사들.Count) Then
                _서버sisu(num) = (한줄("sisu") & "").Split(Chr(2))   ' 저장 때 나머지 칸 보존용
            End If
        Next
        _서버sisu = BigyoRoster.시수재배치(_자리배치, _서버sisu)   ' 자리가 옮겨졌으면 시수도 따라감
        For Each kv In _서버sisu
            Dim num As Integer = kv.Key, row As Integer
            ' Example: num 57 goes to row 2 + 2 = 4, and num 71 goes to row 2 + 5 + 1 = 8.
            If num >= 55 AndAlso num <= 59 Then
                row = HEADER_ROWS + (num - 55)
            Else
                row = HEADER_ROWS + 갈래.Length + (num - GANGSA_NUM0)
            End If
            Dim f = kv.Value
            For G = 1 To 6
                For Ban = 1 To MAX_BAN
                    Dim idx As Integer = (G - 1) * 15 + (Ban - 1) ' 학년마다 15칸
                    ' Example: grade 2, class 3 reads field 17. An array shorter than that index
                    ' simply leaves the cell blank.
                    If idx >= f.Length Then Continue For
                    Dim v As String = (f(idx) & "").Trim()
                    ' Blank and "0" are left empty, which matches how 칸채우기 writes zero.
                    If v <> "" AndAlso v <> "0" Then sheet.Cells(row, 반열(G, Ban)).Value = v
                Next
            Next
        Next
        합다시셈()
        ' Finds the latest makeTime among the category and instructor rows and takes makeName from
        ' that same row.
        Dim 지문에서 As String = "", 시각에서 As String = ""
        Try
            For Each row In pair.Item2
                Dim num As Integer = 0 : Integer.TryParse(row("num") & "", num)
                If Not ((num >= 55 AndAlso num <= 59) OrElse (num >= GANGSA_NUM0 AndAlso num < GANGSA_NUM0 + _강사들.Count)) Then Continue For
                Dim mt As String = If(row.ContainsKey("makeTime"), row("makeTime") & "", "")
                If mt = "" Then Continue For
                ' 저장실행 writes makeTime as yyyy-MM-dd, so a plain string comparison orders those
                ' dates.
                If mt > 시각에서 Then
                    시각에서 = mt : 지문에서 = If(row.ContainsKey("makeName"), row("makeName") & "", "")
                End If
            Next
        Catch
        End Try
        ' No makeTime on any kept row means the grid has never been saved.
        lblFooter.Text = "연간 · " & If(시각에서 = "", "아직 저장한 적이 없습니다 — 크림색 칸에 넣고 [저장]하세요.",
            "🔒 마지막 저장 : " & 지문에서 & " · " & 시각에서)
    End Sub

    ''' <summary>
    ''' Raw Chr(2)-split field arrays per server number, taken from the last load or save. 저장실행
    ''' clones them so that fields the sheet does not show survive a save.
    ''' </summary>
    Private _서버sisu As New Dictionary(Of Integer, String())
    ''' <summary>
    ''' Set once in the constructor and passed to every load and save call.
    ''' </summary>
    Private sido As String = "", schoolFull As String = "", tyear As String = "", hakki As String = ""

    ' 콤보에서 고른 줄이 갈래면 갈래 번호(0~4), 강사면 -1.
    Private Function 콤보gi(sel As Integer) As Integer
        If sel < 0 Then Return -1
        Dim i As Integer = -1
        For G = 0 To 갈래.Length - 1
            If _갈래보임(G) Then
                i += 1
                If i = sel Then Return G
            End If
        Next
        Return -1 ' 강사줄
    End Function
    ' 학년(1~6)·반(1~8) → 표 열 번호.
    Private Function 반열(g As Integer, b As Integer) As Integer
        ' Example: grade 3, class 2 → 1 + 2 × 8 + 1 = 18; grade 6, class 8 → 48, the last class
        ' column before COL_SUM.
        Return COL_G_BASE + (g - 1) * MAX_BAN + (b - 1)
    End Function
    ''' <summary>
    ''' True for columns 1, 9, 17, 25, 33 and 41, where the thick grade separator is drawn.
    ''' </summary>
    Private Function 학년시작열인가(c As Integer) As Boolean
        For g = 1 To 6
            If c = 반열(g, 1) Then Return True
        Next
        Return False
    End Function
    ''' <summary>표를 짜요: 머리 2줄, 갈래 줄, 외부강사 줄, 맨 아래 합 줄.</summary>
    Private Sub 표짜기()
        명부이름읽기() ' 갈래 이름을 표 머리에 실으려고 먼저 읽어요
        Dim sheet = fpBigyo.ActiveSheet
        ' Sizes come from 합줄행 after 명부이름읽기 has filled the instructor list; with no instructors the
        ' sheet has 8 rows.
        sheet.ColumnCount = COL_SUM + 1 : sheet.RowCount = 합줄행() + 1
        ' If this fails, _classMap keeps its previous value, and every grade missing from it shows
        ' five classes.
        Try : _classMap = JeondamHoursCalc.학급수맵() : Catch : End Try
        sheet.Rows(0).Height = 30 : sheet.Rows(1).Height = 26 : For r = HEADER_ROWS To sheet.RowCount - 1 : sheet.Rows(r).Height = 34 : Next
        sheet.Columns(COL_NAME).Width = 120
        sheet.Cells(0, COL_NAME).Value = "비교과"
        ' The title cell spans both header rows. Span failures are ignored so the grid still
        ' builds.
        Try : sheet.AddSpanCell(0, COL_NAME, 2, 1) : Catch : End Try
        sheet.Cells(0, COL_NAME).BackColor = clrHeaderBg : sheet.Cells(0, COL_NAME).ForeColor = Color.White
        sheet.Cells(0, COL_NAME).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)
        sheet.Cells(0, COL_NAME).HorizontalAlignment = CellHorizontalAlignment.Center : sheet.Cells(0, COL_NAME).Locked = True
        For G = 1 To 6
            Dim BanCount As Integer = 5
            ' The count is clamped to 1..8, and a grade absent from the map shows five classes.
            If _classMap IsNot Nothing AndAlso _classMap.ContainsKey(G) Then BanCount = Math.Max(1, Math.Min(MAX_BAN, _classMap(G)))
            ' 반 머리(행 1)와 학년 머리(행 0)
            For Ban = 1 To MAX_BAN
                Dim c = 반열(G, Ban)
                ' All eight class columns of each grade are created, and the ones beyond the
                ' grade's class count are only hidden. Column numbers from 반열 therefore stay fixed
                ' whatever the class counts are.
                sheet.Columns(c).Width = 42 : sheet.Columns(c).Visible = (Ban <= BanCount)
                sheet.Cells(1, c).Value = Ban & "반"
                sheet.Cells(1, c).BackColor = clrSep : sheet.Cells(1, c).ForeColor = Color.White
                sheet.Cells(1, c).Font = New System.Drawing.Font("맑은 고딕", 9, System.Drawing.FontStyle.Bold)
                sheet.Cells(1, c).HorizontalAlignment = CellHorizontalAlignment.Center : sheet.Cells(1, c).Locked = True
                sheet.Cells(0, c).BackColor = clrHeaderBg : sheet.Cells(0, c).ForeColor = Color.White
                sheet.Cells(0, c).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)
                sheet.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center : sheet.Cells(0, c).Locked = True
            Next
            sheet.Cells(0, 반열(G, 1)).Value = G & "학년"
            ' The grade label spans only the visible classes of that grade.
            Try : sheet.AddSpanCell(0, 반열(G, 1), 1, BanCount) : Catch : End Try
        Next

        ' '연간 합' 열 머리(2줄 묶기)
        sheet.Columns(COL_SUM).Width = 74
        sheet.Cells(0, COL_SUM).Value = "연간 합"
        Try : sheet.AddSpanCell(0, COL_SUM, 2, 1) : Catch : End Try
        sheet.Cells(0, COL_SUM).BackColor = clrHeaderBg : sheet.Cells(0, COL_SUM).ForeColor = Color.White
        sheet.Cells(0, COL_SUM).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)
        sheet.Cells(0, COL_SUM).HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.Cells(0, COL_SUM).Locked = True
        sheet.Cells(1, COL_SUM).Locked = True

        For G As Integer = 0 To 갈래.Length - 1
            Dim r As Integer = HEADER_ROWS + G
            sheet.Cells(r, COL_NAME).Value = _갈래표시(G)
            Try : sheet.SetRowVisible(r, _갈래보임(G)) : Catch : End Try ' 명부에 없으면 줄을 감춰요
            sheet.Cells(r, COL_NAME).BackColor = Color.FromArgb(213, 236, 199) : sheet.Cells(r, COL_NAME).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)
            sheet.Cells(r, COL_NAME).HorizontalAlignment = CellHorizontalAlignment.Center : sheet.Cells(r, COL_NAME).Locked = True
            ' Every class column of the row is unlocked for editing, hidden ones included; only
            ' the name and total columns are locked.
            For j = 1 To COL_SUM - 1
                sheet.Cells(r, j).BackColor = clrInput : sheet.Cells(r, j).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(r, j).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold) : sheet.Cells(r, j).Locked = False
            Next
            ' Locked because 합다시셈 writes this cell.
            Dim hs As Cell = sheet.Cells(r, COL_SUM) : hs.Value = "" : hs.Locked = True
            hs.BackColor = Color.FromArgb(240, 247, 236) : hs.ForeColor = Color.FromArgb(21, 115, 71)
            hs.Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold) : hs.HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        ' 외부강사 줄
        For k = 0 To _강사들.Count - 1
            Dim r As Integer = HEADER_ROWS + 갈래.Length + k
            sheet.Cells(r, COL_NAME).Value = _강사들(k)
            sheet.Cells(r, COL_NAME).BackColor = Color.FromArgb(213, 236, 199)
            sheet.Cells(r, COL_NAME).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)
            sheet.Cells(r, COL_NAME).HorizontalAlignment = CellHorizontalAlignment.Center : sheet.Cells(r, COL_NAME).Locked = True
            For j As Integer = 1 To COL_SUM - 1
                sheet.Cells(r, j).BackColor = clrInput : sheet.Cells(r, j).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(r, j).Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold) : sheet.Cells(r, j).Locked = False
            Next
            Dim ks As Cell = sheet.Cells(r, COL_SUM) : ks.Value = "" : ks.Locked = True
            ks.BackColor = Color.FromArgb(240, 247, 236) : ks.ForeColor = Color.FromArgb(21, 115, 71)
            ks.Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold) : ks.HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        Dim r0 As Integer = 합줄행() ' '합' 줄은 맨 아래
        sheet.Cells(r0, COL_NAME).Value = "합"
        ' The whole total row is locked, so edits can only happen in category and instructor rows.
        For j As Integer = 0 To COL_SUM
            Dim hs As Cell = sheet.Cells(r0, j) : hs.BackColor = Color.FromArgb(226, 240, 217)
            hs.Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)
            hs.HorizontalAlignment = CellHorizontalAlignment.Center : hs.Locked = True
        Next
        ' 학년 사이 구분선
        For G As Integer = 1 To 6
            ' Thick left border on the first class column of each grade, drawn through every row
            ' including the headers.
            Dim c As Integer = 반열(G, 1)
            For rr = 0 To sheet.RowCount - 1
                면얹기(sheet, rr, c, New ComplexBorderSide(clrSep, 2), Nothing, Nothing, Nothing)
            Next
        Next
        ' 합 줄과 머리 줄 구분선
        For c = 0 To COL_SUM
            면얹기(sheet, r0, c, If((학년시작열인가(c) OrElse c = COL_SUM), New ComplexBorderSide(clrSep, 2), Nothing), New ComplexBorderSide(clrSep, 2), Nothing, New ComplexBorderSide(clrSep, 2))
            면얹기(sheet, 0, c, Nothing, New ComplexBorderSide(clrSep, 2), Nothing, Nothing)
        Next
        ' 제목 열과 연간 합 열 테두리
        For rr = 0 To sheet.RowCount - 1
            면얹기(sheet, rr, 0, New ComplexBorderSide(clrSep, 2), Nothing, Nothing, Nothing)
            면얹기(sheet, rr, COL_SUM, New ComplexBorderSide(clrSep, 2), Nothing, New ComplexBorderSide(clrSep, 2), Nothing)
        Next

        ' Centring is applied to every cell after all other styling, header cells included.
        For r As Integer = 0 To sheet.RowCount - 1
            For c As Integer = 0 To COL_SUM
                Dim bc As Cell = sheet.Cells(r, c) : bc.HorizontalAlignment = CellHorizontalAlignment.Center
                bc.VerticalAlignment = CellVerticalAlignment.Center
            Next
        Next
        sheet.HorizontalGridLine = New GridLine(GridLineType.Flat, clrGrid) : sheet.VerticalGridLine = New GridLine(GridLineType.Flat, clrGrid)
        ' 행 번호·열 머리(A,B,C…)는 감춰요.
        sheet.RowHeader.Visible = False
        sheet.ColumnHeader.Visible = False
        sheet.FrozenColumnCount = 1 ' 제목 열 고정
        합다시셈() ' 줄·열·연간 합을 바로 셈
        ' Totals are recomputed on every EditChange event raised while a cell is being edited.
        AddHandler fpBigyo.EditChange, Sub(o As Object, e As FarPoint.Win.Spread.EditorNotifyEventArgs)
                                            합다시셈()
                                        End Sub
        ' 표에서 줄을 누르면 콤보도 그 줄로 맞춰요.
        AddHandler fpBigyo.CellClick, Sub(o As Object, e As FarPoint.Win.Spread.CellClickEventArgs)
                                           ' Selects the first combo entry whose row matches the
                                           ' clicked row. Clicks on the headers or the total row
                                           ' match no entry and leave the combo unchanged.
                                           Try
                                               Dim newSel As Integer = -1
                                               For si = 0 To cboKind.Items.Count - 1
                                                   If 콤보행(si) = e.Row Then newSel = si : Exit For
                                               Next
                                               If newSel >= 0 Then cboKind.SelectedIndex = newSel
                                           Catch
                                           End Try
                                       End Sub
    End Sub
    ''' <summary>
    ''' Changes only the sides it is given. A Nothing argument keeps that side from the cell's
    ''' existing ComplexBorder, or leaves it empty if the cell has none. For a cell inside a span,
    ''' the border goes on the span's first row in the same column.
    ''' </summary>
    Private Sub 면얹기(s As SheetView, r As Integer, c As Integer, 왼 As ComplexBorderSide, 위 As ComplexBorderSide, 오 As ComplexBorderSide, 아래 As ComplexBorderSide)
        Try
            Dim row0 As Integer = r
            Try
                Dim sp = s.GetSpanCell(r, c) : If sp IsNot Nothing Then row0 = sp.Row
            Catch
            End Try
            Dim cb As ComplexBorder = TryCast(s.Cells(row0, c).Border, ComplexBorder)
            Dim 빈변 = ComplexBorderSide.Empty
            Dim 좌 = If(왼 IsNot Nothing, 왼, If(cb IsNot Nothing, cb.Left, 빈변))
            Dim 상 = If(위 IsNot Nothing, 위, If(cb IsNot Nothing, cb.Top, 빈변))
            Dim 우 = If(오 IsNot Nothing, 오, If(cb IsNot Nothing, cb.Right, 빈변))
            Dim 하 = If(아래 IsNot Nothing, 아래, If(cb IsNot Nothing, cb.Bottom, 빈변))
            s.Cells(row0, c).Border = New ComplexBorder(좌, 상, 우, 하)
        Catch
        End Try
    End Sub
    ''' <summary>합 줄(열마다)과 연간 합 열(줄마다), 전체 연간 합을 다시 셈해요.</summary>
    Private Sub 합다시셈()
        Try
            ' Totals cover columns 1 to COL_SUM − 1 and data rows 2 up to the row just above the
            ' total row.
            Dim s = fpBigyo.ActiveSheet : Dim 합줄번호 = 합줄행() : Dim 반끝 = Math.Min(s.ColumnCount, COL_SUM)
            For c = 1 To 반끝 - 1
                ' Hidden class columns are skipped, so any text left in them counts in neither the
                ' column totals nor the row totals.
                If Not s.GetColumnVisible(c) Then Continue For
                ' Val reads the leading number of the text, so blank or non-numeric text counts as
                ' 0. Example: 3, 2 and a blank in one column give 5.
                Dim v = 0 : For r = 2 To 합줄번호 - 1 : v += CInt(Val(If(s.Cells(r, c).Text, "0"))) : Next
                ' A zero sum is shown as a grey "0", and positive sums in green.
                s.Cells(합줄번호, c).Value = If(v > 0, v.ToString(), "0")
                s.Cells(합줄번호, c).ForeColor = If(v > 0, Color.FromArgb(21, 115, 71), Color.FromArgb(150, 156, 164))
            Next
            If COL_SUM < s.ColumnCount Then
                Dim tot As Integer = 0
                For r = 2 To 합줄번호 - 1
                    Dim rowtot As Integer = 0
                    For c = 1 To 반끝 - 1
                        If Not s.GetColumnVisible(c) Then Continue For
                        rowtot += CInt(Val(If(s.Cells(r, c).Text, "0")))
                    Next
                    ' Row totals carry the 시간 suffix and stay blank when zero. Example: a row with
                    ' 2 in six classes shows 12시간.
                    s.Cells(r, COL_SUM).Value = If(rowtot > 0, rowtot & "시간", "")
                    If s.GetRowVisible(r) Then tot += rowtot ' 보이는 줄만 연간 합에
                Next
                s.Cells(합줄번호, COL_SUM).Value = If(tot > 0, tot & "시간", "")
            End If
        Catch
        End Try
    End Sub
    ''' <summary>강사 수업의 날짜 배치는 [비교과행사]에서 하므로, 외부강사가 있으면 안내 문구를
    ''' 걸고 '비교과행사' 창을 여는 버튼을 붙여요.</summary>
    Private Sub 강사안내붙이기()
        ' The five category names are matched directly here, without the roster, to decide whether
        ' any external instructor exists.
        Dim 갈래들 As String() = {"사서", "보건", "영양", "상담", "기타"}
        Dim 외부강사 As New List(Of String)
        Try
            Dim 읽기 = EduApiClient.GradeClassLoad(sido, schoolFull)
            If 읽기 Is Nothing Then Return
            For Each 한줄 In 읽기
                ' Only class entries registered under grade "비교과" are considered.
                If (If(한줄.ContainsKey("grade"), 한줄("grade"), "")) <> "비교과" Then Continue For
                Dim 과목이름 As String = (If(한줄.ContainsKey("class"), 한줄("class"), "")).Trim()
                ' Every leading "비-" is stripped, and an entry that is empty afterwards is
                ' skipped.
                Do While 과목이름.StartsWith("비-") : 과목이름 = 과목이름.Substring(2).Trim() : Loop
                If 과목이름 = "" Then Continue For
                Dim Base As String = 과목이름
                ' Trailing digits are dropped only for the comparison. Example: "보건2" becomes 보건
                ' and counts as a category; a name whose base is none of the five is added, digits
                ' kept, as an external instructor.
                Do While Base.Length > 0 AndAlso Char.IsDigit(Base(Base.Length - 1)) : Base = Base.Substring(0, Base.Length - 1) : Loop
                If Not 갈래들.Contains(Base) Then 외부강사.Add(과목이름)
            Next
        Catch
            Return
        End Try
        ' With no external instructor there is no notice and no button.
        If 외부강사.Count = 0 Then Return
        lblFooter.Text = "외부강사 수업의 날짜 배치는 [비교과행사]에서 합니다." & "   " & lblFooter.Text
        Try
            ' Placed 150 pixels left of Save and anchored top-right, so it keeps its distance from
            ' the footer's right edge when the form is resized.
            Dim 이동 As New Button With {.Text = "비교과행사 열기", .Size = New Size(140, 36), .FlatStyle = FlatStyle.Flat}
            이동.BackColor = Color.FromArgb(47, 111, 180) : 이동.ForeColor = Color.White
            이동.Font = New System.Drawing.Font("맑은 고딕", 10, System.Drawing.FontStyle.Bold)
            이동.Cursor = Cursors.Hand : 이동.TextAlign = ContentAlignment.MiddleCenter : 이동.FlatAppearance.BorderSize = 0
            이동.Anchor = (AnchorStyles.Top Or AnchorStyles.Right)
            이동.Location = New Point(btnSave.Left - 150, btnSave.Top)
            ' Errors while opening the other form are shown as a warning instead of escaping the
            ' click handler.
            AddHandler 이동.Click, Sub()
                                     Try
                                         창관리.하나만열기(GetType(BigyoHangsaForm), Function() New BigyoHangsaForm(), Me)
                                     Catch ex As Exception
                                         EduMsg.Show(Me, "비교과행사 열기 오류: " & ex.Message, "비교과행사", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                                     End Try
                                 End Sub
            footerPanel.Controls.Add(이동) : 이동.BringToFront()
        Catch
        End Try
    End Sub
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Close()
    End Sub


#End Region
    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        ' Only the result text decides between the success message and the warning, so 저장실행's
        ' texts must keep the "저장 완료" prefix and the "실패" marker.
        Dim 결과문구 = 저장실행()
        ' A result starting with "저장 완료" takes this branch, unless the other-semester copy
        ' failed.
        If 결과문구.StartsWith("저장 완료") AndAlso Not 결과문구.Contains("실패") Then
            EduMsg.Show(Me, "비교과 시수를 저장했습니다 (연간 — 1·2학기 같음)." & vbCrLf &
                "전담 주당배당에도 그대로 보입니다.", "비교과 시간편성", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            EduMsg.Show(Me, 결과문구, "비교과 시간편성", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ''' <summary>표의 시수를 서버에 저장해요(이 학기 + 다른 학기에 같이). 결과 문구를 돌려줘요.</summary>
    Private Function 저장실행() As String
        Try
            If Not EduApiClient.UseServerApi() Then Return "지금은 저장할 수 없습니다."
            Dim s = fpBigyo.ActiveSheet
            Dim rows As New List(Of Dictionary(Of String, String))
            Dim 오늘 As String = DateTime.Now.ToString("yyyy-MM-dd")
            Dim 만든이 As String = AppSettings.외부아이디()
            ' Each sheet row is paired with its server number: categories 55–59 in order, then
            ' instructors from GANGSA_NUM0. Hidden categories are still saved, as blanks unless
            ' something was entered in them.
            Dim 담을줄 As New List(Of Tuple(Of Integer, Integer)) ' (표행, 번호)
            For k = 0 To 갈래.Length - 1 : 담을줄.Add(Tuple.Create(HEADER_ROWS + k, 55 + k)) : Next ' 갈래 번호 55~59
            For k = 0 To _강사들.Count - 1 : 담을줄.Add(Tuple.Create(HEADER_ROWS + 갈래.Length + k, GANGSA_NUM0 + k)) : Next
            For Each 줄 In 담을줄
                Dim num = 줄.Item2
                Dim f As String()
                ' Existing fields are cloned, so positions the sheet does not cover keep their
                ' server values. A missing or shorter array starts from 95 empty fields instead.
                If _서버sisu.ContainsKey(num) AndAlso _서버sisu(num).Length >= 95 Then
                    f = DirectCast(_서버sisu(num).Clone(), String())
                Else
                    f = Enumerable.Repeat("", 95).ToArray()
                End If
                For G = 1 To 6
                    For Ban = 1 To MAX_BAN
                        ' Uses the same layout as loading: grade G, class Ban sits at field (G −
                        ' 1) × 15 + Ban − 1, so grade 6, class 8 is field 82. Hidden class columns
                        ' are written too, from whatever text they hold.
                        Dim idx As Integer = (G - 1) * 15 + (Ban - 1)
                        If idx >= f.Length Then Continue For
                        Dim v As String = (s.Cells(줄.Item1, 반열(G, Ban)).Text & "").Trim()
                        ' A blank cell writes an empty string, so clearing a cell clears the saved
                        ' value.
                        f(idx) = v
                    Next
                Next
                ' makeTime holds only the date, so two saves on the same day show the same time in
                ' the footer.
                rows.Add(New Dictionary(Of String, String) From {
                    {"num", num.ToString()}, {"sisu", String.Join(Chr(2), f)},
                    {"makeName", 만든이}, {"makeTime", 오늘}})
            Next
            ' 이름표 글을 명부에서 다시 만들어요.
            Try
                Dim 이름줄들 As List(Of Dictionary(Of String, String)) = Nothing
                Try
                    ' The roster is loaded again so the name tag reflects it at save time. If
                    ' building the tag throws, the last value of _이름표글 is kept.
                    Dim 주머니 = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, hakki)
                    If 주머니 IsNot Nothing Then 이름줄들 = 주머니.Item2
                Catch
                End Try
                Dim 명줄 = BigyoRoster.자리표(sido, schoolFull, 이름줄들)
                _이름표글 = BigyoRoster.자리표글(명줄)
            Catch
            End Try
            BigyoRoster.이름표담기(rows, _이름표글)
            ' A negative result means the save failed, and nothing is copied to the other
            ' semester.
            Dim final As Integer = EduApiClient.TukTeacher2UpdateRows(sido, schoolFull, tyear, hakki, rows)
            If final < 0 Then Return "저장하지 못했습니다 — 잠시 뒤 다시 눌러 주세요."
            ' '연간' = 1·2학기 같음. 다른 학기에도 같이 써요.
            Try
                Dim 다른학기 = If(hakki = "1학기", "2학기", "1학기")
                Dim 다른쪽 = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, 다른학기)
                ' The copy is written only when the other semester loads and reports its own name
                ' in Item1; otherwise it is skipped without a message. An exception during the
                ' copy is reported as a failed copy.
                If 다른쪽 IsNot Nothing AndAlso (If(다른쪽.Item1, "") = 다른학기) Then
                    Dim cpFinal As Integer = EduApiClient.TukTeacher2UpdateRows(sido, schoolFull, tyear, 다른학기, rows)
                    If cpFinal < 0 Then Return "저장 완료 (" & final & "줄) — 단 " & 다른학기 & " 자리 복사는 실패했습니다. 다시 저장해 주세요."
                End If
            Catch ex As Exception
                Return "저장 완료 (" & final & "줄) — 단 다른 학기 자리 복사는 실패했습니다(" & ex.Message & "). 다시 저장해 주세요."
            End Try
            ' Refreshed after a successful save, so the next save starts from the values just
            ' written.
            For Each row In rows
                Dim num As Integer = 0
                Integer.TryParse(row("num"), num)
                _서버sisu(num) = row("sisu").Split(Chr(2))
            Next
            lblFooter.Text = hakki & " · 저장 완료 (" & final & "줄, " & 오늘 & ")"
            Return "저장 완료 (" & final & "줄)"
        Catch ex As Exception
            Return "저장 오류: " & ex.Message
        End Try
    End Function

    ''' <summary>점검용: 첫 칸에 7을 넣어 저장하고 서버에서 다시 읽어 맞는지 본 뒤, 원래 값으로
    ''' 되돌려 다시 저장해요. 결과는 bigyosave.log 에 남겨요.</summary>
    Public Sub RunBigyoSaveSelfTest()
        ' Works on row 2 (the first category, server number 55) at grade 1, class 1, which maps to
        ' field 0. It saves twice, putting the original value back with the second save.
        Dim log As New System.Text.StringBuilder()
        Try
            Dim s = fpBigyo.ActiveSheet
            Dim r As Integer = 2, c As Integer = 반열(1, 1)
            Dim prev As String = (s.Cells(r, c).Text & "")
            s.Cells(r, c).Value = "7"
            log.AppendLine("저장1: " & 저장실행())
            Dim pair = EduApiClient.TukTeacher2Load(sido, schoolFull, tyear, hakki)
            Dim reread As String = "(못 읽음)"
            If pair IsNot Nothing Then
                For Each row In pair.Item2
                    ' Only the first field of the 55 row is compared; if several rows carry 55,
                    ' the last one wins.
                    If (row("num") & "") = "55" Then
                        Dim f = (row("sisu") & "").Split(Chr(2))
                        If f.Length > 0 Then reread = f(0)
                    End If
                Next
            End If
            log.AppendLine("넣은 값=7 · 서버에서 다시 읽은 값=" & reread & " → " & If(reread = "7", "일치 ✓", "불일치 ✗"))
            ' A blank original is restored as Nothing rather than an empty string.
            s.Cells(r, c).Value = If(prev = "", Nothing, prev)
            log.AppendLine("저장2(복원): " & 저장실행())
            log.AppendLine("원값(" & If(prev = "", "빈칸", prev) & ") 복원 저장까지 끝")
        Catch ex As Exception
            log.AppendLine("오류: " & ex.ToString())
        End Try
        ' The log goes to the application's startup folder as UTF-8 with a byte order mark, and it
        ' is written even when the test throws.
        System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "bigyosave.log"), log.ToString(), New System.Text.UTF8Encoding(True))
    End Sub

    ''' <summary>점검용: 값이 있는 열린 칸에서 편집을 시작했을 때 글이 전체 선택되는지
    ''' 확인해 editsel.log 에 남겨요. OnShown 에서 환경 변수가 켜져 있을 때만 불려요.</summary>
    Private Sub 편집선택자가검증()
        Dim log As New System.Text.StringBuilder()
        Try
            Dim s = fpBigyo.ActiveSheet
            ' 값이 있는 열린 칸 하나를 찾아요.
            Dim rr As Integer = -1, cc As Integer = -1
            ' The search starts at row 1 and column 1, skipping only the name column, and uses the
            ' first unlocked cell with a value.
            For rn = 1 To s.RowCount - 1
                For cn = 1 To s.ColumnCount - 1
                    If Convert.ToString(s.Cells(rn, cn).Value).Trim() <> "" AndAlso Not s.Cells(rn, cn).Locked Then rr = rn : cc = cn : Exit For
                Next
                If rr >= 0 Then Exit For
            Next
            If rr < 0 Then
                log.AppendLine("값 있는 열린 칸 없음 — 판정 불가")
            Else
                s.SetActiveCell(rr, cc)
                fpBigyo.EditMode = True
                ' DoEvents lets the sheet create its editing control before EditingControl is
                ' read.
                System.Windows.Forms.Application.DoEvents()
                ' ed is typed Object, so Text, SelectionLength and BackColor are resolved at run
                ' time.
                Dim ed As Object = fpBigyo.EditingControl
                If ed Is Nothing Then
                    log.AppendLine("편집 컨트롤 없음")
                Else
                    log.AppendLine("칸(" & rr & "," & cc & ") 글=" & ed.Text & " 선택길이=" & ed.SelectionLength & "/" & ed.Text.Length & " 배경=" & ed.BackColor.Name & " EditModeReplace=" & fpBigyo.EditModeReplace)
                    ' Passes only when the whole, non-empty text is selected.
                    log.AppendLine("판정: " & If(ed.SelectionLength = ed.Text.Length AndAlso ed.Text.Length > 0, "전체 선택 통과", "[X] 선택 안 됨"))
                End If
                fpBigyo.EditMode = False
            End If
        Catch ex As Exception
            log.AppendLine("오류: " & ex.Message)
        End Try
        System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "editsel.log"), log.ToString(), System.Text.Encoding.UTF8)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' BeginInvoke defers the check until after OnShown returns, so the form is already
        ' displayed when it runs.
        If System.Environment.GetEnvironmentVariable("EASYEDU_EDITSELTEST") = "1" Then BeginInvoke(Sub() 편집선택자가검증())
        ' 점검용: EASYEDU_204EDIT=1 이면 6초 뒤 첫 칸들을 편집해 합계를 edit204.log 에 남기고 창을 닫아요.
        If System.Environment.GetEnvironmentVariable("EASYEDU_204EDIT") = "1" Then
            ' The timer is stopped on its first tick, so the check runs only once.
            Dim timer As New System.Windows.Forms.Timer() With {.Interval = 6000}
            AddHandler timer.Tick, Sub()
                                        timer.Stop()
                                        Dim log As New System.Text.StringBuilder()
                                        Try
                                            Dim s = Me.fpBigyo.ActiveSheet
                                            Dim arows As New List(Of Integer) From {HEADER_ROWS} ' 첫 갈래 줄, 강사가 있으면 첫 강사 줄
                                            If Me._강사들.Count > 0 Then arows.Add(HEADER_ROWS + Me.갈래.Length)
                                            For Each ar In arows
                                                Dim ac As Integer = 1
                                                ' Logs the lock state, the cell text and the column
                                                ' total before the edit, for comparison with the
                                                ' values after the commit.
                                                log.AppendLine("── row=" & ar & " [" & Convert.ToString(s.Cells(ar, COL_NAME).Value) & "] col=" & ac & " locked=" & s.Cells(ar, ac).Locked & " before=[" & s.Cells(ar, ac).Text & "] 합=[" & s.Cells(Me.합줄행(), ac).Text & "]")
                                                s.SetActiveCell(ar, ac)
                                                Me.fpBigyo.EditMode = True
                                                System.Windows.Forms.Application.DoEvents()
                                                Dim ed As Object = Me.fpBigyo.EditingControl
                                                log.AppendLine("   editing=" & (ed IsNot Nothing))
                                                ' "3" is typed into the editor, and leaving edit
                                                ' mode commits it as the cell value.
                                                If ed IsNot Nothing Then ed.Text = "3"
                                                Me.fpBigyo.EditMode = False
                                                System.Windows.Forms.Application.DoEvents()
                                                log.AppendLine("   after commit: cell=[" & s.Cells(ar, ac).Text & "] 합=[" & s.Cells(Me.합줄행(), ac).Text & "] 줄합=[" & s.Cells(ar, COL_SUM).Text & "] 총합=[" & s.Cells(Me.합줄행(), COL_SUM).Text & "]")
                                            Next
                                        Catch ex As Exception
                                            log.AppendLine("오류: " & ex.ToString())
                                        End Try
                                        Try : System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "edit204.log"), log.ToString(), System.Text.Encoding.UTF8) : Catch : End Try
                                        ' The form closes itself after writing the log, whatever
                                        ' the result.
                                        Try : Me.Close() : Catch : End Try
                                    End Sub
            timer.Start()
        End If
    End Sub

End Class
End Namespace
