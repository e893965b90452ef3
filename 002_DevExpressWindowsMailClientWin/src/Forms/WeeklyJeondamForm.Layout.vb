' Specialist-teacher weekly lesson form: it fits the spreadsheet grid's columns to the window,
' formats a six-row summary footer, loads the week list and keeps the week-jump combo in step with
' currentWeek, builds and uploads a web page of the current week, prints the sheet, and saves and
' restores window bounds in the registry. LoadWeekRangesFromDb sets weekRanges and maxWeek and
' fills the combo; FindCurrentWeek must run after it because it clamps to maxWeek. The
' suppressWeekCombo flag is shared so that combo changes made in code do not trigger LoadWeekData.
' The web export reads grid rows back by fixed column positions, so it depends on the sheet
' layout.
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Services
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
    Partial Public Class WeeklyJeondamForm
        Inherits EduXtraForm

#Region "컨트롤"

#End Region

#Region "주차 데이터"

        ' 학반 문자열 (예: "3-1")
        ' 파싱된 학년, 반

        ' 전담교사명

        ' 전담교사 과목 약어 집합 (수기 과목 RowColor 판정용)

        ' 과목 약어 → 과목명 정보

        ' ── 컬럼 인덱스 상수 (기존) ────────────────────────────────

#End Region

        ' ─────────────────────────────────────────────────────────────
        ' 그리드 너비 강제 조정
        ' ─────────────────────────────────────────────────────────────

