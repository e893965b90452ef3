' Loads hour-adjustment data into the form's Spread grids: 기준시수 and 증감시수 per subject, with each
' row tagged by 학기구분 as "홀수학년" or "짝수학년". The single-grade grid is filled through ApplyDbSection
' and ApplyDbData, and the six-grade fpSpreadAll through ApplyDbDataAll and ApplyDbKijunRow.
' Subject columns come from GetSubjectMap, whose column→name pairs these methods invert into
' name→column before matching DataRow subject names. The loaders read and write cells only through
' GetCellValue and SetCellValue, which take 1-based rows and columns, while the diagnostic dumps
' index SheetView cells directly with 0-based numbers. A file-to-grid copy through fpHelper and a
' self-removing toast panel complete the file.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Namespace Forms
Partial Public Class SiganpyoAdjustForm
    Inherits EduXtraForm

#Region "1. 초기화"

    ''' <summary>
    ''' Builds a name→column table with 1-based columns starting at 6. Grades 1–2 get seven subjects
    ''' in columns 6–12, and other grades get twelve subjects in columns 6–17. The column right
    ''' after the last subject (13 or 18) is where ApplyDbKijunRow writes its total.
    ''' </summary>
    Private Function GetSubjectMapAll(grade As Integer) As Dictionary(Of String, Integer)
        Dim dict As New Dictionary(Of String, Integer)
        If grade <= 2 Then
            dict("국어") = 6 : dict("수학") = 7 : dict("바른생활") = 8
            dict("슬기로운생활") = 9 : dict("즐거운생활") = 10
            dict("창의적체험활동") = 11 : dict("학교자율시간") = 12
        Else
            dict("국어") = 6 : dict("사회") = 7 : dict("도덕") = 8
            dict("수학") = 9 : dict("과학") = 10 : dict("실과") = 11
            dict("체육") = 12 : dict("음악") = 13 : dict("미술") = 14
            dict("영어") = 15 : dict("창체") = 16 : dict("학교자율") = 17
        End If
        Return dict
    End Function

#End Region

#Region "3. 데이터 읽기"
    ''' <summary>
    ''' Picks the year a section's data belongs to, starting from tyear; Val turns a non-numeric
    ''' tyear into 0. For an odd tab grade, the odd section uses the base year and the even section
    ''' the next year. For an even tab grade, the odd section uses the previous year and the even
    ''' section the base year. With base Y and tab grade 4, oddSection=True gives Y-1.
    ''' </summary>
    Private Function SectionYear(tabGrade As Integer, oddSection As Boolean) As String
        Dim baseYear As Integer = CInt(Val(tyear))
        If tabGrade Mod 2 = 1 Then
            Return If(oddSection, baseYear, baseYear + 1).ToString()
        Else
            Return If(oddSection, baseYear - 1, baseYear).ToString()
        End If
    End Function

    ''' <summary>
    ''' Returns a new table with dt's schema, holding copies of the rows whose 학기구분 equals section.
    ''' Single quotes are doubled so the value stays a valid DataTable.Select string literal. No
    ''' match gives an empty table, not Nothing.
    ''' </summary>
    Private Function FilterSection(dt As DataTable, section As String) As DataTable
        Dim result = dt.Clone()
        Dim rows = dt.Select("학기구분 = '" & Replace(section, "'", "''") & "'")
        For Each r In rows
            result.ImportRow(r)
        Next
        Return result
    End Function

    ''' <summary>
    ''' Filters the same way as FilterSection. It returns False without touching the grid when dt is
    ''' Nothing, empty, or has no row for the section; otherwise it returns ApplyDbData's result,
    ''' which is whether any cell was written.
    ''' </summary>
    Private Function ApplyDbSection(fp As FpSpread, grade As Integer, section As String, dt As DataTable) As Boolean
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return False
        Dim filtered = dt.Select("학기구분 = '" & Replace(section, "'", "''") & "'")
        If filtered.Length = 0 Then Return False

        Dim sectionDt = dt.Clone()
        For Each r In filtered
            sectionDt.ImportRow(r)
        Next

        Return ApplyDbData(fp, grade, sectionDt)
    End Function

    ''' <summary>
    ''' Writes each subject's 기준시수 into the 1-based row kijRow, then a row total in the column after
    ''' the last subject. Only rows of the section matching the grade's parity are used. Rows are
    ''' skipped when their trimmed 교과명 is not an active subject or their 기준시수 does not parse to a
    ''' positive integer. Any exception ends the method quietly, and cells already written stay in
    ''' place.
    ''' </summary>
    Private Sub ApplyDbKijunRow(s As SheetView, grade As Integer, kijRow As Integer, dt As DataTable)
        Try
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return
            Dim targetSection As String = If(grade Mod 2 = 1, "홀수학년", "짝수학년")
            Dim subjectMap As New Dictionary(Of String, Integer)
            ' GetSubjectMap yields column→name; inverting it lets each DataRow look up its column
            ' by subject name. If two columns share a name, the later one wins.
            For Each kv In GetSubjectMap(grade)
                subjectMap(kv.Value) = kv.Key
            Next

            Dim filled As Boolean = False
            For Each r As DataRow In dt.Rows
                If CStr(r("학기구분")) <> targetSection Then Continue For
                Dim subj As String = CStr(r("교과명")).Trim()
                Dim col As Integer
                If Not subjectMap.TryGetValue(subj, col) Then Continue For
                Dim kijun As Integer = 0
                Integer.TryParse(CStr(r("기준시수")), kijun)
                If kijun <= 0 Then Continue For
                SetCellValue(s, kijRow, col, CStr(kijun))
                filled = True
            Next

            ' The total is rebuilt from the sheet, not from the rows just read, so it also counts
            ' values already present in columns 6 to lastCol-1. Cells flagged by 없는칸 are skipped,
            ' and Val reads each remaining value's leading number. Example for grade 2: 국어 4 and
            ' 수학 3 with every other cell blank put 7 in column 13.
            If filled Then
                Dim lastCol As Integer = If(grade <= 2, 13, 18)
                Dim sum As Double = 0
                For c = 6 To lastCol - 1
                    Dim v = GetCellValue(s, kijRow, c)
                    If Not 없는칸(v) Then sum += Val(v)
                Next
                SetCellValue(s, kijRow, lastCol, CStr(CInt(sum)))
            End If
        Catch
        End Try
    End Sub

