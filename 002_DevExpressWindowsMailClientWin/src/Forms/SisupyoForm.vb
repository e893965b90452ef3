' Builds a two-semester weekly class-hours table for one grade and class. For each semester it
' reads week records from the yearly timetable database and tallies each week's cells into subject
' and activity counts. It lays them out in a FarPoint sheet with two in-sheet header rows, one row
' per week and a semester total row; the 2학기 sheet also gets first-semester and combined rows.
' Both sheets sit side by side in a SplitContainer, and a grade or class change rebuilds both
' through BuildGrid. The field hakki is shared state that every builder reads, so callers set it
' before each BuildGrid call and reset it to "1학기" afterwards. Export paths turn the live sheets
' into an HTML preview and then into Hwp or Docx files through SisupyoHwpExporter, and window
' bounds persist in the registry between runs.
Imports System.Text

Namespace Forms
    Public Class SisupyoForm
        Inherits DevExpress.WindowsMailClient.Win.Forms.EduXtraForm

        ''' <summary>
        ''' thak and tban are the 1-based grade and class chosen in the combos; the column layouts
        ''' below branch on thak &lt; 3 (grades 1–2, 23 columns) versus grades 3–6 (27 columns).
        ''' </summary>
        Dim thak As Integer = 1
        Dim tban As Integer = 1
        ''' <summary>
        ''' hakki names the semester the builders are working on: it becomes the sheet name, is
        ''' passed to the database read, sets the row count and decides whether the two annual rows
        ''' are added.
        ''' </summary>
        Dim hakki As String = "1학기"
        Dim tyear As String = AppSettings.gYear

        ''' <summary>
        ''' Used as the red, green and blue component alike for total-row text in SC.
        ''' </summary>
        Const totalTextGrey As Integer = 60
        ReadOnly basePath As String = AppSettings.GetBasePath()
        ''' <summary>
        ''' Rows 0 and 1 are the group and subject header rows drawn as ordinary cells; week data
        ''' starts at this row index, so the data loops below start here.
        ''' </summary>
        Const FROZEN_ROWS As Integer = 2

        ''' <summary>
        ''' Holds the 학자 column total from the most recent FillData call; because 2학기 is built last,
        ''' it ends with the 2학기 total when that sheet has data, and it is handed to every
        ''' SisupyoHwpExporter created here.
        ''' </summary>
        Private 학자시간수 As Integer = 0

        ' 색상 상수는 EasyEduColors 참조 (하드코딩 제거)
        ReadOnly headerColor As Color = Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(227, Byte), Integer))
        ReadOnly headerBg As Color = EasyEduColors.GridHeaderBg
        ReadOnly headerFore As Color = Color.White
        ReadOnly headerBorderColor As Color = EasyEduColors.SpreadBorder
        ' 월계와 같은 회색(합계 배경)
        ReadOnly hapgyeBg As Color = Color.FromArgb(CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(240, Byte), Integer))
        ReadOnly gridLineColor As Color = EasyEduColors.GridLine
        ReadOnly fontGroupHeader As New Font("맑은 고딕", 8.0!)
        ReadOnly fontSubjectHeader As New Font("맑은 고딕", 8.0!)
        ReadOnly fontData As New Font("맑은 고딕", 9.5!)

        ''' <summary>
        ''' While True, OnGradeOrClassChanged returns at once, so filling the combos cannot start a
        ''' rebuild.
        ''' </summary>
        Private suppressComboEvents As Boolean = False

        ' ══════════════════════════════════════════════════════════════
        '  생성자 및 초기화
        ' ══════════════════════════════════════════════════════════════

        Private mainSplit As SplitContainer
        Private components As System.ComponentModel.IContainer = Nothing

        ''' <summary>
        ''' Sets up the header buttons, moves both designer spreads into a vertical split, restores
        ''' saved bounds, fills the grade and class combos and builds both semester sheets, all
        ''' before the form is first shown.
        ''' </summary>
        Public Sub New()

            Me.InitializeComponent()

            tyear = AppSettings.gYear

            ' 헤더 정리: 인쇄/닫기 제거 → 한글보내기만 남김
            btnPrint.Visible = False
            btnClose.Visible = False

            ' 1) 한글파일보내기 — 헤더 오른쪽 상단
            ' 시수표는 문서보내기(한컴 변환) 중심 → 노란 한글 버튼
            Dim btnOpenHwp As New Button()
            btnOpenHwp.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            ' X offsets are measured from headerPanel.Width at this moment; the Top|Right anchor
            ' keeps the same gap to the right edge when the panel resizes, so the Hwp button sits
            ' 124 pixels in and the close button 66.
            btnOpenHwp.Location = New Point(headerPanel.Width - 124, 8)
            EasyEduDesign.ApplyHwpButton(btnOpenHwp, Nothing)
            AddHandler btnOpenHwp.Click, AddressOf OnPrintClick
            headerPanel.Controls.Add(btnOpenHwp)
            btnOpenHwp.BringToFront()

            ' 2) 닫기 — 오른쪽 맨 끝, 둥근 빨간 버튼
            Dim btnClose2 As New Button()
            btnClose2.Anchor = AnchorStyles.Top Or AnchorStyles.Right
            btnClose2.Location = New Point(headerPanel.Width - 66, 8)
            EasyEduDesign.ApplyCircleButton(btnClose2, "닫기", Nothing)
            btnClose2.ForeColor = EasyEduColors.BtnRed
            btnClose2.Font = New Font("맑은 고딕", 8.5!, FontStyle.Bold)
            btnClose2.FlatAppearance.MouseOverBackColor = EasyEduColors.BtnRed
            ' MouseEnter fills the button red and MouseLeave puts back the white background and
            ' red text, replacing the colours the circle-button helper applied.
            AddHandler btnClose2.MouseEnter, Sub() btnClose2.BackColor = EasyEduColors.BtnRed
            AddHandler btnClose2.MouseLeave, Sub()
                                                 btnClose2.BackColor = Color.White
                                                 btnClose2.ForeColor = EasyEduColors.BtnRed
                                             End Sub
            AddHandler btnClose2.Click, Sub() Me.Close()
            headerPanel.Controls.Add(btnClose2)
            btnClose2.BringToFront()

            ' ── SplitContainer 생성 ──
            mainSplit = New SplitContainer()
            mainSplit.Dock = DockStyle.Fill
            mainSplit.Orientation = Orientation.Vertical
            mainSplit.SplitterWidth = 3

            ' With both spreads filling their panels, this grey is what remains visible, as the
            ' 3-pixel bar between them.
            mainSplit.BackColor = Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer), CType(CType(160, Byte), Integer))
            mainSplit.BorderStyle = BorderStyle.None

            ' 기존 spread를 SplitContainer 안으로 이동
            Controls.Remove(fpSpread1)
            ' Both spreads come off the form's own control list before being added to the split
            ' panels, so each ends up with one parent inside the split.
            Controls.Remove(fpSpread2)

            ' Docking is cleared and set again so each spread lays itself out from the origin of
            ' its new panel.
            fpSpread1.Dock = DockStyle.None
            fpSpread1.Location = New Point(0, 0)
            fpSpread1.Dock = DockStyle.Fill

            fpSpread2.Dock = DockStyle.None
            fpSpread2.Location = New Point(0, 0)
            fpSpread2.Dock = DockStyle.Fill
            ' fpSpread2 is made visible here because both semesters are always shown together.
            fpSpread2.Visible = True

            mainSplit.Panel1.Controls.Add(fpSpread1)
            mainSplit.Panel2.Controls.Add(fpSpread2)

            mainSplit.Panel1.Padding = New Padding(0)
            mainSplit.Panel2.Padding = New Padding(0)

            Controls.Add(mainSplit)

            ' Child index 0 is the front of the z-order, which docking lays out last; putting the
            ' split there lets headerPanel, infoLabel and footerPanel take their edges first and
            ' the split fill what is left.
            Controls.SetChildIndex(mainSplit, 0)
            Controls.SetChildIndex(footerPanel, 1)
            Controls.SetChildIndex(infoLabel, 2)
            Controls.SetChildIndex(headerPanel, 3)

            ' The form is forced to Normal before restoring, since the saved values describe a
            ' normal window and FormClosing saves them only in that state.
            Me.WindowState = FormWindowState.Normal
            RestoreBoundsFromRegistry()

            ' The splitter position depends on the built sheet's column widths and on the form's
            ' final size, so it is computed once the form has been shown.
            AddHandler Me.Shown, Sub() AdjustSplitter()

            ' Both buttons go to ShowSemester, which shows both sheets whatever number it is
            ' given.
            AddHandler btn1Hakki.Click, Sub() ShowSemester(1)
            AddHandler btn2Hakki.Click, Sub() ShowSemester(2)
            AddHandler btnClose.Click, Sub() Me.Close()
            AddHandler btnPrint.Click, AddressOf OnPrintClick

            suppressComboEvents = True

            ' Grades 1–6 and classes 1–5 fill the combos; a 담임 user starts on their own grade and
            ' class clamped into the lists (gHaknyun 7 gives index 5, gBan 0 gives index 0),
            ' everyone else on grade 1, class 1.
            cboGrade.Items.Clear()
            For g As Integer = 1 To 6
                cboGrade.Items.Add(g & "학년")
            Next
            ' 담임 전용 확장 — 교과담당은 항상 1학년부터 시작
            cboGrade.SelectedIndex = If(AppSettings.Is담임(), Math.Max(0, Math.Min(5, AppSettings.gHaknyun - 1)), 0)

            cboClass.Items.Clear()
            For b As Integer = 1 To 5
                cboClass.Items.Add(b & "반")
            Next
            cboClass.SelectedIndex = If(AppSettings.Is담임(), Math.Max(0, Math.Min(4, AppSettings.gBan - 1)), 0)

            suppressComboEvents = False

            ' Handlers are attached only after the first selections are set; thak and tban are
            ' then read back from the combos so they match what is displayed.
            AddHandler cboGrade.SelectedIndexChanged, AddressOf OnGradeOrClassChanged
            AddHandler cboClass.SelectedIndexChanged, AddressOf OnGradeOrClassChanged
            thak = cboGrade.SelectedIndex + 1
            tban = cboClass.SelectedIndex + 1

            hakki = "1학기"
            ' 1학기 goes into the left spread and 2학기 into the right; hakki returns to "1학기"
            ' afterwards because later code reads it as the current semester. Each BuildGrid with
            ' data can raise its own check dialog.
            BuildGrid(fpSpread1)
            hakki = "2학기"
            BuildGrid(fpSpread2)

            hakki = "1학기"
            infoLabel.Text = $"  {thak}학년 {AppSettings.반라벨(tban)} · 1학기 / 2학기"
            UpdateIdentity()

            ' 검증 모드 — EASYEDU_SISUPYO_DUMP=1 환경변수로 실행 시 시수표 검증 로그 덤프 후 종료
            If Environment.GetEnvironmentVariable("EASYEDU_SISUPYO_DUMP") = "1" Then
                AddHandler Me.Shown, Sub()
                                         Me.BeginInvoke(New MethodInvoker(
                                             Sub()
                                                 Try
                                                     DumpForVerify()
                                                 Catch ex As Exception
                                                     Try
                                                         System.IO.File.AppendAllText(
                                                             System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sisupyo_verify.log"),
                                                             "예외: " & ex.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
                                                     Catch
                                                     End Try
                                                 Finally
                                                     Me.Close()
                                                 End Try
                                             End Sub))
                                     End Sub
            End If

            DevExpress.WindowsMailClient.Win.Utils.ResizeGripHelper.AddResizeGrip(Me, footerPanel)
        End Sub

        ''' <summary>
        ''' 검증 전용: 1·2학기 정리본(spread 0·1)을 텍스트로 덤프.
        ''' 출력: exe 폴더의 sisupyo_verify.log. 실행: EASYEDU_SISUPYO_DUMP=1 로 실행.
        ''' </summary>
        Private Sub DumpForVerify()
            Dim sb As New System.Text.StringBuilder()
            ' The header line records grade, class and year; a sheet is dumped only if BuildGrid
            ' created one in that spread.
            sb.AppendLine($"=== 시수표 DB 검증  {DateTime.Now:HH:mm:ss}  ({thak}학년 {tban}반, {tyear}) ===")
            If fpSpread1.Sheets.Count > 0 Then DumpSheetForVerify(sb, fpSpread1.ActiveSheet, "1학기")
            If fpSpread2.Sheets.Count > 0 Then DumpSheetForVerify(sb, fpSpread2.ActiveSheet, "2학기")
            ' WriteAllText replaces any earlier log, whereas the exception path in the constructor
            ' appends to it.
            System.IO.File.WriteAllText(
                System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "sisupyo_verify.log"),
                sb.ToString(), System.Text.Encoding.UTF8)
        End Sub

        Private Sub DumpSheetForVerify(sb As System.Text.StringBuilder, sheet As FarPoint.Win.Spread.SheetView, label As String)
            ' 헤더명 ↔ 열 매핑
            Dim cols() As Integer
            Dim names() As String
            ' cols and names are parallel arrays: names(k) labels the value read from column
            ' cols(k), so the indices must follow SetColumnWidths; for grades 1–2, for example, 학자
            ' is column 14 and 총계 column 21. Hidden columns such as 6 and 7 are left out.
            If thak < 3 Then
                cols = {3, 4, 5, 8, 9, 10, 11, 12, 13, 14, 15, 16, 18, 20, 21}
                names = {"일수", "공휴", "수업", "국", "수", "바", "슬", "즐", "소계", "학자", "자", "동", "진", "창합", "총계"}
            Else
                cols = {3, 4, 5, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 22, 24, 25}
                names = {"일수", "공휴", "수업", "국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "소계", "학자", "자", "동", "진", "창합", "총계"}
            End If
            ' 비고 is the last column: 22 on a 23-column sheet, 26 on a 27-column one.
            Dim 비고Col As Integer = If(thak < 3, 22, 26)

            sb.AppendLine($"[{label}]")
            Dim shown As Integer = 0
            ' Every row below the headers is scanned; rows with an empty period cell in column 2
            ' are skipped, which includes the no-data notice row whose text sits in column 0.
            For r As Integer = FROZEN_ROWS To sheet.RowCount - 1
                Dim period As String = SS(sheet.Cells(r, 2).Value)
                If period = "" Then Continue For
                ' Total rows are recognised by 계 in their label ("1학기 계", "2학기 계", "합  계") and are
                ' always written; week rows stop after the first five, counted by shown.
                Dim isSum As Boolean = period.Contains("계")
                If Not isSum AndAlso shown >= 5 Then Continue For   ' 주단위는 5행만
                Dim line As New System.Text.StringBuilder()
                ' A total row prints its label in 《》; a week row prints "주", the week number from
                ' column 1 and the period.
                line.Append(If(isSum, "《" & period.Trim() & "》", "주" & SS(sheet.Cells(r, 1).Value) & " " & period.Trim()))
                line.Append(" | ")
                For k As Integer = 0 To cols.Length - 1
                    line.Append(names(k)).Append("=").Append(SS(sheet.Cells(r, cols(k)).Value)).Append(" ")
                Next
                Dim 비고 As String = SS(sheet.Cells(r, 비고Col).Value)
                ' 비고 is cut to its first 20 characters so each week stays on a short log line.
                If 비고 <> "" Then line.Append("| 비고=").Append(If(비고.Length > 20, 비고.Substring(0, 20), 비고))
                sb.AppendLine(line.ToString())
                If Not isSum Then shown += 1
            Next
        End Sub

        ''' <summary>
        ''' 창 제목 + 푸터 라벨에 (시도/학교/학년/반) 반영
        ''' </summary>
        Private Sub UpdateIdentity()
            ' Title and footer are built from the year, grade, class label, region and school
            ' settings; if anything throws, the previous title and footer stay as they were.
            Try
                Dim city As String = AppSettings.gCity
                Dim school As String = AppSettings.gSchool
                Me.Text = $"{tyear}학년도  {thak}학년 {AppSettings.반라벨(tban)}  |  {city} {school}  -  종합시수표".Trim()
                footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  {city} {school}  |  {thak}학년 {AppSettings.반라벨(tban)}"
            Catch
            End Try
        End Sub

        Private Sub RestoreBoundsFromRegistry()
            Try
                ' Each value is read with a default of -1; the saved rectangle is used only when
                ' both positions exceed -10000 and both sizes exceed 300, so a default value sends
                ' the first-run branch.
                Dim leftPos = CInt(My.Computer.Registry.GetValue(EasyEduColors.REG_KEY, "SisupyoLeft", -1))
                Dim topPos = CInt(My.Computer.Registry.GetValue(EasyEduColors.REG_KEY, "SisupyoTop", -1))
                Dim w = CInt(My.Computer.Registry.GetValue(EasyEduColors.REG_KEY, "SisupyoWidth", -1))
                Dim h = CInt(My.Computer.Registry.GetValue(EasyEduColors.REG_KEY, "SisupyoHeight", -1))

                If leftPos > -10000 AndAlso topPos > -10000 AndAlso w > 300 AndAlso h > 300 Then
                    ' The saved rectangle is clamped to the working area of the screen it falls
                    ' on: size first, then right and bottom, then left and top. Example: area at
                    ' (0,0) 1920 wide, saved left 1800 and width 600 gives 2400 > 1920, so left
                    ' becomes 1320.
                    Dim area = Screen.FromRectangle(New Rectangle(leftPos, topPos, w, h)).WorkingArea
                    If w > area.Width Then w = area.Width
                    If h > area.Height Then h = area.Height
                    If leftPos + w > area.Right Then leftPos = area.Right - w
                    If topPos + h > area.Bottom Then topPos = area.Bottom - h
                    If leftPos < area.X Then leftPos = area.X
                    If topPos < area.Y Then topPos = area.Y
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(leftPos, topPos)
                    Me.Size = New Size(w, h)
                Else
                    ' 첫 실행: 디자이너 max 사이즈 유지 (작업 영역에 맞춰 클램프)
                    Dim area = Screen.PrimaryScreen.WorkingArea
                    ' The designer size is shrunk to fit the primary working area and centred: a
                    ' 2000-wide form on a 1920-wide area becomes 1920 at X = area.X, while a
                    ' 1600-wide form stays 1600 at X = area.X + 160.
                    Dim fitW As Integer = Math.Min(Me.Width, area.Width)
                    Dim fitH As Integer = Math.Min(Me.Height, area.Height)
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Size = New Size(fitW, fitH)
                    Me.Location = New Point(area.X + (area.Width - fitW) \ 2,
                                             area.Y + (area.Height - fitH) \ 2)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Bounds are saved only in Normal state, since a maximized or minimized window does not
        ''' report its restorable size here; registry failures are ignored so closing never stops.
        ''' </summary>
        Private Sub SisupyoForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
            Try
                If Me.WindowState = FormWindowState.Normal Then
                    My.Computer.Registry.SetValue(EasyEduColors.REG_KEY, "SisupyoLeft", Me.Left)
                    My.Computer.Registry.SetValue(EasyEduColors.REG_KEY, "SisupyoTop", Me.Top)
                    My.Computer.Registry.SetValue(EasyEduColors.REG_KEY, "SisupyoWidth", Me.Width)
                    My.Computer.Registry.SetValue(EasyEduColors.REG_KEY, "SisupyoHeight", Me.Height)
                End If
            Catch
            End Try
        End Sub

        ' ══════════════════════════════════════════════════════════════
        '  콤보 및 스플리터 이벤트
        ' ══════════════════════════════════════════════════════════════

        Private Sub OnGradeOrClassChanged(ByVal sender As Object, ByVal e As EventArgs)
            If suppressComboEvents Then Return

            ' Both sheets are rebuilt for the new selection in the same 1학기-then-2학기 order as the
            ' constructor, then hakki is reset.
            thak = cboGrade.SelectedIndex + 1
            tban = cboClass.SelectedIndex + 1

            hakki = "1학기"
            BuildGrid(fpSpread1)
            hakki = "2학기"
            BuildGrid(fpSpread2)

            hakki = "1학기"
            infoLabel.Text = $"  {thak}학년 {AppSettings.반라벨(tban)} · 1학기 / 2학기"

            ' The splitter is unlocked first because AdjustSplitter locks it again; switching
            ' between grades 1–2 and 3–6 changes the column count and so the wanted width.
            mainSplit.IsSplitterFixed = False
            AdjustSplitter()

            UpdateIdentity()
        End Sub

        Private Sub AdjustSplitter()
            ' The left panel width is the sum of the 1학기 sheet's column widths plus 20 and room
            ' for a vertical scroll bar; hidden columns add 0. For grades 1–2 the widths sum to
            ' 1026, giving 1046 plus the scroll bar width plus 6.
            Dim totalWidth As Integer = 0

            If fpSpread1.Sheets.Count = 0 Then Return
            Dim sheet = fpSpread1.ActiveSheet

            Dim labelWidth As Integer = 20
            For c As Integer = 0 To sheet.ColumnCount - 1
                labelWidth += CInt(sheet.Columns(c).Width)
            Next

            Dim scrollBarW As Integer = SystemInformation.VerticalScrollBarWidth + 6
            totalWidth = labelWidth + scrollBarW

            ' If that width would leave under 100 pixels for the right panel, the split is halved
            ' instead: a 1000-pixel split that wants 1069 gets 500.
            If totalWidth > mainSplit.Width - 100 Then
                totalWidth = mainSplit.Width \ 2
            End If

            ' An out-of-range SplitterDistance, as on a very narrow form, throws; it is swallowed
            ' and the splitter stays where it was. Fixing Panel1 makes later resizes change only
            ' the 2학기 panel.
            Try
                mainSplit.SplitterDistance = totalWidth
                mainSplit.FixedPanel = FixedPanel.Panel1
                mainSplit.IsSplitterFixed = True
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Both sheets stay visible and both buttons get the active look; the semester argument
        ''' does not change what is shown.
        ''' </summary>
        Private Sub ShowSemester(semester As Integer)
            fpSpread1.Visible = True
            fpSpread2.Visible = True
            infoLabel.Text = $"  {thak}학년 {AppSettings.반라벨(tban)} · 1학기 / 2학기"
            SetBtnActive(btn1Hakki)
            SetBtnActive(btn2Hakki)
        End Sub

        ''' <summary>
        ''' Active look: white background with blue bold text; SetBtnInactive gives the reverse
        ''' colours in regular weight.
        ''' </summary>
        Private Sub SetBtnActive(btn As Button)
            btn.BackColor = Color.White
            btn.ForeColor = Color.FromArgb(CType(CType(56, Byte), Integer), CType(CType(178, Byte), Integer), CType(CType(227, Byte), Integer))
            btn.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
        End Sub

        Private Sub SetBtnInactive(btn As Button)
            btn.BackColor = Color.FromArgb(CType(CType(40, Byte), Integer), CType(CType(155, Byte), Integer), CType(CType(200, Byte), Integer))
            btn.ForeColor = Color.White
            btn.Font = New Font("맑은 고딕", 9.5!)
        End Sub

        ''' <summary>
        ''' The output hub opens with document kind "sisupyo" and the current grade and class; only
        ''' if that call throws does the code fall through to RunHwpExport with form code "1".
        ''' </summary>
        Private Sub OnPrintClick(ByVal sender As Object, ByVal e As EventArgs)
            ' 시수표는 2학기제 — 인쇄 대신 출력 허브로 (갤러리 + 한글 변환)
            Try
                OutputHubForm.문서로열기(Me, "sisupyo", "", thak, tban, "", "")
                Return
            Catch
            End Try
            ' 대체 경로: 한글 변환
            RunHwpExport("1")
        End Sub

        ''' <summary>
        ''' [1] 인쇄 — 드롭다운 방식
        ''' </summary>
        Private Sub ShowPrintDialog_Style1()
            ' Each menu item keeps its form code in Tag and the click handler reads it back from
            ' ev.Item.Tag; items and vals pair by position, so the codes are "1", "2", "4", "5"
            ' and "6".
            Dim barManager As New DevExpress.XtraBars.BarManager()
            barManager.Form = Me
            Dim popup As New DevExpress.XtraBars.PopupMenu(barManager)

            Dim items() As String = {"시수표 기본", "시수표 (순수행사일 포함)", "시수표 (순수행사일, 증감통계 포함)",
                                      "시수표 (순수행사일, 시간, 증감통계 포함)", "시수표 (통합교과시수 포함)"}
            Dim vals() As String = {"1", "2", "4", "5", "6"}

            For idx As Integer = 0 To items.Length - 1
                Dim bi As New DevExpress.XtraBars.BarButtonItem(barManager, items(idx))
                bi.Tag = vals(idx)
                AddHandler bi.ItemClick, Sub(s, ev)
                                             RunHwpExport(CStr(ev.Item.Tag))
                                         End Sub
                popup.AddItem(bi)
            Next

            ' The popup opens at the bottom-left corner of btnPrint, converted to screen
            ' coordinates.
            popup.ShowPopup(btnPrint.PointToScreen(New Point(0, btnPrint.Height)))
        End Sub

        ''' <summary>
        ''' [2] 인쇄 — FlyoutPanel 방식
        ''' </summary>
        Private Sub ShowPrintDialog_Style2()
            ' A flyout dropping below btnPrint; each radio item's value is its form code, so
            ' EditValue holds the chosen code, "1" until the user picks another.
            Dim flyout As New DevExpress.Utils.FlyoutPanel()

            Dim panelControl As New DevExpress.Utils.FlyoutPanelControl()

            Dim radioGroup As New DevExpress.XtraEditors.RadioGroup()
            radioGroup.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("1", "시수표 기본"))
            radioGroup.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("2", "시수표 (순수행사일 포함)"))
            radioGroup.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("4", "시수표 (순수행사일, 증감통계 포함)"))
            radioGroup.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("5", "시수표 (순수행사일, 시간, 증감통계 포함)"))
            radioGroup.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("6", "시수표 (통합교과시수 포함)"))
            radioGroup.SelectedIndex = 0
            radioGroup.Font = New Font("맑은 고딕", 10)
            radioGroup.Dock = DockStyle.Fill

            Dim lblStyle2Title As New DevExpress.XtraEditors.LabelControl()
            lblStyle2Title.Text = "  한글 변환 양식 선택"
            lblStyle2Title.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            lblStyle2Title.Dock = DockStyle.Top
            lblStyle2Title.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
            lblStyle2Title.Height = 35

            Dim btnConvert2 As New DevExpress.XtraEditors.SimpleButton()
            btnConvert2.Text = "한글 변환"
            btnConvert2.Font = New Font("맑은 고딕", 10, FontStyle.Bold)
            btnConvert2.Dock = DockStyle.Bottom
            btnConvert2.Height = 40
            btnConvert2.Appearance.BackColor = Color.FromArgb(41, 171, 226)
            btnConvert2.Appearance.ForeColor = Color.White

            ' The label and button are added after the radio group, so docking places them first
            ' and the radio group fills the space between them.
            panelControl.Controls.Add(radioGroup)
            panelControl.Controls.Add(btnConvert2)
            panelControl.Controls.Add(lblStyle2Title)
            panelControl.Size = New Size(380, 270)

            flyout.OwnerControl = btnPrint
            flyout.Controls.Add(panelControl)
            flyout.Options.AnchorType = DevExpress.Utils.Win.PopupToolWindowAnchor.Bottom
            flyout.Options.AnimationType = DevExpress.Utils.Win.PopupToolWindowAnimation.Slide
            flyout.Options.CloseOnOuterClick = True
            flyout.OptionsButtonPanel.ShowButtonPanel = False

            ' The flyout is hidden before exporting, so the preview does not open underneath it.
            AddHandler btnConvert2.Click, Sub()
                                              Dim result As String = CStr(radioGroup.EditValue)
                                              flyout.HidePopup()
                                              RunHwpExport(result)
                                          End Sub

            Me.Controls.Add(flyout)
            flyout.ShowPopup()
        End Sub

        ''' <summary>
        ''' [3] 인쇄 — XtraForm 모달 방식
        ''' </summary>
        Private Sub ShowPrintDialog_Style3()
            ' Using disposes the dialog on exit; export runs only on OK, and the radio group still
            ' holds the selection after the dialog closes.
            Using dlg As New DevExpress.XtraEditors.XtraForm()
                dlg.Text = "한글 변환"
                dlg.Size = New Size(480, 340)
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog
                dlg.MaximizeBox = False
                dlg.MinimizeBox = False
                dlg.Font = New Font("맑은 고딕", 10)

                Dim radioGroup3 As New DevExpress.XtraEditors.RadioGroup()
                radioGroup3.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("1", "시수표 기본"))
                radioGroup3.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("2", "시수표 (순수행사일 포함)"))
                radioGroup3.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("4", "시수표 (순수행사일, 증감통계 포함)"))
                radioGroup3.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("5", "시수표 (순수행사일, 시간, 증감통계 포함)"))
                radioGroup3.Properties.Items.Add(New DevExpress.XtraEditors.Controls.RadioGroupItem("6", "시수표 (통합교과시수 포함)"))
                radioGroup3.SelectedIndex = 0
                radioGroup3.Dock = DockStyle.Fill
                radioGroup3.Properties.Padding = New Padding(10)

                Dim lblStyle3Title As New DevExpress.XtraEditors.LabelControl()
                lblStyle3Title.Text = "  한글 변환 양식을 선택하세요"
                lblStyle3Title.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                lblStyle3Title.Appearance.ForeColor = Color.FromArgb(41, 171, 226)
                lblStyle3Title.Dock = DockStyle.Top
                lblStyle3Title.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
                lblStyle3Title.Height = 40

                Dim pnlBtn3 As New Panel()
                pnlBtn3.Dock = DockStyle.Bottom
                pnlBtn3.Height = 50
                pnlBtn3.Padding = New Padding(10, 5, 10, 10)

                Dim btnOK3 As New DevExpress.XtraEditors.SimpleButton()
                btnOK3.Text = "한글 변환"
                btnOK3.Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                btnOK3.Dock = DockStyle.Right
                btnOK3.Width = 120
                btnOK3.Appearance.BackColor = Color.FromArgb(41, 171, 226)
                btnOK3.Appearance.ForeColor = Color.White
                ' Each button sets DialogResult, which ends ShowDialog; AcceptButton lets Enter
                ' confirm.
                AddHandler btnOK3.Click, Sub() dlg.DialogResult = DialogResult.OK

                Dim btnCancel3 As New DevExpress.XtraEditors.SimpleButton()
                btnCancel3.Text = "취소"
                btnCancel3.Dock = DockStyle.Right
                btnCancel3.Width = 80
                AddHandler btnCancel3.Click, Sub() dlg.DialogResult = DialogResult.Cancel

                pnlBtn3.Controls.Add(btnOK3)
                pnlBtn3.Controls.Add(btnCancel3)

                ' Same docking order as the flyout: the fill control is added first so the bottom
                ' button panel and top label take their edges before it.
                dlg.Controls.Add(radioGroup3)
                dlg.Controls.Add(pnlBtn3)
                dlg.Controls.Add(lblStyle3Title)
                dlg.AcceptButton = btnOK3

                If dlg.ShowDialog(Me) = DialogResult.OK Then
                    RunHwpExport(CStr(radioGroup3.EditValue))
                End If
            End Using
        End Sub

        ''' <summary>
        ''' [4] 인쇄 — XtraForm 모달 (큰 버튼, OK 없이 바로 클릭)
        ''' </summary>
        Private Sub ShowPrintDialog_Style4()
            ' One large button per form, stacked 65 pixels apart from y = 20 (20, 85, 150, 215,
            ' 280); a click copies the button's Tag code into selected and closes with OK.
            Dim items() As String = {"시수표 기본", "시수표 (순수행사일 포함)", "시수표 (순수행사일, 증감통계 포함)",
                                      "시수표 (순수행사일, 시간, 증감통계 포함)", "시수표 (통합교과시수 포함)"}
            Dim vals() As String = {"1", "2", "4", "5", "6"}

            Using dlg As New DevExpress.XtraEditors.XtraForm()
                dlg.Text = "한글 변환 양식 선택"
                dlg.Size = New Size(500, 420)
                dlg.StartPosition = FormStartPosition.CenterParent
                dlg.FormBorderStyle = FormBorderStyle.FixedDialog
                dlg.MaximizeBox = False
                dlg.MinimizeBox = False
                dlg.Font = New Font("맑은 고딕", 11)

                Dim selected As String = ""

                Dim y As Integer = 20
                For i As Integer = 0 To items.Length - 1
                    Dim btn As New DevExpress.XtraEditors.SimpleButton()
                    btn.Text = $"  {i + 1}. {items(i)}"
                    btn.Location = New Point(20, y)
                    btn.Size = New Size(445, 55)
                    btn.Font = New Font("맑은 고딕", 11)
                    btn.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
                    btn.Tag = vals(i)
                    AddHandler btn.Click, Sub(s, ev)
                                              selected = CStr(CType(s, DevExpress.XtraEditors.SimpleButton).Tag)
                                              dlg.DialogResult = DialogResult.OK
                                          End Sub
                    dlg.Controls.Add(btn)
                    y += 65
                Next

                ' Closing from the title bar returns Cancel, and selected is still "" then, so
                ' nothing is exported.
                If dlg.ShowDialog(Me) = DialogResult.OK AndAlso selected <> "" Then
                    RunHwpExport(selected)
                End If
            End Using
        End Sub

        Private Sub RunHwpExport(yangsik As String)
            ' 미리보기 → 확인 후 저장 (페이지 나눔·인쇄 양식을 미리보기에서도 동일하게)
            Dim html As String = BuildSisupyoPreview(yangsik)
            ' An empty string is BuildSisupyoPreview's failure signal (no sheet, or an exception);
            ' the exporter then writes the chosen form directly with no preview.
            If html = "" Then
                ' 미리보기 생성 실패 시 기존 동작으로 폴백
                Dim exporter = New DevExpress.WindowsMailClient.Win.Modules.Sisupyo.SisupyoHwpExporter(
                    basePath, thak, tban, 학자시간수, fpSpread1, fpSpread2)
                exporter.ExportToHwp(yangsik)
                Return
            End If

            Dim dlg As New DevExpress.WindowsMailClient.Win.Forms.OutputPreviewForm()
            dlg.Setup(CStr(thak) & "학년 " & CStr(tban) & "반 시수표", html, yangsik)
            ' DocKind, DocGrade and DocBan tell the preview form which document, grade and class
            ' it holds.
            dlg.DocKind = "sisupyo" : dlg.DocGrade = thak : dlg.DocBan = tban
            ' 같은 데이터로 지정 양식 파일 제작 (양식코드 그대로 넘김)
            dlg.MakeHwp = Function(tag As String) As String
                              Dim ex = New DevExpress.WindowsMailClient.Win.Modules.Sisupyo.SisupyoHwpExporter(
                                      basePath, thak, tban, 학자시간수, fpSpread1, fpSpread2)
                              ex.ExportToHwp(If(tag = "", yangsik, tag))
                              Return "열었습니다"
                          End Function
            dlg.MakeDocx = Function(tag As String) As String
                               Dim ex = New DevExpress.WindowsMailClient.Win.Modules.Sisupyo.SisupyoHwpExporter(
                                       basePath, thak, tban, 학자시간수, fpSpread1, fpSpread2)
                               Return ex.ExportToDocx(If(tag = "", yangsik, tag))
                           End Function
            ' Show(Me) is modeless: the preview stays owned by this form while this form remains
            ' usable.
            dlg.Show(Me)
        End Sub

        Friend Function BuildPreviewForVerify(yangsik As String) As String
            ' Gives other code in the assembly the same HTML that RunHwpExport would show, without
            ' opening any window.
            Return BuildSisupyoPreview(yangsik)
        End Function

        Friend Sub RebuildFor(hak As Integer, ban As Integer)
            ' Sets grade and class directly and rebuilds both sheets in the usual order, ending
            ' with hakki at "1학기"; combos, labels, title and splitter are left as they were. It
            ' can still raise the check dialogs.
            thak = hak
            tban = ban
            hakki = "1학기"
            BuildGrid(fpSpread1)
            hakki = "2학기"
            BuildGrid(fpSpread2)
            hakki = "1학기"
        End Sub

        ''' <summary>
        ''' These properties hand the live spread controls and the 학자 total to code outside the
        ''' form, for export.
        ''' </summary>
        Friend ReadOnly Property Spread1ForExport As FarPoint.Win.Spread.FpSpread
            Get
                Return fpSpread1
            End Get
        End Property

        Friend ReadOnly Property Spread2ForExport As FarPoint.Win.Spread.FpSpread
            Get
                Return fpSpread2
            End Get
        End Property

        Friend ReadOnly Property HakjaSiganForExport As Integer
            Get
                Return 학자시간수
            End Get
        End Property

        ''' <summary>
        ''' 시수표 미리보기 문서 생성 (스프레드의 라이브 데이터 → HTML)
        ''' </summary>
        Private Function BuildSisupyoPreview(yangsik As String) As String
            ' Each semester goes in as a separate sheet with its own label; a spread with no sheet
            ' is skipped, and with neither present the result is "".
            Try
                ' 1·2학기를 따로따로 — 절반씩 한 시트에 붙이지 않는다
                Dim sheets As New List(Of Tuple(Of FarPoint.Win.Spread.SheetView, String))()
                If fpSpread1 IsNot Nothing AndAlso fpSpread1.Sheets.Count > 0 Then _
                    sheets.Add(Tuple.Create(fpSpread1.ActiveSheet, "1학기"))
                If fpSpread2 IsNot Nothing AndAlso fpSpread2.Sheets.Count > 0 Then _
                    sheets.Add(Tuple.Create(fpSpread2.ActiveSheet, "2학기"))
                If sheets.Count = 0 Then Return ""

                ' The HTML goes to a fixed file under basePath, so each preview replaces the
                ' previous one.
                Dim tmpPath As String = System.IO.Path.Combine(basePath, "프로그램자료", "Temp", "시수표미리보기.html")
                ' The pills list the five form codes with short labels and mark the current one;
                ' If(yangsik, "1") marks "1" when Nothing is passed.
                Dim pills As String = DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.YangsikPillsHtml(
                    New Tuple(Of String, String)() {
                        Tuple.Create("1", "기본"),
                        Tuple.Create("2", "순수행사일 포함"),
                        Tuple.Create("4", "순수행사일 · 증감통계"),
                        Tuple.Create("5", "순수행사일 · 시간 · 증감통계"),
                        Tuple.Create("6", "통합교과시수 포함")
                    }, If(yangsik, "1"), Nothing, "한글 변환 양식:")
                Return DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.BuildMany(
                    sheets,
                    thak & "학년 " & tban & "반 시수표",
                    AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도",
                    tmpPath, "", pills, Nothing, -1, "")
            Catch
                ' Any failure while building gives "", which RunHwpExport takes as the cue to
                ' export without a preview.
                Return ""
            End Try
        End Function

        ' ══════════════════════════════════════════════════════════════
        '  그리드 빌더
        ' ══════════════════════════════════════════════════════════════

        Private Sub BuildGrid(ByVal targetSpread As FarPoint.Win.Spread.FpSpread)
            ' Rebuilds one spread for the semester named in hakki: loads its weeks, then shows
            ' either the no-data notice or the full table.
            Dim weekStats As List(Of WeekStat)
            Try
                ' 연간시간표 DB에서 주차 자료 직접 로드 (파일 없이)
                weekStats = ComputeWeekStats(
                    DevExpress.WindowsMailClient.Win.Modules.YearTime.YearGridDbReader.ReadWeeks(thak, tban, hakki, tyear, ""))
            Catch
                ' A failed database read is treated as a semester with no weeks, so the sheet
                ' shows the notice instead of throwing.
                weekStats = New List(Of WeekStat)()
            End Try
            Dim weekCount As Integer = weekStats.Count
            Dim totalCols As Integer = GetTotalCols()

            ' The old sheet is discarded and a new SheetView added, so spans, borders and row
            ' counts from a previous grade with a different column count (23 vs 27) cannot linger.
            targetSpread.Sheets.Clear()
            Dim sheet As New FarPoint.Win.Spread.SheetView()
            sheet.SheetName = hakki
            targetSpread.Sheets.Add(sheet)
            targetSpread.ActiveSheetIndex = 0

            ' With no weeks the template is built for one week and ShowNoDataNotice then trims it;
            ' FillData does not run, so no check dialog appears and 학자시간수 keeps its earlier value.
            If weekCount = 0 Then
                SetupTemplate(sheet, 1, totalCols)
                ShowNoDataNotice(sheet, totalCols)
            Else
                SetupTemplate(sheet, weekCount, totalCols)
                FillData(sheet, weekStats, totalCols)
            End If

            ' Read-only defaults go on last so they cover the finished sheet.
            DevExpress.WindowsMailClient.Win.Modules.GridDefaults.ApplyReadOnlyDefaults(targetSpread)
        End Sub

        Private Sub ShowNoDataNotice(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal totalCols As Integer)
            ' Cuts the sheet to the two header rows plus one notice row at index 2 spanning every
            ' column; if the span fails, the text still shows in column 0.
            sheet.RowCount = 3
            Dim r As Integer = FROZEN_ROWS

            sheet.Rows(r).Height = 80.0F

            Try
                sheet.AddSpanCell(r, 0, 1, totalCols)
            Catch
            End Try

            With sheet.Cells(r, 0)
                .Value = "연간시간표 자료가 없습니다.  연간시간표를 먼저 작성하세요."
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                .ForeColor = Color.FromArgb(120, 120, 120)
                .BackColor = Color.White
                .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            End With
        End Sub

        Private Function GetTotalCols() As Integer
            ' Grades 1–2 use columns 0–22 and grades 3–6 columns 0–26, with 비고 last; the column
            ' indices in the other builders assume these counts.
            If thak < 3 Then
                Return 23
            ElseIf thak < 5 Then
                Return 27   ' 3~4학년
            Else
                Return 27   ' 5~6학년
            End If
        End Function

        Private Sub SetupTemplate(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal weekCount As Integer, ByVal totalCols As Integer)
            ' Built-in column and row headers are hidden and sized to zero because the two header
            ' rows are drawn as frozen cells; freezing column 0 keeps the month visible while
            ' scrolling.
            sheet.ColumnCount = totalCols
            sheet.ColumnHeader.Visible = False
            sheet.ColumnHeader.RowCount = 0
            sheet.RowHeader.Visible = False
            sheet.RowHeader.ColumnCount = 0
            sheet.GrayAreaBackColor = EasyEduColors.GridGrayArea
            sheet.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, gridLineColor)
            sheet.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.Flat, gridLineColor)
            sheet.DefaultStyle.Font = fontData

            ' Rows are the headers, one per week and the semester total, plus two on the 2학기 sheet
            ' for 1학기 계 and 합계. Example: 20 weeks on 2학기 gives 25 rows, weeks at 2–21 and totals
            ' at 22, 23 and 24.
            If hakki = "2학기" Then
                sheet.RowCount = FROZEN_ROWS + weekCount + 3
            Else
                sheet.RowCount = FROZEN_ROWS + weekCount + 1
            End If
            sheet.FrozenRowCount = FROZEN_ROWS
            sheet.FrozenColumnCount = 1

            ' Widths are set before the headers, whose spans and texts assume these column
            ' positions.
            SetColumnWidths(sheet, totalCols)
            SetupGroupHeaderRow(sheet, totalCols)
            SetupSubjectHeaderRow(sheet, totalCols)
        End Sub

        Private Sub SetColumnWidths(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal totalCols As Integer)
            ' A width of 0 hides a column but keeps its index, so columns 6, 7, 17 and 19 (grades
            ' 1–2) and 6, 21 and 23 (grades 3–6, plus 12 for grades 3–4) stay addressable while
            ' unseen.
            sheet.Columns(0).Width = 45.0F   ' 월
            sheet.Columns(1).Width = 30.0F   ' 주
            sheet.Columns(2).Width = 110.0F  ' 기간
            sheet.Columns(3).Width = 34.0F   ' 일수
            sheet.Columns(4).Width = 38.0F   ' 공휴
            sheet.Columns(5).Width = 38.0F   ' 수업

            sheet.Columns(6).Width = 0.0F    ' col 6 감춤 (빈 구분열)

            If thak < 3 Then
                sheet.Columns(7).Width = 0.0F    ' 입학초
                sheet.Columns(8).Width = 34.0F   ' 국어
                sheet.Columns(9).Width = 34.0F   ' 수학
                sheet.Columns(10).Width = 34.0F  ' 바생
                sheet.Columns(11).Width = 34.0F  ' 슬생
                sheet.Columns(12).Width = 34.0F  ' 즐생
                sheet.Columns(13).Width = 40.0F  ' 소계
                sheet.Columns(14).Width = 38.0F  ' 학자
                sheet.Columns(15).Width = 38.0F  ' 자율
                sheet.Columns(16).Width = 42.0F  ' 동아리
                sheet.Columns(17).Width = 0.0F   ' 봉사
                sheet.Columns(18).Width = 38.0F  ' 진로
                sheet.Columns(19).Width = 0.0F   ' 안전
                sheet.Columns(20).Width = 40.0F  ' 소계
                sheet.Columns(21).Width = 45.0F  ' 총계
                sheet.Columns(22).Width = 280.0F ' 비고
            Else
                sheet.Columns(7).Width = 34.0F   ' 국어
                sheet.Columns(8).Width = 34.0F   ' 사회
                sheet.Columns(9).Width = 34.0F   ' 도덕
                sheet.Columns(10).Width = 34.0F  ' 수학
                sheet.Columns(11).Width = 34.0F  ' 과학
                ' 실과 is visible only for grades 5–6; grades 3–4 keep the column at width 0 and
                ' FillWeekRow writes "" into it.
                If thak >= 5 Then
                    sheet.Columns(12).Width = 34.0F  ' 실과 (5~6학년)
                Else
                    sheet.Columns(12).Width = 0.0F
                End If
                sheet.Columns(13).Width = 34.0F  ' 체육
                sheet.Columns(14).Width = 34.0F  ' 음악
                sheet.Columns(15).Width = 34.0F  ' 미술
                sheet.Columns(16).Width = 34.0F  ' 영어
                sheet.Columns(17).Width = 40.0F  ' 소계
                sheet.Columns(18).Width = 38.0F  ' 학자
                sheet.Columns(19).Width = 38.0F  ' 자율
                sheet.Columns(20).Width = 42.0F  ' 동아리
                sheet.Columns(21).Width = 0.0F   ' 봉사 (감춤)
                sheet.Columns(22).Width = 38.0F  ' 진로
                sheet.Columns(23).Width = 0.0F   ' col 23 감춤
                sheet.Columns(24).Width = 40.0F  ' 창합
                sheet.Columns(25).Width = 45.0F  ' 총계
                sheet.Columns(26).Width = 280.0F ' 비고
            End If
        End Sub

        Private Sub SetupGroupHeaderRow(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal totalCols As Integer)
            ' Every row-0 cell gets the header style first; spans are added afterwards, and a
            ' spanned block shows its anchor cell's value and style.
            sheet.Rows(0).Height = 40.0F

            Dim bSide As New FarPoint.Win.ComplexBorderSide(headerBorderColor, 1)
            Dim bAll As New FarPoint.Win.ComplexBorder(bSide)

            Dim txtGrp As New FarPoint.Win.Spread.CellType.TextCellType
            txtGrp.WordWrap = True

            For c As Integer = 0 To totalCols - 1
                With sheet.Cells(0, c)
                    .CellType = txtGrp
                    .Font = fontGroupHeader
                    .BackColor = headerBg
                    .ForeColor = headerFore
                    .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    .Border = bAll
                End With
            Next

            ' Columns 0–6 have no second level, so each spans both header rows.
            For c As Integer = 0 To 6
                sheet.AddSpanCell(0, c, 2, 1)
            Next

            sheet.Cells(0, 0).Value = "월"
            sheet.Cells(0, 1).Value = "주"
            sheet.Cells(0, 2).Value = "기  간"
            sheet.Cells(0, 3).Value = "일수"
            sheet.Cells(0, 4).Value = "공휴" & vbCrLf & "일수"
            sheet.Cells(0, 5).Value = "수업" & vbCrLf & "일수"
            sheet.Cells(0, 6).Value = ""

            ' Grades 1–2: 교과활동 spans 8–13 (five subjects and 소계), the 학자 heading spans both rows
            ' in column 14, 창의적체험활동 spans 15–20, and 총계 and 비고 span both rows. Hidden column 7
            ' gets no heading.
            If thak < 3 Then
                sheet.Cells(0, 8).Value = "교과활동"
                sheet.Cells(0, 8).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                sheet.AddSpanCell(0, 8, 1, 6)

                ' Letters are joined with vbLf so narrow columns show one character per line.
                sheet.Cells(0, 14).Value = "학" & vbLf & "교" & vbLf & "자" & vbLf & "율" & vbLf & "과" & vbLf & "정"
                sheet.Cells(0, 14).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                sheet.AddSpanCell(0, 14, 2, 1)
                sheet.Cells(0, 15).Value = "창의적체험활동"
                sheet.Cells(0, 15).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                sheet.AddSpanCell(0, 15, 1, 6)

                sheet.Cells(0, 21).Value = "총계"
                sheet.AddSpanCell(0, 21, 2, 1)
                sheet.Cells(0, 22).Value = "비고"
                sheet.AddSpanCell(0, 22, 2, 1)
            Else
                ' Grades 3–6: 교과활동 spans 7–17 (ten subjects and 소계), 학자 occupies column 18 in both
                ' rows, 창의적체험활동 spans 19–24, and 총계 and 비고 span both rows.
                sheet.Cells(0, 7).Value = "교과활동"
                sheet.Cells(0, 7).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                sheet.AddSpanCell(0, 7, 1, 11)

                sheet.Cells(0, 18).Value = "학" & vbLf & "교" & vbLf & "자" & vbLf & "율" & vbLf & "과" & vbLf & "정"
                sheet.Cells(0, 18).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                sheet.AddSpanCell(0, 18, 2, 1)
                sheet.Cells(0, 19).Value = "창의적체험활동"
                sheet.Cells(0, 19).Font = New Font("맑은 고딕", 8, FontStyle.Bold)
                sheet.AddSpanCell(0, 19, 1, 6)

                sheet.Cells(0, 25).Value = "총계"
                sheet.AddSpanCell(0, 25, 2, 1)
                sheet.Cells(0, 26).Value = "비고"
                sheet.AddSpanCell(0, 26, 2, 1)
            End If
        End Sub

        Private Sub SetupSubjectHeaderRow(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal totalCols As Integer)
            ' Row 1 is 110 high to fit up to five stacked characters; cells covered by two-row
            ' spans are styled as well, but the span's anchor text is what shows.
            sheet.Rows(1).Height = 110.0F

            Dim bSide As New FarPoint.Win.ComplexBorderSide(headerBorderColor, 1)
            Dim bAll As New FarPoint.Win.ComplexBorder(bSide)

            Dim txtSub As New FarPoint.Win.Spread.CellType.TextCellType
            txtSub.WordWrap = True

            For c As Integer = 0 To totalCols - 1
                With sheet.Cells(1, c)
                    .CellType = txtSub
                    .Font = fontSubjectHeader
                    .BackColor = headerBg
                    .ForeColor = headerFore
                    .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    .Border = bAll
                End With
            Next

            ' For grades 1–2 subject headings fill 8–13 and activity headings 15–20; column 14
            ' lies under the 학자 span and column 7 stays empty.
            If thak < 3 Then
                sheet.Cells(1, 8).Value = "국" & vbLf & "어"
                sheet.Cells(1, 9).Value = "수" & vbLf & "학"
                sheet.Cells(1, 10).Value = "바" & vbLf & "생"
                sheet.Cells(1, 11).Value = "슬" & vbLf & "생"
                sheet.Cells(1, 12).Value = "즐" & vbLf & "생"
                sheet.Cells(1, 13).Value = "소" & vbLf & "계"

                sheet.Cells(1, 15).Value = "자" & vbLf & "율" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 16).Value = "동" & vbLf & "아" & vbLf & "리" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 17).Value = "봉" & vbLf & "사" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 18).Value = "진" & vbLf & "로" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 19).Value = "안" & vbLf & "전"
                sheet.Cells(1, 20).Value = "소" & vbLf & "계"
            Else
                ' The 실과 heading is written for grades 3–4 as well; its column has width 0 there.
                sheet.Cells(1, 7).Value = "국" & vbLf & "어"
                sheet.Cells(1, 8).Value = "사" & vbLf & "회"
                sheet.Cells(1, 9).Value = "도" & vbLf & "덕"
                sheet.Cells(1, 10).Value = "수" & vbLf & "학"
                sheet.Cells(1, 11).Value = "과" & vbLf & "학"
                sheet.Cells(1, 12).Value = "실" & vbLf & "과"
                sheet.Cells(1, 13).Value = "체" & vbLf & "육"
                sheet.Cells(1, 14).Value = "음" & vbLf & "악"
                sheet.Cells(1, 15).Value = "미" & vbLf & "술"
                sheet.Cells(1, 16).Value = "영" & vbLf & "어"
                sheet.Cells(1, 17).Value = "소" & vbLf & "계"

                sheet.Cells(1, 19).Value = "자" & vbLf & "율" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 20).Value = "동" & vbLf & "아" & vbLf & "리" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 21).Value = "봉" & vbLf & "사" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 22).Value = "진" & vbLf & "로" & vbLf & "활" & vbLf & "동"
                sheet.Cells(1, 23).Value = ""
                sheet.Cells(1, 24).Value = "소" & vbLf & "계"
            End If
        End Sub

