' Decorates the app's forms: it adds a badge in the form's header or caption, refreshes year text
' in captions and labels, and adds a bottom notice strip. EduStdForm is the base form. Outside
' designer mode, it rewrites its caption, styles the caption and sets the icon when the handle is
' created. On first show it runs the layout helpers and then EduSinbunBadge.Attach. Attach finds a
' header with FindHeader and then reuses or creates the named badge label. Reposition slides that
' label leftward, avoiding rectangles gathered by Occupied and CollectOverlaps. It falls back to
' the caption when no slot is free. Exceptions are swallowed at every level.
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms

' ══════════════════════════════════════════════════════════════════
'  EduSinbunBadge — 화면 타이틀바에 '담임 이름(교사명)' 배지 부착
'
'  모든 폼의 커스텀 헤더(타이틀바) 오른편에 라벨로 달고(헤더 위의 다른
'  컨트롤을 피한다), 헤더가 없거나 자리가 없으면 창 제목(Text)에 이어 붙인다.
'  값은 AppSettings.SinbunBadge() — 빈 문자열이면 표시 없음.
'
'  이미 붙어 있으면 글자만 갱신하므로 여러 번 호출해도 된다.
' ══════════════════════════════════════════════════════════════════
Public Module EduSinbunBadge

    ''' <summary>
    ''' Attach looks for a header child with this name, so a repeated call updates the existing
    ''' badge instead of adding a second label.
    ''' </summary>
    Private Const BADGE_NAME As String = "eduSinbunBadge"

    Public Sub Attach(f As Form)
        Try
            If f Is Nothing OrElse f.IsDisposed Then Return
            ' 시작 화면(StartForm)에는 출력하지 않는다
            If f.GetType().Name = "StartForm" Then Return
            If f.GetType().Name = "WeeklyHorizForm" Then Return
            Dim badge As String = ""
            ' A settings lookup that throws is treated like an empty value, which ends the call.
            Try : badge = AppSettings.SinbunBadge() : Catch : End Try
            If badge = "" Then Return

            Dim head As Control = FindHeader(f)
            If head Is Nothing Then
                ' 커스텀 헤더 없음 → 창 제목(Text) 에만 표시. 담임 이름을 이어 붙인다.
                ' 첫 화면(HomeForm)에는 붙이지 않는다
                Try
                    ' The checks below stop the caption from growing: if it already holds the
                    ' badge or the trimmed teacher name, nothing is appended again.
                    If Object.ReferenceEquals(EduCapture.홈폼, f) Then Return
                    If f.GetType().Name = "HomeForm" Then Return
                    If f.Text Is Nothing OrElse f.Text.Trim() = "" Then Return
                    Dim t As String = If(AppSettings.gTeacher, "").Trim()
                    If f.Text.Contains(badge) Then Return
                    If t <> "" AndAlso f.Text.Contains(t) Then Return
                    ' Example: caption "Grades " with badge "X" becomes "Grades   —   X".
                    f.Text = f.Text.TrimEnd() & "   —   " & badge
                Catch : End Try
                Return
            End If
            For Each cc As Control In head.Controls
                If cc.Name = BADGE_NAME Then
                    cc.Text = "👤  " & badge
                    Reposition(head, cc)
                    Return
                End If
            Next
            Dim lb As New Label With {
                .Name = BADGE_NAME,
                .AutoSize = True,
                .BackColor = Color.Transparent,
                .Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold),
                .ForeColor = TextColorOn(head.BackColor),
                .Text = "👤  " & badge
            }
            head.Controls.Add(lb)
            lb.BringToFront()
            Reposition(head, lb)
            ' The resize handler is only registered when the label is new, because later calls
            ' take the reuse branch above; so each header gets one handler.
            AddHandler head.SizeChanged, Sub() Reposition(head, lb)
        Catch
            ' 표시는 보조 기능 — 실패해도 업무는 계속
        End Try
    End Sub

    Private Sub Reposition(head As Control, lb As Control)
        Try
            Dim hw As Integer = head.ClientSize.Width
            Dim hh As Integer = head.ClientSize.Height
            If hw <= 0 Then Return
            ' Centres the label vertically, but never less than 2px from the top; a header 50 high
            ' with a label 20 high gives Top 15.
            lb.Top = Math.Max(2, (hh - lb.Height) \ 2)
            Dim busy As List(Of Rectangle) = Occupied(head, lb)
            ' The search starts 24px from the right edge and steps left 8px while x stays above a
            ' third of the width. With width 900 and label width 120, x starts at 756 and gives up
            ' once x reaches 300 or below.
            Dim x As Integer = hw - 24 - lb.Width
            Dim floor As Integer = hw \ 3
            Do While x > floor
                ' The candidate is padded 10px on each side and is at least 20px tall, so the
                ' badge keeps a gap from neighbouring controls.
                Dim r As New Rectangle(x - 10, lb.Top, lb.Width + 20, Math.Max(lb.Height, 20))
                Dim hit As Boolean = False
                For Each o As Rectangle In busy
                    If o.IntersectsWith(r) Then hit = True : Exit For
                Next
                If Not hit Then
                    lb.Left = x
                    lb.Visible = True
                    lb.Anchor = AnchorStyles.Top Or AnchorStyles.Right
                    lb.BringToFront()
                    Return
                End If
                x -= 8
            Loop
            ' When no slot is free, the label is hidden and its text, without the icon, is
            ' appended to the form caption unless the caption already contains it.
            lb.Visible = False
            Try
                Dim f As Form = head.FindForm()
                Dim tt As String = lb.Text.Replace("👤", "").Trim()
                If f IsNot Nothing AndAlso tt <> "" AndAlso Not f.Text.Contains(tt) Then f.Text = f.Text.TrimEnd() & "   —   " & tt
            Catch : End Try
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns obstacles in the header's client coordinates. If the form can't be found or an error
    ''' occurs, the list is empty and Reposition takes the first candidate.
    ''' </summary>
    Private Function Occupied(head As Control, lb As Control) As List(Of Rectangle)
        Dim list As New List(Of Rectangle)
        Try
            Dim f As Form = head.FindForm()
            If f IsNot Nothing Then
                Dim hs As Rectangle = head.RectangleToScreen(head.ClientRectangle)
                CollectOverlaps(f, head, lb, hs, list, 0)
            End If
        Catch
        End Try
        Return list
    End Function

    Private Sub CollectOverlaps(parent As Control, head As Control, lb As Control, hsScreen As Rectangle, list As List(Of Rectangle), depth As Integer)
        ' Recursion stops below six levels of nesting.
        If depth > 6 Then Return
        Try
            For Each c As Control In parent.Controls
                If c Is lb OrElse Not c.Visible Then Continue For
                Dim r As Rectangle = c.RectangleToScreen(c.ClientRectangle)
                ' The scan starts at the form, so any visible control overlapping the header on
                ' screen counts, not just the header's children.
                If Not r.IntersectsWith(hsScreen) Then Continue For
                ' DevExpress editors are added whole rather than descended into. Other containers
                ' with children are descended into instead, so the header itself and panels around
                ' it don't block every slot.
                If TypeOf c Is DevExpress.XtraEditors.BaseEdit Then
                    ' Converts the screen position to header coordinates so it compares with the
                    ' candidate rectangles in Reposition.
                    Dim p As Point = head.PointToClient(New Point(r.Left, r.Top))
                    list.Add(New Rectangle(p.X, p.Y, r.Width, r.Height))
                    Continue For
                End If
                If c.Controls.Count > 0 Then
                    CollectOverlaps(c, head, lb, hsScreen, list, depth + 1)
                Else
                    Dim p As Point = head.PointToClient(New Point(r.Left, r.Top))
                    list.Add(New Rectangle(p.X, p.Y, r.Width, r.Height))
                End If
            Next
        Catch
        End Try
    End Sub

    Private Function TextColorOn(bg As Color) As Color
        Try
            ' Weighted luma from the RGB channels. For navy (20,40,90) it is
            ' 5.98+23.48+10.26≈39.7, which is below 150 and so gives light text.
            Dim lum As Double = 0.299 * bg.R + 0.587 * bg.G + 0.114 * bg.B
            If lum < 150 Then Return Color.FromArgb(235, 245, 255)
        Catch
        End Try
        Return Color.FromArgb(60, 70, 85)
    End Function

    Private Function FindHeader(f As Form) As Control
        Try
            ' Named panels are searched recursively and the first one at least 28 high wins.
            ' Otherwise the first top-docked Panel directly on the form that is at least 40 high
            ' is used.
            For Each nm As String In {"headerPanel", "pnlHeader", "hdrPanel", "panelHeader"}
                Dim rr As Control() = f.Controls.Find(nm, True)
                If rr IsNot Nothing AndAlso rr.Length > 0 AndAlso rr(0).Height >= 28 Then Return rr(0)
            Next
            For Each c As Control In f.Controls
                If TypeOf c Is Panel AndAlso c.Dock = DockStyle.Top AndAlso c.Height >= 40 Then Return c
            Next
        Catch
        End Try
        Return Nothing
    End Function

