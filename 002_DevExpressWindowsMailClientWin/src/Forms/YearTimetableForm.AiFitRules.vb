' Supports AI fitting of subject hours on a year timetable sheet, and diagnoses it. Small helpers
' give the week label, the semester and the last data row of a sheet. Two report routines write
' their findings to a log file. Cached settings properties hold the minimum period count and the
' day-lock switch. Run helpers find and break three consecutive periods of the same subject.
' Planned edits sit in a work dictionary keyed "row,col", and the helpers read it before the
' sheet, so they judge the planned timetable rather than the one on screen. Data rows start at row
' 2, and each day has ten period columns starting at its dayCols entry.
Imports FarPoint.Win.Spread
Imports System.IO
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' v3.52: 데이길이맞춤 실제 동작 스위치 토글. DB(EasyEduDB) 설정 AiFitDayLock(기본 1=켬).
    '   토글=디비 영속(AiFitDayLock, 1/0). EASYEDU_DAYLOCK 정책면 그게 이긴다.

    Private Function AiFitWeekLabel(s As SheetView, r As Integer) As String
        ' Column 0 holds the week label. When it is blank, the label becomes a 1-based count from
        ' the first data row, so row 2 gives "1" and row 5 gives "4".
        Dim label As String = SafeGetText(s, r, 0).Trim()
        If label <> "" Then
            Return label
        Else
            Return (r - 2 + 1).ToString()
        End If
    End Function

    Private Function AiFitRowSem(s As SheetView, r As Integer) As Integer
        ' GetRowSemester decides by the separator row. Any result other than 1 or 2 falls back to
        ' RowIs1학기, so this function returns only 1 or 2.
        Dim sem As Integer = GetRowSemester(s, r, FindSem2SeparatorRow(s))
        If sem = 1 OrElse sem = 2 Then
            Return sem
        Else
            Return If(RowIs1학기(s, r), 1, 2)
        End If
    End Function

    Private Function AiFitLastDataRow(s As SheetView) As Integer
        ' Scans upward from the bottom and stops at the first row whose column 1 or 2 has text. If
        ' no row qualifies, row 2 is returned, so callers get a usable bound even on an empty
        ' sheet.
        For row As Integer = s.RowCount - 1 To 2 Step -1
            If SafeGetText(s, row, 1) <> "" OrElse SafeGetText(s, row, 2) <> "" Then Return row
        Next
        Return 2
    End Function

    ' 진단 유틸: 현재 시간표의 "시수 불일치" 원인을 즉석 실측해 로그 파일로 떨군다.
    ' 같은 셀, 같은 과목 — 세는 경로만 다르게 해서 셈어 본다.
    '   ① ANSWER KEY(날것): 거르개·태그 아무것도 없이 "칸 = 과목 1시수"로 셈. (이론상 정답)
    '   ② 시수창 경로: 지금 창이 실제로 보여 주는 숫자. (CalcSubjectHoursBySemester)
    '   ③ AI 경로: AI 시수맞춤이 보는 숫자. (AiFitCalcSemAssigned)
    ' 세 숫자를 나란히 찍으면 어디서 갈라지는지 답이 드러난다.
    Public Sub RunSisuMismatchDump(logPath As String)
        Dim report As New StringBuilder()
        Try
            report.AppendLine("=== 시수 불일치 실측 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & thak & "학년 " & tban & "반 " & AppSettings.gYear & "  (보기: " & hakki & ") ===")
            Dim sheet As SheetView = Spread.ActiveSheet
            If sheet Is Nothing Then
                report.AppendLine("시트 없음")
                ' Exit Try skips the rest of the block, but the file write below still runs, so a
                ' missing sheet still yields a short report.
                Exit Try
            End If
            Dim sepRow As Integer = FindSem2SeparatorRow(sheet)
            Dim lastRow As Integer = AiFitLastDataRow(sheet)
            report.AppendLine(String.Format("구분선 행 = {0} · 마지막 자료 행 = {1} · RowCount = {2}", sepRow, lastRow, sheet.RowCount))
            report.AppendLine("")
            ' raw1 and raw2 are the unfiltered counts: each non-empty cell of at most four
            ' characters adds one to its text, with no tag, visibility or subject-list filter.
            Dim raw1 As New Dictionary(Of String, Integer)()
            Dim raw2 As New Dictionary(Of String, Integer)()
            Dim taggedCells As New List(Of String)()
            Dim hiddenCells As New List(Of String)()
            Dim semMismatch As New List(Of String)()
            Dim tongCells As New List(Of String)()
            ' Set of recognized subjects, used so that only real subject texts are listed among
            ' tagged or hidden cells.
            Dim known As New HashSet(Of String)(validSubjects)
            For row As Integer = 2 To sheet.RowCount - 1
                Dim rowTag As String = If(sheet.Cells(row, 0).Tag, "").ToString()
                ' Rows tagged as the separator or as a summary in column 0 are skipped entirely
                ' and contribute nothing to any list.
                If rowTag = "sem2_separator" OrElse rowTag = "summary" Then
                    Continue For
                End If
                Dim sem As Integer = GetRowSemester(sheet, row, sepRow)
                ' The two semester rules, separator-based and AI-side, are compared per row, and
                ' each disagreement is recorded with row number and name.
                Dim aiSem As Integer = If(RowIs1학기(sheet, row), 1, 2)
                Dim visible As Boolean = sheet.Rows(row).Visible
                Dim rowName As String = SafeGetText(sheet, row, 2).Trim()
                If Not (sem = aiSem) Then semMismatch.Add(String.Format("행{0}({1}) 시수창={2} AI={3}", row, rowName, sem, aiSem))
                ' The loop ends early when the sheet has fewer columns than the scan range.
                For col As Integer = 8 To 67
                    If Not (col < sheet.ColumnCount) Then
                        Exit For
                    End If
                    Dim cellText As String = SafeGetText(sheet, row, col).Trim()
                    ' Texts longer than four characters are not treated as subject entries and are
                    ' skipped.
                    If cellText = "" OrElse cellText.Length > 4 Then Continue For
                    Dim cellTag As String = If(sheet.Cells(row, col).Tag, "").ToString()
                    ' Only sem = 2 goes to raw2; every other semester value, including unexpected
                    ' ones, is counted under raw1.
                    Dim counts As Dictionary(Of String, Integer) = If(sem = 2, raw2, raw1)
                    If counts.ContainsKey(cellText) Then
                        counts(cellText) += 1
                    Else
                        counts(cellText) = 1
                    End If
                    Dim desc As String = String.Format("행{0}({1}) {2} '{3}' 태그={4}", row, rowName, SisuColName(col), cellText, If(cellTag = "", "-", cellTag))
                    ' A tagged cell is listed only if its text is a known subject, because those
                    ' are the cells the window path drops while the AI path still counts them.
                    If cellTag = "holiday" OrElse cellTag = "eventday" OrElse cellTag = "vacation" OrElse cellTag = "summary" OrElse cellTag = "sem2_separator" Then
                        If known.Contains(cellText) Then taggedCells.Add(desc & "  ← 시수창은 뺌 / AI는 셈")
                    End If
                    ' Hidden rows are the opposite case: the AI path drops them and the window
                    ' path counts them, so their subject cells are listed.
                    If Not visible AndAlso known.Contains(cellText) Then hiddenCells.Add(desc & "  ← AI는 뺌 / 시수창은 셈")
                    If cellText = "통" OrElse cellText = "통합" Then tongCells.Add(desc & String.Format(" 학기={0}", sem))
                Next
            Next
            ' Prints sorted key=value pairs with their sum. For {"국":3,"수":2} it prints "(합 5) :
            ' 국=3 수=2". A Nothing dictionary prints the none marker instead of failing.
            Dim appendSection = Sub(title As String, section As Dictionary(Of String, Integer))
                                    If section Is Nothing Then
                                        report.AppendLine(title & " : (없음)")
                                        Return
                                    End If
                                    Dim sectionText As New StringBuilder()
                                    Dim sectionTotal As Integer = 0
                                    For Each entry As KeyValuePair(Of String, Integer) In section.OrderBy(Function(x) x.Key)
                                        sectionText.Append(String.Format("{0}={1} ", entry.Key, entry.Value))
                                        sectionTotal += entry.Value
                                    Next
                                    report.AppendLine(String.Format("{0} (합 {1}) : {2}", title, sectionTotal, sectionText.ToString().TrimEnd()))
                                End Sub
            report.AppendLine("── ① 날것(거르개 없음, 학기=구분선 기준) ──")
            appendSection("1학기", raw1)
            appendSection("2학기", raw2)
            report.AppendLine("")
            Dim win1 As Dictionary(Of String, Integer) = Nothing
            Dim win2 As Dictionary(Of String, Integer) = Nothing
            ' Both dictionaries are ByRef outputs of the window's own counting routine, so this
            ' section shows exactly what the hours window computes.
            CalcSubjectHoursBySemester(win1, win2)
            report.AppendLine("── ② 시수창 경로 CalcSubjectHoursBySemester (태그 칸 뺌 · 숨은 행 셈 · '통' 셈) ──")
            appendSection("1학기", win1)
            appendSection("2학기", win2)
            report.AppendLine("")
            ' Same sheet, last data row and subject set for both semesters, so the only difference
            ' from section ② is the counting rule.
            Dim ai1 As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(sheet, 1, lastRow, known)
            Dim ai2 As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(sheet, 2, lastRow, known)
            report.AppendLine("── ③ AI 경로 AiFitCalcSemAssigned (태그 칸도 셈 · 숨은 행 뺌 · 약자표에 있는 것만) ──")
            appendSection("1학기", ai1)
            appendSection("2학기", ai2)
            report.AppendLine("")
            For semNo As Integer = 1 To 2
                ' Prints each semester's standard hours and whether the keys 통 and 학 exist. A
                ' missing 통 key is why 통 cells have no column on the AI side.
                Dim kijun As Dictionary(Of String, Integer) = AiFitSemKijunShort(semNo)
                Dim kijunText As New StringBuilder()
                Dim total As Integer = 0
                For Each kv As KeyValuePair(Of String, Integer) In kijun
                    kijunText.Append(String.Format("{0}={1} ", kv.Key, kv.Value))
                    total += kv.Value
                Next
                report.AppendLine(String.Format("기준시수 {0}학기 (합 {1}) : {2}", semNo, total, kijunText.ToString().TrimEnd()))
                report.AppendLine(String.Format("   → '통' 키 있음? {0}   '학' 키 있음? {1}", kijun.ContainsKey("통"), kijun.ContainsKey("학")))
            Next
            report.AppendLine("")
            report.AppendLine("── ②시수창 − ③AI (0이 아니면 어긋난 것) ──")
            For semNo As Integer = 1 To 2
                Dim winCounts As Dictionary(Of String, Integer) = If(semNo = 1, win1, win2)
                Dim aiCounts As Dictionary(Of String, Integer) = If(semNo = 1, ai1, ai2)
                ' The union of keys lets a subject present on one side only appear with 0 on the
                ' other. For example, window 국=5 and AI 국=4 prints "국:+1", and AI-only 체=2 prints
                ' "체:-2".
                Dim keys As List(Of String) = winCounts.Keys.Union(aiCounts.Keys).OrderBy(Function(k) k).ToList()
                Dim diffText As New StringBuilder()
                For Each key As String In keys
                    Dim diff As Integer = If(winCounts.ContainsKey(key), winCounts(key), 0) - If(aiCounts.ContainsKey(key), aiCounts(key), 0)
                    If diff <> 0 Then diffText.Append(String.Format("{0}:{1} ", key, If(diff > 0, "+" & diff, diff.ToString())))
                Next
                report.AppendLine(String.Format("{0}학기 : {1}", semNo, If(diffText.Length = 0, "(모두 같음)", diffText.ToString().TrimEnd())))
            Next
            report.AppendLine("")
            report.AppendLine(String.Format("── '통' 으로 남은 칸 {0}개 ──", tongCells.Count))
            For Each line As String In tongCells
                report.AppendLine("  " & line)
            Next
            report.AppendLine("   시수창: 통합 열에 셈 / AI: 기준에 '통'이 없어 열 자체가 빠짐 / 주별 시수 열(UpdateWeeklyHours): 통째로 건너뜀")
            report.AppendLine("")
            report.AppendLine(String.Format("── 태그(휴일·행사일·방학) 칸인데 과목 글자가 남은 칸 {0}개 ──", taggedCells.Count))
            For Each line As String In taggedCells
                report.AppendLine("  " & line)
            Next
            report.AppendLine("")
            report.AppendLine(String.Format("── 숨은 행의 과목 칸 {0}개 ──", hiddenCells.Count))
            ' The header shows the full count, but at most the first 40 hidden cells are printed,
            ' to keep the log short.
            For idx As Integer = 0 To Math.Min(hiddenCells.Count, 40) - 1
                report.AppendLine("  " & hiddenCells(idx))
            Next
            report.AppendLine("")
            report.AppendLine(String.Format("── 학기 판정이 엇갈린 행 {0}개 ──", semMismatch.Count))
            For Each line As String In semMismatch
                report.AppendLine("  " & line)
            Next
        Catch ex As Exception
            ' The exception is written into the report instead of thrown, so whatever was gathered
            ' before it still reaches the log.
            report.AppendLine(ex.ToString())
        End Try
        Try
            ' Write failures are swallowed; this method never throws to its caller.
            File.WriteAllText(logPath, report.ToString(), Encoding.UTF8)
        Catch ex As Exception
        End Try
    End Sub

    Private Function SisuColName(c As Integer) As String
        ' Each dayCols entry starts ten period columns. If dayCols(1)=18, column 20 maps to
        ' Tuesday, period 3. Columns outside every day block print as "c" plus the number.
        Dim names As String() = New String() {"월", "화", "수", "목", "금", "토"}
        For d As Integer = 0 To dayCols.Length - 1
            If c >= dayCols(d) AndAlso c < dayCols(d) + 10 Then Return names(d) & (c - dayCols(d) + 1) & "교시"
        Next
        Return "c" & c
    End Function

    Public Sub RunSisuFitVerify(logPath As String)
        Dim report As New StringBuilder()
        Try
            report.AppendLine("=== 시수맞춤 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  " & thak & "학년 " & tban & "반 " & AppSettings.gYear & " ===")
            Dim kijun As Dictionary(Of String, Integer) = Nothing
            Dim current As Dictionary(Of String, Integer) = Nothing
            Dim fitted As Dictionary(Of String, Integer) = Nothing
            Dim unresolved As List(Of String) = Nothing
            Dim slots As List(Of Integer()) = Nothing
            Dim work As Dictionary(Of String, String) = Nothing
            ' BuildAiFitPlan fills all six ByRef outputs; the move notes are then counted to split
            ' shortening moves from levelling moves.
            Dim moves As List(Of AiFitMove) = BuildAiFitPlan(kijun, current, fitted, unresolved, slots, work)
            Dim shortCount As Integer = moves.Where(Function(m) m.Note = "★단축").Count()
            Dim levelCount As Integer = moves.Where(Function(m) m.Note = "★평준화").Count()
            report.AppendLine(String.Format("변경 계획 {0}칸 (그중 ★단축 {1} · ★평준화 {2})", moves.Count, shortCount, levelCount))
            report.AppendLine("")
            report.AppendLine("과목      기준   현재   맞춤후   차이")
            Dim mismatched As Integer = 0
            ' Only subjects in the standard table are checked. diff = fitted − standard, so
            ' standard 34 with fitted 33 prints −1 and turns the result to FAIL.
            For Each entry As KeyValuePair(Of String, Integer) In kijun.OrderBy(Function(x) x.Key)
                Dim cur As Integer = If(current.ContainsKey(entry.Key), current(entry.Key), 0)
                Dim after As Integer = If(fitted.ContainsKey(entry.Key), fitted(entry.Key), 0)
                Dim diff As Integer = after - entry.Value
                If diff <> 0 Then mismatched += 1
                report.AppendLine(String.Format("{0,-8}{1,6}{2,7}{3,8}{4,7}", entry.Key, entry.Value, cur, after, diff))
            Next
            report.AppendLine("")
            report.AppendLine(If(mismatched = 0, "[PASS] 총량 불변 — 전 과목 맞춤 후 = 기준", String.Format("[FAIL] {0}과목이 기준과 어긋난다", mismatched)))
            If unresolved IsNot Nothing AndAlso unresolved.Count > 0 Then
                report.AppendLine("")
                report.AppendLine("못 푼 것:")
                For Each item As String In unresolved
                    report.AppendLine("  · " & item)
                Next
            End If
        Catch ex As Exception
            report.AppendLine("오류: " & ex.ToString())
        End Try
        Try
            File.WriteAllText(logPath, report.ToString(), Encoding.UTF8)
        Catch ex As Exception
        End Try
        ' The report is also echoed to the console, so a command-line run shows it without opening
        ' the log.
        Console.WriteLine(report.ToString())
    End Sub

    ''' <summary>
    ''' Loaded once and cached; 0 means not yet loaded. Default 3, then the DB setting, then
    ''' EASYEDU_AIFITMIN overrides. A failed TryParse leaves 0, so unparsable input ends at 3.
    ''' Anything outside 2..7 also resets to 3: DB "5" with env "9" gives 3.
    ''' </summary>
    Private ReadOnly Property AiFitMinPeriods As Integer
        Get
            If _aiFitMinPeriods = 0 Then
                Dim v As Integer = 3
                Try
                    Integer.TryParse(EasyEduDb.GetSetting("AiFitMinPeriods", (3).ToString()), v)
                Catch ex As Exception
                End Try
                Try
                    Dim env As String = If(Environment.GetEnvironmentVariable("EASYEDU_AIFITMIN"), "").Trim()
                    If env <> "" Then Integer.TryParse(env, v)
                Catch ex As Exception
                End Try
                If v < 2 OrElse v > 7 Then v = 3
                _aiFitMinPeriods = v
            End If
            Return _aiFitMinPeriods
        End Get
    End Property

    ''' <summary>
    ''' A negative cache means not yet loaded. A non-empty EASYEDU_DAYLOCK replaces the DB value.
    ''' Only the exact text "0" turns the lock off; any other value, including "yes", leaves it on.
    ''' </summary>
    Friend ReadOnly Property AiFitDayLockOn As Boolean
        Get
            If _aiFitDayLock < 0 Then
                Dim setting As String = "1"
                Try
                    setting = EasyEduDb.GetSetting("AiFitDayLock", "1")
                Catch ex As Exception
                End Try
                Try
                    Dim env As String = If(Environment.GetEnvironmentVariable("EASYEDU_DAYLOCK"), "").Trim()
                    If env <> "" Then setting = env
                Catch ex As Exception
                End Try
                _aiFitDayLock = If(setting = "0", 0, 1)
            End If
            Return _aiFitDayLock = 1
        End Get
    End Property

    ''' <summary>
    ''' Sets the cache first, so the switch takes effect for this session even if saving to the DB
    ''' fails. Afterwards the getter returns this cached value without rereading the environment
    ''' variable.
    ''' </summary>
    Private Sub SetAiFitDayLock(on_ As Boolean)
        _aiFitDayLock = If(on_, 1, 0)
        Try
            EasyEduDb.SetSetting("AiFitDayLock", If(on_, "1", "0"))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' For each of the five weekdays, uses the cached agreement value. If that is missing or not
    ''' positive, it uses the grade default for thak. A value still unparsable or not positive
    ''' becomes 0.
    ''' </summary>
    Private Function AiFitBaseDay() As Integer()
        Dim result As Integer() = New Integer(4) {}
        For c As Integer = 0 To 4
            Dim d As Integer = 0
            Try
                Integer.TryParse(GradeAgreement.캐시값(GradeAgreement.교시키(c)), d)
            Catch ex As Exception
            End Try
            If Not (d > 0) Then
                Try
                    Integer.TryParse(GradeAgreement.기본값(GradeAgreement.교시키(c), thak), d)
                Catch ex As Exception
                End Try
            End If
            result(c) = If(d > 0, d, 0)
        Next
        Return result
    End Function

    Private Function AiFitBaseDayText() As String
        Dim baseDays As Integer() = AiFitBaseDay()
        ' Joins each day name with its base period count, space-separated, for display.
        Return String.Join(" ", Enumerable.Range(0, 5).Select(Function(i) AiFitDayNames(i) & baseDays(i)))
    End Function

    ''' <summary>
    ''' Out-of-range input is clamped here, so 9 becomes 7 and 1 becomes 2. The getter instead
    ''' resets bad stored values to 3.
    ''' </summary>
    Private Sub SetAiFitMinPeriods(v As Integer)
        If v < 2 Then v = 2
        If v > 7 Then v = 7
        _aiFitMinPeriods = v
        Try
            EasyEduDb.SetSetting("AiFitMinPeriods", v.ToString())
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The weekly cap is the week's school days plus two. A zero or negative day count is treated
    ''' as 5, giving a cap of 7.
    ''' </summary>
    Private Function AiFitWeekFillCap(s As SheetView, r As Integer) As Integer
        Dim days As Integer = CurveSchoolDays(s, r)
        If Not (days > 0) Then days = 5
        Return days + 2
    End Function

    ''' <summary>
    ''' Returns "" when the column is out of range or hidden. Otherwise a pending work value wins
    ''' over the sheet text, and a non-empty result goes through AiFitKey, so run checks compare
    ''' subjects in the same key form.
    ''' </summary>
    Private Function AiFitSubjAt(s As SheetView, work As Dictionary(Of String, String), row As Integer, baseCol As Integer, p As Integer) As String
        Dim col As Integer = baseCol + p
        If col < 0 OrElse Not (col < s.ColumnCount) Then
            Return ""
        ElseIf Not s.Columns(col).Visible Then
            Return ""
        Else
            Dim key As String = row & "," & col
            Dim value As String = If(work.ContainsKey(key), work(key), SafeGetText(s, row, col).Trim())
            If value = "" Then
                Return ""
            Else
                Return AiFitKey(value)
            End If
        End If
    End Function

    ''' <summary>
    ''' Treats periodIdx as already holding subj and counts equal neighbours both ways within the
    ''' day's ten periods. If periods 2 and 3 (0-based) hold 국 and the candidate is period 4, the
    ''' run is 3 and the result is True.
    ''' </summary>
    Private Function AiFitWouldRun3(s As SheetView, work As Dictionary(Of String, String), row As Integer, dayIdx As Integer, periodIdx As Integer, subj As String) As Boolean
        If subj = "" Then
            Return False
        Else
            Dim baseCol As Integer = dayCols(dayIdx)
            Dim run As Integer = 1
            Dim p As Integer = periodIdx - 1
            Do While p >= 0 AndAlso AiFitSubjAt(s, work, row, baseCol, p) = subj
                run += 1
                p -= 1
            Loop
            p = periodIdx + 1
            Do While p < 10 AndAlso AiFitSubjAt(s, work, row, baseCol, p) = subj
                run += 1
                p += 1
            Loop
            Return run >= 3
        End If
    End Function

    ''' <summary>
    ''' Walks back through the ascending row list and returns the fill count for day d from the
    ''' nearest earlier week that has any. It returns -1 when the list is Nothing, the row is absent
    ''' or first, or no earlier week has a fill.
    ''' </summary>
    Private Function AiFitPrevWeekDayFill(s As SheetView, work As Dictionary(Of String, String), rowsAsc As List(Of Integer), row As Integer, d As Integer) As Integer
        If rowsAsc Is Nothing Then
            Return -1
        Else
            Dim idx As Integer = rowsAsc.IndexOf(row)
            If Not (idx > 0) Then
                Return -1
            Else
                For i As Integer = idx - 1 To 0 Step -1
                    Dim filled As Integer = AiFitDayFilledCount(s, work, rowsAsc(i), d)
                    If filled > 0 Then Return filled
                Next
                Return -1
            End If
        End If
    End Function

    ''' <summary>
    ''' A slot array is read as row, column and day index. True only for an empty planned slot on
    ''' this row and day that AiFitCanFillContiguous accepts.
    ''' </summary>
    Private Function AiFitDayHasFreeFill(s As SheetView, slots As List(Of Integer()), work As Dictionary(Of String, String), row As Integer, d As Integer) As Boolean
        For Each slot As Integer() In slots
            If slot(0) <> row OrElse Not (slot(2) = d) Then Continue For
            If work(slot(0) & "," & slot(1)) <> "" Then
                Continue For
            End If
            If AiFitCanFillContiguous(s, work, slot) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' The run resets on a different subject and drops to 0 on a blank, so hidden or empty periods
    ''' break a run. For 국,국,국 the third period makes run 3 and returns True.
    ''' </summary>
    Private Function AiFitDayHasRun3(s As SheetView, work As Dictionary(Of String, String), r As Integer, d As Integer) As Boolean
        Dim baseCol As Integer = dayCols(d)
        Dim prev As String = ""
        Dim run As Integer = 0
        For p As Integer = 0 To 9
            Dim subj As String = AiFitSubjAt(s, work, r, baseCol, p)
            If subj <> "" AndAlso subj = prev Then
                run += 1
                If Not (run < 3) Then Return True
            Else
                prev = subj
                run = If(subj = "", 0, 1)
            End If
        Next
        Return False
    End Function

    Private Sub AiFitBreakRuns(s As SheetView, slots As List(Of Integer()), work As Dictionary(Of String, String), moves As List(Of AiFitMove), unresolved As List(Of String))
        ' A SortedSet keeps each week row once and visits rows in ascending order.
        Dim rows As New SortedSet(Of Integer)()
        For Each slot As Integer() In slots
            rows.Add(slot(0))
        Next
        Dim swaps As Integer = 0
        Dim failed As New List(Of String)()
        For Each row2 As Integer In rows
            Dim rowSlots As List(Of Integer()) = slots.Where(Function(x) x(0) = row2).ToList()
            For d As Integer = 0 To 4
                Dim tries As Integer = 0
                ' At most ten swap attempts per day. The loop stops when a swap fails, because
                ' retrying with the same data would repeat the same failure.
                Do While tries < 10 AndAlso AiFitDayHasRun3(s, work, row2, d)
                    tries += 1
                    If Not AiFitTrySwapBreak(s, rowSlots, work, moves, row2, d) Then
                        Exit Do
                    End If
                    swaps += 1
                Loop
                ' Rechecked after the loop, because it can end through the try limit or a failed
                ' swap with the run still present.
                If AiFitDayHasRun3(s, work, row2, d) Then failed.Add(String.Format("{0}주 {1}", AiFitWeekLabel(s, row2), AiFitDayNames(d)))
            Next
        Next
        ' All failures are counted, but only the first six places are named, with an ellipsis when
        ' there are more.
        If failed.Count > 0 Then unresolved.Add(String.Format("같은 과목 연속 3교시를 못 푼 자리 {0}곳 ", failed.Count) & String.Format("({0}{1}) — 그 자리가 보호 칸이거나 바꿔 놓을 다른 과목이 없습니다", String.Join(", ", failed.Take(6)), If(failed.Count > 6, " …", "")))
    End Sub

End Class
End Namespace
