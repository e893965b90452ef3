' Loads and edits a school-calendar screen built on FarPoint spread controls: a ten-row academic
' schedule grid, a holiday list and calendar grids. LoadData fills the schedule from EasyEduDb. It
' then fills the holiday list from the database or, failing that, from EasyEduWebApi, and calls
' RecalcAll last. Each parsable holiday date also goes into holidayDates, which the date picker
' and 달력공휴일 read. Before a schedule date changes, the old value is snapshotted into prevDateValues
' and prevDayValues so 학년도밖이면되돌림 and 순서틀리면되돌림 can restore it; 조용히검사 silences their dialogs during
' the built-in self-test.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
#Disable Warning BC42105 ' 함수가 모든 코드 경로에 대한 값을 반환하지 않습니다.
#Disable Warning BC42105 ' 함수가 모든 코드 경로에 대한 값을 반환하지 않습니다.
Partial Public Class HaksaForm
    Inherits EduXtraForm

    ' 날짜 변경 전 값 (되돌리기용) — 항목idx 0~9 → 행 1~10

    ' ★ 겨울방학/개학 체크해제→재설정을 위한 임시저장

    ' ▶ 표시 전용 (삭제/변경 금지): 법정공휴일 판별용

    ' ▶ 표시 전용: 삭제/변경 금지 — 학교 전용 휴업일 키워드

    ' ▶ 표시 전용: 삭제/변경 금지 — 학교 전용 휴업일 색상

    ' ▶ 표시 전용: 삭제/변경 금지 — 분류 함수: 법정공휴일이면 True
    Private Shared Function IsOfficialHoliday(ByVal name As String) As Boolean
        ' Matching is by substring, so a name only needs to contain one officialHolidays entry; a
        ' Nothing name would throw here, which IsSchoolClosure prevents by checking first.
        For Each h As String In officialHolidays
            If name.Contains(h) Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' Official holidays win over closure keywords: a name containing both kinds of word returns
    ''' False, so it keeps the ordinary red styling.
    ''' </summary>
    Public Shared Function IsSchoolClosure(ByVal name As String) As Boolean
        If String.IsNullOrWhiteSpace(name) Then Return False
        If IsOfficialHoliday(name) Then Return False
        For Each w As String In schoolClosureWords
            If name.Contains(w) Then Return True
        Next
        Return False
    End Function

    ' ▶ 표시 전용: 삭제/변경 금지 — (Spreadsheet) 공휴일 행 색상 + 굵게
    '   학교 전용 휴업일이면 고유색 + 굵게, 법정공휴일이면 기존(빨간색) + 일반
    Private Sub ApplyGonghyuRowColor(s As FarPoint.Win.Spread.SheetView, r As Integer, name As String)
        ' School closures get SCHOOL_CLOSURE_COLOR on columns 1 to 3 and bold. Other holidays get
        ' black on the date in column 1, red on column 2 and a darker red (192,0,0) on the name in
        ' column 3, all at regular weight.
        Dim school As Boolean = IsSchoolClosure(name)
        Dim colBefore As Color = If(school, SCHOOL_CLOSURE_COLOR, Color.Red)
        Dim colOrig As Color   = If(school, SCHOOL_CLOSURE_COLOR, Color.FromArgb(192, 0, 0))
        s.Cells(r, 2).ForeColor = colBefore
        s.Cells(r, 3).ForeColor = colOrig
        s.Cells(r, 1).ForeColor = If(school, SCHOOL_CLOSURE_COLOR, Color.Black)

        Dim bf As Font = GonghyuBaseFont(s)
        Dim fstyle As FontStyle = If(school, FontStyle.Bold, FontStyle.Regular)
        ' Font creation failures are swallowed, leaving the colours applied and the previous fonts
        ' in place.
        Try
            s.Cells(r, 1).Font = New Font(bf, fstyle)
            s.Cells(r, 2).Font = New Font(bf, fstyle)
            s.Cells(r, 3).Font = New Font(bf, fstyle)
        Catch
        End Try
    End Sub

    ' ▶ 표시 전용: 삭제/변경 금지 — 동적 행 재적용 시 기준 폰트 취득
    Private Function GonghyuBaseFont(s As FarPoint.Win.Spread.SheetView) As Font
        ' Prefers the sheet's default style font; if that is missing or throws, falls back to the
        ' control's font and, if that is Nothing too, builds a new 10-point font.
        Try
            ' spread 기본 폰트를 기준으로
            If s.DefaultStyle IsNot Nothing AndAlso s.DefaultStyle.Font IsNot Nothing Then
                Return s.DefaultStyle.Font
            End If
        Catch
        End Try
        Return If(fpGonghyu.Font, New System.Drawing.Font("맑은 고딕", 10.0F))   ' ★ 기존 폰트 유지
    End Function

    ''' <summary>
    ''' Label text comes from the share record for key "haksa". A record without a share or with an
    ''' empty Sharer shows the not-yet-shared text, and any exception blanks the label.
    ''' </summary>
    Private Sub UpdateLastSaver()
        If lblLastSaver Is Nothing Then Return
        Try
            Dim info = SchoolShareState.GetShareInfo("haksa")
            If info IsNot Nothing AndAlso info.HasShare AndAlso info.Sharer <> "" Then
                lblLastSaver.Text = "학교자료 웹최종저장: " & info.Sharer & "  " & info.Stamp & "  "
            Else
                lblLastSaver.Text = "학교자료 웹최종저장: 아직 학교 공유 없음  "
            End If
        Catch
            lblLastSaver.Text = ""
        End Try
    End Sub

    ''' <summary>
    ''' Only the date column (2) of rows 1 to 10 is tracked, with row r mapping to item index r-1;
    ''' the snapshot taken here is what the revert functions write back if the new value fails.
    ''' </summary>
    Private Sub OnHaksaEnterCell(sender As Object, ev As EnterCellEventArgs) Handles fpHaksa.EnterCell
        If ev.Column <> 2 OrElse ev.Row < 1 Then Return
        Dim itemIdx As Integer = ev.Row - 1
        If itemIdx < 0 OrElse itemIdx > 9 Then Return
        Dim s As SheetView = fpHaksa.ActiveSheet
        prevDateValues(itemIdx) = SafeGet(s, ev.Row, 2)
        prevDayValues(itemIdx) = SafeGet(s, ev.Row, 1)
    End Sub

    ''' <summary>
    ''' Calls UpdateDayOfWeek for the row when focus leaves a date cell; row numbers past 10 are not
    ''' filtered here.
    ''' </summary>
    Private Sub OnHaksaLeaveCell(sender As Object, ev As LeaveCellEventArgs) Handles fpHaksa.LeaveCell
        If ev.Column <> 2 OrElse ev.Row < 1 Then Return
        UpdateDayOfWeek(ev.Row)
    End Sub

    ''' <summary>
    ''' On every resize, column widths are refit before row styles are reapplied.
    ''' </summary>
    Private Sub OnHaksaResize(sender As Object, e As EventArgs) Handles fpHaksa.Resize
        AutoFitHaksaColumns()
        SetupHaksaRowStyles()
    End Sub

    Private Sub OnGonghyuResize(sender As Object, e As EventArgs) Handles fpGonghyu.Resize
        AutoFitGonghyuColumns()
    End Sub

    ''' <summary>
    ''' Both calendar spreads share this handler, so the sender decides which one is refit.
    ''' </summary>
    Private Sub OnCalendarResize(sender As Object, e As EventArgs) Handles fpCalendar.Resize, fpCalendar2.Resize
        AutoFitCalendarColumns(CType(sender, FarPoint.Win.Spread.FpSpread))
    End Sub

    ''' <summary>
    ''' A single date cell type is shared by the date cells of rows 1 to 10 except row 5; its
    ''' spin-button editor shows yyyy.MM.dd and is bounded by the school year when 학년도범위 succeeds.
    ''' If the range throws, the cells keep no minimum or maximum.
    ''' </summary>
    Private Sub InitHaksaGrid()
        Dim haksaSheet As SheetView = fpHaksa.ActiveSheet

        Dim calDateType As New DateTimeCellType()
        calDateType.DateTimeFormat = DateTimeFormat.UserDefined
        calDateType.UserDefinedFormat = "yyyy.MM.dd"
        calDateType.Calendar = New System.Globalization.GregorianCalendar()
        calDateType.SpinButton = True
        CType(calDateType, EditBaseCellType).DropDownButton = False
        CType(calDateType, EditBaseCellType).EnableSubEditor = False
        Try
            Dim d0 As DateTime, d1 As DateTime
            학년도범위(d0, d1)
            calDateType.MinimumDate = d0
            calDateType.MaximumDate = d1
        Catch
        End Try

        Dim ri As Integer
        For ri = 1 To 10
            If ri <> 5 Then
                haksaSheet.Cells(ri, 2).CellType = calDateType
            End If
        Next

        ' Column 0 of rows 1 to 10 shows haksaItems in order, the same index-to-row mapping the
        ' load and validation code relies on.
        Dim hi As Integer
        For hi = 0 To 9
            haksaSheet.Cells(hi + 1, 0).Value = haksaItems(hi)
        Next

        Try
            haksaSheet.Columns(2).Font = New Font("맑은 고딕", 12, FontStyle.Bold)   ' ★ 기존 폰트 유지
        Catch
        End Try

        ' Row 5 (item index 4) has no date editor; it is styled black and bold and its date cell
        ' is locked, and the default-date, double-click and self-test paths all skip it.
        Dim ci As Integer
        For ci = 0 To 2
            haksaSheet.Cells(5, ci).ForeColor = Color.Black
            If ci = 2 Then
                haksaSheet.Cells(5, ci).Font = New Font("맑은 고딕", 12, FontStyle.Bold)   ' ★ 기존 폰트 유지
            Else
                haksaSheet.Cells(5, ci).Font = New Font("맑은 고딕", 10, FontStyle.Bold)   ' ★ 기존 폰트 유지
            End If
        Next
        haksaSheet.Cells(5, 2).Locked = True

        ' Rows 7 and 8 carry the winter-vacation and winter-opening checkboxes, both starting
        ' checked and unlocked so OnWinterCheckChanged can clear or restore those dates.
        Dim cV As New CheckBoxCellType()
        cV.Caption = " 겨울방학식"
        haksaSheet.Cells(7, 0).CellType = cV
        haksaSheet.Cells(7, 0).Value = True
        haksaSheet.Cells(7, 0).Locked = False

        Dim cO As New CheckBoxCellType()
        cO.Caption = " 겨울개학식"
        haksaSheet.Cells(8, 0).CellType = cO
        haksaSheet.Cells(8, 0).Value = True
        haksaSheet.Cells(8, 0).Locked = False

        ' Default dates are written last so UpdateDayOfWeek runs against cells that already have
        ' their types and styles.
        SetDefaultHaksaDates()
    End Sub

    ''' <summary>
    ''' Writes yyyy.MM.dd strings built from tyear, with rows 1 to 7 in that year and rows 8 to 10
    ''' in the next, matching a March-to-February school year; row 5 is left untouched.
    ''' </summary>
    Private Sub SetDefaultHaksaDates()
        Dim haksaSheet As SheetView = fpHaksa.ActiveSheet
        Dim yr As Integer = CInt(tyear)
        haksaSheet.Cells(1, 2).Value = yr & ".03.03"
        haksaSheet.Cells(2, 2).Value = yr & ".03.03"
        haksaSheet.Cells(3, 2).Value = yr & ".07.24"
        haksaSheet.Cells(4, 2).Value = yr & ".08.18"
        haksaSheet.Cells(6, 2).Value = yr & ".08.18"
        haksaSheet.Cells(7, 2).Value = yr & ".12.26"
        haksaSheet.Cells(8, 2).Value = (yr + 1) & ".01.02"
        haksaSheet.Cells(9, 2).Value = (yr + 1) & ".02.12"
        haksaSheet.Cells(10, 2).Value = (yr + 1) & ".02.12"
        Dim ui As Integer
        ' Item index ui maps to row ui+1, so skipping ui = 4 skips row 5.
        For ui = 0 To 9
            If ui <> 4 Then
                UpdateDayOfWeek(ui + 1)
            End If
        Next
    End Sub

    Private Sub InitGonghyuGrid()
    End Sub

    Private Sub InitCalendarGrid()
    End Sub

    ''' <summary>
    ''' Order matters: LoadGonghyu rebuilds holidayDates, and RecalcAll runs only after both grids
    ''' hold their data.
    ''' </summary>
    Private Sub LoadData()
        LoadHaksaFromDb()
        LoadGonghyu()
        RecalcAll()
    End Sub

    ''' <summary>
    ''' Tries record set 0 first and falls back to thak's. False means no rows or an exception,
    ''' possibly after some cells were already filled; LoadData ignores the result, so rows not
    ''' loaded keep their defaults.
    ''' </summary>
    Private Function LoadHaksaFromDb() As Boolean
        Try
            Dim dt As DataTable = EasyEduDb.Get학사일정(0)
            If dt.Rows.Count = 0 Then dt = EasyEduDb.Get학사일정(thak)
            If dt.Rows.Count = 0 Then Return False

            Dim haksaSheet As SheetView = fpHaksa.ActiveSheet
            Dim row As DataRow
            For Each row In dt.Rows
                Dim itemName As String = row("항목명").ToString()
                ' A blank or "0" item name clears the sheet row at that record's position in the
                ' table (position p clears row p+1), not a row found by name; positions from 10 up
                ' are ignored.
                If itemName = "0" OrElse itemName = "" Then
                    Dim idx As Integer = dt.Rows.IndexOf(row)
                    If idx >= 0 AndAlso idx < 10 Then
                        haksaSheet.Cells(idx + 1, 2).Value = ""
                        haksaSheet.Cells(idx + 1, 1).Value = ""
                    End If
                    Continue For
                End If
                ' Other records are matched to haksaItems by exact name; unknown names are
                ' skipped, and a later duplicate overwrites an earlier one.
                Dim itemIdx As Integer = Array.IndexOf(haksaItems, itemName)
                If itemIdx >= 0 Then
                    haksaSheet.Cells(itemIdx + 1, 2).Value = row("날짜").ToString()
                    UpdateDayOfWeek(itemIdx + 1)
                End If
            Next
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub LoadGonghyu()
        ' Clearing holidayDates and the rows first lets this run again, as after GonghyuForm
        ' returns OK, without duplicating entries.
        holidayDates.Clear()
        Dim gonghyuSheet As SheetView = fpGonghyu.ActiveSheet
        gonghyuSheet.RowCount = 0
        Try
            ' Same lookup order as the schedule: set 0, then thak's set, then the web defaults
            ' when both are empty or the query throws.
            Dim dt As DataTable = EasyEduDb.Get공휴일(0)
            If dt.Rows.Count = 0 Then dt = EasyEduDb.Get공휴일(thak)
            If dt.Rows.Count = 0 Then
                LoadDefaultHolidays()
            Else
                Dim row As DataRow
                For Each row In dt.Rows
                    AddGonghyuRow(row("날짜").ToString(), row("휴일명").ToString())
                Next
            End If
        Catch
            LoadDefaultHolidays()
        End Try
    End Sub

    Private Sub LoadDefaultHolidays()
        ' cnt counts only entries with a non-empty 날짜, and a missing 휴일명 becomes an empty name.
        ' Web errors are swallowed so that the count alone decides whether the user is told.
        Dim cnt As Integer = 0
        Try
            Dim list = EasyEduWebApi.Load기본공휴일FromWeb(tyear)
            If list IsNot Nothing Then
                For Each dict As System.Collections.Generic.Dictionary(Of String, String) In list
                    Dim dts As String = If(dict.ContainsKey("날짜"), dict("날짜"), "")
                    Dim nm As String = If(dict.ContainsKey("휴일명"), dict("휴일명"), "")
                    If dts <> "" Then
                        AddGonghyuRow(dts, nm)
                        cnt += 1
                    End If
                Next
            End If
        Catch
        End Try
        ' With zero rows added the user is told to fetch the defaults manually; a failure to show
        ' the message is ignored.
        If cnt = 0 Then
            Try
                EduMsg.Show("기본 공휴일을 서버에서 받지 못했습니다." & Environment.NewLine &
                            "인터넷 연결을 확인한 뒤 「공휴일」 화면에서 [기본공휴일 가져오기]를 눌러 주세요.",
                            "공휴일", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Appends one row at the end, where r is the current count. The first row gets number 1 and a
    ''' white background, the second number 2 and the (245,248,250) tint, alternating by r Mod 2.
    ''' </summary>
    Private Sub AddGonghyuRow(dateStr As String, name As String)
        Dim gonghyuSheet As SheetView = fpGonghyu.ActiveSheet
        Dim r As Integer = gonghyuSheet.RowCount
        gonghyuSheet.RowCount = r + 1
        gonghyuSheet.Rows(r).Height = 30.0F
        Dim bg As Color = If(r Mod 2 = 0, Color.White, Color.FromArgb(245, 248, 250))
        gonghyuSheet.Cells(r, 0).Value = r + 1
        gonghyuSheet.Cells(r, 0).Locked = True
        gonghyuSheet.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        gonghyuSheet.Cells(r, 0).BackColor = bg
        gonghyuSheet.Cells(r, 0).ForeColor = Color.Gray
        gonghyuSheet.Cells(r, 1).Value = dateStr
        gonghyuSheet.Cells(r, 1).HorizontalAlignment = CellHorizontalAlignment.Center
        gonghyuSheet.Cells(r, 1).BackColor = bg
        ' Column 2 is locked and given no value here; UpdateGonghyuDayOfWeek is called for the row
        ' once styling is done.
        gonghyuSheet.Cells(r, 2).Locked = True
        gonghyuSheet.Cells(r, 2).HorizontalAlignment = CellHorizontalAlignment.Center
        gonghyuSheet.Cells(r, 2).BackColor = bg
        gonghyuSheet.Cells(r, 3).Value = name
        gonghyuSheet.Cells(r, 3).BackColor = bg
        ApplyGonghyuRowColor(gonghyuSheet, r, name)
        UpdateGonghyuDayOfWeek(r)
        ' Only strings TryParseKoreanDate accepts reach holidayDates; an unparsable date is still
        ' shown in the grid but is invisible to the picker and 달력공휴일.
        Dim d As DateTime
        If TryParseKoreanDate(dateStr, d) Then holidayDates.Add(d)
    End Sub

    ''' <summary>
    ''' Double-clicking a date cell in rows 1 to 10, except row 5, opens the picker. It starts at
    ''' the cell's date or, if that does not parse, at 학년도기준일.
    ''' </summary>
    Private Sub OnHaksaCellDoubleClick(sender As Object, e As CellClickEventArgs) Handles fpHaksa.CellDoubleClick
        If e.Column <> 2 Then Return
        Dim itemIdx As Integer = e.Row - 1
        If itemIdx < 0 OrElse itemIdx > 9 Then Return
        If e.Row = 5 Then Return
        Dim s As SheetView = fpHaksa.ActiveSheet
        Dim initial As DateTime
        If Not TryParseKoreanDate(SafeGet(s, e.Row, 2), initial) Then initial = 학년도기준일()
        Dim picked As DateTime? = PickDateCenter(initial)
        ' The snapshot is taken just before writing so a revert restores the pre-pick value;
        ' ValidateHaksaDate runs only when the year-range check did not already revert.
        If picked.HasValue Then
            prevDateValues(itemIdx) = SafeGet(s, e.Row, 2)
            prevDayValues(itemIdx) = SafeGet(s, e.Row, 1)
            s.Cells(e.Row, 2).Value = picked.Value.ToString("yyyy.MM.dd")
            If Not 학년도밖이면되돌림(itemIdx) Then ValidateHaksaDate(itemIdx)
            UpdateDayOfWeek(e.Row)
            RecalcAll()
        End If
    End Sub

    ''' <summary>
    ''' For school year Y the range runs from 1 March of Y to the last day of February of Y+1, so it
    ''' ends on the 29th when Y+1 is a leap year. tyear overrides AppSettings.gYearInt only when it
    ''' parses; TryParse resets yr on failure, hence the reassignment.
    ''' </summary>
    Private Sub 학년도범위(ByRef d0 As DateTime, ByRef d1 As DateTime)
        Dim yr As Integer = AppSettings.gYearInt
        If Not Integer.TryParse(tyear, yr) Then yr = AppSettings.gYearInt
        d0 = New DateTime(yr, 3, 1)
        d1 = New DateTime(yr + 1, 2, DateTime.DaysInMonth(yr + 1, 2))
    End Sub

    ''' <summary>
    ''' Keeps holidayDates inside d0..d1 inclusive, stripping any time part.
    ''' </summary>
    Private Function 달력공휴일(d0 As DateTime, d1 As DateTime) As DateTime()
        Dim list As New List(Of DateTime)()
        For Each d As DateTime In holidayDates
            If d >= d0 AndAlso d <= d1 Then list.Add(d.Date)
        Next
        Return list.ToArray()
    End Function

    ''' <summary>
    ''' Returns True only when it actually reverted. A cell GetCellDate reads as DateTime.MinValue,
    ''' a date inside the range and any exception all return False, so callers go on to
    ''' ValidateHaksaDate in those cases.
    ''' </summary>
    Private Function 학년도밖이면되돌림(itemIdx As Integer) As Boolean
        Dim d0 As DateTime, d1 As DateTime
        Try
            Dim s As SheetView = fpHaksa.ActiveSheet
            Dim dt As DateTime = GetCellDate(s, itemIdx + 1, 2)
            If dt = DateTime.MinValue Then Return False
            학년도범위(d0, d1)
            If dt >= d0 AndAlso dt <= d1 Then Return False
            If Not 조용히검사 Then
                EduMsg.Show(Me, haksaItems(itemIdx) & " 날짜 " & dt.ToString("yyyy.MM.dd") & " 은 " & d0.ToString("yyyy.MM.dd") & " ~ " & d1.ToString("yyyy.MM.dd") & " 학년도 밖입니다." & Environment.NewLine &
                            "연도를 확인해 주세요. 이전 값으로 되돌립니다.",
                            "날짜 확인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            ' The revert writes back both the date and the day text captured by OnHaksaEnterCell
            ' or the double-click path.
            s.Cells(itemIdx + 1, 2).Value = prevDateValues(itemIdx)
            s.Cells(itemIdx + 1, 1).Value = prevDayValues(itemIdx)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same contract as 학년도밖이면되돌림, but the test is ValidateDateOrder: an empty message means the
    ''' order is fine. Any other text is shown (unless 조용히검사 is set) and triggers the revert.
    ''' </summary>
    Private Function 순서틀리면되돌림(itemIdx As Integer) As Boolean
        Try
            Dim s As SheetView = fpHaksa.ActiveSheet
            Dim dt As DateTime = GetCellDate(s, itemIdx + 1, 2)
            If dt = DateTime.MinValue Then Return False
            Dim msg As String = ValidateDateOrder(itemIdx, dt)
            If msg = "" Then Return False
            If Not 조용히검사 Then
                EduMsg.Show(Me, msg & Environment.NewLine & "날짜 순서를 확인해 주세요. 이전 값으로 되돌립니다.",
                            "날짜 순서 확인", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
            s.Cells(itemIdx + 1, 2).Value = prevDateValues(itemIdx)
            s.Cells(itemIdx + 1, 1).Value = prevDayValues(itemIdx)
            Return True
        Catch
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Opens the picker on the 15th of the given month in the school-year start year; the picked
    ''' value is discarded.
    ''' </summary>
    Friend Sub Show달력테스트(Optional 월 As Integer = 7)
        Dim d0 As DateTime, d1 As DateTime
        학년도범위(d0, d1)
        PickDateCenter(New DateTime(d0.Year, 월, 15))
    End Sub

    ''' <summary>
    ''' Self-test on the summer-vacation row (row 3, item index 2), run with 조용히검사 set so reverts
    ''' happen without dialogs; it returns one text line per check.
    ''' </summary>
    Friend Function TestSummerVacationDateChecks() As List(Of String)
        Dim results As New List(Of String)()
        조용히검사 = True
        Try
            Dim s As SheetView = fpHaksa.ActiveSheet
            Dim row As Integer = 3
            Dim orig As String = SafeGet(s, row, 2)
            Dim d0 As DateTime, d1 As DateTime
            학년도범위(d0, d1)
            results.Add(String.Format("학년도 범위 {0:yyyy.MM.dd}~{1:yyyy.MM.dd} · 여름방학식 원래 {2}", d0, d1, orig))

            ' The third candidate is d0 plus four months and 21 days: from 1 March that gives 22
            ' July. Each try re-seeds prevDateValues(2) with orig, so every revert restores the
            ' original rather than the previous try.
            Dim tries As String() = New String() {"2026.09.04", "2026.07.22", d0.AddMonths(4).AddDays(21).ToString("yyyy.MM.dd")}
            For Each t As String In tries
                prevDateValues(2) = orig
                prevDayValues(2) = SafeGet(s, row, 1)
                s.Cells(row, 2).Value = t
                Dim reverted As Boolean = 학년도밖이면되돌림(2)
                results.Add(String.Format("  넣음 {0} → 되돌림={1} 칸={2}", t, reverted, SafeGet(s, row, 2)))
            Next

            ' Writes a date three days after the row 4 date to check that the order test reverts
            ' it; skipped when row 4 has no readable date.
            Dim openDate As DateTime = GetCellDate(s, 4, 2)
            If openDate > DateTime.MinValue Then
                prevDateValues(2) = orig
                s.Cells(row, 2).Value = openDate.AddDays(3).ToString("yyyy.MM.dd")
                Dim orderReverted As Boolean = 순서틀리면되돌림(2)
                results.Add(String.Format("  순서: 여름방학식={0:yyyy.MM.dd}(개학식 {1:yyyy.MM.dd} 뒤) → 되돌림={2} 칸={3}", openDate.AddDays(3), openDate, orderReverted, SafeGet(s, row, 2)))
            End If

            ' Walks forward from 20 July to the first Saturday, taking at most six steps.
            Dim saturday As New DateTime(d0.Year, 7, 20)
            Do While saturday.DayOfWeek <> DayOfWeek.Saturday
                saturday = saturday.AddDays(1)
            Loop

            ' Picks the first weekday holiday in June to August in holidayDates' enumeration
            ' order. If none is found it stays DateTime.MinValue, and the loop below skips it.
            Dim weekdayHoliday As DateTime = DateTime.MinValue
            For Each x As DateTime In holidayDates
                If x.Month >= 6 AndAlso x.Month <= 8 AndAlso x.DayOfWeek <> DayOfWeek.Saturday AndAlso x.DayOfWeek <> DayOfWeek.Sunday Then
                    weekdayHoliday = x
                    Exit For
                End If
            Next

            For Each candidate As DateTime In New DateTime() {saturday, weekdayHoliday, New DateTime(d0.Year, 5, 10)}
                If candidate = DateTime.MinValue Then Continue For
                prevDateValues(2) = orig
                s.Cells(row, 2).Value = candidate.ToString("yyyy.MM.dd")
                Dim passed As Boolean = ValidateHaksaDate(2)
                results.Add(String.Format("  여름방학식={0:yyyy.MM.dd}({1:ddd}) → 통과={2} 칸={3}", candidate, candidate, passed, SafeGet(s, row, 2)))
            Next

            ' Row 9 (item index 8) is validated unchanged, with its own value as the snapshot, so
            ' any revert leaves it as it was.
            Dim gradRow As Integer = 9
            Dim grad As String = SafeGet(s, gradRow, 2)
            prevDateValues(8) = grad
            results.Add(String.Format("  졸업식 {0} 그대로 검사 → 통과={1} 칸={2}", grad, ValidateHaksaDate(8), SafeGet(s, gradRow, 2)))

            ' The original summer-vacation date is put back and everything recalculated before the
            ' summary lines are added.
            s.Cells(row, 2).Value = orig
            RecalcAll()
            results.Add(String.Format("공휴일 굵게 {0}개(목록 {1}개) · 오늘 {2:yyyy.MM.dd} 학년도 안={3}", 달력공휴일(d0, d1).Length, holidayDates.Count, DateTime.Today, DateTime.Today >= d0 AndAlso DateTime.Today <= d1))

            Dim dtc As DateTimeCellType = TryCast(s.Cells(row, 2).CellType, DateTimeCellType)
            results.Add(If(dtc Is Nothing, "날짜 편집기 없음", String.Format("날짜 편집기 범위 {0:yyyy.MM.dd}~{1:yyyy.MM.dd}", dtc.MinimumDate, dtc.MaximumDate)))
            results.Add(String.Format("1학기 {0}일 · 2학기 {1}일 · 요약 「{2}」", days1Arr(dayIdx), days2Arr(dayIdx), lblSummary1.Text))
        Catch ex As Exception
            ' Any exception ends the checks early but is recorded as a line, and execution still
            ' reaches the reset of 조용히검사 below.
            results.Add("오류: " & ex.Message)
        End Try
        조용히검사 = False
        Return results
    End Function

    ''' <summary>
    ''' Returns 1 March of the school year, the picker's fallback start, or DateTime.Today if that
    ''' year cannot form a date.
    ''' </summary>
    Private Function 학년도기준일() As DateTime
        Dim yr As Integer = AppSettings.gYearInt
        If Not Integer.TryParse(tyear, yr) Then yr = AppSettings.gYearInt
        Try
            Return New DateTime(yr, 3, 1)
        Catch
            Return DateTime.Today
        End Try
    End Function

    ''' <summary>
    ''' Passes the school-year range, holidayDates, the cursor position, thak and tban to
    ''' DevCalendarPicker.Pick and returns its result unchanged.
    ''' </summary>
    Private Function PickDateCenter(initial As DateTime) As DateTime?
        Dim d0 As DateTime, d1 As DateTime
        학년도범위(d0, d1)
        Return DevCalendarPicker.Pick(Me, initial, d0, d1, holidayDates, New Point?(System.Windows.Forms.Cursor.Position), thak, tban)
    End Function

    ''' <summary>
    ''' Double-clicking any cell opens GonghyuForm over this form at the same location and size.
    ''' Only an OK result reloads the list and recalculates, and Using disposes the dialog either
    ''' way.
    ''' </summary>
    Private Sub OnGonghyuCellDoubleClick(sender As Object, e As CellClickEventArgs) Handles fpGonghyu.CellDoubleClick
        Using frm As New GonghyuForm()
            frm.StartPosition = FormStartPosition.Manual
            frm.Location = Me.Location
            frm.Size = Me.Size
            If frm.ShowDialog(Me) = System.Windows.Forms.DialogResult.OK Then
                LoadGonghyu()
                RecalcAll()
            End If
        End Using
    End Sub

    ''' <summary>
    ''' Reads the checkbox value as the new state. Unchecking saves row 7's or row 8's date and day
    ''' into that row's own fields, clears both and locks the date. Checking unlocks the date and
    ''' restores the saved value if it is non-empty; the saved fields persist between toggles.
    ''' </summary>
    Private Sub OnWinterCheckChanged(sender As Object, e As EditorNotifyEventArgs) Handles fpHaksa.ButtonClicked
        If e.Column = 0 AndAlso (e.Row = 7 OrElse e.Row = 8) Then
            Dim s As SheetView = fpHaksa.ActiveSheet
            Dim isChecked As Boolean = CBool(s.Cells(e.Row, 0).Value)
            If Not isChecked Then
                If e.Row = 7 Then
                    savedWinterVacDate = SafeGet(s, e.Row, 2)
                    savedWinterVacDay = SafeGet(s, e.Row, 1)
                Else
                    savedWinterOpenDate = SafeGet(s, e.Row, 2)
                    savedWinterOpenDay = SafeGet(s, e.Row, 1)
                End If
                s.Cells(e.Row, 2).Value = ""
                s.Cells(e.Row, 1).Value = ""
                s.Cells(e.Row, 2).Locked = True
            Else
                s.Cells(e.Row, 2).Locked = False
                If e.Row = 7 AndAlso savedWinterVacDate <> "" Then
                    s.Cells(e.Row, 2).Value = savedWinterVacDate
                    s.Cells(e.Row, 1).Value = savedWinterVacDay
                ElseIf e.Row = 8 AndAlso savedWinterOpenDate <> "" Then
                    s.Cells(e.Row, 2).Value = savedWinterOpenDate
                    s.Cells(e.Row, 1).Value = savedWinterOpenDay
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Typed edits follow the same path as the picker: the year-range revert runs first,
    ''' ValidateHaksaDate only if nothing was reverted, then the day refresh. RecalcAll is not
    ''' called here.
    ''' </summary>
    Private Sub OnHaksaCellChanged(sender As Object, e As ChangeEventArgs) Handles fpHaksa.Change
        If e.Row < 1 Then Return
        If e.Column = 2 Then
            Dim itemIdx As Integer = e.Row - 1
            If itemIdx >= 0 AndAlso itemIdx <= 9 Then
                If Not 학년도밖이면되돌림(itemIdx) Then ValidateHaksaDate(itemIdx)
            End If
            UpdateDayOfWeek(e.Row)
        End If
    End Sub

End Class
#Enable Warning BC42105 ' 함수가 모든 코드 경로에 대한 값을 반환하지 않습니다.
#Enable Warning BC42105 ' 함수가 모든 코드 경로에 대한 값을 반환하지 않습니다.
End Namespace
