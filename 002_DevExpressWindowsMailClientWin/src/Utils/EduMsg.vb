' Shows a custom modal message box built from a borderless Form and Labels, with
' MessageBox.Show-style overloads that all funnel into ShowCore. ShowCore sizes the window from
' the measured message text, builds a gradient title bar, a body label and a right-aligned row of
' label buttons, and returns the DialogResult chosen by click, Enter or Escape. The module field
' 다음창자리 is shared state: ShowAt stores a one-time position there, and ShowCore reads and clears it
' before building the window. Fonts come from MF and are disposed once the dialog closes.
Namespace Utils
''' <summary>이지에듀 표준 메시지 창 — MessageBox.Show 완전 대체.
''' 사용법:
'''   EduMsg.Show("메시지")                              → 확인
'''   EduMsg.Show("저장했습니다.", "이지에듀")            → 확인
'''   EduMsg.Show("삭제?", "확인",
'''       MessageBoxButtons.YesNo)                       → 예/아니요
'''   If EduMsg.Show("...", "확인",
'''       MessageBoxButtons.OKCancel) = DialogResult.OK  → 다이어로그 결과
''' 디자인: 라운드 모서리 / 상단 짙은 파랑 바 + 흰 제목 / 본문 / 우측 라운드 버튼.
''' </summary>
Public Module EduMsg
    ''' <summary>
    ''' accent fills the lower edge of the title gradient and the highlighted button, accentTop is
    ''' the gradient's top colour, and the c-prefixed colours are for body text and the plain chip
    ''' buttons.
    ''' </summary>
    Private ReadOnly accent As Color = Color.FromArgb(45, 128, 192)
    Private ReadOnly accentTop As Color = Color.FromArgb(47, 111, 180)
    Private ReadOnly cText As Color = Color.FromArgb(44, 62, 80)
    Private ReadOnly cChip As Color = Color.FromArgb(214, 232, 248)
    Private ReadOnly cChipText As Color = Color.FromArgb(31, 94, 146)

    ''' <summary>다음 한 번만 이 위치에 창을 띄운다. ShowCore 에서 쓰고 나면 지운다.</summary>
    Public 다음창자리 As Point? = Nothing

    ' ── MessageBox.Show 와 동일한 오버로드 ────────────────────
    Public Function Show(text As String) As DialogResult
        ' The forms without a caption use the fixed caption shown here and an OK button; overloads
        ' that take an icon pass only text, caption and buttons on to ShowCore.
        Return ShowCore(Nothing, text, "이지에듀", MessageBoxButtons.OK)
    End Function
    Public Function Show(text As String, caption As String) As DialogResult
        Return ShowCore(Nothing, text, caption, MessageBoxButtons.OK)
    End Function
    Public Function Show(text As String, caption As String,
                         buttons As MessageBoxButtons) As DialogResult
        Return ShowCore(Nothing, text, caption, buttons)
    End Function
    Public Function Show(text As String, caption As String,
                         buttons As MessageBoxButtons,
                         icon As MessageBoxIcon) As DialogResult
        Return ShowCore(Nothing, text, caption, buttons)
    End Function
    Public Function Show(text As String, caption As String,
                         buttons As MessageBoxButtons,
                         icon As MessageBoxIcon,
                         defaultButton As MessageBoxDefaultButton) As DialogResult
        ' This is the only Show overload that forwards a default button; the others let ShowCore
        ' use Button1, which maps to the rightmost button.
        Return ShowCore(Nothing, text, caption, buttons, defaultButton)
    End Function
    Public Function Show(owner As IWin32Window, text As String) As DialogResult
        Return ShowCore(owner, text, "이지에듀", MessageBoxButtons.OK)
    End Function
    Public Function Show(owner As IWin32Window, text As String,
                         caption As String) As DialogResult
        Return ShowCore(owner, text, caption, MessageBoxButtons.OK)
    End Function
    Public Function Show(owner As IWin32Window, text As String,
                         caption As String, buttons As MessageBoxButtons) As DialogResult
        Return ShowCore(owner, text, caption, buttons)
    End Function
    Public Function Show(owner As IWin32Window, text As String,
                         caption As String, buttons As MessageBoxButtons,
                         icon As MessageBoxIcon) As DialogResult
        Return ShowCore(owner, text, caption, buttons)
    End Function

    ''' <summary>예/아니오로 묻는다.</summary>
    Public Function Ask(owner As IWin32Window, text As String, caption As String) As DialogResult
        Return ShowCore(owner, text, caption, MessageBoxButtons.YesNo)
    End Function

    ''' <summary>
    ''' Each call creates a new Font, so the caller owns it and must dispose it, as MakeBtn's
    ''' Disposed handler and the end of ShowCore do.
    ''' </summary>
    Private Function MF(size As Single, Optional bold As Boolean = False) As Font
        Return New Font("맑은 고딕", size, If(bold, FontStyle.Bold, FontStyle.Regular))
    End Function

    ''' <summary>컨트롤을 둥근 사각형으로 (HTML border-radius 느낌).</summary>
    Private Sub ApplyRound(c As Control, r As Integer)
        Dim w = c.Width, h = c.Height
        ' Controls 2 px or smaller in either direction return early and keep whatever region they
        ' already had.
        If w <= 2 OrElse h <= 2 Then Return
        Using gp As New System.Drawing.Drawing2D.GraphicsPath
        Dim d = r * 2
        gp.AddArc(0, 0, d, d, 180, 90)
        ' The -1 offsets keep the right and bottom arcs inside the last pixel column and row: for
        ' a 104x38 button with r = 8 the diameter is 16, so the top-right arc starts at x = 104 -
        ' 16 - 1 = 87.
        gp.AddArc(w - d - 1, 0, d, d, 270, 90)
        gp.AddArc(w - d - 1, h - d - 1, d, d, 0, 90)
        gp.AddArc(0, h - d - 1, d, d, 90, 90)
        gp.CloseFigure()
        Dim oldRegion = c.Region
        c.Region = New Region(gp)
        If oldRegion IsNot Nothing Then oldRegion.Dispose()
        End Using
    End Sub

    ''' <summary>
    ''' Buttons are Labels, so they take no focus and react only to clicks; the rounded clip is
    ''' applied through SizeChanged, which fires when ShowCore calls SetBounds, and the bold font
    ''' from MF is released when the label is disposed with the dialog.
    ''' </summary>
    Private Function MakeBtn(text As String, bg As Color, fore As Color) As Label
        Dim Button As New Label With {
            .Text = text, .Font = MF(10.0F, True), .ForeColor = fore, .BackColor = bg,
            .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand, .AutoSize = False}
        AddHandler Button.SizeChanged, Sub() ApplyRound(Button, 8)
        AddHandler Button.Disposed, Sub() Button.Font.Dispose()
        Return Button
    End Function

    ''' <summary>지정한 위치에 "한 번" 띄운다.</summary>
    Public Function ShowAt(owner As IWin32Window, at As Point, text As String,
                           caption As String, buttons As MessageBoxButtons,
                           icon As MessageBoxIcon) As DialogResult
        다음창자리 = at
        Return ShowCore(owner, text, caption, buttons)
    End Function

    ' ── 공통 본체 ─────────────────────────────────────────────
    Private Function ShowCore(owner As IWin32Window, message As String, title As String,
                              buttons As MessageBoxButtons,
                              Optional defBtn As MessageBoxDefaultButton = MessageBoxDefaultButton.Button1) As DialogResult
        Const DialogWidth As Integer = 440, PAD As Integer = 28
        Dim bodyFont = MF(10.5F), body = If(message, "")
        ' The text is measured with word wrapping at the body label's width of 440 - 2 * 28 = 384
        ' px, so the window grows with the number of wrapped lines.
        Dim tSize = TextRenderer.MeasureText(body, bodyFont,
                        New Size(DialogWidth - PAD * 2, 3000), TextFormatFlags.WordBreak)
        Dim hTop As Integer = 44
        ' The body is the measured text height plus 26 px and is never under 48: text measuring
        ' 100 px tall gives a body of 126 and a window of 44 + 126 + 66 = 236 px.
        Dim hBody As Integer = Math.Max(48, tSize.Height + 26)
        Dim hBtn As Integer = 66
        Dim DialogHeight As Integer = hTop + hBody + hBtn

        '결과값: Esc 로 닫으면 이 값 (확인만 있으면 확인 / 아니요 / 취소)
        Dim Result As DialogResult = DialogResult.OK
        ' Result starts at the Escape value and is overwritten only by a button click or Enter;
        ' the lambdas below capture this same variable, so whatever they assign last is what
        ' ShowCore returns.
        Select Case buttons
            Case MessageBoxButtons.YesNo : Result = DialogResult.No
            Case MessageBoxButtons.AbortRetryIgnore : Result = DialogResult.Abort
            Case MessageBoxButtons.OKCancel,
                 MessageBoxButtons.YesNoCancel,
                 MessageBoxButtons.RetryCancel : Result = DialogResult.Cancel
        End Select

        '① 지정 위치가 있으면 이번 한 번만 쓰고 지운다
        Dim at = 다음창자리 : 다음창자리 = Nothing

        '② 본체 시작
        Dim Dialog As New Form
        Dialog.FormBorderStyle = FormBorderStyle.None
        ' An explicit position wins; otherwise the window centres on the owner, or on the screen
        ' when there is no owner, although the ActiveForm fallback below can switch it to
        ' CenterParent.
        Dialog.StartPosition = If(at.HasValue, FormStartPosition.Manual,
                               If(owner Is Nothing, FormStartPosition.CenterScreen,
                                  FormStartPosition.CenterParent))
        Dialog.ShowInTaskbar = False
        Dialog.BackColor = Color.White
        Dialog.Size = New Size(DialogWidth, DialogHeight)
        Dialog.KeyPreview = True
        Dialog.TopMost = True

        '뜰 때: 화면 밖이면 주 화면 가운데로, 그리고 앞으로
        AddHandler Dialog.Shown, Sub(s, e)
                                     Try
                                         ' A window whose bounds lie entirely outside the combined
                                         ' monitor area is moved to the centre of the primary
                                         ' screen's working area; exceptions in both steps are
                                         ' ignored, so showing goes on.
                                         If Not Dialog.Bounds.IntersectsWith(SystemInformation.VirtualScreen) Then
                                             Dim area = Screen.PrimaryScreen.WorkingArea
                                             Dialog.Location = New Point(area.Left + (area.Width - Dialog.Width) \ 2,
                                                                         area.Top + (area.Height - Dialog.Height) \ 2)
                                         End If
                                     Catch
                                     End Try
                                     Try
                                         Dialog.Activate()
                                         Dialog.BringToFront()
                                     Catch
                                     End Try
                                 End Sub

        '창자리가 화면 밖이면 끌어당긴다
        If at.HasValue Then
            ' The requested point is clamped into the working area of the monitor that contains
            ' it: with wa.Right = 1920 and at.X = 1700, X becomes 1920 - 440 = 1480, and points
            ' left of or above the area snap to its edge.
            Dim wa = Screen.FromPoint(at.Value).WorkingArea
            Dialog.Location = New Point(Math.Max(wa.Left, Math.Min(at.Value.X, wa.Right - DialogWidth)),
                                     Math.Max(wa.Top, Math.Min(at.Value.Y, wa.Bottom - DialogHeight)))
        End If

        '테두리
        AddHandler Dialog.Paint, Sub(s, e)
                                     Using p As New Pen(Color.FromArgb(105, 125, 150), 1.0F)
                                         ' DrawRectangle covers width + 1 pixels, so the size
                                         ' minus one keeps the 1 px border on the window's last
                                         ' column and row.
                                         e.Graphics.DrawRectangle(p, 0, 0, DialogWidth - 1, DialogHeight - 1)
                                     End Using
                                 End Sub

        '상단 짙은 파랑 바 + 흰 제목
        Dim TitleBar As New Panel With {.Bounds = New Rectangle(1, 1, DialogWidth - 2, hTop - 1), .BackColor = accent}
        ' The bar is inset by 1 px so the border stays visible, and its gradient runs from top to
        ' bottom (90°) from accentTop to accent, painting over the flat BackColor.
        AddHandler TitleBar.Paint, Sub(s, e)
                                       Using gb As New System.Drawing.Drawing2D.LinearGradientBrush(TitleBar.ClientRectangle, accentTop, accent, 90.0F)
                                           e.Graphics.FillRectangle(gb, TitleBar.ClientRectangle)
                                       End Using
                                   End Sub
        Dim tl As New Label With {.Text = If(title, ""), .Font = MF(11.5F, True),
                                  .ForeColor = Color.White, .BackColor = Color.Transparent,
                                  .TextAlign = ContentAlignment.MiddleLeft, .AutoSize = False}
        tl.SetBounds(PAD, 0, DialogWidth - PAD * 2, hTop)
        TitleBar.Controls.Add(tl)
        Dialog.Controls.Add(TitleBar)
        DragMove.잡고끌기(Dialog, New Control() {TitleBar, tl})

        '본문
        Dim bl As New Label With {.Text = body, .Font = bodyFont, .ForeColor = cText,
                                  .BackColor = Color.White, .AutoSize = False,
                                  .TextAlign = ContentAlignment.TopLeft}
        ' The body label starts 14 px below the title bar and ends exactly where the button band
        ' begins, so it matches the height measured above.
        bl.SetBounds(PAD, hTop + 14, DialogWidth - PAD * 2, hBody - 14)
        Dialog.Controls.Add(bl)

        '버튼(우측 하단, 우선순위 낮은→높은 순서로 좌측에 깔린다)
        '(글자, 결과값, 강조색 여부)
        Dim btns As New List(Of Tuple(Of String, DialogResult, Boolean))
        Select Case buttons
            Case MessageBoxButtons.OKCancel
                btns.Add(Tuple.Create("취소", DialogResult.Cancel, False))
                btns.Add(Tuple.Create("확인", DialogResult.OK, True))
            Case MessageBoxButtons.YesNo
                btns.Add(Tuple.Create("아니요", DialogResult.No, False))
                btns.Add(Tuple.Create("예", DialogResult.Yes, True))
            Case MessageBoxButtons.YesNoCancel
                btns.Add(Tuple.Create("취소", DialogResult.Cancel, False))
                btns.Add(Tuple.Create("아니요", DialogResult.No, False))
                btns.Add(Tuple.Create("예", DialogResult.Yes, True))
            Case MessageBoxButtons.RetryCancel
                btns.Add(Tuple.Create("취소", DialogResult.Cancel, False))
                btns.Add(Tuple.Create("다시 시도", DialogResult.Retry, True))
            Case MessageBoxButtons.AbortRetryIgnore
                btns.Add(Tuple.Create("무시", DialogResult.Ignore, False))
                btns.Add(Tuple.Create("중단", DialogResult.Abort, False))
                btns.Add(Tuple.Create("다시 시도", DialogResult.Retry, True))
            Case Else  '                          OK 및 그외
                btns.Add(Tuple.Create("확인", DialogResult.OK, True))
        End Select
        Dim by As Integer = DialogHeight - hBtn + 16
        Dim x As Integer = DialogWidth - PAD
        ' The last entry of each list is the rightmost, highlighted button and, unless another
        ' default button is asked for, the one Enter chooses.
        Dim defIndex As Integer = btns.Count - 1 - CInt(defBtn) \ 256
        Dim DefaultResult As DialogResult = btns(If(defIndex >= 0, defIndex, btns.Count - 1)).Item2 'Enter 를 누르면 이 결과
        For i As Integer = btns.Count - 1 To 0 Step -1
            ' Labels of four or more characters, such as "다시 시도", get 118 px and others get 104
            ' px; x starts at 412, so a lone OK button spans 308 to 412 and each further button
            ' sits 10 px to the left of the one before.
            Dim bDef = btns(i), wB As Integer = If(bDef.Item1.Length >= 4, 118, 104)
            x -= wB
            Dim b = MakeBtn(bDef.Item1, If(bDef.Item3, accent, cChip),
                                        If(bDef.Item3, Color.White, cChipText))
            b.SetBounds(x, by, wB, 38)
            ' The result is copied into a variable declared inside the loop, so each click handler
            ' captures its own value rather than one shared value.
            Dim ButtonResult As DialogResult = bDef.Item2
            AddHandler b.Click, Sub()
                                    Result = ButtonResult
                                    Dialog.Close()
                                End Sub
            Dialog.Controls.Add(b)
            b.BringToFront()
            x -= 10
        Next

        '키보드: Esc 닫기 / Enter 기본 버튼
        AddHandler Dialog.KeyDown, Sub(s, e)
                                       ' Escape closes without touching Result, so the preset
                                       ' value is returned, and Enter assigns the default computed
                                       ' above; KeyPreview lets the form see these keys first.
                                       If e.KeyCode = Keys.Escape Then Dialog.Close()
                                       If e.KeyCode = Keys.Enter Then
                                           Result = DefaultResult
                                           Dialog.Close()
                                       End If
                                   End Sub

        ' With no owner, the currently active form becomes the owner when there is one, and the
        ' dialog centres over it unless a position was given; otherwise it opens unowned and
        ' centred on the screen.
        If owner IsNot Nothing Then
            Dialog.ShowDialog(owner)
        Else
            '주인 못 찾았으면 "지금 열린 폼" 밑에서
            Dim hostah = Form.ActiveForm
            If hostah IsNot Nothing Then
                If Not at.HasValue Then Dialog.StartPosition = FormStartPosition.CenterParent
                Dialog.ShowDialog(hostah)
            Else
                Dialog.ShowDialog()
            End If
        End If
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here;
        ' that also disposes the buttons, whose handlers free their fonts, while the body and
        ' title fonts are freed explicitly.
        Dialog.Dispose()
        bodyFont.Dispose()
        tl.Font.Dispose()
        Return Result
    End Function
End Module
End Namespace
