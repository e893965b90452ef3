' Builds a school-wide sharing window from designer GroupBoxes. Each box is restyled, sized and
' positioned under a gradient header band, then swapped for a rounded white panel that takes over
' its child controls, giving four stacked cards: school data, grade or 전담 data, personal DB upload
' and 투게더 schedule. The constructor runs in a fixed order: registration gate, icon, caption
' colours, identity detection, an admin-only diagnostic footer, position restore, then the card
' layout. Each upload button passes through gates (server permission, class identity, selection,
' confirmation, and for school data also connectivity, role and password) before sending. School
' and personal uploads run on a worker behind a modal progress dialog. "최종 업로드" labels are read
' from SchoolShareState or the server and refreshed after uploads, and the window position is
' saved to the registry on close.
Imports System.Drawing.Drawing2D
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 학교 전체 공유 화면. 학교자료·학년(전담)자료·개인자료·투게더 일정을 구역별 카드로 보여 주고 서버에 올립니다.
''' 경계를 넘는 "받기"는 이 화면이 아니라 각 사람의 "홈" 화면에서 합니다.
''' </summary>
Public Class SchoolShareForm

    ' 창 위치 저장소 (레지스트리)
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings\SchoolShareForm"

    ' 학교 전체 판의 소유 키
    Private Const OWNER_KEY As String = "schooldata"

    ' ▼▼▼ 신분 감지 (학년도 홈과 같은 방식) ▼▼▼
    Private myId As String = ""
    ''' <summary>
    ''' Keeps the "담임" default unless DetectIdentity finds a row for myId or applies the "비-" prefix
    ''' rule.
    ''' </summary>
    Private myGubun As String = "담임"

    ' ▼▼ 자동공유 스위치(아직 미구현) ▼▼
    Private suppressRadio As Boolean = False
    Private grp자동 As GroupBox
    Private grpGradeAuto As GroupBox
    ' 결과물 카드
    Private gradeAutoCard As Panel
    ''' <summary>
    ''' Pairs each grade API key with its checkbox in label order. BuildGradeSection fills it and
    ''' btnUploadGrade_Click reads it, so upload order follows the checkbox order. It is left empty
    ''' in the 전담 view, which gives that click nothing to select.
    ''' </summary>
    Private gradeChecks As New List(Of Tuple(Of String, CheckBox))
    ' ── 구역별 색 (진하기 차별화, 하늘색 한 가지 계열) ──
    Private ReadOnly clrSchool As Color = Color.FromArgb(&H2F, &H6F, &HB4)
    ''' <summary>
    ''' clrTeal is also the base colour that clrTogether and clrPersonal lighten from.
    ''' </summary>
    Private ReadOnly clrTeal As Color = Color.FromArgb(&H4F, &HB0, &HE0)
    Private ReadOnly clrPurple As Color = Color.FromArgb(&H7C, &H4B, &HC4)
    ''' <summary>
    ''' Lighten with t = 0.36 on the teal base gives R 79+176·0.36 = 142.36 → 142, G 176+79·0.36 =
    ''' 204.44 → 204, B 224+31·0.36 = 235.16 → 235, a paler tint than the teal header.
    ''' </summary>
    Private ReadOnly clrTogether As Color = Lighten(Color.FromArgb(&H4F, &HB0, &HE0), 0.36)
    ''' <summary>
    ''' With t = 0.18 the same arithmetic gives about (111, 190, 230), which sits between clrTeal
    ''' and clrTogether in lightness.
    ''' </summary>
    Private ReadOnly clrPersonal As Color = Lighten(Color.FromArgb(&H4F, &HB0, &HE0), 0.18)
    Private ReadOnly clrGray As Color = Color.FromArgb(&H78, &H80, &H8A)
    ' ── "버튼 같다" 원칙: 모든 버튼/선택 가능 항목은 한눈에 알아보게 ──
    Private Const BTN_W As Integer = 150
    ''' <summary>
    ''' BTN_H is reused as the height of every gradient header band in AddGradHeader, and
    ''' MakeUploadBtn uses it to place buttons above a card's bottom edge.
    ''' </summary>
    Private Const BTN_H As Integer = 38   ' 모든 큰 버튼·게이트 행 높이 통일
    ''' <summary>
    ''' SINGLE_W is the width of every card and header in the single-column layout; the button and
    ''' label offsets below are worked out against 900.
    ''' </summary>
    Private Const SINGLE_W As Integer = 900
    Private Const HALF_W As Integer = 444
    ' ── 메타(최종업로드·누가) 라벨 ──
    Private schoolMetaLabels As New Dictionary(Of String, Label)
    ''' <summary>
    ''' Created in BuildPersonalSection. Its text is first set by a background query, then by
    ''' OnPersonalUpload; both writers check for Nothing.
    ''' </summary>
    Private lblPersonalLast As Label   ' 개인자료 올리기 결과물 카드 최종업로드 라벨
    ''' <summary>
    ''' Set in BuildGradeSection only for the 담임 view, so it stays Nothing for 전담 and
    ''' btnUploadGrade_Click checks it before use.
    ''' </summary>
    Private lblGradeLast As Label

    ''' <summary>
    ''' P/Invoke into the desktop window manager; the constructor ignores the returned result, and
    ''' any exception from the call is swallowed.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(ByVal hwnd As IntPtr, ByVal attr As Integer, ByRef attrValue As Integer, ByVal attrSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' The steps in this constructor run in order, and later steps rely on earlier ones.
    ''' LoadFormPosition runs before BuildSchoolTwoGroup, so the layout's height clamp and Top
    ''' adjustment act on the restored position. The whole constructor still runs for an
    ''' unregistered school; only the Load handler closes the form.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' ★ 미등록 학교는 자료 공유를 전혀 못 씀 — 게이트 (학년도 홈과 동일)
        If Not AppSettings.IsRegistered() Then
            ' The message waits for Load so it can have the form as its owner. Close is queued
            ' with BeginInvoke so it runs after the Load handler returns rather than inside it.
            AddHandler Load, Sub()
                                 Try
                                     ' The Try ensures that a failure to show the message still
                                     ' leads to the queued Close.
                                     EduMsg.Show(Me, "미등록 학교는 자료 공유를 쓸 수 없습니다." & vbCrLf &
                                                  "학교 정식등록(인증) 후 사용하실 수 있습니다.", "정식등록 필요",
                                                  MessageBoxButtons.OK, MessageBoxIcon.Information)
                                 Catch
                                 End Try
                                 BeginInvoke(CType(Sub() Me.Close(), MethodInvoker))
                             End Sub
        End If
        ' 아이콘: 리소스로 임베드한 EasyEdu.ico를 로드타임에 지정
        Try
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            ' Takes the first manifest resource whose name ends with the icon file name and stops
            ' there. If none matches or loading fails, the designer icon stays.
            For Each resName In asm.GetManifestResourceNames()
                If resName.EndsWith("EasyEdu.ico") Then
                    Using s = asm.GetManifestResourceStream(resName)
                        Me.Icon = New Icon(s)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try
        ' 가독성: 창 캡션 색을 본문 톤과 통일 + 밝은 글자
        Try
            ' Reading Me.Handle here creates the window handle early, because the attribute has to
            ' be applied to a real window.
            DwmSetWindowAttribute(Me.Handle, 35, EasyEduColors.HeaderCaptionRef, 4)   ' 캡션 배경
            ' All three colour channels are at their maximum, so the value means white whatever
            ' order the channels are packed in.
            Dim lightText As Integer = &HFFFFFF
            DwmSetWindowAttribute(Me.Handle, 36, lightText, 4)   ' 캡션 글씨
        Catch
        End Try
        DetectIdentity()
        lblSchool.Text = AppSettings.gSchool
        lblRole.Text = ""
        lblRole.Visible = False ' (제목에 기관명이 이미 있음)
        ' 저장/요약 문구는 숨기고, 대신 맨 위에 DB·저장테이블·업로드게이트 안내.
        ' 운영서버 접속 정보가 노출되니 최고관리자에게만 보입니다. 학교직원(담임·전담)에게는 숨깁니다.
        Try
            ' The diagnostic footer is built only for super admins. For everyone else, or if
            ' anything throws while building it, the footer is hidden.
            If AppSettings.IsSuperAdmin() Then
                footerPanel.Visible = True
                footerPanel.Height = 60 ' 안내가 두 줄이 되므로 조금 높임
                footerPanel.BackColor = Color.FromArgb(&HEE, &HF0, &HF3)
                lblNotice.Visible = False
                ' Both designer labels are hidden so that the docked diagnostic label gets the
                ' whole footer.
                lblLastSave.Visible = False
                Dim _myDb As String = ""
                Try
                    ' An empty result, including one left by an exception, is shown as "(조회 실패)"
                    ' in the footer text.
                    _myDb = EduApiClient.WebDbFooter("main")
                Catch
                End Try
                Dim _cls As String = ""
                Try
                    _cls = ShareGuard.MyClassId()
                Catch
                End Try
                ' -9 stays as a marker when a class id exists but WebPassExists throws, so the
                ' footer shows -9 rather than one of the documented 1 / 0 / -1 outcomes.
                Dim _pass As Integer = -9
                Try
                    If _cls <> "" Then _pass = ShareGuard.WebPassExists(_cls)
                Catch
                End Try
                ' With an empty class id the pass value is never queried, and the text explains
                ' that the first upload gate would stop the user instead.
                Dim _passTxt As String = If(_cls = "", "신분 빈값 → 첫 게이트에서 차단", _pass & " (>0 있음 / 0 없음 / -1 오프라인)")
                Dim _schoolDb As String = If(_myDb = "", "🔷 접속 DB: (조회 실패)", _myDb)
                ' The footer text has three lines: the connected DB, the server table names for
                ' each school data kind, and the upload gate status (class id and web-pass
                ' result).
                Dim _footerTxt As String = _schoolDb &
                    "   · 로그인비번: login.example / <LOGIN_PASSWORD>" & vbCrLf &
                    "🔷 저장 테이블: 학사→TB_HAK · 공휴→TB_GONG · 학교행사→TB_Hangsa · 시수배당→TB_SisuStamp" & vbCrLf &
                    "🔷 업로드 게이트 — 신분: " &
                    If(_cls = "", "(빈값)", _cls) &
                    " · 웹비번존재: " & _passTxt
                Dim lblDbInfo As New Label() With {
                    .Text = _footerTxt,
                    .Font = New Font("맑은 고딕", 8.0F),
                    .ForeColor = Color.FromArgb(&H5A, &H60, &H68),
                    .Dock = DockStyle.Fill,
                    .TextAlign = ContentAlignment.MiddleLeft,
                    .Padding = New Padding(12, 2, 12, 2)
                }
                footerPanel.Controls.Add(lblDbInfo)
                ' A Fill-docked control is laid out after the other docked controls only when it
                ' is frontmost, so BringToFront lets it take whatever space is left.
                lblDbInfo.BringToFront()
            Else
                footerPanel.Visible = False
            End If
        Catch
            ' The nested Try keeps a failure to hide the footer from escaping the constructor.
            Try
                footerPanel.Visible = False
            Catch
            End Try
        End Try
        LoadFormPosition()
        ' Called before the layout is built, so it refreshes any labels already registered and
        ' sets the year text on lblLastSave.
        RefreshSchoolSection() ' 최종 업로드 문구
        ' Builds and positions all four cards; it also resizes the window and may move its Top.
        BuildSchoolTwoGroup()  ' 구역별 카드 배치로 재구성
    End Sub

    ' ▼▼ 구역 카드 배치: 안내 띠 + 구역별 머리띠 + 카드 ▼▼
    Private Sub BuildSchoolTwoGroup()
        ' The whole layout is wrapped in one Try, so an exception partway leaves any cards that
        ' were already placed and skips the window resize.
        Try
            Dim notice As New Label() With {
                .Text = "ⓘ 올린 자료는 다른 학교의 샘플로 활용될 수 있습니다.",
                .Font = New Font("맑은 고딕", 9),
                .ForeColor = Color.FromArgb(150, 110, 30),
                .BackColor = Color.FromArgb(253, 246, 227),
                .BorderStyle = BorderStyle.FixedSingle,
                .AutoSize = False, .Size = New Size(884, 32),
                .Location = New Point(16, 4),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Padding = New Padding(12, 0, 10, 0)
            }
            ' The notice goes straight onto bodyPanel at y 4, above the first header band.
            bodyPanel.Controls.Add(notice)
            notice.BringToFront()
            ' The text is cleared because MakeCardFromGroup copies grp.Text as the card caption;
            ' an empty caption leaves titling to the gradient header, while ForeColor still sets
            ' the card accent.
            grpSchool.Text = ""
            grpSchool.ForeColor = clrSchool
            ' 학사일정과 공휴일은 한 체크로 함께 올림
            chkHaksa.Text = "학사/공휴"
            chkHaksa.Size = New Size(120, 28)
            chkGong.Visible = False
            AddHandler chkHaksa.CheckedChanged, Sub() chkGong.Checked = chkHaksa.Checked
            chkGong.Checked = chkHaksa.Checked
            ' The three Build calls set each GroupBox's final Height, which the y arithmetic below
            ' relies on, so they must run before positioning.
            BuildGradeSection()
            BuildPersonalSection()
            BuildTogetherSection()
            Try
                ' A zero MaximumSize removes the designer's limit so the Height computed below is
                ' not capped.
                MaximumSize = New Size(0, 0)
            Catch
            End Try
            Me.Width = 952
            Dim x As Integer = 16
            notice.Size = New Size(SINGLE_W, 32)
            ' ReflowSchoolA must finish before grpSchool is positioned, because its Height (164 at
            ' this width) feeds the next y.
            ReflowSchoolA(SINGLE_W)
            ' Worked layout: notice.Bottom is 4+32 = 36, so y = 46. The header ends at 46+38 = 84
            ' and grpSchool goes to y 92. The next section starts at 92+164+20 = 276.
            Dim y As Integer = notice.Bottom + 10
            Dim headBottom As Integer = AddGradHeader(x, y, SINGLE_W, "학교자료 공유", "전교 공통자료", clrSchool)
            grpSchool.Location = New Point(x, headBottom + 8)
            y = headBottom + 8 + grpSchool.Height + 20
            ' The section title and caption switch on IsJeondamView, so 담임 and 전담 users see
            ' different wording over the same card.
            headBottom = AddGradHeader(x, y, SINGLE_W, If(IsJeondamView, "전담자료 공유", "학년자료 공유"), GradeCardCaption(), clrTeal)
            grpGrade.Location = New Point(x, headBottom + 8)
            y = headBottom + 8 + grpGrade.Height + 20
            headBottom = AddGradHeader(x, y, SINGLE_W, "개인자료 올리기", "내 계정 보관 · 공유 안 됨", clrPersonal)
            grpPersonal.Location = New Point(x, headBottom + 8)
            y = headBottom + 8 + grpPersonal.Height + 20
            headBottom = AddGradHeader(x, y, SINGLE_W, "투게더 일정 공유", "앱 저장", clrTogether)
            grpTogether.Location = New Point(x, headBottom + 8)
            ' Cards copy each GroupBox's Bounds when they are made, so all four must be made after
            ' sizing and positioning.
            MakeCardFromGroup(grpSchool, "")
            MakeCardFromGroup(grpGrade, "")
            MakeCardFromGroup(grpPersonal, "")
            MakeCardFromGroup(grpTogether, "")
            ' The lowest bottom edge among all bodyPanel children, including headers and the
            ' notice, sets how tall the content is.
            Dim maxBottom As Integer = 0
            For Each ctl As Control In bodyPanel.Controls
                maxBottom = Math.Max(maxBottom, ctl.Bottom)
            Next
            ' chrome is the part of the form height not taken by bodyPanel. The target height is
            ' chrome + content + 20, at least 1020 and at most the working-area height. For
            ' example, a needed height of 1100 on a 1040-pixel working area becomes 1040.
            Dim chrome As Integer = Me.Height - bodyPanel.Height
            Dim wa As Rectangle = Screen.FromControl(Me).WorkingArea
            Me.Height = Math.Min(wa.Height, Math.Max(1020, chrome + maxBottom + 20))
            ' If the resized window would run below the working area, it is moved up, but never
            ' above the working area's top.
            If Me.Top + Me.Height > wa.Bottom Then Me.Top = Math.Max(wa.Top, wa.Bottom - Me.Height)
        Catch
        End Try
    End Sub

    ' 학교자료 구역(디자이너 컨트롤)을 한 줄 체크 + 반영 방식 + 최종 업로드 배치로 재배치
    Private Sub ReflowSchoolA(colW As Integer)
        Dim innerW As Integer = colW
        grpSchool.Size = New Size(colW, 272)
        ' The guide label is hidden; the rebuilt rows below take over its space.
        lblSchoolGuide.Visible = False
        Dim y As Integer = 14
        Dim cw As Integer = (innerW - 36) \ 3
        Dim chks() As CheckBox = {chkHaksa, chkSisu, chkSchoolHangsa}
        For i = 0 To 2
            Dim cx As Integer = 18 + i * cw
            chks(i).SetBounds(cx, y, cw - 12, 26)
        Next
        Dim wayY As Integer = y + 26 + 20 + 8
        lblWay.SetBounds(18, wayY + 2, 74, 20)
        rdoNotify.SetBounds(96, wayY, 150, 24)
        ' Only rdoForce's caption is changed here. btnUploadSchool_Click reads rdoForce.Checked to
        ' choose between instant apply and notification-only sharing.
        rdoForce.Text = "전체 즉시 적용"
        rdoForce.SetBounds(252, wayY, 160, 24)
        Dim lineY As Integer = wayY + 34
        Dim sep As New Label() With {
            .AutoSize = False, .Size = New Size(innerW - 36, 1),
            .BackColor = Color.FromArgb(226, 232, 239), .Location = New Point(18, lineY)
        }
        ' The separator is 864 wide (900-36), matching the 18-pixel margins on both sides.
        grpSchool.Controls.Add(sep)
        lblOwner.Visible = False
        btnOwner.Visible = False
        Dim pwNote As New Label() With {
            .Text = "업로드 시 본인 로그인 비밀번호로 확인합니다.", .Font = New Font("맑은 고딕", 9),
            .ForeColor = Color.FromArgb(120, 128, 138), .AutoSize = True,
            .Location = New Point(18, lineY + 16)
        }
        grpSchool.Controls.Add(pwNote)
        lblSchoolLast.Visible = True
        lblSchoolLast.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        lblSchoolLast.ForeColor = Color.FromArgb(45, 90, 140)
        lblSchoolLast.AutoSize = False
        lblSchoolLast.TextAlign = ContentAlignment.MiddleLeft
        ' Width 900-36-170 = 694 ends at x 712, which keeps the label clear of the upload button
        ' at x 732 (900-18-150).
        lblSchoolLast.SetBounds(18, lineY + 38, innerW - 36 - 170, 20)
        ' "gonghyu" is not in the list because holidays travel with 학사 and share one checkbox; the
        ' label reports the newest of the three listed kinds.
        lblSchoolLast.Text = 갈래최종글(New String() {"haksa", "sisu", "schoolhangsa"})
        Dim schoolBottom As Integer = lineY + 62
        grpSchool.Size = New Size(colW, schoolBottom)
        ' The designer button is hidden but its click handler is reused: the replacement button
        ' calls it with the designer button as sender, so both entry points share one code path.
        btnUploadSchool.Visible = False
        grpSchool.Controls.Add(MakeUploadBtn("▲ 올리기", clrSchool, colW, schoolBottom, Sub() btnUploadSchool_Click(btnUploadSchool, EventArgs.Empty)))
    End Sub

    ''' <summary>
    ''' Adds a right-aligned status label to grpSchool, ending padX pixels from innerW. It shows "교무
    ''' · " plus the stamp when the key has a share, and "미공유" in grey otherwise or if the lookup
    ''' throws.
    ''' </summary>
    Private Sub AddSchoolMeta(key As String, padX As Integer, y As Integer, innerW As Integer)
        Dim isNo As Boolean = True
        Dim txt As String = "미공유"
        Try
            Dim info = SchoolShareState.GetShareInfo(key)
            If info.HasShare Then
                txt = "교무 · " & info.Stamp
                isNo = False
            End If
        Catch
        End Try
        Dim metaW As Integer = 260
        Dim lbl As New Label() With {
            .Text = txt, .Font = New Font("맑은 고딕", 9),
            .ForeColor = If(isNo, Color.FromArgb(160, 160, 160), Color.FromArgb(58, 110, 165)),
            .AutoSize = False, .Size = New Size(metaW, 22),
            .TextAlign = ContentAlignment.MiddleRight, .Location = New Point(innerW - padX - metaW, y + 2)
        }
        grpSchool.Controls.Add(lbl)
    End Sub

    ' 구역 머리띠(그라데이션 + 제목/부제목), 반환값 = 머리띠 아래 y
    Private Function AddGradHeader(x As Integer, y As Integer, w As Integer, title As String, subtitle As String, c As Color) As Integer
        Dim h As Integer = BTN_H
        Dim pnl As New Panel() With {.Size = New Size(w, h), .Location = New Point(x, y), .BackColor = c}
        ' The gradient runs vertically from c at the top to a 10% darker shade at the bottom.
        Dim dark As Color = ControlPaint.Dark(c, 0.1F)
        AddHandler pnl.Paint, Sub(s As Object, pe As PaintEventArgs)
                                  Using gb As New LinearGradientBrush(New Rectangle(0, 0, w, h), c, dark, LinearGradientMode.Vertical)
                                      pe.Graphics.FillRectangle(gb, 0, 0, w, h)
                                  End Using
                                  pe.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
                                  Using tf As New Font("맑은 고딕", 12.5F, FontStyle.Bold)
                                      pe.Graphics.DrawString(title, tf, Brushes.White, 15.0F, 9.0F)
                                      ' The subtitle starts 5 pixels past the measured width of
                                      ' the bold title (20 + tw versus 15) and 6 pixels lower, so
                                      ' it reads as a smaller trailing caption.
                                      Dim tw As Single = pe.Graphics.MeasureString(title, tf).Width
                                      If subtitle <> "" Then
                                          Using sf As New Font("맑은 고딕", 9.0F)
                                              Using sb As New SolidBrush(Color.FromArgb(225, 238, 248))
                                                  pe.Graphics.DrawString(subtitle, sf, sb, 20.0F + tw, 15.0F)
                                              End Using
                                          End Using
                                      End If
                                  End Using
                              End Sub
        Try
            Using gp As New GraphicsPath()
            Dim rad As Integer = 12
            ' Only the top two corners are rounded, with 12-pixel arcs. The bottom edge is one
            ' straight line, so the band sits squarely on the card below it.
            gp.AddArc(0, 0, rad, rad, 180, 90)
            gp.AddArc(w - rad, 0, rad, rad, 270, 90)
            gp.AddLine(w, h, 0, h)
            gp.CloseFigure()
            pnl.Region = New Region(gp)
            End Using
        Catch
        End Try
        bodyPanel.Controls.Add(pnl)
        pnl.BringToFront()
        ' Returns the band's bottom edge; callers add 8 pixels to place the card.
        Return y + h
    End Function

    ''' <summary>
    ''' rad is the corner radius, so each arc uses diameter 2·rad. The badge passes rad 9 on an
    ''' 18-pixel-high rectangle, which gives fully round pill ends. The anti-alias mode is left set
    ''' on the caller's Graphics.
    ''' </summary>
    Private Shared Sub FillRoundRectF(g As Graphics, br As Brush, r As RectangleF, rad As Single)
        Try
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim d As Single = rad * 2.0F
            Using gp As New GraphicsPath()
            gp.AddArc(r.X, r.Y, d, d, 180.0F, 90.0F)
            gp.AddArc(r.Right - d, r.Y, d, d, 270.0F, 90.0F)
            gp.AddArc(r.Right - d, r.Bottom - d, d, d, 0.0F, 90.0F)
            gp.AddArc(r.X, r.Bottom - d, d, d, 90.0F, 90.0F)
            gp.CloseFigure()
            g.FillPath(br, gp)
            End Using
        Catch
        End Try
    End Sub

    ' GroupBox를 흰 둥근 카드 Panel로 바꿔 끼움 (자식 컨트롤 이동)
    Private Function MakeCardFromGroup(grp As GroupBox, badgeText As String) As Panel
        Dim r As Rectangle = grp.Bounds
        Dim cardColor As Color = grp.ForeColor
        Dim cardCaption As String = grp.Text
        Dim card As New Panel() With {.Size = r.Size, .Location = r.Location, .BackColor = Color.White}
        ' ToArray takes a snapshot of the children first, because removing controls from
        ' grp.Controls while enumerating that collection would break the loop.
        For Each ctl As Control In grp.Controls.Cast(Of Control)().ToArray()
            grp.Controls.Remove(ctl)
            card.Controls.Add(ctl)
        Next
        ' The clip region is fixed at the card's size at this moment; a later resize would not
        ' reshape it.
        RoundPanel(card, 12)
        AddHandler card.Paint, Sub(s As Object, pe As PaintEventArgs)
                                   ' The border path is inset one pixel further than the
                                   ' RoundPanel region, so the 1-pixel pen stays inside the
                                   ' clipped area.
                                   DrawRoundBorder(pe.Graphics, card.ClientRectangle, 12, Color.FromArgb(226, 232, 239))
                                   pe.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
                                   Using cf As New Font("맑은 고딕", 10.5F, FontStyle.Bold)
                                       Using cb As New SolidBrush(cardColor)
                                           pe.Graphics.DrawString(cardCaption, cf, cb, 12.0F, 9.0F)
                                       End Using
                                   End Using
                                   If badgeText <> "" Then
                                       Using bf As New Font("맑은 고딕", 8.0F, FontStyle.Bold)
                                           ' The badge width is the text width plus 16 (8 pixels
                                           ' of padding on each side), and it is right-aligned 12
                                           ' pixels from the card edge. Its fill is the accent
                                           ' colour at alpha 30, so it appears as a faint tint.
                                           Dim bw As Single = pe.Graphics.MeasureString(badgeText, bf).Width + 16.0F
                                           Dim bx As Single = card.Width - bw - 12.0F
                                           Using bg As New SolidBrush(Color.FromArgb(30, cardColor))
                                               FillRoundRectF(pe.Graphics, bg, New RectangleF(bx, 9.0F, bw, 18.0F), 9.0F)
                                           End Using
                                           Using tb As New SolidBrush(cardColor)
                                               pe.Graphics.DrawString(badgeText, bf, tb, bx + 8.0F, 11.0F)
                                           End Using
                                       End Using
                                   End If
                               End Sub
        Dim parentCtl As Control = grp.Parent
        ' The GroupBox leaves its former parent, and the card is always added to bodyPanel,
        ' wherever the box used to live.
        If parentCtl IsNot Nothing Then parentCtl.Controls.Remove(grp)
        bodyPanel.Controls.Add(card)
        Return card
    End Function

    ' ── 헬퍼 ── 흰색과 t 비율로 섞어 연한 톤 만들기
    Private Shared Function Lighten(c As Color, t As Double) As Color
        ' Each channel moves toward 255 by the fraction t: t = 0 returns c unchanged and t = 1
        ' returns white. CInt rounds to the nearest integer.
        Return Color.FromArgb(CInt(c.R + (255 - c.R) * t), CInt(c.G + (255 - c.G) * t), CInt(c.B + (255 - c.B) * t))
    End Function

    ''' <summary>
    ''' Row y = 54 + idx·30, so idx 2 lands at y 114. Only the checkbox is returned; the status
    ''' label is added to the parent but not kept anywhere.
    ''' </summary>
    Private Function AddCheckRow(parent As Control, idx As Integer, rowText As String,
                                 checked_ As Boolean, meta As String) As CheckBox
        Dim y As Integer = 54 + idx * 30
        Dim chk As New CheckBox() With {
            .Text = rowText, .Checked = checked_, .Font = New Font("맑은 고딕", 10),
            .ForeColor = Color.FromArgb(&H2D, &H37, &H48), .Location = New Point(20, y),
            .Size = New Size(360, 26)
        }
        parent.Controls.Add(chk)
        ' An empty meta, "-", or any text containing "미공유" counts as not shared and is shown as
        ' grey "미공유"; anything else is shown as given in blue.
        Dim noSign As Boolean = (meta = "" OrElse meta.Contains("미공유")) OrElse meta = "-"
        Dim metaLbl As New Label() With {
            .Text = If(noSign, "미공유", meta), .Font = New Font("맑은 고딕", 9),
            .ForeColor = If(noSign, Color.FromArgb(&H96, &H96, &H96), Color.FromArgb(&H3A, &H6E, &HA5)),
            .AutoSize = False, .Size = New Size(390, 24),
            .TextAlign = ContentAlignment.MiddleRight, .Location = New Point(400, y + 1)
        }
        parent.Controls.Add(metaLbl)
        Return chk
    End Function

    ''' <summary>
    ''' A DevExpress SimpleButton only uses its Appearance colours when the matching UseBackColor
    ''' and UseForeColor options are on, so those flags are set along with the colours.
    ''' </summary>
    Private Function MakeUpBtn(btnText As String, back As Color, x As Integer, y As Integer, onClick As Action) As DevExpress.XtraEditors.SimpleButton
        Dim b As New DevExpress.XtraEditors.SimpleButton() With {
            .Text = btnText, .Size = New Size(BTN_W, 32),
            .Location = New Point(x, y)
        }
        b.Appearance.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        b.Appearance.BackColor = back
        b.Appearance.ForeColor = Color.White
        b.Appearance.Options.UseBackColor = True
        b.Appearance.Options.UseForeColor = True
        AddHandler b.Click, Sub() onClick()
        Return b
    End Function

    ''' <summary>
    ''' Placed bottom-right inside a card: x = cardW-18-150 and y = cardBottom-38-14. For the
    ''' personal card (900 wide, bottom 132) that is (732, 80).
    ''' </summary>
    Private Function MakeUploadBtn(btnText As String, accent As Color, cardW As Integer, cardBottom As Integer, onClick As Action) As Button
        Dim b As New Button() With {
            .Text = btnText, .Size = New Size(BTN_W, BTN_H),
            .Location = New Point(cardW - 18 - BTN_W, cardBottom - BTN_H - 14),
            .Font = New Font("맑은 고딕", 10.0F, FontStyle.Bold),
            .Cursor = Cursors.Hand
        }
        Try
            ' If the premium styling throws, the plain WinForms button is kept with its bold font
            ' and hand cursor.
            EasyEduDesign.ApplyPremiumButton(b, accent, 12, Nothing)
        Catch
        End Try
        AddHandler b.Click, Sub() onClick()
        Return b
    End Function

    ' ── heading 서브제목 + 최종업로드·누가 ──
    Private Function 갈래최종글(keyList() As String) As String
        Dim newest As DateTime = DateTime.MinValue
        Dim newestSharer As String = ""
        Try
            For Each k In keyList
                Dim info = SchoolShareState.GetShareInfo(k)
                If Not info.HasShare Then Continue For
                Dim t As DateTime
                If Date.TryParse((If(info.Stamp, "")).Trim(), t) AndAlso t > newest Then newest = t : newestSharer = SchoolShareState.SharerLabel(If(info.Sharer, ""))
            Next
        Catch
        End Try
        ' MinValue means no key had a usable stamp, and that case gets the "없음" text.
        If newest = DateTime.MinValue Then Return "최종 업로드: 없음"
        Return String.Format("최종 업로드: {0:yyyy-MM-dd HH:mm}", newest) & If(newestSharer <> "", "   올린이 " & newestSharer, "")
    End Function

    ''' <summary>
    ''' isNo is set True first and cleared only when a share is found, so callers can pick the grey
    ''' or blue colour even when the lookup throws.
    ''' </summary>
    Private Function ShareMetaText(key As String, ByRef isNo As Boolean) As String
        isNo = True
        Dim txt As String = "미공유"
        Try
            If key <> "" Then
                Dim info = SchoolShareState.GetShareInfo(key)
                If info.HasShare Then
                    Dim who As String = If(info.Sharer <> "", SchoolShareState.SharerLabel(info.Sharer), "공유됨")
                    Dim st As String = If(info.Stamp, "")
                    ' Only the first 10 characters of the stamp are kept, which drops any time
                    ' part after the date.
                    If st.Length >= 10 Then st = st.Substring(0, 10)
                    ' The uploader falls back to "공유됨" when no sharer is recorded, and " · 즉시" is
                    ' added for instant-apply shares.
                    txt = st & "   올린이 " & who & If(info.Force, " · 즉시", "")
                    isNo = False
                End If
            End If
        Catch
        End Try
        Return txt
    End Function

    ''' <summary>
    ''' Month and day pass through CInt, which drops leading zeros, and any time after the first
    ''' space is kept unchanged.
    ''' </summary>
    Private Shared Function ShortWhen(stamp As String) As String  ' "2026-07-12 09:05" → "7/12 09:05"
        Try
            Dim parts = (If(stamp, "")).Split(" "c)
            Dim d = parts(0).Split("-"c)
            ' A date part with fewer than three dash-separated pieces, or a non-numeric month or
            ' day, falls through to returning the raw stamp; Nothing becomes "".
            If d.Length >= 3 Then Return CInt(d(1)) & "/" & CInt(d(2)) & If(parts.Length > 1, " " & parts(1), "")
        Catch
        End Try
        Return If(stamp, "")
    End Function

    Private Sub AddMetaBelow(parent As Control, key As String, x As Integer, y As Integer, Optional 미지원문구 As String = "")
        Dim no As Boolean = True
        ' An empty key with fallback text shows that text in grey, because no stays True.
        ' Otherwise the label text comes from ShareMetaText.
        Dim txt = If(key = "" AndAlso 미지원문구 <> "", 미지원문구, ShareMetaText(key, no))
        Dim lbl As New Label() With {
            .Text = txt, .Font = New Font("맑은 고딕", 8.5F),
            .ForeColor = If(no, Color.FromArgb(&HA0, &HA0, &HA0), Color.FromArgb(&H3A, &H6E, &HA5)),
            .AutoSize = True, .Location = New Point(x, y)
        }
        parent.Controls.Add(lbl)
        ' Only labels with a key are registered, so fallback-text labels never change after
        ' creation, while keyed ones are rewritten by RefreshSchoolMetas.
        If key <> "" Then schoolMetaLabels(key) = lbl
    End Sub

    Private Sub RefreshSchoolMetas()
        Try
            ' Recomputes text and colour for each registered label. One Try wraps the loop, so an
            ' exception stops the remaining updates.
            For Each kv In schoolMetaLabels
                Dim no As Boolean = True
                kv.Value.Text = ShareMetaText(kv.Key, no)
                kv.Value.ForeColor = If(no, Color.FromArgb(&HA0, &HA0, &HA0), Color.FromArgb(&H3A, &H6E, &HA5))
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Shows a Yes/No prompt, and on Yes shows a second informational message. Nothing is saved or
    ''' sent in this method.
    ''' </summary>
    Private Sub InfoTodo(what As String)
        If EduMsg.Show(what & Environment.NewLine & "계속하시겠습니까?", "안내",
            MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        EduMsg.Show("이 자료는 이 컴퓨터에 이미 저장되어 있습니다." & Environment.NewLine &
                     "투게더 앱으로 보내는 것은 다음 업데이트에서 이어집니다.", "안내", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ' ── 전담 시점(담임이 아닌 경우) ──
    Private ReadOnly Property IsJeondamView() As Boolean
        Get
            ' Recomputed on every read from AppSettings. It does not use myGubun from
            ' DetectIdentity, so a "비교과" user counts as 전담 here only if AppSettings says they are
            ' not 담임.
            Return Not AppSettings.Is담임()
        End Get
    End Property

    Private Function GradeCardCaption() As String
        ' For 담임 the caption is the grade plus a fixed suffix, for example grade 3 gives "3학년 동학년
        ' 공통".
        If Not IsJeondamView Then Return AppSettings.gHaknyun & "학년 동학년 공통"
        Dim subj As String = "", grades As String = "담당 학년"
        Try
            ' A missing teacher name becomes "" and a missing term defaults to "1학기" before the
            ' roster is queried.
            Dim subjects = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamRoster.GetSubjectNames(If(AppSettings.gTeacher, ""), If(AppSettings.gHakki, "1학기"), AppSettings.gYear)
            If subjects IsNot Nothing AndAlso subjects.Count > 0 Then subj = String.Join("·", subjects)
            Dim gl = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamRoster.GetGrades(If(AppSettings.gTeacher, ""), If(AppSettings.gHakki, "1학기"), AppSettings.gYear)
            If gl IsNot Nothing AndAlso gl.Count > 0 Then grades = "담당 " & String.Join("·", gl) & "학년"
        Catch
        End Try
        ' For example, subjects {음악, 미술} and grades {3, 4} give "음악·미술 · 담당 3·4학년". With no
        ' subjects only the grades part is shown, and if the roster lookup throws the default "담당
        ' 학년" stays.
        Return If(subj = "", grades, subj & " · " & grades)
    End Function

    Private Sub BuildGradeSection()
        ' Clearing the controls first lets the section be rebuilt without keeping controls from a
        ' previous build.
        grpGrade.Controls.Clear()
        grpGrade.Text = ""
        grpGrade.ForeColor = clrTeal
        Dim y As Integer = 14
        ' The 전담 branch returns before any upload button is added, so that card has only the
        ' message and a height of 14+28+10 = 52.
        If IsJeondamView Then
            ' 전담: 이 화면에서 올릴 학년자료 없음
            gradeChecks.Clear()
            Dim msg As New Label() With {.Text = "전담이 올릴 자료는 이 화면에 없습니다.",
                .Font = New Font("맑은 고딕", 10, FontStyle.Bold), .ForeColor = Color.FromArgb(&H2D, &H37, &H48),
                .AutoSize = True, .Location = New Point(20, y)}
            grpGrade.Controls.Add(msg)
            Dim gh As Integer = y + 28 + 10
            grpGrade.Size = New Size(SINGLE_W, gh)
            Return
        End If
        ' ── 담임 학년자료 ──
        Dim gLabels() As String = {"학년행사", "시수배당", "1학기 진도내용", "2학기 진도내용", "기본시간표", "연간시간표"}
        Dim gKeys() As String = {"hangsa", "sisu", "jindo1", "jindo2", "basic", "year"}
        ' hangsa, basic and year start checked; sisu and the two 진도 terms have to be opted into.
        Dim gDef() As Boolean = {True, False, False, False, True, True}
        gradeChecks.Clear()
        ' 860\6 = 143 per column, so the checkboxes start at x 20, 163, 306 and so on, each 135
        ' wide.
        Dim gw As Integer = 860 \ gLabels.Length
        For i = 0 To gLabels.Length - 1
            Dim x As Integer = 20 + i * gw
            Dim g As New CheckBox() With {
                .Text = gLabels(i), .Checked = gDef(i), .Font = New Font("맑은 고딕", 10),
                .ForeColor = Color.FromArgb(&H2D, &H37, &H48), .Location = New Point(x, y), .Size = New Size(gw - 8, 26)
            }
            grpGrade.Controls.Add(g)
            gradeChecks.Add(Tuple.Create(gKeys(i), g))
        Next

        Dim ladY As Integer = y + 26 + 20 + 8
        Dim _jLbl = New Label()
        ' Only "hangsa" feeds this label, so uploads of the other grade kinds do not change the
        ' time shown.
        _jLbl.Text = 갈래최종글(New String() {"hangsa"})
        _jLbl.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        _jLbl.ForeColor = Color.FromArgb(&H2D, &H5A, &H8C)
        _jLbl.AutoSize = False
        _jLbl.Size = New Size(690, 20)
        _jLbl.TextAlign = ContentAlignment.MiddleLeft
        _jLbl.Location = New Point(20, ladY + 8)
        Dim ladLbl = _jLbl
        ' The same label object is stored in lblGradeLast so btnUploadGrade_Click can refresh it
        ' after an upload.
        lblGradeLast = _jLbl
        grpGrade.Controls.Add(ladLbl)
        ' ladY = 68, so the label sits at y 76 and the card ends at 76+38+6 = 120. The upload
        ' button then lands at (732, 68), to the right of the 690-wide label, which ends at x 710.
        Dim gradeBottom As Integer = ladY + 8 + BTN_H + 6   ' 메타(최종업로드·누가) 1줄
        grpGrade.Size = New Size(SINGLE_W, gradeBottom)
        grpGrade.Controls.Add(MakeUploadBtn("▲ 올리기", clrTeal, SINGLE_W, gradeBottom, Sub() btnUploadGrade_Click()))
        ' 진도내용(jindo1/2)도 같은 버튼으로 올라감 (btnUploadGrade_Click 내부 분기)
    End Sub

    ''' <summary>
    ''' The card has a caption box at y 14, a download hint at y 60, the last-upload label at y 91,
    ''' and the upload button at (732, 80) on a 132-high card.
    ''' </summary>
    Private Sub BuildPersonalSection()
        grpPersonal.Controls.Clear()
        grpPersonal.Text = ""
        grpPersonal.ForeColor = clrPersonal

        Dim boxInner As New Panel()
        boxInner.Size = New Size(688, 40)
        boxInner.Location = New Point(18, 14)
        boxInner.BorderStyle = BorderStyle.FixedSingle
        boxInner.BackColor = Color.FromArgb(&HF7, &HF5, &HFA)
        Dim boxLbl As New Label()
        ' The caption wording changes for the 전담 view, but the upload it describes is the same
        ' whole-DB upload in OnPersonalUpload.
        boxLbl.Text = If(IsJeondamView, "📁 내 자료 통째 올리기", "📁 우리반 자료 통째 올리기")
        boxLbl.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        boxLbl.ForeColor = Color.FromArgb(&H2D, &H37, &H48)
        boxLbl.AutoSize = False
        boxLbl.Size = New Size(boxInner.Width - 16, 36)
        boxLbl.TextAlign = ContentAlignment.MiddleLeft
        boxLbl.Location = New Point(8, 2)
        boxInner.Controls.Add(boxLbl)
        grpPersonal.Controls.Add(boxInner)

        Dim guideLbl As New Label()
        guideLbl.Text = "※ 내려받기(복원)는 [자료 내려받기] 화면에서."
        guideLbl.Font = New Font("맑은 고딕", 8.5F)
        guideLbl.ForeColor = Color.FromArgb(&H96, &H96, &H96)
        guideLbl.AutoSize = True
        guideLbl.Location = New Point(20, 40 + 20)
        grpPersonal.Controls.Add(guideLbl)

        ' 최종 업로드 라벨 (서버 실제값)
        lblPersonalLast = New Label()
        ' The placeholder is shown until the background query in 최종업로드표시 posts its result.
        lblPersonalLast.Text = "최종 업로드: 확인 중…"
        lblPersonalLast.Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
        lblPersonalLast.ForeColor = Color.FromArgb(&H2D, &H5A, &H8C)
        lblPersonalLast.AutoSize = False
        lblPersonalLast.Size = New Size(702, 20)
        lblPersonalLast.TextAlign = ContentAlignment.MiddleLeft
        lblPersonalLast.Location = New Point(18, 91)
        grpPersonal.Controls.Add(lblPersonalLast)
        최종업로드표시()

        Dim y As Integer = 132
        grpPersonal.Size = New Size(SINGLE_W, y)
        grpPersonal.Controls.Add(MakeUploadBtn("▲ 전체 올리기", clrPersonal, SINGLE_W, y, AddressOf OnPersonalUpload))
    End Sub

    Private Sub 최종업로드표시()
        Try
            ' Settings are read into locals on the UI thread before the thread starts, so the
            ' worker uses the values from that moment.
            Dim myCity = AppSettings.gCity, mySchool = AppSettings.gSchool, myYear = AppSettings.gYear
            ' The prefix is year-grade-ban-teacher, which matches the start of every slot name
            ' from PersonalUploadSlot, so the listing covers this teacher's daily uploads.
            Dim mySlotPrefix = myYear & "-" & AppSettings.gHaknyun & "-" & AppSettings.gBan & "-" & AppSettings.gTeacher
            Dim myTok = AppSettings.외부아이디()
            Dim ticker As New System.Threading.Thread(
                Sub()
                    Dim lastStamp As String = "최종 업로드: 없음"
                    Dim okLast As Boolean = False
                    Try
                        ' The worker does a blocking server query off the UI thread. Any exception
                        ' leaves the "없음" text, including a bad size cast inside the loop, because
                        ' lastStamp is only set after the loop finishes.
                        Dim dt = EduApiClient.ListDbSlots(myCity, mySchool, myYear, mySlotPrefix)
                        If dt IsNot Nothing Then
                            Dim fresh As DateTime = DateTime.MinValue
                            Dim freshSize As Long = 0
                            For Each r As DataRow In dt.Rows
                                Dim t As DateTime
                                ' Keeps the row with the latest parseable "time" and that row's
                                ' size; rows whose time does not parse are skipped.
                                If DateTime.TryParse(r("time").ToString(), t) AndAlso t > fresh Then _
                                    fresh = t : freshSize = CLng(r("size"))
                            Next
                            If fresh > DateTime.MinValue Then
                                ' The size is divided by 1048576 for display, for example 5242880
                                ' shows as 5.0MB. The uploader shown is the local 외부아이디, not a
                                ' value from the server row.
                                lastStamp = String.Format("최종 업로드: {0:yyyy-MM-dd HH:mm} · {1:0.0}MB   올린이 {2}", fresh, freshSize / 1048576, myTok)
                                okLast = True
                            End If
                        End If
                    Catch
                    End Try
                    Try
                        ' The label is updated on the UI thread. The IsDisposed check and the
                        ' outer Try cover the form closing before the query finishes, when
                        ' BeginInvoke can no longer post.
                        Me.BeginInvoke(Sub()
                                           If lblPersonalLast IsNot Nothing AndAlso Not lblPersonalLast.IsDisposed Then
                                               lblPersonalLast.Text = lastStamp
                                               lblPersonalLast.ForeColor = If(okLast, Color.FromArgb(&H2D, &H5A, &H8C), Color.FromArgb(&H96, &H96, &H96))
                                           End If
                                       End Sub)
                    Catch
                    End Try
                End Sub)
            ' A background thread does not keep the process alive if the app exits while the query
            ' is still running.
            ticker.IsBackground = True
            ticker.Start()
        Catch
        End Try
    End Sub

    Private Function PersonalUploadSlot() As String
        ' The slot name ends with today's yyyyMMdd, so all uploads made on the same day use the
        ' same slot name.
        Return AppSettings.gYear & "-" & AppSettings.gHaknyun & "-" & AppSettings.gBan & "-" & AppSettings.gTeacher & "-업로드-" & DateTime.Now.ToString("yyyyMMdd")
    End Function

    Private Sub OnPersonalUpload()
        ' The gates run in order: server features allowed, a class identity, then a DB file that
        ' exists. Each failure shows a message and returns before any dialog opens.
        If Not AppSettings.서버자료허용() Then Return
        If ShareGuard.MyClassId() = "" Then
            EduMsg.Show("로그인 신분이 없어 올릴 수 없습니다." & Environment.NewLine &
                         "먼저 시작화면에서 학반 로그인(등록)을 완료하세요.", "개인자료 올리기",
                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim uploadPath As String = ""
        Try
            uploadPath = EasyEduDb.DbPath
        Catch
        End Try
        If String.IsNullOrEmpty(uploadPath) Then
            ' When the DB path property is empty or throws, a conventional path under the base
            ' folder is built from the school year.
            uploadPath = System.IO.Path.Combine(AppSettings.GetBasePath(), "0내자료", "EasyEdu" & AppSettings.gYear & "_My.db")
        End If
        If Not System.IO.File.Exists(uploadPath) Then
            EduMsg.Show("내 개인 DB 파일을 찾을 수 없습니다." & Environment.NewLine & uploadPath, "개인자료 올리기",
                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim pCity As String = AppSettings.gCity, pSchool As String = AppSettings.gSchool
        Dim pSlot As String = PersonalUploadSlot()
        ' The size is measured once, before the upload. It is used in the dialog caption and later
        ' in the success label.
        Dim _piMB As Double = New System.IO.FileInfo(uploadPath).Length / 1048576.0

        Dim dlg As New System.Windows.Forms.Form()
        dlg.Text = "개인자료 올리기"
        dlg.FormBorderStyle = FormBorderStyle.FixedDialog
        dlg.StartPosition = FormStartPosition.CenterParent
        dlg.ClientSize = New System.Drawing.Size(430, 96)
        dlg.MaximizeBox = False
        dlg.MinimizeBox = False
        ' Without a control box the user cannot close the dialog; only the worker's queued Close
        ' ends ShowDialog.
        dlg.ControlBox = False
        dlg.ShowInTaskbar = False
        dlg.Font = New System.Drawing.Font("맑은 고딕", 10.0F)

        Dim lbl As New System.Windows.Forms.Label()
        lbl.AutoSize = False
        lbl.Location = New System.Drawing.Point(18, 16)
        lbl.Size = New System.Drawing.Size(394, 24)
        lbl.Text = String.Format("내 개인자료(DB) 올리는 중...  ({0:0.0}MB)", _piMB)
        lbl.ForeColor = System.Drawing.Color.FromArgb(&H2D, &H37, &H48)

        Dim prog As New System.Windows.Forms.ProgressBar()
        prog.Location = New System.Drawing.Point(18, 48)
        prog.Size = New System.Drawing.Size(394, 22)
        prog.Minimum = 0
        prog.Maximum = 100
        prog.Value = 0
        prog.Style = System.Windows.Forms.ProgressBarStyle.Continuous

        dlg.Controls.AddRange(New System.Windows.Forms.Control() {lbl, prog})

        If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "올리는 중..."

        Dim uploadOk As Boolean = False
        ' The worker starts on Shown, after the dialog's handle exists, so its BeginInvoke calls
        ' have a window to post to.
        AddHandler dlg.Shown, Sub()
                                  Task.Run(Sub()
                                               Dim onProgress As Action(Of Long, Long) =
                                                   Sub(sent As Long, total As Long)
                                                       Try
                                                           dlg.BeginInvoke(Sub()
                                                                               ' Integer percent, for example sent 3145728 of total
                                                                               ' 12582912 gives 314572800\12582912 = 25. A zero
                                                                               ' total shows 0, and the value is capped at 100.
                                                                               Dim pct As Integer = If(total > 0, CInt(sent * 100 \ total), 0)
                                                                               prog.Value = Math.Min(100, pct)
                                                                               lbl.Text = String.Format("내 개인자료(DB) 올리는 중...  {0}%  ({1:0.0}/{2:0.0}MB)", pct, sent / 1048576, total / 1048576)
                                                                           End Sub)
                                                       Catch
                                                       End Try
                                                   End Sub
                                               Dim r = EduApiClient.UploadDbFile(pCity, pSchool, pSlot, uploadPath, AppSettings.gYear, onProgress)
                                               ' The upload returns a nullable Boolean, and only an
                                               ' explicit True counts as success; Nothing or False
                                               ' both lead to the failure message.
                                               uploadOk = r.HasValue AndAlso r.Value
                                               Try
                                                   dlg.BeginInvoke(Sub() dlg.Close())
                                               Catch
                                               End Try
                                           End Sub)
                              End Sub
        ' ShowDialog blocks until the worker closes the dialog, so uploadOk is read only after the
        ' worker has set it.
        dlg.ShowDialog(Me)
        Try : dlg.Dispose() : Catch : End Try

        If uploadOk Then
            If lblPersonalLast IsNot Nothing Then
                ' On success the label shows the local clock time and the pre-measured size rather
                ' than asking the server again.
                lblPersonalLast.Text = String.Format("최종 업로드: {0:yyyy-MM-dd HH:mm} · {1:0.0}MB   올린이 {2}", DateTime.Now, _piMB, AppSettings.외부아이디())
                lblPersonalLast.ForeColor = Color.FromArgb(&H2D, &H5A, &H8C)
            End If
            EduMsg.Show("개인자료를 서버에 올렸습니다(" & pSlot & ").", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "최종 업로드: (실패)"
            EduMsg.Show("업로드에 실패했습니다. 잠시 후 다시 시도하세요.", "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub

    Private Sub BuildTogetherSection()
        grpTogether.Controls.Clear()
        grpTogether.Text = ""
        grpTogether.ForeColor = clrTogether
        ' 전담 users get two checkboxes and 담임 users get three. With TW 288 they start at x 18, 306
        ' and 594.
        Dim labels() As String = If(IsJeondamView,
            New String() {"공휴일", "학교행사"},
            New String() {"공휴일", "학교행사", "우리 학년행사"})
        Dim defs() As Boolean = If(IsJeondamView,
            New Boolean() {True, True},
            New Boolean() {True, True, False})
        Const TW As Integer = 288
        For i = 0 To labels.Length - 1
            Dim x As Integer = 18 + i * TW
            Dim tc As New CheckBox() With {
                .Text = labels(i), .Checked = defs(i),
                .Font = New Font("맑은 고딕", 10),
                .ForeColor = Color.FromArgb(&H2D, &H37, &H48),
                .Location = New Point(x, 14), .Size = New Size(TW - 8, 26)
            }
            grpTogether.Controls.Add(tc)
        Next
        ' The card is 96 high, so the button sits at (732, 44), below the checkbox row.
        Dim y As Integer = 96
        grpTogether.Size = New Size(SINGLE_W, y)
        grpTogether.Controls.Add(MakeUploadBtn("▲ 앱 저장", clrTogether, SINGLE_W, y, Sub() InfoTodo("우리학교 투게더 일정에 저장됩니다.")))
    End Sub

    ''' <summary>
    ''' Controls 4 pixels or smaller are skipped. The diameter is limited to the shorter side, so a
    ''' 17-pixel-high badge with r = 8 gets d = 16. The -1 offsets keep the right and bottom arcs
    ''' inside the client area.
    ''' </summary>
    Private Shared Sub RoundPanel(c As Control, r As Integer)
        Try
            If c.Width <= 4 OrElse c.Height <= 4 Then Return
            Dim d As Integer = Math.Min(r * 2, Math.Min(c.Width, c.Height))
            Using gp As New GraphicsPath()
            gp.AddArc(0, 0, d, d, 180, 90)
            gp.AddArc(c.Width - d - 1, 0, d, d, 270, 90)
            gp.AddArc(c.Width - d - 1, c.Height - d - 1, d, d, 0, 90)
            gp.AddArc(0, c.Height - d - 1, d, d, 90, 90)
            gp.CloseFigure()
            c.Region = New Region(gp)
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Only rect's width and height are used, and the path starts at the origin, which matches
    ''' callers passing ClientRectangle. The -2 offsets pull the stroke one pixel inside the
    ''' RoundPanel region so it is not clipped.
    ''' </summary>
    Private Shared Sub DrawRoundBorder(g As Graphics, rect As Rectangle, r As Integer, col As Color)
        Try
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim d As Integer = r * 2
            Using gp As New GraphicsPath()
            gp.AddArc(0, 0, d, d, 180, 90)
            gp.AddArc(rect.Width - d - 2, 0, d, d, 270, 90)
            gp.AddArc(rect.Width - d - 2, rect.Height - d - 2, d, d, 0, 90)
            gp.AddArc(0, rect.Height - d - 2, d, d, 90, 90)
            gp.CloseFigure()
            Using p As New Pen(col, 1)
                g.DrawPath(p, gp)
            End Using
            End Using
        Catch
        End Try
    End Sub

    Private Sub AddAutoRow(parent As GroupBox, idx As Integer, rowName As String, editText As String, onEdit As Action, Optional accentColor As Color = Nothing)
        ' An omitted Color parameter arrives as Color.Empty, whose ToArgb is 0, and that value
        ' selects the default blue; a fully transparent black argument would also give 0 and get
        ' the default.
        Dim accent = If(accentColor.ToArgb() = 0, Color.FromArgb(79, 176, 224), accentColor)
        ' For a 444-wide parent the row is 420 wide, the edit button sits at x 320, and the name
        ' label is 254 wide. Rows are stacked 33 pixels apart starting at y 36.
        Dim cardW = parent.Width - 24
        Dim y As Integer = 36 + idx * 33
        Dim row As New Panel() With {
            .Size = New Size(cardW, 30), .Location = New Point(12, y),
            .BackColor = Color.White
        }
        RoundPanel(row, 8)
        AddHandler row.Paint, Sub(s As Object, pe As PaintEventArgs)
                                  DrawRoundBorder(pe.Graphics, row.ClientRectangle, 8, Color.FromArgb(226, 232, 239))
                              End Sub
        Dim editX = cardW - 100
        Dim lblBadge As New Label() With {
            .Text = "자동공유", .Font = New Font("맑은 고딕", 7.5F),
            .ForeColor = Color.FromArgb(120, 128, 138),
            .BackColor = Color.FromArgb(230, 232, 235),
            .AutoSize = False, .Size = New Size(48, 17),
            .TextAlign = ContentAlignment.MiddleCenter,
            .Location = New Point(8, 7)
        }
        RoundPanel(lblBadge, 8)
        Dim lblName As New Label() With {
            .Text = rowName & "  ·  자동 공유됨", .Font = New Font("맑은 고딕", 9),
            .ForeColor = Color.FromArgb(&H2D, &H37, &H48), .AutoSize = False, .Size = New Size(editX - 66, 20),
            .TextAlign = ContentAlignment.MiddleLeft, .Location = New Point(64, 5)
        }
        Dim btnEdit As New DevExpress.XtraEditors.SimpleButton() With {
            .Text = editText, .Size = New Size(88, 22),
            .Location = New Point(editX, 4)
        }
        btnEdit.Appearance.Font = New Font("맑은 고딕", 8.5F, FontStyle.Bold)
        btnEdit.Appearance.BackColor = accent
        btnEdit.Appearance.ForeColor = Color.White
        btnEdit.Appearance.Options.UseBackColor = True
        btnEdit.Appearance.Options.UseForeColor = True
        AddHandler btnEdit.Click, Sub() onEdit()
        row.Controls.AddRange(New Control() {lblBadge, lblName, btnEdit})
        parent.Controls.Add(row)
    End Sub

    ' 편집 폼 Show + 실패 시 원인을 보여줌
    Private Sub OpenChildForm(f As Form)
        Try
            f.Show()
        Catch ex As Exception
            EduMsg.Show("편집 폼을 여는 중 오류: " & ex.Message, "안내", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub DetectIdentity()
        Try
            ' A Nothing result is turned into "" and then trimmed before the empty check.
            myId = AppSettings.MyId()           ' 본인확정 컬럼 우선 — 전담이면 전담ID
            If myId Is Nothing Then myId = ""
            myId = myId.Trim()
            If myId <> "" Then
                Try
                    Dim dr = EasyEduDb.Get학반ById(myId)
                    ' The "구분" column of the matched row overrides the default; if the lookup
                    ' throws, the default stays.
                    If dr IsNot Nothing Then myGubun = dr("구분").ToString()
                Catch
                End Try
                ' The "비-" prefix changes the role only while it is still "담임", so a looked-up
                ' role such as 전담 is kept even for such an id.
                If myGubun = "담임" AndAlso myId.StartsWith("비-") Then myGubun = "비교과"   ' 외부아이디(로컬 "비-" 접두)면 비교과
            End If
        Catch
        End Try
    End Sub

    ' 학교 섹션: 메타 라벨 갱신 + 학년도 표시
    Private Sub RefreshSchoolSection()
        RefreshSchoolMetas()   ' 각 자료 갈래 라벨 "최종 업로드: 날짜/시간 + 올린이"
        lblLastSave.Text = AppSettings.gYear & " 학년도"
    End Sub

    '  학교 자료 올리기 — 지명 선생님(교무·연구) 전용
    Private Sub btnUploadSchool_Click(sender As Object, e As EventArgs) Handles btnUploadSchool.Click
        ' The order of the gates matters: cheap local checks come first, then network-dependent
        ' checks and dialogs, and the role and password prompts come last, just before data
        ' leaves.
        If Not AppSettings.서버자료허용() Then Return   ' 초보자 모드: 서버기능 막기
        ' 진단: EASYEDU_UPLOADLOG=1 환경변수일 때만 클릭 로그
        Try
            ' The click log is written only when the environment variable is exactly "1"; a write
            ' failure is ignored.
            If Environment.GetEnvironmentVariable("EASYEDU_UPLOADLOG") = "1" Then
                System.IO.File.AppendAllText(System.IO.Path.Combine(Application.StartupPath, "upload_click.log"),
                    DateTime.Now.ToString("HH:mm:ss") & " btnUploadSchool_Click 진입 · 신분=" & ShareGuard.MyClassId() & Environment.NewLine)
            End If
        Catch
        End Try

        ' 체크 박스 확인 (학사/공휴 = 둘 다)
        Dim selected = New List(Of String)()
        ' Example: 학사/공휴 and 시수 checked gives ["haksa", "gonghyu", "sisu"], so the progress bar
        ' maximum is 3.
        If chkHaksa.Checked Then selected.Add("haksa")
        If chkGong.Checked Then selected.Add("gonghyu")
        If chkSisu.Checked Then selected.Add("sisu")
        If chkSchoolHangsa.Checked Then selected.Add("schoolhangsa")
        If selected.Count = 0 Then
            EduMsg.Show("업로드할 항목을 하나 이상 선택하세요.", "학교 전체 공유", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        ' ── 다른 학년반 자료 덮어쓰기 경고 ──
        ' 같은 항목에 이미 다른 학년반이 올린 게 있으면, 이번에 올리면 덮어써진다는
        ' 사실을 사전에 알린다. (자기 자료인 경우는 조용히 무시.)
        Dim supersedes = New List(Of String)()
        Dim myTokForWarn = AppSettings.외부아이디()
        ' A share counts as another class's only if it has a non-empty sharer that differs from
        ' this user's 외부아이디; the user's own earlier uploads pass silently, and lookup errors are
        ' skipped.
        For Each _k In selected
            Try
                Dim _info = SchoolShareState.GetShareInfo(_k)
                If _info.HasShare AndAlso _info.Sharer <> "" AndAlso _info.Sharer <> myTokForWarn Then
                    supersedes.Add("· " & SchoolShareState.DisplayName(_k) & " — " & _info.Sharer & "가 " & ShortWhen(_info.Stamp) & "에 올림")
                End If
            Catch
            End Try
        Next
        If supersedes.Count > 0 Then
            If EduMsg.Show("다른 학년반이 올린 자료를 덮어쓰게 됩니다:" & Environment.NewLine &
                           String.Join(Environment.NewLine, supersedes) & Environment.NewLine & Environment.NewLine &
                           "덮어쓸까요?", "덮어쓰기 확인", MessageBoxButtons.YesNo, MessageBoxIcon.Warning) <> DialogResult.Yes Then Return
        End If

        ' ── 신분 확인 + 온라인 확인 ──
        Dim _classId As String = ShareGuard.MyClassId()
        If _classId = "" Then
            EduMsg.Show("로그인 신분을 확인할 수 없어 업로드할 수 없습니다." & Environment.NewLine &
                         "먼저 학반 등록/로그인을 완료하세요.", "학교 전체 공유", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        ' A negative result is treated as offline. Zero or a positive result lets the upload
        ' continue past this check.
        If ShareGuard.WebPassExists(_classId) < 0 Then
            EduMsg.Show("인터넷이 연결돼야 업로드할 수 있습니다." & Environment.NewLine &
                         "네트워크 연결을 확인한 뒤 다시 시도하세요.", "학교 전체 공유", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' Read once here, so changing the radio button while the dialogs are open does not affect
        ' this upload.
        Dim myForce As Boolean = rdoForce.Checked

        ' 2차 확인: 즉시 적용 = RealtimeConfirmForm / 알림만 = 예·아니오
        Dim _nCats As String = String.Join(" · ", selected.Select(Function(k) SchoolShareState.DisplayName(k)))
        Dim myAuditDetail As String = "" ' 서버측 기록용
        If myForce Then
            Dim _realMsg = "전교 화면에 바로 반영되고, 남이 고친 내용은 덮어써집니다."
            ' Instant apply asks through RealtimeConfirmForm, while notification-only uses a plain
            ' Yes/No; either refusal returns before the role and password gates.
            If Not RealtimeConfirmForm.Ask("학교 전체 즉시 적용", "[" & _nCats & "] 을(를) 학교 전체에 즉시 적용할까요?", _realMsg, "즉시 적용", Me) Then Return
        Else
            If EduMsg.Show("[" & _nCats & "] 을(를) 학교 전체에 공유합니다." & Environment.NewLine &
                                     "반영 방식: 받기 알림만 (각자 홈에서 받기)" & Environment.NewLine &
                                     Environment.NewLine & "계속할까요?", "학교 전체 공유",
                                     MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return
        End If

        ' (2) 관리자 승인 게이트: 교무·연구만
        If Not ShareGuard.교무연구만("학교 전체 자료 올리기") Then Return

        ' (2.5) 비밀번호 확인
        If Not ShareGuard.VerifyMyPassword("학교 전체 자료 업로드") Then Return

        If myForce Then
            ' The public IP is fetched only for instant apply and used as the audit detail; a
            ' failure leaves it empty and the upload continues.
            Try : myAuditDetail = ServerApiClient.GetMyPublicIp() : Catch : End Try
        End If

        ' Year and school code are copied to locals before the worker starts, so every item in
        ' this run uses the same values.
        Dim shareYear = AppSettings.gYear, sCode = AppSettings.gSchoolCode

        ' The worker fills these lists and the UI thread reads them only after ShowDialog returns,
        ' so the two threads never use them at the same time.
        Dim src = New List(Of String)()
        Dim failed = New List(Of String)()

        Dim dlg As New System.Windows.Forms.Form()
        dlg.Text = "학교자료 업로드"
        dlg.FormBorderStyle = FormBorderStyle.FixedDialog
        dlg.StartPosition = FormStartPosition.CenterParent
        dlg.ClientSize = New System.Drawing.Size(430, 96)
        dlg.MaximizeBox = False
        dlg.MinimizeBox = False
        dlg.ControlBox = False
        dlg.ShowInTaskbar = False
        dlg.Font = New System.Drawing.Font("맑은 고딕", 10.0F)

        Dim lbl As New System.Windows.Forms.Label()
        lbl.AutoSize = False
        lbl.Location = New System.Drawing.Point(18, 16)
        lbl.Size = New System.Drawing.Size(394, 24)
        lbl.Text = "업로드 준비 중..."
        lbl.ForeColor = System.Drawing.Color.FromArgb(&H2D, &H37, &H48)

        Dim prog As New System.Windows.Forms.ProgressBar()
        prog.Location = New System.Drawing.Point(18, 48)
        prog.Size = New System.Drawing.Size(394, 22)
        prog.Minimum = 0
        prog.Maximum = selected.Count
        prog.Value = 0
        prog.Style = System.Windows.Forms.ProgressBarStyle.Continuous

        dlg.Controls.AddRange(New System.Windows.Forms.Control() {lbl, prog})

        AddHandler dlg.Shown, Sub()
                                  Task.Run(Sub()
                                               Dim i As Integer = 0
                                               For Each _key In selected
                                                   Dim _disp = SchoolShareState.DisplayName(_key)
                                                   Dim _n As Integer = i + 1
                                                   ' _n is a per-iteration copy because the queued
                                                   ' lambda runs later, after i may have changed.
                                                   Try : dlg.BeginInvoke(Sub() lbl.Text = _disp & " 올리는 중...  (" & _n & "/" & selected.Count & ")") : Catch : End Try
                                                   Dim _r As String = ""
                                                   Try
                                                       If _key = "haksa" Then
                                                           ' 학사 rows are turned into dictionaries of 항목명, 날짜
                                                           ' and 요일, and SafeCol gives "" for any missing
                                                           ' column or DBNull.
                                                           Dim _dt = EasyEduDb.Get학사일정(0)
                                                           Dim _it As New List(Of Dictionary(Of String, String))()
                                                           For Each _rw As DataRow In _dt.Rows
                                                               _it.Add(New Dictionary(Of String, String) From {
                                                                  {"항목명", SafeCol(_rw, "항목명")},
                                                                  {"날짜", SafeCol(_rw, "날짜")},
                                                                  {"요일", SafeCol(_rw, "요일")}
                                                              })
                                                           Next
                                                           _r = EasyEduWebApi.Save학사일정ToWeb(0, shareYear, sCode, _it, "", myForce)
                                                       ElseIf _key = "gonghyu" Then
                                                           ' Holidays go through the same steps with their own
                                                           ' four columns, and both calls pass myForce to
                                                           ' select instant apply.
                                                           Dim _dt = EasyEduDb.Get공휴일(0)
                                                           Dim _it As New List(Of Dictionary(Of String, String))()
                                                           For Each _rw As DataRow In _dt.Rows
                                                               _it.Add(New Dictionary(Of String, String) From {
                                                                  {"날짜", SafeCol(_rw, "날짜")},
                                                                  {"요일", SafeCol(_rw, "요일")},
                                                                  {"휴일명", SafeCol(_rw, "휴일명")},
                                                                  {"비고", SafeCol(_rw, "비고")}
                                                              })
                                                           Next
                                                           _r = EasyEduWebApi.Save공휴일ToWeb(0, shareYear, sCode, _it, myForce)
                                                       ElseIf _key = "sisu" Then
                                                           _r = EasyEduWebApi.Save시수공유ToWeb(myForce)
                                                       ElseIf _key = "schoolhangsa" Then
                                                           _r = EasyEduWebApi.Save학교행사ToWeb(myForce)
                                                       End If
                                                   Catch ex As Exception
                                                       ' An exception becomes an "오류:" detail, so the item
                                                       ' is listed as failed and the loop goes on to the
                                                       ' next key.
                                                       _r = "오류: " & ex.Message
                                                   End Try
                                                   ' Only the exact string "OK" counts as success;
                                                   ' anything else, including the empty default for an
                                                   ' unmatched key, goes to failed with its text in
                                                   ' brackets.
                                                   If _r = "OK" Then
                                                       src.Add(_disp)
                                                       Try
                                                           ' After a successful upload the current share stamp
                                                           ' is recorded as received on this machine, reading
                                                           ' the stamp after the upload.
                                                           SchoolShareState.SetReceivedStamp(_key, SchoolShareState.GetShareInfo(_key).Stamp)
                                                       Catch
                                                       End Try
                                                       If myForce Then
                                                           ' An audit entry is written only for items that
                                                           ' succeeded in instant-apply mode.
                                                           Try : EasyEduWebApi.WriteShareAudit(_key, "school", 0, myAuditDetail) : Catch : End Try
                                                       End If
                                                   Else
                                                       failed.Add(_disp & "(" & _r & ")")
                                                   End If
                                                   i += 1
                                                   ' _done is captured as a copy for the queued
                                                   ' progress update, and the value is capped at the
                                                   ' bar's maximum.
                                                   Dim _done As Integer = i
                                                   Try : dlg.BeginInvoke(Sub() prog.Value = Math.Min(prog.Maximum, _done)) : Catch : End Try
                                               Next
                                               Try : dlg.BeginInvoke(Sub() dlg.Close()) : Catch : End Try
                                           End Sub)
                              End Sub
        dlg.ShowDialog(Me)
        Try : dlg.Dispose() : Catch : End Try

        ' Because every selected key ends up in either src or failed, at least one part of the
        ' summary is always present.
        Dim msg As String = ""
        If src.Count > 0 Then
            msg = "공유했습니다."
        End If
        If failed.Count > 0 Then
            If msg <> "" Then msg &= Environment.NewLine & Environment.NewLine
            msg &= "실패: " & String.Join(", ", failed)
        End If
        EduMsg.Show(msg, "학교 전체 공유", MessageBoxButtons.OK, If(failed.Count > 0, MessageBoxIcon.Warning, MessageBoxIcon.Information))
        RefreshSchoolSection()   '  최종 업로드 문구 갱신
        ' The school label is rebuilt after the refresh so it reflects the stamps just uploaded.
        lblSchoolLast.Text = 갈래최종글(New String() {"haksa", "sisu", "schoolhangsa"})
    End Sub

    '  학년자료 업로드 — 선택 항목을 "지금 로그인한 반"의 동학년 판에
    Private Sub btnUploadGrade_Click()
        ' This upload runs on the UI thread with a wait cursor and no progress dialog, so the form
        ' does not respond until every selected item has finished.
        If Not AppSettings.서버자료허용() Then Return   ' 초보자 모드: 서버기능 막기
        ' 빗장: 로그인 신분 확인
        If ShareGuard.MyClassId() = "" Then
            EduMsg.Show("로그인 신분이 없어 올릴 수 없습니다." & Environment.NewLine &
                         "먼저 시작화면에서 학반 로그인(등록)을 완료하세요.", "학년자료 공유",
                         MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        Dim sels = gradeChecks.Where(Function(t) t.Item2.Checked).Select(Function(t) t.Item1).ToList()
        If sels.Count = 0 Then
            EduMsg.Show("업로드할 항목을 하나 이상 선택하세요.", "학년자료 공유", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If
        Dim myGrade As Integer = AppSettings.gHaknyun
        Dim myBan As Integer = AppSettings.gBan
        Dim myYear As String = AppSettings.gYear
        ' A school name of exactly "초등학교" is treated the same as a missing school.
        If String.IsNullOrEmpty(AppSettings.gCity) OrElse String.IsNullOrEmpty(AppSettings.gSchool) OrElse AppSettings.gSchool = "초등학교" Then
            EduMsg.Show("학교 정보가 없어 업로드할 수 없습니다." & Environment.NewLine &
                         "먼저 학반 등록/로그인을 완료하세요.", "학년자료 공유", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If

        ' 라벨 매핑 ("hangsa" 같은 API 코드를 "학년행사" 같은 한국말로)
        Dim mapName = Function(k As String) As String
                          Select Case k
                              Case "hangsa" : Return "학년행사"
                              Case "sisu" : Return "시수배당"
                              Case "jindo1" : Return "1학기 진도내용"
                              Case "jindo2" : Return "2학기 진도내용"
                              Case "basic" : Return "기본시간표"
                              Case "year" : Return "연간시간표"
                              Case Else : Return k
                          End Select
                      End Function

        Dim selNames = String.Join(" · ", sels.Select(mapName))
        Dim hasJindo = sels.Contains("jindo1") OrElse sels.Contains("jindo2")
        Dim hasSeed = sels.Contains("basic") OrElse sels.Contains("year")
        Dim msg As String = "[" & selNames & "] 을(를) " & myGrade & "학년 동학년에 공유합니다." & Environment.NewLine &
                     "· 같은 학년 선생님이 홈에서 '받기'로 가져갑니다."
        ' Extra notice lines are added only for the kinds selected, for example selecting year
        ' adds both the seed-timetable line and the fixed-layout line.
        If sels.Contains("sisu") Then msg &= Environment.NewLine & "· 시수배당은 학년 공유본으로 올라갑니다(학교자료의 공식본과 별개 저장)."
        If hasSeed Then msg &= Environment.NewLine & "· 기본·연간시간표는 우리 반(" & AppSettings.학년반표시() & ") 기준으로 올라갑니다."
        If sels.Contains("year") Then msg &= Environment.NewLine & "· 연간시간표는 고정 배치도 함께 올라갑니다(받는 쪽에서 포함 여부 선택)."
        If hasJindo Then msg &= Environment.NewLine & "· 진도내용은 전 과목을 올리므로 잠시 걸릴 수 있습니다."
        msg &= Environment.NewLine & Environment.NewLine & "계속할까요?"
        If EduMsg.Show(msg, "학년자료 공유", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        Me.Cursor = Cursors.WaitCursor
        Dim ok = New List(Of String)(), bad = New List(Of String)()
        Try
            For Each key In sels
                Dim r As Boolean = False, detail As String = ""
                Try
                    If key = "hangsa" Then
                        Dim dt = EasyEduDb.Get학년행사(myGrade)
                        ' Only the 학년행사 table for this grade is sent, with the Boolean argument
                        ' fixed to False.
                        detail = EasyEduWebApi.Save학년행사ToWeb(myGrade, dt, False)
                        r = (detail = "OK")
                    ElseIf key = "sisu" Then
                        detail = EasyEduWebApi.Save시수학년공유ToWeb()
                        r = (detail = "OK")
                    ElseIf key = "jindo1" OrElse key = "jindo2" Then
                        Dim term = If(key = "jindo1", "1학기", "2학기")
                        ' 해당 학기 전 과목 진도내용을 일괄 전송
                        Dim jRes = CurriculumSeedBuilder.ShareJindoUpload(myGrade, New String() {term}, myYear, Nothing)
                        r = (jRes.Item1 > 0)
                        If jRes.Item1 = 0 AndAlso jRes.Item3 = 0 Then
                            detail = "공유할 진도내용 없음"
                        Else
                            detail = jRes.Item1 & "과목·" & jRes.Item2 & "행" & If(jRes.Item3 > 0, " (실패 " & jRes.Item3 & ")", "")
                        End If
                    ElseIf key = "basic" Then
                        ' 기본시간표 3열: 요일·교시·과목명
                        Dim anyOk As Boolean = False
                        Dim anyBad = New List(Of String)()
                        ' Both terms are tried. One term saved is enough to count as success. For
                        ' example, 1학기 saved and 2학기 empty succeeds, while two empty terms fail
                        ' with "데이터 없음".
                        For Each term In New String() {"1학기", "2학기"}
                            Dim dt = EasyEduDb.Get기본시간표(myGrade, myBan, term, myYear)
                            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Continue For
                            Dim cells = New List(Of Tuple(Of String, Integer, String))()
                            For Each rw As DataRow In dt.Rows
                                Dim p As Integer = 0
                                ' A 교시 value that does not parse stays 0 rather than dropping the
                                ' cell.
                                Integer.TryParse(SafeCol(rw, "교시"), p)
                                cells.Add(Tuple.Create(SafeCol(rw, "요일"), p, SafeCol(rw, "과목명")))
                            Next
                            Dim res = EasyEduWebApi.Save기본시간표ToWeb(myGrade, myBan, term, myYear, cells)
                            ' This API reports success as "저장 완료", not "OK", so it has its own
                            ' success check.
                            If res = "저장 완료" Then
                                anyOk = True
                            Else
                                anyBad.Add(term & ":" & res)
                            End If
                        Next
                        r = anyOk
                        detail = If(anyOk, "저장 완료", If(anyBad.Count > 0, String.Join(",", anyBad), "데이터 없음"))
                    ElseIf key = "year" Then
                        detail = EasyEduWebApi.Save연간시간표ToWeb(myGrade, myBan, myYear)
                        r = (detail = "OK")
                    End If
                Catch ex As Exception
                    r = False : detail = "오류: " & ex.Message
                End Try
                ' Successes are listed by display name; failures also carry their detail text in
                ' brackets.
                If r Then ok.Add(mapName(key)) Else bad.Add(mapName(key) & "(" & detail & ")")
            Next
        Finally
            ' Finally restores the cursor even if something outside the per-item Try throws.
            Me.Cursor = Cursors.Default
        End Try

        Dim summary As String = ""
        If ok.Count > 0 Then summary = "[" & String.Join(" · ", ok) & "] 학년 공유 완료." & Environment.NewLine &
             "같은 학년 선생님이 홈에서 '받기'로 반영합니다."
        If bad.Count > 0 Then
            If summary <> "" Then summary &= Environment.NewLine & Environment.NewLine
            summary &= "실패/스킵: " & String.Join(", ", bad)
        End If
        ' The metas are refreshed before the summary is shown, so the labels behind the message
        ' box already show the new upload times.
        Try : RefreshSchoolMetas() : Catch : End Try   ' 최종업로드 시각 갱신
        If lblGradeLast IsNot Nothing Then lblGradeLast.Text = 갈래최종글(New String() {"hangsa"})
        EduMsg.Show(summary, "학년자료 공유", MessageBoxButtons.OK,
                     If(bad.Count > 0, MessageBoxIcon.Warning, MessageBoxIcon.Information))
    End Sub

    ' 행에서 열 값을 안전히 문자열로 꺼내는 도우미
    Private Shared Function SafeCol(r As DataRow, col As String) As String
        ' Returns "" for a missing column, a DBNull value, or any exception while reading, so
        ' callers never receive Nothing.
        Try
            If r.Table.Columns.Contains(col) AndAlso Not IsDBNull(r(col)) Then Return r(col).ToString()
        Catch
        End Try
        Return ""
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    '  창 위치 복원 — 다른 폼과 동일 패턴(화면 밖이면 복원하지 않음)
    Private Sub LoadFormPosition()
        Try
            Dim x = Registry.GetValue(REG_KEY, "X", Nothing)
            Dim y = Registry.GetValue(REG_KEY, "Y", Nothing)
            ' Restores only when both X and Y were saved. Otherwise the designer StartPosition
            ' stays.
            If x IsNot Nothing AndAlso y IsNot Nothing Then
                Dim scr = System.Windows.Forms.Screen.PrimaryScreen.WorkingArea
                Dim px As Integer = CInt(x), py As Integer = CInt(y)
                ' The check uses the primary screen's working area, allowing 50 pixels of overhang
                ' on the right and bottom but none on the left and top. With a 0–1920 area and
                ' width 952, X = 1000 passes (1952 ≤ 1970) but X = 1050 fails (2002 > 1970).
                If px >= scr.Left AndAlso (px + Me.Width) <= (scr.Right + 50) AndAlso
                   py >= scr.Top AndAlso (py + Me.Height) <= (scr.Bottom + 50) Then
                    ' StartPosition must be Manual, or the saved Location would be overridden when
                    ' the form is shown.
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(px, py)
                End If
            End If
        Catch
        End Try
    End Sub

    Private Sub SchoolShareForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The top-left corner is saved on every close, including the early close for
            ' unregistered schools; a registry failure is ignored.
            Registry.SetValue(REG_KEY, "X", Me.Location.X, RegistryValueKind.DWord)
            Registry.SetValue(REG_KEY, "Y", Me.Location.Y, RegistryValueKind.DWord)
        Catch
        End Try
    End Sub

End Class
End Namespace
