' Handles the school-schedule grid on fpHaksa. It saves and loads numbered plan variants as
' settings, shows semester ranges and school-day totals, and checks dates before RecalcAll runs.
' It also adds and removes holidays and builds a printable HTML page of weekly school days. The
' grid's rows 1–10 hold the schedule items: column 2 is the date, column 1 the weekday, and the
' checkboxes sit at rows 7 and 8 of column 0. Every routine here reads or writes that same layout.
' Editing, holiday changes, dialog results and web imports all end in RecalcAll or LoadData.
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.Utils
Imports System.Text
Imports DevExpress.Utils.VisualEffects
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType


Namespace Forms
Partial Public Class HaksaForm
    Inherits EduXtraForm

    ' ── 공통 변수 ─────────────────────────────────────────────

    '==========================================================
    ' 2. 플랜 저장/로드
    '==========================================================
    Private Sub SavePlanToDb(planNo As Integer)
        ' Builds 12 pipe-joined fields: ten dates from column 2 of rows 1–10, then the two
        ' checkbox flags. LoadPlanFromDb reads the fields back by position, so their order must
        ' stay in step with it. Any exception is swallowed, so a failed save shows nothing to the
        ' user.
        Try
            Dim sv = fpHaksa.ActiveSheet
            Dim vals As New List(Of String)
            For i As Integer = 0 To 9
                vals.Add(SafeGet(sv, i + 1, 2))
            Next

            ' A checkbox that is Nothing or False is stored as "0". A value that CBool cannot
            ' convert throws, and the empty Catch then abandons the whole save.
            Dim chk1 = If(sv.Cells(7, 0).Value IsNot Nothing AndAlso CBool(sv.Cells(7, 0).Value), "1", "0")
            Dim chk2 = If(sv.Cells(8, 0).Value IsNot Nothing AndAlso CBool(sv.Cells(8, 0).Value), "1", "0")
            vals.Add(chk1) : vals.Add(chk2)

            ' Each grade keeps its own plans. For example, thak=3 and planNo=2 give the key
            ' "학사일정_3학년_2안".
            Dim key = $"학사일정_{thak}학년_{planNo}안"
            Data.EasyEduDb.SetSetting(key, String.Join("|", vals))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors SavePlanToDb field by field. A missing setting returns at once and leaves the grid
    ''' untouched.
    ''' </summary>
    Private Sub LoadPlanFromDb(planNo As Integer)
        Try
            Dim key = $"학사일정_{thak}학년_{planNo}안"
            Dim val = Data.EasyEduDb.GetSetting(key, "")
            If val = "" Then Return

            Dim parts = val.Split("|"c)
            Dim sv = fpHaksa.ActiveSheet
            ' The bound follows the stored field count. A value with only 6 fields restores
            ' indexes 0–5 and leaves later rows as they are.
            For i As Integer = 0 To Math.Min(9, parts.Length - 1)
                ' Field 4 is saved but never restored, so row 5 keeps whatever it currently holds.
                If i = 4 Then Continue For  ' 행5 스킵
                sv.Cells(i + 1, 2).Value = parts(i)
                ' The weekday column is refreshed per row so it matches the restored date.
                UpdateDayOfWeek(i + 1)
            Next
            ' The flags are optional, so a shorter stored string still loads. Only "1" gives True;
            ' any other text gives False.
            If parts.Length > 10 Then sv.Cells(7, 0).Value = (parts(10) = "1")
            If parts.Length > 11 Then sv.Cells(8, 0).Value = (parts(11) = "1")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The active plan gets the darker blue. If currentPlan is outside 1–3, all three buttons stay
    ''' light.
    ''' </summary>
    Private Sub UpdatePlanButtons()
        btn1An.BackColor = If(currentPlan = 1,
            Color.FromArgb(30, 150, 220),
            Color.FromArgb(100, 180, 220))
        btn2An.BackColor = If(currentPlan = 2,
            Color.FromArgb(30, 150, 220),
            Color.FromArgb(100, 180, 220))
        btn3An.BackColor = If(currentPlan = 3,
            Color.FromArgb(30, 150, 220),
            Color.FromArgb(100, 180, 220))
    End Sub

    '==========================================================
    ' 7. 푸터 + 수업일수
    '==========================================================
    Private Sub UpdateFooter()
        Dim sv = fpHaksa.ActiveSheet
        ' tyear must convert to an Integer; nothing here catches a failure.
        Dim iYear As Integer = CInt(tyear)

        ' 2026.03.01 형태 표시
        Dim d_start1 As String = iYear & ".03.01"
        ' Semester 1 ends at row 3's date, but the footer shows row 5 when it is filled. Semester
        ' 2 starts at row 6, or at row 4 when row 6 is blank.
        Dim d_end1 As String = SafeGet(sv, 3, 2)
        Dim d_start2 As String = SafeGet(sv, 6, 2)
        If d_start2 = "" Then d_start2 = SafeGet(sv, 4, 2)
        Dim n_year As Integer = iYear + 1
        ' The school year ends on the last day of February of the next year. For example, tyear
        ' 2027 gives n_year 2028, a leap year, so the end is "2028.02.29".
        Dim d_end2 As String = n_year & ".02." & If(DateTime.IsLeapYear(n_year), "29", "28")
        Dim d_end1Show As String = SafeGet(sv, 5, 2)
        If d_end1Show = "" Then d_end1Show = d_end1

        footerLabel.Text = $"  1학기: {d_start1} - {d_end1Show}  |  2학기: {d_start2} - {d_end2}"

        ' 수업일수 계산
        If lblHaksaInfo IsNot Nothing Then
            ' Index g-1 holds grade g. Totals are semester 1 plus semester 2 from days1Arr and
            ' days2Arr.
            Dim total(5) As Integer
            Dim s1(5) As Integer, s2(5) As Integer
            Dim satCount(5) As Integer
            For g = 1 To 6
                s1(g - 1) = days1Arr(g - 1)
                s2(g - 1) = days2Arr(g - 1)
                total(g - 1) = s1(g - 1) + s2(g - 1)
                If saturdayEventCache IsNot Nothing AndAlso saturdayEventCache.ContainsKey(g) Then
                    satCount(g - 1) = saturdayEventCache(g).Count
                End If
            Next

            ' 1~6학년 수업일수: 모두 같으면 한 줄, 다르면 학년별 표시
            Dim totalStr As String
            ' Only grades 2–5 (indexes 1–4) are compared; grades 1 and 6 always get their own
            ' bracket. For example, totals 190,191,191,191,191,189 give "[1학년:190일] [2~5학년:191일]
            ' [6학년:189일]".
            If total(1) = total(2) AndAlso total(1) = total(3) AndAlso total(1) = total(4) Then
                totalStr = $"[1학년:{total(0)}일] [2~5학년:{total(1)}일] [6학년:{total(5)}일]"
            Else
                ' This branch shows each grade's own total in the per-grade text.
                totalStr = $"[1학년:{total(0)}일] [2학년:{total(1)}일] [3학년:{total(2)}일] [4학년:{total(3)}일] [5학년:{total(4)}일] [6학년:{total(5)}일]"
            End If

            ' 토요행사 비고
            Dim satNote As String = ""
            ' Each grade's event table is scanned for rows whose "날짜" parses to a Saturday. A
            ' failure for one grade is swallowed, so the other grades are still listed.
            For g = 1 To 6
                Try
                    Dim dt = Data.EasyEduDb.Get학년행사(g)
                    If dt IsNot Nothing Then
                        For Each dr As DataRow In dt.Rows
                            Dim dv As Date
                            If Date.TryParse(dr("날짜").ToString, dv) AndAlso dv.DayOfWeek = DayOfWeek.Saturday Then
                                satNote &= $"  · {g}학년 {dv:yyyy-MM-dd}(토) {dr("행사명")}" & Environment.NewLine
                            End If
                        Next
                    End If
                Catch
                End Try
            Next

            Dim infoText = "1~6학년 수업일수" & Environment.NewLine & totalStr

            ' The note block is added only when at least one Saturday event was found. TrimEnd
            ' drops the last line break.
            If satNote <> "" Then
                infoText &= Environment.NewLine & Environment.NewLine & "참고: 학년 토요행사" & Environment.NewLine & satNote.TrimEnd()
            End If

            lblHaksaInfo.Text = infoText
        End If
    End Sub

    '==========================================================
    ' 8. 계산하기
    '==========================================================
    Private Sub OnCalcToggleClick(sender As Object, e As EventArgs) Handles btnCalc.Click
        ' The button stays disabled while the checks run. Finally turns it back on even after the
        ' early Returns below.
        btnCalc.Enabled = False
        Try
            ' Holidays are reloaded and holidayDates rebuilt before the overlap check reads that
            ' set.
            LoadGonghyu()
            RebuildHolidayDates()

            ' 비어있으면 겨울방학식/겨울개학식을 종업식(졸업식) 날짜로 채우기
            FillEmptyWinterDate(6)
            FillEmptyWinterDate(7)

            Dim sv = fpHaksa.ActiveSheet
            ' Rows 1–10 are checked except row 5. The first Sunday, Saturday or holiday hit shows
            ' a message and returns without RecalcAll.
            For i = 0 To 9
                If i = 4 Then Continue For  ' 행5 스킵
                Dim row = i + 1
                Dim colA = SafeGet(sv, row, 1)
                If colA = "일" Then
                    Utils.EduMsg.Show(haksaItems(i) & "이 일요일입니다.", "입력확인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                If colA = "토" Then
                    Utils.EduMsg.Show(haksaItems(i) & "이 토요일입니다.", "입력확인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
                ' 겨울방학식(6)·겨울개학식(7)은 공휴일 겹침 허용
                If i = 6 OrElse i = 7 Then Continue For
                Dim dateStr = SafeGet(sv, row, 2)
                Dim d As Date
                ' A date that does not parse passes this check silently.
                If TryParseKoreanDate(dateStr, d) AndAlso holidayDates.Contains(d) Then
                    Utils.EduMsg.Show(haksaItems(i) & "(" & d.ToString("yyyy.MM.dd") & ")이 공휴일과 겹칩니다.",
                                    "입력확인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return
                End If
            Next
            RecalcAll()
        Finally
            btnCalc.Enabled = True
        End Try
    End Sub

    '==========================================================
    ' 빈 겨울방학식/겨울개학식 채우기
    '==========================================================
    Private Sub FillEmptyWinterDate(itemIdx As Integer)
        ' A value shorter than 10 characters counts as empty. "2027.01.05" is kept, but "2027.1.5"
        ' is replaced.
        Dim sv = fpHaksa.ActiveSheet
        Dim row = itemIdx + 1
        Dim dateStr = SafeGet(sv, row, 2)
        If dateStr.Trim() <> "" AndAlso dateStr.Length >= 10 Then Return

        Dim itemName = If(itemIdx = 6, "겨울방학식", "겨울개학식")
        Utils.EduMsg.Show(itemName & "이 비어 종업식(졸업식) 날짜로 채웁니다.", "학사일정", MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' 종업식(졸업식) 행의 날짜+요일 가져오기
        Dim linkRow = If(thak = 6, 8, 9)
        Dim linkDateRow = linkRow + 1
        ' Copying the weekday along with the date keeps column 1 in step, so the caller's weekend
        ' check sees the copied day.
        sv.Cells(row, 2).Value = SafeGet(sv, linkDateRow, 2)
        sv.Cells(row, 1).Value = SafeGet(sv, linkDateRow, 1)
    End Sub

    Private Sub OnGradeChanged(sender As Object, e As EventArgs) Handles cboGrade.SelectedIndexChanged
    End Sub

    '==========================================================
    ' 9. 공휴일 추가/삭제
    '==========================================================
    Private Sub OnAddHoliday(sender As Object, e As EventArgs) Handles btnAddHoliday.Click
        ' The new row starts as January 1 of tyear with no name; the user edits it afterwards.
        Dim iYear As Integer = CInt(tyear)
        AddGonghyuRow(iYear & ".01.01", "")
        ' ── 자동 재계산 ──
        RecalcAll()
    End Sub

    ''' <summary>
    ''' Deletes the row under the cursor, then renumbers column 0 from 1. holidayDates is rebuilt
    ''' before RecalcAll so the removed date no longer counts.
    ''' </summary>
    Private Sub OnDelHoliday(sender As Object, e As EventArgs) Handles btnDelHoliday.Click
        Dim sv = fpGonghyu.ActiveSheet
        If sv.RowCount = 0 Then Return
        ' 커서 위치 행 삭제 (범위 벗어나면 마지막 행으로 클램프 — 예외 방지)
        Dim idx As Integer = sv.ActiveRowIndex
        If idx < 0 OrElse idx >= sv.RowCount Then idx = sv.RowCount - 1
        sv.Rows.Remove(idx, 1)
        For i = 0 To sv.RowCount - 1
            sv.Cells(i, 0).Value = i + 1
        Next
        RebuildHolidayDates()
        ' ── 자동 재계산 ──
        RecalcAll()
    End Sub
    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        ' Opens the save-history viewer for the "학사일정" records.
        Modules.저장이력.보기(Me, "학사일정", "학사일정 저장 이력")
    End Sub
    Private Sub OnSaveClick(sender As Object, e As EventArgs) Handles btnSave.Click
        SaveWithNotify()
    End Sub

    '==========================================================
    ' 수업일수 문서 미리보기
    '==========================================================
    Private Sub OnHtmlPreviewClick(sender As Object, e As EventArgs) Handles btnHtmlPreview.Click
        ' Any failure to open the preview is shown as a message instead of being raised.
        Try
            OutputHubForm.문서로열기(Me, "haksadoc", "", 0, 0, "", "")
        Catch ex As Exception
            Utils.EduMsg.Show("미리보기를 열지 못했습니다: " & ex.Message, "수업일수 미리보기",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '==========================================================
    ' 1·2학기 수업일수를 한눈에 보는 HTML 표(= 인쇄 문서) 생성 → 임시 파일 경로 반환
    Friend Function BuildSusilsuHtml() As String
        ' An empty string means there is nothing to print. Only fpCalendar is checked here; if
        ' fpCalendar2 has no sheet, its column simply comes out empty.
        If fpCalendar.Sheets.Count = 0 OrElse fpCalendar.ActiveSheet.RowCount = 0 Then Return ""

        Dim b As New System.Text.StringBuilder
        b.AppendLine("<!DOCTYPE html><html lang='ko'><head><meta charset='utf-8'>")
        b.AppendLine("<title>연간 수업일수 (1·2학기 주별)</title><style>")
        b.AppendLine("body{font-family:'맑은 고딕',sans-serif;margin:18px;color:#222;background:#fff}")
        b.AppendLine("h1{font-size:19px;margin:0 0 4px}")
        b.AppendLine(".sub{font-size:13px;color:#556;margin:0 0 12px;font-weight:bold}")
        b.AppendLine(".wrap{display:flex;gap:18px;align-items:flex-start}")
        b.AppendLine(".col{flex:1;min-width:0}")
        b.AppendLine("h2{font-size:15px;text-align:center;color:#1f6aa5;background:#eaf3fb;border:1px solid #cfe1f2;border-radius:6px;padding:7px;margin:0 0 8px}")
        b.AppendLine("table{width:100%;border-collapse:collapse;font-size:12px}")
        b.AppendLine("th,td{border:1px solid #b9cfe4;padding:4px 3px;text-align:center;white-space:nowrap}")
        b.AppendLine("th{background:#2f82c3;color:#fff;font-weight:bold}")
        b.AppendLine("td.hol{background:#fde3e3;color:#c00;font-weight:bold}") ' 공휴일(빨강)
        b.AppendLine("td.sum{font-weight:bold;color:#1f6aa5}") ' 소계·합계
        b.AppendLine("tr.vac td{background:#eef2f7;color:#4a5568;font-weight:bold;letter-spacing:1px}") ' 방학 구간
        b.AppendLine("@media print{body{margin:6px} .wrap{gap:10px} h1{font-size:16px}}")
        b.AppendLine("</style></head><body>")

        ' School name and labels are escaped; gYear and 표시학년 are inserted as they are.
        b.AppendLine("<div class='sub'>" & HtmlEsc(AppSettings.gSchool) & " · " & AppSettings.gYear & "학년도 · " & 표시학년 & "학년 &nbsp;|&nbsp; " &
                     HtmlEsc(lbl1HakkiCal.Text) & " &nbsp; " & HtmlEsc(lbl2HakkiCal.Text) & "</div>")
        b.AppendLine("<div class='wrap'>")
        ' The semester 1 calendar gets 여름방학 bands and the semester 2 calendar gets 겨울방학 bands,
        ' side by side in the flex wrapper.
        b.AppendLine("<div class='col'><h2>" & HtmlEsc(lbl1HakkiCal.Text) & "</h2>" & CalendarToHtml(fpCalendar, "여름방학") & "</div>")
        b.AppendLine("<div class='col'><h2>" & HtmlEsc(lbl2HakkiCal.Text) & "</h2>" & CalendarToHtml(fpCalendar2, "겨울방학") & "</div>")
        b.AppendLine("</div>")
        b.AppendLine(VacationSummaryHtml())
        b.AppendLine("</body></html>")

        ' A failure to create the folder is swallowed, and WriteAllText then throws if the folder
        ' is missing. The file name depends only on the grade, so each build overwrites that
        ' grade's earlier file.
        Dim dir As String = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "EasyEduHtml")
        Try : System.IO.Directory.CreateDirectory(dir) : Catch : End Try
        Dim path As String = System.IO.Path.Combine(dir, "수업일수_" & 표시학년 & "학년.html")
        ' UTF-8 here matches the meta charset written in the head.
        System.IO.File.WriteAllText(path, b.ToString(), System.Text.Encoding.UTF8)
        Return path
    End Function

    '==========================================================
    ' 여름·겨울·학년말 방학기간을 HTML 표로
    Private Function VacationSummaryHtml() As String
        Dim Sheet = fpHaksa.ActiveSheet
        ' Argument r is a haksaItems index; the date is read from row r+1, column 2. A date that
        ' does not parse becomes Date.MinValue, which the code below treats as "not set".
        Dim ReadStartDate As Func(Of Integer, Date) = Function(r As Integer) As Date
                                                          Dim dt As Date
                                                          Return If(Date.TryParse(SafeGet(Sheet, r + 1, 2).Trim(), dt), dt, Date.MinValue)
                                                      End Function
        Dim dSummerBegin = ReadStartDate(2) ' 여름방학식
        Dim dSummerHakky = ReadStartDate(3) ' 여름개학식
        Dim dWintBegin = ReadStartDate(6) ' 겨울방학식
        Dim dWintHakky = ReadStartDate(7) ' 겨울개학식
        Dim dGrad = ReadStartDate(9) ' 종업식(졸업식)

        Dim HtmlBuilder As New System.Text.StringBuilder

        Dim AppendHtmlRow = Sub(label As String, d1 As Date, d2 As Date, note As String)
                                ' Rows are skipped when either end is unset or the range is
                                ' reversed, so bad input drops the row rather than printing a
                                ' negative count.
                                If d1 = Date.MinValue OrElse d2 = Date.MinValue OrElse d2 < d1 Then Return
                                ' The count includes both the first and the last day. 07.25 ~
                                ' 08.23 gives 30일.
                                Dim n = (d2 - d1).Days + 1
                                HtmlBuilder.Append("<tr><td class='sum'>" & HtmlEsc(label) & "</td><td>" & d1.ToString("yyyy.MM.dd(ddd)") & " ~ " & d2.ToString("yyyy.MM.dd(ddd)") & "</td><td class='sum'>" & n & "일</td><td>" & HtmlEsc(note) & "</td></tr>")
                            End Sub

        If dSummerBegin > Date.MinValue AndAlso dSummerHakky > Date.MinValue Then
            ' The break runs from the day after the closing ceremony to the day before school
            ' reopens. For example, 07.24 and 08.26 give 07.25 ~ 08.25, which is 32일.
            AppendHtmlRow("여름방학", dSummerBegin.AddDays(1), dSummerHakky.AddDays(-1), "여름방학식 다음 날 ~ 개학식 전날")
        End If
        ' If both winter dates fall on the same day, they are excluded here before the shifted
        ' range could invert.
        If dWintBegin > Date.MinValue AndAlso dWintHakky > Date.MinValue AndAlso dWintHakky > dWintBegin Then
            AppendHtmlRow("겨울방학", dWintBegin.AddDays(1), dWintHakky.AddDays(-1), "겨울방학식 다음 날 ~ 개학식 전날")
        End If

        ' 학년 끝(종업식) ~ 학년도 마지막 날 (2월 말일)
        If dGrad > Date.MinValue Then
            ' Val gives 0 for non-numeric text, so nextY becomes 1. The end date then falls before
            ' the start, and AppendHtmlRow drops the row.
            Dim nextY As Integer = CInt(Val(tyear)) + 1
            ' DaysInMonth handles leap years, e.g. nextY 2028 gives 2028-02-29.
            Dim lastDay As Date = New Date(nextY, 2, Date.DaysInMonth(nextY, 2))
            AppendHtmlRow("학년말 방학", dGrad.AddDays(1), lastDay, "종업식 다음 날 ~ 학년도 끝")
        End If

        ' With no valid period, no heading or table is written at all.
        If HtmlBuilder.Length = 0 Then Return ""
        Return "<h2 style='margin:18px 0 8px'>방학</h2><table style='max-width:620px'><tr><th>구분</th><th>기간</th><th>일수</th><th>비고</th></tr>" & HtmlBuilder.ToString() & "</table>"
    End Function

    '==========================================================
    ' 달력 시트 한 장을 주 단위 HTML 표 조각으로 변환
    '==========================================================
    Private Function CalendarToHtml(fp As FpSpread, vacName As String) As String
        ' Works in passes. First it labels each row with its section. Next it sorts rows into week
        ' rows, vacation-band rows and the subtotal row. Then it groups consecutive weeks of one
        ' section. Last it writes the table.
        If fp.Sheets.Count = 0 Then Return ""
        Dim sv = fp.ActiveSheet
        Dim nc = sv.ColumnCount
        Dim nr = sv.RowCount
        Dim sb As New System.Text.StringBuilder

        sb.Append("<table><tr>")
        For col = 0 To nc - 1
            Dim h As String = ""
            ' Header text comes from the first column-header row; a cell that cannot be read
            ' leaves an empty th.
            Try : h = Convert.ToString(sv.ColumnHeader.Cells(0, col).Value) : Catch : End Try
            sb.Append("<th>" & HtmlEsc(h) & "</th>")
        Next
        sb.Append("</tr>")

        ' 컬럼: 0=구분, nc-1=수업일수 합계
        Dim iDays As Integer = Math.Max(0, nc - 2) ' 주별 수업일수 열
        Dim iRange As Integer = If(nc > 2, 2, 0) ' 방학 기간 텍스트 열

        ' 각 행의 구분 라벨
        Dim rowSection(Math.Max(0, nr - 1)) As String
        Dim sectCur As String = ""
        For r = 0 To nr - 1
            Dim c0 As String = ""
            Try : c0 = Convert.ToString(sv.Cells(r, 0).Value) : Catch : End Try
            c0 = (If(c0, "")).Trim()
            ' The last non-blank label carries down: "3월" followed by blank rows labels those rows
            ' "3월" too. Subtotal rows never change the current section.
            If c0 <> "" AndAlso Not c0.Contains("소계") Then sectCur = c0
            rowSection(r) = sectCur
        Next

        Dim SelectedRows As New List(Of Integer) ' 주 행 인덱스
        Dim Labels As New Dictionary(Of Integer, String) ' 주 순번 → 그 앞에 넣을 방학 구간
        Dim sumRow As Integer = -1 ' 소계 행 인덱스(-1=없음)
        ' 방학 구간 시작·끝 날짜
        Dim SortKey As String = "", Title As String = "", IsLoaded As Boolean = False
        ' A queued vacation band is keyed by the number of weeks selected so far, so it is printed
        ' just before the next week row, or after the last week row.
        Dim FlushLabel = Sub()
                             If IsLoaded Then
                                 Labels(SelectedRows.Count) = vacName & " " & SortKey & " ~ " & Title
                                 IsLoaded = False
                             End If
                         End Sub
        For r = 0 To nr - 1
            Dim c0 As String = ""
            Try : c0 = Convert.ToString(sv.Cells(r, 0).Value) : Catch : End Try
            Dim c0s As String = If(c0, "")
            ' A subtotal row first places any pending band. If there are several subtotal rows,
            ' the last one wins.
            If c0s.Contains("소계") Then
                FlushLabel() : sumRow = r
            Else
                Dim dn As Integer
                Dim dTxt As String = ""
                Try : dTxt = Convert.ToString(sv.Cells(r, iDays).Value) : Catch : End Try
                ' Only rows with a positive integer day count become printed weeks. Other rows
                ' count only for their vacation text.
                If Integer.TryParse((If(dTxt, "")).Trim(), dn) AndAlso dn > 0 Then
                    FlushLabel() : SelectedRows.Add(r)
                Else
                    Dim hv As String = "" : Try : hv = Convert.ToString(sv.Cells(r, iRange).Value) : Catch : End Try
                    hv = (If(hv, "")).Trim()
                    If hv <> "" Then
                        ' "07.25-08.23" gives start "07.25" and end "08.23". Over several band
                        ' rows, the start is kept from the first and the end from the last. Text
                        ' without a dash uses the same value for both.
                        Dim q = hv.Split("-"c) ' "시작-끝" 기간
                        If Not IsLoaded Then SortKey = q(0).Trim() : IsLoaded = True
                        Title = If(q.Length > 1, q(1).Trim(), q(0).Trim())
                    End If
                End If
            End If
        Next
        ' A band after the last week gets key SelectedRows.Count and is printed after the final
        ' week row.
        FlushLabel()

        ' Without week rows nothing is printed, even if a subtotal row exists.
        If SelectedRows.Count = 0 Then Return ""

        ' These arrays are indexed by week position. Only the first week of a group has segMerge
        ' set, together with its length and day sum.
        Dim segMerge(SelectedRows.Count - 1) As Boolean, segRow(SelectedRows.Count - 1) As Integer, segDays(SelectedRows.Count - 1) As Integer

        Dim rr As Integer = 0
        While rr < SelectedRows.Count
            Dim sec As String = rowSection(SelectedRows(rr))
            Dim len As Integer = 1
            Dim dsum As Integer = 0 : Dim dv0 As Integer : Integer.TryParse(Convert.ToString(sv.Cells(SelectedRows(rr), iDays).Value).Trim(), dv0) : dsum += dv0

            Dim k As Integer = rr + 1
            ' A group ends where the section changes or a band is queued before week k. For
            ' example, sections A,A,A,B with a band at key 2 give groups [0–1], [2] and [3].
            While k < SelectedRows.Count AndAlso rowSection(SelectedRows(k)) = sec AndAlso Not Labels.ContainsKey(k)
                Dim dv As Integer : Integer.TryParse(Convert.ToString(sv.Cells(SelectedRows(k), iDays).Value).Trim(), dv) : dsum += dv
                len += 1
                k += 1
            End While

            segMerge(rr) = True : segRow(rr) = len : segDays(rr) = dsum
            rr = k
        End While

        ' 같은 구분의 연속 주 행을 rowspan 으로 묶어 표시
        For mi = 0 To SelectedRows.Count - 1
            Dim r As Integer = SelectedRows(mi)
            ' A band row spans all nc columns and goes just before the week it was keyed to.
            If Labels.ContainsKey(mi) Then sb.Append("<tr class='vac'><td colspan='" & nc & "'>" & HtmlEsc(Labels(mi)) & "</td></tr>")
            sb.Append("<tr>")
            For c = 0 To nc - 1
                If c = 0 Then ' 구분
                    If segMerge(mi) Then
                        sb.Append("<td class='sum'" & If(segRow(mi) > 1, " rowspan='" & segRow(mi) & "'", "") & ">" & HtmlEsc(rowSection(r)) & "</td>")
                    End If
                ElseIf c = nc - 1 Then ' 수업일수 합계
                    If segMerge(mi) Then
                        sb.Append("<td class='sum'" & If(segRow(mi) > 1, " rowspan='" & segRow(mi) & "'", "") & ">" & segDays(mi) & "</td>")
                    End If
                Else
                    Dim word = "" : Try : word = Convert.ToString(sv.Cells(r, c).Value) : Catch : End Try
                    Dim cls = ""
                    Try
                        Dim bk = sv.Cells(r, c).BackColor
                        ' A reddish background marks a holiday cell. For example, RGB(255,200,200)
                        ' matches, while white RGB(255,255,255) fails on G and B.
                        If bk <> Color.Empty AndAlso bk.R > 230 AndAlso bk.G < 235 AndAlso bk.B < 235 Then cls = " class='hol'"
                    Catch : End Try
                    sb.Append("<td" & cls & ">" & HtmlEsc((If(word, "")).Trim()) & "</td>")
                End If
            Next
            sb.Append("</tr>")
        Next
        If Labels.ContainsKey(SelectedRows.Count) Then sb.Append("<tr class='vac'><td colspan='" & nc & "'>" & HtmlEsc(Labels(SelectedRows.Count)) & "</td></tr>")
        ' The subtotal row is copied cell by cell, all with the sum style, after any trailing
        ' band.
        If sumRow >= 0 Then
            sb.Append("<tr>")
            For c = 0 To nc - 1
                Dim v As String = "" : Try : v = Convert.ToString(sv.Cells(sumRow, c).Value) : Catch : End Try
                sb.Append("<td class='sum'>" & HtmlEsc((If(v, "")).Trim()) & "</td>")
            Next
            sb.Append("</tr>")
        End If
        sb.Append("</table>")
        Return sb.ToString()
    End Function

    ' 최소 HTML 이스케이프 (제목·라벨용)
    Private Shared Function HtmlEsc(s As String) As String
        If s Is Nothing Then Return ""
        ' "&" is replaced first so the entities added by the later replacements are not escaped
        ' again. Quotes are left as they are.
        Return s.Replace("&", "&amp;").Replace("<", "&lt;").Replace(">", "&gt;")
    End Function

    '==========================================================
    ' 중간크기: 앱 폼 그대로 표시 + "참고자료 가져오기" 버튼
    '==========================================================
    Private Sub OnOtherSchoolClick(sender As Object, e As EventArgs) Handles btnOtherSchool.Click
        Try
            ' ── 교무연구 모드: 자료 참고 전 현재 데이터 자동 저장 ──
            If AppSettings.Is교무연구() Then
                Try : SaveAll() : Catch : End Try
            End If

            Dim dlg As New HaksaRefForm()
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Location = Me.Location
            ' The dialog takes this form's position and size, so it opens exactly over it.
            dlg.Size = Me.Size
            dlg.ShowDialog(Me)
            ' The grid is reloaded and recalculated only when the dialog reports Applied. A recalc
            ' failure is ignored, so the loaded data stays on screen.
            If dlg.Applied Then
                LoadData()
                Try : RecalcAll() : Catch : End Try
            End If
        Catch ex As Exception
            Utils.EduMsg.Show("참고자료 창을 열지 못했습니다: " & ex.Message, "오류",
                         MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '==========================================================
    ' 자동으로 짜기
    '==========================================================
    Private Sub OnAutoDraftClick(sender As Object, e As EventArgs) Handles btnAutoDraft.Click
        Try
            ' ── 교무연구 모드: 자료 참고 전 현재 데이터 자동 저장 ──
            If AppSettings.Is교무연구() Then
                Try : SaveAll() : Catch : End Try
            End If

            ' Follows the same flow as OnOtherSchoolClick; only the True constructor argument and
            ' the error text differ.
            Dim dlg As New HaksaRefForm(True)
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Location = Me.Location
            dlg.Size = Me.Size
            dlg.ShowDialog(Me)
            If dlg.Applied Then
                LoadData()
                Try : RecalcAll() : Catch : End Try
            End If
        Catch ex As Exception
            Utils.EduMsg.Show("자동으로 짜기 창을 열지 못했습니다: " & ex.Message, "오류",
                             MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '==========================================================
    ' ★ 홈페이지에서 짜기 — 여섯 자리 번호로 홈페이지 안 결과 가져오기
    '==========================================================
    Private Sub OnWebDraftClick(sender As Object, e As EventArgs) Handles btnWebDraft.Click
        ' The entered text is passed on unchanged; this handler does not check the number.
        Dim num As String = DevExpress.XtraEditors.XtraInputBox.Show(
            "홈페이지 「학사일정 미리 짜보기」가 드린 여섯 자리 번호를 넣으세요.",
            "홈페이지에서 가져오기", "")
        WebDraft가져오기(num, False)
    End Sub
End Class
End Namespace
