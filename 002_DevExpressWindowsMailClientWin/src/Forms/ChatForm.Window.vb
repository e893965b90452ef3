' Saves and restores the chat window's size and position in a per-user registry key, and formats
' message timestamps as time, day-key and date-heading strings. It also paints the room, grade and
' suggestion buttons to mark the current room, and rounds the corners of the input and room
' buttons with clipping regions. SaveWindow writes the X, Y, W, H and Max values that
' RestoreWindow reads back, so the two must keep the same value names. SetupInputButtons attaches
' the hover, rename and tooltip wiring for the input bar.
Imports System.Drawing.Drawing2D
Imports System.Text.Json
Imports System.Net.Http
Imports System.Windows.Forms
Imports DevExpress.XtraRichEdit
Imports Microsoft.AspNetCore.SignalR.Client
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Win32
Imports Connector3

Namespace Forms
Partial Public Class ChatForm
    Inherits EduStdForm


#Region "윈도우 폼 상태"
#End Region

#Region "다크테마 관련"

#End Region


#Region "그룹 ID"
#End Region

#Region "가상화 / 성능"

#End Region

#Region "Win32 API"

#End Region

#Region "UI 상수"

#End Region


    ''' <summary>
    ''' Must run before the form is shown, because it switches StartPosition to Manual. Any registry
    ''' or conversion error is swallowed, so the form keeps its default placement.
    ''' </summary>
    Private Sub RestoreWindow()
        Try
            Using rk = Registry.CurrentUser.OpenSubKey(REG_WIN)
                If rk Is Nothing Then
                    Return
                End If

                ' Integer.MinValue marks a missing X, so a window saved at a real negative X on a
                ' left-side monitor is still accepted.
                Dim sx As Integer = CInt(rk.GetValue("X", Integer.MinValue))
                Dim sy As Integer = CInt(rk.GetValue("Y", Integer.MinValue))
                Dim sw As Integer = CInt(rk.GetValue("W", 0))
                Dim sh As Integer = CInt(rk.GetValue("H", 0))
                Dim bMax As Integer = CInt(rk.GetValue("Max", 0))

                ' A saved size smaller than MinimumSize is treated as unusable, and the whole
                ' saved placement is ignored.
                If sw < Me.MinimumSize.Width OrElse sh < Me.MinimumSize.Height Then
                    Return
                End If

                Dim vs As Rectangle = SystemInformation.VirtualScreen
                Dim sr As Rectangle = New Rectangle(sx, sy, sw, sh)
                ' Rejects a rectangle lying entirely off the current virtual desktop, such as one
                ' saved on a monitor that is no longer attached. A rectangle that is partly
                ' visible is kept.
                If sx = Integer.MinValue OrElse Not vs.IntersectsWith(sr) Then
                    Return
                End If

                ' Without Manual, WinForms would recompute the location at show time and override
                ' the restored Bounds.
                Me.StartPosition = FormStartPosition.Manual
                Me.Bounds = sr
                ' Bounds are applied before maximizing, so un-maximizing later returns to the
                ' saved normal rectangle.
                If bMax = 1 Then
                    Me.WindowState = FormWindowState.Maximized
                End If
            End Using

        Catch
        End Try
    End Sub

    Private Sub SaveWindow()
        Try
            Dim bMax As Integer = If(Me.WindowState = FormWindowState.Maximized, 1, 0)
            ' When maximized or minimized, RestoreBounds holds the normal-size rectangle, so the
            ' saved W/H is never the full-screen size. A minimized window saves Max as 0.
            Dim rb As Rectangle = If(Me.WindowState = FormWindowState.Normal, Me.Bounds, Me.RestoreBounds)

            Using rk = Registry.CurrentUser.CreateSubKey(REG_WIN)
                rk.SetValue("X", rb.X, RegistryValueKind.DWord)
                rk.SetValue("Y", rb.Y, RegistryValueKind.DWord)
                rk.SetValue("W", rb.Width, RegistryValueKind.DWord)
                rk.SetValue("H", rb.Height, RegistryValueKind.DWord)
                rk.SetValue("Max", bMax, RegistryValueKind.DWord)
            End Using

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Turns a parseable timestamp into 24-hour time, e.g. 2:07 PM gives "14:07". Unparseable text
    ''' is returned unchanged, and Nothing becomes an empty string.
    ''' </summary>
    Private Function ShortTimeOnly(raw As String) As String
        Dim dt As DateTime
        If DateTime.TryParse(raw, dt) Then
            Return dt.ToString("HH:mm")
        End If
        Return If(raw, "")
    End Function

    ''' <summary>
    ''' Builds a sortable yyyy-MM-dd grouping key. Unlike the two sibling helpers, it returns an
    ''' empty string rather than echoing unparseable input.
    ''' </summary>
    Private Function ParseDateKey(raw As String) As String
        Dim dt As DateTime
        If DateTime.TryParse(raw, dt) Then
            Return dt.ToString("yyyy-MM-dd")
        End If
        Return ""
    End Function

    Private Function DateLabel(raw As String) As String
        Dim dt As DateTime
        If DateTime.TryParse(raw, dt) Then
            ' Ordered to match DayOfWeek, where Sunday is 0, so the enum value indexes the day
            ' name directly.
            Dim arrDayName As String() = {"일", "월", "화", "수", "목", "금", "토"}
            Return dt.ToString("yyyy년 M월 d일") & " (" & arrDayName(CInt(dt.DayOfWeek)) & ")"
        End If
        Return If(raw, "")
    End Function

    ''' <summary>
    ''' roomButtons and roomBadges are paired by index. The badge copies its button's colour so it
    ''' blends into the button.
    ''' </summary>
    Private Sub HighlightRoom(roomId As String)
        Dim n As Integer = roomButtons.Length - 1
        For i As Integer = 0 To n
            Dim btn As Button = roomButtons(i)
            Dim tag As String = TryCast(btn.Tag, String)
            ' The single button tagged "work" stands for every work room and the work hub, so it
            ' lights up for any of them.
            Dim on_ As Boolean = String.Equals(tag, roomId) OrElse (tag = "work" AndAlso (IsWorkRoom(roomId) OrElse roomId = WORK_HUB))
            If on_ Then
                btn.BackColor = clrBlue
                btn.ForeColor = Color.White
                btn.UseVisualStyleBackColor = False
                btn.FlatAppearance.BorderSize = 0
            Else
                If chatDark Then
                    btn.BackColor = Color.FromArgb(40, 50, 68)
                    btn.ForeColor = Color.FromArgb(212, 220, 232)
                    btn.UseVisualStyleBackColor = False
                    btn.FlatAppearance.BorderSize = 0
                Else
                    btn.BackColor = Color.White
                    btn.ForeColor = Color.Black
                    btn.UseVisualStyleBackColor = True
                    btn.FlatAppearance.BorderSize = 1
                    btn.FlatAppearance.BorderColor = Color.FromArgb(210, 218, 228)
                End If
            End If
            ' Setting the hover and press colours equal to the back colour stops flat buttons from
            ' changing colour under the mouse.
            btn.FlatAppearance.MouseOverBackColor = btn.BackColor
            btn.FlatAppearance.MouseDownBackColor = btn.BackColor
            If roomBadges IsNot Nothing AndAlso i < roomBadges.Length AndAlso roomBadges(i) IsNot Nothing Then
                roomBadges(i).BackColor = btn.BackColor
            End If
        Next
        ' The grade and suggestion buttons sit outside roomButtons and are highlighted by their
        ' own rules, each only if it exists.
        If btnGrade IsNot Nothing Then
            If IsGradeRoom(roomId) OrElse roomId = GRADE_HUB Then
                btnGrade.BackColor = clrBlue
                btnGrade.ForeColor = Color.White
            ElseIf chatDark Then
                btnGrade.BackColor = Color.FromArgb(40, 50, 68)
                btnGrade.ForeColor = Color.FromArgb(212, 220, 232)
            Else
                btnGrade.BackColor = Color.White
                btnGrade.ForeColor = Color.Black
            End If
            btnGrade.FlatAppearance.BorderSize = 0
            btnGrade.FlatAppearance.MouseOverBackColor = btnGrade.BackColor
            btnGrade.FlatAppearance.MouseDownBackColor = btnGrade.BackColor
            If badgeGrade IsNot Nothing Then
                badgeGrade.BackColor = btnGrade.BackColor
            End If
        End If
        If btnSuggest IsNot Nothing Then
            If roomId = "suggest" Then
                btnSuggest.BackColor = clrBlue
                btnSuggest.ForeColor = Color.White
            ElseIf chatDark Then
                btnSuggest.BackColor = Color.FromArgb(40, 50, 68)
                btnSuggest.ForeColor = Color.FromArgb(212, 220, 232)
            Else
                btnSuggest.BackColor = Color.White
                btnSuggest.ForeColor = Color.Black
            End If
            btnSuggest.FlatAppearance.BorderSize = 0
            btnSuggest.FlatAppearance.MouseOverBackColor = btnSuggest.BackColor
            btnSuggest.FlatAppearance.MouseDownBackColor = btnSuggest.BackColor
        End If
    End Sub

    Private Sub ApplyRoundedButtons()
        Try
            ' Regions are cut from the current size and do not follow later resizing. Corners use
            ' radius 12.
            SetRoundRegion(btnSend, 12)
            SetRoundRegion(btnAttach, 12)
            SetRoundRegion(btnVoice, 12)
            SetRoundRegion(btnCapture, 12)
            btnSend.FlatAppearance.BorderSize = 0
            ' Only border colours follow the theme here. The room buttons' back colours are set by
            ' HighlightRoom.
            btnAttach.FlatAppearance.BorderColor = If(chatDark, Color.FromArgb(70, 80, 100), Color.FromArgb(210, 216, 224))
            btnVoice.FlatAppearance.BorderColor = If(chatDark, Color.FromArgb(70, 80, 100), Color.FromArgb(210, 216, 224))
            btnCapture.FlatAppearance.BorderColor = If(chatDark, Color.FromArgb(70, 80, 100), Color.FromArgb(210, 216, 224))
            ' Radius of half the height makes the diameter equal the height. For example, height
            ' 32 gives radius 16, so both ends are fully semicircular.
            SetRoundRegion(newMsgButton, newMsgButton.Height \ 2)
            newMsgButton.FlatAppearance.BorderSize = 0

            If roomButtons IsNot Nothing Then
                For Each roomButton As Button In roomButtons
                    SetRoundRegion(roomButton, 10)
                    roomButton.FlatAppearance.BorderColor = If(chatDark, Color.FromArgb(56, 66, 88), Color.FromArgb(214, 220, 228))
                Next
            End If

        Catch
        End Try
    End Sub

    Private Sub SetupInputButtons()
        Try
            ' The upload bar stays hidden until something shows it, docked under the input area.
            uploadBar.Dock = DockStyle.Bottom
            uploadBar.Height = 24
            uploadBar.Visible = False

            Try
                ' DoubleBuffered is a protected property, so it is set through reflection to
                ' reduce flicker on repaint. Its own Try keeps a failure here from skipping the
                ' tooltip and handler setup below.
                GetType(Control).GetProperty("DoubleBuffered", System.Reflection.BindingFlags.NonPublic Or System.Reflection.BindingFlags.Instance).SetValue(uploadBar, True, Nothing)
            Catch
            End Try

            btnTips = New ToolTip() With {.InitialDelay = 350, .ReshowDelay = 100, .AutoPopDelay = 6000}
            btnTips.SetToolTip(btnAttach, "파일 첨부 — 이미지·문서 (최대 1GB)")
            btnTips.SetToolTip(btnCapture, "화면 캡처 — 드래그한 영역을 바로 전송")
            btnTips.SetToolTip(btnVoice, "음성 입력 — 말하면 글자로 입력됩니다 (Windows 11)")
            SetGroupTooltip(currentRoom)

            ' Each call adds another set of handlers rather than replacing them, so repeated calls
            ' would fire each one several times.
            AddHandler lblRoomTitle.Click, Sub() OnRenameCurrentGroup()
            AddHandler btnAttach.MouseEnter, Sub() SetAttachHoverColor()
            AddHandler btnAttach.MouseLeave, Sub() ClearAttachHoverColor()
            AddHandler btnCapture.MouseEnter, Sub() SetCaptureHoverColor()
            AddHandler btnCapture.MouseLeave, Sub() ClearCaptureHoverColor()

            AddHandler btnVoice.MouseEnter, Sub() SetVoiceHoverColor()
            AddHandler btnVoice.MouseLeave, Sub() ClearVoiceHoverColor()

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' The corner diameter is clamped to the rectangle's smaller side and to at least 1. For
    ''' example, radius 12 on a 60x20 button gives d = 24, which is cut to 20. The four arcs run
    ''' clockwise from top-left, and CloseFigure joins them with straight edges.
    ''' </summary>
    Private Shared Function RoundedPath(r As Rectangle, radius As Integer) As GraphicsPath
        Dim d As Integer = radius * 2
        If d > r.Width Then d = r.Width
        If d > r.Height Then d = r.Height
        If d < 1 Then d = 1
        Dim gp As New GraphicsPath()
        gp.AddArc(r.X, r.Y, d, d, 180, 90)
        gp.AddArc(r.Right - d, r.Y, d, d, 270, 90)
        gp.AddArc(r.Right - d, r.Bottom - d, d, d, 0, 90)
        gp.AddArc(r.X, r.Bottom - d, d, d, 90, 90)
        gp.CloseFigure()
        Return gp
    End Function

    ''' <summary>
    ''' The path is disposed once the Region is built from it. The replaced region is disposed only
    ''' after the new one is assigned, so the control never holds a disposed region.
    ''' </summary>
    Private Shared Sub SetRoundRegion(c As Control, radius As Integer)
        Using gp As GraphicsPath = RoundedPath(New Rectangle(0, 0, c.Width, c.Height), radius)
            Dim oldRegion As Region = c.Region
            c.Region = New Region(gp)
            If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Releases the designer's component container before the base form's own cleanup.
    ''' </summary>
    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
End Namespace
