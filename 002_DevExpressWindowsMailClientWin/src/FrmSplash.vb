' Shows a borderless, always-on-top splash card that fades in, animates a looping progress bar,
' and later fades out and closes itself. Two timers drive it: a 33 ms animation timer advances a
' shared tick counter that the fade-in and the moving bar segment both read, and a 40-second
' safety timer calls FadeOutAndClose if nothing else has. A closing flag guards FadeOutAndClose,
' so repeated calls start only one fade-out timer, which stops the animation timer and closes the
' form once opacity reaches 0.1 or below. A separate PreWarm module loads a fixed list of library
' assemblies on a low-priority background thread.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Windows.Forms

Friend Class SplashForm
    Inherits Form

    ''' <summary>
    ''' Runs from construction until the fade-out finishes, bumping _tick and repainting on each
    ''' tick.
    ''' </summary>
    Private ReadOnly _anim As Timer
    Private ReadOnly _safety As Timer
    ''' <summary>
    ''' Frame counter that is never reset; DrawProgressBar and DrawDots derive positions and
    ''' brightness from it.
    ''' </summary>
    Private _tick As Integer = 0
    ''' <summary>
    ''' Set only by FadeOutAndClose, so fade-in stops competing with fade-out and later calls return
    ''' at once.
    ''' </summary>
    Private _closing As Boolean = False

    Private Shared ReadOnly CardBg As Color = Color.White
    Private Shared ReadOnly CardLine As Color = Color.FromArgb(214, 222, 232)
    Private Shared ReadOnly Brand As Color = Color.FromArgb(28, 104, 170)
    Private Shared ReadOnly Ink As Color = Color.FromArgb(33, 43, 54)
    Private Shared ReadOnly SubInk As Color = Color.FromArgb(122, 134, 148)
    Private Shared ReadOnly BarBg As Color = Color.FromArgb(232, 238, 245)

    Public Sub New()
        FormBorderStyle = FormBorderStyle.None
        Size = New Size(400, 168)
        StartPosition = FormStartPosition.Manual
        Try
            Dim wa As Rectangle = Screen.PrimaryScreen.WorkingArea
            ' Centers on the primary screen's working area using integer division; e.g. a
            ' 1920x1040 area at the origin gives location (760, 436).
            Location = New Point(wa.X + (wa.Width - Me.Width) \ 2, wa.Y + (wa.Height - Me.Height) \ 2)
        Catch
            ' If querying the screen throws, WinForms centering is used instead.
            StartPosition = FormStartPosition.CenterScreen
        End Try
        ShowInTaskbar = False
        TopMost = True
        DoubleBuffered = True
        BackColor = CardBg
        ' OnAnim raises this by 0.14 per tick, so it reaches 1.0 on the eighth tick, about 0.26 s.
        Opacity = 0
        ' Must come after Size is set, because the region is built from the current Width and
        ' Height.
        ApplyRoundRegion(8)

        _anim = New Timer With {.Interval = 33}
        AddHandler _anim.Tick, AddressOf OnAnim
        _anim.Start()

        _safety = New Timer With {.Interval = 40000}
        ' Fallback close after 40 s; FadeOutAndClose stops this timer, so it fires at most once.
        AddHandler _safety.Tick, Sub() FadeOutAndClose()
        _safety.Start()
    End Sub

    Private Sub OnAnim(sender As Object, e As EventArgs)
        _tick += 1
        If Not _closing AndAlso Opacity < 1.0 Then
            Opacity = Math.Min(1.0, Opacity + 0.14)
        End If
        ' Repaints every tick even at full opacity so the progress bar keeps moving.
        Invalidate()
    End Sub

    Public Sub FadeOutAndClose()
        If _closing Then Return
        _closing = True
        Try
            _safety.Stop()
        Catch
        End Try

        ' Steps opacity down by 0.14 every 18 ms; starting from 1.0 it falls below 0.1 after seven
        ' steps.
        Dim fo As New Timer With {.Interval = 18}
        AddHandler fo.Tick, Sub()
                                ' The threshold is 0.1 rather than zero because 0.14 steps need
                                ' not land exactly on zero.
                                If Me.Opacity <= 0.1 Then
                                    fo.Stop()
                                    ' The timer stops and disposes itself inside its own handler
                                    ' so no further ticks arrive.
                                    fo.Dispose()
                                    Try
                                        _anim.Stop()
                                    Catch
                                    End Try
                                    Try
                                        Me.Close()
                                    Catch
                                    End Try
                                Else
                                    Me.Opacity -= 0.14
                                End If
                            End Sub
        fo.Start()
    End Sub

    Private Sub ApplyRoundRegion(r As Integer)
        Me.Region = New Region(RoundRect(New Rectangle(0, 0, Me.Width, Me.Height), r))
    End Sub

    Private Sub DrawProgressBar(g As Graphics, rc As Rectangle)
        Using b As New SolidBrush(BarBg)
            Using p As GraphicsPath = RoundRect(rc, rc.Height \ 2)
                g.FillPath(b, p)
            End Using
        End Using

        ' The segment is 32% of the track wide and moves 6 px per tick over a period of track
        ' width plus segment width. It therefore enters fully hidden at the left and leaves fully
        ' past the right. Example: a 344 px track gives segW 110 and period 454; tick 50 yields x
        ' = 190, covering 190 to 300.
        Dim segW As Integer = CInt(rc.Width * 0.32)
        Dim period As Integer = rc.Width + segW
        Dim x As Integer = ((_tick * 6) Mod period) - segW
        ' ix and ir clip the segment to the track's ends.
        Dim ix As Integer = Math.Max(rc.X, rc.X + x)
        Dim ir As Integer = Math.Min(rc.Right, rc.X + x + segW)
        ' Nothing is drawn while the segment lies wholly outside the track, e.g. at tick 0 when x
        ' is -110.
        If ir > ix Then
            Dim seg As New Rectangle(ix, rc.Y, ir - ix, rc.Height)
            Using b As New SolidBrush(Brand)
                Using p As GraphicsPath = RoundRect(seg, rc.Height \ 2)
                    g.FillPath(b, p)
                End Using
            End Using
        End If
    End Sub

    Private Shared Function RoundRect(rc As Rectangle, r As Integer) As GraphicsPath
        Dim p As New GraphicsPath()
        ' d is the corner arc's diameter; the four arcs go clockwise from the top-left and
        ' CloseFigure joins them with straight edges.
        Dim d As Integer = r * 2
        p.AddArc(rc.X, rc.Y, d, d, 180.0F, 90.0F)
        p.AddArc(rc.Right - d, rc.Y, d, d, 270.0F, 90.0F)
        p.AddArc(rc.Right - d, rc.Bottom - d, d, d, 0.0F, 90.0F)
        p.AddArc(rc.X, rc.Bottom - d, d, d, 90.0F, 90.0F)
        p.CloseFigure()
        Return p
    End Function

    ''' <summary>
    ''' Left empty so the background is not erased separately; OnPaint fills the whole client area
    ''' itself, which together with double buffering avoids flicker.
    ''' </summary>
    Protected Overrides Sub OnPaintBackground(e As PaintEventArgs)
    End Sub

    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        g.InterpolationMode = InterpolationMode.HighQualityBicubic

        Dim clientRc As Rectangle = Me.ClientRectangle
        Using b As New SolidBrush(CardBg)
            g.FillRectangle(b, clientRc)
        End Using
        Using pen As New Pen(CardLine, 1.0F)
            ' Width and height are reduced by one so the one-pixel border stays inside the client
            ' area.
            Using p As GraphicsPath = RoundRect(New Rectangle(0, 0, clientRc.Width - 1, clientRc.Height - 1), 8)
                g.DrawPath(pen, p)
            End Using
        End Using

        Dim badgeRc As New Rectangle(28, 34, 48, 48)
        Using p As GraphicsPath = RoundRect(badgeRc, 10)
            Using b As New SolidBrush(Brand)
                g.FillPath(b, p)
            End Using
        End Using
        Using f As New Font("Segoe UI", 28, FontStyle.Bold, GraphicsUnit.Pixel)
            DrawCenteredText(g, "E", f, Color.White, badgeRc, -1)
        End Using

        Using f As New Font("Segoe UI", 26, FontStyle.Bold, GraphicsUnit.Pixel)
            Using b As New SolidBrush(Ink)
                g.DrawString("EASYEDU", f, b, 92, 34)
            End Using
        End Using

        Using f As New Font("맑은 고딕", 10, FontStyle.Regular)
            Using b As New SolidBrush(SubInk)
                Dim ys As String = AppSettings.gYear
                ' Falls back to a fixed year string when the setting is blank.
                If String.IsNullOrWhiteSpace(ys) Then ys = "2027"
                g.DrawString("교육과정 관리 시스템 " & ys, f, b, 94, 64)
            End Using
        End Using

        ' The track is inset 28 px on each side of the card.
        DrawProgressBar(g, New Rectangle(28, 116, clientRc.Width - 56, 5))

        Using f As New Font("맑은 고딕", 9, FontStyle.Regular)
            Using b As New SolidBrush(SubInk)
                g.DrawString("준비하고 있습니다…", f, b, 28, 130)
            End Using
        End Using
    End Sub

    Private Shared Sub DrawCenteredLine(g As Graphics, s As String, f As Font, col As Color, cx As Integer, y As Integer)
        Dim sz As SizeF = g.MeasureString(s, f)
        Using br As New SolidBrush(col)
            ' Centers horizontally on cx by subtracting half the measured width; y is used
            ' unchanged.
            g.DrawString(s, f, br, cx - sz.Width / 2.0F, CSng(y))
        End Using
    End Sub

    Private Shared Sub DrawCenteredText(g As Graphics, s As String, f As Font, col As Color, box As Rectangle, dy As Integer)
        Using sf As New StringFormat() With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
            Using br As New SolidBrush(col)
                ' dy shifts the layout box vertically; the badge letter passes -1 to lift it one
                ' pixel.
                g.DrawString(s, f, br, New RectangleF(box.X, box.Y + dy, box.Width, box.Height), sf)
            End Using
        End Using
    End Sub

    Private Shared Sub DrawTracked(g As Graphics, s As String, f As Font, cx As Integer, y As Integer, tracking As Single, shadow As Color, col As Color)
        Dim total As Single = 0.0F
        Dim ch(s.Length - 1) As Single
        For i As Integer = 0 To s.Length - 1
            ' Each character is measured with typographic formatting and tracking is added after
            ' it; the trailing tracking is then removed, so x starts at cx minus half the total
            ' width.
            ch(i) = g.MeasureString(s(i).ToString(), f, PointF.Empty, StringFormat.GenericTypographic).Width
            total += ch(i) + tracking
        Next
        total -= tracking
        Dim x As Single = cx - total / 2.0F

        Using shB As New SolidBrush(shadow), fgB As New SolidBrush(col)
            For i As Integer = 0 To s.Length - 1
                Dim c As String = s(i).ToString()
                ' The shadow is drawn first, offset down and right, so the foreground glyph covers
                ' it.
                g.DrawString(c, f, shB, x + 1.2F, y + 1.6F, StringFormat.GenericTypographic)
                g.DrawString(c, f, fgB, x, CSng(y), StringFormat.GenericTypographic)
                x += ch(i) + tracking
            Next
        End Using
    End Sub

    Private Sub DrawDots(g As Graphics, cx As Integer, y As Integer)
        Dim startX As Integer = cx - 40
        For i As Integer = 0 To 4
            ' Each of the five dots, spaced 20 px apart, lags the previous one by 0.6 radians, so
            ' a brightness wave travels across them; alpha ranges from 70 when the sine is -1 to
            ' 255 when it is 1.
            Dim ph As Double = _tick * 0.13 - i * 0.6
            Dim t As Double = (Math.Sin(ph) + 1.0) / 2.0
            Dim a As Integer = CInt(70 + 185 * t)
            Using b As New SolidBrush(Color.FromArgb(a, 255, 255, 255))
                g.FillEllipse(b, startX + i * 20 - 5, y - 5, 10, 10)
            End Using
        Next
    End Sub

