' Nested helper classes hold the state and event handlers of the AI curriculum-generation dialogs
' for EduCurriculumEditForm. AiGenerateDialog gathers a topic, a lesson count, related areas and
' subject codes, writes them into the shared GenerationContext reached through GenerationDialog,
' and closes the dialog with OK. It can instead pick a saved draft: each draft's lessons are
' fetched once per id into DraftCache and later handed back as the context's Table.
' GenerationContext.RunGeneration asks EduApiClient.CurriGenerate for a new draft and reports
' progress through EduBusy.Ctx. FillDraftHandlers takes a previewed draft, groups its rows by
' subject code, pushes each group into the matching open subject window, and offers to open any
' window that is closed.
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports Microsoft.Win32

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        Partial Friend NotInheritable Class GenerationContext
            Public Topic As String
            Public LessonCount As Integer
            ''' <summary>
            ''' SubmitGeneration clears and refills these lists in place, so both must already exist
            ''' before the generate button is used. An empty Names makes RunGeneration fall back to
            ''' AppSettings.gRelatedAreasWithCode.
            ''' </summary>
            Public Names As List(Of String)
            Public Codes As List(Of String)
            ''' <summary>
            ''' Item1 holds the generated lesson rows. A Nothing tuple, a Nothing table and a table
            ''' with zero rows all count as no result; Item2 is not read here.
            ''' </summary>
            Public GeneratedDraft As Tuple(Of DataTable, String)
            ''' <summary>
            ''' FirstIndex and LastIndex are passed straight through to CurriGenerate and are not
            ''' interpreted here.
            ''' </summary>
            Public FirstIndex As Integer
            Public LastIndex As Integer
            Public Owner As EduCurriculumEditForm

            ''' <summary>
            ''' Runs the server call between two progress steps and a result step. Any exception
            ''' from the call is swallowed and turned into a Nothing draft, so callers must check
            ''' GeneratedDraft rather than expect an exception.
            ''' </summary>
            Friend Sub RunGeneration(cx As EduBusy.Ctx)
                cx.Step("'" & Topic & "' " & CStr(LessonCount) & "차시를 준비하고 있습니다…")
                cx.Step("성취기준 후보를 서버에서 모으는 중…")
                Try
                    ' A new list is built so the call gets its own copy.
                    ' AppSettings.gRelatedAreasWithCode is used only when no area names were
                    ' chosen.
                    Dim areas As New List(Of String)(If(Names.Count > 0, Names, AppSettings.gRelatedAreasWithCode))
                    GeneratedDraft = EduApiClient.CurriGenerate(Topic, LessonCount, Owner.thak, FirstIndex, LastIndex, Owner.currentSubject, areas, Codes, Owner.currentSubjectName)
                Catch ex As Exception
                    GeneratedDraft = Nothing
                End Try
                ' A cancel during the call keeps whatever GeneratedDraft received but skips the
                ' final progress step.
                If cx.Cancelled Then Return
                If GeneratedDraft Is Nothing OrElse GeneratedDraft.Item1 Is Nothing OrElse GeneratedDraft.Item1.Rows.Count = 0 Then
                    cx.Step("생성 결과를 받지 못했습니다")
                Else
                    cx.Step("초안 " & CStr(GeneratedDraft.Item1.Rows.Count) & "차시를 받았습니다")
                End If
            End Sub
        End Class

        ''' <summary>
        ''' Links the dialog form with the shared GenerationContext. The copy constructor carries
        ''' over only Dialog, so GenerationState must be set separately.
        ''' </summary>
        Friend NotInheritable Class GenerationDialog
            Public Dialog As System.Windows.Forms.Form
            Public GenerationState As GenerationContext

            Public Sub New(other As GenerationDialog)
                If other IsNot Nothing Then Dialog = other.Dialog
            End Sub

            Friend Sub OnApplyClicked(sender As Object, e As EventArgs)
                ApplySavedDraft()
            End Sub

            Friend Sub ApplySavedDraft()
                ' ((thak + 1) \ 2) * 2 rounds an odd value up to the next even one and leaves an
                ' even value as it is, so 1 and 2 both give 2, and 3 and 4 both give 4. The
                ' saved-draft list below uses the same grouping.
                Dim table As DataTable = GenerationState.Owner.PickSavedDraft(((GenerationState.Owner.thak + 1) \ 2) * 2, GenerationState.Owner.currentSubject)
                ' When no saved draft matches, the dialog stays open and the context is left
                ' unchanged.
                If table Is Nothing Then Return
                GenerationState.Table = table
                GenerationState.Topic = GenerationState.Owner.savedTopic
                ' Setting OK before Close lets the code that showed the dialog tell this path
                ' apart from CancelDialog, which closes without setting a result.
                Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
                Dialog.Close()
            End Sub

            Friend Sub OnCancelClicked(sender As Object, e As EventArgs)
                CancelDialog()
            End Sub

            Friend Sub CancelDialog()
                Dialog.Close()
            End Sub
        End Class

        ''' <summary>
        ''' Holds the generation dialog's controls and callbacks. Several handlers only forward to
        ''' the ConfirmAction, SubjectFilterChanged, RefreshRequested and LayoutChanged delegates,
        ''' so those must be assigned before the matching events fire.
        ''' </summary>
        Friend NotInheritable Class AiGenerateDialog
            Public SubjectList As CheckedListBox
            Public UseSubjectFilter As CheckBox
            Public ClearFilterButton As Button
            Public ConfirmButton As Button
            Public CancelButton As Button
            Public ConfirmAction As Action
            Public TopicGrid As DataGridView
            Public DraftGrid As DataGridView
            Public OpenDetailButton As Button
            ''' <summary>
            ''' Item1 is the draft id, kept as the row Tag. Item2 is the topic text that is searched
            ''' and shown first, Item3 a comma-separated list of subject codes, Item4 the lesson
            ''' count, Item5 a number shown only when above zero, and Item6 and Item7 further
            ''' display columns.
            ''' </summary>
            Public SavedDrafts As List(Of Tuple(Of Integer, String, String, Integer, Integer, String, String))
            Public StatusLabel As Label
            Public SearchBox As TextBox
            Public MySubjectOnlyCheck As CheckBox
            ''' <summary>
            ''' Keyed by draft id. It also stores Nothing for fetches that failed, so a failed id is
            ''' not requested again while its entry stays.
            ''' </summary>
            Public DraftCache As Dictionary(Of Integer, DataTable)
            Public SubjectFilterChanged As Action
            Public RefreshRequested As Action
            Public ExpandableControls As Control()
            Public IsExpanded As Boolean
            Public ToggleSavedButton As Button
            Public LayoutChanged As Action
            Public TopicBox As TextBox
            Public SubjectChecks As List(Of CheckBox)
            Public LessonCountBox As NumericUpDown
            Public SubjectPanel As Panel
            Public DialogHandlers As GenerationDialog

            ''' <summary>
            ''' Copies every field except DialogHandlers, which must be set on the new instance.
            ''' </summary>
            Public Sub New(other As AiGenerateDialog)
                If other IsNot Nothing Then
                    SubjectList = other.SubjectList
                    UseSubjectFilter = other.UseSubjectFilter
                    ClearFilterButton = other.ClearFilterButton
                    ConfirmButton = other.ConfirmButton
                    CancelButton = other.CancelButton
                    ConfirmAction = other.ConfirmAction
                    TopicGrid = other.TopicGrid
                    DraftGrid = other.DraftGrid
                    OpenDetailButton = other.OpenDetailButton
                    SavedDrafts = other.SavedDrafts
                    StatusLabel = other.StatusLabel
                    SearchBox = other.SearchBox
                    MySubjectOnlyCheck = other.MySubjectOnlyCheck
                    DraftCache = other.DraftCache
                    SubjectFilterChanged = other.SubjectFilterChanged
                    RefreshRequested = other.RefreshRequested
                    ExpandableControls = other.ExpandableControls
                    IsExpanded = other.IsExpanded
                    ToggleSavedButton = other.ToggleSavedButton
                    LayoutChanged = other.LayoutChanged
                    TopicBox = other.TopicBox
                    SubjectChecks = other.SubjectChecks
                    LessonCountBox = other.LessonCountBox
                    SubjectPanel = other.SubjectPanel
                End If
            End Sub

            Friend Sub OnClearClicked(sender As Object, e As EventArgs)
                ClearSubjectChecks()
            End Sub

            Friend Sub ClearSubjectChecks()
                For i As Integer = 0 To SubjectList.Items.Count - 1
                    SubjectList.SetItemChecked(i, False)
                Next
            End Sub

            ''' <summary>
            ''' Shows the subject list and its clear button only while the filter box is checked,
            ''' and moves all three buttons onto one shared row.
            ''' </summary>
            Friend Sub UpdateFilterLayout()
                Dim filterOn As Boolean = UseSubjectFilter.Checked
                SubjectList.Visible = filterOn
                ClearFilterButton.Visible = filterOn
                Dim top As Integer
                ' Turning the filter off also unchecks every item, so hidden selections are not
                ' sent by SubmitGeneration, which reads SubjectList.CheckedItems.
                If Not filterOn Then
                    For i As Integer = 0 To SubjectList.Items.Count - 1
                        SubjectList.SetItemChecked(i, False)
                    Next
                End If
                ' With the filter on, the buttons sit 76 pixels above the bottom of the client
                ' area, so a client height of 620 gives y = 544. With the filter off they use the
                ' fixed y of 510.
                top = If(filterOn, DialogHandlers.Dialog.ClientSize.Height - 76, 510)
                ConfirmButton.Location = New Point(406, top)
                CancelButton.Location = New Point(514, top)
                ClearFilterButton.Location = New Point(24, top)
            End Sub

            Friend Sub OnConfirmClicked(sender As Object, e As EventArgs)
                InvokeConfirm()
            End Sub

            Friend Sub InvokeConfirm()
                ConfirmAction.Invoke()
            End Sub

            ''' <summary>
            ''' Rebuilds the saved-topic grid from SavedDrafts, applying the search text and the
            ''' own-subject filter. The lesson grid is emptied and the detail button disabled,
            ''' because no topic is selected afterward.
            ''' </summary>
            Friend Sub RefreshTopicGrid()
                TopicGrid.Rows.Clear()
                DraftGrid.Rows.Clear()
                OpenDetailButton.Enabled = False
                If SavedDrafts Is Nothing OrElse SavedDrafts.Count = 0 Then
                    StatusLabel.Text = "아직 만들어 둔 것이 없습니다." & vbCrLf & "왼쪽에서 주제를 넣고 만들면 여기에 쌓입니다."
                Else
                    Dim keyword As String = SearchBox.Text.Trim()
                    Dim shown As Integer = 0
                    For Each item As Tuple(Of Integer, String, String, Integer, Integer, String, String) In SavedDrafts
                        ' Case-insensitive substring match on Item2; an empty search box keeps
                        ' every item.
                        If keyword <> "" AndAlso item.Item2.IndexOf(keyword, StringComparison.OrdinalIgnoreCase) < 0 Then Continue For
                        If MySubjectOnlyCheck.Checked Then
                            ' An Item3 of "A, B" splits and trims to A and B. The row is kept only
                            ' when one of them exactly equals the owner's currentSubject.
                            Dim codes As List(Of String) = item.Item3.Split(","c).Select(Function(c) c.Trim()).ToList()
                            If Not codes.Contains(DialogHandlers.GenerationState.Owner.currentSubject) Then Continue For
                        End If
                        Dim labels As String = String.Join("·", item.Item3.Split(","c).Select(Function(c) SubjLabel(c.Trim())))
                        Dim rowIndex As Integer = TopicGrid.Rows.Add(item.Item2, labels, CStr(item.Item4) & "차시", If(item.Item5 > 0, CStr(item.Item5) & "번", "-"), If(item.Item7 = "", "—", item.Item7), item.Item6)
                        ' The id goes in Tag so LoadDraftLessons and UseSelectedDraft can find the
                        ' draft even after filtering has changed row positions.
                        TopicGrid.Rows(rowIndex).Tag = item.Item1
                        shown += 1
                    Next
                    ' shown stays 0 when every item was filtered out. The message names the
                    ' subject only when the own-subject filter could be the cause.
                    If shown = 0 Then
                        StatusLabel.Text = If(MySubjectOnlyCheck.Checked, "이 과목(" & DialogHandlers.GenerationState.Owner.currentSubjectName & ")으로 만들어 둔 것이 없습니다." & vbCrLf & "[내 과목만(" & DialogHandlers.GenerationState.Owner.currentSubjectName & ")]을 끄면 다른 과목 것도 보입니다.", "찾는 주제가 없습니다.")
                    Else
                        StatusLabel.Text = CStr(shown) & "개 — 한 줄을 누르면 아래에 차시가 보입니다."
                    End If
                    ' Clears the automatic first-row selection, so no topic looks chosen until the
                    ' user clicks one.
                    TopicGrid.ClearSelection()
                End If
            End Sub

            ''' <summary>
            ''' Shows the lessons of the draft in the current topic row. The draft is fetched from
            ''' the server only on the first request for its id and read from DraftCache afterward.
            ''' </summary>
            Friend Sub LoadDraftLessons()
                DraftGrid.Rows.Clear()
                OpenDetailButton.Enabled = False
                If TopicGrid.CurrentRow Is Nothing OrElse TopicGrid.CurrentRow.Tag Is Nothing Then Return
                Dim draftId As Integer = CInt(TopicGrid.CurrentRow.Tag)
                Dim table As DataTable = Nothing
                If Not DraftCache.TryGetValue(draftId, table) Then
                    ' The placeholder row is added and DoEvents runs so the row paints before the
                    ' blocking AiDraftGet call.
                    DraftGrid.Rows.Add("", "불러오는 중…")
                    Application.DoEvents()
                    Try
                        table = EduApiClient.AiDraftGet(draftId)
                    Catch ex As Exception
                        table = Nothing
                    End Try
                    ' Caches the result even when it is Nothing, then removes the placeholder row.
                    DraftCache(draftId) = table
                    DraftGrid.Rows.Clear()
                End If
                If table Is Nothing OrElse table.Rows.Count = 0 Then
                    DraftGrid.Rows.Add("", "이 초안을 가져오지 못했습니다.")
                Else
                    Dim number As Integer = 0
                    For Each row As DataRow In table.Rows
                        number += 1
                        ' Each lesson is labelled by its ju value, or by de when ju is empty.
                        ' DBNull.ToString gives an empty string, so a null ju also falls through.
                        ' A missing column throws, the exception is ignored, and the text stays
                        ' empty.
                        Dim topic As String = ""
                        Try
                            topic = If(row("ju"), "").ToString()
                        Catch ex As Exception
                        End Try
                        If topic = "" Then
                            Try
                                topic = If(row("de"), "").ToString()
                            Catch ex As Exception
                            End Try
                        End If
                        DraftGrid.Rows.Add(number.ToString(), topic)
                    Next
                    ' Enabling the button here is what lets a double-click or the detail button go
                    ' ahead, since ClickDetailIfEnabled checks it.
                    OpenDetailButton.Enabled = True
                    StatusLabel.Text = CStr(table.Rows.Count) & "차시 — [이 초안 자세히 보고 쓰기]를 누르면" & vbCrLf & "과목·관련영역까지 보고 고쳐서 넣을 수 있습니다."
                End If
            End Sub

            Friend Sub OnSubjectFilterChanged(sender As Object, e As EventArgs)
                InvokeSubjectFilterChanged()
            End Sub

            Friend Sub InvokeSubjectFilterChanged()
                SubjectFilterChanged.Invoke()
            End Sub

            ''' <summary>
            ''' The reload and refresh buttons both only run RefreshRequested.
            ''' </summary>
            Friend Sub OnReloadClicked(sender As Object, e As EventArgs)
                InvokeReload()
            End Sub

            Friend Sub InvokeReload()
                RefreshRequested.Invoke()
            End Sub

            Friend Sub OnRefreshClicked(sender As Object, e As EventArgs)
                InvokeRefresh()
            End Sub

            Friend Sub InvokeRefresh()
                RefreshRequested.Invoke()
            End Sub

            Friend Sub OnTopicCellDoubleClicked(sender As Object, e As DataGridViewCellEventArgs)
                ClickDetailIfEnabled()
            End Sub

            ''' <summary>
            ''' Double-clicking a topic acts like the detail button, but only after that topic's
            ''' lessons have loaded and enabled it.
            ''' </summary>
            Friend Sub ClickDetailIfEnabled()
                If OpenDetailButton.Enabled Then OpenDetailButton.PerformClick()
            End Sub

            Friend Sub OnUseDraftClicked(sender As Object, e As EventArgs)
                UseSelectedDraft()
            End Sub

            ''' <summary>
            ''' Reads the draft only from DraftCache, so it works for a row whose lessons
            ''' LoadDraftLessons has already fetched. Otherwise, or when the cached draft is empty
            ''' or Nothing, it returns and the dialog stays open.
            ''' </summary>
            Friend Sub UseSelectedDraft()
                If TopicGrid.CurrentRow Is Nothing OrElse TopicGrid.CurrentRow.Tag Is Nothing Then Return
                Dim draftId As Integer = CInt(TopicGrid.CurrentRow.Tag)
                Dim table As DataTable = Nothing
                DraftCache.TryGetValue(draftId, table)
                If table Is Nothing OrElse table.Rows.Count = 0 Then Return
                DialogHandlers.GenerationState.Table = table
                ' The topic text comes from the grid's first column (Item2). It is kept on the
                ' owner as savedTopic, the same value ApplySavedDraft copies into the context.
                DialogHandlers.GenerationState.Owner.savedTopic = If(TopicGrid.CurrentRow.Cells(0).Value, "").ToString()
                DialogHandlers.GenerationState.Topic = DialogHandlers.GenerationState.Owner.savedTopic
                DialogHandlers.Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
                DialogHandlers.Dialog.Close()
            End Sub

            ''' <summary>
            ''' Shows or hides the saved-draft controls, switches the dialog between 1480 and 660
            ''' pixels wide, and relabels the toggle button.
            ''' </summary>
            Friend Sub ApplyExpandedState()
                For Each ctl As Control In ExpandableControls
                    ctl.Visible = IsExpanded
                Next
                DialogHandlers.Dialog.Width = If(IsExpanded, 1480, 660)
                ToggleSavedButton.Text = If(IsExpanded, "◀ 접기", "기존 생성 주제 ▶")
                Try
                    ' Remembers the choice per user as "1" or "0" for LoadSavedDrafts to read
                    ' back. Registry errors are ignored, so the layout still applies.
                    Registry.SetValue("HKEY_CURRENT_USER\Software\EasyEdu\Main", "AiGenSavedOpen", If(IsExpanded, "1", "0"))
                Catch ex As Exception
                End Try
            End Sub

            Friend Sub OnToggleSavedClicked(sender As Object, e As EventArgs)
                ToggleExpanded()
            End Sub

            ''' <summary>
            ''' Only flips the flag; the resizing is left to whatever LayoutChanged runs.
            ''' </summary>
            Friend Sub ToggleExpanded()
                IsExpanded = Not IsExpanded
                LayoutChanged.Invoke()
            End Sub

            Friend Sub OnLoadClicked(sender As Object, e As EventArgs)
                LoadSavedDrafts()
            End Sub

            ''' <summary>
            ''' Fetches the saved-draft list, refreshes the grid through RefreshRequested, puts
            ''' focus in the topic box, and then decides whether the saved-draft side starts open.
            ''' </summary>
            Friend Sub LoadSavedDrafts()
                ' DoEvents lets the status text paint before the blocking AiDraftList call.
                StatusLabel.Text = "불러오는 중…"
                Application.DoEvents()
                Try
                    ' Uses the same even-rounding as ApplySavedDraft, ((thak + 1) \ 2) * 2, so 3
                    ' becomes 4. A failed call leaves SavedDrafts as Nothing, and RefreshTopicGrid
                    ' shows that the same way as an empty list.
                    SavedDrafts = EduApiClient.AiDraftList(((DialogHandlers.GenerationState.Owner.thak + 1) \ 2) * 2, "", "")
                Catch ex As Exception
                    SavedDrafts = Nothing
                End Try
                RefreshRequested.Invoke()
                Try
                    TopicBox.Focus()
                    TopicBox.SelectAll()
                Catch ex As Exception
                End Try
                ' The side opens only when drafts exist, and a stored "0" then forces it closed. A
                ' stored "1" does not open it for an empty list. For example, 5 drafts and no
                ' stored value open it, while 5 drafts and "0" keep it closed.
                IsExpanded = SavedDrafts IsNot Nothing AndAlso SavedDrafts.Count > 0
                Try
                    Dim saved As Object = Registry.GetValue("HKEY_CURRENT_USER\Software\EasyEdu\Main", "AiGenSavedOpen", Nothing)
                    If saved IsNot Nothing AndAlso saved.ToString() = "0" Then IsExpanded = False
                Catch ex As Exception
                End Try
                LayoutChanged.Invoke()
            End Sub

            Friend Sub OnGenerateClicked(sender As Object, e As EventArgs)
                SubmitGeneration()
            End Sub

            ''' <summary>
            ''' Validates the topic, collects the checked areas and subject codes, and asks for
            ''' confirmation before writing anything into the shared context and closing with OK. A
            ''' No answer leaves the context untouched.
            ''' </summary>
            Friend Sub SubmitGeneration()
                Dim topic As String = TopicBox.Text.Trim()
                If topic = "" Then
                    EduMsg.Show("무엇으로 만들지 주제를 적어 주세요." & vbCrLf & "예) 우주탐사 · 자신감 신장 프로젝트 · 진로", "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Try
                        TopicBox.Focus()
                    Catch ex As Exception
                    End Try
                Else
                    Dim areas As New List(Of String)
                    ' Area names are the text of the items checked in SubjectList, which
                    ' UpdateFilterLayout empties whenever the filter is off.
                    For Each item As Object In SubjectList.CheckedItems
                        areas.Add(item.ToString())
                    Next
                    Dim codes As New List(Of String)
                    For Each check As CheckBox In SubjectChecks
                        ' Subject codes come from the Tag of each checked box, so every box in
                        ' SubjectChecks that can be checked needs a Tag.
                        If check.Checked Then codes.Add(check.Tag.ToString())
                    Next
                    ' With no subject box checked, the owner's currentSubject is used, so Codes is
                    ' never empty when the dialog closes this way.
                    If codes.Count = 0 Then codes.Add(DialogHandlers.GenerationState.Owner.currentSubject)
                    Dim question As String = "「" & topic & "」 — 이대로 만들까요? (" & CStr(Convert.ToInt32(LessonCountBox.Value)) & "차시)"
                    If EduMsg.Show(question, "AI 교육과정 생성", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Return
                    DialogHandlers.GenerationState.Topic = topic
                    DialogHandlers.GenerationState.LessonCount = Convert.ToInt32(LessonCountBox.Value)
                    ' Names and Codes are cleared and refilled in place rather than replaced, so
                    ' any holder of the same list objects sees the new values.
                    DialogHandlers.GenerationState.Names.Clear()
                    DialogHandlers.GenerationState.Names.AddRange(areas)
                    DialogHandlers.GenerationState.Codes.Clear()
                    DialogHandlers.GenerationState.Codes.AddRange(codes)
                    DialogHandlers.Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
                    DialogHandlers.Dialog.Close()
                End If
            End Sub

            Friend Sub OnFilterCheckChanged(sender As Object, e As EventArgs)
                UpdateSubjectPanelVisibility()
            End Sub

            ''' <summary>
            ''' The subject-code panel is visible exactly when the area filter is off, the reverse
            ''' of SubjectList's visibility in UpdateFilterLayout.
            ''' </summary>
            Friend Sub UpdateSubjectPanelVisibility()
                SubjectPanel.Visible = Not UseSubjectFilter.Checked
            End Sub

            ''' <summary>
            ''' Has the same effect as OnConfirmClicked: both only run ConfirmAction.
            ''' </summary>
            Friend Sub OnConfirmNotified(sender As Object, e As EventArgs)
                InvokeConfirmAction()
            End Sub

            Friend Sub InvokeConfirmAction()
                ConfirmAction.Invoke()
            End Sub
        End Class

        ''' <summary>
        ''' Pairs a draft table with its form. The copy constructor carries over only Draft.
        ''' </summary>
        Friend NotInheritable Class DraftTableHolder
            Public Draft As DataTable
            Public Form As EduCurriculumEditForm

            Public Sub New(other As DraftTableHolder)
                If other IsNot Nothing Then Draft = other.Draft
            End Sub
        End Class

        ''' <summary>
        ''' Handles the preview's fill and lesson-design buttons. LessonGrid rows are expected to
        ''' line up by index with the rows of Context.OwnerCapture.Draft.
        ''' </summary>
        Friend NotInheritable Class FillDraftHandlers
            Public LessonGrid As DataGridView
            Public InsertModeRadio As RadioButton
            Public Context As CurriGenerateCloser

            ''' <summary>
            ''' Copies the grid and the radio button but not Context, which must be set on the new
            ''' instance.
            ''' </summary>
            Public Sub New(other As FillDraftHandlers)
                If other IsNot Nothing Then
                    LessonGrid = other.LessonGrid
                    InsertModeRadio = other.InsertModeRadio
                End If
            End Sub

            Friend Sub OnFillClicked(sender As Object, e As EventArgs)
                FillSubjectWindows()
            End Sub

            ''' <summary>
            ''' Resolves a subject code for each previewed row, groups the rows by code, and fills
            ''' each group into that subject's window. It then offers to open windows that are
            ''' closed and reports the total, closing the preview only when every group found a
            ''' home.
            ''' </summary>
            Friend Sub FillSubjectWindows()
                Dim groups As New Dictionary(Of String, List(Of AiDraftRow))
                For i As Integer = 0 To Context.OwnerCapture.Draft.Rows.Count - 1
                    ' Stops at the shorter of the draft and the grid, since each draft row is
                    ' paired with the grid row at the same index.
                    If Not i < LessonGrid.Rows.Count Then Exit For
                    Dim row As DataRow = Context.OwnerCapture.Draft.Rows(i)
                    Dim code As String = ""
                    Try
                        ' First choice is the label in grid column 1, matched against SubjLabel of
                        ' each code from VisibleSubjectCodes; the first match wins.
                        Dim label As String = If(LessonGrid.Rows(i).Cells(1).Value, "").ToString().Trim()
                        If label <> "" Then
                            For Each candidate As String In Context.OwnerCapture.Form.VisibleSubjectCodes()
                                If SubjLabel(candidate) = label Then
                                    code = candidate
                                    Exit For
                                End If
                            Next
                        End If
                    Catch ex As Exception
                    End Try
                    ' Second choice is the draft row's sub2 value, and last the form's
                    ' currentSubject, so a row ends with a non-empty code whenever currentSubject
                    ' is non-empty.
                    If code = "" Then
                        Try
                            code = row("sub2").ToString().Trim()
                        Catch ex As Exception
                        End Try
                    End If
                    If code = "" Then code = Context.OwnerCapture.Form.currentSubject
                    ' de, ju, cha, hal and haek are read without a guard, so the draft table must
                    ' have those columns. The keywords come from grid columns 5 to 7, trimmed.
                    Dim draftRow As New AiDraftRow With {
                        .Subject = code,
                        .MajorUnit = row("de").ToString(),
                        .Topic = row("ju").ToString(),
                        .Lesson = row("cha").ToString(),
                        .LearningGoal = row("hal").ToString(),
                        .KeyPoint = row("haek").ToString(),
                        .Keyword1 = If(LessonGrid.Rows(i).Cells(5).Value, "").ToString().Trim(),
                        .Keyword2 = If(LessonGrid.Rows(i).Cells(6).Value, "").ToString().Trim(),
                        .Keyword3 = If(LessonGrid.Rows(i).Cells(7).Value, "").ToString().Trim()
                    }
                    ' Rows are grouped by code in draft order. For example, three rows resolving
                    ' to A, A and B give A two rows and B one.
                    If Not groups.ContainsKey(code) Then groups(code) = New List(Of AiDraftRow)
                    groups(code).Add(draftRow)
                Next
                Dim filled As Integer = 0
                Dim filledNames As New List(Of String)
                Dim closedCodes As New List(Of String)
                For Each pair As KeyValuePair(Of String, List(Of AiDraftRow)) In groups
                    ' A group whose subject has no open window is set aside instead of filled.
                    Dim target As EduCurriculumEditForm = Context.OwnerCapture.Form.FindSubjectWindow(pair.Key)
                    If target Is Nothing Then
                        closedCodes.Add(pair.Key)
                    Else
                        ' InsertModeRadio.Checked chooses inserting over overwriting. Returned
                        ' counts are summed, and a subject is named only when it received at least
                        ' one lesson.
                        Dim count As Integer = target.FillFromAiDraft(pair.Value, InsertModeRadio.Checked)
                        filled += count
                        If count > 0 Then filledNames.Add(SubjLabel(pair.Key))
                    End If
                Next
                If closedCodes.Count > 0 Then
                    Dim closedNames As String = String.Join(", ", closedCodes.Select(Function(c) SubjLabel(c)))
                    If EduMsg.Show(closedNames & " 창이 닫혀 있습니다. 지금 열까요?", "AI 생성", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                        ' Iterates over a copy, because codes that fill successfully are removed
                        ' from closedCodes inside the loop.
                        For Each closedCode As String In closedCodes.ToList()
                            Try
                                Dim window As New EduCurriculumEditForm(Context.OwnerCapture.Form.hakki, closedCode)
                                window.Show()
                                ' DoEvents lets the new window finish showing before it is filled.
                                ' A code whose window throws or takes no rows stays in
                                ' closedCodes.
                                Application.DoEvents()
                                Dim count As Integer = window.FillFromAiDraft(groups(closedCode), InsertModeRadio.Checked)
                                filled += count
                                If count > 0 Then
                                    filledNames.Add(SubjLabel(closedCode))
                                    closedCodes.Remove(closedCode)
                                End If
                            Catch ex As Exception
                            End Try
                        Next
                    End If
                End If
                ' When nothing was filled at all, the method ends silently, even if the user
                ' declined to open closed windows.
                If filled = 0 Then Return
                Dim message As String = CStr(filled) & "차시를 " & If(InsertModeRadio.Checked, "끼워 넣었습니다", "덮어썼습니다") & "  (" & String.Join(" · ", filledNames) & ")" & vbCrLf & "내용을 검토·수정 후 저장(적용)하세요."
                ' While subjects remain unfilled, the preview stays open so the user can fill
                ' again after opening those windows. Otherwise it closes with OK before the
                ' summary is shown.
                If closedCodes.Count > 0 Then
                    message = message & vbCrLf & vbCrLf & "아직 못 넣은 과목: " & String.Join(", ", closedCodes.Select(Function(c) SubjLabel(c))) & vbCrLf & "그 과목 창을 연 뒤 이 미리보기에서 다시 [채우기] 하세요."
                Else
                    Context.ParentForm.DialogResult = System.Windows.Forms.DialogResult.OK
                    Context.ParentForm.Close()
                End If
                EduMsg.Show(message, "AI 생성", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End Sub

            Friend Sub OnDesignClicked(sender As Object, e As EventArgs)
                OpenLessonPlan()
            End Sub

            ''' <summary>
            ''' Opens the lesson plan for the selected grid row only when that row's index also
            ''' exists in the draft table. It passes the row, its index, the whole draft and the
            ''' grid to ShowLessonPlan.
            ''' </summary>
            Friend Sub OpenLessonPlan()
                If LessonGrid.CurrentRow Is Nothing OrElse LessonGrid.CurrentRow.Index < 0 OrElse LessonGrid.CurrentRow.Index >= Context.OwnerCapture.Draft.Rows.Count Then
                    EduMsg.Show("먼저 표에서 수업을 설계할 차시 한 줄을 고르세요.", "수업설계", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    Dim index As Integer = LessonGrid.CurrentRow.Index
                    Dim row As DataRow = Context.OwnerCapture.Draft.Rows(index)
                    Context.OwnerCapture.Form.ShowLessonPlan(row, index, Context.OwnerCapture.Draft, LessonGrid)
                End If
            End Sub
        End Class
    End Class
End Namespace
