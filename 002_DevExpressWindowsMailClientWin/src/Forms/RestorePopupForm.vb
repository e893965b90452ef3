' A borderless popup lists restore points under date header rows. It lets the user jump to one, or
' step to the older or newer neighbour. Setup must run first: it stores the entries and callbacks,
' fills the owner-drawn list with the same Entry objects, and sets the button states. Row clicks
' and Prev/Next clicks all go through ApplyAt, which calls the jump callback and then moves the
' IsCurrent mark. When the list has no neighbour in that direction, the buttons fall back to the
' left or right callback. The _applying flag keeps the popup open while a jump is in progress.
Namespace Forms
Public Class RestorePopupForm

    ''' <summary>
    ''' One list row. A date header row only shows TimeText as a caption and can never be applied.
    ''' After any successful ApplyAt, exactly one row has IsCurrent set.
    ''' </summary>
    Public Class Entry
        Public Idx As Integer
        Public TimeText As String = ""
        Public IsCurrent As Boolean = False
        Public IsDateHeader As Boolean = False
    End Class

    Private _entries As New List(Of Entry)
    Private _jumpCb As Action(Of Integer) = Nothing
    Private _leftCb As Action = Nothing
    Private _rightCb As Action = Nothing
    Private _canLeft As Boolean = False
    Private _canRight As Boolean = False
    Private _applying As Boolean = False

    Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrHeaderBg As Color = Color.FromArgb(238, 243, 248)
    Private ReadOnly clrHeaderFg As Color = Color.FromArgb(35, 47, 62)
    Private ReadOnly clrLine As Color = Color.FromArgb(240, 243, 247)

    Public Sub Setup(entries As List(Of Entry), nowText As String,
                     jumpCb As Action(Of Integer), leftCb As Action, rightCb As Action,
                     canLeft As Boolean, canRight As Boolean)
        ' A null list becomes an empty one. Every later Count check then works, and both buttons
        ' depend only on the left and right callbacks.
        _entries = If(entries, New List(Of Entry)())
        _jumpCb = jumpCb
        _leftCb = leftCb
        _rightCb = rightCb
        _canLeft = canLeft
        _canRight = canRight
        lblNow.Text = If(nowText, "")
        lstItems.Items.Clear()
        ' The list items are the very same objects as _entries, so list indices and _entries
        ' indices match one to one; DrawItem and ApplyAt rely on this.
        For Each en In _entries
            lstItems.Items.Add(en)
        Next
        UpdatePrevNext()
    End Sub

    Public Function DumpEntries() As String
        Dim sb As New System.Text.StringBuilder()
        For Each en In _entries
            If en.IsDateHeader Then
                sb.AppendLine("[" & en.TimeText & "]")
            Else
                sb.AppendLine("  자료복원" & en.Idx & " — " & en.TimeText & If(en.IsCurrent, "  ● 지금", ""))
            End If
        Next
        Return sb.ToString()
    End Function

    Private Sub RestorePopupForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' The button sits 14 pixels in from the bottom panel's right edge and is anchored right,
        ' so it keeps that gap when the form resizes.
        btnClose.Left = pnlBottom.ClientSize.Width - btnClose.Width - 14
        btnClose.Anchor = AnchorStyles.Top Or AnchorStyles.Right

        ' A one-pixel padding keeps the docked controls off the edge, so the frame stays visible.
        Me.Padding = New Padding(1)
        AddHandler Me.Paint, Sub(o, pe)
                                 Using p As New Pen(Color.FromArgb(180, 195, 210))
                                     pe.Graphics.DrawRectangle(p, 0, 0, Me.Width - 1, Me.Height - 1)
                                 End Using
                             End Sub
        Me.KeyPreview = True
        AddHandler Me.KeyDown, Sub(o, ke)
                                   If ke.KeyCode = Keys.Escape Then Me.Close()
                               End Sub
        ' Losing focus closes the popup, except while ApplyAt is running.
        AddHandler Me.Deactivate, AddressOf CloseOnDeactivate
    End Sub

    Private Sub lstItems_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lstItems.DrawItem
        ' The index can fall outside _entries, for example -1 on an empty list, so those calls
        ' draw nothing.
        If e.Index < 0 OrElse e.Index >= _entries.Count Then Return
        Dim en = _entries(e.Index)
        Dim g = e.Graphics
        Dim b = e.Bounds

        If en.IsDateHeader Then
            Using bg As New SolidBrush(clrHeaderBg)
                g.FillRectangle(bg, b)
            End Using
            Using f As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                TextRenderer.DrawText(g, en.TimeText, f, New Rectangle(b.X + 12, b.Y, b.Width - 16, b.Height), clrHeaderFg, TextFormatFlags.VerticalCenter)
            End Using
            Return
        End If

        Dim sel As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
        ' The current row is always blue, whether or not it is selected. A selected non-current
        ' row is light blue, and every other row is white.
        Dim bgClr = If(en.IsCurrent, clrBlue, If(sel, Color.FromArgb(232, 242, 250), Color.White))
        Dim fgClr = If(en.IsCurrent, Color.White, Color.FromArgb(38, 49, 60))

        Using bb As New SolidBrush(bgClr)
            g.FillRectangle(bb, b)
        End Using
        Using lp As New Pen(clrLine)
            g.DrawLine(lp, b.X, b.Bottom - 1, b.Right, b.Bottom - 1)
        End Using

        Using f As New Font("맑은 고딕", 10.0!, If(en.IsCurrent, FontStyle.Bold, FontStyle.Regular))
            TextRenderer.DrawText(g, "자료복원" & en.Idx, f, New Rectangle(b.X + 22, b.Y, 150, b.Height), fgClr, TextFormatFlags.VerticalCenter)
        End Using
        Using f As New Font("맑은 고딕", 9.5F)
            Dim ts = If(en.IsCurrent, en.TimeText & "   ● 지금", en.TimeText)
            ' The time is right-aligned across the whole row, with a 16-pixel right margin. The
            ' label is drawn in a 150-pixel box that starts 22 pixels in.
            TextRenderer.DrawText(g, ts, f, New Rectangle(b.X, b.Y, b.Width - 16, b.Height), If(en.IsCurrent, Color.White, Color.FromArgb(120, 134, 150)), TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same apply path as a real row click, by list index, without needing mouse input.
    ''' </summary>
    Public Sub ClickForTest(listIndex As Integer)
        ApplyAt(listIndex)
    End Sub

    Private Sub lstItems_Click(sender As Object, e As EventArgs) Handles lstItems.Click
        ApplyAt(lstItems.SelectedIndex)
    End Sub

    Private Sub ApplyAt(i As Integer)
        If i < 0 OrElse i >= _entries.Count Then Return
        Dim en = _entries(i)
        ' Headers and the already-current row are ignored, so clicking the current row never calls
        ' the jump callback again.
        If en.IsDateHeader OrElse en.IsCurrent Then Return
        If _jumpCb Is Nothing Then Return
        ' The callback may move focus elsewhere and raise Deactivate. The flag stops that event
        ' from closing the popup, and Me.Activate below takes focus back. If the callback throws,
        ' the Finally still clears the flag, but IsCurrent is left unchanged.
        _applying = True
        Try
            _jumpCb(en.Idx)
            For Each x In _entries
                x.IsCurrent = False
            Next
            en.IsCurrent = True
            lblNow.Text = "보는 중: 자료복원" & en.Idx & " · " & en.TimeText
            UpdatePrevNext()
            lstItems.Invalidate()
            Me.Activate()
        Finally
            _applying = False
        End Try
    End Sub

    Private Sub CloseOnDeactivate(sender As Object, e As EventArgs)
        If Not _applying Then Me.Close()
    End Sub

    Private Function CurrentListIndex() As Integer
        For i As Integer = 0 To _entries.Count - 1
            If _entries(i).IsCurrent Then Return i
        Next
        Return -1
    End Function

    ''' <summary>
    ''' "Older" means higher list indices, and header rows are skipped. Example: [header, A(1), A(2)
    ''' current, header, B(4)]. Older from 2 skips index 3 and returns 4; newer returns 1. With no
    ''' current row, older gives the first non-header row and newer gives -1.
    ''' </summary>
    Private Function NeighborIndex(older As Boolean) As Integer
        Dim cur = CurrentListIndex()
        If cur < 0 Then Return If(older, FirstEntryIndex(), -1)
        Dim step_ = If(older, 1, -1)
        Dim i = cur + step_
        Do While i >= 0 AndAlso i < _entries.Count
            If Not _entries(i).IsDateHeader Then Return i
            i += step_
        Loop
        Return -1
    End Function

    Private Function FirstEntryIndex() As Integer
        For i As Integer = 0 To _entries.Count - 1
            If Not _entries(i).IsDateHeader Then Return i
        Next
        Return -1
    End Function

    Private Sub UpdatePrevNext()
        ' Each button stays enabled while a list neighbour exists, or while the caller allows
        ' paging that way and has supplied the matching callback.
        btnPrev.Enabled = NeighborIndex(True) >= 0 OrElse (_canLeft AndAlso _leftCb IsNot Nothing)
        btnNext.Enabled = NeighborIndex(False) >= 0 OrElse (_canRight AndAlso _rightCb IsNot Nothing)
    End Sub

    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        Dim i = NeighborIndex(True)
        If i >= 0 Then
            ApplyAt(i)
        ElseIf _canLeft AndAlso _leftCb IsNot Nothing Then
            _leftCb()
        End If
    End Sub

    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Dim i = NeighborIndex(False)
        If i >= 0 Then
            ApplyAt(i)
        ElseIf _canRight AndAlso _rightCb IsNot Nothing Then
            _rightCb()
        End If
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
End Namespace
