' Builds the row of sample-download buttons on publisherPanel and loads the chosen sample into the
' active sheet of fpSpread. RefreshPublisherButtons reads the per-subject publisher lists from the
' session cache, reloading it with LoadCheckbookCache when the semester changes. It then draws
' either a single 기본 button with extra variant and city buttons, or one button per publisher. A
' click goes through LoadSampleFromDb or LoadSampleFromDbDirect into 샘플적용코어, which fetches rows
' with 웹샘플받기, writes them into the grid while isLoading is set, and then reruns the grid's fill
' and refresh steps. A right-click opens a menu that hands the publisher to PublisherRegistration
' for registering or unregistering it.
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class EduCurriculumEditForm
    
    Inherits EduXtraForm

#Region "상태 변수"

#End Region

#Region "체크업 캐시"

#End Region

#Region "창체 샘플 변형 / 입학초기 시도"

#End Region

#Region "체크북 다중 출판사 토글"
    ' 출판사 버튼 옆 조회 토글 버튼

    ' 학기별 조회 토글


#End Region

    ' ▼ 추가: 비교과영역 DB 원본 데이터 보관용
    ' ▼ 추가: 학교행사 DB 원본 데이터 보관용

#Region " 샘플 자료 불러오기 (DB형) "

    Private Sub RefreshPublisherButtons()
        ' Every later step adds to or reorders publisherPanel, so nothing can be drawn without it.
        If publisherPanel Is Nothing Then Return  ' 해당 학교급/학년 패널 없음
        ' 1. 기존 출판사 버튼 제거 (라벨 제외). 체크북 다중출판사 토글 버튼은 보존
        Dim toRemove As New List(Of System.Windows.Forms.Control)
        ' Removes only the buttons made by earlier calls. The label, the 기본 button, the notice and
        ' the lookup toggle controls are reused across refreshes.
        For Each ctrl As System.Windows.Forms.Control In publisherPanel.Controls
            If ctrl Is lblPublisherLabel OrElse ctrl Is btnPubBasic OrElse ctrl Is lblPubNotice Then
                Continue For
            End If
            '★ 체크북 다중출판사 토글 컨트롤: 보존 ★
            If ctrl Is johoeLabel OrElse ctrl Is hakJohoeLabel OrElse ctrl Is johoeSpacer Then Continue For
            If _assemblyButtons IsNot Nothing AndAlso _assemblyButtons.Values.Contains(DirectCast(ctrl, SimpleButton)) Then Continue For
            If _semesterAssemblyButtons IsNot Nothing AndAlso _semesterAssemblyButtons.Values.Contains(DirectCast(ctrl, SimpleButton)) Then Continue For
            toRemove.Add(ctrl)
        Next
        ' The controls are collected first and removed afterwards, because removing them from
        ' Controls while enumerating it would break the For Each.
        For Each ctrl In toRemove
            publisherPanel.Controls.Remove(ctrl)
            ctrl.Dispose()
        Next


        ' 2. DB에서 출판사 목록 로드 (세션 캐시 사용)
        Dim hakkiCode As String = If(hakki.Contains("1"), "1학기", "2학기")
        ' Reloads the cache when it was never loaded or was loaded for the other semester. For
        ' example, switching from 1학기 to 2학기 changes hakkiCode, so the cache is rebuilt.
        If cachedMasterByCode Is Nothing OrElse cachedHakkiCode <> hakkiCode Then
            LoadCheckbookCache()
        End If

        Dim pubList As New List(Of String)
        ' A subject with no cache entry leaves pubList empty, which falls into the no-variants
        ' branch below.
        If cachedMasterByCode IsNot Nothing AndAlso cachedMasterByCode.ContainsKey(currentSubject) Then
            pubList.AddRange(cachedMasterByCode(currentSubject))
        End If

        ' websitePick is the publisher already registered for this subject. It stays "" when none
        ' is cached.
        Dim websitePick As String = ""
        If cachedSchoolByCode IsNot Nothing AndAlso cachedSchoolByCode.ContainsKey(currentSubject) Then
            websitePick = cachedSchoolByCode(currentSubject)
        End If

        ' 3. 샘플 업로드된 출판사 집합
        Dim availSet As HashSet(Of String) = Nothing
        If cachedAvailByCode IsNot Nothing AndAlso cachedAvailByCode.ContainsKey(currentSubject) Then
            availSet = cachedAvailByCode(currentSubject)
        End If
        ' An empty set stands in for a missing entry, so every publisher button is then drawn in
        ' the dimmed style.
        If availSet Is Nothing Then availSet = New HashSet(Of String)()

        ' 4. 3학년 이상이고 '기본' 외 출판사가 있을 때만 출판사 버튼을 표시
        Dim hasChangcheVariants As Boolean = (thak >= 3) AndAlso pubList.Any(Function(p) p <> "기본")
        If Not hasChangcheVariants Then
            ' 변형이 없는 경우: "샘플 자료 다운" 라벨 + 기본 버튼
            lblPublisherLabel.Text = "샘플 자료 다운"
            btnPubBasic.Visible = True
            btnPubBasic.Tag = "기본"
            lblPubNotice.Visible = False

            ' 기본 버튼 스타일·라운드
            Try : ApplyPublisherButtonStyle(btnPubBasic, False) : Catch : End Try
            Try : RoundControl(btnPubBasic, 6) : Catch : End Try

            ' 창체 변형 버튼 추가
            Try : AddChangcheVariantButtons() : Catch : End Try

            ' 입학초기 시도 버튼 추가
            Try : AddSidoIpchagiButton() : Catch : End Try
            Return
        End If

        ' 5. '출판사자료다운' 라벨 (기본 버튼 숨김)
        lblPublisherLabel.Text = "출판사자료다운"
        btnPubBasic.Visible = False
        ' 우리 학교 출판사가 정해지지 않았으면 안내 표시
        lblPubNotice.Visible = (websitePick = "" OrElse websitePick = "기본")

        ' Sorting with the default string comparer gives the buttons a stable order, whatever
        ' order the cache holds them in.
        pubList.Sort()
        For Each pub As String In pubList
            If pub = "기본" Then Continue For
            Dim btn As New SimpleButton With {
                .Text = pub,
                .Tag = pub
            }
            btn.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            btn.Appearance.Options.UseBackColor = True
            btn.Appearance.Options.UseForeColor = True
            btn.Appearance.Options.UseFont = True
            btn.ButtonStyle = Global.DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            btn.AllowFocus = False
            btn.Cursor = Cursors.Hand
            btn.Margin = New Padding(2, 2, 2, 0)

            ' The style is chosen by priority. The registered publisher gets the highlighted style
            ' even without an uploaded sample. Otherwise, a publisher with a sample gets the
            ' normal style, and the rest are greyed and get a tooltip.
            Dim hasSample As Boolean = availSet.Contains(pub)
            Dim 선택중 As Boolean = (pub = websitePick)

            If 선택중 Then
                ApplyPublisherButtonStyle(btn, True)
            ElseIf hasSample Then
                ApplyPublisherButtonStyle(btn, False)
            Else
                ' 샘플이 업로드되지 않은 출판사는 흐리게 표시
                btn.Appearance.BackColor = System.Drawing.Color.FromArgb(245, 245, 245)
                btn.Appearance.ForeColor = System.Drawing.Color.FromArgb(160, 160, 160)
                btn.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
                btn.ToolTip = pub & " 샘플 자료가 아직 업로드되지 않았습니다."
            End If

            ' The width is the text width plus 24 px, with a floor of 60. For example, text 50 px
            ' wide gives 74, and text 30 px wide gives 54, which is raised to 60.
            Dim desired As Integer = 60
            Try
                desired = System.Windows.Forms.TextRenderer.MeasureText(pub, btn.Appearance.Font).Width + 24
                If desired < 60 Then desired = 60
            Catch
            End Try
            btn.Size = New System.Drawing.Size(desired, 26)
            ' Left-click loads the sample. MouseUp handles the right-click registration menu.
            AddHandler btn.Click, AddressOf OnPublisherButtonClick
            AddHandler btn.MouseUp, AddressOf OnPublisherButtonMouseUp
            publisherPanel.Controls.Add(btn)
            Try : RoundControl(btn, 6) : Catch : End Try
        Next

        ' 안내 라벨을 맨 뒤로 이동
        Try : publisherPanel.Controls.SetChildIndex(lblPubNotice, publisherPanel.Controls.Count - 1) : Catch : End Try
        ' 조회 토글 그룹은 출판사 행의 맨 뒤로 보내 다른 출판사 버튼과 분리
        Try
            Dim togs As New List(Of System.Windows.Forms.Control)
            If johoeSpacer IsNot Nothing Then togs.Add(johoeSpacer)
            If johoeLabel IsNot Nothing Then togs.Add(johoeLabel)
            If _assemblyButtons IsNot Nothing Then togs.AddRange(_assemblyButtons.Values)
            If hakJohoeLabel IsNot Nothing Then togs.Add(hakJohoeLabel)
            If _semesterAssemblyButtons IsNot Nothing Then togs.AddRange(_semesterAssemblyButtons.Values)
            For Each tg As System.Windows.Forms.Control In togs
                ' Only controls actually parented to publisherPanel are moved. SetChildIndex needs
                ' the control to belong to that collection.
                If tg IsNot Nothing AndAlso tg.Parent Is publisherPanel Then
                    publisherPanel.Controls.SetChildIndex(tg, publisherPanel.Controls.Count - 1)
                End If
            Next
        Catch : End Try

        ' '조회' 단추 자리 맞춤
        Try : 조회단추자리맞춤() : Catch : End Try

    End Sub

    ' 현재 과목에 등록된 창체 샘플 변형 버튼 추가
    Private Sub AddChangcheVariantButtons()
        ' Subjects with no entry in 창체샘플벌 get no variant buttons.
        If Not 창체샘플벌.ContainsKey(currentSubject) Then Return
        Dim variants As String() = 창체샘플벌(currentSubject)
        For Each variantName As String In variants
            Dim vb As New SimpleButton With {.Text = variantName, .Tag = variantName}
            vb.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            vb.Appearance.Options.UseBackColor = True
            vb.Appearance.Options.UseForeColor = True
            vb.Appearance.Options.UseFont = True
            vb.ButtonStyle = Global.DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
            vb.AllowFocus = False
            vb.Cursor = Cursors.Hand
            vb.Margin = New Padding(2, 2, 2, 0)
            ' Variant buttons always use the unselected style, because no selection state is
            ' tracked for them.
            ApplyPublisherButtonStyle(vb, False)
            ' The width has a floor of 48 px with 20 px padding. For example, text 20 px wide
            ' keeps 48, and text 40 px wide gives 60.
            Dim w As Integer = 48
            Try
                Dim sz As System.Drawing.Size = System.Windows.Forms.TextRenderer.MeasureText(vb.Text, vb.Appearance.Font)
                If sz.Width + 20 > w Then w = sz.Width + 20
            Catch
            End Try
            vb.Size = New System.Drawing.Size(w, 26)
            ' The Tag holds the variant name, so OnPublisherButtonClick passes it to
            ' LoadSampleFromDb as the publisher name.
            AddHandler vb.Click, AddressOf OnPublisherButtonClick
            publisherPanel.Controls.Add(vb)
            Try : RoundControl(vb, 6) : Catch : End Try
        Next
    End Sub

    ' 입학초기 시도: 1학년 1학기 자/창 과목에 해당 시도 버튼 추가
    Private Sub AddSidoIpchagiButton()
        ' Runs only when thak is 1, the subject is 자 or 창, and hakki contains "1".
        If thak <> 1 OrElse (currentSubject <> "자" AndAlso currentSubject <> "창") OrElse Not hakki.Contains("1") Then Return
        Dim gCity As String = ""
        ' AppSettings.gCity is used first. If it is blank, the 시도 setting stored in the database
        ' is used instead.
        Try : gCity = (AppSettings.gCity & "").Trim : Catch : End Try
        If gCity = "" Then
            Try : gCity = (Data.EasyEduDb.GetSetting("시도", "") & "").Trim : Catch : End Try
        End If
        ' The button is added only when the resolved city appears in 입학초기시도.
        If gCity = "" OrElse Not 입학초기시도.Contains(gCity) Then Return
        Dim b As New SimpleButton With {.Text = gCity & " (입학초기 포함)", .Tag = gCity}
        b.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
        b.Appearance.Options.UseBackColor = True
        b.Appearance.Options.UseForeColor = True
        b.Appearance.Options.UseFont = True
        b.ButtonStyle = Global.DevExpress.XtraEditors.Controls.BorderStyles.NoBorder
        b.AllowFocus = False
        b.Cursor = Cursors.Hand
        b.Margin = New Padding(2, 2, 2, 0)
        ApplyPublisherButtonStyle(b, False)
        Dim w As Integer = 60
        ' Unlike the other buttons, there is no minimum width here. If measuring fails, the width
        ' stays at 60.
        Try : w = System.Windows.Forms.TextRenderer.MeasureText(b.Text, b.Appearance.Font).Width + 24 : Catch : End Try
        b.Size = New System.Drawing.Size(w, 26)
        AddHandler b.Click, AddressOf OnPublisherButtonClick
        publisherPanel.Controls.Add(b)
        Try : RoundControl(b, 6) : Catch : End Try
    End Sub

