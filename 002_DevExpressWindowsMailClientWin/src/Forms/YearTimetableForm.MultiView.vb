Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports System.Data.SQLite
Imports System.Reflection
Imports Microsoft.Web.WebView2.Core
Imports DevExpress.Utils


Namespace Forms

Partial Public Class YearTimetableForm
    Inherits EduXtraForm

    ' ══════════════════════════════════════════════════════
    '  보기패널 전환 버튼 + 환경설정 패널
    ' ══════════════════════════════════════════════════════

    Private Sub SetupViewToggle()
        Try
            ' ── 보기 전환: cboSemester 대신 보기 버튼 4개 (일/주/월/연간) ──
            If btnWeekView IsNot Nothing Then btnWeekView.Visible = False

            ' With no btnCalToggle the row starts at x = 10. Otherwise the view buttons take the
            ' hidden toggle's place.
            Dim CW_NEXT As Integer = 10
            If btnCalToggle IsNot Nothing Then
                CW_NEXT = btnCalToggle.Left
                btnCalToggle.Visible = False
            End If

            Dim CW_cx As Integer = CW_NEXT

            ' 버튼 4개: 일 | 주 | 월 | 연간 (1학기/2학기 → 연간 버튼 드롭다운에서 선택)
            btnViewDay = MakeViewBtn("일", CW_cx)
            ' Buttons sit 4 px apart in the fixed order day, week, month, year. btnMonthAll and
            ' cboSubject are positioned from btnViewYear.Right, so the year button must be created
            ' last.
            CW_cx = btnViewDay.Right + 4

            btnViewWeek = MakeViewBtn("주", CW_cx)
            CW_cx = btnViewWeek.Right + 4

            btnViewMonth = MakeViewBtn("월", CW_cx)
            CW_cx = btnViewMonth.Right + 4

            btnViewYear = MakeViewBtn("연간", CW_cx)
            CW_cx = btnViewYear.Right + 4

            ' 연간 버튼: 클릭 시 드롭다운 (연간 / 1학기 / 2학기)
            AddHandler btnViewYear.Click, AddressOf OnYearBtnClick

            ' 클릭 이벤트
            AddHandler btnViewMonth.Click, Sub() SetMultiView(3)
            ' The handler arguments follow the mode numbering 0=year, 1=day, 2=week, 3=month. The
            ' year button reaches mode 0 only through the dropdown.
            AddHandler btnViewWeek.Click,  Sub() SetMultiView(2)
            AddHandler btnViewDay.Click,   Sub() SetMultiView(1)

            ' 전체보기 버튼 위치 조정
            If btnMonthAll IsNot Nothing Then
                btnMonthAll.Left = btnViewYear.Right + 10
            End If

            UpdateViewButtons()
            UpdateSemesterButtonLabel()
            If btnCalToggle IsNot Nothing Then
                btnCalToggle.Enabled = (multiViewMode <> 0)
                btnCalToggle.Text = If(multiViewMode = 0, "달력 ▶", "◀ 달력")
            End If
            ' BeginInvoke needs the form handle to exist. If it throws, the outer Catch skips
            ' every step below, including hiding cboSemester and laying out the toolbar.
            BeginInvoke(CType(Sub()
                                  Try
                                      If multiViewMode = 0 AndAlso yearCalForm IsNot Nothing AndAlso Not yearCalForm.IsDisposed Then yearCalForm.HideEmbedded()
                                  Catch
                                  End Try
                              End Sub, MethodInvoker))

            ' ── cboSemester 숨김: 학기 선택은 연간 버튼 드롭다운에서 ──
            If cboSemester IsNot Nothing Then cboSemester.Visible = False

            ' ── 환경설정 버튼 등 추가 배치 ──
            Try
                ' ── cboSubject 를 연간 버튼 오른쪽으로 이동 ──
                cboSubject.Left = btnViewYear.Right + 16   ' 연간 버튼 오른쪽

                ' ── 교과찾기 버튼: 너비 40 으로 고정 ──
                Dim cx As Integer = cboSubject.Right + 6
                btnSubjectFind.Width = 40
                btnSubjectFind.Left = cx
                ' ── 교과시수 조정 버튼: 교과찾기 우측에서 시작 ──
                If btnSisuAdjust IsNot Nothing Then
                    btnSisuAdjust.Left = btnSubjectFind.Right + 8
                    btnSisuAdjust.Visible = True
                    btnSisuAdjust.BringToFront()   ' 다른 버튼이 앞에 그려지지 않도록
                End If

                ' ── 학년행사 / 교육과정편집 버튼은 시수 조정 버튼 우측에 바로 이어서
                '   (보기 모드·교과 필터 상관없이) 일관 표시 ──
                ' 새로고침 버튼은 숨김 (객체는 내부 호출용으로 유지)
                If btn새로고침 IsNot Nothing Then btn새로고침.Visible = False
                If btn학년행사 IsNot Nothing Then
                    ' ★ anchor 를 고정해야 btnSettings(Right 고정) 에까지 stretch 가 적용되지 않는다
                    btn학년행사.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    ' ── 텍스트 "학년행사" 가 잘리지 않도록 넉넉한 너비 ──
                    btn학년행사.Width = 84
                    ' Only a Nothing check decides the anchor, so a hidden btnSisuAdjust still
                    ' determines the position.
                    btn학년행사.Left = If(btnSisuAdjust IsNot Nothing, btnSisuAdjust.Right, btnSubjectFind.Right) + 8
                    btn학년행사.Visible = True
                    btn학년행사.BringToFront()
                End If
                If btn교육과정편집 IsNot Nothing Then
                    btn교육과정편집.Anchor = AnchorStyles.Top Or AnchorStyles.Left
                    ' Uses the visibility of 학년행사 set just above, so this block must stay after
                    ' that one.
                    btn교육과정편집.Width = 110   ' 평상시 너비 고정 → 창 폭이 변해도 커지지 않고 제자리 유지
                    ' 학년행사 버튼이 보여 있으면 그 우측에, 없으면 시수 조정 버튼(또는 교과찾기) 우측에
                    btn교육과정편집.Left = If(btn학년행사 IsNot Nothing AndAlso btn학년행사.Visible, btn학년행사.Right, If(btnSisuAdjust IsNot Nothing, btnSisuAdjust.Right, btnSubjectFind.Right)) + 8
                    ' 다른 버튼 위에 가려지지 않도록 최상단에
                    btn교육과정편집.BringToFront()
                End If

                ' 환경설정 버튼 (우측 상단, 자료복원 왼쪽)
                btnSettings = MakeFilterBtn("⚙ 환경설정", 10)
                ' Width is set before Left, because Left is computed from it to keep a 10 px gap
                ' to btn자료복원.
                btnSettings.Width = 100
                btnSettings.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                If btn자료복원 IsNot Nothing Then
                    btnSettings.Left = btn자료복원.Left - btnSettings.Width - 10
                Else
                    ' fallback
                    If btn교육과정편집 IsNot Nothing Then btnSettings.Left = btn교육과정편집.Left - btnSettings.Width - 10
                End If
                AddHandler btnSettings.Click, AddressOf OnSettingsClick

                ' 환경설정 팝업 패널 구성
                SetupSettingsPanel()
            Catch

            End Try

            ' 테스트용: 쉘 환경변수로 초기 보기모드 지정 (1=일,2=주,3=월). 빌드 시 동작 확인용
            Dim testMode As String = Environment.GetEnvironmentVariable("EASYEDU_VIEWTEST")
            Dim v As Integer
            ' Any integer is passed through unchecked; a non-numeric value is ignored.
            If testMode IsNot Nothing AndAlso Integer.TryParse(testMode, v) Then
                BeginInvoke(CType(Sub() SetMultiView(v), MethodInvoker))
            End If
            ' 테스트: 시작 시 월 뷰에서 드래그 자체 점검 (DRAGTEST=1)
            If Environment.GetEnvironmentVariable("EASYEDU_DRAGTEST") = "1" Then
                BeginInvoke(CType(Sub()
                    SetMultiView(3)
                    MvDragSelfTest()
                End Sub, MethodInvoker))
            End If
        Catch ex As Exception
            Debug.WriteLine("SetupViewToggle: " & ex.Message)
        End Try
    End Sub

    Private Sub SetupSettingsPanel()
        ' 환경설정 팝업 패널 (Spread 위 오버레이, 버튼 클릭 시 토글)
        settingsPanel = New Panel With {
            .BorderStyle = BorderStyle.FixedSingle,
            .BackColor = Color.White,
            .Visible = False
        }
        ' The panel goes on the form rather than in filterPanel so it can overlay the Spread.
        ' OnSettingsClick therefore converts the button position into form coordinates.
        Me.Controls.Add(settingsPanel)   ' Form 에 절대 좌표로 추가

        ' 타이틀
        Dim lblTitle As New Label With {
            .Text = "환경설정", .Font = New Font("맑은 고딕", 10.5F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(32, 87, 140), .AutoSize = True, .Location = New Point(14, 12)
        }
        settingsPanel.Controls.Add(lblTitle)

        ' 기존 체크박스 이동
        Dim py As Integer = 44
        ' This array sets the vertical order. Rows start at y = 44, 34 px apart, and a missing
        ' checkbox leaves no gap, so four checkboxes bring py to 180.
        For Each ctrl As Control In {chkFromSiup, chkShowHours, chkBaSeulJeul, chk창체분리}
            If ctrl Is Nothing Then Continue For
            ctrl.Parent = settingsPanel
            ctrl.AutoSize = True
            ctrl.Visible = True
            ctrl.Location = New Point(18, py)
            py += 34
        Next
        ' 창체분리는 기본시간표에서 설정 (환경설정에서는 현재 값만 표시)
        Try
            ' If chk창체분리 is Nothing, the exception skips both the note and the py increment.
            chk창체분리.Checked = AppSettings.gChangcheSplit
            Dim lblNote As New Label With {
                .Text = "기본시간표에서 정합니다", .AutoSize = True,
                .Font = New Font("맑은 고딕", 8.5F), .ForeColor = Color.FromArgb(120, 130, 145),
                .Location = New Point(38, py - 12)
            }
            settingsPanel.Controls.Add(lblNote)
            py += 14
        Catch
        End Try

        ' 최대교시 row
        If lblMaxPeriod IsNot Nothing Then
            lblMaxPeriod.Parent = settingsPanel
            lblMaxPeriod.Location = New Point(18, py + 4)
        End If
        If cboMaxPeriod IsNot Nothing Then
            cboMaxPeriod.Parent = settingsPanel
            cboMaxPeriod.Location = New Point(120, py)
        End If

        ' The 46 px below py leaves room for the max-period row placed at py.
        settingsPanel.Size = New Size(250, py + 46)
        settingsPanel.BringToFront()   ' 행 헤더 등 다른 요소에 가려지지 않도록

        ' 영역 밖 클릭 시 닫기
        AddHandler Me.MouseDown, AddressOf CloseSettingsOnOutsideClick
        ' A click on the Spread does not raise the form's MouseDown, so the Spread needs its own
        ' handler to close the panel.
        AddHandler Spread.MouseDown, AddressOf CloseSettingsOnOutsideClick
    End Sub

    ' ── 좁은 창에서 하단 힌트 라벨을 숨겨 겹침 방지 ──
    ' 오른쪽 앵커 버튼 중 가장 왼쪽 것보다 오른쪽으로 넘어가는 힌트 라벨은 숨긴다.
    Private Sub HideFooterHintsIfTight()
        Try
            If footerPanel Is Nothing Then Return
            ' Starts at the full panel width; only visible buttons anchored to the right pull the
            ' limit leftward.
            Dim rightLimit As Integer = footerPanel.ClientSize.Width
            For Each c As Control In footerPanel.Controls
                If TypeOf c Is Button AndAlso (c.Anchor And AnchorStyles.Right) <> 0 AndAlso c.Visible Then
                    rightLimit = Math.Min(rightLimit, c.Left)
                End If
            Next
            For Each ctrl As Control In {lblEditHint, lblRefHint}
                If ctrl Is Nothing Then Continue For
                ' A hint stays visible only if its preferred right edge plus the 12 px margin fits
                ' before the limit.
                ctrl.Visible = ctrl.Left + ctrl.PreferredSize.Width + 12 <= rightLimit
            Next
        Catch
        End Try
    End Sub

    ' footerPanel 크기 변화마다 재판정
    Private Sub OnFooterResize(ByVal sender As Object, ByVal e As EventArgs) Handles footerPanel.Resize
        HideFooterHintsIfTight()
    End Sub

    Private Sub CloseSettingsOnOutsideClick(sender As Object, e As MouseEventArgs)
        Try
            If settingsPanel Is Nothing OrElse Not settingsPanel.Visible Then Return
            Dim pt = Cursor.Position
            ' Cursor.Position is in screen coordinates, so the panel rectangle is converted to
            ' screen coordinates before the test.
            If Not settingsPanel.RectangleToScreen(settingsPanel.ClientRectangle).Contains(pt) Then
                settingsPanel.Visible = False
            End If
        Catch
        End Try
    End Sub

    Private Sub OnSettingsClick(sender As Object, e As EventArgs)
        If settingsPanel Is Nothing Then Return
        Try
            ' 버튼 아래 위치 계산 (폼 좌표 기준)
            Dim pt As Point = filterPanel.PointToScreen(New Point(btnSettings.Left, btnSettings.Bottom + 2))
            Dim ptForm As Point = Me.PointToClient(pt)
            ' 우측 영역 고려해 X 조정
            ptForm.X = Math.Min(ptForm.X, Me.ClientSize.Width - settingsPanel.Width - 8)
            ' Applied after the right-edge clamp, so on a form narrower than the panel the left
            ' edge wins and the right side is cut off.
            If ptForm.X < 0 Then ptForm.X = 0
            settingsPanel.Location = ptForm
            ' Toggles the panel, so clicking the button again closes it.
            settingsPanel.Visible = Not settingsPanel.Visible
            If settingsPanel.Visible Then settingsPanel.BringToFront()
        Catch
        End Try
    End Sub

    ' ── 연간 버튼 클릭 → 드롭다운 (연간 / 1학기 / 2학기) ──
    Private Sub OnYearBtnClick(sender As Object, e As EventArgs)
        ' A new menu is built on every click, so the options always appear in the same order.
        Dim cms As New ContextMenuStrip
        메뉴닫히면정리(cms)
        cms.Font = New Font("맑은 고딕", 10.0F)

        For Each opt In {"연간", "1학기", "2학기"}
            ' 람다 캡처용 로컬 변수
            Dim capOpt As String = opt
            Dim item As New ToolStripMenuItem(capOpt)
            AddHandler item.Click, Sub()
                ' 학기 ComboBox 동기화 (기존 로직 재사용)
                If cboSemester IsNot Nothing Then
                    For i As Integer = 0 To cboSemester.Items.Count - 1
                        ' Matches on exact text; with no match the selection is unchanged, but the
                        ' view still switches to mode 0.
                        If cboSemester.Items(i).ToString() = capOpt Then
                            cboSemester.SelectedIndex = i
                            Exit For
                        End If
                    Next
                End If
                ' The label is refreshed from the new combo selection before the view changes.
                UpdateSemesterButtonLabel()
                ' 연간 multiview 로 전환
                SetMultiView(0)
            End Sub
            cms.Items.Add(item)
        Next

        ' 버튼 아래에 드롭다운 표시
        cms.Show(btnViewYear, New Point(0, btnViewYear.Height))
    End Sub

    Private Function MakeViewBtn(text As String, x As Integer) As Button
        ' 일/주/월/연간 버튼: 모두 고정 너비
        Dim b = MakeFilterBtn(text, x)
        ' '연간' 은 두 글자라 58 너비, '일/주/월' 은 한 글자라 42 로 고정.
        b.Width = If(text = "연간", 58, 42)
        Return b
    End Function

    Private Sub UpdateViewButtons()
        ' The keys are view modes and must match SetMultiView's numbering. A mode with no key
        ' leaves every button in the inactive colour.
        For Each kv In New Dictionary(Of Integer, Button) From {
                {0, btnViewYear}, {3, btnViewMonth}, {2, btnViewWeek}, {1, btnViewDay}}
            Dim b = kv.Value : If b Is Nothing Then Continue For
            If kv.Key = multiViewMode Then
                b.BackColor = Color.FromArgb(28, 78, 128)
                b.ForeColor = Color.White
            Else
                b.BackColor = Color.FromArgb(47, 111, 180)
                b.ForeColor = Color.White
            End If
        Next
    End Sub

    ' ══════════════════════════════════════════════════════
    '  보기 전환 (0=연간/학기, 1=일, 2=주, 3=월)
    ' ══════════════════════════════════════════════════════
    Private Sub SetMultiView(mode As Integer)
        ' Must be set before UpdateViewButtons, which colours the button whose key equals
        ' multiViewMode.
        multiViewMode = mode
        UpdateViewButtons()
        ' 비고 재생성 버튼 재배치 (모든 보기 모드)
        Try : PositionBigoRefillButton() : Catch : End Try
        ' 달력 토글은 연간/학기 보기가 아닐 때만 사용
        If btnCalToggle IsNot Nothing Then btnCalToggle.Enabled = (mode <> 0)

        ' 연간달력 표시/숨김
        Try
            If yearCalForm IsNot Nothing AndAlso Not yearCalForm.IsDisposed Then
                If mode = 0 Then yearCalForm.HideEmbedded() Else yearCalForm.ShowEmbedded()
            End If
            If btnCalToggle IsNot Nothing Then
                btnCalToggle.Text = If(mode = 0, "달력 ▶", "◀ 달력")
            End If
        Catch
        End Try

        ' 기준 날짜가 아직 없으면(한 번도 선택 안 한 초기 상태) 기본 날짜로 채움.
        ' 사용자가 이미 보던 날짜가 있으면 건드리지 않음.
        If mvDate = DateTime.MinValue Then mvDate = DefaultViewDate()
        ' 디버그: 테스트용 — 환경변수 EASYEDU_VIEWMONTH=N 이면 해당 월로 강제 (빌드 후 확인용)
        Dim vm As String = Environment.GetEnvironmentVariable("EASYEDU_VIEWMONTH")
        If vm IsNot Nothing Then
            Dim mi As Integer
            If Integer.TryParse(vm, mi) Then
                If mi >= 1 AndAlso mi <= 12 Then
                    ' 3월 이후는 해당 학년 연도, 1월·2월은 다음 연도(연도+1)
                    Dim yYear As Integer = AppSettings.gYearInt
                    ' Months 3 and later fall in the school year Y; months 1 and 2 fall in Y+1.
                    ' For example, mi = 1 gives January 1 of Y+1.
                    Dim dynY As Integer = If(mi >= 3, yYear, yYear + 1)
                    ' An invalid date is swallowed and mvDate keeps its earlier value.
                    Try : mvDate = New DateTime(dynY, mi, 1) : Catch : End Try
                End If
            End If
        End If
        Dim vd As String = Environment.GetEnvironmentVariable("EASYEDU_VIEWDATE")
        Dim dd As DateTime
        ' Runs after the EASYEDU_VIEWMONTH override, so a parsable EASYEDU_VIEWDATE wins. An unset
        ' variable becomes "", which fails TryParse and leaves mvDate alone.
        If DateTime.TryParse(If(vd, ""), dd) Then mvDate = MvClampToYear(dd.Date)
        ' 시수 창이 보이면 툴바 아래로 위치 재계산
        Try
            If sisuForm IsNot Nothing AndAlso Not sisuForm.IsDisposed AndAlso sisuForm.Visible Then
                ClampSisuBelowToolbar()
            End If
        Catch
        End Try

        If mode = 0 Then
            If multiHost IsNot Nothing Then multiHost.Visible = False
        Else
            If weeklyCardsPanel IsNot Nothing Then weeklyCardsPanel.Visible = False
            ' The host is created only once, so its handlers are attached only once. Docked to
            ' fill the Spread's parent and brought to front, it covers the Spread until mode 0
            ' hides it again.
            If multiHost Is Nothing Then
                multiHost = New MvPanel With {
                    .Dock = DockStyle.Fill, .BackColor = Color.White
                }
                Spread.Parent.Controls.Add(multiHost)
                AddHandler multiHost.Paint, AddressOf MultiHost_Paint
                AddHandler multiHost.MouseDown, AddressOf MultiHost_MouseDown
                AddHandler multiHost.MouseUp, AddressOf MultiHost_MouseUp
                AddHandler multiHost.MouseMove, AddressOf MultiHost_MouseMove
                AddHandler multiHost.MouseWheel, AddressOf MultiHost_MouseWheel
                AddHandler multiHost.MouseEnter, Sub() FocusMultiHost()
            End If
            multiHost.Visible = True
            multiHost.BringToFront()
            multiHost.Invalidate()
        End If
    End Sub

    ' 보기 기준 날짜가 아직 없을 때(초기 상태) 적용할 기본 날짜.
    ' ─ 2행부터 각 주의 월~금, 교시 칸을 차례로 보며 휴일/행사일/방학이 아닌
    '   비어있지 않은 첫 칸을 찾아 그 날짜로.
    ' ─ 입력 칸이 하나도 없으면 처음 나오는 주의 월요일.
    ' ─ 주가 하나도 없으면 해당 학년도 3월 2일.
    Private Function DefaultViewDate() As DateTime
        Try
            Dim sh As SheetView = Spread.ActiveSheet
            ' Rows 0 and 1 are skipped; only rows with a Monday count as weeks.
            For r As Integer = 2 To sh.RowCount - 1
                Dim wm As Date? = WeekMonday(sh, r)
                If Not wm.HasValue Then Continue For
                For dd As Integer = 0 To 4
                    Dim c0 As Integer = dayCols(dd)
                    For pp As Integer = 0 To _maxPeriods - 1
                        Dim c As Integer = c0 + pp
                        ' Stops this day's periods at the sheet edge or at the 비고 column.
                        If c >= sh.ColumnCount OrElse c >= COL_BIGO Then Exit For
                        Dim txt As String = SafeGetText(sh, r, c).Trim()
                        ' A Nothing tag is read as "".
                        Dim cellTag As String = If(sh.Cells(r, c).Tag, "").ToString()
                        If txt <> "" AndAlso cellTag <> "holiday" AndAlso cellTag <> "eventday" AndAlso cellTag <> "vacation" Then
                            ' dd is the offset from Monday; dd = 2 gives Wednesday.
                            Return wm.Value.AddDays(dd).Date
                        End If
                    Next
                Next
            Next
            ' 입력 칸이 하나도 없으면 처음 나오는 주의 월요일
            For r As Integer = 2 To sh.RowCount - 1
                Dim wm As Date? = WeekMonday(sh, r)
                If wm.HasValue Then Return wm.Value.Date
            Next
        Catch
        End Try
        ' 주가 하나도 없으면 학년도 3월 2일 (학년도를 읽지 못하면 올해)
        Dim mm As Date = Date.Now
        Dim yyy As Integer = mm.Year
        Dim parsedYear As Integer
        ' If gYear does not parse, the current calendar year is used.
        If Integer.TryParse(AppSettings.gYear, parsedYear) Then yyy = parsedYear
        Return New DateTime(yyy, 3, 2)
    End Function

    Private Sub RenderMultiView()
        ' Does nothing in mode 0 or before the host has been created.
        If multiViewMode = 0 OrElse multiHost Is Nothing Then Return
        multiHost.Invalidate()
    End Sub

    Private Function SubjFull(ByVal sh As String) As String
        Select Case sh
            Case "국"         : Return "국어"
            Case "수"         : Return "수학"
            Case "바"         : Return "바생"
            Case "슬"         : Return "슬생"
            Case "즐"         : Return "즐생"
            Case "통"         : Return "통합"
            Case "창"         : Return "창체"
            Case "학"         : Return "학자율"
            Case "입"         : Return "입학초기"
            Case "자"         : Return "창체(자율)"
            Case "동"         : Return "창체(동아리)"
            Case "진"         : Return "창체(진로)"
            Case "도"         : Return "도덕"
            Case "사"         : Return "사회"
            Case "과"         : Return "과학"
            Case "체"         : Return "체육"
            Case "음"         : Return "음악"
            Case "미"         : Return "미술"
            Case "영"         : Return "영어"
            Case "실"         : Return "실과"
            Case "정"         : Return "정보"
            Case "보"         : Return "보건"
            Case "한"         : Return "한자"
            Case "독"         : Return "독서"
            Case "환"         : Return "환경"
            Case "외"         : Return "외국어"
            Case "인"         : Return "인성"
            Case "문"         : Return "문화"
            Case "행"         : Return "행사"
            ' Unknown or empty abbreviations come back unchanged.
            Case Else         : Return sh
        End Select
    End Function

    ' 셀 tag 로 배경/글자/테두리 색 반환
    Private Function CalCellColor(tag As String, val As String) As System.Drawing.Color()
        ' Every branch returns three colours in the order background, foreground, border.
        If tag = "holiday" OrElse tag = "eventday" OrElse tag = "vacation" Then
            Return {AppSettings.ClrHolidayBg, AppSettings.ClrHolidayFg, Color.FromArgb(238, 205, 205)}
        ElseIf tag = "event" Then
            ' 1,2학년이고 바슬즐 분리가 꺼져 있으면 바/슬/즐/통 은 통합 스타일
            If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit AndAlso (val = "바" OrElse val = "슬" OrElse val = "즐" OrElse val = "통") Then
                Return {AppSettings.ClrTonghapBg, Color.FromArgb(47, 111, 180), Color.FromArgb(240, 214, 180)}
            End If
            Return {AppSettings.ClrEventBg, AppSettings.ClrEventFg, Color.FromArgb(196, 220, 246)}
        ElseIf tag = "fixed" Then
            Return {AppSettings.ClrFixedBg, AppSettings.ClrFixedFg, Color.FromArgb(210, 196, 236)}
        ElseIf tag = "jeondam" Then
            Return {AppSettings.ClrJeondamBg, AppSettings.ClrJeondamFg, Color.FromArgb(196, 224, 170)}
        Else
            ' 빈셀 - 1,2학년 통합 시 바슬즐 과목은 통합 스타일
            If thak <= 2 AndAlso Not AppSettings.gBaSeulJeulSplit AndAlso (val = "바" OrElse val = "슬" OrElse val = "즐") Then
                Return {AppSettings.ClrTonghapBg, Color.FromArgb(120, 80, 30), Color.FromArgb(240, 214, 180)}
            End If
            Return {Color.White, Color.FromArgb(55, 60, 70), Color.FromArgb(222, 228, 236)}
        End If
    End Function

    ' 학년행사 날짜 → 행사명 맵
    Private Function BuildEventNameMap() As Dictionary(Of Date, String)
        Dim map As New Dictionary(Of Date, String)
        Try
            ' A null table or an exception yields an empty or partial map, never Nothing.
            Dim dt = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get학년행사(thak)
            If dt IsNot Nothing Then
                For Each dr As DataRow In dt.Rows
                    Dim d As Date
                    ' Dots become dashes so "yyyy.MM.dd" can parse. Rows that fail to parse are
                    ' skipped.
                    If Date.TryParse(dr("날짜").ToString().Replace(".", "-"), d) Then
                        Dim nm = dr("행사명").ToString().Trim()
                        ' Keyed by date only. The first non-blank name for a date wins and later
                        ' ones are ignored.
                        If nm <> "" AndAlso Not map.ContainsKey(d.Date) Then
                            map(d.Date) = nm
                        End If
                    End If
                Next
            End If
        Catch
        End Try
        Return map
    End Function

End Class
End Namespace
