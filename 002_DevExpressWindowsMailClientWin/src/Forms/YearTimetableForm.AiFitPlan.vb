' Works out a list of proposed cell changes (AiFitMove) on the active sheet that bring each
' subject's hours toward its standard hours. The method's own steps record every change in
' cellWork, a "row,col"-keyed copy of movable cell text, and in plan, rather than writing cells.
' The steps run in a fixed order: collect movable cells; compute per-semester surplus keyed
' "sem|subject"; merge the 바/슬/즐 surplus; clear spots requested in _말제약; swap surplus into deficit
' in place; trim surplus from day tails; fill deficits in empty cells through relaxing passes;
' settle leftovers over the whole year; then level days, apply the weekly curve and break runs.
' Each later step reads the cellWork and surplus state left by the earlier ones.
Imports FarPoint.Win.Spread

Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ''' <summary>
        ''' kijun comes from GetKijunHours and assigned from CalcSubjectHours. projected is assigned
        ''' adjusted by every move in the final plan, and unresolved collects messages for the user.
        ''' When the sheet is missing, the method returns an empty plan with projected equal to
        ''' assigned.
        ''' </summary>
        Private Function BuildAiFitPlan(ByRef kijun As Dictionary(Of String, Integer), ByRef assigned As Dictionary(Of String, Integer), ByRef projected As Dictionary(Of String, Integer), ByRef unresolved As List(Of String), Optional ByRef outSlots As List(Of Integer()) = Nothing, Optional ByRef outWork As Dictionary(Of String, String) = Nothing) As List(Of AiFitMove)
            Dim plan As New List(Of AiFitMove)()
            kijun = GetKijunHours()
            Try
                ' "학" is dropped from the standard hours only when this variable is exactly "0".
                ' Any failure reading it is swallowed by the empty Catch, so kijun is then left as
                ' returned.
                If Environment.GetEnvironmentVariable("EASYEDU_AIHAK_OLD") = "0" Then kijun.Remove("학")
            Catch

            End Try
            assigned = CalcSubjectHours()
            ' Copying assigned here means the early return below still hands back a projected that
            ' equals assigned.
            projected = New Dictionary(Of String, Integer)(assigned)
            unresolved = New List(Of String)()

            If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return plan

            Dim sheet As SheetView = Spread.ActiveSheet
            ' 일반 과목만 자동 조정 대상
            Dim moveSubjects As New HashSet(Of String)(validSubjects)

            ' Scans upward from the last sheet row for the first row with text in column 1 or 2.
            ' If no row from 2 down has any, this stays 2.
            Dim lastDataRow As Integer = 2
            For r As Integer = sheet.RowCount - 1 To 2 Step -1
                If SafeGetText(sheet, r, 1) <> "" OrElse SafeGetText(sheet, r, 2) <> "" Then
                    lastDataRow = r
                    Exit For
                End If
            Next

            ' Each entry is {row, column, day index, period index}, with the period 0-based from 0
            ' to 9 and the column equal to dayCols(day) + period. The collection loops run rows
            ' bottom-up, days in AiFitDayOrder and periods 9 down to 0, so loops that take the
            ' first match in this list favour later rows and later periods.
            Dim movableCells As New List(Of Integer())()
            ' Only movable cells get a key here. The fill step later treats a predecessor column
            ' with no key as filled, not empty.
            Dim cellWork As New Dictionary(Of String, String)()

            ' 끝 교시 우선 수집 — 끝 요일 순서 적용
            For r As Integer = lastDataRow To 2 Step -1
                If Not sheet.Rows(r).Visible Then Continue For
                For Each dayIdx As Integer In AiFitDayOrder
                    ' Days listed in 손대지말요일 never enter movableCells, so no later step can swap,
                    ' clear or fill them.
                    If _말제약 IsNot Nothing AndAlso _말제약.손대지말요일.Contains(dayIdx) Then Continue For
                    Dim baseCol As Integer = dayCols(dayIdx)
                    For period As Integer = 9 To 0 Step -1
                        Dim c As Integer = baseCol + period
                        ' Columns past the sheet width and hidden columns are skipped, so periods
                        ' the sheet does not show are never used.
                        If c >= sheet.ColumnCount OrElse Not sheet.Columns(c).Visible Then Continue For
                        Dim tag As String = (If(sheet.Cells(r, c).Tag, "")).ToString()
                        ' Cells carrying any of these tags are protected and never collected,
                        ' whatever text they hold.
                        If tag = "fixed" OrElse tag = "holiday" OrElse tag = "eventday" OrElse
                           tag = "event" OrElse tag = "vacation" OrElse tag = "summary" OrElse
                           tag = "sem2_separator" OrElse
                           tag = "jeondam" OrElse tag = "jtime" OrElse tag = "ttime" Then Continue For
                        Dim txt As String = SafeGetText(sheet, r, c).Trim()
                        If txt = "휴" OrElse txt = "대" OrElse txt = "행" OrElse txt = "재" Then Continue For
                        ' Empty cells are kept as fill targets. A non-empty cell is collected only
                        ' when its exact trimmed text is in validSubjects.
                        If txt <> "" AndAlso Not moveSubjects.Contains(txt) Then Continue For
                        ' "학" cells are movable only when the environment variable is exactly "1".
                        If txt = "학" AndAlso Environment.GetEnvironmentVariable("EASYEDU_AIHAK_OLD") <> "1" Then Continue For
                        movableCells.Add(New Integer() {r, c, dayIdx, period})
                        cellWork($"{r},{c}") = txt
                    Next
                Next
            Next

            ' 끝 칸 후보를 학기별로 묶어둔다 — 학기 안에서 먼저 풀기 위해.
            Dim movableBySem As New Dictionary(Of Integer, List(Of Integer))()
            ' For each semester, collects the distinct rows that hold at least one movable cell,
            ' sorted ascending. The surplus-trimming step uses this to keep removals within the
            ' semester.
            For sem As Integer = 1 To 2
                Dim semList As New List(Of Integer)()
                Dim seenRows As New HashSet(Of Integer)()
                For Each mv As Integer() In movableCells
                    If AiFitRowSem(sheet, mv(0)) = sem AndAlso seenRows.Add(mv(0)) Then semList.Add(mv(0))
                Next
                semList.Sort()
                movableBySem(sem) = semList
            Next

            ' 학기별 초과(+)/부족(-) 시수
            Dim surplus As New Dictionary(Of String, Integer)()
            For sem As Integer = 1 To 2
                ' Only subjects present in the semester's standard hours get a surplus key, so a
                ' subject with assigned hours but no standard entry is never adjusted.
                Dim kijunS As Dictionary(Of String, Integer) = AiFitSemKijunShort(sem)
                Dim assignedS As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(sheet, sem, lastDataRow, moveSubjects)
                For Each kv In kijunS
                    Dim cur As Integer = If(assignedS.ContainsKey(kv.Key), assignedS(kv.Key), 0)
                    ' Positive means too many hours, negative means too few. For example, an
                    ' assigned 36 against a standard 34 stores +2 under "1|subject".
                    surplus($"{sem}|{kv.Key}") = cur - kv.Value
                Next
            Next

            ' 바·슬·즐은 합계로 묶어 한 과목에 몰아 둔다.
            For balPass As Integer = 1 To 2
                ' When the split setting is on, the three subjects keep separate surpluses and
                ' this whole merge is skipped.
                If AppSettings.gBaSeulJeulSplit Then Exit For
                ' balPass doubles as the semester number, so each pass merges one semester's keys.
                Dim axisSubjects As List(Of String) = {"바", "슬", "즐"}.Select(Function(s) balPass & "|" & s).Where(Function(k) surplus.ContainsKey(k)).ToList()
                ' Merging needs at least two of the three subjects to have surplus keys in that
                ' semester.
                If axisSubjects.Count < 2 Then Continue For
                Dim totalSurplus As Integer = 0
                For Each bsk As String In axisSubjects : totalSurplus += surplus(bsk) : Next
                ' The total is moved onto the subject with the largest surplus when the total is
                ' positive, or the most negative one when it is negative. For example, 바 +3, 슬 -1
                ' and 즐 0 total +2, so 바 ends at +2 and the other two at 0. A zero total leaves
                ' all three at 0.
                Dim liftSubj As String = axisSubjects(0)
                For Each bsk2 As String In axisSubjects
                    If (totalSurplus > 0 AndAlso surplus(bsk2) > surplus(liftSubj)) OrElse
                       (totalSurplus < 0 AndAlso surplus(bsk2) < surplus(liftSubj)) Then
                        liftSubj = bsk2
                    End If
                Next
                For Each bsk3 As String In axisSubjects
                    surplus(bsk3) = 0
                Next
                If totalSurplus <> 0 Then surplus(liftSubj) = totalSurplus
            Next

            ' 말로 비워 달라고 한 자리를 먼저 비운다.
            If _말제약 IsNot Nothing AndAlso _말제약.비울자리.Count > 0 Then
                ' Counts protected, non-empty cells inside the requested spots by their 보호갈래 kind,
                ' only so they can be reported. These cells are never cleared.
                Dim keptCount As New Dictionary(Of String, Integer)()
                For Each spot As Integer() In _말제약.비울자리
                    Dim spotDay As Integer = spot(0)
                    Dim spotPeriod As Integer = spot(1)
                    For r As Integer = 2 To lastDataRow
                        If Not sheet.Rows(r).Visible Then Continue For
                        For p As Integer = 0 To 9
                            ' spotPeriod is 1-based, and 0 means the whole day.
                            If spotPeriod > 0 AndAlso p <> spotPeriod - 1 Then Continue For
                            Dim c As Integer = dayCols(spotDay) + p
                            If c >= sheet.ColumnCount OrElse Not sheet.Columns(c).Visible Then Continue For
                            If SafeGetText(sheet, r, c).Trim() = "" Then Continue For
                            Dim kind As String = 보호갈래(sheet, r, c)
                            If kind = "" Then Continue For
                            keptCount(kind) = If(keptCount.ContainsKey(kind), keptCount(kind), 0) + 1
                        Next
                    Next
                    ' Clears every unprotected, non-empty movable cell in the spot and lowers that
                    ' subject's surplus by one per cell. A subject can go negative here and is
                    ' then refilled elsewhere by the fill step. A spot listed twice finds its
                    ' cells already blank and skips them.
                    For Each mv As Integer() In movableCells
                        If mv(2) <> spotDay Then Continue For
                        If spotPeriod > 0 AndAlso mv(3) <> spotPeriod - 1 Then Continue For
                        If 보호갈래(sheet, mv(0), mv(1)) <> "" Then Continue For
                        Dim beforeText As String = cellWork($"{mv(0)},{mv(1)}")
                        If beforeText = "" Then Continue For
                        Dim rowSem As Integer = AiFitRowSem(sheet, mv(0))
                        Dim semKey As String = rowSem & "|" & AiFitKey(beforeText)
                        plan.Add(New AiFitMove() With {.Row = mv(0), .Col = mv(1), .Week = AiFitWeekLabel(sheet, mv(0)), .DayName = AiFitDayNames(mv(2)), .Period = mv(3) + 1, .Before = beforeText, .After = "", .Note = "★말", .Why = $"말씀하신 대로 {AiFitDayNames(spotDay)}요일 " & If(spotPeriod > 0, spotPeriod & "교시를 ", "전체를 ") & "비웠습니다 — 이 시간은 다른 자리에 채웁니다"})
                        cellWork($"{mv(0)},{mv(1)}") = ""
                        If surplus.ContainsKey(semKey) Then surplus(semKey) -= 1
                    Next
                Next
                ' Drops the requested slots from movableCells, using the same day and period match
                ' as above, so no later swap or fill can put a subject back into them.
                movableCells.RemoveAll(Function(slot)
                                           For Each spot As Integer() In _말제약.비울자리
                                               If slot(2) = spot(0) AndAlso (spot(1) = 0 OrElse slot(3) = spot(1) - 1) Then Return True
                                           Next
                                           Return False
                                       End Function)
                If keptCount.Count > 0 Then
                    unresolved.Add("말씀하신 자리 중 " & String.Join(" · ", keptCount.OrderByDescending(Function(x) x.Value).Select(Function(x) $"{x.Key} {x.Value}칸")) & "은 그대로 두었습니다 — 손대면 안 되는 자리라 인공지능이 지우지 않습니다")
                End If
            End If

            ' 학기 안에서 남는 과목을 모자란 과목으로 그 자리에서 바꿔 채운다.
            For sem As Integer = 1 To 2
                ' Works through this semester's keys in the order AiFitAxisFirst returns, swapping
                ' one cell at a time while the subject still has a surplus.
                For Each fitKey As String In AiFitAxisFirst(surplus.Keys.Where(Function(k) k.StartsWith($"{sem}|")).ToList())
                    ' Substring(2) strips the "sem|" prefix. This relies on the semester always
                    ' being a single digit.
                    Dim fitSubject As String = fitKey.Substring(2)
                    Do While surplus(fitKey) > 0
                        Dim swapKey As String = Nothing
                        Dim axisKey As String = $"{sem}|{AiFitAxisSubject}"
                        ' The AiFitAxisSubject deficit is used first whenever it is negative.
                        ' Otherwise the most negative deficit in the semester wins; for example,
                        ' -1 and -3 pick the -3 subject.
                        If axisKey <> fitKey AndAlso surplus.ContainsKey(axisKey) AndAlso surplus(axisKey) < 0 Then
                            swapKey = axisKey
                        Else
                            For Each candidateKey As String In surplus.Keys
                                If candidateKey.StartsWith($"{sem}|") AndAlso surplus(candidateKey) < 0 Then
                                    If swapKey Is Nothing OrElse surplus(candidateKey) < surplus(swapKey) Then swapKey = candidateKey
                                End If
                            Next
                        End If
                        ' With no deficit left in the semester, the remaining surplus is handled
                        ' by the trimming step below.
                        If swapKey Is Nothing Then Exit Do
                        Dim swapSubject As String = swapKey.Substring(2)
                        Dim chain As Integer() = Nothing
                        ' Takes the first movable cell in list order that is in this semester and
                        ' holds fitSubject, that has no 울타리까닭 reason, and where the incoming
                        ' subject would appear fewer than three times that day and would not make
                        ' three in a row.
                        For Each mv As Integer() In movableCells
                            If AiFitRowSem(sheet, mv(0)) <> sem Then Continue For
                            Dim ct As String = cellWork($"{mv(0)},{mv(1)}")
                            If ct = "" OrElse AiFitKey(ct) <> fitSubject Then Continue For
                            If 울타리까닭(mv(1)) <> "" Then Continue For  ' 동아리 등 비수업 칸은 피한다
                            If AiFitDayCount(cellWork, mv(0), mv(2), swapSubject) >= 3 Then Continue For
                            If AiFitWouldRun3(sheet, cellWork, mv(0), mv(2), mv(3), swapSubject) Then Continue For
                            chain = mv
                            Exit For
                        Next
                        ' Without an eligible cell the swap stops, and any leftover surplus or
                        ' deficit falls to the later steps.
                        If chain Is Nothing Then Exit Do
                        plan.Add(New AiFitMove() With {
                            .Row = chain(0), .Col = chain(1),
                            .Week = AiFitWeekLabel(sheet, chain(0)),
                            .DayName = AiFitDayNames(chain(2)),
                            .Period = chain(3) + 1,
                            .Before = cellWork($"{chain(0)},{chain(1)}"),
                            .After = swapSubject,
                            .Why = $"{fitSubject}이(가) 남고 {swapSubject}이(가) 모자라 그 자리에서 바꿔 채웠습니다" & If(fitSubject = AiFitAxisSubject OrElse swapSubject = AiFitAxisSubject, " (국어를 축으로 — 전국 실측)", "")})
                        ' One swap moves one hour from the surplus subject to the deficit subject,
                        ' so the semester's total hours stay unchanged.
                        cellWork($"{chain(0)},{chain(1)}") = swapSubject
                        surplus(fitKey) -= 1
                        surplus(swapKey) += 1
                    Loop
                Next
            Next

            ' 하루 최소시수
            Dim minPeriods As Integer = AiFitMinPeriods

            ' 남는 과목을 끝교시에서 덜어낸다.
            For Each subjectKey As String In AiFitAxisFirst(surplus.Keys.ToList())
                ' The first character is the semester digit and the text after "|" is the subject.
                Dim semNo As Integer = Integer.Parse(subjectKey.Substring(0, 1))
                Dim subjectName As String = subjectKey.Substring(2)
                Do While surplus(subjectKey) > 0
                    Dim targetCell As Integer() = Nothing
                    Dim srcCell As Integer() = Nothing
                    ' Pass 1 keeps the daily minimum and also needs the subject to appear at least
                    ' twice that day. Pass 2 keeps only the minimum, and pass 3 drops it. Every
                    ' pass removes only a cell that AiFitIsDayTail accepts, so no gap opens
                    ' mid-day.
                    For pass As Integer = 1 To 3
                        Dim keepMinimum As Boolean = pass <= 2
                        Dim firstTry As Boolean = pass = 1
                        ' A semester with no movable rows gets an empty list, so the picker finds
                        ' nothing.
                        Dim semRows As List(Of Integer) = If(movableBySem.ContainsKey(semNo), movableBySem(semNo), New List(Of Integer)())
                        targetCell = AiFitPickRemove(sheet, movableCells, cellWork,
                            Function(cell)
                                If Not semRows.Contains(cell(0)) Then Return False
                                Dim txt As String = cellWork($"{cell(0)},{cell(1)}")
                                If txt = "" OrElse AiFitKey(txt) <> subjectName Then Return False
                                If 울타리까닭(cell(1)) <> "" Then Return False
                                If Not AiFitIsDayTail(sheet, cellWork, cell) Then Return False
                                ' With minPeriods at 4, a day already holding 4 filled periods is
                                ' skipped, since clearing one would leave 3.
                                If keepMinimum AndAlso AiFitDayFilledCount(sheet, cellWork, cell(0), cell(2)) <= minPeriods Then Return False
                                If firstTry AndAlso AiFitDayCount(cellWork, cell(0), cell(2), subjectName) < 2 Then Return False
                                Return True
                            End Function)
                        If targetCell IsNot Nothing Then Exit For
                    Next
                    ' Fallback when no tail cell qualifies. A non-tail cell of the subject takes
                    ' the text of the latest later tail cell in the same row and day, and that
                    ' tail cell is emptied. The subject loses an hour, and the moved subject keeps
                    ' its count.
                    If targetCell Is Nothing Then
                        ' 끝교시가 아니면 그날 뒤 칸을 당겨 와 구멍을 막는다.
                        For Each candidate As Integer() In movableCells
                            If AiFitRowSem(sheet, candidate(0)) <> semNo Then Continue For
                            Dim cTxt As String = cellWork($"{candidate(0)},{candidate(1)}")
                            If cTxt = "" OrElse AiFitKey(cTxt) <> subjectName Then Continue For
                            If 울타리까닭(candidate(1)) <> "" Then Continue For
                            ' The day must have more than minPeriods filled, because the pull
                            ' empties one of its cells.
                            If AiFitDayFilledCount(sheet, cellWork, candidate(0), candidate(2)) <= minPeriods Then Continue For

                            Dim laterCell As Integer() = Nothing
                            For Each nextCell As Integer() In movableCells
                                If nextCell(0) <> candidate(0) OrElse nextCell(2) <> candidate(2) Then Continue For
                                If nextCell(3) <= candidate(3) Then Continue For
                                If cellWork($"{nextCell(0)},{nextCell(1)}") = "" Then Continue For
                                If Not AiFitIsDayTail(sheet, cellWork, nextCell) Then Continue For
                                ' Rejects a later cell whose subject would make three in a row at
                                ' the candidate's earlier period.
                                If AiFitWouldRun3(sheet, cellWork, candidate(0), candidate(2), candidate(3), AiFitKey(cellWork($"{nextCell(0)},{nextCell(1)}"))) Then Continue For
                                If laterCell Is Nothing OrElse nextCell(3) > laterCell(3) Then laterCell = nextCell
                            Next

                            If laterCell IsNot Nothing Then
                                targetCell = candidate
                                srcCell = laterCell
                                Exit For
                            End If
                        Next
                    End If
                    ' When neither way works, the surplus is left for the year-wide step.
                    If targetCell Is Nothing Then Exit Do
                    If srcCell Is Nothing Then
                        plan.Add(New AiFitMove() With {.Row = targetCell(0), .Col = targetCell(1), .Week = AiFitWeekLabel(sheet, targetCell(0)), .DayName = AiFitDayNames(targetCell(2)), .Period = targetCell(3) + 1, .Before = cellWork($"{targetCell(0)},{targetCell(1)}"), .After = "", .Why = $"{subjectName}이(가) 남아 덜어냈습니다 — 그날 끝교시라 비워도 중간에 구멍이 안 생깁니다"})
                        cellWork($"{targetCell(0)},{targetCell(1)}") = ""
                    Else
                        ' The pulled text is read before either cell is overwritten, because the
                        ' pair of moves needs both the old and new values.
                        Dim moveProg As String = cellWork($"{srcCell(0)},{srcCell(1)}")
                        plan.Add(New AiFitMove() With {.Row = targetCell(0), .Col = targetCell(1), .Week = AiFitWeekLabel(sheet, targetCell(0)), .DayName = AiFitDayNames(targetCell(2)), .Period = targetCell(3) + 1, .Before = cellWork($"{targetCell(0)},{targetCell(1)}"), .After = moveProg, .Note = "★당겨서", .Why = $"{subjectName}이(가) 남았는데 이 자리가 끝교시가 아니라, 그날 뒤 칸({moveProg})을 당겨 왔습니다"})
                        plan.Add(New AiFitMove() With {.Row = srcCell(0), .Col = srcCell(1), .Week = AiFitWeekLabel(sheet, srcCell(0)), .DayName = AiFitDayNames(srcCell(2)), .Period = srcCell(3) + 1, .Before = moveProg, .After = "", .Note = "★당겨서", .Why = "앞으로 당겨 왔으니 이 끝 칸은 비웁니다 — 중간에 구멍이 안 생깁니다"})
                        cellWork($"{targetCell(0)},{targetCell(1)}") = moveProg
                        cellWork($"{srcCell(0)},{srcCell(1)}") = ""
                    End If
                    ' Both branches remove exactly one hour of subjectName, so the surplus drops
                    ' by one.
                    surplus(subjectKey) -= 1
                Loop
            Next

            ' 모자란 과목을 빈칸에 채운다 — 빈자리 많은 주부터, 앞 교시에 이어서.
            Dim weekFillCount As New Dictionary(Of Integer, Integer)()
            ' Counts fills that push a row past AiFitWeekFillCap. It feeds only the audit log.
            Dim overflowWeekCount As Integer = 0
            Dim baseDay As Integer() = AiFitBaseDay()
            Dim lockFirstDay As Boolean = AiFitDayLockOn
            ' pass4Mode is never changed below, so the second clause of lockPeriodFilter rejects
            ' period index 4 on day index 0 in every fill.
            Dim pass4Mode As Integer = 0
            Dim firstPassMode As Boolean = False
            ' The lambda captures firstPassMode and pass4Mode as variables, not as values, so it
            ' tests whatever they hold at the moment a picker calls it. Each fill pass sets
            ' firstPassMode just before calling AiFitPickFill. While firstPassMode is True, only
            ' periods below the day's base period count (baseDay(day)) pass.
            Dim lockPeriodFilter As Func(Of Integer, Integer, Boolean) =
                Function(mc As Integer, p4 As Integer) (firstPassMode AndAlso baseDay(mc) > 0 AndAlso p4 >= baseDay(mc)) OrElse
                                                       (p4 = 4 AndAlso mc = pass4Mode)
            Dim pass2Move As Integer = 0, pass3Move As Integer = 0, pass4Move As Integer = 0
            ' Holds, for each key the fill step could not finish, the text explaining why. The
            ' year-end messages reuse it.
            Dim fillState As New Dictionary(Of String, String)()

            For Each fillKey As String In AiFitAxisFirst(surplus.Keys.ToList())
                Dim semNo As Integer = Integer.Parse(fillKey.Substring(0, 1))
                Dim subjectName As String = fillKey.Substring(2)
                Do While surplus(fillKey) < 0
                    Dim targetCell As Integer() = Nothing
                    Dim usedPass As Integer = 0
                    Dim relaxed4 As Boolean = False
                    Dim outsideFence As Integer = 0
                    Dim frontEmpty As Integer = 0
                    Dim overDayLimit As Integer = 0
                    Dim blockedBySpeech As Integer = 0
                    ' Passes relax in turn. Pass 1 applies the day lock when lockFirstDay is set,
                    ' forbids three in a row and caps the subject at 3 a day. Pass 2 drops the
                    ' lock, pass 3 allows three in a row and pass 4 raises the cap to 4. The
                    ' counters reset at pass 4, so a stuck message reports only the most relaxed
                    ' pass.
                    For pass As Integer = 1 To 4
                        firstPassMode = lockFirstDay AndAlso pass = 1
                        Dim allowRun3 As Boolean = pass >= 3
                        Dim dayMax As Integer = If(pass >= 4, 4, 3)
                        relaxed4 = pass = 4
                        If relaxed4 Then
                            outsideFence = 0
                            frontEmpty = 0
                            overDayLimit = 0
                            blockedBySpeech = 0
                        End If
                        ' weekFillCount is passed to the picker so that its choice can take into
                        ' account fills already made per row.
                        targetCell = AiFitPickFill(sheet, movableCells, cellWork, weekFillCount,
                            Function(cell)
                                If AiFitRowSem(sheet, cell(0)) <> semNo Then Return False
                                If cellWork($"{cell(0)},{cell(1)}") <> "" Then Return False
                                If lockPeriodFilter(cell(2), cell(3)) Then Return False
                                If 울타리까닭(cell(1)) <> "" Then
                                    outsideFence += 1
                                    Return False
                                End If
                                If _말제약 IsNot Nothing AndAlso _말제약.손대지말요일.Contains(cell(2)) Then
                                    blockedBySpeech += 1
                                    Return False
                                End If
                                ' Period 0 is always allowed. A later period needs its previous
                                ' column to be filled in cellWork or to be absent from it, such as
                                ' a non-movable cell, so fills extend a day without leaving a gap.
                                If cell(3) > 0 Then
                                    Dim prevKey As String = $"{cell(0)},{cell(1) - 1}"
                                    If cellWork.ContainsKey(prevKey) AndAlso cellWork(prevKey) = "" Then
                                        frontEmpty += 1
                                        Return False
                                    End If
                                End If
                                If AiFitDayCount(cellWork, cell(0), cell(2), subjectName) >= dayMax Then
                                    overDayLimit += 1
                                    Return False
                                End If
                                If Not allowRun3 AndAlso AiFitWouldRun3(sheet, cellWork, cell(0), cell(2), cell(3), subjectName) Then Return False
                                Return True
                            End Function)
                        If targetCell IsNot Nothing Then
                            usedPass = pass
                            Exit For
                        End If
                    Next

                    ' With no cell in any pass, the reasons counted in pass 4 are saved under the
                    ' key. A generic message is saved when nothing was counted, and the subject is
                    ' left short.
                    If targetCell Is Nothing Then
                        Dim stuckReason As New List(Of String)
                        If outsideFence > 0 Then stuckReason.Add("울타리 밖 " & outsideFence & "곳")
                        If frontEmpty > 0 Then stuckReason.Add("앞이 비어 이어붙일 수 없음 " & frontEmpty & "곳")
                        If overDayLimit > 0 Then stuckReason.Add("하루 4회 초과 " & overDayLimit & "곳")
                        If blockedBySpeech > 0 Then stuckReason.Add("말로 막은 자리 " & blockedBySpeech & "곳")
                        fillState(fillKey) = If(stuckReason.Count > 0, "빈칸은 있으나 " & String.Join(" · ", stuckReason),
                            "울타리 안 빈 칸이 없습니다 — 기본시간표에 교시를 더하거나 학년약속을 조정해 주세요")
                        Exit Do
                    End If

                    ' A fill found in pass 1 is not counted, because only relaxed passes are
                    ' reported.
                    Select Case usedPass
                        Case 2 : pass2Move += 1
                        Case 3 : pass3Move += 1
                        Case 4 : pass4Move += 1
                    End Select
                    ' Fill counts are kept per row and checked against that row's cap. Exceeding
                    ' the cap still allows the fill and only raises overflowWeekCount.
                    weekFillCount(targetCell(0)) = If(weekFillCount.ContainsKey(targetCell(0)), weekFillCount(targetCell(0)), 0) + 1
                    If weekFillCount(targetCell(0)) > AiFitWeekFillCap(sheet, targetCell(0)) Then overflowWeekCount += 1
                    plan.Add(New AiFitMove() With {.Row = targetCell(0), .Col = targetCell(1), .Week = AiFitWeekLabel(sheet, targetCell(0)), .DayName = AiFitDayNames(targetCell(2)), .Period = targetCell(3) + 1, .Before = "", .After = subjectName, .Why = $"{subjectName}이(가) 모자라 빈 자리에 채웠습니다 — 빈자리 많은 주부터, 앞 교시에 이어서" & If(usedPass = 3, " (연속 3교시를 한 겹 풀고)", If(usedPass = 4, " (하루 4회까지 풀고)", ""))})
                    cellWork($"{targetCell(0)},{targetCell(1)}") = subjectName
                    surplus(fillKey) += 1
                Loop
            Next

            ' Only fills from passes 3 and 4 are reported, as those broke a rule that pass 2 still
            ' kept.
            If pass3Move + pass4Move > 0 Then unresolved.Add("참고: 총 시수를 맞추려 규칙을 한 겹 풀고 채운 칸 " & (pass3Move + pass4Move) & "개 (연속 3교시 허용 " & pass3Move & " · 하루 4회 " & pass4Move & ")")

            ' 학기 안에서 못 푼 어긋남은 연간 합계로 맞춘다.
            Dim yearSubjects As List(Of String) = surplus.Keys.Select(Function(k) k.Substring(2)).Distinct().ToList()
            ' Each distinct subject is checked once across both semesters.
            For Each yearSubject As String In yearSubjects
                Dim firstKey As String = "1|" & yearSubject
                Dim secondKey As String = "2|" & yearSubject
                Dim firstSurplus As Integer = If(surplus.ContainsKey(firstKey), surplus(firstKey), 0)
                Dim secondSurplus As Integer = If(surplus.ContainsKey(secondKey), surplus(secondKey), 0)
                If firstSurplus = 0 AndAlso secondSurplus = 0 Then Continue For
                ' Only the combined imbalance is corrected. For example, +2 in semester 1 and -1
                ' in semester 2 give +1, so one cell is removed anywhere in the year, with no
                ' semester restriction.
                Dim netSurplus As Integer = firstSurplus + secondSurplus
                Do While netSurplus > 0
                    Dim removeCell As Integer() = Nothing
                    ' Pass 1 keeps the daily minimum and pass 2 drops it. Both still remove only a
                    ' day-tail cell.
                    For yearPass As Integer = 1 To 2
                        Dim strictYear As Boolean = yearPass = 1
                        removeCell = AiFitPickRemove(sheet, movableCells, cellWork,
                            Function(cell)
                                Dim txt As String = cellWork($"{cell(0)},{cell(1)}")
                                If txt = "" OrElse AiFitKey(txt) <> yearSubject Then Return False
                                If 울타리까닭(cell(1)) <> "" Then Return False
                                If Not AiFitIsDayTail(sheet, cellWork, cell) Then Return False
                                If strictYear AndAlso AiFitDayFilledCount(sheet, cellWork, cell(0), cell(2)) <= minPeriods Then Return False
                                Return True
                            End Function)
                        If removeCell IsNot Nothing Then Exit For
                    Next
                    If removeCell Is Nothing Then Exit Do
                    plan.Add(New AiFitMove() With {.Row = removeCell(0), .Col = removeCell(1), .Week = AiFitWeekLabel(sheet, removeCell(0)), .DayName = AiFitDayNames(removeCell(2)), .Period = removeCell(3) + 1, .Before = cellWork($"{removeCell(0)},{removeCell(1)}"), .After = "", .Note = "★연간보정", .Why = $"학기 안에서는 못 풀어 연간으로 맞췄습니다 — {yearSubject}이(가) 한 학기에 남고 다른 학기에 모자랍니다"})
                    cellWork($"{removeCell(0)},{removeCell(1)}") = ""
                    ' The surplus is updated under the semester of the row actually changed, so
                    ' the final check sees where the hour came from.
                    Dim yearRemoveKey As String = AiFitRowSem(sheet, removeCell(0)) & "|" & yearSubject
                    surplus(yearRemoveKey) = If(surplus.ContainsKey(yearRemoveKey), surplus(yearRemoveKey), 0) - 1
                    netSurplus -= 1
                Loop
                Do While netSurplus < 0
                    Dim fillCell As Integer() = Nothing
                    ' With the lock on, pass 1 locks and checks runs, pass 2 locks without
                    ' checking runs, pass 3 checks runs unlocked and pass 4 checks neither. With
                    ' the lock off only the first two passes run, both unlocked. The daily cap
                    ' stays at 3, and none of these passes requires the previous period to be
                    ' filled.
                    For yearPass As Integer = 1 To 4
                        Dim strictFill As Boolean = yearPass = 1 OrElse yearPass = 3
                        firstPassMode = lockFirstDay AndAlso Not (yearPass > 2)
                        If yearPass >= 3 AndAlso Not lockFirstDay Then Exit For
                        fillCell = AiFitPickFill(sheet, movableCells, cellWork, weekFillCount,
                            Function(cell)
                                If cellWork($"{cell(0)},{cell(1)}") <> "" Then Return False
                                If lockPeriodFilter(cell(2), cell(3)) Then Return False
                                If 울타리까닭(cell(1)) <> "" Then Return False
                                If _말제약 IsNot Nothing AndAlso _말제약.손대지말요일.Contains(cell(2)) Then Return False
                                If AiFitDayCount(cellWork, cell(0), cell(2), yearSubject) >= 3 Then Return False
                                If strictFill AndAlso AiFitWouldRun3(sheet, cellWork, cell(0), cell(2), cell(3), yearSubject) Then Return False
                                Return True
                            End Function)
                        If fillCell IsNot Nothing Then
                            ' Fills from passes 3 and 4 are tallied in pass2Move.
                            If Not (yearPass < 3) Then pass2Move += 1
                            Exit For
                        End If
                    Next
                    If fillCell Is Nothing Then Exit Do
                    weekFillCount(fillCell(0)) = If(weekFillCount.ContainsKey(fillCell(0)), weekFillCount(fillCell(0)), 0) + 1
                    If weekFillCount(fillCell(0)) > AiFitWeekFillCap(sheet, fillCell(0)) Then overflowWeekCount += 1
                    plan.Add(New AiFitMove() With {.Row = fillCell(0), .Col = fillCell(1), .Week = AiFitWeekLabel(sheet, fillCell(0)), .DayName = AiFitDayNames(fillCell(2)), .Period = fillCell(3) + 1, .Before = "", .After = yearSubject, .Note = "★연간보정", .Why = $"학기 안에서는 못 풀어 연간으로 맞췄습니다 — {yearSubject}이(가) 이 학기에 모자랍니다"})
                    cellWork($"{fillCell(0)},{fillCell(1)}") = yearSubject
                    Dim yearFillKey As String = AiFitRowSem(sheet, fillCell(0)) & "|" & yearSubject
                    surplus(yearFillKey) = If(surplus.ContainsKey(yearFillKey), surplus(yearFillKey), 0) + 1
                    netSurplus += 1
                Loop
                firstSurplus = If(surplus.ContainsKey(firstKey), surplus(firstKey), 0)
                secondSurplus = If(surplus.ContainsKey(secondKey), surplus(secondKey), 0)
                ' A zero net with non-zero semesters means the year total matches but the split
                ' between semesters could not be fixed, which is reported separately.
                If firstSurplus + secondSurplus = 0 AndAlso (firstSurplus <> 0 OrElse secondSurplus <> 0) Then
                    unresolved.Add($"{yearSubject}: 학기 배분 어긋남(1학기 {firstSurplus:+0;-0} · 2학기 {secondSurplus:+0;-0}) — 연간 합계는 일치. 보호 칸 때문에 학기 안 조정 불가")
                ElseIf firstSurplus + secondSurplus <> 0 Then
                    ' The fill step's stored reason is preferred, and the rule summary is used
                    ' only when no reason was saved for that semester.
                    Dim ruleText As String = $"규칙(끝교시만 비우기·이어 채우기·하루 3회·연속 3교시 금지·하루 최소 {minPeriods}교시)"
                    Dim firstReason As String = If(fillState.ContainsKey("1|" & yearSubject), fillState("1|" & yearSubject), ruleText & " 안에서 옮길 칸이 없습니다")
                    Dim secondReason As String = If(fillState.ContainsKey("2|" & yearSubject), fillState("2|" & yearSubject), ruleText & " 안에서 옮길 칸이 없습니다")
                    If firstSurplus <> 0 Then unresolved.Add($"1학기 {yearSubject} {firstSurplus:+0;-0} — {firstReason}")
                    If secondSurplus <> 0 Then unresolved.Add($"2학기 {yearSubject} {secondSurplus:+0;-0} — {secondReason}")
                End If
            Next

            ' 요일 평탄화 대상 행
            Dim planRows As New HashSet(Of Integer)()
            ' Collects every row that some move in the plan touches.
            For Each planMove In plan : planRows.Add(planMove.Row) : Next
            Dim dayUsed As New Dictionary(Of Integer, Boolean())()
            For Each slot In movableCells
                ' For each row, five flags mark which day indices 0 to 4 have at least one movable
                ' cell. Day indices outside that range are ignored.
                If Not dayUsed.ContainsKey(slot(0)) Then dayUsed(slot(0)) = New Boolean(4) {}
                If slot(2) >= 0 AndAlso slot(2) <= 4 Then dayUsed(slot(0))(slot(2)) = True
            Next
            Dim levelRows As New SortedSet(Of Integer)()
            For Each slot In movableCells
                ' With the day lock on, every row with movable cells is levelled. Otherwise only
                ' rows the plan already changed are levelled.
                If lockFirstDay OrElse planRows.Contains(slot(0)) Then levelRows.Add(slot(0))
            Next
            ' Runs with the plan and cellWork as built so far, after all hour balancing is done.
            AiFitLevelDays(sheet, movableCells, cellWork, plan, minPeriods, baseDay, lockFirstDay, dayUsed, levelRows)

            Try
                ' A failure in the weekly curve becomes a message in unresolved instead of ending
                ' the method, so the plan built so far is still returned.
                ApplyWeeklyCurve(sheet, movableCells, cellWork, plan, unresolved)
            Catch curveError As Exception
                unresolved.Add("주별 단축 곡선을 못 그렸습니다 — " & curveError.Message)
            End Try

            ' The second levelling runs only with the day lock on, after the weekly curve, and
            ' always passes True for the lock.
            If lockFirstDay Then AiFitLevelDays(sheet, movableCells, cellWork, plan, minPeriods, baseDay, True, dayUsed, levelRows)

            Try
                ' Failures here are also turned into a message, so the steps already done are
                ' kept.
                AiFitBreakRuns(sheet, movableCells, cellWork, plan, unresolved)
            Catch runError As Exception
                unresolved.Add("연속 3교시를 못 풀었습니다 — " & runError.Message)
            End Try

            Try
                ' The audit text is appended to aifitrule.log in the application base directory,
                ' in UTF-8, only when this variable is exactly "1". Any error while writing is
                ' ignored.
                If Environment.GetEnvironmentVariable("EASYEDU_AIFITRULE") = "1" Then IO.File.AppendAllText(
                    IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "aifitrule.log"),
                    AiFitRuleAudit(sheet, movableCells, cellWork, plan, lastDataRow, moveSubjects, weekFillCount, overflowWeekCount) & Environment.NewLine,
                    System.Text.Encoding.UTF8)
            Catch

            End Try
            ' Rebuilt from assigned so it reflects every move, including those added by the
            ' helpers above. A Before whose key is missing is not subtracted, and an After creates
            ' its key at 0 before adding. For example, assigned X 10 with moves X→Y and ""→X gives
            ' X 10 and Y 1.
            projected = New Dictionary(Of String, Integer)(assigned)
            For Each move As AiFitMove In plan
                If move.Before <> "" Then
                    Dim subjectKey As String = AiFitKey(move.Before)
                    If projected.ContainsKey(subjectKey) Then projected(subjectKey) -= 1
                End If
                If move.After <> "" Then
                    Dim subjectKey As String = AiFitKey(move.After)
                    If Not projected.ContainsKey(subjectKey) Then projected(subjectKey) = 0
                    projected(subjectKey) += 1
                End If
            Next

            ' Hands back the final movable slot list and working text, so callers see the state
            ' after every step, including removed slots and cleared cells.
            outSlots = movableCells
            outWork = cellWork

            Return plan
        End Function

    End Class
End Namespace
