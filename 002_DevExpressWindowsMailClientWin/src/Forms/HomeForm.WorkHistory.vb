' Keeps the home form's work history in an SQLite table and shows it in a dialog, opens child
' forms, positions popups near the chat chip, exports the sisupyo file and builds and lays out the
' top panel. LogWorkHistory appends rows that ShowWorkHistory later reads back, and a double-click
' on a history row runs the matching entry in menuActions, which RecentCardClick also uses.
' LaunchForm keeps one live instance per form type in independentForms and calls
' RebuildRecentCards whenever one of those forms closes. BuildTop creates the chips, the identity
' chip and the "recLbl" link but does not position them; LayoutTop places them afterwards and
' depends on those fields and on the recentCards list being filled.
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Data
Imports System.IO
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils
Imports System.Data.SQLite

Namespace Forms

Partial Public Class HomeForm
    Inherits EduXtraForm

    ' Color constants

    ' ── 온라인 모드 상태 ─────────────────────────────────────────────────────

    ' ── 이지에듀 채팅 칩 ─────────────────────────────────────────────────────

    ' ── 독립 창 관리 ──────────────────────────────────────────────────────────

    ' ── 작업 이력 기록 ─────────────────────────────────────────────────────────
    Private Sub LogWorkHistory(ByVal menuName As String)
        ' Any failure while opening the database, creating the table or inserting is swallowed, so
        ' the caller never sees an error and that entry is simply lost.
        Try
            Using conn = EasyEduDb.GetConnection()
                ' Each call creates the table if it is missing, so the first entry on a fresh
                ' database needs no separate setup step, and IF NOT EXISTS makes the later calls
                ' harmless.
                Using createCmd As New SQLiteCommand("CREATE TABLE IF NOT EXISTS 작업이력(id INTEGER PRIMARY KEY AUTOINCREMENT, 일시 TEXT, 메뉴 TEXT)", conn)
                    createCmd.ExecuteNonQuery()
                End Using
                Using insertCmd = New SQLiteCommand("INSERT INTO 작업이력(일시, 메뉴) VALUES(@d, @m)", conn)
                    ' The time is stored as fixed-format text. ShowWorkHistory parses it back with
                    ' Date.TryParse and, if parsing fails, uses the first 10 characters as the
                    ' day.
                    insertCmd.Parameters.AddWithValue("@d", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"))
                    ' Binding the menu name as a parameter keeps it out of the SQL text, whatever
                    ' characters it contains.
                    insertCmd.Parameters.AddWithValue("@m", menuName)
                    insertCmd.ExecuteNonQuery()
                End Using
            End Using
        Catch
        End Try
    End Sub

    ' ── 최근 작업 이력 팝업 ─────────────────────────────────────────────────────
    Private Sub ShowWorkHistory()
        Dim rows As New List(Of String())
        ' If the read fails, for example because nothing was ever logged and the table does not
        ' exist yet, rows stays empty and the dialog shows the empty-state label.
        Try
            Using conn = EasyEduDb.GetConnection()
                ' Newest rows come first because of id DESC, and at most 500 are read, so the
                ' total in the hint never goes above 500 even when more rows are stored.
                Using selectCmd = New SQLiteCommand("SELECT 일시, 메뉴 FROM 작업이력 ORDER BY id DESC LIMIT 500", conn)
                    Using reader As SQLiteDataReader = selectCmd.ExecuteReader()
                        While reader.Read()
                            ' Each row becomes a two-element array of time text and menu name, and
                            ' the grouping loop below relies on those indexes.
                            rows.Add({RowStr(reader(0)), RowStr(reader(1))})
                        End While
                    End Using
                End Using
            End Using
        Catch
        End Try

        ' The dialog is built again on every call and disposed after ShowDialog returns, so no
        ' state is kept between openings.
        Dim dialog As New XtraForm()
        dialog.Text = "작업 이력"
        dialog.StartPosition = FormStartPosition.CenterParent
        dialog.Size = New Size(620, 760)
        dialog.MinimumSize = New Size(480, 420)
        dialog.Font = MF(9.5F, False)
        dialog.ShowIcon = False
        dialog.ShowInTaskbar = False
        dialog.MinimizeBox = False
        dialog.MaximizeBox = False

        Dim buttonPanel As New Panel With {.Dock = DockStyle.Bottom, .Height = 52,
                            .BackColor = Color.FromArgb(238, 243, 248)}
        Dim hintLabel = Lbl("항목을 두 번 누르면 그 메뉴가 열립니다  ·  총 " & rows.Count & "건",
                       MF(8.5F, False), cGray, ContentAlignment.MiddleLeft)
        hintLabel.SetBounds(16, 16, 340, 22)
        buttonPanel.Controls.Add(hintLabel)
        Dim closeButton = New Button With {.Text = "닫기", .Size = New Size(96, 34),
                             .FlatStyle = FlatStyle.Flat, .BackColor = Color.FromArgb(45, 128, 192),
                             .ForeColor = Color.White, .Font = MF(9.5F, True),
                             .TextAlign = ContentAlignment.MiddleCenter, .Cursor = Cursors.Hand}
        closeButton.FlatAppearance.BorderSize = 0
        AddHandler closeButton.Click, Sub() dialog.Close()
        AddHandler buttonPanel.Resize, Sub() closeButton.Location = New Point(buttonPanel.Width - closeButton.Width - 16, 9)
        closeButton.Location = New Point(buttonPanel.Width - closeButton.Width - 16, 9)
        buttonPanel.Controls.Add(closeButton)

        Dim itemList = New ListView With {.Dock = DockStyle.Fill, .View = View.Details,
                               .FullRowSelect = True, .HeaderStyle = ColumnHeaderStyle.Nonclickable,
                               .Font = MF(9.5F, False), .BorderStyle = BorderStyle.None,
                               .ShowGroups = True, .MultiSelect = False}
        itemList.Columns.Add("시간", 110)
        itemList.Columns.Add("메뉴", 430)

        ' The dictionary maps each day key to its ListViewGroup, so each day gets exactly one
        ' header. Because rows arrive newest first, the groups are added in descending day order.
        Dim groups As New Dictionary(Of String, ListViewGroup)
        Dim dayNames() As String = {"일", "월", "화", "수", "목", "금", "토"}
        For Each row In rows
            Dim parsed As Date
            Dim groupKey As String = ""
            Dim timeText As String = row(0)
            ' When the text parses, the key is the date plus a weekday name from dayNames, indexed
            ' by DayOfWeek, where Sunday is 0. The time column is then shortened to hours and
            ' minutes.
            If Date.TryParse(row(0), parsed) Then
                groupKey = parsed.ToString("yyyy-MM-dd") & " (" & dayNames(parsed.DayOfWeek) & ")"
                timeText = parsed.ToString("HH:mm")
            ElseIf row(0).Length >= 10 Then
                groupKey = row(0).Substring(0, 10)
            End If
            If Not groups.ContainsKey(groupKey) Then
                Dim group As New ListViewGroup(groupKey)
                groups(groupKey) = group
                itemList.Groups.Add(group)
            End If
            Dim item As New ListViewItem({timeText, row(1)}, groups(groupKey))
            ' Tag keeps the raw menu name, and the DoubleClick handler looks it up in menuActions.
            item.Tag = row(1)
            itemList.Items.Add(item)
        Next
        ' A double-click does nothing when no item is selected, when the Tag is not a string, or
        ' when the name has no action in menuActions. Otherwise it closes the dialog and then runs
        ' the action.
        AddHandler itemList.DoubleClick, Sub()
                                             If itemList.SelectedItems.Count = 0 Then Return
                                             Dim menuName = TryCast(itemList.SelectedItems(0).Tag, String)
                                             If menuName Is Nothing OrElse Not menuActions.ContainsKey(menuName) Then Return
                                             dialog.Close()
                                             menuActions(menuName).Invoke()
                                         End Sub

        ' Only one of the empty-state label and the list is added to the dialog, and both use Fill
        ' docking.
        If rows.Count = 0 Then
            Dim emptyLabel = Lbl("아직 작업 이력이 없습니다." & vbCrLf & "메뉴를 사용하면 여기에 시간순으로 기록됩니다.", MF(10.0F, False), cGray, ContentAlignment.MiddleCenter)
            emptyLabel.Appearance.TextOptions.WordWrap = DevExpress.Utils.WordWrap.Wrap
            emptyLabel.Dock = DockStyle.Fill
            dialog.Controls.Add(emptyLabel)
        Else
            dialog.Controls.Add(itemList)
        End If
        ' The bottom panel is added last. WinForms docks the last-added control first, so the
        ' panel claims the bottom 52 px and the fill control gets the rest.
        dialog.Controls.Add(buttonPanel)
        dialog.ShowDialog(Me)
        ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
        ' explicitly.
        dialog.Dispose()
    End Sub

    ''' <summary>
    ''' A parsable value is shortened to month-day. Anything else, including an empty string, is
    ''' returned unchanged.
    ''' </summary>
    Private Function ShortDate(ByVal ymd As String) As String
        Dim d As Date
        If Date.TryParse(ymd, d) Then Return d.ToString("MM-dd")
        Return ymd
    End Function

    ''' <summary>
    ''' The click can come from a child control inside a card, so the handler walks up the parents
    ''' until it finds a control whose Tag is a String. That Tag is the menu key.
    ''' </summary>
    Private Sub RecentCardClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim ctl = TryCast(sender, Control)
        ' The loop stops at the first string Tag, or at Nothing once it runs out of parents, and
        ' in that case key stays Nothing.
        While ctl IsNot Nothing AndAlso TypeOf ctl.Tag IsNot String : ctl = ctl.Parent : End While
        Dim key = TryCast(If(ctl Is Nothing, Nothing, ctl.Tag), String)
        ' Keys that are missing or have no entry in menuActions are ignored without any message.
        If key IsNot Nothing AndAlso menuActions.ContainsKey(key) Then
            Try
                menuActions(key).Invoke()
                ' Recorded only after the action returns without an exception; a failed launch is
                ' reported and leaves the recent list unchanged.
                RecordRecent(key)
            Catch ex As Exception
                ' The key is used as the message title, so the user can see which menu failed.
                Utils.EduMsg.Show(key & " 실행 오류: " & ex.Message, key, MessageBoxButtons.OK, MessageBoxIcon.Warning)
            End Try
        End If
    End Sub

    ' ── 이지에듀 채팅 칩 기준 화면 좌표 (칩이 없으면 Nothing) ──
    Public Function 시작앵커위치() As Point?
        ' Returns the screen point 13 px left of the chip's left edge and 20 px below its bottom.
        ' It returns Nothing when the chip is absent, disposed or has no handle yet, or when
        ' PointToScreen throws.
        Try
            If _chatChip IsNot Nothing AndAlso Not _chatChip.IsDisposed AndAlso _chatChip.IsHandleCreated Then
                Return _chatChip.PointToScreen(New Point(-13, _chatChip.Height + 20))
            End If
        Catch
        End Try
        Return Nothing
    End Function

    ''' <summary>독립 창 위치 — 칩 아래 앵커 (없으면 홈 화면 상단 기준)</summary>
    Private Function ChipAnchorLocation(ByVal popupSize As Size) As Point
        ' The anchor is the chip's left edge, 6 px below it. Without a usable chip, or if the
        ' conversion throws, a fixed offset from the home form's bounds is used instead.
        Dim anchor As Point
        Try
            If _chatChip IsNot Nothing AndAlso Not _chatChip.IsDisposed AndAlso _chatChip.IsHandleCreated Then
                anchor = _chatChip.PointToScreen(New Point(0, _chatChip.Height + 6))
            Else
                anchor = New Point(Me.Bounds.Left + 20, Me.Bounds.Top + 155)
            End If
        Catch
            anchor = New Point(Me.Bounds.Left + 20, Me.Bounds.Top + 155)
        End Try
        Dim area = Screen.FromPoint(anchor).WorkingArea
        ' Clamps the popup into the working area of the screen that holds the anchor. With Left 0,
        ' Right 1920, popup width 500 and anchor X 1600, x = Max(0, Min(1600, 1420)) = 1420. If
        ' the popup is larger than the area, Max wins and the top-left edge stays visible.
        Dim x = Math.Max(area.Left, Math.Min(anchor.X, area.Right - popupSize.Width))
        Dim y = Math.Max(area.Top, Math.Min(anchor.Y, area.Bottom - popupSize.Height))
        Return New Point(x, y)
    End Function

    ' ── 전담교사 시수표 생성 ────────────────────────────────────────────────────
    Private Sub ExportJeondamSisupyo()
        ' Appending "" turns Nothing into an empty string before Trim, so a missing setting is
        ' treated the same as a blank name.
        Dim teacherName = (AppSettings.gTeacher & "").Trim()
        If teacherName = "" Then
            EduMsg.Show("전담교사 이름을 확인할 수 없습니다. 먼저 로그인(학반 등록)을 완료하십시오.",
                        "전담 시수표", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            Return
        End If
        If EduMsg.Show(teacherName & " 선생님의 전담 시수표를 만들까요?",
                       "전담 시수표", MessageBoxButtons.YesNo, MessageBoxIcon.Question) <> System.Windows.Forms.DialogResult.Yes Then Return

        ' The wait cursor is restored in Finally. The inner Catch already turns export exceptions
        ' into text.
        Cursor = Cursors.WaitCursor
        Dim result As String = ""
        Try
            Try
                Dim exporter = New JeondamSisupyoHwpExporter(AppSettings.GetBasePath(), teacherName, AppSettings.gYear)
                result = exporter.Export()
            Catch ex As Exception
                result = "오류: " & ex.Message
            End Try
        Finally
            Cursor = Cursors.Default
        End Try

        If result.EndsWith(".hwp", StringComparison.OrdinalIgnoreCase) AndAlso File.Exists(result) Then
            If EduMsg.Show("전담 시수표를 만들었습니다. 열어 볼까요?",
                           "전담 시수표", MessageBoxButtons.YesNo, MessageBoxIcon.Information) = System.Windows.Forms.DialogResult.Yes Then
                Try
                    ' UseShellExecute opens the file with its associated application. A failure to
                    ' open it is ignored, because the file was already created.
                    Process.Start(New ProcessStartInfo(result) With {.UseShellExecute = True})
                Catch
                End Try
            End If
        Else
            EduMsg.Show("전담 시수표를 만들지 못했습니다." & Environment.NewLine & "사유: " & result,
                        "전담 시수표", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End If
    End Sub

    ' ── 오늘 수업 (준비중이면 열지 않음) ─────────────────────────────────────
    Private Sub Launch오늘수업()
        ' Returns without opening anything when PreviewGate.준비중 returns True for this name.
        If PreviewGate.준비중("오늘 수업") Then Return
        LaunchForm(Of TodayClassForm)()
    End Sub

    ' ── 주당 시간표 (담임/전담 분기) ─────────────────────────────────────────
    Private Sub LaunchWeekly()
        If AppSettings.Is전담() Then
            ' 전담: 최초 1회 타입 선택 팝업 → 이후 저장값 기반 자동 분기
            Dim hakki As String = If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기")
            Dim hasSaved As Boolean = False
            ' If HasSavedType throws, hasSaved stays False, so the selector popup is shown.
            Try : hasSaved = WeeklyTypeSelectForm.HasSavedType(AppSettings.gYear, hakki, AppSettings.gHaknyun, AppSettings.gBan) : Catch : End Try
            If Not hasSaved Then
                ' 저장된 값 없음 → 팝업 표시
                Using selector = New WeeklyTypeSelectForm()
                    ' Cancelling the selector stops the launch. On OK this branch opens
                    ' WeeklyJeondamForm, whatever was chosen.
                    If selector.ShowDialog(Me) <> System.Windows.Forms.DialogResult.OK Then Return
                End Using
            End If
            LaunchForm(Of WeeklyJeondamForm)()
        Else
            ' 담임: 저장된 형태에 따라 분기
            Dim savedType As Integer = 1
            ' The term defaults to "1학기" when gHakki is empty. If GetSavedType throws, savedType
            ' stays 1, which, like every value other than 2, 3 and 7, opens WeeklyHorizForm.
            Try : savedType = WeeklyTypeSelectForm.GetSavedType(AppSettings.gYear, If(AppSettings.gHakki <> "", AppSettings.gHakki, "1학기"), AppSettings.gHaknyun, AppSettings.gBan) : Catch : End Try
            Select Case savedType
                Case 2 : LaunchForm(Of WeeklyPlanForm)()
                Case 3 : LaunchForm(Of WeeklySubjectForm)()
                Case 7 : LaunchForm(Of WeeklyJeondamForm)()
                Case Else : LaunchForm(Of WeeklyHorizForm)()
            End Select
        End If
    End Sub

    ''' <summary>자식창(독립 창) 열기 — 이미 열려 있으면 앞으로 가져옴</summary>
    Private Sub LaunchForm(Of T As {Form, New})()
        Dim formType = GetType(T)
        ' YearTimetableForm is handed to its own FocusOrCreate and is never stored in
        ' independentForms.
        If formType Is GetType(YearTimetableForm) Then
            YearTimetableForm.FocusOrCreate(Me)
            Return
        End If

        ' A stored instance is reused only if it is non-null and not disposed. A closed, disposed
        ' form falls through to the Else branch and is replaced by a new instance under the same
        ' key.
        If independentForms.ContainsKey(formType) AndAlso independentForms(formType) IsNot Nothing AndAlso Not independentForms(formType).IsDisposed Then
            Dim existing = independentForms(formType)
            ' A hidden form is shown and a minimized one is restored before it is brought forward.
            ' Errors in these steps are ignored.
            Try
                If Not existing.Visible Then existing.Show()
                If existing.WindowState = FormWindowState.Minimized Then existing.WindowState = FormWindowState.Normal
                existing.BringToFront()
                existing.Activate()
            Catch
            End Try
            창관리.등록(existing)
            창관리.앞으로예약(existing)
        Else
            창관리.자리비우기(formType)

            Dim frm As New T()
            ' Each newly created form rebuilds the recent cards when it closes. Its dictionary
            ' entry stays in place and is recognised as disposed on the next launch.
            AddHandler frm.FormClosed, Sub(s, e)
                                           ' 홈화면 최근 목록 갱신
                                           RebuildRecentCards()
                                       End Sub

            ' 학사메뉴는 채팅 칩 아래에 띄움
            If TypeOf frm Is HaksaMenuForm Then
                ' All three branches set Owner to Me, and only HaksaMenuForm also gets a position.
                ' StartPosition must be Manual before Show so that the computed Location is kept.
                frm.Owner = Me
                frm.StartPosition = FormStartPosition.Manual
                ' The location is computed from the form's size before it is shown. If the
                ' calculation throws, the form keeps its default location.
                Try : frm.Location = ChipAnchorLocation(frm.Size) : Catch : End Try
            ElseIf TypeOf frm Is SiganpyoAdjustForm Then
                frm.Owner = Me
            Else
                frm.Owner = Me
            End If
            ' The instance is registered before Show, so a second launch of the same type finds
            ' it.
            independentForms(formType) = frm
            Program.TrackForm(frm)
            frm.Show()
            ' 홈 화면과 다른 모니터에 열렸으면 홈 화면 모니터 가운데로 옮김
            Try
                ' Only forms in Normal state are moved. A form that opened on a different monitor
                ' is centred on the home monitor and shrunk to fit. With an area of 1920×1040 at
                ' (0,0) and a form of 1200×1300, the form gets width 1200, height 1040, x = 360
                ' and y = 0.
                If frm.WindowState = FormWindowState.Normal Then
                    Dim homeScreen = Screen.FromControl(Me)
                    Dim formScreen = Screen.FromControl(frm)
                    Dim otherScreen As Boolean = (formScreen.DeviceName <> homeScreen.DeviceName)
                    If otherScreen Then
                        Dim area = homeScreen.WorkingArea
                        Dim rw = Math.Min(frm.Width, area.Width)
                        Dim rh = Math.Min(frm.Height, area.Height)
                        frm.Bounds = New Rectangle(area.X + ((area.Width - rw) \ 2), area.Y + ((area.Height - rh) \ 2), rw, rh)
                    End If
                End If
            Catch
            End Try
            창관리.등록(frm)
            창관리.앞으로예약(frm)
            Try
                frm.BringToFront()
                frm.Activate()
                ' Setting TopMost to True and then back to its earlier value raises the window to
                ' the top of the z-order without leaving it top-most.
                Dim wasTopMost As Boolean = frm.TopMost
                frm.TopMost = True
                frm.TopMost = wasTopMost
            Catch
            End Try
        End If
    End Sub

    ' ── Menu helpers ────────────────────────────────────────────────────────────
    Private Sub AddMenuHeader(ByVal parent As Control, ByVal y As Integer, ByVal text As String)
        ' The header is fixed at x 28 with a height of 18. The caller supplies y and must space
        ' rows itself.
        Dim header = Lbl(text, MF(8.5F, False), Color.FromArgb(186, 214, 240), ContentAlignment.MiddleLeft)
        header.SetBounds(28, y, 240, 18)
        parent.Controls.Add(header)
    End Sub

    ''' <summary>
    ''' An active item gets a white rounded panel with text in _headerColor. An inactive item gets a
    ''' clear panel with white text, or with the lighter colour when dim_ is True.
    ''' </summary>
    Private Sub AddMenuItem(ByVal parent As Control, ByVal y As Integer,
                             ByVal emoji As String, ByVal text As String,
                             ByVal active As Boolean, ByVal dim_ As Boolean)
        Dim p As PanelControl
        Dim textCol As Color
        If active Then
            p = SolidPanel(cWhite)
            RoundCtl(p, 9)
            textCol = _headerColor
        Else
            p = ClearPanel()
            textCol = If(dim_, Color.FromArgb(200, 222, 242), cWhite)
        End If
        ' Each item is 38 px tall, so callers must step y by at least that much.
        p.SetBounds(16, y, 282, 38)
        IconText(p, 15, 9, emoji, 11.5F, text, MF(10.5F, active), textCol, 220, 22)
        parent.Controls.Add(p)
    End Sub

    ' ── 상단 영역 ───────────────────────────────────────────────────────────────
    Private Function BuildTop() As PanelControl
        ' Only creates the controls and wiring. Positions come from LayoutTop, which must run
        ' after this method.
        Dim panel As PanelControl = GradPanel(cTopTop, cTopBot)
        Dim roleText As String = ""
        Try
            If AppSettings.Is교무연구() Then roleText = "  ·  교무·연구"
        Catch
        End Try
        ' The two-argument If falls back to "담임" only when gTeacherType is Nothing. An empty
        ' string is used as it is.
        Text = sSchool & "(" & sSido & ")  ·  " & sYearHak & If(String.IsNullOrEmpty(sGradeClass), "", "  ·  " & sGradeClass) & "  ·  " & If(AppSettings.gTeacherType, "담임") & " " & sTeacher & roleText & "  ·  권한 " & AppSettings.사용권한표시()
        _onlineMode = LoadOnlineMode()

        ' The list is cleared before it is refilled, so rebuilding does not duplicate chips. The
        ' order of Add calls is the left-to-right order in LayoutTop.
        utilChips.Clear()
        ' The chat chip is kept in _chatChip because 시작앵커위치 and ChipAnchorLocation position popups
        ' from it.
        _chatChip = MakeChip("🗨" & ChrW(&HFE0F), "이지에듀채팅", cChip, cGlassText, "", Sub() LaunchChatChip(""))
        utilChips.Add(_chatChip)
        utilChips.Add(MakeChip("💬", "질문답변", cChip, cGlassText, "", Sub() Open질문답변()))
        utilChips.Add(MakeChip("📖", "학습자료", cChip, cGlassText, "", Sub() LaunchForm(Of EduMaterialForm)()))
        utilChips.Add(MakeChip("📋", "업무자료", cChip, cGlassText, "", Sub() LaunchForm(Of EduWorkMaterialForm)()))
        utilChips.Add(MakeChip("💡", "Tip", cChip, cGlassText, "", Sub() OpenTip()))
        utilChips.Add(MakeChip("🔖", "검인정", cChip, cGlassText, "", RoleMenuPolicy.Gate("검인정", Sub() LaunchForm(Of TextbookSelectForm)())))
        utilChips.Add(MakeChip("🔄", "수동 업데이트", cChip, cGlassText, "", Sub() UpdateService.ForceUpdate()))
        chipOnline = MakeChip("●", "온라인", If(_onlineMode, cOnline, cGray), cWhite, "", Sub() OpenOnline())
        utilChips.Add(chipOnline)

        ' 최종 저장 칩
        chipSave = SolidPanel(cChip)
        RoundCtl(chipSave, 14)
        Dim saveIcon = Lbl("💾", EF(9.0F), cGlassText, ContentAlignment.MiddleCenter)
        saveIcon.SetBounds(7, 0, 17, 28)
        chipSave.Controls.Add(saveIcon)
        lblSaveTxt = Lbl("최종 저장: 확인 중…", MF(8.5F, True), cGlassText, ContentAlignment.MiddleLeft)
        lblSaveTxt.SetBounds(26, 0, 150, 28)
        chipSave.Controls.Add(lblSaveTxt)
        chipSave.Size = New Size(183, 28)
        ' The save chip starts hidden. LayoutTop skips invisible chips, so it takes no space until
        ' it is made visible.
        chipSave.Visible = False
        Dim saveClick As EventHandler = Sub(s, e) OnLastSaveClick()
        chipSave.Cursor = Cursors.Hand
        AddHandler chipSave.Click, saveClick
        ' The same handler is attached to each child label, so a click on the icon or the text
        ' also triggers the save action instead of being taken only by the label.
        For Each child As Control In chipSave.Controls
            child.Cursor = Cursors.Hand
            AddHandler child.Click, saveClick
        Next
        utilChips.Add(chipSave)

        For Each chip In utilChips
            panel.Controls.Add(chip)
        Next

        vb6Bar = BuildVb6Bar()
        panel.Controls.Add(vb6Bar)

        ' 신분 칩
        identityChip = SolidPanel(Color.FromArgb(255, 255, 255))
        RoundCtl(identityChip, 16)
        Dim idIcon = Lbl("👤", EF(10.0F), Color.FromArgb(47, 111, 180), ContentAlignment.MiddleCenter)
        idIcon.SetBounds(10, 2, 22, 28)
        identityChip.Controls.Add(idIcon)
        Dim idText = Lbl(AppSettings.SinbunLabel(), MF(9.5F, True), Color.FromArgb(31, 80, 120), ContentAlignment.MiddleLeft)
        idText.Name = "idTxt"
        ' The label width is measured from its text plus 8 px. The chip width adds 32 px for the
        ' icon area on the left and 10 px of right padding.
        Dim idWidth As Integer = TextRenderer.MeasureText(idText.Text, idText.Font).Width + 8
        idText.SetBounds(32, 2, idWidth, 28)
        identityChip.Controls.Add(idText)
        identityChip.Size = New Size(32 + idWidth + 10, 32)
        panel.Controls.Add(identityChip)

        ' 작업이력 링크
        Dim historyLink = Lbl("작업이력 ›", MF(8.5F, True), Color.FromArgb(224, 240, 252), ContentAlignment.MiddleLeft)
        historyLink.SetBounds(28, 116, 70, 28)
        ' LayoutTop finds this link by the name "recLbl" through topPanel.Controls, so the name
        ' must stay the same.
        historyLink.Name = "recLbl"
        panel.Controls.Add(historyLink)
        historyLink.Cursor = Cursors.Hand
        AddHandler historyLink.Click, AddressOf OpenWorkHistory

        Return panel
    End Function

    Private Sub LayoutTop()
        ' Layout is skipped while the panel is missing or narrower than 50 px.
        If topPanel Is Nothing OrElse topPanel.Width < 50 Then Return
        Dim w As Integer = topPanel.Width
        If vb6Bar IsNot Nothing AndAlso Not vb6Bar.IsDisposed Then vb6Bar.SetBounds(0, 8, w, 100)
        If identityChip IsNot Nothing AndAlso Not identityChip.IsDisposed Then
            ' The identity chip is right-aligned 28 px from the edge but is never placed left of x
            ' = 300.
            identityChip.Location = New Point(Math.Max(300, w - 28 - identityChip.Width), 12)
            identityChip.BringToFront()
        End If

        Dim y As Integer = 116
        Dim x As Integer = 28
        ' Visible chips are placed left to right from x = 28 with 7 px gaps. x ends just past the
        ' last chip plus a gap.
        For Each chip In utilChips
            If chip.Visible Then
                chip.SetBounds(x, y, chip.Width, chip.Height)
                chip.BringToFront()
                x += chip.Width + 7
            End If
        Next
        Dim chipsRight As Integer = x

        ' 최근 카드는 오른쪽 정렬, 남는 폭만큼만 표시
        Dim recLbl As Control = topPanel.Controls("recLbl")
        Dim linkWidth As Integer = 74
        ' The space for recent cards is the width left after the chips, margins and the link. With
        ' w = 1400 and chipsRight = 800, available = 1400 − 28 − 814 − 74 = 484.
        Dim available As Integer = w - 28 - (chipsRight + 14) - linkWidth
        Dim shown As New List(Of Control)
        Dim used As Integer = 0
        For Each card In recentCards
            ' The first card adds no gap and each later card adds 7 px. The loop keeps going after
            ' a miss, so a later, narrower card can still fit. With 484 available and cards of
            ' 200, 200 and 150, the totals are 200 and 407, then 564 for the third card, so it is
            ' hidden.
            Dim cardWidth As Integer = If(shown.Count = 0, card.Width, card.Width + 7)
            If used + cardWidth <= available Then
                shown.Add(card)
                used += cardWidth
                card.Visible = True
            Else
                card.Visible = False
            End If
        Next
        ' Shown cards end 28 px from the right edge. The link sits just left of them and is hidden
        ' when no card fits.
        Dim cx As Integer = w - 28 - used
        If recLbl IsNot Nothing Then
            recLbl.SetBounds(cx - linkWidth, y, 70, 28)
            recLbl.Visible = shown.Count > 0
        End If
        For Each card In shown
            card.SetBounds(cx, y, card.Width, card.Height)
            card.BringToFront()
            cx += card.Width + 7
        Next
    End Sub

End Class

End Namespace
