Imports System.Collections.Generic
Imports System.Drawing
Imports System.IO
Imports System.Text
Imports System.Windows.Forms

Namespace Utils
''' <summary>
''' 화면(모니터) 크기에 맞춰 창을 자동으로 보정한다 — ＜폼맞춤＞.
''' 화면을 넘는 창은 화면 안에 들어오도록 줄이고, 화면을 벗어나는 창은 작업영역
''' 안으로 다시 앉힌다. 아래쪽 버튼이 화면 밖에 숨는 일을 없애려는 장치.
'''
''' 지켜보기시작()을 한 번 부르면, 앱이 한가할 때(Application.Idle)마다 떠 있는 창들을 훑어
''' 아직 맞추지 않은 창을 한 번씩 맞춘다.
''' </summary>
Public Module FormFit

    ''' <summary>이미 크기·자리를 맞춘 창 핸들 — 한 번 맞췄으면 다시 건드리지 않는다(깜빡임 방지).</summary>
    Private ReadOnly _맞춘것 As New HashSet(Of IntPtr)()
    ''' <summary>
    ''' Set once by the first start call; later calls do not attach the Idle handler a second time.
    ''' </summary>
    Private _켜짐 As Boolean = False

    ''' <summary>
    ''' ＜가짜 작업영역＞ — 큰 화면에서도 창이 줄어드는 흐름을 보려고, 맞춤이 보는 작업영역의 크기를
    ''' 환경변수로 정한다(EASYEDU_FAKESCREEN = "1280x960" 처럼 WxH).
    ''' 창이 있는 화면의 ＜위치＞(좌상단)는 살려 두고, 크기만 흉내 낸다. 값이 없으면 쓰지 않는다.
    ''' </summary>
    Private Function 흉내작업영역() As Size
        ' Gives Size.Empty when the variable is unset, malformed or either side is 200 or less.
        ' Case and spaces are ignored, so " 1280 X 960 " gives 1280x960. Any exception also means
        ' no fake area.
        Try
            Dim 값 = Environment.GetEnvironmentVariable("EASYEDU_FAKESCREEN")
            If String.IsNullOrWhiteSpace(값) Then Return Size.Empty
            Dim 부분 = 값.ToLowerInvariant().Split("x"c)
            If 부분.Length = 2 Then
                Dim w As Integer, h As Integer
                If Integer.TryParse(부분(0).Trim(), w) AndAlso Integer.TryParse(부분(1).Trim(), h) AndAlso
                   w > 200 AndAlso h > 200 Then Return New Size(w, h)
            End If
        Catch
        End Try
        Return Size.Empty
    End Function

    ''' <summary>
    ''' 앱이 도는 동안 계속 지켜보며, 새로 뜨는 창마다 한 번씩 크기를 맞춘다.
    ''' 한 번 맞춘 창은 기억해 두고 다시 건드리지 않는다 — 깜빡임 방지.
    ''' </summary>
    Public Sub 지켜보기시작()
        If _켜짐 Then Return
        _켜짐 = True
        AddHandler Application.Idle, AddressOf OnIdle
    End Sub

    Private Sub OnIdle(sender As Object, e As EventArgs)
        Try
            ' Copies OpenForms before fitting, because the collection cannot be enumerated while
            ' forms open or close.
            Dim 떠 = New List(Of Form)()
            For Each f As Form In Application.OpenForms
                떠.Add(f)
            Next
            For Each f As Form In 떠
                Try
                    If f Is Nothing OrElse f.IsDisposed OrElse Not f.IsHandleCreated Then Continue For
                    If Not f.Visible Then Continue For
                    ' 한 번 맞춘 것은 다시 안 건드린다.
                    If _맞춘것.Contains(f.Handle) Then Continue For
                    ' Recorded before fitting, so each form is tried only once even if fitting
                    ' fails.
                    _맞춘것.Add(f.Handle)
                    맞추기(f)
                Catch
                End Try
            Next
            ' 닫힌 창의 핸들이 목록에 끝없이 쌓이지 않게 비운다.
            If _맞춘것.Count > 200 Then _맞춘것.Clear()
        Catch
            ' 자동 보정은 편의 기능 — 예외가 나도 조용히(앱 실행을 막지 않는다).
        End Try
    End Sub

    ''' <summary>폼 하나를 필요하면 화면에 맞춰 보정한다.</summary>
    Public Sub 맞추기(f As Form)
        Try
            If f Is Nothing OrElse f.IsDisposed Then Return
            If Not f.TopLevel Then Return ' 패널 안에 들어간 폼은 건드리지 않는다
            If f.WindowState <> FormWindowState.Normal Then Return ' 최대화/최소화 창은 건드리지 않는다
            ' This also skips the borderless BusyForm.
            If f.FormBorderStyle = FormBorderStyle.None Then Return ' 경계선 없는 창(풀스크린류)은 그대로
            Dim 발견 As Rectangle '화면 작업영역(흉내면 흉내 크기로 만든 작업영역)
            Dim 비운 = 흉내작업영역()
            If 비운 <> Size.Empty Then
                '화면 ＜위치＞(왼쪽·위)만 살리고 크기는 흉내의 것.
                Dim 화면 = Screen.FromControl(f).WorkingArea
                발견 = New Rectangle(화면.Left, 화면.Top, 비운.Width, 비운.Height)
            Else
                발견 = Screen.FromControl(f).WorkingArea
            End If
            Dim 전 = f.Size
            ' 작업영역을 넘으면 작업영역 크기로 줄이되, 최소 크기 아래로는 줄이지 않는다.
            Dim w = Math.Min(f.Width, 발견.Width)
            Dim h = Math.Min(f.Height, 발견.Height)
            If f.MinimumSize.Width > 0 Then w = Math.Max(w, f.MinimumSize.Width)
            If f.MinimumSize.Height > 0 Then h = Math.Max(h, f.MinimumSize.Height)
            Dim 조정됨 = (w <> f.Width OrElse h <> f.Height)
            If 조정됨 Then
                ' Turns on scrolling so controls cut off by the shrink stay reachable. A failure
                ' here must not stop the resize.
                Try : f.AutoScroll = True : Catch : End Try
                f.Size = New Size(w, h)
            End If
            ' 작업영역을 벗어난 창은 안으로 다시 앉힌다. 맞는 창은 옮기지 않는다.
            Dim x = f.Left, y = f.Top
            ' The right and bottom edges are clamped first, then the left and top. A window larger
            ' than the area keeps its top-left corner visible. Example: area 0..1280, width 1400
            ' at x=100 gives -120, then 0.
            If x + f.Width > 발견.Right Then x = 발견.Right - f.Width
            If y + f.Height > 발견.Bottom Then y = 발견.Bottom - f.Height
            If x < 발견.Left Then x = 발견.Left
            If y < 발견.Top Then y = 발견.Top
            Dim 옮김 = (x <> f.Left OrElse y <> f.Top)
            If 옮김 Then
                f.StartPosition = FormStartPosition.Manual
                f.Location = New Point(x, y)
            End If
            If 조정됨 OrElse 옮김 Then
                로그("맞춤: " & f.Name & " [" & f.Text & "] " & 전.Width & "x" & 전.Height &
                     " → " & f.Width & "x" & f.Height & " 자리=" & f.Left & "," & f.Top &
                     " (화면 " & 발견.Width & "x" & 발견.Height & If(비운 <> Size.Empty, " 흉내", "") & ")")
            End If
        Catch
        End Try
    End Sub

    ' 맞춤 로그 — 안 맞는 창을 찾아낼 때 쓴다. EASYEDU_FITLOG=1 일 때만 기록.
    Private Sub 로그(s As String)
        Try
            ' Only the exact value "1" turns logging on.
            If Environment.GetEnvironmentVariable("EASYEDU_FITLOG") <> "1" Then Return
            File.AppendAllText(Path.Combine(Application.StartupPath, "formfit.log"),
                               DateTime.Now.ToString("HH:mm:ss.fff") & "  " & s & vbCrLf, Encoding.UTF8)
        Catch
        End Try
    End Sub

End Module

End Namespace
