Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Dialogs
Imports DevExpress.WindowsMailClient.Win.Helpers
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

        '전담 관리된 칸 → 저장 전 원본 값 보존

#Region "전담 오버레이 자가검증 (EASYEDU_JEONDAMTEST=1 로 자동 실행)"

    ' 전담 선생님 데이터를 '가상으로' 심어 → 격자에 오버레이 → 저장/재로드 후
    ' 전담 칸이 유지되는지 검증하고 결과를 로그 파일로 남긴다.
    ' Finally 에서 시드를 반드시 지워준다(원상복구).
    Public Sub RunJeondamOverlaySelfTest(logPath As String)
        ' The report is built in memory and written to logPath at the end, even when a step below
        ' throws, so a failed run still leaves a log.
        Dim sb As New System.Text.StringBuilder()
        ' This is set before the reload below and is not reset anywhere in this method, so it
        ' stays set after the self-test returns.
        suppressConflictDialog = True
        ' This is the teacher name the seeded specialist record is saved under and later deleted
        ' by in the Finally block.
        Dim test반 = "검증전담자가검증"

        Try
            sb.AppendLine("=== 전담 오버레이 자가검증 ===")
            sb.AppendLine($"학반={thak}-{tban} 연도={AppSettings.gYear}")

            ' 1) baseline JSON (전담 없음)
            Dim base As String = GridToJson()
            ' base is taken before any cell is touched and is compared with final at the end to
            ' see whether the save and reload cycle changed the grid.
            sb.AppendLine("baseline JSON 길이=" & base.Length)

            Dim sheet = Spread.ActiveSheet
            ' This maps a "row,col" key to the original trimmed text, so each seeded cell can be
            ' put back after the snapshot.
            Dim applied As New Dictionary(Of String, String)

            Dim i As Integer, j As Integer
            ' Rows 0 and 1 are skipped. Columns run from 8 through 97, clipped to the sheet width,
            ' so a 60-column sheet stops at 59.
            For i = 2 To sheet.RowCount - 1
                For j = 8 To Math.Min(97, sheet.ColumnCount - 1)
                    Dim cur As String = SafeGetText(sheet, i, j).Trim()
                    If cur = "" Then Continue For
                    Dim t = sheet.Cells(i, j).Tag
                    If t IsNot Nothing Then
                        Dim ts = t.ToString
                        ' Holiday, event, vacation, fixed, summary and separator cells are left
                        ' alone, so only ordinary subject cells are seeded.
                        If ts = "holiday" OrElse ts = "eventday" OrElse ts = "vacation" OrElse ts = "event" OrElse ts = "fixed" OrElse
                           ts = "summary" OrElse ts = "sem2_separator" Then Continue For
                    End If
                    applied(i & "," & j) = cur
                    ' Each seeded value gets the class suffix. For example, "국" with thak 3 and
                    ' tban 2 becomes "국3-2", so seeded text differs from the homeroom value.
                    sheet.Cells(i, j).Value = cur & thak & "-" & tban
                Next
            Next

            ' This snapshot holds the suffixed values and becomes the seeded specialist blob.
            Dim after As String = GridToJson()

            ' The originals are restored before saving, so only the specialist record carries the
            ' suffixed text.
            For Each kv In applied
                Dim parts = kv.Key.Split(","c)
                sheet.Cells(CInt(parts(0)), CInt(parts(1))).Value = kv.Value
            Next

            ' The record is stored as an annual entry for the current year. The reload runs the
            ' normal load path, which the counts below measure.
            EasyEduDb.SaveJeondamTeacher(test반, "연간", AppSettings.gYear, after)
            LoadData(Nothing)

            Dim sheet2 = Spread.ActiveSheet
            Dim teachCells As Integer = 0
            For i = 2 To sheet2.RowCount - 1
                For j = 8 To Math.Min(97, sheet2.ColumnCount - 1)
                    Dim t = sheet2.Cells(i, j).Tag
                    ' Only cells tagged "jeondam" after the reload are counted. Seeded cells whose
                    ' overlay did not apply are not counted.
                    If t IsNot Nothing AndAlso t.ToString = "jeondam" Then teachCells += 1
                Next
            Next
            sb.AppendLine("오버레이된 전담(jeondam) 셀 수=" & teachCells)
            sb.AppendLine("jeondamOrigValue 보존 항목 수=" & jeondamOrigValue.Count)
            ' PASS depends only on at least one tagged cell. Zero tagged cells gives a note
            ' instead.
            sb.AppendLine("오버레이 표시: " & If(teachCells > 0, "PASS", "(전담 셀 0 — 담임 데이터 비었을 수 있음)"))

            Dim final As String = GridToJson()
            sb.AppendLine("after JSON 길이=" & final.Length)
            If final = base Then
                sb.AppendLine("저장본 대조: 같음 (시드한 전담 과목 = 담임 과목)")
            Else
                sb.AppendLine("저장본 대조: 달라짐 (전담 과목으로 적힌 것 — 창체 표기 접힘이면 정상)")
                ' This searches for the first differing character. If none differs within the
                ' shorter length, one string is a prefix of the other, and the position becomes
                ' that length.
                Dim shortLen = Math.Min(base.Length, final.Length)
                Dim diffPos As Integer = -1
                Dim k As Integer
                For k = 0 To shortLen - 1
                    If base(k) <> final(k) Then diffPos = k : Exit For
                Next
                If diffPos < 0 Then diffPos = shortLen
                ' The excerpt starts 30 characters before the difference and shows up to 80
                ' characters. For example, diffPos 100 prints characters 70 through 149.
                Dim a = Math.Max(0, diffPos - 30)
                sb.AppendLine("첫 차이 위치=" & diffPos)
                ' a never exceeds diffPos, which never exceeds either length, so the Substring
                ' length stays zero or more.
                sb.AppendLine("base: " & base.Substring(a, Math.Min(80, base.Length - a)))
                sb.AppendLine("aftr: " & final.Substring(a, Math.Min(80, final.Length - a)))
            End If

        Catch ex As Exception
            ' Exceptions are recorded in the report instead of propagating to the caller.
            sb.AppendLine("EXCEPTION: " & ex.ToString())
        Finally
            Try
                ' This runs on success and failure alike, so the seeded record does not outlive
                ' the test. A failed delete is ignored.
                EasyEduDb.DeleteJeondamTeacher(test반, "연간", AppSettings.gYear)
            Catch
            End Try
        End Try

        Try
            ' A write failure is swallowed, so the caller gets no signal that the log is missing.
            System.IO.File.WriteAllText(logPath, sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

#End Region

#Region "전담 칸 비교 점검 (EASYEDU_JEONDAMCELL=1 로 자동 실행)"

    ' ▣ 전담 칸 검증용 — 읽기 전용. 아무것도 바꾸지 않고 진단 로그만 쓴다.
    '
    ' [검증 순서]
    '   ① 전담 오버레이가 깔린 칸을 찾아 저장본 / 화면 / 다시 읽은 값을 견준다
    '   ③ 통합 칸 자리(저장본 기준)를 전담 칸 포함/제외로 센다
    '   ④ 과목별 시수 — 저장본 / 화면
    '   ⑤ 합계 — 저장본 / 화면 / 다음 저장본
    '   전담 고침만의 전/후 비교는 EASYEDU_JEONDAMOLD=1 로 한 번 더 돌려 견준다.
    Public Sub Run전담칸검증(logPath As String)
        ' The check reads the sheet, the database and the grid JSON, and only the log file is
        ' written.
        Dim sb As New System.Text.StringBuilder()
        Try
            Dim s = Spread.ActiveSheet
            sb.AppendLine($"=== 전담 칸 검증 {thak}학년 {tban}반 · {Date.Now:yyyy-MM-dd HH:mm:ss} ===")
            sb.AppendLine($"창체 방식 = {If(AppSettings.gChangcheSplit, "분리(자·동·진)", "통합(창)")}" &
                          $" · 통합교과 방식 = {If(AppSettings.gBaSeulJeulSplit, "분리(바·슬·즐)", "통합(통)")}" &
                          $" · 보기 = {hakki} · DB = {EasyEduDb.DbPath}")

            ' 저장본 is what the database holds now. 업로드뒤 is the current grid serialised and parsed
            ' again, which is what the next save would store. Both are keyed by "M.D|period".
            Dim 저장본 = JC칸사전(YearGridDbReader.ReadWeeks(thak, tban, "연간", AppSettings.gYear, ""))
            Dim 업로드뒤 = JC칸사전(YearGridDbReader.ReadWeeksFromJson(GridToJson(), thak, AppSettings.gYear, ""))

            ' Keys are "row,col". The value's third item is compared with the reloaded value
            ' below, and all three items are printed.
            Dim 전담칸 = 전담칸맵(s)
            sb.AppendLine()
            sb.AppendLine($"① 전담이 맡은 칸 {전담칸.Count}개  (칸값 = 저장본 → 화면 → 다시 불러온 뒤)")
            Dim 변경된칸수 As Integer = 0, 되살아난칸수 As Integer = 0
            ' Rows and columns are sorted as numbers, because string order would put row "10"
            ' before row "2".
            For Each kv In 전담칸.OrderBy(Function(x) CInt(x.Key.Split(","c)(0))).ThenBy(Function(x) CInt(x.Key.Split(","c)(1)))
                Dim p = kv.Key.Split(","c)
                Dim row = CInt(p(0)), col = CInt(p(1))
                Dim 날짜키 = JC날짜키(s, row, col)
                Dim 저장값 = If(저장본.ContainsKey(날짜키), 저장본(날짜키), "")
                Dim 화면값 = SafeGetText(s, row, col).Trim()
                Dim 로드값 = If(업로드뒤.ContainsKey(날짜키), 업로드뒤(날짜키), "")
                ' A cell counts as restored when the reloaded value equals the tuple's third item.
                ' It counts as changed when the database value differs from the value the next
                ' save would write.
                If 로드값 = kv.Value.Item3 Then 되살아난칸수 += 1
                If 저장값 <> 로드값 Then 변경된칸수 += 1
                sb.AppendLine($"   {날짜키}  {kv.Value.Item1} / 원문[{kv.Value.Item2}] → 표기[{kv.Value.Item3}]" &
                              $"   저장본[{저장값}] 화면[{화면값}] 되불러옴[{로드값}]")
            Next
            sb.AppendLine($"   ▶ 저장본과 달라진 칸 {변경된칸수}개 · 되불러온 값이 전담 과목인 칸 {되살아난칸수}/{전담칸.Count}")

            Dim 통합칸_전담포함 As Integer = 0, 통합칸_전담제외 As Integer = 0
            For i = 2 To s.RowCount - 1
                Dim gubun = If(s.Cells(i, 0).Tag, "").ToString
                If gubun = "summary" OrElse gubun = "sem2_separator" Then Continue For
                ' Columns 8 through 67 cover six days of ten periods, matching the column layout
                ' that JC날짜키 decodes.
                For j = 8 To Math.Min(67, s.ColumnCount - 1)
                    Dim g = If(s.Cells(i, j).Tag, "").ToString
                    If g = "fixed" OrElse g = "holiday" OrElse g = "eventday" OrElse g = "vacation" Then Continue For
                    Dim 날 = JC날짜키(s, i, j)
                    Dim 값 = If(저장본.ContainsKey(날), 저장본(날), "")
                    ' Only cells whose saved value is one of the four integrated-subject letters
                    ' are counted. The second counter leaves out cells held by a specialist.
                    If 값 <> "바" AndAlso 값 <> "슬" AndAlso 값 <> "즐" AndAlso 값 <> "통" Then Continue For
                    통합칸_전담포함 += 1
                    If Not 전담칸.ContainsKey(i & "," & j) Then 통합칸_전담제외 += 1
                Next
            Next
            sb.AppendLine()
            sb.AppendLine("③ 통합 칸 자리(저장본 기준) — 전담 칸을 세는가")
            sb.AppendLine($"   전담도 세면 {통합칸_전담포함}칸 · 전담을 빼면 {통합칸_전담제외}칸 · 차이 {통합칸_전담포함 - 통합칸_전담제외}칸")
            sb.AppendLine($"   (차이만큼 통합 진도 차시를 헛되이 쓰고 있었다 = 그만큼 뒤 차시가 밀리지 못했다)")
            sb.AppendLine("   지난 통 나누기 기록:")
            ' A Nothing log is treated as empty, and blank lines are dropped.
            For Each ln In (If(_통마지막로그, "").Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries))
                sb.AppendLine("      " & ln)
            Next

            ' ④ 과목별 시수 — 저장본과 불러온 뒤
            Dim sj = New Dictionary(Of String, Integer)
            ' sj tallies database values, uj tallies on-screen text and nj tallies next-save
            ' values, all through JC더하기, so the buckets match.
            For Each kv In 저장본 : JC더하기(sj, kv.Value) : Next
            Dim uj = New Dictionary(Of String, Integer)
            For i = 2 To s.RowCount - 1
                Dim gubun = If(s.Cells(i, 0).Tag, "").ToString
                If gubun = "summary" OrElse gubun = "sem2_separator" Then Continue For
                For j = 8 To Math.Min(67, s.ColumnCount - 1)
                    Dim g = If(s.Cells(i, j).Tag, "").ToString
                    ' Unlike section ③, the on-screen tally does not skip "fixed" cells.
                    If g = "holiday" OrElse g = "eventday" OrElse g = "vacation" OrElse g = "summary" Then Continue For
                    If g = "sem2_separator" Then Continue For
                    JC더하기(uj, SafeGetText(s, i, j).Trim())
                Next
            Next
            sb.AppendLine()
            sb.AppendLine("④ 과목별 시수 — 저장본(DB에 적혀 있는 값) → 화면(불러온 뒤)")
            sb.AppendLine("   ⚠이 둘의 차이는 전담 말고도 불러오기의 다른 손질(통 다시깔기·행사 반영·유령글자 청소)이")
            sb.AppendLine("     함께 들어 있다. **전담 고침만의 전/후**는 EASYEDU_JEONDAMOLD=1로 한 번 더 돌려 견준다.")
            ' Keys from both tallies are merged, and a missing one counts as 0. A change prints
            ' its signed difference, for example 10→12 shows "(+2)" and 12→10 shows "(-2)".
            For Each key In sj.Keys.Union(uj.Keys).OrderBy(Function(k) k)
                Dim 전 = If(sj.ContainsKey(key), sj(key), 0)
                Dim 후 = If(uj.ContainsKey(key), uj(key), 0)
                sb.AppendLine($"   {key} : {전} → {후}" &
                              If(전 <> 후, $"   ({If(후 > 전, "+", "")}{후 - 전})", ""))
            Next
            Dim nj = New Dictionary(Of String, Integer)
            For Each kv In 업로드뒤 : JC더하기(nj, kv.Value) : Next
            sb.AppendLine()
            sb.AppendLine($"⑤ 합계 (지금 방식: 전담 {If(전담옛방식, "옛 규칙(시간만 차지)", "새 규칙(시간+과목)")})")
            ' The integrated total adds four separate buckets. JC합 returns 0 for any bucket that
            ' never occurred.
            sb.AppendLine($"   저장본(지금 DB) : 통합(바+슬+즐+통) {JC합(sj, "바") + JC합(sj, "슬") + JC합(sj, "즐") + JC합(sj, "통")}" &
                          $" · 창체 총합 {JC합(sj, "창")}")
            sb.AppendLine($"   화면            : 통합 {JC합(uj, "바") + JC합(uj, "슬") + JC합(uj, "즐") + JC합(uj, "통")}" &
                          $" · 창체 총합 {JC합(uj, "창")}")
            sb.AppendLine($"   🔴다음 저장본   : 통합 {JC합(nj, "바") + JC합(nj, "슬") + JC합(nj, "즐") + JC합(nj, "통")}" &
                          $" · 창체 총합 {JC합(nj, "창")}   ← 130이 보는 값")
            sb.AppendLine("   ※ EASYEDU_JEONDAMOLD=1 로 한 번 더 돌려 '다음 저장본' 줄을 견주면 전담 고침의 순효과가 나온다.")
        Catch ex As Exception
            sb.AppendLine("EXCEPTION: " & ex.ToString())
        End Try
        Try
            System.IO.File.WriteAllText(logPath, sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    ' 칸 사전 — 날짜키("월.일|교시") → 칸 값.
    ' 휴일·방학·행사일 칸은 거른다.
    Private Function JC칸사전(weeks As List(Of YearGridWeek)) As Dictionary(Of String, String)
        ' Weeks with invalid dates are skipped. For a given date and period, a later week
        ' overwrites an earlier one.
        Dim dic As New Dictionary(Of String, String)
        If weeks Is Nothing Then Return dic
        For Each wk In weeks
            If Not wk.DatesValid Then Continue For
            For i As Integer = 0 To 5
                For d As Integer = 0 To 9
                    Dim raw As String = If(wk.Cells(i, d), "").Trim()
                    If raw = "" Then Continue For
                    Dim g As String = If(wk.Tags(i, d), "")
                    If g = "holiday" OrElse g = "vacation" OrElse g = "eventday" Then Continue For
                    ' For example, Dates(2) of 3.6 with d = 2 gives the key "3.6|3". Periods are
                    ' numbered from 1.
                    dic(wk.Dates(i).Month & "." & wk.Dates(i).Day & "|" & (d + 1)) = raw
                Next
            Next
        Next
        Return dic
    End Function

    ' 칸 좌표 → 주차 날짜키("7.2|1").
    Private Function JC날짜키(s As FarPoint.Win.Spread.SheetView, r As Integer, c As Integer) As String
        Try
            ' Column 2 holds the week's date text. Only the part before the first "~", or failing
            ' that the first "-", is used.
            Dim dateCol As String = SafeGetText(s, r, 2)
            If dateCol = "" Then Return ""
            Dim dr As String = dateCol
            Dim sp = dr.IndexOf("~"c)
            ' A separator at position 0 is ignored, and the whole text is kept.
            If sp < 0 Then sp = dr.IndexOf("-"c)
            If sp > 0 Then dr = dr.Substring(0, sp)
            Dim norm = NormalizeDate(dr).Split("."c)
            If norm.Length <> 2 Then Return ""
            Dim mo As Integer = 0, da As Integer = 0
            Integer.TryParse(norm(0), mo) : Integer.TryParse(norm(1), da)
            If mo < 1 OrElse da < 1 Then Return ""
            Dim yr As Integer = AppSettings.gYearInt
            ' January and February belong to the following calendar year, as in 전담시각맵.
            If mo <= 2 Then yr += 1
            Dim weekStart As New Date(yr, mo, da)
            ' The week start is moved back to Monday, so a range beginning midweek still maps day
            ' index 0 to Monday.
            Do While weekStart.DayOfWeek <> DayOfWeek.Monday
                weekStart = weekStart.AddDays(-1)
            Loop
            ' Columns are laid out as 8 + 10·day + (period − 1). For example, column 31 gives day
            ' 2 and period 4, and column 98 gives day 9, which returns "".
            Dim dayIdx As Integer = (c - 8) \ 10
            Dim periodNo As Integer = ((c - 8) Mod 10) + 1
            If dayIdx < 0 OrElse dayIdx > 5 Then Return ""
            Dim d = weekStart.AddDays(dayIdx)
            Return d.Month & "." & d.Day & "|" & periodNo
        Catch
            ' An impossible date or any other failure yields "", which matches no key in the maps.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' A subject that never occurred counts as 0.
    ''' </summary>
    Private Function JC합(dic As Dictionary(Of String, Integer), k As String) As Integer
        Return If(dic.ContainsKey(k), dic(k), 0)
    End Function

    ' 과목 시수 더하기(검증 로그 전용) — 총합포함 과목은 창으로, 통합은 통으로,
    ' 학교자율 계열은 학으로 모은다.
    Private Sub JC더하기(dic As Dictionary(Of String, Integer), v As String)
        If v Is Nothing Then Return
        v = v.Trim()
        ' Values longer than four characters are not counted.
        If v = "" OrElse v.Length > 4 Then Return
        ' These four letters are never tallied as subject hours.
        If v = "휴" OrElse v = "대" OrElse v = "행" OrElse v = "재" Then Return
        Dim bucket As String = v
        ' 총합포함 열쇠가 나오는 과목은 '창'으로 본다.
        If DevExpress.WindowsMailClient.Win.Modules.ChangcheRule.총합포함(v) Then bucket = "창"
        ' The 총합포함 check runs first, so a value it claims becomes "창" and skips the later renames.
        If bucket = "통합" Then bucket = "통"
        If bucket = "학자시간" OrElse bucket = "학교" OrElse bucket = "학자" OrElse
           bucket = "학교자율" OrElse bucket = "학교자율시간" OrElse bucket = "학교자율과정" OrElse
           bucket = "융" Then bucket = "학"
        ' Each call adds one hour to the chosen bucket.
        If dic.ContainsKey(bucket) Then dic(bucket) += 1 Else dic(bucket) = 1
    End Sub

    ' ▣ 캡처용 임시 전담 등록 — dayCols(3) 앞의 칸은 비우고, 그 뒤 칸에는
    '   학반 표기를 붙인 값으로 전담 데이터를 만든 뒤 화면을 원상복구하고
    '   '검증캡처전담' 으로 저장한 다음 다시 불러온다.
    Public Sub SeedJeondamForCapture()
        ' The conflict dialog stays suppressed after this method, as in the self-test.
        suppressConflictDialog = True
        ' Any failure ends silently. Cells changed before the failure may keep their changed text.
        Try
            Dim s = Spread.ActiveSheet
            ' Cells before the start column of day index 3 are blanked in the snapshot. Cells from
            ' that column on get the class suffix.
            Dim targetCol As Integer = dayCols(3)
            Dim 원상복구 As New Dictionary(Of String, String)
            For i = 2 To s.RowCount - 1
                For j = 8 To Math.Min(97, s.ColumnCount - 1)
                    Dim cur As String = SafeGetText(s, i, j).Trim()
                    If cur = "" Then Continue For
                    ' Both branches record the original value, so every touched cell is restored
                    ' after the snapshot.
                    If j < targetCol Then
                        ' 앞단 요일 칸은 캡처 뒤 원상복구한다.
                        원상복구(i & "," & j) = cur
                        s.Cells(i, j).Value = ""
                    Else
                        원상복구(i & "," & j) = cur
                        s.Cells(i, j).Value = cur & thak & "-" & tban
                    End If
                Next
            Next
            ' The snapshot is taken while the grid holds the modified values.
            Dim json As String = GridToJson()
            ' 화면 원상복구
            For Each kv In 원상복구
                Dim parts = kv.Key.Split(","c)
                s.Cells(CInt(parts(0)), CInt(parts(1))).Value = kv.Value
            Next
            ' The capture record is saved under its own name, and this method does not delete it.
            EasyEduDb.SaveJeondamTeacher("검증캡처전담", "연간", AppSettings.gYear, json)
            LoadData(Nothing)
        Catch
        End Try
    End Sub

    ' 비교과활동 행 조회 — 기존 호출부 호환용 래퍼
    Private Function Load비교과Rows() As System.Data.DataTable
        ' This uses the class currently shown on the form.
        Return Load비교과RowsFor(thak, tban)
    End Function

#End Region

End Class
End Namespace
