' Computes and paints a subject-hours summary grid, checks hours before a save, writes the
' timetable grid to the database, and serializes it to JSON. UpdateHoursSummary rebuilds the
' summary sheet only when its header row no longer matches the collected subject keys. It then
' fills nine calculated rows (semester 1, semester 2 and annual actual hours, their signed
' difference from the standard, and the standard), plus a tenth row of stored adjustments.
' SaveToDb writes every non-empty lesson cell to a week/day/period table and writes GridToJson's
' output as one "연간" record, keeping the other semester's part of the stored record when saving
' from a semester tab. The Friend helpers set selectedGrade/selectedBan and reload through
' OnSemesterChanged with isLoading held True, then read, save or edit cells through the same
' paths.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports System.Text
Imports System.IO
Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits DevExpress.WindowsMailClient.Win.Forms.EduXtraForm


    ' ═══════════════════════════════════════════════════════════════
    '  과목_시간 요약 (fpHoursSummary) - ★ 계산 로직 ★
    ' ═══════════════════════════════════════════════════════════════
    Private Sub UpdateHoursSummary()
        ' Exits quietly when the summary grid control is absent.
        If fpHoursSummary Is Nothing Then Exit Sub

        ' 계산 전 순수과목시수 원천 갱신 - 전체미리보기 초기화 대비
        Try
            ' Refreshes the pure-hours source before counting; any failure is swallowed so the
            ' summary still redraws from whatever data is already there.
            UpdatePureHours()
        Catch
        End Try

        ' The grid is rebuilt unless the active sheet has exactly one column per key plus the
        ' leading label column, and row 0 of columns 1 onward holds the keys in the same order.
        ' For example, keys {A, B} need ColumnCount 3 with headers "A" and "B".
        Dim keys As List(Of String) = CollectJeondamKeys()

        Dim needSetup As Boolean = True
        If fpHoursSummary.Sheets.Count > 0 Then
            Dim s = fpHoursSummary.ActiveSheet
            If s IsNot Nothing AndAlso s.ColumnCount = keys.Count + 1 Then
                Dim same = True
                For i As Integer = 0 To keys.Count - 1
                    Dim v = If(s.Cells(0, i + 1).Value, "").ToString()
                    If v <> keys(i) Then
                        same = False : Exit For
                    End If
                Next
                If same Then needSetup = False
            End If
        End If

        ' SetupHoursSummaryGrid may still leave the control with no sheet, so the count is checked
        ' again before any sheet is used.
        If needSetup Then SetupHoursSummaryGrid()
        If fpHoursSummary.Sheets.Count = 0 Then Exit Sub

        Dim ws = fpHoursSummary.ActiveSheet
        If ws Is Nothing Then Exit Sub

        ' ★ SisuPreview와 동일하게 - 명시적으로 빈 Dictionary 생성
        Dim cnt_10_1 As New Dictionary(Of String, Integer)()
        Dim cnt_10_2 As New Dictionary(Of String, Integer)()

        Dim cnt_10_1_temp As Dictionary(Of String, Integer) = Nothing
        Dim cnt_10_2_temp As Dictionary(Of String, Integer) = Nothing
        ' Both temp variables start as Nothing and are passed to CalcSubjectHoursBySemester. They
        ' are then copied over the New dictionaries, so the per-semester counts come only from
        ' what that call leaves in them.
        CalcSubjectHoursBySemester(cnt_10_1_temp, cnt_10_2_temp)

        cnt_10_1 = cnt_10_1_temp
        cnt_10_2 = cnt_10_2_temp

        ' ── 초기화 ────────────────────────────────────────────────
        ' 행1~9: 9행 계산 구조
        ' 행10: 증감 (연한 파란색 배경 #DFF0FB)
        For r As Integer = 1 To Math.Min(10, ws.RowCount - 1)
            For c As Integer = 1 To ws.ColumnCount - 1
                ws.Cells(r, c).Value = ""
                ws.Cells(r, c).ForeColor = Color.Black
                If r = 10 Then
                    ws.Cells(r, c).BackColor = Color.FromArgb(&HDF, &HF0, &HFB)
                ElseIf r = 3 OrElse r = 6 OrElse r = 9 Then
                    ws.Cells(r, c).BackColor = If(r = 9, Color.White, Color.FromArgb(255, 250, 222))
                    ws.Cells(r, c).ForeColor = Color.Black
                Else
                    ' 기본 흰색
                    ws.Cells(r, c).BackColor = Color.White
                    If r = 1 OrElse r = 4 OrElse r = 7 Then
                        ws.Cells(r, c).ForeColor = Color.FromArgb(28, 43, 58)
                    End If
                End If

            Next
        Next

        ' ── 각 교과 값 채우기 ────────────────────────────────────────────────
        For col_idx As Integer = 0 To keys.Count - 1
            ' Key i is written to column i + 1, the same order the header check above relies on.
            Dim jk As String = keys(col_idx)
            Dim c As Integer = col_idx + 1

            ' A key missing from a semester map counts as zero hours.
            Dim cnt1 As Integer = If(cnt_10_1.ContainsKey(jk), cnt_10_1(jk), 0)
            Dim cnt2 As Integer = If(cnt_10_2.ContainsKey(jk), cnt_10_2(jk), 0)
            Dim pureHours As Integer = cnt1 + cnt2

            Dim totalKijun As Integer = GetKijunHoursForKey(jk)      ' 교과별 (고학년/저학년 시간배정 반영)
            Dim kijun1 As Integer = GetKijunHoursByKeyAndSemester(jk, 1)
            Dim kijun2 As Integer = GetKijunHoursByKeyAndSemester(jk, 2)
            ' The annual standard is the sum of the two semester standards, e.g. 34 + 34 = 68.
            Dim kijun_total As Integer = kijun1 + kijun2

            ' 1행. 순수과목시수_1학기
            ws.Cells(1, c).Value = If(cnt1 > 0, cnt1.ToString(), "")
            ' When no baseline exists for the key, the current count is used as the baseline, so
            ' that subject is never highlighted. Highlighting is skipped while either loading flag
            ' is set.
            Dim base1_val As Integer = If(baselineHours1.ContainsKey(jk), baselineHours1(jk), cnt1)
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso base1_val <> cnt1 Then
                ws.Cells(1, c).BackColor = Color.FromArgb(255, 255, 150)
            End If
            ' 2행. 1학기 증감
            If kijun1 > 0 Then
                ' A difference is written only when a standard exists; otherwise the cell stays
                ' blank from the reset. For example, cnt1 = 30 and kijun1 = 34 gives "-4" in blue.
                SetDiffCell(ws, 2, c, cnt1 - kijun1)
            End If
            ' Row 2 gets the same yellow highlight as row 1 even when it was left blank.
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso base1_val <> cnt1 Then
                ws.Cells(2, c).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' 3행. 1학기 배정
            ws.Cells(3, c).Value = If(kijun1 > 0, kijun1.ToString(), "")

            ' 4행. 순수과목시수_2학기
            ws.Cells(4, c).Value = If(cnt2 > 0, cnt2.ToString(), "")
            ' Semester 2 follows the same baseline and highlight rule, using baselineHours2.
            Dim base2_val As Integer = If(baselineHours2.ContainsKey(jk), baselineHours2(jk), cnt2)
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso base2_val <> cnt2 Then
                ws.Cells(4, c).BackColor = Color.FromArgb(255, 255, 150)
            End If
            ' 5행. 2학기 증감
            If kijun2 > 0 Then
                SetDiffCell(ws, 5, c, cnt2 - kijun2)
            End If
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso base2_val <> cnt2 Then
                ws.Cells(5, c).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' 6행. 2학기 배정
            ws.Cells(6, c).Value = If(kijun2 > 0, kijun2.ToString(), "")

            ' 7행. 연간 순수과목시수
            ws.Cells(7, c).Value = If(pureHours > 0, pureHours.ToString(), "")
            ' The annual row is highlighted when either semester's count differs from its
            ' baseline.
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso (base1_val <> cnt1 OrElse base2_val <> cnt2) Then
                ws.Cells(7, c).BackColor = Color.FromArgb(255, 255, 150)
            End If
            ' 8행. 연간 증감
            If kijun_total > 0 Then
                ' For example, pureHours = 70 and kijun_total = 68 gives "+2" in red.
                SetDiffCell(ws, 8, c, pureHours - kijun_total)
            End If

            ' 9행. 시수배정
            ws.Cells(9, c).Value = If(kijun_total > 0, kijun_total.ToString(), "")

            ' 10행. 증감 (시수조정 DB 기반, 연한 파란색 배경)
            Dim 증감val As Integer = Get증감ForKey(jk)
            ' Row 10 is always filled, so a zero shows as "0" rather than blank, and positive
            ' values get an explicit plus sign.
            ws.Cells(10, c).Value = If(증감val > 0, "+" & CStr(증감val), 증감val.ToString())
            ws.Cells(10, c).BackColor = Color.FromArgb(&HDF, &HF0, &HFB)
            If 증감val > 0 Then
                ws.Cells(10, c).ForeColor = Color.Red
            ElseIf 증감val < 0 Then
                ws.Cells(10, c).ForeColor = Color.Blue
            Else
                ws.Cells(10, c).ForeColor = Color.Black
            End If
        Next col_idx

        ' ── 초점 셀 배경색 복원 ──────────────────────────────────────────
        Try
            ' The reset above painted over the focused cell, so its post-fill color is stored in
            ' _초점원색 before the focus highlight is reapplied. The bounds check skips row 0 and
            ' column 0.
            If _초점행 >= 1 AndAlso _초점행 < ws.RowCount AndAlso _초점열 >= 1 AndAlso _초점열 < ws.ColumnCount Then
                _초점원색 = ws.Cells(_초점행, _초점열).BackColor
                ws.Cells(_초점행, _초점열).BackColor = Color.FromArgb(&HBE, &HD8, &HF5)
            End If
        Catch
        End Try

        ' ★ 주간시수 업데이트 (시수요약표 둘째줄)
        Try
            ' The weekly hours line is refreshed only after the grid values are final; its failure
            ' does not affect the summary.
            UpdateWeeklyHours()
        Catch
        End Try

        ' ★ 시수미리보기 창 자동 재조정 (실제 표 크기에 맞춰 리사이즈)
        Try
            ' The preview window is resized to the updated grid only while it is shown.
            If sisuForm IsNot Nothing AndAlso sisuForm.Visible Then
                sisuForm.AutoFitSize(fpHoursSummary)
            End If
        Catch
        End Try

        ' ★ 진단 로그 - EASYEDU_SISUDUMP=1 일 때만 (보고서에서 라이브 데이터 확인용)
        Try
            ' Appends one diagnostic line to sisudump.log in the startup folder, only when the
            ' variable is exactly "1". Any I/O error is swallowed.
            If Environment.GetEnvironmentVariable("EASYEDU_SISUDUMP") = "1" Then
                Dim sb = New System.Text.StringBuilder()
                sb.Append(DateTime.Now.ToString("HH:mm:ss.fff"))
                sb.Append(" UpdateHoursSummary: keys=").Append(keys.Count)
                sb.Append(" [").Append(String.Join(",", keys)).Append("]")
                sb.Append(" cols=").Append(ws.ColumnCount)
                sb.Append(" map1=").Append(cnt_10_1.Count).Append(" map2=").Append(cnt_10_2.Count)
                sb.Append(" teacher=").Append(If(teacherName, ""))
                If sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed Then
                    sb.Append(" 창=").Append(sisuForm.Width).Append("x").Append(sisuForm.Height)
                    sb.Append(" visible=").Append(sisuForm.Visible)
                End If
                IO.File.AppendAllText(IO.Path.Combine(Application.StartupPath, "sisudump.log"), sb.ToString() & Environment.NewLine, System.Text.Encoding.UTF8)
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes a signed difference: positive values get "+" and red, negative values keep the minus
    ''' from ToString and turn blue, and zero shows "0" in dark gray.
    ''' </summary>
    Private Sub SetDiffCell(s As SheetView, row As Integer, col As Integer, diff As Integer)
        If diff > 0 Then
            s.Cells(row, col).Value = "+" & diff
            s.Cells(row, col).ForeColor = Color.Red
        ElseIf diff < 0 Then
            s.Cells(row, col).Value = diff.ToString()
            s.Cells(row, col).ForeColor = Color.Blue
        Else
            s.Cells(row, col).Value = "0"
            s.Cells(row, col).ForeColor = Color.FromArgb(40, 40, 40)
        End If
    End Sub

    ''' <summary>
    ''' 교과명으로 증감시수 조회 (시수조정)
    ''' </summary>
    Private Function Get증감ForKey(jeondamKey As String) As Integer
        ' Splits the key into subject name, grade and room code, falling back to selectedGrade
        ' when no grade is parsed. It then reads the adjustment table for that grade and the
        ' current year. Any exception, empty table or missing 증감시수 column yields 0.
        Try
            Dim 교과명 As String = ""
            Dim 학년 As Integer = 0
            Dim 실코드 As Integer = 0
            ParseJeondamKey(jeondamKey, 교과명, 학년, 실코드)
            If 학년 = 0 Then 학년 = selectedGrade

            Dim dt = EasyEduDb.Get시수조정(학년, AppSettings.gYear)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return 0
            If Not dt.Columns.Contains("증감시수") Then Return 0

            ' Odd grades match "홀수학년" and even grades match "짝수학년", e.g. grade 3 gives "홀수학년" and
            ' grade 4 gives "짝수학년".
            Dim 학기구분칼럼 As String = If(학년 Mod 2 = 1, "홀수학년", "짝수학년")
            Dim has학기구분 As Boolean = dt.Columns.Contains("학기구분")

            For Each r As DataRow In dt.Rows
                ' The table's subject name is trimmed and shortened with SubjectToShort before the
                ' exact comparison with the parsed name.
                Dim dt교과명 = SubjectToShort(r("교과명").ToString().Trim())
                If dt교과명 <> 교과명 Then Continue For

                Dim 학기구분val = If(has학기구분, r("학기구분").ToString().Trim(), "")
                ' The first row that matches wins. A blank 학기구분, or a table without that column,
                ' matches either parity. An unparseable 증감시수 returns 0.
                If 학기구분val = 학기구분칼럼 OrElse 학기구분val = "" Then
                    Dim v As Integer = 0
                    Integer.TryParse(r("증감시수").ToString(), v)
                    Return v
                End If
            Next
        Catch
        End Try
        Return 0
    End Function

    Private Function ValidateBeforeSave() As Boolean
        ' Every path, including the catch, returns True, so this check never blocks a save; it can
        ' only show a warning.
        Try
            Dim subjectHours = CalcSubjectHours()
            ' No warning is shown when nothing was computed.
            If subjectHours.Count = 0 Then Return True

            Dim keys As List(Of String) = CollectJeondamKeys()
            ' The actual total sums every entry in subjectHours, while the standard total sums
            ' only over the collected keys.
            Dim actualTotal As Integer = subjectHours.Values.Sum()
            Dim kijunTotal As Integer = 0
            For Each k In keys : kijunTotal += GetKijunHoursForKey(k) : Next

            ' A grid with zero actual hours is treated as not yet filled, and no warning is shown.
            If actualTotal = 0 Then Return True

            Dim diffs As New List(Of String)
            For Each k In keys
                Dim actual As Integer = If(subjectHours.ContainsKey(k), subjectHours(k), 0)
                Dim kijun As Integer = GetKijunHoursForKey(k)
                Dim d As Integer = actual - kijun
                ' d already carries its own minus sign, so only a "+" is added, e.g. 36 against 34
                ' gives "k: +2" and 31 against 34 gives "k: -3".
                If d <> 0 Then diffs.Add($"{k}: {If(d > 0, "+", "")}{d}")
            Next

            If diffs.Count > 0 Then
                ' The headline uses the absolute difference of the totals, so +2 in one key and -2
                ' in another reads "0시수 다릅니다" while both lines are still listed.
                Dim msg As String = $"기준보다 {Math.Abs(actualTotal - kijunTotal)}시수 다릅니다.{vbCrLf}{vbCrLf}"
                ' At most three differences are listed, then a count of the rest, e.g. five
                ' differences show three lines plus "… 외 2건".
                msg &= String.Join(vbCrLf, diffs.Take(3))
                msg &= If(diffs.Count > 3, vbCrLf & "… 외 " & (diffs.Count - 3) & "건", "")
                ' 항상 저장 (경고만 표시)
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(msg, "시수 확인",
                    System.Windows.Forms.MessageBoxButtons.OK,
                    System.Windows.Forms.MessageBoxIcon.Warning)
            End If
        Catch ex As Exception
            Debug.WriteLine("ValidateBeforeSave 오류: " & ex.Message)
        End Try
        Return True
    End Function

    ' ★ 테스트 전용: 학년/반 지정해 100% 도는 저장 + 강제 내부로드→SaveToDb.
    '   로직 자체는 원본(UpdateHoursSummary/SaveToDb)을 그대로 타므로 진짜 테스트입니다.
    Friend Sub SaveToDbForTest(Optional grade As Integer = 0, Optional ban As Integer = 0)
        ' With grade 0 the current grid is saved as it is. Otherwise the grade is switched (and
        ' ban too if it is 1 or more), the subject controls are rebuilt, and the grid is reloaded
        ' before saving. isLoading is True only around the reload, which in UpdateHoursSummary
        ' suppresses change highlights.
        If grade >= 1 Then
            selectedGrade = grade
            If ban >= 1 Then selectedBan = ban
            Try : SetupSubjectCombo() : UpdateSubjectButtonsVisibility() : Catch : End Try
            isLoading = True
            Try : OnSemesterChanged(Nothing, EventArgs.Empty) : Catch : End Try
            isLoading = False
        End If
        SaveToDb()
    End Sub

    ' ★ 테스트 전용: 지정한 학년/반의 전담 시간표를 내부 로드한 뒤, 해당 셀에 실제로 적히는 값을
    '   읽어 옵니다. '실제 시간표 칸에 무엇이 적히느냐'의 원천을 직접 확인하는 용도입니다.
    Friend Function ReadCellForTest(ByVal grade As Integer, ByVal ban As Integer, ByVal r As Integer, ByVal c As Integer) As String
        ' Loads the given grade and ban, then returns the trimmed displayed text of cell (r, c).
        ' Errors come back as a "읽기 오류:" string rather than being thrown.
        Try
            selectedGrade = grade
            selectedBan = ban
            isLoading = True
            Try : OnSemesterChanged(Nothing, EventArgs.Empty) : Catch : End Try
            isLoading = False
            Return If(SpreadView.ActiveSheet.Cells(r, c).Text, "").Trim()
        Catch ex As Exception
            Return "읽기 오류: " & ex.Message
        End Try
    End Function

    ' ★ 보고서 테스트용: 첫반 짜고 → 저장 → 수정 → 저장 → 같은 반 다시 읽기 → 값이 남아있나 확인.
    '   buggy 버전의 'LoadFromJson 무조건 호출' 때문이면, 여기서 내부 로드가 수정값을 되돌려 버림.
    Friend Function SaveEditSaveTest(ByVal grade As Integer, ByVal ban As Integer) As String
        ' Runs load, pick a cell, save, append "★", save, check the stored annual JSON, reload,
        ' compare, then restore and save again. It returns the step log and never throws.
        Dim log As New StringBuilder()
        Try
            selectedGrade = grade : selectedBan = ban
            isLoading = True
            Try : OnSemesterChanged(Nothing, EventArgs.Empty) : Catch : End Try
            isLoading = False

            Dim sh = SpreadView.ActiveSheet

            ' ★ 실제로 적힌 칸을 찾는다 - 한 칸만 골라선 안 된다. 그 칸이 수정값이 건너뛴 칸일 수
            '   있어서, 건너뛴 칸을 골라 '수정이 안 남는다'고 오판하면 안 됩니다. tag 없는 수업 칸을 찾는다.
            Dim tr As Integer = -1, tcIdx As Integer = -1, old As String = ""
            ' Scans rows 2 to 60 and columns 8 to 67, both capped by the sheet size, row by row.
            ' It picks the first cell whose text is non-empty, at most 8 characters, contains "-",
            ' and has none of the listed tags.
            For rr As Integer = 2 To Math.Min(60, sh.RowCount - 1)
                For cc As Integer = 8 To Math.Min(67, sh.ColumnCount - 1)
                    Dim v As String = If(sh.Cells(rr, cc).Text, "").Trim()
                    Dim tg As String = TryCast(sh.Cells(rr, cc).Tag, String)
                    If tg Is Nothing Then tg = ""
                    If v <> "" AndAlso v.Length <= 8 AndAlso tg <> "holiday" AndAlso tg <> "vacation" AndAlso tg <> "event" AndAlso tg <> "summary" AndAlso tg <> "sem2_separator" AndAlso tg <> "bigyo" AndAlso v.Contains("-") Then
                        tr = rr : tcIdx = cc : old = v : Exit For
                    End If
                Next
                ' Exit For above leaves only the column loop, so this check stops the row loop.
                If tr >= 0 Then Exit For
            Next
            If tr < 0 Then Return "고쳐 볼 수업 칸을 못 찾음"
            ' The chosen cell and the edited value are recorded on the form for later inspection.
            LastTestRow = tr : LastTestCol = tcIdx
            log.AppendLine($"고를 칸: r{tr} c{tcIdx}  지금값='{old}'")

            SaveToDb()
            log.AppendLine("1차 저장 완료")

            Dim nv As String = old & "★"
            LastTestValue = nv
            sh.Cells(tr, tcIdx).Value = nv
            ' Marks the grid dirty, as a user edit would, before the second save.
            isDirty = True
            log.AppendLine($"고침: '{old}' → '{nv}'")

            SaveToDb()
            log.AppendLine("2차 저장 완료")

            Dim sem As String = "연간"
            ' Checks the "연간" record because SaveToDb always writes the merged JSON under that
            ' key. The test is a raw substring search, and EscapeJson leaves "★" unchanged.
            Dim js As String = EasyEduDb.GetJeondamTeacher(teacherName, sem, AppSettings.gYear)
            Dim inDb As Boolean = (js IsNot Nothing AndAlso js.Contains(nv))
            log.AppendLine($"DB에 '{nv}' 들어있나: {inDb}  (JSON {If(js Is Nothing, 0, js.Length)}자)")

            ' Reloading through the same path shows whether the saved edit survives a load.
            isLoading = True
            Try : OnSemesterChanged(Nothing, EventArgs.Empty) : Catch : End Try
            isLoading = False
            Dim nowOnScreen As String = If(SpreadView.ActiveSheet.Cells(tr, tcIdx).Text, "").Trim()
            log.AppendLine($"다시 읽은 값: '{nowOnScreen}'")
            log.AppendLine(If(nowOnScreen = nv, "✔ 고친 값이 남는다", "✘ 고친 값이 사라졌다 — 저장이 덮이고 있다"))

            ' 검사용으로 고친 값을 원복합니다 - 원복 없으면 '수정'한 표식(★)이 실제 시간표에 남습니다.
            Try
                Dim sh2 = SpreadView.ActiveSheet
                ' Bounds are rechecked because the reload may have rebuilt the sheet with another
                ' size. The restore is saved so the marker does not stay in the stored timetable.
                If tr < sh2.RowCount AndAlso tcIdx < sh2.ColumnCount Then
                    sh2.Cells(tr, tcIdx).Value = old
                    SaveToDb()
                    log.AppendLine($"원복: '{nv}' → '{old}' (검사 흔적 제거)")
                End If
            Catch exw As Exception
                log.AppendLine("⚠ 원복 실패: " & exw.Message & " — 해당 칸의 ★를 직접 지워야 합니다.")
            End Try
        Catch ex As Exception
            log.AppendLine("검사 오류: " & ex.ToString())
        End Try
        Return log.ToString()
    End Function

    Private Sub SaveToDb()
        Try
            ' The outer catch logs the error and rethrows, so callers see failures in the row
            ' build, JSON build and annual save. The legacy table save, key deletes, snapshot and
            ' change notice swallow their own errors.
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Exit Sub
            Dim sheet = SpreadView.ActiveSheet

            ' EasyEduDb용 DataTable (구조는 기존 전담연간시간표 테이블 유지)
            Dim dt As New DataTable()
            dt.Columns.Add("주차", GetType(Integer))
            dt.Columns.Add("요일", GetType(String))
            dt.Columns.Add("교시", GetType(Integer))
            dt.Columns.Add("과목", GetType(String))

            Dim curWeek As Integer = 0

            ' The week number comes from column 0. A non-numeric or non-positive value falls back
            ' to the row position, e.g. row 5 becomes week 4.
            For jr As Integer = 2 To sheet.RowCount - 1  ' ★ 헤더 2행 건너뛰고 3행부터
                Dim jiText As String = SafeGetText(sheet, jr, 0)
                curWeek = 0
                Integer.TryParse(jiText, curWeek)

                ' 숫자 아니면 순차 주차 계산
                If curWeek <= 0 Then curWeek = jr - 2 + 1


                ' Each of the six days spans ten consecutive columns starting at dayCols(d).
                ' Columns past the sheet edge and empty cells add no row. A cell at dayCols(2) + 3
                ' becomes day dayNames6(2), period 4.
                For d As Integer = 0 To 5
                    For p As Integer = 0 To 9
                        Dim colIdx As Integer = dayCols(d) + p
                        If colIdx >= sheet.ColumnCount Then Continue For

                        Dim subj As String = SafeGetText(sheet, jr, colIdx)
                        If subj = "" Then Continue For

                        Dim dr = dt.NewRow()
                        dr("주차") = curWeek
                        dr("요일") = dayNames6(d)
                        dr("교시") = p + 1
                        dr("과목") = subj
                        dt.Rows.Add(dr)
                    Next
                Next
            Next


            ' ★ 1. 전담연간시간표 저장 (호환성)
            Try
                ' The legacy table is always saved under "1학기", whatever hakki is, and a failure
                ' here does not stop the JSON save.
                EasyEduDb.Save전담연간시간표(teacherName, selectedGrade, selectedBan, "1학기", AppSettings.gYear, dt)
            Catch ex As Exception
                Debug.WriteLine("구 전담연간시간표 저장 건너뜀: " & ex.Message)
            End Try

            ' ★ 2. JSON 저장 (시간배정 포함)
            Dim json As String = GridToJson()
            ' An empty JSON (no sheet or a serialization error) skips the annual save, the key
            ' deletes and the snapshot, but the change notice below is still raised.
            If json <> "" Then
                ' 교과별 학기 분리 JSON 생성
                Dim json1 As String = FilterJsonBySemester(json, "1학기")
                Dim json2 As String = FilterJsonBySemester(json, "2학기")

                ' ★ 연간 저장: 두 학기를 합친 JSON 사용
                ' ★ 연간 탭이 아닌 곳에서 저장 시 다른 학기 데이터 보존
                Dim jsonAnnual As String = json
                ' Saving from a semester tab keeps the other semester from the stored annual JSON.
                ' For "1학기" the merge is (current semester 1 part, stored semester 2 part), and
                ' for "2학기" it is (stored semester 1 part, current semester 2 part). The first
                ' argument is always the semester 1 side.
                If hakki <> "연간" Then
                    ' 저장하는 학기가 1학기면 2학기 데이터 보존, 2학기면 1학기 데이터 보존
                    Dim otherSem As String = If(hakki = "1학기", "2학기", "1학기")
                    ' 기존 연간 JSON 먼저 조회
                    Dim existingAnnual As String = ""
                    Try
                        existingAnnual = EasyEduDb.GetJeondamTeacher(teacherName, "연간", AppSettings.gYear)
                    Catch
                    End Try
                    ' Stored annual JSON counts as existing data only when its length exceeds
                    ' 20 characters.
                    If existingAnnual IsNot Nothing AndAlso existingAnnual.Length > 20 Then
                        Dim otherSemJson As String = FilterJsonBySemester(existingAnnual, otherSem)
                        Dim nowSemJson As String = If(hakki = "1학기", json1, json2)
                        ' nowSemJson이 빈 문자열이면(이번 저장 줄 데이터 없음) 현재 그리드 json 기준
                        If nowSemJson = "" Then nowSemJson = json
                        Dim merged As String = MergeSemesterJson(If(hakki = "1학기", nowSemJson, otherSemJson), If(hakki = "1학기", otherSemJson, nowSemJson))
                        ' An empty merge result leaves the whole grid JSON as the annual value.
                        If merged <> "" Then jsonAnnual = merged
                    End If
                End If
                ' 연간 JSON 저장 (학기 키 연간)
                EasyEduDb.SaveJeondamTeacher(teacherName, "연간", AppSettings.gYear, jsonAnnual)
                ' 학기별 레거시 키 삭제 (중복 방지)
                Try : EasyEduDb.DeleteJeondamTeacher(teacherName, "1학기", AppSettings.gYear) : Catch : End Try
                Try : EasyEduDb.DeleteJeondamTeacher(teacherName, "2학기", AppSettings.gYear) : Catch : End Try

                ' snapshot
                Try : WriteSnapshot(json) : Catch : End Try
            End If

            ' ★ 3. 변경 알림
            Try : EasyEduDb.Raise전담Changed(selectedGrade, selectedBan) : Catch : End Try

        Catch ex As Exception
            Debug.WriteLine("SaveToDb 오류: " & ex.Message)
            Throw
        End Try
    End Sub

#Region "JSON 직렬화"


    ' 행2~ → weeks JSON 배열 직렬화
    Private Function GridToJson() As String
        Try
            ' Produces {"weeks":[...],"totalDays":N}, where each week object holds week, period,
            ' days, mon to sat arrays of ten strings, and optional tags and bigo. Any error
            ' returns "".
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return ""
            Dim sht As SheetView = SpreadView.ActiveSheet
            Dim dayKeys As String() = {"mon", "tue", "wed", "thu", "fri", "sat"}
            Dim sb As New StringBuilder()
            sb.Append("{""weeks"":[")
            Dim weekCount As Integer = 0
            Dim totalDaysInJson As Integer = 0
            For r As Integer = 2 To sht.RowCount - 1
                Dim rawPeriod As String = SafeGetText(sht, r, 1)
                ' Rows with an empty period column are skipped entirely and do not advance
                ' weekCount.
                If rawPeriod = "" Then Continue For
                If weekCount > 0 Then sb.Append(",")
                Dim weekText As String = SafeGetText(sht, r, 0)
                Dim weekNum As Integer = 0
                Integer.TryParse(weekText, weekNum)
                ' The fallback here is the count of weeks already emitted plus one, not the row
                ' position. If row 2 is emitted and row 3 has a non-numeric week, row 3 becomes
                ' week 2.
                If weekNum <= 0 Then weekNum = weekCount + 1
                Dim daysText As String = SafeGetText(sht, r, 2)
                Dim daysVal As Integer = 0
                ' A non-numeric day count becomes 0 and still goes into the total.
                Integer.TryParse(daysText, daysVal)
                totalDaysInJson += daysVal
                sb.Append("{")
                sb.AppendFormat("""week"":{0}", weekNum)
                sb.AppendFormat(",""period"":""{0}""", EscapeJson(rawPeriod))
                sb.AppendFormat(",""days"":{0}", daysVal)
                For d As Integer = 0 To 5
                    sb.AppendFormat(",""{0}"":[", dayKeys(d))
                    For p As Integer = 0 To 9
                        If p > 0 Then sb.Append(",")
                        Dim ci As Integer = dayCols(d) + p
                        ' Columns past the sheet edge serialize as "", so every day array always
                        ' has exactly ten entries.
                        Dim txt As String = If(ci < sht.ColumnCount, SaveTextForJson(sht, r, ci), "")
                        sb.AppendFormat("""{0}""", EscapeJson(txt))
                    Next
                    sb.Append("]")
                Next
                ' ★ 개별 셀 tag (summary/sem2_separator) 저장
                Dim tagWritten As Boolean = False
                Dim tagsSb As New StringBuilder()
                tagsSb.Append(",""tags"":{")
                For d As Integer = 0 To 5
                    Dim dayHasTag As Boolean = False
                    Dim dayTagCheck As New System.Text.StringBuilder()
                    For p As Integer = 0 To 9
                        Dim ci As Integer = dayCols(d) + p
                        If ci >= sht.ColumnCount Then Continue For
                        Dim tagVal = SaveTagForJson(sht, r, ci)
                        If tagVal IsNot Nothing AndAlso tagVal.ToString() <> "" Then dayHasTag = True : Exit For
                    Next
                    If dayHasTag Then
                        If tagWritten Then tagsSb.Append(",")
                        tagWritten = True
                        tagsSb.AppendFormat("""{0}"":[", dayKeys(d))
                        For p As Integer = 0 To 9
                            If p > 0 Then tagsSb.Append(",")
                            Dim ci As Integer = dayCols(d) + p
                            If ci < sht.ColumnCount Then
                                Dim tv = SaveTagForJson(sht, r, ci)
                                If tv IsNot Nothing AndAlso tv.ToString() <> "" Then
                                    tagsSb.AppendFormat("""{0}""", EscapeJson(tv.ToString()))
                                Else
                                    tagsSb.Append("null")
                                End If
                            Else
                                tagsSb.Append("null")
                            End If
                        Next
                        tagsSb.Append("]")
                    End If
                Next
                tagsSb.Append("}")
                If tagWritten Then sb.Append(tagsSb.ToString())
                ' The remarks column is written only when it is non-empty.
                Dim bigoText As String = SafeGetText(sht, r, COL_BIGO)
                If bigoText <> "" Then sb.AppendFormat(",""bigo"":""{0}""", EscapeJson(bigoText))
                sb.Append("}")
                weekCount += 1
            Next
            ' The doubled brace in the format string produces the single "}" that closes the root
            ' object.
            sb.AppendFormat("],""totalDays"":{0}}}", totalDaysInJson)
            Return sb.ToString()
        Catch ex As Exception
            Debug.WriteLine("GridToJson 오류: " & ex.Message)
            Return ""
        End Try
    End Function

    Private Shared Function EscapeJson(s As String) As String
        ' Null becomes "". Backslashes are doubled first so the escapes added next are not doubled
        ' again. CR is dropped, so CRLF ends up as a single \n, and tabs become \t.
        If s Is Nothing Then Return ""
        Return s.Replace("\", "\\").Replace("""", "\""").Replace(vbCr, "").Replace(vbLf, "\n").Replace(vbTab, "\t")
    End Function

#End Region

End Class
End Namespace
