' Handles switching the timetable grid between 1학기, 2학기 and 연간 views, and marks up the week rows
' of the active Spread sheet. Each week row (index 2 and up) carries a period text such as
' "3.4-3.8" in column 2; months 1 and 2 are read as belonging to the year after AppSettings.gYear.
' MarkOutOfSemesterDaysAsVacation paints weekdays outside the semester, or outside a row's period,
' using academic-calendar and holiday tables from EasyEduDb. RecalcSchoolDaysFromDb writes a
' per-week day count into column 5, which InsertSemesterSummaryRows then sums into subtotal rows.
' Those rows carry the column-0 tags "summary" and "sem2_separator", and the other routines skip
' rows with these tags.
Imports DevExpress.Utils
Imports DevExpress.XtraEditors
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    '--------------------------변수선언------------------------



    ' ★ LoadAnnual 진행 중 플래그

    ' ★ 시수 팝업

    ' ─── 학기/연간 보기 버튼 ───

    ''' <summary>
    ''' 학기 변경 이벤트 핸들러
    ''' 메인 콤보(화면)에서 1학기/2학기/연간을 선택하면
    ''' 해당 학기의 데이터만 표시하고 격자를 재구성합니다.
    ''' </summary>
    Private Sub OnSemesterChanged(sender As System.Object, e As System.EventArgs)
        ' Returns at once while isLoading or isLoadingAnnual is set. This handler sets isLoading
        ' itself below, so any combo change raised by the refresh steps it runs is also ignored.
        If isLoading = True OrElse isLoadingAnnual = True Then Return
        If restoreViewActive = True Then CancelRestoreView()

        Dim selectedValue As System.String = ""
        ' When nothing is selected the handler returns before touching hakki or any other state.
        If cboSemester.SelectedItem IsNot Nothing Then selectedValue = cboSemester.SelectedItem.ToString() Else Return

        ' isLoading stays set for the whole refresh, and the Finally block clears it even if one
        ' of the steps throws.
        isLoading = True
        Try
            ' hakki is the shared semester value read by the button label, the popup sync and the
            ' filter, so it must be assigned before any of them run.
            hakki = selectedValue
            UpdateSemesterButtonLabel()
            SyncSisuViewHakki()   ' ★ 시수계산기(이미 열려있으면) 표시 학기 연동
            ApplySemesterFilter()
            ' The hours summary and footer are refreshed only after the semester filter has been
            ' applied.
            UpdateHoursSummary(False)
            UpdateFooter()

            ' Puts the active cell at row 2, column 8 and scrolls row 0 to the top. Errors here
            ' are swallowed, so a scrolling problem cannot abort a semester switch that has
            ' already been applied.
            Try
                If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then
                    Spread.ActiveSheet.SetActiveCell(2, 8)
                    Spread.ShowRow(0, 2, VerticalPosition.Top)
                End If
            Catch
            End Try
        Finally
            isLoading = False
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════
    ' ★ 학기/연간 버튼 자동 라벨 동기화
    ' ─────────────────────────────────────────────────────────────
    '    "1학기" → "1학기" 버튼
    '    "2학기" → "2학기" 버튼
    '    그 밖   → "연간"  버튼
    ' ──────────────────────────────────────────────────────────────
    Private Sub UpdateSemesterButtonLabel()
        Try
            If btnViewYear Is Nothing OrElse btnViewYear.IsDisposed Then Return
            ' Example: hakki "1학기" gives "1학기", while "연간", an empty string or any other value
            ' gives "연간".
            Dim label As String = If(hakki = "1학기" OrElse hakki = "2학기", hakki, "연간")
            ' Text is assigned only when it differs, so repeated calls with the same hakki leave
            ' the button untouched.
            If btnViewYear.Text <> label Then btnViewYear.Text = label
        Catch
        End Try
    End Sub

    ' ★ 메인 콤보 변경 시 시수 팝업(열려있으면)의 표시학기 자동 연동
    Private Sub SyncSisuViewHakki()
        Try
            ' The popup may never have been opened or may already be closed. In either case there
            ' is nothing to sync.
            If sisuForm Is Nothing OrElse sisuForm.IsDisposed Then Return
            sisuForm.ViewHakki = hakki
        Catch
        End Try
    End Sub


    ' ══════════════════════════════════════════════════════════════
    ' ★ 디버깅 진단 helper
    ' ─────────────────────────────────────────────────────────────
    '  학사일정 항목 행의 실제 표시 상태(0열 텍스트, 행 높이, 표시 여부 등)
    '  를 텍스트 파일로 dump → 사용자가 정확히 어떤 상태인지 확인하기 위함.
    ' ══════════════════════════════════════════════════════════════
    Private Sub DumpRowStructure(ByVal source As String)
        ' Writes a diagnostic text dump of the active sheet. Every error is swallowed, so a failed
        ' write never affects the form.
        Try
            If Spread.Sheets.Count = 0 Then Exit Sub
            Dim sv = Spread.ActiveSheet
            Dim sb As New System.Text.StringBuilder
            sb.AppendLine("=== " & source & " rows=" & sv.RowCount & " ===")
            ' Rows 0 and 1 are never dumped; only rows from index 2 onward are written.
            For r As Integer = 2 To sv.RowCount - 1
                Dim perTxt As String = SafeGetText(sv, r, 2).Trim
                Dim wkTxt As String = SafeGetText(sv, r, 1).Trim
                Dim v0 As String = SafeGetText(sv, r, 0).Trim
                Dim tag As String = ""
                Try : tag = If(sv.Cells(r, 0).Tag Is Nothing, "", sv.Cells(r, 0).Tag.ToString()) : Catch : End Try
                Dim vis As Boolean = sv.Rows(r).Visible
                Dim h As Integer = CInt(sv.Rows(r).Height)
                ' 주요 행(0열/주/기간/tag/높이/visible)만 기록 — 관심대상
                If perTxt = "" AndAlso tag = "" AndAlso v0 = "" AndAlso (Not vis) Then Continue For
                ' Column-0 text is cut to its first 30 characters to keep each line short.
                sb.AppendLine($"r{r} h={h} vis={vis} tag={tag} wk={wkTxt} per={perTxt} v0={If(v0.Length > 30, v0.Substring(0, 30), v0)}")
            Next
            ' The file is named "dump_" plus the source argument and saved in the application
            ' startup folder. An existing file with that name is overwritten.
            System.IO.File.WriteAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "dump_" & source & ".txt"), sb.ToString(), System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════
    ' ★ 학기 밖 날짜 = 방학/휴업
    ' ─────────────────────────────────────────────────────────────
    '  시업식 이전과 학년 끝(학년끝항목/겨울방학식) 이후는 방학.
    '  7월·8월 구간은 실제 학사일정의 여름방학식/여름개학식/2학기시작일을 기준으로 판정한다.
    '  기간 텍스트가 없는 행은 건너뜀.
    ' ══════════════════════════════════════════════════════════════
    Private Sub MarkOutOfSemesterDaysAsVacation()
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
            Dim sv As SheetView = Spread.ActiveSheet

            Dim yr As Integer = 0
            ' A non-numeric or zero gYear falls back to the current calendar year.
            Integer.TryParse(AppSettings.gYear, yr)
            If yr = 0 Then yr = Date.Now.Year

            ' ① 학사일정 DB에서 학기 경계/학년끝/여름방학·여름개학 날짜 취득
            Dim minClassDate As Date = New Date(yr, 3, 2)    ' 시업식 (기본 3/2)
            Dim summerEndDate As Date = New Date(yr, 7, 24)   ' 여름방학식 (기본 7/24)
            Dim semester2StartDate As Date = New Date(yr, 8, 18) ' 2학기시작일 (기본 8/18)
            Dim semester1EndDate As Date = New Date(yr + 1, 2, 12) ' 학년 끝 (학년끝항목/겨울방학식)
            ' ThakEndDate holds an item name, not a date; calendar rows are matched against it by
            ' name below.
            Dim ThakEndDate As String = 학사일정계산기.학년끝항목(thak)
            Dim gradeEndDate As Date = Date.MinValue   '학년끝항목(학년말)
            Dim winterVacationDate As Date = Date.MinValue
            Dim summerSemester2Date As Date = Date.MinValue
            Dim dtD = EasyEduDb.Get학사일정(thak)
            If dtD IsNot Nothing Then
                For Each rD As DataRow In dtD.Rows
                    Dim iname As String = ""
                    ' The item name is read from 항목명, falling back to 항목 when that column is
                    ' missing or blank.
                    If rD.Table.Columns.Contains("항목명") Then iname = rD("항목명").ToString().Trim()
                    If iname = "" AndAlso rD.Table.Columns.Contains("항목") Then iname = rD("항목").ToString().Trim()
                    Dim dateTxt As String = If(rD.Table.Columns.Contains("날짜"), rD("날짜").ToString().Trim(), "")
                    If dateTxt = "" Then Continue For
                    Dim d As Date
                    If Not Date.TryParse(dateTxt, d) Then Continue For
                    If iname = "시업식" OrElse iname = "입학식" Then
                        ' The first 시업식/입학식 date replaces the default, and later ones replace it
                        ' only if earlier. Example: entries 3.4 then 3.2 give 3.4 first, then 3.2.
                        ' While the value still equals the default 3/2, the next entry replaces it
                        ' even if it is later.
                        If d < minClassDate OrElse minClassDate = New Date(yr, 3, 2) Then minClassDate = d
                    ElseIf iname = "여름방학식" Then
                        summerEndDate = d
                    ElseIf iname = "2학기시작일" Then
                        semester2StartDate = d
                    ElseIf iname = "여름개학식" Then
                        summerSemester2Date = d
                    ElseIf iname = ThakEndDate Then '학년끝항목
                        gradeEndDate = d
                    ElseIf iname = "겨울방학식" Then
                        winterVacationDate = d
                    End If
                Next
            End If

            ' 학년끝항목 날짜가 있으면 우선, 없으면 겨울방학식을 학년 끝으로 쓴다.
            If gradeEndDate <> Date.MinValue Then
                semester1EndDate = gradeEndDate
            ElseIf winterVacationDate <> Date.MinValue Then
                semester1EndDate = winterVacationDate
            End If

            ' 2학기시작일이 기본값 그대로이고 여름개학식이 있으면 여름개학식을 2학기 시작으로 쓴다.
            If semester2StartDate = New Date(yr, 8, 18) AndAlso summerSemester2Date <> Date.MinValue Then
                semester2StartDate = summerSemester2Date
            End If

            ' sr maps weekday offset 0–4 to the first column of that day. The painting loops below
            ' write 10 consecutive columns from each of these.
            Dim sr As Integer() = {COL_MON, COL_TUE, COL_WED, COL_THU, COL_FRI}
            ' Maps yyyy-MM-dd to holiday name. Unnamed entries and names containing 방학 or 개학 are
            ' left out, and a later row for the same date overwrites an earlier one. If loading
            ' fails the map stays empty, so every out-of-range day is painted as vacation.
            Dim holidayDict As New Dictionary(Of String, String)
            Try
                For Each hRow As DataRow In EasyEduDb.Get공휴일(thak).Rows
                    Dim hDate As String = hRow("날짜").ToString().Trim()
                    Dim hName As String = If(hRow.Table.Columns.Contains("휴일명"), hRow("휴일명").ToString().Trim(), "")
                    Dim hDateParsed As Date
                    If hDate <> "" AndAlso Date.TryParse(hDate, hDateParsed) Then
                        If hName <> "" AndAlso Not hName.Contains("방학") AndAlso Not hName.Contains("개학") Then
                            holidayDict(hDateParsed.ToString("yyyy-MM-dd")) = hName
                        End If
                    End If
                Next
            Catch
            End Try

            ' ④ 주 단위로 모든 행을 순회하며 학기 밖 날짜에 방학/휴업 칠하기
            '    ※ 소계·구분선 행은 제외
            For rowIdx As Integer = 2 To sv.RowCount - 1
                Dim rowTag As String = ""
                Try : rowTag = If(sv.Cells(rowIdx, 0).Tag Is Nothing, "", sv.Cells(rowIdx, 0).Tag.ToString()) : Catch : End Try
                ' Subtotal and separator rows carry no week period and must not be painted.
                If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                Dim perTxt As String = SafeGetText(sv, rowIdx, 2).Trim()
                If perTxt = "" Then Continue For

                Dim mm As Integer = 0, dd0 As Integer = 0, emm As Integer = 0, edd As Integer = 0
                Try
                    ' The period is split at the first "-" and each half at its "."; for example
                    ' "3.4-3.8" gives mm=3, dd0=4, emm=3, edd=8.
                    Dim nDot As Integer = perTxt.IndexOf("-")
                    If nDot < 0 Then Continue For
                    Dim sStr As String = perTxt.Substring(0, nDot).Trim()
                    Dim eStr As String = perTxt.Substring(nDot + 1).Trim()

                    Dim sp As Integer = sStr.IndexOf(".")
                    If sp < 0 Then Continue For
                    Integer.TryParse(sStr.Substring(0, sp).Trim(), mm)
                    Integer.TryParse(sStr.Substring(sp + 1).Trim(), dd0)

                    Dim esp As Integer = eStr.IndexOf(".")
                    ' With no usable end half, emm and edd stay 0 and the row falls back to a
                    ' five-day range.
                    If esp > 0 Then
                        Integer.TryParse(eStr.Substring(0, esp).Trim(), emm)
                        Integer.TryParse(eStr.Substring(esp + 1).Trim(), edd)
                    End If
                Catch
                    Continue For
                End Try
                If mm <= 0 OrElse dd0 <= 0 Then Continue For

                ' 해당 주(월~금) 날짜 계산
                Dim tYr As Integer = If(mm >= 1 AndAlso mm <= 2, yr + 1, yr)
                Dim monDate As Date
                Try : monDate = New Date(tYr, mm, dd0) : Catch : Continue For : End Try
                ' Walks back to the Monday of the week, which may fall in the previous month.
                Do While monDate.DayOfWeek <> DayOfWeek.Monday
                    monDate = monDate.AddDays(-1)
                Loop
                Dim sDate As Date
                Try : sDate = New Date(tYr, mm, dd0) : Catch : Continue For : End Try
                ' Without an end date, the row's period covers the start day plus four more days.
                Dim eDate As Date = sDate.AddDays(4)   ' 기본: 월~금

                ' perTxt의 끝 날짜가 있으면 그 날짜까지의 범위로 사용
                If emm > 0 AndAlso edd > 0 Then
                    Dim tEndYr As Integer = If(emm >= 1 AndAlso emm <= 2, yr + 1, yr)
                    Try
                        eDate = New Date(tEndYr, emm, edd)
                        ' A period crossing into March, such as "2.27-3.3", puts the start in yr+1
                        ' and the end in yr. The end is then before the start, so one year is
                        ' added to it.
                        If eDate < sDate Then eDate = eDate.AddYears(1)
                    Catch
                        eDate = sDate.AddDays(4)
                    End Try
                End If

                ' 월~금 각 날짜 확인
                For offset As Integer = 0 To 4
                    ' Days are counted from the Monday of the week, not from the period start. If
                    ' a period starts midweek, the days before sDate fall outside the row's range
                    ' and get painted.
                    Dim d As Date = monDate.AddDays(offset)

                    ' 학기 안 날짜인지 확인 (시업식~여름방학식, 여름개학식~2학기시작일 전, 2학기시작일~학년 끝)
                    Dim inSemester As Boolean
                    ' A day is in semester if it lies from minClassDate through summerEndDate, or
                    ' (when 여름개학식 exists) from that date up to semester2StartDate, or from
                    ' semester2StartDate through the year end. With defaults and no 여름개학식, August
                    ' 1 matches none of these and becomes vacation.
                    If (d < minClassDate OrElse d > summerEndDate) AndAlso (summerSemester2Date = Date.MinValue OrElse d < summerSemester2Date OrElse d >= semester2StartDate) Then
                        inSemester = (d >= semester2StartDate AndAlso Not (d > semester1EndDate))
                    Else
                        inSemester = True
                    End If

                    ' 행의 기간 밖이거나 학기 밖이면 공휴일/방학으로 칠한다.
                    If Not (d >= sDate AndAlso d <= eDate) OrElse Not inSemester Then
                        Dim hName As String = ""
                        If holidayDict.TryGetValue(d.ToString("yyyy-MM-dd"), hName) Then
                            ' The holiday name is spread one character per column across the day's
                            ' 10 columns. Longer names are cut at 10 characters, and shorter ones
                            ' leave the remaining columns blank.
                            For pos As Integer = 0 To 9
                                Dim cIdx As Integer = sr(offset) + pos
                                If cIdx < sv.ColumnCount Then
                                    sv.Cells(rowIdx, cIdx).Value = If(pos < hName.Length, hName.Substring(pos, 1), "")
                                    sv.Cells(rowIdx, cIdx).BackColor = Color.FromArgb(255, 230, 230)
                                    sv.Cells(rowIdx, cIdx).ForeColor = Color.FromArgb(200, 50, 50)
                                    sv.Cells(rowIdx, cIdx).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                                    sv.Cells(rowIdx, cIdx).Tag = "holiday"
                                    점유적기(rowIdx, cIdx, 점유주체.공휴일, If(pos < hName.Length, hName.Substring(pos, 1), ""), "학기 밖 공휴일 " & hName, d.ToString("yyyy-MM-dd"), pos + 1)
                                    sv.Cells(rowIdx, cIdx).Locked = True
                                End If
                            Next
                        Else
                            For pos As Integer = 0 To 9
                                Dim cIdx As Integer = sr(offset) + pos
                                If cIdx < sv.ColumnCount Then
                                    ' Any existing content in the day's cells is cleared before
                                    ' the cell is tagged as vacation.
                                    sv.Cells(rowIdx, cIdx).Value = Nothing
                                    sv.Cells(rowIdx, cIdx).Tag = "vacation"
                                    점유적기(rowIdx, cIdx, 점유주체.방학, "", "학기 밖(방학·휴업)", d.ToString("yyyy-MM-dd"), pos + 1)
                                    sv.Cells(rowIdx, cIdx).Locked = True  ' ★ 셀단위 저장/미리보기에서 자동 제외
                                    sv.Cells(rowIdx, cIdx).BackColor = Color.FromArgb(255, 240, 240)
                                End If
                            Next
                        End If
                    End If
                Next

            Next
        Catch
        End Try
    End Sub

    ' ══════════════════════════════════════════════════════════════
    ' ★ 학사일정 입력 → 수업일수 자동 재계산
    ' ─────────────────────────────────────────────────────────────
    '  각 주 행의 기간 시작일부터 5일 중 공휴일 DB 날짜를 뺀 수를
    '  수업일수 열(인덱스5)에 기록한다.
    ' ══════════════════════════════════════════════════════════════
    Private Sub RecalcSchoolDaysFromDb()
        ' Unlike the painting routine, every dated holiday row counts here, whatever its name.
        ' Loading has no inner Try, so a failed holiday query ends the whole recalculation through
        ' the outer Catch.
        Try
            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Exit Sub
            Dim sv As SheetView = Spread.ActiveSheet

            Dim holidayDict As New HashSet(Of String)
            Dim dtHoliday As DataTable = EasyEduDb.Get공휴일(thak)
            For Each hRow As DataRow In dtHoliday.Rows
                Dim hDate As String = hRow("날짜").ToString().Trim()
                Dim hDateParsed As Date
                If hDate <> "" AndAlso Date.TryParse(hDate, hDateParsed) Then
                    ' HashSet.Add ignores a date that is already present, so duplicate holiday
                    ' rows do not throw.
                    holidayDict.Add(hDateParsed.ToString("yyyy-MM-dd"))
                End If
            Next

            ' 수업일수 계산을 위한 연도 값 가져오기
            Dim yr As Integer = 0
            Integer.TryParse(AppSettings.gYear, yr)
            If yr = 0 Then yr = Date.Now.Year

            For rowIdx As Integer = 2 To sv.RowCount - 1
                Dim rowTag As String = ""
                Try : rowTag = If(sv.Cells(rowIdx, 0).Tag Is Nothing, "", sv.Cells(rowIdx, 0).Tag.ToString()) : Catch : End Try
                ' Subtotal rows also carry text in their cells, so they are skipped before any
                ' parsing.
                If rowTag = "summary" OrElse rowTag = "sem2_separator" Then Continue For

                Dim perTxt As String = SafeGetText(sv, rowIdx, 2).Trim()
                If perTxt = "" Then Continue For

                Dim mm As Integer = 0, dd0 As Integer = 0
                Try
                    Dim nDot As Integer = perTxt.IndexOf("-")
                    If nDot < 0 Then Continue For
                    Dim sStr As String = perTxt.Substring(0, nDot).Trim()

                    Dim sp As Integer = sStr.IndexOf(".")
                    If sp < 0 Then Continue For
                    Integer.TryParse(sStr.Substring(0, sp).Trim(), mm)
                    Integer.TryParse(sStr.Substring(sp + 1).Trim(), dd0)
                Catch
                    Continue For
                End Try
                ' Only the start half of the period is used; the end date in the text plays no
                ' part in the count.
                If mm <= 0 OrElse dd0 <= 0 Then Continue For

                ' 기본 시작일 (월~금)
                Dim targetYr As Integer
                Dim sDate As Date
                Try
                    targetYr = If(mm >= 1 AndAlso mm <= 2, yr + 1, yr)
                    sDate = New Date(targetYr, mm, dd0)
                Catch
                    Continue For
                End Try

                ' Counts five consecutive calendar days from the period start, leaving out any
                ' that appear in the holiday set. Example: for "3.2-3.6" with 3/3 a holiday, the
                ' count is 4.
                Dim cnt As Integer = 0
                For offset As Integer = 0 To 4
                    Dim d As Date = sDate.AddDays(offset)

                    ' 휴일 건너뜀 (공휴일 DB만)
                    If holidayDict.Contains(d.ToString("yyyy-MM-dd")) Then Continue For

                    cnt += 1
                Next
                ' Column 5 is stored as text. InsertSemesterSummaryRows reads it back with
                ' TryParse.
                sv.Cells(rowIdx, 5).Value = cnt.ToString()
            Next
        Catch
        End Try
    End Sub

    ' 학기별 요약 행 수정 함수
    Private Sub InsertSemesterSummaryRows(ByVal s As SheetView)
        ' Old subtotal rows are removed first, so repeated calls do not stack duplicates. Walking
        ' from the bottom keeps the indexes of rows not yet visited stable during removal.
        Try

            ' ── 기존 소계행 제거 ──
            For r As Integer = s.RowCount - 1 To 2 Step -1
                Dim t As String = ""
                Try : t = If(s.Cells(r, 0).Tag Is Nothing, "", s.Cells(r, 0).Tag.ToString()) : Catch : End Try
                If t = "summary" OrElse t = "sem2_separator" Then s.RemoveRows(r, 1)
            Next

            ' ── 주 행(세로줄)에서 1학기/2학기 수업일수 집계 ──
            Dim lastS1Row As Integer = -1
            Dim firstS2Row As Integer = -1
            Dim lastS2Row As Integer = -1
            Dim s1Days As Integer = 0
            Dim s2Days As Integer = 0

            ' The month is taken from the text before the first dot. Months 3–7 count as 1학기, and
            ' 8–12 and 1–2 count as 2학기.
            For r As Integer = 2 To s.RowCount - 1
                Dim perTxt As String = SafeGetText(s, r, 2).Trim()
                If perTxt = "" Then Continue For

                Dim mm As Integer = 0
                Dim dotPos As Integer = perTxt.IndexOf(".")
                If dotPos > 0 Then Integer.TryParse(perTxt.Substring(0, dotPos).Trim(), mm)
                If mm <= 0 Then Continue For

                ' 수업일수 열(인덱스5) 값 읽기
                Dim dayCount As Integer = 0
                ' A blank or non-numeric column 5 adds 0 to the totals.
                Integer.TryParse(SafeGetText(s, r, 5).Trim(), dayCount)

                If mm >= 3 AndAlso mm <= 7 Then
                    lastS1Row = r : s1Days += dayCount ' 3월~7월 = 1학기
                ElseIf mm >= 8 OrElse mm <= 2 Then
                    If firstS2Row < 0 Then firstS2Row = r
                    lastS2Row = r : s2Days += dayCount ' 8월~다음해 2월 = 2학기
                End If
            Next

            ' When no 1학기 week row exists, nothing is inserted, even if 2학기 rows were found.
            If lastS1Row < 2 Then Exit Sub

            ' ── 소계행 삽입 ──
            Dim semFont As New Font("맑은 고딕", 10, FontStyle.Bold)
            Dim semBg As Color = Color.FromArgb(248, 248, 248)
            Dim xOff As Integer = 0

            ' 1학기 소계 (lastS1Row+1 위치에 삽입)
            Dim p1 As Integer = lastS1Row + 1
            s.AddRows(p1, 1)
            Try : s.AddSpanCell(p1, 0, 1, 7) : Catch : End Try
            s.Cells(p1, 0).Value = $"  1학기 수업일수 소계 {s1Days}일"
            s.Cells(p1, 0).Font = semFont : s.Cells(p1, 0).ForeColor = Color.FromArgb(47, 111, 180)
            For c1 As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                s.Cells(p1, c1).Tag = "summary" : s.Cells(p1, c1).BackColor = semBg
            Next
            ' xOff counts rows inserted above the 2학기 rows. lastS2Row was recorded before these
            ' inserts, so it must be shifted by this count.
            xOff += 1

            Dim sep2Row As Integer = p1 + 1
            ' A 5-pixel separator row follows the 1학기 subtotal. Its tag makes the other routines
            ' skip it.
            s.AddRows(sep2Row, 1) : s.Rows(sep2Row).Height = 5
            Dim sep2Bg As Color = Color.FromArgb(200, 210, 220)
            For c2 As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                s.Cells(sep2Row, c2).Tag = "sem2_separator" : s.Cells(sep2Row, c2).BackColor = sep2Bg
            Next
            xOff += 1

            ' 2학기 소계 + 연간합계
            If lastS2Row >= 2 Then
                ' Example: lastS2Row 40 is shifted by two inserted rows to 42, so its subtotal
                ' goes at row 43.
                Dim p2 As Integer = lastS2Row + xOff + 1
                ' RowCount is grown first when the insert position would lie past the current last
                ' row.
                If p2 >= s.RowCount Then s.RowCount = p2 + 2
                s.AddRows(p2, 1)
                Try : s.AddSpanCell(p2, 0, 1, 7) : Catch : End Try
                s.Cells(p2, 0).Value = $"  2학기 수업일수 소계 {s2Days}일"
                s.Cells(p2, 0).Font = semFont : s.Cells(p2, 0).ForeColor = Color.FromArgb(47, 111, 180)
                For c4 As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    s.Cells(p2, c4).Tag = "summary" : s.Cells(p2, c4).BackColor = semBg
                Next
                ' The annual total row sits directly below the 2학기 subtotal and shows the sum of
                ' both semesters.
                Dim p3 As Integer = p2 + 1
                If p3 >= s.RowCount Then s.RowCount = p3 + 1
                s.AddRows(p3, 1)
                Try : s.AddSpanCell(p3, 0, 1, 7) : Catch : End Try
                s.Cells(p3, 0).Value = $"  연간 수업일수 합계 {s1Days + s2Days}일"
                s.Cells(p3, 0).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                s.Cells(p3, 0).ForeColor = Color.FromArgb(192, 57, 43)
                For c5 As Integer = 0 To Math.Min(COL_BIGO, s.ColumnCount - 1)
                    s.Cells(p3, c5).Tag = "summary" : s.Cells(p3, c5).BackColor = Color.FromArgb(245, 245, 245)
                Next
            End If


        Catch ex As Exception
            ' Any error is only written to debug output. Rows already inserted before the failure
            ' stay in the sheet.
            Debug.WriteLine("InsertSemesterSummaryRows 오류: " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
