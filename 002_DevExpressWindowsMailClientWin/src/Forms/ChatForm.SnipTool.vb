' Lets a chat view take in a freshly fetched batch of room messages, and lets the user pick a
' screen region to capture as a bitmap. SyncRoomMessages filters each message against what is
' already displayed and against the room's anchor number, then appends rows, updates scrolling and
' the unread marker, and raises NewMessagesArrived for messages from others. After that it
' schedules a reaction refresh and always clears the polling flag. SnipOverlay is a modal,
' translucent form laid over every monitor: a left-drag marks a rectangle, and releasing the mouse
' hides the overlay and copies that screen area into Result.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class ChatForm
        Inherits EduStdForm

        Partial Friend NotInheritable Class LoadSinceResult

            Friend Sub SyncRoomMessages()
                Dim nearBottom As Boolean
                Dim sentByMe As Boolean
                Dim incoming As List(Of ChatMsg)
                Dim added As Boolean
                Dim anchor As Long
                Try
                    ' The merge only runs when the batch belongs to the room on screen and holds
                    ' at least one message; the reaction refresh below still runs either way.
                    If Owner.RoomId = Owner.Chat.currentRoom AndAlso Messages IsNot Nothing AndAlso Messages.Count > 0 Then
                        ' Read before any rows are appended, so the scroll decision reflects where
                        ' the user was, not the grown content.
                        nearBottom = Owner.Chat.IsNearBottom()
                        sentByMe = False
                        incoming = New List(Of ChatMsg)()
                        added = False
                        ' An empty displayed list means a fresh render, so stale rows are disposed
                        ' and the date separator tracking restarts.
                        If Owner.Chat.displayed.Count = 0 Then
                            Owner.Chat.DisposeAllMessages()
                            Owner.Chat.lastShownDate = ""
                        End If
                        Owner.Chat.messagesFlow.SuspendLayout()
                        ' -1 turns the anchor filter off; only joined subscribable rooms use it.
                        anchor = If(Owner.Chat.IsSubscribableRoom(Owner.Chat.currentRoom) AndAlso Owner.Chat.IsJoinedRoom(Owner.Chat.currentRoom), Owner.Chat.SubAnchor(Owner.Chat.currentRoom), -1L)
                        For Each msg As ChatMsg In Messages
                            ' Messages numbered 0 or below are never deduplicated here.
                            If msg.Num > 0 AndAlso Owner.Chat.displayedNums.Contains(msg.Num) Then Continue For
                            ' Only messages numbered after the anchor pass: with anchor 120,
                            ' message 120 is skipped and 121 is kept.
                            If anchor >= 0 AndAlso Not (msg.Num > anchor) Then Continue For
                            ' Every new numbered message is recorded in the raw list before the
                            ' visibility filter, so hidden ones are still kept there, each number
                            ' once.
                            If Owner.Chat.currentRoom = "suggest" AndAlso msg.Num > 0 AndAlso Not Owner.Chat.suggestRawNums.Contains(msg.Num) Then
                                Owner.Chat.suggestRawAll.Add(msg)
                                Owner.Chat.suggestRawNums.Add(msg.Num)
                            End If
                            If Owner.Chat.currentRoom = "suggest" AndAlso Not Owner.Chat.IsSuggestVisibleToMe(msg) Then Continue For
                            ' The message counts as displayed and sets added even if building its
                            ' row throws below.
                            Owner.Chat.displayed.Add(msg)
                            added = True
                            Try
                                Owner.Chat.AppendRow(msg)
                            Catch ex As Exception
                            End Try
                            ' lastSeenNum only moves upward, to the highest number seen.
                            If msg.Num > Owner.Chat.lastSeenNum Then Owner.Chat.lastSeenNum = msg.Num
                            ' Own messages force a scroll to the bottom; system messages are kept
                            ' out of the incoming list passed to listeners.
                            If Owner.Chat.IsMineKey(msg.SenderKey) Then
                                sentByMe = True
                            ElseIf Not Owner.Chat.IsSystem(msg.Content) Then
                                incoming.Add(msg)
                            End If
                        Next
                        Owner.Chat.EnsureBottomSpacer()
                        Owner.Chat.messagesFlow.ResumeLayout(True)
                        ' A batch containing any reply triggers a full re-render instead of
                        ' relying on the rows just appended.
                        If added AndAlso Owner.Chat.currentRoom = "suggest" AndAlso Messages.Any(Function(mm) mm.ReplyTo > 0) Then
                            Owner.Chat.RenderAll(nearBottom OrElse sentByMe)
                        End If
                        If added Then
                            Owner.Chat.lastRenderWidth = Owner.Chat.messagesFlow.ClientSize.Width
                            ' Stay at the bottom if the user was already there or just sent a
                            ' message; otherwise show the new-message button instead of moving
                            ' their view.
                            If nearBottom OrElse sentByMe Then
                                Owner.Chat.ScrollToBottom()
                                Owner.Chat.newMsgButton.Visible = False
                            Else
                                Owner.Chat.newMsgButton.Visible = True
                                Owner.Chat.PositionNewMsgButton()
                            End If
                            Owner.Chat.ForceRedrawMessages()
                            Owner.Chat.MarkRead(Owner.Chat.currentRoom)
                            If incoming.Count > 0 Then
                                ' The handler is copied to a local before the null check and
                                ' Invoke, so the check and the call use the same delegate.
                                Dim handler As NewMessagesArrivedEventHandler = Owner.Chat.NewMessagesArrivedEvent
                                If handler IsNot Nothing Then handler.Invoke(Owner.Chat.currentRoom, incoming)
                            End If
                        End If
                    End If
                    ' A non-push transport refreshes reactions on every call.
                    If Not Owner.Chat.transport.IsPush Then
                        Owner.Chat.RefreshReactsIfChanged()
                    Else
                        Dim busyRoom As Boolean = Owner.Chat.currentRoom = "school" OrElse ChatWebApi.IsDmRoom(Owner.Chat.currentRoom) OrElse ChatWebApi.IsGroupRoom(Owner.Chat.currentRoom)
                        Owner.Chat.reactPushBackup += 1
                        ' With push, busy rooms refresh on every call and other rooms on every
                        ' fifth: the counter goes 1..5, and at 5 it refreshes and resets to 0.
                        If Owner.Chat.reactPushBackup >= If(busyRoom, 1, 5) Then
                            Owner.Chat.reactPushBackup = 0
                            Owner.Chat.RefreshReactsIfChanged()
                        End If
                    End If
                Catch ex As Exception
                Finally
                    ' Runs even after an exception, so the next poll is never blocked by a stale
                    ' flag.
                    Owner.Chat.isPolling = False
                End Try
            End Sub
        End Class

        Private Structure KEYBDINPUT
            Public VirtualKey As UShort
            Public wScan As UShort
            Public dwFlags As UInteger
            Public time As UInteger
            Public dwExtraInfo As IntPtr
        End Structure

        ''' <summary>
        ''' Lays out a keyboard input record behind a type field; the two padding fields add eight
        ''' bytes after it.
        ''' </summary>
        Private Structure INPUTX
            Public type As UInteger
            Public Keyboard As KEYBDINPUT
            Private _padding1 As UInteger
            Private _padding2 As UInteger
        End Structure

        Public Delegate Sub NewMessagesArrivedEventHandler(roomId As String, messages As List(Of ChatMsg))
        Public Delegate Sub RequestFullExitEventHandler()
        Public Delegate Sub ReviewBacklogFoundEventHandler(count As Integer)

    End Class

    Friend Class SnipOverlay
        Inherits Form

        ''' <summary>
        ''' Stays Nothing unless a capture succeeds; the bitmap then belongs to whoever reads it.
        ''' </summary>
        Public Result As Bitmap = Nothing

        Private dragging As Boolean = False
        Private startPt As Point
        Private curRect As Rectangle = Rectangle.Empty
        <DllImport("user32.dll", EntryPoint:="SetThreadDpiAwarenessContext")>
        Private Shared Function SetThreadDpiAwarenessContext(ctx As IntPtr) As IntPtr
        End Function
        ''' <summary>
        ''' The Win32 per-monitor-aware-v2 DPI context, passed as the handle value -4.
        ''' </summary>
        Private Shared ReadOnly PER_MONITOR_AWARE_V2 As New IntPtr(-4) ' = (HANDLE)-4;

        ''' <summary>
        ''' Returns the thread's previous DPI context, or zero if the call fails or the API is
        ''' missing. Pass that value to RestoreThread afterwards.
        ''' </summary>
        Public Shared Function SetThreadAwareV2() As IntPtr
            Try
                Return SetThreadDpiAwarenessContext(PER_MONITOR_AWARE_V2)
            Catch
                Return IntPtr.Zero
            End Try
        End Function

        ''' <summary>
        ''' A zero value means nothing was changed, so there is nothing to put back.
        ''' </summary>
        Public Shared Sub RestoreThread(prev As IntPtr)
            Try
                If prev <> IntPtr.Zero Then SetThreadDpiAwarenessContext(prev)
            Catch
            End Try
        End Sub

        Public Sub New()
            ' The virtual screen spans all monitors, so the overlay can cover every display at
            ' once.
            Dim vs = SystemInformation.VirtualScreen

            Me.StartPosition = FormStartPosition.Manual
            Me.Bounds = vs

            Me.FormBorderStyle = FormBorderStyle.None
            Me.BackColor = Color.Black
            Me.Opacity = 0.3
            Me.TopMost = True
            Me.ShowInTaskbar = False
            Me.Cursor = Cursors.Cross
            Me.DoubleBuffered = True
            ' KeyPreview lets the form see Escape first, so it can cancel from any point.
            Me.KeyPreview = True  ' Esc
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyCode = Keys.Escape Then
                Me.DialogResult = DialogResult.Cancel
                Me.Close()
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            If e.Button = MouseButtons.Left Then
                dragging = True
                startPt = e.Location
                curRect = New Rectangle(e.Location, Size.Empty)
            End If
            MyBase.OnMouseDown(e)
        End Sub

        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            If dragging Then
                curRect = RectFromPoints(startPt, e.Location)
                Invalidate()
            End If
            MyBase.OnMouseMove(e)
        End Sub

        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            If dragging Then
                dragging = False
                Dim localRect = RectFromPoints(startPt, e.Location)
                ' A drag under 5 pixels in either direction is treated as a click and cancels.
                If localRect.Width >= 5 AndAlso localRect.Height >= 5 Then
                    ' Converts the overlay's client coordinates to screen coordinates for
                    ' CopyFromScreen.
                    Dim screenRect = Me.RectangleToScreen(localRect)
                    ' The overlay is hidden, pending paint messages are handled and the code waits
                    ' 80 ms, so the darkened overlay is gone before the screen is copied.
                    Me.Visible = False
                    Application.DoEvents()
                    System.Threading.Thread.Sleep(80)

                    Dim bmp As Bitmap = Nothing
                    Try
                        bmp = New Bitmap(screenRect.Width, screenRect.Height)
                        Using g = Graphics.FromImage(bmp)
                            g.CopyFromScreen(screenRect.X, screenRect.Y, 0, 0, screenRect.Size)
                        End Using
                        Result = bmp
                    Catch
                        ' On failure the partial bitmap is disposed, which leaves Result as
                        ' Nothing and the dialog cancelled.
                        If bmp IsNot Nothing Then bmp.Dispose()
                        Result = Nothing

                    End Try

                    ' OK is returned only when a bitmap was actually captured.
                    Me.DialogResult = If(Result Is Nothing, DialogResult.Cancel, DialogResult.OK)
                Else
                    Me.DialogResult = DialogResult.Cancel
                End If
                Me.Close()
            End If
            MyBase.OnMouseUp(e)
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            ' Draws nothing until the drag spans a positive area.
            If curRect.Width > 0 AndAlso curRect.Height > 0 Then
                Using p As New Pen(Color.FromArgb(90, 180, 255), 2)
                    e.Graphics.DrawRectangle(p, curRect)
                End Using
            End If

        End Sub

        ''' <summary>
        ''' Normalises a drag made in any direction: start (50,40) and end (10,70) give X 10, Y 40,
        ''' width 40, height 30.
        ''' </summary>
        Private Shared Function RectFromPoints(a As Point, b As Point) As Rectangle
            Return New Rectangle(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Abs(a.X - b.X), Math.Abs(a.Y - b.Y))
        End Function
    End Class
End Namespace
