' Shows two grids of 예문항목 rows fetched through GajeongYemunWebApi: a pool grid loaded once, and a
' selection grid reloaded whenever a category button is clicked. Each button calls LoadSel, which
' picks a query by category, fills the selection grid through FillGrid and updates the button
' colours and footer. Both grids share one column layout (number, text, ID) and the same styling
' and auto-fit logic. Form_Load loads the pool before the first selection so the footer can report
' the pool's row count.
Imports System.Drawing
Imports System.Windows.Forms
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Public Class GajeongYemunAdminForm
    Inherits EduXtraForm

    Private ReadOnly _학년 As Integer
    Private ReadOnly _반 As Integer
    Private ReadOnly _학기 As String
    Private ReadOnly _연도 As String
    ''' <summary>
    ''' Fixed at 1 and passed to every web query.
    ''' </summary>
    Private Const _주차 As Integer = 1

    ''' <summary>
    ''' Column layout shared by both grids; YCOL_ID holds each item's ID and gets no styling here.
    ''' </summary>
    Private Const YCOL_NO As Integer = 0
    Private Const YCOL_TEXT As Integer = 1
    Private Const YCOL_ID As Integer = 2

    ''' <summary>
    ''' Records the category most recently requested by LoadSel, whether or not its load succeeded.
    ''' </summary>
    Private 현재카테고리 As String = ""
    Private ReadOnly web As New GajeongYemunWebApi()

    Public Sub New(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String)
        MyBase.New()
        InitializeComponent()
        ' The readonly fields can only be assigned here, so the grade, term and year stay fixed
        ' for the form's lifetime.
        _학년 = 학년 : _반 = 반 : _학기 = 학기 : _연도 = 연도
    End Sub

    Private Sub Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        headerLabel.Text = $"가정통신 예문관리  |  {_학년}학년  {_학기}  {_연도}"
        SetupGrid(fpSel, fpSel_Sheet1, Color.FromArgb(248, 250, 252))
        SetupGrid(fpPool, fpPool_Sheet1, Color.FromArgb(246, 249, 246))
        AddHandler btnCat최신.Click, Sub() LoadSel("최신예문")
        AddHandler btnCat안전.Click, Sub() LoadSel("안전예문")
        AddHandler btnCat생활인성.Click, Sub() LoadSel("생활/인성")
        AddHandler btnCat종합.Click, Sub() LoadSel("종합")
        AddHandler btnCat월별.Click, Sub() LoadSel("월별")
        AddHandler btnCat올해.Click, Sub() LoadSel("올해예문")
        AddHandler btnCat작년.Click, Sub() LoadSel("작년예문")
        AddHandler btnCat우리학교.Click, Sub() LoadSel("우리학교")
        ' Must run before LoadSel, because LoadSel's footer reads fpPool_Sheet1.RowCount;
        ' reversing the order would report 0 for the pool.
        LoadPool()
        LoadSel("최신예문")
    End Sub

    Private Sub SetupGrid(fp As FpSpread, s As SheetView, altColor As Color)
        Dim multiCellType As New TextCellType With {.WordWrap = True, .Multiline = True}
        s.Columns(YCOL_TEXT).CellType = multiCellType
        s.Columns(YCOL_TEXT).Font = New Font("맑은 고딕", 10.0F)
        s.Columns(YCOL_TEXT).HorizontalAlignment = CellHorizontalAlignment.Left
        s.Columns(YCOL_NO).BackColor = Color.FromArgb(232, 238, 247)
        s.Columns(YCOL_NO).ForeColor = Color.FromArgb(90, 110, 140)
        s.Columns(YCOL_NO).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        StyleGrid(fp, s, altColor)
        ' 컬럼 폭을 그리드 너비에 맞춰 꽉 채우고, 창 크기가 바뀌면 다시 맞춤
        FitColumn(fp, s)
        ' The lambda captures this grid and sheet, so each grid refits only its own text column
        ' whenever it is resized.
        AddHandler fp.SizeChanged, Sub() FitColumn(fp, s)
    End Sub

    ' 본문 컬럼이 그리드 가시 영역을 거의 다 쓰도록 폭 조정 (수평 스크롤 제거)
    Private Sub FitColumn(fp As FpSpread, s As SheetView)
        Try
            ' Example: a grid 800 wide with a number column 60 wide gives 714. When the result is
            ' 200 or less, the text column keeps its current width, and any exception is
            ' swallowed.
            Dim w As Integer = fp.Width - CInt(s.Columns(YCOL_NO).Width) - 26 ' 스크롤바 여유분
            If w > 200 Then s.Columns(YCOL_TEXT).Width = CSng(w)
        Catch
        End Try
    End Sub

    Private Sub StyleGrid(fp As FpSpread, s As SheetView, altColor As Color)
        Try
            s.GrayAreaBackColor = Color.White
            fp.BorderStyle = BorderStyle.None
            s.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(214, 224, 235))
            s.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(225, 232, 240))
            s.AlternatingRows.Count = 2
            s.AlternatingRows(1).BackColor = altColor
            s.SelectionBackColor = Color.FromArgb(208, 226, 245)
            s.SelectionForeColor = Color.FromArgb(20, 40, 70)
            s.DefaultStyle.CellPadding = New CellPadding(6, 2, 6, 2)
        Catch ex As Exception
            Debug.WriteLine("StyleGrid: " & ex.Message)
        End Try
    End Sub

    Private Sub LoadSel(카테고리 As String)
        현재카테고리 = 카테고리
        lblTop.Text = "① 선생님이 보는 선별 예문 — " & 카테고리
        HighlightCatButton(카테고리)
        Cursor = Cursors.WaitCursor
        Try
            Dim hak = MakeHakkiCode()
            ' Only the Case Else query uses the month.
            Dim curMonth = Date.Now.Month
            Dim items As List(Of GajeongYemunWebApi.예문항목)
            Select Case 카테고리
                Case "올해예문"
                    items = web.조회연도예문(YearInt(), hak, _주차)
                Case "작년예문"
                    ' Same query as the current year, one year earlier, e.g. 2024 becomes 2023.
                    items = web.조회연도예문(YearInt() - 1, hak, _주차)
                Case "우리학교"
                    ' The only query that also passes the city and school from AppSettings.
                    items = web.조회우리학교(YearInt(), AppSettings.gCity, AppSettings.gSchool, hak, _주차)
                Case Else
                    items = web.조회예문(카테고리, hak, _주차, curMonth)
            End Select
            FillGrid(fpSel_Sheet1, items)
            footerLabel.Text = $"  ① {카테고리} 선별 예문 {fpSel_Sheet1.RowCount}건   /   ② 전체 풀 {fpPool_Sheet1.RowCount}건"
        Catch ex As Exception
            ' Clears the grid on failure so rows from the previous category do not stay under the
            ' new header.
            fpSel_Sheet1.RowCount = 0
            footerLabel.Text = "  선별 예문 불러오기 실패(서버 연결 확인): " & ex.Message
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub LoadPool()
        Cursor = Cursors.WaitCursor
        Try
            Dim items = web.조회전체풀()
            FillGrid(fpPool_Sheet1, items)
            lblBot.Text = $"② 전체 쌓인 예문 (전국 누적) — 총 {fpPool_Sheet1.RowCount}건"
        Catch ex As Exception
            fpPool_Sheet1.RowCount = 0
            lblBot.Text = "② 전체 쌓인 예문 (전국 누적) — 불러오기 실패: " & ex.Message
        Finally
            Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub FillGrid(s As SheetView, items As List(Of GajeongYemunWebApi.예문항목))
        ' A Nothing list leaves an empty grid rather than raising an error.
        s.RowCount = If(items Is Nothing, 0, items.Count)
        If items Is Nothing Then Exit Sub
        For i = 0 To items.Count - 1
            ' The display number is the 1-based position in the list, not the item's ID.
            s.Cells(i, YCOL_NO).Value = (i + 1).ToString()
            s.Cells(i, YCOL_TEXT).Value = items(i).본문
            s.Cells(i, YCOL_ID).Value = items(i).ID
            ' 내용 길이에 맞춰 행높이 세팅 (전체 텍스트가 잘리지 않고 다 보이게)
            s.Rows(i).Height = RowHeight(s, items(i).본문)
        Next
    End Sub

    ' 예문 본문 전체가 한 행 안에 다 보이도록 행높이 계산
    Private Function RowHeight(s As SheetView, txt As String) As Integer
        Dim width As Integer = CInt(s.Columns(YCOL_TEXT).Width) - 12
        ' When the column is narrower than 200, text is measured against 1200 instead, which keeps
        ' rows from growing very tall.
        If width < 200 Then width = 1200
        Dim f As Font = s.Columns(YCOL_TEXT).Font
        If f Is Nothing Then f = New Font("맑은 고딕", 10.0F)
        Dim sz As Size = TextRenderer.MeasureText(txt & "", f, New Size(width, 0),
                            TextFormatFlags.TextBoxControl Or TextFormatFlags.WordBreak)
        ' Adds 12 of padding and clamps the result to the range 30 to 120. A measured height of 10
        ' gives 30, 50 gives 62, and 150 gives 120, so very long text is cut off.
        Return Math.Min(120, Math.Max(30, sz.Height + 12))
    End Function

    Private Sub HighlightCatButton(cat As String)
        Dim active = Color.FromArgb(47, 111, 180) : Dim inActive = Color.FromArgb(233, 236, 240)
        Dim activeFore = Color.White : Dim inFore = Color.FromArgb(88, 98, 112)
        ' These strings must match the ones passed in Form_Load; a mismatch means that button is
        ' never shown as active.
        Dim btns = New (System.Windows.Forms.Button, String)() {(btnCat최신, "최신예문"), (btnCat안전, "안전예문"), (btnCat생활인성, "생활/인성"), (btnCat종합, "종합"), (btnCat월별, "월별"), (btnCat올해, "올해예문"), (btnCat작년, "작년예문"), (btnCat우리학교, "우리학교")}
        For Each pair In btns
            Dim isActive = (cat = pair.Item2)
            pair.Item1.BackColor = If(isActive, active, inActive)
            pair.Item1.ForeColor = If(isActive, activeFore, inFore)
        Next
    End Sub

    Private Function YearInt() As Integer
        Dim y As Integer
        ' Tries _연도, then AppSettings.gYear, then the current year, skipping any value that is not
        ' numeric or is 2000 or less. Appending "" turns Nothing into an empty string.
        If Integer.TryParse((_연도 & "").Trim(), y) AndAlso y > 2000 Then Return y
        If Integer.TryParse((AppSettings.gYear & "").Trim(), y) AndAlso y > 2000 Then Return y
        Return Date.Now.Year
    End Function

    Private Function MakeHakkiCode() As String
        ' Any 학기 containing "2" maps to "2" and anything else to "1". Example: grade 3 with "2학기"
        ' gives "32".
        Dim hak = If((_학기 & "").Contains("2"), "2", "1")
        Return _학년.ToString() & hak
    End Function

End Class
End Namespace
