' Builds and paints the home form's custom-drawn menu bar, and makes small rounded chip panels.
' BuildVb6Bar picks a palette style from 0 to 5 using the registry or an environment variable. It
' fills the shared vb6Items list with shaped entries in design coordinates, numbers the workflow
' steps, and wires the layout, paint and mouse handlers onto a double-buffered panel.
' RecalcVb6Layout scales each item's X and width to the bar's current width. PaintVb6Bar rebuilds
' the palette on every paint, then draws the background, a dotted step line and each item through
' DrawVb6Shape and the path builders, comparing each item against vb6Hover by reference.
Imports System.Drawing.Drawing2D
Imports DevExpress.XtraEditors

Namespace Forms
    Partial Public Class HomeForm
        Inherits EduXtraForm

        ''' <summary>
        ''' Builds a 28-px-high rounded chip whose width is the sum of 7-px margins, a 19-px slot
        ''' for a non-empty emoji, the measured text plus 4, and a 19-px slot for a non-empty badge.
        ''' For example, an emoji, text measuring 40 and a badge give 7+19+44+19+7 = 96 px, with the
        ''' badge disc at x 70. Empty strings drop their slot entirely, so a text-only chip is the
        ''' measured width plus 18.
        ''' </summary>
        Private Function MakeChip(emoji As String, text As String, bg As Color, fore As Color,
                                  badge As String, Optional onClick As Action = Nothing) As PanelControl
            Dim c = SolidPanel(bg)
            RoundCtl(c, 14)
            Dim wEmoji = If(emoji = "", 0, 19)
            Dim wText = MeasureText(text, 8.5F) + 4
            Dim wBadge = If(badge = "", 0, 19)
            c.Size = New Size(7 + wEmoji + wText + wBadge + 7, 28)
            Dim x = 7
            If emoji <> "" Then
                Dim lE = Lbl(emoji, EF(9.0F), fore, ContentAlignment.MiddleCenter)
                ' The 17-px label sits in a 19-px slot, which leaves a 2-px gap before the text.
                lE.SetBounds(x, 0, 17, 28)
                c.Controls.Add(lE)
                x += wEmoji
            End If
            Dim lT = Lbl(text, MF(8.5F, True), fore, ContentAlignment.MiddleLeft)
            lT.SetBounds(x, 0, wText, 28)
            c.Controls.Add(lT)
            x += wText
            If badge <> "" Then
                Dim b = SolidPanel(Color.FromArgb(231, 76, 60))
                ' The badge is inset 6 px vertically, so the 16-px square is centred in the 28-px
                ' chip; a RoundCtl radius of 8 makes it a full circle.
                b.SetBounds(x, 6, 16, 16)
                RoundCtl(b, 8)
                Dim lB = Lbl(badge, MF(7.5F, True), cWhite, ContentAlignment.MiddleCenter)
                lB.SetBounds(0, 0, 16, 16)
                b.Controls.Add(lB)
                c.Controls.Add(b)
            End If
            ' 칩 클릭 — 클릭은 패널과 자식 컨트롤에 건다
            If onClick IsNot Nothing Then
                ' One shared delegate is hooked onto the panel, each child and each grandchild,
                ' because a click on a child label does not raise the panel's Click. Two levels
                ' are enough to reach the label nested inside the badge panel.
                Dim handler As EventHandler = Sub(s, e) onClick()
                c.Cursor = Cursors.Hand
                AddHandler c.Click, handler
                For Each child As Control In c.Controls
                    child.Cursor = Cursors.Hand
                    AddHandler child.Click, handler
                    For Each grand As Control In child.Controls
                        grand.Cursor = Cursors.Hand
                        AddHandler grand.Click, handler
                    Next
                Next
            End If
            Return c
        End Function

        ' ── vb6-style menu bar ─────────────────────────────────────────
        ' 팔레트 5 변형(레지스트리 메뉴바스타일/환경변수 EASYEDU_VB6STYLE).
        ' Design 좌표는 992-폭 기준 — 실 바 폭에 비례 스케일한다.

        Private Function Vb6Palette() As Vb6Pal
            ' Builds a fresh palette from vb6Style on each call. Style 0 keeps these defaults as
            ' they are, and each Case below overrides only the fields it assigns.
            Dim p As New Vb6Pal
            ' The background stops are blends of the form's top colours at the given fractions,
            ' made by MixColor's per-channel interpolation.
            p.Bg1 = MixColor(cTopTop, cTopBot, 0.05263157894736842)   'vb6 TOP_BG1
            p.Bg2 = MixColor(cTopTop, cTopBot, 0.7105263157894737)   'vb6 TOP_BG2
            p.Fill1 = Color.FromArgb(228, 244, 253)
            p.Fill2 = Color.FromArgb(202, 228, 246)
            p.Border = Color.FromArgb(150, 190, 220)
            p.Shadow = Color.FromArgb(60, 10, 40, 70)
            p.ShadowDx = 2
            p.ShadowDy = 3
            p.Corner = 12
            p.TxtMain = Color.FromArgb(23, 84, 136)
            p.TxtAccent = Color.FromArgb(212, 116, 0)
            p.LinkAccent = Color.FromArgb(255, 236, 0)
            p.TxtOn = Color.FromArgb(26, 148, 82)
            p.TxtOff = Color.FromArgb(120, 138, 156)
            p.StepBg = Color.FromArgb(23, 84, 136)
            p.StepTxt = Color.White
            p.FlowLine = Color.FromArgb(70, 255, 255, 255)

            ' Styles 1 and 2 set Pill, which PaintVb6Bar uses to round 'sm' items to half their
            ' height. Style 3 switches on per-item tint colours. Styles 4 and 5 add the darker
            ' bottom strip, and only style 5 adds the gloss highlight.
            Select Case vb6Style
                Case 1
                    ' die: pill, 흰색 글자
                    p.Fill1 = Color.FromArgb(24, 110, 182)
                    p.Fill2 = Color.FromArgb(14, 84, 146)
                    ' BigFill is assigned only in this style; PaintVb6Bar applies it to 'bt' items
                    ' only when its alpha is above zero.
                    p.BigFill1 = p.Fill1 : p.BigFill2 = p.Fill2
                    p.TxtMain = Color.White
                    p.TxtAccent = Color.White
                    p.BigTxt = Color.White : p.BigAccent = Color.White
                    p.Border = Color.FromArgb(150, 150, 195, 235)
                    p.Pill = True
                Case 2
                    ' div: pill
                    p.Fill1 = Color.FromArgb(242, 249, 254)
                    p.Fill2 = Color.FromArgb(225, 240, 251)
                    p.Border = Color.FromArgb(86, 152, 205)
                    p.Shadow = Color.FromArgb(45, 20, 60, 100)
                    p.ShadowDx = 2 : p.ShadowDy = 2 : p.Corner = 16
                    p.Pill = True
                    p.TxtAccent = Color.FromArgb(230, 126, 34)
                Case 3
                    ' sel: 항목별 색 카드
                    p.ItemTint = True
                    p.Border = Color.FromArgb(200, 255, 255, 255)
                    p.Shadow = Color.FromArgb(70, 15, 45, 80)
                    p.ShadowDx = 2 : p.ShadowDy = 3 : p.Corner = 14
                    p.TxtMain = Color.FromArgb(40, 55, 75)
                    p.TxtAccent = Color.FromArgb(172, 64, 12)
                    p.TxtOn = Color.FromArgb(26, 140, 80)
                    p.TxtOff = Color.FromArgb(110, 125, 140)
                    p.StepBg = Color.FromArgb(40, 55, 75)
                Case 4
                    ' D: 어두운 배경 + 하단 띠
                    p.BottomStrip = True
                    p.Bg1 = Color.FromArgb(26, 44, 70)          'vb6 vb_step_pal(5)
                    p.Bg2 = Color.FromArgb(14, 28, 48)
                    ' Semi-transparent white fills, at alpha 42 and 20, let the dark background
                    ' show through the shapes.
                    p.Fill1 = Color.FromArgb(42, 255, 255, 255)
                    p.Fill2 = Color.FromArgb(20, 255, 255, 255)
                    p.Border = Color.FromArgb(130, 150, 200, 240)
                    p.Shadow = Color.FromArgb(90, 0, 8, 20)
                    p.ShadowDx = 2 : p.ShadowDy = 3 : p.Corner = 12
                    p.TxtMain = Color.White
                    p.TxtAccent = Color.FromArgb(255, 214, 90)
                    p.LinkAccent = Color.FromArgb(255, 220, 100)
                    p.TxtOn = Color.FromArgb(120, 255, 170)
                    p.TxtOff = Color.FromArgb(156, 176, 196)
                    p.StepBg = Color.FromArgb(255, 214, 90)
                    p.StepTxt = Color.FromArgb(22, 34, 52)
                    p.FlowLine = Color.FromArgb(46, 255, 255, 255)
                Case 5
                    ' B: 하단 띠 + 상단 하이라이트
                    p.BottomStrip = True
                    p.Gloss = True
                    p.Bg1 = Color.FromArgb(88, 164, 222)
                    p.Bg2 = Color.FromArgb(22, 92, 154)
                    p.Fill1 = Color.FromArgb(0, 172, 234)
                    p.Fill2 = Color.FromArgb(0, 116, 186)
                    p.Border = Color.FromArgb(0, 86, 138)
                    p.Shadow = Color.FromArgb(150, 3, 26, 52)
                    p.ShadowDx = 4 : p.ShadowDy = 5 : p.Corner = 8
                    p.TxtMain = Color.White
                    p.TxtAccent = Color.FromArgb(255, 255, 0)
                    p.TxtOn = Color.FromArgb(158, 255, 168)
                    p.TxtOff = Color.FromArgb(206, 222, 238)
            End Select
            If p.LinkAccent.IsEmpty Then p.LinkAccent = p.TxtAccent
            Return p
        End Function

        Private Function BuildVb6Bar() As Panel
            ' Clears the shared item list and hover reference, so a rebuilt bar keeps nothing from
            ' an earlier one.
            Dim bar As New BufferedPanel() With {.BackColor = Color.Transparent}
            vb6Items.Clear()
            vb6Hover = Nothing

            ' 환경변수/레지스트리 설정(메뉴바스타일 — 키가 없으면 팔레트 1 die)
            vb6Style = 1
            ' The registry value is read first. A missing key keeps 1, and any exception,
            ' including CInt failing on a non-numeric value, is swallowed and also leaves 1.
            Try
                Using k = Microsoft.Win32.Registry.CurrentUser.OpenSubKey(AppSettings.RegRoot & "\Home")
                    If k IsNot Nothing Then vb6Style = CInt(k.GetValue("메뉴바스타일", 1))
                End Using
            Catch
            End Try
            Dim env = Environment.GetEnvironmentVariable("EASYEDU_VB6STYLE")
            Dim es As Integer
            ' A numeric environment value from 0 to 5 overrides the registry, and any other value
            ' is ignored. The next line then forces an out-of-range registry value back to 1.
            If Integer.TryParse(env, es) AndAlso es >= 0 AndAlso es <= 5 Then vb6Style = es
            If vb6Style < 0 OrElse vb6Style > 5 Then vb6Style = 1

            ' Design 좌표는 992-폭 기준
            Dim e1 = Color.FromArgb(214, 234, 248)   'info (하늘)
            Dim e2 = Color.FromArgb(213, 245, 227)   'month (민트)
            Dim e3 = Color.FromArgb(252, 243, 207)   'schedule (노랑)
            Dim e4 = Color.FromArgb(250, 229, 211)   'step (모래)
            Dim e5 = Color.FromArgb(250, 219, 216)   'special
            Dim e7 = Color.FromArgb(209, 242, 235)   'plan

            ' Each item's shape code selects its drawing in PaintVb6Bar: 'ci' is an ellipse, 'ar'
            ' an arrow, 'di' a rounded diamond, and 'bt'/'sm' are rounded rectangles. Design X and
            ' width are rescaled in RecalcVb6Layout, while Y and height stay as written here.
            vb6Items.Add(New Vb6MenuItem("ci", New Rectangle(0, 21, 57, 57),
                "학반" & vbLf & "학기", False,
                AddressOf ChangeHakban, "", "-", e1))
            vb6Items.Add(New Vb6MenuItem("ar", New Rectangle(78, 17, 152, 64),
                "학년초 설정", False,
                Sub() LaunchForm(Of HaksaMenuForm)(), "", "학년초 설정 메뉴", e1))
            vb6Items.Add(New Vb6MenuItem("di", New Rectangle(240, 7, 84, 84),
                "학년행사", False,
                Sub() LaunchForm(Of HangsaGradeForm)(), "", "", e5))
            ' 'sm' items come in stacked pairs that share an X: one at Y 13 and one at Y 53, each
            ' 32 high, with an 8-px gap between them.
            vb6Items.Add(New Vb6MenuItem("sm", New Rectangle(336, 13, 94, 32),
                "기본시간표", False,
                Sub()
                    ' The teacher-type test runs when the item is clicked, not when the bar is
                    ' built, so the current setting decides which form opens.
                    If AppSettings.Is전담() Then
                        LaunchForm(Of JeondamBasicTukForm)()
                    Else
                        LaunchForm(Of BasicTimetableForm)()
                    End If
                End Sub, "", "", e1))
            vb6Items.Add(New Vb6MenuItem("sm", New Rectangle(336, 53, 94, 32),
                "전체시간표", False,
                Sub() LaunchForm(Of SchoolAllTimetableForm)(), "", "전체시간표 한눈에보기", e1))
            vb6Items.Add(New Vb6MenuItem("bt", New Rectangle(442, 13, 106, 72),
                "연간시간표", True,
                Sub()
                    If AppSettings.gTeacherType = "전담" Then
                        LaunchForm(Of JeondamYearTimetableForm)()
                    Else
                        LaunchForm(Of YearTimetableForm)()
                    End If
                End Sub, "", "", e3))
            vb6Items.Add(New Vb6MenuItem("bt", New Rectangle(558, 13, 106, 72),
                "교육과정편집", True,
                Sub()
                    If AppSettings.Is전담() Then
                        LaunchForm(Of JeondamCurriculumForm)()
                    Else
                        LaunchForm(Of EduCurriculumEditForm)()
                    End If
                End Sub, "", "교육과정 편집", e2))
            vb6Items.Add(New Vb6MenuItem("bt", New Rectangle(674, 13, 106, 72),
                "관련영역편집", True,
                Sub() LaunchForm(Of RelatedAreaMapperForm)(), "", "관련영역 편집", e4))
            vb6Items.Add(New Vb6MenuItem("sm", New Rectangle(792, 13, 94, 32),
                "출력", False,
                Sub()
                    If AppSettings.gTeacherType = "전담" Then
                        ExportJeondamSisupyo()
                    Else
                        LaunchForm(Of OutputHubForm)()
                    End If
                End Sub, "", "출력 — 진도표·시수표·학사일정", e7))
            vb6Items.Add(New Vb6MenuItem("sm", New Rectangle(792, 53, 94, 32),
                "자료관리", False,
                Sub() LaunchForm(Of DataManageForm)(), "", "", e7))
            vb6Items.Add(New Vb6MenuItem("sm", New Rectangle(898, 13, 94, 32),
                "주간학습", False,
                Sub() LaunchWeekly(), "", "주간학습안내", e1))
            vb6Items.Add(New Vb6MenuItem("sm", New Rectangle(898, 53, 94, 32),
                "오늘수업", False,
                Sub() Launch오늘수업(), "", "", e1))

            ' 이름 순서로 단계 번호를 매긴다
            Dim stepOrder = New String() {"학반" & vbLf & "학기", "학년초 설정", "학년행사",
                                      "기본시간표", "연간시간표", "교육과정편집", "관련영역편집", "출력"}
            ' Step numbers come from the position of the item's exact text in stepOrder, giving 1
            ' through 8. Items whose text is not listed keep the Step they were created with.
            ' Because matching is by text, changing an item's text without updating stepOrder
            ' drops its step number.
            For Each it In vb6Items
                Dim si = Array.IndexOf(stepOrder, it.Text)
                If si >= 0 Then it.Step = si + 1
            Next

            ' These entries are keyed by text; the first key equals the last string passed to the
            ' 'ar' item above, and two keys open the same form.
            menuActions("학년초 설정 메뉴") = Sub()
                                                 LaunchForm(Of HaksaMenuForm)()
                                             End Sub
            menuActions("학사/공휴/기타 메뉴") = Sub()
                                                   LaunchForm(Of HaksaMenuForm)()
                                               End Sub
            menuActions("질문/답변") = Sub()
                                          Open오류보고("질문")
                                      End Sub
            menuActions("검인정") = Sub()
                                       LaunchForm(Of TextbookSelectForm)()
                                   End Sub

            ' Resize recomputes the item rectangles, and PaintVb6Bar also recomputes them when the
            ' width has changed since the last layout. MouseLeave clears the hover and repaints
            ' only when an item was highlighted.
            AddHandler bar.Resize, Sub() RecalcVb6Layout(bar)
            AddHandler bar.Paint, AddressOf PaintVb6Bar
            AddHandler bar.MouseMove, AddressOf Vb6MouseMove
            AddHandler bar.MouseLeave, Sub() If vb6Hover IsNot Nothing Then vb6Hover = Nothing : bar.Invalidate()
            AddHandler bar.MouseClick, AddressOf Vb6MouseClick
            ' Initial layout. If the panel is still narrower than 248 px, RecalcVb6Layout returns
            ' early and layout waits for a resize or paint.
            RecalcVb6Layout(bar)
            Return bar
        End Function

        Private Sub RecalcVb6Layout(bar As Panel)
            ' Design(992 기준) 좌표를 실 바 폭에 비례 스케일
            Dim usable As Integer = bar.Width - 28 - 20
            If usable < 200 Then Return
            vb6LastW = bar.Width
            ' The scale is capped at 1, so items shrink on narrow bars but never grow. Example,
            ' with a 992 design width: a 600-px bar gives usable 552 and a scale of about 0.556.
            ' The 'bt' item at design X 442, width 106, then lands at X 274 with width 59.
            vb6Scale = Math.Min(1.0, usable / Vb6DesignW)
            For Each it In vb6Items
                ' X 와 폭은 스케일(왼쪽 마진 28 유지), Y 와 높이는 그대로
                it.Rect = New Rectangle(28 + CInt(it.Design.X * vb6Scale), it.Design.Y, CInt(it.Design.Width * vb6Scale), it.Design.Height)
                ' 링크는 원래 폭을 유지하고 오른쪽 끝 안에 둔다
                If it.Shape = "lk" Then
                    Dim w = it.Design.Width
                    ' 'lk' items keep their design width and are pulled left so their right edge
                    ' stays 16 px inside the bar, but never past the 28-px left margin.
                    Dim x = Math.Min(28 + CInt(it.Design.X * vb6Scale), bar.Width - 16 - w)
                    it.Rect = New Rectangle(Math.Max(28, x), it.Design.Y, w, it.Design.Height)
                End If
            Next
            bar.Invalidate()
        End Sub

        Private Function MixColor(a As Color, b As Color, t As Double) As Color
            ' vb6 MixArgb 동형
            Dim af = a.A + (CInt(b.A) - a.A) * t, rf = a.R + (CInt(b.R) - a.R) * t
            Dim gf = a.G + (CInt(b.G) - a.G) * t, bf = a.B + (CInt(b.B) - a.B) * t
            Return Color.FromArgb(Math.Max(0, Math.Min(255, CInt(af))),
                                  Math.Max(0, Math.Min(255, CInt(rf))),
                                  Math.Max(0, Math.Min(255, CInt(gf))),
                                  Math.Max(0, Math.Min(255, CInt(bf))))
        End Function

        Private Sub PaintVb6Bar(sender As Object, e As PaintEventArgs)
            ' vb6 PaintMenu 동형 — 배경 + 단계 연결선 + 모양
            Dim bar = TryCast(sender, Panel)
            ' Very narrow bars are not painted. A width change since the last layout triggers a
            ' relayout first, so the drawn shapes match the current rectangles.
            If bar Is Nothing OrElse bar.Width < 10 Then Return
            If bar.Width <> vb6LastW Then RecalcVb6Layout(bar)
            ' Rebuilt on every paint, so a change to vb6Style shows on the next repaint.
            Dim p = Vb6Palette()
            Dim g = e.Graphics
            Using b As New LinearGradientBrush(New Rectangle(0, 0, bar.Width, bar.Height),
                                               p.Bg1, p.Bg2, LinearGradientMode.Vertical)
                g.FillRectangle(b, 0, 0, bar.Width, bar.Height)
            End Using
            If p.BottomStrip Then   '하단 띠
                ' The strip is a 5-px band along the bottom, filled with Bg2 darkened 35% toward
                ' black.
                Using y As New SolidBrush(MixColor(p.Bg2, Color.Black, 0.35))
                    g.FillRectangle(y, 0, bar.Height - 5, bar.Width, 5)
                End Using
            End If
            g.SmoothingMode = SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
            ' 단계 항목의 오른쪽 끝까지 점선 연결선
            Dim stepY = 49
            Dim flowTo = 0
            For Each vit In vb6Items
                If vit.Step > 0 Then flowTo = Math.Max(flowTo, vit.Rect.Right)
            Next
            If flowTo > 60 AndAlso p.FlowLine.A > 0 Then
                Using fp As New Pen(p.FlowLine, 2.0F)
                    fp.DashStyle = DashStyle.Dot
                    g.DrawLine(fp, 68, stepY, flowTo - 20, stepY)
                End Using
            End If
            Using penB As New Pen(p.Border)
                Using shB As New SolidBrush(p.Shadow)
                    For Each it In vb6Items
                        Dim r = it.Rect
                        ' Items squeezed below 8 px wide by scaling are not drawn.
                        If r.Width < 8 Then Continue For
                        ' Hover is an identity test, so vb6Hover must point at an object in
                        ' vb6Items to highlight anything.
                        Dim hot = (it Is vb6Hover)
                        Dim f1 = p.Fill1, f2 = p.Fill2
                        ' 큰 카드(bt)만 BigFill 사용
                        If it.Shape = "bt" AndAlso p.BigFill1.A > 0 Then
                            f1 = p.BigFill1 : f2 = p.BigFill2
                        End If
                        ' sel: 항목별 색
                        If p.ItemTint AndAlso it.Tint.A > 0 Then
                            f1 = it.Tint : f2 = MixColor(it.Tint, Color.Black, 0.1)
                        End If
                        Select Case it.Shape
                            Case "ci"   '원형
                                Using path As New GraphicsPath()
                                    path.AddEllipse(r)
                                    DrawVb6Shape(g, path, r, p, hot, f1, f2, shB, penB)
                                End Using
                                ' 원형 바깥 테
                                Using halo As New Pen(Color.FromArgb(Math.Min(200, p.Border.A), p.Border), 1.6F)
                                    g.DrawEllipse(halo, r.X - 5, r.Y - 5, r.Width + 10, r.Height + 10)
                                End Using
                                DrawVb6Text(g, it, r, p, False)
                            Case "di"   'vb6 Polygon rounded 마름모
                                Using path = RoundedPolyPath(New PointF() {
                                    New PointF(r.X + r.Width / 2.0F, r.Y),
                                    New PointF(r.Right, r.Y + r.Height / 2.0F),
                                    New PointF(r.X + r.Width / 2.0F, r.Bottom),
                                    New PointF(r.X, r.Y + r.Height / 2.0F)}, 16.0F)
                                    DrawVb6Shape(g, path, r, p, hot, f1, f2, shB, penB)
                                End Using
                                DrawVb6Text(g, it, r, p, False)
                            Case "ar"   '화살표
                                Using path = ArrowPath(r)
                                    DrawVb6Shape(g, path, r, p, hot, f1, f2, shB, penB)
                                End Using
                                DrawVb6Text(g, it, r, p, False)
                            Case "bt", "sm"
                                Dim rad = p.Corner
                                ' In pill styles a small button's radius is half its height, e.g.
                                ' 32 gives 16, which RoundRectPath turns into semicircular ends.
                                If it.Shape = "sm" AndAlso p.Pill Then rad = r.Height \ 2
                                Using path = RoundRectPath(r, rad)
                                    DrawVb6Shape(g, path, r, p, hot, f1, f2, shB, penB)
                                End Using
                                DrawVb6Text(g, it, r, p, False)
                            ' Links draw text only and pass the hover flag to the text renderer
                            ' instead of tinting a shape.
                            Case "lk"   '링크 — 모양 없이 텍스트만
                                DrawVb6Text(g, it, r, p, hot)
                        End Select
                    Next
                End Using
            End Using
        End Sub

        Private Sub DrawVb6Shape(g As Graphics, path As GraphicsPath, r As Rectangle,
                                 pal As Vb6Pal, hot As Boolean, f1 As Color, f2 As Color,
                                 shadow As SolidBrush, border As Pen)
            ' vb6 GradientFill — 그림자 + 수직 그라데이션 + 테두리
            If (pal.ShadowDx <> 0 OrElse pal.ShadowDy <> 0) AndAlso pal.Shadow.A > 0 Then
                Using tr As New Matrix()
                    tr.Translate(pal.ShadowDx, pal.ShadowDy)
                    Using shp = CType(path.Clone(), GraphicsPath)
                        shp.Transform(tr)
                        g.FillPath(shadow, shp)
                    End Using
                End Using
            End If
            If hot Then
                ' Hover brightening depends on the Rec. 601 luminance of the top colour. Light
                ' fills above 0.72, such as (228,244,253) at about 0.94, move 30% toward light
                ' blue. Darker fills, such as style 1's (24,110,182) at about 0.36, move 28%
                ' toward white. Alpha is kept by mixing with a target of the same alpha.
                Dim lum = (0.299 * f1.R + 0.587 * f1.G + 0.114 * f1.B) / 255
                If lum > 0.72 Then
                    f1 = MixColor(f1, Color.FromArgb(f1.A, 150, 200, 240), 0.3)
                    f2 = MixColor(f2, Color.FromArgb(f2.A, 150, 200, 240), 0.3)
                Else
                    f1 = MixColor(f1, Color.FromArgb(f1.A, 255, 255, 255), 0.28)
                    f2 = MixColor(f2, Color.FromArgb(f2.A, 255, 255, 255), 0.28)
                End If
            End If
            ' Equal stops use a solid brush. The gradient rectangle's height is kept at least 1
            ' because a gradient brush cannot be built over an empty rectangle.
            If f1.ToArgb = f2.ToArgb Then
                Using b As New SolidBrush(f1)
                    g.FillPath(b, path)
                End Using
            Else
                Using b As New LinearGradientBrush(
                    New Rectangle(r.X, r.Y, r.Width, Math.Max(1, r.Height)), f1, f2, LinearGradientMode.Vertical)
                    g.FillPath(b, path)
                End Using
            End If
            If pal.Gloss AndAlso Not hot Then   'vb6 DrawGloss — 상단 하이라이트, 클립 내부
                ' The gloss covers the top 45% of the item, at least 6 px; e.g. a 32-px item gets
                ' 14 px, fading from white at alpha 95 to clear. Clipping keeps it inside the
                ' shape, and Restore removes the clip before the border is drawn.
                Dim gh = Math.Max(6, CInt(r.Height * 0.45))
                Dim sv = g.Save()
                g.SetClip(path, CombineMode.Intersect)
                Using b As New LinearGradientBrush(
                    New Rectangle(r.X, r.Y, r.Width, gh + 1),
                    Color.FromArgb(95, 255, 255, 255), Color.FromArgb(0, 255, 255, 255),
                    LinearGradientMode.Vertical)
                    g.FillRectangle(b, r.X, r.Y, r.Width, gh)
                End Using
                g.Restore(sv)
            End If
            g.DrawPath(border, path)
        End Sub

        Private Function RoundedPolyPath(pts As PointF(), rad As Single) As GraphicsPath
            ' vb6 DrawRoundedPolygon — 각 꼭짓점을 bezier 로 둥글게
            Dim path As New GraphicsPath()
            Dim n = pts.Length
            For i = 0 To n - 1
                Dim c = pts(i)
                Dim pr = pts(((i + n - 1) Mod n))
                Dim nx = pts(((i + 1) Mod n))
                Dim d1 = New PointF(pr.X - c.X, pr.Y - c.Y)
                Dim d2 = New PointF(nx.X - c.X, nx.Y - c.Y)
                Dim l1 = CSng(Math.Sqrt(d1.X * d1.X + d1.Y * d1.Y))
                Dim l2 = CSng(Math.Sqrt(d2.X * d2.X + d2.Y * d2.Y))
                ' Zero-length edges from repeated points are skipped, which avoids dividing by
                ' zero.
                If l1 < 0.01F OrElse l2 < 0.01F Then Continue For
                Dim t1 = Math.Min(rad, l1 / 2)
                Dim t2 = Math.Min(rad, l2 / 2)
                Dim p1 = New PointF(c.X + d1.X / l1 * t1, c.Y + d1.Y / l1 * t1)
                Dim p2 = New PointF(c.X + d2.X / l2 * t2, c.Y + d2.Y / l2 * t2)
                path.AddBezier(p1, c, c, p2)
            Next
            path.CloseFigure()
            Return path
        End Function

        Private Function ArrowPath(r As Rectangle) As GraphicsPath
            ' vb6 DrawArrowShape — 몸통 + 화살촉
            Dim cy As Single = r.Y + r.Height / 2.0F, bw As Single = r.Height * 0.21F
            Dim notch As Single = r.X + r.Width * 0.7F, tip As Single = r.Height * 0.05F
            Return RoundedPolyPath(New PointF() {
                New PointF(r.X, cy - bw), New PointF(notch, cy - bw), New PointF(notch, r.Y + tip),
                New PointF(r.Right, cy), New PointF(notch, r.Bottom - tip), New PointF(notch, cy + bw),
                New PointF(r.X, cy + bw)}, 12.0F)
        End Function

        Private Function RoundRectPath(r As Rectangle, radius As Integer) As GraphicsPath
            ' vb6 RoundRectPath — 지름이 2 미만이면 직사각형
            Dim path As New GraphicsPath()
            ' The diameter is twice the radius but no more than the shorter side. Radius 12 on a
            ' 94×32 rectangle gives 24, while radius 16 gives 32 and fully rounded ends. Below 2,
            ' including radius 0, a plain rectangle is used.
            Dim d = Math.Min(radius * 2, Math.Min(r.Width, r.Height))
            If d < 2 Then
                path.AddRectangle(r)
            Else
                ' Corner arcs go clockwise from the top-left, and the figure's connecting lines
                ' supply the straight sides.
                path.AddArc(r.X, r.Y, d, d, 180, 90)
                path.AddArc(r.Right - d, r.Y, d, d, 270, 90)
                path.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
                path.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
                path.CloseFigure()
            End If
            Return path
        End Function
    End Class

End Namespace
