Imports System
Imports System.Net
Imports System.Text
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Services

    ''' <summary>
    ''' 자동 업데이트 감지 + 신규 버전 확인 + 수동 업데이트 트리거.
    ''' 적용년도는 AppSettings.gYear 그대로(별도 설정 없음).
    ''' 학교 test_school.txt에 학교명이 있으면 lanlenix_ver_test.txt 참조.
    ''' </summary>
    Public Module UpdateService

        ''' <summary>
        ''' Read once when the module initializes, with a fallback default; each request appends the
        ''' year with no separator, so a base ending in "down" with year "26" requests the folder
        ''' "down26/".
        ''' </summary>
        Private ReadOnly SERVER_BASE As String = ServerSettings.Value("UpdateUrl", "http://downloads.example/down")

        Public StartupPreChecked As Boolean = False

        ''' <summary>AppSettings.gYear를 그대로 사용(예: "26").</summary>
        Public ReadOnly Property 적용년도 As String
            Get
                Return AppSettings.gYear
            End Get
        End Property

        Public Function GetLocalVersion() As Integer
            Dim v As Integer = 0
            ' Version text that does not parse leaves 0, so any valid server version compares as
            ' newer.
            Integer.TryParse(AppSettings.MyVer, v)
            Return v
        End Function

        ''' <summary>한 번 서버에 묻고 결과를 묶어 돌려주는 자리.</summary>
        Public Class UpdateInfo
            ''' <summary>
            ''' Server stays 0 unless the version file parsed, and VerOk is set True only in that
            ''' case; Local and Server are compared as plain integers.
            ''' </summary>
            Public Local As Integer
            Public Server As Integer
            Public IsTestSchool As Boolean
            Public VerOk As Boolean
            Public InformDn As String = ""
            Public InformGeneral As String = ""
        End Class

        ''' <summary>
        ''' 새 버전 정보·안내글을 서버에서 한 번에 가져온다. 네트워크 조회는 이 한 번.
        ''' </summary>
        Public Function FetchUpdateInfo() As UpdateInfo
            Dim info As New UpdateInfo
            info.Local = GetLocalVersion()
            Try
                ' Switches the process-wide protocol to TLS 1.2 for every later request; if the
                ' setting fails, the downloads still run.
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            Catch
            End Try

            ' One client serves all four downloads and is disposed before returning.
            Dim wc As New WebClient
            wc.Encoding = Encoding.UTF8
            Dim verFile As String = "lanlenix_ver.txt"
            Try
                ' If the test list cannot be fetched, the regular version file stays in use.
                Dim testList As String = wc.DownloadString($"{SERVER_BASE}{적용년도}/test_school.txt")
                Dim mySchool As String = SchoolNameForUpdate()
                If Not String.IsNullOrWhiteSpace(testList) AndAlso mySchool <> "" _
                   AndAlso testList.IndexOf(mySchool, StringComparison.Ordinal) >= 0 Then
                    verFile = "lanlenix_ver_test.txt"
                    info.IsTestSchool = True
                End If
            Catch
            End Try

            Try
                ' The file must hold one integer after trimming; anything else leaves VerOk False
                ' and Server 0.
                Dim verStr As String = wc.DownloadString($"{SERVER_BASE}{적용년도}/{verFile}")
                If Not String.IsNullOrWhiteSpace(verStr) Then
                    Dim sv As Integer = 0
                    If Integer.TryParse(verStr.Trim(), sv) Then
                        info.Server = sv
                        info.VerOk = True
                    End If
                End If
            Catch
            End Try

            ' TryDownload returns "" on any failure, so both notice fields are never Nothing.
            info.InformDn = TryDownload($"{SERVER_BASE}{적용년도}/informdn_lanlenix.txt", wc)
            info.InformGeneral = TryDownload($"{SERVER_BASE}{적용년도}/inform_lanlenix.txt", wc)
            wc.Dispose()
            Return info
        End Function

        Private Function ShowUpdatePrompt(info As UpdateInfo) As Boolean
            ' Returns True only when the user accepts; on a successful launch LaunchUpdater ends
            ' the process, so the True is seen only after a launch failure or a missing updater.
            Dim r = EduMsg.Show($"새 버전({info.Server})이 있습니다. 지금 받을까요?",
                                "업데이트 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If r = DialogResult.Yes Then
                LaunchUpdater()
                Return True
            End If
            Return False
        End Function

        ''' <summary>지금 화면에 띄울 만한 알림이 있는지(업데이트가 앞선다).</summary>
        Public Function HasStartupDialogs(info As UpdateInfo) As Boolean
            If info Is Nothing Then Return False
            ' A newer server version alone is enough; notices are checked only when no update is
            ' pending.
            If info.VerOk AndAlso info.Local < info.Server Then Return True
            Return NoticeShowable(info.InformDn) OrElse NoticeShowable(info.InformGeneral)
        End Function

        ''' <summary>준비된 알림을 순서대로 화면에 띄운다(업데이트 → 안내사항 → 공지사항). 네트워크 조회 없음.</summary>
        Public Sub PresentStartup(info As UpdateInfo)
            If info Is Nothing Then Return
            If info.VerOk AndAlso info.Local < info.Server Then
                ' Accepting the update skips both notices, while declining falls through and still
                ' shows them.
                If ShowUpdatePrompt(info) Then Return
            End If
            If NoticeShowable(info.InformDn) Then
                EduMsg.Show(info.InformDn, "안내사항", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
            If NoticeShowable(info.InformGeneral) Then
                EduMsg.Show(info.InformGeneral, "공지사항", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        Private Function NoticeShowable(s As String) As Boolean
            ' Empty text, or text whose trimmed start is "no" (case-sensitive), marks a notice as
            ' switched off.
            Return Not String.IsNullOrEmpty(s) AndAlso Not s.Trim().StartsWith("no")
        End Function

        ''' <summary>
        ''' [수동] 새 버전 확인 → 있으면 묻고 바로 내림. 최신이면: silentIfLatest가 True면 조용히 끝내고, False면 안내사항이나 최신 알림을 창으로 보여 준다.
        ''' </summary>
        Public Sub CheckAndUpdate(Optional silentIfLatest As Boolean = True)
            ' Every call makes a fresh network fetch; nothing is cached between calls.
            Dim info = FetchUpdateInfo()

            ' VerOk False covers both a failed download and an unparseable version file; both are
            ' reported as a missing internet connection.
            If Not info.VerOk Then
                If Not silentIfLatest Then
                    EduMsg.Show("인터넷이 연결되지 않았습니다 — 잠시 뒤 다시 해 주세요.",
                                "업데이트 확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                End If
                Return
            End If

            ' Only a strictly newer server version prompts; an equal or older one counts as
            ' latest.
            If info.Local < info.Server Then
                ShowUpdatePrompt(info)
                Return
            End If

            If Not silentIfLatest Then
                ' This manual path checks only InformDn; InformGeneral is not shown here.
                If NoticeShowable(info.InformDn) Then
                    EduMsg.Show(info.InformDn, "안내사항", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    EduMsg.Show("이미 최신입니다.", "업데이트 확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If
            End If
        End Sub

        ''' <summary>
        ''' [수동] 새 버전 확인 → 사용자에게 물은 뒤 확인 시 바로 내림.
        ''' (최신이면 "최신입니다. 그래도 다시 받을까요?" — 재설치도 가능.)
        ''' </summary>
        Public Sub CheckAndAsk()
            Dim info = FetchUpdateInfo()

            Dim question As String
            ' Unlike CheckAndUpdate, this always offers the updater, even when the version is
            ' unknown or already the latest.
            If Not info.VerOk Then
                question = "인터넷이 안 돼 새 버전을 확인하지 못했습니다." & Environment.NewLine & Environment.NewLine &
                           "그래도 새로 받을까요?"
            ElseIf info.Local < info.Server Then
                question = $"새 버전({info.Server})이 있습니다. 지금 받을까요?"
            Else
                question = $"이미 최신입니다. (현재 {info.Local})" & Environment.NewLine & Environment.NewLine &
                           "그래도 다시 받을까요?"
            End If

            Dim r = EduMsg.Show(question, "업데이트 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If r = DialogResult.Yes Then
                LaunchUpdater()
            End If
        End Sub

        ''' <summary>시작 시 안내사항·공지사항을 받아 보여 준다.</summary>
        Public Sub ShowStartupNotice()
            Try
                ServicePointManager.SecurityProtocol = SecurityProtocolType.Tls12
            Catch
            End Try
            Dim wc As New WebClient
            wc.Encoding = Encoding.UTF8

            Dim dn = TryDownload($"{SERVER_BASE}{적용년도}/informdn_lanlenix.txt", wc)
            ' Applies the same "no" switch-off rule as NoticeShowable, but downloads the notices
            ' itself instead of using FetchUpdateInfo.
            If dn.Length > 0 AndAlso Not dn.Trim().StartsWith("no") Then
                EduMsg.Show(dn, "안내사항", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Dim j = TryDownload($"{SERVER_BASE}{적용년도}/inform_lanlenix.txt", wc)
            wc.Dispose()
            If j.Length > 0 AndAlso Not j.Trim().StartsWith("no") Then
                EduMsg.Show(j, "공지사항", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

        ''' <summary>업데이터 실행 → 프로그램 종료. (확인 메시지 없이 즉시 진행)</summary>
        Public Sub LaunchUpdater()
            ' The updater must sit in the application's startup folder.
            Dim updaterPath = System.IO.Path.Combine(Application.StartupPath, "LanleNix_new_Updater.exe")
            If System.IO.File.Exists(updaterPath) Then
                Try
                    Process.Start(updaterPath, "S")
                Catch ex As Exception
                    EduMsg.Show("업데이터 실행 실패: " & ex.Message, "오류",
                                MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return
                End Try
                ' Application.Exit closes the forms and Environment.Exit(0) then ends the process
                ' at once; on a launch failure the method returns earlier and the program keeps
                ' running.
                Application.Exit()
                Environment.Exit(0)
            Else
                EduMsg.Show("업데이터 파일을 찾을 수 없습니다:" & Environment.NewLine & updaterPath,
                            "업데이터 없음", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
        End Sub

        ''' <summary>수동 업데이트 — 내 버전/서버 버전 대조 표시 후 확인 시 업데이터 실행.</summary>
        Public Sub ForceUpdate()
            Dim info = FetchUpdateInfo()
            Dim semiMessage As String
            If Not info.VerOk Then
                ' With no server version, the raw MyVer text is shown instead of the parsed Local
                ' value.
                semiMessage = $"내 버전 : {AppSettings.MyVer}" & Environment.NewLine &
                              "서버 버전 : 인터넷이 안 돼 확인하지 못했습니다"
            ElseIf info.Local < info.Server Then
                semiMessage = $"내 버전 : {info.Local}" & Environment.NewLine &
                              $"서버 버전 : {info.Server}   ← 새 버전이 있습니다"
            Else
                semiMessage = $"내 버전 : {info.Local}" & Environment.NewLine &
                              $"서버 버전 : {info.Server}   — 이미 최신입니다"
            End If
            ' Answering Yes launches the updater whatever the version comparison says.
            Dim kk = EduMsg.Show(semiMessage & Environment.NewLine & Environment.NewLine &
                                 "프로그램을 닫고 새로 받습니다. 계속할까요?",
                                 "수동 업데이트", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If kk = DialogResult.Yes Then
                LaunchUpdater()
            End If
        End Sub

        Private Function SchoolNameForUpdate() As String
            Try
                ' The configured school name is used unless it is blank or equal to the one
                ' excluded name; only then is the registry consulted.
                If Not String.IsNullOrWhiteSpace(AppSettings.gSchool) AndAlso
                   AppSettings.gSchool <> "이지에듀" Then
                    Return AppSettings.gSchool.Trim()
                End If
            Catch
            End Try
            Try
                ' Registry.GetValue returns Nothing when the key is missing and the given default
                ' "" when the value is missing.
                Dim o = Microsoft.Win32.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether", "학교명", "")
                If o IsNot Nothing Then Return o.ToString().Trim()
            Catch
            End Try
            ' An empty result means no school is known, which FetchUpdateInfo treats as not a test
            ' school.
            Return ""
        End Function

        Private Function TryDownload(url As String, wc As WebClient) As String
            Try
                ' Any download error, network or HTTP, yields "" instead of an exception.
                Return wc.DownloadString(url)
            Catch
                Return ""
            End Try
        End Function

    End Module

End Namespace
