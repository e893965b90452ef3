' Fills and styles FarPoint Spread sheets for two views: a single-grade table and an all-grades
' table in fpSpreadAll. For one grade, FillSingleBase fills rows 4 and 9 and their sums into row
' 14 and rewrites the grade labels. StyleSingleHeader and ApplyCleanStyle then set fonts, colours
' and borders on fixed row numbers. For all grades, LoadAllGradeData opens a template, styles it
' and fills it, applies saved data unless told to reset, then calls 표스타일마무리, which chains header
' styling, column fitting, divider borders, checks and locking. Every styling pass writes per-cell
' properties over what earlier passes set, so the order of calls decides the final look.
Imports FarPoint.Win.Extensions

Imports System.Data.OleDb
Imports System.Text.Json
Imports DevExpress.Spreadsheet
Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Spreadsheet.IO

Imports System.Windows.Forms
Imports System.Web
Imports System.ComponentModel
Imports FarPoint.Win.Chart
Imports Connector3
Imports System.IO
Imports System.Runtime.InteropServices.ComTypes
Imports Microsoft.Web.WebView2.Core
Imports System.Drawing
Imports Microsoft.Web.WebView2.WinForms
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D
Imports System.Data.SQLite

Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraEditors.SearchLookUpEdit
Imports DevExpress.XtraRichEdit
Imports DevExpress.XtraBars

Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

#Region "[필드]"

#End Region

