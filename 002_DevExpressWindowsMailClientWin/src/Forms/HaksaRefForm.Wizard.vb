' Runs the school-calendar draft wizard and the editing of its draft on this form. Steps 1 to 4
' list choices (annual days, semester split, closing ceremony, discretionary holidays) in the
' stats grid, and step 5 shows the generated plans. ShowWizard builds each step's choices through
' FillWizChoices, then SelectWizRow and UpdateWizPick highlight and echo the pick. OnWizNextClick
' stores the picked value in wizYear, the semester options, wiz종업 or wizDays before moving on.
' Date edits made by click, calendar popup, typing or row deletion write the grid cell and the
' matching draft dictionary, with fillingHaksa raised, and then call 초안재검산 to redo the day counts.
Imports FarPoint.Win.Spread
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
Partial Public Class HaksaRefForm
    Inherits EduXtraForm

#Region "재량휴업일 삭제"

    ''' <summary>재량휴업일 줄 삭제 — 5단계 초안에서 선택한 재량휴업일·개교기념일 줄을 지우고
    ''' 1·2학기 수업일수를 다시 잰다.</summary>
    Private Sub 재량휴업삭제()
        ' Deletion works only on the step-5 draft; in any other state the right-click does
        ' nothing.
        If Not draftMode OrElse wizardStep <> 5 Then Return
        ' Grid row 0 is the header, so grid row a maps to curGong(a - 1); clicking row 3 removes
        ' curGong(2).
        Dim a = fpGong.ActiveSheet.ActiveRowIndex
        If a < 1 OrElse a > curGong.Count Then
            lblStatus.Text = "지울 재량휴업일 줄을 먼저 클릭한 뒤 우클릭하세요." : Return
        End If
        Dim nm = GetVal(curGong(a - 1), "휴일명")
        ' Only names that IsSchoolClosure accepts can be removed; any other row stops here with a
        ' message and the draft stays unchanged.
        If Not HaksaForm.IsSchoolClosure(nm) Then
            lblStatus.Text = "국가 공휴일은 지울 수 없습니다. (재량휴업일·개교기념일만 삭제됩니다)" : Return
        End If
        ' The date text is read before RemoveAt, because the row no longer exists afterwards.
        Dim dStr = GetVal(curGong(a - 1), "날짜")
        curGong.RemoveAt(a - 1)
        ' FillGong redraws from curGong, so the rows below shift up, and the lock state is applied
        ' again to the redrawn grid.
        FillGong()
        결과표잠금적용()
        Dim d As DateTime
        ' Dots become dashes so "2027.05.04" parses; if parsing fails, d stays DateTime.MinValue
        ' and only the status text shows that date.
        DateTime.TryParse(dStr.Replace(".", "-"), d)
        초안재검산(nm, d)
        lblStatus.Text = nm & " 삭제 — [우리학교로 적용]을 눌러 저장하세요."
    End Sub


    ''' <summary>초안을 코드로 고쳤을 때(줄 지우기·날짜 이동) 공통 후처리 — 학기별·연간 수업일수와
    ''' 상태줄 한 줄을 다시 보인다.</summary>
    Private Sub 초안재검산(nm As String, d As DateTime)
        ' Any exception is swallowed, so labels set before a failure keep their new text and the
        ' rest keep their old text.
        Try
            ' The grade-3 count drives every label. The grade-6 total appears only when it is
            ' positive and differs from the grade-3 total.
            Dim grade3Days = Draft수업일수(3), grade6Days = Draft수업일수(6)
            lblSem1.Text = "1학기  " & grade3Days.Item1 & "일"
            lblSem2.Text = "2학기  " & grade3Days.Item2 & "일"
            ' With grade 3 at (100, 90) and grade 6 at (100, 92) this shows "연간  190일 · 6학년 192일";
            ' a grade-6 total of 0 or 190 adds nothing.
            lblYearDays.Text = "연간  " & (grade3Days.Item1 + grade3Days.Item2) & "일" & If(grade6Days.Item1 + grade6Days.Item2 > 0 AndAlso grade6Days.Item1 + grade6Days.Item2 <> grade3Days.Item1 + grade3Days.Item2, " · 6학년 " & (grade6Days.Item1 + grade6Days.Item2) & "일", "")
            Dim 목표메모 = ""
            ' The target note appears only once step 2 has stored a semester-1 value above 0, and
            ' both semesters must match for the check mark.
            If WizSemester1Option > 0 Then 목표메모 = If(grade3Days.Item1 = WizSemester1Option AndAlso grade3Days.Item2 = WizSemester2Option, " · 목표와 같음 ✓", " · 목표 " & WizSemester1Option & "+" & WizSemester2Option & "와 다름 ≈")
            ' InvariantCulture keeps the "M/d" separator as '/' whatever the machine culture.
            lblStatus.Text = nm & " → " & d.ToString("M/d", System.Globalization.CultureInfo.InvariantCulture) & "(" & DayKor(d) & ") 반영 — 1학기 " & grade3Days.Item1 & " · 2학기 " & grade3Days.Item2 & 목표메모
        Catch
        End Try
    End Sub


