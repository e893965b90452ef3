' Builds the read-only weekly timetable for every class in one of three layouts: a list with one
' column per day, a matrix of day-by-period cells, or a panel of cards. RenderWeek picks the
' layout from designStyle and then refreshes the count and status labels. Class rows take their
' per-day entries from DayEntries. The "jeondam" and "bigyo" rows listed by ExtraRowPlan go
' through RowEntries and ExtraDayEntries, which turn per-weekday name arrays or dated events into
' the same {period, name, category} arrays. The list and matrix layouts reset and rebuild
' SpreadGrid's active sheet, with class rows first and extra rows after them.
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType

Namespace Forms
' 전체 반 조회, GrapeCity.Spreadsheet.Win 기반 자체 조회 전용 뷰어
Partial Public Class SchoolAllTimetableForm
    Inherits EduXtraForm

    ' 저장일시(현재 시점, 주차 비종속)

    '카드형

#Region "비교과 추가 입력 관련"

    ''' <summary>
    ''' Returns the entries of one extra row for day offset d (0 = first day of the week), each as
    ''' {period, name, category}; a key whose category is neither "jeondam" nor "bigyo" gets an
    ''' empty list.
    ''' </summary>
    Private Function ExtraDayEntries(key As String, weekNum As Integer, d As Integer) As List(Of Object())
        Dim list As New List(Of Object())
        ' A missing key leaves cat as Nothing, which matches neither branch, so the result is
        ' empty.
        Dim cat As String = "" : extraCat.TryGetValue(key, cat)
        If cat = "jeondam" Then
            Dim wk As Dictionary(Of Integer, String()) = Nothing
            Dim arr As String() = Nothing
            ' The "jeondam" data is looked up by weekday only, so weekNum plays no part and the
            ' same names appear every week.
            If extraTeacherWeek.TryGetValue(key, wk) AndAlso wk.TryGetValue(d, arr) AndAlso arr IsNot Nothing Then
                ' Array index j becomes period j + 1, capped at MAX_PERIOD. With MAX_PERIOD 8 and
                ' an array of 10 names, only indexes 0–7 are read; blank or Nothing names are
                ' skipped.
                For j As Integer = 0 To Math.Min(MAX_PERIOD, arr.Length) - 1     ' 1~8교시
                    Dim nm As String = If(arr(j), "").Trim()
                    If nm <> "" Then list.Add({j + 1, nm, "jeondam"})
                Next
            End If
        ElseIf cat = "bigyo" Then
            Dim ev As List(Of Object()) = Nothing
            If extraBigyoEvents.TryGetValue(key, ev) AndAlso ev.Count > 0 Then
                ' Uses the configured school year when one is set, otherwise the current calendar
                ' year; ParseEventDate and ParsePeriodStart both rely on it for dates given
                ' without a year.
                Dim yr As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), Date.Today.Year)
                Dim wstr As String = "" : weekLabels.TryGetValue(weekNum, wstr)
                Dim wkStart As Date = ParsePeriodStart(wstr, yr)
                ' If the week label gives no start date, no "bigyo" entries can be placed and the
                ' list stays empty.
                If wkStart <> Date.MinValue Then
                    ' The target date is the week start plus d days, so d = 2 matches events dated
                    ' two days after the start.
                    Dim targetDate As Date = wkStart.AddDays(d)
                    For Each x In ev
                        ' Each event is {date text, first period, last period, name}; only events
                        ' on the target date are kept.
                        If ParseEventDate(CStr(x(0)), yr) <> targetDate Then Continue For
                        Dim sR As Integer = CInt(x(1)), eR As Integer = CInt(x(2)), nm As String = CStr(x(3))
                        ' One event expands into one entry per period. Periods 2 to 4 give three
                        ' entries; values outside 1..MAX_PERIOD are dropped.
                        For p As Integer = sR To eR
                            If p >= 1 AndAlso p <= MAX_PERIOD Then list.Add({p, nm, "bigyo"})
                        Next
                    Next
                End If
            End If
        End If
        ' Sorts by period number so the renderers list entries in period order; entries that share
        ' a period keep no guaranteed relative order.
        list.Sort(Function(a, b) CInt(a(0)).CompareTo(CInt(b(0))))
        Return list
    End Function
    '''<summary>행 키별 요일 교시 목록: 비교과면 ExtraDayEntries, 아니면 DayEntries</summary>
    Private Function RowEntries(key As String, weekNum As Integer, d As Integer) As List(Of Object())
        ' Any key in extraCat is treated as an extra row; any other key is a class key in the form
        ' "grade-class".
        If extraCat.ContainsKey(key) Then Return ExtraDayEntries(key, weekNum, d)
        Return DayEntries(key, weekNum, d)
    End Function

    ' ──────────────────────────────────────────────
