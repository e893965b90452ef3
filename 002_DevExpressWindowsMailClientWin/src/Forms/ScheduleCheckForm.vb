' Gathers schedule problems from OverlapGuard for one grade or all six, merges duplicate findings,
' and lists each one as a grid row that is either a no-class day or an overlap. The constructor
' fills the grade list and grid columns, and Shown starts a one-time delayed RunCheck. RunCheck
' attaches an 이동정보 Tag to every row, and the delete, open and release-all handlers act on that
' Tag, reading the displayed cells only to build confirmation text. After a deletion the open
' timetable and event windows are refreshed and the list is either trimmed or rebuilt. 점검보고 runs
' the same check and merge without the grid and returns plain text.
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Hangsa
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 일정 점검 — 고정시간 / 학년행사 / 비교과 / 학교행사 / 전담 일정을
''' <b>수업 없는 날·겹침</b> 두 갈래로 한꺼번에 훑어준다. 판단은 <see cref="OverlapGuard"/>가 맡는다.
''' </summary>
Public Partial Class ScheduleCheckForm
    Inherits EduXtraForm

    Public Sub New()
        InitializeComponent()
        ' A failure to load the icon is ignored so that the form still opens.
        Try
            Me.Icon = EduAppIcon.앱아이콘(32)
        Catch
        End Try

        '학년 선택 — 전학년(기본) 또는 한 학년씩
        cboGrade.Items.Add("전 학년")
        ' Item index 0 means all grades and items 1 to 6 equal the grade number, and RunCheck
        ' relies on SelectedIndex being the grade itself.
        For g = 1 To 6 : cboGrade.Items.Add(g & "학년") : Next
        Dim 현재 = AppSettings.gHaknyun
        ' For example, a saved grade of 3 selects "3학년", while 0 or 7 falls back to index 0, which
        ' means all grades.
        cboGrade.SelectedIndex = If(현재 >= 1 AndAlso 현재 <= 6, 현재, 0)

        '부제목 — 어느 학교·몇 학년도인지
        lblSub.Text = $"{If(AppSettings.gSchool, "")} · {AppSettings.gYear}학년도    수업이 없는 날에 들어간 것과, 서로 겹치는 것을 찾아 드립니다"

        SetupGrid()

        ' The first check runs only after the window is shown, not inside the constructor.
        AddHandler Me.Shown, AddressOf 첫점검예약
    End Sub

    Private Sub 첫점검예약()
        Try
            ' The 150 ms delay lets the window finish painting before RunCheck opens its progress
            ' display.
            Dim deferTimer As New Timer() With {.Interval = 150}

            ' 화면이 그려진 뒤 1회 점검
            AddHandler deferTimer.Tick, Sub()
                                            ' The timer is stopped and disposed before the check
                                            ' runs, so the tick fires once. Any error from that
                                            ' first check is swallowed, which keeps the form open.
                                            deferTimer.Stop()
                                            deferTimer.Dispose()
                                            Try
                                                RunCheck()
                                            Catch
                                            End Try
                                        End Sub
            deferTimer.Start()
        Catch
        End Try
    End Sub

    Private Sub SetupGrid()
        grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(28, 104, 170)
        grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
        grid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)
        grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        grid.EnableHeadersVisualStyles = False

        grid.DefaultCellStyle.Padding = New Padding(6, 5, 6, 5)
        grid.DefaultCellStyle.SelectionBackColor = Color.FromArgb(219, 234, 250)
        grid.DefaultCellStyle.SelectionForeColor = Color.FromArgb(40, 40, 40)
        grid.GridColor = Color.FromArgb(214, 222, 232)
        grid.AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
        grid.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.AllCells
        grid.RowTemplate.Height = 44   ' Mono는 AllCells로 줄 높이를 키우지 않아 안쪽 여백에 글이 가려진다 — 두 줄 높이로 시작

        ' 언제 / 구분 / 원인 / 빠지는 과목 / 내용 / 대상 / 삭제 / 열기
        grid.Columns.Add("cWhen", "언제")
        grid.Columns.Add("cKind", "구분")
        grid.Columns.Add("cWinName", "원인")
        grid.Columns.Add("cLoseName", "빠지는 과목")
        grid.Columns.Add("cLoseTopic", "내용")
        grid.Columns.Add("cTarget", "대상")

        Dim btn = New DataGridViewButtonColumn() With {
            .Name = "cDel", .HeaderText = "삭제", .Text = "삭제",
            .UseColumnTextForButtonValue = True, .FlatStyle = FlatStyle.Flat}
        btn.DefaultCellStyle.BackColor = Color.FromArgb(253, 240, 236)
        btn.DefaultCellStyle.ForeColor = Color.FromArgb(178, 58, 38)
        grid.Columns.Add(btn)

        Dim goBtn = New DataGridViewButtonColumn() With {
            .Name = "cGo", .HeaderText = "열기", .Text = "열기",
            .UseColumnTextForButtonValue = True, .FlatStyle = FlatStyle.Flat}
        goBtn.DefaultCellStyle.BackColor = Color.FromArgb(240, 246, 252)
        goBtn.DefaultCellStyle.ForeColor = Color.FromArgb(31, 90, 160)
        grid.Columns.Add(goBtn)

        ' Widths are given in the order the columns were added: when, kind, cause, missed subject,
        ' content, target, delete, open. OnFixAll and OnDeleteOne read cells by these same
        ' indexes.
        Dim w As Integer() = {128, 86, 240, 224, 286, 96, 78, 104}
        For i = 0 To w.Length - 1 : grid.Columns(i).Width = w(i) : Next

        For c = 0 To grid.Columns.Count - 1
            grid.Columns(c).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next
        ' Indexes 2 to 4 are cause, missed subject and content.
        For Each i As Integer In {2, 3, 4} '원인 / 빠지는 과목 / 내용 — 길면 줄바꿈
            grid.Columns(i).DefaultCellStyle.WrapMode = DataGridViewTriState.True
        Next
        grid.Columns(1).DefaultCellStyle.Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold) '구분
        grid.Columns(4).DefaultCellStyle.ForeColor = Color.FromArgb(90, 100, 112) '내용 옅게
        ' '빠지는 과목'·'내용'을 옅은 톤으로
        For Each i As Integer In {3, 4} : grid.Columns(i).DefaultCellStyle.BackColor = Color.FromArgb(253, 247, 238) : Next
    End Sub

