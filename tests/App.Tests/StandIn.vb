Imports System.IO
Imports System.Reflection
Imports System.Text.RegularExpressions
Imports Microsoft.Win32
Imports MySql.Data.MySqlClient

' What the tests share: the program's settings pointed at the stand-in server (stubs/Server, started by
' build-and-test.sh) and restored afterwards, its database, its mail outbox, and a closer for the program's dialogs.

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

<CollectionDefinition("app")>
Public Class AppCollection
    Implements ICollectionFixture(Of Session)
End Class

''' <summary>Points the program at the stand-in server (its one setting 서버주소) for the run and puts the
''' program's registry key back as it was afterwards; adds two sample sentences for the grade the tests use.</summary>
Public Class Session
    Implements IDisposable
    Public Const Key As String = "Software\LanlenixInfo\LanlenixTogether"
    Public Shared ReadOnly Address As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("STUB_SERVER_PORT"), "8099")
    Public Shared ReadOnly Run As String = Guid.NewGuid().ToString("N").Substring(0, 8)
    Private ReadOnly saved As New Dictionary(Of String, Object)

    Public Sub New()
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            For Each n In k.GetValueNames() : saved(n) = k.GetValue(n) : Next
            k.SetValue("서버주소", Address)
            ' the teacher of class 3-1, first semester, subject 국어; no auto-login, no sharing yet
            Dim values = {"LoginID", "3-1", "이지에듀아이디", "", "내예문시작점", "", "이지에듀학기", "1학기", "내예문대분류", "교과",
                          "내예문관리과목", "국어", "시도명", "경기", "학교명", "투게더초등학교", "SAVE_TA_AutoLogin_Lanlenix", "False",
                          "내예문공유여부", "False", "SAVE_TA_ID_Lanlenix", "", "SAVE_TA_PWD_Lanlenix", ""}
            For i = 0 To values.Length - 1 Step 2 : k.SetValue(values(i), values(i + 1)) : Next
        End Using
        For Each s In {"sang1", "sang2"}
            Db.Exec("insert into yemun (myid, young, dan, sang, jung, ha) values ('경기사랑해요31국어국정', '듣기', '1단원', @p0, @p1, '')", s & Run, "jung" & Run)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Db.Exec("delete from yemun where sang like @p0", "%" & Run)
        Using k = Registry.CurrentUser.CreateSubKey(Key)
            For Each n In k.GetValueNames()
                If Not saved.ContainsKey(n) Then k.DeleteValue(n)
            Next
            For Each kv In saved : k.SetValue(kv.Key, kv.Value) : Next
        End Using
    End Sub
End Class

