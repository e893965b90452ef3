' Builds the home form's school-share notices, the notice list and the schedule board, and routes
' menu actions to other forms. CheckSharesAsync sorts new shares on a background task: it applies
' auto-apply items at once and keeps the rest for a manual receive. It then posts both lists to
' the UI thread in shareAlertKeys and shareAutoNames and calls RenderNotices. Each card's button
' clears its own state field and re-renders. PopulateSchedules rebuilds the schedule group one row
' per item through AddSched, which queues each row's first layout in deferredLayouts;
' PopulateSchedules runs that queue after every row is added.
Imports DevExpress.WindowsMailClient.Win.Services
Namespace Forms
Partial Public Class HomeForm
    Inherits EduXtraForm

#Region " 필드 "
    ' 학교 공유본 알림: CheckSharesAsync 결과로 채워지고, 받거나 확인하면 비워집니다.
    ' 담당자 '즉시 적용'으로 자동 반영된 항목(일회성 확인 카드).
    ' AddSched 에서 만든 행의 첫 배치를 PopulateSchedules 끝으로 미루기 위한 큐.

#End Region

    ''' <summary>
    ''' Returns at once and does the work on a thread-pool task, so callers cannot rely on the
    ''' notice fields being set when it returns. Every SchoolShareState call here runs off the UI
    ''' thread.
    ''' </summary>
    Private Sub CheckSharesAsync()
        Task.Run(Sub()
                     Dim receiveKeys As New List(Of String)    ' [받기] 필요 항목(새 판/갱신)
                     Dim autoNames As New List(Of String)      ' '즉시 적용'으로 자동 반영된 항목
                     Try
                         ' kv.Value is the auto-apply flag. "sisu" always goes to the manual list,
                         ' even when flagged. For {sisu: True, x: True, y: False}, receiveKeys
                         ' becomes [sisu, y], and x is applied now.
                         For Each kv In SchoolShareState.NewShares()
                             If kv.Key = "schoolhangsa" Then
                                 ' 공유 이력에 옛 schoolhangsa 행이 남아 있어도 건너뜀 → '새 공유본'으로 안 뜸.
                                 Continue For
                             ElseIf kv.Key = "sisu" Then
                                 receiveKeys.Add(kv.Key)
                             ElseIf kv.Value Then
                                 ' '전체 즉시 적용'으로 공유 → 묻지 않고 DB에 자동 반영(조용히), 결과만 안내.
                                 Dim n As Integer = SchoolShareState.ReceiveToLocal(kv.Key)
                                 ' When ReceiveToLocal returns zero, the item goes into neither
                                 ' list, so no card names it.
                                 If n > 0 Then autoNames.Add(SchoolShareState.DisplayName(kv.Key))
                             Else
                                 receiveKeys.Add(kv.Key)       ' 수동: [받기] 버튼으로 확인 후 접수
                             End If
                         Next
                     Catch : End Try
                     Try
                         ' Both lists replace the previous fields as a whole, including when they
                         ' are empty. If BeginInvoke throws (for example, when the form has no
                         ' handle), the result is dropped.
                         BeginInvoke(New MethodInvoker(Sub()
                                                           shareAlertKeys = receiveKeys   ' 받을 항목이 있으면 카드 표시
                                                           shareAutoNames = autoNames     ' 자동 확인 카드
                                                           RenderNotices()
                                                       End Sub))
                     Catch : End Try
                 End Sub)
    End Sub

    ''' <summary> 학교 공유본이 '자동 반영'됐음을 알리는 일회성 확인 카드(클릭은 [확인]으로만). </summary>
    Private Function BuildAutoAppliedCard(names As List(Of String)) As Control
        ' The 60 px card is docked to the top. The border is drawn at Width-1 and Height-1 so that
        ' its right and bottom edges fall inside the client area.
        Dim pnl As New Panel With {.Dock = DockStyle.Top, .Height = 60, .BackColor = Color.FromArgb(235, 248, 240)}
        AddHandler pnl.Paint, Sub(p, ev)
                                  Using pen As New Pen(Color.FromArgb(190, 220, 205))
                                      ev.Graphics.DrawRectangle(pen, 0, 0, pnl.Width - 1, pnl.Height - 1)
                                  End Using
                              End Sub
        ' The icon takes x 14–48 and the text column starts at x 54. All positions are fixed
        ' pixels inside the card.
        Dim l1 = Lbl("✅", EF(14), Color.FromArgb(0, 150, 90), ContentAlignment.MiddleCenter)
        l1.SetBounds(14, 0, 34, 60) : pnl.Controls.Add(l1)
        Dim l2 = Lbl(String.Join("·", names) & " 학교 공유본이 자동 반영되었습니다", MF(10.5, True), Color.FromArgb(20, 110, 70), ContentAlignment.MiddleLeft)
        l2.SetBounds(54, 10, 360, 22) : pnl.Controls.Add(l2)
        Dim l3 = Lbl("담당자가 '전체 즉시 적용'으로 공유했습니다.", MF(8.5, False), Color.FromArgb(60, 120, 90), ContentAlignment.MiddleLeft)
        l3.SetBounds(54, 34, 360, 18) : pnl.Controls.Add(l3)
        Dim btn As New DevExpress.XtraEditors.SimpleButton With {.Text = "확인", .Font = MF(10, True), .Size = New Size(84, 36)}
        btn.Appearance.BackColor = Color.FromArgb(0, 150, 90) : btn.Appearance.ForeColor = cWhite
        btn.Appearance.Options.UseBackColor = True : btn.Appearance.Options.UseForeColor = True : btn.Appearance.Options.UseFont = True
        btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right : btn.Cursor = Cursors.Hand
        ' The card keeps no state of its own. Dismissing it clears shareAutoNames and re-renders,
        ' which drops the card.
        AddHandler btn.Click, Sub(s, ev) DismissAutoAppliedNotice()
        pnl.Controls.Add(btn)
        ' 버튼을 패널 우측·세로 가운데에 배치(초기화/리사이즈)
        Dim centerBtn As New LayoutTrigger(Sub() btn.Location = New Point(pnl.Width - btn.Width - 16, (pnl.Height - btn.Height) \ 2))
        AddHandler pnl.SizeChanged, Sub(p, ev) centerBtn.Invoke()
        centerBtn.Invoke()
        Return pnl
    End Function

    ''' <summary> 학교 공유본 갱신 알림 카드 — [지금 받기]로 받고 카드 해제. </summary>
    Private Function BuildShareAlertCard(keys As List(Of String)) As Control
        ' Display names are taken when the card is built. The same keys list is captured by the
        ' button handler, so [지금 받기] receives exactly the keys the card shows.
        Dim names As New List(Of String)
        For Each k In keys : names.Add(SchoolShareState.DisplayName(k)) : Next

        Dim pnl As New Panel With {.Dock = DockStyle.Top, .Height = 64, .BackColor = Color.FromArgb(253, 240, 240)}
        AddHandler pnl.Paint, Sub(p, ev)
                                  Using pen As New Pen(Color.FromArgb(225, 178, 178))
                                      ev.Graphics.DrawRectangle(pen, 0, 0, pnl.Width - 1, pnl.Height - 1)
                                  End Using
                              End Sub
        Dim l1 = Lbl("🔔", EF(15), Color.FromArgb(214, 68, 68), ContentAlignment.MiddleCenter)
        l1.SetBounds(14, 0, 34, 64) : pnl.Controls.Add(l1)
        Dim l2 = Lbl(String.Join("·", names) & " 학교 공유본이 갱신되었습니다", MF(10.5, True), Color.FromArgb(150, 40, 40), ContentAlignment.MiddleLeft)
        l2.SetBounds(54, 12, 360, 22) : pnl.Controls.Add(l2)
        Dim l3 = Lbl("[지금 받기]를 누르면 내 자료에 반영됩니다.", MF(8.5, False), Color.FromArgb(150, 90, 90), ContentAlignment.MiddleLeft)
        l3.SetBounds(54, 36, 360, 18) : pnl.Controls.Add(l3)

        Dim btn As New DevExpress.XtraEditors.SimpleButton With {.Text = "지금 받기", .Font = MF(10, True), .Size = New Size(110, 38)}
        btn.Appearance.BackColor = Color.FromArgb(214, 68, 68) : btn.Appearance.ForeColor = cWhite
        btn.Appearance.Options.UseBackColor = True : btn.Appearance.Options.UseForeColor = True : btn.Appearance.Options.UseFont = True
        btn.Anchor = AnchorStyles.Top Or AnchorStyles.Right : btn.Cursor = Cursors.Hand
        AddHandler btn.Click, Sub(s, ev) ReceiveSharesFromAlert(keys)
        pnl.Controls.Add(btn)
        ' On this 64 px card, the 38 px button sits at top (64-38)\2 = 13.
        Dim centerBtn As New LayoutTrigger(Sub() btn.Location = New Point(pnl.Width - btn.Width - 16, (pnl.Height - btn.Height) \ 2))
        AddHandler pnl.SizeChanged, Sub(p, ev) centerBtn.Invoke()
        centerBtn.Invoke()
        Return pnl
    End Function

    ''' <summary> 학교 공유본 받기 — 관리소에서 DB에 바로 반영, 끝나면 카드 해제 + 결과 안내. </summary>
    Private Sub ReceiveSharesFromAlert(keys As List(Of String))
        ' 받기 전에 '어디에서 어디가 어느 범위로 바뀌는지' 확인(UI 스레드).
        Dim names As New List(Of String)
        For Each k In keys : names.Add(SchoolShareState.DisplayName(k)) : Next
        Dim msg As String = "[" & String.Join(" · ", names) & "] 학교 공유본을 받아 반영합니다." & Environment.NewLine &
                            "지금 저장된 내용은 공유본으로 덮어써집니다."
        ' The scope line is added only when the keys include "hangsa".
        If keys.Contains("hangsa") Then msg &= Environment.NewLine & "· 학년행사: " & SchoolShareState.HangsaScopeText() & "가 바뀝니다."
        msg &= Environment.NewLine & Environment.NewLine & "받을까요?"
        ' Any answer other than Yes returns before any change, so the card stays.
        If Utils.EduMsg.Show(msg, "학교 공유본 받기", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> DialogResult.Yes Then Return

        Dim applied As Integer = 0
        Dim appliedNames As New List(Of String)
        Dim failed As Boolean = False
        ' Receiving runs synchronously on the UI thread. The Finally block restores the cursor
        ' even when a receive throws.
        Cursor = Cursors.WaitCursor
        Try
            ' An exception stops the loop. Keys before it are already applied, and the rest are
            ' not tried. For [a, b, c] with b throwing, a is written and c is skipped. Because the
            ' card stays, a retry sends all three keys again.
            For Each k In keys
                Dim n As Integer = SchoolShareState.ReceiveToLocal(k)
                ' In a single-line If, both statements after Then are conditional, so a zero count
                ' adds neither to the total nor to the names.
                If n > 0 Then applied += n : appliedNames.Add(SchoolShareState.DisplayName(k))
            Next
        Catch
            failed = True
        Finally
            Cursor = Cursors.Default
        End Try

        ' Unless a receive failed, the card is cleared even when nothing was applied. The same keys
        ' return only on the next CheckSharesAsync.
        If Not failed Then shareAlertKeys = Nothing    ' 카드 해제 후 재렌더
        RenderNotices()
        ' Failure takes priority over the count. Otherwise applied sums the returned counts, so 3
        ' + 2 shows "(5건)".
        If failed Then
            PrettyBox("일부 학교 공유본을 받지 못했습니다. [지금 받기]를 다시 눌러 주세요.", "받기", False)
        ElseIf applied > 0 Then
            PrettyBox(String.Join("·", appliedNames) & " 학교 공유본을 받아 반영했습니다. (" & applied & "건)", "받기 완료", False)
        Else
            PrettyBox("받을 새 공유본이 없거나 네트워크 오류입니다.", "받기", False)
        End If
    End Sub

    Private Sub LoadNoticesAsync()
        Task.Run(Sub()
                     ' Errors from EnsureTable are ignored so that both loads still run.
                     Try : NoticeWebApi.EnsureTable() : Catch : End Try
                     Dim eduList = NoticeWebApi.LoadEduNotices()
                     Dim schoolList = NoticeWebApi.LoadSchoolNotices()
                     Try : BeginInvoke(New MethodInvoker(Sub() PopulateNotices(schoolList, eduList))) : Catch : End Try
                 End Sub)
    End Sub

    ''' <summary>
    ''' The tag width is the bold 8.5 text width plus 18 px padding. The height is fixed at 22, and
    ''' a centred label fills the tag.
    ''' </summary>
    Private Function MakeTag(text As String, color As Color) As DevExpress.XtraEditors.PanelControl
        Dim t = SolidPanel(color) : RoundCtl(t, 6)
        Dim tw = MeasureText(text, 8.5F) + 18
        t.Size = New Size(tw, 22)
        Dim tl = Lbl(text, MF(8.5, True), cWhite, ContentAlignment.MiddleCenter)
        tl.SetBounds(0, 0, tw, 22)
        t.Controls.Add(tl)
        Return t
    End Function

#Region " 학사일정 (학사관리 연동) "
    ''' <summary> 학사관리의 제출·주요 일정(최근순)을 ‘전체 학사일정’ 박스에 채웁니다. </summary>
    Private Sub PopulateSchedules(items As List(Of String()))
        ' Returns quietly when the group is missing or disposed, or when GroupHost yields no host.
        If schedGroup Is Nothing OrElse schedGroup.IsDisposed Then Return
        Dim host = GroupHost(schedGroup)
        If host Is Nothing Then Return
        Try
            ' Disposes from the last child to the first. Disposing a child removes it from the
            ' collection, so a forward index would skip controls.
            For i As Integer = host.Controls.Count - 1 To 0 Step -1
                host.Controls(i).Dispose()
            Next
            host.Controls.Clear()
            If items Is Nothing OrElse items.Count = 0 Then
                Dim e = Lbl("  등록된 제출·주요 일정이 없습니다.", MF(9, False), cGray, ContentAlignment.MiddleLeft)
                e.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None : e.SetBounds(8, 8, 360, 24) : e.Dock = DockStyle.Top
                host.Controls.Add(e)
                schedGroup.Height = 78          ' 박스 헤더(약 40) + 안내 1줄(약 24)
            Else
                For Each m In items
                    ' Each item is a string array: [0] a month-day date, [1] a name and [2] "1"
                    ' for urgent. Missing positions default to empty or not urgent.
                    Dim mmdd = If(m.Length > 0, m(0).Trim(), "")
                    Dim nm = If(m.Length > 1, m(1).Trim(), "")
                    Dim urgent As Boolean = (m.Length > 2 AndAlso m(2).Trim() = "1")   ' 학사일정 ‘긴급 표시’ 여부
                    Dim dd As String = "", mm As String = "", dt As String = "", soon As Boolean = False
                    DdayInfo(mmdd, dd, mm, dt, soon)
                    ' An urgent item gets the red badge even when its date is more than 7 days
                    ' away or past.
                    AddSched(schedGroup, dd, mm, nm, dt, soon Or urgent)   ' 긴급 표시된 항목은 빨간 뱃지
                Next
                ' The group height follows the count: 3 items give 3*56+44 = 212 px.
                schedGroup.Height = items.Count * 56 + 44   ' 항목 56px × 건수 + 박스 헤더(약 40) + 여유(4)
            End If
            ' AddSched 에서 미뤄 둔 행의 첫 배치를 일괄 실행
            For Each a In deferredLayouts
                Try : a.Invoke() : Catch : End Try
            Next
            deferredLayouts.Clear()
            LayoutBoard()
        Catch : End Try
    End Sub

    ''' <summary> 'MM-dd'에서 날짜 표시와 D-day를 계산합니다. </summary>
    Private Sub DdayInfo(mmdd As String, ByRef dd As String, ByRef mm As String, ByRef dday As String, ByRef soon As Boolean)
        ' All outputs are reset first, so an early Return or a caught exception leaves empty
        ' strings and soon False.
        dd = "" : mm = "" : dday = "" : soon = False
        Try
            ' "." and "/" are turned into "-", so "3.15", "03/15" and "3-15" all give month 3, day
            ' 15. Extra parts are ignored.
            Dim p = mmdd.Replace(".", "-").Replace("/", "-").Split("-"c)
            If p.Length < 2 Then Return
            Dim mo = CInt(p(0).Trim()), dy = CInt(p(1).Trim())
            If mo < 1 OrElse mo > 12 OrElse dy < 1 OrElse dy > 31 Then Return
            ' The current year is always used. A day that does not exist in that month, such as
            ' 4-31, makes the Date constructor throw before dd and mm are set.
            Dim today = Date.Today, dt As New Date(today.Year, mo, dy)
            ' Example: today is 3/10. "3.15" gives diff 5, "D-5" and soon True. "3.20" gives
            ' "D-10" and soon False. "1.5" gives "지남".
            Dim diff = (dt - today).Days
            dd = dy.ToString() : mm = mo.ToString() & "월"
            If diff = 0 Then
                dday = "D-DAY"
            ElseIf diff > 0 Then
                dday = "D-" & diff.ToString()
            Else
                dday = "지남"
            End If
            soon = diff >= 0 AndAlso diff <= 7
        Catch : End Try
    End Sub

    ''' <summary>
    ''' The row height of 56 matches the per-item factor in the group height formula. The host is
    ''' not null-checked here; PopulateSchedules has already done so.
    ''' </summary>
    Private Sub AddSched(gc As DevExpress.XtraEditors.GroupControl, dd As String, mm As String, name As String, dday As String, soon As Boolean)
        Dim host = GroupHost(gc)
        Dim row = New Panel With {.Dock = DockStyle.Top, .Height = 56, .BackColor = cWhite}
        AddHandler row.Paint, Sub(p, e)
                                  Using pen As New Pen(Color.FromArgb(207, 216, 228))
                                      e.Graphics.DrawLine(pen, 0, row.Height - 1, row.Width, row.Height - 1)
                                  End Using
                              End Sub

        Dim dB = Lbl(dd, MF(12.5, True), Color.FromArgb(45, 128, 192), ContentAlignment.MiddleCenter)
        dB.SetBounds(14, 7, 46, 26) : row.Controls.Add(dB)
        Dim mB = Lbl(mm, MF(7.5, False), cGray, ContentAlignment.MiddleCenter)
        mB.SetBounds(14, 34, 46, 15) : row.Controls.Add(mB)

        Dim nB As New DevExpress.XtraEditors.LabelControl : nB.Text = name : nB.Font = MF(9, False)
        nB.Appearance.ForeColor = cText : nB.Appearance.Options.UseFont = True : nB.Appearance.Options.UseForeColor = True
        nB.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        nB.Appearance.TextOptions.Trimming = DevExpress.Utils.Trimming.EllipsisCharacter
        nB.SetBounds(72, 18, 220, 22) : row.Controls.Add(nB)

        ' Measured with the same bold 8.5 size as the tag font, plus 22 px of horizontal padding.
        Dim dW = MeasureText(dday, 8.5F) + 22
        Dim tag As New DevExpress.XtraEditors.LabelControl : tag.Text = dday : tag.Font = MF(8.5, True)
        tag.Appearance.ForeColor = cWhite : tag.Appearance.BackColor = If(soon, tgUrgent, ddNormal)
        tag.Appearance.Options.UseForeColor = True : tag.Appearance.Options.UseBackColor = True
        tag.Appearance.TextOptions.HAlignment = DevExpress.Utils.HorzAlignment.Center
        tag.Appearance.TextOptions.VAlignment = DevExpress.Utils.VertAlignment.Center
        tag.AutoSizeMode = DevExpress.XtraEditors.LabelAutoSizeMode.None
        tag.SetBounds(300, 15, dW, 23) : RoundCtl(tag, 8)
        ' BringToFront keeps the tag above the name label where the two overlap.
        row.Controls.Add(tag) : tag.BringToFront()

        ' 첫 배치는 PopulateSchedules 끝에서 실행되도록 미루고, 이후 크기가 바뀌면 다시 배치
        Dim rp As New LayoutTrigger(Sub()
                                        ' The tag is pinned 14 px from the row's right edge, and
                                        ' the name label stretches to 8 px before it, never below
                                        ' zero width. With a row width of 400 and dW of 50,
                                        ' tag.Left is 336 and nB.Width is 336-8-72 = 256.
                                        tag.Left = row.Width - dW - 14
                                        nB.Width = Math.Max(0, tag.Left - 8 - nB.Left)
                                    End Sub)
        AddHandler row.SizeChanged, Sub(s, e) rp.Invoke()
        ' Queued instead of run now. PopulateSchedules calls it once every row is added, and the
        ' SizeChanged handler covers later resizes.
        deferredLayouts.Add(AddressOf rp.Invoke)

        ' With top docking, a control at the front of the z-order is docked last. So BringToFront
        ' places each new row below the earlier ones, keeping items in list order.
        host.Controls.Add(row) : row.BringToFront()
    End Sub

    Private Function TodayStr() As String
        Dim n = Date.Now
        Dim days = {"일", "월", "화", "수", "목", "금", "토"}
        ' Uses a 12-hour clock with hour 0 shown as 12: 13:05 gives "오후 1:05" and 0:07 gives "오전
        ' 12:07".
        Dim ap = If(n.Hour < 12, "오전", "오후"), h = n.Hour Mod 12
        If h = 0 Then h = 12
        ' days is indexed by DayOfWeek, where Sunday is 0. Minutes are padded to two digits.
        Return $"{n.Month}월 {n.Day}일 ({days(n.DayOfWeek)}) {ap} {h}:{n.Minute:00}"
    End Function

    Private Function MeasureText(text As String, size As Single) As Integer
        ' Returns the width only, in a bold font of the given size. Callers add their own padding,
        ' and MeasureChip adds 24.
        Using f = MF(size, True) : Return TextRenderer.MeasureText(text, f).Width : End Using
    End Function
    Private Function MeasureChip(text As String, size As Single) As Integer
        Return MeasureText(text, size) + 24
    End Function

#End Region

    Protected Overrides Sub Dispose(disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        Me.AutoScaleDimensions = New System.Drawing.SizeF(144.0!, 144.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(1440, 900)
        Me.MinimumSize = New System.Drawing.Size(1120, 760)
        Me.Name = "HomeForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EASYEDU 2026 — 교육과정 메인"
        Me.ResumeLayout(False)
    End Sub

    Private Sub RequestMinimize()
        ApplyMinimize()
    End Sub

    Private Sub OpenWorkHistory()
        ShowWorkHistory()
    End Sub

    Private Sub OpenHaksaMenu()
        Me.LaunchForm(Of HaksaMenuForm)()
    End Sub

    Private Sub OpenHangsaGrade()
        Me.LaunchForm(Of HangsaGradeForm)()
    End Sub

    Private Sub OpenBasicTimetable()
        ' Picks the form for the teacher type reported by AppSettings.Is전담.
        If AppSettings.Is전담() Then
            Me.LaunchForm(Of JeondamBasicTukForm)()
        Else
            Me.LaunchForm(Of BasicTimetableForm)()
        End If
    End Sub

    Private Sub OpenSchoolAllTimetable()
        Me.LaunchForm(Of SchoolAllTimetableForm)()
    End Sub

    Private Sub OpenYearTimetable()
        ' Here the teacher type is read by comparing gTeacherType with "전담".
        If AppSettings.gTeacherType = "전담" Then
            Me.LaunchForm(Of JeondamYearTimetableForm)()
        Else
            Me.LaunchForm(Of YearTimetableForm)()
        End If
    End Sub

    Private Sub OpenCurriculumEdit()
        If AppSettings.Is전담() Then
            Me.LaunchForm(Of JeondamCurriculumForm)()
        Else
            Me.LaunchForm(Of EduCurriculumEditForm)()
        End If
    End Sub

    Private Sub OpenRelatedAreaMapper()
        Me.LaunchForm(Of RelatedAreaMapperForm)()
    End Sub

    Private Sub OpenOutputHub()
        If AppSettings.gTeacherType = "전담" Then
            ' For that teacher type, runs an export directly instead of opening the output hub
            ' form.
            ExportJeondamSisupyo()
        Else
            Me.LaunchForm(Of OutputHubForm)()
        End If
    End Sub

    Private Sub OpenDataManage()
        Me.LaunchForm(Of DataManageForm)()
    End Sub

    Private Sub OpenWeeklyPlan()
        LaunchWeekly()
    End Sub

    Private Sub OpenTodayLessons()
        Launch오늘수업()
    End Sub

    Private Sub OpenHaksaMenuShortcut()
        Me.LaunchForm(Of HaksaMenuForm)()
    End Sub

    Private Sub OpenHaksaMenuLink()
        Me.LaunchForm(Of HaksaMenuForm)()
    End Sub

    Private Sub OpenQuestionReport()
        Open오류보고("질문")
    End Sub

    Private Sub OpenTextbookSelect()
        Me.LaunchForm(Of TextbookSelectForm)()
    End Sub

    Private Sub OpenNoticeAdmin()
        Me.LaunchForm(Of NoticeAdminForm)()
    End Sub

    Private Sub OpenErrorReport()
        Open오류보고("오류")
    End Sub

    Private Sub ShowMyReportsDialog()
        Try
            ' Opens modally. The reports section is reloaded after the dialog closes, whatever the
            ' result. Exceptions from either step are swallowed.
            Using f As New MyReportsForm()
                f.ShowDialog(Me)
            End Using
            LoadMyReportsSectionAsync()
        Catch : End Try
    End Sub

    Private Sub RefreshMyReports()
        LoadMyReportsSectionAsync()
    End Sub

    Private Sub DismissAutoAppliedNotice()
        ' Clears only the auto-applied names; any pending receive card in shareAlertKeys stays.
        shareAutoNames = Nothing    ' 확인: 더는 표시하지 않음
        RenderNotices()
    End Sub

    ' VB6 비주얼콘셉트 스타일: VB6주메뉴프레임 + VB6메뉴버튼(Fill·Border·Shadow·둥근모서리·중앙정렬).
    Private Class Vb6MenuItem
        ''' <summary>
        ''' A plain data holder. The constructor sets every field except Rect and Step. An omitted
        ''' tint is the default Color value.
        ''' </summary>
        Public Shape As String, Design As Rectangle, Rect As Rectangle, Text As String,
               Yellow As Boolean, Key As String, RecName As String, Tint As Color
        Public [Step] As Integer, Action As Action
        Public Sub New(shape As String, design As Rectangle, text As String, yellow As Boolean, action As Action, Optional key As String = "", Optional recName As String = "", Optional tint As Color = Nothing)
            Me.Shape = shape : Me.Design = design : Me.Text = text : Me.Yellow = yellow : Me.Action = action : Me.Key = key : Me.RecName = recName : Me.Tint = tint
        End Sub
    End Class

    Private Class BufferedPanel : Inherits Panel
        Public Sub New()
            ' Paints through the control's own paint handlers, repaints the whole surface on
            ' resize and double-buffers, so custom drawing does not flicker.
            Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or
                        ControlStyles.AllPaintingInWmPaint Or
                        ControlStyles.OptimizedDoubleBuffer, True)
        End Sub
    End Class

    Private Class Vb6Pal
        ''' <summary>
        ''' A bag of public colour, offset and flag fields with no behaviour of its own.
        ''' </summary>
        Public Bg1, Bg2, Fill1, Fill2, Border, BigFill1, BigFill2, BigTxt, BigAccent As Color
        Public Shadow, TxtMain, TxtAccent, TxtOn, TxtOff, LinkAccent, StepBg, StepTxt, FlowLine As Color
        Public ShadowDx, ShadowDy, Corner As Integer
        Public Gloss, BottomStrip, ItemTint, Pill As Boolean
    End Class

End Class
End Namespace
