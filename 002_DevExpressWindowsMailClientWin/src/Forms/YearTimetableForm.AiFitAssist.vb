Option Strict Off
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' 요일 인덱스(0=월~4=금) → 그 요일 첫 교시의 시트 열.
    Private Const CW_창 As Integer = 17

    ' ────────────────────────────────────────────────────────────
    '  AI 자동보정 — 의미 필터 + 요일 균등화
    '  - 요일균등화         : 학급 요일(월~금)별 수업 시수를 평준화
    ' ────────────────────────────────────────────────────────────

    ''' <summary>요일별 입력칸 상태: 0=열 없음/숨김, 1=빈칸, 2=채워진칸.</summary>
    Private Function AiFitDayCellState(s As SheetView, work As Dictionary(Of String, String), r As Integer, baseCol As Integer, p As Integer) As Integer
        Dim c As Integer = baseCol + p
        ' Missing or hidden columns return 0, which is neither blank nor filled. They therefore
        ' never block a tail check or a contiguity check.
        If c >= s.ColumnCount OrElse Not s.Columns(c).Visible Then Return 0
        Dim key As String = r & "," & c
        Dim v As String
        ' A pending value in work overrides the sheet text, so every check sees the planned state
        ' and not only what is already written.
        If work.ContainsKey(key) Then v = work(key) Else v = SafeGetText(s, r, c).Trim()
        Return If(v <> "", 2, 1)
    End Function

    ''' <summary>[sl]의 요일에서 그 교시 **다음 교시가** 전부 비었는가(연속 채움의 끝인가).</summary>
    Private Function AiFitIsDayTail(s As SheetView, work As Dictionary(Of String, String), sl() As Integer) As Boolean
        Dim baseCol As Integer = dayCols(sl(2))
        ' Periods run 0 to 9. A cell is a tail when no later period on that day is filled.
        For p As Integer = sl(3) + 1 To 9
            If AiFitDayCellState(s, work, sl(0), baseCol, p) = 2 Then Return False
        Next
        Return True
    End Function

    ''' <summary>같은 요일에서 교시 p를 채워도 되나 — 비연속 빈칸 금지(불변식 4). p **이전**에 빈칸이 없어야.</summary>
    Private Function AiFitCanFillContiguous(s As SheetView, work As Dictionary(Of String, String), sl() As Integer) As Boolean
        Dim baseCol As Integer = dayCols(sl(2))
        ' Any blank before period p makes filling it leave a hole.
        For p As Integer = 0 To sl(3) - 1
            If AiFitDayCellState(s, work, sl(0), baseCol, p) = 1 Then Return False
        Next
        Return True
    End Function

    ''' <summary>AI에 보낼 과목별 기준시수(약칭, 해당 학기).</summary>
    Private Function AiFitSemKijunShort(sem As Integer) As Dictionary(Of String, Integer)
        Dim d As New Dictionary(Of String, Integer)
        Try
            For Each kv As KeyValuePair(Of String, Integer) In GetKijunHoursBySemester(sem)
                Dim skey As String = SubjectToShort(kv.Key)
                If skey = "" Then skey = AiFitKey(kv.Key)  '  약칭이 없으면 정규화 이름
                If skey = "" Then Continue For
                '  환경변수 LANLENIX_AIHAK_OLD=0이면 "학" 과목을 AI 기준에서 뺀다.
                If skey = "학" AndAlso Environment.GetEnvironmentVariable("LANLENIX_AIHAK_OLD") = "0" Then Continue For
                ' Different full names that map to the same short key add their hours together.
                If d.ContainsKey(skey) Then d(skey) += kv.Value Else d(skey) = kv.Value
            Next
        Catch
        End Try
        Return d
    End Function

    ''' <summary>AI 전송 전 기배정 표준화 — 해당 학기 행에 적혀 있는 과목 시수를 집계한다
    '''  (저장 키는 다를 수 있어 정규화 이름(AiFitKey)으로 합산).</summary>
    Private Function AiFitCalcSemAssigned(s As SheetView, sem As Integer,
                                        lastDataRow As Integer,
                                        validSet As HashSet(Of String)) As Dictionary(Of String, Integer)
        Dim d As New Dictionary(Of String, Integer)
        ' The separator row is found once and used for every row's semester lookup.
        Dim sep As Integer = FindSem2SeparatorRow(s)
        For r As Integer = 2 To lastDataRow
            Dim rt As String = If(s.Cells(r, 0).Tag, "").ToString()
            If rt = "summary" OrElse rt = "sem2_separator" Then Continue For
            If Not GetRowSemester(s, r, sep) = sem Then Continue For
            ' Only columns 8 to 67 hold lessons, limited by the actual column count.
            For c As Integer = 8 To 67
                If Not c < s.ColumnCount Then Exit For
                Dim t As String = If(s.Cells(r, c).Tag, "").ToString()
                If Not (t <> "holiday" AndAlso t <> "eventday" AndAlso t <> "vacation" AndAlso t <> "summary") Then Continue For
                If t = "sem2_separator" Then Continue For
                Dim word As String = SafeGetText(s, r, c).Trim()
                ' Text longer than four characters is never counted as a subject.
                If word = "" OrElse word.Length > 4 Then Continue For
                If Not validSet.Contains(word) Then Continue For
                Dim skey As String = AiFitKey(word)
                If d.ContainsKey(skey) Then d(skey) += 1 Else d(skey) = 1
            Next
        Next
        Return d
    End Function


    Private Function RequestAiFitAssist(kijun As Dictionary(Of String, Integer),
                                        slots As List(Of Integer()), work As Dictionary(Of String, String), ByRef note As String) As List(Of AiFitMove)
        Dim choices As New List(Of AiFitMove)
        note = ""
        Try
            Dim s As SheetView = Spread.ActiveSheet
            ' 학기별로 기준시수와 현재(work 반영) 배정 시수의 차이(잔여 과부족)를 구한다.
            Dim outq As New Dictionary(Of String, Integer)
            Dim dsAN As Integer = AiFitLastDataRow(s)
            Dim vSet As New HashSet(Of String)(validSubjects)
            For sem As Integer = 1 To 2
                Dim kS As Dictionary(Of String, Integer) = AiFitSemKijunShort(sem)
                Dim asn As Dictionary(Of String, Integer) = AiFitCalcSemAssigned(s, sem, dsAN, vSet)
                ' Pending edits in work are applied on top of the sheet counts. A cell whose work
                ' value equals the sheet text is skipped so it is not counted twice; a changed
                ' cell takes one hour from the old subject and adds one to the new.
                For Each kv As KeyValuePair(Of String, String) In work
                    Dim pk() As String = kv.Key.Split(","c)
                    Dim ar As Integer = Integer.Parse(pk(0))
                    Dim ac As Integer = Integer.Parse(pk(1))
                    If Not AiFitRowSem(s, ar) = sem Then Continue For
                    Dim was As String = SafeGetText(s, ar, ac).Trim()
                    If was = kv.Value Then Continue For
                    If was <> "" AndAlso vSet.Contains(was) Then
                        Dim wk As String = AiFitKey(was)
                        If asn.ContainsKey(wk) Then asn(wk) -= 1
                    End If
                    If kv.Value <> "" Then
                        Dim nk As String = AiFitKey(kv.Value)
                        If Not asn.ContainsKey(nk) Then asn(nk) = 0
                        asn(nk) += 1
                    End If
                Next
                For Each kv As KeyValuePair(Of String, Integer) In kS
                    Dim cur As Integer = If(asn.ContainsKey(kv.Key), asn(kv.Key), 0)
                    ' A positive value is a surplus and a negative value is a shortfall. For
                    ' example, a standard of 34 hours with 36 assigned gives +2, which allows two
                    ' deletions.
                    Dim dd As Integer = cur - kv.Value
                    ' The key has the form "semester|short name", for example "1|국".
                    If dd <> 0 Then outq(sem & "|" & kv.Key) = dd
                Next
            Next
            ' With nothing to correct, the server is not called at all.
            If outq.Count = 0 Then
                note = "잔여 과부족이 없습니다."
                Return choices
            End If

            '  과부족과 후보 칸(slots, 현재 work 값 포함)을 AI에 보낸다.
            Dim gamyongP = New List(Of Object)    ' 과부족
            For Each kv As KeyValuePair(Of String, Integer) In outq
                gamyongP.Add(New With {.key = kv.Key, .need = kv.Value})
            Next
            Dim fillP = New List(Of Object)       ' 후보 칸
            ' Slot layout is sl(0)=row, sl(1)=column, sl(2)=day index, sl(3)=0-based period. i is
            ' the list index that the reply uses to refer back to a slot.
            For i As Integer = 0 To slots.Count - 1
                Dim sl() As Integer = slots(i)
                fillP.Add(New With {
                    .i = i, .w = AiFitWeekLabel(s, sl(0)), .d = AiFitDayNames(sl(2)), .p = sl(3) + 1,
                    .cur = work(sl(0) & "," & sl(1)), .sem = AiFitRowSem(s, sl(0))})
            Next

            ' dayLimit 3 matches the limit of three cells per subject per day enforced when
            ' inserting.
            Dim jsonOut As String = System.Text.Json.JsonSerializer.Serialize(
                New With {.needs = gamyongP, .slots = fillP, .dayLimit = 3})

            ' EduApiClient.AiFitSolve 호출
            Dim ret As String = EduApiClient.AiFitSolve(jsonOut)
            ' On Nothing, no moves are returned and the rule-engine result stands.
            If ret Is Nothing Then
                note = "서버 연결 실패 또는 AI 미설정 — 규칙엔진 결과만 유지합니다."
                Return choices
            End If
            ' ret 파싱 및 처리

            Using doc As System.Text.Json.JsonDocument = System.Text.Json.JsonDocument.Parse(ret)
                ' If "ok" or "moves" is missing, GetProperty throws, and the outer Catch turns
                ' that into the note.
                If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                    Dim msgA As String = ""
                    Try : msgA = doc.RootElement.GetProperty("msg").GetString() : Catch : End Try
                    note = "AI 보조 실패: " & msgA
                    Return choices
                End If
                For Each it As System.Text.Json.JsonElement In doc.RootElement.GetProperty("moves").EnumerateArray()
                    Dim idx As Integer = it.GetProperty("i").GetInt32()
                    ' Indices outside the slots list are ignored instead of failing.
                    If idx < 0 OrElse idx >= slots.Count Then Continue For
                    Dim aft As String = If(it.GetProperty("after").GetString(), "").Trim()
                    Dim sl() As Integer = slots(idx)
                    Dim key As String = sl(0) & "," & sl(1)
                    ' Every slot needs a key in work. The indexer throws on a missing key, and the
                    ' outer Catch then ends the whole pass.
                    Dim ws As String = work(key)

                    If aft = "" Then
                        ' [삭제] 과부족 행의 "결손(줄일)" 칸에만
                        If ws = "" Then Continue For
                        Dim ck As String = AiFitRowSem(s, sl(0)) & "|" & AiFitKey(ws)
                        ' Cells are deleted only when the key has a positive surplus.
                        If Not outq.ContainsKey(ck) OrElse outq(ck) <= 0 Then Continue For
                        ' ★ 경계 가드 — 연속 채움대의 **끝**(이후 칸이 전부 빈 칸)만 삭제
                        '   (불변식 4, 가운데 구멍 금지).
                        If Not AiFitIsDayTail(s, work, sl) Then Continue For
                        choices.Add(New AiFitMove() With {
                            .Row = sl(0), .Col = sl(1), .Week = AiFitWeekLabel(s, sl(0)),
                            .DayName = AiFitDayNames(sl(2)), .Period = sl(3) + 1,
                            .Before = ws, .After = ""})
                        ' work and outq are updated at once so later moves in the same reply see
                        ' this change. A second move can then neither overshoot the remaining
                        ' difference nor break contiguity.
                        work(key) = ""
                        outq(ck) -= 1
                    Else
                        ' [삽입] 과부족 행의 "부족(채울)" 칸에만
                        If ws <> "" Then Continue For
                        ' The subject in the reply is used as it stands. It matches only when it
                        ' equals a short key sent in needs.
                        Dim nk As String = AiFitRowSem(s, sl(0)) & "|" & aft
                        ' Cells are filled only when the key is short, which means a negative
                        ' count.
                        If Not outq.ContainsKey(nk) OrElse outq(nk) >= 0 Then Continue For
                        If 울타리까닭(sl(1)) <> "" Then Continue For              ' 울타리 칸 보호
                        '  요일당 같은 과목 3칸 이상 금지.
                        If AiFitDayCount(work, sl(0), sl(2), aft) >= 3 Then Continue For
                        If Not AiFitCanFillContiguous(s, work, sl) Then Continue For  ' 연속 채움만
                        choices.Add(New AiFitMove() With {
                            .Row = sl(0), .Col = sl(1), .Week = AiFitWeekLabel(s, sl(0)),
                            .DayName = AiFitDayNames(sl(2)), .Period = sl(3) + 1,
                            .Before = "", .After = aft})
                        work(key) = aft
                        outq(nk) += 1
                    End If
                Next
            End Using

            Dim res As New List(Of String)
            For Each kv As KeyValuePair(Of String, Integer) In outq.Where(Function(e) e.Value <> 0)
                ' For example, "2|수" with -1 becomes "2학기 수-1", and a surplus gets an explicit
                ' "+".
                res.Add(kv.Key.Replace("1|", "1학기 ").Replace("2|", "2학기 ") & If(kv.Value > 0, "+", "") & kv.Value)
            Next
            note = $"AI 보조 채택 {choices.Count}건" & If(res.Count > 0, "  |  그래도 남음: " & String.Join(", ", res), "  |  잔여 과부족 해소")
        Catch ex As Exception
            note = "AI 보조 오류: " & ex.Message
        End Try
        Return choices
    End Function


    ''' <summary>요일 균등화 — 평준화 대상 행마다, 채운 칸이 가장 많은 요일(A)의 연속 채움 끝 칸을
    '''  가장 적은 요일(B)의 연속 채움 다음 빈칸으로 한 칸씩 옮긴다(행당 최대 30회).
    '''  요일울타리가 켜져 있으면 요일별 기준 교시 대비 차이로 비교하고, 손댈요일에 지정된 요일만 대상으로 한다.
    '''  받을 요일에 같은 과목이 3칸 이상이 되거나 같은 과목이 연속 3칸이 되는 이동은 하지 않는다.
    '''  옮긴 결과는 [work]·[moves]에 기록한다.</summary>
    Private Sub AiFitLevelDays(s As SheetView, slots As List(Of Integer()), work As Dictionary(Of String, String), moves As List(Of AiFitMove), _
                               minPer As Integer, 기준요일() As Integer, 요일울타리 As Boolean,
                               손댈요일 As Dictionary(Of Integer, Boolean()),
                               levelRows As SortedSet(Of Integer))
        For Each row As Integer In levelRows ' 평준화 대상 행만
            Dim iter As Integer = 0
            ' Each iteration moves at most one cell, so a row moves at most 30 cells.
            While iter < 30
                iter += 1

                Dim cnt() As Integer = New Integer(4) {}        ' 요일별 현재 채운 수
                Dim gap() As Integer = New Integer(4) {}        ' 기준교시 켜면 "현재−기준", 아니면 현재값
                For di As Integer = 0 To 4
                    cnt(di) = AiFitDayFilledCount(s, work, row, di)
                    ' With the baseline on, for example 6 filled against a baseline of 5 gives a
                    ' gap of 1. A day with a baseline of 0 falls back to its raw count.
                    gap(di) = If(요일울타리 AndAlso 기준요일(di) > 0, cnt(di) - 기준요일(di), cnt(di))
                Next

                ' A = 수업이 가장 많은 요일(gap 최대), B = 수업이 가장 적은 요일(gap 최소). A → B로 이동한다.
                '  손댈요일에 없는 요일은 대상에서 제외한다.
                Dim iHi As Integer = -1, iLo As Integer = -1
                For di As Integer = 0 To 4
                    ' A row without an entry in 손댈요일 has no eligible days, so the loop below
                    ' leaves iHi at -1 and the row ends.
                    If Not (손댈요일.ContainsKey(row) AndAlso 손댈요일(row)(di)) Then Continue For
                    ' Strict comparisons mean that on a tie the earliest weekday wins.
                    If iHi < 0 OrElse gap(di) > gap(iHi) Then iHi = di
                    If iLo < 0 OrElse gap(di) < gap(iLo) Then iLo = di
                Next
                ' 대상 요일이 없거나, 이미 균등(gap 차이 ≤1)하면 이 행은 끝.
                If iHi < 0 OrElse iLo < 0 Then Exit While
                ' Moving one cell changes the gap between A and B by 2, so a difference of 1 would
                ' only swap which day is longer; that is why the loop stops at ≤1.
                If gap(iHi) - gap(iLo) <= 1 Then Exit While
                ' A day is never reduced below minPer filled periods.
                If cnt(iHi) <= minPer Then Exit While         ' A요일 수업이 minPer 이하면 옮길 수업이 없음

                ' 옮길 칸 = A요일에서 채운 칸 중 **연속 채움의 끝**인 칸, 그중 가장 뒤 교시.
                Dim fromSl As Integer() = Nothing
                For Each sl As Integer() In slots
                    If sl(0) <> row OrElse sl(2) <> iHi Then Continue For
                    If work(sl(0) & "," & sl(1)) = "" Then Continue For
                    If Not AiFitIsDayTail(s, work, sl) Then Continue For   ' 연속 채움의 마지막만
                    ' Among the tail cells, the latest period is chosen.
                    If fromSl Is Nothing OrElse sl(3) > fromSl(3) Then fromSl = sl
                Next
                ' 받을 칸 = B요일에서 **앞에 빈칸이 없는** 빈 칸, 그중 가장 앞 교시(연속 빈칸 금지).
                Dim toSl As Integer() = Nothing
                For Each sl As Integer() In slots
                    If sl(0) <> row OrElse sl(2) <> iLo Then Continue For
                    If work(sl(0) & "," & sl(1)) <> "" Then Continue For   ' 빈 칸만
                    If 울타리까닭(sl(1)) <> "" Then Continue For           ' 울타리 칸은 제외
                    If Not AiFitCanFillContiguous(s, work, sl) Then Continue For
                    ' Among the eligible blanks, the earliest period is chosen.
                    If toSl Is Nothing OrElse sl(3) < toSl(3) Then toSl = sl
                Next

                If fromSl Is Nothing OrElse toSl Is Nothing Then Exit While

                Dim subj As String = work(fromSl(0) & "," & fromSl(1))
                ' ★ (3↑ 제한) 옮긴 뒤 받을 요일에 그 과목이 3칸 이상이 되면 중단한다.
                If AiFitDayCount(work, toSl(0), toSl(2), AiFitKey(subj)) >= 3 Then Exit While
                ' ★(불변식 7) 같은 과목 연속 3칸 금지: 받을 칸에 넣으면 그 과목이 연속 3칸이 되면 중단한다.
                If AiFitWouldRun3(s, work, toSl(0), toSl(2), toSl(3), AiFitKey(subj)) Then Exit While

                ' The target cell is recorded before the source cell, as two separate moves.
                moves.Add(New AiFitMove() With {
                    .Row = toSl(0), .Col = toSl(1), .Week = AiFitWeekLabel(s, toSl(0)),
                    .DayName = AiFitDayNames(toSl(2)), .Period = toSl(3) + 1,
                    .Before = "", .After = subj, .Note = "★평준화",
                    .Why = String.Format("{0}요일이 길고 {1}요일이 짧아 한 칸 옮겼습니다", AiFitDayNames(iHi), AiFitDayNames(iLo)) & If(요일울타리, " — 요일별 기준 교시(급식)에 맞춥니다", "")})
                moves.Add(New AiFitMove() With {
                    .Row = fromSl(0), .Col = fromSl(1), .Week = AiFitWeekLabel(s, fromSl(0)),
                    .DayName = AiFitDayNames(fromSl(2)), .Period = fromSl(3) + 1,
                    .Before = subj, .After = "", .Note = "★평준화"})
                ' Updating work here is what makes the next iteration recount with this move
                ' included.
                work(toSl(0) & "," & toSl(1)) = subj
                work(fromSl(0) & "," & fromSl(1)) = ""
            End While
        Next
    End Sub

    ''' <summary>work(임시 맵) 기준으로 한 행의 특정 요일(0=월~4=금)에 채워진 교시 수(숨김 열 제외).</summary>
    Private Function AiFitDayFilledCount(s As SheetView, work As Dictionary(Of String, String), row As Integer, dayIdx As Integer) As Integer
        Dim baseCol As Integer = dayCols(dayIdx)
        Dim cnt As Integer = 0
        ' Each day has ten period columns starting at its dayCols entry.
        For p As Integer = 0 To 9
            If AiFitDayCellState(s, work, row, baseCol, p) = 2 Then cnt += 1
        Next
        Return cnt
    End Function


    ''' <summary>현재 work 기준 한 행의 특정 요일에서 과목 [subj]가 차지하는 칸 수.
    '''  요일당 같은 과목 3칸 이상을 막는 가드에 쓴다.</summary>
    Private Function AiFitDayCount(work As Dictionary(Of String, String), row As Integer, dayIdx As Integer, subj As String) As Integer
        Dim cnt As Integer = 0
        Dim baseCol As Integer = dayCols(dayIdx)
        For p As Integer = 0 To 9
            ' Only entries in work are counted and the sheet text is not read. subj must already
            ' be normalized with AiFitKey.
            Dim key As String = row & "," & (baseCol + p)
            If work.ContainsKey(key) AndAlso work(key) <> "" AndAlso AiFitKey(work(key)) = subj Then cnt += 1
        Next
        Return cnt
    End Function

    ''' <summary>건강진단 버튼 본체 — 진단 결과를 창에 보여 주기만 한다.
    '''  (자동 수정은 하지 않는다. 고치려면 [인공지능 정렬]을 누르면 된다.)</summary>
    Private Sub Run건강진단()
        Dim reaction As String
        ' On failure only a warning is shown and no dialog opens.
        Try : reaction = 건강진단하기()
        Catch ex As Exception : EduMsg.Show("건강진단 오류: " & ex.Message, "시간표 건강진단", MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
        End Try

        Using d As New DevExpress.XtraEditors.XtraForm()
            d.Text = "시간표 건강진단 — " & thak & "학년 " & tban & "반"
            d.StartPosition = FormStartPosition.CenterParent
            d.ClientSize = New Size(900, 620)
            d.MinimizeBox = False : d.MaximizeBox = False

            Dim txt As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, _
                .ScrollBars = ScrollBars.Vertical, .Font = New Font("맑은 고딕", 10), .BorderStyle = BorderStyle.None, _
                .Text = reaction, .BackColor = Color.White}
            Dim bottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 50, .BackColor = Color.White}
            ' 900 − 116 = 784, so the 96-pixel button ends 20 pixels from the right edge.
            Dim btnClose As New SimpleButton With {.Text = "닫기", .Size = New Size(96, 32), _
                .Location = New Point(d.ClientSize.Width - 116, 9)}
            btnClose.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
            AddHandler btnClose.Click, Sub() d.Close()
            Dim hint As New Label With {.AutoSize = True, .Location = New Point(16, 17), _
                .ForeColor = Color.FromArgb(120, 130, 140), _
                .Text = "짚어 주기만 합니다 — 고치려면 [인공지능 정렬]을 누르세요."}
            bottom.Controls.AddRange(New Control() {hint, btnClose})
            ' txt is added before bottom so the docking layout places the bottom panel first and
            ' the Fill text box takes only the remaining area instead of covering the panel.
            d.Controls.Add(txt) : d.Controls.Add(bottom)

            d.ShowDialog(Me)
        End Using
    End Sub

End Class
End Namespace
