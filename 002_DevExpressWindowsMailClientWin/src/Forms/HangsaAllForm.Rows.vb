Imports System.IO
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class HangsaAllForm
    Inherits EduXtraForm

    ' ── 행 복사/붙여넣기 메뉴 ──
    Private addjMenu As ContextMenuStrip
    ''' <summary>[행복사]로 담아 둔 줄 번호. -1이면 담은 줄이 없다.</summary>
    Private addJIdx As Integer = -1

    Private Sub miCopyRow_Click(sender As Object, e As EventArgs)
        If SpreadGrid.Sheets.Count = 0 Then Return
        Dim r = SpreadGrid.ActiveSheet.ActiveRowIndex
        If r < 1 Then Return
        addJIdx = r
    End Sub

    ' 커서가 놓인 줄 아래에 빈 줄을 넣고 담아 둔 줄을 붙여 넣는다
    Private Sub miPasteInsertRow_Click(sender As Object, e As EventArgs)
        If SpreadGrid.Sheets.Count = 0 Then Return
        Dim sv As SheetView = SpreadGrid.ActiveSheet
        If addJIdx < 1 OrElse addJIdx >= sv.RowCount Then
            EduMsg.Show("먼저 [행복사]로 옮길 줄을 고르세요.", "행 붙여넣기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim at = Math.Max(1, sv.ActiveRowIndex)
        Dim newRow = at + 1
        sv.AddRows(newRow, 1)
        ' 새 줄이 담아 둔 줄 위에 들어가면 그 줄은 한 칸 아래로 밀린다.
        If addJIdx >= newRow Then addJIdx += 1
        For c As Integer = 0 To sv.ColumnCount - 1
            Try : sv.Cells(newRow, c).Value = sv.Cells(addJIdx, c).Value : Catch : End Try
        Next
        Try : sv.Rows(newRow).Height = 30 : Catch : End Try
        RenumberRows()
        sv.SetActiveCell(newRow, 1)
        _relLastBlock = Nothing
        isDirty = True
    End Sub

    ' 오른쪽 누름 → 그 칸으로 옮기고 행 메뉴를 띄운다
    Private Sub FP1_CellClick(sender As Object, e As CellClickEventArgs)
        If e.Button <> MouseButtons.Right OrElse e.Row < 1 OrElse addjMenu Is Nothing Then Return
        SpreadGrid.ActiveSheet.SetActiveCell(e.Row, e.Column)
        addjMenu.Show(SpreadGrid, SpreadGrid.PointToClient(Cursor.Position))
    End Sub

    ''' <summary>한글 변환에 넘기는 값 — 폼과 양식 번호.</summary>
    Friend NotInheritable Class HwpExportArgs
        Public Form As HangsaAllForm
        Public FallbackTag As String
    End Class

    ''' <summary>미리보기 창이 부르는 한글/워드 만들기.</summary>
    Friend NotInheritable Class HwpExportActions
        Public Context As HwpExportArgs
        Public OutputFolder As String
        Public SourceName As String
        Public SchoolFolder As String

        Private Function NewExporter() As HangsaAllHwpExporter
            Return New HangsaAllHwpExporter(OutputFolder, SourceName, SchoolFolder, Context.Form.SpreadGrid)
        End Function

        Friend Function ExportHwp(tag As String) As String
            NewExporter().Export(If(tag = "", Context.FallbackTag, tag))
            Return ""
        End Function

        ' 뷰어 없이 한글로 저장한 뒤 그 파일을 워드로 바꾼다
        Friend Function ExportDocx(tag As String) As String
            Return HwpToDocx.MakeThenConvert(
                Sub()
                    Dim ex = NewExporter()
                    ex.AutoTestMode = True
                    ex.Export(If(tag = "", Context.FallbackTag, tag))
                End Sub, Path.Combine(OutputFolder, "한글출력자료"))
        End Function
    End Class

    Partial Friend NotInheritable Class PopupTimerState
        ' 열린 팝업을 닫고 관련영역1 칸(2~5줄)의 값과 배경을 relhint.log 에 적는다
        Friend Sub WriteRelHintLog()
            LogTimer.Stop()
            LogTimer.Dispose()
            Try
                Host.Owner.Hide행사팝업()
                Dim sv As SheetView = Host.Owner.SpreadGrid.ActiveSheet
                Dim sb As New System.Text.StringBuilder()
                For row As Integer = 2 To 5
                    sb.AppendLine("r" & row & " 값=" & Host.Owner.SafeGetText(sv, row, COL_REL1) & " | 배경=" & sv.Cells(row, COL_REL1).BackColor.ToString())
                Next
                File.WriteAllText("relhint.log", sb.ToString(), New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End Sub
    End Class

End Class
End Namespace
