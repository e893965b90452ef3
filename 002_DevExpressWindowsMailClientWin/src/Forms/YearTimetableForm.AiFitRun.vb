' Runs one pass of subject-hour fitting on the active sheet and lets the user decide what happens
' next. It first lets 학자리잡기 settle cells in place, then builds a move plan with BuildAiFitPlan and
' shows it in a modal result window. The window projects per-semester and annual hour counts
' (standard, current, and after the planned moves) into a ListView and two spreadsheet grids, and
' lists each planned cell change. When richTail holds, 바, 슬 and 즐 are judged by their combined
' group total, and BuildBsjTailPlan adds a separate tail plan for them. The dialog result drives
' the outcome: OK applies movePlan and tailMoves through AiFit적용, Retry sets _aiFitWantRebuild or
' _aiFitWantBaseFix, and Cancel changes nothing.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Takes no arguments and works entirely from form state such as Spread, validSubjects and
    ''' AiFitMinPeriods. Its only effects are the pre-step below, a call to AiFit적용, or one of two
    ''' form flags set on Retry. A planning failure shows a message box and returns before any
    ''' window is built.
    ''' </summary>
    Private Sub RunAiSisuFitOnce()

        ' 이제 스프레드를 건드리므로 계획(BuildAiFitPlan)보다 먼저, 자리 잡힌 표로 계획을 짠다.
        Try
            ' The pre-step is skipped when there is no sheet or no active sheet. Any exception
            ' from it, from the style refresh or from the toast is swallowed, so planning below
            ' still runs on whatever state the sheet was left in.
            If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then
                ' 학자리잡기 returns how many cells it moved. Only a positive count marks the form
                ' dirty and refreshes cell styles, so a run that moves nothing leaves isDirty as
                ' it was.
                Dim samMovedN As Integer = 학자리잡기(Spread.ActiveSheet)
                If samMovedN > 0 Then
                    isDirty = True
                    ' The style refresh and the toast each have their own empty Catch, so a
                    ' failure in one does not skip the other or undo the dirty flag.
                    Try : ApplyCellStyles() : Catch : End Try
                    Try : EduToast.Show(Me, "학교자율(학) " & samMovedN & "칸의 자리를 먼저 잡았습니다(학기말·한 자리)", 1500) : Catch : End Try
                End If
            End If
        Catch : End Try

        ' 1) 이동 계획 생성
        Dim kij1 As Dictionary(Of String, Integer) = Nothing
        Dim kij2 As Dictionary(Of String, Integer) = Nothing
        Dim cur1 As Dictionary(Of String, Integer) = Nothing
        Dim skipped As List(Of String) = Nothing
        Dim tgt As List(Of Integer()) = Nothing
        Dim accEvents As Dictionary(Of String, String) = Nothing
        Dim movePlan As List(Of AiFitMove)
        ' If planning throws, the message shows the exception text and the method returns at once;
        ' dlg has not been created yet, so nothing needs disposing.
        Try
            ' 위에서 잡은 칸을 포함해 현재(=메모리) 표로 계획.
            movePlan = BuildAiFitPlan(kij1, kij2, cur1, skipped, tgt, accEvents)
        Catch ex As Exception
            ' The title and buttons match the result window's caption, so the error reads as part
            ' of the same command.
            EduMsg.Show("시수맞춤 계획 생성 오류: " & ex.Message, "인공지능 시수맞춤", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return
        End Try

        ' 2) 결과 보기 창
        Dim dlg As New XtraForm
        ' Everything from here to ShowDialog builds the window. The Finally at the end disposes
        ' dlg whether building fails, the user closes it, or the plan is applied. There is no
        ' Catch, so a build exception still reaches the caller after disposal.
        Try
            dlg.Text = "인공지능 시수맞춤"
            dlg.StartPosition = FormStartPosition.Manual
            dlg.Size = New Size(1140, 740)
            dlg.MinimumSize = New Size(880, 560)
            dlg.Font = New Font("맑은 고딕", 9.5F)
            dlg.ShowIcon = False
            dlg.ShowInTaskbar = False
            dlg.MinimizeBox = False
            dlg.MaximizeBox = False
            dlg.BackColor = Color.White

            ' ── 아래 버튼바(고정) ──
            Dim botBar As New Panel()
            botBar.Dock = DockStyle.Bottom : botBar.Height = 56 : botBar.BackColor = Color.FromArgb(238, 243, 248)
            ' Apply's Click handler is attached further down, after the plan tables have decided
            ' whether it should be enabled at all.
            Dim btnApply As New Button()
            btnApply.Text = "적용" : btnApply.Size = New Size(110, 36)
            btnApply.FlatStyle = FlatStyle.Flat : btnApply.BackColor = Color.FromArgb(47, 111, 180)
            btnApply.ForeColor = Color.White
            btnApply.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btnApply.TextAlign = ContentAlignment.MiddleCenter : btnApply.Cursor = Cursors.Hand
            btnApply.FlatAppearance.BorderSize = 0
            Dim btnClose As New Button()
            btnClose.Text = "닫기" : btnClose.Size = New Size(96, 36)
            btnClose.FlatStyle = FlatStyle.Flat : btnClose.BackColor = Color.White
            btnClose.ForeColor = Color.FromArgb(90, 90, 90)
            btnClose.Font = New Font("맑은 고딕", 9.5F)
            btnClose.TextAlign = ContentAlignment.MiddleCenter : btnClose.Cursor = Cursors.Hand
            btnClose.FlatAppearance.BorderColor = Color.FromArgb(206, 212, 220)
            ' Each of the three dialog buttons calls StopMultiTurnAiChat first and then sets a
            ' distinct DialogResult. The values are Cancel here, Retry for Tune and OK for Apply,
            ' and the Select Case after ShowDialog switches on them.
            AddHandler btnClose.Click, Sub()
                                           StopMultiTurnAiChat()
                                           dlg.DialogResult = DialogResult.Cancel
                                           dlg.Close()
                                       End Sub
            ' 기본시간표 조정 — 목록 손대지 않고 DialogResult.Retry로 창을 닫는다.
            Dim btnTune As New Button()
            ' Starts hidden. It becomes visible only when some subject's annual current hours
            ' differ from the standard by 30 or more, which is decided after the tables are built.
            btnTune.Text = "🛠 기본시간표 조정" : btnTune.Size = New Size(180, 36)
            btnTune.FlatStyle = FlatStyle.Flat : btnTune.BackColor = Color.FromArgb(214, 90, 40)
            btnTune.ForeColor = Color.White
            btnTune.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            btnTune.TextAlign = ContentAlignment.MiddleCenter : btnTune.Cursor = Cursors.Hand : btnTune.Visible = False
            btnTune.FlatAppearance.BorderSize = 0
            ' Retry from this button leaves AiFitMinPeriods unchanged. That is how the code after
            ' ShowDialog tells it apart from a Retry caused by the minimum-period combo.
            AddHandler btnTune.Click, Sub()
                                          StopMultiTurnAiChat()
                                          dlg.DialogResult = DialogResult.Retry
                                          dlg.Close()
                                      End Sub
            ' Right-aligns Close 16px from the bar's edge and puts Apply 12px to its left. The
            ' Detail button is placed by a second Resize handler added further down.
            AddHandler botBar.Resize, Sub()
                                          btnClose.Location = New Point(botBar.Width - btnClose.Width - 16, 12)
                                          btnApply.Location = New Point(btnClose.Left - btnApply.Width - 12, 12)
                                      End Sub
            botBar.Controls.Add(btnApply) : botBar.Controls.Add(btnClose) : botBar.Controls.Add(btnTune)

            ' ── 요약 문구 ──
            Dim summary As String
            If movePlan.Count = 0 Then
                summary = "이미 기준시수와 일치하거나 조정할 항목이 없습니다."
            Else
                summary = String.Format("{0}칸을 옮깁니다 — 과목별 총 시수는 그대로입니다.", movePlan.Count) & vbCrLf & If(Not AiFitDayLockOn, "요일 시간 고정 끔", String.Format("요일 시간 고정 켬 — {0}", AiFitBaseDayText())) & vbCrLf & "고정시간·행사·비교과·공휴일·방학·전담·특별실 칸은 건드리지 않습니다."
            End If
            Dim skippedCount As Integer = If(skipped IsNot Nothing, skipped.Count, 0)
            If skippedCount > 0 Then
                summary = summary & vbCrLf & vbCrLf & "── 못 맞춘 곳 ──" & vbCrLf & String.Join(vbCrLf, skipped)
            End If

            ' ── 안내 줄 ──
            Dim noticeText As String = If(movePlan.Count <> 0, "", "이미 기준시수와 맞습니다 — 옮길 칸이 없습니다.")
            Dim lblNotice As New Label()
            lblNotice.Dock = DockStyle.Bottom
            lblNotice.Height = If(noticeText <> "", 44, 0)
            lblNotice.Text = noticeText
            lblNotice.Visible = noticeText <> ""
            lblNotice.Font = New Font("맑은 고딕", 9.25F)
            lblNotice.ForeColor = Color.FromArgb(90, 105, 120)
            lblNotice.Padding = New Padding(16, 6, 12, 4)

            ' ── 맨 아래줄: 하루 최소 교시. 값을 바꾸면 계획을 다시 짠다.
            Dim minBottomBar As New Panel()
            minBottomBar.Dock = DockStyle.Bottom : minBottomBar.Height = 36
            minBottomBar.BackColor = Color.FromArgb(247, 250, 252)
            Dim lblMinPer As New Label()
            lblMinPer.Text = "하루 최소 교시" : lblMinPer.AutoSize = True
            lblMinPer.Location = New Point(18, 9) : lblMinPer.Font = New Font("맑은 고딕", 9.5F)
            lblMinPer.ForeColor = Color.FromArgb(60, 75, 90)
            Dim cmbMinPer As New ComboBox()
            cmbMinPer.DropDownStyle = ComboBoxStyle.DropDownList : cmbMinPer.Width = 78
            cmbMinPer.Location = New Point(126, 5) : cmbMinPer.Font = New Font("맑은 고딕", 9.5F)
            ' Offers 2 through 7 periods, so item index i stands for i + 2 periods everywhere
            ' below.
            For mpp As Integer = 2 To 7
                cmbMinPer.Items.Add(mpp & "교시")
            Next
            ' Clamps the stored minimum into the offered range: AiFitMinPeriods 4 selects index 2
            ' ("4교시"), 9 selects index 5 and 1 selects index 0. The index is set before the change
            ' handler is attached, so this does not trigger a rebuild.
            cmbMinPer.SelectedIndex = Math.Max(0, Math.Min(cmbMinPer.Items.Count - 1, AiFitMinPeriods - 2))
            Dim lblMinPerNote As New Label()
            lblMinPerNote.AutoSize = True : lblMinPerNote.Location = New Point(214, 9)
            lblMinPerNote.Font = New Font("맑은 고딕", 9F)
            lblMinPerNote.ForeColor = Color.FromArgb(120, 132, 145)
            lblMinPerNote.Text = "이보다 짧아지는 날은 만들지 않습니다(그럴 바엔 그날을 통째로 비우고 위 주로 올립니다). 바꾸면 계획을 다시 짭니다."
            ' A real change stores the new minimum and copies the stored value into
            ' AiFitConsolidateWeek, read back after SetAiFitMinPeriods has run. It then closes
            ' with Retry, so the code after ShowDialog sees a changed minimum and sets
            ' _aiFitWantRebuild.
            AddHandler cmbMinPer.SelectedIndexChanged, Sub()
                                                           Dim np As Integer = 2 + cmbMinPer.SelectedIndex
                                                           ' Picking the value already stored does nothing. So
                                                           ' does any change arriving after a button has
                                                           ' already set a dialog result, which keeps a closing
                                                           ' dialog from being retargeted.
                                                           If np = AiFitMinPeriods OrElse dlg.DialogResult <> DialogResult.None Then Exit Sub
                                                           SetAiFitMinPeriods(np)
                                                           AiFitConsolidateWeek = AiFitMinPeriods
                                                           dlg.DialogResult = DialogResult.Retry
                                                           dlg.Close()
                                                       End Sub
            minBottomBar.Controls.Add(lblMinPer)
            minBottomBar.Controls.Add(cmbMinPer)
            minBottomBar.Controls.Add(lblMinPerNote)

            ' ── 계획 목록(한 곳에 보여줌) ──
            Dim fsH As Single = 10.5F

            Dim lvPlan As New ListView()
            lvPlan.Dock = DockStyle.Fill : lvPlan.View = View.Details : lvPlan.FullRowSelect = True
            lvPlan.HeaderStyle = ColumnHeaderStyle.Nonclickable : lvPlan.Font = New Font("맑은 고딕", fsH)
            lvPlan.BorderStyle = System.Windows.Forms.BorderStyle.None : lvPlan.MultiSelect = False

            ' The tables below do not reuse the planner's outputs. They recount from the active
            ' sheet: standards per semester from AiFitSemKijunShort, and current counts from
            ' AiFitCalcSemAssigned up to lastRow, given the validSubjects set.
            Dim actSheet As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
            Dim lastRow As Integer = AiFitLastDataRow(actSheet)
            Dim validSet As New HashSet(Of String)(validSubjects)
            Dim fullSj1 As Dictionary(Of String, Integer) = AiFitSemKijunShort(1)
            Dim fullSj2 As Dictionary(Of String, Integer) = AiFitSemKijunShort(2)
            Dim curCnt1 As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(actSheet, 1, lastRow, validSet)
            Dim curCnt2 As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(actSheet, 2, lastRow, validSet)
            ' richTail switches 바, 슬 and 즐 to group handling, where only the group's net
            ' difference counts as unmet, not each subject's. It holds only when thak is at most 2
            ' and AppSettings.gBaSeulJeulSplit is off.
            Dim richTail As Boolean = (thak <= 2) AndAlso Not AppSettings.gBaSeulJeulSplit

            ' 학기별 맞춤 후 시수: 기준 과목은 현재 배정값에서 시작하고, 현재에만 있는 과목도 더한다.
            Dim sj1 As New Dictionary(Of String, Integer)
            Dim sj2 As New Dictionary(Of String, Integer)
            ' Every standard subject starts at its current count, or at 0 if the sheet does not
            ' have it yet.
            For Each kvp In fullSj1
                sj1(kvp.Key) = If(curCnt1.ContainsKey(kvp.Key), curCnt1(kvp.Key), 0)
            Next
            For Each kvp In fullSj2
                sj2(kvp.Key) = If(curCnt2.ContainsKey(kvp.Key), curCnt2(kvp.Key), 0)
            Next
            ' Subjects that are on the sheet but absent from the standard keep their current
            ' count. Together with the loops above, each semester's dictionary therefore covers
            ' every key of that semester's standard and current counts.
            For Each kvp In curCnt1
                If Not sj1.ContainsKey(kvp.Key) Then sj1(kvp.Key) = kvp.Value
            Next
            For Each kvp In curCnt2
                If Not sj2.ContainsKey(kvp.Key) Then sj2(kvp.Key) = kvp.Value
            Next
            ' 옮길 칸을 학기별 맞춤 후 시수에 반영한다.
            For Each m In movePlan
                ' Each move is counted in the semester of its row: Before loses one hour and After
                ' gains one. For example, a semester-1 move 국 → 수 turns sj1 국 10 and 수 8 into 9
                ' and 9. An empty Before or After is a fill or an erase and changes only one side.
                ' A key from AiFitKey that is not in the dictionary is not counted.
                Dim ms As Dictionary(Of String, Integer) = If(AiFitRowSem(actSheet, m.Row) = 1, sj1, sj2)
                If m.Before <> "" Then
                    Dim mk As String = AiFitKey(m.Before)
                    If ms.ContainsKey(mk) Then ms(mk) -= 1
                End If
                If m.After <> "" Then
                    Dim mk As String = AiFitKey(m.After)
                    If ms.ContainsKey(mk) Then ms(mk) += 1
                End If
            Next

            ' 바슬즐 통합 보정 계획.
            Dim tailMoves As New List(Of Integer())
            Dim tailSkipped As New List(Of String)
            ' tailMoves and tailSkipped are passed in as new lists. tailMoves later decides
            ' whether Apply is enabled and is handed to AiFit적용 together with movePlan.
            BuildBsjTailPlan(richTail, fullSj1, fullSj2, curCnt1, curCnt2, sj1, sj2, tailMoves, tailSkipped)

            ' 과목 정렬 — 정해진 순서에서 이 표에 있는 과목을 먼저, 나머지는 뒤에 붙인다.
            Dim subjOrder As New List(Of String)
            ' A subject earns a column if it appears in either semester's standard or current
            ' counts.
            Dim isAssignedSubj As KeyFunc(Of String, Boolean) = Function(subj As String) fullSj1.ContainsKey(subj) OrElse fullSj2.ContainsKey(subj) OrElse curCnt1.ContainsKey(subj) OrElse curCnt2.ContainsKey(subj)

            ' Fixed display order by short name; any name here that is absent from all four
            ' dictionaries is skipped, not shown as an empty column.
            For Each oj As String In New String() {"국", "수", "도", "사", "과", "체", "음", "미", "실", "영", "바", "슬", "즐", "통", "창", "학", "자", "동", "진", "한", "보", "환", "외", "인", "문", "정", "독"}
                If isAssignedSubj(oj) Then subjOrder.Add(oj)
            Next

            ' Subjects outside the fixed list follow in the order met across the four
            ' dictionaries, with duplicates skipped. This gives every key of sj1 and sj2 exactly
            ' one column.
            For Each s As String In fullSj1.Keys
                If Not subjOrder.Contains(s) Then subjOrder.Add(s)
            Next
            For Each s As String In fullSj2.Keys
                If Not subjOrder.Contains(s) Then subjOrder.Add(s)
            Next
            For Each s As String In curCnt1.Keys
                If Not subjOrder.Contains(s) Then subjOrder.Add(s)
            Next
            For Each s As String In curCnt2.Keys
                If Not subjOrder.Contains(s) Then subjOrder.Add(s)
            Next

            ' Column layout: index 0 is the row label, index i + 1 is subjOrder(i), and the last
            ' is the total. Every SubItems(vi + 1) and SubItems(Count + 1) lookup below relies on
            ' this.
            lvPlan.Columns.Add("구분", 190)
            For Each s As String In subjOrder
                lvPlan.Columns.Add(SubjFull(s), 86, HorizontalAlignment.Right)
            Next
            lvPlan.Columns.Add("총계", 92, HorizontalAlignment.Right)

            Dim bushlCol As Color = Color.FromArgb(200, 60, 40)
            Dim haksuCol As Color = Color.FromArgb(30, 140, 70)
            Dim bandBg As Color = Color.FromArgb(255, 251, 214)
            Dim semAnyDiff As Boolean = False
            Dim semUnmet As New List(Of String)
            Dim bsjAdjusted As Boolean = False
            Dim bigDiffSubjects As New List(Of String)
            ' Indexed by semester number 1 and 2, with element 0 left at zero. Each holds that
            ' semester's net 바·슬·즐 difference after the fit.
            Dim annCnt(2) As Integer
            Dim bsjAnnualDiff As Integer = 0
            Dim bsjSemOnly As Boolean = False
            ' Sums after-fit minus standard over whichever of 바, 슬 and 즐 have columns, per
            ' semester and for the year; a subject missing from sd falls back to its current
            ' count. For example, semester 1 totals 88 against 90 (annCnt(1) = -2) and semester 2
            ' totals 92 against 90 (+2), so bsjAnnualDiff is 0.
            If richTail Then
                For sn As Integer = 1 To 2
                    Dim sj As Dictionary(Of String, Integer) = If(sn = 1, fullSj1, fullSj2)
                    Dim sk As Dictionary(Of String, Integer) = If(sn = 1, curCnt1, curCnt2)
                    Dim sd As Dictionary(Of String, Integer) = If(sn = 1, sj1, sj2)
                    Dim shC As Integer = 0
                    For Each sh As String In {"바", "슬", "즐"}
                        If subjOrder.Contains(sh) Then
                            shC += (If(sd.ContainsKey(sh), sd(sh), If(sk.ContainsKey(sh), sk(sh), 0)) - If(sj.ContainsKey(sh), sj(sh), 0))
                        End If
                    Next
                    annCnt(sn) = shC
                    bsjAnnualDiff += shC
                Next
            End If

            ' Builds five rows per semester: standard, current, current minus standard, after fit,
            ' and after fit minus standard, each ending with a total column.
            For sn As Integer = 1 To 2
                Dim sj As Dictionary(Of String, Integer) = If(sn = 1, fullSj1, fullSj2)
                Dim sk As Dictionary(Of String, Integer) = If(sn = 1, curCnt1, curCnt2)
                Dim sd As Dictionary(Of String, Integer) = If(sn = 1, sj1, sj2)
                Dim sc1 As New List(Of String) : sc1.Add(sn & "학기 기준")
                Dim sc2 As New List(Of String) : sc2.Add(sn & "학기 현재")
                Dim sc3 As New List(Of String) : sc3.Add(sn & "학기 차이")
                Dim sc4 As New List(Of String) : sc4.Add(sn & "학기 맞춤 후")
                Dim sc5 As New List(Of String) : sc5.Add(sn & "학기 맞춤후 ±")
                Dim semDiffs As New List(Of Integer)
                Dim adjFrozen As New List(Of Integer)
                Dim totKij As Integer = 0, totCur As Integer = 0, totAdj As Integer = 0
                ' The same group sum as above, recomputed for this semester. It is read only on
                ' the richTail path inside the subject loop.
                Dim bsjDiff As Integer = 0
                Dim bsjOrder As String() = {"바", "슬", "즐"}
                For Each bk As String In bsjOrder
                    If subjOrder.Contains(bk) Then
                        bsjDiff += (If(sd.ContainsKey(bk), sd(bk), If(sk.ContainsKey(bk), sk(bk), 0)) - If(sj.ContainsKey(bk), sj(bk), 0))
                    End If
                Next
                Dim bsjNoted As Boolean = False
                For Each s As String In subjOrder
                    Dim kij As Integer = If(sj.ContainsKey(s), sj(s), 0)
                    Dim cur As Integer = If(sk.ContainsKey(s), sk(s), 0)
                    ' A subject missing from sd falls back to its current count, meaning the plan
                    ' is treated as leaving it untouched.
                    Dim adj As Integer = If(sd.ContainsKey(s), sd(s), cur)
                    Dim dCur As Integer = cur - kij
                    Dim dAdj As Integer = adj - kij
                    totKij += kij : totCur += cur : totAdj += adj
                    semDiffs.Add(dCur) : adjFrozen.Add(dAdj)
                    ' On the richTail path the group is reported once per semester, at the first
                    ' of 바, 슬 and 즐 in column order. If the year's net is off, it becomes an unmet
                    ' item such as '1학기 바슬즐군(-2)'. If only the semesters differ and the year nets
                    ' to zero, it sets bsjSemOnly instead. Individual differences inside the group
                    ' are never listed.
                    If richTail AndAlso (s = "바" OrElse s = "슬" OrElse s = "즐") Then
                        If dAdj <> 0 Then bsjAdjusted = True
                        If bsjDiff <> 0 AndAlso Not bsjNoted Then
                            bsjNoted = True
                            If bsjAnnualDiff <> 0 Then
                                semAnyDiff = True
                                semUnmet.Add(sn & "학기 바슬즐군(" & If(bsjDiff <= 0, bsjDiff.ToString(), "+" & bsjDiff) & ")")
                            Else
                                bsjSemOnly = True
                            End If
                        End If
                    Else
                        ' Any other subject still off after the fit becomes an unmet item such as
                        ' '2학기 <full name>(+3)'. Negative values carry their own minus sign from
                        ' ToString.
                        If dAdj <> 0 Then
                            semAnyDiff = True
                            semUnmet.Add(sn & "학기 " & SubjFull(s) & "(" & If(dAdj <= 0, dAdj.ToString(), "+" & dAdj) & ")")
                        End If
                    End If
                    sc1.Add(kij.ToString()) : sc2.Add(cur.ToString())
                    ' Zero prints as "0" and positives get an explicit "+": 3 becomes "+3" and -2
                    ' stays "-2".
                    sc3.Add(If(dCur <> 0, If(dCur > 0, "+", "") & dCur.ToString(), "0"))
                    sc4.Add(adj.ToString())
                    sc5.Add(If(dAdj <> 0, If(dAdj > 0, "+", "") & dAdj.ToString(), "0"))
                Next
                ' Row totals are plain differences of the column sums, so an over-assigned subject
                ' can cancel an under-assigned one and show 0 here.
                Dim subSum As Integer = totCur - totKij
                Dim adjSum As Integer = totAdj - totKij
                sc1.Add(totKij.ToString()) : sc2.Add(totCur.ToString()) : sc3.Add(If(subSum <> 0, If(subSum > 0, "+", "") & subSum.ToString(), "0"))
                sc4.Add(totAdj.ToString()) : sc5.Add(If(adjSum <> 0, If(adjSum > 0, "+", "") & adjSum.ToString(), "0"))
                Dim r1 As New ListViewItem(sc1.ToArray()) : r1.BackColor = bandBg
                Dim r2 As New ListViewItem(sc2.ToArray())
                ' UseItemStyleForSubItems must be False for the per-cell ForeColor set below to
                ' take effect; otherwise every cell takes the row's style.
                Dim r3 As New ListViewItem(sc3.ToArray()) : r3.UseItemStyleForSubItems = False : r3.Font = New Font("맑은 고딕", fsH, FontStyle.Bold)
                Dim r4 As New ListViewItem(sc4.ToArray()) : r4.UseItemStyleForSubItems = False : r4.Font = New Font("맑은 고딕", fsH, FontStyle.Bold)
                For vi As Integer = 0 To semDiffs.Count - 1
                    r3.SubItems(vi + 1).ForeColor = AiFitDiffColor(semDiffs(vi))
                    ' After-fit cells are red when they still differ from the standard and green
                    ' when they match, whatever the direction. The ± row below uses AiFitDiffColor
                    ' to show direction.
                    r4.SubItems(vi + 1).ForeColor = If(adjFrozen(vi) <> 0, bushlCol, haksuCol)
                Next
                r3.SubItems(semDiffs.Count + 1).ForeColor = AiFitDiffColor(subSum)
                r4.SubItems(adjFrozen.Count + 1).ForeColor = If(adjSum <> 0, bushlCol, haksuCol)
                ' The label cell is set explicitly because per-cell styling is on for this row.
                r4.SubItems(0).ForeColor = Color.Black
                Dim r5 As New ListViewItem(sc5.ToArray()) : r5.UseItemStyleForSubItems = False : r5.BackColor = Color.FromArgb(244, 248, 252)
                For vi As Integer = 0 To adjFrozen.Count - 1
                    r5.SubItems(vi + 1).ForeColor = If(adjFrozen(vi) <> 0, AiFitDiffColor(adjFrozen(vi)), haksuCol)
                Next
                r5.SubItems(adjFrozen.Count + 1).ForeColor = If(adjSum <> 0, AiFitDiffColor(adjSum), haksuCol)
                r5.SubItems(0).ForeColor = Color.FromArgb(90, 105, 120)
                lvPlan.Items.Add(r1) : lvPlan.Items.Add(r2) : lvPlan.Items.Add(r3) : lvPlan.Items.Add(r4) : lvPlan.Items.Add(r5)
            Next

            ' The annual rows repeat the semester layout with semesters 1 and 2 summed per
            ' subject. A key missing from one semester's dictionary counts as 0 there.
            Dim anCX As New List(Of String) : anCX.Add("1·2학기 합계 기준")
            Dim anCY As New List(Of String) : anCY.Add("1·2학기 합계 현재")
            Dim anCZ As New List(Of String) : anCZ.Add("1·2학기 합계 차이")
            Dim anCA As New List(Of String) : anCA.Add("1·2학기 합계 맞춤 후")
            Dim anCB As New List(Of String) : anCB.Add("1·2학기 합계 맞춤후 ±")
            Dim anDiffs As New List(Of Integer)
            Dim anFrozen As New List(Of Integer)
            Dim anGX As Integer = 0, anGY As Integer = 0, anGZ As Integer = 0
            For Each s As String In subjOrder
                Dim kx As Integer = (If(fullSj1.ContainsKey(s), fullSj1(s), 0)) + (If(fullSj2.ContainsKey(s), fullSj2(s), 0))
                Dim ky As Integer = (If(curCnt1.ContainsKey(s), curCnt1(s), 0)) + (If(curCnt2.ContainsKey(s), curCnt2(s), 0))
                Dim kz As Integer = (If(sj1.ContainsKey(s), sj1(s), 0)) + (If(sj2.ContainsKey(s), sj2(s), 0))
                Dim dY As Integer = ky - kx
                Dim dZ As Integer = kz - kx
                anGX += kx : anGY += ky : anGZ += kz
                anDiffs.Add(dY) : anFrozen.Add(dZ)
                ' A subject whose current annual hours differ from the standard by 30 or more is
                ' listed for the top warning and makes the Tune button visible; for example, 170
                ' against 136 gives +34. This test uses the current count, not the after-fit
                ' count.
                If Math.Abs(dY) >= 30 Then bigDiffSubjects.Add(SubjFull(s) & "(" & If(dY > 0, "+", "") & dY.ToString() & ")")
                anCX.Add(kx.ToString()) : anCY.Add(ky.ToString())
                anCZ.Add(If(dY <> 0, If(dY > 0, "+", "") & dY.ToString(), "0")) : anCA.Add(kz.ToString())
                anCB.Add(If(dZ <> 0, If(dZ > 0, "+", "") & dZ.ToString(), "0"))
            Next
            Dim annSum As Integer = anGY - anGX
            Dim annAdjSum As Integer = anGZ - anGX
            anCX.Add(anGX.ToString()) : anCY.Add(anGY.ToString())
            anCZ.Add(If(annSum <> 0, If(annSum > 0, "+", "") & annSum.ToString(), "0"))
            anCA.Add(anGZ.ToString())
            anCB.Add(If(annAdjSum <> 0, If(annAdjSum > 0, "+", "") & annAdjSum.ToString(), "0"))
            Dim amR1 As New ListViewItem(anCX.ToArray()) : amR1.BackColor = bandBg : amR1.Font = New Font("맑은 고딕", fsH, FontStyle.Bold)
            Dim amR2 As New ListViewItem(anCY.ToArray()) : amR2.Font = New Font("맑은 고딕", fsH, FontStyle.Bold)
            Dim amR3 As New ListViewItem(anCZ.ToArray()) : amR3.UseItemStyleForSubItems = False : amR3.Font = New Font("맑은 고딕", fsH, FontStyle.Bold)
            Dim amR4 As New ListViewItem(anCA.ToArray()) : amR4.UseItemStyleForSubItems = False : amR4.Font = New Font("맑은 고딕", fsH, FontStyle.Bold)
            For ai As Integer = 0 To anDiffs.Count - 1
                amR3.SubItems(ai + 1).ForeColor = AiFitDiffColor(anDiffs(ai))
                amR4.SubItems(ai + 1).ForeColor = If(anFrozen(ai) <> 0, bushlCol, haksuCol)
            Next
            amR3.SubItems(anDiffs.Count + 1).ForeColor = AiFitDiffColor(annSum)
            amR4.SubItems(anFrozen.Count + 1).ForeColor = If(annAdjSum <> 0, bushlCol, haksuCol)
            amR4.SubItems(0).ForeColor = Color.Black
            Dim amR5 As New ListViewItem(anCB.ToArray()) : amR5.UseItemStyleForSubItems = False : amR5.BackColor = Color.FromArgb(238, 244, 250) : amR5.Font = New Font("맑은 고딕", fsH, FontStyle.Bold)
            For ai As Integer = 0 To anFrozen.Count - 1
                amR5.SubItems(ai + 1).ForeColor = If(anFrozen(ai) <> 0, AiFitDiffColor(anFrozen(ai)), haksuCol)
            Next
            amR5.SubItems(anFrozen.Count + 1).ForeColor = If(annAdjSum <> 0, AiFitDiffColor(annAdjSum), haksuCol)
            amR5.SubItems(0).ForeColor = Color.FromArgb(90, 105, 120)
            lvPlan.Items.Add(amR1) : lvPlan.Items.Add(amR2) : lvPlan.Items.Add(amR3) : lvPlan.Items.Add(amR4) : lvPlan.Items.Add(amR5)

            ' Widens columns, never narrows them, to the widest of the bold header and each cell's
            ' text in its own font, plus 18px padding. A measuring error is swallowed and the
            ' starting widths stay.
            Try
                Dim fh As New Font("맑은 고딕", fsH, FontStyle.Bold)
                For ci As Integer = 0 To lvPlan.Columns.Count - 1
                    Dim sz As Size = TextRenderer.MeasureText(lvPlan.Columns(ci).Text, fh)
                    Dim neededW As Integer = sz.Width
                    For Each itv As ListViewItem In lvPlan.Items
                        If ci >= itv.SubItems.Count Then Continue For
                        Dim fnt As Font = itv.SubItems(ci).Font
                        ' Falls back from the cell font to the row font and then to the list font,
                        ' so measurement uses the font the cell is actually drawn in.
                        If fnt Is Nothing Then fnt = itv.Font
                        If fnt Is Nothing Then fnt = lvPlan.Font
                        Dim sz2 As Size = TextRenderer.MeasureText(itv.SubItems(ci).Text, fnt)
                        If sz2.Width > neededW Then neededW = sz2.Width
                    Next
                    neededW += 18
                    If lvPlan.Columns(ci).Width < neededW Then lvPlan.Columns(ci).Width = neededW
                Next
            Catch
            End Try
            ' Lists movePlan in its own order, one row per cell change, with the move's week, day,
            ' period and reason.
            Dim lvTail As New ListView()
            lvTail.Dock = DockStyle.Fill : lvTail.View = View.Details : lvTail.FullRowSelect = True
            lvTail.HeaderStyle = ColumnHeaderStyle.Nonclickable : lvTail.Font = New Font("맑은 고딕", 10F)
            lvTail.BorderStyle = System.Windows.Forms.BorderStyle.None : lvTail.MultiSelect = False
            lvTail.Columns.Add("주", 68) : lvTail.Columns.Add("요일", 68) : lvTail.Columns.Add("교시", 68) : lvTail.Columns.Add("변경 내용", 220) : lvTail.Columns.Add("왜", 520)
            For Each m As AiFitMove In movePlan
                Dim chg As String
                ' The change text reads 'before → after', with '(빈칸)' for an empty before and
                ' '(지움)' when the cell is cleared. The move's Note, if any, is appended after two
                ' spaces.
                If m.After <> "" Then
                    chg = If(m.Before <> "", m.Before & " → " & m.After, "(빈칸) → " & m.After)
                Else
                    chg = m.Before & " → (지움)"
                End If
                If m.Note <> "" Then chg &= "  " & m.Note
                lvTail.Items.Add(New ListViewItem(New String() {m.Week, m.DayName, m.Period & "교시", chg, m.Why}))
            Next
            ' 섹션 제목(구분 띠)
            Dim lvHead As New Label()
            lvHead.Dock = DockStyle.Top : lvHead.Height = 34 : lvHead.Text = "  변경할 칸 (학기말부터)"
            lvHead.Font = New Font("맑은 고딕", fsH) : lvHead.ForeColor = Color.White
            lvHead.BackColor = Color.FromArgb(47, 111, 180) : lvHead.TextAlign = ContentAlignment.MiddleLeft
            Dim planHead As New Label()
            planHead.Dock = DockStyle.Top : planHead.Height = 34 : planHead.Text = "  과목별 시수 (기준 · 현재 · 맞춤 후)"
            planHead.Font = New Font("맑은 고딕", fsH) : planHead.ForeColor = Color.White
            planHead.BackColor = Color.FromArgb(47, 111, 180) : planHead.TextAlign = ContentAlignment.MiddleLeft

            ' ── 요약·안내 바 ──
            If movePlan.Count = 0 AndAlso tailMoves.Count = 0 Then btnApply.Enabled = False
            AddHandler btnApply.Click, Sub()
                                           StopMultiTurnAiChat()
                                           dlg.DialogResult = DialogResult.OK
                                           dlg.Close()
                                       End Sub
            ' 상단 경고 줄: 기준과 크게 어긋난 과목, 아직 안 맞은 과목, 또는 맞춤 완료
            Dim topWarnText As String
            Dim topWarnFg As Color
            Dim topWarnBg As Color
            ' Only one message is shown, in this priority: large annual gaps, then subjects still
            ' off after the fit, then a 바·슬·즐 semester-only split, then full success.
            If bigDiffSubjects.Count > 0 Then
                topWarnText = "  ⚠  " & String.Join(", ", bigDiffSubjects) & " — 기준과 " & 30 & "시간 이상 차이. 아래 [🛠 기본시간표 조정]을 눌러 주당 배당을 고치세요."
                topWarnFg = Color.FromArgb(170, 40, 30)
                topWarnBg = Color.FromArgb(253, 236, 232)
            ElseIf semAnyDiff Then
                topWarnText = "  ⚠  아직 안 맞은 과목: " & String.Join(", ", semUnmet)
                topWarnFg = Color.FromArgb(170, 40, 30)
                topWarnBg = Color.FromArgb(253, 236, 232)
            ElseIf bsjSemOnly Then
                ' bsjSemOnly is set only when the annual net is zero. So annCnt(2) equals
                ' -annCnt(1), and |annCnt(1)| is the shift in either semester.
                topWarnText = "  ✓  시수 맞춤 완료  —  통합(바·슬·즐)은 연간 정확, 학기 배분 ±" & Math.Abs(annCnt(1)) & "는 담임재량이라 정상"
                topWarnFg = Color.FromArgb(20, 120, 70)
                topWarnBg = Color.FromArgb(225, 245, 233)
            Else
                topWarnText = "  ✓  1학기 0 · 2학기 0 · 1·2학기 합계 0  —  전 과목 기준시수 맞춤 완료"
                topWarnFg = Color.FromArgb(20, 120, 70)
                topWarnBg = Color.FromArgb(225, 245, 233)
            End If
            Dim lblTopWarn As New Label()
            lblTopWarn.Dock = DockStyle.Top : lblTopWarn.Height = 36 : lblTopWarn.Text = topWarnText
            lblTopWarn.Font = New Font("맑은 고딕", 11F, FontStyle.Bold)
            lblTopWarn.ForeColor = topWarnFg : lblTopWarn.BackColor = topWarnBg : lblTopWarn.TextAlign = ContentAlignment.MiddleLeft
            ' 통합 바슬즐의 맞춤 후 차이가 있는 경우: 안내 줄에 설명을 붙인다.
            Dim tailNote As String = ""
            ' bsjAdjusted is set only on the richTail path, so this note never appears otherwise.
            ' The text depends on the case: tail moves exist and will be applied, or the split is
            ' semester-only and acceptable, or the group is off for the year by bsjAnnualDiff.
            If bsjAdjusted Then
                If tailMoves.Count > 0 Then
                    tailNote = "바·슬·즐 ±는 [적용] 때 심화보충 차시를 늘리고 줄여 함께 맞춥니다."
                ElseIf bsjSemOnly Then
                    tailNote = "바·슬·즐은 연간 합이 맞습니다 — 학기 배분만 ±" & Math.Abs(annCnt(1)) & "(담임재량 심화보충 범위)이라 그대로 두어도 됩니다."
                Else
                    tailNote = "바·슬·즐 통합 시수가 연간 " & If(bsjAnnualDiff <= 0, bsjAnnualDiff.ToString(), "+" & bsjAnnualDiff) & " 어긋납니다 — 교육과정편집에서 통합 진도 차시를 조정하세요."
                End If
                ' Reveals the notice line if it was hidden; otherwise joins the note to the text
                ' already there.
                If lblNotice.Text = "" Then
                    lblNotice.Text = tailNote : lblNotice.Height = 44 : lblNotice.Visible = True
                Else
                    lblNotice.Text &= "   ·   " & tailNote
                End If
            End If
            ' "기본시간표 조정" 버튼 — 기준과 크게 어긋난 과목이 있을 때만 보인다.
            btnTune.Visible = bigDiffSubjects.Count > 0
            If btnTune.Visible Then
                btnTune.Location = New Point(20, 10)
                btnTune.BringToFront()
            End If
            ' Overrides the heading set earlier so the change list is marked as reference only.
            lvHead.Text = "  변경할 칸 (학기말부터 · 참고용)"
            Dim changeHost As New Panel()
            changeHost.Dock = DockStyle.Bottom
            changeHost.Height = 122
            changeHost.Controls.Add(lvTail)
            changeHost.Controls.Add(lvHead)
            ' lvPlan is added first. Docking is laid out from the last-added control backward, so
            ' the bottom bars and the top labels claim their edges before the Fill list takes what
            ' is left.
            dlg.Controls.Add(lvPlan)     ' Fill
            dlg.Controls.Add(planHead)
            dlg.Controls.Add(lblTopWarn)
            dlg.Controls.Add(changeHost)
            dlg.Controls.Add(lblNotice)
            dlg.Controls.Add(minBottomBar)
            dlg.Controls.Add(botBar)

            ' ══ 학기별 블록 표 ══════════════════════════════════════════════
            Dim spread1 As New FarPoint.Win.Spread.FpSpread()
            spread1.Dock = DockStyle.Top : spread1.Height = 216 : spread1.TabStop = False
            Dim sheet1 As New FarPoint.Win.Spread.SheetView()
            spread1.Sheets.Add(sheet1)
            spread1.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            spread1.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            ' Any failure while filling this grid is swallowed, leaving a partly filled or empty
            ' grid in the window rather than aborting the dialog.
            Try
                Dim lackColor As Color = Color.FromArgb(198, 40, 40)
                Dim overColor As Color = Color.FromArgb(21, 101, 192)
                Dim evenColor As Color = Color.FromArgb(21, 115, 71)
                sheet1.ColumnCount = subjOrder.Count + 1
                sheet1.RowCount = 6
                sheet1.ColumnHeader.RowCount = 1
                sheet1.RowHeader.ColumnCount = 1
                sheet1.RowHeader.Columns(0).Width = 110
                ' 열 머리말을 전(全)과목명으로.
                For i As Integer = 0 To subjOrder.Count - 1
                    sheet1.ColumnHeader.Cells(0, i).Text = SubjFull(subjOrder(i))
                    sheet1.Columns(i).Width = 72
                Next
                sheet1.ColumnHeader.Cells(0, subjOrder.Count).Text = "합계"
                sheet1.Columns(subjOrder.Count).Width = 80
                For i As Integer = 0 To sheet1.ColumnCount - 1
                    sheet1.ColumnHeader.Cells(0, i).BackColor = Color.FromArgb(47, 111, 180)
                    sheet1.ColumnHeader.Cells(0, i).ForeColor = Color.White
                    sheet1.ColumnHeader.Cells(0, i).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    sheet1.ColumnHeader.Cells(0, i).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                Next
                ' 행 머리말을 좁은 열로 분리 — 각 행은 한 줄
                Dim rLbls As String() = {"1학기 맞춤 후", "1학기 기준", "차이", "2학기 맞춤 후", "2학기 기준", "차이"}
                For r As Integer = 0 To 5
                    sheet1.RowHeader.Cells(r, 0).Text = rLbls(r)
                    sheet1.RowHeader.Cells(r, 0).BackColor = Color.FromArgb(240, 245, 252)
                    sheet1.RowHeader.Cells(r, 0).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    sheet1.RowHeader.Cells(r, 0).ForeColor = Color.FromArgb(44, 62, 80)
                    sheet1.RowHeader.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    sheet1.Rows(r).Height = 30
                    For ci As Integer = 0 To sheet1.ColumnCount - 1
                        sheet1.Cells(r, ci).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        sheet1.Cells(r, ci).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                        sheet1.Cells(r, ci).Font = New Font("맑은 고딕", 10.0F)
                        sheet1.Cells(r, ci).Locked = True
                    Next
                Next
                ' 차이 칸: 부호 붙은 값과 색
                Dim fillCell As CellDefaultSetter(Of Integer, Integer, Integer) = Sub(row As Integer, col As Integer, dif As Integer)
                                                                                        sheet1.Cells(row, col).Text = If(dif > 0, "+" & dif, dif.ToString())
                                                                                        sheet1.Cells(row, col).ForeColor = If(dif > 0, overColor, If(dif < 0, lackColor, evenColor))
                                                                                    End Sub
                ' Only indices 0, 1, 3 and 4 collect sums; the two difference rows of the total
                ' column are derived from them.
                Dim semTotals(5) As Integer
                For si As Integer = 0 To subjOrder.Count - 1
                    Dim s As String = subjOrder(si)
                    Dim rowA As Integer = If(sj1.ContainsKey(s), sj1(s), 0)          ' 1학기 맞춤 후
                    Dim rowB As Integer = If(fullSj1.ContainsKey(s), fullSj1(s), 0)  ' 1학기 기준
                    Dim rowC As Integer = If(sj2.ContainsKey(s), sj2(s), 0)          ' 2학기 맞춤 후
                    Dim rowD As Integer = If(fullSj2.ContainsKey(s), fullSj2(s), 0)  ' 2학기 기준
                    sheet1.Cells(0, si).Text = rowA.ToString()
                    sheet1.Cells(1, si).Text = rowB.ToString()
                    fillCell(2, si, rowA - rowB)
                    sheet1.Cells(3, si).Text = rowC.ToString()
                    sheet1.Cells(4, si).Text = rowD.ToString()
                    fillCell(5, si, rowC - rowD)
                    semTotals(0) += rowA : semTotals(1) += rowB : semTotals(3) += rowC : semTotals(4) += rowD
                Next
                ' 총계 열
                Dim totI As Integer = subjOrder.Count
                sheet1.Cells(0, totI).Text = semTotals(0).ToString()
                sheet1.Cells(1, totI).Text = semTotals(1).ToString()
                fillCell(2, totI, semTotals(0) - semTotals(1))
                sheet1.Cells(3, totI).Text = semTotals(3).ToString()
                sheet1.Cells(4, totI).Text = semTotals(4).ToString()
                fillCell(5, totI, semTotals(3) - semTotals(4))
                For r As Integer = 0 To 5
                    sheet1.Cells(r, totI).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Next
            Catch
            End Try
            dlg.Controls.Add(spread1)
            ' Moves spread1 to just behind planHead in the z-order. Because docking works from the
            ' back of the z-order forward, this places the grid between the warning line and the
            ' list heading.
            dlg.Controls.SetChildIndex(spread1, dlg.Controls.GetChildIndex(planHead) + 1)

            ' ── 1·2학기 합계 블록 표 ──────────────────────────────────────
            Dim spread2 As New FarPoint.Win.Spread.FpSpread()
            ' Hidden at first; only the Detail button toggles it.
            spread2.Dock = DockStyle.Top : spread2.Height = 126 : spread2.TabStop = False : spread2.Visible = False
            Dim sheet2 As New FarPoint.Win.Spread.SheetView()
            spread2.Sheets.Add(sheet2)
            spread2.HorizontalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.AsNeeded
            spread2.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
            Try
                Dim lackColor As Color = Color.FromArgb(198, 40, 40)
                Dim overColor As Color = Color.FromArgb(21, 101, 192)
                Dim evenColor As Color = Color.FromArgb(21, 115, 71)
                sheet2.ColumnCount = subjOrder.Count + 1
                sheet2.RowCount = 3
                sheet2.ColumnHeader.RowCount = 1
                sheet2.RowHeader.ColumnCount = 1
                sheet2.RowHeader.Columns(0).Width = 110
                For i As Integer = 0 To subjOrder.Count - 1
                    sheet2.ColumnHeader.Cells(0, i).Text = SubjFull(subjOrder(i))
                    sheet2.Columns(i).Width = 72
                Next
                sheet2.ColumnHeader.Cells(0, subjOrder.Count).Text = "합계"
                sheet2.Columns(subjOrder.Count).Width = 80
                For i As Integer = 0 To sheet2.ColumnCount - 1
                    sheet2.ColumnHeader.Cells(0, i).BackColor = Color.FromArgb(47, 111, 180)
                    sheet2.ColumnHeader.Cells(0, i).ForeColor = Color.White
                    sheet2.ColumnHeader.Cells(0, i).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    sheet2.ColumnHeader.Cells(0, i).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                Next
                Dim rLbls As String() = {"1·2학기 맞춤 후", "1·2학기 기준", "차이"}
                For r As Integer = 0 To 2
                    sheet2.RowHeader.Cells(r, 0).Text = rLbls(r)
                    sheet2.RowHeader.Cells(r, 0).BackColor = Color.FromArgb(240, 245, 252)
                    sheet2.RowHeader.Cells(r, 0).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                    sheet2.RowHeader.Cells(r, 0).ForeColor = Color.FromArgb(44, 62, 80)
                    sheet2.RowHeader.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    sheet2.Rows(r).Height = 30
                    For ci As Integer = 0 To sheet2.ColumnCount - 1
                        sheet2.Cells(r, ci).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        sheet2.Cells(r, ci).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                        sheet2.Cells(r, ci).Font = New Font("맑은 고딕", 10.0F)
                        sheet2.Cells(r, ci).Locked = True
                    Next
                Next
                ' 차이 줄: 부호 붙은 값과 색
                Dim fillCell1 As ColumnDefaultSetter(Of Integer, Integer) = Sub(col1 As Integer, dif1 As Integer)
                                                                               sheet2.Cells(2, col1).Text = If(dif1 > 0, "+" & dif1, dif1.ToString())
                                                                               sheet2.Cells(2, col1).ForeColor = If(dif1 > 0, overColor, If(dif1 < 0, lackColor, evenColor))
                                                                           End Sub
                Dim totAfter As Integer = 0
                Dim totBase As Integer = 0
                For ci As Integer = 0 To subjOrder.Count - 1
                    Dim s1 As String = subjOrder(ci)
                    ' Annual after-fit and standard values are the two semesters summed, with a
                    ' missing key counting as 0.
                    Dim sumAfter As Integer = If(sj1.ContainsKey(s1), sj1(s1), 0) + If(sj2.ContainsKey(s1), sj2(s1), 0)
                    Dim sumBase As Integer = If(fullSj1.ContainsKey(s1), fullSj1(s1), 0) + If(fullSj2.ContainsKey(s1), fullSj2(s1), 0)
                    sheet2.Cells(0, ci).Text = sumAfter.ToString()
                    sheet2.Cells(1, ci).Text = sumBase.ToString()
                    fillCell1(ci, sumAfter - sumBase)
                    totAfter += sumAfter
                    totBase += sumBase
                Next
                sheet2.Cells(0, subjOrder.Count).Text = totAfter.ToString()
                sheet2.Cells(1, subjOrder.Count).Text = totBase.ToString()
                fillCell1(subjOrder.Count, totAfter - totBase)
                For r2 As Integer = 0 To 2
                    sheet2.Cells(r2, subjOrder.Count).Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                Next
            Catch
            End Try
            dlg.Controls.Add(spread2)
            spread2.BringToFront()

            ' ▾ 접기/펼치기 — 기본은 접힘, 1·2학기 합계 블록만 토글.
            Dim detailShown As Boolean = False
            Dim btnDetail As New Button()
            btnDetail.Text = "자세히 ▾" : btnDetail.Size = New Size(110, 36)
            btnDetail.FlatStyle = FlatStyle.Flat : btnDetail.BackColor = Color.White
            btnDetail.ForeColor = Color.FromArgb(60, 90, 130)
            btnDetail.Font = New Font("맑은 고딕", 9.5F)
            btnDetail.TextAlign = ContentAlignment.MiddleCenter : btnDetail.Cursor = Cursors.Hand
            btnDetail.FlatAppearance.BorderColor = Color.FromArgb(190, 205, 220)
            botBar.Controls.Add(btnDetail)   ' 버튼은 botBar에
            ' Puts Detail 12px right of Tune when Tune is visible, else at x = 20. It is re-run on
            ' bar resize, on Tune's visibility change and once before showing.
            Dim positionDetailButton As VoidAction = Sub() btnDetail.Location = New Point(If(btnTune.Visible, btnTune.Right + 12, 20), 10)
            Dim applyDetailState As VoidAction
            ' applyDetailState is declared before this handler invokes it and assigned just after.
            ' The lambda captures the variable itself, and no click can arrive before ShowDialog,
            ' so it is always set by then.
            AddHandler btnDetail.Click, Sub()
                                            detailShown = Not detailShown
                                            applyDetailState.Invoke()
                                        End Sub
            applyDetailState = Sub()
                                   spread2.Visible = detailShown
                                   btnDetail.Text = If(detailShown, "자세히 ▴", "자세히 ▾")
                               End Sub
            AddHandler botBar.Resize, Sub() positionDetailButton.Invoke()
            AddHandler btnTune.VisibleChanged, Sub() positionDetailButton.Invoke()

            ' ── 창 높이·위치: 화면 작업 영역 안, 아래쪽에 붙인다 ──
            dlg.Height = 740
            ' Width is capped to the working area minus 16. Left prefers the owner's Left + 8
            ' but is kept at least 8px inside both edges, e.g. a 0–1920 area with owner Left 1000
            ' and width 1140 gives 772.
            Dim fitSa As System.Drawing.Rectangle = Screen.FromControl(Me).WorkingArea
            dlg.Width = Math.Min(dlg.Width, fitSa.Width - 16)
            dlg.Left = Math.Max(fitSa.Left + 8, Math.Min(Me.Left + 8, fitSa.Right - dlg.Width - 8))
            ' The window is pinned 8px above the bottom of the working area, with its height fixed
            ' at 740.
            dlg.Top = fitSa.Bottom - dlg.Height - 8
            positionDetailButton.Invoke()

            ' Captured before showing so a Retry can be traced: the combo handler changes
            ' AiFitMinPeriods, and the Tune button does not.
            Dim 최소교시전 As Integer = AiFitMinPeriods
            Select Case dlg.ShowDialog(Me)
                Case DialogResult.OK
                    ' Only OK applies anything, passing both the cell moves and the 바·슬·즐 tail
                    ' moves. Cancel, including closing from the title bar, falls through with no
                    ' change.
                    AiFit적용(movePlan, tailMoves)
                Case DialogResult.Retry
                    ' Retry comes from a new minimum (rebuild) or from [기본시간표 조정].
                    If AiFitMinPeriods <> 최소교시전 Then _aiFitWantRebuild = True Else _aiFitWantBaseFix = True
            End Select

        Finally
            ' Disposes the window and all the controls it owns on every path out of the Try,
            ' including a build failure.
            dlg.Dispose()
        End Try
    End Sub

End Class
End Namespace
