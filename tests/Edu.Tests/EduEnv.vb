Imports System.IO
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data

' The program keeps static state (settings, the open SQLite file), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Gives the tests the program's own data layout in a fresh folder: 프로그램자료 copied from the build output,
''' a new local database in 0내자료, and the school/class the tests act as. The program's server settings point at
''' the stand-in server (stubs/Server, started by build-and-test.sh), as 002's run.sh writes them.
''' </summary>
Friend Module EduEnv
    Private _base As String = ""

    Friend Function Init(Optional hak As Integer = 3, Optional ban As Integer = 1) As String
        If _base = "" Then
            _base = Path.Combine(Path.GetTempPath(), "edu-tests-" & Process.GetCurrentProcess().Id)
            Dim src As String = Path.Combine(Path.GetDirectoryName(GetType(EduEnv).Assembly.Location), "프로그램자료")
            Dim dst As String = Path.Combine(_base, "프로그램자료")
            Directory.CreateDirectory(dst)
            For Each f In Directory.GetFiles(src, "*", SearchOption.AllDirectories)
                Dim t As String = Path.Combine(dst, f.Substring(src.Length + 1))
                Directory.CreateDirectory(Path.GetDirectoryName(t))
                File.Copy(f, t, True)
            Next
            Dim web As String = "http://127.0.0.1:" & If(Environment.GetEnvironmentVariable("STUB_SERVER_PORT"), "8099")
            Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\EasyEdu\Main")
                For Each kv In {({"ServerUrl", web}), ({"DbUrl", web & "/"}), ({"FileServerHost", "127.0.0.1"}),
                                ({"FileServerPort", New Uri(web).Port.ToString()}), ({"UploadHost", "127.0.0.1"}),
                                ({"UploadPort", If(Environment.GetEnvironmentVariable("STUB_UPLOAD_PORT"), "3800")}),
                                ({"DownloadHost", "127.0.0.1"}), ({"DownloadPort", New Uri(web).Port.ToString()})}
                    k.SetValue(kv(0), kv(1))
                Next
            End Using
            AppSettings.gBasePath = _base
            AppSettings.gCity = "서울"
            AppSettings.gSchool = "테스트초등학교"
            EasyEduDb.Initialize(_base)
        End If
        AppSettings.gHaknyun = hak : AppSettings.gBan = ban
        Return _base
    End Function
End Module
