' Lets the user pick one class entry from an owner-drawn list. Setup loads a list of 반항목 rows and
' preselects the first row whose 내반 flag is off. The 고른반 property is the single gate for what
' counts as a valid choice, and the OK button state, double-click and OK click all rely on it.
' Drawing and selection both look up _items by list index, so the two lists must stay in step.
' DumpList and SelectBanForTest let an automated check read and drive the dialog.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.Drawing.Drawing2D
Imports System.Text

Namespace Forms
''' <summary>
''' 반 고르기 대화상자 — 반 목록에서 저장할 반을 고릅니다.
''' 잠긴 반은 자물쇠로 표시되며, "내 반"은 선택할 수 없습니다.
''' </summary>
Public Class 반선택폼

    ''' <summary>
    ''' One row in the list; its flags change only the drawn text and colours and whether 고른반 will
    ''' accept the row.
    ''' </summary>
    Public Class 반항목
        Public Ban As Integer
        Public 반이름 As String = ""
        Public 담임 As String = ""
        Public 자료있음 As Boolean = False
        Public 잠김 As Boolean = False
        Public 내반 As Boolean = False
        Public 로컬미등록 As Boolean = False
    End Class

    ''' <summary>
    ''' Kept parallel to lstItems.Items, so list index i always means _items(i); Setup rebuilds both
    ''' together.
    ''' </summary>
    Private _items As New List(Of 반항목)

    Public Sub New()
        InitializeComponent()
        Me.AcceptButton = btnOk
        Me.CancelButton = btnCancel
    End Sub

    ''' <summary>사용자가 고른 반 (선택 없으면 Nothing)</summary>
    Public ReadOnly Property 고른반 As 반항목
        Get
            ' SelectedIndex is -1 when nothing is selected, and the range check turns that into
            ' Nothing.
            Dim i = lstItems.SelectedIndex
            If i < 0 OrElse i >= _items.Count Then Return Nothing
            If _items(i).내반 Then Return Nothing
            Return _items(i)
        End Get
    End Property

    Public Sub Setup(제목 As String, 항목 As List(Of 반항목), Optional 안내 As String = "")
        ' A Nothing argument becomes an empty list, so later Count checks and loops need no null
        ' test.
        _items = If(항목, New List(Of 반항목))
        If Not String.IsNullOrEmpty(제목) Then lblTitle.Text = "  " & 제목
        If Not String.IsNullOrEmpty(안내) Then lblHint.Text = 안내
        lstItems.Items.Clear()
        For Each it In _items
            lstItems.Items.Add(it)
        Next
        ' For example, if row 0 is 내반 and row 1 is not, row 1 is selected; if every row is 내반,
        ' nothing is selected and OK stays disabled.
        For i = 0 To _items.Count - 1
            If Not _items(i).내반 Then
                lstItems.SelectedIndex = i
                Exit For
            End If
        Next
        ' Called directly so the button matches the new list even when no selection change was
        ' raised.
        UpdateOkEnabled()
    End Sub

    ''' <summary>표시 중인 목록 덤프(자동 검증용)</summary>
    Public Function DumpList() As String
        Dim sb As New StringBuilder()
        For Each it In _items
            ' Each line holds a lock marker (or six spaces to keep alignment), the number with an
            ' optional name in parentheses, the teacher or a placeholder, and the data state; a 내반
            ' suffix takes precedence over the 로컬미등록 suffix.
            sb.AppendLine(String.Format("{0}{1}반{2} · {3} · {4}{5}",
                If(it.잠김, "[잠김] ", "      "), it.Ban,
                If(it.반이름 <> "", "(" & it.반이름 & ")", ""),
                If(it.담임 <> "", it.담임, "담임 미정"),
                If(it.자료있음, "자료 있음", "비어 있음"),
                If(it.내반, "  ← 지금 내 반", If(it.로컬미등록, "  (이 PC에 등록 없음)", ""))))
        Next
        Return sb.ToString()
    End Function

    ''' <summary>지정한 반을 선택(자동 검증용)</summary>
    Public Function SelectBanForTest(ban As Integer) As Boolean
        ' Selects the first row with a matching Ban even if it is 내반, in which case 고른반 still
        ' yields Nothing and OK stays off; if no row matches, the selection is left unchanged.
        For i = 0 To _items.Count - 1
            If _items(i).Ban = ban Then
                lstItems.SelectedIndex = i
                UpdateOkEnabled()
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub 반선택폼_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.KeyPreview = True
    End Sub

    Private ReadOnly clrBlue As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly clrLine As Color = Color.FromArgb(240, 243, 247)
    Private ReadOnly clrText As Color = Color.FromArgb(38, 49, 60)
    Private ReadOnly clrSub As Color = Color.FromArgb(120, 134, 150)
    Private ReadOnly clrDim As Color = Color.FromArgb(170, 180, 192)

    Private Sub lstItems_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lstItems.DrawItem
        ' The list can ask to draw index -1, for example when it is empty, so out-of-range indexes
        ' draw nothing.
        If e.Index < 0 OrElse e.Index >= _items.Count Then Return
        Dim it = _items(e.Index)
        Dim g = e.Graphics
        Dim r = e.Bounds
        ' A 내반 row is never painted as selected, even while the list has it selected, so it looks
        ' disabled.
        Dim selected = ((e.State And DrawItemState.Selected) = DrawItemState.Selected) AndAlso Not it.내반

        Dim bg = If(selected, clrBlue, If(it.내반, Color.FromArgb(248, 249, 251), Color.White))
        Dim fg = If(selected, Color.White, If(it.내반, clrDim, clrText))
        Dim fgSub = If(selected, Color.FromArgb(222, 238, 250), If(it.내반, clrDim, clrSub))

        Using br As New SolidBrush(bg)
            g.FillRectangle(br, r)
        End Using
        Using pen As New Pen(clrLine)
            g.DrawLine(pen, r.X, r.Bottom - 1, r.Right, r.Bottom - 1)
        End Using

        If it.잠김 Then
            ' The lock is about 15 pixels tall, so y = top + half height − 8 centres it; for a
            ' 40-pixel row, 20 − 8 gives 12 pixels below the top.
            DrawLock(g, r.X + 14, r.Y + r.Height \ 2 - 8, If(selected, Color.White, Color.FromArgb(196, 120, 40)))
        End If

        Dim leftText As String = it.Ban & "반"
        If it.반이름 <> "" Then leftText &= "  " & it.반이름
        Using f1 As New Font("맑은 고딕", 10.5!, FontStyle.Bold)
            ' Left text starts 40 pixels in, which leaves room for the lock, and is clipped to 160
            ' pixels.
            TextRenderer.DrawText(g, leftText, f1, New Rectangle(r.X + 40, r.Y, 160, r.Height),
                                  fg, TextFormatFlags.VerticalCenter)
        End Using

        Dim rightText As String
        If it.내반 Then
            rightText = (If(it.담임 <> "", it.담임 & " · ", "")) & "지금 내 반"
        Else
            rightText = (If(it.담임 <> "", it.담임, "담임 미정")) & " · " & (If(it.자료있음, "자료 있음", "비어 있음"))
            If it.잠김 Then rightText &= " (잠김)"
        End If
        Using f2 As New Font("맑은 고딕", 9.5!)
            TextRenderer.DrawText(g, rightText, f2, New Rectangle(r.X, r.Y, r.Width - 16, r.Height),
                                  fgSub, TextFormatFlags.Right Or TextFormatFlags.VerticalCenter)
        End Using
    End Sub

    Private Shared Sub DrawLock(g As Graphics, x As Integer, y As Integer, c As Color)
        ' The previous mode is restored at the end so antialiasing does not carry over to later
        ' drawing on the shared Graphics.
        Dim smo = g.SmoothingMode
        g.SmoothingMode = SmoothingMode.AntiAlias
        Using p As New Pen(c, 1.8!)
            ' The top half of an 8×9 ellipse (start 180°, sweep 180°) forms the shackle, and the
            ' body filled from y+6 covers its lower ends.
            g.DrawArc(p, x + 3, y, 8, 9, 180, 180)
        End Using
        Using b As New SolidBrush(c)
            g.FillRectangle(b, x + 1, y + 6, 12, 9)
        End Using
        g.SmoothingMode = smo
    End Sub

    Private Sub lstItems_SelectedIndexChanged(sender As Object, e As EventArgs) Handles lstItems.SelectedIndexChanged
        UpdateOkEnabled()
    End Sub

    Private Sub lstItems_DoubleClick(sender As Object, e As EventArgs) Handles lstItems.DoubleClick
        If 고른반 IsNot Nothing Then Accept()
    End Sub

    Private Sub UpdateOkEnabled()
        btnOk.Enabled = (고른반 IsNot Nothing)
        btnOk.BackColor = If(btnOk.Enabled, clrBlue, Color.FromArgb(186, 198, 210))
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        ' The gate is checked again, so this click never accepts an empty or 내반 selection; a
        ' prompt is shown instead.
        If 고른반 Is Nothing Then
            EduMsg.Show("저장할 반을 고르세요.", "반 고르기", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
        Else
            Accept()
        End If
    End Sub

    Private Sub Accept()
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
End Namespace
