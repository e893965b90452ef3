' Lets the user browse another school's event data for one of three domains, preview it in a grid,
' and hand chosen rows to a parent form through the OnApplyRows callback. After the form is shown,
' the school list is fetched on a background task and its result is marshalled back with
' BeginInvoke. Selecting the first row triggers LoadPreview, which fetches that school's rows and
' maps their x-numbered web keys to keys that match the preview column names. The statMode field
' switches the same preview grid among four views: school view, nationwide ranking, month
' distribution and keyword case search. Each statistics view rebuilds the grid columns, and
' ExitStatMode restores the domain columns. The busy flag guards only the school-list load and the
' ranking load.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    ''' <summary>
    ''' "다른 학교 자료 참고" — 다른 학교 자료를 DataGridView로 미리 보여 준다. 다른 학교를 고르면 학교 전체를 로드해
    ''' 미리보기 표에 채우고, '선택한 행 담기'/'전체 담기'로 내 표 빈칸에 밀어 넣는다.
    ''' - 학교행사(SchoolEvent) / 학년행사(GradeEvent) / 비교과행사(BigyoEvent) 공통.
    ''' - 학년행사(GradeEvent): 상단 콤보로 학년(1~6)을 바꿔 본다(각 학년별 행사는 자료가 다름).
    ''' </summary>
    Partial Public Class OtherSchoolBrowserForm

        ''' <summary>본교에서 부른 도메인(현재 화면 기준).</summary>
        Public Enum RefDomain
            SchoolEvent  ' 학교행사
            GradeEvent   ' 학년행사
            BigyoEvent   ' 비교과행사
        End Enum

        ''' <summary>
        ''' Set once in the constructor. It selects the preview columns, the web loader, the key
        ''' mapping, the local table read by OurEventSet and the grade code returned by StatHak.
        ''' </summary>
        Private ReadOnly domain As RefDomain
        Private ReadOnly targetGrade As Integer ' 본교에서 열었던 학년(콤보 초기값)
        ''' <summary>
        ''' Always 1–6: the constructor clamps it and OnGradeChanged derives it from combo index
        ''' 0–5. The school list, preview, local event set and grade statistics all read it.
        ''' </summary>
        Private curGrade As Integer ' 현재 보고 있는 학년 (콤보로 변경)
        ''' <summary>
        ''' Read once from AppSettings.gYear. Every web call and label in this form uses this copy,
        ''' so a setting changed while the form is open has no effect here.
        ''' </summary>
        Private ReadOnly myYear As String

        ''' <summary>참고 가능한 다른 학교 목록.</summary>
        Private schoolList As New List(Of String())
        ''' <summary>
        ''' In school view, grid row i shows previewRows(i), in the same order. OnApplySelClick
        ''' relies on this match to turn selected grid rows into dictionaries.
        ''' </summary>
        Private previewRows As New List(Of Dictionary(Of String, String))
        ''' <summary>
        ''' Set by LoadSchools and RefreshTopStat and cleared in their UI-thread callbacks. While it
        ''' is set, both methods return at once and OnGradeChanged snaps the combo back.
        ''' </summary>
        Private busy As Boolean = False

        ' ── 통계 모드(전국 행사 통계 → 순위 → 월별 분포 / 사례) ──
        ' 일반은 0. 순위는 1(이때만 '행사 담기' 가능, 행사명 열), 월별 분포는 2, 사례는 3.
        Private statMode As Integer = 0
        ''' <summary>
        ''' Each tuple holds an event name, its count (used for the ratio and the bar) and its most
        ''' frequent month (0 means none). It is kept after leaving the ranking, so a double-click
        ''' in modes 2 and 3 can redraw the ranking without fetching again.
        ''' </summary>
        Private topItems As New List(Of Tuple(Of String, Integer, Integer))
        ''' <summary>
        ''' Denominator for the ranking's ratio column. When it is 0, every ratio shows "-".
        ''' </summary>
        Private topTotal As Integer = 0
        Private topAvg As Double = 0
        Private curStatName As String = ""     ' 통계에서 마지막으로 열어본 행사명(헤더 표시용)
        Private ourEvents As HashSet(Of String) = Nothing  ' 캐시: 우리 학교에 있는 행사명(정규화)

        ''' <summary>부모 폼으로 데이터를 돌려보낼 콜백. 인자=담을 행 목록.
        ''' 호출부(부모 폼)에서 설정한다.</summary>
        Public Property OnApplyRows As Action(Of List(Of Dictionary(Of String, String)))

#Region "생성자 & 그리드 초기화"

        Public Sub New(ByVal domain As RefDomain, ByVal 학년 As Integer)
            InitializeComponent()
            Me.domain = domain
            Me.targetGrade = 학년
            ' A grade outside 1–6, such as 0 or 7, becomes 1, so curGrade-1 is always a valid
            ' grade-combo index. The label set below still shows the raw argument.
            Me.curGrade = If(학년 >= 1 AndAlso 학년 <= 6, 학년, 1)
            Me.myYear = AppSettings.gYear

            ' 도메인명 — 헤더 타이틀 + 창 제목 + 정보 라벨
            Dim dn As String = DomainName()
            headerLabel.Text = "다른 학교 " & dn & " 참고"
            Me.Text = "다른 학교 " & dn & " 참고"
            If domain = RefDomain.GradeEvent Then
                lblInfo.Text = 학년 & "학년 " & dn & " · " & myYear  ' 학년행사는 콤보로 학년 전환
            Else
                lblInfo.Text = dn & " · " & myYear
            End If

            ' Column Name values are the display keys that LoadPreview looks up in each mapped
            ' dictionary, so the columns must exist before any preview rows are added.
            SetupSchoolGridColumns()
            SetupPreviewGridColumns()
            ' Ctrl/Shift multi-selection is what OnApplySelClick gathers, both for data rows and
            ' for ranking names.
            dgvPreview.MultiSelect = True ' 미리보기 표는 여러 행 선택 → 선택한 행 담기

            ' 학교 목록 패널은 접어 두고, 이전/다음 학교 버튼으로 이동한다.
            splitMain.Panel1Collapsed = True

            ' '전국 행사 통계' 버튼 — 통계 진입이자 복귀 버튼 역할.
            AddHandler btnStat.Click, AddressOf OnStatClick
            ' 통계 진입 시 행사를 더블클릭하면 월별 분포.
            AddHandler dgvPreview.CellDoubleClick, AddressOf OnPreviewDoubleClick

            ' 월 선택 콤보 — 초기 '전체 달', 이후 3월~2월.
            cboMonth.Items.Add("전체 달")
            ' The items follow the school-year order, March through February. SelMonth reads the
            ' number from the text, so this order does not change the value sent. Index 0, "전체 달",
            ' yields 0.
            For Each m In {3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 1, 2}
                cboMonth.Items.Add(m & "월")
            Next
            ' The index is set before the handler is attached, so no ranking reload fires during
            ' construction.
            cboMonth.SelectedIndex = 0
            AddHandler cboMonth.SelectedIndexChanged, AddressOf OnMonthChanged

            ' 학년 콤보 — 학년행사에서만 노출. 현재 학년으로 초기화.
            If domain = RefDomain.GradeEvent Then
                cboGrade.Visible = True
                ' The grade combo is filled and positioned before its handler is attached, so the
                ' initial selection does not call OnGradeChanged and start a school load before
                ' the form is shown.
                For g = 1 To 6 : cboGrade.Items.Add(g & "학년") : Next
                cboGrade.SelectedIndex = curGrade - 1
                AddHandler cboGrade.SelectedIndexChanged, AddressOf OnGradeChanged
            End If

            ' 다른 학교 선택 — 미리보기 로드
            AddHandler dgvSchools.SelectionChanged, AddressOf OnSchoolSelected
            AddHandler btnSearch.Click, AddressOf OnSearchClick
            AddHandler btnPrev.Click, AddressOf OnPrevClick
            AddHandler btnNext.Click, AddressOf OnNextClick
            AddHandler btnApplySel.Click, AddressOf OnApplySelClick
            AddHandler btnApplyAll.Click, AddressOf OnApplyAllClick
            AddHandler btnClose.Click, AddressOf OnCloseClick

            ' 행사검색 칸 Enter → 전국 사례 찾기.
            AddHandler txtSchool.KeyDown, Sub(s, e2)
                                              ' Enter starts the keyword case search, the same as
                                              ' the search button. SuppressKeyPress keeps the key
                                              ' from reaching the text box. The Nothing arguments
                                              ' are ignored by OnSearchClick.
                                              If e2.KeyCode = Keys.Enter Then
                                                  e2.SuppressKeyPress = True : OnSearchClick(Nothing, Nothing)
                                              End If
                                          End Sub

            ' 창 표시 후 목록 로드
            AddHandler Me.Shown, AddressOf OnFormShown
        End Sub

        ''' <summary>좌측 학교 목록 컬럼 — 시도/학교/올린날짜.</summary>
        Private Sub SetupSchoolGridColumns()
            dgvSchools.Columns.Clear()
            dgvSchools.Columns.Add(NewCol("시도", "시도", 68))
            dgvSchools.Columns.Add(NewCol("학교", "학교", 150))
            dgvSchools.Columns.Add(NewCol("올린날짜", "올린날짜", 100))
            ' The school-name column takes whatever width the fixed sido and date columns leave.
            dgvSchools.Columns(1).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            StyleGrid(dgvSchools)
        End Sub

        ''' <summary>우측 미리보기 표 컬럼 — 도메인별 본교 양식에 맞춘다.</summary>
        Private Sub SetupPreviewGridColumns()
            dgvPreview.Columns.Clear()
            If domain = RefDomain.BigyoEvent Then
                ' 비교과행사 — 본교 양식
                dgvPreview.Columns.Add(NewCol("날짜", "날짜", 92))
                dgvPreview.Columns.Add(NewCol("요일", "요일", 46))
                dgvPreview.Columns.Add(NewCol("담당", "담당", 80))
                dgvPreview.Columns.Add(NewCol("대상학년", "학년", 55))
                dgvPreview.Columns.Add(NewCol("대상반", "반", 50))
                dgvPreview.Columns.Add(NewCol("행사명", "행사명", 140))
                dgvPreview.Columns.Add(NewCol("적용과목", "적용과목", 80))
                dgvPreview.Columns.Add(NewCol("시작시간", "시작", 55))
                dgvPreview.Columns.Add(NewCol("종료시간", "종료", 55))
                dgvPreview.Columns.Add(NewCol("학습주제", "학습주제", 150))
                dgvPreview.Columns.Add(NewCol("관련영역1", "관련영역1", 100))
                dgvPreview.Columns.Add(NewCol("관련영역2", "관련영역2", 100))
                dgvPreview.Columns.Add(NewCol("관련영역3", "관련영역3", 100))
                dgvPreview.Columns.Add(NewCol("시수", "시수", 46))
                dgvPreview.Columns.Add(NewCol("비고", "비고", 110))
            ElseIf domain = RefDomain.GradeEvent Then
                ' 학년행사 — 본교 학년행사 고정 헤더
                dgvPreview.Columns.Add(NewCol("날짜", "날짜", 92))
                dgvPreview.Columns.Add(NewCol("요일", "요일", 46))
                dgvPreview.Columns.Add(NewCol("행사명", "행사명(단원명)", 140))
                dgvPreview.Columns.Add(NewCol("시작시간", "시작", 55))
                dgvPreview.Columns.Add(NewCol("종료시간", "종료", 55))
                dgvPreview.Columns.Add(NewCol("적용과목", "적용과목", 80))
                dgvPreview.Columns.Add(NewCol("영역", "영역(과목)", 100))
                dgvPreview.Columns.Add(NewCol("학습주제", "학습주제", 150))
                dgvPreview.Columns.Add(NewCol("관련영역1", "관련영역1", 100))
                dgvPreview.Columns.Add(NewCol("관련영역2", "관련영역2", 100))
                dgvPreview.Columns.Add(NewCol("관련영역3", "관련영역3", 100))
                dgvPreview.Columns.Add(NewCol("비고", "비고", 100))
                dgvPreview.Columns.Add(NewCol("업무부서", "업무부서", 90))
                dgvPreview.Columns.Add(NewCol("차시", "차시", 46))
                dgvPreview.Columns.Add(NewCol("쪽수", "쪽수", 50))
                dgvPreview.Columns.Add(NewCol("준비물", "준비물", 110))
                dgvPreview.Columns.Add(NewCol("평가계획", "평가계획", 110))
                dgvPreview.Columns.Add(NewCol("학습활동", "학습활동(참고)", 150))
            Else
                ' 학교행사 본교 시트 기본 양식
                dgvPreview.Columns.Add(NewCol("날짜", "날짜", 92))
                dgvPreview.Columns.Add(NewCol("요일", "요일", 46))
                dgvPreview.Columns.Add(NewCol("행사명", "행사명", 150))
                dgvPreview.Columns.Add(NewCol("적용학년", "적용학년", 90))
                dgvPreview.Columns.Add(NewCol("시작시간", "시작", 55))
                dgvPreview.Columns.Add(NewCol("종료시간", "종료", 55))
                dgvPreview.Columns.Add(NewCol("적용과목", "적용과목", 90))
                dgvPreview.Columns.Add(NewCol("영역", "영역", 110))
                dgvPreview.Columns.Add(NewCol("학습주제", "학습주제", 150))
                dgvPreview.Columns.Add(NewCol("관련영역1", "관련영역1", 100))
                dgvPreview.Columns.Add(NewCol("관련영역2", "관련영역2", 100))
                dgvPreview.Columns.Add(NewCol("관련영역3", "관련영역3", 100))
                dgvPreview.Columns.Add(NewCol("상세", "창체상세", 120))
                dgvPreview.Columns.Add(NewCol("업무부서", "업무부서", 90))
            End If
            StyleGrid(dgvPreview)
        End Sub

        ''' <summary>
        ''' Name is the lookup key used by Cells("행사명"), Columns("분포") and LoadPreview's GetVal(d,
        ''' col.Name); HeaderText is only what is shown. Sorting is disabled so that grid row order
        ''' stays equal to previewRows order and to ranking order.
        ''' </summary>
        Private Function NewCol(ByVal name As String, ByVal header As String, ByVal width As Integer) As DataGridViewTextBoxColumn
            Dim c As New DataGridViewTextBoxColumn()
            c.Name = name
            c.HeaderText = header
            c.Width = width
            c.SortMode = DataGridViewColumnSortMode.NotSortable
            Return c
        End Function

        ''' <summary>
        ''' Called again after every column rebuild. RowTemplate.Height applies only to rows added
        ''' afterwards, so callers style the grid before adding rows.
        ''' </summary>
        Private Sub StyleGrid(ByVal g As DataGridView)
            g.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            g.EnableHeadersVisualStyles = False
            g.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(47, 111, 180)
            g.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
            g.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            g.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            g.ColumnHeadersHeight = 30
            g.RowTemplate.Height = 26
            g.DefaultCellStyle.SelectionBackColor = Color.FromArgb(210, 232, 248)
            g.DefaultCellStyle.SelectionForeColor = Color.Black
            g.GridColor = Color.FromArgb(210, 220, 232)
            g.AlternatingRowsDefaultCellStyle.BackColor = Color.FromArgb(247, 250, 253)
        End Sub

