Imports System.IO
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data

' The program keeps static state (settings, the open SQLite file), so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Gives the tests the program's own data layout in a fresh folder: 프로그램자료 copied from the build output,
''' a new local database in 0내자료, and the school/class the tests act as. The stand-in server (stubs/Server)
''' is the one build-and-test.sh starts; its address comes from the same registry values the run scripts write.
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
            AppSettings.gBasePath = _base
            AppSettings.gCity = "서울"
            AppSettings.gSchool = "테스트초등학교"
            EasyEduDb.Initialize(_base)
        End If
        AppSettings.gHaknyun = hak : AppSettings.gBan = ban
        Return _base
    End Function
End Module
