Imports System.Data
Imports System.IO
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

''' <summary>
''' 자료관리 and the shared-data jobs HomeForm opens: the local backup and its restore, the study materials
''' (upload → list → download), a class's grade events shared with the classes of its grade, the school notices of
''' the home board, and what each of them answers when the server is down. Each test acts as a school of its own on
''' the stand-in server.
''' </summary>
Public Class DataServiceTests
    Implements IDisposable

    Private ReadOnly _school As String, _hak As Integer, _ban As Integer
    Private ReadOnly _events As DataTable, _received As String

    Public Sub New()
        EduEnv.Init(3, 1)
        _school = AppSettings.gSchool : _hak = AppSettings.gHaknyun : _ban = AppSettings.gBan
        _events = EasyEduDb.Get학년행사(3) : _received = EasyEduDb.GetSetting("공유받음_hangsa_3", "")
        AppSettings.gSchool = "자료" & Guid.NewGuid().ToString("N").Substring(0, 8) & "초등학교"
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        AppSettings.gSchool = _school : AppSettings.gHaknyun = _hak : AppSettings.gBan = _ban
        EasyEduDb.Save학년행사(3, _events) : EasyEduDb.SetSetting("공유받음_hangsa_3", _received)
    End Sub

    ''' <summary>One grade event as 학년행사 keeps it, with a note that tells it apart.</summary>
    Private Shared Function 행사(note As String) As DataTable
        Dim dt = EasyEduDb.Get학년행사(3).Clone()
        Dim r = dt.NewRow()
        r("순번") = 1 : r("날짜") = "2027-05-05" : r("요일") = "수" : r("행사명") = "현장체험학습"
        r("시작시간") = "1교시" : r("종료시간") = "4교시" : r("적용과목") = "국어" : r("비고") = note
        dt.Rows.Add(r)
        Return dt
    End Function

    <Fact>
    Public Sub Backup_ThenRestore_BringsBackTheDataOfTheBackup_AndAMissingBackupChangesNothing()
        EasyEduDb.SetSetting("자료시험표", "백업 전")
        Dim backup = EasyEduDb.BackupDatabase()
        Assert.True(File.Exists(backup))
        Assert.StartsWith(EasyEduDb.GetBackupDir(), backup)
        EasyEduDb.SetSetting("자료시험표", "백업 후")

        Assert.False(EasyEduDb.RestoreFromBackup(backup & ".없음"))
        Assert.Equal("백업 후", EasyEduDb.GetSetting("자료시험표"))
        Assert.True(EasyEduDb.RestoreFromBackup(backup))
        Assert.Equal("백업 전", EasyEduDb.GetSetting("자료시험표"))
        EasyEduDb.SetSetting("자료시험표", "")
    End Sub

    <Fact>
    Public Sub Material_Uploaded_ShowsInItsCategory_AndDownloadsAgain()
        Dim src = Path.Combine(Path.GetTempPath(), "자료" & Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllText(src, "분수 익힘 문제 " & Guid.NewGuid().ToString())
        Dim title = "분수 익힘 " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Dim city = AppSettings.gCity, school = AppSettings.gSchool
        ' as EduMaterialUploadForm [등록] does it
        Dim folder = EduFileApi.새폴더번호("FileA2", Now.ToString("yyyyMMddHHmmss"))
        Assert.False(String.IsNullOrEmpty(folder))
        Assert.True(EduFileUploader.UploadFileWithRetry(src, city & "\" & school & "\" & folder & "\" & Path.GetFileName(src), 1, 0))
        Assert.True(EduFileApi.Insert자료("FileA2", "공통", title, folder, "1", Path.GetFileName(src), "0.1 KB", "", "메모",
                                        city, school, Now.ToString("yyyy-MM-dd"), ""))

        ' as EduMaterialForm lists the category, searched by the title
        Assert.Equal(1, EduFileApi.Get총건수("FileA2", "공통", title, city, school))
        Dim row = Assert.Single(EduFileApi.Get자료목록("FileA2", "공통", title, 1, city, school))
        Assert.Equal(folder, row("F4"))
        Assert.Equal(school, row("F10"))

        ' a double click downloads the row's folder
        Dim dir = Path.Combine(Path.GetTempPath(), "받은자료" & Guid.NewGuid().ToString("N"))
        Dim total As Integer
        Assert.Equal(1, EduFileDownloader.DownloadFolder(row("F9"), row("F10"), row("F4"), dir, total))
        Assert.Equal(1, total)
        Assert.Equal(File.ReadAllText(src), File.ReadAllText(Path.Combine(dir, Path.GetFileName(src))))

        ' a folder the server doesn't hold: nothing to get
        Assert.Equal(0, EduFileDownloader.DownloadFolder(city, school, folder & "-없음", dir, total))
        Assert.Equal(0, total)
    End Sub

    <Fact>
    Public Sub GradeEvents_SharedByOneClass_AreReceivedByAnotherClassOfTheGrade_Once()
        ' 3-1 saves its grade events as 학년행사 [저장] does: the web copy replaces the grade's share, "즉시"
        Assert.Equal("OK", EasyEduWebApi.Save학년행사ToWeb(3, 행사("3-1이 올림"), True))

        ' 3-2, on its own PC: its own events, nothing received yet
        AppSettings.gBan = 2
        EasyEduDb.Save학년행사(3, 행사("3-2 것"))
        SchoolShareState.SetReceivedStamp("hangsa", "")
        Dim info = SchoolShareState.GetShareInfo("hangsa")
        Assert.Equal("3-1", info.Sharer)
        Assert.True(info.Force)
        Assert.True(SchoolShareState.NewShares()("hangsa"))        ' HomeForm applies it without asking

        Assert.Equal(1, SchoolShareState.ReceiveToLocal("hangsa"))
        Assert.Equal("3-1이 올림", EasyEduDb.Get학년행사(3).Rows(0)("비고"))
        Assert.False(SchoolShareState.NewShares().ContainsKey("hangsa"))

        ' a class of another grade is not offered grade 3's share; an unknown item receives nothing
        AppSettings.gHaknyun = 4
        Assert.False(SchoolShareState.NewShares().ContainsKey("hangsa"))
        Assert.Equal(0, SchoolShareState.ReceiveToLocal("없는항목"))
    End Sub

    <Fact>
    Public Sub GradeEvents_SavedIntoATableOfAnOlderLayout_KeepTheOtherGradesEvents()
        ' 학년행사 as an older program made it (no 업무부서 and later columns), holding a grade 4 event
        Using cn = EasyEduDb.GetConnection(), cmd = cn.CreateCommand()
            cmd.CommandText = "ALTER TABLE 학년행사 RENAME TO 학년행사_시험보관;" &
                "CREATE TABLE 학년행사 (id INTEGER PRIMARY KEY AUTOINCREMENT, 학년 INTEGER NOT NULL, 순번 INTEGER, 날짜 TEXT NOT NULL, " &
                "요일 TEXT, 행사명 TEXT NOT NULL, 시작시간 TEXT, 종료시간 TEXT, 적용과목 TEXT);" &
                "INSERT INTO 학년행사 (학년,순번,날짜,요일,행사명,시작시간,종료시간) VALUES (4,0,'2027-05-05','수','4학년 소풍','','')"
            cmd.ExecuteNonQuery()
        End Using
        Try
            EasyEduDb.Save학년행사(3, Table("순번,날짜,요일,행사명,비고", {"1", "2027-05-06", "목", "현장체험학습", "3학년 것"}))
            Assert.Equal("3학년 것", EasyEduDb.Get학년행사(3).Rows(0)("비고"))
            Assert.Equal("4학년 소풍", Assert.Single(EasyEduDb.Get학년행사(4).Rows.Cast(Of DataRow)())("행사명"))
        Finally
            Using cn = EasyEduDb.GetConnection(), cmd = cn.CreateCommand()
                cmd.CommandText = "DROP TABLE 학년행사; ALTER TABLE 학년행사_시험보관 RENAME TO 학년행사"
                cmd.ExecuteNonQuery()
            End Using
        End Try
    End Sub

    <Fact>
    Public Sub SchoolNotice_Saved_ShowsOnTheBoard_AndIsGoneOnceDeleted()
        Dim title = "운동회 안내 " & Guid.NewGuid().ToString("N").Substring(0, 8)
        ' as NoticeAdminForm [저장] sends a new school notice
        Assert.Equal("OK", NoticeWebApi.SaveNotice(0, "school", "행사", title, "5월 3일 운동장", "05-03", True, "김선생", "notice", ""))

        ' HomeForm's board: 태그|제목|본문|날짜|긴급|작성자|첨부
        Dim shown = Assert.Single(NoticeWebApi.LoadSchoolNotices(), Function(n) n(1) = title)
        Assert.Equal("행사", shown(0))
        Assert.Equal("5월 3일 운동장", shown(2))
        Assert.Equal("김선생", shown(5))

        ' NoticeAdminForm's list gives the number it deletes by
        Dim managed = Assert.Single(NoticeWebApi.LoadForManage("school", "notice"), Function(n) n(2) = title)
        Assert.True(NoticeWebApi.DeleteNotice(CLng(managed(0))))
        Assert.DoesNotContain(NoticeWebApi.LoadSchoolNotices(), Function(n) n(1) = title)
    End Sub

    <Fact>
    Public Sub SchoolNotice_DeleteInNoticeAdmin_ByATeacherWithoutTheRole_IsRefused()
        Dim title = "상담 주간 " & Guid.NewGuid().ToString("N").Substring(0, 8)
        Assert.Equal("OK", NoticeWebApi.SaveNotice(0, "school", "공지", title, "5월 둘째 주", "05-10", False, "김선생", "notice", ""))
        ' a class teacher (not 교무·연구) picks the notice and presses [삭제], answering every box with Enter (예)
        Using f As New Forms.NoticeAdminForm(), t = 대화닫기(엔터:=True)
            f.Show()
            f.lstNotices.SelectedIndex = f.lstNotices.Items.Cast(Of Object)().ToList().FindIndex(Function(x) x.ToString().Contains(title))
            f.btnDelete.PerformClick()
        End Using
        Assert.Contains(NoticeWebApi.LoadSchoolNotices(), Function(n) n(1) = title)
    End Sub

    <Fact>
    Public Sub ServerDown_NoticesMaterialsAndShares_AnswerAsTheFormsExpect_AndKeepLocalData()
        EasyEduDb.Save학년행사(3, 행사("내 것"))
        ' the server address pointing at a port where nothing listens
        레지스트리잠시("Software\EasyEdu\Main", "ServerUrl", "http://127.0.0.1:9", Sub()
                  Assert.StartsWith("서버 응답 없음", NoticeWebApi.SaveNotice(0, "school", "공지", "끊김", "", "05-03", False, "김선생", "notice", ""))
                  Assert.Null(NoticeWebApi.LoadSchoolNotices())
                  Assert.Equal(0, EduFileApi.Get총건수("FileA2", "공통", "", AppSettings.gCity, AppSettings.gSchool))
                  Assert.Null(EduFileApi.Get자료목록("FileA2", "공통", "", 1, AppSettings.gCity, AppSettings.gSchool))
                  Assert.Empty(SchoolShareState.NewShares())
                  Assert.Equal(-1, SchoolShareState.ReceiveToLocal("hangsa"))
              End Sub)
        Assert.Equal("내 것", EasyEduDb.Get학년행사(3).Rows(0)("비고"))
    End Sub
End Class
