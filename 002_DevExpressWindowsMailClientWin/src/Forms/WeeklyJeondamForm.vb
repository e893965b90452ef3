' A weekly lesson-plan form for a jeondam teacher, shown as a spreadsheet grid. The constructor
' reads the year, semester and teacher from AppSettings and opens the database if it has no path
' yet. It then builds the grade-class buttons and the grid, wires every event handler and builds
' the right-click menu. Last, it picks a starting grade-class, then loads week ranges, finds the
' current week and loads that week's data, in that order. The context-menu handlers here act on
' the active sheet of fpSpread1, either its active cell or its current selections.
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.XtraScheduler.Outlook

Namespace Forms
    Partial Public Class WeeklyJeondamForm
        Inherits EduXtraForm

        '=================================================================
        ' 필드 (part1)
        '=================================================================
        Private tyear As String = AppSettings.gYear
        ''' <summary>
        ''' Default semester label; the constructor replaces it with AppSettings.gHakki whenever
        ''' that setting is non-empty.
        ''' </summary>
        Private hakki As String = "1학기"

        ''' <summary>
        ''' Week navigation state: the current week starts at 1, and 40 is held as the highest week
        ''' number.
        ''' </summary>
        Private currentWeek As Integer = 1
        Private maxWeek As Integer = 40

        Private ReadOnly repo As New WeeklyPlanRepository()
        ''' <summary>
        ''' Both stay Nothing until week ranges and week data are loaded from the database.
        ''' </summary>
        Private weekRanges As List(Of WeekRange) = Nothing
        Private currentData As WeeklyPlanData = Nothing

        ''' <summary>
        ''' Filled by CreateGradeClassSelector; each button's Tag is read as "grade-ban" text, for
        ''' example "3-2".
        ''' </summary>
        Private gradeClassButtons As New List(Of Button)()
        Private selectedGradeClass As String = ""
        ''' <summary>
        ''' Grade 3, class 1 are only fallbacks; the constructor overwrites them from the chosen
        ''' button's tag when that tag splits into exactly two parts.
        ''' </summary>
        Private selectedGrade As Integer = 3
        Private selectedBan As Integer = 1

        ''' <summary>
        ''' Flag set while a cell is being saved.
        ''' </summary>
        Private isSavingCell As Boolean = False
        Private jeondamTeacherName As String = ""
        Private _noMyYearPlan As Boolean = False
        Private _pickedSavedClass As Boolean = False

        ' 준비물·비고 다음주 이월 (컨텍스트 메뉴 토글) — 기본 ON
        Private carryMaterialOn As Boolean = True
        ' 결재란 — 기본 ON
        Private approvalOn As Boolean = True

        ''' <summary>
        ''' Stays Nothing until it is filled.
        ''' </summary>
        Private carryCache As Dictionary(Of Integer, String()) = Nothing

        ' 우클릭 메뉴 토글 항목 참조
        Private miCarry As ToolStripMenuItem = Nothing
        Private miApproval As ToolStripMenuItem = Nothing

        Private ReadOnly jeondamSubjectSet As New HashSet(Of String)()

        ''' <summary>
        ''' Each day block has 8 periods, and the sheet starts with 2 header rows. The double-click
        ''' handler ignores rows below 2 for the same reason.
        ''' </summary>
        Private Const PERIODS_PER_DAY As Integer = 8
        Private Const HEADER_ROWS As Integer = 2
        ''' <summary>
        ''' Five weekday labels, Monday to Friday, in the same order as the dayColors array built in
        ''' the constructor.
        ''' </summary>
        Private ReadOnly dayNames() As String = {"월", "화", "수", "목", "금"}

        ''' <summary>
        ''' Fixed column indices of the grid; the double-click and move-button handlers compare
        ''' against these, so columns must stay in this order.
        ''' </summary>
        Private Const COL_DAY As Integer = 0
        Private Const COL_CLASS As Integer = 1
        Private Const COL_MOVE_LEFT As Integer = 2
        Private Const COL_MOVE_RIGHT As Integer = 3
        Private Const COL_SUBJECT As Integer = 4
        Private Const COL_PAGE As Integer = 5
        Private Const COL_CONTENT As Integer = 6
        Private Const COL_CHASI As Integer = 7
        Private Const COL_MATERIAL As Integer = 8
        Private Const COL_REF As Integer = 9

        Private Const JEONDAM_FOOTER_ROWS As Integer = 6

        ''' <summary>
        ''' Day tints are listed Monday to Friday and are copied into dayColors in that order.
        ''' </summary>
        Private ReadOnly clrAccent As Color = EasyEduColors.HeaderBg
        Private ReadOnly clrPanelBg As Color = Color.FromArgb(240, 240, 240)
        Private ReadOnly clrGridGray As Color = Color.FromArgb(245, 248, 252)
        Private ReadOnly clrDayHeader As Color = Color.FromArgb(235, 244, 254)
        Private ReadOnly clrDayMon As Color = Color.FromArgb(235, 243, 252)
        Private ReadOnly clrDayTue As Color = Color.FromArgb(250, 243, 235)
        Private ReadOnly clrDayWed As Color = Color.FromArgb(237, 248, 242)
        Private ReadOnly clrDayThu As Color = Color.FromArgb(242, 240, 250)
        Private ReadOnly clrDayFri As Color = Color.FromArgb(248, 240, 240)
        Private ReadOnly clrJeondam As Color = Color.FromArgb(255, 228, 226)
        Private ReadOnly clrTitle As Color = Color.FromArgb(50, 50, 80)

        ''' <summary>
        ''' The form creates and keeps these fonts for its grid and title drawing.
        ''' </summary>
        Private ReadOnly fontTitle As New Font("맑은 고딕", 12, FontStyle.Bold)
        Private ReadOnly fontHeader As New Font("맑은 고딕", 9.5, FontStyle.Bold)
        Private ReadOnly fontDay As New Font("맑은 고딕", 10, FontStyle.Bold)
        Private ReadOnly fontData As New Font("맑은 고딕", 10)
        Private ReadOnly fontJeondam As New Font("맑은 고딕", 10, FontStyle.Bold)

        Private suppressWeekCombo As Boolean = False

        ''' <summary>
        ''' Registry subkey path for this form's stored settings.
        ''' </summary>
        Private Const REG_KEY_JEONDAM As String = "Software\MibeVia\EasyeduTogether\WeeklyJeondam"

        ''' <summary>
        ''' Curriculum rows cached by a string key.
        ''' </summary>
        Private ReadOnly curriculumCache As New Dictionary(Of String, List(Of CurriculumRow))()
        ''' <summary>
        ''' Tick count and key of the last move action, kept between calls.
        ''' </summary>
        Private lastMoveTick As Integer = 0
        Private lastMoveKey As String = ""

        ''' <summary>
        ''' Each day block keeps at least 4 rows.
        ''' </summary>
        Private Const MIN_DAY_ROWS As Integer = 4

        Private highlightGrade As Integer = 0
        Private highlightBan As Integer = 0

        ''' <summary>
        ''' Cell and subject lookups keyed by string.
        ''' </summary>
        Private ReadOnly yearOriginCells As New Dictionary(Of String, String)()
        Private ReadOnly mySubjects As New HashSet(Of String)()
        Private ReadOnly hangsaSlots As New HashSet(Of String)()

        Private components As System.ComponentModel.IContainer = Nothing

        '=================================================================
        ' 컨트롤
        '=================================================================
        Friend WithEvents headerPanel As System.Windows.Forms.Panel
        Friend WithEvents headerLabel As System.Windows.Forms.Label
        Friend WithEvents btnSiganpyo As System.Windows.Forms.Button
        Friend WithEvents btnPrevWeek As System.Windows.Forms.Button
        Friend WithEvents btnNextWeek As System.Windows.Forms.Button
        Friend WithEvents cmbWeekJump As DevExpress.XtraEditors.ComboBoxEdit
        Friend WithEvents lblWeekInfo As System.Windows.Forms.Label
        Friend WithEvents btnRefresh As System.Windows.Forms.Button
        Friend WithEvents btnPrint As System.Windows.Forms.Button
        Friend WithEvents btnHwpCircle As System.Windows.Forms.Button
        Friend WithEvents btnWebCircle As System.Windows.Forms.Button
        Friend WithEvents btnHome As System.Windows.Forms.Button
        Friend WithEvents infoPanel As System.Windows.Forms.Panel
        Friend WithEvents lblDateInfo As System.Windows.Forms.Label
        Friend WithEvents footerPanel As System.Windows.Forms.Panel
        Friend WithEvents footerLabel As System.Windows.Forms.Label
        Friend WithEvents fpHelper As FarPoint.Win.Spread.FpSpread

        ''' <summary>
        ''' Maps a one-letter subject abbreviation to a pair of full subject name and numeric code
        ''' string. For example, "수" gives {"수학", "751"}; "행" is the only entry whose code is "0".
        ''' </summary>
        Private Shared ReadOnly subjectMap As New Dictionary(Of String, String())() From {
            {"국", {"국어", "601"}},
            {"사", {"사회", "651"}},
            {"도", {"도덕", "701"}},
            {"수", {"수학", "751"}},
            {"과", {"과학", "801"}},
            {"실", {"실과", "851"}},
            {"체", {"체육", "901"}},
            {"음", {"음악", "951"}},
            {"미", {"미술", "1001"}},
            {"영", {"영어", "1051"}},
            {"창", {"창체", "1101"}},
            {"종", {"종합", "1851"}},
            {"슬", {"슬기", "1701"}},
            {"바", {"바른생활", "1651"}},
            {"즐", {"즐거운생활", "1751"}},
            {"행", {"행사", "0"}}
            }

        ''' <summary>
        ''' True only when a teacher name is set and the stored jeondam teacher string is longer
        ''' than 20 characters. An empty name returns False before any database call, and any
        ''' exception also yields False.
        ''' </summary>
        Private Function HasMyYearPlan(g As Integer, b As Integer) As Boolean
            Try
                If jeondamTeacherName = "" Then Return False
                Dim j = EasyEduDb.GetJeondamTeacher(jeondamTeacherName, hakki, tyear)
                Return j IsNot Nothing AndAlso j.Length > 20
            Catch
                Return False
            End Try
        End Function

        '=================================================================
        ' 생성자
        '=================================================================
        Public Sub New()
            ' InitializeComponent must run first, so the designer controls exist before they are
            ' styled, bound and given handlers below.
            MyBase.New()
            InitializeComponent()

            ' 액션 버튼 색 통일 + 콤보 rounder
            ' 탐색(시간표/주이동/새로고침/홈): 네이비 / 출력(인쇄): 골드
            Dim navy = Color.FromArgb(28, 102, 164)
            ' Navigation buttons share the navy colour, while the print button gets the gold
            ' colour.
            EasyEduDesign.ApplyPremiumButton(btnSiganpyo, navy, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnPrevWeek, navy, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnNextWeek, navy, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnRefresh, navy, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnPrint, EasyEduColors.BtnGold, 9, Nothing)
            EasyEduDesign.ApplyPremiumButton(btnHome, navy, 9, Nothing)
            ' Fixed bounds for the week combo, applied before rounding its corners.
            cmbWeekJump.SetBounds(652, 14, 236, 34)
            RoundUI.ApplyRound(cmbWeekJump, 8)

            ' Built here rather than at the field, from the per-day colour fields, Monday first.
            dayColors = New Color() {clrDayMon, clrDayTue, clrDayWed, clrDayThu, clrDayFri}
            tyear = AppSettings.gYear
            hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
            basePath = AppSettings.GetBasePath()
            ' Coalesces a Nothing teacher setting to "", so later comparisons with "" work.
            jeondamTeacherName = If(AppSettings.gTeacher, "")
            LoadTeacherSubjects()

            Try
                ' The database is initialised only when no path is set yet. A failure is reported
                ' to the user, and the form still opens with empty lookups.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)
            Catch ex As Exception
                ' The error text includes the exception message.
                Utils.EduMsg.Show("데이터베이스를 열 수 없습니다: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            ' The grid is built once for the default selection. It is rebuilt after the starting
            ' grade-class is chosen further down.
            CreateGradeClassSelector()
            BuildGrid()

            AddHandler btnPrevWeek.Click, AddressOf OnPrevWeekClick
            AddHandler btnNextWeek.Click, AddressOf OnNextWeekClick
            AddHandler cmbWeekJump.SelectedIndexChanged, AddressOf OnWeekJumpChanged
            AddHandler btnRefresh.Click, AddressOf OnRefreshClick
            AddHandler btnHome.Click, AddressOf OnCloseClick
            AddHandler btnSiganpyo.Click, AddressOf OnYearTimetableClick
            AddHandler btnPrint.Click, AddressOf OnPrintClick

            ' 한글변환 + 웹용 출력 버튼 런타임 초기화
            Try
                ' Any exception in this block is swallowed, so a failure here leaves the round
                ' buttons partly set up without stopping the form from opening.
                EasyEduDesign.ApplyCircleButton(btnHwpCircle, "출력", Nothing)
                AddHandler btnHwpCircle.Click, AddressOf OnHwpExportClick

                ' WEB 출력 버튼 (임시 숨김)
                btnWebCircle.Visible = False
                EasyEduDesign.ApplyCircleButton(btnWebCircle, "WEB" & vbCrLf & "출력", Nothing)
                btnWebCircle.ForeColor = Color.FromArgb(0, 130, 80)
                btnWebCircle.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
                RemoveHandler btnWebCircle.MouseEnter, Nothing
                AddHandler btnWebCircle.MouseEnter, AddressOf OnWebCircleEnter
                AddHandler btnWebCircle.MouseLeave, AddressOf OnWebCircleLeave
                ' Places the web button 10 pixels to the right of the HWP button, aligned to its
                ' top.
                btnWebCircle.Location = New Point(btnHwpCircle.Right + 10, btnHwpCircle.Top)
                AddHandler btnWebCircle.Click, AddressOf OnWebPageExportClick
            Catch : End Try

            ' 더블클릭 이벤트 등록
            AddHandler fpSpread1.CellDoubleClick,
                Sub(sender, e)
                    ' Rows 0 and 1 are header rows, so double-clicks there do nothing.
                    If e.Row < 2 Then Return
                    ' 페이지/내용/차시 컬럼 더블클릭 시 교육과정편집 다이얼로그 오픈
                    If Not (e.Column <> COL_CONTENT AndAlso e.Column <> COL_CHASI) OrElse e.Column = COL_PAGE Then
                        OnContextEduEdit(Nothing, EventArgs.Empty)
                    End If
                End Sub
            ' A failure while restoring the saved window position is ignored, and the designer
            ' bounds stay.
            Try : RestoreFormBounds() : Catch : End Try

            AddHandler Me.FormClosing, AddressOf OnFormClosingSave

            ' A local menu captured by the MouseDown lambda below, not assigned as the grid's
            ' ContextMenuStrip property.
            Dim cms As New ContextMenuStrip()
            cms.Items.Add("잘라내기", Nothing, AddressOf OnContextCut)
            cms.Items.Add("복사", Nothing, AddressOf OnContextCopy)
            cms.Items.Add("붙여넣기", Nothing, AddressOf OnContextPaste)
            cms.Items.Add(New ToolStripSeparator())
            cms.Items.Add("왼쪽 정렬", Nothing, AddressOf OnContextAlignLeft)
            cms.Items.Add("가운데 정렬", Nothing, AddressOf OnContextAlignCenter)
            cms.Items.Add("오른쪽 정렬", Nothing, AddressOf OnContextAlignRight)
            cms.Items.Add("글자꾸미기...", Nothing, AddressOf OnContextFont)
            cms.Items.Add(New ToolStripSeparator())
            cms.Items.Add("전담 교육과정편집", Nothing, AddressOf OnContextEduEdit)
            cms.Items.Add("이 칸만 되돌리기(연간 원본으로)", Nothing, AddressOf OnContextResetCellProgress)
            cms.Items.Add("이 주 진도 되돌리기(연간 원본으로)", Nothing, AddressOf OnContextResetWeekProgress)
            ' 이 학반 전체(학기 전체) 되돌리기
            cms.Items.Add("이 학반 전체 되돌리기(학기 전체)", Nothing, AddressOf OnContextResetAllProgress)
            cms.Items.Add(New ToolStripSeparator())
            ' 준비물·비고 다음주 이월 토글
            carryMaterialOn = GetRegFlag("CarryMaterial", True)
            miCarry = New ToolStripMenuItem("준비물·비고 다음 주 이월", Nothing, AddressOf OnContextToggleCarry)
            miCarry.Checked = carryMaterialOn
            ' With CheckOnClick off, a click does not flip the check mark by itself; it changes
            ' only when code sets Checked.
            miCarry.CheckOnClick = False
            cms.Items.Add(miCarry)
            ' 결재란 토글
            approvalOn = GetRegFlag("Approval", True)
            miApproval = New ToolStripMenuItem("결재란 넣기/빼기", Nothing, AddressOf OnContextToggleApproval)
            miApproval.Checked = approvalOn
            miApproval.CheckOnClick = False
            cms.Items.Add(miApproval)
            cms.Items.Add(New ToolStripSeparator())
            cms.Items.Add("바로 인쇄(한 장에 맞춤)", Nothing, AddressOf OnPrintDirectClick)
            cms.Items.Add("한글변환(HWP)", Nothing, AddressOf OnHwpExportClick)
            cms.Items.Add("HTML로 저장", Nothing, AddressOf OnContextHtmlExport)
            cms.Items.Add("전체 주 일괄 한글변환", Nothing, AddressOf OnContextAllWeeksExport)
            cms.Items.Add("웹에 올리기", Nothing, AddressOf OnContextWebUpload)
            cms.Items.Add("자료 백업", Nothing, AddressOf OnContextBackup)

            ' MouseDown 이벤트에서 우클릭 시 ContextMenuStrip을 직접 표시
            AddHandler fpSpread1.MouseDown, Sub(sMD, eMD)
                                                If eMD.Button = MouseButtons.Right Then
                                                    cms.Show(fpSpread1, eMD.Location)
                                                End If
                                            End Sub

            ' Cell edits, grid resizes and move-button clicks each get their own handler.
            AddHandler fpSpread1.Change, AddressOf fpSpread1_Change
            AddHandler fpSpread1.SizeChanged, AddressOf OnGridResize
            ' 이동버튼(>>/<<) 클릭 시 차시 자동증가
            AddHandler fpSpread1.ButtonClicked, AddressOf OnMoveChasiButton
            AddHandler fpSpread1.CellClick, AddressOf OnMoveChasiClick
            ' Subscribes to the database's curriculum-change event. The FormClosed handler removes
            ' this subscription so the event source stops calling into a closed form.
            AddHandler EasyEduDb.교육과정Changed, AddressOf OnCurriculumChanged
            ' 폼이 닫힐 때 이벤트 해제
            AddHandler Me.FormClosed, AddressOf OnFormClosedUnsubscribe

            ' With no grade-class buttons, no selection is made and no week data is loaded.
            If gradeClassButtons.Count > 0 Then
                ' The first button is the fallback when no button passes the check below.
                Dim firstBtn As Button = gradeClassButtons(0)
                For Each b As Button In gradeClassButtons
                    Dim t As String = Convert.ToString(b.Tag)
                    ' Tags without a dash, or with a non-numeric part, are skipped.
                    If Not t.Contains("-") Then Continue For
                    Dim p() As String = t.Split("-"c)
                    Dim gd As Integer = 0, bn As Integer = 0
                    If Not Integer.TryParse(p(0), gd) Then Continue For
                    If Not Integer.TryParse(p(1), bn) Then Continue For
                    Dim ds As String = ""
                    Try
                        ' The lookup uses only teacher, semester and year, so its result is the
                        ' same for every button. If the stored string is longer than 20
                        ' characters, the first button with a valid numeric tag wins and the loop
                        ' exits; otherwise the first button stays.
                        ds = EasyEduDb.GetJeondamTeacher(jeondamTeacherName, hakki, tyear)
                    Catch : End Try
                    ' Same length test as HasMyYearPlan.
                    If Not String.IsNullOrEmpty(ds) AndAlso ds.Length > 20 Then
                        firstBtn = b
                        Exit For
                    End If
                Next
                Dim firstTag As String = Convert.ToString(firstBtn.Tag)
                Dim pp() As String = firstTag.Split("-"c)
                ' A tag that does not split into exactly two parts leaves the grade and class at
                ' their previous values.
                If pp.Length = 2 Then
                    Integer.TryParse(pp(0), selectedGrade)
                    Integer.TryParse(pp(1), selectedBan)
                    selectedGradeClass = firstTag
                End If
                ' Order matters: the grid is rebuilt for the selection, week ranges are loaded
                ' before the current week can be found, and only then is that week's data loaded.
                BuildGrid()
                LoadWeekRangesFromDb()
                FindCurrentWeek()
                LoadWeekData()
            End If
        End Sub

        '=================================================================
        ' 우클릭 메뉴
        '=================================================================
        Private Sub OnContextFont(sender As Object, e As EventArgs)
            Try
                ' Nothing to format when the grid has no sheets.
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sh = fpSpread1.ActiveSheet
                Dim r = sh.ActiveRowIndex, c = sh.ActiveColumnIndex
                Using fd As New FontDialog()
                    fd.ShowEffects = True : fd.ShowColor = False
                    ' Prefills the dialog with the active cell's font. Any error reading it is
                    ' ignored, and the dialog's own default is kept.
                    Try : If r >= 0 AndAlso c >= 0 AndAlso sh.Cells(r, c).Font IsNot Nothing Then fd.Font = sh.Cells(r, c).Font
                    Catch : End Try
                    If fd.ShowDialog() <> DialogResult.OK Then Return
                    Dim f = fd.Font
                    ' When selections exist, the font goes to every cell in every selected range;
                    ' otherwise it goes to the active cell only.
                    Dim sels = sh.GetSelections()
                    If sels IsNot Nothing AndAlso sels.Length > 0 Then
                        For Each rng In sels
                            ' A negative count is read as reaching the last row or column. For
                            ' example, Row 3 with RowCount 2 covers rows 3 to 4, while RowCount -1
                            ' covers row 3 to the sheet's last row. Ends are also clamped to the
                            ' sheet size.
                            Dim r1 = Math.Max(0, rng.Row), r2 = If(rng.RowCount < 0, sh.RowCount - 1, rng.Row + rng.RowCount - 1)
                            Dim c1 = Math.Max(0, rng.Column), c2 = If(rng.ColumnCount < 0, sh.ColumnCount - 1, rng.Column + rng.ColumnCount - 1)
                            For rr = r1 To Math.Min(r2, sh.RowCount - 1)
                                For cc = c1 To Math.Min(c2, sh.ColumnCount - 1)
                                    sh.Cells(rr, cc).Font = f
                                Next
                            Next
                        Next
                    ElseIf r >= 0 AndAlso c >= 0 Then
                        sh.Cells(r, c).Font = f
                    End If
                End Using
            Catch ex As Exception
                ' Errors are only written to debug output; the user sees nothing.
                Debug.WriteLine("OnContextFont 오류: " & ex.Message)
            End Try
        End Sub

        ''' <summary>
        ''' Cut works on the active cell only. An empty cell clears the clipboard, and the cell is
        ''' emptied in either case.
        ''' </summary>
        Private Sub OnContextCut(sender As Object, e As EventArgs)
            Try
                Dim sh = fpSpread1.ActiveSheet, r = sh.ActiveRowIndex, c = sh.ActiveColumnIndex
                If r < 0 OrElse c < 0 Then Return
                Dim v = Convert.ToString(sh.Cells(r, c).Value)
                If v = "" Then Clipboard.Clear() Else Clipboard.SetText(v)
                sh.Cells(r, c).Value = Nothing
            Catch : End Try
        End Sub

        Private Sub OnContextCopy(sender As Object, e As EventArgs)
            Try
                Dim sh = fpSpread1.ActiveSheet, r = sh.ActiveRowIndex, c = sh.ActiveColumnIndex
                If r < 0 OrElse c < 0 Then Return
                Dim v = Convert.ToString(sh.Cells(r, c).Value)
                ' Unlike cut, copying an empty cell leaves the clipboard unchanged.
                If v <> "" Then Clipboard.SetText(v)
            Catch : End Try
        End Sub

        Private Sub OnContextPaste(sender As Object, e As EventArgs)
            Try
                Dim sh = fpSpread1.ActiveSheet, r = sh.ActiveRowIndex, c = sh.ActiveColumnIndex
                If r < 0 OrElse c < 0 Then Return
                ' Only text on the clipboard is pasted, and only into the active cell.
                If Clipboard.ContainsText() Then sh.Cells(r, c).Value = Clipboard.GetText()
            Catch : End Try
        End Sub

        Private Sub OnContextAlignLeft(sender As Object, e As EventArgs)
            ' The three alignment items differ only in the alignment value passed to
            ' SetActiveAlignment.
            SetActiveAlignment(FarPoint.Win.Spread.CellHorizontalAlignment.Left)
        End Sub

        Private Sub OnContextAlignCenter(sender As Object, e As EventArgs)
            SetActiveAlignment(FarPoint.Win.Spread.CellHorizontalAlignment.Center)
        End Sub

        Private Sub OnContextAlignRight(sender As Object, e As EventArgs)
            SetActiveAlignment(FarPoint.Win.Spread.CellHorizontalAlignment.Right)
        End Sub

    End Class
End Namespace
