''' <summary>
''' Shows a yes/no prompt whose answer is left in Result. Enter or Button5 sets it True and closes
''' the form, while Escape or Button1 sets it False. Result starts False, so closing any other way
''' counts as no.
''' </summary>
Public Class Form_Quetion

    Public Result As Boolean = False

    Private Sub Form_Question_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ' Disposing on close means an instance can't be shown again, so callers need a new form
        ' each time but can still read Result.
        Me.Dispose()
    End Sub

    Private Sub Form_Question_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Enter) Then
            Result = True
            Me.Close()
        ElseIf (e.KeyCode = Keys.Escape) Then
            Result = False
            Me.Close()
        End If
    End Sub

    Private Sub Form_Question_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Icon = Resource_UI.투데이클라스_아이콘
        ' Background mode plays the sound asynchronously, so loading isn't held up.
        My.Computer.Audio.Play(Resource_UI.효과음_알림, AudioPlayMode.Background)
        RoundUI.ApplyRound(8, Me.Button5, Me.Button1)
        CenterUtil.CenterToMain(Me)
    End Sub

    Private Sub Label_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Label_Title.MouseMove
        ' The same left-button check runs for the panel, so either title surface calls xDrag with
        ' this form's handle.
        If (e.Button = MouseButtons.Left) Then Module_App.xDrag(Me.Handle)
    End Sub

    Private Sub Panel_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel_Title.MouseMove
        If (e.Button = MouseButtons.Left) Then Module_App.xDrag(Me.Handle)
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Result = True
        Me.Close()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Result = False
        Me.Close()
    End Sub
End Class
