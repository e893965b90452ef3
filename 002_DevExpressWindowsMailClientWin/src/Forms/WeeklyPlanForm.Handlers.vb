Namespace Forms
Partial Class WeeklyPlanForm
    Inherits EduXtraForm

    Friend WithEvents PledgeTextBox As TextBox
    Friend WithEvents chkKeepMaterials As CheckBox
    Friend WithEvents toolBar As System.Windows.Forms.Panel
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnHome As System.Windows.Forms.Button
    Friend WithEvents footerPanel As Panel
    Friend WithEvents footerLabel As Label
    Friend WithEvents PlanSpread As FarPoint.Win.Spread.FpSpread
    Friend WithEvents fpSigan As FarPoint.Win.Spread.FpSpread

    Private Sub OnGridWidthRequested(sender As Object, e As EventArgs)
        ApplyGridWidthFit()
    End Sub

    Private Sub ApplyGridWidthFit()
        FitGridWidth()
    End Sub

    Private Sub ToggleSettingsMenu()
        Toggle폼설정Menu()
    End Sub

    ''' <summary>
    ''' Steps by -1 here and by +1 in MoveChasiNext.
    ''' </summary>
    Private Sub MoveChasiPrevious()
        MoveChasi(-1)
    End Sub

    Private Sub MoveChasiNext()
        MoveChasi(1)
    End Sub

    Private Sub ShowTypeSelector()
        ShowTypeSelectDialog(True)
    End Sub

    Private Sub CloseForm()
        MyBase.Close()
    End Sub

    ''' <summary>
    ''' Holds the toggle button and owning form for the approval settings dialog opened from a click
    ''' handler. Both fields must be set before ConfigureApproval runs.
    ''' </summary>
    Friend NotInheritable Class ApprovalSettingsHandler
        Public ApprovalToggleButton As System.Windows.Forms.Button
        Public OwnerForm As WeeklyPlanForm

        ''' <summary>
        ''' Both references are copied only when other is not Nothing; otherwise the fields stay
        ''' empty and must be assigned later.
        ''' </summary>
        Public Sub New(other As ApprovalSettingsHandler)
            If other IsNot Nothing Then ApprovalToggleButton = other.ApprovalToggleButton : OwnerForm = other.OwnerForm
        End Sub

        Friend Sub OnApprovalClick(sender As Object, e As EventArgs)
            ConfigureApproval()
        End Sub

        Friend Sub ConfigureApproval()
            Try
                ' Item1 and Item2 seed the dialog, matching the UseApproval and Names values it
                ' hands back. They are read for the form's current thak, tban and tyear.
                Dim setting As Tuple(Of Boolean, String()) = ApprovalConfigForm.LoadSetting(OwnerForm.thak, OwnerForm.tban, OwnerForm.tyear)
                Using dlg As New ApprovalConfigForm(setting.Item1, setting.Item2)
                    ' The setting is saved and the button and footer change only on OK, so Cancel
                    ' leaves all three as they were.
                    If dlg.ShowDialog(OwnerForm) = DialogResult.OK Then
                        ApprovalConfigForm.SaveSetting(OwnerForm.thak, OwnerForm.tban, OwnerForm.tyear, dlg.UseApproval, dlg.Names)
                        OwnerForm.Set토글단추(ApprovalToggleButton, dlg.UseApproval)
                        OwnerForm.footerLabel.Text = If(dlg.UseApproval, "  ✓ 결재란 사용 — 한글 출력에 결재란 표와 이름이 들어갑니다", "  결재란 사용 안 함 — 한글 출력에서 결재란 표를 지웁니다")
                    End If
                End Using
            Catch ex As Exception
                ' Load, dialog and save errors all end here and appear only in the footer, never
                ' in a message box.
                OwnerForm.footerLabel.Text = "  ⚠ 결재란 설정 오류: " & ex.Message
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' A one-shot scroll helper: a single tick scrolls the plan grid so its last visible row sits
    ''' at the bottom of the view.
    ''' </summary>
    Friend NotInheritable Class ScrollBottomTimerState
        Public ScrollTimer As System.Windows.Forms.Timer
        Public Context As FormClosureState

        Public Sub New(other As ScrollBottomTimerState)
            If other IsNot Nothing Then ScrollTimer = other.ScrollTimer : Context = other.Context
        End Sub

        Friend Sub OnScrollTimerTick(sender As Object, e As EventArgs)
            ScrollToLastVisibleRow()
        End Sub

        Friend Sub ScrollToLastVisibleRow()
            ' The timer is stopped and disposed before any work, so later ticks cannot repeat the
            ' scroll. This happens outside Try, so the timer is released even when scrolling
            ' fails.
            ScrollTimer.Stop()
            ScrollTimer.Dispose()
            Try
                ' Context and its OwnerForm must be set, since the grid is reached only through
                ' them.
                If Context.OwnerForm.PlanSpread.Sheets.Count = 0 OrElse Context.OwnerForm.PlanSpread.ActiveSheet Is Nothing Then Return
                Dim sheet As FarPoint.Win.Spread.SheetView = Context.OwnerForm.PlanSpread.ActiveSheet
                Dim lastRow As Integer = sheet.RowCount - 1
                ' This walks upward and skips hidden rows. With ten rows and rows 8 and 9 hidden,
                ' row 7 is shown. With RowCount 0, lastRow is -1 and nothing scrolls.
                For r As Integer = lastRow To 0 Step -1
                    If sheet.Rows(r).Visible Then
                        ' The first argument selects the first row viewport.
                        Context.OwnerForm.PlanSpread.ShowRow(0, r, FarPoint.Win.Spread.VerticalPosition.Bottom)
                        Exit For
                    End If
                Next
            Catch ex As Exception
            End Try
        End Sub
    End Class

    Friend NotInheritable Class FormClosureState
        Public ContextMenu As System.Windows.Forms.ContextMenuStrip
        Public OwnerForm As WeeklyPlanForm

        Public Sub New(other As FormClosureState)
            If other IsNot Nothing Then ContextMenu = other.ContextMenu : OwnerForm = other.OwnerForm
        End Sub

        ''' <summary>
        ''' Only the right button opens the menu, at the pressed point taken relative to PlanSpread.
        ''' Other buttons do nothing.
        ''' </summary>
        Friend Sub OnSpreadMouseDown(s2 As Object, e2 As MouseEventArgs)
            If e2.Button = MouseButtons.Right Then ContextMenu.Show(OwnerForm.PlanSpread, e2.Location)
        End Sub
    End Class
End Class
End Namespace
