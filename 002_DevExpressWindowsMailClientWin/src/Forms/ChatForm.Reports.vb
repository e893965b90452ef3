' Runs background work for the chat form's report and proposal features and brings each result
' back to the UI thread. A worker method (RunScript, SubmitReport, LoadImage, LoadStatus) does
' blocking work, packs its outcome into a small holder whose back-reference points at the
' originating state, and posts that holder's parameterless method through BeginInvoke so controls
' are touched only on the form's thread. The remaining classes keep the controls and settings of a
' popup (report inbox, screenshot viewer, status dialog, auto-answer dialog) as fields, so their
' event handlers share state without closures. The copy constructors copy most fields but leave
' the back-reference (Owner, Viewer, Loader or Dialog) unset, so callers must assign it.
' ScreenImageLoader and ImageApplier share the viewer's ImageCache, keyed by screen index.
Imports DevExpress.WindowsMailClient.Win.Services
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.IO
Imports System.Text

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm

    Partial Friend NotInheritable Class ApplyProposalState

        ''' <summary>
        ''' Starts powershell.exe on the script named by ProposalTitle, with DiffPath as the working
        ''' directory and the proposal number and action as arguments. It captures the whole UTF-8
        ''' standard output. The run counts as a success only when the exit code is 0 and the
        ''' output, after leading whitespace is trimmed, starts with "OK". For example, exit code 0
        ''' with output "FAIL ..." is still a failure.
        ''' </summary>
        Friend Sub RunScript()
            Dim result As New ScriptResult()
            result.Runner = Me
            result.Output = ""
            result.Succeeded = False
            Try
                Dim psi As New ProcessStartInfo()
                psi.FileName = "powershell.exe"
                psi.Arguments = "-ExecutionPolicy Bypass -NoProfile -File """ & ProposalTitle & """ -Num " & CStr(Proposal.Num) & " -Action " & ActionName
                psi.WorkingDirectory = DiffPath
                psi.UseShellExecute = False
                psi.CreateNoWindow = True
                psi.RedirectStandardOutput = True
                psi.StandardOutputEncoding = Encoding.UTF8
                Using proc As Process = Process.Start(psi)
                ' The output is read to the end before WaitForExit. If the order were reversed, a
                ' script that writes more than the pipe buffer holds would block on its write
                ' while this thread waits for it to exit.
                result.Output = proc.StandardOutput.ReadToEnd()
                proc.WaitForExit()
                result.Succeeded = proc.ExitCode = 0 AndAlso result.Output.TrimStart().StartsWith("OK")
                End Using
            Catch ex As Exception
                ' Any start or read error, such as powershell.exe not being found, leaves
                ' Succeeded False. The exception text goes into Output so the user still sees a
                ' notice.
                result.Output = "FAIL 실행 오류: " & ex.Message
            End Try
            Try
                ' Posts the result to the form's UI thread. The empty Catch drops the result when
                ' BeginInvoke throws because the form's handle is gone, for example after the form
                ' was closed.
                Form.BeginInvoke(New UiCallback(AddressOf result.ApplyResult))
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Carries a script outcome across to the UI thread. Runner gives ApplyResult access to the
    ''' form, the proposal and the action name.
    ''' </summary>
    Friend NotInheritable Class ScriptResult
        Public Succeeded As Boolean
        Public Output As String
        Public Runner As ApplyProposalState

        ''' <summary>
        ''' Runs on the UI thread and resets the cursor whatever the outcome. On success, the action
        ''' "approve" maps to one status string and every other action to the other. The local
        ''' suggestStatus entry changes only when a report password is stored and
        ''' TrySetSuggestStatus succeeds, so the local map is not updated ahead of the server. The
        ''' trimmed script output is always shown as a notice.
        ''' </summary>
        Friend Sub ApplyResult()
            Runner.Form.Cursor = Cursors.Default
            If Succeeded Then
                Dim status As String = If(Runner.ActionName = "approve", "반영", "확인완료")
                Dim pw As String = Runner.Form.LoadReportPw()
                If Not String.IsNullOrEmpty(pw) AndAlso Runner.Form.TrySetSuggestStatus(Runner.Proposal.Num, status, pw) Then
                    ' Writes the new status under suggestStatusLock, the lock object the form
                    ' provides for this dictionary. RenderAll then redraws with the changed entry.
                    SyncLock Runner.Form.suggestStatusLock
                        Runner.Form.suggestStatus(Runner.Proposal.Num) = status
                    End SyncLock
                    Runner.Form.RenderAll(False)
                End If
            End If
            Runner.Form.ShowNotice(Output.Trim())
        End Sub
    End Class

    ''' <summary>
    ''' Holds a badge count so that SetReportBadge can be reached through a parameterless method
    ''' that matches the UiCallback shape.
    ''' </summary>
    Friend NotInheritable Class BadgeUpdater
        Public BadgeCount As Integer
        Public Owner As ChatForm

        Friend Sub UpdateBadge()
            Owner.SetReportBadge(BadgeCount)
        End Sub
    End Class

    Friend NotInheritable Class ReportMessageState
        Public MessageNum As Long
        Public ReportReason As String
        Public Owner As ChatForm

        ''' <summary>
        ''' Calls ReportMessage on the calling thread with the message number, the reason and this
        ''' client's sender key. The Boolean result goes to ShowReportResult on Owner's UI thread.
        ''' If BeginInvoke fails, the result is silently dropped.
        ''' </summary>
        Friend Sub SubmitReport()
            Dim notifier As New ReportResultNotifier()
            notifier.Submitter = Me
            notifier.Reported = ServerApiClient.ReportMessage(MessageNum, ReportReason, ChatWebApi.MySenderKey(), "")
            Try
                Owner.BeginInvoke(New UiCallback(AddressOf notifier.ShowReportResult))
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class ReportResultNotifier
        Public Reported As Boolean
        Public Submitter As ReportMessageState

        ''' <summary>
        ''' Shows the thank-you notice when the server accepted the report, and the retry notice
        ''' otherwise.
        ''' </summary>
        Friend Sub ShowReportResult()
            Submitter.Owner.ShowNotice(If(Reported, "신고가 접수되었습니다. 감사합니다.", "신고 실패 — 잠시 후 다시 시도하세요."))
        End Sub
    End Class

    ''' <summary>
    ''' Keeps the report inbox popup's controls, theme colours and list key for the popup's event
    ''' handlers.
    ''' </summary>
    Friend NotInheritable Class ReportInboxState
        Public IsDarkTheme As Boolean
        Public PreviewForm As Form
        Public ReportList As FlowLayoutPanel
        Public ListKey As String
        Public TextColor As Color
        Public CardColor As Color
        Public OnChanged As Action
        Public Owner As ChatForm

        ''' <summary>
        ''' Copies every field except Owner, which the caller must set before LoadReportCards runs.
        ''' </summary>
        Public Sub New(other As ReportInboxState)
            If other IsNot Nothing Then
                IsDarkTheme = other.IsDarkTheme
                PreviewForm = other.PreviewForm
                ReportList = other.ReportList
                ListKey = other.ListKey
                TextColor = other.TextColor
                CardColor = other.CardColor
                OnChanged = other.OnChanged
            End If
        End Sub

        ''' <summary>
        ''' Draws a 1-pixel rounded outline with radius 14 in a theme-dependent colour. Width - 1
        ''' and Height - 1 keep the right and bottom edges inside the paintable area.
        ''' </summary>
        Friend Sub PaintBorder(s As Object, ev As PaintEventArgs)
            ev.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using pn As New Pen(If(IsDarkTheme, Color.FromArgb(72, 84, 110), Color.FromArgb(208, 215, 226)), 1.0F)
                Using path As GraphicsPath = RoundedPath(New Rectangle(0, 0, PreviewForm.Width - 1, PreviewForm.Height - 1), 14)
                    ev.Graphics.DrawPath(pn, path)
                End Using
            End Using
        End Sub

        Friend Sub HandleKeyDown(s As Object, ev As KeyEventArgs)
            If ev.KeyCode = Keys.Escape Then PreviewForm.Close()
        End Sub

        ''' <summary>
        ''' Rebuilds the inbox list. It removes and disposes the existing controls, fetches the
        ''' reports for ListKey, and adds either one card per report or a single centred placeholder
        ''' label. OnChanged and ListKey are passed into each card so card actions can trigger
        ''' another reload.
        ''' </summary>
        Friend Sub LoadReportCards()
            ' Counts down because RemoveAt shifts later controls to lower indices, and counting
            ' down keeps each i pointing at a control that is still present. Dispose frees each
            ' control's handle and resources, which removal alone does not.
            For i As Integer = ReportList.Controls.Count - 1 To 0 Step -1
                Dim ctrl As Control = ReportList.Controls(i)
                Try
                    ReportList.Controls.RemoveAt(i)
                    ctrl.Dispose()
                Catch
                End Try
            Next
            Dim items As List(Of ServerApiClient.ReportItem) = Nothing
            ' A failed fetch leaves items Nothing, so a network error shows the same placeholder
            ' as an empty inbox.
            Try
                items = ServerApiClient.ReportsApi(ListKey)
            Catch
            End Try
            If items Is Nothing OrElse items.Count = 0 Then
                ReportList.Controls.Add(New Label With {.Text = "접수된 신고가 없습니다.", .AutoSize = False, .Size = New Size(540, 44), .Font = New Font("맑은 고딕", 10.5F), .ForeColor = TextColor, .BackColor = Color.Transparent, .TextAlign = ContentAlignment.MiddleCenter})
            Else
                For Each item As ServerApiClient.ReportItem In items
                    ReportList.Controls.Add(Owner.MakeReportCard(item, IsDarkTheme, CardColor, TextColor, OnChanged, ListKey))
                Next
            End If
        End Sub

        ''' <summary>
        ''' Both handlers only close the popup. Whatever is hooked to the form's closing then runs.
        ''' </summary>
        Friend Sub OnCloseRequested(sender As Object, e As EventArgs)
            CloseForm()
        End Sub

        Friend Sub CloseForm()
            PreviewForm.Close()
        End Sub
    End Class

    ''' <summary>
    ''' Handles the buttons on one report card. Delete asks for confirmation first and Ignore does
    ''' not. Both send the report id and message number with the processor key, and call OnResolved
    ''' only when the server accepts.
    ''' </summary>
    Friend NotInheritable Class ReportActionHandler
        Public Report As ServerApiClient.ReportItem
        Public ProcessorKey As String
        Public OnResolved As Action
        Public Owner As ChatForm

        Friend Sub OnDeleteClicked(sender As Object, e As EventArgs)
            DeleteReport()
        End Sub

        ''' <summary>
        ''' Returns without contacting the server if the confirmation is declined. A failed
        ''' ResolveReportApi call only shows a retry notice, so the card stays as it was.
        ''' </summary>
        Friend Sub DeleteReport()
            If Not Owner.ShowConfirm("이 글을 삭제하고 신고를 처리할까요?" & vbCrLf & "작성자 화면에도 '삭제된 글'로 표시됩니다.", "신고 처리", True) Then Return
            If ServerApiClient.ResolveReportApi(Report.Id, Report.MsgNum, "delete", ProcessorKey) Then
                OnResolved.Invoke()
            Else
                Owner.ShowNotice("처리 실패 — 잠시 후 다시 시도하세요.")
            End If
        End Sub

        Friend Sub OnIgnoreClicked(sender As Object, e As EventArgs)
            IgnoreReport()
        End Sub

        ''' <summary>
        ''' Sends "ignore" straight away without confirmation. Success and failure are handled the
        ''' same way as in DeleteReport.
        ''' </summary>
        Friend Sub IgnoreReport()
            If ServerApiClient.ResolveReportApi(Report.Id, Report.MsgNum, "ignore", ProcessorKey) Then
                OnResolved.Invoke()
            Else
                Owner.ShowNotice("처리 실패 — 잠시 후 다시 시도하세요.")
            End If
        End Sub
    End Class

    ''' <summary>
    ''' Holds the screenshot viewer's controls and position. CurrentIndex indexes ScreenList, and
    ''' ImageCache maps a screen index to its downloaded image so that revisiting a screen skips the
    ''' download.
    ''' </summary>
    Friend NotInheritable Class ReportViewer
        Public ButtonPanel As Panel
        Public ViewerForm As Form
        Public CloseButton As Button
        Public ReporterButton As Button
        Public SaveButton As Button
        Public ZoomButton As Button
        Public NextButton As Button
        Public PrevButton As Button
        Public ScreenList As List(Of ChatMsg)
        Public CloseCallback As UiCallback
        Public PositionLabel As Label
        Public CurrentIndex As Integer
        Public ImageCache As Dictionary(Of Integer, Image)
        Public ImageBox As PictureBox
        Public OnIndexChanged As Action
        Public ReportKey As String
        Public ReporterKey As String
        Public Owner As ChatForm

        ''' <summary>
        ''' Copies every field except Owner. SaveImage and ShowReporterView need Owner set.
        ''' </summary>
        Public Sub New(other As ReportViewer)
            If other IsNot Nothing Then
                ButtonPanel = other.ButtonPanel
                ViewerForm = other.ViewerForm
                CloseButton = other.CloseButton
                ReporterButton = other.ReporterButton
                SaveButton = other.SaveButton
                ZoomButton = other.ZoomButton
                NextButton = other.NextButton
                PrevButton = other.PrevButton
                ScreenList = other.ScreenList
                CloseCallback = other.CloseCallback
                PositionLabel = other.PositionLabel
                CurrentIndex = other.CurrentIndex
                ImageCache = other.ImageCache
                ImageBox = other.ImageBox
                OnIndexChanged = other.OnIndexChanged
                ReportKey = other.ReportKey
                ReporterKey = other.ReporterKey
            End If
        End Sub

        ''' <summary>
        ''' Makes a flat 30-pixel-high button at y = 8, anchored top-right, and adds it to
        ''' ButtonPanel. The x passed in is overwritten by LayoutButtons.
        ''' </summary>
        Friend Function CreateButton(t As String, w As Integer, x As Integer) As Button
            Dim btn As New Button With {.Text = t, .Size = New Size(w, 30), .Location = New Point(x, 8), .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(52, 60, 74), .ForeColor = Color.FromArgb(225, 232, 242), .Font = New Font("맑은 고딕", 10.5F), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter, .Anchor = AnchorStyles.Top Or AnchorStyles.Right}
            btn.FlatAppearance.BorderSize = 0
            ButtonPanel.Controls.Add(btn)
            Return btn
        End Function

        ''' <summary>
        ''' Places the buttons from right to left, starting 14 pixels from the right edge with
        ''' 8-pixel gaps. For example, with width 800 and a 70-wide Close button, Close.Left is 716
        ''' and the next button ends at 708. Prev and Next are positioned even when hidden, so their
        ''' space stays reserved.
        ''' </summary>
        Friend Sub LayoutButtons()
            Dim rx As Integer = ViewerForm.ClientSize.Width - 14
            For Each btn As Button In New Button() {CloseButton, ReporterButton, SaveButton, ZoomButton, NextButton, PrevButton}
                rx -= btn.Width
                btn.Left = rx
                rx -= 8
            Next
            PrevButton.Visible = ScreenList.Count > 1
            NextButton.Visible = ScreenList.Count > 1
        End Sub

        Friend Sub OnCloseButtonClick(sender As Object, e As EventArgs)
            RaiseClosed()
        End Sub

        Friend Sub RaiseClosed()
            CloseCallback.Invoke()
        End Sub

        ''' <summary>
        ''' Updates the 1-based position label. A cached image is shown at once; otherwise the box
        ''' is cleared and a thread-pool load starts. The loader takes the index and FileId at this
        ''' moment, so later navigation does not change what it downloads. ScreenList must be
        ''' non-empty with CurrentIndex in range.
        ''' </summary>
        Friend Sub ShowScreen()
            Dim loader As New ScreenImageLoader(Nothing)
            loader.Viewer = Me
            PositionLabel.Text = "붙은 화면 " & CStr(CurrentIndex + 1) & " / " & CStr(ScreenList.Count) & "   (" & ScreenList(CurrentIndex).FileName & ")"
            If ImageCache.ContainsKey(CurrentIndex) Then
                ImageBox.Image = ImageCache(CurrentIndex)
            Else
                ImageBox.Image = Nothing
                loader.ScreenIndex = CurrentIndex
                loader.FileId = ScreenList(loader.ScreenIndex).FileId
                Task.Run(New Action(AddressOf loader.LoadImage))
            End If
        End Sub

        Friend Sub OnPreviousClick(sender As Object, e As EventArgs)
            GoPrevious()
        End Sub

        Friend Sub GoPrevious()
            ' Adding Count before Mod keeps the result non-negative, which matters because VB's
            ' Mod keeps the sign of a negative operand. With Count 3 and index 0: (0 - 1 + 3) Mod
            ' 3 = 2. An empty list would make Mod divide by zero.
            CurrentIndex = (CurrentIndex - 1 + ScreenList.Count) Mod ScreenList.Count
            OnIndexChanged.Invoke()
        End Sub

        Friend Sub OnNextClick(sender As Object, e As EventArgs)
            GoNext()
        End Sub

        Friend Sub GoNext()
            ' Wraps forward. With Count 3 and index 2: 3 Mod 3 = 0. OnIndexChanged is expected to
            ' redisplay the screen.
            CurrentIndex = (CurrentIndex + 1) Mod ScreenList.Count
            OnIndexChanged.Invoke()
        End Sub

        Friend Sub OnZoomClick(sender As Object, e As EventArgs)
            ToggleZoom()
        End Sub

        ''' <summary>
        ''' Zoom mode fits the image to the form. AutoSize with Dock None lets the picture box grow
        ''' to the image's full size, and the form's AutoScroll adds scroll bars for it. The caption
        ''' is swapped each time to name the other mode.
        ''' </summary>
        Friend Sub ToggleZoom()
            If ImageBox.SizeMode = PictureBoxSizeMode.Zoom Then
                ImageBox.Dock = DockStyle.None
                ImageBox.SizeMode = PictureBoxSizeMode.AutoSize
                ViewerForm.AutoScroll = True
                ZoomButton.Text = "창에 맞춤"
            Else
                ViewerForm.AutoScroll = False
                ImageBox.SizeMode = PictureBoxSizeMode.Zoom
                ImageBox.Dock = DockStyle.Fill
                ZoomButton.Text = "원본 크기"
            End If
        End Sub

        Friend Sub OnSaveClick(sender As Object, e As EventArgs)
            SaveImage()
        End Sub

        ''' <summary>
        ''' Does nothing when no image is shown, for example while a download is pending. The
        ''' suggested name combines ReportKey and the 1-based index. The file is always written as
        ''' PNG whatever the source format, and any dialog or write error becomes a notice.
        ''' </summary>
        Friend Sub SaveImage()
            Try
                If ImageBox.Image Is Nothing Then Return
                Using dlg As New SaveFileDialog With {.Filter = "PNG 그림|*.png", .FileName = "보고화면_" & ReportKey & "_" & CStr(CurrentIndex + 1) & ".png"}
                    If dlg.ShowDialog(ViewerForm) = DialogResult.OK Then ImageBox.Image.Save(dlg.FileName, ImageFormat.Png)
                End Using
            Catch ex As Exception
                Owner.ShowNotice("저장하지 못했습니다: " & ex.Message)
            End Try
        End Sub

        Friend Sub OnReporterClick(sender As Object, e As EventArgs)
            ShowReporterView()
        End Sub

        Friend Sub ShowReporterView()
            ' Passes the reporter key and report key to Owner's Show보고자화면.
            Owner.Show보고자화면(ReporterKey, ReportKey)
        End Sub

        Friend Sub OnCloseRequest(sender As Object, e As EventArgs)
            CloseViewer()
        End Sub

        Friend Sub CloseViewer()
            ViewerForm.Close()
        End Sub

        ''' <summary>
        ''' Arrow keys go through PerformClick so they follow the same path as a mouse click.
        ''' PerformClick raises nothing on a hidden button, so the arrows do nothing when there is
        ''' only one screen.
        ''' </summary>
        Friend Sub HandleViewerKey(s2 As Object, e2 As KeyEventArgs)
            If e2.KeyCode = Keys.Right Then NextButton.PerformClick()
            If e2.KeyCode = Keys.Left Then PrevButton.PerformClick()
            If e2.KeyCode = Keys.Escape Then ViewerForm.Close()
        End Sub

        Friend Sub OnActivated(sender As Object, e As EventArgs)
            ReleaseTopMost()
        End Sub

        ''' <summary>
        ''' Clears TopMost at activation, so the viewer no longer stays above other windows, and
        ''' then activates it again.
        ''' </summary>
        Friend Sub ReleaseTopMost()
            ViewerForm.TopMost = False
            ViewerForm.Activate()
        End Sub
    End Class

    ''' <summary>
    ''' Downloads one screenshot on a worker thread for the screen index it was created with.
    ''' </summary>
    Friend NotInheritable Class ScreenImageLoader
        Public FileId As Long
        Public ScreenIndex As Integer
        Public Viewer As ReportViewer

        Public Sub New(other As ScreenImageLoader)
            If other IsNot Nothing Then
                FileId = other.FileId
                ScreenIndex = other.ScreenIndex
            End If
        End Sub

        ''' <summary>
        ''' Returns quietly, leaving the box blank, when the download is missing or empty. The
        ''' MemoryStream is left open because GDI+ may read from it for as long as the image lives.
        ''' Every exception, including a decode failure, is swallowed.
        ''' </summary>
        Friend Sub LoadImage()
            Try
                Dim applier As New ImageApplier(Nothing)
                applier.Loader = Me
                Dim file As Tuple(Of String, Byte()) = ChatWebApi.DownloadFile(FileId)
                If file Is Nothing OrElse file.Item2 Is Nothing OrElse file.Item2.Length = 0 Then Return
                applier.LoadedImage = Image.FromStream(New MemoryStream(file.Item2))
                Viewer.ViewerForm.BeginInvoke(New UiCallback(AddressOf applier.ApplyImage))
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Carries a decoded image back to the UI thread together with the loader that fetched it.
    ''' </summary>
    Friend NotInheritable Class ImageApplier
        Public LoadedImage As Image
        Public Loader As ScreenImageLoader

        Public Sub New(other As ImageApplier)
            If other IsNot Nothing Then LoadedImage = other.LoadedImage
        End Sub

        ''' <summary>
        ''' Always stores the image in the cache. It shows the image only if the user is still on
        ''' that screen and the box still exists. For example, if a load for screen 0 finishes after
        ''' the user moved to screen 1, it only fills the cache, and returning to 0 then shows it at
        ''' once.
        ''' </summary>
        Friend Sub ApplyImage()
            Loader.Viewer.ImageCache(Loader.ScreenIndex) = LoadedImage
            If Loader.ScreenIndex = Loader.Viewer.CurrentIndex AndAlso Not Loader.Viewer.ImageBox.IsDisposed Then Loader.Viewer.ImageBox.Image = LoadedImage
        End Sub
    End Class

    ''' <summary>
    ''' Holds the status dialog's controls, theme and sender name for its handlers and for
    ''' LoadStatus.
    ''' </summary>
    Friend NotInheritable Class StatusDialog
        Public DialogForm As Form
        Public ConfirmButton As Button
        Public ContentPanel As Panel
        Public ReportPanel As FlowLayoutPanel
        Public SenderName As String
        Public IsDarkTheme As Boolean
        Public TextColor As Color
        Public CardColor As Color
        Public Owner As ChatForm

        Public Sub New(other As StatusDialog)
            If other IsNot Nothing Then
                DialogForm = other.DialogForm
                ConfirmButton = other.ConfirmButton
                ContentPanel = other.ContentPanel
                ReportPanel = other.ReportPanel
                SenderName = other.SenderName
                IsDarkTheme = other.IsDarkTheme
                TextColor = other.TextColor
                CardColor = other.CardColor
            End If
        End Sub

        Friend Sub OnDialogClosed(sender As Object, e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            DialogForm.Close()
        End Sub

        Friend Sub OnLayoutChanged(sender As Object, e As EventArgs)
            PositionConfirmButton()
        End Sub

        ''' <summary>
        ''' Keeps the confirm button 16 pixels from the panel's right edge, assuming a 100-pixel
        ''' width. A 600-wide panel puts it at x = 484.
        ''' </summary>
        Friend Sub PositionConfirmButton()
            ConfirmButton.Location = New Point(ContentPanel.Width - 100 - 16, 10)
        End Sub

        ''' <summary>
        ''' Fetches up to 300 recent "suggest" messages and the status list, then builds a map from
        ''' message number to status. Null items and non-positive numbers are skipped, a null status
        ''' becomes "", and a later duplicate overwrites an earlier one. Errors are swallowed and
        ''' rendering is posted anyway, so a failure after the messages arrive renders them with a
        ''' partial map.
        ''' </summary>
        Friend Sub LoadStatus()
            Dim renderer As New StatusRenderState(Nothing)
            renderer.Dialog = Me
            renderer.Messages = Nothing
            renderer.StatusByMessage = New Dictionary(Of Long, String)()
            Try
                renderer.Messages = ServerApiClient.RecentMessages("suggest", "", "", 0L, 300)
                Dim statuses As List(Of ServerApiClient.StatusItem) = ServerApiClient.GetSuggestStatus("suggest")
                If statuses IsNot Nothing Then
                    For Each st As ServerApiClient.StatusItem In statuses
                        If st IsNot Nothing AndAlso st.MsgNum > 0L Then renderer.StatusByMessage(st.MsgNum) = If(st.Status, "")
                    Next
                End If
            Catch
            End Try
            Try
                DialogForm.BeginInvoke(New UiCallback(AddressOf renderer.RenderStatus))
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class StatusRenderState
        Public Messages As List(Of ChatMsg)
        Public StatusByMessage As Dictionary(Of Long, String)
        Public Dialog As StatusDialog

        Public Sub New(other As StatusRenderState)
            If other IsNot Nothing Then
                Messages = other.Messages
                StatusByMessage = other.StatusByMessage
            End If
        End Sub

        ''' <summary>
        ''' Runs on the UI thread and draws into the dialog's report panel through Owner's 보고자화면그리기.
        ''' Messages may be Nothing if the fetch failed.
        ''' </summary>
        Friend Sub RenderStatus()
            Dialog.Owner.보고자화면그리기(Dialog.ReportPanel, Messages, StatusByMessage, Dialog.SenderName, Dialog.IsDarkTheme, Dialog.TextColor, Dialog.CardColor)
        End Sub
    End Class

    ''' <summary>
    ''' Matches this user's own top-level messages that are not deleted.
    ''' </summary>
    Friend NotInheritable Class OwnMessageFilter
        Public OwnSenderKey As String

        Public Sub New(other As OwnMessageFilter)
            If other IsNot Nothing Then OwnSenderKey = other.OwnSenderKey
        End Sub

        ''' <summary>
        ''' True only for a non-null message with a positive Num and ReplyTo 0, whose SenderKey
        ''' (Nothing treated as "") equals OwnSenderKey, and whose Content is not the
        ''' deleted-message placeholder.
        ''' </summary>
        Friend Function Matches(x As ChatMsg) As Boolean
            Return x IsNot Nothing AndAlso x.Num > 0L AndAlso x.ReplyTo = 0L AndAlso If(x.SenderKey, "") = OwnSenderKey AndAlso If(x.Content, "") <> "(삭제된 메시지)"
        End Function
    End Class

    Partial Friend NotInheritable Class AutoAnswerDialog
        ''' <summary>
        ''' Holds the auto-answer dialog's controls, callbacks and colours for its handlers. The
        ''' copy constructor below copies everything except Owner.
        ''' </summary>
        Public IsDarkTheme As Boolean
        Public DialogForm As Form
        Public AutoAnswerCheck As CheckBox
        Public OnConfirmed As Action
        Public ApplyButtonState As Action(Of Button, Boolean)
        Public SaveButton As Button
        Public CaptionText As String
        Public ApplyButton As Button
        Public AllButton As Button
        Public HpqaButton As Button
        Public ErrorButton As Button
        Public OnClosing As Action
        Public CardPanel As FlowLayoutPanel
        Public Validator As Func(Of String, Boolean)
        Public CountsUpdated As Action
        Public MessageForeColor As Color
        Public CardAccentColor As Color
        Public BranchComboBox As ComboBox
        Public Options As OptionStore(Of String, String)
        Public IsBusy As Boolean
        Public ClientBounds As Rectangle
        Public PrimaryButton As Button
        Public ClearButton As Button
        Public CloseButton As Button
        Public ImportButton As Button
        Public MaximizeButton As Button
        Public FooterPanel As Panel
        Public DefaultButton As Button
        Public OnApply As Action
        Public SavedWindowState As FormWindowState
        Public Owner As ChatForm

        Public Sub New(other As AutoAnswerDialog)
            If other IsNot Nothing Then
                IsDarkTheme = other.IsDarkTheme
                DialogForm = other.DialogForm
                AutoAnswerCheck = other.AutoAnswerCheck
                OnConfirmed = other.OnConfirmed
                ApplyButtonState = other.ApplyButtonState
                SaveButton = other.SaveButton
                CaptionText = other.CaptionText
                ApplyButton = other.ApplyButton
                AllButton = other.AllButton
                HpqaButton = other.HpqaButton
                ErrorButton = other.ErrorButton
                OnClosing = other.OnClosing
                CardPanel = other.CardPanel
                Validator = other.Validator
                CountsUpdated = other.CountsUpdated
                MessageForeColor = other.MessageForeColor
                CardAccentColor = other.CardAccentColor
                BranchComboBox = other.BranchComboBox
                Options = other.Options
                IsBusy = other.IsBusy
                ClientBounds = other.ClientBounds
                PrimaryButton = other.PrimaryButton
                ClearButton = other.ClearButton
                CloseButton = other.CloseButton
                ImportButton = other.ImportButton
                MaximizeButton = other.MaximizeButton
                FooterPanel = other.FooterPanel
                DefaultButton = other.DefaultButton
                OnApply = other.OnApply
                SavedWindowState = other.SavedWindowState
            End If
        End Sub

        ''' <summary>
        ''' Draws the same 1-pixel, radius-14 rounded outline as the report inbox, sized to
        ''' DialogForm.
        ''' </summary>
        Friend Sub PaintBorder(s As Object, ev As PaintEventArgs)
            ev.Graphics.SmoothingMode = SmoothingMode.AntiAlias
            Using pn As New Pen(If(IsDarkTheme, Color.FromArgb(72, 84, 110), Color.FromArgb(208, 215, 226)), 1.0F)
                Using path As GraphicsPath = RoundedPath(New Rectangle(0, 0, DialogForm.Width - 1, DialogForm.Height - 1), 14)
                    ev.Graphics.DrawPath(pn, path)
                End Using
            End Using
        End Sub

        Friend Sub HandleKeyDown(s As Object, ev As KeyEventArgs)
            If ev.KeyCode = Keys.Escape Then DialogForm.Close()
        End Sub

        ''' <summary>
        ''' Makes a bold 126 x 32 button at y = 74. Its Region is clipped to a radius-8 rounded
        ''' rectangle, so the corners outside that shape are neither painted nor clickable.
        ''' </summary>
        Friend Function CreateDialogButton(txt As String, tx As Integer) As Button
            Dim btn As New Button With {.Text = txt, .Size = New Size(126, 32), .Location = New Point(tx, 74), .FlatStyle = FlatStyle.Flat, .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold), .Cursor = Cursors.Hand, .TextAlign = ContentAlignment.MiddleCenter}
            btn.FlatAppearance.BorderSize = 0
            btn.Region = New Region(RoundedPath(New Rectangle(0, 0, 126, 32), 8))
            DialogForm.Controls.Add(btn)
            Return btn
        End Function

        Friend Sub UpdateCheckColor()
            ' Uses green when checked and grey when unchecked, with separate shades for the dark
            ' and light themes.
            AutoAnswerCheck.ForeColor = If(AutoAnswerCheck.Checked, If(IsDarkTheme, Color.FromArgb(120, 230, 170), Color.FromArgb(20, 155, 100)), If(IsDarkTheme, Color.FromArgb(150, 160, 175), Color.FromArgb(120, 130, 145)))
        End Sub

        Friend Sub OnCheckChanged(sender As Object, e As EventArgs)
            SaveAutoAnswer()
        End Sub

        ''' <summary>
        ''' Saves the checkbox state first and then runs OnConfirmed. Only when the box is checked
        ''' and IsAdminSchool returns true does it start AutoAnswerEligibleAsync, so unchecking
        ''' never starts it.
        ''' </summary>
        Friend Sub SaveAutoAnswer()
            Owner.SaveAutoAnswerOn(AutoAnswerCheck.Checked)
            OnConfirmed.Invoke()
            If AutoAnswerCheck.Checked AndAlso Owner.IsAdminSchool() Then Owner.AutoAnswerEligibleAsync()
        End Sub

        ''' <summary>
        ''' Active buttons get a blue background with white text, and inactive ones get muted
        ''' colours for each theme. The (Button, Boolean) parameters match the shape of
        ''' ApplyButtonState.
        ''' </summary>
        Friend Sub StyleButton(b As Button, active As Boolean)
            b.BackColor = If(active, If(IsDarkTheme, Color.FromArgb(48, 118, 186), Color.FromArgb(38, 120, 190)), If(IsDarkTheme, Color.FromArgb(52, 62, 84), Color.FromArgb(234, 238, 244)))
            b.ForeColor = If(active, Color.White, If(IsDarkTheme, Color.FromArgb(178, 190, 208), Color.FromArgb(96, 106, 122)))
        End Sub
    End Class
End Class
End Namespace
