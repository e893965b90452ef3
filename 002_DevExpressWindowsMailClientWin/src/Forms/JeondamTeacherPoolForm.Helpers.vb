' Adds the teacher pool form's small UI entry points and the nested helper classes that carry
' state into its event handlers. Each entry point either hands off to one of the form's own
' routines or asks for confirmation first. Most helpers keep an Owner reference back to the form
' and call its members: delayed workers that sleep and then act on the grid, drag and
' rounded-region support for popups, and reset and restore dialogs that go through
' JeondamResetService. The remaining helpers are memo dialog close handlers, TeacherAlloc match
' predicates and a painter for the class-count chart. The copy constructors copy only some fields,
' so Owner and callback fields must be assigned after construction.
Option Strict Off

Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms
    Partial Public Class JeondamTeacherPoolForm : Inherits EduXtraForm

        ' 비교과 시간표 창은 하나만 엽니다.
        Private Sub OpenBigyoTimePlanWindow()
            ' The form is passed as a factory lambda rather than as an instance, so building it is
            ' left to 하나만열기. An exception from that call or from the constructor is shown as a
            ' warning message instead of escaping into the caller's event handler.
            Try
                창관리.하나만열기(GetType(BigyoTimePlanForm), Function() New BigyoTimePlanForm(), Me)
            Catch ex As Exception
                EduMsg.Show("비교과 화면 열기 오류: " & ex.Message, "비교과", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Thin wrapper that delegates straight to Show초기화창.
        ''' </summary>
        Private Sub ShowResetDialog()
            Show초기화창()
        End Sub

        Private Sub ConfirmLoadSemester1Allocation()
            ' 일학기그대로펴기 runs only on Yes; No or closing the box leaves the grid untouched. The
            ' message warns that the current screen is replaced, while stored second-semester data
            ' changes only on save.
            If EduMsg.Show(Me, "1학기 배정안을 그대로 불러올까요?" & vbCrLf & "지금 화면은 사라집니다(2학기 저장 자료는 [저장] 전까지 안 바뀝니다).", "1학기 자료 불러오기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then 일학기그대로펴기()
        End Sub

        Private Sub HideAiDoneNotice()
            Try
                ' The timer is stopped before the label is hidden. The empty Catch swallows any
                ' failure, for example a NullReferenceException when _aiDoneTimer is Nothing, so
                ' hiding the notice never raises.
                _aiDoneTimer.Stop()
                If lblAIDone IsNot Nothing Then lblAIDone.Visible = False
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Passes the allocation list unchanged to 미리그리기.
        ''' </summary>
        Private Sub PreviewAllocations(res As List(Of JeondamHoursCalc.TeacherAlloc))
            미리그리기(res)
        End Sub

        ''' <summary>
        ''' Thin wrapper that delegates to Show저장이력.
        ''' </summary>
        Private Sub ShowSaveHistory()
            Show저장이력()
        End Sub

        ''' <summary>
        ''' Holds a slot number as text plus the owning form. PopupAfterDelay blocks the calling
        ''' thread for 2500 ms, then opens the allocation popup on the first row of that slot.
        ''' </summary>
        Friend NotInheritable Class SlotPopupWorker
            Public SlotText As String
            Public Owner As JeondamTeacherPoolForm

            Friend Sub PopupAfterDelay()
                Try
                    System.Threading.Thread.Sleep(2500)
                    ' For example, SlotText "3" opens the popup at Owner.슬롯첫행(3). Non-numeric text
                    ' makes CInt throw, and the empty Catch swallows it, so no popup appears.
                    Dim slot As Integer = CInt(SlotText)
                    Owner.Show배정Popup(Owner.슬롯첫행(slot))
                Catch
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Takes a range text in one of two forms. "bg" with an optional value targets the fixed
        ''' background block. "row1,col1,row2,col2,value" targets an explicit rectangle. The worker
        ''' selects that range, runs 블록일괄 with the value and writes the outcome to
        ''' tmp\blocktest.log.
        ''' </summary>
        Friend NotInheritable Class BlockSelectionWorker
            Public RangeText As String
            Public Owner As JeondamTeacherPoolForm

            Friend Sub LogBlockSelection()
                Try
                    System.Threading.Thread.Sleep(2500)
                    Dim parts As String() = RangeText.Split(New Char() {","c})
                    Dim sheet As FarPoint.Win.Spread.SheetView = Owner.fpTeacher.ActiveSheet
                    Dim row1, col1, row2, col2 As Integer
                    ' The bg case spans rows ROW_BG_FIRST and ROW_BG_FIRST+1 and columns 학년반열(3,1)
                    ' through 학년반열(3,3). parts is rebuilt to five entries so the value always sits
                    ' in parts(4): "bg" gives "9", and "bg,4" gives "4".
                    If parts(0) = "bg" Then
                        row1 = Owner.ROW_BG_FIRST
                        row2 = Owner.ROW_BG_FIRST + 1
                        col1 = Owner.학년반열(3, 1)
                        col2 = Owner.학년반열(3, 3)
                        parts = New String() {parts(0), "", "", "", If(parts.Length >= 2, parts(1), "9")}
                    Else
                        ' Explicit ranges need all five fields; shorter text returns quietly,
                        ' before any selection or log write.
                        If parts.Length < 5 Then Return
                        row1 = CInt(parts(0))
                        col1 = CInt(parts(1))
                        row2 = CInt(parts(2))
                        col2 = CInt(parts(3))
                    End If
                    sheet.ClearSelection()
                    ' AddSelection takes a start cell and row and column counts, so the inclusive
                    ' span is end minus start plus one. For example, (2,5)-(4,7) selects 3 rows by
                    ' 3 columns.
                    sheet.AddSelection(row1, col1, row2 - row1 + 1, col2 - col1 + 1)
                    ' 블록일괄 acts on the selection just made, so the two calls above must come
                    ' first. Its return value is logged as the number of cells filled.
                    Dim filled As Integer = Owner.블록일괄(parts(4))
                    ' CreateDirectory is a no-op when tmp already exists. WriteAllText replaces
                    ' the whole log on each run, and UTF8Encoding(True) writes a byte-order mark.
                    Directory.CreateDirectory(Path.Combine(Application.StartupPath, "tmp"))
                    File.WriteAllText(Path.Combine(Application.StartupPath, "tmp", "blocktest.log"),
                        DateTime.Now.ToString("HH:mm:ss") & "  범위(" & CStr(row1) & "," & CStr(col1) & ")~(" & CStr(row2) & "," & CStr(col2) & ") 값=" & parts(4) & " → " & CStr(filled) & "칸  ·  블록선택중=" & CStr(Owner.블록선택중()) & vbCrLf & "상태줄=" & Owner.lblStatus.Text,
                        New System.Text.UTF8Encoding(True))
                Catch ex As Exception
                    ' On failure the same log file is overwritten with the exception text. If the
                    ' directory was never created, this write also fails and the inner Catch
                    ' swallows it.
                    Try
                        File.WriteAllText(Path.Combine(Application.StartupPath, "tmp", "blocktest.log"), "오류 " & ex.ToString(), New System.Text.UTF8Encoding(True))
                    Catch
                    End Try
                End Try
            End Sub
        End Class

        ''' <summary>
        ''' Supports moving a borderless form by dragging with the left button. It also carries a
        ''' matrix row and key for Owner.ApplyMatrix.
        ''' </summary>
        Friend NotInheritable Class FormDragState
            Public DragStartPoint As Point
            Public TargetForm As Form
            Public MatrixRow As Integer
            Public MatrixKey As String
            Public Owner As JeondamTeacherPoolForm

            ''' <summary>
            ''' Copies the drag point, form, row and key but not Owner, which must be set
            ''' afterwards. Passing Nothing leaves every field at its default.
            ''' </summary>
            Public Sub New(other As FormDragState)
                If other IsNot Nothing Then
                    DragStartPoint = other.DragStartPoint
                    TargetForm = other.TargetForm
                    MatrixRow = other.MatrixRow
                    MatrixKey = other.MatrixKey
                End If
            End Sub

            Friend Sub RecordDragStart(sender As Object, e As MouseEventArgs)
                ' e.Location is relative to the control that raised the event, so the grip point
                ' is stored in client coordinates.
                If e.Button = MouseButtons.Left Then DragStartPoint = e.Location
            End Sub

            Friend Sub MoveFormOnDrag(sender As Object, e As MouseEventArgs)
                ' Example: form at (100,100), pressed at (10,5), mouse now at (30,15) moves the
                ' form to (120,110). The form moves with the cursor, so later events measure from
                ' the same grip point and the form follows smoothly.
                If e.Button = MouseButtons.Left Then TargetForm.Location = New Point(TargetForm.Left + e.X - DragStartPoint.X, TargetForm.Top + e.Y - DragStartPoint.Y)
            End Sub

            ''' <summary>
            ''' Adapts ApplyMatrixAction to the EventHandler signature so it can be attached to a
            ''' control event.
            ''' </summary>
            Friend Sub HandleApplyMatrixEvent(sender As Object, e As EventArgs)
                ApplyMatrixAction()
            End Sub

            Friend Sub ApplyMatrixAction()
                Owner.ApplyMatrix(MatrixRow, MatrixKey)
            End Sub
        End Class

        Friend NotInheritable Class PopupRoundContext
            Public TargetForm As Form
            Public Callback As UiCallback

            Friend Sub ApplyRoundedRegion()
                ' Both width and height must exceed the 12 px corner arc diameter. Otherwise the
                ' current Region is kept.
                If TargetForm.Width <= 12 OrElse Not (TargetForm.Height > 12) Then Return
                ' Builds a clockwise outline from four 12 px arcs, starting top-left. The right
                ' and bottom arcs start at size minus 13 so they end on the last pixel. For
                ' example, Width 200 puts the right arcs at x=187. CloseFigure joins the arcs with
                ' straight edges, and the Region clips the form to that shape.
                Dim shape As New GraphicsPath()
                shape.AddArc(0, 0, 12, 12, 180.0F, 90.0F)
                shape.AddArc(TargetForm.Width - 12 - 1, 0, 12, 12, 270.0F, 90.0F)
                shape.AddArc(TargetForm.Width - 12 - 1, TargetForm.Height - 12 - 1, 12, 12, 0.0F, 90.0F)
                shape.AddArc(0, TargetForm.Height - 12 - 1, 12, 12, 90.0F, 90.0F)
                shape.CloseFigure()
                TargetForm.Region = New Region(shape)
            End Sub

            ''' <summary>
            ''' EventHandler adapter; Callback must be set first, or Invoke throws a
            ''' NullReferenceException.
            ''' </summary>
            Friend Sub HandleCallbackEvent(sender As Object, e As EventArgs)
                InvokeCallback()
            End Sub

            Friend Sub InvokeCallback()
                Callback.Invoke()
            End Sub

            ''' <summary>
            ''' A 3 px pen is centred on its line. Insetting by 1 and shrinking by 3 covers pixels
            ''' 0–2 on the left and top and the last three pixels on the right and bottom, so the
            ''' whole border stays inside the client area.
            ''' </summary>
            Friend Sub PaintBorder(sender As Object, pe As PaintEventArgs)
                pe.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using borderPen As New Pen(Color.FromArgb(22, 66, 105), 3.0F)
                    pe.Graphics.DrawRectangle(borderPen, 1, 1, TargetForm.ClientSize.Width - 3, TargetForm.ClientSize.Height - 3)
                End Using
            End Sub
        End Class

        Friend NotInheritable Class ResetDialogHost
            Public DialogForm As DevExpress.XtraEditors.XtraForm
            Public Owner As JeondamTeacherPoolForm

            Public Sub New(other As ResetDialogHost)
                ' Copies only DialogForm; Owner must be assigned separately before
                ' CancelAndRestore runs.
                If other IsNot Nothing Then DialogForm = other.DialogForm
            End Sub

            Friend Sub HandleCancelEvent(sender As Object, e As EventArgs)
                CancelAndRestore()
            End Sub

            Friend Sub CancelAndRestore()
                ' The reset dialog is hidden first, so it is out of view while Show복원창 runs.
                ' DialogResult is set only afterwards; on a dialog shown modally, that assignment
                ' closes it.
                DialogForm.Hide()
                Owner.Show복원창()
                DialogForm.DialogResult = DialogResult.Cancel
            End Sub
        End Class

        Friend NotInheritable Class ResetConfirmHandler
            Public ClearSubjectsCheck As CheckBox
            Public ClearCompareCheck As CheckBox
            Public ClearBasicTableCheck As CheckBox
            Public ClearAnnualCheck As CheckBox
            Public Semester1Radio As RadioButton
            Public BothSemestersRadio As RadioButton
            Public Semester2Radio As RadioButton
            Public CancelHandler As ResetDialogHost

            ''' <summary>
            ''' Copies the four check boxes and three radio buttons but not CancelHandler, which
            ''' supplies the dialog, the owner and the school keys.
            ''' </summary>
            Public Sub New(other As ResetConfirmHandler)
                If other IsNot Nothing Then
                    ClearSubjectsCheck = other.ClearSubjectsCheck
                    ClearCompareCheck = other.ClearCompareCheck
                    ClearBasicTableCheck = other.ClearBasicTableCheck
                    ClearAnnualCheck = other.ClearAnnualCheck
                    Semester1Radio = other.Semester1Radio
                    BothSemestersRadio = other.BothSemestersRadio
                    Semester2Radio = other.Semester2Radio
                End If
            End Sub

            Friend Sub HandleClearEvent(sender As Object, e As EventArgs)
                ClearSelectedData()
            End Sub

            Friend Sub ClearSelectedData()
                Try
                    ' At least one category must be ticked; otherwise a notice is shown and no
                    ' service call is made.
                    If Not ClearSubjectsCheck.Checked AndAlso Not ClearCompareCheck.Checked AndAlso Not ClearBasicTableCheck.Checked AndAlso Not ClearAnnualCheck.Checked Then
                        EduMsg.Show(CancelHandler.DialogForm, "지울 것을 하나 이상 고르세요.", "자료 초기화")
                        Return
                    End If
                    ' Semester choice maps to the list: first gives ["1학기"], second gives ["2학기"],
                    ' both gives both. With no radio checked, the list is empty and is still
                    ' passed on.
                    Dim 학기들 As New List(Of String)
                    If Semester1Radio.Checked OrElse BothSemestersRadio.Checked Then 학기들.Add("1학기")
                    If Semester2Radio.Checked OrElse BothSemestersRadio.Checked Then 학기들.Add("2학기")
                    ' 세기 counts the affected rows before anything is deleted, so the confirmation
                    ' can show real numbers for the ticked categories only. For example, subjects
                    ' with 12 and the basic table with 40 produce "전담 배당 12줄 · 기본시간표 40칸".
                    Dim 미리 As JeondamResetService.셈결과 = JeondamResetService.세기(
                        CancelHandler.Owner.sido, CancelHandler.Owner.schoolFull, CancelHandler.Owner.tyear, 학기들)
                    Dim 준 As New List(Of String)
                    If ClearSubjectsCheck.Checked Then 준.Add("전담 배당 " & CStr(미리.전담줄) & "줄")
                    If ClearCompareCheck.Checked Then 준.Add("비교과 " & CStr(미리.비교과줄) & "줄")
                    If ClearBasicTableCheck.Checked Then 준.Add("기본시간표 " & CStr(미리.기본표칸) & "칸")
                    If ClearAnnualCheck.Checked Then 준.Add("연간시간표 " & CStr(미리.연간줄) & "줄")
                    ' Only OK continues; Cancel or closing the box returns with nothing changed.
                    If EduMsg.Show(CancelHandler.DialogForm, String.Join(" · ", 준) & "을(를) 비웁니다." & vbCrLf &
                                   "정말 비울까요? (백업을 먼저 남깁니다)", "자료 초기화",
                                   MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.OK Then Return
                    ' The backup is made before clearing. An empty returned string is treated as
                    ' failure, and the method stops with all data left in place.
                    Dim 백업 As String = JeondamResetService.백업(
                        CancelHandler.Owner.sido, CancelHandler.Owner.schoolFull, CancelHandler.Owner.tyear, 학기들, "207초기화전")
                    If 백업 = "" Then
                        EduMsg.Show(CancelHandler.DialogForm, "백업을 만들지 못해 멈췄습니다 — 자료는 그대로입니다.", "자료 초기화")
                        Return
                    End If
                    ' The four check states are passed as flags, so only the ticked categories are
                    ' cleared.
                    Dim 후기록 As String = JeondamResetService.초기화(
                        CancelHandler.Owner.sido, CancelHandler.Owner.schoolFull, CancelHandler.Owner.tyear, 학기들,
                        ClearSubjectsCheck.Checked, ClearCompareCheck.Checked, ClearBasicTableCheck.Checked, ClearAnnualCheck.Checked)
                    ' 전담 배당을 비우면 칸별 시수(_subjHours/_banHours)도 비웁니다.
                    If ClearSubjectsCheck.Checked Then
                        Try
                            ' Plans 1 to 3 are each saved as an empty list. A failure here skips
                            ' the remaining clears and is swallowed, so the success message still
                            ' follows.
                            For a = 1 To 3
                                JeondamPlanStore.Save안(a, New List(Of JeondamHoursCalc.TeacherAlloc)())
                            Next
                            CancelHandler.Owner._subjHours.Clear()
                            CancelHandler.Owner._banHours.Clear()
                        Catch
                        End Try
                    End If
                    EduMsg.Show(CancelHandler.DialogForm, "비웠습니다. [복원…]으로 되돌릴 수 있습니다.", "자료 초기화")
                    ' DialogResult OK closes the modal dialog. On an exception, only an error
                    ' message is shown and the dialog stays open.
                    CancelHandler.DialogForm.DialogResult = DialogResult.OK
                Catch ex As Exception
                    EduMsg.Show(CancelHandler.DialogForm, "초기화 중 오류: " & ex.Message, "자료 초기화")
                End Try
            End Sub
        End Class

        Friend NotInheritable Class RestoreDialogState
            Public BackupListBox As ListBox
            Public RestoreContext As RestoreDialogContext

            Public Sub New(other As RestoreDialogState)
                ' Copies only the list box; RestoreContext must be assigned separately.
                If other IsNot Nothing Then BackupListBox = other.BackupListBox
            End Sub

            Friend Sub HandleRestoreEvent(sender As Object, e As EventArgs)
                RestoreSelectedBackup()
            End Sub

            Friend Sub RestoreSelectedBackup()
                Try
                    ' Returns when no backup is selected.
                    If BackupListBox.SelectedIndex < 0 Then Return
                    ' The list box index is used directly into BackupEntries, so the list box
                    ' items must be in the same order. Item1 goes to 복원, and Item2 is the text
                    ' shown in the confirmation.
                    Dim 고른 As Tuple(Of String, String) = RestoreContext.BackupList.BackupEntries(BackupListBox.SelectedIndex)
                    If EduMsg.Show(RestoreContext.DialogForm, "이 백업으로 되돌릴까요?" & vbCrLf & 고른.Item2,
                                   "복원", MessageBoxButtons.OKCancel, MessageBoxIcon.Question) <> DialogResult.OK Then Return
                    ' The string returned by 복원 is shown to the user as is, then the dialog closes
                    ' with OK.
                    Dim 결과 As String = JeondamResetService.복원(
                        RestoreContext.BackupList.OwnerForm.sido, RestoreContext.BackupList.OwnerForm.schoolFull, RestoreContext.BackupList.OwnerForm.tyear, 고른.Item1)
                    EduMsg.Show(RestoreContext.DialogForm, 결과, "복원")
                    RestoreContext.DialogForm.DialogResult = DialogResult.OK
                Catch ex As Exception
                    EduMsg.Show(RestoreContext.DialogForm, "복원 중 오류: " & ex.Message, "복원")
                End Try
            End Sub
        End Class

        Friend NotInheritable Class BackupListContext
            Public BackupEntries As List(Of Tuple(Of String, String))
            Public OwnerForm As JeondamTeacherPoolForm

            ''' <summary>
            ''' Copies only BackupEntries; OwnerForm must be set afterwards, because
            ''' RestoreSelectedBackup reads the school keys from it.
            ''' </summary>
            Public Sub New(other As BackupListContext)
                If other IsNot Nothing Then BackupEntries = other.BackupEntries
            End Sub
        End Class

        Friend NotInheritable Class RestoreDialogContext
            Public DialogForm As DevExpress.XtraEditors.XtraForm
            Public BackupList As BackupListContext

            ''' <summary>
            ''' Copies only DialogForm; BackupList must be set separately.
            ''' </summary>
            Public Sub New(other As RestoreDialogContext)
                If other IsNot Nothing Then DialogForm = other.DialogForm
            End Sub
        End Class

        Friend NotInheritable Class RoundButtonContext
            Public CornerRadius As Integer
            Public TargetButton As Button
            Public Callback As UiCallback

            Friend Sub ApplyRoundCorners()
                Try
                    Dim shape As New GraphicsPath()
                    ' CornerRadius is a radius, so the arc box is twice as large. For example,
                    ' radius 8 on a 100×30 button gives 16 px arcs, with the right arcs at x=83
                    ' and the bottom arcs at y=13. Any exception keeps the button's previous
                    ' Region.
                    Dim diameter As Integer = CornerRadius * 2
                    shape.AddArc(0, 0, diameter, diameter, 180.0F, 90.0F)
                    shape.AddArc(TargetButton.Width - diameter - 1, 0, diameter, diameter, 270.0F, 90.0F)
                    shape.AddArc(TargetButton.Width - diameter - 1, TargetButton.Height - diameter - 1, diameter, diameter, 0.0F, 90.0F)
                    shape.AddArc(0, TargetButton.Height - diameter - 1, diameter, diameter, 90.0F, 90.0F)
                    shape.CloseFigure()
                    TargetButton.Region = New Region(shape)
                Catch
                End Try
            End Sub

            ''' <summary>
            ''' Runs the stored callback directly; Callback must be set before the handler is
            ''' attached.
            ''' </summary>
            Friend Sub HandleButtonClick(sender As Object, e As EventArgs)
                Callback.Invoke()
            End Sub
        End Class

        Friend NotInheritable Class AiFitContext
            Public Snapshot As List(Of JeondamHoursCalc.TeacherAlloc)
            Public Owner As JeondamTeacherPoolForm

            ''' <summary>
            ''' Hands the stored allocation snapshot to Owner.ApplySnapshotToGrid.
            ''' </summary>
            Friend Sub ApplySnapshot()
                Owner.ApplySnapshotToGrid(Snapshot)
            End Sub
        End Class

        Friend NotInheritable Class EditTeacherFilter
            Public NameToMatch As String

            Public Sub New(other As EditTeacherFilter)
                If other IsNot Nothing Then NameToMatch = other.NameToMatch
            End Sub

            ''' <summary>
            ''' Predicate for list searches: the single name is wrapped in a one-element array,
            ''' because 맞나 takes a set of values.
            ''' </summary>
            Friend Function MatchesName(t As JeondamHoursCalc.TeacherAlloc) As Boolean
                Return JeondamHoursCalc.배정제약.맞나(t, New String() {NameToMatch})
            End Function
        End Class

        ''' <summary>
        ''' Mutable box shared by MemoConfirmHandler and its FormCloseHandler. Text written on
        ''' confirm stays readable through this instance after the dialog has closed.
        ''' </summary>
        Friend NotInheritable Class MemoHolder
            Public MemoText As String
        End Class

        Friend NotInheritable Class MemoConfirmHandler
            Public MemoTextBox As TextBox
            Public CloseHandler As FormCloseHandler

            Friend Sub HandleConfirmEvent(sender As Object, e As EventArgs)
                ConfirmMemo()
            End Sub

            Friend Sub ConfirmMemo()
                ' The memo is stored and DialogResult set to OK before Close, so the caller sees
                ' both the text and the OK result.
                CloseHandler.Memo.MemoText = MemoTextBox.Text
                CloseHandler.TargetForm.DialogResult = DialogResult.OK
                CloseHandler.TargetForm.Close()
            End Sub
        End Class

        Friend NotInheritable Class FormCloseHandler
            Public TargetForm As Form
            Public Memo As MemoHolder

            Friend Sub HandleCloseEvent(sender As Object, e As EventArgs)
                CloseTargetForm()
            End Sub

            ''' <summary>
            ''' Closes without writing the memo, so MemoText keeps its previous value.
            ''' </summary>
            Friend Sub CloseTargetForm()
                TargetForm.Close()
            End Sub
        End Class

        Friend NotInheritable Class EditStep
            Public SubjectRange As Tuple(Of String, String, Integer, Integer, Integer)

            Public Sub New(other As EditStep)
                If other IsNot Nothing Then SubjectRange = other.SubjectRange
            End Sub

            ''' <summary>
            ''' Only Item1 of the five-part tuple is used for matching; the other items are ignored
            ''' here.
            ''' </summary>
            Friend Function MatchesSubject(t As JeondamHoursCalc.TeacherAlloc) As Boolean
                Return JeondamHoursCalc.배정제약.맞나(t, New String() {SubjectRange.Item1})
            End Function
        End Class

        ' 학급수별 전담 수 기준표 — 우리 학교 구간은 노란 줄로 표시합니다.
        Friend NotInheritable Class ClassCountChartPainter
            ''' <summary>
            ''' When UseAltHighlight is False, only the first group is active; when it is True, the
            ''' second and third columns are. Each range tuple is (min, max, teacher count), and a
            ''' max of 999 or more means open-ended.
            ''' </summary>
            Public UseAltHighlight As Boolean
            Public FirstGroupCount As Integer
            Public SecondGroupCount As Integer
            Public FirstGroupRanges As List(Of Tuple(Of Integer, Integer, Integer))
            Public SecondGroupRanges As List(Of Tuple(Of Integer, Integer, Integer))

            ''' <summary>
            ''' Copies all five fields. The range lists are reference types, so the copy points at
            ''' the same lists.
            ''' </summary>
            Public Sub New(other As ClassCountChartPainter)
                If other IsNot Nothing Then
                    UseAltHighlight = other.UseAltHighlight
                    FirstGroupCount = other.FirstGroupCount
                    SecondGroupCount = other.SecondGroupCount
                    FirstGroupRanges = other.FirstGroupRanges
                    SecondGroupRanges = other.SecondGroupRanges
                End If
            End Sub

            Friend Sub PaintClassCountChart(sd As Object, pe As PaintEventArgs)
                Dim g As Graphics = pe.Graphics
                g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
                Dim rowHeight As Integer = 30
                Dim colWidth As Integer = 308
                Using normalFont As New Font("맑은 고딕", 10.0F)
                    Using boldFont As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                        Using headerFont As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                            Using titleFont As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                                Using textBrush As New SolidBrush(Color.FromArgb(50, 62, 74))
                                    Using whiteBrush As New SolidBrush(Color.White)
                                        Using titleBrush As New SolidBrush(Color.FromArgb(28, 62, 96))
                                            Using linePen As New Pen(Color.FromArgb(224, 233, 242))
                                                ' Draws three columns 308 px wide with 20 px gaps,
                                                ' at x = 0, 328 and 656. Column 1 uses
                                                ' FirstGroupRanges. Columns 2 and 3 both use
                                                ' SecondGroupRanges: column 3 starts at offset 8, so
                                                ' entries 0–7 fall in column 2 and entries 8–15 in
                                                ' column 3.
                                                For groupIndex As Integer = 0 To 2
                                                    Dim x As Integer = groupIndex * (colWidth + 20)
                                                    Dim active As Boolean = If(groupIndex = 0, Not UseAltHighlight, UseAltHighlight)
                                                    Dim classCount As Integer = If(groupIndex = 0, FirstGroupCount, SecondGroupCount)
                                                    Dim ranges As List(Of Tuple(Of Integer, Integer, Integer)) = If(groupIndex = 0, FirstGroupRanges, SecondGroupRanges)
                                                    Dim offset As Integer = If(groupIndex = 2, 8, 0)
                                                    Dim title As String
                                                    Select Case groupIndex
                                                        Case 0
                                                            title = "35학급 미만 학교 (전체 학급수)"
                                                        Case 1
                                                            title = "35학급 이상 학교 (3~6학년 학급수)"
                                                        Case Else
                                                            title = "35학급 이상 학교 (이어서)"
                                                    End Select
                                                    g.DrawString(title, titleFont, titleBrush, CSng(x), 0.0F)
                                                    Using headerBrush As New SolidBrush(If(active, Color.FromArgb(47, 111, 180), Color.FromArgb(150, 165, 180)))
                                                        g.FillRectangle(headerBrush, x, 22, colWidth, 28)
                                                    End Using
                                                    g.DrawString(If(groupIndex = 0, "전체 학급수", "3~6학년 학급수"), headerFont, whiteBrush, CSng(x + 14), 28.0F)
                                                    g.DrawString("전담 수", headerFont, whiteBrush, CSng(x + 170), 28.0F)
                                                    For s As Integer = 0 To 7
                                                        Dim idx As Integer = offset + s
                                                        ' Stops at the end of the list, so column 3 stays
                                                        ' empty when the second list has eight or fewer
                                                        ' entries. Each column shows at most eight rows.
                                                        If Not (idx < ranges.Count) Then Exit For
                                                        Dim range As Tuple(Of Integer, Integer, Integer) = ranges(idx)
                                                        ' The title is at y=0 and the header band spans
                                                        ' 22–50, so rows start at 50 and are 30 px tall. Row
                                                        ' 7 covers 260–290.
                                                        Dim y As Integer = 50 + s * rowHeight
                                                        ' The match is inclusive at both ends, and only
                                                        ' active columns can match. For example, a class
                                                        ' count of 24 with range (19,24,3) is highlighted;
                                                        ' 25 is not.
                                                        Dim isOurs As Boolean = active AndAlso (classCount >= range.Item1 AndAlso Not (classCount > range.Item2))
                                                        If isOurs Then
                                                            Using highlightBrush As New SolidBrush(Color.FromArgb(255, 244, 200))
                                                                g.FillRectangle(highlightBrush, x, y, colWidth, rowHeight)
                                                            End Using
                                                        End If
                                                        g.DrawLine(linePen, x, y + rowHeight, x + colWidth, y + rowHeight)
                                                        ' Example labels: (36,999,·) gives "36학급 이상",
                                                        ' (10,10,·) gives "10학급", and (11,18,·) gives "11 ~
                                                        ' 18학급".
                                                        Dim label As String = If(range.Item2 >= 999, CStr(range.Item1) & "학급 이상",
                                                                                 If(range.Item1 = range.Item2, CStr(range.Item1) & "학급",
                                                                                    CStr(range.Item1) & " ~ " & CStr(range.Item2) & "학급"))
                                                        g.DrawString(label, If(isOurs, boldFont, normalFont), textBrush, CSng(x + 14), CSng(y + 6))
                                                        g.DrawString(CStr(range.Item3) & "명", If(isOurs, boldFont, normalFont), textBrush, CSng(x + 170), CSng(y + 6))
                                                        If isOurs Then
                                                            Using markBrush As New SolidBrush(Color.FromArgb(192, 57, 43))
                                                                g.DrawString("◀ 우리 학교", headerFont, markBrush, CSng(x + 218), CSng(y + 7))
                                                            End Using
                                                        End If
                                                    Next
                                                Next
                                            End Using
                                        End Using
                                    End Using
                                End Using
                            End Using
                        End Using
                    End Using
                End Using
            End Sub
        End Class

        Partial Friend NotInheritable Class RowPainter

            ''' <summary>
            ''' Assigns other's Items to this instance; passing Nothing leaves Items at its default.
            ''' </summary>
            Public Sub New(other As RowPainter)
                If other IsNot Nothing Then Items = other.Items
            End Sub
        End Class

    End Class
End Namespace
