' Builds and recalculates a teaching-hours adjustment grid on FarPoint Spread sheets, with base,
' planned, adjustment and ratio rows for each year of a grade pair and a combined block below.
' BuildCleanGrid36 lays out a fresh 18×18 sheet, and FillGridAllGrades writes fixed base hours
' into the all-grades sheet. When a cell changes, OnCellChanged converts the event's zero-based
' position to the one-based row and column numbers that every helper here uses. It then sends the
' edit to CalcAdjustment12, CalcAdjustment36 or CalcSingleRow. Each of these derives the planned
' hours, the ratios, the totals and the group rows from the adjustment row. The flag _계산중 is
' shared across handler calls and keeps a nested recalculation from starting while one is running.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

    '=====================================================================
    ' 색상/폰트
    '=====================================================================

#Region "BuildCleanGrid36(FarPoint.Win.Spread.FpSpread fp, int grade)"
    ''' <summary>
    ''' Replaces every sheet of fp with one new sheet laid out as a header row and three four-row
    ''' blocks: first year, second year and grade group. The blocks are separated by thin spacer
    ''' rows. Only the adjustment cells are left editable. grade picks the column set (실과 shown only
    ''' from grade 5) and the fixed group base hours. Whether grade is odd or even decides which
    ''' year block counts as the current year.
    ''' </summary>
    Private Sub BuildCleanGrid36(fp As FarPoint.Win.Spread.FpSpread, grade As Integer)
        Dim sheet = New FarPoint.Win.Spread.SheetView
        sheet.SheetName = "Sheet1"
        sheet.ColumnCount = 18
        sheet.RowCount = 18

        ' Clearing first discards any earlier sheet and its values, so the sheet added next is the
        ' only sheet and also the active one.
        fp.Sheets.Clear()
        fp.Sheets.Add(sheet)
        fp.ActiveSheet.GrayAreaBackColor = Color.White
        sheet.GrayAreaBackColor = Color.White

        sheet.ColumnHeader.Visible = False
        sheet.RowHeader.Visible = False

        ' borderLine is used for ordinary cells. borderArea is applied afterwards to the
        ' adjustment rows so they stand out.
        Dim borderLine = New LineBorder(clrGridLine, 1)
        Dim borderArea = New LineBorder(clrGridBorder, 1)

        '-- 컬럼 너비
        sheet.Columns(0).Width = 0 : sheet.Columns(0).Visible = False
        sheet.Columns(1).Width = 6     '빈칸
        sheet.Columns(2).Width = 60    '학년
        sheet.Columns(3).Width = 0 : sheet.Columns(3).Visible = False  ' 보이지 않는 빈칸
        sheet.Columns(4).Width = 78    '구분-과목
        sheet.Columns(5).Width = 58    '국어
        sheet.Columns(6).Width = 52    '사회
        sheet.Columns(7).Width = 48    '도덕
        sheet.Columns(8).Width = 58    '수학
        sheet.Columns(9).Width = 52    '과학
        '실과
        If grade <= 4 Then
            ' For grades up to 4, the 실과 column is hidden with zero width. For grade 5 and up it
            ' is made visible again, because the same fp may be rebuilt for a different grade.
            sheet.Columns(10).Width = 0 : sheet.Columns(10).Visible = False
        Else
            sheet.Columns(10).Visible = True : sheet.Columns(10).Width = 52
        End If
        sheet.Columns(11).Width = 48   '체육
        sheet.Columns(12).Width = 48   '음악
        sheet.Columns(13).Width = 48   '미술
        sheet.Columns(14).Width = 52   '영어
        sheet.Columns(15).Width = 48   '창체
        sheet.Columns(16).Width = 48   '학교
        sheet.Columns(17).Width = 65   '총계

        '-- 행 높이 (총 18행: index 0-17)
        sheet.Rows(0).Height = 0 : sheet.Rows(0).Visible = False  ' 상단 보이지 않는 빈칸
        sheet.Rows(1).Height = 0 : sheet.Rows(1).Visible = False  ' 상단 보이지 않는 빈칸
        ' Hiding rows 0 and 1 makes the zero-based header row 2 the first visible row. Data blocks
        ' follow at 3–6, 8–11 and 13–16, with 6-pixel spacers at 7 and 12.
        sheet.Rows(2).Height = 30      '헤더 행

        sheet.Rows(3).Height = 26
        sheet.Rows(4).Height = 26
        sheet.Rows(5).Height = 28
        sheet.Rows(6).Height = 24
        sheet.Rows(7).Height = 6       '빈칸
        sheet.Rows(8).Height = 26
        sheet.Rows(9).Height = 26
        sheet.Rows(10).Height = 28
        sheet.Rows(11).Height = 24
        sheet.Rows(12).Height = 6      '빈칸
        sheet.Rows(13).Height = 26
        sheet.Rows(14).Height = 26
        sheet.Rows(15).Height = 28
        sheet.Rows(16).Height = 24
        ' Row 17 is a thin bottom padding row. RowCount was set to 18 above, so the guard passes.
        If sheet.RowCount > 17 Then sheet.Rows(17).Height = 4  ' 마지막 행

        '-- 기본 스타일
        sheet.DefaultStyle.Font = fontData
        sheet.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        Dim textctl = New TextCellType
        textctl.WordWrap = True
        ' Word wrap is turned on so that labels built with vbCrLf, such as the year and group
        ' names, show on two lines.
        sheet.DefaultStyle.CellType = textctl

        ' 헤더
        SetCellValue(sheet, 3, 3, "학년") : SetCellValue(sheet, 3, 5, "구분-과목")
        ' SetCellValue takes row and column numbers one above the zero-based sheet.Cells indexes.
        ' For example, (3, 3) lands on zero-based row 2, column 2: the header row and the 학년
        ' column sized above.
        SetCellValue(sheet, 3, 6, "국어") : SetCellValue(sheet, 3, 7, "사회") : SetCellValue(sheet, 3, 8, "도덕")
        SetCellValue(sheet, 3, 9, "수학") : SetCellValue(sheet, 3, 10, "과학")

        ' The 실과 header is written only when the column is visible. Otherwise the header cell is
        ' cleared, so a rebuilt sheet holds no leftover label.
        If grade >= 5 Then
            SetCellValue(sheet, 3, 11, "실과")
        Else
            SetCellValue(sheet, 3, 11, "")
        End If
        SetCellValue(sheet, 3, 12, "체육") : SetCellValue(sheet, 3, 13, "음악") : SetCellValue(sheet, 3, 14, "미술")
        SetCellValue(sheet, 3, 15, "영어") : SetCellValue(sheet, 3, 16, "창체") : SetCellValue(sheet, 3, 17, "학교") : SetCellValue(sheet, 3, 18, "총계")

        '-- 헤더 행 스타일
        For c As Integer = 1 To 17
            ' Styles the zero-based header row across columns 1–17. Column 0 stays plain because
            ' it is hidden.
            If c < sheet.ColumnCount Then
                sheet.Cells(2, c).BackColor = clrHeaderBg
                sheet.Cells(2, c).Font = fontHeader
                sheet.Cells(2, c).Border = New LineBorder(clrGridBorder, 1)
            End If
        Next

        '================== 좌측 구분 레이블 ==================
        SetCellValue(sheet, 4, 5, "기준시수")
        ' Column 5 in SetCellValue numbering is the visible label column. It holds the same four
        ' labels (base, planned, adjustment, ratio) in each of the three blocks.
        SetCellValue(sheet, 5, 5, "편성시수")
        SetCellValue(sheet, 6, 5, "증감시수")
        SetCellValue(sheet, 7, 5, "증감비율")
        SetCellValue(sheet, 9, 5, "기준시수")
        SetCellValue(sheet, 10, 5, "편성시수")
        SetCellValue(sheet, 11, 5, "증감시수")
        SetCellValue(sheet, 12, 5, "증감비율")
        SetCellValue(sheet, 14, 5, "기준시수")
        SetCellValue(sheet, 15, 5, "편성시수")
        SetCellValue(sheet, 16, 5, "증감시수")
        SetCellValue(sheet, 17, 5, "증감비율")
        ' These zero-based rows are the data rows of all three blocks, skipping the header and the
        ' spacers at 7 and 12. Their label cells in zero-based column 4 get a smaller gray font.
        Dim 보조숫자열 = New Integer() {3, 4, 5, 6, 8, 9, 10, 11, 13, 14, 15, 16}
        For Each rowIndex In 보조숫자열
            sheet.Cells(rowIndex, 4).Font = New Font("맑은 고딕", 9)
            sheet.Cells(rowIndex, 4).ForeColor = Color.FromArgb(80, 90, 105)
        Next

        Dim 학년군 As String
        Dim csv() As String
        ' Each array holds 13 group base values for columns 6–18. The last value is the sum of the
        ' numeric entries before it. For grades 3–4: 408+204+68+272+204+204+136+136+136+204 =
        ' 1972. For grades 5–6, 실과 adds 136 and 영어 rises from 136 to 204, giving 2176.
        If grade <= 4 Then
            학년군 = "3~4" & vbCrLf & "학년군"
            csv = {"408", "204", "68", "272", "204", "—", "204", "136", "136", "136", "204", "—", "1972"}
        Else
            학년군 = "5~6" & vbCrLf & "학년군"
            csv = {"408", "204", "68", "272", "204", "136", "204", "136", "136", "204", "204", "—", "2176"}
        End If
        SetCellValue(sheet, 14, 3, 학년군)
        ' Entry i goes to column 6+i, so entry 12 lands in the 총계 column 18 of group row 14.
        For i As Integer = 0 To 12
            SetCellValue(sheet, 14, 6 + i, csv(i))
        Next
        ' For grades up to 4, the 실과 adjustment cells in both year blocks are cleared. That column
        ' stays hidden, and it is also skipped by the unlock loop below.
        If grade <= 4 Then
            SetCellValue(sheet, 6, 11, "")
            SetCellValue(sheet, 11, 11, "")
        End If

        '-- 학년군의 홀수 학년과 짝수 학년
        Dim grade2 As Integer = If(grade Mod 2 = 1, grade, grade - 1)
        ' grade2 is the odd grade of the pair (3→3, 4→3), and nextGradeOdd is the even grade after
        ' it. The first block is always labelled with grade2 and the second with nextGradeOdd.
        Dim nextGradeOdd As Integer = grade2 + 1  ' 예: 1→2, 3→4, 5→6
        ' tyear is converted to a number and used for the year labels. For an odd grade the blocks
        ' read tyear and tyear+1 (예정). For an even grade they read tyear-1 and tyear.
        Dim nextgrade As Integer = CInt(tyear)
        ' For an odd grade the first block is the current year: its adjustment row 6 is bolded and
        ' row 11 is not. CalcOtherGrade then fills row 9 with group base row 14 minus row 4. The
        ' even-grade branch mirrors this: it bolds row 11 and fills row 4 from row 14 minus row 9.
        If grade = grade2 Then
            SetCellValue(sheet, 4, 3, grade2 & "학년" & vbCrLf & "(" & nextgrade & ")")
            SetCellValue(sheet, 9, 3, nextGradeOdd & "학년" & vbCrLf & "(" & (nextgrade + 1) & "예정)")
            '-- 조건부 볼드 (현재 학년 증감행)
            SetRowBold(sheet, 6, 5, 18, True)
            SetRowBold(sheet, 11, 5, 18, False)
            '************************ 다른 학년 기준시수 계산 ************************
            CalcOtherGrade(sheet, 14, 4, 9, 6, 18)
        Else
            SetCellValue(sheet, 4, 3, grade2 & "학년" & vbCrLf & "(" & (nextgrade - 1) & ")")
            SetCellValue(sheet, 9, 3, nextGradeOdd & "학년" & vbCrLf & "(" & nextgrade & ")")
            '-- 조건부 볼드 (현재 학년 증감행)
            SetRowBold(sheet, 6, 5, 18, False)
            SetRowBold(sheet, 11, 5, 18, True)
            '************************ 다른 학년 기준시수 계산 ************************
            CalcOtherGrade(sheet, 14, 9, 4, 6, 18)
        End If
        ' 학년 열 병합
        sheet.AddSpanCell(3, 2, 4, 1)
        ' Zero-based spans merge column 2 over rows 3–6 and rows 8–11, so each year label covers
        ' its four-row block.
        sheet.AddSpanCell(8, 2, 4, 1)

        '-- 셀 배경/폰트/보더
        For c As Integer = 4 To 17
            ' The zero-based rows 5 and 10 are the adjustment rows, the only rows unlocked later.
            ' They get the edit background.
            If c < sheet.ColumnCount Then
                sheet.Cells(5, c).BackColor = clrEditBg
                sheet.Cells(10, c).BackColor = clrEditBg
            End If
        Next

        For c As Integer = 0 To 17
            If c < sheet.ColumnCount Then
                ' Spacer rows 7 and 12 are tinted across every column, including the hidden ones.
                sheet.Cells(7, c).BackColor = Color.FromArgb(248, 249, 252)
                sheet.Cells(12, c).BackColor = Color.FromArgb(248, 249, 252)
            End If
        Next

        ' The group block (zero-based rows 13–16) is computed, never edited. It gets a darker
        ' background and a bold font for every cell.
        For c As Integer = 1 To 17
            If c < sheet.ColumnCount Then
                For r As Integer = 13 To 16
                    sheet.Cells(r, c).BackColor = Color.FromArgb(228, 233, 240)
                    sheet.Cells(r, c).Font = fontDataBold
                Next
            End If
        Next

        ' Grid lines go on every row from the header to the last group row. The spacers are
        ' skipped so they read as gaps.
        For r As Integer = 2 To 16
            If r = 7 OrElse r = 12 Then Continue For
            For c As Integer = 1 To 17
                If c < sheet.ColumnCount Then sheet.Cells(r, c).Border = borderLine
            Next
        Next

        ' This loop runs after the borderLine loop, so it overrides the borders of the two
        ' adjustment rows.
        For c As Integer = 1 To 17
            If c < sheet.ColumnCount Then
                sheet.Cells(6, c).Border = borderArea
                sheet.Cells(11, c).Border = borderArea
            End If
        Next

        '-- 셀 잠금
        sheet.Protect = True
        ' With sheet protection on and every cell locked by default, only the cells unlocked below
        ' accept input.
        sheet.DefaultStyle.Locked = True
        ' Zero-based columns 5–16 cover the subjects through 학교. This leaves the label and total
        ' columns locked. For grades up to 4, column 10 (실과) also stays locked.
        For c As Integer = 5 To 16
            If grade <= 4 AndAlso c = 10 Then Continue For
            If c < sheet.ColumnCount Then
                sheet.Cells(5, c).Locked = False
                sheet.Cells(10, c).Locked = False
            End If
        Next
        ' Freezing five columns keeps the hidden columns, spacer, year label and row label in
        ' place while the subject columns scroll.
        sheet.FrozenColumnCount = 5
    End Sub

#End Region

#Region "CalcOtherGrade"
    ''' <summary>
    ''' For each column from startCol to endCol, writes the value in kuenRow minus the value in
    ''' sourceRow into targetRow. All rows use SetCellValue numbering. Cells that 없는칸 flags, and
    ''' empty group cells, are skipped. A blank source reads as 0 through Val, so a group value of
    ''' 408 over a source of 204 gives 204, and over an empty source gives 408.
    ''' </summary>
    Private Sub CalcOtherGrade(ByVal s As SheetView, kuenRow As Integer, sourceRow As Integer, targetRow As Integer, startCol As Integer, endCol As Integer)
        For c As Integer = startCol To endCol
            Dim otherAdj As String = GetCellValue(s, kuenRow, c)
            Dim otherHoho As String = GetCellValue(s, sourceRow, c)
            If 없는칸(otherAdj) OrElse otherAdj = "" Then Continue For
            SetCellValue(s, targetRow, c, CStr(Val(otherAdj) - Val(otherHoho)))
        Next
    End Sub
#End Region

#Region "SetRowBold(bold)"
    ''' <summary>
    ''' Takes the same one-based row and column numbers as SetCellValue and converts them for
    ''' sheet.Cells. Any cell outside the sheet is skipped without error. Row 6 with columns 5–18
    ''' maps to zero-based row 5, columns 4–17.
    ''' </summary>
    Private Sub SetRowBold(s As SheetView, row As Integer, startCol As Integer, endCol As Integer, bold As Boolean)
        For c As Integer = startCol To endCol
            Dim r As Integer = row - 1   ' 1 기준 → 0 기준
            Dim ci As Integer = c - 1
            If r >= 0 AndAlso r < s.RowCount AndAlso ci >= 0 AndAlso ci < s.ColumnCount Then
                s.Cells(r, ci).Font = If(bold, fontDataBold, fontData)
            End If
        Next
    End Sub
#End Region

#Region "Public(FillGridAllGrades)"
    ''' <summary>
    ''' Works only on the active sheet of fpSpreadAll and does nothing if it has no sheets. It
    ''' writes the two-line 학교/자율 and 총계 header labels at six header rows, then fills the fixed base
    ''' hours.
    ''' </summary>
    Private Sub FillGridAllGrades()
        If fpSpreadAll.Sheets.Count = 0 Then Exit Sub
        Dim s As SheetView
        s = fpSpreadAll.ActiveSheet
        '-- 학교자율/총계 헤더 라벨
        SetCellValue(s, 3, 12, "학교" & vbCrLf & "자율") : SetCellValue(s, 3, 13, "총계")
        SetCellValue(s, 53, 12, "학교" & vbCrLf & "자율") : SetCellValue(s, 53, 13, "총계")
        SetCellValue(s, 14, 17, "학교" & vbCrLf & "자율") : SetCellValue(s, 14, 18, "총계")
        SetCellValue(s, 64, 17, "학교" & vbCrLf & "자율") : SetCellValue(s, 64, 18, "총계")
        SetCellValue(s, 25, 17, "학교" & vbCrLf & "자율") : SetCellValue(s, 25, 18, "총계")
        SetCellValue(s, 75, 17, "학교" & vbCrLf & "자율") : SetCellValue(s, 75, 18, "총계")

        '-- 기준시수 기입
        FillBaseHours(s)
    End Sub
#End Region

#Region "Private(FillBaseHours)"
    ''' <summary>
    ''' Each base row ends with its own total. Row 4: 244+120+68+106+188+138 = 864. Row 9 sums to
    ''' 880. Rows 15 and 20 sum to 986, and rows 26 and 31 to 1088. A dash marks a column with no
    ''' base hours.
    ''' </summary>
    Private Sub FillBaseHours(s As SheetView)
        '-- 4행 기준시수
        SetCellValue(s, 4, 6, "244") : SetCellValue(s, 4, 7, "120") : SetCellValue(s, 4, 8, "68")
        SetCellValue(s, 4, 9, "106") : SetCellValue(s, 4, 10, "188") : SetCellValue(s, 4, 11, "138")
        SetCellValue(s, 4, 12, "—") : SetCellValue(s, 4, 13, "864")

        '-- 9행 기준시수
        SetCellValue(s, 9, 6, "238") : SetCellValue(s, 9, 7, "136") : SetCellValue(s, 9, 8, "76")
        SetCellValue(s, 9, 9, "118") : SetCellValue(s, 9, 10, "212") : SetCellValue(s, 9, 11, "100")
        SetCellValue(s, 9, 12, "—") : SetCellValue(s, 9, 13, "880")

        '-- 15행 기준시수
        SetCellValue(s, 15, 6, "204") : SetCellValue(s, 15, 7, "102") : SetCellValue(s, 15, 8, "34") : SetCellValue(s, 15, 9, "136")
        SetCellValue(s, 15, 10, "102") : SetCellValue(s, 15, 11, "—") : SetCellValue(s, 15, 12, "102") : SetCellValue(s, 15, 13, "68")
        SetCellValue(s, 15, 14, "68") : SetCellValue(s, 15, 15, "68") : SetCellValue(s, 15, 16, "102") : SetCellValue(s, 15, 17, "—")
        SetCellValue(s, 15, 18, "986")
        '-- 20행 기준시수
        SetCellValue(s, 20, 6, "204") : SetCellValue(s, 20, 7, "102") : SetCellValue(s, 20, 8, "34") : SetCellValue(s, 20, 9, "136")
        SetCellValue(s, 20, 10, "102") : SetCellValue(s, 20, 11, "—") : SetCellValue(s, 20, 12, "102") : SetCellValue(s, 20, 13, "68")
        SetCellValue(s, 20, 14, "68") : SetCellValue(s, 20, 15, "68") : SetCellValue(s, 20, 16, "102") : SetCellValue(s, 20, 17, "—")
        SetCellValue(s, 20, 18, "986")

        '-- 26행 기준시수
        SetCellValue(s, 26, 6, "204") : SetCellValue(s, 26, 7, "102") : SetCellValue(s, 26, 8, "34") : SetCellValue(s, 26, 9, "136")
        SetCellValue(s, 26, 10, "102") : SetCellValue(s, 26, 11, "68") : SetCellValue(s, 26, 12, "102") : SetCellValue(s, 26, 13, "68")
        SetCellValue(s, 26, 14, "68") : SetCellValue(s, 26, 15, "102") : SetCellValue(s, 26, 16, "102") : SetCellValue(s, 26, 17, "—")
        SetCellValue(s, 26, 18, "1088")
        '-- 31행 기준시수
        SetCellValue(s, 31, 6, "204") : SetCellValue(s, 31, 7, "102") : SetCellValue(s, 31, 8, "34") : SetCellValue(s, 31, 9, "136")
        SetCellValue(s, 31, 10, "102") : SetCellValue(s, 31, 11, "68") : SetCellValue(s, 31, 12, "102") : SetCellValue(s, 31, 13, "68")
        SetCellValue(s, 31, 14, "68") : SetCellValue(s, 31, 15, "102") : SetCellValue(s, 31, 16, "102") : SetCellValue(s, 31, 17, "—")
        SetCellValue(s, 31, 18, "1088")
    End Sub
#End Region

#Region "CalcAdjustment_12"
    ''' <summary>
    ''' Recalculates one year block of a 12-column sheet from its adjustment row NRow (6 or 11). The
    ''' surrounding rows are NRow-2 for base, NRow-1 for planned and NRow+1 for ratio. Columns 6–12
    ''' are computed one by one and column 13 gets the totals. Afterwards the group rows 15–17 are
    ''' rebuilt from both year blocks, so editing either year updates the group.
    ''' </summary>
    Private Sub CalcAdjustment12(fp As FarPoint.Win.Spread.FpSpread, NRow As Integer)
        If fp.Sheets.Count = 0 Then Exit Sub
        Dim s As SheetView
        s = fp.ActiveSheet
        '-- 증감행(NRow)에서 진입한 경우만 처리
        If NRow <> 6 AndAlso NRow <> 11 Then Exit Sub
        Dim adjTotal As Integer = 0
        Dim tuneTotal As Integer = 0
        Dim MYSChool As Integer = 0
        For c As Integer = 6 To 12
            Dim adj1 As String = GetCellValue(s, NRow, c)
            ' An empty adjustment is written back as "0", so every computed column shows an
            ' explicit value.
            If String.IsNullOrWhiteSpace(adj1) Then SetCellValue(s, NRow, c, "0") : adj1 = "0"
            ' A nonzero value without a sign is rewritten with "+", so "12" becomes "+12". Val
            ' still reads it as 12.
            If Val(adj1) <> 0 Then
                If Not adj1.TrimStart().StartsWith("+") AndAlso Not adj1.TrimStart().StartsWith("-") Then
                    SetCellValue(s, NRow, c, "+" & adj1) : adj1 = "+" & adj1
                End If
            End If
            ' In the last column, the base cell is forced to a dash before it is read. Val of the
            ' dash is 0, so the planned hours equal the adjustment alone and the ratio stays 0.
            If c = 12 Then
                SetCellValue(s, NRow - 2, c, "—")
            End If
            Dim oldHours As String = GetCellValue(s, NRow - 2, c)
            ' MYSChool collects this block's base hours. It becomes the base total written into
            ' column 13 later.
            If Not 없는칸(oldHours) Then MYSChool += CInt(Val(oldHours))
            '-- 기준시수 + 증감시수 = 편성시수
            Dim nowHours As Integer = CInt(Val(oldHours)) + CInt(Val(adj1))
            Dim pct As Long = 0
            ' A ratio is computed only when the base is a nonzero number. A zero, empty or flagged
            ' base leaves pct at 0, which avoids dividing by zero.
            If Val(oldHours) <> 0 AndAlso oldHours <> "" AndAlso Not 없는칸(oldHours) AndAlso oldHours <> "0" Then
                ' 증감 비율 백분율로 계산 (+0.5 / -0.5 반올림)
                If Val(adj1) > 0 Then
                    ' Worked example: +30 on a base of 136 gives 22.06+0.5 = 22.56, and CLng gives
                    ' 23. For a negative value, -10 on 204 gives -4.90-0.5 = -5.40, which becomes
                    ' -5.
                    pct = CLng(Val(adj1) / Val(oldHours) * 100 + 0.5)
                Else
                    pct = CLng(Val(adj1) / Val(oldHours) * 100 - 0.5)
                End If
            End If

            '-- NRow-1 행에 계산 결과 기입
            If nowHours = 0 Then
                SetCellValue(s, NRow - 1, c, "—")
            Else
                SetCellValue(s, NRow - 1, c, CStr(nowHours))
            End If

            '-- 증감비율(증감행+1)
            If pct > 99 Then
                SetCellValue(s, NRow + 1, c, "—")
            Else
                SetCellValue(s, NRow + 1, c, pct & "%")
            End If

            ' 증감비율 20% 초과 시 빨간색
            SetCellColor(s, NRow + 1, c, If(Math.Abs(pct) > 20, Color.Red, Color.Black))
            '-- 증감행 숫자 색깔
            If Val(adj1) > 0 Then
                SetCellColor(s, NRow, c, Color.Red)
            ElseIf Val(adj1) < 0 Then
                SetCellColor(s, NRow, c, Color.Blue)
            Else
                SetCellColor(s, NRow, c, Color.Black)
            End If
            adjTotal += CInt(Val(adj1))
            tuneTotal += nowHours
        Next

        '-- 편성행 합계
        SetCellValue(s, NRow - 1, 13, CStr(tuneTotal)) : 편성총계검산(s, NRow - 1, 13, tuneTotal, MYSChool)

        '-- 증감행 합계 & 비율
        SetCellValue(s, NRow, 13, If(adjTotal > 0, "+" & CStr(adjTotal), CStr(adjTotal)))

        '-- 기준행 합계
        SetCellValue(s, NRow - 2, 13, CStr(MYSChool))
        ' Column 13 has by now received the summed planned hours and the signed adjustment total.
        ' Here the base total goes into NRow-2, and the overall ratio uses the base total as
        ' divisor with the same signed half-step rounding.
        Dim nsHap As String = CStr(MYSChool)
        Dim totalpct As Long = 0

        '-- 나누는 수가 0인 경우 제외
        If Val(nsHap) <> 0 Then
            If Val(adjTotal) > 0 Then
                totalpct = CLng(Val(adjTotal) / Val(nsHap) * 100 + 0.5)
            Else
                totalpct = CLng(Val(adjTotal) / Val(nsHap) * 100 - 0.5)
            End If
        End If

        ' Unlike the per-column ratios, the total ratio is always written as a percentage, even
        ' above 99.
        SetCellValue(s, NRow + 1, 13, totalpct & "%")
        If adjTotal > 0 Then
            SetCellColor(s, NRow, 13, Color.Red)
        ElseIf adjTotal < 0 Then
            SetCellColor(s, NRow, 13, Color.Blue)
        Else
            SetCellColor(s, NRow, 13, Color.Black)
        End If

        '-- 학년군 편성시수 합계
        For c As Integer = 6 To 13
            ' Group planned row 15 is row 5 plus row 10 for each column, including the totals
            ' column 13. Dashes and blanks count as 0 through Val.
            Dim adj1 As String = GetCellValue(s, 5, c)       '올해 편성시수
            Dim adj2 As String = GetCellValue(s, 10, c)    '다음해 편성시수
            SetCellValue(s, 15, c, CStr(CInt(Val(adj1)) + CInt(Val(adj2))))
        Next

        '-- 학년군 증감시수 합계와 색깔
        For c As Integer = 6 To 13
            ' Group adjustment row 16 is row 6 plus row 11. It gets the same sign prefix and
            ' colors as a year block.
            Dim adj1 As String = GetCellValue(s, 6, c)
            Dim adj2 As String = GetCellValue(s, 11, c)
            Dim pct As Integer = CInt(Val(adj1)) + CInt(Val(adj2))
            If pct > 0 Then
                SetCellValue(s, 16, c, "+" & CStr(pct))
                SetCellColor(s, 16, c, Color.Red)
            ElseIf pct < 0 Then
                SetCellValue(s, 16, c, CStr(pct))
                SetCellColor(s, 16, c, Color.Blue)
            Else
                SetCellValue(s, 16, c, "0")
                SetCellColor(s, 16, c, Color.Black)
            End If
        Next

        '-- 학년군 증감비율
        For c As Integer = 6 To 13
            ' Group ratio row 17 is row 16 divided by row 14, rounded the same way. Val reads the
            ' "+" prefix, so +20 over 408 gives 4.90+0.5, which becomes 5%.
            Dim adj1 As String = GetCellValue(s, 14, c)
            Dim adj2 As String = GetCellValue(s, 16, c)
            Dim pct As Long = 0
            If Val(adj1) <> 0 Then
                If Val(adj2) > 0 Then
                    pct = CLng(Val(adj2) / Val(adj1) * 100 + 0.5)
                Else
                    pct = CLng(Val(adj2) / Val(adj1) * 100 - 0.5)
                End If
            End If
            ' As in the year blocks, a group ratio above 99 shows as a dash.
            If pct > 99 Then
                SetCellValue(s, 17, c, "—")
            Else
                SetCellValue(s, 17, c, pct & "%")
            End If
        Next
    End Sub
#End Region

#Region "CalcAdjustment_36"
    ''' <summary>
    ''' Works like CalcAdjustment12 on the 17-column layout. Adjustments cover columns 6–17, the
    ''' totals go to column 18, and column 17 is the one whose base is forced to a dash.
    ''' </summary>
    Private Sub CalcAdjustment36(fp As FarPoint.Win.Spread.FpSpread, NRow As Integer)
        If fp.Sheets.Count = 0 Then Exit Sub
        Dim s As SheetView
        s = fp.ActiveSheet
        '-- 증감행(NRow)에서 진입한 경우만 처리
        If NRow <> 6 AndAlso NRow <> 11 Then Exit Sub
        Dim adjTotal As Integer = 0
        Dim tuneTotal As Integer = 0
        Dim MYSChool As Integer = 0
        For c As Integer = 6 To 17
            Dim adj1 As String = GetCellValue(s, NRow, c)
            If String.IsNullOrWhiteSpace(adj1) Then SetCellValue(s, NRow, c, "0") : adj1 = "0"
            If Val(adj1) <> 0 Then
                If Not adj1.TrimStart().StartsWith("+") AndAlso Not adj1.TrimStart().StartsWith("-") Then
                    SetCellValue(s, NRow, c, "+" & adj1) : adj1 = "+" & adj1
                End If
            End If
            ' Column 17 here plays the part of column 12 in the 12-column version. Its dash base
            ' makes it count as 0 in the base total.
            If c = 17 Then
                SetCellValue(s, NRow - 2, c, "—")
            End If
            Dim oldHours As String = GetCellValue(s, NRow - 2, c)
            If Not 없는칸(oldHours) Then MYSChool += CInt(Val(oldHours))
            '-- 기준시수 + 증감시수 = 편성시수
            Dim nowHours As Integer = CInt(Val(oldHours)) + CInt(Val(adj1))
            Dim pct As Long = 0
            If Val(oldHours) <> 0 AndAlso oldHours <> "" AndAlso Not 없는칸(oldHours) AndAlso oldHours <> "0" Then
                ' 증감 비율 백분율로 계산 (+0.5 / -0.5 반올림)
                If Val(adj1) > 0 Then
                    ' Same rounding as the 12-column version: +10 on 204 gives 4.90+0.5 = 5.40,
                    ' which becomes 5%.
                    pct = CLng(Val(adj1) / Val(oldHours) * 100 + 0.5)
                Else
                    pct = CLng(Val(adj1) / Val(oldHours) * 100 - 0.5)
                End If
            End If
            '-- NRow-1 행에 계산 결과 기입
            If nowHours = 0 Then
                SetCellValue(s, NRow - 1, c, "—")
            Else
                SetCellValue(s, NRow - 1, c, CStr(nowHours))
            End If
            '-- 증감비율(증감행+1)
            If pct > 99 Then
                SetCellValue(s, NRow + 1, c, "—")
            Else
                SetCellValue(s, NRow + 1, c, pct & "%")
            End If
            ' 증감비율 20% 초과 시 빨간색
            SetCellColor(s, NRow + 1, c, If(Math.Abs(pct) > 20, Color.Red, Color.Black))
            '-- 증감행 숫자 색깔
            If Val(adj1) > 0 Then
                SetCellColor(s, NRow, c, Color.Red)
            ElseIf Val(adj1) < 0 Then
                SetCellColor(s, NRow, c, Color.Blue)
            Else
                SetCellColor(s, NRow, c, Color.Black)
            End If
            adjTotal += CInt(Val(adj1))
            tuneTotal += nowHours
        Next
        '-- 편성행 합계
        SetCellValue(s, NRow - 1, 18, CStr(tuneTotal)) : 편성총계검산(s, NRow - 1, 18, tuneTotal, MYSChool)

        '-- 증감행 합계 & 비율
        SetCellValue(s, NRow, 18, If(adjTotal > 0, "+" & CStr(adjTotal), CStr(adjTotal)))

        '-- 기준행 합계
        SetCellValue(s, NRow - 2, 18, CStr(MYSChool))
        ' The base total written into column 18 is also the divisor for the overall ratio, which
        ' stays 0 when the base total is 0.
        Dim nsHap As String = CStr(MYSChool)
        Dim totalpct As Long = 0

        '-- 나누는 수가 0인 경우 제외
        If Val(nsHap) <> 0 Then
            If Val(adjTotal) > 0 Then
                totalpct = CLng(Val(adjTotal) / Val(nsHap) * 100 + 0.5)
            Else
                totalpct = CLng(Val(adjTotal) / Val(nsHap) * 100 - 0.5)
            End If
        End If

        SetCellValue(s, NRow + 1, 18, totalpct & "%")
        If adjTotal > 0 Then
            SetCellColor(s, NRow, 18, Color.Red)
        ElseIf adjTotal < 0 Then
            SetCellColor(s, NRow, 18, Color.Blue)
        Else
            SetCellColor(s, NRow, 18, Color.Black)
        End If

        '-- 학년군 편성시수 합계
        For c As Integer = 6 To 18
            ' The group loops run through column 18, so the totals of rows 15–17 come from summing
            ' the year totals, not from the group's per-column values.
            Dim adj1 As String = GetCellValue(s, 5, c)       '올해 편성시수
            Dim adj2 As String = GetCellValue(s, 10, c)    '다음해 편성시수
            SetCellValue(s, 15, c, CStr(CInt(Val(adj1)) + CInt(Val(adj2))))
        Next

        '-- 학년군 증감시수 합계와 색깔
        For c As Integer = 6 To 18
            Dim adj1 As String = GetCellValue(s, 6, c)
            Dim adj2 As String = GetCellValue(s, 11, c)
            Dim pct As Integer = CInt(Val(adj1)) + CInt(Val(adj2))
            If pct > 0 Then
                SetCellValue(s, 16, c, "+" & CStr(pct))
                SetCellColor(s, 16, c, Color.Red)
            ElseIf pct < 0 Then
                SetCellValue(s, 16, c, CStr(pct))
                SetCellColor(s, 16, c, Color.Blue)
            Else
                SetCellValue(s, 16, c, "0")
                SetCellColor(s, 16, c, Color.Black)
            End If
        Next

        '-- 학년군 증감비율
        For c As Integer = 6 To 18
            ' Row 14 supplies the group base hours for each column, including the 총계 value in
            ' column 18.
            Dim adj1 As String = GetCellValue(s, 14, c)
            Dim adj2 As String = GetCellValue(s, 16, c)
            Dim pct As Long = 0
            If Val(adj1) <> 0 Then
                If Val(adj2) > 0 Then
                    pct = CLng(Val(adj2) / Val(adj1) * 100 + 0.5)
                Else
                    pct = CLng(Val(adj2) / Val(adj1) * 100 - 0.5)
                End If
            End If
            '증감비율 표기
            If pct > 99 Then
                SetCellValue(s, 17, c, "—")
            Else
                SetCellValue(s, 17, c, pct & "%")
            End If
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Handles changes from all three grids. After the checks, it marks the form as changed and
    ''' recalculates according to which grid changed and which row was edited.
    ''' </summary>
    Private Sub OnCellChanged(sender As Object, e As ChangeEventArgs) Handles fpSpread12.Change, fpSpread36.Change, fpSpreadAll.Change
        ' Nothing runs while the form is loading. While a recalculation is in progress, further
        ' calls return at once.
        If isLoading Then Exit Sub
        If _계산중 Then Exit Sub
        _계산중 = True
        Try
            isDirty = True
            Dim fp = CType(sender, FpSpread)
            ' Change reports zero-based positions. Adding one gives the numbering used by
            ' SetCellValue and by the calculation methods.
            Dim nRow As Integer = e.Row + 1
            Dim nCol As Integer = e.Column + 1
            If fp Is fpSpread12 Then
                ' An edit to an adjustment row recalculates directly. An edit to a planned row
                ' first goes through 편성행에서증감역산, then the adjustment row below it (nRow + 1) is
                ' recalculated.
                If nRow = 6 OrElse nRow = 11 Then
                    CalcAdjustment12(fp, nRow)
                ElseIf nRow = 5 OrElse nRow = 10 Then
                    편성행에서증감역산(fp, nRow, 6, 12)
                    CalcAdjustment12(fp, nRow + 1)
                End If
            ElseIf fp Is fpSpread36 Then
                If nRow = 6 OrElse nRow = 11 Then
                    CalcAdjustment36(fp, nRow)
                ElseIf nRow = 5 OrElse nRow = 10 Then
                    편성행에서증감역산(fp, nRow, 6, 17)
                    CalcAdjustment36(fp, nRow + 1)
                End If
            ElseIf fp Is fpSpreadAll Then
                ' fpSpreadAll holds two 12-column year rows (adjustment rows 6 and 11, totals in
                ' column 13) and four 17-column rows (adjustment rows 17, 22, 28 and 33, totals in
                ' column 18). Each planned row sits directly above its adjustment row.
                Dim 재계산 As Boolean = False
                Select Case nRow
                    Case 6, 11
                        CalcSingleRow(fp, nRow, 6, 12, 13)
                        재계산 = True
                    Case 5, 10
                        편성행에서증감역산(fp, nRow, 6, 12)
                        CalcSingleRow(fp, nRow + 1, 6, 12, 13)
                        재계산 = True
                    Case 17, 22, 28, 33
                        CalcSingleRow(fp, nRow, 6, 17, 18)
                        재계산 = True
                    Case 16, 21, 27, 32
                        편성행에서증감역산(fp, nRow, 6, 17)
                        CalcSingleRow(fp, nRow + 1, 6, 17, 18)
                        재계산 = True
                    ' Edits in these rows trigger no recalculation. CalcSemesterSplit then runs
                    ' only after one of the cases above, while RecalcSemesterPair runs for every
                    ' edited row of this grid.
                    Case 7, 8, 9, 18, 19, 20, 29, 30, 31
                        ' 재계산 없음
                End Select
                If 재계산 Then CalcSemesterSplit(False)
                RecalcSemesterPair(fp, nRow, nCol)
            End If
            학자검산모두(fp)
        Finally
            ' Finally clears the flag even if a calculation throws, so later edits still trigger
            ' recalculation.
            _계산중 = False
        End Try
    End Sub

End Class
End Namespace
