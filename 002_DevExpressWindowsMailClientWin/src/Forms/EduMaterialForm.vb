' Shows a paged list of learning materials from one table, filtered by a sidebar category, a
' search keyword, the configured city and the full school name. Category clicks, searches, paging
' and successful upload or request dialogs all set the page counter and then call LoadPage.
' LoadPage asks EduFileApi for a match count and for one page of rows, rebuilds a DataTable,
' rebinds the grid and reapplies the column layout. Sidebar captions come from a separate
' per-category count call. Double-clicking a row reads hidden folder, city and school columns and
' downloads that folder behind a cancellable progress window.
Imports System.Text
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

''' <summary>학습자료실 — 좌측 분류 사이드바 + 둥근모서리 표 + 페이징.</summary>
Public Class EduMaterialForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Table name passed to every EduFileApi call and to both dialogs, so queries and inserts from
    ''' this form all target the same table.
    ''' </summary>
    Private Const TABLE As String = "FileA2"
    ''' <summary>
    ''' Category sent to the count and list queries. SelectCategory overwrites it with a sidebar
    ''' button's Tag, so it must use the same strings as those Tags.
    ''' </summary>
    Private 현재분류 As String = "공통"
    ''' <summary>
    ''' 1-based page number. Every filter change resets it to 1 before LoadPage, and LoadPage pulls
    ''' it down to 총페이지 when it is too high.
    ''' </summary>
    Private 현재페이지 As Integer = 1
    ''' <summary>
    ''' Recomputed by LoadPage and never below 1, so the Next-button test and the clamp stay valid
    ''' on an empty result.
    ''' </summary>
    Private 총페이지 As Integer = 1

    ' 참고사항·문서제목 셀의 줄바꿈 메모 에디터
    Private _wrapMemo As DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit = Nothing

    ' ── 디자인 토큰 (화면 정체성) ──
    Private Shared ReadOnly 진남 As Color = Color.FromArgb(29, 78, 134)        ' 주조색
    Private Shared ReadOnly 먹글 As Color = Color.FromArgb(28, 41, 55)         ' 본문
    Private Shared ReadOnly 회글 As Color = Color.FromArgb(133, 149, 166)      ' 보조
    Private Shared ReadOnly 머리선 As Color = Color.FromArgb(230, 235, 241)    ' 선
    Private Shared ReadOnly 행선 As Color = Color.FromArgb(240, 244, 248)      ' 행 구분선
    Private Shared ReadOnly 호버 As Color = Color.FromArgb(249, 251, 253)      ' 행 hover
    Private Shared ReadOnly 배지바탕 As Color = Color.FromArgb(234, 241, 249)  ' [공지] 옅은 바탕
    Private Shared ReadOnly 유령테 As Color = Color.FromArgb(154, 175, 201)    ' 비활성 버튼 테두리

    ' 등록·요청 다이얼로그의 분류 옵션
    Private Shared ReadOnly 분류옵션 As String() = {"1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "공통"}

    Public Sub New()
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' Grid options are set before any data is bound. Sidebar counts are filled next, and
    ''' SelectCategory then highlights "공통" and loads its first page. Rounding uses each button's
    ''' size at this moment.
    ''' </summary>
    Private Sub EduMaterialForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        SetupGridColumns()
        RefreshCounts()
        ' 첫 분류 "공통"을 선택
        SelectCategory("공통")

        ' 등록/요청 버튼 활성
        btnReg.Enabled = True
        btnReq.Enabled = True

        ' 모서리 둥글기
        For Each b In New Button() {btnSearch, btnReq, btnReg, btnEdit, btnDel, btnPrev, btnNext}
            둥글(b, 9)
        Next
    End Sub

    ''' <summary>
    ''' Runs the automatic download test only when the environment variable has a value, passing
    ''' that value as the title fragment. Any exception is swallowed so normal startup is
    ''' unaffected.
    ''' </summary>
    Private Sub EduMaterialForm_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            Dim 시험 As String = Environment.GetEnvironmentVariable("EASYEDU_230DLTEST")
            If Not String.IsNullOrEmpty(시험) Then 자동내려받기시험(시험)
        Catch
        End Try
    End Sub

    ''' <summary>모서리 둥글기 — 컨트롤 영역에 둥근 경로를 입혀 비직사각형 모양으로.</summary>
    Friend Shared Sub 둥글(ByVal c As Control, ByVal r As Integer)
        ' Builds four quarter arcs of diameter 2r, one in each corner, and clips the control to
        ' them. For example, r=9 on a 100x30 button gives 18x18 arcs at (0,0), (82,0), (82,12) and
        ' (0,12); pixels outside the path are not drawn.
        Dim p As New System.Drawing.Drawing2D.GraphicsPath()
        Dim d As Integer = r * 2
        p.AddArc(0, 0, d, d, 180, 90)
        p.AddArc(c.Width - d, 0, d, d, 270, 90)
        p.AddArc(c.Width - d, c.Height - d, d, d, 0, 90)
        p.AddArc(0, c.Height - d, d, d, 90, 90)
        p.CloseFigure()
        c.Region = New Region(p)
    End Sub

