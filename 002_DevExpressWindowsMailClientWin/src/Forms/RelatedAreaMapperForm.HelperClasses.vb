Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class RelatedAreaMapperForm

    ' 창이 뜬 뒤 뒤에서 자료를 데운다(차시 펴기·통합 자료 캐시). 다 데우면 화면 스레드에서 표를 채운다.
    Private Sub LoadInitialData(t As Integer, ty As String, hakki As String, subjCode As String)
        ' The two warm-up calls run first and their return values are not used; any failure is
        ' swallowed so the grid reload below is still queued.
        Try
            CurriculumSeedBuilder.GetCurri2ChasiRows(t, hakki, subjCode, ty)
            RelatedAreaService.GetAllCurriculumUnified(t, hakki, subjCode, ty)
        Catch
        End Try
        Try
            ' BeginInvoke queues ReloadDataDeferred on the form's UI thread. The IsDisposed check
            ' skips this when the form closed first, and the Catch covers a form that is disposed
            ' between the check and the call.
            If Not IsDisposed Then BeginInvoke(New MethodInvoker(AddressOf ReloadDataDeferred))
        Catch
        End Try
    End Sub

    ' 추천표 정렬의 마지막 열쇠 — 같은 영역·학기·날짜·교과 안에서는 차시 물리행(순번정렬) 순
    Private Function _chuView_키셀(rw As DataRow) As Integer
        ' A table without the 순번정렬 column, or a null value in it, gives the sort key 0.
        If rw.Table.Columns.Contains("순번정렬") AndAlso rw("순번정렬") IsNot DBNull.Value Then Return Convert.ToInt32(rw("순번정렬"))
        Return 0
    End Function

    ''' <summary>자동배정 미리보기의 영역별 수 (추가·제거·둘의 합)</summary>
    Friend NotInheritable Class AreaCountContext
        Public AutoResult As RelatedAreaService.AutoAddResult
        Public ExistingCounter As NumberMapper(Of String, Integer)
        Public RemovedCounter As NumberMapper(Of String, Integer)
        Public CombinedCounter As Func(Of String, Integer)
        ''' <summary>
        ''' Only AutoResult is copied from the template; the three counter fields start as Nothing.
        ''' </summary>
        Public Sub New(arg As AreaCountContext)
            If arg IsNot Nothing Then AutoResult = arg.AutoResult
        End Sub
        Friend Function CountByArea(area As String) As Integer
            Dim n As Integer = 0
            ' TryGetValue returns False for an area missing from ByArea, which yields 0.
            ' AutoResult must be set before this runs.
            Return If(AutoResult.ByArea.TryGetValue(area, n), n, 0)
        End Function
        Friend Function CountRemovedByArea(area As String) As Integer
            Dim n As Integer = 0
            Return If(AutoResult.ByAreaRemoved.TryGetValue(area, n), n, 0)
        End Function
        Friend Function TotalCountByArea(area As String) As Integer
            ' For example, 3 additions and 2 removals for one area give 5.
            Return CountByArea(area) + CountRemovedByArea(area)
        End Function
    End Class

    ''' <summary>미설정 정리 — 바꿀 이름·새 영역을 받아 (백업 뒤) 적용한다.</summary>
    Friend NotInheritable Class UnsetFixBackup
        Public OwnerForm As RelatedAreaMapperForm
        Public UnsetFixMap As Dictionary(Of String, String)
        Public UnsetFixList As List(Of String)
        Public BackupResult As String
        Friend Sub RunBackup(cx As EduBusy.Ctx)
            ' Runs the owner form's core routine with the third argument False and keeps its
            ' string result in BackupResult.
            BackupResult = OwnerForm.ApplyUnsetFixCore(UnsetFixMap, UnsetFixList, False, cx)
        End Sub
    End Class

    ''' <summary>서비스의 단계 알림을 진행창으로 (진행창이 없으면 버린다)</summary>
    Friend NotInheritable Class StepReporter
        Public Reporter As EduBusy.Ctx
        Friend Sub ReportStep(text As String)
            ' Step is passed 0, 0 for its two numbers; with no context the text is dropped.
            If Reporter IsNot Nothing Then Reporter.Step(text, 0, 0)
        End Sub
    End Class

    ''' <summary>수동 일괄 추가 — 차시(출처, id)와 교과(교육과정2 물리행) 항목을 한 영역에 저장</summary>
    Friend NotInheritable Class BatchAddState
        Public OwnerForm As RelatedAreaMapperForm
        Public AreaName As String
        Public PairItems As List(Of Tuple(Of String, Integer))
        Public Curri2Items As List(Of CurriculumSeedBuilder.Curri2AreaEdit)
        Public Sub New(arg As BatchAddState)
            ' Copies all four fields from the template; a Nothing argument leaves them all
            ' Nothing.
            If arg IsNot Nothing Then OwnerForm = arg.OwnerForm : AreaName = arg.AreaName : PairItems = arg.PairItems : Curri2Items = arg.Curri2Items
        End Sub
        Friend Sub RunSave(cx As EduBusy.Ctx)
            ' The reported count is the sum of both lists, so 4 lesson pairs and 2 curriculum
            ' edits report 6. Both lists must be non-Nothing.
            cx.Step("'" & AreaName & "'에 " & (PairItems.Count + Curri2Items.Count) & "건을 넣고 있습니다…", 0, 0)
            ' Each store is skipped when its list is empty, so an empty batch only reports the
            ' step.
            If PairItems.Count > 0 Then RelatedAreaService.ApplyAreaToRowsUnified(PairItems, AreaName)
            If Curri2Items.Count > 0 Then CurriculumSeedBuilder.SyncRelatedAreasToCurri2(OwnerForm.tyear, Curri2Items)
        End Sub
    End Class

    ''' <summary>자동추가조정 — 미리보기 계산과 미리보기 창이 뜰 때 진행창 닫기</summary>
    Friend NotInheritable Class AutoAddPreviewWorker
        Public OwnerForm As RelatedAreaMapperForm
        Public Topic As String          ' 학기 필터 ("전체"/"1학기"/"2학기")
        Public SubjectName As String    ' 교과코드 필터 ("" = 전과목)
        Public FilterKey As String      ' 한 영역만 조정할 때 그 영역
        Public SelectedAreas As List(Of String)
        Public Result As RelatedAreaService.AutoAddResult
        Public Dialog As Form
        Friend Sub RunPreview(cx As EduBusy.Ctx)
            ' cx.Step is handed over as the progress callback, so the service's step messages
            ' reach the busy context. The result is kept in Result for the preview.
            Result = RelatedAreaService.AutoAddByTopic(OwnerForm.thak, Topic, SubjectName, OwnerForm.tyear, True, FilterKey,
                                                       AddressOf cx.Step, SelectedAreas)
        End Sub
        Friend Sub OnCloseClick(sender As Object, e As EventArgs)
            ' Closes the sticky busy dialog held in Dialog.
            EduBusy.CloseSticky(Dialog)
        End Sub
    End Class

    ''' <summary>미리보기에서 체크한 항목 적용</summary>
    Friend NotInheritable Class ApplyPendingWorker
        Public Parent As AutoAddPreviewWorker
        Public PendingList As List(Of RelatedAreaService.PendingItem)
        Public PendingCount As Integer
        Public AppliedCount As Integer
        Friend Sub RunApply(cx As EduBusy.Ctx)
            ' The message adds the backup note only when PendingCount is positive.
            cx.Step(If(PendingCount > 0, "배정 내용을 저장하고 있습니다… (지우기 전 자동 백업)", "배정 내용을 저장하고 있습니다…"), 0, 0)
            ' The count the service returns is stored in AppliedCount.
            AppliedCount = RelatedAreaService.ApplyPending(Parent.OwnerForm.thak, Parent.OwnerForm.tyear, PendingList)
        End Sub
    End Class

    ''' <summary>검증용 — 영역 선택창이 뜨면 화면을 찍고 표 내용을 적은 뒤 취소로 닫는다.</summary>
    Friend NotInheritable Class AutoAddDialogCloser
        Public OwnerForm As RelatedAreaMapperForm
        Public ScreenshotPath As String
        Public Summary As String
        Public Timer As System.Windows.Forms.Timer
        Public Sub New(arg As AutoAddDialogCloser)
            ' Timer is not copied and must be assigned separately before OnTick runs, because
            ' OnTick stops it.
            If arg IsNot Nothing Then OwnerForm = arg.OwnerForm : ScreenshotPath = arg.ScreenshotPath : Summary = arg.Summary
        End Sub
        Friend Sub OnTick(sender As Object, e As EventArgs)
            Dim dlg As Form = Nothing
            ' Scans every open form for a modal form, other than the owner, whose caption matches.
            ' If several match, the last one found is used.
            For Each f As Form In Application.OpenForms
                If f IsNot OwnerForm AndAlso f.Modal AndAlso f.Text = "관련영역 자동추가조정" Then dlg = f
            Next
            ' Returns while the dialog is not open yet, so the timer keeps polling on later ticks.
            If dlg Is Nothing Then Return
            ' The timer is stopped before the capture, so this dialog is handled only once.
            Timer.Stop()
            If Not String.IsNullOrEmpty(ScreenshotPath) Then EduCurriculumEditForm.EtcCapture(dlg, ScreenshotPath)
            Dim g = dlg.Controls.OfType(Of DataGridView)().FirstOrDefault()
            Dim lines As New List(Of String)
            If g IsNot Nothing Then
                For Each r As DataGridViewRow In g.Rows
                    ' Each row becomes the values of its cells after the first, joined by " | ";
                    ' Convert.ToString turns Nothing into "".
                    lines.Add(String.Join(" | ", r.Cells.Cast(Of DataGridViewCell)().Skip(1).Select(Function(c) Convert.ToString(c.Value))))
                Next
            End If
            ' For example, two rows give "2줄: a | b / c | d", and no rows give just "0줄".
            Summary = lines.Count & "줄" & If(lines.Count > 0, ": " & String.Join(" / ", lines), "")
            ' Setting DialogResult on a modal form closes it as cancelled.
            dlg.DialogResult = DialogResult.Cancel
        End Sub
    End Class

    ''' <summary>영역별 차이(편성 − 기준) 목록</summary>
    Friend NotInheritable Class AreaDiffState
        Public Weights As List(Of Integer)
        Public Sub New(arg As AreaDiffState)
            ' Only the Weights list reference is copied; the list itself is shared with the
            ' template.
            If arg IsNot Nothing Then Weights = arg.Weights
        End Sub
    End Class

    ''' <summary>자동추가조정 영역 고르기 창 — 머리 그리기, 차이 칸 색, 체크 요약</summary>
    Friend NotInheritable Class AdjustPanelHandlers
        Public Weights As AreaDiffState
        Public Panel As Panel
        Public Subtitle As String
        Public Grid As DataGridView
        Public SummaryLabel As Label
        Public OnChanged As VoidAction
        Public SetChecked As ValueAction(Of Boolean)
        Public Sub New(arg As AdjustPanelHandlers)
            ' Only Weights, Panel and Subtitle are copied. Grid, SummaryLabel, OnChanged and
            ' SetChecked must be set afterwards.
            If arg IsNot Nothing Then Weights = arg.Weights : Panel = arg.Panel : Subtitle = arg.Subtitle
        End Sub
        Friend Sub PaintHeader(sender As Object, e As PaintEventArgs)
            Dim area As Rectangle = Panel.ClientRectangle
            ' Returns before building the gradient brush when the panel has no width or height.
            If area.Width <= 0 OrElse area.Height <= 0 Then Return
            Using br As New System.Drawing.Drawing2D.LinearGradientBrush(area, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(br, area)
            End Using
            Using tf As New Font("맑은 고딕", 13.5F, FontStyle.Bold), sf As New Font("맑은 고딕", 9.5F), sb As New SolidBrush(Color.FromArgb(214, 236, 252))
                e.Graphics.DrawString("어디를 조정할까요?", tf, Brushes.White, 20.0F, 8.0F)
                e.Graphics.DrawString(Subtitle, sf, sb, 22.0F, 40.0F)
            End Using
        End Sub
        ' 차이·할 일 칸: 넘치면(제거) 빨강, 모자라면(추가) 파랑
        Friend Sub FormatCell(sender As Object, e As DataGridViewCellFormattingEventArgs)
            ' Header cells (index -1) and rows past the end of the Weights list keep their default
            ' style.
            If e.RowIndex < 0 OrElse e.RowIndex >= Weights.Weights.Count Then Return
            Dim name As String = Grid.Columns(e.ColumnIndex).Name
            If name <> "차이" AndAlso name <> "할일" Then Return
            ' A positive 차이 colours the cell red and any other value blue, so a difference of zero
            ' also shows as blue.
            e.CellStyle.ForeColor = If(CInt(Grid.Rows(e.RowIndex).Cells("차이").Value) > 0, Color.FromArgb(214, 48, 49), Color.FromArgb(0, 92, 197))
        End Sub
        ' 체크 칸은 누르는 즉시 값이 들어가게 한다
        Friend Sub OnDirtyCheck(sender As Object, e As EventArgs)
            ' Commits the pending checkbox edit at once, so the chk value is already stored when
            ' the summary reads it.
            If Grid.IsCurrentCellDirty Then Grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
        End Sub
        ' 체크한 영역 수와 조정할 차시 수(|차이|의 합)
        Friend Sub UpdateSummary()
            Dim n As Integer = 0, lessons As Integer = 0
            For i As Integer = 0 To Grid.Rows.Count - 1
                ' An empty chk cell counts as unchecked.
                If Not CBool(If(Grid.Rows(i).Cells("chk").Value, False)) Then Continue For
                n += 1
                ' Lessons add up absolute differences, so checked rows with 차이 3 and -2 give 5.
                ' Rows past the Weights list add to the area count only.
                If i < Weights.Weights.Count Then lessons += Math.Abs(CInt(Grid.Rows(i).Cells("차이").Value))
            Next
            SummaryLabel.Text = n & "개 영역 (" & lessons & "차시) 조정"
        End Sub
        Friend Sub SetAllChecks(v As Boolean)
            ' Ending the edit and clearing the current cell first keeps an open checkbox edit from
            ' overwriting the new values.
            Try : Grid.EndEdit() : Catch : End Try
            Try : Grid.CurrentCell = Nothing : Catch : End Try
            For i As Integer = 0 To Grid.Rows.Count - 1
                Grid.Rows(i).Cells("chk").Value = v
            Next
            Try : Grid.Refresh() : Catch : End Try
            ' OnChanged runs once, after all rows are set, not once per row.
            OnChanged.Invoke()
        End Sub
        Friend Sub OnSelectAll(sender As Object, e As EventArgs)
            ' Goes through the SetChecked delegate that the caller assigns, rather than calling
            ' SetAllChecks directly.
            SetChecked.Invoke(True)
        End Sub
        Friend Sub OnDeselectAll(sender As Object, e As EventArgs)
            SetChecked.Invoke(False)
        End Sub
        Friend Sub OnCellClick(sender As Object, e As DataGridViewCellEventArgs)
            ' Every cell click refreshes through OnChanged, not only clicks on the chk column.
            OnChanged.Invoke()
        End Sub
    End Class

End Class
End Namespace