#End Region



#Region "렌더링"
    '확인/구분 비교용 정규화: 이름 공백제거 + "전-" 프리픽스 제거
    Private Shared Function NormNm(nm As String) As String
        ' Nothing becomes "", and all spaces are removed, so "전-국 어" and "국어" both normalize to
        ' "국어".
        Dim s As String = If(nm, "").Trim().Replace(" ", "")
        If s.StartsWith("전-") Then s = s.Substring(2)
        Return s
    End Function

    '비교과 nm 정규화: "비-" 프리픽스 제거 후 trim
    Private Shared Function NormBigyo(nm As String) As String
        Dim s As String = If(nm, "").Trim()
        ' Unlike NormNm, inner spaces are kept; only the outer ones and a leading "비-" are
        ' removed.
        If s.StartsWith("비-") Then s = s.Substring(2).Trim()
        Return s
    End Function

    ' ─────────────────────────────
#Region "문자열 파싱 함수들"
    ''' <summary>
    ''' Keeps only the digit characters and parses them, so "3반" gives 3 and "a1b2" gives 12.
    ''' Nothing, a value with no digits, or a digit run too long for Integer returns dflt.
    ''' </summary>
    Private Shared Function DigitsToInt(v As String, dflt As Integer) As Integer
        If v Is Nothing Then Return dflt
        Dim s As String = New String(v.Where(AddressOf Char.IsDigit).ToArray())
        Dim n As Integer
        If s <> "" AndAlso Integer.TryParse(s, n) Then Return n
        Return dflt
    End Function

    ''' <summary>
    ''' Turns event date text into a Date with no time part; empty or unreadable text, including
    ''' impossible day or month values that throw, yields Date.MinValue.
    ''' </summary>
    Private Shared Function ParseEventDate(dateStr As String, yr As Integer) As Date
        Try
            Dim s As String = If(dateStr, "").Trim()
            If s = "" Then Return Date.MinValue
            ' "2026-04-15 14:20:00" 같은 시분초 부분 제거
            If s.Contains(" ") Then s = s.Split(" "c)(0).Trim()
            ' "2026/04/15" 같은 슬래시 정규화
            s = s.Replace("/", "-")
            ' "2026-04-15" 형태 (yyyy-M-d) - Date.TryParse가 잘 처리
            Dim d0 As Date
            ' Date.TryParse follows the current culture, so a dashed value it rejects falls
            ' through to the manual split below.
            If s.Contains("-") AndAlso Date.TryParse(s, d0) Then Return d0.Date
            ' "04.15" 형태 (월.일) — 기존 호환
            Dim parts() As String = s.Replace("-", ".").Split("."c)
            ' Three numeric parts are read in year, month, day order.
            If parts.Length >= 3 Then Return New Date(CInt(parts(0)), CInt(parts(1)), CInt(parts(2)))
            If parts.Length = 2 Then
                Dim m As Integer = CInt(parts(0)), d As Integer = CInt(parts(1))
                ' A month.day value with no year takes yr for months 3–12 and yr + 1 for months 1
                ' and 2. With yr Y, month 4 stays in Y and month 2 becomes Y + 1.
                Dim y As Integer = yr : If m <= 2 Then y += 1
                Return New Date(y, m, d)
            End If
        Catch : End Try
        ' Reached for an empty string, a split that leaves a single part, or any conversion or
        ' date-construction exception.
        Return Date.MinValue
    End Function

#End Region
    ' ──────────────────────────────────────────────

