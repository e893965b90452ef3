' Supplies the small state and handler objects that HomeForm's notice, alert and window code
' attach to controls and timers; each keeps the controls or form it works on in public fields and
' exposes methods used as event handlers. Notice cards size themselves in
' BottomLinePainter.RecalculateLayout, while group, share and load states flip form fields or hand
' data back to HomeForm and ask it to re-render. The one-shot timer objects stop and dispose their
' timer before running their deferred action, so that action runs once per timer.
' WindowPlacementGuard and WindowPositionLogger share form flags to keep the window maximized or
' inside the working area during and after startup, and the fade classes step Opacity up to 1.0.
Imports System.IO
Imports System.Text
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

Partial Public Class HomeForm
    Inherits EduXtraForm

    Partial Friend NotInheritable Class BottomLinePainter
        ''' <summary>
        ''' Panel that holds one notice card; its width drives every label width and its height is
        ''' rewritten by RecalculateLayout.
        ''' </summary>
        Public Container As System.Windows.Forms.Panel
        ''' <summary>
        ''' Used only as a re-entrancy flag by RecalculateLayout. Resizing labels and the container
        ''' can raise layout events that call back in, and the flag makes those nested calls return
        ''' at once.
        ''' </summary>
        Public IsHovered As Boolean
        Public TitleLabel As LabelControl
        Public DateLabel As LabelControl
        Public BodyLabel As LabelControl
        ''' <summary>
        ''' RecalculateLayout uses this as the minimum per-line height, so a value larger than the
        ''' measured font height spreads the body lines apart.
        ''' </summary>
        Public ItemIndex As Integer
        ''' <summary>
        ''' Set by RecalculateLayout to whether the body wraps to more than three lines, meaning it
        ''' can be clipped and toggled.
        ''' </summary>
        Public IsActive As Boolean
        ''' <summary>
        ''' When True the body is shown at full height even if it is longer than three lines.
        ''' </summary>
        Public IsExpanded As Boolean
        Public MoreLabel As LabelControl
        Public ItemLabels As List(Of LabelControl)
        ''' <summary>
        ''' Callback run after an expand click or a toggle. ToggleExpanded flips IsExpanded before
        ''' calling it.
        ''' </summary>
        Public OnClickFirst As VoidAction
        Public OnAction As VoidAction

        ''' <summary>
        ''' Sizes the labels to the container, picks the body height (full or clipped to three
        ''' lines), places the more/less label and any item labels below it, then grows the
        ''' container and the enclosing group to fit. Example: font height 16, ItemIndex 18, body
        ''' measured 80 high gives 5 lines, full 94 and clipped 54. Because 5 is more than 3 the
        ''' card becomes active, and when not expanded the body is 54 high.
        ''' </summary>
        Friend Sub RecalculateLayout()
            If IsHovered Then Return
            IsHovered = True
            Try
                ' Each label stretches to the container's right edge minus a 16 px margin, but
                ' never narrower than 80 px.
                TitleLabel.Width = Math.Max(80, Container.Width - TitleLabel.Left - 16)
                DateLabel.Width = Math.Max(80, Container.Width - DateLabel.Left - 16)
                BodyLabel.Width = Math.Max(80, Container.Width - BodyLabel.Left - 16)
                Dim bodyHeight As Integer = 20
                If Not String.IsNullOrEmpty(BodyLabel.Text) Then
                    ' Measures one sample character to get the height of a single line in the body
                    ' font.
                    Dim fontHeight As Integer = TextRenderer.MeasureText("가", BodyLabel.Font).Height
                    Dim lineHeight As Integer = Math.Max(fontHeight, ItemIndex)
                    Dim textSize As Size = TextRenderer.MeasureText(BodyLabel.Text, BodyLabel.Font, New Size(BodyLabel.Width, Integer.MaxValue), TextFormatFlags.WordBreak)
                    ' Divides the wrapped text height by the one-line height, rounding up, to
                    ' count lines. The Max(1, …) guards prevent a zero divisor and a zero line
                    ' count.
                    Dim lineCount As Integer = Math.Max(1, CInt(Math.Ceiling(textSize.Height / Math.Max(1, fontHeight))))
                    Dim fullHeight As Integer = lineCount * lineHeight + 4
                    Dim clippedHeight As Integer = lineHeight * 3
                    IsActive = lineCount > 3
                    ' A collapsed, clippable body uses three lines. Otherwise the full height is
                    ' used, and the result is never below 20 px.
                    bodyHeight = Math.Max(20, If(IsExpanded OrElse Not IsActive, fullHeight, clippedHeight))
                    ' Optional diagnostics: when the environment variable is set to "1", one line
                    ' of layout numbers is appended to a log under the startup folder. Write
                    ' failures are swallowed so layout continues.
                    If Environment.GetEnvironmentVariable("EASYEDU_NOTICEDBG") = "1" Then
                        Try
                            File.AppendAllText(Path.Combine(Application.StartupPath, "tmp", "notice_layout.log"), String.Format("{0:HH:mm:ss} w={1} lineH={2} dx={3} szH={4} 줄수={5} clipped={6} expanded={7} bh={8} | {9}", Now, BodyLabel.Width, fontHeight, ItemIndex, textSize.Height, lineCount, IsActive, IsExpanded, bodyHeight, Strings.Left(BodyLabel.Text, 20)) & vbCrLf)
                        Catch
                        End Try
                    End If
                Else
                    ' Empty body text is never clippable, and the body keeps the 20 px default
                    ' height.
                    IsActive = False
                End If
                BodyLabel.Height = bodyHeight
                ' The toggle label stays visible while expanded, even if the text would no longer
                ' need clipping, so the user can collapse it again.
                MoreLabel.Visible = IsActive OrElse IsExpanded
                MoreLabel.Text = If(IsExpanded, "▴ 접기", "▾ 더 보기")
                ' Body labels start at y = 62, and the toggle sits 2 px below the body.
                MoreLabel.SetBounds(20, 62 + bodyHeight + 2, 120, 16)
                ' Item labels start after the body, plus 20 px when the toggle is shown, plus a 6
                ' px gap when there are items. Example: body 54, toggle shown and items present
                ' gives 62+54+20+6 = 142.
                Dim top As Integer = 62 + bodyHeight + If(MoreLabel.Visible, 20, 0) + If(ItemLabels.Count > 0, 6, 0)
                For Each itemLabel As LabelControl In ItemLabels
                    ' Each item label is 18 px high on a 20 px pitch and spans the container width
                    ' minus 36 px, at least 80 px.
                    itemLabel.SetBounds(20, top, Math.Max(80, Container.Width - 36), 18)
                    top += 20
                Next
                ' Leaves a 20 px bottom margin below the last item.
                Container.Height = top + 20
                ' The hand cursor marks the card as clickable only when there is something to
                ' expand or collapse.
                Container.Cursor = If(IsActive OrElse IsExpanded, Cursors.Hand, Cursors.Default)
                BodyLabel.Cursor = Container.Cursor
                Dim parentControl As Control = Container.Parent
                If parentControl IsNot Nothing Then
                    ' Repaints the parent and its children so sibling cards redraw at their new
                    ' positions.
                    parentControl.Invalidate(True)
                    Dim group As GroupControl = TryCast(parentControl.Parent, GroupControl)
                    ' A group that fills its parent is sized by docking. Any other group is
                    ' resized to the sum of its content children's heights plus 42 px for its
                    ' caption and padding.
                    If group IsNot Nothing AndAlso group.Dock <> DockStyle.Fill Then
                        Dim total As Integer = 0
                        For Each child As Control In parentControl.Controls
                            total += child.Height
                        Next
                        group.Height = total + 42
                    End If
                End If
            Finally
                ' Cleared in Finally so an exception during layout cannot leave the card locked
                ' against later recalculations.
                IsHovered = False
            End Try
        End Sub

        ''' <summary>
        ''' Forwards the click to OnClickFirst without changing IsExpanded.
        ''' </summary>
        Friend Sub OnExpandClicked(s As Object, e As EventArgs)
            OnClickFirst.Invoke()
        End Sub

        ''' <summary>
        ''' Does nothing for a short body that is not expanded. Otherwise it flips the expanded
        ''' state and calls OnClickFirst.
        ''' </summary>
        Friend Sub ToggleExpanded()
            If IsActive OrElse IsExpanded Then
                IsExpanded = Not IsExpanded
                OnClickFirst.Invoke()
            End If
        End Sub

        ''' <summary>
        ''' The five link handlers all run the same OnAction callback, so any of them can be
        ''' attached to an event.
        ''' </summary>
        Friend Sub OnLinkOneClicked(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub

        Friend Sub OnLinkTwoClicked(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub

        Friend Sub OnLinkThreeClicked(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub

        Friend Sub OnLinkFourClicked(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub

        Friend Sub OnLinkFiveClicked(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub
    End Class

    ''' <summary>
    ''' Per-link state for a notice attachment; OnClick opens the stored file through the form.
    ''' </summary>
    Friend NotInheritable Class AttachmentLinkState
        Public FileUrl As String
        Public FileName As String
        Public Owner As BottomLinePainter

        ''' <summary>
        ''' Copies only the URL and file name. Owner must be set separately before OpenAttachment is
        ''' called.
        ''' </summary>
        Public Sub New(other As AttachmentLinkState)
            If other IsNot Nothing Then
                FileUrl = other.FileUrl
                FileName = other.FileName
            End If
        End Sub

        Friend Sub OnClick(sender As Object, e As EventArgs)
            OpenAttachment()
        End Sub

        Friend Sub OpenAttachment()
            ' Reaches the form through the Owner's Owner and passes both the URL and the display
            ' name to 공지첨부열기.
            Owner.Owner.공지첨부열기(FileUrl, FileName)
        End Sub
    End Class

    ''' <summary>
    ''' Click state for a notice group's show-all toggle; IsSchoolMode picks which of the form's two
    ''' flags it flips.
    ''' </summary>
    Friend NotInheritable Class NoticeGroupState
        Public IsSchoolMode As Boolean
        Public Home As HomeForm

        Public Sub New(other As NoticeGroupState)
            If other IsNot Nothing Then IsSchoolMode = other.IsSchoolMode
        End Sub

        Friend Sub OnClick(sender As Object, e As EventArgs)
            ToggleShowAll()
        End Sub

        ''' <summary>
        ''' Flips schoolShowAll or eduShowAll on the form, then calls RenderNotices so the list is
        ''' rebuilt with the new setting.
        ''' </summary>
        Friend Sub ToggleShowAll()
            If IsSchoolMode Then
                Home.schoolShowAll = Not Home.schoolShowAll
            Else
                Home.eduShowAll = Not Home.eduShowAll
            End If
            Home.RenderNotices()
        End Sub
    End Class

    Friend NotInheritable Class ShareCheckState
        Public AlertKeys As List(Of String)
        Public AutoNames As List(Of String)
        Public Home As HomeForm

        ''' <summary>
        ''' Copies the list references, so both instances share the same list objects.
        ''' </summary>
        Public Sub New(other As ShareCheckState)
            If other IsNot Nothing Then
                AlertKeys = other.AlertKeys
                AutoNames = other.AutoNames
            End If
        End Sub

        ''' <summary>
        ''' Replaces the form's share alert and auto-name lists with this object's lists, then
        ''' re-renders the notices so they reflect the new settings.
        ''' </summary>
        Friend Sub ApplyShareSettings()
            Home.shareAlertKeys = AlertKeys
            Home.shareAutoNames = AutoNames
            Home.RenderNotices()
        End Sub
    End Class

    ''' <summary>
    ''' Green-accented action panel: a thin border, a 5 px bar on the left, and a button kept near
    ''' the right edge.
    ''' </summary>
    Friend NotInheritable Class ActionButtonPanel
        Public Panel As System.Windows.Forms.Panel
        Public ActionButton As SimpleButton
        Public OnAction As VoidAction

        Friend Sub OnPaint(s As Object, e As PaintEventArgs)
            Using borderPen As New Pen(Color.FromArgb(120, 190, 150))
                ' Subtracting 1 keeps the right and bottom border lines inside the panel, since
                ' DrawRectangle draws one pixel past the given size.
                e.Graphics.DrawRectangle(borderPen, 0, 0, Panel.Width - 1, Panel.Height - 1)
            End Using
            Using barBrush As New SolidBrush(Color.FromArgb(0, 150, 90))
                e.Graphics.FillRectangle(barBrush, 0, 0, 5, Panel.Height)
            End Using
        End Sub

        Friend Sub PositionButton()
            ' Right-aligns the button with a 14 px margin, but not left of x = 120. Example: panel
            ' 400 wide and button 100 wide gives x = 286.
            ActionButton.Location = New Point(Math.Max(120, Panel.Width - ActionButton.Width - 14), 12)
        End Sub

        Friend Sub OnButtonClick(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub
    End Class

    ''' <summary>
    ''' Red-accented alert panel. Clicking the panel itself passes Shares to the form, while its
    ''' button runs OnAction.
    ''' </summary>
    Friend NotInheritable Class AlertSharePanel
        Public Panel As System.Windows.Forms.Panel
        Public Shares As List(Of String)
        Public ActionButton As SimpleButton
        Public OnAction As VoidAction
        Public Home As HomeForm

        ''' <summary>
        ''' Copies every field except Home, which must be assigned before ReceiveShares runs.
        ''' </summary>
        Public Sub New(other As AlertSharePanel)
            If other IsNot Nothing Then
                Panel = other.Panel
                Shares = other.Shares
                ActionButton = other.ActionButton
                OnAction = other.OnAction
            End If
        End Sub

        Friend Sub OnPaint(s As Object, e As PaintEventArgs)
            Using borderPen As New Pen(Color.FromArgb(224, 122, 122))
                e.Graphics.DrawRectangle(borderPen, 0, 0, Panel.Width - 1, Panel.Height - 1)
            End Using
            Using barBrush As New SolidBrush(Color.FromArgb(214, 68, 68))
                e.Graphics.FillRectangle(barBrush, 0, 0, 5, Panel.Height)
            End Using
        End Sub

        Friend Sub OnClick(sender As Object, e As EventArgs)
            ReceiveShares()
        End Sub

        ''' <summary>
        ''' Hands the stored share list to the form's ReceiveSharesFromAlert.
        ''' </summary>
        Friend Sub ReceiveShares()
            Home.ReceiveSharesFromAlert(Shares)
        End Sub

        Friend Sub PositionButton()
            ' Same right-aligned rule as the green panel, with the button placed 1 px lower at y =
            ' 13.
            ActionButton.Location = New Point(Math.Max(120, Panel.Width - ActionButton.Width - 14), 13)
        End Sub

        Friend Sub OnButtonClick(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub
    End Class

    ''' <summary>
    ''' Holds notice and attachment rows (string arrays) so they can be passed to the form in a
    ''' single call.
    ''' </summary>
    Friend NotInheritable Class NoticeLoadState
        Public Notices As List(Of String())
        Public Attachments As List(Of String())
        Public Home As HomeForm

        Friend Sub RenderNotices()
            Home.PopulateNotices(Notices, Attachments)
        End Sub
    End Class

    ''' <summary>
    ''' Row divider: draws a light bottom line inset 16 px on each side and keeps a title label
    ''' pinned near the right.
    ''' </summary>
    Friend NotInheritable Class DividerPanel
        Public Panel As System.Windows.Forms.Panel
        Public TitleLabel As LabelControl
        Public RightMargin As Integer
        Public DetailLabel As LabelControl
        Public OnAction As VoidAction

        Friend Sub OnPaint(s As Object, e As PaintEventArgs)
            Using linePen As New Pen(Color.FromArgb(240, 244, 248))
                e.Graphics.DrawLine(linePen, 16, Panel.Height - 1, Panel.Width - 16, Panel.Height - 1)
            End Using
        End Sub

        Friend Sub LayoutLabels()
            ' Puts the title RightMargin + 14 px in from the right edge, but not left of x = 80.
            TitleLabel.Left = Math.Max(80, Panel.Width - RightMargin - 14)
            ' The detail label fills the space up to 8 px before the title, at least 60 px.
            ' Example: width 500, RightMargin 100 and detail at x = 20 gives a title at 386 and a
            ' detail width of 358.
            DetailLabel.Width = Math.Max(60, TitleLabel.Left - DetailLabel.Left - 8)
        End Sub

        Friend Sub OnClick(s As Object, e As EventArgs)
            OnAction.Invoke()
        End Sub
    End Class

    Friend NotInheritable Class RoundCornerBinding
        Public Control As System.Windows.Forms.Control
        Public Radius As Integer
        Public Home As HomeForm

        ''' <summary>
        ''' Forwards the event to ApplyRound with the stored control and corner radius.
        ''' </summary>
        Friend Sub OnRoundRequested(s As Object, e As EventArgs)
            Home.ApplyRound(Control, Radius)
        End Sub
    End Class

    ''' <summary>
    ''' Startup and ongoing window-position guard. FirstTimer runs one maximize-and-correct pass,
    ''' and MonitorTimer keeps re-maximizing a normal window that no longer fits the screen.
    ''' </summary>
    Friend NotInheritable Class WindowPlacementGuard
        Public FirstTimer As System.Windows.Forms.Timer
        Public MonitorTimer As System.Windows.Forms.Timer
        Public Context As HomeContext

        Public Sub New(other As WindowPlacementGuard)
            If other IsNot Nothing Then
                FirstTimer = other.FirstTimer
                MonitorTimer = other.MonitorTimer
            End If
        End Sub

        Friend Sub OnFirstTick(sender As Object, e As EventArgs)
            RestoreMaximized()
        End Sub

        ''' <summary>
        ''' Stops and disposes FirstTimer first so the startup pass runs once. _시작배치중 is cleared on
        ''' every path, including the early return for a closed or hidden form and after any
        ''' exception, so CheckPlacement is no longer held off.
        ''' </summary>
        Friend Sub RestoreMaximized()
            FirstTimer.Stop()
            FirstTimer.Dispose()
            Try
                If Context.Home.IsDisposed OrElse Not Context.Home.Visible Then
                    Context.Home._시작배치중 = False
                    Return
                End If
                If Context.Home.WindowState <> FormWindowState.Maximized Then
                    ' _자리보정중 is raised only while WindowState is changed, so CheckPlacement skips
                    ' ticks during this change. Finally makes sure it is lowered again.
                    Context.Home._자리보정중 = True
                    Try
                        Context.Home.WindowState = FormWindowState.Maximized
                    Finally
                        Context.Home._자리보정중 = False
                    End Try
                End If
                Context.Home.보통자리바로잡기()
            Catch
            End Try
            Context.Home._시작배치중 = False
            ' If maximizing did not hold, the normal window is moved back onto the screen.
            If Context.Home.WindowState <> FormWindowState.Maximized Then Context.Home.창을화면안으로()
        End Sub

        Friend Sub OnMonitorTick(sender As Object, e As EventArgs)
            CheckPlacement()
        End Sub

        ''' <summary>
        ''' Acts only on a visible, normal-state window when no correction or startup placement is
        ''' in progress. Once the form is disposed, the monitor timer is stopped.
        ''' </summary>
        Friend Sub CheckPlacement()
            Try
                If Context.Home.IsDisposed Then
                    MonitorTimer.Stop()
                    Return
                End If
                If Not (Context.Home.Visible AndAlso Not Context.Home._자리보정중) OrElse Context.Home._시작배치중 Then Return
                If Context.Home.WindowState <> FormWindowState.Normal Then Return
                Dim workArea As Rectangle = Screen.FromHandle(Context.Home.Handle).WorkingArea
                Dim windowBounds As Rectangle = Context.Home.Bounds
                ' Re-maximizes when the window is more than 4 px wider or taller than the working
                ' area, or its top is more than 8 px above it. Example: working area 1920×1040 at
                ' y = 0 and window width 1930 gives 1930 > 1924, so it maximizes.
                If Not (windowBounds.Width <= workArea.Width + 4 AndAlso windowBounds.Height <= workArea.Height + 4) OrElse windowBounds.Y < workArea.Y - 8 Then
                    Try
                        ' Logs each correction to a file, and a failed write is ignored so the
                        ' correction still happens.
                        File.AppendAllText(Path.Combine(Application.StartupPath, "homeguard.log"), Now.ToString("MM-dd HH:mm:ss ") & "보통 창이 화면보다 큼 " & windowBounds.ToString() & " 화면=" & workArea.ToString() & " → 다시 최대화" & vbCrLf)
                    Catch
                    End Try
                    Context.Home._자리보정중 = True
                    Try
                        Context.Home.WindowState = FormWindowState.Maximized
                    Finally
                        Context.Home._자리보정중 = False
                    End Try
                End If
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Records the window state, bounds, client size and monitor on every tick into Log, then
    ''' writes everything to a file once 12 seconds have passed.
    ''' </summary>
    Friend NotInheritable Class WindowPositionLogger
        Public Log As StringBuilder
        Public Started As Date
        Public Timer As System.Windows.Forms.Timer
        Public Guard As WindowPlacementGuard

        ''' <summary>
        ''' Guard is not copied and must be set before the first tick.
        ''' </summary>
        Public Sub New(other As WindowPositionLogger)
            If other IsNot Nothing Then
                Log = other.Log
                Started = other.Started
                Timer = other.Timer
            End If
        End Sub

        Friend Sub OnTick(sender As Object, e As EventArgs)
            WriteSnapshot()
        End Sub

        Friend Sub WriteSnapshot()
            Try
                Dim monitor As Screen = Screen.FromHandle(Guard.Context.Home.Handle)
                ' Each line starts with the seconds since Started, one decimal place, for example
                ' "3.2s".
                Log.AppendLine((Now - Started).TotalSeconds.ToString("0.0") & "s " & Guard.Context.Home.WindowState.ToString() & " 자리=" & Guard.Context.Home.Bounds.ToString() & " 클라=" & Guard.Context.Home.ClientSize.ToString() & " 모니터=" & monitor.DeviceName & monitor.Bounds.ToString() & " 보임=" & CStr(Guard.Context.Home.Visible))
            Catch ex As Exception
                ' A failed snapshot adds an error line instead of stopping the timer, so sampling
                ' continues until the time limit.
                Log.AppendLine("오류 " & ex.Message)
            End Try
            ' After 12 seconds the timer is stopped and disposed and the whole log is written in
            ' one go. Write failures are ignored.
            If (Now - Started).TotalSeconds >= 12 Then
                Timer.Stop()
                Timer.Dispose()
                Try
                    File.WriteAllText(Path.Combine(Application.StartupPath, "homepos.log"), Log.ToString(), Encoding.UTF8)
                Catch
                End Try
            End If
        End Sub
    End Class

    Friend NotInheritable Class AlertLoader2
        Public PageIndex As Integer
        Public PageSize As Integer
        Public SearchText As String
        Public Context As HomeContext

        Public Sub New(other As AlertLoader2)
            If other IsNot Nothing Then
                PageIndex = other.PageIndex
                PageSize = other.PageSize
                SearchText = other.SearchText
            End If
        End Sub

        ''' <summary>
        ''' Gathers one page of alerts through HomeAlerts.모으기, then queues ApplyAlerts on the form's
        ''' UI thread with BeginInvoke. If gathering fails, Alerts stays Nothing and that is still
        ''' passed on.
        ''' </summary>
        Friend Sub LoadAlerts()
            Dim updater As New AlertPanelUpdater(Nothing)
            updater.Loader = Me
            updater.Alerts = Nothing
            Try
                updater.Alerts = HomeAlerts.모으기(PageIndex, PageSize, SearchText)
            Catch
            End Try
            Try
                ' BeginInvoke needs a live window handle, so a closed form or one without a handle
                ' is skipped.
                If Context.Home.IsDisposed OrElse Not Context.Home.IsHandleCreated Then Return
                Context.Home.BeginInvoke(New MethodInvoker(AddressOf updater.ApplyAlerts))
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Carries the gathered alerts to the UI thread; ApplyAlerts reaches the form through
    ''' Loader.Context.
    ''' </summary>
    Friend NotInheritable Class AlertPanelUpdater
        Public Alerts As List(Of HomeAlerts.알림)
        Public Loader As AlertLoader2

        Public Sub New(other As AlertPanelUpdater)
            If other IsNot Nothing Then Alerts = other.Alerts
        End Sub

        Friend Sub ApplyAlerts()
            Loader.Context.Home.FillAlertPanel(Alerts)
        End Sub
    End Class

    Friend NotInheritable Class RosterConfirmAction
        Public Message As String
        Public Home As HomeForm

        Public Sub New(other As RosterConfirmAction)
            If other IsNot Nothing Then Message = other.Message
        End Sub

        ''' <summary>
        ''' Shows Message in an OK dialog owned by the form. Any exception from the dialog is
        ''' swallowed.
        ''' </summary>
        Friend Sub ShowRoster()
            Try
                EduMsg.Show(Home, Message, "정본 명단 확인", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class TextbookOpenAction
        Public Timer As System.Windows.Forms.Timer
        Public Context As HomeContext

        Public Sub New(other As TextbookOpenAction)
            If other IsNot Nothing Then Timer = other.Timer
        End Sub

        Friend Sub OnTick(sender As Object, e As EventArgs)
            OpenTextbookSelect()
        End Sub

        ''' <summary>
        ''' One-shot: the timer is stopped and disposed before the textbook window opens, so a tick
        ''' can only open it once. Errors while opening are ignored.
        ''' </summary>
        Friend Sub OpenTextbookSelect()
            Timer.Stop()
            Timer.Dispose()
            Try
                Dim selectForm As New TextbookSelectForm()
                ' Making the form the owner keeps the textbook window above it and closes it with
                ' the form.
                selectForm.Owner = Context.Home
                selectForm.Show()
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class MenuItemInvoker
        Public Timer As System.Windows.Forms.Timer
        Public Context As HomeContext

        Public Sub New(other As MenuItemInvoker)
            If other IsNot Nothing Then Timer = other.Timer
        End Sub

        Friend Sub OnTick(sender As Object, e As EventArgs)
            InvokeMenuItem()
        End Sub

        ''' <summary>
        ''' One-shot: runs the first vb6Items entry whose text matches Context.MenuText with spaces
        ''' ignored and whose Action is set. Example: "Class List" matches "ClassList".
        ''' </summary>
        Friend Sub InvokeMenuItem()
            Timer.Stop()
            Timer.Dispose()
            ' Stays at the default string when no item matches, or becomes "ERROR …" if the lookup
            ' or action throws, then is written to the log.
            Dim result As String = "없음"
            Try
                For Each item As Vb6MenuItem In Context.Home.vb6Items
                    If item.Text.Replace(" ", "") = Context.MenuText.Replace(" ", "") AndAlso item.Action IsNot Nothing Then
                        result = item.Text
                        item.Action.Invoke()
                        Exit For
                    End If
                Next
            Catch ex As Exception
                result = "ERROR " & ex.Message
            End Try
            Try
                ' WriteAllText replaces the log each time, so it only ever holds the most recent
                ' menu invocation.
                File.WriteAllText(Path.Combine(Application.StartupPath, "homemenu.log"), "메뉴 '" & Context.MenuText & "' → " & result & " " & Now.ToString("HH:mm:ss"), Encoding.UTF8)
            Catch
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' Shared link to the form plus the menu text used by MenuItemInvoker. The copy constructor
    ''' copies only MenuText.
    ''' </summary>
    Friend NotInheritable Class HomeContext
        Public MenuText As String
        Public Home As HomeForm

        Public Sub New(other As HomeContext)
            If other IsNot Nothing Then MenuText = other.MenuText
        End Sub
    End Class

    Friend NotInheritable Class HakbanRefreshAction
        Public Timer As System.Windows.Forms.Timer
        Public Context As HomeContext

        Public Sub New(other As HakbanRefreshAction)
            If other IsNot Nothing Then Timer = other.Timer
        End Sub

        Friend Sub OnTick(sender As Object, e As EventArgs)
            RefreshHakban()
        End Sub

        ''' <summary>
        ''' One-shot deferred call to ChangeHakban. Exceptions from it are swallowed.
        ''' </summary>
        Friend Sub RefreshHakban()
            Timer.Stop()
            Timer.Dispose()
            Try
                Context.Home.ChangeHakban()
            Catch
            End Try
        End Sub
    End Class

    Friend NotInheritable Class FadeInStarter
        Public Timer As System.Windows.Forms.Timer
        Public Home As HomeForm

        Friend Sub OnTick(sender As Object, e As EventArgs)
            StartFade()
        End Sub

        ''' <summary>
        ''' One-shot starter for the fade. It creates a 16 ms timer whose handler raises Opacity. If
        ''' setup throws, Opacity is set straight to 1.0 so the form is not left transparent.
        ''' </summary>
        Friend Sub StartFade()
            Timer.Stop()
            Timer.Dispose()
            Try
                Dim handler As New FadeInTimerHandler()
                handler.Starter = Me
                If Home.IsDisposed Then Return
                handler.Timer = New System.Windows.Forms.Timer() With {.Interval = 16}
                AddHandler handler.Timer.Tick, AddressOf handler.OnTick
                handler.Timer.Start()
            Catch
                Try
                    Home.Opacity = 1.0
                Catch
                End Try
            End Try
        End Sub
    End Class

    Friend NotInheritable Class FadeInTimerHandler
        Public Timer As System.Windows.Forms.Timer
        Public Starter As FadeInStarter

        Friend Sub OnTick(sender As Object, e As EventArgs)
            Fade()
        End Sub

        ''' <summary>
        ''' Adds 0.07 per tick, capped at 1.0, and stops at full opacity. From 0 it reaches 1.0 on
        ''' the fifteenth tick, about 240 ms at 16 ms per tick. The timer is also stopped if the
        ''' form is disposed first.
        ''' </summary>
        Friend Sub Fade()
            If Starter.Home.IsDisposed Then
                Timer.Stop()
                Timer.Dispose()
            Else
                Starter.Home.Opacity = Math.Min(1.0, Starter.Home.Opacity + 0.07)
                If Starter.Home.Opacity >= 1.0 Then
                    Timer.Stop()
                    Timer.Dispose()
                End If
            End If
        End Sub
    End Class

#Region "Acc_Open_Frm_Size - 폼 크기/위치 저장"

    ''' <summary>
    ''' Win32 WINDOWPLACEMENT layout with its POINT and RECT members spread into separate Integer
    ''' fields: the minimized position, the maximized position and the normal-state rectangle, in
    ''' that order.
    ''' </summary>
    Private Structure WINDOWPLACEMENT
        Public length As Integer
        Public flags As Integer
        Public showCmd As Integer
        Public ptMinX As Integer
        Public ptMinY As Integer
        Public ptMaxX As Integer
        Public ptMaxY As Integer
        Public rcLeft As Integer
        Public rcTop As Integer
        Public rcRight As Integer
        Public rcBottom As Integer
    End Structure

#End Region

End Class
End Namespace
