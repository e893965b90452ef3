' Shows a library of work materials as a paged grid, filtered by a sidebar category and a search
' keyword, and downloads a row's folder of files on double-click. Load sets up the grid, fills the
' sidebar counts and selects the 교무 category. SelectCategory, the search box and the page buttons
' all lead into LoadPage, which asks EduFileApi for a total and one page of rows, rebuilds a
' DataTable and reapplies the column layout. The fields 현재분류, 현재페이지 and 총페이지 carry the view state
' between these calls. The double-click and the test driven by an environment variable both go
' through 진행내려받기, which runs EduFileDownloader inside a progress window that can be cancelled.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid

Namespace Forms
    ''' <summary>업무자료실 (Work.aspx) — 좌 분류 사이드바 + 그리드.</summary>
    Partial Public Class EduWorkMaterialForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Table name passed to every EduFileApi query and to the upload and request dialogs, so
        ''' all of them work against the same store.
        ''' </summary>
        Private Const TABLE As String = "FileA"

        ''' <summary>
        ''' Shared palette used by the paint handlers, the grid appearance setup, the notice badge
        ''' and the sidebar highlight.
        ''' </summary>
        Private Shared ReadOnly 진남 As Color = Color.FromArgb(29, 78, 134)
        Private Shared ReadOnly 먹글 As Color = Color.FromArgb(28, 41, 55)
        Private Shared ReadOnly 회글 As Color = Color.FromArgb(133, 149, 166)
        Private Shared ReadOnly 머리선 As Color = Color.FromArgb(230, 235, 241)
        Private Shared ReadOnly 행선 As Color = Color.FromArgb(240, 244, 248)
        Private Shared ReadOnly 호버 As Color = Color.FromArgb(249, 251, 253)
        Private Shared ReadOnly 배지바탕 As Color = Color.FromArgb(234, 241, 249)
        Private Shared ReadOnly 유령테 As Color = Color.FromArgb(154, 175, 201)

        ''' <summary>
        ''' Category choices offered by the upload and request dialogs. The sidebar counts also read
        ''' the keys "우리" and "요청", which are not in this list.
        ''' </summary>
        Private Shared ReadOnly 분류옵션() As String = {"인사", "교무", "연구", "인성", "과학", "기타", "행정"}

        ''' <summary>
        ''' View state read by LoadPage. The page number is 1-based, and 총페이지 is never below 1
        ''' because LoadPage clamps it.
        ''' </summary>
        Private 현재분류 As String = "교무"
        Private 현재페이지 As Integer = 1
        Private 총페이지 As Integer = 1

        Public Sub New()
            InitializeComponent()
        End Sub

        ''' <summary>
        ''' SetupGridColumns runs before SelectCategory, so the first LoadPage binds its data to a
        ''' view that already has its appearance set.
        ''' </summary>
        Private Sub EduWorkMaterialForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            SetupGridColumns()
            RefreshCounts()
            SelectCategory("교무")

            btnReg.Enabled = True
            btnReq.Enabled = True

            ' Each listed button is passed with radius 9 to EduMaterialForm.둥글.
            Dim 버튼들() As Button = {btnSearch, btnReq, btnReg, btnEdit, btnDel, btnPrev, btnNext}
            For Each 버튼 As Button In 버튼들
                EduMaterialForm.둥글(버튼, 9)
            Next
        End Sub

        '' 회원230 — 내려받기 전체 왕복 자동 시험: 환경변수 EASYEDU_240DLTEST = 제목 일부.
        '' 단독으로만 의미 — SelectCategory 가 필터와 총건수를 리셋하므로, 로드/초기화 직후
        '' (Shown) 시점에 1회 실행. 결과는 exe폴더/dl_test.log 에 기록.
        Private Sub EduWorkMaterialForm_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
            ' Runs after Load, so a test starts from the default 교무 page with its counts already
            ' filled. Any exception is swallowed so the form still opens normally.
            Try
                Dim 시험문구 = Environment.GetEnvironmentVariable("EASYEDU_240DLTEST")
                If Not String.IsNullOrEmpty(시험문구) Then 자동내려받기시험(시험문구)
                '' 회원230 — 업로드 모의: 환경변수 EASYEDU_UPCAP=1 이면 진행창 대역폭 시경로.
                If Environment.GetEnvironmentVariable("EASYEDU_UPCAP") = "1" Then 올리기진행모의()
            Catch
            End Try
        End Sub

#Region "Paint"
        ''' <summary>
        ''' Draws a one-pixel separator along the bottom edge of the toolbar.
        ''' </summary>
        Private Sub ToolbarPanel_Paint(sender As Object, e As PaintEventArgs) Handles toolbarPanel.Paint
            Using p As New Pen(머리선)
                e.Graphics.DrawLine(p, 0, toolbarPanel.Height - 1, toolbarPanel.Width, toolbarPanel.Height - 1)
            End Using
        End Sub

        ''' <summary>
        ''' Draws a one-pixel separator along the right edge of the sidebar.
        ''' </summary>
        Private Sub SidebarPanel_Paint(sender As Object, e As PaintEventArgs) Handles sidebarPanel.Paint
            Using p As New Pen(머리선)
                e.Graphics.DrawLine(p, sidebarPanel.Width - 1, 0, sidebarPanel.Width - 1, sidebarPanel.Height)
            End Using
        End Sub

        ''' <summary>
        ''' When a button is disabled, its background and centred white text are repainted first. A
        ''' rounded outline is then drawn in every state.
        ''' </summary>
        Private Sub GhostButton_Paint(sender As Object, e As PaintEventArgs) Handles btnReg.Paint, btnReq.Paint, btnEdit.Paint, btnDel.Paint
            Dim btn = DirectCast(sender, Button)
            If Not btn.Enabled Then
                Using bg As New SolidBrush(btn.BackColor)
                    e.Graphics.FillRectangle(bg, btn.ClientRectangle)
                End Using
                TextRenderer.DrawText(e.Graphics, btn.Text, btn.Font, btn.ClientRectangle, Color.White, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter)
            End If
            ' Four 18-pixel corner arcs at 180, 270, 0 and 90 degrees, joined by CloseFigure, make
            ' a rounded rectangle. It is inset 1 pixel on the right and bottom so the pen stays
            ' inside the client area.
            Dim r As Integer = 18
            Using path As New GraphicsPath()
                path.AddArc(0, 0, r, r, 180, 90)
                path.AddArc(btn.Width - r - 1, 0, r, r, 270, 90)
                path.AddArc(btn.Width - r - 1, btn.Height - r - 1, r, r, 0, 90)
                path.AddArc(0, btn.Height - r - 1, r, r, 90, 90)
                path.CloseFigure()
                Using p As New Pen(유령테)
                    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                    e.Graphics.DrawPath(p, path)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Styles only cells of the "구분" column. LoadPage puts the "[공지] " prefix on the title it
        ''' stores there, so those rows get a bold badge look. Errors while styling are ignored so
        ''' painting never fails.
        ''' </summary>
        Private Sub Gv공지배지(sender As Object, e As DevExpress.XtraGrid.Views.Grid.RowCellStyleEventArgs) Handles gvFiles.RowCellStyle
            Try
                If e.Column Is Nothing OrElse e.Column.FieldName <> "구분" Then Return
                Dim 구분값 As String = Convert.ToString(e.CellValue)
                If 구분값.StartsWith("[공지]") Then
                    e.Appearance.BackColor = 배지바탕
                    e.Appearance.ForeColor = 진남
                    e.Appearance.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' One-time view configuration: read-only, single selection, no group panel or vertical
        ''' lines, and 34-pixel rows that may grow because RowAutoHeight is on. The focused,
        ''' hot-tracked and hide-selection rows share the palette so a selected row keeps its look
        ''' when the grid loses focus.
        ''' </summary>
        Private Sub SetupGridColumns()
            gvFiles.OptionsView.ShowGroupPanel = False
            gvFiles.OptionsView.ShowColumnHeaders = True
            gvFiles.OptionsView.ColumnAutoWidth = True
            gvFiles.OptionsBehavior.Editable = False
            gvFiles.OptionsView.EnableAppearanceEvenRow = False
            gvFiles.OptionsSelection.MultiSelect = False
            gvFiles.Appearance.Row.Font = New Font("맑은 고딕", 10.0F)
            gvFiles.RowHeight = 34
            gvFiles.ColumnPanelRowHeight = 34
            gvFiles.OptionsView.RowAutoHeight = True
            gridFiles.LookAndFeel.UseDefaultLookAndFeel = False
            gridFiles.LookAndFeel.Style = DevExpress.LookAndFeel.LookAndFeelStyle.Flat
            gvFiles.Appearance.HeaderPanel.BackColor = Color.White
            gvFiles.Appearance.HeaderPanel.ForeColor = 회글
            gvFiles.Appearance.HeaderPanel.Font = New Font("맑은 고딕", 9.0F)
            gvFiles.Appearance.HeaderPanel.Options.UseBackColor = True
            gvFiles.Appearance.HeaderPanel.Options.UseForeColor = True
            gvFiles.Appearance.Row.ForeColor = 먹글
            gvFiles.Appearance.Row.Options.UseForeColor = True
            gvFiles.Appearance.HorzLine.BackColor = 행선
            gvFiles.Appearance.HorzLine.Options.UseBackColor = True
            gvFiles.OptionsView.ShowVerticalLines = DevExpress.Utils.DefaultBoolean.False
            gvFiles.OptionsSelection.EnableAppearanceHotTrackedRow = DevExpress.Utils.DefaultBoolean.True
            gvFiles.Appearance.HotTrackedRow.BackColor = 호버
            gvFiles.Appearance.HotTrackedRow.ForeColor = 먹글
            gvFiles.Appearance.HotTrackedRow.Options.UseBackColor = True
            gvFiles.Appearance.HotTrackedRow.Options.UseForeColor = True
            gvFiles.Appearance.FocusedRow.BackColor = 배지바탕
            gvFiles.Appearance.FocusedRow.ForeColor = 먹글
            gvFiles.Appearance.FocusedRow.Options.UseBackColor = True
            gvFiles.Appearance.FocusedRow.Options.UseForeColor = True
            gvFiles.OptionsSelection.EnableAppearanceFocusedCell = False
            gvFiles.Appearance.HideSelectionRow.BackColor = 배지바탕
            gvFiles.Appearance.HideSelectionRow.ForeColor = 먹글
            gvFiles.Appearance.HideSelectionRow.Options.UseBackColor = True
            gvFiles.Appearance.HideSelectionRow.Options.UseForeColor = True
        End Sub