#Region "비교과 섹션"

    '비교과 섹션 구분선
    Private Sub ExtraSectionRow(s As SheetView, r As Integer, colSpan As Integer, title As String)
        ' Merges the whole row from column 0 across colSpan columns so the title spans the sheet.
        s.AddSpanCell(r, 0, 1, colSpan)
        s.Cells(r, 0).CellType = New TextCellType() : s.Cells(r, 0).Value = title
        s.Cells(r, 0).BackColor = Color.FromArgb(224, 232, 240) : s.Cells(r, 0).ForeColor = Color.FromArgb(60, 82, 104)
        s.Cells(r, 0).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
        s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Left : s.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
        s.Rows(r).Height = 26
    End Sub

    ' 비교과 row 의 "저장일시" 셀
    Private Sub ExtraStampCell(s As SheetView, r As Integer, key As String)
        ' The stamp always goes in the sheet's last column, so this suits only a layout whose last
        ' column is the stamp column, as in RenderMatrix. Any exception is swallowed.
        Try
            Dim stampCol As Integer = s.ColumnCount - 1
            ' A missing key leaves stamp as Nothing, and VB's = treats that as equal to "", so the
            ' dash is shown.
            Dim stamp As String = "" : extraStamp.TryGetValue(key, stamp)
            s.Cells(r, stampCol).HorizontalAlignment = CellHorizontalAlignment.Center
            s.Cells(r, stampCol).VerticalAlignment = CellVerticalAlignment.Center
            If stamp = "" Then
                s.Cells(r, stampCol).Value = "—" : s.Cells(r, stampCol).ForeColor = Color.FromArgb(201, 211, 221)
            Else
                s.Cells(r, stampCol).Value = StampShort(stamp) : s.Cells(r, stampCol).ForeColor = Color.FromArgb(90, 105, 125)
                s.Cells(r, stampCol).Font = New Font("맑은 고딕", 9)
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Writes the row's label into column 0, colored by its category; a key with no label or
    ''' category gets an empty caption and whatever SoftBg and CatColor return for Nothing.
    ''' </summary>
    Private Sub ExtraLabelCell(s As SheetView, r As Integer, key As String)
        Dim cat As String = "" : extraCat.TryGetValue(key, cat)
        Dim label As String = "" : extraLabels.TryGetValue(key, label)
        s.Cells(r, 0).CellType = New TextCellType() : s.Cells(r, 0).Value = label
        s.Cells(r, 0).BackColor = SoftBg(cat)
        s.Cells(r, 0).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold) : s.Cells(r, 0).ForeColor = CatColor(cat)
        s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center : s.Cells(r, 0).VerticalAlignment = CellVerticalAlignment.Center
    End Sub


    ''' <summary>
    ''' Fills one extra row of the matrix: for each of dc days, NP period cells starting at column 1
    ''' + d * NP.
    ''' </summary>
    Private Sub FillMatrixExtraRow(s As SheetView, r As Integer, key As String, wn As Integer, dc As Integer, NP As Integer)
        For d As Integer = 0 To dc - 1
            Dim byP As New Dictionary(Of Integer, Object())
            For Each e As Object() In RowEntries(key, wn, d)
                ' Indexes the entries by period; if two entries share a period, the later one in
                ' the sorted list wins.
                byP(CInt(e(0))) = e
            Next
            ' With NP = 6, day 2 starts at column 13, and its period 3 lands in column 15.
            Dim firstCol As Integer = 1 + d * NP       ' 첫 교시가 시작하는 컬럼 번호
            For p As Integer = 1 To NP                      '  매트릭스는, 주간 교시로 채우기
                Dim c As Integer = firstCol + p - 1
                s.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                Dim ent As Object() = Nothing
                If byP.TryGetValue(p, ent) Then
                    Dim nm As String = CStr(ent(1)), cat As String = CStr(ent(2))
                    s.Cells(r, c).Value = nm : s.Cells(r, c).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    s.Cells(r, c).BackColor = SoftBg(cat) : s.Cells(r, c).ForeColor = CatColor(cat)
                    ' The tag "key|day|period" identifies the slot that was clicked; empty slots
                    ' get no tag.
                    s.Cells(r, c).Tag = key & "|" & d & "|" & p
                Else
                    s.Cells(r, c).BackColor = Color.FromArgb(250, 251, 253) : s.Cells(r, c).ForeColor = Color.Silver
                End If
            Next
        Next
        s.Rows(r).Height = 38
    End Sub

    ' 학급 리스트(주간) 비교과 행 찾기
    Private Function ExtraRowPlan() As List(Of Tuple(Of Boolean, String, String))
        ' Puts every "jeondam" key first and every "bigyo" key after it, each in extraKeys order;
        ' keys with any other category are left out. Every tuple built here has isHeader False.
        Dim plan As New List(Of Tuple(Of Boolean, String, String))
        '(isHeader, title, key) -------> 전담을 맨위로, 비교과를 아래로

        For Each k In extraKeys.Where(Function(x) extraCat(x) = "jeondam")
            plan.Add(Tuple.Create(False, "", k))
        Next
        For Each k In extraKeys.Where(Function(x) extraCat(x) = "bigyo")
            plan.Add(Tuple.Create(False, "", k))
        Next
        Return plan

    End Function
