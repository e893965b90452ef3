' Keeps local curriculum databases in step with per-grade seed SQLite files described by
' curri_manifest.json. When AppSettings.IsHQ() is false and the registry switch is on, SyncFromWeb
' downloads the grade 1 to 6 files from the server and unpacks gzip payloads. It then replaces
' each seed file and rewrites the manifest with size, sha256, a file-time ver, the server webver
' and a row count. ApplySeed reads that same manifest, checks each file's size and sha256, and
' skips grades whose stored local ver is not older. It merges the remaining grades into the master
' and personal databases, with FillPersonal as one of those passes, then saves the ver file. Both
' public functions write a log file and return a one-line summary.
Imports System.IO
Imports System.Text
Imports System.Text.Json
Imports System.Text.Json.Serialization
Imports System.Security.Cryptography
Imports System.IO.Compression
Imports System.Data.SQLite
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules
Partial Public Module CurriculumSeedBuilder

    ' -------------------------------------------------------------------------
    ' Pass ② Personal — 개인DB 교육과정2 에 기본출판사 행을 12과목만 병합
    ' -------------------------------------------------------------------------
    Private Function FillPersonal(personalDbPath As String,
                                   seedDbPath As String,
                                   g As Integer,
                                   codes12 As HashSet(Of String)) As Integer

        ' 1) seed 에서 학년=g, 출판사='기본', 교과코드∈codes12 인 행 읽기
        Dim seedRows As New List(Of String())   ' {학기, 교과코드, 연도, 데이터}
        ' The seed is opened read-only. SQL returns only grade g rows whose 출판사 is '기본', and the
        ' subject filter against codes12 is applied afterwards in memory.
        Using cse As New SQLiteConnection($"Data Source={seedDbPath};Version=3;UTF8Encoding=True;Read Only=True;")
            cse.Open()
            Using cmd As New SQLiteCommand(
                "SELECT 학기,교과코드,연도,데이터 FROM 교육과정원본 WHERE 학년=@g AND 출판사='기본'", cse)
                cmd.Parameters.AddWithValue("@g", g)
                Using rdr = cmd.ExecuteReader()
                    While rdr.Read()
                        Dim code As String = Convert.ToString(rdr("교과코드"))
                        ' A NULL 교과코드 converts to an empty string, so it is dropped here along
                        ' with any code not in codes12.
                        If code Is Nothing OrElse Not codes12.Contains(code) Then Continue While
                        ' Each kept row is stored as a four-element array in the order 학기, 교과코드,
                        ' 연도, 데이터, and the insert loop reads it by those positions; a NULL 데이터
                        ' becomes an empty string.
                        seedRows.Add(New String() {
                            Convert.ToString(rdr("학기")),
                            code,
                            Convert.ToString(rdr("연도")),
                            If(Convert.IsDBNull(rdr("데이터")), "", Convert.ToString(rdr("데이터")))
                        })
                    End While
                End Using
            End Using
        End Using

        ' With nothing to copy, the personal DB is never opened, so 교육과정2 is not created on this
        ' path and the caller sees 0 inserted.
        If seedRows.Count = 0 Then Return 0

        ' 2) 개인DB 에 UPSERT (IGNORE → 기존 행 보존, 없으면 삽입)
        Dim inserted As Integer = 0
        Using cp As New SQLiteConnection($"Data Source={personalDbPath};Version=3;UTF8Encoding=True;")
            cp.Open()
            ' Creates the target table on first use. The UNIQUE key on (학년, 학기, 교과코드, 연도) lets the
            ' INSERT OR IGNORE below leave an existing row, including any edits to its 데이터,
            ' untouched.
            Using cmd As New SQLiteCommand(
                "CREATE TABLE IF NOT EXISTS 교육과정2 " &
                "(id INTEGER PRIMARY KEY AUTOINCREMENT, " &
                " 학년 INTEGER NOT NULL, " &
                " 학기 TEXT NOT NULL, " &
                " 교과코드 TEXT NOT NULL, " &
                " 교과명 TEXT NOT NULL, " &
                " 연도 TEXT NOT NULL, " &
                " 데이터 TEXT, " &
                " 수정일 TEXT DEFAULT (datetime('now','localtime')), " &
                " UNIQUE(학년, 학기, 교과코드, 연도));", cp)
                cmd.ExecuteNonQuery()
            End Using

            ' All inserts share one transaction. If any insert throws, the commit is never reached
            ' and disposing the transaction rolls the batch back. The exception then surfaces in
            ' ApplySeed's per-grade handler.
            Using tx = cp.BeginTransaction()
                For Each r In seedRows
                    Using cmd As New SQLiteCommand(
                        "INSERT OR IGNORE INTO 교육과정2(학년,학기,교과코드,교과명,연도,데이터) " &
                        "VALUES(@y,@h,@c,@cn,@yr,@d)", cp, tx)
                        cmd.Parameters.AddWithValue("@y", g)
                        cmd.Parameters.AddWithValue("@h", r(0))
                        cmd.Parameters.AddWithValue("@c", r(1))
                        ' 교과명 is NOT NULL in the table, so a name is looked up from the code for
                        ' every row.
                        cmd.Parameters.AddWithValue("@cn", CurriculumSampleMigrator.GetSubjectFullName(r(1)))
                        cmd.Parameters.AddWithValue("@yr", r(2))
                        cmd.Parameters.AddWithValue("@d", r(3))
                        ' ExecuteNonQuery reports 1 for a new row and 0 when the unique key
                        ' already exists, so the total counts only real inserts: 10 seed rows, of
                        ' which 4 are already present, return 6.
                        inserted += cmd.ExecuteNonQuery()
                    End Using
                Next
                tx.Commit()
            End Using
        End Using

        Return inserted
    End Function

    ' =========================================================================
    ' ApplySeed — 시드 폴더/manifest 확인 → per-grade 진척가드 → 병합 → ver 저장
    '
    ' seedFolder  : 시드 파일 폴더 (raw)
    ' masterDbPath: 로컬 마스터 DB 경로
    ' personalDbPath: 로컬 개인 DB 경로
    ' verFilePath : 로컬 ver 파일 경로 (없으면 빈 dict)
    ' year        : 현재 학사연도 문자열
    ' =========================================================================
    Public Function ApplySeed(seedFolder As String,
                               masterDbPath As String,
                               personalDbPath As String,
                               verFilePath As String,
                               year As String) As String

        ' log holds the full text handed to WriteApplyLog. summary collects one short token per
        ' grade, such as "1=최신skip 2=[마스터5/개인3/검인정0]", and becomes the returned string.
        Dim log As New StringBuilder
        Dim summary As New StringBuilder

        log.AppendLine("=== ApplySeed (시드→로컬 병합) ===")
        log.AppendLine($"시각      : {DateTime.Now:yyyy-MM-dd HH:mm:ss}")
        log.AppendLine($"seedFolder: {seedFolder}")
        log.AppendLine($"masterDb  : {masterDbPath}")
        log.AppendLine($"personalDb: {personalDbPath}")
        log.AppendLine($"verFile   : {verFilePath}")
        log.AppendLine($"year      : {year}")
        log.AppendLine()

        ' 개인DB용 12과목 (FillPersonal 에서 사용 — 실제 호출은 Loop 에서)
        Dim codes12 As New HashSet(Of String) From {
            "국", "수", "바", "슬", "즐", "통", "학", "종", "입", "자", "동", "진", "기"}

        ' ── 1) manifest 확인 ─────────────────────────────────────────────
        Dim manifestP As String = Path.Combine(seedFolder, "curri_manifest.json")
        ' A missing manifest ends the call before the ver file is read or written.
        If Not File.Exists(manifestP) Then
            Dim msg = $"manifest 없음 → skip: {manifestP}"
            log.AppendLine(msg)
            WriteApplyLog(log.ToString())
            Return msg
        End If

        ' ── 2) 로컬 ver 로드 ─────────────────────────────────────────────
        Dim localVer As New Dictionary(Of String, String)
        ' Any failure reading or parsing the ver file leaves localVer empty. The progress guard
        ' then skips nothing and every verified grade is merged again; the personal pass uses
        ' INSERT OR IGNORE, so it adds no duplicate rows.
        Try
            If File.Exists(verFilePath) Then
                Dim verTxt As String = File.ReadAllText(verFilePath, New UTF8Encoding(False))
                If Not String.IsNullOrWhiteSpace(verTxt) Then
                    Dim parsed = JsonSerializer.Deserialize(Of Dictionary(Of String, String))(verTxt)
                    ' A JSON literal null deserializes to Nothing, which keeps the empty
                    ' dictionary.
                    If parsed IsNot Nothing Then localVer = parsed
                End If
            End If
        Catch vex As Exception
            log.AppendLine($"[경고] ver 파일 읽기 실패(빈 dict로 진행): {vex.Message}")
        End Try

        ' ── 3) manifest grades 순회 ──────────────────────────────────────
        Try
            ' Failures in this block that are not inside a single grade, such as unparsable
            ' manifest JSON, return early without saving the ver file. Any in-memory ver updates
            ' from this call are then lost.
            Using manifestDoc = JsonDocument.Parse(
                File.ReadAllText(manifestP, New UTF8Encoding(False)))
                Dim rootEl = manifestDoc.RootElement

                Dim gradesEl As New JsonElement
                If Not rootEl.TryGetProperty("grades", gradesEl) Then
                    Dim msg = "manifest에 grades 없음 → skip"
                    log.AppendLine(msg)
                    WriteApplyLog(log.ToString())
                    Return msg
                End If

                ' Grade keys are expected to be integer strings such as "1", and any other key is
                ' ignored. The unparsed string is also the key used in localVer.
                For Each gradeEntry As JsonProperty In gradesEl.EnumerateObject()
                    Dim gradeStr = gradeEntry.Name
                    Dim g As Integer
                    If Not Integer.TryParse(gradeStr, g) Then Continue For
                    Dim gEl = gradeEntry.Value

                    ' GetProperty throws when file, ver, size or sha256 is missing, and the Get
                    ' methods throw on the wrong JSON kind. The catch below turns either case into
                    ' a logged 오류 for this grade only.
                    Try
                        Dim fileStr As String = gEl.GetProperty("file").GetString()
                        Dim verStr As String = gEl.GetProperty("ver").GetString()
                        Dim sizeVal As Long = gEl.GetProperty("size").GetInt64()
                        Dim sha256Str As String = gEl.GetProperty("sha256").GetString()
                        Dim seedPath = Path.Combine(seedFolder, fileStr)

                        ' (a) 파일 존재
                        If Not File.Exists(seedPath) Then
                            log.AppendLine($"{gradeStr}학년: 시드 파일 없음({fileStr}) → skip")
                            summary.Append($"{gradeStr}=파일없음 ")
                            Continue For
                        End If

                        ' (b) 바이트 → 크기 + 해시 검증
                        Dim fileBytes = File.ReadAllBytes(seedPath)
                        ' The length and hash checked here are the values SyncFromWeb records from
                        ' the final decompressed file, so a partly written or swapped seed file is
                        ' not merged.
                        If fileBytes.Length <> sizeVal Then
                            log.AppendLine($"{gradeStr}학년: 크기 불일치({fileBytes.Length} ≠ {sizeVal}) → skip")
                            summary.Append($"{gradeStr}=크기불일치 ")
                            Continue For
                        End If
                        Dim actualSha256 = Sha256Hex(fileBytes)
                        ' Hex digits are compared ignoring case, so upper- and lower-case manifest
                        ' hashes both match.
                        If Not String.Equals(actualSha256, sha256Str, StringComparison.OrdinalIgnoreCase) Then
                            log.AppendLine($"{gradeStr}학년: sha256 불일치 → skip")
                            summary.Append($"{gradeStr}=해시불일치 ")
                            Continue For
                        End If

                        ' (c) 진척가드: 로컬 ver ≥ manifest ver → 이미 최신
                        Dim localVerStr As String = Nothing
                        localVer.TryGetValue(gradeStr, localVerStr)
                        ' Versions compare as ordinal strings. SyncFromWeb writes ver as a
                        ' 14-digit yyyyMMddHHmmss stamp, and for equal-length digit strings the
                        ' first differing digit decides, which matches numeric order. A missing or
                        ' empty local entry always proceeds to the merge.
                        If localVerStr IsNot Nothing AndAlso localVerStr <> "" _
                            AndAlso String.CompareOrdinal(localVerStr, verStr) >= 0 Then
                            log.AppendLine($"{gradeStr}학년: 이미 최신(local={localVerStr} ≥ manifest={verStr}) → skip")
                            summary.Append($"{gradeStr}=최신skip ")
                            Continue For
                        End If

                        ' ── Pass ① Master ──────────────────────────────────────
                        Dim masterIns = MergeMaster(masterDbPath, seedPath, g)

                        ' ── Pass ② Personal (1/2학년만) ─────────────────────────
                        Dim personalIns = 0
                        ' Only grades 1 and 2 get the personal pass, using the subject set built
                        ' above.
                        If g = 1 OrElse g = 2 Then
                            personalIns = FillPersonal(personalDbPath, seedPath, g, codes12)
                        End If

                        ' ── Pass ③ PubMaster ────────────────────────────────────
                        Dim pubIns = 0
                        ' This pass also writes into the personal DB, and it runs only when the
                        ' seed file contains a 검인정마스터 table.
                        If SeedHasTable(seedPath, "검인정마스터") Then
                            pubIns = MergePubMaster(personalDbPath, seedPath, g)
                        End If

                        ' ── ver 원장 갱신 (메모리) ───────────────────────────────
                        localVer(gradeStr) = verStr

                        ' Reaching this line means every pass returned without throwing, and only
                        ' then was localVer updated. A grade that failed keeps its old ver and is
                        ' retried on the next run.
                        log.AppendLine($"{gradeStr}학년: 마스터삽입={masterIns}, 개인삽입={personalIns}, 검인정={pubIns}, ver→{verStr}")
                        summary.Append($"{gradeStr}=[마스터{masterIns}/개인{personalIns}/검인정{pubIns}] ")

                    Catch ex As Exception
                        log.AppendLine($"{gradeStr}학년: [오류] {ex.Message} → skip")
                        summary.Append($"{gradeStr}=오류 ")
                    End Try
                Next
            End Using

        Catch ex As Exception
            log.AppendLine($"[치명적 오류] {ex.ToString()}")
            WriteApplyLog(log.ToString())
            Return "ApplySeed 실패: " & ex.Message
        End Try

        ' ── 4) 현재 로컬 ver 저장 ────────────────────────────────────────
        Try
            ' The ver file is written whole even when some grades failed.
            ' UnsafeRelaxedJsonEscaping keeps non-ASCII text unescaped in the output.
            Dim verOpts = New JsonSerializerOptions With {
                .WriteIndented = True,
                .Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping
            }
            Dim verBytes = JsonSerializer.SerializeToUtf8Bytes(localVer, verOpts)
            Dim verDir = Path.GetDirectoryName(verFilePath)
            ' Path.GetDirectoryName yields an empty or null result for a bare file name, in which
            ' case no directory is created.
            If Not String.IsNullOrEmpty(verDir) AndAlso Not Directory.Exists(verDir) Then
                Directory.CreateDirectory(verDir)
            End If
            File.WriteAllBytes(verFilePath, verBytes)
            log.AppendLine($"ver 저장: {verFilePath}")
        Catch ex As Exception
            log.AppendLine($"[경고] ver 저장 실패: {ex.Message}")
        End Try

        ' Trim removes the trailing space left by the last summary token.
        Dim result = "ApplySeed 완료 — " & summary.ToString().Trim()
        log.AppendLine(result)
        WriteApplyLog(log.ToString())
        Return result

    End Function

    ' =========================================================================
    ' SyncFromWeb — 서버 DB → grade 별 다운로드 → gzip 해제 → manifest 생성
    '
    ' seedFolder : 시드 폴더 (raw)
    ' year       : 학사연도 문자열
    ' 반환: 결과 문자열
    '
    ' Registry 설정:
    '   HKCU\Software\EasyEdu\Main\UseCurriWeb = "1" → 웹동기화 ON
    '   그 외 / 키 없음 / HQ PC → 즉시 리턴
    ' =========================================================================
    ' ---- 웹동기화 로그 파일 (curriweb.log) ----
    Private Sub WriteCurriWebLog(text As String)
        ' Appends to curriweb.log in the application base directory. Any I/O error is swallowed,
        ' so logging can never abort a sync.
        Try
            File.AppendAllText(Path.Combine(AppContext.BaseDirectory, "curriweb.log"),
                               text & Environment.NewLine, New UTF8Encoding(True))
        Catch
        End Try
    End Sub

    ' JsonElement → Dictionary(Of String,Object) 변환
    Private Function JsonGradeToDict(el As JsonElement) As Dictionary(Of String, Object)
        ' Copies only the six known keys, and only when each has the expected JSON kind, so a
        ' wrongly typed value is dropped instead of throwing. SyncFromWeb uses these dictionaries
        ' to keep the entries, including webver, of grades it does not re-download.
        Dim d As New Dictionary(Of String, Object)
        Dim t As New JsonElement
        If el.TryGetProperty("file", t) AndAlso t.ValueKind = JsonValueKind.String Then d("file") = t.GetString()
        If el.TryGetProperty("ver", t) AndAlso t.ValueKind = JsonValueKind.String Then d("ver") = t.GetString()
        If el.TryGetProperty("webver", t) AndAlso t.ValueKind = JsonValueKind.String Then d("webver") = t.GetString()
        If el.TryGetProperty("size", t) AndAlso t.ValueKind = JsonValueKind.Number Then d("size") = t.GetInt64()
        If el.TryGetProperty("sha256", t) AndAlso t.ValueKind = JsonValueKind.String Then d("sha256") = t.GetString()
        If el.TryGetProperty("rows", t) AndAlso t.ValueKind = JsonValueKind.Number Then d("rows") = t.GetInt64()
        Return d
    End Function

    ' 간단한 행 수 카운트 (읽기전용)
    Private Function CountCurriRows(dbPath As String) As Long
        ' Supplies the manifest rows field. Any failure, including a missing 교육과정원본 table, yields
        ' 0, so 0 does not prove the file is empty.
        Try
            Using cn As New SQLiteConnection($"Data Source={dbPath};Version=3;UTF8Encoding=True;Read Only=True;")
                cn.Open()
                Using cmd As New SQLiteCommand("SELECT COUNT(*) FROM 교육과정원본", cn)
                    Return Convert.ToInt64(cmd.ExecuteScalar())
                End Using
            End Using
        Catch
            Return 0L
        End Try
    End Function

    ' gz 파일 임시 삭제 (오류 무시)
    Private Sub SafeDelete(fpath As String)
        ' Used on temporary files along every exit path. Delete errors are ignored so cleanup
        ' cannot replace the logged skip reason with an exception.
        Try
            If File.Exists(fpath) Then File.Delete(fpath)
        Catch
        End Try
    End Sub

    ' =========================================================================
    ' SyncFromWeb — 서버 DB → 로컬 시드 폴더 최신화
    '
    ' 골격:
    '   가) Registry + 본사 가드 → 즉시 리턴
    '   나) 시드 폴더 확보
    '   다) 서버 GetDbInfo 호출 (master_1~6)
    '   라) EduApiClient.DownloadDbFile → gzip 해제 → tmp → SQLite 헤더 검증 →
    '        교체(단순 File.Move) + manifest의 webver 갱신
    '   마) manifest(curri_manifest.json) 덮어쓰기
    '   바) curriweb.log 기록, 예외는 전부 잡아 계속 진행
    '
    ' manifest 확장: file/ver/size/sha256 + webver(서버ver) + rows(행수)
    '   ApplySeed 의 진척가드는 로컬 ver 기준, 여기서의 진척가드는 webver 기준
    ' =========================================================================
    Public Function SyncFromWeb(seedFolder As String, year As String) As String

        Dim log As New StringBuilder
        log.AppendLine("=== SyncFromWeb (웹 동기화) ===")
        log.AppendLine($"시각      : {DateTime.Now:yyyy-MM-dd HH:mm:ss}")
        log.AppendLine($"seedFolder: {seedFolder}")
        log.AppendLine($"year      : {year}")

        '----- 가) Registry + 본사 가드 → 즉시 리턴 -----
        If AppSettings.IsHQ() Then
            ' This check runs before the registry is read. Either guard returns here without
            ' touching the seed folder or the manifest.
            Dim msg = "본사 PC(정본) — 웹 수신 생략"
            log.AppendLine(msg)
            WriteCurriWebLog(log.ToString())
            Return msg
        End If

        Dim useWebSync As Boolean = False
        ' The switch is on only when the value's text is exactly "1", so a string "1" or a DWORD 1
        ' enables it. A missing key, any other value, or a registry error leaves it off.
        Try
            Using rk = Registry.CurrentUser.OpenSubKey("Software\EasyEdu\Main")
                If rk IsNot Nothing Then
                    Dim uw = rk.GetValue("UseCurriWeb")
                    If uw IsNot Nothing AndAlso uw.ToString() = "1" Then useWebSync = True
                End If
            End Using
        Catch
        End Try

        If Not useWebSync Then
            Dim msg = "웹동기화 OFF"
            log.AppendLine(msg)
            WriteCurriWebLog(log.ToString())
            Return msg
        End If

        Dim summary As New StringBuilder

        ' The outer catch only logs. The summary built so far is still returned, and the manifest
        ' is not written if the failure came before the save.
        Try
            '----- 나) 시드 폴더 확보 -----
            If Not Directory.Exists(seedFolder) Then Directory.CreateDirectory(seedFolder)
            Dim manifestP As String = Path.Combine(seedFolder, "curri_manifest.json")

            ' 기존 manifest 로드 (server ver 비교 + webver 유지용)
            Dim manifestYear As String = year
            ' SortedDictionary keeps grades in ascending order, so the saved manifest lists them 1
            ' to 6 whatever order they were read in. Entries from the old manifest stay in place
            ' for grades that are skipped or fail this run.
            Dim grades As New SortedDictionary(Of Integer, Dictionary(Of String, Object))
            If File.Exists(manifestP) Then
                Try
                    ' If the old manifest fails to parse, the year and grades read before the
                    ' failure are kept and the rest start empty.
                    Using oldDoc = JsonDocument.Parse(File.ReadAllText(manifestP, New UTF8Encoding(False)))
                        Dim r = oldDoc.RootElement
                        Dim t As New JsonElement
                        If r.TryGetProperty("year", t) AndAlso t.ValueKind = JsonValueKind.String Then
                            manifestYear = t.GetString()
                        End If
                        Dim ge As New JsonElement
                        If r.TryGetProperty("grades", ge) Then
                            For Each e As JsonProperty In ge.EnumerateObject()
                                Dim gi As Integer
                                If Integer.TryParse(e.Name, gi) Then
                                    grades(gi) = JsonGradeToDict(e.Value)
                                End If
                            Next
                        End If
                    End Using
                Catch ex As Exception
                    log.AppendLine($"[경고] 기존 manifest 파싱 실패(골격으로 진행): {ex.Message}")
                End Try
            End If

            Dim changed As Boolean = False

            ' Each grade is handled independently; an exception inside is logged for that grade
            ' and the loop moves on to the next.
            For g = 1 To 6
                Try
                    ' ── 다) 서버 ver 확인 ──────────────────────────────────
                    Dim info = DevExpress.WindowsMailClient.Win.Services.EduApiClient.GetDbInfo("_MASTER", "교육과정", $"master_{g}", year)
                    If info Is Nothing Then
                        log.AppendLine($"{g}학년: 서버 자료 없음 → skip")
                        summary.Append($"{g}=없음 ")
                        Continue For
                    End If
                    Dim serverVer As String = If(info.Item1, "")
                    Dim serverSize As Long = info.Item2
                    Dim serverDbUrl As String = info.Item3

                    Dim baseName As String = $"master_{g}.db"
                    Dim seedPath As String = Path.Combine(seedFolder, baseName)

                    ' 현재 manifest webver와 서버 ver 비교 (진척가드)
                    Dim curEntry As Dictionary(Of String, Object) = Nothing
                    grades.TryGetValue(g, curEntry)
                    ' The guard applies only when both a manifest entry and the seed file exist.
                    ' An empty webver or an empty server ver always forces a download.
                    If curEntry IsNot Nothing AndAlso File.Exists(seedPath) Then
                        Dim curWebVer As String = ""
                        If curEntry.ContainsKey("webver") AndAlso curEntry("webver") IsNot Nothing Then
                            curWebVer = curEntry("webver").ToString()
                        End If
                        If curWebVer <> "" AndAlso serverVer <> "" AndAlso String.CompareOrdinal(curWebVer, serverVer) >= 0 Then
                            log.AppendLine($"{g}학년: 이미 최신(webver={curWebVer} ≥ server={serverVer}) → skip")
                            summary.Append($"{g}=최신 ")
                            Continue For
                        End If
                    End If

                    ' ── 라) 다운로드 + gzip 해제 + SQLite 헤더 검증 ─────────
                    Dim tmpPath = seedPath & ".tmp"
                    ' A leftover .tmp from an earlier run is removed first, so the download starts
                    ' from an empty target.
                    SafeDelete(tmpPath)

                    ' tmp에 다운로드
                    If String.IsNullOrEmpty(serverDbUrl) OrElse
                       Not DevExpress.WindowsMailClient.Win.Services.EduApiClient.DownloadDbFile(serverDbUrl, tmpPath, Nothing) Then
                        log.AppendLine($"{g}학년: 다운로드 실패 → skip")
                        summary.Append($"{g}=다운실패 ")
                        SafeDelete(tmpPath)
                        Continue For
                    End If

                    Dim dlSize As Long = New FileInfo(tmpPath).Length
                    ' The size check uses the downloaded bytes before any decompression, and a
                    ' server size of 0 or less disables it.
                    If serverSize > 0 AndAlso dlSize <> serverSize Then
                        log.AppendLine($"{g}학년: 크기 불일치({dlSize} ≠ {serverSize}) → tmp삭제 skip")
                        summary.Append($"{g}=크기불일치 ")
                        SafeDelete(tmpPath)
                        Continue For
                    End If

                    ' gzip 감지: 첫 바이트 0x1F 0x8B
                    Dim isGz As Boolean = False
                    Try
                        Using fs As FileStream = File.OpenRead(tmpPath)
                            Dim hdr(1) As Byte
                            ' A file shorter than two bytes, or one that cannot be opened, is
                            ' treated as not compressed.
                            If fs.Read(hdr, 0, 2) = 2 AndAlso hdr(0) = &H1F AndAlso hdr(1) = &H8B Then isGz = True
                        End Using
                    Catch
                    End Try

                    ' Files without the gzip signature skip both decompression and the header
                    ' check, and are moved into place as downloaded.
                    If isGz Then
                        Dim decPath = tmpPath & ".dec"
                        SafeDelete(decPath)
                        Try
                            Using inFs As FileStream = File.OpenRead(tmpPath)
                                Using gzStream As New GZipStream(inFs, CompressionMode.Decompress)
                                    Using outFs As FileStream = File.Create(decPath)
                                        gzStream.CopyTo(outFs)
                                    End Using
                                End Using
                            End Using
                        Catch ex As Exception
                            log.AppendLine($"{g}학년: gzip 해제 실패({ex.Message}) → 폐기 skip")
                            summary.Append($"{g}=해제실패 ")
                            SafeDelete(tmpPath) : SafeDelete(decPath)
                            Continue For
                        End Try

                        ' SQLite 헤더 검증: 첫 15바이트가 "SQLite format 3" ASCII
                        Dim validSqlite As Boolean = False
                        Try
                            Using fs As FileStream = File.OpenRead(decPath)
                                Dim hdr(14) As Byte
                                ' This rejects payloads that decompressed successfully but are not
                                ' SQLite databases; both temp files are then discarded.
                                If fs.Read(hdr, 0, 15) = 15 AndAlso Encoding.ASCII.GetString(hdr) = "SQLite format 3" Then
                                    validSqlite = True
                                End If
                            End Using
                        Catch
                        End Try
                        If Not validSqlite Then
                            log.AppendLine($"{g}학년: 해제본 SQLite 헤더 아님 → 폐기 skip")
                            summary.Append($"{g}=헤더불량 ")
                            SafeDelete(tmpPath) : SafeDelete(decPath)
                            Continue For
                        End If

                        Dim decSize As Long = New FileInfo(decPath).Length
                        log.AppendLine($"{g}학년: gzip 해제 {dlSize} → {decSize} bytes")

                        ' 해제본을 tmp로 교체
                        SafeDelete(tmpPath)
                        ' The decompressed copy takes the .tmp name, so the replace step below
                        ' handles compressed and plain downloads the same way.
                        File.Move(decPath, tmpPath)
                    End If

                    ' 교체 (단순 File.Move)
                    Try
                        ' If replacing fails, the temp file is removed and this grade's manifest
                        ' entry is left as it was.
                        If File.Exists(seedPath) Then File.Delete(seedPath)
                        File.Move(tmpPath, seedPath)
                    Catch ex As Exception
                        log.AppendLine($"{g}학년: 교체 실패: {ex.Message} → skip")
                        summary.Append($"{g}=교체실패 ")
                        SafeDelete(tmpPath)
                        Continue For
                    End Try

                    '----- 마) manifest 엔트리 (webver/rows 갱신) -----
                    Dim fileData = File.ReadAllBytes(seedPath)
                    Dim fileSize As Long = fileData.Length
                    Dim fileSHA256 = Sha256Hex(fileData)
                    ' ver is the file's last-write time as a 14-digit yyyyMMddHHmmss string, which
                    ' ApplySeed compares with its stored local ver. webver carries the server's
                    ' version for this function's own guard.
                    Dim fileVer = File.GetLastWriteTime(seedPath).ToString("yyyyMMddHHmmss")
                    Dim rowCount = CountCurriRows(seedPath)

                    Dim entry = New Dictionary(Of String, Object) From {
                        {"file", baseName},
                        {"ver", fileVer},
                        {"webver", serverVer},
                        {"size", fileSize},
                        {"sha256", fileSHA256},
                        {"rows", rowCount}
                    }
                    grades(g) = entry
                    changed = True

                    log.AppendLine($"{g}학년: 받음 size={fileSize} rows={rowCount} webver={serverVer} sha256={fileSHA256}")
                    summary.Append($"{g}=받음 ")

                Catch ex As Exception
                    log.AppendLine($"{g}학년: [오류] {ex.Message} → skip")
                    summary.Append($"{g}=오류 ")
                End Try
            Next

            ' The manifest is rewritten only when at least one grade was replaced, so a run that
            ' skips every grade leaves its generated stamp unchanged.
            If changed Then
                Dim gradesDict As New Dictionary(Of String, Object)
                For Each kvp In grades
                    ' Integer grade keys become strings because JSON object keys must be strings;
                    ' ApplySeed parses them back with Integer.TryParse.
                    gradesDict($"{kvp.Key}") = kvp.Value
                Next
                Dim manifestObj = New Dictionary(Of String, Object) From {
                    {"year", manifestYear},
                    {"generated", DateTime.Now.ToString("yyyyMMddHHmmss")},
                    {"grades", gradesDict}
                }
                Dim opts = New JsonSerializerOptions With {
                    .WriteIndented = True,
                    .Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping
                }
                Dim bytes = JsonSerializer.SerializeToUtf8Bytes(manifestObj, opts)
                File.WriteAllBytes(manifestP, bytes)
                log.AppendLine($"manifest 갱신 저장: {manifestP}")
            Else
                log.AppendLine($"변경 없음(manifest 유지)")
            End If

        Catch ex As Exception
            log.AppendLine($"[치명적 오류] {ex.ToString()}")
        End Try

        ' The result lists one token per grade, for example "1=최신 2=받음", and is returned even
        ' after a fatal error.
        Dim res = "SyncFromWeb — " & summary.ToString().Trim()
        log.AppendLine(res)
        WriteCurriWebLog(log.ToString())
        Return res

    End Function

End Module
End Namespace
