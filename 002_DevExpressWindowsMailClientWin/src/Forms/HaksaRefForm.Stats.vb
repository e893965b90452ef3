Imports System.Windows.Forms
Imports System.Data.SQLite
Imports System.Drawing
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Data.DataSets
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa

Namespace Forms
Partial Public Class HaksaRefForm
    Inherits EduXtraForm

    ' 자동 초안 번호(누를 때마다 다른 안)
    ' ── 한 단계씩 묻기(마법사)가 켜진 동안의 상태.

    ' ── 가운데 표: 수업일수 분포(연간·1/2학기 나눔·학기별)
    Private Sub FillSusilsuDist(s1 As List(Of Tuple(Of Integer, Integer)),
                                s2 As List(Of Tuple(Of Integer, Integer)),
                                yr As List(Of Tuple(Of Integer, Integer)),
                                combos As List(Of Tuple(Of Integer, Integer, Integer)),
                                ours As Integer())
        ' The same sheet is reused by FillGaegyoStat, which spans row 3 across all columns; that
        ' span is removed first so it cannot cover a row here. The Try absorbs the case where no
        ' span exists.
        Dim sheet = fpStat.ActiveSheet
        Try : sheet.RemoveSpanCell(3, 0) : Catch : End Try
        sheet.ColumnCount = 3
        Dim head As String() = {SUSILSU_ITEM, "비율(%)", "분포"}
        For c = 0 To 2 : SetHeader(sheet, 0, c, head(c)) : Next
        ' Four section rows plus one row per entry in the four lists; one more row is added for
        ' the header at row 0, so data starts at rowIndex 1.
        Dim total As Integer = 4 + yr.Count + combos.Count + s1.Count + s2.Count
        sheet.RowCount = total + 1
        Dim rowIndex = 1
        ' Writes a bracketed section title in the first column of the current row, then advances
        ' rowIndex, which it shares with the part lambda and the combo loop.
        Dim sec As Action(Of String) = Sub(t)
                                           sheet.Cells(rowIndex, 0).Value = "【" & t & "】"
                                           sheet.Cells(rowIndex, 0).BackColor = Color.FromArgb(232, 240, 249)
                                           sheet.Cells(rowIndex, 0).ForeColor = Color.FromArgb(60, 90, 130)
                                           sheet.Cells(rowIndex, 0).Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)
                                           rowIndex += 1
                                       End Sub
        ' Writes one row per (hours, count) pair. The percentage is taken against the list's own
        ' total, and the bar is scaled to the largest count in that list. For example, counts 30,
        ' 60 and 30 give 25.0%, 50.0% and 25.0%, with bars of 11, 22 and 11 blocks. A row is
        ' starred and highlighted when its hours equal oursH.
        Dim part As Action(Of List(Of Tuple(Of Integer, Integer)), Integer) = Sub(lst, oursH)
                                                                                  Dim shamt As Integer = 0, mx As Integer = 0
                                                                                  For Each hh In lst
                                                                                      shamt += hh.Item2
                                                                                      mx = Math.Max(mx, hh.Item2)
                                                                                  Next
                                                                                  For Each hh In lst
                                                                                      ' oursH of 0 or less means the school's own value is
                                                                                      ' unknown, so no row gets the star.
                                                                                      Dim isOur As Boolean = (oursH > 0 AndAlso hh.Item1 = oursH)
                                                                                      sheet.Cells(rowIndex, 0).Value = (If(isOur, "★ ", "")) & hh.Item1 & "시간"
                                                                                      ' With an empty or all-zero list, shamt is 0, so "-"
                                                                                      ' is shown instead of dividing by zero.
                                                                                      sheet.Cells(rowIndex, 1).Value = If(shamt > 0, Math.Round(hh.Item2 / shamt * 100, 1) & "%", "-")
                                                                                      sheet.Cells(rowIndex, 2).Value = New String("█"c, If(mx > 0, CInt(hh.Item2 / mx * 22), 0))
                                                                                      For c = 0 To 2
                                                                                          sheet.Cells(rowIndex, c).HorizontalAlignment = If(c = 2, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
                                                                                      Next
                                                                                      sheet.Cells(rowIndex, 1).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
                                                                                      sheet.Cells(rowIndex, 1).ForeColor = Color.FromArgb(20, 60, 120)
                                                                                      sheet.Cells(rowIndex, 2).ForeColor = Color.FromArgb(47, 111, 180)
                                                                                      If isOur Then
                                                                                          For c = 0 To 2
                                                                                              sheet.Cells(rowIndex, c).BackColor = Color.FromArgb(255, 249, 196)
                                                                                          Next
                                                                                          sheet.Cells(rowIndex, 0).ForeColor = Color.FromArgb(200, 120, 0)
                                                                                          sheet.Cells(rowIndex, 0).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
                                                                                      End If
                                                                                      rowIndex += 1
                                                                                  Next
                                                                              End Sub
        ' ours holds the school's own values: index 2 is matched against the yearly list, index 0
        ' against semester 1, and index 1 against semester 2.
        sec("연간 수업일수") : part(yr, ours(2))
        sec("1·2학기 어떻게 나누나")
        ' Each combo is (semester‑1 days, semester‑2 days, count). tCombo sums the counts for the
        ' percentage, and xx keeps the largest count for the 22‑block bar scale.
        Dim tCombo As Integer = 0, xx As Integer = 0
        For Each c In combos : tCombo += c.Item3 : xx = Math.Max(xx, c.Item3) : Next
        For Each c In combos
            ' A split is starred only when both halves match the school's own semester values. A
            ' matching total alone does not count.
            Dim ourThis As Boolean = (ours(0) > 0 AndAlso c.Item1 = ours(0) AndAlso c.Item2 = ours(1))
            sheet.Cells(rowIndex, 0).Value = (If(ourThis, "★ ", "")) & "1학기 " & c.Item1 & "일 + 2학기 " & c.Item2 & "일  (= " & (c.Item1 + c.Item2) & "일)"
            sheet.Cells(rowIndex, 1).Value = If(tCombo > 0, Math.Round(c.Item3 / tCombo * 100, 1) & "%", "-")
            sheet.Cells(rowIndex, 2).Value = New String("█"c, If(xx > 0, CInt(c.Item3 / xx * 22), 0))
            For k = 0 To 2
                sheet.Cells(rowIndex, k).HorizontalAlignment = If(k = 2, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
            Next
            sheet.Cells(rowIndex, 1).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
            sheet.Cells(rowIndex, 1).ForeColor = Color.FromArgb(20, 60, 120)
            sheet.Cells(rowIndex, 2).ForeColor = Color.FromArgb(47, 111, 180)
            If ourThis Then
                For k = 0 To 2 : sheet.Cells(rowIndex, k).BackColor = Color.FromArgb(255, 249, 196) : Next
                sheet.Cells(rowIndex, 0).ForeColor = Color.FromArgb(200, 120, 0)
                sheet.Cells(rowIndex, 0).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
            End If
            rowIndex += 1
        Next
        ' The two semester sections come after the combos, so the row order is: yearly, splits,
        ' semester 1, semester 2.
        sec("1학기") : part(s1, ours(0))
        sec("2학기") : part(s2, ours(1))
    End Sub

    ' 우리학교 공휴일 목록에서 개교기념일이 든 달을 찾습니다(없으면 0).
    Private Function OurGaegyoMonth() As Integer
        Try
            ' Opens the database from the base path on first use, when no path has been set yet.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Dim dt = EasyEduDb.Get공휴일(0)
            For Each r As DataRow In dt.Rows
                ' If the holiday table lacks the name column, the name is treated as empty, so no
                ' row can match.
                Dim nm As String = If(dt.Columns.Contains("휴일명"), Convert.ToString(r("휴일명")), "")
                ' The first row whose name contains the anniversary word and whose date parses
                ' decides the month. Later matches are ignored.
                If nm.Contains("개교") Then
                    Dim d = ParseDate(Convert.ToString(r("날짜")))
                    If d.HasValue Then Return d.Value.Month
                End If
            Next
        Catch : End Try
        ' Reached when nothing matched or any step threw, because the Catch above swallows errors.
        ' Callers read 0 as "no month to star".
        Return 0
    End Function

    ' ── 가운데 표: 개교기념일 휴업이 있는 학교·없는 학교의 비율과, 있는 학교의 월별 분포.
    Private Sub FillGaegyoStat(gae As Integer, tot As Integer, months As List(Of Tuple(Of Integer, Integer)))
        Dim sh = fpStat.ActiveSheet
        ' Clears a span left from an earlier fill before this method adds its own span at the same
        ' cell.
        Try : sh.RemoveSpanCell(3, 0) : Catch : End Try
        sh.ColumnCount = 3
        Dim head As String() = {"개교기념일 휴업", "비율(%)", "분포"}
        For c = 0 To 2 : SetHeader(sh, 0, c, head(c)) : Next
        Dim n As Integer = If(months Is Nothing, 0, months.Count)
        ' Layout: header row 0, the two yes/no rows 1–2, the section title at row 3, and one row
        ' per month from row 4.
        sh.RowCount = 4 + n
        Dim ourMonth As Integer = OurGaegyoMonth()
        ' Example: 30 schools with the closure out of 120 gives 25%, and the "없는 학교" row gets the
        ' remaining 75%. When tot is 0, both rows show "-".
        Dim pct As Double = If(tot > 0, gae / tot * 100, 0.0)
        Dim parts As Tuple(Of String, Double)() = {Tuple.Create("있는 학교(휴업 지정)", pct), Tuple.Create("없는 학교", 100 - pct)}
        For i = 0 To 1
            Dim r As Integer = 1 + i
            sh.Cells(r, 0).Value = parts(i).Item1
            sh.Cells(r, 1).Value = If(tot > 0, Math.Round(parts(i).Item2, 1) & "%", "-")
            ' Unlike the other bars, these are scaled to 100% rather than to a maximum. 25% gives
            ' CInt(5.5), which is 6 blocks under banker's rounding, and 75% gives 16 or 17 blocks.
            sh.Cells(r, 2).Value = New String("█"c, CInt(parts(i).Item2 / 100 * 22))
            For c = 0 To 2
                sh.Cells(r, c).HorizontalAlignment = If(c = 2, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
            Next
            sh.Cells(r, 1).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
            sh.Cells(r, 1).ForeColor = Color.FromArgb(20, 60, 120)
            sh.Cells(r, 2).ForeColor = If(i = 0, Color.FromArgb(47, 111, 180), Color.FromArgb(170, 185, 200))
        Next
        Dim hdr As Integer = 3
        sh.Cells(hdr, 0).Value = "있는 학교의 월별 분포"
        ' Merges the section title across all three columns. The Try absorbs a failure if the span
        ' already exists.
        Try : sh.AddSpanCell(hdr, 0, 1, 3) : Catch : End Try
        sh.Cells(hdr, 0).BackColor = Color.FromArgb(232, 240, 249)
        sh.Cells(hdr, 0).ForeColor = Color.FromArgb(60, 90, 130)
        sh.Cells(hdr, 0).Font = New Font("맑은 고딕", 10.5, FontStyle.Bold)
        sh.Cells(hdr, 0).HorizontalAlignment = CellHorizontalAlignment.Center
        Dim mx As Integer = 0
        If months IsNot Nothing Then
            For Each mm In months : mx = Math.Max(mx, mm.Item2) : Next
        End If
        For i = 0 To n - 1
            Dim m = months(i)
            Dim r As Integer = hdr + 1 + i
            Dim isOur As Boolean = (ourMonth > 0 AndAlso m.Item1 = ourMonth)
            sh.Cells(r, 0).Value = (If(isOur, "★ ", "")) & m.Item1 & "월"
            ' Month shares are relative to gae, the schools that have the closure, not to tot. For
            ' example, 6 of 30 gives 20.0%.
            sh.Cells(r, 1).Value = If(gae > 0, Math.Round(m.Item2 / gae * 100, 1) & "%", "-")
            sh.Cells(r, 2).Value = New String("█"c, If(mx > 0, CInt(m.Item2 / mx * 22), 0))
            For c = 0 To 2
                sh.Cells(r, c).HorizontalAlignment = If(c = 2, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
            Next
            sh.Cells(r, 1).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
            sh.Cells(r, 1).ForeColor = Color.FromArgb(20, 60, 120)
            sh.Cells(r, 2).ForeColor = Color.FromArgb(47, 111, 180)
            If isOur Then
                For c = 0 To 2
                    sh.Cells(r, c).BackColor = Color.FromArgb(255, 249, 196)
                Next
                sh.Cells(r, 0).ForeColor = Color.FromArgb(200, 120, 0)
                sh.Cells(r, 0).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
            End If
        Next
    End Sub

    ' ── 가운데 표: 한 행사의 날짜별 통계(순·날짜·요일·항목·비율·분포). 우리학교 날짜는 ★.
    Private Sub FillStat(item As String, rows As List(Of Tuple(Of String, String, String, Integer)))
        Dim sh = fpStat.ActiveSheet
        Try : sh.RemoveSpanCell(3, 0) : Catch : End Try
        ' ColumnCount is reset only when it differs, so a repeat fill of this 6‑column layout
        ' leaves the columns as they are.
        If sh.ColumnCount <> 6 Then sh.ColumnCount = 6
        Dim head As String() = {"순", "날짜", "요일", "항목", "비율(%)", "분포"}
        For c = 0 To 5 : SetHeader(sh, 0, c, head(c)) : Next
        Dim n As Integer = If(rows Is Nothing, 0, rows.Count)
        sh.RowCount = n + 1
        Dim total As Integer = 0
        If rows IsNot Nothing Then
            For Each t In rows : total += t.Item4 : Next
        End If
        ' The discretionary-closure item changes both the item label, which then comes from each
        ' row, and the date colour, which turns red.
        Dim isClosure As Boolean = (item = "재량휴업일")
        Dim ours = OurDatesForItem(item)
        Dim mx As Integer = 0
        If rows IsNot Nothing Then
            For Each t In rows : mx = Math.Max(mx, t.Item4) : Next
        End If
        For i = 0 To n - 1
            Dim t = rows(i)
            ' Row dates are normalised with NormDate before lookup, so the school's dates match
            ' regardless of how the row text is written.
            Dim isOur As Boolean = ours.Contains(NormDate(t.Item1))
            sh.Cells(i + 1, 0).Value = If(isOur, "★ " & (i + 1), (i + 1).ToString())
            sh.Cells(i + 1, 1).Value = t.Item1
            sh.Cells(i + 1, 2).Value = t.Item2
            ' For closures, the row's own name is shown when present. An empty name falls back to
            ' the item name.
            sh.Cells(i + 1, 3).Value = If(isClosure, If(t.Item3 = "", item, t.Item3), item)
            ' Percent is each date's count over the sum of all counts. The bar is relative to the
            ' most frequent date, so the top row always gets the full 22 blocks.
            sh.Cells(i + 1, 4).Value = If(total > 0, Math.Round(t.Item4 / total * 100, 1) & "%", "-")
            sh.Cells(i + 1, 5).Value = New String("█"c, If(mx > 0, CInt(t.Item4 / mx * 22), 0))
            For c = 0 To 5
                sh.Cells(i + 1, c).HorizontalAlignment = If(c = 5, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
                If c <= 2 Then sh.Cells(i + 1, c).ForeColor = If(isClosure, Color.FromArgb(200, 60, 60), Color.FromArgb(40, 80, 160))
            Next
            sh.Cells(i + 1, 4).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
            sh.Cells(i + 1, 4).ForeColor = Color.FromArgb(20, 60, 120)
            sh.Cells(i + 1, 5).ForeColor = Color.FromArgb(47, 111, 180)
            If isOur Then
                For c = 0 To 5
                    sh.Cells(i + 1, c).BackColor = Color.FromArgb(255, 249, 196)
                Next
                sh.Cells(i + 1, 0).ForeColor = Color.FromArgb(200, 120, 0)
                sh.Cells(i + 1, 0).Font = New Font("맑은 고딕", 11.5, FontStyle.Bold)
            End If
        Next
    End Sub

    ' ── '🪄 전국 통계로 초안 만들기': 전국 통계를 받아 마법사(한 단계씩 묻기)를 시작합니다.
    Private Sub OnAutoDraftClick(sender As Object, e As EventArgs) Handles btnAutoDraft.Click
        ' busy keeps a second click from starting another load while this one runs. DoEvents below
        ' lets the status text paint before the blocking load.
        If busy Then Exit Sub
        busy = True
        Try
            lblStatus.Text = "전국 통계를 받는 중… (잠시만요)" : Application.DoEvents()
            wizCache = HaksaAutoDraft.StatCache.Load(AppSettings.gYear)
        Catch
            ' Any load failure is treated like "no statistics", which sends the click to the
            ' fallback draft.
            wizCache = Nothing
        Finally
            ' busy is cleared here, before the fallback is called. FallbackAutoDraft checks busy
            ' itself and would otherwise exit at once.
            busy = False
        End Try

        ' ── 전국 통계가 있으면 마법사로 한 단계씩 묻고, 없으면 바로 초안을 짓는다.
        Dim ran As Boolean = (wizCache IsNot Nothing AndAlso wizCache.Su IsNot Nothing AndAlso wizCache.Su.Item3.Count > 0)
        If Not ran Then FallbackAutoDraft() : Exit Sub

        ' Resets every wizard answer before step 1. wizDays uses -1, so 0 can remain a real
        ' answer, and Date.MinValue marks an unset date.
        wizYear = 0 : wizDays = -1 : WizSemester1Option = 0 : WizSemester2Option = 0 : wiz종업 = Date.MinValue
        ' Drops drafts from a previous wizard run, so no stale plan is shown.
        draftPlans = Nothing : draftIdx = -1
        ShowWizard(1)
    End Sub

    ' ── 마법사를 쓸 수 없을 때: 바로 자동 초안을 지어 결과 표에 올린다. 누를 때마다 다른 안.
    Private Sub FallbackAutoDraft()
        If busy Then Exit Sub
        busy = True
        Try
            ShowStat(False)
            lblStatus.Text = "전국 통계로 초안을 만드는 중… (잠시만요)" : Application.DoEvents()
            ' draftSeed picks which plan Build returns, so each click gives a different draft.
            Dim r = HaksaAutoDraft.Build(AppSettings.gYear, draftSeed)
            LoadDraftIntoPreview(r)
            ' The seed starts at 0, so the label counts plans from 1.
            lblSchool.Text = "🪄 자동 초안 " & (draftSeed + 1) & "안"
            ' A check mark appears when the build's own cross-check agreed; otherwise "≈" is
            ' shown.
            Dim note As String = If(r.검산일치, "✓", "≈")
            lblStatus.Text = "전국 통계 초안 — " & r.S1 & "+" & r.S2 & "=" & (r.S1 + r.S2) & "일 " & note &
                             " · 다시 누르면 다른 안 · 참고용(학교에 맞게 조정)"
            ' The seed advances only after a successful load. A failed build leaves it unchanged,
            ' so the next click retries the same plan.
            draftSeed += 1
        Catch ex As Exception
            lblStatus.Text = "자동 초안 실패: " & ex.Message
        Finally
            busy = False
        End Try
    End Sub

    ' ── '지어 올린 한 장'을 결과 표에 올려요(학사일정·공휴일·수업일수) ───
    Private Sub LoadDraftIntoPreview(r As HaksaAutoDraft.DraftResult)
        ' Replaces the current schedule with the draft's items. Items without a date keep a row
        ' with blank date and weekday.
        curHaksa = New List(Of Dictionary(Of String, String))
        For Each t In r.Haksa
            Dim dic As New Dictionary(Of String, String) From {{"항목명", t.Item1}}
            If t.Item2 = Date.MinValue Then
                dic("날짜") = "" : dic("요일") = ""
            Else
                dic("날짜") = t.Item2.ToString("yyyy-MM-dd") : dic("요일") = DayKor(t.Item2)
            End If
            curHaksa.Add(dic)
        Next
        curGong = New List(Of Dictionary(Of String, String))
        For Each t In r.Gong
            Dim dic As New Dictionary(Of String, String)
            dic("날짜") = t.Item1.ToString("yyyy-MM-dd") : dic("요일") = DayKor(t.Item1) : dic("휴일명") = t.Item2 : dic("비고") = t.Item3
            curGong.Add(dic)
        Next
        ' 평일 휴일을 학기별로 셈(겨울방학 기간은 뺌)
        Dim d1 As Integer = 0, d2 As Integer = 0
        Dim 여름방학식D As Date = r.DateOf("여름방학식"), 이학기시작일D As Date = r.DateOf("2학기시작일"),
            시업식D As Date = r.DateOf("시업식"), 종업식D As Date = r.DateOf("종업식"),
            겨울방학식D As Date = r.DateOf("겨울방학식"), 겨울개학식D As Date = r.DateOf("겨울개학식")
        For Each g In r.Gong
            Dim d As Date = g.Item1
            If d.DayOfWeek = DayOfWeek.Saturday OrElse d.DayOfWeek = DayOfWeek.Sunday Then Continue For
            ' Holidays strictly inside the winter break are skipped, even when they fall before
            ' 종업식, so they are not charged to semester 2.
            If d > 겨울방학식D AndAlso d < 겨울개학식D Then Continue For
            If d >= 시업식D AndAlso d <= 여름방학식D Then d1 += 1
            If d >= 이학기시작일D AndAlso d <= 종업식D Then d2 += 1
        Next
        ' Stores six caret-separated values: semester 1 days, semester 2 days, their sum,
        ' semester‑1 weekday holidays, semester‑2 weekday holidays, and that sum.
        curSusilsu = r.S1 & "^" & r.S2 & "^" & (r.S1 + r.S2) & "^" & d1 & "^" & d2 & "^" & (d1 + d2)
        ' draftMode turns on editing of the schedule dates through OnHaksaChange and the closure
        ' menu.
        draftMode = True
        ClearPreviewColors()
        FillHaksa() : FillGong() : FillDayCounts()
        ' 6학년 수업일수가 초안의 합계와 다르면 함께 보여줌
        Try
            ' Recounts from the calendar just loaded, so it must run after curHaksa and curGong
            ' are set. A failure here only skips the extra note.
            Dim dd = Draft수업일수(6)
            ' The grade‑6 total is appended only when it is non-zero and differs from the draft's
            ' S1+S2.
            If dd.Item1 + dd.Item2 > 0 AndAlso (dd.Item1 + dd.Item2 <> r.S1 + r.S2) Then
                lblYearDays.Text &= " · 6학년 " & (dd.Item1 + dd.Item2) & "일"
            End If
        Catch
        End Try
        UpdatePos()
    End Sub

    ' 지금 달력(학사일정·공휴일)으로 학년의 1·2학기 수업일수를 셉니다.
    Private Function Draft수업일수(학년 As Integer) As Tuple(Of Integer, Integer)
        ' 항목명으로 날짜를 찾음. 없거나 읽지 못하면 Date.MinValue.
        Dim U As Func(Of String, Date) = Function(nm)
                                             ' Dates may be written with dots, so "2027.03.02"
                                             ' becomes "2027-03-02" before parsing.
                                             Dim s = FindDate(nm)
                                             Dim d As Date
                                             If Date.TryParse(If(s, "").Replace(".", "-"), d) Then Return d
                                             Return Date.MinValue
                                         End Function
        Dim 공휴 As New HashSet(Of Date)
        If curGong IsNot Nothing Then
            For Each g In curGong
                Dim d As Date
                ' Holiday rows whose date cannot be parsed are left out of the set rather than
                ' failing the count.
                If Date.TryParse(GetVal(g, "날짜").Replace(".", "-"), d) Then 공휴.Add(d)
            Next
        End If
        ' 겨울방학식·겨울개학식이 없으면 종업식으로 대신함.
        Dim 종D = U("종업식")
        ' Without winter break dates, both fall back to 종업식, which leaves a break of zero length.
        Dim 겨방D = U("겨울방학식") : If 겨방D = Date.MinValue Then 겨방D = 종D
        Dim 겨개D = U("겨울개학식") : If 겨개D = Date.MinValue Then 겨개D = 종D
        ' 이학기시작일 takes the 여름개학식 date, so semester 2 starts on the summer return day in this
        ' count.
        Dim 일 = New 학사일정입력 With {.시업식 = U("시업식"), .입학식 = U("입학식"),
            .여름방학식 = U("여름방학식"), .여름개학식 = U("여름개학식"), .이학기시작일 = U("여름개학식"),
            .겨울방학식 = 겨방D, .겨울개학식 = 겨개D, .졸업식 = U("졸업식"), .종업식 = 종D}
        Dim r = 학사일정계산기.학년수업일수(일, 학년, 공휴, New HashSet(Of Date))
        Draft수업일수 = Tuple.Create(r.일학기, r.이학기)
    End Function

    Private Sub OnHaksaChange(sender As Object, e As ChangeEventArgs) Handles fpHaksa.Change
        ' fillingHaksa stops the writes below from re-entering this handler. Edits are also
        ' ignored outside draft mode and while a load runs.
        If fillingHaksa OrElse Not draftMode OrElse busy Then Exit Sub
        ' Only the date column (2) is handled. Row r maps to haksaItems(r - 1) because row 0 is
        ' the header.
        If e.Column <> 2 OrElse e.Row < 1 OrElse e.Row > haksaItems.Length Then Exit Sub
        Dim sh = fpHaksa.ActiveSheet
        Dim nm = haksaItems(e.Row - 1)
        Dim txt = Convert.ToString(sh.Cells(e.Row, 2).Value)
        Dim d As Date
        ' A value that cannot be read leaves the cell as typed and shows the expected format; the
        ' draft is not rechecked.
        If Not Date.TryParse(If(txt, "").Trim.Replace(".", "-"), d) Then
            lblStatus.Text = nm & " 날짜를 읽지 못했습니다 — 2027-12-30 처럼 적어 주세요." : Exit Sub
        End If
        ' Rewrites the cell in yyyy-MM-dd form and fills in the weekday in column 1 while the
        ' re-entry guard is set.
        fillingHaksa = True
        Try
            sh.Cells(e.Row, 1).Value = DayKor(d)
            sh.Cells(e.Row, 2).Value = d.ToString("yyyy-MM-dd")
        Finally
            fillingHaksa = False
        End Try
        ' Only the first item with this name is updated, so duplicate names keep their old dates.
        If curHaksa IsNot Nothing Then
            For Each dic In curHaksa
                If GetVal(dic, "항목명") = nm Then dic("날짜") = d.ToString("yyyy-MM-dd") : dic("요일") = DayKor(d) : Exit For
            Next
        End If
        초안재검산(nm, d)
    End Sub

    ' ── 결과 표(공휴일)를 잠그고, 재량휴업 행의 1열만 고칠 수 있게 둡니다.
    Private Sub 결과표잠금적용()
        Try
            Dim sh = fpGong.ActiveSheet
            sh.OperationMode = OperationMode.Normal
            ' Protect must be on for the Locked flags below to take effect.
            sh.Protect = True
            For r = 0 To sh.RowCount - 1
                ' Sheet row r shows curGong(r - 1), because row 0 is the header.
                Dim isClosure As Boolean = (r >= 1 AndAlso r <= curGong.Count AndAlso HaksaForm.IsSchoolClosure(GetVal(curGong(r - 1), "휴일명")))
                For c = 0 To sh.ColumnCount - 1
                    sh.Cells(r, c).Locked = Not (isClosure AndAlso c = 1) ' 재량휴업 행의 1열만 잠그지 않음
                Next
            Next
        Catch
        End Try
    End Sub

    ' ── 결과 표의 오른쪽 클릭 메뉴: 재량휴업일 추가·삭제 ─
    Private Sub 재량메뉴준비()
        ' The menu and the mouse hook are built once. Calling this again adds no second handler.
        If _gongMenu IsNot Nothing Then Exit Sub
        _gongMenu = New ContextMenuStrip()
        Dim miA = _gongMenu.Items.Add("＋ 재량휴업일 추가")
        Dim miD = _gongMenu.Items.Add("이 날 삭제(재량휴업일)")
        AddHandler miA.Click, Sub() AddDiscretionaryClosure()
        AddHandler miD.Click, Sub() RemoveDiscretionaryClosure()
        AddHandler fpGong.MouseDown, Sub(s, e)
                                         If e.Button <> MouseButtons.Right Then Exit Sub
                                         ' The menu opens only on right-click, in draft mode, at
                                         ' wizard step 5.
                                         If Not draftMode OrElse wizardStep <> 5 Then Exit Sub
                                         _gongMenu.Show(fpGong, e.Location)
                                     End Sub
    End Sub

    Private Sub 재량휴업추가()
        ' Adding is allowed only in the same state in which the menu is shown.
        If Not draftMode OrElse wizardStep <> 5 Then Exit Sub
        Show날짜달력("", Sub(sd)
                              Dim dic As New Dictionary(Of String, String)
                              dic("날짜") = sd.ToString("yyyy-MM-dd") : dic("요일") = DayKor(sd)
                              dic("휴일명") = "재량휴업일" : dic("비고") = ""
                              curGong.Add(dic)
                              ' Dates are stored as yyyy-MM-dd, so comparing them as strings sorts
                              ' them by date.
                              curGong.Sort(Function(a, b) String.Compare(GetVal(a, "날짜"), GetVal(b, "날짜")))
                              ' FillGong rebuilds the rows, so the locks are applied again
                              ' afterwards. The recheck is passed an empty item name together with
                              ' the new date.
                              FillGong() : 결과표잠금적용() : 초안재검산("", sd)
                              lblStatus.Text = "재량휴업일 " & sd.ToString("M월 d일") & " 추가 — [우리학교로 적용]을 눌러 저장하세요."
                          End Sub)
    End Sub
End Class
End Namespace