#End Region

#Region "사이드바 분류"

        ''' <summary>
        ''' Every category button carries its category key in Tag, so one handler serves all nine
        ''' buttons.
        ''' </summary>
        Private Sub BtnCategory_Click(sender As Object, e As EventArgs) Handles btnGSchool.Click, btnG1.Click, btnG2.Click, btnG3.Click, btnG4.Click, btnG5.Click, btnG6.Click, btnGCommon.Click, btnGReq.Click
            Dim btn As Button = TryCast(sender, Button)
            If btn Is Nothing Then Return
            SelectCategory(CStr(btn.Tag))
        End Sub

        ''' <summary>
        ''' Switches to the learning-material form by opening it with this form's bounds and window
        ''' state, and only then closing this one.
        ''' </summary>
        Private Sub btnWork_Click(sender As Object, e As EventArgs) Handles btnWork.Click
            Try
                Dim f As New EduMaterialForm()
                f.StartPosition = FormStartPosition.Manual
                f.Bounds = Me.Bounds
                f.WindowState = Me.WindowState
                f.Show()
                Me.Close()
            Catch ex As Exception
                EduMsg.Show("학습자료실 전환 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

#End Region

#Region "등록 / 자료요청"

        ''' <summary>
        ''' After a successful upload, the view returns to page 1 and the sidebar counts are
        ''' refreshed so the new item and its category total show up.
        ''' </summary>
        Private Sub btnReg_Click(sender As Object, e As EventArgs) Handles btnReg.Click
            Try
                Using dlg As New EduMaterialUploadForm(TABLE, 분류옵션)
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

        ''' <summary>
        ''' Same refresh as registration: after an accepted request, the view returns to page 1 and
        ''' the counts are reloaded.
        ''' </summary>
        Private Sub btnReq_Click(sender As Object, e As EventArgs) Handles btnReq.Click
            Try
                Using dlg As New EduMaterialRequestForm(TABLE, 분류옵션)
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

#End Region

#Region "조회"

        ''' <summary>
        ''' A new search always starts again from page 1 of the current category.
        ''' </summary>
        Private Sub btnSearch_Click(sender As Object, e As EventArgs) Handles btnSearch.Click
            현재페이지 = 1
            LoadPage()
        End Sub

        ''' <summary>
        ''' Enter acts like the search button. SuppressKeyPress keeps the key from also reaching the
        ''' text box.
        ''' </summary>
        Private Sub txtSearch_KeyDown(sender As Object, e As KeyEventArgs) Handles txtSearch.KeyDown
            If e.KeyCode = Keys.Enter Then
                e.Handled = True
                e.SuppressKeyPress = True
                현재페이지 = 1
                LoadPage()
            End If
        End Sub

        ''' <summary>
        ''' Stays within 1..총페이지. LoadPage also disables these buttons at each end.
        ''' </summary>
        Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
            If 현재페이지 > 1 Then
                현재페이지 -= 1
                LoadPage()
            End If
        End Sub

        Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
            If 현재페이지 < 총페이지 Then
                현재페이지 += 1
                LoadPage()
            End If
        End Sub

        ''' <summary>
        ''' Changing category resets the page but keeps the search text, so the keyword is applied
        ''' across categories.
        ''' </summary>
        Private Sub SelectCategory(cat As String)
            현재분류 = cat
            현재페이지 = 1
            HighlightSidebar(cat)
            LoadPage()
        End Sub

        ''' <summary>
        ''' Highlights the button whose Tag equals cat and resets all the others. btnWork is skipped
        ''' so the form-switch button keeps its own style.
        ''' </summary>
        Private Sub HighlightSidebar(cat As String)
            For Each ctl As Control In sidebarPanel.Controls
                Dim btn As Button = TryCast(ctl, Button)
                If btn Is Nothing OrElse btn Is btnWork Then Continue For
                If CStr(btn.Tag) = cat Then
                    btn.BackColor = 진남
                    btn.ForeColor = Color.White
                    btn.Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                Else
                    btn.BackColor = Color.White
                    btn.ForeColor = Color.FromArgb(74, 91, 110)
                    btn.Font = New Font("맑은 고딕", 10.5F, FontStyle.Regular)
                End If
            Next
        End Sub

#End Region

        ''' <summary>
        ''' Gets the total first to compute the page count, then fetches the current page. The page
        ''' count uses pages of 20: a total of 45 gives Ceiling(2.25) = 3 pages, and 0 gives Max(1,
        ''' 0) = 1. A 현재페이지 beyond the new count is pulled back before the row fetch.
        ''' </summary>
        Private Sub LoadPage()
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim keyword As String = txtSearch.Text.Trim()
                Dim total As Integer = EduFileApi.Get총건수(TABLE, 현재분류, keyword, AppSettings.gCity, SchoolFull())
                총페이지 = Math.Max(1, CInt(Math.Ceiling(total / 20.0)))
                If 현재페이지 > 총페이지 Then 현재페이지 = 총페이지

                Dim rows = EduFileApi.Get자료목록(TABLE, 현재분류, keyword, 현재페이지, AppSettings.gCity, SchoolFull())

                ' The table is rebuilt on every load. 폴더, 시도 and 학교 are hidden columns that the
                ' double-click download reads back from the focused row.
                Dim dt As New DataTable()
                dt.Columns.Add("순", GetType(Integer))
                dt.Columns.Add("구분", GetType(String))
                dt.Columns.Add("문서제목", GetType(String))
                dt.Columns.Add("갯수", GetType(String))
                dt.Columns.Add("크기", GetType(String))
                dt.Columns.Add("참고사항", GetType(String))
                dt.Columns.Add("저장일시", GetType(String))
                dt.Columns.Add("조회수", GetType(String))
                dt.Columns.Add("비고", GetType(String))
                dt.Columns.Add("폴더", GetType(String))
                dt.Columns.Add("시도", GetType(String))
                dt.Columns.Add("학교", GetType(String))

                ' Column mapping: ID becomes 순, F2 goes into 구분 (prefixed "[공지] " when F15 is
                ' "공지"), F3 into 문서제목, F5 into 갯수, F7 into 크기, F12 into 참고사항, F13 into 저장일시, F14
                ' into 조회수, F10 with F9 into 비고, and F4, F9 and F10 into the hidden 폴더, 시도 and 학교.
                For Each r In rows
                    Dim title As String = G(r, "F2")
                    If G(r, "F15") = "공지" Then title = "[공지] " & title
                    dt.Rows.Add(IntOf(G(r, "ID")), title, G(r, "F3"), G(r, "F5"), G(r, "F7"), G(r, "F12"), G(r, "F13"), G(r, "F14"), SchoolSido(G(r, "F10"), G(r, "F9")), G(r, "F4"), G(r, "F9"), G(r, "F10"))
                Next

                ' Assigning a new DataSource recreates the columns, so the layout has to be
                ' reapplied after every bind.
                gridFiles.DataSource = dt
                ApplyColumnLayout()

                lblPage.Text = 현재페이지 & " / " & 총페이지
                btnPrev.Enabled = 현재페이지 > 1
                btnNext.Enabled = 현재페이지 < 총페이지
                lblTitle.Text = "업무자료실"
            Catch ex As Exception
                lblPage.Text = "오류"
                EduMsg.Show("조회 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>
        ''' Shortens an elementary-school name and appends the region. For example, "가나초등학교" with
        ''' "경기" gives "가나초(경기)". A Nothing school becomes "", and an empty region adds nothing.
        ''' </summary>
        Private Function SchoolSido(school As String, sido As String) As String
            Dim s = If(school, "")
            If s.EndsWith("초등학교") Then s = s.Substring(0, s.Length - 4) & "초"
            If sido <> "" Then Return s & "(" & sido & ")"
            Return s
        End Function

        ''' <summary>
        ''' Returns early when nothing is bound, since every column lookup would find nothing.
        ''' </summary>
        Private Sub ApplyColumnLayout()
            If gvFiles.Columns.Count = 0 Then Return
            SetCol("순", 60, True)
            SetCol("구분", 90, True)
            SetCol("문서제목", 380, False)
            SetCol("갯수", 56, True)
            SetCol("크기", 90, True)
            SetCol("참고사항", 300, False)
            SetCol("저장일시", 110, True)
            SetCol("조회수", 64, True)
            SetCol("비고", 130, True)
            For Each 숨김 In {"폴더", "시도", "학교"}
                Dim col As DevExpress.XtraGrid.Columns.GridColumn = gvFiles.Columns.ColumnByFieldName(숨김)
                If col IsNot Nothing Then col.Visible = False
            Next

            '' 회원230 — 0416 방식: 문서제목·참고사항 칸 자동 줄바꿈(글자 안 잘림).
            '' gvFiles_CustomDrawCell 에서 WordWrap 적용 + 셀 너비에 맞춰
            '' 줄바꿈, 드로잉(Handled)으로 그려 말줄임을 막는다.
            If _wrapMemo Is Nothing Then
                ' The memo repository item is created and registered once, then reused by every
                ' later layout pass.
                _wrapMemo = New RepositoryItemMemoEdit()
                gridFiles.RepositoryItems.Add(_wrapMemo)
            End If
            ' Both long-text columns get the memo editor and word wrap so their text wraps within
            ' the auto-height rows.
            For Each wfld As String In {"참고사항", "문서제목"}
                Dim wcol As DevExpress.XtraGrid.Columns.GridColumn = gvFiles.Columns.ColumnByFieldName(wfld)
                If wcol IsNot Nothing Then
                    wcol.ColumnEdit = _wrapMemo
                    wcol.AppearanceCell.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                    wcol.AppearanceCell.Options.UseTextOptions = True
                End If
            Next

            Dim titleCol As DevExpress.XtraGrid.Columns.GridColumn = gvFiles.Columns.ColumnByFieldName("문서제목")
            If titleCol IsNot Nothing Then titleCol.AppearanceCell.ForeColor = 먹글
        End Sub

        '' 회원230 — 0416 방식: 참고사항·문서제목 셀을 직접 그려 정확한 너비 줄바꿈.
        Private _wrapMemo As RepositoryItemMemoEdit = Nothing
        ''' <summary>
        ''' Takes over painting of the two wrapped columns. It fills the background, shrinks the
        ''' bounds by 4 pixels horizontally and 1 pixel vertically for padding, draws wrapped,
        ''' vertically centred text, and sets Handled so the default ellipsis drawing does not run.
        ''' </summary>
        Private Sub gvFiles_CustomDrawCell(sender As Object, e As RowCellCustomDrawEventArgs) Handles gvFiles.CustomDrawCell
            Try
                If e.Column Is Nothing Then Return
                If e.Column.FieldName <> "참고사항" AndAlso e.Column.FieldName <> "문서제목" Then Return
                e.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
                e.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
                e.Appearance.Options.UseTextOptions = True
                e.Appearance.FillRectangle(e.Cache, e.Bounds)
                Dim r As Rectangle = e.Bounds
                r.Inflate(-4, -1)
                e.Appearance.DrawString(e.Cache, If(e.DisplayText, ""), r)
                e.Handled = True
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Sets the header caption to the field name itself, and always centres the header. Only
        ''' columns flagged center get centred cell text.
        ''' </summary>
        Private Sub SetCol(fld As String, width As Integer, center As Boolean)
            Dim col As DevExpress.XtraGrid.Columns.GridColumn = gvFiles.Columns.ColumnByFieldName(fld)
            If col Is Nothing Then Return
            col.Caption = fld
            col.Width = width
            col.OptionsColumn.AllowEdit = False
            If center Then
                col.AppearanceCell.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                col.AppearanceCell.Options.UseTextOptions = True
            End If
            col.AppearanceHeader.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        End Sub

        ''' <summary>
        ''' Fills each sidebar label with its count. Keys missing from the result show 0 through
        ''' Num. If the call throws, the labels keep their previous text.
        ''' </summary>
        Private Sub RefreshCounts()
            Try
                Dim cnt = EduFileApi.Get업무분류별건수(AppSettings.gCity, SchoolFull())
                btnGSchool.Text = "우리학교 (" & Num(cnt, "우리") & ")"
                btnG1.Text = "인사 (" & Num(cnt, "인사") & ")"
                btnG2.Text = "교무 (" & Num(cnt, "교무") & ")"
                btnG3.Text = "연구 (" & Num(cnt, "연구") & ")"
                btnG4.Text = "인성 (" & Num(cnt, "인성") & ")"
                btnG5.Text = "과학 (" & Num(cnt, "과학") & ")"
                btnG6.Text = "기타 (" & Num(cnt, "기타") & ")"
                btnGCommon.Text = "행정 (" & Num(cnt, "행정") & ")"
                btnGReq.Text = "요청 (" & Num(cnt, "요청") & ")"
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' A Nothing dictionary or an absent key both give 0.
        ''' </summary>
        Private Function Num(c As Dictionary(Of String, Integer), k As String) As Integer
            If c IsNot Nothing AndAlso c.ContainsKey(k) Then Return c(k)
            Return 0
        End Function

        ''' <summary>
        ''' Adds the full "초등학교" suffix to the configured school name: "가나" gives "가나초등학교", a name
        ''' already ending in the suffix is unchanged, and an empty setting stays "".
        ''' </summary>
        Private Function SchoolFull() As String
            Dim s = AppSettings.gSchool
            If s = "" Then Return ""
            Return If(s.EndsWith("초등학교"), s, s & "초등학교")
        End Function

#Region "더블클릭 → 폴더 단위로 내려받기 (회원208)"

        ''' <summary>행 더블클릭 → 조건에 맞는 모든 파일을 선택 폴더에 내려받기.
        ''' Php: 업무자료실 문서제목 클릭 = 폴더(ds_folda)로 일괄 내려받기.</summary>
        Private Sub gvFiles_DoubleClick(sender As Object, e As EventArgs) Handles gvFiles.DoubleClick
            ' A negative handle means no data row is focused, so nothing happens.
            If gvFiles.FocusedRowHandle < 0 Then Return

            Dim 폴더 As String = FocVal("폴더")
            Dim 시도 As String = FocVal("시도")
            Dim 학교 As String = FocVal("학교")
            Dim 갯수 As String = FocVal("갯수")
            Dim 제목 As String = FocVal("문서제목")

            '' Php: 폴더/시도/학교 가 비면 다운로드 없음.
            If 폴더 = "" OrElse 시도 = "" OrElse 학교 = "" Then Return

            '' Php: 요청 자료는 다운로드 X (답신은 다음 단계).
            If 갯수 = "요청" Then
                EduMsg.Show("'요청' 자료입니다. (자료요청 답신은 다음 단계에서 지원)", "안내", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return
            End If

            ' The folder picker starts in the user's Downloads folder when it exists, or on the
            ' Desktop otherwise. Cancelling the picker ends the handler before any transfer
            ' starts.
            Dim saveDir As String = ""
            Using fbd As New FolderBrowserDialog()
                fbd.Description = "자료를 받을 폴더를 선택하세요"
                Try
                    Dim ddir = System.Environment.GetFolderPath(System.Environment.SpecialFolder.UserProfile) & "\Downloads"
                    fbd.SelectedPath = If(System.IO.Directory.Exists(ddir), ddir, System.Environment.GetFolderPath(System.Environment.SpecialFolder.Desktop))
                Catch
                End Try
                If fbd.ShowDialog(Me) <> DialogResult.OK Then Return
                saveDir = fbd.SelectedPath
            End Using

            '' 진행창(취소 가능) 안에서 파일별 다운로드. 250MB+ 대비 취소/진행 의무.
            Dim total As Integer = 0
            Dim ok As Integer = 0
            Dim 취소됨 As Boolean = False
            ' total is filled by reference with the number of files found. ok is the number
            ' actually saved.
            Try
                ok = 진행내려받기(시도, 학교, 폴더, saveDir, total, 취소됨)
            Catch ex As Exception
                EduMsg.Show("다운로드 오류: " & ex.Message, "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                Return
            End Try

            If 취소됨 Then
                EduMsg.Show("내려받기를 취소했습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                Return
            End If

            ' Three outcomes: no files at all, at least one file saved (with an offer to open the
            ' folder), or files found but none saved.
            If total = 0 Then
                EduMsg.Show("받을 파일이 없습니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            ElseIf ok > 0 Then
                If EduMsg.Show(ok & "/" & total & "개 파일을 받았습니다. 폴더를 열까요?", "다운로드 완료", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = DialogResult.Yes Then
                    Try : Process.Start("explorer.exe", saveDir) : Catch : End Try
                End If
            Else
                EduMsg.Show("다운로드에 실패했습니다 — 잠시 뒤 다시 해 주세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        End Sub

        ''' <summary>진행창을 띄우고 폴더 내려받기를 실행한다 (취소 가능).</summary>
        Private Function 진행내려받기(시도 As String, 학교 As String, 폴더 As String, saveDir As String, ByRef total As Integer, ByRef 취소 As Boolean) As Integer
            ' The progress window is modeless so the download can run while it repaints and reads
            ' its cancel flag. The Finally block always closes and disposes it. An exception from
            ' the download still propagates to the caller, and in that case 취소 is left unchanged.
            Dim 진행창 As New EduTransferProgressForm(False)
            Dim ok As Integer = 0
            Try
                진행창.Show(Me)
                진행창.Refresh()
                ' The progress callback forwards the name, the index, the count and the received
                ' and total bytes to the window. The cancel function is polled so the downloader
                ' can stop once the user cancels.
                ok = EduFileDownloader.DownloadFolder(시도, 학교, 폴더, saveDir, total,
                    Sub(nm, i, n, recv, len) 진행창.보고(nm, i, n, recv, len),
                    Function() 진행창.취소됨)
                취소 = 진행창.취소됨
            Finally
                진행창.Close()
                진행창.Dispose()
            End Try
            Return ok
        End Function

        ''' <summary>회원240 검증용 — 제목에 시험문구가 포함된 첫 행을 실제 더블클릭과
        ''' 동일 경로(진행창→다운로드)로 임시폴더에 내려받고, 결과를 exe폴더/dl_test.log 에
        ''' 기록한 뒤 임시폴더를 지운다. 그리드 포커스는 직접 설정.</summary>
        Private Sub 자동내려받기시험(제목조각 As String)
            ' The temp folder is cleared before the run and again after it, so each test starts
            ' empty.
            Dim 임시폴더 = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "easyedu_dltest")
            Try
                If System.IO.Directory.Exists(임시폴더) Then System.IO.Directory.Delete(임시폴더, True)
            Catch
            End Try
            txtSearch.Text = 제목조각
            ' Tries each category in turn with the keyword kept, and stops at the first one whose
            ' page has any rows. If none matches, the loops below find nothing and no log is
            ' written.
            For Each cat In {"교무", "인사", "연구", "인성", "과학", "기타", "행정", "우리"}
                SelectCategory(cat) ' 분류 필터 + 검색어 유지 → LoadPage
                If gvFiles.RowCount > 0 Then Exit For
            Next
            ' The row index is used directly as the row handle. Only the first row whose 문서제목
            ' contains the fragment is downloaded.
            For i As Integer = 0 To gvFiles.RowCount - 1
                Dim t As String = Convert.ToString(gvFiles.GetRowCellValue(i, "문서제목"))
                If t IsNot Nothing AndAlso t.Contains(제목조각) Then
                    gvFiles.FocusedRowHandle = i
                    '' 이벤트 경유(gvFiles_DoubleClick)는 FolderBrowserDialog 가 막으므로,
                    '' 대화상자 없는 동일 코어(진행창→다운로드)를 직접 호출.
                    Dim total As Integer = 0
                    Dim 취소 As Boolean = False
                    Dim ok As Integer = 진행내려받기(Convert.ToString(gvFiles.GetRowCellValue(i, "시도")),
                        Convert.ToString(gvFiles.GetRowCellValue(i, "학교")),
                        Convert.ToString(gvFiles.GetRowCellValue(i, "폴더")),
                        임시폴더, total, 취소)
                    ' The log is overwritten on each run and records the time, title, ok/total,
                    ' the cancel flag and the target folder. Write errors are ignored.
                    Try
                        System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "dl_test.log"),
                            String.Format("{0:HH:mm:ss} {1} → ok {2}/{3} 취소={4} dir={5}", DateTime.Now, t, ok, total, 취소, 임시폴더))
                    Catch
                    End Try
                    Try
                        If System.IO.Directory.Exists(임시폴더) Then System.IO.Directory.Delete(임시폴더, True)
                    Catch
                    End Try
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>회원230 모의 — 진행창 UI 만 시경로(대역폭)로 구동.
        ''' 실제 업로드 API는 호출하지 않는다.</summary>
        Private Sub 올리기진행모의()
            ' The first loop reports 62 steps of i/100 of the byte total, 40 ms apart, so the bar
            ' stops at 62 percent. The second loop then holds the window open for 60 × 100 ms.
            Dim 진행창 As New EduTransferProgressForm(True)
            Try
                진행창.Show(Me)
                Dim 전체바이트 As Long = 56623104L
                For i As Integer = 1 To 62
                    진행창.보고("2026 교무 업무 양식 모음.zip", 2, 3, CLng(전체바이트 * i / 100), 전체바이트)
                    System.Threading.Thread.Sleep(40)
                    ' DoEvents lets the window repaint between the blocking sleeps, since this
                    ' runs on the UI thread.
                    Application.DoEvents()
                Next
                For k As Integer = 1 To 60
                    System.Threading.Thread.Sleep(100)
                    Application.DoEvents()
                Next
            Finally
                진행창.Close()
                진행창.Dispose()
            End Try
        End Sub

        ''' <summary>
        ''' Returns "" for Nothing, DBNull or any lookup error, so callers only ever test for the
        ''' empty string.
        ''' </summary>
        Private Function FocVal(field As String) As String
            Try
                Dim v = gvFiles.GetFocusedRowCellValue(field)
                If v Is Nothing OrElse v Is DBNull.Value Then Return ""
                Return v.ToString()
            Catch
                Return ""
            End Try
        End Function

#End Region

#Region "Dictionary / Parse helpers"

        ''' <summary>
        ''' Missing keys, Nothing values and a Nothing row all give "". This keeps the row-building
        ''' code free of null checks.
        ''' </summary>
        Private Function G(r As Dictionary(Of String, String), k As String) As String
            If r IsNot Nothing AndAlso r.ContainsKey(k) AndAlso r(k) IsNot Nothing Then Return r(k)
            Return ""
        End Function

        ''' <summary>
        ''' Unparseable text gives 0: "12" becomes 12, while "" and "abc" both become 0.
        ''' </summary>
        Private Function IntOf(s As String) As Integer
            Dim v As Integer = 0
            Integer.TryParse(s, v)
            Return v
        End Function

#End Region

    End Class
End Namespace
