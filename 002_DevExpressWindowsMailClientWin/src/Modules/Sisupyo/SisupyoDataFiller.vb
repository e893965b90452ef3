' Copies weekly rows from a source sheet (fp3) into a sheet laid out by SisupyoTemplateBuilder,
' then adds a semester total row and merges repeated month cells. Fill12 handles grades 1–2 and
' Fill36 grades 3–6. Both read source row 2+w into target row 2+w, so the two sheets share a
' two-row header offset. Values are read as trimmed text through G, shown through DZ with blank or
' zero as ".", and summed through VI, which reads "." back as 0. The total row is built after the
' week rows because it sums the cells SV already wrote, and MergeMonth runs last.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Modules.Sisupyo
Public Module SisupyoDataFiller

    Private Const SAT As Integer = 60
    ''' <summary>
    ''' Colour of the one-pixel border drawn on every data and total cell.
    ''' </summary>
    Private ReadOnly gridLine As Color = Color.FromArgb(&HC8, &HC8, &HC8)
    ''' <summary>
    ''' Fill for every cell of the semester total row, applied through SC.
    ''' </summary>
    Private ReadOnly hapgyeBg As Color = Color.FromArgb(&HF0, &HF0, &HF0)
    Private ReadOnly annualBg As Color = Color.FromArgb(&HE6, &HF0, &HFA)

    ' =========================================================================
    ' 1~2학년 데이터 채우기 (24열)
    ' 1주 = 1행, FP3의 같은 행에서 값을 읽어 FP1에 채움
    ' =========================================================================
    Public Sub Fill12(sheet As SheetView, fp3 As SheetView, grade As Integer, weekCount As Integer)
        ' One border object is shared by all week rows and is passed on to the total row.
        Dim gridBorder As New ComplexBorder(New ComplexBorderSide(gridLine, 1))

        For w = 0 To weekCount - 1
            Dim s3r = 2 + w       ' FP3 행
            Dim s1r = 2 + w       ' FP1 행
            ' Even weeks are white and odd weeks a faint blue-gray, giving striped rows.
            Dim rowBg = If(w Mod 2 = 0, Color.White, Color.FromArgb(250, 251, 253))
            sheet.Rows(s1r).Height = 34.0F

            ' FP3에서 읽기: 해당 행에서 과목값 직접 읽음
            Dim col_m As String = G(fp3, s3r, 0)    ' 월
            Dim col_w As String = G(fp3, s3r, 1)    ' 주
            Dim col_day As String = G(fp3, s3r, 2)  ' 기간
            Dim col_dd As String = G(fp3, s3r, 3)   ' 일수
            Dim col_g1 As String = G(fp3, s3r, 4)   ' 공휴
            Dim col_t2 As String = G(fp3, s3r, 5)   ' 수일수

            ' 교과소계 (FP3 열 116~120 합산)
            Dim sub1 = VI(G(fp3, s3r, 117)) + VI(G(fp3, s3r, 116)) + VI(G(fp3, s3r, 118)) + VI(G(fp3, s3r, 119)) + VI(G(fp3, s3r, 120))
            ' 창체소계 (FP3 열 70~73: 자율, 동아리, 봉사, 진로)
            Dim csub1 = VI(G(fp3, s3r, 70)) + VI(G(fp3, s3r, 71)) + VI(G(fp3, s3r, 72)) + VI(G(fp3, s3r, 73))
            ' FP3 176열 값 있으면 우선 사용
            Dim fp3_su = G(fp3, s3r, 176)
            ' Source column 176 wins only when it holds a nonzero integer. Blank, "0", "." or
            ' non-numeric text falls back to the computed sum, e.g. sub1 = 20 and csub1 = 3 give
            ' "23". G also returns "" when the source has fewer than 177 columns, so narrow
            ' sources always use the computed value.
            If String.IsNullOrEmpty(fp3_su) OrElse VI(fp3_su) = 0 Then fp3_su = (sub1 + csub1).ToString()
            Dim col_bigo As String = G(fp3, s3r, 69)  ' 비고

            ' FP1 행 채우기
            SV(sheet, s1r, 0, col_m, rowBg)       ' 월
            SV(sheet, s1r, 1, col_w, rowBg)        ' 주
            SV(sheet, s1r, 2, col_day, rowBg)      ' 기간
            ' DZ shows blank or "0" counts as "". The total row later reads these cells back and
            ' VI turns "." into 0.
            SV(sheet, s1r, 3, DZ(col_dd), rowBg)   ' 일수
            SV(sheet, s1r, 4, DZ(col_g1), rowBg)   ' 공휴일수
            SV(sheet, s1r, 5, DZ(col_t2), rowBg)   ' 수업일수
            SV(sheet, s1r, 6, DZ(G(fp3, s3r, 117)), rowBg)  ' 국어
            SV(sheet, s1r, 7, DZ(G(fp3, s3r, 116)), rowBg)  ' 바생
            SV(sheet, s1r, 8, DZ(G(fp3, s3r, 118)), rowBg)  ' 수학
            SV(sheet, s1r, 9, DZ(G(fp3, s3r, 119)), rowBg)  ' 슬생
            SV(sheet, s1r, 10, DZ(G(fp3, s3r, 120)), rowBg) ' 즐생
            ' The subject subtotal is written as a plain number, so zero shows "0". The activity
            ' subtotal in column 16 goes through DZ and shows "." for zero.
            SV(sheet, s1r, 11, sub1.ToString(), rowBg)       ' 교과소계
            SV(sheet, s1r, 12, DZ(G(fp3, s3r, 70)), rowBg)  ' 자율
            SV(sheet, s1r, 13, DZ(G(fp3, s3r, 71)), rowBg)  ' 동아리
            SV(sheet, s1r, 14, DZ(G(fp3, s3r, 72)), rowBg)  ' 봉사
            SV(sheet, s1r, 15, DZ(G(fp3, s3r, 73)), rowBg)  ' 진로
            SV(sheet, s1r, 16, DZ(csub1.ToString()), rowBg)  ' 창체소계
            ' Column 17 gets either the source's column-176 value or sub1+csub1, written without
            ' DZ.
            SV(sheet, s1r, 17, fp3_su, rowBg)                       ' 총계 (FP3 176열 우선)
            ' SVBigo draws the remark cell smaller, gray and left-aligned.
            SVBigo(sheet, s1r, 18, col_bigo, rowBg)                           ' 비고

            ' Borders go on every column of the row, including the zero-width columns 19–23 of the
            ' 24-column template.
            For c2 = 0 To sheet.ColumnCount - 1 : sheet.Cells(s1r, c2).Border = gridBorder : Next
        Next

        ' 합계행
        Dim totalR As Integer = 2 + weekCount
        ' The total row comes right after the last week. With 20 weeks, data fills rows 2–21 and
        ' the total lands on row 22, provided the sheet has at least 23 rows.
        FillTotalRow12(sheet, totalR, weekCount, gridBorder)
        ' The merge range ends before totalR, so the total row's blank month cell never joins the
        ' last month's span.
        MergeMonth(sheet, 2, totalR)
    End Sub

    ' =========================================================================
    ' 3~6학년 데이터 채우기 (28~29열)
    ' 3~4학년: 28열 (실과 없음)
    ' 5~6학년: 29열 (실과 있음)
    ' =========================================================================
    Public Sub Fill36(sheet As SheetView, fp3 As SheetView, grade As Integer, weekCount As Integer)
        Dim gridBorder As New ComplexBorder(New ComplexBorderSide(gridLine, 1))
        ' Grades 5 and 6 add the 실과 column, which shifts every later output column right by one.
        Dim hassilgwa As Boolean = (grade >= 5)

        For w = 0 To weekCount - 1
            Dim s3r = 2 + w
            Dim s1r = 2 + w
            Dim rowBg = If(w Mod 2 = 0, Color.White, Color.FromArgb(250, 251, 253))
            sheet.Rows(s1r).Height = 34.0F

            ' FP3에서 읽기: 해당 행에서 과목값 직접 읽음
            Dim col_m As String = G(fp3, s3r, 0)    ' 월
            Dim col_w As String = G(fp3, s3r, 1)    ' 주
            Dim col_day As String = G(fp3, s3r, 2)  ' 기간
            Dim col_dd As String = G(fp3, s3r, 3)   ' 일수
            Dim col_g1 As String = G(fp3, s3r, 4)   ' 공휴
            Dim col_t2 As String = G(fp3, s3r, 5)   ' 수일수

            ' 교과소계 (FP3 열 115~124 합산, 123열은 5~6학년만)
            Dim sub1 As Integer = VI(G(fp3, s3r, 115)) + VI(G(fp3, s3r, 118)) + VI(G(fp3, s3r, 116)) + VI(G(fp3, s3r, 117)) + VI(G(fp3, s3r, 119)) + VI(G(fp3, s3r, 120))
            ' The subject subtotal covers source columns 115–122 and 124 for every grade. Column
            ' 123 is added only when hassilgwa is true.
            sub1 += VI(G(fp3, s3r, 121)) + VI(G(fp3, s3r, 122)) + VI(G(fp3, s3r, 124))
            If hassilgwa Then sub1 += VI(G(fp3, s3r, 123))
            ' 창체소계 (FP3 열 70~73: 자율, 동아리, 봉사, 진로)
            Dim csub1 As Integer = VI(G(fp3, s3r, 70)) + VI(G(fp3, s3r, 71)) + VI(G(fp3, s3r, 72)) + VI(G(fp3, s3r, 73))
            ' FP3 176열 값 있으면 우선 사용
            Dim fp3_su = G(fp3, s3r, 176)
            If String.IsNullOrEmpty(fp3_su) OrElse VI(fp3_su) = 0 Then fp3_su = (sub1 + csub1).ToString()

            Dim col_bigo As String = G(fp3, s3r, 69)  ' 비고

            ' FP1 채우기
            SV(sheet, s1r, 0, col_m, rowBg)    ' 월
            SV(sheet, s1r, 1, col_w, rowBg)             ' 주
            SV(sheet, s1r, 2, col_day, rowBg)           ' 기간
            SV(sheet, s1r, 3, DZ(col_dd), rowBg)       ' 일수
            SV(sheet, s1r, 4, DZ(col_g1), rowBg)       ' 공휴일수
            SV(sheet, s1r, 5, DZ(col_t2), rowBg)       ' 수업일수
            ' 교과 과목값
            Dim cx As Integer = 6
            ' cx moves one column per written cell, so output order follows these calls rather
            ' than source column order. Source 118 (사회) is placed before 116.
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 115)), rowBg) : cx += 1 ' 국어
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 118)), rowBg) : cx += 1 ' 사회
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 116)), rowBg) : cx += 1 ' 도덕
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 117)), rowBg) : cx += 1 ' 수학
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 119)), rowBg) : cx += 1 ' 과학
            ' The single-line If covers both the SV call and cx += 1, so without 실과 the next
            ' subject takes this column. For grade 4: subjects go to 6–14, subtotal 15, activities
            ' 16–19, activity subtotal 20, total 21, remark 22. Grade 5 shifts each of these by
            ' one.
            If hassilgwa Then SV(sheet, s1r, cx, DZ(G(fp3, s3r, 123)), rowBg) : cx += 1 ' 실과
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 120)), rowBg) : cx += 1 ' 체육
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 121)), rowBg) : cx += 1 ' 음악
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 122)), rowBg) : cx += 1 ' 미술
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 124)), rowBg) : cx += 1 ' 영어
            SV(sheet, s1r, cx, sub1.ToString(), rowBg) : cx += 1 ' 교과소계

            ' 창체 (FP3 원본 열번호 → FP1 매핑)
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 70)), rowBg) : cx += 1 ' 자율
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 71)), rowBg) : cx += 1 ' 동아리
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 72)), rowBg) : cx += 1 ' 봉사
            SV(sheet, s1r, cx, DZ(G(fp3, s3r, 73)), rowBg) : cx += 1 ' 진로
            SV(sheet, s1r, cx, DZ(csub1.ToString()), rowBg) : cx += 1 ' 창체소계

            ' 총계
            SV(sheet, s1r, cx, fp3_su, rowBg) : cx += 1                        ' 총계 (FP3 176열 우선)
            SVBigo(sheet, s1r, cx, col_bigo, rowBg)                             ' 비고

            ' Every column of the row gets the grid border, including the zero-width tail columns.
            For c2 = 0 To sheet.ColumnCount - 1 : sheet.Cells(s1r, c2).Border = gridBorder : Next
        Next

        Dim totalR As Integer = 2 + weekCount
        ' hassilgwa tells the total row how wide the summed range is, matching the cx layout
        ' above.
        FillTotalRow36(sheet, totalR, weekCount, hassilgwa, gridBorder)
        MergeMonth(sheet, 2, totalR)
    End Sub

    ' =========================================================================
    ' 합계행: 열별 세로 합산
    ' =========================================================================
    Private Sub FillTotalRow12(sheet As SheetView, tr As Integer, wc As Integer, border As ComplexBorder)
        ' If the sheet has too few rows, there is simply no total row.
        If tr >= sheet.RowCount Then Return
        sheet.Rows(tr).Height = 30.0F
        ' The array is indexed by target column, 0–18; only 3–17 are filled.
        Dim colT(18) As Integer
        For r = 2 To 2 + wc - 1
            ' Sums the displayed cells, not the source. Day counts, each subject, both subtotals
            ' and the grand total in column 17 are added down the weeks, and "." cells count as 0.
            For c = 3 To 17 : colT(c) += VI(SS(sheet.Cells(r, c).Value)) : Next
        Next
        ' Columns 0 and 1 stay blank, column 2 holds the label, and remark column 18 is cleared.
        SC(sheet, tr, 0, "", hapgyeBg) : SC(sheet, tr, 1, "", hapgyeBg) : SC(sheet, tr, 2, "1학기 계", hapgyeBg)
        For c = 3 To 17 : SC(sheet, tr, c, colT(c).ToString(), hapgyeBg) : Next
        SC(sheet, tr, 18, "", hapgyeBg)
        For c2 = 0 To sheet.ColumnCount - 1 : sheet.Cells(tr, c2).Border = border : Next
    End Sub

    Private Sub FillTotalRow36(sheet As SheetView, tr As Integer, wc As Integer, hassilgwa As Boolean, border As ComplexBorder)
        If tr >= sheet.RowCount Then Return
        sheet.Rows(tr).Height = 30.0F
        ' tw is the remark column: 22 for grades 3–4 and 23 for 5–6. Columns 3 through tw−1,
        ' ending at the total column, are summed, and colT is sized tw+1 so it can be indexed by
        ' column.
        Dim tw = If(hassilgwa, 23, 22)
        Dim colT(tw) As Integer
        For r = 2 To 2 + wc - 1
            For c = 3 To tw - 1 : colT(c) += VI(SS(sheet.Cells(r, c).Value)) : Next
        Next
        SC(sheet, tr, 0, "", hapgyeBg) : SC(sheet, tr, 1, "", hapgyeBg) : SC(sheet, tr, 2, "1학기 계", hapgyeBg)
        For c = 3 To tw - 1 : SC(sheet, tr, c, colT(c).ToString(), hapgyeBg) : Next
        SC(sheet, tr, tw, "", hapgyeBg)
        For c2 = 0 To sheet.ColumnCount - 1 : sheet.Cells(tr, c2).Border = border : Next
    End Sub

    ' =========================================================================
    ' 월 셀 세로 병합
    ' =========================================================================
    Private Sub MergeMonth(sheet As SheetView, startRow As Integer, endRow As Integer)
        ' Nothing to merge when there are no week rows.
        If endRow <= startRow Then Return
        Dim spanRow = startRow : Dim spanValue = SS(sheet.Cells(spanRow, 0).Value) : Dim spanCount As Integer = 1
        For r = startRow + 1 To endRow - 1
            Dim v = SS(sheet.Cells(r, 0).Value)
            ' Equal, non-empty months extend the current run; blank month cells never merge. For
            ' months 3,3,3,4,4 starting at row 2, rows 2–4 become one 3-row span and rows 5–6 a
            ' 2-row span.
            If v = spanValue AndAlso v <> "" Then
                spanCount += 1
            Else
                If spanCount > 1 Then sheet.AddSpanCell(spanRow, 0, spanCount, 1)
                spanRow = r : spanValue = v : spanCount = 1
            End If
        Next
        ' Closes the run still open when the loop reaches endRow.
        If spanCount > 1 Then sheet.AddSpanCell(spanRow, 0, spanCount, 1)
    End Sub

    ' =========================================================================
    ' 유틸리티
    ' =========================================================================
    Private Function G(s As SheetView, r As Integer, c As Integer) As String
        ' Out-of-range coordinates return "" without touching the sheet. This lets the fill
        ' routines ask for source columns up to 176 whatever the source's width.
        If r < 0 OrElse r >= s.RowCount OrElse c < 0 OrElse c >= s.ColumnCount Then Return ""
        Dim v = s.Cells(r, c).Value : Return If(v Is Nothing, "", v.ToString().Trim())
    End Function

    Private Sub SV(s As SheetView, r As Integer, c As Integer, v As String, bg As Color)
        ' Columns beyond the target's width are skipped silently; the row is not range-checked.
        If c < 0 OrElse c >= s.ColumnCount Then Return
        With s.Cells(r, c)
            .Value = v : .BackColor = bg : .ForeColor = Color.Black
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = CellVerticalAlignment.Center
        End With
    End Sub

    ''' <summary>비고 셀 전용 - 6.5pt 왼쪽 정렬</summary>
    Private Sub SVBigo(s As SheetView, r As Integer, c As Integer, v As String, bg As Color)
        If c < 0 OrElse c >= s.ColumnCount Then Return
        With s.Cells(r, c)
            .Value = v : .BackColor = bg : .ForeColor = Color.FromArgb(80, 80, 80)
            .Font = New Font("맑은 고딕", 6.5F)
            .HorizontalAlignment = CellHorizontalAlignment.Left
            .VerticalAlignment = CellVerticalAlignment.Center
        End With
    End Sub

    ''' <summary>
    ''' Style for total-row cells: bold 9pt dark gray on the fill passed in.
    ''' </summary>
    Private Sub SC(s As SheetView, r As Integer, c As Integer, v As String, bg As Color)
        If c < 0 OrElse c >= s.ColumnCount Then Return
        With s.Cells(r, c)
            .Value = v : .BackColor = bg : .ForeColor = Color.FromArgb(60, 60, 60)
            .Font = New Font("맑은 고딕", 9, FontStyle.Bold)
            .HorizontalAlignment = CellHorizontalAlignment.Center
            .VerticalAlignment = CellVerticalAlignment.Center
        End With
    End Sub

    Private Function DZ(v As String) As String
        ' "" and " 0 " become "."; "5" is returned unchanged. Only a value whose trimmed text is
        ' exactly "0" counts as zero.
        Return If(Not String.IsNullOrEmpty(v) AndAlso v.Trim() <> "0", v, ".")
    End Function

    Private Function SS(v As Object) As String
        ' Null becomes "", so callers can compare and parse without null checks.
        Return If(v Is Nothing, "", v.ToString().Trim())
    End Function

    Private Function VI(v As String) As Integer
        If String.IsNullOrEmpty(v) OrElse v = "." Then Return 0
        ' Text such as "1.5" or "abc" fails TryParse and yields 0, so bad input never stops a sum
        ' but adds nothing.
        Dim r As Integer : Integer.TryParse(v.Trim(), r) : Return r
    End Function

End Module
End Namespace
