''' <summary>
''' Sign-up window for a new member account. On load it fills the region and school from stored
''' registry values and locks them. The register button validates the e-mail and password fields,
''' checks the member table for an existing ID, inserts the member row, reads back its number,
''' writes a history row and requests a verification mail. Each validation or duplicate exit
''' re-enables the register button it disabled at the start. The cancel, close and success paths
''' show the login form before closing this one, and closing runs memory reduction and then disposes
''' the form.
''' </summary>
Public Class Form_Registry

    Public AutoCloseFlag As Boolean = True

    Private Sub Form_Registry_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ReduceMemory()
        Me.Dispose()
    End Sub

    Private Sub Form_Registry_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Enter Then
        ElseIf e.KeyCode = Keys.Escape Then
        End If
    End Sub

    ''' <summary>
    ''' Each registry read supplies a default, so a machine with no stored values still gets a
    ''' region, a school and an empty ID.
    ''' </summary>
    Private Sub Form_Registry_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        시도명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "시도명", "경기")
        학교명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "학교명", "투게더초등학교")

        내아이디 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "LoginID", "")

        ' Falls back to a second value name only when LoginID is missing or empty.
        If 내아이디 = "" Then 내아이디 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀아이디", "")
        Label_Title.Parent = PictureBox_Title
        ComboBox1.Text = 시도명
        ComboBox2.Text = 학교명
        ' Both combo boxes are locked, so registration always uses the region and school loaded
        ' here.
        ComboBox1.Enabled = False
        ComboBox2.Enabled = False
        ' The ID box is filled from 내메일, not from the 내아이디 value read above.
        TextBox5.Text = 내메일
        TextBox5.Focus()
    End Sub

    ''' <summary>
    ''' Backslashes are doubled before quotes are escaped, so the backslash added in front of a
    ''' quote is not doubled again. For example, O'Neil\ becomes O\'Neil\\, and Nothing becomes an
    ''' empty string.
    ''' </summary>
    Private Shared Function EscapeSql(ByVal value As String) As String
        If value Is Nothing Then Return ""
        Return value.Replace("\", "\\").Replace("'", "\'")
    End Function

    Private Sub Button48_Click(sender As Object, e As EventArgs) Handles Button48.Click
        ' Disabled so that a second click cannot start another registration while the checks and
        ' database calls run.
        Button48.Enabled = False
        Dim dbClass As New Class_Data_Safe

        If ComboBox1.Text = "" Then
            ShowMsgBox("나의 예문관리", "지역을 선택해 주세요.", False, "")
            Button48.Enabled = True
            Exit Sub
        End If

        If ComboBox2.Text = "" Then
            ShowMsgBox("나의 예문관리", "학교를 선택해 주세요.", False, "")
            Button48.Enabled = True
            Exit Sub
        End If

        If TextBox5.Text = "" Then
            ShowMsgBox("나의예문관리", "아이디(E-Mail)를 입력해 주세요.", False, "")
            Button48.Enabled = True
            TextBox5.Focus()
            Exit Sub
        End If

        Dim bRet As Boolean = System.Text.RegularExpressions.Regex.IsMatch(Replace(TextBox5.Text, " ", ""), "^[a-zA-Z0-9!#$%&amp;'*+/=?^_`{|}~-]+(?:\.[a-zA-Z0-9!#$%&amp;'*+/=?^_`{|}~-]+)*@(?:[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?\.)+[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?$")
        If bRet = False Then
            ShowMsgBox("나의예문관리", "아이디는 사용하시는 이메일주소를 입력해 주세요.", False, "")
            TextBox5.Focus()
            Button48.Enabled = True
            Exit Sub
        End If

        If TextBox4.Text = "" Then
            ShowMsgBox("나의예문관리", "비밀번호를 입력해 주세요.", False, "")
            TextBox4.Focus()
            Button48.Enabled = True
            Exit Sub
        End If

        If TextBox1.Text = "" Then
            ShowMsgBox("나의예문관리", "비밀번호를 한번 더 입력해 주세요.", False, "")
            TextBox1.Focus()
            Button48.Enabled = True
            Exit Sub
        End If

        ' Equality is checked before length, so the length rule below applies to the confirmed
        ' password.
        If TextBox1.Text <> TextBox4.Text Then
            ShowMsgBox("나의예문관리", "비밀번호 일치하지 않습니다. 다시 입력해 주세요.", False, "")
            TextBox1.Focus()
            Button48.Enabled = True
            Exit Sub
        End If

        ' Len counts characters, so "abcd1234" (8) passes and "abc1234" (7) is rejected.
        If Len(TextBox1.Text) < 8 Then
            ShowMsgBox("나의예문관리", "비밀번호는 8자리 이상 입니다. 감사합니다.", False, "")
            TextBox1.Focus()
            Button48.Enabled = True
            Exit Sub
        End If
        ' These locals shadow the shared values set in Load. Spaces are stripped, so "투게더 초등학교" is
        ' stored as "투게더초등학교".
        Dim 시도명 As String = Replace(ComboBox1.Text, " ", "")
        Dim 학교이름 As String = Replace(ComboBox2.Text, " ", "")
        Dim 내아이디 As String = Replace(TextBox5.Text, " ", "")
        Dim 나의이름 As String = Replace(TextBox2.Text, " ", "")

        Dim vArray(2) As String
        If UBound(Split(ComboBox2.Text, " ")) > 0 Then
            vArray = Split(ComboBox2.Text, " ")
        Else
            If InStr(ComboBox2.Text, "초등학교") > 0 Then
                vArray(0) = Replace(ComboBox2.Text, "초등학교", "")
                vArray(1) = "초등학교"
            ElseIf InStr(ComboBox2.Text, "중학교") > 0 Then
                vArray(0) = Replace(ComboBox2.Text, "중학교", "")
                vArray(1) = "중학교"
            ElseIf InStr(ComboBox2.Text, "유치원") > 0 Then
                vArray(0) = Replace(ComboBox2.Text, "유치원", "")
                vArray(1) = "유치원"
            ElseIf InStr(ComboBox2.Text, "고등학교") > 0 Then
                vArray(0) = Replace(ComboBox2.Text, "고등학교", "")
                vArray(1) = "고등학교"
            ElseIf InStr(ComboBox2.Text, "학교") > 0 Then
                vArray(0) = Replace(ComboBox2.Text, "학교", "")
                vArray(1) = "학교"
            End If
        End If
        ' Any positive count means the ID is already taken, and registration stops.
        sql = "select count(*) from g5_member_Lanlenix where mb_id = '" & EscapeSql(내아이디) & "' limit 1"
        Dim lngDataCnt As Integer = dbClass.ExecuteTargetCount(sql, sqlLoginUrl)
        If lngDataCnt > 0 Then
            ShowMsgBox("나의예문관리", 내아이디 & "은 이미 가입된 아이디입니다. 로그인을 이용해 주세요.", False, "")
            Button48.Enabled = True
            Exit Sub
        End If
        Dim mb_no As String = ""
        Dim 링크ID As String = ""
        Dim 링크Server As String = ""
        Dim bExist As Boolean = False
        dbClass.Close()

        Dim sqlText As String = ""
        Dim RetString1 As String = ""
        Dim RetString2 As String = ""

        dbClass.Close()

        ' The password is hashed by the database's password() function, and the two target fields
        ' are stored as empty strings. mb_name and mb_nick use the unstripped name box, while the
        ' history row below uses the space-free 나의이름.
        sqlText = "Insert Into g5_member_Lanlenix set mb_id='" & EscapeSql(내아이디) & "', mb_email='" & EscapeSql(내아이디) & "', mb_password=password('" & EscapeSql(TextBox1.Text) & "'), mb_name='" & EscapeSql(TextBox2.Text) & "', mb_nick='" & EscapeSql(TextBox2.Text) &
        "', area='" & EscapeSql(시도명) & "', school_name='" & EscapeSql(학교이름) & "', together_id='" & EscapeSql(TextBox3.Text) & "', target_mb_id='" & 링크ID & "', target_server='" & 링크Server & "', mb_level='2'"
        Dim bRetIns As Boolean = dbClass.ExecuteTarget(sqlText, sqlLoginUrl)
        If bRetIns = False Then
            ShowMsgBox("나의 예문관리", "오류가 발생했습니다.", False, "")
        Else
            ' The new row is found by matching the inserted values. mb_no takes column index 1 of
            ' the last row read and stays empty if no row matches.
            sqlText = "Select * from g5_member_Lanlenix where mb_id='" & EscapeSql(내아이디) & "' and mb_password=password('" & EscapeSql(TextBox1.Text) & "') and mb_name='" & EscapeSql(TextBox2.Text) & "' and area='" & EscapeSql(시도명) & "' and school_name='" & EscapeSql(학교이름) & "' and together_id='" & EscapeSql(TextBox3.Text) & "' limit 1"
            If dbClass.ExecuteReadTarget(sqlText, sqlLoginUrl) = True Then
                While dbClass.ReadNext
                    mb_no = dbClass.Read(1)
                End While
            End If
            dbClass.Close()
            ' Records the sign-up against the member number just read.
            sqlText = "insert into member_change_hist set req_member='" & EscapeSql(mb_no) & "', change_info='" & EscapeSql(나의이름) & "로 가입함'"
            dbClass.ExecuteTarget(sqlText, sqlLoginUrl)
            ' The verification request goes to common.php under the same base URL used for the
            ' database calls, with the member number, region, school and ID.
            Dim 인증메일 As String = SendAuthEmail(sqlLoginUrl & "/common.php", mb_no, 시도명, 학교이름, 내아이디)

            Dim mailParts() As String
            mailParts = Split(인증메일, "@")
            ' InStr returns a position, and any nonzero value counts as True. In that case the
            ' text after the first "@" is shown in brackets; for "Error@timeout" the message ends
            ' with "[timeout]".
            If InStr(인증메일, "Error") Then
                ShowMsgBox("나의 예문관리", "아이디 등록 성공" & vbCrLf & 내아이디 & "로 인증메일을 전송했습니다." & vbCrLf & "인증 후 로그인 해 주세요." & "[" & mailParts(1) & "]", False, "")
            Else
                ShowMsgBox("나의 예문관리", "아이디 등록 성공" & vbCrLf & 내아이디 & "로 인증메일을 전송했습니다." & vbCrLf & "인증 후 로그인 해 주세요.", False, "")
            End If
            ' The login form is shown before this form closes, so the application keeps a visible
            ' window.
            Form_Login.Show()
            Me.Close()
        End If
        Button48.Enabled = True
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Form_Login.Show()
        Me.Close()
    End Sub

    Private Sub PictureBox_Close_Click(sender As Object, e As EventArgs) Handles PictureBox_Close.Click
        Form_Login.Show()
        Me.Close()
    End Sub

    Private Sub TextBox5_Leave(sender As Object, e As EventArgs) Handles TextBox5.Leave
        ' The pattern is not anchored, so any text that contains an address-shaped substring
        ' passes. A mismatch only shows a warning and does not keep focus in the box.
        Dim bRet As Boolean = System.Text.RegularExpressions.Regex.IsMatch(TextBox5.Text, "[a-zA-Z0-9!#$%&amp;'*+/=?^_`{|}~-]+(?:\.[a-zA-Z0-9!#$%&amp;'*+/=?^_`{|}~-]+)*@(?:[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?\.)+[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?")
        If bRet = False Then
            ShowMsgBox("나의 예문관리", "아이디는 사용하시는 이메일주소를 입력해 주세요.", False, "")
        End If
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Form_Login.Show()
        Me.Close()
    End Sub

    Private Sub PictureBox_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.MouseMove
        ' Dragging with the left button on the title picture moves the window through ControlDrag,
        ' using this form's handle.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ControlDrag(Me.Handle)
        End If
    End Sub

End Class
