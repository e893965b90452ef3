' A modal single-line prompt. The shared 묻기 function creates the dialog and copies the title,
' guide, default text and masking flag into its properties. It then shows the dialog and returns
' the trimmed text on OK, or Nothing otherwise. These properties must be set before the form
' loads, because Load copies them into the controls.
Namespace Forms
Partial Public Class InputDialog
    Inherits EduXtraForm

    Public Property 제목 As String = "입력"
    Public Property 안내 As String = "값을 입력하세요."
    Public Property 기본값 As String = ""
    ''' <summary>True면 비밀번호 입력칸(마스킹), False면 일반 입력칸</summary>
    Public Property 비밀번호모드 As Boolean = False

    Public ReadOnly Property 입력값 As String
        Get
            ' Trimmed, so leading and trailing spaces are dropped, in password mode too.
            Return txtInput.Text.Trim()
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
    End Sub

    Private Sub InputDialog_Load(sender As Object, e As EventArgs) Handles Me.Load
        Me.Text = 제목
        lblTitle.Text = 제목
        lblGuide.Text = 안내
        txtInput.Text = 기본값
        ' ChrW(0) switches masking off; any other character hides each typed character.
        txtInput.PasswordChar = If(비밀번호모드, "●"c, ChrW(0))
        ApplyRound(btnOk, 8)
        ApplyRound(btnCancel, 8)
        ' Focusing and selecting all lets the user type straight over the default text.
        txtInput.Select() : txtInput.SelectAll()
    End Sub

    Private Sub btnOk_Click(sender As Object, e As EventArgs) Handles btnOk.Click
        DialogResult = DialogResult.OK : Close()
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        DialogResult = DialogResult.Cancel : Close()
    End Sub

    ''' <summary>단일 입력을 묻는 모달 다이얼로그. OK=입력값, 취소=Nothing</summary>
    Public Shared Function 묻기(owner As Form, 제목 As String, 안내 As String, Optional 기본값 As String = "", Optional 비밀번호 As Boolean = False) As String
        Using dlg As New InputDialog()
            dlg.제목 = 제목 : dlg.안내 = 안내 : dlg.기본값 = 기본값 : dlg.비밀번호모드 = 비밀번호
            Dim r = If(owner IsNot Nothing, dlg.ShowDialog(owner), dlg.ShowDialog())
            ' The text is read inside Using, before the dialog is disposed.
            If r = DialogResult.OK Then Return dlg.입력값
            Return Nothing
        End Using
    End Function

    Private Sub ApplyRound(b As Control, radius As Integer)
        ' Any failure is swallowed and the button keeps its plain rectangular shape.
        Try : b.Region = New Region(RoundRect(b.Width, b.Height, radius)) : Catch : End Try
    End Sub

    Private Function RoundRect(w As Integer, h As Integer, radius As Integer) As Drawing2D.GraphicsPath
        Dim p As New Drawing2D.GraphicsPath()
        Dim d = radius * 2
        ' Four quarter arcs of diameter d, one in each corner; with radius 8 on an 80×30 button,
        ' the right arcs start at x 63 and the bottom arcs at y 13.
        p.AddArc(0, 0, d, d, 180, 90) : p.AddArc(w - d - 1, 0, d, d, 270, 90)
        p.AddArc(w - d - 1, h - d - 1, d, d, 0, 90) : p.AddArc(0, h - d - 1, d, d, 90, 90)
        p.CloseFigure() : Return p
    End Function
End Class
End Namespace
