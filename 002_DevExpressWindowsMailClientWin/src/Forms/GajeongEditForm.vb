' Provides a dialog for editing one week's 가정통신 text for one _학년/_반, holding the text as a grid
' with one line per row. The Content property carries the text in and out: the caller may preset
' it, otherwise Load reads it from EasyEduDb, and OnSave or a confirmed close writes the grid back
' into it. A second grid lists sample sentences fetched through GajeongYemunWebApi by category.
' Double-clicking a sample copies it into the first empty text row. The save and delete buttons
' register or remove shared samples under whichever category was loaded last, so both depend on
' 현재카테고리 being set by LoadYemun first.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace Forms
Public Class GajeongEditForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Constructor arguments kept for building headers, database keys and web API queries;
    ''' MakeHakkiCode and YearInt derive codes from _학년, _학기 and _연도.
    ''' </summary>
    Dim _학년 As Integer
    Dim _반 As Integer
    Dim _주차 As Integer
    Dim _학기 As String
    Dim _연도 As String

    ''' <summary>
    ''' COL_NO shows the row number that RenumberAndFit rewrites, and COL_TEXT holds the editable
    ''' line; YCOL_ID holds the sample ID that OnYemunDelete sends to the server.
    ''' </summary>
    Const COL_NO As Integer = 0
    Const COL_TEXT As Integer = 1
    Const YCOL_TEXT As Integer = 0
    Const YCOL_ID As Integer = 1
    ''' <summary>
    ''' Row bounds for the text grid, enforced by loading, add/delete row, paste and sample
    ''' insertion.
    ''' </summary>
    Const MIN_ROWS As Integer = 5
    Const MAX_ROWS As Integer = 20

    ''' <summary>
    ''' Text passed in by the caller and read back after DialogResult.OK, with rows joined by CRLF.
    ''' </summary>
    Public Property Content As String

    ''' <summary>
    ''' Category last requested by LoadYemun; save and delete act on it, and an empty value makes
    ''' save fall back to "최신예문".
    ''' </summary>
    Dim 현재카테고리 As String = ""
    ''' <summary>
    ''' Normalized snapshot taken right after loading, so OnCloseClick only asks about saving when
    ''' the user actually edited something.
    ''' </summary>
    Dim _loadedContent As String = ""
    Private ReadOnly web As New Services.GajeongYemunWebApi()

    Public Sub New(학년 As Integer, 반 As Integer, 학기 As String, 연도 As String, 주차 As Integer)
        InitializeComponent()
        _학년 = 학년 : _반 = 반 : _학기 = 학기 : _연도 = 연도 : _주차 = 주차
    End Sub

    ''' <summary>
    ''' Builds and styles both grids before any text goes in, then wires the buttons and opens on
    ''' the "최신예문" samples.
    ''' </summary>
    Private Sub GajeongEditForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        headerLabel.Text = $"가정통신 편집  |  {_학년}학년 {_반}반  {_주차}주차"

        SetupContentGrid()
        SetupYemunGrid()
        SetupContentContextMenu()

        ' Only queries the database when the caller supplied no text; a failed read is logged and
        ' the editor opens empty rather than failing.
        If String.IsNullOrEmpty(Content) Then
            Try
                Dim row = EasyEduDb.Get주간정보(_학년, _반, _학기, _연도, _주차)
                If row IsNot Nothing Then Content = If(row("가정통신"), "").ToString()
            Catch ex As Exception
                Debug.WriteLine("가정통신 DB 로드 실패: " & ex.Message)
            End Try
        End If

        LoadContentToGrid(If(Content, ""))
        ' The snapshot goes through GridToContent instead of copying Content, so trimming and
        ' dropped blank lines can't make an untouched text look changed.
        _loadedContent = GridToContent()

        AddHandler btnAddRow.Click, AddressOf OnAddRow
        AddHandler btnDelRow.Click, AddressOf OnDelRow
        AddHandler btnSave.Click, AddressOf OnSave
        AddHandler btnClose.Click, AddressOf OnCloseClick
        AddHandler fpYemun.CellDoubleClick, AddressOf OnYemunDoubleClick

        ' Each lambda passes the exact category string that HighlightCatButton matches against, so
        ' the two lists must stay in step.
        AddHandler btnCat최신.Click, Sub() LoadYemun("최신예문")
        AddHandler btnCat안전.Click, Sub() LoadYemun("안전예문")
        AddHandler btnCat생활인성.Click, Sub() LoadYemun("생활/인성")
        AddHandler btnCat종합.Click, Sub() LoadYemun("종합")
        AddHandler btnCat월별.Click, Sub() LoadYemun("월별")
        AddHandler btnCat올해.Click, Sub() LoadYemun("올해예문")
        AddHandler btnCat작년.Click, Sub() LoadYemun("작년예문")
        AddHandler btnCat우리학교.Click, Sub() LoadYemun("우리학교")

        AddHandler btnYemunSave.Click, AddressOf OnYemunSave
        AddHandler btnYemunDel.Click, AddressOf OnYemunDelete

        footerLabel.Text = $"  {_학년}학년 {_반}반  {_학기}  {_연도}  {_주차}주차  |  예문은 오른쪽 카테고리 버튼으로 불러오세요"

        LoadYemun("최신예문")
        CenterSplitter()
        ' Re-centres the splitter on every resize so the two panels keep equal widths.
        AddHandler splitMain.SizeChanged, Sub() CenterSplitter()
    End Sub

    ''' <summary>
    ''' Re-entrancy guard: setting SplitterDistance can resize the panels and fire SizeChanged
    ''' again, which would otherwise re-enter CenterSplitter.
    ''' </summary>
    Private _centering As Boolean = False
    Private Sub CenterSplitter()
        If _centering Then Return
        Try
            _centering = True
            ' Splits the width left after the splitter bar, for example width 1004 with a 4-pixel
            ' bar gives 500.
            Dim 절반 As Integer = (splitMain.Width - splitMain.SplitterWidth) \ 2
            ' SplitterDistance throws outside the panels' minimum sizes, so a narrow window keeps
            ' its current split instead.
            If 절반 >= splitMain.Panel1MinSize AndAlso 절반 <= splitMain.Width - splitMain.Panel2MinSize Then
                splitMain.SplitterDistance = 절반
            End If
        Catch : End Try
        _centering = False
    End Sub

    ' ══════════════════════════════════════════════════
    '  본문 그리드
    ' ══════════════════════════════════════════════════

    Private Sub SetupContentGrid()
        ' The text column wraps and allows multiple lines so that long sentences grow the row
        ' height rather than being cut off.
        With fpContent_Sheet1
            Dim cell As New TextCellType()
            cell.WordWrap = True : cell.Multiline = True
            .Columns(COL_TEXT).CellType = cell
            .Columns(COL_TEXT).Font = New Font("맑은 고딕", 10.0F)
            .Columns(COL_TEXT).HorizontalAlignment = CellHorizontalAlignment.Left
            .Columns(COL_NO).BackColor = Color.FromArgb(232, 238, 247)
            .Columns(COL_NO).ForeColor = Color.FromArgb(90, 110, 140)
            .Columns(COL_NO).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        End With

        StyleGrid(fpContent, fpContent_Sheet1, Color.FromArgb(247, 250, 254))
        FitContentColumn()
        ' Keeps the text column filling the grid as the grid resizes.
        AddHandler fpContent.SizeChanged, Sub() FitContentColumn()
    End Sub

    Private Sub FitContentColumn()
        Try
            ' The text column gets whatever the number column and a 24-pixel margin leave, and it
            ' is only applied above 120 pixels so a grid not yet laid out doesn't collapse it.
            Dim w As Integer = fpContent.Width - CInt(fpContent_Sheet1.Columns(COL_NO).Width) - 24
            If w > 120 Then fpContent_Sheet1.Columns(COL_TEXT).Width = w
        Catch : End Try
    End Sub

    Private Sub SetupYemunGrid()
        With fpYemun_Sheet1
            Dim cell As New TextCellType()
            cell.WordWrap = True : cell.Multiline = True
            .Columns(YCOL_TEXT).CellType = cell
            .Columns(YCOL_TEXT).Font = New Font("맑은 고딕", 10.0F)
        End With

        StyleGrid(fpYemun, fpYemun_Sheet1, Color.FromArgb(248, 250, 252))
        FitYemunColumn()
        AddHandler fpYemun.SizeChanged, Sub() FitYemunColumn()
    End Sub

    Private Sub FitYemunColumn()
        Try
            ' The sample grid has only one visible text column, so it takes the full width minus
            ' the margin.
            Dim w As Integer = fpYemun.Width - 24
            If w > 120 Then fpYemun_Sheet1.Columns(YCOL_TEXT).Width = w
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Shared look for both grids; a styling failure is only logged so it never stops the form from
    ''' opening.
    ''' </summary>
    Private Sub StyleGrid(fp As FpSpread, s As SheetView, altColor As Color)
        Try
            s.GrayAreaBackColor = Color.White
            fp.BorderStyle = BorderStyle.None
            s.HorizontalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(214, 224, 235))
            s.VerticalGridLine = New GridLine(GridLineType.Flat, Color.FromArgb(225, 232, 240))
            ' With two alternating styles, index 1 colours every second row.
            s.AlternatingRows.Count = 2
            s.AlternatingRows(1).BackColor = altColor
            s.SelectionBackColor = Color.FromArgb(208, 226, 245)
            s.SelectionForeColor = Color.FromArgb(20, 40, 70)
            s.DefaultStyle.CellPadding = New CellPadding(6, 2, 6, 2)

        Catch ex As Exception
            Debug.WriteLine("StyleGrid: " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Splits on CRLF only, pads to MIN_ROWS and cuts at MAX_ROWS; for example empty text gives 5
    ''' blank rows, 2 lines give 5 rows with 3 blank, and 23 lines keep only the first 20.
    ''' </summary>
    Private Sub LoadContentToGrid(text As String)
        Dim lines As String() = If(text, "").Split(New String() {vbCrLf}, StringSplitOptions.None)
        With fpContent_Sheet1
            Dim rows As Integer = Math.Max(MIN_ROWS, lines.Length)
            If rows > MAX_ROWS Then rows = MAX_ROWS
            .RowCount = rows
            For i = 0 To rows - 1
                .Cells(i, COL_TEXT).Value = If(i < lines.Length, lines(i), "")
            Next
            RenumberAndFit()
        End With
    End Sub

    ''' <summary>행 번호 갱신 + 글 길이에 맞춰 행 높이를 다시 계산.</summary>
    Private Sub RenumberAndFit()
        Dim s As SheetView = fpContent_Sheet1
        ' The 14-pixel margin allows for cell padding; under 60 pixels the column is taken as not
        ' yet laid out and a 480-pixel width is assumed for measuring.
        Dim colW As Integer = CInt(s.Columns(COL_TEXT).Width) - 14
        If colW < 60 Then colW = 480
        Dim f As System.Drawing.Font = Nothing
        If s.DefaultStyle.Font IsNot Nothing Then f = s.DefaultStyle.Font
        ' Falls back to a fixed font when the sheet has no default font, so the measured height is
        ' always computed with some font.
        If f Is Nothing Then f = New System.Drawing.Font("맑은 고딕", 10.5F)
        For r As Integer = 0 To s.RowCount - 1
            ' Numbers are rewritten on each pass, so any insert, delete or paste that ends here
            ' leaves them sequential from 1.
            s.Cells(r, COL_NO).Value = (r + 1).ToString()
            Dim txt As String = Convert.ToString(s.Cells(r, COL_TEXT).Value)
            Dim h As Integer = 30
            If Not String.IsNullOrEmpty(txt) Then
                Dim sz As System.Drawing.Size = _
                    System.Windows.Forms.TextRenderer.MeasureText(txt, f, _
                        New System.Drawing.Size(colW, 0), _
                        System.Windows.Forms.TextFormatFlags.WordBreak Or _
                        System.Windows.Forms.TextFormatFlags.TextBoxControl)
                ' Word-wrapped measurement plus 12 pixels of padding, clamped to 30..120; text
                ' measuring 50 pixels high gives a 62-pixel row.
                h = Math.Max(30, sz.Height + 12)
            End If
            If h > 120 Then h = 120
            s.Rows(r).Height = h
        Next
    End Sub

    ''' <summary>
    ''' Reverses LoadContentToGrid: each row is trimmed, blank rows are dropped and CRLF inside a
    ''' cell becomes LF, so CRLF stays reserved as the row separator; rows "a", "", " b " give "a"
    ''' CRLF "b".
    ''' </summary>
    Private Function GridToContent() As String
        Dim s = fpContent_Sheet1
        Dim lines As New List(Of String)
        For r = 0 To s.RowCount - 1
            Dim t = Convert.ToString(s.Cells(r, COL_TEXT).Value).Trim()
            If t <> "" Then lines.Add(t.Replace(vbCrLf, vbLf))
        Next
        Return String.Join(vbCrLf, lines)
    End Function

    Private Sub OnAddRow(sender As Object, e As EventArgs)
        Dim s = fpContent_Sheet1
        ' Adding past MAX_ROWS is refused with a footer message rather than an exception.
        If s.RowCount >= MAX_ROWS Then
            footerLabel.Text = "  최대 " & MAX_ROWS & "줄까지 입력할 수 있습니다."
            Return
        End If
        s.RowCount += 1
        RenumberAndFit()
    End Sub

    Private Sub OnDelRow(sender As Object, e As EventArgs)
        Dim s = fpContent_Sheet1
        ' Deleting never goes below MIN_ROWS, so the grid always keeps at least 5 editable rows.
        If s.RowCount <= MIN_ROWS Then
            footerLabel.Text = "  최소 " & MIN_ROWS & "줄은 유지됩니다."
            Return
        End If
        Dim idx As Integer = fpContent.ActiveSheet.ActiveRowIndex
        ' With no valid active row the last row is removed instead.
        If idx < 0 OrElse idx >= s.RowCount Then idx = s.RowCount - 1
        s.RemoveRows(idx, 1)
        RenumberAndFit()
    End Sub

    ' ══════════════════════════════════════════════════
    '  우클릭 메뉴 (잘라내기·복사·붙여넣기·삭제) - 본문 전용
    ' ══════════════════════════════════════════════════
    Private Sub SetupContentContextMenu()
        Dim menu As New ContextMenuStrip()
        menu.Font = New Font("맑은 고딕", 9.0F)
        menu.Items.Add("잘라내기", Nothing, Sub() ContentClipboard("cut"))
        menu.Items.Add("복사", Nothing, Sub() ContentClipboard("copy"))
        menu.Items.Add("붙여넣기", Nothing, Sub() ContentClipboard("paste"))
        menu.Items.Add(New ToolStripSeparator())
        menu.Items.Add("삭제(빈칸으로)", Nothing, Sub() ContentClipboard("delete"))
        ' The menu is shown by hand on a right click; it is never assigned to the control, so only
        ' this handler opens it.
        AddHandler fpContent.MouseDown, Sub(s, ev)
                                            If ev.Button = MouseButtons.Right Then
                                                menu.Show(fpContent, ev.Location)
                                            End If
                                        End Sub
    End Sub

    ''' <summary>본문 선택 행(없으면 현재 행) 인덱스들.</summary>
    Private Function SelectedContentRows() As List(Of Integer)
        ' Collects the selected rows, removing duplicates, from every selection range; for a range
        ' at Row 2 with RowCount 3 that is rows 2, 3 and 4.
        Dim rows As New List(Of Integer)
        Dim s As SheetView = fpContent_Sheet1
        Try
            Dim sels() As FarPoint.Win.Spread.Model.CellRange = s.GetSelections()
            If sels IsNot Nothing Then
                For Each rng As FarPoint.Win.Spread.Model.CellRange In sels
                    Dim r0 As Integer = Math.Max(0, rng.Row)
                    ' A negative RowCount is treated as reaching the last row, and the end is then
                    ' capped at the sheet's row count.
                    Dim r1 As Integer = If(rng.RowCount < 0, s.RowCount - 1, rng.Row + rng.RowCount - 1)
                    For i As Integer = r0 To Math.Min(r1, s.RowCount - 1)
                        If Not rows.Contains(i) Then rows.Add(i)
                    Next
                Next
            End If
        Catch : End Try
        If rows.Count = 0 Then
            Dim ai As Integer = fpContent.ActiveSheet.ActiveRowIndex
            If ai >= 0 Then rows.Add(ai)
        End If
        ' Sorted ascending because paste starts at the first element and copy joins rows in this
        ' order.
        rows.Sort()
        Return rows
    End Function

    Private Sub ContentClipboard(op As String)
        Dim s = fpContent_Sheet1
        Dim rows = SelectedContentRows()
        Select Case op
            Case "copy", "cut"
                If rows.Count = 0 Then Return
                Dim parts As New List(Of String)
                For Each ri As Integer In rows
                    parts.Add(Convert.ToString(s.Cells(ri, COL_TEXT).Value))
                Next
                ' Copied rows are joined with CRLF, so blank selected rows still take up a line.
                Dim txt As String = String.Join(vbCrLf, parts)
                Try
                    ' Clipboard.SetText rejects an empty string, so an all-blank selection clears
                    ' the clipboard instead.
                    If txt = "" Then Clipboard.Clear() Else Clipboard.SetText(txt)
                Catch
                    footerLabel.Text = "  클립보드를 사용할 수 없습니다."
                    Return
                End Try
                ' Cut only blanks the rows after the clipboard write has succeeded; a clipboard
                ' failure returns earlier and leaves the text in place.
                If op = "cut" Then
                    For Each ri As Integer In rows
                        s.Cells(ri, COL_TEXT).Value = ""
                    Next
                    RenumberAndFit()
                    footerLabel.Text = "  잘라냈습니다."
                Else
                    footerLabel.Text = "  복사했습니다."
                End If
            Case "paste"
                Dim t As String = ""
                Try : t = Clipboard.GetText() : Catch : End Try
                If t = "" Then footerLabel.Text = "  붙여넣을 내용이 없습니다." : Return
                ' Normalizes CRLF to LF and then splits on LF, so text copied with either line
                ' ending lands one line per row.
                Dim lines As String() = t.Replace(vbCrLf, vbLf).Split(vbLf(0))
                ' Paste overwrites existing rows downward from the first selected row, or from row
                ' 0, instead of inserting new ones.
                Dim startRow As Integer = If(rows.Count > 0, rows(0), 0)
                Dim r As Integer = startRow
                For Each line In lines
                    ' Grows the sheet as needed but stops at MAX_ROWS; three lines pasted at row
                    ' 18 fill rows 18 and 19, and the third is dropped.
                    If r >= MAX_ROWS Then Exit For
                    If r >= s.RowCount Then s.RowCount = r + 1
                    s.Cells(r, COL_TEXT).Value = line
                    r += 1
                Next
                RenumberAndFit()
                footerLabel.Text = "  붙여넣었습니다."
            Case "delete"
                ' Delete only blanks the text; the rows remain, so the row count and MIN_ROWS are
                ' unaffected.
                If rows.Count = 0 Then Return
                For Each ri As Integer In rows
                    s.Cells(ri, COL_TEXT).Value = ""
                Next
                RenumberAndFit()
                footerLabel.Text = "  삭제했습니다."
        End Select
    End Sub

    ' ══════════════════════════════════════════════════
    '  예문 바구니 (공유)
    ' ══════════════════════════════════════════════════

    Private Sub LoadYemun(카테고리 As String)
        현재카테고리 = 카테고리
        ' 현재카테고리 and the button highlight change before the fetch, so a failed load still leaves
        ' save and delete pointed at this category.
        lblYemunTitle.Text = "예문 라이브러리 — " & 카테고리 & " (더블클릭하면 왼쪽에 추가)"
        HighlightCatButton(카테고리)

        ' The outer Try only guarantees the cursor is restored; the inner Try turns any fetch
        ' error into an empty list and a footer message.
        Me.Cursor = Cursors.WaitCursor
        Try
            Try
                Dim 학기 As String = MakeHakkiCode()
                Dim 월 As Integer = GuessMonth()

                Dim rows As List(Of Services.GajeongYemunWebApi.예문항목)
                Select Case 카테고리
                    ' "올해예문" and "작년예문" query by year, the second with YearInt() minus 1, and
                    ' "우리학교" adds the city and school from AppSettings; every other category is
                    ' sent along with the current month.
                    Case "올해예문" : rows = web.조회연도예문(YearInt(), 학기, _주차)
                    Case "작년예문" : rows = web.조회연도예문(YearInt() - 1, 학기, _주차)
                    Case "우리학교" : rows = web.조회우리학교(YearInt(), AppSettings.gCity, AppSettings.gSchool, 학기, _주차)
                    Case Else : rows = web.조회예문(카테고리, 학기, _주차, 월)
                End Select

                With fpYemun_Sheet1
                    ' A Nothing result is shown as zero rows rather than an error.
                    .RowCount = If(rows Is Nothing, 0, rows.Count)
                    If rows IsNot Nothing Then
                        For i As Integer = 0 To rows.Count - 1
                            .Cells(i, YCOL_TEXT).Value = rows(i).본문
                            .Cells(i, YCOL_ID).Value = rows(i).ID
                            ' Each sample row is sized to its own text, because the grid does not
                            ' size rows by itself.
                            .Rows(i).Height = YemunRowHeight(rows(i).본문)
                        Next
                    End If
                    footerLabel.Text = $"  {카테고리} 예문 {.RowCount}건"
                End With
            Catch ex As Exception
                fpYemun_Sheet1.RowCount = 0
                footerLabel.Text = "  예문 불러오기 실패(서버 연결 확인): " & ex.Message
            End Try
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    Private Function YemunRowHeight(txt As String) As Integer
        Dim s As SheetView = fpYemun_Sheet1
        ' Same measuring as RenumberAndFit but with its own constants: a 370-pixel fallback width
        ' and a 28..110 height range with 10 pixels of padding.
        Dim colW As Integer = CInt(s.Columns(YCOL_TEXT).Width) - 12
        If colW < 60 Then colW = 370
        Dim f As System.Drawing.Font = Nothing
        If s.DefaultStyle.Font IsNot Nothing Then f = s.DefaultStyle.Font
        If f Is Nothing Then f = New System.Drawing.Font("맑은 고딕", 9.5F)
        Dim sz As System.Drawing.Size = _
            System.Windows.Forms.TextRenderer.MeasureText(txt, f, _
               New System.Drawing.Size(colW, 0), _
               System.Windows.Forms.TextFormatFlags.WordBreak Or _
               System.Windows.Forms.TextFormatFlags.TextBoxControl)
        Return Math.Min(110, Math.Max(28, sz.Height + 10))
    End Function

    ' 선택된 카테고리 버튼을 시각적으로 강조(진하게)
    Private Sub HighlightCatButton(cat As String)
        Dim blue As Color = Color.FromArgb(47, 111, 180)
        Dim gray As Color = Color.FromArgb(233, 236, 240)
        Dim white As Color = Color.White
        Dim grayText As Color = Color.FromArgb(88, 98, 112)
        Dim btns As (Button, String)() = {
            (btnCat최신, "최신예문"), (btnCat안전, "안전예문"), (btnCat생활인성, "생활/인성"),
            (btnCat종합, "종합"), (btnCat월별, "월별"), (btnCat올해, "올해예문"),
            (btnCat작년, "작년예문"), (btnCat우리학교, "우리학교")}
        For Each item In btns
            Dim sel = (cat = item.Item2)
            item.Item1.BackColor = If(sel, blue, gray)
            item.Item1.ForeColor = If(sel, white, grayText)
        Next
    End Sub

    Private Sub OnYemunDoubleClick(sender As Object, e As CellClickEventArgs)
        ' Double-clicks on headers are ignored, and so is any row index outside the current sample
        ' list.
        If e.RowHeader OrElse e.ColumnHeader Then Return
        Dim row As Integer = e.Row
        If row < 0 OrElse row >= fpYemun_Sheet1.RowCount Then Return

        Dim txt As String = Convert.ToString(fpYemun_Sheet1.Cells(row, YCOL_TEXT).Value).Trim()
        If txt = "" Then Return

        Dim s = fpContent_Sheet1

        ' 중복 체크
        For i = 0 To s.RowCount - 1
            ' The duplicate test compares trimmed text with every row, so a sample already present
            ' anywhere is not added a second time.
            If Convert.ToString(s.Cells(i, COL_TEXT).Value).Trim() = txt Then
                footerLabel.Text = "  이미 추가된 예문입니다."
                Return
            End If
        Next

        ' 빈 행 찾거나 추가
        Dim targetRow As Integer = -1
        For i = 0 To s.RowCount - 1
            ' Prefers the first blank row, so a freshly loaded grid with padding rows fills those
            ' before growing.
            If Convert.ToString(s.Cells(i, COL_TEXT).Value).Trim() = "" Then targetRow = i : Exit For
        Next
        If targetRow < 0 Then
            ' A full grid with no blank row rejects the sample and does not overwrite anything.
            If s.RowCount >= MAX_ROWS Then
                footerLabel.Text = "  본문이 가득 찼습니다. (최대 " & MAX_ROWS & "줄)"
                Return
            End If
            s.RowCount += 1
            targetRow = s.RowCount - 1
        End If

        s.Cells(targetRow, COL_TEXT).Value = txt
        RenumberAndFit()

        Try
            ' Strike-through and a tint only mark the sample as used; a second add is stopped by
            ' the duplicate test, not by this styling.
            fpYemun_Sheet1.Cells(row, YCOL_TEXT).Font = New Font("맑은 고딕", 10.0F, FontStyle.Strikeout)
            fpYemun_Sheet1.Cells(row, YCOL_TEXT).BackColor = Color.FromArgb(192, 215, 236)
        Catch : End Try

        footerLabel.Text = "  예문을 추가했습니다."
    End Sub

    Private Sub OnYemunSave(sender As Object, e As EventArgs)
        If 현재카테고리 = "" Then 현재카테고리 = "최신예문"
        ' The two year-based categories are read-only on the server side of this form, so saving
        ' there is refused.
        If 현재카테고리 = "올해예문" OrElse 현재카테고리 = "작년예문" Then
            footerLabel.Text = "  보기 전용 — '우리학교'에서 저장하세요"
            Return
        End If

        Dim textList As New List(Of String)()
        With fpContent_Sheet1
            For r As Integer = 0 To .RowCount - 1
                Dim t As String = Convert.ToString(.Cells(r, COL_TEXT).Value).Trim()
                ' Only rows of at least 10 characters after trimming are offered as samples, which
                ' leaves short or blank lines out.
                If t.Length >= 10 Then textList.Add(t)
            Next
        End With
        If textList.Count = 0 Then
            footerLabel.Text = "  등록할 예문이 없습니다(10자 이상 본문 필요)."
            Return
        End If

        Dim q As String = $"현재 본문 {textList.Count}건을 '{현재카테고리}' 예문으로 등록합니다."
        If EduMsg.Show(q, "예문 등록", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim ok As Boolean
                ' "우리학교" samples are stored per year, city, school and _반, while all other
                ' categories are stored with the current month.
                If 현재카테고리 = "우리학교" Then
                    ok = web.저장우리학교(YearInt(), AppSettings.gCity, AppSettings.gSchool,
                                             MakeHakkiCode(), _주차, _반.ToString(), textList)
                Else
                    ok = web.저장예문(현재카테고리, MakeHakkiCode(), _주차, GuessMonth(), textList)
                End If
                footerLabel.Text = If(ok, "  예문 등록 완료", "  예문 등록 실패(서버 확인)")
                ' The list is reloaded only on success, so the new entries appear and the grid
                ' matches the server.
                If ok Then LoadYemun(현재카테고리)
            Catch ex As Exception
                footerLabel.Text = "  예문 등록 오류: " & ex.Message
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End If
    End Sub

    Private Sub OnYemunDelete(sender As Object, e As EventArgs)
        ' Deletion acts on the active row of the sample grid and needs the ID held in YCOL_ID; a
        ' row without an ID can't be deleted.
        Dim r As Integer = fpYemun.ActiveSheet.ActiveRowIndex
        If r < 0 OrElse r >= fpYemun_Sheet1.RowCount Then
            footerLabel.Text = "  삭제할 예문을 선택하세요."
            Return
        End If

        Dim id As String = Convert.ToString(fpYemun_Sheet1.Cells(r, YCOL_ID).Value)
        If id = "" Then
            footerLabel.Text = "  예문 ID가 없어 삭제할 수 없습니다."
            Return
        End If

        If EduMsg.Show("선택한 예문을 공유 목록에서 삭제합니다. 진행할까요?", "예문 삭제", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then
            Return
        End If

        ' This check runs after the confirmation prompt, so for the read-only categories the user
        ' confirms and then sees the refusal.
        If 현재카테고리 = "올해예문" OrElse 현재카테고리 = "작년예문" Then
            footerLabel.Text = "  올해/작년예문은 열람 전용이라 삭제할 수 없습니다."
            Return
        End If

        Me.Cursor = Cursors.WaitCursor
        Try
            Dim ok As Boolean
            ' "우리학교" entries are removed by year and ID, the others by semester code, week and ID,
            ' matching how each was fetched.
            If 현재카테고리 = "우리학교" Then
                ok = web.삭제우리학교(YearInt(), id)
            Else
                ok = web.삭제예문(MakeHakkiCode(), _주차, id)
            End If

            If ok Then
                LoadYemun(현재카테고리)
                footerLabel.Text = "  예문 삭제 완료"
            Else
                footerLabel.Text = "  예문 삭제 실패(서버 확인)"
            End If
        Catch ex As Exception
            footerLabel.Text = "  예문 삭제 오류: " & ex.Message
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Function YearInt() As Integer
        Dim n As Integer
        ' Accepts _연도 only if it parses to a number above 2000, then tries AppSettings.gYear the
        ' same way, then uses the current year; a two-digit value such as 24 falls through.
        If Integer.TryParse((_연도 & "").Trim(), n) AndAlso n > 2000 Then Return n
        If Integer.TryParse((AppSettings.gYear & "").Trim(), n) AndAlso n > 2000 Then Return n
        Return Date.Now.Year
    End Function

    Private Function MakeHakkiCode() As String
        ' The code is _학년 followed by "2" if _학기 contains a "2", or "1" otherwise; _학년 3 with
        ' "2학기" gives "32".
        Dim 학기Num As String = If(_학기.Contains("2"), "2", "1")
        Return _학년.ToString() & 학기Num
    End Function

    Private Function GuessMonth() As Integer
        Dim m As Integer
        ' Returns the current month, with 3 used only if reading the clock throws.
        Try : m = Date.Now.Month : Catch : m = 3 : End Try
        Return m
    End Function

    Private Sub OnSave(sender As Object, e As EventArgs)
        ' The caller sees the normalized grid text, not the raw rows, through Content once
        ' DialogResult is OK.
        Content = GridToContent()
        Me.DialogResult = DialogResult.OK : Me.Close()
    End Sub

    Private Sub OnCloseClick(sender As Object, e As EventArgs)
        Dim current As String = GridToContent()
        ' No prompt when nothing changed; Cancel keeps the dialog open, Yes saves like OnSave, and
        ' No falls through to close with DialogResult.Cancel.
        If current <> (_loadedContent & "") Then
            Select Case EduMsg.Show("변경한 내용을 저장할까요?", "가정통신", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                Case DialogResult.Cancel : Return
                Case DialogResult.Yes : Content = current : Me.DialogResult = DialogResult.OK : Me.Close() : Return
            End Select
        End If
        Me.DialogResult = DialogResult.Cancel : Me.Close()
    End Sub

    ''' <summary>
    ''' Writes this grid's text into the same week for 반 1 to 9 of the same _학년, reading each row
    ''' first so the other weekly fields are written back unchanged.
    ''' </summary>
    Private Sub OnApplyToAll(sender As Object, e As EventArgs)
        Dim msg As String = $"{_학년}학년 전체 반에 덮어쓸까요?"
        If EduMsg.Show(msg, "학년 전체 적용", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        Dim contentText = GridToContent()
        Try
            Dim 반수 As Integer = 0
            For 반 As Integer = 1 To 9
                Try
                    Dim row = EasyEduDb.Get주간정보(_학년, 반, _학기, _연도, _주차)
                    Dim 속담 As String = "" : Dim 한자 As String = "" : Dim 비고 As String = "" : Dim 나의다짐 As String = "" : Dim 퀴즈 As String = ""
                    If row IsNot Nothing Then
                        속담 = If(row("속담"), "").ToString() : 한자 = If(row("한자"), "").ToString() : 비고 = If(row("비고"), "").ToString() : 나의다짐 = If(row("나의다짐"), "").ToString()
                        ' 퀴즈 is read in its own Try so a failure there leaves it empty and does
                        ' not skip that 반.
                        Try : 퀴즈 = If(row("퀴즈"), "").ToString() : Catch : End Try
                    End If
                    ' A failure for one 반 is swallowed and that 반 is not counted, so the footer
                    ' count can be lower than 9.
                    EasyEduDb.Save주간정보(_학년, 반, _학기, _연도, _주차, contentText, 속담, 한자, 비고, 나의다짐, 퀴즈)
                    반수 += 1
                Catch : End Try
            Next
            footerLabel.Text = $"  {_학년}학년 {반수}개 반에 가정통신 적용 완료"
        Catch ex As Exception
            EduMsg.Show("학년 전체 적용 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Builds a modal picker at runtime listing the stored 가정통신 of other 반 for the same _학년 and
    ''' week, and loads the chosen text into the grid.
    ''' </summary>
    Private Sub OnLoadOtherClass(sender As Object, e As EventArgs)
        Try
            Dim dt = EasyEduDb.Get가정통신공유(_학년, _학기, _연도, _주차)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                EduMsg.Show("같은 학년에 저장된 가정통신이 없습니다.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Using selectForm As New Form()
                selectForm.Text = $"{_학년}학년 가정통신 목록  ({_주차}주차)"
                selectForm.Font = New Font("맑은 고딕", 9.0F)
                selectForm.FormBorderStyle = FormBorderStyle.FixedDialog
                selectForm.MaximizeBox = False : selectForm.MinimizeBox = False
                selectForm.StartPosition = FormStartPosition.CenterParent
                selectForm.ClientSize = New Size(520, 360)
                selectForm.BackColor = Color.White

                Dim lbl As New Label() With {
                    .Text = "불러올 반을 선택하세요:", .Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold),
                    .Dock = DockStyle.Top, .Height = 32, .Padding = New Padding(8, 8, 0, 0),
                    .TextAlign = ContentAlignment.MiddleLeft}
                Dim classList As New ListView() With {
                    .Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True,
                    .Font = New Font("맑은 고딕", 9.5F), .GridLines = True, .MultiSelect = False}
                classList.Columns.Add("반", 50, HorizontalAlignment.Center)
                classList.Columns.Add("가정통신 내용", 450, HorizontalAlignment.Left)
                For Each row As DataRow In dt.Rows
                    Dim 반 As String = row("반").ToString()
                    Dim 내용 As String = If(row("가정통신"), "").ToString()
                    ' The list shows a one-line preview cut to 200 characters plus "...", while
                    ' the Tag keeps the full text that is loaded.
                    Dim 표시 As String = 내용.Replace(vbCrLf, " ").Replace(vbLf, " ")
                    If 표시.Length > 200 Then 표시 = 표시.Substring(0, 200) & "..."
                    Dim item As New ListViewItem(반 & "반") : item.SubItems.Add(표시) : item.Tag = 내용
                    classList.Items.Add(item)
                Next

                Dim btnPanel As New Panel() With {.Dock = DockStyle.Bottom, .Height = 44, .BackColor = Color.FromArgb(245, 245, 248)}
                Dim btnSelect As New Button() With {.Text = "선택 적용", .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat, .Size = New Size(100, 32), .Location = New Point(310, 6), .Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter}
                btnSelect.FlatAppearance.BorderSize = 0
                AddHandler btnSelect.Click, Sub()
                                                If classList.SelectedItems.Count > 0 Then
                                                    ' The chosen text is passed back through
                                                    ' selectForm.Tag, which the caller reads after
                                                    ' ShowDialog returns OK.
                                                    selectForm.Tag = classList.SelectedItems(0).Tag
                                                    selectForm.DialogResult = DialogResult.OK : selectForm.Close()
                                                Else
                                                    EduMsg.Show("반을 선택하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                End If
                                            End Sub
                Dim btnCancel As New Button() With {.Text = "취소", .BackColor = Color.FromArgb(180, 180, 180), .ForeColor = Color.White, .FlatStyle = FlatStyle.Flat, .Size = New Size(80, 32), .Location = New Point(420, 6), .Font = New Font("맑은 고딕", 9.0F), .TextAlign = ContentAlignment.MiddleCenter}
                btnCancel.FlatAppearance.BorderSize = 0
                AddHandler btnCancel.Click, Sub()
                                                selectForm.DialogResult = DialogResult.Cancel : selectForm.Close()
                                            End Sub
                AddHandler classList.DoubleClick, Sub()
                                                      If classList.SelectedItems.Count > 0 Then
                                                          selectForm.Tag = classList.SelectedItems(0).Tag
                                                          selectForm.DialogResult = DialogResult.OK : selectForm.Close()
                                                      End If
                                                  End Sub

                btnPanel.Controls.AddRange({btnSelect, btnCancel})
                ' The Fill list is added first so that, with WinForms docking, the top label and
                ' bottom panel claim their edges and the list takes the space left.
                selectForm.Controls.Add(classList) : selectForm.Controls.Add(lbl) : selectForm.Controls.Add(btnPanel)
                selectForm.AcceptButton = btnSelect : selectForm.CancelButton = btnCancel

                If selectForm.ShowDialog(Me) = DialogResult.OK AndAlso selectForm.Tag IsNot Nothing Then
                    ' Replaces the grid content, subject to MAX_ROWS, but leaves _loadedContent as
                    ' it was, so closing afterwards asks whether to save.
                    LoadContentToGrid(selectForm.Tag.ToString())
                    footerLabel.Text = "  다른 반 가정통신 불러오기 완료"
                End If
            End Using
        Catch ex As Exception
            EduMsg.Show("다른 반 불러오기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

End Class
End Namespace
