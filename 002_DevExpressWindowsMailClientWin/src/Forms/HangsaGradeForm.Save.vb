Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class HangsaGradeForm
    Inherits EduXtraForm

    Private Sub SaveData()
        ' ── 편집 권한 가드: 그 학년 담임이 아니면 학년행사 변경 불가 ──
        If 편집권한없음() Then
            isDirty = False  ' 편집화면 아님 — 창 닫기 시 저장질문 방지
            EduMsg.Show("학년행사는 그 학년 담임만 고칠 수 있습니다." & vbCrLf &
                        "여기서는 보기와 가져오기만 됩니다.", "저장하지 않음",
                        MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        Me.Cursor = Cursors.WaitCursor
        Try
            Dim pYear As String
            Dim pHakki As String
            Dim pReport As String
            Dim pWebSkipped As Integer

            ' ── 0단계: 시작/종료 정규화 + 날짜 연도 정렬 + 병합해제 (스냅샷 수집 전 완료) ──
            ' ★ 불변식: 병합은 "화면 전용" 이다. DB 저장 경로
            '    (GridToDataTable → SQLite / 스냅샷 / 백업)는 모두 병합해제된 상태를 보아야 한다.
            Try
                ' Each step in this phase has its own empty Try, so a failure in one step does not
                ' skip the later steps. All of them must finish before GridToDataTable reads the
                ' sheet.
                Dim sheet As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
                Dim maxRow As Integer = sheet.RowCount - 1
                For r As Integer = 1 To maxRow
                    NormalizeStartEnd(sheet, r)  ' 행별 정규화
                Next
            Catch
            End Try
            Try
                날짜연도정렬(False)
            Catch
            End Try
            Try
                날짜병합해제(Grid.ActiveSheet)  ' ★ 화면 전용 병합 제거 — 백업·GridToDataTable·DB 저장이 모두 이 상태로 저장.
            Catch
            End Try
            ' Built only after the unmerge step, so the DB, the snapshot and the backup all see
            ' unmerged rows. Building it earlier would save the merged screen layout.
            Dim dt As DataTable = GridToDataTable()

            ' ── 0-1단계: 공휴일 겹침 시 경고 리스트 작성 후 저장 중단 ──
            Try
                ' A holiday clash blocks the save. If the lookup throws, the whole check is
                ' skipped and the save goes on.
                Dim holidayTable As DataTable = EasyEduDb.Get공휴일(CInt(AppSettings.gYear))
                If holidayTable IsNot Nothing AndAlso holidayTable.Rows.Count > 0 Then
                    Dim holidaySet As New HashSet(Of String)
                    Dim holidayNames As New Dictionary(Of String, String)
                    For Each hdr As DataRow In holidayTable.Rows
                        Dim hDate As DateTime
                        If DateTime.TryParse(hdr("날짜").ToString(), hDate) Then
                            Dim hKey As String = hDate.ToString("yyyy-MM-dd")
                            holidaySet.Add(hKey)
                            ' The indexer overwrites any earlier name, so when two entries share a
                            ' date, the last one's name is shown.
                            Try : holidayNames(hKey) = hdr("휴일명").ToString().Trim() : Catch : End Try
                        End If
                    Next

                    Dim conflictList As New List(Of String)
                    For Each row As DataRow In dt.Rows
                        Dim rowDate As String = row("날짜").ToString().Trim()
                        If rowDate = "" Then Continue For
                        Dim parsed As DateTime
                        If Not DateTime.TryParse(rowDate, parsed) Then Continue For
                        Dim pKey As String = parsed.ToString("yyyy-MM-dd")
                        If holidaySet.Contains(pKey) Then
                            Dim hname As String = ""
                            If holidayNames.ContainsKey(pKey) Then hname = holidayNames(pKey)
                            conflictList.Add($"{parsed.ToString("M.d(ddd)")} - '{row("행사명").ToString()}' ↔ 공휴일 '{hname}'")
                        End If
                    Next

                    If conflictList.Count > 0 Then
                        ' 공휴일 겹침 행을 빨간색으로 표시
                        Try
                            ' This set stores keys as yyyy.MM.dd, while the clash check above uses
                            ' yyyy-MM-dd. Dots and slashes are turned into dashes before parsing.
                            holidayDates.Clear()  ' ★ DB에서 최신 공휴일 데이터로 갱신
                            For Each hRow As DataRow In holidayTable.Rows
                                Dim hDate As DateTime
                                If DateTime.TryParse(hRow("날짜").ToString().Trim.Replace(".", "-").Replace("/", "-"), hDate) Then
                                    holidayDates.Add(hDate.ToString("yyyy.MM.dd"))
                                End If
                            Next
                            If Grid.Sheets.Count > 0 Then
                                Dim sv As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
                                Dim maxRow As Integer = sv.RowCount - 1
                                For row As Integer = 1 To maxRow
                                    ReapplyWeekdayColor(sv, row)
                                Next
                            End If
                        Catch : End Try

                        EduMsg.Show(
                            "다음 행사가 공휴일과 겹칩니다 (해당 행은 빨간색으로 표시):" & Environment.NewLine & Environment.NewLine &
                            String.Join(Environment.NewLine, conflictList) & Environment.NewLine & Environment.NewLine &
                            "공휴일에는 행사를 배정할 수 없습니다. 날짜를 변경해주세요.",
                            "공휴일 충돌",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
                        Me.Cursor = Cursors.Default
                        ' Leaving here keeps the grid unmerged, leaves isDirty set and skips the
                        ' alternate-row recolour at the end of the method.
                        Exit Sub
                    End If
                End If
            Catch
                ' DB 조회 실패시 검사 생략
            End Try

            ' ── 0-2단계: 학년행사 내 중복 겹침 경고 (저장 차단X) ──
            ' 검사 로직은 DupCheck 모듈에 공용화.
            Try
                Dim hangsaHits As List(Of DevExpress.WindowsMailClient.Win.Modules.Hangsa.DupCheck.걸림) =
                    DevExpress.WindowsMailClient.Win.Modules.Hangsa.DupCheck.검사(Grid.ActiveSheet, 1, 3, 4, 5, 6, 1)
                If hangsaHits.Count > 0 Then
                    DevExpress.WindowsMailClient.Win.Modules.Hangsa.DupCheck.표시(Grid, hangsaHits, 0, COL_BIGO, True)
                End If
            Catch
                ' 검사 실패시 생략 (저장 진행 막지 않음)
            End Try

            ' ── 0-3단계: 비교과행사와 겹침 감지 (저장은 중단하지 않고 경고만) ──
            Try
                ' Nothing means the server list could not be loaded, and only a one-time notice is
                ' shown. An empty list means there is nothing to check.
                Dim overlaps = DevExpress.WindowsMailClient.Win.Modules.BigyoOverlapGuard.Load서버비교과()
                If overlaps Is Nothing Then
                    DevExpress.WindowsMailClient.Win.Services.ServerNotice.WarnOnce(
                        "100비교과겹침", "비교과행사(겹침 검사용)", "겹침 검사 없이 저장 화면을")
                ElseIf overlaps.Count > 0 Then
                    Dim conflictLines As New List(Of String)
                    For Each row As DataRow In dt.Rows
                        Dim rowDate As String = row("날짜").ToString().Trim()
                        If rowDate = "" Then Continue For
                        Dim hS As Integer = DevExpress.WindowsMailClient.Win.Modules.BigyoOverlapGuard.ParseNum(row("시작시간").ToString())
                        Dim hE As Integer = DevExpress.WindowsMailClient.Win.Modules.BigyoOverlapGuard.ParseNum(row("종료시간").ToString())
                        conflictLines.AddRange(DevExpress.WindowsMailClient.Win.Modules.BigyoOverlapGuard.Find겹침(
                            overlaps, rowDate, New Integer() {thak}, hS, hE, row("행사명").ToString()))
                    Next
                    If conflictLines.Count > 0 Then
                        EduMsg.Show(
                            "다음 학년행사가 비교과행사(보건·급식 등)와 겹칩니다." & Environment.NewLine &
                            "비교과가 우선이니 날짜·교시를 확인해 주십시오(저장은 진행됩니다):" & Environment.NewLine & Environment.NewLine &
                            String.Join(Environment.NewLine, conflictLines),
                            "비교과 겹침 경고",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Warning)
                    End If
                End If
            Catch
                ' 겹침 검사 실패시 생략 (저장 진행을 막지 않음)
            End Try

            ' ── 0-4단계: 학년행사↔교과 고정시간 충돌 체크 (고정 자동 해제) ──
            ' 행사 날짜·시간이 본 학년 교과 고정시간과 겹치면 고정을 해제한다.
            ' 충돌 창·롤백 없이 바로 해제 후, 해제 내역을 안내한다.
            pYear = AppSettings.gYear
            pHakki = hakki
            Dim pendingRelease As New List(Of Tuple(Of String, Integer))
            Try
                ' Matching fixed lessons are collected here and deleted from the DB only after
                ' ClearTimesOnConflict lets the save go on.
                Dim fixedTable As DataTable = EasyEduDb.Get교과고정시간(thak, pHakki, pYear, -1)
                If fixedTable IsNot Nothing AndAlso fixedTable.Rows.Count > 0 Then
                    Dim released As New System.Text.StringBuilder()
                    For Each row As DataRow In dt.Rows
                        Dim rowDate As String = row("날짜").ToString().Trim()
                        If rowDate = "" Then Continue For
                        Dim rowStartP As DateTime
                        If Not DateTime.TryParse(rowDate, rowStartP) Then Continue For
                        Dim rowStart As Integer = 0
                        Dim rowEnd As Integer = 0
                        Integer.TryParse(row("시작시간").ToString().Replace("교시", "").Trim(), rowStart)
                        Integer.TryParse(row("종료시간").ToString().Replace("교시", "").Trim(), rowEnd)
                        ' Rows whose start period is missing or not numeric are skipped.
                        If rowStart < 1 Then Continue For
                        ' A missing end is treated as the start, so an event starting at period 3
                        ' with no end covers only period 3.
                        If rowEnd < rowStart Then rowEnd = rowStart
                        For Each fixRow As DataRow In fixedTable.Rows
                            Dim fixDateStr As String = fixRow("날짜").ToString().Trim()
                            Dim fixDate As DateTime
                            If Not DateTime.TryParse(fixDateStr, fixDate) Then Continue For
                            ' 같은 날짜
                            If fixDate.ToString("yyyy-MM-dd") <> rowStartP.ToString("yyyy-MM-dd") Then Continue For
                            Dim fixPeriod As Integer = Convert.ToInt32(fixRow("교시"))
                            ' 행사 시간대에 포함되면 고정 해제
                            If fixPeriod >= rowStart AndAlso fixPeriod <= rowEnd Then
                                released.AppendLine(
                                    $"  {rowStartP.ToString("M.d")} {fixPeriod}교시 " &
                                    $"[{row("행사명").ToString()}] ↔ 고정[{fixRow("과목").ToString()}] → 고정 해제")
                                pendingRelease.Add(Tuple.Create(fixDateStr, fixPeriod))
                            End If
                        Next
                    Next
                    If released.Length > 0 Then
                        ' 사용자 안내 — 해제 내역
                        EduMsg.Show(
                            "행사와 겹치는 고정시간이 자동 해제되었습니다:" & Environment.NewLine & Environment.NewLine &
                            released.ToString(),
                            "행사↔고정 충돌 해제",
                            MessageBoxButtons.OK,
                            MessageBoxIcon.Information)
                    End If
                End If
            Catch
                ' 고정 충돌 체크 실패 시 저장 진행을 막지 않음
            End Try

            ' ── 0-5단계: 시간 겹침 시 시간 제거 후 저장 차단 ──
            If ClearTimesOnConflict(dt) = False Then Exit Sub
            For Each pr As Tuple(Of String, Integer) In pendingRelease
                Try : EasyEduDb.Delete교과고정시간(thak, pHakki, pYear, pr.Item1, pr.Item2, -1) : Catch : End Try
            Next

            ' 1) SQLite DB 초기화 (최초 실행 시)
            If EasyEduDb.DbPath = "" Then
                EasyEduDb.Initialize(GetBasePath())
            End If

            ' 2) SQLite에 학년행사 저장 (메인 저장소) — 로컬 DB에는 모든 행 저장
            ' ★ 공유 대상 필터는 웹DB 업로드 직전에만 적용 ★
            EasyEduDb.Save학년행사(thak, dt)

            ' 2-b) ★ 행사 변경 신호 전달 ★
            Try
                EasyEduDb.RaiseHangsaChanged(thak)
            Catch
            End Try

            ' 2-c) ★ 열린 교육과정 편집 창은 DB에서 새로고침 (같은 창 유지) ★
            Try
                For Each f As System.Windows.Forms.Form In System.Windows.Forms.Application.OpenForms
                    If f.IsDisposed Then Continue For
                    If TypeOf f Is EduCurriculumEditForm Then
                        CType(f, EduCurriculumEditForm).RefreshFromExternal()
                        ' Only the first open curriculum edit window is refreshed.
                        Exit For
                    End If
                Next
            Catch
                ' 새로고침 실패시 생략 (저장 자체는 이미 완료)
            End Try

            ' 3) 자동 스냅샷 (Undo/Redo용)
            TakeSnapshot()

            ' 4) 웹DB 업로드 — 공유 대상 행만 골라 백그라운드로 전송 (제외 행은 건수만 집계)
            pReport = "웹 저장 중..."
            ' Clone copies the schema only. ImportRow fills a separate table, so the background
            ' upload does not share rows with dt, which this thread still reads for the footer
            ' count.
            Dim wdt = dt.Clone()
            pWebSkipped = 0
            For Each rw As DataRow In dt.Rows
                If HasShareRequired(rw) Then
                    wdt.ImportRow(rw)
                Else
                    pWebSkipped += 1
                End If
            Next
            ' The grade is copied into a local before the lambda captures it, so the task does not
            ' read the field later.
            Dim pHakNum As Integer = thak
            ' The upload is not awaited. The footer reports the text in pReport, not the upload
            ' result, and errors inside RunWebSave never reach the Catch below.
            Task.Run(Sub() RunWebSave(pHakNum, wdt))

            ' 디버그 로그 (.txt)
            Try
                Dim tempDir = IO.Path.Combine(GetBasePath(), "프로그램자료", "Temp")
                IO.Directory.CreateDirectory(tempDir)
                Dim spTemp As String = "DELETE: xSido='" & AppSettings.gCity & "' xSchool='" & AppSettings.gSchool & "' xHak='" & thak & "'" & Environment.NewLine
                ' "초등학교" is added to the school name only when it is not already there.
                spTemp = spTemp & "sido=" & AppSettings.gCity & " school=" & If(AppSettings.gSchool.EndsWith("초등학교"), AppSettings.gSchool, AppSettings.gSchool & "초등학교") & " thak=" & thak
                ' Overwritten on every save.
                IO.File.WriteAllText(IO.Path.Combine(tempDir, "_hangsa2_debug.txt"), spTemp, System.Text.Encoding.UTF8)
            Catch
            End Try

            ' SS9 백업 파일
            Try
                Dim dirSS9 As String = IO.Path.Combine(GetBasePath(), "프로그램자료", "백업", "학년행사")
                IO.Directory.CreateDirectory(dirSS9)
                ' The file name is precise to the minute, for example 3학년행사_yyyyMMdd_HHmm.ss9 for
                ' grade 3. Two saves in the same minute produce the same name.
                Dim filePath As String = IO.Path.Combine(dirSS9, thak & "학년행사_" & DateTime.Now.ToString("yyyyMMdd_HHmm") & ".ss9")
                ' The grid is still unmerged at this point, so the backup holds no date merges.
                Grid.Save(filePath, False)
            Catch
            End Try

            ' Cleared only after the local save has completed. Any early exit or exception leaves
            ' it set.
            isDirty = False
            Try
                EduToast.Show(Me, "저장되었습니다", 1500)
            Catch
            End Try
            footerLabel.Text = $"  저장 완료  |  {DateTime.Now.ToString("HH:mm:ss")}  |  {thak}학년 로컬 {dt.Rows.Count}건 + {pReport}"
            If pWebSkipped > 0 Then footerLabel.Text &= $"   ({pWebSkipped}건 제외)"

            ' 관련영역 적용/계획 합계와 미달 영역 개수를 푸터에 알림
            Dim relLinked As Boolean = (relAreaForm IsNot Nothing AndAlso Not relAreaForm.IsDisposed AndAlso relAreaForm.Visible)
            Try
                Dim relSum As DataTable = RelatedAreaService.GetStatusSummary(thak)
                If relSum IsNot Nothing AndAlso relSum.Rows.Count > 0 Then
                    Dim totalTarget As Integer = 0
                    Dim totalOn As Integer = 0
                    Dim underList As New List(Of String)
                    For Each sr As DataRow In relSum.Rows
                        Dim t As Integer = 0
                        Dim f As Integer = 0
                        Integer.TryParse(sr("계획").ToString(), t)
                        Integer.TryParse(sr("합계").ToString(), f)
                        totalTarget += t
                        totalOn += f
                        ' Only areas with a positive plan can fall short. Plan 5 with 3 applied
                        ' shows "name -2". Plan 0 never counts as short, and non-numeric values
                        ' count as 0.
                        If t > 0 AndAlso f < t Then
                            underList.Add($"{sr("영역명").ToString().Trim} -{t - f}")
                        End If
                    Next
                    Dim msg As String
                    If underList.Count = 0 Then
                        msg = $"관련영역 적용 {totalOn} / 계획 {totalTarget} · 모두 충족 ✅"
                    Else
                        msg = $"관련영역 적용 {totalOn} / 계획 {totalTarget} · 미달 {underList.Count}개 영역(오른쪽 현황 참고)"
                    End If
                    footerLabel.Text &= "  |  " & msg
                End If
            Catch
            End Try

            ' ★ 저장 후 새로고침 — 열린 관련영역 창(relAreaForm)이 있으면 동기화
            If relLinked Then
                Try
                    relAreaForm.RefreshData(thak)
                Catch
                End Try
            End If

        Catch ex As Exception
            EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
        End Try

        ' 저장 후 연두 음영 재적용
        Try
            ' Runs after both success and error, but not after any Exit Sub inside the Try.
            ReapplyAltRowColors(Grid.ActiveSheet)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 자동백업 복원 - 백업 폴더의 파일 목록을 표시
    ''' </summary>
    Private Sub RestoreFromBackup()
        Try
            ' 1) 학년행사 전용 백업 폴더 경로
            Dim dirSS9 As String = IO.Path.Combine(GetBasePath(), "프로그램자료", "백업", "학년행사")

            ' 2) 폴더 확인
            If Not IO.Directory.Exists(dirSS9) Then
                EduMsg.Show("백업 폴더가 없습니다. 먼저 저장해주세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' 3) SS9 파일 선택
            Using ofd As New OpenFileDialog()
            ofd.InitialDirectory = dirSS9
            ofd.Filter = "스프레드 백업 (*.ss9)|*.ss9"
            ofd.Title = $"{thak}학년 행사 백업 복원"

            If ofd.ShowDialog() <> DialogResult.OK Then Return

            ' 4) 복원 진행
            Me.Cursor = Cursors.WaitCursor
            ' Cleared in Finally, so it resets even when Open throws.
            isLoading = True
            Grid.Open(ofd.FileName)

            ' 5) 복원 후 그리드 설정
            SetupGrid()

            ' 6) 건수 계산
            Dim sv As FarPoint.Win.Spread.SheetView = Grid.ActiveSheet
            Dim rowCount As Integer = 0
            ' Row 0 is not data. Only rows with text in column 3 are counted.
            For r As Integer = 1 To sv.RowCount - 1
                If SafeGetText(sv, r, 3) <> "" Then rowCount += 1
            Next

            footerLabel.Text = $"  백업 복원 완료  |  {DateTime.Now.ToString("HH:mm:ss")}  |  {rowCount}건  |  {IO.Path.GetFileName(ofd.FileName)}"
            End Using
            ' The restored rows exist only in the grid until the next save, so closing will
            ' prompt.
            isDirty = True

        Catch ex As Exception
            EduMsg.Show("복원 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            Me.Cursor = Cursors.Default
            isLoading = False
        End Try
    End Sub

    ''' <summary>
    ''' 저장 확인 후 화면 닫기
    ''' Y: 저장 후 닫기
    ''' N: 저장 안 하고 닫기
    ''' C: 이 동작 취소
    ''' 편집 권한이 없으면 묻지 않고 바로 닫는다.
    ''' </summary>
    Private Sub PromptSaveAndClose()
        ' 편집 화면이 아님 — 저장 선택지 없이 바로 닫기.
        If 편집권한없음() Then Me.Close() : Return

        ' Choosing No closes the form without saving.
        If isDirty Then
            Dim result As DialogResult = EduMsg.Show(
                "변경사항을 저장하시겠습니까?",
                "저장 확인", MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            If result = DialogResult.Yes Then
                SaveData()
                If isDirty Then Return
            ElseIf result = DialogResult.Cancel Then
                Return
            End If
            ' No (저장 안 함) → 바로 닫기
        End If

        Me.Close()
    End Sub

    ' === 행 추가/삭제/스타일 ===

    Private Sub AddRow()
        If Grid.Sheets.Count = 0 Then Return
        Dim sv As SheetView = Grid.ActiveSheet
        Dim row As Integer = sv.ActiveRowIndex

        ' With no data row active, the new row goes after the last row. It never goes above row 1,
        ' so row 0 is never moved.
        If row < 1 Then
            row = sv.RowCount - 1 ' 데이터 마지막 행
            If row < 1 Then row = 1
        End If

        ' The new row is inserted directly below the active row, so active row 4 gives a new row
        ' at 5.
        Dim insertAt As Integer = row + 1
        If insertAt > sv.RowCount Then insertAt = sv.RowCount
        sv.AddRows(insertAt, 1)                    ' 선택된 행 바로 밑 한 줄
        sv.Rows(insertAt).Height = 30F
        ApplyRowStyle(sv, insertAt)
        ' Inserting shifts every row below, so the sequence numbers and stripes are redone.
        RenumberHangsaSeq(sv)
        ReapplyAltRowColors(sv)
        ' Row indices have shifted, so the stored block no longer points at the right rows.
        _relLastBlock = Nothing  ' 자동확인 블록 리셋
        Try : sv.SetActiveCell(insertAt, 1) : Catch : End Try
        isDirty = True
        TakeSnapshot()
    End Sub

    Private Sub DeleteRow()
        If Grid.Sheets.Count = 0 Then Return
        Dim sv As SheetView = Grid.ActiveSheet
        Dim row As Integer = sv.ActiveRowIndex

        ' ★ 다중 행 선택 지원
        Dim selRange As Tuple(Of Integer, Integer) = 선택행범위(sv)
        ' More than one selected row needs a confirmation. A single row is deleted without asking.
        If selRange.Item2 > 1 Then
            If EduMsg.Show($"선택한 {selRange.Item2}개 행을 삭제하시겠습니까?", "행 삭제",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
            sv.RemoveRows(selRange.Item1, selRange.Item2)
            RenumberHangsaSeq(sv)
            ReapplyAltRowColors(sv)
            _relLastBlock = Nothing
            isDirty = True
            TakeSnapshot()
            Return
        End If

        ' 단일 행
        If row < 1 Then
            EduMsg.Show("삭제할 행을 선택하세요.", "알림", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        sv.RemoveRows(row, 1)
        RenumberHangsaSeq(sv)
        ReapplyAltRowColors(sv)
        _relLastBlock = Nothing  ' 자동확인 블록 리셋
        isDirty = True
        TakeSnapshot()
    End Sub

    Private Sub ApplyRowStyle(s As SheetView, r As Integer)
        ' Row 0 and indices past the end are ignored.
        If r < 1 OrElse r >= s.RowCount Then Return
        Try : s.Rows(r).Height = 30F : Catch : End Try

        ' 날짜 묶음 배경색 먼저 계산 후 전체 셀에 동일 적용
        Dim cellBg As Color = 행날짜그룹색(s, r)

        ' Columns 0 to COL_ACTIVITY all get the same group colour first. Column 0 is then
        ' overwritten with its own colour.
        For c As Integer = 0 To COL_ACTIVITY
            s.Cells(r, c).BackColor = cellBg
            s.Cells(r, c).Font = fontData
            s.Cells(r, c).VerticalAlignment = CellVerticalAlignment.Center
            s.Cells(r, c).ForeColor = Color.Black
        Next
        ' 0열: 고정열 배경색 + 순번
        s.Cells(r, 0).BackColor = frozenColBg
        ' The sequence number equals the row index, since data starts at row 1.
        s.Cells(r, 0).Value = r
        s.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center

        ' 셀타입 재설정
        SetupCellTypesForRow(s, r)
    End Sub

    ''' <summary>
    ''' 행이 속한 날짜 묶음이 2행 이상이면 묶음색, 아니면 흰색 반환
    ''' 1) 위쪽에서 가장 최근의 날짜 그룹을 찾음 (없으면 흰색)
    ''' 2) 날짜도 내용도 없는 빈 행이면 흰색
    ''' 3) 아래로 같은 날짜 또는 내용 있는 무날짜 행까지 묶음 범위 계산
    ''' </summary>
    Private Function 행날짜그룹색(s As SheetView, r As Integer) As Color
        Dim groupDate As String = ""
        Dim groupStart As Integer = 1
        Dim groupEnd As Integer
        ' Rows without a date key stay in the current group. The scan does not stop at blank rows,
        ' so a row below a gap still belongs to the last date above it.
        For i As Integer = 1 To r
            Dim dKey = 날짜그룹키(s, i)
            If dKey <> "" AndAlso dKey <> groupDate Then
                groupDate = dKey
                groupStart = i
            End If
        Next

        ' 날짜를 찾지 못하면 흰색
        If groupDate = "" Then
            Return Color.White
        ElseIf 날짜그룹키(s, r) = "" AndAlso SafeGetText(s, r, 3).Trim = "" Then
            ' 날짜도 내용도 없는 빈 행 → 흰색
            Return Color.White
        Else
            ' 같은 날짜 그룹 범위 계산
            groupEnd = r
            ' The group continues through undated rows that have content. It ends at a fully blank
            ' row or at a different date.
            For i As Integer = r + 1 To s.RowCount - 1
                Dim nextKey = 날짜그룹키(s, i)
                If nextKey = "" Then
                    ' 내용 없는 빈 행에서 묶음 종료
                    If SafeGetText(s, i, 3).Trim = "" Then Exit For
                ElseIf nextKey <> groupDate Then
                    Exit For
                End If
                groupEnd = i
            Next
            ' Rows 1–3 with the date on rows 1 and 3 and only content on row 2 form a group of 3
            ' and are coloured. A date that is alone stays white.
            If groupEnd - groupStart + 1 >= 2 Then Return dateGroupBg Else Return Color.White
        End If
    End Function

    ''' <summary>날짜 그룹 식별 키 생성 (yyyyMMdd 형식, 빈 문자열이면 "")</summary>
    Private Function 날짜그룹키(s As SheetView, r As Integer) As String
        Dim rawText = SafeGetText(s, r, 1)
        If rawText = "" Then Return ""
        Dim d As DateTime
        ' Dots and slashes become dashes before parsing, so the same date written in either style
        ' gives the same yyyyMMdd key.
        If DateTime.TryParse(rawText.Replace(".", "-").Replace("/", "-"), d) Then
            Return d.ToString("yyyyMMdd")
        End If
        ' Text that cannot be parsed is used with spaces removed, so "3월 5일" and "3월5일" fall in
        ' the same group.
        Return rawText.Replace(" ", "")
    End Function

End Class
End Namespace