#End Region

#Region "달력 팝업 — 공통 유틸(DevCalendarPicker)로 위임"

    ''' <summary>달력 팝업을 띄운 뒤 날짜를 골랐으면 적용 동작을 실행한다.
    ''' 초안에 이미 있는 날짜는 강조 표시한다.</summary>
    Private Sub Show날짜달력(현재 As String, 적용 As Action(Of DateTime))
        Dim mn As Date, mx As Date
        Utils.DevCalendarPicker.학년도범위(mn, mx, "")
        ' The picker opens at the start of the range unless the current cell text parses as a
        ' date.
        Dim seed = mn
        Dim cur As Date
        ' If(현재, "") guards against Nothing before Trim.
        If Date.TryParse((If(현재, "")).Trim().Replace(".", "-"), cur) Then seed = cur.Date
        ' Every date already in the draft is collected for highlighting; the HashSet drops
        ' duplicates.
        Dim open As New HashSet(Of Date)
        ' A bad draft row must not stop the picker from opening, so failures while collecting are
        ' ignored.
        Try
            ' 초안에 있는 날짜를 달력에서 바로 보이도록 강조
            If curGong IsNot Nothing Then
                For Each r In curGong
                    Dim dv As Date
                    If Date.TryParse(GetVal(r, "날짜").Replace(".", "-"), dv) Then open.Add(dv.Date)
                Next
            End If
        Catch
        End Try
        ' The popup opens at the mouse cursor.
        Dim pick = Utils.DevCalendarPicker.Pick(Me, seed, mn, mx, open, Cursor.Position, 0, 0)
        If pick.HasValue Then
            ' Errors from the apply action are swallowed, so any edits it made before failing stay
            ' in place.
            Try : 적용(pick.Value.Date) : Catch : End Try
        End If
    End Sub

#End Region

