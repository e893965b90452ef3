Imports MySql.Data.MySqlClient

Public Class Form_MyInfo
    Public AutoCloseFlag As Boolean = False
    ''' <summary>
    ''' Every way of closing the form (the close picture, Button2, a successful password change)
    ''' ends here, and the form disposes itself, so a caller has to create a new instance to show it
    ''' again.
    ''' </summary>
    Private Sub Form_MyInfo_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Call ReduceMemory()
        Me.Dispose()
    End Sub
    Private Sub Form_MyInfo_KeyDown(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
        ElseIf e.KeyCode = Keys.Escape Then
        End If
    End Sub
    Private Sub PictureBox_Close_Click(sender As Object, e As EventArgs) Handles PictureBox_Close.Click
        Me.Close()
    End Sub
    ''' <summary>
    ''' The checks run in order and stop at the first failure, putting focus on the box at fault;
    ''' the confirmation box is compared only with the new password.
    ''' </summary>
    Private Sub Button48_Click(sender As Object, e As EventArgs) Handles Button48.Click
        Dim sqlcmd As New Class_Data_Safe
        Dim cnt1 As Integer = 0

        If TextBox1.Text = "" Then
            ShowMsgBox("나의 예문관리", "현재 비밀번호를 입력하세요..", False, "")
            TextBox1.Focus()
        ElseIf TextBox2.Text = "" Then
            ShowMsgBox("나의 예문관리", "변경할 비밀번호를 입력하세요..", False, "")
            TextBox2.Focus()
        ElseIf TextBox3.Text = "" Then
            ShowMsgBox("나의 예문관리", "변경할 비밀번호를 한번 더 입력하세요..", False, "")
            TextBox3.Focus()
        ElseIf TextBox3.Text <> TextBox2.Text Then
            ShowMsgBox("나의 예문관리", "비밀번호가 다릅니다. 똑같이 한번 더 입력하세요.", False, "")
            TextBox3.Focus()
        Else

            sqlcmd.Close()

            ' This counts rows for this member number whose stored hash equals MySQL password() of
            ' the entered current password.
            sql = "Select Count(*) as Cnt from g5_member_Lanlenix where  mb_password=password('" & MySqlHelper.EscapeString(TextBox1.Text) & "') and mb_no='" & 알리미로그인서버아이디 & "'"
            ' If the read fails, cnt1 stays 0, so a failed query is reported as a wrong current
            ' password.
            If sqlcmd.ExecuteReadTarget(sql, sqlLoginUrl) Then
                While (sqlcmd.ReadNext())
                    ' If the count row holds 1, cnt1 becomes 1 and the check below passes.
                    cnt1 = CInt(sqlcmd.Read(0))
                End While
            End If

            If cnt1 < 1 Then
                ShowMsgBox("나의 예문관리", "현재 비밀번호가 틀렸습니다.", False, "")
                Exit Sub
            End If

            sqlcmd.Close()

            sql = "update g5_member_Lanlenix set mb_password=password('" & MySqlHelper.EscapeString(TextBox2.Text) & "') where  mb_no='" & 알리미로그인서버아이디 & "'"

            If sqlcmd.ExecuteTarget(sql, sqlLoginUrl) = True Then
                ShowMsgBox("나의 예문관리", "비밀번호를 변경했습니다.", False, "")
                ' The saved-password registry value is cleared only after the update succeeds;
                ' after a failure it is left as it was.
                Call WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_PWD_Lanlenix", "")
                Me.Close()
            Else
                ShowMsgBox("나의 예문관리", "비밀번호 변경에 실패했습니다.", False, "")
            End If

        End If
    End Sub

    ''' <summary>
    ''' This can be called from outside the form to empty the sub-ID box and open its tab, TabPage2.
    ''' </summary>
    Public Sub ResetFormMbid()
        TextBox4.Text = ""
        Me.TabControl1.SelectedTab = Me.TabPage2
    End Sub

    Private Sub Form_MyInfo_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Pre-fills the sub-ID box from the LoginID registry value, or with an empty string if it
        ' is absent.
        Dim dummyId As String = CStr(ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginID", ""))
        TextBox4.Text = dummyId
    End Sub

    ''' <summary>
    ''' This sets a new sub-ID. The other updates run only if the update on the user's own row
    ''' succeeds, and their results are not checked.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim sqlcmd As New Class_Data_Safe
        If TextBox4.Text = "" Then
            ShowMsgBox("나의 예문관리", "서브아이디를 입력해 주세요.", False, "")
            TextBox4.Focus()
            Exit Sub
        End If

        ' This one name is refused before anything is written.
        If TextBox4.Text = "투게더관리자" Then
            ShowMsgBox("나의 예문관리", "투게더관리자로는 설정할 수 없습니다.", False, "")
            Exit Sub
        End If


        sqlcmd.Close()
        sql = "update g5_member_Lanlenix set together_id='" & MySqlHelper.EscapeString(TextBox4.Text) & "' where  mb_no='" & 알리미로그인서버아이디 & "'"

        If sqlcmd.ExecuteTarget(sql, sqlLoginUrl) = True Then
            ' The first update matches the row by mb_no, but this one matches by mb_id.
            sql = "update g5_member_Lanlenix set mb_id2='" & MySqlHelper.EscapeString(TextBox4.Text) & "' where mb_id='" & 알리미로그인아이디 & "'"
            sqlcmd.ExecuteTarget(sql, sqlLoginUrl)

            sqlcmd.Close()
            sqlcmd.Close()
            ' This keeps the sub-ID unique within one area and school. For example, if the user
            ' sets "kim", every other row in the same area and school that holds "kim" gets
            ' together_id emptied, and the next update sets its mb_id2 to '미설정'.
            sql = "update g5_member_Lanlenix set together_id='' where together_id='" & MySqlHelper.EscapeString(TextBox4.Text) & "' and mb_no <> '" & 알리미로그인서버아이디 & "' and area='" & 시도명 & "' and school_name='" & 학교명 & "'"
            sqlcmd.ExecuteTarget(sql, sqlLoginUrl)

            sql = "update g5_member_Lanlenix set mb_id2='미설정' where mb_id2='" & MySqlHelper.EscapeString(TextBox4.Text) & "' and mb_id <> '" & 알리미로그인아이디 & "' and mb_addr1='" & 시도명 & "' and school_name='" & 학교명 & "'"
            sqlcmd.ExecuteTarget(sql, sqlLoginUrl)

            sqlcmd.Close()
            sqlcmd.Close()


            sql = "insert into member_change_hist set req_member='" & 알리미로그인서버아이디 & "', change_info='" & MySqlHelper.EscapeString(TextBox4.Text) & "로 변경함'"
            sqlcmd.ExecuteTarget(sql, sqlLoginUrl)

            ShowMsgBox("나의 예문관리", "서브아이디를 변경했습니다. 다시 로그인 해 주세요.", False, "")
            ' The registry is written after the database changes, so the next time the form loads
            ' it shows the new sub-ID.
            Call WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginID", TextBox4.Text)
            ' ExitThread ends this thread's message loop, which closes its forms, so the user must
            ' log in again as the message says.
            System.Windows.Forms.Application.ExitThread()
        Else
            ShowMsgBox("나의 예문관리", "서브아이디 변경에 실패했습니다.", False, "")
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

    Private Sub PictureBox_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.MouseMove
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' While the left button is held over the title picture, the window is dragged by its
            ' handle.
            Call ControlDrag(CInt(Me.Handle))
        End If
    End Sub
End Class
