'==============================================================
' EduSuggestChip
'  지정된 창 우하단 「💡 질문·건의」 버튼. 클릭 = 건의/질문 접수창
'  (EasyEduChat room:suggest, 1:1로 주고받음).
'==============================================================
Imports System.Drawing.Drawing2D     ' 둥근모서리 GraphicsPath

Namespace Forms

    ''' <summary>
    ''' Attach builds the chip and is the only member that does so. It picks a host (a bottom band
    ''' or the form itself), places the button clear of other controls, and wires the click to
    ''' LaunchSuggest. LaunchSuggest first stores the chat identity in the registry through
    ''' WriteChatIdentity, then starts the chat program.
    ''' </summary>
    Friend Module EduSuggestChip

        ''' <summary>
        ''' The same name marks the button and is used to detect it, so calling Attach again on a
        ''' form that already carries a chip returns without adding another.
        ''' </summary>
        Private Const CHIP_NAME As String = "eduSuggestChip"

        ''' 칩 부착 화이트리스트 - 이 명단만.
        Private ReadOnly WHITELIST As New HashSet(Of String)(StringComparer.Ordinal) From {
            "HaksaForm", "GonghyuForm", "SiganpyoAdjustForm", "RelatedAreaForm",
            "HangsaAllForm", "JeondamCurriculumForm", "JeondamBasicTimetableForm", "JeondamYearTimetableForm", "HangsaGradeForm",
            "BasicTimetableForm", "YearTimetableForm", "EduCurriculumEditForm", "SisupyoForm",
            "TallallForm", "WeeklyPlanForm", "WeeklyHorizForm", "WeeklySubjectForm", "WeeklyJeondamForm",
            "FooterContentManageForm"
        }

        Public Sub Attach(f As Form)
            If f Is Nothing OrElse f.IsDisposed Then Return
            ' The match is on the exact runtime type name, compared ordinally, so a derived form
            ' whose class name is not listed gets no chip.
            If Not WHITELIST.Contains(f.GetType().Name) Then Return   '' 화이트리스트 외 창 = 칩 부착없음
            Try
                '' 중복 부착 방지
                For Each c As Control In f.Controls
                    ' FindChild searches each top-level control's whole subtree, so a chip placed
                    ' earlier inside a bottom band is found as well.
                    If c.Name = CHIP_NAME OrElse FindChild(c, CHIP_NAME) IsNot Nothing Then Return
                Next

                Dim chipW As Integer = 132, chipH As Integer = 30
                Dim btn As New Button() With {
                    .Name = CHIP_NAME,
                    .Text = "💡 질문·건의",
                    .Size = New Size(chipW, chipH),
                    .Font = New Font("맑은 고딕", 9.0F, FontStyle.Regular),
                    .FlatStyle = FlatStyle.Flat,
                    .BackColor = Color.FromArgb(44, 62, 95),
                    .ForeColor = Color.White,
                    .TextAlign = ContentAlignment.MiddleCenter,
                    .Cursor = Cursors.Hand,
                    .TabStop = False,
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Right
                }
                btn.FlatAppearance.BorderSize = 0
                btn.FlatAppearance.MouseOverBackColor = Color.FromArgb(60, 84, 128)
                ' The radius chipH \ 2 = 15 gives a corner diameter of 30, equal to the height, so
                ' both ends become half circles.
                btn.Region = New Region(RoundedPath(New Rectangle(0, 0, chipW, chipH), chipH \ 2))   '' 캡슐형
                AddHandler btn.Click, Sub() LaunchSuggest(f)

                '' 바닥밴드가 있으면 그 안에, 없으면 폼 자체에 부착
                Dim bottomBar = FindBottomBar(f)
                ' The two-argument If returns bottomBar unless it is Nothing, in which case it
                ' falls back to the form.
                Dim host As Control = If(bottomBar, CType(f, Control))
                '' 바닥밴드가 어두운색이면 칩이 묻힘 → 밝은 슬레이트로 대조
                Dim hbg As Color = host.BackColor
                ' Brightness is the sum R+G+B, from 0 to 765. A host colour of (30,30,30) sums to
                ' 90 and counts as dark; white sums to 765 and does not.
                Dim darkBar As Boolean = (CInt(hbg.R) + CInt(hbg.G) + CInt(hbg.B)) < 250
                If darkBar Then
                    btn.BackColor = Color.FromArgb(90, 120, 165)
                    btn.FlatAppearance.MouseOverBackColor = Color.FromArgb(108, 140, 188)
                End If
                '' Y = 바닥밴드 세로 중앙, 밴드가 없으면 상단 12
                Dim y As Integer = If(bottomBar IsNot Nothing, Math.Max(2, (host.ClientSize.Height - chipH) \ 2), 12)
                '' X = 오른쪽 끝에서 시작, 겹치는 컨트롤 있으면 왼쪽으로 밀기
                Dim x As Integer = host.ClientSize.Width - chipW - 20
                ' The guard caps the placement passes at 16, so controls that keep pushing the
                ' chip left cannot loop forever.
                Dim guard As Integer = 0
                Dim moved As Boolean
                Do
                    moved = False
                    For Each ctl As Control In host.Controls
                        ' Fill-docked controls cover the whole host and would collide with every
                        ' position, so they are skipped.
                        If ctl Is btn OrElse Not ctl.Visible OrElse ctl.Dock = DockStyle.Fill Then Continue For
                        Dim r = ctl.Bounds
                        '' 칩 y밴드와 겹치고 칩 x(±10)와 겹치면 → 그 왼쪽으로 이동
                        If r.Bottom > y AndAlso r.Top < y + chipH AndAlso
                           r.Right > x - 10 AndAlso r.Left < x + chipW + 10 Then
                            ' Example: host width 800 gives a start x of 648. A control spanning
                            ' 600 to 700 overlaps it, so x becomes min(648, 600-144) = 456.
                            ' Another pass follows because the new spot may hit a different
                            ' control.
                            x = Math.Min(x, r.Left - chipW - 12)
                            moved = True
                        End If
                    Next
                    guard += 1
                Loop While moved AndAlso guard < 16 AndAlso x > 8
                ' If the chip was pushed past the left edge, it is clamped to 8.
                If x < 8 Then x = 8   '' 좌측 벽
                btn.Location = New Point(x, y)
                host.Controls.Add(btn)
                btn.BringToFront()

                '' 맨위 유지 - 이후 추가되는 패널/컨트롤에 가리지 않게 잠깐 유지 타이머
                Dim keepTop As New System.Windows.Forms.Timer() With {.Interval = 300}
                Dim cnt As Integer = 0
                AddHandler keepTop.Tick, Sub()
                                             cnt += 1
                                             Try
                                                 If btn.IsDisposed OrElse f.IsDisposed Then keepTop.Stop() : keepTop.Dispose() : Return
                                                 btn.BringToFront()
                                             Catch
                                             End Try
                                             ' The timer ticks four times at 300 ms, re-raising
                                             ' the chip for about 1.2 seconds before disposing
                                             ' itself. It stops sooner if the button or the form
                                             ' is disposed.
                                             If cnt >= 4 Then keepTop.Stop() : keepTop.Dispose()
                                         End Sub
                keepTop.Start()
            Catch
            End Try
        End Sub

        ''' 칩이 붙을 바닥밴드를 찾음. 폼 하단에 붙은 띠 패널(라벨·버튼 자체는 제외).
        Private Function FindBottomBar(f As Form) As Control
            Dim best As Control = Nothing
            Dim bestScore As Integer = Integer.MinValue
            Dim fh = f.ClientSize.Height
            For Each c As Control In f.Controls
                If c Is Nothing OrElse Not c.Visible Then Continue For
                If TypeOf c Is Label OrElse TypeOf c Is Button Then Continue For   '' 라벨·버튼 자체는 아님
                ' A control qualifies as a band if it is a Panel type or its type name contains
                ' "Panel" in any case.
                If Not (TypeOf c Is Panel OrElse c.GetType().Name.IndexOf("Panel", StringComparison.OrdinalIgnoreCase) >= 0) Then Continue For
                If c.Height < 28 OrElse c.Height > 240 Then Continue For   '' 띠 높이
                '' 바닥밴드 판정: Dock=Bottom 이거나 Dock=None + Anchor=Bottom으로 폼 바닥에 붙은 띠
                Dim isBottom As Boolean = (c.Dock = DockStyle.Bottom)
                If Not isBottom AndAlso c.Dock = DockStyle.None Then
                    ' An undocked panel counts as a band only if it is bottom-anchored and its
                    ' bottom lies within 12 px of the client height.
                    If (c.Anchor And AnchorStyles.Bottom) = AnchorStyles.Bottom AndAlso c.Bottom >= fh - 12 Then isBottom = True
                End If
                If Not isBottom Then Continue For
                '' 점수 = 높이 + 밝기 가산 + Dock=Bottom 가산
                Dim v As Integer = CInt(c.BackColor.R) + CInt(c.BackColor.G) + CInt(c.BackColor.B)
                Dim score As Integer = c.Height * 4
                ' The brightness bonus of 2000 exceeds the largest possible height score (240*4 =
                ' 960). So a light 40 px docked band (160+2000+100 = 2260) beats a dark 200 px one
                ' (800+100 = 900).
                If v >= 250 Then score += 2000
                If c.Dock = DockStyle.Bottom Then score += 100
                ' Because the comparison is strictly greater, a tie keeps the control that comes
                ' earlier in Controls order.
                If score > bestScore Then bestScore = score : best = c
            Next
            Return best
        End Function

        ''' 표준 창의 footerPanel 찾기.
        Private Function FindFooter(root As Control) As Control
            Return FindChild(root, "footerPanel")
        End Function

        ''' <summary>
        ''' The search is depth-first and returns the first match in Controls order, or Nothing when
        ''' no control has that name.
        ''' </summary>
        Private Function FindChild(root As Control, name As String) As Control
            If root Is Nothing Then Return Nothing
            For Each c As Control In root.Controls
                If c.Name = name Then Return c
                Dim sub1 = FindChild(c, name)
                If sub1 IsNot Nothing Then Return sub1
            Next
            Return Nothing
        End Function

        Private Sub LaunchSuggest(f As Form)
            Try
                Dim exe = IO.Path.Combine(Application.StartupPath, "EasyEduChat.exe")
                ' When the chat program is absent, the click does nothing.
                If Not IO.File.Exists(exe) Then Return
                '' 채팅식별(시도/학교/아이디) 기록 — 건의방이 읽음
                WriteChatIdentity()
                '' ctx: 공백은 인자 구분을 깨므로 제거하고, 구분자(|)는 제목에서 뺌
                Dim ctx As String = f.GetType().Name & "|" & If(String.IsNullOrWhiteSpace(f.Text), f.GetType().Name, f.Text).Replace(" ", "").Replace("|", "") & "|" & AppSettings.gHaknyun & "학년" & AppSettings.gBan & "반|v" & AppSettings.MyVer
                Process.Start(exe, "room:suggest " & "ctx:" & ctx)
            Catch
            End Try
        End Sub

        ''' 칩 클릭시 채팅식별 갱신(학교 정보가 있을 때만).
        Friend Sub WriteChatIdentity()
            Try
                ' If the school is empty or equals "이지에듀", the values written last time stay in
                ' the registry.
                If AppSettings.gSchool = "" OrElse AppSettings.gSchool = "이지에듀" Then Return '' 갱신 안 함(마지막 식별 유지)
                Dim eduId As String = AppSettings.gHaknyun & "-" & AppSettings.gBan
                Dim school As String = AppSettings.gSchool
                ' The four-character suffix "초등학교" is trimmed only for 투클학교명; 학교명 keeps the full
                ' name.
                If school.EndsWith("초등학교") Then school = school.Substring(0, school.Length - 4)
                ' CreateSubKey opens the key or creates it. This is the same key that
                ' EduCapture.시작모니터 reads saved window bounds from.
                Using k = Microsoft.Win32.Registry.CurrentUser.CreateSubKey("Software\MibeVia\EasyeduTogether")
                    k.SetValue("시도명", AppSettings.gCity)
                    k.SetValue("학교명", AppSettings.gSchool)
                    k.SetValue("이지에듀아이디", eduId)
                    k.SetValue("이지에듀그룹명", AppSettings.gHaknyun & "학년")
                    k.SetValue("이지에듀버전", AppSettings.gYear)
                    k.SetValue("투클시도명", AppSettings.gCity)
                    k.SetValue("투클학교명", school)
                    k.SetValue("학반아이디", eduId)
                End Using
            Catch
            End Try
        End Sub

        ''' 둥근모서리 경로
        Private Function RoundedPath(r As Rectangle, radius As Integer) As GraphicsPath
            Dim rr As Integer = radius * 2
            If rr > r.Width Then rr = r.Width
            If rr > r.Height Then rr = r.Height
            ' The corner diameter is clamped to between 1 and the smaller of width and height, so
            ' the arcs never overrun the rectangle.
            If rr < 1 Then rr = 1
            Dim gp As New GraphicsPath()
            gp.AddArc(r.X, r.Y, rr, rr, 180, 90)
            gp.AddArc(r.Right - rr, r.Y, rr, rr, 270, 90)
            gp.AddArc(r.Right - rr, r.Bottom - rr, rr, rr, 0, 90)
            gp.AddArc(r.X, r.Bottom - rr, rr, rr, 90, 90)
            ' The four 90° arcs run clockwise from the top-left corner, and CloseFigure adds the
            ' final straight edge back to the start.
            gp.CloseFigure()
            Return gp
        End Function

    End Module

End Namespace
