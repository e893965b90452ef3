' A dialog for browsing other schools' shared curriculum plans for one grade and year, previewing
' one of them, and handing its rows back to the calling form. LoadList fetches the share list once
' for each semester and region choice. BuildAnonMap, RebuildSubjectCombo and RenderList then build
' anonymous school labels, the subject choices and the left-hand list from that list locally, so
' subject and sort changes only re-render. Selecting a list item runs OnSelect, which fetches that
' class's rows, masks student names and keeps the result in loadedRows for the preview grid. The
' merge and compare buttons copy loadedRows into confirmedRows, set ResultMode and ResultLabel,
' and close the dialog with OK, which is the only case in which ResultRows is not Nothing.
Option Strict On
Option Explicit On

Imports System.Collections.Generic
Imports System.Drawing
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    ''' <summary>다른 학교 교육과정 참고 — 좌측 목록, 우측 미리보기, 하단 가져오기 버튼.</summary>
    Public Class OtherSchoolCurriForm
        Inherits EduXtraForm

        ' 컨텍스트
        Private ReadOnly grade As Integer
        Private ReadOnly tyear As String
        ''' <summary>
        ''' Subject code from the caller, never null here; it is only used on the first
        ''' subject-combo fill, to preselect that subject.
        ''' </summary>
        Private ReadOnly initSubjCode As String

        ' 공유 목록 (학교/반 값 포함 — 표시 시점에 익명화)
        Private listRows As DataTable = Nothing
        ''' <summary>
        ''' Maps "sido|school" to an anonymous letter label; it is rebuilt from scratch on every
        ''' load, so labels depend only on the current list.
        ''' </summary>
        Private ReadOnly anonMap As New Dictionary(Of String, String)
        ''' <summary>
        ''' Column the list view is sorted by, always descending; OnColumnClick sets it to "time",
        ''' "rowCount" or "down".
        ''' </summary>
        Private sortKey As String = "time"
        ''' <summary>
        ''' True while RebuildSubjectCombo refills cboSubj, so OnSubjChanged ignores the selection
        ''' events that the refill raises.
        ''' </summary>
        Private rebuilding As Boolean = False

        ' 미리보기 로드 결과 (익명화된 행들) — 가져오기 단계로 같이 넘긴다
        Private loadedRows As DataTable = Nothing
        Private loadedLabel As String = ""
        Private loadedName As String = ""

        ' 결과 (호출 폼이 읽는다): 다이얼로그 OK 후 확정된 행들 / 모드 / 근원 라벨
        Private confirmedRows As DataTable = Nothing
        ''' <summary>
        ''' Nothing unless the dialog closed with OK, so a cancelled dialog never hands rows to the
        ''' caller.
        ''' </summary>
        Public ReadOnly Property ResultRows As DataTable
            Get
                Return If(Me.DialogResult = DialogResult.OK, confirmedRows, Nothing)
            End Get
        End Property
        ''' <summary>
        ''' Set together with confirmedRows: the mode string of the button used ("모두", "관련영역만",
        ''' "내용만" or "비교보기") and the anonymous label of the source.
        ''' </summary>
        Public Property ResultMode As String = ""
        Public Property ResultLabel As String = ""

        ' 학생 성명 마스킹 패턴
        Private Shared ReadOnly NameMaskRegex As New Regex("(?<=^|[\s(（,、·])(?<nm>[가-힣]{3,4})(?=\s?(?:학생|어린이))", RegexOptions.Compiled)
        ''' <summary>
        ''' Final syllables that block masking: a match ending in one of these, such as "모둠별" before
        ''' "학생", is kept unchanged.
        ''' </summary>
        Private Shared ReadOnly NameMaskExcludeTail As Char() = {"들"c, "년"c, "반"c, "별"c, "급"c, "조"c, "팀"c, "과"c, "부"c, "실"c, "님"c}

        ''' <summary>
        ''' 학년(1~6)·학기("1학기"/"2학기")·과목코드·과목명·연도(없으면 gYear).
        ''' 범위는 항상 "전국 공유"(UI에서 변경 불가).
        ''' </summary>
        Public Sub New(ByVal 학년 As Integer, ByVal 학기 As String, ByVal 과목코드 As String, ByVal 과목명 As String, ByVal 연도 As String)
            MyBase.New()
            InitializeComponent()

            ' The grade is clamped to 1–6, so 0 becomes 1 and 9 becomes 6; an empty or null year
            ' falls back to AppSettings.gYear.
            grade = Math.Max(1, Math.Min(6, 학년))
            tyear = If(String.IsNullOrEmpty(연도), AppSettings.gYear, 연도)
            initSubjCode = If(과목코드, "")

            lblScope.Text = grade.ToString() & "학년 · " & tyear & " 전국 공유"
            lblGrade.Text = "학년  " & grade.ToString() & "학년 (현재 학년)"

            cboHakki.Items.AddRange(New Object() {"1학기", "2학기"})
            ' Any semester text containing "2" selects the second semester, and Nothing is treated
            ' as "1학기". This assignment raises OnFilterChanged, which returns early because the
            ' form is not visible yet.
            cboHakki.SelectedIndex = If(If(학기, "1학기").Contains("2"), 1, 0)

            ' Until the first load the combo holds only "전체", and RebuildSubjectCombo uses that to
            ' detect the first fill.
            cboSubj.Items.Add("전체")
            cboSubj.SelectedIndex = 0

            ' Index 0, "전체", means no region, and LoadList sends an empty string for it.
            cboSido.Items.AddRange(New Object() {"전체", "서울", "부산", "대구", "인천", "광주", "대전", "울산",
                                                 "세종", "경기", "강원", "충북", "충남", "전북", "전남",
                                                 "경북", "경남", "제주"})
            cboSido.SelectedIndex = 0

            SetupPreviewGrid()
        End Sub

        ' 최초 표시 후 목록 로드
        Private Sub OnFormShown(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Shown
            ' The first server load runs here, after every combo is set and the form is visible;
            ' visibility is also what lets the filter and subject handlers start reacting.
            LoadList()
        End Sub

        ' 미리보기 그리드
        Private Sub SetupPreviewGrid()
            ' Columns are rebuilt and made unsortable, so rows always appear in the order
            ' FillPreview adds them.
            dgvPreview.Columns.Clear()
            dgvPreview.Columns.Add("colSun", "순")
            dgvPreview.Columns.Add("colDe", "대단원")
            dgvPreview.Columns.Add("colSo", "소단원")
            dgvPreview.Columns.Add("colChasi", "차시")
            dgvPreview.Columns.Add("colJu", "학습주제")
            dgvPreview.Columns.Add("colK", "관련영역")
            dgvPreview.Columns(0).Width = 48
            dgvPreview.Columns(1).Width = 150
            dgvPreview.Columns(2).Width = 150
            dgvPreview.Columns(3).Width = 60
            dgvPreview.Columns(4).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
            dgvPreview.Columns(5).Width = 160
            For Each col As DataGridViewColumn In dgvPreview.Columns
                col.SortMode = DataGridViewColumnSortMode.NotSortable
            Next
            dgvPreview.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            dgvPreview.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(219, 233, 246)
            dgvPreview.EnableHeadersVisualStyles = False
            dgvPreview.DefaultCellStyle.Font = New Font("맑은 고딕", 9.0F)
            dgvPreview.Columns(0).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
            dgvPreview.Columns(3).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End Sub

        ' ===== 공유 목록 로드 (서버에서 한 번 가져와 보관 → 필터/정렬은 로컬) =====
        Private Sub LoadList()
            ' Semester and region are read fresh on every call; the subject is not sent to the
            ' server and is filtered locally.
            Dim hakki As String = If(cboHakki.SelectedIndex = 1, "2학기", "1학기")
            Dim sido As String = If(cboSido.SelectedIndex <= 0, "", CStr(cboSido.SelectedItem))

            Me.Cursor = Cursors.WaitCursor
            Try
                Dim dt = EduApiClient.CurriShareList(grade, hakki, tyear, sido, "")
                ' A Nothing result is treated as a connection failure: the previous list is
                ' dropped, the list and preview are cleared, and the count label shows the error.
                If dt Is Nothing Then
                    listRows = Nothing
                    lvSchools.Items.Clear()
                    ClearPreview()
                    lblCount.Text = "서버에 연결할 수 없습니다 (인터넷 확인)"
                    Return
                End If
                listRows = dt
                ' The order matters: AnonName needs the map before RenderList runs, and RenderList
                ' reads the subject selection that the rebuilt combo provides.
                BuildAnonMap()
                RebuildSubjectCombo()
                RenderList()
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ' 학교 식별 키(시도|학교)로 결정적 순번 ㄱ/ㄴ/… 를 부여 — 같은 학교는 항상 같은 기호
        Private Sub BuildAnonMap()
            anonMap.Clear()
            If listRows Is Nothing Then Return
            Dim letters = New String() {"ㄱ", "ㄴ", "ㄷ", "ㄹ", "ㅁ", "ㅂ", "ㅅ", "ㅇ", "ㅈ", "ㅊ", "ㅋ", "ㅌ", "ㅍ", "ㅎ"}
            ' This is the same DefaultView that RenderList later re-filters and re-sorts. Letters
            ' are handed out in newest-first order, so the same list always yields the same
            ' labels.
            Dim dv As DataView = listRows.DefaultView
            dv.Sort = "time DESC"
            For Each rv As DataRowView In dv
                Dim key As String = rv("sido").ToString() & "|" & rv("school").ToString()
                If Not anonMap.ContainsKey(key) Then
                    Dim i As Integer = anonMap.Count
                    ' After the 14 letters the labels wrap and gain a round number: index 0 gives
                    ' "ㄱ", 13 gives "ㅎ", 14 gives "ㄱ2", 15 gives "ㄴ2" and 28 gives "ㄱ3".
                    anonMap(key) = letters(i Mod letters.Length) & If(i >= letters.Length, (i \ letters.Length + 1).ToString(), "")
                End If
            Next
        End Sub

        ' "경기 ㄱ초 5-3" 형식 — 전담/비교과 반은 구분만 표시
        Private Function AnonName(ByVal r As DataRow) As String
            ' For sido "경기", letter "ㄱ", grade 5 and ban "3" this returns "경기 ㄱ초 5-3". A ban
            ' starting "전-" gives "경기 ㄱ초 5학년 전담", and one starting "비-" ends in "비교과". A school
            ' missing from anonMap falls back to "ㄱ".
            Dim key As String = r("sido").ToString() & "|" & r("school").ToString()
            Dim letter As String = Nothing
            If Not anonMap.TryGetValue(key, letter) Then letter = "ㄱ"
            Dim ban As String = r("ban").ToString()
            If ban.StartsWith("전-") OrElse ban.StartsWith("비-") Then
                Return r("sido").ToString() & " " & letter & "초 " & grade.ToString() & "학년 " & (If(ban.StartsWith("전-"), "전담", "비교과"))
            End If
            Return r("sido").ToString() & " " & letter & "초 " & grade.ToString() & "-" & ban
        End Function

        ' 과목 콤보 — 보관된 목록의 과목들로 재구성. 이전 선택(또는 호출 시 넘어온 과목)을 유지 시도.
        Private Sub RebuildSubjectCombo()
            rebuilding = True
            Try
                Dim prev As String = SelectedSubjCode()
                ' With no current subject and only "전체" in the combo, this is the first fill, so
                ' the caller's subject is tried instead.
                If prev = "" AndAlso cboSubj.Items.Count <= 1 Then prev = initSubjCode
                cboSubj.Items.Clear()
                cboSubj.Items.Add("전체")
                Dim seen As New HashSet(Of String)
                If listRows IsNot Nothing Then
                    For Each r As DataRow In listRows.Rows
                        Dim scode As String = r("code").ToString()
                        ' Blank codes are skipped and each code is listed once, using the name
                        ' from its first row, or the code itself when that name is blank.
                        If scode = "" OrElse Not seen.Add(scode) Then Continue For
                        Dim sname As String = r("name").ToString()
                        cboSubj.Items.Add(New SubjItem() With {.Code = scode, .Display = If(sname <> "", sname, scode)})
                    Next
                End If
                ' Defaults to "전체", so if the previous code no longer appears in the list, the
                ' filter silently falls back to all subjects.
                cboSubj.SelectedIndex = 0
                If prev <> "" Then
                    For i As Integer = 1 To cboSubj.Items.Count - 1
                        Dim si = TryCast(cboSubj.Items(i), SubjItem)
                        If si IsNot Nothing AndAlso si.Code = prev Then cboSubj.SelectedIndex = i : Exit For
                    Next
                End If
            Finally
                rebuilding = False
            End Try
        End Sub

        ''' <summary>
        ''' Returns "" when "전체" (a plain string) or nothing is selected, and RenderList treats that
        ''' as no subject filter.
        ''' </summary>
        Private Function SelectedSubjCode() As String
            Dim it = TryCast(cboSubj.SelectedItem, SubjItem)
            Return If(it IsNot Nothing, it.Code, "")
        End Function

        ' 보관 목록 → 좌측 리스트뷰 (선택 과목 필터 + 현재 정렬, 익명화)
        Private Sub RenderList()
            lvSchools.BeginUpdate()
            Try
                lvSchools.Items.Clear()
                ' Clearing first means a re-render never leaves a school that is no longer shown
                ' sitting in loadedRows.
                ClearPreview()
                If listRows Is Nothing Then Return

                Dim scode As String = SelectedSubjCode()
                Dim dv As DataView = listRows.DefaultView
                ' Single quotes are doubled so the code stays a valid string literal in the filter
                ' expression; an empty code removes the filter.
                dv.RowFilter = If(scode = "", "", "code = '" & scode.Replace("'", "''") & "'")
                dv.Sort = sortKey & " DESC"
                For Each rv As DataRowView In dv
                    Dim r As DataRow = rv.Row
                    Dim sname As String = r("name").ToString()
                    Dim tstamp As String = r("time").ToString()
                    ' For the time column, a stamp of 10 or more characters shows the five
                    ' characters starting at index 5, and shorter stamps are shown whole. The
                    ' source DataRow is stored in Tag for OnSelect to read.
                    Dim it As New ListViewItem(New String() {AnonName(r), If(sname <> "", sname, r("code").ToString()), r("rowCount").ToString() & "차시", r("down").ToString() & "회", If(tstamp.Length >= 10, tstamp.Substring(5, 5), tstamp)})
                    it.Tag = r
                    lvSchools.Items.Add(it)
                Next

                Dim sortLabel As String = If(sortKey = "down", "받음순", If(sortKey = "rowCount", "차시순", "최신순"))
                If lvSchools.Items.Count = 0 Then
                    lblCount.Text = "조건에 맞는 공유 자료가 없습니다."
                Else
                    lblCount.Text = "공유 자료 " & lvSchools.Items.Count.ToString() & "건 (" & sortLabel & ") — 학교를 누르면 오른쪽에 미리보기"
                    ' Selecting the first item raises OnSelect, so every non-empty render
                    ' immediately fetches a preview of the top entry.
                    lvSchools.Items(0).Selected = True
                End If
            Finally
                lvSchools.EndUpdate()
            End Try
        End Sub

        Private Sub OnSearch(ByVal sender As Object, ByVal e As EventArgs) Handles btnSearch.Click
            LoadList()
        End Sub

        ' 학기/시도 콤보 변경 → 새 조건으로 서버에서 다시 로드 (초기 채우기 중엔 무시)
        Private Sub OnFilterChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboHakki.SelectedIndexChanged, cboSido.SelectedIndexChanged
            ' Visible is False while the constructor sets the initial indexes, so those changes do
            ' not trigger a load.
            If Not Me.Visible Then Return
            LoadList()
        End Sub

        ' 과목 콤보 변경 → 서버 재조회 없이 로컬 필터
        Private Sub OnSubjChanged(ByVal sender As Object, ByVal e As EventArgs) Handles cboSubj.SelectedIndexChanged
            If Not Me.Visible OrElse rebuilding Then Return
            RenderList()
        End Sub

        ' 컬럼 헤더 클릭 → 정렬 기준 전환 (최신/차시/받음)
        Private Sub OnColumnClick(ByVal sender As Object, ByVal e As ColumnClickEventArgs) Handles lvSchools.ColumnClick
            ' Column 2 sorts by row count and column 3 by downloads; any other header, including
            ' school and subject, goes back to newest first.
            Select Case e.Column
                Case 2 : sortKey = "rowCount"
                Case 3 : sortKey = "down"
                Case Else : sortKey = "time"
            End Select
            RenderList()
        End Sub

        Private Sub ClearPreview()
            loadedRows = Nothing
            loadedLabel = ""
            loadedName = ""
            dgvPreview.Rows.Clear()
        End Sub

        ' ===== 미리보기 (서버에서 해당 학교 자료 행 + 성명 마스킹, 익명 라벨로 표시) =====
        Private Sub OnSelect(ByVal sender As Object, ByVal e As EventArgs) Handles lvSchools.SelectedIndexChanged
            ' The list view also raises this event when an item is deselected, and that
            ' empty-selection event is ignored.
            If lvSchools.SelectedItems.Count = 0 Then Return
            Dim r As DataRow = TryCast(lvSchools.SelectedItems(0).Tag, DataRow)
            If r Is Nothing Then Return
            Dim hakki As String = If(cboHakki.SelectedIndex = 1, "2학기", "1학기")
            Me.Cursor = Cursors.WaitCursor
            Try
                ' A Nothing result, a null table or zero rows clears the preview and shows an
                ' error instead.
                Dim res = EduApiClient.CurriShareGet(r("sido").ToString(), r("school").ToString(), r("ban").ToString(), grade, hakki, r("code").ToString(), tyear)
                If res Is Nothing OrElse res.Item1 Is Nothing OrElse res.Item1.Rows.Count = 0 Then
                    ClearPreview()
                    lblCount.Text = "이 학교 자료를 불러오지 못했습니다."
                    Return
                End If
                Dim rows As DataTable = res.Item1
                For Each dr As DataRow In rows.Rows
                    For Each col As DataColumn In rows.Columns
                        ' Every non-empty cell in every column goes through MaskStudentNames and
                        ' is written back in place, so both the preview and any returned copy hold
                        ' only masked text; DBNull cells are left as they are.
                        Dim s As String = If(dr(col) Is DBNull.Value, "", dr(col).ToString())
                        If s <> "" Then dr(col) = MaskStudentNames(s)
                    Next
                Next
                loadedRows = rows
                Dim sname As String = r("name").ToString()
                loadedName = If(sname <> "", sname, r("code").ToString())
                ' The label is the anonymous school name followed by the subject; it appears in
                ' the merge prompt and is returned as ResultLabel.
                loadedLabel = AnonName(r) & " " & loadedName
                FillPreview(rows)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub FillPreview(ByVal rows As DataTable)
            dgvPreview.Rows.Clear()
            For Each r As DataRow In rows.Rows
                Dim kall As String = r("kall").ToString()
                ' When kall is empty, the non-empty k1–k3 values are joined with "·", so "A", ""
                ' and "B" give "A·B".
                If kall = "" Then kall = String.Join("·", New String() {r("k1").ToString(), r("k2").ToString(), r("k3").ToString()}.Where(Function(x) x <> ""))
                dgvPreview.Rows.Add(r("sun").ToString(), r("de").ToString(), r("so").ToString(), r("cha").ToString(), r("ju").ToString(), kall)
            Next
        End Sub

        ' 모드별 가져오기 (확인 후 진행)
        Private Sub OnMergeAll(ByVal sender As Object, ByVal e As EventArgs) Handles btnAll.Click
            ' Each button only passes its mode string, which becomes ResultMode if the user
            ' confirms.
            ConfirmMerge("모두")
        End Sub
        Private Sub OnMergeRelated(ByVal sender As Object, ByVal e As EventArgs) Handles btnKOnly.Click
            ConfirmMerge("관련영역만")
        End Sub
        Private Sub OnMergeContent(ByVal sender As Object, ByVal e As EventArgs) Handles btnContent.Click
            ConfirmMerge("내용만")
        End Sub

        ' 비교 보기 — 확인 없이 닫으며 선택 자료 반환
        Private Sub OnCompareView(ByVal sender As Object, ByVal e As EventArgs) Handles btnCompare.Click
            ' Unlike the merge buttons, this returns the loaded rows without a Yes/No prompt.
            If loadedRows Is Nothing OrElse loadedRows.Rows.Count = 0 Then
                EduMsg.Show("먼저 왼쪽 목록에서 학교를 선택하세요.", "다른학교 자료", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return
            End If
            ' DataTable.Copy gives the caller a table of its own, separate from the form's
            ' loadedRows.
            confirmedRows = loadedRows.Copy()
            ResultMode = "비교보기"
            ResultLabel = loadedLabel
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub ConfirmMerge(ByVal mode As String)
            If loadedRows Is Nothing OrElse loadedRows.Rows.Count = 0 Then
                EduMsg.Show("먼저 왼쪽 목록에서 학교를 선택하세요.", "다른학교 자료", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return
            End If
            Dim what As String = Nothing
            ' Only the prompt wording differs by mode; every mode returns the same full copy of
            ' the rows, and applying the mode is left to whoever reads ResultMode.
            Select Case mode
                Case "관련영역만" : what = "관련영역(범교과) 열만 현재 편집 화면 행들의 빈 칸에 채웁니다."
                Case "내용만" : what = loadedRows.Rows.Count.ToString() & "행의 내용(단원·주제·차시 등)을 편집 화면의 빈 행에 추가합니다."
                Case Else : what = loadedRows.Rows.Count.ToString() & "행 전체(내용+관련영역)를 편집 화면의 빈 행에 추가합니다."
            End Select
            Dim r = EduMsg.Show(loadedLabel & " 자료를 가져옵니다." & Environment.NewLine & what & Environment.NewLine & "계속할까요?", "다른학교 자료 가져오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            ' Any answer other than Yes leaves the dialog open with the preview intact.
            If r <> DialogResult.Yes Then Return
            confirmedRows = loadedRows.Copy()
            ResultMode = mode
            ResultLabel = loadedLabel
            Me.DialogResult = DialogResult.OK
            Me.Close()
        End Sub

        Private Sub OnCloseClick(ByVal sender As Object, ByVal e As EventArgs) Handles btnCloseX.Click
            ' Closing with Cancel makes ResultRows return Nothing.
            Me.DialogResult = DialogResult.Cancel
            Me.Close()
        End Sub

        ' "○○학생"/"○○어린이" 형태의 한글 3~4자 성명 → "○○"
        Friend Shared Function MaskStudentNames(ByVal text As String) As String
            ' Null or empty text is returned unchanged, and text without "학생" or "어린이" skips the
            ' regex because no match is possible.
            If String.IsNullOrEmpty(text) Then Return text
            If Not text.Contains("학생") AndAlso Not text.Contains("어린이") Then Return text
            ' A match is 3–4 Hangul syllables at the start of the text or after whitespace, a
            ' parenthesis, a comma, "、" or "·", followed by an optional space and "학생" or "어린이".
            ' Only the name group is replaced, so "가나다 학생" becomes "○○ 학생".
            Return NameMaskRegex.Replace(text, Function(m)
                                                   Dim nm As String = m.Groups("nm").Value
                                                   If NameMaskExcludeTail.Contains(nm(nm.Length - 1)) Then Return nm
                                                   Return "○○"
                                               End Function)
        End Function

        ''' <summary>
        ''' A combo entry that pairs a subject code with its display text; ToString returns Display
        ''' so the combo shows the name, while SelectedSubjCode reads Code.
        ''' </summary>
        Private Class SubjItem
            Public Code As String
            Public Display As String
            Public Overrides Function ToString() As String
                Return Display
            End Function
        End Class
    End Class
End Namespace