#Region "클릭 진입 — 해석 결과·학사 기준일 날짜 변경"

    ''' <summary>해석·검산 결과 — 날짜 칸을 클릭하면 달력으로 날짜를 바꾼다.</summary>
    Private Sub OnGongCellClick(sender As Object, e As CellClickEventArgs) Handles fpGong.CellClick
        ' Clicks change dates only in draft mode and while no work is running.
        If Not (draftMode AndAlso Not busy) Then Return
        If e.Button <> MouseButtons.Left Then Return
        ' Column 1 holds the date and column 2 the weekday, and the row must map to an existing
        ' curGong entry.
        If Not (e.Column = 1 AndAlso e.Row >= 1 AndAlso curGong IsNot Nothing AndAlso e.Row <= curGong.Count) Then Return
        Dim 시트 = fpGong.ActiveSheet
        ' Locked cells cannot be changed through the calendar either.
        If 시트.Cells(e.Row, 1).Locked Then Return
        ' The row is copied into a local so the lambda still targets it when the picker returns.
        Dim 그줄 = e.Row
        Show날짜달력(Convert.ToString(시트.Cells(그줄, 1).Value), Sub(picked As DateTime)
            Dim 줄b = curGong(그줄 - 1)
            Dim nm = GetVal(줄b, "휴일명")
            ' OnGongChange returns early while fillingHaksa is set, so these writes are not
            ' handled as typed edits; Finally clears the flag even on error.
            fillingHaksa = True
            Try
                시트.Cells(그줄, 1).Value = picked.ToString("yyyy-MM-dd")
                시트.Cells(그줄, 2).Value = DayKor(picked)
            Finally
                fillingHaksa = False
            End Try
            줄b("날짜") = picked.ToString("yyyy-MM-dd")
            줄b("요일") = DayKor(picked)
            초안재검산(nm, picked)
        End Sub)
    End Sub

    ''' <summary>
    ''' In the academic-date grid, column 2 holds the date and column 1 the weekday, and grid row r
    ''' maps to haksaItems(r - 1).
    ''' </summary>
    Private Sub OnHaksaCellClick(sender As Object, e As CellClickEventArgs) Handles fpHaksa.CellClick
        If Not (draftMode AndAlso Not busy) Then Return
        If e.Button <> MouseButtons.Left Then Return
        If Not (e.Column = 2 AndAlso e.Row >= 1 AndAlso e.Row <= haksaItems.Length) Then Return
        Dim 시트 = fpHaksa.ActiveSheet
        If 시트.Cells(e.Row, 2).Locked Then Return
        Dim 대표줄 = e.Row
        Show날짜달력(Convert.ToString(시트.Cells(대표줄, 2).Value), Sub(picked As DateTime)
            ' The item name for the row is passed on so the matching curHaksa entry can be found.
            Dim item = haksaItems(대표줄 - 1)
            Dim d = picked.ToString("yyyy-MM-dd")
            fillingHaksa = True
            Try
                fpHaksa.ActiveSheet.Cells(대표줄, 2).Value = d
                fpHaksa.ActiveSheet.Cells(대표줄, 1).Value = DayKor(picked)
            Finally
                fillingHaksa = False
            End Try
            학사추가자료에반영(item, picked)
            lblStatus.Text = "학사 기준일을 바꾸었습니다 → [우리학교로 적용]을 누르면 저장·반영됩니다."
        End Sub)
    End Sub

    ''' <summary>학사 기준일 하나를 바꾼 것을 초안 자료(curHaksa)에 담고 수업일수를 다시 잰다.</summary>
    Private Sub 학사추가자료에반영(항목명 As String, d As DateTime)
        ' Only the first entry whose 항목명 matches is updated; if there is no match, or curHaksa is
        ' Nothing, the day counts are still redone.
        If curHaksa IsNot Nothing Then
            For Each dic In curHaksa
                If GetVal(dic, "항목명") = 항목명 Then dic("날짜") = d.ToString("yyyy-MM-dd") : dic("요일") = DayKor(d) : Exit For
            Next
        End If
        초안재검산(항목명, d)
    End Sub

    ''' <summary>해석·검산 결과 — 날짜 칸을 직접 고쳤을 때. 고친 날짜와 요일을 표와 초안에
    ''' 반영하고 다시 잰다.</summary>
    Private Sub OnGongChange(sender As Object, e As ChangeEventArgs) Handles fpGong.Change
        ' The fillingHaksa check ignores the handler's own normalising writes below.
        If fillingHaksa OrElse Not draftMode OrElse busy Then Return
        If Not (e.Column = 1 AndAlso e.Row >= 1 AndAlso curGong IsNot Nothing AndAlso e.Row <= curGong.Count) Then Return
        Dim 시트 = fpGong.ActiveSheet
        Dim 줄b = curGong(e.Row - 1)
        Dim nm = GetVal(줄b, "휴일명")
        Dim ds = Convert.ToString(시트.Cells(e.Row, 1).Value)
        Dim d As DateTime
        ' Text that cannot be read leaves the cell as typed and the draft unchanged; only the
        ' status line reports it.
        If Not DateTime.TryParse((If(ds, "")).Trim().Replace(".", "-"), d) Then
            lblStatus.Text = nm & " 날짜를 읽지 못했습니다 — 2027-05-04 처럼 적어 주세요." : Return
        End If
        ' The cell is normalised, so "2027.5.4" is rewritten as "2027-05-04" with its weekday.
        fillingHaksa = True
        Try
            시트.Cells(e.Row, 1).Value = d.ToString("yyyy-MM-dd")
            시트.Cells(e.Row, 2).Value = DayKor(d)
        Finally
            fillingHaksa = False
        End Try
        줄b("날짜") = d.ToString("yyyy-MM-dd")
        줄b("요일") = DayKor(d)
        초안재검산(nm, d)
    End Sub

#End Region

