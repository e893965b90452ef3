Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
Partial Public Class WeeklyJeondamForm
    Inherits EduXtraForm

    ' ============================================================
    '  출력 미리보기 단추 → 한글/워드 파일 경로
    ' ============================================================
    Private Function Export(exporter As WeeklyJeondamHwpExporter, kind As String) As String
        ' "Docx" returns whatever ExportDocx returns; any other kind runs the HWP export and then
        ' hands back the path the exporter recorded in LastHwpPath.
        If kind = "Docx" Then Return exporter.ExportDocx()
        ' 미리보기창이 만든 파일을 직접 여므로 변환기는 조용히 끝낸다.
        exporter.Export(False, True, False)
        ' LastHwpPath is read only after Export returns, so the caller gets the file from this
        ' call's run.
        Return exporter.LastHwpPath
    End Function

    ''' <summary>다른 창에서 교육과정을 저장하면 캐시를 비우고 같은 학년이면 다시 불러온다.</summary>
    Private Sub OnCurriculumChanged(학년 As Integer)
        ' Every failure in this handler is swallowed, so a broken reload never reaches the window
        ' that raised the change.
        Try
            ' The cache is cleared for any grade before the grade check, so other grades also read
            ' fresh curriculum data when they next load.
            curriculumCache.Clear()
            If 학년 <> selectedGrade Then Return
            ' BeginInvoke needs a live window handle, so a disposed form or one without a handle
            ' skips the reload.
            If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
            ' BeginInvoke queues the reload on this form's UI thread without blocking the caller.
            Me.BeginInvoke(New VoidAction(Sub()
                                              Try
                                                  LoadWeekData()
                                                  ' The footer message is set only after LoadWeekData
                                                  ' succeeds; an exception skips it silently.
                                                  footerLabel.Text = "  교육과정 변경이 반영되었습니다"
                                              Catch
                                              End Try
                                          End Sub))
        Catch
        End Try
    End Sub

    ' ============================================================
    '  공휴일 — 그 요일의 수업을 지우고 첫 교시에 휴일명을 적는다.
    ' ============================================================
    Private Sub ApplyHolidays(s As SheetView)
        Try
            Dim dt = EasyEduDb.Get공휴일(selectedGrade)
            ' No holidays for the selected grade leaves the sheet untouched.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            Dim map As New Dictionary(Of String, String)
            For Each hr As DataRow In dt.Rows
                ' Dates are normalised with NormDate so they can match the strings from
                ' ComputeCellDate. Blank dates are dropped, and a repeated date keeps the last
                ' holiday name.
                Dim ds = WeeklyHangsaHelper.NormDate(Convert.ToString(hr("날짜")))
                If ds <> "" Then map(ds) = Convert.ToString(hr("휴일명"))
            Next
            Dim ppd = GetPeriodsPerDay()
            ' The five weekdays each take ppd consecutive rows from row 2. For example, with ppd =
            ' 6, d = 2 starts at row 14 and covers rows 14 to 19.
            For d As Integer = 0 To 4
                Dim ds = ComputeCellDate(d)
                If ds = "" OrElse Not map.ContainsKey(ds) Then Continue For
                Dim firstRow = 2 + d * ppd
                ' Math.Min keeps the loop inside a sheet that has fewer rows than the full layout.
                For r As Integer = firstRow To Math.Min(firstRow + ppd - 1, s.RowCount - 1)
                    For c As Integer = COL_CLASS To COL_NOTE
                        ' The move columns keep their own value, lock and colour.
                        If c = COL_MOVE_LEFT OrElse c = COL_MOVE_RIGHT Then Continue For
                        s.Cells(r, c).Value = Nothing
                        ' Holiday periods are emptied and locked so nothing can be entered on that
                        ' day.
                        s.Cells(r, c).Locked = True
                        s.Cells(r, c).BackColor = Color.FromArgb(255, 248, 248)
                    Next
                Next
                ' On a short sheet the day's first row may not exist, and then no label is
                ' written.
                If firstRow < s.RowCount Then
                    s.Cells(firstRow, COL_CONTENT).Value = "★ " & map(ds) & " (공휴일)"
                    s.Cells(firstRow, COL_CONTENT).ForeColor = Color.FromArgb(200, 30, 30)
                End If
            Next
        Catch ex As Exception
            Debug.WriteLine("ApplyHolidays(200) 오류: " & ex.Message)
        End Try
    End Sub

    ' ============================================================
    '  학년 행사 — 행사 교시를 hangsaSlots 에 담고(차시 밀기에서 건너뜀) 화면에 적는다.
    ' ============================================================
    Private Sub ApplyHangsaToWeek(s As SheetView)
        ' The set is cleared outside the Try, so a failed load never leaves slots from an earlier
        ' week behind.
        hangsaSlots.Clear()
        Try
            Dim ppd = GetPeriodsPerDay()
            ' Each tuple carries the day index (Item1), first and last period (Item2, Item3) and
            ' the event name (Item4).
            For Each t In WeeklyHangsaHelper.GetHangsaSlotsForWeek(selectedGrade, tyear, AddressOf ComputeCellDate)
                ' 교시가 없는 행사는 그날 첫 줄에 알림만 적는다.
                If t.Item2 < 1 Then
                    AnnotateDayTop(s, t.Item1, "● " & t.Item4, Color.Blue, "")
                    Continue For
                End If
                ' The period range is clamped to ppd. For example, an event on periods 3 to 8 with
                ' ppd = 6 marks periods 3 to 6.
                For p As Integer = t.Item2 To Math.Min(t.Item3, ppd)
                    Dim r = 2 + t.Item1 * ppd + (p - 1)
                    If r >= s.RowCount Then Exit For
                    ' Slot keys use the "day|period" format that BuildJeondamSisuExportRows
                    ' matches against lesson DayIndex and Period.
                    hangsaSlots.Add(t.Item1 & "|" & p)
                    Dim existing = SafeGet(s, r, COL_CONTENT)
                    ' The event name goes above any existing content, separated by a line feed, so
                    ' lesson text is kept.
                    s.Cells(r, COL_CONTENT).Value = If(existing = "", t.Item4, t.Item4 & vbLf & existing)
                    s.Cells(r, COL_CONTENT).ForeColor = Color.Blue
                    ' An existing subject stays but is coloured blue; only an empty subject cell
                    ' becomes "행사".
                    If SafeGet(s, r, COL_SUBJECT) = "" Then s.Cells(r, COL_SUBJECT).Value = "행사"
                    s.Cells(r, COL_SUBJECT).ForeColor = Color.Blue
                Next
            Next
        Catch ex As Exception
            Debug.WriteLine("ApplyHangsaToWeek(200) 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>고른 학년-반 단추와 같은 학반 칸을 노랗게 칠한다 (0 이면 모두 원래 색).</summary>
    Private Sub HighlightSelectedClassRows(s As SheetView)
        Try
            ' For example, grade 3 and ban 2 give "3-2", which must equal the class cell text
            ' exactly.
            Dim target As String = If(highlightGrade > 0, highlightGrade & "-" & highlightBan, "")
            Dim ppd = GetPeriodsPerDay()
            For d As Integer = 0 To 4
                For p As Integer = 1 To ppd
                    Dim r = 2 + d * ppd + (p - 1)
                    If r >= s.RowCount Then Exit For
                    Dim hit = target <> "" AndAlso SafeGet(s, r, COL_CLASS) = target
                    ' Rows that do not match are reset to the day colour, which also clears an
                    ' earlier highlight.
                    s.Cells(r, COL_CLASS).BackColor = If(hit, Color.FromArgb(255, 236, 150), dayColors(d))
                Next
            Next
        Catch
        End Try
    End Sub

    ''' <summary>요일마다 마지막 수업 뒤의 빈 교시 줄을 접는다 (요일당 MIN_DAY_ROWS 줄은 남긴다).</summary>
    Private Sub TrimEmptyPeriodRows(s As SheetView)
        Try
            Dim ppd = GetPeriodsPerDay()
            For d As Integer = 0 To 4
                ' lastUsed ends as the highest period with a subject or content, or 0 for an empty
                ' day.
                Dim lastUsed As Integer = 0
                For p As Integer = 1 To ppd
                    Dim r = 2 + d * ppd + (p - 1)
                    If r < s.RowCount AndAlso (RowHasLesson(s, r) OrElse SafeGet(s, r, COL_CONTENT) <> "") Then lastUsed = p
                Next
                ' Rows past keep get height 0, which hides them without removing them, so the row
                ' formula stays valid for later passes.
                Dim keep = Math.Max(lastUsed, MIN_DAY_ROWS)
                For p As Integer = 1 To ppd
                    Dim r = 2 + d * ppd + (p - 1)
                    If r >= s.RowCount Then Exit For
                    s.Rows(r).Height = If(p <= keep, DataRowHeight(), 0.0F)
                Next
            Next
        Catch ex As Exception
            Debug.WriteLine("TrimEmptyPeriodRows 오류: " & ex.Message)
        End Try
    End Sub

    Private Function RowHasLesson(s As SheetView, row As Integer) As Boolean
        ' Event rows count as lessons too, because ApplyHangsaToWeek fills the subject with "행사".
        Return SafeGet(s, row, COL_SUBJECT) <> ""
    End Function

    Private Function DataRowHeight() As Single
        ' The fixed height restores rows that TrimEmptyPeriodRows keeps visible.
        Return 28.0F
    End Function

    ''' <summary>"3학년"→3, "2반"→2. 숫자가 없으면 0.</summary>
    Private Shared Function FirstIntOf(text As String) As Integer
        ' Only the first run of digits is used, so "3-2" gives 3; Nothing is treated as empty, and
        ' a number too large for Integer leaves 0.
        Dim m = System.Text.RegularExpressions.Regex.Match(If(text, ""), "\d+")
        Dim n As Integer = 0
        If m.Success Then Integer.TryParse(m.Value, n)
        Return n
    End Function

    ''' <summary>시수 칸 표시: 0 이하는 "-".</summary>
    Private Shared Function SisuNum(n As Integer) As String
        Return If(n > 0, n.ToString(), "-")
    End Function

    ''' <summary>굴림체 고정폭 한 줄: 칸마다 오른쪽 맞춤(한글 2칸), 끝에 합계.</summary>
    Private Shared Function BuildJeondamRow(cells As List(Of String), totalText As String) As String
        ' Every field, the total included, is padded to 10 display columns.
        Const W As Integer = 10
        Dim sb As New System.Text.StringBuilder()
        For Each c In cells.Concat({totalText})
            Dim t = If(c, "")
            ' Characters above code 127 count as two columns. For example, "국어" is 4 wide and gets
            ' 6 leading spaces; wider text gets no padding and is not cut.
            Dim textWidth = t.Sum(Function(ch) If(AscW(ch) > 127, 2, 1))
            sb.Append(New String(" "c, Math.Max(0, W - textWidth))).Append(t)
        Next
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' 시수표 행: 학반+과목약자(예 "3-2과")마다 {이름, 순수수업, 행사, 합계, 편성, 기준}.
    ''' 순수수업·행사는 이번 주까지의 누계, 편성은 학기 전체 배치 수, 기준은 시수조정의 학기 시수.
    ''' 마지막 행은 합계.
    ''' </summary>
    Private Function BuildJeondamSisuExportRows() As List(Of String())
        Dim result As New List(Of String())()
        Dim keys As New List(Of String)()
        Dim 순수 As New Dictionary(Of String, Integer), 행사 As New Dictionary(Of String, Integer)
        Dim 편성 As New Dictionary(Of String, Integer), 기준 As New Dictionary(Of String, Integer)
        Dim add = Sub(d As Dictionary(Of String, Integer), k As String, v As Integer)
                      ' A missing key starts at 0 before v is added.
                      d(k) = If(d.ContainsKey(k), d(k), 0) + v
                  End Sub
        Try
            ' Every week of the term is loaded so the 편성 count covers the whole term.
            For Each wd In repo.LoadJeondamAllWeeks(jeondamTeacherName, selectedGrade, selectedBan, hakki, tyear)
                If wd Is Nothing OrElse wd.Lessons Is Nothing Then Continue For
                ' Event slots are looked up per week and per grade, and cached only for the
                ' current week.
                Dim slotsByGrade As New Dictionary(Of Integer, HashSet(Of String))
                For Each l In wd.Lessons
                    If l Is Nothing OrElse l.IsEmpty Then Continue For
                    Dim 과목 As String = "", 학반 As String = ""
                    ParseJeondamCell(l.SubjectCode, 과목, 학반)
                    If 과목 = "" OrElse 학반 = "" Then Continue For
                    Dim abbr = SubjAbbr(과목)
                    ' Entries with the abbreviation "행" are left out of every column.
                    If abbr = "행" Then Continue For
                    ' An empty mySubjects list lets every subject through.
                    If mySubjects.Count > 0 AndAlso Not mySubjects.Contains(abbr) Then Continue For
                    ' A key such as "3-2" plus "과" becomes "3-2과". The keys list keeps first-seen
                    ' order for the output rows.
                    Dim key = 학반 & abbr
                    If Not keys.Contains(key) Then keys.Add(key)
                    ' 편성 counts every week, while 순수 and 행사 below stop after currentWeek.
                    add(편성, key, 1)
                    If wd.WeekNumber > currentWeek Then Continue For
                    Dim g = FirstIntOf(학반)
                    If Not slotsByGrade.ContainsKey(g) Then slotsByGrade(g) = repo.LoadHangsaSlots(wd, g, tyear)
                    ' A lesson sitting in an event slot counts as 행사 instead of 순수.
                    If slotsByGrade(g).Contains(l.DayIndex & "|" & l.Period) Then
                        add(행사, key, 1)
                    Else
                        add(순수, key, 1)
                    End If
                Next
            Next
        Catch ex As Exception
            ' An exception stops the loop, but the counts gathered so far are still output.
            Debug.WriteLine("BuildJeondamSisuExportRows 오류: " & ex.Message)
        End Try

        ' 기준: 학년별 시수조정의 학기 시수 (과목 전체이름으로 찾음)
        Dim 시수표 As New Dictionary(Of Integer, DataTable)
        For Each key In keys
            Try
                Dim g = FirstIntOf(key)
                ' Each grade's 시수조정 table is fetched once. The key's last character is mapped back
                ' to the full subject name.
                If Not 시수표.ContainsKey(g) Then 시수표(g) = EasyEduDb.Get시수조정(g, tyear)
                Dim full = SubjFullName(key.Substring(key.Length - 1))
                ' A missing table leaves 기준 at 0 for that key.
                If 시수표(g) Is Nothing Then Continue For
                For Each row As DataRow In 시수표(g).Rows
                    If Convert.ToString(row("교과명")).Trim() <> full Then Continue For
                    ' A term text containing "1" reads the first-term column, otherwise the
                    ' second. Val takes the leading number, and several matching rows are summed.
                    add(기준, key, CInt(Val(Convert.ToString(row(If(hakki.Contains("1"), "일학기시수", "이학기시수"))))))
                Next
            Catch
            End Try
        Next

        Dim tot(4) As Integer
        For Each key In keys
            Dim v = {If(순수.ContainsKey(key), 순수(key), 0), If(행사.ContainsKey(key), 행사(key), 0), 0,
                     If(편성.ContainsKey(key), 편성(key), 0), If(기준.ContainsKey(key), 기준(key), 0)}
            ' The 합계 column is 순수 plus 행사; for example, 12 and 2 give 14.
            v(2) = v(0) + v(1)
            For i = 0 To 4 : tot(i) += v(i) : Next
            result.Add({key, v(0).ToString(), v(1).ToString(), v(2).ToString(), v(3).ToString(), v(4).ToString()})
        Next
        ' The final row adds up each of the five numeric columns over all keys.
        result.Add({"합계", tot(0).ToString(), tot(1).ToString(), tot(2).ToString(), tot(3).ToString(), tot(4).ToString()})
        Return result
    End Function

End Class
End Namespace
