' Builds a dialog with three cards for pulling server data into the local working copy:
' school-wide items, grade or subject items, and a restore of the user's personal database backup.
' The constructor lays everything out once through BuildBody, which runs the three section
' builders and then turns each GroupBox into a rounded panel whose button calls a receive handler.
' The school and grade handlers run on the UI thread while a progress window from
' ProgOpen/ProgStep/ProgClose disables this form, and they merge per-item result strings into one
' summary message. The personal restore downloads on a worker task, then backs up and replaces the
' SQLite file on the UI thread.
Imports System.Drawing
Imports System.Windows.Forms
Imports System.Drawing.Drawing2D
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' Two layouts are built from the same code: the IsJeondamView case and the AppSettings.Is담임 case.
''' They differ in which check boxes the school and grade cards offer and which share keys the
''' receive handlers send.
''' </summary>
Public Class DataShareDownloadForm
    Inherits EduXtraForm

    ''' <summary>
    ''' Registry path under HKEY_CURRENT_USER where LoadFormPosition reads and the FormClosing
    ''' handler writes the window's X and Y.
    ''' </summary>
    Private ReadOnly REG_KEY As String = "HKEY_CURRENT_USER\" & AppSettings.RegRoot & "\FormSettings\DataShareDownloadForm"

    ''' <summary>
    ''' Native DWM call used by the constructor to tint the title bar; its HRESULT return value is
    ''' ignored.
    ''' </summary>
    <DllImport("dwmapi.dll")>
    Private Shared Function DwmSetWindowAttribute(hwnd As IntPtr, attr As Integer, ByRef attrValue As Integer, attrSize As Integer) As Integer
    End Function

    ''' <summary>
    ''' Moves each channel toward 255 by fraction t. For (20,150,136) and t = 0.16, R = 20 +
    ''' 235*0.16 = 57.6 and CInt rounds it to 58. G and B become 167 and 155. Values of t outside
    ''' 0..1 could push a channel past 255, and Color.FromArgb would then throw.
    ''' </summary>
    Private Shared Function Lighten(c As Color, t As Double) As Color
        Return Color.FromArgb(CInt(c.R + (255 - c.R) * t),
                              CInt(c.G + (255 - c.G) * t),
                              CInt(c.B + (255 - c.B) * t))
    End Function

    ''' <summary>
    ''' Accent colours for the three cards and their buttons. The three accents share one base
    ''' colour, and the two lighter ones are derived from it with Lighten.
    ''' </summary>
    Private ReadOnly clrSchool As Color = Color.FromArgb(20, 150, 136)
    ''' <summary>
    ''' Lighten with 0.16 gives (58,167,155), the grade card accent.
    ''' </summary>
    Private ReadOnly clrTeal As Color = Lighten(Color.FromArgb(20, 150, 136), 0.16)
    ''' <summary>
    ''' Lighten with 0.32 gives 20+75.2, 150+33.6 and 136+38.08, which round to (95,184,174). This
    ''' is the personal card accent.
    ''' </summary>
    Private ReadOnly clrPersonal As Color = Lighten(Color.FromArgb(20, 150, 136), 0.32)
    Private ReadOnly clrTogether As Color = Color.FromArgb(20, 150, 136)
    Private ReadOnly clrRecv As Color = Color.FromArgb(20, 150, 136)
    ''' <summary>
    ''' Card width and receive-button size shared by every section builder and by MakeReceiveBtn.
    ''' All x offsets inside the cards (18, 864, 694) assume this width of 900.
    ''' </summary>
    Private Const SINGLE_W As Integer = 900
    Private Const BTN_W As Integer = 150
    Private Const BTN_H As Integer = 38

    Private chkHaksa As CheckBox
    Private chkSisu As CheckBox
    Private chkSchoolHangsa As CheckBox
    ''' <summary>
    ''' Pairs each grade check box with its share key, for example "hangsa" or "jindo1".
    ''' OnReceiveGrade reads the keys of the checked boxes in the order the boxes were added.
    ''' </summary>
    Private gradeRecvChecks As New List(Of Tuple(Of String, CheckBox))
    Private lblPersonalLast As Label
    ''' <summary>
    ''' Banner label created in BuildBody. UpdateBannerText sets its text and collapses its height
    ''' to 0 when it has nothing to say.
    ''' </summary>
    Private _bannerLbl As Label

    ''' <summary>
    ''' The order of steps matters. DetectIdentity and the header labels come first.
    ''' LoadFormPosition runs before BuildBody, so the saved position is checked against the
    ''' designer height. BuildBody may then shrink the height and move the window back onto the
    ''' screen.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ' Searches the embedded resources for a name ending in "EasyEdu.ico" and uses the first
        ' match as the window icon. Any failure leaves the default icon in place.
        Try
            Dim asm = System.Reflection.Assembly.GetExecutingAssembly()
            For Each resName In asm.GetManifestResourceNames()
                If resName.EndsWith("EasyEdu.ico") Then
                    Using st = asm.GetManifestResourceStream(resName)
                        Me.Icon = New Icon(st)
                    End Using
                    Exit For
                End If
            Next
        Catch
        End Try
        ' Sets two DWM window attributes. The caption colour is clrRecv packed with red in the low
        ' byte and blue in the third byte, and the caption text value has all three channels at
        ' 255. Systems that reject the call simply keep their default title bar.
        Try
            ' For (20,150,136) the packed value is 20 Or (150 << 8) Or (136 << 16) = 20 + 38400 +
            ' 8912896 = 8951316.
            Dim cap As Integer = CInt(clrRecv.R) Or (CInt(clrRecv.G) << 8) Or (CInt(clrRecv.B) << 16)
            DwmSetWindowAttribute(Me.Handle, 35, cap, 4)
            Dim txt = 16777215
            DwmSetWindowAttribute(Me.Handle, 36, txt, 4)
        Catch
        End Try
        ' Fills myId and myGubun before any section is built.
        DetectIdentity()
        lblSchool.Text = AppSettings.gSchool
        lblRole.Text = ""
        lblRole.Visible = False
        lblLastSave.Text = AppSettings.gYear & " 학년도"
        ' Restores the saved window location, but only when it fits the primary screen's working
        ' area.
        LoadFormPosition()
        ' Builds all cards and sizes the window. Everything in it is wrapped in a Try, so a
        ' failure leaves a partly built body without any message.
        BuildBody()
    End Sub

    ''' <summary>
    ''' Lays out banner, header strips and cards top to bottom. It runs the section builders first
    ''' so that each GroupBox already has its final height. The vertical gap between sections grows
    ''' with free screen space, and the window height is finally fitted to the lowest control.
    ''' </summary>
    Private Sub BuildBody()
        Try
            Me.Width = 952
            Dim x As Integer = 16

            ' Starts with zero height and empty text. UpdateBannerText later gives it 32 pixels of
            ' height only when no school share exists.
            Dim banner As New Label() With {
                .Text = "",
                .Font = New Font("맑은 고딕", 9.0!),
                .ForeColor = Color.FromArgb(30, 90, 120),
                .BackColor = Color.FromArgb(227, 242, 249),
                .BorderStyle = BorderStyle.FixedSingle,
                .AutoSize = False,
                .Size = New Size(SINGLE_W, 0),
                .Location = New Point(x, 4),
                .TextAlign = ContentAlignment.MiddleLeft,
                .Padding = New Padding(12, 0, 10, 0)
            }
            ' The banner is added to bodyPanel before the headers and cards, so all of them share
            ' one coordinate space for the maxBottom scan below.
            bodyPanel.Controls.Add(banner)
            _bannerLbl = banner
            banner.BringToFront()

            ' The sections must be built before the gap arithmetic, because naturalC reads
            ' grpSchool.Height, grpGrade.Height and grpPersonal.Height.
            BuildSchoolSection()
            BuildGradeSection()
            BuildPersonalSection()
            ' Decides whether the banner shows before its Text is tested just below. A later call
            ' from RefreshSchoolMetas changes only the banner's height and does not move the
            ' cards.
            UpdateBannerText()

            ' chrome is the height of everything outside bodyPanel, such as the title bar and
            ' footer. maxBodyC is how much body fits when the form is capped at min(working-area
            ' height, 1020).
            Dim chrome As Integer = Me.Height - bodyPanel.Height
            Dim wa As Rectangle = Screen.FromControl(Me).WorkingArea
            Dim maxForm As Integer = Math.Min(wa.Height, 1020)
            Dim maxBodyC As Integer = maxForm - chrome
            ' Each section needs 46 pixels (a 38-pixel header strip plus an 8-pixel offset), plus
            ' its card height, plus a base gap of 20. The banner adds its bottom plus 10 only when
            ' it has text.
            Dim naturalC As Integer = (If(banner.Text = "", banner.Top, banner.Bottom + 10)) +
                                       (46 + grpSchool.Height) + 20 +
                                       (46 + grpGrade.Height) + 20 +
                                       (46 + grpPersonal.Height) + 20
            ' One third of the spare height is added to the base gap, clamped to 0..16. With 30
            ' pixels spare the gap is 20 + 10 = 30. With 90 spare it caps at 36, and with no spare
            ' it stays at 20.
            Dim gapC As Integer = 20 + Math.Max(0, Math.Min(16, (maxBodyC - naturalC) \ 3))
            ' Layout starts just below the banner when it is visible, and otherwise at the
            ' banner's own top of 4.
            Dim y As Integer = If(banner.Text = "", banner.Top, banner.Bottom + 10)

            ' AddGradHeader returns the y just below its 38-pixel strip. Each card then sits 8
            ' pixels lower, and the next header follows after the card height plus gapC.
            y = AddGradHeader(x, y, SINGLE_W, "학교자료 받기", "전교 공통자료", clrSchool)
            grpSchool.Location = New Point(x, y + 8)
            y = y + 8 + grpSchool.Height + gapC

            y = AddGradHeader(x, y, SINGLE_W, If(AppSettings.Is담임, "학년자료 받기", "전담자료 받기"), GradeCardCaption(), clrTeal)
            grpGrade.Location = New Point(x, y + 8)
            y = y + 8 + grpGrade.Height + gapC

            y = AddGradHeader(x, y, SINGLE_W, "개인자료 복원", "내 계정 백업본 → 이 PC", clrPersonal)
            grpPersonal.Location = New Point(x, y + 8)

            ' grpTogether stays hidden and is not converted into a card, so it does not count in
            ' the maxBottom scan, because hidden controls are skipped there.
            grpTogether.Visible = False
            ' Conversion must come after the groups have been positioned, because
            ' MakeCardFromGroup copies each group's Bounds into the new panel.
            MakeCardFromGroup(grpSchool)
            MakeCardFromGroup(grpGrade)
            MakeCardFromGroup(grpPersonal)

            ' The final body height is taken from the lowest control in bodyPanel rather than from
            ' naturalC, so the real gapC and banner height are reflected.
            Dim maxBottom As Integer = 0
            For Each c As Control In bodyPanel.Controls
                maxBottom = Math.Max(maxBottom, c.Bottom)
            Next
            ' Never exceeds the working area. If the taller window would run past the bottom edge,
            ' it is moved up, but not above the working area's top.
            Me.Height = Math.Min(wa.Height, chrome + maxBottom + 12)
            ' Works together with LoadFormPosition. A position saved for a shorter window is
            ' pulled back on screen here.
            If Me.Top + Me.Height > wa.Bottom Then Me.Top = Math.Max(wa.Top, wa.Bottom - Me.Height)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' True whenever AppSettings.Is담임 is false. Every layout and key choice below branches on this
    ''' value.
    ''' </summary>
    Private ReadOnly Property IsJeondamView As Boolean
        Get
            Return Not AppSettings.Is담임()
        End Get
    End Property
    ''' <summary>
    ''' Cache for MyGrades. Once it holds a list, even an empty one after a failed roster lookup, no
    ''' later call asks JeondamRoster again while this form lives.
    ''' </summary>
    Private myGradesCache As List(Of Integer) = Nothing
    ''' <summary>
    ''' Returns the grades from JeondamRoster for the current teacher, semester and year. It passes
    ''' an empty teacher string when gTeacher is Nothing and the "1학기" default when gHakki is
    ''' Nothing. On an exception or a Nothing result it returns an empty list.
    ''' </summary>
    Private Function MyGrades() As List(Of Integer)
        If myGradesCache IsNot Nothing Then Return myGradesCache
        myGradesCache = New List(Of Integer)()
        Try
            Dim gs = JeondamRoster.GetGrades(If(AppSettings.gTeacher, ""), If(AppSettings.gHakki, "1학기"), AppSettings.gYear)
            If gs IsNot Nothing Then myGradesCache = gs
        Catch
        End Try
        Return myGradesCache
    End Function
    ''' <summary>
    ''' Subtitle for the grade header. In the Is담임 case it is just the grade. Otherwise subject
    ''' names and grades are joined with "·": names {A,B} and grades {3,4} give "A·B · 담당 3·4학년".
    ''' Empty lists fall back to the generic "담당 학년" part without the subject prefix.
    ''' </summary>
    Private Function GradeCardCaption() As String
        If Not IsJeondamView Then Return CStr(AppSettings.gHaknyun) & "학년 동학년 공통"
        Dim subj As String = ""
        Try
            Dim names = JeondamRoster.GetSubjectNames(If(AppSettings.gTeacher, ""), If(AppSettings.gHakki, "1학기"), AppSettings.gYear)
            If names IsNot Nothing AndAlso names.Count > 0 Then subj = String.Join("·", names)
        Catch
        End Try
        ' Shares the cached grade list with other callers of MyGrades.
        Dim gs = MyGrades()
        ' String.Join over List(Of Integer) formats each number, so grades {5,6} become "5·6".
        Dim gtxt As String = If(gs.Count = 0, "담당 학년", "담당 " & String.Join("·", gs) & "학년")
        Return If(subj = "", gtxt, subj & " · " & gtxt)
    End Function

    ''' <summary>
    ''' Rebuilds the school card. It adds one check box per school item, evenly spaced across 864
    ''' pixels, plus a separator, a notice, a line with the latest upload of those items, and the
    ''' receive button in the bottom-right corner.
    ''' </summary>
    Private Sub BuildSchoolSection()
        grpSchool.Controls.Clear()
        grpSchool.Text = ""
        grpSchool.ForeColor = clrSchool

        Dim sy As Integer = 14
        ' opts and keys are parallel arrays. The IsJeondamView case drops the "sisu" item, so it
        ' has two entries instead of three.
        Dim opts As String() = If(IsJeondamView, New String() {"학사/공휴", "학교행사"}, New String() {"학사/공휴", "시수배당", "학교행사"})
        Dim keys As String() = If(IsJeondamView, New String() {"haksa", "schoolhangsa"}, New String() {"haksa", "sisu", "schoolhangsa"})
        ' Cell width per check box: 864 \ 2 = 432 or 864 \ 3 = 288. Each box is 12 pixels narrower
        ' than its cell.
        Dim cellW As Integer = 864 \ opts.Length
        Dim chks(opts.Length - 1) As CheckBox
        For i As Integer = 0 To opts.Length - 1
            Dim cx As Integer = 18 + i * cellW
            Dim cb As New CheckBox() With {
                .Text = opts(i),
                .Checked = True,
                .Font = New Font("맑은 고딕", 10.0!),
                .ForeColor = Color.FromArgb(45, 55, 72),
                .Location = New Point(cx, sy),
                .Size = New Size(cellW - 12, 26)
            }
            grpSchool.Controls.Add(cb)
            chks(i) = cb
        Next
        ' Maps the created boxes to the named fields used by OnReceiveSchool. chkSisu is set to
        ' Nothing in the IsJeondamView case, and the handler checks for that.
        If IsJeondamView Then
            chkHaksa = chks(0) : chkSisu = Nothing : chkSchoolHangsa = chks(1)
        Else
            chkHaksa = chks(0) : chkSisu = chks(1) : chkSchoolHangsa = chks(2)
        End If

        ' The separator sits 24 pixels below the check-box row, at y = 14 + 26 + 24 = 64.
        Dim sep As New Label() With {.AutoSize = False, .Size = New Size(864, 1),
                                     .BackColor = Color.FromArgb(226, 232, 239),
                                     .Location = New Point(18, sy + 26 + 24)}
        grpSchool.Controls.Add(sep)

        Dim notice As New Label() With {
            .Text = If(IsJeondamView,
                       "* 학사일정·공휴일·학교행사는 전교 공통자료입니다. 지금 자료는 공유본으로 덮어써집니다.",
                       "* 시수배당 받기는 전학년+1~6학년 시수조정을 공유본으로 모두 덮어씁니다."),
            .Font = New Font("맑은 고딕", 9.0!),
            .ForeColor = Color.FromArgb(120, 128, 138),
            .AutoSize = True,
            .Location = New Point(18, sy + 26 + 36)
        }
        grpSchool.Controls.Add(notice)

        ' Shows the newest upload stamp among all keys of this card. The text is computed once
        ' here.
        Dim schoolMetaLbl As New Label() With {
            .Text = 갈래최종글(keys),
            .Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold),
            .ForeColor = Color.FromArgb(45, 90, 140),
            .AutoSize = False,
            .Size = New Size(694, 20),
            .TextAlign = ContentAlignment.MiddleLeft,
            .Location = New Point(18, sy + 26 + 58)
        }
        grpSchool.Controls.Add(schoolMetaLbl)

        ' 14 + 26 + 36 + 22 + 38 = 136 pixels. The button therefore sits at y = 136 - 38 - 14 = 84
        ' and x = 900 - 18 - 150 = 732, to the right of the 694-pixel meta label that ends at x
        ' 712.
        Dim secH As Integer = sy + 26 + 36 + 22 + BTN_H
        grpSchool.Size = New Size(SINGLE_W, secH)

        ' The same button factory is used for all three cards. It wires the click to the given
        ' handler.
        grpSchool.Controls.Add(MakeReceiveBtn("▼ 받기", clrSchool, SINGLE_W, secH, AddressOf OnReceiveSchool))
    End Sub

    ''' <summary>
    ''' Receives the checked school items one after another. ReceiveToLocal returns a count: above
    ''' zero means success, zero means no share, and below zero means an error. Exceptions become
    ''' failures that carry the exception message. After the loop it refreshes the meta labels and
    ''' shows one summary.
    ''' </summary>
    Private Sub OnReceiveSchool()
        If Not AppSettings.서버자료허용() Then Return

        Dim keys As New List(Of String)
        ' The 학사/공휴 box maps to two keys, "haksa" and "gonghyu". Checking only that box therefore
        ' gives a progress maximum of 2.
        If chkHaksa IsNot Nothing AndAlso chkHaksa.Checked Then
            keys.Add("haksa")
            keys.Add("gonghyu")
        End If
        If chkSisu IsNot Nothing AndAlso chkSisu.Checked Then keys.Add("sisu")
        If chkSchoolHangsa IsNot Nothing AndAlso chkSchoolHangsa.Checked Then keys.Add("schoolhangsa")
        ' An empty selection stops here with a notice, before any confirmation or server call.
        If keys.Count = 0 Then
            EduMsg.Show("받을 항목을 하나 이상 선택하세요.", "자료 받기",
                               MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
        End If

        ' Anything other than Yes, including closing the box, cancels before the progress window
        ' opens.
        If EduMsg.Show("선택한 학교자료를 서버 공유본으로 받아 내 작업본에 반영합니다." & Environment.NewLine &
                           "기존 내용은 공유본으로 대체됩니다. 계속할까요?",
                           "학교자료 받기",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        ' The Finally below restores the cursor and closes the progress window even when a receive
        ' throws something not caught inside the loop.
        Me.Cursor = Cursors.WaitCursor
        Dim okList As New List(Of String)
        Dim failList As New List(Of String)
        ' Opens the shared progress window with one step per key. The window disables this form
        ' until ProgClose runs.
        ProgOpen("학교자료 받기", keys.Count)
        Try
            Dim pi As Integer = 0
            ' Each key is attempted even when an earlier one failed. Results go to okList or
            ' failList instead of stopping the loop.
            For Each k In keys
                Dim lbl = SchoolShareState.DisplayName(k)
                ' The bar shows pi finished steps while the label names item pi+1. For three keys
                ' the labels read (1/3), (2/3) and (3/3).
                ProgStep(If(k = "sisu", "시수배당 적용 중…", lbl & " 받는 중...") & "  (" & (pi + 1) & "/" & keys.Count & ")", pi)
                Try
                    ' The returned count decides which list the item joins. For "sisu" the success
                    ' text names the scope instead of a count.
                    Dim n As Integer = SchoolShareState.ReceiveToLocal(k)
                    ' Zero becomes "(공유본 없음)" and negative becomes "(오류)". Both go to failList,
                    ' which turns the summary icon into a warning.
                    If n > 0 Then
                        okList.Add(If(k = "sisu", lbl & "(전학년+1~6학년)", lbl & "(" & n & "건)"))
                    ElseIf n = 0 Then
                        failList.Add(lbl & "(공유본 없음)")
                    Else
                        failList.Add(lbl & "(오류)")
                    End If
                Catch ex As Exception
                    failList.Add(lbl & "(" & ex.Message & ")")
                End Try
                pi += 1
                ProgStep(lbl & " 완료  (" & pi & "/" & keys.Count & ")", pi)
            Next
        Finally
            ProgClose()
            Me.Cursor = Cursors.Default
        End Try

        ' The summary holds up to two lines, successes joined by " · " and failures by ", ". Trim
        ' removes the trailing newline from AppendLine.
        Dim sb As New System.Text.StringBuilder()
        If okList.Count > 0 Then sb.AppendLine("받기 완료: " & String.Join(" · ", okList))
        If failList.Count > 0 Then sb.AppendLine("실패/스킵: " & String.Join(", ", failList))
        ' Refreshes the banner and any registered meta labels after the receive, before the
        ' summary box appears.
        RefreshSchoolMetas()
        EduMsg.Show(sb.ToString().Trim(), "학교자료 받기",
                           MessageBoxButtons.OK, If(failList.Count > 0, MessageBoxIcon.Warning, MessageBoxIcon.Information))
        ' Runs 학교행사학년적용.받은뒤적용 only when the school-event item was both requested and succeeded.
        ' Success is recognised by an okList entry starting with that item's display name. An
        ' empty result string shows nothing.
        If keys.Contains("schoolhangsa") AndAlso okList.Any(Function(x) x.StartsWith(SchoolShareState.DisplayName("schoolhangsa"))) Then
            Dim aw As String = 학교행사학년적용.받은뒤적용()
            If aw <> "" Then EduMsg.Show(aw, "학년행사 적용",
                MessageBoxButtons.OK, If(aw.Contains("오류"), MessageBoxIcon.Warning, MessageBoxIcon.Information))
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grade card with four check boxes. The IsJeondamView case and the Is담임 case use
    ''' different item lists and default ticks. Each box is recorded in gradeRecvChecks with its
    ''' share key.
    ''' </summary>
    Private Sub BuildGradeSection()
        grpGrade.Controls.Clear()
        grpGrade.Text = ""
        grpGrade.ForeColor = clrTeal

        Dim sy As Integer = 14
        Dim tabs As String()
        Dim keys As String()
        Dim caps As String()
        Dim dflt As Boolean()
        ' tabs, keys, caps and dflt are parallel arrays of four entries. caps is filled but not
        ' used by the controls created below.
        If Me.IsJeondamView Then
            tabs = New String() {"학년행사", "시수배당", "1학기 진도내용", "2학기 진도내용"}
            keys = New String() {"hangsa", "sisu", "jindo1", "jindo2"}
            caps = New String() {"1~6학년 전부 · 덮어씀", "내 과목 학년 시수", "내 과목만", "내 과목만"}
            dflt = New Boolean() {True, True, True, True}
        Else
            tabs = New String() {"학년행사", "1학기 진도내용", "2학기 진도내용", "기본·연간시간표·시수배당"}
            keys = New String() {"hangsa", "jindo1", "jindo2", "timeset"}
            caps = New String() {CStr(AppSettings.gHaknyun) & "학년 · 덮어씀", "과목 선택", "과목 선택", "반 선택 · 즉시 반영"}
            ' In the Is담임 case the "timeset" box starts unchecked, so the class timetable is
            ' received only on request.
            dflt = New Boolean() {True, True, True, False}
        End If
        ' Cleared first so that a rebuild does not leave pairs pointing at removed boxes.
        gradeRecvChecks.Clear()
        ' 864 \ 4 = 216 pixels per cell. Each box is 6 pixels narrower than its cell.
        Dim cellW As Integer = 864 \ tabs.Length
        For i As Integer = 0 To tabs.Length - 1
            Dim cx As Integer = 18 + i * cellW
            Dim chk As New CheckBox() With {
                .Text = tabs(i),
                .Checked = dflt(i),
                .Font = New Font("맑은 고딕", 10.0!),
                .ForeColor = Color.FromArgb(45, 55, 72),
                .Location = New Point(cx, sy),
                .Size = New Size(cellW - 6, 26)
            }
            grpGrade.Controls.Add(chk)
            gradeRecvChecks.Add(Tuple.Create(keys(i), chk))
        Next

        Dim note As New Label() With {
            .Text = If(Me.IsJeondamView, "* 학년행사는 1~6학년 모두 받습니다(고치기는 그 학년 담임만). 진도·시수는 내 과목만.",
                       "* 진도·시간표는 받기 중 과목/반 선택 창이 뜹니다. 시수배당(학년)은 받는 즉시 시수조정에 반영됩니다."),
            .Font = New Font("맑은 고딕", 9.0!),
            .ForeColor = Color.FromArgb(120, 128, 138),
            .AutoSize = True,
            .Location = New Point(18, sy + 26 + 22)
        }
        grpGrade.Controls.Add(note)

        ' Meta line for the grade card. It reflects only the "hangsa" share, whichever boxes are
        ' ticked.
        Dim gyLbl As New Label() With {
            .Text = 갈래최종글(New String() {"hangsa"}),
            .Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold),
            .ForeColor = Color.FromArgb(45, 90, 140),
            .AutoSize = False,
            .Size = New Size(694, 20),
            .TextAlign = ContentAlignment.MiddleLeft,
            .Location = New Point(18, sy + 26 + 44)
        }
        grpGrade.Controls.Add(gyLbl)

        ' 14 + 26 + 22 + 22 + 38 = 122 pixels, so the button lands at y = 122 - 38 - 14 = 70.
        Dim secH As Integer = sy + 26 + 22 + 22 + BTN_H
        grpGrade.Size = New Size(SINGLE_W, secH)

        grpGrade.Controls.Add(MakeReceiveBtn("▼ 받기", clrTeal, SINGLE_W, secH, AddressOf OnReceiveGrade))
    End Sub

    ''' <summary>
    ''' Receives the checked grade items in box order. Each item is handled by a helper that returns
    ''' one or more readable result lines. The summary lists those lines only when any line contains
    ''' "실패" or "오류"; otherwise it just reports the number of lines.
    ''' </summary>
    Private Sub OnReceiveGrade()
        If Not AppSettings.서버자료허용() Then Return
        ' Keys are taken in the order of gradeRecvChecks, which is the left-to-right box order.
        Dim selKeys As List(Of String) = gradeRecvChecks.Where(Function(t) t.Item2.Checked).Select(Function(t) t.Item1).ToList()
        If selKeys.Count = 0 Then
            EduMsg.Show("받을 항목을 하나 이상 선택하세요.", "학년자료 받기",
                               MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
        End If
        ' Maps keys back to display names for the confirmation text. Unknown keys are shown as
        ' they are.
        Dim ilabel As KeyLabelFormatter(Of String, String) = Function(k2)
                                                                 Select Case k2
                                                                     Case "hangsa" : Return "학년행사"
                                                                     Case "sisu" : Return "시수배당"
                                                                     Case "jindo1" : Return "1학기 진도내용"
                                                                     Case "jindo2" : Return "2학기 진도내용"
                                                                     Case "timeset" : Return "기본·연간시간표·시수배당"
                                                                     Case Else : Return k2
                                                                 End Select
                                                             End Function
        Dim sb As String = "[" & String.Join(" · ", selKeys.Select(Function(k) ilabel(k))) &
                           "] 을(를) 동학년 공유본으로 받아 반영합니다." & Environment.NewLine &
                           "기존 내용은 공유본으로 대체됩니다."
        ' Extra warning lines are appended only for the keys whose receive replaces more than the
        ' card suggests, or which open a picker mid-run.
        If selKeys.Contains("sisu") Then
            sb &= Environment.NewLine & "· 시수배당: 전학년+1~6학년 시수조정이 공유본으로 덮어써집니다."
        End If
        If selKeys.Contains("timeset") Then
            sb &= Environment.NewLine & "· 시간표류는 받는 중 반 선택 창이 뜹니다."
        End If
        sb &= Environment.NewLine & Environment.NewLine & "계속할까요?"
        If EduMsg.Show(sb, "학년자료 받기",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        ' Collects every helper's result line. "timeset" alone adds at least three lines: basic
        ' timetable, one or two from ReceiveYearCore, and the grade sisu result.
        Dim okSteps As New List(Of String)
        ProgOpen("학년자료 받기", selKeys.Count)
        Try
            Dim pi As Integer = 0
            ' Helpers such as ReceiveJindoCore detect the open progress window and reuse it
            ' instead of opening their own. PickFromList and AskYearMode dialogs can appear while
            ' it is open.
            For Each k In selKeys
                Dim tag As String = "  (" & (pi + 1) & "/" & selKeys.Count & ")"
                If k = "hangsa" Then
                    ProgStep("학년행사 받는 중..." & tag, pi)
                    okSteps.Add(ReceiveGradeHangsaCore())
                ElseIf k = "sisu" Then
                    ProgStep("시수배당 받는 중..." & tag, pi)
                    Dim n As Integer = -1
                    ' This key uses the same "sisu" share as the school card. Exceptions leave n
                    ' at -1, which reads as a connection failure.
                    Try : n = SchoolShareState.ReceiveToLocal("sisu") : Catch : End Try
                    okSteps.Add(If(n > 0, "시수배당: " & n & "건 받음(내 과목 학년 시수 포함)",
                               If(n = 0, "시수배당: 공유본 없음", "시수배당: 실패 — 인터넷 연결 확인")))
                ElseIf k = "jindo1" Then
                    ProgStep("1학기 진도내용 목록 확인 중..." & tag, pi)
                    okSteps.Add(ReceiveJindoCore("1학기"))
                ElseIf k = "jindo2" Then
                    ProgStep("2학기 진도내용 목록 확인 중..." & tag, pi)
                    okSteps.Add(ReceiveJindoCore("2학기"))
                ElseIf k = "timeset" Then
                    ' The three timetable receives run in sequence under one progress step, each
                    ' ending with its own picker or message line.
                    ProgStep("기본시간표 — 반 선택/반영 중..." & tag, pi)
                    okSteps.Add(ReceiveBasicCore())
                    ProgStep("연간시간표 — 반 선택/반영 중..." & tag, pi)
                    ' AddRange because ReceiveYearCore may return a second line listing conflict
                    ' cells.
                    okSteps.AddRange(ReceiveYearCore())

                    ' Uses the "sisugrade" key, a different share from the "sisu" key above.
                    ProgStep("시수배당(학년) 적용 중... (시수조정 일괄 반영)" & tag, pi)
                    okSteps.Add(ReceiveGradeSisuCore())
                End If
                ' The bar advances once per selected key, not once per helper call.
                pi += 1
                ProgStep("완료  (" & pi & "/" & selKeys.Count & ")", pi)
            Next
        Finally
            ProgClose()
        End Try

        ' Failure is detected by text. Lines such as "공유본 없음" or "취소함" contain neither word, so
        ' they count toward the success total.
        Dim anyFail As Boolean = okSteps.Any(Function(x) x.Contains("실패") OrElse x.Contains("오류"))
        ' Without failures only the line count is shown. For example, ticking "hangsa" and
        ' "timeset" can report 4 or 5 items.
        EduMsg.Show(If(Not anyFail, okSteps.Count & "개 항목을 받았습니다.",
                           "학년자료 받기 결과" & Environment.NewLine & String.Join(Environment.NewLine, okSteps.Select(Function(mm) "· " & mm))),
                           "학년자료 받기",
                           MessageBoxButtons.OK, If(anyFail, MessageBoxIcon.Warning, MessageBoxIcon.Information))
    End Sub

    ''' <summary>
    ''' Receives the "sisugrade" share. A count above zero means applied, zero means no share
    ''' exists, and -1 (also used for any exception) means a failure message.
    ''' </summary>
    Private Function ReceiveGradeSisuCore() As String
        Me.Cursor = Cursors.WaitCursor
        Dim n As Integer = -1
        ' Exceptions are swallowed so that the caller's loop continues. The -1 default carries the
        ' failure.
        Try : n = SchoolShareState.ReceiveToLocal("sisugrade") : Catch : End Try
        Me.Cursor = Cursors.Default
        If n > 0 Then Return "시수배당(학년): 시수조정에 반영 완료"
        If n = 0 Then Return "시수배당(학년): 공유본 없음 (학교 공식본은 [학교자료 받기]에서)"
        Return "시수배당(학년): 실패 — 인터넷 연결 확인"
    End Function

    ''' <summary>
    ''' Same pattern as ReceiveGradeSisuCore for the "hangsa" share. The success line includes the
    ''' number of records received.
    ''' </summary>
    Private Function ReceiveGradeHangsaCore() As String
        Me.Cursor = Cursors.WaitCursor
        Dim n As Integer = -1
        Try : n = SchoolShareState.ReceiveToLocal("hangsa") : Catch : End Try
        Me.Cursor = Cursors.Default
        If n > 0 Then Return "학년행사: " & n & "건 받음"
        If n = 0 Then Return "학년행사: 공유본 없음"
        Return "학년행사: 실패 — 인터넷 연결 확인"
    End Function

    ''' <summary>
    ''' Finds the newest shared lesson-progress entry per subject code for each relevant grade, then
    ''' applies each entry through CurriculumSeedBuilder. It returns one summary line. Entries are
    ''' kept only when they match the teacher's subject abbreviations, if that filter is available.
    ''' </summary>
    Private Function ReceiveJindoCore(hakki As String) As String
        Dim tY As String = AppSettings.gYear
        Dim grades As List(Of Integer) = New List(Of Integer)()
        Dim mySubjAbbrs As HashSet(Of String) = Nothing
        ' The Is담임 case uses a single grade clamped to 1..6: gHaknyun 0 becomes 1 and 7 becomes 6.
        ' No subject filter is used.
        If AppSettings.Is담임 Then
            grades.Add(Math.Max(1, Math.Min(6, AppSettings.gHaknyun)))
        Else
            Try
                grades = JeondamRoster.GetGrades(If(AppSettings.gTeacher, ""), hakki, tY)
                ' The roster is queried for the semester being received (the hakki argument),
                ' unlike MyGrades, which uses gHakki.
                mySubjAbbrs = JeondamRoster.GetSubjectAbbrs(If(AppSettings.gTeacher, ""), hakki, tY)
            Catch
            End Try
            ' With no roster grades it falls back to the clamped current grade, so at least one
            ' grade is always queried.
            If grades Is Nothing OrElse grades.Count = 0 Then grades = New List(Of Integer)() From {Math.Max(1, Math.Min(6, AppSettings.gHaknyun))}
            ' An empty abbreviation set is turned into Nothing, which disables filtering instead
            ' of rejecting every subject.
            If mySubjAbbrs IsNot Nothing AndAlso mySubjAbbrs.Count = 0 Then mySubjAbbrs = Nothing
        End If

        ' The server listing runs on the UI thread, and the wait cursor shows while it does.
        Me.Cursor = Cursors.WaitCursor
        Dim allRows As New List(Of DataRow)()
        Dim allGrades As New List(Of Integer)()
        Dim anyServerData As Boolean = False
        ' allRows and allGrades are parallel lists. Index ii of each describes one entry to apply
        ' and the grade it belongs to.
        For Each gr In grades
            Dim lst As DataTable = Nothing
            Try : lst = EduApiClient.CurriShareList(gr, hakki, tY, AppSettings.gCity, AppSettings.gSchool) : Catch : End Try
            ' A grade with no listing, or a failed call, is skipped. anyServerData records whether
            ' any grade had rows, to tell "no share at all" apart from "none of mine".
            If lst Is Nothing OrElse lst.Rows.Count = 0 Then Continue For
            anyServerData = True
            ' Sorting by time descending puts the newest row of each code first. The taken set
            ' then keeps only that first row per code within this grade.
            lst.DefaultView.Sort = "time DESC"
            Dim latestS As DataTable = lst.DefaultView.ToTable()
            ' Per grade, so the same code may still be taken once for each grade.
            Dim taken As New HashSet(Of String)
            For Each rs As DataRow In latestS.Rows
                Dim lc As String = rs("code").ToString()
                If lc = "" OrElse taken.Contains(lc) Then Continue For
                ' A row matches when its trimmed name or its code starts with any non-empty
                ' abbreviation. With the abbreviation "ab", both the name "abc" and the code
                ' "ab-1" match.
                If mySubjAbbrs IsNot Nothing Then
                    Dim lsn As String = rs("name").ToString().Trim()
                    Dim lmine As Boolean = False
                    For Each ab In mySubjAbbrs
                        If ab = "" Then Continue For
                        ' Empty abbreviations are skipped, because StartsWith("") would accept
                        ' every row.
                        If lsn.StartsWith(ab) OrElse lc.StartsWith(ab) Then lmine = True : Exit For
                    Next
                    If Not lmine Then Continue For
                End If
                taken.Add(lc)
                allRows.Add(rs)
                allGrades.Add(gr)
            Next
        Next
        Me.Cursor = Cursors.Default
        ' Nothing to apply. The message depends on whether the server had any entries before
        ' filtering.
        If allRows.Count = 0 Then Return If(Not anyServerData, "진도내용(" & hakki & "): 공유본 없음", "진도내용(" & hakki & "): 내가 맡은 과목의 공유본 없음")

        Dim okM As New List(Of String)
        Dim failM As New List(Of String)
        ' When called from OnReceiveGrade the progress window already exists. This helper then
        ' only updates its label, passing -1 so that the outer bar is not moved, and does not
        ' close the window.
        Dim body As Boolean = (progForm Is Nothing)
        ' Called with no window open, it opens one sized to the number of entries and closes it in
        ' the Finally below.
        If body Then ProgOpen("진도내용 받기(" & hakki & ")", allRows.Count)
        Try
            Dim pi As Integer = 0
            For ii As Integer = 0 To allRows.Count - 1
                Dim rEdu As DataRow = allRows(ii)
                Dim gr As Integer = allGrades(ii)
                Dim sName As String = If(rEdu("name").ToString() <> "", rEdu("name").ToString(), rEdu("code").ToString())
                Dim labSh As String = If(grades.Count > 1, CStr(gr) & "학년 " & sName, sName)
                ' The grade is prefixed to the label only when several grades are being received,
                ' so same-named subjects stay distinguishable.
                ProgStep("진도내용(" & hakki & ") — " & labSh & " 받는 중...  (" & (pi + 1) & "/" & allRows.Count & "과목)", If(body, pi, -1))
                Dim ms As String = ""
                Try
                    ms = CurriculumSeedBuilder.ShareJindoDownloadApply(
                        rEdu("sido").ToString(), rEdu("school").ToString(), rEdu("ban").ToString(), gr, hakki,
                        rEdu("code").ToString(), sName, tY)
                Catch ex As Exception
                    ms = "오류:" & ex.Message
                End Try
                ' Success is recognised by a result string that starts with "적용". Any other text,
                ' including the "오류:" form produced by exceptions, is listed as a failure with
                ' that text.
                If ms.StartsWith("적용") Then
                    okM.Add(labSh)
                Else
                    failM.Add(labSh & "(" & ms & ")")
                End If
                pi += 1
                If body Then ProgStep("진도내용(" & hakki & ") — " & labSh & " 완료  (" & pi & "/" & allRows.Count & "과목)", pi)
            Next
        Finally
            If body Then ProgClose()
        End Try
        ' Example output: "진도내용(1학기): 2과목 받음(A · B) / 실패: C(…)". The parts are joined only when
        ' both exist.
        Dim out As String = "진도내용(" & hakki & "): "
        If okM.Count > 0 Then out &= okM.Count & "과목 받음(" & String.Join(" · ", okM) & ")"
        If failM.Count > 0 Then out &= If(okM.Count > 0, " / ", "") & "실패: " & String.Join(", ", failM)
        Return out
    End Function

    ''' <summary>
    ''' Lists the shared basic timetables of the user's grade in both semesters and lets the user
    ''' pick one class. It then copies that class's periods 1..8 for Monday to Friday into the
    ''' user's own grade and class for each semester that has data.
    ''' </summary>
    Private Function ReceiveBasicCore() As String
        Dim cityBS As String = AppSettings.gCity
        ' The school name is normalised to end with "초등학교". An empty gSchool becomes exactly that
        ' suffix, which the next check treats as missing school information.
        Dim schoolBS As String = If(AppSettings.gSchool.EndsWith("초등학교"), AppSettings.gSchool, AppSettings.gSchool & "초등학교")
        Dim tY As String = AppSettings.gYear
        Dim gradeBS As Integer = AppSettings.gHaknyun
        Dim myBan As Integer = AppSettings.gBan

        If cityBS = "" OrElse schoolBS = "" OrElse schoolBS = "초등학교" Then Return "기본시간표: 학교 정보 없음 — 학반 등록/로그인 필요"

        Me.Cursor = Cursors.WaitCursor
        Dim banMap As New Dictionary(Of String, String)
        ' Stays True only when every ListSigan call returned Nothing, or an exception came before
        ' the first list. This separates a server failure from "no shared timetables".
        Dim fetchFailed As Boolean = True
        Try
            ' The listing of both semesters is merged. For each class the greatest timestamp
            ' string in vr(3) is kept, using String.Compare.
            For Each bzone In New String() {"1학기", "2학기"}
                Dim llist = EduApiClient.ListSigan(tY, gradeBS, bzone, cityBS)
                If llist Is Nothing Then Continue For
                fetchFailed = False
                For Each vr In llist
                    ' Rows need at least four fields and must belong to this school. Rows with a
                    ' blank class field are dropped.
                    If vr.Length < 4 OrElse vr(1) <> schoolBS Then Continue For
                    Dim bn = vr(2).Trim()
                    If bn = "" Then Continue For
                    ' Keeps the later of two stamps for a class already seen in the other semester
                    ' or in an earlier row.
                    If Not banMap.ContainsKey(bn) OrElse String.Compare(vr(3), banMap(bn)) > 0 Then
                        banMap(bn) = vr(3)
                    End If
                Next
            Next
        Catch
        End Try
        Me.Cursor = Cursors.Default
        If banMap.Count = 0 Then Return If(fetchFailed, "기본시간표: 실패 — 서버 연결 확인", "기본시간표: 공유본 없음")

        ' Classes are ordered numerically through IntOf, so "10" follows "9". Non-numeric names
        ' parse to 0 and sort first.
        Dim bks = banMap.Keys.OrderBy(Function(k) IntOf(k)).ToList()
        ' Each line shows grade, class and ShortTime of its newest stamp. The user's own class
        ' number gets a marker.
        Dim lvbl = bks.Select(Function(k) gradeBS & "학년 " & k & "반  ·  " & ShortTime(banMap(k)) & If(IntOf(k) = myBan, "  (우리 반)", "")).ToList()
        ' PickFromList returns -1 for cancel. This returns "취소함" without touching any data.
        Dim biBS As Integer = PickFromList("기본시간표 받기", "받아올 반을 선택하세요. (학년반만 표시)", lvbl)
        If biBS < 0 Then Return "기본시간표: 취소함"
        Dim chosen As String = bks(biBS)

        Me.Cursor = Cursors.WaitCursor
        Dim okStem As New List(Of String)
        Dim weeks As String() = {"월", "화", "수", "목", "금"}
        Try
            ' Each semester is loaded and saved on its own. A semester with no data or a failed
            ' load is skipped, and the other semester may still succeed.
            For Each bzoneBS In New String() {"1학기", "2학기"}
                Dim szBS As String() = Nothing
                Try : szBS = EduApiClient.LoadSigan(cityBS, schoolBS, gradeBS, chosen, bzoneBS, tY) : Catch : End Try
                If szBS Is Nothing Then Continue For
                Dim stemDt As New DataTable()
                stemDt.Columns.Add("요일") : stemDt.Columns.Add("교시", GetType(Integer)) : stemDt.Columns.Add("과목명")
                ' Entries 0..4 are Monday to Friday. A shorter array just yields fewer days.
                For di As Integer = 0 To Math.Min(4, szBS.Length - 1)
                    ' Each day string is split on '^'. Part 0 is ignored, and parts 1..8 are
                    ' periods 1..8. "h^A^B^^C" gives A in period 1, B in period 2 and C in period
                    ' 4. The empty period 3 is skipped.
                    Dim parts = If(szBS(di), "").Split("^"c)
                    For pi As Integer = 1 To 8
                        Dim sub_ As String = If(pi < parts.Length, parts(pi), "").Trim()
                        If sub_ = "" Then Continue For
                        Dim srow = stemDt.NewRow()
                        srow("요일") = weeks(di) : srow("교시") = pi : srow("과목명") = sub_
                        stemDt.Rows.Add(srow)
                    Next
                Next
                ' Only non-empty tables are saved. The target is gradeBS and myBan, the user's own
                ' class, whichever class was picked.
                If stemDt.Rows.Count > 0 Then
                    EasyEduDb.Save기본시간표(gradeBS, myBan, bzoneBS, tY, stemDt)
                    okStem.Add(bzoneBS & " " & stemDt.Rows.Count & "칸")
                End If
            Next
        Finally
            Me.Cursor = Cursors.Default
        End Try
        ' The success line lists each saved semester with its cell count. When both semesters are
        ' empty the result is a failure line.
        If okStem.Count > 0 Then Return "기본시간표: " & chosen & "반 것 받음(" & String.Join(" · ", okStem) & ")"
        Return "기본시간표: 실패 — " & chosen & "반 데이터를 불러오지 못함"
    End Function

    ''' <summary>
    ''' Lets the user pick one class's shared yearly timetable and saves its content into the user's
    ''' own class. Depending on AskYearMode, it then either applies the fixed-slot markings with
    ''' protection or deletes the class's existing fixed markings. Returns one line, plus a second
    ''' conflict line when needed.
    ''' </summary>
    Private Function ReceiveYearCore() As List(Of String)
        Dim okR As New List(Of String)

        Dim city As String = AppSettings.gCity
        Dim school As String = AppSettings.gSchool
        Dim year As String = AppSettings.gYear
        ' Checks the raw gSchool without adding the suffix, so an empty name or the bare suffix
        ' both stop here.
        If city = "" OrElse school = "" OrElse school = "초등학교" Then
            okR.Add("연간시간표: 학교 정보 없음 — 학반 등록/로그인 필요") : Return okR
        End If
        Me.Cursor = Cursors.WaitCursor
        Dim allRec As List(Of Dictionary(Of String, String)) = Nothing
        Try : allRec = EasyEduWebApi.Load연간시간표AllFromWeb(city, school, year) : Catch : End Try
        Me.Cursor = Cursors.Default
        If allRec Is Nothing OrElse allRec.Count = 0 Then okR.Add("연간시간표: 공유본 없음") : Return okR

        ' Distinct (grade, class) pairs across all records. Records whose grade does not parse are
        ' skipped, and an unparsable class becomes 0.
        Dim bansY As New List(Of Tuple(Of Integer, Integer))
        For Each dY In allRec
            Dim gY As Integer = 0, bY0 As Integer = 0
            Integer.TryParse(ItemGet(dY, "학년"), gY)
            Integer.TryParse(ItemGet(dY, "반"), bY0)
            ' Grade 0 means the "학년" field was missing or not numeric.
            If gY = 0 Then Continue For
            Dim kY = Tuple.Create(gY, bY0)
            If Not bansY.Contains(kY) Then bansY.Add(kY)
        Next
        ' Sorted by grade, then by class: (3,2), (3,10), (4,1).
        bansY.Sort(Function(c1, c2) If(c1.Item1 <> c2.Item1, c1.Item1.CompareTo(c2.Item1), c1.Item2.CompareTo(c2.Item2)))
        ' 외부아이디 is compared with "grade-class", for example "3-2", to mark the user's own class in
        ' the list.
        Dim myYB As String = AppSettings.외부아이디()
        Dim lvblY = bansY.Select(Function(c) c.Item1 & "학년 " & c.Item2 & "반" & If(c.Item1 & "-" & c.Item2 = myYB, "  (우리 반)", "")).ToList()
        ' Cancel or an empty list gives -1 and returns "취소함" before the single class is loaded.
        Dim biY As Integer = PickFromList("연간시간표 받기", "받아올 반을 선택하세요. (학년반만 표시)", lvblY)
        If biY < 0 Then okR.Add("연간시간표: 취소함") : Return okR


        ' Indexes into bansY are valid because lvblY was built from bansY in the same order.
        Dim selGrade As Integer = bansY(biY).Item1
        Dim selBang As Integer = bansY(biY).Item2

        Dim mapY As Dictionary(Of String, String) = Nothing
        Me.Cursor = Cursors.WaitCursor
        ' Loads the picked class's map. Keys used below are "연간", "1학기", "2학기", "고정1학기" and
        ' "고정2학기".
        Try : mapY = EasyEduWebApi.Load연간시간표OneFromWeb(city, school, year, selGrade, selBang) : Catch : End Try
        Me.Cursor = Cursors.Default
        If mapY Is Nothing OrElse mapY.Count = 0 Then
            okR.Add("연간시간표: 실패 — " & selGrade & "-" & selBang & " 데이터를 불러오지 못함")
            Return okR
        End If
        ' Returns 0 for cancel, 1 for content without fixed markings, and 2 for content with them.
        Dim mode As Integer = AskYearMode(selGrade, selBang)
        If mode = 0 Then okR.Add("연간시간표: 취소함") : Return okR


        ' The data is always written under the user's own grade, class and teacher, never under
        ' the source class.
        Dim ownerGrade As Integer = AppSettings.gHaknyun
        Dim ownerBang As Integer = AppSettings.gBan
        Dim ownerTeacher As String = If(AppSettings.gTeacher, "")

        Me.Cursor = Cursors.WaitCursor
        Dim okhak As New List(Of String)
        Try
            ' Non-empty entries are saved in order. The first exception aborts the rest and
            ' returns an error line, skipping the fixed-marking step.
            For Each hakk In New String() {"연간", "1학기", "2학기"}
                If mapY.ContainsKey(hakk) AndAlso mapY(hakk) <> "" Then
                    ' okhak records which of the three parts were written, for the result line.
                    EasyEduDb.Save연간시간표2(ownerGrade, ownerBang, hakk, year, ownerTeacher, mapY(hakk))
                    okhak.Add(hakk)
                End If
            Next
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            okR.Add("연간시간표: 오류 — 내용 반영 중 " & ex.Message)
            Return okR
        End Try

        Dim conflicts As New List(Of String)
        Dim appliedFixed As Integer = 0
        Dim fixDelErr As String = ""
        ' Mode 2 applies the fixed markings with protection. The other mode removes the class's
        ' existing fixed markings for both semesters, so no old locks remain beside the new
        ' content.
        If mode = 2 Then
            Try
                ApplyFixedWithProtection(mapY, ownerGrade, ownerBang, year, conflicts, appliedFixed)
            Catch exF As Exception
                conflicts.Add("고정 반영 오류: " & exF.Message)
            End Try
        Else
            ' A delete failure does not abort. Its message is reported through fixDelErr in the
            ' result line.
            Try
                For Each hakk In New String() {"1학기", "2학기"}
                    EasyEduDb.Delete고정시간(ownerGrade, ownerBang, hakk, year)

                Next
            Catch exD As Exception
                fixDelErr = exD.Message
            End Try
        End If

        ' Raised after the content and fixed data change. A failure here is ignored.
        Try : EasyEduDb.Raise학사공휴Changed() : Catch : End Try
        Me.Cursor = Cursors.Default
        Dim rs As String = "연간시간표: " & selGrade & "-" & selBang & " 것 받음"
        If okhak.Count > 0 Then rs &= "(내용 " & String.Join("·", okhak) & ")"
        ' In mode 2 the line ends with the number of fixed cells applied; otherwise it reports
        ' either removal or the delete error.
        If mode = 2 Then rs &= " · 고정 " & appliedFixed & "칸" Else rs &= If(fixDelErr = "", " · 고정 표시 제외", " · 고정 표시 삭제 오류: " & fixDelErr)
        okR.Add(rs)
        ' Lists up to 10 conflicting cells. With 13 conflicts, 10 are shown followed by "… 외 3칸".
        If conflicts.Count > 0 Then okR.Add("  ⚠ 전담/비교과와 겹쳐 고정 안 된 칸(재배치 필요): " &
                                             String.Join(", ", conflicts.Take(10)) & If(conflicts.Count > 10, " … 외 " & (conflicts.Count - 10) & "칸", ""))
        Return okR
    End Function

    ''' <summary>
    ''' For each semester, parses the fixed-slot payload and builds a set of cells protected by
    ''' subject-teacher schedules and 비교과 events. YearReceiveProtect.Detect then splits the cells
    ''' into apply and conflict lists. Applied cells are saved, and conflicts are reported.
    ''' appliedFixed accumulates across both semesters.
    ''' </summary>
    Private Sub ApplyFixedWithProtection(map As Dictionary(Of String, String), g As Integer, b As Integer,
                                         year As String, conflictMsgs As List(Of String), ByRef appliedFixed As Integer)
        Dim wnames = {"", "월", "화", "수", "목", "금", "토"}
        Dim hakkis = {"1학기", "2학기"}
        ' Semesters are handled independently. A failure in one does not skip the other.
        For Each hakki As String In hakkis
            Dim fixJson As String = ""
            If map.ContainsKey("고정" & hakki) Then fixJson = map("고정" & hakki)
            ' A missing payload, an empty payload or "{}" means there is nothing fixed for that
            ' semester.
            If String.IsNullOrEmpty(fixJson) OrElse fixJson = "{}" Then Continue For

            ' Item1 holds fixed-time cells and Item2 holds curriculum fixed cells. Both go to
            ' Detect together.
            Dim pp = YearReceiveProtect.ParseFixedPayload(fixJson)
            Dim fixCells = pp.Item1
            Dim gyogwaFix = pp.Item2

            ' Built from every teacher returned by GetAllJeondamTeachers for this semester,
            ' restricted to the target class. A lookup failure leaves the set smaller, so fewer
            ' cells count as conflicts.
            Dim protectSet As New HashSet(Of String)
            Try
                For Each jt In EasyEduDb.GetAllJeondamTeachers(hakki, year)
                    protectSet.UnionWith(YearReceiveProtect.BuildJeondamProtectedSetForClass(jt.Item2, g, b))
                Next
            Catch : End Try
            ' 비교과 events are added to the same protected set.
            Try
                protectSet.UnionWith(YearReceiveProtect.Build비교과ProtectedSet(EasyEduDb.Get비교과행사(), g, b))
            Catch : End Try

            ' Apply고정 and ApplyGyogwa are the cells that are safe to write. Conflicts are cells
            ' that hit the protected set.
            Dim cr = YearReceiveProtect.Detect(fixCells, gyogwaFix, protectSet)

            Dim dtF As New DataTable()
            dtF.Columns.Add("요일") : dtF.Columns.Add("교시", GetType(Integer)) : dtF.Columns.Add("과목코드")
            ' The counter is increased per row before saving. If the save fails, the whole batch
            ' is subtracted again below.
            For Each cfs As YearReceiveProtect.FixedCell In cr.Apply고정
                Dim rws = dtF.NewRow()
                rws("요일") = If(cfs.DayKo, "")
                rws("교시") = cfs.Period
                rws("과목코드") = ItemGet(cfs.Raw, "과목코드")
                dtF.Rows.Add(rws)
                appliedFixed += 1
            Next
            ' One call saves the whole semester table for this class.
            Try
                EasyEduDb.Save고정시간(g, b, hakki, year, dtF)
            Catch exS As Exception
                ' Undoes the optimistic count for this semester, so the result line reports only
                ' cells that were saved.
                appliedFixed -= dtF.Rows.Count
                conflictMsgs.Add(hakki & " · 고정 저장 오류: " & exS.Message)
            End Try

            ' Curriculum fixed cells are saved one at a time. Each is counted only when its own
            ' save succeeds, and failures are skipped silently.
            For Each gg As YearReceiveProtect.FixedCell In cr.ApplyGyogwa
                Try
                    EasyEduDb.Save교과고정시간Full(g, hakki, year,
                             ItemGet(gg.Raw, "날짜"), ItemGet(gg.Raw, "요일"), gg.Period,
                             ItemGet(gg.Raw, "과목"), ItemGet(gg.Raw, "과목코드"),
                             ItemGet(gg.Raw, "단원명"), ItemGet(gg.Raw, "학습내용"),
                             IntOf(ItemGet(gg.Raw, "순번")), ItemGet(gg.Raw, "차시"), ItemGet(gg.Raw, "쪽수"),
                             ItemGet(gg.Raw, "준비물"), ItemGet(gg.Raw, "평가계획"),
                             ItemGet(gg.Raw, "관련영역1"), ItemGet(gg.Raw, "관련영역2"), ItemGet(gg.Raw, "관련영역3"),
                             ItemGet(gg.Raw, "비고"), b)
                    appliedFixed += 1
                Catch : End Try
            Next
            ' A conflicting curriculum cell that has a date also has its existing stored entry
            ' deleted for that date and period. Every conflict is listed for the user.
            For Each cf As YearReceiveProtect.FixedCell In cr.Conflicts
                If cf.Kind = "교과고정" AndAlso ItemGet(cf.Raw, "날짜") <> "" Then
                    Try : EasyEduDb.Delete교과고정시간(g, hakki, year, ItemGet(cf.Raw, "날짜"), cf.Period, b) : Catch : End Try
                End If
                ' Formats a conflict as an optional date, then day and period, for example "… 월요일
                ' 3교시".
                Dim ds = (If(cf.DateStr <> "", cf.DateStr & " ", "")) & cf.DayKo & "요일 " & cf.Period & "교시"
                conflictMsgs.Add(hakki & " · " & ds)
            Next
        Next
    End Sub

    ''' <summary>
    ''' Modal choice between receiving content only (returns 1) and receiving content with fixed
    ''' markings (returns 2). Cancel or closing the dialog returns 0.
    ''' </summary>
    Private Function AskYearMode(srcH As Integer, srcB As Integer) As Integer
        Using dlg = New DevExpress.XtraEditors.XtraForm()
            dlg.Text = "연간시간표 받기 방식"
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.MinimizeBox = False : dlg.MaximizeBox = False : dlg.ShowInTaskbar = False
            dlg.ClientSize = New Size(560, 340)
            dlg.Font = New Font("맑은 고딕", 9.5!)

            Dim hdr As New Label() With {
                .Text = srcH & "학년 " & srcB & "반의 연간시간표를 받습니다.",
                .Font = New Font("맑은 고딕", 11.0!, FontStyle.Bold),
                .ForeColor = Color.FromArgb(45, 55, 72), .AutoSize = True,
                .Location = New Point(18, 16)}
            dlg.Controls.Add(hdr)

            Dim over As New Label() With {
                .Text = "받는 방식을 고르세요." & Environment.NewLine &
                        "· 내용은 두 방식 모두 그대로 들어옵니다." & Environment.NewLine &
                        "· '고정(잠금) 표시'를 함께 받을지만 다릅니다.",
                .Font = New Font("맑은 고딕", 9.5!), .ForeColor = Color.FromArgb(80, 88, 98),
                .AutoSize = False, .Size = New Size(524, 66), .Location = New Point(18, 46)}
            dlg.Controls.Add(over)

            Dim rbNoFix As New RadioButton() With {
                .Text = "① 고정 미포함", .Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold),
                .ForeColor = Color.FromArgb(20, 120, 80),
                .Location = New Point(18, 118), .Size = New Size(520, 26), .Checked = True}
            Dim n1 As New Label() With {
                .Text = "내용은 그대로 유지되고, '고정(잠금) 표시'만 없어집니다.",
                .Font = New Font("맑은 고딕", 9.5!), .ForeColor = Color.FromArgb(90, 98, 108),
                .AutoSize = False, .Size = New Size(500, 20), .Location = New Point(42, 146)}
            dlg.Controls.AddRange(New Control() {rbNoFix, n1})

            Dim rbFix As New RadioButton() With {
                .Text = "② 고정 포함", .Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold),
                .ForeColor = Color.FromArgb(20, 150, 136),
                .Location = New Point(18, 182), .Size = New Size(520, 26)}
            Dim n2 As New Label() With {
                .Text = "겹치는 칸은 고정만 풀고 알려 드립니다.",
                .Font = New Font("맑은 고딕", 9.5!), .ForeColor = Color.FromArgb(90, 98, 108),
                .AutoSize = False, .Size = New Size(500, 40), .Location = New Point(42, 210)}
            dlg.Controls.AddRange(New Control() {rbFix, n2})

            ' Set by the button's closure. It stays 0 unless the 받기 button is clicked.
            Dim mode As Integer = 0
            Dim ok = New DevExpress.XtraEditors.SimpleButton() With {.Text = "받기"}
            ok.Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold)
            ok.Size = New Size(110, 36) : ok.Location = New Point(320, 288)
            ok.Appearance.BackColor = clrRecv : ok.Appearance.ForeColor = Color.White
            ok.Appearance.Options.UseBackColor = True : ok.Appearance.Options.UseForeColor = True
            ' The OK button has no DialogResult of its own. This handler records the radio choice
            ' first and then closes the dialog with OK. The content-only option is checked by
            ' default, so a plain OK gives 1.
            AddHandler ok.Click, Sub()
                                     mode = If(rbFix.Checked, 2, 1)
                                     dlg.DialogResult = DialogResult.OK
                                 End Sub
            Dim ng = New DevExpress.XtraEditors.SimpleButton() With {.Text = "취소"}
            ng.Font = New Font("맑은 고딕", 10.0!)
            ng.Size = New Size(90, 36) : ng.Location = New Point(440, 288)
            ng.Appearance.BackColor = Color.FromArgb(255, 165, 0) : ng.Appearance.ForeColor = Color.White
            ng.Appearance.Options.UseBackColor = True : ng.Appearance.Options.UseForeColor = True
            ' Esc maps to this button through CancelButton, which also returns 0.
            ng.DialogResult = DialogResult.Cancel
            dlg.Controls.AddRange(New Control() {ok, ng})
            dlg.AcceptButton = ok : dlg.CancelButton = ng

            ' dlg is disposed by Using after the result is read. mode was captured before the
            ' dialog closed.
            If dlg.ShowDialog(Me) = DialogResult.OK Then Return mode
            Return 0
        End Using
    End Function

    ''' <summary>
    ''' Shows the "no school share yet" banner only when none of the school keys for the current
    ''' view has a share. A key whose lookup throws counts as having no share. The height switches
    ''' between 32 and 0.
    ''' </summary>
    Private Sub UpdateBannerText()
        Try
            If _bannerLbl Is Nothing Then Return
            Dim keys As String() = If(Me.IsJeondamView, New String() {"haksa", "schoolhangsa"},
                                      New String() {"haksa", "sisu", "schoolhangsa"})
            ' The loop stops at the first key with a share.
            Dim any As Boolean = False
            For Each k In keys
                Try
                    ' GetShareInfo is consulted per key. An exception on one key does not stop the
                    ' others being checked.
                    If SchoolShareState.GetShareInfo(k).HasShare Then any = True : Exit For
                Catch
                End Try
            Next
            If any Then
                _bannerLbl.Text = ""
            Else
                _bannerLbl.Text = "ⓘ 아직 학교 공유본이 없습니다 — 교무·연구 담당 선생님이 [학교 전체 공유]에서 올리면 여기서 받을 수 있습니다"
            End If
            ' Zero height hides the banner without removing it. BuildBody tests the Text to choose
            ' its starting y.
            _bannerLbl.Height = If(_bannerLbl.Text = "", 0, 32)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Personal card: a title box, the latest-upload label that is filled asynchronously, and the
    ''' restore button.
    ''' </summary>
    Private Sub BuildPersonalSection()
        grpPersonal.Controls.Clear()
        grpPersonal.Text = ""
        grpPersonal.ForeColor = clrPersonal

        Dim box As New Panel() With {
            .Size = New Size(688, 40), .Location = New Point(18, 14),
            .BorderStyle = BorderStyle.FixedSingle, .BackColor = Color.FromArgb(247, 245, 250)}
        Dim hl As New Label() With {
            .Text = "📁 내 개인자료(DB) 백업본 → 이 PC로 복원",
            .Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold),
            .ForeColor = Color.FromArgb(45, 55, 72),
            .AutoSize = False, .Size = New Size(box.Width - 16, 36),
            .TextAlign = ContentAlignment.MiddleLeft, .Location = New Point(8, 2)}
        box.Controls.Add(hl)
        grpPersonal.Controls.Add(box)

        lblPersonalLast = New Label() With {
            .Text = "최종 업로드: 확인 중…",
            .Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold),
            .ForeColor = Color.FromArgb(45, 90, 140),
            .AutoSize = False, .Size = New Size(702, 20),
            .TextAlign = ContentAlignment.MiddleLeft,
            .Location = New Point(20, 62)}
        grpPersonal.Controls.Add(lblPersonalLast)
        개인자료최종표시()

        ' With height 104 the button sits at y = 104 - 38 - 14 = 52 and x = 732.
        Dim h As Integer = 104
        grpPersonal.Size = New Size(SINGLE_W, h)

        ' The button starts OnPersonalDownload, which downloads and swaps the database file.
        grpPersonal.Controls.Add(MakeReceiveBtn("▼ 복원", clrPersonal, SINGLE_W, h, AddressOf OnPersonalDownload))
    End Sub
    ''' <summary>
    ''' Queries the server for the backup slots on a background thread and writes the latest upload
    ''' time and size into lblPersonalLast through BeginInvoke. The label shows "확인 중…" until then.
    ''' </summary>
    Private Sub 개인자료최종표시()
        Try
            ' Settings are read on the UI thread and captured, so the worker only uses these local
            ' copies.
            Dim qcity As String = AppSettings.gCity, qschool As String = AppSettings.gSchool
            Dim qyear As String = AppSettings.gYear
            Dim qslot As String = BackupSlot()
            Dim qwho As String = AppSettings.외부아이디()
            ' A background thread does not keep the process alive if the form closes during the
            ' query.
            Dim th As New System.Threading.Thread(Sub()
                                                      Dim txt As String = "최종 업로드: 없음"
                                                      Dim ok As Boolean = False
                                                      Try
                                                          Dim lst As DataTable = EduApiClient.ListDbSlots(qcity, qschool, qyear, qslot)
                                                          If lst IsNot Nothing Then
                                                              ' Keeps the row with the latest parseable time and
                                                              ' that row's size. Rows with unparsable times are
                                                              ' ignored.
                                                              Dim best As DateTime = DateTime.MinValue, bsz As Long = 0
                                                              For Each rw As DataRow In lst.Rows
                                                                  Dim tt As DateTime
                                                                  ' Equal times keep the first row, because the
                                                                  ' comparison is strictly greater.
                                                                  If DateTime.TryParse(rw("time").ToString(), tt) AndAlso tt > best Then
                                                                      best = tt
                                                                      bsz = CLng(rw("size"))
                                                                  End If
                                                              Next
                                                              If best > DateTime.MinValue Then
                                                                  ' Size is shown in megabytes with one decimal:
                                                                  ' 5242880 bytes gives 5.0MB. The uploader shown is
                                                                  ' the current user's 외부아이디 value, not a field of the
                                                                  ' row.
                                                                  txt = String.Format("최종 업로드: {0:yyyy-MM-dd HH:mm} · {1:0.0}MB   올린이 {2}", best, bsz / (1024 * 1024), qwho)
                                                                  ok = True
                                                              End If
                                                          End If
                                                      Catch : End Try
                                                      Try
                                                          ' BeginInvoke throws if the form's handle is already
                                                          ' gone. That exception is swallowed, so a closed
                                                          ' form gets no update.
                                                          Me.BeginInvoke(New UiCallback(Sub()
                                                                                            ' Guards against a label disposed between queueing
                                                                                            ' and running.
                                                                                            If lblPersonalLast Is Nothing OrElse lblPersonalLast.IsDisposed Then Return
                                                                                            lblPersonalLast.Text = txt
                                                                                            lblPersonalLast.ForeColor = If(ok, Color.FromArgb(45, 90, 140), Color.FromArgb(150, 150, 150))
                                                                                        End Sub))
                                                      Catch : End Try
                                                  End Sub) With {.IsBackground = True}
            ' Any exception before the start, for example while reading settings, is ignored, and
            ' the label stays at its placeholder.
            th.Start()
        Catch : End Try
    End Sub

    ''' <summary>
    ''' Lets the user pick one backup slot and confirm, then downloads it on a worker task. On the
    ''' UI thread it checks the file size, copies the current database into the backup folder, and
    ''' overwrites it with the download. Finally it either reloads the open HomeForm or restarts the
    ''' program.
    ''' </summary>
    Private Sub OnPersonalDownload()
        If Not AppSettings.서버자료허용() Then Return
        Dim cityP As String = AppSettings.gCity, schoolP As String = AppSettings.gSchool
        Dim baseSlot As String = BackupSlot()

        ' Each entry is a (display text, slot name) pair.
        Dim slotOpts As New List(Of Tuple(Of String, String))
        Dim dbLs As DataTable = EduApiClient.ListDbSlots(cityP, schoolP, AppSettings.gYear, baseSlot)
        If dbLs IsNot Nothing Then
            Dim oldRow As Tuple(Of String, String) = Nothing
            For Each rr As DataRow In dbLs.Rows
                Dim rs As String = rr("slot").ToString()
                Dim rtime As String = String.Format("{0}  ({1:0.0}MB)", ShortTime(rr("time").ToString()), CLng(rr("size")) / (1024 * 1024))
                ' The exact base slot is kept aside and added last as "(이전 백업)". Slots with the
                ' upload or online prefixes are listed in server order. Other slots are ignored.
                If rs = baseSlot Then
                    oldRow = Tuple.Create("(이전 백업)  " & rtime, rs)
                ElseIf rs.StartsWith(baseSlot & "-업로드-") Then
                    slotOpts.Add(Tuple.Create("업로드  " & rtime, rs))
                ElseIf rs.StartsWith(baseSlot & "-온라인-") Then
                    slotOpts.Add(Tuple.Create("온라인(자동)  " & rtime, rs))
                End If

            Next
            ' The base-slot entry goes to the end of the list, after the prefixed slots.
            If oldRow IsNot Nothing Then slotOpts.Add(oldRow)
        End If
        Dim pickedSlot As String
        ' With no listed slots, the base slot is tried directly. GetDbInfo then decides whether it
        ' exists.
        If slotOpts.Count > 0 Then
            Dim si As Integer = PickFromList("개인자료(DB) 보관본 선택", "복원할 보관본을 선택하세요. (최신순)",
                                             slotOpts.Select(Function(t) t.Item1).ToList())
            If si < 0 Then Return
            pickedSlot = slotOpts(si).Item2
        Else
            pickedSlot = baseSlot
        End If

        ' Item1 is the backup time, Item2 the size in bytes, and Item3 is passed to
        ' DownloadDbFile. Nothing means no backup on the server.
        Dim info As Tuple(Of String, Long, String) = EduApiClient.GetDbInfo(cityP, schoolP, pickedSlot, AppSettings.gYear)
        If info Is Nothing Then
            EduMsg.Show("서버에 올려둔 개인자료(DB) 백업이 없습니다." & Environment.NewLine &
                               "먼저 [자료 올리기]에서 개인자료를 올리세요.", "개인자료 복원",
                               MessageBoxButtons.OK, MessageBoxIcon.Information) : Return
        End If
        ' Shows the server time and size, and warns that the local data will be backed up and
        ' replaced.
        Dim won As String = String.Format("서버 백업 시각: {0}  ({1:0.0}MB)",
                                          info.Item1, info.Item2 / (1024 * 1024)) &
                            Environment.NewLine & Environment.NewLine &
                            "지금 받으면 이 PC의 현재 자료는 자동 백업된 뒤 서버 백업으로 교체됩니다." & Environment.NewLine &
                            "받은 뒤 프로그램이 다시 시작됩니다. 진행할까요?"
        If EduMsg.Show(won, "개인자료(DB) 복원",
                           MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "개인자료(DB) 받는 중..."
        ' The download runs off the UI thread. Every UI change below goes through BeginInvoke.
        Task.Run(Sub()
                     ' The temporary file is named from the year and placed under the base path.
                     ' An existing file of that name is overwritten by the download.
                     Dim tempPath As String = System.IO.Path.Combine(AppSettings.GetBasePath(),
                                  "프로그램자료", "Temp", "EasyEdu" & AppSettings.gYear & "_download.db")
                     Try : System.IO.Directory.CreateDirectory(
                               System.IO.Path.GetDirectoryName(tempPath)) : Catch : End Try
                     ' Progress callback from DownloadDbFile. It percolates a percentage to the
                     ' label on the UI thread.
                     Dim onProg As Action(Of Long, Long) = Sub(got As Long, total As Long)
                                                               Try
                                                                   Me.BeginInvoke(
                                                                       CType(Sub()
                                                                                 ' Integer percent: 3000000 of 12000000 bytes gives
                                                                                 ' 25. An unknown total of 0 shows 0.
                                                                                 Dim pct As Integer = If(total > 0, CInt(got * 100 \ total), 0)
                                                                                 If lblPersonalLast IsNot Nothing Then
                                                                                     lblPersonalLast.Text = "개인자료(DB) 받는 중...  " & pct & "%"
                                                                                 End If
                                                                             End Sub, UiCallback))
                                                               Catch : End Try
                                                           End Sub
                     ' Blocks the worker until the download finishes or fails.
                     Dim ok As Boolean = EduApiClient.DownloadDbFile(info.Item3, tempPath, onProg)
                     ' All checks and the file swap run on the UI thread, so dialogs can be shown
                     ' and forms closed.
                     Me.BeginInvoke(New UiCallback(Sub()
                                        ' A failed call or a missing file stops here, before the
                                        ' current database is touched.
                                        If Not ok OrElse Not System.IO.File.Exists(tempPath) Then
                                            If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "받기 실패"
                                            EduMsg.Show("받기에 실패했습니다. 잠시 후 다시 시도하세요.", "오류",
                                            MessageBoxButtons.OK, MessageBoxIcon.Error) : Return
                                        End If
                                        ' The size check applies only when the server reported a
                                        ' positive size. A mismatch deletes the temporary file.
                                        If info.Item2 > 0 AndAlso
                                       New System.IO.FileInfo(tempPath).Length <> info.Item2 Then
                                            Try : System.IO.File.Delete(tempPath) : Catch : End Try
                                            If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "받기 손상"
                                            EduMsg.Show("받은 파일이 손상되었습니다(크기 불일치). 다시 시도하세요.", "오류",
                                            MessageBoxButtons.OK, MessageBoxIcon.Error) : Return
                                        End If


                                        ' Uses the live database path when EasyEduDb exposes one,
                                        ' and the default file path otherwise.
                                        Dim dbPath As String = DbFilePath()
                                        ' Starts True so that a missing current database does not
                                        ' block the restore, because there is nothing to back up.
                                        ' It is set False just before a copy that might fail.
                                        Dim backupOk As Boolean = True
                                        Try
                                            Dim bkDir As String
                                            ' Falls back to a "DB백업" folder next to the database
                                            ' when GetBackupDir throws.
                                            Try : bkDir = EasyEduDb.GetBackupDir()
                                            Catch : bkDir = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(dbPath), "DB백업") : End Try
                                            System.IO.Directory.CreateDirectory(bkDir)
                                            ' The backup file name carries the year and a
                                            ' second-resolution timestamp, so repeated restores do
                                            ' not overwrite each other.
                                            If System.IO.File.Exists(dbPath) Then
                                                backupOk = False
                                                Dim stamp As String = DateTime.Now.ToString("yyyyMMdd_HHmmss")
                                                System.IO.File.Copy(dbPath,
                                System.IO.Path.Combine(bkDir, "EasyEdu" & AppSettings.gYear & "_받기전_" & stamp & ".db"), True)
                                                backupOk = True
                                            End If
                                        Catch
                                            backupOk = False
                                        End Try
                                        ' If the backup fails, the restore stops. The temporary
                                        ' file is deleted and the current database stays as it
                                        ' was.
                                        If Not backupOk Then
                                            Try : System.IO.File.Delete(tempPath) : Catch : End Try
                                            If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "백업 실패 — 받기 중단"
                                            EduMsg.Show("현재 자료 백업에 실패해 받기를 멈췄습니다." & Environment.NewLine &
                              "다른 창을 모두 닫고 다시 시도하세요.", "받기 중단",
                                            MessageBoxButtons.OK, MessageBoxIcon.Warning) : Return
                                        End If

                                        ' swapOk becomes True only after the copy over the live
                                        ' file has succeeded.
                                        Dim swapOk As Boolean = False
                                        Try
                                            ' Clears pooled SQLite connections so that idle pooled
                                            ' handles are released before the file is overwritten.
                                            Try : System.Data.SQLite.SQLiteConnection.ClearAllPools() : Catch : End Try
                                            ' Overwrites the live database in place. A file still
                                            ' held by another connection throws, and the restore
                                            ' then reports "in use".
                                            System.IO.File.Copy(tempPath, dbPath, True)
                                            swapOk = True
                                            Try : System.IO.File.Delete(tempPath) : Catch : End Try
                                        Catch ex As Exception
                                            If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "교체 실패(사용 중)"
                                            EduMsg.Show("DB 교체에 실패했습니다(파일 사용 중)." & Environment.NewLine &
                                    "다른 창을 모두 닫고 다시 시도하세요." & Environment.NewLine & ex.Message, "오류",
                                    MessageBoxButtons.OK, MessageBoxIcon.Error) : Return
                                        End Try
                                        ' If a HomeForm is open, the new data is applied without
                                        ' restarting. Otherwise the program restarts.
                                        If swapOk Then
                                            Dim home As HomeForm = Nothing
                                            ' Finds the first open HomeForm. Application.OpenForms
                                            ' is copied through OfType.
                                            Try : home = System.Linq.Enumerable.OfType(Of HomeForm)(Application.OpenForms).FirstOrDefault() : Catch : End Try
                                            If home IsNot Nothing AndAlso Not home.IsDisposed Then
                                                Dim closed As Integer = 0
                                                Try
                                                    For Each f As Form In System.Linq.Enumerable.Cast(Of Form)(Application.OpenForms).ToArray()
                                                        ' Closes every other open form except this dialog,
                                                        ' its owner and the HomeForm. ToArray takes a
                                                        ' snapshot first, because closing forms changes
                                                        ' OpenForms during the loop.
                                                        If f Is Me OrElse f Is Me.Owner OrElse f Is home OrElse f.IsDisposed Then Continue For
                                                        Try : f.Close() : closed += 1 : Catch : End Try
                                                    Next
                                                Catch : End Try
                                                ' Asks the home form to reload from the replaced
                                                ' database. A failure is ignored, and the success
                                                ' message still appears.
                                                Try : home.자료다시읽기() : Catch : End Try
                                                If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "받음 · 적용됨 " & DateTime.Now.ToString("HH:mm")
                                                EduMsg.Show("개인자료(DB)를 받아 적용했습니다." & Environment.NewLine &
            If(closed > 0, "열려 있던 다른 창 " & closed & "개는 닫았습니다 — 다시 여시면 새 자료로 보입니다.",
                                                              "다른 창을 여시면 새 자료로 보입니다."), "완료",
            MessageBoxButtons.OK, MessageBoxIcon.Information)
                                            Else
                                                ' Without a HomeForm the program restarts after the
                                                ' user acknowledges the message.
                                                If lblPersonalLast IsNot Nothing Then lblPersonalLast.Text = "받음 — 다시 시작합니다"
                                                EduMsg.Show("개인자료(DB)를 받았습니다." & Environment.NewLine &
                                    "적용을 위해 프로그램을 다시 시작합니다.", "완료",
                                    MessageBoxButtons.OK, MessageBoxIcon.Information)
                                                Me.안전재시작()
                                            End If
                                        End If
                                    End Sub))
                 End Sub)
    End Sub

    ''' <summary>
    ''' Starts a new copy of the running executable with the same command-line arguments, then ends
    ''' this process with exit code 0. The process ends even if starting the new copy failed, and
    ''' FormClosing handlers such as the position save do not run.
    ''' </summary>
    Private Sub 안전재시작()
        Try
            Dim exe As String = Application.ExecutablePath

            Dim sep As String = " "
            ' Skips argument 0, the executable itself, and re-quotes arguments that contain
            ' spaces. For example, -x and a b become: -x "a b".
            Dim passthru As String = String.Join(sep, Environment.GetCommandLineArgs().Skip(1).Select(Function(g) If(g.Contains(" "), """" & g & """", g)))
            Process.Start(New ProcessStartInfo(exe, passthru) With {
                .WorkingDirectory = System.IO.Path.GetDirectoryName(exe), .UseShellExecute = True})

        Catch
        End Try
        ' Ends the process immediately, so no cleanup or close events of open forms run after this
        ' line.
        Environment.Exit(0)
    End Sub

    ''' <summary>
    ''' Returns EasyEduDb.DbPath when it is set and readable. Otherwise it builds the default
    ''' per-year file path under the base folder.
    ''' </summary>
    Private Function DbFilePath() As String
        Try
            If Not String.IsNullOrEmpty(EasyEduDb.DbPath) Then Return EasyEduDb.DbPath
        Catch : End Try
        Return System.IO.Path.Combine(AppSettings.GetBasePath(), "0내자료", "EasyEdu" & AppSettings.gYear & "_My.db")
    End Function

    ''' <summary>
    ''' Slot name built from year, grade, class and teacher joined by "-". Year Y, grade 3, class 2
    ''' and teacher T give "Y-3-2-T". A Nothing teacher leaves a trailing "-".
    ''' </summary>
    Private Function BackupSlot() As String
        Return AppSettings.gYear & "-" & AppSettings.gHaknyun & "-" & AppSettings.gBan & "-" & AppSettings.gTeacher
    End Function

    ''' <summary>
    ''' Reformats a parseable timestamp as month and day without leading zeros, then a 24-hour time.
    ''' The quoted slash keeps "/" regardless of the culture's date separator. Unparsable text is
    ''' returned unchanged.
    ''' </summary>
    Private Function ShortTime(t As String) As String
        Dim dd As DateTime
        If DateTime.TryParse(t, dd) Then Return dd.ToString("M'/'d HH:mm")
        Return t
    End Function

    ''' <summary>
    ''' State of the single shared progress window. ReceiveJindoCore tests progForm to tell whether
    ''' it runs inside an outer progress loop.
    ''' </summary>
    Private progForm As Form = Nothing
    Private progLabel As Label = Nothing
    Private progBar As ProgressBar = Nothing
    ''' <summary>
    ''' Opens a small non-modal progress window owned by this form and disables this form until
    ''' ProgClose.
    ''' </summary>
    Private Sub ProgOpen(title As String, maxSteps As Integer)
        ' Closes any window still open, so only one exists at a time.
        ProgClose()
        progForm = New Form() With {
            .Text = title, .FormBorderStyle = FormBorderStyle.FixedDialog,
            .StartPosition = FormStartPosition.CenterParent,
            .ClientSize = New Size(460, 96), .MaximizeBox = False, .MinimizeBox = False,
            .ControlBox = False, .ShowInTaskbar = False, .Font = New Font("맑은 고딕", 10.0!)}
        progLabel = New Label() With {.AutoSize = False, .Location = New Point(18, 16),
            .Size = New Size(424, 24), .Text = "준비 중...", .ForeColor = Color.FromArgb(45, 55, 72)}
        ' Maximum is at least 1, so zero steps does not produce an invalid range.
        progBar = New ProgressBar() With {.Location = New Point(18, 48), .Size = New Size(424, 22),
            .Minimum = 0, .Maximum = Math.Max(1, maxSteps), .Value = 0, .Style = ProgressBarStyle.Continuous}
        progForm.Controls.AddRange(New Control() {progLabel, progBar})
        ' This form is disabled instead of showing the window modally, because the work continues
        ' synchronously on this same thread.
        Me.Enabled = False
        progForm.Show(Me) : progForm.Refresh()
    End Sub
    ''' <summary>
    ''' Updates the label and, when done is 0 or more, the bar, clamped to Maximum. A value of -1
    ''' leaves the bar unchanged. It does nothing when no window is open.
    ''' </summary>
    Private Sub ProgStep(text As String, Optional done As Integer = -1)
        If progForm Is Nothing Then Return
        progLabel.Text = text
        If done >= 0 Then progBar.Value = Math.Min(progBar.Maximum, done)
        ' DoEvents lets the label repaint and pending messages run between steps of the
        ' synchronous work.
        progLabel.Refresh() : Application.DoEvents()
    End Sub
    ''' <summary>
    ''' Re-enables this form and releases the window. It does nothing if none is open, so nested or
    ''' repeated calls are harmless.
    ''' </summary>
    Private Sub ProgClose()
        If progForm Is Nothing Then Return
        Me.Enabled = True
        Try : progForm.Close() : progForm.Dispose() : Catch : End Try
        progForm = Nothing : progLabel = Nothing : progBar = Nothing
    End Sub

    ''' <summary>
    ''' Shows a modal list and returns the chosen zero-based index, or -1 for an empty list, cancel
    ''' or no selection. The first item is preselected.
    ''' </summary>
    Private Function PickFromList(title As String, guide As String, items As List(Of String)) As Integer
        ' An empty list returns -1 without showing a dialog. Callers treat that the same as
        ' cancel.
        If items Is Nothing OrElse items.Count = 0 Then Return -1
        Using dlg = New DevExpress.XtraEditors.XtraForm()
            dlg.Text = title
            dlg.StartPosition = FormStartPosition.CenterParent
            dlg.FormBorderStyle = FormBorderStyle.FixedDialog
            dlg.MinimizeBox = False : dlg.MaximizeBox = False : dlg.ShowInTaskbar = False
            dlg.ClientSize = New Size(480, 372)
            dlg.Font = New Font("맑은 고딕", 9.5!)
            Dim lbl As New Label() With {.Text = guide, .Font = New Font("맑은 고딕", 9.5!),
                                         .AutoSize = False, .Size = New Size(452, 40),
                                         .Location = New Point(14, 10)}
            dlg.Controls.Add(lbl)
            Dim lb As New ListBox() With {.Location = New Point(14, 56), .Size = New Size(452, 250),
                                          .Font = New Font("맑은 고딕", 10.0!),
                                          .ItemHeight = 26, .IntegralHeight = False}
            For Each s In items : lb.Items.Add(s) : Next
            ' Preselecting item 0 means OK without a click still returns 0.
            lb.SelectedIndex = 0
            dlg.Controls.Add(lb)
            Dim ok = New DevExpress.XtraEditors.SimpleButton() With {.Text = "선택"}
            ok.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
            ok.Size = New Size(96, 34) : ok.Location = New Point(268, 322) : ok.DialogResult = DialogResult.OK
            ok.Appearance.BackColor = clrRecv : ok.Appearance.ForeColor = Color.White
            ok.Appearance.Options.UseBackColor = True : ok.Appearance.Options.UseForeColor = True
            Dim cancel = New DevExpress.XtraEditors.SimpleButton() With {.Text = "취소"}
            cancel.Font = New Font("맑은 고딕", 9.5!)
            cancel.Size = New Size(84, 34) : cancel.Location = New Point(380, 322) : cancel.DialogResult = DialogResult.Cancel
            cancel.Appearance.BackColor = Color.FromArgb(255, 165, 0) : cancel.Appearance.ForeColor = Color.White
            cancel.Appearance.Options.UseBackColor = True : cancel.Appearance.Options.UseForeColor = True
            dlg.Controls.AddRange(New Control() {ok, cancel})
            dlg.AcceptButton = ok : dlg.CancelButton = cancel
            ' A double-click accepts the current item, just like the OK button.
            AddHandler lb.DoubleClick, Sub() dlg.DialogResult = DialogResult.OK
            ' The index is read before Using disposes the dialog.
            If dlg.ShowDialog(Me) = DialogResult.OK AndAlso lb.SelectedIndex >= 0 Then Return lb.SelectedIndex
            Return -1
        End Using
    End Function

    ''' <summary>
    ''' Adds a 38-pixel header strip to bodyPanel at (x, y) and returns y + 38 for the next element.
    ''' The strip paints a vertical gradient from c to a 10% darker shade, with the title in white
    ''' and the subtitle after it.
    ''' </summary>
    Private Function AddGradHeader(x As Integer, y As Integer, w As Integer, title As String, subtitle As String, c As Color) As Integer
        Dim hh = 38
        Dim strip As New Panel() With {.Size = New Size(w, hh), .Location = New Point(x, y), .BackColor = c}
        ' The darker end of the gradient is computed once here and captured by the Paint handler.
        Dim c2 As Color = ControlPaint.Dark(c, 0.1F)
        AddHandler strip.Paint, Sub(s, e)
                                    Using g2 As New LinearGradientBrush(New Rectangle(0, 0, w, hh), c, c2, LinearGradientMode.Vertical)
                                        e.Graphics.FillRectangle(g2, 0, 0, w, hh)
                                    End Using
                                    e.Graphics.TextRenderingHint = System.Drawing.Text.TextRenderingHint.ClearTypeGridFit
                                    Using f1 = New Font("맑은 고딕", 12.5!, FontStyle.Bold)
                                        e.Graphics.DrawString(title, f1, Brushes.White, 15, 9)
                                        ' The subtitle starts at the measured title width plus 20.
                                        ' Because the title starts at x 15, this leaves about a
                                        ' 5-pixel gap after the title.
                                        Dim w1 = e.Graphics.MeasureString(title, f1).Width
                                        If subtitle <> "" Then
                                            Using f2 = New Font("맑은 고딕", 9.0!)
                                                Using b = New SolidBrush(Color.FromArgb(225, 238, 248))
                                                    ' The subtitle is drawn 6 pixels lower than the
                                                    ' title, at y 15 instead of 9, in the smaller font.
                                                    e.Graphics.DrawString(subtitle, f2, b, 20 + w1, 15)
                                                End Using
                                            End Using
                                        End If
                                    End Using
                                End Sub
        ' Rounds only the two top corners with 12-pixel arcs. The bottom edge is a straight line,
        ' so the strip sits flush on the card below it.
        Try
            Dim gp As New GraphicsPath()
            Dim rh As Integer = 12
            gp.AddArc(0, 0, rh, rh, 180, 90)
            gp.AddArc(w - rh, 0, rh, rh, 270, 90)
            gp.AddLine(w, hh, 0, hh)
            gp.CloseFigure()
            strip.Region = New System.Drawing.Region(gp)
        Catch
        End Try
        bodyPanel.Controls.Add(strip)
        strip.BringToFront()
        ' The caller places the card 8 pixels below this returned value.
        Return y + hh
    End Function

    ''' <summary>
    ''' Replaces a GroupBox with a white rounded Panel of the same bounds and moves all of its child
    ''' controls into it. The group's position and size must be final before this runs.
    ''' </summary>
    Private Function MakeCardFromGroup(grp As GroupBox) As Panel
        Dim gb = grp.Bounds
        Dim titleColor As Color = grp.ForeColor
        Dim card As New Panel() With {
            .Size = gb.Size, .Location = gb.Location,
            .BackColor = Color.White}
        ' Iterates a copy of the collection, because removing controls from grp.Controls while
        ' iterating it directly would skip items.
        For Each ctl As Control In grp.Controls.Cast(Of Control)().ToArray()
            grp.Controls.Remove(ctl)
            card.Controls.Add(ctl)
        Next
        RoundPanel(card, 12)
        ' Draws the thin border inside the rounded region on every repaint.
        AddHandler card.Paint, Sub(s, e) DrawRoundBorder(e.Graphics, card.ClientRectangle, 12, Color.FromArgb(226, 232, 239))
        Dim par As Control = grp.Parent
        ' Removes the emptied GroupBox so that only the card remains in the layout.
        If par IsNot Nothing Then par.Controls.Remove(grp)
        bodyPanel.Controls.Add(card)
        Return card
    End Function

    ''' <summary>
    ''' Creates a button of size BTN_W by BTN_H anchored to the card's bottom-right corner: x =
    ''' cardW - 18 - BTN_W and y = cardBottom - BTN_H - 14. Styling failures leave a plain button,
    ''' and the click invokes onClick.
    ''' </summary>
    Private Function MakeReceiveBtn(text As String, color As Color, cardW As Integer, cardBottom As Integer, onClick As Action) As Button
        Dim b As New Button() With {
            .Text = text, .Size = New Size(BTN_W, BTN_H),
            .Location = New Point(cardW - 18 - BTN_W, cardBottom - BTN_H - 14),
            .Font = New Font("맑은 고딕", 10.0!, FontStyle.Bold),
            .Cursor = Cursors.Hand}
        ' Styling failures are ignored, so the button keeps its plain look.
        Try : EasyEduDesign.ApplyPremiumButton(b, color, 12, Nothing) : Catch : End Try
        AddHandler b.Click, Sub() onClick.Invoke()
        Return b
    End Function

    ''' <summary>
    ''' Labels registered per share key by AddMetaBelow. RefreshSchoolMetas rewrites their text and
    ''' colour after a receive.
    ''' </summary>
    Private schoolMetaLabels As New Dictionary(Of String, Label)

    ''' <summary>
    ''' Adds a small share-status label at (x, y) in parent, grey when there is no share and blue
    ''' otherwise. A non-empty key registers the label for later refresh, replacing any label
    ''' already held for that key.
    ''' </summary>
    Private Sub AddMetaBelow(parent As Control, key As String, x As Integer, y As Integer)
        Dim isNo As Boolean = True
        Dim t As String = ShareMetaText(key, isNo)
        Dim ml As New Label() With {
            .Text = t, .Font = New Font("맑은 고딕", 8.5!),
            .ForeColor = If(isNo, Color.FromArgb(160, 160, 160), Color.FromArgb(58, 110, 165)),
            .AutoSize = True, .Location = New Point(x, y)}
        parent.Controls.Add(ml)
        ' An empty key creates a label that is never refreshed.
        If key <> "" Then schoolMetaLabels(key) = ml
    End Sub

    ''' <summary>
    ''' Returns the newest upload stamp across the given keys together with that share's sharer
    ''' label. Keys without a share, or with unparsable stamps, are skipped. With no usable stamp it
    ''' returns the "없음" text.
    ''' </summary>
    Private Function 갈래최종글(keys As String()) As String
        Dim newest As DateTime = DateTime.MinValue
        Dim who As String = ""
        Try
            For Each k In keys
                Dim si = SchoolShareState.GetShareInfo(k)
                If Not si.HasShare Then Continue For
                Dim tm As DateTime
                ' A later stamp replaces both the time and the sharer, so the sharer shown always
                ' belongs to the newest stamp.
                If DateTime.TryParse(If(si.Stamp, "").Trim(), tm) AndAlso tm > newest Then
                    newest = tm
                    who = SchoolShareState.SharerLabel(If(si.Sharer, ""))
                End If
            Next
        Catch
        End Try
        ' This also covers the case where GetShareInfo threw before any stamp was found.
        If newest = DateTime.MinValue Then Return "최종 업로드: 없음"
        Return String.Format("최종 업로드: {0:yyyy-MM-dd HH:mm}", newest) &
               If(who <> "", "   올린이 " & who, "")
    End Function
    ''' <summary>
    ''' Builds the status text for one key and reports through isNo whether a share was found. A
    ''' missing share, an empty key or an exception all give "공유본 없음" with isNo True.
    ''' </summary>
    Private Function ShareMetaText(key As String, ByRef isNo As Boolean) As String
        isNo = True
        Dim txt As String = "공유본 없음"
        Try
            If key <> "" Then
                Dim si = SchoolShareState.GetShareInfo(key)
                If si.HasShare Then
                    Dim who As String = If(si.Sharer <> "", SchoolShareState.SharerLabel(si.Sharer), "공유됨")
                    Dim st As String = If(si.Stamp, "")
                    ' Keeps only the first 10 characters of the stamp. A shorter stamp is used as
                    ' it is.
                    If st.Length >= 10 Then st = st.Substring(0, 10)
                    txt = st & "   올린이 " & who & If(si.Force, " · 즉시", "")
                    isNo = False
                End If
            End If
        Catch
        End Try
        Return txt
    End Function

    ''' <summary>
    ''' Refreshes the banner and every label registered in schoolMetaLabels. Each part has its own
    ''' Try, so a banner failure does not block the labels.
    ''' </summary>
    Private Sub RefreshSchoolMetas()
        Try : UpdateBannerText() : Catch : End Try
        Try
            For Each kv In schoolMetaLabels
                Dim isNo As Boolean = True
                kv.Value.Text = ShareMetaText(kv.Key, isNo)
                kv.Value.ForeColor = If(isNo, Color.FromArgb(160, 160, 160), Color.FromArgb(58, 110, 165))
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Clips a control to a rounded rectangle. The diameter is 2r but never more than the smaller
    ''' side: a 900x136 card with r = 12 uses 24.
    ''' </summary>
    Private Shared Sub RoundPanel(c As Control, r As Integer)
        Try
            If c.Width <= 4 OrElse c.Height <= 4 Then Return
            ' Controls of 4 pixels or less in either direction are left unclipped.
            Dim d As Integer = Math.Min(r * 2, Math.Min(c.Width, c.Height))
            Dim gp As New GraphicsPath()
            gp.AddArc(0, 0, d, d, 180, 90)
            gp.AddArc(c.Width - d - 1, 0, d, d, 270, 90)
            gp.AddArc(c.Width - d - 1, c.Height - d - 1, d, d, 0, 90)
            gp.AddArc(0, c.Height - d - 1, d, d, 90, 90)
            gp.CloseFigure()
            c.Region = New System.Drawing.Region(gp)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Strokes a rounded outline inset by 2 pixels on the right and bottom, so that the 1-pixel pen
    ''' stays inside the region that RoundPanel clipped with a 1-pixel inset.
    ''' </summary>
    Private Shared Sub DrawRoundBorder(g As Graphics, rect As Rectangle, r As Integer, col As Color)
        Try
            g.SmoothingMode = SmoothingMode.AntiAlias
            Dim d As Integer = r * 2
            Using gp As New GraphicsPath()
            gp.AddArc(0, 0, d, d, 180, 90)
            ' Unlike RoundPanel, the diameter here is not clamped to the rectangle size.
            gp.AddArc(rect.Width - d - 2, 0, d, d, 270, 90)
            gp.AddArc(rect.Width - d - 2, rect.Height - d - 2, d, d, 0, 90)
            gp.AddArc(0, rect.Height - d - 2, d, d, 90, 90)
            gp.CloseFigure()
            Using p As New Pen(col, 1.0F)
                g.DrawPath(p, gp)
            End Using
            End Using
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Filled by DetectIdentity. myGubun keeps its "담임" default when no id or no database row is
    ''' found.
    ''' </summary>
    Private myId As String = ""
    Private myGubun As String = "담임"
    ''' <summary>
    ''' Reads the user id and looks up its "구분" value in the local database. A "담임" result for an id
    ''' starting with "비-" is changed to "비교과".
    ''' </summary>
    Private Sub DetectIdentity()
        Try
            myId = AppSettings.MyId() : If myId Is Nothing Then myId = ""
            myId = myId.Trim()
            If myId <> "" Then
                Try
                    Dim r = EasyEduDb.Get학반ById(myId)
                    If r IsNot Nothing Then myGubun = r("구분").ToString()
                Catch
                End Try
                ' Applies after the database lookup, so it also covers ids with no matching row.
                If myGubun = "담임" AndAlso myId.StartsWith("비-") Then myGubun = "비교과"
            End If
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Returns "" for a Nothing dictionary or a missing key, so callers can pass values straight
    ''' into save calls without null checks.
    ''' </summary>
    Private Shared Function ItemGet(d As Dictionary(Of String, String), k As String) As String
        If d IsNot Nothing AndAlso d.ContainsKey(k) Then Return d(k)
        Return ""
    End Function

    ''' <summary>
    ''' Returns 0 when parsing fails. That makes non-numeric class names sort first and marks
    ''' unparsable grades as 0.
    ''' </summary>
    Private Shared Function IntOf(s As String) As Integer
        Dim v As Integer = 0
        Integer.TryParse(s, v)
        Return v
    End Function

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Applies the stored position only when the window would fit within the primary screen's
    ''' working area, allowing 50 pixels of overhang on the right and bottom. Otherwise the
    ''' designer's start position is kept. A registry read or conversion error is ignored.
    ''' </summary>
    Private Sub LoadFormPosition()
        Try
            Dim x = Microsoft.Win32.Registry.GetValue(REG_KEY, "X", Nothing)
            Dim y = Microsoft.Win32.Registry.GetValue(REG_KEY, "Y", Nothing)
            If x IsNot Nothing AndAlso y IsNot Nothing Then
                Dim workArea = Screen.PrimaryScreen.WorkingArea
                Dim itemX As Integer = CInt(x)
                Dim itemY As Integer = CInt(y)
                ' The check uses the current Width and Height, before BuildBody resizes the
                ' window.
                If itemX >= workArea.Left AndAlso
                   itemX + Me.Width <= workArea.Right + 50 AndAlso
                   itemY >= workArea.Top AndAlso
                   itemY + Me.Height <= workArea.Bottom + 50 Then
                    Me.StartPosition = FormStartPosition.Manual
                    Me.Location = New Point(itemX, itemY)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Saves the window location as two DWORD values when the form closes. Failures are ignored,
    ''' and a process ended through 안전재시작 does not reach this handler.
    ''' </summary>
    Private Sub DataShareDownloadForm_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        Try
            Microsoft.Win32.Registry.SetValue(REG_KEY, "X", Me.Location.X, Microsoft.Win32.RegistryValueKind.DWord)
            Microsoft.Win32.Registry.SetValue(REG_KEY, "Y", Me.Location.Y, Microsoft.Win32.RegistryValueKind.DWord)
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