#Region "[단일학년 기본표 채우기]"

    ''' <summary>
    ''' Does nothing when there is no sheet. Otherwise it works on the active sheet only: it derives
    ''' the two-grade group, copies base rows, computes the row-14 sums and rewrites the labels in
    ''' columns 1–2.
    ''' </summary>
    Private Sub FillSingleBase(fp As FpSpread, grade As Integer)
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Exit Sub
        Dim sheet = fp.ActiveSheet

        '학년군 계산 (단일학년과 같은 원리)
        Dim g앞 As Integer = ((grade - 1) \ 2) * 2 + 1
        ' With the integer division above, grade 3 gives (2\2)*2+1 = 3 and grade 4 gives (3\2)*2+1
        ' = 3. Both grades of a pair therefore map to the same 3~4 group, and g뒤 is always g앞 + 1.
        Dim g뒤 As Integer = g앞 + 1

        ' Grades 1 and 2 use data columns up to 13, and all other grades go up to 18.
        ' StyleSingleHeader and ApplyCleanStyle use the same grade cut with one column less (12 or
        ' 17).
        Dim isHighSchool As Boolean = grade <= 2
        Dim maxDataCol As Integer = If(isHighSchool, 13, 18)

        '학년군 데이터 복사 (양쪽 학년이 같은 행에 있음)
        FillBaseRow(sheet, 4, g앞, maxDataCol) '행4 → g앞 (학년군 헤더 아래)
        FillBaseRow(sheet, 9, g뒤, maxDataCol) '행9 → g뒤 (학년군 헤더 아래)

        '행14 목표시수 = 행4(g앞 편성) + 행9(g뒤 편성)
        For ci As Integer = 6 To maxDataCol
            ' Columns before 6 are never summed. For each column from 6 on, the value is read from
            ' the row for each grade of the group. Val reads only the leading number, so a cell
            ' such as "34(+2)" counts as 34.
            Dim v앞 As String = GetCellValue(sheet, 4, ci)
            Dim v뒤 As String = GetCellValue(sheet, 9, ci)
            ' A sum is written only when both rows have a value, e.g. 34 and 34 give 68 in row 14.
            ' If either side counts as empty by 없는칸, the row gets a dash instead of a partial sum.
            If Not 없는칸(v앞) AndAlso Not 없는칸(v뒤) Then
                SetCellValue(sheet, 14, ci, (Val(v앞) + Val(v뒤)))
            Else
                SetCellValue(sheet, 14, ci, "—")
            End If
        Next

        '열1 학년명 + 행2 학년(증감년도)
        Dim year As Integer = CType(tyear, Integer)
        ' Each row-2 label puts a grade on one line and a year in parentheses on the next. With
        ' year Y, choosing grade 3 gives "3학년 (Y)" and "4학년 (Y+1)". Choosing grade 4 gives "3학년
        ' (Y-1)" and "4학년 (Y)".
        Dim 행2값1, 행2값2 As String
        If grade Mod 2 = 1 Then '홀수 학년 선택 (1,3,5)
            행2값1 = g앞 & "학년" & vbCrLf & "(" & year & ")"
            행2값2 = g뒤 & "학년" & vbCrLf & "(" & (year + 1) & ")"
        Else '짝수 학년 선택 (2,4,6)
            행2값1 = g앞 & "학년" & vbCrLf & "(" & (year - 1) & ")" '앞은 학년이 낮으므로 년도-1
            행2값2 = g뒤 & "학년" & vbCrLf & "(" & year & ")"
        End If

        ' Scans every row in columns 1 and 2. Line breaks and spaces are stripped before matching,
        ' so template labels split over two lines still match.
        For r As Integer = 0 To sheet.RowCount - 1
            For c As Integer = 1 To 2
                Dim val = sheet.Cells(r, c).Value
                If val Is Nothing Then Continue For
                Dim vs = val.ToString().Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "")

                ' The group test comes first, in either column. This keeps a label such as
                ' "1~2학년군" from also being caught by the ends-with-"학년" rule below.
                If vs.Contains("학년군") Then
                    sheet.Cells(r, c).Value = g앞 & "~" & g뒤 & "학년군"
                ElseIf c = 1 Then
                    ' In column 1, any label ending in "학년" becomes the chosen grade, e.g. "4학년".
                    If vs.EndsWith("학년") Then sheet.Cells(r, c).Value = grade & "학년"
                Else
                    '행2: 학년(증감년도) 2줄 형식
                    If vs.StartsWith("1학년") Then
                        ' Column 2 is matched on the template text starting with "1학년" or "2학년".
                        ' It is replaced with the computed two-line labels for the group.
                        sheet.Cells(r, c).Value = 행2값1
                    ElseIf vs.StartsWith("2학년") Then
                        sheet.Cells(r, c).Value = 행2값2
                    End If
                End If
            Next
        Next
    End Sub

#End Region

#Region "[단일학년 헤더 스타일링]"

    ''' <summary>
    ''' Gives row 2, columns 1 to 12 (grades 1–2) or 1 to 17, a light blue background, a bold font
    ''' and vertical centring. ApplyCleanStyle also sets row 2's background to clrHeaderBg, so
    ''' whichever of the two runs last decides that colour.
    ''' </summary>
    Private Sub StyleSingleHeader(fp As FpSpread, grade As Integer)
        If fp Is Nothing OrElse fp.Sheets.Count = 0 Then Exit Sub
        Dim sheet = fp.ActiveSheet

        Dim clrRow2Bg As Color = Color.FromArgb(205, 220, 235)
        Dim hsMaxCol As Integer = If(grade <= 2, 12, 17)

        '행2 테두리는 ApplyCleanStyle에서 일괄 처리됨

        '행2 전체 배경색 + 폰트
        For ci As Integer = 1 To hsMaxCol
            ' Each cell has its own Try, so a column beyond the sheet's width is skipped without
            ' stopping the loop.
            Try
                sheet.Cells(2, ci).BackColor = clrRow2Bg
                sheet.Cells(2, ci).Font = fontDataBold
                sheet.Cells(2, ci).VerticalAlignment = CellVerticalAlignment.Center
            Catch
            End Try
        Next
    End Sub

#End Region