#End Region
    ' SpreadSheet
    ' .리스트
#Region "리스트 출력"
    ''' <summary>
    ''' Redraws the current week in the selected layout: 2 is the matrix, 3 is the cards, and any
    ''' other value is the list. With no classes it returns early, leaving the previous view and
    ''' labels as they were.
    ''' </summary>
    Private Sub RenderWeek()
        If classList.Count = 0 Then Return
        ' Failures while hiding the loading cover are ignored so the render still runs.
        Try : ShowLoadingCover(False) : Catch : End Try
        Select Case designStyle
            Case 2 : ShowCards(False) : RenderMatrix()
            Case 3 : RenderCards()                   ' 큰 카드 (타일)
            Case Else : ShowCards(False) : RenderList()
        End Select
        Dim w As Integer = CurrentWeekNum()
        Dim wl As String = "" : weekLabels.TryGetValue(w, wl)
        ' For example, 12 classes in week 3 read "총 12학급  ·  3주차", followed by the week label in
        ' parentheses when one is known.
        lblCount.Text = "총 " & classList.Count & "학급  ·  " & w & "주차" & If(wl <> "", "  (" & wl & ")", "")
        ' 하단 = 설정/현황 (학기·주기 수, 표시 내용)
        lblStatus.Text = "학기: " & If(cboSem.SelectedItem IsNot Nothing, cboSem.SelectedItem.ToString(), "") & "  ·  " & weekLabels.Count & "개 주차  ·  " &
                         "담임+전담+행사+공휴일+고정+비교과 표시  ·  조회 전용"
    End Sub

    ''' <summary>
    ''' Lays out one header row and one row per class, with the extra rows below them. Column 0
    ''' holds the class or extra label, and columns 1..DC each hold one day's entries as rich text.
    ''' </summary>
    Private Sub RenderList()
        Dim w As Integer = CurrentWeekNum(), DC As Integer = DayCountFor(w)
        ' The sheet is reset and rebuilt from scratch, clearing spans, styles and tags left by an
        ' earlier list or matrix render.
        Dim sv As SheetView = SpreadGrid.ActiveSheet
        SpreadGrid.SuspendLayout()
        Try
            sv.Reset() : sv.RowHeader.Visible = False : sv.ColumnHeader.Visible = False
            sv.DefaultStyle.Font = New Font("맑은 고딕", 11)

            ' ( 비교과 추가)-----------------------------
            Dim extraPlan As List(Of Tuple(Of Boolean, String, String)) = ExtraRowPlan()
            ' ------------------------------------------------------

            sv.ColumnCount = 1 + DC : sv.RowCount = classList.Count + 1 + extraPlan.Count
            ' Freezing the first row and column keeps the day headers and row labels visible while
            ' scrolling.
            sv.FrozenRowCount = 1 : sv.FrozenColumnCount = 1
            sv.Columns(0).Width = 96
            For d As Integer = 1 To DC : sv.Columns(d).Width = 176 : Next
            BuildHeaderRow(sv, DC)

            ' One shared multiline, word-wrapping rich text type is used for all day cells, so
            ' each entry appears on its own line.
            Dim richType As New RichTextCellType()
            richType.Multiline = True : richType.WordWrap = True
            For i As Integer = 0 To classList.Count - 1
                ' The class key "grade-class" is the same key DayEntries and the tags use.
                Dim r As Integer = i + 1, cn As String = classList(i)(0) & "-" & classList(i)(1)
                ClassLabelCell(sv, r, classList(i))
                Dim maxItems As Integer = 1

                For d As Integer = 0 To DC - 1
                    Dim entries As List(Of Object()) = DayEntries(cn, w, d)
                    sv.Cells(r, d + 1).CellType = richType
                    sv.Cells(r, d + 1).Value = BuildRtf(entries)
                    sv.Cells(r, d + 1).BackColor = If(i Mod 2 = 0, Color.White, Color.FromArgb(247, 250, 253))
                    sv.Cells(r, d + 1).VerticalAlignment = CellVerticalAlignment.Top
                    ' Period 0 in the tag marks a whole-day cell rather than a single period; an
                    ' empty day gets no tag.
                    If entries.Count > 0 Then sv.Cells(r, d + 1).Tag = cn & "|" & d & "|0"   ' 더블클릭 추가입력
                    If entries.Count > maxItems Then maxItems = entries.Count
                Next
                ' Row height follows the busiest day: 18 per entry plus 9, at least 30. Three
                ' entries give 63, while zero or one entry gives 30.
                sv.Rows(r).Height = Math.Max(30, 9 + maxItems * 18)
            Next
            ' ( 비교과 추가)-----------------------------
            Dim er As Integer = classList.Count + 1
            ' Extra rows start right after the last class row and use the same cell format, with
            ' the category background instead of alternating stripes.
            For Each ent In extraPlan
                If ent.Item1 Then
                    ExtraSectionRow(sv, er, DC + 1, ent.Item2)
                Else
                    Dim k As String = ent.Item3 : ExtraLabelCell(sv, er, k) : Dim mx As Integer = 1
                    For d As Integer = 0 To DC - 1
                        Dim es As List(Of Object()) = RowEntries(k, w, d)
                        sv.Cells(er, d + 1).CellType = richType
                        sv.Cells(er, d + 1).Value = BuildRtf(es)
                        sv.Cells(er, d + 1).BackColor = SoftBg(extraCat(k)) : sv.Cells(er, d + 1).VerticalAlignment = CellVerticalAlignment.Top
                        If es.Count > 0 Then sv.Cells(er, d + 1).Tag = k & "|" & d & "|0"
                        If es.Count > mx Then mx = es.Count
                    Next
                    sv.Rows(er).Height = Math.Max(30, 9 + mx * 18)
                End If
                er += 1
            Next

            ' --리스트형
            sv.Protect = True
        Finally
            ' Runs even when building the sheet throws, so the grid's layout is never left
            ' suspended.
            SpreadGrid.ResumeLayout()
        End Try
    End Sub

    '셀에 넣을 RTF 만들기
    Private Function BuildRtf(entries As List(Of Object())) As String
        ' Builds the text in a temporary RichTextBox and returns its RTF; the box is disposed on
        ' exit, and an empty list gives the RTF of an empty box.
        Using rtb As New RichTextBox()
            rtb.Font = New Font("맑은 고딕", 11)
            For Each e As Object() In entries
                Dim p As Integer = CInt(e(0)), s As String = CStr(e(1)), c As String = CStr(e(2))
                ' Each selection property set before AppendText applies to the text appended after
                ' it: a grey period number, then the subject in its category color.
                rtb.SelectionColor = Color.FromArgb(150, 165, 180)
                rtb.AppendText(p.ToString() & " ")
                rtb.SelectionColor = CatColor(c)
                ' Only non-"normal" entries are bold; the font is set back to regular before the
                ' line break so the next period number starts unbolded.
                If c <> "normal" Then rtb.SelectionFont = New Font("맑은 고딕", 11, FontStyle.Bold)
                rtb.AppendText(DisplaySubj(s, c))
                rtb.SelectionFont = New Font("맑은 고딕", 11, FontStyle.Regular)
                rtb.AppendText(vbLf)
            Next
            Return rtb.Rtf
        End Using
    End Function

#End Region
    ' ----------------------------
#Region "매트릭스형 출력"
    ''' <summary>
    ''' The matrix has a fixed 6 periods per day, so entries for later periods are not drawn. Column
    ''' 0 is the label, columns 1..DC*6 are the periods, and the last column is the save time.
    ''' </summary>
    Private Sub RenderMatrix()
        Dim w As Integer = CurrentWeekNum(), DC As Integer = DayCountFor(w), NP As Integer = 6
        Dim sv As SheetView = SpreadGrid.ActiveSheet
        SpreadGrid.SuspendLayout()
        Try
            sv.Reset() : sv.RowHeader.Visible = False : sv.ColumnHeader.Visible = False
            sv.DefaultStyle.Font = New Font("맑은 고딕", 11, FontStyle.Bold)
            ' With 5 days this gives 1 + 30 + 1 = 32 columns, with the stamp in column 31.
            sv.ColumnCount = 1 + DC * NP + 1
            Dim stampCol As Integer = sv.ColumnCount - 1       ' ★ 추가
            Dim extraPlan As List(Of Tuple(Of Boolean, String, String)) = ExtraRowPlan()
            ' Two header rows (day names, then period numbers) come before the class rows, and the
            ' extra rows follow them.
            sv.RowCount = classList.Count + 2 + extraPlan.Count       ' ★ extras
            sv.FrozenRowCount = 2 : sv.FrozenColumnCount = 1
            sv.Columns(0).Width = 90

            ' This loop also sizes the stamp column, which the next line widens again.
            For c As Integer = 1 To sv.ColumnCount - 1
                sv.Columns(c).Width = 46                                  ' ★ 확대
            Next
            sv.Columns(stampCol).Width = 110                              ' ★ 추가

            ' 요일군 경계선
            Dim _cb As Color = Color.FromArgb(88, 118, 152)
            sv.Columns(0).Border = New LineBorder(_cb, 2, False, False, True, False)
            For d As Integer = 0 To DC - 1
                ' The right border goes on each day's last period column (columns 6, 12, 18 and so
                ' on for NP = 6) to separate days visually.
                Dim lc As Integer = 1 + d * NP + (NP - 1)
                sv.Columns(lc).Border = New LineBorder(_cb, 2, False, False, True, False)
            Next

            ' The label header and the stamp header each span both header rows.
            sv.AddSpanCell(0, 0, 2, 1) : StyleHeader(sv, 0, 0, "학급")
            ' ========================================================================
            sv.AddSpanCell(0, stampCol, 2, 1) : StyleHeader(sv, 0, stampCol, "저장일시")  ' ★ 추가

            For d As Integer = 0 To DC - 1
                Dim c1 As Integer = 1 + d * NP
                ' dayNames must hold at least DC names; each name spans that day's NP period
                ' columns.
                sv.AddSpanCell(0, c1, 1, NP) : StyleHeader(sv, 0, c1, dayNames(d))  '상단행
                For p As Integer = 0 To NP - 1
                    StyleHeader(sv, 1, c1 + p, (p + 1).ToString())                 ' 하단행에 숫자
                    sv.Cells(1, c1 + p).Font = New Font("맑은 고딕", 10, FontStyle.Regular)
                Next
            Next
            sv.Rows(0).Height = 26 : sv.Rows(1).Height = 20

            For i As Integer = 0 To classList.Count - 1
                Dim r As Integer = i + 2, cn As String = classList(i)(0) & "-" & classList(i)(1)
                ClassLabelCell(sv, r, classList(i))

                '매트릭스는, 주간 교시로 채우기
                For d As Integer = 0 To DC - 1
                    Dim dayEnts As New Dictionary(Of Integer, Object())
                    ' Indexes the class's entries by period; a later entry for the same period
                    ' replaces an earlier one.
                    For Each e As Object() In DayEntries(cn, w, d) : dayEnts(CInt(e(0))) = e : Next

                    Dim firstCol As Integer = 1 + d * NP
                    For p As Integer = 1 To NP
                        Dim c As Integer = firstCol + p - 1
                        Dim ent As Object() = Nothing
                        sv.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                        sv.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
                        If dayEnts.TryGetValue(p, ent) Then
                            Dim nm As String = CStr(ent(1)), cat As String = CStr(ent(2))
                            sv.Cells(r, c).Value = DisplaySubj(nm, cat)
                            sv.Cells(r, c).BackColor = SoftBg(cat) : sv.Cells(r, c).ForeColor = CatColor(cat)
                            sv.Cells(r, c).Tag = cn & "|" & d & "|" & p
                        Else
                            sv.Cells(r, c).BackColor = Color.FromArgb(250, 251, 253) : sv.Cells(r, c).ForeColor = Color.Silver
                        End If
                    Next
                Next

                ' The class stamp is looked up by the same "grade-class" key; a missing one shows
                ' a dash, as in ExtraStampCell.
                Dim stamp As String = "" : classStamp.TryGetValue(cn, stamp)
                sv.Cells(r, stampCol).HorizontalAlignment = CellHorizontalAlignment.Center   ' ★ 추가
                sv.Cells(r, stampCol).VerticalAlignment = CellVerticalAlignment.Center
                If stamp = "" Then
                    sv.Cells(r, stampCol).Value = "—" : sv.Cells(r, stampCol).ForeColor = Color.FromArgb(201, 211, 221)   ' ★ 추가
                Else
                    sv.Cells(r, stampCol).Value = StampShort(stamp) : sv.Cells(r, stampCol).ForeColor = Color.FromArgb(90, 105, 125)  ' ★ 추가
                    sv.Cells(r, stampCol).Font = New Font("맑은 고딕", 9)
                End If

                sv.Rows(r).Height = 38
            Next

            ' Extra rows come after the two header rows and every class row; each gets its label,
            ' its period cells and its save time.
            Dim er As Integer = classList.Count + 2
            For Each ent In extraPlan
                If ent.Item1 Then
                    ExtraSectionRow(sv, er, sv.ColumnCount, ent.Item2)
                Else
                    ExtraLabelCell(sv, er, ent.Item3)
                    FillMatrixExtraRow(sv, er, ent.Item3, w, DC, NP)
                    ExtraStampCell(sv, er, ent.Item3)
                End If
                er += 1
            Next

            ' Protecting the sheet keeps the cells from being edited in this view-only screen.
            sv.Protect = True
        Finally
            SpreadGrid.ResumeLayout()        ' ② 해제 — 이게 있어야 스프레드가 다시 그려집니다
        End Try
    End Sub

#End Region

#Region "4. 카드형 출력"
    ''' <summary>
    ''' Rebuilds the tile view with one card per class for the current week, shown in place of the
    ''' grid.
    ''' </summary>
    Private Sub RenderCards()
        EnsureCardHost()
        ShowCards(True)
        cardHost.SuspendLayout()
        ' Disposing a control also removes it from its parent, so the loop runs from the end to
        ' keep the remaining indexes valid.
        For ci As Integer = cardHost.Controls.Count - 1 To 0 Step -1 : cardHost.Controls(ci).Dispose() : Next
        cardHost.Controls.Clear()
        Dim w As Integer = CurrentWeekNum(), DC As Integer = DayCountFor(w)
        For i As Integer = 0 To classList.Count - 1
            cardHost.Controls.Add(BuildCard(classList(i), w, DC))
        Next
        cardHost.ResumeLayout()
    End Sub

    ''' <summary>
    ''' Creates the card panel only once; later calls reuse it.
    ''' </summary>
    Private Sub EnsureCardHost()
        If cardHost IsNot Nothing Then Return
        cardHost = New FlowLayoutPanel() With {
            .Dock = DockStyle.Fill, .AutoScroll = True,
            .BackColor = Color.FromArgb(244, 248, 252),
            .Padding = New Padding(14), .WrapContents = True,
            .FlowDirection = FlowDirection.LeftToRight
         }
        ' The panel is added to the grid's parent when there is one, otherwise to gridPanel, and
        ' brought to the front so its Fill docking covers the grid area.
        Dim parent As Control = If(SpreadGrid IsNot Nothing AndAlso SpreadGrid.Parent IsNot Nothing,
                                   SpreadGrid.Parent, Me.gridPanel)
        parent.Controls.Add(cardHost)
        cardHost.BringToFront()
    End Sub

    ' 스프레드(SpreadGrid) ↔ 카드(cardHost) 전환
    Private Sub ShowCards(show As Boolean)
        ' Before the card panel exists, only the grid's visibility changes.
        If cardHost IsNot Nothing Then cardHost.Visible = show
        SpreadGrid.Visible = Not show
    End Sub
#End Region

#End Region

End Class
End Namespace
