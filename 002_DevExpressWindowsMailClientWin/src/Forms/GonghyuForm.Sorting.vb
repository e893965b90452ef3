' Sorts the rows of fpGonghyu's active sheet by the date in column 1 with a bubble sort. Each cell
' is read through SafeGet and parsed with TryParseDate. Dated rows rise in ascending order and
' undated rows sink below them. Row 0 is treated as a header, and only columns 1 to 4 move. A
' shared test routine fills a fresh form with shuffled dates, sorts them and prints whether each
' neighbouring pair is in order.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports System.Text.Json

Namespace Forms
    Partial Public Class GonghyuForm : Inherits EduXtraForm

        ' =====================================================================
        ' [테스트용] 날짜 정렬 시험
        ' 섞인 날짜 배열을 넣어보고, SortByDate가 정렬하는지 콘솔에 출력합니다.
        ' =====================================================================
        Public Shared Sub 정렬시험()
            Dim 화면 As New GonghyuForm()
            Dim 표 = 화면.fpGonghyu.ActiveSheet

            ' 화면 이벤트가 정렬 도중 끼어들지 못하게 잠시 막습니다.
            화면.suppressEvents = True

            ' 일부러 섞어놓은 날짜 배열
            Dim 섞인날짜() As String = {"2027.10.3", "2027.9.5", "2028.1.1", _
                                        "2027.3.1", "2027.12.25", "2027.5.5"}

            ' 줄 수 = 머리 1줄 + 데이터 줄 수 + 빈 줄 2줄
            표.RowCount = 1 + 섞인날짜.Length + 2
            ' Data starts at row 1 because the sort skips row 0. With six dates the sheet has 9
            ' rows, and rows 7 and 8 stay blank, so the sort must also keep blanks at the bottom.
            For 줄 As Integer = 0 To 섞인날짜.Length - 1
                표.Cells(1 + 줄, 1).Value = 섞인날짜(줄)   ' 날짜(1번 칸)
                표.Cells(1 + 줄, 3).Value = "시험" & (줄 + 1) ' 이벤명(3번 칸)
            Next

            Console.WriteLine("넣은 차례: " & String.Join(" | ", 섞인날짜))

            ' 날짜 정렬을 호출합니다.
            화면.SortByDate()

            ' 정렬된 결과를 글자로 모아 봅니다.
            Dim 정렬후 As New List(Of String)
            ' Blank cells are skipped, so only the six dates are checked.
            For row As Integer = 1 To 표.RowCount - 1
                Dim 값 = 화면.SafeGet(표, row, 1)
                If 값 <> "" Then 정렬후.Add(값)
            Next
            Console.WriteLine("정렬 뒤  : " & String.Join(" | ", 정렬후))

            ' 앞뒤 날짜의 차례가 맞는지 판단
            Dim 정상 As Boolean = True
            For row As Integer = 0 To 정렬후.Count - 2
                Dim 앞날짜 As Date, 뒷날짜 As Date
                ' Only pairs that both parse are compared, so an unparsable value never fails the
                ' check by itself.
                If 화면.TryParseDate(정렬후(row), 앞날짜) AndAlso 화면.TryParseDate(정렬후(row + 1), 뒷날짜) Then
                    If 앞날짜 > 뒷날짜 Then 정상 = False
                End If
            Next
            Console.WriteLine("판정: " & If(정상, "정렬 OK", "[X]정렬 어긋남"))

            화면.Dispose()
        End Sub

        Private Sub SortByDate()
            Dim sheet = fpGonghyu.ActiveSheet
            Dim lastRow = sheet.RowCount - 2
            ' With 9 rows there are 7 passes. Pass 1 makes 7 comparisons, rows 1-2 through 7-8,
            ' and each later pass makes one fewer because the latest date has already sunk to the
            ' end.
            For pass As Integer = 1 To lastRow
                Dim pairs = sheet.RowCount - 2 - (pass - 1)
                For i As Integer = 1 To pairs
                    Dim d1 = SafeGet(sheet, i, 1),
                        d2 = SafeGet(sheet, i + 1, 1)
                    Dim dt1 As DateTime, dt2 As DateTime
                    Dim parsed1 = TryParseDate(d1, dt1),
                        parsed2 = TryParseDate(d2, dt2)
                    Dim shouldSwap As Boolean = False
                    ' An undated row above a dated one swaps, so blanks drift below dates. Two
                    ' undated rows never swap.
                    If Not parsed1 AndAlso parsed2 Then
                        shouldSwap = True
                    ElseIf parsed1 AndAlso parsed2 Then
                        ' Dates are compared, not text. As strings, 2027.10.3 sorts before
                        ' 2027.9.5, but October 3 is later, so the rows swap. Equal dates stay
                        ' put.
                        If dt1 > dt2 Then shouldSwap = True
                    End If
                    If shouldSwap Then
                        ' Only columns 1 to 4 move. Column 0 keeps the row number, so numbering
                        ' stays 1, 2, 3... after the sort. Moved cells keep their original
                        ' values.
                        For col As Integer = 1 To 4
                            Dim tmp = sheet.Cells(i, col).Value
                            sheet.Cells(i, col).Value = sheet.Cells(i + 1, col).Value
                            sheet.Cells(i + 1, col).Value = tmp
                        Next
                    End If
                Next
            Next
            ' This runs after all swaps, so each row's weekday follows its final date.
            For i As Integer = 1 To sheet.RowCount - 1
                UpdateDayOfWeek(i)
            Next
        End Sub

        Private Sub RenumberRows()
            Dim sheet = fpGonghyu.ActiveSheet
            For i As Integer = 1 To sheet.RowCount - 1
                ' Row 1 shows 1, row 2 shows 2, and so on. The header row is untouched.
                sheet.Cells(i, 0).Value = i
            Next
        End Sub

        Private Sub EnsureMinRows()
            Dim sheet = fpGonghyu.ActiveSheet
            Dim minRows As Integer = 31
            ' A sheet already holding 31 or more rows is left exactly as it is.
            If sheet.RowCount >= minRows Then Return
            Dim oldCount = sheet.RowCount
            sheet.RowCount = minRows
            ' The loop starts at the old count, so existing rows keep their contents.
            For r As Integer = oldCount To minRows - 1
                sheet.Cells(r, 0).Value = r
                sheet.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                sheet.Cells(r, 2).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
        End Sub

        Private Function TryParseDate(ByVal dateStr As String, ByRef result As DateTime) As Boolean
            result = DateTime.MinValue
            If String.IsNullOrWhiteSpace(dateStr) Then Return False
            ' Hyphens and slashes become dots, so 2027-9-5, 2027/9/5 and 2027.9.5 all parse alike.
            ' Parts after the third are ignored.
            dateStr = dateStr.Trim().Replace("-", ".").Replace("/", ".")
            Dim parts = dateStr.Split("."c)
            If parts.Length < 3 Then Return False
            Dim y As Integer, m As Integer, d As Integer
            If Integer.TryParse(parts(0), y) AndAlso
               Integer.TryParse(parts(1), m) AndAlso
               Integer.TryParse(parts(2), d) Then
                ' Years outside 2000 to 2099 fail, so a two-digit year such as 27.9.5 is rejected.
                If y < 2000 OrElse y > 2099 Then Return False
                Try
                    ' An impossible date such as 2027.2.30 throws here. The catch returns False
                    ' and leaves result at MinValue.
                    result = New DateTime(y, m, d)
                    Return True
                Catch
                End Try
            End If
            Return False
        End Function

        Private Function GetDayName(ByVal dow As DayOfWeek) As String
            ' The enum runs from Sunday = 0 to Saturday = 6, matching the array order.
            Return ({"일", "월", "화", "수", "목", "금", "토"})(CInt(dow))
        End Function

        Private Function SafeGet(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer) As String
            Try
                ' A row or column past the sheet's end returns an empty string instead of
                ' throwing.
                If row >= s.RowCount OrElse col >= s.ColumnCount Then Return ""
                Dim v = s.Cells(row, col).Value
                If v Is Nothing Then Return ""
                ' DateTime values are written as yyyy.MM.dd, which TryParseDate can read. A Double
                ' value yields an empty string, so such a cell counts as undated.
                If TypeOf v Is DateTime Then Return CDate(v).ToString("yyyy.MM.dd")
                If TypeOf v Is Double Then Return ""
                Return v.ToString().Trim()
            Catch
                Return ""
            End Try
        End Function

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If disposing AndAlso (components IsNot Nothing) Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        End Sub

    End Class
End Namespace
