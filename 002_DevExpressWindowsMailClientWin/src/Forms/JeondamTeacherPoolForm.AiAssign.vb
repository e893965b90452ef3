' Weekly-hour assignments are fed into the form's per-slot maps from three sources: an AI edit
' list in JSON, a seeded JeondamHoursCalc.AI배정 run, and last year's matched assignments.
' _subjHours holds, per slot, subject → grade → hours, and _banHours adds a class level below the
' grade. After changing the maps, each path rebuilds the grid rows and refreshes the result panel.
' It then saves a fresh grid snapshot into the selected plan _sel안 and marks that plan as the main
' one, ignoring any save error. The class-count map is loaded lazily into _classMapCache and
' shared by the assignment, staffing-label and last-year code.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm


#Region "수정사항 (207 AI)"

    ''' <summary>
    ''' Reads the "edits" array of the AI reply and returns a status text for the caller to show.
    ''' The text is empty when the user declines the confirmation, and "적용했습니다." after the edits are
    ''' applied. Elements without a "ban" keep class 0, which here means the whole grade.
    ''' </summary>
    Private Function 수정안실행(root As System.Text.Json.JsonElement) As String
        Dim 수정들 = New System.Collections.Generic.List(Of System.Tuple(Of String, String, Integer, Integer, Integer)) '(선생명, 과목, 학년, 반, 새시수)
        Dim arr As System.Text.Json.JsonElement
        If root.TryGetProperty("edits", arr) AndAlso arr.ValueKind = System.Text.Json.JsonValueKind.Array Then
            For Each it In arr.EnumerateArray()
                Dim 선생 As String = ""
                Dim 과목 As String = ""
                Dim 학년 As Integer = 0
                Dim 반 As Integer = 0
                Dim 시수 As Integer = -1
                Dim p As System.Text.Json.JsonElement
                If it.TryGetProperty("teacher", p) Then 선생 = If(p.GetString(), "")
                If it.TryGetProperty("subject", p) Then 과목 = If(p.GetString(), "")
                If it.TryGetProperty("grade", p) Then 학년 = p.GetInt32()
                If it.TryGetProperty("ban", p) Then 반 = p.GetInt32()
                If it.TryGetProperty("hours", p) Then 시수 = p.GetInt32()
                ' Hours start at -1, so an entry with no "hours" is dropped, but an explicit 0 is
                ' kept and later means "remove". For example,
                ' {"teacher":"A","subject":"체육","grade":3,"hours":0} survives this check.
                If 선생 <> "" AndAlso 과목 <> "" AndAlso 학년 > 0 AndAlso Not 시수 < 0 Then 수정들.Add(System.Tuple.Create(선생, 과목, 학년, 반, 시수))
            Next
        End If
        If 수정들.Count = 0 Then Return "수정할 내용을 찾지 못했습니다."
        '검산
        Dim 탈락 = 수정안검산(수정들)
        ' A non-empty result from 수정안검산 is the rejection text, and none of the edits are applied
        ' in that case.
        If 탈락 <> "" Then Return "AI 수정안이 검산에 걸려 적용하지 않았습니다:" & ControlChars.NewLine & 탈락
        Dim msg = New System.Text.StringBuilder("이렇게 바꿉니다:" & ControlChars.NewLine)
        For Each e In 수정들
            msg.Append("  · ").Append(e.Item1).Append(" ").Append(e.Item2).Append(" ").Append(e.Item3).Append("학년")
            If e.Item4 > 0 Then msg.Append(" ").Append(e.Item4).Append("반만")
            msg.AppendLine(" → " & If(e.Item5 = 0, "뺌", CStr(e.Item5) & "시간"))
        Next
        msg.Append(ControlChars.NewLine & "적용할까요?")
        ' Any answer other than Yes returns an empty string, and the maps stay untouched.
        If Not DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, msg.ToString(), "AI 수정안", System.Windows.Forms.MessageBoxButtons.YesNo, System.Windows.Forms.MessageBoxIcon.Question) = System.Windows.Forms.DialogResult.Yes Then Return ""
        '결과표부터 본 모습으로 돌려놓고, 들어온 수정을 얹는다
        Dim snapshot = SnapshotFromGrid()
        For Each e In 수정들
            ' Picks the first snapshot row whose Name matches the teacher and whose Subjects
            ' include the subject. That row's Slot becomes the map key, and an edit with no
            ' matching row is skipped silently.
            Dim dm = snapshot.FirstOrDefault(Function(s) s.Name = e.Item1 AndAlso s.Subjects.Contains(e.Item2))
            If dm Is Nothing Then Continue For
            Dim sn As String = dm.Slot
            ' A class-level edit creates any missing nested dictionaries and stores the value as
            ' given. A zero is kept as an explicit 0 entry here rather than removed.
            If e.Item4 > 0 Then '반만 뜯는 자리
                If Not _banHours.ContainsKey(sn) Then _banHours(sn) = New System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.Dictionary(Of Integer, System.Collections.Generic.Dictionary(Of Integer, Integer)))
                If Not _banHours(sn).ContainsKey(e.Item2) Then _banHours(sn)(e.Item2) = New System.Collections.Generic.Dictionary(Of Integer, System.Collections.Generic.Dictionary(Of Integer, Integer))
                If Not _banHours(sn)(e.Item2).ContainsKey(e.Item3) Then _banHours(sn)(e.Item2)(e.Item3) = New System.Collections.Generic.Dictionary(Of Integer, Integer)
                _banHours(sn)(e.Item2)(e.Item3)(e.Item4) = e.Item5
            Else '학년 전체(등급) 자리
                If Not _subjHours.ContainsKey(sn) Then _subjHours(sn) = New System.Collections.Generic.Dictionary(Of String, System.Collections.Generic.Dictionary(Of Integer, Integer))
                If Not _subjHours(sn).ContainsKey(e.Item2) Then _subjHours(sn)(e.Item2) = New System.Collections.Generic.Dictionary(Of Integer, Integer)
                ' At grade level, zero hours removes the grade, and an emptied subject is removed
                ' as well. For example, if 과학 only had grade 5, then "과학 5 → 0" deletes the whole
                ' 과학 key for that slot.
                If e.Item5 = 0 Then
                    _subjHours(sn)(e.Item2).Remove(e.Item3)
                    If _subjHours(sn)(e.Item2).Count = 0 Then _subjHours(sn).Remove(e.Item2)
                Else
                    _subjHours(sn)(e.Item2)(e.Item3) = e.Item5
                End If
            End If
        Next
        ' Rows are redrawn from the maps, so the grid reflects the edits before the snapshot below
        ' is taken.
        RebuildAllRowsFromSubjHours()
        UpdateResultPanel()
        ' A failed plan save is swallowed, and the method still reports success.
        Try
            JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
            JeondamPlanStore.Set정본안(_sel안)
        Catch
        End Try
        Return "적용했습니다."
    End Function

#End Region

#Region "시험: AI 대화(207) - 한 묶음 확인용 (옵션 창 만들지 않음)"

    ''' <summary>
    ''' Sends a fixed set of seven prompts to EduApiClient.AiTalk207, together with the class id and
    ''' a fresh assignment summary for each prompt. It writes each answer or error to
    ''' aitalk207test.log in the startup folder, using UTF-8 with a byte-order mark. Nothing is
    ''' applied to the grid.
    ''' </summary>
    Public Sub RunAiTalk207Test()
        Dim 문들 = {
            "1 교사는 그대로 두고 나머지만 다시 맞춰",
            "체육은 아무한테도 주지 마",
            "2 교사는 18시간으로 해 줘",
            "3 교사는 5,6학년만 줘",
            "지금 편차가 왜 이래?",
            "4 교사 과학 5학년을 2시간으로 바꿔",
            "없는교사 목표를 30시간으로"
        }
        Dim log As New System.Text.StringBuilder
        log.AppendLine("── 현 배정 요약 ──")
        log.AppendLine(현배정요약())
        For Each q In 문들
            log.AppendLine("━━ " & q)
            Dim 에러 As String = ""
            Dim 답 = EduApiClient.AiTalk207(ShareGuard.MyClassId(), q, 현배정요약(), 에러)
            If String.IsNullOrEmpty(답) Then log.AppendLine("  실패: " & 에러) Else log.AppendLine("  " & 답)
        Next
        System.IO.File.WriteAllText(System.IO.Path.Combine(Application.StartupPath, "aitalk207test.log"),
                                log.ToString(), New System.Text.UTF8Encoding(True))
    End Sub

#End Region

#Region "AI 배정"

    ''' <summary>
    ''' Runs the automatic assignment over the current grid and returns the deviation from 담임실수업편차,
    ''' or -1 on any failure. The silent flag suppresses every message box but does not change the
    ''' return values.
    ''' </summary>
    Private Function DoAIFit(Optional silent As Boolean = False, Optional 제약 As JeondamHoursCalc.배정제약 = Nothing) As Double
        Try
            ' A missing or empty cached map triggers a reload, so a later call can succeed.
            If _classMapCache Is Nothing OrElse _classMapCache.Count = 0 Then _classMapCache = JeondamHoursCalc.학급수맵()
            Dim classMap = _classMapCache
            ' Even after a reload attempt, a missing or empty class map stops the run with -1.
            If classMap Is Nothing OrElse classMap.Count = 0 Then
                If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("학급수 정보를 불러오지 못했습니다(서버). 잠시 후 다시 시도하세요.", "AI 배정",
                                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Exclamation)
                Return -1
            End If

            ' --- 현재 그리드를 TeacherAlloc 리스트로 (자리=Slot, 과목/시수 그대로) ---
            Dim pool = SnapshotFromGrid()
            ' An empty snapshot means there are no teachers to assign, so the run returns -1
            ' before calling the calculator.
            If pool.Count = 0 Then
                If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("전담교사 명단이 비어 있습니다. [학반/전담/비교과]에서 먼저 등록하세요.",
                    "AI 배정", System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Return -1
            End If

            ' --- 권장 학년 ---
            Dim 권장 As Integer() = {1, 2, 3, 4, 5, 6}

            ' --- AI 배정 실행 (매번 다른 씨드) ---
            Dim 씨드 As Integer
            _aiCounter += 1
            씨드 = (System.Environment.TickCount + _aiCounter * 104729) And &H7FFFFFFF
            ' The fifth argument is True exactly when no 배정제약 was passed in. The results are read
            ' back from the pool entries afterwards.
            JeondamHoursCalc.AI배정(pool, classMap, 권장, 씨드, 제약 Is Nothing, 제약, Nothing, Nothing, Nothing, Nothing)


            ' --- 결과를 슬롯/그리드/_subjHours 에 반영 ---
            For Each at In pool
                ' Entries without a slot have no key in _subjHours, so their results are not
                ' stored.
                If String.IsNullOrEmpty(at.Slot) Then Continue For '자리 없는 교사(거의 없음)는 표만
                ' A non-empty HoursMap replaces the slot's grade map. An empty or missing one
                ' clears the slot, so a teacher who was given nothing loses their old hours.
                If at.HoursMap IsNot Nothing AndAlso at.HoursMap.Count > 0 Then
                    _subjHours(at.Slot) = at.HoursMap
                ElseIf _subjHours.ContainsKey(at.Slot) Then
                    _subjHours.Remove(at.Slot)
                End If
            Next

            RebuildAllRowsFromSubjHours()
            UpdateResultPanel()
            Try
                '바뀐 배정을 안에도 저장하고 정본도 그 안으로
                JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
                JeondamPlanStore.Set정본안(_sel안)
            Catch
            End Try
            UpdateSelAnLook()

            ' The deviation is computed on the pool after assignment, independent of whether the
            ' save above succeeded.
            Return JeondamHoursCalc.담임실수업편차(pool, classMap)
        Catch ex As Exception
            If Not silent Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("자동 배정 오류: " & ex.Message, "자동 배정",
                                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
            Return -1
        End Try
    End Function

#End Region

#Region "배정 안 - 담기/적용"

    ''' <summary>
    ''' Stores the current grid snapshot under the plan number from Sel안() and refreshes the balance
    ''' status. Unlike the assignment paths, it does not mark the plan as the main one.
    ''' </summary>
    Private Sub On배정안담기(sender As Object, e As EventArgs)
        Try
            ' A save error skips the confirmation message and shows a warning instead.
            JeondamPlanStore.Save안(Sel안(), SnapshotFromGrid())
            UpdateBalanceStatus(fpTeacher.ActiveSheet)
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("현재 배정을 안" & Sel안() & "에 담았습니다.", "배정안",
                                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("배정안을 담지 못했습니다: " & ex.Message, "배정안",
                                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>
    ''' Loads a saved plan back into the grid and switches the view marker _보는것 to "안". A plan that
    ''' was never stored only produces a hint, and other errors are ignored silently.
    ''' </summary>
    Private Sub On배정안적용(sender As Object, e As EventArgs)
        Try
            Dim idx = Sel안()
            If Not JeondamPlanStore.Has안(idx) Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("안" & idx & "에 저장된 배정이 없습니다. 먼저 [담기].", "배정안",
                                    System.Windows.Forms.MessageBoxButtons.OK, System.Windows.Forms.MessageBoxIcon.Information)
                Return
            End If
            ApplySnapshotToGrid(JeondamPlanStore.Load안(idx))
            _보는것 = "안"
            UpdateSelAnLook()
        Catch
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Fills lblProper with the recommended staffing text and color for the current class counts.
    ''' Only a null cache triggers a reload here, so an empty cached map just clears the label.
    ''' </summary>
    Private Sub Update적정인원()
        Try
            If lblProper Is Nothing Then Return
            If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()
            Dim cm = _classMapCache
            If cm Is Nothing OrElse cm.Count = 0 Then lblProper.Text = "" : Return

            ' The value -1 marks "roster unavailable", so a roster that loads but is empty still
            ' counts as 0 and does not fall back to the grid.
            Dim 전담수 As Integer = -1
            Try
                Dim roster = JeondamRosterSync.GetRosterOf(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), If(AppSettings.gYear, ""), "전담")
                If roster IsNot Nothing Then 전담수 = roster.Count
            Catch
            End Try
            ' The fallback counts slots that have rows and a non-blank name in column 2 of their
            ' first row.
            If 전담수 < 0 Then
                Dim sv = fpTeacher.ActiveSheet
                전담수 = 0
                If sv IsNot Nothing Then
                    For 슬롯번호 As Integer = 1 To SLOT_COUNT
                        If _슬롯줄수(슬롯번호) <= 0 Then Continue For
                        Dim nm As String = If(sv.Cells(슬롯첫행(슬롯번호), 2).Value, "").ToString().Trim()
                        If nm <> "" Then 전담수 += 1
                    Next
                End If
            End If

            lblProper.Text = JeondamRule.인원권장말(cm, 전담수)
            lblProper.ForeColor = JeondamRule.인원색(cm, 전담수)
        Catch
        End Try
    End Sub


    ''' <summary>
    ''' Requires a non-empty roster of this year's 전담 teachers before opening LastYearJeondamForm.
    ''' The dialog's result is applied only on OK with a non-null 넣을것.
    ''' </summary>
    Private Sub btnLastYear_Click(sender As Object, e As EventArgs) Handles btnLastYear.Click
        Try
            If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()
            Dim roster As List(Of String) = Nothing
            Try
                roster = JeondamRosterSync.GetRosterOf(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), If(AppSettings.gYear, ""), "전담")
            Catch
            End Try
            If roster Is Nothing OrElse roster.Count = 0 Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "올해 전담 명부가 비어 있습니다." & ControlChars.NewLine &
                                "[학반/전담/비교과]에서 먼저 등록해 주십시오.", Me.Text)
                Return
            End If
            Using dlg As New LastYearJeondamForm(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), roster, _classMapCache)
                If dlg.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK OrElse dlg.넣을것 Is Nothing Then Return
                작년배정담기(dlg.넣을것, dlg.시수그대로)
            End Using
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "작년 자료를 불러오지 못했습니다: " & ex.Message, Me.Text)
        End Try
    End Sub

    '작년 자료를 지금 표에 담아 둔다. [저장]을 눌러야 서버에 남는다.
    Private Sub 작년배정담기(맞춤 As JeondamLastYear.맞춤결과, 시수그대로 As Boolean)
        ' The new hours are set on the grid and saved to the local plan store, and 모든슬롯줄맞추기
        ' re-aligns the slot rows.
        Try
            Dim sv = fpTeacher.ActiveSheet
            If sv Is Nothing OrElse 맞춤 Is Nothing Then Return
            '올해 표의 이름 → 그 이름이 올라 있는 줄 번호
            Dim 줄번호 As New Generic.Dictionary(Of String, String)(System.StringComparer.OrdinalIgnoreCase)
            ' Builds a case-insensitive map from each normalized teacher name to its slot name.
            ' When a name appears in two slots, the first slot wins. SlotName is zero-based, hence
            ' 슬롯번호 - 1.
            For 슬롯번호 As Integer = 1 To SLOT_COUNT
                If _슬롯줄수(슬롯번호) <= 0 Then Continue For
                Dim 이름 As String = If(sv.Cells(슬롯첫행(슬롯번호), 2).Value, "").ToString().Trim()
                이름 = JeondamGridStyle.이름만(이름)
                If 이름 <> "" AndAlso Not 줄번호.ContainsKey(이름) Then 줄번호(이름) = SlotName(슬롯번호 - 1)
            Next
            Dim 담은수 = 0, 빠진수 = 0
            For Each 짝 In 맞춤.짝들
                Dim 슬롯 As String = Nothing
                ' A pair whose current-year name is not in the grid is counted as skipped, and
                ' that slot is left as it was.
                If Not 줄번호.TryGetValue(JeondamGridStyle.이름만(짝.올해이름), 슬롯) Then
                    빠진수 += 1 : Continue For
                End If
                '작년 시수를 과목별로 옮긴다. 학년·학급 틀에 얹어 넣어 빈 칸·0 을 맞춘다.
                _subjHours(슬롯) = New Generic.Dictionary(Of String, Generic.Dictionary(Of Integer, Integer))
                ' Both maps for a matched slot are replaced wholesale, so any hours this year's
                ' grid had in that slot are dropped.
                _banHours(슬롯) = New Generic.Dictionary(Of String, Generic.Dictionary(Of Integer, Generic.Dictionary(Of Integer, Integer)))
                For Each 과목 As String In 짝.작년.과목들
                    If String.IsNullOrWhiteSpace(과목) Then Continue For
                    Dim 학년합 As New Generic.Dictionary(Of Integer, Integer)
                    Dim 학반별 As New Generic.Dictionary(Of Integer, Generic.Dictionary(Of Integer, Integer))
                    For Each 학년 As Integer In 짝.작년.반별.Keys
                        '올해 그 학년이 몇 반인지(전담 화면은 학급별 칸을 그 수만큼 보여 준다)
                        Dim 올해반수 As Integer = 1
                        ' The number of class columns is clamped to the range 1 to 8. A grade
                        ' missing from the map gets 1, so 10 classes become 8 and 0 classes become
                        ' 1.
                        If _classMapCache IsNot Nothing AndAlso _classMapCache.ContainsKey(학년) Then
                            올해반수 = Math.Max(1, Math.Min(8, _classMapCache(학년)))
                        End If
                        Dim 주당 As Integer = JeondamHoursCalc.주당시수(과목, 학년)
                        Dim 반별시수 As New Generic.Dictionary(Of Integer, Integer)
                        Dim 학년합계 As Integer = 0
                        For 반 As Integer = 1 To 올해반수
                            Dim 값 As Integer
                            ' With 시수그대로, last year's per-class hours are copied, and a class with
                            ' no entry gets 0. Otherwise every class gets the subject's weekly
                            ' hours for that grade if any class last year had more than zero.
                            If 시수그대로 AndAlso 짝.작년.반별(학년).ContainsKey(반) Then
                                값 = 짝.작년.반별(학년)(반)
                            ElseIf 시수그대로 Then
                                값 = 0 '본 반인데 먹은 게 없으면 0
                            Else
                                '등급 맞춤: 한 칸이라도 했으면 주당 시수 한 번
                                값 = If(짝.작년.반별(학년).Values.Any(Function(x) x > 0), 주당, 0)
                            End If
                            반별시수(반) = 값
                            ' The grade-level value is the largest per-class value, not a sum.
                            ' Classes with 2, 3 and 0 hours give 3.
                            If 값 > 학년합계 Then 학년합계 = 값
                        Next
                        ' Grades where every class is 0 are left out. A subject with no remaining
                        ' grade is left out of both maps by the check below.
                        If 학년합계 > 0 Then
                            학년합(학년) = 학년합계
                            학반별(학년) = 반별시수
                        End If
                    Next
                    If 학년합.Count > 0 Then
                        _subjHours(슬롯)(과목) = 학년합
                        _banHours(슬롯)(과목) = 학반별
                    End If
                Next
                담은수 += 1
            Next
            모든슬롯줄맞추기()
            ' Status and result panel are refreshed only after all slots are filled, so the totals
            ' cover every imported teacher.
            UpdateBalanceStatus(sv)
            UpdateResultPanel()
            Try
                '잠깐 둔 것을 지금 드는 배정안에도 남겨 두어, 안/비교로
                JeondamPlanStore.Save안(_sel안, SnapshotFromGrid())
                JeondamPlanStore.Set정본안(_sel안)
            Catch
            End Try
            ' The message names both counts and is also placed in lblStatus so it stays visible
            ' after the box closes.
            Dim msg = $"작년 배정 {담은수}건을 담았습니다."
            If 빠진수 > 0 Then msg &= $" ({빠진수}건은 올해 명부에 그 분이 없어 담지 못했습니다)"
            msg &= "  ·  [저장]을 눌러야 서버에 남습니다."
            lblStatus.Text = msg
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, msg, Me.Text)
        Catch ex As Exception
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(Me, "담는 중 오류: " & ex.Message, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Runs only when the environment variable LANLENIX_207DLG is "1". It logs its entry to
    ''' jun_err.log and queues a call that waits 1.5 seconds on the UI thread, then opens the
    ''' staffing criteria window as if lblProper had been clicked.
    ''' </summary>
    Private Sub 시험기준창() Handles Me.Shown
        Try
            If System.Environment.GetEnvironmentVariable("LANLENIX_207DLG") <> "1" Then Return
            Try
                System.IO.File.AppendAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "jun_err.log"),
                    DateTime.Now.ToString("HH:mm:ss ") & "시험기준창 들어옴" & ControlChars.NewLine)
            Catch
            End Try
            ' BeginInvoke runs the delegate after the Shown handler returns. Errors inside it are
            ' appended to jun_err.log instead of surfacing.
            Me.BeginInvoke(CType(Sub()
                                     Try
                                         System.Threading.Thread.Sleep(1500)
                                         lblProper_Click(Nothing, EventArgs.Empty)
                                     Catch ex As Exception
                                         Try
                                             System.IO.File.AppendAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "jun_err.log"), "호출오류 " & ex.ToString() & ControlChars.NewLine)
                                         Catch
                                         End Try
                                     End Try
                                 End Sub, VoidAction))
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Opens the staffing criteria view using the total class count for grades 1 to 6 and the
    ''' upper-grade count from JeondamRule.
    ''' </summary>
    Private Sub lblProper_Click(sender As Object, e As EventArgs) Handles lblProper.Click
        Try
            If _classMapCache Is Nothing Then _classMapCache = JeondamHoursCalc.학급수맵()
            Dim 고학년 As Integer = JeondamRule.고학년학급수(_classMapCache)
            Dim 전체반수 As Integer = 0
            If _classMapCache IsNot Nothing Then
                For 학년 As Integer = 1 To 6
                    ' Negative counts are treated as 0 and grades missing from the map add
                    ' nothing. Counts 3, 3, 3, 3, 4, 4 give 20.
                    If _classMapCache.ContainsKey(학년) Then 전체반수 += Math.Max(0, _classMapCache(학년))
                Next
            End If
            Show인원기준(전체반수, 고학년)
        Catch ex As Exception
            ' Errors are logged with a timestamp to jun_err.log, and a failure to write the log is
            ' ignored.
            Try
                System.IO.File.AppendAllText(System.IO.Path.Combine(System.Windows.Forms.Application.StartupPath, "jun_err.log"), DateTime.Now.ToString("HH:mm:ss ") & ex.ToString() & ControlChars.NewLine)
            Catch
            End Try
        End Try
    End Sub

End Class
End Namespace
