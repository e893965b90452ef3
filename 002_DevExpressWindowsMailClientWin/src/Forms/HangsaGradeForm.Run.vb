Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    ' ── 하단 버튼 → 실제 일 ──
    Private Sub RunPromptSaveAndClose()
        PromptSaveAndClose()
    End Sub

    Private Sub RunSaveData()
        SaveData()
    End Sub

    Private Sub RunShareHangsaLive()
        OnShareHangsaLive()
    End Sub

    Private Sub RunRestoreFromBackup()
        RestoreFromBackup()
    End Sub

    Private Sub RunAddRow()
        AddRow()
    End Sub

    Private Sub RunDeleteRow()
        DeleteRow()
    End Sub

    Private Sub RunRowCopyClick()
        RowCopyClick()
    End Sub

    Private Sub RunRowPasteClick()
        RowPasteClick()
    End Sub

    Private Sub RunMoveRows()
        MoveRows(-1)
    End Sub

    ' 웹 저장은 SaveJob 이 맡는다 (저장 뒤 바닥글에 결과를 적는다)
    Private Sub RunWebSave(hak As Integer, dt As System.Data.DataTable)
        Dim job As New SaveJob(Nothing) With {._gradeYear = hak, ._eventTable = dt, ._ownerForm = Me}
        job.RunWebSave()
    End Sub

    ' 날짜 칸 두 번 누름 → 그 줄의 관련영역1 칸으로 가서 관련영역 고르기 팝업을 연다
    Private Sub OpenRelatedAreaForRow(row As Integer)
        If Grid.Sheets.Count = 0 Then Return
        Dim sv As SheetView = Grid.ActiveSheet
        If row < 1 OrElse row >= sv.RowCount Then Return
        sv.SetActiveCell(row, COL_REL1)
        Show행사팝업(row, COL_REL1)
    End Sub

    ' 팝업으로 칸을 고치기 전 모습을 되살리기 사진으로 남긴다
    Private Sub app실행취소(sv As SheetView)
        If sv Is Nothing Then Return
        TakeSnapshot()
    End Sub

    ' EASYEDU_HWPPOP 로 받은 문서 코드를 출력 창으로 연다
    Private Function 학사(문서코드 As String) As Task
        OutputHubForm.문서로열기(Me, 문서코드, "", thak, 0, "", "")
        Return Task.CompletedTask
    End Function

End Class
End Namespace