#Region "그리드 너비 강제 조정 (FitGridWidth)"

        ''' <summary>
        ''' 그리드 실제 렌더링 너비를 계산해 미세 보정.
        ''' </summary>
        Private Sub FitGridWidth()
            ' Works in three stages: sum columns 0 through COL_NOTE against the usable width; if
            ' too wide, shrink fixed columns in priority order; otherwise spread up to 160 units
            ' of slack over columns 6, 9 and COL_RELATED, then measure the rendered header and
            ' nudge column 6 until its right edge lands near the client edge.
            Try
                If fpSpread1.Sheets.Count = 0 Then Exit Sub
                Dim s As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet

                ' DPI 스케일 팩터 (화면 배율 100%=1.0, 125%=1.25, 150%=1.5)
                Dim dpiScale As Single = 1.0F
                Try
                    ' DeviceDpi over 96 gives the scale, e.g. 144 DPI gives 1.5; Math.Max keeps it
                    ' at least 1.0 so a setting below 100% never enlarges the usable width.
                    dpiScale = Math.Max(1.0F, Me.DeviceDpi / 96.0F)
                Catch
                End Try

                ' 실제 사용 가능한 너비 (스크롤바·패딩 26px 여유)
                Dim availWidth As Integer = CInt((fpSpread1.Width - 26) / dpiScale)

                ' 스프레드가 완전히 그려지지 않은 초기 시점엔 건너뜀
                If availWidth < 400 Then Exit Sub

                ' 현재 컬럼 합계
                Dim curTotal As Integer = 0
                For c As Integer = 0 To COL_NOTE
                    curTotal += CInt(s.Columns(c).Width)
                Next

                ' Positive excess means spare room, negative means overflow; e.g. a 1326 px
                ' control at 125% gives (1326 - 26) / 1.25 = 1040, and columns summing to 1100
                ' give -60, so the shrink branch runs.
                Dim excess As Integer = availWidth - curTotal

                ' ── 음수 초과: 모자라서 잘림 → 컬럼 줄여서 압축 ──────
                If excess < 0 Then
                    Dim needShrink As Integer = -excess
                    Dim shrinkCols(4) As Integer
                    shrinkCols(0) = 6  ' 진도
                    shrinkCols(1) = 9  ' 수행
                    shrinkCols(2) = 10 ' 관련사이트
                    shrinkCols(3) = 8  ' 교과서
                    shrinkCols(4) = 5  ' 교수활동(쪽)
                    ' Columns give up width in the listed order, each only down to its floor (200
                    ' for column 6, 90 for the rest), so one column is drained before the next is
                    ' touched; e.g. needing 60 with column 6 at 230, column 6 drops to 200 and
                    ' column 9 supplies the other 30 if it is above 120.
                    For Each sc In shrinkCols
                        If needShrink <= 0 Then Exit For
                        Dim minW As Integer = If(sc = 6, 200, 90)
                        Dim curW As Integer = CInt(s.Columns(sc).Width)
                        Dim canShrink As Integer = Math.Max(0, curW - minW)
                        Dim byThis As Integer = Math.Min(needShrink, canShrink)
                        If byThis > 0 Then
                            s.Columns(sc).Width = curW - byThis
                            needShrink -= byThis
                        End If
                    Next
                    ' Returning here means the widening and measured correction below run only
                    ' when there is spare room.
                    Exit Sub
                End If

                ' From here excess is positive; it is capped at 160 and split 50/25/remainder, and
                ' the remainder is found by subtraction so no rounding is lost: with 75,
                ' CInt(37.5) rounds to even 38, CInt(18.75) is 19, and COL_RELATED gets 18.
                If excess = 0 Then Exit Sub

                ' 더 많이 남으면 최대 160px 까지만 확장
                excess = Math.Min(excess, 160)

                ' ── 밀림만 해결 — 배율 키우지 않고 딱 남은 만큼 ───────
                s.Columns(6).Width = CInt(s.Columns(6).Width) + CInt(excess * 0.50)
                s.Columns(9).Width = CInt(s.Columns(9).Width) + CInt(excess * 0.25)
                s.Columns(COL_RELATED).Width =
                    CInt(s.Columns(COL_RELATED).Width) +
                    (excess - CInt(excess * 0.50) - CInt(excess * 0.25))

                ' ── 정밀 보정 루프 (최대 3회) ──────────────────────────
                For iter As Integer = 1 To 3
                    ' The rendered rectangle of the COL_NOTE header cell shows where the grid
                    ' really ends on screen, unlike the width sums above; its Right edge against
                    ' the client width minus 20 gives the leftover pixels.
                    Dim hdrRect As Rectangle = fpSpread1.GetCellRectangle(
                        0, 0, 2, COL_NOTE)
                    ' A zero-width rectangle means the cell is not laid out yet, so no correction
                    ' is attempted.
                    If hdrRect.Width <= 0 Then Exit For
                    Dim remainingPx As Integer =
                        fpSpread1.ClientSize.Width - 20 - hdrRect.Right
                    ' A gap under 12 px either way counts as fitted and ends the loop early.
                    If Math.Abs(remainingPx) < 12 Then Exit For
                    ' cw6 is column 6's stored width over its rendered pixel width, turning the
                    ' pixel gap back into width units; e.g. stored 300 rendered as 375 px gives
                    ' 0.8, so a 50 px gap adds 40.
                    Dim cw6 As Double =
                        CDbl(s.Columns(6).Width) /
                        Math.Max(1, fpSpread1.GetCellRectangle(
                            0, 0, 2, 6).Width)
                    Dim apply As Integer = CInt(remainingPx * cw6)
                    Dim newW6 As Integer = CInt(s.Columns(6).Width) + apply
                    ' Column 6 is held at 160 or more even when the gap is negative, so some
                    ' overflow can remain after three passes.
                    If newW6 < 160 Then newW6 = 160
                    s.Columns(6).Width = newW6
                Next
            Catch ex As Exception
                ' Layout errors go only to debug output; widths already changed before the error
                ' stay as they are.
                Debug.WriteLine("FitGridWidth 오류: " & ex.Message)
            End Try
        End Sub

#End Region

#Region "전담 하단 요약 영역"

        ''' <summary>하단 요약 6행(과목·순수수업·행사·합계·편성·기준) 서식 설정.</summary>
        Private Sub SetupJeondamFooter(s As FarPoint.Win.Spread.SheetView, startRow As Integer)
            Dim labels As String() = {"과목(학년-반)", "순수수업", "행사", "합계", "편성", "기준"}
            Dim valueFont As New Font("굴림체", 9.0F)
            Dim thickSide As FarPoint.Win.ComplexBorderSide
            Dim thinSide As FarPoint.Win.ComplexBorderSide
            ' Each row gets a locked label span over columns 0–3 and a locked value span over
            ' columns 4–11; rows past RowCount are skipped, so a short sheet gets a shortened
            ' footer instead of an error.
            For i As Integer = 0 To 5
                Dim r As Integer = startRow + i
                If r >= s.RowCount Then Exit For
                ' Columns 2 and 3 lie under the label span, so their old values are cleared rather
                ' than left hidden in the sheet.
                s.Cells(r, 2).Value = ""
                s.Cells(r, 3).Value = ""
                s.AddSpanCell(r, 0, 1, 4)
                s.Cells(r, 0).Value = labels(i)
                s.Cells(r, 0).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
                s.Cells(r, 0).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                s.Cells(r, 0).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                s.Cells(r, 0).BackColor = Color.FromArgb(235, 240, 248)
                s.Cells(r, 0).ForeColor = Color.FromArgb(40, 60, 100)
                s.Cells(r, 0).Locked = True
                ' The value span anchors at (r, 4) and covers 8 columns, so font, colour and
                ' alignment are set on that anchor cell only.
                s.AddSpanCell(r, 4, 1, 8)
                s.Cells(r, 4).Font = valueFont
                s.Cells(r, 4).BackColor = Color.FromArgb(250, 251, 254)
                s.Cells(r, 4).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Left
                s.Cells(r, 4).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                s.Cells(r, 4).Locked = True
                s.Rows(r).Height = 28.0F
            Next
            ' 첫 행 윗선만 굵게
            thickSide = New FarPoint.Win.ComplexBorderSide(Color.FromArgb(170, 178, 190), 2)
            thinSide = New FarPoint.Win.ComplexBorderSide(Color.FromArgb(205, 212, 222), 1)
            ' The border is set on every column from 0 to COL_NOTE of startRow, including cells
            ' under the spans, so the separator runs across the full grid width; later footer rows
            ' keep their existing borders.
            For c As Integer = 0 To COL_NOTE
                s.Cells(startRow, c).Border = New FarPoint.Win.ComplexBorder(thinSide, thickSide, thinSide, thinSide)
            Next
        End Sub

