' Part of the year-timetable form that edits and inspects the active spreadsheet grid. Run말로고치기
' takes a free-text request and parses it, by AI first and otherwise by rules. After the user
' confirms, it stores the result in _말제약 only while RunAiSisuFit runs. 건강진단하기 reads the grid
' without changing it and collects week shapes, repeated subjects, triple runs, gaps, hour gaps
' and per-semester progress coverage, then hands them to AiHealth for the judging. ApplyAiFitMoves
' writes a list of moves into cells, highlights the ones that changed, logs the ones it could not
' write, and refreshes the form's summaries.
Namespace Forms
Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    '  말로 고치기에서 알아들은 약속 — 맞춤이 도는 동안만 걸어 둔다

    Private Sub Run말로고치기()
        ' Stays empty unless the OK handler accepts non-blank text, and it is checked again after
        ' the dialog closes.
        Dim msg As String = ""
        Using f As New DevExpress.XtraEditors.XtraForm
            f.Text = "말로 고치기"
            f.StartPosition = FormStartPosition.CenterParent
            f.ClientSize = New Size(620, 260)
            f.MinimizeBox = False : f.MaximizeBox = False
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            Dim lbl As New Label With {.Dock = DockStyle.Top, .Height = 76, .Padding = New Padding(14, 12, 14, 4),
                                       .Font = New Font("맑은 고딕", 9.5F), .ForeColor = Color.FromArgb(80, 95, 110), .Text =
                "고치고 싶은 것을 말하듯 적어 주세요." & ChrW(13) & ChrW(10) &
                "  금요일 5교시 비워 · 금요일은 4교시까지 · 목요일은 건드리지 마" & ChrW(13) & ChrW(10) &
                "  국어는 1교시에 두지 마 · 체육 금요일로 · 수학 아침에"}
            Dim tb As New TextBox With {.Multiline = True, .Dock = DockStyle.Fill, .Font = New Font("맑은 고딕", 11.0F),
                                        .ScrollBars = ScrollBars.Vertical}
            Dim bottom As New Panel With {.Dock = DockStyle.Bottom, .Height = 52, .BackColor = Color.White}
            ' Both buttons are placed from the 620-pixel client width: OK at x=380 ends at 490,
            ' and Cancel at x=500 ends at 600, which leaves a 20-pixel right margin.
            Dim btnOk As New DevExpress.XtraEditors.SimpleButton With {.Text = "알아듣기",
                .Size = New Size(110, 34), .Location = New Point(f.ClientSize.Width - 240, 9)}
            Dim btnX As New DevExpress.XtraEditors.SimpleButton With {.Text = "취소",
                .Size = New Size(100, 34), .Location = New Point(f.ClientSize.Width - 120, 9)}
            btnOk.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
            btnX.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.HotFlat
            ' Blank input shows a message and keeps the dialog open; otherwise setting
            ' DialogResult closes the modal dialog with OK.
            AddHandler btnOk.Click, Sub()
                                        If String.IsNullOrWhiteSpace(tb.Text) Then
                                            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                                                                                       "적을 말씀이 없는데요.", "말로 고치기")
                                        Else
                                            msg = tb.Text : f.DialogResult = DialogResult.OK
                                        End If
                                    End Sub
            ' Closing without setting a result makes ShowDialog return something other than OK, so
            ' the method returns at the next check.
            AddHandler btnX.Click, AddressOf f.Close
            bottom.Controls.AddRange(New Control() {btnOk, btnX})
            ' The Fill text box is added first so that, under WinForms docking order, the bottom
            ' panel and top label dock before it and the box takes only the space left between
            ' them.
            f.Controls.Add(tb) : f.Controls.Add(lbl) : f.Controls.Add(bottom)
            ' Returning inside Using still disposes the dialog.
            If f.ShowDialog(Me) <> DialogResult.OK Then Return
        End Using
        If String.IsNullOrWhiteSpace(msg) Then Return
        '   AI가 있으면 AI 우선, 없으면 기본 규칙으로 알아듣는다
        Dim msgA As String = "기본 규칙", aiCheck As String = "", aiWhy As String = ""
        ' A Nothing result means the AI produced no answer; aiCheck is read after the call.
        Dim r = Modules.YearTime.AiTalk.알아듣기AI(msg, validSubjects, Services.ShareGuard.MyClassId(), aiCheck, aiWhy)
        If r IsNot Nothing Then
            msgA = "AI"
            ' When the AI answers but found nothing and aiCheck has text, that text is shown and
            ' the method stops without trying the rule-based parser.
            If Not r.있나 AndAlso aiCheck <> "" Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(aiCheck, "말로 고치기 (AI)", MessageBoxButtons.OK, MessageBoxIcon.Question) : Return
        Else
            ' The rule-based parser runs only when the AI returned Nothing.
            r = Modules.YearTime.AiTalk.알아듣기(msg, validSubjects)
        End If
        Dim b = Modules.YearTime.AiTalk.되읽기(r)
        If msgA = "AI" Then b = "[AI가 알아들었습니다]" & ChrW(13) & ChrW(10) & b
        ' When nothing usable was understood, the readback is shown, or a default message if the
        ' readback is empty, and no fit is run.
        If Not r.있나 Then
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(If(b = "", "무슨 말씀인지 못 알아들었습니다.", b),
                            "말로 고치기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        If DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(b & ChrW(13) & ChrW(10) & "이대로 계획을 만들까요?" & ChrW(13) & ChrW(10) &
                        "(과목별 총 시수는 그대로 두고 자리만 옮깁니다)", "말로 고치기",
                        MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        '  알아들은 약속을 걸어 두고 맞춤을 돌린 뒤 치운다
        _말제약 = r
        Try
            RunAiSisuFit()
        Finally
            _말제약 = Nothing
        End Try
    End Sub

    ' ================== AI 정밀 건강진단 (현재 화면의 입력값, 읽기전용) ==================
    ''' <summary>현재 시간표 그리드를 주별 모양·몰린 과목·연강·빈 구멍·시수로 풀어
    ''' 짚은 것을 글로 돌려준다. 화면은 건드리지 않는다.</summary>
    Private Function 건강진단하기() As String
        Dim sb As New System.Text.StringBuilder
        ' No sheet means there is nothing to examine, and this message is returned in place of a
        ' report.
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return "시간표가 아직 없습니다"
        Dim sv As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        ' Rows 0 and 1 are never scanned, and hidden rows are skipped in every pass below.
        Dim lastRow As Integer = AiFitLastDataRow(sv)
        Dim validSet As New HashSet(Of String)(validSubjects)
        '  ① 필요한 칸을 읽는다 (바꾸지 않음)
        Dim raw As New Dictionary(Of String, String)
        ' Caches trimmed cell text keyed "row,col" for 5 days × 10 periods starting at dayCols(d);
        ' columns past ColumnCount are never stored, and later lookups treat a missing key as "".
        For r = 2 To lastRow
            If Not sv.Rows(r).Visible Then Continue For
            For d = 0 To 4
                For p = 0 To 9
                    Dim c = dayCols(d) + p
                    If c >= sv.ColumnCount Then Continue For
                    raw(r & "," & c) = SafeGetText(sv, r, c).Trim()
                Next
            Next
        Next
        '  ② 주별 모양 — 요일당 채운 칸 수
        Dim 주 As New List(Of Modules.YearTime.AiHealth.주모양)
        ' A week row is reported only if at least one day has a filled cell.
        For r = 2 To lastRow
            If Not sv.Rows(r).Visible Then Continue For
            Dim j As New Modules.YearTime.AiHealth.주모양 With {.주 = AiFitWeekLabel(sv, r)}
            Dim any = False
            For d = 0 To 4
                j.요일칸수(d) = AiFitDayFilledCount(sv, raw, r, d)
                If j.요일칸수(d) > 0 Then any = True
            Next
            If any Then 주.Add(j)
        Next
        '  ②-2 한 요일·한 과목 3회 이상 / 같은 과목 3연강 / 빈 구멍
        Dim 과과 As New List(Of String), 연강연 As New List(Of String), 구멍들 As New List(Of String)
        ' For each row and day, seq keeps all 10 period values in order, and dayCount tallies
        ' valid subjects by AiFitKey, so different cell texts that share a key count together; a
        ' key seen in periods 1, 3 and 5 reaches 3 and is reported.
        For r = 2 To lastRow
            If Not sv.Rows(r).Visible Then Continue For
            For d = 0 To 4
                Dim dayCount As New Dictionary(Of String, Integer)
                Dim seq As New List(Of String)
                For p = 0 To 9
                    Dim c = dayCols(d) + p
                    Dim v = If(raw.ContainsKey(r & "," & c), raw(r & "," & c), "")
                    seq.Add(v)
                    If v <> "" AndAlso validSet.Contains(v) Then
                        Dim k = AiFitKey(v)
                        dayCount(k) = If(dayCount.ContainsKey(k), dayCount(k), 0) + 1
                    End If
                Next
                For Each kv In dayCount
                    If kv.Value >= 3 Then
                        과과.Add(String.Format("{0} {1} {2}{3}회", AiFitWeekLabel(sv, r), AiFitDayNames(d), kv.Key, kv.Value))
                    End If
                Next
                '  연강 — 같은 과목이 세 칸 이어지는 것
                For p = 0 To 7
                    ' p stops at 7 so p+2 stays within period index 9; only the first cell must be
                    ' a valid subject, and the next two are compared by key. At p=2 the label
                    ' reads "3~5교시", and Exit For reports only the first triple of each day.
                    Dim a = seq(p), b1 = seq(p + 1), c1 = seq(p + 2)
                    If a = "" OrElse Not validSet.Contains(a) Then Continue For
                    If AiFitKey(a) = AiFitKey(b1) AndAlso AiFitKey(b1) = AiFitKey(c1) Then
                        연강연.Add(String.Format("{0} {1} {2}~{3}교시 {4}",
                                        AiFitWeekLabel(sv, r), AiFitDayNames(d), p + 1, p + 3, AiFitKey(a)))
                        Exit For
                    End If
                Next
                '   빈 구멍 — 그 날 마지막으로 채운 칸보다 앞에 빈 칸이 있으면 짚는다
                Dim lastFill = -1
                ' lastFill is the last non-empty cell of any text, valid subject or not; it stays
                ' -1 on an empty day, so the gap loop does not run.
                For p = 9 To 0 Step -1
                    If seq(p) <> "" Then lastFill = p : Exit For
                Next
                ' Only the first gap before lastFill is reported: with periods 0, 1 and 3 filled,
                ' lastFill is 3 and p=2 is reported as "3교시".
                For p = 0 To lastFill - 1
                    If seq(p) = "" Then 구멍들.Add( _
                        String.Format("{0} {1} {2}교시", AiFitWeekLabel(sv, r), AiFitDayNames(d), p + 1)) : Exit For
                Next
            Next
        Next
        '  ③ 과목별 기준 시수 ↔ 실제 시수
        Dim kiHours = GetKijunHours()
        Dim actHours = CalcSubjectHours()
        ' Each entry is {standard hours, actual hours}; only subjects in the standard set are
        ' compared, and a subject with no actual count gets 0.
        Dim pairs As New Dictionary(Of String, Integer())
        For Each kv In kiHours
            pairs(kv.Key) = {kv.Value, If(actHours.ContainsKey(kv.Key), actHours(kv.Key), 0)}
        Next
        Dim result = Modules.YearTime.AiHealth.진단(주, 과과, 연강연, 구멍들, pairs)
        sb.AppendLine("■ 시간표 건강진단 — " & result.요약)
        For Each c In result.짚은것들 : sb.AppendLine("   " & c.ToString()) : Next
        sb.AppendLine()
        '  ④ 진도 정합 (1·2학기 나누어)
        For sem = 1 To 2
            Dim cov As New Dictionary(Of String, Integer)
            For r = 2 To lastRow
                If Not sv.Rows(r).Visible Then Continue For
                If AiFitRowSem(sv, r) <> sem Then Continue For
                For d = 0 To 4
                    For p = 0 To 9
                        Dim c = dayCols(d) + p
                        Dim v = If(raw.ContainsKey(r & "," & c), raw(r & "," & c), "")
                        If v = "" OrElse Not validSet.Contains(v) Then Continue For
                        Dim 진 = 진도코드(v)
                        If 진 = "" Then Continue For
                        cov(진) = If(cov.ContainsKey(진), cov(진), 0) + 1
                    Next
                Next
            Next
            If cov.Count = 0 Then Continue For
            Dim sem2 = sem & "학기"
            Dim mr = Modules.YearTime.AiHealth.진도정합(thak, sem2, AppSettings.gYear, cov)
            sb.AppendLine(String.Format("■ 진도 정합 ({0}) — ", sem2) & mr.요약)
            For Each c In mr.짚은것들 : sb.AppendLine("   " & c.ToString()) : Next
            sb.AppendLine()
        Next
        Return sb.ToString()
    End Function
    '  진도 코드 — 괄호가 있으면 괄호 안의 첫 글자, 없으면 첫 글자
    Private Function 진도코드(v As String) As String
        ' Example: "수학(A)" has "(" at index 2, leaves "A)", trims to "A" and returns "A"; "체육" has
        ' no parenthesis and returns its first character. "(" at index 0 fails i > 0, so "("
        ' itself is returned, and "X()" trims to "" and returns "".
        Dim s = v.Trim()
        Dim i = s.IndexOf("("c)
        If i > 0 Then s = s.Substring(i + 1).TrimEnd(")"c)
        If s = "" Then Return ""
        Return s.Substring(0, 1)
    End Function

    ' ================== AI 시수맞춤: 옮김 적용 ==================
    ''' <summary>맞춤 결과의 옮김 목록을 칸에 적용하고, 바뀐 칸을 연노랑으로 표시한다.</summary>
    Private Sub ApplyAiFitMoves(moves As List(Of AiFitMove))
        If Spread.Sheets.Count = 0 OrElse Spread.ActiveSheet Is Nothing Then Return
        Dim sv As FarPoint.Win.Spread.SheetView = Spread.ActiveSheet
        Dim fails As New List(Of String)   ' 넣지 못한 칸 목록
        ' isLoading is raised for the whole write loop and always lowered in Finally, even if a
        ' write throws.
        isLoading = True
        Try
            For Each mv In moves
                '  '창'은 창체 설정을 따른다
                Dim sub2 As String = mv.After
                ' When gChangcheSplit is on, "창" is written as "자".
                If sub2 = "창" AndAlso AppSettings.gChangcheSplit Then sub2 = "자"
                ' An empty target clears the value, colour and Tag directly instead of going
                ' through ApplySubjectToCell.
                If sub2 = "" Then
                    '   비운다
                    sv.Cells(mv.Row, mv.Col).Value = ""
                    sv.Cells(mv.Row, mv.Col).ForeColor = Color.Black
                    sv.Cells(mv.Row, mv.Col).Tag = Nothing
                ElseIf Not ApplySubjectToCell(sv, mv.Row, mv.Col, sub2) Then
                    fails.Add(mv.Week & " " & mv.DayName & " " & mv.Period & "교시 ← " & sub2)
                    '   못 들어간 까닭을 로그에 남긴다
                    Try
                        Dim why As String = ""
                        If Not sv.Rows(mv.Row).Visible Then why = "행숨김"
                        If why = "" AndAlso Not sv.Columns(mv.Col).Visible Then why = "열숨김"
                        If why = "" Then
                            Dim tg As String = If(sv.Cells(mv.Row, mv.Col).Tag, "").ToString()
                            If tg <> "" Then why = "태그=" & tg
                        End If
                        If why = "" Then why = 울타리까닭(mv.Col)
                        If why = "" Then why = "글자=" & SafeGetText(sv, mv.Row, mv.Col).Trim()
                        System.IO.File.AppendAllText(
                            System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "aifit_fail.log"),
                            Date.Now.ToString("HH:mm:ss") & "  r" & mv.Row & " c" & mv.Col & " " _
                            & mv.Week & " " & mv.DayName & " " & mv.Period & "교시 ← " & sub2 _
                            & "  [" & mv.Note & "]" & "  사유=" & why & ChrW(13) & ChrW(10),
                            System.Text.Encoding.UTF8)
                    Catch
                    End Try
                    ' Failed cells skip the yellow highlight below.
                    Continue For
                Else
                    sv.Cells(mv.Row, mv.Col).ForeColor = Color.Black
                End If
                '   바뀐 자리를 연노랑으로 표시한다
                sv.Cells(mv.Row, mv.Col).BackColor = Color.FromArgb(255, 249, 196)
            Next
        Finally
            isLoading = False
        End Try
        ' At most six failures are listed; with 9 failures the message shows 6 lines and then "… 외
        ' 3칸".
        If fails.Count > 0 Then
            '  넣지 못한 칸을 곧장 알린다
            Dim sample = String.Join(ChrW(13) & ChrW(10), fails.Take(6))
            DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                                                        fails.Count & "칸은 넣을 수 없는 자리(잠김·울타리 밖)라 바꾸지 못했습니다." & ChrW(13) & ChrW(10) &
                            "시수 ±가 남을 수 있습니다 — 다시 [인공지능 시수맞춤]을 눌러 주세요." & ChrW(13) & ChrW(10) & ChrW(13) & ChrW(10) &
                            sample & If(fails.Count > 6, ChrW(13) & ChrW(10) & "… 외 " & (fails.Count - 6) & "칸", ""),
                            "인공지능 시수맞춤", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
        ' The form is marked dirty even if every move failed. Each refresh has its own Try so that
        ' one throwing does not skip the rest.
        isDirty = True
        Try : UpdateWeeklyHours() : Catch : End Try
        Try : UpdateHoursSummary(False) : Catch : End Try
        Try : EnsureBigoFilled() : Catch : End Try
        Try : ApplyPeriodVisibility() : Catch : End Try
        Try : PositionToolPanel() : Catch : End Try
        Try
            ' Failed moves are left out of the count, so it matches the number of yellow cells.
            footerLabel.Text = String.Format(
                "  인공지능 시수맞춤 적용  |  변경 {0}칸(연노랑)  |  {1:HH:mm:ss}", moves.Count - fails.Count, Date.Now)
        Catch : End Try
    End Sub
    ''' <summary>인공지능으로 전체 시수 맞추기</summary>
    Private Sub btnAiSort_Click(sender As Object, e As EventArgs) Handles btnAiSort.Click
        ' Unlike Run말로고치기, this path does not set _말제약 before running the fit.
        RunAiSisuFit()
    End Sub

End Class
End Namespace