End Class

Public Module PreWarm
    ''' <summary>
    ''' Assembly file names without extension, looked up in the application's base directory.
    ''' </summary>
    Private ReadOnly HeavyDlls() As String = _
    {
        "DevExpress.Data.v25.2",
        "DevExpress.Utils.v25.2",
        "DevExpress.XtraEditors.v25.2",
        "DevExpress.XtraBars.v25.2",
        "DevExpress.XtraGrid.v25.2",
        "DevExpress.XtraLayout.v25.2",
        "DevExpress.XtraTreeList.v25.2",
        "FarPoint.Win",
        "FarPoint.Win.Spread",
        "FarPoint.CalcEngine"
    }

    Public Sub Start()
        Try
            Dim t As New System.Threading.Thread(AddressOf WarmUp)
            ' A background thread does not keep the process alive, and below-normal priority lets
            ' the UI thread go first.
            t.IsBackground = True
            t.Priority = System.Threading.ThreadPriority.BelowNormal
            t.Start()
        Catch
        End Try
    End Sub

    Private Sub WarmUp()
        Dim baseDir As String = AppDomain.CurrentDomain.BaseDirectory
        For Each dllName As String In HeavyDlls
            Try
                Dim path As String = System.IO.Path.Combine(baseDir, dllName & ".dll")
                ' Missing files are skipped, and a load error on one file is swallowed so the
                ' remaining files are still tried.
                If System.IO.File.Exists(path) Then
                    System.Reflection.Assembly.LoadFrom(path)
                End If
            Catch
            End Try
        Next
    End Sub
End Module
