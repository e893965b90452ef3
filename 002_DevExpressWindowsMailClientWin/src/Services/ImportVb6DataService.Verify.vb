' Checks one grade's import by reading its original source files again and comparing them with
' what the database now holds, and returns the findings as one text report without writing to the
' database. The sections run in a fixed order: academic calendar, holidays, the yearly hours
' table, the hours-adjustment table, grade events, then each class folder's base timetable and
' fixed hours, and finally the curriculum .ss7 files. Each section has its own Try, so an
' exception adds an error line and the next section still runs. All sections share the
' StringBuilder and the running mismatch counter `bad`, which the closing line prints. Source
' cells are read with LoadSpreadFile and SafeGet, and database rows come from EasyEduDb getters or
' from read-only SQLite queries.
Imports System.Data.SQLite
Imports System.IO

Namespace Services
Partial Public Class ImportVb6DataService

    ''' <summary>import 결과를 원본 파일과 대조. 불일치(누락/오삽입/값다름)를 리포트. DB 변경 없음(읽기 전용).
    ''' 범위: 학사일정·공휴일·종합시수표(연간시간표)·시수조정·학년행사·기본시간표/고정시간·교육과정(.ss7).</summary>
    Public Function VerifyPersonal(hak As Integer, Optional skipYearSisu As Boolean = False) As String
        ' Collects the whole report. Sections append in order, and the text is returned in one
        ' piece at the end.
        Dim sb As New System.Text.StringBuilder()
        ' Counts mismatches across every section. Some sections add one per cell or row, and
        ' others add one for a whole total or count. Lines marked ⚠ and the per-section error
        ' lines never add to it. Items past the first five printed lines still count.
        Dim bad As Integer = 0

        ' The heading shows the grade and the class field tyear, which also selects the
        ' year-specific files and DB rows further down.
        sb.AppendLine($"═══ migverify — {hak}학년 (연도 {tyear}) ═══")

        '── 학사일정: 파일행 = 기대 DB행 (날짜_요일_항목) ──
        Try
            ' For hak = 3 this is basePath\3학년교육과정\3학년학사일정.dat. The same grade-folder pattern is
            ' used by every section that follows.
            Dim f As String = Path.Combine(basePath, $"{hak}학년교육과정", $"{hak}학년학사일정.dat")
            If File.Exists(f) Then
                Dim sv = LoadSpreadFile(f)
                Dim dbHaksa = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학사일정(hak)
                ' Keyed by the trimmed 항목명. If the DB holds two rows with the same item name, the
                ' later row replaces the earlier one, so only one date per name is compared.
                Dim dbMap As New Dictionary(Of String, DataRow)()
                For Each dr As DataRow In dbHaksa.Rows
                    dbMap(CStr(dr("항목명")).Trim()) = dr
                Next
                sb.AppendLine($"── 학사일정: 파일행 대조 (DB {dbHaksa.Rows.Count}건) ──")
                ' These are the starting header-row and column positions. They are passed to
                ' DetectHaksaColumns, and the scan below uses whatever values they hold after that
                ' call.
                Dim c항목 As Integer = 3, c날짜 As Integer = 1, c요일 As Integer = 2, r헤더 As Integer = 0
                DetectHaksaColumns(sv, r헤더, c항목, c날짜, c요일)
                ' Counts the file rows that have a non-blank item. It is compared with the DB row
                ' count only for the ⚠ warning below.
                Dim fileRows As Integer = 0
                ' At most 11 rows below the header are scanned, and never past
                ' the last sheet row.
                For r As Integer = r헤더 + 1 To Math.Min(r헤더 + 11, sv.RowCount - 1)
                    Dim 항목 = SafeGet(sv, r, c항목)
                    If String.IsNullOrWhiteSpace(항목) OrElse 항목.Trim() = "0" Then Continue For
                    fileRows += 1
                    ' The date goes through FormatDate so it can be compared as a string with the
                    ' DB 날짜 value.
                    Dim 날짜 = FormatDate(SafeGet(sv, r, c날짜))
                    Dim 요일 = SafeGet(sv, r, c요일).Trim()
                    If dbMap.ContainsKey(항목.Trim()) Then
                        Dim dbd = CStr(dbMap(항목.Trim())("날짜")).Trim()
                        Dim dbw = CStr(dbMap(항목.Trim())("요일")).Trim()
                        ' Both the trimmed date and the trimmed weekday must match. If the file
                        ' says 2024.03.04(월) and the DB says 2024.03.05(화), that is one mismatch.
                        If dbd <> 날짜.Trim() OrElse dbw <> 요일 Then
                            bad += 1 : sb.AppendLine($"  ✗ {항목} | 파일 {날짜}({요일}) | DB {dbd}({dbw})")
                        Else
                            sb.AppendLine($"  ✓ {항목} {날짜}({요일})")
                        End If
                    Else
                        ' A file item with no DB row counts as a mismatch. DB rows that are
                        ' missing from the file show up only through the count warning.
                        bad += 1 : sb.AppendLine($"  ✗ {항목} | DB에 없음")
                    End If
                Next
                ' A difference in row count is only a warning and is not added to bad.
                If fileRows <> dbHaksa.Rows.Count Then sb.AppendLine($"  ⚠ 건수 다름: 파일 {fileRows} vs DB {dbHaksa.Rows.Count}")

                '-- 학사일정 상단 월별 수업일수/휴일수 셀 출력 --
                For r As Integer = 0 To sv.RowCount - 2
                    For c As Integer = 3 To Math.Min(6, sv.ColumnCount - 1)
                        Dim label = SafeGet(sv, r, c).Replace(" ", "")
                        ' Spaces are removed first. For example, "3월 수업일수" becomes "3월수업일수", which
                        ' ends with 수업일수.
                        If label.EndsWith("수업일수") OrElse label.StartsWith("휴일수(") OrElse label.EndsWith("휴일수") Then
                            Dim num = SafeGet(sv, r + 1, c).Trim()
                            ' A value line is printed only when the cell below the label is
                            ' numeric.
                            If num <> "" AndAlso IsNumeric(num) Then
                                sb.AppendLine($"  · 파일 요약 {label} = {num}")
                            End If
                        End If
                    Next
                Next
            Else
                sb.AppendLine("── 학사일정: 원본 파일 없음(스킵) ──")
            End If
        Catch ex As Exception
            ' An exception here is only written into the report. It does not add to bad, and the
            ' holiday section still runs.
            sb.AppendLine($"학사일정 대조 오류: {ex.Message}")
        End Try

        '── 공휴일: 파일(날짜,공휴일명) ↔ DB ──
        Try
            Dim f As String = Path.Combine(basePath, $"{hak}학년교육과정", $"{hak}학년공휴일.dat")
            If File.Exists(f) Then
                Dim sv = LoadSpreadFile(f)
                Dim dbH = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get공휴일(hak)
                ' Maps each trimmed DB date to its holiday name. A duplicate date keeps the last
                ' name read.
                Dim dbMap As New Dictionary(Of String, String)()
                For Each dr As DataRow In dbH.Rows
                    dbMap(CStr(dr("날짜")).Trim()) = CStr(dr("휴일명")).Trim()
                Next
                Dim fileCnt As Integer = 0, okCnt As Integer = 0
                Dim diffList As New List(Of String)
                ' Every sheet row is scanned. Rows without both a formatted date (column 1) and a
                ' name (column 3) are skipped.
                For r As Integer = 0 To sv.RowCount - 1
                    Dim dt = FormatDate(SafeGet(sv, r, 1)), nm = SafeGet(sv, r, 3)
                    If String.IsNullOrWhiteSpace(dt) OrElse String.IsNullOrWhiteSpace(nm) Then Continue For
                    fileCnt += 1
                    ' This single-line If puts both the bad increment and diffList.Add in the Else
                    ' branch. A row matches only when its date exists in the DB with the same
                    ' trimmed name. Otherwise the diff line shows the DB name, or 없음 when the date
                    ' is absent.
                    If dbMap.ContainsKey(dt.Trim()) AndAlso dbMap(dt.Trim()) = nm.Trim() Then okCnt += 1 Else bad += 1 : diffList.Add(dt & " " & nm & " | DB=" & If(dbMap.ContainsKey(dt.Trim()), dbMap(dt.Trim()), "없음"))
                Next
                ' The summary line comes before the individual diff lines so the totals appear
                ' first in the report.
                sb.AppendLine($"── 공휴일: 파일 {fileCnt}건 중 일치 {okCnt} / DB {dbH.Rows.Count}건 ──")
                For Each diff As String In diffList : sb.AppendLine("  ✗ " & diff) : Next
            Else
                sb.AppendLine("── 공휴일: 원본 파일 없음(스킵) ──")
            End If
        Catch ex As Exception
            sb.AppendLine($"공휴일 대조 오류: {ex.Message}")
        End Try

        '── ⭐ 종합시수표(개인 시수): 파일의 학기별 시간수 ↔ 연간시간표 DB 집계 대조 ──
        '   시수표 머리글 과목을 DB 과목명으로 매핑해 COUNT를 합산한다.
        If skipYearSisu Then
            ' When skipYearSisu is set, the whole yearly-hours comparison is left out and nothing
            ' is added to bad.
            sb.AppendLine("── ⭐종합시수표: 전담 신분이라 연간시간표 집계 대조 생략(파서 미비) ──")
        Else
            Try
                ' 학년 폴더의 종합시수표-{연도}.dat, 학급 폴더에 있으면 그것을 사용
                Dim yearSisuFile As String = Path.Combine(basePath, $"{hak}학년교육과정", $"종합시수표-{tyear}.dat")
                ' The grade-folder file is the default. The first class folder from
                ' GetClassFolders that holds a file of the same name overrides it. Item1 is used
                ' as that folder's path.
                For Each gf In GetClassFolders(hak)
                    Dim cp = Path.Combine(gf.Item1, $"종합시수표-{tyear}.dat")
                    If File.Exists(cp) Then yearSisuFile = cp : Exit For
                Next
                If File.Exists(yearSisuFile) Then
                    ' Cuts off basePath and the separator after it so the report shows a shorter
                    ' relative path.
                    sb.AppendLine("  (종합시수표 원본: " & yearSisuFile.Substring(basePath.Length + 1) & ")")
                End If
                If File.Exists(yearSisuFile) Then
                    Dim sv = LoadSpreadFile(yearSisuFile)
                    ' 머리글(0행) 열1~: 과목명
                    Dim hdr As New Dictionary(Of Integer, String)
                    ' Row 0, columns 1 to 29 (limited to the sheet width), holds the subject
                    ' headers. Blank headers are left out, so their columns are never read.
                    For c As Integer = 1 To Math.Min(29, sv.ColumnCount - 1)
                        Dim 과 As String = SafeGet(sv, 0, c).Trim()
                        If 과 <> "" Then hdr(c) = 과
                    Next
                    ' 행 라벨로 학기 구획. "1학기시간수"/"2학기시간수" 행만 집계
                    Dim sisupyo As New Dictionary(Of String, Integer) ' key="학기|과목", value=시수
                    ' Only rows whose column-0 label, with spaces removed, is exactly 1학기시간수 or
                    ' 2학기시간수 are used. The first three characters become the term, for example
                    ' 1학기시간수 → 1학기.
                    For rr As Integer = 0 To sv.RowCount - 1
                        Dim label = SafeGet(sv, rr, 0).Replace(" ", "")
                        If label <> "1학기시간수" AndAlso label <> "2학기시간수" Then Continue For
                        Dim 학기 = label.Substring(0, 3)
                        For Each kvp In hdr
                            Dim v = SafeGet(sv, rr, kvp.Key).Trim()
                            ' Only leading digits are taken. A cell "34(+2)" gives 34, and a cell
                            ' without leading digits is skipped. If a label repeats, the later row
                            ' overwrites the earlier value.
                            Dim m = System.Text.RegularExpressions.Regex.Match(v, "^\d+")
                            If m.Success Then
                                sisupyo(학기 & "|" & kvp.Value) = CInt(m.Value)
                            End If
                        Next
                    Next
                    ' DB 연간시간표(학년 단위)에서 학기·과목별 칸(행) 수 집계
                    Dim dbC As New Dictionary(Of String, Integer)
                    ' A separate read-only connection to EasyEduDb.DbPath is opened for this
                    ' aggregate query and closed by the Using block.
                    Using conn As New SQLite.SQLiteConnection($"Data Source={DevExpress.WindowsMailClient.Win.Data.EasyEduDb.DbPath};Read Only=True")
                        conn.Open()
                        ' Each 연간시간표 row counts as one slot. Grouping by term and subject gives
                        ' slot counts for the whole grade, and rows with an empty subject are
                        ' excluded.
                        Using cmdC As New SQLite.SQLiteCommand("SELECT 학기, 과목명, COUNT(*) FROM 연간시간표 WHERE 학년=@g AND 과목명<>'' GROUP BY 학기, 과목명", conn)
                            cmdC.Parameters.AddWithValue("@g", hak)
                            Using rd = cmdC.ExecuteReader()
                                ' Keys are built as term|subject, for example 1학기|국어, which is the
                                ' same form as the sisupyo keys. Only the subject name is trimmed.
                                While rd.Read() : dbC(CStr(rd(0)) & "|" & CStr(rd(1)).Trim()) = CInt(rd(2)) : End While
                            End Using
                        End Using
                    End Using
                    ' 시수표 머리글 → DB 연간시간표 과목명 매핑
                    Dim hmap As New Dictionary(Of String, String())
                    ' Maps the header abbreviations to DB subject names. The values are arrays so
                    ' that one header could add up several DB subjects. A header not listed here
                    ' is looked up under its own name.
                    hmap("국어") = New String() {"국어"} : hmap("수학") = New String() {"수학"}
                    hmap("바생") = New String() {"바른생활"} : hmap("슬생") = New String() {"슬기로운생활"}
                    hmap("즐생") = New String() {"즐거운생활"} : hmap("통합") = New String() {"통합"}
                    hmap("자") = New String() {"창체(자율)"} : hmap("동") = New String() {"창체(동아리)"}
                    hmap("봉") = New String() {"창체(봉사)"} : hmap("진") = New String() {"창체(진로)"}
                    hmap("입학") = New String() {"입학초기"} : hmap("융통") = New String() {"학자시간"}
                    sb.AppendLine("── ⭐종합시수표(개인 시수) " & sisupyo.Count & "칸 ↔ 연간시간표 DB 집계 ──")
                    ' 비교 기준: DB COUNT(칸). "창체" 행은 창체 세부 과목 합산, "자/동/봉/진" 병기 행은 각 매핑 합산.
                    Dim dbD As New Dictionary(Of String, Integer)
                    ' Builds the DB-side figure for every header cell except 총계, which is worked
                    ' out separately once all the others are known.
                    For Each kvp As KeyValuePair(Of String, Integer) In sisupyo
                        Dim p = kvp.Key.Split("|"c) : Dim 학기 = p(0) : Dim 명 = p(1) : Dim tot As Integer = 0
                        If 명 = "총계" Then Continue For
                        ' A header starting with 창체 adds up the six names listed, which includes
                        ' plain 창체 and 입학초기. For example, 창체(자율) 20 plus 창체(동아리) 10 gives 30 for
                        ' that term.
                        If 명.StartsWith("창체") Then
                            For Each 창 In {"창체", "창체(자율)", "창체(동아리)", "창체(봉사)", "창체(진로)", "입학초기"}
                                If dbC.ContainsKey(학기 & "|" & 창) Then tot += dbC(학기 & "|" & 창)
                            Next
                        ElseIf System.Text.RegularExpressions.Regex.IsMatch(명, "^[자동봉진](/[자동봉진])+$") Then
                            For Each 단 As String In 명.Split("/"c)
                                If hmap.ContainsKey(단) Then
                                    For Each vc As String In hmap(단)
                                        If dbC.ContainsKey(학기 & "|" & vc) Then tot += dbC(학기 & "|" & vc)
                                    Next
                                End If
                            Next
                        ElseIf hmap.ContainsKey(명) Then
                            For Each vc As String In hmap(명)
                                If dbC.ContainsKey(학기 & "|" & vc) Then tot += dbC(학기 & "|" & vc)
                            Next
                        Else
                            ' An unmapped header is looked up literally as a DB subject. If it is
                            ' not there, the total stays 0.
                            If dbC.ContainsKey(kvp.Key) Then tot = dbC(kvp.Key)
                        End If
                        dbD(kvp.Key) = tot
                    Next
                    ' 총계 is computed only for a term whose file row has a 총계 cell.
                    For Each 학기c In New String() {"1학기", "2학기"}
                        If Not sisupyo.ContainsKey(학기c & "|총계") Then Continue For
                        Dim 합 As Integer = 0
                        For Each dk As String In dbD.Keys
                            Dim 부 = dk.Split("|"c)
                            ' Leaves out the 창체 detail headers, their slash combinations, 입학, 안
                            ' and 안전, so those slots are not counted a second time next to the 창체
                            ' header. For example, 국어 200 + 수학 120 + 창체 30 with 자 20 gives a 총계 of
                            ' 350.
                            If 부(0) = 학기c AndAlso 부(1) <> "총계" AndAlso 부(1) <> "자" AndAlso 부(1) <> "동" AndAlso 부(1) <> "봉" AndAlso 부(1) <> "진" AndAlso 부(1) <> "안" AndAlso 부(1) <> "입학" AndAlso 부(1) <> "안전" AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(부(1), "^[자동봉진](/[자동봉진])+$") Then 합 += dbD(dk)
                        Next
                        dbD(학기c & "|총계") = 합
                    Next
                    ' These single-letter detail headers, and their slash combinations, are
                    ' treated leniently below.
                    Dim txt() As String = New String() {"자", "동", "봉", "진"} ' 창체 세부 표기 과목
                    For Each kvp In sisupyo
                        ' A key with no DB figure is compared as 0.
                        Dim o As Integer = If(dbD.ContainsKey(kvp.Key), dbD(kvp.Key), 0)
                        Dim ks = kvp.Key.Split("|"c)
                        Dim isModeb = Array.IndexOf(txt, ks(1)) >= 0 OrElse System.Text.RegularExpressions.Regex.IsMatch(ks(1), "^[자동봉진](/[자동봉진])+$")
                        ' 창체합 키 찾기 (예: "1학기|창체")
                        Dim ch As String = Nothing
                        ' Finds the first 창체 header key in the same term. The result depends on
                        ' the order in which the dictionary is enumerated.
                        For Each dk As String In sisupyo.Keys
                            If dk.StartsWith(ks(0) & "|창체") Then ch = dk : Exit For
                        Next
                        ' There are three outcomes. Equal values pass. A detail header whose
                        ' term's 창체 total matches is only warned about and not counted. Anything
                        ' else is a counted mismatch.
                        If o = kvp.Value Then
                            sb.AppendLine($"  ✓ {kvp.Key} = {kvp.Value}")
                        ElseIf isModeb AndAlso Not ch Is Nothing AndAlso dbD.ContainsKey(ch) AndAlso dbD(ch) = sisupyo(ch) Then
                            ' 창체 세부 행: 창체 합산 시수가 시수표와 일치하면 경고만 하고 건수에서 제외.
                            sb.AppendLine("  ⚠ " & kvp.Key & " | 파일 " & kvp.Value & " | DB집계 " & o & " (연간시간표 통합 표기 — 창체 합은 일치)")
                        Else
                            bad += 1 : sb.AppendLine("  ✗ " & kvp.Key & " | 파일 " & kvp.Value & " | DB집계 " & o)
                        End If
                    Next
                Else
                    sb.AppendLine("── ⭐종합시수표(개인 시수): 원본 없음(스킵) ──")
                End If
            Catch ex As Exception
                sb.AppendLine($"종합시수표 대조 오류: {ex.Message}")
            End Try
        End If

        '── 시수: 종합시수표2(시수조정) — 가로형/세로형 모두 대조 ──
        Try
            ' The grade-folder file is the default. As in the yearly-hours section, a copy in a
            ' class folder takes precedence.
            Dim f2 As String = Path.Combine(basePath, $"{hak}학년교육과정", "종합시수표2-" & tyear & ".dat")
            ' 학급 폴더의 종합시수표2 우선
            For Each gf In GetClassFolders(hak)
                Dim cp = Path.Combine(gf.Item1, "종합시수표2-" & tyear & ".dat")
                If File.Exists(cp) Then f2 = cp : Exit For
            Next
            If File.Exists(f2) Then
                Dim sv = LoadSpreadFile(f2)
                ' DB: {학기구분|교과명 → (기준, 증감, 편성)}
                Dim dbS = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get시수조정(hak, tyear)
                ' The key is term|subject. The value is the tuple (base hours, change, planned
                ' hours).
                Dim dbM As New Dictionary(Of String, Tuple(Of Integer, Integer, Integer))
                For Each dr As DataRow In dbS.Rows
                    Dim k = CStr(dr("학기구분")) & "|" & CStr(dr("교과명")).Trim()
                    dbM(k) = Tuple.Create(ParseIntLoose(CStr(dr("기준시수"))), ParseIntLoose(CStr(dr("증감시수"))), ParseIntLoose(CStr(dr("편성시수"))))
                Next
                ' 파일을 가로형 파서로 먼저 읽고, 결과가 없으면 세로형으로 대조
                Dim hor As New DataTable()
                hor.Columns.Add("학기구분", GetType(String)) : hor.Columns.Add("교과명", GetType(String))
                hor.Columns.Add("기준시수", GetType(Integer)) : hor.Columns.Add("증감시수", GetType(Integer))
                hor.Columns.Add("편성시수", GetType(Integer)) : hor.Columns.Add("일학기시수", GetType(Integer))
                hor.Columns.Add("이학기시수", GetType(Integer)) : hor.Columns.Add("비례모드", GetType(String))
                ' The horizontal parser fills hor and returns its count. Zero means the file is
                ' not in horizontal layout, and the vertical comparison runs instead.
                Dim horN As Integer = ParseSisupyoHorizontal(sv, hak, hor)
                If horN > 0 Then
                    ' 가로형: 학기구분|교과명별 기준/증감/편성이 DB와 일치하는지
                    Dim okH As Integer = 0
                    For Each drF As DataRow In hor.Rows
                        Dim k As String = CStr(drF("학기구분")) & "|" & CStr(drF("교과명"))
                        Dim wantH As Tuple(Of Integer, Integer, Integer) = Tuple.Create(CInt(drF("기준시수")), CInt(drF("증감시수")), CInt(drF("편성시수")))
                        ' Tuple.Equals compares all three numbers by value. The Else branch holds
                        ' both the bad increment and the report line. A missing key counts as a
                        ' mismatch and is shown as 없음.
                        If dbM.ContainsKey(k) AndAlso dbM(k).Equals(wantH) Then okH += 1 Else bad += 1 : sb.AppendLine("  ✗ 시수 " & k & " | 파일 기준" & wantH.Item1 & "/증감" & wantH.Item2 & "/편성" & wantH.Item3 & " | DB " & If(dbM.ContainsKey(k), "기준" & dbM(k).Item1 & "/증감" & dbM(k).Item2 & "/편성" & dbM(k).Item3, "없음"))
                    Next
                    sb.AppendLine("── 시수(종합시수표2 가로형): 파일 " & horN & "과목 중 기준·증감·편성 일치 " & okH & " ──")
                Else
                    ' 세로형(이름/기준/증감/편성 열, 위 절반 1학기·아래 절반 2학기): 편성시수 비교
                    Dim half As Integer = sv.RowCount \ 2
                    Dim rowsF As Integer = 0, ok As Integer = 0, sumF As Integer = 0
                    Dim sumDbAll As Integer = 0
                    ' This total covers every DB term and subject, so it matches the file total
                    ' only when both sides list the same rows.
                    For Each t As Tuple(Of Integer, Integer, Integer) In dbM.Values
                        sumDbAll += t.Item3  ' DB 편성시수 합계
                    Next
                    For r As Integer = 0 To sv.RowCount - 1
                        Dim subjName = SafeGet(sv, r, 1)
                        If String.IsNullOrWhiteSpace(subjName) Then Continue For
                        ' Header and total rows are recognised by substring and skipped.
                        If subjName.Contains("교과") OrElse subjName.Contains("합계") OrElse subjName.Contains("총") Then Continue For
                        Dim per = If(r < half, "1학기", "2학기")
                        ' When TryParse fails, the value is left at 0.
                        Dim basis As Integer = 0 : Integer.TryParse(SafeGet(sv, r, 2), basis)
                        Dim delta As Integer = 0 : Integer.TryParse(SafeGet(sv, r, 3), delta)
                        Dim planned As Integer = 0 : Integer.TryParse(SafeGet(sv, r, 4), planned)
                        ' If the planned column is blank, unparsable or 0, planned hours are taken
                        ' as base plus change. For example, base 34 with change 2 gives 36.
                        If planned = 0 Then planned = basis + delta  ' 편성시수 컬럼 비면 기준+증감으로 계산
                        rowsF += 1
                        sumF += planned
                        Dim k As String = per & "|" & subjName.Trim()
                        If dbM.ContainsKey(k) AndAlso dbM(k).Item3 = planned Then ok += 1 Else bad += 1 : sb.AppendLine("  ✗ 시수 " & k & " | 파일 " & planned & " | DB " & If(dbM.ContainsKey(k), CStr(dbM(k).Item3), "없음"))
                    Next
                    sb.AppendLine("── 시수(종합시수표2 세로형): 파일 " & rowsF & "건 중 일치 " & ok & " · 편성시수 합계 파일 " & sumF & " vs DB " & sumDbAll & " ──")
                    ' A difference in the overall planned total adds a single extra mismatch, on
                    ' top of any per-row mismatches.
                    If sumF <> sumDbAll Then bad += 1
                End If
            Else
                sb.AppendLine("── 시수: 종합시수표2 원본 없음(스킵) ──")
            End If
        Catch ex As Exception
            sb.AppendLine($"시수 대조 오류: {ex.Message}")
        End Try

        '── 학년행사: 파일(날짜,행사명) 키 ↔ DB COUNT, + 적용과목|영역|관련영역1 필드(6·7·9열) ──
        Try
            Dim f As String = Path.Combine(basePath, $"{hak}학년교육과정", $"{hak}학년행사.dat")
            If File.Exists(f) Then
                Dim sv = LoadSpreadFile(f)
                ' fcnt counts file rows per date|event key. fcol keeps columns 6, 7 and 9 of the
                ' first row seen for each key.
                Dim fcnt As New Dictionary(Of String, Integer), fcol As New Dictionary(Of String, String)
                For r As Integer = 0 To sv.RowCount - 1
                    Dim evt = SafeGet(sv, r, 3)
                    If String.IsNullOrWhiteSpace(evt) Then Continue For
                    Dim dt = FormatDate(SafeGet(sv, r, 1))
                    If String.IsNullOrWhiteSpace(dt) Then Continue For
                    Dim k = dt.Trim() & "|" & evt.Trim()
                    If Not fcnt.ContainsKey(k) Then fcnt(k) = 0
                    fcnt(k) = fcnt(k) + 1
                    If Not fcol.ContainsKey(k) Then fcol(k) = SafeGet(sv, r, 6).Trim() & "|" & SafeGet(sv, r, 7).Trim() & "|" & SafeGet(sv, r, 9).Trim()
                Next
                Dim dbE = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학년행사(hak)
                ' The same count and first-row fields are built from the DB rows, using the same
                ' key format.
                Dim dcnt As New Dictionary(Of String, Integer), dcol As New Dictionary(Of String, String)
                For Each dr As DataRow In dbE.Rows
                    Dim k = CStr(dr("날짜")).Trim() & "|" & CStr(dr("행사명")).Trim()
                    If Not dcnt.ContainsKey(k) Then dcnt(k) = 0
                    dcnt(k) = dcnt(k) + 1
                    If Not dcol.ContainsKey(k) Then dcol(k) = CStr(dr("적용과목")).Trim() & "|" & CStr(dr("영역")).Trim() & "|" & CStr(dr("관련영역1")).Trim()
                Next
                Dim fsum As Integer = 0, cntBad As Integer = 0, colBad As Integer = 0
                ' Only keys present in the file are checked. A key found only in the DB is not
                ' counted, though the totals in the summary still show it.
                For Each kp In fcnt
                    fsum += kp.Value
                    Dim dv As Integer = If(dcnt.ContainsKey(kp.Key), dcnt(kp.Key), 0)
                    ' A count difference takes precedence. The fields are compared only when the
                    ' counts agree. At most five lines of each kind are printed, but every one is
                    ' counted.
                    If dv <> kp.Value Then
                        cntBad += 1
                        If cntBad <= 5 Then sb.AppendLine("  ✗ 학년행사 " & kp.Key & " | 파일 " & kp.Value & "건 | DB " & dv & "건")
                    ElseIf dcol.ContainsKey(kp.Key) AndAlso dcol(kp.Key) <> fcol(kp.Key) Then
                        colBad += 1
                        If colBad <= 5 Then sb.AppendLine("  ✗ 학년행사 필드 " & kp.Key & " | 파일 [" & fcol(kp.Key) & "] | DB [" & dcol(kp.Key) & "]")
                    End If
                Next
                ' fcol always has each fcnt key because both are filled in the same loop pass.
                bad += (cntBad + colBad)
                sb.AppendLine("── 학년행사: 파일 " & fsum & "건 / DB " & dbE.Rows.Count & "건 · 키 불일치 " & cntBad & " · 필드(적용과목|영역|관련영역1) 불일치 " & colBad & " ──")
            Else
                sb.AppendLine("── 학년행사: 원본 없음(스킵) ──")
            End If
        Catch ex As Exception
            sb.AppendLine($"학년행사 대조 오류: {ex.Message}")
        End Try

        '── 기본시간표 · 고정시간(.ss7): 그리드 셀 ↔ 기본시간표/고정시간 DB (반 단위) ──
        Try
            ' Shared by all class folders. The date-style fixed-hours file lives in the grade
            ' folder and is checked against grade-wide rows, so each term is compared only once.
            Dim fixDateDone As New HashSet(Of String)   ' 날짜식 고정시간(반=0)은 학기마다 한 번만 대조
            For Each gf In GetClassFolders(hak)
                ' Item2 of each class-folder entry is used as the class number for the DB lookups.
                Dim danDir As String = gf.Item1 : Dim banNo As Integer = gf.Item2
                For Each han In New Integer() {1, 2}
                    Dim hakStr As String = han & "학기"
                    ' 기본시간표: 파일 셀 행 = 4 + 교시 인덱스, 열 = 3 + 요일 인덱스
                    Dim tsTable As String = Path.Combine(danDir, hakStr & "기본시간표.dat")
                    If File.Exists(tsTable) Then
                        Dim svT = LoadSpreadFile(tsTable)
                        ' DB 키: 요일(DayNames)|교시
                        Dim dbT = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get기본시간표(hak, banNo, hakStr, tyear)
                        Dim dm As New Dictionary(Of String, String)
                        ' DB rows are keyed by weekday and period. The DayNames entries must
                        ' produce the same weekday strings for the keys to meet.
                        For Each dr As DataRow In dbT.Rows : dm(CStr(dr("요일")) & "|" & CStr(dr("교시"))) = CStr(dr("과목명")).Trim() : Next
                        Dim files As Integer = 0, mism As Integer = 0
                        For li As Integer = 0 To 7             ' 교시 1..8
                            For di As Integer = 0 To 4         ' 월~금
                                ' Periods start at row 4 and weekdays at column 3. Wednesday
                                ' period 3 is li=2, di=2, which is cell (6, 5), and its key is
                                ' DayNames(2)|3.
                                Dim fv = SafeGet(svT, 4 + li, 3 + di).Trim()
                                ' Blank file cells are skipped, so a DB entry sitting under a
                                ' blank cell is never flagged.
                                If fv = "" Then Continue For
                                files += 1
                                Dim dv As String = If(dm.ContainsKey(DayNames(di) & "|" & (li + 1)), dm(DayNames(di) & "|" & (li + 1)), "")
                                If dv <> fv Then
                                    mism += 1
                                    If mism <= 5 Then sb.AppendLine("  ✗ 기본시간표 " & banNo & "반 " & hakStr & " " & DayNames(di) & "|" & (li + 1) & " | 파일 [" & fv & "] | DB [" & dv & "]")
                                End If
                            Next
                        Next
                        bad += mism
                        sb.AppendLine("── 기본시간표 " & banNo & "반 " & hakStr & ": 파일 " & files & "칸 / DB " & dbT.Rows.Count & "건 · 불일치 " & mism & " ──")
                    End If

                    ' 고정시간(.ss7): 날짜식(행마다 날짜·교시 범위) 또는 요일×교시 격자, 두 형식을 구분
                    Dim fixPath As String = Path.Combine(basePath, $"{hak}학년교육과정", "교육과정내용", hakStr & "고정시간.ss7")
                    If File.Exists(fixPath) Then
                        Dim svF = LoadSpreadFile(fixPath)
                        Dim fcals As Boolean = False
                        ' If column 1 of any of the first six rows matches the pattern yyyy.m.d,
                        ' the file is treated as date-style. Otherwise it is read as a weekday ×
                        ' period grid.
                        For rq As Integer = 0 To Math.Min(5, svF.RowCount - 1)
                            If System.Text.RegularExpressions.Regex.IsMatch(SafeGet(svF, rq, 1).Trim(), "^\d{4}\.\d{1,2}\.\d{1,2}$") Then fcals = True : Exit For
                        Next
                        ' HashSet.Add returns False for a term that was already added. Only the
                        ' first class folder runs the date-style comparison for that term.
                        If fcals AndAlso Not fixDateDone.Add(hakStr) Then
                            ' 학년 단위 대조는 이 학기에 이미 수행됨
                        ElseIf fcals Then
                            ' 날짜 행을 교시 범위(시작~끝)만큼 펼쳐 "날짜|교시" 키로. DB 교과고정시간 행(날짜,교시) ↔ 파일.
                            Dim filesP As Integer = 0
                            Dim pairs As New Dictionary(Of String, String())    ' 날짜|교시 → (과목|단원|차시)
                            For rF As Integer = 0 To svF.RowCount - 1
                                If Not System.Text.RegularExpressions.Regex.IsMatch(SafeGet(svF, rF, 1).Trim(), "^\d{4}\.\d{1,2}\.\d{1,2}$") Then Continue For
                                Dim fromPeriod As Integer = 0, toPeriod As Integer = 0
                                ' Columns 4 and 5 give the first and last period. A start below 1
                                ' skips the row. An end before the start becomes the start, and
                                ' periods above 8 are cut off. For example, 2~4 expands to three
                                ' keys.
                                Integer.TryParse(SafeGet(svF, rF, 4).Trim(), fromPeriod) : Integer.TryParse(SafeGet(svF, rF, 5).Trim(), toPeriod)
                                If fromPeriod < 1 Then Continue For
                                If toPeriod < fromPeriod Then toPeriod = fromPeriod
                                ' The subject comes from column 29 through FixedShortToFull. If
                                ' that gives an empty string, column 6 is used through
                                ' GetSubjectName.
                                Dim subj As String = FixedShortToFull(SafeGet(svF, rF, 29).Trim())
                                If subj = "" Then subj = GetSubjectName(SafeGet(svF, rF, 6).Trim())
                                Dim un = SafeGet(svF, rF, 22).Trim()
                                Dim cha = SafeGet(svF, rF, 27).Trim()
                                For qi As Integer = fromPeriod To Math.Min(toPeriod, 8)
                                    filesP += 1
                                    ' A later row with the same date|period replaces the earlier
                                    ' one, so filesP can be larger than pairs.Count.
                                    pairs(FormatDate(SafeGet(svF, rF, 1).Trim()) & "|" & qi) = New String() {subj, un, cha}
                                Next
                            Next
                            Dim dbFX As Integer = 0, mp As Integer = 0
                            Using connP As New SQLite.SQLiteConnection($"Data Source={DevExpress.WindowsMailClient.Win.Data.EasyEduDb.DbPath};Read Only=True")
                                connP.Open()
                                ' DB 교과고정시간(반=0) ↔ 파일 날짜식 키, 내용(과목|단원|차시) 대조
                                Using cmdP As New SQLite.SQLiteCommand("SELECT 날짜, 교시, 과목, 단원명, 차시 FROM 교과고정시간 WHERE 학년=@g AND 반=0 AND 학기=@h AND 연도=@y", connP)
                                    cmdP.Parameters.AddWithValue("@g", hak) : cmdP.Parameters.AddWithValue("@h", hakStr) : cmdP.Parameters.AddWithValue("@y", tyear)
                                    Using rd = cmdP.ExecuteReader()
                                        While rd.Read()
                                            dbFX += 1
                                            ' The DB date and period are joined in the same
                                            ' date|period form used for pairs, so the lookup
                                            ' succeeds only if FormatDate output matches the
                                            ' stored 날짜 text.
                                            Dim key As String = CStr(rd(0)) & "|" & CStr(rd(1))
                                            Dim fileRow As String() = Nothing
                                            If pairs.TryGetValue(key, fileRow) AndAlso (fileRow(0) <> CStr(rd(2)) OrElse fileRow(1) <> CStr(rd(3))) OrElse (Not fileRow Is Nothing AndAlso fileRow(2) <> CStr(rd(4))) Then
                                                mp += 1
                                                If mp <= 5 Then sb.AppendLine("  ✗ 고정 " & key & " | 파일 [" & String.Join("|", fileRow) & "] | DB [" & CStr(rd(2)) & "|" & CStr(rd(3)) & "|" & CStr(rd(4)) & "]")
                                            End If
                                        End While
                                    End Using
                                End Using
                            End Using
                            ' A difference between the number of distinct file keys and the number
                            ' of DB rows adds one mismatch. Differing field values are added
                            ' separately.
                            If pairs.Count <> dbFX Then bad += 1
                            bad += mp
                            sb.AppendLine("── 고정시간(날짜식) " & hakStr & ": 파일 " & filesP & "행(고유 " & pairs.Count & ") / DB 교과고정 " & dbFX & "건" & If(pairs.Count = dbFX, " ✓", " ✗") & " · 필드(과목|단원|차시) 불일치 " & mp & " ──")
                        Else
                            ' If a header row or column is detected, from 교시 in cell (0,0) or 월 in
                            ' cell (0,1), both offsets become 1. xOff shifts the row index and
                            ' yOff shifts the column index.
                            Dim xOff As Integer = 0, yOff = 0
                            If SafeGet(svF, 0, 0).Contains("교시") OrElse SafeGet(svF, 0, 1).Contains("월") Then xOff = 1 : yOff = 1
                            Dim dbF = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get고정시간(hak, banNo, hakStr, tyear)
                            Dim dmf As New Dictionary(Of String, String)
                            ' The grid is compared against the DB 과목코드, not the subject name.
                            For Each dr As DataRow In dbF.Rows : dmf(CStr(dr("요일")) & "|" & CStr(dr("교시"))) = CStr(dr("과목코드")).Trim() : Next
                            Dim filesF As Integer = 0, mf As Integer = 0
                            For qi As Integer = 1 To 8
                                For di As Integer = 0 To 4
                                    ' Period qi is on row qi-1+xOff and weekday di is in column
                                    ' di+yOff. With both offsets at 1, Monday period 1 is cell
                                    ' (1,1).
                                    Dim fv = SafeGet(svF, qi - 1 + xOff, di + yOff).Trim()
                                    If fv = "" Then Continue For
                                    filesF += 1
                                    Dim dv As String = If(dmf.ContainsKey(DayNames(di) & "|" & qi), dmf(DayNames(di) & "|" & qi), "")
                                    If dv <> fv Then
                                        mf += 1
                                        If mf <= 5 Then sb.AppendLine("  ✗ 고정시간 " & banNo & "반 " & hakStr & " " & DayNames(di) & "|" & qi & " | 파일 [" & fv & "] | DB [" & dv & "]")
                                    End If
                                Next
                            Next
                            bad += mf
                            sb.AppendLine("── 고정시간 " & banNo & "반 " & hakStr & ": 파일 " & filesF & "칸 / DB " & dbF.Rows.Count & "건 · 불일치 " & mf & " ──")
                        End If
                    End If
                Next
            Next
        Catch ex As Exception
            sb.AppendLine($"기본시간표/고정시간 대조 오류: {ex.Message}")
        End Try

        '── 교육과정(.ss7): 교육과정내용 디렉토리 과목 파일 ↔ DB (행 수, 차시, 관련영역1, 첫/끝 주제, 첫 단원) ──
        '   레이아웃별 열: P81 / C50 / LEGACY. 고정시간 파일은 제외.
        Try
            Dim curriDir As String = Path.Combine(basePath, $"{hak}학년교육과정", "교육과정내용")
            If Directory.Exists(curriDir) Then
                Dim totalF As Integer = 0, mismF As Integer = 0
                For Each salT As Integer In New Integer() {1, 2}
                    ' For hak=3 and term 1 the pattern is 31학기*.ss7. The file-name part after that
                    ' prefix becomes the subject, for example 31학기수학 → 수학.
                    For Each ssFile In Directory.GetFiles(curriDir, $"{hak}{salT}학기*.ss7")
                        Dim fnJ As String = Path.GetFileNameWithoutExtension(ssFile)
                        Dim vfJ As String = fnJ.Substring((hak & salT & "학기").Length)
                        ' Files with no subject part, and the fixed-hours file, are skipped.
                        If vfJ = "" OrElse vfJ = "고정시간" Then Continue For
                        ' A file is counted here, before loading, so one that loads as Nothing
                        ' still counts toward totalF.
                        totalF += 1
                        Dim svJ = LoadSpreadFile(ssFile)
                        If svJ Is Nothing Then Continue For
                        ' The detected layout decides which columns hold the unit, lesson number,
                        ' topic and related area.
                        Dim layJ As String = DetectCurriLayout(svJ)
                        Dim nF As Integer = 0, cUnitF As Integer = 0, cCurF As Integer = 0
                        Dim fileFirsta As String = "", fileLasta As String = "", fileFirstu As String = ""
                        For rF As Integer = 0 To svJ.RowCount - 1
                            ' For each row: sbubF is compared with 단원명, sspF with 차시, stopF with
                            ' 학습주제, and ssle with 관련영역1.
                            Dim sbubF As String = "", sspF As String = "", stopF As String = "", ssle As String = ""
                            If layJ = "P81" Then
                                Dim lu = SafeGet(svJ, rF, 22), lc = SafeGet(svJ, rF, 24), lz = SafeGet(svJ, rF, 27), lp = SafeGet(svJ, rF, 31), ly0 = SafeGet(svJ, rF, 41)
                                ' P81 rows are kept only when column 24, 27 or 31 has text. A row
                                ' whose column 22 contains 필요시 and whose columns 24 and 31 are
                                ' blank is also dropped.
                                If lc.Trim() = "" AndAlso lp.Trim() = "" AndAlso lz.Trim() = "" Then Continue For
                                If lu.Contains("필요시") AndAlso lc.Trim() = "" AndAlso lp.Trim() = "" Then Continue For
                                ' The unit name comes from column 24, falling back to column 22.
                                sbubF = If(lc <> "", lc, lu) : sspF = lz : stopF = lp : ssle = ly0
                            ElseIf layJ = "C50" Then
                                sbubF = SafeGet(svJ, rF, 1) : stopF = SafeGet(svJ, rF, 3) : sspF = SafeGet(svJ, rF, 4) : ssle = SafeGet(svJ, rF, 10)
                                If sbubF.Trim() = "" AndAlso stopF.Trim() = "" AndAlso sspF.Trim() = "" Then Continue For
                                ' Rows holding the 버튼 부호변경 text are left out.
                                If sbubF.Contains("버튼 부호변경") OrElse stopF.Contains("버튼 부호변경") Then Continue For
                            Else ' LEGACY
                                Dim lc0 = SafeGet(svJ, rF, 0), lsp0 = SafeGet(svJ, rF, 1), lsp1 = SafeGet(svJ, rF, 2), lsp2 = SafeGet(svJ, rF, 3), lsp3 = SafeGet(svJ, rF, 4), ls0r = SafeGet(svJ, rF, 5), ly0 = SafeGet(svJ, rF, 7)
                                If lc0.Trim() = "" AndAlso lsp0.Trim() = "" AndAlso lsp2.Trim() = "" AndAlso ls0r.Trim() = "" AndAlso ly0.Trim() = "" Then Continue For
                                ' LEGACY takes the unit from column 5, then 3, then 1, the lesson
                                ' number from column 4 or 2, and the topic from column 7. It has
                                ' no related-area column, so cCurF stays 0.
                                sbubF = If(ls0r <> "", ls0r, If(lsp2 <> "", lsp2, lsp0)) : sspF = If(lsp3 <> "", lsp3, lsp1) : stopF = ly0 : ssle = ""
                            End If
                            nF += 1
                            If sspF.Trim() <> "" Then cUnitF += 1
                            If ssle.Trim() <> "" Then cCurF += 1
                            ' Only the first and last non-blank topics and the first non-blank
                            ' unit are kept for comparison.
                            If fileFirsta = "" AndAlso stopF.Trim() <> "" Then fileFirsta = stopF.Trim()
                            If stopF.Trim() <> "" Then fileLasta = stopF.Trim()
                            If fileFirstu = "" AndAlso sbubF.Trim() <> "" Then fileFirstu = sbubF.Trim()
                        Next
                        ' 파일명의 "융" 과목은 DB에서 "학"으로 저장
                        Dim vfDB As String = If(vfJ = "융", "학", vfJ)
                        ' The DB table is fetched with the mapped subject name, so a 융 file is
                        ' compared with the rows stored under 학.
                        Dim dbCur As DataTable = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교육과정(hak, salT & "학기", vfDB, tyear)
                        Dim cNF As Integer = dbCur.Rows.Count
                        Dim cUnitDB As Integer = 0, cCurDB As Integer = 0
                        Dim dbFirsta As String = "", dbLasta As String = "", dbFirstu As String = ""
                        For Each rD As DataRow In dbCur.Rows
                            ' The DB side is counted the same way as the file: non-blank 차시 and
                            ' 관련영역1, first and last 학습주제, and first 단원명.
                            If CStr(rD("차시")).Trim() <> "" Then cUnitDB += 1
                            If CStr(rD("관련영역1")).Trim() <> "" Then cCurDB += 1
                            Dim txD As String = CStr(rD("학습주제")).Trim()
                            If dbFirsta = "" AndAlso txD <> "" Then dbFirsta = txD
                            If txD <> "" Then dbLasta = txD
                            If dbFirstu = "" AndAlso CStr(rD("단원명")).Trim() <> "" Then dbFirstu = CStr(rD("단원명")).Trim()
                        Next
                        ' 교육과정2(JSON) 길이: 없거나 짧으면 LEGACY가 아닌 파일은 불일치로 본다
                        Dim cur2Len As Integer = 0
                        ' Any failure while reading 교육과정2 is swallowed and treated as length 0.
                        Try
                            Dim cur2 As String = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get교육과정2(hak, salT & "학기", vfDB, tyear)
                            cur2Len = If(cur2 Is Nothing, 0, cur2.Length)
                        Catch
                        End Try
                        ' A non-LEGACY file that has rows but whose 교육과정2 JSON is 10 characters or
                        ' shorter counts as a mismatch.
                        Dim curDiff As Boolean = (nF > 0 AndAlso layJ <> "LEGACY" AndAlso cur2Len <= 10)
                        ' Any single difference marks the whole subject file as one mismatch. The
                        ' report line then lists which first/last/unit/JSON checks differed.
                        If nF <> cNF OrElse
                           cUnitF <> cUnitDB OrElse
                           cCurF <> cCurDB OrElse fileFirsta <> dbFirsta OrElse fileLasta <> dbLasta OrElse
                           fileFirstu <> dbFirstu OrElse
                           curDiff Then
                            mismF += 1
                            bad += 1 : sb.AppendLine("  ✗ 교육과정 " & salT & "학기 " & vfJ & "[" & layJ & "] | 파일 " & nF & "행/차시" & cUnitF & "/관영" & cCurF & " | DB " & cNF & "행/차시" & cUnitDB & "/관영" & cCurDB & If(fileFirsta <> dbFirsta, " | 첫주제 다름", "") & If(fileLasta <> dbLasta, " | 끝주제 다름", "") & If(fileFirstu <> dbFirstu, " | 첫단원 다름", "") & If(curDiff, " | 교육과정2(JSON) 없음", ""))
                        End If
                    Next
                Next
                sb.AppendLine("── 교육과정(.ss7): " & totalF & "과목파일 대조 · 불일치 " & mismF & " ──")
            Else
                sb.AppendLine("── 교육과정: 폴더 없음(스킵) ──")
            End If
        Catch ex As Exception
            sb.AppendLine($"교육과정 대조 오류: {ex.Message}")
        End Try

        ' The final line gives the total number of mismatches from all sections.
        sb.AppendLine($"═══ 결과: 불일치 {bad}건 ═══")
        Return sb.ToString()
    End Function

End Class
End Namespace
