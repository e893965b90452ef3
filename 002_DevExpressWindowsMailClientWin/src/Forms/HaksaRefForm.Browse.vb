' Browses academic-calendar and holiday data that other schools have uploaded, one school at a
' time, and shows statistics for a chosen item. A search fills `schools` with string arrays and
' sets `idx`. Element 0 of each array is passed on as 기관, element 1 is the school name, and an
' optional element 3 may mark a sample. The arrow handlers move `idx`, and `LoadSchoolAt`
' downloads that school's data into `curHaksa`, `curGong` and `curSusilsu`, which the Fill
' routines then paint into the grids. The `busy` flag is shared by every handler so that clicks
' pumped by `Application.DoEvents` cannot start a second load or statistic while one is running.
' The statistics toggle swaps `fpStat` in place of the reference grids, and the local database is
' only read, to place the ★ marks.
Imports DevExpress.WindowsMailClient.Win.Common
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services
Imports FarPoint.Win.Spread

Namespace Forms

    ''' <summary>
    ''' 참고자료 — 다른 학교가 올린 학사일정·공휴일을 ◀ ▶ 로 한 학교씩 넘겨 본다.
    ''' <para>
    ''' [상단] 🔍학교 검색창 → ◀ ▶. 학교는 검색된 것 전체를 순서대로.<br/>
    ''' [아래] 학사일정(참고) / 공휴일(참고) + <b>통계보기</b>로 고른 항목의 통계.<br/>
    ''' ★ = 우리 학교가 고른 날짜. 적용 전까지 로컬 자료는 변하지 않는다.
    ''' </para>
    ''' </summary>
    Partial Public Class HaksaRefForm
        Inherits EduXtraForm

        ' 학사일정(참고) · 공휴일(참고)은 학교를 넘길 때마다 서버에서 받아 채운다.

        '  distMode : 분포 판이 떠 있는 상태
        '  schools  : 검색된 학교들 + 'idx' = 현재 미리보기 중인 번째


        '═══════════════════════ [화살표·검색] ═══════════════════════

        Private Sub OnSearchClick(ByVal sender As Object, ByVal e As EventArgs)
            ' Handlers return at once while another load is running. This matters because
            ' `DoEvents` below lets queued clicks reach this form mid-call.
            If Me.busy Then Return
            Me.busy = True
            Try
                Dim kw As String = txtSchool.Text.Trim()
                ' 학교명을 치면 그 학교 하나만 목록에 넣는다.
                ' 빈칸이면 서버에 올라온 학교 자료 목록을 받아 화살표 목록으로 쓴다.
                If kw <> "" Then
                    ' The suffix is added only when it is missing, so "가나" and "가나초등학교" both
                    ' produce the same list entry.
                    Dim nm As String = If(kw.EndsWith("초등학교"), kw, kw & "초등학교")
                    ' The entry has exactly three elements, so `LoadSchoolAt` treats it as a
                    ' normal, non-sample source (its sample check needs `Length > 3`).
                    schools = New List(Of String())() From {New String() {AppSettings.gCity, nm, ""}}
                Else
                    lblStatus.Text = "학교 목록을 받는 중…"
                    ' Repaints the status label before the blocking server call, so the waiting
                    ' text is actually visible.
                    Application.DoEvents()
                    schools = EasyEduWebApi.Load참고학교목록("학사일정", AppSettings.gCity, 0, AppSettings.gYear, True, "all")
                End If
                ' An empty or missing list resets to a known state: `idx` becomes -1, the preview
                ' is wiped and `UpdatePos` disables both arrows.
                If schools Is Nothing OrElse schools.Count = 0 Then
                    schools = New List(Of String())()
                    idx = -1
                    ClearPreview()
                    lblStatus.Text = "참고할 수 있는 학교 자료가 아직 없습니다."
                    UpdatePos()
                    Return
                End If
                ' A successful search always starts at the first school. `LoadSchoolAt` updates
                ' the position label and the arrow states itself.
                idx = 0
                LoadSchoolAt(idx)
            Catch ex As Exception
                ' On an exception the message goes to the status bar, and `schools` and `idx` keep
                ' whatever values they had when the error occurred.
                lblStatus.Text = "조회 실패: " & ex.Message
            Finally
                ' Clearing `busy` in `Finally` lets the other handlers run again even after a
                ' failure.
                Me.busy = False
            End Try
        End Sub

        Private Sub OnPrevClick(ByVal sender As Object, ByVal e As EventArgs)
            If Me.busy Then Return
            ' With no schools loaded the arrows do nothing. The first/last messages appear only
            ' when a list exists.
            If schools.Count = 0 Then Return
            If idx <= 0 Then
                lblStatus.Text = "첫 번째 학교입니다."
                Return
            End If
            ' `idx` moves before loading. `LoadSchoolAt` catches its own download errors, so the
            ' position stays on the new school even if its data could not be fetched.
            idx -= 1
            Me.busy = True
            Try
                LoadSchoolAt(idx)
            Finally
                Me.busy = False
            End Try
        End Sub

        Private Sub OnNextClick(ByVal sender As Object, ByVal e As EventArgs)
            If Me.busy Then Return
            If schools.Count = 0 Then Return
            ' The upper bound is `Count - 1`. For example, with 5 schools the Next button stops at
            ' `idx` 4, which is shown as "5번째".
            If idx >= schools.Count - 1 Then
                lblStatus.Text = "마지막 학교입니다. 더 볼 자료가 없습니다."
                Return
            End If
            idx += 1
            Me.busy = True
            Try
                LoadSchoolAt(idx)
            Finally
                Me.busy = False
            End Try
        End Sub

        Private Sub UpdatePos()
            ' The label shows the 1-based position, e.g. `idx` 2 → "3번째", or "-" when the list is
            ' empty.
            lblPos.Text = If(schools.Count = 0, "-", CStr(idx + 1) & "번째")
            화살표잠금(btnPrev, schools.Count > 0 AndAlso idx > 0)
            화살표잠금(btnNext, schools.Count > 0 AndAlso idx < schools.Count - 1)
        End Sub

        ''' <summary>화살표 막음 색 — 열려 있으면 원색 / 막혀 있으면 옅은 회색으로 식힌다.</summary>
        Private Sub 화살표잠금(ByVal b As Button, ByVal 열림 As Boolean)
            ' Errors while restyling a button are swallowed, so a styling problem never interrupts
            ' navigation.
            Try
                If b Is Nothing Then Return
                ' The button's original colours are remembered the first time it is seen. Without
                ' this cache, disabling and then re-enabling would capture the grey as the
                ' "original" and the colours could never be restored.
                If Not _화살표원색.ContainsKey(b) Then _화살표원색(b) = Tuple.Create(b.BackColor, b.ForeColor)
                Dim 원 = _화살표원색(b)
                b.Enabled = 열림
                b.BackColor = If(열림, 원.Item1, Color.FromArgb(228, 232, 238))
                b.ForeColor = If(열림, 원.Item2, Color.FromArgb(160, 168, 180))
                b.Cursor = If(열림, Cursors.Hand, Cursors.Default)
            Catch
            End Try
        End Sub


        '═══════════════════════ [학교 자료 받기] ═══════════════════════

        Private Shared Function 날짜표기(ByVal v As String) As String
            ' "2026-08-17" / "20260817" / "2026.08.17" → "2026-08-17"
            Dim d = ParseDate(v)
            ' Input that cannot be parsed is shown unchanged rather than blanked. A null input
            ' becomes an empty string.
            Return If(d.HasValue, d.Value.ToString("yyyy-MM-dd"), If(v, ""))
        End Function

        ''' <summary>
        ''' Masks all but the last character of the name before the suffix. For example, "가나다초등학교" →
        ''' pre "가나다" → "**다초등학교". Names without the suffix are masked whole.
        ''' </summary>
        Private Function MaskSchool(ByVal name As String) As String
            Dim nm As String = (If(name, "")).Trim()
            If nm = "" Then Return ""
            Dim pre As String = nm
            Dim suf As String = ""
            If nm.EndsWith("초등학교") Then
                pre = nm.Substring(0, nm.Length - 4)
                suf = "초등학교"
            End If
            ' A one-character (or empty) prefix cannot be masked without hiding everything, so it
            ' is returned as is.
            If pre.Length <= 1 Then Return pre & suf
            Return New String("*"c, pre.Length - 1) & pre.Substring(pre.Length - 1) & suf
        End Function

        ''' <summary>
        ''' Resets the preview to blank without touching `schools` or `idx`. It is used when a
        ''' search finds nothing.
        ''' </summary>
        Private Sub ClearPreview()
            RestoreHaksaGrid()
            curHaksa.Clear() : curGong.Clear()

            Dim s = fpHaksa.ActiveSheet
            ' Loops start at row 1, leaving row 0 of the sheet unchanged. Only the weekday and
            ' date columns are cleared; column 0 keeps its contents.
            For r As Integer = 1 To s.RowCount - 1
                s.Cells(r, 1).Value = ""
                s.Cells(r, 2).Value = ""
            Next

            Dim g = fpGong.ActiveSheet
            ' Shrinking the holiday sheet to one row drops every data row while keeping row 0.
            g.RowCount = 1

            lblSchool.Text = ""
            ' Passing empty strings makes the three day labels read "--일" instead of "-".
            SetDayLabels("", "", "", "", "", "")
        End Sub

        ''' <summary>
        ''' Out-of-range indexes are ignored, which also covers `idx` -1 after an empty search.
        ''' </summary>
        Private Sub LoadSchoolAt(ByVal i As Integer)
            If i < 0 OrElse i >= schools.Count Then Return
            ' 학교를 넘기면 보던 학사일정은 내려가니 시험해보던 항목 마법사도 자동으로 정리.
            If wizardStep > 0 Then EndWizard()
            ' 새 학교 자료를 받기 전에 학사일정 판을 다시 학사일정 원래 모습으로 돌려놓음 (잔여물 방지)
            RestoreHaksaGrid()
            ' 학교를 넘기면 통계 진입 상태도 풀고 참고자료 보기로 복귀
            ShowStat(False)
            ' The wizard, the grid layout, the stats view and draft mode are all reset before
            ' downloading, so nothing from the previous school or view survives onto the new one.
            draftMode = False
            Dim 기관 = schools(i)(0)
            Dim 학교 = schools(i)(1)
            ' 출처 "sample" = 시연용 자료
            Dim 출처 As String = If(schools(i).Length > 3 AndAlso schools(i)(3) = "sample", "sample", "")
            lblStatus.Text = "자료를 받는 중…"
            ' Only the masked name is ever shown, and sample entries get a suffix marking them as
            ' in progress.
            lblSchool.Text = MaskSchool(학교) & If(출처 = "sample", "  · 작업 중", "")
            UpdatePos()
            Application.DoEvents()
            Try
                ' Three separate server calls fill the shared fields. If any one of them throws,
                ' the `Catch` below discards all three.
                curHaksa = EasyEduWebApi.Load학사일정FromWeb(기관, 학교, AppSettings.gYear, 출처)
                ' ▣ 항목명 깃발 복원: 옛 버전이 서버에 저장한 손상 행(항목명 깃발)을 화면에 보여주기 직전에 보정.
                '   (내려받은 그 순간 화면이 맞춰지고 통계에도 잘 잡힌다.)
                항목명깃발복원(curHaksa)
                curGong = EasyEduWebApi.Load공휴일FromWeb(기관, 학교, AppSettings.gYear, 출처)
                curSusilsu = EduApiClient.LoadHaksaSusilsu(기관, 학교, AppSettings.gYear, 출처)
            Catch ex As Exception
                ' Clearing matters when an early call failed: `curHaksa` or `curGong` could still
                ' hold the previous school's rows, which would otherwise be repainted under the
                ' new school's name.
                If curHaksa IsNot Nothing Then curHaksa.Clear()
                If curGong IsNot Nothing Then curGong.Clear()
                curSusilsu = Nothing
                FillHaksa() : FillGong() : FillDayCounts()
                lblStatus.Text = "자료 받기 실패: " & ex.Message
                ' On failure the grids are emptied and the error text stays in the status
                ' bar.
                Return
            End Try
            ' All three views are repainted from the fields, so the grids always mirror
            ' `curHaksa`, `curGong` and `curSusilsu`.
            FillHaksa() : FillGong() : FillDayCounts()
            ' The "no data" message is chosen only when both lists are empty. A school with
            ' holidays but no calendar rows still gets the counts message.
            If (curHaksa Is Nothing OrElse curHaksa.Count = 0) AndAlso _
               (curGong Is Nothing OrElse curGong.Count = 0) Then
                lblStatus.Text = "이 학교는 아직 올린 자료가 없습니다. ▶ 로 다음 학교를 보세요."
            Else
                lblStatus.Text = "학사일정 " & CStr(If(curHaksa Is Nothing, 0, curHaksa.Count)) & "건 · 공휴일 " & _
                    CStr(If(curGong Is Nothing, 0, curGong.Count)) & "건 (참고용 · 적용 전까지 내 자료는 그대로)"
            End If
        End Sub


        '═══════════════════════ [화면에 채우기] ═══════════════════════

        Private Sub FillHaksa()
            ' 채우는 동안 fillingHaksa를 올려 둔다. 먼저 항목 칸(요일·날짜)을 비운다.
            fillingHaksa = True
            ' The clear-then-fill happens inside `Try`, so `fillingHaksa` is lowered in `Finally`
            ' even on the early return when `curHaksa` is Nothing.
            Try
                Dim s = fpHaksa.ActiveSheet
                For r As Integer = 1 To s.RowCount - 1
                    s.Cells(r, 1).Value = ""
                    s.Cells(r, 2).Value = ""
                Next
                If curHaksa Is Nothing Then Return
                For Each row In curHaksa
                    Dim item = GetVal(row, "항목명")
                    ' Each downloaded row is placed by looking up its 항목명 in `haksaItems`. The
                    ' grid row is that index + 1, e.g. the item at index 0 lands on row 1.
                    Dim si = Array.IndexOf(haksaItems, item)
                    ' Items not in `haksaItems` are skipped. When two rows share an item name, the
                    ' later row overwrites the earlier one.
                    If si < 0 Then Continue For
                    Dim r = si + 1
                    s.Cells(r, 1).Value = GetVal(row, "요일")
                    s.Cells(r, 2).Value = 날짜표기(GetVal(row, "날짜"))
                Next
            Finally
                fillingHaksa = False
            End Try
        End Sub

        Private Sub FillGong()
            Dim s = fpGong.ActiveSheet
            Dim n = If(curGong Is Nothing, 0, curGong.Count)
            ' The sheet is sized to the data plus row 0, so leftover rows from a previous school
            ' disappear.
            s.RowCount = n + 1
            For r As Integer = 0 To n - 1
                Dim row = curGong(r)
                ' Column 0 holds a 1-based running number matching the list order of `curGong`.
                s.Cells(r + 1, 0).Value = (r + 1).ToString()
                s.Cells(r + 1, 1).Value = 날짜표기(GetVal(row, "날짜"))
                s.Cells(r + 1, 2).Value = GetVal(row, "요일")
                s.Cells(r + 1, 3).Value = GetVal(row, "휴일명")
                ' 학교 닫는 날(HaksaForm.IsSchoolClosure) = 파랑 + 굵게 / 그 외(법정공휴일) = 빨강.
                ' 휴일명 칸은 왼쪽, 나머지 칸은 가운데 정렬.
                Dim isClosure As Boolean = HaksaForm.IsSchoolClosure(GetVal(row, "휴일명"))
                ' Non-closure holidays get a fixed red, while closures use the colour constant
                ' shared with `HaksaForm`.
                Dim gc As Color = If(isClosure, HaksaForm.SCHOOL_CLOSURE_COLOR, Color.FromArgb(200, 60, 60))
                For ci As Integer = 0 To 3
                    s.Cells(r + 1, ci).ForeColor = gc
                    s.Cells(r + 1, ci).HorizontalAlignment = If(ci = 3, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
                    If isClosure Then
                        ' Font assignment is wrapped so that a failure to create the font leaves
                        ' the cell in its default font instead of aborting the fill.
                        Try : s.Cells(r + 1, ci).Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold) : Catch : End Try
                    Else
                        Try : s.Cells(r + 1, ci).Font = New Font("맑은 고딕", 11.5F) : Catch : End Try
                    End If
                Next
            Next
        End Sub

        ''' <summary>수업일수 요약("1학기^2학기^연간^…")을 상단 라벨(1학기/2학기/연간)에 표시.</summary>
        Private Sub FillDayCounts()
            Try
                ' A missing or blank summary shows "-" in every label.
                Dim s As String = If(curSusilsu, "").Trim()
                If s = "" Then
                    SetDayLabels("-", "-", "-", "-", "-", "-")
                    Return
                End If
                Dim p = s.Split("^"c)
                ' Looks up a field by position and returns it only if it parses as an integer. For
                ' example, "95^96^191" gives "95", "96" and "191", and "-" for positions 3–5
                ' because they do not exist.
                Dim v = Function(i As Integer) As String
                            If p.Length > i AndAlso Integer.TryParse(p(i).Trim(), Nothing) Then Return p(i).Trim()
                            Return "-"
                        End Function
                SetDayLabels(v(0), v(1), v(2), v(3), v(4), v(5))
            Catch
                ' A parsing error falls back to all "-" rather than leaving labels from the
                ' previous school.
                SetDayLabels("-", "-", "-", "-", "-", "-")
            End Try
        End Sub

        Private Sub SetDayLabels(ByVal s1 As String, ByVal s2 As String, ByVal yr As String, _
                                 ByVal h1 As String, ByVal h2 As String, ByVal hs As String)
            ' Only the first three values are displayed. An empty value shows "--일", while "-" is
            ' shown literally.
            lblSem1.Text = "1학기  " & If(s1 = "", "--일", s1)
            lblSem2.Text = "2학기  " & If(s2 = "", "--일", s2)
            lblYearDays.Text = "연간  " & If(yr = "", "--일", yr)
        End Sub


        '═══════════════════════ [항목명 깃발 복원] ═══════════════════════

        ''' <summary>
        ''' ▣ 옛 버전이 서버에 저장한 손상 행(항목명 깃발)을 화면·통계에 맞게 바로잡는다.
        '''   행 수가 표준 항목 수와 같을 때만: 항목명이 빈칸·"0"·"1"인 행을 행 순서대로 표준 항목명으로 되돌린다.
        '''   행 수가 다르면 건드리지 않는다.
        ''' </summary>
        Private Sub 항목명깃발복원(rows As List(Of Dictionary(Of String, String)))
            ' Repair is positional, so it runs only when the row count equals the number of
            ' standard items. Any other count leaves the rows untouched.
            If rows Is Nothing OrElse rows.Count <> haksaItems.Length Then Return
            For i As Integer = 0 To rows.Count - 1
                Dim nm As String = GetVal(rows(i), "항목명")
                ' Rows whose name is already a standard item are left alone.
                If Array.IndexOf(haksaItems, nm) >= 0 Then Continue For
                ' The condition holds exactly when the name is "", "0" or "1". Other unrecognised
                ' names are kept. For example, a row at index 3 named "0" becomes `haksaItems(3)`.
                If Not (nm <> "" AndAlso nm <> "0") OrElse nm = "1" Then
                    rows(i)("항목명") = haksaItems(i)
                End If
            Next
        End Sub


        '═══════════════════════ [자료 들여다보기] ═══════════════════════

        ' curHaksa 딕셔너리에서 항목명 키의 날짜를 찾는 도우미.
        Private Function FindDate(ByVal itemName As String) As String
            ' Returns the raw date of the first row whose item matches, or "" when there is no
            ' data or no match.
            If curHaksa Is Nothing Then Return ""
            For Each row In curHaksa
                Dim item = GetVal(row, "항목명")
                If item = itemName Then Return GetVal(row, "날짜")
            Next
            Return ""
        End Function

        ' 딕셔너리에서 값 꺼내기. 없으면 "", 있으면 앞뒤 공백을 뗀 값.
        Private Shared Function GetVal(ByVal d As Dictionary(Of String, String), ByVal key As String) As String
            ' A missing key, a null dictionary and a null value all read as "". Other values are
            ' trimmed.
            If d Is Nothing OrElse Not d.ContainsKey(key) Then Return ""
            Return If(d(key), "").Trim()
        End Function

        Private Shared Function ParseDate(ByVal s As String) As Date?
            ' Separators are stripped before checking the length. For example, "2026.08.17" →
            ' "20260817", which is split into year 2026, month 8 and day 17.
            Dim t = If(s, "").Trim().Replace(".", "").Replace("-", "").Replace("/", "")
            ' Only eight-digit forms are accepted, so shortened input like "26-8-17" yields
            ' Nothing.
            If t.Length <> 8 Then Return Nothing
            ' An impossible month or day makes the `Date` constructor throw, which is turned into
            ' Nothing.
            Try : Return New Date(CInt(t.Substring(0, 4)), CInt(t.Substring(4, 2)), CInt(t.Substring(6, 2)))
            Catch : Return Nothing : End Try
        End Function


        '═══════════════════════ [통계] ═══════════════════════
        ' ★ = 우리 학교가 고른 날짜. fpStat 한 장을 항목마다 다시 채운다.

        Private Sub ShowStat(ByVal on_ As Boolean)
            ' The stats sheet and the reference views are mutually exclusive: every panel is set
            ' from the same flag.
            statMode = on_
            fpStat.Visible = on_
            fpHaksa.Visible = Not on_
            pnlDays.Visible = Not on_
            fpGong.Visible = Not on_
            btnApply.Visible = Not on_
            lblSchool.Visible = Not on_
            If on_ Then
                ' Column widths are fitted before the sheet is brought to the front.
                FitStatColumns()
                fpStat.BringToFront()
            Else
                fpHaksa.BringToFront()
            End If
        End Sub

        '  토글: 참고자료(학사/공휴일 표) ↔ 선택 항목 통계. 버튼 글자가 클릭 결과를 말한다.
        Private Sub OnStatClick(ByVal sender As Object, ByVal e As EventArgs)
            If busy Then Return
            ' Toggling in either direction closes an open item wizard first.
            If wizardStep > 0 Then EndWizard()
            If statMode Then
                ShowStat(False)
                ' The button returns to naming the selected item, so its text describes what the
                ' next click will do.
                btnStat.Text = If(cboItem.SelectedItem Is Nothing, "통계보기", cboItem.SelectedItem.ToString() & " 통계보기")
                If idx >= 0 Then lblStatus.Text = "참고 자료 보기로 돌아왔습니다."
            Else
                RunStat()
            End If
        End Sub

        '  콤보에서 고른 항목의 통계를 fpStat에 채운다.
        '  분포 판 = '재량휴업일 며칠?','수업일수','개교기념일' / 나머지 = 많이 고른 날짜 막대. ★ = 우리 학교가 고른 날짜.
        Private Sub RunStat()
            If busy Then Return
            If wizardStep > 0 Then EndWizard()          ' 통계를 누르면 항목 마법사는 풀려난다.
            If cboItem.SelectedItem Is Nothing Then Return
            Dim item As String = cboItem.SelectedItem.ToString()
            ' With the checkbox on but no gCity value, the label still says "전국" and the
            ' distribution calls receive an empty region.
            Dim myArea As Boolean = chkMyRegion.Checked
            Dim hubo As String = If(AppSettings.gCity, "")
            Dim reg As String = If(myArea AndAlso hubo <> "", "우리 지역(" & hubo & ")", "전국")
            busy = True
            Try
                lblStatus.Text = item & " 통계를 내는 중…"
                Application.DoEvents()


                ' Three items use dedicated distribution tables and set `distMode`. All other
                ' items fall through to the ranked-date table.
                If item = DIST_ITEM Then
                    distMode = True
                    ' 재량휴업일 며칠 분포. 우리 학교의 재량휴업일 일수가 ★로 찍힌다.
                    Dim dist = EasyEduWebApi.Load재량휴업일수분포(AppSettings.gYear, If(myArea, hubo, ""))
                    FillDayDist(dist)
                    ShowStat(True)
                    btnStat.Text = "참고자료 보기"
                    ' Our school's count is the number of distinct local holiday dates whose name
                    ' contains 재량 or 학교장.
                    Dim ours As Integer = OurDatesForItem("재량휴업일").Count
                    If dist Is Nothing OrElse dist.Count = 0 Then
                        lblStatus.Text = "재량휴업일 며칠 분포 — " & reg & " 자료가 없습니다."
                    Else
                        lblStatus.Text = "재량휴업일 며칠 분포 — " & reg & " 자료 기준 · 우리 학교 " & CStr(ours) & "일(★)"
                    End If


                ElseIf item = SUSILSU_ITEM Then
                    '  수업일수: 1학기/2학기/연간 세 분포를 나란히.
                    distMode = True
                    Dim susilsu = EasyEduWebApi.Load수업일수분포(AppSettings.gYear, If(myArea, hubo, ""))
                    Dim ours As Integer() = OurSusilsu()
                    ' The four parts of the server result are passed through unchanged, together
                    ' with our three day counts.
                    FillSusilsuDist(susilsu.Item1, susilsu.Item2, susilsu.Item3, susilsu.Item4, ours)
                    ShowStat(True)
                    btnStat.Text = "참고자료 보기"
                    ' "No data" is judged only by the third collection of the result.
                    If susilsu.Item3.Count = 0 Then
                        lblStatus.Text = "수업일수 — " & reg & " 자료가 없습니다."
                    Else
                        ' `ours(2)` is 0 when our summary is missing or its yearly field is not
                        ' numeric, and that case is reported as not entered.
                        Dim oukStr As String = If(ours(2) > 0, " · 우리 학교 연간 " & CStr(ours(2)) & "일(★)", " · 우리 학교 미입력")
                        lblStatus.Text = "수업일수 — " & reg & " 자료 기준(요약 공유 학교)" & oukStr
                    End If


                ElseIf item = GAEGYO_ITEM Then
                    '  개교기념일: 휴업 지정 학교 비율. 우리 학교의 개교기념일 달이 ★.
                    distMode = True
                    Dim gg = EasyEduWebApi.Load개교기념일통계(AppSettings.gYear, If(myArea, hubo, ""))
                    FillGaegyoStat(gg.Item1, gg.Item2, gg.Item3)
                    ShowStat(True)
                    btnStat.Text = "참고자료 보기"
                    Dim ourm As Integer = OurGaegyoMonth()
                    Dim holdPct As String
                    ' The percentage is Item1 over Item2, rounded to a whole number. For example,
                    ' 30 of 120 gives "25%". A zero denominator yields "-".
                    If gg.Item2 > 0 Then holdPct = CStr(Math.Round(gg.Item1 / CDbl(gg.Item2) * 100, 0)) & "%" Else holdPct = "-"
                    If gg.Item2 = 0 Then
                        lblStatus.Text = "개교기념일 — " & reg & " 자료가 없습니다."
                    Else
                        lblStatus.Text = "개교기념일 — " & reg & " 휴업 지정 학교 약 " & holdPct & If(ourm > 0, " · 우리 학교 " & CStr(ourm) & "월(★)", " · 우리 학교 미등록")
                    End If

                Else
                    '  그 외 항목(방학/졸업식/입학식/시업식/종업식): 서버에서 많이 고른 날짜 순으로 받아 막대로.
                    distMode = False
                    ' Unlike the distribution calls, this one always receives gCity and carries
                    ' the region choice as a separate flag (`Not myArea`).
                    Dim rows = EasyEduWebApi.Load학사항목통계(item, hubo, AppSettings.gYear, Not myArea)
                    FillStat(item, rows)
                    ShowStat(True)
                    btnStat.Text = "참고자료 보기"
                    If rows Is Nothing OrElse rows.Count = 0 Then
                        lblStatus.Text = item & " — " & reg & " 아직 올린 자료가 없습니다."
                    Else
                        lblStatus.Text = item & " — " & reg & " 자료 기준 (많이 고른 날짜 순) · ★ = 우리 학교가 고른 날짜"
                    End If
                End If
            Catch ex As Exception
                ' Any failure from the server or a fill routine shows in the status bar, and
                ' `Finally` releases `busy`.
                lblStatus.Text = "통계 실패: " & ex.Message
            Finally
                busy = False
            End Try
        End Sub

        ''' <summary>우리 학교 로컬 DB에서 지정 항목의 날짜들을 yyyyMMdd로 모은다(★ 달기용).
        '''   item = "재량휴업일"  ← 공휴일 중 휴일명에 '재량' 또는 '학교장'이 든 날짜
        '''   item = 그 외 항목명 ← 학사일정에서 항목명이 같은 행의 날짜. 없으면 빈 집합.</summary>
        Private Function OurDatesForItem(ByVal item As String) As HashSet(Of String)
            ' Using a set means duplicate local dates count once, so `.Count` is a number of
            ' distinct days.
            Dim set_ As New HashSet(Of String)()
            Try
                ' The local database is initialised only when no path has been set yet.
                If EasyEduDb.DbPath = "" Then EasyEduDb.Initialize(AppSettings.GetBasePath())
                If item = "재량휴업일" Then
                    Dim d = EasyEduDb.Get공휴일(0)
                    For Each r As DataRow In d.Rows
                        Dim nm As String = If(d.Columns.Contains("휴일명"), Convert.ToString(r("휴일명")), "")
                        ' Holiday names containing either keyword count. Dates are normalised to
                        ' bare digits before being added.
                        If nm.Contains("재량") OrElse nm.Contains("학교장") Then set_.Add(NormDate(Convert.ToString(r("날짜"))))
                    Next
                Else
                    Dim d = EasyEduDb.Get학사일정(0)
                    For Each r As DataRow In d.Rows
                        Dim nm As String = If(d.Columns.Contains("항목명"), Convert.ToString(r("항목명")), "")
                        If nm = item Then set_.Add(NormDate(Convert.ToString(r("날짜"))))
                    Next
                End If
            Catch
            End Try
            ' Rows with a blank date would add "", so it is removed and never counts as a day.
            set_.Remove("")
            Return set_
        End Function
        ''' <summary>
        ''' Strips separators without validating. Unlike `ParseDate`, any length passes.
        ''' </summary>
        Private Shared Function NormDate(ByVal s As String) As String
            Return If(s, "").Replace(".", "").Replace("-", "").Replace("/", "").Trim()
        End Function

        '  재량휴업일 며칠? 판 — 일수별 비율과 막대. 우리 학교 재량휴업일 일수와 같은 행에 ★.
        Private Sub FillDayDist(ByVal dist As List(Of Tuple(Of Integer, Integer)))
            Dim s = fpStat.ActiveSheet
            ' Removing the span at row 3, column 0 may throw when no span exists, so the error is
            ' ignored.
            Try : s.RemoveSpanCell(3, 0) : Catch : End Try   ' 이전에 묶인 칸이 있으면 푼다
            s.ColumnCount = 3
            Dim hh = New String() {"재량휴업일 일수", "비율(%)", "분포"}
            For c As Integer = 0 To 2 : SetHeader(s, 0, c, hh(c)) : Next
            Dim n = If(dist Is Nothing, 0, dist.Count)
            s.RowCount = n + 1
            ' The total feeds the percentage column and the maximum scales the bars.
            Dim total As Integer = 0, mx As Integer = 0
            If dist IsNot Nothing Then
                For Each p In dist
                    total += p.Item2
                    mx = Math.Max(mx, p.Item2)
                Next
            End If
            ' Our day count is computed once, before the loop, not per row.
            Dim ours As Integer = OurDatesForItem("재량휴업일").Count
            For i As Integer = 0 To n - 1
                Dim p = dist(i)
                ' A row is starred when its day count equals ours. With no local 재량 dates, `ours`
                ' is 0, so a 0-day row would be starred.
                Dim isOurs As Boolean = (p.Item1 = ours)
                s.Cells(i + 1, 0).Value = (If(isOurs, "★ ", "")) & CStr(p.Item1) & "일"
                ' For example, counts 10 and 40 give a total of 50, so the 10 row shows "20%".
                s.Cells(i + 1, 1).Value = If(total > 0, CStr(Math.Round(p.Item2 / CDbl(total) * 100, 1)) & "%", "-")
                ' Bars scale to the largest count, up to 22 block characters. With a maximum of
                ' 40, a count of 10 gives `CInt(5.5)`, which is 6.
                Dim len As Integer = If(mx > 0, CInt(p.Item2 / CDbl(mx) * 22), 0)
                s.Cells(i + 1, 2).Value = New String(ChrW(9608), len)
                For ci As Integer = 0 To 2
                    s.Cells(i + 1, ci).HorizontalAlignment = If(ci = 2, CellHorizontalAlignment.Left, CellHorizontalAlignment.Center)
                Next
                s.Cells(i + 1, 1).Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
                s.Cells(i + 1, 1).ForeColor = Color.FromArgb(20, 60, 120)
                s.Cells(i + 1, 2).ForeColor = Color.FromArgb(47, 111, 180)
                If isOurs Then
                    For ci As Integer = 0 To 2 : s.Cells(i + 1, ci).BackColor = Color.FromArgb(255, 249, 196) : Next
                    s.Cells(i + 1, 0).ForeColor = Color.FromArgb(200, 120, 0)
                    s.Cells(i + 1, 0).Font = New Font("맑은 고딕", 11.5F, FontStyle.Bold)
                End If
            Next
        End Sub

        ' 우리 학교가 서버에 올린 수업일수(1학기/2학기/연간) — 요약 "1^2^연간" 파싱, 없으면 {0,0,0}.
        Private Function OurSusilsu() As Integer()
            ' The result starts as three zeros. Any field that is missing or not numeric stays 0,
            ' and errors also return the zeros.
            Dim r As Integer() = New Integer(2) {}
            Try
                ' Unlike `LoadSchoolAt`, this reads our own school from `AppSettings` rather than
                ' the school being previewed.
                Dim s = EduApiClient.LoadHaksaSusilsu(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear, "")
                If String.IsNullOrEmpty(s) Then Return r
                Dim p = s.Split("^"c)
                For i = 0 To 2
                    Dim v As Integer
                    If i < p.Length AndAlso Integer.TryParse(p(i).Trim(), v) Then r(i) = v
                Next
            Catch
            End Try
            Return r
        End Function

    End Class
End Namespace
