' Rebuilds one year's rows of a curriculum table in the master SQLite database from spreadsheet
' files on disk. RebuildMaster2026 first backs up the database file and a seed folder. It then
' logs per-grade row counts, deletes the year's rows and compacts the file. Next it walks grade
' folders 1 to 6, parses each .ss7 file name, filters it through GetWhitelist, converts the sheet
' to JSON and saves it. The content root is a fixed source folder when that folder has both the
' grade-1 and grade-6 subfolders, and ResolveContentRoot otherwise. All progress collects in one
' StringBuilder that WriteLog appends to a log file, and failures come back as a status string.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SQLite
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Modules

    ''' <summary>
    ''' 마스터 교육과정원본(EasyEduMaster.db) 재구축 — ⚠️ 일회용(2026년 입력 완료 후 삭제 예정)
    ''' 기존 2026년 원본을 전부 삭제 후, 폴더에 실제로 존재하는 .ss7을 whitelist로 재적재.
    ''' 생성기(CurriculumBuilder)가 더는 생성하지 않는 .ss7은 임포트하지 않는다.
    ''' </summary>
    Public Module CurriculumRebuild2026

        ''' <summary>
        ''' 2026년 학년별 화이트리스트 — 실제 ss7 폴더에 존재하는 과목만.
        ''' 쪽지/문서/학폭/시보고는 교육과정이 아님. 갈 과목이 정해지면 여기서 추가.
        ''' </summary>
        Private Function GetWhitelist(grade As Integer) As HashSet(Of String)
            ' Any grade of 2 or lower gets this fixed set. A new set is built on every call, so
            ' the caller can change it without affecting later calls.
            If grade <= 2 Then
                Return New HashSet(Of String) From {"국", "수", "바", "슬", "즐", "통", "학", "종", "입", "자", "동", "진", "기"}
            End If
            ' Grades 3 and 4 get exactly this base set. A file for grade 4 whose code is only
            ' added below is therefore counted as a whitelist reject.
            Dim wl As New HashSet(Of String) From {"국", "사", "도", "수", "과", "체", "음", "미", "영", "학", "종", "자", "동", "진", "기"}
            If grade >= 5 Then wl.Add("실") ' 실과는 5·6학년만
            Return wl
        End Function

        ' ── 0SETUPNEW 최신 원본 작업 폴더 (사용자 명시 2026-07-02) ──
        ' LINKDATA/NEW 집합(6개)의 최신 부모 작업 폴더. 마스터 재구축은 항상 이 폴더를
        ' 최우선으로 사용한다. 이 폴더가 존재하면 ResolveContentRoot(과거 파일 우선)를
        ' 사용하지 않는 이유: 6·8·9자리 과목이 NEW 2자리 과목의 과거 파일을 끌어와
        ' 출판사 매핑을 ss7로부터 읽는 로직에서 출판사가 뒤섞이는 것을 원천 차단.
        Private Const SETUPNEW_SOURCE_ROOT As String = "C:\0SETUPNEW\Source"

        ''' <summary>기존 ResolveContentRoot 로직을 재사용하여 콘텐츠 루트 탐색.
        ''' 단, 호출부에서 SETUPNEW_SOURCE_ROOT 를 먼저 확인하므로 폴백 경로.</summary>
        Private Function ResolveContentRoot(startPath As String) As String
            ' The loop runs i from 0 to 6, so it checks startPath and up to six of its ancestors:
            ' seven directories at most.
            Dim current As String = startPath
            For i = 0 To 6
                ' 1학년교육과정 + 6학년교육과정 폴더 존재 여부로 루트 확인
                If Directory.Exists(Path.Combine(current, "1학년교육과정")) AndAlso
                   Directory.Exists(Path.Combine(current, "6학년교육과정")) Then
                    Return current
                End If
                Dim parent As String = Path.GetDirectoryName(current)
                ' GetDirectoryName returns Nothing at a drive root, so the walk stops there
                ' instead of looping on the same path.
                If parent Is Nothing OrElse parent = current Then Exit For
                current = parent
            Next
            ' When no directory qualifies, startPath is returned unchanged. If it lacks the grade
            ' folders, every grade is skipped later and zero rows are loaded, with no error
            ' raised.
            Return startPath
        End Function

        ''' <summary>
        ''' 2026년 원본 재구축 (학년별 whitelist 필터).
        ''' 1) 마스터DB 백업 + seed 백업
        ''' 2) DB에서 해당 연도 행 전부 삭제 + VACUUM
        ''' 3) 학년별 whitelist 필터 적용하여 재적재 (ss7 파싱)
        ''' 4) 검사표 로그 (학년×교과 행수, 내용있는행 수)
        ''' </summary>
        Public Function RebuildMaster2026(basePath As String, year As String) As String
            ' The log lives in the application directory and is appended to, so repeated runs
            ' accumulate in the same file.
            Dim logPath As String = Path.Combine(AppContext.BaseDirectory, "rebuildmaster.log")
            Dim log As New StringBuilder()
            ' One timestamp names both the database backup and the seed backup, so the two copies
            ' from one run can be matched.
            Dim timestamp = DateTime.Now.ToString("yyyyMMdd_HHmmss")

            log.AppendLine("=== 마스터 교육과정원본 재구축 (rebuildmaster) — ⚠️ 일회용(2026) ===")
            log.AppendLine("시각    : " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            log.AppendLine("basePath: " & basePath)
            log.AppendLine("year    : " & year)

            Try
                ' ── 마스터DB 경로 ──
                Dim masterPath As String = EasyEduDb.MasterDbPath
                log.AppendLine("마스터DB: " & masterPath)

                ' A missing database returns here, before any backup is made or any row is
                ' deleted.
                If String.IsNullOrEmpty(masterPath) OrElse Not File.Exists(masterPath) Then
                    Dim msg = "재구축 실패: 마스터DB 없음(" & masterPath & ")"
                    log.AppendLine(msg)
                    WriteLog(logPath, log)
                    Return msg
                End If

                ' ── 1) 마스터DB 백업 ──
                Dim dbDir As String = Path.GetDirectoryName(masterPath)
                Dim dbBackupDir As String = Path.Combine(dbDir, "DB백업")
                If Not Directory.Exists(dbBackupDir) Then Directory.CreateDirectory(dbBackupDir)
                Dim dbBackupPath As String = Path.Combine(dbBackupDir, "EasyEduMaster_재구축전_" & timestamp & ".db")
                ' Overwrite is False. If a backup with the same second-resolution name already
                ' exists, Copy throws, the outer Catch returns a failure, and nothing is deleted
                ' because deletion happens later.
                File.Copy(masterPath, dbBackupPath, False)
                log.AppendLine("DB백업  : " & dbBackupPath)

                ' ── seed/ 폴더 백업 ──
                Dim seedPath As String = Path.Combine(basePath, "프로그램자료", "seed")
                If Directory.Exists(seedPath) Then
                    Dim seedBackupDir As String = Path.Combine(basePath, "프로그램자료", "seed_backup_" & timestamp)
                    Directory.CreateDirectory(seedBackupDir)
                    ' Only the top-level files of the seed folder are copied; subfolders are not
                    ' included in the backup.
                    For Each f In Directory.GetFiles(seedPath)
                        File.Copy(f, Path.Combine(seedBackupDir, Path.GetFileName(f)), False)
                    Next
                    log.AppendLine("seed백업: " & seedBackupDir)
                Else
                    log.AppendLine("seed백업: seed 폴더 없음 → skip")
                End If
                log.AppendLine()

                Dim deleted As Integer
                ' The snapshot, the delete and the VACUUM share this single connection, which is
                ' disposed before any file is parsed.
                Using masterConn As SQLiteConnection = EasyEduDb.GetMasterConnection()
                    ' ── 2) 삭제 전 스냅샷 ──
                    log.AppendLine("── 재구축 전 스냅샷 (연도=" & year & ") ──")
                    ' The snapshot runs before the delete, so the log keeps the per-grade counts
                    ' that are about to be removed.
                    Using cmdSnap As New SQLiteCommand(
                        "SELECT 학년, COUNT(*) FROM 교육과정원본 WHERE 연도=@yr GROUP BY 학년 ORDER BY 학년", masterConn)
                        cmdSnap.Parameters.AddWithValue("@yr", year)
                        Using rdr = cmdSnap.ExecuteReader()
                            While rdr.Read()
                                log.AppendLine("  " & rdr.GetValue(0).ToString() & "학년: " & rdr.GetValue(1).ToString() & "행")
                            End While
                        End Using
                    End Using

                    ' ── 3) 해당 연도 행 전부 삭제 ──
                    Using cmdDel As New SQLiteCommand("DELETE FROM 교육과정원본 WHERE 연도=@yr", masterConn)
                        cmdDel.Parameters.AddWithValue("@yr", year)
                        ' The deleted count is logged. This method never restores these rows; the
                        ' database backup made above is the copy to recover from.
                        deleted = cmdDel.ExecuteNonQuery()
                    End Using
                    log.AppendLine("삭제    : 연도=" & year & " → " & deleted & "행 삭제")

                    ' ── 4) VACUUM ──
                    Using cmdVac As New SQLiteCommand("VACUUM", masterConn)
                        ' VACUUM rewrites the database file to reclaim the space freed by the
                        ' delete.
                        cmdVac.ExecuteNonQuery()
                    End Using
                    log.AppendLine("VACUUM  : 완료")
                    log.AppendLine()
                End Using ' ── 재구축 DB 작업 핸들 분리(Dispose) — 이후 ss7 파일 파싱(파일 I/O)과 재적재가 핸들 없이 실행되어 DB 경합 제거 ──

                ' ── 5) 재적재 (학년별 whitelist) ──
                ' 콘텐츠 루트 결정: 0SETUPNEW 최신 원본(LINKDATA/NEW 6개) 작업 폴더가 있으면
                ' 그것을 최우선 사용. 과거 파일 우선 ResolveContentRoot 는 6·8·9자리 과목이
                ' 오염된 출판사 데이터를 끌어오는 원인이므로 폴백으로만 사용.
                Dim contentRoot As String
                ' All three checks must pass. A source folder that exists but lacks either grade
                ' folder falls back to ResolveContentRoot.
                If Directory.Exists(SETUPNEW_SOURCE_ROOT) AndAlso
                   Directory.Exists(Path.Combine(SETUPNEW_SOURCE_ROOT, "1학년교육과정")) AndAlso
                   Directory.Exists(Path.Combine(SETUPNEW_SOURCE_ROOT, "6학년교육과정")) Then
                    contentRoot = SETUPNEW_SOURCE_ROOT
                    log.AppendLine("소스루트: " & contentRoot & " (0SETUPNEW 최신 원본 — 사용자 확정)")
                Else
                    contentRoot = CurriculumRebuild2026.ResolveContentRoot(basePath)
                    log.AppendLine("소스루트: " & contentRoot & " (0SETUPNEW 없음 → ResolveContentRoot 폴백)")
                End If
                log.AppendLine()

                ' Example: "52학기과_abc" gives grade 5, semester code 2, type code 과 and report
                ' "abc". Only names with a single type character before the underscore match.
                Dim pattern1 As New Regex("^(\d)(\d)학기(.)_(.+)$")
                ' Example: "41학기수" gives grade 4, semester code 1 and type 수. Names containing an
                ' underscore cannot match this pattern.
                Dim pattern2 As New Regex("^(\d)(\d)학기([^_]+)$")
                Dim totalSaved As Integer = 0

                For grade = 1 To 6
                    Dim whitelist = GetWhitelist(grade)
                    Dim savedCount As Integer = 0
                    Dim skippedByWhitelist As Integer = 0
                    Dim skippedByPattern As Integer = 0
                    Dim failedCount As Integer = 0
                    Dim skippedNames = New SortedSet(Of String)

                    log.AppendLine("── " & grade & "학년 적재 ──")

                    ' [원본 전용] 원본 폴더만 사용
                    Dim contentPath1 = Path.Combine(contentRoot, grade & "학년교육과정", "교육과정내용")
                    ' Only the 원본 folder under each grade's content folder is scanned. If it is
                    ' missing, the grade loads nothing and no error is reported.
                    Dim srcPaths As String() = New String() {Path.Combine(contentPath1, "원본")}

                    For Each srcPath In srcPaths
                        If Not Directory.Exists(srcPath) Then Continue For
                        For Each ss7File In Directory.GetFiles(srcPath, "*.ss7")
                            Dim fileName = Path.GetFileNameWithoutExtension(ss7File)
                            Dim semCode As String = "", typeCode As String = "", report As String = ""

                            Dim match1 = pattern1.Match(fileName)
                            If match1.Success Then
                                ' The leading digit must equal the grade being loaded. A grade-3
                                ' file placed in the grade-4 folder is counted as a pattern
                                ' reject.
                                If Integer.Parse(match1.Groups(1).Value) <> grade Then
                                    skippedByPattern += 1
                                    Continue For
                                End If
                                semCode = match1.Groups(2).Value
                                typeCode = match1.Groups(3).Value
                                report = match1.Groups(4).Value
                            Else
                                Dim match2 = pattern2.Match(fileName)
                                If Not match2.Success Then
                                    skippedByPattern += 1
                                    Continue For
                                End If
                                If Integer.Parse(match2.Groups(1).Value) <> grade Then
                                    skippedByPattern += 1
                                    Continue For
                                End If
                                ' 1자리 과목: 핵심 1글자만 (N자리 과목 split 제외)
                                If match2.Groups(3).Value.Length <> 1 Then
                                    ' A name like "41학기수학" matches pattern2 but has a
                                    ' two-character code, so it is rejected here rather than
                                    ' saved.
                                    skippedByPattern += 1
                                    Continue For
                                End If
                                semCode = match2.Groups(2).Value
                                typeCode = match2.Groups(3).Value
                                ' Files without an underscore always get the report value "기본".
                                report = "기본"
                            End If

                            ' N자리 코드 → 대표글자 변환
                            If typeCode = "융" Then typeCode = "학"

                            ' [화이트리스트 필터]
                            If Not whitelist.Contains(typeCode) Then
                                ' Because 융 is rewritten to 학 before this check, it passes in
                                ' every grade. Any other code missing from the grade's set is
                                ' counted, and is listed once, in sorted order, in the summary.
                                skippedByWhitelist += 1
                                skippedNames.Add(typeCode)
                                Continue For
                            End If

                            ' Only semester code "1" maps to the first semester; any other digit,
                            ' including 0 or 3, becomes the second.
                            Dim semester As String = If(semCode = "1", "1학기", "2학기")
                            Dim subjectName As String = CurriculumSampleMigrator.GetSubjectFullName(typeCode)

                            ' A fresh hidden spread control is created for each file, used only to
                            ' open and read it, and disposed in Finally.
                            Dim sp As New FpSpread()
                            sp.Visible = False
                            sp.Size = New Size(100, 100)
                            Try
                                sp.Open(ss7File)
                                Dim json As String = CurriculumSampleMigrator.SpreadToJson(sp)

                                ' JSON equal to "{}" or shorter than 20 characters is counted as a
                                ' failure and is not saved.
                                If json = "{}" OrElse json.Length < 20 Then
                                    failedCount += 1
                                    log.AppendLine("  [내용없음] " & Path.GetFileName(ss7File))
                                Else
                                    ' Each saved row is tagged "rebuild" as its source.
                                    EasyEduDb.Save교육과정원본(grade, semester, typeCode, subjectName, report, year, json, "rebuild")
                                    savedCount += 1
                                End If
                            Catch ex As Exception
                                ' Per-file exceptions are caught here, so one bad file does not
                                ' stop the remaining files or grades.
                                failedCount += 1
                                log.AppendLine("  [오류] " & Path.GetFileName(ss7File) & ": " & ex.Message)
                            Finally
                                ' Dispose errors are swallowed so they cannot replace the outcome
                                ' already recorded for the file.
                                Try : sp.Dispose() : Catch : End Try
                            End Try
                        Next
                    Next

                    totalSaved += savedCount
                    ' Summary example: 12 saved, 3 pattern rejects and 2 whitelist rejects with
                    ' codes 실 and 쪽 would show all four counts plus "(실,쪽)".
                    log.AppendLine("  저장=" & savedCount &
                                   "  패턴탈락=" & skippedByPattern &
                                   "  화이트리스트탈락=" & skippedByWhitelist &
                                   If(skippedNames.Count > 0, " (" & String.Join(",", skippedNames) & ")", "") &
                                   "  실패=" & failedCount)
                    log.AppendLine()
                Next

                log.AppendLine("═══ 검사표: 학년×교과 (연도=" & year & ") ═══")
                log.AppendLine("학년 | 교과 | 출판사수 | 행수 | 내용있는행(>1000)")
                ' A new connection reads back what the import saved. Each row reports the distinct
                ' publisher count, the row count, and the rows whose data is longer than 1000
                ' characters, with null data counted as empty.
                Using masterConn As SQLiteConnection = EasyEduDb.GetMasterConnection()
                    Using cmdGrid As New SQLiteCommand(
                        "SELECT 학년, 교과코드, COUNT(DISTINCT 출판사), COUNT(*), " &
                        "SUM(CASE WHEN LENGTH(IFNULL(데이터,''))>1000 THEN 1 ELSE 0 END) " &
                        "FROM 교육과정원본 WHERE 연도=@yr GROUP BY 학년, 교과코드 ORDER BY 학년, 교과코드", masterConn)
                        cmdGrid.Parameters.AddWithValue("@yr", year)
                        Using rdr = cmdGrid.ExecuteReader()
                            While rdr.Read()
                                log.AppendLine("  " & rdr.GetValue(0).ToString() & "  | " & rdr.GetString(1) & "  | " & rdr.GetValue(2).ToString() & " | " & rdr.GetValue(3).ToString() & " | " & rdr.GetValue(4).ToString())
                            End While
                        End Using
                    End Using
                    log.AppendLine()

                    ' The same content threshold is applied per grade, so these totals should
                    ' equal the sums of the grid above.
                    log.AppendLine("═══ 검사표: 학년별 총행수 ═══")
                    Using cmdTotal As New SQLiteCommand(
                        "SELECT 학년, COUNT(*), " &
                        "SUM(CASE WHEN LENGTH(IFNULL(데이터,''))>1000 THEN 1 ELSE 0 END) " &
                        "FROM 교육과정원본 WHERE 연도=@yr GROUP BY 학년 ORDER BY 학년", masterConn)
                        cmdTotal.Parameters.AddWithValue("@yr", year)
                        Using rdr = cmdTotal.ExecuteReader()
                            While rdr.Read()
                                log.AppendLine("  " & rdr.GetValue(0).ToString() &
                                    "학년: " & rdr.GetValue(1).ToString() & "행 (내용있는행 " & rdr.GetValue(2).ToString() & ")")
                            End While
                        End Using
                    End Using
                End Using
                log.AppendLine()

                log.AppendLine("총 저장: " & totalSaved & "행")
                log.AppendLine("완료.")

                WriteLog(logPath, log)

                ' The success message points to the log path, where the full inspection tables
                ' are.
                Return "재구축 완료 — 총 " & totalSaved & "행 저장. 검사표: " & logPath

            Catch ex As Exception
                ' The full exception, including its stack trace, goes to the log, while the caller
                ' receives only the message.
                log.AppendLine("[치명적 오류] " & ex.ToString())
                WriteLog(logPath, log)
                Return "재구축 실패: " & ex.Message
            End Try
        End Function

        ''' <summary>
        ''' Each write is wrapped on its own, so a failed file append still allows the trace output.
        ''' Neither failure reaches the caller.
        ''' </summary>
        Private Sub WriteLog(logPath As String, log As StringBuilder)
            Try
                ' The file is appended to with UTF-8 encoding with a byte-order mark. The extra
                ' newline separates this run's block from the next one.
                File.AppendAllText(logPath, log.ToString() & Environment.NewLine, New UTF8Encoding(True))
            Catch : End Try
            Try : Trace.WriteLine(log.ToString()) : Catch : End Try
        End Sub

    End Module

End Namespace
