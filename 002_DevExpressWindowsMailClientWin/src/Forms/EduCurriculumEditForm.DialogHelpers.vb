' Small helper classes for the curriculum edit form: each one holds the controls, data and owner
' form for one dialog or one background job. Dialog event handlers call into them to fill sheet
' cells, filter lists, paint headers or close dialogs. Long-running calls take an EduBusy.Ctx and
' report progress through its Step method, either directly or through an adapter class. Their
' results are left in public fields for the caller to read after the job returns. Helpers that
' change the sheet set the owner's isDirty flag and then close their dialog with DialogResult.OK.
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class BarPainter

        Friend Sub ApplyRowToGrid()
            ' A missing row or the new-row placeholder (index below zero) leaves the dialog open
            ' and nothing changes.
            If Grid.CurrentRow Is Nothing OrElse Grid.CurrentRow.Index < 0 Then
                Return
            End If

            ' The grid row index is used directly as an index into the backing rows, so the grid
            ' must list those rows in the same order, without sorting or filtering.
            Dim row As DataRow = Context.Context.Rows.Rows(Grid.CurrentRow.Index)

            ' Each write is guarded against the sheet's column count, and any exception is
            ' swallowed. The owner is still marked dirty and the dialog still closes with OK, even
            ' if some or all of the writes were skipped.
            Try
                If Context.Context.RowIndex < Context.Context.Sheet.ColumnCount Then
                    Context.Context.Sheet.Cells(Context.Context.SourceColumn, Context.Context.RowIndex).Value = row("unit").ToString()
                End If

                If Context.Context.TopicColumn < Context.Context.Sheet.ColumnCount Then
                    Context.Context.Sheet.Cells(Context.Context.SourceColumn, Context.Context.TopicColumn).Value = row("topic").ToString()
                End If

                Dim cha As String = row("cha").ToString()
                ' An empty cha value is not written, so an existing value in that cell is kept
                ' rather than blanked.
                If cha <> "" AndAlso Context.Context.TargetRow < Context.Context.Sheet.ColumnCount Then
                    Context.Context.Sheet.Cells(Context.Context.SourceColumn, Context.Context.TargetRow).Value = cha
                End If
            Catch
            End Try

            ' isDirty is set before Close, so the owner already sees the change when it checks the
            ' dialog result.
            Context.Context.Owner.isDirty = True
            Context.Dialog.DialogResult = DialogResult.OK
            Context.Dialog.Close()
        End Sub
    End Class

    Friend NotInheritable Class PyeongseongDialogCloser
        Public Dialog As Form

        Public Context As PyeongseongContext

        ''' <summary>
        ''' Only Dialog is copied from the template; Context stays Nothing until it is assigned.
        ''' </summary>
        Public Sub New(ByVal arg As PyeongseongDialogCloser)
            If arg IsNot Nothing Then
                Dialog = arg.Dialog
            End If
        End Sub

        Friend Sub HandleCancel(ByVal sender As Object, ByVal e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub
    End Class

    Friend NotInheritable Class AreaSuggester
        Public AreaList As System.Windows.Forms.ListBox

        Public AreaNames As List(Of String)

        Public Context As AreaFormCloser

        ''' <summary>
        ''' Only AreaList and AreaNames are copied; Context must be assigned before SuggestArea
        ''' runs, because SuggestArea reads the sheet through it.
        ''' </summary>
        Public Sub New(ByVal arg As AreaSuggester)
            If arg IsNot Nothing Then
                AreaList = arg.AreaList
                AreaNames = arg.AreaNames
            End If
        End Sub

        Friend Sub HandleSelection(ByVal sender As Object, ByVal e As EventArgs)
            SuggestArea()
        End Sub

        Friend Sub SuggestArea()
            ' AreaNames runs parallel to the list box items, so an index outside it is ignored
            ' rather than allowed to throw.
            If AreaList.SelectedIndex < 0 OrElse AreaList.SelectedIndex >= AreaNames.Count Then
                Return
            End If

            Dim areaText As String = AreaNames(AreaList.SelectedIndex)
            ' The chosen dictionary area is turned into the text the sheet uses, with the mapping
            ' from AppSettings.gRelatedAreasWithCode, before it is compared or written.
            Dim schoolItem As String = RelatedAreaService.MapDictAreaToSchoolItem(areaText, AppSettings.gRelatedAreasWithCode)

            Try
                Dim placed As Boolean = False
                Dim emptyCol As Integer = -1

                ' The loop scans the candidate columns in order. It stops early if one already
                ' holds the mapped item, and otherwise remembers the first blank one. Example:
                ' columns {5,6,7} holding "A", "", "B" with item "C" gives no match and emptyCol
                ' 6, so "C" goes into column 6. If column 7 held "C" instead, nothing would be
                ' written.
                For Each num As Integer In Context.Context.ColumnIndexes
                    ' Column indexes beyond the sheet are skipped instead of read.
                    If (num >= Context.Context.Sheet.ColumnCount) Then Continue For

                    Dim cellText As String = Context.Context.Owner.SafeGet(Context.Context.Sheet, Context.Context.RowIndex, num).Trim()
                    If cellText = "" Then
                        If emptyCol < 0 Then emptyCol = num
                        Continue For
                    End If

                    If cellText = schoolItem Then
                        placed = True
                        Exit For
                    End If
                Next

                If Not placed AndAlso emptyCol >= 0 Then
                    Context.Context.Sheet.Cells(Context.Context.RowIndex, emptyCol).Value = schoolItem
                    placed = True
                End If

                ' All candidate cells are filled with other values, so the user is told and the
                ' method returns from inside the Try, before the dirty flag is set or the dialog
                ' is closed.
                If Not placed Then
                    EduMsg.Show("관련영역 3칸이 이미 차 있습니다.", "관련영역 추천", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If
            Catch
            End Try


            Context.Context.Owner.isDirty = True
            Context.Dialog.DialogResult = DialogResult.OK
            Context.Dialog.Close()
        End Sub
    End Class

    Friend NotInheritable Class AreaContext
        Public ColumnIndexes As Integer()

        Public Sheet As SheetView

        Public RowIndex As Integer

        Public Owner As EduCurriculumEditForm

        ''' <summary>
        ''' Owner is not copied, so it must be set separately before SuggestArea uses Context.Owner.
        ''' </summary>
        Public Sub New(ByVal arg As AreaContext)
            If arg IsNot Nothing Then
                ColumnIndexes = arg.ColumnIndexes
                Sheet = arg.Sheet
                RowIndex = arg.RowIndex
            End If
        End Sub
    End Class

    Friend NotInheritable Class AreaFormCloser
        Public Dialog As Form

        Public Context As AreaContext

        Public Sub New(ByVal arg As AreaFormCloser)
            If arg IsNot Nothing Then
                Dialog = arg.Dialog
            End If
        End Sub

        Friend Sub HandleClose(ByVal sender As Object, ByVal e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub
    End Class

    Friend NotInheritable Class AutoAdjustContext
        Public AddResult As RelatedAreaService.AutoAddResult

        Public Topic As String

        Public ExcludedAreas As List(Of String)

        Public ErrorMessage As String

        Public BusyDialog As Form

        Public Owner As EduCurriculumEditForm

        ''' <summary>
        ''' Runs as a busy-dialog job. ProgressReporter adapts the Step method to the three-argument
        ''' callback that AutoAddByTopic expects.
        ''' </summary>
        Friend Sub RunPreview(ByVal cx As EduBusy.Ctx)
            Dim cls As ProgressReporter = New ProgressReporter
            cls.Progress = cx

            Try
                AddResult = RelatedAreaService.AutoAddByTopic(Owner.thak, "전체", "", Owner.tyear, True, Topic, New Action(Of String, Integer, Integer)(AddressOf cls.ReportStep), ExcludedAreas)
            Catch ex As Exception
                ErrorMessage = ex.Message
            End Try

            ' This final step runs whether or not the call failed, so the busy dialog always shows
            ' the preview stage last.
            cls.Progress.Step("미리보기를 준비하고 있습니다…", 0, 0)
        End Sub

        Friend Sub HandleBusyClosed(ByVal sender As Object, ByVal e As EventArgs)
            CloseBusyDialog()
        End Sub

        Friend Sub CloseBusyDialog()
            ' The busy dialog is closed through EduBusy.CloseSticky rather than Form.Close.
            EduBusy.CloseSticky(BusyDialog)
        End Sub
    End Class

    Friend NotInheritable Class ProgressReporter
        Public Progress As EduBusy.Ctx

        ''' <summary>
        ''' Passes text, current and total straight through to the busy context.
        ''' </summary>
        Friend Sub ReportStep(ByVal t As String, ByVal c As Integer, ByVal n As Integer)
            Progress.Step(t, c, n)
        End Sub
    End Class

    Friend NotInheritable Class PendingApplier
        Public PendingCount As Integer

        Public AppliedCount As Integer

        Public PendingItems As List(Of RelatedAreaService.PendingItem)

        Public Preview As AutoAdjustContext

        Friend Sub ApplyPending(ByVal cx As EduBusy.Ctx)
            ' The message mentions the automatic backup only when PendingCount is above zero; with
            ' zero, the plain saving message is shown.
            cx.Step(If(PendingCount > 0, "배정 내용을 저장하고 있습니다… (지우기 전 자동 백업)", "배정 내용을 저장하고 있습니다…"), 0, 0)
            ' The count returned by the service is stored for the caller to read after the job
            ' ends.
            AppliedCount = RelatedAreaService.ApplyPending(Preview.Owner.thak, Preview.Owner.tyear, PendingItems)
        End Sub
    End Class

    Friend NotInheritable Class NameFixContext
        Public FixResult As String

        Public FixMap As Dictionary(Of String, String)

        Public FixKeys As List(Of String)

        Public Owner As EduCurriculumEditForm

        ''' <summary>
        ''' The backup message is shown before ApplyUnsetFix is called. Later messages from the
        ''' service arrive through StepReporter, and the returned summary string is kept in
        ''' FixResult.
        ''' </summary>
        Friend Sub RunUnsetFix(ByVal cx As EduBusy.Ctx)
            Dim cls As StepReporter = New StepReporter
            cls.Progress = cx
            cls.Progress.Step("적용 전 자료를 백업하고 있습니다…", 0, 0)
            FixResult = RelatedAreaService.ApplyUnsetFix(Owner.thak, Owner.tyear, FixMap, FixKeys, False, New Action(Of String)(AddressOf cls.ReportStep))
        End Sub
    End Class

    Friend NotInheritable Class StepReporter
        Public Progress As EduBusy.Ctx

        ''' <summary>
        ''' The one-argument callback has no progress numbers, so zeros are sent for current and
        ''' total.
        ''' </summary>
        Friend Sub ReportStep(ByVal t As String)
            Progress.Step(t, 0, 0)
        End Sub
    End Class

    Friend NotInheritable Class ScopePickerState
        Public HeaderPanel As Panel

        Public HintText As String

        Public Grid As DataGridView

        Public SummaryLabel As Label

        Public RefreshSummary As VoidAction

        Public CheckAllSetter As ValueAction(Of Boolean)

        Public Weights As RowWeights

        ''' <summary>
        ''' Weights is not copied and must be assigned before FormatCell or UpdateSummary runs; both
        ''' index into Weights.Values.
        ''' </summary>
        Public Sub New(ByVal arg As ScopePickerState)
            If arg IsNot Nothing Then
                HeaderPanel = arg.HeaderPanel
                HintText = arg.HintText
                Grid = arg.Grid
                SummaryLabel = arg.SummaryLabel
                RefreshSummary = arg.RefreshSummary
                CheckAllSetter = arg.CheckAllSetter
            End If
        End Sub

        Friend Sub PaintHeader(ByVal hs As Object, ByVal he As PaintEventArgs)
            Dim area As Rectangle = HeaderPanel.ClientRectangle
            ' A zero-sized panel, for example while minimised, would make the gradient brush
            ' throw, so painting stops here.
            If area.Width <= 0 OrElse area.Height <= 0 Then
                Return
            End If

            ' The vertical gradient goes from a lighter blue at the top to a darker blue at the
            ' bottom. A one-pixel lighter line is then drawn along the top edge.
            Using backBrush As New System.Drawing.Drawing2D.LinearGradientBrush(area, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), System.Drawing.Drawing2D.LinearGradientMode.Vertical)
                he.Graphics.FillRectangle(backBrush, area)
            End Using

            Using linePen As New Pen(Color.FromArgb(96, 176, 230))
                he.Graphics.DrawLine(linePen, 0, 0, area.Width, 0)
            End Using

            he.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            ' Every GDI object is created inside a Using block, so fonts and brushes are released
            ' after each paint.
            Using titleFont As New Font("맑은 고딕", 13.5!, FontStyle.Bold)
                Using hintFont As New Font("맑은 고딕", 9.5!)
                    Using hintBrush As New SolidBrush(Color.FromArgb(214, 236, 252))
                        he.Graphics.DrawString("어디를 조정할까요?", titleFont, Brushes.White, 20!, 8!)
                        he.Graphics.DrawString(HintText, hintFont, hintBrush, 22!, 40!)
                    End Using
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Colours only the 차이 and 할일 columns. A positive weight gets the first colour, and zero or
        ''' a negative weight gets blue. Rows past the end of Values keep the default style.
        ''' </summary>
        Friend Sub FormatCell(ByVal gs As Object, ByVal ge As DataGridViewCellFormattingEventArgs)
            If ge.RowIndex < 0 OrElse ge.RowIndex >= Weights.Values.Count Then
                Return
            End If

            Dim columnName As String = Grid.Columns(ge.ColumnIndex).Name
            If columnName <> "차이" AndAlso columnName <> "할일" Then
                Return
            End If

            Dim num As Integer = Weights.Values(ge.RowIndex)
            ge.CellStyle.ForeColor = If((num > 0), Color.FromArgb(214, 48, 49), Color.FromArgb(0, 92, 197))
        End Sub

        ''' <summary>
        ''' Commits the checkbox edit at once, so that the chk value read by UpdateSummary is the
        ''' new one rather than the uncommitted one.
        ''' </summary>
        Friend Sub HandleEditEnd(ByVal sender As Object, ByVal e As EventArgs)
            CommitPendingEdit()
        End Sub

        Friend Sub CommitPendingEdit()
            If Grid.IsCurrentCellDirty Then
                Grid.CommitEdit(DataGridViewDataErrorContexts.Commit)
            End If
        End Sub

        ''' <summary>
        ''' Counts checked rows and adds up the absolute weights of those rows. Example: weights {3,
        ''' -2, 0} with rows 0 and 1 checked gives 2 areas and 5 lessons. A checked row past the end
        ''' of Weights.Values counts as an area but adds no lessons.
        ''' </summary>
        Friend Sub UpdateSummary()
            Dim areaCount As Integer = 0
            Dim lessonCount As Integer = 0
            Dim lastRow As Integer = Grid.Rows.Count - 1

            For i As Integer = 0 To lastRow
                ' A chk cell that has never been set holds Nothing, and it is treated as
                ' unchecked.
                If Not CBool(If(Grid.Rows(i).Cells("chk").Value, False)) Then Continue For

                areaCount += 1
                If i < Weights.Values.Count Then
                    lessonCount += Math.Abs(Weights.Values(i))
                End If
            Next

            SummaryLabel.Text = areaCount & "개 영역 (" & lessonCount & "차시) 조정"
        End Sub

        ''' <summary>
        ''' Any open edit is ended and the current cell cleared before values are set. This keeps a
        ''' checkbox in edit mode from showing its old editing value over the new one. Failures of
        ''' these steps are ignored.
        ''' </summary>
        Friend Sub SetAllChecked(ByVal v As Boolean)
            Try
                Grid.EndEdit()
            Catch
            End Try

            Try
                Grid.CurrentCell = Nothing
            Catch
            End Try

            Dim num As Integer = Grid.Rows.Count - 1
            For i As Integer = 0 To num
                Grid.Rows(i).Cells("chk").Value = v
            Next

            Try
                Grid.RefreshEdit()
                Grid.Refresh()
            Catch
            End Try

            ' The summary is refreshed after every row has been set, so it is rebuilt once rather
            ' than once per row.
            RefreshSummary.Invoke()
        End Sub

        Friend Sub HandleCheckAll(ByVal sender As Object, ByVal e As EventArgs)
            CheckAll()
        End Sub

        Friend Sub CheckAll()
            ' Goes through the CheckAllSetter delegate rather than calling SetAllChecked directly,
            ' so the behaviour depends on the delegate that was assigned.
            CheckAllSetter.Invoke(True)
        End Sub

        Friend Sub HandleUncheckAll(ByVal sender As Object, ByVal e As EventArgs)
            UncheckAll()
        End Sub

        Friend Sub UncheckAll()
            CheckAllSetter.Invoke(False)
        End Sub

        Friend Sub HandleCellClick(ByVal gs As Object, ByVal ge As DataGridViewCellEventArgs)
            ' Only clicks on the chk column refresh the summary. Header clicks with a column index
            ' below zero are excluded before the column lookup.
            If ge.ColumnIndex >= 0 AndAlso Grid.Columns(ge.ColumnIndex).Name = "chk" Then
                RefreshSummary.Invoke()
            End If
        End Sub
    End Class

    Friend NotInheritable Class RowWeights
        Public Values As List(Of Integer)

        Public Sub New(ByVal arg As RowWeights)
            If arg IsNot Nothing Then
                Values = arg.Values
            End If
        End Sub
    End Class

    Friend NotInheritable Class DraftLoader
        Public DraftItems As List(Of Tuple(Of Integer, String, String, Integer, Integer, String, String))

        Public TopicId As Integer

        Public SelectedDraftId As Integer

        Public DraftData As DataTable

        Public Owner As EduCurriculumEditForm

        Public Sub New(ByVal arg As DraftLoader)
            If arg IsNot Nothing Then
                DraftItems = arg.DraftItems
                TopicId = arg.TopicId
                SelectedDraftId = arg.SelectedDraftId
                DraftData = arg.DraftData
            End If
        End Sub

        Friend Sub LoadDrafts(ByVal cx As EduBusy.Ctx)
            cx.Step("보관된 초안을 불러오는 중…")
            DraftItems = EduApiClient.AiDraftList(TopicId, "", "")
        End Sub

        Friend Sub LoadDraft(ByVal cx As EduBusy.Ctx)
            cx.Step("고른 초안을 가져오는 중…")
            DraftData = EduApiClient.AiDraftGet(SelectedDraftId)
        End Sub
    End Class

    Friend NotInheritable Class DraftDialogControls
        Public ResultGrid As DataGridView

        Public Search As WordAction(Of String)

        Public SearchBox As TextBox

        Public OnDismiss As VoidAction

        Public Picker As DraftDialogHost

        Public Sub New(ByVal arg As DraftDialogControls)
            If arg IsNot Nothing Then
                ResultGrid = arg.ResultGrid
                Search = arg.Search
                SearchBox = arg.SearchBox
                OnDismiss = arg.OnDismiss
            End If
        End Sub

        ''' <summary>
        ''' Rebuilds the grid from Picker.Loader.DraftItems. An empty word shows every draft;
        ''' otherwise only drafts whose Item2 contains the word, ignoring case, are kept.
        ''' </summary>
        Friend Sub FillResults(ByVal word As String)
            ResultGrid.Rows.Clear()
            For Each item As Tuple(Of Integer, String, String, Integer, Integer, String, String) In Picker.Loader.DraftItems
                If word <> "" AndAlso item.Item2.IndexOf(word, StringComparison.OrdinalIgnoreCase) < 0 Then
                    Continue For
                End If

                Dim codes As String() = item.Item3.Split(","c)
                ' Item3 is a comma-separated list of codes. Each code is trimmed and labelled, and
                ' the labels are joined with "·". Example: "a, b" becomes SubjLabel("a") & "·" &
                ' SubjLabel("b").
                Dim subjects As String = String.Join("·", codes.Select(Function(c As String) SubjLabel(c.Trim())))
                ' Item4 is shown with a 차시 suffix. Item5 is shown with a 번 suffix only when it is
                ' above zero, and otherwise as "-".
                Dim rowIndex As Integer = ResultGrid.Rows.Add(item.Item2, subjects, item.Item4 & "차시", If(item.Item5 > 0, item.Item5 & "번", "-"), item.Item6)
                ' The draft id is stored in the row Tag, where AcceptSelection reads it back.
                ResultGrid.Rows(rowIndex).Tag = item.Item1
            Next
        End Sub

        Friend Sub HandleSearchClick(ByVal sender As Object, ByVal e As EventArgs)
            RunSearch()
        End Sub

        Friend Sub RunSearch()
            Search.Invoke(SearchBox.Text.Trim())
        End Sub

        Friend Sub AcceptSelection()
            ' Rows without a Tag were not added by FillResults, and they cannot be accepted.
            If ResultGrid.CurrentRow Is Nothing OrElse ResultGrid.CurrentRow.Tag Is Nothing Then
                Return
            End If

            Picker.Loader.SelectedDraftId = CInt(ResultGrid.CurrentRow.Tag)
            ' The first cell holds the draft's Item2 text, and it becomes the owner's savedTopic.
            ' A null cell gives an empty string.
            Picker.Loader.Owner.savedTopic = (If(ResultGrid.CurrentRow.Cells(0).Value, "")).ToString()
            Picker.Dialog.DialogResult = DialogResult.OK
            Picker.Dialog.Close()
        End Sub

        Friend Sub HandleCancelClick(ByVal sender As Object, ByVal e As EventArgs)
            CancelPicker()
        End Sub

        Friend Sub CancelPicker()
            OnDismiss.Invoke()
        End Sub

        Friend Sub HandleRowDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            CloseOnRowClick()
        End Sub

        Friend Sub CloseOnRowClick()
            ' A double-click takes the same path as accepting the current row.
            AcceptSelection()
        End Sub
    End Class

    Friend NotInheritable Class DraftDialogHost
        Public Dialog As Form

        Public Loader As DraftLoader

        Public Sub New(ByVal arg As DraftDialogHost)
            If arg IsNot Nothing Then
                Dialog = arg.Dialog
            End If
        End Sub

        Friend Sub HandleDialogClosed(ByVal sender As Object, ByVal e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub
    End Class

    Friend NotInheritable Class LessonJsonReader
        Public Root As JsonElement

        Public Builder As DraftTextBuilder

        Public Sub New(ByVal arg As LessonJsonReader)
            If arg IsNot Nothing Then
                Root = arg.Root
            End If
        End Sub

        ''' <summary>
        ''' A missing key or a non-string value gives an empty string, never Nothing.
        ''' </summary>
        Friend Function ReadString(ByVal k As String) As String
            Dim value As New JsonElement()
            Return If(Root.TryGetProperty(k, value) AndAlso value.ValueKind = JsonValueKind.String, value.GetString(), "")
        End Function

        ''' <summary>
        ''' Does nothing if the key is missing or is not an array. Builder.Text must already be
        ''' assigned, because every line is appended to it.
        ''' </summary>
        Friend Sub AppendSection(ByVal key As String, ByVal title As String)
            Dim value As New JsonElement()
            If Not Root.TryGetProperty(key, value) OrElse value.ValueKind <> JsonValueKind.Array Then
                Return
            End If

            Dim totalMinutes As Integer = 0

            ' The first pass only adds up the numeric min values, so the total can be shown in the
            ' section heading before any item is written.
            For Each item As JsonElement In value.EnumerateArray()
                Dim minValue As New JsonElement()
                If item.TryGetProperty("min", minValue) AndAlso minValue.ValueKind = JsonValueKind.Number Then
                    totalMinutes += minValue.GetInt32()
                End If
            Next

            Builder.Text.AppendLine()
            ' Example: items with min 5 and 30 under title "X" produce the heading 【X  35분】. With
            ' a total of zero, the minutes are left out.
            Builder.Text.AppendLine("【" & title & If(totalMinutes > 0, "  " & totalMinutes & "분", "") & "】")

            For Each item As JsonElement In value.EnumerateArray()
                Dim headingValue As New JsonElement()
                Dim bodyValue As New JsonElement()
                Dim minValue As New JsonElement()
                Dim heading As String = If(item.TryGetProperty("t", headingValue), headingValue.GetString(), "")
                ' A JSON null body gives Nothing from GetString, and the If below turns it into an
                ' empty string before the split.
                Dim bodyText As String = If(item.TryGetProperty("body", bodyValue), bodyValue.GetString(), "")
                Dim itemMinutes As Integer = If(item.TryGetProperty("min", minValue) AndAlso minValue.ValueKind = JsonValueKind.Number, minValue.GetInt32(), 0)
                Builder.Text.AppendLine("  ▸ " & heading & If(itemMinutes > 0, " (" & itemMinutes & "분)", ""))

                ' The body is split on line feeds only. Each line is trimmed and indented by six
                ' spaces, and blank lines are dropped.
                For Each bodyLine As String In (If(bodyText, "")).Split(New String() {vbLf}, StringSplitOptions.None)
                    If bodyLine.Trim() <> "" Then
                        Builder.Text.AppendLine("      " & bodyLine.Trim())
                    End If
                Next
            Next
        End Sub
    End Class

    Friend NotInheritable Class DraftTextBuilder
        Public Text As System.Text.StringBuilder

        Public Sub New(ByVal arg As DraftTextBuilder)
            If arg IsNot Nothing Then
                Text = arg.Text
            End If
        End Sub
    End Class

    Friend NotInheritable Class LessonPlanContext
        Public Title As String

        Public SubjectCode As String

        Public Unit As String

        Public LessonTopic As String

        Public Duration As String

        Public Keywords As List(Of String)

        Public Notes As System.Text.StringBuilder

        Public PlanBody As String

        Public PlanTitle As String

        Public Template As String

        Public Owner As EduCurriculumEditForm

        Public Sub New(ByVal arg As LessonPlanContext)
            If arg IsNot Nothing Then
                Title = arg.Title
                SubjectCode = arg.SubjectCode
                Unit = arg.Unit
                LessonTopic = arg.LessonTopic
                Duration = arg.Duration
                Keywords = arg.Keywords
                Notes = arg.Notes
                PlanBody = arg.PlanBody
                PlanTitle = arg.PlanTitle
                Template = arg.Template
            End If
        End Sub

        Friend Sub GeneratePlan(ByVal cx As EduBusy.Ctx)
            cx.Step("'" & Title & "' 지도안을 준비하고 있습니다…")
            ' The semester argument is 2 when Owner.hakki contains "2", and 1 otherwise. Keywords
            ' are joined with ", ", and Notes is passed as plain text.
            Dim result As Tuple(Of String, String) = EduApiClient.LessonMake(Owner.thak, If(Owner.hakki.Contains("2"), 2, 1), SubjectCode, SubjLabel(SubjectCode), Unit, Title, LessonTopic, Duration, String.Join(", ", Keywords), Notes.ToString())
            ' A Nothing result leaves PlanBody and PlanTitle as they were, so the caller cannot
            ' tell a failed call from an earlier value by these fields alone.
            If result IsNot Nothing Then
                PlanBody = result.Item1
                PlanTitle = result.Item2
            End If
        End Sub
    End Class

    Friend NotInheritable Class LessonPlanPreview
        Public PlanItems As List(Of Tuple(Of Integer, String, String, String, Integer, String, String))

        Public PlanList As ListBox

        Public PreviewBox As RichTextBox

        Public SourceLabel As Label

        Public Closer As PlanDialogCloser

        Public Sub New(ByVal arg As LessonPlanPreview)
            If arg IsNot Nothing Then
                PlanItems = arg.PlanItems
                PlanList = arg.PlanList
                PreviewBox = arg.PreviewBox
                SourceLabel = arg.SourceLabel
            End If
        End Sub

        Friend Sub HandlePlanSelected(ByVal sender As Object, ByVal e As EventArgs)
            ShowSelectedPlan()
        End Sub

        Friend Sub ShowSelectedPlan()
            ' PlanItems runs parallel to the list box, so a missing list or an out-of-range
            ' selection changes nothing.
            If PlanItems Is Nothing OrElse PlanList.SelectedIndex < 0 OrElse PlanList.SelectedIndex >= PlanItems.Count Then
                Return
            End If

            Dim planJson As String = Nothing
            ' Fetch errors are swallowed. Together with the empty check below, this leaves the
            ' preview and source label unchanged when loading fails.
            Try
                planJson = EduApiClient.LessonGet(PlanItems(PlanList.SelectedIndex).Item1)
            Catch
            End Try

            If String.IsNullOrEmpty(planJson) Then
                Return
            End If

            ' The JSON is turned into display text using the template held by the plan context
            ' reached through Closer.Maker, so Closer must be assigned first.
            PreviewBox.Text = LessonPlanToText(planJson, Closer.Maker.Template)
            SourceLabel.Text = PlanItems(PlanList.SelectedIndex).Item6 & " 에서 만든 지도안입니다."
        End Sub

        Friend Sub HandleCopy(ByVal sender As Object, ByVal e As EventArgs)
            CopyPlanText()
        End Sub

        Friend Sub CopyPlanText()
            ' Clipboard errors are swallowed, and the confirmation appears only when SetText
            ' succeeds.
            Try
                Clipboard.SetText(PreviewBox.Text)
                EduMsg.Show("지도안을 복사했습니다. 한글이나 워드에 붙여 넣으세요.", "수업설계", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class PlanDialogCloser
        Public Dialog As Form

        Public Maker As LessonPlanContext

        Public Sub New(ByVal arg As PlanDialogCloser)
            If arg IsNot Nothing Then
                Dialog = arg.Dialog
            End If
        End Sub

        Friend Sub HandleClose(ByVal sender As Object, ByVal e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub
    End Class

    Partial Friend NotInheritable Class GenerationContext
        Public Table As DataTable

        ''' <summary>
        ''' Copies the fields of a template context; a Nothing template leaves every field at its
        ''' default.
        ''' </summary>
        Public Sub New(ByVal arg As GenerationContext)
            If arg IsNot Nothing Then
                Table = arg.Table
                Topic = arg.Topic
                LessonCount = arg.LessonCount
                Names = arg.Names
                Codes = arg.Codes
                GeneratedDraft = arg.GeneratedDraft
                FirstIndex = arg.FirstIndex
                LastIndex = arg.LastIndex
            End If
        End Sub
    End Class
End Class
End Namespace
