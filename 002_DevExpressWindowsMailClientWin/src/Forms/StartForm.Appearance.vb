' Sets up the start form's look and its window placement. It restores the window's size and
' position, either from a restart hand-off in an environment variable or from saved registry
' values. It paints the gradient header and footer panels, the rounded logo, the rounded buttons
' and the glyph tile icons, and switches the whole screen between dark and light tones. The
' isDarkMode and sideCollapsed fields are read by both the theme setters and the Paint handlers.
' The toggle handlers therefore flip the field, persist it with WriteReg, then call
' ApplyStartTheme or SetSideCollapsed, which invalidate the panels so the Paint handlers redraw
' from the new state.
Imports DevExpress.XtraEditors
Imports Microsoft.Win32

Namespace Forms
Partial Public Class StartForm
    Inherits EduXtraForm

#Region "창 자리 복원"
    ''' <summary>
    ''' The outer Try swallows any exception, leaving the form with whatever StartPosition and
    ''' bounds had been set up to that point.
    ''' </summary>
    Private Sub RestoreWindowBounds()
        '레지스트리에 저장된 마지막 창 크기·위치로 되돌린다(보조모니터 포함).
        ' 자동 재실행 경로에서 자리가 넘어오면 그 자리에 띄우고, 없거나 화면 밖이면
        ' 주 화면 가운데로 띄운다.
        Try
            ' Manual start position makes the Bounds assigned below take effect when the form is
            ' shown, and Normal state makes those bounds apply to the restored window rather than
            ' a maximized one.
            Me.StartPosition = FormStartPosition.Manual
            Me.WindowState = FormWindowState.Normal
            '1) 재실행 자리 우선 — 새 프로세스가 첫 화면을 곧장 홈 모니터의 자리에 띄움.
            Try
                ' The value must be four pipe-separated integers, x|y|width|height. A different
                ' part count skips this branch, and a non-numeric part makes CInt throw into the
                ' inner Catch; in both cases control falls through to the saved-registry path.
                Dim st As String = Environment.GetEnvironmentVariable("LANLENIX_RESTART_SCREEN")
                If If(st, "") <> "" Then
                    Dim p = st.Split("|"c)
                    If p.Length = 4 Then
                        Dim scr As New Rectangle(CInt(p(0)), CInt(p(1)), CInt(p(2)), CInt(p(3)))
                        '모니터 크기 안으로 줄여 가운데에 놓는다.
                        Dim w As Integer = Me.Width, h As Integer = Me.Height
                        ' A registry failure here is ignored, so the form simply keeps its current
                        ' size before being capped to the monitor.
                        Try
                            Using rk = Registry.CurrentUser.OpenSubKey(RegPath)
                                If rk IsNot Nothing Then
                                    ' The window is never shrunk below its current size here; it
                                    ' takes the larger of current and saved size before the lines below
                                    ' cap it to the monitor.
                                    w = Math.Max(w, IntOr(rk.GetValue("창너비"), 0))
                                    h = Math.Max(h, IntOr(rk.GetValue("창높이"), 0))
                                End If
                            End Using
                        Catch
                        End Try
                        ' Worked example: a monitor at (1920,0) sized 1920x1080, a current size of
                        ' 1000x700 and a saved size of 1200x800 give w=1200 and h=800. Bounds then
                        ' becomes (2280,140,1200,800), since 1920+(1920-1200)\2=2280 and
                        ' (1080-800)\2=140.
                        w = Math.Min(w, scr.Width)
                        h = Math.Min(h, scr.Height)
                        Me.Bounds = New Rectangle(scr.X + (scr.Width - w) \ 2, scr.Y + (scr.Height - h) \ 2, w, h)
                        Try : StartupGuard.시작로그("시작화면 재실행 자리=홈 모니터 " & scr.ToString & " → " & Me.Bounds.ToString) : Catch : End Try
                        ' Returning here skips the saved position entirely; only the saved size is
                        ' used on the restart path.
                        Exit Sub
                    End If
                End If
            Catch
            End Try
            '2) 저장된 창 자리 복원 — 없거나 화면 밖이면 주 화면 가운데로 돌려준다.
            Using rk = Registry.CurrentUser.OpenSubKey(RegPath)
                ' The x and y defaults of 100 only matter when the key exists but its position
                ' values are missing or unparsable. A missing key leaves w and h at 0, which
                ' always sends control to the centred branch below.
                Dim w As Integer = 0, h As Integer = 0, x As Integer = 100, y As Integer = 100
                If rk IsNot Nothing Then
                    w = IntOr(rk.GetValue("창너비"), 0)
                    h = IntOr(rk.GetValue("창높이"), 0)
                    x = IntOr(rk.GetValue("창X"), 100)
                    y = IntOr(rk.GetValue("창Y"), 100)
                End If
                '저장값이 없거나 너무 작으면 주화면 가운데 기본 크기.
                If w < 600 OrElse h < 400 Then
                    ' The centred rectangle is built from the form's current Size, not from the
                    ' saved size.
                    Me.Bounds = ClampToScreen(EduCapture.주화면가운데(Me.Size))
                    Exit Sub
                End If
                Dim target As New Rectangle(x, y, w, h)
                '저장된 자리가 지금 연결된 화면과 겹치는지 확인(보조모니터가 떼어졌는지 포함).
                Dim ok As Boolean = False
                ' The saved rectangle must overlap some monitor's working area by at least 200x120
                ' pixels. For example, a target at (3000,100,1000,700) with only a primary working
                ' area of (0,0,1920,1040) gives an empty intersection, so ok stays False.
                For Each scr In Screen.AllScreens
                    Dim inter = Rectangle.Intersect(scr.WorkingArea, target)
                    If inter.Width >= 200 AndAlso inter.Height >= 120 Then ok = True : Exit For
                Next
                If Not ok Then
                    '화면 밖이면(또는 보조모니터가 없으면) 주 화면 가운데로 돌려준다.
                    Me.Bounds = ClampToScreen(EduCapture.주화면가운데(New Size(w, h)))
                    Exit Sub
                End If
                '모니터 해상도·구성이 바뀌어도 작업영역 안으로.
                Me.Bounds = ClampToScreen(target)
            End Using
        Catch
        End Try
    End Sub

    '창이 보일 모니터의 작업영역 안으로 Bounds를 끌어온다.
    Private Function ClampToScreen(rc As Rectangle) As Rectangle
        ' Screen.FromRectangle picks the monitor the rectangle overlaps most, or the nearest one,
        ' and the rectangle is pulled onto that monitor. The size is shrunk first so the position
        ' shifts can always fit it, and the left and top checks run last so they win. Example:
        ' working area (0,0,1920,1040) and rc (1500,900,800,600) give X=1120 and Y=440.
        Dim wa = Screen.FromRectangle(rc).WorkingArea
        If rc.Width > wa.Width Then rc.Width = wa.Width
        If rc.Height > wa.Height Then rc.Height = wa.Height
        If rc.Right > wa.Right Then rc.X = wa.Right - rc.Width
        If rc.Bottom > wa.Bottom Then rc.Y = wa.Bottom - rc.Height
        If rc.X < wa.X Then rc.X = wa.X
        If rc.Y < wa.Y Then rc.Y = wa.Y
        Return rc
    End Function

    ''' <summary>
    ''' Parses the trimmed ToString of any object, so both numeric and string registry values work.
    ''' For example, " 640 " gives 640, while Nothing, "abc" or a thrown exception give dflt.
    ''' </summary>
    Private Function IntOr(o As Object, dflt As Integer) As Integer
        Try
            If o Is Nothing Then Return dflt
            Dim v As Integer
            If Integer.TryParse(o.ToString().Trim(), v) Then Return v
        Catch
        End Try
        Return dflt
    End Function