#End Region

#Region "검색 & 학교 목록 취득"

        ''' <summary>검색(사례 찾기 버튼 또는 Enter).</summary>
        Private Sub OnSearchClick(ByVal sender As Object, ByVal e As EventArgs)
            ' The search button runs the nationwide keyword case search, not a search of the
            ' school list.
            RunCaseSearch()
        End Sub

        ''' <summary>폼 표시 후 목록 로드.</summary>
        Private Sub OnFormShown(ByVal sender As Object, ByVal e As EventArgs)
            ' Loading starts after Shown, so the window handle exists. Without it, the
            ' IsHandleCreated check in the background task would drop the result.
            LoadSchools()
        End Sub

        ''' <summary>백그라운드로 참고 가능한 학교 목록을 로드.</summary>
        Private Sub LoadSchools()
            If busy Then Return
            busy = True
            btnSearch.Enabled = False
            Cursor = Cursors.WaitCursor
            lblStatus.Text = "다른 학교 목록을 웹에서 찾는 중입니다..."
            ' previewRows is cleared along with the grids, so a pending selection cannot apply a
            ' previous school's rows.
            dgvSchools.Rows.Clear() : dgvPreview.Rows.Clear() : previewRows.Clear()

            ' Maps the domain to the event-kind text the web API expects.
            Dim EventKind As String = If(domain = RefDomain.GradeEvent, "학년행사", If(domain = RefDomain.BigyoEvent, "비교과", "학교행사"))
            ' An empty region with Nationwide True requests schools from every region. The grade
            ' is sent for every domain, not only for grade events.
            Dim Region As String = ""       ' 시도 미필터
            Dim Nationwide As Boolean = True
            ' These values are copied into locals before Task.Run, so the worker lambda reads
            ' locals rather than form fields.
            Dim Grade As Integer = curGrade
            Dim Year As String = myYear

            System.Threading.Tasks.Task.Run(Sub()
                                                Dim list As List(Of String()) = Nothing
                                                Try
                                                    ' Any exception from the fetch becomes Nothing,
                                                    ' which OnSchoolsLoaded reports as a connection
                                                    ' failure. An empty list means no uploads.
                                                    list = EasyEduWebApi.Load참고학교목록(EventKind, Region, Grade, Year, Nationwide, "")
                                                Catch
                                                    list = Nothing
                                                End Try
                                                Try
                                                    ' If the form was closed while the fetch ran, the
                                                    ' result is dropped. The empty Catch absorbs an
                                                    ' exception from BeginInvoke if the handle goes away
                                                    ' after this check.
                                                    If Me.IsHandleCreated AndAlso Not Me.IsDisposed Then
                                                        Me.BeginInvoke(New MethodInvoker(Sub() OnSchoolsLoaded(list)))
                                                    End If
                                                Catch
                                                End Try
                                            End Sub)
        End Sub

        ''' <summary>
        ''' Runs on the UI thread through BeginInvoke. It releases the busy flag before anything
        ''' else, so later loads are allowed again.
        ''' </summary>
        Private Sub OnSchoolsLoaded(ByVal list As List(Of String()))
            busy = False
            btnSearch.Enabled = True
            Cursor = Cursors.Default
            ' A Nothing list (failed fetch) shows no schools and is reported as a failure below.
            schoolList = If(list, New List(Of String())())

            dgvSchools.Rows.Clear()
            For Each r In schoolList
                ' Rows shorter than three fields show blanks instead of throwing. For example, a
                ' two-field row gets an empty upload stamp.
                Dim sido = If(r.Length > 0, r(0), "")
                Dim nm = If(r.Length > 1, r(1), "")
                Dim stamp = If(r.Length > 2, r(2), "")
                ' The name is masked first and "초등학교" stripped afterwards. For example, "한빛초등학교"
                ' becomes "*빛초등학교" and then "*빛".
                dgvSchools.Rows.Add(sido, MaskSchool(nm).Replace("초등학교", ""), ShortStamp(stamp))
            Next

            If list Is Nothing Then
                lblStatus.Text = "* 다른 학교 목록을 불러오지 못했습니다. 인터넷 연결을 확인해 주세요."
                lblCount.Text = ""
            ElseIf schoolList.Count = 0 Then
                lblStatus.Text = "* 올해 다른 학교가 올린 자료가 아직 없습니다."
                lblCount.Text = ""
            Else
                lblStatus.Text = "* 왼쪽에서 학교를 고르면 그 학교 자료가 오른쪽에 나옵니다. 담을 행을 골라 '담기'."
                lblCount.Text = ""
                dgvSchools.ClearSelection()
                ' Selecting row 0 raises SelectionChanged, which reaches OnSchoolSelected and
                ' LoadPreview, so the first school's data appears without a click.
                dgvSchools.Rows(0).Selected = True  ' 첫 학교 자동 선택 → SelectionChanged로 미리보기 로드
            End If
        End Sub

#End Region

        Private Sub lblInfoUpdate()
        End Sub

        ''' <summary>
        ''' Removes every space, not only those at the ends, so "여름 방학식" and "여름방학식" compare equal.
        ''' Nothing becomes "".
        ''' </summary>
        Private Shared Function NormName(ByVal s As String) As String
            Return If(s, "").Replace(" ", "").Trim()
        End Function

        ''' <summary>우리 학교에 이미 있는 행사명 집합(정규화). 통계에 표시용 — 한 번 구해 캐시.</summary>
        Private Function OurEventSet() As HashSet(Of String)
            ' Cached per form. Only OnGradeChanged clears it, because the grade-event set depends
            ' on curGrade. A failed read gives Nothing and is not cached, so the next call tries
            ' again.
            If ourEvents IsNot Nothing Then Return ourEvents
            ourEvents = New HashSet(Of String)(StringComparer.Ordinal)
            Try
                ' Initializes the local database path on first use if it has not been set yet.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                Dim dt As DataTable
                Select Case domain
                    ' Grade events are read for curGrade, which is why OnGradeChanged clears the
                    ' cache.
                    Case RefDomain.GradeEvent : dt = EasyEduDb.Get학년행사(curGrade)
                    Case RefDomain.BigyoEvent : dt = EasyEduDb.Get비교과행사()
                    Case Else : dt = EasyEduDb.Get학교행사()
                End Select
                ' Names are normalized the same way as the ranking names in ShowTopStat, so the
                ' two can be matched with Contains.
                For Each r As DataRow In dt.Rows
                    Dim nm = NormName(Convert.ToString(r("행사명")))
                    If nm <> "" Then ourEvents.Add(nm)
                Next
            Catch
                ' Nothing means the local set is unknown. ShowTopStat then shows no stars, no
                ' yellow rows and a count of 0.
                ourEvents = Nothing
            End Try
            Return ourEvents
        End Function

        ''' <summary>통계 파라미터: 학년행사는 현재 학년(1~6=특정학년), 비교과행사는 8,
        ''' 학교행사는 0(전체).</summary>
        Private Function StatHak() As Integer
            If domain = RefDomain.GradeEvent Then Return curGrade
            If domain = RefDomain.BigyoEvent Then Return 8
            Return 0
        End Function

        Private Function DomainName() As String
            Select Case domain
                Case RefDomain.GradeEvent : Return "학년행사"
                Case RefDomain.BigyoEvent : Return "비교과행사"
                Case Else : Return "학교행사"
            End Select
        End Function

        ' 선택된 월('n월')에서 숫자 추출. 없으면 0(전체).
        Private Function SelMonth() As Integer
            Dim s As String = If(cboMonth.SelectedItem Is Nothing, "", cboMonth.SelectedItem.ToString())
            If s.EndsWith("월") Then
                Dim n As Integer
                ' For example, "12월" gives the text "12" and returns 12. "전체 달" does not end with
                ' "월" and falls through to 0.
                If Integer.TryParse(s.Substring(0, s.Length - 1), n) Then Return n
            End If
            Return 0
        End Function

        Private Sub OnStatClick(ByVal sender As Object, ByVal e As EventArgs)
            ' 이미 통계 모드(월별 분포 포함)면 학교 보기로 복귀.
            If statMode > 0 Then ExitStatMode() : Return
            ' 통계 진입: 항상 '전국 행사 통계(순위)'부터. 상단 월 콤보로 월을 골라 본다.
            RefreshTopStat()
        End Sub

        ''' <summary>상단 월 선택 바뀌면 통계(순위) 재로딩.</summary>
        Private Sub OnMonthChanged()
            ' Only the ranking view is refetched. The combo is also visible in modes 2 and 3,
            ' where a change only sets the month used by the next ranking fetch.
            If statMode = 1 AndAlso Not busy Then RefreshTopStat()
        End Sub

        ''' <summary>학년행사 — 상단 학년 콤보 바뀌면 해당 학년 행사로 전환.</summary>
        Private Sub OnGradeChanged()
            ' Resetting the index raises SelectedIndexChanged once more. That call hits this same
            ' branch with the same index, so no further event follows.
            If busy Then cboGrade.SelectedIndex = curGrade - 1 : Return
            curGrade = cboGrade.SelectedIndex + 1 ' 0~5 → 1~6
            ourEvents = Nothing ' 캐시: 학년별 우리 학교 행사 목록을 다시 구한다
            lblInfo.Text = curGrade & "학년 학년행사 · " & myYear
            If statMode = 1 Then
                RefreshTopStat() ' 순위 통계 모드면 바로 재로딩
            ElseIf statMode > 1 Then
                ExitStatMode() : LoadSchools() ' 월별 분포/사례 모드면 통계 해제 뒤 학교 목록 재로딩
            Else
                LoadSchools()
            End If
        End Sub

