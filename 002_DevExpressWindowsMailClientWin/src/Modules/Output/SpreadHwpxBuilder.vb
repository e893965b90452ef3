' Converts a FarPoint Spread sheet into a Hwpx문서 holding a title, a spacer and one table. It
' collects the visible columns and rows and trims blank rows at the end. It switches to A3 when
' there are many columns, then scales column widths from the sheet in proportion. It walks the
' cells while tracking merged ranges in a covered-cell set, and copies each cell's text, colour,
' boldness, size and alignment into one 칸줄 per text line.
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports FarPoint.Win.Spread

Namespace Modules.Output
Public Module SpreadHwpxBuilder
    ' A3 가로 용지 (HWPUNIT) — 보이는 열이 많을 때 씀.
    Private Const A3W As Integer = 119052
    Private Const A3H As Integer = 84188

    ' SpreadSheet 시트 → 내부 양식 모델(문서/표/줄/칸).
    ' - 열: GetColumnVisible · Columns(x).Width>1 인 것만 (폭1 숨김 열 제외)
    ' - 행: GetRowVisible 인 것만; 뒤꼬리 빈 행은 잘라냄.
    ' - 병합: GetSpanCell 로 병합 범위를 얻어 보이는 행/열 기준 ColSpan/RowSpan 부여.
    Public Function Build(sheet As FarPoint.Win.Spread.SheetView, 제목 As String, _
                          Optional 부제 As String = "", Optional 마지막행 As Integer = -1) As Hwpx문서
        ' The document is always landscape; a Nothing sheet returns it with no blocks.
        Dim outDoc As New Hwpx문서() With {.용지가로 = True}
        If sheet Is Nothing Then Return outDoc

        ' 보이는 열/행 목록
        Dim visCols As New List(Of Integer)()
        Dim visRows As New List(Of Integer)()
        For c As Integer = 0 To sheet.ColumnCount - 1
            Dim okCol As Boolean = True
            ' If reading visibility or width throws, the column is kept because okCol stays True.
            Try : okCol = sheet.GetColumnVisible(c) AndAlso sheet.Columns(c).Width > 1.0F : Catch : End Try
            If okCol Then visCols.Add(c)
        Next
        ' A negative 마지막행 means every row. Otherwise it is clamped, so RowCount = 50 and 마지막행 = 80
        ' give 49.
        Dim lastOrig As Integer = If(마지막행 >= 0, Math.Min(마지막행, sheet.RowCount - 1), sheet.RowCount - 1)
        For r As Integer = 0 To lastOrig
            Dim okRow As Boolean = True
            Try : okRow = sheet.GetRowVisible(r) : Catch : End Try
            If okRow Then visRows.Add(r)
        Next
        ' 뒤꼬리 빈 행 제거.
        Do While visRows.Count > 0
            ' Only the visible columns are checked, and only at the end of the list; blank rows in
            ' the middle stay.
            Dim lastR = visRows(visRows.Count - 1)
            Dim anyNonEmpty As Boolean = False
            For Each cIdx In visCols
                If (sheet.Cells(lastR, cIdx).Text & "").Trim() <> "" Then anyNonEmpty = True : Exit For
            Next
            If anyNonEmpty Then Exit Do
            visRows.RemoveAt(visRows.Count - 1)
        Loop
        ' Nothing visible returns before any title is added.
        If visCols.Count = 0 OrElse visRows.Count = 0 Then Return outDoc

        ' 보이는 열이 18열을 넘으면 A3 가로 용지로.
        If visCols.Count > 18 Then outDoc.용지폭 = A3W : outDoc.용지높이 = A3H

        ' 제목 + 부제(옵션)
        If 제목 <> "" Then outDoc.블록들.Add(New Hwpx문단() With {.Text = 제목, .SizePt = 16.0F, .Bold = True, .Align = "CENTER"})
        If 부제 <> "" Then outDoc.블록들.Add(New Hwpx문단() With {.Text = 부제, .SizePt = 10.0F, .Color = "#5a6b80", .Align = "CENTER"})
        ' A 4pt empty paragraph spaces the title from the table.
        outDoc.블록들.Add(New Hwpx문단() With {.Text = "", .SizePt = 4.0F})

        ' 열폭 — 스프레드 열폭 비율대로 나눔.
        Dim W As Integer = If(outDoc.용지폭 > 0, outDoc.용지폭 - 7936, 62000) ' 7936 = 좌-우 여백 합
        Dim totalSpreadW As Double = 0.0
        Dim srcColWidth As New List(Of Double)()
        For Each cIdx In visCols
            ' If reading a width fails, 24 is used for it.
            Dim srcW As Double = 24.0
            Try : srcW = sheet.Columns(cIdx).Width : Catch : End Try
            srcColWidth.Add(srcW)
            totalSpreadW += srcW
        Next
        Dim outTbl As New Hwpx표()
        Dim colW(visCols.Count - 1) As Integer
        For ci As Integer = 0 To visCols.Count - 1
            ' Widths are proportional, with 600 as a floor. Sheet widths 50 and 150 with W = 62000
            ' give 15500 and 46500.
            colW(ci) = Math.Max(600, CInt(W * srcColWidth(ci) / Math.Max(1.0, totalSpreadW)))
        Next
        outTbl.열폭 = colW

        ' 병합 처리 — 보이는 행/열 축에 대해 ColSpan/RowSpan 결정.
        Dim coveredKey As New HashSet(Of String)
        Dim visColSet As New HashSet(Of Integer)(visCols)
        Dim visRowSet As New HashSet(Of Integer)(visRows)

        For Each rIdx In visRows
            Dim hwpRow As New Hwpx표줄()
            For Each cIdx In visCols
                Dim cKey = CStr(rIdx) & "," & CStr(cIdx)
                If coveredKey.Contains(cKey) Then Continue For

                Dim colSpan = 1
                Dim rowSpan = 1
                Dim hideCell As Boolean = False
                Try
                    Dim sr = sheet.GetSpanCell(rIdx, cIdx)
                    If sr IsNot Nothing Then
                        ' The cell lies inside a merge whose anchor is elsewhere. A visible anchor
                        ' already covers it, but a hidden anchor leaves it as a blank 1×1 cell.
                        If sr.Row <> rIdx OrElse sr.Column <> cIdx Then
                            ' 병합 시작 셀이 보이면 이 칸은 덮인 칸으로 건너뜀; 아니면 빈 칸으로 둠.
                            If visRowSet.Contains(sr.Row) AndAlso visColSet.Contains(sr.Column) Then
                                coveredKey.Add(cKey) : Continue For
                            End If
                            hideCell = True
                        End If
                        If Not hideCell Then
                            ' 병합 시작 셀 — 가시 행/열 축에 한해 범위 계산.
                            Dim rc = Math.Max(1, sr.RowCount)
                            Dim cc = Math.Max(1, sr.ColumnCount)
                            ' Spans count only visible rows and columns. A merge over rows 3–6
                            ' with row 5 hidden gives rowSpan 3.
                            colSpan = 0 : rowSpan = 0
                            For rr2 As Integer = rIdx To rIdx + rc - 1
                                If visRowSet.Contains(rr2) Then rowSpan += 1
                            Next
                            For cc2 As Integer = cIdx To cIdx + cc - 1
                                If visColSet.Contains(cc2) Then colSpan += 1
                            Next
                            If colSpan < 1 Then colSpan = 1
                            If rowSpan < 1 Then rowSpan = 1
                            ' 병합에 덮인 칸 표시.
                            For rr2 As Integer = rIdx To rIdx + rc - 1
                                For cc2 As Integer = cIdx To cIdx + cc - 1
                                    If rr2 = rIdx AndAlso cc2 = cIdx Then Continue For
                                    coveredKey.Add(CStr(rr2) & "," & CStr(cc2))
                                Next
                            Next
                        End If
                    End If
                Catch : End Try

                Dim cell As New Hwpx표칸() With {.ColSpan = colSpan, .RowSpan = rowSpan}
                Dim t As String = ""
                If Not hideCell Then
                    Try : t = sheet.Cells(rIdx, cIdx).Text & "" : Catch : End Try
                End If
                ' 셀 출력 속성
                Dim fg As String = "#000000"
                Dim bold As Boolean = False
                Dim szPt As Single = 9.0F
                Try
                    Dim cell2 = sheet.Cells(rIdx, cIdx)
                    If Not cell2.ForeColor.IsEmpty AndAlso cell2.ForeColor.A > 0 Then fg = 색글(cell2.ForeColor)
                    If cell2.Font IsNot Nothing Then
                        bold = cell2.Font.Bold
                        ' Size is one point smaller and clamped: 11pt becomes 10, 16 becomes 13,
                        ' and 6 becomes 7.
                        szPt = Math.Max(7.0F, Math.Min(13.0F, cell2.Font.SizeInPoints - 1.0F))
                    End If
                    ' White or transparent backgrounds leave 배경 as "".
                    If Not cell2.BackColor.IsEmpty AndAlso cell2.BackColor.A > 0 AndAlso _
                       cell2.BackColor.ToArgb() <> System.Drawing.Color.White.ToArgb() Then _
                    cell.배경 = 색글(cell2.BackColor)
                    cell.가로정렬 = 정렬글(cell2.HorizontalAlignment)
                Catch : End Try

                ' 여러 줄 — 줄마다 칸줄 하나.
                Dim lines() As String = (If(t, "")).Replace(vbCrLf, vbLf).Split(CChar(vbLf))
                For Each ln In lines
                    cell.줄들.Add(New Hwpx칸줄() With {.Text = ln, .SizePt = szPt, .Bold = bold, .Color = fg})
                Next
                hwpRow.칸들.Add(cell)
            Next
            ' A row whose every cell is covered by a merge from above adds no 표줄.
            If hwpRow.칸들.Count > 0 Then outTbl.줄들.Add(hwpRow)
        Next
        outDoc.블록들.Add(CObj(outTbl))
        Return outDoc
    End Function

    ' System.Drawing.Color → HTML/HWPX 6자리 헥스.
    Private Function 색글(c As System.Drawing.Color) As String
        ' Alpha is dropped and the hex is lowercase; for example, R = 10, G = 200, B = 255 gives
        ' "#0ac8ff".
        Return "#" & c.R.ToString("x2") & c.G.ToString("x2") & c.B.ToString("x2")
    End Function

    Private Function 정렬글(a As FarPoint.Win.Spread.CellHorizontalAlignment) As String
        Select Case a
            Case FarPoint.Win.Spread.CellHorizontalAlignment.Left : Return "LEFT"
            Case FarPoint.Win.Spread.CellHorizontalAlignment.Right : Return "RIGHT"
            ' Every alignment other than Left and Right, including General, maps to CENTER.
            Case Else : Return "CENTER"
        End Select
    End Function
End Module
End Namespace
