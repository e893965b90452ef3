' Wraps Spread cell access with 1-based row and column numbers. Each helper subtracts one and
' checks the result against RowCount and ColumnCount. When the position falls outside the sheet,
' GV returns an empty string and the setters do nothing, so callers can pass unchecked positions.
Imports FarPoint.Win.Spread
Namespace Utils
''' <summary>
''' [SpreadHelper] Spread 셀 다루기 공용 도우미 (행/열 인덱스 = 1부터)
''' </summary>
Public Module SpreadHelper
    ''' <summary>셀 값 가져오기 (없으면 빈 문자열)</summary>
    Public Function GV(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer) As String
        ' Example: row 1, col 1 reads Cells(0, 0), while row 0 or a row above RowCount returns an
        ' empty string.
        Dim r = row - 1, c = col - 1
        If r < 0 OrElse r >= s.RowCount OrElse c < 0 OrElse c >= s.ColumnCount Then Return ""
        Dim v = s.Cells(r, c).Value
        ' A value of any type comes back through ToString, so an empty cell and an out-of-range
        ' position look the same to the caller.
        Return If(v Is Nothing, "", v.ToString())
    End Function
    ''' <summary>셀 값 설정</summary>
    Public Sub SV(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer, ByVal value As String)
        Dim r = row - 1, c = col - 1
        If r < 0 OrElse r >= s.RowCount OrElse c < 0 OrElse c >= s.ColumnCount Then Return
        ' The string is assigned as given, with no parsing or conversion here.
        s.Cells(r, c).Value = value
    End Sub
    Public Sub SetCellForeColor(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer, ByVal c As Color)
        Dim r = row - 1, ci = col - 1
        If r < 0 OrElse r >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return
        s.Cells(r, ci).ForeColor = c
    End Sub
    Public Sub SetCellBackColor(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer, ByVal c As Color)
        Dim r = row - 1, ci = col - 1
        If r < 0 OrElse r >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return
        s.Cells(r, ci).BackColor = c
    End Sub
    Public Sub SetCellFont(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer, ByVal f As Font)
        Dim r = row - 1, ci = col - 1
        If r < 0 OrElse r >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return
        s.Cells(r, ci).Font = f
    End Sub
    Public Sub SetCellAlign(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer, ByVal align As FarPoint.Win.Spread.CellHorizontalAlignment)
        Dim r = row - 1, ci = col - 1
        If r < 0 OrElse r >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return
        s.Cells(r, ci).HorizontalAlignment = align
    End Sub
    Public Sub SetCellLocked(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal col As Integer, ByVal locked As Boolean)
        Dim r = row - 1, ci = col - 1
        If r < 0 OrElse r >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return
        s.Cells(r, ci).Locked = locked
    End Sub
    ''' <summary>
    ''' Only the row index is checked, because the height applies to the whole row rather than to
    ''' one cell.
    ''' </summary>
    Public Sub SetRowHeight(ByVal s As FarPoint.Win.Spread.SheetView, ByVal row As Integer, ByVal height As Single)
        Dim r = row - 1
        If r < 0 OrElse r >= s.RowCount Then Return
        s.Rows(r).Height = height
    End Sub
    ''' <summary>
    ''' Only the column index is checked, because the width applies to the whole column.
    ''' </summary>
    Public Sub SetColWidth(ByVal s As FarPoint.Win.Spread.SheetView, ByVal col As Integer, ByVal width As Single)
        Dim c = col - 1
        If c < 0 OrElse c >= s.ColumnCount Then Return
        s.Columns(c).Width = width
    End Sub
End Module
End Namespace
