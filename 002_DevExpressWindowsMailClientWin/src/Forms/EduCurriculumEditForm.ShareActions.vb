' Provides the subject-sharing actions of the curriculum edit form, plus small state classes whose
' methods serve as event handlers. LoadSharedList asks EduApiClient for uploaded plans and shows
' those with the current subject code in ResultGrid, with a hidden tab-joined sido/school/ban key.
' ReceiveCurriculum fetches the list again with the same filter and finds the selected row by that
' key. It then downloads the rows into the edit form's active sheet and saves them.
' ShareCurriculum uploads the active sheet's rows, and WithdrawCurriculum deletes this school's
' upload; each calls OnCompleted only on success. All of these read the same Context (ParentForm
' and Curriculum) and run their network calls inside EduBusy.Run.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class CurriculumShareActions

        ''' <summary>
        ''' Builds a display table of string columns, keeping only server rows whose code matches
        ''' the current subject. When FilterCheckBox is checked, province and school name narrow the
        ''' server query; otherwise both are sent as empty strings.
        ''' </summary>
        Friend Sub LoadSharedList()
            Try
                Dim tbl As System.Data.DataTable = Nothing
                ' The lambda is the only place tbl is assigned, so tbl stays Nothing if no list
                ' comes back, and the check below catches that.
                EduBusy.Run(Context.ParentForm, "과목 공유", Sub(cx)
                                                                 cx.Step("올라온 자료를 찾고 있습니다…", 0, 0)
                                                                 tbl = EduApiClient.CurriShareList(AppSettings.gHaknyun, Context.Curriculum.Semester, Context.Curriculum.Year, If(FilterCheckBox.Checked, Context.Curriculum.Province, ""), If(FilterCheckBox.Checked, Context.Curriculum.SchoolName, ""))
                                                             End Sub, False)
                ' The grid is emptied before the null check, so a failed fetch leaves an empty
                ' grid rather than the previous list.
                ResultGrid.DataSource = Nothing
                ResultGrid.Columns.Clear()
                If tbl Is Nothing Then StatusLabel.Text = "목록을 받지 못했습니다(서버 연결 확인)." : Return

                Dim view As New System.Data.DataTable()
                ' Each entry is taken as view.Rows.Count just before the row is added, so it
                ' equals that row's index in the view and in the bound grid.
                Dim warnIdx As New System.Collections.Generic.List(Of Integer)()  ' 검인정 다른 행
                For Each h As String In {"올린 이", "학기", "과목", "검인정", "올린 때", "차시", "받아간 횟수"}
                    view.Columns.Add(h, GetType(String))
                Next
                ' Hidden key column, index 7, holding sido, school and ban joined by tabs.
                ' ReceiveCurriculum reads Cells(7) and rebuilds the same string from server rows
                ' to find the selection.
                view.Columns.Add("_key", GetType(String))
                Dim pick As Integer = 0
                For Each row As System.Data.DataRow In tbl.Rows
                    ' pick counts only the rows kept here, so the status text reports this subject
                    ' alone.
                    If row("code").ToString() <> Context.Curriculum.SubjectCode Then Continue For
                    pick = pick + 1
                    Dim ban As String = row("ban").ToString()

                    ' For example, school "A" with ban "3" and gHaknyun 2 gives "A 2학년". A
                    ' non-numeric ban is shown as it stands. With the filter on, the label becomes
                    ' FormatBanName(ban) instead.
                    Dim clsnameStr As String = row("school").ToString() & " " & If(IsNumeric(ban), AppSettings.gHaknyun & "학년", ban)
                    If FilterCheckBox.Checked Then clsnameStr = FormatBanName(ban)
                    Dim pub As String = row("pub").ToString().Trim()
                    ' The mismatch is flagged only when both our approval and the row's publisher
                    ' are non-empty and differ. The blank-to-"-" replacement comes after this
                    ' test, so a blank publisher is never flagged.
                    Dim diffPub As Boolean = (Context.Curriculum.Approval <> "" AndAlso pub <> "" AndAlso pub <> Context.Curriculum.Approval)
                    If pub = "" Then pub = "-"
                    If diffPub Then
                        pub = "⚠ " & pub
                        warnIdx.Add(view.Rows.Count)
                    End If

                    ' Values must follow the header order above, with the key last.
                    view.Rows.Add(clsnameStr, Context.Curriculum.Semester, row("name").ToString(), pub, row("time").ToString(),
                                  row("rowCount").ToString() & "차시", row("down").ToString() & "번",
                                  row("sido").ToString() & vbTab & row("school").ToString() & vbTab & ban)
                Next
                ResultGrid.DataSource = view
                ' Widths and styles are set by column position, so reordering the headers means
                ' updating these indexes, the publisher index 3 below, and key index 7 in
                ' ReceiveCurriculum.
                If ResultGrid.Columns.Count > 0 Then
                    ResultGrid.Columns(0).Width = 156
                    ResultGrid.Columns(1).Width = 60
                    ResultGrid.Columns(2).Width = 80
                    ResultGrid.Columns(3).Width = 100
                    ResultGrid.Columns(4).AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.Fill
                    ResultGrid.Columns(5).Width = 70
                    ResultGrid.Columns(6).Width = 98
                    ResultGrid.Columns(7).Visible = False

                    For Each gc As System.Windows.Forms.DataGridViewColumn In ResultGrid.Columns
                        gc.DefaultCellStyle.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleCenter
                    Next
                    For Each ri As Integer In warnIdx
                        ' The bounds check guards the warning index against the grid's actual row
                        ' count before styling.
                        If ri < ResultGrid.Rows.Count Then
                            ResultGrid.Rows(ri).Cells(3).Style.ForeColor = Color.FromArgb(200, 60, 60)
                        End If
                    Next
                End If
                Dim subWord As String = Context.Curriculum.SubjectName
                ' Zero matches gives the "no material yet" text; otherwise the count is shown with
                ' a prompt to pick one.
                StatusLabel.Text = If(pick = 0,
                                 "아직 올라온 " & Context.Curriculum.Semester & " " & subWord & " 자료가 없습니다.",
                                 Context.Curriculum.Semester & " " & subWord & " 자료 " & pick & "건 — 받을 것을 고르세요")
            Catch ex As System.Exception
                ' Failures go to the status label, not a message box, so loading never pops a
                ' dialog.
                StatusLabel.Text = "목록 오류: " & ex.Message
            End Try
        End Sub

        Friend Sub OnShareClick(ByVal sender As Object, ByVal e As System.EventArgs)
            ShareCurriculum()
        End Sub

        ''' <summary>
        ''' Unsaved edits are saved first so the upload reflects the sheet as currently edited.
        ''' fullCol is true for sheets of 60 columns or fewer; ReceiveCurriculum uses the same test,
        ''' so a sheet is extracted and applied in the same mode.
        ''' </summary>
        Friend Sub ShareCurriculum()
            Try
                If Context.Curriculum.EditForm.isDirty Then Context.Curriculum.EditForm.OnSave(Nothing, Nothing)   ' 진행 중 양식까지 올라감
                Dim sv As SheetView = Context.Curriculum.EditForm.fpSpread.ActiveSheet
                Dim fullCol As Boolean = (sv.ColumnCount <= 60)
                Dim tbl As System.Data.DataTable = CurriculumSeedBuilder.ExtractRowsFromGrid(sv, fullCol)
                ' A null or empty extraction sends nothing and only informs the user.
                If tbl Is Nothing OrElse tbl.Rows.Count = 0 Then EduMsg.Show(Context.ParentForm, "올릴 내용이 없습니다.", "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
                Dim name As String = Context.Curriculum.SubjectName
                If EduMsg.Show(Context.ParentForm, name & " " & tbl.Rows.Count & "차시를 공유합니다. 계속할까요?", "올리기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Return

                ' In a VB If, a Nullable(Of Boolean) that is still Nothing counts as False, so a
                ' call that never assigns ok takes the failure branch.
                Dim ok As System.Nullable(Of Boolean) = Nothing
                EduBusy.Run(Context.ParentForm, "과목 공유", Sub(cx)
                                                                 cx.Step("올리는 중입니다…", 0, 0)
                                                                 ok = EduApiClient.CurriShareSave(Context.Curriculum.Province, Context.Curriculum.SchoolName, Context.Curriculum.SchoolId, AppSettings.gHaknyun, Context.Curriculum.Semester, Context.Curriculum.SubjectCode, Context.Curriculum.SubjectName, Context.Curriculum.Approval, Context.Curriculum.Year, tbl)
                                                             End Sub, False)
                If ok Then
                    EduMsg.Show(Context.ParentForm, "올렸습니다 — " & name & " " & tbl.Rows.Count & "차시", "올리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    ' OnCompleted runs only after a successful upload.
                    OnCompleted.Invoke()
                Else
                    ' The server's last error text is appended after a blank line only when it is
                    ' non-empty.
                    Dim why As String = EduApiClient.LastCurriShareError
                    EduMsg.Show(Context.ParentForm, "올리지 못했습니다." & If(why = "", "", vbCrLf & vbCrLf & why), "올리기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
            Catch ex As System.Exception
                EduMsg.Show(Context.ParentForm, "올리기 오류: " & ex.Message, "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        Friend Sub OnReceiveClick(ByVal sender As Object, ByVal e As System.EventArgs)
            ReceiveCurriculum()
        End Sub

        Friend Sub ReceiveCurriculum()
            Try
                ' A selected row is required because its hidden key identifies the plan to
                ' download.
                If ResultGrid.CurrentRow Is Nothing OrElse ResultGrid.CurrentRow.Index < 0 Then
                    EduMsg.Show(Context.ParentForm, "받을 자료를 목록에서 골라 주세요.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Return
                End If
                ' The list is fetched again with the same filter arguments as LoadSharedList. The
                ' selected grid row is matched by its hidden sido/school/ban key to the server row
                ' with this subject code.
                Dim key As String = System.Convert.ToString(ResultGrid.CurrentRow.Cells(7).Value)
                Dim tbl As System.Data.DataTable = EduApiClient.CurriShareList(AppSettings.gHaknyun, Context.Curriculum.Semester, Context.Curriculum.Year, If(FilterCheckBox.Checked, Context.Curriculum.Province, ""), If(FilterCheckBox.Checked, Context.Curriculum.SchoolName, ""))
                ' Unlike LoadSharedList, a failed refetch here returns without any message.
                If tbl Is Nothing Then Return
                Dim picked As System.Data.DataRow = Nothing
                Dim idx As Integer = -1
                ' Only rows whose code equals SubjectCode are counted, as when the grid was
                ' filled. If the selected plan is no longer on the server, none is picked and
                ' the method returns silently.
                For Each row As System.Data.DataRow In tbl.Rows
                    If row("code").ToString() <> Context.Curriculum.SubjectCode Then Continue For
                    idx = idx + 1
                    If row("sido").ToString() & vbTab & row("school").ToString() & vbTab & row("ban").ToString() = key Then
                        picked = row
                        Exit For
                    End If
                Next
                If picked Is Nothing Then Return
                Dim code As String = picked("code").ToString()
                ' Because of the code filter, code always equals SubjectCode. The check asks
                ' whether the edit form currently shows another subject's tab, which then has to
                ' be opened before the sheet is overwritten.
                If code <> Context.Curriculum.EditForm.currentSubject Then
                    If Not Context.Curriculum.EditForm.allTabButtons.ContainsKey(code) Then
                        EduMsg.Show(Context.ParentForm, "'" & picked("name").ToString() & "' 탭을 이 화면에서 찾지 못했습니다." & vbCrLf & "그 과목 탭을 직접 연 뒤 다시 받아 주세요.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        Return
                    End If
                    ' Pending edits on the old tab are saved before switching, so they are not
                    ' lost when the tab changes.
                    If Context.Curriculum.EditForm.isDirty Then Context.Curriculum.EditForm.OnSave(Nothing, Nothing)
                    Context.Curriculum.EditForm.allTabButtons(code).PerformClick()
                    ' Processes queued window messages so the tab switch settles before the active
                    ' sheet is read below.
                    System.Windows.Forms.Application.DoEvents()
                End If
                Dim pub As String = picked("pub").ToString().Trim()
                Dim warn As String = ""
                ' Same mismatch rule as the ⚠ marking in LoadSharedList, turned into an extra line
                ' in the confirmation text.
                If Context.Curriculum.Approval <> "" AndAlso pub <> "" AndAlso pub <> Context.Curriculum.Approval Then warn = vbCrLf & "⚠ 검인정이 다릅니다 — 이 자료: " & pub & " · 우리 학교: " & Context.Curriculum.Approval
                If EduMsg.Show(Context.ParentForm, "'" & FormatBanName(picked("ban").ToString()) & "' 선생님 " & Context.Curriculum.SubjectName & " 자료를 받습니다 — 기존 내용이 변경됩니다." & warn & vbCrLf & "계속할까요?", "받기", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> System.Windows.Forms.DialogResult.Yes Then Return
                ' A failure of the snapshot before overwriting is swallowed so it cannot block
                ' receiving.
                Try
                    Context.Curriculum.EditForm.TakeSnapshot()
                Catch
                End Try
                Dim got As System.Tuple(Of System.Data.DataTable, String) = Nothing
                EduBusy.Run(Context.ParentForm, "과목 공유", Sub(cx)
                                                                 cx.Step("자료를 받는 중입니다…", 0, 0)
                                                                 ' The source is chosen by the picked row's sido,
                                                                 ' school and ban, while grade, semester, subject and
                                                                 ' year come from our own context.
                                                                 got = EduApiClient.CurriShareGet(picked("sido").ToString(), picked("school").ToString(), picked("ban").ToString(), AppSettings.gHaknyun, Context.Curriculum.Semester, Context.Curriculum.SubjectCode, Context.Curriculum.Year)
                                                             End Sub, False)
                ' Only Item1, the rows, is used. A null tuple, null table or zero rows all count
                ' as failure before the sheet is touched.
                If got Is Nothing OrElse got.Item1 Is Nothing OrElse got.Item1.Rows.Count = 0 Then
                    EduMsg.Show(Context.ParentForm, "자료를 받지 못했습니다.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End If
                Dim sv As SheetView = Context.Curriculum.EditForm.fpSpread.ActiveSheet
                Dim fullCol As Boolean = (sv.ColumnCount <= 60)
                CurriculumSeedBuilder.ApplyRowsToGrid(sv, got.Item1, fullCol, Nothing)
                ' Both flags are set so the following OnSave treats the applied rows as a real
                ' change.
                Context.Curriculum.EditForm.isDirty = True
                Context.Curriculum.EditForm._cellChangedSinceSnap = True
                Try
                    ' A save error is reported and stops before the completion message and
                    ' DialogResult.
                    Context.Curriculum.EditForm.OnSave(Nothing, Nothing)
                Catch saveEx As System.Exception
                    EduMsg.Show(Context.ParentForm, "저장 오류: " & saveEx.Message, "받기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    Return
                End Try
                EduMsg.Show(Context.ParentForm, "다운로드 완료 — " & got.Item1.Rows.Count & "차시 (저장됨)", "받기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Setting DialogResult on the parent form closes it when it is shown modally.
                Context.ParentForm.DialogResult = System.Windows.Forms.DialogResult.OK
            Catch ex As System.Exception
                EduMsg.Show(Context.ParentForm, "받기 오류: " & ex.Message, "받기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        Friend Sub OnWithdrawClick(ByVal sender As Object, ByVal e As System.EventArgs)
            WithdrawCurriculum()
        End Sub

        ''' <summary>
        ''' Asks for confirmation, then deletes by this school's own province, name, id, grade,
        ''' semester, subject and year. Nothing selected in the grid is involved.
        ''' </summary>
        Friend Sub WithdrawCurriculum()
            Try
                If EduMsg.Show(Context.ParentForm, "내가 올린 " & Context.Curriculum.SubjectName & " 자료를 내립니다. 계속할까요?", "내리기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Return
                Dim ok As System.Nullable(Of Boolean) = Nothing
                EduBusy.Run(Context.ParentForm, "과목 공유", Sub(cx)
                                                                 cx.Step("내리는 중입니다…", 0, 0)
                                                                 ok = EduApiClient.CurriShareDelete(Context.Curriculum.Province, Context.Curriculum.SchoolName, Context.Curriculum.SchoolId, AppSettings.gHaknyun, Context.Curriculum.Semester, Context.Curriculum.SubjectCode, Context.Curriculum.Year)
                                                             End Sub, False)
                If ok Then
                    EduMsg.Show(Context.ParentForm, "내렸습니다.", "내리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    OnCompleted.Invoke()
                Else
                    ' A false or missing result is shown as information, with a hint that there
                    ' may have been no upload.
                    EduMsg.Show(Context.ParentForm, "내리지 못했습니다(올린 자료가 없을 수 있습니다).", "내리기", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            Catch ex As System.Exception
                EduMsg.Show(Context.ParentForm, "내리기 오류: " & ex.Message, "내리기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End Sub

        Friend Sub OnNotifyChanged(ByVal sender As Object, ByVal e As System.EventArgs)
            NotifyChanged()
        End Sub

        ''' <summary>
        ''' Does no work itself; it only raises OnCompleted. RefreshList below does the same.
        ''' </summary>
        Friend Sub NotifyChanged()
            OnCompleted.Invoke()
        End Sub

        Friend Sub OnRefreshRequested(ByVal sender As Object, ByVal e As System.EventArgs)
            RefreshList()
        End Sub

        Friend Sub RefreshList()
            OnCompleted.Invoke()
        End Sub
    End Class

    '1.받기, 2.올리기, 3. 내리기 - 공통
    Friend NotInheritable Class CurriculumInfo
        Public SubjectName As String
        Public Semester As String
        Public Year As String
        Public Province As String
        Public SchoolName As String
        Public SubjectCode As String
        Public Approval As String
        Public SchoolId As String
        Public EditForm As EduCurriculumEditForm
        ''' <summary>
        ''' Copies the eight string fields but not EditForm, which must be set separately before
        ''' share actions use Context.Curriculum.EditForm. A Nothing source leaves every field
        ''' Nothing.
        ''' </summary>
        Public Sub New(ByVal src As CurriculumInfo)
            If src IsNot Nothing Then
                Me.SubjectName = src.SubjectName
                Me.Semester = src.Semester
                Me.Year = src.Year
                Me.Province = src.Province
                Me.SchoolName = src.SchoolName
                Me.SubjectCode = src.SubjectCode
                Me.Approval = src.Approval
                Me.SchoolId = src.SchoolId
            End If
        End Sub
    End Class

    Friend NotInheritable Class ShareContext
        Public ParentForm As EduXtraForm
        Public Curriculum As CurriculumInfo
        ''' <summary>
        ''' Only ParentForm is copied; Curriculum stays Nothing until assigned.
        ''' </summary>
        Public Sub New(ByVal src As ShareContext)
            If src IsNot Nothing Then Me.ParentForm = src.ParentForm
        End Sub
    End Class

    Friend NotInheritable Class RedrawState
        Public RedrawFlag As System.IntPtr

        ''' <summary>
        ''' Sends WM_SETREDRAW to hWnd with RedrawFlag as wParam, where zero turns drawing off and
        ''' nonzero turns it on. lParam is ignored, and the function always returns True.
        ''' </summary>
        Friend Function SetRedrawForWindow(ByVal hWnd As System.IntPtr, ByVal lParam As System.IntPtr) As Boolean
            EduCurriculumEditForm.SendMessage(hWnd, WM_SETREDRAW, RedrawFlag, System.IntPtr.Zero)
            Return True
        End Function
    End Class

    Friend NotInheritable Class DeptDialogState
        Public Sheet As SheetView
        Public Holder As DeptDialogHost
        ''' <summary>
        ''' Copies Sheet only; Holder must be assigned afterwards.
        ''' </summary>
        Public Sub New(ByVal src As DeptDialogState)
            If src IsNot Nothing Then Me.Sheet = src.Sheet
        End Sub

        Friend Sub OnSaveSubjectsClick(ByVal sender As Object, ByVal e As System.EventArgs)
            SaveSubjectNames()
        End Sub

        ''' <summary>
        ''' Reads column 1 from row 1 to the last row, skipping row 0, trims each value and drops
        ''' blanks. It stores the names as one "|"-joined setting and then closes the dialog with
        ''' OK. For example, cells "국어", "" and " 수학 " store "국어|수학".
        ''' </summary>
        Friend Sub SaveSubjectNames()
            Dim names As New System.Collections.Generic.List(Of String)()
            For r As Integer = 1 To Sheet.RowCount - 1
                Dim v As String = If(Sheet.Cells(r, 1).Value, "").ToString().Trim()
                If v <> "" Then names.Add(v)
            Next
            EasyEduDb.SetSetting("업무부서목록", String.Join("|", names))
            Holder.Form.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub
    End Class

    Friend NotInheritable Class DeptDialogHost
        Public Form As System.Windows.Forms.Form
        Public Sub New(ByVal src As DeptDialogHost)
            If src IsNot Nothing Then Me.Form = src.Form
        End Sub
    End Class

    Friend NotInheritable Class CloseHandler
        Public Form As System.Windows.Forms.Form

        Friend Sub OnCloseClick(ByVal sender As Object, ByVal e As System.EventArgs)
            CloseForm()
        End Sub

        ''' <summary>
        ''' Closes the form held in Form.
        ''' </summary>
        Friend Sub CloseForm()
            Form.Close()
        End Sub
    End Class

    Friend NotInheritable Class BlankRowInsertState
        Public BlankSubjects As System.Collections.Generic.List(Of String)
        Public RowIndex As Integer
        Public Form As EduCurriculumEditForm
        ''' <summary>
        ''' Copies the subject list reference and RowIndex; Form must be set separately before
        ''' ShowBlankWarning runs.
        ''' </summary>
        Public Sub New(ByVal src As BlankRowInsertState)
            If src IsNot Nothing Then
                Me.BlankSubjects = src.BlankSubjects
                Me.RowIndex = src.RowIndex
            End If
        End Sub

        ''' <summary>
        ''' Lists the count and each blank entry, then moves the active cell to column 29 of
        ''' RowIndex and centers it in view. Any exception is swallowed, so the warning never
        ''' throws.
        ''' </summary>
        Friend Sub ShowBlankWarning()
            Try
                EduMsg.Show("교과 빈 줄이 " & BlankSubjects.Count & "개 있어 저장할 수 없습니다 — 채워 주세요." & vbCrLf & String.Join(vbCrLf, BlankSubjects), "교과 빈 줄 확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Form.fpSpread.ActiveSheet.SetActiveCell(RowIndex, 29)
                Form.fpSpread.ShowActiveCell(VerticalPosition.Center, HorizontalPosition.Center)
            Catch
            End Try
        End Sub
    End Class

    Partial Friend NotInheritable Class AutoNavigationRunner
        ''' <summary>
        ''' Index, Messages and StepTimer hold the runner's progress through its messages and the
        ''' timer that drives it.
        ''' </summary>
        Public Index As Integer
        Public Messages As String()
        Public StepTimer As System.Windows.Forms.Timer
        Public Form As EduCurriculumEditForm

        ''' <summary>
        ''' Forwards each timer tick to Step.
        ''' </summary>
        Friend Sub OnTimerTick(ByVal sender As Object, ByVal e As System.EventArgs)
            [Step]()
        End Sub
    End Class

End Class
End Namespace
