' Builds the home screen's alert panel ("점검 사항") and two button bars, and routes form codes to the
' forms they open. When the form is activated, at most once per 15 seconds, 챙길것다시모으기 gathers
' alerts from HomeAlerts.모으기 on a worker thread. It posts the list back to the UI thread through
' BeginInvoke into FillAlertPanel, which rebuilds the rows and calls LayoutBoard.
' LoadMyReportsSectionAsync uses the shared counter _myRepToken so that only the newest request
' reaches AddMyReportsSection. 작업폼열기 maps numeric or text codes to forms and logs codes it does
' not know.
Imports DevExpress.XtraEditors

Namespace Forms
Partial Public Class HomeForm
    Inherits EduXtraForm

#Region "알리미―점검사항 "

    '■■■ 홈으로 돌아오면 새로고침 필요한것들 다시 불러오기
    Private Sub 홈으로돌아옴(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            ' Throttle: if the last gather started less than 15 seconds ago, activation does
            ' nothing. For example, a gap of 9 seconds gives 9 < 15, so the method exits.
            If (System.DateTime.Now - _점검사항마지막).TotalSeconds < 15 Then Exit Sub
            ' The timestamp is stored before gathering, so further Activated events are throttled
            ' while the background gather is still running.
            _점검사항마지막 = System.DateTime.Now
            챙길것다시모으기()
        Catch
        End Try
    End Sub
    '■■■ 홈으로 돌아오면 새로고침 필요한것들 다시 불러오기
    Private Sub 챙길것다시모으기()
        Try
            ' Grade, class and year are read into locals on the UI thread, so the worker lambda
            ' uses fixed values. SafeInt is given 1 as the fallback for the first two.
            Dim g As Integer = SafeInt(Function() AppSettings.gHaknyun, 1)
            Dim b As Integer = SafeInt(Function() AppSettings.gBan, 1)
            Dim nn As Integer = AppSettings.gYear

            ' Gathering runs off the UI thread, so activation returns at once. The panel updates
            ' later, when the posted callback runs.
            Task.Run(Sub()
                         Dim items As New List(Of DevExpress.WindowsMailClient.Win.Modules.HomeAlerts.알림)

                         Try
                             ' If gathering throws, the error is recorded with g and b and items
                             ' stays empty. FillAlertPanel then hides the panel instead of leaving
                             ' old rows on screen.
                             items.AddRange(DevExpress.WindowsMailClient.Win.Modules.HomeAlerts.모으기(g, b, nn))
                         Catch ex As Exception
                             예외기록("홈점검모으기", ex, "g=" & g & " b=" & b)
                         End Try
                         Try
                             ' Controls must be changed on the UI thread, so the fill is posted
                             ' with BeginInvoke. If posting fails, for instance because the form's
                             ' handle is gone, the result is dropped.
                             BeginInvoke(New UiCallback(Sub() FillAlertPanel(items)))
                         Catch
                         End Try
                     End Sub)
        Catch
        End Try
    End Sub

    '■■■ 점검사항 보여주기
    Private Sub FillAlertPanel(items As System.Collections.Generic.List(Of DevExpress.WindowsMailClient.Win.Modules.HomeAlerts.알림))
        ' The list may arrive after the panel has been disposed; in that case nothing is drawn.
        If alertPanel Is Nothing OrElse alertPanel.IsDisposed Then Exit Sub
        Try
            ' Each call rebuilds the panel from scratch. An empty or Nothing list hides the panel
            ' and reflows the board.
            alertPanel.Controls.Clear()

            If items Is Nothing OrElse items.Count = 0 Then
                alertPanel.Visible = False
                LayoutBoard()
                Exit Sub
            End If

            Dim rowH As Integer = 30
            ' Height is 34 for the 32-pixel heading plus 30 per row plus 10 of padding. For
            ' example, 3 items give 34 + 90 + 10 = 134.
            alertPanel.Height = 34 + rowH * items.Count + 10
            alertPanel.BackColor = System.Drawing.Color.FromArgb(255, 250, 235)

            Dim heading As New Label() With {
                .Text = "  점검 사항",
                .Dock = DockStyle.Top,
                .Height = 32,
                .Font = MF(10.5F, True),
                .ForeColor = System.Drawing.Color.FromArgb(150, 90, 20),
                .TextAlign = ContentAlignment.MiddleLeft,
                .BackColor = System.Drawing.Color.FromArgb(255, 242, 214)
            }
            alertPanel.Controls.Add(heading)

            ' WinForms docks Top-docked children starting from the highest child index. Adding
            ' rows in reverse, then moving the heading to the last index, leaves the heading on
            ' top with items below it in list order.
            For i As Integer = items.Count - 1 To 0 Step -1
                Dim p = items(i)
                '■■■ 점검사항 보여주기
                Dim urgent As Boolean = p.급함
                ' Only urgent rows get a pink background. Other rows use the panel's own cream
                ' colour, so they blend into it.
                Dim rowBack As System.Drawing.Color = If(urgent,
                    System.Drawing.Color.FromArgb(255, 235, 233),
                    System.Drawing.Color.FromArgb(255, 250, 235))

                Dim rowPanel As New Panel() With {
                    .Dock = DockStyle.Top,
                    .Height = rowH,
                    .BackColor = rowBack,
                    .Cursor = System.Windows.Forms.Cursors.Hand
                }

                Dim dot As New Label() With {
                    .Text = If(urgent, "⚠", "●"),
                    .AutoSize = False,
                    .Size = New System.Drawing.Size(24, rowH),
                    .Location = New System.Drawing.Point(10, 0),
                    .ForeColor = If(urgent, System.Drawing.Color.FromArgb(200, 40, 40), System.Drawing.Color.FromArgb(214, 90, 40)),
                    .Font = MF(9.0F, urgent),
                    .TextAlign = ContentAlignment.MiddleCenter,
                    .BackColor = System.Drawing.Color.Transparent
                }

                Dim textLabel As New Label() With {
                    .Text = p.글,
                    .AutoSize = False,
                    .Size = New System.Drawing.Size(900, rowH),
                    .Location = New System.Drawing.Point(36, 0),
                    .ForeColor = If(urgent, System.Drawing.Color.FromArgb(190, 30, 30), System.Drawing.Color.FromArgb(70, 60, 45)),
                    .Font = MF(10.0F, urgent),
                    .TextAlign = ContentAlignment.MiddleLeft,
                    .BackColor = System.Drawing.Color.Transparent
                }

                ' The caption depends on 갈래: "행사비교과", "겹침" and "약속" each have their own text, and
                ' any other value gets the 연간시간표 caption.
                Dim act As New Label() With {
                    .Text = If(p.갈래 = "행사비교과", "어디가 겹쳤는지 보기 ▸",
                              If(p.갈래 = "겹침", "일정 점검 열기 ▸",
                              If(p.갈래 = "약속", "시간배당 기본설정 ▸",
                                                  "연간시간표 열기 ▸"))),
                    .AutoSize = False,
                    .Size = New System.Drawing.Size(190, rowH),
                    .ForeColor = If(urgent, System.Drawing.Color.FromArgb(190, 30, 30), System.Drawing.Color.FromArgb(47, 111, 180)),
                    .Font = MF(9.5F, urgent),
                    .TextAlign = ContentAlignment.MiddleRight,
                    .BackColor = System.Drawing.Color.Transparent,
                    .Anchor = AnchorStyles.Top Or AnchorStyles.Right
                }
                ' The caption is right-aligned 16 pixels inside the panel, since 206 is the width
                ' of 190 plus 16. It is clamped at 200 so it never starts over the dot and text.
                ' For example, width 1000 gives x = 794, while width 300 gives 94, which is raised
                ' to 200. The right anchor keeps it aligned on later resizes.
                act.Location = New System.Drawing.Point(System.Math.Max(200, alertPanel.Width - 206), 0)

                ' Each row's values are copied into locals inside the loop, so each row's handler
                ' captures its own 갈래 and 상세.
                Dim 갈래hh As String = p.갈래
                Dim 상세hh As String = p.상세
                Dim goHh As EventHandler = Sub()
                                              Try
                                                  알림열기(갈래hh, 상세hh)
                                              Catch
                                              End Try
                                          End Sub
                ' The same handler goes on the row and all three labels, so a click anywhere on
                ' the row opens the alert. Exceptions from 알림열기 are swallowed.
                AddHandler rowPanel.Click, goHh
                AddHandler dot.Click, goHh
                AddHandler textLabel.Click, goHh
                AddHandler act.Click, goHh

                rowPanel.Controls.Add(dot)
                rowPanel.Controls.Add(textLabel)
                rowPanel.Controls.Add(act)
                alertPanel.Controls.Add(rowPanel)
            Next

            ' The heading gets the last child index, so it docks first and sits above every row.
            alertPanel.Controls.SetChildIndex(heading, alertPanel.Controls.Count - 1)
            alertPanel.Visible = True
            LayoutBoard()
        Catch
        End Try
    End Sub
#End Region

#Region "■■■홈폼에서만 사용중"
    ''' <summary>
    ''' Creates a filled group box holding one inner Panel tagged "host". GroupHost finds that panel
    ''' later by its tag, so content can be added to it.
    ''' </summary>
    Private Function MakeNoticeGroup(title As String) As GroupControl
        Dim gc As New GroupControl()
        gc.Dock = DockStyle.Fill
        gc.Text = title
        gc.AppearanceCaption.Font = MF(11.0F, True)
        gc.AppearanceCaption.ForeColor = _headerColor
        gc.AppearanceCaption.Options.UseFont = True
        gc.AppearanceCaption.Options.UseForeColor = True

        gc.Appearance.BackColor = cWhite
        gc.Appearance.Options.UseBackColor = True
        gc.Margin = New Padding(0, 0, 0, 16)
        gc.Padding = New Padding(2, 4, 2, 4)

        Dim host As New Panel()
        host.Dock = DockStyle.Fill
        host.BackColor = cWhite
        host.Tag = "host"
        gc.Controls.Add(host)

        Return gc
    End Function
    ''' <summary>
    ''' Searches only the group's direct children and returns the first Panel whose Tag is "host".
    ''' It returns Nothing when there is none.
    ''' </summary>
    Private Function GroupHost(gc As GroupControl) As Panel
        For Each c As Control In gc.Controls
            If TypeOf c Is Panel AndAlso CStr(If(c.Tag, "")) = "host" Then Return CType(c, Panel)
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Creates a 46-pixel bar docked at the top, with one button that opens the notice admin
    ''' through OpenNoticeAdmin.
    ''' </summary>
    Private Function BuildSchoolNoticeActionBar() As Panel

        Dim bar As New Panel() With {
            .Dock = DockStyle.Top,
            .Height = 46,
            .BackColor = cWhite
        }


        Dim btn카드만들기 As New SimpleButton() With {
            .Text = "＋  공지 등록하기"
        }
        btn카드만들기.Font = MF(9.5F, True)
        btn카드만들기.Size = New Size(150, 32)
        btn카드만들기.Appearance.BackColor = _headerColor
        btn카드만들기.Appearance.ForeColor = cWhite
        btn카드만들기.Appearance.Options.UseBackColor = True
        btn카드만들기.Appearance.Options.UseForeColor = True
        btn카드만들기.Appearance.Options.UseFont = True
        btn카드만들기.Cursor = Cursors.Hand
        AddHandler btn카드만들기.Click, Sub() OpenNoticeAdmin()
        bar.Controls.Add(btn카드만들기)

        ' Keeps the button 12 pixels from the left and centred vertically: (46 − 32) \ 2 = 7. It
        ' runs once now and again whenever the bar is resized.
        Dim placeButton As UiCallback = Sub()
                                            btn카드만들기.Location = New Point(12, (bar.Height - btn카드만들기.Height) \ 2)
                                        End Sub
        AddHandler bar.SizeChanged, Sub() placeButton.Invoke()
        placeButton.Invoke()

        Return bar
    End Function
#End Region

#Region "■■■ 우리학교 상황판"

    ''' <summary>
    ''' Creates a bar like the notice bar, plus a hidden badge dot stored in _repDot so other
    ''' members of the form can show it.
    ''' </summary>
    Private Function BuildEduReportActionBar() As Panel

        Dim bar As New Panel() With {
            .Dock = DockStyle.Top,
            .Height = 46,
            .BackColor = cWhite
        }


        Dim btn오류보고 As New SimpleButton() With {
            .Text = "🐞  오류보고·제안"
        }
        btn오류보고.Font = MF(9.5F, True)
        btn오류보고.Size = New Size(160, 32)
        btn오류보고.Appearance.BackColor = System.Drawing.Color.FromArgb(220, 80, 80)
        btn오류보고.Appearance.ForeColor = cWhite
        btn오류보고.Appearance.Options.UseBackColor = True
        btn오류보고.Appearance.Options.UseForeColor = True
        btn오류보고.Appearance.Options.UseFont = True
        btn오류보고.Cursor = Cursors.Hand
        AddHandler btn오류보고.Click, Sub() OpenErrorReport()
        bar.Controls.Add(btn오류보고)

        _repDot = New Label() With {
            .Text = "●",
            .AutoSize = True,
            .Font = MF(8.0F, True),
            .ForeColor = System.Drawing.Color.FromArgb(255, 90, 60),
            .BackColor = cWhite,
            .Visible = False
        }
        bar.Controls.Add(_repDot)
        ' Brought to the front so the dot draws over the button's corner rather than behind it.
        _repDot.BringToFront()

        Dim placeButton As UiCallback = Sub()
                                            btn오류보고.Location = New Point(12, (bar.Height - btn오류보고.Height) \ 2)
                                            ' The dot sits on the button's top-right corner. For
                                            ' example, a button at (12, 7) with width 160 has
                                            ' Right 172, so the dot goes to (166, 3).
                                            _repDot.Location = New Point(btn오류보고.Right - 6, btn오류보고.Top - 4)
                                        End Sub
        AddHandler bar.SizeChanged, Sub() placeButton.Invoke()
        placeButton.Invoke()

        Return bar
    End Function

    ''' <summary>
    ''' Each call bumps _myRepToken and keeps its own copy. The worker checks the token before
    ''' fetching, after fetching (along with disposal and handle state), and again on the UI thread.
    ''' Results from a call that has been overtaken are therefore never shown.
    ''' </summary>
    Private Sub LoadMyReportsSectionAsync()
        _myRepToken += 1
        Dim token As Integer = _myRepToken
        Task.Run(Sub()
                     If token <> _myRepToken Then Exit Sub
                     Dim items = MyReportsForm.내보고가져오기(5)
                     If token <> _myRepToken OrElse IsDisposed OrElse Not IsHandleCreated Then Exit Sub
                     BeginInvoke(Sub() If token = _myRepToken Then AddMyReportsSection(items))
                 End Sub)
    End Sub
#End Region

#Region "■■■ FORM열기"

    ''' <summary>
    ''' The code is lower-cased first, so text codes match in any case. Several codes lead to the
    ''' same form; for example, "088", "jeondamtime", "jeondambasictuk" and "223" all open
    ''' JeondamBasicTukForm.
    ''' </summary>
    Private Sub 작업폼열기(code As String)
        Select Case code.ToLowerInvariant()
            Case "088", "jeondamtime", "jeondambasictuk" : LaunchForm(Of JeondamBasicTukForm)()
            Case "085", "jeondamyear" : LaunchForm(Of JeondamYearTimetableForm)()
            Case "120", "siganpyo" : LaunchForm(Of YearTimetableForm)()
            Case "207", "teacherpool" : LaunchForm(Of JeondamTeacherPoolForm)()
            Case "208" : LaunchForm(Of JeondamWeeklyAllocForm)()
            Case "204", "bigyotime"
                LaunchForm(Of BigyoTimePlanForm)()
            Case "212", "tukmain"
                LaunchForm(Of TukMainForm)()
            Case "135", "fixedtime"
                ' Unlike the other cases, this form is built directly, with grade and class
                ' (falling back to 1), "1학기" and the year. It is owned by Me, tracked through
                ' Program.TrackForm and shown modeless.
                Dim wc = New FixedTimeManagerForm(SafeInt(Function() AppSettings.gHaknyun, 1), SafeInt(Function() AppSettings.gBan, 1), "1학기", AppSettings.gYear, "")
                wc.Owner = Me : Program.TrackForm(wc) : wc.Show()
            Case "268", "check"
                LaunchForm(Of ScheduleCheckForm)()
            Case "002", "noticeadmin"
                LaunchForm(Of NoticeAdminForm)()
            Case "240"
                LaunchForm(Of EduWorkMaterialForm)()
            Case "230"
                LaunchForm(Of EduMaterialForm)()
            Case "030", "adjust"
                LaunchForm(Of SiganpyoAdjustForm)()
            Case "010", "haksa"
                LaunchForm(Of HaksaForm)()
            Case "130", "edu"
                LaunchForm(Of EduCurriculumEditForm)()
            Case "100", "hangsa"
                LaunchForm(Of HangsaGradeForm)()

            Case "020", "gonghyu"
                LaunchForm(Of GonghyuForm)()
            Case "050", "related"
                LaunchForm(Of RelatedAreaForm)()
            Case "090", "textbook"
                LaunchForm(Of TextbookSelectForm)()

            Case "310", "today", "tuk"
                LaunchForm(Of TodayClassForm)()
            Case "205", "schoolclass"
                LaunchForm(Of SchoolClassForm)()
            Case "209", "roomassign"
                LaunchForm(Of SpecialRoomAssignForm)()
            Case "223"
                LaunchForm(Of JeondamBasicTukForm)()
            Case Else
                Try
                    ' An unknown code is appended with a time stamp to tmp/open_form.log under the
                    ' base path. A failed write is ignored, so no form opens and no error is
                    ' shown.
                    System.IO.File.AppendAllText(System.IO.Path.Combine(AppSettings.GetBasePath(), "tmp", "open_form.log"),
                        System.DateTime.Now.ToString("HH:mm:ss ") & "모르는 폼코드: " & code & vbCrLf)
                Catch ex As Exception
                End Try
        End Select
    End Sub

#End Region

End Class

End Namespace