#End Region

        ' ─────────────────────────────────────────────────────────────
        ' 주차 변경 콤보 (cmbWeekJump) 데이터 채우기 & 동기화
        ' ─────────────────────────────────────────────────────────────

#Region "주차 이동 콤보 — cmbWeekJump"

        ''' <summary>DB에서 주차 목록 로드.</summary>
        Private Sub LoadWeekRangesFromDb()
            ' ★ 교수활동 모드([200])는 로그인 교사명에 묶어 '전담 주'로 로드 —
            '   주차 날짜 표시가 폼 진입 시점부터 잡힘
            Try
                ' With a teacher name, weeks come from the specialist-teacher query; an empty or
                ' Nothing result falls back to the class-based list for the same grade, class,
                ' hakki and tyear.
                If jeondamTeacherName <> "" Then
                    weekRanges =
                        repo.LoadWeekRangesForJeondam(jeondamTeacherName,
                                                      selectedGrade, selectedBan,
                                                      hakki, tyear)
                End If
                If weekRanges Is Nothing OrElse weekRanges.Count = 0 Then
                    weekRanges = repo.LoadWeekRanges(selectedGrade, selectedBan, hakki, tyear)
                End If
            Catch ex As Exception
                Debug.WriteLine("LoadWeekRangesFromDb (200) 오류: " & ex.Message)
                ' An exception leaves an empty list rather than Nothing, so the code below sets
                ' maxWeek to 1.
                weekRanges = New List(Of WeekRange)()
            End Try

            ' maxWeek is at least 1 in every case, keeping the 1..maxWeek range checks in
            ' OnWeekJumpChanged and FindCurrentWeek meaningful with no weeks loaded.
            If weekRanges IsNot Nothing AndAlso weekRanges.Count > 0 Then
                maxWeek = weekRanges.Count
            Else
                maxWeek = 1
            End If
            ' 콤보 채우기
            PopulateWeekCombo()
        End Sub

        ''' <summary>weekRanges 기반으로 콤보 항목 채움.</summary>
        Private Sub PopulateWeekCombo()
            Try
                ' The flag is raised while items are cleared and re-added so the resulting
                ' selection changes do not reach OnWeekJumpChanged and reload the week.
                suppressWeekCombo = True
                cmbWeekJump.Properties.Items.Clear()
                If weekRanges IsNot Nothing Then
                    For i As Integer = 0 To weekRanges.Count - 1
                        Dim wr As WeekRange = weekRanges(i)
                        ' Item i stands for week i + 1, so combo index and week number differ by
                        ' exactly one; e.g. the third range becomes the "3주" item at index 2.
                        cmbWeekJump.Properties.Items.Add(
                            $"{i + 1}주  ({wr.StartMd} ~ {wr.EndMd})")
                    Next
                End If
                ' 현재 주차 선택
                If currentWeek >= 1 AndAlso currentWeek <= cmbWeekJump.Properties.Items.Count Then
                    ' If currentWeek is outside the item range, the combo keeps no selection after
                    ' the clear.
                    cmbWeekJump.SelectedIndex = currentWeek - 1
                End If
            Catch
            End Try
            ' Reset sits outside the Try, so the flag is lowered even if filling the combo throws.
            suppressWeekCombo = False
        End Sub

        ''' <summary>현재 주차 변경 시 콤보 선택 동기화 (이벤트 루프 방지).</summary>
        Private Sub SyncWeekCombo()
            Try
                ' With no items there is nothing to select, and the flag is left untouched.
                If cmbWeekJump.Properties.Items.Count = 0 Then Exit Sub
                suppressWeekCombo = True
                If currentWeek >= 1 AndAlso currentWeek <= cmbWeekJump.Properties.Items.Count Then
                    cmbWeekJump.SelectedIndex = currentWeek - 1
                End If
                suppressWeekCombo = False
            Catch
            End Try
        End Sub

        ''' <summary>콤보에서 주차 선택 → LoadWeekData 호출.</summary>
        Private Sub OnWeekJumpChanged(sender As Object, e As EventArgs)
            ' Ignores selection changes made by PopulateWeekCombo or SyncWeekCombo while they hold
            ' suppressWeekCombo.
            If suppressWeekCombo Then Exit Sub
            Dim idx As Integer = cmbWeekJump.SelectedIndex
            If idx < 0 Then Exit Sub
            Dim newWeek As Integer = idx + 1  ' 0-based 인덱스 → 1-based 주차

            ' Skipping the same week avoids a reload when the combo is synced back to the week
            ' already shown.
            If newWeek = currentWeek Then Exit Sub   ' 이미 같은 주차면 무시
            ' Also guards against a combo holding more items than maxWeek.
            If newWeek < 1 OrElse newWeek > maxWeek Then Exit Sub
            currentWeek = newWeek
            LoadWeekData()
        End Sub

        ''' <summary>
        ''' 오늘 날짜 기준 주차 판별 + 디버깅 오버라이드.
        ''' 환경변수 LANLENIX_WEEK 가 있으면 그 값으로 강제 (테스트·디버깅용).
        ''' </summary>
        Private Sub FindCurrentWeek()
            If weekRanges Is Nothing OrElse weekRanges.Count = 0 Then
                currentWeek = 1
            Else
                ' Whatever the service returns is clamped into 1..maxWeek; e.g. 0 becomes 1, and
                ' 25 with 20 weeks becomes 20.
                currentWeek = WeeklyPlanService.FindCurrentWeek(weekRanges, DateTime.Now)

                If currentWeek < 1 Then currentWeek = 1
                If currentWeek > maxWeek Then currentWeek = maxWeek
            End If

            ' [임시 디버깅 오버라이드] 환경변수 LANLENIX_WEEK (정수) — 'N주차' 강제 표시
            Try
                ' The environment-variable override replaces the computed week only when it parses
                ' as an integer within 1..maxWeek; blank, non-numeric or out-of-range values leave
                ' the computed week in place.
                Dim ovr = System.Environment.GetEnvironmentVariable("LANLENIX_WEEK")
                If Not String.IsNullOrEmpty(ovr) Then
                    Dim v As Integer
                    If Integer.TryParse(ovr.Trim(), v) AndAlso v >= 1 AndAlso v <= maxWeek Then
                        currentWeek = v
                    End If
                End If
            Catch
            End Try
        End Sub