#End Region

#Region "[진단] Dump실과열 — 5·6학년에서 실과 열이 살아 있는지 센다"

    ''' <summary>
    ''' Switches fpSpread36 through grades 6, 3, 6, 4, 5 with SelectGrade, recording after each
    ''' switch whether 0-based column 10 (1-based 11, where 실과 sits for grades 3 and up) is visible
    ''' and how wide it is. A failed switch adds an error line, but the column is still measured.
    ''' The final line is PASS when no 5학년 or 6학년 line contains "보임=False"; error and no-grid lines
    ''' never count as failures.
    ''' </summary>
    Friend Function Dump실과열() As List(Of String)
        Dim rows As New List(Of String)

        ' 각 학년에 들어가 보고, 그 시점에 "실과" 열이 보이는지(Visible)와 폭(Width)을 잰다
        Dim readCol As Func(Of String, String) =
            Function(tag As String) As String
                Try
                    Dim s As SheetView = fpSpread36.ActiveSheet
                    If s Is Nothing OrElse s.ColumnCount <= 10 Then Return tag & " : (그리드 없음)"
                    Return String.Format("{0} : 실과 열 보임={1} 폭={2}",
                                         tag, s.Columns(10).Visible, CInt(s.Columns(10).Width))
                Catch ex As Exception
                    Return tag & " : 오류 " & ex.Message
                End Try
            End Function

        ' 학년을 차례로 바꾸어 가며 5·6학년 상태를 본다
        For Each g In {"6", "3", "6", "4", "5"}
            Try
                SelectGrade(g, False)
            Catch ex As Exception
                rows.Add(g & "학년 전환 오류 " & ex.Message)
            End Try
            rows.Add(readCol.Invoke(g & "학년"))
        Next

        ' 5·6학년 측정치 중 "실과 열이 사라진 칸" 수
        Dim bad As Integer = rows.Where(Function(x) x.StartsWith("5학년") OrElse x.StartsWith("6학년")) _
                                  .Where(Function(x) x.Contains("보임=False")).Count()

        rows.Add(If(bad = 0,
                    "[✓]PASS — 5·6학년에서 실과 열이 늘 살아 있다",
                    String.Format("[X]FAIL — 실과가 사라진 곳 {0}", bad)))
        Return rows
    End Function
#End Region

#Region "41. 전체보기 + DB — 화면 증감 시수 채우기"
    ''' <summary>
    ''' For each grade and each active subject column, reads three consecutive 1-based rows in
    ''' fpSpreadAll and emits "grade|subject|v1|v2|v3". The start rows are ApplyDbDataAll's
    ''' adjustment rows minus 2, so v1 is the 기준시수 row and v3 the 증감 row; grade 3 reads rows 15, 16
    ''' and 17. An exception adds an "오류:" line and returns what was collected so far.
    ''' </summary>
    Friend Function DumpAllGradeSisu() As List(Of String)
        Dim result As New List(Of String)
        Try
            If fpSpreadAll.Sheets.Count = 0 Then Return result

            Dim s As SheetView = fpSpreadAll.ActiveSheet

            ' 전체보기 증감 시수행 위치
            Dim gyoyukTuchimRows() As Integer = {4, 9, 15, 20, 26, 31}
            For grade As Integer = 1 To 6
                Dim tuchim As Integer = gyoyukTuchimRows(grade - 1)
                Dim subjectMap = GetSubjectMap(grade)

                For Each kv In subjectMap
                    Dim col As Integer = kv.Key
                    Dim v1 As String = GetCellValue(s, tuchim, col)
                    Dim v2 As String = GetCellValue(s, tuchim + 1, col)
                    Dim v3 As String = GetCellValue(s, tuchim + 2, col)
                    result.Add(String.Concat(CStr(grade), "|", kv.Value, "|", v1, "|", v2, "|", v3))
                Next
            Next
        Catch ex As Exception
            result.Add("오류: " & ex.Message)
        End Try

        Return result
    End Function

#End Region

#Region "[진단] Dump행글꼴 — 했음·번호열 셀에 글꼴이 박혀 있는지 측정"
    ''' <summary>
    ''' 선생님 화면(fpSpreadAll)의 각 행 셀에
    ''' 현재 설정된 '글꼴(Font)'을 측정해 준다. 색 미표시 가설 검증용.
    ''' 반환: C4·C6·C8 각 셀과 행의 글꼴 요약 문자열.
    ''' </summary>
    Friend Function Dump행글꼴() As List(Of String)
        Dim result As New List(Of String)
        Try
            If fpSpreadAll.Sheets.Count = 0 Then
                result.Add("fpSpreadAll 시트 없음")
                Return result
            End If
            Dim s As SheetView = fpSpreadAll.ActiveSheet
            ' The header also shows the default style's font. If DefaultStyle is not a
            ' BaseStyleInfo, the cast throws, and the dump ends with the "오류:" line.
            result.Add(String.Format("RowCount={0} ColumnCount={1} currentTab={2} 기본글꼴={3}",
                                     s.RowCount, s.ColumnCount, currentGrade & "/" & currentTab,
                                     FontTag(CType(s.DefaultStyle, GrapeCity.Spreadsheet.Win.BaseStyleInfo).Font)))

            ' 행 0~60 전수 조회 — 셀(C4·C6·C8) 글꼴 + 행 Font
            Dim lastRow As Integer = Math.Min(s.RowCount - 1, 60)
            ' Lists at most rows 0–60, passing 0-based indexes straight to the sheet. Each line
            ' shows the text of columns 3–5, the fonts of cells 4, 6 and 8, and the row font.
            For r = 0 To lastRow
                Dim nm As String = CellText(s, r, 3)
                Dim cNo As String = CellText(s, r, 4)
                Dim cWon As String = CellText(s, r, 5)
                result.Add(String.Format("r{0} vis={1} c3=[{2}] c4=[{3}] c5=[{4}] 셀글꼴 c4={5} c6={6} c8={7} / 행글꼴={8}",
                                         r, s.Rows(r).Visible, nm, cNo, cWon,
                                         FontTag(CellFont(s, r, 4)),
                                         FontTag(CellFont(s, r, 6)),
                                         FontTag(CellFont(s, r, 8)),
                                         FontTag(s.Rows(r).Font)))
            Next
        Catch ex As Exception
            result.Add("오류: " & ex.Message)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' An out-of-range column or a missing value gives "". CR is removed and LF becomes "/", so a
    ''' multi-line cell stays on one report line. Any other error, such as a bad row, yields "?".
    ''' </summary>
    Private Function CellText(s As SheetView, r As Integer, c As Integer) As String
        Try
            If c > s.ColumnCount - 1 Then Return ""
            Return CStr(If(s.Cells(r, c).Value, "")).Replace(vbCr, "").Replace(vbLf, "/").Trim()
        Catch
            Return "?"
        End Try
    End Function

    ''' <summary>
    ''' Returns Nothing for an out-of-range column or any error, which FontTag shows as "(없음)".
    ''' </summary>
    Private Function CellFont(s As SheetView, r As Integer, c As Integer) As System.Drawing.Font
        Try
            If c > s.ColumnCount - 1 Then Return Nothing
            Return s.Cells(r, c).Font
        Catch
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' A 9.5-point bold font gives its name followed by "9.5 굵게"; a 10-point font prints "10",
    ''' because "0.#" drops a zero decimal.
    ''' </summary>
    Private Function FontTag(f As System.Drawing.Font) As String
        If f Is Nothing Then Return "(없음)"
        Return f.Name & " " & f.Size.ToString("0.#") & If(f.Bold, " 굵게", " 보통")
    End Function
#End Region

#Region "46. DB 적용 (fpSpread36, fpSpreadAll, 기준시수 분리)"

    ''' <summary>
    ''' Writes 증감시수 into the single-grade sheet: 홀수학년 rows go to 1-based row 6, 짝수학년 rows to row 11,
    ''' and other sections are skipped. The subject must match an active subject name exactly,
    ''' without trimming. Positive values get a "+" (3 → "+3"), negatives keep their sign, and zero
    ''' is written as "0". Returns True if at least one cell was written. dt must not be Nothing,
    ''' since its Rows are read first.
    ''' </summary>
    Private Function ApplyDbData(fp As FpSpread, grade As Integer, dt As DataTable) As Boolean
        If dt.Rows.Count = 0 Then Return False
        If fp.Sheets.Count = 0 Then Return False
        Dim s = fp.ActiveSheet
        Dim subjectMap = GetSubjectMap(grade)   ' 실제 사용 교과 기반

        ' 현재 화면 교과명 → col 맵
        Dim activeSubjMap As New Dictionary(Of String, Integer)
        For Each kv In subjectMap
            activeSubjMap(kv.Value) = kv.Key
        Next

        Dim filled As Boolean = False
        For Each r As DataRow In dt.Rows
            Dim sect As String = r("학기구분").ToString()
            Dim subj As String = r("교과명").ToString()
            If Not IsNumeric(r("증감시수")) Then Continue For
            Dim sisu As Integer = Convert.ToInt32(r("증감시수"))
            If Not activeSubjMap.ContainsKey(subj) Then Continue For
            Dim col As Integer = activeSubjMap(subj)
            Dim adjRow As Integer
            If sect = "홀수학년" Then
                adjRow = 6
            ElseIf sect = "짝수학년" Then
                adjRow = 11
            Else
                Continue For
            End If
            If sisu > 0 Then
                SetCellValue(s, adjRow, col, "+" & CStr(sisu))
            ElseIf sisu < 0 Then
                SetCellValue(s, adjRow, col, CStr(sisu))
            Else
                SetCellValue(s, adjRow, col, "0")
            End If
            filled = True
        Next
        Return filled
    End Function

    ''' <summary>
    ''' For each grade 1–6, loads 시수조정 for tyear and falls back to the paired grade (1↔2, 3↔4, 5↔6)
    ''' when that table is empty. It writes 기준시수 two rows above the grade's adjustment row and 증감시수
    ''' into the adjustment row, using only rows whose section matches the grade's parity. Grade 4
    ''' uses adjustment row 22 and 기준 row 20, and falls back to grade 3. Unlike ApplyDbData, a zero
    ''' adjustment writes nothing here, so the cell keeps its earlier value. Grades with no data in
    ''' either table are left untouched.
    ''' </summary>
    Private Sub ApplyDbDataAll()
        If fpSpreadAll.Sheets.Count = 0 Then Return
        Dim s As SheetView = fpSpreadAll.ActiveSheet
        Dim gyoyukTuchimRows() As Integer = {6, 11, 17, 22, 28, 33}
        For grade As Integer = 1 To 6
            Dim targetSection As String = If(grade Mod 2 = 1, "홀수학년", "짝수학년")
            ' 학년 DB가 비어 있으면 인접 학년 DB로 대체
            Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get시수조정(grade, tyear)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                Dim altGrade As Integer = If(grade Mod 2 = 1, grade + 1, grade - 1)
                dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get시수조정(altGrade, tyear)
            End If
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Continue For

            ' 기준시수
            ApplyDbKijunRow(s, grade, gyoyukTuchimRows(grade - 1) - 2, dt)

            ' 증감 교과 맵 (학년별 활성 교과 기준)
            Dim activeSubjMap As New Dictionary(Of String, Integer)
            For Each kv In GetSubjectMap(grade)
                activeSubjMap(kv.Value) = kv.Key
            Next

            Dim adjRow As Integer = gyoyukTuchimRows(grade - 1)
            For Each r As DataRow In dt.Rows
                If r("학기구분").ToString() <> targetSection Then Continue For
                Dim subj As String = r("교과명").ToString()
                If Not activeSubjMap.ContainsKey(subj) Then Continue For
                Dim col As Integer = activeSubjMap(subj)
                If Not IsNumeric(r("증감시수")) Then Continue For
                Dim sisu As Integer = Convert.ToInt32(r("증감시수"))
                If sisu > 0 Then
                    SetCellValue(s, adjRow, col, "+" & CStr(sisu))
                ElseIf sisu < 0 Then
                    SetCellValue(s, adjRow, col, CStr(sisu))
                End If
            Next
        Next
    End Sub