#Region "통계 — 전국 행사 통계 / 순위 / 월별 분포"

        ''' <summary>
        ''' The result tuple holds the total count, the average and the ranked items, and goes to
        ''' OnTopStatLoaded. For example, a non-curricular form with "5월" selected sends grade code
        ''' 8 and month 5.
        ''' </summary>
        Private Sub RefreshTopStat()
            If busy Then Return
            busy = True
            Cursor = Cursors.WaitCursor
            lblStatus.Text = "전국 행사 통계를 내는 중입니다..."
            ' Snapshots the year, grade code and month on the UI thread before the worker starts.
            Dim Year = myYear, Grade = StatHak(), Month = SelMonth()
            System.Threading.Tasks.Task.Run(Sub()
                                                Dim r = EasyEduWebApi.Load학교행사인기통계(Year, "", Grade, Month)
                                                Try
                                                    If Me.IsHandleCreated AndAlso Not Me.IsDisposed Then
                                                        Me.BeginInvoke(New MethodInvoker(Sub() OnTopStatLoaded(r)))
                                                    End If
                                                Catch
                                                End Try
                                            End Sub)
        End Sub

        ''' <summary>
        ''' On an empty or missing result, only the status text changes. statMode, the grid and the
        ''' cached topItems keep their previous state.
        ''' </summary>
        Private Sub OnTopStatLoaded(ByVal r As Tuple(Of Integer, Double, List(Of Tuple(Of String, Integer, Integer))))
            busy = False
            Cursor = Cursors.Default
            If r Is Nothing OrElse r.Item3 Is Nothing OrElse r.Item3.Count = 0 Then
                lblStatus.Text = "행사 통계 자료가 아직 없습니다."
                Return
            End If
            ' Caches the result so that modes 2 and 3 can return to the ranking by redrawing
            ' instead of fetching again.
            topTotal = r.Item1 : topAvg = r.Item2 : topItems = r.Item3
            ShowTopStat()
        End Sub

        ''' <summary>통계(순위/분포/사례) 모드 진입 시 공통 UI 정돈 —
        ''' 학교 이동/전체 담기 비활성(자료는 전국 집계라 학교별로 담을 수 없음).</summary>
        Private Sub EnterStatUi()
            btnApplyAll.Enabled = False
            btnPrev.Enabled = False
            btnNext.Enabled = False
            btnStat.Text = "학교 자료 보기"
            cboMonth.Visible = True
            Dim nm As String = If(domain = RefDomain.GradeEvent, curGrade & "학년 행사", DomainName())
            lblInfo.Text = "전국 " & nm & " 통계 (익명 집계)"
            ' 순위(1) 모드에서만 행사 담기 허용(이름만 담음). 분포/사례 모드는 비활성.
            btnApplySel.Enabled = (statMode = 1 AndAlso OnApplyRows IsNot Nothing)
            btnApplySel.Text = If(statMode = 1, "◀ 행사 담기(이름만)", "◀ 선택한 행 담기")
        End Sub

        ''' <summary>통계 모드 해제 — 학교 보기로 정상 복귀.
        ''' Enable 복원 + statMode=0 초기화. 선택된 학교가 있으면 그 학교 자료로 표를 다시 채운다.</summary>
        Private Sub ExitStatMode()
            ' Resetting the mode here means the next school selection loads a preview instead of
            ' calling ExitStatMode again.
            statMode = 0
            ' Apply is re-enabled even without a parent. ApplyRows then shows the not-connected
            ' message.
            btnApplySel.Enabled = True
            btnApplyAll.Enabled = True
            btnPrev.Enabled = True
            btnNext.Enabled = True
            btnStat.Text = "📊 전국 행사 통계"
            btnApplySel.Text = "◀ 선택한 행 담기"
            cboMonth.Visible = False
            txtSchool.Text = ""  ' 행사검색 칸 비움
            ' 통계에서 바뀐 표 헤더를 도메인 컬럼으로 복구.
            SetupPreviewGridColumns()
            ' previewRows is not cleared here. The LoadPreview call below clears and refills it.
            ' With no school selected, the grid stays empty, so nothing can be selected for apply.
            dgvPreview.Rows.Clear()
            lblCount.Text = ""
            lblStatus.Text = "* 왼쪽에서 학교를 고르면 그 학교 자료가 오른쪽에 나옵니다. 담을 행을 골라 '담기'."
            ' 이미 선택된 학교가 있으면 그 학교로 표 채움 (학교가 아직 없으면 빈 채 유지)
            If dgvSchools.SelectedRows.Count > 0 Then LoadPreview(dgvSchools.SelectedRows(0).Index)
        End Sub

        Private Sub ShowTopStat()
            ' The mode is set before EnterStatUi because that method reads statMode to enable the
            ' apply button and set its text.
            statMode = 1
            EnterStatUi()
            ' Can be Nothing if the local read failed. Every use below checks for that.
            Dim myEv = OurEventSet() ' 우리 학교에 있는 행사명 집합(정규화)
            ' 통계용 컬럼으로 교체.
            dgvPreview.Columns.Clear()
            dgvPreview.Columns.Add(NewCol("순위", "순위", 48))
            dgvPreview.Columns.Add(NewCol("행사명", "행사명", 210))
            dgvPreview.Columns.Add(NewCol("비율", "비율(%)", 80))
            dgvPreview.Columns.Add(NewCol("분포", "분포", 170))
            dgvPreview.Columns.Add(NewCol("최다월", "많이 하는 달", 100))
            dgvPreview.Columns.Add(NewCol("우리도", "우리학교", 76))
            dgvPreview.Columns("분포").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            ' 비율·분포는 눈에 띄게 색/굵기로 (비율=파란 볼드, 분포=브랜드 파란색).
            dgvPreview.Columns("비율").DefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            dgvPreview.Columns("비율").DefaultCellStyle.ForeColor = Color.FromArgb(20, 60, 120)
            dgvPreview.Columns("분포").DefaultCellStyle.ForeColor = Color.FromArgb(47, 111, 180)
            dgvPreview.Columns("우리도").DefaultCellStyle.ForeColor = Color.FromArgb(200, 120, 0)
            StyleGrid(dgvPreview)
            dgvPreview.Rows.Clear()
            ' 학교단위 행사는 흐리게 표시.
            Dim schoolOnly As New HashSet(Of String)(StringComparer.Ordinal) From {
                "시업식", "입학식", "여름방학식", "여름개학식", "겨울방학식", "겨울개학식",
                "졸업식", "종업식", "1학기종료일", "2학기시작일", "개학식", "방학식", "재량휴업일"}
            ' maxC is the largest count, so the top event gets the full 18-block bar and the other
            ' bars scale against it.
            Dim maxC As Integer = 0
            For Each it In topItems : maxC = Math.Max(maxC, it.Item2) : Next
            Dim rank As Integer = 0
            For Each it In topItems
                rank += 1
                ' Both sides are normalized, so a spaced variant of a school-wide event name still
                ' matches the set.
                Dim isSchool As Boolean = schoolOnly.Contains(NormName(it.Item1))
                Dim mineOk As Boolean = myEv IsNot Nothing AndAlso myEv.Contains(NormName(it.Item1))
                ' For example, a count of 45 out of 300 gives 15%, and 7 out of 300 gives 2.333,
                ' rounded to 2.3%.
                Dim pct As String = If(topTotal > 0, Math.Round(it.Item2 / topTotal * 100, 1) & "%", "-")
                ' For example, a count of 30 against a maximum of 45 gives 30/45*18 = 12 blocks.
                ' CInt rounds fractional lengths to the nearest whole number.
                Dim bar As New String("█"c, If(maxC > 0, CInt(it.Item2 / maxC * 18), 0))
                Dim bestMon As String = If(it.Item3 > 0, it.Item3 & "월", "")
                Dim rIdx As Integer = dgvPreview.Rows.Add(rank, it.Item1, pct, bar, bestMon, If(mineOk, "★", ""))
                ' Dimming for school-wide events takes precedence. The yellow highlight applies
                ' only when the local set is known and lacks the event.
                If isSchool Then
                    dgvPreview.Rows(rIdx).DefaultCellStyle.ForeColor = Color.FromArgb(150, 158, 170) ' 학교단위: 흐리게
                ElseIf Not mineOk AndAlso myEv IsNot Nothing Then
                    dgvPreview.Rows(rIdx).DefaultCellStyle.BackColor = Color.FromArgb(255, 249, 196) ' 우리 학교에 없는 행사 = 담기 추천(노랑)
                End If
            Next
            Dim mineCount As Integer = If(myEv Is Nothing, 0, myEv.Count)
            ' The average is concatenated as returned, so it shows with whatever decimals the
            ' service gave.
            lblCount.Text = "전국 평균 " & topAvg & "개 · 우리 학교 " & mineCount & "개"
            lblStatus.Text = "* 노랑=우리 학교에 없는 인기 행사 · 더블클릭=월별 분포 · 행사검색+[사례 찾기]=전국 사례"
        End Sub

        ''' <summary>
        ''' Double-clicks in school view (mode 0) and on header cells do nothing. Ranking rows open
        ''' a month distribution, and rows in modes 2 and 3 return to the ranking.
        ''' </summary>
        Private Sub OnPreviewDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 0 Then Return
            If statMode = 1 Then
                ' 순위 행 더블클릭: 그 행사가 어느 달에 많이 있는지 월별 분포.
                Dim EventName As String = Convert.ToString(dgvPreview.Rows(e.RowIndex).Cells("행사명").Value)
                If EventName = "" Then Return
                ' Stored for the messages and labels in ShowMonthDist, which runs later on the UI
                ' thread.
                curStatName = EventName
                Dim Year = myYear, Grade = StatHak()
                Cursor = Cursors.WaitCursor
                System.Threading.Tasks.Task.Run(Sub()
                                                    ' This fetch neither sets nor checks the busy flag.
                                                    ' Its result goes to ShowMonthDist through
                                                    ' BeginInvoke, with the same closed-form check as
                                                    ' the other loads.
                                                    Dim dist = EasyEduWebApi.Load학교행사월별분포(Year, EventName, "", Grade)
                                                    Try
                                                        If Me.IsHandleCreated AndAlso Not Me.IsDisposed Then
                                                            Me.BeginInvoke(New MethodInvoker(Sub() ShowMonthDist(dist)))
                                                        End If
                                                    Catch
                                                    End Try
                                                End Sub)
            ElseIf statMode = 2 OrElse statMode = 3 Then
                ' 분포/사례 표에서 더블클릭 → 순위표로 복귀
                If topItems.Count = 0 Then RefreshTopStat() Else ShowTopStat()
            End If
        End Sub

        ''' <summary>
        ''' On an empty result, only the status text changes and the ranking stays in mode 1.
        ''' Otherwise each month gets its share of the sum and a bar scaled to 22 blocks for the
        ''' busiest month.
        ''' </summary>
        Private Sub ShowMonthDist(ByVal dist As List(Of Tuple(Of Integer, Integer)))
            Cursor = Cursors.Default
            If dist Is Nothing OrElse dist.Count = 0 Then
                lblStatus.Text = "'" & curStatName & "' 월별 자료가 없습니다."
                Return
            End If
            ' The mode is set before EnterStatUi so the apply button is disabled for this view.
            statMode = 2
            EnterStatUi() ' 학교 이동/담기/전체 담기 비활성
            dgvPreview.Columns.Clear()
            dgvPreview.Columns.Add(NewCol("월", "월", 80))
            dgvPreview.Columns.Add(NewCol("비율", "비율(%)", 90))
            dgvPreview.Columns.Add(NewCol("분포", "분포", 330))
            dgvPreview.Columns("분포").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
            dgvPreview.Columns("비율").DefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            dgvPreview.Columns("비율").DefaultCellStyle.ForeColor = Color.FromArgb(20, 60, 120)
            dgvPreview.Columns("분포").DefaultCellStyle.ForeColor = Color.FromArgb(47, 111, 180)
            StyleGrid(dgvPreview)
            dgvPreview.Rows.Clear()
            Dim total As Integer = 0, maxC As Integer = 0
            ' For example, counts of 10, 30 and 20 give a total of 60: 16.7% with 7 blocks, 50%
            ' with 22 blocks and 33.3% with 15 blocks.
            For Each dp In dist : total += dp.Item2 : maxC = Math.Max(maxC, dp.Item2) : Next
            For Each dp In dist
                Dim pct As String = If(total > 0, Math.Round(dp.Item2 / total * 100, 1) & "%", "-")
                Dim bar As New String("█"c, If(maxC > 0, CInt(dp.Item2 / maxC * 22), 0))
                dgvPreview.Rows.Add(dp.Item1 & "월", pct, bar)
            Next
            lblInfo.Text = "'" & curStatName & "' 시기 분포"
            lblCount.Text = ""
            lblStatus.Text = "* '" & curStatName & "' — 몇 월에 많이 하나 (전국 익명). 더블클릭하면 순위로 돌아갑니다."
        End Sub

