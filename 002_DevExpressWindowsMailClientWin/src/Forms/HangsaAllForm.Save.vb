' Saves the school-wide event grid, a FarPoint Spread sheet whose row 0 is never read, since every
' row loop starts at 1. SaveData runs the steps in a fixed order: tidy the rows, then
' ValidateBeforeSave, then ClearTimesOnConflict060 (which the user can cancel), then the
' non-blocking Warn비교과겹침, then a weekend notice. It then builds a DataTable, blocks the save if an
' event falls on a holiday, and writes to the local DB and a backup file. isDirty is the shared
' state: it is cleared only when a save completes, so 미저장있음, 지금저장, OnShareLive and
' PromptSaveAndClose read it after calling SaveData to learn whether the save went through.
Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

    Partial Public Class HangsaAllForm
        Inherits EduXtraForm

        ' ── 비공개 상수·필드 ─────────────────────────────────────────

        ' Spread 시트 컬럼 (0-based)

        ' 변경 추적


        ' ─────────────────────────────────────────────────────────────────
        ' [비교과 겹침 경고]
        '
        ' 목적: 학교전체행사 중 비교과행사(학년/학교)와 날짜·학년·시간까지
        '       겹치는 건이 있으면 저장 전 경고를 띄운다(저장은 막지 않음).
        ' ─────────────────────────────────────────────────────────────────
        Private Sub Warn비교과겹침()
            ' Every exception in this check is swallowed, so a failing lookup never stops
            ' SaveData, which calls this only as a warning step.
            Try
                Dim rows = Win.Modules.BigyoOverlapGuard.Load서버비교과()
                ' Nothing means the server list could not be loaded, so a notice is raised through
                ' WarnOnce and the check is skipped; an empty list just means there is nothing to
                ' compare against.
                If rows Is Nothing Then
                    Win.Services.ServerNotice.WarnOnce("060비교과겹침", "비교과행사(겹침 검사용)", "겹침 검사 없이 저장 화면을")
                    Return
                End If
                If rows.Count = 0 Then Return

                Dim msgs As New List(Of String)
                Dim badRows As New List(Of Integer)
                Dim sheet = SpreadGrid.ActiveSheet
                ' Column 1 is the date, 3 the event name and 4 the grade text; a row counts as
                ' empty only when both name and date are blank.
                For r = 1 To sheet.RowCount - 1
                    Dim myEvent = SafeGetText(sheet, r, 3)   ' 행사명(학교)
                    Dim myDate = SafeGetText(sheet, r, 1)    ' 날짜
                    ' 빈 행은 건너뜀
                    If (myEvent Is Nothing OrElse myEvent = "") AndAlso (myDate Is Nothing OrElse myDate = "") Then Continue For

                    Dim gradeStr = SafeGetText(sheet, r, 4)  ' 적용학년
                    ' Index i stands for grade i+1; "전학년" sets all six flags, and any other text
                    ' is handed to ParseGradeNumbers. For example, flags 0 and 2 set give myGrades
                    ' = {1, 3}.
                    Dim gradeFlags(5) As Boolean
                    If gradeStr = "전학년" Then
                        For i = 0 To 5
                            gradeFlags(i) = True
                        Next
                    Else
                        ParseGradeNumbers(gradeStr, gradeFlags)
                    End If
                    Dim myGrades As New List(Of Integer)
                    For i = 0 To 5
                        If gradeFlags(i) Then myGrades.Add(i + 1)
                    Next
                    ' A row that resolves to no grade cannot overlap anything and is skipped.
                    If myGrades.Count = 0 Then Continue For

                    Dim sp = Win.Modules.BigyoOverlapGuard.ParseNum(SafeGetText(sheet, r, COL_START))
                    Dim ep = Win.Modules.BigyoOverlapGuard.ParseNum(SafeGetText(sheet, r, COL_END))
                    ' Find겹침 gets the date text, the grade list and the start and end periods
                    ' parsed by ParseNum; each row with hits adds all its messages, and badRows
                    ' stays in sheet order, so badRows(0) is the topmost row.
                    Dim hit = Win.Modules.BigyoOverlapGuard.Find겹침(rows, myDate, myGrades, sp, ep, myEvent)
                    If hit IsNot Nothing AndAlso hit.Count > 0 Then
                        msgs.AddRange(hit)
                        badRows.Add(r)
                    End If
                Next

                If msgs.Count > 0 Then
                    Try
                        ' Errors while selecting or scrolling are ignored so that the warning
                        ' dialog still appears.
                        sheet.SetActiveCell(badRows(0), 3)
                        sheet.ClearSelection()
                        For Each badRow In badRows
                            ' Each overlapping row is selected across every column, from column 0
                            ' to ColumnCount.
                            sheet.AddSelection(badRow, 0, 1, sheet.ColumnCount)
                        Next
                        SpreadGrid.ShowActiveCell(VerticalPosition.Center, HorizontalPosition.Left)
                    Catch
                    End Try
                    EduMsg.Show("학교행사가 비교과행사와 겹칩니다(저장은 진행됩니다):" & vbCrLf & String.Join(vbCrLf, msgs), "비교과 겹침 경고", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)   ' 경고만, 저장은 막지 않음
                End If
            Catch
            End Try
        End Sub

        ' ── 060 충돌 교시 자동 비움 ────────────────────────────────────────────
        ' 저장 시 수업없는날과 겹치는 *교시*를 셀에서 비운다(행 자체는 유지).
        ' 겹침 판정은 060 OverlapGuard 로 행 전체가 아닌 "겹치는 교시" 단위.
        Private Function ClearTimesOnConflict060() As Boolean
            ' Returns False only when the user cancels the dialog; it returns True when there are
            ' no conflicts, when the scan throws, or after the cells are cleared.
            Dim sheet = SpreadGrid.ActiveSheet
            Dim affected As New List(Of Integer)
            Dim sb As New StringBuilder

            Try
                For r = 1 To sheet.RowCount - 1
                    Dim eventName = SafeGetText(sheet, r, 3)   ' 행사명(학교)
                    Dim dateText = SafeGetText(sheet, r, 1)    ' 날짜
                    If eventName = "" AndAlso dateText = "" Then Continue For
                    Dim myDate As Date
                    ' Rows whose date text 날짜읽기 cannot read are skipped, as are rows with a blank
                    ' name and date.
                    If Not Win.Modules.Hangsa.OverlapGuard.날짜읽기(dateText, myDate) Then Continue For
                    Dim gradeStr = SafeGetText(sheet, r, 4)     ' 적용학년
                    Dim gradeFlags(5) As Boolean
                    If gradeStr = "전학년" Then
                        For i = 0 To 5
                            gradeFlags(i) = True
                        Next
                    Else
                        ParseGradeNumbers(gradeStr, gradeFlags)
                    End If
                    Dim sp = Win.Modules.Hangsa.OverlapGuard.교시읽기(SafeGetText(sheet, r, COL_START))
                    Dim ep = Win.Modules.Hangsa.OverlapGuard.교시읽기(SafeGetText(sheet, r, COL_END))
                    ' Only the start period is tested, so a row with a start but no end is still
                    ' checked.
                    If sp <= 0 Then Continue For                ' 시간 미입력 행은 경고 대상 아님
                    ' The key has the form "yyyy-MM-dd|start|end|trimmed name" and is passed as
                    ' the last argument of every 검사 call for this row.
                    Dim myKey As String = myDate.ToString("yyyy-MM-dd") & "|" & sp & "|" & ep & "|" & eventName.Trim()
                    Dim hits As New List(Of Win.Modules.Hangsa.OverlapGuard.걸림)
                    ' 검사 is called once per flagged grade, with grade i+1, and the results are
                    ' concatenated, so one conflict can come back once for each grade.
                    For i = 0 To 5
                        If Not gradeFlags(i) Then Continue For
                        hits.AddRange(Win.Modules.Hangsa.OverlapGuard.검사(Win.Modules.Hangsa.OverlapGuard.종류.학교행사, myDate, sp, ep, i + 1, 0, myKey))
                    Next
                    ' Only conflicts of kind "수업없는날" are kept; any other overlap kind leaves the
                    ' row untouched here.
                    hits = hits.Where(Function(x) x.갈래 = "수업없는날").ToList()
                    If hits.Count = 0 Then Continue For
                    affected.Add(r)
                    ' With sp = 2 and ep = 4 the line reads "2교시~4교시"; when ep is not greater than
                    ' sp, only "2교시" is printed.
                    sb.AppendLine("  " & myDate.ToString("M.d") & "(" & Win.Modules.Hangsa.OverlapGuard.요일한글(myDate) & ") " & sp & "교시" & If(ep > sp, "~" & ep & "교시", ""))
                    sb.AppendLine("    비웁니다 →  학교행사 「" & eventName & "」")
                    ' 사유·담당·대상·주제를 병기. 중복행 제거
                    Dim seen As New HashSet(Of String)
                    For Each h In hits
                        Dim kind As String    ' 겹친 상대 종류 한글
                        If h.갈래 = "수업없는날" Then
                            kind = "    까닭    →  수업이 없는 날 (" & h.사유 & ")"
                        Else
                            Dim who = If(h.담당 <> "", h.담당 & " · ", "") & h.대상
                            kind = "    겹친 상대 →  " & h.사유 & " 「" & h.상대 & "」" & If(h.주제 <> "", " : " & h.주제, "") & If(who.Trim() <> "", "  (" & who & ")", "")
                        End If
                        ' HashSet.Add returns False for text it already holds, so a reason
                        ' repeated across grades is printed once.
                        If seen.Add(kind) Then sb.AppendLine(kind)
                    Next
                Next
            Catch
                ' An exception throws away the partial list, nothing is cleared, and the save
                ' continues.
                Return True                                     ' 검사 불가에서 저장 막지 않음
            End Try

            If affected.Count = 0 Then Return True
            Dim msg = "겹치는 행사 " & affected.Count & "건의 교시를 비우고 저장합니다." & vbCrLf & vbCrLf _
                      & sb.ToString()
            ' Any result other than OK, including closing the dialog, stops the save.
            If EduMsg.Show(msg, "겹침 정리", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation) <> DialogResult.OK Then
                Return False                                    ' 취소: 저장 중단
            End If
            ' Only the start and end cells of each listed row are emptied, so the row and its
            ' other columns survive; a failure on one row does not stop the others.
            For Each r In affected                               ' 확인: 해당 교시만 비움
                Try
                    sheet.Cells(r, COL_START).Value = ""
                    sheet.Cells(r, COL_END).Value = ""
                Catch
                End Try
            Next
            Return True
        End Function


        ''' <summary>
        ''' Returns False at the first failing rule, after a message and after moving the active
        ''' cell to the offending column. It returns True only when every row passes; the start and
        ''' end cells are normalized first and duplicates are highlighted before the per-row checks.
        ''' </summary>
        Private Function ValidateBeforeSave() As Boolean
            Dim sheet = SpreadGrid.ActiveSheet

            For r = 1 To sheet.RowCount - 1
                NormalizeStartEnd(sheet, r)
            Next

            Try
                ' DupCheck only highlights matches through 표시; neither a hit nor an exception here
                ' blocks the save.
                Dim hits = Win.Modules.Hangsa.DupCheck.검사(sheet, 1, 3, COL_START, COL_END, COL_SUBJECT, 1)
                If hits.Count > 0 Then Win.Modules.Hangsa.DupCheck.표시(Me.SpreadGrid, hits, 0, COL_SUBJECT, True)
            Catch
            End Try

            For r = 1 To sheet.RowCount - 1
                Dim eventName = SafeGetText(sheet, r, 3)   ' 행사명
                Dim myDate = SafeGetText(sheet, r, 1)      ' 날짜
                Dim gradeStr = SafeGetText(sheet, r, 4)    ' 적용학년
                Dim subject = SafeGetText(sheet, r, 13)    ' 적용과목
                Dim area = SafeGetText(sheet, r, 14)       ' 영역
                Dim startPeriod = SafeGetText(sheet, r, 11) ' 시작시간

                ' 빈 행 건너뜀
                If (eventName Is Nothing OrElse eventName = "") AndAlso
                   (myDate Is Nothing OrElse myDate = "") AndAlso
                   (subject Is Nothing OrElse subject = "") Then Continue For

                ' 적용학년 필수 체크
                If eventName IsNot Nothing AndAlso eventName <> "" AndAlso
                   (gradeStr Is Nothing OrElse gradeStr = "") Then
                    ' A grade is required whenever an event name is present, even if no subject is
                    ' set.
                    EduMsg.Show(r & "행: 적용학년이 입력되지 않았습니다.", "적용학년 확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    sheet.SetActiveCell(r, 4)
                    Return False
                End If

                ' 창체 영역 필수 체크
                If subject = "창체" Then
                    Dim areaOk = False
                    ' Because the third test accepts any non-empty text, the net rule is that 창체
                    ' fails only when the area is blank; for example, "기타" passes and "" fails.
                    If area.StartsWith("자율") OrElse area.StartsWith("동아") OrElse area.StartsWith("진로") Then areaOk = True
                    If area.StartsWith("안전") Then areaOk = True
                    If Not areaOk AndAlso area <> "" Then areaOk = True
                    If Not areaOk Then
                        EduMsg.Show(myDate & " " & eventName & " 창체 영역을 바르게 입력하여 주십시오", "창체 입력확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        sheet.SetActiveCell(r, 14)
                        Return False
                    End If
                End If

                ' 적용과목 → 날짜 입력 여부
                If subject IsNot Nothing AndAlso subject <> "" AndAlso myDate.Length < 10 Then
                    EduMsg.Show(r & "행에 날짜가 입력되지 않았습니다. 날짜를 꼭 입력하여 주십시오", "날짜 입력확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    sheet.SetActiveCell(r, 1)
                    Return False
                End If

                ' 시작시간 입력 → 적용과목 없음 경고
                If startPeriod IsNot Nothing AndAlso startPeriod <> "" Then
                    If subject Is Nothing OrElse subject = "" Then
                        EduMsg.Show(r & "행(" & eventName & ")에 적용과목이 입력되지 않았습니다.", "적용과목 입력확인", MessageBoxButtons.OK, MessageBoxIcon.Information)
                        sheet.SetActiveCell(r, 13)
                        Return False
                    End If
                End If

                ' 교과 매칭 검사
                If subject IsNot Nothing AndAlso subject <> "" AndAlso
                   gradeStr IsNot Nothing AndAlso gradeStr <> "" Then
                    Dim gradeFlags(5) As Boolean
                    If gradeStr = "전학년" Then
                        For i = 0 To 5 : gradeFlags(i) = True : Next
                    Else
                        ParseGradeNumbers(gradeStr, gradeFlags)
                    End If
                    ' Grades 1–2, 3–4 and 5–6 form three bands. An allowed list is chosen only
                    ' when the flags fall in exactly one band; for example, "1,2" uses
                    ' subjectItemsLow, while "전학년" or grades 2 and 3 span bands and skip this
                    ' check.
                    Dim hasL = gradeFlags(0) OrElse gradeFlags(1)
                    Dim hasM = gradeFlags(2) OrElse gradeFlags(3)
                    Dim hasH = gradeFlags(4) OrElse gradeFlags(5)
                    Dim allowed As String() = Nothing
                    If hasL AndAlso Not hasM AndAlso Not hasH Then
                        allowed = Me.subjectItemsLow
                    ElseIf hasM AndAlso Not hasL AndAlso Not hasH Then
                        allowed = Me.subjectItemsMid
                    ElseIf hasH AndAlso Not hasL AndAlso Not hasM Then
                        allowed = Me.subjectItemsHigh
                    End If
                    If allowed IsNot Nothing Then
                        Dim found = False
                        For Each item In allowed
                            ' The match is an exact string comparison against the band's list.
                            If item = subject Then found = True : Exit For
                        Next
                        If Not found Then
                            EduMsg.Show(r & "행: '" & gradeStr & "'에 '" & subject & "' 과목은 사용할 수 없습니다.", "교과 매칭 오류", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            sheet.SetActiveCell(r, 13)
                            Return False
                        End If
                    End If
                End If

                ' 중복행 체크
                If r < sheet.RowCount - 1 Then
                    Dim nextMyDate = SafeGetText(sheet, r + 1, 1)
                    Dim nextEventName = SafeGetText(sheet, r + 1, 3)
                    Dim nextGrade = SafeGetText(sheet, r + 1, 4)
                    Dim nextStart = SafeGetText(sheet, r + 1, 11)
                    Dim nextEnd = SafeGetText(sheet, r + 1, 12)
                    Dim nextSubject = SafeGetText(sheet, r + 1, 13)
                    ' The check needs a date and an event name, then compares date, name, grade,
                    ' start (column 11), end (column 12) and subject; all six must be equal.
                    If myDate IsNot Nothing AndAlso myDate <> "" AndAlso
                       eventName IsNot Nothing AndAlso eventName <> "" AndAlso
                       myDate = nextMyDate AndAlso eventName = nextEventName AndAlso
                       gradeStr = nextGrade AndAlso startPeriod = nextStart AndAlso
                       SafeGetText(sheet, r, 12) = nextEnd AndAlso
                       subject = nextSubject Then
                        EduMsg.Show("행사내용이 중복되었습니다. (" & r & "행, " & (r + 1) & "행)", "중복확인", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                        sheet.SetActiveCell(r, 1)
                        Return False
                    End If
                End If
            Next

            Return True
        End Function

        ' ── 공유 — 즉시 학교에 적용(학교 공통자료, 실시간 전파) ──
        Private Sub OnShareLive()
            ' isDirty is cleared only at the end of a completed save; if it is still set, the save
            ' stopped (validation, cancel, holiday clash or error) and nothing is shared.
            SaveData()
            If isDirty Then Return
            Dim what As String = "· 지금 저장한 학교전체행사를 학교 전체에 곧바로(실시간) 적용합니다." & Environment.NewLine _
                               & "· 전교 선생님에게 이 학교행사가 자동으로 반영됩니다." & Environment.NewLine _
                               & "· 학교 공통자료라 '담당자' 본인 또는 교무·연구 담당만 적용할 수 있습니다." & Environment.NewLine _
                               & "· 누가·언제·어디서(IP) 적용했는지 기록이 남습니다."
            ' "schoolhangsa" is the key passed to the gate; the completion message appears only
            ' when ForceShareWithGate returns True.
            If Win.Services.SchoolCommonShare.ForceShareWithGate(Me, "schoolhangsa", "학교전체행사 학교 전체 실시간 적용", "학교전체행사를 학교 전체에 실시간으로 적용할까요?", what) Then
                Win.Utils.EduMsg.Show("학교전체행사를 학교 전체에 실시간 적용했습니다.", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End Sub

#Region "공개 API — 이지에듀 프로그램 전체 통합"


        ''' <summary>
        ''' Reports unsaved changes straight from isDirty.
        ''' </summary>
        Public Overrides Function 미저장있음() As Boolean
            Return Me.isDirty
        End Function

        ''' <summary>
        ''' Returns True when SaveData completes and clears isDirty; an exception escaping SaveData
        ''' gives False, and a save that stopped early leaves isDirty set, which also gives False.
        ''' </summary>
        Public Overrides Function 지금저장() As Boolean
            Try
                Call Me.SaveData()
            Catch
                Return False
            End Try
            Return Not Me.isDirty
        End Function

        Public Overrides Function 저장이름() As String
            Return "학교행사"
        End Function

