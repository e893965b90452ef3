' Surveys, for one region, how school-autonomy hours show up in teachers' uploaded personal data
' files, and writes a log, one row per identity, one row per progress topic and a final summary.
' Run builds the school list, resets the shared static tallies and calls SurveyOne for each
' school. SurveyOne lists the uploaded identities, keeps one per grade up to idMax, downloads each
' set into its own temp folder and passes it to SurveyIdentity. SurveyIdentity reads the
' allocation sheet, basic timetable, two yearly timetables and two progress sheets through
' OpenSheet/CloseSheet, bumps the shared counters and returns one tab-separated row. WriteSummary
' reads only those shared tallies, so it must run after the school loop in the same Run call.
Imports System.IO
Imports System.Text
Imports System.Text.RegularExpressions
Imports FarPoint.Win.Spread

Namespace Services

''' <summary>
''' 학교자율시간(융·학) 실태 조사기.
''' 시도의 학교마다 담임 신분별 개인자료 파일(종합시수표·기본시간표·연간시간표·진도)을 내려받아
''' 배당 시수, 시수를 뺀 교과, 시간표 칸, 연간시간표 주차, 진도 주제를 집계한다.
''' 결과는 실행 폴더의 hakjayul_survey.log, hakjayul_results.tsv, hakjayul_topics.tsv, hakjayul_summary.txt 에 남는다.
''' </summary>
Public NotInheritable Class HakjayulSurvey

    ''' <summary>
    ''' With a private constructor and only shared members, the class is never instantiated and all
    ''' work goes through Run.
    ''' </summary>
    Private Sub New()
    End Sub

    ' ── 전국 집계 본체 ──────────────────────────────────────────────────────────
    Public Shared Sub Run()
        ' All four output files sit beside the executable, so every run rewrites them, or appends
        ' to them when resuming, in the same place.
        Dim root As String = Application.StartupPath
        Dim logPath As String = Path.Combine(root, "hakjayul_survey.log")
        Dim tsvPath As String = Path.Combine(root, "hakjayul_results.tsv")
        Dim topicPath As String = Path.Combine(root, "hakjayul_topics.tsv")
        Dim summaryPath As String = Path.Combine(root, "hakjayul_summary.txt")

        ' Appending "" turns an unset variable (Nothing) into an empty string so Trim cannot
        ' throw; an empty value falls back to "경기".
        Dim sido As String = (Environment.GetEnvironmentVariable("LANLENIX_HJ_SIDO") & "").Trim()
        If sido = "" Then sido = "경기"
        Dim maxSchools As Integer = 60
        ' TryParse writes 0 into maxSchools when the variable is unset or not a number, which is
        ' why the next line restores 60 for any non-positive value.
        Integer.TryParse(Environment.GetEnvironmentVariable("LANLENIX_HJ_MAX") & "", maxSchools)
        If maxSchools <= 0 Then maxSchools = 60
        Dim idMax As Integer = 6                                                    ' 학교당 조사할 신분 수
        ' Same pattern as maxSchools: an unset or invalid value leaves 0, and the next line falls
        ' back to 6.
        Integer.TryParse(Environment.GetEnvironmentVariable("LANLENIX_HJ_IDMAX") & "", idMax)
        If idMax <= 0 Then idMax = 6
        Dim yr As String = (Environment.GetEnvironmentVariable("LANLENIX_HJ_YEAR") & "").Trim()
        If yr = "" Then yr = AppSettings.gYear
        If yr = "" Then yr = AppSettings.gYear

        Dim resumeFrom As Integer = 0                                               ' LANLENIX_HJ_FROM=해당 인덱스부터 잇기
        ' A failed parse leaves 0, which means start at the first school; the value indexes the
        ' school list built below, so a resume only lines up if that list comes out in the same
        ' order as before.
        Integer.TryParse(Environment.GetEnvironmentVariable("LANLENIX_HJ_FROM") & "", resumeFrom)
        ' Every write to the log and the three result files below uses this UTF-8 encoding,
        ' constructed to emit a byte order mark.
        Dim SN As New UTF8Encoding(True)
        ' The log is appended only when resuming and a log already exists; in every other case the
        ' log and both TSV files are recreated with fresh header lines, so a resume with no log
        ' also discards earlier TSV rows.
        Dim appendLog As Boolean = (resumeFrom > 0) AndAlso File.Exists(logPath)
        Dim hd As String = $"=== hakjayul {Date.Now:yyyy-MM-dd HH:mm:ss} 시도={sido} 연도={yr} 목표={maxSchools}개교 학교당신분={idMax} from={resumeFrom} ==={Environment.NewLine}"
        If appendLog Then
            File.AppendAllText(logPath, hd, SN)
        Else
            File.WriteAllText(logPath, hd, SN)
            ' The 20 header names must stay in the same order as the parts array at the end of
            ' SurveyIdentity; adding or moving a column means changing both places.
            Dim badgeHeader As String() = {"idx", "학교", "신분", "학년",
                                             "배당_기준(교과부)", "배당_본교", "배당_증감",
                                             "시수뺀교과", "기본시간표_칸", "기본시간표_표기",
                                             "연간1_칸", "연간1_주차", "연간2_칸", "연간2_주차",
                                             "진도1_행", "진도2_행",
                                             "주제분류", "단원명요약", "판정", "비고"}
            File.WriteAllText(tsvPath, String.Join(vbTab, badgeHeader) & Environment.NewLine, SN)
            ' The eight topic columns match the String.Join in SurveyIdentity's progress loop:
            ' school, key, grade, term, repeat count, unit, topic and category.
            Dim tHeader As String() = {"학교", "신분", "학년", "학기", "차시수", "대단원", "학습주제", "분류"}
            File.WriteAllText(topicPath, String.Join(vbTab, tHeader) & Environment.NewLine, SN)
        End If

        ' ── 학교 목록: 환경변수로 직접 지정 > 학사일정 사용 학교 > 전국 ──
        Dim schools As New List(Of String)
        ' A comma-separated LANLENIX_HJ_SCHOOLS list is used as given, with blank entries skipped;
        ' on this path duplicates are kept and IsTestSchool is not applied.
        Dim schoolsEnv As String = (Environment.GetEnvironmentVariable("LANLENIX_HJ_SCHOOLS") & "").Trim()
        If schoolsEnv <> "" Then
            For Each s In schoolsEnv.Split(","c)
                If s.Trim() <> "" Then schools.Add(s.Trim())
            Next
        Else
            Try
                ' Each returned row is read as (region, school name); the two lookups differ only
                ' in the boolean argument, and only rows whose first field equals the region are
                ' kept.
                Dim c1 = EduApiClient.RefSchools("학사일정", sido, 0, yr, False, "")
                If c1 Is Nothing Then
                    File.AppendAllText(logPath, "RefSchools(시도) 실패: " & EduApiClient.LastServerError & Environment.NewLine, SN)
                Else
                    For Each r In c1
                        ' Rows from other regions, names IsTestSchool rejects and names already
                        ' present are skipped, so the list keeps first-seen order with no
                        ' duplicates.
                        If r(0) = sido AndAlso Not IsTestSchool(r(1)) AndAlso Not schools.Contains(r(1)) Then schools.Add(r(1))
                    Next
                End If
                ' 학사일정 사용 학교가 부족하면 전국 모집단에서 보충
                If schools.Count < maxSchools * 2 Then
                    ' The second lookup runs only when fewer than twice the target were found;
                    ' schools with no personal data are later skipped without counting toward
                    ' maxSchools, so extra candidates leave room for them.
                    Dim c2 = EduApiClient.RefSchools("학사일정", sido, 0, yr, True, "")
                    If c2 IsNot Nothing Then
                        For Each r In c2
                            If r(0) = sido AndAlso Not IsTestSchool(r(1)) AndAlso Not schools.Contains(r(1)) Then schools.Add(r(1))
                        Next
                    End If
                End If
            Catch ex As Exception
                ' An exception from either lookup is logged, and the run continues with whatever
                ' schools were collected before it.
                File.AppendAllText(logPath, "학교 목록 조회 오류: " & ex.Message & Environment.NewLine, SN)
            End Try
        End If
        File.AppendAllText(logPath, "학교 후보: " & schools.Count & "개교" & Environment.NewLine, SN)
        Console.WriteLine("학교 후보: " & schools.Count & "개교")
        ' With no candidates the run stops after logging: no summary is written and the TSV files
        ' keep only their headers, or their earlier rows when resuming.
        If schools.Count = 0 Then Exit Sub

        Dim tempRootAll As String = Path.Combine(root, "temp", "hakjayul")
        Try
            ' The whole temp tree is wiped at the start so leftovers from an interrupted run
            ' cannot mix into new downloads; a failed delete is ignored and CreateDirectory then
            ' reuses the existing folder.
            If Directory.Exists(tempRootAll) Then Directory.Delete(tempRootAll, True)
        Catch
        End Try
        Directory.CreateDirectory(tempRootAll)

        ' ── 집계기들: 흔적별로 세분화 ──
        markHist = New Dictionary(Of String, Integer)              ' ① 시간표 표기 형태별 칸수
        basicAllHist = New Dictionary(Of String, Integer)         ' ①' 기본시간표 전체 표기(대조용)
        rawCodeHist = New Dictionary(Of String, Integer)          ' ①" 연간시간표 원문 표기(파서 통과 전)
        rawHakjaHist = New Dictionary(Of String, Integer)         ' ①"' 연간시간표 원문 표기 중 학교자율 계열
        cutSubjects = New Dictionary(Of String, Integer)          ' ② 시수를 뺀 교과들(학교자율 재원)
        cutHours = New Dictionary(Of String, Integer)
        topicCat = New Dictionary(Of String, Integer)             ' ③ 진도 주제 유형
        topicLines = New List(Of String)
        ' gradeAlloc maps a grade to every positive allocation found for it, so WriteSummary can
        ' report count, average, minimum and maximum per grade.
        gradeAlloc = New Dictionary(Of Integer, List(Of Integer))

        ' ── 학교별: 전 과정을 마치고 다음 학교로 넘어간다. 시작 인덱스는 from 값 ──
        schoolsScanned = 0 : idsScanned = 0 : idsWithAlloc = 0 : idsWithBasic = 0
        ' These shared counters are zeroed here and incremented inside SurveyOne and
        ' SurveyIdentity; they live only in memory, so after a resume the summary covers only the
        ' schools visited in that run.
        idsWithYearly = 0 : idsWithJindo = 0 : idsPaperOnly = 0 : idsAnyUse = 0
        ' scannedCnt counts only schools whose result is not one of the two no-data outcomes, so
        ' the loop ends after maxSchools surveyed schools rather than after maxSchools indices.
        Dim scannedCnt As Integer = 0, skippedNoData As Integer = 0
        ' Example: with 200 candidates, from=50 and max=60, the loop starts at index 50 and stops
        ' once 60 schools have counted or index 199 is done, whichever comes first.
        For si As Integer = resumeFrom To schools.Count - 1
            If scannedCnt >= maxSchools Then Exit For
            Dim school As String = schools(si)
            Dim sb As New Text.StringBuilder
            Dim lines As New List(Of String), topics As New List(Of String)
            Dim sw As Stopwatch = Stopwatch.StartNew()
            Dim sres As String = ""
            Try
                ' Any exception within one school is caught here, recorded as "오류" with the full
                ' stack trace in that school's log block, and the loop moves on; an errored school
                ' still counts toward maxSchools.
                sres = SurveyOne(si, sido, school, yr, idMax, tempRootAll, sb, lines, topics)
            Catch ex As Exception
                sres = "오류"
                sb.AppendLine("  예외: " & ex.ToString())
            End Try
            sw.Stop()
            ' Only these two return values from SurveyOne mean the school had nothing to survey.
            If sres = "개인자료없음" OrElse sres = "담임신분없음" Then
                skippedNoData += 1
            Else
                scannedCnt += 1 : schoolsScanned += 1
            End If
            ' Rows are appended after each school, so an interrupted run keeps every finished
            ' school and can be continued with LANLENIX_HJ_FROM.
            If lines.Count > 0 Then File.AppendAllText(tsvPath, String.Join(Environment.NewLine, lines) & Environment.NewLine, SN)
            If topics.Count > 0 Then File.AppendAllText(topicPath, String.Join(Environment.NewLine, topics) & Environment.NewLine, SN)
            File.AppendAllText(logPath, $"[{si}] {school} → {sres} ({sw.ElapsedMilliseconds}ms, 조사 {scannedCnt}/{maxSchools}){Environment.NewLine}{sb.ToString()}", SN)
            Console.WriteLine($"[{si}] {school} → {sres} ({scannedCnt}/{maxSchools})")
            Threading.Thread.Sleep(200)
            GC.Collect()
        Next
        ' The summary is rebuilt from the in-memory tallies, overwrites summaryPath, and is then
        ' echoed to the console.
        WriteSummary(summaryPath, sido, yr, scannedCnt, skippedNoData, SN)
        Dim se As String = $"=== 완료 {Date.Now:HH:mm:ss} — 조사 {scannedCnt}개교 / 건너뜀 {skippedNoData} · 신분 {idsScanned}명 ==={Environment.NewLine}"
        File.AppendAllText(logPath, se, SN)
        Console.WriteLine(se)
        Console.WriteLine(File.ReadAllText(summaryPath))
    End Sub

    ' ── 학교 1곳: 신분(담임) 단위로 1명씩 — 배당 → 기본시간표 → 연간시간표 → 진도를 읽고 집계 ──
    Private Shared Function SurveyOne(idx As Integer, sido As String, school As String, yr As String, idMax As Integer, tempRootAll As String, detail As Text.StringBuilder, lines As List(Of String), topics As List(Of String)) As String
        ' The downloader is scoped to one school; its log messages are indented into this school's
        ' detail block, which Run writes to the log after the school finishes.
        Dim downer As New PersonalVb6Download(yr, sido, school)
        AddHandler downer.LogMessage, Sub(m) detail.AppendLine("    " & m)
        Dim allKeys As List(Of String) = downer.ListIdentities()
        ' With no uploaded identities the school returns "개인자료없음" and Run skips it without
        ' counting it.
        If allKeys.Count = 0 Then Return "개인자료없음"

        ' 조사 대상 신분: 학년당 1명(환경변수로 전부 조사 가능)
        Dim allIds As Boolean = (Environment.GetEnvironmentVariable("LANLENIX_HJ_ALLIDS") & "") = "1"
        Dim idsToSurvey As New List(Of String)
        Dim seenGrades As New HashSet(Of Integer)
        ' Keys are taken in ListIdentities order, so the first key for each grade wins, and keys
        ' with grade 0 are dropped. Example: keys for grades 1, 1, 2, 3 with idMax 6 give three
        ' identities; with LANLENIX_HJ_ALLIDS=1 all four are taken, still capped at idMax.
        For Each k In allKeys
            Dim kg As Integer = PersonalVb6Download.GradeOfKey(k)
            If kg = 0 Then Continue For
            If Not allIds AndAlso seenGrades.Contains(kg) Then Continue For
            seenGrades.Add(kg) : idsToSurvey.Add(k)
            If idsToSurvey.Count >= idMax Then Exit For
        Next
        If idsToSurvey.Count = 0 Then Return "담임신분없음"
        detail.AppendLine("  업로드 신분 " & allKeys.Count & "명 중 조사 대상 " & idsToSurvey.Count & "명: " & String.Join(", ", idsToSurvey))

        Dim annotated As Integer = 0
        For Each key In idsToSurvey
            ' Each identity gets its own school_key folder under the shared temp root, cleared
            ' first so files from an earlier run cannot be read as this identity's.
            Dim tempRoot As String = Path.Combine(tempRootAll, school & "_" & key)
            Try
                If Directory.Exists(tempRoot) Then Directory.Delete(tempRoot, True)
            Catch
            End Try
            Directory.CreateDirectory(tempRoot)
            ' LANLENIX_HJ_JINDO defaults to "융" and is passed to DownHakjayulSet; its return value
            ' appears in the detail line as got/6.
            Dim jindoMark As String = (Environment.GetEnvironmentVariable("LANLENIX_HJ_JINDO") & "").Trim()
            If jindoMark = "" Then jindoMark = "융"
            Dim swapped As Integer = downer.DownHakjayulSet(key, tempRoot, jindoMark)
            ' Every surveyed identity adds exactly one row, even when all of its files were
            ' missing; the notes column of that row then says which files were absent.
            Dim r As String = SurveyIdentity(idx, school, key, yr, tempRoot, swapped, detail, topics)
            lines.Add(r)
            idsScanned += 1 : annotated += 1
            ' Set LANLENIX_HJ_KEEP=1 to keep each identity's downloaded files for inspection.
            If (Environment.GetEnvironmentVariable("LANLENIX_HJ_KEEP") & "") <> "1" Then
                Try
                    Directory.Delete(tempRoot, True)
                Catch
                End Try
            End If
        Next
        ' The count is of identities surveyed; Run treats any return value other than the two
        ' no-data strings as a surveyed school.
        Return "조사 " & annotated & "명"
    End Function

    ' ── 신분(담임) 1명: 학교자율(융·학) 흔적 채집 — 배당→기본→연간→진도 전부 읽는다 ──
    Private Shared Function SurveyIdentity(idx As Integer, school As String, key As String, yr As String,
                                            dir As String, got As Integer, detail As Text.StringBuilder, topics As List(Of String)) As String
        Dim SEP As String = vbTab
        Dim grade As Integer = PersonalVb6Download.GradeOfKey(key)
        ' The same service instance, bound to the identity's download folder, parses both the
        ' allocation sheet and the yearly timetables below.
        Dim svc As New ImportVb6DataService(dir, yr, 0)

        ' ① 배당: 종합시수표2-<연도>.dat → '학교자율 계열 행'의 기준시수/편성시수/증감시수
        Dim alloc As Integer = -1, base As Integer = -1, delta As Integer = 0
        Dim allocCut As String = ""
        Dim notes As New List(Of String)
        Try
            ' The file name is built from the year, e.g. year "2025" gives "종합시수표2-2025.dat"; a
            ' missing file adds a note and leaves all three values at their defaults.
            Dim shPath As String = Path.Combine(dir, "종합시수표2-" & yr & ".dat")
            If File.Exists(shPath) Then
                Dim fp As FarPoint.Win.Spread.FpSpread = Nothing
                Try
                ' The inner Try/Finally disposes the FpSpread that OpenSheet created even when
                ' parsing throws; the outer Catch then records the message in notes.
                Dim sheet As FarPoint.Win.Spread.SheetView = OpenSheet(shPath, fp)
                If Not sheet Is Nothing Then
                    ' The table's column names and types must match what ParseSisupyoHorizontal
                    ' fills for the given grade; a return value of zero or less is reported as no
                    ' grade block found.
                    Dim blk As New DataTable()
                    blk.Columns.Add("학기구분") : blk.Columns.Add("교과명") : blk.Columns.Add("기준시수", GetType(Integer))
                    blk.Columns.Add("증감시수", GetType(Integer)) : blk.Columns.Add("편성시수", GetType(Integer))
                    blk.Columns.Add("일학기시수", GetType(Integer)) : blk.Columns.Add("이학기시수", GetType(Integer))
                    blk.Columns.Add("비례모드")
                    Dim cnt As Integer = svc.ParseSisupyoHorizontal(sheet, grade, blk)
                    If cnt > 0 Then
                        For Each sr As DataRow In blk.Rows
                            Dim cc As String = CStr(sr("교과명"))
                            ' A row counts when its subject name contains either marker; if
                            ' several rows match, the last one wins for base, alloc and delta.
                            If cc.Contains("학교자율") OrElse cc.Contains("학자") Then
                                base = CInt(sr("기준시수")) : alloc = CInt(sr("편성시수")) : delta = CInt(sr("증감시수"))
                            End If
                        Next
                        ' 증감 음수(시수를 뺀) 교과 — 학교자율 재원을 어디서 가져왔나
                        Dim cutList = blk.Rows.Cast(Of DataRow)().Where(Function(r) CInt(r("증감시수")) < 0) _
                                          .OrderBy(Function(r) CInt(r("증감시수"))) _
                                          .Select(Function(r) CStr(r("교과명")) & CInt(r("증감시수"))).Take(4).ToList()
                        ' allocCut lists up to four negative-delta subjects, most negative first,
                        ' each with its delta appended; rows 국어 -3, 수학 -1, 과학 -2 give "국어-3 과학-2
                        ' 수학-1".
                        allocCut = String.Join(" ", cutList)
                        ' 증감 음수 행 각각을 교과별로 집계
                        For Each rr As DataRow In blk.Rows
                            Dim d0 As Integer = CInt(rr("증감시수"))
                            If d0 >= 0 Then Continue For
                            Dim sj As String = CStr(rr("교과명"))
                            ' Both dictionaries get a new key together, so they always share the
                            ' same keys; WriteSummary relies on this when it looks up cutSubjects
                            ' by a cutHours key.
                            If Not cutSubjects.ContainsKey(sj) Then cutSubjects(sj) = 0 : cutHours(sj) = 0
                            cutSubjects(sj) += 1 : cutHours(sj) += -d0
                        Next
                    Else
                        notes.Add("시수표 내 학년 블록 없음(" & cnt & ")")
                    End If
                End If
                Finally
                CloseSheet(fp)
                End Try
            Else
                notes.Add("종합시수표2 없음")
            End If
        Catch ex As Exception
            notes.Add("시수 오류:" & ex.Message)
        End Try
        ' Only a positive allocation counts, so a matched row with 0 hours adds nothing to
        ' idsWithAlloc or gradeAlloc.
        If alloc > 0 Then
            idsWithAlloc += 1
            If Not gradeAlloc.ContainsKey(grade) Then gradeAlloc(grade) = New List(Of Integer)
            gradeAlloc(grade).Add(alloc)
        End If

        ' ② 기본시간표: 1학기기본시간표.dat → 월~금(3~7열) × 4~11행 = 40칸
        Dim basicCells As Integer = 0
        Dim markCount As New Dictionary(Of String, Integer)
        Try
            Dim bp As String = Path.Combine(dir, "1학기기본시간표.dat")
            If File.Exists(bp) Then
                Dim fp As FarPoint.Win.Spread.FpSpread = Nothing
                Dim sheet As FarPoint.Win.Spread.SheetView = OpenSheet(bp, fp)
                If Not sheet Is Nothing Then
                    ' Rows 4–11 and columns 3–7 are read as eight periods by five weekdays, 40
                    ' cells; every non-empty cell goes into basicAllHist for comparison, and only
                    ' marks IsHakjayulMark accepts go into basicCells, markCount and markHist.
                    For er As Integer = 4 To 11
                        For ec As Integer = 3 To 7
                            Dim mk As String = SafeGet(sheet, er, ec)
                            If mk = "" Then Continue For
                            If Not basicAllHist.ContainsKey(mk) Then basicAllHist(mk) = 0
                            basicAllHist(mk) += 1
                            If IsHakjayulMark(mk) Then
                                basicCells += 1
                                If Not markCount.ContainsKey(mk) Then markCount(mk) = 0
                                markCount(mk) += 1
                                If Not markHist.ContainsKey(mk) Then markHist(mk) = 0
                                markHist(mk) += 1
                            End If
                        Next
                    Next
                End If
                CloseSheet(fp)
            Else
                notes.Add("기본시간표 없음")
            End If
        Catch ex As Exception
            notes.Add("기본시간표 오류:" & ex.Message)
        End Try
        If basicCells > 0 Then idsWithBasic += 1

        ' ③ 연간시간표: 'n학기연간시간표.dat' → 학기당 칸수·주차
        Dim yCells(1) As Integer, yRanges(1) As String
        ' Terms 0 and 1 map to "1학기연간시간표.dat" and "2학기연간시간표.dat" and to the 연간1 and 연간2 columns of
        ' the row.
        For term As Integer = 0 To 1
            yCells(term) = 0 : yRanges(term) = ""
            Try
                Dim yp As String = Path.Combine(dir, (term + 1) & "학기연간시간표.dat")
                ' A missing file adds a note and skips the term, leaving 0 cells and an empty week
                ' range.
                If Not File.Exists(yp) Then notes.Add((term + 1) & "학기연간시간표 없음") : Continue For
                Dim fp As FarPoint.Win.Spread.FpSpread = Nothing
                Try
                Dim ysheet As FarPoint.Win.Spread.SheetView = OpenSheet(yp, fp)
                ' Continue For inside Try/Finally still runs the Finally; CloseSheet accepts the
                ' Nothing that OpenSheet leaves in fp on failure.
                If ysheet Is Nothing Then Continue For
                ' 원문 글자 분포: 연간시간표에 실제로 무엇이 적혀 있나
                Dim raw As New Dictionary(Of String, Integer)
                ' raw receives each text found in the sheet with its count; each returned
                ' assignment is used with Item1 as the week, Item1–Item3 together as the cell
                ' position and Item4 as the mark.
                Dim assigns = svc.ParseYearlyAssignList(ysheet, raw)
                For Each kv In raw
                    If Not rawCodeHist.ContainsKey(kv.Key) Then rawCodeHist(kv.Key) = 0
                    rawCodeHist(kv.Key) += kv.Value
                    ' 학교자율 계열: 학교자율 표기, '융'이 든 표기, '학'으로 시작하는 표기
                    If IsHakjayulMark(kv.Key) OrElse kv.Key.Contains("융") OrElse kv.Key.StartsWith("학") Then
                        If Not rawHakjaHist.ContainsKey(kv.Key) Then rawHakjaHist(kv.Key) = 0
                        rawHakjaHist(kv.Key) += kv.Value
                    End If
                Next
                ' Only assignments with a school-autonomy mark are kept, and repeats at the same
                ' (Item1, Item2, Item3) position collapse to the first, so yCells counts distinct
                ' cells; two entries at week 3 in the same slot count once.
                Dim ay = assigns.Where(Function(a) IsHakjayulMark(a.Item4)).GroupBy(Function(a) a.Item1 & "|" & a.Item2 & "|" & a.Item3).Select(Function(gp) gp.First()).ToList()
                yCells(term) = ay.Count
                ' WeekRange folds the weeks into text, e.g. weeks 3, 4, 5, 9 give "3~5,9".
                yRanges(term) = WeekRange(ay.Select(Function(a) a.Item1))
                For Each aa In ay
                    ' markHist also receives basic-timetable marks, so its summary totals combine
                    ' both sources.
                    If Not markHist.ContainsKey(aa.Item4) Then markHist(aa.Item4) = 0
                    markHist(aa.Item4) += 1
                Next
                Finally
                CloseSheet(fp)
                End Try
            Catch ex As Exception
                notes.Add((term + 1) & "학기연간 오류:" & ex.Message)
            End Try
        Next
        If yCells(0) + yCells(1) > 0 Then idsWithYearly += 1

        ' ④ 진도: 학기별 .ss7 → 주제 유형별·단원명
        Dim jCells(1) As Integer, topicSample As New List(Of String)
        ' The progress files are "1학기진도.ss7" and "2학기진도.ss7"; unlike the timetables, a missing
        ' file is skipped without a note.
        For term As Integer = 0 To 1
            jCells(term) = 0
            Try
                Dim jp As String = Path.Combine(dir, (term + 1) & "학기진도.ss7")
                If Not File.Exists(jp) Then Continue For
                Dim fp As FarPoint.Win.Spread.FpSpread = Nothing
                Dim jsheet As FarPoint.Win.Spread.SheetView = OpenSheet(jp, fp)
                If jsheet Is Nothing Then Continue For
                Dim topicCount As New Dictionary(Of String, Integer)
                Dim topicOrder As New List(Of String)
                Dim topicUnit As New Dictionary(Of String, String)
                ' Each row is read from column 22 (unit) and column 24 (topic); only when both are
                ' empty are columns 1 and 3 tried instead, which covers sheets whose text sits in
                ' either pair of columns.
                For r As Integer = 0 To jsheet.RowCount - 1
                    Dim unit As String = Clean(SafeGet(jsheet, r, 22))
                    Dim st As String = Clean(SafeGet(jsheet, r, 24))
                    If unit = "" AndAlso st = "" Then
                        unit = Clean(SafeGet(jsheet, r, 1))
                        st = Clean(SafeGet(jsheet, r, 3))
                    End If
                    ' The topic falls back to the unit; blanks, "-" and leftover form-hint text
                    ' are skipped and do not count as rows.
                    Dim topic As String = If(st <> "", st, unit)
                    If topic = "" OrElse topic = "-" Then Continue For
                    If IsFormHint(topic) Then Continue For
                    jCells(term) += 1
                    ' topicOrder keeps first-seen order and topicUnit keeps the unit from each
                    ' topic's first occurrence; topicCount counts repeats, which becomes the
                    ' lesson-count column of the topic file.
                    If Not topicCount.ContainsKey(topic) Then topicCount(topic) = 0 : topicOrder.Add(topic) : topicUnit(topic) = unit
                    topicCount(topic) += 1
                Next
                For Each t In topicOrder
                    Dim un As String = topicUnit(t)
                    ' The category comes from unit plus topic when the unit is non-empty and
                    ' differs, otherwise from the topic alone. A topic that passed IsFormHint has
                    ' non-space text, so TopicCategory returns at least "기타" and the cat <> ""
                    ' test never skips one here.
                    Dim cat As String = TopicCategory(If(un <> "" AndAlso un <> t, un & " " & t, t))
                    If cat <> "" Then
                        If Not topicCat.ContainsKey(cat) Then topicCat(cat) = 0
                        topicCat(cat) += 1
                    End If
                    ' topicSample holds the first six distinct topics across both terms and feeds
                    ' the 단원명요약 and 주제분류 columns.
                    If topicSample.Count < 6 Then topicSample.Add(t)
                    topics.Add(String.Join(SEP, school, key, grade, (term + 1) & "학기", topicCount(t), un, t, cat))
                    ' topicLines gets one entry per distinct topic per term per identity, so the
                    ' summary's top-30 list counts identity-terms that used a title, not lessons.
                    topicLines.Add(t)
                Next
                CloseSheet(fp)
            Catch ex As Exception
                notes.Add((term + 1) & "학기진도 오류:" & ex.Message)
            End Try
        Next
        If jCells(0) + jCells(1) > 0 Then idsWithJindo += 1

        ' ── 신분 판정: 어디까지 갔나 ──
        Dim any As Boolean = (alloc > 0 OrElse basicCells > 0 OrElse yCells(0) + yCells(1) > 0 OrElse jCells(0) + jCells(1) > 0)
        If any Then idsAnyUse += 1
        Dim stage As String
        If Not any Then
            stage = "미사용"
        ElseIf alloc > 0 AndAlso yCells(0) + yCells(1) = 0 Then
            stage = "배당만(서류상)" : idsPaperOnly += 1
        ElseIf yCells(0) + yCells(1) > 0 AndAlso jCells(0) + jCells(1) = 0 Then
            stage = "시간표만(진도 미작성)"
        ElseIf jCells(0) + jCells(1) > 0 Then
            stage = "진도까지 운영"
        Else
            stage = "부분"
        End If

        Dim topicCats As Integer = topicCat.Count
        Dim topMain As String = ""
        If topicSample.Count > 0 Then
            ' topMain classifies each sampled topic on its own, without its unit, and joins the
            ' two most frequent categories; OrderByDescending is stable, so ties keep the order in
            ' which GroupBy first met them.
            topMain = String.Join(",", topicSample.Select(Function(t) TopicCategory(t)).Where(Function(c) c <> "").GroupBy(Function(c) c) _
                                          .OrderByDescending(Function(gp) gp.Count).Select(Function(gp) gp.Key).Take(2))
        End If

        ' got is the value DownHakjayulSet returned for this identity.
        detail.AppendLine($"    [{key}] {grade}학년 파일 {got}/6 · 배당(기준{base}/본교{alloc}/증감{delta}) · 기본{basicCells}칸 · " &
                           $"연간 {yCells(0)}+{yCells(1)}칸 · 진도 {jCells(0)}+{jCells(1)}행 → {stage}")

        ' Missing base or alloc (-1) become empty cells; markCount is written as mark×count pairs
        ' joined by ";", e.g. "융×3;학×1"; the topic sample goes through Clean so embedded tabs and
        ' line breaks cannot split TSV columns.
        Dim parts As String() = {idx.ToString(),
                                  school,
                                  key,
                                  grade.ToString(),
                                  If(base < 0, "", base.ToString()),
                                  If(alloc < 0, "", alloc.ToString()),
                                  delta.ToString(),
                                  allocCut,
                                  basicCells.ToString(),
                                  String.Join(";", markCount.Select(Function(kv) kv.Key & "×" & kv.Value)),
                                  yCells(0).ToString(),
                                  yRanges(0),
                                  yCells(1).ToString(),
                                  yRanges(1),
                                  jCells(0).ToString(),
                                  jCells(1).ToString(),
                                  topMain,
                                  Clean(String.Join(" | ", topicSample)),
                                  stage,
                                  String.Join(" ", notes)}
        Return String.Join(SEP, parts)
    End Function

    ''' <summary>
    ''' Builds the report only from the shared tallies plus the two school counts passed in, so it
    ''' reflects whatever the current Run has accumulated.
    ''' </summary>
    Private Shared Sub WriteSummary(path As String, sido As String, yr As String, schoolsDone As Integer, skipped As Integer, enc As Text.Encoding)
        Dim sb As New Text.StringBuilder
        sb.AppendLine($"=== 학교자율(융) 활용 실태 — {sido} {yr} · {Date.Now:yyyy-MM-dd HH:mm} ===")
        sb.AppendLine($"조사 학교 {schoolsDone}개교(개인자료 없어 건너뜀 {skipped}) · 선생님(신분) {idsScanned}명")
        sb.AppendLine()
        sb.AppendLine("── 어디까지 갔나 (신분 기준) ──")
        ' Percentages are relative to idsScanned and fall back to "0%" when it is zero; 7 of 40
        ' gives "17.5%".
        Dim pct As Func(Of Integer, String) = Function(n) If(idsScanned = 0, "0%", Math.Round(n * 100.0 / idsScanned, 1) & "%")
        sb.AppendLine($"  흔적이라도 있음      : {idsAnyUse}명 ({pct(idsAnyUse)})")
        sb.AppendLine($"  ① 시간배당에 시수 있음: {idsWithAlloc}명 ({pct(idsWithAlloc)})")
        sb.AppendLine($"  ② 기본시간표에 칸 있음: {idsWithBasic}명 ({pct(idsWithBasic)})")
        sb.AppendLine($"  ③ 연간시간표에 칸 있음: {idsWithYearly}명 ({pct(idsWithYearly)})")
        sb.AppendLine($"  ④ 진도(융.ss7) 작성   : {idsWithJindo}명 ({pct(idsWithJindo)})")
        sb.AppendLine($"  ⚠ 배당만 하고 시간표엔 없음(서류상 편성): {idsPaperOnly}명")
        sb.AppendLine()
        sb.AppendLine("── 학년별 편성시수(본교) ──")
        For Each g In gradeAlloc.Keys.OrderBy(Function(x) x)
            Dim v = gradeAlloc(g)
            ' Each list is created right before its first Add, so none is empty and Average, Min
            ' and Max do not throw.
            sb.AppendLine($"  {g}학년: {v.Count}명 · 평균 {Math.Round(v.Average(), 1)}시간 · 최소 {v.Min()} · 최대 {v.Max()}")
        Next
        If gradeAlloc.Count = 0 Then sb.AppendLine("  (없음)")
        sb.AppendLine()
        sb.AppendLine("── 학교자율 재원: 시수를 뺀 교과(증감 음수) 상위 15 ──")
        ' Subjects are ranked by total hours removed; the cutSubjects lookup finds every key
        ' because both dictionaries always gain keys together.
        For Each f In cutHours.OrderByDescending(Function(x) x.Value).Take(15)
            sb.AppendLine($"  {f.Key}: 뺀 시수 합 {f.Value} (신분 {cutSubjects(f.Key)}명)")
        Next
        If cutHours.Count = 0 Then sb.AppendLine("  (없음)")
        sb.AppendLine()
        sb.AppendLine("── 시간표 표기 실측(융/학/학자…) 상위 20 ──")
        For Each m In markHist.OrderByDescending(Function(x) x.Value).Take(20)
            sb.AppendLine($"  '{m.Key}' × {m.Value}칸")
        Next
        If markHist.Count = 0 Then sb.AppendLine("  (없음)")
        sb.AppendLine()
        sb.AppendLine("── ⭐연간시간표 셀 원문 표기: 학교자율 계열 ('융'인가 '학'인가) ──")
        For Each rr In rawHakjaHist.OrderByDescending(Function(x) x.Value)
            ' Only one-character entries print plainly; anything longer gets the warning suffix,
            ' matching the next section, which lists multi-character entries from all raw yearly
            ' text.
            Dim oneChar As Boolean = rr.Key.Length = 1
            sb.AppendLine($"  '{rr.Key}' × {rr.Value}칸" & If(oneChar, "", "   ⚠ 파서가 버림(가져오기에서도 사라진다)"))
        Next
        If rawHakjaHist.Count = 0 Then sb.AppendLine("  (없음)")
        sb.AppendLine()
        sb.AppendLine("── (진단) 연간시간표 원문 표기 중 2글자 이상 = 가져오기가 버리는 칸 ──")
        ' This draws on every raw yearly entry, not only school-autonomy ones, and keeps the 20
        ' most frequent.
        Dim multi = rawCodeHist.Where(Function(kv) kv.Key.Length <> 1).OrderByDescending(Function(kv) kv.Value).Take(20).ToList()
        For Each kv In multi
            sb.AppendLine($"  '{kv.Key}' × {kv.Value}칸")
        Next
        If multi.Count = 0 Then sb.AppendLine("  (없음 — 모든 표기가 1글자 코드)")
        sb.AppendLine()
        sb.AppendLine("── (대조) 기본시간표 전체 표기 상위 20 — 학교자율 자리에 무엇이 들어가 있나 ──")
        For Each m In basicAllHist.OrderByDescending(Function(x) x.Value).Take(20)
            ' The arrow shows which of the top basic-timetable entries IsHakjayulMark accepts.
            sb.AppendLine($"  '{m.Key}' × {m.Value}칸" & If(IsHakjayulMark(m.Key), "   ← 학교자율", ""))
        Next
        If basicAllHist.Count = 0 Then sb.AppendLine("  (없음)")
        sb.AppendLine()
        sb.AppendLine("── 진도 주제 유형 분포 ──")
        Dim totalCat As Integer = topicCat.Values.Sum()
        For Each kv In topicCat.OrderByDescending(Function(x) x.Value)
            ' Each category's share is taken over all categorized topics in the run.
            sb.AppendLine($"  {kv.Key}: {kv.Value}건" & If(totalCat > 0, $" ({Math.Round(kv.Value * 100.0 / totalCat, 1)}%)", ""))
        Next
        If topicCat.Count = 0 Then sb.AppendLine("  (없음)")
        sb.AppendLine()
        sb.AppendLine("── 많이 쓰인 단원명 상위 30 ──")
        ' Identical titles are grouped and the 30 most frequent are printed with their counts.
        For Each gp In topicLines.GroupBy(Function(x) x).OrderByDescending(Function(g) g.Count).Take(30)
            sb.AppendLine($"  {gp.Key} × {gp.Count()}")
        Next
        If topicLines.Count = 0 Then sb.AppendLine("  (없음)")
        File.WriteAllText(path, sb.ToString(), enc)
    End Sub

    ' ── 도우미 ──────────────────────────────────────────────────────────────
    Private Shared Function SafeGet(s As FarPoint.Win.Spread.SheetView, row As Integer, col As Integer) As String
        ' Returns "" for a missing sheet, an out-of-range row or column, an empty cell or any
        ' exception, otherwise the trimmed text, so callers can probe fixed coordinates on sheets
        ' of any size.
        Try
            If s Is Nothing OrElse row < 0 OrElse row >= s.RowCount OrElse col < 0 OrElse col >= s.ColumnCount Then Return ""
            Dim v = s.Cells(row, col).Value
            If v Is Nothing Then Return ""
            Return v.ToString().Trim()
        Catch : Return ""
        End Try
    End Function
    ''' <summary>
    ''' Loads a file into a hidden 10×10 FpSpread and returns its active sheet. On success fp holds
    ''' the control and the caller must hand it to CloseSheet; for a missing file, an empty workbook
    ''' or a load failure it returns Nothing, and the control is disposed here when fp was never
    ''' set.
    ''' </summary>
    Private Shared Function OpenSheet(path As String, ByRef fp As FarPoint.Win.Spread.FpSpread) As FarPoint.Win.Spread.SheetView
        fp = Nothing
        If Not File.Exists(path) Then Return Nothing
        Dim f As FarPoint.Win.Spread.FpSpread = Nothing
        Try
            f = New FarPoint.Win.Spread.FpSpread()
            f.Size = New Size(10, 10) : f.Visible = False
            f.Open(path)
            If f.Sheets.Count = 0 Then f.Dispose() : Return Nothing
            fp = f
            Return f.ActiveSheet
        Catch
            ' fp is assigned only after the sheet check, so a failure in Open leaves it Nothing
            ' and the local control is disposed; if fp was already set, the caller owns the
            ' control and must close it.
            If fp Is Nothing AndAlso f IsNot Nothing Then f.Dispose()
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Dispose errors are ignored and the caller's variable is cleared, so calling it again, or
    ''' with Nothing, does nothing.
    ''' </summary>
    Private Shared Sub CloseSheet(ByRef fp As FarPoint.Win.Spread.FpSpread)
        Try
            If Not fp Is Nothing Then fp.Dispose()
        Catch
        End Try
        fp = Nothing
    End Sub
    Private Shared Function Clean(v As String) As String
        If v Is Nothing Then Return ""
        ' Every line break and tab becomes a space, so a value always fits in one TSV cell on one
        ' line.
        Return v.Replace(vbCrLf, " ").Replace(vbLf, " ").Replace(vbCr, " ").Replace(vbTab, " ").Trim()
    End Function
    ' 학교자율 칸 표기: '융'·'학'·'학자' 한 칸 표기, '학교자율'·'학자시간'·'자율시간'·'융합'을 담은 표기,
    ' '융('·'학('으로 시작하는 표기
    Private Shared Function IsHakjayulMark(v As String) As Boolean
        ' Spaces are removed before matching, so "학 자" counts as "학자" and "융(프로젝트)" matches by
        ' prefix, while "학급" matches none of the tests.
        Dim t As String = v.Replace(" ", "")
        If t = "" Then Return False
        If t = "융" OrElse t = "학" OrElse t = "학자" Then Return True
        If t.Contains("학교자율") OrElse t.Contains("학자시간") OrElse t.Contains("자율시간") Then Return True
        If t.Contains("융합") OrElse t.StartsWith("융(") OrElse t.StartsWith("학(") Then Return True
        Return False
    End Function
    ' 진도서 단원명/학습주제 칸에 서식 안내문("필요시 직접 입력하세요.", "* 단원명을 입력하세요." 등)이 남은 칸
    Private Shared Function IsFormHint(v As String) As Boolean
        ' Spaces and asterisks are stripped first, so "* 단원명을 입력하세요." matches, and text that is
        ' empty after stripping is also treated as a hint.
        Dim t As String = v.Replace(" ", "").Replace("*", "")
        If t = "" Then Return True
        If t.Contains("필요시") OrElse t.Contains("입력하세요") OrElse t = "조회" OrElse t = "." OrElse t = "-" Then Return True
        Return False
    End Function
    ' 진도 주제 → 큰 분류: 생태/탄소/AI/독서/한글/지역…. 단원명·학습주제 문자열에서 추출
    Private Shared Function TopicCategory(t As String) As String
        ' The first matching pattern wins in listed order, so "AI로 환경 지키기" becomes "생태·환경·기후"
        ' because that pattern is tested before the AI one; the AI alternative is case-sensitive,
        ' and any other non-empty text returns "기타".
        Dim s As String = t.Replace(" ", "")
        If s = "" Then Return ""
        If Regex.IsMatch(s, "생태|환경|기후|탄소|지속가능|텃밭|숲") Then Return "생태·환경·기후"
        If Regex.IsMatch(s, "인공지능|AI|에이아이|디지털|소프트웨어|코딩|정보|메타버스|피지컬") Then Return "AI·디지털·SW"
        If Regex.IsMatch(s, "독서|책|글쓰기|문해|한글|도서|서평|시화|낭독|토론") Then Return "독서·문해"
        If Regex.IsMatch(s, "우리고장|지역|마을|향토|고장|우리학교|학교특색") Then Return "지역화·마을"
        If Regex.IsMatch(s, "진로|직업|꿈|미래사회") Then Return "진로"
        If Regex.IsMatch(s, "안전|보건|생명|응급|약물|재난") Then Return "안전·보건"
        If Regex.IsMatch(s, "인성|관계|배려|공동체|민주|자치|평화|인권|다문화|세계시민") Then Return "인성·시민"
        If Regex.IsMatch(s, "체육|놀이|건강|스포츠|운동|배구|피구|축구|농구|술래|줄넘기|게임|릴레이|체력") Then Return "건강·놀이"
        If Regex.IsMatch(s, "예술|음악|미술|공예|문화|연극|리코더|합주|연주|악기|노래|그리기|만들기|공연") Then Return "예술·문화"
        If Regex.IsMatch(s, "프로젝트|주제탐구|탐구|융합") Then Return "융합·프로젝트"
        Return "기타"
    End Function
    Private Shared Function WeekRange(weeks As IEnumerable(Of Integer)) As String
        ' Weeks are de-duplicated and sorted, then consecutive runs are merged: 1, 2, 3, 5, 7, 8
        ' gives "1~3,5,7~8", and no weeks gives "".
        Dim ws = weeks.Distinct().OrderBy(Function(x) x).ToList()
        If ws.Count = 0 Then Return ""
        Dim sb As New Text.StringBuilder()
        Dim rs As Integer = ws(0), re As Integer = ws(0)
        For i As Integer = 1 To ws.Count
            ' The loop runs one step past the end, and the -999 placed there ends the last run so
            ' it gets written.
            Dim v As Integer = If(i < ws.Count, ws(i), -999)
            If v = re + 1 Then
                re = v
            Else
                If sb.Length > 0 Then sb.Append(",")
                sb.Append(If(rs = re, rs.ToString(), rs & "~" & re))
                rs = v : re = v
            End If
        Next
        Return sb.ToString()
    End Function
    Private Shared Function IsTestSchool(name As String) As Boolean
        ' Blank names are rejected together with names containing the listed markers, so such
        ' entries never enter the school list.
        If name Is Nothing OrElse name = "" Then Return True
        If name.Contains("테스트") OrElse name.Contains("시험") OrElse name.Contains("샘플") OrElse name = "데모학원" Then Return True
        Return False
    End Function

    ' ── 전국 집계기 (Run 실행 중 유지) ─────────────────────────────────────────
    Private Shared markHist As Dictionary(Of String, Integer)
    ' 기본시간표 전체 표기(대조용)
    Private Shared basicAllHist As Dictionary(Of String, Integer)
    ' 연간시간표 원문 표기(파서 통과 전)
    Private Shared rawCodeHist As Dictionary(Of String, Integer)
    ' 연간시간표 원문 표기 중 학교자율 계열
    Private Shared rawHakjaHist As Dictionary(Of String, Integer)
    Private Shared cutSubjects As Dictionary(Of String, Integer)   ' 시수를 뺀 교과 → 신분수
    Private Shared cutHours As Dictionary(Of String, Integer)       ' 시수를 뺀 교과 → 시수 합
    Private Shared topicCat As Dictionary(Of String, Integer)     ' 진도 주제 유형
    Private Shared topicLines As List(Of String)                   ' 진도 단원명(전체)
    Private Shared gradeAlloc As Dictionary(Of Integer, List(Of Integer)) ' 학년별 편성시수 목록
    ''' <summary>
    ''' Incremented by Run together with scannedCnt for each school that was surveyed.
    ''' </summary>
    Private Shared schoolsScanned As Integer, idsScanned As Integer
    Private Shared idsWithAlloc As Integer, idsWithBasic As Integer, idsWithYearly As Integer, idsWithJindo As Integer
    ''' <summary>
    ''' idsPaperOnly grows only in the paper-only stage branch; idsAnyUse grows when any of the four
    ''' sources shows a trace.
    ''' </summary>
    Private Shared idsPaperOnly As Integer, idsAnyUse As Integer
End Class

End Namespace
