Imports System.Data.SQLite
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Data
    Partial Public Class EasyEduDb

        Public Shared Event HangsaChanged As HangsaChangedEventHandler
        Public Shared Event 학사공휴Changed As 학사공휴ChangedEventHandler
        Public Shared Event 전담Changed As 전담ChangedEventHandler
        Public Shared Event 비교과Changed As 비교과ChangedEventHandler
        Public Shared Event 시수조정Changed As 시수조정ChangedEventHandler
        Public Shared Event 교육과정과목Changed As 교육과정과목ChangedEventHandler
        Public Shared Event 교육과정Changed As 교육과정ChangedEventHandler
        Public Shared Event 연간시간표Changed As 연간시간표ChangedEventHandler
        Public Shared Event 연간시간표Live As 연간시간표LiveEventHandler

        Public Shared Sub RaiseHangsaChanged(학년 As Integer)
            RaiseEvent HangsaChanged(학년)
        End Sub

        Public Shared Sub Raise학사공휴Changed()
            RaiseEvent 학사공휴Changed()
        End Sub

        Public Shared Sub Raise전담Changed(학년 As Integer, 반 As Integer)
            RaiseEvent 전담Changed(학년, 반)
        End Sub

        Public Shared Sub Raise비교과Changed()
            RaiseEvent 비교과Changed()
        End Sub

        Public Shared Sub Raise시수조정Changed(학년 As Integer)
            RaiseEvent 시수조정Changed(학년)
        End Sub

        Public Shared Sub Raise교육과정과목Changed(학년 As Integer, 과목명 As String)
            RaiseEvent 교육과정과목Changed(학년, 과목명)
        End Sub

        Public Shared Sub Raise교육과정Changed(학년 As Integer)
            RaiseEvent 교육과정Changed(학년)
        End Sub

        Public Shared Sub Raise연간시간표Changed(학년 As Integer, 반 As Integer)
            RaiseEvent 연간시간표Changed(학년, 반)
        End Sub

        Public Shared Sub Raise연간시간표Live(학년 As Integer, 반 As Integer, 과목명 As String, entries As List(Of Modules.YearTime.YearGridEntry))
            RaiseEvent 연간시간표Live(학년, 반, 과목명, entries)
        End Sub

        Private Shared _dbPath As String = ""

        ' ═══ [시험 모드] DB 격리 — 메인 실 DB 보호 ═══
        ' EASYEDU_TESTRUN=1 로 실행하면 DB 경로를 Temp\EasyEdu_TestRun\{PID}\ 샌드박스 복사본으로
        ' 리다이렉트한다. 일반 사용 경로는 이 블록과 무관하게 동작 불변.
        Private Shared _testRunMode As Integer = -1          ' -1 미판정 / 0 일반 / 1 시험
        Private Shared _sandboxDir As String = ""            ' Temp\EasyEdu_TestRun\{PID}
        Private Shared _realDbPath As String = ""            ' 리다이렉트 전 원천 경로
        Private Shared _masterDbPath As String = ""          ' Master DB 경로
        Private Shared _masterInit As Boolean = False

        Public Shared ReadOnly Property DbPath As String
            Get
                Return _dbPath
            End Get
        End Property

        Private Shared ReadOnly Property ConnStr As String
            Get
                ' This is built from _dbPath on each use, so connections opened after the redirect
                ' go to the sandbox file.
                Return $"Data Source={_dbPath};Version=3;UTF8Encoding=True;"
            End Get
        End Property

        Public Shared Property TestRunMode As Boolean
            Get
                ' The environment variable is read once and cached. After the setter runs, it is
                ' never read again. Only the exact trimmed value "1" turns on test mode, and a
                ' failed read counts as normal mode.
                If _testRunMode < 0 Then
                    Dim v As String = ""
                    Try : v = If(Environment.GetEnvironmentVariable("EASYEDU_TESTRUN"), "").Trim() : Catch : End Try
                    _testRunMode = If(v = "1", 1, 0)
                End If
                Return _testRunMode = 1
            End Get
            Set(value As Boolean)
                _testRunMode = If(value, 1, 0)
            End Set
        End Property

        ' 샌드박스 리다이렉트 전의 실 DB 경로.
        ' 일반 모드: _realDbPath 공백 → _dbPath 반환. 시험 모드: 실 DB 경로 반환.
        Public Shared ReadOnly Property RealDbPath As String
            Get
                Return If(_realDbPath <> "", _realDbPath, _dbPath)
            End Get
        End Property

        Private Shared Sub ApplyTestRunRedirect()
            Try
                ' This runs once per process. The purge and the ProcessExit handler are registered
                ' only on the first call, even if the redirect is applied again.
                If _sandboxDir = "" Then
                    _sandboxDir = Path.Combine(Path.GetTempPath(), "EasyEdu_TestRun", Process.GetCurrentProcess().Id.ToString())
                    ' 종료 안전망: 이전 실행의 24시간 초과 잔재를 정리하고, 종료 시 이번 샌드박스를 지운다.
                    PurgeOldSandboxes()
                    AddHandler AppDomain.CurrentDomain.ProcessExit, AddressOf CleanupSandbox
                End If
                If Not Directory.Exists(_sandboxDir) Then Directory.CreateDirectory(_sandboxDir)

                ' 사용자 DB → 샌드박스 복사본(없으면 빈 파일로 생성)
                Dim sandUser As String = Path.Combine(_sandboxDir, Path.GetFileName(_realDbPath))
                ' The real DB is copied only when no sandbox copy exists yet. A repeated redirect
                ' in the same process keeps the edits already made in the sandbox.
                If Not File.Exists(sandUser) AndAlso File.Exists(_realDbPath) Then
                    File.Copy(_realDbPath, sandUser, True)
                End If
                If Not File.Exists(sandUser) Then SQLiteConnection.CreateFile(sandUser)

                ' Master DB → 샌드박스 복사본(없을 때만)
                Dim sandMaster As String = Path.Combine(_sandboxDir, "EasyEduMaster.db")
                ' If the master DB is absent, nothing is copied, but _masterDbPath still switches
                ' to the sandbox path below.
                If Not File.Exists(sandMaster) AndAlso File.Exists(_masterDbPath) Then
                    File.Copy(_masterDbPath, sandMaster, True)
                End If

                ' The paths switch only after every copy succeeds. If any step throws, _dbPath
                ' stays on the real file.
                _dbPath = sandUser
                _masterDbPath = sandMaster
                Debug.WriteLine($"[시험모드] DB 격리: {_dbPath}")
            Catch ex As Exception
                Debug.WriteLine($"[시험모드] DB 격리 실패(실 DB 사용 위험): {ex.Message}")
                Throw
            End Try
        End Sub

        Private Shared Sub CleanupSandbox(sender As Object, e As EventArgs)
            Try
                ' Pooled SQLite connections keep the file open. Clearing the pools first lets
                ' Directory.Delete remove the sandbox, and failures are ignored.
                SQLiteConnection.ClearAllPools()
                If _sandboxDir <> "" AndAlso Directory.Exists(_sandboxDir) Then
                    Directory.Delete(_sandboxDir, True)
                End If
            Catch
            End Try
        End Sub

        ' Temp\EasyEdu_TestRun 아래에서 24시간 넘게 갱신되지 않은 샌드박스 잔재를 정리한다.
        Private Shared Sub PurgeOldSandboxes()
            Try
                Dim root As String = Path.Combine(Path.GetTempPath(), "EasyEdu_TestRun")
                If Not Directory.Exists(root) Then Return
                For Each d As String In Directory.GetDirectories(root)
                    Try
                        ' A sandbox counts as stale once the folder's last write is more than one
                        ' day old. A folder that fails to delete is skipped.
                        If New DirectoryInfo(d).LastWriteTime < DateTime.Now.AddDays(-1) Then
                            Directory.Delete(d, True)
                        End If
                    Catch
                    End Try
                Next
            Catch
            End Try
        End Sub

        Public Shared Sub Initialize(basePath As String)
            Dim dataDir As String = Path.Combine(basePath, "0내자료")
            If Not Directory.Exists(dataDir) Then Directory.CreateDirectory(dataDir)

            _dbPath = Path.Combine(dataDir, "EasyEdu" & AppSettings.gYear & "_My.db")

            ' Master DB 경로 설정
            _masterDbPath = Path.Combine(basePath, "프로그램자료", "EasyEduMaster.db")

            ' A missing file for this year is copied from the file named for gYearInt minus one.
            ' Any failure falls through to the built-in seed.
            If Not File.Exists(_dbPath) Then
                ' 전년도 파일에서 복사
                Try
                    Dim prevYear As Integer = AppSettings.gYearInt - 1
                    Dim prevPath As String = Path.Combine(dataDir, $"EasyEdu{prevYear}_My.db")

                    If File.Exists(prevPath) Then
                        File.Copy(prevPath, _dbPath)
                    End If
                Catch
                End Try
            End If

            If Not File.Exists(_dbPath) Then
                Try
                    Dim asm As Reflection.Assembly = Reflection.Assembly.GetExecutingAssembly()
                    Dim resourceNames() As String = asm.GetManifestResourceNames()
                    ' The exact year seed is tried first. The fallback takes the first
                    ' seed_my_*.db in resource order, which can belong to another year.
                    Dim seedName As String = resourceNames.FirstOrDefault(Function(n) n.EndsWith($"seed_my_{AppSettings.gYear}.db", StringComparison.OrdinalIgnoreCase))
                    If seedName Is Nothing Then
                        ' 폴백: 이름만 매칭
                        seedName = asm.GetManifestResourceNames().FirstOrDefault(Function(n) n.Contains("seed_my_") AndAlso n.EndsWith(".db", StringComparison.OrdinalIgnoreCase))
                    End If
                    If seedName IsNot Nothing Then
                        Using resourceStream As Stream = asm.GetManifestResourceStream(seedName)
                            If resourceStream IsNot Nothing Then
                                ' FileMode.Create truncates. If the copy throws, the partial file
                                ' is deleted so the step below creates an empty database instead.
                                Using fs As New FileStream(_dbPath, FileMode.Create, FileAccess.Write)
                                    resourceStream.CopyTo(fs)
                                End Using
                            End If
                        End Using
                    End If
                Catch ex As Exception
                    ' 복사 실패 시 빈 파일 삭제 후 CreateFile 로 대체
                    Try
                        If File.Exists(_dbPath) Then File.Delete(_dbPath)
                    Catch
                    End Try
                End Try
            End If

            ' This is reached only when neither the previous year nor a seed produced a file.
            ' CreateTables then builds the schema from nothing.
            If Not File.Exists(_dbPath) Then
                SQLiteConnection.CreateFile(_dbPath)
            End If

            ' ─── 시험 모드(EASYEDU_TESTRUN=1) 가동 시 DB 경로를 샌드박스로 리다이렉트 ───
            ' CreateTables·Migrate학반학년0 이 샌드박스 복사본에만 수행되도록 여기서 처리한다.
            _realDbPath = _dbPath
            ' Test mode skips the backup and redirects before CreateTables and Migrate학반학년0.
            ' Schema changes and migrations then touch only the sandbox copy, and the real file
            ' keeps the path saved in _realDbPath.
            If TestRunMode Then
                ApplyTestRunRedirect()
            Else
                BackupDatabase(basePath)
            End If

            Using conn As New SQLiteConnection(ConnStr)
                conn.Open()
                CreateTables(conn)
            End Using

            Migrate학반학년0()

            ' 바슬즐 분리 모드를 메모리에 로드.
            ' 1~2학년은 학년별 키 우선 → 없으면 학교 단일 키.
            Try
                Dim absv As String = ""
                ' Only grades 1–2 have a per-grade key. Other grades, and an empty per-grade
                ' value, use the school key, which defaults to "0" (not split).
                If AppSettings.gHaknyun >= 1 AndAlso AppSettings.gHaknyun <= 2 Then
                    absv = EasyEduDb.GetSetting("바슬즐분리_" & AppSettings.gYear & "_" & AppSettings.gHaknyun, "")
                End If
                If absv <> "" Then
                    AppSettings.gBaSeulJeulSplit = (absv = "1")
                Else
                    AppSettings.gBaSeulJeulSplit = (EasyEduDb.GetSetting("바슬즐분리_" & AppSettings.gYear, "0") = "1")
                End If
            Catch
            End Try

            ' 창의적 체험활동 분리 모드 로드
            Try
                ' This defaults to split ("1"), unlike the 바슬즐 mode above.
                AppSettings.gChangcheSplit = (Read창체분리() = "1")
            Catch
            End Try
        End Sub

        ''' <summary>현재 창체 분리 설정값 읽기("1"=분리, "0"=통합).
        ''' 우선순위: (1) 학년별 키 → (2) 학교 단일 키(구버전) → (3) 기본 "1".</summary>
        Public Shared Function Read창체분리() As String
            Try
                ' 1단계: 학년별 키
                If AppSettings.gHaknyun >= 1 AndAlso AppSettings.gHaknyun <= 6 Then
                    Dim k As String = GetSetting("창체분리_" & AppSettings.gYear & "_" & CStr(AppSettings.gHaknyun), "")
                    If k <> "" Then Return k
                End If
                ' 2단계: 학교 단일 키(구버전 호환용 통합값)
                Dim [single] As String = GetSetting("창체분리_" & AppSettings.gYear, "1")
                ' A school key stored as an empty string is treated as the default "1".
                If [single] = "" Then Return "1"
                Return [single]
            Catch
                Return "1"
            End Try
        End Function

        ''' <summary>창의적 체험활동 분리(True=분리/False=통합)를 저장.
        ''' allGrades=True 이면 1~6 학년별 키와 학교 단일 키를 모두 갱신하고 연계DB에 알림 없이 반영한다.
        ''' 그 외에는 해당 학년 키를 갱신해 연계DB에 반영하고, 사용자 학년이거나 사용자 학년이
        ''' 미설정일 때만 학교 단일 키와 전역값을 갱신한다.</summary>
        Public Shared Sub Save창체분리(hak As Integer, isSplit As Boolean, Optional allGrades As Boolean = False, Optional 알림 As Boolean = False)
            Dim setting As String = If(isSplit, "1", "0")
            Dim nextKey As String = ""
            Try
                ' The all-grades path always pushes with notification off, whatever 알림 is.
                If allGrades Then
                    ' 전 학년에 동시 적용 — 1~6 학년별 키를 모두 동일 값으로 갱신 + 학교
                    ' 단일 키(구버전 통합값) + 전역도 동일하게 갱신. 알림 없음.
                    For i As Integer = 1 To 6
                        EasyEduDb.SetSetting("창체분리_" & AppSettings.gYear & "_" & i, setting)
                        ' 연계DB 동기화 — 1~6 모두
                        GradeAgreement.Push("창체분리", i, setting, False)
                    Next
                    ' 학교 단일 키 (구버전 조회 대비)
                    EasyEduDb.SetSetting("창체분리_" & AppSettings.gYear, setting)
                    AppSettings.gChangcheSplit = isSplit
                    Return
                End If

                Dim target As Integer = hak
                ' If both hak and the user's grade are outside 1–6, no grade key is written. The
                ' school key is still updated in that case, because target then equals the user's
                ' grade.
                If target < 1 OrElse target > 6 Then target = AppSettings.gHaknyun

                ' ── ① 학년별 키 (+ 연계DB 동기화) ──
                If target >= 1 AndAlso target <= 6 Then
                    nextKey = "창체분리_" & AppSettings.gYear & "_" & CStr(target)
                    EasyEduDb.SetSetting(nextKey, setting)
                    GradeAgreement.Push("창체분리", target, setting, 알림)
                End If

                ' ── ② 학교 단일 키 (구버전 호환) — 사용자 학년 == target 또는
                '              사용자 학년 미설정(0 이하)일 때만 갱신.
                If target = AppSettings.gHaknyun OrElse AppSettings.gHaknyun <= 0 Then
                    EasyEduDb.SetSetting("창체분리_" & AppSettings.gYear, setting)
                    AppSettings.gChangcheSplit = isSplit
                End If
            Catch ex As Exception
                ' Keys already written before the exception are not rolled back. The failure is
                ' appended to changche_mode.log beside the executable, and a logging failure is
                ' ignored.
                Try
                    Dim logPath As String = IO.Path.Combine(Application.StartupPath, "changche_mode.log")
                    Dim logLine As String = String.Format("{0:HH:mm:ss} Save창체분리(hak={1}, split={2}) 실패: {3}", DateTime.Now, hak, isSplit, ex.Message)
                    IO.File.AppendAllText(logPath, logLine & Environment.NewLine, New System.Text.UTF8Encoding(True))
                Catch
                End Try
            End Try
        End Sub

        Public Shared Function GetBackupDir() As String
            ' This depends on _dbPath. In test mode it points inside the sandbox, and the folder
            ' is deleted with it on exit.
            Dim dbDir As String = Path.GetDirectoryName(_dbPath)
            Return Path.Combine(dbDir, "DB백업")
        End Function

        ' 백업 폴더 열기 (탐색기)
        Public Shared Sub OpenBackupFolder()
            Dim backupDir As String = GetBackupDir()
            If Not Directory.Exists(backupDir) Then
                Directory.CreateDirectory(backupDir)
            End If
            Process.Start("explorer.exe", backupDir)
        End Sub


    End Class

End Namespace
