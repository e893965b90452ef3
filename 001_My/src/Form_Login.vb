Imports System.Net
Imports System.Security.Cryptography

Public Class Form_Login
    Public AutoCloseFlag As Boolean = True


    ''' <summary>
    ''' Runs on every close, including the Me.Close() in the update path, so the form disposes
    ''' itself here after ReduceMemory; later code checks IsDisposed for this reason.
    ''' </summary>
    Private Sub MiniMessageBox_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        ReduceMemory()
        Me.Dispose()
    End Sub


    Private Sub MiniMessageBox_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.Enter) Then
        ElseIf (e.KeyCode = Keys.Escape) Then
        End If
    End Sub
    ''' <summary>
    ''' Sets up the form before it is shown: fixes the scaling mode, works out 적용년도, reads saved
    ''' values from the registry, and fills the region, school, ID and password controls.
    ''' </summary>
    Private Sub MiniMessageBox_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.AutoScaleMode = AutoScaleMode.Dpi
        Call SetProcessDpiAwareness(PROCESS_DPI_AWARENESS.Process_DPI_Unaware)

        ' Compares two-digit month strings, so "01" and "02" sort before "03". January or February
        ' sets 적용년도 to the previous year, and March onwards uses the current year.
        If Format(Now, "MM") < "03" Then
            적용년도 = Val(Format(Now, "yyyy")) - 1
        Else
            적용년도 = Val(Format(Now, "yyyy"))
        End If


        Dim wc As WebClient = New WebClient()
        Dim data = wc.DownloadString(서버("http://download.example/together/ver_al.txt"))
        Label4.Text = "Ver." + Myver


        시도명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "시도명", "경기")
        학교명 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "학교명", "투게더초등학교")
        내아이디 = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "이지에듀아이디", "")

        My.Computer.Audio.Play(Resource_Messenger.효과음_알림, AudioPlayMode.Background)

        If 시도명 <> "" Then
            ' Both SelectedText and Text are set from the saved values. The boxes are then
            ' disabled, so region and school cannot be changed on this form; LinkLabel1 still
            ' reads them for its lookup.
            ComboBox1.SelectedText = 시도명
        End If
        If 학교명 <> "" Then
            ComboBox2.SelectedText = 학교명
        End If

        ComboBox1.Text = 시도명
        ComboBox2.Text = 학교명
        ComboBox1.Enabled = False
        ComboBox2.Enabled = False

        Dim My_ID As String = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_ID_Lanlenix", "")
        ' The stored password goes through UnprotectPwd. A blank value, or one that cannot be
        ' unprotected, comes back as "" and leaves TextBox4 empty.
        Dim My_PWD As String = UnprotectPwd(ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_PWD_Lanlenix", ""))

        ' CheckBox1 only shows whether an ID was saved. Setting Checked here raises
        ' CheckedChanged, not Click, so CheckBox1_CLICK does not rewrite the registry during Load.
        If My_ID <> "" Then
            TextBox5.Text = My_ID
            CheckBox1.Checked = True
        Else
            CheckBox1.Checked = False
        End If
        If My_PWD <> "" Then
            TextBox4.Text = My_PWD
        End If

        Call Me.TextBox5.Focus()
    End Sub

    ''' <summary>
    ''' Doubles backslashes, then single quotes, so the value fits inside a single-quoted SQL
    ''' literal. For example, O'Ne\il becomes O''Ne\\il.
    ''' </summary>
    Private Function SqlText(ByVal value As String) As String
        Return Replace(Replace(value, "\", "\\"), "'", "''")
    End Function

    ' 저장하는 비밀번호는 현재 사용자 키(DPAPI)로 보호해 Base64로 둡니다.
    Private Function ProtectPwd(ByVal value As String) As String
        Return Convert.ToBase64String(ProtectedData.Protect(System.Text.Encoding.UTF8.GetBytes(value), Nothing, DataProtectionScope.CurrentUser))
    End Function

    ' 풀리지 않는 값(예전의 평문 등)은 빈 값으로 읽습니다.
    Private Function UnprotectPwd(ByVal value As String) As String
        ' Any exception from the Base64 decode or from Unprotect gives "". One example is a value
        ' that was protected under a different Windows user.
        Try
            Return System.Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(Convert.FromBase64String(value), Nothing, DataProtectionScope.CurrentUser))
        Catch
            Return ""
        End Try
    End Function


    ''' <summary>
    ''' Logs in. It checks the inputs, checks that the ID exists, checks the password, then reads
    ''' the certification stamp and member number. If the account is certified, it stamps the login
    ''' time, saves the settings and opens Form_1Start. Form_Login_Shown also calls it with Nothing
    ''' arguments, which are never used here.
    ''' </summary>
    Private Sub Button47_Click(sender As Object, e As EventArgs) Handles Button47.Click
        Dim comp As Class_Data_Safe = New Class_Data_Safe()
        Dim ReadResult As String = ""
        Dim ReadFileName As String = ""
        Dim mb_no As String = ""

        If TextBox5.Text = "" Then
            ShowMsgBox("나의 예문관리", "아이디를 입력하세요.", False, "")
            TextBox5.Focus()
            Exit Sub
        End If

        내메일 = TextBox5.Text
        Dim result As Boolean

        result = System.Text.RegularExpressions.Regex.IsMatch(TextBox5.Text,
            "[a-zA-Z0-9!#$%&amp;'*+/=?^_`{|}~-]+(?:\.[a-zA-Z0-9!#$%&amp;'*+/=?^_`{|}~-]+)*@(?:[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?\.)+[a-zA-Z0-9](?:[a-zA-Z0-9-]*[a-zA-Z0-9])?")

        If result = False Then
            ShowMsgBox("나의 예문관리", "아이디 형식은 이메일 주소입니다.", False, "")
            TextBox5.Focus()
            Exit Sub
        End If

        If TextBox4.Text = "" Then
            ShowMsgBox("나의 예문관리", "비밀번호를 입력하세요.", False, "")
            TextBox4.Focus()
            Exit Sub
        End If

        Dim area As String = Replace(ComboBox1.Text, " ", "")
        Dim school_name As String = Replace(ComboBox2.Text, " ", "")
        Dim mb_email As String = ""
        Dim mb_email_certify As String = ""

        ' The ID and the password are checked with two separate count queries so the user gets a
        ' different message for each failure. The password is compared on the server through the
        ' database's password() function.
        sql = "select count(*) from g5_member_Lanlenix where mb_id = '" + SqlText(TextBox5.Text) + "'"
        Dim dbResult As Integer
        dbResult = comp.ExecuteTargetCount(sql, sqlLoginUrl)
        If dbResult = 0 Then
            ShowMsgBox("나의 예문관리", "입력하신 아이디가 존재하지 않습니다. 나의 예문관리용 아이디를 생성해 주세요..", False, "")
            Exit Sub
        End If

        sql = "select count(*) from g5_member_Lanlenix where mb_id = '" + SqlText(TextBox5.Text) + "' and mb_password = password('" + SqlText(TextBox4.Text) + "')"
        dbResult = comp.ExecuteTargetCount(sql, sqlLoginUrl)
        If dbResult = 0 Then
            ShowMsgBox("나의 예문관리", "입력하신 비번호가 올바르지 않습니다. 확인해주세요.", False, "")
            Exit Sub
        End If

        sql = "select mb_email_certify, mb_no from g5_member_Lanlenix where mb_id = '" + SqlText(TextBox5.Text) + "' and mb_password = password('" + SqlText(TextBox4.Text) + "')"
        comp.Close()
        If comp.ExecuteReadTarget(sql, sqlLoginUrl) Then
            ' If several rows match, the values from the last row are kept. If no rows match, both
            ' values stay "" and the certification check below stops the login.
            Do While comp.ReadNext()
                mb_email_certify = comp.Read(0)
                mb_no = comp.Read(1)
            Loop
        Else
            ShowMsgBox("나의 예문관리", "오류가 발생했습니다. 잠시 후에 다시 이용해 주세요.", False, "")
            Exit Sub
        End If

        ' A blank stamp or the all-zero datetime means the e-mail address has not been certified.
        If IsDBNull(mb_email_certify) Or mb_email_certify = "" Or mb_email_certify = "0000-00-00 00:00:00" Then
            ShowMsgBox("나의 예문관리", "이메일 인증 후 로그인 해 주세요.", False, "")
            Exit Sub
        End If


        알리미로그인여부 = True
        If 알리미로그인여부 = True Then
            알리미로그인서버아이디 = mb_no
            알리미로그인아이디 = TextBox5.Text
            알리미로그인서버비밀번호 = TextBox4.Text


            ' mb_no comes from the query above. If the update fails, only a message is shown and
            ' the login steps still continue.
            sql = "update g5_member_Lanlenix set mb_today_login=NOW() where mb_no = '" + mb_no + "'"
            comp.Close()
            Dim valid = comp.ExecuteTarget(sql, sqlLoginUrl)
            If valid Then
            Else
                ShowMsgBox("나의 예문관리", "로그인 실패.", False, "")
            End If

            ' Writes the date 30 days from now as yyyyMMdd.
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "My_Text_Login", Format(Now.AddDays(30), "yyyyMMdd"))

            ' The ID is saved whether or not the box is checked. The password is stored in
            ' protected form only when CheckBox1 is checked; otherwise it is cleared.
            If CheckBox1.Checked = True Then
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_ID_Lanlenix", TextBox5.Text)
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_PWD_Lanlenix", ProtectPwd(TextBox4.Text))
            Else
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_ID_Lanlenix", TextBox5.Text)
                WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_PWD_Lanlenix", "")
            End If
            ' The two values are joined with no separator.
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "내메일과아이디", TextBox5.Text + 내아이디)
            내메일 = TextBox5.Text


            Form_1Start.Show()
            ' The form is hidden rather than closed, because closing it would run FormClosing and
            ' dispose it.
            Me.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Passes the typed ID on through 내메일 before switching forms. Button1_Click does the same
    ''' before opening Form_FindId.
    ''' </summary>
    Private Sub Button48_Click(sender As Object, e As EventArgs) Handles Button48.Click
        내메일 = TextBox5.Text
        Me.Visible = False
        Form_Registry.Show()
    End Sub

    ''' <summary>
    ''' Resends the certification e-mail. The member is looked up by ID, region and school, with
    ''' spaces removed from all three. The mail is sent only if the account exists and has not yet
    ''' been certified.
    ''' </summary>
    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked

        Dim comp As Class_Data_Safe = New Class_Data_Safe()
        Dim mb_no As String = ""

        If ComboBox1.Text = "" Then
            ShowMsgBox("나의 예문관리", "지역을 선택해 주세요.", False, "")
            Exit Sub
        End If
        If ComboBox2.Text = "" Then
            ShowMsgBox("나의 예문관리", "학교를 선택해 주세요.", False, "")
            Exit Sub
        End If
        If TextBox5.Text = "" Then
            ShowMsgBox("나의 예문관리", "아이디를 입력해 주세요.", False, "")
            TextBox5.Focus()
            Exit Sub
        End If

        Dim area As String = Replace(ComboBox1.Text, " ", "")
        Dim school_name As String = Replace(ComboBox2.Text, " ", "")
        Dim mb_id As String = Replace(TextBox5.Text, " ", "")
        Dim mb_email_certify As String = ""

        sql = "Select mb_id, mb_email_certify from g5_member_Lanlenix where mb_id='" + SqlText(mb_id) + "' and area='" + SqlText(area) + "' and school_name='" + SqlText(school_name) + "' limit 1"
        Dim rtn As String = ""
        If comp.ExecuteReadTarget(sql, sqlLoginUrl) Then
            Do While comp.ReadNext()
                ' The first column, mb_id, is stored in mb_no. That value is both the "found" test
                ' below and the member argument given to SendAuthEmail.
                mb_no = comp.Read(0)
                mb_email_certify = comp.Read(1)
            Loop
        End If

        If mb_no = "" Then
            ShowMsgBox("나의 예문관리", "지역/학교명/아이디에 해당하는 회원정보를 찾을 수 없습니다.", False, "")
            Exit Sub
        End If

        If IsDBNull(mb_email_certify) Or mb_email_certify = "" Or mb_email_certify = "0000-00-00 00:00:00" Then

        Else
            ShowMsgBox("나의 예문관리", "이메일 인증이 완료된 상태입니다. 로그인 해 주세요.", False, "")
            Exit Sub
        End If

        rtn = SendAuthEmail(sqlLoginUrl + "common.php", mb_no, area, school_name, mb_id)
        Dim reData() As String
        reData = Split(rtn, "@")

        ' The reply is split on "@", and on error the part after the first "@" is shown. For
        ' example, "Error@timeout" is shown as "[timeout]".
        If InStr(rtn, "Error") <> 0 Then
            ShowMsgBox("나의 예문관리", "인증메일 전송실패.[" & reData(1) & "]", False, "")
        Else
            ShowMsgBox("나의 예문관리", TextBox5.Text & "로 인증메일을 다시 전송했습니다. 인증 후 로그인 해 주세요.", False, "")
        End If

    End Sub

    Private Sub PictureBox_Close_Click(sender As Object, e As EventArgs)
        Application.Exit()
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        내메일 = TextBox5.Text
        Me.Visible = False
        Form_FindId.Show()
    End Sub

    Private Sub LinkLabel2_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel2.LinkClicked
        ShowMsgBox("나의 예문관리", "알림톡, 공유문서 저장소 등 다양한 개인 서비스를 위해 학년-반 기준이 아닌 개인 아이디(이메일주소)가 필요합니다." & vbCrLf &
                   "아이디 로그인하지 않으실 경우 전체 기능사용에 제한이 있을 수 있습니다.", False, "")

    End Sub

    Private Sub LinkLabel3_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel3.LinkClicked
        ' Using the program without logging in is offered only when today's yyyyMMdd contains one
        ' of the three fixed year-month strings. On any other day the user is only told to log in.
        If InStr(Format(Now, "yyyyMMdd"), "202210") <> 0 Or
           InStr(Format(Now, "yyyyMMdd"), "202211") <> 0 Or
           InStr(Format(Now, "yyyyMMdd"), "202212") <> 0 Then
            If ShowConfirmBox("나의 예문관리", "로그인 없이 사용은 12월까지만 지원하며 로그인 없이 사용하시면 전체 기능이용에 제한이 있습니다." + vbCrLf _
                   + "로그인 없이 사용할까요?", False) = True Then
                Form_1Start.Show()
            Else
                Exit Sub
            End If
        Else
            ShowMsgBox("나의 예문관리", "로그인 없이 사용은 12월까지만 지원합니다. 아이디 생성 후 로그인 해 주세요.", False, "")
        End If

    End Sub

    ''' <summary>
    ''' Writes to the registry on each user click. If the box is checked while the ID is empty, the
    ''' check is undone. Unchecking clears both the saved ID and the saved password.
    ''' </summary>
    Private Sub CheckBox1_CLICK(sender As Object, e As EventArgs) Handles CheckBox1.Click
        If CheckBox1.Checked = True Then
            If TextBox5.Text = "" Then
                ShowMsgBox("나의 예문관리", "아이디를 입력해 주세요.", False, "")
                TextBox5.Focus()
                CheckBox1.Checked = False
                Exit Sub
            End If
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_ID_Lanlenix", TextBox5.Text)
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_PWD_Lanlenix", ProtectPwd(TextBox4.Text))
        Else
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_ID_Lanlenix", "")
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_PWD_Lanlenix", "")
        End If
    End Sub

    Private Sub CloseButton_Click(sender As Object, e As EventArgs) Handles CloseButton.Click

        ' If Application.Exit throws, End stops the process instead.
        Try
            Application.Exit()
        Catch
            End
        End Try

    End Sub

    Private Sub PictureBox_Title_MouseMove(sender As Object, e As MouseEventArgs) Handles PictureBox_Title.MouseMove
        ' Holding the left button on the title picture, or on Panel6 below, lets the user drag the
        ' window through ControlDrag.
        If e.Button = MouseButtons.Left Then
            Call ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub Panel6_MouseMove(sender As Object, e As MouseEventArgs) Handles Panel6.MouseMove
        If e.Button = MouseButtons.Left Then
            Call ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub PictureBox1_MouseMove(sender As Object, e As MouseEventArgs)
        If e.Button = MouseButtons.Left Then
            Call ControlDrag(Me.Handle)
        End If
    End Sub

    Private Sub Label3_Click(sender As Object, e As EventArgs) Handles Label3.Click
        ' Switches TextBox4 between masked and plain text.
        If TextBox4.PasswordChar = "*" Then
            TextBox4.PasswordChar = ""
        Else
            TextBox4.PasswordChar = "*"
        End If
    End Sub

    ''' <summary>
    ''' Updates the program. After the user confirms, it downloads three text files. If the third
    ''' file does not begin with "no", its text is shown in Form_inform. The form is then closed,
    ''' TogetherUpdater_Al.exe is started, and End ends this process.
    ''' </summary>
    Private Sub LinkLabel4_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel4.LinkClicked
        Me.Visible = False
        If (ShowQuestionBox("quarivio 투게더", "나의 예문관리가 최신버전으로 업데이트 됩니다.", False) = False) Then
            Me.Visible = True
            Exit Sub
        End If

        Dim wc As WebClient = New WebClient()
        Dim dataver = ""
        Dim datainfom = ""
        Dim datainfomdn = ""

        Try
            dataver = wc.DownloadString(서버("http://download.example/together/ver_al.txt"))
            datainfom = wc.DownloadString(서버("http://download.example/together/inform_al.txt"))
            datainfomdn = wc.DownloadString(서버("http://download.example/together/informdn_al.txt"))

            '안내문이 있습니다.
            If Mid(datainfomdn, 1, 2) <> "no" Then
                Me.Visible = False
                Form_inform.안내 = datainfomdn
                Form_inform.ShowDialog(Me)
            End If

            ' Close runs FormClosing, which disposes the form. The Catch below therefore checks
            ' IsDisposed before showing the form again.
            Me.Close()

            System.Windows.Forms.Application.DoEvents()
            Process.Start(System.Windows.Forms.Application.StartupPath & ".\TogetherUpdater_Al.exe")
            System.Windows.Forms.Application.DoEvents()
            End
        Catch
            ' Any exception, for example a failed download, brings the form back, unless it was
            ' already disposed.
            If Not Me.IsDisposed Then Me.Visible = True
        End Try

    End Sub

    Private Sub CheckBox3_CheckedChanged(sender As Object, e As EventArgs) Handles CheckBox3.CheckedChanged
        ' Saves the auto-login choice on every change. This includes the change made when
        ' Form_Login_Shown checks the box itself.
        If CheckBox3.Checked = True Then
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_AutoLogin_Lanlenix", True)
        Else
            WriteRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_AutoLogin_Lanlenix", False)
        End If
    End Sub

    ''' <summary>
    ''' Runs after Load has filled the ID and password boxes, so auto-login uses the saved values.
    ''' If a value is missing, Button47_Click stops at the same prompt a manual click would get.
    ''' </summary>
    Private Sub Form_Login_Shown(sender As Object, e As EventArgs) Handles Me.Shown
        Dim autologin As Boolean = ReadRegKey("Software\LanlenixInfo\LanlenixTogether", "SAVE_TA_AutoLogin_Lanlenix", True)

        If autologin = True Then
            CheckBox3.Checked = True
            Button47_Click(Nothing, Nothing)
        End If
    End Sub
End Class
