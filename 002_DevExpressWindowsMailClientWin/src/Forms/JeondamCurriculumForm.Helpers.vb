' Small helper objects that carry state from the curriculum form into event handlers and
' background jobs. The handler classes hold a reference to the form and forward right-clicks,
' scrolls and menu clicks to its members. The match and filter classes compare an Assign's Code,
' Grade and Ban with stored values. For sharing, CurriculumShareState owns the dialog's controls
' and a ShareContext whose ShareRequest names the subject and host form. Each list, upload,
' download or delete action builds a job object that points back to that panel, runs it through
' EduBusy.Run, and then reads the result field the job filled in.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class DelegateCache
        Private Function GetGrade(ByVal a As Assign) As Integer
            Return a.Grade
        End Function

        Private Function GetBan(ByVal a As Assign) As Integer
            Return a.Ban
        End Function

        ''' <summary>
        ''' Missing keys become empty text, so a dictionary holding only "id"→"7" yields "id=7
        ''' name=" and never throws KeyNotFoundException.
        ''' </summary>
        Friend Function BuildKeyLabel(ByVal d As Dictionary(Of String, String)) As String
            Return $"id={If(d.ContainsKey("id"), d("id"), "")}" & $" name={If(d.ContainsKey("name"), d("name"), "")}"
        End Function

        Private Function GetCaption(ByVal a As Assign) As String
            Return a.Caption
        End Function

        Private Function GetTitle(ByVal a As Assign) As String
            Return a.Caption
        End Function

        ''' <summary>
        ''' Month and day carry no leading zeros, so March 5 gives "3/5". In a custom format the "/"
        ''' is replaced by the current culture's date separator.
        ''' </summary>
        Friend Function FormatMonthDay(ByVal d As Date) As String
            Return d.ToString("M/d")
        End Function

        Private Function GetLabel(ByVal a As Assign) As String
            Return a.Caption
        End Function

        Private Function GetDay(ByVal e As EventItem) As Date
            Return e.Day
        End Function

        Private Function GetStartPeriod(ByVal e As EventItem) As Integer
            Return e.StartP
        End Function
    End Class

    ''' <summary>
    ''' Ties one unit index to the form so a parameterless event can scroll the form to that unit.
    ''' </summary>
    Friend NotInheritable Class ScrollToUnitHandler
        Public UnitIndex As Integer

        Public Form As JeondamCurriculumForm

        ''' <summary>
        ''' Only UnitIndex is copied; Form must be set after construction, or ScrollFormToUnit fails.
        ''' </summary>
        Public Sub New(ByVal other As ScrollToUnitHandler)
            If other IsNot Nothing Then UnitIndex = other.UnitIndex
        End Sub

        ''' <summary>
        ''' Has the standard EventHandler signature so it can be attached to any event; sender and
        ''' arguments are ignored.
        ''' </summary>
        Friend Sub HandleScroll(ByVal sender As Object, ByVal ev As EventArgs)
            ScrollFormToUnit()
        End Sub

        Friend Sub ScrollFormToUnit()
            Form.ScrollToUnit(UnitIndex)
        End Sub
    End Class

    Friend NotInheritable Class ContextMenuHandler
        Public ContextMenu As ContextMenuStrip

        Public Form As JeondamCurriculumForm

        ''' <summary>
        ''' Only right-clicks on row 1 or later open the menu; row 0 and negative rows are ignored.
        ''' </summary>
        Friend Sub HandleCellClick(ByVal sender As Object, ByVal e As CellClickEventArgs)
            If e.Button <> MouseButtons.Right OrElse e.Row < 1 Then Return
            ' If selecting the clicked cell throws, the error is swallowed and the menu still
            ' opens.
            Try
                Form.fpSpread.ActiveSheet.SetActiveCell(e.Row, e.Column)
            Catch
            End Try

            ' Cursor.Position is in screen coordinates and is converted to the spread's client
            ' coordinates, so the menu appears at the mouse pointer.
            ContextMenu.Show(Form.fpSpread, Form.fpSpread.PointToClient(Cursor.Position))
        End Sub
    End Class

    Friend NotInheritable Class AssignMatchState
        Public Code As String

        Public Grade As Integer

        Public Ban As Integer

        Public Sub New(ByVal other As AssignMatchState)
            If other IsNot Nothing Then
                Code = other.Code
                Grade = other.Grade
                Ban = other.Ban
            End If
        End Sub

        ''' <summary>
        ''' All three fields must be equal. VB string "=" treats Nothing and "" as equal, so a null
        ''' Code matches an empty one.
        ''' </summary>
        Private Function Matches(ByVal a As Assign) As Boolean
            Return a.Code = Code AndAlso a.Grade = Grade AndAlso a.Ban = Ban
        End Function
    End Class

    Friend NotInheritable Class AssignRemoveState
        Public Code As String

        Public Grade As Integer

        Public Ban As Integer

        Public Sub New(ByVal other As AssignRemoveState)
            If other IsNot Nothing Then
                Code = other.Code
                Grade = other.Grade
                Ban = other.Ban
            End If
        End Sub

        Private Function Matches(ByVal a As Assign) As Boolean
            Return a.Code = Code AndAlso a.Grade = Grade AndAlso a.Ban = Ban
        End Function
    End Class

    Friend NotInheritable Class AssignReplaceState
        Public Code As String

        Public Grade As Integer

        Public Ban As Integer

        Public Sub New(ByVal other As AssignReplaceState)
            If other IsNot Nothing Then
                Code = other.Code
                Grade = other.Grade
                Ban = other.Ban
            End If
        End Sub

        Private Function Matches(ByVal a As Assign) As Boolean
            Return a.Code = Code AndAlso a.Grade = Grade AndAlso a.Ban = Ban
        End Function
    End Class

    ''' <summary>
    ''' Holds one Code value that CodeGradeFilterState reads through its CodeState reference.
    ''' </summary>
    Friend NotInheritable Class CodeFilterState
        Public Code As String

        Public Sub New(ByVal other As CodeFilterState)
            If other IsNot Nothing Then Code = other.Code
        End Sub
    End Class

    Friend NotInheritable Class CodeGradeFilterState
        Public Grade As Integer

        Public CodeState As CodeFilterState

        ''' <summary>
        ''' Only Grade is copied; CodeState must be assigned before Matches runs, since Matches
        ''' reads CodeState.Code.
        ''' </summary>
        Public Sub New(ByVal other As CodeGradeFilterState)
            If other IsNot Nothing Then Grade = other.Grade
        End Sub

        ''' <summary>
        ''' Matches on Code and Grade only; Ban is not compared.
        ''' </summary>
        Private Function Matches(ByVal a As Assign) As Boolean
            Return a.Code = CodeState.Code AndAlso a.Grade = Grade
        End Function
    End Class

    ''' <summary>
    ''' Each menu item for a school gets one of these, so its Register and Unregister handlers know
    ''' which SchoolCode and SchoolName they act on.
    ''' </summary>
    Friend NotInheritable Class PublisherMenuContext
        Public SchoolCode As String

        Public SchoolName As String

        Public Form As JeondamCurriculumForm

        Friend Sub HandleUnregisterClick(ByVal sender As Object, ByVal e As EventArgs)
            Unregister()
        End Sub

        ''' <summary>
        ''' The database row is deleted first. The cache entry for the current subject is dropped
        ''' only if that delete did not throw, so the cache does not run ahead of the database.
        ''' </summary>
        Friend Sub Unregister()
            Try
                EasyEduDb.Delete학교검인정선택(Form.thak, SchoolCode, Form.currentSubject, Form.tyear)
                ' The cache is keyed by subject, so this removes the current subject's entry
                ' regardless of SchoolCode. A null cache is skipped.
                If Form._pubCache IsNot Nothing Then Form._pubCache.SchoolByCode.Remove(Form.currentSubject)
                Form.RefreshPublisherButtons()
            Catch ex As Exception
                ' Any failure in the delete, cache update or refresh is shown to the user instead
                ' of being raised.
                EduMsg.Show("등록 해제 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Friend Sub HandleRegisterClick(ByVal sender As Object, ByVal e As EventArgs)
            Register()
        End Sub

        ''' <summary>
        ''' Saves the selection, stores SchoolName in the cache under the current subject, redraws
        ''' the buttons, then asks whether to load the data now.
        ''' </summary>
        Friend Sub Register()
            Try
                EasyEduDb.Save학교검인정선택(Form.thak, SchoolCode, Form.currentSubject, SchoolName, Form.tyear, "")
                If Form._pubCache IsNot Nothing Then Form._pubCache.SchoolByCode(Form.currentSubject) = SchoolName
                Form.RefreshPublisherButtons()
                Dim answer As DialogResult = EduMsg.Show("'" & SchoolName & "' 을(를) 등록했습니다. 자료를 바로 불러올까요?", "지금 적용", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                ' Passes True as the second argument, whereas OriginalPickerContext.LoadSample
                ' passes False for the same method.
                If answer = DialogResult.Yes Then Form.LoadSampleFromDb(SchoolName, True)
            Catch ex As Exception
                EduMsg.Show("등록 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub
    End Class

    Friend NotInheritable Class OriginalPickerContext
        Public SubjectCode As String

        Public Form As JeondamCurriculumForm

        Public Sub New(ByVal other As OriginalPickerContext)
            If other IsNot Nothing Then SubjectCode = other.SubjectCode
        End Sub

        Friend Sub HandleLoadClick(ByVal sender As Object, ByVal e As EventArgs)
            LoadSample()
        End Sub

        ''' <summary>
        ''' Loads using SubjectCode as the key, with the second argument False.
        ''' </summary>
        Friend Sub LoadSample()
            Form.LoadSampleFromDb(SubjectCode, False)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the share dialog's controls and the ShareContext, and carries the upload, download,
    ''' delete and list actions. Context must be set before painting or any action runs, because
    ''' every method reads Context.Info.
    ''' </summary>
    Friend NotInheritable Class CurriculumShareState
        Public Panel As Panel

        Public Title As String

        Public Grid As DataGridView

        Public StatusLabel As Label

        Public OwnOnlyCheck As CheckBox

        Public OnDone As Action

        Public Context As ShareContext

        ''' <summary>
        ''' Context is not copied and must be assigned separately.
        ''' </summary>
        Public Sub New(ByVal other As CurriculumShareState)
            If other IsNot Nothing Then
                Panel = other.Panel
                Title = other.Title
                Grid = other.Grid
                StatusLabel = other.StatusLabel
                OwnOnlyCheck = other.OwnOnlyCheck
                OnDone = other.OnDone
            End If
        End Sub

        Friend Sub PaintHeader(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim br As Rectangle = Panel.ClientRectangle
            ' A zero-width rectangle makes the LinearGradientBrush constructor throw, so painting
            ' stops early while the panel has no width.
            If br.Width <= 0 Then Return
            Using brush As New Drawing2D.LinearGradientBrush(br, Color.FromArgb(54, 142, 206), Color.FromArgb(28, 104, 170), Drawing2D.LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(brush, br)
            End Using

            e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
            ' Both fonts and the extra brush are created per paint and disposed by the Using
            ' blocks.
            Using fontT As New Font("맑은 고딕", 13.5F, FontStyle.Bold), fontS As New Font("맑은 고딕", 9.5F)
                Using brS As New SolidBrush(Color.FromArgb(214, 236, 252))
                    e.Graphics.DrawString("과목 공유(" & Context.Info.DisplayName & ")", fontT, Brushes.White, 20.0F, 8.0F)
                    e.Graphics.DrawString(Title, fontS, brS, 22.0F, 40.0F)
                End Using
            End Using
        End Sub

        ''' <summary>
        ''' Fetches the server list on the busy runner, then rebuilds the grid from a fresh
        ''' six-column string table, filtering by Code when OwnOnlyCheck is ticked.
        ''' </summary>
        Friend Sub RefreshList()
            Try
                Dim fetch As ShareListFetchState = Nothing
                ' Passing Nothing to the copy constructor leaves all fields at their defaults;
                ' Panel is set so RunFetch can reach Context.
                fetch = New ShareListFetchState(fetch) With {.Panel = Me, .Result = Nothing}
                EduBusy.Run(Context.Owner, "과목 공유", AddressOf fetch.RunFetch, False)
                ' The old grid contents are cleared before the null check, so a failed fetch
                ' leaves an empty grid with the error status rather than a stale list.
                Grid.DataSource = Nothing
                Grid.Columns.Clear()
                If fetch.Result Is Nothing Then
                    StatusLabel.Text = "목록을 받지 못했습니다(서버 연결 확인)."
                    Return
                End If

                Dim name As New DataTable()
                For Each label As String In New String() {"올린 이", "학기", "과목", "올린 때", "차시", "받아간 횟수"}
                    name.Columns.Add(label, GetType(String))
                Next

                ' For example, with three server rows coded A, B and A and the own-only box ticked
                ' for A, cnt ends at 2 and only those two rows are shown.
                Dim cnt As Integer = 0
                For Each row As DataRow In fetch.Result.Rows
                    ' DownloadSelected repeats this exact filter to map a grid row back to a
                    ' server row, so the two must stay identical.
                    If OwnOnlyCheck.Checked AndAlso row("code").ToString() <> Context.Info.SubjectCode Then Continue For
                    cnt += 1
                    name.Rows.Add(row("ban").ToString(), Context.Info.Subject, row("name").ToString(), row("time").ToString(), row("rowCount").ToString() & "차시", row("down").ToString() & "번")
                Next

                Grid.DataSource = name
                ' Columns are set by index, which relies on the six columns added above, in that
                ' order.
                If Grid.Columns.Count > 0 Then
                    Grid.Columns(0).Width = 200
                    Grid.Columns(1).Width = 70
                    Grid.Columns(2).Width = 110
                    Grid.Columns(3).AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    Grid.Columns(4).Width = 84
                    Grid.Columns(5).Width = 96
                End If

                Dim text As String = If(OwnOnlyCheck.Checked, Context.Info.DisplayName, "전 과목")
                StatusLabel.Text = If(cnt = 0, "아직 올라온 " & Context.Info.Subject & " " & text & " 자료가 없습니다.", Context.Info.Subject & " " & text & " 자료 " & cnt & "건 — 받을 것을 고르세요")
            Catch ex As Exception
                StatusLabel.Text = "목록 오류: " & ex.Message
            End Try
        End Sub

        Friend Sub HandleUploadClick(ByVal sender As Object, ByVal e As EventArgs)
            UploadSelected()
        End Sub

        ''' <summary>
        ''' Saves pending edits, extracts rows from the active sheet, drops event rows, asks for
        ''' confirmation, then uploads on the busy runner and reports success or the client's last
        ''' error.
        ''' </summary>
        Friend Sub UploadSelected()
            Try
                Dim upload As ShareUploadState = Nothing
                upload = New ShareUploadState(upload)
                upload.Panel = Me
                ' Saving first means the uploaded rows reflect what is stored.
                If Context.Info.Host.isDirty Then Context.Info.Host.OnSave(Nothing, Nothing)

                Dim activeSheet As SheetView = Context.Info.Host.fpSpread.ActiveSheet
                ' True when the sheet has 60 or fewer columns; the same test is used before
                ' ApplyRowsToGrid on download.
                Dim flag As Boolean = activeSheet.ColumnCount <= 60
                upload.UploadRows = CurriculumSeedBuilder.ExtractRowsFromGrid(activeSheet, flag)
                If upload.UploadRows IsNot Nothing Then
                    ' The loop walks backward so that RemoveAt does not shift rows not yet
                    ' visited.
                    For i As Integer = upload.UploadRows.Rows.Count - 1 To 0 Step -1
                        Dim value As Integer = -1
                        ' If _gridRow does not parse, value stays -1 and the row is kept.
                        Integer.TryParse(upload.UploadRows.Rows(i)("_gridRow").ToString(), value)
                        If value >= 0 AndAlso Context.Info.Host.IsEventRow(activeSheet, value) Then upload.UploadRows.Rows.RemoveAt(i)
                    Next
                End If

                If upload.UploadRows Is Nothing OrElse upload.UploadRows.Rows.Count = 0 Then
                    EduMsg.Show(Context.Owner, "올릴 내용이 없습니다.", "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If

                If EduMsg.Show(Context.Owner, Context.Info.DisplayName & " " & upload.UploadRows.Rows.Count & "차시를 공유합니다. 계속할까요?", "올리기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
                ' Succeeded starts as Nothing, and GetValueOrDefault below reads Nothing as False,
                ' so an upload that never sets it counts as a failure.
                upload.Succeeded = Nothing
                EduBusy.Run(Context.Owner, "과목 공유", AddressOf upload.RunUpload, False)
                If upload.Succeeded.GetValueOrDefault() Then
                    EduMsg.Show(Context.Owner, "올렸습니다 — " & Context.Info.DisplayName & " " & upload.UploadRows.Rows.Count & "차시", "올리기", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    OnDone.Invoke()
                    Return
                End If

                ' The error detail is appended after a blank line only when the client recorded a
                ' non-empty message.
                Dim lastCurriShareError As String = EduApiClient.LastCurriShareError
                EduMsg.Show(Context.Owner, "올리지 못했습니다." & If(lastCurriShareError = "", "", vbCrLf & vbCrLf & lastCurriShareError), "올리기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Catch ex As Exception
                EduMsg.Show(Context.Owner, "올리기 오류: " & ex.Message, "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Friend Sub HandleDownloadClick(ByVal sender As Object, ByVal e As EventArgs)
            DownloadSelected()
        End Sub

        ''' <summary>
        ''' The grid holds only display text, so the matching server row is found by fetching the
        ''' list again and walking it with the same filter RefreshList uses.
        ''' </summary>
        Friend Sub DownloadSelected()
            Try
                Dim download As ShareDownloadState = Nothing
                download = New ShareDownloadState(download)
                download.Panel = Me
                If Grid.CurrentRow Is Nothing OrElse Grid.CurrentRow.Index < 0 Then
                    EduMsg.Show(Context.Owner, "받을 자료를 목록에서 골라 주세요.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If

                ' This second fetch runs directly on the calling thread, not through EduBusy.Run.
                ' A null result ends the method without a message.
                Dim dataTable As DataTable = EduApiClient.CurriShareList(Context.Info.Host.thak, Context.Info.Subject, Context.Info.Semester, Context.Info.Region, Context.Info.School)
                If dataTable Is Nothing Then Return
                download.SelectedRow = Nothing
                ' num counts only rows that pass the filter. With rows coded A, B and A, own-only
                ' ticked for A, and grid row 1 selected, num becomes 0 at the first A, skips B,
                ' and becomes 1 at the third row, which is then selected.
                Dim num As Integer = -1
                For Each row As DataRow In dataTable.Rows
                    If OwnOnlyCheck.Checked AndAlso row("code").ToString() <> Context.Info.SubjectCode Then Continue For
                    num += 1
                    If num = Grid.CurrentRow.Index Then
                        download.SelectedRow = row
                        Exit For
                    End If
                Next

                ' If the list changed since RefreshList and the index falls past the end, nothing
                ' is selected and the method returns without a message.
                If download.SelectedRow Is Nothing Then Return
                ' This check matters when own-only is unticked, because rows for other subjects
                ' can then be picked.
                If download.SelectedRow("code").ToString() <> Context.Info.SubjectCode Then
                    EduMsg.Show(Context.Owner, "이 화면의 담당 과목(" & Context.Info.DisplayName & ")만 받을 수 있습니다." & vbCrLf & "위 담당에서 과목을 바꾼 뒤 받아 주세요.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    Return
                End If

                If EduMsg.Show(Context.Owner, "'" & download.SelectedRow("ban").ToString() & "' 자료를 받을까요? 기존 내용이 변경됩니다.", "받기", MessageBoxButtons.YesNo, MessageBoxIcon.Exclamation) <> DialogResult.Yes Then Return
                ' A snapshot is taken before the sheet is overwritten; if it fails, the download
                ' still proceeds.
                Try
                    Context.Info.Host.TakeSnapshot()
                Catch
                End Try

                download.Download = Nothing
                EduBusy.Run(Context.Owner, "과목 공유", AddressOf download.RunDownload, False)
                ' A missing result, a null table or zero rows all count as failure, so an empty
                ' download never overwrites the sheet.
                If download.Download Is Nothing OrElse download.Download.Item1 Is Nothing OrElse download.Download.Item1.Rows.Count = 0 Then
                    EduMsg.Show(Context.Owner, "자료를 받지 못했습니다.", "받기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If

                Dim activeSheet As SheetView = Context.Info.Host.fpSpread.ActiveSheet
                Dim flag As Boolean = activeSheet.ColumnCount <= 60
                CurriculumSeedBuilder.ApplyRowsToGrid(activeSheet, download.Download.Item1, flag, Nothing)
                ' The sheet is marked dirty before renumbering and date filling, so the OnSave
                ' below treats the change as unsaved.
                Context.Info.Host.isDirty = True
                Context.Info.Host.RenumberSeq(activeSheet)
                Context.Info.Host.FillApplyDates()
                ' A save failure here is reported and the dialog stays open. OnSave reports its own
                ' failures and leaves isDirty set.
                Try
                    Context.Info.Host.OnSave(Nothing, Nothing)
                Catch ex As Exception
                    EduMsg.Show(Context.Owner, "저장하지 못했습니다: " & ex.Message, "받기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End Try
                ' The success message and DialogResult are set only when the save cleared isDirty.
                If Context.Info.Host.isDirty Then Return

                EduMsg.Show(Context.Owner, "다운로드 완료 — " & download.Download.Item1.Rows.Count & "차시 (저장됨)", "받기", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                ' On a form shown modally, setting DialogResult closes it with OK.
                Context.Owner.DialogResult = DialogResult.OK
            Catch ex As Exception
                EduMsg.Show(Context.Owner, "받기 오류: " & ex.Message, "받기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Friend Sub HandleRemoveClick(ByVal sender As Object, ByVal e As EventArgs)
            RemoveSelected()
        End Sub

        ''' <summary>
        ''' Asks for confirmation, then runs the delete on the busy runner and reads Removed the
        ''' same way the upload reads Succeeded.
        ''' </summary>
        Friend Sub RemoveSelected()
            Try
                Dim job As ShareDeleteJob = Nothing
                job = New ShareDeleteJob(job) With {.Panel = Me}
                If EduMsg.Show(Context.Owner, "내가 올린 " & Context.Info.DisplayName & " 자료를 내릴까요?", "내리기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
                job.Removed = Nothing
                EduBusy.Run(Context.Owner, "과목 공유", AddressOf job.DeleteSharedCurriculum, False)
                ' Nothing counts as not removed, which gives the "may not exist" message.
                If job.Removed.GetValueOrDefault() Then
                    EduMsg.Show(Context.Owner, "내렸습니다.", "내리기", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                    OnDone.Invoke()
                Else
                    EduMsg.Show(Context.Owner, "내리지 못했습니다(올린 자료가 없을 수 있습니다).", "내리기", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            Catch ex As Exception
                EduMsg.Show(Context.Owner, "내리기 오류: " & ex.Message, "내리기", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        Friend Sub HandleCancelClick(ByVal sender As Object, ByVal e As EventArgs)
            InvokeCancelAction()
        End Sub

        ''' <summary>
        ''' Cancel and Close both just invoke OnDone; the panel does not clear itself here.
        ''' </summary>
        Friend Sub InvokeCancelAction()
            OnDone.Invoke()
        End Sub

        Friend Sub HandleCloseClick(ByVal sender As Object, ByVal e As EventArgs)
            InvokeCloseAction()
        End Sub

        Friend Sub InvokeCloseAction()
            OnDone.Invoke()
        End Sub
    End Class

    ''' <summary>
    ''' Describes the subject being shared and the host form. Every share call reads its fields, and
    ''' the host supplies thak and the spreadsheet.
    ''' </summary>
    Friend NotInheritable Class ShareRequest
        Public DisplayName As String

        Public Subject As String

        Public Semester As String

        Public Region As String

        Public School As String

        Public SubjectCode As String

        Public Publisher As String

        Public Host As JeondamCurriculumForm

        ''' <summary>
        ''' Host is not copied and must be assigned after construction.
        ''' </summary>
        Public Sub New(ByVal other As ShareRequest)
            If other IsNot Nothing Then
                DisplayName = other.DisplayName
                Subject = other.Subject
                Semester = other.Semester
                Region = other.Region
                School = other.School
                SubjectCode = other.SubjectCode
                Publisher = other.Publisher
            End If
        End Sub
    End Class

    Friend NotInheritable Class ShareContext
        Public Owner As EduXtraForm

        Public Info As ShareRequest

        ''' <summary>
        ''' Only Owner is copied; Info must be assigned before the panel uses Context.
        ''' </summary>
        Public Sub New(ByVal other As ShareContext)
            If other IsNot Nothing Then Owner = other.Owner
        End Sub
    End Class

    Friend NotInheritable Class ShareListFetchState
        Public Result As DataTable

        Public Panel As CurriculumShareState

        Public Sub New(ByVal other As ShareListFetchState)
            If other IsNot Nothing Then Result = other.Result
        End Sub

        ''' <summary>
        ''' Runs under EduBusy.Run with its progress context. Result stays Nothing if the client
        ''' returns nothing, which RefreshList reports as a connection failure.
        ''' </summary>
        Friend Sub RunFetch(ByVal cx As EduBusy.Ctx)
            cx.Step("올라온 자료를 찾고 있습니다…", 0, 0)
            Result = EduApiClient.CurriShareList(Panel.Context.Info.Host.thak, Panel.Context.Info.Subject, Panel.Context.Info.Semester, Panel.Context.Info.Region, Panel.Context.Info.School)
        End Sub
    End Class

    Friend NotInheritable Class ShareUploadState
        Public Succeeded As Boolean?

        Public UploadRows As DataTable

        Public Panel As CurriculumShareState

        Public Sub New(ByVal other As ShareUploadState)
            If other IsNot Nothing Then
                Succeeded = other.Succeeded
                UploadRows = other.UploadRows
            End If
        End Sub

        ''' <summary>
        ''' Sends the whole filtered UploadRows table along with the request's region, school,
        ''' publisher and subject fields; the result lands in Succeeded for UploadSelected to read.
        ''' </summary>
        Friend Sub RunUpload(ByVal cx As EduBusy.Ctx)
            cx.Step("올리는 중입니다…", 0, 0)
            Succeeded = EduApiClient.CurriShareSave(Panel.Context.Info.Region, Panel.Context.Info.School, Panel.Context.Info.Publisher, Panel.Context.Info.Host.thak, Panel.Context.Info.Subject, Panel.Context.Info.SubjectCode, Panel.Context.Info.DisplayName, "", Panel.Context.Info.Semester, UploadRows)
        End Sub
    End Class

    Friend NotInheritable Class ShareDownloadState
        Public Download As Tuple(Of DataTable, String)

        Public SelectedRow As DataRow

        Public Panel As CurriculumShareState

        Public Sub New(ByVal other As ShareDownloadState)
            If other IsNot Nothing Then
                Download = other.Download
                SelectedRow = other.SelectedRow
            End If
        End Sub

        ''' <summary>
        ''' The remote item is identified by the selected row's sido, school and ban values plus the
        ''' host's thak and the subject fields. Only Item1 of the returned tuple is used by
        ''' DownloadSelected.
        ''' </summary>
        Friend Sub RunDownload(ByVal cx As EduBusy.Ctx)
            cx.Step("자료를 받는 중입니다…", 0, 0)
            Download = EduApiClient.CurriShareGet(SelectedRow("sido").ToString(), SelectedRow("school").ToString(), SelectedRow("ban").ToString(), Panel.Context.Info.Host.thak, Panel.Context.Info.Subject, Panel.Context.Info.SubjectCode, Panel.Context.Info.Semester)
        End Sub
    End Class

    Partial Friend NotInheritable Class ShareDeleteJob
        ''' <summary>
        ''' Stays Nothing until the delete job sets it; RemoveSelected reads it with
        ''' GetValueOrDefault.
        ''' </summary>
        Public Removed As Boolean?

        Public Panel As CurriculumShareState

        Public Sub New(ByVal other As ShareDeleteJob)
            If other IsNot Nothing Then Removed = other.Removed
        End Sub
    End Class

End Class
End Namespace