#End Region

        ' ─────────────────────────────────────────────────────────────
        ' 교사 담당 과목 로드 (jeondamSubjectSet 채우기)
        ' ─────────────────────────────────────────────────────────────

#Region "jeondamSubjectSet 초기화"

        ''' <summary>교사명 → 담당 과목 약어 집합 채움 (전담 과목 색칠 판정용).
        ''' 교사명으로 해당 교사의 과목 약어를 읽음.
        ''' </summary>
        Private Sub LoadTeacherSubjects()
            ' The set is rebuilt from empty on each call, so subjects of a previously loaded
            ' teacher do not linger.
            jeondamSubjectSet.Clear()
            If jeondamTeacherName <> "" Then
                Try
                    ' ★ 학년도·학기 기준으로 조회
                    For Each abbr As String In JeondamRoster.GetSubjectAbbrs(jeondamTeacherName, hakki, tyear)
                        ' Each roster entry is normalised through SubjAbbr, so a full subject name
                        ' is mapped back to its subjectMap key or cut to its first character.
                        jeondamSubjectSet.Add(SubjAbbr(abbr))
                    Next
                Catch ex As Exception
                    Debug.WriteLine("LoadTeacherSubjects 오류: " & ex.Message)
                End Try
            End If

            ' When the lookup yields nothing or fails, four default one-character subjects fill
            ' the set so colouring still has entries to match.
            If jeondamSubjectSet.Count = 0 Then
                For Each s In New String() {"음", "미", "영", "체"}
                    jeondamSubjectSet.Add(s)
                Next
            End If
        End Sub
#End Region

        ' ─────────────────────────────────────────────────────────────
        ' 과목명 단축 — WeeklySubjectForm의 SubjFullName 대응
        ' ─────────────────────────────────────────────────────────────

#Region "과목명 단축 헬퍼 SubjFullName"

        ''' <summary>과목 약어 → 과목명 (없으면 그대로).</summary>
        Private Function SubjFullName(abbr As String) As String
            ' Concatenating an empty string turns Nothing into an empty string before Trim, so a
            ' Nothing abbreviation returns empty instead of throwing.
            Dim key As String = (abbr & "").Trim()
            If key = "" Then
                Return ""
            ElseIf subjectMap.ContainsKey(key) Then
                ' Element 0 of a subjectMap value holds the full name; SubjAbbr matches the same
                ' element, so the two functions map back and forth for mapped subjects.
                Return subjectMap(key)(0)
            Else
                Return key
            End If
        End Function

        ' 웹페이지 링크 버튼 — 웹페이지를 만들고 주소를 클립보드에 복사한 뒤 브라우저로 연다
        Private Sub OnWebPageExportClick(sender As Object, e As EventArgs)
            Dim webUrl As String = ""
            Me.Cursor = Cursors.WaitCursor
            Try
                ' The wait cursor is reset in Finally, so it returns to normal whatever
                ' ExportWebPage does.
                webUrl = ExportWebPage(False)
            Finally
                Me.Cursor = Cursors.Default
            End Try
            ' An empty URL means ExportWebPage has already shown a message or set the footer, so
            ' nothing is copied or opened.
            If webUrl = "" Then Return
            Try
                ' Clipboard and browser failures are caught separately so one failing does not
                ' stop the other or the confirmation message.
                Clipboard.SetText(webUrl)
            Catch
            End Try
            footerLabel.Text = "  ✓ 웹페이지 주소 복사됨: " & webUrl
            Try
                ' UseShellExecute = True lets the shell open the URL in the default browser; on
                ' .NET Core and later it defaults to False.
                Process.Start(New ProcessStartInfo(webUrl) With {.UseShellExecute = True})
            Catch
            End Try
            EduMsg.Show("웹페이지를 만들었습니다 — 주소가 복사됐습니다." & vbCrLf & webUrl,
                        "웹페이지 링크", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End Sub

        ' [자동 테스트] 버튼 없이 시그니처 호출 — 주차를 강제 지정해 ExportWebPage 실행.
        ' 결과를 weeklyweb200.log 로 남긴다.
        Public Sub ExportWebPageForTest(Optional weekOverride As Integer = 0)
            Try
                ' A weekOverride of 0 or less keeps the current week; a positive one is loaded
                ' first, and a LoadWeekData error is ignored so the export still runs.
                If weekOverride >= 1 Then
                    currentWeek = weekOverride
                    Try
                        LoadWeekData()
                    Catch
                    End Try
                End If
                ' silent = True suppresses every message box, so failure details come from
                ' footerLabel, which ExportWebPage sets on upload errors and exceptions.
                Dim webUrl As String = ExportWebPage(True)   ' 테스트 경로 — 다이얼로그 없음
                ' The log in the startup folder is overwritten on each run with "OK" and the URL,
                ' or "FAIL" with the footer text.
                System.IO.File.WriteAllText(
                    IO.Path.Combine(Application.StartupPath, "weeklyweb200.log"),
                    If(webUrl <> "", "OK " & webUrl, "FAIL (footer: " & footerLabel.Text & ")"),
                    System.Text.Encoding.UTF8)
            Catch tex As Exception
                ' If writing the error log also fails, the error is dropped.
                Try
                    System.IO.File.WriteAllText(
                        IO.Path.Combine(Application.StartupPath, "weeklyweb200.log"),
                        "ERROR " & tex.ToString(), System.Text.Encoding.UTF8)
                Catch
                End Try
            End Try
        End Sub

        ' 웹페이지: 웹주소(URL) 획득 → 서버 업로드 → 웹주소 반환
        Private Function ExportWebPage(Optional silent As Boolean = False) As String
            ' The registration check runs before any network call, the page URLs are fetched
            ' before the HTML is built, and the second URL is returned only after the upload to
            ' the first succeeds, so no link is handed out for a page that was not stored.
            Try
                ' ★ 미등록 가드: 학교명은 파일 경로가 아니므로 폴더명 필터 대상 아님
                Dim school As String = (AppSettings.gSchool & "").Trim()
                Dim city As String = (AppSettings.gCity & "").Trim()
                ' An empty school or the "quarivio" default counts as unregistered, and nothing is
                ' sent to the server.
                If school = "" OrElse school = "quarivio" Then
                    ' ★ 교수활동 웹링크는 서버에 등록된 학교만 — 'quarivio' 기본값 = 미등록
                    If Not silent Then
                        EduMsg.Show("학교 등록 후 쓸 수 있습니다. (시작화면에서 학교 등록)",
                                    "웹페이지 링크", MessageBoxButtons.OK,
                                    MessageBoxIcon.Information)
                    End If
                    Return ""
                End If

                ' ★ 서버 주소를 먼저 정한다
                Dim urls = EduApiClient.GetWeeklyPageUrls(city, school, tyear, selectedGrade, selectedBan, currentWeek)
                ' A Nothing result from GetWeeklyPageUrls is treated as a connection failure.
                If urls Is Nothing Then
                    If Not silent Then
                        EduMsg.Show("서버 연결에 실패했습니다. 잠시 뒤 다시 해 보십시오.",
                                    "웹페이지 링크", MessageBoxButtons.OK,
                                    MessageBoxIcon.Exclamation)
                    End If
                    Return ""
                End If

                ' 데이터 → 디자인된 HTML → 서버 업로드 — 실패하면 링크 안 만듦
                Dim html = WeeklyWebExporter.BuildHtml(BuildWebPageData())
                ' BuildWebPageData reads the sheet cells directly, so the page matches what the
                ' grid shows at this moment.
                If Not EduApiClient.UploadWeeklyHtml(urls.Item1, html) Then
                    ' 웹페이지가 선생님 네트워크 문제·왜 안됐는지를 하단에 보여준다
                    Dim uploadErr As String = EduApiClient.LastWeeklyUploadError
                    ' The upload error is shown in the footer in both silent and interactive
                    ' modes; this is the text ExportWebPageForTest logs on failure.
                    footerLabel.Text = "  ⚠ 웹페이지 올리기 실패" &
                        If(uploadErr <> "", " — " & uploadErr, "")
                    If Not silent Then
                        EduMsg.Show("웹페이지 올리기에 실패했습니다. 잠시 뒤 다시 해 보십시오.",
                                    "웹페이지 링크", MessageBoxButtons.OK,
                                    MessageBoxIcon.Exclamation)
                    End If
                    Return ""
                End If
                Return urls.Item2
            Catch wex As Exception
                ' 실패 시 하단에 오류 표시 — 링크는 만들지 않음
                footerLabel.Text = "  ⚠ 웹페이지 만들기 오류: " & wex.Message
                ' Exceptions set the footer but show no dialog, even when silent is False.
                Return ""
            End Try
        End Function

        ' 주기본 줄 → WeeklyWebPageData
        Private Function BuildWebPageData() As WeeklyWebPageData
            Dim pd As New WeeklyWebPageData()
            Dim s As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
            pd.School = AppSettings.gSchool & ""
            pd.Hak = selectedGrade
            pd.Ban = selectedBan
            pd.TitleOverride = If(jeondamTeacherName <> "", "전담교사 " & jeondamTeacherName, "전담교사")
            pd.Hakki = hakki
            pd.Year = tyear
            pd.Week = currentWeek
            ' The date range is filled only when currentWeek indexes into weekRanges; otherwise
            ' StartMd and EndMd keep their defaults.
            If weekRanges IsNot Nothing AndAlso currentWeek >= 1 AndAlso currentWeek <= weekRanges.Count Then
                pd.StartMd = weekRanges(currentWeek - 1).StartMd
                pd.EndMd = weekRanges(currentWeek - 1).EndMd
            End If
            Dim ppd As Integer = GetPeriodsPerDay()
            For d As Integer = 0 To 4
                pd.DayDates(d) = ComputeCellDate(d)  ' 셀별 정답 날짜 (주차×담당반×요일)
                Dim dlist As New List(Of WebLesson)()
                For p As Integer = 1 To ppd
                    ' Rows start at 2 and each day holds ppd rows, so with 6 periods Wednesday (d
                    ' = 2) period 3 is row 2 + 12 + 2 = 16.
                    Dim r As Integer = 2 + d * ppd + (p - 1)
                    If r >= s.RowCount Then Exit For
                    ' Hidden rows and rows collapsed to height 1 or less are left out of the page.
                    If s.Rows(r).Height <= 1 OrElse Not s.Rows(r).Visible Then Continue For
                    Dim subj As String = SafeGet(s, r, 4), c As String = SafeGet(s, r, 6)
                    ' Column 4 holds the subject and column 6 the content; a row with both empty
                    ' is skipped, so a day may yield an empty list.
                    If subj = "" AndAlso c = "" Then Continue For
                    Dim subjN As String = SafeGet(s, r, 1)   ' 웹에는 과목 약어 표시
                    ' 약어가 없으면 과목만 표시
                    Dim disp As String = If(subjN = "", subj, subjN & " " & subj)
                    ' Column 7 fills Chasi, column 5 Page and column 8 Material; when column 1 is
                    ' empty only the column 4 subject is shown.
                    dlist.Add(New WebLesson With {
                              .Subject = disp,
                              .Content = c,
                              .Chasi = SafeGet(s, r, 7),
                              .Page = SafeGet(s, r, 5),
                              .Material = SafeGet(s, r, 8)}) ' 교과서
                Next
                ' One list is added per day even when empty, so Days gets five entries per call.
                pd.Days.Add(dlist)
            Next
            Return pd
        End Function

#End Region

#Region "인쇄"

#Region "Form 크기 · 위치 Registry 저장/복원"

        ''' <summary>
        ''' A missing value or one CInt cannot convert returns defVal; any nonzero number reads as
        ''' True.
        ''' </summary>
        Private Shared Function GetRegFlag(name As String, defVal As Boolean) As Boolean
            Try
                Dim v = Microsoft.Win32.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam", name, Nothing)
                If v Is Nothing Then Return defVal
                Return CInt(v) <> 0
            Catch
                Return defVal
            End Try
        End Function

        ''' <summary>
        ''' Stores True as 1 and False as 0 as a DWORD, matching GetRegFlag's nonzero test; write
        ''' failures are ignored.
        ''' </summary>
        Private Shared Sub SetRegFlag(name As String, val As Boolean)
            Try
                Microsoft.Win32.Registry.SetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                    name, If(val, 1, 0), Microsoft.Win32.RegistryValueKind.DWord)
            Catch
            End Try
        End Sub


        ''' <summary>창 크기/위치 Registry 저장 (FormClosing 시 호출).</summary>
        Private Sub SaveFormBounds()
            Try
                ' Bounds are stored only in the normal state, so a maximized or minimized window
                ' leaves the last normal size and position on record.
                If Me.WindowState = FormWindowState.Normal Then
                    Microsoft.Win32.Registry.SetValue(
                        "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                        "Left", Me.Left)
                    Microsoft.Win32.Registry.SetValue(
                        "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                        "Top", Me.Top)
                    Microsoft.Win32.Registry.SetValue(
                        "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                        "Width", Me.Width)
                    Microsoft.Win32.Registry.SetValue(
                        "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                        "Height", Me.Height)
                End If
            Catch
            End Try
        End Sub

        ''' <summary>창 크기/위치 Registry 복원 — 이전 종료 시점 값.</summary>
        Private Sub RestoreFormBounds()
            Try
                Dim vL = Microsoft.Win32.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                    "Left", Nothing)
                Dim vT = Microsoft.Win32.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                    "Top", Nothing)
                Dim vW = Microsoft.Win32.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                    "Width", Nothing)
                Dim vH = Microsoft.Win32.Registry.GetValue(
                    "HKEY_CURRENT_USER\Software\LanlenixInfo\LanlenixTogether\WeeklyJeondam",
                    "Height", Nothing)

                ' Manual start position makes the form keep the bounds set below instead of its
                ' default startup placement.
                Me.StartPosition = FormStartPosition.Manual
                Dim work As Rectangle = Screen.PrimaryScreen.WorkingArea
                ' Each missing value falls back to the current size; a conversion error jumps to
                ' the outer Catch, leaving the form as it was apart from StartPosition.
                Dim w As Integer = If(vW IsNot Nothing, CInt(vW), Me.Width)
                Dim h As Integer = If(vH IsNot Nothing, CInt(vH), Me.Height)
                ' 직전 사용 크기는 유효 — 단, 웹링크(Web Circle) 버튼이 안 잘리도록
                ' 버튼 바로 우측 24px 여유까지를 최소 폭으로 보장한다.
                Try
                    ' The minimum keeps the web-link button plus 24 px inside the client area, and
                    ' the outer-minus-client width adds the frame; e.g. button right 900 and frame
                    ' 16 give 940.
                    Dim _minW As Integer = btnWebCircle.Right + 24
                    ' 클라이언트 여유 + 외곽 보더 추가로 잘리기 직전 버퍼
                    _minW += (Me.Width - Me.ClientSize.Width)
                    w = Math.Max(w, _minW)
                Catch
                End Try
                ' 화면 안에 들어오도록만 보정
                w = Math.Min(w, work.Width)
                ' The screen limit is applied after the minimum, so a working area narrower than
                ' that minimum wins.
                h = Math.Min(h, work.Height)

                Dim placed As Boolean = False
                If vL IsNot Nothing AndAlso vT IsNot Nothing Then
                    Dim rect As Rectangle = New Rectangle(CInt(vL), CInt(vT), w, h)
                    Dim center As System.Drawing.Point =
                        New System.Drawing.Point(rect.X + rect.Width \ 2, rect.Y + rect.Height \ 2)

                    ' The saved rectangle is kept only if its centre lies in the primary screen's
                    ' working area; a window saved on another monitor is moved 40 px in from the
                    ' working area's top-left corner.
                    If work.Contains(center) Then
                        Me.SetBounds(rect.X, rect.Y, w, h)
                        placed = True
                    End If
                End If

                ' 화면 밖이면 주화면 좌상단 근처로 fallback
                If Not placed Then
                    Me.SetBounds(work.X + 40, work.Y + 40, w, h)
                End If

            Catch
            End Try
        End Sub

