Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Models
Imports DevExpress.WindowsMailClient.Win.DBModule
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Drawing.Printing
Imports FarPoint.Win.Spread.Model
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports System.IO
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports DevExpress.XtraEditors

Namespace Forms
Partial Public Class WeeklyHorizForm
    Inherits EduXtraForm

    ' 주간 DB I/O 전담

    ' 컬럼 인덱스 상수 (A열숨김)

    ' 학사일정 적용 주차범위 (C-2)

    ' ── 탐색 진단 로그 ──────────────────────────
    ' 켜려면: Windows 환경변수 LANLENIX_WEEKLYPROBE=1   → 실행폴더 weeklyprobe.log 에 기록
    ' 끄려면: 환경변수 삭제 또는 _probeOn = 0 으로 두면 됨 (성능 영향 없음)
    Private Shared Sub Probe(msg As String)
        Try
            If _probeOn = -1 Then _probeOn = If(Environment.GetEnvironmentVariable("LANLENIX_WEEKLYPROBE") = "1", 1, 0)
            If _probeOn <> 1 Then Return
            ' Any file error is swallowed so that logging never interrupts the form.
            System.IO.File.AppendAllText(System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "weeklyprobe.log"),
                                         DateTime.Now.ToString("HH:mm:ss.fff") & "  " & msg & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub
    ''' <summary>겹쳐 붙었던 "관련영역 + 단원명"(행사표기/단원명표기)을 떼어 낸 본문 한 조각.</summary>
    Private Shared Function 겹친꼬리표뗀값(content As String, related As String) As String
        ' A Nothing input gives an empty string, not Nothing.
        Dim s As String = If(content, "")
        If related <> "" Then
            Dim tail = "  (" & related & ")"
            ' The related-area tail is removed at most once, and only on an exact match that
            ' includes the two leading spaces.
            If s.EndsWith(tail, StringComparison.Ordinal) Then s = s.Substring(0, s.Length - tail.Length).TrimEnd()
        End If
        Do While s.EndsWith(")", StringComparison.Ordinal)
            Dim o = s.LastIndexOf("  (", StringComparison.Ordinal)
            ' A "  (" at index 0, or none at all, ends the loop, so the value is never cut down to
            ' nothing.
            If o <= 0 Then Exit Do
            ' Skips the two spaces and "(" and drops the closing ")". For "AB  (A)", o is 2 and
            ' the tag is "A".
            Dim tag = s.Substring(o + 3, s.Length - (o + 3) - 1)
            If tag = "" OrElse tag.Contains("(") OrElse tag.Contains(")") Then Exit Do
            ' A bracketed tag is removed only when its text already occurs earlier in the string,
            ' so an ordinary remark in brackets stays. "AB  (A)" becomes "AB".
            If Not s.Substring(0, o).Contains(tag) Then Exit Do
            s = s.Substring(0, o).TrimEnd()
        Loop
        Return s
    End Function
    Private Shared Function ProbeHex(s As String) As String
        If String.IsNullOrEmpty(s) Then Return "(빈칸)"
        Dim sb As New System.Text.StringBuilder()
        For Each ch As Char In s
            sb.Append(AscW(ch).ToString("X4")).Append(" ")
        Next
        ' Appends each character as a 4-digit hex code point, so "A" gives "A [0041]".
        Return s & " [" & sb.ToString().Trim() & "]"
    End Function
    ' ─────────────────────────────────────────────────────────

    Private Sub LoadWeekRangesFromDb()
        Try
            weekRanges = repo.LoadWeekRanges(thak, tban, hakki, tyear)
        Catch ex As Exception
            Debug.WriteLine("LoadWeekRangesFromDb (180) 오류: " & ex.Message)
            weekRanges = New List(Of WeekRange)()
        End Try

        ' maxWeek is never below 1, even when there are no ranges.
        maxWeek = If(weekRanges IsNot Nothing AndAlso weekRanges.Count > 0, weekRanges.Count, 1)

        ' C-2: 학기(시작 월 3~7월 = 1학기, 그 외 = 2학기)에 해당하는 주차범위 산정
        semStartWeek = 1
        semEndWeek = maxWeek
        Try
            If weekRanges IsNot Nothing AndAlso weekRanges.Count > 0 Then
                Dim wantSem2 As Boolean = Not hakki.Contains("2")
                Dim firstIdx As Integer = -1, lastIdx As Integer = -1
                For i As Integer = 0 To weekRanges.Count - 1
                    Dim m As Integer = 0
                    Dim mds As String = If(weekRanges(i).StartMd, "")
                    Dim dp As Integer = mds.IndexOf("."c)
                    ' StartMd is read as month, dot, day. With no dot, or a dot first, m stays 0
                    ' and the week is skipped below.
                    If dp > 0 Then Integer.TryParse(mds.Substring(0, dp).Trim(), m)
                    If m <= 0 Then Continue For
                    ' isSem2 is true for a start month of 3 to 7. wantSem2 is true when hakki has
                    ' no "2", so a hakki containing "2" keeps the weeks that start outside
                    ' March–July.
                    Dim isSem2 As Boolean = (m >= 3 AndAlso m <= 7)
                    If isSem2 = wantSem2 Then
                        ' Week numbers are 1-based, one past the list index.
                        If firstIdx < 0 Then firstIdx = i + 1
                        lastIdx = i + 1
                    End If
                Next
                ' The range runs from the first to the last matching week, so any non-matching
                ' week between them stays inside it. If nothing matched, the full 1..maxWeek range
                ' is kept.
                If firstIdx >= 1 Then semStartWeek = firstIdx : semEndWeek = lastIdx
            End If
        Catch
            ' 판정 실패 시 전체 범위(안전)
        End Try

        PopulateWeekCombo()
    End Sub

    ''' <summary>
    ''' 교육과정이 바뀌면 같은 학년의 주간수업을 다시 불러온다.
    ''' </summary>
    Private Sub On교육과정Changed외부(학년 As Integer)
        Try
            If 학년 <> thak Then Return
            ' BeginInvoke needs a live handle, so a disposed form, or one whose handle is not yet
            ' created, skips the refresh.
            If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
            Me.BeginInvoke(New VoidAction(Sub()
                                              Try
                                                  LoadWeekData()
                                                  footerLabel.Text = "  교육과정 변경이 반영되었습니다"
                                              Catch
                                              End Try
                                          End Sub))
        Catch
        End Try
    End Sub

    Private Sub On연간시간표Changed외부(학년 As Integer, 반 As Integer)
        Try
            If 학년 <> thak Then Return
            ' A 반 of 0 or less applies to every class of the grade.
            If 반 > 0 AndAlso 반 <> tban Then Return
            If Me.IsDisposed OrElse Not Me.IsHandleCreated Then Return
            Me.BeginInvoke(New VoidAction(Sub()
                                              Try
                                                  ' 주차 범위가 바뀌므로 주차 목록을 다시 불러옴
                                                  LoadWeekRangesFromDb()
                                                  LoadWeekData()
                                                  footerLabel.Text = "  연간시간표 변경이 반영되었습니다"
                                              Catch
                                              End Try
                                          End Sub))
        Catch
        End Try
    End Sub

    ''' <summary>절대주차(연간 1주차 기준) → 표시주차(해당 학기 입장에서 1주차부터). 1학기/2학기 공통으로 1주차부터 시작.</summary>
    Private Function 표시주차(ByVal absWeek As Integer) As Integer
        ' For example, semStartWeek 23 and week 25 give 3. Weeks before the semester start show as
        ' 1.
        Return Math.Max(1, absWeek - semStartWeek + 1)
    End Function

    ''' <summary>cmbWeekJump 콤보에 학기 범위(semStartWeek~semEndWeek) 표시주차(1~N:n주 날짜범위)를 채운다. (첫 항목 = 형태설정 메뉴)</summary>
    Private Sub PopulateWeekCombo()
        Try
            ' Set while the items are rebuilt so that Clear and SelectedIndex do not run
            ' OnWeekJumpChanged.
            suppressWeekCombo = True
            cmbWeekJump.Properties.Items.Clear()
            ' Item 0 is the settings entry, so a week's item index equals its display week number.
            ' That lets 표시주차 be used directly as SelectedIndex.
            cmbWeekJump.Properties.Items.Add(WEEKCOMBO_TYPE_ITEM)
            If weekRanges IsNot Nothing Then
                For i As Integer = semStartWeek - 1 To Math.Min(semEndWeek, weekRanges.Count) - 1
                    Dim wr = weekRanges(i)
                    '표시번호(1부터). 1학기/2학기 콤보가 같은 번호로 시작 — 몇 번째 주인지만 직관적으로.
                    cmbWeekJump.Properties.Items.Add($"{i + 1 - (semStartWeek - 1)}주  ({wr.StartMd} ~ {wr.EndMd})")
                Next
            End If
            Dim w As Integer = 표시주차(currentWeek)
            If w >= 1 AndAlso w < cmbWeekJump.Properties.Items.Count Then cmbWeekJump.SelectedIndex = w
        Catch
        End Try
        ' Reset after End Try so it is cleared even when filling fails.
        suppressWeekCombo = False
    End Sub

    ''' <summary>주차 표시(lblWeekInfo)를 헤더 우측 끝에 붙인다 (다른 컨트롤과 겹침 방지 + 폭 부족 시 숨김)</summary>
    Private Sub LayoutWeekInfo()
        If lblWeekInfo Is Nothing OrElse headerPanel Is Nothing Then Return
        lblWeekInfo.Left = headerPanel.ClientSize.Width - lblWeekInfo.Width - 24
        Dim leftMax As Integer = 0
        For Each ctl As Control In headerPanel.Controls
            If ctl Is lblWeekInfo Then Continue For
            ' Only controls not anchored to the right count as occupying the left side.
            If (ctl.Anchor And AnchorStyles.Right) = 0 Then leftMax = Math.Max(leftMax, ctl.Right)
        Next
        ' The label is shown only when it starts at least 12 pixels to the right of
        ' those controls.
        lblWeekInfo.Visible = (lblWeekInfo.Left >= leftMax + 12)
    End Sub

    Private Sub headerPanel_Resize(sender As Object, e As EventArgs) Handles headerPanel.Resize
        LayoutWeekInfo()
    End Sub

    ''' <summary>현재 주차(currentWeek)에 맞춰 주차 콤보의 선택을 맞춘다 (이벤트 루프 방지).</summary>
    Private Sub SyncWeekCombo()
        Try
            If cmbWeekJump.Properties.Items.Count = 0 Then Return
            suppressWeekCombo = True
            Dim w As Integer = 표시주차(currentWeek)
            If w >= 1 AndAlso w < cmbWeekJump.Properties.Items.Count Then cmbWeekJump.SelectedIndex = w
            suppressWeekCombo = False
        Catch
        End Try
    End Sub


    ''' <summary>주차 콤보 선택 → 해당 주차의 주간 자료를 연다. 임의 주차로 바로 이동.</summary>
    Private Sub OnWeekJumpChanged(sender As Object, e As EventArgs)
        If suppressWeekCombo Then Return
        Dim idx As Integer = cmbWeekJump.SelectedIndex
        If idx < 0 Then Return
        If idx = 0 Then
            ' 첫 항목: 형태 설정 — 현재 주차 유지
            SyncWeekCombo()  ' 콤보 선택이 0으로 바뀌었으면 현재 주차로 되돌림
            ShowTypeSelectDialog(False)
            Return
        End If
        ' Converts the item index back to an absolute week. For example, semStartWeek 23 and index
        ' 3 give week 25.
        Dim abs As Integer = semStartWeek + idx - 1
        If abs = currentWeek Then Return
        ' Ignores items outside the semester range.
        If abs < semStartWeek OrElse abs > semEndWeek Then Return
        currentWeek = abs

        LoadWeekData()
    End Sub

    Private Sub FindCurrentWeek()
        If weekRanges Is Nothing OrElse weekRanges.Count = 0 Then
            currentWeek = 1
        Else
            ' 사용자가 마지막으로 선택한 주차 복원 (레지스트리)
            Dim savedWeek As Integer = 0
            Try
                Dim val = Microsoft.Win32.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyHoriz",
                    "마지막주차", Nothing)
                If val IsNot Nothing Then Integer.TryParse(Convert.ToString(val), savedWeek)
            Catch : End Try

            ' The saved value is an absolute week and is checked here only against the whole list.
            ' The clamp below pulls it into the semester.
            If savedWeek >= 1 AndAlso savedWeek <= weekRanges.Count Then
                currentWeek = savedWeek
            Else
                ' Without a usable saved week, the week containing today is chosen.
                currentWeek = WeeklyPlanService.FindCurrentWeek(weekRanges, Date.Now)
            End If

            ' C-1/C-2: 저장/오늘 주차가 학기 범위를 벗어나면 학기 범위 안으로 (방어)
            If currentWeek < semStartWeek Then currentWeek = semStartWeek
            If currentWeek > semEndWeek Then currentWeek = semEndWeek
        End If
    End Sub

    ''' <summary>메뉴 버튼 생성 — 업무용 헤더줄 스타일(조용한 텍스트 단추) + 활성화된 슬롯에서 푸터 라벨 자동 파생</summary>
    Private Sub CreateMenuButtons()
        ' 앞쪽: 고정 단추(상수 라벨)
        Dim leadButtons As New List(Of String) From {
            "단원명", "학습제재", "차시", "준비물참고", "관련영역", "결재란", "가정통신", "시수계", "주안형태(첫주)"}
        For Each label In leadButtons.ToArray()
            Dim btn As New Button()
            btn.Text = label
            ' Tag drops the spaces. OnMenuButtonClick and SlotIndexOfTag match against this form.
            btn.Tag = label.Replace(" ", "")
            Style메뉴단추(btn)
            AddHandler btn.Click, AddressOf OnMenuButtonClick
            menuPanel.Controls.Add(btn)
            ' 전면 토글 단추는 설정된 상태를 반영
            If label = "관련영역" Then
                _관련영역표시 = LoadFooterVisible("관련영역내용")
                Set토글단추(btn, _관련영역표시)
            ElseIf label = "결재란" Then
                Try
                    ' Item1 is the on/off flag. If loading fails, the button stays off.
                    Set토글단추(btn, ApprovalConfigForm.LoadSetting(thak, tban, tyear).Item1)
                Catch
                End Try
            End If
        Next

        ' 주안형태 토글 단추: 기존형태 ⇄ 연간시간표와 동일 전환
        btn주안형태 = New Button()
        btn주안형태.FlatStyle = FlatStyle.Flat
        btn주안형태.FlatAppearance.BorderColor = Color.FromArgb(47, 111, 180)
        btn주안형태.FlatAppearance.BorderSize = 1
        btn주안형태.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
        btn주안형태.Margin = New Padding(8, 0, 2, 0)
        btn주안형태.Padding = New Padding(10, 2, 10, 2)
        btn주안형태.TextAlign = ContentAlignment.MiddleCenter
        btn주안형태.AutoSize = True
        btn주안형태.AutoSizeMode = AutoSizeMode.GrowAndShrink
        btn주안형태.MinimumSize = New Size(0, 28)
        btn주안형태.UseCompatibleTextRendering = False
        btn주안형태.Cursor = Cursors.Hand
        AddHandler btn주안형태.Click, AddressOf On주안형태Toggle
        menuPanel.Controls.Add(btn주안형태)
        ' Breaks the flow after this button so the footer-block buttons start on a new row.
        menuPanel.SetFlowBreak(btn주안형태, True)
        Update주안형태Button()

        ' 뒤쪽: 활성화된 슬롯에서 푸터 라벨 자동 파생
        Dim trailButtons As List(Of String) =
            ActiveSlots().Select(Function(c) FooterLabelOf(c)).ToList()
        ' 기념일 is always the last button, after the slot buttons.
        trailButtons.Add("기념일")
        For Each label In trailButtons
            Dim btn As New Button()
            btn.Text = label
            btn.Tag = label.Replace(" ", "")
            Style메뉴단추(btn)
            AddHandler btn.Click, AddressOf OnMenuButtonClick
            menuPanel.Controls.Add(btn)
        Next

    End Sub

    ''' <summary>업무용 헤더줄 단추 스타일 — 테두리만 있는 조용한 텍스트 단추</summary>
    Private Sub Style메뉴단추(b As Button)
        b.FlatStyle = FlatStyle.Flat
        b.FlatAppearance.BorderColor = Color.FromArgb(196, 206, 220)
        b.FlatAppearance.BorderSize = 1
        b.FlatAppearance.MouseOverBackColor = Color.FromArgb(228, 240, 252)
        b.FlatAppearance.MouseDownBackColor = Color.FromArgb(208, 228, 248)
        b.Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
        b.Margin = New Padding(3, 3, 3, 3)
        b.Padding = New Padding(10, 3, 10, 3)
        b.TextAlign = ContentAlignment.MiddleCenter
        ' 글자잘림 방지: AutoEllipsis 끄고, 원래 글자수에 맞춰 폭 자동계산
        '  (장문 단추도 전체 표시)
        b.AutoEllipsis = False
        b.AutoSize = False
        ' Width is measured from the current Text and Font, so callers must set Text first. Text
        ' 80 px wide gives 112, and anything under 64 px gives the 96 minimum.
        Dim textW = TextRenderer.MeasureText(b.Text, b.Font).Width
        b.Size = New Size(Math.Max(96, textW + 32), 30)
        b.UseCompatibleTextRendering = False
        b.BackColor = Color.White
        b.ForeColor = Color.FromArgb(55, 70, 95)
        b.Cursor = Cursors.Hand
    End Sub

    ''' <summary>토글 단추 상태 표시 — 켜짐/꺼짐 색 반전</summary>
    Private Sub Set토글단추(btn As Button, isOn As Boolean)
        If btn Is Nothing Then Return
        If isOn Then
            btn.BackColor = Color.FromArgb(47, 111, 180)
            btn.ForeColor = Color.White
            btn.FlatAppearance.BorderColor = Color.FromArgb(31, 100, 150)
        Else
            btn.BackColor = Color.White
            btn.ForeColor = Color.FromArgb(55, 70, 95)
            btn.FlatAppearance.BorderColor = Color.FromArgb(196, 206, 220)
        End If
    End Sub

    ''' <summary>활성 슬롯 구성 변경 후 메뉴 단추 재생성 (값 직접지정/순서 변경 직후 호출)</summary>
    Private Sub RebuildMenuButtons()
        Try
            ' Removes every button, including btn주안형태, which CreateMenuButtons creates again.
            Dim oldButtons = menuPanel.Controls.OfType(Of Button)().ToArray()
            Dim oldFonts = oldButtons.Select(Function(b) b.Font).Where(Function(f) f IsNot menuPanel.Font).Distinct().ToArray()
            menuPanel.Controls.Clear()
            For Each b In oldButtons : b.Dispose() : Next
            For Each f In oldFonts : f.Dispose() : Next
            CreateMenuButtons()
        Catch
        End Try
    End Sub

    ''' <summary>주안형태 토글 단추의 표시를 현재 설정에 맞게 갱신</summary>
    Private Sub Update주안형태Button()
        If btn주안형태 Is Nothing Then Return
        If WeeklyMode.Is기존형태() Then
            btn주안형태.Text = "주안형태: 기존형태 ◀▶"
            btn주안형태.BackColor = Color.FromArgb(47, 111, 180)
            btn주안형태.ForeColor = Color.White
        Else
            btn주안형태.Text = "주안형태: 연간동일 (고정)"
            btn주안형태.BackColor = Color.White
            btn주안형태.ForeColor = Color.FromArgb(47, 111, 180)
        End If
    End Sub

    ''' <summary>주안형태 토글 클릭 — 주안형태 설정(기존형태⇄연간시간표와 동일) 전환</summary>
    Private Sub On주안형태Toggle(sender As Object, e As EventArgs)
        ' toSyllabus is true when switching to 기존형태, meaning the current mode is not 기존형태.
        Dim toSyllabus As Boolean = Not WeeklyMode.Is기존형태()   '현재 기존형태가 아니면 → 기존형태로 전환
        Dim msg As String = If(toSyllabus,
            "주안형태를 '기존형태(진도 변경)'로 바꿉니다." & vbCrLf &
            "직접 바꾼 진도(주간 수정본)가 다시 표시됩니다.",
            "주안형태를 '연간시간표와 동일(고정)'으로 바꿉니다." & vbCrLf &
            "직접 바꾼 진도(주간 수정본)는 화면에서 숨겨집니다. (자료는 지워지지 않습니다)")
        If EduMsg.Show(msg & vbCrLf & vbCrLf & "계속하시겠습니까?", "주안형태 변경",
                       MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        ' Saved before notifying, so other screens that read the option see the new value.
        WeeklyMode.SaveOption(tyear, hakki, thak, tban, toSyllabus)
        WeeklyMode.NotifyModeChanged(Me, tyear, hakki, thak, tban)   ' 연간시간표 등 다른 화면 갱신
        Update주안형태Button()
        Try
            ' A failed reload is swallowed, and the footer message below still shows the new mode.
            LoadWeekData()   ' 다시 로드(진도 표시 반영)
        Catch
        End Try
        footerLabel.Text = "  주안형태 → " & WeeklyMode.ModeName() &
                            If(toSyllabus, "  (←/→ 한차시이동 가능, 연간시간표 불변)", "  (연간시간표 진도 그대로)")
    End Sub

    ''' <summary>메뉴 버튼 클릭 → 해당 컬럼/행 토글</summary>
    Private Sub OnMenuButtonClick(sender As Object, e As EventArgs)
        Dim btn = CType(sender, Button)
        Dim tag = If(btn.Tag IsNot Nothing, btn.Tag.ToString(), "")
        If fpSpread1.Sheets.Count = 0 Then Return

        Dim s = fpSpread1.ActiveSheet
        Select Case tag
            Case "행사"
                ApplyHangsaToWeek(False)
            Case "단원명"
                ' 단원명 분리출력 전면 토글 — 단원명 열 표시/숨김, 한글 저장 때 단원명 분리출력 on/off
                _단원명분리출력 = Not _단원명분리출력
                Set토글단추(btn, _단원명분리출력)
                ' Column 6 is the 단원명 column. The reload afterwards makes the content follow the
                ' new flag.
                Try : s.Columns(6).Visible = _단원명분리출력 : Catch : End Try  ' 단원명 열 보임/숨김
                Try : LoadWeekData() : Catch : End Try  ' 다시 불러와 반영
                footerLabel.Text = If(_단원명분리출력,
                    "  ✓ 단원명 보임 — 학습내용 앞에 단원명이 붙고, 한글로 바꿀 때도 단원명 칸이 따로 나갑니다",
                    "  단원명 감춤 — 학습내용만 보입니다")
            Case "학습제재"
                ToggleColumn(s, 7, "학습내용")
            Case "차시"
                ToggleColumn(s, 8, "차시")
            Case "준비물참고"
                ToggleColumn(s, 10, "개인준비물참고자료")
            Case "결재란"
                ' 결재란 사용 여부와 이름 설정
                Try
                    Dim setg = ApprovalConfigForm.LoadSetting(thak, tban, tyear)
                    Using f As New ApprovalConfigForm(setg.Item1, setg.Item2)
                        If f.ShowDialog(Me) = DialogResult.OK Then
                            ApprovalConfigForm.SaveSetting(thak, tban, tyear, f.UseApproval, f.Names)
                            Set토글단추(btn, f.UseApproval)
                            footerLabel.Text = If(f.UseApproval,
                                "  ✓ 결재란 사용 — 한글 출력에 결재란 표와 이름이 들어갑니다",
                                "  결재란 사용 안 함 — 한글 출력에서 결재란 표를 지웁니다")
                        End If
                    End Using
                Catch ex As Exception
                    footerLabel.Text = "  ⚠ 결재란 설정 오류: " & ex.Message
                End Try
            Case "관련영역"
                _관련영역표시 = Not _관련영역표시
                SaveFooterVisible("관련영역내용", _관련영역표시)
                Set토글단추(btn, _관련영역표시)
                Try : LoadWeekData() : Catch : End Try
                footerLabel.Text = If(_관련영역표시,
                    "  ✓ 관련영역 보임 — 학습내용 끝에 (관련영역)이 붙습니다",
                    "  관련영역 감춤 — 학습내용만 보입니다")
            Case "기념일"
                Try
                    ' Footer rows start after 2 header rows plus periodsPerDay rows for each of 5
                    ' days, so 6 periods put the footer at row 32. ToggleFooterBlock uses the same
                    ' formula, so both must change together.
                    Dim fS As Integer = 2 + periodsPerDay * 5
                    Dim annR As Integer = fS + FOOT_ANNIV
                    ' Two rows are switched, so the second row must exist. Unlike
                    ' ToggleFooterBlock, this does not save the state.
                    If annR + 1 < s.RowCount Then
                        ' A row of height 1 or less counts as closed, so a click opens it.
                        Dim isOpen As Boolean = s.Rows(annR).Height <= 1
                        s.Rows(annR).Height = If(isOpen, CSng(22), CSng(0))
                        s.Rows(annR + 1).Height = If(isOpen, CSng(22), CSng(0))
                        footerLabel.Text = If(isOpen, "  기념일 표시", "  기념일 숨김")
                    End If
                Catch ex As Exception
                    footerLabel.Text = "  ⚠ 기념일 토글 오류: " & ex.Message
                End Try
            Case "가정통신"
                ' A-3: 가정통신 블록(가정통신·가정안내)만 단독 토글
                ToggleGajeongBlock(s, btn)
            Case "시수계"
                ' 실시한 시수(시수누계) 블록 — 블록 전체(5행) 단위로 토글 (D1-2)
                ToggleFooterBlock(s, FOOT_SISU, 5, "시수누계", btn, 22)
            Case "주안형태(첫주)"
                OnResetFirstWeek()
            Case Else
                ' 활성 슬롯에서 라벨로 파생한 블록 여닫기 (2행 스펙, D1-2)
                Dim si = SlotIndexOfTag(tag)
                If si < 0 Then Return
                ' Each slot block is 2 rows at an offset of slot index times 2. The first row
                ' opens at 53 and the second at 48.
                ToggleFooterBlock(s, si * 2, 2, FooterLabelOf(ActiveSlots()(si)), btn, 53, 48)
        End Select
    End Sub

    ''' <summary>컬럼 보이기/숨기기 토글</summary>
    Private Sub ToggleColumn(s As SheetView, colIndex As Integer, name As String)
        Try
            Dim isVisible = s.Columns(colIndex).Visible
            s.Columns(colIndex).Visible = Not isVisible
            footerLabel.Text = $"  {name} 컬럼 {If(isVisible, "숨김", "표시")}"
        Catch ex As Exception
            footerLabel.Text = "  ⚠ 컬럼 토글 오류: " & ex.Message
        End Try
    End Sub

    ''' <summary>행사 적용과목 선택값 → 영역 표제 (창체 자율/동아리/진로)</summary>
    Private Function 행사영역표기(적용과목 As String) As String
        ' Nothing and surrounding spaces are ignored, and unknown values give "".
        Select Case If(적용과목, "").Trim()
            Case "창체(자)", "창체", "자율"
                Return "자율자치활동"
            Case "창체(동)", "동아리"
                Return "동아리활동"
            Case "창체(진)", "진로"
                Return "진로활동"
            Case Else
                Return ""
        End Select
    End Function