#Region "출판사 버튼 색상 테마"

    ''' <summary>
    ''' 출판사/샘플 버튼 색상 적용.
    ''' 선택 상태는 노란 배경(255,235,80), 비선택 상태는 회색 배경(234,234,234).
    ''' </summary>
    Private Sub ApplyPublisherButtonStyle(btn As SimpleButton, selected As Boolean)
        ' Selected buttons also switch to bold. Each branch sets its own hover colours through
        ' SetHover, so the hover tint matches the base state.
        If selected Then
            btn.Appearance.BackColor = System.Drawing.Color.FromArgb(255, 235, 80)
            btn.Appearance.ForeColor = System.Drawing.Color.FromArgb(120, 60, 0)
            btn.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!, System.Drawing.FontStyle.Bold)
            SetHover(btn, System.Drawing.Color.FromArgb(255, 243, 130), System.Drawing.Color.FromArgb(120, 60, 0))
        Else
            btn.Appearance.BackColor = System.Drawing.Color.FromArgb(234, 234, 234)
            btn.Appearance.ForeColor = System.Drawing.Color.FromArgb(50, 50, 50)
            btn.Appearance.Font = New System.Drawing.Font("맑은 고딕", 9.0!)
            SetHover(btn, System.Drawing.Color.FromArgb(220, 230, 242), System.Drawing.Color.FromArgb(50, 50, 50))
        End If
    End Sub