#End Region

        ''' <summary>
        ''' 과목 약어 변환 — WeeklySubjectForm.SubjAbbr() 와 동일 로직.
        ''' </summary>
        Private Function SubjAbbr(name As String) As String
            ' One character or less already counts as an abbreviation; otherwise a full-name match
            ' in subjectMap returns its key, and an unmatched name is cut to its first character,
            ' e.g. "Science" becomes "S".
            name = name.Trim()
            If name.Length <= 1 Then Return name
            For Each kv In subjectMap
                If kv.Value(0) = name Then Return kv.Key
            Next
            Return name.Substring(0, 1)
        End Function

        ''' <summary>FarPoint 인쇄 호출 — [인쇄] 도구버튼 Click 핸들러</summary>
        Private Sub OnPrintClick(sender As Object, e As EventArgs)
            Try
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sv As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet
                Dim printInfo As New FarPoint.Win.Spread.PrintInfo()

                printInfo.JobName = $"{selectedGradeClass} {currentWeek}주차 전담 주간학습"
                printInfo.Header = $"/lc/fb/fs""12""{AppSettings.gSchool & ""}  전담교사 주간학습안내  [{selectedGradeClass}]  {currentWeek}주차"
                printInfo.Footer = "/rc/fs""8""[페이지 /p / /pc]"
                printInfo.Orientation = FarPoint.Win.Spread.PrintOrientation.Landscape
                printInfo.ShowGrid = True
                printInfo.ShowBorder = True
                printInfo.UseSmartPrint = True
                printInfo.Preview = True

                ' PrintInfo is assigned to the sheet before PrintSheet so the title, header,
                ' landscape layout and preview setting take effect.
                sv.PrintInfo = printInfo
                fpSpread1.PrintSheet(0)
            Catch ex As Exception
                EduMsg.Show("인쇄 오류: " & ex.Message, "인쇄",
                               MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try
        End Sub

        ''' <summary>
        ''' [바로 인쇄] 버튼 — 인쇄 미리보기 없이 기본 프린터로 즉시 전송.
        ''' 인쇄 중에 그리드 높이를 A4 1페이지 영역에 맞게 늘렸다가
        ''' 끝나면 원래 높이로 복원한다 (그리드에 직접 쓴 주차 데이터는
        ''' 그대로 살아 있어야 하므로 SheetView.Reset()은 절대 쓰지 않는다).
        ''' </summary>
        Private Sub OnPrintDirectClick(sender As Object, e As EventArgs)
            ' Declared outside Try so Finally can pass it to RestoreGridHeight; it stays Nothing
            ' if the method returns early or FitGridHeightForPrint throws.
            Dim origHeight As Dictionary(Of Integer, Integer) = Nothing
            Try
                If fpSpread1.Sheets.Count = 0 Then Return
                Dim sv As FarPoint.Win.Spread.SheetView = fpSpread1.ActiveSheet

                ' A4 1페이지를 가득 채우도록 행 높이 신축
                origHeight = FitGridHeightForPrint(sv)

                Dim printInfo As New FarPoint.Win.Spread.PrintInfo()
                printInfo.JobName = $"{selectedGradeClass} {currentWeek}주차 전담 주간학습"
                printInfo.Header = $"/lc/fb/fs""12""{AppSettings.gSchool & ""}  전담교사 주간학습안내  [{selectedGradeClass}]  {currentWeek}주차"
                printInfo.Footer = "/rc/fs""8""[페이지 /p / /pc]"
                printInfo.Orientation = FarPoint.Win.Spread.PrintOrientation.Landscape
                printInfo.ShowGrid = True
                printInfo.ShowBorder = True
                printInfo.UseSmartPrint = True
                ' Preview = False → 미리보기 폼 없이 기본 프린터로 즉시 전송
                printInfo.Preview = False

                sv.PrintInfo = printInfo
                fpSpread1.PrintSheet(0)
                ' The footer reports the job as sent only when PrintSheet returns without an
                ' exception.
                footerLabel.Text = $"  ✓ 인쇄 보냄  |  {selectedGradeClass}  {currentWeek}주차"
            Catch ex As Exception
                EduMsg.Show("인쇄 오류: " & ex.Message, "바로 인쇄",
                               MessageBoxButtons.OK, MessageBoxIcon.Error)
            Finally
                ' 인쇄가 끝나면 그리드 높이를 반드시 원복 (주차 데이터 보존)
                Try
                    ' Finally also runs on the early return, restoring whatever heights
                    ' FitGridHeightForPrint recorded.
                    RestoreGridHeight(origHeight)
                Catch
                End Try
            End Try
        End Sub
#End Region

    End Class
End Namespace
