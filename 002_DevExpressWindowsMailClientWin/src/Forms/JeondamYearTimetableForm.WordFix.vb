Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamYearTimetableForm
    Inherits EduXtraForm


    ' === 전담 시간표 — 말로 고치기 · 건강진단(J 모듈) ===

    Private Sub RunJ말로고치기()
        '=== 말로 고치기 (J 모듈 — 알아듣기) ===
        ' 고칠 것을 말로 적으면, 알아들은 제약을 걸고 시수자동맞춤을 돌린다.
        If BlockIfRestoreView() Then Return
        ' Only the OK button handler fills this, so closing any other way leaves it empty.
        Dim Value As String = ""
        '──────────── GUI 입력창 (J 모듈)
        ' 제목 + 예시 + 여러 줄 입력칸 + 버튼
        Using Dialog = New XtraForm()
            Dialog.Text = "말로 고치기"
            Dialog.StartPosition = FormStartPosition.CenterParent
            Dialog.ClientSize = New Size(620, 260)
            Dialog.MinimizeBox = False
            Dialog.MaximizeBox = False
            Dialog.FormBorderStyle = FormBorderStyle.FixedDialog

            Dim pnlGuide = New Label() With {
                .Dock = DockStyle.Top, .Height = 76,
                .Padding = New Padding(14, 12, 14, 4),
                .Font = New Font("맑은 고딕", 9.5F), .ForeColor = Color.FromArgb(80, 95, 110),
                .Text = "고치고 싶은 것을 말하듯 적어 주세요." & vbCrLf &
                        "  금요일 5교시 비워 · 금요일은 4교시까지 · 목요일은 건드리지 마" & vbCrLf &
                        "  영어는 1교시에 두지 마 · 과학 화요일로 · 실과 아침에"}
            Dim InputBox = New TextBox() With {
                .Multiline = True, .Dock = DockStyle.Fill,
                .Font = New Font("맑은 고딕", 11.0F),
                .ScrollBars = ScrollBars.Vertical}
            Dim pnlBottom = New Panel() With {.Dock = DockStyle.Bottom, .Height = 52, .BackColor = Color.White}
            Dim btnOk As New SimpleButton() With {.Text = "알아듣기", .Size = New Size(110, 34),
                .Location = New Point(Dialog.ClientSize.Width - 240, 9)}
            Dim btnCancel As New SimpleButton() With {.Text = "취소", .Size = New Size(100, 34),
                .Location = New Point(Dialog.ClientSize.Width - 120, 9)}
            btnOk.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            btnCancel.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            AddHandler btnOk.Click, Sub(s, e)
                                        Value = InputBox.Text.Trim()
                                        Dialog.DialogResult = DialogResult.OK
                                    End Sub
            AddHandler btnCancel.Click, Sub(s, e) Dialog.DialogResult = DialogResult.Cancel
            pnlBottom.Controls.AddRange(New Control() {btnOk, btnCancel})

            ' The Fill box is added first so the Top label and Bottom panel dock before it and it
            ' takes only the space left between them.
            Dialog.Controls.Add(InputBox)
            Dialog.Controls.Add(pnlGuide)
            Dialog.Controls.Add(pnlBottom)

            '=== 눈으로 보는 시운전 (J 모듈 — 말로고치기 캡처 전용)
            ' 통제된 환경변수 하나(LANLENIX_JAITALKCAP)로만 켜진다. 켜지면
            ' 입력창에 예시 말씨가 적힌 채로 뜬다.
            ' 평소 사용 경로(env 미사용)에는 일절 닿지 않는다.
            If Environment.GetEnvironmentVariable("LANLENIX_JAITALKCAP") = "1" Then
                InputBox.Text = "금요일 5교시 비워, 영어는 1교시에 두지 마"
                ' The dialog closes as OK 1200 ms after it is shown, without the OK click handler
                ' running.
                Dim CaptureTimer As New Timer() With {.Interval = 1200}
                AddHandler Dialog.Shown, Sub(s, e) CaptureTimer.Start()
                AddHandler CaptureTimer.Tick, Sub(s, e)
                                                  CaptureTimer.Stop()
                                                  Dialog.DialogResult = DialogResult.OK
                                              End Sub
            End If

            If Dialog.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        End Using

        ' Blank or whitespace-only input stops here, before any parsing is attempted.
        If String.IsNullOrWhiteSpace(Value) Then Exit Sub

        '──────────── 알아듣기 — AI 우선 시도, 실패하면 규칙 알아듣기로
        Dim jps = J말과목들()
        Dim jp출처 = "기본 규칙"   ' 화면·되읽기에 붙는 표지
        Dim jp출처설명 = "", jp사정 = ""
        Dim jp결 As DevExpress.WindowsMailClient.Win.Modules.YearTime.AiTalk.알아들은것 = Nothing
        ' Any exception from the AI parse is treated like no result, so the rule parse at the else
        ' branch runs instead.
        Try
            jp결 = DevExpress.WindowsMailClient.Win.Modules.YearTime.AiTalk.알아듣기AI(Value, jps, "jeondam:" & teacherName, jp출처설명, jp사정)
        Catch
            jp결 = Nothing
        End Try
        If jp결 IsNot Nothing Then
            jp출처 = "AI"
            ' An empty AI result with no explanation falls through to the generic "not understood"
            ' message below.
            If Not jp결.있나 AndAlso jp출처설명 <> "" Then
                ' AI가 알아듣지 못했다고 밝힌 경우 — 그 설명을 보여 준다
                EduMsg.Show(jp출처설명, "말로 고치기 (AI)", MessageBoxButtons.OK, MessageBoxIcon.Question)
                Exit Sub
            End If
        Else
            jp결 = DevExpress.WindowsMailClient.Win.Modules.YearTime.AiTalk.알아듣기(Value, jps)
        End If
        Dim jp되읽기 = DevExpress.WindowsMailClient.Win.Modules.YearTime.AiTalk.되읽기(jp결)
        If jp출처 = "AI" AndAlso jp결.있나 Then jp되읽기 = "[AI가 알아들었습니다]" & vbCrLf & jp되읽기
        If Not jp결.있나 Then
            EduMsg.Show(If(jp되읽기 = "", "무슨 말씀인지 못 알아들었습니다.", jp되읽기),
                "말로 고치기", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        '──────────── 되읽기 확인 — 제대로 알아들은 게 맞으면 실제로 푼다
        Dim jp물음 As String = jp되읽기 & vbCrLf & "이대로 계획을 만들까요?"
        If EduMsg.Show(jp물음, "말로 고치기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then
            Exit Sub
        End If

        '──────────── 제약을 꽂고 시수자동맞춤을 돌린다
        _j말제약 = jp결
        Try
            UpdateHoursSummary()
            RunJeondamAiSisuFit()
        Finally
            _j말제약 = Nothing
        End Try
    End Sub

    '=== AI 진단 (J 모듈 — 건강진단) ===
    ' 지금 보이는 한 해 계획을 진단만 한다(아무것도 바꾸지 않음).
    Private Function J건강진단하기() As String
        ' No sheet gives a readable message instead of an exception, so the caller's dialog still
        ' opens.
        If SpreadView.Sheets.Count = 0 OrElse SpreadView.ActiveSheet Is Nothing Then Return "시간표가 아직 없습니다"
        Dim sheet As SheetView = SpreadView.ActiveSheet

        '──── 1. 화면을 한 해 계획 모양으로 옮긴다(주 단위 요일 모양 + 학기별 묶음 재료)
        ' 알려진 과목 이름 모음 — 이 안에 드는 칸만 진단 재료로 센다
        Dim Abbreviations = New HashSet(Of String)(validSubjects)
        '──── 내용이 있는 마지막 행까지만 본다
        Dim j진단행끝 As Integer = 2
        ' Scans upward and stops at the last row with text in column 1 or 2; if none is found,
        ' only row 2 is examined.
        For jrr As Integer = sheet.RowCount - 1 To 2 Step -1
            If SafeGetText(sheet, jrr, 1) <> "" OrElse SafeGetText(sheet, jrr, 2) <> "" Then
                j진단행끝 = jrr : Exit For
            End If
        Next
        ' Indexed by row number; True marks a semester 2 row.
        Dim rowSemester() As Boolean = BuildRowSemesterFlags(sheet)
        Dim jkijun = Function(jt As String) Abbreviations.Contains(jt)
        Dim 주들 As New List(Of DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.주모양)()
        Dim 가려둔과목 As New List(Of String)()   ' 한 요일에 3칸 이상 놓인 과목
        Dim 연달음들 As New List(Of String)()     ' 같은 과목이 3칸 연달아 놓인 데
        ' Slot 0 is unused so semester numbers 1 and 2 index the array directly.
        Dim 학기별모음() As Dictionary(Of String, Integer) = {Nothing, New Dictionary(Of String, Integer)(), New Dictionary(Of String, Integer)()}   ' 학기별 묶음 키별 칸 수

        For rr = 2 To j진단행끝
            If Not sheet.Rows(rr).Visible Then Continue For
            Dim jTag As String = If(sheet.Cells(rr, 0).Tag, "").ToString()
            If jTag = "summary" OrElse jTag = "sem2_separator" Then Continue For
            Dim 주 As New DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.주모양() With {.주 = JAiFitWeekLabel(sheet, rr)}
            Dim 표시됨 As Boolean = False
            Dim 나온학기 As Integer = If(rowSemester(rr), 2, 1)   ' 이 주가 어느 학기인지(학기마다 따로 센다)
            For 요일 = 0 To 4
                Dim 요일과목 As New Dictionary(Of String, Integer)()
                ' 요일별로 한 번 — 그 요일 열의 과목 이름(빈 칸은 빈 문자열로 — 연달음 셈용)
                Dim 요일열들 As New List(Of String)()
                ' Each day block is 10 columns from dayCols(day); columns past ColumnCount read as
                ' empty.
                For 칸 = 0 To 9   ' 주 요일블록 10칸
                    Dim c = dayCols(요일) + 칸
                    Dim jTxt As String = If(c < sheet.ColumnCount, SafeGetText(sheet, rr, c).Trim(), "")
                    Dim jTagc As String = If(c < sheet.ColumnCount, If(sheet.Cells(rr, c).Tag, "").ToString(), "")
                    ' 알려진 과목 이름 자리만 — 휴일·방학·행사·합계 칸은 빈 자리 취급
                    Dim jKnown As Boolean = jkijun(jTxt) AndAlso jTagc <> "holiday" _
                        AndAlso jTagc <> "vacation" AndAlso jTagc <> "event" AndAlso jTagc <> "summary"
                    요일열들.Add(If(jKnown, jTxt, ""))
                    If Not jKnown Then Continue For
                    주.요일칸수(요일) += 1 : 표시됨 = True
                    Dim nm As String = JAiFitKey(jTxt)
                    요일과목(nm) = If(요일과목.ContainsKey(nm), 요일과목(nm) + 1, 1)
                    ' 묶음 이름이면 학기별로 누적
                    Dim 같은과목 As String = "" : Dim jb As Integer : Dim js As Integer
                    ParseJeondamKey(jTxt, 같은과목, jb, js)
                    If jb > 0 AndAlso 같은과목 <> "" Then
                        ' The key is hours|block|first character of the subject, for example
                        ' "34|2|과". Subjects sharing a first character share one key.
                        Dim 묶음키 As String = jb & "|" & js & "|" & 같은과목.Substring(0, 1)
                        학기별모음(나온학기)(묶음키) = If(학기별모음(나온학기).ContainsKey(묶음키), 학기별모음(나온학기)(묶음키) + 1, 1)
                    End If
                Next
                ' 가려둔 과목 — 이 요일에 3칸 이상 놓인 것
                For Each kv In 요일과목
                    If kv.Value >= 3 Then 가려둔과목.Add($"{주.주} {JAiFitDayNames(요일)} {kv.Key} {kv.Value}회")
                Next
                ' 연달음 — 이 요일 열에 같은 과목이 3칸 연달아 놓인 데
                For jb = 0 To 7
                    Dim a1 = 요일열들(jb) : Dim a2 = 요일열들(jb + 1) : Dim a3 = 요일열들(jb + 2)
                    If a1 <> "" AndAlso a2 <> "" AndAlso a3 <> "" AndAlso JAiFitKey(a1) = JAiFitKey(a2) AndAlso JAiFitKey(a2) = JAiFitKey(a3) Then
                        연달음들.Add($"{주.주} {JAiFitDayNames(요일)} {jb + 1}~{jb + 3}교시 {JAiFitKey(a1)}")
                        Exit For
                    End If
                Next
            Next
            ' Weeks with no known subject cell are left out of the week list.
            If 표시됨 Then 주들.Add(주)
        Next

        '──── 2. 학기마다 기준 시수와 계획 시수의 대조 재료
        Dim jsheet As SheetView = sheet
        ' Keys here carry the semester; the loop below strips it to get each subject key once.
        Dim 계획묶음 = JAiFit학기별집계(jsheet, 0)
        Dim 대조재료 As New Dictionary(Of String, Integer())()
        Dim 적힌키들 As New HashSet(Of String)()
        For Each 합해진키 In 계획묶음.Keys
            Dim 적힌학기 As Integer = 0
            적힌키들.Add(JAiFitSemKeySplit(합해진키, 적힌학기))
        Next
        ' 2학기 행이 하나라도 있으면 두 학기로 본다
        Dim j학기수 = If(rowSemester.Any(Function(f) f), 2, 1)
        For Each 과목키 In 적힌키들
            For jf = 1 To j학기수
                Dim sh = GetKijunHoursByKeyAndSemester(과목키, jf)
                ' Semesters with no positive standard hours get no comparison entry.
                If sh <= 0 Then Continue For
                Dim semKey = JAiFitSemKey(과목키, jf)
                대조재료(semKey) = New Integer() {sh, If(계획묶음.ContainsKey(semKey), 계획묶음(semKey), 0)}
            Next
        Next

        ' 모은 재료로 진단
        Dim 건강 = DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.진단(주들, 가려둔과목, 연달음들, New List(Of String)(), 대조재료)

        ' '중간 구멍'(중구) 결과는 사용자 요청대로 전부 제외한다
        건강.짚은것들.RemoveAll(Function(x) x.갈래 = "중간 구멍")

        ' ── 읽히는 말 머리(문제·살펴볼 것 개수)
        ' 개수는 중구 제외 후 건강.짚은것들에서 직접 센다
        Dim j문제개수 As Integer = 건강.짚은것들.Where(Function(x) x.무게 = DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.무게.문제).Count()
        Dim j살핌개수 As Integer = 건강.짚은것들.Where(Function(x) x.무게 = DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.무게.살핌).Count()
        Dim jr As New System.Text.StringBuilder()
        jr.AppendLine("■ 시간표 건강진단 — " & If(j문제개수 = 0 AndAlso j살핌개수 = 0, "튼튼합니다 — 짚을 곳이 없습니다",
            $"문제 {j문제개수}가지 · 살펴볼 것 {j살핌개수}가지"))
        For Each 짚은것 In 건강.짚은것들 : jr.AppendLine("   " & 짚은것.ToString()) : Next
        jr.AppendLine()
        '──── 학기마다 묶음별 진도 정합을 본다
        For jf = 1 To 2
            If 학기별모음(jf).Count = 0 Then Continue For
            Dim jlbl = jf & "학기"
            For Each kv In 학기별모음(jf).OrderBy(Function(x) x.Key)
                Dim p = kv.Key.Split("|"c)
                ' Parts come from the key built at the bundle step: hours, block, subject initial.
                Dim 묶음시수 = CInt(p(0)), 묶음블록 = CInt(p(1)), 과목이름 = p(2)
                ' Each bundle is checked alone, with only its own cell count.
                Dim 보던수 As New Dictionary(Of String, Integer)() From {{과목이름, kv.Value}}
                Dim r As DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.진단결과 = DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.진도정합(묶음시수, jlbl, AppSettings.gYear, 보던수)
                For Each j As DevExpress.WindowsMailClient.Win.Modules.YearTime.AiHealth.짚은것 In r.짚은것들
                    jr.AppendLine($"■ 진도 정합 {과목이름}{묶음시수}-{묶음블록} ({jlbl}) — " & j.말)
                Next
            Next
        Next
        Return jr.ToString()
    End Function

    Private Sub RunJ건강진단()
        '=== 시간표 건강진단 (J 모듈 — 건강진단) ===
        ' 짚어 주기만 한다(아무것도 바꾸지 않음)
        Dim jText As String = ""
        ' An exception is shown as text in the dialog rather than propagated.
        Try
            jText = J건강진단하기()
        Catch ex As Exception
            jText = "진단 중 오류: " & ex.Message
        End Try

        Using Dialog = New XtraForm()
            Dialog.Text = "시간표 건강진단 — " & teacherName
            Dialog.StartPosition = FormStartPosition.CenterParent
            Dialog.ClientSize = New Size(900, 620)
            Dialog.MinimizeBox = False : Dialog.MaximizeBox = False

            Dim Input = New TextBox() With {
                .Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill,
                .ScrollBars = ScrollBars.Vertical, .Font = New Font("맑은 고딕", 10.0F),
                .BorderStyle = System.Windows.Forms.BorderStyle.None,
                .Text = jText, .BackColor = Color.White}
            Dim pnl = New Panel() With {.Dock = DockStyle.Bottom, .Height = 50, .BackColor = Color.White}
            Dim OkButton As New SimpleButton() With {.Text = "닫기", .Size = New Size(96, 32),
                .Location = New Point(Dialog.ClientSize.Width - 116, 9)}
            OkButton.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
            AddHandler OkButton.Click, Sub(s, e) Dialog.DialogResult = DialogResult.OK
            Dim lblHint As New Label() With {.AutoSize = True, .Location = New Point(16, 17),
                .ForeColor = Color.FromArgb(120, 130, 140),
                .Text = "짚어 주기만 합니다 — 고치려면 [시수자동맞춤]을 누르세요."}
            pnl.Controls.AddRange(New Control() {lblHint, OkButton})

            Dialog.Controls.Add(Input) : Dialog.Controls.Add(pnl)
            ' Clears the selection so the read-only text does not open fully highlighted.
            AddHandler Dialog.Shown, Sub(s, e)
                                         Input.SelectionLength = 0
                                         OkButton.Focus()
                                     End Sub

            ' 환경변수 캡처 게이트 — LANLENIX_JAIHEALTHCAP=1일 때만 캡처용 타이머를 건다
            If Environment.GetEnvironmentVariable("LANLENIX_JAIHEALTHCAP") = "1" Then
                ' This timer only stops itself; unlike the talk dialog it never closes this one.
                Dim CaptureTimer As New Timer() With {.Interval = 1200}
                AddHandler Dialog.Shown, Sub(s, e) CaptureTimer.Start()
                AddHandler CaptureTimer.Tick, Sub(s, e) CaptureTimer.Stop()
            End If

            Dialog.ShowDialog(Me)
        End Using
    End Sub

End Class
End Namespace
