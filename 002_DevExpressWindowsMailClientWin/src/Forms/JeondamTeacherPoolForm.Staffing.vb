' Builds the staffing views of the specialist-teacher form and keeps its teacher grid consistent.
' It shows two modal dialogs: one compares the current specialist head count with a target count
' and draws a class-count chart, and the other lists saved history entries. Per-row recalculation
' reads a row's subject and grade cells, multiplies weekly hours by class counts from the shared
' `_classMapCache`, and writes the total, a breakdown and a colored difference back into the
' sheet. Moving a teacher swaps two slots' grid cells along with their `_subjHours` and
' `_banHours` entries, then saves, updates the roster and reloads the grid.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Public Class JeondamTeacherPoolForm
    Inherits EduXtraForm

    ' 시간표 그리드 열

    ''' <summary>
    ''' 전담 인원 기준 도표 창.
    ''' 35학급 미만은 전체 학급수 기준, 35학급 이상은 3~6학년 학급수 기준으로 셈.
    ''' </summary>
    Private Sub Show인원기준(전체 As Integer, 고 As Integer)
        ' The painter gets the whole-school count and the grades 3–6 count, and its
        ' `UseAltHighlight` flag is set from the same 35-class threshold that the summary text
        ' below uses.
        Dim 도표 As New ClassCountChartPainter(Nothing)
        도표.FirstGroupCount = 전체
        도표.SecondGroupCount = 고
        ' The target count comes from `JeondamRule` and the class map; the current count comes
        ' from the roster or the sheet, so the two can disagree.
        Dim 배치기준 = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamRule.적정전담수(_classMapCache)
        Dim 현재 = 지금전담인원()
        도표.UseAltHighlight = 도표.FirstGroupCount >= 35
        도표.FirstGroupRanges = New List(Of Tuple(Of Integer, Integer, Integer)) From {
            Tuple.Create(0, 0, 0), Tuple.Create(1, 2, 0), Tuple.Create(3, 6, 1), Tuple.Create(7, 11, 2),
            Tuple.Create(12, 17, 3), Tuple.Create(18, 23, 4), Tuple.Create(24, 28, 5), Tuple.Create(29, 34, 6)
        }
        도표.SecondGroupRanges = New List(Of Tuple(Of Integer, Integer, Integer)) From {
            Tuple.Create(0, 0, 0), Tuple.Create(1, 2, 0), Tuple.Create(3, 4, 1), Tuple.Create(5, 8, 2),
            Tuple.Create(9, 12, 3), Tuple.Create(13, 16, 4), Tuple.Create(17, 20, 5), Tuple.Create(21, 24, 6),
            Tuple.Create(25, 28, 7), Tuple.Create(29, 32, 8), Tuple.Create(33, 36, 9), Tuple.Create(37, 40, 10),
            Tuple.Create(41, 44, 11), Tuple.Create(45, 48, 12), Tuple.Create(49, 52, 13), Tuple.Create(53, 999, 14)
        }
        Using f As New XtraForm()
            f.Text = "전담 인원 기준"
            f.StartPosition = FormStartPosition.CenterParent
            f.FormBorderStyle = FormBorderStyle.FixedDialog
            f.MinimizeBox = False : f.MaximizeBox = False : f.ShowIcon = False : f.ShowInTaskbar = False
            f.ClientSize = New Size(1000, 668)
            f.BackColor = Color.White
            f.Font = New Font("맑은 고딕", 9.5F)

            Dim 제목 As New Label() With {
                .Text = "  전담 인원 기준 — 교과전담교사 배치기준 (2025.9.1. 기준)",
                .Dock = DockStyle.Top, .Height = 46, .BackColor = Color.FromArgb(47, 111, 180),
                .ForeColor = Color.White, .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold),
                .TextAlign = ContentAlignment.MiddleLeft
            }

            ' 우리 학교 요약 — 전체/3~6학년 학급수·지금 인원·알맞은 인원
            Dim 상단 As New Panel() With {.Location = New Point(18, 62), .Size = New Size(964, 96), .BackColor = Color.FromArgb(244, 249, 254)}
            ' For example, a current count of 5 against a target of 7 gives "2명 모자랍니다", and 9
            ' against 7 gives "2명 많습니다".
            Dim 비교 As String = If(현재 = 배치기준, "맞습니다",
                                     If(현재 > 배치기준, CStr(현재 - 배치기준) & "명 많습니다",
                                        CStr(배치기준 - 현재) & "명 모자랍니다"))
            ' The color is chosen by `JeondamRule.인원색` from the class map and the current count,
            ' so the target line is tinted to match how the count compares.
            Dim 색2 As Color = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamRule.인원색(_classMapCache, 현재)
            ' This text uses the same `>= 35` test as `UseAltHighlight`, so the message and the
            ' chart highlighting always agree.
            Dim 적용기준 As String = If(도표.UseAltHighlight, "35학급 이상이라 3~6학년 학급수로 셉니다", "35학급 미만이라 전체 학급수로 셉니다")
            Dim lbl기준 As New Label() With {.Text = "우리 학교  —  " & 적용기준, .Location = New Point(18, 12), .AutoSize = True, .ForeColor = Color.FromArgb(100, 112, 124), .Font = New Font("맑은 고딕", 9.5F)}
            Dim lbl학급 As New Label() With {.Text = "전체 " & 전체 & "학급  ·  3~6학년 " & 고 & "학급  ·  지금 " & 현재 & "명", .Location = New Point(18, 36), .AutoSize = True, .ForeColor = Color.FromArgb(28, 62, 96), .Font = New Font("맑은 고딕", 12.0F, FontStyle.Bold)}
            Dim lbl배치 As New Label() With {.Text = "알맞은 인원 " & 배치기준 & "명   (" & 비교 & ")", .Location = New Point(18, 64), .AutoSize = True, .ForeColor = 색2, .Font = New Font("맑은 고딕", 11.0F, FontStyle.Bold)}
            상단.Controls.Add(lbl기준) : 상단.Controls.Add(lbl학급) : 상단.Controls.Add(lbl배치)

            ' 학급수 구간별 배치기준 도표
            Dim 도표박스 As New Panel() With {.Location = New Point(18, 202), .Size = New Size(964, 320), .BackColor = Color.White}
            ' The chart is drawn by the painter on each Paint of this panel, not once, so it
            ' redraws after it is covered or resized.
            AddHandler 도표박스.Paint, AddressOf 도표.PaintClassCountChart
            Dim 닫기 As New SimpleButton() With {.Text = "닫기", .Size = New Size(96, 34)}
            닫기.DialogResult = DialogResult.OK
            닫기.Location = New Point(f.ClientSize.Width - 114, f.ClientSize.Height - 48) : 닫기.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
            ' Using the close button for both Accept and Cancel lets either Enter or Esc close the
            ' dialog.
            f.AcceptButton = 닫기 : f.CancelButton = 닫기
            ' The summary and chart panels sit at y 62 and y 202, below the 46-pixel title band
            ' that is docked to the top.
            f.Controls.AddRange(New Control() {상단, 도표박스, 닫기, 제목})
            f.ShowDialog(Me)
        End Using
    End Sub

    ''' <summary>지금 전담 인원수 — 정본 명단이 있으면 그 수, 없으면 시트에서 이름이 적힌 줄을 셈.</summary>
    Private Function 지금전담인원() As Integer
        ' The roster lookup passes empty strings in place of missing city, school or year
        ' settings; if the lookup throws or returns Nothing, the count falls back to the sheet.
        Try
            Dim 정본목록 = DevExpress.WindowsMailClient.Win.Services.JeondamRosterSync.GetRosterOf(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), If(AppSettings.gYear, ""), "전담")
            If 정본목록 IsNot Nothing Then Return 정본목록.Count
        Catch : End Try
        ' In the fallback, only slots with a positive row count (`_슬롯줄수`) and a non-blank name in
        ' column 2 of their first row are counted. If an error stops the loop partway, the count
        ' reached so far is returned.
        Dim 수 As Integer = 0

        Try
            Dim sv = fpTeacher.ActiveSheet
            For 슬롯 = 1 To SLOT_COUNT
                If _슬롯줄수(슬롯) <= 0 Then Continue For
                Dim 첫행 = 슬롯첫행(슬롯)
                Dim 셀 = (If(sv.Cells(첫행, 2).Value, "").ToString()).Trim()
                If 셀 <> "" Then 수 += 1
            Next
        Catch : End Try
        Return 수
    End Function

    ''' <summary>저장 이력 창 — 이 컴퓨터에 남은 저장 기록을 줄마다 보여 줌.</summary>
    Private Sub Show저장이력()
        Try
            Dim 그림 As New RowPainter(Nothing)
            ' The history is stored as one newline-separated setting. CRLF is normalized to LF
            ' before splitting, and blank lines are dropped.
            Dim 목록문자 = EasyEduDb.GetSetting("전담저장이력목록", "")
            Dim 목록 As New List(Of String)
            그림.Items = 목록
            ' `그림.Items` already points at this list, so the painter sees entries added here
            ' without being reassigned.
            If 목록문자 <> "" Then
                For Each 줄 In 목록문자.Replace(vbCrLf, vbLf).Split(ControlChars.Lf)
                    If 줄.Trim() <> "" Then 목록.Add(줄.Trim())
                Next
            End If
            ' When the list setting is empty, the single older `전담저장이력` value, if present, is
            ' shown as the only entry.
            If 목록.Count = 0 Then
                Dim 옛것 = EasyEduDb.GetSetting("전담저장이력", "")
                If 옛것 <> "" Then 목록.Add(옛것)
            End If

            Using f As New XtraForm()
                f.Text = "저장 이력"
                f.StartPosition = FormStartPosition.CenterParent
                f.FormBorderStyle = FormBorderStyle.FixedDialog
                f.MinimizeBox = False : f.MaximizeBox = False : f.ShowIcon = False : f.ShowInTaskbar = False
                f.ClientSize = New Size(520, 520)
                f.BackColor = Color.White : f.Font = New Font("맑은 고딕", 9.5F)
                Dim 제목 As New Label() With {
                    .Text = "  저장 이력", .Dock = DockStyle.Top, .Height = 46,
                    .BackColor = Color.FromArgb(47, 111, 180), .ForeColor = Color.White,
                    .Font = New Font("맑은 고딕", 13.0F, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleLeft
                }

                Dim 보기함 As New Panel() With {
                    .Location = New Point(18, 62), .Size = New Size(484, 396),
                    .BackColor = Color.White, .AutoScroll = True
                }
                ' Each entry takes 34 pixels after a 30-pixel top margin. For example, 12 entries
                ' give a height of 438, which is taller than the 396-pixel viewport, so the outer
                ' panel scrolls. Fewer entries keep the 360 minimum.
                Dim 도표판 As New Panel() With {
                    .Location = New Point(0, 0), .Size = New Size(464, Math.Max(360, 30 + 목록.Count * 34)),
                    .BackColor = Color.White
                }
                AddHandler 도표판.Paint, AddressOf 그림.Paint
                보기함.Controls.Add(도표판)

                Dim 안내 As New Label() With {
                    .Text = "이 컴퓨터에 남은 기록입니다 · 최근 30번까지 보관합니다.",
                    .Location = New Point(18, 466), .Size = New Size(360, 22),
                    .ForeColor = Color.FromArgb(130, 142, 154), .Font = New Font("맑은 고딕", 9.0F)
                }
                Dim 닫기 As New SimpleButton() With {.Text = "닫기", .Size = New Size(96, 34)}
                닫기.DialogResult = DialogResult.OK
                닫기.Location = New Point(f.ClientSize.Width - 114, f.ClientSize.Height - 46) : 닫기.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right
                f.AcceptButton = 닫기 : f.CancelButton = 닫기

                f.Controls.AddRange(New Control() {보기함, 안내, 닫기, 제목})
                ' Any error while building or showing this dialog is swallowed, so a failure
                ' simply shows nothing.
                f.ShowDialog(Me)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>학년군별 전담 기여 시수를 셈하고 결과 패널을 새로 고침.</summary>
    Private Sub UpdateBalanceStatus(s As SheetView)
        Try
            ' `Update적정인원` runs before the class-map check, so it still runs when the map is empty
            ' and the rest is skipped.
            Update적정인원()
            Dim cm = _classMapCache
            If cm Is Nothing OrElse cm.Count = 0 Then Exit Sub
            If _baseStatus <> "" Then lblStatus.Text = _baseStatus

            Dim 인원 = New Integer(2) {}
            For slot = 1 To SLOT_COUNT
                ' Hidden slot rows are skipped. For each visible row, the subjects come from
                ' columns 6 to 10 and the grade check boxes from `COL_GRADE1` onward.
                If Not s.Rows(슬롯첫행(slot)).Visible Then Continue For
                Dim subs As New List(Of String)
                For sc = 6 To 10
                    Dim subj = (If(s.Cells(슬롯첫행(slot), sc).Value, "").ToString()).Trim()
                    If subj <> "" Then subs.Add(subj)
                Next
                For grd = 1 To 6
                    Dim gv = s.Cells(슬롯첫행(slot), COL_GRADE1 + grd - 1).Value
                    Dim set_ = (gv IsNot Nothing AndAlso TypeOf gv Is Boolean AndAlso CBool(gv))
                    If Not set_ Then Continue For
                    ' Integer division pairs the grades into three groups: grades 1–2 map to 0,
                    ' grades 3–4 to 1, and grades 5–6 to 2.
                    Dim g = (grd - 1) \ 2
                    For Each subj In subs
                        인원(g) += DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.기여(subj, grd, cm)
                    Next
                Next
            Next

            Dim 새문자 As String = String.Format("학급수 1~6: {0}·{1}·{2}·{3}·{4}·{5}",
                ClassOf(cm, 1), ClassOf(cm, 2), ClassOf(cm, 3), ClassOf(cm, 4), ClassOf(cm, 5), ClassOf(cm, 6))
            If 새문자 = "" Then 새문자 = ""
            ' The result panel is refreshed last, after the per-group sums are built; any
            ' exception skips the refresh silently.
            UpdateResultPanel()
        Catch
        End Try
    End Sub
    Private Shared Function ClassOf(cm As Dictionary(Of Integer, Integer), g As Integer) As Integer
        ' A grade that is missing from the map, or a map that is Nothing, counts as 0 classes.
        Return If(cm IsNot Nothing AndAlso cm.ContainsKey(g), cm(g), 0)
    End Function

    ' 셀 값 → 앞쪽 숫자만 뽑아 문자열로(예 "8시간"→"8"). 숫자가 없으면 빈 문자열.
    Private Shared Function CurHoursOf(cellVal As Object) As String
        ' Only leading digits are kept: "8시간" gives "8", "시간8" gives "", and "007" gives "7". A
        ' digit run too long for Integer fails `TryParse` and gives "".
        Dim s As String = (If(cellVal, "")).ToString().Trim()
        If s = "" Then Return ""
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In s
            If Char.IsDigit(ch) Then sb.Append(ch) Else Exit For
        Next
        Dim n As Integer = 0
        If Integer.TryParse(sb.ToString(), n) Then Return n.ToString()
        Return ""
    End Function

    ''' <summary>전담교사 한 줄의 주당교사시간(20번 열) = 배당 시수(없으면 선택 학년의 기본 주당시수) × 학급수의 합.
    ''' 근거(19번)에 내역을 적고, 차이(21번)는 총시수와 비교해 색칠.</summary>
    Private Sub RecalcTeacherTime(s As SheetView, row As Integer)
        Try
            ' Only sheet rows 1 to 20 are recalculated. This early exit also skips the `줄높이맞추기`
            ' call at the end, which otherwise runs even after a caught exception.
            If s Is Nothing OrElse row < 1 OrElse row > 20 Then Exit Sub
            ' The class map is loaded lazily here, so other methods that read `_classMapCache` see
            ' it once any row has been recalculated.
            If _classMapCache Is Nothing Then _classMapCache = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.학급수맵()
            Dim cm = _classMapCache
            Dim 교과들 As New List(Of String)
            For sc = 6 To 10
                Dim subj = (If(s.Cells(row, sc).Value, "").ToString()).Trim()
                If subj <> "" Then 교과들.Add(subj)
            Next
            Dim 학년들 As New List(Of Integer)
            For grd = 0 To 5
                Dim gv = s.Cells(row, COL_GRADE1 + grd).Value
                If gv IsNot Nothing AndAlso TypeOf gv Is Boolean AndAlso CBool(gv) Then 학년들.Add(grd + 1)
            Next
            Dim 총시수 As Integer = 20
            ' `TryParse` writes 0 when the text is not a number, which is why the next check
            ' restores the default of 20.
            Integer.TryParse((If(s.Cells(row, 3).Value, "").ToString()).Trim(), 총시수)
            ' 숫자가 아니거나 0 이하면 기본 20.
            If 총시수 <= 0 Then 총시수 = 20
            ' Without class counts no total can be formed, so the time cell shows "? 시간" in gray
            ' and the difference and breakdown cells are cleared.
            If cm Is Nothing OrElse cm.Count = 0 Then
                s.Cells(row, COL_TIME).Value = "? 시간" : s.Cells(row, COL_TIME).ForeColor = Color.Gray
                s.Cells(row, COL_DIFF).Value = "" : s.Cells(row, COL_BASIS).Value = ""
                Exit Sub
            End If
            ' 학년별 배당 목록: (교과, 학년, 시수). 배당된 것이 있으면 그것을 씀.
            Dim 실제 As New List(Of Tuple(Of String, Integer, Integer))
            ' Hours assigned per slot in `_subjHours` take precedence over the subject and grade
            ' cells. Entries of zero or less are ignored, so a slot whose entries are all zero
            ' produces no lines at all.
            Dim 시수슬롯 = 행슬롯이름(row)
            If _subjHours.ContainsKey(시수슬롯) AndAlso _subjHours(시수슬롯).Count > 0 Then
                For Each pr In _subjHours(시수슬롯)
                    If pr.Value Is Nothing Then Continue For
                    For Each gh In pr.Value
                        If gh.Value > 0 Then 실제.Add(Tuple.Create(pr.Key, gh.Key, gh.Value))
                    Next
                Next
            Else
                ' 없으면 교과 × 선택 학년의 기본 주당시수.
                For Each subj In 교과들
                    For Each g In 학년들
                        ' The fallback is the cross product of the row's subjects and checked
                        ' grades, using each pair's default weekly hours. Pairs with zero weekly
                        ' hours are left out.
                        Dim perWeek = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.주당시수(subj, g)
                        If perWeek > 0 Then 실제.Add(Tuple.Create(subj, g, perWeek))
                    Next
                Next
            End If
            ' 교과 우선순위 → 학년 → 교과 이름 순.
            실제.Sort(Function(p As Tuple(Of String, Integer, Integer), q As Tuple(Of String, Integer, Integer))
                          Dim cp = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.SubjectPriority(p.Item1)
                          Dim cq = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamHoursCalc.SubjectPriority(q.Item1)
                          If cp <> cq Then Return cp.CompareTo(cq)
                          If p.Item2 <> q.Item2 Then Return p.Item2.CompareTo(q.Item2)
                          Return String.Compare(p.Item1, q.Item1)
                      End Function)

            Dim 실제합 As Integer = 0
            Dim 붙이목록 As New List(Of String)
            Dim 적힌교사 As New HashSet(Of String)
            For Each sp In 실제
                ' Each subtotal is weekly hours times the grade's class count. For example, 2
                ' hours for grade 3 with 4 classes gives "3학년(4반) × 2시간 = 8시간".
                Dim cpp = If(cm.ContainsKey(sp.Item2), cm(sp.Item2), 0)
                Dim 소계 = sp.Item3 * cpp
                실제합 += 소계
                적힌교사.Add(sp.Item1)
                ' The subject name prefixes a line only when the row lists more than one subject,
                ' since otherwise it would be redundant.
                Dim 앞머리 = If(교과들.Count > 1, sp.Item1 & " ", "")
                붙이목록.Add(앞머리 & sp.Item2 & "학년(" & cpp & "반) × " & sp.Item3 & "시간 = " & 소계 & "시간")
            Next
            ' A subject in the row with no hours line is listed as unassigned, so the breakdown
            ' still shows every entered subject.
            For Each t In 교과들
                If t = "" OrElse 적힌교사.Contains(t) Then Continue For
                붙이목록.Add(t & " — 시간 미배정")
            Next
            s.Cells(row, COL_BASIS).Value = String.Join(vbLf, 붙이목록)
            ' 근거 줄 수에 맞춰 행 높이(줄당 20, 최소 34).
            Try : s.Rows(row).Height = Math.Max(34, 붙이목록.Count * 20 + 8) : Catch : End Try
            s.Cells(row, COL_TIME).Value = 실제합 & "시간"
            s.Cells(row, COL_TIME).ForeColor = Color.FromArgb(33, 97, 140)
            ' The total is compared with the row's hour limit. For example, 22 against 20 shows
            ' "+2" in red, 18 shows "-2" in blue, and an exact match shows "딱맞음" in green.
            Dim 차 = 실제합 - 총시수
            If 차 = 0 Then
                s.Cells(row, COL_DIFF).Value = "딱맞음" : s.Cells(row, COL_DIFF).ForeColor = Color.FromArgb(40, 140, 60)
            ElseIf 차 < 0 Then
                s.Cells(row, COL_DIFF).Value = 차.ToString() : s.Cells(row, COL_DIFF).ForeColor = Color.FromArgb(40, 90, 200)
            Else
                s.Cells(row, COL_DIFF).Value = "+" & 차.ToString() : s.Cells(row, COL_DIFF).ForeColor = Color.FromArgb(200, 40, 40)
            End If
        Catch
        End Try
        줄높이맞추기()
    End Sub

    ''' <summary>'강사','보건','영양','사서','상담','돌봄','코치','원어민' 같은 교사이름이면 True(교사 아님).</summary>
    Public Shared Function 강사같은이름(이름 As String) As Boolean
        ' Matching is by substring, so any name containing one of these markers returns True. A
        ' Nothing or blank name returns False.
        Dim 이름데 = (If(이름, "")).Trim()
        If 이름데 = "" Then Return False
        Dim 표지들() As String = {"강사", "보건", "영양", "사서", "상담", "돌봄", "코치", "원어민"}
        For Each 표지 In 표지들
            If 이름데.Contains(표지) Then Return True
        Next
        Return False
    End Function

    Private Shared Function SlotName(index As Integer) As String
        ' A zero-based index becomes a letter key: 0 gives "A-교사", 1 gives "B-교사", and 19 gives
        ' "T-교사".
        Return Chr(AscW("A"c) + index) & "-" & "교사"
    End Function
    Private Sub btnMoveUp_Click(sender As Object, e As EventArgs) Handles btnMoveUp.Click
        ' `dir` is the slot offset: -1 moves the selected teacher up one slot, and +1 moves it
        ' down.
        MoveTeacher(-1)
    End Sub

    Private Sub btnMoveDown_Click(sender As Object, e As EventArgs) Handles btnMoveDown.Click
        MoveTeacher(1)
    End Sub

    Private Sub btnBasicTime_Click(sender As Object, e As EventArgs) Handles btnBasicTime.Click
        ' The basic timetable form is opened through `창관리.하나만열기`, which receives the form type, a
        ' factory and this form as owner. Any exception is shown as a warning.
        Try
            창관리.하나만열기(GetType(JeondamBasicTukForm), Function() New JeondamBasicTukForm(), Me)

        Catch ex As Exception
            EduMsg.Show($"전담 기본시간표 열기 오류: {ex.Message}", "전담 기본시간표", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub


    Private Sub MoveTeacher(dir As Integer)
        Dim s = fpTeacher.ActiveSheet
        Dim 슬롯 = 행슬롯(s.ActiveRowIndex)
        ' The active row must belong to slot 1 to 20. A move past either end exits without a
        ' message.
        If 슬롯 < 1 OrElse 슬롯 > 20 Then
            EduMsg.Show("이동할 전담교사 줄을 먼저 고르세요.", "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If
        Dim 대상 As Integer = 슬롯 + dir
        If 대상 < 1 OrElse 대상 > 20 Then Exit Sub
        Dim 한행 = 슬롯첫행(슬롯)
        Dim 대상행 = 슬롯첫행(대상)

        Dim 한이름 = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamGridStyle.이름만(If(s.Cells(한행, 2).Value, "").ToString())
        Dim 대상이름 = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamGridStyle.이름만(If(s.Cells(대상행, 2).Value, "").ToString())
        ' An empty source slot exits silently, but an empty target slot stops with a message, so
        ' teachers only swap with occupied slots.
        If 한이름 = "" Then Exit Sub
        If 대상이름 = "" Then EduMsg.Show("더 이동할 수 없습니다.", "전담/비교과 시간배당", MessageBoxButtons.OK, MessageBoxIcon.Information) : Exit Sub

        Dim 이름 = 한이름
        ' Repeated "전-" prefixes are stripped so that the roster move uses the bare name.
        Do While 이름.StartsWith("전-")
            이름 = 이름.Substring(2).Trim()
        Loop

        Dim 한슬롯이름 = SlotName(슬롯 - 1)
        Dim 대상슬롯이름 = SlotName(대상 - 1)
        ' The timetable plans are swapped before the grid cells are swapped, using slot keys from
        ' `SlotName(slot - 1)`, so slot 1 maps to "A-교사".
        SwapSlotPlans(한슬롯이름, 대상슬롯이름, 한이름, 대상이름)

        ' `_suppressGrid` is set for the duration of the cell swap and cleared once the dictionary
        ' swaps are done.
        _suppressGrid = True
        Dim a = 2
        ' Every column from 2 through `COL_DESC` of the two first rows is swapped value by value.
        Do While a <= COL_DESC
            Dim sw = s.Cells(한행, a).Value
            s.Cells(한행, a).Value = s.Cells(대상행, a).Value
            s.Cells(대상행, a).Value = sw
            a += 1
        Loop


        Dim 한시수슬롯이름 = SlotName(슬롯 - 1)
        Dim 대상시수슬롯이름 = SlotName(대상 - 1)
        Dim 한시수 As Dictionary(Of String, Dictionary(Of Integer, Integer)) = Nothing
        Dim 대상시수 As Dictionary(Of String, Dictionary(Of Integer, Integer)) = Nothing
        ' Both keys are removed before being re-added crosswise. If only one slot had hours, they
        ' move to the other key and the original key disappears, so the hours stay with the
        ' teacher.
        If _subjHours.TryGetValue(한시수슬롯이름, 한시수) Then _subjHours.Remove(한시수슬롯이름)
        If _subjHours.TryGetValue(대상시수슬롯이름, 대상시수) Then _subjHours.Remove(대상시수슬롯이름)

        If 대상시수 IsNot Nothing Then _subjHours(한시수슬롯이름) = 대상시수
        If 한시수 IsNot Nothing Then _subjHours(대상시수슬롯이름) = 한시수

        Dim 한금지 As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer))) = Nothing
        Dim 대상금지 As Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer))) = Nothing
        ' The banned-hour entries follow the same remove-then-swap steps, so they also move with
        ' the teacher.
        If _banHours.TryGetValue(한시수슬롯이름, 한금지) Then _banHours.Remove(한시수슬롯이름)
        If _banHours.TryGetValue(대상시수슬롯이름, 대상금지) Then _banHours.Remove(대상시수슬롯이름)

        If 대상금지 IsNot Nothing Then _banHours(한시수슬롯이름) = 대상금지
        If 한금지 IsNot Nothing Then _banHours(대상시수슬롯이름) = 한금지

        _suppressGrid = False

        ' The save runs after all swaps are complete, and its status text is appended to the final
        ' message.
        Dim 상태 = SaveTeachersCore()

        Dim 명단반영 = DevExpress.WindowsMailClient.Win.Services.JeondamRosterSync.MoveInRoster("전담", 이름, dir)
        ' The grid is reloaded after the roster move, and the cursor is placed on the target
        ' slot's name cell so that repeated clicks keep moving the same teacher.
        LoadTeachers()
        Try : s.SetActiveCell(슬롯첫행(대상), 2) : Catch : End Try
        ' The status line reports whether the roster accepted the move, together with the save
        ' result.
        lblStatus.Text = "순서 변경 — 정본" & (If(명단반영, " 반영", " 미반영(서버 확인)")) & " · 시간표 함께 이동 · " & 상태
    End Sub

End Class
End Namespace
