' Holds small helper objects nested in ChatForm that carry state and event handlers for the form's
' custom dialogs and its background chat actions: deleting and editing messages, pinning, uploads,
' downloads and loading new messages. Each background request class has a run method that makes a
' blocking ChatWebApi or transport call. That method fills a result object whose Request or Owner
' field points back to the request, then passes the result's apply method to Chat.BeginInvoke, so
' control and UI updates happen on the form's thread. The dialog-state classes hold the controls a
' dialog's handlers share, plus a Result or DialogResult that the caller reads after the dialog
' closes. Fields such as Chat, DialogForm or Frame must be assigned before any handler or run
' method fires, because none of these classes sets them itself.
Imports System.Drawing.Drawing2D
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

        Partial Friend NotInheritable Class FramePainter

            ''' <summary>
            ''' Draws a 1-pixel anti-aliased outline with corner radius 14. The rectangle is Width-1
            ''' by Height-1, so the right and bottom strokes land inside the form instead of one
            ''' pixel past it.
            ''' </summary>
            Friend Sub PaintRoundedBorder(s As Object, e As PaintEventArgs)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using pen As New Pen(Colors.Background, 1.0F)
                    Using path As GraphicsPath = ChatForm.RoundedPath(New Rectangle(0, 0, DialogForm.Width - 1, DialogForm.Height - 1), 14)
                        e.Graphics.DrawPath(pen, path)
                    End Using
                End Using
            End Sub

            Friend Sub OnCancelClicked(sender As Object, e As EventArgs)
                CancelAndClose()
            End Sub

            Friend Sub CancelAndClose()
                ' DialogResult is set before Close, so a caller blocked in ShowDialog sees Cancel
                ' rather than None.
                DialogForm.DialogResult = DialogResult.Cancel
                DialogForm.Close()
            End Sub
        End Class

        ''' <summary>
        ''' Shared by the handlers of a borderless checklist dialog: the drag fields move the
        ''' window, and the control fields are used for owner-drawing and button layout.
        ''' </summary>
        Friend NotInheritable Class ChecklistDialogState
            Public IsDragging As Boolean
            Public DragStart As Point
            Public Checklist As CheckedListBox
            Public ConfirmButton As Button
            Public ButtonPanel As Panel
            Public CancelButton As Button
            Public Callback As UiCallback
            Public Frame As FramePainter

            ''' <summary>
            ''' Copies every field except Frame, which must be assigned separately. Passing Nothing
            ''' leaves all fields at their defaults.
            ''' </summary>
            Public Sub New(other As ChecklistDialogState)
                If other IsNot Nothing Then
                    IsDragging = other.IsDragging
                    DragStart = other.DragStart
                    Checklist = other.Checklist
                    ConfirmButton = other.ConfirmButton
                    ButtonPanel = other.ButtonPanel
                    CancelButton = other.CancelButton
                    Callback = other.Callback
                End If
            End Sub

            Friend Sub OnPanelMouseDown(s As Object, e As MouseEventArgs)
                ' Only the left button starts a drag. DragStart is in panel coordinates, the point
                ' under the cursor when the drag began.
                If e.Button = MouseButtons.Left Then
                    IsDragging = True
                    DragStart = e.Location
                End If
            End Sub

            Friend Sub OnPanelMouseMove(s As Object, e As MouseEventArgs)
                ' Moves the form by the cursor's offset from DragStart. The panel moves with the
                ' form, so the next event measures from the new position. For example, with
                ' DragStart at (10,5) and the mouse at (14,8), the form shifts by (4,3) and the
                ' cursor sits at (10,5) on the panel again.
                If IsDragging Then Frame.DialogForm.Location = New Point(Frame.DialogForm.Left + e.X - DragStart.X, Frame.DialogForm.Top + e.Y - DragStart.Y)
            End Sub

            Friend Sub OnPanelMouseUp(s As Object, e As MouseEventArgs)
                ' Releasing any button ends the drag, not only the left one.
                IsDragging = False
            End Sub

            Friend Sub DrawChecklistItem(s As Object, e As DrawItemEventArgs)
                ' DrawItem can fire with index -1 when there is no item to draw, and
                ' GetItemChecked would throw for that index.
                If e.Index < 0 Then Return
                Dim g As Graphics = e.Graphics
                g.SmoothingMode = SmoothingMode.AntiAlias
                Dim isChecked As Boolean = Checklist.GetItemChecked(e.Index)
                Dim isSelected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
                Dim box As Rectangle
                ' The row background uses the hover colour when the row is checked or selected,
                ' and the foreground colour otherwise.
                Using bg As New SolidBrush(If(isChecked OrElse isSelected, Frame.Colors.Hover, Frame.Colors.Foreground))
                    g.FillRectangle(bg, e.Bounds)
                End Using
                ' Places an 18x18 box 16 px from the row's left edge, centred vertically. For a 30
                ' px row, the box top is Y + (30-18)\2 = Y+6.
                box = New Rectangle(e.Bounds.X + 16, e.Bounds.Y + (e.Bounds.Height - 18) \ 2, 18, 18)
                Using path As GraphicsPath = ChatForm.RoundedPath(box, 5)
                    If isChecked Then
                        Using fill As New SolidBrush(Frame.Colors.Border)
                            g.FillPath(fill, path)
                        End Using
                        Using tick As New Pen(Color.White, 2.0F)
                            ' Draws the tick as two joined strokes through (4,9), (8,13) and
                            ' (14,5), relative to the box. This keeps it inside the 18 px square.
                            g.DrawLines(tick, New Point() {New Point(box.X + 4, box.Y + 9), New Point(box.X + 8, box.Y + 13), New Point(box.X + 14, box.Y + 5)})
                        End Using
                    Else
                        Using outline As New Pen(Frame.Colors.Accent, 1.6F)
                            g.DrawPath(outline, path)
                        End Using
                    End If
                End Using
                ' The text starts 12 px right of the box and is ellipsised if too long. For a row
                ' at X=0 and width 300, box.Right is 34, so the text spans x=46 with width
                ' 300-34-14=252.
                TextRenderer.DrawText(g, Checklist.Items(e.Index).ToString(), Checklist.Font, New Rectangle(box.Right + 12, e.Bounds.Y, e.Bounds.Width - box.Right - 14, e.Bounds.Height), Frame.Colors.Placeholder, TextFormatFlags.EndEllipsis Or TextFormatFlags.VerticalCenter)
            End Sub

            ''' <summary>
            ''' Right-aligns the buttons: Confirm sits 16 px from the panel's right edge and Cancel
            ''' 8 px left of Confirm, both 10 px from the top. For a 400 px panel with 90 px
            ''' buttons, Confirm is at x=294 and Cancel at x=196. Call this again whenever the panel
            ''' width changes.
            ''' </summary>
            Friend Sub LayoutButtons()
                ConfirmButton.Location = New Point(ButtonPanel.Width - ConfirmButton.Width - 16, 10)
                CancelButton.Location = New Point(ConfirmButton.Left - CancelButton.Width - 8, 10)
            End Sub

            Friend Sub InvokeCallbackOnClick(s As Object, e As EventArgs)
                Callback.Invoke()
            End Sub
        End Class

        ''' <summary>
        ''' Chooses which server delete call to make for one message, and carries what the UI update
        ''' needs afterwards.
        ''' </summary>
        Friend NotInheritable Class DeleteMessageContext
            Public DeleteMine As Boolean
            Public MessageId As Long
            Public DeleteByManager As Boolean
            Public Chat As ChatForm
            Public OnDone As Action

            ''' <summary>
            ''' Copies only the flags and MessageId. Chat and OnDone must be set afterwards.
            ''' </summary>
            Public Sub New(other As DeleteMessageContext)
                If other IsNot Nothing Then
                    DeleteMine = other.DeleteMine
                    MessageId = other.MessageId
                    DeleteByManager = other.DeleteByManager
                End If
            End Sub

            Friend Sub RunDeleteRequest()
                Dim result As New DeleteResultUpdate(Nothing)
                result.Request = Me
                ' DeleteMine takes priority over DeleteByManager. If both are False, the general
                ' delete is called with an empty second argument. If both flags are True, only
                ' DeleteMyAnon runs.
                result.Succeeded = If(DeleteMine, ChatWebApi.DeleteMyAnon(MessageId), If(DeleteByManager, ChatWebApi.DeleteAnonByManager(MessageId), ChatWebApi.DeleteMessage(MessageId, "")))
                ' BeginInvoke throws if the form's handle is gone, for example after the form
                ' closes. The exception is swallowed, so the result is simply dropped.
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.ApplyDeletion))
                Catch ex As Exception
                End Try
            End Sub

            Friend Sub NotifyRoomChanged()
                ' currentRoom is read when the notification runs, not when the request was
                ' created.
                Chat.transport.NotifyChanged(Chat.currentRoom, MessageId)
            End Sub
        End Class

        Friend NotInheritable Class DeleteResultUpdate
            Public Succeeded As Boolean
            Public Request As DeleteMessageContext

            ''' <summary>
            ''' Copies only Succeeded. Request must be set separately.
            ''' </summary>
            Public Sub New(other As DeleteResultUpdate)
                If other IsNot Nothing Then Succeeded = other.Succeeded
            End Sub

            Friend Sub ApplyDeletion()
                If Succeeded Then
                    ' Every displayed message with a matching Num is updated, not just the first.
                    ' The content becomes fixed placeholder text, and the attachment and reply
                    ' fields are cleared so no file or quote is rendered for it.
                    For Each msg As ChatMsg In Request.Chat.displayed
                        If msg.Num = Request.MessageId Then
                            msg.Content = "(삭제된 메시지)"
                            msg.FileId = 0L
                            msg.FileName = ""
                            msg.ReplyTo = 0L
                            msg.ReplySender = ""
                            msg.ReplyText = ""
                        End If
                    Next
                    ' The list is re-rendered once, after all matches are changed.
                    Request.Chat.RenderAll(False)
                    ' If OnDone is not set, the room-change notification is used. Task.Run sends
                    ' it to the thread pool so the UI thread does not wait on the network.
                    If Request.OnDone Is Nothing Then Request.OnDone = AddressOf Request.NotifyRoomChanged
                    Task.Run(Request.OnDone)
                Else
                    ' On failure, the displayed messages are left untouched and only a notice is
                    ' shown.
                    Request.Chat.ShowNotice("삭제 실패")
                End If
            End Sub
        End Class

        Friend NotInheritable Class EditMessageContext
            Public MessageId As Long
            Public NewText As String
            Public Chat As ChatForm
            Public OnDone As Action

            ''' <summary>
            ''' Copies MessageId and NewText. Chat and OnDone must be set by the caller.
            ''' </summary>
            Public Sub New(other As EditMessageContext)
                If other IsNot Nothing Then
                    MessageId = other.MessageId
                    NewText = other.NewText
                End If
            End Sub

            Friend Sub RunEditRequest()
                Dim result As New EditResultUpdate(Nothing)
                result.Request = Me
                ' Passes an empty string as the third argument. The local copy is updated only if
                ' this returns True.
                result.Succeeded = ChatWebApi.EditMessage(MessageId, NewText, "")
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.ApplyEdit))
                Catch ex As Exception
                End Try
            End Sub

            Friend Sub NotifyRoomChanged()
                Chat.transport.NotifyChanged(Chat.currentRoom, MessageId)
            End Sub
        End Class

        Friend NotInheritable Class EditResultUpdate
            Public Succeeded As Boolean
            Public Request As EditMessageContext

            Public Sub New(other As EditResultUpdate)
                If other IsNot Nothing Then Succeeded = other.Succeeded
            End Sub

            Friend Sub ApplyEdit()
                If Succeeded Then
                    For Each msg As ChatMsg In Request.Chat.displayed
                        ' The stored content is the trimmed text, so NewText must not be Nothing
                        ' when the edit succeeds.
                        If msg.Num = Request.MessageId Then msg.Content = Request.NewText.Trim()
                    Next
                    Request.Chat.RenderAll(False)
                    ' Same default and thread-pool hand-off as the delete path, so other clients
                    ' are notified without blocking the UI.
                    If Request.OnDone Is Nothing Then Request.OnDone = AddressOf Request.NotifyRoomChanged
                    Task.Run(Request.OnDone)
                Else
                    Request.Chat.ShowNotice("수정 실패")
                End If
            End Sub
        End Class

        ''' <summary>
        ''' State for a modal password prompt. After the dialog closes, Result is Nothing if it was
        ''' cancelled, otherwise the typed text, which may be empty.
        ''' </summary>
        Friend NotInheritable Class PasswordPromptState
            Public IsActive As Boolean
            Public DialogForm As Form
            Public Result As String
            Public InputBox As TextBox

            Friend Sub PaintBorder(s As Object, e As PaintEventArgs)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                ' The border is dark when IsActive is True and light grey otherwise. The geometry
                ' matches FramePainter.PaintRoundedBorder.
                Using pen As New Pen(If(IsActive, Color.FromArgb(72, 84, 110), Color.FromArgb(208, 215, 226)), 1.0F)
                    Using path As GraphicsPath = ChatForm.RoundedPath(New Rectangle(0, 0, DialogForm.Width - 1, DialogForm.Height - 1), 14)
                        e.Graphics.DrawPath(pen, path)
                    End Using
                End Using
            End Sub

            Friend Sub OnOkClicked(sender As Object, e As EventArgs)
                Accept()
            End Sub

            Friend Sub Accept()
                ' The text is captured before Close so the caller can read Result once ShowDialog
                ' returns.
                Result = InputBox.Text
                DialogForm.Close()
            End Sub

            Friend Sub OnCancelClicked(sender As Object, e As EventArgs)
                Cancel()
            End Sub

            Friend Sub Cancel()
                Result = Nothing
                DialogForm.Close()
            End Sub

            Friend Sub OnKeyDown(s As Object, e As KeyEventArgs)
                ' Escape behaves the same as Cancel. Other keys are not handled here.
                If e.KeyCode = Keys.Escape Then
                    Result = Nothing
                    DialogForm.Close()
                End If
            End Sub

            Friend Sub OnShown(sender As Object, e As EventArgs)
                ' Focus is given on Shown because a control cannot take focus before its form is
                ' visible.
                FocusInput()
            End Sub

            Friend Sub FocusInput()
                InputBox.Focus()
            End Sub
        End Class

        ''' <summary>
        ''' Same protocol as PasswordPromptState, except that showing the dialog also selects the
        ''' existing text, and there is no Escape handler.
        ''' </summary>
        Friend NotInheritable Class InputPromptState
            Public IsActive As Boolean
            Public DialogForm As Form
            Public Result As String
            Public InputBox As TextBox

            Friend Sub PaintBorder(s As Object, e As PaintEventArgs)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using pen As New Pen(If(IsActive, Color.FromArgb(72, 84, 110), Color.FromArgb(208, 215, 226)), 1.0F)
                    Using path As GraphicsPath = ChatForm.RoundedPath(New Rectangle(0, 0, DialogForm.Width - 1, DialogForm.Height - 1), 14)
                        e.Graphics.DrawPath(pen, path)
                    End Using
                End Using
            End Sub

            Friend Sub OnOkClicked(sender As Object, e As EventArgs)
                Accept()
            End Sub

            Friend Sub Accept()
                Result = InputBox.Text
                DialogForm.Close()
            End Sub

            Friend Sub OnCancelClicked(sender As Object, e As EventArgs)
                Cancel()
            End Sub

            Friend Sub Cancel()
                Result = Nothing
                DialogForm.Close()
            End Sub

            Friend Sub OnShown(sender As Object, e As EventArgs)
                FocusAndSelect()
            End Sub

            Friend Sub FocusAndSelect()
                InputBox.Focus()
                ' SelectAll lets the first keystroke replace the prefilled value.
                InputBox.SelectAll()
            End Sub
        End Class

        ''' <summary>
        ''' Carries the data for pinning one message in a room, from the server call through to the
        ''' UI.
        ''' </summary>
        Friend NotInheritable Class PinMessageState
            Public RoomId As String
            Public Message As ChatMsg
            Public PinText As String
            Public PinSender As String
            Public Chat As ChatForm

            Friend Sub SetPinAndNotify()
                Dim result As New PinSetResult()
                result.Request = Me
                ' The notification to other clients is sent only after a successful save, and it
                ' runs on this background thread before the UI callback is queued.
                result.Saved = ChatWebApi.SetPin(RoomId, Message.Num, PinText, PinSender)
                If result.Saved Then Chat.transport.NotifyPin(RoomId)
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.ApplyPin))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class PinSetResult
            Public Saved As Boolean
            Public Request As PinMessageState

            Friend Sub ApplyPin()
                ' The pin bar is updated only if the user is still in the room that was pinned.
                ' Note the argument order: number, sender, then text.
                If Saved AndAlso Request.RoomId = Request.Chat.currentRoom Then Request.Chat.ShowPin(Request.Message.Num, Request.PinSender, Request.PinText)
            End Sub
        End Class

        Friend NotInheritable Class PinClearRequest
            Public RoomId As String
            Public Chat As ChatForm

            Friend Sub ClearPinAndNotify()
                ' The ClearPin result is not checked, so the notification is sent whether or not
                ' the clear succeeded.
                ChatWebApi.ClearPin(RoomId)
                Chat.transport.NotifyPin(RoomId)
            End Sub
        End Class

        Friend NotInheritable Class DialogCloser
            Public DialogForm As Form
            Public Chat As ChatForm

            Friend Sub OnCloseClicked(sender As Object, e As EventArgs)
                CloseDialog()
            End Sub

            Friend Sub CloseDialog()
                DialogForm.Close()
            End Sub
        End Class

        ''' <summary>
        ''' Two-state toggle for the pin dialog: the first click makes the box editable, and the
        ''' second click saves and closes.
        ''' </summary>
        Friend NotInheritable Class PinEditToggle
            Public IsEditing As Boolean
            Public PinBox As TextBox
            Public SaveButton As Button
            Public Dialog As DialogCloser

            Friend Sub OnEditClicked(sender As Object, e As EventArgs)
                ToggleEdit()
            End Sub

            Friend Sub ToggleEdit()
                If Not IsEditing Then
                    ' Permission is checked only when entering edit mode. If it is refused, the
                    ' box stays read-only and nothing else changes.
                    If Not Dialog.Chat.CanManagePin("수정") Then Return
                    PinBox.ReadOnly = False
                    PinBox.BackColor = Color.FromArgb(255, 255, 240)
                    PinBox.Focus()
                    ' Puts the caret at the end of the existing text.
                    PinBox.SelectionStart = PinBox.Text.Length
                    SaveButton.Text = "저장"
                    SaveButton.BackColor = Color.FromArgb(39, 174, 96)
                    IsEditing = True
                Else
                    Dim newText As String = PinBox.Text.Trim()
                    ' Blank or whitespace-only text shows a notice and keeps the dialog open in
                    ' edit mode.
                    If newText = "" Then
                        Dialog.Chat.ShowNotice("내용을 입력하세요.")
                    Else
                        ' The save is requested first. The local pin text and the pin bar are then
                        ' updated with the existing pinNum and pinSender, without waiting for the
                        ' server's answer.
                        Dialog.Chat.SavePinEdit(newText)
                        Dialog.Chat.pinText = newText
                        Dialog.Chat.ShowPin(Dialog.Chat.pinNum, Dialog.Chat.pinSender, newText)
                        Dialog.DialogForm.Close()
                    End If
                End If
            End Sub

            Friend Sub OnShown(sender As Object, e As EventArgs)
                ClearSelection()
            End Sub

            Friend Sub ClearSelection()
                ' Clears any selection made automatically when the dialog is shown, so the pin
                ' text does not appear highlighted.
                PinBox.Select(0, 0)
            End Sub
        End Class

        Friend NotInheritable Class PinSaveBackground
            Public RoomId As String
            Public MessageId As Long
            Public Text As String
            Public Sender As String
            Public Chat As ChatForm

            Friend Sub SavePinNotify()
                ' The SetPin result is ignored, and the pin notification is sent regardless.
                ChatWebApi.SetPin(RoomId, MessageId, Text, Sender)
                Chat.transport.NotifyPin(RoomId)
            End Sub
        End Class

        Friend NotInheritable Class LoadPinState
            Public RoomId As String
            Public Chat As ChatForm

            Friend Sub FetchPin()
                Dim result As New PinFetchResult()
                result.Request = Me
                ' Blocking fetch. The result is posted to the UI even when it is Nothing, because
                ' Nothing means there is no pin.
                result.Pin = ChatWebApi.GetPin(RoomId)
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.ApplyFetchedPin))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class PinFetchResult
            Public Pin As Tuple(Of Long, String, String)
            Public Request As LoadPinState

            Friend Sub ApplyFetchedPin()
                ' A fetch that finishes after the user has switched rooms is ignored.
                If Request.RoomId <> Request.Chat.currentRoom Then Return
                If Pin IsNot Nothing Then
                    ' The tuple holds the number, text and sender in that order, so Item3 and
                    ' Item2 are swapped to match ShowPin's number, sender, text order.
                    Request.Chat.ShowPin(Pin.Item1, Pin.Item3, Pin.Item2)
                Else
                    ' No pin in the room hides the pin bar.
                    Request.Chat.pinBar.Visible = False
                End If
            End Sub
        End Class

        Friend NotInheritable Class InputFocusTimer
            Public Timer As System.Windows.Forms.Timer
            Public Chat As ChatForm

            Friend Sub OnTick(sender As Object, e As EventArgs)
                FocusInputAndSend()
            End Sub

            Friend Sub FocusInputAndSend()
                ' The timer fires once: it is stopped and disposed on its first tick before the
                ' focus work runs. Any exception from focusing or SendWinH is ignored.
                Timer.Stop()
                Timer.Dispose()
                Try
                    Chat.txtInput.Focus()
                    ChatForm.SendWinH()
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class SecondInputFocusTimer
            Public Timer As System.Windows.Forms.Timer
            Public Chat As ChatForm

            Friend Sub OnTick(sender As Object, e As EventArgs)
                FocusInputAndSend()
            End Sub

            ''' <summary>
            ''' Same one-shot behaviour as InputFocusTimer, with its own Timer reference.
            ''' </summary>
            Friend Sub FocusInputAndSend()
                Timer.Stop()
                Timer.Dispose()
                Try
                    Chat.txtInput.Focus()
                    ChatForm.SendWinH()
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class UploadProgressState
            Public UploadSent As Long
            Public UploadTotal As Long
            Public Chat As ChatForm

            Friend Sub RefreshUploadBar()
                ' Copies the sent and total counts into the form's fields, then invalidates the
                ' bar so its paint code redraws from them. This touches a control, so it must run
                ' on the UI thread.
                Chat._uploadSent = UploadSent
                Chat._uploadTotal = UploadTotal
                Chat.uploadBar.Invalidate()
            End Sub
        End Class

        Friend NotInheritable Class FileUploadRequest
            Public FilePath As String
            Public FileName As String
            Public ContentType As String
            Public Chat As ChatForm

            Friend Sub RunFileUpload()
                Dim result As New FileUploadResult()
                result.Request = Me
                ' SendFile returns an error message, and an empty string means success.
                result.ErrorMessage = Chat.transport.SendFile(FilePath, FileName, ContentType)
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.FinishUpload))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class FileUploadResult
            Public ErrorMessage As String
            Public Request As FileUploadRequest

            Friend Sub FinishUpload()
                ' Runs on both success and failure: the attach button is re-enabled, the progress
                ' hook is cleared so no more reports arrive, and the bar is hidden.
                Request.Chat.btnAttach.Enabled = True
                ChatWebApi.UploadProgress = Nothing
                Request.Chat.uploadBar.Visible = False
                ' In VB, Nothing = "" is True, so a Nothing error also counts as success and
                ' triggers an immediate poll for the new message.
                If ErrorMessage = "" Then
                    Request.Chat.PollOnce(True)
                Else
                    Request.Chat.ShowNotice("첨부 실패: " & ErrorMessage)
                End If
            End Sub
        End Class

        Friend NotInheritable Class ImageDownloadRequest
            Public FileId As Long
            Public Chat As ChatForm

            Friend Sub DownloadImage()
                Dim result As New ImageCacheUpdate()
                result.Request = Me
                Dim download As Tuple(Of String, Byte()) = ChatWebApi.DownloadFile(FileId)
                ' A failed download ends the request silently, and nothing is cached.
                If download Is Nothing Then Return
                result.Image = Nothing
                Try
                    Using ms As New MemoryStream(download.Item2)
                        Using loaded As System.Drawing.Image = System.Drawing.Image.FromStream(ms)
                            ' The decoded image is copied into a new Bitmap because GDI+ needs the
                            ' source stream to stay open for an image loaded with FromStream. The
                            ' copy outlives the disposed stream and the disposed loaded image.
                            result.Image = New Bitmap(loaded)
                        End Using
                    End Using
                Catch ex As Exception
                    result.Image = Nothing
                End Try
                ' Bytes that cannot be decoded as an image end the request here, so nothing is
                ' posted to the UI.
                If result.Image Is Nothing Then Return
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.CacheAndRender))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class ImageCacheUpdate
            Public Image As System.Drawing.Image
            Public Request As ImageDownloadRequest

            Friend Sub CacheAndRender()
                ' Stores the image under its FileId, replacing any earlier entry.
                Request.Chat.imageCache(Request.FileId) = Image
                ' The render timer is created once and its Tick handler attached once. Later calls
                ' reuse it, which avoids duplicate handlers.
                If Request.Chat.imgRenderTimer Is Nothing Then
                    Request.Chat.imgRenderTimer = New System.Windows.Forms.Timer() With {
                        .Interval = 250
                    }
                    AddHandler Request.Chat.imgRenderTimer.Tick, AddressOf Request.Chat.OnImageRenderTimerTick
                End If
                ' Stop followed by Start restarts the 250 ms wait. Several images arriving within
                ' 250 ms of each other therefore lead to a single render tick after the last one.
                Request.Chat.imgRenderTimer.Stop()
                Request.Chat.imgRenderTimer.Start()
            End Sub
        End Class

        Friend NotInheritable Class FileAutoOpenRequest
            Public FileId As Long
            Public Chat As ChatForm

            Friend Sub DownloadAndOpen()
                Dim download As Tuple(Of String, Byte()) = ChatWebApi.DownloadFile(FileId)
                If download Is Nothing Then Return
                Try
                    Dim safeFileName As String = Chat.SafeName(download.Item1)
                    ' Only names that pass both checks are opened automatically. A dangerous
                    ' extension, or any non-image extension, gets a notice on the UI thread and
                    ' nothing is written.
                    If Chat.IsDangerExt(safeFileName) OrElse Not Chat.IsImageExt(safeFileName) Then
                        Try
                            Chat.BeginInvoke(New UiCallback(Sub()
                                                                Chat.ShowNotice("이미지가 아닌 파일은 자동으로 열지 않습니다." & vbCrLf & "파일 말풍선에서 저장한 뒤 확인하세요.")
                                                            End Sub))
                        Catch ex As Exception
                        End Try
                        Return
                    End If
                    Dim folder As String = Chat.SafeDownloadDir()
                    Dim target As String = Path.Combine(folder, safeFileName)
                    ' The full resolved target path must begin with the full download folder path.
                    ' Otherwise the method returns without writing or opening anything.
                    If Not Path.GetFullPath(target).StartsWith(Path.GetFullPath(folder), StringComparison.OrdinalIgnoreCase) Then Return
                    ' WriteAllBytes overwrites any existing file of the same name. The file is
                    ' then opened with its shell-associated program, and all errors in this block
                    ' are swallowed.
                    File.WriteAllBytes(target, download.Item2)
                    Process.Start(New ProcessStartInfo(target) With {
                        .UseShellExecute = True
                    })
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class FileBubbleState
            Public FileId As Long
            Public Chat As ChatForm

            Friend Sub DownloadAndSave()
                Dim result As New FileSaveResult()
                result.Request = Me
                ' The result is posted even when the download returns Nothing, so PromptSave can
                ' report the failure to the user.
                result.Download = ChatWebApi.DownloadFile(FileId)
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.PromptSave))
                Catch ex As Exception
                End Try
            End Sub
        End Class

        Friend NotInheritable Class FileSaveResult
            Public Download As Tuple(Of String, Byte())
            Public Request As FileBubbleState

            Friend Sub PromptSave()
                If Download Is Nothing Then
                    Request.Chat.ShowNotice("파일을 가져오지 못했습니다.")
                Else
                    Using dlg As New SaveFileDialog()
                        ' The dialog only suggests the sanitised name, and the user may choose any
                        ' path.
                        dlg.FileName = Request.Chat.SafeName(Download.Item1)
                        If dlg.ShowDialog() = DialogResult.OK Then
                            File.WriteAllBytes(dlg.FileName, Download.Item2)
                            ' Files with a dangerous extension are saved but never opened from
                            ' here. Other files are opened only if the user confirms, and shell
                            ' errors are ignored.
                            If Request.Chat.IsDangerExt(dlg.FileName) Then
                                Request.Chat.ShowNotice("저장했습니다. 실행 파일은 직접 열어 주세요.")
                            ElseIf Request.Chat.ShowConfirm("저장 완료. 지금 열까요?", "새봄 채팅", True) Then
                                Try
                                    Process.Start(New ProcessStartInfo(dlg.FileName) With {
                                        .UseShellExecute = True
                                    })
                                Catch ex As Exception
                                End Try
                            End If
                        End If
                    End Using
                End If
            End Sub
        End Class

        Friend NotInheritable Class LoadSinceRequest
            Public RoomId As String
            Public SinceId As Long
            Public Chat As ChatForm

            ''' <summary>
            ''' Copies RoomId and SinceId. Chat must be set before LoadMessages runs.
            ''' </summary>
            Public Sub New(other As LoadSinceRequest)
                If other IsNot Nothing Then
                    RoomId = other.RoomId
                    SinceId = other.SinceId
                End If
            End Sub

            Friend Sub LoadMessages()
                Dim result As New LoadSinceResult(Nothing)
                result.Owner = Me
                result.Messages = Nothing
                Try
                    ' If the load throws, or BeginInvoke fails, isPolling is reset so a later poll
                    ' can start. On the success path this method leaves isPolling unchanged.
                    result.Messages = Chat.transport.LoadSince(RoomId, SinceId)
                Catch ex As Exception
                    Chat.isPolling = False
                    Return
                End Try
                Try
                    Chat.BeginInvoke(New UiCallback(AddressOf result.SyncRoomMessages))
                Catch ex As Exception
                    Chat.isPolling = False
                End Try
            End Sub
        End Class

        Partial Friend NotInheritable Class LoadSinceResult
            Public Messages As List(Of ChatMsg)
            Public Owner As LoadSinceRequest

            ''' <summary>
            ''' Copies only Messages. Owner must be set separately.
            ''' </summary>
            Public Sub New(other As LoadSinceResult)
                If other IsNot Nothing Then Messages = other.Messages
            End Sub
        End Class
    End Class
End Namespace