#End Region

        ' ═══════════════════════════════════════════════════════
        ' SaveData — DB 저장
        ' ═══════════════════════════════════════════════════════
        Private Sub SaveData()
            ' Colors and sorting come first, so the checks and the 순번 numbering below work on the
            ' final row order.
            ApplyDayColors()
            SortDataRows()

            ' 일요행사 병합셀로 합쳐진 두번째 날짜를 첫 행에 맞춤 (검증·겹침검증·저장 전에)
            날짜병합해제(SpreadGrid.ActiveSheet)

            ' A failed validation or a cancel returns before the wait cursor is set, leaving
            ' isDirty as it was.
            If Not ValidateBeforeSave() Then Return

            ' 060 겹침정리: 검증 후 충돌 교시를 비운 뒤 비교과 겹침 경고 → 저장
            If Not ClearTimesOnConflict060() Then Return   ' 사용자 취소: 저장 중단
            Warn비교과겹침()

            ' 토/일요행사 카운트
            Dim count토 As Integer = 0
            Dim count일 As Integer = 0
            For i = 1 To SpreadGrid.ActiveSheet.RowCount - 1
                ' Column 2 holds the weekday text; the weekend notice is informational, and the
                ' save continues after OK.
                Dim dow As String = SafeGetText(SpreadGrid.ActiveSheet, i, 2)
                If dow = "토" Then count토 += 1
                If dow = "일" Then count일 += 1
            Next
            If (count토 + count일) > 0 Then
                EduMsg.Show("토요행사 " & count토 & "개, 일요행사 " & count일 & "개를 입력하셨습니다." & vbCrLf _
                            & "확인 후 저장됩니다.", "주말 행사 안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If

            Me.Cursor = Cursors.WaitCursor

            Try
                Dim sheet = SpreadGrid.ActiveSheet

                Dim dt As New DataTable
                ' The order of the table columns does not follow the sheet: 학년1–6 come from sheet
                ' columns 5–10, times from 11–12, subject and area from 13–14, 상세 from 19, 업무부서
                ' from 20 and 비고 from 21.
                Dim colNames As String() = {"순번", "날짜", "요일", "행사명",
                    "적용학년", "시작시간", "종료시간", "적용과목",
                    "영역", "학습주제", "관련영역1", "관련영역2", "관련영역3",
                    "학년1", "학년2", "학년3", "학년4", "학년5", "학년6",
                    "상세", "비고", "업무부서"}
                For Each c In colNames
                    dt.Columns.Add(c, GetType(String))
                Next

                Dim rowCount As Integer = 0

                ' ── 로컬 DB 저장 ──
                For i = 1 To sheet.RowCount - 1
                    Dim eventName = SafeGetText(sheet, i, 3)
                    Dim myDate = SafeGetText(sheet, i, 1)

                    ' Rows with neither a name nor a date are dropped, and 순번 counts only the kept
                    ' rows, so the numbers run from 1 with no gaps.
                    If (eventName Is Nothing OrElse eventName = "") AndAlso
                       (myDate Is Nothing OrElse myDate = "") Then Continue For

                    rowCount += 1
                    Dim dr = dt.NewRow()
                    dr("순번") = rowCount.ToString()
                    dr("날짜") = myDate
                    dr("요일") = SafeGetText(sheet, i, 2)
                    dr("행사명") = eventName
                    dr("적용학년") = SafeGetText(sheet, i, 4)
                    dr("시작시간") = SafeGetText(sheet, i, 11)
                    dr("종료시간") = SafeGetText(sheet, i, 12)
                    dr("적용과목") = SafeGetText(sheet, i, 13)
                    dr("영역") = SafeGetText(sheet, i, 14)
                    dr("학습주제") = SafeGetText(sheet, i, 15)
                    dr("관련영역1") = SafeGetText(sheet, i, 16)
                    dr("관련영역2") = SafeGetText(sheet, i, 17)
                    dr("관련영역3") = SafeGetText(sheet, i, 18)
                    dr("학년1") = SafeGetText(sheet, i, 5)
                    dr("학년2") = SafeGetText(sheet, i, 6)
                    dr("학년3") = SafeGetText(sheet, i, 7)
                    dr("학년4") = SafeGetText(sheet, i, 8)
                    dr("학년5") = SafeGetText(sheet, i, 9)
                    dr("학년6") = SafeGetText(sheet, i, 10)
                    dr("상세") = SafeGetText(sheet, i, 19)
                    dr("비고") = SafeGetText(sheet, i, 21)
                    dr("업무부서") = SafeGetText(sheet, i, 20)
                    dt.Rows.Add(dr)
                Next

                ' ── 공휴일 충돌 차단 ──────────────────────────────────────
                ' 행사 날짜가 공휴일과 겹치면 저장을 막는다.
                ' 비어있거나 파싱 불가한 날짜는 건너뛴다.
                ' ────────────────────────────────────────────────────────────
                Try
                    ' ── 학년 취득 ──
                    Dim haknyun As Integer = AppSettings.gHaknyun
                    ' A grade setting outside 1–6 falls back to 1 before the holidays are loaded.
                    If haknyun < 1 OrElse haknyun > 6 Then haknyun = 1

                    Dim 공휴일DT = Win.Data.EasyEduDb.Get공휴일(haknyun)
                    If 공휴일DT IsNot Nothing AndAlso 공휴일DT.Rows.Count > 0 Then
                        Dim 공휴일셋 As New HashSet(Of String)
                        Dim 공휴일이름 As New Dictionary(Of String, String)
                        For Each dr As DataRow In 공휴일DT.Rows
                            Dim 날 As Date
                            ' Holiday dates and event dates are both reduced to yyyy-MM-dd, so two
                            ' different text forms of the same day still match.
                            If Date.TryParse(dr("날짜").ToString(), 날) Then
                                Dim key As String = 날.ToString("yyyy-MM-dd")
                                공휴일셋.Add(key)
                                ' If reading 휴일명 fails, no name is stored and the message later
                                ' shows an empty name.
                                Try : 공휴일이름(key) = dr("휴일명").ToString().Trim() : Catch : End Try
                            End If
                        Next
                        Dim 충돌알림 As New List(Of String)
                        For Each dr As DataRow In dt.Rows
                            Dim s As String = dr("날짜").ToString().Trim()
                            If s = "" Then Continue For
                            Dim d As Date
                            If Not Date.TryParse(s, d) Then Continue For
                            Dim key As String = d.ToString("yyyy-MM-dd")
                            If 공휴일셋.Contains(key) Then
                                Dim 이름 As String = ""
                                If 공휴일이름.ContainsKey(key) Then 이름 = 공휴일이름(key)
                                충돌알림.Add(String.Format("{0} - '{1}' ↔ 공휴일 '{2}'", d.ToString("M.d(ddd)"), dr("행사명").ToString(), 이름))
                            End If
                        Next
                        ' Returning here skips the DB write and leaves isDirty set; the Finally
                        ' below still runs.
                        If 충돌알림.Count > 0 Then
                            EduMsg.Show("행사가 공휴일과 겹칩니다 — 날짜를 바꿔 주세요:" & vbCrLf & String.Join(vbCrLf, 충돌알림), "공휴일 충돌", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                            Me.Cursor = Cursors.Default
                            Return
                        End If
                    End If
                Catch
                    ' 공휴일 충돌 검사 실패 시 저장 자체는 막지 않는다.
                End Try

                ' The DB path is set up from the base path only when none is set yet.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                EasyEduDb.Save학교행사(dt)

                Dim serverQueued As String = "학교 공유는 자료관리 → 학교자료 올리기에서"

                ' 백업 저장
                Try
                    ' The backup goes under 프로그램자료/백업/학교행사 with a minute-stamped name, for example
                    ' 학교전체행사_yyyyMMdd_1405.ss9 for a save at 14:05; backup errors are ignored and
                    ' do not fail the save.
                    Dim backupDir = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "백업", "학교행사")
                    Directory.CreateDirectory(backupDir)
                    Dim backupPath = Path.Combine(backupDir,
                        String.Concat("학교전체행사_", DateTime.Now.ToString("yyyyMMdd_HHmm"), ".ss9"))
                    SpreadGrid.Save(backupPath, False)
                Catch
                End Try

                ' isDirty is cleared only here, after Save학교행사 succeeds, so callers that check it
                ' learn that the DB write happened.
                isDirty = False
                footerLabel.Text = String.Format("  저장 완료  |  {0}  |  로컬 {1}건 + {2}",
                    DateTime.Now.ToString("HH:mm:ss"), rowCount, serverQueued)
                Try
                    Win.Utils.EduToast.Show(Me, "행사가 저장되었습니다", 1500)
                Catch
                End Try
                TakeSnapshot()
            Catch ex As Exception
                ' An exception before isDirty is cleared leaves the form marked as unsaved.
                EduMsg.Show("저장 오류: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                Me.Cursor = Cursors.Default
            End Try

            ' 셀채색
            Try
                ' Reached after a successful save or a caught error, but not after an earlier
                ' Return such as the holiday block.
                RestripeAllRows()
            Catch
            End Try
        End Sub

        Private Sub PromptSaveAndClose()
            ' Yes saves and then closes only if isDirty was cleared; No closes without saving;
            ' Cancel keeps the form open.
            If isDirty Then
                Dim dr = EduMsg.Show("변경사항을 저장하시겠습니까?", "저장 확인",
                                     MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)
                If dr = DialogResult.Yes Then
                    SaveData()
                    If isDirty Then Return
                ElseIf dr = DialogResult.Cancel Then
                    Return
                End If
            End If
            Me.Close()
        End Sub

    End Class
End Namespace
