Imports Connector3.DBconn
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win
Imports System.Runtime.InteropServices

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' 통차례 조회 결과 캐시
    ' 창체영역나누기 결과 요약 / 창체 총량 경고
    ' AI 시수 맞추기 후속 동작 — RunAiSisuFit이 리셋하고 읽는다.

    ''' <summary>
    ''' 창체 영역 나누기 — 자·동·진 칸을 설정(동아리·진로 시수)에 맞춰 다시 배정한다.
    ''' 화면 시수가 목표를 넘는 동·진 칸은 자율자치로 돌리고, 모자란 동아리·진로는 자율자치 칸에서 채운다.
    ''' 바꾼 칸 수를 돌려준다. 적용 못했으면 0.
    ''' </summary>
    Private Function 창체영역나누기() As Integer
        ' The summary text is cleared first, so every return below leaves either its own message
        ' or an empty one.
        _영역요약 = ""
        If Not AppSettings.gChangcheSplit Then
            _영역요약 = "통합(창) 모드 — 나누지 않음"
            Return 0
        End If
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return 0
        Dim sh = Spread.ActiveSheet

        ' Both targets stay 0 if reading the settings throws, and then the check below ends the
        ' method with no change.
        Dim targetDong As Integer = 0, targetJinro As Integer = 0
        Try
            Dim vDong = GradeAgreement.캐시값("동시수")
            ' When the cached value is empty, the grade default from 기본값 is used. Val reads only
            ' the leading number, so text with no number gives 0.
            If vDong = "" Then vDong = GradeAgreement.기본값("", thak)
            targetDong = CInt(Val(vDong))
            Dim vJinro = GradeAgreement.캐시값("진시수")
            If vJinro = "" Then vJinro = GradeAgreement.기본값("", thak)
            targetJinro = CInt(Val(vJinro))
        Catch
        End Try
        If targetDong <= 0 AndAlso targetJinro <= 0 Then
            _영역요약 = "설정에 동·진 시수 없음"
            Return 0
        End If

        ' Rows below this separator row are treated as semester 2 and all others as semester 1. A
        ' boundary under 2 puts every row in semester 1.
        Dim semBoundary = FindSem2SeparatorRow(sh)

        Dim candsZa As New List(Of Integer())
        Dim candsDong As New List(Of Integer())
        Dim candsJinro As New List(Of Integer())

        Dim initShDong As Integer = 0
        Dim initShJinro As Integer = 0

        ' Scanning starts under the two header rows. It skips summary and separator rows and rows
        ' with an empty column 2.
        For r = 2 To sh.RowCount - 1
            Dim rt = If(sh.Cells(r, 0).Tag, "").ToString
            If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
            If SafeGetText(sh, r, 2).Trim = "" Then Continue For

            Dim semNum As Integer = If(semBoundary >= 2 AndAlso r > semBoundary, 2, 1)

            For dCol = 0 To 4
                For offset = 0 To 9
                    Dim c = dayCols(dCol) + offset
                    ' A day block stops early at the sheet edge or at the 비고 column.
                    If c >= sh.ColumnCount OrElse c >= COL_BIGO Then Exit For
                    Dim t = SafeGetText(sh, r, c).Trim
                    If t <> "자" AndAlso t <> "동" AndAlso t <> "진" Then Continue For

                    ' The on-screen 동 and 진 counts are taken before the 교과들어갈수없나 and jeondam
                    ' filters. Those cells count toward the targets but are never candidates.
                    If t = "동" Then initShDong += 1
                    If t = "진" Then initShJinro += 1
                    If 교과들어갈수없나(sh, r, c) Then Continue For

                    Dim ctag = ""
                    Try
                        ctag = If(sh.Cells(r, c).Tag, "").ToString
                    Catch
                    End Try
                    ' 전담 교사 칸(Tag="jeondam")은 다시 배정하지 않는다.
                    If ctag = "jeondam" Then Continue For

                    If t = "자" Then
                        ' Each candidate holds {row, column, day index, offset in the day block,
                        ' semester}. Later steps read these elements by position.
                        candsZa.Add(New Integer() {r, c, dCol, offset, semNum})
                    ElseIf t = "동" Then
                        candsDong.Add(New Integer() {r, c, dCol, offset, semNum})
                    ElseIf t = "진" Then
                        candsJinro.Add(New Integer() {r, c, dCol, offset, semNum})
                    End If
                Next
            Next
        Next

        _영역요약 = $"후보 자{candsZa.Count}·동{candsDong.Count}·진{candsJinro.Count} / 화면 동{initShDong}·진{initShJinro} / 목표 동{targetDong}·진{targetJinro}"

        Dim applied As Integer = 0
        ' The lambda captures applied, so every conversion in every step adds to the count this
        ' method returns.
        Dim convertCell = Sub(cand As Integer(), newLabel As String)
                              sh.Cells(cand(0), cand(1)).Text = newLabel
                              applied += 1
                          End Sub

        ' 1) 목표를 넘는 동·진 칸은 아래 행부터 자율자치로 돌리고 자율자치 후보에 넣는다
        For Each pair In New Object()() {New Object() {candsDong, initShDong - targetDong}, New Object() {candsJinro, initShJinro - targetJinro}}
            Dim cellList = DirectCast(pair(0), List(Of Integer()))
            Dim excess As Integer = CInt(pair(1))
            ' Surplus cells are turned back to 자 from the bottom row up. For example, 40 on screen
            ' against a target of 34 converts the last six 동 candidates. Conversion stops early if
            ' there are fewer candidates than the surplus.
            If excess > 0 Then
                For Each cand In cellList.OrderByDescending(Function(x) x(0))
                    If excess <= 0 Then Exit For
                    convertCell(cand, "자")
                    candsZa.Add(cand)
                    excess -= 1
                Next
            End If
        Next

        ' Without 자 candidates, the method returns here with only step 1's count. The dirty flag,
        ' refresh and total check below are skipped.
        If candsZa.Count = 0 Then Return applied

        ' 2) 모자란 동아리 — 같은 요일·교시 칸을 묶어서 자율자치 칸에서 전환
        Dim remainingDong As Integer = Math.Max(0, targetDong - initShDong)
        ' Day indices are tried in the order 4, 3, 1, 0, 2, and offsets in the order 5, 4, 3, 2,
        ' 1, 0, 6, 7. Offsets 8 and 9 are left to step 3.
        Dim dayOrder As Integer() = {4, 3, 1, 0, 2}
        Dim periodOrder As Integer() = {5, 4, 3, 2, 1, 0, 6, 7}
        ' Integer arrays compare by reference. This set only works because the same array
        ' instances from candsZa are added and looked up.
        Dim picked As New HashSet(Of Integer())
        For Each period In periodOrder
            If remainingDong <= 0 Then Exit For
            For Each dayIdx In dayOrder
                If remainingDong <= 0 Then Exit For
                ' A slot is every 자 candidate at one day and offset, listed from the top row down.
                Dim slot = candsZa.Where(Function(x) x(2) = dayIdx AndAlso x(3) = period).OrderBy(Function(x) x(0)).ToList
                ' Small slots are skipped unless they can finish the job. With 3 still needed, a
                ' 3-cell slot is used. With 10 needed, it is passed over.
                If slot.Count < 4 AndAlso slot.Count < remainingDong Then Continue For
                For Each cand In slot
                    If remainingDong <= 0 Then Exit For
                    convertCell(cand, "동")
                    picked.Add(cand)
                    remainingDong -= 1
                Next
            Next
        Next

        ' 3) 그래도 모자라면 남은 자율자치 칸을 차례로 전환
        If remainingDong > 0 Then
            ' candsZa keeps scan order, then the cells from step 1 appended at the end, so
            ' leftovers are filled top-down.
            For Each cand In candsZa
                If remainingDong <= 0 Then Exit For
                If picked.Contains(cand) Then Continue For
                convertCell(cand, "동")
                picked.Add(cand)
                remainingDong -= 1
            Next
        End If

        ' 4) 모자란 진로 — 1·2학기로 나눠(1학기 올림) 고르게 배치
        Dim remainingJinro As Integer = Math.Max(0, targetJinro - initShJinro)
        ' For example, 5 missing 진 split into 3 for semester 1 and 2 for semester 2. `/` is
        ' floating division here, so the ceiling rounds up as intended.
        Dim firstHalf As Integer = CInt(Math.Ceiling(remainingJinro / 2))

        For pass = 1 To 2
            Dim quota = If(pass = 1, firstHalf, remainingJinro - firstHalf)
            If quota <= 0 Then Continue For

            Dim pool = candsZa.Where(Function(x) x(4) = pass AndAlso Not picked.Contains(x)).OrderBy(Function(x) x(0)).ToList
            If pool.Count = 0 Then Continue For

            ' Cells at offset 4 or later are used only when there are enough of them to cover the
            ' whole quota.
            Dim preferred = pool.Where(Function(x) x(3) >= 4).ToList
            Dim filteredCands = If(preferred.Count >= quota, preferred, pool)
            For i As Integer = 0 To quota - 1
                ' Picks are spread evenly through the list. For 10 cells and a quota of 3, the
                ' positions are 1, 5 and 8.
                Dim pos = CInt(Math.Floor((i + 0.5) * filteredCands.Count / quota))
                If pos >= filteredCands.Count Then pos = filteredCands.Count - 1
                Dim chosen = filteredCands(pos)
                ' Positions repeat when the quota exceeds the list size. A repeat falls back to
                ' the first unpicked cell, and the pass ends when none is left.
                If picked.Contains(chosen) Then
                    chosen = filteredCands.FirstOrDefault(Function(x) Not picked.Contains(x))
                    If chosen Is Nothing Then Exit For
                End If
                convertCell(chosen, "진")
                picked.Add(chosen)
            Next
        Next

        ' The dirty flag and the hour totals are refreshed only when some cell actually changed.
        If applied > 0 Then
            isDirty = True
            Try : UpdateWeeklyHours() : Catch : End Try
            Try : UpdateHoursSummary(False) : Catch : End Try
        End If

        ' 창체 총량 ⇔ 설정 어긋남 경고 (시트 실측치 기준)
        _창체총량어긋남 = ""
        Try
            ' A missing 자시수 cache value becomes 0 and then falls back to the grade default.
            Dim jaValue As Integer = CInt(Val(If(GradeAgreement.캐시값("자시수"), "")))
            If jaValue = 0 Then jaValue = CInt(Val(GradeAgreement.기본값("", thak)))
            Dim expected As Integer = jaValue + targetDong + targetJinro
            Dim practical As Dictionary(Of String, Integer) = CalcSubjectHours()
            Dim sheetTotal As Integer = If(practical.ContainsKey("창"), practical("창"), 0)
            ' The warning is set only when both totals are positive and differ. It compares the 창
            ' hours counted on the sheet with the three settings added together.
            If expected > 0 AndAlso sheetTotal > 0 AndAlso sheetTotal <> expected Then
                _창체총량어긋남 = $"창체 편성 총량은 {sheetTotal}시간인데, 기본설정의 영역 합은 {expected}시간입니다(자율자치 {jaValue}·동아리 {targetDong}·진로 {targetJinro})." & vbCrLf & "총량이 달라 자율자치가 설정값과 어긋납니다 — [기본시간표 → 기본설정]의 [창체 총량에 맞추기]로 정리해 주세요."
            End If
        Catch
        End Try

        Return applied
    End Function

    Private Sub BasicFitBadgeAsync()
        Try
            ' Any exception from hiding the label is ignored.
            lblBasicFitBadge.Visible = False
        Catch
        End Try
    End Sub

    Private Sub lblBasicFitBadge_Click(sender As Object, e As EventArgs) Handles lblBasicFitBadge.Click
        RunAiSisuFit()
    End Sub

    ''' <summary>
    ''' AI 시수 맞추기 — 다시 만들기 요청이 있으면 반복하고, 끝나면 기본시간표를 연다.
    ''' </summary>
    Private Sub RunAiSisuFit()
        ' Nothing runs when BlockIfRestoreView returns true.
        If BlockIfRestoreView() Then Return

        ' The base-fix flag is reset once, so a request from any pass survives to the end. The
        ' rebuild flag is reset before each pass, and the loop repeats while a pass leaves it set.
        _aiFitWantBaseFix = False
        Do
            _aiFitWantRebuild = False
            RunAiSisuFitOnce()
        Loop While _aiFitWantRebuild

        OpenBasicTimetableAfterAiFit(_aiFitWantBaseFix)
    End Sub

    '' ── AI 시수 맞추기: 사용자 UI 없이 조용히 적용 ──
    Private Sub AiFitSilentApply()
        ' The outer Try swallows every failure, so a partial run leaves whatever was already
        ' applied.
        Try
            Try
                If Spread.Sheets.Count > 0 AndAlso Spread.ActiveSheet IsNot Nothing Then
                    학자리잡기(Spread.ActiveSheet)
                End If
            Catch
            End Try
            ' 시수 적합화 계획 세우고 적용
            Dim zaLeftMap As Dictionary(Of String, Integer) = Nothing
            Dim zaPerDayMap As Dictionary(Of String, Integer) = Nothing
            Dim zaPerDayGakappaMap As Dictionary(Of String, Integer) = Nothing
            Dim zaOrderedList As List(Of String) = Nothing
            Dim zaRowMovesList As List(Of Integer()) = Nothing
            Dim zaPostApplyData As Dictionary(Of String, String) = Nothing
            ' Of the values from BuildAiFitPlan, only the move list is used in this method.
            Dim moves As List(Of AiFitMove) = BuildAiFitPlan(zaLeftMap, zaPerDayMap, zaPerDayGakappaMap, zaOrderedList, zaRowMovesList, zaPostApplyData)
            ApplyAiFitMoves(moves)
            ' 창체 영역 나누기
            Try : 창체영역나누기() : Catch : End Try
            ' 1·2학년 통합교과(바생·슬생·즐생) 학기 배치 조정
            If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit Then
                ' The rest of this block applies only to grades 1–2 with 바/슬/즐 not split. Semester
                ' targets and the current counts are taken from the sheet first.
                Dim bujangLastRow As Integer = AiFitLastDataRow(Spread.ActiveSheet)
                Dim bujangValidSet As New HashSet(Of String)(YearTimetableForm.validSubjects)
                Dim bujangSem1Kijun As Dictionary(Of String, Integer) = AiFitSemKijunShort(1)
                Dim bujangSem2Kijun As Dictionary(Of String, Integer) = AiFitSemKijunShort(2)
                Dim bujangSem1Hake As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(Spread.ActiveSheet, 1, bujangLastRow, bujangValidSet)
                Dim bujangSem2Hake As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(Spread.ActiveSheet, 2, bujangLastRow, bujangValidSet)
                ' The Dictionary constructor makes copies, so the plan receives both the live
                ' counts and a snapshot of the state before it runs.
                Dim bujangSem1HakeBefore As New Dictionary(Of String, Integer)(bujangSem1Hake)
                Dim bujangSem2HakeBefore As New Dictionary(Of String, Integer)(bujangSem2Hake)
                Dim bujangRowMoves As New List(Of Integer())
                Dim bujangDisplayMsgs As New List(Of String)
                BuildBsjTailPlan(True, bujangSem1Kijun, bujangSem2Kijun,
                 bujangSem1Hake, bujangSem2Hake, bujangSem1HakeBefore, bujangSem2HakeBefore,
                 bujangRowMoves, bujangDisplayMsgs)
                If bujangRowMoves.Count > 0 Then
                    ' The sheet is saved before any curriculum change is sent. A failed save does
                    ' not stop the sync.
                    Try : SaveToDb() : Catch : End Try
                    ' Index 0 maps to 바생, 1 to 슬생, and any other value to 즐생.
                    Dim bujangSemLbl = Function(ix As Integer) As String
                                           Return If(ix = 0, "바생", If(ix = 1, "슬생", "즐생"))
                                       End Function
                    For Each bm In bujangRowMoves
                        Try
                            ' In each move, element 0 is the semester number and elements 1 and 2
                            ' are subject indices. Element 3 is passed as is, and a fifth element
                            ' is passed when present, otherwise -1.
                            Modules.BsjCurriculumSync.심화보충교과바꾸기(
                             thak, CStr(bm(0)) & "학기", AppSettings.gYear,
                             bujangSemLbl(bm(1)), bujangSemLbl(bm(2)),
                             bm(3), False, Nothing, If(bm.Length > 4, bm(4), -1))
                        Catch
                        End Try
                    Next
                    ' After the sync, the 통차례 cache is cleared before relabelling so that stale
                    ' lookups are not reused.
                    Try : _통차례캐시.Clear() : Catch : End Try
                    Try : RelabelTong() : Catch : End Try
                    Try : UpdateHoursSummary(False) : Catch : End Try
                End If
            End If

        Catch
        End Try
    End Sub

End Class
End Namespace