#End Region

    '창 제목줄(캡션) 색을 톤에 맞춘다 — Windows DWM에 지시해 제목줄 색·글자색을 바꾼다.
    Private Sub ApplyCaptionColor()
        Try
            ' DWM takes a COLORREF, which keeps blue in the low byte, hence the BGR order. The
            ' final argument 4 is the byte size of the Integer passed. The calls need a created
            ' window handle.
            Dim captionBgr As Integer = &HCE8E36  '헤더 위쪽과 같은 파랑(COLORREF BGR)
            Dim captionFg As Integer = &HFFFFFF   '제목 글자 흰색
            DwmSetWindowAttribute(Me.Handle, DWMWA_CAPTION_COLOR, captionBgr, 4)
            DwmSetWindowAttribute(Me.Handle, DWMWA_TEXT_COLOR, captionFg, 4)
        Catch
        End Try
    End Sub
#Region "그라데이션 톤 (시작 화면)"

    '헤더 패널 그라데이션.
    '다크(짙은 남회색 → 더 짙은 색), 밝음(밝은 파랑 → 남색).
    Private Sub GradientPanels_Resize(sender As Object, e As EventArgs) Handles headerPanel.Resize, footerPanel.Resize
        ' The gradients are computed over the whole ClientRectangle, so a resize needs a full
        ' repaint. Header resizes also re-run LayoutLoginGroup, but only once _designTops is set.
        CType(sender, Control).Invalidate()
        If sender Is headerPanel AndAlso _designTops IsNot Nothing Then LayoutLoginGroup()
    End Sub

    Private Sub headerPanel_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles headerPanel.Paint
        Dim rc = headerPanel.ClientRectangle
        ' Painting is skipped when the panel has zero width or height, because a
        ' LinearGradientBrush cannot be built on an empty rectangle.
        If rc.Width <= 0 OrElse rc.Height <= 0 Then Exit Sub
        e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        '밝음=#368ECE→#1C68AA(블루 2색), 다크=#181A1D→#0D0E10.
        Dim topColor = If(isDarkMode, Color.FromArgb(24, 26, 29), Color.FromArgb(54, 142, 206))
        Dim bottomColor = If(isDarkMode, Color.FromArgb(13, 14, 16), Color.FromArgb(28, 104, 170))
        Using bg As New Drawing2D.LinearGradientBrush(rc, topColor, bottomColor, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(bg, rc)
        End Using
        '꼭대기 1px 옅은 하이라이트 — 광택감.
        Using gloss As New Pen(Color.FromArgb(70, 255, 255, 255), 1)
            e.Graphics.DrawLine(gloss, 0, 0, rc.Width, 0)
        End Using
        '아래 윤곽선
        Using lineBrush As New Pen(If(isDarkMode, Color.FromArgb(15, 17, 20), Color.FromArgb(18, 80, 132)), 2)
            ' The 2-px pen is centred on the last pixel row, so only part of its width is visible.
            e.Graphics.DrawLine(lineBrush, 0, rc.Height - 1, rc.Width, rc.Height - 1)
        End Using

        ' With the sidebar collapsed the header shows only the vertical brand text. The eye and
        ' password links are drawn only when expanded and 비번칸표시 is set.
        If sideCollapsed Then
            '접었을 때 사이드바 = 도시·학교약칭·학반 — 공간이 없어 세로로 표시.
            Try
                Dim brandText As String = (AppSettings.gCity & " " & 학교약칭() & " " & 현재학반ID()).Trim()
                If brandText <> "" Then
                    Using bf As New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                        ' Characters are stacked one per line from y=44, each centred horizontally
                        ' by its measured width. A space advances the position by only 8 px, and
                        ' every other glyph by its height minus 3. Drawing stops once y passes
                        ' Height-26.
                        Dim y As Single = 44.0F
                        For Each ch As Char In brandText
                            If ch = " "c Then
                                y += 8
                            Else
                                Dim s = e.Graphics.MeasureString(ch, bf)
                                e.Graphics.DrawString(ch, bf, Brushes.White, (rc.Width - s.Width) / 2, y)
                                y += s.Height - 3
                                If y > rc.Height - 26 Then Exit For  '버튼 영역 직전에서 끝
                            End If
                        Next
                    End Using
                End If
            Catch
            End Try
        Else
            '펼침: 비번관련(눈=비번칸표시, 비번 찾기·비번 변경) — 비번칸표시일 때만.
            If 비번칸표시 Then
                ' The third argument is True when PasswordChar is ChrW(0), which means the
                ' password box is currently unmasked.
                DrawEye(e.Graphics, EyeRect(), txtPass.PasswordChar = ChrW(0))
                DrawActionLink(e.Graphics, FindRect(), "비번 찾기", False)
                DrawActionLink(e.Graphics, ChangeRect(), "비번 변경", False)
            End If
        End If
    End Sub
    Private Sub footerPanel_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles footerPanel.Paint
        Dim rc = footerPanel.ClientRectangle
        If rc.Width <= 0 OrElse rc.Height <= 0 Then Exit Sub
        ' The footer's gradient runs top to bottom in both tones, while the header's runs
        ' lighter-to-darker.
        Dim topColor = If(isDarkMode, Color.FromArgb(13, 15, 18), Color.FromArgb(36, 39, 44))
        Dim bottomColor = If(isDarkMode, Color.FromArgb(24, 27, 32), Color.FromArgb(60, 64, 70))
        '그라데이션 바탕
        Using bg As New Drawing2D.LinearGradientBrush(rc, topColor, bottomColor, Drawing2D.LinearGradientMode.Vertical)
            e.Graphics.FillRectangle(bg, rc)
        End Using
        '상단 경계 — 본문과 구분되는 짙은 선 + 바로 밑 옅은 선.
        Using lineBrush As New Pen(Color.FromArgb(95, 0, 0, 0), 1)
            ' The translucent black line on row 0 and the fainter one on row 1 together form a
            ' soft two-step edge.
            e.Graphics.DrawLine(lineBrush, 0, 0, rc.Width, 0)
        End Using
        Using secondBrush As New Pen(Color.FromArgb(45, 0, 0, 0), 1)
            e.Graphics.DrawLine(secondBrush, 0, 1, rc.Width, 1)
        End Using

        '하단 옅은 흰 선
        Using shadowBrush As New Pen(Color.FromArgb(28, 255, 255, 255), 1)
            e.Graphics.DrawLine(shadowBrush, 0, rc.Height - 1, rc.Width, rc.Height - 1)
        End Using
    End Sub

#End Region

    '둥근사각형 경로(모서리 반지름 radius).
    Private Shared Function RoundRect(w As Integer, h As Integer, radius As Integer) As Drawing2D.GraphicsPath
        Dim p As New Drawing2D.GraphicsPath()
        ' The diameter is capped at both width and height, so an oversized radius gives fully
        ' round ends instead of overlapping arcs. Example: w=120, h=40 and radius=30 give d=40.
        ' The arcs go clockwise from the top-left corner, and CloseFigure joins them with straight
        ' edges.
        Dim d As Integer = radius * 2
        If d > w Then d = w
        If d > h Then d = h
        p.AddArc(0, 0, d, d, 180, 90)
        p.AddArc(w - d, 0, d, d, 270, 90)
        p.AddArc(w - d, h - d, d, d, 0, 90)
        p.AddArc(0, h - d, d, d, 90, 90)
        p.CloseFigure()
        Return p
    End Function
    '창의 로고 버튼(이니셜 'E') 둥근사각형.
    Private Sub RoundLogo()
        Try
            ' The Region is built once from the label's current size and does not follow later
            ' resizes.
            logoLbl.Region = New Region(RoundRect(logoLbl.Width, logoLbl.Height, 14))
        Catch
        End Try
    End Sub
    '로고 얼굴(블루 그라디언트 + 광택 + 흰 'E')을 임의 크기에 그린다. (창 버튼/아이콘 공용)
    Private Sub DrawLogoFace(g As Graphics, w As Integer, h As Integer)
        g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
        g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
        Dim rc As New Rectangle(0, 0, w, h)
        '얼굴 블루 그라디언트.
        Using bg As New Drawing2D.LinearGradientBrush(rc, Color.FromArgb(&H1C, &H5C, &HAD), Color.FromArgb(&H48, &HB2, &HE9), Drawing2D.LinearGradientMode.ForwardDiagonal)
            g.FillRectangle(bg, rc)
        End Using
        '상단 광택.
        Dim gloss As Integer = CInt(h * 0.52)
        Using glossBrush As New Drawing2D.LinearGradientBrush(New Rectangle(0, -1, w, gloss + 1), Color.FromArgb(90, 255, 255, 255), Color.FromArgb(0, 255, 255, 255), Drawing2D.LinearGradientMode.Vertical)
            g.FillRectangle(glossBrush, New Rectangle(0, 0, w, gloss))
        End Using
        '가운데 흰 'E' — Segoe UI Black.
        Using f As New Font("Segoe UI Black", h * 0.7F, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Using shade As New SolidBrush(Color.FromArgb(55, 0, 0, 0))  '옅은 그림자 = 입체감
                g.DrawString("E", f, shade, New RectangleF(1, 2, w, h), sf)
            End Using
            g.DrawString("E", f, Brushes.White, New RectangleF(0, 0, w, h), sf)
        End Using
    End Sub
    Private Sub logoLbl_Paint(sender As Object, e As System.Windows.Forms.PaintEventArgs) Handles logoLbl.Paint
        DrawLogoFace(e.Graphics, logoLbl.Width, logoLbl.Height)
    End Sub
    Private Declare Auto Function DestroyLogoIconHandle Lib "user32.dll" Alias "DestroyIcon" (hIcon As IntPtr) As Boolean

    '윈도우 타이틀바용 — 같은 로고 얼굴을 임의 크기의 아이콘으로. 호출 측에서 Dispose.
    Private Function CreateLogoIcon(size As Integer) As Icon
        ' The corner radius is 26% of the size; for example, a size of 32 gives CInt(8.32)=8. The
        ' clip path can be disposed right after SetClip because the Graphics keeps its own clip
        ' region.
        Dim bmp As New Bitmap(size, size)
        Using g = Graphics.FromImage(bmp)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            '둥근모서리를 치수에 맞춰 잘라낸다.
            Using path = RoundRect(size, size, CInt(size * 0.26))
                g.SetClip(path)
            End Using
            DrawLogoFace(g, size, size)
        End Using
        ' GetHicon creates an unmanaged handle that Icon.FromHandle does not own. Cloning yields
        ' an Icon that owns its own data, after which the temporary wrapper, the original handle
        ' and the bitmap are released, leaving only the returned clone for the caller to dispose.
        Dim hic As IntPtr = bmp.GetHicon()
        Dim ic = Icon.FromHandle(hic)
        Dim owned = CType(ic.Clone(), Icon)
        ic.Dispose()
        ' user32 is missing under Mono; the icon is still returned there.
        Try : DestroyLogoIconHandle(hic) : Catch : End Try
        bmp.Dispose()
        Return owned
    End Function

    ''' <summary>
    ''' Both buttons get a border size of 1 here. ApplyStartTheme sets btnPass's border to 0, so
    ''' whichever of the two runs last decides btnPass's border. Radii are 5 for btnPass and 8 for
    ''' btnRegister.
    ''' </summary>
    Private Sub RoundButtons()
        Try
            For Each b In {btnRegister, btnPass}
                b.FlatAppearance.BorderSize = 1
                Dim radius = If(b Is btnPass, 5, 8)
                b.Region = New Region(RoundRect(b.Width, b.Height, radius))
            Next
        Catch
        End Try
    End Sub

#Region "타일 아이콘 — Segoe MDL2 글리프"
    '글리프 코드를 흰색으로 그린 정사각 아이콘.
    Private Shared Function GlyphIcon(code As Integer, size As Integer) As Bitmap
        ' Draws one character from the Segoe MDL2 Assets symbol font in white, centred, at 62% of
        ' the square's size; for example, size 48 gives a 29.76-pixel font. The caller owns the
        ' returned bitmap.
        Dim bmp As New Bitmap(size, size)
        Using g = Graphics.FromImage(bmp)
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAliasGridFit
            Using f As New Font("Segoe MDL2 Assets", size * 0.62F, GraphicsUnit.Pixel)
                Using br As New SolidBrush(Color.White)
                    Dim sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                    g.DrawString(ChrW(code).ToString(), f, br, New RectangleF(0, 0, size, size), sf)
                End Using
            End Using
        End Using
        Return bmp
    End Function

    Private Sub SetTileGlyph(tile As TileItem, code As Integer)
        Try
            ' Tiles with no elements are left untouched, and only the first element receives the
            ' glyph, placed left of its text with both centred.
            If tile.Elements.Count = 0 Then Exit Sub
            Dim el = tile.Elements(0)
            el.Image = GlyphIcon(code, 48)
            el.ImageSize = New Size(48, 48)
            el.ImageToTextAlignment = TileControlImageToTextAlignment.Left
            el.ImageAlignment = TileItemContentAlignment.MiddleCenter
            el.TextAlignment = TileItemContentAlignment.MiddleCenter
        Catch
        End Try
    End Sub

    Private Sub LoadTileIcons()
        ' Each of these tiles gets a 48-px glyph through SetTileGlyph; the codes are character
        ' codes in that symbol font.
        SetTileGlyph(tileCurri, &HE8F1)
        SetTileGlyph(tileWeekly, &HE8A5)
        SetTileGlyph(tileEval, &HEB95)
        SetTileGlyph(tilePlan, &HE716)
        SetTileGlyph(tileTuk, &HE787)
        SetTileGlyph(tileTdrive, &HE753)
        SetTileGlyph(tileTnote, &HE70F)
        SetTileGlyph(tileResearch, &HE8B7)
        SetTileGlyph(tileAlrimi, &HE716)
        SetTileGlyph(tileChat, &HE8BD)
        SetTileGlyph(tileSpecial, &HE8EC)
        SetTileGlyph(tileEduMaterial, &HE82D)
        SetTileGlyph(tileWorkMaterial, &HE821)
        ' tileUserMgr is set directly rather than through SetTileGlyph. Its glyph is rendered at
        ' 72 px and displayed at 60x60, and its image-to-text and text alignments are left as they
        ' were.
        tileUserMgr.Elements(0).Image = GlyphIcon(&HE710, 72)
        tileUserMgr.Elements(0).ImageSize = New Size(60, 60)
        tileUserMgr.Elements(0).ImageAlignment = TileItemContentAlignment.MiddleCenter
        SetTileGlyph(tileRemote, &HE703)
        SetTileGlyph(tileHelp, &HE897)
        SetTileGlyph(tileOnboarding, &HE7C1)
        SetTileGlyph(tileTip, &HEA80)
        SetTileGlyph(tileMunjang, &HE8A1)
        SetTileGlyph(tileSurvey, &HED15)
    End Sub
#End Region

    Private Function 학반아이디() As String
        '전담·비교과이고 현재 학반이 정해졌으면 그 학반, 아니면 설정의 학년-반.
        Try
            Dim g = 현재구분()
            ' If either lookup throws, control falls back to the settings value; for example,
            ' gHaknyun "3" and gBan "2" give "3-2".
            If (g = "전담" OrElse g = "비교과") AndAlso 현재학반ID() <> "" Then Return 현재학반ID()
        Catch
        End Try
        Return AppSettings.gHaknyun & "-" & AppSettings.gBan
    End Function
    Private Function 그룹명() As String
        '그룹명 = '전담'·'비교과' 또는 'N학년'.
        Try
            Dim g = 현재구분()
            ' Otherwise, or if 현재구분 throws, the result is gHaknyun with 학년 appended; for example,
            ' "4" gives "4학년".
            If g = "전담" OrElse g = "비교과" Then Return g
        Catch
        End Try
        Return AppSettings.gHaknyun & "학년"
    End Function
    '학교명 — 설정의 학교명에서 어미 '초등학교'를 뗀 약칭.
    Private Function 학교약칭() As String
        Dim s = AppSettings.gSchool
        ' Only that exact four-character suffix is removed; any other name is returned unchanged.
        If s.EndsWith("초등학교") Then s = s.Substring(0, s.Length - 4)
        Return s
    End Function


    '시작화면 전체를 다크/밝음 톤에 맞춘다 — 타일, 배경, 로그인 영역, 버튼.
    Private Sub ApplyStartTheme()
        Try
            Dim dk = isDarkMode
            '배경 톤.
            tileControl.BackColor = If(dk, Color.FromArgb(19, 21, 25), Color.FromArgb(245, 247, 250))
            '타일 톤.
            Dim tb As Color, tbo As Color, thl As Color
            ' In the light tone the normal background and the border share one colour, so the
            ' tiles show no separate border until hovered.
            If dk Then
                '다크(짙은 남회색 타일).
                tb = Color.FromArgb(38, 43, 51) : tbo = Color.FromArgb(52, 59, 69) : thl = Color.FromArgb(48, 55, 67)
            Else
                '밝음(블루 타일).
                tb = Color.FromArgb(47, 111, 180) : tbo = Color.FromArgb(47, 111, 180) : thl = Color.FromArgb(52, 144, 205)
            End If
            ' Tiles held in hiddenTiles are included as well, so they also carry the current tone,
            ' not only the tiles returned by AllTilesByName.
            Dim tiles As New List(Of TileItem)(AllTilesByName().Values)
            tiles.AddRange(hiddenTiles.Values)
            For Each t In tiles
                t.AppearanceItem.Normal.BackColor = tb : t.AppearanceItem.Normal.BorderColor = tbo : t.AppearanceItem.Normal.Options.UseBackColor = True : t.AppearanceItem.Normal.Options.UseBorderColor = True
                t.AppearanceItem.Hovered.BackColor = thl : t.AppearanceItem.Hovered.BorderColor = tbo : t.AppearanceItem.Hovered.Options.UseBackColor = True : t.AppearanceItem.Hovered.Options.UseBorderColor = True
            Next
            '로그인 영역 — 학교·학반·비번 칸.
            lblSchool.BackColor = If(dk, Color.FromArgb(38, 41, 47), Color.White)
            lblSchool.ForeColor = If(dk, Color.FromArgb(232, 234, 237), Color.FromArgb(45, 45, 45))
            cmbHakban.BackColor = If(dk, Color.FromArgb(38, 41, 47), Color.White)
            cmbHakban.ForeColor = If(dk, Color.FromArgb(232, 234, 237), Color.Black)
            txtPass.BackColor = If(dk, Color.FromArgb(38, 41, 47), Color.White)
            txtPass.ForeColor = If(dk, Color.FromArgb(232, 234, 237), Color.Black)
            btnRegister.BackColor = If(dk, Color.FromArgb(30, 33, 40), Color.FromArgb(253, 246, 227))
            btnRegister.ForeColor = If(dk, Color.FromArgb(232, 205, 122), Color.FromArgb(41, 123, 188))
            '테두리 — 흰 배경(라이트)/어두운 배경(다크) 모두에서 보이도록.
            btnRegister.FlatAppearance.BorderSize = 1
            btnRegister.FlatAppearance.BorderColor = If(dk, Color.FromArgb(66, 61, 48), Color.FromArgb(224, 213, 176))
            btnPass.BackColor = If(dk, Color.FromArgb(25, 27, 31), Color.FromArgb(52, 138, 200))
            btnPass.ForeColor = If(dk, Color.FromArgb(217, 194, 122), Color.White)
            btnPass.FlatAppearance.BorderSize = 0
            btnCollapse.BackColor = If(dk, Color.FromArgb(32, 34, 38), Color.FromArgb(47, 128, 190))
            btnDarkMode.Text = If(dk, "☀ 밝은 모드", "🌙 다크 모드")
            '직접 그리는 영역(헤더/푸터) — 톤 전환 시 다시 그린다.
            headerPanel.Invalidate() : footerPanel.Invalidate() : tileControl.Refresh()
            '캡션(제목줄) 색도 톤에 맞춘다.
            If Me.IsHandleCreated Then ApplyCaptionColor()
        Catch : End Try
    End Sub

    Private Sub SetSideCollapsed(c As Boolean)
        Try
            sideCollapsed = c
            ' Only controls visible at collapse time are recorded in collapsedHidden, and
            ' expanding makes exactly those visible again. Controls that were already hidden stay
            ' hidden, and btnCollapse is never touched.
            If c Then
                collapsedHidden.Clear()
                For Each cc As Control In headerPanel.Controls
                    If cc IsNot btnCollapse AndAlso cc.Visible Then
                        collapsedHidden.Add(cc) : cc.Visible = False
                    End If
                Next
            Else
                For Each cc In collapsedHidden : cc.Visible = True : Next
                collapsedHidden.Clear()
                UpdatePassUI()  '비번관련 표시 유지
            End If
            headerPanel.Width = If(c, SIDE_W_MINI, SIDE_W_FULL)
            btnCollapse.Text = If(c, "▶", "◀")
            '토글 버튼 = 사이드바 우상단(우측 끝, 접힘/펼침 모두).
            btnCollapse.Left = headerPanel.Width - btnCollapse.Width - If(c, 12, 8)
            headerPanel.Invalidate()
        Catch : End Try
    End Sub
    Private Sub OnCollapseClick(sender As Object, e As EventArgs) Handles btnCollapse.Click
        SetSideCollapsed(Not sideCollapsed)
        ' The state is stored as the string "1" or "0" after the toggle, so the registry always
        ' holds the state just applied.
        WriteReg("시작패널접힘", If(sideCollapsed, "1", "0"))  '접힘/펼침 상태 기억
    End Sub

    ''' <summary>
    ''' This handler has no Handles clause. It draws a lamp to the left of where the button's text
    ''' would sit if centred in the space after an 18-px pad. Example: width 120, text width 60 and
    ''' height 30 give contentLeft=39, bubx=21 and cy=7. The layers are a translucent halo 3 px
    ''' wider on each side, a top-to-bottom gradient bulb, a small highlight and two grey bars
    ''' beneath the bulb.
    ''' </summary>
    Private Sub PaintLampBulb(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim b = CType(sender, Button)
            Dim g = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim bulb As Integer = 11
            Dim gapR As Integer = 7
            Dim padL As Integer = 18
            Dim bulbH As Integer = bulb + 4
            Dim tw As Integer = System.Windows.Forms.TextRenderer.MeasureText(b.Text, b.Font).Width
            Dim contentLeft As Integer = padL + Math.Max(0, (b.Width - padL - tw) \ 2)
            ' The bulb sits 7 px left of the estimated text start but never closer than 6 px to
            ' the button's left edge.
            Dim bubx As Integer = Math.Max(6, contentLeft - bulb - gapR)
            Dim cy As Integer = (b.Height - bulbH) \ 2
            Using sb2 As New SolidBrush(Color.FromArgb(42, 242, 201, 76))
                g.FillEllipse(sb2, bubx - 3, cy - 3, bulb + 6, bulb + 6)
            End Using
            Using gb2 As New Drawing2D.LinearGradientBrush(New Rectangle(bubx, cy, bulb, bulb), Color.FromArgb(255, 240, 190), Color.FromArgb(214, 164, 32), 90.0F)
                g.FillEllipse(gb2, bubx, cy, bulb, bulb)
            End Using
            Using sh As New SolidBrush(Color.FromArgb(150, 255, 255, 235))
                g.FillEllipse(sh, bubx + 2, cy + 2, 4, 3)
            End Using
            Using bs As New SolidBrush(Color.FromArgb(150, 155, 160))
                g.FillRectangle(bs, bubx + 3, cy + bulb - 1, bulb - 6, 2)
                g.FillRectangle(bs, bubx + 3, cy + bulb + 2, bulb - 6, 2)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' This uses the same placement rule as PaintLampBulb with a 12-px pad, a 5-px gap and a 4-px
    ''' minimum edge. It draws a 7-px yellow dot inside a translucent halo 2 px wider on each side.
    ''' </summary>
    Private Sub PaintLampDot(sender As Object, e As System.Windows.Forms.PaintEventArgs)
        Try
            Dim b = CType(sender, Button)
            Dim g = e.Graphics
            g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
            Dim dot As Integer = 7
            Dim gapR As Integer = 5
            Dim padL As Integer = 12
            Dim tw As Integer = System.Windows.Forms.TextRenderer.MeasureText(b.Text, b.Font).Width
            Dim contentLeft As Integer = padL + Math.Max(0, (b.Width - padL - tw) \ 2)
            Dim bubx As Integer = Math.Max(4, contentLeft - dot - gapR)
            Dim cy As Integer = (b.Height - dot) \ 2
            Using sb2 As New SolidBrush(Color.FromArgb(50, 255, 210, 74))
                g.FillEllipse(sb2, bubx - 2, cy - 2, dot + 4, dot + 4)
            End Using
            Using gb2 As New SolidBrush(Color.FromArgb(242, 201, 76))
                g.FillEllipse(gb2, bubx, cy, dot, dot)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The window handle exists by the time Shown fires, so the caption colour is applied here on
    ''' the first display.
    ''' </summary>
    Private Sub StartForm_Shown_Caption(sender As Object, e As EventArgs) Handles Me.Shown
        ApplyCaptionColor()
    End Sub

    Private Sub OnDarkModeClick(sender As Object, e As EventArgs) Handles btnDarkMode.Click
        '시작화면 다크/밝음 토글(사이드바 하단 버튼).
        isDarkMode = Not isDarkMode
        WriteReg("시작다크모드", If(isDarkMode, "1", "0"))
        ApplyStartTheme()
    End Sub
End Class
End Namespace
