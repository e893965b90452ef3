' Gives the borderless form its window behaviour and lets rows be dragged from the FpE sheet into
' the FpMy sheet. Left-button moves on the title areas call ControlDrag, and on PictureBox2 they
' call ControlResize. The maximize button and a title double-click both toggle WindowFormState,
' which must stay in step with WindowState. Row dragging needs this order: FpE MouseUp stores the
' selection in _range and its contents in s, a right-button MouseDown starts the drag, FpMy
' DragOver previews the target block, and DragDrop pastes s there and clears it.
Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form

    Private Sub PictureBox2_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox2.MouseMove
        If e.Button = MouseButtons.Left Then
            ControlResize(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' With no Handles clause, this runs only if attached with AddHandler; holding the left button
    ''' passes the form handle to ControlDrag to move the window.
    ''' </summary>
    Private Sub LoginPanel_MouseMove(sender As Object, e As MouseEventArgs)

        If e.Button = MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub PictureBox_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

    ''' <summary>
    ''' Uses the same toggle steps as PictureBox_Max_MouseUp, so a change to the images or states
    ''' must be made in both places.
    ''' </summary>
    Private Sub PictureBox_Title_click(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.DoubleClick

        ' True means the form is maximized, so it is restored and the button shows 최대화1 for the
        ' next action.
        If WindowFormState = True Then
            PictureBox_Max.Image = My.Resources.Resource_Messenger.최대화1
            Me.WindowState = FormWindowState.Normal
            WindowFormState = False
        Else
            PictureBox_Max.Image = My.Resources.Resource_Messenger.이전크기1
            Me.WindowState = FormWindowState.Maximized
            WindowFormState = True
        End If


    End Sub

    Private Sub Panel_Ttile_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Ttile.MouseMove
        If e.Button = MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub


    Private Sub PictureBox_Close_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseDown

    End Sub

    Private Sub PictureBox_Close_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseHover

    End Sub

    Private Sub PictureBox_Close_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Close.MouseLeave
    End Sub

    Private Sub PictureBox_Min_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Min.MouseDown

    End Sub

    Private Sub PictureBox_Min_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Min.MouseHover
    End Sub

    Private Sub PictureBox_Min_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Min.MouseLeave
    End Sub

    ''' <summary>
    ''' Acts on release, and WindowFormState is left as it was so it still matches the state the
    ''' form is restored to.
    ''' </summary>
    Private Sub PictureBox_Min_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Min.MouseUp
        Me.WindowState = FormWindowState.Minimized
    End Sub

    Private Sub PictureBox_Max_MouseDown(sender As Object, e As MouseEventArgs) Handles PictureBox_Max.MouseDown
        If WindowFormState = True Then
        Else
        End If

    End Sub

    Private Sub PictureBox_Max_MouseHover(sender As Object, e As EventArgs) Handles PictureBox_Max.MouseHover

        If WindowFormState = True Then
        Else
        End If

    End Sub

    Private Sub PictureBox_Max_MouseLeave(sender As Object, e As EventArgs) Handles PictureBox_Max.MouseLeave
        If WindowFormState = True Then
        Else
        End If
    End Sub

    ''' <summary>
    ''' A mismatched WindowFormState would invert both the button image and the next toggle.
    ''' </summary>
    Private Sub PictureBox_Max_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Max.MouseUp
        If WindowFormState = True Then
            PictureBox_Max.Image = My.Resources.Resource_Messenger.최대화1
            Me.WindowState = FormWindowState.Normal
            WindowFormState = False
        Else
            PictureBox_Max.Image = My.Resources.Resource_Messenger.이전크기1
            Me.WindowState = FormWindowState.Maximized
            WindowFormState = True
        End If
    End Sub

    ''' <summary>
    ''' Closing happens only when the button is released inside the close box, so pressing and then
    ''' moving off cancels it.
    ''' </summary>
    Private Sub PictureBox_Close_MouseUp(sender As Object, e As MouseEventArgs) Handles PictureBox_Close.MouseUp
        If Not PictureBox_Close.ClientRectangle.Contains(e.Location) Then Exit Sub

        ' For the listed values of 내예문시작점 the form just closes; any other value first tries to
        ' start the executable in the startup folder.
        If 내예문시작점 = "주간학습" Then
            GoTo Skip
        ElseIf 내예문시작점 = "이지에듀스타트" Then
            GoTo Skip
        ElseIf 내예문시작점 = "이지에듀스타트" Then
            GoTo Skip
        ElseIf 내예문시작점 = "quarivio" Then
            GoTo Skip
        ElseIf Microsoft.VisualBasic.Right(내예문시작점, 4) = "" Then
            GoTo Skip

        Else
            Try
                ' A failed launch is ignored so the close still goes ahead.
                System.Diagnostics.Process.Start(Application.StartupPath & ".\" & "LanlenixTogether_exe.exe")
            Catch
            End Try
        End If


Skip:
        Application.DoEvents()

        ' If Close or ExitThread throws, End stops the process at once.
        Try
            Me.Close()
            Application.ExitThread()
        Catch
            End   ' 프로그램 종료
        End Try


    End Sub

    Private Sub Form_1Start_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing

    End Sub

    ''' <summary>
    ''' Pastes s at the selection that DragOver set, clears the source selection in FpE, and clears
    ''' s so the next drag needs a new MouseUp. Only the first target row, v.Row, is resized, to its
    ''' preferred height plus 10.
    ''' </summary>
    Private Sub fpMy_DragDrop(sender As Object, e As DragEventArgs) Handles FpMy.DragDrop
        Dim v As FarPoint.Win.Spread.Model.CellRange = FpMy.ActiveSheet.GetSelection(0)
        If _currentSelection IsNot Nothing AndAlso _range IsNot Nothing Then
            FpMy.ActiveSheet.SetClip(v.Row, v.Column, v.RowCount, v.ColumnCount, s)
            FpE.ActiveSheet.RemoveSelection(_range.Row, _range.Column, _range.RowCount, _range.ColumnCount)
            FpMy.ActiveSheet.Rows(v.Row).Height = FpMy.ActiveSheet.Rows(v.Row).GetPreferredHeight + 10
            s = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Every drag entering FpMy is accepted as a copy, so a drop is always allowed.
    ''' </summary>
    Private Sub fpMy_DragEnter(sender As Object, e As DragEventArgs) Handles FpMy.DragEnter
        e.Effect = DragDropEffects.Copy
    End Sub

    ''' <summary>
    ''' Only the right button starts a drag, and only once s holds data, so left-button selection
    ''' works as normal.
    ''' </summary>
    Private Sub fpe_MouseDown(sender As Object, e As MouseEventArgs) Handles FpE.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If s IsNot Nothing Then
                Me.FpE.DoDragDrop(s, DragDropEffects.Copy Or DragDropEffects.Move)
            End If
        End If
    End Sub

    Private Sub fpe_dragleave(sender As Object, e As Windows.Forms.MouseEventArgs) Handles FpE.DragLeave
        If s IsNot Nothing Then
            Me.FpE.DoDragDrop(s, DragDropEffects.Copy Or DragDropEffects.Move)
        End If
    End Sub

    ''' <summary>
    ''' Stores the first selection and copies columns 1 to 4 of its rows; a selection of rows 5 to 7
    ''' gives GetClip(5, 1, 3, 4). Errors are shown in a message box.
    ''' </summary>
    Private Sub fpe_MouseUp(sender As Object, e As MouseEventArgs) Handles FpE.MouseUp
        Try
            _range = FpE.ActiveSheet.GetSelection(0)
            If _range Is Nothing Then
                Return
            End If
            s = FpE.ActiveSheet.GetClip(_range.Row, 1, _range.RowCount, 4)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Finds the cell under the pointer in client coordinates; counts of -1 mean it is off the
    ''' cells and nothing changes. Otherwise the selection becomes the hovered row, column 1, as
    ''' many rows as _range, and 4 columns: a 3-row drag over row 10 selects rows 10 to 12.
    ''' </summary>
    Private Sub fpMy_DragOver(sender As Object, e As Windows.Forms.DragEventArgs) Handles FpMy.DragOver
        Dim point As Point = FpMy.PointToClient(New Point(e.X, e.Y))
        _currentSelection = FpMy.GetCellFromPixel(0, 0, point.X, point.Y)
        If _currentSelection.ColumnCount <> -1 AndAlso _currentSelection.RowCount <> -1 AndAlso _range IsNot Nothing Then
            Dim v As FarPoint.Win.Spread.Model.CellRange = FpMy.ActiveSheet.GetSelection(0)
            If v IsNot Nothing Then
                FpMy.ActiveSheet.RemoveSelection(v.Row, v.Column, v.RowCount, v.ColumnCount)
            End If
            FpMy.ActiveSheet.AddSelection(_currentSelection.Row, 1, _range.RowCount, 4)
        End If
    End Sub
End Class
