' Moves and balances the "학" cells of a timetable sheet so that they sit in at most two shared
' day/period slots. Both working functions scan the grid the same way. They read data rows from
' index 2 on and skip rows tagged "summary" or "sem2_separator" in column 0. They cover five days
' of ten period columns from dayCols, cut off at the sheet width and COL_BIGO, and act only on
' cells whose Tag is empty or "normal". Step학모으기 swaps stray 학 cells into the two busiest slots
' within the same row, while 학자리잡기 adds or removes 학 in those slots per semester toward the
' AiFitSemKijunShort target, refilling removed cells from 기본시간표과목맵; RunHakProbe writes a text
' report of where 학 cells are.
Imports Connector3
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

#Region "학 자리잡기"

    ' 요일별 시작 열 (교시 10칸)

    Private Function Step학모으기(s As FarPoint.Win.Spread.SheetView) As Integer

        ' Counts swaps made; it is returned even when an exception stops the work partway, because
        ' the Catch below is empty.
        Dim filled As Integer = 0
        Try

            ' Row, day index and period index of each eligible 학 cell found in the first scan; the
            ' moves below use these saved positions.
            Dim prevBase As New List(Of Tuple(Of Integer, Integer, Integer))

            ' Number of eligible 학 cells per slot, keyed "day|period" with both indexes 0-based.
            Dim slotCount As New Dictionary(Of String, Integer)
            For r As Integer = 2 To s.RowCount - 1
                ' A Nothing Tag is read as "", so untagged rows are treated as ordinary data rows.
                Dim cat As String = If(s.Cells(r, 0).Tag, "").ToString()
                If cat = "summary" OrElse cat = "sem2_separator" Then Continue For
                For di As Integer = 0 To 4
                    For pi As Integer = 0 To 9
                        Dim c As Integer = dayCols(di) + pi
                        If c >= s.ColumnCount OrElse c >= COL_BIGO Then Continue For
                        If SafeGetText(s, r, c).Trim() <> "학" Then Continue For
                        Dim sTag As String = ""
                        Try : sTag = If(s.Cells(r, c).Tag, "").ToString() : Catch : End Try
                        ' Cells carrying any other tag are left alone, both as sources here and as
                        ' destinations below.
                        If sTag <> "" AndAlso sTag <> "normal" Then Continue For
                        prevBase.Add(Tuple.Create(r, di, pi))
                        Dim sk As String = di & "|" & pi
                        slotCount(sk) = If(slotCount.ContainsKey(sk), slotCount(sk), 0) + 1
                    Next
                Next
            Next

            Dim targetHak As Integer = 0
            Try
                Dim g1 = AiFitSemKijunShort(1)
                Dim g2 = AiFitSemKijunShort(2)
                If g1 IsNot Nothing AndAlso g1.ContainsKey("학") Then targetHak += g1("학")
                If g2 IsNot Nothing AndAlso g2.ContainsKey("학") Then targetHak += g2("학")
            Catch : End Try

            Dim lead As New List(Of String)
            If slotCount.Count > 0 Then
                ' The two slots holding the most 학 cells become the targets, or one slot if only
                ' one was seen. Example: counts {"2|5":6, "4|6":4, "0|3":1} give lead "2|5" then
                ' "4|6".
                lead = slotCount.OrderByDescending(Function(kv) kv.Value).Take(2).Select(Function(kv) kv.Key).ToList()
            Else
                ' With no 학 on the sheet, the single target is day index 4 at period index
                ' GetActualMaxPeriod() - 1, floored at 0; prevBase is then empty, so nothing
                ' moves.
                lead.Add("4|" & Math.Max(0, GetActualMaxPeriod() - 1).ToString())
            End If

            For Each sv In prevBase
                Dim sk As String = sv.Item2 & "|" & sv.Item3

                ' Cells already in a target slot stay where they are.
                If lead.Contains(sk) Then Continue For

                Dim sr As Integer = sv.Item1
                Dim sdc As Integer = dayCols(sv.Item2) + sv.Item3

                ' Destinations are tried in lead order and only in the same row; the first
                ' acceptable one wins through Exit For.
                For Each dk As String In lead

                    Dim sp() As String = dk.Split("|"c)
                    Dim dDi As Integer = CInt(sp(0))
                    Dim dPi As Integer = CInt(sp(1))
                    Dim dc As Integer = dayCols(dDi) + dPi
                    If dc >= s.ColumnCount OrElse dc >= COL_BIGO Then Continue For

                    Dim dTxt As String = SafeGetText(s, sr, dc).Trim()
                    ' Because empty destinations are skipped, a stray 학 whose row has nothing in
                    ' either target slot keeps its place.
                    If dTxt = "" OrElse dTxt = "학" Then Continue For ' 빈칸/이미 학은 건너뜀
                    Dim dTag As String = ""
                    Try : dTag = If(s.Cells(sr, dc).Tag, "").ToString() : Catch : End Try
                    If dTag <> "" AndAlso dTag <> "normal" Then Continue For

                    ' 학 이동 (과목 보존)
                    s.Cells(sr, dc).Text = "학"
                    ' The displaced subject moves into the vacated source cell, so the row keeps
                    ' the same set of texts; only Text changes, and tags and colors stay on their
                    ' cells.
                    s.Cells(sr, sdc).Text = dTxt
                    filled += 1
                    Exit For
                Next
            Next
            Step학모으기 = filled
            Exit Function
        Catch
        End Try
        Step학모으기 = filled
    End Function
    ''' <summary>
    ''' Test entry point: runs 학자리잡기 on the active sheet, or returns 0 when there is no sheet or no
    ''' active one.
    ''' </summary>
    Friend Function RunHakPlaceForTest() As Integer
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return 0
        Return 학자리잡기(Spread.ActiveSheet)
    End Function

    Private Function 학자리잡기(s As FarPoint.Win.Spread.SheetView) As Integer

        Dim adjusted As Integer = 0
        Try

            ' Same per-slot tally as in Step학모으기, over every data row whatever its visibility or
            ' semester; it only chooses the slots, and the per-semester counts come later.
            Dim cur As New Dictionary(Of String, Integer)
            For r As Integer = 2 To s.RowCount - 1
                Dim cat As String = If(s.Cells(r, 0).Tag, "").ToString()
                If cat = "summary" OrElse cat = "sem2_separator" Then Continue For
                For di As Integer = 0 To 4
                    For pi As Integer = 0 To 9
                        Dim c As Integer = dayCols(di) + pi
                        If c >= s.ColumnCount OrElse c >= COL_BIGO Then Continue For
                        If SafeGetText(s, r, c).Trim() <> "학" Then Continue For
                        Dim sTag As String = ""
                        Try : sTag = If(s.Cells(r, c).Tag, "").ToString() : Catch : End Try
                        If sTag <> "" AndAlso sTag <> "normal" Then Continue For
                        Dim sk As String = di & "|" & pi
                        cur(sk) = If(cur.ContainsKey(sk), cur(sk), 0) + 1
                    Next
                Next
            Next

            Dim datu As New List(Of String)
            If cur.Count > 0 Then
                ' datu holds up to two "day|period" keys, busiest first; the fill and trim steps
                ' below touch only these columns.
                datu = cur.OrderByDescending(Function(kv) kv.Value).Take(2).Select(Function(kv) kv.Key).ToList()
            Else
                datu.Add("4|" & Math.Max(0, GetActualMaxPeriod() - 1).ToString())
            End If

            ' Indexed by semester number, so element 0 is unused; a target missing from
            ' AiFitSemKijunShort stays 0.
            Dim target As Integer() = New Integer(2) {}
            Try
                Dim g1 = AiFitSemKijunShort(1)
                Dim g2 = AiFitSemKijunShort(2)
                If g1 IsNot Nothing AndAlso g1.ContainsKey("학") Then target(1) = g1("학")
                If g2 IsNot Nothing AndAlso g2.ContainsKey("학") Then target(2) = g2("학")
            Catch : End Try
            ' When neither semester has a target, nothing changes and 0 is returned.
            If target(1) + target(2) <= 0 Then Return adjusted

            ' Base timetable subjects by "day|period", used to refill cells when surplus 학 is
            ' removed.
            Dim tempToActualSubj As Dictionary(Of String, String) = 기본시간표과목맵()

            For semNo As Integer = 1 To 2
                Dim tgt As Integer = target(semNo)
                Dim inSem As Integer = 0
                Dim hakRows As New List(Of Tuple(Of Integer, Integer))

                ' Rows are walked bottom up, so hakRows lists the bottom row first; both the fill
                ' order and the trim order below depend on this.
                For r As Integer = s.RowCount - 1 To 2 Step -1
                    Dim cat As String = If(s.Cells(r, 0).Tag, "").ToString()
                    If cat = "summary" OrElse cat = "sem2_separator" Then Continue For
                    If Not s.Rows(r).Visible Then Continue For
                    ' Only visible rows belonging to the semester being balanced count toward it.
                    If AiFitRowSem(s, r) <> semNo Then Continue For
                    For Each dk As String In datu
                        Dim sp() As String = dk.Split("|"c)
                        Dim di As Integer = CInt(sp(0)), pi As Integer = CInt(sp(1))
                        Dim c As Integer = dayCols(di) + pi
                        If c >= s.ColumnCount OrElse c >= COL_BIGO Then Continue For
                        Dim t As String = SafeGetText(s, r, c).Trim()
                        Dim sTag As String = ""
                        Try : sTag = If(s.Cells(r, c).Tag, "").ToString() : Catch : End Try
                        If sTag <> "" AndAlso sTag <> "normal" Then Continue For
                        If t = "학" Then inSem += 1
                        ' Every eligible cell in a datu column becomes a candidate whatever it
                        ' holds, while inSem counts only those already 학.
                        hakRows.Add(Tuple.Create(r, c))
                    Next
                Next

                If inSem < tgt Then
                    ' 부족: 학 채우기 (1=잉여 과목 칸 2=과목 칸 3=빈 칸)
                    Dim surplus As New Dictionary(Of String, Integer)
                    Try
                        ' Per-subject targets for this semester; surplus is the number of cells
                        ' holding that text in the semester's visible rows minus the target, with
                        ' a missing target counted as 0. Example: a subject in 14 cells against a
                        ' target of 12 has surplus 2.
                        Dim yearKijun As Dictionary(Of String, Integer) = AiFitSemKijunShort(semNo)
                        Dim flatA As New Dictionary(Of String, Integer)
                        For rA As Integer = 2 To s.RowCount - 1
                            Dim catA As String = If(s.Cells(rA, 0).Tag, "").ToString()
                            If catA = "summary" OrElse catA = "sem2_separator" Then Continue For
                            If Not s.Rows(rA).Visible Then Continue For
                            If AiFitRowSem(s, rA) <> semNo Then Continue For
                            For diA As Integer = 0 To 4
                                For pA As Integer = 0 To 9
                                    Dim cA As Integer = dayCols(diA) + pA
                                    If cA >= s.ColumnCount OrElse cA >= COL_BIGO Then Continue For
                                    Dim tA As String = SafeGetText(s, rA, cA).Trim()
                                    If tA = "" Then Continue For
                                    Dim sTagA As String = ""
                                    Try : sTagA = If(s.Cells(rA, cA).Tag, "").ToString() : Catch : End Try
                                    If sTagA <> "" AndAlso sTagA <> "normal" Then Continue For
                                    flatA(tA) = If(flatA.ContainsKey(tA), flatA(tA), 0) + 1
                                Next
                            Next
                        Next
                        For Each kvA In flatA
                            surplus(kvA.Key) = kvA.Value - (If(yearKijun IsNot Nothing AndAlso yearKijun.ContainsKey(kvA.Key), yearKijun(kvA.Key), 0))
                        Next
                    Catch : End Try

                    ' Reversing hakRows puts the candidates back in top-to-bottom row order.
                    Dim candsAsc As List(Of Tuple(Of Integer, Integer)) = hakRows.AsEnumerable().Reverse().ToList()
                    Dim distPer As Double = (candsAsc.Count - 1) / 2.0
                    ' Candidates are ordered by distance from the middle index, so filling starts
                    ' mid-semester and spreads outward. Example: 5 candidates give distPer 2 and
                    ' order 2,1,3,0,4; 4 give 1.5 and order 1,2,0,3, since OrderBy keeps ties in
                    ' ascending order.
                    Dim positions As List(Of Tuple(Of Integer, Integer)) =
                        Enumerable.Range(0, candsAsc.Count).OrderBy(Function(d) Math.Abs(d - distPer)).Select(Function(d) candsAsc(d)).ToList()

                    ' All three passes walk the same middle-first list, and filling stops as soon
                    ' as inSem reaches tgt, so later passes run only while the count is still
                    ' short.
                    For pass As Integer = 1 To 3
                        For Each cv In positions
                            If inSem >= tgt Then Exit For
                            Dim curV As String = SafeGetText(s, cv.Item1, cv.Item2).Trim()
                            If curV = "학" Then Continue For
                            Dim isSurplus As Boolean = curV <> "" AndAlso surplus.ContainsKey(curV) AndAlso surplus(curV) > 0
                            If pass = 1 AndAlso Not isSurplus Then Continue For
                            If pass = 2 AndAlso curV = "" Then Continue For
                            If pass = 3 AndAlso curV <> "" Then Continue For
                            ' The overwritten subject is not placed anywhere else, and the
                            ' highlight BackColor set here is not reset if the cell is later
                            ' cleared.
                            s.Cells(cv.Item1, cv.Item2).Text = "학"
                            Try
                                s.Cells(cv.Item1, cv.Item2).BackColor = Color.FromArgb(&HFF, &HF9, &HC4)
                            Catch : End Try
                            ' Decrementing keeps a subject from staying "surplus" after its excess
                            ' cells are used, so pass 1 stops taking it.
                            If isSurplus Then surplus(curV) -= 1
                            inSem += 1
                            adjusted += 1
                        Next
                        If inSem >= tgt Then Exit For
                    Next
                ElseIf inSem > tgt Then
                    ' hakRows holds the bottom row first, so walking it backwards removes extra 학
                    ' from the semester's top rows first.
                    For ri As Integer = hakRows.Count - 1 To 0 Step -1
                        If inSem <= tgt Then Exit For
                        Dim cv As Tuple(Of Integer, Integer) = hakRows(ri)
                        If SafeGetText(s, cv.Item1, cv.Item2).Trim() <> "학" Then Continue For
                        Dim bigo As String = ""
                        ' Finds the datu slot that owns this column and takes that slot's base
                        ' subject; with no base entry the cell is cleared.
                        For Each dk As String In datu
                            Dim sp() As String = dk.Split("|"c)
                            Dim ci As Integer = dayCols(CInt(sp(0))) + CInt(sp(1))
                            If ci = cv.Item2 Then
                                Dim kstr As String = sp(0) & "|" & sp(1)
                                If tempToActualSubj.ContainsKey(kstr) Then bigo = tempToActualSubj(kstr)
                            End If
                        Next
                        ' Restoring a base value of 학 would not lower the count, so the cell is
                        ' cleared instead.
                        If bigo = "학" Then bigo = ""
                        s.Cells(cv.Item1, cv.Item2).Text = bigo
                        inSem -= 1
                        adjusted += 1
                    Next
                End If
            Next

        Catch
        End Try
        학자리잡기 = adjusted
    End Function

    ''' <summary>
    ''' Maps "day|period" to a short subject name from the base timetables of both semesters for
    ''' thak, tban and AppSettings.gYear. The day index runs 0–4 for 월–금 and the period is 0-based.
    ''' The first non-empty subject wins, so a 1학기 entry shadows a 2학기 one for the same slot. An
    ''' exception ends the loop, and the entries gathered so far are returned.
    ''' </summary>
    Private Function 기본시간표과목맵() As Dictionary(Of String, String)

        Dim map As New Dictionary(Of String, String)
        Try
            Dim days() As String = {"월", "화", "수", "목", "금"}
            For Each sem As String In {"1학기", "2학기"}
                Dim dt As DataTable = EasyEduDb.Get기본시간표(thak, tban, sem, AppSettings.gYear)
                If dt Is Nothing Then Continue For
                For Each dr As DataRow In dt.Rows
                    Dim dIdx As Integer = Array.IndexOf(days, CStr(If(dr("요일"), "")).Trim())
                    Dim periodNo As Integer = 0
                    Integer.TryParse(CStr(If(dr("교시"), "0")), periodNo)
                    ' Rows are skipped when the day is not one of the five names or the period is
                    ' missing, unparsable or below 1. Example: 요일 "수" and 교시 "3" give key "2|2".
                    If dIdx < 0 OrElse periodNo < 1 Then Continue For
                    Dim subj As String = SubjectToShort(CStr(If(dr("과목명"), "")).Trim())
                    Dim k As String = dIdx & "|" & (periodNo - 1)
                    If subj <> "" AndAlso Not map.ContainsKey(k) Then map(k) = subj
                Next
            Next
        Catch
        End Try
        Return map
    End Function

    ' 학 정리 현황 확인용: 학 칸 슬롯별 수·태그와 1/2학기 목표를 파일로 기록
    Public Sub RunHakProbe(logPath As String)
        ' The report builds up even if an error occurs midway; the error text is appended and
        ' everything gathered is still written.
        Dim sb As New System.Text.StringBuilder()
        Try
            Dim s = Spread.ActiveSheet
            Dim dayNames() As String = {"월", "화", "수", "목", "금"}
            Dim slots As New Dictionary(Of String, List(Of String))
            Dim tags As New Dictionary(Of String, Integer)
            Dim hakCnt As Integer = 0
            For r As Integer = 2 To s.RowCount - 1
                Dim cat As String = If(s.Cells(r, 0).Tag, "").ToString()
                If cat = "summary" OrElse cat = "sem2_separator" Then Continue For
                Dim klass As String = SafeGetText(s, r, 2).Trim()
                For di As Integer = 0 To 4
                    For pi As Integer = 0 To 9
                        Dim c As Integer = dayCols(di) + pi
                        If c >= s.ColumnCount OrElse c >= COL_BIGO Then Continue For
                        ' Unlike the balancing functions, this counts every 학 cell whatever its
                        ' tag, so the tag tally shows which cells those functions skip.
                        If SafeGetText(s, r, c).Trim() <> "학" Then Continue For
                        hakCnt += 1
                        ' Slot labels use the day name and the 1-based period; for example, di 0
                        ' and pi 3 give "월 4교시".
                        Dim slotKey As String = dayNames(di) & " " & (pi + 1).ToString() & "교시"
                        If Not slots.ContainsKey(slotKey) Then slots(slotKey) = New List(Of String)()
                        ' The column 2 text of each row is collected per slot; the report lists at
                        ' most eight per slot.
                        slots(slotKey).Add(klass)
                        Dim sTag As String = ""
                        Try : sTag = If(s.Cells(r, c).Tag, "(없음)").ToString() : Catch : End Try
                        If sTag = "" Then sTag = "(없음)"
                        tags(sTag) = If(tags.ContainsKey(sTag), tags(sTag), 0) + 1
                    Next
                Next
            Next
            ' More than two slots is flagged as scattered, matching the two-slot limit that lead
            ' and datu use.
            sb.AppendLine("학 칸 " & hakCnt.ToString() & "개 · 슬롯(요일·교시) " & slots.Count.ToString() & "곳" & If(slots.Count <= 2, " ✓(일관)", " 🔴(흩어짐 — 목표 ≤2곳)"))
            For Each kv In slots.OrderByDescending(Function(x) x.Value.Count)
                sb.AppendLine("  " & kv.Key & " × " & kv.Value.Count.ToString() & "주 : " & String.Join(", ", kv.Value.Take(8)) & If(kv.Value.Count > 8, " …", ""))
            Next
            sb.AppendLine("태그: " & String.Join(" · ", tags.Select(Function(kv) kv.Key & "=" & kv.Value.ToString())))
            Try
                Dim k1 = AiFitSemKijunShort(1)
                Dim k2 = AiFitSemKijunShort(2)
                sb.AppendLine("목표(030 학): 1학기=" & If(k1 IsNot Nothing AndAlso k1.ContainsKey("학"), k1("학"), 0).ToString() & " · 2학기=" & If(k2 IsNot Nothing AndAlso k2.ContainsKey("학"), k2("학"), 0).ToString())
            Catch : End Try
        Catch ex As Exception
            sb.AppendLine("오류: " & ex.ToString())
        End Try
        Try
            ' UTF8Encoding(True) writes a byte order mark, and a failed write is ignored.
            System.IO.File.WriteAllText(logPath, sb.ToString(), New System.Text.UTF8Encoding(True))
        Catch : End Try
    End Sub

#End Region

End Class
End Namespace
