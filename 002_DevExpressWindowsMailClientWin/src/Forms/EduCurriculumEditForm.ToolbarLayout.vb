Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread
Imports System.Collections.Generic
Imports System.Text

Namespace Forms
Partial Public Class EduCurriculumEditForm
    Inherits EduXtraForm

    '============================================================
    ' [2026-07-08] 접이식 플로팅 도구 바 (Q3)
    '   - 별도 Form으로 띄움 → 시간표 깜빡임 방지(= 비고 수식편집기 방식)
    '   - 화면 우측에 뜨고 본폼 이동/크기 변경에 따라 따라감
    '   - 캡션 드래그로 이동, ▼ 접기/펼치기(레지스트리 저장)
    '============================================================

    ' 폼이 열려 있는 동안 도구 바를 주기적으로 앞으로 가져오는 타이머
    Private WithEvents toolFrontTimer As System.Windows.Forms.Timer

    ' 컨트롤

    ' 폼이 화면에 그려진 직후 — 포커스 사각선 정리
    Private Sub Edu_KillFocusRectOnShown() Handles Me.Shown
        ' Each call has its own Try, so a failure on the main form does not skip the tool bar.
        Try
            DevExpress.WindowsMailClient.Win.Utils.Utils.KillButtonFocusRect(Me)
        Catch
        End Try
        Try
            If toolForm IsNot Nothing Then DevExpress.WindowsMailClient.Win.Utils.Utils.KillButtonFocusRect(toolForm)
        Catch
        End Try

        TimeLog("── 화면에 뜸(Shown 끝)")
    End Sub

    '============================================================
    ' [2026-07-22] 편집 바 배치 + 플로팅 도구 바 표시 — 폼이 화면에 그려진 뒤로 분리
    '   (지연 캐시 단계에서 떼어냄 → "화면에 뜸"이 즉시 찍히도록)
    '============================================================
    Private Sub ShowFloatingToolbar() Handles Me.Shown
        TimeLog("Shown> 편집 바 배치 시작")
        Try
            MoveBottomBarToFoot()    ' 편집 바 버튼 정렬
        Catch
        End Try
        ' 레이아웃이 안정된 뒤(0.9초 후) 편집바 버튼을 한 번 더 배치
        Try
            ' This is a one-shot timer. It stops and disposes itself on its first Tick, so
            ' LayoutBottomBarCenter runs once, 900 ms after Shown, on the UI thread.
            Dim tk As New System.Windows.Forms.Timer() With {.Interval = 900}
            AddHandler tk.Tick, Sub()
                                    tk.Stop()
                                    tk.Dispose()
                                    LayoutBottomBarCenter()
                                End Sub
            tk.Start()
        Catch
        End Try
        TimeLog("Shown> 편집 바 배치 끝")

        ' [2026-07-21] 우클릭 '적용 가능 과목 표시' 데이터 — 폼이 화면에 그려진 뒤 1회 예열
        Try
            PrewarmRelAreaData()
        Catch
        End Try

        ' This exits before toolShown is set, so in view-only mode toolShown stays False and
        ' SetToolHidden never shows the bar.
        If isViewOnly Then Exit Sub      ' 보기 전용(다른 학교 자료)은 도구 바 없음
        If toolForm Is Nothing OrElse toolShown Then Exit Sub
        ' toolShown is set before the toolHidden check. A bar hidden at startup therefore still
        ' counts as shown, and SetToolHidden(False) can display it later.
        toolShown = True
        If toolHidden Then Exit Sub       ' 숨김 상태면 띄우지 않음

        Try
            ' 이전 세션에서 사용자가 옮겨둔 위치가 화면 밖이면 처음 위치로 복귀
            If toolUserMoved Then
                Dim scr = Screen.FromControl(Me)
                Dim probe = New System.Drawing.Point(toolForm.Left + 20, toolForm.Top + 20)
                ' The probe point is 20 px inside the bar's top-left corner and is checked only
                ' against the screen holding the main form. If it falls outside, the bar goes back
                ' to following the form.
                If Not scr.Bounds.Contains(probe) Then toolUserMoved = False
            End If

            ' As an owned form, the bar stays above the main form and is minimized and closed with
            ' it.
            toolForm.Show(Me)    ' 본폼을 소유자로 표시
            TrackToolbar()
            toolForm.BringToFront()

            ' 주기적으로 도구 바를 본폼 위로 다시 가져오는 타이머
            toolFrontTimer = New System.Windows.Forms.Timer()
            toolFrontTimer.Interval = 700
            AddHandler toolFrontTimer.Tick, Sub() BringToolFormToFront()
            toolFrontTimer.Start()
        Catch
        End Try
    End Sub

    ' 본폼 위치/크기 변경 시 도구 바를 본폼 우상단 근처에 따라 배치(사용자가 옮겼으면 멈춤)
    Private Sub TrackToolbar() Handles Me.Move, Me.Resize
        If toolForm Is Nothing OrElse Not toolShown OrElse toolUserMoved Then Exit Sub
        Try
            Dim r = RectangleToScreen(ClientRectangle)   ' 본폼 클라이언트 영역(화면 좌표)
            ' The bar sits 24 px inside the right edge of the client area and 150 px below its
            ' top.
            toolForm.Location = New System.Drawing.Point(r.Right - toolForm.Width - 24, r.Top + 150)
        Catch
        End Try
    End Sub

    ' ── 캡션 드래그로 이동 ──
    Private Sub ToolCaption_MouseDown(sender As Object, e As MouseEventArgs)
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            toolDragging = True
            ' This is the cursor's offset from the bar's top-left in screen coordinates. It keeps
            ' the grab point under the cursor while moving.
            toolDragOffset = New Point(System.Windows.Forms.Cursor.Position.X - toolForm.Left, System.Windows.Forms.Cursor.Position.Y - toolForm.Top)
        End If
    End Sub
    Private Sub ToolCaption_MouseMove(sender As Object, e As MouseEventArgs)
        If toolDragging Then
            toolForm.Location = New Point(System.Windows.Forms.Cursor.Position.X - toolDragOffset.X, System.Windows.Forms.Cursor.Position.Y - toolDragOffset.Y)
        End If
    End Sub
    Private Sub ToolCaption_MouseUp(sender As Object, e As MouseEventArgs)
        If toolDragging Then
            toolDragging = False
            ' Once set, following stops for the rest of the session. Only the off-screen check on
            ' Shown clears it.
            toolUserMoved = True   ' 사용자가 옮겼으므로 본폼 따라가기 중지
        End If
    End Sub

    ' ── ▼ 접기/펼치기 버튼 ──
    Private Sub OnToolCollapseToggle(sender As Object, e As EventArgs) Handles toolCollapseBtn.Click
        SetToolCollapsed(Not toolCollapsed, True)
    End Sub
    Private Sub SetToolCollapsed(ByVal collapsed As Boolean, ByVal save As Boolean)
        If toolForm Is Nothing OrElse toolFlow Is Nothing Then Exit Sub
        toolCollapsed = collapsed
        Try
            If collapsed Then
                ' The height is remembered only while expanded. Collapsing an already collapsed
                ' bar therefore never stores the caption height.
                If toolForm.Height > toolCaption.Height Then toolExpandedHeight = toolForm.Height
                toolFlow.Visible = False
                toolForm.Height = toolCaption.Height
                toolCollapseBtn.Text = "▼ 펼치기"
            Else
                ' Uses at least 400 px, which also covers a stored height of 0.
                toolForm.Height = Math.Max(toolExpandedHeight, 400)
                toolFlow.Visible = True
                toolCollapseBtn.Text = "▲ 접기"
            End If
            ' With save = False the state is applied without writing the registry. Stored values
            ' are 1 or 0.
            If save Then My.Computer.Registry.SetValue(ToolRK, "EduToolCollapsed", If(collapsed, 1, 0))
        Catch
        End Try
    End Sub

    ' ── 도구 바 전체 숨김 토글(편집바 오른쪽 '도구' 버튼) ──
    Private Sub OnToolHiddenToggle(sender As Object, e As EventArgs) Handles btn도구토글.Click
        SetToolHidden(Not toolHidden, True)
    End Sub
    Private Sub SetToolHidden(ByVal hidden As Boolean, ByVal save As Boolean)
        toolHidden = hidden
        Try
            If toolForm IsNot Nothing Then
                If hidden Then
                    toolForm.Hide()
                Else
                    If toolShown Then
                        toolForm.Show(Me)
                        TrackToolbar()
                        toolForm.BringToFront()
                    End If
                End If
            End If
            If btn도구토글 IsNot Nothing Then btn도구토글.Text = If(hidden, "도구 ▲", "도구 ▼")
            If save Then My.Computer.Registry.SetValue(ToolRK, "EduToolHidden", If(hidden, 1, 0))
        Catch
        End Try
    End Sub

    ' 편집바 버튼 배치
    '   - topFlowBar(버튼 묶음)가 있으면 줄 수를 계산해 줄바꿈 여부와 편집바 높이를 맞춤
    '   - topFlowBar 없는 구버전은 버튼을 직접 가로로 배치
    Private Sub LayoutBottomBarCenter() Handles buttonPanel.Resize
        Try
            ' Skips when the panel has no width, for example while minimized.
            If buttonPanel Is Nothing OrElse buttonPanel.ClientSize.Width <= 0 Then Exit Sub

            ' ── topFlowBar(버튼 묶음) 배치 ──
            If topFlowBar IsNot Nothing Then
                ' Setting buttonPanel.Height raises buttonPanel.Resize, which runs this same
                ' method again. The flag stops that nested call from redoing the line count. It is
                ' cleared after the inner Try even when that block throws, because the Catch
                ' swallows the error.
                If Not _바재배치중 Then  ' 높이 변경 Resize로 인한 재진입 방지
                    _바재배치중 = True
                    Try
                        ' 버튼 묶음 전체 너비(한 줄일 때)
                        Dim 전폭 = topFlowBar.Padding.Horizontal
                        For Each c As Control In topFlowBar.Controls
                            If c.Visible Then 전폭 += c.Width + c.Margin.Horizontal
                        Next
                        ' 도구토글이 편집바 안에 있으면 그 앞까지만 사용 가능
                        Dim 가능폭 = topFlowBar.ClientSize.Width
                        ' Only when the toggle sits directly in buttonPanel is its Left in the
                        ' same coordinates as the bar's width. Otherwise the full width of
                        ' topFlowBar is used.
                        If btn도구토글 IsNot Nothing AndAlso btn도구토글.Visible AndAlso btn도구토글.Parent Is buttonPanel Then
                            가능폭 = Math.Min(가능폭, btn도구토글.Left - 4)
                        End If
                        Dim 줄수 As Integer = 1
                        ' Example: buttons need 전폭 = 900 px and 가능폭 = 400 px, so Ceiling(2.25)
                        ' gives 3 lines. At 50 px or less of usable width the count stays at 1, so
                        ' a near-zero width never yields a huge line count.
                        If 가능폭 > 50 Then 줄수 = Math.Max(1, CInt(Math.Ceiling(전폭 / 가능폭)))
                        ' 2줄 이상이면 래핑 허용(넘치는 버튼을 다음 줄로)
                        Dim 줄바꿈 = (줄수 > 1)
                        If topFlowBar.WrapContents <> 줄바꿈 Then topFlowBar.WrapContents = 줄바꿈
                        ' 편집바 높이를 줄 수에 맞춤 — 1줄 50px, 추가 줄마다 36px
                        Dim 높이 As Integer = 50 + (줄수 - 1) * 36
                        ' Height is 50 px for the first line and 36 px for each extra line. For
                        ' the 3-line example that is 50 + 2 × 36 = 122.
                        If buttonPanel.Height <> 높이 Then buttonPanel.Height = 높이
                    Catch
                    End Try
                    _바재배치중 = False
                End If

                ' 묶음(=topFlowBar) 좌측 여백 12 고정
                Dim p = topFlowBar.Padding
                ' Padding is only rewritten when it differs, so the log entry is written once per
                ' change rather than on every resize.
                If p.Left <> 12 Then
                    topFlowBar.Padding = New System.Windows.Forms.Padding(12, p.Top, p.Right, p.Bottom)
                    Try
                        Dim lp = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130perf.log")
                        System.IO.File.AppendAllText(lp, DateTime.Now.ToString("HH:mm:ss ") & "[편집바버튼] 좌측 앵커 적용 (패딩 " & p.Left & "→12, 패널폭 " & topFlowBar.ClientSize.Width & ")" & Environment.NewLine, System.Text.Encoding.UTF8)
                    Catch
                    End Try
                End If
                ' When topFlowBar exists, the per-button layout below never runs.
                Exit Sub
            End If

            ' topFlowBar 없는 구버전 배치 — 보이는 편집바 버튼을 왼쪽부터 차례로 놓고 세로 가운데 정렬
            Dim items As Control() = {
                btn입력, btn삭제, btn위로, btn아래로,
                btn차시정렬, btn고정시간, btn고정해제, btn고정보기, btn저장적용,
                btnFontDown, btnFontUp,
                chk축소, chk관련영역시수
            }
            ' The left margin of 12 is added in the second pass. After a group-end button the gap
            ' is 26 instead of 8.
            Dim 누적X As Integer = 0              ' 누적 X(좌측 여백은 아래에서 더함)
            Dim barH As Integer = buttonPanel.ClientSize.Height

            For Each c As Control In items
                If c Is Nothing OrElse Not c.Visible Then Continue For
                ' Buttons hosted by another parent are left where they are and appear in the log
                ' as skipped.
                If c.Parent IsNot buttonPanel Then Continue For

                ' 세로 중앙: 바 높이 중앙에 정렬
                c.Top = Math.Max(2, (barH - c.Height) \ 2)
                ' 가로 누적 배치 — 기본 간격(8), 그룹 끝 버튼 뒤에는 26
                c.Left = 누적X
                Dim hg As Integer = If(c Is btn차시정렬 OrElse c Is btn고정보기 OrElse c Is btn저장적용 OrElse c Is btnFontUp, 26, 8)
                누적X = 누적X + c.Width + hg
            Next

            Dim 묶음폭 As Integer = Math.Max(0, 누적X - 8)       ' 마지막 간격 제외
            Dim 우측끝 As Integer = buttonPanel.ClientSize.Width
            If btn도구토글 IsNot Nothing AndAlso btn도구토글.Visible Then
                우측끝 = btn도구토글.Left - 12
            End If
            Dim 시작X2 As Integer = 12    ' 좌측 정렬 여백

            Dim 이동목록 As New List(Of String)
            Dim 빠진목록 As New List(Of String)
            For Each c As Control In items
                If c Is Nothing Then
                    빠진목록.Add("(없음)")
                ElseIf Not c.Visible Then
                    빠진목록.Add(c.Text & "=숨김")
                ElseIf c.Parent IsNot buttonPanel Then
                    빠진목록.Add(c.Text & "=부모" & If(c.Parent Is Nothing, "없음", c.Parent.Name))
                Else
                    c.Left += 시작X2
                    이동목록.Add(c.Text)
                End If
            Next

            Try
                Dim lp = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130perf.log")
                System.IO.File.AppendAllText(lp, DateTime.Now.ToString("HH:mm:ss ") & "[편집바버튼] 배치 " & 이동목록.Count & "개: " & String.Join(", ", 이동목록) & "  / 빠짐: " & String.Join(", ", 빠진목록) & "  (묶음폭 " & 묶음폭 & " 시작 " & 시작X2 & " 패널폭 " & buttonPanel.ClientSize.Width & ")" & Environment.NewLine, System.Text.Encoding.UTF8)
            Catch
            End Try
        Catch ex As Exception
            ' 배치 예외 무시
        End Try
    End Sub

    Private Sub KeepBottomBarDocked() Handles Me.Resize
        ' 창 크기 변경 시 편집바 버튼 재배치
        Try
            ' Resize can fire before the window handle exists. Layout is skipped then.
            If buttonPanel Is Nothing OrElse Not Me.IsHandleCreated Then Exit Sub
            LayoutBottomBarCenter()
        Catch
        End Try
    End Sub

    ' [편집바배치] 편집바 버튼 정렬(하단 Dock은 Designer 설정 유지). 진단 로그 남김.
    Private Sub MoveBottomBarToFoot()
        Dim log As String = ""
        Try
            If buttonPanel Is Nothing OrElse fpSpread Is Nothing Then
                log = "buttonPanel/fpSpread 가 Nothing"
                ' Exit Try jumps to the logging block, so the reason is still logged.
                Exit Try
            End If

            ' ── 버튼 배치만 수행 ──
            LayoutBottomBarCenter()

            log = "가운데 정렬만 수행 — 편집바 Top=" & buttonPanel.Top & " Dock=" & buttonPanel.Dock.ToString() _
                & " Visible=" & buttonPanel.Visible & " / 폼 ClientH=" & Me.ClientSize.Height

        Catch ex As Exception
            log = "예외: " & ex.Message
        End Try
        Try
            Dim lp = System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130perf.log")
            System.IO.File.AppendAllText(lp, DateTime.Now.ToString("HH:mm:ss ") & "[편집바배치] " & log & Environment.NewLine, System.Text.Encoding.UTF8)
        Catch
        End Try
    End Sub

    '============================================================
    ' [2026-07-08] 자료복원 버튼을 폼 상단(headerPanel) 우측에 두고 라벨을 버튼 바로 앞에.
    '   - 라벨이 다른 상단 버튼과 겹칠 때 라벨만 숨김(버튼은 유지)
    '   - 둥근 모서리
    '============================================================
    Private Sub LayoutHeaderRestore() Handles headerPanel.Resize, lbl자료복원.TextChanged
        ' 보기 전용이거나 상단 배치를 쓰지 않으면 건너뜀
        If isViewOnly Then Exit Sub
        If Not restoreInHeader Then Exit Sub
        Try
            ' 오른쪽부터 버튼 → 버튼 → 라벨 순으로 배치
            Dim 라벨w = TextRenderer.MeasureText(lbl자료복원.Text, lbl자료복원.Font).Width + 8
            ' Layout runs right to left with a 12 px margin, two 44×30 buttons 4 px apart, and the
            ' label 8 px before them. Example: width 800 puts the buttons at 744 and 696, and the
            ' label's right edge at 688.
            btn되살리기우.SetBounds(headerPanel.ClientSize.Width - 12 - 44, 3, 44, 30)
            btn되살리기.SetBounds(btn되살리기우.Left - 4 - 44, 3, 44, 30)
            lbl자료복원.SetBounds(btn되살리기.Left - 8 - 라벨w, 3, 라벨w, 30)
            ' 라벨이 다른 상단 버튼을 침범하면 라벨만 숨김(버튼은 유지)
            Dim 침범경계 As Integer = 0
            Try
                If btn관련영역현황 IsNot Nothing AndAlso btn관련영역현황.Visible Then
                    침범경계 = btn관련영역현황.Right
                ElseIf btn다른학교자료 IsNot Nothing AndAlso btn다른학교자료.Visible Then
                    침범경계 = btn다른학교자료.Right
                End If
            Catch
            End Try
            ' The boundary is the right edge of the first visible of the two header buttons. The
            ' label needs 12 px clearance from it. With neither visible the boundary is 0.
            lbl자료복원.Visible = (lbl자료복원.Left >= 침범경계 + 12)
            ' 둥근 모서리
            RoundControl(btn되살리기, 8)
            RoundControl(btn되살리기우, 8)
        Catch
        End Try
    End Sub



    Private Sub SetupRelatedAreaCombos()
        If fpSpread.Sheets.Count = 0 Then Exit Sub
        Dim sv As SheetView = fpSpread.ActiveSheet

        ' [2026-07-04] 콤보 항목 출처를 항상 AppDB(영역-학교급 데이터)로 통일한다.
        ' (개정 '번호 (학교급) 영역' 형식, 지도서/평정표 양식 공용 — 하드코드 제거)
        If AppSettings.gRelatedAreasWithCode Is Nothing OrElse AppSettings.gRelatedAreasWithCode.Count = 0 Then
            ' The areas are loaded only when the list is null or empty, and a failed load is
            ' ignored. The combos then hold only the blank entry.
            Try : AppSettings.LoadRelatedAreas() : Catch : End Try
        End If

        ' The leading "" entry lets a cell be set back to empty.
        Dim emptyList As New List(Of String) From {""}
        If AppSettings.gRelatedAreasWithCode IsNot Nothing Then emptyList.AddRange(AppSettings.gRelatedAreasWithCode)

        ' 목록의 과목이면 10,11,12열, 그 외이면 41,42,43열에 콤보박스 설정
        Dim tcols As Integer() = If(Array.IndexOf({"종", "창", "자", "동", "봉", "진", "정", "입", "보", "한", "독", "환", "외", "안", "인", "문"}, currentSubject) >= 0,
                                   New Integer() {10, 11, 12},
                                   New Integer() {41, 42, 43})

        For Each tCol As Integer In tcols
            ' Target columns past ColumnCount are skipped without error.
            If tCol < sv.ColumnCount Then
                Dim combo관련영역 As New FarPoint.Win.Spread.CellType.ComboBoxCellType
                combo관련영역.Items = emptyList.ToArray
                ' Editable lets users type values that are not in the list.
                combo관련영역.Editable = True
                combo관련영역.MaxDrop = 20
                sv.Columns(tCol).CellType = combo관련영역
            End If
        Next
    End Sub

    '============================================================
    ' [2026-07-23] 통합교과 자료추가 안내용 — 차시영역이나 키워드가 있는데 주제가 빈 행 목록
    '   (행사 행 제외, 8줄 넘으면 생략 표시)
    '   반환 리스트: "  · (행 이름 또는 행번호)  (키워드, 없으면 차시영역)" / 첫빈행: 첫 매칭 행번호
    '============================================================
    Private Function 통합교과빈줄(ByRef 첫빈행 As Integer) As List(Of String)
        ' With no sheet or no match, this returns an empty list and 첫빈행 = -1. An exception returns
        ' the rows gathered so far.
        Dim lines As New List(Of String)
        첫빈행 = -1
        Try
            If fpSpread.Sheets.Count = 0 Then Return lines
            Dim wSheet = fpSpread.ActiveSheet
            ' Row 0 is skipped. Column 31 holds the zone, 24 the keyword, 22 the event marker and
            ' 29 the topic.
            For wr As Integer = 1 To wSheet.RowCount - 1
                Dim wZone As String = SafeGet(wSheet, wr, 31).Trim()
                Dim wKey As String = SafeGet(wSheet, wr, 24).Trim()
                If wZone = "" AndAlso wKey = "" Then Continue For         ' 완전 빈 행 제외
                If SafeGet(wSheet, wr, 22).Trim() = "행사" Then Continue For  ' 행사 행 제외
                If SafeGet(wSheet, wr, 29).Trim() = "" Then
                    If 첫빈행 < 0 Then 첫빈행 = wr
                    Dim wNm As String = ""
                    ' Uses the row header label when it is readable, and falls back to "N행".
                    Try : wNm = Convert.ToString(wSheet.RowHeader.Cells(wr, 0).Value) : Catch : End Try
                    lines.Add("  · " & If(wNm = "", (wr & "행"), wNm) & "  " & If(wKey <> "", wKey, wZone))
                    ' At most 8 rows are listed, plus one "…" line. 첫빈행 still holds the first
                    ' match.
                    If lines.Count >= 8 Then lines.Add("  · …") : Exit For      ' 길어지면 생략
                End If
            Next
        Catch
        End Try
        Return lines
    End Function

End Class
End Namespace