#Region "선택 마법사"

    ' ── 선택 마법사 (1단계=연간수업일수, 2=1·2학기, 3=종업식, 4=재량휴업일)
    '    각 단계의 선택 행은 통계(달력 자리)에 나열되고 클릭해서 선택.

    Private Sub ShowWizard(stepNo As Integer)
        ' Every call resets the shared layout, so going back or forward rebuilds the step from
        ' scratch.
        wizardStep = stepNo
        detailMode = False
        ShowStat(True)
        ShrinkForWizard(True)
        pnlWizard.Visible = True
        pnlWizard.BringToFront()
        btnDetail.Visible = False
        btnWizBack.Text = "◀ 이전"
        ' There is no earlier step before step 1.
        btnWizBack.Enabled = stepNo > 1
        btnWizNext.Enabled = True
        btnWizNext.Text = "계속 ▶"
        btnWizNext.Visible = True
        btnOtherPlan.Visible = False
        안단추갱신(-1, False)
        ' These fixed bounds place the step title, pick label and Back button in the wizard panel.
        lblWizStep.SetBounds(10, 6, 430, 34)
        btnWizBack.SetBounds(688, 6, 96, 34)
        lblWizPick.SetBounds(445, 6, 250, 34)
        Select Case stepNo
            Case 1
                lblWizStep.Text = "① 연간 수업일수 — 전국 학교들이 며칠 하나"
                Dim 연간 As New List(Of Tuple(Of String, Object, Integer))
                ' Annual totals are listed by their count in descending order; the stored value is
                ' the day total itself.
                For Each d In wizCache.Su.Item3.OrderByDescending(Function(x) x.Item2)
                    연간.Add(New Tuple(Of String, Object, Integer)(d.Item1 & "일", d.Item1, d.Item2))
                Next
                ' A wizYear chosen earlier is preselected when it is still listed.
                FillWizChoices("연간 수업일수", 연간, PickDefaultIndex(연간, If(wizYear > 0, CObj(wizYear), Nothing)))
                lblStatus.Text = "① 연간 수업일수를 클릭해 고르고 [계속]을 누르세요. 두 번 클릭하면 바로 다음으로."
            Case 2
                lblWizStep.Text = "② 1·2학기 나누기 — " & wizYear & "일을 어떻게 나누나 (많은 순)"
                Dim 전체 = wizCache.Su.Item4
                ' Only splits that add up to wizYear are kept; for 190, (100, 90) stays and (101,
                ' 91) is dropped. With none left, every split is shown.
                Dim 맞는조합 = 전체.Where(Function(x) x.Item1 + x.Item2 = wizYear).ToList()
                Dim 전체보기 = False
                If 맞는조합.Count = 0 Then
                    맞는조합 = 전체
                    전체보기 = True
                End If
                Dim 학기 As New List(Of Tuple(Of String, Object, Integer))
                For Each m In 맞는조합
                    학기.Add(New Tuple(Of String, Object, Integer)(m.Item1 & "일 + " & m.Item2 & "일 = " & (m.Item1 + m.Item2) & "일", Tuple.Create(m.Item1, m.Item2), m.Item3))
                Next
                Dim 이전값 As Object = If(WizSemester1Option > 0, Tuple.Create(WizSemester1Option, WizSemester2Option), Nothing)
                FillWizChoices("1학기 + 2학기 나누기", 학기, PickDefaultIndex(학기, 이전값))
                lblStatus.Text = If(전체보기, "② 선택한 연간 " & wizYear & "일의 조합 통계가 없어 전체 조합을 보여드립니다.", "② 학기 나누기를 고르세요. 가장 많은 것은 1학기가 조금 긴 쪽입니다.")
            Case 3
                lblWizStep.Text = "③ 종업식이 이미 정해졌나요?"
                Dim 후보 = Modules.Haksa.HaksaAutoDraft.후보목록(wizCache, "종업식", AppSettings.gYear)
                Dim 종업 As New List(Of Tuple(Of String, Object, Integer))
                종업.Add(New Tuple(Of String, Object, Integer)("비워두기 — 가장 많은 날로 자동", DateTime.MinValue, -1))
                ' Each month's representative date is the first candidate met for that month, and
                ' its count is the sum over that month.
                Dim 달대표 As New Dictionary(Of Integer, DateTime)
                Dim 달건수 As New Dictionary(Of Integer, Integer)
                For Each u In 후보
                    Dim 달 = u.Item1.Month
                    If Not 달대표.ContainsKey(달) Then
                        달대표(달) = u.Item1
                        달건수(달) = 0
                    End If
                    달건수(달) += u.Item2
                Next
                Dim 합계 = 0
                For Each kv In 달건수
                    합계 += kv.Value
                Next
                ' Month rows are offered only for December, January and February, in that order.
                For Each 월 In New Integer() {12, 1, 2}
                    If 달대표.ContainsKey(월) Then
                        ' A December count of 30 out of a total of 120 gives Math.Round(25.0, 1) =
                        ' 25%.
                        Dim 비율 = If(합계 > 0, Math.Round(달건수(월) / 합계 * 100, 1), 0.0)
                        종업.Add(New Tuple(Of String, Object, Integer)(월 & "월 중에 (최다 " & 달대표(월).ToString("M/d", System.Globalization.CultureInfo.InvariantCulture) & " " & DayKor(달대표(월)) & " · " & 비율 & "%)", 달대표(월), 달건수(월)))
                    End If
                Next
                For Each cf In 후보
                    종업.Add(New Tuple(Of String, Object, Integer)(cf.Item1.ToString("yyyy.MM.dd") & " (" & DayKor(cf.Item1) & ")", cf.Item1, cf.Item2))
                Next
                ' If only the blank option exists, January 12 of the year after gYear is offered
                ' with a count of 1.
                If 종업.Count = 1 Then
                    Dim 관행일 = New DateTime(CInt(Val(AppSettings.gYear)) + 1, 1, 12)
                    종업.Add(New Tuple(Of String, Object, Integer)(관행일.ToString("yyyy.MM.dd") & " (" & DayKor(관행일) & ") — 통계 없음·관행", 관행일, 1))
                End If
                FillWizChoices("종업식 날짜", 종업, PickDefaultIndex(종업, If(wiz종업 <> DateTime.MinValue, CObj(wiz종업), Nothing)))
                lblStatus.Text = "③ 정해진 날이 없으면 「비워두기」, 달만 아시면 「○월 중에」. 날짜를 넣으면 그 날을 지키고 여름개학식을 옮겨 일수를 맞춥니다."
            Case 4
                lblWizStep.Text = "④ 재량휴업일 — 전국 학교들이 며칠 쉬나"
                Dim 재량 As New List(Of Tuple(Of String, Object, Integer))
                Dim 재량날짜 = Modules.Haksa.HaksaAutoDraft.재량후보(wizCache, AppSettings.gYear, 8)
                ' For n above 0, the mapper shows the first n candidate dates as "M/d(weekday)"
                ' after an arrow, and nothing otherwise.
                Dim 예시 As New NumberMapper(Of Integer, String)(
                    Function(n As Integer) If(n <= 0 OrElse 재량날짜 Is Nothing, "",
                        "   → " & String.Join(", ", 재량날짜.Take(n).Select(Function(x) x.ToString("M/d", System.Globalization.CultureInfo.InvariantCulture) & "(" & DayKor(x) & ")"))))
                If wizCache.DayDist IsNot Nothing Then
                    For Each cx In wizCache.DayDist.OrderByDescending(Function(x) x.Item2)
                        재량.Add(New Tuple(Of String, Object, Integer)(cx.Item1 & "일" & 예시.Invoke(cx.Item1), cx.Item1, cx.Item2))
                    Next
                End If
                ' With no distribution data, a single fallback of 2 days with a count of 1 is
                ' offered.
                If 재량.Count = 0 Then 재량.Add(New Tuple(Of String, Object, Integer)("2일 (통계 없음 — 관행)" & 예시.Invoke(2), 2, 1))
                FillWizChoices("재량휴업일 일수", 재량, PickDefaultIndex(재량, If(wizDays >= 0, CObj(wizDays), Nothing)))
                lblStatus.Text = "④ 며칠 쉴지 고르고 [계속]을 누르세요.  (우리 학교 재량휴업일이 예시와 다르면 다음 화면에서 날짜를 직접 바꿀 수 있어요)"
        End Select
        ' This refreshes the pick label after the choice rows are rebuilt.
        UpdateWizPick()
    End Sub

    ''' <summary>이전에 고른 값이 선택지에 있으면 그 위치, 없으면 첫 줄.</summary>
    Private Function PickDefaultIndex(items As List(Of Tuple(Of String, Object, Integer)), prev As Object) As Integer
        ' Equals compares boxed values, so a stored Integer, Date or tuple matches an equal
        ' choice; if nothing matches, the first row is chosen.
        If prev IsNot Nothing Then
            For c = 0 To items.Count - 1
                If items(c).Item2.Equals(prev) Then Return c
            Next
        End If
        Return 0
    End Function

#End Region

#Region "마법사 선택지"

    ''' <summary>단계의 선택지를 통계(달력 자리)에 나열. items = 1 표시문자열,
    ''' 2 값(int/date/tuple), 3 통계건수(-1이면 비율은 '-', 분포는 빈칸).</summary>
    Private Sub FillWizChoices(colTitle As String, items As List(Of Tuple(Of String, Object, Integer)), defIdx As Integer)
        Dim 시트 = fpStat.ActiveSheet
        ' The span may not exist, so a failure to remove it is ignored.
        Try : 시트.RemoveSpanCell(3, 0) : Catch : End Try
        시트.ColumnCount = 3
        Dim hdr = {colTitle & "  (클릭해서 선택)", "비율(%)", "분포"}
        For x = 0 To 2 : SetHeader(시트, 0, x, hdr(x)) : Next
        시트.RowCount = items.Count + 1
        ' wizRowValues(i) holds the value for grid row i + 1, and the step handlers read it
        ' through wizSelRow.
        wizRowValues.Clear()
        Dim tot = 0, mx = 0
        ' Rows with a negative count are left out of both the total and the maximum.
        For Each it In items
            If it.Item3 >= 0 Then tot += it.Item3 : mx = Math.Max(mx, it.Item3)
        Next
        For i = 0 To items.Count - 1
            Dim t = items(i)
            wizRowValues.Add(t.Item2)
            시트.Cells(i + 1, 0).Tag = t.Item1
            ' 적용 결과부('   →')가 있는 선택지는 그 부분을 빨갛게 강조(RTF로 칸을 꾸민다)
            Dim 화살 = t.Item1.IndexOf("   →")
            If 화살 > 0 Then
                시트.Cells(i + 1, 0).CellType = New FarPoint.Win.Spread.CellType.RichTextCellType()
                시트.Cells(i + 1, 0).Value = 날짜빨강RTF(t.Item1, 화살)
            Else
                시트.Cells(i + 1, 0).CellType = Nothing
                시트.Cells(i + 1, 0).Value = t.Item1
            End If
            ' 비율(%) · 분포
            시트.Cells(i + 1, 1).Value = If(t.Item3 < 0, "-", If(tot > 0, Math.Round(t.Item3 / tot * 100, 1) & "%", "-"))
            시트.Cells(i + 1, 2).Value = If(t.Item3 < 0, "", New String("█"c, If(mx > 0, CInt(t.Item3 / mx * 22), 0)))
            For c = 0 To 2
                시트.Cells(i + 1, c).HorizontalAlignment = If(c = 2, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
                시트.Cells(i + 1, c).BackColor = Color.Empty
            Next
            ' "%" 열(1열) 크게·굵게
            시트.Cells(i + 1, 1).Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
            시트.Cells(i + 1, 1).ForeColor = Color.FromArgb(20, 60, 120)
            시트.Cells(i + 1, 2).ForeColor = Color.FromArgb(47, 111, 180)
        Next
        ' After the reset, SelectWizRow has no earlier highlight to clear in the rebuilt sheet.
        wizSelRow = -1
        ' The default index is clamped into range, so a stale index still selects a real row.
        If items.Count > 0 Then SelectWizRow(Math.Max(0, Math.Min(defIdx, items.Count - 1)))
        FitStatColumns()
    End Sub

    ''' <summary>텍스트의 화살표부터를 빨강으로 칠해 RTF로 돌려준다 —
    ''' 선택지의 적용 결과부를 첫 화면에서 바로 눈에 띄게.</summary>
    Private Function 날짜빨강RTF(text As String, arrowAt As Integer) As String
        ' The RichTextBox only builds the RTF string and is disposed afterwards.
        Using rt As New RichTextBox()
            rt.Font = New Font("맑은 고딕", 11.0F)
            rt.SelectionColor = Color.FromArgb(40, 45, 55)
            rt.AppendText(text.Substring(0, arrowAt))
            rt.SelectionColor = Color.FromArgb(214, 48, 49)
            rt.AppendText(text.Substring(arrowAt))
            rt.SelectAll() : rt.SelectionAlignment = HorizontalAlignment.Center
            Return rt.Rtf
        End Using
    End Function

    Private Sub SelectWizRow(dataIdx As Integer)
        Dim 시트 = fpStat.ActiveSheet
        ' The old highlight is cleared only when its index is still valid.
        If wizSelRow >= 0 AndAlso wizSelRow < wizRowValues.Count Then
            For c = 0 To 2 : 시트.Cells(wizSelRow + 1, c).BackColor = Color.Empty : Next
        End If
        wizSelRow = dataIdx
        For c = 0 To 2 : 시트.Cells(dataIdx + 1, c).BackColor = WIZ_SEL : Next
        UpdateWizPick()
    End Sub

    ''' <summary>마법사에서 선택한 값과 그 비율을 지시바에 바로 보인다.</summary>
    Private Sub UpdateWizPick()
        ' Outside steps 1 to 4, or with no valid selection, the pick label is blanked.
        If Not (wizardStep >= 1 AndAlso wizardStep <= 4 AndAlso wizSelRow >= 0 AndAlso wizSelRow < wizRowValues.Count) Then
            lblWizPick.Text = "" : Return
        End If
        Dim 시트 = fpStat.ActiveSheet
        ' The Tag holds the plain text, because the cell value may be RTF; the Value is the
        ' fallback.
        Dim nm = If(TryCast(시트.Cells(wizSelRow + 1, 0).Tag, String), Convert.ToString(시트.Cells(wizSelRow + 1, 0).Value))
        ' 적용 결과부('   → …')는 지시바에 넣지 않고, "(최다 …)"는 떼어 핵심만 깔끔하게
        Dim 화살 = nm.IndexOf("   →")
        If 화살 > 0 Then nm = nm.Substring(0, 화살).Trim()
        ' "12월 중에 (최다 … · 25%)" is cut down to "12월 중에".
        nm = System.Text.RegularExpressions.Regex.Replace(nm, "\s*\(최다[^)]*\)", "").Trim()
        ' Column 1 holds the ratio text shown in brackets.
        Dim 분포 = Convert.ToString(시트.Cells(wizSelRow + 1, 1).Value)
        lblWizPick.Text = "선택: " & nm & "  (" & 분포 & ")"
    End Sub

    ''' <summary>마법사 선택 행 — 클릭(선택 강조 + 지시바 표출).</summary>
    Private Sub OnStatCellClick(sender As Object, e As CellClickEventArgs) Handles fpStat.CellClick
        If busy Then Return
        If wizardStep < 1 OrElse wizardStep > 4 Then Return
        ' Subtracting 1 skips the header row; clicks outside the choice rows are ignored.
        Dim dataIdx = e.Row - 1
        If dataIdx < 0 OrElse dataIdx >= wizRowValues.Count Then Return
        SelectWizRow(dataIdx)
    End Sub

    ''' <summary>마법사 선택 행 — 더블클릭 = 선택 + [계속] 버튼을 누른 것과 같다.</summary>
    Private Sub OnStatCellDoubleClick(sender As Object, e As CellClickEventArgs) Handles fpStat.CellDoubleClick
        If busy Then Return
        If wizardStep < 1 OrElse wizardStep > 4 Then Return
        Dim dataIdx = e.Row - 1
        If dataIdx < 0 OrElse dataIdx >= wizRowValues.Count Then Return
        SelectWizRow(dataIdx)
        ' The Next handler does not use its arguments, so Nothing is passed.
        OnWizNextClick(Nothing, Nothing)
    End Sub

    Private Sub OnWizNextClick(sender As Object, e As EventArgs) Handles btnWizNext.Click
        If busy Then Return
        Select Case wizardStep
            Case 1
                ' With no selection, the value stored earlier is kept.
                If wizSelRow >= 0 Then wizYear = Convert.ToInt32(wizRowValues(wizSelRow))
                ShowWizard(2)
            Case 2
                If wizSelRow >= 0 Then
                    Dim 나누기 = CType(wizRowValues(wizSelRow), Tuple(Of Integer, Integer))
                    WizSemester1Option = 나누기.Item1
                    WizSemester2Option = 나누기.Item2
                End If
                ShowWizard(3)
            Case 3
                ' Picking the blank option stores DateTime.MinValue.
                If wizSelRow >= 0 Then wiz종업 = CDate(wizRowValues(wizSelRow))
                ShowWizard(4)
            Case 4
                If wizSelRow >= 0 Then wizDays = Convert.ToInt32(wizRowValues(wizSelRow))
                ' Step 4 is the last choice step; plan generation follows from here.
                GeneratePlans()
            Case 5
                ' [계속] on the plan step starts over at step 1.
                ShowWizard(1)
        End Select
    End Sub

    ''' <summary>5단계 — 다른 계획안으로 차례로 넘긴다.</summary>
    Private Sub OnOtherPlanClick(sender As Object, e As EventArgs) Handles btnOtherPlan.Click
        If busy Then Return
        If draftPlans Is Nothing OrElse draftPlans.Count = 0 Then Return
        ' Mod wraps around: with 3 plans, index 2 moves to 0.
        ShowPlan((draftIdx + 1) Mod draftPlans.Count)
    End Sub

    ''' <summary>초안 줄의 [1][2][3] — 버튼의 Tag 번호의 후보안을 고른다.</summary>
    Private Sub OnPlanButtonClick(sender As Object, e As EventArgs) Handles btnPlan1.Click, btnPlan2.Click, btnPlan3.Click
        If busy Then Return
        If draftPlans Is Nothing OrElse draftPlans.Count = 0 Then Return
        Dim i As Integer = 0
        ' If the Tag cannot be converted, i stays 0 and the first plan is chosen.
        Try : i = CInt(CType(sender, Control).Tag) : Catch : End Try
        ' Out-of-range tags and the plan already shown are ignored.
        If i < 0 OrElse i >= draftPlans.Count OrElse i = draftIdx Then Return
        ShowPlan(i)
    End Sub

    Private Sub 안단추갱신(cur As Integer, 보임 As Boolean)
        ' Each button shows only when visibility is requested, its index is below the plan count
        ' and there is more than one plan.
        Dim bs = {btnPlan1, btnPlan2, btnPlan3}
        Dim 안수 = If(draftPlans Is Nothing, 0, draftPlans.Count)
        For i = 0 To bs.Length - 1
            Dim b = bs(i)
            b.Visible = 보임 AndAlso i < 안수 AndAlso 안수 > 1
            ' Only the button at cur is filled in blue; -1 fills none.
            If i = cur Then
                b.BackColor = Color.FromArgb(47, 111, 180) : b.ForeColor = Color.White
                b.FlatAppearance.BorderColor = Color.FromArgb(47, 111, 180)
            Else
                b.BackColor = Color.FromArgb(240, 245, 250) : b.ForeColor = Color.FromArgb(47, 111, 180)
                b.FlatAppearance.BorderColor = Color.FromArgb(190, 210, 228)
            End If
        Next
    End Sub

    Private Sub OnWizBackClick(sender As Object, e As EventArgs) Handles btnWizBack.Click
        If busy Then Return
        Select Case wizardStep
            ' Step 1 has no earlier step, so Back does nothing there.
            Case 2, 3, 4 : ShowWizard(wizardStep - 1)
            Case 5 : ShowWizard(4)    ' 후보안 단계 — [이전]은 4단계로
        End Select
    End Sub

