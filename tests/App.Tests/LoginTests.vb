Imports System.Security.Cryptography
Imports Microsoft.Win32

' Form_Login: logging in against the stand-in server, and the checks the login rests on.
<Collection("app")>
Public Class LoginTests

    <Fact>
    Public Sub IdThatIsNoEmailAddress_ShowsTheFormatWarning()
        Using d As New Dialogs
            ' "teacher" is not an email address, so pressing login must stop at the format
            ' warning.
            Click(Find(Of Button)(Login("teacher", "password1"), "Button47"))
            Assert.Equal("아이디 형식은 이메일 주소입니다.", d.Last)
        End Using
    End Sub

    <Fact>
    Public Sub EmptyFields_AskForIdThenPassword()
        Using d As New Dialogs
            Dim f = Login("", "")
            ' The first press with both fields empty asks for the ID. Once the ID is typed, a
            ' second press asks for the password, and Seen holds the two messages in that order.
            Click(Find(Of Button)(f, "Button47"))
            Find(Of TextBox)(f, "TextBox5").Text = "someone@test.example"
            Click(Find(Of Button)(f, "Button47"))
            Assert.Equal({"아이디를 입력하세요.", "비밀번호를 입력하세요."}, d.Seen)
        End Using
    End Sub

    <Fact>
    Public Sub UnknownId_IsRefused()
        Using d As New Dialogs
            ' No member has an ID built from the run suffix, so the main form must stay closed.
            Click(Find(Of Button)(Login("nobody" & Session.Run & "@test.example", "password1"), "Button47"))
            Assert.StartsWith("입력하신 아이디가 존재하지 않습니다.", d.Last)
            Assert.Null(Open(Of Form_1Start)())
        End Using
    End Sub

    <Fact>
    Public Sub WrongPassword_IsRefused()
        WithMember(Sub(id, d)
            ' The member exists and is verified; only the password differs from the stored one.
            Click(Find(Of Button)(Login(id, "wrong-password"), "Button47"))
            Assert.Equal("입력하신 비번호가 올바르지 않습니다. 확인해주세요.", d.Last)
            Assert.Null(Open(Of Form_1Start)())
        End Sub)
    End Sub

    <Fact>
    Public Sub UnverifiedEmail_IsRefusedUntilTheResentMailIsFollowed()
        ' Passing False to WithMember creates the member without mb_email_certify, so the first
        ' login is refused.
        WithMember(Sub(id, d)
            Dim f = Login(id, "password1")
            Click(Find(Of Button)(f, "Button47"))
            Assert.Equal("이메일 인증 후 로그인 해 주세요.", d.Last)
            ' LinkLabel1 resends the verification mail. Following the link in the newest mail
            ' verifies the member, and the same form then logs in without retyping anything.
            Follow(Find(Of LinkLabel)(f, "LinkLabel1"))
            Assert.Equal(id & "로 인증메일을 다시 전송했습니다. 인증 후 로그인 해 주세요.", d.Last)
            Assert.Contains("이메일 인증이 끝났습니다", Outbox.FollowLink(id))
            Click(Find(Of Button)(f, "Button47"))
            Assert.NotNull(Open(Of Form_1Start)())
        End Sub, False)
    End Sub

    <Fact>
    Public Sub VerifiedLogin_OpensTheMainFormAndKeepsIdAndPassword()
        WithMember(Sub(id, d)
            Dim f = Login(id, "password1")
            ' With CheckBox1 checked, a successful login hides Form_Login rather than closing it
            ' and sets mb_today_login. It also puts the ID in Module_Main's Friend field, read
            ' here through Internal, and saves the ID and password in the registry key.
            Find(Of CheckBox)(f, "CheckBox1").Checked = True
            Click(Find(Of Button)(f, "Button47"))
            Assert.NotNull(Open(Of Form_1Start)())
            Assert.False(f.Visible)
            Assert.NotEqual("0000-00-00 00:00:00", Db.Scalar("select date_format(mb_today_login, '%Y-%m-%d %T') from g5_member_Lanlenix where mb_id = @p0", id))
            Assert.Equal(id, Internal(MainModule, "알리미로그인아이디"))
            Using k = Registry.CurrentUser.OpenSubKey(Session.Key)
                Assert.Equal(id, k.GetValue("SAVE_TA_ID_Lanlenix"))
                ' The saved password is Base64 text of DPAPI output for the current user, so the
                ' test unprotects it before comparing.
                Dim saved = Convert.FromBase64String(k.GetValue("SAVE_TA_PWD_Lanlenix"))
                Assert.Equal("password1", Text.Encoding.UTF8.GetString(ProtectedData.Unprotect(saved, Nothing, DataProtectionScope.CurrentUser)))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub AutoLogin_WithTheSavedIdAndPassword_OpensTheMainFormOnShown()
        Try
            WithMember(Sub(id, d)
                ' These are the three values Form_Login reads when shown. The password is
                ' protected the same way the program saves it.
                Using k = Registry.CurrentUser.CreateSubKey(Session.Key)
                    k.SetValue("SAVE_TA_ID_Lanlenix", id)
                    k.SetValue("SAVE_TA_PWD_Lanlenix", Convert.ToBase64String(ProtectedData.Protect(Text.Encoding.UTF8.GetBytes("password1"), Nothing, DataProtectionScope.CurrentUser)))
                    k.SetValue("SAVE_TA_AutoLogin_Lanlenix", "True")
                End Using
                Dim f As New Form_Login()
                f.Show()
                ' 1500 ms instead of the default 300 gives the automatic login on showing time to
                ' finish and open the main form.
                Pump(1500)
                Assert.Equal(id, Find(Of TextBox)(f, "TextBox5").Text)
                Assert.NotNull(Open(Of Form_1Start)())
            End Sub)
        Finally
            ' Turning auto-login off and emptying the saved values runs even if the test fails.
            ' Without this, every later test that opens Form_Login would log in automatically.
            Using k = Registry.CurrentUser.CreateSubKey(Session.Key)
                k.SetValue("SAVE_TA_AutoLogin_Lanlenix", "False")
                k.SetValue("SAVE_TA_ID_Lanlenix", "")
                k.SetValue("SAVE_TA_PWD_Lanlenix", "")
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub ManualUpdate_WhoseDownloadFails_ShowsTheLoginFormAgain()
        Using d As New Dialogs
            Dim f = Login("", "")
            ' The server address points at a path that does not exist, so the update download
            ' fails. The Finally block restores the address for later tests.
            Using k = Registry.CurrentUser.CreateSubKey(Session.Key) : k.SetValue("서버주소", Session.Address & "/none") : End Using
            Try
                Follow(Find(Of LinkLabel)(f, "LinkLabel4"))
                Assert.Equal("나의 예문관리가 최신버전으로 업데이트 됩니다.", d.Last)
                Assert.True(f.Visible)
            Finally
                Using k = Registry.CurrentUser.CreateSubKey(Session.Key) : k.SetValue("서버주소", Session.Address) : End Using
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub PasswordMark_ShowsAndHidesThePassword()
        Using d As New Dialogs
            Dim f = Login("", "secret")
            Dim pwd = Find(Of TextBox)(f, "TextBox4")
            ' Each click on Label3 toggles masking: the first shows the plain text (PasswordChar
            ' is the zero char), the second masks it with '*' again.
            Click(Find(Of Label)(f, "Label3"))
            Assert.Equal(ChrW(0), pwd.PasswordChar)
            Click(Find(Of Label)(f, "Label3"))
            Assert.Equal("*"c, pwd.PasswordChar)
        End Using
    End Sub

    <Fact>
    Public Sub UseWithoutLogin_IsLimitedToTheDatesTheCodeNames()
        Using d As New Dialogs
            Follow(Find(Of LinkLabel)(Login("", ""), "LinkLabel3"))
            ' Inside the month range written in this condition, use without login is allowed, so
            ' the test ends early. Outside that range, a refusal and no main form are expected.
            If Format(Now, "yyyyMM") >= "202210" AndAlso Format(Now, "yyyyMM") <= "202212" Then Return
            Assert.Equal("로그인 없이 사용은 12월까지만 지원합니다. 아이디 생성 후 로그인 해 주세요.", d.Last)
            Assert.Null(Open(Of Form_1Start)())
        End Using
    End Sub
End Class