End Module


Public Class EduStdForm
    Inherits Form

    ''' <summary>
    ''' Set once at construction; every hook below does nothing in the designer.
    ''' </summary>
    Private ReadOnly dtMode As Boolean = (System.ComponentModel.LicenseManager.UsageMode = System.ComponentModel.LicenseUsageMode.Designtime)

    Protected Overrides Sub WndProc(ByRef m As Message)
        ' 0x86 is WM_NCACTIVATE. Forcing wParam to 1 makes Windows draw the frame as active even
        ' when the form loses focus.
        If Not dtMode AndAlso m.Msg = &H86 Then m.WParam = New IntPtr(1)
        MyBase.WndProc(m)
    End Sub

    Protected Overrides Sub OnHandleCreated(e As EventArgs)
        MyBase.OnHandleCreated(e)
        If dtMode Then Return
        Try
            Dim _ot As String = If(Me.Text, "")
            ' Any four-digit number after each listed prefix becomes AppSettings.gYear. The upper
            ' and mixed case variants need separate passes, and Text is only assigned when
            ' something changed.
            Dim _nt As String = System.Text.RegularExpressions.Regex.Replace(_ot, "교육과정 \d{4}", "교육과정 " & AppSettings.gYear)
            _nt = System.Text.RegularExpressions.Regex.Replace(_nt, "EASYEDU \d{4}", "EASYEDU " & AppSettings.gYear)
            _nt = System.Text.RegularExpressions.Regex.Replace(_nt, "Easyedu \d{4}", "Easyedu " & AppSettings.gYear)
            If _nt <> _ot Then Me.Text = _nt
            ' This shares the Try with the caption rewrite, so a failure there also skips the
            ' label pass.
            EduYearBranding.연도브랜딩_라벨(Me)
        Catch
        End Try
        ' This call sits outside any Try, so an exception from it propagates out of
        ' OnHandleCreated.
        EduTitleBar.ApplyBlueCaption(Me)
        Try
            Dim _ico As System.Drawing.Icon = EduAppIcon.앱아이콘(32)
            If _ico IsNot Nothing Then Me.Icon = _ico
        Catch
        End Try
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        If dtMode Then Return
        EduCapture.ApplyCaptureLayout(Me)
        EduCapture.ApplyDevSideLayout(Me)
        EduCapture.EnsureOnPrimaryMonitor(Me)
        ' The badge is attached after the layout helpers, so its position is measured against the
        ' layout they leave.
        EduSinbunBadge.Attach(Me)
        EduOwnerGuard.AttachToHome(Me)
        Try : Utils.Utils.KillButtonFocusRect(Me) : Catch : End Try
    End Sub

    ''' <summary>
    ''' Defaults for subclasses: report nothing unsaved and report a save as successful; the name
    ''' falls back to the type name when Text is Nothing.
    ''' </summary>
    Public Overridable Function 미저장있음() As Boolean
        Return False
    End Function

    Public Overridable Function 지금저장() As Boolean
        Return True
    End Function

    Public Overridable Function 저장이름() As String
        Return If(Me.Text, Me.[GetType]().Name)
    End Function


End Class

Module EduYearBranding
    ''' <summary>
    ''' Walks every descendant, rewriting plain and DevExpress labels.
    ''' </summary>
    Friend Sub 연도브랜딩_라벨(root As Control)
        Try
            For Each c As Control In root.Controls
                If TypeOf c Is Label OrElse TypeOf c Is DevExpress.XtraEditors.LabelControl Then
                    Dim t As String = If(c.Text, "")
                    If t.Length > 0 Then
                        ' A "| EASYEDU 교육과정 dddd" segment between two pipes collapses to one "  |
                        ' ", and at the end of the text it is dropped. For example "A | EASYEDU
                        ' 교육과정 dddd | B" becomes "A  |  B".
                        Dim _p As String = System.Text.RegularExpressions.Regex.Replace(t,
                            "\s*\|\s*EASYEDU 교육과정 \d{4}\s*(\|\s*|$)",
                            Function(m) If(m.Groups(1).Value.Contains("|"), "  |  ", ""))
                        ' The same segment at the start of the text, followed by a pipe, is
                        ' replaced by two spaces; any remaining year mentions are then updated.
                        _p = System.Text.RegularExpressions.Regex.Replace(_p, "^\s*EASYEDU 교육과정 \d{4}\s*\|\s*", "  ")
                        _p = System.Text.RegularExpressions.Regex.Replace(_p, "교육과정 \d{4}", "교육과정 " & AppSettings.gYear)
                        _p = System.Text.RegularExpressions.Regex.Replace(_p, "EASYEDU \d{4}", "EASYEDU " & AppSettings.gYear)
                        If _p <> t Then c.Text = _p
                    End If
                End If
                If c.HasChildren Then 연도브랜딩_라벨(c)
            Next
        Catch
        End Try
    End Sub
End Module

Module EduShareBanner

    ''' <summary>
    ''' Each call adds another 22px strip. SendToBack places it first in docking order, so it takes
    ''' the outermost bottom edge below the other docked controls.
    ''' </summary>
    Public Sub Attach(f As Form)
        Try
            Dim lb As New Label()
            lb.Dock = DockStyle.Bottom
            lb.Height = 22
            lb.BackColor = Color.FromArgb(255, 249, 224)
            lb.ForeColor = Color.FromArgb(150, 100, 20)
            lb.Font = New Font("맑은 고딕", 8.5!)
            lb.TextAlign = ContentAlignment.MiddleLeft
            lb.Text = "  ● 저장한 자료는 이름·학반 없이 익명 샘플로 전국 선생님들의 참고자료(품앗이)로 활용됩니다"
            f.Controls.Add(lb)
            lb.SendToBack()
        Catch
        End Try
    End Sub

End Module

End Namespace
