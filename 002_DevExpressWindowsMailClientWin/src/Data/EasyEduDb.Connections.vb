' Manages the SQLite database files: it copies the main database to timestamped backups, restores
' it from a backup, and opens connections to it and to a separate master database in the same
' folder. The master connection creates that file when it is absent. On the first call in the
' process, which a shared flag tracks, it builds the 주간부록 and 교육과정원본 tables. It then copies legacy
' 교육과정원본 rows from the main database when the master table is empty. Failures in backup, restore
' and migration go to debug output and come back as False or an empty string, or are ignored,
' instead of being thrown.
Imports System.Data.SQLite
Imports System.IO

Namespace Data
Partial Public Class EasyEduDb

    Public Shared Function RestoreFromBackup(backupFilePath As String) As Boolean
        Try
            ' A missing backup returns False before the current database is touched.
            If Not File.Exists(backupFilePath) Then Return False
            ' The live file is moved aside to "<path>.old", replacing any earlier one, so a failed
            ' copy can be rolled back.
            Dim oldPath = _dbPath & ".old"
            If File.Exists(oldPath) Then File.Delete(oldPath)
            File.Move(_dbPath, oldPath)
            Try
                File.Copy(backupFilePath, _dbPath, True)
            Catch
                ' Rollback removes any partial copy and moves the old file back, then rethrows so
                ' the outer handler logs it and returns False.
                If File.Exists(_dbPath) Then File.Delete(_dbPath)
                File.Move(oldPath, _dbPath)
                Throw
            End Try
            Return True
        Catch ex As Exception
            Debug.WriteLine($"DB 복원 실패: {ex.Message}")
            Return False
        End Try
    End Function

    ''' <summary>앱 시작 시 자동 DB 백업 — basePath는 기존 호환용 (실제로는 backupDir 사용)</summary>
    Private Shared Sub BackupDatabase(basePath As String)
        Try
            ' With no database file there is nothing to back up, so this returns silently.
            If Not File.Exists(_dbPath) Then Return
            Dim backupDir As String = GetBackupDir()
            If Not Directory.Exists(backupDir) Then Directory.CreateDirectory(backupDir)

            ' The timestamp has minute precision and overwrite is False, so a second start in the
            ' same minute makes Copy throw; the catch then also skips the pruning below.
            Dim timestamp As String = DateTime.Now.ToString("yyyyMMdd_HHmm")
            Dim backupPath As String = Path.Combine(backupDir, $"EasyEdu{AppSettings.gYear}_{timestamp}.db")
            File.Copy(_dbPath, backupPath, False)

            ' The pattern matches both automatic and manual backups for the current gYear, so old
            ' manual backups are pruned too.
            Dim files = Directory.GetFiles(backupDir, $"EasyEdu{AppSettings.gYear}_*.db")
            For Each f In files
                Dim fi As New FileInfo(f)
                ' CreationTime is compared with now minus 30 days; run at 10:00 on the 31st, it
                ' deletes files created before 10:00 on the 1st.
                If fi.CreationTime < DateTime.Now.AddDays(-30) Then fi.Delete()
            Next
        Catch ex As Exception
            Debug.WriteLine($"DB 백업 실패: {ex.Message}")
        End Try
    End Sub

    ''' <summary>수동 백업</summary>
    Public Shared Function BackupDatabase() As String
        Try
            ' An empty string is the only "no backup" signal, both when no database exists and on
            ' any failure.
            If Not File.Exists(_dbPath) Then Return ""
            Dim backupDir As String = GetBackupDir()
            If Not Directory.Exists(backupDir) Then Directory.CreateDirectory(backupDir)
            ' Seconds are included and overwrite is True, so two calls within the same second
            ' leave one file.
            Dim timestamp As String = DateTime.Now.ToString("yyyyMMdd_HHmmss")
            Dim backupPath As String = Path.Combine(backupDir, $"EasyEdu{AppSettings.gYear}_{timestamp}.db")
            File.Copy(_dbPath, backupPath, True)
            Return backupPath
        Catch ex As Exception
            Debug.WriteLine($"수동 DB 백업 실패: {ex.Message}")
            Return ""
        End Try
    End Function

    Public Shared Function GetConnection() As SQLiteConnection
        ' The connection is returned open; the caller owns it and must dispose it.
        Dim conn As New SQLiteConnection(ConnStr)
        conn.Open()
        Try
            ' busy_timeout makes SQLite wait up to 5000 ms for a lock instead of failing at once;
            ' if setting it fails, the connection is still returned.
            Using cmdT As New SQLiteCommand("PRAGMA busy_timeout=5000", conn)
                cmdT.ExecuteNonQuery()
            End Using
        Catch
        End Try
        Return conn
    End Function

    Public Shared ReadOnly Property MasterDbPath As String
        Get
            ' The path is derived once from _dbPath's folder and cached; while _dbPath is still
            ' empty, the stored value is returned unchanged.
            If _masterDbPath = "" AndAlso _dbPath <> "" Then
                _masterDbPath = Path.Combine(Path.GetDirectoryName(_dbPath), "EasyEduMaster.db")
            End If
            Return _masterDbPath
        End Get
    End Property

    Public Shared Function GetMasterConnection() As SQLiteConnection
        Dim masterPath = MasterDbPath
        If Not File.Exists(masterPath) Then
            SQLiteConnection.CreateFile(masterPath)
        End If
        Dim conn As New SQLiteConnection($"Data Source={masterPath};Version=3;UTF8Encoding=True;")
        conn.Open()
        ' The flag is set even when InitMasterDb throws, so a failed initialisation is not retried
        ' in this process.
        If Not _masterInit Then
            Try
                InitMasterDb(conn)
            Catch ex As Exception
                Debug.WriteLine($"InitMasterDb: {ex.Message}")
            End Try
            _masterInit = True
        End If
        Return conn
    End Function

    Private Shared Sub InitMasterDb(conn As SQLiteConnection)
        ' 주간부록 테이블
        Using cmd As New SQLiteCommand("CREATE TABLE IF NOT EXISTS 주간부록 (id INTEGER PRIMARY KEY AUTOINCREMENT, 카테고리 TEXT NOT NULL, 타입 TEXT NOT NULL, 순서 INTEGER DEFAULT 0, 내용 TEXT NOT NULL, 출처 TEXT DEFAULT '', 수정일 TEXT DEFAULT (datetime('now','localtime')));", conn)
            cmd.ExecuteNonQuery()
        End Using
        ' This runs only after the 주간부록 table is guaranteed to exist.
        Ensure주간부록보강(conn)

        ' 교육과정원본 테이블
        Using cmd2 As New SQLiteCommand("CREATE TABLE IF NOT EXISTS 교육과정원본 (id INTEGER PRIMARY KEY AUTOINCREMENT, 학년 INTEGER NOT NULL, 학기 TEXT NOT NULL, 교과코드 TEXT NOT NULL, 교과명 TEXT NOT NULL, 출판사 TEXT NOT NULL, 연도 TEXT NOT NULL, 데이터 TEXT, 출처 TEXT DEFAULT 'local', 수정일 TEXT DEFAULT (datetime('now','localtime')), UNIQUE(학년, 학기, 교과코드, 출판사, 연도));", conn)
            ' The UNIQUE constraint over five columns is what lets the migration's INSERT OR
            ' IGNORE skip duplicate rows.
            cmd2.ExecuteNonQuery()
        End Using

        ' 구버전 교육과정원본 → EasyEduMaster 마이그레이션
        MigrateLegacy교육과정원본(conn)
    End Sub

    ''' <summary>구버전: 본교DB 교육과정원본 → EasyEduMaster</summary>
    Private Shared Sub MigrateLegacy교육과정원본(masterConn As SQLiteConnection)
        Try
            Dim masterCount As Integer = 0
            Using cmdCount As New SQLiteCommand("SELECT COUNT(*) FROM 교육과정원본", masterConn)
                masterCount = Convert.ToInt32(cmdCount.ExecuteScalar())
            End Using
            ' Migration runs only while the master table is empty, so once rows exist it never
            ' copies again.
            If masterCount > 0 Then Return

            Using localConn As New SQLiteConnection(ConnStr)
                localConn.Open()
                Dim dt As New DataTable()
                ' If the main database has no legacy table, the SELECT throws and the migration
                ' ends quietly.
                Try
                    Using cmd As New SQLiteCommand("SELECT 학년,학기,교과코드,교과명,출판사,연도,데이터,출처 FROM 교육과정원본", localConn)
                        Using da As New SQLiteDataAdapter(cmd)
                            da.Fill(dt)
                        End Using
                    End Using
                Catch
                    Return
                End Try
                If dt.Rows.Count = 0 Then Return

                ' All inserts share one transaction; an exception before Commit disposes it
                ' uncommitted, so no partial set is kept.
                Using tx = masterConn.BeginTransaction()
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand("INSERT OR IGNORE INTO 교육과정원본 (학년,학기,교과코드,교과명,출판사,연도,데이터,출처) VALUES (@y,@h,@c,@cn,@p,@yr,@d,@src)", masterConn, tx)
                            cmd.Parameters.AddWithValue("@y", row("학년"))
                            cmd.Parameters.AddWithValue("@h", row("학기"))
                            cmd.Parameters.AddWithValue("@c", row("교과코드"))
                            cmd.Parameters.AddWithValue("@cn", row("교과명"))
                            cmd.Parameters.AddWithValue("@p", row("출판사"))
                            cmd.Parameters.AddWithValue("@yr", row("연도"))
                            ' A NULL 데이터 becomes an empty string, and a NULL 출처 becomes "local",
                            ' the same as the column default.
                            cmd.Parameters.AddWithValue("@d", If(IsDBNull(row("데이터")), "", row("데이터")))
                            cmd.Parameters.AddWithValue("@src", If(IsDBNull(row("출처")), "local", row("출처")))
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    tx.Commit()
                End Using
            End Using
        Catch ex As Exception
            Debug.WriteLine($"MigrateLegacy교육과정원본: {ex.Message}")
        End Try
    End Sub

    ''' <summary>구버전 주간부록 데이터가 본교DB에 남아있다면 EasyEduMaster로 이관</summary>
    Private Shared Sub MigrateLegacy주간부록(masterConn As SQLiteConnection)
        Try
            Dim masterCount As Integer = 0
            Using cmdCount As New SQLiteCommand("SELECT COUNT(*) FROM 주간부록", masterConn)
                masterCount = Convert.ToInt32(cmdCount.ExecuteScalar())
            End Using
            ' 주간부록 has no unique constraint and the insert below is plain, so this empty-table
            ' check alone prevents a second copy.
            If masterCount > 0 Then Return

            Using localConn As New SQLiteConnection(ConnStr)
                localConn.Open()
                Dim dt As New DataTable()
                Try
                    Using cmd As New SQLiteCommand("SELECT 카테고리,타입,순서,내용,출처 FROM 주간부록", localConn)
                        Using da As New SQLiteDataAdapter(cmd)
                            da.Fill(dt)
                        End Using
                    End Using
                Catch
                    Return
                End Try
                If dt.Rows.Count = 0 Then Return

                Using tx = masterConn.BeginTransaction()
                    For Each row As DataRow In dt.Rows
                        Using cmd As New SQLiteCommand("INSERT INTO 주간부록 (카테고리,타입,순서,내용,출처) VALUES (@c,@t,@o,@n,@s)", masterConn, tx)
                            cmd.Parameters.AddWithValue("@c", row("카테고리"))
                            cmd.Parameters.AddWithValue("@t", row("타입"))
                            cmd.Parameters.AddWithValue("@o", row("순서"))
                            cmd.Parameters.AddWithValue("@n", row("내용"))
                            ' 출처 is passed as read, including DBNull, unlike the 교육과정원본 migration.
                            cmd.Parameters.AddWithValue("@s", row("출처"))
                            cmd.ExecuteNonQuery()
                        End Using
                    Next
                    ' Any error in this method is swallowed without logging.
                    tx.Commit()
                End Using
            End Using
        Catch
        End Try
    End Sub
End Class
End Namespace
