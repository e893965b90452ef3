' Checks a FarPoint Spread sheet for same-day schedule conflicts and collects them as 걸림 records.
' 검사 groups rows by parsed date. It splits each day into rows whose subject is "행사일" and other
' rows with a start period of at least 1. It then reports extra "행사일" rows, period rows on a "행사일"
' day, and pairwise period overlaps. 표시 paints the reported rows and can move focus to the first
' one, and 안내문 turns the same list into message text. Exceptions in 검사 and 표시 are swallowed, so a
' partial list may come back.
Imports System.Drawing
Imports System.Collections.Generic
Imports System.Linq
Imports FarPoint.Win.Spread

Namespace Modules.Hangsa
''' <summary>
''' 행사 스프레드 안에서 "같은 날 겹침" 점검.
'''  - 같은 날 2개 이상의 행사가 시간이 겹치면 경고
'''  - 같은 날 "행사일" 행이 여럿이거나, 행사일 날에 교시가 있는 행이 있으면 경고
''' </summary>
Public Module DupCheck
    ''' <summary>
    ''' 줄 is the 0-based sheet row used directly with sh.Cells, and 칸 is the column where 표시 puts
    ''' the active cell.
    ''' </summary>
    Public Class 걸림
        Public Property 줄 As Integer
        Public Property 칸 As Integer          ' 표시할 칸
        Public Property 설명 As String
    End Class

    ''' <summary>
    ''' colDate/colStart/colEnd/colSubject : 열 인덱스.
    ''' firstRow : 첫 데이터 행(헤더 줄 제외).
    ''' </summary>
    Public Function 검사(sh As SheetView, colDate As Integer, colName As Integer,
                        colStart As Integer, colEnd As Integer, colSubject As Integer,
                        Optional firstRow As Integer = 1) As List(Of 걸림)
        Dim res As New List(Of 걸림)
        If sh Is Nothing Then Return res
        Try
            ' 날짜별 행
            Dim dict As New Dictionary(Of String, List(Of Object()))
            For r As Integer = firstRow To sh.RowCount - 1
                Dim ds As String = 값(sh, r, colDate)
                Dim nm As String = 값(sh, r, colName)
                ' Rows without a date or a name take no part in any check.
                If ds = "" OrElse nm = "" Then Continue For
                Dim dt As Date
                ' Dots and slashes become dashes so "2024.03.05" and "2024/03/05" parse under the
                ' current culture; unparsable dates skip the row.
                If Not Date.TryParse(ds.Replace(".", "-").Replace("/", "-"), dt) Then Continue For
                ' Keying by a fixed format groups different text spellings of the same day.
                Dim key As String = dt.ToString("yyyy-MM-dd")
                ' Unparsable period text gives 0.
                Dim st As Integer = 교시(값(sh, r, colStart))
                Dim en As Integer = 교시(값(sh, r, colEnd))
                If en < st Then en = st
                Dim subj As String = 값(sh, r, colSubject)
                If Not dict.ContainsKey(key) Then dict(key) = New List(Of Object())
                ' The array layout is row, name, start, end, subject, and the index lookups below
                ' depend on it.
                dict(key).Add(New Object() {r, nm, st, en, subj})
            Next

            For Each kv In dict
                Dim 표제 As String = Date.Parse(kv.Key).ToString("M월 d일")
                Dim L = kv.Value
                Dim allow = L.Where(Function(x) x(4).ToString().Trim() = "행사일").ToList()   ' 허용
                ' Non-"행사일" rows with start 0 land in neither list and never conflict.
                Dim norm = L.Where(Function(x) x(4).ToString().Trim() <> "행사일" AndAlso CInt(x(2)) >= 1).ToList() ' 수업
                ' 행사일인데 겹침
                If allow.Count > 1 Then
                    ' The first "행사일" row is the reference, and each later one is reported once,
                    ' so 3 such rows give 2 entries.
                    For i As Integer = 1 To allow.Count - 1
                        res.Add(New 걸림 With {.줄 = CInt(allow(i)(0)), .칸 = colSubject,
                                              .설명 = 표제 & " : 행사일이 " & allow.Count & "개입니다 — " &
                                                     "[" & allow(0)(1).ToString() & "] 과 [" & allow(i)(1).ToString() & "]"})
                    Next
                End If
                ' 행사일 날에 수업(교시 있는 행)이 있으면 경고 — 행사일 날은 수업 없음
                If allow.Count > 0 AndAlso norm.Count > 0 Then
                    ' Every period row on a "행사일" day is flagged at the start column.
                    For Each n In norm
                        res.Add(New 걸림 With {.줄 = CInt(n(0)), .칸 = colStart,
                                              .설명 = 표제 & " : 이 날은 행사일 [" & allow(0)(1).ToString() &
                                                     "] 이라 수업이 없습니다 — [" & n(1).ToString() & "] " &
                                                     n(2).ToString() & "~" & n(3).ToString() & "교시는 넣을 수 없습니다"})
                    Next
                End If
                ' 행사끼리 시간 겹침 (쌍 비교)
                For i As Integer = 0 To norm.Count - 2
                    For j As Integer = i + 1 To norm.Count - 1
                        Dim s1 As Integer = CInt(norm(i)(2)), e1 As Integer = CInt(norm(i)(3))
                        Dim s2 As Integer = CInt(norm(j)(2)), e2 As Integer = CInt(norm(j)(3))
                        ' Each pair is visited once with i<j, and the entry goes on the later row;
                        ' 2~4 with 3~5 shares 3~4, reported as "3~4교시", while 2~2 with 2~3 gives
                        ' "2교시".
                        If s1 <= e2 AndAlso s2 <= e1 Then
                            Dim ov1 As Integer = Math.Max(s1, s2), ov2 As Integer = Math.Min(e1, e2)
                            res.Add(New 걸림 With {.줄 = CInt(norm(j)(0)), .칸 = colStart,
                                                  .설명 = 표제 & " " & ov1 & If(ov2 > ov1, "~" & ov2, "") & "교시 : " &
                                                         "[" & norm(i)(1).ToString() & "] 과 [" & norm(j)(1).ToString() & "] 가 겹칩니다"})
                        End If
                    Next
                Next
            Next
        Catch
        End Try
        Return res
    End Function

    ''' <summary>붉은 칸 표시 + 그 칸으로 이동(포커스). fp=FpSpread.</summary>
    Public Sub 표시(fp As FpSpread, list As List(Of 걸림), colFrom As Integer, colTo As Integer,
                  Optional 이동 As Boolean = True)
        Try
            ' Nothing is painted or focused for an empty or null list.
            If fp Is Nothing OrElse list Is Nothing OrElse list.Count = 0 Then Return
            Dim sh = fp.ActiveSheet
            Dim bad As Color = Color.FromArgb(255, 228, 228)
            For Each c In list
                ' Out-of-range rows are skipped, and the column span is clipped to the sheet
                ' width.
                If c.줄 < 0 OrElse c.줄 >= sh.RowCount Then Continue For
                For k As Integer = colFrom To Math.Min(colTo, sh.ColumnCount - 1)
                    ' A per-cell catch keeps one failing cell from stopping the rest.
                    Try : sh.Cells(c.줄, k).BackColor = bad : Catch : End Try
                Next
            Next
            ' With 이동 False, the cells are only colored.
            If Not 이동 Then Return
            Dim first = list(0)
            Try
                ' The active cell goes to the first entry's 칸, clamped to 0, and the selection
                ' covers columns 0 through colTo of that row.
                sh.SetActiveCell(first.줄, Math.Max(0, first.칸))
                sh.ClearSelection()
                sh.AddSelection(first.줄, 0, 1, Math.Min(colTo + 1, sh.ColumnCount))
                fp.ShowActiveCell(VerticalPosition.Center, HorizontalPosition.Left)
            Catch
            End Try
            Try : fp.Focus() : Catch : End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Lists at most 12 entries and then a count of the rest, so 15 entries give 12 lines plus "… 외
    ''' 3건"; row numbers are the 0-based 줄 values.
    ''' </summary>
    Public Function 안내문(list As List(Of 걸림)) As String
        Dim sb As New System.Text.StringBuilder()
        sb.AppendLine("같은 날 겹친 행사가 있습니다 — 겹친 줄을 표시해 두었습니다.")
        sb.AppendLine()
        Dim c As Integer = 0
        For Each g In list
            c += 1
            ' The cap triggers on the 13th item, so exactly 12 entries get no suffix.
            If c > 12 Then sb.AppendLine("  … 외 " & (list.Count - 12) & "건") : Exit For
            sb.AppendLine("  " & g.줄 & "줄 · " & g.설명)
        Next
        Return sb.ToString()
    End Function

    Private Function 값(sh As SheetView, r As Integer, c As Integer) As String
        Try
            ' An invalid column, a null value or any exception gives "".
            If c < 0 OrElse c >= sh.ColumnCount Then Return ""
            Return If(sh.Cells(r, c).Value, "").ToString().Trim()
        Catch : Return "" : End Try
    End Function

    Private Function 교시(t As String) As Integer
        Dim v As Integer = 0
        ' Strips "교시" before parsing, so "3교시" gives 3, while "3-4" or blank text gives 0.
        Integer.TryParse(If(t, "").Replace("교시", "").Trim(), v)
        Return v
    End Function
End Module
End Namespace
