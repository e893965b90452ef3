' Handles the weekly subject form's toolbar clicks and its spreadsheet context menu: toggling the
' settings panel, opening the type-select dialog, fitting content width, closing, and showing or
' hiding pairs of rows in the spread's active sheet. Each row toggle counts rows from 2 plus
' dataRowPool and treats a first row of height 1 or less as hidden. It then either restores both
' rows to 34 and 30 or collapses them to 0, and recolors the clicked button. The nested classes
' hold state for event handlers, and SlotToggleClosure reaches the form through its Owner's
' OwnerForm, so both must be set before a click arrives.
Imports FarPoint.Win.Spread
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
    Partial Public Class WeeklySubjectForm
        Inherits EduXtraForm

#Region "UI 컨트롤"

        Private Sub OnToggleMenuClick(sender As Object, e As EventArgs)
            ToggleMenuPanel()
        End Sub

        Private Sub ToggleMenuPanel()
            ' The panel's width is pinned to the form's client width and its height is at least
            ' 38; a zero height in MaximumSize leaves the height unbounded.
            menuPanel.MinimumSize = New Size(Me.ClientSize.Width, 38)
            menuPanel.MaximumSize = New Size(Me.ClientSize.Width, 0)
            menuPanel.Visible = Not menuPanel.Visible
            ' Raising the shown panel to the top of the z-order keeps sibling controls from
            ' covering it.
            If menuPanel.Visible Then menuPanel.BringToFront()
            btnPumsetting.Text = If(menuPanel.Visible, "폼설정 ▲", "폼설정 ▼")
        End Sub

        Private Sub OnTypeSelectClick(sender As Object, e As EventArgs)
            HandleTypeSelect()
        End Sub

        Private Sub HandleTypeSelect()
            ShowTypeSelectDialog()
        End Sub

        Private Sub OnToggleSlotRowsClick(sd As Object, ev As EventArgs)
            Try
                Dim sv As SheetView = fpSpread1.ActiveSheet
                Dim startRow As Integer = 2 + Me.dataRowPool
                ' For example, a current height of 0 gives isHidden True, so the rows become 34
                ' and 30 and the button turns white; visible rows collapse to 0 and the button
                ' turns light amber.
                Dim isHidden As Boolean = sv.Rows(startRow + FOOT_ANNIV).Height <= 1
                sv.Rows(startRow + FOOT_ANNIV).Height = If(isHidden, 34, 0)
                sv.Rows(startRow + FOOT_ANNIV + 1).Height = If(isHidden, 30, 0)
                CType(sd, Button).BackColor = If(isHidden, Color.White, Color.FromArgb(255, 240, 200))
            Catch
            End Try
        End Sub

        Private Sub OnFitContentWidthClick(sender As Object, e As EventArgs)
            FitContentWidthHandler()
        End Sub

        Private Sub FitContentWidthHandler()
            FitContentWidth()
        End Sub

        Private Sub CloseForm()
            Me.Close()
        End Sub

        <Serializable>
        Friend NotInheritable Class DelegateCache
            Public Shared ReadOnly Instance As DelegateCache = New DelegateCache()
            Public Shared LessonComparison As Comparison(Of PeriodLesson)
            Public Shared TupleComparison As Comparison(Of Tuple(Of Integer, String, Integer))
            Public Shared LessonDaySelector As Func(Of PeriodLesson, Integer)

            Public Sub New()
            End Sub
        End Class

        Friend NotInheritable Class DayIndexFilter
            Public DayIndex As Integer

            ''' <summary>
            ''' Copies DayIndex from another filter; passing Nothing leaves DayIndex at 0.
            ''' </summary>
            Public Sub New(other As DayIndexFilter)
                If other IsNot Nothing Then DayIndex = other.DayIndex
            End Sub

            Friend Function IsMatchingDay(x As PeriodLesson) As Boolean
                ' Matches only non-null, non-empty lessons on this filter's day.
                Return x IsNot Nothing AndAlso Not x.IsEmpty AndAlso x.DayIndex = DayIndex
            End Function
        End Class

        Friend NotInheritable Class SlotToggleClosure
            Public SlotIndex As Integer
            Public SlotKey As String
            Public Owner As ContextMenuClosure

            ''' <summary>
            ''' Copies SlotIndex and SlotKey but not Owner, which must be assigned before
            ''' OnSlotToggleClick runs.
            ''' </summary>
            Public Sub New(other As SlotToggleClosure)
                If other IsNot Nothing Then
                    SlotIndex = other.SlotIndex
                    SlotKey = other.SlotKey
                End If
            End Sub

            Friend Sub OnSlotToggleClick(sd As Object, ev As EventArgs)
                Try
                    Dim sv As SheetView = Owner.OwnerForm.fpSpread1.ActiveSheet
                    Dim startRow As Integer = 2 + Owner.OwnerForm.dataRowPool
                    ' Slot n owns two rows starting at startRow + 2n; with dataRowPool 5 and
                    ' SlotIndex 3, rows 13 and 14 are toggled.
                    Dim isHidden As Boolean = sv.Rows(startRow + SlotIndex * 2).Height <= 1
                    ' Stores the new visibility (True when the slot is being shown) before the
                    ' heights change.
                    WeeklyContentShare.SaveSlotVisible(SlotKey, isHidden)
                    sv.Rows(startRow + SlotIndex * 2).Height = If(isHidden, 34, 0)
                    sv.Rows(startRow + SlotIndex * 2 + 1).Height = If(isHidden, 30, 0)
                    CType(sd, Button).BackColor = If(isHidden, Color.White, Color.FromArgb(255, 240, 200))
                Catch
                End Try
            End Sub
        End Class

        Friend NotInheritable Class ContextMenuClosure
            Public ContextMenu As ContextMenuStrip
            Public OwnerForm As WeeklySubjectForm

            ''' <summary>
            ''' Copies only ContextMenu; OwnerForm must be set separately before OnSpreadMouseDown
            ''' is used.
            ''' </summary>
            Public Sub New(other As ContextMenuClosure)
                If other IsNot Nothing Then ContextMenu = other.ContextMenu
            End Sub

            Friend Sub OnSpreadMouseDown(s2 As Object, e2 As MouseEventArgs)
                ' Only right clicks open the menu, at the click point relative to the spread
                ' control.
                If e2.Button = MouseButtons.Right Then ContextMenu.Show(CType(OwnerForm.fpSpread1, Control), e2.Location)
            End Sub
        End Class

#End Region

    End Class

End Namespace
