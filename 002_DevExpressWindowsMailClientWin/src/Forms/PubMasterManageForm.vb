' Lets a user edit the ordered list of publishers for one grade, subject and school year in a
' two-column Spread grid, then saves that list to a server endpoint and to a local master table.
' LoadData fills originalPubs from EduApiClient.GumPublishers when it returns a list; otherwise it
' merges the local rows of both semesters, then writes the names into the grid. Changing grade,
' subject or year passes through ConfirmDiscard before reloading. Grid edits, adding or deleting
' rows, and moving rows all set isDirty, which the save path, the combined-save overrides and the
' closing handler read. Saving rejects duplicates, calls GumMasterSave, rewrites the local rows of
' each semester in grid order, and reloads.
Option Strict On

Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    ''' <summary>
    ''' 검인정 도서 관리 (이지에듀 본사 전용, 단일 탭).
    ''' 학년 / 교과 / 학년도 를 선택하면, 해당 조합에 등록된 출판사 목록을
    ''' 표시순서대로 한 번에 보여주고 인라인으로 추가/삭제/순서변경 후 저장한다.
    ''' - 서버 모드: PHP(gumPublishers/gumMasterSave)로 웹(gm_book_publishers)
    '''   원본을 함께 저장. 오프라인/PHP 미적용 환경은 로컬 DB(검인정마스터)만 단독 동작.
    '''   (lblCount 라벨에 서버/로컬 모드 표시)
    ''' - 로컬 폴백: 검인정마스터 DB만 갱신 (홈페이지·메모 등은 기존 행 보강정보 유지).
    ''' 저장은 입력란 값 전부를 그대로 반영한다.
    ''' 학교의 기존 출판사 선택(선택마스터)·작업본은 영향받지 않는다.
    ''' </summary>
    Public Partial Class PubMasterManageForm
        Inherits EduXtraForm
#Region " 멤버 변수 "

        ''' <summary>
        ''' Column indexes into the two-column sheet. Column 0 is locked and filled only by
        ''' RenumberOrders, and column 1 is the editable publisher name.
        ''' </summary>
        Private Const COL_ORDER As Integer = 0
        Private Const COL_PUB As Integer = 1
        Private Const COL_COUNT As Integer = 2

        ''' <summary>
        ''' The grid never shows fewer than this many rows. LoadData sizes it to Math.Max(15,
        ''' publisher count), so 4 publishers give 15 rows with 11 blank. Deleting a row appends a
        ''' blank row whenever the count would drop below 15.
        ''' </summary>
        Private Const MIN_ROWS As Integer = 15

        ''' <summary>
        ''' This selection keys every load and save. The constructor clamps the grade to 3..6.
        ''' UpdateSubjectButtons replaces the subject when the grade's code list lacks it or when it
        ''' is a national subject. The year changes only through the combo.
        ''' </summary>
        Private curGrade As Integer = 3
        Private curSubj As String = "사"
        Private curYear As String = AppSettings.gYear

        ''' <summary>
        ''' isLoading stops the combo and grid Change handlers from reacting while the code itself
        ''' writes values. isDirty is cleared only at the end of a successful LoadData or save.
        ''' </summary>
        Private isLoading As Boolean = False
        Private isDirty As Boolean = False
        ''' <summary>서버(PHP) 응답 성공 여부 — 웹 원본 반영 가능. 오프라인/실패 시 False.</summary>
        Private serverMode As Boolean = False

        ''' <summary>로드 시점의 (학년·학년도·교과) 출판사 정준(正準) 순서.</summary>
        Private ReadOnly originalPubs As New List(Of String)
        ''' <summary>로드 시점 출판사 → (홈페이지, 메모). 로컬 저장 시 기존 행 보존용.</summary>
        Private ReadOnly extraByPub As New Dictionary(Of String, String())

        ' 디자인 토큰
        Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly clrHeaderBg As Color = Color.FromArgb(47, 111, 180)
        Private ReadOnly clrAltRow As Color = Color.FromArgb(245, 250, 255)
        Private ReadOnly clrGridLine As Color = Color.FromArgb(190, 205, 220)
        ''' <summary>
        ''' Painted by StyleRow on the order column so that the read-only cells stand apart from the
        ''' editable ones.
        ''' </summary>
        Private ReadOnly clrLockBg As Color = Color.FromArgb(238, 243, 248)

        ''' <summary>
        ''' Subject codes in button order. Grades 3–4 use these 9 codes, so the tenth subject button
        ''' is hidden. Grades 5–6 use 10 codes, adding "실" at index 5, and fill all ten buttons.
        ''' </summary>
        Private ReadOnly codes34() As String = {"국", "사", "도", "수", "과", "체", "음", "미", "영"}
        Private ReadOnly codes56() As String = {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영"}

#End Region

#Region " 초기화 "

        ''' <summary>
        ''' Filled in the constructor right after InitializeComponent. gradeButtons index i stands
        ''' for grade i+3, which gradeBtn_Click and UpdateToggleButtons both rely on. subjButtons
        ''' index i takes codes(i) of the current grade.
        ''' </summary>
        Private gradeButtons() As Button
        Private subjButtons() As Button

        ''' <summary>
        ''' The arrays must exist before ApplyRoundedButtons reads them, and the grid must be set up
        ''' before any load. A stored grade outside 3..6, for example 2, falls back to grade 3.
        ''' </summary>
        Public Sub New()
            InitializeComponent()
            gradeButtons = New Button() {btnG3, btnG4, btnG5, btnG6}
            subjButtons = New Button() {btnS0, btnS1, btnS2, btnS3, btnS4, btnS5, btnS6, btnS7, btnS8, btnS9}
            ApplyRoundedButtons()
            curGrade = If(AppSettings.gHaknyun >= 3 AndAlso AppSettings.gHaknyun <= 6, AppSettings.gHaknyun, 3)
            SetupYearCombo()
            SetupSpread()
        End Sub

        ''' <summary>
        ''' Subject buttons are updated before LoadData because UpdateSubjectButtons may replace
        ''' curSubj, and the load must use the final subject.
        ''' </summary>
        Protected Overrides Sub OnLoad(e As EventArgs)
            MyBase.OnLoad(e)
            UpdateToggleButtons()
            UpdateSubjectButtons()
            LoadData()
        End Sub

        ''' <summary>
        ''' Access is checked once the form is shown. A user who is not HQ gets a message and the
        ''' form closes; the closing handler asks nothing for such a user. Layout runs only in the
        ''' HQ branch, after the form has its real size.
        ''' </summary>
        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            If Not AppSettings.IsHQ() Then
                EduMsg.Show("이지에듀 관리자 전용 기능입니다.", "검인정 도서 관리",
                            MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Me.Close()
            Else
                PositionRightControls()
                PositionSubjectButtons()
                FitColumns()
            End If
        End Sub

        ''' <summary>학년도 콤보 초기화 — 선택 학년도 기준 전년도부터 2년 뒤까지</summary>
        Private Sub SetupYearCombo()
            ' isLoading keeps the SelectedItem assignment below from triggering a reload. For
            ' curYear "2025" the items are 2024 through 2027 with 2025 selected. A string Sort
            ' orders four-digit years the same way a numeric sort would.
            isLoading = True
            Try
                Dim currentYear As Integer = AppSettings.gYearInt
                Integer.TryParse(curYear, currentYear)

                Dim years As New List(Of String)
                For y As Integer = currentYear - 1 To currentYear + 2
                    years.Add(y.ToString())
                Next
                ' 저장된 연도가 목록에 없으면 추가 (정렬)
                If Not years.Contains(curYear) Then years.Add(curYear)
                years.Sort()

                cboYear.Items.Clear()
                For Each y In years
                    cboYear.Items.Add(y)
                Next
                cboYear.SelectedItem = curYear
            Catch
            Finally
                isLoading = False
            End Try
        End Sub

        ''' <summary>
        ''' Programmatic changes and reselecting the current year are ignored. If the user declines
        ''' to discard edits, the combo goes back to curYear under isLoading, so the restore does
        ''' not re-enter this handler.
        ''' </summary>
        Private Sub cboYear_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboYear.SelectedIndexChanged
            If isLoading Then Return
            Dim selected As String = If(cboYear.SelectedItem, "").ToString()
            If selected = "" OrElse selected = curYear Then Return
            If Not ConfirmDiscard() Then
                ' 취소: 콤보 선택을 원복 (이벤트 재발생 방지를 위해 isLoading 사용)
                isLoading = True
                cboYear.SelectedItem = curYear
                isLoading = False
                Return
            End If
            curYear = selected
            LoadData()
        End Sub

        ''' <summary>모든 버튼 둥근 모서리 적용 및 리사이즈 대응</summary>
        Private Sub ApplyRoundedButtons()
            ' The action buttons and both toggle arrays are rounded. Each button also gets a
            ' Resize handler, because the clipping region is built from the button's current size
            ' and must be rebuilt whenever that changes.
            Dim allButtons = New List(Of Button)({btnAddRow, btnDelRow, btnUp, btnDown, btnSave})
            allButtons.AddRange(gradeButtons)
            allButtons.AddRange(subjButtons)

            Const roundRadius As Integer = 15
            For Each btn In allButtons
                RoundButton(btn, roundRadius)
                AddHandler btn.Resize, Sub() RoundButton(btn, roundRadius)
            Next
        End Sub

        ''' <summary>
        ''' The corner radius is capped at half the shorter side. For an 80×30 button with radius
        ''' 15, r = min(15, 15) = 15, so the ends become full semicircles. The "- 1" keeps the right
        ''' and bottom arcs inside the control, and the old Region is disposed once it has been
        ''' replaced.
        ''' </summary>
        Private Sub RoundButton(b As Button, radius As Integer)
            If b.Width <= 0 OrElse b.Height <= 0 Then Return
            Dim r As Integer = Math.Min(radius, Math.Min(b.Width, b.Height) \ 2)
            Using path As New System.Drawing.Drawing2D.GraphicsPath()
                path.AddArc(0, 0, r * 2, r * 2, 180, 90)
                path.AddArc(b.Width - r * 2 - 1, 0, r * 2, r * 2, 270, 90)
                path.AddArc(b.Width - r * 2 - 1, b.Height - r * 2 - 1, r * 2, r * 2, 0, 90)
                path.AddArc(0, b.Height - r * 2 - 1, r * 2, r * 2, 90, 90)
                path.CloseFigure()
                Dim oldRegion As Region = b.Region
                b.Region = New Region(path)
                If oldRegion IsNot Nothing Then oldRegion.Dispose()
            End Using
        End Sub

        ''' <summary>Spread 초기 설정: 2열(표시순서, 출판사) 고정 구성</summary>
        Private Sub SetupSpread()
            ' Protect = True with a default Locked = False means only the column explicitly locked
            ' below, the order column, refuses edits. RowCount 0 clears any designer rows.
            If fpGrid.Sheets.Count = 0 Then fpGrid.Sheets.Add(New SheetView())
            Dim sheet As SheetView = fpGrid.ActiveSheet()
            sheet.ColumnCount = 2
            sheet.RowCount = 0

            ' 헤더 스타일
            sheet.ColumnHeader.Visible = True
            sheet.ColumnHeader.Rows(0).Height = 42
            sheet.ColumnHeader.DefaultStyle.BackColor = clrHeaderBg
            sheet.ColumnHeader.DefaultStyle.ForeColor = Color.White
            sheet.ColumnHeader.DefaultStyle.Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
            sheet.ColumnHeader.Cells(0, COL_PUB).Value = "출판사"
            sheet.ColumnHeader.Cells(0, COL_ORDER).Value = "표시순서"
            ' Colors are also set per cell on both header cells, columns 0 through COL_PUB, on top
            ' of the header default style.
            For i As Integer = 0 To COL_PUB
                sheet.ColumnHeader.Cells(0, i).BackColor = clrHeaderBg
                sheet.ColumnHeader.Cells(0, i).ForeColor = Color.White
            Next

            fpGrid.PaintSelectionHeader = False
            sheet.RowHeader.Visible = False

            ' 기본 셀 스타일
            sheet.DefaultStyle.Font = New Font("맑은 고딕", 10.5F)
            sheet.DefaultStyle.Locked = False
            sheet.DefaultStyle.VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            sheet.Rows.Default.Height = 36

            ' 열 정렬
            sheet.Columns(COL_PUB).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

            ' 표시순서 열은 읽기전용
            sheet.Columns(COL_ORDER).Locked = True
            sheet.Columns(COL_ORDER).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center

            sheet.Protect = True

            ' 격자선
            sheet.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
            sheet.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, clrGridLine)
            sheet.GrayAreaBackColor = Color.White

            ' 스크롤바
            fpGrid.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            fpGrid.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        End Sub

#End Region

#Region " 학년 / 교과 토글 "

        ''' <summary>
        ''' Any grade of 4 or lower gets the 9-code list; all others get the 10-code list.
        ''' </summary>
        Private Function CodesForGrade(ByVal g As Integer) As String()
            Return If(g <= 4, codes34, codes56)
        End Function

        ''' <summary>국정 교과(국어/도덕)인지 — 검인정 자료 없음</summary>
        Private Function IsNationalSubj(ByVal code As String) As Boolean
            ' These codes are shown as disabled buttons, and UpdateSubjectButtons never leaves
            ' them as curSubj.
            Return code = "국" OrElse code = "도"
        End Function

        ''' <summary>
        ''' For both code lists this returns "사", because "국" comes first and is national. The
        ''' codes(0) fallback applies only when every code is national.
        ''' </summary>
        Private Function FirstSelectableSubj(ByVal codes() As String) As String
            For Each c In codes
                If Not IsNationalSubj(c) Then Return c
            Next
            Return codes(0)
        End Function

        ''' <summary>
        ''' A subject that is not valid for the grade is replaced first. For example, subject "실"
        ''' followed by a switch to grade 3 becomes "사" because codes34 lacks "실". Tag stores the
        ''' code that subjBtn_Click reads, and buttons past the code count are hidden.
        ''' </summary>
        Private Sub UpdateSubjectButtons()
            Dim codes As String() = CodesForGrade(curGrade)
            If Array.IndexOf(codes, curSubj) < 0 OrElse IsNationalSubj(curSubj) Then
                curSubj = FirstSelectableSubj(codes)
            End If
            For i As Integer = 0 To subjButtons.Length - 1
                Dim btn As Button = subjButtons(i)
                If i < codes.Length Then
                    btn.Visible = True
                    btn.Tag = codes(i)
                    btn.Text = CurriculumSampleMigrator.GetSubjectFullName(codes(i))
                    If IsNationalSubj(codes(i)) Then
                        btn.Enabled = False
                        btn.BackColor = Color.FromArgb(242, 243, 244)
                        btn.ForeColor = Color.FromArgb(180, 180, 180)
                    Else
                        btn.Enabled = True
                        StyleToggle(btn, (codes(i) = curSubj), clrBlue)
                    End If
                Else
                    btn.Visible = False
                End If
            Next
        End Sub

        ''' <summary>
        ''' The subject code comes from Tag, not from the button text. Clicking the current subject
        ''' does nothing. curSubj changes only after ConfirmDiscard agrees, and then the buttons are
        ''' restyled and the data reloaded.
        ''' </summary>
        Private Sub subjBtn_Click(sender As Object, e As EventArgs) Handles btnS0.Click, btnS1.Click, btnS2.Click, btnS3.Click, btnS4.Click, btnS5.Click, btnS6.Click, btnS7.Click, btnS8.Click, btnS9.Click
            Dim btn = TryCast(sender, Button)
            If btn Is Nothing OrElse btn.Tag Is Nothing Then Return
            Dim code As String = btn.Tag.ToString()
            If code = curSubj Then Return
            If Not ConfirmDiscard() Then Return
            curSubj = code
            UpdateSubjectButtons()
            LoadData()
        End Sub

#End Region

#Region " 데이터 로드 "

        ''' <summary>
        ''' The grid and both caches are cleared first, so nothing from the previous selection
        ''' survives. isLoading suppresses fpGrid_Change while cells are written. The server call
        ''' receives the grade and subject only through GumMyid. A Nothing result sends the load to
        ''' the local branch. Blank and repeated server names are dropped, and the first occurrence
        ''' keeps its place.
        ''' </summary>
        Private Sub LoadData()
            isLoading = True
            Cursor = Cursors.WaitCursor
            Try
                Dim sheet As SheetView = fpGrid.ActiveSheet()
                sheet.RowCount = 0
                originalPubs.Clear()
                extraByPub.Clear()

                serverMode = False
                ' 서버(PHP)에 우선 조회 — gm_book_publishers가 이지에듀 웹의 실제 원본이므로
                ' 서버 값을 최우선 정답으로 사용한다.
                Dim srv = EduApiClient.GumPublishers(curYear, GumMyid())
                If srv IsNot Nothing Then
                    serverMode = True
                    ' extraByPub is filled only by the local branch. After a server load a later
                    ' save takes homepage and memo from the existing local rows.
                    For Each pub In srv
                        If pub = "" Then Continue For
                        If Not originalPubs.Contains(pub) Then originalPubs.Add(pub)
                    Next
                Else
                    ' 오프라인/PHP 미적용/오류 → 로컬(검인정마스터) 폴백 로드
                    Dim halves() As String = {"1학기", "2학기"}
                    ' The two semester tables are merged. First-semester publishers come first,
                    ' then second-semester publishers not yet seen. Each publisher's homepage and
                    ' memo come from its first occurrence. For example, [A, B] and [B, C] give A,
                    ' B, C.
                    For Each hk In halves
                        Dim dt = LanleNixDb.Get검인정마스터(curGrade, hk, curSubj, curYear)
                        If dt Is Nothing Then Continue For
                        For Each row As DataRow In dt.Rows
                            Dim pub As String = row("출판사").ToString()
                            If pub = "" OrElse originalPubs.Contains(pub) Then Continue For
                            originalPubs.Add(pub)
                            extraByPub(pub) = New String() {row("홈페이지").ToString(), row("메모").ToString()}
                        Next
                    Next
                End If

                ' 기존 출판사만큼 행 확보 (최소 15행)
                sheet.RowCount = Math.Max(MIN_ROWS, originalPubs.Count)
                ' Each publisher goes into the next row from the top. Every row is then restyled,
                ' blank rows included, and RenumberOrders fills the order column.
                For i As Integer = 0 To originalPubs.Count - 1
                    sheet.Cells(i, COL_PUB).Value = originalPubs(i)
                Next
                For r As Integer = 0 To sheet.RowCount - 1
                    StyleRow(r)
                Next
                RenumberOrders()

                UpdateCountLabel()
                ' Reached only after the grid is fully rebuilt. An exception skips this line, so
                ' isDirty keeps its earlier value.
                isDirty = False
            Catch ex As Exception
                EduMsg.Show("목록 로드 오류: " & ex.Message, "오류",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Cursor = Cursors.Default
                isLoading = False
            End Try
        End Sub

#End Region

#Region " 행 스타일 / 순번 "

        ''' <summary>
        ''' Odd rows (the second, fourth, and so on) get the stripe color, and the order cell is
        ''' then overwritten with the lock color. Styling follows the row index, so inserting or
        ''' deleting rows requires restyling every row.
        ''' </summary>
        Private Sub StyleRow(ByVal r As Integer)
            Dim sheet As SheetView = fpGrid.ActiveSheet()
            Dim bg As Color = If(r Mod 2 = 1, clrAltRow, Color.White)
            For c As Integer = 0 To 1
                sheet.Cells(r, c).BackColor = bg
            Next
            sheet.Cells(r, COL_ORDER).BackColor = clrLockBg
        End Sub

        ''' <summary>출판사가 있는 행에 1부터 순번 부여, 빈 행은 빈칸</summary>
        Private Sub RenumberOrders()
            ' Only filled rows are counted. Rows [A, blank, B] get 1, empty, 2, which matches the
            ' i+1 order that the save writes for the same non-blank sequence.
            Dim sheet As SheetView = fpGrid.ActiveSheet()
            Dim order As Integer = 0
            For r As Integer = 0 To sheet.RowCount - 1
                If CellText(r, COL_PUB) <> "" Then
                    order += 1
                    sheet.Cells(r, COL_ORDER).Value = order
                Else
                    sheet.Cells(r, COL_ORDER).Value = ""
                End If
            Next
        End Sub

        ''' <summary>
        ''' Values are trimmed, so a cell holding only spaces counts as empty in renumbering and in
        ''' save, and saved names carry no surrounding spaces.
        ''' </summary>
        Private Function CellText(ByVal r As Integer, ByVal c As Integer) As String
            Dim v = fpGrid.ActiveSheet().Cells(r, c).Value
            Return If(v Is Nothing, "", v.ToString().Trim())
        End Function

        ''' <summary>
        ''' Server key for one grade and subject; grade 5 with subject "사" gives "sampleuser5사". The
        ''' same key is used for the server load and the server save.
        ''' </summary>
        Private Function GumMyid() As String
            Return "sampleuser" & curGrade.ToString() & curSubj
        End Function

        ''' <summary>
        ''' The count is originalPubs.Count from the last load, not the live grid. The label is
        ''' repositioned because its width changes with the text.
        ''' </summary>
        Private Sub UpdateCountLabel()
            Dim subjName As String = CurriculumSampleMigrator.GetSubjectFullName(curSubj)
            Dim modeTxt As String = If(serverMode, "● 서버", "○ 로컬(오프라인)")
            lblCount.Text = $"{modeTxt} · {curGrade}학년 {subjName} · {originalPubs.Count}건"
            lblCount.ForeColor = If(serverMode, Color.FromArgb(39, 174, 96), Color.FromArgb(200, 120, 40))
            PositionRightControls()
        End Sub

#End Region

#Region " 토글 스타일 "

        ''' <summary>
        ''' Grade button i is highlighted when i + 3 equals curGrade.
        ''' </summary>
        Private Sub UpdateToggleButtons()
            For i As Integer = 0 To gradeButtons.Length - 1
                StyleToggle(gradeButtons(i), (i + 3 = curGrade), clrBlue)
            Next
        End Sub

        ''' <summary>
        ''' The selected button is filled with the accent color and white text; the others are white
        ''' with accent-colored text.
        ''' </summary>
        Private Sub StyleToggle(ByVal b As Button, ByVal on_ As Boolean, ByVal accent As Color)
            If on_ Then
                b.BackColor = accent
                b.ForeColor = Color.White
            Else
                b.BackColor = Color.White
                b.ForeColor = accent
            End If
        End Sub

        ''' <summary>
        ''' Returns True at once when there are no edits; otherwise returns True only on Yes. Every
        ''' caller changes the selection only when this returns True.
        ''' </summary>
        Private Function ConfirmDiscard() As Boolean
            If Not isDirty Then Return True
            Return EduMsg.Show("저장하지 않은 변경이 있습니다." & vbCrLf &
                                "저장하지 않고 이동할까요?", "확인", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes
        End Function

        ''' <summary>
        ''' The grade comes from the button's position in gradeButtons plus 3. The subject buttons
        ''' are rebuilt before LoadData, because the new grade may force a different curSubj.
        ''' </summary>
        Private Sub gradeBtn_Click(sender As Object, e As EventArgs) Handles btnG3.Click, btnG4.Click, btnG5.Click, btnG6.Click
            Dim btn = TryCast(sender, Button)
            If btn Is Nothing Then Return
            Dim g As Integer = Array.IndexOf(gradeButtons, btn) + 3
            If g = curGrade Then Return
            If Not ConfirmDiscard() Then Return
            curGrade = g
            UpdateToggleButtons()
            UpdateSubjectButtons()
            LoadData()
        End Sub

#End Region

#Region " 행 추가 / 삭제 / 순서 변경 "

        ''' <summary>
        ''' The new row goes below the active row, or at the end when there is no valid active row;
        ''' with row 2 active, the new row lands at index 3. All rows are restyled because the
        ''' insert shifts the stripes, and the grid counts as dirty even though the new row is
        ''' blank.
        ''' </summary>
        Private Sub btnAddRow_Click(sender As Object, e As EventArgs) Handles btnAddRow.Click
            Dim sheet As SheetView = fpGrid.ActiveSheet()
            Dim insertRow As Integer = sheet.RowCount
            If sheet.RowCount > 0 AndAlso sheet.ActiveRowIndex >= 0 AndAlso sheet.ActiveRowIndex < sheet.RowCount Then
                insertRow = sheet.ActiveRowIndex + 1
            End If
            sheet.Rows.Add(insertRow, 1)
            For r As Integer = 0 To sheet.RowCount - 1
                StyleRow(r)
            Next
            RenumberOrders()
            sheet.SetActiveCell(insertRow, COL_PUB)
            isDirty = True
        End Sub

        ''' <summary>
        ''' Blank rows are removed without asking, while a named row needs confirmation. The removal
        ''' reaches storage only on save. Afterwards a single blank row is appended if the grid fell
        ''' below MIN_ROWS.
        ''' </summary>
        Private Sub btnDelRow_Click(sender As Object, e As EventArgs) Handles btnDelRow.Click
            Dim sheet As SheetView = fpGrid.ActiveSheet()
            Dim r As Integer = sheet.ActiveRowIndex
            If sheet.RowCount = 0 OrElse r < 0 OrElse r >= sheet.RowCount Then Return
            Dim pub As String = CellText(r, COL_PUB)
            If pub <> "" Then
                If EduMsg.Show($"'{pub}' 행을 삭제합니다." & vbCrLf &
                                    "저장 시 목록에서 빠집니다. (학교의 기존 선택·작업본은 유지)" & vbCrLf &
                                    "계속할까요?", "행 삭제",
                                    MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
            End If
            sheet.Rows.Remove(r, 1)
            If sheet.RowCount < MIN_ROWS Then sheet.Rows.Add(sheet.RowCount, 1)
            For rr As Integer = 0 To sheet.RowCount - 1
                StyleRow(rr)
            Next
            RenumberOrders()
            isDirty = True
        End Sub

        Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
            MoveRow(-1)
        End Sub

        Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
            MoveRow(1)
        End Sub

        ''' <summary>행 단위 순서 교환 (delta=-1 위로, +1 아래로)</summary>
        Private Sub MoveRow(ByVal delta As Integer)
            ' Values in both columns are swapped instead of moving row objects, so each row index
            ' keeps its stripe styling, and the order column is recomputed after the swap. A move
            ' past either edge, such as Up on row 0 (t = -1), does nothing. The active cell
            ' follows the moved name.
            Dim sheet As SheetView = fpGrid.ActiveSheet()
            Dim r As Integer = sheet.ActiveRowIndex
            Dim t As Integer = r + delta
            If sheet.RowCount < 2 OrElse r < 0 OrElse r >= sheet.RowCount OrElse t < 0 OrElse t >= sheet.RowCount Then Return
            For c As Integer = 0 To 1
                Dim tmp = sheet.Cells(r, c).Value
                sheet.Cells(r, c).Value = sheet.Cells(t, c).Value
                sheet.Cells(t, c).Value = tmp
            Next
            RenumberOrders()
            sheet.SetActiveCell(t, COL_PUB)
            isDirty = True
        End Sub

#End Region

#Region " 저장 "

        ''' <summary>통합저장(팀뷰어) 후크 — 미저장 변경 여부</summary>
        Public Overrides Function 미저장있음() As Boolean
            ' Reports unsaved edits to the combined-save hook.
            Return isDirty
        End Function

        ''' <summary>통합저장(팀뷰어)으로 하나씩 처리 — 행추가/최종정답 저장이 유실되지 않도록 성공만 신뢰</summary>
        Public Overrides Function 지금저장() As Boolean
            ' btnSave_Click shows its own dialogs and catches its own exceptions, so success is
            ' judged by whether isDirty was cleared. That happens only when the local write
            ' finishes. A duplicate or a declined local-only save therefore returns False.
            Try
                btnSave_Click(Nothing, EventArgs.Empty)
            Catch
                Return False
            End Try
            Return Not isDirty
        End Function

        ''' <summary>통합저장(팀뷰어)에 표시되는 화면 저장 이름</summary>
        Public Overrides Function 저장이름() As String
            Return "검인정도서 관리"
        End Function

        ''' <summary>
        ''' 한 번의 저장 = 서버(gm_book_publishers 웹 원본) + 로컬(검인정마스터 캐시) 함께.
        ''' 1) 입력란을 순서대로 읽어 검증 후 서버 저장을 먼저 시도.
        ''' 2) 로컬: 기존에 있으나 입력란에 없는 출판사는 로컬 캐시에서 제거,
        '''    입력란의 각 출판사를 입력 순서대로 저장. 빈 행은 건너뛰고 순서 재번호.
        ''' </summary>
        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
            Dim sheet As SheetView = fpGrid.ActiveSheet()
            Try
                ' ── 1) 입력 검증 + 순서대로 대상 수집 ──
                Dim targets As New List(Of String)()
                ' HashSet.Add returns False on a repeated, trimmed name. The first repeat stops
                ' the save before any server or local write and reports the 1-based grid row. Rows
                ' "A", blank, "A" report row 3. Blank rows are skipped, so the saved order counts
                ' only filled rows.
                Dim seen As New HashSet(Of String)()
                For r As Integer = 0 To sheet.RowCount - 1
                    Dim pub As String = CellText(r, COL_PUB)
                    If pub = "" Then Continue For
                    If Not seen.Add(pub) Then
                        EduMsg.Show($"{r + 1}행: '{pub}' 출판사가 중복입니다.", "저장",
                                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        Return
                    End If
                    targets.Add(pub)
                Next

                ' ── 2) 서버(웹 원본) 저장 — 이지에듀 웹이 바라보는 gm_book_publishers ──
                Dim srvOk As Boolean? = EduApiClient.GumMasterSave(curYear, GumMyid(), targets)
                If srvOk Is Nothing OrElse srvOk = False Then
                    ' 오프라인/미적용(null) 또는 서버 오류(False) → 로컬만 저장 (웹 반영 안 됨 사전 고지)
                    Dim answer = EduMsg.Show("서버 저장에 실패했습니다 (오프라인 또는 서버 오류)." & vbCrLf &
                                "웹 원본에는 반영되지 않습니다. 로컬에만 저장할까요?",
                                "서버 저장 실패", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    If answer <> DialogResult.Yes Then Return
                End If

                ' ── 3) 로컬 DB(검인정마스터) — 항상 입력란 값을 그대로 반영 ──
                ' 입력란에 없는 출판사는 로컬 캐시에서 제거, 입력란 전부 저장(추가·복구)
                Dim removed As New HashSet(Of String)()
                ' Each semester is handled separately. Its current rows are read, rows whose
                ' publisher is no longer in the grid are deleted, and every target is saved with
                ' order i+1. For targets [C, A], C gets order 1 and A gets order 2 in both
                ' semesters. removed is a set, so a publisher deleted from both semesters is
                ' counted once.
                Dim halves() As String = {"1학기", "2학기"}
                For Each hk In halves
                    Dim dt = LanleNixDb.Get검인정마스터(curGrade, hk, curSubj, curYear)
                    If dt IsNot Nothing Then
                        For Each row As DataRow In dt.Rows
                            Dim pub As String = row("출판사").ToString()
                            ' Homepage and memo are captured before the skip check for publishers
                            ' kept in the grid that are not yet cached, which covers loads that
                            ' came from the server. A publisher with no existing row is saved with
                            ' two empty strings.
                            If pub <> "" AndAlso seen.Contains(pub) AndAlso Not extraByPub.ContainsKey(pub) Then
                                extraByPub(pub) = New String() {row("홈페이지").ToString(), row("메모").ToString()}
                            End If
                            If pub = "" OrElse seen.Contains(pub) Then Continue For
                            LanleNixDb.Delete검인정마스터(curGrade, hk, curSubj, pub, curYear)
                            removed.Add(pub)
                        Next
                    End If
                    For i As Integer = 0 To targets.Count - 1
                        Dim pub As String = targets(i)
                        Dim extra As String() = If(extraByPub.ContainsKey(pub), extraByPub(pub), New String() {"", ""})
                        LanleNixDb.Save검인정마스터(curGrade, hk, curSubj, pub, curYear, i + 1, extra(0), extra(1))
                    Next
                Next

                ' ── 4) 결과 보고 (저장 후 목록 다시 로드) ──
                isDirty = False
                LoadData()

                ' "웹 원본+로컬" appears only when the server returned True; Nothing or False reports
                ' "로컬만".
                Dim mode As String = If(srvOk IsNot Nothing AndAlso srvOk = True, "웹 원본+로컬", "로컬만")
                EduMsg.Show($"저장 완료({mode}) — {curGrade}학년 {CurriculumSampleMigrator.GetSubjectFullName(curSubj)} {targets.Count}건 반영" &
                                If(removed.Count > 0, ", " & removed.Count & "건 삭제", ""), "저장",
                                MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch ex As Exception
                EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

#End Region

#Region " 셀 변경 / 크기 조절 / 닫기 확인 "

        ''' <summary>
        ''' Writes made by the code itself under isLoading are ignored. Any user edit marks the form
        ''' dirty, and only publisher-column edits renumber the order column.
        ''' </summary>
        Private Sub fpGrid_Change(sender As Object, e As FarPoint.Win.Spread.ChangeEventArgs) Handles fpGrid.Change
            If isLoading Then Return
            isDirty = True
            If e.Column = COL_PUB Then
                Try
                    RenumberOrders()
                Catch
                End Try
            End If
        End Sub

        ''' <summary>
        ''' Layout is recomputed on every resize, because all three helpers position controls from
        ''' the current client sizes.
        ''' </summary>
        Private Sub PubMasterManageForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
            PositionRightControls()
            PositionSubjectButtons()
            FitColumns()
        End Sub

        ''' <summary>교과 버튼들을 창 폭에 맞게 균등 재배치 (창을 작게 줄여도 따라 줄어들도록)</summary>
        Private Sub PositionSubjectButtons()
            ' Every button gets an equal slot, hidden buttons included. With a panel width of 824,
            ' slot = (824 - 24) \ 10 = 80, each button is 75 wide, and button i starts at 12 +
            ' 80·i. Widths under 200 are left unchanged, and buttons never become narrower than
            ' 40.
            Try
                If pnlSubj Is Nothing OrElse subjButtons Is Nothing Then Return
                Dim w As Integer = pnlSubj.ClientSize.Width
                If w < 200 Then Return
                Const margin As Integer = 12
                Dim slot As Integer = (w - margin * 2) \ subjButtons.Length
                Dim btnW As Integer = Math.Max(40, slot - 5)
                For i As Integer = 0 To subjButtons.Length - 1
                    Dim btn As Button = subjButtons(i)
                    btn.SetBounds(margin + slot * i, btn.Top, btnW, btn.Height)
                Next
            Catch
            End Try
        End Sub

        Private Sub FitColumns()
            ' The order column stays at 110 and the publisher column takes the rest. A client
            ' width of 724 gives avail 700, so the publisher column is 590 wide. Below an avail of
            ' 300 the widths are left unchanged.
            Try
                If fpGrid Is Nothing OrElse fpGrid.ActiveSheet Is Nothing Then Return
                Dim avail As Integer = fpGrid.ClientSize.Width - 24
                If avail < 300 Then Return
                Dim sheet As SheetView = fpGrid.ActiveSheet()
                Dim orderWidth As Single = 110
                sheet.Columns(COL_ORDER).Width = orderWidth
                sheet.Columns(COL_PUB).Width = CSng(avail - orderWidth)
            Catch
            End Try
        End Sub

        Private Sub PositionRightControls()
            ' Right-aligns the year combo and its label in the header, the count label in the top
            ' panel, and the save button in the bottom panel, centering the first three
            ' vertically.
            Try
                If pnlHeader IsNot Nothing AndAlso lblYear IsNot Nothing AndAlso cboYear IsNot Nothing Then
                    lblYear.Location = New Point(pnlHeader.ClientSize.Width - lblYear.Width - 24, (pnlHeader.ClientSize.Height - lblYear.Height) \ 2)
                    cboYear.Location = New Point(lblYear.Left - cboYear.Width - 8, (pnlHeader.ClientSize.Height - cboYear.Height) \ 2)
                End If
                If pnlTop IsNot Nothing AndAlso lblCount IsNot Nothing Then
                    lblCount.Location = New Point(pnlTop.ClientSize.Width - lblCount.Width - 24,
                                                    (pnlTop.ClientSize.Height - lblCount.Height) \ 2)
                End If
                If pnlBottom IsNot Nothing AndAlso btnSave IsNot Nothing Then
                    btnSave.Location = New Point(pnlBottom.ClientSize.Width - btnSave.Width - 16, 11)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Asks only when there are unsaved edits and the user is HQ. Declining to discard cancels
        ''' the close and keeps the form open.
        ''' </summary>
        Private Sub PubMasterManageForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
            If isDirty AndAlso AppSettings.IsHQ() Then
                If Not ConfirmDiscard() Then e.Cancel = True
            End If
        End Sub

#End Region

    End Class
End Namespace
