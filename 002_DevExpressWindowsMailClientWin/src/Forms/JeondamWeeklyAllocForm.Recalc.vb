' Recalculates the allocation spreadsheet, whose teacher entries are pairs of rows: a plan row
' followed by its execution row. Recalc first clears plan values outside each teacher's assigned
' grades. It then totals rows and columns, colours execution against plan, fills in the
' assigned-grade text and derives per-grade weekly hours from a 34-week year. It finishes with
' MergeOtherSemester, which reads the same row and column positions from fpHidden's sheet to fill
' the other semester's figures. Run담당학년검증 exercises Recalc on the live sheet and logs the results,
' and the resize handler calls 오른쪽맞춤208 to fit the data columns to the control width.
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Web.UI.WebControls.WebControl


Namespace Forms

    Partial Public Class JeondamWeeklyAllocForm
        Inherits EduXtraForm


        ''' <summary>
        ''' Diagnostic run that edits the live sheet: it writes "9" into cells and calls Recalc, so
        ''' the sheet's values change. All findings collect in one StringBuilder. Because the whole
        ''' check sits in a single Try, an exception part-way through still gets its message
        ''' appended and the partial log written.
        ''' </summary>
        Private Sub Run담당학년검증()
            Dim log As New System.Text.StringBuilder()
            Try
                Dim sheet = fpAlloc.ActiveSheet

                log.AppendLine("=== 208 담당학년 밖 계획값 검증 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")

                ' ① 열자마자: 담당학년 밖(locked) 칸에 값이 남아 있나?
                Dim dirty As Integer = 0
                ' Stepping by 2 from ROW_T_FIRST visits only plan rows; r + 1 is always the
                ' matching execution row. Hidden rows and columns are skipped, matching how Recalc
                ' totals.
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not sheet.GetRowVisible(r) Then Continue For
                    For c = COL_DATA1 To COL_DATA_LAST
                        If Not sheet.GetColumnVisible(c) Then Continue For
                        ' A locked data cell is treated as outside the assigned grades. Val treats
                        ' "." and blank as 0, so only real positive numbers count as leftovers.
                        If Not sheet.Cells(r, c).Locked Then Continue For
                        If Val(sheet.Cells(r, c).Text) > 0 Then dirty += 1
                    Next
                Next
                log.AppendLine("① 열자마자 담당학년 밖에 남은 계획값 : " & dirty & "칸  → " & If(dirty = 0, "[✓] 깨끗", "[✗] 남아 있다"))

                ' ② 담당학년 밖(locked) 첫 칸에 '9' 치고 Recalc → 집계 쪽에서 걷히나?
                Dim planted As Integer = 0
                ' Plants at most one value per visible plan row. Exit For leaves only the column
                ' loop, so the next row is still processed.
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not sheet.GetRowVisible(r) Then Continue For
                    For c = COL_DATA1 To COL_DATA_LAST
                        If Not sheet.GetColumnVisible(c) Then Continue For
                        If sheet.Cells(r, c).Locked Then
                            sheet.Cells(r, c).Text = "9"
                            planted += 1
                            Exit For
                        End If
                    Next
                Next
                log.AppendLine("② 담당학년 밖에 일부러 심은 값 : " & planted & "칸")

                ' Recalc runs with the planted values in place. Its first step is the clearing
                ' routine whose result is being checked.
                Recalc()

                Dim stillLeft As Integer = 0
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not sheet.GetRowVisible(r) Then Continue For
                    For c = COL_DATA1 To COL_DATA_LAST
                        If Not sheet.GetColumnVisible(c) Then Continue For
                        ' Counts locked cells still holding a positive number after Recalc.
                        If sheet.Cells(r, c).Locked AndAlso Val(sheet.Cells(r, c).Text) > 0 Then
                            stillLeft += 1
                        End If
                    Next
                Next
                log.AppendLine("③ 집계 뒤 걷어낸 칸 : " & _마지막지움 & "  · 아직 남은 칸 : " & stillLeft)
                ' PASS needs both at least one planted cell and zero left. With nothing planted
                ' (no locked visible cell), the check reports FAIL rather than a vacuous pass.
                log.AppendLine("   → " & If(planted <= 0 OrElse stillLeft <> 0, "[✗] FAIL",
                                            "[✓] PASS — 심은 값이 모두 걷혔다"))

                ' ④ 그리고 정상 담당학년(크림) 칸의 값은 그대로 살아 있나?
                Dim kept As Integer = 0
                ' Same scan as step ① but over unlocked cells. A zero here can also mean the sheet
                ' had no plan values at all, hence the "[?]" wording.
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not sheet.GetRowVisible(r) Then Continue For
                    For c = COL_DATA1 To COL_DATA_LAST
                        If Not sheet.GetColumnVisible(c) Then Continue For
                        If sheet.Cells(r, c).Locked Then Continue For
                        If Val(sheet.Cells(r, c).Text) > 0 Then kept += 1
                    Next
                Next
                log.AppendLine("④ 담당학년(크림) 칸에 살아 있는 계획값 : " & kept & "칸  → " & If(kept > 0, "[✓] 멀쩡", "[?] 원래 비어 있었는지 확인 필요"))
                ' Reports the size of _숨긴계획, showing at most five Key=Value pairs as a sample.
                log.AppendLine("④-2 화면에서 감춘 계획값 : " & _숨긴계획.Count & "칸 (저장할 때 이 값을 도로 넣는다)")
                If _숨긴계획.Count > 0 Then
                    log.AppendLine("     보기 : " & String.Join(" · ", _숨긴계획.Take(5).Select(Function(x) x.Key & "=" & x.Value)))
                End If

                ' ⑤ 담당학년 밖에 잡힌 [실시] — 진단 원문을 칸별로 펼친다.
                '    갈래가 셋이다: (1)담당학년 등록이 실제와 다르다  (2)교사가 바뀌었는데 옛 사람 배치가
                '    같은 슬롯에 남아 있다(슬롯=자리라서)  (3)시간표에 잘못 깔린 수업.
                '    그래서 숫자만 세지 않고, TB_plan 에 그 슬롯 이름으로 실제로 깔린 수업 학년까지 같이 적는다.
                log.AppendLine()
                log.AppendLine("⑤ 담당학년 밖에 잡힌 [실시] — 어디서 왔는지 가리기")
                Dim outsExec As Integer = 0
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If Not sheet.GetRowVisible(r) Then Continue For
                    ' Slot, name and registered grade text come from fixed columns of the plan
                    ' row. Appending "" keeps Trim from failing on a Nothing cell text.
                    Dim teacher = (sheet.Cells(r, COL_SLOT).Text & "").Trim
                    Dim grp = (sheet.Cells(r, COL_NAME).Text & "").Trim
                    Dim holds = (sheet.Cells(r, COL_GRADE).Text & "").Trim
                    Dim detail As New List(Of String)
                    For c = COL_DATA1 To COL_DATA_LAST
                        If Not sheet.GetColumnVisible(c) Then Continue For
                        ' This section decides "outside" with 담당칸인가 rather than the Locked flag
                        ' used above. It reads execution values, not plan values.
                        If 담당칸인가(sheet, r, c) Then Continue For
                        Dim execText = (sheet.Cells(r + 1, c).Text & "").Trim
                        ' An execution value counts only if it is non-blank, not the "."
                        ' placeholder and numerically positive.
                        If execText <> "" AndAlso execText <> "." AndAlso Val(execText) > 0 Then
                            ' Each entry is labelled by the header texts in rows 0 and 1 of the
                            ' column, for example "3-2:1".
                            detail.Add(sheet.Cells(0, c).Text & "-" & sheet.Cells(1, c).Text & ":" & execText)
                            outsExec += 1
                        End If
                    Next
                    If detail.Count > 0 Then
                        log.AppendLine("   " & teacher & " " & grp & " (등록 담당학년 「" & holds & "」) → 밖에 잡힌 실시 : " & String.Join(" · ", detail))
                    End If
                Next
                If outsExec = 0 Then
                    log.AppendLine("   없음 — 실시가 모두 담당학년 안에 있다")
                Else
                    log.AppendLine("   합 " & outsExec & "칸.")
                    log.AppendLine("   뜻: 전담 연간시간표(TB_plan)에 **그 슬롯 이름으로** 그 학년 수업이 실제로 깔려 있다.")
                    log.AppendLine("   갈래 ①담당학년 등록이 실제와 다름(207에서 학년을 덜 적음)")
                    log.AppendLine("        ②교사가 바뀌었는데 옛 사람 배치가 같은 슬롯에 남음(슬롯=자리, 사람 아님)")
                    log.AppendLine("        ③시간표에 잘못 깔린 수업")
                    log.AppendLine()
                    log.AppendLine("⑥ TB_plan 원문(전담 기본시간표에 실제로 깔린 수업) — 슬롯별")

                    For r = ROW_T_FIRST To ROW_T_LAST Step 2
                        If Not sheet.GetRowVisible(r) Then Continue For
                        Dim teacher = (sheet.Cells(r, COL_SLOT).Text & "").Trim
                        Dim grp = (sheet.Cells(r, COL_NAME).Text & "").Trim
                        Dim holds = (sheet.Cells(r, COL_GRADE).Text & "").Trim
                        ' The server lookup, one call per visible slot, happens only when
                        ' out-of-grade execution was found, so a clean sheet makes no network
                        ' calls.
                        Dim slotRows = EduApiClient.TukPlanLoad(sido, schoolFull, tyear, hakki, teacher)
                        ' A Nothing result is logged per slot and the loop moves on, so one failed
                        ' lookup does not stop the rest.
                        If slotRows Is Nothing Then
                            log.AppendLine("   " & teacher & " " & grp & " : (서버 응답 없음)")
                            Continue For
                        End If
                        Dim byGrade As New Dictionary(Of String, Integer)
                        For Each row In slotRows
                            ' Missing grade, cls or subject keys become empty strings, so
                            ' incomplete rows still group, e.g. under "-  " when all three are
                            ' missing.
                            Dim g As String = If(row.ContainsKey("grade"), row("grade"), "")
                            Dim k As String = If(row.ContainsKey("cls"), row("cls"), "")
                            Dim s As String = If(row.ContainsKey("subject"), row("subject"), "")
                            ' Rows are counted per "grade-cls subject" key; two rows for grade 3,
                            ' class 2 in the same subject give "3-2 subject × 2".
                            Dim key As String = g & "-" & k & " " & s
                            byGrade(key) = If(byGrade.ContainsKey(key), byGrade(key), 0) + 1
                        Next
                        log.AppendLine("   " & teacher & " " & grp & " (담당 「" & holds & "」) · TB_plan " & slotRows.Count & "칸")
                        For Each kv In byGrade.OrderBy(Function(x) x.Key)
                            log.AppendLine("      " & kv.Key & " × " & kv.Value)
                        Next
                    Next
                End If

            Catch ex As Exception
                ' Only the message is kept; the stack trace is not logged.
                log.AppendLine("오류: " & ex.Message)
            End Try

            Try
                ' The log goes to alloccheck.log beside the executable, overwritten each run as
                ' UTF-8. Any write failure is silently ignored.
                Dim path = System.IO.Path.Combine(Application.StartupPath, "alloccheck.log")
                System.IO.File.WriteAllText(path, log.ToString(), System.Text.Encoding.UTF8)
            Catch
            End Try


        End Sub

        ''' <summary>
        ''' Order matters: out-of-grade plan values are cleared before any summing, and the
        ''' per-grade final row written at the end is read by MergeOtherSemester, which is called
        ''' last.
        ''' </summary>
        Private Sub Recalc()
            ' 담당학년 밖 계획값 제거
            담당학년밖계획지우기()
            Dim sheet = fpAlloc.ActiveSheet

            ' 1) 강사별 계획 합산
            For r = ROW_T_FIRST To ROW_T_LAST Step 2
                ' Hidden teacher rows get no totals, colours or grade text and are left as they
                ' are.
                If Not sheet.GetRowVisible(r) Then Continue For
                Dim sum As Integer = 0
                For c = COL_DATA1 To COL_DATA_LAST
                    If Not sheet.GetColumnVisible(c) Then Continue For
                    ' Val of "." or a blank cell is 0, which is why the placeholder does not
                    ' disturb any sum.
                    Dim planV As Integer = Val(sheet.Cells(r, c).Text)    ' 계획
                    Dim exeV As Integer = Val(sheet.Cells(r + 1, c).Text) ' 실행
                    ' Only cells with a plan value get an execution colour. Execution above plan
                    ' shows red, equal shows green, below shows royal blue; plan 2 with execution
                    ' 3 is red.
                    If planV > 0 Then
                        ' 계획 대비 실행 색: 실행이 많으면 빨강, 같으면 초록, 적으면 파랑
                        sheet.Cells(r + 1, c).ForeColor =
        If(planV < exeV, Color.Red, If(planV = exeV, Color.Green, Color.RoyalBlue))
                        sum += planV                    ' 행합은 계획 기준
                    Else
                        ' Empty or zero plan cells are overwritten with "." even if they held a
                        ' negative number.
                        sheet.Cells(r, c).Text = "."
                    End If
                Next
                ' The row total always shows a number, "0" included. The execution total below is
                ' left blank when zero.
                sheet.Cells(r, COL_SUM).Text = sum.ToString()
                ' 실행합 (이 강사의 실제 시수)
                Dim realSum As Integer = 0
                For c = COL_DATA1 To COL_DATA_LAST
                    If sheet.GetColumnVisible(c) Then realSum += CInt(Val(sheet.Cells(r + 1, c).Text))
                Next
                sheet.Cells(r + 1, COL_SUM).Text = If(realSum > 0, realSum.ToString(), "")
                ' 담당학년 자동채움
                Try
                    ' SortedSet removes duplicates and orders the grades, so plan values in grades
                    ' 3, 1 and 3 give "1, 3학년".
                    Dim gs As New SortedSet(Of Integer)
                    For c = COL_DATA1 To COL_DATA_LAST
                        If Not sheet.GetColumnVisible(c) Then Continue For
                        If Val(sheet.Cells(r, c).Text) <= 0 Then Continue For
                        ' Data columns are grouped 15 per grade from COL_DATA1: offset 0–14 is
                        ' grade 1 and offset 32 is 32 \ 15 + 1 = grade 3. Offsets beyond six
                        ' groups are ignored.
                        Dim gnum As Integer = (c - COL_DATA1) \ 15 + 1
                        If gnum >= 1 AndAlso gnum <= 6 Then gs.Add(gnum)
                    Next
                    ' When a row has no plan value, the existing grade text is kept rather than
                    ' cleared.
                    If gs.Count > 0 Then
                        Dim newText As String = String.Join(", ", gs) & "학년"
                        ' The cell is written only when the text actually differs.
                        If (sheet.Cells(r, COL_GRADE).Text & "") <> newText Then sheet.Cells(r, COL_GRADE).Text = newText
                    End If
                Catch
                End Try
            Next

            ' 2) 계획 / 실행 행 합계
            For c = COL_DATA1 To COL_DATA_LAST
                ' Column totals use only visible plan/execution row pairs. The execution total
                ' stays blank when zero, and its colour comes from 계획대비색 comparing it with the
                ' plan total.
                If Not sheet.GetColumnVisible(c) Then Continue For
                Dim totalPlan As Integer = 0, totalExe As Integer = 0
                For r = ROW_T_FIRST To ROW_T_LAST Step 2
                    If sheet.GetRowVisible(r) Then
                        totalPlan += CInt(Val(sheet.Cells(r, c).Text))     ' 계획
                        totalExe += CInt(Val(sheet.Cells(r + 1, c).Text))  ' 실행
                    End If
                Next
                sheet.Cells(ROW_SUM_PLAN, c).Text = totalPlan.ToString()
                sheet.Cells(ROW_SUM_REAL, c).Text = If(totalExe > 0, totalExe.ToString(), "")
                ' 실행합(44행) 색은 계획합과 비교
                sheet.Cells(ROW_SUM_REAL, c).ForeColor = 계획대비색(totalPlan, totalExe)
            Next

            ' 2-b) 강사 셀(계획행·실행행)도 계획 대비 색
            For r = ROW_T_FIRST To ROW_T_LAST Step 2
                ' Colouring runs after the column totals, per visible teacher pair. The five
                ' non-curricular pairs come from the 비교과계획행 and 비교과실시행 lookups.
                If sheet.GetRowVisible(r) Then 실시색입히기(sheet, r, r + 1)
            Next

            ' 2-c) 비교과 행에도 같은 색
            For i = 0 To 4
                실시색입히기(sheet, 비교과계획행(i), 비교과실시행(i))
            Next

            ' 3) 각 행 가로줄 합
            Dim targetRows As New List(Of Integer)
            ' Unlike the teacher loop, this takes every row in the non-curricular range, plan and
            ' execution alike. The two lecturer rows are added only when _강사들208 has entries.
            For r = ROW_BG_FIRST To ROW_BG_LAST : targetRows.Add(r) : Next
            If _강사들208.Count > 0 Then targetRows.Add(ROW_GANGSA_P) : targetRows.Add(ROW_GANGSA_R)
            For Each r In targetRows
                Dim rowSum As Integer = 0
                For c = COL_DATA1 To COL_DATA_LAST
                    If Not sheet.GetColumnVisible(c) Then Continue For
                    ' Zero and blank cells become "." here too; only positive values add to the
                    ' row total.
                    If Val(sheet.Cells(r, c).Text) > 0 Then
                        rowSum += CInt(Val(sheet.Cells(r, c).Text))
                    Else
                        sheet.Cells(r, c).Text = "."
                    End If
                Next
                ' 합계 열에 총합 표시
                sheet.Cells(r, COL_SUM).Text = rowSum & "시간"
                ' The existing span is removed before the two neighbouring cells are cleared and
                ' COL_SUM is re-spanned over four columns. Repeated recalculations therefore
                ' rebuild the same layout, and any span error is ignored.
                Try
                    sheet.RemoveSpanCell(r, COL_SUM)
                    sheet.Cells(r, COL_SUM_OTHER).Text = ""
                    sheet.Cells(r, COL_AVG).Text = ""
                    sheet.AddSpanCell(r, COL_SUM, 1, 4)
                Catch
                End Try
            Next

            ' 열합 — 비교과 계획행 + 강사 계획행
            For c = COL_DATA1 To COL_DATA_LAST
                ' The per-column non-curricular total adds the five non-curricular plan rows and,
                ' when lecturers exist, the lecturer plan row. Execution rows are left out.
                If Not sheet.GetColumnVisible(c) Then Continue For
                Dim colSum As Integer = 0
                For si = 0 To 4
                    colSum += CInt(Val(sheet.Cells(비교과계획행(si), c).Text))
                Next
                If _강사들208.Count > 0 Then colSum += CInt(Val(sheet.Cells(ROW_GANGSA_P, c).Text))
                sheet.Cells(ROW_BG_SUM, c).Text = colSum.ToString()
            Next

            ' 비교과 합계 행: 행합 = 비교과 계획합 + 강사 계획합
            Try
                ' Step 2 reads every other row's total from ROW_BG_FIRST. The "시간" and "(연간)"
                ' suffixes are stripped before Val, so "12시간" contributes 12.
                Dim g As Integer = 0
                For r As Integer = ROW_BG_FIRST To ROW_BG_LAST Step 2
                    Dim s As String = (sheet.Cells(r, COL_SUM).Text & "").Replace("시간", "").Replace("(연간)", "")
                    g += CInt(Val(s))
                Next
                If _강사들208.Count > 0 Then
                    g += CInt(Val((sheet.Cells(ROW_GANGSA_P, COL_SUM).Text & "").Replace("시간", "").Replace("(연간)", "")))
                End If
                ' Same span rebuild as the per-row totals, with a zero grand total shown as blank.
                sheet.RemoveSpanCell(ROW_BG_SUM, COL_SUM)
                sheet.Cells(ROW_BG_SUM, COL_SUM_OTHER).Text = ""
                sheet.Cells(ROW_BG_SUM, COL_AVG).Text = ""
                sheet.Cells(ROW_BG_SUM, COL_SUM).Text = If(g > 0, g & "시간", "")
                sheet.AddSpanCell(ROW_BG_SUM, COL_SUM, 1, 4)
            Catch
            End Try

            ' 학년별: 보이는 칸 기준 — 52행=계획합 ÷ 칸 수, 53행(1차 시수)=주당 표준 − 52행
            For gi = 0 To 5
                ' Each grade covers 15 columns from gradeStartCol. cnt counts only the visible
                ' ones, so hidden columns lower the divisor as well as the sums.
                Dim start = gradeStartCol(gi)
                Dim cnt As Integer = 0

                Dim colSum As Integer = 0
                Dim bgSum = 0
                For j = 0 To 14
                    If sheet.GetColumnVisible(start + j) Then
                        colSum += CInt(Val(sheet.Cells(ROW_SUM_PLAN, start + j).Text))
                        bgSum += CInt(Val(sheet.Cells(ROW_BG_SUM, start + j).Text))
                        cnt += 1
                    End If
                Next
                ' 51행: 주당 표준 시수 = 연간 ÷ 34
                Dim stdWeek As Double = yearStdHours(gi) / 34.0
                ' The weekly standard is the grade's annual standard over 34 weeks: 986 annual
                ' hours gives 29.00.
                sheet.Cells(ROW_WEEK_STD, start).Text = Format(stdWeek, "0.00")

                ' If no column is visible or nothing is planned, the teacher share is "0" and the
                ' first-pass figure equals the standard, avoiding division by zero.
                If cnt = 0 OrElse colSum = 0 Then
                    sheet.Cells(ROW_WEEK_JD, start).Text = "0"
                    sheet.Cells(ROW_WEEK_1CHA, start).Text = Format(stdWeek, "0.00")
                Else
                    ' Average planned hours per visible column, e.g. colSum 60 over cnt 15 gives
                    ' 4.00, leaving 29.00 − 4.00 = 25.00.
                    sheet.Cells(ROW_WEEK_JD, start).Text = Format(colSum / cnt, "0.00")
                    sheet.Cells(ROW_WEEK_1CHA, start).Text = Format(stdWeek - (colSum / cnt), "0.00")
                End If

                If cnt = 0 OrElse bgSum = 0 Then
                    sheet.Cells(ROW_BG_WEEK, start).Text = "0"
                Else
                    ' The non-curricular average per column is also divided by 34 and shown to
                    ' three decimals: bgSum 510 over 15 columns is 34, which becomes 1.000.
                    sheet.Cells(ROW_BG_WEEK, start).Text = Format((bgSum / cnt) / 34.0, "0.000")
                End If
                ' The final figure re-parses the two rounded texts rather than the raw doubles, so
                ' it carries their rounding: 25.00 − 1.000 = 24.00.
                sheet.Cells(ROW_FINAL_S1, start).Text = Format(Val(sheet.Cells(ROW_WEEK_1CHA, start).Text) - Val(sheet.Cells(ROW_BG_WEEK, start).Text), "0.00")
            Next

            ' (열합 반영 후) 다른 학기 합치기 → 최종 주당 실 수업시수 계산
            Try : MergeOtherSemester() : Catch : End Try
        End Sub

        ''' <summary>
        ''' Fits the visible data columns into the space left after the fixed left columns, the
        ''' right total columns, a description column and a fixed 26-pixel allowance.
        ''' </summary>
        Private Sub 오른쪽맞춤208()
            Try
                Dim s = fpAlloc.ActiveSheet
                ' Widths below 600, a missing sheet or no visible data columns leave the layout
                ' untouched.
                If s Is Nothing OrElse fpAlloc.ClientSize.Width < 600 Then Exit Sub

                Dim leftw As Integer = 0
                For Each c In {COL_SLOT, COL_NAME, COL_SUBJ, COL_GRADE, COL_ROOM, COL_GUBUN}
                    If s.GetColumnVisible(c) Then leftw += CInt(s.Columns(c).Width)
                Next

                Dim datacols As Integer = 0
                For c = COL_DATA1 To COL_DATA_LAST
                    If s.GetColumnVisible(c) Then datacols += 1
                Next
                If datacols = 0 Then Exit Sub

                Dim rightw As Integer = 0
                For Each c In {COL_SUM, COL_SUM_OTHER, COL_AVG}
                    If s.GetColumnVisible(c) Then rightw += CInt(s.Columns(c).Width)
                Next

                Dim descw As Integer = 200
                ' Example: client 1800, left 400, right 150 and 30 data columns give (1800 − 400 −
                ' 150 − 200 − 26) \ 30 = 34.
                Dim colWidth As Integer = (fpAlloc.ClientSize.Width - leftw - rightw - descw - 26) \ datacols
                ' Column width is clamped to 26–44, so a narrow window can still overflow.
                colWidth = Math.Max(26, Math.Min(44, colWidth))
                Dim totalDataW As Integer = leftw + colWidth * datacols + rightw + descw + 26
                Dim over As Integer = totalDataW - fpAlloc.ClientSize.Width
                ' On overflow the description column shrinks first, but never below 124. The data
                ' columns keep their clamped width either way.
                If over > 0 Then descw = Math.Max(124, descw - over)

                For c = COL_DATA1 To COL_DATA_LAST
                    If s.GetColumnVisible(c) Then s.Columns(c).Width = colWidth
                Next
                s.Columns(COL_DESC).Width = descw
            Catch
            End Try

        End Sub
        ''' <summary>
        ''' Runs on both form and spread resizes. Failures are swallowed so resizing never raises.
        ''' </summary>
        Private Sub Form208_Resize늦춤(sender As Object, e As EventArgs) Handles Me.Resize, fpAlloc.Resize
            ' A minimized window skips the refit, leaving the widths of the restored layout
            ' unchanged.
            If Me.WindowState = FormWindowState.Minimized Then Exit Sub
            Try : 오른쪽맞춤208() : Catch : End Try
        End Sub

        ''' <summary>
        ''' Must run after Recalc: it reads this semester's row totals and ROW_FINAL_S1 from the
        ''' main sheet, and the other semester's plan values from fpHidden's active sheet at the
        ''' same row and column positions.
        ''' </summary>
        Private Sub MergeOtherSemester()
            Dim sh = fpAlloc.ActiveSheet
            Dim hidden = fpHidden.ActiveSheet

            ' 동적 헤더 갱신
            sh.Cells(0, COL_SUM).Value = "소계" & vbCrLf & "(" & hakki & ")"
            ' Any semester name other than "1학기" makes "1학기" the other one in the headers.
            sh.Cells(0, COL_SUM_OTHER).Value = "소계" & vbCrLf & "(" & If(hakki = "1학기", "2학기", "1학기") & ")"
            sh.Cells(ROW_FINAL_S1, 0).Value = "최종 담임 주당 실 수업시수 (" & hakki & ")"
            sh.Cells(ROW_FINAL_S2, 0).Value = "최종 담임 주당 실 수업시수 (" & If(hakki = "1학기", "2학기", "1학기") & ")"

            ' 강사 행: 다른 학기 합 → COL_SUM_OTHER, 두 학기 평균, 설명 옮기기
            For r = ROW_T_FIRST To ROW_T_LAST Step 2
                ' The other semester is summed over the main sheet's visible columns only, so
                ' hiding a column drops it from both semesters.
                If Not sh.GetRowVisible(r) Then Continue For
                Dim dataSum As Integer = 0
                For c = COL_DATA1 To COL_DATA_LAST
                    If sh.GetColumnVisible(c) Then dataSum += CInt(Val(hidden.Cells(r, c).Text))
                Next
                sh.Cells(r, COL_SUM_OTHER).Text = dataSum.ToString()

                Dim thisSem As Integer = Val(sh.Cells(r, COL_SUM).Text)
                ' The two-semester average uses the integer part of this semester's total: 20 and
                ' 15 give 17.5.
                sh.Cells(r, COL_AVG).Text = Format((thisSem + dataSum) / 2, "0.0")

                ' 예전 설명 칸(102)의 내용을 설명 칸(105)으로 옮긴다
                If (sh.Cells(r, COL_OLD_DESC).Text & "") <> "" Then
                    ' The text is moved, not copied: COL_OLD_DESC is cleared after COL_DESC takes
                    ' its value, and an empty COL_OLD_DESC leaves COL_DESC alone.
                    sh.Cells(r, COL_DESC).Text = sh.Cells(r, COL_OLD_DESC).Text
                    sh.Cells(r, COL_OLD_DESC).Text = ""
                End If
            Next

            ' 70·71행: 학년별로 다른 학기 계획합 ÷ 보이는 칸 수
            For gi = 0 To 5
                Dim start = gradeStartCol(gi)
                Dim cnt As Integer = 0

                Dim hg As Integer = 0
                Dim bg As Integer = 0
                For j = 0 To 14
                    If sh.GetColumnVisible(start + j) Then

                        Dim ocol As Integer = 0

                        ' Hidden-sheet teacher rows count only if the same row is visible on the
                        ' main sheet.
                        For r = ROW_T_FIRST To ROW_T_LAST Step 2
                            If sh.GetRowVisible(r) Then ocol += CInt(Val(hidden.Cells(r, start + j).Text))
                        Next
                        hg += ocol

                        For b = 0 To 4
                            bg += CInt(Val(hidden.Cells(비교과계획행(b), start + j).Text))
                        Next

                        cnt += 1
                    End If
                Next
                ' 70행(다른 학기): 주당 표준 − 계획 주당 − 비교과 주당 — 계획이 없으면 표준 그대로
                Dim stdWeek As Double = yearStdHours(gi) / 34.0
                ' Same formula as the current semester's first pass. With no plan hours or no
                ' visible column, the full weekly standard is used.
                Dim firstShare As Double = If(cnt > 0 AndAlso hg <> 0, stdWeek - (hg / cnt), stdWeek)
                ' The non-curricular share is zero when nothing is planned, and otherwise is
                ' averaged per column and divided by 34 as before.
                Dim bgShare As Double = If(cnt > 0 AndAlso bg <> 0, (bg / cnt) / 34.0, 0)
                sh.Cells(ROW_FINAL_S2, start).Text = Format(firstShare - bgShare, "0.00")
                ' Both semester figures are read back from their two-decimal texts, and the yearly
                ' row is their mean: 24.00 and 26.00 give 25.00.
                Dim r1 As Double = Val(sh.Cells(ROW_FINAL_S1, start).Text)
                Dim rh As Double = Val(sh.Cells(ROW_FINAL_S2, start).Text)
                sh.Cells(ROW_FINAL_YR, start).Text = Format((r1 + rh) / 2, "0.00")
            Next

            ' 행 과부족 표시
            UpdateBalanceIndicator(sh)

            ' 통합 연간 평균 갱신
            Try : 통합연간평균갱신() : Catch : End Try
        End Sub


    End Class

End Namespace