#End Region

#Region "마법사 취소 (자동 초안은 유지)"

    Private Sub OnWizCloseClick(sender As Object, e As EventArgs) Handles btnWizClose.Click
        If busy Then Return
        ' EndWizard returns at once when the wizard is not open.
        EndWizard()
        lblStatus.Text = If(draftMode, "자동 초안은 그대로 두고 마법사를 닫았습니다. [우리학교로 적용]으로 저장할 수 있습니다.", "자동으로 짜기를 취소했습니다.")
    End Sub

    Private Sub EndWizard()
        ' Step 0 means the wizard is closed, so a second close changes nothing.
        If wizardStep = 0 Then Return
        wizardStep = 0 : detailMode = False
        btnOtherPlan.Visible = False
        pnlWizard.Visible = False
        ShrinkForWizard(False)
        ShowStat(False)          ' 마법사가 있던 자리(통계)는 달력으로 복귀
        UpdateStatButtonText()
    End Sub

    ''' <summary>
    ''' The four areas move below the wizard panel and lose the same height, so their bottoms stay
    ''' put: Y 100 and height 400 with the panel bottom at 150 become Y 156 and height 344.
    ''' </summary>
    Private Sub ShrinkForWizard(on_ As Boolean)
        Dim areas As Control() = {fpStat, fpHaksa, pnlDays, fpGong}
        If on_ Then
            For Each a In areas
                ' Original bounds are saved only once, so repeated ShowWizard calls shrink from
                ' the originals and not from bounds already shrunk.
                If Not wizSavedBounds.ContainsKey(a) Then wizSavedBounds(a) = a.Bounds
                Dim b = wizSavedBounds(a)
                a.SetBounds(b.X, pnlWizard.Bottom + 6, b.Width, b.Height - (pnlWizard.Bottom + 6 - b.Y))
            Next
        Else
            For Each a In areas
                If wizSavedBounds.ContainsKey(a) Then a.Bounds = wizSavedBounds(a)
            Next
            ' Clearing the saved bounds makes the next wizard open capture the current layout
            ' again.
            wizSavedBounds.Clear()
        End If
    End Sub

#End Region

End Class
End Namespace
