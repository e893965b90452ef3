' Brings a teacher's timetable sheet closer to per-semester target counts for each subject and
' class. RequestJeondamAiFitAssist tallies the working grid against the targets and sends the
' leftover surpluses and shortages, with every slot, to EduApiClient.AiFitSolve. It keeps only the
' returned moves that pass local checks, and ApplyJeondamAiFitMoves writes those into the active
' sheet. The checks rely on server data loaded beforehand: J겹침재료읽기 fills the other-teacher cells,
' room capacities and own rooms used by J겹침막나, J207배당확보 caches weekly hours per semester, and
' _j말제약 drives J말이막나. Cells are keyed "row,col", and each day spans ten period columns starting at
' dayCols(day).
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports JeondamAutoPlan = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamAutoPlan

Namespace Forms
    Partial Public Class JeondamYearTimetableForm
        Inherits EduXtraForm

        ' AI 보조 — 남은 과부족을 서버 AI에 보내고, 돌아온 이동안 중 규칙에 맞는 것만 채택한다.
        Private Function RequestJeondamAiFitAssist(kijun As Dictionary(Of String, Integer), slots As List(Of Integer()), work As Dictionary(Of String, String), ByRef note As String) As List(Of AiFitMove)
            ' Slot arrays hold row, column, day index, zero-based period and semester, in that
            ' order. The work map is changed in place, so the caller sees each accepted move.
            ' Moves accepted before an exception are still returned.
            Dim moves As New List(Of AiFitMove)
            note = ""
            Try
                Dim sh As SheetView = SpreadView.ActiveSheet
                Dim have As New Dictionary(Of String, Integer)
                For Each sl In slots
                    Dim cur = work(sl(0) & "," & sl(1))
                    If cur = "" Then Continue For
                    ' Counts are kept per semester-qualified key, so the same subject and class in
                    ' semesters 1 and 2 are tallied separately.
                    Dim sk = JAiFitSemKey(JAiFitKey(cur), sl(4))
                    have(sk) = If(have.ContainsKey(sk), have(sk), 0) + 1
                Next

                ' diff is actual minus target: positive means surplus, negative means shortage.
                ' Only keys present in kijun are compared, so subjects with no target never
                ' appear. Example: target 3, placed 5 gives +2.
                Dim diff As New Dictionary(Of String, Integer)
                For Each pair In kijun
                    Dim n = If(have.ContainsKey(pair.Key), have(pair.Key), 0)
                    If n - pair.Value <> 0 Then diff(pair.Key) = n - pair.Value
                Next
                If diff.Count = 0 Then
                    note = "잔여 과부족이 없습니다."
                    Return moves
                End If

                Dim needs As New List(Of Object)
                For Each pair In diff
                    needs.Add(New With {.key = pair.Key, .need = pair.Value})
                Next

                Dim rows As New List(Of Object)
                For idx = 0 To slots.Count - 1
                    Dim sl = slots(idx)
                    ' Periods are sent one-based (stored 0 becomes 1), and the index i is what the
                    ' server must echo back to name a slot.
                    rows.Add(New With {.i = idx, .w = JAiFitWeekLabel(sh, sl(0)), .d = JAiFitDayNames(sl(2)), .p = sl(3) + 1, .sem = sl(4), .cur = work(sl(0) & "," & sl(1))})
                Next

                ' The day limit is clamped to at least 1 here and again in the fill check, so a
                ' zero or negative setting still allows one lesson per day.
                Dim payload = JsonSerializer.Serialize(New With {.needs = needs, .slots = rows, .dayLimit = Math.Max(1, _jaiDayLimit)})
                Dim resp = EduApiClient.AiFitSolve(payload)
                ' A Nothing response is treated as no server or no AI, leaving the grid as the
                ' rule engine produced it.
                If resp Is Nothing Then
                    note = "서버 연결 실패 또는 AI 미설정 — 규칙엔진 결과만 유지합니다."
                    Return moves
                End If

                Using doc = JsonDocument.Parse(resp)
                    If Not doc.RootElement.GetProperty("ok").GetBoolean() Then
                        Dim msg = ""
                        Try
                            ' A missing "msg" property makes GetProperty throw; it is swallowed so
                            ' the failure note still goes out with an empty message.
                            msg = doc.RootElement.GetProperty("msg").GetString()
                        Catch ex As Exception
                        End Try
                        note = "AI 보조 실패: " & msg
                        Return moves
                    End If

                    For Each mv In doc.RootElement.GetProperty("moves").EnumerateArray()
                        Dim si = mv.GetProperty("i").GetInt32()
                        ' Out-of-range indices from the server are skipped rather than trusted.
                        If si < 0 OrElse si >= slots.Count Then Continue For
                        ' A null "after" becomes empty, so it is read as a clear request.
                        Dim newText = If(mv.GetProperty("after").GetString(), "").Trim()
                        Dim sl = slots(si)
                        Dim cellKey = sl(0) & "," & sl(1)
                        Dim oldText = work(cellKey)
                        If newText = "" Then
                            ' 비우기 — 남는 과목만 뺀다.
                            If oldText = "" Then Continue For
                            Dim sk = JAiFitSemKey(JAiFitKey(oldText), sl(4))
                            ' A clear is accepted only while that key is still in surplus.
                            ' Decrementing diff means a second clear of the same key stops once
                            ' the surplus reaches 0.
                            If Not diff.ContainsKey(sk) OrElse diff(sk) <= 0 Then Continue For
                            moves.Add(New AiFitMove With {.Row = sl(0), .Col = sl(1), .Week = JAiFitWeekLabel(sh, sl(0)), .DayName = JAiFitDayNames(sl(2)), .Period = sl(3) + 1, .Before = oldText, .After = ""})
                            work(cellKey) = ""
                            diff(sk) -= 1
                        Else
                            ' 채우기 — 빈 칸에 모자란 과목만 넣는다.
                            If oldText <> "" Then Continue For
                            Dim sem = 0
                            ' newText arrives semester-qualified; the split yields the bare key to
                            ' place and the semester it claims, which must match the slot's
                            ' semester.
                            Dim key = JAiFitSemKeySplit(newText, sem)
                            If sl(4) <> sem Then Continue For
                            ' Fills are checked against diff by the semester-qualified text but
                            ' write the bare key into work. This matches how have was built, so
                            ' the tally stays consistent.
                            If Not diff.ContainsKey(newText) OrElse diff(newText) >= 0 Then Continue For
                            ' The day count reads the already-updated work, so earlier accepted
                            ' moves in the same response count toward the limit.
                            If JAiFitDayCount(work, sl(0), sl(2), key) >= Math.Max(1, _jaiDayLimit) Then Continue For
                            ' J겹침막나 takes a one-based period, hence sl(3) + 1.
                            If J겹침막나(sl(2), sl(3) + 1, key, sl(4)) Then Continue For
                            moves.Add(New AiFitMove With {.Row = sl(0), .Col = sl(1), .Week = JAiFitWeekLabel(sh, sl(0)), .DayName = JAiFitDayNames(sl(2)), .Period = sl(3) + 1, .Before = "", .After = key})
                            work(cellKey) = key
                            diff(newText) += 1
                        End If
                    Next
                End Using

                ' Negative values already carry their minus sign, so only surpluses get an
                ' explicit "+". For example, +2 and -1 become "key+2" and "key-1".
                Dim remain = diff.Where(Function(kv) kv.Value <> 0).Select(Function(kv) kv.Key & If(kv.Value > 0, "+", "") & kv.Value).ToList()
                note = String.Format("AI 보조 채택 {0}건", moves.Count) & If(remain.Count > 0, "  |  그래도 남음: " & String.Join(", ", remain), "  |  잔여 과부족 해소")
            Catch ex As Exception
                note = "AI 보조 오류: " & ex.Message
            End Try
            Return moves
        End Function

        Private Function JAiFitWeekLabel(s As SheetView, r As Integer) As String
            Dim label = SafeGetText(s, r, 0).Trim()
            If label <> "" Then
                Return label
            Else
                ' With no label in column 0, the label is derived from the row, assuming data
                ' starts at row 2: row 2 gives "1" and row 5 gives "4".
                Return (r - 2 + 1).ToString()
            End If
        End Function

        ''' <summary>
        ''' Checks only the periods directly before and after the slot on the same day and row.
        ''' Neighbours outside periods 0–9 are ignored, and a neighbour matches when its JAiFitKey
        ''' equals key.
        ''' </summary>
        Private Function JAiFit옆칸같은반(work As Dictionary(Of String, String), sl As Integer(), key As String) As Boolean
            Dim baseCol = dayCols(sl(2))
            For Each dp In New Integer() {-1, 1}
                Dim p = sl(3) + dp
                If p < 0 OrElse p >= 10 Then Continue For
                Dim ck = sl(0) & "," & (baseCol + p)
                If work.ContainsKey(ck) AndAlso work(ck) <> "" AndAlso JAiFitKey(work(ck)) = key Then Return True
            Next
            Return False
        End Function

        ''' <summary>
        ''' Counts how many of the ten period cells for that day in that row resolve to key. The
        ''' assist compares this with the day limit.
        ''' </summary>
        Private Function JAiFitDayCount(work As Dictionary(Of String, String), row As Integer, dayIdx As Integer, key As String) As Integer
            Dim cnt = 0
            Dim baseCol = dayCols(dayIdx)
            For p = 0 To 9
                Dim ck = row & "," & (baseCol + p)
                If work.ContainsKey(ck) AndAlso work(ck) <> "" AndAlso JAiFitKey(work(ck)) = key Then cnt += 1
            Next
            Return cnt
        End Function

        Private Sub ApplyJeondamAiFitMoves(moves As List(Of AiFitMove))
            되살리기비우기()
            If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return
            Dim sh As SheetView = SpreadView.ActiveSheet
            ' isLoading stays set while cells are written and is reset in Finally even if a write
            ' throws.
            isLoading = True
            Try
                For Each mv In moves
                    If mv.After = "" Then
                        sh.Cells(mv.Row, mv.Col).Value = ""
                        ' Only clears remove the cell Tag; fills replace the value but keep
                        ' whatever Tag the cell had.
                        sh.Cells(mv.Row, mv.Col).Tag = Nothing
                    Else
                        sh.Cells(mv.Row, mv.Col).Value = mv.After
                    End If
                    sh.Cells(mv.Row, mv.Col).ForeColor = Color.Black
                    ' Every changed cell, cleared or filled, gets black text on a pale yellow
                    ' background so the AI edits stand out.
                    sh.Cells(mv.Row, mv.Col).BackColor = Color.FromArgb(255, 249, 196)
                Next
            Finally
                isLoading = False
            End Try
            isDirty = True
            Try
                ' A failure while refreshing the summary is swallowed so the applied moves are not
                ' undone.
                UpdateHoursSummary()
            Catch ex As Exception
            End Try
        End Sub

        Private Sub btnAiSort_Click(sender As Object, e As EventArgs) Handles btnAiSort.Click
            RunJeondamAiSisuFit()
        End Sub

        ' 207 배당 — 서버 명부에서 이 선생님의 학기별 과목|학년|반 주당 시수를 모은다.
        Private Function J207배당확보() As Boolean
            ' The result is cached per teacher name. Because the cache fields are reset before any
            ' early return, a failed lookup also stays cached (returning False) until the teacher
            ' name changes.
            If _semesterHours IsNot Nothing AndAlso _j207교사 = If(teacherName, "") Then Return _j207됨

            _semesterHours = New Dictionary(Of Integer, Dictionary(Of String, Integer))
            _j207교사 = If(teacherName, "")
            _j207됨 = False
            Try
                If Not EduApiClient.UseServerApi() OrElse String.IsNullOrEmpty(teacherName) Then Return False
                Dim tid = ResolveServerTeacherId(teacherName)
                If String.IsNullOrEmpty(tid) Then Return False
                Dim school = If(AppSettings.gSchool, "").Trim()
                ' The school name is sent with the "초등학교" suffix, which is appended only if it is
                ' missing.
                If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                Dim total = 0
                For sem = 1 To 2
                    Dim map As New Dictionary(Of String, Integer)
                    Dim mat = JeondamAutoPlan.재료모으기(If(AppSettings.gCity, ""), school, tyear, sem & "학기", False)
                    For Each goal In mat.목표들
                        If goal.줄 Is Nothing OrElse goal.줄.교사id <> tid Then Continue For
                        Dim subj = SubjectToShort(If(goal.줄.과목, "").Trim())
                        ' If SubjectToShort gives nothing for a non-empty subject, the first
                        ' character of the raw name is used instead.
                        If subj = "" AndAlso If(goal.줄.과목, "") <> "" Then subj = goal.줄.과목.Substring(0, 1)
                        If subj = "" Then Continue For
                        Dim hk = subj & "|" & goal.학년 & "|" & goal.반
                        ' Several goals for the same subject, grade and class add together, so the
                        ' map holds total weekly hours per key.
                        map(hk) = If(map.ContainsKey(hk), map(hk), 0) + goal.시수
                        total += 1
                    Next
                    _semesterHours(sem) = map
                Next
                ' total counts matched goals, not hours, so any single match marks the allocation
                ' as found.
                _j207됨 = total > 0
            Catch ex As Exception
                _j207됨 = False
            End Try
            ' The If operator evaluates only the chosen branch, so the semester maps are not read
            ' when loading failed.
            JAiFit로그("207 배당: " & If(_j207됨, String.Format("1학기 {0}·2학기 {1} 학반", _semesterHours(1).Count, _semesterHours(2).Count), "없음(종전 셈)"))
            Return _j207됨
        End Function

        Private Function J207주당(jeondamKey As String, sem As Integer) As Integer
            If _semesterHours Is Nothing OrElse Not _semesterHours.ContainsKey(sem) Then Return 0
            Dim subj = ""
            Dim grade As Integer
            Dim cls As Integer
            ParseJeondamKey(jeondamKey, subj, grade, cls)
            If subj = "" OrElse grade <= 0 Then Return 0
            ' The lookup key uses only the subject's first character. For example, subject "AB",
            ' grade 3, class 2 looks up "A|3|2".
            Dim hk = subj.Substring(0, 1) & "|" & grade & "|" & cls
            Return If(_semesterHours(sem).ContainsKey(hk), _semesterHours(sem)(hk), 0)
        End Function

        ' 겹침 재료 — 남의 주간 칸, 특별실 수용, 내 방을 서버에서 읽는다.
        Private Sub J겹침재료읽기()
            ' All three maps are replaced before any server call, so a failed or skipped read
            ' leaves them empty. J겹침막나 then blocks nothing.
            _j남의칸 = New Dictionary(Of Integer, List(Of JeondamAutoPlan.칸))
            _j방수용 = New Dictionary(Of String, Integer)
            _j내방 = New Dictionary(Of String, String)
            _j겹침상태 = "서버 연결 없음 — 겹침 문지기 없이 갑니다"
            Try
                If Not EduApiClient.UseServerApi() OrElse String.IsNullOrEmpty(teacherName) Then Return
                Dim tid = ResolveServerTeacherId(teacherName)
                If String.IsNullOrEmpty(tid) Then
                    _j겹침상태 = "서버 명부에 이 선생님이 없음 — 겹침 문지기 없이 갑니다"
                    Return
                End If
                Dim school = If(AppSettings.gSchool, "").Trim()
                If school <> "" AndAlso Not school.EndsWith("초등학교") Then school &= "초등학교"
                Dim total = 0
                For sem = 1 To 2
                    Dim mat = JeondamAutoPlan.재료모으기(If(AppSettings.gCity, ""), school, tyear, sem & "학기", False)
                    Dim others = mat.기존.Where(Function(k) k.교사id <> tid).ToList()
                    _j남의칸(sem) = others
                    total += others.Count
                    For Each pair In mat.방수용
                        ' Capacities from both semesters go into one map, and a room listed in
                        ' semester 2 overwrites its semester-1 value.
                        _j방수용(pair.Key) = pair.Value
                    Next
                    For Each pair In mat.기본방
                        Dim bar = pair.Key.IndexOf("|"c)
                        ' Default-room keys are "teacherId|subject"; only this teacher's entries
                        ' are kept, keyed by the part after the bar.
                        If bar > 0 AndAlso pair.Key.Substring(0, bar) = tid Then _j내방(pair.Key.Substring(bar + 1)) = pair.Value
                    Next
                Next
                _j겹침상태 = String.Format("남의 주간 칸 {0}개(1·2학기) · 특별실 {1}곳 · 내 방 {2}과목", total, _j방수용.Count, _j내방.Count)
            Catch ex As Exception
                _j겹침상태 = "재료 읽기 오류 — 겹침 문지기 없이 갑니다: " & ex.Message
            End Try
            JAiFit로그("겹침 재료: " & _j겹침상태)
        End Sub

        ' 같은 요일·교시에 같은 학반이 남의 칸에 있거나, 내 특별실이 꽉 찼으면 막는다.
        Private Function J겹침막나(dayIdx As Integer, period As Integer, 원키 As String, sem As Integer) As Boolean
            ' If no other-teacher cells were loaded for this semester, nothing is blocked.
            If _j남의칸 Is Nothing OrElse Not _j남의칸.ContainsKey(sem) Then Return False
            Dim subj = ""
            Dim grade As Integer
            Dim cls As Integer
            ParseJeondamKey(원키, subj, grade, cls)
            If grade <= 0 Then Return False

            Dim room = ""
            For Each nm In J과목이름
                ' The last matching entry of J과목이름 whose full name has a room wins.
                If subj <> "" AndAlso nm(0) = subj.Substring(0, 1) AndAlso _j내방.ContainsKey(nm(1)) Then room = If(_j내방(nm(1)), "").Trim()
            Next

            Dim used = 0
            For Each cell In _j남의칸(sem)
                If cell.요일 <> dayIdx OrElse cell.교시 <> period Then Continue For
                ' The same grade and class already taught by someone else in that day and period
                ' always blocks, whatever the room.
                If cell.학년 = grade AndAlso cell.반 = cls Then Return True
                ' Rooms that are empty or "." are not counted toward capacity.
                If room <> "" AndAlso room <> "." AndAlso String.Equals(If(cell.특별실, "").Trim(), room, StringComparison.Ordinal) Then used += 1
            Next

            If room <> "" AndAlso room <> "." Then
                Dim cap = 1
                ' Capacity defaults to 1 and is never below 1. For example, with capacity 2 and
                ' two other cells already in the room at that time, the slot is blocked.
                If _j방수용.ContainsKey(room) Then cap = Math.Max(1, _j방수용(room))
                If used >= cap Then Return True
            End If
            Return False
        End Function

        ''' <summary>
        ''' Counts the empty slots of a semester where this key could not be placed because of
        ''' overlaps.
        ''' </summary>
        Private Function J겹침제외수(slots As List(Of Integer()), work As Dictionary(Of String, String), 원키 As String, sem As Integer) As Integer
            Dim cnt = 0
            For Each sl In slots
                If sl(4) <> sem Then Continue For
                If work(sl(0) & "," & sl(1)) <> "" Then Continue For
                If J겹침막나(sl(2), sl(3) + 1, 원키, sem) Then cnt += 1
            Next
            Return cnt
        End Function

        Private Function J말과목들() As List(Of String)
            Dim names As New List(Of String)
            Try
                Dim sh = SpreadView.ActiveSheet
                If sh Is Nothing Then Return names
                Dim total = 0
                ' Collects each tallied key's first character plus every full name in J과목이름
                ' sharing that character, with no duplicates. Errors are swallowed and the names
                ' gathered so far are returned.
                For Each sk In JAiFit학기별집계(sh, total).Keys
                    Dim sem = 0
                    Dim key = JAiFitSemKeySplit(sk, sem)
                    If key = "" Then Continue For
                    Dim head = key.Substring(0, 1)
                    If Not names.Contains(head) Then names.Add(head)
                    For Each nm In J과목이름
                        If nm(0) = head AndAlso Not names.Contains(nm(1)) Then names.Add(nm(1))
                    Next
                Next
            Catch ex As Exception
            End Try
            Return names
        End Function

        Private Shared Function J말과목맞나(말과목 As String, 원키 As String) As Boolean
            If String.IsNullOrEmpty(말과목) OrElse String.IsNullOrEmpty(원키) Then Return False
            ' Subjects match on their first character only.
            Return 말과목.Substring(0, 1) = 원키.Substring(0, 1)
        End Function

        Private Function J말이막나(dayIdx As Integer, period As Integer, 원키 As String) As Boolean
            If _j말제약 Is Nothing Then Return False
            If _j말제약.손대지말요일.Contains(dayIdx) Then Return True
            For Each spot In _j말제약.비울자리
                If spot(0) <> dayIdx Then Continue For
                ' A spot whose period is 0 blocks the whole day; otherwise only that period is
                ' blocked.
                If spot(1) = 0 OrElse spot(1) = period Then Return True
            Next
            For Each pair In _j말제약.과목금지교시
                If Not J말과목맞나(pair.Key, 원키) Then Continue For
                ' Forbidden periods are compared with the one-based period passed in.
                If pair.Value.Contains(period) Then Return True
            Next
            Return False
        End Function

        Private Function J말선호요일인가(dayIdx As Integer, 원키 As String) As Boolean
            If _j말제약 Is Nothing Then Return False
            ' True when any preferred-day entry for a subject with the same first character lists
            ' this day.
            For Each pair In _j말제약.과목선호요일
                If J말과목맞나(pair.Key, 원키) AndAlso pair.Value.Contains(dayIdx) Then Return True
            Next
            Return False
        End Function

    End Class


End Namespace