#Region "[스타일 클린업]"

    ''' <summary>
    ''' Sets sheet defaults, then applies per-cell passes that overwrite each other in order: base
    ''' cells, then group header rows, then edit rows, then bold rows. For example, row 13 ends with
    ''' the header background and a bold font, while row 15 gets the edit background from column 5
    ''' on.
    ''' </summary>
    Private Sub ApplyCleanStyle(fp As FpSpread, grade As Integer)
        If fp.Sheets.Count = 0 Then Exit Sub
        Dim sheet = fp.ActiveSheet

        Dim isHigh As Boolean = grade <= 2
        ' The loops below clip this to ColumnCount - 1, so a narrower sheet is styled only as far
        ' as it goes.
        Dim maxDataCol As Integer = If(isHigh, 12, 17)

        '기본 폰트 및 정렬 설정
        sheet.DefaultStyle.Font = fontData
        sheet.DefaultStyle.HorizontalAlignment = CellHorizontalAlignment.Center
        sheet.DefaultStyle.VerticalAlignment = CellVerticalAlignment.Center

        '스크롤바 필요시 표시
        fp.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fp.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded

        '래스터(그리드라인) 숨기기
        Try
            ' With grid lines turned off, the only visible lines are the per-cell borders set
            ' below.
            sheet.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
            sheet.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
        Catch
        End Try

        '미선택 셀 테두리 색 (연한 회색)
        Dim clrBorder As New FarPoint.Win.LineBorder(Color.FromArgb(224, 229, 236), 1)
        Dim clrSelectBorder As New FarPoint.Win.LineBorder(Color.FromArgb(160, 175, 190), 2)

        ' Every row, from column 0 to the data limit, gets the regular font, centring and a
        ' 1-pixel light grey border.
        For ri As Integer = 0 To sheet.RowCount - 1
            For ci As Integer = 0 To Math.Min(maxDataCol, sheet.ColumnCount - 1)
                Try
                    sheet.Cells(ri, ci).Font = fontData
                    sheet.Cells(ri, ci).HorizontalAlignment = CellHorizontalAlignment.Center
                    sheet.Cells(ri, ci).VerticalAlignment = CellVerticalAlignment.Center
                    sheet.Cells(ri, ci).Border = clrBorder
                Catch
                End Try
            Next
        Next

        '군헤더 행: 2,8,13 연한배경 볼드
        For Each r As Integer In {2, 8, 13}
            ' Row numbers are fixed. On a sheet with fewer rows, the rows past the end are skipped
            ' rather than failing.
            If r < sheet.RowCount Then
                For ci As Integer = 0 To Math.Min(maxDataCol, sheet.ColumnCount - 1)
                    Try
                        sheet.Cells(r, ci).BackColor = clrHeaderBg
                        sheet.Cells(r, ci).Font = fontDataBold
                        sheet.Cells(r, ci).Border = clrBorder
                    Catch
                    End Try
                Next
            End If
        Next

        '편성시수 행: 5,10,15 노란배경 (열5부터)
        For Each r As Integer In {5, 10, 15}
            If r < sheet.RowCount Then
                ' Starts at column 5 so the label columns 0–4 keep the colour set above.
                For ci As Integer = 5 To Math.Min(maxDataCol, sheet.ColumnCount - 1)
                    Try
                        sheet.Cells(r, ci).BackColor = clrEditBg
                        sheet.Cells(r, ci).Font = fontDataBold
                    Catch
                    End Try
                Next
            End If
        Next

        '행13~16 볼드
        For Each r As Integer In {13, 14, 15, 16}
            ' Row 14 holds the group sums written by FillSingleBase. Rows 13 and 15 are already
            ' bold from the passes above.
            If r < sheet.RowCount Then
                For ci As Integer = 0 To Math.Min(maxDataCol, sheet.ColumnCount - 1)
                    Try
                        sheet.Cells(r, ci).Font = fontDataBold
                    Catch
                    End Try
                Next
            End If
        Next

        ' Rows 7 and 12 sit just above the group header rows 8 and 13. Setting their height to 8
        ' leaves a thin gap between the blocks.
        If sheet.RowCount > 7 Then sheet.Rows(7).Height = 8
        If sheet.RowCount > 12 Then sheet.Rows(12).Height = 8

    End Sub

#End Region

