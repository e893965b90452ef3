' Builds the per-class statistics popup, drives the calendar embedded beside the grid, keeps the
' grid zoom in the current-user registry, and supplies the text-parsing helpers that the sheet
' code shares. The calendar methods share the bigyoCalForm field: SetupLeftCalendar creates it
' once, and LoadCalendarHolidays and RefreshCalendarEvents do nothing until it exists. Calendar
' marks come from allRows filtered by currentFilter. A picked day is mapped back onto Spread rows
' by normalizing column 2 with NormDate. Most steps swallow exceptions, so a bad row or registry
' value is skipped rather than raised.
Imports System.Text
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class BigyoHangsaForm
    Inherits EduXtraForm

    ' ══════════════════════════════════════════════════════
    '  시트 컬럼 인덱스 (0-based)
    '  0:체크 1:그룹 2:날짜 3:요일 4:ID 5:교과 6:학급
    '  7:제목 8:입력예 9:시작 10:끝 11:수업시수 12:관련행사
    '  13:교과관련2 14:교과관련3 15:교과관련4 16:비고 17:담당
    ' ══════════════════════════════════════════════════════

    Private Sub ShowClassStatsPopup(classRows As List(Of Integer()),
                                     typeList As List(Of String),
                                     matrix As Dictionary(Of String, Dictionary(Of String, Integer)))
        ' One label column, one column per type and one total column; with three types that is
        ' five columns and ciTot is 4.
        Dim totalCols As Integer = 1 + typeList.Count + 1
        Dim ciTot As Integer = totalCols - 1

        Dim listSheet As New SheetView()
        listSheet.ColumnCount = totalCols
        ' The extra last row holds the grand totals written after the class loop.
        listSheet.RowCount = classRows.Count + 1
        listSheet.RowHeader.Visible = False
        listSheet.OperationMode = OperationMode.ReadOnly
        listSheet.SelectionPolicy = FarPoint.Win.Spread.Model.SelectionPolicy.MultiRange
        ' The class label column stays visible while wide type lists scroll horizontally.
        listSheet.FrozenColumnCount = 1
        listSheet.DefaultStyle.Font = New Font("맑은 고딕", 10.5F)
        listSheet.GrayAreaBackColor = Color.FromArgb(245, 248, 252)
        listSheet.HorizontalGridLine = New GridLine(GridLineType.Flat, gridLineColor)
        listSheet.VerticalGridLine = New GridLine(GridLineType.Flat, gridLineColor)
        listSheet.ColumnHeader.Rows(0).Height = 34
        listSheet.Columns(0).Label = "학급"
        listSheet.Columns(0).Width = 96
        For ti = 0 To typeList.Count - 1
            listSheet.Columns(1 + ti).Label = typeList(ti)
            listSheet.Columns(1 + ti).Width = 92
        Next
        listSheet.Columns(ciTot).Label = "합계"
        listSheet.Columns(ciTot).Width = 92

        For hi = 0 To totalCols - 1
            listSheet.ColumnHeader.Cells(0, hi).BackColor = headerBg
            listSheet.ColumnHeader.Cells(0, hi).ForeColor = headerFg
            listSheet.ColumnHeader.Cells(0, hi).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            listSheet.ColumnHeader.Cells(0, hi).HorizontalAlignment = CellHorizontalAlignment.Center
            listSheet.ColumnHeader.Cells(0, hi).VerticalAlignment = CellVerticalAlignment.Center
            listSheet.Columns(hi).HorizontalAlignment = CellHorizontalAlignment.Center
            listSheet.Columns(hi).VerticalAlignment = CellVerticalAlignment.Center
        Next

        ' Per-type column totals for the summary row; an empty typeList gives an empty array and
        ' the loops below never index it.
        Dim vTot(typeList.Count - 1) As Integer
        Dim gTot As Integer = 0
        ' vIsOdd flips only when the grade changes, so every class of one grade shares a band
        ' colour: the first grade is white, the next tinted, and so on.
        Dim vIsOdd As Boolean = False
        Dim vPrevGrd As Integer = -1

        For gi = 0 To classRows.Count - 1
            Dim gd = classRows(gi)
            Dim vGrd As Integer = gd(0), vBan As Integer = gd(1)
            ' Ban 0 stands for the whole grade, so grade 3 with ban 0 shows as "3-전반" and grade 3
            ' ban 2 as "3-2".
            Dim vLbl As String = If(vBan = 0, vGrd & "-전반", vGrd & "-" & vBan)
            listSheet.Rows(gi).Height = 30
            listSheet.Cells(gi, 0).Value = vLbl
            listSheet.Cells(gi, 0).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)

            If vGrd <> vPrevGrd Then
                vIsOdd = Not vIsOdd
                vPrevGrd = vGrd
            End If
            Dim vRowBg As Color = If(vIsOdd, Color.White, Color.FromArgb(247, 250, 253))

            Dim vClassTot As Integer = 0
            ' Same "grade|ban" key shape as the matrix, for example "3|2"; a class missing from
            ' matrix, or a type missing for it, counts as 0.
            Dim vKey As String = vGrd & "|" & vBan

            For ti = 0 To typeList.Count - 1
                Dim vVal As Integer = 0
                If matrix.ContainsKey(vKey) AndAlso matrix(vKey).ContainsKey(typeList(ti)) Then
                    vVal = matrix(vKey)(typeList(ti))
                End If
                listSheet.Cells(gi, 1 + ti).Value = vVal
                ' Zero counts stay in the cell as numbers but are greyed so non-zero ones stand
                ' out.
                If vVal = 0 Then listSheet.Cells(gi, 1 + ti).ForeColor = Color.FromArgb(190, 195, 200)
                vClassTot += vVal
                vTot(ti) += vVal
            Next

            ' The row total is text, e.g. counts 2 and 3 give "5시간", and a class with no hours
            ' shows a dash instead of 0.
            listSheet.Cells(gi, ciTot).Value = If(vClassTot > 0, vClassTot & "시간", "—")
            listSheet.Cells(gi, ciTot).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            If vClassTot = 0 Then listSheet.Cells(gi, ciTot).ForeColor = Color.FromArgb(180, 190, 200)
            listSheet.Cells(gi, ciTot).BackColor = Color.FromArgb(233, 241, 250)
            gTot += vClassTot

            ' Every column except the total column takes the band colour, so the total column
            ' keeps its own tint set above.
            For c = 0 To ciTot
                If c <> ciTot Then listSheet.Cells(gi, c).BackColor = vRowBg
            Next
        Next

        Dim ri As Integer = classRows.Count
        listSheet.Rows(ri).Height = 32
        listSheet.Cells(ri, 0).Value = "합계"
        For ti = 0 To typeList.Count - 1
            listSheet.Cells(ri, 1 + ti).Value = vTot(ti)
        Next
        ' The grand total is the sum of the row totals, so it equals the sum of the vTot entries
        ' shown beside it.
        listSheet.Cells(ri, ciTot).Value = If(gTot > 0, gTot & "시간", "—")
        For c = 0 To totalCols - 1
            listSheet.Cells(ri, c).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
            listSheet.Cells(ri, c).BackColor = Color.FromArgb(47, 111, 180)
            listSheet.Cells(ri, c).ForeColor = Color.White
            listSheet.Cells(ri, c).HorizontalAlignment = CellHorizontalAlignment.Center
        Next

        Dim fpStats As New FarPoint.Win.Spread.FpSpread()
        fpStats.Dock = DockStyle.Fill
        ' Clears any default sheet so the built listSheet is the only sheet shown.
        fpStats.Sheets.Clear()
        fpStats.Sheets.Add(listSheet)
        fpStats.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
        fpStats.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded

        Dim lbl As New Label With {
            .Dock = DockStyle.Top,
            .Height = 46,
            .Font = New Font("맑은 고딕", 13, FontStyle.Bold),
            .ForeColor = Color.White,
            .BackColor = Color.FromArgb(47, 111, 180),
            .Padding = New Padding(16, 0, 0, 0),
            .TextAlign = ContentAlignment.MiddleLeft,
            .Text = "학급별 비교과 수업 시수 현황(계획)"
        }

        ' Width follows the column widths plus room for borders and scroll bars; four types give
        ' 96+368+108+42 = 614, kept within 380 to 1000 below.
        Dim vPopW As Integer = 96 + typeList.Count * 92 + 108 + 42
        ' Height grows 30 per row; ten classes give 80+330+62 = 472, kept within 260 to 760 below.
        Dim vPopH As Integer = 80 + (classRows.Count + 1) * 30 + 62
        Dim Dialog As New Form With {
            .Text = "학급별 비교과 수업 시수 현황(계획)",
            .Font = New Font("맑은 고딕", 9),
            .StartPosition = FormStartPosition.CenterParent,
            .FormBorderStyle = FormBorderStyle.Sizable,
            .MinimizeBox = False,
            .MaximizeBox = True,
            .ShowInTaskbar = False,
            .KeyPreview = True,
            .BackColor = Color.White,
            .ClientSize = New Size(Math.Min(1000, Math.Max(380, vPopW)), Math.Min(760, Math.Max(260, vPopH)))
        }

        Dim clientPanel As New Panel With {
            .Dock = DockStyle.Fill,
            .Padding = New Padding(14, 10, 14, 10),
            .BackColor = Color.White
        }
        clientPanel.Controls.Add(fpStats)

        Dim ButtonPanel As New Panel With {
            .Dock = DockStyle.Bottom,
            .Height = 52,
            .BackColor = Color.FromArgb(247, 250, 253)
        }
        Dim CloseButton As New Button With {
            .Text = "닫기", .Size = New Size(96, 34),
            .FlatStyle = FlatStyle.Flat,
            .BackColor = Color.White,
            .ForeColor = Color.FromArgb(47, 111, 180),
            .Cursor = Cursors.Hand,
            .Font = New Font("맑은 고딕", 10, FontStyle.Bold),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Right
        }
        CloseButton.FlatAppearance.BorderColor = Color.FromArgb(150, 185, 220)
        AddHandler CloseButton.Click, Sub(s, ev) Dialog.Close()
        ButtonPanel.Controls.Add(CloseButton)
        ' Keeps the close button pinned 16 pixels from the right edge whenever the panel is
        ' resized; the line after it places it once for the initial size.
        AddHandler ButtonPanel.Resize, Sub(s, ev) CloseButton.Left = ButtonPanel.ClientSize.Width - CloseButton.Width - 16
        CloseButton.Left = ButtonPanel.ClientSize.Width - CloseButton.Width - 16
        CloseButton.Top = 9

        ' Docked controls lay out in reverse add order, so the label takes the top and the button
        ' panel the bottom before the fill panel takes the rest.
        Dialog.Controls.Add(clientPanel)
        Dialog.Controls.Add(ButtonPanel)
        Dialog.Controls.Add(lbl)

        AddHandler Dialog.KeyDown, Sub(s, ev)
                                       ' KeyPreview lets the form see Escape before the grid does,
                                       ' so Escape closes the popup from any focused control.
                                       If ev.KeyCode = Keys.Escape Then Dialog.Close() : ev.Handled = True
                                   End Sub
        ' Returns focus to this form once the popup closes.
        AddHandler Dialog.FormClosed, Sub(s, ev) ActivateAndFocus()
        Dialog.Show(Me)
        ' Attached after Show, so clicking anywhere outside the non-modal popup closes it.
        AddHandler Dialog.Deactivate, Sub(s, ev) Dialog.Close()
    End Sub


    Private Sub SetupLeftCalendar()
        ' Runs only once; later calls keep the existing embedded calendar.
        If bigyoCalForm IsNot Nothing Then Return
        Try
            bigyoCalForm = New HangsaCalendarForm()
            bigyoCalForm.담당표시모드 = True
            AddHandler bigyoCalForm.DayPicked, AddressOf OnCalendarDayPicked
            bigyoCalForm.SetOwnerScale(1.2F)
            ' The calendar is embedded to the left of Spread at width 300 before holidays and
            ' event marks are pushed into it.
            bigyoCalForm.EmbedInSplitLeft(Spread, 300, "BigyoCalW")
            LoadCalendarHolidays()
            Load공휴일Set()
            RefreshCalendarEvents()
        Catch
        End Try
    End Sub

    Private Sub LoadCalendarHolidays()
        If bigyoCalForm Is Nothing Then Return
        Try
            ' Initializes the data store from the base path when no path has been set yet.
            If DevExpress.WindowsMailClient.Win.Data.EasyEduDb.DbPath = "" Then
                DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Initialize(AppSettings.GetBasePath())
            End If
            Dim holList As New List(Of Date)
            Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get공휴일(0)
            If dt IsNot Nothing Then
                For Each r As DataRow In dt.Rows
                    Dim ds = NormDate(r("날짜").ToString())
                    ' Only values that normalize to eight digits are parsed as yyyyMMdd; an
                    ' impossible date throws and is skipped alone, so one bad row does not drop
                    ' the rest.
                    If ds.Length = 8 Then
                        Try
                            holList.Add(New Date(CInt(ds.Substring(0, 4)), CInt(ds.Substring(4, 2)), CInt(ds.Substring(6, 2))))
                        Catch
                        End Try
                    End If
                Next
            End If
            bigyoCalForm.SetHolidayDates(holList)
        Catch
        End Try
    End Sub

    Private Sub RefreshCalendarEvents()
        ' Also returns after the calendar form has been disposed, so late refreshes are harmless.
        If bigyoCalForm Is Nothing OrElse bigyoCalForm.IsDisposed Then Return
        Dim dates As New List(Of Date)
        Dim ownerDates As New Dictionary(Of Date, String)
        Try
            If allRows IsNot Nothing Then
                For Each row As DataRow In allRows.Rows
                    Dim owner = row("OWNER").ToString().Trim()
                    ' With a filter set, only rows owned by that filter value are marked; an empty
                    ' filter marks every row.
                    If currentFilter <> "" AndAlso owner <> currentFilter Then Continue For
                    Dim ds = NormDate(row("DATE").ToString())
                    If ds.Length <> 8 Then Continue For
                    Dim d As Date
                    Try
                        d = New Date(CInt(ds.Substring(0, 4)), CInt(ds.Substring(4, 2)), CInt(ds.Substring(6, 2)))
                    Catch
                        Continue For
                    End Try
                    ' The date is marked even when no owner name is found below; the name only
                    ' feeds the day label.
                    dates.Add(d.Date)
                    Dim ownerName As String = owner
                    ' Drops a leading "비-" marker, and falls back to the DAMDANG column when OWNER
                    ' is blank.
                    If ownerName.StartsWith("비-") Then ownerName = ownerName.Substring(2)
                    If ownerName = "" Then ownerName = row("DAMDANG").ToString().Trim()
                    If ownerName = "" Then Continue For
                    If ownerDates.ContainsKey(d.Date) Then
                        ' Wrapping both sides in "·" makes the check match whole names only;
                        ' existing "A·B" plus "B" is unchanged, while plus "C" becomes "A·B·C".
                        If Not ("·" & ownerDates(d.Date) & "·").Contains("·" & ownerName & "·") Then
                            ownerDates(d.Date) &= "·" & ownerName
                        End If
                    Else
                        ownerDates(d.Date) = ownerName
                    End If
                Next
            End If
        Catch
        End Try
        ' Called outside the Try, so the calendar still receives whatever was collected before any
        ' failure.
        bigyoCalForm.SetBigyoJeondamDates(dates)
        bigyoCalForm.SetDayLabels(ownerDates)
    End Sub

    Private Sub OnCalendarDayPicked(d As Date, anchorScreenY As Integer)
        Try
            Dim s = Spread.ActiveSheet
            ' Sheet dates are compared in this digit form, because NormDate strips the separators
            ' from column 2.
            Dim sel = d.ToString("yyyyMMdd")

            Dim matches As New List(Of Integer)
            ' Row 0 is skipped here and in the blank-row search below.
            For r = 1 To s.RowCount - 1
                If NormDate(CellText(s, r, 2)) = sel Then matches.Add(r)
            Next

            If matches.Count > 0 Then
                Try
                    ' The active cell goes to the title column of the first match, and every
                    ' matching row is then selected across all columns.
                    s.SetActiveCell(matches(0), 7)
                    s.ClearSelection()
                    For Each ri In matches
                        s.AddSelection(ri, 0, 1, s.ColumnCount)
                    Next
                Catch
                End Try
                Spread.ShowRow(0, matches(0), VerticalPosition.Center)
                Spread.Focus()
                Return
            End If

            ' When no row has that date, a new entry is started only if editing is allowed and the
            ' grid is showing the current user's own rows.
            If 편집가능 AndAlso currentFilter = myId Then
                Dim pick As Integer = -1
                Dim r0 = s.RowCount - 1
                For r = 1 To r0
                    ' Reuses the first row with no title, date or owner; only when none exists is
                    ' a row added below the last one.
                    If CellText(s, r, 7) = "" AndAlso CellText(s, r, 2) = "" AndAlso CellText(s, r, COL_DAMDANG) = "" Then
                        pick = r : Exit For
                    End If
                Next
                If pick < 0 Then pick = MakeEmptyRowBelow(s.RowCount - 1)
                If pick < 0 Then Return
                s.Cells(pick, 4).Value = myId
                s.Cells(pick, COL_DAMDANG).Value = myName
                ' Written as yyyy.MM.dd, which NormDate reduces back to yyyyMMdd, so picking the
                ' same day again finds this row.
                s.Cells(pick, 2).Value = d.ToString("yyyy.MM.dd")
                s.Cells(pick, 3).Value = WeekdayKor(d)
                ' Renumbering, info and share UI are refreshed after the cells are filled so they
                ' see the new row.
                RenumberAndLock()
                UpdateInfo()
                RefreshShareUI()
                s.SetActiveCell(pick, 7)
                Spread.ShowRow(0, pick, VerticalPosition.Center)
                Spread.Focus()
            End If
        Catch
        End Try
    End Sub

    Private Sub TrimEndCombo(s As SheetView, r As Integer)
        Try
            Dim ps = ParsePeriod(CellText(s, r, 9))
            Dim items As New List(Of String) From {""}
            ' The end list starts at the start period and runs to 8, so start "3교시" offers "3교시"
            ' to "8교시"; an unreadable start lists from 1.
            For k = If(ps >= 1, ps, 1) To 8
                items.Add(k & "교시")
            Next
            ' A leading blank item allows clearing, and Editable lets the user type a value
            ' outside the list.
            Dim cbo As New ComboBoxCellType With {.Items = items.ToArray(), .Editable = True, .MaxDrop = 10}
            s.Cells(r, COL_END).CellType = cbo
            ' Resets the end to the start period whenever a start exists, overwriting any previous
            ' end.
            If ps >= 1 Then s.Cells(r, COL_END).Value = ps & "교시"
        Catch
        End Try
    End Sub
    Private Sub ApplyGridZoom(delta As Single)
        Try
            If Spread.Sheets.Count = 0 Then Return
            ' Zoom changes by delta and is clamped to ZOOM_MIN to ZOOM_MAX, then saved and shown
            ' in the tooltip.
            Dim nz As Single = Spread.ActiveSheet.ZoomFactor + delta
            If nz < ZOOM_MIN Then nz = ZOOM_MIN
            If nz > ZOOM_MAX Then nz = ZOOM_MAX
            Spread.ActiveSheet.ZoomFactor = nz
            SaveGridZoom(nz)
            UpdateZoomTip(nz)
        Catch
        End Try
    End Sub

    Private Sub LoadGridZoom()
        Try
            Using rk = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\EasyEdu\Main")
                If rk Is Nothing Then Return
                Dim v As String = TryCast(rk.GetValue("비교과행사Zoom", ""), String)
                Dim z As Single
                ' Invariant culture matches how SaveGridZoom writes the value, so a comma-decimal
                ' locale still reads "1.2"; out-of-range or unreadable values leave the zoom as
                ' is.
                If Single.TryParse(v, System.Globalization.NumberStyles.Float, System.Globalization.CultureInfo.InvariantCulture, z) _
                   AndAlso z >= ZOOM_MIN AndAlso z <= ZOOM_MAX Then
                    Spread.ActiveSheet.ZoomFactor = z
                    UpdateZoomTip(z)
                End If
            End Using
        Catch
        End Try
    End Sub

    Private Sub SaveGridZoom(z As Single)
        Try
            Using rk = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\EasyEdu\Main")
                ' Stored with one decimal, so 1.25 is saved as text rounded to one place.
                rk.SetValue("비교과행사Zoom", z.ToString("0.0", System.Globalization.CultureInfo.InvariantCulture))
            End Using
        Catch
        End Try
    End Sub

    Private Sub UpdateZoomTip(z As Single)
        Try
            ' The factor is shown as a percent, e.g. 1.2 gives "120%".
            Dim txt As String = "그리드 글씨 크게/작게 (현재 " & CInt(z * 100) & "%)"
            zoomTip.SetToolTip(btnFontUp, txt)
            zoomTip.SetToolTip(btnFontDown, txt)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' A null value and a value of only spaces both give "".
    ''' </summary>
    Private Function CellText(s As SheetView, r As Integer, c As Integer) As String
        Dim v = s.Cells(r, c).Value
        If v Is Nothing Then Return ""
        Return v.ToString().Trim()
    End Function

    ''' <summary>
    ''' Reads only the leading digits: "3교시" gives 3, "교시3" gives 0, and a digit run too long for
    ''' Integer also gives 0.
    ''' </summary>
    Private Function ParsePeriod(txt As String) As Integer
        If String.IsNullOrEmpty(txt) Then Return 0
        Dim sb As New StringBuilder()
        For Each ch As Char In txt
            If Char.IsDigit(ch) Then sb.Append(ch) Else Exit For
        Next
        If sb.Length = 0 Then Return 0
        Dim v As Integer
        If Integer.TryParse(sb.ToString(), v) Then Return v
        Return 0
    End Function

    ''' <summary>
    ''' Collects every digit anywhere in the text and keeps the first eight; a value with
    ''' single-digit month or day has fewer than eight digits and returns "".
    ''' </summary>
    Private Function NormDate(txt As String) As String
        If txt Is Nothing Then Return ""
        Dim sb As New StringBuilder()
        For Each ch As Char In txt
            If Char.IsDigit(ch) Then sb.Append(ch)
        Next
        Dim d As String = sb.ToString()
        If d.Length >= 8 Then Return d.Substring(0, 8)
        Return ""
    End Function

    Private Function WeekdayKor(d As Date) As String
        Dim names As String() = {"일", "월", "화", "수", "목", "금", "토"}
        ' DayOfWeek counts from Sunday as 0, matching the order of the names array.
        Return names(CInt(d.DayOfWeek))
    End Function

    '   "1학년" 같은 문자열이 아닌 숫자(1,2,…)를 반환한다.
    '   공란·비정상값은 0을 반환하여 호출 측에서 필터로 활용.
    Private Function GradeInt(txt As String) As Integer
        Return ParsePeriod(txt)         ' ParsePeriod → 숫자 파싱
    End Function

    ''' <summary>
    ''' A row can be shared only when date, subject, class, title, example and start columns are all
    ''' filled; the end column is not required.
    ''' </summary>
    Private Function HasShareRequired(s As SheetView, r As Integer) As Boolean
        Return CellText(s, r, 2) <> "" AndAlso CellText(s, r, 5) <> "" AndAlso CellText(s, r, 6) <> "" AndAlso
               CellText(s, r, 7) <> "" AndAlso CellText(s, r, 8) <> "" AndAlso CellText(s, r, 9) <> ""
    End Function

    ''' <summary>
    ''' When only one of start and end is filled it is copied into the other; both empty or both
    ''' filled are left unchanged.
    ''' </summary>
    Private Sub NormalizeStartEnd(s As SheetView, r As Integer)
        Dim st As String = CellText(s, r, 9)
        Dim en As String = CellText(s, r, COL_END)
        If st <> "" AndAlso en = "" Then s.Cells(r, COL_END).Value = st
        If en <> "" AndAlso st = "" Then s.Cells(r, 9).Value = en
    End Sub

    Private Function GradeStr(v As String) As String
        Dim n = ParsePeriod(v)
        ' Only grades 1 to 6 produce text; anything else, including blank, gives "".
        If n >= 1 AndAlso n <= 6 Then Return n & "학년"
        Return ""
    End Function

    '   학급 번호를 정수로 반환한다.
    '       "전반" / "전" 포함 → 0  (전반)
    '       그 외              → 숫자 추출 (1,2,…)
    Private Function BanInt(txt As String) As Integer
        If txt Is Nothing Then Return 0
        If txt.Contains("전") Then Return 0
        Return ParsePeriod(txt)         ' ParsePeriod → 숫자 파싱
    End Function

    ' ══════════════════════════════════════════════════════
    '  REPO 매핑 헬퍼
    ' ══════════════════════════════════════════════════════

    '   학급 번호를 표시 문자열로 변환

    Private Function BanStr(v As String) As String
        Dim n = ParsePeriod(v)
        ' Zero, blank and unreadable values all map to "전반", matching BanInt mapping "전반" to 0.
        If n <= 0 Then Return "전반"
        Return n & "반"
    End Function

    '   학교명에 "초등학교" 누락 시 자동 보정
    Private Function FixSchool(sc As String) As String
        If sc Is Nothing Then Return ""
        sc = sc.Trim()
        If sc = "" Then Return ""
        ' Trims first, so an input with trailing spaces and the suffix is returned trimmed without
        ' a second suffix.
        If sc.EndsWith("초등학교") Then Return sc
        Return sc & "초등학교"
    End Function

    Private Function EscSql(v As String) As String
        If v Is Nothing Then Return ""
        ' Doubles each single quote so the value can sit inside a single-quoted SQL literal.
        Return v.Replace("'", "''")
    End Function

    Private Function SafeRead(db As MariaDB, idx As Integer) As String
        ' Any read failure or null column value becomes "", so callers never handle exceptions or
        ' Nothing from a read.
        Try
            Dim v = db.Read(idx)
            If v Is Nothing Then Return ""
            Return v.ToString()
        Catch
            Return ""
        End Try
    End Function

    Private Function PickDate(initial As Date) As Date?
        ' The picker opens at the current mouse position with this form as its owner.
        Return DevExpress.WindowsMailClient.Win.Utils.DevCalendarPicker.Pick(
            Me, initial, System.Windows.Forms.Cursor.Position, 0, 0)
    End Function

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Disposes the designer components before the base form.
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

End Class
End Namespace