#Region "풋터 블록"
    ''' <summary>하단 풋터 라벨 태그로 슬롯 인덱스 찾기 (라벨 파생 — D1-2)</summary>
    ''' <remarks>입력 소스(메뉴 Tag 등)의 표기 차이를 흡수하도록 비교 전 공백을 제거한다
    ''' (FooterLabelOf가 공백 제거한 값과 일치시킴)</remarks>
    Private Function SlotIndexOfTag(tag As String) As Integer
        Dim slots = ActiveSlots()
        For i = 0 To slots.Length - 1
            ' Spaces are removed to match Tag, which CreateMenuButtons builds the same way. The
            ' first matching slot wins.
            If FooterLabelOf(slots(i)).Replace(" ", "") = tag Then Return i
            ' Also matches the raw slot name.
            If slots(i).Replace(" ", "") = tag Then Return i   ' 호환: 태그가 원슬롯명인 입력
        Next
        Return -1
    End Function

    ''' <summary>범용 풋터 블록 토글 — 블록 전체(offset 시작, rowCount행)를 한 번에 표시/숨김 (D1-2: 행/슬롯 추가에도 코드 불변). 여닫음 상태를 저장한다.
    ''' 첫 행 높이(openHeight), 둘째 행 이후 높이(openHeight2) 지정 가능</summary>
    Private Sub ToggleFooterBlock(s As SheetView, offset As Integer, rowCount As Integer, name As String, btn As Button, openHeight As Integer, Optional openHeight2 As Integer = 0)
        Try
            Dim footerStart As Integer = 2 + periodsPerDay * 5
            Dim r = footerStart + offset
            If r >= s.RowCount Then Return
            ' Only the first row decides the direction, so a block with mixed heights is set
            ' uniformly.
            Dim isOpen As Boolean = s.Rows(r).Height <= 1
            For k As Integer = 0 To rowCount - 1
                Dim rr = r + k
                ' A block that runs past the end of the sheet is switched only as far as the sheet
                ' goes.
                If rr >= s.RowCount Then Exit For
                Dim rowOpenHeight As Integer = If(k <= 0 OrElse openHeight2 <= 0, openHeight, openHeight2)
                s.Rows(rr).Height = If(isOpen, CSng(rowOpenHeight), CSng(0))
            Next
            If btn IsNot Nothing Then
                ' An opened block shows a plain button and a closed block a greyed one, a
                ' different scheme from Set토글단추.
                btn.BackColor = If(isOpen, Color.White, Color.FromArgb(225, 230, 238))
                btn.ForeColor = If(isOpen, SystemColors.ControlText, Color.FromArgb(120, 130, 145))
            End If
            ' The state is stored under the display name, so renaming a footer label loses its
            ' stored open/closed state.
            SaveFooterVisible(name, isOpen)
            ScrollToFooterRow(s, r)
            footerLabel.Text = "  " & name & If(isOpen, " 표시", " 숨김")
        Catch ex As Exception
            footerLabel.Text = "  ⚠ " & name & " 여닫기 오류: " & ex.Message
        End Try
    End Sub
#End Region

End Class
End Namespace