#Region "[전체학년 스타일 클린업]"

    ''' <summary>
    ''' Styles the active sheet of fpSpreadAll. The sheet holds three blocks that start at rows 2,
    ''' 13 and 24, 11 rows apart, and the same offsets are used inside each block. The method ends
    ''' with FitSemesterHintAll.
    ''' </summary>
    Private Sub ApplyCleanStyleAll()
        If fpSpreadAll.Sheets.Count = 0 Then Exit Sub
        Dim sheet = fpSpreadAll.ActiveSheet

        '기본 배경색 흰색 (어두운 테마 대비)
        sheet.DefaultStyle.BackColor = Color.White
        ' Makes the area past the last cell white as well, matching the cell background set below.
        sheet.GrayAreaBackColor = Color.White

        '스크롤바 필요시 표시
        fpSpreadAll.HorizontalScrollBarPolicy = ScrollBarPolicy.AsNeeded
        fpSpreadAll.VerticalScrollBarPolicy = ScrollBarPolicy.AsNeeded

        '행/열 헤더 숨기기, 열0 숨기기
        Try
            ' The four steps share one Try, so an exception on any step skips the ones after it.
            sheet.RowHeader.Visible = False
            sheet.ColumnHeader.Visible = False
            '열0 폭 0 설정
            sheet.Columns(0).Width = 0
            sheet.Columns(0).Visible = False
        Catch
        End Try

        '래스터(그리드라인) 숨기기
        Try
            sheet.HorizontalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
            sheet.VerticalGridLine = New FarPoint.Win.Spread.GridLine(FarPoint.Win.Spread.GridLineType.None)
        Catch
        End Try

        '전체학년 경계선 색상 (매우 연한 회색 - 흰색 배경과 구분되도록)
        Dim clrBorder As New FarPoint.Win.LineBorder(Color.FromArgb(233, 237, 243), 1)
        ' This local name hides the clrHeaderBg used by ApplyCleanStyle, so header rows here stay
        ' white.
        Dim clrHeaderBg As Color = Color.White
        Dim clrGradeHeaderBg As Color = Color.White ' 학년 구분선 시각화는 배경색 대신 하단 테두리로 처리
        Dim clrSelectBorder As New FarPoint.Win.LineBorder(Color.FromArgb(170, 185, 200), 2)

        '모든 셀 기본 스타일 적용
        For ri As Integer = 0 To sheet.RowCount - 1
            ' Unlike the single-grade pass, this covers every column and sets each cell's
            ' background to white.
            For ci As Integer = 0 To sheet.ColumnCount - 1
                Try
                    sheet.Cells(ri, ci).Font = fontData
                    sheet.Cells(ri, ci).HorizontalAlignment = CellHorizontalAlignment.Center
                    sheet.Cells(ri, ci).VerticalAlignment = CellVerticalAlignment.Center
                    sheet.Cells(ri, ci).BackColor = Color.White
                    sheet.Cells(ri, ci).Border = clrBorder
                Catch
                End Try
            Next
        Next

        '군헤더 행: 2,13,24 - 흰색 배경 + 볼드
        For Each r As Integer In {2, 13, 24}
            ' These are the group header rows at the start of each 11-row block.
            If r < sheet.RowCount Then
                For ci As Integer = 0 To sheet.ColumnCount - 1
                    Try
                        sheet.Cells(r, ci).BackColor = clrHeaderBg
                        sheet.Cells(r, ci).Font = fontDataBold
                        sheet.Cells(r, ci).Border = clrBorder
                    Catch
                    End Try
                Next
            End If
        Next

        '편성/합계 행: 5,10,... 열5부터 노란배경, 행 전체 볼드
        For Each r As Integer In {5, 10, 16, 21, 27, 32}
            ' These rows sit at offsets 3 and 8 in each block: 2+3=5 and 2+8=10, 13+3=16 and
            ' 13+8=21, 24+3=27 and 24+8=32. The whole row is bold, and only columns 5 and after
            ' get the edit colour.
            If r < sheet.RowCount Then
                For ci As Integer = 0 To sheet.ColumnCount - 1
                    Try
                        If ci >= 5 Then
                            sheet.Cells(r, ci).BackColor = clrEditBg
                        End If
                        sheet.Cells(r, ci).Font = fontDataBold
                    Catch
                    End Try
                Next
            End If
        Next

        '행 4,9,...: 흰색 배경 - 행 전체
        For Each r As Integer In {4, 9, 15, 20, 26, 31}
            ' These rows sit at offsets 2 and 7 in each block (4/9, 15/20, 26/31).
            If r < sheet.RowCount Then
                For ci As Integer = 0 To sheet.ColumnCount - 1
                    Try
                        sheet.Cells(r, ci).BackColor = clrGradeHeaderBg
                    Catch
                    End Try
                Next
            End If
        Next

        '행 3,8,14,...: 볼드
        For Each r As Integer In {3, 8, 14, 19, 25, 30}
            ' These rows sit at offsets 1 and 6 in each block (3/8, 14/19, 25/30).
            If r < sheet.RowCount Then
                For ci As Integer = 0 To sheet.ColumnCount - 1
                    Try
                        sheet.Cells(r, ci).Font = fontDataBold
                    Catch
                    End Try
                Next
            End If
        Next

        '37~38행: 흰색 배경 + 볼드
        Dim eMax As Integer = Math.Min(38, sheet.RowCount - 1)
        ' eMax is clipped to the last row. If the sheet has 37 rows or fewer, this loop does not
        ' run.
        For ri As Integer = 37 To eMax
            For ci As Integer = 0 To sheet.ColumnCount - 1
                Try
                    sheet.Cells(ri, ci).BackColor = clrHeaderBg
                    sheet.Cells(ri, ci).Font = fontDataBold
                Catch
                End Try
            Next
        Next

        '본교기준 행(39행~): 연한 노란색 배경 + 볼드
        Dim CLR_ROW_YELLOW_LIGHT As Color = Color.FromArgb(255, 252, 235) '흰색→미세한 노란색
        ' From row 39 on, only rows whose column 4 contains "본교" are tinted and made bold. All
        ' other rows keep the white set above.
        Dim yMax As Integer = sheet.RowCount - 1
        For ri As Integer = 39 To yMax
            Try
                ' Each row has its own Try, so a failure on one row does not stop the scan of the
                ' rows after it.
                Dim headerVal = sheet.Cells(ri, 4).Value
                If headerVal IsNot Nothing AndAlso headerVal.ToString().Contains("본교") Then
                    For ci As Integer = 0 To sheet.ColumnCount - 1
                        Try
                            sheet.Cells(ri, ci).BackColor = CLR_ROW_YELLOW_LIGHT
                            sheet.Cells(ri, ci).Font = fontDataBold
                        Catch
                        End Try
                    Next
                End If
            Catch
            End Try
        Next

        ' Runs last so the hint cell's span, colour and alignment are not overwritten by the
        ' passes above.
        FitSemesterHintAll(sheet)
    End Sub

#End Region

#Region "[학기 배분 합산 셀: 더블클릭 입력 및 표 확장]"

    ''' <summary>
    ''' Scans rows in order, from column 6 to the last column, for the first cell that looks like
    ''' the semester-split hint. It spans that cell to the last column, sets word wrap, and replaces
    ''' the text with a fixed hint in blue, left-aligned, with a white border. Any exception leaves
    ''' the sheet as far as it got.
    ''' </summary>
    Private Sub FitSemesterHintAll(s As SheetView)
        Try
            Dim lastCol As Integer = s.ColumnCount - 1
            For ri As Integer = 0 To s.RowCount - 1
                For ci As Integer = 6 To lastCol
                    Dim txt As String = ""
                    Try
                        txt = CStr(If(s.Cells(ri, ci).Value, ""))
                    Catch
                    End Try
                    ' AndAlso binds tighter than OrElse. The test is therefore "더블클릭" alone, or
                    ' both "학기" and "시수". The replacement text contains "더블클릭", so a later call
                    ' finds the same cell again.
                    If txt.Contains("더블클릭") OrElse txt.Contains("학기") AndAlso txt.Contains("시수") Then
                        ' Example: with lastCol 17 and a match at column 10, spanCols is 8, which
                        ' covers columns 10 to 17.
                        Dim spanCols As Integer = lastCol - ci + 1
                        If spanCols < 1 Then spanCols = 1
                        Try
                            s.AddSpanCell(ri, ci, 1, spanCols)
                        Catch
                        End Try
                        Dim tc As New FarPoint.Win.Spread.CellType.TextCellType()
                        tc.WordWrap = True
                        Try
                            s.Cells(ri, ci).CellType = tc
                        Catch
                        End Try
                        Try
                            s.Cells(ri, ci).Value = "＊ 더블클릭으로 입력"
                            s.Cells(ri, ci).HorizontalAlignment = CellHorizontalAlignment.Left
                            s.Cells(ri, ci).VerticalAlignment = CellVerticalAlignment.Center
                            s.Cells(ri, ci).ForeColor = Color.FromArgb(44, 91, 133)
                            s.Cells(ri, ci).Border = New FarPoint.Win.LineBorder(Color.White, 1)
                        Catch
                        End Try
                        ' Only the first match on the sheet is formatted.
                        Exit Sub
                    End If
                Next
            Next
        Catch
        End Try
    End Sub

#End Region

#Region "[전체학년 편성 강조 헬퍼]"

    ''' <summary>
    ''' For each row, looks at columns 3–5 and stops at the first non-empty label that starts with a
    ''' known name. "편성시수" or "본교시수" makes columns 4 onward bold, and "기준시수" resets them to the
    ''' regular font. Rows with no such label are left as they are.
    ''' </summary>
    Private Sub Apply편성강조(sh As SheetView)
        If sh Is Nothing Then Exit Sub
        Try
            For ri As Integer = 0 To sh.RowCount - 1
                Dim kind As String = ""
                For ci As Integer = 3 To 5
                    Dim cellText As String = ""
                    Try
                        cellText = CStr(If(sh.Cells(ri, ci).Value, "")).Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "").Trim()
                    Catch
                    End Try
                    ' An empty cell does not end the search, so the next column is still checked.
                    If cellText = "" Then Continue For
                    If cellText.StartsWith("기준시수") Then
                        kind = "기준시수"
                        Exit For
                    End If
                    If cellText.StartsWith("편성시수") OrElse cellText.StartsWith("본교시수") Then
                        kind = "편성시수"
                        Exit For
                    End If
                Next

                Dim rowFont As Font = Nothing
                If kind = "편성시수" Then
                    rowFont = fontDataBold
                ElseIf kind = "기준시수" Then
                    rowFont = fontData
                End If
                If rowFont Is Nothing Then Continue For

                For ci As Integer = 4 To sh.ColumnCount - 1
                    Try
                        sh.Cells(ri, ci).Font = rowFont
                    Catch
                    End Try
                Next
            Next
        Catch
        End Try
    End Sub

