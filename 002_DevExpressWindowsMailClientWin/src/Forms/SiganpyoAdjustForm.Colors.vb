' Lays out and styles the FarPoint Spread grids of SiganpyoAdjustForm. It fits value columns to
' the grid width, sets row heights from label text, shortens long subject names and paints the
' "구분-과목" header rows, and whitens everything past the "총계" column. It also builds a fixed
' 14-column by 18-row sheet for grades 1 and 2. FitAllGridColumns, ApplyRowHeightsAll,
' ApplyAllGradeColors and CleanupEmptyCellsAll work on fpSpreadAll. ApplyRowHeightsAll,
' StyleSubjectHeadersAll and CleanupEmptyCellsAll find rows by the text in columns 4 and 5 rather
' than by fixed row numbers. In the styling passes, each cell access sits in a Try with an empty
' Catch, so one failing cell is skipped and the pass goes on.
Imports System.IO
Imports FarPoint.Win
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

#Region "7. 색상 / 폰트"

#End Region

    ''' <summary>
    ''' Gives value columns 5 to 17, or fewer if the sheet is narrower, an equal share of the grid
    ''' width left after the visible label columns 0 to 4 and a 72-pixel margin. Widths are only
    ''' changed when each column would get more than 28 pixels; otherwise the existing widths stay.
    ''' </summary>
    Private Sub FitAllGridColumns()
        If fpSpreadAll.Sheets.Count = 0 Then Return
        Dim sv As SheetView = fpSpreadAll.ActiveSheet
        Try
            ' 그리드 폭이 600px 미만이면 1150px 기준으로 값 열의 폭을 맞춘다.
            Dim gridW As Integer = fpSpreadAll.Width
            If gridW < 600 Then gridW = 1150
            ' On the 14-column sheet from BuildCleanGrid12, valLast is Math.Min(17, 13) = 13, so
            ' valCount is 9. A sheet with 18 or more columns gives valCount = 13.
            Dim valFirst As Integer = 5, valLast As Integer = Math.Min(17, sv.ColumnCount - 1)
            Dim labelW As Integer = 0
            For c As Integer = 0 To valFirst - 1
                ' The bound check stops a sheet with fewer than five columns from indexing past
                ' its end. Hidden columns add nothing to labelW.
                If c <= sv.ColumnCount - 1 AndAlso sv.Columns(c).Visible Then labelW += CInt(sv.Columns(c).Width)
            Next
            Dim valCount As Integer = valLast - valFirst + 1
            If valCount <= 0 Then Return
            ' DPI 확대 시 논리 폭 보정(100%=1, 125%≈1.25, 150%≈1.5)
            Dim sc As Double = Me.DeviceDpi / 96.0
            If sc < 1.0 Then sc = 1.0
            If sc > 3.0 Then sc = 3.0
            Dim gridLogical As Double = gridW / sc
            ' Continuing the example with the BuildCleanGrid12 widths, the visible label columns
            ' are 1, 2 and 4, so labelW is 6 + 65 + 78 = 149. That gives valLogical = 960 - 149 -
            ' 72 = 739, and with 9 value columns eachW is CInt(82.1) = 82.
            Dim valLogical As Double = gridLogical - labelW - 72
            If valLogical > valCount * 28 Then
                Dim eachW As Integer = CInt(valLogical / valCount)
                If eachW < 28 Then eachW = 28
                For c As Integer = valFirst To valLast
                    If Not (c > sv.ColumnCount - 1) Then sv.Columns(c).Width = eachW
                Next
            End If
            ' 가로 스크롤 막대를 항상 표시(열 잘림 방지)
            Try
                fpSpreadAll.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Always
            Catch
            End Try

            ' Diagnostics are written only when the EASYEDU_030FITLOG environment variable is
            ' exactly "1". A line is appended to fit030.log in the application base directory, and
            ' write errors are ignored.
            If Environment.GetEnvironmentVariable("EASYEDU_030FITLOG") = "1" Then
                Try
                    File.AppendAllText(Path.Combine(AppContext.BaseDirectory, "fit030.log"),
                        $"gridW={gridW} scale={sc:0.###} labelW={labelW} valCount={valCount} valLogical={valLogical:0.#} eachW={CInt(Math.Max(28.0, valLogical / valCount))} colW5={CInt(sv.Columns(valFirst).Width)}{Environment.NewLine}")
                Catch
                End Try
            End If
        Catch
            ' 열 맞춤 실패해도 표 표시는 유지
        End Try
    End Sub

    ''' <summary>
    ''' Sets each row's height from the text in columns 4 and 5 of the active sheet. Rows where both
    ''' cells are empty keep their current height.
    ''' </summary>
    Private Sub ApplyRowHeightsAll()
        If fpSpreadAll.Sheets.Count = 0 Then Return
        Dim sv As SheetView = fpSpreadAll.ActiveSheet
        For r As Integer = 0 To sv.RowCount - 1
            Try
                Dim clsCheck As String = CStr(If(sv.Cells(r, 4).Value, "")).Trim()
                Dim nameCheck As String = CStr(If(sv.Cells(r, 5).Value, "")).Trim()
                ' 1·2학기 행 또는 "본교"가 들어간 제목 행
                Dim isClsHeader1 As Boolean = (clsCheck = "1학기" OrElse clsCheck = "2학기" OrElse clsCheck.Contains("본교"))
                ' "구분-과목" is tested first, so that row gets 31 even though it is not one of the
                ' semester titles. Any column 4 text containing "본교" counts as a title row and
                ' gets 30.
                If clsCheck = "구분-과목" Then
                    ' 구분-과목 헤더 행
                    sv.Rows(r).Height = 31
                ElseIf isClsHeader1 Then
                    ' 1·2학기 제목 행
                    sv.Rows(r).Height = 30
                ElseIf clsCheck <> "" OrElse nameCheck <> "" Then
                    sv.Rows(r).Height = 23  ' 데이터 행
                End If
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Makes two passes over each row. The first normalizes every non-empty cell, replacing known
    ''' long subject names with short forms and centering it vertically. The second paints the row
    ''' only if column 4 holds "구분-과목".
    ''' </summary>
    Private Sub StyleSubjectHeadersAll(s As SheetView)
        ' 긴 과목명은 약칭으로 바꾸고, "구분-과목" 헤더 행은 총계 열까지 파란 바탕·흰 글자로 칠한다.
        If s Is Nothing Then Return
        Dim titleFillHot As Color = Color.FromArgb(205, 220, 235)
        For rr As Integer = 0 To s.RowCount - 1
            For cc As Integer = 0 To s.ColumnCount - 1
                Try
                    Dim sValue As Object = s.Cells(rr, cc).Value
                    If sValue Is Nothing Then Continue For
                    ' Carriage returns, line feeds and spaces are removed before matching, so a
                    ' wrapped "창의적 체험활동" still matches "창의적체험활동".
                    Dim cellText As String = sValue.ToString().
                        Replace(ChrW(13), "").Replace(ChrW(10), "").Replace(" ", "")
                    Dim [short] As String = Nothing
                    Select Case cellText
                        Case "학교자율", "학교자율시간", "학교자율과정" : [short] = "학자"
                        Case "바른생활" : [short] = "바생"
                        Case "슬기로운생활" : [short] = "슬생"
                        Case "즐거운생활" : [short] = "즐생"
                        Case "창의적체험활동" : [short] = "창체"
                    End Select
                    If [short] IsNot Nothing Then
                        s.Cells(rr, cc).Value = [short]
                    End If
                    ' "학자" 셀 메모에 시간 규칙을 표시한다.
                    If [short] = "학자" Then
                        ' Only cells rewritten to "학자" in this pass get the 학자안내 note.
                        s.Cells(rr, cc).Note = 학자안내
                    End If
                    s.Cells(rr, cc).VerticalAlignment = CellVerticalAlignment.Center
                Catch
                End Try
            Next

            Try
                Dim clsCheck As String = CStr(If(s.Cells(rr, 4).Value, "")).Trim()
                If clsCheck = "구분-과목" Then
                    ' If no "총계" is found from column 5 on, painting runs to the last column.
                    Dim totCol As Integer = s.ColumnCount - 1
                    ' "총계" 열까지만 칠한다.
                    For c2 As Integer = 5 To s.ColumnCount - 1
                        Dim vTest As Object = s.Cells(rr, c2).Value
                        If vTest IsNot Nothing AndAlso vTest.ToString().Trim() = "총계" Then
                            totCol = c2
                            Exit For
                        End If
                    Next
                    ' 헤더 행: 라벨(4)~총계 열 전체를 파란 바탕·흰 글자로 칠한다.
                    For cc As Integer = 4 To totCol
                        Try
                            ' 글자는 흰색
                            s.Cells(rr, cc).ForeColor = System.Drawing.Color.White
                            ' Column 4, the label cell, gets a fixed blue. Columns 5 to totCol
                            ' take SubjectHeaderColor, which returns that same blue for any name.
                            If Not (cc < 5) Then
                                ' 값 영역: 과목 헤더 색
                                s.Cells(rr, cc).BackColor = SubjectHeaderColor(CStr(If(s.Cells(rr, cc).Value, "")))
                            Else
                                ' 라벨 영역: 파란 바탕
                                s.Cells(rr, cc).BackColor = Color.FromArgb(47, 111, 180)
                            End If
                            s.Cells(rr, cc).Border = New LineBorder(System.Drawing.Color.FromArgb(86, 142, 198), 1)
                            ' 구분-과목 행 전 셀 굵은 글꼴
                            s.Cells(rr, cc).Font = fontDataBold
                            ' 구분-과목 행 세로 가운데 정렬
                            s.Cells(rr, cc).VerticalAlignment = CellVerticalAlignment.Center
                        Catch
                        End Try
                    Next
                End If
            Catch
            End Try
        Next
    End Sub

    ''' <summary>
    ''' Returns one shared header blue whatever name is passed in.
    ''' </summary>
    Private Function SubjectHeaderColor(name As String) As Color
        ' 헤더 셀은 공용 파란색으로 통일. 전 학년 모두 적용.
        Dim t As String = (If(name, "")).Replace(ChrW(13), "").Replace(ChrW(10), "").Replace(" ", "").Trim()
        Return Color.FromArgb(47, 111, 180)
    End Function

    ''' <summary>
    ''' Runs CalcSingleRow on fpSpreadAll for six fixed row indices. The first two calls pass 12 and
    ''' 13 as the last two arguments; the other four pass 17 and 18. If the sheet's row layout
    ''' moves, these numbers must move with it.
    ''' </summary>
    Private Sub ApplyAllGradeColors()
        CalcSingleRow(fpSpreadAll, 6, 6, 12, 13)
        CalcSingleRow(fpSpreadAll, 11, 6, 12, 13)
        CalcSingleRow(fpSpreadAll, 17, 6, 17, 18)
        CalcSingleRow(fpSpreadAll, 22, 6, 17, 18)
        CalcSingleRow(fpSpreadAll, 28, 6, 17, 18)
        CalcSingleRow(fpSpreadAll, 33, 6, 17, 18)
    End Sub

    ''' <summary>
    ''' Works row by row on the active sheet, and for each row finds the anchor "총계" column. Every
    ''' column after the anchor gets a white background and white border, except that rows with
    ''' content get a dark left edge on the first column past the anchor and on column 1.
    ''' </summary>
    Private Sub CleanupEmptyCellsAll()
        ' 총계 열 뒤의 열은 흰 테두리·흰 바탕으로 지우고,
        ' 내용이 있는 줄은 총계 열 바로 뒤에 구분선을 둔다.
        If fpSpreadAll.Sheets.Count = 0 Then Return
        Dim sheet As SheetView = fpSpreadAll.ActiveSheet

        Dim NONE As New LineBorder(Color.White, 1)
        Dim whiteSide As New ComplexBorderSide(Color.White, 1)
        Dim edgeSide As New ComplexBorderSide(Color.FromArgb(74, 96, 124), 1)
        Dim edgeBorder As New ComplexBorder(edgeSide, whiteSide, whiteSide, whiteSide)

        ' The anchor carries over from row to row. It starts at 17 and changes only on a row whose
        ' column 5 reads "국어", by scanning that row from column 6 for "총계". Every later row uses
        ' that column until the next "국어" row. Example: "총계" at column 13 means columns 14 and up
        ' are whitened.
        Dim rowAnchor As Integer = 17  ' 기본 총계열
        For r As Integer = 0 To sheet.RowCount - 1
            ' "국어" 줄이면 그 줄의 "총계" 열을 기준 열로 삼는다.
            Dim cvChk As Object = Nothing
            Try : cvChk = sheet.Cells(r, 5).Value : Catch : End Try
            If Not cvChk Is Nothing AndAlso cvChk.ToString().Trim() = "국어" Then
                Dim sumIdx As Integer = -1
                For sc As Integer = 6 To sheet.ColumnCount - 1
                    Dim cellValue As Object = Nothing
                    Try : cellValue = sheet.Cells(r, sc).Value : Catch : End Try
                    If Not cellValue Is Nothing AndAlso cellValue.ToString().Trim() = "총계" Then
                        sumIdx = sc : Exit For
                    End If
                Next
                ' If the "국어" row has no "총계" cell, the previous anchor stays in effect.
                If sumIdx >= 6 Then rowAnchor = sumIdx
            End If

            ' 라벨 칸이나 총계 칸에 내용이 있으면 내용 줄
            Dim rowHasContent As Boolean = False
            Try
                Dim lblText As String = If(sheet.Cells(r, 4).Value, "").ToString().Trim()
                Dim valText As String = If(sheet.Cells(r, rowAnchor).Value, "").ToString().Trim()
                ' A row counts as content if either its column 4 label or its anchor cell is
                ' non-empty. If reading fails, the row is treated as empty and gets no edge lines.
                rowHasContent = (lblText <> "" OrElse valText <> "")
            Catch
            End Try

            ' 총계(rowAnchor) 이후 전 열
            For c As Integer = rowAnchor + 1 To sheet.ColumnCount - 1
                Try
                    ' ComplexBorder takes its sides in left, top, right, bottom order, so
                    ' edgeBorder draws only the dark left line, next to the 총계 column.
                    sheet.Cells(r, c).Border = If(rowHasContent AndAlso c = rowAnchor + 1,
                    CType(edgeBorder, IBorder),
                    NONE)
                    ' 배경 흰색
                    sheet.Cells(r, c).BackColor = Color.White
                Catch
                End Try
            Next
            If rowHasContent Then
                ' 내용 있는 줄: 1열 왼쪽에 구분선
                Try
                    sheet.Cells(r, 1).Border = New ComplexBorder(
                        edgeSide,
                        Nothing, Nothing, Nothing)
                Catch
                End Try
            End If
        Next
    End Sub

    ''' <summary>
    ''' Replaces every sheet in fp with a new 14-column by 18-row sheet. It has three blocks whose
    ''' labels sit in column 5: 1학년 in rows 4 to 7, 2학년 in rows 9 to 12, and the fixed 1~2학년군
    ''' reference figures in rows 14 to 17. The header row is row 3. Grade picks which block is the
    ''' current year.
    ''' </summary>
    Private Sub BuildCleanGrid12(fp As FpSpread, grade As Integer)
        Dim sv As New SheetView()
        sv.SheetName = "Sheet1"
        sv.ColumnCount = 14
        sv.RowCount = 18
        fp.Sheets.Clear()
        fp.Sheets.Add(sv)

        fp.ActiveSheet.GrayAreaBackColor = Color.White

        sv.GrayAreaBackColor = Color.White

        sv.ColumnHeader.Visible = False
        sv.RowHeader.Visible = False

        Dim gray As New LineBorder(clrGridLine, 1)
        Dim borderRed As New LineBorder(clrGridBorder, 1)

        ' Columns 0 and 3 and rows 0 and 1 are hidden with zero size. Their indices are still used
        ' for values such as the 학년 captions in column 3, and for spans.
        sv.Columns(0).Width = 0 : sv.Columns(0).Visible = False
        sv.Columns(1).Width = 6
        sv.Columns(2).Width = 65
        sv.Columns(3).Width = 0 : sv.Columns(3).Visible = False
        sv.Columns(4).Width = 78
        sv.Columns(5).Width = 70
        sv.Columns(6).Width = 65
        sv.Columns(7).Width = 65
        sv.Columns(8).Width = 65
        sv.Columns(9).Width = 65
        sv.Columns(10).Width = 65
        sv.Columns(11).Width = 55
        sv.Columns(12).Width = 70

        ' 행 높이: 제목행(0,1)은 숨김, 헤더행(2)은 36.
        sv.Rows(0).Height = 0 : sv.Rows(0).Visible = False
        sv.Rows(1).Height = 0 : sv.Rows(1).Visible = False
        sv.Rows(2).Height = 36
        sv.Rows(3).Height = 26
        sv.Rows(4).Height = 26
        sv.Rows(5).Height = 28
        sv.Rows(6).Height = 24
        ' Rows 7 and 12 are only 6 pixels high, so they act as spacers between the blocks. The
        ' border loop below skips them.
        sv.Rows(7).Height = 6
        sv.Rows(8).Height = 26
        sv.Rows(9).Height = 26
        sv.Rows(10).Height = 28
        sv.Rows(11).Height = 24
        sv.Rows(12).Height = 6
        sv.Rows(13).Height = 26
        sv.Rows(14).Height = 26
        sv.Rows(15).Height = 28
        sv.Rows(16).Height = 24
        If sv.RowCount > 17 Then sv.Rows(17).Height = 4

        sv.DefaultStyle.Font = fontData
        sv.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
        sv.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center
        Dim baseCT As New FarPoint.Win.Spread.CellType.TextCellType()
        baseCT.WordWrap = True
        sv.DefaultStyle.CellType = baseCT

        SetCellValue(sv, 3, 3, "학년")
        SetCellValue(sv, 3, 5, "구분-과목")
        SetCellValue(sv, 3, 6, "국어")
        SetCellValue(sv, 3, 7, "수학")
        SetCellValue(sv, 3, 8, "바생")
        SetCellValue(sv, 3, 9, "슬생")
        SetCellValue(sv, 3, 10, "즐생")
        SetCellValue(sv, 3, 11, "창체")
        SetCellValue(sv, 3, 12, "학교")
        SetCellValue(sv, 3, 13, "총계")

        For hc As Integer = 1 To 12
            sv.Cells(2, hc).BackColor = clrHeaderBg
            sv.Cells(2, hc).Font = fontHeader
            sv.Cells(2, hc).Border = New LineBorder(clrGridBorder, 1)
        Next

        SetCellValue(sv, 4, 5, "기준시수")
        SetCellValue(sv, 5, 5, "편성시수")
        SetCellValue(sv, 6, 5, "증감시수")
        SetCellValue(sv, 7, 5, "증감비율")
        SetCellValue(sv, 9, 5, "기준시수")
        SetCellValue(sv, 10, 5, "편성시수")
        SetCellValue(sv, 11, 5, "증감시수")
        SetCellValue(sv, 12, 5, "증감비율")
        SetCellValue(sv, 14, 5, "기준시수")
        SetCellValue(sv, 15, 5, "편성시수")
        SetCellValue(sv, 16, 5, "증감시수")
        SetCellValue(sv, 17, 5, "증감비율")

        ' 라벨 열(4) 글자는 9pt
        Dim smallRowsAll() As Integer = {3, 4, 5, 6, 8, 9, 10, 11, 13, 14, 15, 16}
        For Each rIdx As Integer In smallRowsAll
            sv.Cells(rIdx, 4).Font = New System.Drawing.Font("맑은 고딕", 9.0F)
            sv.Cells(rIdx, 4).ForeColor = System.Drawing.Color.FromArgb(80, 90, 105)
        Next

        ' Reference figures for the 1~2 grade group are fixed text, with "—" in the 학교 column and
        ' 1744 as the 총계.
        SetCellValue(sv, 14, 3, "1~2" & vbCrLf & "학년군")
        SetCellValue(sv, 14, 6, "482")
        SetCellValue(sv, 14, 7, "256")
        SetCellValue(sv, 14, 8, "144")
        SetCellValue(sv, 14, 9, "224")
        SetCellValue(sv, 14, 10, "400")
        SetCellValue(sv, 14, 11, "238")
        SetCellValue(sv, 14, 12, "—")
        SetCellValue(sv, 14, 13, "1744")

        Dim t As Integer = CInt(tyear)
        ' For grade 1, the first block shows year t and the second shows t + 1 with "예정".
        ' Otherwise they show t - 1 and t. SetRowBold and CalcOtherGrade take the two block rows
        ' (4 and 9) in swapped order.
        If grade = 1 Then
            SetCellValue(sv, 4, 3, "1학년" & vbCrLf & "(" & t & ")")
            SetCellValue(sv, 9, 3, "2학년" & vbCrLf & "(" & (t + 1) & "예정)")
            SetRowBold(sv, 6, 5, 13, True)
            SetRowBold(sv, 11, 5, 13, False)
            CalcOtherGrade(sv, 14, 4, 9, 6, 13)
        Else
            SetCellValue(sv, 4, 3, "1학년" & vbCrLf & "(" & (t - 1) & ")")
            SetCellValue(sv, 9, 3, "2학년" & vbCrLf & "(" & t & ")")
            SetRowBold(sv, 6, 5, 13, False)
            SetRowBold(sv, 11, 5, 13, True)
            CalcOtherGrade(sv, 14, 9, 4, 6, 13)
        End If

        ' Rows 3 to 6 and rows 8 to 11 in column 2 each merge into a single cell.
        sv.AddSpanCell(3, 2, 4, 1)
        sv.AddSpanCell(8, 2, 4, 1)

        For c As Integer = 4 To 12
            sv.Cells(5, c).BackColor = clrEditBg
            sv.Cells(10, c).BackColor = clrEditBg
        Next
        For c As Integer = 0 To 12
            sv.Cells(7, c).BackColor = Color.FromArgb(248, 249, 252)
            sv.Cells(12, c).BackColor = Color.FromArgb(248, 249, 252)
        Next

        For c As Integer = 1 To 12
            For r As Integer = 13 To 16
                sv.Cells(r, c).BackColor = Color.FromArgb(228, 233, 240)
                sv.Cells(r, c).Font = fontDataBold
            Next
        Next

        For r As Integer = 2 To 16
            If r = 7 OrElse r = 12 Then Continue For
            For c As Integer = 1 To 12
                sv.Cells(r, c).Border = gray
            Next
        Next

        ' This runs after the gray border loop, so the borderRed lines on rows 6 and 11 replace
        ' the gray ones there.
        For c As Integer = 1 To 12
            sv.Cells(6, c).Border = borderRed
            sv.Cells(11, c).Border = borderRed
        Next

        ' With the sheet protected and locked by default, the only cells that can become editable
        ' are in rows 5 and 10, columns 5 to 11.
        sv.Protect = True
        sv.DefaultStyle.Locked = True
        For c As Integer = 5 To 11
            Dim isNA As Boolean = False
            Try : isNA = 없는칸(sv.Cells(4, c).Value) : Catch : End Try
            ' Each column of both editable rows is locked exactly when 없는칸 returns True for that
            ' column's row 4 value. If the call throws, isNA stays False and the cell remains
            ' editable.
            sv.Cells(5, c).Locked = isNA
            sv.Cells(10, c).Locked = isNA
        Next

        ' Freezing five columns keeps columns 0 to 4, the year and label area, in place during
        ' horizontal scrolling.
        sv.FrozenColumnCount = 5
    End Sub

End Class
End Namespace
