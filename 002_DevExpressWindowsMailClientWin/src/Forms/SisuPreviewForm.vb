Namespace Forms
Public Class SisuPreviewForm
    Inherits EduStdForm

    '── 전담(순수수업) 전용 크롬: 상단 바 제거 ────────────────────────
    '   state 팩토리(전체보기)는 이 메서드를 호출하지 않으므로 기존 동작 그대로
    Private _pureSideOn As Boolean = False
    Private _pureSideText As String = ""
    Private _pureSideFixing As Boolean = False
    Private _jeondamChromeOn As Boolean = False       '사이드 버튼 드래그 핸들 등록 여부(1회)
    Private _sideDragPt As Point = Point.Empty
    '전담 전용카피에서 ✕ 숨김 — 토글 버튼을 ✕ 자리까지 넓힌다
    Public Sub HideCloseButton()
        Try
            btnX.Visible = False
            ' btnX.Right is still valid after hiding, so the toggle button spans both slots.
            btnToggle.Width = btnX.Right - btnToggle.Left    '✕ 자리까지 넓혀 배너 유지
        Catch
        End Try
    End Sub

    Public Sub UseJeondamChrome()
        Try
            ' Repeat calls return here, so the drag handlers are never attached twice.
            If _jeondamChromeOn Then Exit Sub
            _jeondamChromeOn = True
            pnlHeader.Visible = False
            AddHandler pnlSideBtns.MouseDown, AddressOf OnSideDragDown
            AddHandler pnlSideBtns.MouseMove, AddressOf OnSideDragMove
        Catch
        End Try
    End Sub

    Private Sub OnSideDragDown(sender As Object, e As MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then _sideDragPt = e.Location
    End Sub
    Private Sub OnSideDragMove(sender As Object, e As MouseEventArgs)
        ' Point.Empty means no press was recorded, so a press exactly at (0,0) of the side panel
        ' does not start a drag.
        If e.Button <> System.Windows.Forms.MouseButtons.Left OrElse _sideDragPt = Point.Empty Then Exit Sub
        Try
            Me.Location = New Point(Me.Left + e.X - _sideDragPt.X, Me.Top + e.Y - _sideDragPt.Y)
        Catch
        End Try
    End Sub

    '순수수업 텍스트를 배너 내 라벨과 사이드 요약 라벨에 표시한다.
    '갱신은 두 경로로만 한다: ① 이 Public 초기화,
    '② 사이드 요약 라벨의 텍스트가 바뀌는 순간(TextChanged) 그대로 재적용.
    Public Sub UseJeondamPureSide(text As String)
        Try
            _pureSideText = If(text, "").Trim
            ' The captions are cleared and the handler is attached only on the first call. Later
            ' calls just replace the text.
            If Not _pureSideOn Then
                _pureSideOn = True
                lblOverlayJeondamCap.Text = "● 순수 수업 시간"
                lblOverlayBigyoCap.Text = ""   '비교과 라벨 비움
                lblOverlayBigyo.Text = ""   '비교과 값 비움
                AddHandler lblSideSummary.TextChanged, AddressOf OnSideSummaryTextChangedForJeondam
            End If
            lblOverlayJeondam.Text = _pureSideText
            ApplyPureSideText()
        Catch
        End Try
    End Sub
    Private Sub OnSideSummaryTextChangedForJeondam(sender As Object, e As EventArgs)
        ApplyPureSideText()
    End Sub
    Private Sub ApplyPureSideText()
        '사이드 요약 라벨이 순수수업 텍스트와 다르면 다시 강제 — 가드로 재진입 0
        If _pureSideFixing OrElse Not _pureSideOn Then Exit Sub
        ' Setting Text raises TextChanged synchronously, which calls back here. The flag stops
        ' that recursion. It also lets this text overwrite the summary that RelayoutOverlay writes
        ' in slim mode.
        _pureSideFixing = True
        Try
            Try
                If lblSideSummary.Text <> _pureSideText Then lblSideSummary.Text = _pureSideText
            Catch
            End Try
        Finally
            _pureSideFixing = False
        End Try
    End Sub

    ' 순수 UI 폼 — 데이터 소스 없음.

    Public Event CloseRequested()

    ' 현재 토글 상태 (접힘 여부) — 호스트(EduMain)가 공간 재배치 판단 시 참조용
    Public ReadOnly Property IsExpanded As Boolean
        Get
            Return _expanded
        End Get
    End Property

    '호스트(EduMain)가 허용하는 최대 Width — 0보다 크면 상한으로 사용(MIN_FOLLOW_W 이상).
    Public Property MaxAllowedWidth As Integer = 0
    Private Const MIN_FOLLOW_W As Integer = 520

    '보이는 학기 — "1학기", "2학기", "연간"(전체). 슬림 모드에서 보일 첫 행을 정한다.
    Private _viewHakki As String = "연간"
    Public Property ViewHakki As String
        Get
            Return _viewHakki
        End Get
        Set(value As String)
            Dim v = (If(value, "")).Trim
            ' Any other value, including null, becomes "연간". An unchanged value returns before the
            ' rows are re-applied and the form is refitted.
            If v <> "1학기" AndAlso v <> "2학기" Then v = "연간"
            If v = _viewHakki Then Exit Property
            _viewHakki = v
            ApplySlimRows()
            AutoFitSize(FindVisibleSpread())
        End Set
    End Property

    Private ReadOnly Property SlimFirstRow As Integer
        Get
            Select Case _viewHakki
                Case "1학기" : Return 1
                Case "2학기" : Return 4
                Case Else : Return 7
            End Select
        End Get
    End Property

    '호스트에 끼워 넣은 상태 — 헤더바 숨김, 헤더 드래그 이동 안 함
    Private _embedded As Boolean = False
    Public Property Embedded As Boolean
        Get
            Return _embedded
        End Get
        Set(value As Boolean)
            _embedded = value
            Try
                pnlHeader.Visible = Not value
            Catch
            End Try
        End Set
    End Property

    Public ReadOnly Property Spread As FarPoint.Win.Spread.FpSpread
        Get
            Return fpSisu
        End Get
    End Property

    Public Sub New(haknyun As Integer, ban As Integer)
        InitializeComponent()
        lblTitle.Text = $"  {haknyun}학년 {ban}반 · 연간교육과정운영시간수미리보기"
    End Sub

    '제목을 순수수업(전담) 문맥으로 교체 — state 팩토리 호출 시 표시되는 문구에 영향 없음
    Public Sub SetJeondamTitle(teacherName As String)
        Dim tn = If(teacherName, "").Trim
        ' An empty or null name falls back to the title without a teacher name.
        lblTitle.Text = If(tn = "", "  전담 · 연간교육과정운영시간수미리보기", $"  전담교사 {tn} · 연간교육과정운영시간수미리보기")
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        Try
            ' The window state is reset to Normal so the size set by AutoFitSize takes effect.
            If WindowState <> FormWindowState.Normal Then WindowState = FormWindowState.Normal
        Catch
        End Try
        AutoFitSize(FindVisibleSpread())
        UpdateToggleText()
    End Sub

    '현재 표시 중인 시수스프레드 찾기 (엑셀 실로드 스프레드 우선, 없으면 보이는 스프레드)
    Private Function FindVisibleSpread() As FarPoint.Win.Spread.FpSpread
        Try
            For Each c As Control In pnlContent.Controls
                Dim sp = TryCast(c, FarPoint.Win.Spread.FpSpread)
                If sp IsNot Nothing AndAlso sp IsNot fpSisu Then Return sp
            Next
            For Each c As Control In pnlContent.Controls
                Dim sp = TryCast(c, FarPoint.Win.Spread.FpSpread)
                If sp IsNot Nothing AndAlso sp.Visible Then Return sp
            Next
        Catch
        End Try
        Return Nothing
    End Function

    Private Sub SisuPreviewForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' 타이틀바 드래그로 폼 이동
        AddHandler pnlHeader.MouseDown, AddressOf OnHeaderMouseDown
        AddHandler pnlHeader.MouseMove, AddressOf OnHeaderMouseMove
        AddHandler lblTitle.MouseDown, AddressOf OnHeaderMouseDown
        AddHandler lblTitle.MouseMove, AddressOf OnHeaderMouseMove
        AddHandler btnToggle.MouseEnter, AddressOf OnToggleHoverEnter
        AddHandler btnToggle.MouseLeave, AddressOf OnToggleHoverLeave
        ' 헤더바 클릭 = 전체/슬림 토글 (드래그는 제외)
        AddHandler pnlHeader.MouseUp, AddressOf OnHeaderClickToggle
        AddHandler lblTitle.MouseUp, AddressOf OnHeaderClickToggle
    End Sub

    ' ── 초기 펼침 상태 ──
    Private _expanded As Boolean = True
    Private _expandedHeight As Integer = 345
    Private _slim As Boolean = True   '슬림 모드: 선택 학기의 요약 행만 표시 — 기본
    Private _lastScale As Single = 0.0F   '마지막으로 측정한 열폭 표시 배율

    ' 전담/비교과 시수를 사이드 라벨에 표시
    '  - 캡션 + 값
    Public Sub SetOverlayHours(jeondamText As String, bigyoText As String)
        Try
            Dim jd = If(jeondamText, "").Trim
            Dim bg = If(bigyoText, "").Trim
            If jd = "" Then jd = "0시간"
            If bg = "" Then bg = "0시간"
            ' 전담시수 설명 줄바꿈
            lblOverlayJeondam.Text = jd.Replace(" (", vbCrLf & "(")
            lblOverlayBigyo.Text = bg
            ' 창체시수 블록 패널은 기본 숨김
            pnlOverlayHours.Visible = False
            RelayoutOverlay()
            ' 스프레드(DockStyle.Fill)를 최전면으로
            For Each c As Control In pnlContent.Controls
                If c IsNot pnlOverlayHours AndAlso c.Dock = DockStyle.Fill Then c.BringToFront()
            Next
            pnlOverlayHours.SendToBack()
            AutoFitSize(FindVisibleSpread())
        Catch
        End Try
    End Sub

    '창체시수 Public 진입점 — 빈 문자열이면 창체 라벨 숨김
    Public Sub SetChangcheHours(text As String)
        Try
            Dim v = If(text, "").Trim
            lblOverlayChangCap.Visible = (v <> "")
            lblOverlayChang.Visible = (v <> "")
            lblOverlayChang.Text = v
            RelayoutOverlay()
        Catch
        End Try
    End Sub

    '[검증용] 창체블록 가시/내용 + 슬림 상태
    Friend Function ChangBlockInfo() As String
        Try
            Return "Visible=" & lblOverlayChang.Visible.ToString & " Text=[" & If(lblOverlayChang.Text, "").Replace(vbCrLf, " / ") & "] 슬림=" & _slim.ToString & " 보기학기=" & _viewHakki & " 슬림첫행=" & SlimFirstRow.ToString
        Catch
            Return "?"
        End Try
    End Function

    ' 슬림 모드가 아닐 때만 전담시수/비교과시수 블록 표시.
    ' 슬림 모드에서는 사이드의 요약 라벨 하나에 "전담 xx  ·  비교과 xx" 로 합쳐 표시.
    Private Sub RelayoutOverlay()
        Try
            Dim full As Boolean = Not _slim

            lblOverlayJeondamCap.Visible = full
            lblOverlayJeondam.Visible = full
            lblOverlayBigyoCap.Visible = full
            lblOverlayBigyo.Visible = full

            lblSideSummary.Visible = _slim
            If _slim Then
                lblSideSummary.Text = "전담 " & lblOverlayJeondam.Text.Replace(vbCrLf, " ") & "  ·  비교과 " & lblOverlayBigyo.Text
            Else
                ' 창체(보일 때만) → 전담 → 비교과 순으로 겹치지 않게 재배치
                Dim y As Integer = 48
                If lblOverlayChang.Visible Then
                    lblOverlayChangCap.Top = y
                    lblOverlayChang.Top = y + 22
                    y = lblOverlayChang.Bottom + 18
                End If
                lblOverlayJeondamCap.Top = y
                lblOverlayJeondam.Top = y + 22
                y = lblOverlayJeondam.Bottom + 18
                lblOverlayBigyoCap.Top = y
                lblOverlayBigyo.Top = y + 22
            End If
        Catch
        End Try
    End Sub

    ' ── 크기 자동조절: 폭=보이는 열 합계, 높이=보이는 행 합계
    Public Sub AutoFitSize(Optional targetSpread As FarPoint.Win.Spread.FpSpread = Nothing)
        Try
            ' Rows are shown or hidden first, because the height sum reads row visibility.
            ApplySlimRows()
            UpdateToggleText()
            Dim wa As Rectangle = Screen.FromControl(Me).WorkingArea
            Dim sp As FarPoint.Win.Spread.FpSpread = If(targetSpread, FindVisibleSpread())
            If sp Is Nothing Then sp = fpSisu

            Dim totalW As Integer = 0
            Dim neededH As Integer = 0
            Dim lastSimple As Boolean = False

            If sp IsNot Nothing AndAlso sp.Sheets.Count > 0 AndAlso sp.ActiveSheet IsNot Nothing Then
                Dim ss = sp.ActiveSheet

                ' 높이 = 보이는 행 모두 + 여백
                neededH = 39
                Dim rc As Integer
                For rc = 0 To ss.RowCount - 1
                    If ss.Rows(rc).Visible Then neededH += CInt(ss.Rows(rc).Height)
                Next

                ' 스프레드 스크롤바 없이: 뷰포트를 맨 위로 두고 마지막 보이는 행의 아래끝에 맞춰 폼 높이 보정
                lastSimple = False
                Try
                    Try
                        ' The viewport goes to the top row so the cell rectangle below is measured
                        ' from the first row, not from a scrolled position.
                        sp.SetViewportTopRow(0, 0, False)
                    Catch
                    End Try
                    Dim vr As Integer = -1, vc As Integer = -1
                    Dim rr As Integer
                    For rr = ss.RowCount - 1 To 0 Step -1
                        If ss.Rows(rr).Visible Then vr = rr : Exit For
                    Next
                    Dim cc As Integer
                    For cc = 0 To ss.ColumnCount - 1
                        If ss.Columns(cc).Visible Then vc = cc : Exit For
                    Next
                    ' Only in the full, expanded view is the height taken from the real cell
                    ' position instead of the row sum. The form grows or shrinks by the gap
                    ' between the last visible row's bottom (+4) and the spread's client height.
                    ' Example: form 345, row bottom 300, client 277 gives 345 + 27 = 372.
                    If vr >= 0 AndAlso vc >= 0 AndAlso _expanded AndAlso Not _slim AndAlso sp.ClientSize.Height > 40 Then  '슬림에선 이 보정 생략
                        Dim cellRect = sp.GetCellRectangle(0, 0, vr, vc)    'GetCellRectangle 은 클라이언트 좌표 → sp.ClientSize 와 직접 비교 가능
                        If cellRect.Height > 0 AndAlso cellRect.Bottom > 40 Then
                            neededH = Me.Height + (cellRect.Bottom + 4 - sp.ClientSize.Height)   '마지막 행 아래끝 + 4px 여유까지 보이도록
                            lastSimple = True
                        End If
                    End If
                Catch
                End Try

                ' 안전판: 마지막 행 계산 실패/생략 시 +2(테두리)
                If Not lastSimple Then neededH += 2

                ' 스크롤바 확실히 제거
                Try
                    sp.VerticalScrollBarPolicy = FarPoint.Win.Spread.ScrollBarPolicy.Never
                Catch
                End Try

                ' 폭 = 여백 + 행헤더(+40px) + 각 열(현재 설정 열폭)
                totalW = 8
                If ss.RowHeaderVisible Then totalW += 40
                Dim ci As Integer
                For ci = 0 To ss.ColumnCount - 1
                    If ss.Columns(ci).Visible Then totalW += CInt(ss.Columns(ci).Width)
                Next

                ' 모니터 배율 반영: 첫 보이는 열의 실제 표시폭을 측정해 폭 합계를 보정
                Try
                    Dim measured As Boolean = False
                    For ci = 0 To ss.ColumnCount - 1
                        ' Only the first visible column wider than 20 is tried. The loop stops
                        ' there even when its measurement is rejected.
                        If ss.Columns(ci).Visible AndAlso ss.Columns(ci).Width > 20 Then
                            Dim rcw = sp.GetCellRectangle(0, 0, 0, ci).Width
                            If rcw > 0 Then
                                ' Ratio of drawn width to set width. Example: set 60, drawn 75
                                ' gives 1.25, so a total of 808 becomes 1010. Ratios outside
                                ' 0.4–3.0 are ignored, and the last good scale is reused instead.
                                Dim ratio As Single = CSng(rcw) / CSng(ss.Columns(ci).Width)
                                If ratio >= 0.4F AndAlso ratio <= 3.0F Then
                                    totalW = CInt(totalW * ratio)
                                    _lastScale = ratio
                                    measured = True
                                End If
                            End If
                            Exit For
                        End If
                    Next
                    If Not measured AndAlso _lastScale > 0.0F Then
                        '측정 불가 시: 마지막 측정한 실제 스케일 재사용
                        totalW = CInt(totalW * _lastScale)
                    End If
                Catch
                End Try

                ' 행 합산 높이도 측정된 배율에 비례 보정. 배율 1.0이면 영향 없음.
                If Not lastSimple AndAlso _lastScale > 0.0F AndAlso Math.Abs(_lastScale - 1.0F) > 0.01F Then
                    ' This undoes the +2 border added above, scales the row sum, then adds 4.
                    ' Example: 302 at scale 1.25 gives 300 × 1.25 + 4 = 379. It is skipped when
                    ' the height came from the measured cell, which is already in screen pixels.
                    neededH = CInt((neededH - 2) * _lastScale) + 4
                End If

            End If

            ' 폭·높이 하한/상한
            If totalW < 200 OrElse totalW > wa.Width - 80 Then totalW = Math.Min(880, wa.Width - 80)
            If neededH < 60 Then neededH = If(_slim, 96, 320)   '슬림: 제목+우측 요약 라벨 수용
            ' This cap comes before the side-banner minimum below, so that minimum can still raise
            ' the height past half the screen.
            neededH = Math.Min(neededH, CInt(wa.Height * 0.5))   '근무영역(작업표시줄 제외)의 50%까지

            Dim overlayW As Integer = 0
            If pnlOverlayHours IsNot Nothing AndAlso pnlOverlayHours.Visible Then
                ' 시수 블록이 보이면: 스프레드 너비의 2/10 이상(최소 200) 확보
                overlayW = Math.Max(CInt(totalW * 0.2), 200)
                pnlOverlayHours.Width = overlayW
            End If
            Dim sideW As Integer = 0
            If pnlSideBtns IsNot Nothing AndAlso pnlSideBtns.Visible Then
                sideW = pnlSideBtns.Width   '사이드 버튼 영역 너비
                ' The side banner needs at least 96 pixels in slim and 202 in full, even when the
                ' sheet is shorter.
                neededH = Math.Max(neededH, If(_slim, 96, 202))   '사이드 버튼 배너가 잘리지 않는 최소 높이
            End If
            ' The 37 is taken off only on the summed path. The measured path starts from
            ' Me.Height, which already lacks the hidden header.
            If Not lastSimple AndAlso pnlHeader IsNot Nothing AndAlso Not pnlHeader.Visible Then neededH -= 37   '헤더바가 숨겨진 만큼 폼 높이 보정
            Dim totalDesiredW As Integer = totalW + overlayW + sideW
            Dim finalW As Integer = Math.Min(totalDesiredW, wa.Width - 40)
            '호스트가 최대 폭을 지정했으면 그 폭(최소 MIN_FOLLOW_W)을 상한으로
            If MaxAllowedWidth > 0 Then finalW = Math.Min(finalW, Math.Max(MaxAllowedWidth, MIN_FOLLOW_W))
            '필요 폭보다 좁게 마무리되면 가로 스크롤바가 생기므로 그 높이(+2)만큼 폼 높이에 반영
            If finalW < totalW + overlayW + sideW Then neededH += SystemInformation.HorizontalScrollBarHeight + 2
            If _expanded Then
                Me.Size = New Size(finalW, neededH)
            Else
                ' While collapsed, the computed height is kept for later and the form shows only
                ' the 37-pixel bar.
                _expandedHeight = neededH
                Me.Size = New Size(finalW, 37)
            End If
        Catch
        End Try
    End Sub

    Private Sub btnToggle_Click(sender As Object, e As EventArgs) Handles btnToggle.Click
        ToggleSlim()
    End Sub

    '전체 ↔ 슬림 토글 버튼 문구
    Private Sub UpdateToggleText()
        Try
            btnToggle.Text = If(_slim, "▼ 전체", "▲ 슬림")
        Catch
        End Try
    End Sub

    '헤더바 클릭 토글: 드래그(창 이동)로 인식된 경우는 제외하고, 실제 클릭일 때만 토글
    Private _pressPt As Point = Point.Empty
    Private Sub OnHeaderClickToggle(sender As Object, e As MouseEventArgs)
        If e.Button <> MouseButtons.Left Then Exit Sub
        ' A release more than 4 screen pixels from the press counts as a drag and does not toggle.
        If _pressPt <> Point.Empty AndAlso (Math.Abs(Cursor.Position.X - _pressPt.X) > 4 OrElse Math.Abs(Cursor.Position.Y - _pressPt.Y) > 4) Then Exit Sub
        ToggleSlim()
    End Sub

    '외부(호스트) 요청 — 슬림 상태 강제 + 적용/오토핏 (현재 상태 무시)
    Public Sub EnsureSlim()
        ' This re-applies the rows and refits even when the form is already slim.
        _slim = True
        ApplySlimRows()
        AutoFitSize(FindVisibleSpread())
        UpdateToggleText()
    End Sub

    Public Sub ToggleSlim()
        _slim = Not _slim
        ApplySlimRows()
        AutoFitSize(FindVisibleSpread())
        UpdateToggleText()
    End Sub

    '슬림: 행 1~10 중 SlimFirstRow 부터 3행만 표시
    '전체: 행 1~10 모두 표시.
    Private Sub ApplySlimRows()
        Try
            Dim sp = FindVisibleSpread()
            If sp Is Nothing OrElse sp.Sheets.Count = 0 OrElse sp.ActiveSheet Is Nothing Then Exit Sub
            Dim ss = sp.ActiveSheet
            Dim f As Integer = SlimFirstRow
            ' Only rows 1 to 10 are touched; row 0 keeps whatever visibility it has. Slim shows
            ' three rows from the first row: 1–3, 4–6 or 7–9. Row 10 is hidden in slim.
            Dim last As Integer = Math.Min(10, ss.RowCount - 1)
            For r As Integer = 1 To last
                If _slim Then
                    ss.Rows(r).Visible = (r >= f AndAlso r <= f + 2)
                Else
                    ss.Rows(r).Visible = True
                End If
            Next
            RelayoutOverlay()
            '[진단 전용 — EASYEDU_SISUSHOT=1 일 때만] 행가시 변경 직후 기록
            If Environment.GetEnvironmentVariable("EASYEDU_SISUSHOT") = "1" Then
                Try
                    IO.File.AppendAllText("sisu_apply_dbg.log", DateTime.Now.ToString("HH:mm:ss.fff") & " slim=" & _slim.ToString & " 학기=" & _viewHakki & " 첫행=" & f.ToString & " sp=" & sp.Name & " r1visAfter=" & ss.Rows(1).Visible.ToString & vbCrLf)
                Catch
                End Try
            End If
        Catch
        End Try
    End Sub

    ' ── 토글 버튼 hover 색 ──
    Private ReadOnly _btnNormalBg As Color = Color.Black
    Private ReadOnly _btnHoverBg As Color = Color.FromArgb(60, 60, 60)
    Private Sub OnToggleHoverEnter()
        btnToggle.BackColor = _btnHoverBg
    End Sub
    Private Sub OnToggleHoverLeave()
        btnToggle.BackColor = _btnNormalBg
    End Sub

    Private Sub btnX_Click(sender As Object, e As EventArgs) Handles btnX.Click
        RaiseEvent CloseRequested()
        ' The form is hidden rather than closed so the same instance, with its sheet contents, can
        ' be shown again. The event is raised before hiding.
        Me.Hide()   ' 닫지 않고 숨김 → 서식/수정 내용 유지 (동일 폼 재사용)
    End Sub

#Region "드래그 이동 / 위치 저장 / 파일"

    ' ── 더블클릭: 전체/슬림 토글 ──
    Private Sub OnHeaderDoubleClick(sender As Object, e As EventArgs)
        btnToggle_Click(btnToggle, EventArgs.Empty)
    End Sub

    ' ── 창 이동: 헤더바 드래그 ──
    Private _dragOffset As Point
    Private Sub OnHeaderMouseDown(sender As Object, e As MouseEventArgs)
        _pressPt = Cursor.Position
        If e.Button = MouseButtons.Left Then _dragOffset = e.Location
    End Sub
    Private Sub OnHeaderMouseMove(sender As Object, e As MouseEventArgs)
        ' When embedded, the host places the form, so header drags never move it.
        If Embedded Then Exit Sub   ' 호스트에 끼워 넣은 상태 – 호스트가 배치
        If e.Button = MouseButtons.Left Then
            Me.Location = New Point(Me.Left + e.X - _dragOffset.X,
                                    Me.Top + e.Y - _dragOffset.Y)
        End If
    End Sub

    ' ── 위치 영속 (다음 실행에도 같은 자리) ──
    Public Sub SavePosition()
        Try
            Dim RegPath As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            My.Computer.Registry.SetValue(RegPath, "SisuLeft", Me.Left)
            My.Computer.Registry.SetValue(RegPath, "SisuTop", Me.Top)
        Catch
        End Try
    End Sub

    Public Sub RestorePosition()
        Try
            Dim RegPath As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings"
            Dim x As Integer = CInt(If(My.Computer.Registry.GetValue(RegPath, "SisuLeft", -1), -1))
            Dim y As Integer = CInt(If(My.Computer.Registry.GetValue(RegPath, "SisuTop", -1), -1))
            ' The default of -1 means nothing was saved. Any negative saved coordinate is also not
            ' restored.
            If x >= 0 AndAlso y >= 0 Then Me.Location = New Point(x, y)
        Catch
        End Try
    End Sub

    Public Sub SaveSs9(filePath As String)
        Try
            fpSisu.Save(filePath, False)
        Catch
        End Try
    End Sub

    Public Function LoadSs9(filePath As String) As Boolean
        Try
            ' A missing file returns False and leaves the sheet unchanged. An open error also
            ' returns False.
            If IO.File.Exists(filePath) Then
                fpSisu.Open(filePath)
                Return True
            End If
        Catch
        End Try
        Return False
    End Function
#End Region
End Class
End Namespace
