' Manages the sheet's footer area below the weekly timetable: it shows and hides footer row
' blocks, keeps their state and the window geometry in the current user's registry, builds
' two-line footer texts from weekly appendix records, and fills event and extracurricular entries
' into empty lesson rows. Footer rows start after two header rows and five days of periods, so
' every method recomputes that start from periodsPerDay. Row height is the visibility flag
' throughout: a height above 1 counts as shown, 0 as hidden. Menu button colours mirror that
' state, and the registry values are read back by the load methods here.
Imports System.IO
Imports DevExpress.XtraEditors
Imports System.Windows.Forms
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
Partial Public Class WeeklyHorizForm
    Inherits EduXtraForm

    ' 행사(event) 칸 색상

    ' 푸터 행 토글용 원래 행 높이

    ' ── 토글 버튼 클릭: 해당 푸터 행 숨김/표시 ──────────────────────────────────
    Private Sub ToggleFooterRow(s As FarPoint.Win.Spread.SheetView, footerIndex As Integer, name As String)
        Try
            ' The footer begins after two header rows and five days of periods; with 6 periods per
            ' day this is row 32.
            Dim footStart = 2 + periodsPerDay * 5
            Dim r = footStart + footerIndex
            If r >= s.RowCount Then Return
            ' A row taller than 1 is treated as visible. Reopening restores the height kept in
            ' footerOrigHeights for this footer index rather than a fixed value.
            If s.Rows(r).Height > 1 Then
                s.Rows(r).Height = 0
                footerLabel.Text = String.Format("  {0} 숨김", name)
            Else
                s.Rows(r).Height = footerOrigHeights(footerIndex)
                footerLabel.Text = String.Format("  {0} 표시", name)
            End If
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 행 토글 오류: " & ex.Message
        End Try
    End Sub

    ' ── 푸터 표시 상태 저장/복원 ────────────────────────────────────────────────
    Private Sub SaveFooterVisible(name As String, visible As Boolean)
        Try
            ' Visibility is stored per footer name as "1" or "0" and read back by
            ' LoadFooterVisible.
            Microsoft.Win32.Registry.SetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterShow_" & name, If(visible, "1", "0"))
        Catch
        End Try
    End Sub

    Private Function LoadFooterVisible(name As String) As Boolean
        Try
            Dim v = TryCast(Microsoft.Win32.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterShow_" & name, Nothing), String)
            ' Any stored value other than "0" means shown, so only an explicit "0" hides the row.
            If Not String.IsNullOrEmpty(v) Then Return v <> "0"
        Catch
        End Try
        ' 저장값이 없으면 기본 표시 항목만 보임
        Select Case name
            ' With nothing stored, only these four footers are shown by default and every other
            ' name starts hidden.
            Case "지혜의 글", "기념일", "가정통신", "시수누계"
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Each slot occupies two rows, so slot i starts at offset i*2. Its first row opens at 53 and
    ''' its second at 48.
    ''' </summary>
    Private Sub ApplyFooterVisibility(s As FarPoint.Win.Spread.SheetView)
        Try
            Dim slots = ActiveSlots()
            For i As Integer = 0 To slots.Length - 1
                Dim slotLabel = FooterLabelOf(slots(i))
                SetFooterBlock(s, i * 2, 2, LoadFooterVisible(slotLabel), 53, slotLabel, 48)
            Next
            SetFooterBlock(s, FOOT_ANNIV, 2, LoadFooterVisible("기념일"), 22, "기념일")
            ' The home-notice block is only forced closed here. When it should be shown, its 13
            ' row heights are left as they are.
            If Not LoadFooterVisible("가정통신") Then SetFooterBlock(s, FOOT_GAJEONG, 13, False, 28, "가정통신")
            SetFooterBlock(s, FOOT_SISU, 5, LoadFooterVisible("시수누계"), 22, "시수계")
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' rowCount rows starting at footStart+offset get openHeight on the first row and openHeight2
    ''' on later rows when it is positive, or 0 when hidden. Rows past the sheet end are skipped.
    ''' </summary>
    Private Sub SetFooterBlock(s As FarPoint.Win.Spread.SheetView, offset As Integer, rowCount As Integer,
                               show As Boolean, openHeight As Integer, btnName As String,
                               Optional openHeight2 As Integer = 0)
        Try
            Dim footStart = 2 + periodsPerDay * 5
            For i As Integer = 0 To rowCount - 1
                Dim r = footStart + offset + i
                If r >= s.RowCount Then Exit For
                Dim h = If(i > 0 AndAlso openHeight2 > 0, openHeight2, openHeight)
                s.Rows(r).Height = If(show, h, 0)
            Next
            ' Button tags carry no spaces, so a label such as "지혜의 글" finds the button tagged
            ' "지혜의글".
            Dim btn = FindMenuButton(btnName.Replace(" ", ""))
            If btn IsNot Nothing Then
                ' White with normal text marks a shown block, and grey-blue with muted text marks
                ' a hidden one. ToggleGajeongBlock uses the same colour pair.
                btn.BackColor = If(show, Color.White, Color.FromArgb(225, 230, 238))
                btn.ForeColor = If(show, SystemColors.ControlText, Color.FromArgb(120, 130, 145))
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only direct children of menuPanel are searched, comparing the Tag's string form exactly. The
    ''' result is Nothing when no button matches or on error.
    ''' </summary>
    Private Function FindMenuButton(tag As String) As Button
        Try
            For Each c As Control In menuPanel.Controls
                Dim btn = TryCast(c, Button)
                If btn IsNot Nothing AndAlso btn.Tag IsNot Nothing AndAlso btn.Tag.ToString() = tag Then Return btn
            Next
        Catch
        End Try
        Return Nothing
    End Function

    Private Sub WeeklyHorizForm_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' The handler is detached first so later mode-change broadcasts no longer reach this
        ' closing form.
        RemoveHandler Modules.Weekly.WeeklyMode.모드변경됨, AddressOf OnWeeklyModeChanged
        SaveFormBounds()

        ' 양식 파일 저장
        Try
            Dim SaveDir = Path.Combine(AppSettings.GetBasePath(), "닷넷양식")
            If Not Directory.Exists(SaveDir) Then Directory.CreateDirectory(SaveDir)
            ' The whole spreadsheet is saved into a folder under the application base path, which
            ' is created on first use. Any failure is ignored so closing is never blocked.
            fpSpread1.Save(Path.Combine(SaveDir, "주간학습.ss9"), False)
        Catch
        End Try
    End Sub

    Private Sub SaveFormBounds()
        Try
            Microsoft.Win32.Registry.SetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "창상태", If(WindowState = FormWindowState.Maximized, "Max", "Normal"))
            Microsoft.Win32.Registry.SetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "마지막주차", currentWeek)
            ' When the form is maximized or minimized, RestoreBounds supplies the normal-size
            ' geometry, so the next launch reopens at a usable size.
            Dim rect As Rectangle = If(WindowState = FormWindowState.Normal, Bounds, RestoreBounds)
            ' Rectangles of 200×150 or smaller are not stored, which keeps a tiny or collapsed
            ' geometry from being restored.
            If rect.Width > 200 AndAlso rect.Height > 150 Then
                Microsoft.Win32.Registry.SetValue(
                    "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                    "Left", rect.Left)
                Microsoft.Win32.Registry.SetValue(
                    "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                    "Top", rect.Top)
                Microsoft.Win32.Registry.SetValue(
                    "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                    "Width", rect.Width)
                Microsoft.Win32.Registry.SetValue(
                    "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                    "Height", rect.Height)
            End If
        Catch
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  오프셋 영속화 (순환 진행 지점)
    '  카테고리별 오프셋을 레지스트리에 저장.
    ' ═══════════════════════════════════════════════════════════════════════

    Private Function GetFooterOffset(cat As String) As Integer
        Dim v As Integer
        ' Categories with no stored offset rotate from offset 0.
        If footerOffsets.TryGetValue(cat, v) Then Return v
        Return 0
    End Function

    Private Sub LoadFooterOffsets()
        ' The dictionary is cleared first, so the registry string fully replaces earlier offsets.
        footerOffsets.Clear()
        Try
            Dim s = TryCast(Microsoft.Win32.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterOffsets", ""), String)
            If String.IsNullOrEmpty(s) Then Exit Sub
            ' The format is "category:number" pairs separated by commas, for example "명언:3,한자:-1".
            ' Pairs without exactly one colon or with a non-integer number are skipped, and a
            ' repeated key keeps its last value.
            For Each part In s.Split(","c)
                Dim kv = part.Split(":"c)
                If kv.Length = 2 Then
                    Dim n As Integer
                    If Integer.TryParse(kv(1), n) Then footerOffsets(kv(0)) = n
                End If
            Next
        Catch
        End Try
    End Sub

    Private Sub SaveFooterOffsets()
        Try
            Dim parts As New List(Of String)
            For Each kv In footerOffsets
                ' Zero offsets are dropped because GetFooterOffset already returns 0 for a missing
                ' key.
                If kv.Value <> 0 Then parts.Add(kv.Key & ":" & CStr(kv.Value))
            Next
            Microsoft.Win32.Registry.SetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterOffsets", String.Join(",", parts))
        Catch
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  하단 슬롯 구성 관리 (최대 10)
    '  레지스트리 "FooterSlots" = "지혜의글,명언,한자,..." (기본값 = FooterCategory.분류10)
    ' ═══════════════════════════════════════════════════════════════════════
    Private Function LoadFooterSlots() As String()
        Try
            Dim s = TryCast(Microsoft.Win32.Registry.GetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterSlots", ""), String)
            If Not String.IsNullOrEmpty(s) Then
                Dim arr = s.Split(","c)
                ' Between 1 and 10 names are accepted as stored, and longer lists are cut to their
                ' first 10. An empty value or a read failure falls back to a fresh copy of the
                ' default FooterCategory.분류10 list.
                If arr.Length >= 1 AndAlso arr.Length <= 10 Then Return arr
                If arr.Length > 10 Then Return arr.Take(10).ToArray()
            End If
        Catch
        End Try
        Return FooterCategory.분류10.ToArray()
    End Function

    ''' <summary>
    ''' Slots are joined with commas, matching the split in LoadFooterSlots.
    ''' </summary>
    Private Sub SaveFooterSlots(slots As String())
        Try
            Microsoft.Win32.Registry.SetValue(
                "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether\WeeklyHoriz",
                "FooterSlots", String.Join(",", slots))
        Catch
        End Try
    End Sub


    ' ═══════════════════════════════════════════════════════════════════════
    '  표시 라벨: 슬롯 이름 → 화면 표시 이름
    '  (예: 슬롯이 '지혜의글'이면 화면엔 '지혜의 글'로 보임)
    ' ═══════════════════════════════════════════════════════════════════════

    Private Function FooterLabelOf(cat As String) As String
        ' The slot name is first normalized through FooterCategory.새이름, then mapped to its spaced
        ' display text. Names not listed return the original argument, not the normalized one.
        Dim nm = FooterCategory.새이름(cat)
        Select Case nm
            Case "지혜의글" : Return "지혜의 글"
            Case "명언" : Return "명 언"
            Case "한자" : Return "한 자"
            Case "속담" : Return "속 담"
            Case "안전인성" : Return "안전·인성"
            Case "수수께끼" : Return "수수께끼"
            Case "세계인사말" : Return "세계 인사말"
            Case "오늘의미션" : Return "오늘의 미션"
            Case "사자성어퀴즈" : Return "사자성어 퀴즈"
            Case "상식" : Return "상식"
            Case "순우리말" : Return "순우리말"
            Case "바른말고운말" : Return "바른말 고운말"
        End Select
        Return cat
    End Function

    ' ═══════════════════════════════════════════════════════════════════════
    '  주간부록(카테고리)우선순환 — 쌍행 변형 (내용줄 1 + 출처줄 1)
    ' ═══════════════════════════════════════════════════════════════════════
    ''' <summary>카테고리+주차 → (내용, 출처) — 2줄 행용</summary>
    Private Function FormatFooterContent2(cat As String, week As Integer) As Tuple(Of String, String)
        Try
            ' The week is shifted by the category's stored offset, so the rotation point can be
            ' moved per category without changing the week number.
            Dim gw = week + GetFooterOffset(cat)
            ' 슬롯 이름이 아니라 실제 레코드 카테고리로 조회
            Dim row = EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리(cat), gw)
            If row Is Nothing Then Return Tuple.Create("", "")
            Dim 내용 = Convert.ToString(row("내용"))
            Dim 출처 = Convert.ToString(row("출처"))
            ' 실제 레코드의 카테고리로 포맷 분기
            Dim 실제 As String = cat
            ' When the record has no 카테고리 column, the branch falls back to the slot name.
            Try
                실제 = Convert.ToString(row("카테고리"))
            Catch
            End Try
            Select Case 실제
                Case "명언"
                    ' 명언은 출처 있으면 "- 출처", 없으면 빈 줄
                    Return Tuple.Create(내용, If(출처 <> "", "- " & 출처, ""))
                Case "지혜의글"
                    ' DB에 '문장|풀이'(세로막대 구분)로 저장됨. 표시는 1행(문장)/2행(풀이)로 분리
                    Dim s1 = 내용, s2 = ""
                    Dim p = 내용.IndexOf("|"c)
                    If p >= 0 Then
                        s1 = 내용.Substring(0, p)
                        s2 = 내용.Substring(p + 1)
                    End If
                    Dim attrib = s2 & If(출처 <> "", "  (" & 출처 & ")", "")
                    Return Tuple.Create(s1, attrib)
                Case "수수께끼", "사자성어퀴즈"
                    ' 수수께끼/사자성어퀴즈: 이번 묶음을 1행, 다음 묶음(+1)을 2행에 한 줄씩
                    Dim q = RiddleLine(row)
                    Dim nextRow = EasyEduDb.Get주간부록순환묶음(
                        FooterCategory.속한카테고리(cat), gw + 1)
                    Dim ans = RiddleLine(nextRow)
                    Return Tuple.Create(q, ans)
                Case Else
                    Return Tuple.Create(내용, 출처)
            End Select
        Catch
            ' Any lookup or conversion error leaves both footer lines blank instead of failing the
            ' sheet build.
            Return Tuple.Create("", "")
        End Try
    End Function

    ' 수수께끼(묶음) 한 행에서 "내용 (출처)" 한 줄로 조립
    Private Function RiddleLine(r As DataRow) As String
        ' Content "X" with source "Y" becomes "X (Y)". An empty source adds nothing, and a missing
        ' row gives an empty string.
        If r Is Nothing Then Return ""
        Dim 내용 = Convert.ToString(r("내용"))
        Dim 출처 = Convert.ToString(r("출처"))
        Return 내용 & If(출처 <> "", " (" & 출처 & ")", "")
    End Function


    ' ═══════════════════════════════════════════════════════════════════════
    '  하단 가정통신 여닫기
    ' ═══════════════════════════════════════════════════════════════════════
    Private Sub ToggleGajeongBlock(s As FarPoint.Win.Spread.SheetView, btn As Button)
        Try
            Dim footStart = 2 + periodsPerDay * 5
            Dim gajeongRow = footStart + FOOT_GAJEONG
            If gajeongRow >= s.RowCount Then Return
            ' The block's open state is judged only by its first row. Opening or closing always
            ' acts on 13 rows.
            Dim wasOpen As Boolean = s.Rows(gajeongRow).Height > 1
            If wasOpen Then
                For i As Integer = 0 To 12
                    s.Rows(gajeongRow + i).Height = 0
                Next
            Else
                Dim lines As New List(Of String)
                For i As Integer = 0 To 12
                    ' The column 3 text of the 13 rows is joined with CRLF and its trailing blank
                    ' lines are trimmed before it is passed to AdjustGajeongRows, which decides
                    ' the opened heights.
                    lines.Add(SafeCellText(s, gajeongRow + i, 3))
                Next
                AdjustGajeongRows(s, footStart, String.Join(vbCrLf, lines).TrimEnd())
                ScrollToFooterRow(s, gajeongRow)
            End If
            ' The new state is stored as the opposite of the state before the click.
            SaveFooterVisible("가정통신", Not wasOpen)
            If btn IsNot Nothing Then
                btn.BackColor = If(wasOpen, Color.FromArgb(225, 230, 238), Color.White)
                btn.ForeColor = If(wasOpen, Color.FromArgb(120, 130, 145), SystemColors.ControlText)
            End If
            footerLabel.Text = If(wasOpen, "  가정통신 숨김", "  가정통신 표시")
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 가정통신 여닫기 오류: " & ex.Message
        End Try
    End Sub

    ' 대상 행(숨긴 행이면 그 위의 보이는 행)을 화면 맨 위로 스크롤
    Private Sub ScrollToFooterRow(s As FarPoint.Win.Spread.SheetView, targetRow As Integer)
        Try
            ' The target is clamped to the last row, then the walk moves up past hidden rows
            ' (height ≤ 1) and stops at row 0.
            Dim r = Math.Min(targetRow, s.RowCount - 1)
            Do While r > 0 AndAlso s.Rows(r).Height <= 1
                r -= 1
            Loop
            If r < 0 Then Return
            fpSpread1.SetViewportTopRow(0, 0, r)
        Catch
        End Try
    End Sub

    ' ═══════════════════════════════════════════════════════════════════════
    '  행사 데이터 자동 채움
    '  내용 칸이 빈 교시를 우선순위대로 탐색:
    '  1순위: Tag="event"인 교시 중 과목(4열)이 행사 과목과 같은 칸
    '         (과목 없으면 모든 event 칸), 또는 과목만 일치하는 첫 칸
    '  2순위: 첫 번째 빈칸
    ' ═══════════════════════════════════════════════════════════════════════
    Private Sub ApplyHangsaToWeek(Optional silent As Boolean = False)
        Try
            ' Events come back as (day index, event name, subject name) tuples. The date of each
            ' cell is resolved through ComputeCellDate.
            Dim hangsaList = Modules.Weekly.WeeklyHangsaHelper.GetHangsaForWeekEx(thak, tyear, AddressOf ComputeCellDate)
            If hangsaList.Count = 0 Then
                If Not silent Then footerLabel.Text = "  행사 데이터 없음"
                Return
            End If
            Dim s = fpSpread1.ActiveSheet
            Dim filled As Integer = 0
            For Each ev In hangsaList
                Dim dayIdx = ev.Item1
                ' Days listed in _행사일요일 are skipped entirely.
                If _행사일요일.Contains(dayIdx) Then Continue For
                Dim 행사명 = ev.Item2
                Dim code = SubjectCatalog.NameToCode(ev.Item3)
                Dim targets As New List(Of Integer)
                For p As Integer = 1 To periodsPerDay
                    ' Lesson rows are laid out day by day; for day 2, 6 periods per day and period
                    ' 3, the row is 2+12+2 = 16.
                    Dim r = 2 + dayIdx * periodsPerDay + (p - 1)
                    ' Only periods whose content cell (column 7) is empty are candidates.
                    If SafeCellText(s, r, 7) <> "" Then Continue For
                    Dim lesson As Modules.Weekly.PeriodLesson = If(currentData Is Nothing, Nothing, currentData.GetLesson(dayIdx, p))
                    Dim isEvent = lesson IsNot Nothing AndAlso String.Equals(If(lesson.Tag, ""), "event", StringComparison.OrdinalIgnoreCase)
                    Dim subj = SafeCellText(s, r, 4)
                    ' Every empty event-tagged period is collected when its subject matches the
                    ' event's subject code, or when the event has no code. A plain subject match
                    ' is taken only if no event period was found before it, and the scan then
                    ' stops.
                    If isEvent AndAlso (code = "" OrElse subj = code) Then
                        targets.Add(r)
                    ElseIf targets.Count = 0 AndAlso code <> "" AndAlso subj = code Then
                        targets.Add(r)
                        Exit For
                    End If
                Next
                ' The fallback is the first empty period of the day.
                If targets.Count = 0 Then
                    For p As Integer = 1 To periodsPerDay
                        Dim r = 2 + dayIdx * periodsPerDay + (p - 1)
                        If SafeCellText(s, r, 7) = "" Then
                            targets.Add(r)
                            Exit For
                        End If
                    Next
                End If
                For Each r In targets
                    ' Column 7 is checked again before writing, and filled counts the cells
                    ' actually written.
                    If SafeCellText(s, r, 7) = "" Then
                        If SafeCellText(s, r, 3) = "" Then s.Cells(r, 3).Value = "행사"
                        s.Cells(r, 6).Value = 행사명
                        Dim area = 행사영역표기(ev.Item3)
                        ' The area is appended in parentheses only when the event name does not
                        ' already contain it.
                        If area <> "" AndAlso 행사명.Contains(area) Then area = ""
                        s.Cells(r, 7).Value = 행사명 & If(area <> "", "(" & area & ")", "")
                        Probe(String.Format("[행사] 줄{0} 행사명={1} 적용과목={2} 붙일영역={3} → 내용={4}",
                                            r, ProbeHex(행사명), ev.Item3, ProbeHex(area), ProbeHex(SafeCellText(s, r, 7))))
                        s.Cells(r, 7).ForeColor = clrEventBlue
                        s.Cells(r, 3).ForeColor = clrEventBlue
                        s.Cells(r, 6).ForeColor = clrEventBlue
                        For Each col In {3, 5, 6, 7, 8}
                            s.Cells(r, col).BackColor = clrEventBg
                        Next
                        filled += 1
                    End If
                Next
            Next
            If Not silent Then footerLabel.Text = String.Format("  ✓ 행사 {0}건 자동 채움", filled)
        Catch ex As Exception
            If Not silent Then footerLabel.Text = "  ⚠ 행사 채움 오류: " & ex.Message
        End Try
    End Sub

    Private Sub Apply비교과ToWeek(s As FarPoint.Win.Spread.SheetView)
        Try
            ' 진한 초록 글자 + 연한 초록 배경
            Dim clrFore As Color = Color.FromArgb(0, 110, 40)
            Dim clrBg As Color = Color.FromArgb(237, 250, 240)
            For Each block In Modules.Weekly.WeeklyHangsaHelper.GetBigyoForWeek(thak, tban, tyear, AddressOf ComputeCellDate)
                If _행사일요일.Contains(block.Item1) Then Continue For
                ' Blocks carry (day, start period, end period, text, category name). The end is
                ' clamped to the day's period count.
                Dim sp = block.Item2, ep = Math.Min(block.Item3, periodsPerDay)
                For p As Integer = sp To ep
                    Dim r = 2 + (block.Item1 * periodsPerDay + (p - 1))
                    If r >= s.RowCount Then Continue For
                    If SafeCellText(s, r, 3) = "" AndAlso block.Item5 <> "" Then
                        s.Cells(r, 3).Value = block.Item5  ' DB구분명 → col3
                    End If
                    ' Unlike events, extracurricular text overwrites column 7 even when it already
                    ' has content. Column 3 is set only while it is empty.
                    s.Cells(r, 7).Value = block.Item4 & " (비교과)"
                    s.Cells(r, 3).ForeColor = clrFore
                    s.Cells(r, 7).ForeColor = clrFore
                    For Each col In {3, 5, 6, 7, 8}
                        s.Cells(r, col).BackColor = clrBg
                    Next
                    s.Cells(r, 7).Font = New Font("맑은 고딕", 11, FontStyle.Bold)
                    ' Rows hidden at height 0 are reopened at 40 so the block stays visible.
                    If s.Rows(r).Height = 0 Then s.Rows(r).Height = 40
                Next
            Next
        Catch ex As Exception
            Debug.WriteLine("Apply비교과ToWeek(180) 오류: " & ex.Message)
        End Try
    End Sub

    ' ── 모드 동기화: 다른 폼에서 변경됐을 때 이 폼에 반영 ─────────────────────
    Private Sub OnWeeklyModeChanged(origin As Object,
                                        연도 As String, 학기 As String,
                                        학년 As Integer, 반 As Integer)
        ' Events are ignored when they come from this form or name a different year, grade, class
        ' or term.
        If origin Is Me Then Return   ' 자신이 발화한 이벤트는 무시
        ' 이 폼이 사용 중인 반과 다르면 무시
        If 학년 <> thak OrElse 반 <> tban OrElse 연도 <> tyear Then Return
        ' 이 폼은 학기별 인스턴스 — 학기 불일치면 무시
        If 학기 <> hakki Then Return
        ' BeginInvoke needs a live window handle, so a disposed form or one without a handle
        ' returns here.
        If IsDisposed OrElse Not IsHandleCreated Then Return
        Try
            ' The work is queued on the UI thread, where the saved mode is synced first, then the
            ' mode button is updated, and finally the week is reloaded. A reload error is
            ' swallowed.
            BeginInvoke(CType(Sub()
                                  Modules.Weekly.WeeklyMode.SyncFromSaved(
                                        tyear, hakki, thak, tban)
                                  Update주안형태Button()
                                  Try
                                      LoadWeekData()
                                  Catch
                                  End Try
                              End Sub, UiCallback))
        Catch
        End Try
    End Sub

End Class

End Namespace
