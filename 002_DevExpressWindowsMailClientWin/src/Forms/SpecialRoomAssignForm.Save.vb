Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class SpecialRoomAssignForm
        Inherits EduXtraForm

        ' [↺ 자료복구] 로 되돌릴, 마지막 저장 바로 앞의 서버 배정(이 창이 열린 동안).
        Private _저장전배정 As List(Of Dictionary(Of String, String))

        ''' <summary>칸 글에서 학반을 읽는다 — "3-1", "3학년-1반", "3-1 [음악,홍]" → "3-1", "3학년" → "3". 없으면 "".</summary>
        Private Function CellBan(sv As SheetView, r As Integer, c As Integer) As String
            ' Text from the first "[" onward is dropped before matching. For example, "3학년-1반
            ' [음악,홍]" becomes "3학년-1반", and the first pattern then finds 3 and 1 and returns
            ' "3-1".
            Dim t As String = If(sv.Cells(r, c).Text, "").Trim()
            Dim i As Integer = t.IndexOf("["c)
            If i >= 0 Then t = t.Substring(0, i).Trim()
            Dim m = System.Text.RegularExpressions.Regex.Match(t, "(\d+)\s*(?:학년)?\s*-\s*(\d+)")
            If m.Success Then Return m.Groups(1).Value & "-" & m.Groups(2).Value
            ' A grade with no class is recognised only when the whole remaining text is digits
            ' followed by 학년, such as "3학년", which returns "3".
            m = System.Text.RegularExpressions.Regex.Match(t, "^(\d+)\s*학년$")
            If m.Success Then Return m.Groups(1).Value
            Return ""
        End Function

        ''' <summary>
        ''' 이 특별실·요일·교시에 넣을 반을 고른다. 그 시각에 이미 다른 특별실에 간 반과 전담 수업이 있는 반은
        ''' 표시해 준다. 취소면 Nothing, [비우기]면 "".
        ''' </summary>
        Private Function 넣을반고르기(특별실 As String, 요일 As Integer, 교시 As Integer) As String
            Dim sh = fpAssign.ActiveSheet
            Dim col = 요일 + 2
            ' This collects every class already written in any room's row for this period and day.
            ' Locked plan cells count as well as direct entries, because CellBan reads any cell
            ' text.
            Dim 간반 As New HashSet(Of String)
            For r As Integer = 1 To sh.RowCount - 1
                If If(sh.Cells(r, 0).Text, "") <> 교시 & "교시" Then Continue For
                Dim b = CellBan(sh, r, col)
                If b <> "" Then 간반.Add(b)
            Next
            ' Classes are sorted numerically by grade and then by class number, so "3-10" comes
            ' after "3-2" rather than between "3-1" and "3-2".
            Dim 반들 = validBans.OrderBy(Function(x) CInt(Val(x.Split("-"c)(0)))).ThenBy(Function(x) CInt(Val(x.Split("-"c)(1)))).ToList()
            Using f As New DevExpress.XtraEditors.XtraForm()
                f.Text = 특별실 & " · " & "월화수목금".Substring(요일, 1) & "요일 " & 교시 & "교시"
                f.StartPosition = FormStartPosition.CenterParent
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False : f.MaximizeBox = False : f.ShowIcon = False : f.ShowInTaskbar = False
                f.ClientSize = New Size(360, 150)
                f.Font = New Font("맑은 고딕", 10)
                Dim lb As New Label() With {.Text = "넣을 학반 (예: 3-1, 3학년)", .Location = New Point(16, 14), .AutoSize = True}
                ' The DropDown style lets the user type a class that is not in the list, such as
                ' "3학년".
                Dim cb As New ComboBox() With {.Location = New Point(16, 42), .Width = 328, .DropDownStyle = ComboBoxStyle.DropDown}
                cb.Items.Add("(비우기)")
                For Each b In 반들
                    cb.Items.Add(If(간반.Contains(b), b & "  — 이미 특별실에 감", b))
                Next
                Dim ok As New Button() With {.Text = "넣기", .Location = New Point(176, 100), .Size = New Size(80, 32), .DialogResult = DialogResult.OK}
                Dim ca As New Button() With {.Text = "취소", .Location = New Point(264, 100), .Size = New Size(80, 32), .DialogResult = DialogResult.Cancel}
                f.AcceptButton = ok : f.CancelButton = ca
                f.Controls.AddRange(New Control() {lb, cb, ok, ca})
                ' Cancel and closing the dialog both return Nothing. This keeps them separate from
                ' "(비우기)", which returns "" to clear the cell.
                If f.ShowDialog(Me) <> DialogResult.OK Then Return Nothing
                Dim 고름 = If(cb.Text, "").Trim()
                If 고름 = "(비우기)" Then Return ""
                ' The "  — 이미 특별실에 감" marker is cut off, so a marked choice returns the plain
                ' class text.
                Dim i = 고름.IndexOf("  — ", StringComparison.Ordinal)
                If i > 0 Then 고름 = 고름.Substring(0, i)
                Return 고름
            End Using
        End Function

        ''' <summary>직접 배정(잠기지 않은 칸)을 이 학기 TB_TOTAL 로 통째로 저장한다. 결과 글을 돌려준다.</summary>
        Private Function SaveCore() As String
            ' Saving is possible only through the server. There is no database path here, and
            ' dirty stays set when this returns early.
            If Not EduApiClient.UseServerApi() Then Return "서버에 연결되어 있지 않아 저장하지 못했습니다."
            Dim sh = fpAssign.ActiveSheet
            Dim 행들 As New List(Of Dictionary(Of String, String))
            Dim 교시 As Integer = 0
            For r As Integer = 1 To sh.RowCount - 1
                Dim periodText = If(sh.Cells(r, 0).Text, "").Trim()
                ' The period value carries over from the last row that has a period label, so a
                ' row with a blank label uses the period above it. For example, "3교시" gives 3,
                ' which is stored below as time 2.
                If periodText <> "" Then 교시 = CInt(Val(periodText.Replace("교시", "")))
                Dim 방 = If(sh.Cells(r, 1).Text, "").Trim()
                If 교시 <= 0 OrElse 방 = "" Then Continue For
                For c As Integer = 2 To 6
                    ' Locked cells are skipped, so plan cells filled by FillPlanCell are never
                    ' saved. Day is the column minus 2, and time is the period minus 1, matching
                    ' the zero-based values FillPlanCell reads.
                    If sh.Cells(r, c).Locked Then Continue For
                    Dim v = If(sh.Cells(r, c).Text, "").Trim()
                    If v = "" Then Continue For
                    행들.Add(New Dictionary(Of String, String) From {
                        {"day", (c - 2).ToString()}, {"time", (교시 - 1).ToString()}, {"subject", v}, {"room", 방}})
                Next
            Next
            ' The existing assignments are read before clearing. They are needed both to restore
            ' the server if the write fails and to serve as the snapshot for btnUndo_Click.
            Dim 이전 = EduApiClient.TukTotalLoad(sido, schoolFull, hakki)
            Dim 비움 = EduApiClient.TukTotalClear(sido, schoolFull, hakki)
            ' If the clear is not confirmed, nothing is written and the screen stays unsaved.
            If Not 비움.HasValue OrElse Not 비움.Value Then Return "저장하지 못했습니다 — 서버가 기존 배정을 비우지 못했습니다."
            ' An empty grid skips the save call, so saving an empty grid only clears the semester.
            Dim n As Integer = If(행들.Count = 0, 0, EduApiClient.TukTotalSave(sido, schoolFull, hakki, 행들))
            If n < 0 Then
                ' 새 배정을 못 썼으면 비우기 전 것을 되돌려 놓는다.
                If 이전 IsNot Nothing AndAlso 이전.Count > 0 Then EduApiClient.TukTotalSave(sido, schoolFull, hakki, 이전)
                Return "저장하지 못했습니다 — 잠시 뒤 다시 눌러 주세요."
            End If
            ' The snapshot is replaced only when the earlier load returned a list. If that load
            ' gave Nothing, the older snapshot is kept.
            If 이전 IsNot Nothing Then _저장전배정 = 이전
            dirty = False
            Return String.Format("저장 완료 — {0} 직접배정 {1}건", hakki, 행들.Count)
        End Function

        Private Sub btnLoad_Click(sender As Object, e As EventArgs) Handles btnLoad.Click
            ' The discard question is asked only when there are unsaved changes. Otherwise the
            ' grid reloads at once.
            If dirty AndAlso EduMsg.Show(Me, "저장하지 않은 배정이 있습니다. 버리고 다시 조회할까요?", "특별실 배정", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            LoadAll()
        End Sub

        Private Sub btnCheck_Click(sender As Object, e As EventArgs) Handles btnCheck.Click
            Me.Cursor = Cursors.WaitCursor
            Try
                CheckConflicts()
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
            Me.Cursor = Cursors.WaitCursor
            Try
                lblStatus.Text = SaveCore()
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        ''' <summary>[↺ 자료복구] — 마지막 저장 앞의 배정으로 서버를 되돌린다. 저장한 적이 없으면 고친 것을 버리고 서버 것을 다시 읽는다.</summary>
        Private Sub btnUndo_Click(sender As Object, e As EventArgs) Handles btnUndo.Click
            ' Without a snapshot from a save made while this window is open, undo can only throw
            ' away unsaved edits by reloading.
            If _저장전배정 Is Nothing Then
                If Not dirty Then lblStatus.Text = "되돌릴 것이 없습니다." : Return
                If EduMsg.Show(Me, "저장하지 않은 변경을 버리고 서버의 배정으로 되돌릴까요?", "자료복구", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
                LoadAll()
                lblStatus.Text = "저장하지 않은 변경을 버렸습니다."
                Return
            End If
            If EduMsg.Show(Me, "마지막 저장 앞의 배정(" & _저장전배정.Count & "건)으로 되돌립니다. 계속할까요?", "자료복구", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            Me.Cursor = Cursors.WaitCursor
            Try
                Dim 비움 = EduApiClient.TukTotalClear(sido, schoolFull, hakki)
                ' The snapshot is written even if the clear failed. Both results are checked
                ' afterwards, and an empty snapshot leaves the semester cleared.
                Dim n As Integer = If(_저장전배정.Count = 0, 0, EduApiClient.TukTotalSave(sido, schoolFull, hakki, _저장전배정))
                If Not 비움.HasValue OrElse Not 비움.Value OrElse n < 0 Then
                    lblStatus.Text = "되돌리지 못했습니다 — 서버에 닿지 않았을 수 있습니다."
                    Return
                End If
                Dim 건수 = _저장전배정.Count
                ' The snapshot is dropped after a successful restore, so a second undo falls back
                ' to the reload path above.
                _저장전배정 = Nothing
                LoadAll()
                lblStatus.Text = "마지막 저장 앞의 배정 " & 건수 & "건으로 되돌렸습니다."
            Finally
                Me.Cursor = Cursors.Default
            End Try
        End Sub

        Private Sub SpecialRoomAssignForm_Resize(sender As Object, e As EventArgs) Handles Me.Resize
            ' Resizes during loading are skipped, as in fpAssign_SizeChanged. pnlDay is also
            ' repainted to match the new size.
            If isLoading Then Return
            FitDayColumns()
            If pnlDay IsNot Nothing Then pnlDay.Invalidate()
        End Sub

    End Class
End Namespace
