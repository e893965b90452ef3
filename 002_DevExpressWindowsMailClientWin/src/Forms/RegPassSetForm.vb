' A dialog for setting or changing a password. The caller sets 변경모드 before showing it, and Load
' shows or hides the current-password row to match. After OK the caller reads the trimmed
' 현재비번Check and 새비번 values. OK closes the dialog without checking either field.
Namespace Forms
Partial Public Class RegPassSetForm
    Inherits EduXtraForm

    ''' <summary>True = 이미 암호가 설정돼 있는 상태 → 변경/해제 가능</summary>
    Public Property 변경모드 As Boolean = False

    Public ReadOnly Property 현재비번Check As String
        Get
            Return txtCur.Text.Trim()
        End Get
    End Property

    Public ReadOnly Property 새비번 As String
        Get
            Return txtNew.Text.Trim()
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub RegPassSetForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' 변경모드면 '현재 비밀번호' 행을 표시, 아니면 숨김 + 새 비번 행을 위로 올림
        lblCur.Visible = 변경모드
        txtCur.Visible = 변경모드
        If Not 변경모드 Then
            ' dy is the gap between the two rows, so shifting the new-password row up by dy puts
            ' it exactly at lblCur.Top, where the hidden row was.
            Dim dy = lblNew.Top - lblCur.Top
            lblNew.Top -= dy
            txtNew.Top -= dy
        End If
        ApplyRound(btnOk, 8)
        ApplyRound(btnCancel, 8)
        ' Focus goes to the first visible input box.
        If 변경모드 Then txtCur.Select() Else txtNew.Select()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        DialogResult = DialogResult.OK : Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel : Close()
    End Sub

    Private Sub ApplyRound(b As Control, radius As Integer)
        Try
            ' Using disposes the path once the Region has been built from it.
            Using p = RoundRect(b.Width, b.Height, radius)
                b.Region = New Region(p)
            End Using
        Catch
        End Try
    End Sub

    Private Function RoundRect(w As Integer, h As Integer, radius As Integer) As Drawing2D.GraphicsPath
        Dim p As New Drawing2D.GraphicsPath()
        ' d is the corner diameter; a radius of 8 gives 16-pixel arcs.
        Dim d = radius * 2
        p.AddArc(0, 0, d, d, 180, 90)
        p.AddArc(w - d - 1, 0, d, d, 270, 90)
        p.AddArc(w - d - 1, h - d - 1, d, d, 0, 90)
        p.AddArc(0, h - d - 1, d, d, 90, 90)
        p.CloseFigure()
        Return p
    End Function
End Class
End Namespace
