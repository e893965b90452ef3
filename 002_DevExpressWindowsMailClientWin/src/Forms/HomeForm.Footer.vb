' Builds parts of the home form: a custom modal message box, the bottom footer bar, the two-column
' board, launchers for external programs, and a timer handler that opens forms on request.
' PrettyBox is the shared error and notice path for the launchers. BuildBoard creates boardHost,
' boardLeft, boardRight and alertPanel, and LayoutBoard does nothing until BuildBoard has stored
' them. BuildFooter keeps its layout routine in _footRelayout so the routine can run again outside
' resize events. The launchers look for executables in the startup folder or in a folder read from
' the registry, and some write registry values before starting a program.
Imports DevExpress.Utils
Imports DevExpress.Utils.Controls
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils.Menu
Imports DevExpress.Utils.VisualEffects
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraSplashScreen
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.Drawing
Imports System.Drawing.Drawing2D

Namespace Forms

    Partial Public Class HomeForm
        Inherits EduXtraForm

        '─── 색상 ───────────────────────

        ' LayoutBoard가 다루는 패널

        ' 하단 바 버전 표시 / 레이아웃 재계산 델리게이트


        '═══════════════════════════════════════════════════════
        '  통합 안내창 — 부모 창 중앙, 둥근 모서리
        '  yesNo=True → [아니요]/[예] 두 버튼([예]를 누르면 DialogResult.Yes 반환)
        '              False → [확인] 단일(DialogResult.OK). 배경 딤 없음. ESC=닫기.
        '═══════════════════════════════════════════════════════
        Private Function PrettyBox(message As String, title As String,
                                   Optional yesNo As Boolean = False) As DialogResult
            ' The dialog width is fixed at 440. The message is measured and laid out at the same
            ' inner width, 440 - 2*28 = 384, so the measured height matches how the label wraps.
            Dim px As Integer = 440
            Dim barH As Integer = 44
            Dim pad As Integer = 28
            Dim msgFont As Font = MF(10.5F, False)
            ' The 1000 height cap with WordBreak makes MeasureText return the wrapped height of
            ' the whole message, not a single-line height.
            Dim msgSz As Size = TextRenderer.MeasureText(message, msgFont,
                New Size(px - pad * 2, 1000),
                TextFormatFlags.WordBreak)
            ' A measured height of 100 gives 126, while 10 gives 36 and is raised to the 48
            ' minimum.
            Dim msgH As Integer = Math.Max(48, msgSz.Height + 26)
            Dim btnAreaH As Integer = 66
            ' The total height is the title bar, the message area and the button strip, e.g. 44 +
            ' 48 + 66 = 158 for a short message.
            Dim py As Integer = barH + msgH + btnAreaH
            Dim barColor As Color = Color.FromArgb(45, 128, 192)
            ' This is the answer if the dialog closes without a button click, such as on Esc.
            ' Yes/no boxes then report No and single-button boxes report OK; the click lambdas
            ' overwrite this captured variable.
            Dim result As DialogResult = If(yesNo, DialogResult.No, DialogResult.OK)

            ' There is no border, so the gradient panel below acts as the title bar. KeyPreview
            ' lets the form's KeyDown see Esc even when a child label has focus.
            Dim dlg As New Form With {
                .FormBorderStyle = FormBorderStyle.None,
                .StartPosition = FormStartPosition.CenterParent,
                .ShowInTaskbar = False,
                .BackColor = cWhite,
                .Size = New Size(px, py),
                .KeyPreview = True,
                .TopMost = True
            }
            RoundCtl(dlg, 16)
            ' Strokes a 1px outline with corner arcs of diameter 32. The right and bottom arcs are
            ' offset by d+1 so the stroke stays inside the client area.
            AddHandler dlg.Paint, Sub(s, ev)
                                      Dim g As Graphics = ev.Graphics
                                      g.SmoothingMode = SmoothingMode.AntiAlias
                                      Using path As New GraphicsPath()
                                          Dim d As Integer = 32
                                          path.AddArc(0, 0, d, d, 180, 90)
                                          path.AddArc(px - d - 1, 0, d, d, 270, 90)
                                          path.AddArc(px - d - 1, py - d - 1, d, d, 0, 90)
                                          path.AddArc(0, py - d - 1, d, d, 90, 90)
                                          path.CloseFigure()
                                          Using pen As New Pen(Color.FromArgb(220, 226, 224))
                                              g.DrawPath(pen, path)
                                          End Using
                                      End Using
                                  End Sub
            ' The Paint handler overpaints the solid BackColor with a horizontal gradient from a
            ' lighter shade of barColor to barColor itself.
            Dim bar As New Panel With {
                .Bounds = New Rectangle(0, 0, px, barH),
                .BackColor = barColor
            }
            AddHandler bar.Paint, Sub(s, ev)
                                      Using br As New LinearGradientBrush(bar.ClientRectangle, ControlPaint.Light(barColor), barColor, LinearGradientMode.Horizontal)
                                          ev.Graphics.FillRectangle(br, bar.ClientRectangle)
                                      End Using
                                  End Sub
            Dim tl As LabelControl = Lbl(title, MF(11.5F, True), cWhite, ContentAlignment.MiddleLeft)
            tl.SetBounds(pad, 0, px - pad * 2, barH)
            ' A transparent title label lets the bar's gradient show behind the text.
            tl.BackColor = Color.Transparent
            bar.Controls.Add(tl)
            dlg.Controls.Add(bar)
            ' Both the bar and the title label are passed because the label covers the bar from
            ' x=28 to 412 over its full height.
            DragMove.잡고끌기(dlg, New Control() {bar, tl})

            ' AutoSize is off and the text is top-aligned with wrapping, so the text starts 14px
            ' under the bar and wraps the way it was measured.
            Dim ml As LabelControl = Lbl(message, msgFont, cText, ContentAlignment.MiddleLeft)
            ml.AutoSizeMode = LabelAutoSizeMode.None
            ml.SetBounds(pad, barH + 14, px - pad * 2, msgH - 14)
            ml.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Top
            ml.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            dlg.Controls.Add(ml)

            ' Buttons sit 16px into the 66px strip. Being 38px tall, they leave 12px below them.
            Dim btnTop As Integer = py - btnAreaH + 16
            If yesNo Then
                Dim b1 As LabelControl = MakeDlgBtn("아니요", cChip, cGlassText)
                ' No is right-aligned at x = 440 - 28 - 104 = 308, and Yes sits 114px to its left
                ' at 194, giving a 10px gap.
                b1.SetBounds(px - pad - 104, btnTop, 104, 38)
                AddHandler b1.Click, Sub(s, ev)
                                         ' The captured result is set before Close. The function
                                         ' returns this variable and ignores what ShowDialog
                                         ' returns.
                                         result = DialogResult.No : dlg.Close()
                                     End Sub
                Dim b2 As LabelControl = MakeDlgBtn("예", barColor, cWhite)
                b2.SetBounds(px - pad - 104 - 114, btnTop, 104, 38)
                AddHandler b2.Click, Sub(s, ev)
                                         result = DialogResult.Yes : dlg.Close()
                                     End Sub
                dlg.Controls.Add(b1)
                dlg.Controls.Add(b2)
            Else
                Dim b1 As LabelControl = MakeDlgBtn("확인", barColor, cWhite)
                b1.SetBounds(px - pad - 104, btnTop, 104, 38)
                AddHandler b1.Click, Sub(s, ev)
                                         result = DialogResult.OK : dlg.Close()
                                     End Sub
                dlg.Controls.Add(b1)
            End If

            ' Esc closes without touching result, so the default from the start of the method
            ' stands.
            AddHandler dlg.KeyDown, Sub(s, ev)
                                        If ev.KeyCode = Keys.Escape Then
                                            dlg.Close()
                                        End If
                                    End Sub

            ' ShowDialog blocks until a close. A form shown modally is not disposed on close, so
            ' it is disposed explicitly here.
            dlg.ShowDialog(Me)
            dlg.Dispose()
            Return result
        End Function

        ''' <summary>
        ''' Dialog buttons are clickable labels: bold 10pt text, a hand cursor and corners rounded
        ''' with 8. The caller sets their bounds.
        ''' </summary>
        Private Function MakeDlgBtn(text As String, bg As Color, fore As Color) As LabelControl
            Dim l As LabelControl = Lbl(text, MF(10.0F, True), fore, ContentAlignment.MiddleCenter)
            l.BackColor = bg
            l.Cursor = Cursors.Hand
            RoundCtl(l, 8)
            Return l
        End Function

        Private Function MakeRecentCard(emoji As String, name As String,
                                        dateStr As String, last As Boolean) As PanelControl
            ' The last card gets a white background and a blue date, while the others use cChip
            ' and cGlassSub.
            Dim card As PanelControl = SolidPanel(If(last, cWhite, cChip))
            RoundCtl(card, 10)
            Dim nameColor As Color = cGlassText
            Dim nl As LabelControl = Lbl(name, MF(10.0F, True), nameColor,
                                         ContentAlignment.MiddleCenter)
            ' The labels sit at x 6 with width 128, which fits a card about 140 wide; the caller
            ' sizes the card.
            nl.SetBounds(6, 8, 128, 24)
            card.Controls.Add(nl)
            Dim dl As LabelControl = Lbl(dateStr, MF(8.0F, False), If(last, Color.FromArgb(45, 128, 192), cGlassSub),
                                         ContentAlignment.MiddleCenter)
            dl.SetBounds(6, 36, 128, 16)
            card.Controls.Add(dl)
            ' The name is kept in Tag for RecentCardClick. The card and both child labels share
            ' that handler, so a click on the text is not lost to the labels.
            card.Tag = name : card.Cursor = Cursors.Hand
            AddHandler card.Click, AddressOf RecentCardClick
            AddHandler nl.Click, AddressOf RecentCardClick
            AddHandler dl.Click, AddressOf RecentCardClick
            Return card
        End Function

        Private Function BuildFooter() As PanelControl
            Dim foot As PanelControl = SolidPanel(Color.FromArgb(247, 248, 250))
            ' The footer is a 40px strip docked to the bottom. Its Paint handler draws a 1px
            ' separator along the top edge.
            foot.Dock = DockStyle.Bottom : foot.Height = 40
            AddHandler foot.Paint, Sub(s, ev)
                                       Using pen As New Pen(Color.FromArgb(224, 229, 227))
                                           ev.Graphics.DrawLine(pen, 0, 0, foot.Width, 0)
                                       End Using
                                   End Sub
            ' Links are kept in creation order so layoutFoot can count the visible ones and treat
            ' the first one as the alignment anchor.
            Dim footLinks As New List(Of LabelControl)
            Dim addLink = Function(text As String, bold As Boolean,
                                   clickAction As Action) As LabelControl
                              Dim l As LabelControl = Lbl(text, MF(8.5F, bold), cGlassSub)
                              l.Dock = DockStyle.Left
                              l.AutoSizeMode = LabelAutoSizeMode.None
                              l.BackColor = Color.Transparent
                              l.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
                              Dim sz As Size = TextRenderer.MeasureText(text, l.Font)
                              '  링크 글자 너비 + 좌우 여백
                              l.Width = sz.Width + 18
                              foot.Controls.Add(l)
                              footLinks.Add(l)
                              ' Only entries given an action get a hand cursor and a Click
                              ' handler. The two version labels stay inert.
                              If clickAction IsNot Nothing Then
                                  l.Cursor = Cursors.Hand
                                  AddHandler l.Click, Sub(s, e) clickAction()
                              End If
                              Return l
                          End Function

            _lblMyVer = addLink(내버전글(), False, Nothing)
            ' lbl홈서버 starts hidden, so at first three links are visible and layoutFoot takes the
            ' multi-link branch.
            lbl홈서버 = addLink(AppSettings.MyVer, True, Nothing) : lbl홈서버.Visible = False
            addLink("원격지원", True, AddressOf LaunchRemoteSupport)
            addLink("업데이트 확인", True, Sub() UpdateService.CheckAndAsk())

            ' This notice is not in footLinks, so it is left out of the visible count and docking
            ' and is placed by hand.
            Dim lblTrace As LabelControl = Lbl("● 저장된 자료는 샘플로 공유될 수 있습니다 (개인 정보는 제외됨)",
                                               MF(8.5F, False),
                                               Color.FromArgb(150, 110, 40),
                                               ContentAlignment.MiddleLeft)
            lblTrace.AutoSizeMode = LabelAutoSizeMode.None
            ' These are provisional bounds, with top (40-20)\2 = 10. layoutFoot replaces the top,
            ' left and width.
            lblTrace.SetBounds(20, (foot.Height - 20) \ 2, 760, 20)
            foot.Controls.Add(lblTrace)

            '  foot 리사이즈마다 텍스트/링크를 세로 중앙에 재배치
            Dim layoutFoot As Action = Sub()
                                           ' Skipped while the footer has no size, for example
                                           ' before it is laid out.
                                           If foot.Width <= 0 OrElse foot.Height <= 0 Then Return

                                           ' ResumeLayout runs in Finally so layout is resumed
                                           ' even if repositioning throws. False defers the layout
                                           ' pass.
                                           foot.SuspendLayout()
                                           Try
                                               Dim fh As Integer = foot.Height
                                               lblTrace.Top = (fh - lblTrace.Height) \ 2

                                               Dim shownCount As Integer = 0
                                               For Each l As LabelControl In footLinks
                                                   If l.Visible Then shownCount += 1
                                               Next

                                               For Each l As LabelControl In footLinks
                                                   If l.Visible Then
                                                       ' Vertical centering: a 16px label in the 40px bar
                                                       ' gets top (40-16)\2 = 12.
                                                       l.Top = (fh - l.Height) \ 2
                                                       ' A single visible link fills the footer and is
                                                       ' centered. Otherwise visible links dock left with
                                                       ' near alignment, and hidden links are undocked so
                                                       ' they take no space.
                                                       If shownCount = 1 Then
                                                           l.Dock = DockStyle.Fill
                                                           l.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
                                                           l.Tag = Nothing
                                                       Else
                                                           l.Dock = DockStyle.Left
                                                           l.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Near
                                                       End If
                                                   Else
                                                       l.Dock = DockStyle.None
                                                       l.Tag = Nothing
                                                   End If
                                               Next
                                               '  안내 텍스트는 첫 링크 좌측 경계에 정렬
                                               lblTrace.Left = If(footLinks.Count > 0 AndAlso footLinks(0).Visible,
                                                                  footLinks(0).Left, 20)
                                               ' The notice runs to 18px short of the right edge
                                               ' and is never narrower than 40. With a 1000px
                                               ' footer and left 0, it is 982 wide.
                                               lblTrace.Width = Math.Max(40, foot.Width - lblTrace.Left - 18)
                                           Finally
                                               foot.ResumeLayout(False)
                                           End Try
                                       End Sub

            ' Re-centres on every resize. Visibility changes do not raise SizeChanged, so the
            ' routine is also kept in _footRelayout for callers to rerun, and it runs once now for
            ' the initial state.
            AddHandler foot.SizeChanged, Sub(s, e)
                                             layoutFoot()
                                         End Sub
            _footRelayout = layoutFoot
            layoutFoot()

            Return foot
        End Function

        ''' <summary>
        ''' Only the startup folder is searched. A failed start is swallowed silently, while a
        ''' missing file shows a notice.
        ''' </summary>
        Private Sub LaunchTukExe()
            '  특별실 프로그램은 실행 폴더에서 찾음
            Dim p As String = IO.Path.Combine(Application.StartupPath, "Tukexe.exe")
            If IO.File.Exists(p) Then
                Try
                    Process.Start(p)
                Catch
                End Try
            Else
                PrettyBox("특별실 프로그램(Tukexe.exe)을 찾을 수 없습니다.", "알림")
            End If
        End Sub

        ''' <summary>
        ''' Same pattern as LaunchTukExe, for the remote-support program in the startup folder.
        ''' </summary>
        Private Sub LaunchRemoteSupport()
            '  원격지원 프로그램은 실행 폴더의 EasyeduTogetherRemote.exe
            Dim p As String = IO.Path.Combine(Application.StartupPath, "EasyeduTogetherRemote.exe")
            If IO.File.Exists(p) Then
                Try
                    Process.Start(p)
                Catch
                End Try
            Else
                PrettyBox("원격지원 프로그램(EasyeduTogetherRemote.exe)을 찾을 수 없습니다.", "알림")
            End If
        End Sub

        ''' <summary>
        ''' A missing key or value, an empty value, a path that is not an existing directory, or any
        ''' exception all fall back to the startup folder.
        ''' </summary>
        Private Function 투게더폴더() As String
            '  투게더 설치위치(레지스트리) → 없으면 실행 폴더
            Try
                Dim 경로 As String = CStr(My.Computer.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether", "설치위치", ""))
                If 경로 <> "" AndAlso IO.Directory.Exists(경로) Then Return 경로
            Catch
            End Try
            Return Application.StartupPath
        End Function

        Private Sub ShowMunjangFromHome()
            ' Returns at once when PreviewGate.준비중 reports the feature as gated, so no registry
            ' write or launch happens.
            If PreviewGate.준비중("내문장관리") Then Return
            '  1) 현재 학기 → 레지스트리 이지에듀학기
            Try
                ' Semester and install path are written before the launch. Registry failures are
                ' ignored and do not block the launch.
                My.Computer.Registry.SetValue(
                    "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether",
                    "이지에듀학기", AppSettings.gHakki)
                '  2) 이지에듀설치경로 = Application.StartupPath
                My.Computer.Registry.SetValue(
                    "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether",
                    "이지에듀설치경로", Application.StartupPath)
            Catch
            End Try
            ' 후보 순서: 실행폴더/내문장관리, 실행폴더, 투게더폴더 (MytextNew.exe 우선)
            Dim cands As String() = {
                IO.Path.Combine(Application.StartupPath, "내문장관리", "MytextNew.exe"),
                IO.Path.Combine(Application.StartupPath, "MytextNew.exe"),
                IO.Path.Combine(투게더폴더(), "MytextNew.exe"),
                IO.Path.Combine(Application.StartupPath, "EasyeduMunjang_exe.exe"),
                IO.Path.Combine(투게더폴더(), "EasyeduMunjang_exe.exe"),
                IO.Path.Combine(Application.StartupPath, "Together_Munjang.exe")}
            ' Candidates are tried in array order. If only the startup-folder MytextNew.exe
            ' exists, the second entry wins even if the later ones also exist.
            For Each p As String In cands
                If IO.File.Exists(p) Then
                    Try
                        '  UseShellExecute + WorkingDirectory = 실행 파일 폴더
                        Dim si As New ProcessStartInfo() With {
                            .FileName = p,
                            .UseShellExecute = True,
                            .WorkingDirectory = IO.Path.GetDirectoryName(p)
                        }
                        ' The working directory is set to the executable's own folder so relative
                        ' paths in the launched program resolve there.
                        Process.Start(si)
                    Catch ex As Exception
                        PrettyBox("내문장관리 실행 오류: " & ex.Message, "알림")
                    End Try
                    ' Returns after the first existing file whether or not Process.Start
                    ' succeeded, so a start failure does not fall through to later candidates.
                    Return
                End If
            Next
            PrettyBox("내문장관리 프로그램을 찾을 수 없습니다." & Environment.NewLine &
                      "투게더가 설치되어 있는지 확인해 주세요.", "내문장관리")
        End Sub

        ''' <summary>
        ''' Writes year and teacher to the registry, ignoring failures, then resolves 파일 and
        ''' optional fallbacks inside 투게더폴더. Any exception from resolving or starting is shown
        ''' through PrettyBox.
        ''' </summary>
        Private Sub LaunchTogetherExe(파일 As String, 이름 As String, ParamArray 폴백파일 As String())
            Try
                Try
                    My.Computer.Registry.SetValue(
                        "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether",
                        "이지에듀연도", AppSettings.gYear)
                    My.Computer.Registry.SetValue(
                        "HKEY_CURRENT_USER\Software\MibeVia\EasyeduTogether",
                        "티노트교사", AppSettings.gTeacher)
                Catch
                End Try

                Dim 실행경로 As String = IO.Path.Combine(투게더폴더(), 파일)

                ' Each pass stops if the current path exists, otherwise it swaps in the next
                ' non-empty fallback. For a.exe missing with fallbacks b and c: a is replaced by
                ' b, then b by c if b is missing, and the final check below tests c. With no
                ' fallbacks, only 파일 is checked.
                For Each 폴백파일명 As String In 폴백파일
                    If IO.File.Exists(실행경로) Then
                        Exit For
                    End If

                    If 폴백파일명 <> "" Then
                        실행경로 = IO.Path.Combine(투게더폴더(), 폴백파일명)
                    End If
                Next

                If IO.File.Exists(실행경로) Then
                    Dim si As New ProcessStartInfo() With {
                        .FileName = 실행경로,
                        .UseShellExecute = True,
                        .WorkingDirectory = IO.Path.GetDirectoryName(실행경로)
                    }
                    Process.Start(si)
                Else
                    ' The not-found message always names 파일, even when the last path tried was a
                    ' fallback.
                    PrettyBox(이름 & " 프로그램(" & 파일 & ")을 찾을 수 없습니다." & Environment.NewLine &
                              "투게더가 설치되어 있는지 확인해 주세요.", "알림")
                End If
            Catch ex As Exception
                PrettyBox(이름 & " 실행 오류: " & ex.Message, "알림")
            End Try
        End Sub

        '═══════════════════════════════════════════════════════
        '  홈보드 — 좌우 2칸 + 상단 경보 패널
        '═══════════════════════════════════════════════════════
        Private Function BuildBoard() As Control
            ' Creates the host and stores the three child panels in fields that LayoutBoard reads.
            ' The alert panel starts hidden.
            Dim host As New Panel With {.Dock = DockStyle.Fill, .BackColor = cPage}
            boardLeft = New Panel With {.BackColor = cPage}
            boardRight = New Panel With {.BackColor = cPage}
            alertPanel = New Panel With {.BackColor = cPage, .Visible = False}

            host.Controls.Add(alertPanel)
            host.Controls.Add(boardLeft)
            host.Controls.Add(boardRight)
            boardHost = host
            ' Relayout runs on every host resize. The direct call places children for whatever
            ' size the host has before docking fills it.
            AddHandler host.SizeChanged, Sub(s, e) LayoutBoard()
            LayoutBoard()
            Return host
        End Function

        '  좌우 같은 폭(최대 760), 경보는 상단 통폭, 여백 28
        Private Sub LayoutBoard()
            If Not (boardHost IsNot Nothing AndAlso boardLeft IsNot Nothing) Then Return
            If boardRight Is Nothing Then Return
            Dim w As Integer = boardHost.ClientSize.Width
            Dim h As Integer = boardHost.ClientSize.Height
            ' Below 50px in either direction the previous bounds are kept, which avoids zero or
            ' negative sizes.
            If w < 50 OrElse h < 50 Then Return ' 최소크기 미만이면 relayout 생략
            Dim m As Integer = 28
            Dim g As Integer = 22

            ' Each column gets half the width left after the two 28px margins and the 22px gap,
            ' clamped to 120..760. w=1000 gives (1000-56-22)\2 = 461, w=2000 gives 760 with the
            ' remaining width left empty on the right, and w=200 gives 120.
            Dim col As Integer = Math.Min(760, Math.Max(120, (w - 2 * m - g) \ 2))
            Dim topY As Integer = m

            If alertPanel IsNot Nothing AndAlso alertPanel.Visible Then
                ' alertH is used as a width here: both columns plus the gap. The panel keeps its
                ' own height, and the boards start 14px below it.
                Dim alertH As Integer = col * 2 + g
                alertPanel.SetBounds(m, m, alertH, alertPanel.Height)
                topY = alertPanel.Bottom + 14
            End If

            ' Both columns share the height from topY to 28px above the bottom, e.g. 700 - 28 - 28
            ' = 644 with no alert.
            boardLeft.SetBounds(m, topY, col, h - topY - m)
            boardRight.SetBounds(boardLeft.Right + g, topY, col, h - topY - m)
        End Sub

        ' 작업폼 열기 신호: tmp\open_form.txt 의 코드로 양식 열기

        Private Sub 작업폼신호읽기(sender As Object, e As EventArgs) Handles _작업폼타이머.Tick
            ' Timer handler that polls for a signal file. It checks tmp under the base path first,
            ' then tmp two folders up. TrimEnd stops a trailing backslash from making the first
            ' GetDirectoryName return the same folder, so X\Y\Z\ yields X\tmp.
            Try
                Dim f As String = ""
                For Each s As String In {IO.Path.Combine(AppSettings.GetBasePath(), "tmp", "open_form.txt"),
                                         IO.Path.Combine(IO.Path.GetDirectoryName(IO.Path.GetDirectoryName(AppSettings.GetBasePath().TrimEnd("\"c))), "tmp", "open_form.txt")}
                    If IO.File.Exists(s) Then f = s : Exit For
                Next
                If f = "" Then Return
                Dim 코드 As String = ""
                ' If the read fails, the file is left in place and the next tick tries again.
                Try : 코드 = IO.File.ReadAllText(f).Trim() : Catch : Return : End Try
                ' The file is deleted before the form is opened, so a code whose open fails is not
                ' retried on later ticks.
                Try : IO.File.Delete(f) : Catch : End Try
                If 코드 = "" Then Return
                Try
                    작업폼열기(코드)
                    ' Each attempt is logged with time and code to tmp\open_form.log under the
                    ' base path. Failures log the full exception text. The outer Catch swallows
                    ' everything, log write errors included, so the timer keeps running.
                    IO.File.AppendAllText(IO.Path.Combine(AppSettings.GetBasePath(), _
                                               "tmp", "open_form.log"), DateTime.Now.ToString("HH:mm:ss ") & "열기 OK: " & 코드 & vbCrLf)
                Catch ex As Exception
                    IO.File.AppendAllText(IO.Path.Combine(AppSettings.GetBasePath(), _
                                               "tmp", "open_form.log"), DateTime.Now.ToString("HH:mm:ss ") & "열기 실패: " & 코드 & " — " & ex.ToString() & vbCrLf)
                End Try
            Catch
            End Try
        End Sub

    End Class

End Namespace
