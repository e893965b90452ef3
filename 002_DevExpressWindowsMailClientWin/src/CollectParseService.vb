' Converts schedule spreadsheets (.ss7 and .ss8 files opened through FarPoint Spread) from one
' fixed folder tree into SQLite tables, and writes logs and cell dumps for checking column
' layouts. Run walks 시도 and 학교 subfolders, takes grade, term and subject code from each .ss7 file
' name, and inserts one row per usable sheet row into 진도, with one transaction per school. Schools
' already present are skipped, so a rerun continues where the last one stopped. RunKan loads
' *관련영역.ss8 files into 관련영역raw, skipping file names already stored, then rebuilds two aggregate
' tables and a CSV from every raw row. All parsers read cells through SafeGet and clean text with
' the shared string helpers.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread
Imports System.Data.SQLite

''' <summary>
''' 전국진도표 파싱(ss7) → SQLite 변환 엔진.
''' </summary>
Partial Module CollectParseService
    ''' <summary>
    ''' Looks up a subject code from a file name or cell and returns a display name; the key must
    ''' match exactly. Run uses the code itself as the name when the key is missing, so an unknown
    ''' code becomes its own subject name. RunKan uses the map only when the subject cell is blank
    ''' but the code cell is filled. 학 and 융 map to the same value, so the stored name alone cannot
    ''' tell those two codes apart.
    ''' </summary>
    Private ReadOnly SubjectMap As New Dictionary(Of String, String) From {
        {"국", "국어"}, {"수", "수학"}, {"사", "사회"}, {"과", "과학"}, {"도", "도덕"},
        {"실", "실과"}, {"체", "체육"}, {"음", "음악"}, {"미", "미술"}, {"영", "영어"},
        {"바", "바른생활"}, {"슬", "슬기로운생활"}, {"즐", "즐거운생활"},
        {"창", "창체"}, {"종", "창체(종합)"}, {"학", "학자(학교자율)"}, {"융", "학자(학교자율)"},
        {"자", "창체(자율)"}, {"동", "창체(동아리)"}, {"봉", "창체(봉사)"}, {"진", "창체(진로)"},
        {"안", "안전"}, {"환", "환경"}, {"독", "독서"}, {"인", "인성"}, {"통", "통합"},
        {"문", "문화"}, {"정", "정보"}, {"보", "보건"},
        {"한", "한자"}, {"외", "외국어"}, {"고정시간", "고정시간"}
    }
    ''' <summary>
    ''' A code in this set marks a file as 창체. Run then reads it with a separate column layout,
    ''' stores 창체=1 and leaves the publisher empty. Matching is exact, so a code with any extra
    ''' characters falls outside the set.
    ''' </summary>
    Private ReadOnly ChangCodes As New HashSet(Of String) From {"자", "동", "봉", "진", "창", "종"}
    ''' <summary>
    ''' Each name is tried in order as a prefix of an .ss8 file stem, and the first match wins.
    ''' Longer official names come before the short forms that are their prefixes, for example
    ''' 강원특별자치도 before 강원. With the order reversed, the short form would match first and the rest of
    ''' the long name would stay attached to the school name. A stem that matches none leaves 시도
    ''' empty and keeps the whole stem for school parsing.
    ''' </summary>
    Private ReadOnly SidoNames As String() = New String() {
        "강원특별자치도", "전북특별자치도", "충청북도", "충청남도", "경상북도", "경상남도", "전라북도", "전라남도", "제주특별자치도",
        "제주", "강원", "경기", "인천", "서울", "부산", "대구", "광주", "대전", "울산", "세종", "충북", "충남", "전북", "전남", "경북", "경남"}

    ''' <summary>
    ''' Creates or upgrades the 진도 schema, loads the set of schools already stored, processes each
    ''' remaining school folder, and then logs totals and sample queries. Log text builds up in
    ''' memory and is written to the log file only at the end, or at once when the raw folder is
    ''' missing. If an exception escapes, the console output, the progress file and the current-file
    ''' marker are all that remain of the run.
    ''' </summary>
    Public Sub Run()
        ' All inputs and outputs sit under one fixed folder. The current-file marker names the
        ' .ss7 file being opened, and any full path listed in the skip file is passed over on
        ' later runs.
        Dim rawRoot As String = "C:\0진도표수집\raw"
        Dim dbPath As String = "C:\0진도표수집\전국진도표.db"
        Dim logPath As String = "C:\0진도표수집\parse.log"
        Dim progressPath As String = "C:\0진도표수집\parse_progress.log"
        Dim currentPath As String = "C:\0진도표수집\parse_current.txt"
        Dim skipPath As String = "C:\0진도표수집\parse_skip.txt"
        ' Each line of the skip file must be a full path as returned by Directory.GetFiles,
        ' compared without regard to case. Blank lines are ignored, and a read error leaves the
        ' set empty instead of stopping the run.
        Dim skipFiles As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
        Try
            If File.Exists(skipPath) Then
                For Each line As String In File.ReadAllLines(skipPath)
                    Dim t As String = line.Trim()
                    If t <> "" Then skipFiles.Add(t)
                Next
            End If
        Catch
        End Try

        Dim sb As New StringBuilder()
        ' Every message goes both to the console and to the buffer that is later saved as the log
        ' file.
        Dim log As Action(Of String) = Sub(msg As String)
                                           sb.AppendLine(msg)
                                           Console.WriteLine(msg)
                                       End Sub
        Dim sidoFilter As String = ""
        Dim args As String() = Environment.GetCommandLineArgs()
        ' When the word collectparse appears on the command line, the argument after it becomes
        ' the 시도 filter; the bounds check ignores a collectparse at the very end. With no such
        ' argument, EASYEDU_PARSE_SIDO is used instead. 전체 or all, in any case, means no filter.
        For i As Integer = 0 To args.Length - 1
            If String.Equals(args(i), "collectparse", StringComparison.OrdinalIgnoreCase) AndAlso i + 1 <= args.Length - 1 Then sidoFilter = args(i + 1).Trim()
        Next
        If sidoFilter = "" Then sidoFilter = If(Environment.GetEnvironmentVariable("EASYEDU_PARSE_SIDO"), "").Trim()
        If String.Equals(sidoFilter, "전체", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(sidoFilter, "all", StringComparison.OrdinalIgnoreCase) Then sidoFilter = ""
        log("=== 전국진도표 파싱 시작 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  (대상 시도: " & If(sidoFilter = "", "전체", sidoFilter) & ") ===")

        If Not Directory.Exists(rawRoot) Then
            log("[중단] raw 폴더 없음: " & rawRoot)
            File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8)
        Else
            ' The busy timeout makes the driver wait on a locked database before it raises an
            ' error. BeginTxWithRetry and CommitWithRetry add their own waits on top of this.
            Dim connStr As String = "Data Source=" & dbPath & ";Version=3;UTF8Encoding=True;BusyTimeout=120000;"
            Using conn As New SQLiteConnection(connStr)
                conn.Open()
                Using cmd As SQLiteCommand = conn.CreateCommand()
                    ' WAL journaling lets other readers keep reading while this process writes,
                    ' and synchronous=NORMAL cuts the number of disk flushes per commit.
                    cmd.CommandText = "PRAGMA journal_mode=WAL; PRAGMA synchronous=NORMAL;"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE TABLE IF NOT EXISTS 진도 (시도 TEXT, 학교 TEXT, 학년 INTEGER, 학기 INTEGER, 과목코드 TEXT, 과목명 TEXT, 창체 INTEGER, 순번 INTEGER, 영역 TEXT, 단원명 TEXT, 차시 TEXT, 학습주제 TEXT, 범교과 TEXT, 성취기준 TEXT, 관련영역1 TEXT, 관련영역2 TEXT, 관련영역3 TEXT, 출판사 TEXT);"
                    cmd.ExecuteNonQuery()
                    Dim hasPublisher As Boolean = False
                    cmd.CommandText = "PRAGMA table_info(진도);"
                    Using rd As SQLiteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            If String.Equals(SafeStr(rd, 1), "출판사", StringComparison.Ordinal) Then hasPublisher = True
                        End While
                    End Using
                    If Not hasPublisher Then
                        cmd.CommandText = "ALTER TABLE 진도 ADD COLUMN 출판사 TEXT;"
                        cmd.ExecuteNonQuery()
                    End If
                    ' The indexes match the filters used below: 학년, 과목코드 and 창체 in the summary
                    ' queries, and 시도 and 학교 for the DISTINCT scan of stored schools.
                    cmd.CommandText = "CREATE INDEX IF NOT EXISTS ix_진도 ON 진도(학년,과목코드,창체);"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE INDEX IF NOT EXISTS ix_진도_학교 ON 진도(시도,학교);"
                    cmd.ExecuteNonQuery()
                End Using

                ' Keys are 시도 and 학교 joined by a tab. All of a school's rows are committed
                ' together, so a present key means its folder went through one committed pass, and
                ' the whole folder is skipped. A school that committed zero rows leaves no trace
                ' in the table and is visited again on the next run.
                Dim loaded As New HashSet(Of String)
                Using cmd As SQLiteCommand = conn.CreateCommand()
                    cmd.CommandText = "SELECT DISTINCT 시도, 학교 FROM 진도;"
                    Using rd As SQLiteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            loaded.Add(SafeStr(rd, 0) & vbTab & SafeStr(rd, 1))
                        End While
                    End Using
                End Using
                log("  기적재 학교 " & CStr(loaded.Count) & "개 → skip 대상")

                ' The filter compares the folder name exactly, with ordinal and case-sensitive
                ' matching; an empty filter keeps every 시도 folder. totalSchools also counts
                ' schools that will be skipped, and it is used only as the progress denominator.
                Dim sidoDirs As String() = Directory.GetDirectories(rawRoot).Where(Function(d) sidoFilter = "" OrElse String.Equals(Path.GetFileName(d), sidoFilter, StringComparison.Ordinal)).ToArray()
                Dim totalSchools As Integer = sidoDirs.Sum(Function(d) Directory.GetDirectories(d).Length)
                log("  대상 시도 " & CStr(sidoDirs.Length) & "개 / 학교 " & CStr(totalSchools) & "개")

                Dim newFiles As Integer = 0
                Dim newRows As Integer = 0
                Dim failures As Integer = 0
                Dim newSchools As Integer = 0
                Dim skippedSchools As Integer = 0
                Dim visitedSchools As Integer = 0
                Dim openedFiles As Integer = 0
                Dim startTime As DateTime = DateTime.Now

                ' One command is reused for every insert. Its parameters are bound once here, only
                ' their values change per row, and its Transaction is reassigned for each school.
                Dim ins As SQLiteCommand = conn.CreateCommand()
                ins.CommandText = "INSERT INTO 진도 (시도,학교,학년,학기,과목코드,과목명,창체,순번,영역,단원명,차시,학습주제,범교과,성취기준,관련영역1,관련영역2,관련영역3,출판사) VALUES (@si,@sc,@h,@k,@c,@cn,@ch,@no,@ar,@un,@cs,@de,@bg,@ac,@f1,@f2,@f3,@pub);"
                Dim pSido As SQLiteParameter = ins.Parameters.Add("@si", DbType.String)
                Dim pSchool As SQLiteParameter = ins.Parameters.Add("@sc", DbType.String)
                Dim pGrade As SQLiteParameter = ins.Parameters.Add("@h", DbType.Int32)
                Dim pTerm As SQLiteParameter = ins.Parameters.Add("@k", DbType.Int32)
                Dim pCode As SQLiteParameter = ins.Parameters.Add("@c", DbType.String)
                Dim pName As SQLiteParameter = ins.Parameters.Add("@cn", DbType.String)
                Dim pChang As SQLiteParameter = ins.Parameters.Add("@ch", DbType.Int32)
                Dim pNo As SQLiteParameter = ins.Parameters.Add("@no", DbType.Int32)
                Dim pArea As SQLiteParameter = ins.Parameters.Add("@ar", DbType.String)
                Dim pUnit As SQLiteParameter = ins.Parameters.Add("@un", DbType.String)
                Dim pLesson As SQLiteParameter = ins.Parameters.Add("@cs", DbType.String)
                Dim pTopic As SQLiteParameter = ins.Parameters.Add("@de", DbType.String)
                Dim pCross As SQLiteParameter = ins.Parameters.Add("@bg", DbType.String)
                Dim pStandard As SQLiteParameter = ins.Parameters.Add("@ac", DbType.String)
                Dim pRel1 As SQLiteParameter = ins.Parameters.Add("@f1", DbType.String)
                Dim pRel2 As SQLiteParameter = ins.Parameters.Add("@f2", DbType.String)
                Dim pRel3 As SQLiteParameter = ins.Parameters.Add("@f3", DbType.String)
                Dim pPub As SQLiteParameter = ins.Parameters.Add("@pub", DbType.String)

                For Each sidoDir As String In sidoDirs
                    Dim sido As String = Path.GetFileName(sidoDir)
                    For Each schoolDir As String In Directory.GetDirectories(sidoDir)
                        Dim school As String = Path.GetFileName(schoolDir)
                        visitedSchools += 1
                        If loaded.Contains(sido & vbTab & school) Then
                            skippedSchools += 1
                        Else
                            ' Each school runs in its own transaction. Per-file errors are caught
                            ' further in and counted, so the school still commits the rows of its
                            ' readable files. Only an error outside that handler, such as listing
                            ' files, starting the transaction or committing, rolls the school back
                            ' and keeps it out of loaded, so a later run tries it again.
                            Dim tx As SQLiteTransaction = Nothing
                            Dim schoolFiles As Integer = 0
                            Dim schoolRows As Integer = 0
                            Dim ok As Boolean = False
                            Try
                                tx = BeginTxWithRetry(conn)
                                ins.Transaction = tx
                                ' Take a file 52학기국서울가나 in folder 서울 and school folder 가나. The
                                ' first character gives grade 5 and the second gives term 2. The
                                ' text after 학기 is 국서울가나, and removing the 시도+학교 suffix leaves
                                ' code 국. A name without 학기, shorter than 4 characters, or whose
                                ' first two characters are not digits is skipped and not counted
                                ' anywhere.
                                For Each ss7Path As String In Directory.GetFiles(schoolDir, "*.ss7")
                                    Dim name As String = Path.GetFileNameWithoutExtension(ss7Path)
                                    If name.IndexOf("학기") < 0 OrElse name.Length < 4 Then Continue For
                                    Dim hi As Integer
                                    If Not Integer.TryParse(name.Substring(0, 1), hi) Then Continue For
                                    Dim hk As Integer
                                    If Not Integer.TryParse(name.Substring(1, 1), hk) Then Continue For
                                    Dim rest As String = name.Substring(name.IndexOf("학기") + 2)
                                    Dim suffix As String = sido & school
                                    ' When the remainder does not end in 시도+학교, the whole
                                    ' remainder is kept as the code. Without a SubjectMap hit,
                                    ' that text is then stored as both the code and the subject
                                    ' name.
                                    Dim code As String = If(rest.EndsWith(suffix), rest.Substring(0, rest.Length - suffix.Length), rest)
                                    ' Empty codes and 고정시간 files produce no rows and change no
                                    ' counter.
                                    If code = "" OrElse code = "고정시간" Then Continue For
                                    Dim subjectName As String = If(SubjectMap.ContainsKey(code), SubjectMap(code), code)
                                    Dim isChang As Boolean = ChangCodes.Contains(code)
                                    ' A listed file counts as a failure and is never opened. Only
                                    ' the first 40 failures of the whole run are written to the
                                    ' log, but the counter keeps going up.
                                    If skipFiles.Contains(ss7Path) Then
                                        failures += 1
                                        If failures <= 40 Then log("[스킵] 행오버 파일 건너뜀: " & ss7Path)
                                    Else
                                        Try
                                            ' The path is written before Open, so if the process
                                            ' stops inside Open, this file still names the
                                            ' spreadsheet that was being read. Write errors are
                                            ' ignored.
                                            File.WriteAllText(currentPath, ss7Path, Encoding.UTF8)
                                        Catch
                                        End Try
                                        ' Each file gets a new hidden FpSpread, which the Finally
                                        ' block disposes on every path. That includes the early
                                        ' Continue For for a file with no sheets, which also
                                        ' bypasses the schoolFiles and openedFiles counters.
                                        Dim sp As FpSpread = Nothing
                                        Try
                                            sp = New FpSpread()
                                            sp.Visible = False
                                            sp.Open(ss7Path)
                                            If sp.Sheets.Count = 0 Then
                                                failures += 1
                                                Continue For
                                            End If
                                            ' Rows are read from the sheet the file marks as
                                            ' active, which may not be the first sheet.
                                            Dim sheet As SheetView = sp.ActiveSheet
                                            Dim seq As Integer = 0
                                            Dim lastUnit As String = ""
                                            Dim publisher As String = ""
                                            ' The publisher is the first line of row 0, column 46.
                                            ' If that is blank, the code scans column 49 from row
                                            ' 1 down and takes the first non-blank first line. 창체
                                            ' files never get a publisher.
                                            If Not isChang Then
                                                publisher = FirstLine(SafeGet(sheet, 0, 46))
                                                If publisher = "" Then
                                                    For r As Integer = 1 To sheet.RowCount - 1
                                                        Dim v As String = FirstLine(SafeGet(sheet, r, 49))
                                                        If v <> "" Then
                                                            publisher = v
                                                            Exit For
                                                        End If
                                                    Next
                                                End If
                                            End If

                                            ' Row 0 is never read as data. The two branches use
                                            ' different column sets for 창체 and subject files: only
                                            ' 창체 rows fill area, and only subject rows fill
                                            ' standard. Unit and topic each fall back to a second
                                            ' column when the first one is blank.
                                            For r As Integer = 1 To sheet.RowCount - 1
                                                Dim area As String = ""
                                                Dim unit As String = ""
                                                Dim lesson As String = ""
                                                Dim topic As String = ""
                                                Dim cross As String = ""
                                                Dim standard As String = ""
                                                Dim rel1 As String = ""
                                                Dim rel2 As String = ""
                                                Dim rel3 As String = ""
                                                If isChang Then
                                                    area = SafeGet(sheet, r, 5)
                                                    unit = SafeGet(sheet, r, 1)
                                                    topic = SafeGet(sheet, r, 3)
                                                    lesson = SafeGet(sheet, r, 4)
                                                    cross = JoinLines(SafeGet(sheet, r, 35))
                                                    rel1 = JoinLines(SafeGet(sheet, r, 10))
                                                    rel2 = JoinLines(SafeGet(sheet, r, 11))
                                                    rel3 = JoinLines(SafeGet(sheet, r, 12))
                                                Else
                                                    unit = SafeGet(sheet, r, 24)
                                                    If unit = "" Then unit = SafeGet(sheet, r, 22)
                                                    lesson = SafeGet(sheet, r, 27)
                                                    topic = SafeGet(sheet, r, 31)
                                                    If topic = "" Then topic = SafeGet(sheet, r, 34)
                                                    standard = JoinLines(SafeGet(sheet, r, 39))
                                                    cross = JoinLines(SafeGet(sheet, r, 41))
                                                    rel1 = JoinLines(SafeGet(sheet, r, 41))
                                                    rel2 = JoinLines(SafeGet(sheet, r, 42))
                                                    rel3 = JoinLines(SafeGet(sheet, r, 43))
                                                End If
                                                ' Rows with no area, unit or topic are skipped, and
                                                ' so are the placeholder texts in the unit column.
                                                ' Skipped rows neither take a sequence number nor
                                                ' change lastUnit.
                                                If area = "" AndAlso unit = "" AndAlso topic = "" Then Continue For
                                                If unit = "오른쪽 버튼 부호변경" OrElse unit = "왼쪽 버튼 부호변경" Then Continue For
                                                If unit = "필요시 입력하세요" Then Continue For
                                                ' The last non-blank unit is carried down to the
                                                ' rows after it: units A, blank, blank, B are stored
                                                ' as A, A, A, B. lastUnit starts empty for each
                                                ' file, so leading rows that have only an area or
                                                ' topic keep an empty unit.
                                                If unit <> "" Then
                                                    lastUnit = unit
                                                Else
                                                    unit = lastUnit
                                                End If
                                                Dim pub As String = If(isChang, "", publisher)
                                                ' seq numbers the inserted rows of one file as 1, 2,
                                                ' 3 and so on with no gaps, because it moves only
                                                ' after all skip checks pass. It starts again for
                                                ' each file.
                                                seq += 1
                                                pSido.Value = sido
                                                pSchool.Value = school
                                                pGrade.Value = hi
                                                pTerm.Value = hk
                                                pCode.Value = code
                                                pName.Value = subjectName
                                                pChang.Value = If(isChang, 1, 0)
                                                pNo.Value = seq
                                                pArea.Value = area
                                                pUnit.Value = unit
                                                pLesson.Value = lesson
                                                pTopic.Value = topic
                                                pCross.Value = cross
                                                pStandard.Value = standard
                                                pRel1.Value = rel1
                                                pRel2.Value = rel2
                                                pRel3.Value = rel3
                                                pPub.Value = pub
                                                ins.ExecuteNonQuery()
                                                schoolRows += 1
                                            Next
                                            ' This counter is reached only when every row of the
                                            ' file went through. A file that throws partway is
                                            ' counted under failures instead.
                                            schoolFiles += 1
                                        Catch exFile As Exception
                                            failures += 1
                                            If failures <= 40 Then log("[오류] " & ss7Path & " : " & exFile.Message)
                                        Finally
                                            If sp IsNot Nothing Then
                                                sp.Dispose()
                                                sp = Nothing
                                            End If
                                        End Try
                                        ' openedFiles counts files that got past the skip list and
                                        ' did not leave early. On every 100th file the code runs a
                                        ' full collection, waits for finalizers, and collects
                                        ' again, so objects freed by finalizers are reclaimed as
                                        ' well.
                                        openedFiles += 1
                                        If openedFiles Mod 100 = 0 Then
                                            GC.Collect()
                                            GC.WaitForPendingFinalizers()
                                            GC.Collect()
                                        End If
                                    End If
                                Next
                                ' The commit comes after all files of the school. Only when it
                                ' succeeds are the school's counters added to the totals and its
                                ' key put into loaded.
                                CommitWithRetry(tx)
                                ok = True
                            Catch exSchool As Exception
                                ' Rollback errors are swallowed so that the school's own error is
                                ' the one logged. The Finally block disposes the transaction on
                                ' both the success and failure paths.
                                Try
                                    If tx IsNot Nothing Then tx.Rollback()
                                Catch
                                End Try
                                log("[학교오류] " & sido & "/" & school & " : " & exSchool.Message)
                            Finally
                                If tx IsNot Nothing Then tx.Dispose()
                            End Try

                            If ok Then
                                newSchools += 1
                                newFiles += schoolFiles
                                newRows += schoolRows
                                loaded.Add(sido & vbTab & school)
                            End If
                            ' Progress is reported right after the 50th, 100th and later newly
                            ' committed schools. The ok check stops a failed school that comes
                            ' after the 50th from printing the same line again. Rate is new
                            ' schools per minute: 100 schools in 20.0 minutes gives 5.0. The
                            ' progress file is overwritten each time and holds only the latest
                            ' line.
                            If newSchools > 0 AndAlso newSchools Mod 50 = 0 AndAlso ok Then
                                Dim elapsed As Double = (DateTime.Now - startTime).TotalMinutes
                                Dim rate As Double = If(elapsed > 0, newSchools / elapsed, 0.0)
                                Dim progressLine As String = DateTime.Now.ToString("HH:mm:ss") & "  진행 " & CStr(skippedSchools + newSchools) & "/" & CStr(totalSchools) & " 학교(신규 " & CStr(newSchools) & " · skip " & CStr(skippedSchools) & ") / 파일 " & CStr(newFiles) & " / 행 " & CStr(newRows) & " / 실패 " & CStr(failures) & "  (" & rate.ToString("0.0") & "교/분, 경과 " & elapsed.ToString("0.0") & "분)"
                                Try
                                    File.WriteAllText(progressPath, progressLine & Environment.NewLine, Encoding.UTF8)
                                Catch
                                End Try
                                Console.WriteLine(progressLine)
                            End If
                        End If
                    Next
                Next

                log("── 파싱 완료 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ──")
                log("  신규 학교 " & CStr(newSchools) & "개 / skip " & CStr(skippedSchools) & "개 / 순회 " & CStr(visitedSchools) & "개")
                log("  신규 파일 " & CStr(newFiles) & "개 / 신규 행 " & CStr(newRows) & "개 / 실패 " & CStr(failures) & "개")
                ' These totals cover the whole table, not just this run. Schools are counted by 시도
                ' and 학교 joined with a separator, so the same school name in two 시도 counts twice.
                log("  전국진도표.db 누적 총 행수 " & CStr(ScalarInt(conn, "SELECT COUNT(*) FROM 진도")) & " / 총 학교수 " & CStr(ScalarInt(conn, "SELECT COUNT(DISTINCT 시도||'|'||학교) FROM 진도")))
                ' Runs one COUNT query per grade, 1 through 6.
                log("  창체 행수(학년별): " & String.Join("  ", Enumerable.Range(1, 6).Select(Function(g) CStr(g) & "학년=" & CStr(ScalarInt(conn, "SELECT COUNT(*) FROM 진도 WHERE 창체=1 AND 학년=" & CStr(g))))))

                ' The queries from here on only print samples and distributions to the log; none
                ' of them changes any data.
                log("── 샘플: 5·6학년 창체 영역별 활동명(상위 12) ──")
                DumpQuery(conn, log, "SELECT 학년,영역,단원명,COUNT(*) c FROM 진도 WHERE 창체=1 AND 학년 IN(5,6) AND 단원명<>'' GROUP BY 학년,영역,단원명 ORDER BY c DESC LIMIT 12",
                          Function(rd) CStr(rd.GetInt32(0)) & "학년 [" & SafeStr(rd, 1) & "] " & SafeStr(rd, 2) & " (" & CStr(rd.GetInt32(3)) & ")")
                log("── 샘플: 3학년 수학 대단원·차시(상위 6) ──")
                DumpQuery(conn, log, "SELECT 단원명,차시,학습주제 FROM 진도 WHERE 창체=0 AND 학년=3 AND 과목코드='수' AND 학습주제<>'' LIMIT 6",
                          Function(rd) SafeStr(rd, 0) & " | " & SafeStr(rd, 1) & " | " & Left60(SafeStr(rd, 2)))
                log("── 창체 영역 분포 ──")
                DumpQuery(conn, log, "SELECT 영역,COUNT(*) c FROM 진도 WHERE 창체=1 AND 영역<>'' GROUP BY 영역 ORDER BY c DESC",
                          Function(rd) SafeStr(rd, 0) & ": " & CStr(rd.GetInt32(1)) & "행")
                log("── 관련영역1/2/3 채워진 행수 ──")
                DumpQuery(conn, log, "SELECT 창체, SUM(CASE WHEN 관련영역1<>'' THEN 1 ELSE 0 END), SUM(CASE WHEN 관련영역2<>'' THEN 1 ELSE 0 END), SUM(CASE WHEN 관련영역3<>'' THEN 1 ELSE 0 END) FROM 진도 GROUP BY 창체",
                          Function(rd) "창체=" & CStr(rd.GetInt32(0)) & " → fk1=" & CStr(rd.GetInt32(1)) & " fk2=" & CStr(rd.GetInt32(2)) & " fk3=" & CStr(rd.GetInt32(3)))
                log("── 표본: 교과 관련영역1/2/3 (상위 5) ──")
                DumpQuery(conn, log, "SELECT 과목명,관련영역1,관련영역2,관련영역3 FROM 진도 WHERE 창체=0 AND (관련영역1<>'' OR 관련영역2<>'' OR 관련영역3<>'') LIMIT 5",
                          Function(rd) SafeStr(rd, 0) & " | 1=" & SafeStr(rd, 1) & " | 2=" & SafeStr(rd, 2) & " | 3=" & SafeStr(rd, 3))
                log("── 표본: 창체 관련영역1/2/3 (상위 5) ──")
                DumpQuery(conn, log, "SELECT 과목명,관련영역1,관련영역2,관련영역3 FROM 진도 WHERE 창체=1 AND (관련영역1<>'' OR 관련영역2<>'' OR 관련영역3<>'') LIMIT 5",
                          Function(rd) SafeStr(rd, 0) & " | 1=" & SafeStr(rd, 1) & " | 2=" & SafeStr(rd, 2) & " | 3=" & SafeStr(rd, 3))

                Dim subjectRows As Integer = ScalarInt(conn, "SELECT COUNT(*) FROM 진도 WHERE 창체=0")
                Dim publisherRows As Integer = ScalarInt(conn, "SELECT COUNT(*) FROM 진도 WHERE 창체=0 AND IFNULL(출판사,'')<>''")
                ' Shows the share of subject rows with a non-empty 출판사: 750 of 1000 rows prints
                ' 75.0. With no subject rows it prints 0 and skips the division.
                log("── 출판사 채움(교과 창체=0) " & CStr(publisherRows) & " / " & CStr(subjectRows) & " (" & If(subjectRows > 0, (100.0 * publisherRows / subjectRows).ToString("0.0"), "0") & "%) ──")
                log("── 출판사 분포 상위 25 (교과) ──")
                ' f counts distinct 시도/학교/학년/학기/과목코드 combinations, which are the values each .ss7
                ' file and its folders supply, and the log labels that count as files.
                DumpQuery(conn, log, "SELECT IFNULL(출판사,'(빈값)') p, COUNT(*) c, COUNT(DISTINCT 시도||'|'||학교||'|'||학년||'|'||학기||'|'||과목코드) f FROM 진도 WHERE 창체=0 GROUP BY p ORDER BY c DESC LIMIT 25",
                          Function(rd) SafeStr(rd, 0) & " : " & CStr(rd.GetInt32(1)) & "행 / " & CStr(rd.GetInt32(2)) & "파일")
                log("── 과목별 대표 출판사 상위(수/사/과/국) ──")
                DumpQuery(conn, log, "SELECT 과목명,IFNULL(출판사,'(빈값)') p,COUNT(*) c FROM 진도 WHERE 창체=0 AND 과목코드 IN('수','사','과','국') GROUP BY 과목명,p ORDER BY 과목명,c DESC",
                          Function(rd) SafeStr(rd, 0) & " │ " & SafeStr(rd, 1) & " (" & CStr(rd.GetInt32(2)) & ")")
            End Using
            ' The log file is written only after the connection block ends normally.
            File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8)
            Console.WriteLine("로그: " & logPath)
        End If
    End Sub

    ''' <summary>
    ''' Runs a query and logs one indented line per row, using the caller's formatter. The formatter
    ''' reads columns by position, so its indexes must match the SELECT list.
    ''' </summary>
    Private Sub DumpQuery(ByVal conn As SQLiteConnection, ByVal log As Action(Of String), ByVal sql As String, ByVal fmt As Func(Of SQLiteDataReader, String))
        Using cmd As SQLiteCommand = conn.CreateCommand()
            cmd.CommandText = sql
            Using rd As SQLiteDataReader = cmd.ExecuteReader()
                While rd.Read()
                    log("    " & fmt(rd))
                End While
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' NULL comes back as an empty string. Any other value goes through ToString, so numbers are
    ''' returned as text.
    ''' </summary>
    Private Function SafeStr(ByVal rd As SQLiteDataReader, ByVal i As Integer) As String
        If rd.IsDBNull(i) Then
            Return ""
        Else
            Return rd.GetValue(i).ToString()
        End If
    End Function

    ''' <summary>
    ''' Newlines become spaces before the length check. A 75-character text is cut to its first 60
    ''' characters plus an ellipsis, 61 in all, while text of 60 or fewer characters is returned as
    ''' it is. Nothing in gives an empty string.
    ''' </summary>
    Private Function Left60(ByVal s As String) As String
        If s Is Nothing Then
            Return ""
        Else
            s = s.Replace(vbCrLf, " ").Replace(vbLf, " ")
            If s.Length > 60 Then
                Return s.Substring(0, 60) & "…"
            Else
                Return s
            End If
        End If
    End Function

    ''' <summary>
    ''' Keeps the text before the first CR or LF, trimmed, so a cell holding a name, a line break
    ''' and a note gives just the name. Null or empty input gives an empty string.
    ''' </summary>
    Private Function FirstLine(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        Else
            Dim pos As Integer = s.IndexOfAny(New Char() {ControlChars.Lf, ControlChars.Cr})
            If pos >= 0 Then
                Return s.Substring(0, pos).Trim()
            Else
                Return s.Trim()
            End If
        End If
    End Function

    ''' <summary>
    ''' Splits on CR and LF; the empty piece between a CR and its LF is dropped. Each line is
    ''' trimmed, and blanks and repeats are dropped while first-seen order is kept. The rest are
    ''' joined with " / ", so lines a, b, a give "a / b".
    ''' </summary>
    Private Function JoinLines(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        Else
            Dim parts As New List(Of String)
            For Each piece As String In s.Split(New Char() {ControlChars.Lf, ControlChars.Cr}, StringSplitOptions.RemoveEmptyEntries)
                Dim t As String = piece.Trim()
                If t <> "" AndAlso Not parts.Contains(t) Then parts.Add(t)
            Next
            Return String.Join(" / ", parts)
        End If
    End Function

    ''' <summary>
    ''' Used only for inspection. For each file in a fixed list of .ss7 files, it prints the sheet
    ''' size and the non-blank cells of rows 0–14 in columns 0–60. For columns 40–60 it also prints
    ''' the distinct non-blank values of rows 1–120, showing the first five, each cut by Left60.
    ''' Missing files are noted, and errors go into the report instead of stopping it.
    ''' </summary>
    Public Sub Dump()
        Dim files As String() = New String() {
            "C:\0진도표수집\raw\경기\함현\31학기수경기함현.ss7",
            "C:\0진도표수집\raw\경기\함현\31학기사경기함현.ss7",
            "C:\0진도표수집\raw\경기\함현\31학기과경기함현.ss7",
            "C:\0진도표수집\raw\경기\함현\31학기국경기함현.ss7",
            "C:\0진도표수집\raw\경기\함현\61학기동경기함현.ss7"}
        Dim sb As New StringBuilder()
        For Each p As String In files
            sb.AppendLine("════ " & p & " ════")
            If Not File.Exists(p) Then
                sb.AppendLine("(없음)")
            Else
                Dim sp As FpSpread = Nothing
                Try
                    sp = New FpSpread()
                    sp.Visible = False
                    sp.Open(p)
                    Dim sheet As SheetView = sp.ActiveSheet
                    sb.AppendLine("RowCount=" & CStr(sheet.RowCount) & " ColCount=" & CStr(sheet.ColumnCount))
                    ' Math.Min limits each loop to the real sheet size; a sheet with no rows
                    ' prints no row lines.
                    For r As Integer = 0 To Math.Min(14, sheet.RowCount - 1)
                        Dim cells As New List(Of String)
                        For c As Integer = 0 To Math.Min(60, sheet.ColumnCount - 1)
                            Dim v As String = SafeGet(sheet, r, c)
                            If v <> "" Then cells.Add("[" & CStr(c) & "]" & v)
                        Next
                        sb.AppendLine("r" & CStr(r) & ": " & String.Join(" | ", cells))
                    Next
                    sb.AppendLine("---- distinct non-empty per col (40..60), rows 1..120 ----")
                    Dim lastRow As Integer = Math.Min(120, sheet.RowCount - 1)
                    ' When the sheet has 40 or fewer columns, this section prints only its header.
                    For c As Integer = 40 To Math.Min(60, sheet.ColumnCount - 1)
                        Dim distinct As New List(Of String)
                        For r As Integer = 1 To lastRow
                            Dim v As String = SafeGet(sheet, r, c)
                            If v <> "" AndAlso Not distinct.Contains(v) Then distinct.Add(v)
                        Next
                        If distinct.Count > 0 Then
                            sb.AppendLine("  col " & CStr(c) & " : (" & CStr(distinct.Count) & " distinct) " & String.Join(" || ", distinct.Take(5).Select(Function(x) Left60(x))))
                        End If
                    Next
                Catch ex As Exception
                    sb.AppendLine("오류: " & ex.Message)
                Finally
                    If sp IsNot Nothing Then sp.Dispose()
                End Try
                sb.AppendLine()
            End If
        Next
        File.WriteAllText("C:\0진도표수집\dump.log", sb.ToString(), Encoding.UTF8)
        Console.WriteLine(sb.ToString())
    End Sub

    ''' <summary>
    ''' Does the same kind of inspection for every .ss8 file in raw_kan, but over all sheets. It
    ''' shows rows 0–6 and columns 0–44, and each header gives the file size in bytes. The report
    ''' goes to dumpkan.log and the console.
    ''' </summary>
    Public Sub DumpKan()
        Dim kanDir As String = "C:\0진도표수집\raw_kan"
        Dim sb As New StringBuilder()
        If Directory.Exists(kanDir) Then
            For Each p As String In Directory.GetFiles(kanDir, "*.ss8")
                sb.AppendLine("════════ " & Path.GetFileName(p) & " (" & CStr((New FileInfo(p)).Length) & "B) ════════")
                Dim sp As FpSpread = Nothing
                Try
                    sp = New FpSpread()
                    sp.Visible = False
                    sp.Open(p)
                    sb.AppendLine("시트 수 = " & CStr(sp.Sheets.Count))
                    For i As Integer = 0 To sp.Sheets.Count - 1
                        Dim sheet As SheetView = sp.Sheets(i)
                        sb.AppendLine("  ── 시트[" & CStr(i) & "] name='" & sheet.SheetName & "' Rows=" & CStr(sheet.RowCount) & " Cols=" & CStr(sheet.ColumnCount))
                        For r As Integer = 0 To Math.Min(6, sheet.RowCount - 1)
                            Dim cells As New List(Of String)
                            For c As Integer = 0 To Math.Min(44, sheet.ColumnCount - 1)
                                Dim v As String = SafeGet(sheet, r, c)
                                If v <> "" Then cells.Add("[" & CStr(c) & "]" & v)
                            Next
                            sb.AppendLine("    r" & CStr(r) & ": " & String.Join(" | ", cells))
                        Next
                    Next
                Catch ex As Exception
                    sb.AppendLine("오류: " & ex.Message)
                Finally
                    If sp IsNot Nothing Then sp.Dispose()
                End Try
                sb.AppendLine()
            Next
        Else
            sb.AppendLine("raw_kan 폴더 없음")
        End If
        File.WriteAllText("C:\0진도표수집\dumpkan.log", sb.ToString(), Encoding.UTF8)
        Console.WriteLine(sb.ToString())
    End Sub

    ''' <summary>
    ''' Every parser reads cells through this method. A null sheet, a row or column out of range, an
    ''' empty cell, or any exception from the spreadsheet gives an empty string. Other values are
    ''' converted with ToString and trimmed, so callers treat "" as missing and need no bounds
    ''' checks of their own.
    ''' </summary>
    Private Function SafeGet(ByVal s As SheetView, ByVal row As Integer, ByVal col As Integer) As String
        Try
            If s Is Nothing Then Return ""
            If row < 0 OrElse row >= s.RowCount Then Return ""
            If col < 0 OrElse col >= s.ColumnCount Then Return ""
            Dim v As Object = s.Cells(row, col).Value
            If v Is Nothing Then Return ""
            Return v.ToString().Trim()
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Loads .ss8 files into 관련영역raw and commits after every 100 handled files. It then rebuilds
    ''' the aggregate tables from all of 관련영역raw and writes summary logs plus a CSV for a single
    ''' grade.
    ''' </summary>
    Public Sub RunKan()
        Dim rawKan As String = "C:\0진도표수집\raw_kan"
        Dim dbPath As String = "C:\0진도표수집\관련영역사전.db"
        Dim logPath As String = "C:\0진도표수집\collectkan.log"
        Dim csvPath As String = "C:\0진도표수집\관련영역사전_상위.csv"
        Dim sb As New StringBuilder()
        Dim log As Action(Of String) = Sub(msg As String)
                                           sb.AppendLine(msg)
                                           Console.WriteLine(msg)
                                       End Sub
        ' args(1) is read as a grade, and only a value from 1 to 6 turns the grade filter on;
        ' anything else means all grades. EASYEDU_KAN_MAX caps the number of files parsed without
        ' error. When that variable is missing or not a number, TryParse leaves 0, which means no
        ' cap.
        Dim gradeArg As Integer = 0
        Try
            Dim args As String() = Environment.GetCommandLineArgs()
            If args.Length >= 2 Then Integer.TryParse(args(1), gradeArg)
        Catch
        End Try
        Dim gradeOnly As Boolean = gradeArg >= 1 AndAlso gradeArg <= 6
        Dim maxFiles As Integer = 0
        Integer.TryParse(Environment.GetEnvironmentVariable("EASYEDU_KAN_MAX"), maxFiles)
        log("=== 관련영역 .ss8 사전 파싱 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")
        log("  학년필터=" & If(gradeOnly, CStr(gradeArg) & "학년만", "전학년") & "  파일상한=" & If(maxFiles > 0, maxFiles.ToString(), "무제한"))

        If Not Directory.Exists(rawKan) Then
            log("[중단] raw_kan 폴더 없음: " & rawKan)
            File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8)
        Else
            Dim currentPath As String = "C:\0진도표수집\kan_current.txt"
            Dim skipPath As String = "C:\0진도표수집\kan_skip.txt"
            ' Each skip-file line is stored both as written and as its bare file name, so an entry
            ' matches whether it was written as a full path or as just a name.
            Dim skipFiles As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            Try
                If File.Exists(skipPath) Then
                    For Each line As String In File.ReadAllLines(skipPath)
                        Dim t As String = line.Trim()
                        If t <> "" Then
                            skipFiles.Add(t)
                            skipFiles.Add(Path.GetFileName(t))
                        End If
                    Next
                End If
            Catch
            End Try

            Dim connStr As String = "Data Source=" & dbPath & ";Version=3;UTF8Encoding=True;BusyTimeout=120000;"
            Using conn As New SQLiteConnection(connStr)
                conn.Open()
                Using cmd As SQLiteCommand = conn.CreateCommand()
                    cmd.CommandText = "PRAGMA journal_mode=WAL; PRAGMA synchronous=NORMAL;"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE TABLE IF NOT EXISTS 관련영역raw (시도 TEXT, 학교 TEXT, 학년 INTEGER, 반 TEXT, 학기 TEXT, 순번 INTEGER, 관련영역명 TEXT, 관련영역정규화 TEXT, 슬롯 TEXT, 과목 TEXT, 과목코드 TEXT, 창체영역 TEXT, 단원명 TEXT, 학습주제 TEXT, 학습주제정규화 TEXT, 성취기준 TEXT, 차시 TEXT, 총시수 TEXT, 진행 TEXT, 파일명 TEXT);"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE INDEX IF NOT EXISTS ix_kanraw ON 관련영역raw(학년,과목,관련영역정규화);"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE INDEX IF NOT EXISTS ix_kanraw_fn ON 관련영역raw(파일명);"
                    cmd.ExecuteNonQuery()
                End Using

                ' A file counts as loaded, by file name alone and ignoring case, once any row with
                ' that 파일명 exists. A file that produced no rows is tried again on the next run.
                Dim loaded As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
                Using cmd As SQLiteCommand = conn.CreateCommand()
                    cmd.CommandText = "SELECT DISTINCT 파일명 FROM 관련영역raw;"
                    Using rd As SQLiteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            If Not rd.IsDBNull(0) Then loaded.Add(rd.GetString(0))
                        End While
                    End Using
                End Using

                ' Only files whose names end in 관련영역.ss8 are read; other .ss8 files in the folder
                ' are ignored.
                Dim files As String() = Directory.GetFiles(rawKan, "*관련영역.ss8")
                log("  raw_kan 파일 총 " & CStr(files.Length) & "개  (기적재 " & CStr(loaded.Count) & "개 skip)")
                Dim sampled As Integer = 0
                Dim doneFiles As Integer = 0
                Dim doneRows As Integer = 0
                Dim failures As Integer = 0
                Dim gradeSkipped As Integer = 0
                ' Here a transaction covers a batch of files rather than one school. If the run
                ' stops before the next commit, the rows of every file since the last commit are
                ' rolled back together.
                Dim tx As SQLiteTransaction = conn.BeginTransaction()
                Dim ins As SQLiteCommand = conn.CreateCommand()
                ins.Transaction = tx
                ins.CommandText = "INSERT INTO 관련영역raw (시도,학교,학년,반,학기,순번,관련영역명,관련영역정규화,슬롯,과목,과목코드,창체영역,단원명,학습주제,학습주제정규화,성취기준,차시,총시수,진행,파일명) VALUES (@si,@sc,@h,@b,@hk,@no,@kn,@knn,@sl,@sub,@subc,@ch,@un,@ju,@jun,@ac,@cs,@ss,@pg,@fn);"
                ' Adds a string parameter and returns it; the two integer parameters are added
                ' directly.
                Dim addStr = Function(n As String) ins.Parameters.Add(n, DbType.String)
                Dim pSido As SQLiteParameter = addStr("@si")
                Dim pSchool As SQLiteParameter = addStr("@sc")
                Dim pGrade As SQLiteParameter = ins.Parameters.Add("@h", DbType.Int32)
                Dim pClass As SQLiteParameter = addStr("@b")
                Dim pTerm As SQLiteParameter = addStr("@hk")
                Dim pNo As SQLiteParameter = ins.Parameters.Add("@no", DbType.Int32)
                Dim pKanName As SQLiteParameter = addStr("@kn")
                Dim pKanNorm As SQLiteParameter = addStr("@knn")
                Dim pSlot As SQLiteParameter = addStr("@sl")
                Dim pSubject As SQLiteParameter = addStr("@sub")
                Dim pSubjectCode As SQLiteParameter = addStr("@subc")
                Dim pChangArea As SQLiteParameter = addStr("@ch")
                Dim pUnit As SQLiteParameter = addStr("@un")
                Dim pTopic As SQLiteParameter = addStr("@ju")
                Dim pTopicNorm As SQLiteParameter = addStr("@jun")
                Dim pStandard As SQLiteParameter = addStr("@ac")
                Dim pLesson As SQLiteParameter = addStr("@cs")
                Dim pTotal As SQLiteParameter = addStr("@ss")
                Dim pProgress As SQLiteParameter = addStr("@pg")
                Dim pFileName As SQLiteParameter = addStr("@fn")

                For Each filePath As String In files
                    ' The cap counts only files parsed without error. Files that were already
                    ' loaded, skipped, filtered by grade or failed do not use it up.
                    If maxFiles > 0 AndAlso doneFiles >= maxFiles Then Exit For
                    Dim fileName As String = Path.GetFileName(filePath)
                    If loaded.Contains(fileName) Then
                        Continue For
                    ElseIf skipFiles.Contains(filePath) OrElse skipFiles.Contains(fileName) Then
                        failures += 1
                        If failures <= 20 Then log("[스킵] 행오버 파일 건너뜀: " & fileName)
                    Else
                        ' Take 서울가나52관련영역.ss8. Dropping the four-character suffix gives the stem
                        ' 서울가나52. The 시도 prefix 서울 leaves 가나52, and the first digit from 1 to 6
                        ' gives grade 5 at position 2, school 가나 and class 2. Digits 0 and 7–9 are
                        ' passed over.
                        Dim baseName As String = Path.GetFileNameWithoutExtension(filePath)
                        Dim stem As String = If(baseName.EndsWith("관련영역"), baseName.Substring(0, baseName.Length - 4), baseName)
                        Dim sido As String = ""
                        Dim rest As String = stem
                        For Each sidoName As String In SidoNames
                            If stem.StartsWith(sidoName) Then
                                sido = sidoName
                                rest = stem.Substring(sidoName.Length)
                                Exit For
                            End If
                        Next
                        Dim grade As Integer = 0
                        Dim gradePos As Integer = -1
                        ' If the first 1–6 digit is at position 0, the school keeps the whole
                        ' rest. If there is no such digit, the grade is 0 and the class is empty,
                        ' so any grade filter skips the file.
                        For p As Integer = 0 To rest.Length - 1
                            Dim ch As Char = rest(p)
                            If ch >= "1"c AndAlso ch <= "6"c Then
                                grade = CInt(ch.ToString())
                                gradePos = p
                                Exit For
                            End If
                        Next
                        If gradeOnly AndAlso grade <> gradeArg Then
                            gradeSkipped += 1
                        Else
                            Dim school As String = If(gradePos > 0, rest.Substring(0, gradePos), rest)
                            Dim classNo As String = If(gradePos >= 0 AndAlso gradePos + 1 <= rest.Length, rest.Substring(gradePos + 1), "")
                            Try
                                ' The marker is written before Open, so it names the .ss8 file
                                ' being read if the process stops there. Write errors are ignored.
                                File.WriteAllText(currentPath, filePath, Encoding.UTF8)
                            Catch
                            End Try
                            Dim sp As FpSpread = Nothing
                            Try
                                sp = New FpSpread()
                                sp.Visible = False
                                sp.Open(filePath)
                                ' A workbook with no sheets counts as a failure and jumps to the
                                ' next file. The Finally block still disposes the spreadsheet, but
                                ' the batch-commit check below is not reached.
                                If sp.Sheets.Count = 0 Then
                                    failures += 1
                                    Continue For
                                End If
                                Dim sheet As SheetView = sp.ActiveSheet
                                ' For the first two opened files, rows 3–6 in columns 0–59 are
                                ' also written, with line breaks shown as /. They go only to the
                                ' log buffer, not to the console.
                                If sampled < 2 Then
                                    sampled += 1
                                    sb.AppendLine("── [넓은컬럼 표본 " & CStr(sampled) & "] " & Path.GetFileName(filePath) & " Rows=" & CStr(sheet.RowCount) & " Cols=" & CStr(sheet.ColumnCount))
                                    For r As Integer = 3 To Math.Min(6, sheet.RowCount - 1)
                                        Dim cells As New List(Of String)
                                        For c As Integer = 0 To Math.Min(59, sheet.ColumnCount - 1)
                                            Dim v As String = SafeGet(sheet, r, c)
                                            If v <> "" Then cells.Add("[" & CStr(c) & "]" & v.Replace(vbCrLf, "/").Replace(vbLf, "/"))
                                        Next
                                        sb.AppendLine("     r" & CStr(r) & ": " & String.Join(" ", cells))
                                    Next
                                End If
                                Dim seq As Integer = 0
                                ' Data starts at row 4. The name comes from column 23, or from
                                ' column 2 when that is blank. Rows with no name, no topic, a
                                ' topic of -, or a placeholder text are skipped before seq moves,
                                ' so 순번 counts the stored rows of each file.
                                For r As Integer = 4 To sheet.RowCount - 1
                                    Dim kanName As String = SafeGet(sheet, r, 23)
                                    If kanName = "" Then kanName = SafeGet(sheet, r, 2)
                                    If kanName = "" Then Continue For
                                    Dim slot As String = SafeGet(sheet, r, 22)
                                    Dim subject As String = SafeGet(sheet, r, 7)
                                    Dim subjectCode As String = SafeGet(sheet, r, 8)
                                    ' The map fills the subject only when the subject cell is
                                    ' blank and the code cell holds a known code. Otherwise the
                                    ' subject stays as read, even if it is empty.
                                    If subject = "" AndAlso subjectCode <> "" AndAlso SubjectMap.ContainsKey(subjectCode) Then subject = SubjectMap(subjectCode)
                                    Dim unitOrArea As String = SafeGet(sheet, r, 40)
                                    Dim topic As String = SafeGet(sheet, r, 42)
                                    Dim lesson As String = SafeGet(sheet, r, 43)
                                    Dim totalHours As String = SafeGet(sheet, r, 39)
                                    Dim progress As String = SafeGet(sheet, r, 44)
                                    Dim term As String = SafeGet(sheet, r, 9)
                                    If topic = "" OrElse topic = "-" Then Continue For
                                    If kanName = "오른쪽 버튼 부호변경" OrElse kanName = "왼쪽 버튼 부호변경" Then Continue For
                                    If topic = "필요시 입력하세요" Then Continue For
                                    Dim unit As String = ""
                                    ' Column 40 holds either a unit or a 창체 area. A value
                                    ' containing 활동 goes to 창체영역 and leaves 단원명 empty. A blank or
                                    ' - leaves both empty, and any other value becomes 단원명.
                                    If unitOrArea <> "" AndAlso unitOrArea <> "-" AndAlso Not IsChangArea(unitOrArea) Then unit = unitOrArea
                                    seq += 1
                                    pSido.Value = sido
                                    pSchool.Value = school
                                    pGrade.Value = grade
                                    pClass.Value = classNo
                                    pTerm.Value = term
                                    pNo.Value = seq
                                    pKanName.Value = kanName
                                    pKanNorm.Value = NormKan(kanName)
                                    pSlot.Value = slot
                                    pSubject.Value = subject
                                    pSubjectCode.Value = subjectCode
                                    pChangArea.Value = If(IsChangArea(unitOrArea), unitOrArea, "")
                                    pUnit.Value = unit
                                    pTopic.Value = topic
                                    pTopicNorm.Value = NormTopic(topic)
                                    ' 성취기준 is always stored empty by this loader.
                                    pStandard.Value = ""
                                    pLesson.Value = lesson
                                    pTotal.Value = totalHours
                                    pProgress.Value = progress
                                    ' The file name is the key that the loaded check compares
                                    ' against on later runs.
                                    pFileName.Value = Path.GetFileName(filePath)
                                    ins.ExecuteNonQuery()
                                    doneRows += 1
                                Next
                                doneFiles += 1
                                ' Logs a progress line after every 500 parsed files.
                                If doneFiles Mod 500 = 0 Then log("  … " & CStr(doneFiles) & "파일 / " & CStr(doneRows) & "행 처리")
                            Catch ex As Exception
                                failures += 1
                                If failures <= 20 Then log("[오류] " & Path.GetFileName(filePath) & " : " & ex.Message)
                            Finally
                                If sp IsNot Nothing Then
                                    sp.Dispose()
                                    sp = Nothing
                                End If
                            End Try
                            ' When parsed plus failed files reach a multiple of 100, the open
                            ' transaction is committed and disposed, memory is collected, and a
                            ' new transaction is started. ins is pointed at the new transaction so
                            ' later inserts join it.
                            If (doneFiles + failures) Mod 100 = 0 Then
                                tx.Commit()
                                tx.Dispose()
                                GC.Collect()
                                GC.WaitForPendingFinalizers()
                                GC.Collect()
                                tx = conn.BeginTransaction()
                                ins.Transaction = tx
                            End If
                        End If
                    End If
                Next
                ' The final commit covers the files handled since the last batch commit.
                tx.Commit()
                tx.Dispose()
                log("── 파싱 완료 ── 파일 " & CStr(doneFiles) & "개 / 행 " & CStr(doneRows) & "개 / 실패 " & CStr(failures) & "개 / 학년불일치스킵 " & CStr(gradeSkipped) & "개")

                Using cmd As SQLiteCommand = conn.CreateCommand()
                    ' Both aggregate tables are dropped and rebuilt on every run from all of
                    ' 관련영역raw, not just from the new files. Rows group by normalized name, grade,
                    ' subject and normalized topic. 대표시수 and 대표차시 take MAX and MIN over TEXT
                    ' columns, so the values are compared as text, where '9' ranks above '10'.
                    cmd.CommandText = "DROP TABLE IF EXISTS 관련영역사전;CREATE TABLE 관련영역사전 AS SELECT 관련영역정규화, 학년, 과목, 학습주제정규화 AS 학습주제,        COUNT(DISTINCT 시도||'|'||학교) AS 등장학교수, COUNT(*) AS 빈도,        MAX(총시수) AS 대표시수, MIN(차시) AS 대표차시 FROM 관련영역raw WHERE 학습주제정규화 <> '' AND 관련영역정규화 <> '' GROUP BY 관련영역정규화, 학년, 과목, 학습주제정규화;"
                    cmd.ExecuteNonQuery()
                    cmd.CommandText = "CREATE INDEX ix_kandic ON 관련영역사전(학년,과목,관련영역정규화);"
                    cmd.ExecuteNonQuery()
                    ' Groups raw names by their normalized form. 표기수 counts the distinct original
                    ' spellings merged into each form, and GROUP_CONCAT lists them in 원본표기,
                    ' separated by commas.
                    cmd.CommandText = "DROP TABLE IF EXISTS 표준범교과;CREATE TABLE 표준범교과 AS SELECT 관련영역정규화 AS 표준명, COUNT(DISTINCT 관련영역명) AS 표기수,        GROUP_CONCAT(DISTINCT 관련영역명) AS 원본표기,        COUNT(DISTINCT 시도||'|'||학교) AS 학교수, COUNT(*) AS 등장횟수 FROM 관련영역raw WHERE 관련영역정규화 <> '' GROUP BY 관련영역정규화;"
                    cmd.ExecuteNonQuery()
                End Using
                Dim dicRows As Integer = ScalarInt(conn, "SELECT COUNT(*) FROM 관련영역사전")
                Dim standardKinds As Integer = ScalarInt(conn, "SELECT COUNT(*) FROM 표준범교과")
                log("  관련영역사전 행수=" & CStr(dicRows) & "  표준범교과 종류수=" & CStr(standardKinds))
                log("── 표준 범교과 목록(학교수 상위 25) ──")
                DumpQuery(conn, log, "SELECT 표준명,학교수,등장횟수,표기수,원본표기 FROM 표준범교과 ORDER BY 학교수 DESC LIMIT 25",
                          Function(rd) SafeStr(rd, 0) & "  (학교 " & CStr(rd.GetInt32(1)) & " · 행 " & CStr(rd.GetInt32(2)) & " · 표기 " & CStr(rd.GetInt32(3)) & "종: " & Left60(SafeStr(rd, 4)) & ")")
                ' Samples and the CSV cover the filtered grade, or grade 3 when no grade filter
                ' was given. The grade is an integer, so putting it directly into the SQL text
                ' adds only digits.
                Dim pilotGrade As Integer = If(gradeOnly, gradeArg, 3)
                log("── [파일럿 " & CStr(pilotGrade) & "학년] 학습주제↔범교과 빈도 상위 30 ──")
                DumpQuery(conn, log, "SELECT 관련영역정규화,과목,학습주제,등장학교수,빈도,대표시수 FROM 관련영역사전 WHERE 학년=" & CStr(pilotGrade) & " ORDER BY 등장학교수 DESC, 빈도 DESC LIMIT 30",
                          Function(rd) "[" & SafeStr(rd, 0) & "] " & SafeStr(rd, 1) & " │ " & Left60(SafeStr(rd, 2)) & "  (학교 " & CStr(rd.GetInt32(3)) & " · 빈도 " & CStr(rd.GetInt32(4)) & " · 시수 " & SafeStr(rd, 5) & ")")
                log("── [검산] '안전'류 범교과가 주로 붙는 학습주제 상위 10(" & CStr(pilotGrade) & "학년) ──")
                DumpQuery(conn, log, "SELECT 관련영역정규화,과목,학습주제,등장학교수 FROM 관련영역사전 WHERE 학년=" & CStr(pilotGrade) & " AND 관련영역정규화 LIKE '%안전%' ORDER BY 등장학교수 DESC LIMIT 10",
                          Function(rd) "[" & SafeStr(rd, 0) & "] " & SafeStr(rd, 1) & " │ " & Left60(SafeStr(rd, 2)) & " (학교 " & CStr(rd.GetInt32(3)) & ")")

                ' The CSV holds the first 300 rows of the grade, sorted by school count and then
                ' by frequency.
                Dim csv As New StringBuilder()
                csv.AppendLine("관련영역,과목,학습주제,등장학교수,빈도,대표시수")
                Using cmd As SQLiteCommand = conn.CreateCommand()
                    cmd.CommandText = "SELECT 관련영역정규화,과목,학습주제,등장학교수,빈도,대표시수 FROM 관련영역사전 WHERE 학년=" & CStr(pilotGrade) & " ORDER BY 등장학교수 DESC, 빈도 DESC LIMIT 300"
                    Using rd As SQLiteDataReader = cmd.ExecuteReader()
                        While rd.Read()
                            ' Text columns go through CsvQ, while the two counts are written
                            ' unquoted because they are plain numbers.
                            csv.AppendLine(String.Join(",", New String() {CsvQ(SafeStr(rd, 0)), CsvQ(SafeStr(rd, 1)), CsvQ(SafeStr(rd, 2)), SafeStr(rd, 3), SafeStr(rd, 4), CsvQ(SafeStr(rd, 5))}))
                        End While
                    End Using
                End Using
                File.WriteAllText(csvPath, csv.ToString(), Encoding.UTF8)
                log("  CSV: " & csvPath)
            End Using
            File.WriteAllText(logPath, sb.ToString(), Encoding.UTF8)
            Console.WriteLine("로그: " & logPath)
        End If
    End Sub

    ''' <summary>
    ''' A value counts as a 창체 area when it contains 활동 anywhere; null or empty counts as not an
    ''' area.
    ''' </summary>
    Private Function IsChangArea(ByVal v As String) As Boolean
        If String.IsNullOrEmpty(v) Then
            Return False
        Else
            Return v.Contains("활동")
        End If
    End Function

    ''' <summary>
    ''' Builds the key used to merge spellings of one 관련영역 name. Example: 안전 교육(생활) is cut at the
    ''' first parenthesis to 안전 교육, loses its spaces to become 안전교육, and loses the trailing 교육 to
    ''' become 안전. A parenthesis at position 0 is kept. A trailing 교 is removed after 교육, as long as
    ''' more than one character remains.
    ''' </summary>
    Private Function NormKan(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        Else
            s = s.Trim()
            Dim pos As Integer = s.IndexOf("("c)
            If pos > 0 Then s = s.Substring(0, pos)
            pos = s.IndexOf("（"c)
            If pos > 0 Then s = s.Substring(0, pos)
            s = s.Replace(" ", "").Replace(vbTab, "").Trim()
            If s.EndsWith("교육") Then s = s.Substring(0, s.Length - 2)
            If s.EndsWith("교") AndAlso s.Length > 1 Then s = s.Substring(0, s.Length - 1)
            Return s
        End If
    End Function

    ''' <summary>
    ''' Builds the topic key used for grouping. It joins lines, removes one leading bracketed tag,
    ''' then a run of leading bullet marks, then one leading number followed by . or ), and finally
    ''' collapses whitespace. Example: [안전] 1. 길 건너기 becomes 길 건너기. The order matters: in 1. [안전] x,
    ''' only the number is removed. The opening and closing brackets need not be the same kind.
    ''' </summary>
    Private Function NormTopic(ByVal s As String) As String
        If String.IsNullOrEmpty(s) Then
            Return ""
        Else
            s = s.Replace(vbCrLf, " ").Replace(vbLf, " ").Trim()
            s = Regex.Replace(s, "^[\[\(【][^\]\)】]*[\]\)】]\s*", "")
            s = Regex.Replace(s, "^[◆◇○●▶►*\-]+\s*", "")
            s = Regex.Replace(s, "^\d+\s*[.\)]\s*", "")
            s = Regex.Replace(s, "\s+", " ").Trim()
            Return s
        End If
    End Function

    ''' <summary>
    ''' Line breaks become spaces so that each record stays on one line. Text containing a comma or
    ''' a quote is wrapped in quotes with its inner quotes doubled, so a"b becomes "a""b". Null
    ''' gives an empty field.
    ''' </summary>
    Private Function CsvQ(ByVal s As String) As String
        If s Is Nothing Then
            Return ""
        Else
            s = s.Replace(vbCrLf, " ").Replace(vbLf, " ")
            If s.Contains(",") OrElse s.Contains("""") Then
                Return """" & s.Replace("""", """""") & """"
            Else
                Return s
            End If
        End If
    End Function

    ''' <summary>
    ''' A NULL result, such as SUM over no rows, gives 0. Other results, such as COUNT values, are
    ''' converted to Integer, and a value beyond the Integer range raises an overflow error.
    ''' </summary>
    Private Function ScalarInt(ByVal conn As SQLiteConnection, ByVal sql As String) As Integer
        Using cmd As SQLiteCommand = conn.CreateCommand()
            cmd.CommandText = sql
            Dim v As Object = cmd.ExecuteScalar()
            If v Is Nothing OrElse v Is DBNull.Value Then Return 0
            Return Convert.ToInt32(v)
        End Using
    End Function

    ''' <summary>
    ''' 다른 프로그램이 DB를 잡고 있으면 잠시 기다렸다 다시 시작/확정한다(5번째 실패는 그대로 던짐).
    ''' </summary>
    Private Function BeginTxWithRetry(conn As SQLiteConnection) As SQLiteTransaction
        ' After each of the first four failures it waits 1, 2, 3 and then 4 seconds, 10 seconds in
        ' all. Only SQLiteException is retried. On the fifth attempt the filter is false, so the
        ' error reaches Run's per-school handler, which logs that school.
        For i As Integer = 1 To 5
            Try
                Return conn.BeginTransaction()
            Catch ex As SQLiteException When i < 5
                Threading.Thread.Sleep(1000 * i)
            End Try
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Retries Commit on the same 1–4 second schedule as BeginTxWithRetry. A fifth failure reaches
    ''' Run's per-school handler, which rolls the school back and leaves it for a later run.
    ''' </summary>
    Private Sub CommitWithRetry(tx As SQLiteTransaction)
        For i As Integer = 1 To 5
            Try
                tx.Commit()
                Return
            Catch ex As SQLiteException When i < 5
                Threading.Thread.Sleep(1000 * i)
            End Try
        Next
    End Sub
End Module