#End Region

#Region "38. 데이터 복사 — 별도 Spread 컨트롤 사용"
    ' 별도 Spread 컨트롤(fpHelper)을 사용하여 데이터 복사
    Private Sub CopyDataFromFile(targetFp As FpSpread, dataFile As String)
        ' 별도 Spread 컨트롤에 데이터 파일 열기
        If fpHelper.Sheets.Count = 0 Then fpHelper.Sheets.Add(New SheetView())
        ' A sheet is added before Open when fpHelper has none. After Open, the copy is abandoned
        ' if there is no sheet or the active sheet has fewer than two columns.
        fpHelper.Open(dataFile)
        If fpHelper.Sheets.Count = 0 OrElse fpHelper.ActiveSheet.ColumnCount < 2 Then Exit Sub

        Dim src = fpHelper.ActiveSheet
        Dim dst = targetFp.ActiveSheet

        ' col ~4(왼쪽 고정열) 제외하고 col=5부터 복사
        Dim rowCount = Math.Min(src.RowCount, dst.RowCount)
        Dim colCount = Math.Min(src.ColumnCount, dst.ColumnCount)
        ' Copies only the overlap of both sheets, from 0-based row 3 and column 5 onward. Blank or
        ' null source cells leave the destination unchanged. Values are written as trimmed
        ' strings, so numbers become text. A failing cell is skipped and the loop continues.
        For r = 3 To rowCount - 1
            For c = 5 To colCount - 1
                Try
                    Dim cellValue = src.Cells(r, c).Value
                    If cellValue IsNot Nothing Then
                        Dim text = cellValue.ToString().Trim()
                        If text <> "" Then
                            dst.Cells(r, c).Value = text
                        End If
                    End If
                Catch
                End Try
            Next
        Next
    End Sub
