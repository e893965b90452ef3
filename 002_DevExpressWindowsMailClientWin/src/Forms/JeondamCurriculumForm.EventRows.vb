' Inserts read-only event rows into the active sheet between lesson rows, matched to each teaching
' date and period, then tints alternating subject blocks. Event data comes from the grade event
' table (year-specific first, then general) and from Bigyo.BigyoSource. Both are filtered to the
' current grade, class and subject and merged into one EventItem list. ApplyDatesAndEventRows
' clears earlier event rows, walks the non-frozen rows, gives each content row the next teaching
' slot and inserts event rows before it, then calls ApplyUnitBanding. Event rows are recognised by
' a Tag prefix or by header colour plus marker text, so InsertEventRowAt and IsEventRow must stay
' in step.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms

    Partial Public Class JeondamCurriculumForm
        Inherits EduXtraForm

        ' ════════════════════════════════════════════════════════════════════════════
        ' 행사 행 동기화 + 단원 배경색
        ' ════════════════════════════════════════════════════════════════════════════

        ' ────── 행사행 식별 ──────

        Private Function IsEventRow(s As SheetView, r As Integer) As Boolean
            ' A missing sheet or out-of-range index returns False instead of throwing, so callers
            ' may probe any row.
            If s Is Nothing OrElse r < 0 OrElse r >= s.RowCount Then Return False
            ' Tag 기반 (본 기능이 만든 행)
            Try
                ' A Tag that is not a string becomes Nothing here and falls through to the colour
                ' check below.
                Dim st As String = TryCast(s.Rows(r).Tag, String)
                If st IsNot Nothing AndAlso st.StartsWith(EventRowTag) Then Return True
            Catch
            End Try
            ' 보조 판별: 행머리에 행사/비교과 배경색 + 기록에 행사/비교과 표시
            Try
                ' Fallback for rows without the Tag: the header cell must carry the event or Bigyo
                ' background and column 22 must read exactly 행사 or 비교과. Rows marked with (안내) and
                ' a blended colour do not pass this test and are recognised only by their Tag.
                If s.RowHeader.Columns.Count > 0 Then
                    Dim rhB As Color = s.RowHeader.Cells(r, 0).BackColor
                    ' Colours are compared by ToArgb because Color equality also compares how the
                    ' colour was named.
                    If Not rhB.IsEmpty AndAlso (rhB.ToArgb() = AppSettings.ClrEventBg.ToArgb() OrElse
                                                rhB.ToArgb() = AppSettings.ClrBigyoBg.ToArgb()) Then
                        Dim rec As String = If(s.Cells(r, 22).Text, "").Trim()
                        If rec = "행사" OrElse rec = "비교과" Then Return True
                    End If
                End If
            Catch
            End Try
            Return False
        End Function

        Private Sub RemoveEventRows()
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
            Dim s As SheetView = fpSpread.ActiveSheet
            ' Walks bottom-up so each removal leaves the indices still to visit unchanged; frozen
            ' rows are never removed.
            For r As Integer = s.RowCount - 1 To s.FrozenRowCount Step -1
                If IsEventRow(s, r) Then
                    Try
                        s.RemoveRows(r, 1)
                    Catch
                    End Try
                End If
            Next
        End Sub

        ' ────── 행사→과목 매칭 ──────
        Private Function EventAppliesToSubject(subj As String) As Boolean
            ' Example: with currentSubject = "수학", "수학(심화)" matches through the prefix test and
            ' "과학" does not.
            Dim s As String = If(subj, "").Trim()
            If s = "" Then Return True   ' 미지정 = 모든 과목
            If s = currentSubjectName OrElse s = currentSubject Then Return True
            ' The empty check matters because every string starts with "", which would match every
            ' subject.
            If currentSubject <> "" AndAlso s.StartsWith(currentSubject) Then Return True
            Return False
        End Function

        ' ────── 행사 적재 ──────
        Private Function LoadEventItems() As List(Of EventItem)
            Dim items As New List(Of EventItem)()
            Dim t As DataTable = Nothing
            Try
                ' A failed or empty year-specific query falls back to the all-year query.
                t = EasyEduDb.Get학년행사ByYear(thak, tyear)
            Catch
            End Try
            If t Is Nothing OrElse t.Rows.Count = 0 Then
                Try
                    t = EasyEduDb.Get학년행사(thak)
                Catch
                End Try
            End If
            ' When neither query returns a table, the list is returned empty and Bigyo items are
            ' not loaded either.
            If t Is Nothing Then Return items
            For Each r As DataRow In t.Rows
                Try
                    Dim subj As String = ""
                    If t.Columns.Contains("적용과목") AndAlso Not IsDBNull(r("적용과목")) Then
                        subj = r("적용과목").ToString()
                    End If
                    If Not EventAppliesToSubject(subj) Then Continue For

                    Dim dt As DateTime
                    ' Rows whose date does not parse are skipped.
                    If Not DateTime.TryParse(r("날짜").ToString(), dt) Then Continue For
                    Dim sp As Integer = 0, ep As Integer = 0
                    ' "2교시" becomes 2. Unparsable text leaves 0, and FindEventAt treats StartP 0
                    ' as an all-day event. Example: 시작 "2교시" and 종료 "4교시" give periods 2 to 4. A
                    ' missing or smaller end is raised to the start, giving a single period.
                    Integer.TryParse(r("시작시간").ToString().Replace("교시", "").Trim(), sp)
                    If t.Columns.Contains("종료시간") Then Integer.TryParse(r("종료시간").ToString().Replace("교시", "").Trim(), ep)
                    If ep < sp Then ep = sp

                    Dim ev As New EventItem With {
                        .Day = dt.Date,
                        .StartP = sp,
                        .EndP = ep,
                        .Name = ColOf(t, r, "행사명"),
                        .Topic = ColOf(t, r, "학습주제"),
                        .Activity = ColOf(t, r, "학습활동"),
                        .Page = ColOf(t, r, "쪽수"),
                        .Prep = ColOf(t, r, "준비물"),
                        .Eval = ColOf(t, r, "평가계획"),
                        .Bigo = ColOf(t, r, "비고"),
                        .Rel1 = ColOf(t, r, "관련영역1"),
                        .Rel2 = ColOf(t, r, "관련영역2"),
                        .Rel3 = ColOf(t, r, "관련영역3")
                    }
                    ' An exception in any one row drops only that row.
                    items.Add(ev)
                Catch
                End Try
            Next
            ' Bigyo items come after grade events, and FindEventAt returns the first match in list
            ' order, so grade events win shared slots.
            items.AddRange(LoadBigyoEventItems())
            Return items
        End Function

        ' ────── 비교과 행사 적재 ──────
        Private Function LoadBigyoEventItems() As List(Of EventItem)
            Dim items As New List(Of EventItem)()
            Dim b As DataTable = Nothing
            Try
                b = Bigyo.BigyoSource.Load()
            Catch
            End Try
            If b Is Nothing Then Return items
            For Each r As DataRow In b.Rows
                Try
                    Dim year As Integer = 0, ban As Integer = 0
                    Integer.TryParse(ColOf(b, r, "대상학년"), year)
                    Integer.TryParse(ColOf(b, r, "대상반"), ban)
                    ' A target grade or class of 0 applies to all. Example: 대상학년 2 with thak 3 is
                    ' skipped. The class filter applies only when currentBan is at least 1.
                    If year <> 0 AndAlso year <> thak Then Continue For
                    If ban <> 0 AndAlso currentBan >= 1 AndAlso ban <> currentBan Then Continue For ' 반별 — 적용반만
                    Dim subj As String = ColOf(b, r, "적용과목")
                    If Not EventAppliesToSubject(subj) Then Continue For
                    Dim dt As DateTime
                    If Not DateTime.TryParse(ColOf(b, r, "날짜"), dt) Then Continue For
                    Dim sp As Integer = 0, ep As Integer = 0
                    Integer.TryParse(ColOf(b, r, "시작시간").Replace("교시", "").Trim(), sp)
                    Integer.TryParse(ColOf(b, r, "종료시간").Replace("교시", "").Trim(), ep)
                    If ep < sp Then ep = sp
                    ' Bigyo items set no Activity, Page, Prep or Eval, so those cells get the
                    ' EventItem defaults.
                    items.Add(New EventItem With {
                        .Day = dt.Date, .StartP = sp, .EndP = ep, .IsBigyo = True,
                        .Name = ColOf(b, r, "행사명"),
                        .Topic = ColOf(b, r, "학습주제"),
                        .Bigo = ColOf(b, r, "비고"),
                        .Rel1 = ColOf(b, r, "관련영역1"),
                        .Rel2 = ColOf(b, r, "관련영역2"),
                        .Rel3 = ColOf(b, r, "관련영역3")
                    })
                Catch
                End Try
            Next
            Return items
        End Function

        ''' <summary>
        ''' Returns "" for a missing column, a DBNull value or any access error, so callers can
        ''' Replace and Trim without null checks.
        ''' </summary>
        Private Shared Function ColOf(dt As DataTable, row As DataRow, name As String) As String
            Try
                If dt.Columns.Contains(name) AndAlso Not IsDBNull(row(name)) Then Return row(name).ToString()
            Catch
            End Try
            Return ""
        End Function

        ''' <summary>
        ''' Scans in list order and returns the first event on that date that covers the period.
        ''' Example: StartP 3, EndP 4 matches periods 3 and 4 but not 5. Returns Nothing when none
        ''' match.
        ''' </summary>
        Private Shared Function FindEventAt(evs As List(Of EventItem), d As DateTime, period As Integer) As EventItem?
            For Each e As EventItem In evs
                If e.Day <> d.Date Then Continue For
                ' StartP of 0 or less covers the whole day whatever the period.
                If e.StartP <= 0 Then Return e            ' 날짜행사
                If period >= e.StartP AndAlso period <= e.EndP Then Return e   ' 당일(교시)행사
            Next
            Return Nothing
        End Function

        ' ────── 단원 배경색 (과목단위 블록 번갈아 틴트) ──────
        Private Sub ApplyUnitBanding()
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
            Dim s As SheetView = fpSpread.ActiveSheet
            Dim toggle As Boolean = False
            Dim prevSubj As String = Nothing
            ' The tint flips whenever the column 24 subject differs from the previous subject row.
            ' Example: A, A, B, B, A gives plain, plain, tinted, tinted, plain.
            For r As Integer = s.FrozenRowCount To s.RowCount - 1
                ' Event rows are skipped without resetting prevSubj, so they never split a subject
                ' block.
                If IsEventRow(s, r) Then Continue For ' 행사 행은 건너뜀
                Dim subjName As String = ""
                Try
                    subjName = If(s.Cells(r, 24).Text, "").Trim()
                Catch
                End Try
                ' Blank or 입력 rows are cleared and do not update prevSubj either.
                If subjName = "" OrElse subjName.Contains("입력") Then
                    Try
                        s.Rows(r).BackColor = Color.Empty ' 과목 없는 행은 틴트 제외
                    Catch
                    End Try
                    Continue For
                End If
                If prevSubj IsNot Nothing AndAlso subjName <> prevSubj Then toggle = Not toggle
                prevSubj = subjName
                Try
                    s.Rows(r).BackColor = If(toggle, UnitBandColor, Color.Empty)
                Catch
                End Try
            Next
        End Sub

        ''' <summary>
        ''' Events with the same date and name share a key, so only one of them is inserted per
        ''' pass.
        ''' </summary>
        Private Shared Function EvKey(ev As EventItem) As String
            Return ev.Day.ToString("yyyy-MM-dd") & "|" & ev.Name
        End Function

        ' 두 색을 ratio 비율로 섞음
        Private Shared Function Blend(a As Color, b As Color, ratio As Double) As Color
            ' Linear interpolation per channel: ratio 0 gives a and 1 gives b, and the result is
            ' opaque. Example: (200,100,0) blended with White at 0.55 gives (230,185,140).
            Dim r As Integer = CInt(a.R + (b.R - a.R) * ratio)
            Dim g As Integer = CInt(a.G + (b.G - a.G) * ratio)
            Dim bl As Integer = CInt(a.B + (b.B - a.B) * ratio)
            Return Color.FromArgb(Math.Max(0, Math.Min(255, r)),
                                  Math.Max(0, Math.Min(255, g)),
                                  Math.Max(0, Math.Min(255, bl)))
        End Function

        Private Shared Function DateLabel(d As DateTime) As String
            ' DayOfWeek counts Sunday as 0, so adding 6 mod 7 maps Monday to 0 and Sunday to 6,
            ' matching the order of the string. Example: Wednesday (3) gives 9 mod 7 = 2, which is
            ' 수.
            Return d.ToString("M/d") & "(" & "월화수목금토일".Chars((CInt(d.DayOfWeek) + 6) Mod 7) & ")"
        End Function

        ' 행머리 표기 — 날짜 + 시간(교시) 단위
        Private Shared Function SlotLabel(d As DateTime, period As Integer) As String
            ' A period of 0 or less shows the date alone.
            Return If(period > 0, DateLabel(d) & " " & period & "교시", DateLabel(d))
        End Function

        ''' <summary>
        ''' A content row is a non-event row that has a column 24 subject without 입력 or any text in
        ''' column 31.
        ''' </summary>
        Private Function IsContentRow(s As SheetView, rr As Integer) As Boolean
            If IsEventRow(s, rr) Then Return False ' 행사 행은 기존 내용행이 아님
            Try
                Dim su As String = If(s.Cells(rr, 24).Text, "").Trim()
                Dim te As String = If(s.Cells(rr, 31).Text, "").Trim()
                Return (su <> "" AndAlso Not su.Contains("입력")) OrElse te <> ""
            Catch
                Return False
            End Try
        End Function

        Private Sub InsertEventRowAt(s As SheetView, rr As Integer, d As DateTime, period As Integer, ev As EventItem, Optional info As Boolean = False)
            Try
                ' The new row pushes the existing row at rr down. If the insert fails, nothing
                ' else is written.
                s.AddRows(rr, 1)
            Catch
                Return
            End Try
            ' The event name stands in when the topic is blank.
            Dim topic As String = If(String.IsNullOrWhiteSpace(ev.Topic), ev.Name, ev.Topic)

            ' info=True : 안내 행사 → 연한 톤, "행사(안내)"
            Dim bg As Color = If(ev.IsBigyo, AppSettings.ClrBigyoBg, AppSettings.ClrEventBg)
            Dim fg As Color = If(ev.IsBigyo, AppSettings.ClrBigyoFg, AppSettings.ClrEventFg)
            ' Info rows are blended 55% toward white so they look lighter than events that occupy
            ' a teaching slot.
            If info Then bg = Blend(bg, Color.White, 0.55)

            Try
                s.Cells(rr, 20).Value = Nothing
            Catch
            End Try
            Try
                ' IsEventRow's fallback reads this marker.
                s.Cells(rr, 22).Value = If(ev.IsBigyo, "비교과", "행사") & If(info, "(안내)", "")
            Catch
            End Try
            Try
                s.Cells(rr, 24).Value = ev.Name
            Catch
            End Try
            Try
                s.Cells(rr, 27).Value = ""
            Catch
            End Try
            Try
                s.Cells(rr, 31).Value = topic
            Catch
            End Try
            Try
                s.Cells(rr, 34).Value = ev.Activity
            Catch
            End Try
            Try
                s.Cells(rr, 36).Value = ev.Page
            Catch
            End Try
            Try
                s.Cells(rr, 38).Value = ev.Prep
            Catch
            End Try
            Try
                s.Cells(rr, 41).Value = ev.Rel1
            Catch
            End Try
            Try
                s.Cells(rr, 42).Value = ev.Rel2
            Catch
            End Try
            Try
                s.Cells(rr, 43).Value = ev.Rel3
            Catch
            End Try
            Try
                s.Cells(rr, 45).Value = ev.Eval
            Catch
            End Try
            Try
                s.Cells(rr, 46).Value = ev.Bigo
            Catch
            End Try

            Try
                ' The Tag holds the prefix, the date, "|" and the period, plus an optional
                ' "|info". IsEventRow checks only the prefix.
                s.Rows(rr).Tag = EventRowTag & d.ToString("yyyy-MM-dd") & "|" & period & If(info, "|info", "")
            Catch
            End Try

            ' Every cell is coloured and locked, which keeps the row out of editing.
            For c As Integer = 0 To s.ColumnCount - 1
                Try
                    s.Cells(rr, c).BackColor = bg
                    s.Cells(rr, c).ForeColor = fg
                    s.Cells(rr, c).Locked = True
                Catch
                End Try
            Next
            Try
                ' The header gets the same background, which IsEventRow's fallback check relies
                ' on.
                s.RowHeader.Cells(rr, 0).Text = SlotLabel(d, period)
                s.RowHeader.Cells(rr, 0).BackColor = bg
                s.RowHeader.Cells(rr, 0).ForeColor = fg
            Catch
            End Try
        End Sub

        ' 수업 회차로부터 슬롯을 만들어 행사행 적용
        Private Sub ApplyDatesAndEventRows(sessions As List(Of Integer()))
            ApplyDatesAndEventRows(BuildTeachingSlots(sessions))
        End Sub

        ' 수업일(시간단위 슬롯)을 행에 부여하고, 행사를 날짜·교시에 맞춰 끼워 넣는다
        Private Sub ApplyDatesAndEventRows(slots As List(Of Tuple(Of DateTime, Integer)))
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
            Dim s As SheetView = fpSpread.ActiveSheet
            ' Clearing first stops repeated calls from stacking rows, and it runs even when there
            ' are no slots.
            RemoveEventRows() ' 기존 행사 행 제거
            If slots Is Nothing Then slots = New List(Of Tuple(Of DateTime, Integer))()

            If slots.Count = 0 Then Return

            Dim held As List(Of EventItem) = LoadEventItems()
            ' Groups the periods of each slot date so later checks can tell whether an event
            ' overlaps a teaching period.
            Dim slotsByDate As New Dictionary(Of DateTime, List(Of Integer))()
            For Each sl As Tuple(Of DateTime, Integer) In slots
                If Not slotsByDate.ContainsKey(sl.Item1) Then slotsByDate(sl.Item1) = New List(Of Integer)()
                slotsByDate(sl.Item1).Add(sl.Item2)
            Next
            Dim insertedKeys As New HashSet(Of String)()
            Dim rangeMin As DateTime = DateTime.MinValue
            Dim rangeMax As DateTime = DateTime.MaxValue
            ' These bound the range only when slots are in date order.
            If slots.Count > 0 Then
                rangeMin = slots(0).Item1
                rangeMax = slots(slots.Count - 1).Item1
            End If

            Dim idx As Integer = 0
            Dim rr As Integer = s.FrozenRowCount
            Dim guard As Integer = 0
            ' The guard caps the walk at 20000 rows, and the inner loop caps inserts at 500 per
            ' content row.
            Do While rr < s.RowCount AndAlso guard < 20000
                guard += 1
                If IsContentRow(s, rr) Then
                    Dim ins As Integer = 0
                    ' Consecutive slots taken by an event become event rows, and the lesson moves
                    ' to the next slot. Example: with slots (Mon,1) and (Mon,2) and an event at
                    ' Mon period 1, an event row labelled Mon 1교시 is inserted and the content row
                    ' gets Mon 2교시.
                    Do While idx < slots.Count AndAlso ins < 500
                        Dim sl As Tuple(Of DateTime, Integer) = slots(idx)
                        Dim slotEvent As EventItem? = FindEventAt(held, sl.Item1, sl.Item2)
                        If Not slotEvent.HasValue Then Exit Do
                        InsertEventRowAt(s, rr, sl.Item1, sl.Item2, slotEvent.Value, False)
                        insertedKeys.Add(EvKey(slotEvent.Value))
                        ' Advancing rr keeps it pointing at the same content row, which moved
                        ' down.
                        rr += 1
                        idx += 1
                        ins += 1
                    Loop

                    If idx < slots.Count Then
                        Dim ddate As DateTime = slots(idx).Item1
                        ' Adds info rows, in date and period order, for in-range events up to the
                        ' next slot's date that are not yet inserted and overlap no teaching slot,
                        ' such as events on non-teaching days.
                        For Each ev As EventItem In held.OrderBy(Function(e) e.Day).ThenBy(Function(e) e.StartP)
                            If ev.Day > ddate Then Exit For
                            If ev.Day < rangeMin OrElse ev.Day > rangeMax Then Continue For
                            If insertedKeys.Contains(EvKey(ev)) Then Continue For
                            Dim onTeachingSlot As Boolean = False
                            If slotsByDate.ContainsKey(ev.Day) Then
                                For Each sp As Integer In slotsByDate(ev.Day)
                                    If ev.StartP <= 0 OrElse (sp >= ev.StartP AndAlso sp <= ev.EndP) Then
                                        onTeachingSlot = True
                                        Exit For
                                    End If
                                Next
                            End If
                            If onTeachingSlot Then Continue For
                            ' An info row is labelled with the event's own date and start period,
                            ' not a teaching slot.
                            InsertEventRowAt(s, rr, ev.Day, ev.StartP, ev, True)
                            insertedKeys.Add(EvKey(ev))
                            rr += 1
                        Next

                        Try
                            ' The content row gets the current slot's label and uses up that slot.
                            s.RowHeader.Cells(rr, 0).Text = SlotLabel(slots(idx).Item1, slots(idx).Item2)
                        Catch
                        End Try
                        idx += 1
                    Else
                        ' Once slots run out, the remaining content rows lose their labels.
                        Try
                            s.RowHeader.Cells(rr, 0).Text = ""
                        Catch
                        End Try
                    End If
                ElseIf Not IsEventRow(s, rr) Then
                    Try
                        s.RowHeader.Cells(rr, 0).Text = ""
                    Catch
                    End Try
                End If
                rr += 1
            Loop

            ' Banding runs last so it sees the final rows and skips the inserted event rows.
            ApplyUnitBanding()
        End Sub

        ' 시간 단위 슬롯을 날짜만으로 환원
        Private Function BuildTeachingDates(sessions As List(Of Integer())) As List(Of DateTime)
            ' A date with several periods appears once per slot.
            Return BuildTeachingSlots(sessions).Select(Function(t) t.Item1).ToList()
        End Function

    End Class

End Namespace
