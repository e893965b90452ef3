Imports System.Data.SQLite
Imports System.Text
Imports System.IO
Imports System.Threading
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms

Namespace Services
''' <summary>
''' 학사일정 대한민국 100개교 검증 (도구).
''' 다운로드로 받은 원본 .dat을 파싱해 학사일정 계산기 산출과 셀 대조:
''' 수업일수 합계·휴일수·연간시간표 주수/총계. 검증 전 DB의 학사일정·공휴일·학년행사 테이블을 비운다.
''' 상세내역은 실행 폴더의 haksa100verify.log(UTF-8 BOM), 학교별 판정 전건은
''' haksa100_results.tsv 증분 저장(EASYEDU_H100_FROM으로 이어받기 가능).
'''   환경변수 EASYEDU_H100_SIDO/MAX/YEAR/FROM/HANGSA/SCHOOLS(콤마 학교명)
''' </summary>
Public NotInheritable Class Haksa100Verify
    Private Sub New()
    End Sub

    ''' <summary>셀의 창체 표기가 어떤 계열인지 분류</summary>
    Private Shared Function ChangCategory(v As String) As String
        ' Spaces are removed first so spaced variants match. The checks run top to bottom and the
        ' first hit wins. For example, a label starting with 창 that contains both 안 and 자율 is
        ' classed as the safety type, because that test comes first. An empty result means the
        ' label is not an activity label, and callers rely on that.
        Dim s = v.Replace(" ", "")
        If s = "창" OrElse s = "창체" Then Return "통칭(창/창체)"
        If s = "안" OrElse s = "안전" OrElse s = "창체(안)" OrElse s = "창(안)" OrElse (s.StartsWith("창") AndAlso s.Contains("안")) Then Return "안전형(안/창체(안))"
        If s = "자" OrElse s = "동" OrElse s = "봉" OrElse s = "진" OrElse System.Text.RegularExpressions.Regex.IsMatch(s, "^창체?\([자동봉진]\)$") OrElse (s.StartsWith("창") AndAlso (s.Contains("자율") OrElse s.Contains("동아리") OrElse s.Contains("봉사") OrElse s.Contains("진로"))) Then Return "세부확정(자/동/봉/진)"
        If s = "입" OrElse s = "종" Then Return "기타(입/종)"
        Return ""
    End Function

    ''' <summary>기본시간표 1학기기본시간표.dat 창체 셀 수집 — 3~7열 × 4~11행.</summary>
    Private Shared Sub TallyBasicTimetable(filePath As String, school As String, detail As StringBuilder, ByRef tsvNote As String)
        ' A missing file leaves tsvNote untouched, so the caller's empty string goes into the TSV
        ' and the school is not counted.
        If Not File.Exists(filePath) Then Return
        Dim fp As New FpSpread()
        Try
            fp.Size = New Size(10, 10)
            fp.Visible = False
            fp.Open(filePath)
            ' An empty workbook returns before the school is counted, and Finally still disposes
            ' the control.
            If fp.Sheets.Count = 0 Then Return
            Dim sh As SheetView = fp.ActiveSheet
            ' This counts each opened file, even one with no activity labels, so the report's
            ' school total is files read rather than schools with labels.
            basicSchools += 1
            Dim distinctCat As New Dictionary(Of String, Integer)
            ' 3~7열 4~11행 전수 수집
            For ci As Integer = 4 To 11
                For cj As Integer = 3 To 7
                    Dim s As String = SafeGet(sh, ci, cj)
                    If s = "" Then Continue For
                    ' basicHist counts every non-blank string, activity or not, across the whole
                    ' run. It feeds the top-40 list in the final report.
                    If Not basicHist.ContainsKey(s) Then basicHist(s) = 0
                    basicHist(s) += 1
                    Dim cat As String = ChangCategory(s)
                    If cat <> "" Then
                        ' distinctCat counts per raw label within this one file, not per category.
                        ' It only builds the per-school TSV note.
                        If Not distinctCat.ContainsKey(s) Then distinctCat(s) = 0
                        distinctCat(s) += 1
                        If Not basicCatCells.ContainsKey(cat) Then basicCatCells(cat) = 0
                        basicCatCells(cat) += 1
                        ' The set stores each school once, so the report's per-category school
                        ' count does not grow with the number of cells.
                        If Not basicCatSchools.ContainsKey(cat) Then basicCatSchools(cat) = New HashSet(Of String)
                        basicCatSchools(cat).Add(school)
                    End If
                Next
            Next
            If distinctCat.Count > 0 Then
                ' Labels are ordered by count, highest first. For example, 12 cells of one label
                ' and 3 of another give "label1×12;label2×3".
                tsvNote = String.Join(";", distinctCat.OrderByDescending(Function(kv) kv.Value).Select(Function(kv) kv.Key & "×" & kv.Value))
                detail.AppendLine("  기본시간표 창체 표기: " & tsvNote)
            Else
                tsvNote = "(창체계열 없음)"
            End If
        Catch ex As Exception
            ' The error is logged and swallowed, so the school's verification continues with an
            ' empty note.
            detail.AppendLine("  기본시간표 집계 오류: " & ex.Message)
        Finally
            Try
                fp.Dispose()
            Catch
            End Try
        End Try
    End Sub

    ''' <summary>
    ''' These tallies are shared by the whole run. Run replaces them before the school loop, so a
    ''' resumed run reports only the schools it processed itself.
    ''' </summary>
    Private Shared basicHist As Dictionary(Of String, Integer)
    Private Shared basicCatCells As Dictionary(Of String, Integer)
    Private Shared basicCatSchools As Dictionary(Of String, HashSet(Of String))
    Private Shared basicSchools As Integer

    Public Shared Sub Run()
        Dim root = Application.StartupPath
        Dim logPath As String = Path.Combine(root, "haksa100verify.log")
        Dim csvPath As String = Path.Combine(root, "haksa100_results.tsv")
        ' An unset variable becomes "" through If(), so Trim never sees Nothing.
        Dim sido As String = If(Environment.GetEnvironmentVariable("EASYEDU_H100_SIDO"), "").Trim()
        If sido = "" Then sido = "경기"
        Dim target As Integer = 100
        ' A failed parse sets target to 0, which the next line turns back into 100. So "abc" or
        ' "-3" both mean 100 schools.
        Integer.TryParse(If(Environment.GetEnvironmentVariable("EASYEDU_H100_MAX"), ""), target)
        If target <= 0 Then target = 100
        Dim year As String = If(Environment.GetEnvironmentVariable("EASYEDU_H100_YEAR"), "").Trim()
        If year = "" Then year = AppSettings.gYear
        Dim fromIdx As Integer = 0
        ' fromIdx is an index into the school list built below, so resuming only lines up if that
        ' list comes back in the same order.
        Integer.TryParse(If(Environment.GetEnvironmentVariable("EASYEDU_H100_FROM"), ""), fromIdx)  ' 이어받기: 이 idx부터 시작

        ' This sets the variable for the whole process, and it stays set after Run returns.
        Environment.SetEnvironmentVariable("EASYEDU_CAPTURE", "1")

        ' Resuming needs both a positive fromIdx and an existing log. In that case the header is
        ' appended and the TSV is left as is. Otherwise both files are overwritten from scratch.
        Dim resuming As Boolean = (fromIdx > 0 AndAlso File.Exists(logPath))
        Dim hdr As New StringBuilder()
        hdr.AppendLine($"=== haksa100verify {DateTime.Now:yyyy-MM-dd HH:mm:ss} 시도={sido} 연도={year} 목표={target}개교 from={fromIdx} ===")
        If resuming Then
            File.AppendAllText(logPath, hdr.ToString(), New UTF8Encoding(True))
        Else
            File.WriteAllText(logPath, hdr.ToString(), New UTF8Encoding(True))
            ' The header has 17 columns. The normal, skip and error rows built elsewhere in this
            ' class each produce exactly 17 fields, so the columns stay aligned.
            File.WriteAllText(csvPath, "idx" & vbTab & "판정" & vbTab & "학교" & vbTab & "신분" & vbTab & "학년" & vbTab & "A_1학기(파일/계산)" & vbTab & "A_2학기(파일/계산)" & vbTab & "A_연간(파일/계산)" & vbTab & "A불일치" & vbTab & "B1_주수(파일/우리)" & vbTab & "B1불일치" & vbTab & "B1총계(파일/우리소계)" & vbTab & "B2_주수(파일/우리)" & vbTab & "B2불일치" & vbTab & "B2총계(파일/우리소계)" & vbTab & "비고" & vbTab & "창체표기(기본시간표)" & Environment.NewLine, New UTF8Encoding(True))
        End If

        ' 대상 학교 목록 — EASYEDU_H100_SCHOOLS(콤마 구분) 지정 시 그 목록만
        Dim schools As New List(Of String)
        Dim schoolsEnv As String = If(Environment.GetEnvironmentVariable("EASYEDU_H100_SCHOOLS"), "").Trim()
        ' An explicit list is used as given, with no test-school filter, no duplicate check and no
        ' region check.
        If schoolsEnv <> "" Then
            For Each nm In schoolsEnv.Split(","c)
                If nm.Trim() <> "" Then schools.Add(nm.Trim())
            Next
        Else
            ' 대상 학교 목록 — 공개목록의 해당 시도 + 테스트학교(사랑사랑/이지에듀) 제외 + 활성우선
            Try
                ' Each returned row is read as region in column 0 and school name in column 1.
                ' Only rows whose region equals sido are kept, and first-seen order is preserved.
                Dim ary = EduApiClient.RefSchools("학사일정", sido, 0, year, False, "")
                If ary Is Nothing Then
                    File.AppendAllText(logPath, "RefSchools(시도) 실패: " & EduApiClient.LastServerError & Environment.NewLine, New UTF8Encoding(True))
                Else
                    For Each r In ary
                        If r(0) = sido AndAlso Not IsTestSchool(r(1)) AndAlso Not schools.Contains(r(1)) Then schools.Add(r(1))
                    Next
                End If
                ' The second query differs from the first only in its boolean argument. For target
                ' 100 it runs when fewer than 200 candidates were found.
                If schools.Count < target * 2 Then   ' 후보가 모자라면 비활성 학교까지
                    Dim ary2 = EduApiClient.RefSchools("학사일정", sido, 0, year, True, "")
                    If ary2 IsNot Nothing Then
                        For Each r In ary2
                            If r(0) = sido AndAlso Not IsTestSchool(r(1)) AndAlso Not schools.Contains(r(1)) Then schools.Add(r(1))
                        Next
                    End If
                End If
            Catch ex As Exception
                ' On an exception, whatever candidates were collected before it are still used.
                File.AppendAllText(logPath, "학교 목록 조회 오류: " & ex.Message & Environment.NewLine, New UTF8Encoding(True))
            End Try
        End If
        File.AppendAllText(logPath, "학교 후보: " & schools.Count & "개교" & Environment.NewLine, New UTF8Encoding(True))
        ' With no candidates the run ends here, without a completion line in the log.
        If schools.Count = 0 Then Return

        Dim tempRootAll As String = Path.Combine(root, "temp", "haksa100")
        Directory.CreateDirectory(tempRootAll)
        basicHist = New Dictionary(Of String, Integer)
        basicCatCells = New Dictionary(Of String, Integer)
        basicCatSchools = New Dictionary(Of String, HashSet(Of String))
        basicSchools = 0

        ' tested counts every non-skip row, error rows included, and it alone limits the loop.
        ' With target 100 and 30 skips, about 130 list entries are visited.
        Dim tested As Integer = 0, matched As Integer = 0, failed As Integer = 0, skipped As Integer = 0

        For i As Integer = fromIdx To schools.Count - 1
            If tested >= target Then Exit For
            Dim school As String = schools(i)
            Dim detail As New StringBuilder()
            Dim tsv As String = ""
            Dim sw = Stopwatch.StartNew()
            Try
                tsv = VerifyOne(i, sido, school, year, tempRootAll, detail)
            Catch ex As Exception
                ' There are 13 tabs after the school name, so the exception text lands in column
                ' 16 (비고) and column 17 is empty. Tabs and CRLF are replaced so the row stays one
                ' line.
                tsv = i & vbTab & "오류" & vbTab & school & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & vbTab & ex.Message.Replace(vbTab, " ").Replace(vbCrLf, " ") & vbTab & ""
                detail.AppendLine("  예외: " & ex.ToString())
            End Try
            sw.Stop()
            ' Every row format has at least two fields, so index 1 always exists. An error row
            ' counts as tested and as failed because it is not "일치".
            Dim verdict As String = tsv.Split(CChar(vbTab))(1)
            If verdict.StartsWith("SKIP") Then
                skipped += 1
            Else
                tested += 1
                If verdict = "일치" Then matched += 1 Else failed += 1
            End If
            ' Each row is written right away, so after a crash completed schools survive and a
            ' rerun can start from the next idx.
            File.AppendAllText(csvPath, tsv & Environment.NewLine, New UTF8Encoding(True))
            File.AppendAllText(logPath, $"[{i}] {school} → {verdict} ({sw.ElapsedMilliseconds}ms, 누적 검증 {tested}/{target})" & Environment.NewLine & detail.ToString(), New UTF8Encoding(True))
            Thread.Sleep(200)
            ' A skip leaves tested unchanged, so a multiple of ten may trigger another collection
            ' on the following skipped school.
            If tested > 0 AndAlso tested Mod 10 = 0 Then GC.Collect()   ' FarPoint 인스턴스 다량 생성에 따른 메모리 보수적 회수
        Next

        ' 기본시간표 창체 표기 실태 보고
        Dim rep As New StringBuilder()
        ' Counts come only from this run's loop, so a resumed run leaves out earlier schools.
        rep.AppendLine("── 기본시간표 창체 표기 실태 (1학기기본시간표.dat, " & basicSchools & "개교 확보) ──")
        For Each kv As KeyValuePair(Of String, Integer) In basicCatCells.OrderByDescending(Function(x) x.Value)
            Dim nschools As Integer = If(basicCatSchools.ContainsKey(kv.Key), basicCatSchools(kv.Key).Count, 0)
            rep.AppendLine($"  {kv.Key}: {nschools}개교 / 셀 {kv.Value}개")
        Next
        rep.AppendLine("  [셀 문자열 상위 40] (창체 계열 외 포함 — 실제 표기 실측)")
        ' Only the 40 most frequent strings are listed. Each is tagged with its category when
        ' ChangCategory recognises it.
        For Each kv As KeyValuePair(Of String, Integer) In basicHist.OrderByDescending(Function(x) x.Value).Take(40)
            Dim cat = ChangCategory(kv.Key)
            rep.AppendLine($"    '{kv.Key}' × {kv.Value}" & If(cat <> "", "   ← " & cat, ""))
        Next
        File.AppendAllText(logPath, rep.ToString(), New UTF8Encoding(True))

        Dim done As String = $"=== 완료 {DateTime.Now:HH:mm:ss} — 검증 {tested}개교 (일치 {matched} / 불일치 {failed}) · 건너뜀 {skipped} ===" & Environment.NewLine
        File.AppendAllText(logPath, done, New UTF8Encoding(True))
        Console.WriteLine(done)
    End Sub

    ' 테스트학교 제외 — 사랑사랑/이지에듀 계열(표시명 전체)
    Private Shared Function IsTestSchool(name As String) As Boolean
        ' A Nothing name is treated as "", so it never counts as a test school.
        Dim n As String = If(name, "")
        Return n.StartsWith("사랑사랑") OrElse n.Contains("이지에듀")
    End Function

    ' 1개교 검증 — DB의 학사일정 행이 이관한 원본과 같아지므로 계산기 결과 대조가 의미를 가진다
    Private Shared Function VerifyOne(idx As Integer, sido As String, school As String, yr As String, tempRootAll As String, detail As StringBuilder) As String
        Dim sep As String = vbTab
        ' Skip rows carry "SKIP_" plus a reason as the verdict, which Run counts as skipped rather
        ' than tested. The 14 trailing tabs keep the row at 17 fields.
        Dim skip = Function(reason As String) idx & sep & "SKIP_" & reason & sep & school & sep & sep & sep & sep & sep & sep & sep & sep & sep & sep & sep & sep & sep & sep
        Dim dl = New PersonalVb6Download(yr, sido, school)
        AddHandler dl.LogMessage, Sub(m) detail.AppendLine("    " & m)
        ' 신분 선택: 개인자료 전체 로그인 없이 다중/단일 판별
        Dim identities = dl.ListIdentities()
        If identities.Count = 0 Then Return skip("개인자료없음")
        ' 담임 1명만 택한다
        Dim pickIdent As String = identities.FirstOrDefault(Function(k) System.Text.RegularExpressions.Regex.IsMatch(k, "^[1-6]\d{1,2}$"))
        If pickIdent Is Nothing Then pickIdent = identities.FirstOrDefault(Function(k) PersonalVb6Download.GradeOfKey(k) > 0)
        If pickIdent Is Nothing Then Return skip("담임신분없음")
        Dim grade As Integer = PersonalVb6Download.GradeOfKey(pickIdent)

        ' 학교별 임시폴더
        Dim tempRoot As String = Path.Combine(tempRootAll, school)
        Try
            ' Delete failures are ignored, so stale files from an earlier run may remain in the
            ' folder.
            If Directory.Exists(tempRoot) Then Directory.Delete(tempRoot, True)
        Catch
        End Try
        Directory.CreateDirectory(tempRoot)

        dl.DownHaksaVerifySet(pickIdent, tempRoot)
        ' 학년행사 포함 여부(EASYEDU_H100_HANGSA=1)
        Dim useHangsa As Boolean = (Environment.GetEnvironmentVariable("EASYEDU_H100_HANGSA") = "1")
        If useHangsa Then dl.DownHangsaFile(pickIdent, tempRoot)
        ' For grade 3 this is tempRoot\3학년교육과정\3학년학사일정.dat.
        Dim schFile As String = Path.Combine(tempRoot, grade & "학년교육과정", grade & "학년학사일정.dat")
        If Not File.Exists(schFile) Then Return skip("학사일정파일없음")

        ' 학사일정·공휴일·학년행사 테이블을 비운 뒤 다운로드 .dat 이관
        ClearHaksaTables()
        Dim importer = New ImportVb6DataService(tempRoot, yr, 0)
        AddHandler importer.LogMessage, Sub(m) detail.AppendLine("    " & m)
        ' 학년행사 is imported only when EASYEDU_H100_HANGSA=1. Otherwise only 학사일정 is imported.
        importer.RunImportAll(If(useHangsa, New List(Of String) From {"학사일정", "학년행사"}, New List(Of String) From {"학사일정"}))
        importer.Import공휴일()   ' 공휴일 dat → DB

        Dim dtH = EasyEduDb.Get학사일정(grade)
        If dtH Is Nothing OrElse dtH.Rows.Count = 0 Then Return skip("이관0건")
        Dim input = BuildInput(dtH, detail)
        ' 공휴일 날짜 세트
        Dim holidays As New HashSet(Of Date)
        Try
            For Each hr As DataRow In EasyEduDb.Get공휴일(grade).Rows
                Dim hd As Date
                ' Unparsable dates are skipped. Any other error ends the loop silently and keeps
                ' the dates collected so far.
                If Date.TryParse(CStr(hr("날짜")).Trim(), hd) Then holidays.Add(hd.Date)
            Next
        Catch
        End Try
        ' 학년행사 중 토요일 날짜 — 학년행사 미포함 시 빈 집합
        Dim hangsaDays As New HashSet(Of Date)
        If useHangsa Then
            Try
                For Each hr As DataRow In EasyEduDb.Get학년행사(grade).Rows
                    Dim hd As Date
                    ' Only Saturday events are kept. This set is the last argument to the
                    ' calculator.
                    If Date.TryParse(CStr(hr("날짜")).Trim(), hd) AndAlso hd.DayOfWeek = DayOfWeek.Saturday Then hangsaDays.Add(hd.Date)
                Next
            Catch
            End Try
            detail.AppendLine("  토요행사(학년행사 중 토요일): " & hangsaDays.Count & "건")
        End If
        Dim r = DevExpress.WindowsMailClient.Win.Modules.Haksa.학사일정계산기.학년수업일수(input, grade, holidays, hangsaDays)
        Dim sm = ParseSummary(schFile)

        ' ── A. 수업일수 합계 + 휴일수 ──
        Dim i1 = GetSum(sm, "1학기수업일수"), i2 = GetSum(sm, "2학기수업일수"), ny = GetSum(sm, "연간수업일수")
        Dim aMismatch As Integer = 0
        If i1 >= 0 AndAlso i1 <> r.일학기 Then aMismatch += 1
        If i2 >= 0 AndAlso i2 <> r.이학기 Then aMismatch += 1
        If ny >= 0 AndAlso ny <> r.연간 Then aMismatch += 1
        ' Holiday counts are only logged and never affect the verdict.
        detail.AppendLine($"  A 수업일수 — 파일 {i1}/{i2}/{ny} ↔ 계산 {r.일학기}/{r.이학기}/{r.연간} (휴일수 파일 {GetSum(sm, "휴일수(1,2학기)")} / 공휴DB {holidays.Count})")

        ' ── B. 연간시간표 1학기/2학기 ──
        Dim sub_ = Path.Combine(tempRoot, grade & "학년교육과정", grade & "학년1반")
        Dim f1 = ParseWeekTable(Path.Combine(sub_, "1학기연간시간표.dat"))
        Dim f2 = ParseWeekTable(Path.Combine(sub_, "2학기연간시간표.dat"))

        ' ── C. 기본시간표(1학기기본시간표.dat) 창체 표기 수집 — 셀 표기 실태 파악용 ──
        Dim basicTsv As String = ""
        TallyBasicTimetable(Path.Combine(sub_, "1학기기본시간표.dat"), school, detail, basicTsv)

        ' 앱의 주별 범위 계산
        Dim al1 As List(Of String()) = Nothing
        ' The form reads the global grade and class. They are saved here and restored in Finally,
        ' so the globals come back even if the form throws.
        Dim svHak As Integer = AppSettings.gHaknyun, svBan As Integer = AppSettings.gBan
        Dim f As YearTimetableForm = Nothing
        Try
            AppSettings.gHaknyun = grade : AppSettings.gBan = 1
            f = New YearTimetableForm()
            Application.DoEvents()
            al1 = f.WeekRowsForVerify()
        Finally
            Try
                If f IsNot Nothing Then f.Dispose()
            Catch
            End Try
            AppSettings.gHaknyun = svHak : AppSettings.gBan = svBan
        End Try

        ' Each row's field 0 is its kind and field 1 its semester. CompareWeeks reads fields 2–4
        ' as week number, period and days.
        Dim oursc1 = al1.Where(Function(e) e(0) = "week" AndAlso e(1) = "1").ToList()
        Dim oursc2 = al1.Where(Function(e) e(0) = "week" AndAlso e(1) = "2").ToList()
        Dim oSub1 = GetOurSubtotal(al1, "1"), oSub2 = GetOurSubtotal(al1, "2")
        Dim b1 = CompareWeeks(f1, oursc1, oSub1, "1학기", detail)
        Dim b2 = CompareWeeks(f2, oursc2, oSub2, "2학기", detail)

        ' Only the A and B mismatch counts decide the verdict. The notes and the label tally do
        ' not.
        Dim verdict = If(aMismatch = 0 AndAlso b1.Item1 = 0 AndAlso b2.Item1 = 0, "일치", "불일치")
        Dim t As String = vbTab
        VerifyOne = idx & t & verdict & t & school & t & pickIdent & t & grade & t &
            $"{i1}/{r.일학기}" & t & $"{i2}/{r.이학기}" & t & $"{ny}/{r.연간}" & t & aMismatch & t &
            b1.Item2 & t & b1.Item1 & t & b1.Item3 & t & b2.Item2 & t & b2.Item1 & t & b2.Item3 & t &
            (If(File.Exists(Path.Combine(tempRoot, grade & "학년교육과정", grade & "학년공휴일.dat")), "", "공휴일파일없음 ") &
             If(f1.Exists, "", "1학기연간표없음 ") & If(f2.Exists, "", "2학기연간표없음 ")).Trim() & t & basicTsv
    End Function

    ' 학사일정 행 → 학사일정입력
    Private Shared Function BuildInput(dtH As DataTable, detail As StringBuilder) As DevExpress.WindowsMailClient.Win.Modules.Haksa.학사일정입력
        Dim input As New DevExpress.WindowsMailClient.Win.Modules.Haksa.학사일정입력()
        For Each row As DataRow In dtH.Rows
            ' Spaces are removed before matching. Unknown labels are ignored, rows with unparsable
            ' dates are skipped, and a repeated label overwrites the earlier one.
            Dim label = CStr(row("항목명")).Replace(" ", "").Trim()
            Dim d As Date
            If Not Date.TryParse(CStr(row("날짜")).Trim(), d) Then Continue For
            Select Case label
                Case "시업식" : input.시업식 = d
                Case "입학식" : input.입학식 = d
                Case "여름방학식" : input.여름방학식 = d
                Case "여름개학식" : input.여름개학식 = d
                Case "2학기시작일" : input.이학기시작일 = d
                Case "겨울방학식" : input.겨울방학식 = d
                Case "겨울개학식" : input.겨울개학식 = d
                Case "졸업식" : input.졸업식 = d
                Case "종업식" : input.종업식 = d
            End Select
        Next
        detail.AppendLine($"  일정 — 시업 {Fmt(input.시업식)} 입학 {Fmt(input.입학식)} 여름방학 {Fmt(input.여름방학식)} 여름개학 {Fmt(input.여름개학식)} " &
                          $"2학기 {Fmt(input.이학기시작일)} 겨울방학 {Fmt(input.겨울방학식)} 겨울개학 {Fmt(input.겨울개학식)} 졸업 {Fmt(input.졸업식)} 종업 {Fmt(input.종업식)}")
        Return input
    End Function

    Private Shared Function Fmt(d As Date) As String
        ' An unset Date equals Nothing and prints as "-".
        Return If(d = Nothing, "-", d.ToString("MM.dd"))
    End Function

    Private Shared Function GetSum(d As Dictionary(Of String, Integer), key As String) As Integer
        Return If(d.ContainsKey(key), d(key), -1)
    End Function

    ' 학사일정.dat(FarPoint)에서 "○○수업일수/휴일수" 합계 셀 값 추출
    Private Shared Function ParseSummary(filePath As String) As Dictionary(Of String, Integer)
        ' The scan covers rows 0 to min(30, RowCount-2), so the cell below always exists, and
        ' columns 0–8. For example, a label "1학기 수업일수" becomes key "1학기수업일수" and takes its integer
        ' from the cell directly below. The first occurrence wins, and non-numeric values are
        ' ignored.
        Dim result As New Dictionary(Of String, Integer)
        Dim fp As New FpSpread()
        Try
            fp.Size = New Size(10, 10)
            fp.Visible = False
            fp.Open(filePath)
            If fp.Sheets.Count = 0 Then Return result
            Dim sh As SheetView = fp.ActiveSheet
            Dim maxR As Integer = Math.Min(30, sh.RowCount - 2)
            For r As Integer = 0 To maxR
                For c As Integer = 0 To Math.Min(8, sh.ColumnCount - 1)
                    Dim key As String = SafeGet(sh, r, c).Replace(" ", "")
                    If key = "" Then Continue For
                    If (key.EndsWith("수업일수")) OrElse key.Contains("휴일수") Then
                        Dim v = SafeGet(sh, r + 1, c)   ' 라벨 다음 행이 합계
                        Dim n As Integer
                        If Integer.TryParse(v, n) AndAlso Not result.ContainsKey(key) Then
                            result(key) = n
                        End If
                    End If
                Next
            Next
        Catch
            ' Exceptions are rethrown, unlike in ParseWeekTable. They reach Run's catch and become
            ' an error row.
            Throw
        Finally
            Try
                fp.Dispose()
            Catch
            End Try
        End Try
        Return result
    End Function

    ' 연간시간표.dat(FarPoint) 주간 행 수집
    Private Class WeekRow
        Public Num As Integer
        Public Period As String = ""
        ''' <summary>
        ''' Integer.TryParse writes 0 on failure, so a blank or non-numeric day cell ends up as 0,
        ''' not -1.
        ''' </summary>
        Public Days As Integer = -1
    End Class
    Private Class SemWeeks
        ''' <summary>
        ''' Exists turns true only once a sheet has opened. Total stays -1 when no subtotal row is
        ''' found.
        ''' </summary>
        Public Exists As Boolean = False
        Public Weeks As New List(Of WeekRow)
        Public Total As Integer = -1
    End Class
    Private Shared Function ParseWeekTable(filePath As String) As SemWeeks
        Dim result As New SemWeeks()
        If Not File.Exists(filePath) Then Return result
        Dim fp As New FpSpread()
        Try
            fp.Size = New Size(10, 10)
            fp.Visible = False
            fp.Open(filePath)
            If fp.Sheets.Count = 0 Then Return result
            Dim sh As SheetView = fp.ActiveSheet
            result.Exists = True
            ' Rows 1 to min(120, RowCount-1) are read. Column 1 is the week number, column 2 the
            ' period and column 5 the days.
            Dim rows As Integer = Math.Min(120, sh.RowCount - 1)
            For r As Integer = 1 To rows
                Dim num = SafeGet(sh, r, 1)
                Dim period = SafeGet(sh, r, 2)
                Dim n As Integer
                ' A week row needs a positive integer number and a period containing "-".
                If Integer.TryParse(num, n) AndAlso n > 0 AndAlso period.Contains("-") Then
                    Dim w As New WeekRow() With {.Num = n, .Period = period}
                    Integer.TryParse(SafeGet(sh, r, 5), w.Days)
                    result.Weeks.Add(w)
                ElseIf result.Weeks.Count > 0 AndAlso num = "" AndAlso period = "" Then
                    ' 소계 행 — 5열 총계 추출(3열도 숫자인 행만)
                    Dim dv As Integer, sv As Integer
                    ' The first row after at least one week where both number and period are
                    ' blank, and both columns 3 and 5 are integers, supplies the total and ends
                    ' the scan. Blank rows that fail the test are passed over.
                    If Integer.TryParse(SafeGet(sh, r, 5), dv) AndAlso Integer.TryParse(SafeGet(sh, r, 3), sv) Then
                        result.Total = dv : Exit For
                    End If
                End If
            Next
        Catch
        Finally
            Try
                fp.Dispose()
            Catch
            End Try
        End Try
        Return result
    End Function

    ' 우리 주간표 행 중 해당 학기 subtotal 행의 값
    Private Shared Function GetOurSubtotal(ours As List(Of String()), sem As String) As Integer
        Dim sub_ = ours.FirstOrDefault(Function(x) x(0) = "subtotal" AndAlso x(1) = sem)
        Dim v As Integer = -1
        ' v stays -1 only when there is no subtotal row. An unparsable value becomes 0, because
        ' TryParse writes 0 on failure.
        If sub_ IsNot Nothing Then Integer.TryParse(sub_(2), v)
        Return v
    End Function

    ' 주별 대조: 파일 vs 우리(주번호·수업기간·일수). returns (불일치건수, "주수 f/o", "총계 f/o")
    Private Shared Function CompareWeeks(fileW As SemWeeks, ourW As List(Of String()), ourSub As Integer, tag As String, detail As StringBuilder) As Tuple(Of Integer, String, String)
        If Not fileW.Exists Then
            detail.AppendLine($"  B {tag} — 원본 파일 없음(대조 생략)")
            ' A missing file adds no mismatch, and the strings show "-" for the file side.
            Return Tuple.Create(0, "-/" & ourW.Count, "-/" & ourSub)
        End If
        Dim mis As Integer = 0
        Dim nrm = Function(p As String) p.Replace(" ", "")   ' 내부공백 정규화
        ' A count difference adds one mismatch. Weeks are then paired by position up to the
        ' shorter list, so with 18 file weeks and 19 of ours, the first 18 pairs are checked as
        ' well.
        If fileW.Weeks.Count <> ourW.Count Then
            mis += 1 : detail.AppendLine($"  ✗ B {tag} 주수 다름: 파일 {fileW.Weeks.Count} / 우리 {ourW.Count}")
        End If
        Dim n As Integer = Math.Min(fileW.Weeks.Count, ourW.Count)
        Dim shown As Integer = 0
        For i As Integer = 0 To n - 1
            Dim fw = fileW.Weeks(i)
            Dim o = ourW(i)
            Dim oNum As Integer = 0, oDays As Integer = -9
            ' TryParse writes 0 on failure, so the -9 default never survives. Blank days on both
            ' sides compare equal as 0.
            Integer.TryParse(o(2), oNum) : Integer.TryParse(o(4), oDays)
            ' Periods are compared with spaces removed, so "a - b" equals "a-b".
            If fw.Num <> oNum OrElse nrm(fw.Period) <> nrm(o(3)) OrElse fw.Days <> oDays Then
                mis += 1
                ' Every differing week is counted, but only the first 8 are written to the log.
                If shown < 8 Then
                    shown += 1
                    detail.AppendLine($"  ✗ B {tag} 주{fw.Num}: 파일 '{fw.Period}'({fw.Days}일) | 우리 주{oNum} '{o(3)}'({oDays}일)")
                End If
            End If
        Next
        ' Totals are compared only when both sides found one, that is, both are at least 0.
        If fileW.Total >= 0 AndAlso ourSub >= 0 AndAlso fileW.Total <> ourSub Then
            mis += 1 : detail.AppendLine($"  ✗ B {tag} 총계: 파일 {fileW.Total} / 우리 소계 {ourSub}")
        End If
        If mis = 0 Then detail.AppendLine($"  B {tag} — 주 {fileW.Weeks.Count}개 전건 일치 (총계 {fileW.Total})")
        ' Item1 is the mismatch count. Item2 holds week counts and Item3 totals as "file/ours",
        ' where -1 means not found.
        Return Tuple.Create(mis, fileW.Weeks.Count & "/" & ourW.Count, fileW.Total & "/" & ourSub)
    End Function

    Private Shared Sub ClearHaksaTables()
        ' A separate connection runs three unconditioned deletes in one command, emptying those
        ' tables for every grade.
        Using cn As New SQLiteConnection("Data Source=" & EasyEduDb.DbPath)
            cn.Open()
            Using cmd As New SQLiteCommand("DELETE FROM 학사일정; DELETE FROM 공휴일; DELETE FROM 학년행사;", cn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Private Shared Function SafeGet(s As SheetView, r As Integer, c As Integer) As String
        Try
            ' The bounds check returns "" so callers can probe neighbouring cells such as r+1
            ' without guarding first. Any other failure also yields "".
            If s Is Nothing OrElse r < 0 OrElse r >= s.RowCount OrElse c < 0 OrElse c >= s.ColumnCount Then Return ""
            Dim v = s.Cells(r, c).Value
            Return If(v Is Nothing, "", v.ToString().Trim())
        Catch
            Return ""
        End Try
    End Function
End Class
End Namespace