#Region "전부 해제"
    ''' <summary>빠지는 고정시간을 <b>모두 풀어준다</b>.
    ''' 고정만 풀고 교육과정 내용은 남긴다. 목록에서 '갈래=고정시간'으로 박아 둔 줄만 센다.
    ''' 풀고 나면 곧바로 다시 점검한다.</summary>
    Private Sub OnFixAll(sender As Object, e As EventArgs) Handles btnFixAll.Click
        '빠지는 고정시간 = 목록에 (고정시간)으로 박힌 줄
        Dim nag As New List(Of Tuple(Of 이동정보, String, String))
        ' Only rows now in the grid are counted, so a check must have run first. Each row is taken
        ' only when its Tag branch is exactly "고정시간".
        For Each r As DataGridViewRow In grid.Rows
            Dim go = TryCast(r.Tag, 이동정보)
            If go Is Nothing OrElse go.갈래 <> "고정시간" Then Continue For
            Dim 날짜 = Convert.ToString(r.Cells(0).Value)
            Dim 구분 = Convert.ToString(r.Cells(1).Value)
            ' Cells 3 and 4 are used only as display text in the confirmation box. The release
            ' itself uses the Tag.
            Dim 뭐가 = Convert.ToString(r.Cells(3).Value) & " · " & Convert.ToString(r.Cells(4).Value)
            nag.Add(Tuple.Create(go, $"{날짜} [{구분}]", 뭐가))
        Next

        If nag.Count = 0 Then
            EduMsg.Show(Me, "빠지는 고정시간이 없습니다." & vbCrLf &
                   "먼저 [점검]으로 목록을 만들어 주십시오.", "일정 점검")
            Return
        End If

        Dim box As New System.Text.StringBuilder()
        box.AppendLine($"아래 {nag.Count}개의 고정시간을 풉니다.")
        box.AppendLine("(고정만 풀립니다 — 교육과정 내용은 그대로 남습니다)")
        box.AppendLine()
        Dim c As Integer = 0
        For Each it In nag
            c += 1
            ' The list is capped at 20 lines. With 25 rows, for example, 20 are listed and then "그
            ' 밖 5개" is added.
            If c > 20 Then
                box.AppendLine($"  … 그 밖 {nag.Count - 20}개")
                Exit For
            End If
            box.AppendLine($"  {it.Item2}  {it.Item3}")
        Next
        box.AppendLine()
        box.AppendLine("푸시겠습니까?")

        If EduMsg.Show(Me, box.ToString(), "고정시간 모두 해제", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        '푼다
        Dim 푼수 As Integer = 0
        ' Each release is tried on its own, and a failed item is skipped silently. 푼수 adds up only
        ' positive results from the database, so it can differ from nag.Count.
        EduBusy.Run(Me, "고정시간 풀기", Sub(bx)
                                      Dim n = 0
                                      For Each it In nag
                                          n += 1 : bx.Step($"{it.Item2} 푸는 중…", n, nag.Count)
                                          Try
                                              ' The release is keyed by grade, ISO date and
                                              ' period. The subject code stored in the Tag is not
                                              ' passed.
                                              Dim r = EasyEduDb.Delete교과고정시간ByDate(it.Item1.학년, it.Item1.날짜.ToString("yyyy-MM-dd"), it.Item1.교시)
                                              If r > 0 Then 푼수 += r
                                          Catch
                                          End Try
                                      Next
                                  End Sub, False)

        EduMsg.Show(Me, $"{푼수}개를 풀었습니다." & vbCrLf & "다시 점검합니다.", "일정 점검")
        ' The list is rebuilt from scratch because released rows are not removed one by one here.
        RunCheck()
    End Sub
#End Region

#Region "줄 지우기"
    ''' <summary>한 줄을 지운다 — 고정시간은 그 고정만 풀고, 학년행사·학교행사·비교과는
    ''' 해당 행사(같은 날·같은 교시·같은 이름)를 지운다. 전담은 여기서 지우지 않는다.
    ''' 지운 뒤 열려 있는 시간표·행사 창을 새로고침하고 그 줄을 목록에서 뺀다.</summary>
    Private Sub OnDeleteOne(rowIndex As Integer)
        Dim go = TryCast(grid.Rows(rowIndex).Tag, 이동정보)
        ' An empty branch comes from 밀갈래 not recognising the source text, and such rows cannot be
        ' deleted.
        If go Is Nothing OrElse go.갈래 = "" Then
            EduMsg.Show(Me, "이 줄은 여기서 지울 수 없습니다.", "일정 점검") : Return
        End If
        ' Specialist-teacher rows are always refused here. The user is pointed to the open button
        ' instead.
        If go.갈래 = "전담" Then
            EduMsg.Show(Me, "전담 시간표는 전담 선생님이 만든 자료라 여기서 지우지 않습니다." & vbCrLf &
                   "[열기]로 전담 연간시간표를 보고 맞춰 주십시오.", "일정 점검") : Return
        End If

        ' These cell texts feed only the question shown to the user. The deletion uses the Tag
        ' fields.
        Dim 날짜 As String = Convert.ToString(grid.Rows(rowIndex).Cells(0).Value) '언제
        Dim 구분 As String = Convert.ToString(grid.Rows(rowIndex).Cells(3).Value)
        Dim 바뀔것 As String = Convert.ToString(grid.Rows(rowIndex).Cells(4).Value)
        Dim 고정이 As Boolean = (go.갈래 = "고정시간")
        Dim 뭐 As String = If(고정이, $"〈{날짜} {구분}〉 고정을 풉니다. 계속할까요?",
                        $"〈{날짜} {구분}〉을 내 컴퓨터에서 지웁니다. 계속할까요?")
        ' School events are shared by every grade, so a warning line is placed before the
        ' question.
        If go.갈래 = "학교행사" Then
            뭐 = "전교 공통 행사라 지우면 모든 학년에서 빠집니다." & vbCrLf & 뭐
        End If

        If EduMsg.Show(Me, 뭐, If(고정이, "고정시간 풀기", go.갈래 & " 지우기"),
                   MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        Try
            ' Every delete call receives the date as yyyy-MM-dd.
            Dim K As String = go.날짜.ToString("yyyy-MM-dd")
            Dim 지운수 As Integer = 0
            ' Event deletions match on date, period and stored name, and grade is left out only
            ' for school events. A branch not listed here leaves the count at 0.
            Select Case go.갈래
                Case "고정시간"
                    지운수 = EasyEduDb.Delete교과고정시간ByDate(go.학년, K, go.교시)
                Case "학년행사"
                    지운수 = EasyEduDb.Delete학년행사ByDatePeriod(go.학년, K, go.교시, go.이름)
                Case "학교행사"
                    지운수 = EasyEduDb.Delete학교행사ByDatePeriod(K, go.교시, go.이름)
                Case "비교과"
                    지운수 = EasyEduDb.Delete비교과행사ByDatePeriod(go.학년, K, go.교시, go.이름)
            End Select

            ' On success only this row is removed, and the other rows keep their Tags. The list is
            ' not rebuilt.
            If 지운수 > 0 Then
                '시간표·행사 창 새로고침, 이 줄은 목록에서 뺀다
                새로그리기()
                grid.Rows.RemoveAt(rowIndex)
            Else
                ' When nothing was found, the list is rebuilt so it matches the database again.
                EduMsg.Show(Me, "지울 것을 찾지 못했습니다(이미 풀렸을 수 있습니다).", "일정 점검")
                RunCheck()
            End If
        Catch ex As Exception
            EduMsg.Show(Me, "지우지 못했습니다." & vbCrLf & ex.Message, "일정 점검")
        End Try
    End Sub

    ''' <summary>지운 것을 열려 있는 시간표·행사 창에 비춘다.</summary>
    Private Sub 새로그리기()
        ' Each window is refreshed inside its own Try, so one failing window does not stop the
        ' others. Continue For moves on once a window type has matched.
        For Each f As Form In Application.OpenForms
            Try
                Dim t = TryCast(f, YearTimetableForm)
                If t IsNot Nothing AndAlso Not t.IsDisposed Then t.RefreshFromExternal() : Continue For
                Dim ed = TryCast(f, EduCurriculumEditForm)
                If ed IsNot Nothing AndAlso Not ed.IsDisposed Then ed.RefreshFromExternal() : Continue For
                Dim hg = TryCast(f, HangsaGradeForm)
                If hg IsNot Nothing AndAlso Not hg.IsDisposed Then hg.RefreshFromExternal()
            Catch
            End Try
        Next
    End Sub

    ''' <summary>과목 이름을 과목 약어(한 글자)로 바꾼다</summary>
    Friend Shared Function 과목코드로(과목 As String) As String
        ' Blank input gives "", and one character is returned unchanged. Otherwise each
        ' abbreviation's full name is compared in array order, and the first whose full name
        ' equals the input or starts it wins.
        Dim s = If(과목, "").Trim()
        If s = "" Then Return ""
        If s.Length = 1 Then Return s
        Dim 약 = New String() {"국", "사", "도", "수", "과", "실", "체", "음", "미", "영", "바", "슬", "즐", "통", "학", "자", "동", "진", "창", "종"}
        For Each k In 약
            Dim 풀 As String = ""
            ' If a lookup throws, that abbreviation is treated as having no full name and is
            ' skipped.
            Try : 풀 = CurriculumSampleMigrator.GetSubjectFullName(k) : Catch : End Try
            If 풀 <> "" AndAlso (s = 풀 OrElse s.StartsWith(풀)) Then Return k
        Next
        ' This fallback applies only when no full name matched. For example, "창체 동아리" gives "동",
        ' and "창체" with no known part gives "창".
        If s.StartsWith("창체") Then
            If s.Contains("자율") Then Return "자"
            If s.Contains("동아") Then Return "동"
            If s.Contains("진로") Then Return "진"
            Return "창"
        End If
        Return ""
    End Function

    ''' <summary>갈래 이름 — '고정시간'·'학년행사(3)'·'학교행사' 같은 글자에서 갈래를 뽑는다</summary>
    Private Shared Function 밀갈래(s As String) As String
        ' Matching is by prefix, so "학년행사(3)" gives "학년행사" and any text starting with "고정" gives
        ' "고정시간". Unknown text gives "", which makes both row buttons refuse the row.
        Dim x = If(s, "").Trim()
        If x.StartsWith("고정") Then Return "고정시간"
        If x.StartsWith("학년행사") Then Return "학년행사"
        If x.StartsWith("학교행사") Then Return "학교행사"
        If x.StartsWith("비교과") Then Return "비교과"
        If x.StartsWith("전담") Then Return "전담"
        Return ""
    End Function

    ''' <summary>삭제 / 열기 클릭 — 그 줄의 Tag(이동정보)를 보고 지우거나 알맞은 창을 연다.</summary>
    Private Sub OnGridCellClick(sender As Object, e As DataGridViewCellEventArgs) Handles grid.CellContentClick
        Try
            ' Header clicks arrive with RowIndex -1.
            If e.RowIndex < 0 Then Return
            ' The delete column is checked first. Every other column except open is ignored.
            If grid.Columns(e.ColumnIndex).Name = "cDel" Then
                OnDeleteOne(e.RowIndex) : Return
            End If
            If grid.Columns(e.ColumnIndex).Name <> "cGo" Then Return

            Dim go = TryCast(grid.Rows(e.RowIndex).Tag, 이동정보)
            If go Is Nothing OrElse go.갈래 = "" Then
                EduMsg.Show(Me, "이 줄은 바로 갈 화면이 없습니다.", "일정 점검") : Return
            End If
            Dim K As String = go.날짜.ToString("yyyy-MM-dd")
            Select Case go.갈래
                Case "고정시간"
                    ' The semester comes from the month: March to July is 1학기 and every other
                    ' month is 2학기. For example, both September and January give 2학기.
                    Dim 학기 = If(go.날짜.Month >= 3 AndAlso go.날짜.Month <= 7, "1학기", "2학기")
                    Dim frm As New FixedTimeManagerForm(go.학년, AppSettings.gBan, 학기, AppSettings.gYear, "")
                    frm.Show(Me)
                    ' The editor is shown first and then asked to move to the row for this date
                    ' and period.
                    frm.줄로이동(K, go.교시)
                Case "학년행사"
                    ' The event popup is tried at the cursor position first. If it returns False,
                    ' the grade event window opens with a short toast that names the date.
                    If Not YearTimetableForm.행사팝업열기(Me, go.학년, K, go.교시, Cursor.Position) Then
                        '팝업이 없으면 학년행사 창을 열어 찾아 고치도록 안내한다
                        Dim hostForm As New HangsaGradeForm()
                        hostForm.Show(Me)
                        EduToast.Show(Me, $"{K} 행사를 찾아 고쳐 주십시오", 1500)
                    End If
                Case "학교행사"
                    Dim hostForm As New HangsaAllForm()
                    hostForm.Show(Me)
                Case "비교과"
                    Dim hostForm As New BigyoHangsaForm()
                    hostForm.Show(Me)
                Case "전담"
                    Dim hostForm As New JeondamYearTimetableForm()
                    hostForm.Show(Me)
            End Select
        Catch ex As Exception
            EduMsg.Show(Me, "화면을 열지 못했습니다." & vbCrLf & ex.Message, "일정 점검")
        End Try
    End Sub
#End Region

#Region "전검사 — OverlapGuard에 위임"
    ''' <summary>앞토막 — 첫 번째 ' · ' 앞쪽. 없으면 전체.</summary>
    Private Shared Function 앞토막(s As String) As String
        ' For example, "국어 · 시 읽기" gives "국어". Text without the separator is returned whole after
        ' trimming.
        Dim x = If(s, "").Trim()
        Dim i = x.IndexOf(" · ")
        Return If(i > 0, x.Substring(0, i).Trim(), x)
    End Function

    ''' <summary>화면에 낼 '과목' — 과목 약어는 풀네임으로 보여 주고, 공휴일처럼
    ''' 과목 없이 한 글자로 채운 칸은 '과목 없음'으로 구별한다.</summary>
    Private Shared Function 과목표시(code As String, 주제 As String) As String
        ' Blank code gives "". A single character counts as having no subject when the topic
        ' mentions a holiday, or when the topic is empty and the lookup returns the code
        ' unchanged.
        Dim k = If(code, "").Trim()
        If k = "" Then Return ""
        Dim t = If(주제, "")
        '공휴일 같은 짧은 문자: '과목 없음'으로 구별
        If k.Length <= 1 AndAlso (t.Contains("공휴일") OrElse t.Contains("휴업") OrElse t.Contains("휴일")) Then Return "과목 없음 (공휴일 글자 '" & k & "')"
        If k.Length <= 1 AndAlso t = "" AndAlso CurriculumSampleMigrator.GetSubjectFullName(k) = k Then Return "과목 없음 ('" & k & "')"
        '일반 행: 풀네임으로 보여 준다
        Dim full As String = ""
        ' A lookup failure leaves full empty, so the code itself is shown. A full name is used
        ' only when it differs from the code.
        Try : full = CurriculumSampleMigrator.GetSubjectFullName(k) : Catch : End Try
        If full <> "" AndAlso full <> k Then Return full
        Return k
    End Function

    ''' <summary>뒷토막 — 내용. 첫 번째 ' · ' 뒤쪽.</summary>
    Private Shared Function 뒤토막(s As String) As String
        ' For example, "국어 · 시 읽기" gives "시 읽기". The +3 skips the three-character separator, and
        ' text without a separator gives "".
        Dim x = If(s, "").Trim()
        Dim i = x.IndexOf(" · ")
        Return If(i > 0, x.Substring(i + 3).Trim(), "")
    End Function

    ''' <summary>구분 칸의 글자색 — 갈래마다 다른 톤</summary>
    Private Shared Function 갈래색(갈래 As String) As Color
        ' The key is the text shown in the kind column. "겹침" is not listed, so overlaps get the
        ' same orange as no-class days named after an event.
        Select Case 갈래
            Case "공휴일", "재량휴업" : Return Color.FromArgb(190, 30, 45)
            Case "행사일" : Return Color.FromArgb(0, 90, 190)
            Case "방학" : Return Color.FromArgb(126, 60, 160)
            Case "학기 밖", "주말" : Return Color.FromArgb(110, 120, 132)
            Case Else : Return Color.FromArgb(200, 110, 20) '수업 없는 날(행사 이름)
        End Select
    End Function

    Private Sub OnCheck(sender As Object, e As EventArgs) Handles btnCheck.Click
        RunCheck()
    End Sub

    Private Sub OnClose(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub RunCheck()
        '골라 둔 학년만 돌린다 — '전 학년'이면 1부터 6까지, 한 학년이면 그 학년만
        Dim grades As New List(Of Integer)
        ' Index 0, or -1 when nothing is selected, checks grades 1 to 6.
        If cboGrade.SelectedIndex <= 0 Then
            For g = 1 To 6 : grades.Add(g) : Next
        Else
            grades.Add(cboGrade.SelectedIndex)
        End If

        Dim all As New List(Of OverlapGuard.점검행)
        ' The progress display has grades.Count + 1 steps, for example 7 for all grades, and the
        ' last step is school events. School-event findings are fetched once and kept only for the
        ' chosen grades.
        EduBusy.Run(Me, "일정 점검", Sub(bcx)
                                  Dim s = 0
                                  For Each g In grades
                                      s += 1 : bcx.Step($"{g}학년을 살펴보는 중…", s, grades.Count + 1)
                                      all.AddRange(OverlapGuard.전수점검(g))
                                  Next
                                  bcx.Step("학교행사를 살펴보는 중…", grades.Count + 1, grades.Count + 1)
                                  For Each r In OverlapGuard.전수점검_학교행사()
                                      If grades.Contains(r.학년) Then all.Add(r)
                                  Next
                              End Sub, False)

        ' The grid is cleared first, so every row and Tag comes from this run.
        grid.Rows.Clear()
        Dim offCount As Integer = 0, ovCount As Integer = 0
        ' Sorting is by date and then period, so a whole-day entry (period 0) comes before period
        ' entries on the same date.
        For Each r In 중복정리(all).OrderBy(Function(x) x.걸림.날짜).ThenBy(Function(x) x.걸림.교시) '중복을 거둔 뒤 날짜·교시 순으로
            Dim 비 = (r.걸림.갈래 = "수업없는날")
            Dim 구분 = If(비, OverlapGuard.갈래이름(r.걸림.사유), "겹침")
            ' For example, 4 March, period 2 gives "3.4(weekday) 2교시", and a period of 0 or less
            ' gives " 종일".
            Dim 언제 = r.걸림.날짜.ToString("M.d") & "(" & OverlapGuard.요일한글(r.걸림.날짜) & ")" & If(r.걸림.교시 > 0, " " & r.걸림.교시 & "교시", " 종일")
            ' When the topic or subject field is blank, the text falls back to the parts of the
            ' item's name before and after " · ".
            Dim 내용 = If(r.내주제 <> "", r.내주제, 뒤토막(r.내이름))
            Dim 과목 = If(r.내과목 <> "", r.내과목, 앞토막(r.내이름))
            Dim 과목칸 = 과목표시(과목, 내용) & If(r.내단원 <> "", "  (" & r.내단원 & ")", "") & "  [" & r.내자료 & "]"

            Dim 원인 As String, 뭐가 As String, 바뀔과목 As String, 바뀔내용 As String
            ' On a no-class day the reason alone is the cause. The subject cell shows the source
            ' name when there is neither a subject nor a unit.
            If 비 Then
                원인 = r.걸림.사유
                뭐가 = ""   '원인이 곧 이름
                바뀔과목 = If(과목 = "" AndAlso r.내단원 = "", r.내자료, 과목칸)
                바뀔내용 = 내용
            Else
                '둘 중 우선순위가 높은 쪽을 원인으로 두고, 다른 쪽을 빠지는 칸에 채운다
                Dim 내우 = OverlapGuard.우선순위(r.내자료)
                Dim 저우 = OverlapGuard.우선순위(r.걸림.사유)
                Dim 명 = r.걸림.사유 & If(r.걸림.상대 <> "", " · " & r.걸림.상대, "") & If(r.걸림.담당 <> "", " (" & r.걸림.담당 & ")", "")
                Dim 바뀔 = If(과목 = "" AndAlso r.내단원 = "", r.내자료, 과목칸)
                ' On equal priority the other side becomes the cause and this item is shown as the
                ' missed one.
                If 저우 >= 내우 Then
                    '상대가 원인, 내 일정이 빠지는 쪽
                    원인 = 명 : 뭐가 = r.걸림.주제 : 바뀔과목 = 바뀔 : 바뀔내용 = 내용
                Else
                    '내 일정이 원인, 상대가 빠지는 쪽
                    원인 = 바뀔 : 뭐가 = 내용 : 바뀔과목 = 명 : 바뀔내용 = r.걸림.주제
                End If
            End If

            ' The cause cell adds the topic in parentheses only when there is one.
            Dim i = grid.Rows.Add(언제, 구분, 원인 & If(뭐가 <> "", "  (" & 뭐가 & ")", ""),
                                  바뀔과목, 바뀔내용, r.걸림.대상, "열기")
            grid.Rows(i).Cells(1).Style.ForeColor = 갈래색(구분)
            '열기 = 빠지는 쪽 일정의 화면
            Dim 길 As String
            ' The Tag targets whichever side is shown as missed, using the same priority
            ' comparison and tie rule as above. For that other side the stored name is its
            ' counterpart name.
            If 비 Then
                길 = r.내자료
            ElseIf OverlapGuard.우선순위(r.걸림.사유) >= OverlapGuard.우선순위(r.내자료) Then
                길 = r.내자료
            Else
                길 = r.걸림.사유
            End If
            ' A 학년행사 row's own name is "행사명 · 학습주제", so the topic is cut off to leave the
            ' stored 행사명 that the delete matches on.
            grid.Rows(i).Tag = New 이동정보 With {
                .갈래 = 밀갈래(길),
                .학년 = r.학년,
                .날짜 = r.걸림.날짜,
                .교시 = r.걸림.교시,
                .과목코드 = If(밀갈래(길) = "고정시간", 과목코드로(과목), ""),
                .이름 = If(길 <> r.내자료, r.걸림.상대, If(r.내자료 = "학년행사" AndAlso r.내주제 <> "" AndAlso r.내이름.EndsWith(" · " & r.내주제), r.내이름.Substring(0, r.내이름.Length - r.내주제.Length - 3), r.내이름))
            }
            ' The counts are of rows after merging, split by whether the finding is a no-class
            ' day.
            If 비 Then offCount += 1 Else ovCount += 1
        Next

        ' The "nothing found" message is based on the raw findings before merging.
        If all.Count = 0 Then
            lblCount.Text = "걸리는 것이 없습니다"
            lblCount.ForeColor = Color.FromArgb(200, 255, 220)
        Else
            lblCount.Text = "수업 없는 날 " & offCount & "건 · 겹침 " & ovCount & "건"
            lblCount.ForeColor = Color.White
        End If
    End Sub

    ''' <summary>같은 학년·날짜·교시·사유로 겹쳐 나온 줄을 하나로 거둔다.
    ''' 겹침은 두 쪽의 순서와 상관없이 한 줄로 센다.</summary>
    Private Shared Function 중복정리(rows As List(Of OverlapGuard.점검행)) As List(Of OverlapGuard.점검행)
        ' No-class-day keys include the source and name, so different items on the same day stay
        ' separate. Overlap keys hold the two kinds in ordinal order, so A↔B and B↔A give the same
        ' key, and names are not part of it.
        Dim r As New List(Of OverlapGuard.점검행)
        Dim 눈 As New HashSet(Of String)
        For Each x In rows
            Dim key As String
            If x.걸림.갈래 = "수업없는날" Then
                key = "N|" & x.학년 & "|" & x.걸림.날짜.ToString("yyyyMMdd") & "|" & x.걸림.교시 & "|" & x.내자료 & "|" & x.내이름
            Else
                Dim 내쪽 = x.내자료, 상대쪽 = x.걸림.사유
                Dim 한쪽 As String = If(String.CompareOrdinal(내쪽, 상대쪽) <= 0, 내쪽 & "↔" & 상대쪽, 상대쪽 & "↔" & 내쪽)
                key = "O|" & x.학년 & "|" & x.걸림.날짜.ToString("yyyyMMdd") & "|" & x.걸림.교시 & "|" & 한쪽
            End If
            ' HashSet.Add returns False for a key already seen, so the first finding is kept and
            ' input order is preserved.
            If 눈.Add(key) Then r.Add(x)
        Next
        Return r
    End Function

    ''' <summary>점검 결과를 글로 만든다 — 창 없이도 부를 수 있다.</summary>
    Public Shared Function 점검보고(grades As IEnumerable(Of Integer)) As String
        ' Uses the same gathering, merging and priority rule as RunCheck but needs no grid or
        ' progress display. grades is enumerated more than once.
        Dim t As New System.Text.StringBuilder()
        t.AppendLine("=== 일정 점검 " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " ===")

        '화면: 수업 없는 날 n · 겹침 m
        Dim rows As New List(Of OverlapGuard.점검행)
        For Each g In grades : rows.AddRange(OverlapGuard.전수점검(g)) : Next
        For Each r In OverlapGuard.전수점검_학교행사()
            If grades.Contains(r.학년) Then rows.Add(r)
        Next
        Dim out = 중복정리(rows)
        ' Overlaps are counted as the merged total minus the no-class days.
        Dim 수없 As Integer = out.Where(Function(res) res.걸림.갈래 = "수업없는날").Count()
        t.AppendLine("수업 없는 날 " & 수없 & "건 · 겹침 " & (out.Count - 수없) & "건")

        For Each x In out.OrderBy(Function(res) res.걸림.날짜).ThenBy(Function(res) res.걸림.교시)
            Dim 비 = (x.걸림.갈래 = "수업없는날")
            Dim 구분 = If(비, OverlapGuard.갈래이름(x.걸림.사유), "겹침")
            Dim 언제 = x.걸림.날짜.ToString("M.d") & "(" & OverlapGuard.요일한글(x.걸림.날짜) & ")" & If(x.걸림.교시 > 0, " " & x.걸림.교시 & "교시", " 종일")
            Dim 원인 As String, 뭐가 As String
            If 비 Then
                원인 = x.걸림.사유 : 뭐가 = x.내자료 & " · " & x.내이름
            Else
                '둘 중 우선순위가 높은 쪽을 원인으로 둔다
                Dim 저칩 = x.걸림.사유 & If(x.걸림.상대 <> "", " · " & x.걸림.상대, "")
                Dim 들어온칩 = x.내자료 & " · " & x.내이름
                ' On equal priority the other side is the cause here too, as on screen.
                If OverlapGuard.우선순위(x.걸림.사유) >= OverlapGuard.우선순위(x.내자료) Then
                    원인 = 저칩 : 뭐가 = 들어온칩
                Else
                    원인 = 들어온칩 : 뭐가 = 저칩
                End If
            End If
            ' A no-class-day line shows its reason, or the kind name when the reason is blank, and
            ' overlaps get a "겹침:" prefix.
            Dim 서로 = If(비, If(원인 <> "", 원인, 구분), "겹침: " & 원인)
            t.AppendLine("  " & 언제 & " [" & 서로 & "] " & x.학년 & "학년 — " & 뭐가)
        Next

        Return t.ToString()
    End Function

#End Region

    ''' <summary>
    ''' Holds everything the delete and open buttons need for one row. An empty 갈래 makes both
    ''' buttons refuse the row.
    ''' </summary>
    Private Class 이동정보
        Public 갈래 As String = ""
        Public 학년 As Integer
        Public 날짜 As DateTime
        Public 교시 As Integer
        Public 과목코드 As String = ""
        Public 이름 As String = ""
    End Class

End Class
End Namespace