''' <summary>The stand-in server's MariaDB database, for setting up members and checking what the program wrote.</summary>
Public Module Db
    Private ReadOnly Cs As String = If(Environment.GetEnvironmentVariable("STUB_SERVER_DB"),
        "Server=127.0.0.1;Port=3306;User ID=lanlenix;Password=lanlenix;Database=lanlenix") & ";Character Set=utf8mb4;Allow Zero DateTime=true"

    Private Function Cmd(cn As MySqlConnection, sql As String, args() As Object) As MySqlCommand
        Dim c As New MySqlCommand(sql, cn)
        For i = 0 To args.Length - 1 : c.Parameters.AddWithValue("@p" & i, args(i)) : Next
        Return c
    End Function

    Public Function Exec(sql As String, ParamArray args() As Object) As Integer
        Using cn As New MySqlConnection(Cs)
            cn.Open()
            Return Cmd(cn, sql, args).ExecuteNonQuery()
        End Using
    End Function

    Public Function Scalar(sql As String, ParamArray args() As Object) As String
        Using cn As New MySqlConnection(Cs)
            cn.Open()
            Return Convert.ToString(Cmd(cn, sql, args).ExecuteScalar())
        End Using
    End Function

    ''' <summary>A member with a unique ID, verified or not; removed again by Drop.</summary>
    Public Function Member(verified As Boolean, Optional password As String = "password1") As String
        Dim id = "t" & Guid.NewGuid().ToString("N").Substring(0, 10) & "@test.example"
        Exec("insert into g5_member_Lanlenix set mb_id = @p0, mb_email = @p0, mb_password = password(@p1), area = '경기', school_name = '투게더초등학교'" &
             If(verified, ", mb_email_certify = NOW()", ""), id, password)
        Return id
    End Function

    Public Sub Drop(id As String)
        Exec("delete from g5_member_Lanlenix where mb_id = @p0", id)
        Exec("delete from member_change_hist where req_member = @p0", id)
        Exec("delete from tb_ye where fmail = @p0", id)
        For Each f In Outbox.Mails(id) : File.Delete(f) : Next
    End Sub

    ''' <summary>Runs a test with a new member (see Member) and the program's dialogs answered; drops the member after.</summary>
    Public Sub WithMember(test As Action(Of String, Dialogs), Optional verified As Boolean = True)
        Dim id = Member(verified)
        Try
            Using d As New Dialogs
                test(id, d)
            End Using
        Finally
            Drop(id)
        End Try
    End Sub
End Module

''' <summary>The stand-in mail service writes each mail into stubs/Server/outbox.</summary>
Public Module Outbox
    Public Function Mails(address As String) As String()
        Dim d = New DirectoryInfo(Path.GetDirectoryName(GetType(Session).Assembly.Location))
        Do Until Directory.Exists(Path.Combine(d.FullName, "stubs", "Server"))
            d = d.Parent
        Loop
        Dim box = If(Environment.GetEnvironmentVariable("STUB_OUTBOX"), Path.Combine(d.FullName, "stubs", "Server", "outbox"))
        If Not Directory.Exists(box) Then Return {}
        Return Directory.GetFiles(box, "*_" & address & ".eml").OrderBy(Function(f) f).ToArray()
    End Function

    ''' <summary>Opens the link of the latest mail to the address, as its reader would; returns the page.</summary>
    Public Function FollowLink(address As String) As String
        Dim link = Regex.Match(File.ReadAllText(Mails(address).Last()), "http://\S+").Value
        Using wc As New Net.WebClient With {.Encoding = Text.Encoding.UTF8}
            Return wc.DownloadString(link)
        End Using
    End Function
End Module

''' <summary>Answers the program's modal dialogs (Form_MsgBox, Form_MessageBox, Form_QuetionBox, Form_ConfirmBox and
''' plain message boxes) from a WinForms timer while they wait, and keeps their texts.</summary>
Public Class Dialogs
    Implements IDisposable
    Public ReadOnly Seen As New List(Of String)
    Public Answer As Boolean = True
    Private WithEvents Tick As New Timer With {.Interval = 50}

    Public Sub New()
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(sender As Object, e As EventArgs) Handles Tick.Tick
        For Each f In Application.OpenForms.Cast(Of Form)().ToList()
            If TypeOf f Is Form_QuetionBox Then DirectCast(f, Form_QuetionBox).Result = Answer
            If TypeOf f Is Form_ConfirmBox Then DirectCast(f, Form_ConfirmBox).Result = Answer
            If TypeOf f Is Form_MsgBox OrElse TypeOf f Is Form_MessageBox OrElse TypeOf f Is Form_QuetionBox OrElse
               TypeOf f Is Form_ConfirmBox OrElse f.GetType().Name = "MessageBoxForm" Then
                Seen.Add(String.Join(" ", {"RichTextBox1", "Description_Label1", "Description_Label2"}.
                    SelectMany(Function(n) f.Controls.Find(n, True)).Select(Function(c) c.Text)).Trim())
                f.Close()
            End If
        Next
    End Sub

    Public ReadOnly Property Last As String
        Get
            Return If(Seen.Count = 0, "", Seen.Last())
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        For Each f In Application.OpenForms.Cast(Of Form)().ToList() : f.Close() : Next
        Ui.Pump()
    End Sub
End Class

''' <summary>Acting on a form the way a user does: its controls by name, clicks, links, and time for queued events.</summary>
Public Module Ui
    Public Function Find(Of T As Control)(f As Control, name As String) As T
        Return DirectCast(f.Controls.Find(name, True).First(), T)
    End Function

    Public Sub Click(c As Object)
        Dim t = If(TypeOf c Is ToolStripItem, GetType(ToolStripItem), GetType(Control))
        t.GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(c, {EventArgs.Empty})
        Pump()
    End Sub

    Public Sub Follow(link As LinkLabel)
        GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).
            Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
        Pump()
    End Sub

    ''' <summary>A member of a form or module the test can't name (Friend), read or called by reflection.</summary>
    Public Function Internal(o As Object, name As String, ParamArray args() As Object) As Object
        Dim t = If(TypeOf o Is Type, DirectCast(o, Type), o.GetType())
        Dim target = If(TypeOf o Is Type, Nothing, o)
        Const all = BindingFlags.Public Or BindingFlags.NonPublic Or BindingFlags.Instance Or BindingFlags.Static
        Dim m = t.GetMember(name, all).First()
        If TypeOf m Is MethodInfo Then Return DirectCast(m, MethodInfo).Invoke(target, args)
        If TypeOf m Is PropertyInfo Then Return DirectCast(m, PropertyInfo).GetValue(target)
        Return DirectCast(m, FieldInfo).GetValue(target)
    End Function

    Public ReadOnly MainModule As Type = GetType(Form_Login).Assembly.GetType("Module_Main")

    Public Sub Pump(Optional ms As Integer = 300)
        Dim till = Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop While Now < till
    End Sub

    ''' <summary>Form_Login shown and loaded, with ID and password typed in.</summary>
    Public Function Login(id As String, password As String) As Form_Login
        Dim f As New Form_Login()
        f.Show()
        Pump()
        Find(Of TextBox)(f, "TextBox5").Text = id
        Find(Of TextBox)(f, "TextBox4").Text = password
        Return f
    End Function

    Public Function Open(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().FirstOrDefault(Function(f) f.Visible)
    End Function
End Module
