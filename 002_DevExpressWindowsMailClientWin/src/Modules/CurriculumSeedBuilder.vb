' Builds per-grade SQLite seed databases from FpSpread .ss7 curriculum files, writes a JSON
' manifest that describes them, and merges seed rows into other databases. BuildSeed finds the
' content root and parses each file name into grade, semester, subject code and publisher. It
' converts the sheet to JSON through CurriculumSampleMigrator and upserts one 교육과정원본 row per file
' into master_N.db. BuildManifestAt then scans those databases for row count, size, SHA-256 and
' write time and serializes the results into curri_manifest.json. MergeMaster and MergePubMaster
' attach a seed database and copy one grade's rows into a target with INSERT OR REPLACE, relying
' on the shared five-column UNIQUE key.
Option Strict On
Option Explicit On
Option Infer On

Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SQLite
Imports FarPoint.Win.Spread

' ================================================================
' 파일명 : CurriculumSeedBuilder.vb
' 기  능 : 교육과정 원본 시드 DB 빌더 + manifest 생성기
'
' [BuildSeed]
'   학년별 교육과정내용 폴더의 .ss7 파일 → 프로그램자료/seed/master_N.db 생성
'   각 파일 내용을 JSON으로 변환해 교육과정원본 테이블에 1행씩 저장
'
' [BuildManifest]
'   seed 폴더의 master_N.db 각각의 행수 + 크기 + SHA256 + 수정시각 스캔
'   → curri_manifest.json 생성
' ================================================================