#End Region

#Region "[전체학년 학년 구분선 배경색]"

    ''' <summary>
    ''' Finds rows whose column 4 reads "증감비율" or "본교기준", after removing spaces and line breaks.
    ''' Each such row gets thin grey left, top and right edges and a navy bottom edge, from column 1
    ''' to its last non-blank column. It then calls Apply편성강조 for row fonts.
    ''' </summary>
    Private Sub ApplyGradeDividersAll()
        If fpSpreadAll.Sheets.Count = 0 Then Exit Sub
        Dim sheet = fpSpreadAll.ActiveSheet

        '테두리: 좌/상/우 연한회색 (233, 237, 243), 하단 네이비(74, 96, 124)
        Dim clrNavy As Color = Color.FromArgb(74, 96, 124)
        Dim clrThin As New FarPoint.Win.ComplexBorderSide(Color.FromArgb(233, 237, 243), 1)
        Dim clrThick As New FarPoint.Win.ComplexBorderSide(clrNavy, 1)

        '증감비율, 본교기준 행에 테두리 적용
        For ri As Integer = 0 To sheet.RowCount - 1
            Dim targetName As String = ""
            Try
                targetName = CStr(If(sheet.Cells(ri, 4).Value, "")).Replace(vbCr, "").Replace(vbLf, "").Replace(" ", "").Trim()
            Catch
            End Try

            '실제 데이터 마지막 열 찾기 (역순 탐색하여 빈 열 건너뛰고 실제 데이터 열 찾기)
            Dim actualLastDataCol As Integer = 1
            ' Scans right to left for the last non-blank cell. Example: if column 15 is the last
            ' with text, columns 1 to 15 get borders. A row that is blank from column 1 on keeps
            ' the default of 1.
            For ci As Integer = sheet.ColumnCount - 1 To 1 Step -1
                Dim cellVal As Object = Nothing
                Try
                    cellVal = sheet.Cells(ri, ci).Value
                Catch
                End Try
                If cellVal IsNot Nothing AndAlso cellVal.ToString().Trim() <> "" Then
                    actualLastDataCol = ci
                    Exit For
                End If
            Next

            '증감비율과 본교기준은 실제 데이터 열까지만 테두리 적용
            If targetName = "증감비율" OrElse targetName = "본교기준" Then
                For ci As Integer = 1 To actualLastDataCol
                    Try
                        ' The sides are given as left, top, right and bottom, so only the bottom
                        ' edge is navy.
                        Dim bd = New FarPoint.Win.ComplexBorder(clrThin, clrThin, clrThin, clrThick)
                        sheet.Cells(ri, ci).Border = bd
                    Catch
                    End Try
                Next
            End If
        Next

        ' Runs after the borders, so only row fonts change here.
        Apply편성강조(sheet)
    End Sub

#End Region

#Region "[전체학년 데이터 로드]"

    '═══════════════════════════════════════════════════════════════════════════
    '전체 학년 시간배당 데이터 로드
    '═══════════════════════════════════════════════════════════════════════════
    Private Sub LoadAllGradeData(Optional ByVal resetToBase As Boolean = False)
        '템플릿 파일 직접 로드
        Dim allPath As String = IO.Path.Combine(basePath, "프로그램자료", "전학년시간배당학교자율.ss8")
        ' The template is read again on every load. If the file is missing or Open throws, the
        ' sheet keeps its current content, and the styling and fill steps below still run on it.
        If IO.File.Exists(allPath) Then
            Try
                fpSpreadAll.Open(allPath)
            Catch
            End Try
        End If

        ' Styling runs before the fill and the saved data, so their values land in cells that are
        ' already formatted.
        ApplyCleanStyleAll()
        FillGridAllGrades()

        '저장된 데이터 적용
        If Not resetToBase Then
            ' When resetToBase is True, saved data is skipped and the sheet shows the template
            ' plus FillGridAllGrades.
            Try
                ' A failure while applying saved data is reported to the user, and the sheet shows
                ' whatever was applied before the error.
                ApplyDbDataAll()
            Catch ex As Exception
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("저장된 시간배당 자료를 불러오는 중 오류가 발생했습니다." & vbCrLf &
                                    "화면의 값이 저장된 값과 다를 수 있습니다." & vbCrLf & ex.Message,
                                    "불러오기 오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
        ' Colours are applied after saved values so that they reflect the final contents.
        ApplyAllGradeColors()

        CalcSemesterSplit(False)

        '스타일 마무리
        표스타일마무리()

        'E2E 테스트 폴백
        Try
            ' Test hooks driven by environment variables. EASYEDU_TEST_HAKJA writes "+N" into
            ' column 17 of rows 17 and 28 and recalculates each row. For example, "7" becomes
            ' "+7", and non-numeric text becomes "+0" through Val. Any exception in these hooks is
            ' swallowed by the outer Try.
            Dim tv As String = Environment.GetEnvironmentVariable("EASYEDU_TEST_HAKJA")
            If Not String.IsNullOrEmpty(tv) AndAlso fpSpreadAll.Sheets.Count > 0 Then
                For Each ti As Integer In New Integer() {17, 28}
                    SetCellValue(fpSpreadAll.ActiveSheet, ti, 17, "+" & CInt(Val(tv)))
                    CalcSingleRow(fpSpreadAll, ti, 6, 17, 18)
                Next
                CalcSemesterSplit(False)
                학자검산모두(fpSpreadAll)
            End If
            ' EASYEDU_TEST_KIJUN writes a whole number into row 26, column 17, then recalculates
            ' row 28 and the semester split.
            Dim tk As String = Environment.GetEnvironmentVariable("EASYEDU_TEST_KIJUN")
            If Not String.IsNullOrEmpty(tk) AndAlso fpSpreadAll.Sheets.Count > 0 Then
                SetCellValue(fpSpreadAll.ActiveSheet, 26, 17, CStr(CInt(Val(tk))))
                CalcSingleRow(fpSpreadAll, 28, 6, 17, 18)
                CalcSemesterSplit(False)
                학자검산모두(fpSpreadAll)
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "[전체 학년모두 데이터 로드후 마무리]"

    '═══════════════════════════════════════════════════════════════════════════
    '이미 한번 불러온 후 전체학년모두 시트를 다시 그리는 라인들(품스타일, 열너비, 강조 등)
    '═══════════════════════════════════════════════════════════════════════════
    Private Sub 표스타일마무리()
        ' Runs passes in a fixed order: subject headers, empty-cell cleanup, row heights, blue
        ' label columns, column widths, divider borders and fonts, checks, locking and opening.
        ' ApplyGradeDividersAll runs after the blue pass, so on "증감비율" and "본교기준" rows it replaces
        ' the blue border in columns 1–3.
        If fpSpreadAll.Sheets.Count = 0 Then Exit Sub

        '과목헤더 스타일 적용
        StyleSubjectHeadersAll(fpSpreadAll.ActiveSheet)

        '빈 셀 테두리 제거
        CleanupEmptyCellsAll()

        '행 높이 초기화
        ApplyRowHeightsAll()

        '마지막 항목 행까지 B~D열 강조색상 적용 (전체학년)
        Try
            Dim fpSheet As FarPoint.Win.Spread.SheetView = fpSpreadAll.ActiveSheet

            ' nTargetRow ends as the last row carrying one of the five labels, because each match
            ' overwrites it. It stays -1 when there is none, and then the blue loop does not run.
            Dim nTargetRow As Integer = -1
            For r As Integer = 0 To fpSheet.RowCount - 1
                ' Only spaces are stripped here, so a label that contains a line break does not
                ' match.
                Dim itemName As String = If(fpSheet.Cells(r, 4).Value, "").ToString().Replace(" ", "").Trim()
                If itemName = "구분-과목" OrElse itemName = "기준시수" OrElse itemName = "편성시수" OrElse itemName = "증감시수" OrElse itemName = "증감비율" Then
                    nTargetRow = r
                End If
            Next

            '해당 행까지의 셀 스타일 선명한 파랑색변경
            Dim clrBorderDarkBlue As New FarPoint.Win.LineBorder(Color.FromArgb(86, 142, 198), 1)
            ' Columns 1–3 of every row from the top down to nTargetRow get a dark blue background,
            ' white bold text and a matching blue border. The column check only guards sheets
            ' narrower than four columns.
            For ri As Integer = 0 To nTargetRow
                For ci As Integer = 1 To 3 'B~D열 (열번호 1~3)
                    If ci <= fpSheet.ColumnCount - 1 Then
                        fpSheet.Cells(ri, ci).BackColor = Color.FromArgb(47, 111, 180) '짙은 파랑색
                        fpSheet.Cells(ri, ci).ForeColor = Color.White '폰트 흰색변경
                        fpSheet.Cells(ri, ci).Font = fontDataBold '굵은폰트
                        fpSheet.Cells(ri, ci).Border = clrBorderDarkBlue '경계선
                    End If
                Next
            Next

        Catch
        End Try

        '열 - 너비조정
        FitAllGridColumns()

        '증감비율, 본교기준 행 테두리 및 편성 강조
        ApplyGradeDividersAll()

        '학자검산 탭 모두
        학자검산모두(fpSpreadAll)

        '다른학년잠그기
        다른학년잠그기()

        '기준고정편성열기
        기준고정편성열기()
    End Sub

#End Region

End Class

End Namespace
