' Shows a read-only spreadsheet of school events for one grade, with the class periods each event
' covers and the hours it counts toward subject time or toward one of three activity areas, and
' can print that sheet. The constructor stores the grade, then runs SetupInfo, SetupGrid and
' LoadData in that order: SetupGrid sizes and styles the active sheet, and LoadData then fills it
' and builds a totals row. The column-index constants are shared by layout, styling, data filling
' and the resize handler. lblInfo's text serves both as the on-screen caption and as the second
' line of the print header.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

Public Class HangsaSisuForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Grade passed to the constructor; SetupInfo shows it in the caption and LoadData passes it to
    ''' Get학년행사 to choose which events to list.
    ''' </summary>
    Private thak As Integer
    ''' <summary>
    ''' Read once when the form is built; LoadData uses it only when EasyEduDb.DbPath is still
    ''' empty.
    ''' </summary>
    Private ReadOnly basePath As String = AppSettings.GetBasePath()
    ''' <summary>
    ''' Set by LoadData to the number of event rows written, not counting the totals row.
    ''' </summary>
    Private dataRowCount As Integer = 0

    ' 열 인덱스
    Private Const COL_SEQ As Integer = 0
    Private Const COL_EVENT As Integer = 1
    Private Const COL_DATE As Integer = 2
    Private Const COL_TARGET As Integer = 3
    ''' <summary>
    ''' Period p (1 to 8) lands in column COL_P1 + p - 1, so period 3 goes to column 6 and period 8
    ''' to column 11.
    ''' </summary>
    Private Const COL_P1 As Integer = 4          ' 1교시 ~ 8교시: 4~11
    ''' <summary>
    ''' COL_SUBJ through COL_TOTAL (12 to 16) must stay contiguous, because SetupGrid shades them
    ''' with a single loop over that range.
    ''' </summary>
    Private Const COL_SUBJ As Integer = 12       ' 과목
    Private Const COL_JAUL As Integer = 13       ' 자
    Private Const COL_DONG As Integer = 14       ' 동
    Private Const COL_JINRO As Integer = 15      ' 진
    Private Const COL_TOTAL As Integer = 16      ' 계
    Private Const COL_BIGO As Integer = 17       ' 비고
    ''' <summary>
    ''' Equals COL_BIGO + 1, so loops written as "0 To COL_BIGO" reach every column.
    ''' </summary>
    Private Const TOTAL_COLS As Integer = 18
    ''' <summary>
    ''' Starting row count. LoadData raises it when the events plus a totals row would not fit.
    ''' </summary>
    Private Const DATA_ROWS As Integer = 35

    ' 색상
    Private ReadOnly headerBg As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly headerFg As Color = Color.White
    Private ReadOnly sisuHeaderBg As Color = Color.FromArgb(255, 240, 240)
    Private ReadOnly sisuHeaderFg As Color = Color.FromArgb(190, 30, 30)
    Private ReadOnly altRowBg As Color = Color.FromArgb(245, 249, 253)
    Private ReadOnly normalRowBg As Color = Color.White
    Private ReadOnly gridLineColor As Color = Color.FromArgb(210, 218, 226)
    Private ReadOnly sumRowBg As Color = Color.FromArgb(235, 240, 250)

    ''' <summary>
    ''' These fonts live as long as the form and are assigned to many header and data cells.
    ''' </summary>
    Private ReadOnly fontHeader As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
    Private ReadOnly fontHeaderSmall As New Font("맑은 고딕", 8.5F, FontStyle.Bold)
    Private ReadOnly fontData As New Font("맑은 고딕", 10F)
    Private ReadOnly fontDataBold As New Font("맑은 고딕", 10F, FontStyle.Bold)

    Public Sub New(grade As Integer)
        InitializeComponent()
        thak = grade

        ' Uses the first manifest resource whose name ends with the icon file name. If loading
        ' fails, the form silently keeps its default icon.
        Try
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each resName In asm.GetManifestResourceNames()
                If resName.EndsWith("EasyEdu.ico") Then
                    Using s = asm.GetManifestResourceStream(resName)
                        Me.Icon = New Icon(s)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try

        EasyEduDesign.ApplyBarButton(btnPrint, Color.White, EasyEduColors.BtnBlue)
        EasyEduDesign.ApplyBarButton(btnClose, Color.White, EasyEduColors.BtnBlue)

        ' Order matters: LoadData writes into the rows and columns that SetupGrid has just sized.
        ' A failure here shows the full exception text, but the form still opens.
        Try
            SetupInfo()
            SetupGrid()
            LoadData()
        Catch ex As Exception
            EduMsg.Show("초기화 오류: " & ex.ToString(), "오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' If gBan cannot be converted by CInt, the exception is swallowed and lblInfo keeps its
    ''' earlier text, which btnPrint_Click would then print as well.
    ''' </summary>
    Private Sub SetupInfo()
        Try
            Dim schoolName As String = AppSettings.gSchool
            ' A missing or empty school name falls back to a placeholder label.
            If schoolName Is Nothing OrElse schoolName = "" Then schoolName = "학교명"

            Dim gh As String = AppSettings.gYear
            ' Only Nothing triggers the current-year fallback; an empty string is shown as is.
            If gh Is Nothing Then gh = DateTime.Now.Year.ToString()

            Dim gTitle As String = gh
            Dim gBan As String = AppSettings.gBan
            Dim gTeacher As String = If(AppSettings.gTeacher Is Nothing, "", AppSettings.gTeacher)
            lblInfo.Text = $"{gTitle}학년도  {schoolName}  {thak}학년 {AppSettings.반라벨(CInt(gBan))}  담임 {gTeacher} (인)"

        Catch
        End Try
    End Sub

    Private Sub SetupGrid()
        Try
            ' Makes sure sheet 0 exists before it is made active, so fpSpread1.ActiveSheet is
            ' never Nothing afterwards.
            If fpSpread1.Sheets.Count = 0 Then
                fpSpread1.Sheets.Add(New FarPoint.Win.Spread.SheetView())
            End If
            fpSpread1.ActiveSheetIndex = 0

            Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet

            sheet.ColumnCount = TOTAL_COLS
            sheet.RowCount = DATA_ROWS
            ' Three header levels: row 0 holds the group titles, row 1 the period numbers and the
            ' 교/창체/계 groups, and row 2 the 과/자/동/진 labels.
            sheet.ColumnHeader.RowCount = 3

            ' ★ rowheader 숨기기
            sheet.RowHeader.Visible = False

            sheet.OperationMode = FarPoint.Win.Spread.OperationMode.ReadOnly
            sheet.GrayAreaBackColor = Color.FromArgb(248, 250, 253)
            sheet.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(
                FarPoint.Win.Spread.GridLineType.Flat, gridLineColor)
            sheet.VerticalGridLine = New FarPoint.Win.Spread.GridLine(
                FarPoint.Win.Spread.GridLineType.Flat, gridLineColor)

            ' 행 높이
            sheet.ColumnHeader.Rows(0).Height = 28
            sheet.ColumnHeader.Rows(1).Height = 28
            sheet.ColumnHeader.Rows(2).Height = 24

            ' Rows that LoadData adds past DATA_ROWS get no height or
            ' shading from here.
            For i As Integer = 0 To DATA_ROWS - 1
                ' Rows that LoadData adds beyond DATA_ROWS do not get this height.
                sheet.Rows(i).Height = 28
            Next

            SetColumnWidths(sheet)

            ' ── 전체 헤더 기본 스타일 ──
            For row As Integer = 0 To 2
                For col As Integer = 0 To COL_BIGO
                    sheet.ColumnHeader.Cells(row, col).BackColor = headerBg
                    sheet.ColumnHeader.Cells(row, col).ForeColor = headerFg
                    sheet.ColumnHeader.Cells(row, col).HorizontalAlignment =
                        FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    sheet.ColumnHeader.Cells(row, col).VerticalAlignment =
                        FarPoint.Win.Spread.CellVerticalAlignment.Center
                    sheet.ColumnHeader.Cells(row, col).Font = fontHeaderSmall
                Next
            Next

            ' ── Row0: 기본 헤더 ──
            sheet.ColumnHeader.Cells(0, COL_SEQ).RowSpan = 3
            sheet.ColumnHeader.Cells(0, COL_SEQ).Value = "순"
            sheet.ColumnHeader.Cells(0, COL_SEQ).Font = fontHeader

            sheet.ColumnHeader.Cells(0, COL_EVENT).RowSpan = 3
            sheet.ColumnHeader.Cells(0, COL_EVENT).Value = "행사명"
            sheet.ColumnHeader.Cells(0, COL_EVENT).Font = fontHeader

            sheet.ColumnHeader.Cells(0, COL_DATE).RowSpan = 3
            sheet.ColumnHeader.Cells(0, COL_DATE).Value = "날짜(요일)"
            sheet.ColumnHeader.Cells(0, COL_DATE).Font = fontHeader

            sheet.ColumnHeader.Cells(0, COL_TARGET).RowSpan = 3
            sheet.ColumnHeader.Cells(0, COL_TARGET).Value = "대상"
            sheet.ColumnHeader.Cells(0, COL_TARGET).Font = fontHeader

            ' Spans columns 4 to 11 for the eight periods; the 시수 group below spans 5 columns, 12
            ' to 16.
            sheet.ColumnHeader.Cells(0, COL_P1).ColumnSpan = 8
            sheet.ColumnHeader.Cells(0, COL_P1).Value = "교시"
            sheet.ColumnHeader.Cells(0, COL_P1).Font = fontHeader

            sheet.ColumnHeader.Cells(0, COL_SUBJ).ColumnSpan = 5
            sheet.ColumnHeader.Cells(0, COL_SUBJ).Value = "시수"
            sheet.ColumnHeader.Cells(0, COL_SUBJ).Font = fontHeader
            sheet.ColumnHeader.Cells(0, COL_SUBJ).BackColor = sisuHeaderBg
            sheet.ColumnHeader.Cells(0, COL_SUBJ).ForeColor = sisuHeaderFg

            sheet.ColumnHeader.Cells(0, COL_BIGO).RowSpan = 3
            sheet.ColumnHeader.Cells(0, COL_BIGO).Value = "비고"
            sheet.ColumnHeader.Cells(0, COL_BIGO).Font = fontHeader

            ' ── Row1: 교시 번호 + 창체 상위헤더 ──
            For i As Integer = 0 To 7
                ' Period numbers have no third header level, so each one fills rows 1 and 2.
                sheet.ColumnHeader.Cells(1, COL_P1 + i).RowSpan = 2
                sheet.ColumnHeader.Cells(1, COL_P1 + i).Value = (i + 1).ToString()
            Next

            sheet.ColumnHeader.Cells(1, COL_SUBJ).Value = "교"
            sheet.ColumnHeader.Cells(1, COL_SUBJ).BackColor = sisuHeaderBg
            sheet.ColumnHeader.Cells(1, COL_SUBJ).ForeColor = sisuHeaderFg

            ' 창체 covers the 자, 동 and 진 columns (13 to 15), while 계 spans down through row 2.
            sheet.ColumnHeader.Cells(1, COL_JAUL).ColumnSpan = 3
            sheet.ColumnHeader.Cells(1, COL_JAUL).Value = "창체"
            sheet.ColumnHeader.Cells(1, COL_JAUL).BackColor = sisuHeaderBg
            sheet.ColumnHeader.Cells(1, COL_JAUL).ForeColor = sisuHeaderFg

            sheet.ColumnHeader.Cells(1, COL_TOTAL).RowSpan = 2
            sheet.ColumnHeader.Cells(1, COL_TOTAL).Value = "계"
            sheet.ColumnHeader.Cells(1, COL_TOTAL).Font = fontHeader
            sheet.ColumnHeader.Cells(1, COL_TOTAL).BackColor = sisuHeaderBg
            sheet.ColumnHeader.Cells(1, COL_TOTAL).ForeColor = sisuHeaderFg

            ' ── Row2: 소분류 (과, 자, 동, 진) ──
            Dim sisuCols() As Integer = {COL_SUBJ, COL_JAUL, COL_DONG, COL_JINRO}
            Dim sisuLabels() As String = {"과", "자", "동", "진"}
            For k As Integer = 0 To 3
                sheet.ColumnHeader.Cells(2, sisuCols(k)).Value = sisuLabels(k)
                sheet.ColumnHeader.Cells(2, sisuCols(k)).BackColor = sisuHeaderBg
                sheet.ColumnHeader.Cells(2, sisuCols(k)).ForeColor = sisuHeaderFg
            Next

            ' ── 데이터 컬럼 기본 스타일 ──
            For c As Integer = 0 To COL_BIGO
                sheet.Columns(c).HorizontalAlignment =
                    FarPoint.Win.Spread.CellHorizontalAlignment.Center
                sheet.Columns(c).VerticalAlignment =
                    FarPoint.Win.Spread.CellVerticalAlignment.Center
                sheet.Columns(c).Font = fontData
            Next

            ' 행사명: 좌측 정렬
            sheet.Columns(COL_EVENT).HorizontalAlignment =
                FarPoint.Win.Spread.CellHorizontalAlignment.Left

            ' 비고 좌측
            sheet.Columns(COL_BIGO).HorizontalAlignment =
                FarPoint.Win.Spread.CellHorizontalAlignment.Left

            ' 짝수/홀수 행 배경
            For r As Integer = 0 To DATA_ROWS - 1
                ' Row 0 is white and row 1 is tinted, alternating down to DATA_ROWS - 1.
                sheet.Rows(r).BackColor = If(r Mod 2 = 1, altRowBg, normalRowBg)
            Next

            ' ★ 시수 열 배경색 (교시 열과 구분) — 행마다 번갈아
            Dim sisuBgLight As Color = Color.FromArgb(255, 252, 252)
            ' These cell colours override the row shading in the five hour columns, so row 0 gets
            ' (255,252,252) and row 1 gets (252,248,250).
            For r As Integer = 0 To DATA_ROWS - 1
                For c As Integer = COL_SUBJ To COL_TOTAL
                    If r Mod 2 = 0 Then
                        sheet.Cells(r, c).BackColor = sisuBgLight
                    Else
                        sheet.Cells(r, c).BackColor = Color.FromArgb(252, 248, 250)
                    End If
                Next
            Next

            fpSpread1.HorizontalScrollBarPolicy =
                FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            fpSpread1.VerticalScrollBarPolicy =
                FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded

        Catch ex As Exception
            ' Errors only go to debug output, and LoadData still runs against whatever state the
            ' sheet was left in.
            Debug.WriteLine("SetupGrid: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The widths of the fixed columns here must add up to fixedColsWidth in HangsaSisuForm_Resize:
    ''' 36+50+8×28+4×28+34 = 456.
    ''' </summary>
    Private Sub SetColumnWidths(sheet As FarPoint.Win.Spread.SheetView)
        sheet.Columns(COL_SEQ).Width = 36
        sheet.Columns(COL_EVENT).Width = 160
        sheet.Columns(COL_DATE).Width = 100
        sheet.Columns(COL_TARGET).Width = 50
        For i As Integer = 0 To 7
            sheet.Columns(COL_P1 + i).Width = 28
        Next
        sheet.Columns(COL_SUBJ).Width = 28
        sheet.Columns(COL_JAUL).Width = 28
        sheet.Columns(COL_DONG).Width = 28
        sheet.Columns(COL_JINRO).Width = 28
        sheet.Columns(COL_TOTAL).Width = 34
        sheet.Columns(COL_BIGO).Width = 110
    End Sub

    Private Sub LoadData()
        Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
        If sheet Is Nothing Then Return

        Try
            ' Initializes the database on first use if no path has been set yet.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(basePath)

            Dim dt As DataTable = EasyEduDb.Get학년행사(thak)
            ' With no events, no totals row is made and all DATA_ROWS blank rows stay visible.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return

            ' Leaves room for the totals row. For example, 40 events gives 42 > 35, so RowCount
            ' becomes 43; 33 events gives 35, which fits the existing 35 rows.
            If dt.Rows.Count + 2 > sheet.RowCount Then
                sheet.RowCount = dt.Rows.Count + 3
            End If

            Dim rowIdx As Integer = 0
            Dim sumSubj As Integer = 0
            Dim sumJaul As Integer = 0
            Dim sumDong As Integer = 0
            Dim sumJinro As Integer = 0
            Dim sumTotal As Integer = 0

            For Each row As DataRow In dt.Rows
                sheet.Cells(rowIdx, COL_SEQ).Value = rowIdx + 1
                sheet.Cells(rowIdx, COL_SEQ).ForeColor = Color.FromArgb(100, 100, 100)

                ' The null-conditional call falls back to "" when the field value is Nothing.
                Dim en As String = If(row("행사명")?.ToString(), "")
                sheet.Cells(rowIdx, COL_EVENT).Value = en

                Dim eDate As String = If(row("날짜")?.ToString(), "")
                Dim eDay As String = If(row("요일")?.ToString(), "")
                sheet.Cells(rowIdx, COL_DATE).Value = FormatDateDay(eDate, eDay)

                ' The target column always shows the same fixed text, whatever the row contains.
                sheet.Cells(rowIdx, COL_TARGET).Value = "전반"

                ' ── 시작교시 ~ 종료교시 파싱 → ○ 표시 + 시수 계산 ──
                Dim 시작 As String = If(row("시작시간")?.ToString(), "")
                Dim 종료 As String = If(row("종료시간")?.ToString(), "")

                ' ParsePeriod returns 0 for blank or non-numeric text, and the checks below treat
                ' 0 as "no period".
                Dim startP As Integer = ParsePeriod(시작)
                Dim endP As Integer = ParsePeriod(종료)

                ' An event with only a start period counts as a single-period event.
                If endP = 0 AndAlso startP > 0 Then endP = startP

                ' 시작교시 ~ 종료교시 범위에 ○
                If startP > 0 AndAlso endP > 0 Then
                    ' Marks are capped at period 8. With start 3 and end 5, columns 6, 7 and 8 get
                    ' ○. If end is less than start, the loop marks nothing.
                    For p As Integer = startP To Math.Min(endP, 8)
                        If p >= 1 Then
                            sheet.Cells(rowIdx, COL_P1 + p - 1).Value = "○"
                        End If
                    Next
                End If

                ' 시수 = 종료교시 - 시작교시 + 1
                Dim jasi As Integer = 0
                If startP > 0 AndAlso endP > 0 Then
                    ' The hour count is not capped at 8, so start 7 with end 10 marks two periods
                    ' but counts 4 hours. An end before the start gives 0 or less, and nothing is
                    ' recorded.
                    jasi = endP - startP + 1
                End If

                Dim area As String = If(row("영역")?.ToString(), "").Trim()

                If jasi > 0 Then
                    ' Any area other than the three exact names, including blank, is counted under
                    ' the 교 (subject) column. Each event adds its hours once to its area column
                    ' and once to 계.
                    Select Case area
                        Case "자율자치활동"
                            sheet.Cells(rowIdx, COL_JAUL).Value = jasi
                            sumJaul += jasi
                        Case "동아리활동"
                            sheet.Cells(rowIdx, COL_DONG).Value = jasi
                            sumDong += jasi
                        Case "진로활동"
                            sheet.Cells(rowIdx, COL_JINRO).Value = jasi
                            sumJinro += jasi
                        Case Else
                            sheet.Cells(rowIdx, COL_SUBJ).Value = jasi
                            sumSubj += jasi
                    End Select

                    sheet.Cells(rowIdx, COL_TOTAL).Value = jasi
                    sheet.Cells(rowIdx, COL_TOTAL).Font = fontDataBold
                    sumTotal += jasi
                End If

                Dim biGo As String = If(row("비고")?.ToString(), "")
                If biGo <> "" Then
                    sheet.Cells(rowIdx, COL_BIGO).Value = biGo
                End If

                rowIdx += 1
            Next

            ' At this point rowIdx is the index just past the last event, which becomes the totals
            ' row.
            dataRowCount = rowIdx

            ' ★ 합계행
            If rowIdx < sheet.RowCount Then
                sheet.Cells(rowIdx, COL_SEQ).Value = ""
                sheet.Cells(rowIdx, COL_EVENT).Value = "합  계"
                sheet.Cells(rowIdx, COL_EVENT).HorizontalAlignment =
                    FarPoint.Win.Spread.CellHorizontalAlignment.Center

                ' Cell-level styling on the totals row overrides both the alternating row colour
                ' and the pink shading of the hour columns.
                For c As Integer = 0 To COL_BIGO
                    sheet.Cells(rowIdx, c).Font = fontDataBold
                    sheet.Cells(rowIdx, c).BackColor = sumRowBg
                    sheet.Cells(rowIdx, c).ForeColor = Color.FromArgb(30, 60, 120)
                Next

                Dim sumSisuColor As Color = Color.FromArgb(190, 30, 30)
                If sumSubj > 0 Then
                    sheet.Cells(rowIdx, COL_SUBJ).Value = sumSubj
                    sheet.Cells(rowIdx, COL_SUBJ).ForeColor = sumSisuColor
                End If
                If sumJaul > 0 Then
                    sheet.Cells(rowIdx, COL_JAUL).Value = sumJaul
                    sheet.Cells(rowIdx, COL_JAUL).ForeColor = sumSisuColor
                End If
                If sumDong > 0 Then
                    sheet.Cells(rowIdx, COL_DONG).Value = sumDong
                    sheet.Cells(rowIdx, COL_DONG).ForeColor = sumSisuColor
                End If
                If sumJinro > 0 Then
                    sheet.Cells(rowIdx, COL_JINRO).Value = sumJinro
                    sheet.Cells(rowIdx, COL_JINRO).ForeColor = sumSisuColor
                End If

                If sumTotal > 0 Then
                    sheet.Cells(rowIdx, COL_TOTAL).Value = sumTotal
                    sheet.Cells(rowIdx, COL_TOTAL).ForeColor = sumSisuColor
                End If
            End If

            ' 합계 이후 빈 행 숨기기
            For r As Integer = rowIdx + 1 To sheet.RowCount - 1
                sheet.Rows(r).Height = 0
            Next

        Catch ex As Exception
            ' A failure partway through leaves the rows written so far in place, with no totals
            ' row.
            Debug.WriteLine("LoadData: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Formats a parseable date as month.day(day), e.g. month 3, day 5 with day text X gives
    ''' "3.5(X)". When no day text is given, it is looked up from DayOfWeek, where index 0 is
    ''' Sunday. Unparseable text is returned as is with the day in parentheses, and an empty date
    ''' gives "".
    ''' </summary>
    Private Function FormatDateDay(dateStr As String, dayStr As String) As String
        Try
            Dim dt As DateTime
            If DateTime.TryParse(dateStr, dt) Then
                If dayStr = "" Then
                    Dim dayNames() As String = {"일", "월", "화", "수", "목", "금", "토"}
                    dayStr = dayNames(CInt(dt.DayOfWeek))
                End If
                Return dt.Month & "." & dt.Day & "(" & dayStr & ")"
            End If
        Catch
        End Try
        Return If(dateStr <> "", dateStr & "(" & dayStr & ")", "")
    End Function

    ''' <summary>
    ''' 시작교시/종료교시 문자열에서 숫자 추출
    ''' 예: "3", "3교시" → 3
    ''' </summary>
    Private Function ParsePeriod(s As String) As Integer
        If String.IsNullOrWhiteSpace(s) Then Return 0
        ' Removing the suffix and trimming turns both "3교시" and "3 교시" into 3. A signed value such
        ' as "-1" still parses, and callers ignore it because they check for values above 0.
        Dim cleaned As String = s.Replace("교시", "").Trim()
        Dim val As Integer
        If Integer.TryParse(cleaned, val) Then Return val
        Return 0
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub btnPrint_Click(sender As Object, e As EventArgs) Handles btnPrint.Click
        Try
            ' The printed header has two lines: the fixed title and the current caption. The user
            ' picks the printer in the print dialog, and the page is printed landscape.
            Dim pi As New FarPoint.Win.Spread.PrintInfo() With {
                .Header = "행사 교과 및 창체 시수배정표" & vbLf & lblInfo.Text,
                .ShowPrintDialog = True,
                .Orientation = FarPoint.Win.Spread.PrintOrientation.Landscape
            }
            fpSpread1.ActiveSheet.PrintInfo = pi
            ' Prints sheet 0, which is the sheet SetupGrid made active.
            fpSpread1.PrintSheet(0)
        Catch ex As Exception
            EduMsg.Show("인쇄 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub HangsaSisuForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Try
            ' Resize can fire while InitializeComponent is still running, before the spread
            ' control or its sheet exists.
            If fpSpread1 Is Nothing OrElse fpSpread1.ActiveSheet Is Nothing Then Return
            Dim sheet As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
            Dim availableWidth As Integer =
                fpSpread1.ClientSize.Width - SystemInformation.VerticalScrollBarWidth - 4
            ' This must equal the fixed column widths set in SetColumnWidths (456). Only 행사명, 날짜
            ' and 비고 stretch.
            Dim fixedColsWidth As Integer = 36 + 50 + 28 * 8 + 28 * 4 + 34
            Dim variableWidth As Integer = availableWidth - fixedColsWidth
            ' Below 300 pixels of spare width, the previous column widths are kept.
            If variableWidth < 300 Then Return

            ' The shares 0.42, 0.25 and 0.33 add up to 1. For example, a client width of 1200 with
            ' a 17-pixel scroll bar leaves 1179 − 4 − 456 = 719 spare pixels, giving widths of
            ' about 302, 180 and 237.
            sheet.Columns(COL_EVENT).Width = CSng(variableWidth * 0.42)
            sheet.Columns(COL_DATE).Width = CSng(variableWidth * 0.25)
            sheet.Columns(COL_BIGO).Width = CSng(variableWidth * 0.33)
        Catch
        End Try
    End Sub

End Class
End Namespace
