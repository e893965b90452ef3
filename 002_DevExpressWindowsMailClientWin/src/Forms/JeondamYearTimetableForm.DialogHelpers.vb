' Small holder classes nested in the timetable form act as event targets for its dialogs: the form
' fills their public fields with controls and data, and each handler forwards to one method that
' does the work. The event editor moves rows up when the area combo hides, then writes each edited
' field through EasyEduDb under a three-part key. The fixed-time dialog deletes a fixed slot and
' resets its sheet cell. Other classes close and drag borderless dialogs, pass a chosen index or
' typed text back through shared objects and DialogResult, export the timetable, and capture
' dialogs to PNG files on a one-shot timer.
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm

    ' ── 행사 수정 창 (배치/저장) ──────────────────────────────────────────────
    Partial Friend NotInheritable Class EventDialogEditor
        Public FirstCombo As ComboBox
        Public AreaLabel As Label
        Public AreaCombo As ComboBox
        ''' <summary>
        ''' Used as a vertical pixel offset, not a list index: ApplyLayout subtracts it from every
        ''' row below the area combo when that combo is hidden.
        ''' </summary>
        Public SelectedIndex As Integer
        ''' <summary>
        ''' Labels, LabelIndexes, Combos and ComboIndexes are read at positions 0 to 2, so each
        ''' needs at least three entries; the Indexes arrays hold baseline Top values.
        ''' </summary>
        Public Labels As Label()
        Public LabelIndexes As Integer()
        Public Combos As ComboBox()
        Public ComboIndexes As Integer()
        ''' <summary>
        ''' Each pair is a control and its baseline Top, so layout can be recomputed from fixed
        ''' baselines rather than from current positions.
        ''' </summary>
        Public ControlRows As List(Of Tuple(Of Control, Integer))
        ''' <summary>
        ''' Baseline client height of the dialog; zero or less leaves the form size alone in
        ''' ApplyLayout.
        ''' </summary>
        Public FormHeight As Integer
        Public ColumnCount As Integer
        ''' <summary>
        ''' ColumnCount, KeyText and Count are passed together to every Update학년행사Field call and
        ''' together pick the row being edited.
        ''' </summary>
        Public KeyText As String
        Public Count As Integer
        Public EventNameBox As TextBox
        Public TextB As TextBox
        Public NoteBox As TextBox
        Public Helper As UiRefreshCallback
        Public Frame As DragHost

        Friend Sub ApplyLayout()
            ' The area label and combo are shown only when the first combo's text is one of these
            ' four subject names.
            Dim showRI As Boolean = FirstCombo.Text = "창의적체험활동" OrElse FirstCombo.Text = "자율" OrElse FirstCombo.Text = "동아리" OrElse FirstCombo.Text = "진로"
            AreaLabel.Visible = showRI
            AreaCombo.Visible = showRI

            ' 영역 콤보가 사라지면 그 한 줄만큼 아래 줄들을 끌어올림
            If Not showRI Then
                ' The hidden combo is reset to its first item because SaveEvent still writes
                ' AreaCombo.Text when it is hidden; setting index 0 throws if the combo has no
                ' items.
                AreaCombo.SelectedIndex = 0
            End If

            ' Positions come from the stored baselines, so calling this again after the combo
            ' reappears puts rows back exactly. Example: SelectedIndex 30, baseline 100 gives Top
            ' 70 when hidden and 100 when shown; FormHeight 400 gives client height 370.
            Dim elemDelta As Integer = If(showRI, 0, -SelectedIndex)
            For i As Integer = 0 To 2
                Labels(i).Top = LabelIndexes(i) + elemDelta
                Combos(i).Top = ComboIndexes(i) + elemDelta
            Next
            For Each p As Tuple(Of Control, Integer) In ControlRows
                p.Item1.Top = p.Item2 + elemDelta
            Next
            If FormHeight > 0 Then Frame.Form.ClientSize = New System.Drawing.Size(Frame.Form.ClientSize.Width, FormHeight + elemDelta)
        End Sub

        Friend Sub OnSaveClicked(sender As Object, e As EventArgs)
            SaveEvent()
        End Sub

        ' ── 저장 콜백 ──────────────────────────────────────────────────────
        Friend Sub SaveEvent()
            Try
                ' Each field is a separate call; if one throws, control jumps to the Catch, later
                ' fields are not written in this call, and the dialog stays open.
                EasyEduDb.Update학년행사Field(ColumnCount, KeyText, Count, "행사명", EventNameBox.Text)
                EasyEduDb.Update학년행사Field(ColumnCount, KeyText, Count, "적용과목", FirstCombo.Text)
                EasyEduDb.Update학년행사Field(ColumnCount, KeyText, Count, "영역", AreaCombo.Text)
                For i As Integer = 0 To 2
                    ' Fields 관련영역1 to 관련영역3 come from combos 0 to 2, and only these values are
                    ' trimmed before saving.
                    EasyEduDb.Update학년행사Field(ColumnCount, KeyText, Count, $"관련영역{i + 1}", Combos(i).Text.Trim())
                Next
                EasyEduDb.Update학년행사Field(ColumnCount, KeyText, Count, "학습주제", TextB.Text)
                EasyEduDb.Update학년행사Field(ColumnCount, KeyText, Count, "비고", NoteBox.Text)
                EduMsg.Show("저장 완료", "행사 수정", MessageBoxButtons.OK, MessageBoxIcon.Information)
                ' Setting DialogResult before Close lets the caller of ShowDialog see OK only
                ' after every write succeeded.
                Frame.Form.DialogResult = System.Windows.Forms.DialogResult.OK
                Frame.Form.Close()
            Catch ex As Exception
                EduMsg.Show("저장 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        Friend Sub OnRefreshClicked(sender As Object, e As EventArgs)
            Helper.Invoke()
        End Sub
    End Class

    ' ── 테두리 없는 창: 닫기 / 테두리 그리기 ──────────────────────────────────
    Friend NotInheritable Class DragHost
        Public Form As System.Windows.Forms.Form

        ''' <summary>
        ''' Copies only Form, so a copy closes and outlines the same window.
        ''' </summary>
        Public Sub New(other As DragHost)
            If other IsNot Nothing Then Form = other.Form
        End Sub

        Friend Sub OnCloseRequested(sender As Object, e As EventArgs)
            CloseForm()
        End Sub

        Friend Sub CloseForm()
            Form.Close()
        End Sub

        Friend Sub OnCancelRequested(sender As Object, e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Form.Close()
        End Sub

        ''' <summary>
        ''' The width and height are reduced by one because a one-pixel pen outlines one pixel past
        ''' the given size. A 300 by 200 client area gives a rectangle from 0,0 to 299,199, the last
        ''' visible pixels.
        ''' </summary>
        Friend Sub DrawBorder(sender As Object, pe As PaintEventArgs)
            Using borderPen As New Pen(Color.FromArgb(180, 180, 180), 1.0F)
                pe.Graphics.DrawRectangle(borderPen, 0, 0,
                                          Form.ClientSize.Width - 1, Form.ClientSize.Height - 1)
            End Using
        End Sub
    End Class

    ' ── 창 끌어 옮기기 ────────────────────────────────────────────────────────
    Friend NotInheritable Class DragState
        ''' <summary>
        ''' Mouse position inside the grabbed control at button press, in that control's
        ''' coordinates.
        ''' </summary>
        Public DragStartPoint As System.Drawing.Point
        Public DialogHolder As FixedInfoDialogState

        ''' <summary>
        ''' Copies only DragStartPoint; DialogHolder must be assigned before any move event arrives,
        ''' or the move handlers dereference Nothing.
        ''' </summary>
        Public Sub New(other As DragState)
            If other IsNot Nothing Then DragStartPoint = other.DragStartPoint
        End Sub

        Friend Sub OnDragStart(sd As Object, md As MouseEventArgs)
            If md.Button = MouseButtons.Left Then DragStartPoint = md.Location
        End Sub

        Friend Sub OnDragMove(sd As Object, mm As MouseEventArgs)
            ' The control moves with the form, so the mouse offset from the press point is the
            ' distance to move. Example: press at 10,5 and move event at 25,8 shift the form 15
            ' right and 3 down, after which the pointer is back at 10,5 relative to the control.
            If mm.Button = MouseButtons.Left Then DialogHolder.DialogForm.Location = New System.Drawing.Point(DialogHolder.DialogForm.Left + mm.X - DragStartPoint.X, DialogHolder.DialogForm.Top + mm.Y - DragStartPoint.Y)
        End Sub

        ''' <summary>
        ''' Same logic as OnDragStart and OnDragMove, so the pair can be hooked to a second control.
        ''' </summary>
        Friend Sub OnDragStarted(sd As Object, md As MouseEventArgs)
            If md.Button = MouseButtons.Left Then DragStartPoint = md.Location
        End Sub

        Friend Sub OnDragMoveFallback(sd As Object, mm As MouseEventArgs)
            If mm.Button = MouseButtons.Left Then DialogHolder.DialogForm.Location = New System.Drawing.Point(DialogHolder.DialogForm.Left + mm.X - DragStartPoint.X, DialogHolder.DialogForm.Top + mm.Y - DragStartPoint.Y)
        End Sub
    End Class

    ' ── 고정 시간 해제 ────────────────────────────────────────────────────────
    Friend NotInheritable Class FixedInfoDialogState
        Public DialogForm As System.Windows.Forms.Form
        Public Context As FixedTimeState

        ''' <summary>
        ''' Copies only DialogForm; Context must be set before ReleaseFixedTime runs.
        ''' </summary>
        Public Sub New(other As FixedInfoDialogState)
            If other IsNot Nothing Then DialogForm = other.DialogForm
        End Sub

        Friend Sub OnCloseClick(sender As Object, e As EventArgs)
            CloseForm()
        End Sub

        Friend Sub CloseForm()
            DialogForm.Close()
        End Sub

        Friend Sub OnReleaseClick(sender As Object, e As EventArgs)
            ReleaseFixedTime()
        End Sub

        Friend Sub ReleaseFixedTime()
            If EduMsg.Show("이 고정시간을 해제합니까?", "확인", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then
                ' The slot is identified by the owner form's selected grade, the subject code, the
                ' school year, the slot row's 날짜 text and its 교시 as an integer, with -1 as the
                ' last argument; Convert.ToInt32 throws if 교시 is DBNull.
                EasyEduDb.Delete교과고정시간(Context.Cell.OwnerForm.selectedGrade, Context.SubjectCode, AppSettings.gYear, Context.SlotRow("날짜").ToString(), Convert.ToInt32(Context.SlotRow("교시")), -1)
                ' After the delete, the cell's Tag, colours and font are set back to the plain
                ' look so the sheet shows it as not fixed without a reload.
                Context.Cell.Sheet.Cells(Context.Cell.Row, Context.Cell.Column).Tag = Nothing
                Context.Cell.Sheet.Cells(Context.Cell.Row, Context.Cell.Column).ForeColor = AppSettings.ClrNormalFg
                Context.Cell.Sheet.Cells(Context.Cell.Row, Context.Cell.Column).BackColor = Color.White
                Context.Cell.Sheet.Cells(Context.Cell.Row, Context.Cell.Column).Font = New System.Drawing.Font("맑은 고딕", 10.0F, System.Drawing.FontStyle.Regular)
                ' The dialog closes before the confirmation message, so the message shows over the
                ' owner form.
                DialogForm.Close()
                EduMsg.Show("고정 해제되었습니다.", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Friend Sub OnCancelClick(sender As Object, e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            DialogForm.Close()
        End Sub

        Friend Sub DrawBorder(sender As Object, pe As PaintEventArgs)
            Using borderPen As New Pen(Color.FromArgb(180, 180, 180), 1.0F)
                pe.Graphics.DrawRectangle(borderPen, 0, 0,
                                          DialogForm.ClientSize.Width - 1, DialogForm.ClientSize.Height - 1)
            End Using
        End Sub
    End Class

    Friend NotInheritable Class FixedTimeState
        Public SubjectCode As String
        Public SlotRow As System.Data.DataRow
        Public Cell As FixedCellContext

        ''' <summary>
        ''' Copies SubjectCode and SlotRow but not Cell; Cell must be assigned afterwards for
        ''' ReleaseFixedTime to reach the sheet.
        ''' </summary>
        Public Sub New(other As FixedTimeState)
            If other IsNot Nothing Then
                SubjectCode = other.SubjectCode
                SlotRow = other.SlotRow
            End If
        End Sub
    End Class

    Friend NotInheritable Class FixedCellContext
        Public Sheet As FarPoint.Win.Spread.SheetView
        Public Row As Integer
        Public Column As Integer
        Public OwnerForm As JeondamYearTimetableForm

        ''' <summary>
        ''' OwnerForm is not copied, and ReleaseFixedTime reads the grade through it, so it must be
        ''' set separately.
        ''' </summary>
        Public Sub New(other As FixedCellContext)
            If other IsNot Nothing Then
                Sheet = other.Sheet
                Row = other.Row
                Column = other.Column
            End If
        End Sub
    End Class

    ' ── 목록에서 고르기 ───────────────────────────────────────────────────────
    Friend NotInheritable Class ListSelectionDialog
        ''' <summary>
        ''' Read by the caller after the dialog returns OK; it is -1 when the list had no selection
        ''' at confirmation.
        ''' </summary>
        Public SelectedIndex As Integer
        Public ItemList As ListBox
        Public DialogHost As DialogHolder

        Friend Sub OnOkClick(sender As Object, e As EventArgs)
            ConfirmSelection()
        End Sub

        ''' <summary>
        ''' OK button and double-click both store the list's current index and set DialogResult to
        ''' OK, which ends a modal dialog in WinForms without a Close call.
        ''' </summary>
        Friend Sub ConfirmSelection()
            SelectedIndex = ItemList.SelectedIndex
            DialogHost.Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub

        Friend Sub OnDoubleClick(sender As Object, e As EventArgs)
            ConfirmChoice()
        End Sub

        Friend Sub ConfirmChoice()
            SelectedIndex = ItemList.SelectedIndex
            DialogHost.Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
        End Sub
    End Class

    Friend NotInheritable Class DialogHolder
        Public Dialog As System.Windows.Forms.Form
    End Class

    ' ── 한글/워드 출력 ────────────────────────────────────────────────────────
    Friend NotInheritable Class ExportContext
        Public Directory As String
        Public Title As String
        Public Grade As String
        Public ClassName As String
        Public OwnerForm As JeondamYearTimetableForm
        Public ExportAction As Action

        ''' <summary>
        ''' Builds a fresh exporter from the current fields and exports the owner form's hakki, then
        ''' returns a fixed status string.
        ''' </summary>
        Friend Function ExportAndOpen(tag As String) As String
            Dim exporter As New JeondamYearHwpExporter(Directory, Title, Grade, ClassName, OwnerForm.SpreadView, OwnerForm._maxPeriods)
            exporter.Export(OwnerForm.hakki)
            Return "열었습니다"
        End Function

        Friend Function ExportToDocx(tag As String) As String
            ' The action is built once and reused; the lambda reads Directory, Title, Grade,
            ' ClassName and OwnerForm when it runs, so later changes to those fields still reach
            ' the export.
            If ExportAction Is Nothing Then
                ExportAction = Sub()
                                   Dim exporter As New JeondamYearHwpExporter(Directory, Title, Grade, ClassName, OwnerForm.SpreadView, OwnerForm._maxPeriods)
                                   exporter.Export(OwnerForm.hakki)
                               End Sub
            End If
            ' The second argument is the subfolder 한글출력자료 under Directory.
            Return HwpToDocx.MakeThenConvert(ExportAction, System.IO.Path.Combine(Directory, "한글출력자료"))
        End Function
    End Class

    Friend NotInheritable Class OverlapGateState
        Public TeacherId As String
        Public Predicate As Func(Of JeondamAutoPlan.칸, Boolean)

        ''' <summary>
        ''' Copies only TeacherId; Predicate must be assigned separately.
        ''' </summary>
        Public Sub New(other As OverlapGateState)
            If other IsNot Nothing Then TeacherId = other.TeacherId
        End Sub

        ''' <summary>
        ''' Returns True for a cell whose 교사id differs from TeacherId, and False when they are
        ''' equal.
        ''' </summary>
        Friend Function MatchesTeacher(c As JeondamAutoPlan.칸) As Boolean
            Return c.교사id <> TeacherId
        End Function
    End Class

    ' ── 입력 창 ───────────────────────────────────────────────────────────────
    Friend NotInheritable Class FixRequest
        Public Value As String
    End Class

    Friend NotInheritable Class FixDialogView
        Public InputBox As TextBox
        Public DialogHolder As FixDialogState

        Friend Sub OnOkClick(sender As Object, e As EventArgs)
            ApplyAndClose()
        End Sub

        ''' <summary>
        ''' The typed text goes into the shared FixRequest before DialogResult is set, so the caller
        ''' can read ValueHolder.Value once ShowDialog returns OK.
        ''' </summary>
        Friend Sub ApplyAndClose()
            DialogHolder.ValueHolder.Value = InputBox.Text
            DialogHolder.Dialog.DialogResult = System.Windows.Forms.DialogResult.OK
            DialogHolder.Dialog.Close()
        End Sub
    End Class

    Friend NotInheritable Class FixDialogState
        Public Dialog As DevExpress.XtraEditors.XtraForm
        Public ValueHolder As FixRequest

        Friend Sub OnCancelClick(sender As Object, e As EventArgs)
            CloseDialog()
        End Sub

        ''' <summary>
        ''' Cancel closes without touching ValueHolder, so Value keeps whatever it held before the
        ''' dialog opened.
        ''' </summary>
        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub
    End Class

    ' ── 창 화면 찍기 ──────────────────────────────────────────────────────────
    Friend NotInheritable Class DialogCaptureTimer
        Public CaptureTimer As System.Windows.Forms.Timer
        Public Dialog As FixDialogView

        Friend Sub OnShown(sender As Object, e As EventArgs)
            StartTimer()
        End Sub

        ''' <summary>
        ''' The timer starts only from the Shown event, so capture happens after the dialog is first
        ''' painted.
        ''' </summary>
        Friend Sub StartTimer()
            CaptureTimer.Start()
        End Sub

        Friend Sub OnTimerTick(sender As Object, e As EventArgs)
            CaptureDialogAndClose()
        End Sub

        Friend Sub CaptureDialogAndClose()
            ' Stopping first makes the capture run once, even if the tick interval is shorter than
            ' the capture.
            CaptureTimer.Stop()
            Try
                ' Math.Max keeps the bitmap at least 1 by 1, since a zero width or height would
                ' make the Bitmap constructor throw.
                Using bmp As New Bitmap(Math.Max(1, Dialog.DialogHolder.Dialog.Width), Math.Max(1, Dialog.DialogHolder.Dialog.Height))
                    Using g As Graphics = Graphics.FromImage(bmp)
                        Dim hdc As IntPtr = g.GetHdc()
                        PrintWindow(Dialog.DialogHolder.Dialog.Handle, hdc, 2)
                        ' The device context must be released before the bitmap is saved or
                        ' disposed; the Graphics object cannot be used while it is held.
                        g.ReleaseHdc(hdc)
                    End Using
                    ' The image is written to the application's startup folder under a fixed name,
                    ' so each capture replaces the last one.
                    bmp.Save(System.IO.Path.Combine(Application.StartupPath, "jaitalk_dlg.png"), System.Drawing.Imaging.ImageFormat.Png)
                End Using
            Catch ex As Exception
            End Try
            ' Closing is in its own Try, so the dialog closes even when the capture or save threw.
            Try
                Dialog.DialogHolder.Dialog.Close()
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class AbbreviationFilter
        Public Abbreviations As HashSet(Of String)

        Public Sub New(other As AbbreviationFilter)
            If other IsNot Nothing Then Abbreviations = other.Abbreviations
        End Sub

        Friend Function IsAbbreviationValid(v As String) As Boolean
            ' Empty text, and Nothing, which VB compares equal to "", is rejected, as is any text
            ' holding a line break.
            If v = "" OrElse v.Contains(vbLf) OrElse v.Contains(vbCr) Then
                Return False
            ElseIf v = "휴" OrElse v = "대" OrElse v = "행" OrElse v = "재" Then
                Return False
            Else
                ' Accepts the text if either the abbreviation derived from it by GetAbbrFromKey or
                ' the raw text is in the set.
                Return Abbreviations.Contains(GetAbbrFromKey(v)) OrElse Abbreviations.Contains(v)
            End If
        End Function
    End Class

    ' ── 점검 보고 창 ──────────────────────────────────────────────────────────
    Friend NotInheritable Class ReportDialogState
        Public Dialog As DevExpress.XtraEditors.XtraForm

        Friend Sub OnCloseClick(sender As Object, e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub
    End Class

    Friend NotInheritable Class FocusHelper
        Public Input As TextBox
        Public OkButton As DevExpress.XtraEditors.SimpleButton
        Public DialogHolder As ReportDialogState

        Friend Sub OnShown(sender As Object, e As EventArgs)
            FocusOkButton()
        End Sub

        Friend Sub FocusOkButton()
            ' Collapsing the selection to the start stops the report text from showing fully
            ' highlighted when the dialog opens.
            Input.Select(0, 0)
            OkButton.Focus()
        End Sub
    End Class

    Friend NotInheritable Class HealthDialogCaptureTimer
        Public CaptureTimer As System.Windows.Forms.Timer
        Public DialogFocus As FocusHelper

        Friend Sub OnShown(sender As Object, e As EventArgs)
            StartTimer()
        End Sub

        Friend Sub StartTimer()
            CaptureTimer.Start()
        End Sub

        Friend Sub OnTimerTick(sender As Object, e As EventArgs)
            CaptureAndClose()
        End Sub

        ''' <summary>
        ''' Same one-shot capture and close sequence as DialogCaptureTimer, but for the report
        ''' dialog and under a different file name.
        ''' </summary>
        Friend Sub CaptureAndClose()
            CaptureTimer.Stop()
            Try
                Using bmp As New Bitmap(Math.Max(1, DialogFocus.DialogHolder.Dialog.Width), Math.Max(1, DialogFocus.DialogHolder.Dialog.Height))
                    Using g As Graphics = Graphics.FromImage(bmp)
                        Dim hdc As IntPtr = g.GetHdc()
                        PrintWindow(DialogFocus.DialogHolder.Dialog.Handle, hdc, 2)
                        g.ReleaseHdc(hdc)
                    End Using
                    bmp.Save(System.IO.Path.Combine(Application.StartupPath, "jaihealth_dlg.png"), System.Drawing.Imaging.ImageFormat.Png)
                End Using
            Catch ex As Exception
            End Try
            Try
                DialogFocus.DialogHolder.Dialog.Close()
            Catch ex As Exception
            End Try
        End Sub
    End Class

    ' ── 인공지능 시수맞춤 창 ──────────────────────────────────────────────────
    Friend NotInheritable Class AiFitDialogActions
        Public Dialog As System.Windows.Forms.Form
        Public Context As AssistContext

        Public Sub New(other As AiFitDialogActions)
            If other IsNot Nothing Then Dialog = other.Dialog
        End Sub

        Friend Sub OnCloseClick(sender As Object, e As EventArgs)
            CloseDialog()
        End Sub

        Friend Sub CloseDialog()
            Dialog.Close()
        End Sub

        Friend Sub OnApplyBaseFixClick(sender As Object, e As EventArgs)
            ApplyBaseFix()
        End Sub

        ''' <summary>
        ''' Closes without setting DialogResult, so the owner form learns of this choice through
        ''' _jaiWantBaseFix, not the dialog result.
        ''' </summary>
        Friend Sub ApplyBaseFix()
            Context._form._jaiWantBaseFix = True
            Dialog.Close()
        End Sub

        Friend Sub OnBackupAndApply(sender As Object, e As EventArgs)
            BackupAndApply()
        End Sub

        ''' <summary>
        ''' ApplyJeondamAiFitMoves runs whether or not the backup call throws.
        ''' </summary>
        Friend Sub BackupAndApply()
            Dim backupPath As String = ""
            Try
                backupPath = EasyEduDb.BackupDatabase()
            Catch ex As Exception
            End Try
            Context._form.ApplyJeondamAiFitMoves(Context.jsl)
            Dialog.Close()
            EduMsg.Show("시수맞춤을 적용했습니다 — 바뀐 칸은 연노랑, [저장]을 눌러야 확정됩니다.", "인공지능 시수맞춤", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ''' <summary>
        ''' Unlike the timer captures, a failure here is written to the form's JAiFit로그 with the
        ''' file name, and the dialog stays open.
        ''' </summary>
        Friend Sub CaptureDialogTo(파일 As String)
            Try
                Using bmp As New Bitmap(Math.Max(1, Dialog.Width), Math.Max(1, Dialog.Height))
                    Using g As Graphics = Graphics.FromImage(bmp)
                        Dim hdc As IntPtr = g.GetHdc()
                        PrintWindow(Dialog.Handle, hdc, 2)
                        g.ReleaseHdc(hdc)
                    End Using
                    bmp.Save(System.IO.Path.Combine(Application.StartupPath, 파일), System.Drawing.Imaging.ImageFormat.Png)
                End Using
            Catch ex As Exception
                Context._form.JAiFit로그("찍기 오류 " & 파일 & ": " & ex.Message)
            End Try
        End Sub
    End Class

    Partial Friend NotInheritable Class AiAssistRunner
        Public RightButton As Button
        Public HeaderPanel As Panel
        Public ApplyButton As Button
        Public AskAiButton As Button
        Public ExtraButton As Button
        Public ContinuousCheck As CheckBox
        Public ToolButton As Button
        Public ContentPanel As Panel
        Public DetailsPanel As Panel
        Public ToggleDetailsButton As Button
        Public ItemsView As ListView
        Public ResultView As ListView
        Public StatusLabel As Label
        Public Actions As AiFitDialogActions

        ''' <summary>
        ''' Copies every control field but not Actions, which must be set before handlers that use
        ''' it run.
        ''' </summary>
        Public Sub New(other As AiAssistRunner)
            If other IsNot Nothing Then
                RightButton = other.RightButton
                HeaderPanel = other.HeaderPanel
                ApplyButton = other.ApplyButton
                AskAiButton = other.AskAiButton
                ExtraButton = other.ExtraButton
                ContinuousCheck = other.ContinuousCheck
                ToolButton = other.ToolButton
                ContentPanel = other.ContentPanel
                DetailsPanel = other.DetailsPanel
                ToggleDetailsButton = other.ToggleDetailsButton
                ItemsView = other.ItemsView
                ResultView = other.ResultView
                StatusLabel = other.StatusLabel
            End If
        End Sub

        Friend Sub OnResize(sender As Object, e As EventArgs)
            LayoutButtons()
        End Sub

        Friend Sub LayoutButtons()
            ' The right button sits 20 px from the header's right edge and the apply button 12 px
            ' to its left. Example: header width 800, right button 100 gives x 680; apply button
            ' 90 gives x 578.
            RightButton.Location = New System.Drawing.Point(HeaderPanel.Width - RightButton.Width - 20, 10)
            ApplyButton.Location = New System.Drawing.Point(RightButton.Left - ApplyButton.Width - 12, 10)
            AskAiButton.Location = New System.Drawing.Point(20, 10)
            ' The extra button follows the AI button with a 12 px gap, or takes its 20 px slot
            ' when that button is hidden.
            If ExtraButton IsNot Nothing Then ExtraButton.Location = New System.Drawing.Point(If(AskAiButton.Visible, AskAiButton.Right + 12, 20), 10)
        End Sub

        Friend Sub OnCheckChanged(sender As Object, e As EventArgs)
            ApplyAndRetry()
        End Sub

        Friend Sub ApplyAndRetry()
            ' The three check states map to _jai2연속 as Nothing for indeterminate, True for checked
            ' and False for unchecked.
            Select Case ContinuousCheck.CheckState
                Case CheckState.Indeterminate
                    Actions.Context._form._jai2연속 = Nothing
                Case CheckState.Checked
                    Actions.Context._form._jai2연속 = True
                Case Else
                    Actions.Context._form._jai2연속 = False
            End Select
            ' Any change of the check box closes the dialog with Retry and sets the rebuild flag,
            ' so the owner form can rebuild with the new setting.
            Actions.Context._form._jaiWantRebuild = True
            Actions.Dialog.DialogResult = System.Windows.Forms.DialogResult.Retry
            Actions.Dialog.Close()
        End Sub

        Friend Sub OnPanelResize(sender As Object, e As EventArgs)
            PositionToolButton()
        End Sub

        Friend Sub PositionToolButton()
            ' Keeps the tool button 18 px from the content panel's right edge at y 6 whenever the
            ' panel resizes.
            ToolButton.Location = New System.Drawing.Point(ContentPanel.Width - ToolButton.Width - 18, 6)
        End Sub

        Friend Sub OnToggleDetails(sender As Object, e As EventArgs)
            ToggleDetails()
        End Sub

        Friend Sub ToggleDetails()
            DetailsPanel.Visible = Not DetailsPanel.Visible
            ToggleDetailsButton.Text = If(DetailsPanel.Visible, "간단히 ▴", "자세히 ▾")
            ' The same 280 px is added or removed, so an even number of toggles returns the dialog
            ' to its starting height.
            Actions.Dialog.Height += If(DetailsPanel.Visible, 280, -280)
        End Sub

        Friend Sub OnLayoutRequested(sender As Object, e As EventArgs)
            RunAiAssist()
        End Sub
    End Class

End Class
End Namespace