#Region "내부 클래스 및 통계 계산"

        ''' <summary>
        ''' One week's tallies from ComputeWeekStats. Counts has an entry for each subject key of
        ''' the grade plus 학자, 자, 동 and 진; Ip and Undecided count 입학초 and 미정/기타 cells, which enter
        ''' 창합 but have no visible column.
        ''' </summary>
        Private Class WeekStat
            Public 월 As String = ""
            Public 주 As String = ""
            Public 기간 As String = ""
            Public 일수 As Integer = 0
            Public 공휴일수 As Integer = 0
            Public 수업일수 As Integer = 0
            Public Counts As New Dictionary(Of String, Integer)
            Public Ip As Integer = 0
            Public Undecided As Integer = 0
            Public 소계 As Integer = 0
            Public 창합 As Integer = 0
            Public 총계 As Integer = 0
            Public 비고 As String = ""
        End Class

        ''' <summary>
        ''' Turns each database week into a WeekStat by reading its 6×10 cell grid and its weekday
        ''' tags; Nothing gives an empty list. Output keeps input order, and FillData puts stat i in
        ''' row FROZEN_ROWS + i.
        ''' </summary>
        Private Function ComputeWeekStats(weeks As List(Of DevExpress.WindowsMailClient.Win.Modules.YearTime.YearGridWeek)) As List(Of WeekStat)
            Dim result As New List(Of WeekStat)()
            If weeks Is Nothing Then Return result

            Dim 교과영역키() As String
            ' Subject keys per grade band; only these become Counts entries, so a cell holding
            ' another subject adds to 총계 only.
            If thak <= 2 Then
                교과영역키 = {"국", "수", "바", "슬", "즐"}
            ElseIf thak <= 4 Then
                교과영역키 = {"국", "도", "사", "수", "과", "체", "음", "미", "영"}
            Else
                교과영역키 = {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영"}
            End If

            For Each wk In weeks
                Dim st As New WeekStat()
                st.기간 = If(wk.Period, "").Trim()
                st.주 = wk.WeekNo.ToString()
                Dim sm = wk.StartMonth()
                st.월 = If(sm > 0, sm.ToString(), "")
                st.비고 = If(wk.Bigo, "")

                For Each k In 교과영역키
                    st.Counts(k) = 0
                Next
                st.Counts("학자") = 0
                st.Counts("자") = 0
                st.Counts("동") = 0
                st.Counts("진") = 0

                Dim actualClasses As Integer = 0  ' 실제 수업 회수

                ' ── DB 범례 파싱 ──
                For rr As Integer = 0 To 5
                    For cc As Integer = 0 To 9
                        Dim tag = If(wk.Tags(rr, cc), "")
                        ' Cells tagged holiday or vacation are skipped entirely, and text that is
                        ' empty or longer than 4 characters is ignored.
                        If tag = "holiday" OrElse tag = "vacation" Then Continue For
                        Dim raw = (If(wk.Cells(rr, cc), "")).Trim()
                        If raw = "" OrElse raw.Length > 4 Then Continue For
                        Dim baseKey As String = raw
                        ' 영역 판정 (창체월간/시간표/연간계획 동일 룰)
                        Dim 영역 = DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.영역판정(raw)
                        ' Text ChangcheRule classifies into an activity area is counted by area;
                        ' anything else is handled as a subject or special code.
                        If 영역 <> DevExpress.WindowsMailClient.Win.Modules.창체영역.None Then
                            Select Case 영역
                                Case DevExpress.WindowsMailClient.Win.Modules.창체영역.입학초
                                    st.Ip += 1 : actualClasses += 1
                                Case DevExpress.WindowsMailClient.Win.Modules.창체영역.미정, DevExpress.WindowsMailClient.Win.Modules.창체영역.기타
                                    st.Undecided += 1 : actualClasses += 1
                                Case Else ' 자율/동아리/봉사/진로 → 컬럼에 표시
                                    ' The area's column key counts only if Counts has that key,
                                    ' but actualClasses rises in every area branch, so an area
                                    ' without a column still adds to 총계.
                                    Dim k As String = DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.영역열키(raw)
                                    If st.Counts.ContainsKey(k) Then st.Counts(k) += 1
                                    actualClasses += 1
                            End Select
                        Else
                            ' 교과/특수: baseKey 로 Counts 에 합산
                            If raw = "학" Then baseKey = "학자"
                            ' "학" is stored under 학자; "통" on grades 1–2 is dropped completely, not
                            ' even counted in 총계.
                            If raw = "통" AndAlso thak <= 2 Then Continue For
                            ' If 영역판정 returns None for them, a grade 1 week holding 국×3, 수×2, 학×1
                            ' and 행×1 gives 국 3, 수 2, 학자 1 and actualClasses 6; 행, like 휴, 대 and
                            ' 재, is excluded, while any other unlisted code adds 1 to
                            ' actualClasses only.
                            If st.Counts.ContainsKey(baseKey) Then
                                st.Counts(baseKey) += 1 : actualClasses += 1
                            ElseIf baseKey <> "휴" AndAlso baseKey <> "대" AndAlso baseKey <> "행" AndAlso baseKey <> "재" Then
                                actualClasses += 1
                            End If
                        End If
                    Next
                Next

                ' 시수표: 실제 수업 회수 기준
                st.총계 = actualClasses

                ' 창합 sums 자, 동 and 진 with Undecided and Ip; 소계 sums only the grade's subject keys,
                ' so 학자 appears in neither and only in 총계. In the example above: 소계 5, 창합 0, 총계 6.
                st.창합 = st.Counts("자") + st.Counts("동") + st.Counts("진") + st.Undecided + st.Ip
                For Each k In 교과영역키
                    st.소계 += st.Counts(k)
                Next

                ' 일수/수업일수/공휴일수 — 주차의 실제 데이터(DayTag)에서 계산
                Dim holCount As Integer = 0
                ' Only weekday tags 0–4 are read; each holiday adds one to 공휴일수.
                For dd As Integer = 0 To 4 ' 월~금
                    If wk.DayTag(dd) = "holiday" Then holCount += 1
                Next
                st.공휴일수 = holCount

                ' A non-negative wk.Days wins; otherwise weekdays that are neither holiday nor
                ' vacation are counted. Example: Days -1, Monday holiday, Friday vacation gives 공휴
                ' 1, 수업 3 and 일수 4, the vacation day in neither.
                If wk.Days >= 0 Then
                    st.수업일수 = wk.Days   ' 시수표 법정산정분 우선
                Else
                    ' 산정분 없으면 월~금 실제 데이터에서 센다 (공휴·방학 제외)
                    Dim work As Integer = 0
                    For dd As Integer = 0 To 4
                        Dim tag = wk.DayTag(dd)
                        If tag <> "holiday" AndAlso tag <> "vacation" Then work += 1
                    Next
                    st.수업일수 = work
                End If
                st.일수 = st.수업일수 + st.공휴일수
                result.Add(st)
            Next
            Return result
        End Function

#End Region

        Private Sub FillData(ByVal sheet As FarPoint.Win.Spread.SheetView,
                             ByVal stats As List(Of WeekStat),
                             ByVal totalCols As Integer)
            ' Writes one row per week while accumulating column totals, then the semester total,
            ' the annual rows on 2학기, month merging, thick borders and the 창합 check. Row borders
            ' are set first because ApplyThickBorders overwrites some of them later.
            Dim bSide As New FarPoint.Win.ComplexBorderSide(gridLineColor, 1)
            Dim bAll As New FarPoint.Win.ComplexBorder(bSide)
            Dim weekCount As Integer = stats.Count

            ' acc has one slot per sheet column so FillTotalRow can print acc(c) straight into
            ' column c; columns never accumulated print 0.
            Dim acc(totalCols - 1) As Integer

            For wi As Integer = 0 To weekCount - 1
                Dim r As Integer = FROZEN_ROWS + wi
                sheet.Rows(r).Height = 46.0F

                ' Week backgrounds alternate white and a very light blue, starting white at the
                ' first week.
                Dim bg As Color = If(wi Mod 2 = 0, Color.White, Color.FromArgb(CType(CType(250, Byte), Integer), CType(CType(251, Byte), Integer), CType(CType(253, Byte), Integer)))
                FillWeekRow(sheet, r, stats(wi), bg, acc)

                ' 행 테두리
                For c2 As Integer = 0 To totalCols - 1
                    sheet.Cells(r, c2).Border = bAll
                Next
            Next

            ' hr is the row just after the last week, matching the +1 in SetupTemplate; after its
            ' total row, 학자시간수 takes this sheet's 학자 total (column 14 or 18).
            Dim hr As Integer = FROZEN_ROWS + weekCount
            sheet.Rows(hr).Height = 40.0F
            FillTotalRow(sheet, hr, acc, bAll, totalCols, $"{hakki} 계")

            '학자시간수 세팅
            If thak < 3 Then
                학자시간수 = acc(14)
            Else
                학자시간수 = acc(18)
            End If

            ' Only the 2학기 sheet fills the two extra rows that SetupTemplate reserved for it.
            If hakki = "2학기" Then
                Fill2HakkiAnnualRows(sheet, weekCount, acc, bAll, totalCols)
            End If
            ' 2 + weekCount is the row after the last week and MergeMonth treats it as an
            ' exclusive end, so total rows never join a month span.
            MergeMonth(sheet, 2 + weekCount)
            ApplyThickBorders(sheet, totalCols)
            ' The check runs last because it reads back the cell text written above.
            ValidateSisu(sheet, weekCount, acc, totalCols, stats)
        End Sub

        Private Sub FillWeekRow(ByVal sheet As FarPoint.Win.Spread.SheetView,
                                ByVal r As Integer,
                                ByVal st As WeekStat,
                                ByVal bg As Color,
                                ByRef acc() As Integer)

            ' Cells follow SetColumnWidths' positions; counts go through NZ and show "." for zero,
            ' while 일수, 수업일수, 소계, 창합 and 총계 always show digits. The week is added to acc at the
            ' end.
            SV(sheet, r, 0, st.월, bg)
            SV(sheet, r, 1, st.주, bg)
            SV(sheet, r, 2, st.기간, bg)
            SV(sheet, r, 3, st.일수.ToString(), bg)
            SV(sheet, r, 4, NZ(st.공휴일수), bg)
            SV(sheet, r, 5, st.수업일수.ToString(), bg)
            SV(sheet, r, 6, "", bg)

            If thak < 3 Then
                ' Column 7 (입학초) is hidden for grades 1–2. It shows the count on the 1학기 sheet and
                ' 0 on the 2학기 sheet whatever st.Ip holds.
                SV(sheet, r, 7, If(hakki = "2학기", "0", NZ(st.Ip)), bg)
                SV(sheet, r, 8, NZ(st.Counts("국")), bg)
                SV(sheet, r, 9, NZ(st.Counts("수")), bg)
                SV(sheet, r, 10, NZ(st.Counts("바")), bg)
                SV(sheet, r, 11, NZ(st.Counts("슬")), bg)
                SV(sheet, r, 12, NZ(st.Counts("즐")), bg)
                SV(sheet, r, 13, st.소계.ToString(), bg)
                SV(sheet, r, 14, NZ(st.Counts("학자")), bg)
                SV(sheet, r, 15, NZ(st.Counts("자")), bg)
                SV(sheet, r, 16, NZ(st.Counts("동")), bg)
                ' Columns 17 and 19 are not written for grades 1–2 and stay empty, which
                ' ValidateSisu reads as 0.
                SV(sheet, r, 18, NZ(st.Counts("진")), bg)
                SV(sheet, r, 20, st.창합.ToString(), bg)
                SV(sheet, r, 21, st.총계.ToString(), bg)

                SetBigoCell(sheet, r, 22, st.비고, bg)
            Else
                SV(sheet, r, 7, NZ(st.Counts("국")), bg)
                SV(sheet, r, 8, NZ(st.Counts("사")), bg)
                SV(sheet, r, 9, NZ(st.Counts("도")), bg)
                SV(sheet, r, 10, NZ(st.Counts("수")), bg)
                SV(sheet, r, 11, NZ(st.Counts("과")), bg)
                ' Grades 3–4 get "" in the hidden 실과 column.
                SV(sheet, r, 12, If(thak >= 5, NZ(st.Counts("실")), ""), bg)
                SV(sheet, r, 13, NZ(st.Counts("체")), bg)
                SV(sheet, r, 14, NZ(st.Counts("음")), bg)
                SV(sheet, r, 15, NZ(st.Counts("미")), bg)
                SV(sheet, r, 16, NZ(st.Counts("영")), bg)
                SV(sheet, r, 17, st.소계.ToString(), bg)
                SV(sheet, r, 18, NZ(st.Counts("학자")), bg)
                SV(sheet, r, 19, NZ(st.Counts("자")), bg)
                SV(sheet, r, 20, NZ(st.Counts("동")), bg)
                ' 봉사 column 21 always shows ".", which SI reads back as 0 during the check.
                SV(sheet, r, 21, ".", bg)
                SV(sheet, r, 22, NZ(st.Counts("진")), bg)
                SV(sheet, r, 24, st.창합.ToString(), bg)
                SV(sheet, r, 25, st.총계.ToString(), bg)

                SetBigoCell(sheet, r, 26, st.비고, bg)
            End If

            ' The additions go into the array owned by the caller, FillData or
            ' Fill2HakkiAnnualRows.
            AddStatToAcc(acc, st)
        End Sub

        Private Sub AddStatToAcc(ByRef acc() As Integer, st As WeekStat)
            ' Adds a week at the same column indices FillWeekRow writes, so totals line up under
            ' their columns; Ip counts only for grades 1–2 and 실 only for grades 5–6.
            acc(3) += st.일수
            acc(4) += st.공휴일수
            acc(5) += st.수업일수

            If thak < 3 Then
                acc(7) += st.Ip
                acc(8) += st.Counts("국")
                acc(9) += st.Counts("수")
                acc(10) += st.Counts("바")
                acc(11) += st.Counts("슬")
                acc(12) += st.Counts("즐")
                acc(13) += st.소계
                acc(14) += st.Counts("학자")
                acc(15) += st.Counts("자")
                acc(16) += st.Counts("동")
                acc(18) += st.Counts("진")
                acc(20) += st.창합
                acc(21) += st.총계
            Else
                acc(7) += st.Counts("국")
                acc(8) += st.Counts("사")
                acc(9) += st.Counts("도")
                acc(10) += st.Counts("수")
                acc(11) += st.Counts("과")
                If thak >= 5 Then acc(12) += st.Counts("실")
                acc(13) += st.Counts("체")
                acc(14) += st.Counts("음")
                acc(15) += st.Counts("미")
                acc(16) += st.Counts("영")
                acc(17) += st.소계
                acc(18) += st.Counts("학자")
                acc(19) += st.Counts("자")
                acc(20) += st.Counts("동")
                acc(22) += st.Counts("진")
                acc(24) += st.창합
                acc(25) += st.총계
            End If
        End Sub

        ''' <summary>
        ''' 시수표 비고 셀 - 긴 텍스트 줄바꿈, 좁은 폰트로 표시
        ''' </summary>
        Private Sub SetBigoCell(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal r As Integer, ByVal c As Integer,
                                ByVal val As String, ByVal bg As Color)
            ' An out-of-range column is ignored. The cell gets a wrapping multiline type and small
            ' grey left-aligned text so long notes fit the 280-wide column.
            If c < 0 OrElse c >= sheet.ColumnCount Then Return
            Dim txtType As New FarPoint.Win.Spread.CellType.TextCellType
            txtType.WordWrap = True
            txtType.Multiline = True
            With sheet.Cells(r, c)
                .Value = val
                .BackColor = bg
                .ForeColor = Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer))
                .Font = New Font("맑은 고딕", 6.5!)
                .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                .CellType = txtType
            End With
        End Sub

        Private Sub FillTotalRow(ByVal sheet As FarPoint.Win.Spread.SheetView,
                                 ByVal hrRow As Integer,
                                 ByVal acc() As Integer,
                                 ByVal border As FarPoint.Win.ComplexBorder,
                                 ByVal totalCols As Integer,
                                 ByVal label As String)
            ' Bold grey text on the grey total background; columns 3 through 총계 print acc
            ' directly, hidden ones included, while 비고 is left blank and not bolded. The whole row
            ' then gets the thin border.
            Dim hpBg As Color = hapgyeBg

            SC(sheet, hrRow, 0, "", hpBg, True)
            SC(sheet, hrRow, 1, "", hpBg, True)
            SC(sheet, hrRow, 2, label, hpBg, True)

            If thak < 3 Then
                For c As Integer = 3 To 21
                    SC(sheet, hrRow, c, acc(c).ToString(), hpBg, True)
                Next
                SC(sheet, hrRow, 22, "", hpBg, False)
            Else
                For c As Integer = 3 To 25
                    SC(sheet, hrRow, c, acc(c).ToString(), hpBg, True)
                Next
                SC(sheet, hrRow, 26, "", hpBg, False)
            End If

            For c As Integer = 0 To totalCols - 1
                sheet.Cells(hrRow, c).Border = border
            Next
        End Sub

        Private Sub Fill2HakkiAnnualRows(ByVal sheet As FarPoint.Win.Spread.SheetView,
                                         ByVal weekCount As Integer,
                                         ByVal acc2hakki() As Integer,
                                         ByVal border As FarPoint.Win.ComplexBorder,
                                         ByVal totalCols As Integer)
            ' Two rows after 2학기 계: 1학기 계, recomputed from the database rather than read from
            ' fpSpread1, and 합계, the column-wise sum. If the read fails or finds no weeks, both
            ' rows show only their labels.
            Dim r1Row As Integer = FROZEN_ROWS + weekCount + 1
            Dim r2Row As Integer = FROZEN_ROWS + weekCount + 2

            Dim acc1hakki(totalCols - 1) As Integer
            Dim weekCount1 As Integer = 0

            Try
                ' 1학기 주차 데이터 — 연간시간표 DB 직접 로드 (파일 없이)
                Dim stats1 = ComputeWeekStats(
                    DevExpress.WindowsMailClient.Win.Modules.YearTime.YearGridDbReader.ReadWeeks(thak, tban, "1학기", tyear, ""))
                weekCount1 = stats1.Count
                For Each st In stats1
                    AddStatToAcc(acc1hakki, st)
                Next
            Catch
                weekCount1 = 0
            End Try

            Dim has1 As Boolean = (weekCount1 > 0)
            sheet.Rows(r1Row).Height = 40.0F

            SC(sheet, r1Row, 0, "", hapgyeBg, True)
            SC(sheet, r1Row, 1, "", hapgyeBg, True)
            SC(sheet, r1Row, 2, "1학기 계", hapgyeBg, True)

            ' jColStart is the 비고 column and jColEnd the 총계 column; values fill 3..jColEnd and 비고
            ' is blanked.
            Dim jColStart As Integer = If(thak < 3, 22, 26)
            Dim jColEnd As Integer = If(thak < 3, 21, 25)

            If has1 AndAlso weekCount1 > 0 Then
                For c As Integer = 3 To jColEnd
                    SC(sheet, r1Row, c, acc1hakki(c).ToString(), hapgyeBg, True)
                Next
            Else
                For c As Integer = 3 To jColEnd
                    SC(sheet, r1Row, c, "", hapgyeBg, False)
                Next
            End If
            SC(sheet, r1Row, jColStart, "", hapgyeBg, False)

            For c As Integer = 0 To totalCols - 1
                sheet.Cells(r1Row, c).Border = border
            Next

            ' ── 2행: 합 계 (1학기 + 2학기 합산) ──
            Dim r2Bg As Color = Color.FromArgb(CType(CType(230, Byte), Integer), CType(CType(240, Byte), Integer), CType(CType(250, Byte), Integer))
            sheet.Rows(r2Row).Height = 40.0F

            SC(sheet, r2Row, 0, "", r2Bg, True)
            SC(sheet, r2Row, 1, "", r2Bg, True)
            SC(sheet, r2Row, 2, "합  계", r2Bg, True)

            If has1 AndAlso weekCount1 > 0 Then
                For c As Integer = 3 To jColEnd
                    ' Example: 국 totals of 100 in 1학기 and 95 in 2학기 put 195 in 합계; both arrays use
                    ' the same indices because AddStatToAcc fills them alike.
                    Dim sum As Integer = acc2hakki(c) + acc1hakki(c)
                    SC(sheet, r2Row, c, sum.ToString(), r2Bg, True)
                Next
            Else
                For c As Integer = 3 To jColEnd
                    SC(sheet, r2Row, c, "", r2Bg, False)
                Next
            End If
            SC(sheet, r2Row, jColStart, "", r2Bg, False)

            For c As Integer = 0 To totalCols - 1
                sheet.Cells(r2Row, c).Border = border
            Next
        End Sub

        Private Sub ApplyThickBorders(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal totalCols As Integer)
            ' Draws a 2-pixel dark right edge after the listed columns on every row from the first
            ' week to the last total row, and on the header rows. It must run after the row
            ' borders are set, since it replaces them in these columns.
            Dim bGray As New FarPoint.Win.ComplexBorderSide(gridLineColor, 1)
            Dim bHead As New FarPoint.Win.ComplexBorderSide(headerBorderColor, 1)
            Dim bThick As New FarPoint.Win.ComplexBorderSide(Color.FromArgb(CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(80, Byte), Integer)), 2)

            ' The sides are given as left, top, right, bottom, so only the right edge is thick.
            Dim bigoBorder As New FarPoint.Win.ComplexBorder(bGray, bGray, bThick, bGray)

            Dim thickCols() As Integer
            If thak < 3 Then
                ' For grades 1–2 the edges fall after 수업일수 (5), 소계 (13), 학자 (14), the activity 소계
                ' (20) and 총계 (21); grades 3–6 use 6, 17, 18, 24 and 25.
                thickCols = {5, 13, 14, 20, 21}
            Else
                thickCols = {6, 17, 18, 24, 25}
            End If

            For Each colIdx As Integer In thickCols
                If colIdx < 0 OrElse colIdx >= sheet.ColumnCount Then Continue For

                For r As Integer = FROZEN_ROWS To sheet.RowCount - 1
                    sheet.Cells(r, colIdx).Border = bigoBorder
                Next

                For r As Integer = 0 To 1
                    ' A header cell inside a span gets the thick edge only when its column is the
                    ' span's last, applied to the anchor cell whose border the span draws. Example
                    ' grade 1: column 13 lies in the row-0 span from 8 of 6 columns, 8+6-1 = 13,
                    ' so cell (0,8) gets it.
                    Dim spanRange = sheet.GetSpanCell(r, colIdx)
                    If spanRange IsNot Nothing Then
                        If colIdx = spanRange.Column + spanRange.ColumnCount - 1 Then
                            sheet.Cells(spanRange.Row, spanRange.Column).Border =
                                New FarPoint.Win.ComplexBorder(bHead, bHead, bThick, bHead)
                        End If
                    Else
                        sheet.Cells(r, colIdx).Border =
                            New FarPoint.Win.ComplexBorder(bHead, bHead, bThick, bHead)
                    End If
                Next
            Next
        End Sub

        ''' <summary>
        ''' Checks each week row: the activity column cells plus the week's 미정/기타 and 입학초
        ''' counts must add up to the 창합 cell. All failing weeks give one
        ''' message per sheet. Each semester is built separately, so one grade change can show two
        ''' dialogs.
        ''' </summary>
        Private Sub ValidateSisu(ByVal sheet As FarPoint.Win.Spread.SheetView,
                                 ByVal weekCount As Integer,
                                 ByVal acc() As Integer,
                                 ByVal totalCols As Integer,
                                 ByVal 검증Stats As List(Of WeekStat))

            Dim msgs As New StringBuilder()
            Dim allOk As Boolean = True

            If weekCount = 0 Then
                msgs.AppendLine("데이터가 없습니다. 연간시간표를 확인하여 주십시오.")
            End If

            If thak < 3 Then
                For wi As Integer = 0 To weekCount - 1
                    Dim r As Integer = FROZEN_ROWS + wi

                    ' Values are read back from the sheet through SS and SI, so "." and blanks
                    ' count 0; Undecided and Ip come from the stats. Example: 자 2, 동 1, 진 ".",
                    ' Undecided 1, Ip 0 sum to 4, so a 창합 cell of "4" passes.
                    Dim vCol7 As Integer = 검증Stats(wi).Ip + 검증Stats(wi).Undecided
                    Dim v자 As Integer = SI(SS(sheet.Cells(r, 15).Value))
                    Dim v동 As Integer = SI(SS(sheet.Cells(r, 16).Value))
                    Dim v봉 As Integer = SI(SS(sheet.Cells(r, 17).Value))
                    Dim v진 As Integer = SI(SS(sheet.Cells(r, 18).Value))
                    Dim v안 As Integer = SI(SS(sheet.Cells(r, 19).Value))
                    Dim v창 As Integer = SI(SS(sheet.Cells(r, 20).Value))

                    Dim calc As Integer = vCol7 + v자 + v동 + v봉 + v진 + v안
                    If calc <> v창 Then allOk = False
                Next
            Else
                For wi As Integer = 0 To weekCount - 1
                    Dim r As Integer = FROZEN_ROWS + wi

                    Dim v자_g6 As Integer = SI(SS(sheet.Cells(r, 19).Value))
                    Dim v동_g6 As Integer = SI(SS(sheet.Cells(r, 20).Value))
                    Dim v봉_g6 As Integer = SI(SS(sheet.Cells(r, 21).Value))
                    Dim v진_g6 As Integer = SI(SS(sheet.Cells(r, 22).Value))
                    Dim v창_g6 As Integer = SI(SS(sheet.Cells(r, 24).Value))

                    Dim calc_g6 As Integer = v자_g6 + v동_g6 + v봉_g6 + v진_g6 + 검증Stats(wi).Undecided + 검증Stats(wi).Ip

                    If calc_g6 <> v창_g6 Then allOk = False
                Next
            End If

            ' Any number of failing weeks adds one line; the weeks themselves are not listed.
            If Not allOk Then
                msgs.AppendLine("창체 시수가 맞지 않습니다 — 빨간 칸을 확인하세요.")
            End If

            ' The dialog appears only when there is a message; its title names grade, class label
            ' and semester.
            If msgs.Length > 0 Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(msgs.ToString().TrimEnd(),
                    $"{thak}학년 {AppSettings.반라벨(tban)} {hakki} 시수 확인",
                    MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End If
        End Sub

        Private Sub MergeMonth(ByVal sheet As FarPoint.Win.Spread.SheetView, ByVal lastRow As Integer)
            ' Spans equal, non-empty month values in column 0 down consecutive rows. Example:
            ' months 3,3,3,4,4 in rows 2–6 give a 3-row span at row 2 and a 2-row span at row 5;
            ' an empty value never joins a span.
            If lastRow <= FROZEN_ROWS Then Return

            Dim startRow As Integer = FROZEN_ROWS
            Dim currVal As String = SS(sheet.Cells(startRow, 0).Value)
            Dim cnt As Integer = 1

            For r As Integer = 3 To lastRow - 1
                Dim val As String = SS(sheet.Cells(r, 0).Value)
                If val = currVal AndAlso val <> "" Then
                    cnt += 1
                Else
                    If cnt > 1 Then sheet.AddSpanCell(startRow, 0, cnt, 1)
                    startRow = r : currVal = val : cnt = 1
                End If
            Next
            If cnt > 1 Then sheet.AddSpanCell(startRow, 0, cnt, 1)
        End Sub

        Private Function NZ(ByVal v As Integer) As String
            ' Zero or negative gives "."; SI turns "." back into 0, so values survive the trip
            ' through the sheet.
            Return If(v > 0, v.ToString(), ".")
        End Function

        Private Sub SV(ByVal s As FarPoint.Win.Spread.SheetView, ByVal r As Integer, ByVal c As Integer, ByVal v As String, ByVal bg As Color)
            ' Out-of-range columns are ignored, so grade-specific writes cannot fail on the
            ' narrower sheet; text is black and centred.
            If c < 0 OrElse c >= s.ColumnCount Then Return
            With s.Cells(r, c)
                .Value = v : .BackColor = bg : .ForeColor = Color.Black
                .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            End With
        End Sub

        Private Sub SC(ByVal s As FarPoint.Win.Spread.SheetView, ByVal r As Integer, ByVal c As Integer, ByVal v As String, ByVal bg As Color, ByVal b As Boolean)
            ' Variant for total rows; b sets bold 9-point text, and when False the font is left as
            ' it was.
            If c < 0 OrElse c >= s.ColumnCount Then Return
            With s.Cells(r, c)
                .Value = v : .BackColor = bg
                ' totalTextGrey is used as every RGB component, giving grey text in total rows.
                .ForeColor = Color.FromArgb(CType(CType(totalTextGrey, Byte), Integer), CType(CType(totalTextGrey, Byte), Integer), CType(CType(totalTextGrey, Byte), Integer))
                If b Then .Font = New Font("맑은 고딕", 9.0!, FontStyle.Bold)
                .HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                .VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
            End With
        End Sub

        Private Function DZ(ByVal v As String) As String
            ' Nothing, "" or "0" after trimming gives "."; anything else is returned unchanged,
            ' spaces included.
            Return If(String.IsNullOrEmpty(v) OrElse v.Trim() = "0", ".", v)
        End Function

        Private Function SS(ByVal v As Object) As String
            ' Nothing gives ""; any other value becomes its trimmed string.
            Return If(v Is Nothing, "", v.ToString().Trim())
        End Function

        Private Function SI(ByVal v As String) As Integer
            ' Nothing, "" and "." give 0, and text TryParse cannot read also gives 0 because n
            ' stays 0 on failure.
            If String.IsNullOrEmpty(v) OrElse v = "." Then Return 0
            Dim n As Integer = 0 : Integer.TryParse(v.Trim(), n) : Return n
        End Function
    End Class
End Namespace
