' Builds a sample main screen that shows twelve function cards, grouped by role, inside
' contentPanel in one of four visual themes. The constructor reads display values from
' AppSettings, with fallbacks, and reads a start theme from an environment variable. OnShown does
' the first render, each theme button re-renders on click, and width changes of contentPanel
' re-render the current theme. RenderTheme is the single entry point: it restyles the buttons,
' disposes the old children and calls one theme renderer, which places a SectionLabel per role and
' one card per item. RenderTheme and the resize handler share the _rendering flag and _lastWidth
' to block nested renders and ignore small width changes.
Imports System.Drawing.Drawing2D

Namespace Forms
Public Class MainDesignSampleForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Source data for every theme. Role must match an entry in roleOrder, or the item is never
    ''' placed. Title doubles as the key into the launchpad color map.
    ''' </summary>
    Private ReadOnly funcs() As FuncItem = {
        New FuncItem("📅", "학사일정", "3.2 시업식", "관리자"),
        New FuncItem("🗓️", "시간표", "21주차", "관리자"),
        New FuncItem("📚", "교육과정", "진도 78%", "관리자"),
        New FuncItem("🏫", "학교행사", "이번달 3건", "관리자"),
        New FuncItem("📖", "검인정교과서", "11과목", "관리자"),
        New FuncItem("📁", "자료관리", "동기화", "관리자"),
        New FuncItem("⚙️", "환경설정", "설정", "관리자"),
        New FuncItem("✏️", "주간학습", "21주차 안내", "담임"),
        New FuncItem("📈", "진도표", "교과별 진도", "담임"),
        New FuncItem("🎒", "학년행사", "학년별 입력", "담임"),
        New FuncItem("🗓️", "전담시간표", "기본·연간", "전담"),
        New FuncItem("🎵", "전담교육과정", "체육·음악·영어", "전담")
    }
    ''' <summary>
    ''' Sets the order of the role sections in every theme. Each renderer loops over this array and,
    ''' inside it, filters funcs by Role, so items keep their array order within a section.
    ''' </summary>
    Private ReadOnly roleOrder As String() = {"관리자", "담임", "전담"}

    Private teacher As String
    Private school As String
    Private gradeClass As String
    Private hakki As String
    ''' <summary>
    ''' Theme currently on screen. The resize handler re-renders this one, not _startTheme.
    ''' </summary>
    Private currentTheme As Integer = 1
    ''' <summary>
    ''' Theme rendered first in OnShown. It stays 1 unless EASYEDU_THEME parses to a value from 1 to
    ''' 4.
    ''' </summary>
    Private _startTheme As Integer = 1
    ''' <summary>
    ''' Reentrancy guard. It is true while RenderTheme rebuilds the panel, so the resize handler and
    ''' nested RenderTheme calls return at once.
    ''' </summary>
    Private _rendering As Boolean = False
    ''' <summary>
    ''' Width of contentPanel at the last render. -1 means nothing has been rendered yet.
    ''' </summary>
    Private _lastWidth As Integer = -1
    Private contentBgColor As Color = Color.White

    ''' <summary>
    ''' One launcher entry. Every card factory reads all four fields: Icon, Title and Subtitle for
    ''' display, Role for grouping.
    ''' </summary>
    Private Structure FuncItem
        Public Icon As String
        Public Title As String
        Public Subtitle As String
        Public Role As String
        Public Sub New(ic As String, t As String, s As String, r As String)
            Icon = ic : Title = t : Subtitle = s : Role = r
        End Sub
    End Structure

    ''' <summary>
    ''' Only gathers state. Nothing is drawn until OnShown, so the layout uses the client width the
    ''' panel has once shown.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        EasyEduDesign.ApplyHeaderGradient(toolbarPanel)

        ' An empty string in the settings falls back to a default display value, so the greeting
        ' labels never show a blank name.
        teacher = If(AppSettings.gTeacher <> "", AppSettings.gTeacher, "선생")
        school = If(AppSettings.gSchool <> "", AppSettings.gSchool, "우리초등학교")
        ' A zero grade or class is treated as 1. With both settings at 0, gradeClass becomes
        ' "1-1".
        Dim h = If(AppSettings.gHaknyun = 0, 1, AppSettings.gHaknyun)
        Dim b = If(AppSettings.gBan = 0, 1, AppSettings.gBan)
        gradeClass = h & "-" & b
        hakki = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")

        ' Any failure while reading the environment is swallowed, which leaves _startTheme at 1.
        Try
            Dim env = System.Environment.GetEnvironmentVariable("EASYEDU_THEME")
            Dim n As Integer
            ' A null variable becomes "" and fails TryParse. " 3 " trims to 3 and is accepted,
            ' while "5" or "0" is rejected by the range check.
            If Integer.TryParse((If(env, "")).Trim(), n) AndAlso n >= 1 AndAlso n <= 4 Then _startTheme = n
        Catch : End Try

        ' Subscribed after InitializeComponent, so the handler cannot run before contentPanel
        ' exists. It still ignores events until the handle is created.
        AddHandler contentPanel.SizeChanged, AddressOf OnContentResized
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        ' Records the starting width before the first render, so the first resize is measured
        ' against the shown width rather than -1.
        _lastWidth = contentPanel.ClientSize.Width
        RenderTheme(_startTheme)
    End Sub

    Private Sub OnContentResized(sender As Object, e As EventArgs)
        ' Skips resize events raised while a render is in progress or before the form has a
        ' handle.
        If _rendering OrElse Not IsHandleCreated Then Return
        Dim w = contentPanel.ClientSize.Width
        ' Example: after a render at width 800, a resize to 812 is ignored, while 825 re-renders
        ' and stores 825. Small drags therefore do not rebuild every control.
        If Math.Abs(w - _lastWidth) < 20 Then Return
        _lastWidth = w
        RenderTheme(currentTheme)
    End Sub

    Private Sub btnTheme1_Click(sender As Object, e As EventArgs) Handles btnTheme1.Click
        RenderTheme(1)
    End Sub

    Private Sub btnTheme2_Click(sender As Object, e As EventArgs) Handles btnTheme2.Click
        RenderTheme(2)
    End Sub

    Private Sub btnTheme3_Click(sender As Object, e As EventArgs) Handles btnTheme3.Click
        RenderTheme(3)
    End Sub

    Private Sub btnTheme4_Click(sender As Object, e As EventArgs) Handles btnTheme4.Click
        RenderTheme(4)
    End Sub

    ''' <summary>
    ''' Rebuilds the whole content area for theme n. A value outside 1 to 4 highlights no button and
    ''' leaves the panel empty after clearing.
    ''' </summary>
    Private Sub RenderTheme(n As Integer)
        ' Returns when a render is already running, so a SizeChanged event raised during the
        ' rebuild cannot start a second render.
        If _rendering Then Return
        _rendering = True
        currentTheme = n

        Dim tBtns = {btnTheme1, btnTheme2, btnTheme3, btnTheme4}
        For i As Integer = 0 To 3
            ' The button for the active theme (index n-1) gets inverted colors, white background
            ' and blue text. The other three get the blue fill.
            If i = n - 1 Then
                tBtns(i).BackColor = Color.White
                tBtns(i).ForeColor = Color.FromArgb(28, 104, 170)
            Else
                tBtns(i).BackColor = Color.FromArgb(64, 140, 200)
                tBtns(i).ForeColor = Color.White
            End If
            tBtns(i).FlatAppearance.BorderSize = 0
        Next

        ' Suspends layout across many Controls.Add calls. ResumeLayout(True) then applies one
        ' layout pass at the end.
        contentPanel.SuspendLayout()

        ClearContent()
        Select Case n
            Case 1 : RenderSoftCard()
            Case 2 : RenderWarmClass()
            Case 3 : RenderSeasonal()
            Case 4 : RenderLaunchpad()
        End Select
        contentPanel.ResumeLayout(True)
        _rendering = False
    End Sub

    ''' <summary>
    ''' Copies the children first because disposing a control removes it from its parent's Controls
    ''' collection, which would change the collection during the For Each. Disposing also frees the
    ''' handles and fonts the old cards created.
    ''' </summary>
    Private Sub ClearContent()
        Dim children As New List(Of Control)()
        For Each c As Control In contentPanel.Controls
            children.Add(c)
        Next
        contentPanel.Controls.Clear()
        For Each c As Control In children
            c.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Clips c to a rounded rectangle built from its current size. It must be called after Size is
    ''' set, and a later size change is not reflected.
    ''' </summary>
    Private Shared Sub Round(c As Control, r As Integer)
        Dim w = c.Width, h = c.Height
        ' A zero or negative size has no shape, so the Region is left unchanged.
        If w <= 0 OrElse h <= 0 Then Return
        Using path As New GraphicsPath()
        ' Clamps the radius to half of each side. For example, Round on a 96x20 control with r=14
        ' gives r=10, so opposite corner arcs meet without overlapping.
        If r * 2 > w Then r = w \ 2
        If r * 2 > h Then r = h \ 2
        path.AddArc(0, 0, r * 2, r * 2, 180, 90)
        ' The -1 keeps the right and bottom arcs inside the control's last pixel column and row.
        path.AddArc(w - r * 2 - 1, 0, r * 2, r * 2, 270, 90)
        path.AddArc(w - r * 2 - 1, h - r * 2 - 1, r * 2, r * 2, 0, 90)
        path.AddArc(0, h - r * 2 - 1, r * 2, r * 2, 90, 90)
        path.CloseFigure()
        c.Region = New Region(path)
        End Using
    End Sub

    Private Sub SetContentBg(c As Color)
        contentBgColor = c
        contentPanel.BackColor = c
    End Sub

    ''' <summary>
    ''' Adds a 5x20 accent bar and a bold label at (x, y). Returns y + 34, the top for the next row,
    ''' which every renderer assigns back to y.
    ''' </summary>
    Private Function SectionLabel(text As String, x As Integer, y As Integer, fg As Color, accent As Color) As Integer
        Dim bar As New Panel With {
            .Location = New Point(x, y + 4),
            .Size = New Size(5, 20),
            .BackColor = accent
        }
        contentPanel.Controls.Add(bar)
        Dim lbl As New Label With {
            .Text = text,
            .AutoSize = True,
            .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold),
            .ForeColor = fg,
            .Location = New Point(x + 14, y)
        }
        contentPanel.Controls.Add(lbl)
        Return y + 34
    End Function

    ' ─── 테마 1: 소프트카드 (토스/네이버 톤 ─ 흰 배경에 파스텔 카드) ───
    Private Sub RenderSoftCard()
        SetContentBg(Color.White)
        ' x is both the left margin and the right margin used in the wrap test.
        Dim x = 28, y = 24

        Dim lblHi As New Label With {
            .AutoSize = True, .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 18.0F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(44, 90, 171),
            .Location = New Point(x, y),
            .Text = "안녕하세요, " & teacher & " 선생님 👋"
        }
        contentPanel.Controls.Add(lblHi)
        Dim lblSub As New Label With {
            .AutoSize = True, .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 10.5F),
            .ForeColor = Color.FromArgb(120, 130, 145),
            .Location = New Point(x + 2, y + 36),
            .Text = school & "  ·  " & gradeClass & "  ·  " & hakki & "  ·  2026학년도"
        }
        contentPanel.Controls.Add(lblSub)
        ' Moves below the greeting (36 px) and the subtitle line to start the first section.
        y += 78

        Dim blue = Color.FromArgb(44, 90, 171)
        Dim amber = Color.FromArgb(224, 164, 88)
        ' Layout loop: cards go left to right with an 18 px gap. After each card the loop checks
        ' whether another 236 px card would fit before the right margin, and wraps if not. Example
        ' at width 800: cards sit at x 28, 282 and 536. ix then becomes 790, and 790+236 > 772, so
        ' the row wraps and y grows by 114.
        For Each roleName In roleOrder
            y = SectionLabel(roleName, x, y, Color.FromArgb(70, 80, 95), amber)
            Dim ix = x
            For Each f In funcs
                If f.Role <> roleName Then Continue For
                Dim card = MakeSoftCard(f, blue, amber)
                card.Location = New Point(ix, y)
                contentPanel.Controls.Add(card)
                ix += card.Width + 18
                If ix + card.Width > contentPanel.ClientSize.Width - x Then
                    ix = x
                    y += card.Height + 18
                End If
            Next
            ' When the row wrapped right after its last card, ix is back at x and y already moved
            ' down. Otherwise the unfinished row's height is added here (110, roughly card height
            ' plus a gap).
            If ix > x Then y += 110
            y += 14
        Next
    End Sub

    ''' <summary>
    ''' Pale card with a thin border. Its background switches to a warm tint while the pointer is
    ''' over the card or any of its labels.
    ''' </summary>
    Private Function MakeSoftCard(f As FuncItem, titleClr As Color, amber As Color) As Panel
        Dim card As New Panel With {
            .Size = New Size(236, 96),
            .BackColor = Color.FromArgb(248, 250, 253),
            .Cursor = Cursors.Hand
        }
        ' Rounded here, while Size is already 236x96.
        Round(card, 14)
        Dim baseBg = card.BackColor

        AddHandler card.Paint,
            Sub(s, e)
                Using pen As New Pen(Color.FromArgb(228, 234, 242), 1.0F)
                    e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                    ' DrawRectangle covers width+1 pixels, so width-1 keeps the right and bottom
                    ' edges visible.
                    Dim rc As New Rectangle(0, 0, card.Width - 1, card.Height - 1)
                    e.Graphics.DrawRectangle(pen, rc)
                End Using
            End Sub

        Dim icoLbl As New Label With {
            .Text = f.Icon, .AutoSize = False, .Size = New Size(52, 52),
            .Font = New Font("Segoe UI Emoji", 22.0F),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Location = New Point(14, 22), .BackColor = Color.Transparent
        }
        Dim titleLbl As New Label With {
            .Text = f.Title, .AutoSize = True,
            .Font = New Font("맑은 고딕", 12.5F, FontStyle.Bold),
            .ForeColor = titleClr,
            .Location = New Point(74, 22), .BackColor = Color.Transparent
        }
        Dim sub2Lbl As New Label With {
            .Text = f.Subtitle, .AutoSize = True,
            .Font = New Font("맑은 고딕", 9.5F),
            .ForeColor = Color.FromArgb(140, 150, 165),
            .Location = New Point(76, 52), .BackColor = Color.Transparent
        }
        card.Controls.Add(icoLbl) : card.Controls.Add(titleLbl) : card.Controls.Add(sub2Lbl)

        Dim hoverBg = Color.FromArgb(255, 250, 240)
        Dim restoreBg = baseBg
        ' The handlers go on the labels too, because moving onto a child label raises MouseLeave
        ' on the card. The labels' MouseEnter keeps the hover color while the pointer stays
        ' anywhere on the card.
        For Each c As Control In {card, icoLbl, titleLbl, sub2Lbl}
            AddHandler c.MouseEnter, Sub() card.BackColor = hoverBg
            AddHandler c.MouseLeave, Sub() card.BackColor = restoreBg
        Next
        Return card
    End Function

    ' ─── 테마 2: 따뜻한교실 (우드톤 + 화이트보드 인덱스 카드 느낌) ───
    Private Sub RenderWarmClass()
        SetContentBg(Color.FromArgb(250, 246, 238))
        Dim x = 28, y = 24

        ' Full-width header strip. Its width is derived from the panel's current width minus both
        ' margins. The Anchor lets it stretch until the next re-render rebuilds it.
        Dim wood As New Panel With {
            .Location = New Point(x, y),
            .Size = New Size(contentPanel.ClientSize.Width - x * 2 - 4, 66),
            .BackColor = Color.FromArgb(46, 93, 78),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        }
        Round(wood, 12)
        Dim w1 As New Label With {
            .Text = "🏫 " & school, .AutoSize = True, .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 15.0F, FontStyle.Bold),
            .ForeColor = Color.White, .Location = New Point(22, 12)
        }
        Dim w2 As New Label With {
            .Text = teacher & " 선생님  ·  " & gradeClass & "  ·  " & hakki,
            .AutoSize = True, .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 10.0F),
            .ForeColor = Color.FromArgb(208, 226, 216), .Location = New Point(24, 40)
        }
        wood.Controls.Add(w1) : wood.Controls.Add(w2)
        contentPanel.Controls.Add(wood)
        ' Header height 66 plus a 20 px gap before the first section.
        y += 86

        Dim brown = Color.FromArgb(176, 137, 104)
        Dim ink = Color.FromArgb(90, 70, 50)
        For Each roleName In roleOrder
            y = SectionLabel(roleName, x, y, ink, brown)
            Dim ix = x
            For Each f In funcs
                If f.Role <> roleName Then Continue For
                Dim card = MakeWarmCard(f, brown, ink)
                card.Location = New Point(ix, y)
                contentPanel.Controls.Add(card)
                ix += card.Width + 18
                If ix + card.Width > contentPanel.ClientSize.Width - x Then
                    ix = x
                    y += card.Height + 18
                End If
            Next
            If ix > x Then y += 110
            y += 14
        Next
    End Sub

    ''' <summary>
    ''' The parameter named wood draws the border and brown colors the title. The caller passes its
    ''' brown, then its ink, in that order.
    ''' </summary>
    Private Function MakeWarmCard(f As FuncItem, wood As Color, brown As Color) As Panel
        ' 화이트보드 메뉴 인덱스 카드 ─ 미색 배경, 나무 테두리
        Dim card As New Panel With {
            .Size = New Size(236, 96),
            .BackColor = Color.FromArgb(255, 252, 245),
            .Cursor = Cursors.Hand
        }
        Round(card, 14)
        Dim baseBg = card.BackColor
        AddHandler card.Paint,
            Sub(s, e)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using pen As New Pen(wood, 1.6F)
                    ' The 1.6 px pen is wider than one pixel, so the rectangle is shrunk by 2 to
                    ' keep the stroke inside the clipped region.
                    Dim rc As New Rectangle(0, 0, card.Width - 2, card.Height - 2)
                    e.Graphics.DrawRectangle(pen, rc)
                End Using
            End Sub
        Dim icoLbl As New Label With {
            .Text = f.Icon, .AutoSize = False, .Size = New Size(52, 52),
            .Font = New Font("Segoe UI Emoji", 22.0F),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Location = New Point(14, 22), .BackColor = Color.Transparent
        }
        Dim titleLbl As New Label With {
            .Text = f.Title, .AutoSize = True,
            .Font = New Font("맑은 고딕", 12.5F, FontStyle.Bold),
            .ForeColor = brown,
            .Location = New Point(74, 22), .BackColor = Color.Transparent
        }
        Dim sub2Lbl As New Label With {
            .Text = f.Subtitle, .AutoSize = True,
            .Font = New Font("맑은 고딕", 9.5F),
            .ForeColor = Color.FromArgb(150, 128, 104),
            .Location = New Point(76, 52), .BackColor = Color.Transparent
        }
        card.Controls.Add(icoLbl) : card.Controls.Add(titleLbl) : card.Controls.Add(sub2Lbl)
        Dim hoverBg = Color.FromArgb(250, 240, 224)
        Dim restoreBg = baseBg
        For Each c As Control In {card, icoLbl, titleLbl, sub2Lbl}
            AddHandler c.MouseEnter, Sub() card.BackColor = hoverBg
            AddHandler c.MouseLeave, Sub() card.BackColor = restoreBg
        Next
        Return card
    End Function

    ' ─── 테마 3: 사계절 ───
    Private Function CurrentSeason() As Integer
        ' 0=봄,1=여름,2=가을,3=겨울
        Dim m As Integer = 7
        Try : m = DateTime.Now.Month : Catch : End Try
        ' Months 12, 1 and 2 land in Case Else and give index 3. The result indexes the four
        ' parallel arrays in RenderSeasonal.
        Select Case m
            Case 3 To 5 : Return 0
            Case 6 To 8 : Return 1
            Case 9 To 11 : Return 2
            Case Else : Return 3
        End Select
    End Function

    Private Sub RenderSeasonal()
        Dim season = CurrentSeason()
        Dim seasons = {"봄", "여름", "가을", "겨울"}
        Dim emojis = {"🌸", "☀️", "🍁", "❄️"}
        ' Four parallel arrays indexed by season. accents and accentsDark form the banner
        ' gradient's start and end colors, and bgTints colors the panel.
        Dim accents = {Color.FromArgb(127, 176, 105), Color.FromArgb(46, 139, 139), Color.FromArgb(201, 123, 60), Color.FromArgb(91, 138, 166)}
        Dim accentsDark = {Color.FromArgb(96, 150, 80), Color.FromArgb(28, 110, 110), Color.FromArgb(168, 96, 42), Color.FromArgb(66, 108, 138)}
        Dim bgTints = {Color.FromArgb(240, 248, 236), Color.FromArgb(234, 246, 246), Color.FromArgb(250, 242, 234), Color.FromArgb(236, 243, 248)}
        Dim acc = accents(season)
        SetContentBg(bgTints(season))
        Dim x = 28, y = 22

        Dim banner As New Panel With {
            .Location = New Point(x, y),
            .Size = New Size(contentPanel.ClientSize.Width - x * 2 - 4, 92),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        }
        Round(banner, 14)
        ' Copied to locals so the Paint lambda captures fixed colors for this render.
        Dim bStart = accents(season), bEnd = accentsDark(season)
        AddHandler banner.Paint,
            Sub(s, e)
                Dim r = banner.ClientRectangle
                ' LinearGradientBrush rejects an empty rectangle, so painting is skipped while the
                ' banner has zero width.
                If r.Width > 0 Then
                    Using br As New LinearGradientBrush(r, bStart, bEnd, LinearGradientMode.Horizontal)
                        e.Graphics.FillRectangle(br, r)
                    End Using
                End If
            End Sub
        Dim bT As New Label With {
            .Text = emojis(season) & " " & seasons(season) & " · 21주차 (7.20 ~ 7.23)",
            .AutoSize = True, .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 16.0F, FontStyle.Bold),
            .ForeColor = Color.White, .Location = New Point(24, 16)
        }
        Dim bS As New Label With {
            .Text = "방학식 D-7  ·  " & school & " " & gradeClass & " " & teacher & " 선생님",
            .AutoSize = True, .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 10.5F),
            .ForeColor = Color.FromArgb(230, 245, 245), .Location = New Point(26, 52)
        }
        banner.Controls.Add(bT) : banner.Controls.Add(bS)
        contentPanel.Controls.Add(banner)
        ' Banner height 92 plus a 20 px gap.
        y += 112

        For Each roleName In roleOrder
            y = SectionLabel(roleName, x, y, Color.FromArgb(60, 80, 80), acc)
            Dim ix = x
            For Each f In funcs
                If f.Role <> roleName Then Continue For
                Dim card = MakeSeasonCard(f, acc)
                card.Location = New Point(ix, y)
                contentPanel.Controls.Add(card)
                ix += card.Width + 18
                If ix + card.Width > contentPanel.ClientSize.Width - x Then
                    ix = x
                    y += card.Height + 18
                End If
            Next
            If ix > x Then y += 110
            y += 14
        Next
    End Sub

    Private Function MakeSeasonCard(f As FuncItem, accent As Color) As Panel
        ' Blends the accent one part to five parts white. Example: accent (127,176,105) gives
        ' (1402/6, 1451/6, 1380/6), which rounds to (234,242,230).
        Dim tint = Color.FromArgb(CInt((accent.R + 255 * 5) / 6), CInt((accent.G + 255 * 5) / 6), CInt((accent.B + 255 * 5) / 6))
        Dim card As New Panel With {
            .Size = New Size(236, 96),
            .BackColor = tint,
            .Cursor = Cursors.Hand
        }
        Round(card, 14)
        Dim baseBg = card.BackColor
        AddHandler card.Paint,
            Sub(s, e)
                e.Graphics.SmoothingMode = SmoothingMode.AntiAlias
                Using br As New SolidBrush(accent)
                    ' Paints a 5 px accent stripe on the left edge, inset 14 px top and bottom. On
                    ' a 96 px card that makes it 68 px tall.
                    e.Graphics.FillRectangle(br, 0, 14, 5, card.Height - 28)
                End Using
            End Sub
        Dim icoLbl As New Label With {
            .Text = f.Icon, .AutoSize = False, .Size = New Size(52, 52),
            .Font = New Font("Segoe UI Emoji", 22.0F),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Location = New Point(16, 22), .BackColor = Color.Transparent
        }
        Dim titleLbl As New Label With {
            .Text = f.Title, .AutoSize = True,
            .Font = New Font("맑은 고딕", 12.5F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(40, 60, 60),
            .Location = New Point(76, 22), .BackColor = Color.Transparent
        }
        Dim sub2Lbl As New Label With {
            .Text = f.Subtitle, .AutoSize = True,
            .Font = New Font("맑은 고딕", 9.5F),
            .ForeColor = Color.FromArgb(90, 120, 120),
            .Location = New Point(78, 52), .BackColor = Color.Transparent
        }
        card.Controls.Add(icoLbl) : card.Controls.Add(titleLbl) : card.Controls.Add(sub2Lbl)
        ' Hover switches to plain white and leave restores the tint. As in the other cards, the
        ' handlers sit on the card and all three labels.
        Dim seasonHover = Color.White
        Dim restoreBg = baseBg
        For Each c As Control In {card, icoLbl, titleLbl, sub2Lbl}
            AddHandler c.MouseEnter, Sub() card.BackColor = seasonHover
            AddHandler c.MouseLeave, Sub() card.BackColor = restoreBg
        Next
        Return card
    End Function

    ' ─── 테마 4: 런치패드 (앱 서랍 아이콘) ───
    Private Sub RenderLaunchpad()
        SetContentBg(Color.FromArgb(30, 42, 58))
        Dim x = 34, y = 24
        Dim title As New Label With {
            .Text = "🎓 " & school & "  ·  " & teacher & " 선생님  ·  " & hakki,
            .AutoSize = True, .BackColor = Color.Transparent,
            .Font = New Font("맑은 고딕", 15.0F, FontStyle.Bold),
            .ForeColor = Color.White, .Location = New Point(x, y)
        }
        contentPanel.Controls.Add(title)
        y += 54

        ' Per-title tile colors. The initializer calls Add, so a repeated key would throw. Titles
        ' missing from the map use the fallback color on the next lines.
        Dim iconClr As New Dictionary(Of String, Color) From {
            {"학사일정", Color.FromArgb(91, 155, 213)},
            {"시간표", Color.FromArgb(112, 173, 122)},
            {"교육과정", Color.FromArgb(197, 126, 60)},
            {"학교행사", Color.FromArgb(214, 110, 110)},
            {"검인정교과서", Color.FromArgb(142, 120, 200)},
            {"자료관리", Color.FromArgb(86, 170, 170)},
            {"환경설정", Color.FromArgb(120, 134, 150)},
            {"주간학습", Color.FromArgb(211, 162, 56)},
            {"진도표", Color.FromArgb(96, 170, 120)},
            {"학년행사", Color.FromArgb(180, 120, 170)},
            {"전담시간표", Color.FromArgb(120, 150, 200)},
            {"전담교육과정", Color.FromArgb(170, 110, 150)}
        }
        For Each roleName In roleOrder
            y = SectionLabel(roleName, x, y, Color.FromArgb(180, 195, 215), Color.FromArgb(120, 160, 220))
            Dim ix = x
            For Each f In funcs
                If f.Role <> roleName Then Continue For
                ' For example, the title "학사일정" gets (91,155,213). A title with no entry gets
                ' (100,130,170).
                Dim clr = If(iconClr.ContainsKey(f.Title), iconClr(f.Title), Color.FromArgb(100, 130, 170))
                Dim tile = MakeLaunchTile(f, clr)
                tile.Location = New Point(ix, y)
                contentPanel.Controls.Add(tile)
                ' Steps by the wrapper width of 128 plus 22. A wrap adds the wrapper height 120
                ' plus 26, and an unfinished row adds 130.
                ix += tile.Width + 22
                If ix + tile.Width > contentPanel.ClientSize.Width - x Then
                    ix = x
                    y += tile.Height + 26
                End If
            Next
            If ix > x Then y += 130
            y += 16
        Next
    End Sub

    ''' <summary>
    ''' Returns a 128x120 transparent wrapper. It holds a 96x96 rounded colored tile centered
    ''' horizontally ((128-96)/2 = 16) and a title label below it.
    ''' </summary>
    Private Function MakeLaunchTile(f As FuncItem, clr As Color) As Panel
        Dim wrapper As New Panel With {
            .Size = New Size(128, 120),
            .BackColor = Color.Transparent
        }
        Dim tile As New Panel With {
            .Size = New Size(96, 96),
            .Location = New Point(16, 0),
            .BackColor = clr,
            .Cursor = Cursors.Hand
        }
        Round(tile, 20)
        Dim baseTileBg = clr
        ' Docked to fill the tile, so the icon label covers the whole rounded area and receives
        ' the mouse events there.
        Dim ico As New Label With {
            .Text = f.Icon, .Dock = DockStyle.Fill,
            .Font = New Font("Segoe UI Emoji", 30.0F),
            .TextAlign = ContentAlignment.MiddleCenter,
            .BackColor = Color.Transparent
        }
        tile.Controls.Add(ico)
        Dim t As New Label With {
            .Text = f.Title,
            .AutoSize = False, .Size = New Size(128, 20),
            .Location = New Point(0, 98),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold),
            .ForeColor = Color.FromArgb(225, 232, 242),
            .BackColor = Color.Transparent
        }
        wrapper.Controls.Add(tile) : wrapper.Controls.Add(t)

        ' Lightens each channel by 28, capped at 255. Example: (91,155,213) becomes (119,183,241).
        Dim hoverTileBg = Color.FromArgb(Math.Min(255, clr.R + 28), Math.Min(255, clr.G + 28), Math.Min(255, clr.B + 28))
        Dim restoreTileBg = baseTileBg
        ' Only the tile and its icon react to hover. The caption label under the tile does not
        ' change the color.
        For Each c As Control In {tile, ico}
            AddHandler c.MouseEnter, Sub() tile.BackColor = hoverTileBg
            AddHandler c.MouseLeave, Sub() tile.BackColor = restoreTileBg
        Next
        Return wrapper
    End Function

End Class
End Namespace
