Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports GrapeCity.Spreadsheet.Data


Imports System.Text.Json
Imports FarPoint.Win
Imports System.Text
Imports DevExpress.XtraScheduler
Imports DevExpress.WindowsMailClient.Win.Data
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Services


Namespace Forms
Partial Public Class YearTimetableForm

    Inherits EduXtraForm


    ' 열 상수



    ' 저장 상태 추적

    ' 로딩 중 여부

    ' 연간 전체 로딩 중 여부 (셀배경색 표시 방지용)

    ' 로드 시점의 시수 캐시 (셀배경색 비교 기준)

    ' 시수 요약 폼

    ' 창체 원본 데이터 (입학초, 자율, 동아리, 진로)

    ' 창체 병기 캐시 (시수요약 폼 표시용)

    Private Sub UpdateHoursSummary(Optional force As Boolean = False)
        If fpHoursSummary Is Nothing Then Exit Sub
        If fpHoursSummary.Sheets.Count = 0 Then Exit Sub
        ' Without force, a hidden or collapsed summary window skips the grid rebuild and only the
        ' weekly hours are refreshed. A null sisuForm does not take this branch, so the full
        ' rebuild runs. Passing force = True always rebuilds.
        If Not force AndAlso sisuForm IsNot Nothing AndAlso (Not sisuForm.Visible OrElse Not sisuForm.IsExpanded) Then
            Try : UpdateWeeklyHours() : Catch : End Try
            Exit Sub
        End If
        Dim sheet = fpHoursSummary.ActiveSheet
        If sheet Is Nothing Then Exit Sub

        ' Year view matters later: together with hakki, it decides whether the change rows 2 and 5
        ' are written for a semester that has no hours.
        Dim isYearView = (cboSemester.SelectedItem IsNot Nothing AndAlso cboSemester.SelectedItem.ToString() = "연간")
        Dim sem1 As New Dictionary(Of String, Integer)
        Dim sem2 As New Dictionary(Of String, Integer)
        ' sem1 and sem2 are filled by subject title and become k1 and k2 below. They must use the
        ' same keys as the header titles collected next, or a subject reads as 0.
        BuildMappedSemesterHours(sem1, sem2)
        ' 교과 열 순서를 먼저 고정한다
        Try : EnsureSummaryHeaderOrder(sheet) : Catch : End Try
        ' Subjects come from header row 0, starting at column 1. Blank titles are left out, and
        ' the later loops write subjects(i) into column i + 1.
        Dim subjects As New List(Of String)
        For c = 1 To sheet.ColumnCount - 1
            Dim title As String = ""
            If sheet.Cells(0, c).Value IsNot Nothing Then title = sheet.Cells(0, c).Value.ToString()
            ' 창체 열 제목 통일: "창체..." → "창체"
            If title.StartsWith("창체") Then
                title = "창체"
                Try : sheet.Cells(0, c).Value = "창체(자/동/진)" : Catch : End Try
            End If
            If title <> "" Then subjects.Add(title)
        Next
        ' With no titled columns there is nothing to fill, and the rows are left as they were.
        If subjects.Count = 0 Then Exit Sub

        ' ── 기준시수 ──
        Dim kijun1 = GetKijunHoursBySemester(1)
        Dim kijun2 = GetKijunHoursBySemester(2)
        ' Fallback applies only when neither semester has any baseline hours. The baselines are
        ' then read back from rows 3 and 6 already on the sheet, and only values above zero are
        ' kept.
        Dim usingFallback = (kijun1.Count = 0 AndAlso kijun2.Count = 0)
        If usingFallback Then
            Try
                For j As Integer = 0 To subjects.Count - 1
                    Dim col As Integer = j + 1
                    Dim v1 = 앞정수(sheet.Cells(3, col).Value)
                    Dim v2 = 앞정수(sheet.Cells(6, col).Value)
                    If v1 > 0 Then kijun1(subjects(j)) = v1
                    If v2 > 0 Then kijun2(subjects(j)) = v2
                Next
            Catch : End Try
        End If

        ' ── 행 클리어 ──
        For row As Integer = 1 To 10
            ' In fallback, rows 3, 6 and 9 are skipped entirely, so the restored baselines survive
            ' the clear. Outside fallback these rows are emptied, but their background is never
            ' reset. Row 10 gets light blue and the other rows white.
            If usingFallback AndAlso (row = 3 OrElse row = 6 OrElse row = 9) Then Continue For ' 기준시수 행은 fallback 복원분 유지
            For col As Integer = 1 To sheet.ColumnCount - 1
                sheet.Cells(row, col).Value = ""
                sheet.Cells(row, col).ForeColor = Color.Black
                If row <> 3 AndAlso row <> 6 AndAlso row <> 9 Then
                    sheet.Cells(row, col).BackColor = If(row = 10, Color.FromArgb(223, 240, 251), Color.White)
                End If
            Next
        Next

        For i As Integer = 0 To subjects.Count - 1
            Dim subj = subjects(i)
            Dim col As Integer = i + 1
            ' The total column is not filled per subject. It is summed from the columns to its
            ' left after this loop.
            If subj = "총계" Then Continue For ' 총계 열은 아래에서 행별 합계
            Dim k1 = If(sem1.ContainsKey(subj), sem1(subj), 0)
            Dim k2 = If(sem2.ContainsKey(subj), sem2(subj), 0)
            Dim h1 = If(kijun1.ContainsKey(subj), kijun1(subj), 0)
            Dim h2 = If(kijun2.ContainsKey(subj), kijun2(subj), 0)

            ' 로드 시점 1학기 시수 (셀배경색 비교 기준)
            Dim baseline1 = If(baselineHours1.ContainsKey(subj), baselineHours1(subj), k1)

            ' ── 1행: 1학기 총시수 ──
            sheet.Cells(1, col).Value = If(k1 > 0, k1.ToString(), "")
            ' The note is added only for grade 1 창체 when there are entry hours and first-semester
            ' hours, and the first semester or the year is being shown.
            If subj = "창체" AndAlso thak = 1 AndAlso rawIp1 > 0 AndAlso k1 > 0 AndAlso (hakki = "1학기" OrElse isYearView) Then
                Dim ja = rawJa1, dong = rawDong1, jin = rawJin1
                Reclassify창체자동진(ja, dong, jin)
                sheet.Cells(1, col).Value = k1.ToString()
                Try
                    sheet.Cells(1, col).Note = $"1학기 창체 {k1}시간" & vbCrLf &
                        $"입학초 {rawIp1} · 자율 {ja} · 동아리 {dong} · 진로 {jin}"
                Catch : End Try
            End If

            ' 창체 영역별 학기 시수 병기 "총 (자/동/진)"
            If subj = "창체" Then
                Dim k1tong, k1d, k1j, k2tong, k2d, k2j As Integer
                ' The lambda formats "total (rest/동/진)", where rest is total − 동 − 진 with a floor
                ' of 0. For example, 34, 10 and 8 give "34 (16/10/8)". A total of 0 or less gives
                ' "", which later makes rows 4 and 7 fall back to plain numbers.
                If Count창체영역학기별(k1tong, k1d, k1j, k2tong, k2d, k2j) Then
                    Dim 창체괄병기 = Function(tot As Integer, d As Integer, j As Integer) As String
                                     If Not tot > 0 Then Return ""
                                     Return tot & " (" & Math.Max(0, tot - d - j) & "/" & d & "/" & j & ")"
                                 End Function
                    If k1 > 0 Then sheet.Cells(1, col).Value = 창체괄병기(k1, k1d, k1j)
                    ' These fields carry the second-semester and year strings from this step to
                    ' rows 4 and 7 further down the same pass.
                    _창체2학기병기 = 창체괄병기(k2, k2d, k2j)
                    Dim kTotal = k1 + k2
                    _창체합계병기 = 창체괄병기(kTotal, k1d + k2d, k1j + k2j)
                    ' 셀 너비: 합계병기 폭에 맞춤
                    Try
                        Dim fe As Font = sheet.Cells(7, col).Font
                        If fe Is Nothing Then fe = sheet.DefaultStyle.Font
                        If fe Is Nothing Then fe = fpHoursSummary.Font
                        Dim fr As Font = sheet.Cells(0, col).Font
                        If fr Is Nothing Then fr = fe
                        Dim wE As Integer = TextRenderer.MeasureText(_창체합계병기, fe).Width
                        Dim wR As Integer = TextRenderer.MeasureText("창체(자/동/진)", fr).Width
                        ' The column is widened to the wider of the total string and the header
                        ' label, plus 14 pixels of padding. It is never narrowed.
                        Dim w As Integer = Math.Max(wE, wR) + 14
                        If sheet.Columns(col).Width < w Then sheet.Columns(col).Width = w
                    Catch : End Try
                Else
                    ' The fields are cleared so that strings left from an earlier pass cannot
                    ' reach rows 4 and 7.
                    _창체합계병기 = "" : _창체2학기병기 = ""
                End If
                ' 창체 기준시수 병기 (동/진시수 설정 기반)
                _창체기준병기1 = "" : _창체기준병기2 = "" : _창체기준병기합 = ""
                ' 동 and 진 hours come from the cache, or from the default when the cache is empty.
                ' Val takes the leading number, so non-numeric text gives 0 and skips the split.
                If AppSettings.gChangcheSplit Then
                    Dim ds As Integer = 0, js As Integer = 0
                    Try
                        Dim ds축 As String = DevExpress.WindowsMailClient.Win.Services.GradeAgreement.캐시값("동시수")
                        If ds축 = "" Then ds축 = DevExpress.WindowsMailClient.Win.Services.GradeAgreement.기본값("", thak)
                        ds = CInt(Val(ds축)) : Dim js축 As String = DevExpress.WindowsMailClient.Win.Services.GradeAgreement.캐시값("진시수")
                        If js축 = "" Then js축 = DevExpress.WindowsMailClient.Win.Services.GradeAgreement.기본값("", thak)
                        js = CInt(Val(js축))
                    Catch : End Try
                    If ds > 0 OrElse js > 0 Then
                        ' 학기별 기준시수 비율로 동/진시수 배분
                        Dim 창체괄병기 = Function(tot As Integer, d As Integer, j As Integer) As String
                                         If Not tot > 0 Then Return ""
                                         Return tot & " (" & Math.Max(0, tot - d - j) & "/" & d & "/" & j & ")"
                                     End Function
                        ' The yearly 동 and 진 hours are split by each semester's share of the
                        ' baseline. For example, ds 20, js 10, h1 34 and h2 34 give d1 10, j1 5,
                        ' d2 10 and j2 5. CInt rounds halves to even, and the second semester
                        ' takes the remainder.
                        Dim 비율총 = h1 + h2
                        Dim d1 = 0 : Dim j1 = 0
                        If 비율총 > 0 Then
                            d1 = CInt(ds * h1 / 비율총)
                            j1 = CInt(js * h1 / 비율총)
                        End If
                        Dim d2 = Math.Max(0, ds - d1)
                        Dim j2 = Math.Max(0, js - j1)
                        _창체기준병기1 = 창체괄병기(h1, d1, j1)
                        _창체기준병기2 = 창체괄병기(h2, d2, j2)
                        _창체기준병기합 = 창체괄병기(비율총, ds, js)
                        Try
                            Dim fe As Font = sheet.Cells(9, col).Font
                            If fe Is Nothing Then fe = sheet.DefaultStyle.Font
                            If fe Is Nothing Then fe = fpHoursSummary.Font
                            Dim wE As Integer = TextRenderer.MeasureText(_창체기준병기합, fe).Width
                            Dim w As Integer = wE + 14
                            If sheet.Columns(col).Width < w Then sheet.Columns(col).Width = w
                        Catch : End Try
                    End If
                End If
            End If
            ' K1(1행) 셀배경색: 로드 시점 시수와 다르면 연노랑
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso baseline1 <> k1 Then
                sheet.Cells(1, col).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' ── 2행: 1학기 증감 ──
            If h1 > 0 OrElse k1 > 0 Then
                ' Red with "+" means more hours than the baseline, and blue means fewer. An exact
                ' match shows a bold dark "0".
                If hakki = "1학기" OrElse isYearView OrElse k1 > 0 Then
                    Dim inc1 = k1 - h1
                    If inc1 > 0 Then
                        sheet.Cells(2, col).Value = "+" & inc1
                        sheet.Cells(2, col).ForeColor = Color.Red
                    ElseIf inc1 < 0 Then
                        sheet.Cells(2, col).Value = inc1.ToString()
                        sheet.Cells(2, col).ForeColor = Color.Blue
                    Else
                        sheet.Cells(2, col).Value = "0"
                        sheet.Cells(2, col).ForeColor = Color.FromArgb(40, 40, 40)
                        BoldZero(sheet, 2, col)
                    End If
                End If
            End If
            ' 2행 셀배경색: 1행과 같은 기준
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso baseline1 <> k1 Then
                sheet.Cells(2, col).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' ── 3행: 1학기 기준시수 ──
            If Not usingFallback Then
                ' In fallback, row 3 keeps its restored value. Otherwise it shows "0" when there
                ' are hours but no baseline, and stays blank when both are zero.
                If subj = "창체" AndAlso _창체기준병기1 <> "" Then
                    sheet.Cells(3, col).Value = _창체기준병기1
                Else
                    sheet.Cells(3, col).Value = If(h1 > 0, h1.ToString(), If(k1 > 0, "0", ""))
                End If
            End If

            ' ── 4행: 2학기 총시수 ──
            If subj = "창체" AndAlso _창체2학기병기 <> "" AndAlso k2 > 0 Then
                sheet.Cells(4, col).Value = _창체2학기병기
            Else
                sheet.Cells(4, col).Value = If(k2 > 0, k2.ToString(), "")
            End If
            ' 로드 시점 2학기 시수 (셀배경색 비교 기준)
            Dim baseline2 = If(baselineHours2.ContainsKey(subj), baselineHours2(subj), k2)
            ' K2(4행) 셀배경색: 로드 시점 시수와 다르면 연노랑
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso baseline2 <> k2 Then
                sheet.Cells(4, col).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' ── 5행: 2학기 증감 ──
            If h2 > 0 OrElse k2 > 0 Then
                If hakki = "2학기" OrElse isYearView OrElse k2 > 0 Then
                    Dim inc2 = k2 - h2
                    If inc2 > 0 Then
                        sheet.Cells(5, col).Value = "+" & inc2
                        sheet.Cells(5, col).ForeColor = Color.Red
                    ElseIf inc2 < 0 Then
                        sheet.Cells(5, col).Value = inc2.ToString()
                        sheet.Cells(5, col).ForeColor = Color.Blue
                    Else
                        sheet.Cells(5, col).Value = "0"
                        sheet.Cells(5, col).ForeColor = Color.FromArgb(40, 40, 40)
                        BoldZero(sheet, 5, col)
                    End If
                End If
            End If
            ' 5행 셀배경색: 4행과 같은 기준
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso baseline2 <> k2 Then
                sheet.Cells(5, col).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' ── 6행: 2학기 기준시수 ──
            If Not usingFallback Then
                If subj = "창체" AndAlso _창체기준병기2 <> "" Then
                    sheet.Cells(6, col).Value = _창체기준병기2
                Else
                    sheet.Cells(6, col).Value = If(h2 > 0, h2.ToString(), If(k2 > 0, "0", ""))
                End If
            End If

            ' ── 7행: 총시수 (1+2학기 합산) ──
            Dim total = k1 + k2
            If subj = "창체" AndAlso _창체합계병기 <> "" Then
                sheet.Cells(7, col).Value = _창체합계병기
            Else
                sheet.Cells(7, col).Value = If(total > 0, total.ToString(), "")
            End If
            ' K7 셀배경색: K1 또는 K2가 로드 시점 시수와 다르면 연노랑
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso (baseline1 <> k1 OrElse baseline2 <> k2) Then
                sheet.Cells(7, col).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' ── 8행: 총 증감 ──
            Dim hTotal = h1 + h2
            If hTotal > 0 OrElse total > 0 Then
                ' Row 8 gets its font set again on every pass, in addition to the colour set
                ' below.
                Try : sheet.Cells(8, col).Font = New Font("맑은 고딕", 9.0F) : Catch : End Try
                Dim incTotal = total - hTotal
                If incTotal > 0 Then
                    sheet.Cells(8, col).Value = "+" & incTotal
                    sheet.Cells(8, col).ForeColor = Color.Red
                ElseIf incTotal < 0 Then
                    sheet.Cells(8, col).Value = incTotal.ToString()
                    sheet.Cells(8, col).ForeColor = Color.Blue
                Else
                    sheet.Cells(8, col).Value = "0"
                    sheet.Cells(8, col).ForeColor = Color.FromArgb(40, 40, 40)
                    BoldZero(sheet, 8, col)
                End If
            End If
            ' K8 셀배경색: K1 또는 K2가 로드 시점 시수와 다르면 연노랑
            If Not isLoading AndAlso Not isLoadingAnnual AndAlso (baseline1 <> k1 OrElse baseline2 <> k2) Then
                sheet.Cells(8, col).BackColor = Color.FromArgb(255, 255, 150)
            End If

            ' ── 9행: 총 기준 ──
            If Not usingFallback Then
                If subj = "창체" AndAlso _창체기준병기합 <> "" Then
                    sheet.Cells(9, col).Value = _창체기준병기합
                Else
                    sheet.Cells(9, col).Value = If(hTotal > 0, hTotal.ToString(), If(total > 0, "0", ""))
                End If
            End If

            ' ── 10행: 증감시수 (DB) ──
            Dim 증감시수 = 0
            Try
                ' The adjustment table is read again for every subject column. Odd grades match
                ' rows marked 홀수학년 and even grades match 짝수학년, and a blank 학기구분 matches either.
                Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get시수조정(thak, AppSettings.gYear)
                If dt IsNot Nothing Then
                    Dim gubun = If(thak Mod 2 = 1, "홀수학년", "짝수학년")
                    For Each dr As DataRow In dt.Rows
                        Dim snameDb = dr("교과명").ToString().Trim()
                        ' 약어로 변환 후 요약행 과목 명칭으로 역매핑
                        Dim sName = ShortToSummaryName(SubjectToShort(snameDb))
                        ' 매핑 안 되면 원래 명칭 그대로 사용
                        If sName = "" Then sName = snameDb
                        Dim g = "" : If dt.Columns.Contains("학기구분") Then g = dr("학기구분").ToString().Trim()
                        ' The first matching row wins. A missing 증감시수 column leaves the value at
                        ' 0.
                        If sName = subj AndAlso (g = gubun OrElse g = "") Then
                            If dt.Columns.Contains("증감시수") Then Integer.TryParse(dr("증감시수").ToString(), 증감시수)
                            Exit For
                        End If
                    Next
                End If
            Catch : End Try
            ' Unlike the total column, a zero adjustment shows as "0" rather than blank.
            sheet.Cells(10, col).Value = If(증감시수 <> 0, If(증감시수 > 0, "+" & 증감시수, 증감시수.ToString()), "0")
            sheet.Cells(10, col).BackColor = Color.FromArgb(223, 240, 251)
            Color증감셀(sheet, col)
        Next

        ' 총계 열: 앞 과목 열들의 행별 합계
        Dim sumCol As Integer = -1
        For i As Integer = 0 To subjects.Count - 1
            ' Only the first "총계" column is used, and only the columns to its left are summed.
            If subjects(i) = "총계" Then sumCol = i + 1 : Exit For
        Next
        If sumCol > 0 Then
            For r As Integer = 1 To 10
                Dim rowSum As Integer = 0
                Dim hasValue As Boolean = False
                For cc As Integer = 1 To sumCol - 1
                    Dim txt As String = ""
                    If sheet.Cells(r, cc).Value IsNot Nothing Then txt = sheet.Cells(r, cc).Value.ToString().Trim()
                    If txt = "" Then Continue For
                    ' A check mark marks the row as having a value but adds nothing to the sum.
                    If txt = "✓" Then
                        hasValue = True
                    Else
                        ' Text is cut at a comma when it contains "입", and then at "(". For
                        ' example, "34 (16/10/8)" adds 34. Text that does not parse adds 0 and
                        ' does not mark a value.
                        If txt.IndexOf(","c) > 0 AndAlso txt.Contains("입") Then txt = txt.Substring(0, txt.IndexOf(","c)).Trim()
                        If txt.IndexOf("("c) > 0 Then txt = txt.Substring(0, txt.IndexOf("("c)).Trim()
                        Dim n As Integer = 0
                        ' A leading "+" always marks a value, even if the rest does not parse.
                        If txt.StartsWith("+") Then
                            Integer.TryParse(txt.Substring(1), n)
                            hasValue = True
                        ElseIf Integer.TryParse(txt, n) Then
                            hasValue = True
                        End If
                        rowSum += n
                    End If
                Next
                ' A row where no column had a value keeps the blank total left by the clear.
                If hasValue Then
                    ' Change rows use signed red and blue text. Row 10 uses softer colours and
                    ' stays blank on zero, and the remaining rows show the plain sum.
                    If r = 2 OrElse r = 5 OrElse r = 8 Then
                        If rowSum > 0 Then
                            sheet.Cells(r, sumCol).Value = "+" & rowSum
                            sheet.Cells(r, sumCol).ForeColor = Color.Red
                        ElseIf rowSum < 0 Then
                            sheet.Cells(r, sumCol).Value = rowSum.ToString()
                            sheet.Cells(r, sumCol).ForeColor = Color.Blue
                        Else
                            sheet.Cells(r, sumCol).Value = "0"
                            sheet.Cells(r, sumCol).ForeColor = Color.FromArgb(40, 40, 40)
                            BoldZero(sheet, r, sumCol)
                        End If
                    ElseIf r = 10 Then
                        If rowSum > 0 Then
                            sheet.Cells(r, sumCol).Value = "+" & rowSum
                            sheet.Cells(r, sumCol).ForeColor = Color.FromArgb(217, 70, 70)
                        ElseIf rowSum < 0 Then
                            sheet.Cells(r, sumCol).Value = rowSum.ToString()
                            sheet.Cells(r, sumCol).ForeColor = Color.FromArgb(60, 130, 200)
                        Else
                            sheet.Cells(r, sumCol).Value = ""
                            sheet.Cells(r, sumCol).ForeColor = Color.Black
                        End If
                    Else
                        sheet.Cells(r, sumCol).Value = rowSum.ToString()
                    End If
                End If
            Next
        End If

        ' 통합/학자 열: 시수나 기준시수가 있을 때만 표시
        For i As Integer = 0 To subjects.Count - 1
            Dim subj = subjects(i)
            ' These columns are hidden when the subject has neither hours nor baseline in either
            ' semester.
            If subj = "통합" OrElse subj = "학자" OrElse subj = "학자시간" Then
                Dim col As Integer = i + 1
                Dim s1 = If(sem1.ContainsKey(subj), sem1(subj), 0)
                Dim s2 = If(sem2.ContainsKey(subj), sem2(subj), 0)
                Dim kSum As Integer = 0
                If kijun1.ContainsKey(subj) Then kSum += kijun1(subj)
                If kijun2.ContainsKey(subj) Then kSum += kijun2(subj)
                sheet.Columns(col).Visible = s1 + s2 > 0 OrElse kSum > 0
            End If
        Next
        ' Each follow-up step sits in its own Try, so one failure does not stop the ones after it.
        Try : 학자열폭맞추기() : Catch : End Try
        Try : UpdateWeeklyHours() : Catch : End Try
        Try
            If sisuForm IsNot Nothing AndAlso sisuForm.Visible Then
                sisuForm.AutoFitSize(fpHoursSummary)
                PositionSisuDefault()
            End If
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Always returns True, so any caller's check before saving passes.
    ''' </summary>
    Private Function ValidateBeforeSave() As Boolean
        Return True
    End Function

    ' 자동 셀 편집 테스트 (관리자 도구): 수업 셀 하나를 고쳐보고 저장→DB재작성까지 검사한다

    Friend Function SaveEditSaveTest() As String
        ' Test helper: it finds the first editable class cell, saves, changes that cell's text,
        ' saves again and reports the size of the stored yearly JSON.
        Dim sb As New System.Text.StringBuilder
        Try
            Dim sheet As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim tr As Integer = -1, tc As Integer = -1, tv As String = ""
            ' The scan is capped at row 60 and columns 8 to 67, and limited by the real sheet
            ' size.
            For r As Integer = 2 To Math.Min(60, sheet.RowCount - 1)
                For c As Integer = 8 To Math.Min(67, sheet.ColumnCount - 1)
                    Dim t = (If(sheet.Cells(r, c).Text, "")).Trim()
                    Dim kind = If(TryCast(sheet.Cells(r, c).Tag, String), "")
                    ' A cell qualifies when it holds up to four characters and its tag is none of
                    ' the non-class kinds, so holidays, events, summary cells and fixed cells are
                    ' never edited.
                    If t <> "" AndAlso t.Length <= 4 AndAlso
                       kind <> "holiday" AndAlso kind <> "eventday" AndAlso kind <> "vacation" AndAlso
                       kind <> "event" AndAlso kind <> "summary" AndAlso kind <> "sem2_separator" AndAlso
                       kind <> "jeondam" AndAlso kind <> "fixed" Then
                        tr = r : tc = c : tv = t : Exit For
                    End If
                Next
                ' Exit For in the column loop leaves only that loop, so this check ends the row
                ' scan.
                If tr >= 0 Then Exit For
            Next
            If tr < 0 Then Return "고쳐 볼 수업 칸을 못 찾음"
            ' The chosen cell and value are kept in fields, so the caller can later check them
            ' through ReadCellForTest.
            LastTestRow = tr : LastTestCol = tc
            sb.AppendLine($"고를 칸: r{tr} c{tc}  지금값='{tv}'")

            ' The first save runs before the edit, so the stored data matches the grid and the
            ' second save differs only by the one changed cell.
            SaveToDb()
            sb.AppendLine("1차 저장 완료")

            ' The new value always differs from the old: "국" becomes "수", and anything else
            ' becomes "국".
            Dim alt = If(tv = "국", "수", "국")
            LastTestValue = alt
            sheet.Cells(tr, tc).Value = alt
            isDirty = True
            sb.AppendLine($"고침: '{tv}' → '{alt}'")

            SaveToDb()
            sb.AppendLine("2차 저장 완료")

            Dim j = EasyEduDb.Get연간시간표2(thak, tban, "연간", AppSettings.gYear)
            ' Reports 0 characters when nothing is stored.
            sb.AppendLine($"DB 연간 JSON {(If(j Is Nothing, 0, j.Length))}자")
        Catch ex As Exception
            sb.AppendLine("검사 오류: " & ex.ToString())
        End Try
        Return sb.ToString()
    End Function
    Friend Function ReadCellForTest(r As Integer, c As Integer) As String
        ' Read failures come back as a message string instead of an exception, so a test caller
        ' can log them directly.
        Try : Return (If(Spread.ActiveSheet.Cells(r, c).Text, "")).Trim() : Catch ex As Exception : Return "읽기 오류: " & ex.Message : End Try
    End Function
    Friend Sub SaveToDbForTest()
        ' Gives test callers access to the private SaveToDb.
        SaveToDb()
    End Sub

End Class
End Namespace
