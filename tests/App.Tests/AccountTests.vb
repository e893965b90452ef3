' Form_Registry (new ID and its verification mail), Form_FindId (password-reset mail) and Form_MyInfo (password change).
<Collection("app")>
Public Class AccountTests

    ''' <summary>
    ''' Fills only the ID, password and confirmation boxes of a new Form_Registry and presses its
    ''' register button, leaving the name and sub-ID boxes as the form sets them. The form is
    ''' returned still open, and any dialog it raises is caught by the Dialogs instance the caller
    ''' has open.
    ''' </summary>
    Private Function Registration(id As String, password As String, again As String) As Form_Registry
        Dim f As New Form_Registry()
        f.Show()
        ' Pump lets the form's queued load and show messages run for 300 ms before the boxes are
        ' filled, so the typed values are set after whatever the form does on loading.
        Pump()
        Find(Of TextBox)(f, "TextBox5").Text = id
        Find(Of TextBox)(f, "TextBox4").Text = password
        Find(Of TextBox)(f, "TextBox1").Text = again
        Click(Find(Of Button)(f, "Button48"))
        Return f
    End Function

    <Fact>
    Public Sub Register_InsertsTheMember_AndItsMailLinkVerifiesIt()
        ' Ten random hex characters make the ID unique on every run, so it is never refused as an
        ' existing ID. It has the form of an email address, which the login checks for.
        Dim id = "new" & Guid.NewGuid().ToString("N").Substring(0, 10) & "@test.example"
        Try
            Using d As New Dialogs
                Registration(id, "password1", "password1")
                Assert.StartsWith("아이디 등록 성공", d.Last)
                ' A new member starts unverified: the test expects mb_email_certify to read back
                ' as the zero datetime, which the connection's Allow Zero DateTime setting lets
                ' through. The password must also match MySQL's password() hash of the typed text.
                Assert.Equal("0000-00-00 00:00:00", Db.Scalar("select date_format(mb_email_certify, '%Y-%m-%d %T') from g5_member_Lanlenix where mb_id = @p0 and mb_password = password('password1') and area = '경기'", id))
                Assert.Equal("1", Db.Scalar("select count(*) from member_change_hist where req_member = @p0", id))
                ' FollowLink opens the link in the newest mail sent to this ID, and the returned
                ' page must confirm verification. After that, the certify date is no longer zero.
                Assert.Contains("이메일 인증이 끝났습니다", Outbox.FollowLink(id))
                Assert.NotEqual("0000-00-00 00:00:00", Db.Scalar("select date_format(mb_email_certify, '%Y-%m-%d %T') from g5_member_Lanlenix where mb_id = @p0", id))
                Assert.NotNull(Open(Of Form_Login)())
            End Using
        Finally
            ' Drop runs even when an assertion fails. It deletes the member, its history rows, its
            ' sentences and its mails, so a failed run leaves nothing that a later run could
            ' collide with.
            Db.Drop(id)
        End Try
    End Sub

    <Fact>
    Public Sub Register_StoresThePasswordAndTheNameAsTyped()
        Dim id = "new" & Guid.NewGuid().ToString("N").Substring(0, 10) & "@test.example"
        Try
            Using d As New Dialogs
                Dim f As New Form_Registry()
                f.Show()
                Pump()
                ' Unlike Registration, this test fills the name and sub-ID too. The sub-ID carries
                ' the run suffix so it differs between runs.
                Find(Of TextBox)(f, "TextBox2").Text = "홍길동"
                Find(Of TextBox)(f, "TextBox3").Text = "sub" & Session.Run
                Find(Of TextBox)(f, "TextBox5").Text = id
                ' The password contains &, + and %. A row that matches password() of the exact
                ' same text proves these characters reached the database unchanged.
                Find(Of TextBox)(f, "TextBox4").Text = "pa&ss+wo%rd1"
                Find(Of TextBox)(f, "TextBox1").Text = "pa&ss+wo%rd1"
                Click(Find(Of Button)(f, "Button48"))
                Assert.StartsWith("아이디 등록 성공", d.Last)
                Assert.Equal("1", Db.Scalar("select count(*) from g5_member_Lanlenix where mb_id = @p0 and mb_password = password(@p1)", id, "pa&ss+wo%rd1"))
                ' The history row holds the typed name followed by a fixed suffix.
                Assert.Equal("홍길동로 가입함", Db.Scalar("select change_info from member_change_hist where req_member = @p0", id))
            End Using
        Finally
            Db.Drop(id)
        End Try
    End Sub

    <Fact>
    Public Sub Register_AnIdThatExists_IsRefused()
        ' WithMember supplies an existing verified member, so registering the same ID must be
        ' refused. A count of one shows no second row was inserted.
        WithMember(Sub(id, d)
            Registration(id, "password1", "password1")
            Assert.Equal(id & "은 이미 가입된 아이디입니다. 로그인을 이용해 주세요.", d.Last)
            Assert.Equal("1", Db.Scalar("select count(*) from g5_member_Lanlenix where mb_id = @p0", id))
        End Sub)
    End Sub

    <Fact>
    Public Sub Register_PasswordsMustMatchAndHaveEightCharacters()
        Dim id = "new" & Guid.NewGuid().ToString("N").Substring(0, 10) & "@test.example"
        Using d As New Dialogs
            ' Two refused attempts share one Dialogs: a mismatch, then matching five-character
            ' passwords. Seen keeps both messages in that order, and no row is inserted for the
            ' ID.
            Registration(id, "password1", "password2")
            Registration(id, "short", "short")
            Assert.Equal({"비밀번호 일치하지 않습니다. 다시 입력해 주세요.", "비밀번호는 8자리 이상 입니다. 감사합니다."}, d.Seen)
            Assert.Equal("0", Db.Scalar("select count(*) from g5_member_Lanlenix where mb_id = @p0", id))
        End Using
    End Sub

    <Fact>
    Public Sub FindPassword_SendsTheResetMail_WhoseLinkSetsANewPassword()
        WithMember(Sub(id, d)
            Dim f As New Form_FindId()
            f.Show()
            Pump()
            Find(Of TextBox)(f, "TextBox1").Text = id
            ' Button48 on Form_FindId sends a password-reset mail to the typed ID.
            Click(Find(Of Button)(f, "Button48"))
            Assert.Equal(id & "로 비밀번호 변경 메일을 전송했습니다. 메일을 확인해 주세요.", d.Last)
            ' The page behind the reset link shows the new password. The regex takes the word
            ' characters after its label, and that password's hash must then be stored, which
            ' proves the link set it.
            Dim pwd = Text.RegularExpressions.Regex.Match(Outbox.FollowLink(id), "새 비밀번호: (\w+)").Groups(1).Value
            Assert.Equal("1", Db.Scalar("select count(*) from g5_member_Lanlenix where mb_id = @p0 and mb_password = password(@p1)", id, pwd))
        End Sub)
    End Sub

    <Fact>
    Public Sub FindPassword_UnknownId_IsNotFound()
        ' Session.Run gives an ID that no member has, so the outbox must hold no mail for it.
        Dim id = "nobody" & Session.Run & "@test.example"
        Using d As New Dialogs
            Dim f As New Form_FindId()
            f.Show()
            Pump()
            Find(Of TextBox)(f, "TextBox1").Text = id
            Click(Find(Of Button)(f, "Button48"))
            Assert.Equal("입력하신 아이디 (" & id & " )를 찾을 수 없습니다.", d.Last)
            Assert.Empty(Outbox.Mails(id))
        End Using
    End Sub

    <Fact>
    Public Sub MyInfo_OpensFromTheMainForm_AndChangesThePassword()
        WithMember(Sub(id, d)
            Dim l = Login(id, "password1")
            ' Checking CheckBox1 before logging in makes the program save the ID and password in
            ' the registry, as LoginTests checks. The password change must then empty the saved
            ' password.
            Find(Of CheckBox)(l, "CheckBox1").Checked = True
            Click(Find(Of Button)(l, "Button47"))
            ' Clicking the MYINFO panel on the main form opens Form_MyInfo.
            Click(Find(Of Panel)(Open(Of Form_1Start)(), "MYINFO"))
            Dim f = Open(Of Form_MyInfo)()
            ' The first attempt has a wrong current password and matching new ones, and it is
            ' refused. Only the current password is then corrected and the same button pressed
            ' again.
            Find(Of TextBox)(f, "TextBox1").Text = "wrong-password"
            Find(Of TextBox)(f, "TextBox2").Text = "password2"
            Find(Of TextBox)(f, "TextBox3").Text = "password2"
            Click(Find(Of Button)(f, "Button48"))
            Assert.Equal("현재 비밀번호가 틀렸습니다.", d.Last)
            Find(Of TextBox)(f, "TextBox1").Text = "password1"
            Click(Find(Of Button)(f, "Button48"))
            Assert.Equal("비밀번호를 변경했습니다.", d.Last)
            Assert.Equal("1", Db.Scalar("select count(*) from g5_member_Lanlenix where mb_id = @p0 and mb_password = password('password2')", id))
            Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(Session.Key)
                Assert.Equal("", k.GetValue("SAVE_TA_PWD_Lanlenix"))
            End Using
            ' 서브아이디 변경은 회원의 mb_id2에 들어간다
            Click(Find(Of Panel)(Open(Of Form_1Start)(), "MYINFO"))
            ' The sub-ID is eight hex characters taken from the member's ID after its leading
            ' letter, so it differs for every member. Button1 saves it into mb_id2.
            f = Open(Of Form_MyInfo)()
            Find(Of TextBox)(f, "TextBox4").Text = "sub" & id.Substring(1, 8)
            Click(Find(Of Button)(f, "Button1"))
            Assert.Equal("서브아이디를 변경했습니다. 다시 로그인 해 주세요.", d.Last)
            Assert.Equal("sub" & id.Substring(1, 8), Db.Scalar("select mb_id2 from g5_member_Lanlenix where mb_id = @p0", id))
        End Sub)
    End Sub
End Class
