Imports System.IO
Imports System.Reflection
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Services

''' <summary>
''' The start screen's class login: the roster check (JeondamAuth) and the class password (EzAccountClient) against
''' the stand-in server, and the return from HomeForm to the start screen. Each test acts as a school of its own on
''' the server, so rosters and class passwords that other tests save never meet these.
''' </summary>
Public Class ShellTests
    Implements IDisposable

    ''' <summary>
    ''' The city and school as the test found them, restored in Dispose.
    ''' </summary>
    Private ReadOnly _city As String, _school As String

    Public Sub New()
        EduEnv.Init(3, 1)
        _city = AppSettings.gCity : _school = AppSettings.gSchool
        ' Eight hex characters of a new GUID give each test its own school, so on the server it
        ' starts with no roster and no class passwords.
        AppSettings.gSchool = "쉘" & Guid.NewGuid().ToString("N").Substring(0, 8) & "초등학교"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AppSettings.gCity = _city : AppSettings.gSchool = _school
    End Sub

    ''' <summary>The school roster as [학반/전담/비교과 편성] saves it.</summary>
    Private Shared Sub 명부저장(ParamArray gradeAndClass As String())
        Dim items As New List(Of Dictionary(Of String, String))
        ' Arguments come in grade, class pairs, and sort is the 1-based index of the pair: i = 0,
        ' 2, 4 gives 1, 2, 3. An even count is expected.
        For i = 0 To gradeAndClass.Length - 1 Step 2
            items.Add(New Dictionary(Of String, String) From {{"grade", gradeAndClass(i)}, {"cls", gradeAndClass(i + 1)}, {"sort", (i \ 2 + 1).ToString()}})
        Next
        ' The result is a nullable Boolean; the save counts only when it has a value and that
        ' value is True.
        Dim ok = EduApiClient.GradeClassSave(AppSettings.gCity, AppSettings.gSchool, "", Now.ToString("yyyy-MM-dd HH:mm:ss"), AppSettings.gYear, items)
        Assert.True(ok.HasValue AndAlso ok.Value)
    End Sub

    <Fact>
    Public Sub ClassLogin_FollowsTheSchoolRoster_AndANewSchoolIsNotBlocked()
        ' no roster yet: nobody is blocked
        Assert.Equal("", JeondamAuth.담임로그인검사(3, 9))
        ' An empty string means the login is allowed.
        Assert.Equal("", JeondamAuth.로그인검사("전-아무개"))

        명부저장("3학년", "1반", "3학년", "2반", "전담", "전-김전담", "비교과", "비-이상담")
        ' A class on the roster passes, and class 5, which is not on it, is refused.
        Assert.Equal("", JeondamAuth.담임로그인검사(3, 2))
        Assert.Contains("3학년 5반이 없습니다", JeondamAuth.담임로그인검사(3, 5))
        Assert.Equal("", JeondamAuth.담임로그인검사(4, 1))          ' a grade the roster has no classes for
        Assert.Equal("", JeondamAuth.로그인검사("전-김전담"))
        ' The name is accepted without the 전- prefix as well.
        Assert.Equal("", JeondamAuth.로그인검사("김전담"))
        Assert.Contains("'박없음' 전담 선생님이 없습니다", JeondamAuth.로그인검사("전-박없음"))
        Assert.Contains("'이상담'", JeondamAuth.로그인검사("이상담"))   ' a 비교과 name is no 전담 teacher
    End Sub

    <Fact>
    Public Sub ClassPassword_RightPasses_WrongFails_AndANewClassHasNone()
        Assert.Equal(0, EzAccountClient.Exists("3-1"))
        Assert.True(ShareGuard.WebPassCheckNoMaster("3-1", "1111"))   ' no password: the first password 1111 (HomeForm's prompt)
        Assert.False(ShareGuard.WebPassCheckNoMaster("3-1", "2222"))  ' and only that
        ' With no password yet, the old password is given as empty.
        Assert.True(EzAccountClient.SetPw("3-1", "", "4321"))
        Assert.Equal(1, EzAccountClient.Exists("3-1"))
        ' A wrong password is not yet a lock, and the message says it does not match.
        Assert.False(EzAccountClient.Verify("3-1", "1234"))
        Assert.False(EzAccountClient.LastWasLocked())
        Assert.Contains("맞지 않습니다", EzAccountClient.LastMsg())
        Assert.True(EzAccountClient.Verify("3-1", "4321"))
        Assert.Equal(0, EzAccountClient.Exists("3-2"))                ' another class of the school
        Assert.False(EzAccountClient.SetPw("3-1", "9999", "1111"))    ' a change needs the password in force
        Assert.True(EzAccountClient.Verify("3-1", "4321"))
    End Sub

    <Fact>
    Public Sub ClassPassword_RepeatedWrongTriesLockTheClass_EvenForTheRightOne()
        Assert.True(EzAccountClient.SetPw("3-1", "", "4321"))
        ' Four wrong tries in a row leave the class unlocked.
        For i = 1 To 4
            Assert.False(EzAccountClient.Verify("3-1", "000" & i))
            Assert.False(EzAccountClient.LastWasLocked())
        Next
        ' The fifth wrong try locks the class, and after that even 4321 is refused.
        Assert.False(EzAccountClient.Verify("3-1", "0005"))
        Assert.True(EzAccountClient.LastWasLocked())
        Assert.False(EzAccountClient.Verify("3-1", "4321"))
        Assert.True(EzAccountClient.LastWasLocked())
        ' Setting and checking 3-2 succeeds while 3-1 stays locked.
        Assert.True(EzAccountClient.SetPw("3-2", "", "4321"))          ' only that class is locked
        Assert.True(EzAccountClient.Verify("3-2", "4321"))
    End Sub

    <Fact>
    Public Sub StartForm_LetsAClassWithoutPasswordIn_WithoutAsking()
        Using f As New StartForm()
            ' the class is chosen as LoadHakbanCombo fills the list (isLoadingCombo set: no selection side effects)
            Dim t = GetType(StartForm)
            t.GetField("isLoadingCombo", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, True)
            f.cmbHakban.Items.Add("3-1")
            f.cmbHakban.SelectedIndex = 0
            ' A private method reached through reflection; for a class with no password it must
            ' return True without opening a dialog.
            Dim ensure = t.GetMethod("EnsurePassVerified", BindingFlags.NonPublic Or BindingFlags.Instance)
            Assert.True(CBool(ensure.Invoke(f, Nothing)))
        End Using
    End Sub

    <Fact>
    Public Sub StartForm_ChangeLink_OpensThePasswordDialogInChangeMode_ForAClassWithAPassword()
        Assert.True(EzAccountClient.SetPw("3-1", "", "4321"))
        ' Cleared first, so the assert at the end shows that the click set it.
        Module_App.이지에듀비번존재여부 = False
        Using f As New StartForm(), 닫개 = 대화닫기()
            Dim t = GetType(StartForm)
            t.GetField("isLoadingCombo", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(f, True)
            f.cmbHakban.Items.Add("3-1")
            f.cmbHakban.SelectedIndex = 0
            ' The private click handler is invoked directly, with the form as sender; 닫개 closes
            ' any box it opens.
            t.GetMethod("lblChangePass_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, EventArgs.Empty})
        End Using
        Assert.True(Module_App.이지에듀비번존재여부)    ' what Form_PassFrm2 reads to open in 변경 mode
    End Sub

    <Fact>
    Public Sub PasswordDialog_RegisteringOverAnExistingPassword_ShowsTheChangePanel()
        Assert.True(EzAccountClient.SetPw("3-1", "", "4321"))
        ' Shared module fields that Form_PassFrm2 reads when it opens.
        Module_App.학반아이디 = "3-1" : Module_App.이지에듀비번존재여부 = False
        Using f As New Form_PassFrm2(), 예 = 대화닫기(True)
            f.Show()
            ' Both fields hold the same new password, so registration gets as far as the
            ' existing-password question.
            f.tpass.Text = "1357" : f.Tpass2.Text = "1357"
            f.Button2.PerformClick()                                  ' "이미 있습니다 … 변경하시겠습니까?" → 예
            Assert.True(f.Panel7.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub ClassList_ListsEveryClassOfAGradeBeforeTheNextGrade_AlsoPastClass11()
        ' Only ids that did not exist before the test are noted, so Finally deletes those and
        ' keeps any class that was already saved.
        Dim 새것 = {"5-13", "6-2"}.Where(Function(id) EasyEduDb.Get학반ById(id) Is Nothing).ToList()
        EasyEduDb.Save학반(5, 13, "오선생", False, "")
        EasyEduDb.Save학반(6, 2, "육선생", False, "")
        Try
            Dim ids = EasyEduDb.Get학반목록().Rows.Cast(Of DataRow)().Select(Function(r) r("아이디").ToString()).ToList()
            ' On failure the message shows the whole list in the order it came back.
            Assert.True(ids.IndexOf("5-13") < ids.IndexOf("6-2"), String.Join(",", ids))
        Finally
            For Each id In 새것 : EasyEduDb.Delete학반ById(id) : Next
        End Try
    End Sub

    <Fact>
    Public Sub RegisterForm_SavingWithoutPickingARow_KeepsTheClassItOpenedWith()
        Dim 새것 = {"1-1", "3-2"}.Where(Function(id) EasyEduDb.Get학반ById(id) Is Nothing).ToList()
        ' Settings that saving RegisterForm can overwrite; they are put back in Finally.
        Dim 옛설정 = {"시도", "학교명", "학교약칭", "학기", "현재학년", "현재반", "교사명", "교무연구담당"}.ToDictionary(Function(k) k, Function(k) EasyEduDb.GetSetting(k, ""))
        Dim 옛교사 = AppSettings.gTeacher
        EasyEduDb.Save학반(1, 1, "일선생", False, "")
        EasyEduDb.Save학반(3, 2, "삼선생", False, "")
        ' With gHaknyun 3 from Init, the form opens with class 3-2.
        AppSettings.gBan = 2
        Try
            Using f As New RegisterForm(), 닫개 = 대화닫기()
                f.Show()
                f.btnSave.PerformClick()                                  ' the grid lists 1-1 first; no row was picked
            End Using
            Assert.Equal("3-2 삼선생", AppSettings.gHaknyun & "-" & AppSettings.gBan & " " & AppSettings.gTeacher)
        Finally
            For Each id In 새것 : EasyEduDb.Delete학반ById(id) : Next
            For Each kv In 옛설정 : EasyEduDb.SetSetting(kv.Key, kv.Value) : Next
            AppSettings.gTeacher = 옛교사
        End Try
    End Sub

    <Fact>
    Public Sub Roster_WhoseFirstLoadFailed_AddsTheNewClassAfterTheSavedOnes_AndKeepsThem()
        Dim 새것 = {"4-3", "4-4"}.Where(Function(id) EasyEduDb.Get학반ById(id) Is Nothing).ToList()
        Dim 옛설정 = {"현재학년", "현재반", "교사명"}.ToDictionary(Function(k) k, Function(k) EasyEduDb.GetSetting(k, ""))
        EasyEduDb.Save학반(4, 3, "사선생", False, "")
        표이름("학반등록", "학반등록잠시")                       ' the first load fails once
        ' Declared outside the Try so it can be used after the table has its name back.
        Dim sheet As RosterSheet
        Try
            ' Built while the table is renamed, so its first load fails; Finally restores the name
            ' whether or not construction throws.
            sheet = New RosterSheet()
        Finally
            표이름("학반등록잠시", "학반등록")
        End Try
        Try
            Dim i = 1 : sheet.Col = 1 : sheet.Row = 1
            ' Walks down column 1 from row 1 to the first empty row.
            Do While sheet.Text <> "" : i += 1 : sheet.Row = i : Loop   ' the registration form's first empty row
            ' Index 0 of the array is unused, so c picks the value for column c directly: 4학년4반,
            ' 4, 4, 새선생.
            For Each c In {1, 2, 3, 4} : sheet.SetText(c, i, {"", "4학년4반", "4", "4", "새선생"}(c)) : Next
            ' After the save, both the class saved before the sheet loaded (4-3) and the new one
            ' (4-4) must be in the database.
            sheet.SaveToFile("", True)
            Assert.NotNull(EasyEduDb.Get학반ById("4-3"))
            Assert.NotNull(EasyEduDb.Get학반ById("4-4"))
        Finally
            For Each id In 새것 : EasyEduDb.Delete학반ById(id) : Next
            For Each kv In 옛설정 : EasyEduDb.SetSetting(kv.Key, kv.Value) : Next
        End Try
    End Sub

    <Fact>
    Public Sub Restart_FromHomeForm_OpensTheStartScreenAsARestart()
        ' HomeForm's "시작화면으로 나가기" starts the exe with no arguments and these two variables.
        Dim exe = Path.Combine(Path.GetDirectoryName(GetType(ShellTests).Assembly.Location), "DevExpressWindowsMailClientWin.exe")
        ' The exe writes startup.log beside itself. The length before the start means only lines
        ' this run adds are searched.
        Dim log = Path.Combine(Path.GetDirectoryName(exe), "startup.log")
        Dim psi As New ProcessStartInfo(exe) With {.UseShellExecute = False}
        psi.EnvironmentVariables("LANLENIX_RESTART") = "1"
        ' The screen value ends in 1234|777; the log line Width=1234,Height=777 marks where this
        ' run's output begins.
        psi.EnvironmentVariables("LANLENIX_RESTART_SCREEN") = "0|0|1234|777"
        Dim before = If(File.Exists(log), File.ReadAllText(log).Length, 0)
        Using p = Process.Start(psi)
            Try
                Dim seen = ""
                ' The log is polled every 500 ms for up to 90 seconds, until 재시작=True shows up
                ' after that mark.
                Dim until = Now.AddSeconds(90)
                Do While Now < until AndAlso Not seen.Contains("재시작=True")
                    Threading.Thread.Sleep(500)
                    If File.Exists(log) Then
                        Dim all = File.ReadAllText(log)
                        ' The search starts at the old length. Math.Min keeps the start index
                        ' valid if the log has become shorter since.
                        Dim at = all.IndexOf("Width=1234,Height=777", Math.Min(before, all.Length))
                        If at >= 0 Then seen = all.Substring(at)
                    End If
                Loop
                Assert.Contains("시작화면 Shown", seen)
                Assert.Contains("재시작=True", seen)
            Finally
                ' The started program is killed if it is still running, whether the asserts passed
                ' or failed.
                If Not p.HasExited Then p.Kill()
            End Try
        End Using
    End Sub
End Class
