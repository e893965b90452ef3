' Builds the empty target sheets that SisupyoDataFiller fills, one layout each for grades 1–2 (24
' columns), 3–4 (28) and 5–6 (29). Each builder hides the built-in headers and draws its own
' two-row header in rows 0 and 1. It freezes those rows and the month column, leaving rows from 2
' up to maxRows for weeks and the total row. Column positions must match the fixed indices in
' Fill12 and the cx sequence in Fill36, with the remark column at 18, 22 or 23.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

''' <summary>
''' 시간표편성 템플릿 빌더
''' </summary>
Namespace Modules.Sisupyo
Public Module SisupyoTemplateBuilder

    Private ReadOnly headerBg As Color = Color.FromArgb(&HF5, &HF5, &HF5)
    Private ReadOnly gridLine As Color = Color.FromArgb(&HC8, &HC8, &HC8)
    ''' <summary>
    ''' Single Font objects shared by every sheet this module builds.
    ''' </summary>
    Private ReadOnly headerFont As New Font("맑은 고딕", 8)
    Private ReadOnly dataFont As New Font("맑은 고딕", 9.5F)

    ' ========================================
    ' 1~2학년 주간기본 (24열, 가변행)
    ' ========================================
    Public Function BuildTemplate12(maxRows As Integer) As SheetView
        Dim sheet As New SheetView()
        sheet.ColumnCount = 24
        ' maxRows must cover two header rows, every week and the total row; 20 weeks need 23. With
        ' fewer rows, the fill routines skip the total row.
        sheet.RowCount = maxRows
        sheet.ColumnHeader.Visible = False
        ' Removing the built-in headers makes row 0 the first header line, and
        ' GridDefaults.ApplyVerticalCenter then skips header styling.
        sheet.ColumnHeader.RowCount = 0
        sheet.RowHeader.Visible = False
        sheet.RowHeader.ColumnCount = 0
        sheet.GrayAreaBackColor = Color.White
        sheet.DefaultStyle.Font = dataFont
        ' Two frozen rows and one frozen column keep the header and month in view while scrolling.
        sheet.FrozenRowCount = 2
        sheet.FrozenColumnCount = 1

        Dim border As New ComplexBorder(New ComplexBorderSide(gridLine, 1))

        ' 열너비
        sheet.Columns(0).Width = 30.0F    ' 월
        sheet.Columns(1).Width = 30.0F    ' 주
        sheet.Columns(2).Width = 100.0F   ' 기간
        sheet.Columns(3).Width = 34.0F    ' 일수
        sheet.Columns(4).Width = 34.0F    ' 공휴일
        sheet.Columns(5).Width = 38.0F    ' 수업일수
        For i = 6 To 10 : sheet.Columns(i).Width = 34.0F : Next ' 교과 5+1
        sheet.Columns(11).Width = 40.0F   ' 교과소계
        For i = 12 To 15 : sheet.Columns(i).Width = 38.0F : Next ' 창체 4+1
        sheet.Columns(16).Width = 40.0F   ' 창체소계
        sheet.Columns(17).Width = 45.0F   ' 총계
        ' The remark column is much wider than the rest. The columns after it get zero width,
        ' though the filler still draws borders on them.
        sheet.Columns(18).Width = 280.0F  ' 비고
        ' 숨김 열
        For i = 19 To 23 : sheet.Columns(i).Width = 0 : Next

        ' 헤더 1행: 월, 주, 기간, 일수, 공휴일, 수업일수, 교과활동(6~11 병합), 창체(12~16 병합), 총계, 비고
        sheet.Rows(0).Height = 30.0F
        ' Header style goes on every column of the row, hidden ones included, before spans and
        ' text are added.
        SetHeaderRow(sheet, 0, border)
        For i = 0 To 5
            ' Columns 0–5 have no sub-heading, so each spans rows 0 and 1.
            sheet.AddSpanCell(0, i, 2, 1)
        Next
        sheet.Cells(0, 0).Value = "월"
        sheet.Cells(0, 1).Value = "주"
        sheet.Cells(0, 2).Value = "기  간"
        sheet.Cells(0, 3).Value = "일수"
        sheet.Cells(0, 4).Value = "공휴" & vbCrLf & "일수"
        sheet.Cells(0, 5).Value = "수업" & vbCrLf & "일수"
        ' The curriculum group spans six columns: five subjects at 6–10 plus their subtotal at 11,
        ' as Fill12 writes them.
        sheet.AddSpanCell(0, 6, 1, 6)
        sheet.Cells(0, 6).Value = "교과활동"
        sheet.AddSpanCell(0, 12, 1, 5)
        sheet.Cells(0, 12).Value = "창의적체험활동"
        ' Total and remark also span both header rows, sitting at 17 and 18 where Fill12 writes
        ' them.
        sheet.AddSpanCell(0, 17, 2, 1)
        sheet.Cells(0, 17).Value = "총계"
        sheet.AddSpanCell(0, 18, 2, 1)
        sheet.Cells(0, 18).Value = "비고"

        ' 헤더 2행: 과목명 세로쓰기
        sheet.Rows(1).Height = 100.0F
        SetHeaderRow(sheet, 1, border)
        Dim head1 As String() = {"국" & vbLf & "어", "바" & vbLf & "생", "수" & vbLf & "학", "슬" & vbLf & "생", "즐" & vbLf & "생", "소" & vbLf & "계"}
        For j = 0 To head1.Length - 1
            ' Subject headings start at column 6. The activity headings start at 12, right after
            ' the curriculum subtotal.
            sheet.Cells(1, 6 + j).Value = head1(j)
        Next
        Dim head2 As String() = {"자" & vbLf & "율" & vbLf & "활" & vbLf & "동", "동" & vbLf & "아" & vbLf & "리" & vbLf & "활" & vbLf & "동", "봉" & vbLf & "사" & vbLf & "활" & vbLf & "동", "진" & vbLf & "로" & vbLf & "활" & vbLf & "동", "소" & vbLf & "계"}
        For j = 0 To head2.Length - 1
            sheet.Cells(1, 12 + j).Value = head2(j)
        Next

        Return sheet
    End Function

    ' ========================================
    ' 3~4학년 주간기본 (28열, 가변행)
    ' ========================================
    Public Function BuildTemplate34(maxRows As Integer) As SheetView
        Dim sheet As New SheetView()
        sheet.ColumnCount = 28
        sheet.RowCount = maxRows
        sheet.ColumnHeader.Visible = False
        sheet.ColumnHeader.RowCount = 0
        sheet.RowHeader.Visible = False
        sheet.RowHeader.ColumnCount = 0
        sheet.GrayAreaBackColor = Color.White
        sheet.DefaultStyle.Font = dataFont
        sheet.FrozenRowCount = 2
        sheet.FrozenColumnCount = 1

        Dim border As New ComplexBorder(New ComplexBorderSide(gridLine, 1))

        ' 열너비
        sheet.Columns(0).Width = 30.0F
        sheet.Columns(1).Width = 30.0F
        sheet.Columns(2).Width = 100.0F
        sheet.Columns(3).Width = 34.0F
        sheet.Columns(4).Width = 34.0F
        sheet.Columns(5).Width = 38.0F
        For i = 6 To 14 : sheet.Columns(i).Width = 34.0F : Next ' 교과 9+1
        sheet.Columns(15).Width = 40.0F   ' 교과소계
        For i = 16 To 19 : sheet.Columns(i).Width = 38.0F : Next ' 창체 4+1
        sheet.Columns(20).Width = 40.0F   ' 창체소계
        sheet.Columns(21).Width = 45.0F   ' 총계
        sheet.Columns(22).Width = 280.0F  ' 비고
        ' 숨김 열
        For i = 23 To 27 : sheet.Columns(i).Width = 0 : Next

        ' 헤더 1행
        sheet.Rows(0).Height = 30.0F
        SetHeaderRow(sheet, 0, border)
        For i = 0 To 5
            sheet.AddSpanCell(0, i, 2, 1)
        Next
        sheet.Cells(0, 0).Value = "월"
        sheet.Cells(0, 1).Value = "주"
        sheet.Cells(0, 2).Value = "기  간"
        sheet.Cells(0, 3).Value = "일수"
        sheet.Cells(0, 4).Value = "공휴" & vbCrLf & "일수"
        sheet.Cells(0, 5).Value = "수업" & vbCrLf & "일수"
        ' Ten columns: nine subjects at 6–14 and the subtotal at 15, matching Fill36 when
        ' hassilgwa is false.
        sheet.AddSpanCell(0, 6, 1, 10)
        sheet.Cells(0, 6).Value = "교과활동"
        sheet.AddSpanCell(0, 16, 1, 5)
        sheet.Cells(0, 16).Value = "창의적체험활동"
        sheet.AddSpanCell(0, 21, 2, 1)
        sheet.Cells(0, 21).Value = "총계"
        ' The remark at 22 is the tw value FillTotalRow36 uses for grades 3–4.
        sheet.AddSpanCell(0, 22, 2, 1)
        sheet.Cells(0, 22).Value = "비고"

        ' 헤더 2행
        sheet.Rows(1).Height = 100.0F
        SetHeaderRow(sheet, 1, border)
        Dim head1 As String() = {"국" & vbLf & "어", "사" & vbLf & "회", "도" & vbLf & "덕", "수" & vbLf & "학", "과" & vbLf & "학", "체" & vbLf & "육", "음" & vbLf & "악", "미" & vbLf & "술", "영" & vbLf & "어", "소" & vbLf & "계"}
        For j = 0 To head1.Length - 1
            sheet.Cells(1, 6 + j).Value = head1(j)
        Next
        Dim head2 As String() = {"자" & vbLf & "율" & vbLf & "활" & vbLf & "동", "동" & vbLf & "아" & vbLf & "리" & vbLf & "활" & vbLf & "동", "봉" & vbLf & "사" & vbLf & "활" & vbLf & "동", "진" & vbLf & "로" & vbLf & "활" & vbLf & "동", "소" & vbLf & "계"}
        For j = 0 To head2.Length - 1
            ' Activity headings occupy 16–20, four activities plus their subtotal.
            sheet.Cells(1, 16 + j).Value = head2(j)
        Next

        Return sheet
    End Function

    ' ========================================
    ' 5~6학년 주간기본 (29열, 가변행)
    ' ========================================
    Public Function BuildTemplate56(maxRows As Integer) As SheetView
        Dim sheet As New SheetView()
        sheet.ColumnCount = 29
        sheet.RowCount = maxRows
        sheet.ColumnHeader.Visible = False
        sheet.ColumnHeader.RowCount = 0
        sheet.RowHeader.Visible = False
        sheet.RowHeader.ColumnCount = 0
        sheet.GrayAreaBackColor = Color.White
        sheet.DefaultStyle.Font = dataFont
        sheet.FrozenRowCount = 2
        sheet.FrozenColumnCount = 1

        Dim border As New ComplexBorder(New ComplexBorderSide(gridLine, 1))

        ' 열너비
        sheet.Columns(0).Width = 30.0F
        sheet.Columns(1).Width = 30.0F
        sheet.Columns(2).Width = 100.0F
        sheet.Columns(3).Width = 34.0F
        sheet.Columns(4).Width = 34.0F
        sheet.Columns(5).Width = 38.0F
        For i = 6 To 15 : sheet.Columns(i).Width = 34.0F : Next ' 교과 10+1
        sheet.Columns(16).Width = 40.0F   ' 교과소계
        For i = 17 To 20 : sheet.Columns(i).Width = 38.0F : Next ' 창체 4+1
        sheet.Columns(21).Width = 40.0F   ' 창체소계
        sheet.Columns(22).Width = 45.0F   ' 총계
        sheet.Columns(23).Width = 280.0F  ' 비고
        ' 숨김 열
        For i = 24 To 28 : sheet.Columns(i).Width = 0 : Next

        ' 헤더 1행
        sheet.Rows(0).Height = 30.0F
        SetHeaderRow(sheet, 0, border)
        For i = 0 To 5
            sheet.AddSpanCell(0, i, 2, 1)
        Next
        sheet.Cells(0, 0).Value = "월"
        sheet.Cells(0, 1).Value = "주"
        sheet.Cells(0, 2).Value = "기  간"
        sheet.Cells(0, 3).Value = "일수"
        sheet.Cells(0, 4).Value = "공휴" & vbCrLf & "일수"
        sheet.Cells(0, 5).Value = "수업" & vbCrLf & "일수"
        ' Eleven columns, 6–16, because 실과 pushes the later subjects right by one compared with
        ' the 3–4 layout.
        sheet.AddSpanCell(0, 6, 1, 11)
        sheet.Cells(0, 6).Value = "교과활동"
        sheet.AddSpanCell(0, 17, 1, 5)
        sheet.Cells(0, 17).Value = "창의적체험활동"
        sheet.AddSpanCell(0, 22, 2, 1)
        sheet.Cells(0, 22).Value = "총계"
        ' The remark at 23 matches tw for grades 5–6.
        sheet.AddSpanCell(0, 23, 2, 1)
        sheet.Cells(0, 23).Value = "비고"

        ' 헤더 2행
        sheet.Rows(1).Height = 100.0F
        SetHeaderRow(sheet, 1, border)
        ' 실과 sits sixth, after 과학, where Fill36 writes it when hassilgwa is true.
        Dim head1 As String() = {"국" & vbLf & "어", "사" & vbLf & "회", "도" & vbLf & "덕", "수" & vbLf & "학", "과" & vbLf & "학", "실" & vbLf & "과", "체" & vbLf & "육", "음" & vbLf & "악", "미" & vbLf & "술", "영" & vbLf & "어", "소" & vbLf & "계"}
        For j = 0 To head1.Length - 1
            sheet.Cells(1, 6 + j).Value = head1(j)
        Next
        Dim head2 As String() = {"자" & vbLf & "율" & vbLf & "활" & vbLf & "동", "동" & vbLf & "아" & vbLf & "리" & vbLf & "활" & vbLf & "동", "봉" & vbLf & "사" & vbLf & "활" & vbLf & "동", "진" & vbLf & "로" & vbLf & "활" & vbLf & "동", "소" & vbLf & "계"}
        For j = 0 To head2.Length - 1
            sheet.Cells(1, 17 + j).Value = head2(j)
        Next

        Return sheet
    End Function

    Private Sub SetHeaderRow(sheet As SheetView, row As Integer, border As ComplexBorder)
        ' Loops over ColumnCount, so each template's zero-width columns also get header styling.
        For c = 0 To sheet.ColumnCount - 1
            With sheet.Cells(row, c)
                .Font = headerFont
                .BackColor = headerBg
                .ForeColor = Color.FromArgb(60, 60, 60)
                .HorizontalAlignment = CellHorizontalAlignment.Center
                .VerticalAlignment = CellVerticalAlignment.Center
                .Border = border
            End With
        Next
    End Sub

End Module
End Namespace
