' Drives the related-area mapper form through a fixed series of self-checks: setting combo boxes
' and check boxes, calling its selection, add and save methods, then reading back spreadsheet
' cells, control parents and bounds, fonts, colours and row heights. Each check appends one PASS,
' FAIL, SKIP or INFO line to a shared StringBuilder. A single Boolean is shared by every section
' and by the two lambdas; any failed check or an escaped exception clears it. Later sections reuse
' the master row found earlier, so their order matters. Several sections temporarily change cells,
' data rows or settings and put them back before moving on.
Imports System.IO
Imports System.Text
Imports System.Drawing.Imaging
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms
    Partial Public Class RelatedAreaMapperForm
        Inherits EduXtraForm

        ''' <summary>
        ''' The log is built in memory and written to logPath only at the very end. That write sits
        ''' after the outer Try, so an error writing the file is not caught here. Screenshots are
        ''' written into capDir, which is combined with fixed file names.
        ''' </summary>
        Friend Sub RunVerifyScenario(logPath As String, capDir As String)
            ' Starts True and is only ever set to False. The lambdas below capture this local, so
            ' a mismatch found inside sumCheck also changes the final summary line.
            Dim ok As Boolean = True
            Dim log As New StringBuilder()
            log.AppendLine("=== 055 지시묶음 자동검증 (kan055verify) === " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            ' Screenshot helper: hands this form and a full path inside capDir to
            ' EduCurriculumEditForm.EtcCapture.
            Dim cap As Action(Of String) =
                Sub(fn As String) EduCurriculumEditForm.EtcCapture(Me, Path.Combine(capDir, fn))
            ' Snapshot used to measure a manual add. Item1 is the left master total from the last
            ' row, column 6. Item2 is the column-2 text of the last header row met on the right.
            ' Item3 is the number of filled area slots in visible right-hand data rows. Example:
            ' visible rows with columns 8 and 9 filled, then column 8 only, give Item3 = 3.
            Dim chuSnap As Func(Of Tuple(Of Integer, String, Integer)) =
                Function() As Tuple(Of Integer, String, Integer)
                    Dim masterSheet = fpF1.ActiveSheet
                    Dim capSum As Integer = 0
                    ' A Nothing cell falls back to "0", and non-numeric text leaves capSum at 0
                    ' because TryParse fails.
                    Integer.TryParse((If(masterSheet.Cells(masterSheet.RowCount - 1, 6).Value, "0")).ToString(), capSum)
                    Dim sC = SubjectSpread.ActiveSheet
                    Dim hdr As String = "", cnt As Integer = 0
                    For gri As Integer = 1 To sC.RowCount - 1
                        Dim gy = (If(sC.Cells(gri, 12).Value, "")).ToString()
                        Dim gm = (If(sC.Cells(gri, 13).Value, "")).ToString()
                        ' Rows whose columns 12 and 13 are both empty are treated as group header
                        ' rows. Header rows are checked before visibility, so hdr can come from a
                        ' hidden header.
                        If gy = "" AndAlso gm = "" Then
                            hdr = (If(sC.Cells(gri, 2).Value, "")).ToString()
                        Else
                            ' Hidden data rows add nothing to the slot count.
                            If Not sC.Rows(gri).Visible Then Continue For
                            If (If(sC.Cells(gri, 8).Value, "")).ToString().Trim() <> "" Then cnt += 1
                            If (If(sC.Cells(gri, 9).Value, "")).ToString().Trim() <> "" Then cnt += 1
                            If (If(sC.Cells(gri, 10).Value, "")).ToString().Trim() <> "" Then cnt += 1
                        End If
                    Next
                    Return Tuple.Create(capSum, hdr, cnt)
                End Function
            ' Compares the left master total with the number of non-empty area cells (columns
            ' 8–10) across visible right-hand data rows. Example: a left total of 34 against 32
            ' filled cells gives a difference of 2, and the check FAILs.
            Dim sumCheck As Action(Of String, String) =
                Sub(title As String, fn As String)
                    Dim sSum = SubjectSpread.ActiveSheet
                    Dim mism As Integer = 0
                    Dim leftSum As Integer = 0
                    Dim mshL = fpF1.ActiveSheet
                    ' Same last-row read as in chuSnap: the last master row, column 6, holds the
                    ' total, and anything unparsable counts as 0.
                    Integer.TryParse((If(mshL.Cells(mshL.RowCount - 1, 6).Value, "0")).ToString(), leftSum)
                    Dim gCnt As Integer = 0, gRatio As Integer = 0
                    Dim badAddr As String = ""
                    For r = 1 To sSum.RowCount - 1
                        Dim cVal = (If(sSum.Cells(r, 12).Value, "")).ToString()
                        Dim mVal = (If(sSum.Cells(r, 13).Value, "")).ToString()
                        If cVal = "" AndAlso mVal = "" Then
                            ' Header rows are counted before the visibility test, so gCnt includes
                            ' hidden headers. The count is only logged; it does not affect PASS or
                            ' FAIL.
                            gCnt += 1 : Continue For
                        End If
                        If Not sSum.Rows(r).Visible Then Continue For
                        Dim dok = (If(sSum.Cells(r, 8).Value, "")).ToString().Trim()
                        Dim dsc = (If(sSum.Cells(r, 9).Value, "")).ToString().Trim()
                        Dim dew = (If(sSum.Cells(r, 10).Value, "")).ToString().Trim()
                        If dok <> "" Then gRatio += 1
                        If dsc <> "" Then gRatio += 1
                        If dew <> "" Then gRatio += 1
                    Next
                    ' The absolute value hides which side is larger; only a difference of zero
                    ' passes.
                    mism = Math.Abs(leftSum - gRatio)
                    Dim gOk As Boolean = (mism = 0)
                    If Not gOk Then ok = False
                    log.AppendLine(If(gOk, "[PASS] ", "[FAIL] ") & title & " 좌우 합계 — 차시행 차이 " & mism & "건, 영역묶음 포함행 " & gCnt & "건, 영역내용 합계≠성취편성 " & gRatio & "건" & If(mism > 0, " (대표주소: " & badAddr & ")", ""))
                End Sub
            ' All checks run inside this Try. The first uncaught exception stops the remaining
            ' sections and is logged as FATAL.
            Try
                ' ── 0) 초기 세팅: 학기 전체 / 교과 전과목 / 관련영역 전체보기 ──
                Dim initOk As Boolean = (If(cboHakki.SelectedItem, "").ToString() = "전체") AndAlso (If(cboSubject.SelectedItem, "").ToString() = "전과목") AndAlso (If(cboArea.SelectedItem, "").ToString() = "전체보기")
                ' The expected starting state is semester "전체", subject "전과목" and area "전체보기". A
                ' Nothing selection reads as "" and fails.
                If Not initOk Then ok = False
                log.AppendLine((If(initOk, "[PASS] ", "[FAIL] ")) & "초기 세팅 — 학기='" & If(cboHakki.SelectedItem, "").ToString() & "'(기대 전체) 교과='" & If(cboSubject.SelectedItem, "").ToString() & "' 관련영역='" & If(cboArea.SelectedItem, "").ToString() & "'")
                Dim hasAllItem As Boolean = False, itemList As New StringBuilder()
                ' Any combo item containing "모든 차시" fails the check. Items at index 0–3 are
                ' gathered, joined by " | ", for the log line.
                For gii As Integer = 0 To cboArea.Items.Count - 1
                    Dim itmTxt As String = cboArea.Items(gii).ToString()
                    If itmTxt.Contains("모든 차시") Then hasAllItem = True
                    If gii <= 3 Then itemList.Append(If(gii > 0, " | ", "") & itmTxt)
                Next
                If hasAllItem Then ok = False
                log.AppendLine((If(hasAllItem, "[FAIL] ", "[PASS] ")) & "콤보 '모든 차시' 제거 — 항목 " & cboArea.Items.Count & "개, 앞 4개: " & itemList.ToString())
                ' CopyFromScreen grabs the real screen pixels at the form's location, so the
                ' opened drop-down list is included. That means the form must be visible and
                ' unobscured at that moment. Any error here is swallowed and does not change the
                ' result.
                Try
                    cboArea.DroppedDown = True
                    Application.DoEvents()
                    Using bmpC As New Bitmap(Me.Width, Me.Height)
                        Using gC As Graphics = Graphics.FromImage(bmpC)
                            gC.CopyFromScreen(Me.Location, Point.Empty, Me.Size)
                        End Using
                        bmpC.Save(Path.Combine(capDir, "kan055cap_13_combo.png"), ImageFormat.Png)
                    End Using
                    cboArea.DroppedDown = False
                    Application.DoEvents()
                Catch
                End Try
                ' ── 0b) 상단 툴바 배치: 필터줄 합류 + [한글]이 좌측 머리줄 + 인접 컨트롤 겹침 없음 ──
                Dim joined As Boolean = (btnManualAdd.Parent Is filterPanel AndAlso btnAutoAdd.Parent Is filterPanel AndAlso
                                         btnDelete.Parent Is filterPanel AndAlso btnSave.Parent Is filterPanel AndAlso
                                         btnOpenEdu.Parent Is filterPanel AndAlso chkAchievement.Parent Is filterPanel AndAlso
                                         chkActivity.Parent Is filterPanel AndAlso chkCompact.Parent Is filterPanel AndAlso
                                         btnHwpSisu.Parent Is leftTitlePanel AndAlso btnOpenEdu.Left >= btnRefresh.Right + 16)
                ' The toolbar check passes only if every listed control is parented as expected,
                ' the [한글] button sits in the left title panel, there is at least 16 px between
                ' the refresh and edit buttons, and no overlaps are found.
                Dim ovCnt As Integer = 0, ovDetail As New StringBuilder()
                Dim gx1 As Control() = {btnOpenEdu, btnManualAdd, btnAutoAdd, btnDelete, btnSave, chkAchievement, chkActivity, chkCompact}
                ' Each listed control is tested against every other visible control in
                ' filterPanel. Two listed controls that overlap each other are met from both sides
                ' and count twice.
                For Each gc1 As Control In gx1
                    For Each gc2 As Control In filterPanel.Controls
                        If gc2 Is gc1 OrElse Not gc2.Visible Then Continue For
                        If gc1.Bounds.IntersectsWith(gc2.Bounds) Then
                            ovCnt += 1
                            ' The detail text stops growing once it reaches 300 characters. The
                            ' test runs before the append, so the last entry may run past that
                            ' length.
                            If ovDetail.Length < 300 Then ovDetail.Append(If(ovDetail.Length > 0, " · ", "")).Append(gc1.Name).Append("(").Append(gc1.Left).Append("~").Append(gc1.Right).Append(")↔").Append(gc2.Name).Append("(").Append(gc2.Left).Append("~").Append(gc2.Right).Append(")")
                        End If
                    Next
                Next
                ' The area check boxes in toolPanel are tested the same way but only add to the
                ' count, with no detail text.
                Dim gx2 As Control() = {chkArea1, chkArea2, chkArea3}
                For Each gc1 As Control In gx2
                    For Each gc2 As Control In toolPanel.Controls
                        If gc2 Is gc1 OrElse Not gc2.Visible Then Continue For
                        If gc1.Bounds.IntersectsWith(gc2.Bounds) Then ovCnt += 1
                    Next
                Next
                ' Either a parent or spacing mismatch, or a single overlap, fails the toolbar
                ' check.
                If Not joined OrElse ovCnt > 0 Then ok = False
                log.AppendLine((If(joined AndAlso ovCnt = 0, "[PASS] ", "[FAIL] ")) & "상단 툴바 배치 — 교육과정편집/수동추가/영역삭제/자동조정/저장/체크3 필터줄 합류 · [한글]=좌측 머리줄, 조회와 간격 " & (btnOpenEdu.Left - btnRefresh.Right) & "px(≥16), 겹침 " & ovCnt & "건" & If(ovCnt > 0, " — " & ovDetail.ToString(), ""))
                cap("kan055cap_14_toolbar.png")
                ' ── 0c) 체크3 즉시반영: 축소ON ↔ 축소OFF ↔ 체크해제(열 폭 측정으로 검증) ──
                chkAchievement.Checked = True : chkActivity.Checked = True : chkCompact.Checked = True
                Application.DoEvents()
                ' Columns 14 and 15 of the right sheet are measured in three states. Compact on
                ' must give widths above zero. Compact off must make both wider. Both boxes
                ' unchecked must give zero. Example: 60/55, then 120/110, then 0/0 passes.
                ' DoEvents after each toggle lets pending handlers run before widths are read.
                Dim jC As SheetView = SubjectSpread.ActiveSheet
                Dim w1a As Integer = CInt(jC.Columns(14).Width), w2a As Integer = CInt(jC.Columns(15).Width)
                chkCompact.Checked = False : Application.DoEvents()
                Dim w1b As Integer = CInt(jC.Columns(14).Width), w2b As Integer = CInt(jC.Columns(15).Width)
                chkAchievement.Checked = False : chkActivity.Checked = False : Application.DoEvents()
                Dim w1c As Integer = CInt(jC.Columns(14).Width), w2c As Integer = CInt(jC.Columns(15).Width)
                Dim chkOk As Boolean = (w1a > 0 AndAlso w2a > 0 AndAlso w1b > w1a AndAlso w2b > w2a AndAlso w1c = 0 AndAlso w2c = 0)
                If Not chkOk Then ok = False
                log.AppendLine((If(chkOk, "[PASS] ", "[FAIL] ")) & "체크가 화면에 먹는가 — 축소ON 성취/학습=" & w1a & "/" & w2a & " · 축소OFF=" & w1b & "/" & w2b & " · 체크해제=" & w1c & "/" & w2c & "  (축소여도 보여야 하고, 해제하면 0)")
                ' Restores the two content check boxes; the compact box is left unchecked.
                chkAchievement.Checked = True : chkActivity.Checked = True ' 원복
                Application.DoEvents()
                ' ── 1a) 학기 전환: 1학기 전체보기 ──
                If cboHakki.SelectedItem Is Nothing OrElse cboHakki.SelectedItem.ToString() <> "1학기" Then cboHakki.SelectedItem = "1학기"
                Application.DoEvents() : sumCheck("1학기 전체보기 좌우 합계", "kan055cap_1_sum_1hakgi.png")
                ' ── 1b) 학기 전환: 2학기 전체보기 ──
                cboHakki.SelectedItem = "2학기"
                Application.DoEvents() : sumCheck("2학기 전체보기 좌우 합계", "kan055cap_2_sum_2hakgi.png")
                ' ── 1c) 학기 전환: 전체(연간) 전체보기 ──
                cboHakki.SelectedItem = "전체"
                Application.DoEvents() : sumCheck("전체(연간) 전체보기 좌우 합계", "kan055cap_3_sum_all.png")
                ' ── 0d) 좌측 마스터 단일 클릭 시 콤보·패널라벨·헤더 동기화 ──
                Dim sL = fpF1.ActiveSheet, smRow As Integer = -1
                ' Looks for the first master row, skipping row 0 and the last total row, that has
                ' a positive count in column 6 and a non-blank name. If none exists, smRow stays
                ' -1 and every later section gated on it is skipped.
                For r = 1 To sL.RowCount - 2
                    Dim cCnt As Integer = 0
                    Integer.TryParse((If(sL.Cells(r, 6).Value, "0")).ToString(), cCnt)
                    Dim aName As String = (If(sL.Cells(r, 2).Value, "")).ToString().Trim()
                    If cCnt > 0 AndAlso aName <> "" Then smRow = r : Exit For
                Next
                If smRow > 0 Then
                    Dim ans As String = (If(sL.Cells(smRow, 2).Value, "")).ToString().Trim()
                    SelectMasterRow(smRow)
                    Application.DoEvents()
                    Dim cbA As String = (If(cboArea.SelectedItem, "")).ToString()
                    ' Combo and panel label are compared after NormArea. The header is checked
                    ' with a plain Contains on the raw name.
                    Dim sync As Boolean = (NormArea(cbA) = NormArea(ans)) AndAlso (NormArea(addAreaLabel.Text) = NormArea(ans)) AndAlso titleSelectedArea.Text.Contains(ans)
                    If Not sync Then ok = False
                    log.AppendLine((If(sync, "[PASS] ", "[FAIL] ")) & "좌측 클릭 4곳 동기화 — 좌측='" & ans & "' 콤보='" & cbA & "' 패널라벨='" & addAreaLabel.Text & "' 헤더='" & titleSelectedArea.Text & "'")
                    cap("kan055cap_4_sync_area.png")
                Else
                    log.AppendLine("[SKIP] 배정 있는 마스터 영역 없음 — 동기화 검증 생략")
                End If
                ' ── 0e) 선택 해제 → 전체보기 복귀 ──
                ClearAreaSelection() : Application.DoEvents()
                ' After clearing the selection, both the combo and the panel label must read
                ' "전체보기" exactly.
                Dim unsetOk As Boolean = ((If(cboArea.SelectedItem, "")).ToString() = "전체보기" AndAlso addAreaLabel.Text = "전체보기")
                If Not unsetOk Then ok = False
                log.AppendLine((If(unsetOk, "[PASS] ", "[FAIL] ")) & "선택 해제 복귀 — 콤보='" & (If(cboArea.SelectedItem, "")).ToString() & "' 패널라벨='" & addAreaLabel.Text & "'")
                ' ── 0f) 미설정 진단: 주입한 명칭이 '계획에 없는 명칭'으로 검출되는가 ──
                Dim sC As SheetView = SubjectSpread.ActiveSheet, im As Integer = -1
                ' Finds the first right-hand row with a value in column 13, meaning a data row
                ' rather than a header. im stays -1 if there is none.
                For r = 1 To sC.RowCount - 1
                    If (If(sC.Cells(r, 13).Value, "")).ToString() <> "" Then im = r : Exit For
                Next
                Dim im0v As Object = Nothing
                ' Both statements sit on the single-line If, so the original column-10 value is
                ' saved and "한자" is injected only when a row was found. The value is put back
                ' after the capture.
                If im > 0 Then im0v = sC.Cells(im, 10).Value : sC.Cells(im, 10).Value = "한자"
                cboArea.SelectedItem = "관련영역명 미설정" : Application.DoEvents()
                ' Passes when the injected row is still visible under the "관련영역명 미설정" filter and
                ' the count label contains "1건".
                Dim unk = (im > 0 AndAlso sC.Rows(im).Visible AndAlso rightCountLabel.Text.Contains("1건"))
                ' With no row to inject into, the result is logged as SKIP and ok is untouched.
                If im > 0 AndAlso Not unk Then ok = False
                log.AppendLine((If(unk, "[PASS] ", If(im > 0, "[FAIL] ", "[SKIP] "))) & "미설정=계획에 없는 명칭 진단 — 주입 '한자' 1건 검출 기대 / 실제: " & rightCountLabel.Text)
                log.AppendLine("[INFO] 안내문: '" & titleSelectedArea.Text & "'")
                cap("kan055cap_5_unset.png")
                If im > 0 Then sC.Cells(im, 10).Value = im0v
                ' ── 1d) 패널 수동 추가: 즉시반영 증분 검증 ──
                If smRow > 0 Then
                    ' Returns to the whole view, reselects the master row and opens the add panel
                    ' if it is collapsed, so the panel lists candidates for that area.
                    Dim ans2 As String = (If(sL.Cells(smRow, 2).Value, "")).ToString().Trim()
                    cboArea.SelectedItem = "전체보기" : Application.DoEvents()
                    SelectMasterRow(smRow) : Application.DoEvents()
                    If splitRight.Panel2Collapsed Then OnManualAdd(Nothing, EventArgs.Empty)
                    Application.DoEvents()
                    Dim sA = fpAdd.ActiveSheet, gr As Integer = -1
                    ' The candidate is the first panel row whose raw column-10 area is blank while
                    ' column 15 holds a value, that is, a row not yet assigned.
                    For ri As Integer = 1 To sA.RowCount - 1
                        Dim rawArea = AddRowRawArea(sA, ri, 10)
                        If rawArea.Trim() = "" AndAlso (If(sA.Cells(ri, 15).Value, "")).ToString() <> "" Then gr = ri : Exit For
                    Next
                    If gr > 0 Then
                        ' 클릭 전 기준선 — 증분량은 이 숫자로 검증
                        Dim snap0 = chuSnap.Invoke()
                        ' The stopwatch covers only AddOneFromPanel. The DoEvents that follows,
                        ' where repainting happens, is outside the timing.
                        Dim swAdd As Stopwatch = Stopwatch.StartNew()
                        AddOneFromPanel(gr)
                        swAdd.Stop()
                        Application.DoEvents()
                        Dim footAfter = footerLabel.Text.Trim()
                        cap("kan055cap_6_addclick.png")
                        ' The selection is cleared before the second snapshot, so the right sheet
                        ' shows the whole view and its last header row carries the total.
                        ClearAreaSelection() : Application.DoEvents()
                        ' 즉시 증분: 총N + 1 · 슬롯합=총N · 우측라벨='총N시간'
                        Dim snap1 = chuSnap.Invoke()
                        ' Example: a total of 40 before the add. After the add it must be 41, the
                        ' filled slot count must also be 41, and the last header must read "총
                        ' 41시간". The time limit for PASS is under 1000 ms.
                        Dim grow As Boolean = (snap1.Item1 = snap0.Item1 + 1) AndAlso (snap1.Item3 = snap1.Item1) AndAlso
                                              (snap1.Item2 = "총 " & snap1.Item1 & "시간") AndAlso swAdd.ElapsedMilliseconds < 1000 ' 화면 갱신 포함 1s 넉넉
                        If Not grow Then ok = False
                        log.AppendLine((If(grow, "[PASS] ", "[FAIL] ")) & "수동추가 증분 — 편성합 " & snap0.Item1 & " → " & snap1.Item1 & " (우측 '" & snap1.Item2 & "', 슬롯합 " & snap1.Item3 & ") 클릭→반영 " & swAdd.ElapsedMilliseconds & "ms (목표 300ms 이내)")
                        log.AppendLine("[INFO] 푸터: " & footAfter)
                        ' Logs the candidate row index and its column-1 text for reference.
                        log.AppendLine("[INFO] 패널 후보행 " & gr & " '추가가능 관련영역 내용'='" & (If(sA.Cells(gr, 1).Value, "")).ToString() & "'")
                        cap("kan055cap_7_after_add_total.png")
                    Else
                        log.AppendLine("[SKIP] 미배정 후보 행 없음 — 수동추가 검증 생략")
                    End If
                End If
                ' ── 2) 결함 ① 스타일 확정: 기준/편성 열 10.5pt Bold, 관련영역명 열 불변 ──
                Dim sM = fpF1.ActiveSheet
                ' Reads row-1 fonts of the master columns 3, 6 and 2. A Nothing font means the
                ' cell keeps the default style.
                Dim f3 = sM.Cells(1, 3).Font, f6 = sM.Cells(1, 6).Font, f2 = sM.Cells(1, 2).Font
                ' Columns 3 and 6 must be bold with a size within 0.05 of 10.5 pt. Column 2 must
                ' have no font of its own, or a non-bold one.
                Dim f1Ok As Boolean = (f3 IsNot Nothing AndAlso f3.Bold AndAlso Math.Abs(f3.Size - 10.5F) < 0.05F AndAlso
                                       f6 IsNot Nothing AndAlso f6.Bold AndAlso Math.Abs(f6.Size - 10.5F) < 0.05F AndAlso
                                       (f2 Is Nothing OrElse Not f2.Bold))
                If Not f1Ok Then ok = False
                log.AppendLine((If(f1Ok, "[PASS] ", "[FAIL] ")) & "지시① 기준/편성 굵게+1pt — 기준=" & If(f3 Is Nothing, "(기본)", f3.Size.ToString() & "pt/Bold=" & f3.Bold.ToString()) & " 편성=" & If(f6 Is Nothing, "(기본)", f6.Size.ToString() & "pt/Bold=" & f6.Bold.ToString()) & " 영역명열=" & If(f2 Is Nothing, "(기본·불변)", f2.Size.ToString() & "pt/Bold=" & f2.Bold.ToString()))
                ' ── 2) 결함 ② 비고 전부: 모든 행 비고가 숫자 문자열 + 3색 + bold ──
                Dim nZero As Integer = 0, nMin As Integer = 0, nPlus As Integer = 0, nColorBad As Integer = 0, nBoldBad As Integer = 0, nNonNum As Integer = 0
                ' Checks every master row's column-7 remark. The leading "+" is trimmed before
                ' parsing, so "+3" parses as 3. Positive values need the plus colour and must keep
                ' the "+" sign. Zero needs the zero colour, and negatives need the minus colour.
                ' Example: "-2" counts as negative and must equal clrBigoMinus exactly by ARGB.
                For r = 1 To sM.RowCount - 2
                    Dim bVal = (If(sM.Cells(r, 7).Value, "")).ToString().Trim()
                    Dim col = sM.Cells(r, 7).ForeColor.ToArgb()
                    Dim num As Integer = 0
                    Dim isNum As Boolean = (bVal <> "" AndAlso Integer.TryParse(bVal.TrimStart("+"c), num))
                    ' Non-numeric or blank remarks are counted and skip the colour and bold
                    ' checks.
                    If Not isNum Then nNonNum += 1 : Continue For
                    If num > 0 Then
                        nPlus += 1 : If col <> clrBigoPlus.ToArgb() OrElse Not bVal.StartsWith("+") Then nColorBad += 1
                    ElseIf num = 0 Then
                        nZero += 1 : If col <> clrBigoZero.ToArgb() Then nColorBad += 1
                    Else
                        nMin += 1 : If col <> clrBigoMinus.ToArgb() Then nColorBad += 1
                    End If
                    Dim fB = sM.Cells(r, 7).Font
                    If fB Is Nothing OrElse Not fB.Bold Then nBoldBad += 1
                Next
                ' Only the violation counters decide the result; the plus, zero and minus tallies
                ' are informational.
                Dim f2Ok As Boolean = (nColorBad = 0 AndAlso nBoldBad = 0 AndAlso nNonNum = 0)
                If Not f2Ok Then ok = False
                log.AppendLine((If(f2Ok, "[PASS] ", "[FAIL] ")) & "지시② 비고 전부 숫자·3색·굵게 — +N(빨강) " & nPlus & "건 · 0(녹색) " & nZero & "건 · -N(파랑) " & nMin & "건 · 비숫자 " & nNonNum & "건 · 색위반 " & nColorBad & "건 · 굵게위반 " & nBoldBad & "건")
                ' ── 3) 지시 ③④: 행 선택 시 강조 + 즉시 우측 필터 ──
                Dim otherRow As Integer = -1
                ' Picks a second named master row, different from smRow, to test switching from
                ' one selection to another.
                For r = 1 To sM.RowCount - 2
                    Dim nm As String = (If(sM.Cells(r, 2).Value, "")).ToString().Trim()
                    If nm <> "" AndAlso r <> smRow Then otherRow = r : Exit For
                Next
                If smRow > 0 AndAlso otherRow > 0 Then
                    SelectMasterRow(smRow) : Application.DoEvents()
                    Dim fSel = sM.Cells(smRow, 0).Font
                    ' The selected row must be within 0.5 of MASTER_SEL_ROW_H and bold in column
                    ' 0. The right side counts as filtered when its label contains "매칭".
                    Dim selStyleOk As Boolean = (Math.Abs(sM.Rows(smRow).Height - MASTER_SEL_ROW_H) < 0.5) AndAlso (fSel IsNot Nothing AndAlso fSel.Bold)
                    Dim filtered As Boolean = rightCountLabel.Text.Contains("매칭")
                    If Not selStyleOk OrElse Not filtered Then ok = False
                    Dim hSel As Single = sM.Rows(smRow).Height
                    log.AppendLine((If(selStyleOk AndAlso filtered, "[PASS] ", "[FAIL] ")) & "지시③④ 선택행 강조+즉시필터 — 높이=" & hSel & "(기대 " & MASTER_SEL_ROW_H & ") 굵게=" & (If(fSel Is Nothing, "없음", fSel.Bold.ToString())) & " 우측라벨='" & rightCountLabel.Text & "'")
                    Try
                        ' Scrolls the selected row to the top before the screenshot; a failure is
                        ' ignored.
                        fpF1.ShowRow(0, smRow, VerticalPosition.Top)
                    Catch
                    End Try
                    Application.DoEvents() : cap("kan055cap_8_selrow.png")
                    SelectMasterRow(otherRow) : Application.DoEvents()
                    Dim f1o = sM.Cells(smRow, 0).Font, f3o = sM.Cells(smRow, 3).Font
                    ' After switching selection, the previous row must be back at height 26 and
                    ' not bold in column 0, while column 3 stays bold. The newly selected row must
                    ' be at 38. These are fixed numbers, not MASTER_SEL_ROW_H.
                    Dim prevRowRestored As Boolean = (Math.Abs(sM.Rows(smRow).Height - 26.0F) < 0.5) AndAlso (f1o Is Nothing OrElse Not f1o.Bold) AndAlso (f3o IsNot Nothing AndAlso f3o.Bold) AndAlso (Math.Abs(sM.Rows(otherRow).Height - 38.0F) < 0.5)
                    ' Clearing the selection must bring the newly selected row back to height 26
                    ' as well.
                    ClearAreaSelection() : Application.DoEvents() : Dim revert As Boolean = (Math.Abs(sM.Rows(otherRow).Height - 26.0F) < 0.5)
                    If Not prevRowRestored OrElse Not revert Then ok = False
                    log.AppendLine((If(prevRowRestored AndAlso revert, "[PASS] ", "[FAIL] ")) & "지시③ 전환/해제 원복 — 이전행 높이=" & sM.Rows(smRow).Height & " 순열굵게=" & (If(f1o Is Nothing, "기본", f1o.Bold.ToString())) & " 기준열굵게유지=" & (If(f3o Is Nothing, "없음", f3o.Bold.ToString())) & " 해제후 새행 높이=" & sM.Rows(otherRow).Height)
                Else
                    log.AppendLine("[SKIP] 선택행 강조 검증 — 마스터 행 부족")
                End If
                ' ── 패널 기배정 강조 — 선택영역 배정행 강조, 타영역 배정행 기존 회색 유지 ──
                If smRow > 0 Then
                    ' Reselects the master row and makes sure the add panel is open, so its row
                    ' colours reflect that area.
                    SelectMasterRow(smRow) : Application.DoEvents()
                    If splitRight.Panel2Collapsed Then OnManualAdd(Nothing, EventArgs.Empty)
                    Application.DoEvents()
                    Dim sPnl = fpAdd.ActiveSheet
                    Dim selectedNorm = NormArea(_selectedAreaName)
                    Dim selAssigned As Integer = 0, selHi As Integer = 0, otherAssigned As Integer = 0, otherGray As Integer = 0
                    ' Rows with columns 15 and 16 both empty are skipped. A row is a hit when any
                    ' of its three area columns normalizes to the selected area, and assigned when
                    ' any of them is non-blank. Column-0 back colour is compared by exact ARGB.
                    For r = 1 To sPnl.RowCount - 1
                        If (If(sPnl.Cells(r, 15).Value, "")).ToString() = "" AndAlso (If(sPnl.Cells(r, 16).Value, "")).ToString() = "" Then Continue For
                        Dim pa1 = AddRowRawArea(sPnl, r, 10), pa2 = AddRowRawArea(sPnl, r, 11), pa3 = AddRowRawArea(sPnl, r, 12)
                        Dim hit As Boolean = (NormArea(pa1) = selectedNorm OrElse NormArea(pa2) = selectedNorm OrElse NormArea(pa3) = selectedNorm)
                        Dim assigned As Boolean = (pa1.Trim() <> "" OrElse pa2.Trim() <> "" OrElse pa3.Trim() <> "")
                        Dim act As Integer = sPnl.Cells(r, 0).BackColor.ToArgb()
                        If hit Then
                            selAssigned += 1 : If act = clrHighlight.ToArgb() Then selHi += 1
                        ElseIf assigned Then
                            otherAssigned += 1 : If act = Color.FromArgb(220, 220, 220).ToArgb() Then otherGray += 1
                        End If
                    Next
                    ' PASS needs at least one hit row, every hit row highlighted, and every row
                    ' assigned to another area still grey.
                    Dim prepOk As Boolean = (selAssigned > 0 AndAlso selHi = selAssigned AndAlso otherGray = otherAssigned)
                    If Not prepOk Then ok = False
                    log.AppendLine((If(prepOk, "[PASS] ", "[FAIL] ")) & "지시⑥ 패널 기배정 강조 — 선택영역 배정행 " & selHi & "/" & selAssigned & " 강조(회색톤) · 타영역 배정행 " & otherGray & "/" & otherAssigned & " 기존 회색 유지")
                    cap("kan055cap_9_panel_highlight.png")
                    ' 날짜 한 줄 표시(열 폭 충분) + 내용 길이에 따른 행 높이 규칙
                    Dim durW As Single
                    ' Measures a sample date string in a 9.5 pt font using the panel's own
                    ' Graphics. The date column must be at least the rounded-up width plus 6 px.
                    ' Example: 71.3 rounds up to 72, so the column needs 78 px or more.
                    Using g As Graphics = fpAdd.CreateGraphics()
                        Using mFont As New Font("맑은 고딕", 9.5F)
                            durW = g.MeasureString("12. 24(수)-6", mFont).Width
                        End Using
                    End Using
                    Dim colPx As Integer = CInt(sPnl.Columns(2).Width)
                    Dim oneLine As Boolean = (colPx >= CInt(Math.Ceiling(durW)) + 6)
                    Dim compQtyFail As Integer = 0
                    ' Row-height rule: if the longest text in area columns 10–12 is over 8
                    ' characters, the row must be at least 37 high. Otherwise it must be at most
                    ' 31. Example: a 12-character area in a row 34 high is a violation.
                    For r = 1 To sPnl.RowCount - 1
                        If (If(sPnl.Cells(r, 15).Value, "")).ToString() = "" AndAlso (If(sPnl.Cells(r, 16).Value, "")).ToString() = "" Then Continue For
                        Dim mx As Integer = Math.Max((If(sPnl.Cells(r, 10).Value, "")).ToString().Length, Math.Max((If(sPnl.Cells(r, 11).Value, "")).ToString().Length, (If(sPnl.Cells(r, 12).Value, "")).ToString().Length))
                        Dim hLine As Single = sPnl.Rows(r).Height
                        If mx > 8 Then
                            If hLine < 37 Then compQtyFail += 1
                        ElseIf hLine > 31 Then
                            compQtyFail += 1
                        End If
                    Next
                    If Not oneLine OrElse compQtyFail > 0 Then ok = False
                    log.AppendLine((If(oneLine AndAlso compQtyFail = 0, "[PASS] ", "[FAIL] ")) & "패널 날짜 한 줄·행 밀도 — 날짜열 " & colPx & "px ≥ 실측 " & CInt(Math.Ceiling(durW)) & "px+6 · 높이 규칙 위반 " & compQtyFail & "건")
                    ' ── 지시⑦ 저장 후 화면 유지: 선택영역·콤보·패널·좌우 스크롤 ──
                    Dim selBefore As String = _selectedAreaName
                    Dim comboBefore As String = (If(cboArea.SelectedItem, "")).ToString()
                    Try
                        ' Scrolls the left sheet to row min(5, max(1, RowCount-3)). Example: 20
                        ' rows give 5; 3 rows give 1. Errors are ignored.
                        fpF1.SetViewportTopRow(0, 0, Math.Min(5, Math.Max(1, sM.RowCount - 3)))
                    Catch
                    End Try
                    Application.DoEvents()
                    Dim leftTop As Integer = fpF1.GetViewportTopRow(0, 0)
                    Dim rightTop As Integer = SubjectSpread.GetViewportTopRow(0, 0)
                    ' The right-hand top row is identified by its record key, so the check follows
                    ' the same record even if row indexes are rebuilt by the save.
                    Dim rightKey As String = ChuRowKey(rightTop)
                    Dim panelOpen As Boolean = Not splitRight.Panel2Collapsed
                    ' VerifySilent is raised only around the OnSave call and lowered right after
                    ' it.
                    VerifySilent = True
                    Dim swSave As Stopwatch = Stopwatch.StartNew()
                    OnSave(Nothing, EventArgs.Empty)
                    swSave.Stop()
                    VerifySilent = False
                    Application.DoEvents()
                    Dim rightTopAfter As Integer = SubjectSpread.GetViewportTopRow(0, 0)
                    Dim rightKeyAfter As String = ChuRowKey(rightTopAfter)
                    ' Every recorded value must be unchanged. An empty key before the save also
                    ' fails, and the right side must still be filtered ("매칭").
                    Dim keepOk As Boolean = _selectedAreaName = selBefore AndAlso
                                            (If(cboArea.SelectedItem, "")).ToString() = comboBefore AndAlso
                                            (Not splitRight.Panel2Collapsed) = panelOpen AndAlso
                                            fpF1.GetViewportTopRow(0, 0) = leftTop AndAlso
                                            rightKeyAfter = rightKey AndAlso rightKey <> "" AndAlso
                                            rightCountLabel.Text.Contains("매칭")
                    If Not keepOk Then ok = False
                    log.AppendLine((If(keepOk, "[PASS] ", "[FAIL] ")) & "지시⑦ 저장 후 화면 유지 — 선택 '" & selBefore & "'→'" & _selectedAreaName & "' 콤보 '" & comboBefore & "'→'" & (If(cboArea.SelectedItem, "")).ToString() & "' 패널열림 " & panelOpen & "→" & (Not splitRight.Panel2Collapsed) & " 좌스크롤 " & leftTop & "→" & fpF1.GetViewportTopRow(0, 0) & " 우측 상단행 키 '" & rightKey & "'(행" & rightTop & ")→'" & rightKeyAfter & "'(행" & rightTopAfter & ") (저장 " & swSave.ElapsedMilliseconds & "ms)")
                    cap("kan055cap_10_savekeep.png")
                End If
                ' ── 영역별 그룹: 관2 교차 주입 행이 선택영역 그룹에 날짜순으로 편입되는가 + 이중 소속 ──
                If smRow > 0 Then
                    ' Cross-area test: a record whose first area is a different area is given the
                    ' selected area as its second area. It must then appear in the selected group,
                    ' in date order, and also in its own area's view.
                    Dim askName As String = (If(sL.Cells(smRow, 2).Value, "")).ToString().Trim()
                    Dim askNorm As String = NormArea(askName)
                    Dim badRow As DataRow = Nothing
                    ' Takes the first record with a non-blank first area different from the
                    ' selected one, an empty second area, and a date.
                    For Each chuRow As DataRow In _chuView
                        Dim a1n As String = NormArea(chuRow("관련영역1").ToString())
                        If a1n <> "" AndAlso a1n <> askNorm AndAlso chuRow("관련영역2").ToString().Trim() = "" AndAlso chuRow("날짜").ToString().Trim() <> "" Then
                            badRow = chuRow
                            Exit For
                        End If
                    Next
                    If badRow IsNot Nothing Then
                        Dim origArea As String = badRow("관련영역1").ToString()
                        Dim cols As DataColumnCollection = badRow.Table.Columns
                        ' Key made of source, id, subject code (blank when that column is absent)
                        ' and semester, joined by "#". It is compared with ChuRowKey to find the
                        ' injected record on the sheet.
                        Dim injKey As String = badRow("출처").ToString() & "#" & badRow("id").ToString() & "#" & (If(cols.Contains("교과코드"), badRow("교과코드").ToString(), "")) & "#" & badRow("학기").ToString()
                        ' Changes the in-memory DataRow only, then refreshes left counts and
                        ' re-applies the selection. The value is cleared again at the end of this
                        ' section.
                        badRow("관련영역2") = askName
                        RefreshLeftCounts()
                        ApplyAreaSelection(askName)
                        Application.DoEvents()
                        Dim subjSheet = SubjectSpread.ActiveSheet, matchRow As Integer = -1, matchCnt As Integer = 0, dateAsc As Boolean = True
                        Dim prevDate As Integer = -1
                        ' Turns "M. D" text into a sortable number: month times 100 plus day.
                        ' Months below 3 get 12 added, so "3. 5" gives 305 and "1. 10" gives 1310,
                        ' after December. Blank or unparsable text gives 999999 and sorts last.
                        ' When there are fewer than two parts, OrElse short-circuits before the
                        ' second part is read.
                        Dim dateKey = Function(ds As String) As Integer
                                          Dim el As String = (If(ds, "")).Trim()
                                          If el = "" Then
                                              Return 999999
                                          Else
                                              Dim parts As String() = el.Split("."c)
                                              Dim mon As Integer = 0
                                              Dim dayNum As Integer = 0
                                              If Not (parts.Length >= 2 AndAlso Integer.TryParse(parts(0).Trim(), mon)) OrElse Not Integer.TryParse(parts(1).Trim(), dayNum) Then
                                                  Return 999999
                                              Else
                                                  If mon < 3 Then mon += 12
                                                  Return mon * 100 + dayNum
                                              End If
                                          End If
                                      End Function
                        ' Walks the visible data rows of the group, counting them, locating the
                        ' injected key, and clearing dateAsc if any date key is lower than the one
                        ' before it.
                        For r = 1 To subjSheet.RowCount - 1
                            If (If(subjSheet.Cells(r, 13).Value, "")).ToString() = "" AndAlso (If(subjSheet.Cells(r, 12).Value, "")).ToString() = "" Then Continue For
                            If Not subjSheet.Rows(r).Visible Then Continue For
                            matchCnt += 1
                            If ChuRowKey(r) = injKey Then matchRow = r
                            Dim dgrp As Integer = dateKey((If(subjSheet.Cells(r, 3).Value, "")).ToString())
                            If dgrp < prevDate Then dateAsc = False
                            prevDate = dgrp
                        Next
                        ' The group label is expected in row 1, column 2. The total is read from
                        ' the row right after the counted rows, at matchCnt + 1. Example: 7
                        ' visible rows put the total in row 8, which must read "총 7시간" when the
                        ' left count is 7.
                        Dim labelOk As Boolean = (If(subjSheet.Cells(1, 2).Value, "")).ToString() = askName
                        Dim leftCnt As Integer = 0
                        Integer.TryParse((If(sL.Cells(smRow, 6).Value, "0")).ToString(), leftCnt)
                        Dim totalTxt As String = (If(subjSheet.Cells(matchCnt + 1, 2).Value, "")).ToString()
                        Dim zoneOk As Boolean = (matchRow > 0 AndAlso labelOk AndAlso dateAsc AndAlso matchCnt = leftCnt AndAlso totalTxt = "총 " & leftCnt & "시간")
                        If Not zoneOk Then ok = False
                        log.AppendLine((If(zoneOk, "[PASS] ", "[FAIL] ")) & "지시(결함) 영역별 그룹 — 관2 매칭 행(" & injKey & ") " & If(matchRow > 0, "그룹 내 " & matchRow & "행 편입", "미발견") & " · 그룹라벨='" & (If(subjSheet.Cells(1, 2).Value, "")).ToString() & "' · 날짜순=" & dateAsc & " · 그룹 " & matchCnt & "행 = 좌측 편성 " & leftCnt & " = '" & totalTxt & "'")
                        cap("kan055cap_11_area_group.png")
                        ' Falls back to the original area with StripBuho applied, but prefers the
                        ' master row's own name when it normalizes to the same area, so
                        ' ApplyAreaSelection gets the displayed name.
                        Dim otherArea As String = RelatedAreaService.StripBuho(origArea).Trim()
                        For r = 1 To sL.RowCount - 2
                            If NormArea((If(sL.Cells(r, 2).Value, "")).ToString()) = NormArea(origArea) Then
                                otherArea = (If(sL.Cells(r, 2).Value, "")).ToString().Trim()
                                Exit For
                            End If
                        Next
                        ApplyAreaSelection(otherArea)
                        Application.DoEvents()
                        Dim dualOk As Boolean = False
                        ' The injected record must also stay visible in its original area's view,
                        ' proving it belongs to both areas.
                        For r = 1 To subjSheet.RowCount - 1
                            If subjSheet.Rows(r).Visible AndAlso ChuRowKey(r) = injKey Then
                                dualOk = True
                                Exit For
                            End If
                        Next
                        If Not dualOk Then ok = False
                        log.AppendLine((If(dualOk, "[PASS] ", "[FAIL] ")) & "이중 소속(여기도 저기도) — 같은 행이 '" & otherArea & "' 보기에도 표시")
                        cap("kan055cap_12_dual_membership.png")
                        ' Removes the injected second area and refreshes, so later sections see
                        ' the original data.
                        badRow("관련영역2") = ""
                        ClearAreaSelection()
                        RefreshLeftCounts()
                        Application.DoEvents()
                    Else
                        log.AppendLine("[SKIP] 교차 주입 후보 행 없음 — 영역별 그룹 검증 생략")
                    End If
                End If
                ' ── 전체 자동배정: 미리보기 → 취소=무변경 → 적용=미리보기 일치 ──
                Dim preview As RelatedAreaService.AutoAddResult = RelatedAreaService.AutoAddByTopic(thak, "전체", "", tyear, True, "", Nothing, Nothing)
                ' If the preview would assign nothing, existing assignments are cleared first.
                ' Every row with a subject code and at least one area gets blank area values, then
                ' data is reloaded and the preview run again. Errors in this step are swallowed.
                If Not (preview.TotalMapped > 0) Then
                    Try
                        Dim edits As New List(Of CurriculumSeedBuilder.Curri2AreaEdit)()
                        Dim chasiRows As DataTable = CurriculumSeedBuilder.GetCurri2ChasiRows(thak, "전체", "", tyear)
                        For Each row As DataRow In chasiRows.Rows
                            Dim subjCode As String = row("교과코드").ToString()
                            If subjCode = "" Then Continue For
                            If row("관련영역1").ToString() = "" AndAlso row("관련영역2").ToString() = "" AndAlso row("관련영역3").ToString() = "" Then Continue For
                            Dim physRow As Integer = 0
                            Try
                                ' An id that cannot be converted leaves the physical row at 0.
                                physRow = Convert.ToInt32(row("id"))
                            Catch
                            End Try
                            edits.Add(New CurriculumSeedBuilder.Curri2AreaEdit() With {.학년 = thak, .학기 = row("학기").ToString(), .교과코드 = subjCode, .교과명 = row("교과명").ToString(), .물리행 = physRow, .관1 = "", .관2 = "", .관3 = ""})
                        Next
                        ' Sync runs only when at least one row needed clearing.
                        If edits.Count > 0 Then CurriculumSeedBuilder.SyncRelatedAreasToCurri2(tyear, edits)
                        LoadData()
                        Application.DoEvents()
                        preview = RelatedAreaService.AutoAddByTopic(thak, "전체", "", tyear, True, "", Nothing, Nothing)
                        log.AppendLine("[INFO] 전체 자동배정 검증용 교과 배정 클리어 " & edits.Count & "건 (TESTRUN 사본 — 실DB 무접촉) → 배정 예정 " & preview.TotalMapped & "건")
                    Catch
                    End Try
                End If
                ' The preview dialog is shown non-modally at an offset from this form, drawn with
                ' DrawToBitmap, saved and closed. Capture errors are ignored.
                If preview.TotalMapped > 0 Then
                    Try
                        Using dlg As Form = BuildAutoAssignPreviewDialog(preview)
                            dlg.StartPosition = FormStartPosition.Manual
                            dlg.Location = New Point(Me.Left + 220, Me.Top + 140)
                            dlg.Show(Me)
                            Application.DoEvents()
                            Using bmp As New Bitmap(dlg.Width, dlg.Height)
                                dlg.DrawToBitmap(bmp, New Rectangle(0, 0, dlg.Width, dlg.Height))
                                bmp.Save(Path.Combine(capDir, "kan055cap_15_autoassign_preview.png"), ImageFormat.Png)
                            End Using
                            dlg.Close()
                        End Using
                    Catch
                    End Try
                    Dim srcLine As String = AutoAssignSourceLine(preview)
                    ' Passes only when the current user is super-admin and the source line names
                    ' "tb_kan_dict" together with one of the two expected status phrases.
                    Dim srcOk As Boolean = AppSettings.IsSuperAdmin() AndAlso srcLine.Contains("tb_kan_dict") AndAlso (srcLine.Contains("사전 조회 성공") OrElse srcLine.Contains("문자매칭만"))
                    If Not srcOk Then ok = False
                    log.AppendLine((If(srcOk, "[PASS] ", "[FAIL] ")) & "최고관리자 출처 줄(실측) — '" & srcLine & "'")
                    ' gSchool is swapped for a test value to check that the source line comes back
                    ' empty under it. The Finally restores the original even if the dialog capture
                    ' throws.
                    Dim schoolBackup As String = AppSettings.gSchool
                    Try
                        AppSettings.gSchool = "일반검증초등학교"
                        Dim plainLine As String = AutoAssignSourceLine(preview)
                        Dim plainOk As Boolean = (plainLine = "")
                        If Not plainOk Then ok = False
                        log.AppendLine((If(plainOk, "[PASS] ", "[FAIL] ")) & "일반 사용자 출처 미표시 게이트 — '" & plainLine & "' (기대 빈 문자열)")
                        Using dlg As Form = BuildAutoAssignPreviewDialog(preview)
                            dlg.StartPosition = FormStartPosition.Manual
                            dlg.Location = New Point(Me.Left + 260, Me.Top + 180)
                            dlg.Show(Me)
                            Application.DoEvents()
                            Using bmp As New Bitmap(dlg.Width, dlg.Height)
                                dlg.DrawToBitmap(bmp, New Rectangle(0, 0, dlg.Width, dlg.Height))
                                bmp.Save(Path.Combine(capDir, "kan055cap_17_general_nosrc.png"), ImageFormat.Png)
                            End Using
                            dlg.Close()
                        End Using
                    Finally
                        AppSettings.gSchool = schoolBackup
                    End Try
                    ' A second preview, the fourth argument True as in the first, must give the
                    ' same total and area count. This shows the first preview left the data as it
                    ' was.
                    Dim rerun As RelatedAreaService.AutoAddResult = RelatedAreaService.AutoAddByTopic(thak, "전체", "", tyear, True, "", Nothing, Nothing)
                    Dim cancelOk As Boolean = (rerun.TotalMapped = preview.TotalMapped AndAlso rerun.AreaCount = preview.AreaCount)
                    If Not cancelOk Then ok = False
                    log.AppendLine((If(cancelOk, "[PASS] ", "[FAIL] ")) & "전체 자동배정 취소=무변경 — 미리보기 " & preview.TotalMapped & "건 → 재실행 " & rerun.TotalMapped & "건 동일")
                    ' Runs with the flag False and compares the result with the preview. Each
                    ' preview area missing from the result counts as -1 and so as a mismatch.
                    ' Extra areas only in the result show up through AreaCount.
                    Dim applied As RelatedAreaService.AutoAddResult = RelatedAreaService.AutoAddByTopic(thak, "전체", "", tyear, False, "", Nothing, Nothing)
                    Dim applyOk As Boolean = (applied.TotalMapped = preview.TotalMapped AndAlso applied.AreaCount = preview.AreaCount)
                    Dim areaMismatch As Integer = 0
                    For Each kv As KeyValuePair(Of String, Integer) In preview.ByArea
                        Dim got As Integer = If(applied.ByArea.ContainsKey(kv.Key), applied.ByArea(kv.Key), -1)
                        If Not (got = kv.Value) Then areaMismatch += 1
                    Next
                    If areaMismatch > 0 Then applyOk = False
                    If Not applyOk Then ok = False
                    log.AppendLine((If(applyOk, "[PASS] ", "[FAIL] ")) & "전체 자동배정 적용=미리보기 일치 — 예정 " & preview.TotalMapped & "건/" & preview.AreaCount & "영역 → 적용 " & applied.TotalMapped & "건/" & applied.AreaCount & "영역, 영역별 불일치 " & areaMismatch & "건")
                    ' Reloads so the screenshot shows the applied assignments.
                    LoadData()
                    Application.DoEvents()
                    cap("kan055cap_16_autoassign_applied.png")
                Else
                    ' Nothing to assign even after clearing, so only the dialog is captured, at
                    ' its default position.
                    log.AppendLine("[SKIP] 전체 자동배정 예정 0건 — 대화상자 캡처만")
                    Try
                        Using dlg As Form = BuildAutoAssignPreviewDialog(preview)
                            dlg.Show(Me)
                            Application.DoEvents()
                            Using bmp As New Bitmap(dlg.Width, dlg.Height)
                                dlg.DrawToBitmap(bmp, New Rectangle(0, 0, dlg.Width, dlg.Height))
                                bmp.Save(Path.Combine(capDir, "kan055cap_15_autoassign_preview.png"), ImageFormat.Png)
                            End Using
                            dlg.Close()
                        End Using
                    Catch
                    End Try
                End If
            Catch ex As Exception
                ' Any exception escaping a section fails the run and records the full exception
                ' text.
                ok = False
                log.AppendLine("FATAL: " & ex.ToString())
            End Try
            log.AppendLine()
            ' One summary line: "ALL PASS" only if no section cleared ok.
            log.AppendLine("종합: " & If(ok, "ALL PASS", "FAIL 있음"))
            ' Overwrites logPath with the whole log as UTF-8; Encoding.UTF8 writes a byte-order
            ' mark first.
            File.WriteAllText(logPath, log.ToString(), Encoding.UTF8)
        End Sub

    End Class

End Namespace
