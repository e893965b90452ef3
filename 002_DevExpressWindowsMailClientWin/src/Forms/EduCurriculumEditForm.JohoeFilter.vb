' Builds and runs the lookup filter row on publisherPanel of the curriculum edit form, and loads
' the caches of authorized-textbook publishers. BuildHakJohoeFilter creates two toggle buttons for
' the 학 subject once. UpdateJohoeFilter shows the 통 or 학 button set for the current subject,
' resets the 학 choice, moves the lookup controls to the end of the panel and resizes the spacer,
' then applies the matching filter. Both filters set row visibility on the active sheet from row 1
' on, and a row in the shared semHiddenRows set stays hidden. LoadCheckbookCache fills three
' dictionaries: it tries the server API first and the local database second, then reads the
' available publishers for each code from the local curriculum table.
Imports DevExpress.Utils
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraEditors.Controls
Imports FarPoint.Win.Spread
Imports System.Net.Http
Imports System.Text
Imports System.Text.Json
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.ComponentModel
Imports DevExpress.WindowsMailClient.Win.Data

Namespace Forms
    Partial Public Class EduCurriculumEditForm
        Inherits EduXtraForm

        ' 현재 세션의 학기 약칭 캐시
        ' 캐시 출처: "web" / "local" / "empty"

#Region "조회 필터"

        ' ── 조회 버튼 필터 UI 구축 ──────────────────────────────────────
        Private Sub BuildHakJohoeFilter()
            ' A non-Nothing dictionary means the buttons already exist, so a repeat call adds no
            ' duplicate controls or Click handlers.
            If _semesterAssemblyButtons IsNot Nothing Then Return

            _semesterAssemblyButtons = New Dictionary(Of String, SimpleButton)
            ' A 1-pixel-wide, 22-pixel-high coloured label that acts as a separator before the 학
            ' buttons. Its 620-pixel left margin counts toward the layout sum: when visible it
            ' adds 1 + (620+18) = 639 to 무리합.
            hakJohoeLabel = New Label() With {.Text = "", .AutoSize = False,
                                          .Size = New Size(1, 22),
                                          .BackColor = Color.FromArgb(200, 210, 222),
                                          .Margin = New Padding(620, 5, 18, 4),
                                          .Visible = False}
            publisherPanel.Controls.Add(hakJohoeLabel)
            ' 패널 배치 직후 빈자리 폭 다시 맞춤
            AddHandler publisherPanel.Layout, Sub(s2, a2) AlignLookupButton()

            ' Each pair gives the key stored in the button's Tag, which is also the dictionary key
            ' compared with currentHakJohoe, and the caption shown on the button.
            Dim optItems = New (filterKey As String, label As String)() {
                ("관련", "관련영역에서추출"),
                ("별도", "별도 편성")
            }
            For Each item In optItems
                Dim b = New SimpleButton()
                b.Text = item.label
                b.Tag = item.filterKey
                b.Size = New Size(120, 30)
                b.Margin = New Padding(2, 1, 2, 4)
                b.ButtonStyle = BorderStyles.Default
                b.Cursor = Cursors.Hand
                b.Appearance.Font = New Font("맑은 고딕", 9)
                b.Visible = False
                AddHandler b.Click, AddressOf OnHakJohoeClick
                publisherPanel.Controls.Add(b)
                _semesterAssemblyButtons(item.filterKey) = b
            Next

            ' The colours reflect currentHakJohoe at build time. The buttons stay hidden until
            ' UpdateJohoeFilter shows them for 학.
            StyleHakJohoeButtons()

            hakJohoeLabel.Visible = False
            For Each b In _semesterAssemblyButtons.Values : b.Visible = False : Next

        End Sub

        ''' <summary>
        ''' The button whose key equals currentHakJohoe gets a fixed highlight colour with white
        ''' text, and the others get the AppSettings colours. When the value is "전체", no key
        ''' matches, so no button is highlighted.
        ''' </summary>
        Private Sub StyleHakJohoeButtons()
            If _semesterAssemblyButtons Is Nothing Then Return
            For Each kvp In _semesterAssemblyButtons
                Dim b = kvp.Value
                If kvp.Key = currentHakJohoe Then
                    b.Appearance.BackColor = Color.FromArgb(22, 160, 133)
                    b.Appearance.ForeColor = Color.White
                Else
                    b.Appearance.BackColor = AppSettings.ClrHakBg
                    b.Appearance.ForeColor = AppSettings.ClrHakFg
                End If
                ' Without these Use flags, the DevExpress appearance ignores the colours set
                ' above.
                b.Appearance.Options.UseBackColor = True
                b.Appearance.Options.UseForeColor = True
                RoundControl(b, 12)
            Next
        End Sub

        ''' <summary>
        ''' Widens the spacer so the visible lookup controls sit near the right edge of
        ''' publisherPanel. The outer empty Catch means any failure leaves the current width as it
        ''' is.
        ''' </summary>
        Private Sub 조회단추자리맞춤()
            Try
                If johoeSpacer Is Nothing OrElse publisherPanel Is Nothing Then Return

                ' The row counts as open for 학 in every case, and for 통 only while at least one 통
                ' button is visible. For any other subject the spacer shrinks to its 8-pixel
                ' minimum.
                Dim 조회열림 As Boolean =
                    If(currentSubject = "학", True,
                    If(currentSubject = "통", _assemblyButtons IsNot Nothing AndAlso _assemblyButtons.Values.Any(Function(b) b.Visible), False))
                If Not 조회열림 Then
                    If johoeSpacer.Width <> 8 Then johoeSpacer.Width = 8
                    Return
                End If

                Dim 제외앞끝 As Integer = 0     ' 조회 컨트롤이 아닌 것들의 오른쪽 끝
                Dim 무리합 As Integer = 0
                For Each c As Control In publisherPanel.Controls
                    ' A lookup control is the spacer, either label, or a button from either
                    ' dictionary. TryCast gives Nothing for controls that are not buttons, so
                    ' Contains is false for them.
                    Dim 조회체 As Boolean = c Is johoeSpacer OrElse c Is johoeLabel OrElse c Is hakJohoeLabel OrElse
                        (_assemblyButtons IsNot Nothing AndAlso _assemblyButtons.Values.Contains(TryCast(c, SimpleButton))) OrElse
                        (_semesterAssemblyButtons IsNot Nothing AndAlso _semesterAssemblyButtons.Values.Contains(TryCast(c, SimpleButton)))
                    If Not c.Visible Then Continue For
                    If 조회체 Then
                        ' Visible lookup controls other than the spacer add width plus horizontal
                        ' margin to 무리합. Every other visible control only pushes 제외앞끝 out to its
                        ' Right edge.
                        If c IsNot johoeSpacer Then 무리합 += c.Width + c.Margin.Horizontal
                    Else
                        제외앞끝 = Math.Max(제외앞끝, c.Right)
                    End If
                Next
                Dim 한계 As Integer = 18
                ' Example: the panel is 1400 wide, the other controls end at 300, and the lookup
                ' controls need 887 (label 639, plus two buttons at 120+4 each), so
                ' 1400-300-887-18 = 195. With a panel of 1200 the result is -5, which is clamped
                ' to 8.
                Dim 새폭 As Integer = publisherPanel.ClientSize.Width - 제외앞끝 - 무리합 - 한계
                If 새폭 < 8 Then 새폭 = 8
                If johoeSpacer.Width <> 새폭 Then johoeSpacer.Width = 새폭

                ' Appends a diagnostic line in UTF-8 to 130save.log in the application base
                ' directory. The line holds the computed values and each visible control's text or
                ' placeholder with its Left~Right span. Write errors are swallowed, so logging
                ' cannot undo the resize.
                Try
                    Dim 줄 As New List(Of String)()
                    For Each c As Control In publisherPanel.Controls
                        If Not c.Visible Then Continue For
                        줄.Add(If(c.Text <> "", c.Text, If(c Is johoeSpacer, "«빈자리»", "«선»")) & "[" & c.Left & "~" & c.Right & "]")
                    Next
                    System.IO.File.AppendAllText(System.IO.Path.Combine(System.AppDomain.CurrentDomain.BaseDirectory, "130save.log"),
                        DateTime.Now.ToString("HH:mm:ss") & "  [자리] 패널폭=" & publisherPanel.ClientSize.Width & " 앞끝=" & 제외앞끝 & " 무리폭=" & 무리합 & " 새폭=" & 새폭 & " 실제빈자리=" & johoeSpacer.Width & vbCrLf & "        " & String.Join(" ", 줄) & vbCrLf, System.Text.Encoding.UTF8)
                Catch
                End Try
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Clicking the selected button again toggles back to "전체", while clicking the other button
        ''' switches straight to its key. The button colours and the rows are then brought in line
        ''' with the new value.
        ''' </summary>
        Private Sub OnHakJohoeClick(sender As Object, e As EventArgs)
            Dim key As String = CStr(CType(sender, SimpleButton).Tag)
            currentHakJohoe = If(currentHakJohoe = key, "전체", key)
            StyleHakJohoeButtons()
            ApplyHakJohoeFilter()

        End Sub

        ' ── 학 단원 조회 필터 적용 ──────────────────────────────────────
        Private Sub ApplyHakJohoeFilter()
            ' Leaves every row unchanged when there is no sheet or the subject is not 학.
            If fpSpread Is Nothing OrElse fpSpread.Sheets.Count = 0 Then Return
            If currentSubject <> "학" Then Return

            Dim sheet As SheetView = fpSpread.ActiveSheet
            Try
                ' On [전체] every data row not hidden by the semester filter is shown, and the
                ' method returns before the lookup loop.
                If currentHakJohoe = "전체" Then   ' [전체]: 학기 필터 제외 행만 전부 표시
                    ' The loops start at row 1, so row 0 keeps whatever visibility it already has.
                    For row As Integer = 1 To sheet.RowCount - 1
                        sheet.Rows(row).Visible = Not semHiddenRows.Contains(row)
                    Next
                    Return
                End If

                Dim lastDataRow As Integer = sheet.RowCount - 1
                For row As Integer = 1 To lastDataRow
                    Dim semFilt As Boolean = semHiddenRows.Contains(row)

                    ' The category comes from row-header column 1. If the header has only one
                    ' column or the read throws, rowJohoe stays "", which fails both tests below
                    ' and hides the row.
                    Dim rowJohoe As String = ""
                    Try
                        If sheet.RowHeader.ColumnCount > 1 Then
                            rowJohoe = Convert.ToString(sheet.RowHeader.Cells(row, 1).Value).Trim()
                        End If
                    Catch
                    End Try

                    Dim hakJohoeVisible As Boolean
                    ' "별도" keeps only rows whose header is exactly "학". "관련" keeps rows with any
                    ' non-empty header other than "학"; for example, a header "바" is shown under 관련
                    ' and hidden under 별도.
                    If currentHakJohoe = "별도" Then
                        hakJohoeVisible = (rowJohoe = "학")
                    Else
                        hakJohoeVisible = (rowJohoe <> "" AndAlso rowJohoe <> "학")
                    End If

                    sheet.Rows(row).Visible = (hakJohoeVisible AndAlso Not semFilt)
                Next
            Catch
            End Try
        End Sub

        ' ── 조회 필터 UI 갱신 및 필터 적용 ───────────────────
        Private Sub UpdateJohoeFilter()
            ' Stays False when _assemblyButtons is Nothing, which also skips the 통 filter at the
            ' end.
            Dim 통단합 As Boolean = False

            ' [통 영역] 전용 필터는 교과가 바뀔 때마다 표시 여부가 바뀜
            If _assemblyButtons IsNot Nothing Then
                통단합 = (currentSubject = "통" AndAlso Not AppSettings.gBaSeulJeulSplit AndAlso thak <= 2)
                johoeLabel.Visible = 통단합
                For Each b In _assemblyButtons.Values : b.Visible = 통단합 : Next

                If Not 통단합 Then currentJohoe = "전체"
            End If

            ' [학 영역] 조회버튼은 교과가 학일 때만 표시
            If _semesterAssemblyButtons IsNot Nothing Then
                Dim 학_visible As Boolean = (currentSubject = "학")
                hakJohoeLabel.Visible = 학_visible
                For Each b In _semesterAssemblyButtons.Values : b.Visible = 학_visible : Next

                ' Every call resets the 학 choice, so switching subject and back clears an earlier
                ' 별도 or 관련 selection. When 학 is shown, its filter then shows every row not hidden
                ' by the semester filter.
                currentHakJohoe = "전체"

                If 학_visible Then
                    StyleHakJohoeButtons()
                    ApplyHakJohoeFilter()
                End If
            End If

            ' Each control is moved to the last child index in list order. The lookup controls
            ' therefore end up after all the others, in this order: spacer, 통 label, 통 buttons, 학
            ' label, 학 buttons.
            Try
                ' 조회 컨트롤을 패널 끝으로 이동
                Dim 조회물 As New List(Of Control)
                조회물.Add(johoeSpacer) : 조회물.Add(johoeLabel)
                If _assemblyButtons IsNot Nothing Then 조회물.AddRange(_assemblyButtons.Values)
                조회물.Add(hakJohoeLabel)
                If _semesterAssemblyButtons IsNot Nothing Then 조회물.AddRange(_semesterAssemblyButtons.Values)
                For Each c As Control In 조회물
                    If c IsNot Nothing AndAlso c.Parent Is publisherPanel Then publisherPanel.Controls.SetChildIndex(c, publisherPanel.Controls.Count - 1)
                Next
                ' PerformLayout runs before the width fit, so the Right and Width values it reads
                ' are current.
                johoeSpacer.Visible = (통단합 OrElse currentSubject = "학")
                publisherPanel.PerformLayout()
                조회단추자리맞춤()
            Catch
            End Try

            ' When the 통 set is hidden, the 통 filter is not reapplied here.
            If Not 통단합 Then Return

            StyleJohoeButtons()
            ApplyJohoeFilter()

        End Sub

        ' ── 통 영역 조회 필터 적용 ──────────────────────────────────────
        Private Sub ApplyJohoeFilter()
            If fpSpread Is Nothing OrElse fpSpread.Sheets.Count = 0 Then Return
            If currentSubject <> "통" Then Return

            Dim sheet As SheetView = fpSpread.ActiveSheet
            Try

                Dim filterVal As String
                ' Maps the selected 통 key to the value expected in column 29. Any other key,
                ' including "전체", gives "", which means no category test.
                Select Case currentJohoe
                    Case "바" : filterVal = "바생"
                    Case "슬" : filterVal = "슬생"
                    Case "즐" : filterVal = "즐생"
                    Case Else : filterVal = ""
                End Select

                Dim lastDataRow As Integer = sheet.RowCount - 1
                For row As Integer = 1 To lastDataRow
                    Dim semFilt As Boolean = semHiddenRows.Contains(row)

                    ' As in the 학 filter, [전체] here rewrites every row, showing all rows not
                    ' hidden by the semester filter.
                    If filterVal = "" Then
                        ' [전체]: 학기 필터 제외 행만 전부 표시
                        sheet.Rows(row).Visible = Not semFilt
                    Else
                        Dim rowType As String = ""
                        Try
                            ' A Nothing or unreadable cell leaves rowType as "", which never
                            ' equals a non-empty filterVal, so that row is hidden.
                            Dim typeVal = sheet.Cells(row, 29).Value
                            If typeVal IsNot Nothing Then rowType = typeVal.ToString().Trim()
                        Catch
                        End Try
                        sheet.Rows(row).Visible = (rowType = filterVal AndAlso Not semFilt)
                    End If
                Next
            Catch
            End Try
        End Sub
#End Region

        ' ════════════════════════════════════════════════════
        '  검인정 캐시 로드
        '  출처: 웹 1순위, 실패·자료없음 시 로컬 폴백.
        ' ════════════════════════════════════════════════════

        Private Sub LoadCheckbookCache()
            ' Fresh dictionaries on every call, so a failed load leaves empty caches rather than
            ' entries for an earlier grade or year.
            cachedMasterByCode = New Dictionary(Of String, List(Of String))
            cachedSchoolByCode = New Dictionary(Of String, String)
            cachedAvailByCode = New Dictionary(Of String, HashSet(Of String))

            ' Any hakki containing "1" maps to "1학기", and everything else maps to "2학기".
            cachedHakkiCode = If(hakki.Contains("1"), "1학기", "2학기")

            ' cacheSource becomes "web" when the web load returns True and "local" when the local
            ' load finishes without throwing. It stays "empty" when both fail.
            cacheSource = "empty"

            Dim okWeb As Boolean = False
            Try
                okWeb = LoadCheckbookFromWeb()
                If okWeb Then cacheSource = "web"
            Catch ex As Exception
                System.Diagnostics.Debug.WriteLine("검인정 웹 로드 실패: " & ex.Message)
            End Try

            If Not okWeb Then
                Try
                    LoadCheckbookFromLocal()
                    cacheSource = "local"
                Catch ex As Exception
                    System.Diagnostics.Debug.WriteLine("검인정 로컬 로드 실패: " & ex.Message)
                End Try
                ' The logged master count is taken after the local attempt, so it is 0 when that
                ' attempt failed.
                WriteGumWebLog("웹 조회 실패/자료없음 → 로컬 폴백 (마스터 교과 " & cachedMasterByCode.Count & ", source=" & cacheSource & ") — " & thak & "학년 " & tyear)
            End If

            Try
                ' Available publishers always come from the local curriculum table, whatever the
                ' source of the master data. A failure keeps whatever was collected before it.
                LoadAvailablePublishers()
            Catch
            End Try

            System.Diagnostics.Debug.WriteLine("검인정 캐시 로드: source=" & cacheSource & " 마스터=" & cachedMasterByCode.Count & " 학교선택=" & cachedSchoolByCode.Count)
        End Sub

        ''' <summary>
        ''' Returns False, which triggers the local fallback, when the server API is off, thak is
        ''' below 3, any subject query returns Nothing, or every query returns zero publishers.
        ''' </summary>
        Private Function LoadCheckbookFromWeb() As Boolean
            If Not DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi() Then Return False

            ' Example: for thak 4 the 실 subject is skipped, and for thak 6 it is queried.
            Dim includeSil As Boolean = (thak >= 5)
            If thak < 3 Then Return False

            Dim subs = New List(Of String)()
            For Each s In textbookSubjects
                If s = "실" AndAlso Not includeSil Then Continue For
                subs.Add(s)
            Next

            Dim webByCode = New Dictionary(Of String, List(Of String))()
            Dim total = 0
            For Each s In subs
                ' The key is a fixed prefix followed by the grade and the subject code, so the
                ' query for grade 4 uses the prefix, then 4, then s.
                Dim pubs = DevExpress.WindowsMailClient.Win.Services.EduApiClient.GumPublishers(tyear, "경기사랑해요" & thak & s)
                ' One Nothing aborts the whole web load, even if earlier subjects returned data.
                ' Empty lists are only skipped.
                If pubs Is Nothing Then Return False

                If pubs.Count > 0 Then
                    webByCode(s) = pubs
                    total += pubs.Count
                End If
            Next
            If total = 0 Then Return False

            Try
                ' Local data is loaded first and the web lists then overwrite it code by code.
                ' Local masters therefore remain for codes where the web returned nothing.
                LoadCheckbookFromLocal()
            Catch ex As Exception
                System.Diagnostics.Debug.WriteLine("검인정 로컬 병합 로드 실패(웹만 사용): " & ex.Message)
            End Try

            For Each kv In webByCode
                cachedMasterByCode(kv.Key) = kv.Value
            Next

            Dim schoolWebAdded = 0
            Try
                ' The school name is stripped of its level suffixes, and each key is built as
                ' gCity & shortSch & thak & s. keyToCode maps the returned keys back to subject
                ' codes.
                Dim shortSch As String = (If(AppSettings.gSchool, "")).Replace("초등학교", "").Replace("중학교", "").Replace("고등학교", "").Trim()
                Dim keys As New List(Of String)()
                Dim keyToCode As New Dictionary(Of String, String)()
                For Each s In subs
                    Dim k = AppSettings.gCity & shortSch & thak & s
                    keys.Add(k) : keyToCode(k) = s
                Next
                Dim sel = DevExpress.WindowsMailClient.Win.Services.EduApiClient.GumSelected(keys)
                If sel IsNot Nothing Then
                    For Each kv In sel
                        Dim pub As String = If(kv.Value, "").Trim()
                        If pub = "" OrElse Not keyToCode.ContainsKey(kv.Key) Then Continue For
                        Dim code = keyToCode(kv.Key)
                        ' Local school selections win, and the web only fills codes that have no
                        ' local entry. An error in this step keeps the local selections, and the
                        ' function still returns True.
                        If Not cachedSchoolByCode.ContainsKey(code) Then
                            cachedSchoolByCode(code) = pub : schoolWebAdded += 1
                        End If
                    Next
                End If
            Catch ex As Exception
                System.Diagnostics.Debug.WriteLine("검인정 학교선택 웹 조회 실패(로컬 유지): " & ex.Message)
            End Try

            WriteGumWebLog("웹 조회 성공 " & total & "건 (마스터 교과 " & webByCode.Count & ", 학교선택 웹보충 " & schoolWebAdded & ") — " & thak & "학년 " & tyear)
            Return True
        End Function

        ''' <summary>
        ''' Appends a timestamped [검인정] line to curriweb.log in the application base directory and
        ''' silently ignores any write error.
        ''' </summary>
        Private Sub WriteGumWebLog(ByVal text As String)
            Try
                System.IO.File.AppendAllText(
                    System.IO.Path.Combine(System.AppContext.BaseDirectory, "curriweb.log"),
                    DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & " [검인정] " & text & System.Environment.NewLine,
                    New System.Text.UTF8Encoding(True))
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Replaces both dictionaries with database results for the current grade, semester label
        ''' and year. Both the web path and the fallback use this method.
        ''' </summary>
        Private Sub LoadCheckbookFromLocal()
            cachedMasterByCode = EasyEduDb.GetAll검인정마스터(thak, cachedHakkiCode, tyear)
            cachedSchoolByCode = EasyEduDb.GetAll학교검인정선택(thak, cachedHakkiCode, tyear)
        End Sub

        ''' <summary>
        ''' Builds a map from code to the set of publishers. Rows with an empty code or publisher
        ''' are skipped, and the HashSet drops repeats: rows (X,A), (X,A) and (X,B) give X→{A,B}.
        ''' </summary>
        Private Sub LoadAvailablePublishers()
            cachedAvailByCode = New Dictionary(Of String, HashSet(Of String))()

            Dim dt As DataTable = EasyEduDb.Get교육과정원본전체(thak, cachedHakkiCode, tyear)
            If dt Is Nothing Then Return
            For Each row As DataRow In dt.Rows
                Dim code As String = row("교과코드").ToString().Trim()
                Dim pub As String = row("출판사").ToString().Trim()
                If code = "" OrElse pub = "" Then Continue For
                If Not cachedAvailByCode.ContainsKey(code) Then
                    cachedAvailByCode(code) = New HashSet(Of String)()
                End If
                cachedAvailByCode(code).Add(pub)
            Next
        End Sub

    End Class
End Namespace
