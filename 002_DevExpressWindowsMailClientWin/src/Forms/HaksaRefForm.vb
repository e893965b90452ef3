' Shows other schools' academic calendars as reference in three FarPoint grids: a fixed list of
' school events, a holiday list and a statistics view. A second constructor opens the same form in
' an auto-draft wizard mode and hides the search strip. The parameterless constructor fills the
' item combo, styles the buttons, builds the grids through the shared helpers and then wires the
' events, so no handler fires while the form is being set up. Search and wizard progress are kept
' in fields shared by the handlers: the school list with its index, the current event and holiday
' rows, and the wizard's step, options and draft plans.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa
Imports System.IO
Imports FarPoint.Win.Spread
Imports System.Text
Imports DevExpress.LookAndFeel

Namespace Forms
Partial Public Class HaksaRefForm
    Inherits EduXtraForm

    Private components As System.ComponentModel.IContainer

    Friend WithEvents pnlTop As Panel
    Friend WithEvents lblTitle As Label
    Friend WithEvents btnSearch As Button
    Friend WithEvents btnPrev As Button
    Friend WithEvents btnNext As Button
    Friend WithEvents txtSchool As TextBox

    ''' <summary>
    ''' This is added to the combo first, so it is the item selected at startup (index 0).
    ''' </summary>
    Private Const SUSILSU_ITEM As String = "수업일수"

    ''' <summary>
    ''' The order of this array is the row order of the event grid. Item i goes in row i + 1 because
    ''' row 0 is the header.
    ''' </summary>
    Private ReadOnly haksaItems As String() = New String() _
        {"시업식", "입학식", "여름방학식", "여름개학식", "1학기종료일", "2학기시작일",
         "겨울방학식", "겨울개학식", "졸업식", "종업식"}

    ''' <summary>
    ''' These go into the combo after SUSILSU_ITEM and before DIST_ITEM and GAEGYO_ITEM, which gives
    ''' 12 entries in all.
    ''' </summary>
    Private ReadOnly statItems As String() = New String() _
        {"시업식", "입학식", "여름방학식", "여름개학식", "겨울방학식", "겨울개학식",
         "졸업식", "종업식", "재량휴업일"}

    Private Const DIST_ITEM As String = "재량휴업일 며칠?"
    Private Const GAEGYO_ITEM As String = "개교기념일"

    Private distMode As Boolean = False

    Private schools As New List(Of String())()
    Private idx As Integer = -1
    Private busy As Boolean = False
    Private statMode As Boolean = False
    Private curHaksa As New List(Of Dictionary(Of String, String))()
    Private curGong As New List(Of Dictionary(Of String, String))()
    Private _gongMenu As ContextMenuStrip = Nothing
    Private curSusilsu As String = ""

    ''' <summary>
    ''' The self-advance timer sets this to True when the wizard moves past WIZ_LAST, just before it
    ''' closes the form.
    ''' </summary>
    Public ReadOnly Property Applied As Boolean
        Get
            Return _applied
        End Get
    End Property

    Private _applied As Boolean = False

    ''' <summary>
    ''' This is ReadOnly but still assignable in the constructor, which sets it after chaining to
    ''' New().
    ''' </summary>
    Private ReadOnly _startAutoDraft As Boolean = False

    Private Declare Function GetWindowRect Lib "user32.dll" (ByVal hWnd As IntPtr, ByRef r As RECT) As Boolean
    Private Declare Function SetWindowPos Lib "user32.dll" Alias "SetWindowPos" (ByVal hWnd As IntPtr, ByVal after As IntPtr, ByVal x As Integer, ByVal y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal flags As UInteger) As Boolean
    Private _화살표원색 As New Dictionary(Of Button, Tuple(Of Color, Color))

    Private fillingHaksa As Boolean = False

    Private draftSeed As Integer = 0
    Private draftMode As Boolean = False
    ''' <summary>
    ''' Wiz자가진행 treats a wizardStep above WIZ_LAST as the end of the wizard.
    ''' </summary>
    Private Const WIZ_LAST As Integer = 4
    Private Const WIZ_RESULT As Integer = 5
    Private wizardStep As Integer = 0
    Private wizYear As Integer = 0
    Private wizDays As Integer = -1
    Private WizSemester1Option As Integer = 0
    Private WizSemester2Option As Integer = 0
    Private wiz종업 As Date = Date.MinValue
    Private wizCache As HaksaAutoDraft.StatCache = Nothing
    Private draftPlans As List(Of HaksaAutoDraft.DraftResult) = Nothing
    Private draftIdx As Integer = -1
    Private detailMode As Boolean = False
    Private wizSelRow As Integer = -1
    Private ReadOnly wizRowValues As New List(Of Object)()
    Private ReadOnly wizSavedBounds As New Dictionary(Of Control, Rectangle)()
    Private ReadOnly WIZ_SEL As Color = Color.FromArgb(198, 239, 206)
    Private ReadOnly WIZ_DIFF As Color = Color.FromArgb(255, 224, 178)

    ''' <summary>
    ''' Me.New() must run first, because InitializeComponent creates lblTitle and the controls that
    ''' HideSearchStrip moves.
    ''' </summary>
    Public Sub New(startAutoDraft As Boolean)
        Me.New()
        _startAutoDraft = startAutoDraft
        If startAutoDraft Then
            Me.Text = "학사일정 자동으로 짜기 · " & AppSettings.gYear & "학년도"
            lblTitle.Text = "🪄 학사일정 자동으로 짜기"
            HideSearchStrip()
        End If
    End Sub

    ''' <summary>
    ''' Copies the owner's screen rectangle onto this form. For example, an owner at
    ''' (100,50)-(1300,850) gives position 100,50 and size 1200×800. It does nothing without a live
    ''' owner, and API errors are swallowed.
    ''' </summary>
    Private Sub MatchOwnerBounds()
        Try
            If Me.Owner Is Nothing OrElse Me.Owner.IsDisposed Then Exit Sub
            Dim r As New RECT()
            If GetWindowRect(Me.Owner.Handle, r) Then
                ' SWP_NOACTIVATE(0x10) | SWP_NOZORDER(0x4): 위치·크기만
                SetWindowPos(Me.Handle, IntPtr.Zero, r.Left, r.Top, r.Right - r.Left, r.Bottom - r.Top, &H10 Or &H4)
            End If
        Catch
        End Try
    End Sub

    Private Sub HideSearchStrip()
        ' The gap is the panel height left below the title plus a 4px margin. For example, a 90px
        ' panel with lblTitle.Bottom = 40 gives a gap of 46.
        Dim gap = pnlTop.Height - (lblTitle.Bottom + 4)
        ' With no spare height there is nothing to collapse, so the search controls stay visible.
        If gap <= 0 Then Exit Sub
        Dim hide As Control() = {btnSearch, btnPrev, lblPos, btnNext, txtSchool, cboItem, chkMyRegion, btnStat, lblSchool}
        For Each c In hide : c.Visible = False : Next
        ' The panel shrinks by the gap and the wizard panel moves up by the same amount.
        pnlTop.Height -= gap
        pnlWizard.Top -= gap
        For Each c As Control In New Control() {fpStat, fpHaksa, pnlDays, fpGong}
            ' Each grid or panel moves up by the gap and grows by it, so its bottom edge stays
            ' where it was.
            c.SetBounds(c.Left, c.Top - gap, c.Width, c.Height + gap)
        Next
    End Sub

    Public Sub New()
        InitializeComponent()
        Me.Text = "학사일정 참고자료 보기 · " & AppSettings.gYear & "학년도"
        lblTitle.Text = "다른 학교 학사일정 참고"

        cboItem.Items.Add(SUSILSU_ITEM)
        cboItem.Items.AddRange(statItems)
        cboItem.Items.Add(DIST_ITEM)
        cboItem.Items.Add(GAEGYO_ITEM)
        ' This selection is made before the SelectedIndexChanged handler is attached, so
        ' RefreshStatView does not run here. That is why the button text is set explicitly on the
        ' next line.
        cboItem.SelectedIndex = 0
        UpdateStatButtonText()

        ' 버튼들 — 프로젝트 표준 프리미엄 버튼 디자인
        For Each b In New Button() {btnSearch, btnPrev, btnNext, btnStat, btnApply, btnCancel, btnWizBack, btnWizNext, btnOtherPlan, btnDetail, btnWizClose}
            ' Each button is styled in its own Try, so one failure does not leave the rest
            ' unstyled.
            Try : EasyEduDesign.ApplyPremiumButton(b, b.BackColor, 10, b.ForeColor) : Catch : End Try
        Next

        ' The grids are built before the handlers are attached. fpStat's SizeChanged is not wired
        ' yet, so SetupStatGrid sizes its columns directly.
        SetupHaksaGrid()
        SetupGongGrid()
        SetupStatGrid()

        ' 검색 이벤트
        AddHandler btnSearch.Click, AddressOf OnSearchClick
        AddHandler btnPrev.Click, AddressOf OnPrevClick
        AddHandler btnNext.Click, AddressOf OnNextClick
        AddHandler btnStat.Click, AddressOf OnStatClick
        AddHandler btnApply.Click, AddressOf OnApplyClick
        AddHandler btnCancel.Click, AddressOf CloseForm
        AddHandler cboItem.SelectedIndexChanged, AddressOf RefreshStatView
        AddHandler chkMyRegion.CheckedChanged, AddressOf RunStatIfEnabled
        AddHandler fpStat.SizeChanged, AddressOf ApplyStatColumnFit
        AddHandler txtSchool.KeyDown, Sub(s, e)
                                          ' SuppressKeyPress stops the Enter key from reaching the
                                          ' textbox, so pressing Enter only starts the search.
                                          If e.KeyCode = Keys.Enter Then
                                              e.SuppressKeyPress = True
                                              OnSearchClick(Nothing, Nothing)
                                          End If
                                      End Sub
        ' The start routine waits until the window is shown.
        AddHandler Me.Shown, AddressOf StartAutoDraftOrSearch
    End Sub

    ' [마법사 자가진행] 환경변수 EASYEDU_WIZAUTO=n : 4초마다 1단계 전진, 최대 n회. 눈으로 흐름 보면서 검증용
    Private Sub Wiz자가진행()
        Dim 분 As String = Environment.GetEnvironmentVariable("EASYEDU_WIZAUTO")
        Dim n As Integer = 0
        ' A missing variable becomes an empty string and fails TryParse. Zero or a negative value
        ' also exits, so the timer is only created for a positive count.
        If Not Integer.TryParse((If(분, "")).Trim(), n) OrElse n <= 0 Then Exit Sub
        Dim 누적 As Integer = 0
        Dim 타이머 As New Timer() With {.Interval = 4000}
        ' Each tick advances one step. The timer stops after n ticks or once the wizard passes
        ' WIZ_LAST. With n = 3, at most three steps are taken even if the wizard is unfinished.
        AddHandler 타이머.Tick, Sub(o, e)
            누적 += 1
            OnWizNextClick(Nothing, Nothing)
            If wizardStep > WIZ_LAST OrElse 누적 >= n Then
                타이머.Stop() : 타이머.Dispose()
                If wizardStep > WIZ_LAST Then _applied = True : Me.Close()
            End If
        End Sub
        타이머.Start()
    End Sub

    ' [재량휴업일 수정 자가검증] 학교 재량휴업일 행의 날짜를 다음날로 바꾸고 편집·행 갱신 결과를 gongedit.log 에 기록
    Private Sub 재량휴업일고치기자가검증()
        ' Finds the first holiday row whose name passes HaksaForm.IsSchoolClosure. Its grid row is
        ' the list index + 1 because of the header row.
        Dim sb As New StringBuilder()
        Dim v As SheetView = fpGong.ActiveSheet
        Dim 학교행 As Integer = -1
        For i = 0 To curGong.Count - 1
            If HaksaForm.IsSchoolClosure(GetVal(curGong(i), "휴일명")) Then 학교행 = i + 1 : Exit For
        Next
        ' With no matching row, a FAIL log is written and nothing is edited.
        If 학교행 < 0 Then sb.AppendLine("학교날 행 없음 — FAIL") : System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "gongedit.log"), sb.ToString(), System.Text.Encoding.UTF8) : Exit Sub
        Dim 기존 As String = GetVal(curGong(학교행 - 1), "날짜")
        ' An unparsable date gives Date.MinValue, and the test date becomes the day after that.
        Dim 다음 As Date = ParseDate(기존).GetValueOrDefault().AddDays(1)
        sb.AppendLine("잠금 상태: 날짜칸=" & CStr(v.Cells(학교행, 1).Locked) & " 이름칸=" & CStr(v.Cells(학교행, 3).Locked) & " (기대: False / True)")
        v.Cells(학교행, 1).Value = 다음.ToString("yyyy-MM-dd")
        ' Calls the change handler directly with the row and column 1, as a user edit would, so
        ' the list and the weekday cell can be checked afterwards.
        OnGongChange(fpGong, New ChangeEventArgs(Nothing, 학교행, 1))
        Dim 이동후 As String = GetVal(curGong(학교행 - 1), "날짜")
        sb.AppendLine(GetVal(curGong(학교행 - 1), "휴일명") & ": " & 기존 & " → " & 이동후 & " 요일=" & GetVal(curGong(학교행 - 1), "요일") & " 칸요일=" & Convert.ToString(v.Cells(학교행, 2).Value))
        sb.AppendLine("상태줄: " & lblStatus.Text)
        ' PASS needs three things: the stored date moved by one day, the date cell unlocked and
        ' the name cell locked.
        Dim OK As Boolean = (이동후 = 다음.ToString("yyyy-MM-dd")) AndAlso Not v.Cells(학교행, 1).Locked AndAlso v.Cells(학교행, 3).Locked
        sb.AppendLine("판정: " & If(OK, "PASS", "FAIL"))
        System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "gongedit.log"), sb.ToString(), System.Text.Encoding.UTF8)
    End Sub

    Private Sub UpdateStatButtonText()
        ' The text follows the selected combo item, for example "수업일수 통계보기" for the first item.
        btnStat.Text = If(cboItem.SelectedItem Is Nothing, "통계보기", cboItem.SelectedItem.ToString() & " 통계보기")
    End Sub

#Region " 그리드 공통 헬퍼 "

    ''' <summary>
    ''' Guarantees a sheet exists and makes sheet 0 active, so later setup always targets the same
    ''' sheet.
    ''' </summary>
    Private Function EnsureSheet(ByVal fp As FarPoint.Win.Spread.FpSpread) As SheetView
        If fp.Sheets.Count = 0 Then fp.Sheets.Add(New SheetView())
        fp.ActiveSheetIndex = 0
        Return fp.ActiveSheet
    End Function

    Private Sub SetupHaksaGrid()
        Dim s As SheetView = EnsureSheet(fpHaksa)
        s.ColumnCount = 3
        ' One header row plus ten event rows, which is 11 rows.
        s.RowCount = haksaItems.Length + 1
        s.Columns(0).Width = 170
        s.Columns(1).Width = 60
        s.Columns(2).Width = 170
        ApplyCommonStyle(s)
        Dim heads As String() = New String() {"행 사 명", "요일", "날 짜"}
        For c As Integer = 0 To 2
            SetHeader(s, 0, c, heads(c))
        Next
        For i As Integer = 0 To haksaItems.Length - 1
            s.Cells(i + 1, 0).Value = haksaItems(i)
            s.Cells(i + 1, 0).HorizontalAlignment = CellHorizontalAlignment.Right
            s.Cells(i + 1, 0).Font = New Font("맑은 고딕", 11.5!, FontStyle.Bold)
            s.Cells(i + 1, 1).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(i + 1, 2).HorizontalAlignment = CellHorizontalAlignment.Center
        Next
        DirectCast(s.Rows.Default, Row).Height = 34
        ' The sheet is locked only after the labels and styles are written.
        LockSheet(s)
    End Sub

    Private Sub SetupGongGrid()
        Dim s As SheetView = EnsureSheet(fpGong)
        s.ColumnCount = 4
        ' Only the header row exists until holiday data is loaded.
        s.RowCount = 1
        s.Columns(0).Width = 46
        s.Columns(1).Width = 120
        s.Columns(2).Width = 56
        s.Columns(3).Width = 160
        ApplyCommonStyle(s)
        Dim heads As String() = New String() {"순", "날짜", "요일", "휴 일 명"}
        For c As Integer = 0 To 3
            SetHeader(s, 0, c, heads(c))
        Next
        DirectCast(s.Rows.Default, Row).Height = 34
        LockSheet(s)
        재량메뉴준비()
    End Sub

    Private Sub SetupStatGrid()
        Dim s As SheetView = EnsureSheet(fpStat)
        s.ColumnCount = 6
        s.RowCount = 1
        ApplyCommonStyle(s)
        Dim heads As String() = New String() {"순", "날짜", "요일", "항목", "비율(%)", "분포"}
        For c As Integer = 0 To 5
            SetHeader(s, 0, c, heads(c))
        Next
        DirectCast(s.Rows.Default, Row).Height = 34
        FitStatColumns()
        LockSheet(s)
    End Sub

    Private Sub FitStatColumns()
        If fpStat.Sheets.Count = 0 Then Exit Sub
        Dim s As SheetView = fpStat.Sheets(0)
        ' The usable width excludes the 4px border and a 22px scrollbar, and never drops below
        ' 700.
        Dim avail As Integer = fpStat.ClientSize.Width - 4 - 22 ' 테두리·스크롤바 제외
        If avail < 700 Then avail = 700 ' 막대차트가 잘리지 않도록 최소 폭 확보
        ' The three-column layout splits 39% / 22% / remainder. For avail = 1000 that gives 390,
        ' 220 and 390.
        If s.ColumnCount = 3 Then
            s.Columns(0).Width = CInt(avail * 0.39)
            s.Columns(1).Width = CInt(avail * 0.22)
            s.Columns(2).Width = avail - s.Columns(0).Width - s.Columns(1).Width
        Else ' 순/날짜/요일/항목/비율/분포 + 막대 넓게
            ' These weights sum to 0.76, and the chart column takes the rest but at least 160. For
            ' avail = 700 the columns are 42, 105, 49, 238 and 98 (532 in total), and the chart
            ' gets 168.
            Dim w As Double() = {0.06, 0.15, 0.07, 0.34, 0.14}
            Dim used As Integer = 0
            For i As Integer = 0 To 4
                Dim cw As Integer = CInt(avail * w(i))
                s.Columns(i).Width = cw
                used += cw
            Next
            s.Columns(5).Width = Math.Max(160, avail - used)
        End If
    End Sub

    ''' <summary>
    ''' Each optional property is set inside its own Try, so a failure on one leaves the others
    ''' applied.
    ''' </summary>
    Private Sub ApplyCommonStyle(ByVal s As SheetView)
        s.DefaultStyle.Font = New Font("맑은 고딕", 11.5!)
        s.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        s.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(205, 218, 232))
        s.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(205, 218, 232))
        s.GrayAreaBackColor = Color.FromArgb(245, 248, 252)
        ' 선택 강조: 기본색 대신 하늘색 계열
        Try
            s.SelectionBackColor = Color.FromArgb(225, 238, 250)
            s.SelectionForeColor = Color.Empty
        Catch
        End Try
        Try
            ' The built-in headers are hidden, and row 0, styled by SetHeader, acts as the header.
            s.RowHeader.Visible = False
            s.ColumnHeader.Visible = False
        Catch
        End Try
        Try
            ' Freezing row 0 keeps that header row visible while the data rows scroll.
            s.FrozenRowCount = 1
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Styles an ordinary cell as a header cell, because the real column headers are hidden.
    ''' </summary>
    Private Sub SetHeader(ByVal s As SheetView, ByVal r As Integer, ByVal c As Integer, ByVal text As String)
        s.Cells(r, c).Value = text
        s.Cells(r, c).BackColor = Color.FromArgb(47, 111, 180)
        s.Cells(r, c).ForeColor = Color.White
        s.Cells(r, c).Font = New Font("맑은 고딕", 11.5!, FontStyle.Bold)
        s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
        s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
    End Sub

    Private Sub LockSheet(ByVal s As SheetView)
        Try
            ' OperationMode.ReadOnly blocks cell editing. A failure here is ignored and leaves the
            ' sheet editable.
            s.OperationMode = OperationMode.ReadOnly
        Catch
        End Try
    End Sub

#End Region
End Class
End Namespace
