Namespace Forms

''' <summary>
''' 본인 확인 — 안내문을 보이고 학반 비밀번호를 받는다. 확인이면 DialogResult.OK, 넣은 값은 비번.
''' 맞는지는 부르는 쪽이 서버(ShareGuard / EzAccountClient)로 가린다.
''' </summary>
Public Class 본인확인폼
    Inherits Form

    ''' <summary>
    ''' Input is masked and capped at 20 characters, and the field is ReadOnly, so 비번 reads this
    ''' same box.
    ''' </summary>
    Private ReadOnly txtPass As New TextBox() With {.Location = New Point(20, 75), .Width = 320, .UseSystemPasswordChar = True, .MaxLength = 20}

    Public Sub New(안내 As String)
        Text = "본인 확인"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        ClientSize = New Size(360, 165)
        Font = New Font("맑은 고딕", 10)
        Dim lb As New Label() With {.Text = 안내, .Location = New Point(20, 15), .Size = New Size(320, 52)}
        ' Because each button carries a DialogResult, clicking it closes the dialog with that
        ' result without a Click handler. AcceptButton and CancelButton below also map Enter and
        ' Esc to these buttons.
        Dim bOk As New Button() With {.Text = "확 인", .DialogResult = DialogResult.OK, .Location = New Point(150, 115), .Size = New Size(90, 34)}
        Dim bCan As New Button() With {.Text = "취 소", .DialogResult = DialogResult.Cancel, .Location = New Point(250, 115), .Size = New Size(90, 34)}
        Controls.AddRange(New Control() {lb, txtPass, bOk, bCan})
        AcceptButton = bOk
        CancelButton = bCan
    End Sub

    ''' <summary>
    ''' Returns the text exactly as typed, without trimming. It is empty when the user confirms
    ''' without typing anything.
    ''' </summary>
    Public ReadOnly Property 비번 As String
        Get
            Return txtPass.Text
        End Get
    End Property
End Class

End Namespace