#End Region

#Region "6. 셀 유틸"
    ''' <summary>
    ''' Row and col are 1-based, so (1,1) reads Cells(0,0). An out-of-range position and an empty
    ''' cell both give "", so callers cannot tell them apart.
    ''' </summary>
    Private Function GetCellValue(s As SheetView, row As Integer, col As Integer) As String
        Dim ri = row - 1, ci = col - 1
        If ri < 0 OrElse ri >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Return ""
        Dim v = s.Cells(ri, ci).Value
        Return If(v Is Nothing, "", v.ToString())
    End Function

    ''' <summary>
    ''' Uses the same 1-based mapping and silently ignores an out-of-range position. For "—", the
    ''' cell type is switched to 글자셀 before the value is set; if that switch fails, the value is
    ''' still set.
    ''' </summary>
    Private Sub SetCellValue(s As SheetView, row As Integer, col As Integer, value As String)
        Dim ri = row - 1, ci = col - 1
        If ri < 0 OrElse ri >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Exit Sub
        ' "—" 표시 시 셀 타입을 글자셀로 변경
        If value = "—" Then
            Try
                s.Cells(ri, ci).CellType = 글자셀
            Catch
            End Try
        End If
        s.Cells(ri, ci).Value = value
    End Sub

    ''' <summary>
    ''' Sets only the fore color, with the same 1-based mapping and silent skip for out-of-range
    ''' positions.
    ''' </summary>
    Private Sub SetCellColor(s As SheetView, row As Integer, col As Integer, c As Color)
        Dim ri = row - 1, ci = col - 1
        If ri < 0 OrElse ri >= s.RowCount OrElse ci < 0 OrElse ci >= s.ColumnCount Then Exit Sub
        s.Cells(ri, ci).ForeColor = c
    End Sub

#End Region

#Region "44. 토스트 메시지"

    ''' <summary>
    ''' The toast is at least 280 px wide, or the text width plus 70 for the checkmark and margins;
    ''' a 300 px message gives 370. It is centred horizontally, 90 px above the bottom of the client
    ''' area. Each call creates its own panel and timer, so overlapping calls stack at the same spot
    ''' with the newest in front.
    ''' </summary>
    Private Sub ShowToast(msg As String, Optional durationMs As Integer = 1500)
        ' 1) 텍스트 너비 측정
        Dim lblFont = New Font("맑은 고딕", 9.5F)
        Dim textW As Integer = TextRenderer.MeasureText(msg, lblFont).Width
        Dim toastW As Integer = Math.Max(280, textW + 70)  ' 체크마크 + 여백
        Dim toastH As Integer = 44
        Dim toastX = (Me.ClientSize.Width - toastW) \ 2
        Dim toastY = Me.ClientSize.Height - 90

        ' 2) 컨테이너 패널
        Dim panel As New Panel()
        panel.Size = New Size(toastW, toastH)
        panel.BackColor = Color.FromArgb(50, 50, 55)
        panel.Location = New Point(toastX, toastY)

        ' 3) 체크마크 Label (좌측)
        Dim lblCheck As New Label()
        lblCheck.Text = ChrW(&H2713)
        Dim checkFont = New Font("맑은 고딕", 13.0F)
        lblCheck.Font = checkFont
        lblCheck.ForeColor = Color.FromArgb(100, 220, 130)  ' 녹색
        lblCheck.Size = New Size(32, toastH)
        lblCheck.TextAlign = ContentAlignment.MiddleCenter
        lblCheck.Location = New Point(8, 0)

        ' 4) 메시지 Label (체크마크 옆)
        Dim lblMsg As New Label()
        lblMsg.Text = msg
        lblMsg.Font = lblFont
        lblMsg.ForeColor = Color.FromArgb(210, 215, 220)  ' 밝은 회색
        lblMsg.Location = New Point(40, 0)
        lblMsg.Size = New Size(toastW - 48, toastH)
        lblMsg.TextAlign = ContentAlignment.MiddleLeft

        panel.Controls.Add(lblCheck)
        panel.Controls.Add(lblMsg)
        ' Both fonts are created on each call and freed only when the panel is disposed, which the
        ' timer handler does.
        AddHandler panel.Disposed, Sub(sender As Object, e As EventArgs)
                                       lblFont.Dispose()
                                       checkFont.Dispose()
                                   End Sub
        Me.Controls.Add(panel)
        panel.BringToFront()

        ' 5) 타이머 자동 제거
        Dim timer As New Timer()
        timer.Interval = durationMs
        ' The handler stops and disposes the timer on the first tick, so it fires once. The
        ' IsDisposed check covers a panel that was already disposed, for example together with the
        ' form.
        AddHandler timer.Tick, Sub(sender As Object, e As EventArgs)
                                   timer.Stop()
                                   timer.Dispose()
                                   If Not panel.IsDisposed Then
                                       panel.Controls.Clear()
                                       Me.Controls.Remove(panel)
                                       panel.Dispose()
                                   End If
                               End Sub

        timer.Start()
    End Sub

#End Region

    ''' <summary>
    ''' components is disposed only on an explicit Dispose (disposing True), while the base cleanup
    ''' always runs.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso (Not components Is Nothing) Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
