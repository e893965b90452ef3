' Owner-draws the document list of the output form: group header rows appear as dark, unselectable
' titles, and document rows show an icon column at a fixed offset followed by a one-line name
' trimmed with an ellipsis. Header rows are measured at 30 pixels and document rows at 40, and
' pressing a header moves the selection to the nearest selectable row below it, or above it if
' there is none. On first show, the form moves onto the monitor of a sibling start or home window
' and centres itself in that monitor's working area. Load fills and seeds the grade, class and
' term combos while isLoading is set, selects the first selectable row, and grows the window to
' fit the list, up to 900 pixels. The list content depends on the page and the role, where the
' role comes from the EASYEDU_OUTROLE environment variable when it is set and from settings
' otherwise.
Imports DevExpress.XtraEditors
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.IO

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ' ── 예쁜 목록 그리기 ───────────────────────────────────────
    ' 기본 ListBox 대신 ownerdraw : 진한 바탕, 아이콘 칸이
    ' 이름 길이와 무관하게 같은 위치 → 줄마다 내려가지 않는다.
    Private Sub lstDoc_DrawItem(sender As Object, e As DrawItemEventArgs) Handles lstDoc.DrawItem
        Try
            ' The index can be -1 or past the end, for example on an empty list or after the items
            ' change, so such calls draw nothing.
            If e.Index < 0 OrElse e.Index >= lstDoc.Items.Count Then Return
            ' Items that are not 문서 are skipped and leave their row unpainted.
            Dim doc = TryCast(lstDoc.Items(e.Index), 문서)
            If doc Is Nothing Then Return
            Dim g = e.Graphics
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit

            ' ■ 묶음 머리줄 : 바탕을 진하게 + 좌측 막대,
            '   고를 수 없는 타이틀처럼 보이게 한다.
            If doc.묶음머리 Then
                ' Header rows get a full dark fill, a bottom line, a short accent bar and a title,
                ' then return early, so selection state never changes how a header looks.
                Using bg As New SolidBrush(Color.FromArgb(24, 48, 86))
                    g.FillRectangle(bg, e.Bounds)
                End Using
                Using ln As New Pen(Color.FromArgb(52, 86, 135))
                    g.DrawLine(ln, e.Bounds.X, e.Bounds.Bottom - 1, e.Bounds.Right, e.Bounds.Bottom - 1)
                End Using
                Using barBr As New SolidBrush(Color.FromArgb(94, 161, 230))
                    ' The 3×14 bar sits 14 px in and is centred vertically: on a 30 px header, (30
                    ' − 14) \ 2 = 8, so it spans Y+8 to Y+22.
                    g.FillRectangle(barBr, New Rectangle(e.Bounds.X + 14, e.Bounds.Y + (e.Bounds.Height - 14) \ 2, 3, 14))
                End Using
                Using tf As New Font("맑은 고딕", 10.0F, FontStyle.Bold)
                    Using tb As New SolidBrush(Color.FromArgb(156, 183, 220))
                        Dim sf As New StringFormat With {.LineAlignment = StringAlignment.Center}
                        ' The title starts at X+24, just right of the bar (14 + 3 plus a gap), and
                        ' its width is reduced by 30 so it stays inside the row.
                        g.DrawString(doc.Name, tf, tb, New RectangleF(e.Bounds.X + 24, e.Bounds.Y, e.Bounds.Width - 30, e.Bounds.Height), sf)
                    End Using
                End Using
                Return
            End If

            ' State is a flag combination (focus and others can be set together), so the Selected
            ' bit is masked out instead of compared directly.
            Dim selected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected

            ' 바탕 : 선택 = 진한 남색, 그 외 = 먹남색 (#1e3a66)
            Using bg As New SolidBrush(If(selected, Color.FromArgb(46, 79, 133), Color.FromArgb(30, 58, 102)))
                g.FillRectangle(bg, e.Bounds)
            End Using
            ' 선택 줄 : 왼쪽에 하늘색 막대
            If selected Then
                Using barBr As New SolidBrush(Color.FromArgb(94, 161, 230))
                    ' The selection bar is 4 px wide and inset 1 px at the top and bottom, so it
                    ' does not touch the separator lines of the neighbouring rows.
                    g.FillRectangle(barBr, New Rectangle(e.Bounds.X, e.Bounds.Y + 1, 4, e.Bounds.Height - 2))
                End Using
            End If
            ' 은은한 구분선
            Using ln As New Pen(Color.FromArgb(44, 74, 118))
                ' The separator is inset 10 px on both sides, so rows look divided without a
                ' full-width rule.
                g.DrawLine(ln, e.Bounds.X + 10, e.Bounds.Bottom - 1, e.Bounds.Right - 10, e.Bounds.Bottom - 1)
            End Using

            ' 아이콘 칸 — 이름 앞, 고정 위치
            Using ifont As New Font("Segoe UI Emoji", 13.0F)
                Dim isf As New StringFormat With {.LineAlignment = StringAlignment.Center}
                ' The icon box runs from X+18 to X+48, and names always start at X+56, so every
                ' name lines up regardless of how wide the glyph renders.
                g.DrawString(doc.아이콘, ifont, Brushes.Gainsboro, New RectangleF(e.Bounds.X + 18, e.Bounds.Y, 30, e.Bounds.Height), isf)
            End Using
            ' 이름 — 아이콘 칸 뒤에 한 줄로 (줄바꿈 없음, 말줄임표)
            Dim 이름좌 As Integer = e.Bounds.X + 56
            ' The name width is the row width minus the 56 px left offset and an 8 px right
            ' margin, floored at 10: a 200 px list gives 136, and a 50 px list gives Max(10, −14)
            ' = 10.
            Dim 이름폭 As Integer = Math.Max(10, e.Bounds.Width - 56 - 8)
            Dim nsf As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.EllipsisCharacter}
            Using nfont As New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                Using nb As New SolidBrush(If(selected, Color.White, Color.FromArgb(205, 220, 240)))
                    ' NoWrap together with EllipsisCharacter keeps a long name on a single line
                    ' ending in "…" instead of spilling into the next row.
                    Dim snf As New StringFormat(StringFormatFlags.NoWrap) With {.Trimming = StringTrimming.EllipsisCharacter, .LineAlignment = StringAlignment.Center}
                    g.DrawString(doc.Name, nfont, nb, New RectangleF(이름좌, e.Bounds.Y, 이름폭, e.Bounds.Height), snf)
                End Using
            End Using
        Catch
        End Try
    End Sub

    Private Sub lstDoc_MeasureItem(sender As Object, e As MeasureItemEventArgs) Handles lstDoc.MeasureItem
        ' 머리줄(묶음 타이틀)은 조금 낮게(30), 문서줄은 40
        Try
            Dim d As 문서 = Nothing
            If e.Index >= 0 AndAlso e.Index < lstDoc.Items.Count Then d = TryCast(lstDoc.Items(e.Index), 문서)
            ' Rows that are not 문서 and invalid indexes get the document height of 40; only a 문서
            ' flagged 묶음머리 gets 30.
            e.ItemHeight = If(d IsNot Nothing AndAlso d.묶음머리, 30, 40)
        Catch
            ' Any failure while measuring also falls back to 40, so the row still gets a usable
            ' height.
            e.ItemHeight = 40
        End Try
    End Sub

    ' ══ 머리줄(묶음 타이틀) 건너뛰기 ═══════════════════════════
    ' 머리줄은 눌러도 선택되지 않는다. 머리줄을 누르면
    ' 바로 아래(없으면 위) 문서를 고르게 한다.
    Private Function 머리줄인가(idx As Integer) As Boolean
        ' Out-of-range indexes count as "not a header", so callers must keep their own bounds, as
        ' the scanning loops below do.
        If idx < 0 OrElse idx >= lstDoc.Items.Count Then Return False
        Dim d = TryCast(lstDoc.Items(idx), 문서)
        Return d IsNot Nothing AndAlso d.묶음머리
    End Function
    ' 주어진 줄에서 방향(1=아래, -1=위)으로 가며 고를 수 있는 줄을 찾는다
    Private Function 고를수있는줄(부터 As Integer, 방향 As Integer) As Integer
        ' The search goes from 부터 in the given direction first, then from the row just before 부터
        ' in the opposite direction. With rows [header, doc, header] and a call of (3, 1), the
        ' first loop ends at once, and the second checks 2 (a header) and then 1, returning 1.
        Dim i As Integer = 부터
        Do While i >= 0 AndAlso i < lstDoc.Items.Count
            If Not 머리줄인가(i) Then Return i
            i += 방향
        Loop
        ' 그 방향에 없으면 반대쪽 끝까지 찾아본다
        i = 부터 - 방향
        Do While i >= 0 AndAlso i < lstDoc.Items.Count
            If Not 머리줄인가(i) Then Return i
            i -= 방향
        Loop
        ' -1 is returned only when the list is empty or every row is a header.
        Return -1
    End Function
    Private Sub lstDoc_MouseDown(sender As Object, e As MouseEventArgs) Handles lstDoc.MouseDown
        Try
            ' IndexFromPoint gives -1 when the press lands below the last row, and those presses
            ' are ignored.
            Dim i As Integer = lstDoc.IndexFromPoint(e.Location)
            If i < 0 Then Return
            ' Only presses on headers are redirected here; presses on document rows are left to
            ' the ListBox's normal selection.
            If 머리줄인가(i) Then
                ' 머리줄을 누르면 바로 아래 문서로, 아래에 없으면 위 문서로
                Dim j = 고를수있는줄(i + 1, 1)
                If j < 0 Then j = 고를수있는줄(i - 1, -1)
                ' If the list holds nothing but headers, j stays -1 and the selection is left
                ' unchanged.
                If j >= 0 Then lstDoc.SelectedIndex = j
            End If
        Catch
        End Try
    End Sub

    ' ── 액자(둥근 귀퉁이) ──────────────────────────────────────
    ' 컨트롤의 네 귀퉁이를 주어진 반지름으로 둥글게 깎는다.
    Private Sub RoundControl(c As Control, radius As Integer)
        Try
            ' Controls 4 px or smaller in either direction are left unclipped.
            If c Is Nothing OrElse c.Width <= 4 OrElse c.Height <= 4 Then Return
            ' The arc diameter is capped by the shorter side: a radius of 12 on a 100×20 control
            ' gives Min(24, 20) = 20, so the short ends become full semicircles.
            Dim d As Integer = Math.Min(radius * 2, Math.Min(c.Width, c.Height))
            Using gp As New GraphicsPath()
                gp.AddArc(0, 0, d, d, 180, 90)
                ' The −1 offsets keep the right and bottom arcs inside the last pixel column and
                ' row.
                gp.AddArc(c.Width - d - 1, 0, d, d, 270, 90)
                gp.AddArc(c.Width - d - 1, c.Height - d - 1, d, d, 0, 90)
                gp.AddArc(0, c.Height - d - 1, d, d, 90, 90)
                gp.CloseFigure()
                ' Assigning Region clips both drawing and mouse hit-testing to the rounded path.
                c.Region = New Region(gp)
            End Using
        Catch
            ' 둥근 모서리는 꾸밈일 뿐 — 실패해도 프로그램은 그대로 간다
        End Try
    End Sub


    ' ── 실행 화면을 메인(홈화면)과 같은 모니터·같은 중앙으로 ──
    ' 메인 창과 같은 모니터를 따라가게 해, 창이 모니터 경계에 걸치거나
    ' 다른 모니터에 떠 보이지 않게 한다.
    Private Sub OutputHubForm_Shown_홈화면(sender As Object, e As EventArgs) Handles Me.Shown
        Try
            ' 기준 형제 폼(StartForm/HomeForm)의 창 핸들을 찾고,
            ' 못 찾으면 같은 이름의 다른 프로세스 주 창을 쓴다
            Dim ptr As IntPtr = IntPtr.Zero
            ' Forms already open in this process are preferred, and the first whose type name is
            ' StartForm or HomeForm wins.
            For Each f As Form In Application.OpenForms
                Dim tn As String = f.GetType().Name
                If f IsNot Me AndAlso (tn = "StartForm" OrElse tn = "HomeForm") Then
                    ptr = f.Handle : Exit For
                End If
            Next
            If ptr = IntPtr.Zero Then
                ' The fallback is another process of the fixed name that is not this one and has a
                ' main window handle.
                For Each p As Process In Process.GetProcessesByName("EasyEdu2026")
                    If p.Id <> Process.GetCurrentProcess().Id AndAlso p.MainWindowHandle <> IntPtr.Zero Then
                        ptr = p.MainWindowHandle : Exit For
                    End If
                Next
            End If
            ' With no reference window found, the form keeps the position it already has.
            If ptr = IntPtr.Zero Then Return

            ' Monitors are compared by DeviceName, so the form is only moved when it sits on a
            ' different screen from the reference window.
            Dim sc = Screen.FromHandle(ptr)
            ' 이미 같은 모니터에 있으면 건드리지 않는다
            If Screen.FromControl(Me).DeviceName = sc.DeviceName Then Return

            Dim wa = sc.WorkingArea
            ' 기준 창이 최대화 상태여도 실행 화면은 보통 창으로 두어
            ' 그 모니터의 작업 영역 가운데에 놓는다
            WindowState = FormWindowState.Normal
            StartPosition = FormStartPosition.Manual
            ' The form is centred in the working area, and Math.Max pins it to the top-left when
            ' it is larger. For example, a 1920×1040 area at X=1920 with a 1000×700 form gives
            ' (2380, 170).
            Location = New Point(wa.X + Math.Max(0, (wa.Width - Width) \ 2),
                                 wa.Y + Math.Max(0, (wa.Height - Height) \ 2))
        Catch
        End Try
    End Sub

    Private Sub OutputHubForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        isLoading = True           ' 학년/반 등을 정하는 동안 불리는 이벤트는 전부 빈 통과
        _전담교사캐시 = Nothing   ' 실행마다 신분을 새로 판단 — 흉내 중이면 흉내낸 신분 기준
        _페이지 = 페이지복원()   ' 닫았던 페이지(공식/학부모) 그대로 연다
        ' 환경 변수로 페이지(공식/학부모)를 정해 넘어온 경우 : 그 페이지로 연다
        Dim _환경페이지 As String = If(Environment.GetEnvironmentVariable("EASYEDU_OUTPAGE"), "")
        ' The environment value overrides the restored page only when it is exactly one of the two
        ' page names; any other value is ignored.
        If _환경페이지 = "공식" OrElse _환경페이지 = "학부모" Then _페이지 = _환경페이지
        목록다시채우기()   ' 현재 페이지·신분에 맞는 목록을 채운다

        ' ── 학년: 1~6학년 ──
        Dim g As Integer
        For g = 1 To 6
            ' Items are added in order 1 to 6, so a grade's index is grade − 1, which the seeding
            ' below relies on.
            cboGrade.Properties.Items.Add(g & "학년")
        Next
        ' ── 반: 1~12반 ──
        Dim b As Integer
        For b = 1 To 12
            cboBan.Properties.Items.Add(b & "반")
        Next
        cboHakki.Properties.Items.AddRange(New Object() {"1학기", "2학기", "연간"})

        ' 설정의 현재 학년/반으로 시작하고, 학기는 '연간',
        ' 목록은 첫 고를 수 있는 줄을 고른다.
        Dim seedG As Integer = If(AppSettings.gHaknyun >= 1 AndAlso AppSettings.gHaknyun <= 6, AppSettings.gHaknyun, 1)
        Dim seedB As Integer = If(AppSettings.gBan >= 1 AndAlso AppSettings.gBan <= 12, AppSettings.gBan, 1)
        cboGrade.SelectedIndex = seedG - 1
        cboBan.SelectedIndex = seedB - 1
        ' Selection here matches by string equality with the "연간" item added above.
        cboHakki.SelectedItem = "연간"

        ' Math.Max turns the -1 returned when there is no selectable row into index 0.
        lstDoc.SelectedIndex = Math.Max(0, 고를수있는줄(0, 1))   ' 첫 고를 수 있는 줄
        옵션복원()   ' 이 앱을 닫았던 상태 그대로
        용지칠하기()
        ' Both checkboxes get fixed labels and are disabled here, before isLoading is cleared.
        chk준비물.Enabled = False : chk준비물.Text = "준비물"
        chk증배.Enabled = False : chk증배.Text = "시수증배(감축)"
        ' isLoading is cleared before 조건갱신 runs so that it works from the fully seeded combos and
        ' restored options.
        isLoading = False
        조건갱신()
        pnlPreview.Invalidate()
        If Environment.GetEnvironmentVariable("EASYEDU_OUTROLE") <> "" Then 목록로그()   ' 점검용 : 흉내 신분이 있을 때만 outrole.log
        ' 목록 줄 높이와 여백을 다 더해, 창 높이가 모자라면
        ' 그만큼 늘린다 (최대 900).
        Try
            ' The height estimate adds 30 per header and 52 per document row, plus a gap of 8 and
            ' the tab strip, caption, left-panel padding, header and footer panels.
            Dim 묶음합 As Integer = 0
            For Each it In lstDoc.Items
                Dim d = TryCast(it, 문서)
                묶음합 += If(d IsNot Nothing AndAlso d.묶음머리, 30, 52)
            Next
            Dim 창본문 As Integer = 묶음합 + 8 + pnlPageTabs.Height + lblDocCap.Height + pnlLeft.Padding.Top + pnlLeft.Padding.Bottom
            Dim 너비기준 As Integer = pnlHeader.Height + 창본문 + pnlFooter.Height
            ' The window only ever grows, and never past 900; a list that already fits leaves the
            ' size unchanged.
            If 너비기준 > ClientSize.Height Then ClientSize = New Size(ClientSize.Width, Math.Min(너비기준, 900))
        Catch
        End Try
    End Sub

    ' 점검 로그 : 창을 열었을 때 메뉴(목록) 구성과 신분을 outrole.log에 남긴다
    Private Sub 목록로그()
        Try
            Dim s As New System.Text.StringBuilder()
            ' The log is only written when EASYEDU_OUTROLE is non-empty, so the role line always
            ' shows the value being simulated.
            Dim role As String = If(Environment.GetEnvironmentVariable("EASYEDU_OUTROLE"), "")
            s.AppendLine("── 019 목록 구성 ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss"))
            s.AppendLine("신분: 흉내=" & If(role = "", "(없음)", role) & " · 실제 gTeacherType=" & AppSettings.gTeacherType & " · 페이지=" & _페이지)
            Dim 묶음수 As Integer = 0, 문서수 As Integer = 0
            For i As Integer = 0 To lstDoc.Items.Count - 1
                Dim d = TryCast(lstDoc.Items(i), 문서)
                If d Is Nothing Then Continue For
                If d.묶음머리 Then
                    묶음수 += 1
                    s.AppendLine("[" & i & "] ■ " & d.Name)
                Else
                    문서수 += 1
                    ' Document lines show the code, plus the fixed subject and the teacher-needed
                    ' flag only when those are set, so the log can be checked against the role's
                    ' expected menu.
                    s.AppendLine("[" & i & "]    " & d.Name & "  (code=" & d.Code & If(d.과목고정 <> "", " 과목고정=" & d.과목고정, "") & If(d.교사필요, " 교사필요", "") & ")")
                End If
            Next
            s.AppendLine("묶음 " & 묶음수 & "개 · 문서 " & 문서수 & "개 · 첫 고른 줄=" & lstDoc.SelectedIndex)
            ' The log file in the startup folder is overwritten on each open and written as UTF-8
            ' with a byte-order mark.
            File.WriteAllText(Path.Combine(Application.StartupPath, "outrole.log"), s.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
    End Sub

    ' ── 묶음 머리줄 ────
    Private Shared Function 머리(이름 As String) As 문서
        ' Header rows carry an empty Code, and only their name and the 묶음머리 flag matter for
        ' drawing and selection.
        Return New 문서 With {.Code = "", .Name = 이름, .묶음머리 = True}
    End Function

    ' ── 목록 채우기 (신분에 따라 다르다) ───────────────────────────
    Private Sub 목록만들기()
        ' The 공식 page is built entirely elsewhere; the early return keeps the entries below from
        ' being appended after it.
        If _페이지 = "공식" Then
            공식목록채우기(목록, 전담신분인가())
            갈래고른것복원()   ' 공식 목록을 채운 뒤 마지막에 고른 갈래 복원
            Return
        End If
        ' 재료 목록 채우기
        Dim 양식1 = New Tuple(Of String, String)() {
            Tuple.Create("f1", "진도표"),
            Tuple.Create("tp", "평가계획 포함"),
            Tuple.Create("th", "성취기준 포함")}

        ' ── 신분 : 흉내(EASYEDU_OUTROLE)가 있으면 그것, 없으면 설정 ──
        Dim role As String = If(Environment.GetEnvironmentVariable("EASYEDU_OUTROLE"), "")
        ' An empty variable defers to settings, while any other non-empty value that is not "전담"
        ' counts as not 전담.
        Dim 전담 As Boolean = If(role <> "", role = "전담", AppSettings.Is전담())

        목록.Add(머리("주요학사일정"))
        목록.Add(New 문서 With {.Code = "haksa", .학년필요 = False, .반필요 = False, .학기필요 = False,
                                .Name = "학사일정 안내", .과목필요 = False,
                                .아이콘 = "📅", .한줄 = "학부모 안내 — 디자인 5종",
                                .양식목록 = Nothing,
                                .옵션갈래 = "학사",
                                .안내 = "가정으로 보내는 학사일정 안내입니다."})

        목록.Add(머리("행사"))
        목록.Add(New 문서 With {.Code = "hakgyohangsa", .학년필요 = False, .반필요 = False, .학기필요 = False,
                                .Name = "학교행사", .과목필요 = False,
                                .아이콘 = "🏫", .한줄 = "학교 전체 행사 목록",
                                .양식목록 = Nothing,
                                .옵션갈래 = "행사",
                                .안내 = "가정으로 보내는 학교 전체 행사 안내입니다."})
        목록.Add(New 문서 With {.Code = "hangsa", .반필요 = False,
                                .Name = "학년행사", .과목필요 = False,
                                .아이콘 = "🎈", .한줄 = "그 학년 행사 목록",
                                .양식목록 = Nothing,
                                .옵션갈래 = "행사",
                                .안내 = "가정으로 보내는 우리 학년 행사 안내입니다."})

        목록.Add(머리("기본시간표"))
        ' The role chooses between the 전담 teacher's weekly timetable, which needs a teacher, and
        ' the class timetable.
        If 전담 Then
            목록.Add(New 문서 With {.Code = "jeondambasic", .Name = "전담 기본시간표", .아이콘 = "🧑‍🏫", .한줄 = "전담 선생님의 주간 기본시간표",
                                    .과목필요 = False, .교사필요 = True,
                                    .양식목록 = Nothing,
                                    .옵션갈래 = "시간표", .안내 = "전담 선생님의 주간 기본시간표입니다."})
        Else
            목록.Add(New 문서 With {.Code = "basic", .Name = "기본시간표 (주간)", .과목필요 = False,
                                    .아이콘 = "📋", .한줄 = "요일 × 교시 주간 시간표",
                                    .양식목록 = Nothing, .옵션갈래 = "시간표",
                                    .안내 = "그 학급의 주간 기본시간표입니다."})
        End If

        ' ── 연간시간표 — 전담이면 선생님별(jeondamyear), 아니면 주별(yeargrid) ──
        목록.Add(머리("연간시간표"))
        ' The same flag chooses between the per-teacher yearly view and the week-by-day-by-period
        ' grid.
        If 전담 Then
            목록.Add(New 문서 With {.Code = "jeondamyear", .Name = "전담 연간시간표 (선생님별)", .아이콘 = "🧑‍🏫", .한줄 = "전담 선생님의 한 해 수업",
                                    .과목필요 = False, .교사필요 = True,
                                    .양식목록 = Nothing, .옵션갈래 = "연간",
                                    .안내 = "전담 선생님이 한 해 동안 어느 반에 어떤 수업을 하는지 주별로 봅니다."})
        Else
            목록.Add(New 문서 With {.Code = "yeargrid", .Name = "연간시간표 (주별)", .과목필요 = False,
                                    .아이콘 = "🗓️", .한줄 = "주×요일×교시 한눈에",
                                    .양식목록 = Nothing,
                                    .옵션갈래 = "연간", .안내 = "주마다 요일·교시에 무엇이 들어 있는지 한눈에 보는 표입니다."})
        End If

        ' ── 주간학습안내 — 가정으로 보내는 이번 주 배움 안내 ────────────
        목록.Add(머리("주간학습안내"))
        목록.Add(New 문서 With {.Code = "weeklyplan", .Name = "주간학습안내 (이번 주)", .과목필요 = False, .학기필요 = False,
                                .아이콘 = "🗒️", .한줄 = "가정으로 보내는 이번 주 배움 안내 — 판형 5종",
                                .양식목록 = New Tuple(Of String, String)() {
                                    Tuple.Create("1", "표준 세로형"),
                                    Tuple.Create("2", "확장형 (단원명·차시)"),
                                    Tuple.Create("3", "학부모 안내 중심"),
                                    Tuple.Create("4", "주간 달력형"),
                                    Tuple.Create("5", "알림장형")},
                                .양식별옵션 = New Dictionary(Of String, String)() From {{"1", "지면"}, {"2", "지면"}, {"3", "지면"}, {"4", "지면"}, {"5", "지면"}},   ' 모든 판형 옵션 = 지면
                                .옵션갈래 = "지면",
                                .안내 = "이번 주 주간학습안내입니다."})

        목록.Add(머리("진도표"))
        목록.Add(New 문서 With {.Code = "jindo", .Name = "진도표 (과목별)", .과목필요 = True,
                                .아이콘 = "📘", .한줄 = "한 과목의 연간 지도 계획",
                                .양식목록 = 양식1,
                                .안내 = "고른 과목의 진도표를 화면으로 먼저 보고 한글·워드로 내보냅니다."})
        목록.Add(New 문서 With {.Code = "jindoall", .Name = "전과목 연간", .과목필요 = False,
                                .아이콘 = "📚", .한줄 = "과목을 열로 늘어놓은 한 장",
                                .양식목록 = 양식1,
                                .안내 = "그 학년 과목을 열로 늘어놓은 한 장입니다."})
        ' ── 진도표 갈래 : 월별/주별 ──
        ' 월별 = 달력 모양, 주별 = 주마다 한 장(가로 요일 × 세로 교시)
        목록.Add(New 문서 With {.Code = "jindomonth", .Name = "월별", .과목필요 = False,
                                .아이콘 = "📆", .한줄 = "달력 모양 — 날짜마다 그날 수업",
                                .양식목록 = Nothing, .옵션갈래 = "월별",
                                .안내 = "달마다 한 장, 달력 모양으로 그날 수업을 교시 순으로 적습니다."})
        목록.Add(New 문서 With {.Code = "jindoweek", .Name = "주별", .과목필요 = False,
                                .아이콘 = "🗒️", .한줄 = "주마다 한 장 — 요일 × 교시",
                                .양식목록 = Nothing, .옵션갈래 = "주별",
                                .안내 = "주마다 한 장, 가로 요일 × 세로 교시로 그 주 수업을 봅니다."})
        목록.Add(New 문서 With {.Code = "jindohak", .Name = "학교자율", .과목필요 = False, .과목고정 = "학",
                                .아이콘 = "🧭", .한줄 = "학교자율시간 진도표",
                                .양식목록 = 양식1,
                                .안내 = "학교자율시간의 진도표입니다."})

        목록.Add(머리("관련영역 · 범교과"))
        목록.Add(New 문서 With {.Code = "kansisu", .Name = "관련영역 시수 현황", .과목필요 = False,
                                .아이콘 = "📊", .한줄 = "영역별 계획·이수·남은 시수",
                                .양식목록 = Nothing, .옵션갈래 = "없음",
                                .안내 = "그 학년의 관련영역별 계획·1학기·2학기·합계와 남은 시수입니다."})
        목록.Add(New 문서 With {.Code = "kancurri", .Name = "관련영역 교육과정", .과목필요 = False,
                                .아이콘 = "🧩", .한줄 = "영역별 지도 내용 — 관련영역편집 그대로",
                                .양식목록 = Nothing, .옵션갈래 = "관련",
                                .안내 = "관련영역편집 화면에 있는 내용 그대로입니다."})

        목록.Add(New 문서 With {.Code = "curri", .Name = "교육과정 편성표 (자세히)", .과목필요 = True,
                                .아이콘 = "🧾", .한줄 = "진도표 + 관련지도영역·비고",
                                .양식목록 = Nothing,
                                .안내 = "진도표에 관련지도영역 1~3과 비고를 더한 표입니다."})
    End Sub

    ' ── 전담 신분인가 : 흉내(EASYEDU_OUTROLE)가 있으면 그 신분,
    '   없으면 이 컴퓨터의 신분.
    Private Shared Function 전담신분인가() As Boolean
        ' This applies the same rule as the inline check in 목록만들기, so both pages agree on the
        ' role.
        Dim role As String = If(Environment.GetEnvironmentVariable("EASYEDU_OUTROLE"), "")
        If role <> "" Then Return (role = "전담")
        Return AppSettings.Is전담()
    End Function

End Class
End Namespace
