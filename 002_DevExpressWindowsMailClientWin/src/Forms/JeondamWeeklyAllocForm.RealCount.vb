' Fills the actual-period half of each plan/actual row pair in the fpAlloc sheet and summarises
' it. LoadRealCount counts timetable entries per teacher slot, subject initial, grade and class
' for the current semester, and per slot and subject initial for the other semester. It reads them
' from EduApiClient.TukPlanLoad when UseServerApi is on, or from TB_plan through a MariaDB
' connection otherwise, and writes them under the planned counts with red, green or blue
' colouring. It then calls Recalc and 통합연간평균갱신, which merges rows sharing a slot name into one
' description cell and one planned and one actual two-semester average. btnPlanCheck_Click
' compares each slot's timetable with the grades and subjects registered on its row, lists the
' mismatches in JeondamPlanCheckForm and reloads the counts afterwards; UpdateBalanceIndicator
' shades each grade's yearly total against the mean and reports the spread.
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread
Imports System.Text


Namespace Forms
    Partial Public Class JeondamWeeklyAllocForm
        Inherits EduXtraForm

        '================= 통합 슬롯 연간 평균 =================

        Private Sub 통합연간평균갱신()
            ' Rows come in pairs from ROW_T_FIRST, the plan row r and the actual row r+1 below it,
            ' so only every second row is read; visible rows are grouped by slot text, and each
            ' group's row list is in ascending order, so tr(0) is the topmost plan row and the
            ' last entry the bottommost.
            Dim s = fpAlloc.ActiveSheet : If s Is Nothing Then Exit Sub
            Dim groups As New Dictionary(Of String, List(Of Integer))
            For r = ROW_T_FIRST To ROW_T_LAST Step 2
                If Not s.GetRowVisible(r) Then Continue For
                Dim nm = If(s.Cells(r, COL_SLOT).Text, "").Trim()
                If nm = "" Then Continue For
                If Not groups.ContainsKey(nm) Then groups(nm) = New List(Of Integer)
                groups(nm).Add(r)
            Next
            For Each kv In groups
                Dim tr = kv.Value
                ' 통합개설 설명 병합 — 분할된 설명 칸을 통합(맨 윗줄)으로 합친다(중복 제거)
                Try
                    ' Texts from both rows of every pair are kept once each, in the order first
                    ' met, while every old span and text in the description column of those rows
                    ' is cleared; single-row groups pass through here too and just get their own
                    ' texts rejoined.
                    Dim descs As New List(Of String)
                    For Each r1 In tr
                        For Each vr In {r1, r1 + 1}
                            Dim t = If(s.Cells(vr, COL_DESC).Text, "").Trim()
                            If t <> "" AndAlso Not descs.Contains(t) Then descs.Add(t)
                            ' A failure removing a span is ignored so the loop still clears the
                            ' remaining cells.
                            Try : s.RemoveSpanCell(vr, COL_DESC) : Catch : End Try
                            s.Cells(vr, COL_DESC).Text = ""
                        Next
                    Next
                    ' The span runs from the first plan row to the actual row of the last pair;
                    ' for rows 10, 12 and 14 it starts at 10 and covers 14 + 2 - 10 = 6 rows.
                    Dim br = tr(0), spN = tr(tr.Count - 1) + 2 - br
                    s.AddSpanCell(br, COL_DESC, spN, 1)
                    s.Cells(br, COL_DESC).Text = String.Join(Chr(10), descs)
                    s.Cells(br, COL_DESC).VerticalAlignment = CellVerticalAlignment.Center
                Catch : End Try
                ' Averages are only rewritten for slots spread over two or more rows; a single row
                ' keeps the average LoadRealCount wrote for it.
                If tr.Count < 2 Then Continue For
                Dim t1 = 0, t2 = 0, r1t = 0, r2t = 0
                For Each r In tr
                    ' t1 and t2 sum this-semester and other-semester totals of the plan rows, r1t
                    ' and r2t those of the actual rows below; Val gives 0 for blank or non-numeric
                    ' cells.
                    t1 += CInt(Val(s.Cells(r, COL_SUM).Text)) : t2 += CInt(Val(s.Cells(r, COL_SUM_OTHER).Text))
                    r1t += CInt(Val(s.Cells(r + 1, COL_SUM).Text)) : r2t += CInt(Val(s.Cells(r + 1, COL_SUM_OTHER).Text))
                Next
                ' Halving the two-semester total gives the yearly weekly average; planned 50 and
                ' 51 give 101 / 2 = 50.5, and "0.#" prints a whole 50 as "50" rather than "50.0".
                Dim avgTot = Format((t1 + t2) / 2.0, "0.#")
                ' The actual average stays blank instead of showing 0 when nothing has been
                ' counted.
                Dim avgReal = If(r1t + r2t > 0, Format((r1t + r2t) / 2.0, "0.#"), "")
                Try
                    Dim firstR = tr(0), cnt = tr.Count
                    For Each r12 In tr
                        Try : s.RemoveSpanCell(r12, COL_AVG) : Catch : End Try
                        Try : s.RemoveSpanCell(r12 + 1, COL_AVG) : Catch : End Try
                        s.Cells(r12, COL_AVG).Text = "" : s.Cells(r12 + 1, COL_AVG).Text = ""
                    Next
                    ' The average column is split into two equal spans of cnt rows, planned on top
                    ' from firstR and actual below from firstR + cnt; two slot rows at 10 and 12
                    ' give spans 10–11 and 12–13.
                    s.AddSpanCell(firstR, COL_AVG, cnt, 1)
                    s.AddSpanCell(firstR + cnt, COL_AVG, cnt, 1)
                    ' 계획(위줄)·실시(아래줄)를 세로로 구분 — 실시는 계획과 비교해 색
                    s.Cells(firstR, COL_AVG).Text = avgTot : s.Cells(firstR, COL_AVG).VerticalAlignment = CellVerticalAlignment.Center
                    s.Cells(firstR + cnt, COL_AVG).Text = avgReal : s.Cells(firstR + cnt, COL_AVG).VerticalAlignment = CellVerticalAlignment.Center
                    ' Val of a blank avgReal is 0, so a slot with no actual count is coloured
                    ' royal blue whenever its planned average is above 0.05.
                    s.Cells(firstR + cnt, COL_AVG).ForeColor = 실시색값(Val(avgTot), Val(avgReal))
                Catch : End Try
            Next
            ' 연간 요약 칸이 비었으면 '연간' 표시
            Try
                ' The summary cell is only filled when empty, so existing text there survives
                ' every refresh.
                Dim summary = If(s.Cells(ROW_BG_FIRST, COL_DESC).Text, "").Trim()
                If summary = "" Then
                    s.Cells(ROW_BG_FIRST, COL_DESC).Value = "연간"
                    s.Cells(ROW_BG_FIRST, COL_DESC).ForeColor = Color.FromArgb(35, 110, 60)
                    s.Cells(ROW_BG_FIRST, COL_DESC).Font = New Font("맑은 고딕", 10, FontStyle.Bold)
                    s.Cells(ROW_BG_FIRST, COL_DESC).HorizontalAlignment = CellHorizontalAlignment.Center
                    s.Cells(ROW_BG_FIRST, COL_DESC).VerticalAlignment = CellVerticalAlignment.Center
                End If
            Catch : End Try
        End Sub

        Private Sub UpdateBalanceIndicator(s As SheetView)
            Try
                ' Only visible grade columns with a positive yearly figure in ROW_FINAL_YR take
                ' part; yrSum and yrHas keep them by grade index 0 to 5 for colouring, yrSums
                ' keeps them for the statistics.
                Dim yrSums As New List(Of Double)
                Dim yrSum(5) As Double
                Dim yrHas(5) As Boolean
                For i As Integer = 0 To 5
                    Dim cp = gradeStartCol(i)
                    If Not s.GetColumnVisible(cp) Then Continue For
                    Dim v = Val(s.Cells(ROW_FINAL_YR, cp).Text)
                    If v <= 0 Then Continue For
                    yrSum(i) = v : yrHas(i) = True : yrSums.Add(v)
                Next
                ' With fewer than two grades there is no spread, and neither the sheet nor the
                ' label is touched.
                If yrSums.Count < 2 Then Exit Sub

                Dim total As Double = 0, maxV As Double = yrSums(0), minV As Double = yrSums(0)
                For Each v In yrSums
                    total += v
                    If v > maxV Then maxV = v
                    If v < minV Then minV = v
                Next
                Dim avg = total / yrSums.Count

                Dim maxGrade = 0, minGrade = 0
                For i = 0 To 5
                    If Not yrHas(i) Then Continue For
                    ' Cells within half an hour of the mean stay bright yellow, those at least 0.5
                    ' above turn pink and those at least 0.5 below light blue; with totals 20,
                    ' 21.5 and 22 the mean is about 21.17, so 20 is blue, 21.5 yellow and 22 pink.
                    Dim bg = clrYellowBright
                    If yrSum(i) >= avg + 0.5 Then bg = Color.FromArgb(255, 214, 214)
                    If yrSum(i) <= avg - 0.5 Then bg = Color.FromArgb(214, 230, 255)
                    Dim cp = gradeStartCol(i)
                    s.Cells(ROW_FINAL_YR, cp).BackColor = bg
                    ' Grade numbers are index + 1; when grades tie for the maximum or minimum, the
                    ' later grade is reported.
                    If yrSum(i) = maxV Then maxGrade = i + 1
                    If yrSum(i) = minV Then minGrade = i + 1
                Next

                ' A spread of 1.0 hour or less counts as balanced, giving green text and a check
                ' mark; anything larger gives red text and a warning around the message.
                Dim diff = maxV - minV
                Dim msg = String.Format("담임 실수업 편차 {0:0.0}시간 (최다 {1}학년 {2:0.0} · 최소 {3}학년 {4:0.0})",
                                        diff, maxGrade, maxV, minGrade, minV)
                Try
                    ' A multiline, word-wrapping text cell type is needed for the three
                    ' vbCrLf-separated lines to show inside one description cell.
                    Dim tt As New Global.FarPoint.Win.Spread.CellType.TextCellType() With {.Multiline = True}
                    tt.WordWrap = True
                    s.Cells(ROW_FINAL_YR, COL_DESC).CellType = tt
                    ' 설명란 = 학년종합 (차이 / 많은 / 적은) 3줄. 차이·많은학년(값)·적은학년(값)
                    s.Cells(ROW_FINAL_YR, COL_DESC).Value =
                        String.Format("학년끼리 {0:0.0}시간 차이", diff) & vbCrLf &
                        String.Format("가장 많은 {0}학년 {1:0.0}", maxGrade, maxV) & vbCrLf &
                        String.Format("가장 적은 {0}학년 {1:0.0}", minGrade, minV)
                    s.Cells(ROW_FINAL_YR, COL_DESC).ForeColor =
                        If(diff <= 1.0,
                           Color.FromArgb(21, 115, 71),
                           Color.FromArgb(192, 57, 43))
                    s.Cells(ROW_FINAL_YR, COL_DESC).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                    s.Cells(ROW_FINAL_YR, COL_DESC).HorizontalAlignment = CellHorizontalAlignment.Center
                    s.Cells(ROW_FINAL_YR, COL_DESC).VerticalAlignment = CellVerticalAlignment.Center
                Catch : End Try

                If diff <= 1.0 Then
                    msg &= " ✓ 균형"
                Else
                    msg = "⚠ " & msg & " — 과부하 학년에 전담 배정 늘리면 평준화"
                End If

                ' 적정 학년당 시수 아래에 추가 (새로고침 때 로드값 유지)
                Try
                    If lblProperCount IsNot Nothing AndAlso lblProperCount.Visible Then
                        ' _properBase is preferred so repeated calls rebuild the label from the
                        ' loaded text instead of stacking another message under it; the current
                        ' label text is used only when _properBase is empty.
                        Dim baseT = If(_properBase <> "", _properBase, lblProperCount.Text)
                        lblProperCount.Text = baseT & Environment.NewLine & msg
                    End If
                Catch : End Try
            Catch : End Try
        End Sub


        '================= 전담 시간표 점검 (전담 시스템 + 초등 시간표 대조) =================

        Private Sub btnPlanCheck_Click(sender As Object, e As EventArgs) Handles btnPlanCheck.Click
            ' The cursor is saved so Finally restores it on both the normal and the error path.
            Dim cur = Cursor
            Dim bangulList As New List(Of JeondamPlanCheckForm.어긋난자리)()
            Try
                Cursor = Cursors.WaitCursor
                Dim s = fpAlloc.ActiveSheet
                ' Each visible plan row with both a slot and a name is checked on its own,
                ' fetching that slot's timetable for the current school, year and semester;
                ' missing or empty timetables are skipped.
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not s.GetRowVisible(r) Then Continue For
                    Dim slot = If(s.Cells(r, COL_SLOT).Text, "").Trim()
                    Dim nm = If(s.Cells(r, COL_NAME).Text, "").Trim()
                    If slot = "" OrElse nm = "" Then Continue For
                    Dim subj = If(s.Cells(r, COL_SUBJ).Text, "").Trim()
                    Dim cls = If(s.Cells(r, COL_GRADE).Text, "").Trim()
                    Dim plan = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hakki, slot)
                    If plan Is Nothing OrElse plan.Count = 0 Then Continue For
                    Dim gradeSet As New HashSet(Of Integer)
                    ' Registered grades are read as a comma list; "3, 4학년" becomes {3, 4}, and
                    ' parts that do not parse are dropped.
                    For Each g In cls.Replace(" ", "").Split(","c)
                        Dim gi As Integer : If Integer.TryParse(g.Replace("학년", ""), gi) Then gradeSet.Add(gi)
                    Next
                    Dim subjSet As New HashSet(Of String)(StringComparer.Ordinal)
                    For Each u As String In subj.Replace(" ", "").Split(","c)
                        If u <> "" Then subjSet.Add(u)
                    Next
                    ' 같은 슬롯의 다른 줄 과목 — 그 줄에서 점검하므로 여기서는 건너뜀
                    Dim sibSet As New HashSet(Of String)(StringComparer.Ordinal)
                    ' Subjects registered on other rows of the same slot but not on this row are
                    ' collected so their timetable entries are left to those rows.
                    For r2 = ROW_T_FIRST To ROW_T_LAST Step 2
                        If r2 = r OrElse Not s.GetRowVisible(r2) Then Continue For
                        If If(s.Cells(r2, COL_SLOT).Text, "").Trim() <> slot Then Continue For
                        For Each u2 As String In If(s.Cells(r2, COL_SUBJ).Text, "").Replace(" ", "").Split(","c)
                            If u2 <> "" AndAlso Not subjSet.Contains(u2) Then sibSet.Add(u2)
                        Next
                    Next
                    ' 어긋난 칸 집계
                    Dim wrongCt As New Dictionary(Of String, Integer)
                    Dim wrongTot = 0
                    For Each en In plan
                        Dim pGrd = If(en.ContainsKey("grade"), en("grade"), "")
                        Dim pSubj = If(en.ContainsKey("subject"), en("subject"), "").Trim()
                        If pSubj <> "" AndAlso sibSet.Contains(pSubj) Then Continue For
                        ' A grade that fails to parse stays 0 and, through g >= 1, never counts as
                        ' wrong; an empty registered grade set turns the grade test off, and an
                        ' empty registered subject set or empty entry subject turns the subject
                        ' test off.
                        Dim g = 0 : Integer.TryParse(pGrd.Replace("학년", "").Trim(), g)
                        Dim gradeBad = (gradeSet.Count > 0 AndAlso g >= 1 AndAlso Not gradeSet.Contains(g))
                        Dim subjBad = (subjSet.Count > 0 AndAlso pSubj <> "" AndAlso Not subjSet.Contains(pSubj))
                        If Not gradeBad AndAlso Not subjBad Then Continue For
                        ' Mismatches are counted per subject and grade; with registered grades {3,
                        ' 4} and subject {과학}, an entry for 과학 in 5학년 is gradeBad and adds 1 to
                        ' "과학 5학년".
                        Dim key = pSubj & " " & g & "학년"
                        wrongCt(key) = If(wrongCt.ContainsKey(key), wrongCt(key), 0) + 1
                        wrongTot += 1
                    Next
                    If wrongTot = 0 Then Continue For
                    ' The summary lists the five most frequent keys with their counts, adding an
                    ' ellipsis when there are more keys, while 칸수 keeps the full total.
                    Dim topWrong = String.Join(" · ", wrongCt.OrderByDescending(Function(x) x.Value).Take(5).Select(Function(x) x.Key & " " & x.Value & "칸"))
                    If wrongCt.Count > 5 Then topWrong &= " …"
                    bangulList.Add(New JeondamPlanCheckForm.어긋난자리() With {.슬롯 = slot, .이름 = nm, .등록과목 = subj, .등록학년 = cls, .시간표요약 = topWrong, .칸수 = wrongTot})
                Next
            Catch ex As Exception
                ' On error the message is shown and the method returns once Finally restores the
                ' cursor, so neither the dialog nor the reload runs.
                EduMsg.Show(Me, "점검 중 문제가 생겼습니다: " & ex.Message, "전담 시간표 점검") : Return
            Finally
                Cursor = cur
            End Try
            ' 점검 결과 창 — 넘겨준 입력으로 보여주고, 비우기 단추만 연결
            Using dlg As New JeondamPlanCheckForm()
                dlg.Setup(bangulList)
                dlg.비우기 = Function(s) 어긋난자리비우기Check(s)
                dlg.ShowDialog(Me)
            End Using
            ' The counts are re-read after the dialog closes so the sheet reflects the timetable
            ' as it stands then.
            LoadRealCount()
        End Sub

        '================= 시수 점검결과 실시수 계산 =================

        Private Shared Function 실시색(계획 As Integer, 실시 As Integer) As Color
            ' Plan below actual is red, equal green, plan above actual royal blue; LoadRealCount
            ' uses it for the integer sum columns.
            If 계획 < 실시 Then Return Color.Red
            If 계획 = 실시 Then Return Color.Green
            Return Color.RoyalBlue
        End Function

        ' 소수(0.5 단위) 대응 버전
        Private Shared Function 실시색값(계획 As Double, 실시 As Double) As Color
            ' The 0.05 tolerance absorbs floating-point noise in half-hour values; plan 10.5 is
            ' green against 10.5, red against 11 and royal blue against 10.
            If 계획 < 실시 - 0.05 Then Return Color.Red
            If Math.Abs(계획 - 실시) <= 0.05 Then Return Color.Green
            Return Color.RoyalBlue
        End Function

        ' 셀값 숫자만 추출 — '@1→1, '@9~→9, "9학년)"→9, 빈칸→빈문자열
        Private Shared Function 숫자만(t As String) As String
            ' Non-digits are dropped and leading zeros trimmed, so "05" gives "5" while a value
            ' made only of zeros gives an empty string, the same as a blank cell.
            Dim sb As New StringBuilder()
            For Each c In If(t, "")
                If Char.IsDigit(c) Then sb.Append(c)
            Next
            Return sb.ToString().TrimStart("0"c)
        End Function

        '================= 전담시스템 DB — 실제 실시수 계산 =================
        ' 서버 API 사용 시 서버, 아니면 직접 DB
        Private Sub LoadRealCount()
            Dim s = fpAlloc.ActiveSheet

            ' ── 전담 실시수 ──
            Dim real1 As New Dictionary(Of String, Integer)
            ' real1 holds current-semester counts keyed slot|subject initial|grade|class plus a
            ' subject-independent slot|*|grade|class total; real2 holds other-semester counts
            ' keyed slot|subject initial and slot|*; both data paths build the same keys for the
            ' sheet loop below.
            Dim real2 As New Dictionary(Of String, Integer)

            If EduApiClient.UseServerApi() Then
                ' 서버 API 경로
                Dim teachers As New HashSet(Of String)
                ' The slot text is the teacher value sent to the API, matching the key prefix the
                ' sheet loop later looks up.
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not s.GetRowVisible(r) Then Continue For
                    Dim nm = If(s.Cells(r, COL_SLOT).Text, "").Trim()
                    If nm <> "" Then teachers.Add(nm)
                Next
                ' The other semester is the opposite of hakki; any value other than "1학기" maps to
                ' "1학기".
                Dim otherHakki As String = If(hakki = "1학기", "2학기", "1학기")
                Dim gotAny = False

                For Each 교사 In teachers
                    Dim plan = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hakki, 교사)
                    If plan Is Nothing Then Continue For
                    ' gotAny is set as soon as one slot's plan comes back, even an empty one.
                    gotAny = True
                    ' Each plan entry is one period, adding 1 under its subject-initial key and 1
                    ' under the * key; for slot A, subject "과학", grade "5학년" and class "1반" that
                    ' is A|과|5|1 and A|*|5|1.
                    For Each en In plan
                        Dim subj = If(en.ContainsKey("subject"), If(en("subject"), ""), "").Trim()
                        Dim grade = 숫자만(If(en.ContainsKey("grade"), If(en("grade"), ""), ""))
                        Dim cls = 숫자만(If(en.ContainsKey("cls"), If(en("cls"), ""), ""))
                        Dim gmSub As String = 교사 & "|" & If(subj = "", "", subj.Substring(0, 1)) & "|" & grade & "|" & cls
                        real1(gmSub) = If(real1.ContainsKey(gmSub), real1(gmSub), 0) + 1
                        Dim gmOth As String = 교사 & "|*|" & grade & "|" & cls
                        real1(gmOth) = If(real1.ContainsKey(gmOth), real1(gmOth), 0) + 1
                    Next
                    Dim plan2 = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, otherHakki, 교사)
                    If plan2 IsNot Nothing Then
                        For Each en In plan2
                            Dim subj = If(en.ContainsKey("subject"), If(en("subject"), ""), "").Trim()
                            Dim gmSub2 As String = 교사 & "|" & If(subj = "", "", subj.Substring(0, 1))
                            real2(gmSub2) = If(real2.ContainsKey(gmSub2), real2(gmSub2), 0) + 1
                            Dim gmOth2 As String = 교사 & "|*"
                            real2(gmOth2) = If(real2.ContainsKey(gmOth2), real2(gmOth2), 0) + 1
                        Next
                    End If
                Next
                ' Only a total failure with slots present stops here; slots whose plan did not
                ' load simply count as zero.
                If Not gotAny AndAlso teachers.Count > 0 Then
                    lblStatus.Text = "특별실/전담 서버 연결 실패"
                    Return
                End If
            Else
                ' 직접 DB 경로
                Dim db As New Connector3.MariaDB()
                Try
                    db.DBConnect = LegacyWebDb.ConnTuk
                    ' The connection is opened only to test reachability, reporting failure and
                    ' returning before any cell is written, and is closed again before the queries
                    ' run.
                    If Not db.Connect() Then
                        lblStatus.Text = "특별실/전담 서버 연결 실패"
                        Return
                    End If
                    db.Close()
                    Dim realSQL As String =
                        $"Select xTeacher, xSubject, xGrade, xClass, Count(xID) From TB_plan Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}' And xYear='{Esc(tyear)}' And xHakki='{Esc(hakki)}' Group by xTeacher, xSubject, xGrade, xClass"
                    If db.ExecuteRead(realSQL) Then
                        Do While db.ReadNext()
                            Dim 교사 = If(db.Read(0), "").ToString()
                            Dim 과목 = If(db.Read(1), "").ToString().Trim()
                            Dim grade = 숫자만(If(db.Read(2), "").ToString())
                            Dim cls = 숫자만(If(db.Read(3), "").ToString())
                            Dim key As String = 교사 & "|" & If(과목 = "", "", 과목.Substring(0, 1)) & "|" & grade & "|" & cls
                            ' A count that fails to parse adds 0.
                            Dim n As Integer = 0 : Integer.TryParse(If(db.Read(4), "0").ToString(), n)
                            real1(key) = If(real1.ContainsKey(key), real1(key), 0) + n
                            ' 과목 무관 합계
                            Dim kOth As String = If(db.Read(0), "").ToString() & "|*|" & grade & "|" & cls
                            real1(kOth) = If(real1.ContainsKey(kOth), real1(kOth), 0) + n
                        Loop
                    End If
                    Dim otherHakki As String = If(hakki = "1학기", "2학기", "1학기")
                    If db.ExecuteRead(
                        $"Select xTeacher, xSubject, Count(xID) From TB_plan Where xSido='{Esc(sido)}' And xSchool='{Esc(schoolFull)}' And xYear='{Esc(tyear)}' And xHakki='{Esc(otherHakki)}' Group by xTeacher, xSubject") Then
                        Do While db.ReadNext()
                            Dim 과목 = If(db.Read(1), "").ToString().Trim()
                            Dim n As Integer = 0 : Integer.TryParse(If(db.Read(2), "0").ToString(), n)
                            Dim k As String = If(db.Read(0), "").ToString() & "|" & If(과목 = "", "", 과목.Substring(0, 1))
                            real2(k) = If(real2.ContainsKey(k), real2(k), 0) + n
                            ' 과목 무관 합계
                            Dim kOth As String = If(db.Read(0), "").ToString() & "|*"
                            real2(kOth) = If(real2.ContainsKey(kOth), real2(kOth), 0) + n
                        Loop
                    End If
                    db.Close() : db.Exit()
                Catch ex As Exception
                    ' On error the status shows the message and the sheet is left as it was, with
                    ' each cleanup step guarded on its own.
                    lblStatus.Text = "실시수 집계 오류: " & ex.Message
                    Try : db.Close() : Catch : End Try
                    Try : db.Exit() : Catch : End Try
                    Return
                End Try
            End If

            ' ── 슬롯 기준 칸수 집계 ──
            Dim slotCount As New Dictionary(Of String, Integer)
            ' slotCount records how many visible rows each slot occupies, which decides below
            ' whether counts are split by subject.
            For r = ROW_T_FIRST To ROW_T_LAST Step 2
                If Not s.GetRowVisible(r) Then Continue For
                Dim nm = If(s.Cells(r, COL_SLOT).Text, "").Trim()
                If nm <> "" Then slotCount(nm) = If(slotCount.ContainsKey(nm), slotCount(nm), 0) + 1
            Next

            ' ── 시트 채우기 ──
            For r = ROW_T_FIRST To ROW_T_LAST Step 2
                If Not s.GetRowVisible(r) Then Continue For
                Dim nm = If(s.Cells(r, COL_SLOT).Text, "").Trim()
                Dim subj = If(s.Cells(r, COL_SUBJ).Text, "").Trim()
                ' Slots spread over several rows look up by the first character of each row's
                ' subject, splitting the teacher's counts across those rows; a single-row slot, or
                ' a row with no subject, uses the * totals.
                Dim majorName As String = If(slotCount.ContainsKey(nm) AndAlso slotCount(nm) >= 2,
                                             If(subj = "", "*", subj.Substring(0, 1)), "*")

                Dim total = 0
                Dim curGrade As String = ""
                ' Hidden columns are skipped; each column's grade comes from header row 0 and
                ' carries forward across columns whose header is blank, its class from header row
                ' 1.
                For col = COL_DATA1 To COL_DATA_LAST
                    If Not s.GetColumnVisible(col) Then Continue For
                    Dim gRaw = 숫자만(If(s.Cells(0, col).Text, ""))
                    If gRaw <> "" Then curGrade = gRaw
                    Dim cRaw = 숫자만(If(s.Cells(1, col).Text, ""))
                    Dim lk As String = nm & "|" & majorName & "|" & curGrade & "|" & cRaw
                    Dim v As Integer = 0
                    real1.TryGetValue(lk, v)
                    ' A zero count is shown as "." but is still coloured against the planned value
                    ' above it.
                    s.Cells(r + 1, col).Text = If(v = 0, ".", v.ToString())
                    Dim tv = CInt(Val(s.Cells(r, col).Text))
                    ' Red when actual exceeds plan, green when equal, royal blue when below, the
                    ' same rule as 실시색.
                    s.Cells(r + 1, col).ForeColor = If(tv < v, Color.Red, If(tv = v, Color.Green, Color.RoyalBlue))
                    total += v
                Next
                s.Cells(r + 1, COL_SUM).Text = total.ToString()

                Dim othKey As String = nm & "|" & majorName
                Dim othV As Integer = 0
                ' The subject-initial key is tried first, and the slot's * total only when that
                ' key is absent.
                If Not real2.TryGetValue(othKey, othV) Then
                    real2.TryGetValue(nm & "|*", othV)
                End If
                s.Cells(r + 1, COL_SUM_OTHER).Text = If(othV > 0, othV.ToString(), "")
                ' The row average halves the two semesters; 34 actual periods this semester and 32
                ' in the other give 33.0.
                s.Cells(r + 1, COL_AVG).Text = If(total + othV > 0, Format((total + othV) / 2.0, "0.0"), "")

                s.Cells(r + 1, COL_SUM).ForeColor = 실시색(CInt(Val(s.Cells(r, COL_SUM).Text)), total)
                s.Cells(r + 1, COL_SUM_OTHER).ForeColor = 실시색(CInt(Val(s.Cells(r, COL_SUM_OTHER).Text)), othV)
                s.Cells(r + 1, COL_AVG).ForeColor = 실시색값(Val(s.Cells(r, COL_AVG).Text), (total + othV) / 2.0)
            Next

            Recalc()
            ' 통합연간평균갱신 runs after every row is written because it sums the sum cells filled above
            ' and overwrites the per-row averages of merged slots; its errors are swallowed so the
            ' status still reports completion.
            Try : 통합연간평균갱신() : Catch : End Try
            lblStatus.Text = "실시수 집계 완료 (" & hakki & ")"
        End Sub

        Private Sub Hide저장단추()
            ' Any exception from hiding the button is ignored.
            Try : btnSave.Visible = False : Catch : End Try
        End Sub

    End Class
End Namespace