Namespace Modules
Partial Public Module CurriculumSeedBuilder

    ' 내용 루트 (1학년교육과정/..., 프로그램자료/... 형식 폴더들이 위치)
    Private Const CURRI_SOURCE_ROOT As String = "C:\0SETUPNEW\Source"

    ' 창체 교과 코드
    Private ReadOnly CurriChangcheCodes As New HashSet(Of String) From {
        "창","자","동","봉","진","정","입","보","한","독","환","외","안","인","문","특","계","종"
    }

    ' 교과별 Spread 열→필드 매핑
    Public ReadOnly CurriSubjectColMap As New Dictionary(Of String, Integer) From {
        {"sun",20},{"de",22},{"so",24},{"cha",27},{"bu",30},{"ju",31},
        {"hal",34},{"jok",36},{"jun",38},{"haek",39},{"sub2",29},{"je",40},
        {"k1",41},{"k2",42},{"k3",43},{"kall",25},{"sisu",44},{"py",45},
        {"bigo",46},{"chang",-1}
    }
    ' 창체 교과별 Spread 열→필드 매핑
    ' -1: 열 없음, 0~: 실제 Spread 열 인덱스
    Public ReadOnly CurriChangcheColMap As New Dictionary(Of String, Integer) From {
        {"sun",0},{"de",1},{"bu",2},{"ju",3},{"cha",4},{"chang",5},
        {"jok",6},{"jun",7},{"hal",8},{"haek",9},{"sub2",-1},{"je",25},
        {"k1",10},{"k2",11},{"k3",12},{"kall",35},{"sisu",24},{"py",13},
        {"bigo",15},{"so",-1}
    }

    ''' <summary>
    ''' Per-field integer limits, keyed by the same field names as the two column maps plus four
    ''' site keys that neither map contains.
    ''' </summary>
    Private ReadOnly CurriColLimits As New Dictionary(Of String, Integer) From {
        {"sun",10},{"de",255},{"so",255},{"cha",100},{"bu",100},{"ju",500},
        {"hal",2000},{"jok",200},{"jun",1000},{"haek",1000},{"sub2",20},
        {"je",100},{"k1",50},{"k2",50},{"k3",50},{"kall",2000},{"sisu",100},
        {"py",1000},{"bigo",255},{"chang",20},
        {"site",500},{"site2",500},{"site3",500},{"site4",500}
    }

    ' ════════════════════════════════════════════════════════════════
    '  원본 시드DB 로드 캐시
    ' ════════════════════════════════════════════════════════════════
    Public LoadCount As Integer = 0   ' DB 실제 접근 횟수 (검증용)
    Private _c2Key   As String = ""
    Private _c2Cache As DataTable = Nothing
    Private ReadOnly _c2Lock As New Object

    ' ── FpSpread 템플릿 캐시  key=isChangche(Boolean), value=template ──
    Private ReadOnly _tplCache As New Dictionary(Of Boolean, FpSpread)  ' isChangche → template
    Private ReadOnly _tplLock  As New Object

    Public SyncTiming As String = ""
    ''' <summary>
    ''' A different code set from CurriChangcheCodes: it includes 학 and 기, which that set lacks.
    ''' </summary>
    Private ReadOnly FormChangcheCodes As New HashSet(Of String) From {
        "종","자","동","봉","진","안","환","독","인","학","기"
    }
    Private ReadOnly AutoFillTextbookCodes As New HashSet(Of String) From {
        "사", "수", "과", "실", "체", "음", "미", "영"
    }

    ' ════════════════════════════════════════════
    '  1. 시드 DB 빌드
    ' ════════════════════════════════════════════

    ' 실제 콘텐츠 루트 탐색: 1학년교육과정 폴더가 basePath 아래에 있으면 그대로,
    '   없으면 상위 폴더를 차례로 시도
    Private Function ResolveContentRoot(startPath As String) As String
        ' Probes startPath and then up to six ancestors, seven folders in all, for a 1학년교육과정
        ' subfolder. Example: starting from C:\a\b\c with the folder under C:\a, the probes are c,
        ' b, then a, and C:\a is returned.
        Dim cur = startPath
        For i = 0 To 6
            Dim probe = Path.Combine(cur, "1학년교육과정")
            If Directory.Exists(probe) Then Return cur
            Dim parent = Path.GetDirectoryName(cur)
            ' GetDirectoryName gives Nothing at a drive root, and the equality test catches a path
            ' that maps to itself, so the walk stops at the top instead of repeating.
            If parent Is Nothing OrElse parent = cur Then Exit For
            cur = parent
        Next
        ' With no match, the original path comes back unchanged, and callers build their seed
        ' paths under it.
        Return startPath
    End Function

    ''' <summary>
    ''' Rebuilds master_N.db from scratch for one grade, or for all six when targetGrade is outside
    ''' 1..6 (for example 0). Per-file failures are counted as skipped and logged. An error outside
    ''' the per-file block ends the whole run, so later grades are not built.
    ''' </summary>
    Public Sub BuildSeed(basePath As String, targetGrade As Integer, year As String)
        ' ── 로그 파일 ──
        Dim logPath = Path.Combine(System.AppContext.BaseDirectory, "makeseed.log")
        ' The log is buffered here and written once at the end, so the text of a fatal error still
        ' reaches the log file.
        Dim log = New System.Text.StringBuilder()
        log.AppendLine("=== 교육과정 원본 시드 빌더 (makeseed) ===")
        log.AppendLine("시각    : " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        log.AppendLine("basePath: " & basePath)
        log.AppendLine("year    : " & year)
        log.AppendLine("target  : " & If(targetGrade >= 1 AndAlso targetGrade <= 6, targetGrade.ToString() & "학년", "전체(1~6)"))
        log.AppendLine()

        Try
            Dim contentRoot = ResolveContentRoot(basePath)
            log.AppendLine("소스루트: " & contentRoot)
            log.AppendLine()

            Dim seedDir = Path.Combine(contentRoot, "프로그램자료", "seed")
            If Not Directory.Exists(seedDir) Then Directory.CreateDirectory(seedDir)

            Dim gradeList As New List(Of Integer)
            If targetGrade >= 1 AndAlso targetGrade <= 6 Then
                gradeList.Add(targetGrade)
            Else
                For g = 1 To 6 : gradeList.Add(g) : Next
            End If

            ' 파일명 패턴: {학년}{학기}{창or교과코드or약칭}_{출판사}
            Dim patChangche As New Regex("^(\d)(\d)학기(.)_(.+)$")
            ' Names are tried against the publisher pattern first: 12학기창_출판A yields grade 1,
            ' semester 2, code 창 and publisher 출판A. Names without an underscore fall to this
            ' pattern: 21학기국 gives grade 2, semester 1, code 국, stored with publisher 기본.
            Dim patBasic   As New Regex("^(\d)(\d)학기([^_]+)$")

            For Each g In gradeList
                Dim masterDbPath = Path.Combine(seedDir, "master_" & g & ".db")
                Dim ins = 0, skp = 0, fileCount = 0
                Dim pubs As New SortedSet(Of String)
                Dim codes As New SortedSet(Of String)

                log.AppendLine("── " & g & "학년 ──")

                ' 기존 파일 삭제 후 재생성
                Try
                    ' Deleting first means each build starts from an empty database; a failed
                    ' delete is only logged, and the build continues.
                    If File.Exists(masterDbPath) Then File.Delete(masterDbPath)
                Catch ex As Exception
                    log.AppendLine("  [경고] 기존 파일 삭제 실패: " & ex.Message)
                End Try
                SQLiteConnection.CreateFile(masterDbPath)

                Dim csv = "Data Source=" & masterDbPath & ";Version=3;UTF8Encoding=True;"
                Using cnn = New SQLiteConnection(csv)
                    cnn.Open()
                    ' Schema shared with MergeMaster. The UNIQUE key on grade, semester, code,
                    ' publisher and year is what lets INSERT OR REPLACE overwrite a duplicate
                    ' instead of failing.
                    Using cmd = New SQLiteCommand(
                        "CREATE TABLE IF NOT EXISTS 교육과정원본 (" &
                        "id INTEGER PRIMARY KEY AUTOINCREMENT, " &
                        "학년 INTEGER NOT NULL, 학기 TEXT NOT NULL, " &
                        "교과코드 TEXT NOT NULL, 교과명 TEXT NOT NULL, " &
                        "출판사 TEXT NOT NULL, 연도 TEXT NOT NULL, " &
                        "데이터 TEXT, 출처 TEXT DEFAULT 'local', " &
                        "수정일 TEXT DEFAULT (datetime('now','localtime')), " &
                        "UNIQUE(학년, 학기, 교과코드, 출판사, 연도));", cnn)
                        cmd.ExecuteNonQuery()
                    End Using

                    ' 교육과정내용 폴더와 그 아래 원본 폴더를 차례로 읽음
                    Dim baseRoot As String = Path.Combine(contentRoot, g & "학년교육과정", "교육과정내용")
                    Dim origRoot As String = Path.Combine(baseRoot, "원본")
                    ' The base folder is read before its 원본 subfolder. When both hold files that
                    ' map to the same unique key, the row from 원본 replaces the earlier one.
                    Dim srcDirs As String() = New String() {baseRoot, origRoot}

                    ' One transaction per grade. Per-file errors are caught inside the loop, so
                    ' the commit still runs and keeps every successful insert.
                    Using tx = cnn.BeginTransaction()
                        For Each srcDir In srcDirs
                            If Not Directory.Exists(srcDir) Then Continue For
                            For Each fp In Directory.GetFiles(srcDir, "*.ss7")
                                Dim fname = Path.GetFileNameWithoutExtension(fp)
                                ' 파싱 결과 변수 (패턴1 or 패턴2)
                                Dim chk = ""    ' 창/교과코드/약칭
                                Dim pub = ""    ' 출판사
                                Dim sem_ch = "" ' 학기 번호 (1 or 2)

                                Dim mChg = patChangche.Match(fname)
                                If mChg.Success Then
                                    Dim mg = Integer.Parse(mChg.Groups(1).Value)
                                    ' Files for other grades in the same folder are passed over
                                    ' silently and are not counted in fileCount.
                                    If mg <> g Then Continue For
                                    sem_ch = mChg.Groups(2).Value
                                    chk    = mChg.Groups(3).Value   ' 1자: 창/교과코드
                                    pub    = mChg.Groups(4).Value
                                Else
                                    Dim mBas = patBasic.Match(fname)
                                    If Not mBas.Success Then Continue For
                                    Dim mg = Integer.Parse(mBas.Groups(1).Value)
                                    If mg <> g Then Continue For
                                    Dim code = mBas.Groups(3).Value
                                    ' Multi-character codes in basic names are skipped; for
                                    ' example, 11학기국어 matches the pattern but its code 국어 has two
                                    ' characters, so it is not loaded.
                                    If code.Length <> 1 Then Continue For
                                    sem_ch = mBas.Groups(2).Value
                                    chk    = code         ' 창 또는 1자 교과코드
                                    pub    = "기본"      ' 기본파일 → 출판사 '기본'
                                End If

                                ' '융' → '학' 통일 (파일명은 융합이지만 코드는 '학')
                                If chk = "융" Then chk = "학"

                                ' 교과코드 → 정식 한글 명칭
                                Dim subjName = CurriculumSampleMigrator.GetSubjectFullName(chk)
                                ' Only "1" maps to 1학기; any other digit, such as 0 or 3, is stored
                                ' as 2학기.
                                Dim semTxt = If(sem_ch = "1", "1학기", "2학기")
                                ' Counted before loading, so files that later fail to open or
                                ' convert are included; fileCount therefore equals inserted plus
                                ' skipped.
                                fileCount += 1

                                ' SS 로드 후 JSON 변환
                                Dim spread As New FpSpread() : spread.Visible = False : spread.Size = New Size(100, 100)
                                Try
                                    spread.Open(fp)
                                    Dim json = CurriculumSampleMigrator.SpreadToJson(spread)
                                    ' A result of "{}", or one shorter than 20 characters, is
                                    ' treated as an empty sheet and counted as skipped, and no row
                                    ' is written.
                                    If json = "{}" OrElse json.Length < 20 Then
                                        skp += 1
                                    Else
                                        ' Rows written here are tagged 출처 'seed' rather than the
                                        ' column default 'local'.
                                        Using cmd = New SQLiteCommand(
                                            "INSERT OR REPLACE INTO 교육과정원본 " &
                                            "(학년,학기,교과코드,교과명,출판사,연도,데이터,출처) VALUES " &
                                            "(@y,@h,@c,@cn,@p,@yr,@d,'seed')", cnn, tx)
                                            cmd.Parameters.AddWithValue("@y", g)
                                            cmd.Parameters.AddWithValue("@h", semTxt)
                                            cmd.Parameters.AddWithValue("@c", chk)
                                            cmd.Parameters.AddWithValue("@cn", subjName)
                                            cmd.Parameters.AddWithValue("@p", pub)
                                            cmd.Parameters.AddWithValue("@yr", year)
                                            cmd.Parameters.AddWithValue("@d", json)
                                            cmd.ExecuteNonQuery()
                                        End Using
                                        ' The sorted sets list each publisher and code once, in
                                        ' sorted order, for the summary log.
                                        ins += 1 : pubs.Add(pub) : codes.Add(chk)
                                    End If
                                Catch ex As Exception
                                    skp += 1
                                    log.AppendLine("  [오류] " & Path.GetFileName(fp) & ": " & ex.Message)
                                Finally
                                    ' The spread is disposed for each file whether loading
                                    ' succeeded or not, and any disposal error is swallowed.
                                    Try : spread.Dispose() : Catch : End Try
                                End Try
                            Next
                        Next
                        tx.Commit()
                    End Using
                End Using

                log.AppendLine("  파일수  : " & fileCount)
                log.AppendLine("  삽입수  : " & ins)
                log.AppendLine("  건너뜀  : " & skp)
                log.AppendLine("  출판사  : " & String.Join(", ", pubs))
                log.AppendLine("  교과코드: " & String.Join(", ", codes))
                log.AppendLine("  → " & masterDbPath)
                log.AppendLine()
            Next

            log.AppendLine("완료.")
        Catch ex As Exception
            log.AppendLine("[치명적 오류] " & ex.ToString())
        End Try

        ' ── 로그 파일 기록 ──
        Try
            ' Appended with a UTF-8 BOM; a write failure is ignored, as is a trace failure below.
            System.IO.File.AppendAllText(logPath, log.ToString() & Environment.NewLine, New System.Text.UTF8Encoding(True))
        Catch
        End Try
        ' ── Debug 출력 창 ──
        Try : System.Diagnostics.Trace.WriteLine(log.ToString()) : Catch : End Try
    End Sub

    ' ════════════════════════════════════════════
    '  2. Manifest JSON 생성
    ' ════════════════════════════════════════════

    ''' <summary>
    ''' seed 폴더 스캔 → curri_manifest.json 생성
    ''' {"year":"...", "generated":"...", "grades":{"1":{"file":"master_1.db","ver":"...","size":N,"sha256":"...","rows":N},...}}
    ''' </summary>
    Public Sub BuildManifest(basePath As String, year As String)
        ' Uses the same root resolution as BuildSeed and GetSeedFolder, so all three point at the
        ' same seed folder.
        Dim contentRoot = ResolveContentRoot(basePath)
        BuildManifestAt(Path.Combine(contentRoot, "프로그램자료", "seed"), year)
    End Sub

    Public Sub BuildManifestAt(seedDir As String, year As String)
        ' ── 로그 파일 ──
        Dim logPath = Path.Combine(System.AppContext.BaseDirectory, "makemanifest.log")
        Dim log = New System.Text.StringBuilder()
        log.AppendLine("=== 교육과정 시드 manifest 생성 (makemanifest) ===")
        log.AppendLine("시각    : " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
        log.AppendLine("year    : " & year)
        log.AppendLine()

        Try

            ' Creating the folder lets an empty location produce a manifest with no grades instead
            ' of throwing.
            If Not Directory.Exists(seedDir) Then Directory.CreateDirectory(seedDir)
            log.AppendLine("seed폴더: " & seedDir)
            log.AppendLine()

            Dim dbFiles = Directory.GetFiles(seedDir, "master_*.db")
            Dim gradeEntries As New SortedDictionary(Of Integer, Dictionary(Of String, Object))

            ' The file filter accepts any suffix, but this pattern takes a single digit:
            ' master_3.db gives grade 3, while master_12.db fails here and its grade is read from
            ' the database instead.
            Dim patGrade As New Regex("master_(\d)\.db$", RegexOptions.IgnoreCase)

            For Each fp In dbFiles
                Dim fname = Path.GetFileName(fp)
                Dim gMatch = patGrade.Match(fname)

                ' 파일명에서 학년 우선 추출, 없으면 DB 내용에서 읽음
                Dim g As Integer = -1
                ' When the name gives no grade, g stays -1 so the database lookup below is
                ' attempted.
                If gMatch.Success Then g = Integer.Parse(gMatch.Groups(1).Value)

                ' 행수
                Dim rows As Long = 0
                Try
                    Dim csv = "Data Source=" & fp & ";Version=3;UTF8Encoding=True;Read Only=True;"
                    Using cnn = New SQLiteConnection(csv)
                        cnn.Open()
                        Using cmd = New SQLiteCommand("SELECT COUNT(*) FROM 교육과정원본", cnn)
                            ' A missing table or an unreadable file throws here; the catch logs it
                            ' and moves on to the next file.
                            rows = Convert.ToInt64(cmd.ExecuteScalar())
                        End Using
                        ' g 가 파일명에서 못 읽혔으면 DB에서
                        If g < 0 Then
                            Using cmd = New SQLiteCommand("SELECT DISTINCT 학년 FROM 교육과정원본 LIMIT 1", cnn)
                                Dim rv = cmd.ExecuteScalar()
                                ' An empty table returns no value, which leaves g at -1, so the
                                ' file is skipped just below.
                                If rv IsNot Nothing AndAlso Not IsDBNull(rv) Then g = Convert.ToInt32(rv)
                            End Using
                        End If
                    End Using
                Catch ex As Exception
                    log.AppendLine("  [오류] " & fname & " 읽기 실패: " & ex.Message)
                    Continue For
                End Try

                If g < 0 Then
                    log.AppendLine("  [경고] " & fname & " 학년 확인 불가 → 건너뜀")
                    Continue For
                End If

                ' 파일 SHA256 계산 (파일 무결성 검증용)
                Dim fileBytes = File.ReadAllBytes(fp)
                ' The whole file is read into memory. An IO error on that read sits outside the
                ' inner Try and goes to the outer catch, which stops the scan and writes no
                ' manifest.
                Dim fileSize = CLng(fileBytes.Length)
                Dim sha256Hex As String
                ' Each of the 32 hash bytes becomes two lowercase hex digits, giving 64
                ' characters; this is the same logic as Sha256Hex.
                Using sha = System.Security.Cryptography.SHA256.Create()
                    Dim hash = sha.ComputeHash(fileBytes)
                    Dim sb = New StringBuilder(hash.Length * 2)
                    For Each b In hash
                        sb.Append(b.ToString("x2"))
                    Next
                    sha256Hex = sb.ToString()
                End Using

                ' 파일 수정시각 → ver (신선도 체크용)
                Dim ver As String = File.GetLastWriteTime(fp).ToString("yyyyMMddHHmmss")

                ' ver is the file's local last-write time formatted as yyyyMMddHHmmss; a file
                ' written at 14:05:09 ends in 140509.
                Dim entry = New Dictionary(Of String, Object) From {
                    {"file", fname},
                    {"ver",  ver},
                    {"size", fileSize},
                    {"sha256", sha256Hex},
                    {"rows", rows}
                }
                ' Assignment rather than Add: when two files resolve to the same grade, the one
                ' processed last wins, with no warning.
                gradeEntries(g) = entry
                log.AppendLine("  " & g & "학년: " & fname & " | ver=" & ver & " size=" & fileSize & " rows=" & rows & " sha256=" & sha256Hex)
            Next

            ' JSON 구성 및 저장
            Dim gradeObj = New Dictionary(Of String, Object)
            ' SortedDictionary yields grades in ascending order, so the JSON lists "1" before "2"
            ' whatever order the files were enumerated in. Keys become strings because JSON object
            ' keys are strings.
            For Each kv In gradeEntries
                gradeObj(kv.Key.ToString()) = kv.Value
            Next

            Dim root = New Dictionary(Of String, Object) From {
                {"year",      year},
                {"generated", DateTime.Now.ToString("yyyyMMddHHmmss")},
                {"grades",    gradeObj}
            }

            Dim jsonOpts = New System.Text.Json.JsonSerializerOptions() With {
                .WriteIndented = True,
                .Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping
            }
            Dim jsonBytes = System.Text.Json.JsonSerializer.SerializeToUtf8Bytes(root, jsonOpts)
            Dim manifestPath = Path.Combine(seedDir, "curri_manifest.json")
            ' Raw UTF-8 bytes without a BOM, overwriting any previous manifest.
            File.WriteAllBytes(manifestPath, jsonBytes)

            log.AppendLine()
            log.AppendLine("학년수  : " & gradeEntries.Count)
            log.AppendLine("→ " & manifestPath)
            log.AppendLine("완료.")
        Catch ex As Exception
            log.AppendLine("[치명적 오류] " & ex.ToString())
        End Try

        ' ── 로그 파일 기록 ──
        Try
            System.IO.File.AppendAllText(logPath, log.ToString() & Environment.NewLine, New System.Text.UTF8Encoding(True))
        Catch
        End Try
        ' ── Debug 출력 창 ──
        Try : System.Diagnostics.Trace.WriteLine(log.ToString()) : Catch : End Try
    End Sub

    ' ════════════════════════════════════════════
    '  3. seed 폴더 경로 헬퍼 (공개)
    ' ════════════════════════════════════════════
    Public Function GetSeedFolder(basePath As String) As String
        ' The same path that BuildSeed writes into and BuildManifest scans.
        Dim contentRoot = ResolveContentRoot(basePath)
        Return Path.Combine(contentRoot, "프로그램자료", "seed")
    End Function

    ' ════════════════════════════════════════════
    '  4. 시드 적용 헬퍼
    ' ════════════════════════════════════════════

    ' 바이트 배열 SHA256 → 소문자 16진 문자열
    Private Function Sha256Hex(bytes As Byte()) As String
        ' Example: a byte 0x0A appends "0a", and the 32-byte hash gives a 64-character string.
        Using sha = System.Security.Cryptography.SHA256.Create()
            Dim hash = sha.ComputeHash(bytes)
            Dim sb = New StringBuilder(hash.Length * 2)
            For Each b In hash
                sb.Append(b.ToString("x2"))
            Next
            Return sb.ToString()
        End Using
    End Function

    ' applyseed.log 기록
    Private Sub WriteApplyLog(text As String)
        Try
            ' A write failure is swallowed, so logging does not interrupt the caller.
            System.IO.File.AppendAllText(Path.Combine(System.AppContext.BaseDirectory, "applyseed.log"), text & Environment.NewLine, New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    ' seed DB의 해당 학년 교육과정원본 행을 master DB에 병합
    Private Function MergeMaster(masterDbPath As String, seedDbPath As String, g As Integer) As Integer
        ' Creates the file and the table when absent so the INSERT has a target; the schema
        ' matches the one BuildSeed creates.
        If Not File.Exists(masterDbPath) Then SQLiteConnection.CreateFile(masterDbPath)
        Dim affected = 0
        Using cnn = New SQLiteConnection("Data Source=" & masterDbPath & ";Version=3;UTF8Encoding=True;")
            cnn.Open()
            Using cmd = New SQLiteCommand(
                "CREATE TABLE IF NOT EXISTS 교육과정원본 (" &
                "id INTEGER PRIMARY KEY AUTOINCREMENT, " &
                "학년 INTEGER NOT NULL, 학기 TEXT NOT NULL, " &
                "교과코드 TEXT NOT NULL, 교과명 TEXT NOT NULL, " &
                "출판사 TEXT NOT NULL, 연도 TEXT NOT NULL, " &
                "데이터 TEXT, 출처 TEXT DEFAULT 'local', " &
                "수정일 TEXT DEFAULT (datetime('now','localtime')), " &
                "UNIQUE(학년, 학기, 교과코드, 출판사, 연도));", cnn)
                cmd.ExecuteNonQuery()
            End Using
            ' The seed path is bound as a parameter, so characters in it need no quoting.
            Using cmd = New SQLiteCommand("ATTACH DATABASE @seed AS seeddb", cnn)
                cmd.Parameters.AddWithValue("@seed", seedDbPath)
                cmd.ExecuteNonQuery()
            End Using
            Try
                ' Only grade g rows are copied. id and 수정일 are not selected, so a replaced row
                ' gets a new id and the current local time, while 출처 comes from the seed. A seed
                ' without 교육과정원본 makes this throw to the caller after detaching; SeedHasTable
                ' performs that check.
                Using cmd = New SQLiteCommand(
                    "INSERT OR REPLACE INTO 교육과정원본(학년,학기,교과코드,교과명,출판사,연도,데이터,출처) " &
                    "SELECT 학년,학기,교과코드,교과명,출판사,연도,데이터,출처 FROM seeddb.교육과정원본 WHERE 학년=@g", cnn)
                    cmd.Parameters.AddWithValue("@g", g)
                    affected = cmd.ExecuteNonQuery()
                End Using
            Finally
                ' Detach runs even when the copy fails, and its own error is ignored so that the
                ' original exception is the one that propagates.
                Try
                    Using cmd = New SQLiteCommand("DETACH DATABASE seeddb", cnn)
                        cmd.ExecuteNonQuery()
                    End Using
                Catch
                End Try
            End Try
        End Using
        Return affected
    End Function

    ' seed DB에 지정 테이블이 있는지 확인
    Private Function SeedHasTable(seedDbPath As String, tableName As String) As Boolean
        Try
            ' Opened read-only; any error, including a file that cannot be opened, reports False
            ' instead of throwing.
            Using cnn = New SQLiteConnection("Data Source=" & seedDbPath & ";Version=3;UTF8Encoding=True;Read Only=True;")
                cnn.Open()
                Using cmd = New SQLiteCommand("SELECT COUNT(*) FROM sqlite_master WHERE type='table' AND name=@n", cnn)
                    cmd.Parameters.AddWithValue("@n", tableName)
                    Return Convert.ToInt64(cmd.ExecuteScalar()) > 0L
                End Using
            End Using
        Catch ex As Exception
            Return False
        End Try
    End Function

    ' seed DB의 해당 학년 검인정마스터 행을 개인 DB에 병합
    Private Function MergePubMaster(personalDbPath As String, seedDbPath As String, g As Integer) As Integer
        Dim affected = 0
        Using cnn = New SQLiteConnection("Data Source=" & personalDbPath & ";Version=3;UTF8Encoding=True;")
            cnn.Open()
            ' Same attach-copy-detach sequence as MergeMaster, for 검인정마스터, but with no explicit
            ' file creation. A seed row replaces the personal row with the same grade, semester,
            ' code, publisher and year, including its 표시순서, 홈페이지 and 메모.
            Using cmd = New SQLiteCommand(
                "CREATE TABLE IF NOT EXISTS 검인정마스터 (" &
                "id INTEGER PRIMARY KEY AUTOINCREMENT, " &
                "학년 INTEGER NOT NULL, 학기 TEXT NOT NULL, " &
                "교과코드 TEXT NOT NULL, 출판사 TEXT NOT NULL, 연도 TEXT NOT NULL, " &
                "표시순서 INTEGER DEFAULT 0, 홈페이지 TEXT DEFAULT '', 메모 TEXT DEFAULT '', " &
                "수정일 TEXT DEFAULT (datetime('now','localtime')), " &
                "UNIQUE(학년, 학기, 교과코드, 출판사, 연도));", cnn)
                cmd.ExecuteNonQuery()
            End Using
            Using cmd = New SQLiteCommand("ATTACH DATABASE @seed AS seeddb", cnn)
                cmd.Parameters.AddWithValue("@seed", seedDbPath)
                cmd.ExecuteNonQuery()
            End Using
            Try
                ' id and 수정일 are left to the target table, so replaced rows get fresh values, and
                ' the row count is returned to the caller.
                Using cmd = New SQLiteCommand(
                    "INSERT OR REPLACE INTO 검인정마스터(학년,학기,교과코드,출판사,연도,표시순서,홈페이지,메모) " &
                    "SELECT 학년,학기,교과코드,출판사,연도,표시순서,홈페이지,메모 FROM seeddb.검인정마스터 WHERE 학년=@g", cnn)
                    cmd.Parameters.AddWithValue("@g", g)
                    affected = cmd.ExecuteNonQuery()
                End Using
            Finally
                Try
                    Using cmd = New SQLiteCommand("DETACH DATABASE seeddb", cnn)
                        cmd.ExecuteNonQuery()
                    End Using
                Catch
                End Try
            End Try
        End Using
        Return affected
    End Function

End Module
End Namespace