#Region "디자인 — 경계선/비활성 버튼"

    ''' <summary>툴바 하단 옅은 경계선 그리기.</summary>
    Private Sub ToolbarPanel_Paint(sender As Object, e As PaintEventArgs) Handles toolbarPanel.Paint
        ' Drawn at Height-1 because the last visible pixel row is one less than the height.
        Using pen As New Pen(머리선)
            e.Graphics.DrawLine(pen, 0, toolbarPanel.Height - 1, toolbarPanel.Width, toolbarPanel.Height - 1)
        End Using
    End Sub

    ''' <summary>사이드바 우측 옅은 경계선 그리기.</summary>
    Private Sub SidebarPanel_Paint(sender As Object, e As PaintEventArgs) Handles sidebarPanel.Paint
        Using pen As New Pen(머리선)
            e.Graphics.DrawLine(pen, sidebarPanel.Width - 1, 0, sidebarPanel.Width - 1, sidebarPanel.Height)
        End Using
    End Sub

    ''' <summary>버튼 테두리 — 비활성이면 바탕색으로 채우고 흰 글씨로 직접 그림. 둥근 테두리는 항상.</summary>
    Private Sub GhostButton_Paint(sender As Object, e As PaintEventArgs) Handles btnReq.Paint, btnReg.Paint, btnEdit.Paint, btnDel.Paint
        ' A disabled button is repainted with its own back colour and white centred text,
        ' replacing the default disabled look. The rounded outline below is drawn for every
        ' button, enabled or not.
        Dim b As Button = CType(sender, Button)
        If Not b.Enabled Then
            ' 버튼 바탕색으로 채우고 직접 글씨
            Using br As New SolidBrush(b.BackColor)
                e.Graphics.FillRectangle(br, b.ClientRectangle)
            End Using
            TextRenderer.DrawText(e.Graphics, b.Text, b.Font, b.ClientRectangle, Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
        End If
        ' 둥근 테두리
        Dim r As Integer = 18
        ' Here r is the arc diameter, not a radius. The -1 keeps the right and bottom arcs inside
        ' the client area, which ends at Width-1 and Height-1.
        Using gp As New System.Drawing.Drawing2D.GraphicsPath()
            gp.AddArc(0, 0, r, r, 180, 90)
            gp.AddArc(b.Width - r - 1, 0, r, r, 270, 90)
            gp.AddArc(b.Width - r - 1, b.Height - r - 1, r, r, 0, 90)
            gp.AddArc(0, b.Height - r - 1, r, r, 90, 90)
            gp.CloseFigure()
            Using pen As New Pen(유령테)
                ' Anti-aliasing is set on the shared Graphics before the path is drawn so the
                ' curved outline is smooth.
                e.Graphics.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.AntiAlias
                e.Graphics.DrawPath(pen, gp)
            End Using
        End Using
    End Sub

#End Region

#Region "공지 배지 — [공지]를 옅은 바탕 진남 굵은 글씨로 (색 구분)"

    ''' <summary>
    ''' Styles only the 구분 column. LoadPage prefixes "[공지] " when F15 is "공지", so the StartsWith
    ''' test selects exactly those rows. Errors are swallowed so a styling problem cannot stop the
    ''' grid from painting.
    ''' </summary>
    Private Sub Gv공지배지(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles gvFiles.RowCellStyle
        Try
            If e.Column Is Nothing OrElse e.Column.FieldName <> "구분" Then Exit Sub
            ' Convert.ToString returns an empty string for Nothing and DBNull, so StartsWith is
            ' never called on a null value.
            Dim s As String = Convert.ToString(e.CellValue)
            If s.StartsWith("[공지]") Then
                e.Appearance.BackColor = 배지바탕
                e.Appearance.ForeColor = 진남
                e.Appearance.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "참고사항 줄바꿈 표시 — 긴 텍스트를 접어 보이게"

    ' 참고사항·문서제목 셀은 TextOptions.WordWrap으로 직접 줄바꿈해 그려
    ' 긴 텍스트를 잘라내지 않고 보이게 한다. 행 높이·패딩은 건드리지 않는다.
    Private Sub gvFiles_CustomDrawCell(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.RowCellCustomDrawEventArgs) Handles gvFiles.CustomDrawCell
        ' Custom-draws only the two long-text columns: it fills the background, then draws the
        ' display text wrapped and vertically centred. Setting Handled to True stops the grid's
        ' own drawing; without it the text would be drawn a second time on top.
        Try
            If e.Column Is Nothing Then Exit Sub
            If e.Column.FieldName <> "참고사항" AndAlso e.Column.FieldName <> "문서제목" Then Exit Sub
            ' 줄바꿈 + 세로 가운데 맞춤으로 직접 그림
            e.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            e.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
            e.Appearance.Options.UseTextOptions = True
            ' The background is filled first so the new text does not overlay the previous
            ' contents of the cell.
            e.Appearance.FillRectangle(e.Cache, e.Bounds)
            Dim r As Rectangle = e.Bounds
            ' Insets the text rectangle by 4 px on each side and 1 px top and bottom so wrapped
            ' text does not touch the row lines.
            r.Inflate(-4, -1)
            e.Appearance.DrawString(e.Cache, If(e.DisplayText, ""), r)
            e.Handled = True
        Catch
        End Try
    End Sub

#End Region

#Region "그리드 설정"

    ''' <summary>
    ''' Sets only view-level options. Per-column settings live in ApplyColumnLayout, which runs
    ''' after every bind.
    ''' </summary>
    Private Sub SetupGridColumns()
        gvFiles.OptionsView.ShowGroupPanel = False
        gvFiles.OptionsView.ShowColumnHeaders = True
        gvFiles.OptionsView.ColumnAutoWidth = True
        gvFiles.OptionsBehavior.Editable = False
        gvFiles.OptionsView.EnableAppearanceEvenRow = False
        gvFiles.OptionsSelection.MultiSelect = False

        ' 본문 10pt, 행높이 34
        gvFiles.Appearance.Row.Font = New Font("맑은 고딕", 10.0F)
        gvFiles.RowHeight = 34
        gvFiles.ColumnPanelRowHeight = 34
        ' RowHeight 34 is the base height. RowAutoHeight lets rows grow when the memo-edited
        ' columns wrap onto several lines.
        gvFiles.OptionsView.RowAutoHeight = True
        gridFiles.LookAndFeel.UseDefaultLookAndFeel = False
        gridFiles.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
        gvFiles.Appearance.HeaderPanel.BackColor = Color.White
        gvFiles.Appearance.HeaderPanel.ForeColor = 회글
        gvFiles.Appearance.HeaderPanel.Font = New Font("맑은 고딕", 9.0F)
        gvFiles.Appearance.HeaderPanel.Options.UseBackColor = True
        gvFiles.Appearance.HeaderPanel.Options.UseForeColor = True

        ' 본문 글자색 명시
        gvFiles.Appearance.Row.ForeColor = 먹글
        gvFiles.Appearance.Row.Options.UseForeColor = True

        ' 행 구분선: 세로 선 제거, 가로 선만 옅게
        gvFiles.Appearance.HorzLine.BackColor = 행선
        gvFiles.Appearance.HorzLine.Options.UseBackColor = True
        gvFiles.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.False

        ' 행 hover
        gvFiles.OptionsSelection.EnableAppearanceHotTrackedRow = DevExpress.Utils.DefaultBoolean.True
        gvFiles.Appearance.HotTrackedRow.BackColor = 호버
        gvFiles.Appearance.HotTrackedRow.ForeColor = 먹글
        gvFiles.Appearance.HotTrackedRow.Options.UseBackColor = True
        gvFiles.Appearance.HotTrackedRow.Options.UseForeColor = True

        ' 선택 행: 옅은 톤. 포커스 없을 때도 같은 색(HideSelectionRow)
        gvFiles.Appearance.FocusedRow.BackColor = 배지바탕
        gvFiles.Appearance.FocusedRow.ForeColor = 먹글
        gvFiles.Appearance.FocusedRow.Options.UseBackColor = True
        gvFiles.Appearance.FocusedRow.Options.UseForeColor = True
        ' Turning off the focused-cell appearance keeps one cell from being highlighted
        ' differently from the rest of the selected row.
        gvFiles.OptionsSelection.EnableAppearanceFocusedCell = False
        gvFiles.Appearance.HideSelectionRow.BackColor = 배지바탕
        gvFiles.Appearance.HideSelectionRow.ForeColor = 먹글
        gvFiles.Appearance.HideSelectionRow.Options.UseBackColor = True
        gvFiles.Appearance.HideSelectionRow.Options.UseForeColor = True

    End Sub

#End Region

#Region "분류 선택"

    Private Sub BtnCategory_Click(sender As Object, e As EventArgs) Handles btnGSchool.Click, btnG1.Click, btnG2.Click, btnG3.Click,
         btnG4.Click, btnG5.Click, btnG6.Click, btnGCommon.Click, btnGReq.Click
        ' Each category button's Tag holds its category string and is passed on unchanged. A
        ' sender that is not a Button is ignored.
        Dim btn = TryCast(sender, Button)
        If btn Is Nothing Then Return
        SelectCategory(CStr(btn.Tag))
    End Sub

    Private Sub btnWork_Click(sender As Object, e As EventArgs) Handles btnWork.Click
        ' 사이드바 하단 "업무자료실" 버튼
        Try
            ' Opens the work-materials form with this form's bounds and window state, then closes
            ' this form, so the swap happens in the same place on screen.
            Dim urlForm As New EduWorkMaterialForm()
            urlForm.StartPosition = FormStartPosition.Manual
            urlForm.Bounds = Me.Bounds
            urlForm.WindowState = Me.WindowState
            urlForm.Show()
            Me.Close()
        Catch ex As Exception
            EduMsg.Show("업무자료실 전환 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub btnReg_Click(sender As Object, e As EventArgs) Handles btnReg.Click
        ' 자료등록 다이얼로그
        Try
            Using dlg As New EduMaterialUploadForm(TABLE, 분류옵션)
                ' Only an OK result triggers a refresh. A new entry can change both the totals and
                ' the page contents, so the list is reloaded from page 1 and the sidebar counts
                ' are refreshed. Cancel leaves the screen as it was.
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    현재페이지 = 1
                    LoadPage()
                    RefreshCounts()
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("자료등록 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    Private Sub btnReq_Click(sender As Object, e As EventArgs) Handles btnReq.Click
        ' 자료요청 다이얼로그
        Try
            Using dlg As New EduMaterialRequestForm(TABLE, 분류옵션)
                ' Same refresh rule as registration: reload from page 1 and recount, but only on
                ' OK.
                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    현재페이지 = 1
                    LoadPage()
                    RefreshCounts()
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("자료요청 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try
    End Sub

    ' ── 조회: 버튼 클릭 또는 검색란 Enter ──
    Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
        현재페이지 = 1
        LoadPage()
    End Sub
    Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
        If e.KeyCode = Keys.Enter Then
            e.Handled = True
            ' SuppressKeyPress keeps Enter from reaching the text box itself, so it only triggers
            ' the search.
            e.SuppressKeyPress = True
            현재페이지 = 1
            LoadPage()
        End If
    End Sub

    ' ── 페이징: 이전/다음 ──
    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        ' Keeps the page at 1 or above. LoadPage also disables this button on page 1.
        If 현재페이지 > 1 Then
            현재페이지 -= 1
            LoadPage()
        End If
    End Sub
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        ' Keeps the page at or below 총페이지. LoadPage disables this button on the last page.
        If 현재페이지 < 총페이지 Then
            현재페이지 += 1
            LoadPage()
        End If
    End Sub

    ''' <summary>
    ''' Any category change starts again from page 1, so a page number from the previous category
    ''' cannot leak in.
    ''' </summary>
    Private Sub SelectCategory(ByVal cat As String)
        현재분류 = cat
        현재페이지 = 1
        HighlightSidebar(cat)
        LoadPage()
    End Sub

    ''' <summary>
    ''' Every sidebar button except btnWork is restyled. A button whose Tag equals cat gets the
    ''' active navy style and all others get the plain style, so at most one stays highlighted.
    ''' </summary>
    Private Sub HighlightSidebar(ByVal cat As String)
        For Each c As Object In sidebarPanel.Controls
            Dim b As Button = TryCast(c, Button)
            If b Is Nothing Then Continue For
            ' 업무자료실 버튼은 분류 색 처리에서 제외
            If b Is btnWork Then Continue For
            If CStr(b.Tag) = cat Then
                b.BackColor = 진남
                b.ForeColor = Color.White
                b.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            Else
                b.BackColor = Color.White
                b.ForeColor = Color.FromArgb(74, 91, 110)
                b.Font = New Font("맑은 고딕", 10.5F, FontStyle.Regular)
            End If
        Next
    End Sub

#End Region

#Region "목록 조회 + 페이징"

    ''' <summary>
    ''' Count first, then page rows, so the requested page is clamped before fetching. The grid is
    ''' only rebound once every row has been mapped.
    ''' </summary>
    Private Sub LoadPage()
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim keyword As String = txtSearch.Text.Trim()

            ' 조건 건수 → 페이지 수 계산
            Dim 건 As Integer = EduFileApi.Get총건수(TABLE, 현재분류, keyword, AppSettings.gCity, SchoolFull())
            총페이지 = Math.Max(1, CInt(Math.Ceiling(건 / 20.0R)))
            ' Example: 45 matches gives 45/20 = 2.25, rounded up to 3 pages; 0 matches gives 0,
            ' raised to 1 by Max. If a new keyword cuts the results to 2 pages while on page 3,
            ' the page becomes 2 here before the list is fetched.
            If 현재페이지 > 총페이지 Then 현재페이지 = 총페이지

            ' 해당 페이지 분량만 가져온다
            Dim rows As List(Of Dictionary(Of String, String))
            rows = EduFileApi.Get자료목록(TABLE, 현재분류, keyword, 현재페이지, AppSettings.gCity, SchoolFull())
            ' These column names serve as grid FieldNames for ApplyColumnLayout, the cell-draw
            ' handlers, the download handler and the auto test; renaming one means renaming it in
            ' all of them.
            Dim dt As New DataTable()
            dt.Columns.Add("순", GetType(Integer))
            dt.Columns.Add("구분", GetType(String))
            dt.Columns.Add("문서제목", GetType(String))
            dt.Columns.Add("갯수", GetType(String))
            dt.Columns.Add("크기", GetType(String))
            dt.Columns.Add("참고사항", GetType(String))
            dt.Columns.Add("저장일시", GetType(String))
            dt.Columns.Add("조회수", GetType(String))
            dt.Columns.Add("비고", GetType(String)) ' 학교(시도) 표시
            ' 숨김 키(폴더/시도/학교) — 다운로드용으로 유지(보이지 않음)
            dt.Columns.Add("폴더", GetType(String))
            dt.Columns.Add("시도", GetType(String))
            dt.Columns.Add("학교", GetType(String))

            ' 구분 is F2, plus "_" and F11 when F11 is not empty, prefixed with "[공지] " when F15 is
            ' "공지". For example, F2 "3학년", F11 "국어" and F15 "공지" give "[공지] 3학년_국어".
            For Each row In rows
                Dim 구분 As String = G(row, "F2") ' 구분 = 학년
                Dim sub_ As String = G(row, "F11")
                If sub_ <> "" Then 구분 &= "_" & sub_
                ' 공지(F15)이면 구분 앞에 [공지] 표시
                If G(row, "F15") = "공지" Then 구분 = "[공지] " & 구분
                ' Values must be in the same order as the columns added above. A non-numeric ID
                ' becomes 0 through IntOf. F4, F9 and F10 fill the hidden 폴더, 시도 and 학교 columns.
                dt.Rows.Add(
                    IntOf(G(row, "ID")),
                    구분,
                    G(row, "F3"),
                    G(row, "F5"),
                    G(row, "F7"),
                    G(row, "F12"),
                    G(row, "F13"),
                    G(row, "F14"),
                    SchoolSido(G(row, "F10"), G(row, "F9")),          ' (학교,시도) → 비고 표시
                    G(row, "F4"),
                    G(row, "F9"),
                    G(row, "F10"))
            Next

            ' Binding a new table each time replaces the grid's columns, so the layout has to be
            ' applied again right afterwards.
            gridFiles.DataSource = dt
            ApplyColumnLayout()

            ' 페이지 표시 및 버튼 활성/비활성
            lblPage.Text = 현재페이지 & " / " & 총페이지
            btnPrev.Enabled = (현재페이지 > 1)
            btnNext.Enabled = (현재페이지 < 총페이지)

            ' 상단 타이틀: 분류 무관 항상 '학습자료실'
            lblTitle.Text = "학습자료실"

        Catch ex As Exception
            ' The data source is assigned only after every row has been mapped, so a failure
            ' leaves the previous rows on screen and shows "오류" as the page label.
            lblPage.Text = "오류"
            EduMsg.Show("조회 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        Finally
            ' Restores the cursor on both success and failure.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ' ── 비고: 학교 → "…초", 시도 있으면 "학교(시도)" / 시도 없으면 학교만 ──
    Private Function SchoolSido(ByVal school As String, ByVal sido As String) As String
        ' A trailing "초등학교" is shortened to "초" and the city is added in parentheses when present.
        ' For example, "가나초등학교" with "서울" gives "가나초(서울)"; with an empty city it gives "가나초". A
        ' null school becomes "".
        Dim s As String = If(school, "")
        If s.EndsWith("초등학교") Then s = s.Substring(0, s.Length - 4) & "초"
        If sido <> "" Then Return s & "(" & sido & ")"
        Return s
    End Function

    Private Sub ApplyColumnLayout()
        ' Returns immediately when the grid has no columns to style, for example before any data
        ' has been bound.
        If gvFiles.Columns.Count = 0 Then Exit Sub
        ' 표시 열 순서: 순 | 구분 | 문서제목 | 갯수 | 크기 | 참고사항 | 저장일시 | 조회수 | 비고
        SetCol("순", 60, True)
        SetCol("구분", 130, True)
        SetCol("문서제목", 370, False) ' 넓게
        SetCol("갯수", 56, True)
        SetCol("크기", 90, True)
        SetCol("참고사항", 270, False) ' 넓게(긴 설명 수용)
        SetCol("저장일시", 110, True)
        SetCol("조회수", 64, True)
        SetCol("비고", 130, True)

        ' 폴더/시도/학교는 화면에서 숨김(다운로드용으로만 유지)
        For Each hide As String In New String() {"폴더", "시도", "학교"}
            Dim cc = gvFiles.Columns.ColumnByFieldName(hide)
            If cc IsNot Nothing Then cc.Visible = False
        Next

        ' '참고사항'·'문서제목' 셀을 줄바꿈 가능한 memo로 교체
        If _wrapMemo Is Nothing Then
            _wrapMemo = New DevExpress.XtraEditors.Repository.RepositoryItemMemoEdit()
            gridFiles.RepositoryItems.Add(_wrapMemo)
        End If
        Dim wrapCols() As String = {"참고사항", "문서제목"}
        For Each wcn As String In wrapCols
            Dim wc = gvFiles.Columns.ColumnByFieldName(wcn)
            If wc IsNot Nothing Then
                ' The memo editor plus the WordWrap setting let the two long-text columns show on
                ' several lines when RowAutoHeight is on. The actual text is drawn by
                ' gvFiles_CustomDrawCell.
                wc.ColumnEdit = _wrapMemo
                wc.AppearanceCell.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                wc.AppearanceCell.Options.UseTextOptions = True
            End If
        Next

        ' 문서제목 글자색 먹글로 강제
        Dim t = gvFiles.Columns.ColumnByFieldName("문서제목")
        If t IsNot Nothing Then t.AppearanceCell.ForeColor = 먹글
    End Sub

    ''' <summary>
    ''' A field not in the grid is skipped. The caption is the field name itself. Headers are always
    ''' centred; cell text is centred only when center is True.
    ''' </summary>
    Private Sub SetCol(ByVal field As String, ByVal width As Integer, ByVal center As Boolean)
        Dim c = gvFiles.Columns.ColumnByFieldName(field)
        If c Is Nothing Then Exit Sub
        c.Caption = field
        c.Width = width
        c.OptionsColumn.AllowEdit = False
        If center Then
            c.AppearanceCell.TextOptions.HAlignment = HorzAlignment.Center
            c.AppearanceCell.Options.UseTextOptions = True
        End If
        c.AppearanceHeader.TextOptions.HAlignment = HorzAlignment.Center
    End Sub

    Private Sub RefreshCounts()
        Try
            ' One call returns a category-to-count map. Missing keys show 0. The "우리" key feeds
            ' the school button. On any error the captions keep their previous text.
            Dim m As Dictionary(Of String, Integer) = EduFileApi.Get분류별건수(TABLE, AppSettings.gCity, SchoolFull())
            btnGSchool.Text = "우리학교 (" & Num(m, "우리") & ")"
            btnG1.Text = "1학년 (" & Num(m, "1학년") & ")"
            btnG2.Text = "2학년 (" & Num(m, "2학년") & ")"
            btnG3.Text = "3학년 (" & Num(m, "3학년") & ")"
            btnG4.Text = "4학년 (" & Num(m, "4학년") & ")"
            btnG5.Text = "5학년 (" & Num(m, "5학년") & ")"
            btnG6.Text = "6학년 (" & Num(m, "6학년") & ")"
            btnGCommon.Text = "공통 (" & Num(m, "공통") & ")"
            btnGReq.Text = "요청 (" & Num(m, "요청") & ")"
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns 0 for a null map or a missing key, so one absent category never blanks the other
    ''' captions.
    ''' </summary>
    Private Function Num(c As Dictionary(Of String, Integer), k As String) As Integer
        If c IsNot Nothing AndAlso c.ContainsKey(k) Then Return c(k)
        Return 0
    End Function

    ''' <summary>
    ''' Does the reverse of SchoolSido's shortening: "가나" becomes "가나초등학교", a name that already ends
    ''' that way is unchanged, and an empty setting stays empty.
    ''' </summary>
    Private Function SchoolFull() As String
        Dim sc As String = AppSettings.gSchool
        If sc = "" Then Return ""
        Return If(sc.EndsWith("초등학교"), sc, sc & "초등학교")
    End Function

#End Region

#Region "다운로드"

    Private Sub gvFiles_DoubleClick(sender As Object, e As EventArgs) Handles gvFiles.DoubleClick
        ' A negative handle means no data row has focus. The row also needs all three hidden keys,
        ' otherwise the handler exits without a message.
        If gvFiles.FocusedRowHandle < 0 Then Exit Sub
        Dim 폴더 As String = FocVal("폴더")
        Dim 시도 As String = FocVal("시도")
        Dim 학교 As String = FocVal("학교")
        Dim 건수 As String = FocVal("갯수")
        Dim 제목 As String = FocVal("문서제목")

        If 폴더 = "" OrElse 시도 = "" OrElse 학교 = "" Then
            Exit Sub
        End If

        ' '요청' 건: 아직 답신 전이라 내려받을 파일이 없음
        If 건수 = "요청" Then
            EduMsg.Show("'요청' 자료입니다. (자료요청 답신은 다음 단계에서 지원)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' 저장 폴더 선택 — 기본 시작 폴더는 다운로드 폴더
        Dim saveDir As String = ""
        Using fbd As New FolderBrowserDialog()
            fbd.Description = "자료를 받을 폴더를 선택하세요"
            Try
                ' Starts in the profile's Downloads folder if it exists, otherwise on the Desktop.
                ' If the lookup fails, the dialog opens at its default path. Cancelling the dialog
                ' exits without downloading.
                Dim dn As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "\Downloads"
                fbd.SelectedPath = If(System.IO.Directory.Exists(dn), dn, Environment.GetFolderPath(Environment.SpecialFolder.Desktop))
            Catch
            End Try
            If fbd.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            saveDir = fbd.SelectedPath
        End Using

        ' 전송창이 파일별 진행을 보여 주고, '중지'를 누르면 취소
        Dim total As Integer = 0, ok As Integer = 0, 취소됨 As Boolean = False
        Try
            ' total and 취소됨 are filled through ByRef parameters. An exception shows a message and
            ' stops before any result message.
            ok = 진행내려받기(시도, 학교, 폴더, saveDir, total, 취소됨)
        Catch ex As Exception
            EduMsg.Show("다운로드 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Exit Sub
        End Try

        ' Cancellation is checked first, so a stopped run never reports partial counts. After
        ' that: total 0 means nothing to fetch, any success shows a count such as "3/5" and offers
        ' to open the folder, and no success shows the failure message.
        If 취소됨 Then
            EduMsg.Show("내려받기를 취소했습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        If total = 0 Then
            EduMsg.Show("받을 파일이 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
        ElseIf ok > 0 Then
            If EduMsg.Show(ok & "/" & total & "개 파일을 받았습니다. 폴더를 열까요?",
                        "다운로드 완료",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                Try
                    Process.Start("explorer.exe", saveDir)
                Catch
                End Try
            End If
        Else
            EduMsg.Show("다운로드에 실패했습니다 — 잠시 뒤 다시 해 주세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub

    ' 전송창(EduTransferProgressForm)을 띄우고 다운로더를 진행창의 보고/취소
    ' 콜백에 연결한다.
    Private Function 진행내려받기(ByVal 시도 As String, ByVal 학교 As String, ByVal 폴더 As String,
                                ByVal saveDir As String, ByRef total As Integer, ByRef 취소 As Boolean) As Integer
        ' The progress window is shown modelessly, owned by this form. The downloader runs
        ' synchronously on this thread, so Refresh paints the window before the blocking call. The
        ' report lambda forwards each file's name, index, count, received bytes and length. The
        ' cancel function returns the window's stop flag, which is read again afterwards to fill
        ' 취소. Finally closes and disposes the window even when an exception propagates to the
        ' caller.
        Dim f = New EduTransferProgressForm(False) ' False = 내려받기
        Dim ok As Integer = 0
        Try
            f.Show(Me)
            f.Refresh()
            ok = EduFileDownloader.DownloadFolder(시도, 학교, 폴더, saveDir, total,
                Sub(nm, i, n, recv, len) f.보고(nm, i, n, recv, len),
                Function() f.취소됨)
            취소 = f.취소됨
        Finally
            f.Close()
            f.Dispose()
        End Try
        Return ok
    End Function

    ' ── 자동 검증: 환경변수 EASYEDU_230DLTEST 가 설정돼 있으면 해당 제목조각의 '폴더'를
    '    자동 내려받고 결과를 로그로 남김(클릭 없이 확인하기 위한 시험). 평소 무관. ──
    Private Sub 자동내려받기시험(ByVal 제목조각 As String)
        ' Clears a temp folder and sets the search box to the fragment. It then tries each
        ' category in order until one returns rows, and logs each try to dl_test230.log in the
        ' startup folder. Only the first row whose title contains the fragment is downloaded into
        ' the temp folder; the result is appended to the log and the folder is deleted.
        Dim tmp As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "easyedu_dltest")
        Try
            If System.IO.Directory.Exists(tmp) Then System.IO.Directory.Delete(tmp, True)
        Catch
        End Try
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine(DateTime.Now.ToString("HH:mm:ss") & " 시험 시작: " & 제목조각)
        ' 제목으로 검색해 행이 있는 분류를 찾음
        Me.txtSearch.Text = 제목조각
        ' SelectCategory loads synchronously, so RowCount reflects that category's first page
        ' right after the call. Only that first page is searched.
        For Each cat In {"공통", "1학년", "2학년", "3학년", "4학년", "5학년", "6학년", "우리"}
            Me.SelectCategory(cat)
            sb.AppendLine(cat & " → " & gvFiles.RowCount & "행")
            If gvFiles.RowCount > 0 Then Exit For
        Next
        Try
            ' WriteAllText replaces any earlier log; the download result is appended to it later.
            System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "dl_test230.log"), sb.ToString())
        Catch
        End Try
        For i As Integer = 0 To gvFiles.RowCount - 1
            Dim nm As String = Convert.ToString(gvFiles.GetRowCellValue(i, "문서제목"))
            If nm IsNot Nothing AndAlso nm.Contains(제목조각) Then
                gvFiles.FocusedRowHandle = i
                Dim total As Integer = 0, cancel As Boolean = False
                Dim ok As Integer = 진행내려받기(
                    Convert.ToString(gvFiles.GetRowCellValue(i, "시도")),
                    Convert.ToString(gvFiles.GetRowCellValue(i, "학교")),
                    Convert.ToString(gvFiles.GetRowCellValue(i, "폴더")),
                    tmp, total, cancel)
                Try
                    System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "dl_test230.log"),
                        String.Format("{0:HH:mm:ss} {1} → ok {2}/{3} 취소={4} dir={5}", DateTime.Now, nm, ok, total, cancel, tmp))
                Catch
                End Try
                Try
                    If System.IO.Directory.Exists(tmp) Then System.IO.Directory.Delete(tmp, True)
                Catch
                End Try
                Exit For
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns "" for Nothing, DBNull or any exception, so callers can test for "" alone.
    ''' </summary>
    Private Function FocVal(ByVal field As String) As String
        Try
            Dim v = gvFiles.GetFocusedRowCellValue(field)
            If v Is Nothing OrElse v Is DBNull.Value Then Return ""
            Return v.ToString()
        Catch
            Return ""
        End Try
    End Function

#End Region

#Region "Helpers"

    ''' <summary>
    ''' A missing key or a null value yields "", so the mapping code can compare and concatenate
    ''' without null checks.
    ''' </summary>
    Private Function G(r As Dictionary(Of String, String), k As String) As String
        Return If(r IsNot Nothing AndAlso r.ContainsKey(k) AndAlso r(k) IsNot Nothing, r(k), "")
    End Function

    ''' <summary>
    ''' TryParse sets v to 0 on failure, so empty or non-numeric text gives 0.
    ''' </summary>
    Private Function IntOf(s As String) As Integer
        Dim v As Integer = 0
        Integer.TryParse(s, v)
        Return v
    End Function

#End Region


End Class
End Namespace
