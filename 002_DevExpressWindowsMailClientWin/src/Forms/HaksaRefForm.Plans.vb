' Builds automatic academic-calendar drafts from national statistics, previews one draft at a time
' in the fpHaksa and fpGong grids, explains how a draft was made in fpStat, and saves the current
' schedule and holidays to the school database. Control runs from GeneratePlans to ShowPlan, which
' loads the preview, fills the support column and marks differences. OnDetailClick swaps in the
' table built by FillDraftDetail. OnApplyClick confirms and then calls ApplyToMySchool. The
' methods share busy, draftPlans, draftIdx, detailMode and wizardStep, and every draft is compared
' with the draft just before it in draftPlans, not with the first one.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Globalization
Imports Microsoft.Web.WebView2.Core
Imports DevExpress.WindowsMailClient.Win.Modules.Haksa
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    Partial Public Class HaksaRefForm
        Inherits EduXtraForm

        ' ── 🪄 자동 생성 결과 ──
        Private Sub GeneratePlans()
            ' The busy flag blocks re-entry because DoEvents below also handles clicks while the
            ' build runs; OnDetailClick checks the same flag.
            If busy Then Return
            busy = True
            Try
                lblWizStep.Text = "안 만드는 중…"
                lblStatus.Text = "전국 통계로 1~3안을 만드는 중… (검산 포함, 잠시만요)"
                ' Pumps messages so both labels repaint before the possibly slow BuildPlans call.
                Application.DoEvents()
                Dim opt As New HaksaAutoDraft.DraftOptions With {.연간일수 = wizYear, .조합S1 = WizSemester1Option, .조합S2 = WizSemester2Option, .재량일수 = wizDays, .종업식 = wiz종업}
                draftPlans = HaksaAutoDraft.BuildPlans(AppSettings.gYear, opt, 3, wizCache)
            Catch ex As Exception
                ' Clearing draftPlans makes a failed build look the same as an empty one; Return
                ' from Catch still runs Finally, so busy is reset.
                draftPlans = Nothing
                lblStatus.Text = "안 생성 실패: " & ex.Message
                Return
            Finally
                busy = False
            End Try
            ' An empty build ends here, so the wizard stays on its current step.
            If draftPlans Is Nothing OrElse draftPlans.Count = 0 Then
                lblStatus.Text = "조건에 맞는 안을 만들지 못했습니다. 다른 조합을 골라 보세요."
                Return
            End If
            ' Step 5 is the result step that OnDetailClick requires before it toggles anything.
            wizardStep = 5
            ShowStat(False)
            pnlWizard.BringToFront()
            ShowPlan(0)
            ' Any failure while showing the summary dialog is swallowed so the preview already on
            ' screen stays. For example, S1 = 95 and S2 = 96 report a yearly total of 191.
            Try
                Dim p1 = draftPlans(0)
                EduMsg.Show("학사일정 안을 만들었습니다.  " &
                            "1학기 " & p1.S1 & "일 · 2학기 " & p1.S2 & "일 · 연간 " & (p1.S1 + p1.S2) & "일 · 재량휴업일 " & p1.재량일수목표 & "일",
                            "학사일정 자동으로 짜기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Catch
            End Try
        End Sub

        ' i번째 안 미리보기 + 결과 카드 + 다른 안과 달라진 칸(주황)
        Private Sub ShowPlan(i As Integer)
            ' An out-of-range index is ignored, so a button for a plan that was not built does
            ' nothing.
            If draftPlans Is Nothing OrElse i < 0 OrElse i >= draftPlans.Count Then Return
            draftIdx = i
            detailMode = False
            Dim r = draftPlans(i)
            ' The previous plan in the list is the comparison base, so plan 3 is compared with
            ' plan 2, and plan 1 has none.
            Dim prev = If(i > 0, draftPlans(i - 1), Nothing)
            If statMode Then ShowStat(False)
            ' Order matters: the support column can raise the sheet to four columns, and
            ' HighlightDiff then colours every column, including that one.
            LoadDraftIntoPreview(r)   ' 학사일정 + 공휴일
            ApplySupportColumn(r)      ' 전국 지지 열
            HighlightDiff(r, prev)       ' 다른 안과 달라진 칸 환기
            Try
                With fpHaksa.ActiveSheet
                    .OperationMode = OperationMode.Normal : .Protect = True
                    For rr As Integer = 0 To .RowCount - 1
                        For cc As Integer = 0 To .ColumnCount - 1
                            ' Only column 2 below the header row stays editable under Protect; row
                            ' 3 column 2 is unlocked, while row 0 column 2 and row 3 column 3 are
                            ' locked.
                            .Cells(rr, cc).Locked = (cc <> 2 OrElse rr = 0)
                        Next
                    Next
                End With
            Catch
            End Try
            결과표잠금적용()
            lblSchool.Text = "🪄 자동 초안 " & (i + 1) & "안"
            btnOtherPlan.Visible = False : btnWizNext.Visible = False
            btnWizBack.SetBounds(10, 6, 96, 34)
            lblWizStep.SetBounds(114, 6, 190, 34)
            btnPlan1.SetBounds(312, 6, 70, 34) : btnPlan2.SetBounds(388, 6, 70, 34) : btnPlan3.SetBounds(464, 6, 70, 34)
            안단추갱신(i, True)
            lblWizPick.SetBounds(546, 6, 250, 34)
            ' 한 줄 결과 카드(어떤 조건을 골랐는지)
            lblWizStep.Text = "검산 " & If(r.검산일치, "✓", "≈") & " " & (r.S1 + r.S2) & "일"
            lblWizPick.Text = r.목표S1 & "+" & r.목표S2 & "=" & (r.목표S1 + r.목표S2) & " · 재량" & r.재량일수목표 &
                If(wiz종업 = Nothing, "", " · 종업" & wiz종업.ToString("M/d", CultureInfo.InvariantCulture))
            btnWizBack.Text = "◀ 뒤로" : btnWizBack.Enabled = True
            btnWizNext.Visible = True : btnWizNext.Text = "🔄 다시 짜기" : btnWizNext.Enabled = True
            btnDetail.Visible = False : btnWizNext.SetBounds(912, 6, 116, 34)
            ' The status line describes how this plan differs from the one before it.
            lblStatus.Text = DiffSummary(r, prev, i)
        End Sub

        ' 초안 결과 → lblStatus 문자열(다른 안과 달라진 점)
        Private Function DiffSummary(r As HaksaAutoDraft.DraftResult, prev As HaksaAutoDraft.DraftResult, i As Integer) As String
            ' Plan 1 has no predecessor, so it gets a fixed label instead of a comparison.
            If prev Is Nothing Then Return "1안 — 가장 많이 고른 조합"
            Dim diffs As New List(Of String)
            For Each t In r.Haksa
                Dim d = prev.DateOf(t.Item1)
                ' Each schedule tuple holds an item name and its date, and the date is looked up
                ' in the previous plan under the same name.
                If d <> t.Item2 Then diffs.Add(t.Item1 & " " & d.ToString("MM-dd") & "→" & t.Item2.ToString("MM-dd"))
            Next
            ' Holidays are compared as sets of dates only, so reordering or renaming them does not
            ' count as a difference.
            Dim prevG As New HashSet(Of Date)(prev.Gong.Select(Function(v) v.Item1))
            Dim curG As New HashSet(Of Date)(r.Gong.Select(Function(v) v.Item1))
            If Not prevG.SetEquals(curG) Then diffs.Add("공휴·재량 구성 다름")
            ' The zero-based i doubles as the previous plan's number (i = 2 reads "3안 — 2안과"). At
            ' most four differences are listed, so six differences show four plus "외 2건".
            Return If(diffs.Count = 0,
                (i + 1) & "안 — " & i & "안과 날짜 동일(검산 결과 수렴)",
                (i + 1) & "안 — " & i & "안과 차이(주황): " & String.Join(" · ", diffs.Take(4)) &
                If(diffs.Count > 4, " 외 " & (diffs.Count - 4) & "건", ""))
        End Function


        ' 보조 '전국 지지' 열(4열)을 채운다.
        Private Sub ApplySupportColumn(r As HaksaAutoDraft.DraftResult)
            Dim sv = fpHaksa.ActiveSheet
            ' Widths are reset only when the column count changes, so repeated calls keep any
            ' widths already applied.
            If sv.ColumnCount <> 4 Then
                sv.ColumnCount = 4
                sv.Columns(0).Width = 148 : sv.Columns(1).Width = 46 : sv.Columns(2).Width = 112 : sv.Columns(3).Width = 104
            End If
            SetHeader(sv, 0, 3, "전국 지지")
            ' Sheet row n holds haksaItems(n - 1) because row 0 is the header.
            For row As Integer = 1 To haksaItems.Length
                Dim item = haksaItems(row - 1)
                Dim hit As HaksaAutoDraft.ItemPick = Nothing
                For Each p In r.Picks
                    If p.항목 = item Then
                        hit = p
                        Exit For
                    End If
                Next
                Dim isGoal As Boolean = False
                ' An item counts as a goal row when its matching curHaksa row has an empty date;
                ' with no matching row, isGoal stays False.
                For Each hr In curHaksa
                    If GetVal(hr, "항목명") = item Then
                        isGoal = (GetVal(hr, "날짜") = "")
                        Exit For
                    End If
                Next
                Dim sup As String
                ' Precedence: a goal row shows "해당 없음", a missing pick or rank 0 shows "관행·자동",
                ' and otherwise the rank and rate show, for example "2위 · 37%".
                If isGoal Then
                    sup = "해당 없음"
                ElseIf hit Is Nothing OrElse hit.후보순위 = 0 Then
                    sup = "관행·자동"
                Else
                    sup = hit.후보순위 & "위 · " & hit.지지율 & "%"
                End If
                sv.Cells(row, 3).Value = sup : sv.Cells(row, 3).HorizontalAlignment = CellHorizontalAlignment.Center : sv.Cells(row, 3).Font = New Font("맑은 고딕", 10.0F)
                ' Only a rank-1 pick gets the green text; every other row is grey.
                sv.Cells(row, 3).ForeColor = If(hit IsNot Nothing AndAlso hit.후보순위 = 1, Color.FromArgb(20, 110, 70), Color.FromArgb(100, 110, 125))
            Next
        End Sub

        ' 미리보기 채색을 걷는다(다시 짜기/단순보기/외부재로드).
        Private Sub RestoreHaksaGrid()
            Try
                Dim sv = fpHaksa.ActiveSheet
                ' Going back to three columns drops the support column that ApplySupportColumn
                ' added.
                If sv.ColumnCount <> 3 Then
                    sv.ColumnCount = 3
                    sv.Columns(0).Width = 170 : sv.Columns(1).Width = 60 : sv.Columns(2).Width = 170
                End If
                ClearPreviewColors()
                LockSheet(sv)
            Catch
            End Try
        End Sub

        ' 표 전체 후보값 칸의 채색(달라진 칸)을 지운다 — 안 바뀔 때마다 이전 안 칸이 남는 것 방지.
        Private Sub ClearPreviewColors()
            Try
                With fpHaksa.ActiveSheet
                    ' Loops start at row 1, so the header row keeps its colours in both grids.
                    For r As Integer = 1 To .RowCount - 1
                        For c As Integer = 0 To .ColumnCount - 1 : .Cells(r, c).BackColor = Color.Empty : Next
                    Next
                End With
                With fpGong.ActiveSheet
                    For r As Integer = 1 To .RowCount - 1
                        For c As Integer = 0 To .ColumnCount - 1 : .Cells(r, c).BackColor = Color.Empty : Next
                    Next
                End With
            Catch
            End Try
        End Sub

        ' 다른 안과 달라진 칸을 주황으로 표시
        Private Sub HighlightDiff(r As HaksaAutoDraft.DraftResult, prev As HaksaAutoDraft.DraftResult)
            ' The first plan has nothing to compare with, so no cells are marked.
            If prev Is Nothing Then Return
            Try
                With fpHaksa.ActiveSheet
                    For row As Integer = 1 To haksaItems.Length
                        Dim item = haksaItems(row - 1)
                        ' A changed date colours the whole row across every current column.
                        If r.DateOf(item) <> prev.DateOf(item) Then
                            For c As Integer = 0 To .ColumnCount - 1 : .Cells(row, c).BackColor = WIZ_DIFF : Next
                        End If
                    Next
                End With
                Dim prevG As New HashSet(Of Date)(prev.Gong.Select(Function(v) v.Item1))
                With fpGong.ActiveSheet
                    ' Only holidays whose date is missing from the previous plan are marked; dates
                    ' the previous plan had but this one dropped get no mark. Row gi + 1 allows
                    ' for the header row.
                    For gi As Integer = 0 To r.Gong.Count - 1
                        If prevG.Contains(r.Gong(gi).Item1) Then Continue For
                        For c As Integer = 0 To .ColumnCount - 1 : .Cells(gi + 1, c).BackColor = WIZ_DIFF : Next
                    Next
                End With
            Catch
            End Try
        End Sub

        ' [📋 과정 상세] — 미리보기 ⇄ 이 안이 만들어진 과정 표. 토글 시 그리드 전환·안 단추 숨김.
        Private Sub OnDetailClick(sender As Object, e As EventArgs) Handles btnDetail.Click
            If busy Then Return
            ' Works only on the result step with a plan shown.
            If wizardStep <> 5 OrElse draftPlans Is Nothing OrElse draftIdx < 0 Then Return
            If detailMode Then
                detailMode = False : btnDetail.Text = "📋 과정 상세"
                ' The other-plan button comes back only when more than one plan exists.
                ShowStat(False) : btnOtherPlan.Visible = draftPlans.Count > 1 : pnlWizard.BringToFront()
            Else
                ' The same predecessor rule as ShowPlan applies, so the detail table's difference
                ' section matches the orange cells.
                FillDraftDetail(draftPlans(draftIdx), If(draftIdx > 0, draftPlans(draftIdx - 1), Nothing))
                detailMode = True : btnDetail.Text = "📅 미리보기"
                ShowStat(True) : btnOtherPlan.Visible = False
                안단추갱신(-1, False)
                pnlWizard.BringToFront()
            End If
        End Sub

        ' 과정·근거+분기 표 → fpStat. 섹션: ①선택조건 ②근거(왜) ③만든 과정(보정) ④검산 ⑤다른안 점(선택).
        Private Sub FillDraftDetail(r As HaksaAutoDraft.DraftResult, prev As HaksaAutoDraft.DraftResult)
            Dim sheet = fpStat.ActiveSheet
            With sheet
                ' 이전 표의 병합 칸을 먼저 풀어낸다.
                Try
                    ' Removes a leftover merged cell anchored at row 3, column 0 before rows are
                    ' rewritten; if no such span exists, the error is ignored.
                    .RemoveSpanCell(3, 0)
                Catch
                End Try
                .ColumnCount = 3
                Dim hdr = {"구분", "전국 지지", "설명"}
                For c As Integer = 0 To 2 : SetHeader(sheet, 0, c, hdr(c)) : Next
                Dim rows As New List(Of String())
                ' secs records the list index of each section title so those rows can be styled as
                ' headings below.
                Dim secs As New List(Of Integer)
                secs.Add(rows.Count) : rows.Add({"① 선택 조건", "", ""})
                ' A support rate of 0 is shown as "-" rather than "0%".
                rows.Add({"연간 " & (r.목표S1 + r.목표S2) & "일", If(r.연간지지율 > 0, r.연간지지율 & "%", "-"), "전국 학교 대비 비율"})
                rows.Add({"조합 1학기 " & r.목표S1 & " + 2학기 " & r.목표S2, If(r.조합순위 > 0, r.조합순위 & "위 · " & r.조합지지율 & "%", "-"), "1·2학기 나누기 인기 순위"})
                rows.Add({"재량휴업일 " & r.재량일수목표 & "일", If(r.재량일수지지율 > 0, r.재량일수지지율 & "%", "-"), If(r.재량일수자동, "전국 최다 일수 자동", "직접 선택")})
                secs.Add(rows.Count) : rows.Add({"② 항목별 근거 (어느 날짜를 왜)", "", ""})
                For Each p In r.Picks
                    Dim s As String
                    If p.후보순위 > 0 Then s = p.후보순위 & "위 · " & p.지지율 & "%" Else s = "-"
                    rows.Add({p.항목 & "  " & p.확정날짜.ToString("MM-dd(") & DayKor(p.확정날짜) & ")", s, If(p.비고 = "", "전국 인기 날짜 그대로", p.비고)})
                Next
                secs.Add(rows.Count) : rows.Add({"③ 만든 과정 (보정 내역)", "", ""})
                ' An empty correction log gets a single explanatory row instead of an empty
                ' section.
                If r.보정로그.Count = 0 Then rows.Add({"보정 없음", "", "인기 날짜 그대로 목표와 일치"})
                For Each z In r.보정로그 : rows.Add({"", "", z}) : Next
                secs.Add(rows.Count) : rows.Add({"④ 검산", "", ""})
                ' Each semester shows ✓ when the computed days equal the target, otherwise "≈ 목표"
                ' followed by the target number.
                rows.Add({"1학기 " & r.S1 & "일 " & If(r.S1 = r.목표S1, "✓", "≈ 목표 " & r.목표S1) &
                          " · 2학기 " & r.S2 & "일 " & If(r.S2 = r.목표S2, "✓", "≈ 목표 " & r.목표S2), "", "보정 " & r.보정횟수 & "회 · 학사일정계산기 검산"})
                If prev IsNot Nothing Then
                    ' draftIdx is zero-based, so it is the previous plan's number here; this holds
                    ' only when r is draftPlans(draftIdx).
                    secs.Add(rows.Count) : rows.Add({"⑤ " & draftIdx & "안과 다른 점", "", ""})
                    Dim has As Boolean = False
                    For Each t In r.Haksa
                        Dim d = prev.DateOf(t.Item1)
                        If d <> t.Item2 Then has = True : rows.Add({t.Item1, "", d.ToString("MM-dd") & " → " & t.Item2.ToString("MM-dd")})
                    Next
                    If Not has Then rows.Add({"차이 없음", "", "다른 후보를 써도 검산 결과가 같은 날짜로 수렴"})
                End If
                ' One extra row for the header, so list entry i goes to sheet row i + 1.
                .RowCount = rows.Count + 1
                For i = 0 To rows.Count - 1
                    For c = 0 To 2
                        .Cells(i + 1, c).Value = rows(i)(c)
                        ' Colours are reset on every cell because the fpStat sheet is reused, and
                        ' section styling from an earlier table would otherwise remain.
                        .Cells(i + 1, c).BackColor = Color.Empty : .Cells(i + 1, c).ForeColor = Color.Empty
                        .Cells(i + 1, c).Font = New Font("맑은 고딕", 11.0F)
                        .Cells(i + 1, c).HorizontalAlignment = If(c = 1, CellHorizontalAlignment.Center, CellHorizontalAlignment.Left)
                    Next
                    If secs.Contains(i) Then
                        For c = 0 To 2
                            .Cells(i + 1, c).BackColor = Color.FromArgb(232, 240, 249) : .Cells(i + 1, c).ForeColor = Color.FromArgb(60, 90, 130)
                        Next
                        .Cells(i + 1, 0).Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                    End If
                Next
            End With
            FitStatColumns()
        End Sub

        ' 우리학교로 적용: 이 자료의 학사일정·공휴일을 우리 학교 DB에 저장한다.
        Private Sub OnApplyClick(sender As Object, e As EventArgs)
            ' The permission check runs before anything else, so a refused user never sees the
            ' confirmation.
            If Not ShareGuard.교무연구만("우리학교로 적용(학사일정 저장)") Then Return
            ' Requires either a selected reference school or draft mode, plus at least one
            ' schedule or holiday row.
            If (idx < 0 AndAlso Not draftMode) OrElse (curHaksa.Count = 0 AndAlso curGong.Count = 0) Then
                EduMsg.Show("먼저 참고할 학교 자료를 조회하거나 [🪄 자동으로 짜기]를 누르세요.", "우리학교로 적용",
                                MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
            End If
            Dim msg = (If(draftMode, "자동 초안(전국 통계)의 자료로", "지금 보고 있는 학교의 자료로")) & ControlChars.NewLine &
                      "우리 학교 학사일정 " & curHaksa.Count & "건 · 공휴일 " & curGong.Count & "건을 바꿉니다." & ControlChars.NewLine &
                      ControlChars.NewLine & "지금 우리 학교 자료는 지워지고 이 자료로 채워집니다. 적용할까요?"
            ' Only an explicit Yes continues, because the school's current data is replaced.
            If EduMsg.Show(msg, "우리학교로 적용", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            Try
                ' _applied is set only after a successful save; on failure the form stays open and
                ' shows the error.
                ApplyToMySchool() : _applied = True
                EduMsg.Show("우리 학교 학사일정·공휴일에 적용했습니다.", "우리학교로 적용", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Me.DialogResult = DialogResult.OK : Me.Close()
            Catch ex As Exception : EduMsg.Show("적용 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error) : End Try
        End Sub

        ' 학사일정·공휴일을 표로 만들어 저장한다.
        Private Sub ApplyToMySchool()
            ' Initializes the database on first use when no path is set yet.
            If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
            Dim ht As New DataTable
            ht.Columns.Add("항목명") : ht.Columns.Add("날짜") : ht.Columns.Add("요일")
            ' Rows come from haksaItems rather than curHaksa, so every item is saved, and an empty
            ' date leaves its weekday empty too.
            For Each it In haksaItems
                Dim d = FindDate(it) : Dim n = ht.NewRow()
                n("항목명") = it : n("날짜") = d : n("요일") = If(d = "", "", DayKor(ParseDate(d))) : ht.Rows.Add(n)
            Next
            EasyEduDb.Save학사일정(0, ht)
            Dim gt As New DataTable
            gt.Columns.Add("날짜") : gt.Columns.Add("요일") : gt.Columns.Add("휴일명") : gt.Columns.Add("비고")
            ' Holiday rows are copied field by field from curGong without changes.
            For Each g In curGong
                Dim n = gt.NewRow()
                n("날짜") = GetVal(g, "날짜") : n("요일") = GetVal(g, "요일") : n("휴일명") = GetVal(g, "휴일명") : n("비고") = GetVal(g, "비고")
                gt.Rows.Add(n)
            Next
            EasyEduDb.Save공휴일(0, gt)
        End Sub

        Private Shared Function DayKor(d As Date?) As String
            If Not d.HasValue Then Return ""
            ' DayOfWeek counts from Sunday = 0, which indexes the array, so Wednesday (3) gives
            ' "수"; a missing date gives an empty string.
            Return {"일", "월", "화", "수", "목", "금", "토"}(d.Value.DayOfWeek)
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub Dispose(disposing As Boolean)
            ' Finally makes sure the base Dispose runs even if disposing the components throws.
            Try
                If disposing AndAlso components IsNot Nothing Then components.Dispose()
            Finally
                MyBase.Dispose(disposing)
            End Try
        End Sub
    End Class
End Namespace
