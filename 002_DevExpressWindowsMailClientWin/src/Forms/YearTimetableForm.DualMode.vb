' Runs a dual-window mode that pairs this year timetable with a partner form. It can place the two
' side by side and hide the weekly and remarks columns. In curriculum mode it also follows subject
' changes signalled from elsewhere in the process and sends the grid cells matching the partner's
' subject codes. dualMode, dualSlimActive, dualLastSubjectName and dualLiveTimer are shared across
' these methods. Calls to KickDualLive restart the timer, and only its Tick calls PushDualLiveNow,
' so a burst of edits produces one push. The file also holds cell-classification and fit helpers
' that map subject aliases and check slot constraints.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Services
Namespace Forms
    Partial Public Class YearTimetableForm
        Inherits EduXtraForm

        ' 교육과정 기본과목명 — 이 목록 밖의 글자는 '글자칸'

        ' 지정 시 해당 과목 키를 맨 앞으로

        Private Sub EndDualMode(ByVal restoreLayout As Boolean)
            If dualMode = DualKind.None Then Return
            ' The mode is captured before dualMode is reset to None, so that a curriculum exit can
            ' still clear the search filter. Resetting first also makes any pending KickDualLive
            ' or PushDualLiveNow return early.
            Dim wasCurriculum = (dualMode = DualKind.Curriculum)
            dualMode = DualKind.None
            Try : dualLiveTimer.Stop() : Catch : End Try   ' 2중 모드 해제 — 디바운스 파기
            DetachDualPartner()
            ' 교육과정 2중 종료 — 필터 해제
            If wasCurriculum Then
                Try : ClearSubjectFind() : Catch : End Try   ' 검색 필터 해제 — 본래 상태 회복
                dualLastSubjectName = ""      ' 잔상 방지
            End If
            ' The state is set to Normal before Bounds is assigned, because bounds set on a
            ' maximized window would not take effect. The saved bounds are restored only if they
            ' were recorded, and the window is maximized again only if it was maximized before.
            If restoreLayout Then
                ExitSlimMode()
                Try
                    Me.WindowState = FormWindowState.Normal
                    If dualPrevBounds <> Rectangle.Empty Then Me.Bounds = dualPrevBounds
                    If dualPrevState = FormWindowState.Maximized Then Me.WindowState = FormWindowState.Maximized
                Catch : End Try
            Else
                ' 배치 복원 없이 슬림 표시만 해제
                dualSlimActive = False
            End If
        End Sub

        ''' <summary>
        ''' 2중 창 슬림 표시 — 주간 열과 비고 열을 숨긴다.
        ''' </summary>
        Private Sub EnterSlimMode()
            Try
                ' Columns from COL_WEEKLY_START through 88 are hidden, capped at the sheet's last
                ' column so a narrow sheet never indexes past its end.
                If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
                Dim sv As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                Dim last = Math.Min(88, sv.ColumnCount - 1)
                For c As Integer = COL_WEEKLY_START To last
                    sv.Columns(c).Visible = False
                Next
                If COL_BIGO < sv.ColumnCount Then sv.Columns(COL_BIGO).Visible = False
                dualSlimActive = True
                Try : PositionToolPanel() : Catch : End Try
            Catch : End Try
        End Sub

        Private Sub ExitSlimMode()
            ' This does nothing unless EnterSlimMode ran. The flag is cleared before the sheet
            ' checks, so an empty sheet still leaves the form out of slim mode.
            If Not dualSlimActive Then Return
            Try
                dualSlimActive = False
                If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
                Dim sv As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
                If COL_BIGO < sv.ColumnCount Then sv.Columns(COL_BIGO).Visible = True
                ' Columns 83 through 88 are shown again only when hours are turned on.
                ' ApplyWeeklyColumnVisibility then reapplies its own visibility rules to the
                ' weekly columns.
                If chkShowHours.Checked Then
                    Dim last = Math.Min(88, sv.ColumnCount - 1)
                    For c As Integer = 83 To last
                        sv.Columns(c).Visible = True
                    Next
                    Try : ApplyWeeklyColumnVisibility() : Catch : End Try
                End If
                Try : PositionToolPanel() : Catch : End Try
            Catch : End Try
        End Sub

        ''' <summary>
        ''' 2중 배치 — 이 창을 화면 왼쪽 절반, partner 창을 오른쪽 절반으로.
        ''' </summary>
        Private Sub ArrangeDualLayout(ByVal partner As Form)
            Try
                Dim wa As Rectangle = Screen.FromControl(Me).WorkingArea
                If CInt(Me.WindowState) <> CInt(FormWindowState.Normal) Then Me.WindowState = FormWindowState.Normal
                If CInt(partner.WindowState) <> CInt(FormWindowState.Normal) Then partner.WindowState = FormWindowState.Normal
                ' Integer division gives this form the smaller half, and the partner takes the
                ' rest. A working width of 1921 gives 960 here and 961 to the partner.
                Dim halfW = wa.Width \ 2
                Me.SetBounds(wa.Left, wa.Top, halfW, wa.Height)
                partner.SetBounds(wa.Left + halfW, wa.Top, wa.Width - halfW, wa.Height)
                partner.BringToFront()
                Me.Activate()
            Catch : End Try
        End Sub

        Private Sub HighlightDualSubject(ByVal 과목명 As String)
            Try
                ' The name is remembered before matching so that a reload in On교육과정ChangedExternal
                ' can call this method again with it.
                If 과목명 = "" Then Return
                dualLastSubjectName = 과목명 ' 다시 불러온 뒤 이어줌
                Dim ch As String = Strings.Left(과목명, 1)
                ' Only the first character of the name is compared with the first character of
                ' each combo item, and the first item that matches wins.
                For i As Integer = 0 To cboSubject.Items.Count - 1
                    If Strings.Left(cboSubject.Items(i).ToString, 1) = ch Then
                        ' When the item is already selected, the search is run again directly.
                        ' Otherwise the item is selected, and RunSubjectFind is called only if
                        ' subjectFindActive is still false after that.
                        If cboSubject.SelectedIndex = i Then
                            RunSubjectFind()
                        Else
                            cboSubject.SelectedIndex = i
                            If Not subjectFindActive Then RunSubjectFind()
                        End If
                        Return
                    End If
                Next
                ' If no combo item starts with that character, the search falls back to the
                ' character together with the full name.
                RunSubjectFindByChar(ch, 과목명)
            Catch : End Try
        End Sub

        ''' <summary>
        ''' 같은 프로세스의 다른 화면에서 교육과정이 바뀌었다는 신호.
        ''' UI 스레드에서 BeginInvoke 로 다시 불러온다.
        ''' </summary>
        Private Sub On교육과정ChangedExternal(ByVal 학년 As Integer)
            Try
                ' These checks run on the calling thread. BeginInvoke needs a live, created
                ' handle, and signals for other grades (학년 ≠ thak) are ignored.
                If IsDisposed OrElse Disposing Then Return
                If Not IsHandleCreated Then Return
                If 학년 <> thak Then Return
                ' Both caches are cleared before the reload is queued, so the LoadData call sees
                ' fresh curriculum data.
                reclassContentCache.Clear()   ' 재배치 내용 캐시 버림
                mvCurriCache.Clear()          ' 학기 보기의 교육과정 캐시 버림
                BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            LoadData(Nothing)
                            ' After a reload, slim mode is applied again and the last highlighted
                            ' subject is restored. The multi view is also redrawn if it is active.
                            If dualMode = DualKind.Curriculum Then
                                If dualSlimActive Then EnterSlimMode()
                                If dualLastSubjectName <> "" Then HighlightDualSubject(dualLastSubjectName)
                            End If
                            If multiViewMode <> 0 Then
                                Try : RenderMultiView() : Catch : End Try
                            End If
                        Catch : End Try
                    End Sub))
            Catch : End Try
        End Sub

        ''' <summary>
        ''' 같은 프로세스의 다른 화면에서 교육과정 과목이 바뀌었다는 신호. UI 스레드에서만 조작.
        ''' </summary>
        Private Sub On교육과정과목ChangedExternal(ByVal 학년 As Integer, ByVal 과목명 As String)
            Try
                If IsDisposed OrElse Disposing Then Return
                If Not IsHandleCreated Then Return
                If 학년 <> thak Then Return
                ' The highlight only runs while the partner is the curriculum editor.
                If dualMode <> DualKind.Curriculum Then Return
                BeginInvoke(New MethodInvoker(
                    Sub()
                        Try
                            HighlightDualSubject(과목명)
                        Catch : End Try
                    End Sub))
            Catch : End Try
        End Sub

        Private Sub ShowSisuIfHidden()
            Try
                ' This returns when sisuForm is missing, disposed or already visible. The stored
                ' closed preference is cleared so the form stays shown.
                If sisuForm Is Nothing OrElse sisuForm.IsDisposed OrElse sisuForm.Visible Then Return
                sisuForm.Visible = True
                sisuForm.BringToFront()
                SetSisuFormClosedPref(False)
                Try : UpdateHoursSummary(True) : Catch : End Try
            Catch : End Try
        End Sub

        Private Sub KickDualLive()
            ShowSisuIfHidden()
            If dualMode <> DualKind.Curriculum Then Return
            ' Calling Stop before Start restarts the interval, so each call postpones the push.
            ' This is the debounce.
            dualLiveTimer.Stop()
            dualLiveTimer.Start()
        End Sub

        Private Sub dualLiveTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles dualLiveTimer.Tick
            ' The timer is stopped first so that it fires only once for each kick.
            dualLiveTimer.Stop()
            PushDualLiveNow()
        End Sub

        Private Sub PushDualLiveNow()
            Try
                If dualMode <> DualKind.Curriculum Then Return
                ' The push needs the partner to be a live EduCurriculumEditForm that has a subject
                ' name. Any other state returns without raising anything.
                Dim manager = TryCast(dualPartner, EduCurriculumEditForm)
                If manager Is Nothing OrElse manager.IsDisposed Then Return
                If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return

                Dim subjectName = manager.SubjectName
                If subjectName = "" Then Return

                Dim matchCodes = manager.BuildScheduleMatchCodes()
                Dim gridEntries = ExtractGridEntriesForLive(matchCodes)

                ' The grade (thak), the class (tban), the subject and the matching cells are sent
                ' through EasyEduDb. An empty list is still raised when no cell matches.
                EasyEduDb.Raise연간시간표Live(thak, tban, subjectName, gridEntries)
            Catch
                ' 교육과정 편집 창이 닫힌 직후 등 — 조용히 건너뛴다
            End Try
        End Sub

        Private Function ExtractGridEntriesForLive(matchCodes As HashSet(Of String)) As List(Of YearGridEntry)
            Dim result As New List(Of YearGridEntry)
            ' Without match codes, no cell can match, so an empty list is returned at once.
            If matchCodes Is Nothing OrElse matchCodes.Count = 0 Then Return result

            Dim sv = Spread.ActiveSheet
            If sv Is Nothing Then Return result

            Dim baseYear As Integer = 0
            ' If gYear is missing or cannot be parsed, the current year is used instead.
            Integer.TryParse(AppSettings.gYear & "", baseYear)
            If baseYear = 0 Then baseYear = DateTime.Now.Year

            Dim weekNo As Integer = 0
            ' Scanning starts at row 2, and column 2 holds the week text. Rows with blank week
            ' text are skipped and do not advance weekNo.
            For r = 2 To sv.RowCount - 1
                Dim sWeek As String = SafeGetText(sv, r, 2)
                If sWeek.Trim = "" Then Continue For
                weekNo += 1

                Dim wn As Integer = 0
                Integer.TryParse(SafeGetText(sv, r, 1), wn)
                ' A number in column 1 takes priority, and the running count of non-blank rows is
                ' only the fallback.
                If wn <= 0 Then wn = weekNo

                ' The start date is the part before "~", or before "-" if there is no "~". For
                ' "3.2~3.8" it is "3.2", which gives month 3 and day 2.
                Dim idx = sWeek.IndexOf("~")
                If idx < 0 Then idx = sWeek.IndexOf("-")
                If idx <= 0 Then Continue For

                Dim sDate = sWeek.Substring(0, idx).Trim()
                Dim dotIdx = sDate.IndexOf(".")
                If dotIdx <= 0 Then Continue For

                Dim mm As Integer = 0, dd As Integer = 0
                Integer.TryParse(sDate.Substring(0, dotIdx).Trim(), mm)
                Integer.TryParse(sDate.Substring(dotIdx + 1).Trim(), dd)
                If mm <= 0 OrElse dd <= 0 Then Continue For

                Dim entryDate As DateTime
                Try
                    ' Months 1 and 2 belong to the following year, so "1.7~1.11" falls in baseYear
                    ' + 1. An impossible date such as month 13 skips the row.
                    entryDate = New DateTime(If(mm < 3, baseYear + 1, baseYear), mm, dd)
                Catch
                    Continue For
                End Try

                ' The date is stepped back to Monday so that di can add 0 to 4 days for Monday
                ' through Friday.
                While entryDate.DayOfWeek <> DayOfWeek.Monday
                    entryDate = entryDate.AddDays(-1)
                End While

                ' Each day has 10 period columns starting at dayCols(di). For example, di = 1 and
                ' p = 2 reads column dayCols(1)+2 and records period 3 on Monday plus one day.
                For di = 0 To 4
                    For p = 0 To 9
                        Dim c = dayCols(di) + p
                        If c >= sv.ColumnCount Then Continue For
                        Dim v As String = If(CleanCellValue(sv, r, c), "").Trim()
                        If v = "" Then Continue For
                        Dim t = CleanCellTag(sv, r, c)
                        ' Vacation, holiday and event-day cells never count, even if their text
                        ' matches a code.
                        If t = "vacation" OrElse t = "holiday" OrElse t = "eventday" Then Continue For
                        If Not matchCodes.Contains(v) Then Continue For

                        Dim d = entryDate.AddDays(di)
                        result.Add(New YearGridEntry() With {
                            .DateStr = CStr(d.Month) & "." & CStr(d.Day),
                            .DayOfWeek = dayNames6(di),
                            .Period = p + 1,
                            .Tag = t,
                            .Value = v,
                            .EntryDate = d,
                            .WeekNo = wn,
                            .WeekPeriod = sWeek
                        })
                    Next
                Next
            Next
            Return result
        End Function

        Public Sub RefreshFromExternal()
            Try : LoadData(Nothing) : Catch : End Try
        End Sub

        ''' <summary>
        ''' 해당 셀의 보호 갈래(성격) — 셀 Tag 기반.
        ''' 고정/행사·비교과/전담/특별실/공휴일/방학/머리줄/휴업·대체/학교자율을 반환,
        ''' 교육과정 기본과목명이 아닌 글자면 '글자칸', 정상 수업칸이면 ''.
        ''' </summary>
        Private Function 보호갈래(s As FarPoint.Win.Spread.SheetView, r As Integer, c As Integer) As String
            Try
                ' Tags are checked first, so a tagged cell is classified by its tag whatever text
                ' it holds.
                Dim tg As String = If(s.Cells(r, c).Tag, "").ToString()
                Select Case tg
                    Case "fixed" : Return "고정"
                    Case "event", "eventday" : Return "행사·비교과"
                    Case "jeondam", "jtime" : Return "전담"
                    Case "ttime" : Return "특별실"
                    Case "holiday" : Return "공휴일"
                    Case "vacation" : Return "방학"
                    Case "summary", "sem2_separator" : Return "머리줄"
                End Select

                ' 휴업·대체수업: 값 글자가 '휴'/'대'/'행'/'재'
                Dim val As String = SafeGetText(s, r, c).Trim()
                If val = "휴" OrElse val = "대" OrElse val = "행" OrElse val = "재" Then
                    Return "휴업·대체"
                End If

                ' '학' 칸은 '학교자율' 범주로 판정 (EASYEDU_AIHAK_OLD=1 이면 기존대로)
                If val = "학" AndAlso Environment.GetEnvironmentVariable("EASYEDU_AIHAK_OLD") <> "1" Then
                    Return "학교자율"
                End If

                ' 그 외: 격자에 적힌 글자가 교육과정 기본과목명이 아니면 '글자칸'
                If val <> "" AndAlso Not validSubjects.Contains(val) Then
                    Return "글자칸"
                End If
            Catch : End Try
            ' Normal cells, empty cells and any exception all return an empty string.
            Return "" ' 정상 수업칸
        End Function

        Private Function 말이막나(dayIdx As Integer, period As Integer, subj As String) As Boolean
            ' With no constraint object loaded, no slot is ever blocked.
            If _말제약 Is Nothing Then Return False
            If _말제약.손대지말요일.Contains(dayIdx) Then Return True
            For Each slot As Integer() In _말제약.비울자리
                ' A slot period of 0 blocks the whole day, while any other value blocks only that
                ' period.
                If slot(0) = dayIdx AndAlso (slot(1) = 0 OrElse slot(1) = period) Then Return True
            Next
            For Each kv As KeyValuePair(Of String, HashSet(Of Integer)) In _말제약.과목금지교시
                ' A forbidden-period key applies when its AiFitKey form, or its first character,
                ' equals subj.
                If AiFitKey(kv.Key) = subj OrElse kv.Key.Substring(0, 1) = subj Then
                    If kv.Value.Contains(period) Then Return True
                End If
            Next
            Return False
        End Function

        Private Shared Function AiFitAxisFirst(keys As List(Of String)) As List(Of String)
            ' With no axis subject set, the same list is returned unchanged.
            If AiFitAxisSubject = "" Then Return keys
            Dim first As New List(Of String)
            Dim rest As New List(Of String)
            For Each k As String In keys
                ' The first two characters of a key are skipped before it is compared with the
                ' axis subject. Both groups keep their original order, so with axis "X",
                ' {"12X","34Y","56X"} becomes {"12X","56X","34Y"}.
                If k.Length > 2 AndAlso k.Substring(2) = AiFitAxisSubject Then
                    first.Add(k)
                Else
                    rest.Add(k)
                End If
            Next
            first.AddRange(rest)
            Return first
        End Function

        Private Shared Function AiFitDiffColor(v As Integer) As Color
            ' Positive differences are shown in red, negative ones in blue and zero in black.
            If v > 0 Then
                Return Color.Red
            ElseIf v < 0 Then
                Return Color.Blue
            Else
                Return Color.Black
            End If
        End Function

        Private Function AiFitKey(v As String) As String
            Dim k As String = v
            ' The mapping to "창" is applied first. The "통" and "학" checks then test the possibly
            ' changed key, so a value that ChangcheRule.총합포함 accepts always maps to "창".
            If ChangcheRule.총합포함(v) Then k = "창"
            If k = "통합" Then k = "통"
            ' Every listed alias for school autonomy collapses to "학", so they share one key in
            ' the fit checks.
            If k = "학자시간" OrElse k = "학교" OrElse k = "학자" OrElse k = "학교자율" OrElse k = "학교자율시간" OrElse k = "학교자율과정" OrElse k = "융" Then k = "학"
            Return k
        End Function

    End Class
End Namespace
