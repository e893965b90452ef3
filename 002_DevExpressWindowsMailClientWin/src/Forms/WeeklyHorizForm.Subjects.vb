' Holds the subject-code conversions, week display refresh and click-driven lesson moves for the
' horizontal weekly form, all working on shared form fields such as the grade, class, year, term,
' current week and loaded week data. UpdateDisplay fills the labels and the header sheet from a
' database header row, falls back to AppSettings when that row is empty, and then rewrites the
' approval columns through ApplyApprovalFormat. The grid has five days of periodsPerDay rows
' starting at row 2, followed by footer rows. A click in column 1 or 2 of the day rows goes to
' MoveChasiFromRow, and a click in those columns of the footer rows goes to MoveFooterContent.
' isMovingChasi stays set for the whole move, so clicks that arrive during it are ignored.
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.XtraEditors
Imports FarPoint.Win.Spread

Namespace Forms
Partial Public Class WeeklyHorizForm
    Inherits EduXtraForm

    ''' <summary>교과명 → 교과코드 변환</summary>
    Private Function SubNameToCode(ByVal name As String) As String
        ' Several spellings and abbreviations can map to one code, and "통합(바)" yields the same "바"
        ' as 바른생활. Any unlisted name returns an empty string, so callers can treat "" as an
        ' unknown subject.
        Select Case name
            Case "국어" : Return "국"
            Case "수학" : Return "수"
            Case "바른생활", "바생" : Return "바"
            Case "슬기로운생활", "슬생" : Return "슬"
            Case "즐거운생활", "즐생" : Return "즐"
            Case "창의적체험활동", "창체" : Return "창"
            Case "창체종합", "창체(종합)" : Return "종"
            Case "창체(자)" : Return "자"
            Case "창체(동)" : Return "동"
            Case "창체(진)" : Return "진"
            Case "입학초기적응", "입학초기적응활동", "입학초" : Return "입"
            Case "통합", "통합교과" : Return "통"
            Case "통합(바)" : Return "바"
            Case "통합(슬)" : Return "슬"
            Case "통합(즐)" : Return "즐"
            Case "학교자율", "학교자율시간", "학자" : Return "학"
            Case "도덕" : Return "도"
            Case "사회" : Return "사"
            Case "과학" : Return "과"
            Case "실과" : Return "실"
            Case "체육" : Return "체"
            Case "음악" : Return "음"
            Case "미술" : Return "미"
            Case "영어" : Return "영"
            Case Else : Return ""
        End Select
    End Function

    ''' <summary>교과코드 → 교과명 변환</summary>
    Private Function SubCodeName(ByVal code As String) As String
        ' This is not an exact inverse of SubNameToCode: "바" returns the short form 바생, and codes
        ' such as 안, 우 and 행 appear only here. An unlisted code is returned unchanged.
        Select Case code
            Case "국" : Return "국어"
            Case "수" : Return "수학"
            Case "바" : Return "바생"
            Case "슬" : Return "슬생"
            Case "즐" : Return "즐생"
            Case "창" : Return "창체"
            Case "학" : Return "학자"
            Case "도" : Return "도덕"
            Case "사" : Return "사회"
            Case "과" : Return "과학"
            Case "실" : Return "실과"
            Case "체" : Return "체육"
            Case "음" : Return "음악"
            Case "미" : Return "미술"
            Case "영" : Return "영어"
            Case "종" : Return "창체종합"
            Case "안" : Return "안전"
            Case "우" : Return "우리들"
            Case "통" : Return "통합"
            Case "자" : Return "창체(자)"
            Case "봉" : Return "봉사"
            Case "입" : Return "입학초"
            Case "행" : Return "행사"
            Case "환" : Return "환경"
            Case "외" : Return "외국어"
            Case "방" : Return "방과"
            Case "진" : Return "창체(진)"
            Case "동" : Return "창체(동)"
            Case Else : Return code
        End Select
    End Function

    ''' <summary>
    ''' 주간 데이터에서 과목별 교시 수를 계산하여 문자열로 반환.
    ''' 예) 국5 수3 창4 즐2 학1 │ 합계 15
    ''' 7과목(국수사도과실체) 먼저, 그 외 학2/통2 등도 포함.
    ''' </summary>
    Private Function ComputeSubjectCounts() As String
        If currentData Is Nothing OrElse currentData.Lessons Is Nothing Then Return ""

        ' Keys are subject codes. Only lessons that are non-null and not empty are counted, and
        ' each one adds one period.
        Dim counts As New Dictionary(Of String, Integer)

        For Each pl As PeriodLesson In currentData.Lessons
            If pl Is Nothing OrElse pl.IsEmpty Then Continue For
            Dim sc As String = pl.SubjectCode
            If counts.ContainsKey(sc) Then counts(sc) += 1 Else counts(sc) = 1
        Next

        ' A week with no lessons yields "" rather than a line showing only a zero total.
        If counts.Count = 0 Then Return ""

        ' 교과코드 정렬 순서 (기본 7과목 우선, 나머지는 아래 순서대로)
        Dim codePriority As String() = {"국", "수", "사", "도", "과", "실", "체",
                                        "음", "미", "영", "창",
                                        "종", "바", "슬", "즐",
                                        "통", "안", "정", "보", "한", "독",
                                        "환", "외", "인", "문", "자", "동", "봉", "진"}
        Dim sb As New System.Text.StringBuilder()
        Dim total As Integer = 0

        ' Each matched code is removed after it is printed. That way the next loop emits only
        ' codes missing from the priority list, in dictionary order. For example, 수3, 국5 and 학1
        ' give "국5  수3  학1  │ 합계 9".
        For Each sc As String In codePriority
            If counts.ContainsKey(sc) Then
                sb.Append(sc).Append(counts(sc)).Append("  ")
                total += counts(sc)
                counts.Remove(sc)
            End If
        Next

        ' 기타 코드
        For Each kvp As KeyValuePair(Of String, Integer) In counts
            sb.Append(kvp.Key).Append(kvp.Value).Append("  ")
            total += kvp.Value
        Next

        ' Every entry ends with two spaces, so the separator always follows a gap. Trim only
        ' affects the ends of the string.
        sb.Append("│ 합계 ").Append(total)
        Return sb.ToString().Trim()
    End Function

    Private Sub UpdateDisplay()
        ' ── 현재 주차 날짜 범위 ──
        Dim dateRange As String = ""
        ' currentWeek is 1-based. A week outside the loaded ranges leaves dateRange empty instead
        ' of throwing.
        If weekRanges IsNot Nothing AndAlso currentWeek > 0 AndAlso currentWeek <= weekRanges.Count Then
            Dim w As WeekRange = weekRanges(currentWeek - 1)
            dateRange = w.StartMd & " ~ " & w.EndMd
        End If

        ' ── DB 직접 조회 (주안머리글 우선, 실패 시 AppSettings 폴백) ──
        Dim db_school As String = ""
        Dim db_teacher As String = ""
        Dim db_approval As String = "담임 + 교감"
        ' A failed database lookup is swallowed, and the defaults stay in place. The same happens
        ' when the row is missing or the approval field is blank, which keeps "담임 + 교감".
        Try
            Dim row As DataRow = DevExpress.WindowsMailClient.Win.Data.EasyEduDb.Get주안머리글(thak, tban, tyear)
            If row IsNot Nothing Then
                db_school = If(row("학교명"), "").ToString()
                db_teacher = If(row("담임이름"), "").ToString()
                Dim appr As String = If(row("결재형식"), "").ToString()
                If appr <> "" Then db_approval = appr
            End If
        Catch
        End Try
        ' 폴백: 주안머리글 미설정 시 AppSettings 값 사용
        If db_school = "" Then db_school = If(AppSettings.gSchool, "")
        If db_teacher = "" Then db_teacher = If(AppSettings.gTeacher, "")

        ' ── 상단 우측 날짜+요일 ──
        lblWeekInfo.Text = "오늘  " & DateTime.Now.ToString("M월 d일 (dddd)")
        LayoutWeekInfo()

        ' ── 기존 주차 콤보 동기화 ──
        SyncWeekCombo()

        ' ── 왼쪽 날짜정보 (결재선 제외, 순수 학급 정보) ──
        Dim schoolPart As String = If(db_school <> "", db_school & "  |  ", "")
        ' Concatenating "" turns a Nothing teacher name into an empty string before Trim.
        Dim teacherPart As String = (db_teacher & "").Trim()
        Dim teacherPartStr As String = If(teacherPart <> "", "  |  " & teacherPart, "")
        lblDateInfo.Text = $"{schoolPart}{tyear}학년도 {thak}학년 {tban}반 · {hakki}{teacherPartStr}"

        ' ── 하단 바 ──
        footerLabel.Text = $"  EASYEDU 교육과정 {tyear}  |  가로형 주간학습  |  {thak}학년 {tban}반  {hakki} {표시주차(currentWeek)}주차"

        ' ── FpHeader 갱신 (DB 설정값 우선) ──
        If fpHeader.Sheets.Count > 0 Then
            ' Header rows 1–3 of column 0 are written only when the sheet has at least four rows.
            ' The approval labels in row 0 are still rewritten either way.
            Dim hs = fpHeader.ActiveSheet
            If hs.RowCount >= 4 Then
                hs.Cells(1, 0).Value = $"{If(db_school <> "", db_school & "  ", "")}{thak}학년 {tban}반  ({hakki})"
                hs.Cells(2, 0).Value = $"{표시주차(currentWeek)}주차  ({dateRange})"
                hs.Cells(3, 0).Value = If(db_teacher <> "", "담임  " & db_teacher, "")
            End If
            ' FpHeader 결재 라벨 재동기화 (DB 설정 우선, 없으면 담임 + 교감)
            ApplyApprovalFormat(hs, db_approval)
        End If

    End Sub

    ''' <summary>FpHeader 결재 라벨을 결재형식에 맞게 재동기화</summary>
    Private Sub ApplyApprovalFormat(ByVal hs As SheetView, ByVal fmt As String)
        Try
            ' Column 3 holds the caption, and columns 4–6 hold up to three roles.
            hs.Cells(0, 3).Value = "결재"
            Dim role As String() = Nothing
            ' Only the two exact strings are recognised. Any other value, including an empty one,
            ' falls back to two roles.
            Select Case fmt
                Case "담임 + 교감 + 교장" : role = {"담임", "교감", "교장"}
                Case "담임"             : role = {"담임"}
                Case Else               : role = {"담임", "교감"}
            End Select
            For i As Integer = 0 To 2
                Dim sc As Integer = 4 + i
                ' Columns beyond the role count are blanked, so a switch from three roles to fewer
                ' clears the old 교장 label.
                If i < role.Length Then
                    hs.Cells(0, sc).Value = role(i)
                Else
                    hs.Cells(0, sc).Value = ""
                End If
            Next
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 셀 클릭 → 한차시 이동
    ''' DPI에 관계없이 항상 논리적 셀 인덱스 기반으로 방향 결정
    ''' 열=1 → 왼쪽(이전차시), 열=2 → 오른쪽(다음차시)
    ''' </summary>
    Private Sub fpSpread1_CellClick(sender As Object, e As CellClickEventArgs) Handles fpSpread1.CellClick
        ' Header clicks and clicks made during an ongoing move are ignored.
        If e.RowHeader OrElse e.ColumnHeader Then Return
        If isMovingChasi Then Return   ' 이동 중 이중 클릭 방지

        Dim r As Integer = e.Row
        Dim c As Integer = e.Column   ' 논리적 열 인덱스 (DPI 무관)

        ' ── 열 3 클릭 → 연간시간표 고정 안내 ──
        If c = 3 AndAlso Not Modules.Weekly.WeeklyMode.Is기존형태() Then
            Dim dbEnd As Integer = 2 + periodsPerDay * 5 - 1
            If r >= 2 AndAlso r <= dbEnd Then
                footerLabel.Text = "  연간시간표 고정 — [주안형태]에서 변경"
            End If
            Return
        End If
        ' Only columns 1 and 2 move content. Column 1 moves back and column 2 moves forward.
        If c <> 1 AndAlso c <> 2 Then Return

        Dim moveDir As Integer = If(c = 1, -1, 1)   ' 열=1 왼쪽/이전, 열=2 오른쪽/다음

        ' ── dayBlock: DB 영역의 상대 행 ──
        ' dayBlock = (r - rowOffset) / periodsPerDay, rowOffset = 2
        Dim dbEndRow As Integer = 2 + periodsPerDay * 5 - 1

        ' Rows 2 through 2+periodsPerDay*5-1 are the day rows. For example, with 6 periods, row 15
        ' gives dayIndex 13\6=2 and period 13 Mod 6+1=2, which is the second period of the third
        ' day.
        If r >= 2 AndAlso r <= dbEndRow Then
            ' ── DB 과목 영역 → DB 한차시 이동 ──
            Dim dayIndex As Integer = (r - 2) \ periodsPerDay
            Dim period As Integer = (r - 2) Mod periodsPerDay + 1
            ' 기존형태에서만 한차시이동 허용
            If Not Modules.Weekly.WeeklyMode.Is기존형태() Then
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show("지금 옵션(연간시간표와 동일)에서는 한차시 이동을 쓸 수 없습니다.",
                                   "주안형태",
                                   System.Windows.Forms.MessageBoxButtons.OK,
                                   System.Windows.Forms.MessageBoxIcon.Information)
            Else
                Dim pl As PeriodLesson = If(currentData Is Nothing, Nothing, currentData.GetLesson(dayIndex, period))
                ' 비교과/행사/고정시간 행이면 차단 안내
                Dim blockType As String = ""
                ' The checks run in order, and the first match sets the block reason: a name cell
                ' in column 7 ending with "(비교과)", then code "행" or tag "event", then tag "fixed".
                ' A tag comparison ignores case.
                Dim nameCellText As String = SafeCellText(fpSpread1.ActiveSheet, r, 7)
                If nameCellText.EndsWith("(비교과)") Then blockType = "비교과행사"
                If blockType = "" AndAlso pl IsNot Nothing AndAlso
                   (pl.SubjectCode = "행" OrElse String.Equals(If(pl.Tag, ""), "event", StringComparison.OrdinalIgnoreCase)) Then
                    blockType = "행사"
                End If
                If blockType = "" AndAlso pl IsNot Nothing AndAlso
                   String.Equals(If(pl.Tag, ""), "fixed", StringComparison.OrdinalIgnoreCase) Then
                    blockType = "고정시간"
                End If
                If blockType <> "" Then
                    footerLabel.Text = "  " & blockType & " 시간은 한차시이동을 할 수 없습니다"
                Else
                    MoveChasiFromRow(r, moveDir, dayIndex, period)
                End If
            End If
        Else
            ' ── 푸터 과목명 슬롯 → 콘텐츠 이동 ──
            Dim footerStartRow As Integer = 2 + periodsPerDay * 5
            ' The footer holds five slots of two rows each. For example, with 6 periods the footer
            ' starts at row 32, so row 35 is slotRow 3 and slot index 1.
            Dim slotRow As Integer = r - footerStartRow
            If slotRow >= 0 AndAlso slotRow <= 9 Then
                Dim slotIdx As Integer = slotRow \ 2
                Dim cat As String = footerSlots(slotIdx)
                MoveFooterContent(cat, moveDir)
            End If
        End If
    End Sub

    ''' <summary>특별콘텐츠 오프셋 이동 후 푸터 재로드</summary>
    Private Sub MoveFooterContent(ByVal cat As String, ByVal direction As Integer)
        ' The offset has no bound here. It is saved before the footer is reloaded, so the reload
        ' shows the new content.
        Dim newOffset As Integer = GetFooterOffset(cat) + direction
        footerOffsets(cat) = newOffset
        SaveFooterOffsets()
        LoadFooterData(fpSpread1.ActiveSheet)
        Dim dirLabel As String = If(direction < 0, "◀ 이전", "이후 ▶")
        footerLabel.Text = $"  ✓ 특별콘텐츠 [{cat}] {dirLabel} 콘텐츠로 이동"
    End Sub

    ''' <summary>
    ''' 한차시이동: 지정 셀의 차시를 앞/뒤로 이동 (DB 저장)
    ''' + 아래의 동일 과목 셀들도 이어지는 차시로 연쇄 이동
    ''' </summary>
    Private Sub MoveChasiFromRow(ByVal startRow As Integer, ByVal direction As Integer,
                                  ByVal dayIndex As Integer, ByVal startPeriod As Integer)

        Dim sheet As SheetView = fpSpread1.ActiveSheet

        ' 현재 행의 과목코드 파악
        Dim subCode As String = ResolveSubjectCode(sheet, startRow)
        If subCode = "" Then footerLabel.Text = "  ⚠ 과목이 비어있어 한차시이동 불가" : Return

        ' 통합교과 경고 (초등 1·2학년)
        If thak <= 2 AndAlso subCode = "통" Then
            Dim own As String = "바슬즐 진도는 교육과정편집에서 바꿉니다. 지금 갈까요?"
            Dim ans As System.Windows.Forms.DialogResult =
                DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(
                    own, "통합교과 진도변경",
                    System.Windows.Forms.MessageBoxButtons.YesNo,
                    System.Windows.Forms.MessageBoxIcon.Question)
            If ans = System.Windows.Forms.DialogResult.Yes Then
                ' 실제 EduCurriculumEditForm 열기
                Try
                    Using frm As New EduCurriculumEditForm()
                        frm.ShowDialog(Me)
                    End Using
                Catch
                End Try
                Return
            End If
        End If

        ' 교육과정 데이터 로드 (캐시 사용)
        Dim curriculum As List(Of CurriculumRow) = LoadCurriculumCached(subCode)
        If curriculum Is Nothing OrElse curriculum.Count = 0 Then
            footerLabel.Text = $"  ⚠ 교육과정 데이터 없음 ({subCode}) — [교육과정 편집]에서 저장해 주세요"
            Return
        End If

        ' 시작 행의 현재 차시 번호 파악 (Tag → 셀 텍스트 순)
        Dim startSun As Integer = 0
        Try
            Dim tagVal = sheet.Cells(startRow, 8).Tag
            If tagVal IsNot Nothing Then Integer.TryParse(tagVal.ToString(), startSun)
        Catch
        End Try
        If startSun <= 0 Then startSun = ParseSunFromChasi(SafeCellText(sheet, startRow, 8))
        If startSun <= 0 Then startSun = 1   ' 그래도 없으면 1차시로 간주

        ' Moves are bounded by the curriculum length. For example, session 3 of 10 moved forward
        ' becomes 4, while session 1 moved back or session 10 moved forward is refused.
        Dim newSun As Integer = startSun + direction
        If newSun < 1 Then footerLabel.Text = "  ⚠ 첫 차시 — 더 앞으로 이동 불가" : Return
        If newSun > curriculum.Count Then footerLabel.Text = $"  ⚠ 마지막 차시({startSun}/{curriculum.Count}) — 더 뒤로 이동 불가" : Return

        Try
            isMovingChasi = True   ' 이동 중 플래그 ON

            ' ── 1단계: 시작 행에 새 차시 콘텐츠 적용 + 셀 Tag 갱신 + DB 저장 ──
            ApplyCurriculumRowToCell(startRow, newSun, curriculum)
            Try
                sheet.Cells(startRow, 8).Tag = newSun
            Catch
            End Try
            SaveCellRowToDb(dayIndex, startPeriod, startRow)

            ' ── 2단계: 아래의 동일 과목 셀들을 이어지는 차시로 재배정 ──
            Dim dayEndRow As Integer = 2 + periodsPerDay * 5 - 1
            Dim trackSun As Integer = newSun
            Dim shiftedCount As Integer = 0

            ' Rows of other subjects are skipped, not treated as a stop. Each later row of the
            ' same subject gets the next number after the previous one, even when the move goes
            ' backward. For example, a move from 3 to 2 renumbers later rows 3, 4 and onward. The
            ' cascade stops once the numbers pass the curriculum length.
            For nextR As Integer = startRow + 1 To dayEndRow
                Dim nextSubCode As String = ResolveSubjectCode(sheet, nextR)
                If nextSubCode <> subCode Then Continue For   ' 다른 과목 → 건너뜀

                trackSun += 1
                If trackSun > curriculum.Count Then Exit For   ' 콘텐츠 부족 → 중단

                ApplyCurriculumRowToCell(nextR, trackSun, curriculum)
                Try
                    sheet.Cells(nextR, 8).Tag = trackSun
                Catch
                End Try
                ' Each row's day and period are derived from its row index in the same way as in
                ' the click handler, so the save targets the matching lesson.
                Dim nextDayIdx As Integer = (nextR - 2) \ periodsPerDay
                Dim nextPeriod As Integer = (nextR - 2) Mod periodsPerDay + 1
                SaveCellRowToDb(nextDayIdx, nextPeriod, nextR)
                shiftedCount += 1
            Next

            Dim dirLabel As String = If(direction < 0, "◀", "▶")
            footerLabel.Text = $"  ✓ 한차시이동 {dirLabel}  |  {subCode} {startSun}→{newSun}차시  |  연쇄 {shiftedCount}칸"

        Catch ex As Exception
            footerLabel.Text = "  ⚠ 한차시이동 오류: " & ex.Message
            System.Diagnostics.Debug.WriteLine("MoveChasiFromRow 오류: " & ex.Message)
        Finally
            isMovingChasi = False
        End Try

    End Sub

End Class
End Namespace