#End Region

    ''' <summary>출판사 버튼 우클릭 → 우리 학교 출판사 등록/해제 컨텍스트 메뉴</summary>
    Private Sub OnPublisherButtonMouseUp(sender As Object, e As MouseEventArgs)
        ' reg carries the form, publisher name and semester string into the menu item's Click
        ' handler.
        Dim reg As New PublisherRegistration()
        reg.OwnerForm = Me
        If e.Button <> System.Windows.Forms.MouseButtons.Right Then Return
        Dim btn As SimpleButton = TryCast(sender, SimpleButton)
        If btn Is Nothing Then Return
        reg.PublisherName = TryCast(btn.Tag, String)
        ' Buttons without a string Tag are ignored.
        If String.IsNullOrEmpty(reg.PublisherName) Then Return
        reg.SchoolCode = If(hakki.Contains("1"), "1학기", "2학기")
        Dim currentPick As String = ""
        If cachedSchoolByCode IsNot Nothing AndAlso cachedSchoolByCode.ContainsKey(currentSubject) Then currentPick = cachedSchoolByCode(currentSubject)
        Dim popup As New ContextMenuStrip()
        ' The menu offers unregistering when the clicked publisher matches the cached pick for the
        ' current subject, and registering otherwise.
        If reg.PublisherName = currentPick Then
            Dim unregItem As ToolStripItem = popup.Items.Add("'" & reg.PublisherName & "' 우리 학교 출판사 등록 해제")
            AddHandler unregItem.Click, AddressOf reg.OnUnregisterClick
        Else
            Dim regItem As ToolStripItem = popup.Items.Add("'" & reg.PublisherName & "' 을(를) 우리 학교 출판사로 등록")
            AddHandler regItem.Click, AddressOf reg.OnRegisterClick
        End If
        ' Disposal is posted through BeginInvoke, so it runs after the current event handling ends
        ' rather than inside the menu's own Closed event.
        AddHandler popup.Closed, Sub(s, a) Me.BeginInvoke(New MethodInvoker(AddressOf popup.Dispose))
        popup.Show(btn, e.Location)
    End Sub

    ''' <summary>
    ''' The 기본 button is wired by Handles at design time. Dynamic buttons go through
    ''' OnPublisherButtonClick and their Tag instead.
    ''' </summary>
    Private Sub OnPublisherBasicClick(sender As Object, e As EventArgs) Handles btnPubBasic.Click
        LoadSampleFromDb("기본")
    End Sub

    Private Sub OnPublisherButtonClick(sender As Object, e As EventArgs)
        Dim btn As SimpleButton = TryCast(sender, SimpleButton)
        If btn Is Nothing Then Return
        ' The Tag, not the displayed text, is the name passed on. For example, the city button
        ' reads "X (입학초기 포함)" but passes only X.
        Dim pubName As String = TryCast(btn.Tag, String)
        If String.IsNullOrEmpty(pubName) Then Return
        LoadSampleFromDb(pubName)
    End Sub

#Region " 웹(서버) 샘플 → 그리드 "

    ''' <summary>서버에서 출판사 샘플(표, 업로드 시각)을 받습니다. 실패 시 Nothing</summary>
    Private Function 웹샘플받기(pubName As String, hakkiCode As String) As Tuple(Of DataTable, String)
        ' Returns Nothing when the school is not registered, the server API is off, the spread has
        ' no sheets, or the table comes back null or with zero rows. Exceptions are written to
        ' Debug output and also give Nothing.
        Try
            If Not AppSettings.IsRegistered() Then Return Nothing
            If Not Services.EduApiClient.UseServerApi() Then Return Nothing
            If fpSpread.Sheets.Count = 0 Then Return Nothing
            Dim res As Tuple(Of DataTable, String) = Services.EduApiClient.CurriGet(thak, hakkiCode, currentSubject, pubName, tyear)
            If res Is Nothing OrElse res.Item1 Is Nothing OrElse res.Item1.Rows.Count = 0 Then Return Nothing
            ' A null upload time is turned into "", so callers can concatenate it safely.
            Return Tuple.Create(res.Item1, If(res.Item2, ""))
        Catch ex As Exception
            Debug.WriteLine("교육과정 웹 로드 실패: " & ex.Message)
            Return Nothing
        End Try
    End Function

