' Rebuilds the related-area mapping form. LoadData reads the unified curriculum table for the
' chosen grade, semester and subject, and appends per-lesson rows in memory. It fills blank dates
' from a timetable mapper, then counts area assignments per semester against the master list to
' fill the fpF1 summary grid and its total row. The combined rows are then sorted into _chuView
' and rendered, the area combo is rebuilt, and the footer shows the filter and the load time.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils
Namespace Forms
Partial Public Class RelatedAreaMapperForm
    Inherits EduXtraForm

    Private Sub LoadData()
        ' Returns before any work when _suspendLoad is set, which lets other code change several
        ' filter controls without triggering a reload for each.
        If _suspendLoad Then Return
        Dim sw = Stopwatch.StartNew()
        Try
            Me.Cursor = Cursors.WaitCursor

            Dim vHakki = If(cboHakki.SelectedItem Is Nothing, "전체", cboHakki.SelectedItem.ToString())
            Dim vSubj = If(cboSubject.SelectedItem Is Nothing, "전과목", cboSubject.SelectedItem.ToString())
            ' An empty combo selection falls back to "전체" or "전과목". A subject name missing from
            ' _subjectCodeMap gives an empty code, which is passed to both services unchanged.
            Dim vSubjCode = If(_subjectCodeMap.ContainsKey(vSubj), _subjectCodeMap(vSubj), "")

            Dim vMaster As DataTable
            vMaster = RelatedAreaService.GetAllCurriculumUnified(thak, vHakki, vSubjCode, tyear)
            StartupTimer.Log("055 관련영역편집", "  LoadData> 통합 자료(GetAllCurriculumUnified)")

            ' ★ 차시 원본 줄을 통합 자료에 덧붙인다 (DB는 손대지 않음)
            Try
                Dim vChasi As DataTable = CurriculumSeedBuilder.GetCurri2ChasiRows(thak, vHakki, vSubjCode, tyear)
                StartupTimer.Log("055 관련영역편집", "  LoadData> 차시 자료(GetCurri2ChasiRows)")
                For Each rC As DataRow In vChasi.Rows
                    ' Each appended row takes vMaster's schema. Only columns present in both
                    ' tables are copied, so the others keep their defaults. Any failure in this
                    ' block is swallowed, and rows already added stay.
                    Dim rU As DataRow = vMaster.NewRow()
                    For Each colC As DataColumn In vMaster.Columns
                        If vChasi.Columns.Contains(colC.ColumnName) Then
                            rU(colC.ColumnName) = rC(colC.ColumnName)
                        End If
                    Next
                    vMaster.Rows.Add(rU)
                Next
            Catch
            End Try

            Try
                ' Only rows whose 출처 is "기" get dates. This includes rows appended above when they
                ' carry that value.
                Dim vDateMap = New SubjectDateMapper(thak, gBan, tyear, gBaSeulJeulSplit)
                StartupTimer.Log("055 관련영역편집", "  LoadData> 날짜 매퍼 준비")
                Dim vKyoGwa As List(Of DataRow) = vMaster.AsEnumerable().
                    Where(Function(rr) rr("출처").ToString() = "기").ToList()

                ' ===== 관련영역 날짜 매핑 진단 =====
                Dim sbLog As System.Text.StringBuilder = Nothing
                ' The diagnostic log is built only when EASYEDU_KANDATE is "1". Otherwise sbLog
                ' stays Nothing and every logging block below is skipped.
                If Environment.GetEnvironmentVariable("EASYEDU_KANDATE") = "1" Then
                    sbLog = New System.Text.StringBuilder()
                    sbLog.AppendLine($"=== 관련영역 날짜 진단 {thak}학년 {gBan}반 · 보기학기={vHakki} · {DateTime.Now:HH:mm:ss} ===")
                    sbLog.AppendLine($"교과(출처'기') 줄 {vKyoGwa.Count}개 · 전체 {vMaster.Rows.Count}개")
                    sbLog.AppendLine($"창체 모드 = {If(gChangcheSplit, "분리(자·동·진)", "통합(창)")}" &
                                      $" · 바슬즐 = {If(gBaSeulJeulSplit, "분리", "통합")}")
                    ' For each listed 관련영역1 value, counts the 활동유형 values of the matching rows and
                    ' logs up to six of the most frequent. Blank values are counted as "(빈칸)".
                    For Each o In {"독", "안", "보", "환", "인", "문", "정", "외", "한"}
                        Dim rows = vKyoGwa.Where(Function(rr) rr("관련영역1").ToString().Trim() = o).ToList()
                        If rows.Count = 0 Then Continue For
                        Dim cnt As New Dictionary(Of String, Integer)
                        For Each rr In rows
                            Dim act = ""
                            Try
                                If vMaster.Columns.Contains("활동유형") Then act = rr("활동유형").ToString().Trim()
                            Catch
                            End Try
                            If act = "" Then act = "(빈칸)"
                            If Not cnt.ContainsKey(act) Then cnt(act) = 0
                            cnt(act) += 1
                        Next
                        sbLog.AppendLine($"  [{o}] {rows.Count}줄 · 영역값: " & String.Join(", ",
                            cnt.OrderByDescending(Function(kv) kv.Value).Take(6).Select(Function(kv) kv.Key & "×" & kv.Value)))
                    Next
                End If

                ' Groups rows by 학기 and 교과코드 joined with "|". Splitting the key recovers both
                ' parts, and a key without a second part gets an empty code.
                For Each g In vKyoGwa.GroupBy(Function(rr) rr("학기").ToString() & "|" & rr("교과코드").ToString())
                    Dim kk = g.Key.Split("|"c)
                    Dim dates As List(Of String) = vDateMap.DatesFor(kk(0), If(kk.Length > 1, kk(1), ""))
                    If sbLog IsNot Nothing Then
                        Dim first = g.FirstOrDefault()
                        sbLog.AppendLine($"  [{kk(0)}] 코드[{If(kk.Length > 1, kk(1), "")}] 교과명[{If(first Is Nothing, "", first("교과명").ToString())}]" &
                                          $" 차시 {g.Count}개 vs 시간표 수업 {dates.Count}개" &
                                          If(dates.Count = 0, "  🔴시간표 날짜를 못 읽음(코드 안 맞음?)",
                                          If(g.Count > dates.Count, $"  🔴차시가 {g.Count - dates.Count}개 많아 뒤쪽은 빈칸", "  날짜 다 붙음")))
                    End If
                    If dates.Count = 0 Then Continue For
                    ' Dates are assigned by position: the nth row of a group may take the nth
                    ' date. cursV advances even for rows that already have a date, so those rows
                    ' use up their slot instead of shifting later rows. For example, with 5 rows
                    ' and 3 dates where row 2 is already dated, rows 1 and 3 get dates(0) and
                    ' dates(2), and rows 4 and 5 stay blank.
                    Dim cursV As Integer = 0
                    For Each r As DataRow In g
                        If cursV < dates.Count AndAlso r("날짜").ToString().Trim() = "" Then
                            r("날짜") = dates(cursV)
                        End If
                        cursV += 1
                    Next
                Next

                ' 날짜가 끝내 못 채워진 줄 찾기
                If sbLog IsNot Nothing Then
                    ' Checks every row of vMaster, not only the "기" rows, and logs at most 15 of
                    ' those still without a date.
                    Dim emptyDate = vMaster.AsEnumerable().Where(Function(rr) rr("날짜").ToString().Trim() = "").ToList()
                    sbLog.AppendLine($"날짜가 빈 줄 {emptyDate.Count}개(앞 15개):")
                    For Each r In emptyDate.Take(15)
                        sbLog.AppendLine($"   출처[{r("출처")}] 학기[{r("학기")}] 코드[{r("교과코드")}] 교과[{r("교과명")}]" &
                                          $" 단원[{r("단원명")}] 차시[{r("차시")}] 주제[{r("학습주제")}]")
                    Next
                    Try
                        ' Writes the log with a UTF-8 byte order mark next to the executable,
                        ' ignoring write errors. The outer Catch swallows any failure of the whole
                        ' date step, so loading continues with whatever dates were filled.
                        System.IO.File.WriteAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "kandate.log"),
                            sbLog.ToString(), New System.Text.UTF8Encoding(True))
                    Catch
                    End Try
                End If
            Catch
            End Try
            StartupTimer.Log("055 관련영역편집", "  LoadData> 날짜 채우기")

            ' Layout stays suspended while the grid is filled. The matching Finally resumes it
            ' even if filling throws.
            fpF1.SuspendLayout()
            Try

            Dim dtMaster = RelatedAreaService.GetMasterList(thak)
            StartupTimer.Log("055 관련영역편집", "  LoadData> 마스터 목록")

            Try
                Dim areaList = GetAreaNamesFromMaster()
                Dim sheetChu = SubjectSpread.ActiveSheet
                ' Columns 8 to 10 of SubjectSpread get editable combo cells listing the master
                ' area names. A failure here is ignored.
                For Each colIdx As Integer In {8, 9, 10}
                    Dim cb = New ComboBoxCellType()
                    cb.Items = areaList
                    cb.Editable = True
                    cb.MaxDrop = 20
                    sheetChu.Columns(colIdx).CellType = cb
                Next
            Catch
            End Try

            ' Builds per-area counts for semester 1 and semester 2 from 관련영역1 to 관련영역3 of every
            ' vMaster row. Master rows are then looked up in this map by 영역명.
            Dim vCountMap = RelatedAreaService.CountAreasFromValues(
                vMaster.AsEnumerable().Select(Function(rw) Tuple.Create(
                    rw("학기").ToString(),
                    rw("관련영역1").ToString(),
                    rw("관련영역2").ToString(),
                    rw("관련영역3").ToString())))
            Dim sheetF1 = fpF1.ActiveSheet
            ' Row 0 is not written here. Master rows go to rows 1 through Count, and the total row
            ' goes to Count+1, hence Count+2 rows.
            sheetF1.RowCount = dtMaster.Rows.Count + 2

            Dim vSum As Integer = 0
            Dim vSem1 As Integer = 0
            Dim vSem2 As Integer = 0
            Dim vLeft As Integer = 0

            _areaBuho.Clear()
            For i As Integer = 0 To dtMaster.Rows.Count - 1
                Dim r As DataRow = dtMaster.Rows(i)
                Dim rowIdx As Integer = i + 1

                Dim vAreaName As String = If(dtMaster.Columns.Contains("영역명"), r("영역명").ToString().Trim(), "")
                Dim vAreaBuho As String = If(dtMaster.Columns.Contains("부호"), r("부호").ToString(), "")
                Dim vSiSu As String = If(dtMaster.Columns.Contains("시수"), r("시수").ToString(), "")
                ' _areaBuho keeps the first 부호 seen for each normalized area name; later
                ' duplicates are ignored.
                If vAreaName <> "" AndAlso Not _areaBuho.ContainsKey(NormArea(vAreaName)) Then _areaBuho(NormArea(vAreaName)) = vAreaBuho.Trim()

                Dim sumVal As Integer = 0
                ' TryParse leaves sumVal at 0 when 시수 is blank or not numeric.
                Integer.TryParse(vSiSu, sumVal)
                Dim sem1Val As Integer = 0
                Dim sem2Val As Integer = 0
                If vAreaName <> "" AndAlso vCountMap.ContainsKey(vAreaName) Then
                    sem1Val = vCountMap(vAreaName).Sem1
                    sem2Val = vCountMap(vAreaName).Sem2
                End If

                Dim sumAll As Integer = sem1Val + sem2Val
                ' The difference is counted lessons minus planned hours. For example, 시수 10 with
                ' Sem1 4 and Sem2 5 gives sumAll 9, and -1 is passed to SetBigoCell.
                Dim vLeftCalc As Integer = sumAll - sumVal

                sheetF1.Cells(rowIdx, 0).Value = rowIdx
                sheetF1.Cells(rowIdx, 1).Value = vAreaBuho
                sheetF1.Cells(rowIdx, 2).Value = vAreaName
                sheetF1.Cells(rowIdx, 3).Value = sumVal
                sheetF1.Cells(rowIdx, 4).Value = sem1Val
                sheetF1.Cells(rowIdx, 5).Value = sem2Val
                sheetF1.Cells(rowIdx, 6).Value = sumAll
                SetBigoCell(sheetF1, rowIdx, vLeftCalc)
                sheetF1.Rows(rowIdx).Height = MASTER_ROW_H

                Dim clrRow As Color = Color.White
                For k As Integer = 0 To sheetF1.ColumnCount - 1
                    sheetF1.Cells(rowIdx, k).BackColor = clrRow
                    sheetF1.Cells(rowIdx, k).Font = BaseMasterFont(k)
                    ' Column 7 keeps whatever ForeColor it had before this loop.
                    If k <> 7 Then sheetF1.Cells(rowIdx, k).ForeColor = Color.Black
                Next

                vSum += sumVal
                vSem1 += sem1Val
                vSem2 += sem2Val
                ' vLeft counts master rows with a non-blank area name, for leftCountLabel.
                If vAreaName <> "" Then vLeft += 1
            Next

            Dim iSum As Integer = dtMaster.Rows.Count + 1
            ' Applies the same difference as each row, but to the column totals.
            Dim vLeftSum As Integer = vSem1 + vSem2 - vSum

            Dim fntSum As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
            sheetF1.Rows(iSum).Height = 28.0F
            sheetF1.Cells(iSum, 0).Value = ""
            sheetF1.Cells(iSum, 1).Value = ""
            sheetF1.Cells(iSum, 2).Value = "합계"
            sheetF1.Cells(iSum, 3).Value = vSum
            sheetF1.Cells(iSum, 4).Value = vSem1
            sheetF1.Cells(iSum, 5).Value = vSem2
            sheetF1.Cells(iSum, 6).Value = vSem1 + vSem2
            SetBigoCell(sheetF1, iSum, vLeftSum)
            For k As Integer = 0 To sheetF1.ColumnCount - 1
                sheetF1.Cells(iSum, k).BackColor = clrSumBg
                sheetF1.Cells(iSum, k).Font = fntSum
                sheetF1.Cells(iSum, k).Locked = True
            Next

            leftCountLabel.Text = vLeft & "개 항목"

            Finally
                fpF1.ResumeLayout()
            End Try

            ' Sort order is 관련영역1, then semester (2 if 학기 contains "2", otherwise 1), then
            ' ChuDateKey, 교과명 and _chuView_키셀. A blank 관련영역1 is keyed as "zzz" rather than an
            ' empty string, which would sort ahead of every named area.
            _chuView = vMaster.AsEnumerable().
                OrderBy(Function(rw)
                            Dim z As String = rw("관련영역1").ToString().Trim()
                            Return If(z = "", "zzz", z)
                        End Function).
                ThenBy(Function(rw) If(rw("학기").ToString().Contains("2"), 2, 1)).
                ThenBy(Function(rw) ChuDateKey(rw)).
                ThenBy(Function(rw) rw("교과명").ToString()).
                ThenBy(AddressOf _chuView_키셀).ToList()
            RenderChuFull()

            Try
                ' _suspendCombo stays set while items are replaced and the first item is selected.
                ' Finally clears it even when rebuilding fails, and such a failure is swallowed.
                _suspendCombo = True
                cboArea.Items.Clear()
                cboArea.Items.Add("전체보기")
                For Each a In GetAreaNamesFromMaster()
                    If a <> "" Then cboArea.Items.Add(AreaDisplay(a))
                Next
                cboArea.Items.Add("관련영역명 미설정")
                cboArea.SelectedIndex = 0
            Catch
            Finally
                _suspendCombo = False
            End Try

            ' The filter is applied after the full render, and then the selected area title and
            ' selection state are cleared.
            ApplyAssignedOnlyFilter()
            titleSelectedArea.Text = ""

            sw.Stop()
            ' The duplicate note appears only when _chuDupCount is positive after rendering.
            Dim dupMsg As String = If(_chuDupCount > 0, "  |  ⚠중복 " & _chuDupCount & "건", "")
            footerLabel.Text = "  " & thak & "학년 관련영역 매핑  |  필터: " & vHakki & " / " & vSubj & "  |  로드 " & sw.ElapsedMilliseconds & "ms" & dupMsg

            _selectedAreaName = ""
            _selMasterRow = -1

        Catch ex As Exception
            ' Any error not caught earlier ends the load with a message. Finally restores the
            ' cursor in every case.
            EduMsg.Show("데이터 로드 오류: " & ex.Message)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub

End Class
End Namespace
