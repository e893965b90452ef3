''' <summary>
''' Shows a message passed in through 안내, which must be set before the form loads, using the text
''' before the first @ as the title in Label1 and the text after it as the body in Label2. Once
''' shown, the form counts line feeds in the body to pick its height and then sizes Label2 from that
''' height. The window can be dragged by its panels and closed with Escape, an icon double-click or
''' either button.
''' </summary>
Public Class Form_inform
    Public 안내 As String = ""
    Public xType As String = String.Empty
    Public xText As String = String.Empty

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.Style = cp.Style Or 131072
            cp.ClassStyle = cp.ClassStyle Or 8
            Return cp
        End Get
    End Property

    Private Sub Form_inform_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub Form_inform_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        MyBase.Dispose()
    End Sub

    Private Sub Form_inform_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' For example "Saved@Done" gives title "Saved" and body "Done"; anything after a second @
        ' is dropped.
        Dim strBuffer() As String = Split(안내, "@")  '배열값 리턴 (안내문구 리턴)
        Try
            Label1.Text = strBuffer(0)
            ' With no @ there is no index 1, so the body is left empty and the whole text is the title.
            Label2.Text = If(strBuffer.Length > 1, strBuffer(1), String.Empty)
        Catch
        End Try

    End Sub

    Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then  ' 마우스 좌클릭
            ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub Panel_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Title.MouseMove, Panel_Main.MouseMove
        If e.Button = Windows.Forms.MouseButtons.Left Then  ' 마우스 좌클릭
            ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub PictureBox_Icon_DoubleClick(sender As Object, e As EventArgs) Handles PictureBox_Icon.DoubleClick
        Me.Close()
    End Sub

    Private Sub Grid_01_RowPostPaint(sender As Object, e As DataGridViewRowPostPaintEventArgs)
        e.Graphics.DrawRectangle(Pens.LightGray, e.RowBounds)
    End Sub

    Private Sub Form_inform_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim xCnt As Integer = 0
        ' Only vbLf is counted, so a CR LF pair counts as one line.
        For i As Integer = 1 To Len(Label2.Text)
            If Mid(Label2.Text, i, 1) = vbLf Then
                xCnt += 1
            End If
        Next

        ' For example 20 line feeds set the height to 600 and Label2 to 450; fewer than 12 keep
        ' the designer height.
        If xCnt >= 26 Then
            Me.Height = 750
        ElseIf xCnt >= 24 Then
            Me.Height = 700
        ElseIf xCnt >= 22 Then
            Me.Height = 650
        ElseIf xCnt >= 20 Then
            Me.Height = 600
        ElseIf xCnt >= 18 Then
            Me.Height = 550
        ElseIf xCnt >= 16 Then
            Me.Height = 500
        ElseIf xCnt >= 14 Then
            Me.Height = 500
        ElseIf xCnt >= 12 Then
            Me.Height = 500
        End If
        ' This runs even when no branch matched, so Label2 always ends 150 pixels shorter than the
        ' form.
        Label2.Height = Me.Height - 150
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        Me.Close()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Me.Close()
    End Sub

End Class
