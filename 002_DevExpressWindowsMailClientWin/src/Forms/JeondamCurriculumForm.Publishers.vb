' Runs the publisher-button strip, the loading of publisher material into the curriculum
' spreadsheet, the side-by-side semester view and the subject-sharing dialog for the curriculum
' form. RefreshPublisherButtons builds one button per publisher from `_pubCache`, which is loaded
' once per semester value. A left click goes to LoadSampleFromDb, which tries the web copy first
' and then the original JSON from the database. Both successful paths end in AfterSampleApplied,
' which sets `isDirty`. `isLoading` is raised around every bulk write to the sheet and reset in
' Finally or Catch, and setting `_pubCache` to Nothing before a refresh forces the cache to load
' again.
Imports System.Text.Json
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Controls
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Modules

Namespace Forms

Partial Public Class JeondamCurriculumForm
    Inherits EduXtraForm

#Region "필드"

    '-- 출판사 버튼 영역 필드 --

    '-- 출판사 버튼 영역 캐시 (학기별 1회 로드) --

#End Region

#Region "출판사별 자료 적용 (웹 + DB)"

    '================================================================================
    ' 출판사 버튼 영역 생성
    '================================================================================
    Private Sub RefreshPublisherButtons()
        ' Returns quietly when the panel does not exist yet. The rest of the body sits in a Try
        ' with an empty Catch, so any exception leaves the panel as it was at that point and shows
        ' no message.
        If publisherPanel Is Nothing Then Return
        Try
            '-- 버튼 영역만 비움 (라벨/노트는 유지) --
            Dim toRemove As New List(Of Control)
            ' Controls are gathered first and removed afterward because removing them inside this
            ' For Each would change the collection while it is being enumerated. The title label
            ' and the notice label survive every refresh.
            For Each c As Control In publisherPanel.Controls
                If c Is lblPublisherLabel OrElse c Is lblPubNotice Then Continue For
                toRemove.Add(c)
            Next
            For Each c As Control In toRemove
                ' Each old button is disposed once it is removed, and the Click and MouseUp
                ' handlers attached in an earlier refresh go with it.
                publisherPanel.Controls.Remove(c) : c.Dispose()
            Next

            '-- 캐시 로드 (학기별 1회) --
            Dim _hk As String = If(hakki.Contains("1"), "1학기", "2학기")
            ' Only the semester string is compared with the cached one. Any `hakki` containing "1"
            ' maps to the first semester and every other value maps to the second. Changing the
            ' subject does not reload the cache, because every dictionary below is keyed by the
            ' subject code.
            If _pubCache Is Nothing OrElse _pubCache.HakkiCode <> _hk Then
                _pubCache = DevExpress.WindowsMailClient.Win.Modules.CurriculumPublishers.LoadCache(thak, _hk, tyear)
            End If

            '-- 출판사 목록 구성 --
            Dim displayList As New List(Of String)
            ' A subject missing from the master list leaves `displayList` empty, and the check
            ' below then hides the whole panel.
            If _pubCache.MasterByCode.ContainsKey(currentSubject) Then
                displayList.AddRange(_pubCache.MasterByCode(currentSubject))
            End If
            Dim schoolPub As String = ""
            If _pubCache.SchoolByCode.ContainsKey(currentSubject) Then
                schoolPub = _pubCache.SchoolByCode(currentSubject)
            End If
            Dim availSet As HashSet(Of String) = Nothing
            If _pubCache.AvailByCode.ContainsKey(currentSubject) Then
                availSet = _pubCache.AvailByCode(currentSubject)
            End If
            ' A subject with no entry gets an empty set, so the Contains test below is simply
            ' False and the button is drawn grey.
            If availSet Is Nothing Then availSet = New HashSet(Of String)()

            ' A "기본" entry does not count as a publisher. For example, a list holding only {"기본"}
            ' gives `hasPub` = False, so the panel is hidden and no buttons are made.
            Dim hasPub As Boolean = displayList.Any(Function(p) p <> "기본")
            If Not hasPub Then
                publisherPanel.Visible = False
                Return
            End If
            publisherPanel.Visible = True
            ' The notice appears when the school has no registered publisher for this subject,
            ' meaning the value is empty or "기본".
            lblPubNotice.Visible = (schoolPub = "" OrElse schoolPub = "기본")

            '-- 가나다순 정렬 --
            displayList.Sort()

            '-- 버튼 생성 --
            For Each pName In displayList
                If pName = "기본" Then Continue For
                ' One button is made per publisher name. The "기본" entry was skipped above, so it
                ' never gets a button.
                Dim btn As New DevExpress.XtraEditors.SimpleButton()
                btn.Text = pName
                btn.Tag = pName
                btn.Appearance.Font = New Font("맑은 고딕", 9.0!)
                btn.Appearance.Options.UseBackColor = True
                btn.Appearance.Options.UseForeColor = True
                btn.Appearance.Options.UseFont = True
                btn.ButtonStyle = DevExpress.XtraEditors.Controls.BorderStyles.UltraFlat
                btn.AllowFocus = False
                btn.Cursor = Cursors.Hand
                btn.Margin = New Padding(2, 2, 2, 0)

                ' The checks run in priority order: the school's publisher, then web-available,
                ' then grey. A publisher that is both the school's and web-available is therefore
                ' drawn yellow.
                If pName = schoolPub Then
                    '-- 우리학교 출판사: 노란 배경 --
                    btn.Appearance.BackColor = Color.FromArgb(255, 241, 143)
                    btn.Appearance.ForeColor = Color.FromArgb(60, 60, 60)
                    btn.ToolTip = "우리 학교 교과서"
                ElseIf availSet.Contains(pName) Then
                    '-- 웹 사용가능 출판사: 흰 배경 --
                    btn.Appearance.BackColor = Color.White
                    btn.Appearance.ForeColor = Color.FromArgb(80, 80, 80)
                Else
                    '-- 샘플 미제출: 연한 회색 --
                    btn.Appearance.BackColor = Color.FromArgb(245, 245, 245)
                    btn.Appearance.ForeColor = Color.FromArgb(160, 160, 160)
                    btn.ToolTip = pName & " 샘플 자료가 아직 올라오지 않았습니다."
                End If

                ' The width is the measured text width plus 24 px, with a minimum of 60 px. Text
                ' measuring 50 px gives 74, text measuring 30 px gives 60, and a failed
                ' measurement also keeps 60.
                Dim btnWidth As Integer = 60
                Try
                    Dim sz = TextRenderer.MeasureText(pName, btn.Appearance.Font)
                    btnWidth = Math.Max(60, sz.Width + 24)
                Catch
                End Try
                btn.Size = New Size(btnWidth, 26)

                ' Both handlers read the publisher name back from Tag, which was set above.
                AddHandler btn.Click, AddressOf OnPublisherButtonClick
                AddHandler btn.MouseUp, AddressOf OnPublisherButtonMouseUp
                publisherPanel.Controls.Add(btn)
                ' RoundControl is called only after the button has been added and sized, and any
                ' failure there is ignored so the button still shows.
                Try : RoundControl(btn, 6) : Catch : End Try
            Next

            '-- 노트 레이블 맨 뒤로 --
            Try : publisherPanel.Controls.SetChildIndex(lblPubNotice, publisherPanel.Controls.Count - 1) : Catch : End Try

        Catch
        End Try
    End Sub

    '================================================================================
    ' 출판사 버튼 클릭 → 확인 후 해당 출판사 자료 불러오기
    ' 출판사 버튼 우클릭 → "우리 학교 교과서로 등록"/"등록 해제" 메뉴 표시
    '================================================================================
    Private Sub OnPublisherButtonClick(sender As Object, e As EventArgs)
        Dim btn = TryCast(sender, DevExpress.XtraEditors.SimpleButton)
        If btn Is Nothing Then Return
        Dim pName As String = TryCast(btn.Tag, String)
        ' A sender that is not a SimpleButton, or a button with an empty Tag, is ignored. A left
        ' click always goes through the confirmation prompt.
        If String.IsNullOrEmpty(pName) Then Return

        '-- 좌클릭 시 확인 후 불러오기 --
        LoadSampleFromDb(pName, skipConfirm:=False)
    End Sub

    ''' <summary>
    ''' Reacts only when the right mouse button is released and returns at once for any other
    ''' button.
    ''' </summary>
    Private Sub OnPublisherButtonMouseUp(sender As Object, e As MouseEventArgs)
        '-- 우클릭: 우리 학교 설정/해제 메뉴 --
        If e.Button <> MouseButtons.Right Then Return
        Dim btn = TryCast(sender, DevExpress.XtraEditors.SimpleButton)
        If btn Is Nothing Then Return
        ' `SchoolName` receives the publisher name stored in the button's Tag.
        Dim SchoolName As String = TryCast(btn.Tag, String)
        If String.IsNullOrEmpty(SchoolName) Then Return

        Dim SchoolCode As String = If(hakki.Contains("1"), "1학기", "2학기")
        Dim schoolPub As String = ""
        ' With no cache loaded, `schoolPub` stays empty, so the menu below always offers
        ' registration.
        If _pubCache IsNot Nothing AndAlso _pubCache.SchoolByCode.ContainsKey(currentSubject) Then
            schoolPub = _pubCache.SchoolByCode(currentSubject)
        End If

        Dim cm As New ContextMenuStrip() With {.Font = New Font("맑은 고딕", 10.0!)}
        ' Disposal is wired before the menu is shown, so the menu and its font are released
        ' however it closes.
        DisposeMenuWhenClosed(cm)
        ' The menu text depends on whether the clicked publisher equals the registered school
        ' publisher. Either item drops `_pubCache` and rebuilds the strip, so the buttons are
        ' re-derived from freshly loaded data.
        If SchoolName = schoolPub Then
            Dim d = cm.Items.Add("'" & SchoolName & "' 우리 학교 교과서 등록 해제")
            AddHandler d.Click, Sub(s2, e2)
                                    _pubCache = Nothing
                                    RefreshPublisherButtons()
                                End Sub
        Else
            Dim d = cm.Items.Add("'" & SchoolName & "' 을(를) 우리 학교 교과서로 등록")
            AddHandler d.Click, Sub(s2, e2)
                                    _pubCache = Nothing
                                    RefreshPublisherButtons()
                                End Sub
        End If
        ' `e.Location` is relative to the button, so the menu opens at the click point.
        cm.Show(btn, e.Location)
    End Sub

    '-- 메뉴가 닫히면 메뉴와 글꼴을 정리 --
    Private Sub DisposeMenuWhenClosed(menu As ContextMenuStrip)
        ' Keeps its own reference to the menu's font so the font can be disposed separately after
        ' the menu.
        Dim f As Font = menu.Font
        ' Disposal is posted through BeginInvoke instead of running directly. This way the menu is
        ' not torn down inside its own Closed event, and the work runs after that event has
        ' returned.
        AddHandler menu.Closed, Sub(s, e) BeginInvoke(New Action(Sub()
                                                                      menu.Dispose()
                                                                      f.Dispose()
                                                                  End Sub))
    End Sub

    '================================================================================
    ' DB 에서 출판사 자료 불러오기
    '   1순위:웹 최신 완성본(웹DB→옮김DB→셀), 없으면 2순위:학교 원본DB→셀
    ' skipConfirm=True 면 확인 창 없이 바로 불러옴.
    '   • 웹 최신 자료가 있으면 그것을 현재 화면에 적용(저장 단추 눌러야 학교로 반영).
    '================================================================================
    Private Sub LoadSampleFromDb(pubName As String, Optional skipConfirm As Boolean = False)
        ' With `skipConfirm` True the prompt is skipped. Any answer other than Yes, such as No or
        ' closing the box, returns before the snapshot or any change to the sheet.
        If Not skipConfirm Then
            Dim ans = EduMsg.Show(
                $"지금 자료가 '{pubName}' 자료로 바뀝니다." & vbCrLf & "계속하시겠습니까?",
                "출판사 자료 불러오기",
                MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            If ans <> DialogResult.Yes Then Return
        End If

        ' The snapshot that follows is taken only after confirmation and before either load path
        ' writes to the sheet. It is also taken when both paths later find nothing.
        Dim _hk As String = If(hakki.Contains("1"), "1학기", "2학기")

        '-- 변경사항 스냅샷 (취소용) --
        TakeSnapshot()

        '-- [1순위] 웹 최신 완성본 --
        Dim webWhen As String = Nothing
        Try
            ' `isLoading` stays True only while the web copy is written, and Finally resets it
            ' even on an exception.
            isLoading = True
            ' A non-Nothing result means the web copy was applied, and the string is shown to the
            ' user as the upload time. An exception is treated like Nothing, so loading falls
            ' through to the database.
            webWhen = DevExpress.WindowsMailClient.Win.Modules.CurriculumPublishers.TryApplyFromWeb(fpSpread.ActiveSheet, thak, _hk, currentSubject, currentSubjectName, pubName, tyear)
        Catch
            webWhen = Nothing
        Finally
            isLoading = False
        End Try
        ' A successful web apply returns here, so the original database is never queried.
        If webWhen IsNot Nothing Then
            AfterSampleApplied()
            EduMsg.Show("'" & pubName & "' 자료를 불러왔습니다. 저장 단추를 눌러 적용하십시오." & vbCrLf & "(웹 최신 자료 — 올린 때 " & webWhen & ")", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        '-- [2순위] 학교 원본DB --
        Dim originalJson As String = ""
        Try
            ' A failed query reports the error and stops without touching the sheet.
            originalJson = EasyEduDb.Get교육과정원본(thak, _hk, currentSubject, pubName, tyear)
        Catch ex As Exception
            EduMsg.Show("DB 조회 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return
        End Try

        '-- 자료 없음 → 단순 안내 --
        If String.IsNullOrEmpty(originalJson) OrElse originalJson.Length < 20 Then
            ' Text that is empty or shorter than 20 characters is treated as no data rather than
            ' passed to the JSON parser.
            EduMsg.Show("'" & pubName & "' 원본 자료가 없습니다.", "원본 없음", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End If

        '-- 로드 중 isLoading 보호 --
        Try
            isLoading = True
            ' The active sheet is overwritten with the stored JSON. AfterSampleApplied runs inside
            ' the same Try, so an exception from it is also reported as a load failure, and
            ' `isLoading` is cleared in Finally.
            DevExpress.WindowsMailClient.Win.Modules.CurriculumGridJson.ApplyJsonToSheet(fpSpread.ActiveSheet, originalJson, 0, Nothing, False)
            AfterSampleApplied()
            EduMsg.Show("'" & pubName & "' 자료를 불러왔습니다. 저장 단추를 눌러 적용하십시오.", "완료", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Catch ex As Exception
            EduMsg.Show("자료 불러오기 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Finally
            isLoading = False
        End Try
    End Sub

    '================================================================================
    ' 원본DB 에 있는 출판사 원본 목록을 메뉴로 표시.
    '   선택 시에도 "이 출판사 자료로 바꾸시겠습니까?" 확인을 거친다.
    '================================================================================
    Private Sub ShowOriginalPicker()
        ' Query failures and menu-building failures are all reported through the single Catch at
        ' the end.
        Try
            '-- 현재 학기코드로 변환 --
            Dim _hk As String = If(hakki.Contains("1"), "1학기", "2학기")
            '-- DB에서 해당 학년, 해당 학기, 과목에 대한 출판사 목록 조회 --
            Dim pubs As DataTable = EasyEduDb.Get교육과정원본출판사목록(thak, _hk, currentSubject, tyear)
            ' When the query returns Nothing or zero rows, the user is shown guidance instead of
            ' an empty menu.
            If pubs Is Nothing OrElse pubs.Rows.Count = 0 Then
                EduMsg.Show($"{thak}학년 {_hk} {currentSubjectName} 원본 자료가 아직 없습니다." & vbCrLf & "위 [출판사 자료] 줄에서 출판사를 눌러 웹에서 받아 보십시오.", "원본 불러오기",
                            MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            '-- 메뉴 생성 및 표시 --
            Dim menu As New ContextMenuStrip() With {.Font = New Font("맑은 고딕", 10.0!)}
            DisposeMenuWhenClosed(menu)
            For Each row As DataRow In pubs.Rows
                ' Both columns are trimmed. An empty source shows only the name, while for example
                ' publisher "A" with source "B" shows as "  A  (B)".
                Dim publisher As String = row("출판사").ToString().Trim()
                Dim src As String = row("출처").ToString().Trim()
                Dim item = menu.Items.Add("  " & publisher & If(src = "", "", "  (" & src & ")"))
                ' publisher is declared inside the loop, so each menu item's handler keeps its
                ' own publisher name rather than the last row's.
                AddHandler item.Click, Sub(sender, e)
                                           '-- 확인창 후 로드 --
                                           LoadSampleFromDb(publisher)
                                       End Sub
            Next
            ' The cursor's screen position is converted to spreadsheet coordinates, so the menu
            ' opens where the mouse is.
            menu.Show(fpSpread, fpSpread.PointToClient(Cursor.Position))

        Catch ex As Exception
            EduMsg.Show("원본 목록 조회 실패: " & ex.Message, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    '================================================================================
    ' 샘플 적용 후 후처리 (모든 경로 공통)
    '================================================================================
    Private Sub AfterSampleApplied()
        ' Each of the first three steps has its own Try, so one failing does not stop the others.
        ' `isDirty` is set whatever happens, and the loaded sample stays unsaved until the user
        ' saves.
        Try : StretchMainColumn() : Catch : End Try
        Try : FillApplyDates() : Catch : End Try
        Try : ApplySimpleView() : Catch : End Try
        ' OnDualSemesterClick checks this flag to decide whether to save before switching
        ' semesters.
        isDirty = True
        UpdateInfoPanel()
        UpdateUndoLabel()
    End Sub

#End Region

#Region "DB 없는 과목 처리"

    '================================================================================
    ' 검인정 설정
    '================================================================================
    Private Sub OnCheckbookSettingClick(sender As Object, e As EventArgs) Handles btn검인정설정.Click
        ' The dialog result is ignored, and the cache is dropped unconditionally once the dialog
        ' closes. Any change made in the dialog therefore shows in the rebuilt buttons.
        Try
            '-- 검인정 설정 다이얼로그 열기 --
            Using dlg As New TextbookSelectForm()
                dlg.ShowDialog(Me)
            End Using
            '-- 검인정 설정 후 화면 갱신 --
            _pubCache = Nothing
            RefreshPublisherButtons()
        Catch ex As Exception
            EduMsg.Show("검인정 설정 폼 오류: " & ex.Message, "검인정 설정", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

#End Region

#Region "1·2학기 나란히 열기"

    Private Sub OnDualSemesterClick(sender As Object, e As EventArgs) Handles btn12학기.Click
        Try
            ' Unsaved changes are saved first, so switching this form to the first semester and
            ' opening a second form loses no edits.
            If isDirty Then OnSave(Nothing, Nothing)
            '-- 현재 2학기 상태라면 먼저 1학기로 전환(저장은 이미 위에서). --
            If hakki.Contains("2") Then
                ' `isLoading` is True while the combo and data are rebuilt. If that code throws,
                ' the Catch below resets the flag.
                hakki = "1학기"
                isLoading = True
                RebuildAssignCombo(currentSubject, thak, currentBan)
                LoadSubjectData(currentSubject)
                isLoading = False
                UpdateSemesterButtons()
                UpdateHeader()
            End If
            '-- 두 번째 폼은 2학기로 연다 --
            Dim f2 As New JeondamCurriculumForm()
            ' The new form is opened with the same subject, grade and class values, but for the
            ' second semester. An exception there reaches this method's Catch.
            f2.SwitchToSemesterForDual("2학기", currentSubject, thak, currentBan)
            f2.Show()
            '-- 좌/우 반반 배치: 현재 폼이 있는 화면의 작업면을 절반씩 나눠 쓴다 --
            Try
                Dim area As Rectangle = Screen.FromControl(Me).WorkingArea
                ' Integer division is used here. With a working width of 1921 px, `half` is 960,
                ' so the left form is 960 wide and the right form starts 960 px in, leaving one
                ' pixel unused.
                Dim half = area.Width \ 2
                Me.SetBounds(area.Left, area.Top, half, area.Height)
                f2.SetBounds(area.Left + half, area.Top, half, area.Height)
            Catch
            End Try
            ' The second form is brought forward first so that this form ends up in front.
            f2.BringToFront() : Me.BringToFront()
        Catch ex As Exception
            ' Resets the flag in case an exception came between setting and clearing it above.
            isLoading = False
            EduMsg.Show("1·2학기 나란히 열기 오류: " & ex.Message, "1·2학기", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

    ''' <summary>나란히 열기로 생성된 폼을 지정 학기·과목·반으로 초기화한다.</summary>
    Friend Sub SwitchToSemesterForDual(hk As String, code As String, grade As Integer, ban As Integer)
        Try
            ' `hakki` is set before the rebuild so the load uses the requested semester. On
            ' failure, `isLoading` is cleared and the exception is rethrown to the caller's Catch.
            hakki = hk
            isLoading = True
            RebuildAssignCombo(code, grade, ban)
            LoadSubjectData(currentSubject)
            isLoading = False
            UpdateSemesterButtons()
            UpdateHeader()
        Catch
            isLoading = False
            Throw
        End Try
    End Sub

#End Region

    Private Sub OnShareClick(sender As Object, e As EventArgs) Handles btn과목공유.Click
        ' Opens the modal dialog for sharing and downloading this subject's curriculum.
        ShowShareDialog()
    End Sub

    Private Sub ShowShareDialog()
        Try
            '-- 컨텍스트 채우기 --
            If fpSpread.Sheets.Count = 0 OrElse fpSpread.ActiveSheet Is Nothing Then Return
            If Not EduApiClient.UseServerApi() Then
                EduMsg.Show("과목 공유는 서버 연결이 필요합니다.", "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            ' These locals are captured by the dialog's handlers, so they keep the values from the
            ' moment the dialog opened.
            Dim Region As String = AppSettings.gCity
            Dim School As String = AppSettings.gSchool
            Dim Semester As String = tyear
            ' This mapping tests for "2" first, unlike the other methods, which test for "1". For
            ' example, "1학기" gives the first semester and "2학기" the second.
            Dim Subject As String = If(hakki.Contains("2"), "2학기", "1학기")
            Dim SubjectCode As String = currentSubject
            Dim DisplayName As String = currentSubjectName
            ' A missing teacher name gives just the "전-" prefix.
            Dim Publisher As String = "전-" & If(AppSettings.gTeacher, "").Trim()

            '-- 모달 다이얼로그 --
            Using Owner As New EduXtraForm() With {
            .Text = $"과목 공유({DisplayName})",
            .ClientSize = New Size(760, 540),
            .StartPosition = FormStartPosition.CenterParent,
            .Font = New Font("맑은 고딕", 10.0!),
            .BackColor = Color.White,
            .FormBorderStyle = FormBorderStyle.FixedDialog,
            .MinimizeBox = False, .MaximizeBox = False, .ShowInTaskbar = False
        }

                '-- 헤더 --
                Dim Panel As New Panel() With {.Dock = DockStyle.Top, .Height = 66}
                Dim Title As String = $"{thak}학년 {Subject} · {DisplayName}" & "   ·   올리는 이름: " & Publisher
                ' The gradient and the title are redrawn on each Paint, and the title font is
                ' created and disposed within each paint.
                AddHandler Panel.Paint, Sub(sender, e)
                                            Dim r As Rectangle = Panel.ClientRectangle
                                            Using br As New System.Drawing.Drawing2D.LinearGradientBrush(r, Color.FromArgb(31, 78, 140), Color.FromArgb(47, 111, 180), 0.0F)
                                                e.Graphics.FillRectangle(br, r)
                                            End Using
                                            Using t As New Font("맑은 고딕", 12.0!, FontStyle.Bold)
                                                e.Graphics.DrawString(Title, t, Brushes.White, 22, 18)
                                            End Using
                                        End Sub

                Dim lblSub As New Label() With {
            .Text = "같은 학년 선생님과 " & DisplayName & " 교육과정을 주고받습니다.",
            .Font = New Font("맑은 고딕", 10.0!), .ForeColor = Color.FromArgb(60, 70, 85),
            .Location = New Point(22, 78), .Size = New Size(716, 44)
        }
                ' While checked, the list is filtered by `SubjectCode`. Unchecking passes an empty
                ' code.
                Dim OwnOnlyCheck As New CheckBox() With {.Text = "이 과목만", .Checked = True, .AutoSize = True,
                                           .Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold), .Location = New Point(24, 126)}

                Dim Grid As New DataGridView() With {
            .Location = New Point(24, 154), .Size = New Size(712, 286),
            .Anchor = AnchorStyles.Top Or AnchorStyles.Bottom Or AnchorStyles.Left Or AnchorStyles.Right,
            .Font = New Font("맑은 고딕", 10.0!), .BackgroundColor = Color.White, .BorderStyle = BorderStyle.FixedSingle,
            .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .AllowUserToResizeRows = False,
            .RowHeadersVisible = False, .MultiSelect = False, .ReadOnly = True,
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect, .EnableHeadersVisualStyles = False,
            .ColumnHeadersHeight = 34, .ScrollBars = ScrollBars.Vertical
        }
                Grid.RowTemplate.Height = 30
                Grid.ColumnHeadersDefaultCellStyle.BackColor = Color.FromArgb(47, 111, 180)
                Grid.ColumnHeadersDefaultCellStyle.ForeColor = Color.White
                Grid.ColumnHeadersDefaultCellStyle.Font = New Font("맑은 고딕", 9.5!, FontStyle.Bold)
                Grid.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                Grid.GridColor = Color.FromArgb(226, 232, 240)

                Dim StatusLabel As New Label() With {.AutoSize = True, .Font = New Font("맑은 고딕", 9.5!),
            .ForeColor = Color.FromArgb(90, 100, 115), .Location = New Point(24, 450)}

                ' Reloads the shared items and rebinds the grid. It runs when the dialog is first
                ' shown, after a send, after a delete and whenever the checkbox changes.
                Dim OnDone As Action = Sub()
                                           Dim items = FormSubjectShare.LoadSharedForSubject(Region, School, Semester,
                                                    Subject, If(OwnOnlyCheck.Checked, SubjectCode, ""), thak)
                                           FormSubjectShare.BindToGrid(items, Grid, OwnOnlyCheck.Checked)
                                           StatusLabel.Text = $"같은 학년 선생님과 나눈 자료  {items.Count}건"
                                       End Sub

                ' White buttons get dark text and keep a visible border. Coloured buttons get
                ' white text and no border.
                Dim ButtonFactory = Function(t As String, x As Integer, w As Integer, bc As Color) As Button
                                        Dim b As New Button() With {.Text = t, .Size = New Size(w, 40), .Location = New Point(x, 480),
                                                .Font = New Font("맑은 고딕", 10.5!, FontStyle.Bold), .TextAlign = ContentAlignment.MiddleCenter,
                                                .FlatStyle = FlatStyle.Flat, .BackColor = bc, .Cursor = Cursors.Hand,
                                                .Anchor = AnchorStyles.Bottom Or AnchorStyles.Left}
                                        b.ForeColor = If(bc = Color.White, Color.FromArgb(52, 73, 94), Color.White)
                                        b.FlatAppearance.BorderColor = Color.FromArgb(200, 210, 222)
                                        If bc <> Color.White Then b.FlatAppearance.BorderSize = 0
                                        Return b
                                    End Function

                Dim btnSend = ButtonFactory("⬆ " & DisplayName & " 공유", 24, 170, Color.FromArgb(19, 141, 117))
                Dim btnApply = ButtonFactory("⬇ 다운로드 적용", 206, 150, Color.FromArgb(47, 111, 180))
                Dim btnDel = ButtonFactory("내가 올린 것 내리기", 368, 160, Color.White) : btnDel.Visible = False
                Dim btnClose = ButtonFactory("닫기", 640, 96, Color.White)
                ' The Cancel DialogResult lets the close button end ShowDialog without a Click
                ' handler.
                btnClose.Anchor = AnchorStyles.Bottom Or AnchorStyles.Right : btnClose.DialogResult = DialogResult.Cancel

                ' The list is refreshed after a send so the new upload shows in the grid.
                AddHandler btnSend.Click, Sub(sender, e)
                                              SendClick_Inline(Region, School, Semester, Subject, SubjectCode, DisplayName, Publisher)
                                              OnDone()
                                          End Sub
                ' Applying a download does not reload the list.
                AddHandler btnApply.Click, Sub(sender, e) ApplyFromGrid_Inline(Grid)
                AddHandler btnDel.Click, Sub(sender, e)
                                             If Grid.CurrentRow Is Nothing Then Return
                                             Dim oldId As Integer = 0
                                             ' The id is read from the current row's Tag. A Tag
                                             ' that cannot be converted leaves 0 and is still
                                             ' passed on.
                                             Try : oldId = CInt(Grid.CurrentRow.Tag) : Catch : End Try
                                             DeleteShare_Inline(oldId, AppSettings.gTeacher)
                                             OnDone()
                                         End Sub
                AddHandler OwnOnlyCheck.CheckedChanged, Sub(sender, e) OnDone()

                Owner.Controls.AddRange(New Control() {lblSub, OwnOnlyCheck, Grid, StatusLabel, btnSend, btnApply, btnDel, btnClose})
                Owner.Controls.Add(Panel) : Panel.BringToFront()  '-- 헤더는 맨 위에 둔다 --
                ' Loading is deferred until Shown, so the dialog appears before the server is
                ' queried.
                AddHandler Owner.Shown, Sub(sender, e)
                                            OnDone()
                                        End Sub
                ' ShowDialog blocks until the dialog closes. The Using block then disposes the
                ' dialog and the controls it owns.
                Owner.ShowDialog(Me)
            End Using

        Catch ex As Exception
            ' Any failure while building or running the dialog is shown as a warning rather than
            ' propagating out of the click handler.
            EduMsg.Show("과목 공유 오류: " & ex.Message, "과목 공유", MessageBoxButtons.OK, MessageBoxIcon.Warning)
        End Try
    End Sub

End Class

End Namespace