#End Region

#Region "행사 사례 검색 (행사검색 칸에 키워드 → 전국 사례, 익명)"

        ' 행사검색 칸에 키워드를 입력하고 [사례 찾기] 또는 Enter로 실행.
        Private Sub RunCaseSearch()
            ' Reads the keyword box, which is the same text box ExitStatMode empties. It can start
            ' from any mode, and a hit switches the grid to mode 3.
            Dim Keyword = txtSchool.Text.Trim()
            If Keyword = "" Then lblStatus.Text = "행사검색 칸에 키워드(예: 독서)를 입력하고 다시 누르세요." : Return
            Cursor = Cursors.WaitCursor
            lblStatus.Text = "'" & Keyword & "' 사례를 찾는 중입니다..."
            ' The keyword is captured and passed to ShowCases, so the messages name the searched
            ' keyword even if the box is edited during the fetch.
            Dim Year = myYear, Grade = StatHak()
            System.Threading.Tasks.Task.Run(Sub()
                                                Dim cases = EasyEduWebApi.Search학교행사사례(Year, Keyword, "", Grade)
                                                Try
                                                    If Me.IsHandleCreated AndAlso Not Me.IsDisposed Then
                                                        Me.BeginInvoke(New MethodInvoker(Sub() ShowCases(Keyword, cases)))
                                                    End If
                                                Catch
                                                End Try
                                            End Sub)
        End Sub

        ''' <summary>
        ''' With no cases, only the status text changes. Otherwise the columns are rebuilt per
        ''' domain and values are added by position, so the column names need not equal the case
        ''' keys. For example, the "과목" column is filled from "적용과목".
        ''' </summary>
        Private Sub ShowCases(ByVal kw As String, ByVal cases As List(Of Dictionary(Of String, String)))
            Cursor = Cursors.Default
            If cases Is Nothing OrElse cases.Count = 0 Then
                lblStatus.Text = "'" & kw & "' 사례가 없습니다. 다른 키워드로 찾아보세요."
                Return
            End If
            ' The mode is set before EnterStatUi, so the apply and apply-all buttons are disabled
            ' for anonymous cases.
            statMode = 3
            EnterStatUi()
            dgvPreview.Columns.Clear()
            If domain = RefDomain.BigyoEvent Then
                ' 비교과: 과목·주제·차시·관련영역
                dgvPreview.Columns.Add(NewCol("날짜", "날짜", 92))
                dgvPreview.Columns.Add(NewCol("행사명", "행사명", 170))
                dgvPreview.Columns.Add(NewCol("과목", "과목", 80))
                dgvPreview.Columns.Add(NewCol("학습주제", "학습주제", 170))
                dgvPreview.Columns.Add(NewCol("시수", "시수", 55))
                dgvPreview.Columns.Add(NewCol("관련영역", "관련영역", 150))
                ' The last column absorbs the remaining width. The grade-event and school-event
                ' branches below do the same for their last columns.
                dgvPreview.Columns(5).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                StyleGrid(dgvPreview)
                dgvPreview.Rows.Clear()
                For Each d In cases
                    dgvPreview.Rows.Add(GetVal(d, "날짜"), GetVal(d, "행사명"), GetVal(d, "적용과목"), GetVal(d, "학습주제"), GetVal(d, "차시"), GetVal(d, "관련영역"))
                Next
            ElseIf domain = RefDomain.GradeEvent Then
                ' 학년: 수업 재현용 수업 필드들
                dgvPreview.Columns.Add(NewCol("날짜", "날짜", 92))
                dgvPreview.Columns.Add(NewCol("행사명", "행사명", 160))
                dgvPreview.Columns.Add(NewCol("과목", "과목", 80))
                dgvPreview.Columns.Add(NewCol("학습주제", "학습주제", 140))
                dgvPreview.Columns.Add(NewCol("차시", "차시", 50))
                dgvPreview.Columns.Add(NewCol("관련영역", "관련영역", 130))
                dgvPreview.Columns.Add(NewCol("준비물", "준비물", 110))
                dgvPreview.Columns.Add(NewCol("평가계획", "평가계획", 130))
                dgvPreview.Columns(7).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                StyleGrid(dgvPreview)
                dgvPreview.Rows.Clear()
                For Each d In cases
                    dgvPreview.Rows.Add(GetVal(d, "날짜"), GetVal(d, "행사명"), GetVal(d, "적용과목"), GetVal(d, "학습주제"), GetVal(d, "차시"),
                                        GetVal(d, "관련영역"), GetVal(d, "준비물"), GetVal(d, "평가계획"))
                Next
            Else
                dgvPreview.Columns.Add(NewCol("날짜", "날짜", 92))
                dgvPreview.Columns.Add(NewCol("행사명", "행사명", 180))
                dgvPreview.Columns.Add(NewCol("적용학년", "적용학년", 90))
                dgvPreview.Columns.Add(NewCol("시작", "시작", 60))
                dgvPreview.Columns.Add(NewCol("과목", "과목", 90))
                dgvPreview.Columns.Add(NewCol("관련영역", "관련영역", 130))
                dgvPreview.Columns.Add(NewCol("상세", "상세", 180))
                dgvPreview.Columns(6).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                StyleGrid(dgvPreview)
                dgvPreview.Rows.Clear()
                For Each d In cases
                    dgvPreview.Rows.Add(GetVal(d, "날짜"), GetVal(d, "행사명"), GetVal(d, "적용학년"), GetVal(d, "시작시간"),
                                        GetVal(d, "적용과목"), GetVal(d, "관련영역"), GetVal(d, "상세"))
                Next
            End If
            lblInfo.Text = "'" & kw & "' 사례 " & cases.Count & "건 (익명)"
            lblCount.Text = ""
            lblStatus.Text = "* 학교명 없는 익명 사례입니다. 더블클릭하면 순위로 돌아갑니다."
        End Sub

#End Region

        ''' <summary>학교명을 익명 처리 — 마지막 글자를 제외하고 '*'로 교체하고 '초등학교'는 드러냄.
        ''' 예: "서울초등학교" → "*울초등학교". (학생 이름 아님; 학교명만.)</summary>
        Private Shared Function MaskSchool(ByVal name As String) As String
            Dim n As String = If(name, "").Trim()
            If n = "" Then Return ""
            Dim suffix As String = ""
            Dim head As String = n
            If n.EndsWith("초등학교") Then
                ' The suffix is removed before masking so it stays readable. For example, a name
                ' without the suffix, "한빛학교", masks to "***교".
                head = n.Substring(0, n.Length - 4) : suffix = "초등학교"
            End If
            ' A one-character head is kept as it is, so "가초등학교" is returned unchanged.
            If head.Length <= 1 Then Return head & suffix
            Return New String("*"c, head.Length - 1) & head.Substring(head.Length - 1) & suffix
        End Function

#Region "미리보기 로드"

        Private Function ShortStamp(ByVal stamp As String) As String
            If String.IsNullOrEmpty(stamp) Then Return ""
            ' Removes every "|F" occurrence and trims. A result shorter than 10 characters is
            ' returned whole; a longer one is cut to at most 16, so 19 characters become 16.
            Dim s = stamp.Replace("|F", "").Trim()
            Return If(s.Length < 10, s, s.Substring(0, Math.Min(16, s.Length)))
        End Function

        Private Sub OnSchoolSelected(ByVal sender As Object, ByVal e As EventArgs)
            ' SelectionChanged also fires when the selection is cleared, for example by
            ' ClearSelection in the navigation buttons. That empty state is ignored.
            If dgvSchools.SelectedRows.Count = 0 Then Return
            ' 통계 화면(순위/분포/사례) 중엔 표를 학교 자료로 덮어쓰지 않는다 — 학교를 누르면
            ' 모드를 벗어나 학교 보기로 복귀(표·지시문도 함께 돌아온다).
            If statMode > 0 Then ExitStatMode() : Return
            Dim idx = dgvSchools.SelectedRows(0).Index
            LoadPreview(idx)
        End Sub

        ''' <summary>
        ''' Runs synchronously on the UI thread, unlike the school-list load, so the form waits with
        ''' a wait cursor while the school's data is fetched.
        ''' </summary>
        Private Sub LoadPreview(ByVal index As Integer)
            If index < 0 OrElse index >= schoolList.Count Then Return

            ' Field 0 is passed to the loaders as the school code and shown in lblInfo. The grade
            ' and school loaders get the name without "초등학교", and the non-curricular loader gets
            ' the full name.
            Dim code = schoolList(index)(0)
            Dim fullName = schoolList(index)(1)
            Dim nm = fullName.Replace("초등학교", "")

            Cursor = Cursors.WaitCursor
            previewRows.Clear()
            dgvPreview.Rows.Clear()

            Try
                Dim list As List(Of Dictionary(Of String, String))
                If domain = RefDomain.GradeEvent Then
                    list = EasyEduWebApi.Load학년행사FromWeb(code, nm, curGrade, myYear)
                ElseIf domain = RefDomain.BigyoEvent Then
                    list = EduApiClient.BigyoLoad(code, fullName, myYear)
                    ' A Nothing result from the non-curricular loader is treated as an empty
                    ' school, so the loop below runs over nothing.
                    If list Is Nothing Then list = New List(Of Dictionary(Of String, String))()
                Else
                    list = EasyEduWebApi.Load학교행사FromWeb(code, nm, myYear)
                End If

                ' 도메인별 컬럼 매핑 — 웹 원본 키(x2, x19 …) → 표시용 키(날짜, 학습주제 …)
                For Each xd In list
                    Dim d As Dictionary(Of String, String)
                    Select Case domain
                        Case RefDomain.GradeEvent : d = MapGradeEvent(xd)
                        Case RefDomain.BigyoEvent : d = MapBigyoEvent(xd)
                        Case Else : d = MapSchoolEvent(xd)
                    End Select
                    ' Rows without both an event name and a date are dropped before either list is
                    ' filled. This keeps the grid rows and previewRows in the same order and
                    ' count.
                    If GetVal(d, "행사명") = "" AndAlso GetVal(d, "날짜") = "" Then Continue For ' 빈 권·구분행
                    previewRows.Add(d)
                Next

                ' 표시
                For Each d In previewRows
                    Dim ri = dgvPreview.Rows.Add()
                    For Each col As DataGridViewColumn In dgvPreview.Columns
                        ' Each cell is looked up by column Name. Mapped keys with no column, such
                        ' as 학년1–학년6, stay in the dictionary and still reach the parent. Columns
                        ' with no key show "".
                        dgvPreview.Rows(ri).Cells(col.Index).Value = GetVal(d, col.Name)
                    Next
                Next
            Catch ex As Exception
                ' A failure leaves any rows already added. The labels below still run, so the
                ' count reflects only those rows.
                lblStatus.Text = "미리보기 오류: " & ex.Message
            End Try

            Cursor = Cursors.Default
            ' For example, "3 / 12  ·  " followed by the code and the masked short name.
            lblInfo.Text = (index + 1) & " / " & schoolList.Count & "  ·  " & code & " " & MaskSchool(nm)
            lblCount.Text = "이 학교 " & previewRows.Count & "건"
        End Sub

        ''' <summary>dict에서 키로 값 취득.</summary>
        Private Function GetVal(ByVal d As Dictionary(Of String, String), ByVal key As String) As String
            Dim v As String = ""
            ' A missing key, a Nothing dictionary or a Nothing value all give "", so callers can
            ' compare with "" directly.
            If d IsNot Nothing AndAlso d.TryGetValue(key, v) Then Return If(v, "")
            Return ""
        End Function

        ''' <summary>웹 로더가 dict로 돌려주는 필드는 x1, x2, ... 형태이므로,
        ''' 그 키로 값을 읽는다.</summary>
        Private Function GetX(ByVal xd As Dictionary(Of String, String), ByVal n As Integer) As String
            ' For example, n = 4 reads the key "x4".
            Return GetVal(xd, "x" & n)
        End Function

        ''' <summary>웹 원본 필드(x2~x25)를 학교행사 표시용 키로 매핑.</summary>
        Private Function MapSchoolEvent(ByVal xd As Dictionary(Of String, String)) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            d("날짜") = GetX(xd, 2) : d("요일") = GetX(xd, 3) : d("행사명") = GetX(xd, 4)
            d("적용학년") = GetX(xd, 5)
            ' The per-grade fields have no preview column. They are kept so that rows applied to
            ' the parent carry them.
            d("학년1") = GetX(xd, 7) : d("학년2") = GetX(xd, 8) : d("학년3") = GetX(xd, 9)
            d("학년4") = GetX(xd, 10) : d("학년5") = GetX(xd, 11) : d("학년6") = GetX(xd, 12)
            d("시작시간") = GetX(xd, 15) : d("종료시간") = GetX(xd, 16)
            d("적용과목") = GetX(xd, 17) : d("영역") = GetX(xd, 18) : d("학습주제") = GetX(xd, 19)
            d("관련영역1") = GetX(xd, 20) : d("관련영역2") = GetX(xd, 21) : d("관련영역3") = GetX(xd, 22)
            d("상세") = GetX(xd, 24) : d("업무부서") = GetX(xd, 25)
            Return d
        End Function

        ''' <summary>웹 비교과행사 행을 미리보기 표시용 키로 매핑.</summary>
        Private Function MapBigyoEvent(ByVal xd As Dictionary(Of String, String)) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            ' The person in charge comes from the "owner" key, not from a numbered field.
            d("날짜") = GetX(xd, 2) : d("요일") = GetX(xd, 3) : d("담당") = GetVal(xd, "owner")
            d("대상학년") = GetX(xd, 4) : d("대상반") = GetX(xd, 5) : d("행사명") = GetX(xd, 6)
            d("시작시간") = GetX(xd, 7) : d("종료시간") = GetX(xd, 8) : d("학습주제") = GetX(xd, 9)
            d("관련영역1") = GetX(xd, 10) : d("관련영역2") = GetX(xd, 11) : d("관련영역3") = GetX(xd, 12)
            Dim ags As New List(Of String)
            For Each ak In {"관련영역1", "관련영역2", "관련영역3"}
                If d(ak) <> "" Then ags.Add(d(ak))
            Next
            ' For example, "A", "" and "C" combine to "A, C". The preview shows the three separate
            ' columns, so this combined value only reaches the parent.
            d("관련영역") = String.Join(", ", ags) ' 합본(표시는 1/2/3)
            d("시수") = GetX(xd, 13) : d("비고") = GetX(xd, 14) : d("적용과목") = GetX(xd, 16)
            Return d
        End Function

        ''' <summary>웹 학년행사 행을 미리보기 표시용 키로 매핑.</summary>
        Private Function MapGradeEvent(ByVal xd As Dictionary(Of String, String)) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            d("날짜") = GetX(xd, 2) : d("요일") = GetX(xd, 3) : d("행사명") = GetX(xd, 4)
            d("시작시간") = GetX(xd, 5) : d("종료시간") = GetX(xd, 6) : d("적용과목") = GetX(xd, 7)
            d("영역") = GetX(xd, 8) : d("학습주제") = GetX(xd, 9)
            d("관련영역1") = GetX(xd, 10) : d("관련영역2") = GetX(xd, 11) : d("관련영역3") = GetX(xd, 12)
            d("비고") = GetX(xd, 13) : d("업무부서") = GetX(xd, 14) : d("차시") = GetX(xd, 15)
            d("쪽수") = GetX(xd, 16) : d("준비물") = GetX(xd, 17) : d("평가계획") = GetX(xd, 18)
            ' The fields are consecutive from x2 to x19, in the same order as the grade-event
            ' preview columns.
            d("학습활동") = GetX(xd, 19) : Return d
        End Function

#End Region

#Region "버튼 핸들러"

        Private Sub OnPrevClick(ByVal sender As Object, ByVal e As EventArgs)
            If dgvSchools.SelectedRows.Count = 0 OrElse schoolList.Count = 0 Then Return
            Dim idx = dgvSchools.SelectedRows(0).Index
            ' Moving the selection raises SelectionChanged, which loads the previous school. At
            ' the first row nothing happens. Both navigation buttons are disabled in the
            ' statistics views.
            If idx > 0 Then
                dgvSchools.ClearSelection()
                dgvSchools.Rows(idx - 1).Selected = True
            End If
        End Sub

        Private Sub OnNextClick(ByVal sender As Object, ByVal e As EventArgs)
            If dgvSchools.SelectedRows.Count = 0 OrElse schoolList.Count = 0 Then Return
            Dim idx = dgvSchools.SelectedRows(0).Index
            ' The same approach as OnPrevClick, bounded by the last school in schoolList.
            If idx < schoolList.Count - 1 Then
                dgvSchools.ClearSelection()
                dgvSchools.Rows(idx + 1).Selected = True
            End If
        End Sub

        ''' <summary>'선택한 행 담기' — 미리보기 표에서 선택된 행만 담는다.
        ''' 순위 통계 모드에서는 행사 '이름 목록'을 부모로 돌려보낸다.
        ''' 여러 행을 선택(Ctrl/Shift) 가능.</summary>
        Private Sub OnApplySelClick(ByVal sender As Object, ByVal e As EventArgs)
            If statMode = 1 Then
                ' 순위 통계 모드: 선택된 행사 '이름만' 행사 목록으로 담는다(날짜는 사용자가 직접).
                ' 많이 하는 달을 안내문에 함께 보여, 담당자가 날짜를 정하는 단서로 삼게 한다.
                Dim nameOh = New List(Of Dictionary(Of String, String))()
                Dim hints = New List(Of String)()
                ' Names are collected in SelectedRows enumeration order and are not sorted here,
                ' unlike the school-view branch below.
                For Each row As DataGridViewRow In dgvPreview.SelectedRows
                    Dim nm = Convert.ToString(row.Cells("행사명").Value)
                    If nm = "" Then Continue For
                    Dim d As New Dictionary(Of String, String)
                    ' Each dictionary has only an event name and an empty date. The parent
                    ' receives no other keys from the ranking.
                    d("행사명") = nm : d("날짜") = "" ' 날짜는 사용자가 직접
                    nameOh.Add(d)
                    Dim mostMon = Convert.ToString(row.Cells("최다월").Value)
                    ' The hint pairs each name with its month text, for example "운동회=5월". Names
                    ' with no month add no hint.
                    If mostMon <> "" Then hints.Add(nm & "=" & mostMon)
                Next
                If nameOh.Count = 0 Then
                    EduMsg.Show("담을 행사를 먼저 선택하세요. (여러 개는 Ctrl/Shift)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                Try
                    ' In mode 1 the button is enabled only when a callback exists, so this check
                    ' matters only if the callback is removed after entering the ranking.
                    If OnApplyRows IsNot Nothing Then OnApplyRows.Invoke(nameOh)
                    lblStatus.Text = "✔ 행사 " & nameOh.Count & "건을 이름만 담았습니다. 날짜는 직접 정하세요" & If(hints.Count > 0, " (많이 하는 달: " & String.Join(", ", hints) & ")", "") & "."
                Catch ex As Exception
                    lblStatus.Text = "담기 오류: " & ex.Message
                End Try
                Return
            End If

            ' 선택된 행만 뽑는다 → 부모가 빈칸에 채움.
            Dim sel As New List(Of Dictionary(Of String, String))()
            Dim idxs As New List(Of Integer)()
            For Each r As DataGridViewRow In dgvPreview.SelectedRows
                idxs.Add(r.Index)
            Next
            ' Sorting by grid index keeps the loaded order, because grid row i is previewRows(i).
            ' For example, selecting row 5 and then row 2 sends row 2 first.
            idxs.Sort() ' 원래 시간순 유지
            For Each i In idxs
                ' Grid indices beyond previewRows are skipped rather than throwing.
                If i >= 0 AndAlso i < previewRows.Count Then sel.Add(previewRows(i))
            Next
            If sel.Count = 0 Then
                EduMsg.Show("담을 행을 먼저 선택하세요. (오른쪽 표에서 행 클릭, 여러 개는 Ctrl/Shift)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            ApplyRows(sel)
        End Sub

        ''' <summary>'전체 담기' — 미리보기 표 전체를 담는다.</summary>
        Private Sub OnApplyAllClick(ByVal sender As Object, ByVal e As EventArgs)
            If previewRows.Count = 0 Then Return
            Dim msg As String = $"이 학교 자료 {previewRows.Count}건을 전부 내 표 빈칸에 담을까요?"
            Dim r As DialogResult = EduMsg.Show(msg, "전체 담기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If r <> DialogResult.Yes Then Return
            ' A new list is passed, so the parent changing the list does not alter previewRows.
            ' The dictionaries themselves are shared.
            Dim all As New List(Of Dictionary(Of String, String))(previewRows)
            ApplyRows(all)
        End Sub

        ''' <summary>표 담기 적용 — 부모의 OnApplyRows에 위임.
        ''' 부모 없으면(단독 실행) 안내만.</summary>
        Private Sub ApplyRows(ByVal rows As List(Of Dictionary(Of String, String)))
            ' Without a parent callback, both apply paths end here with a message and nothing is
            ' sent.
            If OnApplyRows Is Nothing Then
                EduMsg.Show("담기 대상 폼이 연결되지 않았습니다. (단독 실행 모드에서는 미리보기만 됩니다)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If
            Try
                ' An exception thrown by the parent is shown in the status line. The window stays
                ' open so the user can retry.
                OnApplyRows.Invoke(rows)
                lblStatus.Text = "✔ " & rows.Count & "건을 내 자료에 담았습니다. 창을 닫으면 내 표에서 확인·수정할 수 있습니다."
            Catch ex As Exception
                lblStatus.Text = "담기 오류: " & ex.Message
            End Try
        End Sub

        Private Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs)
            Me.Close()
        End Sub

#End Region

    End Class
End Namespace
