' Builds a rounded-corner square icon of a requested pixel size: a diagonal blue gradient, a
' translucent white highlight over the upper half, and a white "E" with a soft shadow. BuildIcon
' draws into a bitmap clipped by RoundRect's path, then turns the bitmap into an Icon and releases
' the native handle. Built icons are cached per size, so repeated requests share one instance. Any
' failure yields Nothing instead of an exception.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text
Imports System.Runtime.InteropServices

''' <summary>
''' 로고면(파란 배경에 흰 E)을 앱 아이콘으로 제공.
''' 작업표시줄/Alt-Tab/창 타이틀바에 통일된 파란색 아이콘이 표시되도록 한다.
''' </summary>
Public Module EduAppIcon
    ''' <summary>
    ''' Keyed by the size after normalization; entries are never removed, so each size is built once
    ''' and the same Icon goes to every caller.
    ''' </summary>
    Private ReadOnly _cache As New Dictionary(Of Integer, Icon)

    <DllImport("user32.dll", SetLastError:=True)>
    Private Function DestroyIcon(hIcon As IntPtr) As Boolean
    End Function

    ''' <summary>지정 크기(기본 32) 로고 아이콘. 실패 시 Nothing.</summary>
    Public Function 앱아이콘(Optional size As Integer = 32) As Icon
        Try
            ' Zero or negative sizes fall back to the default, so 0 and -5 both share the 32-pixel
            ' entry.
            If size <= 0 Then size = 32
            Dim cached As Icon = Nothing
            If _cache.TryGetValue(size, cached) Then Return cached
            Dim ico = BuildIcon(size)
            _cache(size) = ico
            Return ico
        Catch
            Return Nothing
        End Try
    End Function

    Private Function BuildIcon(size As Integer) As Icon
        Dim bmp As New Bitmap(size, size)
        Using g = Graphics.FromImage(bmp)
            g.SmoothingMode = SmoothingMode.AntiAlias
            ' 라운드 클립 후 로고 그리기
            Using path = RoundRect(size, size, CInt(size * 0.26))
                g.SetClip(path)
            End Using
            DrawLogoFace(g, size, size)
        End Using

        Dim hicon = bmp.GetHicon()
        Dim raw = Icon.FromHandle(hicon)
        ' The clone does not depend on hicon, which lets raw be disposed and the handle destroyed
        ' below while resultIcon stays usable.
        Dim resultIcon = DirectCast(raw.Clone(), Icon)
        raw.Dispose()
        ' user32 is missing under Mono; the icon is still returned there.
        Try : DestroyIcon(hicon) : Catch : End Try
        bmp.Dispose()

        Return resultIcon
    End Function

    ' 로고면 그리기 (아이콘 생성용)
    Private Sub DrawLogoFace(g As Graphics, w As Integer, h As Integer)
        g.SmoothingMode = SmoothingMode.AntiAlias
        g.TextRenderingHint = TextRenderingHint.AntiAliasGridFit

        Dim r As New Rectangle(0, 0, w, h)
        Using bg As New LinearGradientBrush(r,
              Color.FromArgb(28, 92, 173),
              Color.FromArgb(72, 178, 233),
              LinearGradientMode.ForwardDiagonal)
            g.FillRectangle(bg, r)
        End Using

        ' Highlight covers the top 52% of the height; at size 32 that is CInt(16.64) = 17 rows.
        Dim shineH As Integer = CInt(h * 0.52)
        Using shine As New LinearGradientBrush(New Rectangle(0, -1, w, shineH + 1),
              Color.FromArgb(90, 255, 255, 255), Color.FromArgb(0, 255, 255, 255),
              LinearGradientMode.Vertical)
            g.FillRectangle(shine, New Rectangle(0, 0, w, shineH))
        End Using

        ' Glyph height is 70% of the icon in pixels, e.g. 22.4 px at size 32, regardless of screen
        ' DPI.
        Using f As New Font("Segoe UI Black", h * 0.7F, FontStyle.Regular, GraphicsUnit.Pixel)
            Dim sf As New StringFormat With {
                .Alignment = StringAlignment.Center,
                .LineAlignment = StringAlignment.Center
            }
            ' Shadow is the same glyph in faint black shifted 1 right and 2 down, drawn first so
            ' the white E covers it.
            Using sh As New SolidBrush(Color.FromArgb(55, 0, 0, 0))
                g.DrawString("E", f, sh, New RectangleF(1, 2, w, h), sf)
            End Using
            g.DrawString("E", f, Brushes.White, New RectangleF(0, 0, w, h), sf)
        End Using
    End Sub

    Private Function RoundRect(w As Integer, h As Integer, rad As Integer) As GraphicsPath
        Dim gp As New GraphicsPath()
        ' CInt(size * 0.26) is 0 only for a 1-pixel icon, which then gets a plain rectangle.
        If rad <= 0 Then
            gp.AddRectangle(New Rectangle(0, 0, w, h))
            Return gp
        End If
        Dim d As Integer = rad * 2
        ' Arcs run clockwise from top-left through top-right, bottom-right and bottom-left; the
        ' path joins consecutive arcs with straight edges and CloseFigure adds the last one.
        gp.AddArc(0, 0, d, d, 180, 90)
        gp.AddArc(w - d, 0, d, d, 270, 90)
        gp.AddArc(w - d, h - d, d, d, 0, 90)
        gp.AddArc(0, h - d, d, d, 90, 90)
        gp.CloseFigure()
        Return gp
    End Function
End Module