#End Region

#Region " 코어 + 공용 적용 헬퍼 (출판사/과목 샘플을 활성 시트에 채움) "

    ''' <summary>
    ''' 샘플 적용 결과: (성공, 웹 자료, 업로드 시각, 풀린 고정 수, 건너뛴 줄 수, 오류 메시지)
    ''' </summary>
    Private Function 샘플적용코어(pubName As String, hakkiCode As String) As (Boolean, Boolean, String, Integer, Integer, String)
        ' Item1 is success, Item2 is whether web data was used, Item3 is the upload time, Item4 is
        ' the count of released fixes, Item5 is the count of skipped rows, and Item6 is the
        ' message.
        Dim web As Tuple(Of DataTable, String) = 웹샘플받기(pubName, hakkiCode)
        If web Is Nothing Then
            ' Every failure of 웹샘플받기 except being unregistered is reported as a connection
            ' problem, even when the real cause was an empty result or no sheets.
            If Not AppSettings.IsRegistered() Then
                Return (False, False, "", 0, 0, "등록된 학교만 서버에서 샘플 자료를 받을 수 있습니다.")
            Else
                Return (False, False, "", 0, 0, "서버에서 샘플 자료를 받지 못했습니다 — 인터넷 연결을 확인해 주세요.")
            End If
        End If

        ' skipRows holds the rows that ApplyRowsToGrid leaves untouched. Its count is returned as
        ' Item5.
        Dim skipRows As HashSet(Of Integer) = 샘플건너뛸행()
        ' The stored originals of the school-event and non-curricular rows are cleared before the
        ' new rows are written.
        Try : _행사원본.Clear() : Catch : End Try
        Try : _비교과원본.Clear() : Catch : End Try
        Dim unfixedCount As Integer = 0
        Try
            ' isLoading stays true while the grid is filled, and the Finally clears it even when
            ' applying fails.
            isLoading = True
            If web IsNot Nothing Then
                Dim isChangche As Boolean = Array.IndexOf(changcheSubjects, currentSubject) >= 0
                Modules.CurriculumSeedBuilder.ApplyRowsToGrid(fpSpread.ActiveSheet, web.Item1, isChangche, skipRows)
                ' The grid is cached locally with the "webcache" tag only when no rows were
                ' skipped and the JSON is not "{}".
                If skipRows.Count = 0 Then
                    Try
                        Dim slimJson As String = CurriculumGridToJson()
                        If slimJson <> "{}" Then Data.EasyEduDb.Save교육과정원본(thak, hakkiCode, currentSubject, currentSubjectName, pubName, tyear, slimJson, "webcache")
                    Catch
                    End Try
                End If
            End If
            ' These steps run in a fixed order after the rows are written: blank-filling,
            ' releasing fixes, row headers, fixed indicators, conflict checks, refilling event and
            ' non-curricular rows, then the combo boxes. Each step has its own Try, so one failure
            ' does not stop the rest.
            Try : Fill창체영역빈칸() : Catch : End Try
            Try : unfixedCount = 샘플다운고정풀기() : Catch : End Try
            Try : ApplyScheduleToRowHeader(Nothing) : Catch : End Try
            Try : LoadFixedIndicators() : Catch : End Try
            Try : ValidateEventFixedConflicts() : Catch : End Try
            Try : FillEventRows() : Catch : End Try
            Try : Fill비교과Rows() : Catch : End Try
            Try : SetupRelatedAreaCombos() : Catch : End Try
            ' The grid is marked dirty because the sample is only applied to the grid. The user
            ' still has to save.
            isDirty = True
            UpdateInfoPanel()
        Catch ex As Exception
            Return (False, web IsNot Nothing, "", unfixedCount, skipRows.Count, "샘플 적용 실패: " & ex.Message)
        Finally
            isLoading = False
        End Try
        Return (True, web IsNot Nothing, If(web Is Nothing, "", web.Item2), unfixedCount, skipRows.Count, "")
    End Function

#End Region

    ''' <summary>
    ''' 출판사 버튼 클릭 → 해당 출판사 샘플 로드
    ''' pubName: UI 버튼 표시 텍스트이자 출판사 표시명
    ''' </summary>
    Private Sub LoadSampleFromDb(pubName As String)
        ' 사용자 확인
        Dim chk As System.Windows.Forms.DialogResult = Utils.EduMsg.Show(
            $"'{pubName}' 샘플로 바꿉니다(고정은 풀립니다). 계속할까요?",
            "샘플 자료 불러오기",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Question)
        ' Anything other than Yes cancels before any grid change.
        If chk <> System.Windows.Forms.DialogResult.Yes Then Return

        ' The semester code comes from hakki. For example, a value containing "1" gives 1학기, and
        ' any other value gives 2학기.
        Dim hakkiCode As String = If(hakki.Contains("1"), "1학기", "2학기")
        Dim r = 샘플적용코어(pubName, hakkiCode)

        If Not r.Item1 Then
            ' An empty message falls back to the no-original-data notice. A non-empty one is shown
            ' as an error.
            If r.Item6 = "" Then
                Utils.EduMsg.Show("'" & pubName & "' 원본 데이터가 없습니다." & vbCrLf &
                                  "관리자 메뉴에서 검인정 샘플 마이그레이션을 먼저 실행하세요.",
                                  "원본 없음", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Else
                Utils.EduMsg.Show(r.Item6, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If
            Return
        End If

        Dim info As New System.Text.StringBuilder
        info.AppendLine("'" & pubName & "' 샘플을 불러왔습니다. 저장 버튼을 눌러 적용하세요.")
        ' Optional lines are added only when they apply. For example, r.Item5 = 2 adds a line
        ' saying two 행사·비교과 rows were skipped.
        If r.Item2 Then info.AppendLine("(웹 최신 자료 — 업로드 " & r.Item3 & ")")
        If r.Item5 > 0 Then info.AppendLine("행사·비교과 " & CStr(r.Item5) & "줄은 건너뛰고 다음 줄부터 채웠습니다.")
        If r.Item4 > 0 Then info.AppendLine("고정 " & CStr(r.Item4) & "건을 함께 풀었습니다(새 자료 기준으로 다시 걸어 주십시오).")
        ' TrimEnd removes the trailing line break left by the last AppendLine.
        Utils.EduMsg.Show(info.ToString().TrimEnd(), "완료",
                          MessageBoxButtons.OK, MessageBoxIcon.Information)

        ' 겹침 자동 확인
        Try : 겹침점검() : Catch : End Try
    End Sub

    ''' <summary>확인 없이 샘플 로드 — 실패할 때만 메시지 표시</summary>
    Private Sub LoadSampleFromDbDirect(pubName As String)
        ' Same core as LoadSampleFromDb, but with no confirmation and no summary. It also skips
        ' the 겹침점검 overlap check afterwards.
        Dim hakkiCode As String = If(hakki.Contains("1"), "1학기", "2학기")
        Dim r = 샘플적용코어(pubName, hakkiCode)
        If r.Item1 Then Return

        If r.Item6 <> "" Then
            Utils.EduMsg.Show(r.Item6, "오류", MessageBoxButtons.OK, MessageBoxIcon.Error)
        Else
            Utils.EduMsg.Show("'" & pubName & "' 원본 데이터가 없습니다.", "원본 없음",
                              MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Decides whether the current subject is read-only. For example, thak 1 with the split setting
    ''' on locks only 통. With it off, 바, 슬 and 즐 are locked. When thak is 3 or more, nothing is
    ''' locked.
    ''' </summary>
    Private Function IsCurrentSubjectLocked() As Boolean
        ' 3학년 이상은 잠금 없음
        If thak > 2 Then Return False

        ' AppSettings에서 현재 바슬즐 분리 설정 확인
        If AppSettings.gBaSeulJeulSplit Then
            ' 바슬즐 분리 -> 통만 수정 불가
            Return currentSubject = "통"
        Else
            ' 바슬즐 통합 -> 바/슬/즐 수정 불가
            Return currentSubject = "바" OrElse currentSubject = "슬" OrElse currentSubject = "즐"
        End If
    End Function

End Class
End Namespace
