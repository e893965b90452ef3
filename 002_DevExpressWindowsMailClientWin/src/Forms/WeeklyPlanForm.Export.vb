' Adds right-click editing, alignment, HTML preview, official-document output, test helpers and
' header/footer upkeep to the weekly plan form. All of it works on the active sheet of PlanSpread
' and the form's shared week state: currentWeek, currentData, thak, tban, tyear and hakki.
' Context-menu handlers act on the sheet's active cell and do nothing when no cell is active.
' 출력설정W and NewVertExporter gather header, footer and hour-count data fresh from the sheet and
' database on each call, so the output reflects edits made after the week was loaded. The test
' entry points assign currentWeek and call LoadWeekData before building output, so the sheet
' matches the week being exported.
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports DevExpress.WindowsMailClient.Win.Common
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
Partial Public Class WeeklyPlanForm
    Inherits EduXtraForm

#Region "셀 우클릭 편집 컨텍스트메뉴"
    ' 잘라내기
    Private Sub OnContextCut(sender As Object, e As EventArgs)
        ' Puts the active cell's text on the clipboard and then clears the cell; any exception
        ' ends in the empty Catch, leaving the cell as it was.
        Try
            Dim v = PlanSpread.ActiveSheet : Dim r = v.ActiveRowIndex : Dim c = v.ActiveColumnIndex
            ' ActiveRowIndex or ActiveColumnIndex is negative when no cell is active, and the
            ' handler then leaves the sheet untouched.
            If r < 0 OrElse c < 0 Then Exit Sub
            Clipboard.SetText(SafeCellText(v, r, c))
            v.Cells(r, c).Value = Nothing
        Catch : End Try
    End Sub
    ' 복사
    Private Sub OnContextCopy(sender As Object, e As EventArgs)
        Try
            Dim v = PlanSpread.ActiveSheet : Dim r = v.ActiveRowIndex : Dim c = v.ActiveColumnIndex
            If r < 0 OrElse c < 0 Then Exit Sub
            Dim t As String = SafeCellText(v, r, c)
            ' Empty text is not put on the clipboard, so the clipboard keeps its previous contents
            ' when an empty cell is copied.
            If t <> "" Then Clipboard.SetText(t)
        Catch : End Try
    End Sub
    ' 붙여넣기
    Private Sub OnContextPaste(sender As Object, e As EventArgs)
        Try
            Dim v = PlanSpread.ActiveSheet : Dim r = v.ActiveRowIndex : Dim c = v.ActiveColumnIndex
            If r < 0 OrElse c < 0 Then Exit Sub
            ' The whole clipboard text becomes the value of the single active cell; tabbed or
            ' multi-line text is not spread over neighbouring cells.
            If Clipboard.ContainsText Then v.Cells(r, c).Value = Clipboard.GetText()
        Catch : End Try
    End Sub
#End Region

#Region "셀 우클릭 - 정렬 3종"
    ''' <summary>
    ''' Shared by the three alignment menu handlers; it changes only the active cell, not a selected
    ''' range.
    ''' </summary>
    Private Sub SetActiveAlignment(align As FarPoint.Win.Spread.CellHorizontalAlignment)
        Try
            Dim v As SheetView = PlanSpread.ActiveSheet : Dim r = v.ActiveRowIndex : Dim c = v.ActiveColumnIndex
            If r < 0 OrElse c < 0 Then Exit Sub
            v.Cells(r, c).HorizontalAlignment = align
        Catch : End Try
    End Sub
    Private Sub OnContextAlignLeft(sender As Object, e As EventArgs)
        SetActiveAlignment(FarPoint.Win.Spread.CellHorizontalAlignment.Left)
    End Sub
    Private Sub OnContextAlignCenter(sender As Object, e As EventArgs)
        SetActiveAlignment(FarPoint.Win.Spread.CellHorizontalAlignment.Center)
    End Sub
    Private Sub OnContextAlignRight(sender As Object, e As EventArgs)
        SetActiveAlignment(FarPoint.Win.Spread.CellHorizontalAlignment.Right)
    End Sub
#End Region

#Region "한글 미리보기 HTML (시안 반영 HTML 미리보기 폼)"
    ' 현재 스프레드 시트(주간계획 셀값+헤더 구조 그대로)를 HTML 로 만들어 반환. 실패 시 "".
    Private Function BuildWeeklyPreview() As String
        Try
            ' An empty string tells callers that the preview failed, whether the spread is missing
            ' or the builder threw.
            If PlanSpread Is Nothing OrElse PlanSpread.Sheets.Count = 0 Then Return ""
            ' The preview file path sits under the app base path's Temp folder and is handed to
            ' SpreadHtmlBuilder.Build together with the active sheet, a title and a subtitle line.
            Dim htmlPath As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "주간학습미리보기.html")
            Return SpreadHtmlBuilder.Build(PlanSpread.ActiveSheet, thak & "학년 " & tban & "반 주간학습 (" & currentWeek & "주)",
                                           AppSettings.gSchool & "   ·   " & tyear & "학년도   ·   " & hakki, htmlPath, "", "", True)
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Friend wrapper that gives code in the same assembly access to the private preview builder.
    ''' </summary>
    Friend Function BuildPreviewForVerify() As String
        Return BuildWeeklyPreview()
    End Function

#End Region

#Region "공식문서 작성 (WeeklyVertDoc 단일소스 → HWPX)"

    ' [WVERT] 공식문서 공용 조립기 + 재로드 무관 확정값(입력폼·주간정보)을
    '  주입을 만들어 반환. 제목 석션·결재 석션·하단정보 폴드의 단일 구현.
    Private Function 출력설정W() As WeeklyVertDoc.설정
        ' Each source is read in its own Try block, so a failure in current data, approval
        ' settings or the sheet footer leaves only that part at its default and the rest is still
        ' returned.
        Dim c As New WeeklyVertDoc.설정
        c.학반 = tyear & "학년도 " & thak & "학년 " & tban & "반"
        ' 입력폼 확정값(재로드 손실 없음)
        Try
            If currentData IsNot Nothing Then
                ' The period text combines currentData's start and end values with its week
                ' number; with no currentData, 기간 and 알림 stay unset.
                c.기간 = currentData.StartMd & " ~ " & currentData.EndMd & " · 제" & currentData.WeekNumber & "주"
                c.알림 = If(currentData.Bigo, "")
            End If
        Catch : End Try
        ' 결재란 설정은 출력창에서 바뀌므로 매번 재조회
        Try
            ' Item1 of the returned tuple fills 결재란쓰나 and Item2 fills 결재이름.
            Dim a = ApprovalConfigForm.LoadSetting(thak, tban, tyear)
            c.결재란쓰나 = a.Item1 : c.결재이름 = a.Item2
        Catch : End Try
        ' 하단 정보(가정통신들/시수행들)는 출력창에서 바뀌므로 매번 스프레드에서 재수집
        Try
            Dim sv As SheetView = PlanSpread.ActiveSheet
            ' fr is the first footer row, and every footer offset below (slot pairs, FOOT_GAJEONG,
            ' FOOT_SISU) is relative to it.
            Dim fr As Integer = FooterStartRow() : Dim ci2 As Integer
            ' 하단 알림 간단텍스트 (라벨캡션 + 2행 내용, 빈 칸은 거름)
            Dim 알림들 As New List(Of Tuple(Of String, String))
            For fi As Integer = 0 To SlotCount - 1
                ' Each footer slot spans two rows, starting at fr + fi * 2; with fr = 40, slot 2
                ' uses rows 44 and 45.
                Dim rr As Integer = fr + fi * 2
                ' The loop stops at the first slot whose second row falls outside the sheet,
                ' because later slots lie further down.
                If rr + 1 >= sv.RowCount Then Exit For
                ' Hidden slots, and slots whose first row is collapsed to a height of 1 or less,
                ' are skipped so their text never reaches the document.
                If sv.Rows(rr).Height <= 1 OrElse sv.Rows(rr).Visible = False Then Continue For
                Dim bt As String = "", mt As String = ""
                Dim vl As String
                ' Scans columns 1 to at most 12 and keeps the first non-empty text from each of
                ' the two rows independently.
                For cx As Integer = 1 To Math.Min(sv.ColumnCount - 1, 12)
                    If bt = "" Then bt = SafeCellText(sv, rr, cx)
                    If mt = "" Then mt = SafeCellText(sv, rr + 1, cx)
                Next
                ' Joins the two texts with two spaces, so "A" and "B" give "A  B", while an empty
                ' second text gives just "A"; slots with no text at all are dropped.
                vl = (bt & If(mt = "", "", "  " & mt)).Trim()
                If vl <> "" Then 알림들.Add(Tuple.Create(FooterLabelOf(footerSlots(fi)), vl))
            Next
            ' 아래칸 keeps its default when no slot has text, instead of receiving an empty list.
            If 알림들.Count > 0 Then c.아래칸 = 알림들
            ' 가정통신들 (불릿 리스트 수직 데이터 수로)
            If sv.Rows(fr + FOOT_GAJEONG).Visible AndAlso sv.Rows(fr + FOOT_GAJEONG).Height > 1 Then
                Dim 통신들 As New List(Of String)
                ' Reads GAJEONG_ROWS consecutive rows and takes the first non-empty cell in
                ' columns 1 to 12 of each.
                For k As Integer = 0 To GAJEONG_ROWS - 1
                    Dim vl As String = ""
                    For ci2 = 1 To Math.Min(sv.ColumnCount - 1, 12)
                        vl = SafeCellText(sv, fr + FOOT_GAJEONG + k, ci2) : If vl <> "" Then Exit For
                    Next
                    ' CRLF breaks become LF before the text is kept; whitespace-only rows are
                    ' dropped, but kept rows are not trimmed.
                    vl = vl.Replace(vbCrLf, vbLf)
                    If vl.Trim() <> "" Then 통신들.Add(vl)
                Next
                If 통신들.Count > 0 Then c.가정통신들 = 통신들
            End If
            ' 시수행들 (헤더 후보 시수/계획/실시/누계/기준 + 데이터 행들)
            If sv.Rows(fr + FOOT_SISU).Visible AndAlso sv.Rows(fr + FOOT_SISU).Height > 1 Then
                Dim 시수헤더 = {"시수", "계획", "실시", "누계", "기준"}
                Dim 행들 As New List(Of String())
                ' Exactly five rows are read, one for each entry of 시수헤더, so row k2 is labelled
                ' 시수헤더(k2).
                For k2 As Integer = 0 To 4
                    Dim vl2 As String = ""
                    For ci2 = 1 To Math.Min(sv.ColumnCount - 1, 12)
                        vl2 = SafeCellText(sv, fr + FOOT_SISU + k2, ci2) : If vl2 <> "" Then Exit For
                    Next
                    ' The text is split on spaces and tabs with empty entries removed; "3  4"
                    ' followed by a tab and "5" gives the output row {header, "3", "4", "5"}.
                    Dim parts = vl2.Split({" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                    Dim row As New List(Of String)() From {시수헤더(k2)}
                    row.AddRange(parts)
                    행들.Add(row.ToArray())
                Next
                ' 시수행들 is set only if at least one row has data beyond its header label; five
                ' label-only rows leave it at its default.
                If Enumerable.Any(행들, Function(rw) rw.Length > 1) Then c.시수행들 = 행들
            End If
        Catch : End Try
        Return c
    End Function

    ''' <summary>
    ''' Builds the HWP exporter from the current week state and the live spread, then attaches the
    ''' header, day-date and hour rows computed by the helpers below; OutputFormat is 1 when _확장형출력
    ''' is set and 0 otherwise.
    ''' </summary>
    Private Function NewVertExporter() As WeeklyVertHwpExporter
        Dim vx As New WeeklyVertHwpExporter(AppSettings.GetBasePath(), thak, tban, hakki, tyear,
                                             currentWeek, PlanSpread, periodsPerDay, footerSlots, currentData)
        vx.OutputFormat = If(_확장형출력, 1, 0)
        vx.SisuRows = BuildSisuExportRows()
        vx.HeaderPeriod = GetHeaderPeriod()
        vx.HeaderSchoolClass = GetHeaderSchoolClass()
        vx.HeaderDajim = GetHeaderDajim()
        vx.DayDates = BuildDayDates()
        Return vx
    End Function
#End Region

#Region "보고용자료 암호화 DB 저장 경로 검증"
    ' [출력테스트] 보고용자료 셀값 저장/로드 왕복 검증.
    ' 주차 wk 로 이동 → 보고용자료 첫 요일 셀에 val 설정 → 저장(SaveCellRowToDb) → 다음 주 이동 후 복귀 → 전·후 값 문자열 반환.
    Public Function MaterialRoundTripTest(wk As Integer, val As String) As String
        Dim sb As New System.Text.StringBuilder()
        Try
            ' The week is chosen by assigning currentWeek before LoadWeekData runs.
            currentWeek = wk : LoadWeekData()
            Dim sv = PlanSpread.ActiveSheet
            ' The test value goes into the first day column of MaterialRow, the same cell that is
            ' read back after each step.
            sv.Cells(MaterialRow(), DayCol(0)).Value = val
            SaveCellRowToDb(0, 1)
            sb.Append("입력후=" & SafeCellText(sv, MaterialRow(), DayCol(0)))
            ' Each step appends the cell text as it is after that step, so a lost value shows up
            ' as a difference between the 입력후 part and the 복귀 part.
            NavigateWeek(1) : sb.Append(" | 다음주(" & currentWeek & ")=" & SafeCellText(PlanSpread.ActiveSheet, MaterialRow(), DayCol(0)))
            NavigateWeek(-1) : sb.Append(" | 복귀(" & currentWeek & ")=" & SafeCellText(PlanSpread.ActiveSheet, MaterialRow(), DayCol(0)))
        Catch ex As Exception
            ' The error text is appended after whatever was already recorded, so partial results
            ' stay visible.
            sb.Append(" 오류:" & ex.Message)
        End Try
        Return sb.ToString()
    End Function
    ' [출력테스트] 주차별 로드값, 재로드값, 왕복(다음 주 이동 후 복귀)값 차이 검출(주1~maxWeek-1).
    Public Function MaterialScanAllWeeks() As String
        Dim sb As New System.Text.StringBuilder()
        Try
            ' Each week is loaded and snapshotted, reloaded and snapshotted again, then moved
            ' forward and back and snapshotted a third time.
            For w = 1 To maxWeek - 1
                currentWeek = w : LoadWeekData()
                Dim d = SnapshotMaterials()
                LoadWeekData() : Dim r = SnapshotMaterials()
                NavigateWeek(1) : NavigateWeek(-1)
                Dim a = SnapshotMaterials()
                For i = 0 To 4
                    ' A reload change is reported first, and a round-trip change is checked only
                    ' when the reload matched, so each day gives at most one line per week.
                    If d(i) <> r(i) Then
                        sb.AppendLine("주" & w & " 요일" & i & " 재로드변화: [" & d(i) & "] → [" & r(i) & "]")
                    ElseIf d(i) <> a(i) Then
                        sb.AppendLine("주" & w & " 요일" & i & " 왕복변화: [" & d(i) & "] → [" & a(i) & "]")
                    End If
                Next
            Next
            ' An empty report means no differences were found.
            If sb.Length = 0 Then sb.Append("전 주차 왕복 변화 없음(1~" & maxWeek & ")")
        Catch ex As Exception
            sb.Append(" 오류:" & ex.Message)
        End Try
        Return sb.ToString()
    End Function
    Private Function SnapshotMaterials() As String()
        Dim s(4) As String : Dim sv = PlanSpread.ActiveSheet
        ' Each of the five entries joins the MaterialRow and MaterialRefRow text with "/", so a
        ' change in either row is caught by a single string comparison.
        For i = 0 To 4 : s(i) = SafeCellText(sv, MaterialRow(), DayCol(i)) & "/" & SafeCellText(sv, MaterialRefRow(), DayCol(i)) : Next
        Return s
    End Function
#End Region

#Region "출력형식 / 출력폼 조합"

    ' 테스트 전용: 폼설정 메뉴(Toggle폼설정Menu)를 연다.
    Friend Sub OpenMenuForTest()
        Toggle폼설정Menu()
    End Sub

    ' 테스트 전용: 공식문서(HWPX 단일소스) 생성 → 파일경로 반환.
    Public Function 공식문서만들기ForTest(Optional weekOverride As Integer = 0) As String
        ' weekOverride is capped at maxWeek, so 60 with a maxWeek of 52 loads week 52; values
        ' below 1 keep the current week and skip the reload.
        If weekOverride >= 1 Then currentWeek = Math.Min(weekOverride, maxWeek) : LoadWeekData()
        ' The first argument is 2 for expanded output and 1 otherwise; 출력설정W supplies the heading,
        ' approval and footer settings.
        Dim doc = WeeklyVertDoc.BuildDoc(If(_확장형출력, 2, 1), currentData, 출력설정W(), Nothing)
        ' A Nothing document yields an empty path, and no file is written.
        If doc Is Nothing Then Return ""
        Dim outPath As String = IO.Path.Combine(AppContext.BaseDirectory, "weeklyvert_test.hwpx")
        ' Writes next to the executable and returns whatever HwpxWriter.Write returns.
        Return HwpxWriter.Write(doc, outPath)
    End Function

    ' 테스트 전용: WeeklyVertHwpExporter 로 HWP 생성. expanded=True 면 확장형.
    Public Sub ExportHwpForTest(Optional weekOverride As Integer = 0, Optional expanded As Boolean = False)
        If weekOverride >= 1 Then currentWeek = Math.Min(weekOverride, maxWeek) : LoadWeekData()
        Dim vx As WeeklyVertHwpExporter = NewVertExporter()
        ' Replaces the OutputFormat that NewVertExporter set from _확장형출력 with the value chosen by
        ' the expanded argument.
        vx.OutputFormat = If(expanded, 1, 0)
        vx.Export(False, True, False)
    End Sub

    Private Function GetHeaderPeriod() As String
        ' currentWeek is 1-based while weekRanges is indexed from 0; a week outside the list gives
        ' an empty period.
        If weekRanges IsNot Nothing AndAlso currentWeek > 0 AndAlso currentWeek <= weekRanges.Count Then
            Dim r = weekRanges(currentWeek - 1) : Return r.StartMd & " ~ " & r.EndMd
        End If
        Return ""
    End Function

    Private Function GetHeaderSchoolClass() As String
        ' [Bigo] 표 제목: "학교명 N학년 M반" (DB 주안머리글 학교명 + 화면 thak/tban).
        '        머리글 미존재 시 앱 학교 설정(gSchool) 폴백.
        Dim sch As String = ""
        Try
            Dim q As System.Data.DataRow = EasyEduDb.Get주안머리글(thak, tban, tyear)
            If q IsNot Nothing Then sch = If(q("학교명"), "").ToString()
        Catch : End Try
        If sch = "" Then sch = If(AppSettings.gSchool, "")
        ' Trim removes the leading space left when no school name is found, so thak 3 and tban 2
        ' give "3학년 2반".
        Return String.Format("{0} {1}학년 {2}반", sch, thak, tban).Trim()
    End Function

    Private Function GetHeaderDajim() As String
        Try
            ' Text typed in PledgeTextBox takes priority; the stored weekly info is queried only
            ' when the box is blank.
            Dim t = If(PledgeTextBox.Text, "").Trim() : If t <> "" Then Return t
        Catch : End Try
        Try
            Dim d = EasyEduDb.Get주간정보(thak, tban, hakki, tyear, currentWeek)
            If d IsNot Nothing Then Return If(d("나의다짐"), "").ToString()
        Catch : End Try
        Return ""
    End Function

    Private Function BuildDayDates() As String()
        ' Each entry defaults to the bare day name and becomes month.day(name) only when
        ' ComputeCellDate returns a parseable date; March 4 gives "3.4(" plus the day name plus
        ' ")".
        Dim out(4) As String
        For i = 0 To 4
            out(i) = dayNames(i)
            Try
                Dim ds = ComputeCellDate(i)
                Dim dt As Date
                If ds <> "" AndAlso Date.TryParse(ds, dt) Then
                    out(i) = dt.Month & "." & dt.Day & "(" & dayNames(i) & ")"
                End If
            Catch : End Try
        Next
        Return out
    End Function

    ' 시수 출력 행: 과목명, 전주누계, 학기배당, 이번 주 실시, 현재누계, 기준시수 + 마지막 합계 행.
    '  이번 주 실시 = 현재 화면 주간 차시 카운트, 현재누계 = WeeklyMode.FixedAccumUpTo 결과.
    Private Function BuildSisuExportRows() As List(Of String())
        ' thak picks the subject order: up to 2 gives 7 codes, up to 4 gives 11, and higher values
        ' give 12 including "실". Only these codes appear in the output, whatever other codes the
        ' data holds.
        Dim orderedCodes As String()
        Select Case thak
            Case Is <= 2 : orderedCodes = {"국", "수", "바", "슬", "즐", "창", "학"}
            Case Is <= 4 : orderedCodes = {"국", "도", "사", "수", "과", "체", "음", "미", "영", "창", "학"}
            Case Else : orderedCodes = {"국", "도", "사", "수", "과", "실", "체", "음", "미", "영", "창", "학"}
        End Select
        Dim cntMap As New Dictionary(Of String, Integer)
        If currentData IsNot Nothing AndAlso currentData.Lessons IsNot Nothing Then
            ' Counts non-empty lessons per subject code in the loaded week; this count is the
            ' current-week column.
            For Each les In currentData.Lessons
                If les Is Nothing OrElse les.IsEmpty Then Continue For
                Dim code = les.SubjectCode : If code = "" Then Continue For
                If cntMap.ContainsKey(code) Then cntMap(code) += 1 Else cntMap(code) = 1
            Next
        End If
        Dim baseMap As New Dictionary(Of String, Integer)     ' 학기 배당 시수
        Dim accumMap As New Dictionary(Of String, Integer)    ' 기준시수
        Try
            Dim tbl As System.Data.DataTable = EasyEduDb.Get시수조정(thak, tyear)
            If tbl IsNot Nothing Then
                For Each row As System.Data.DataRow In tbl.Rows
                    ' Rows whose subject name maps to no code are skipped, and several rows
                    ' mapping to the same code are summed.
                    Dim code = SubNameToCode(row("교과명").ToString()) : If code = "" Then Continue For
                    Dim 기준 As Integer = If(IsDBNull(row("기준시수")), 0, Convert.ToInt32(row("기준시수")))
                    Dim 배당 As Integer = 0
                    Try
                        ' A hakki containing "1" selects 일학기시수 and anything else selects 이학기시수; a
                        ' conversion failure leaves 배당 at 0 for that row only.
                        If hakki.Contains("1") Then 배당 = Convert.ToInt32(If(row("일학기시수"), 0)) Else 배당 = Convert.ToInt32(If(row("이학기시수"), 0))
                    Catch : End Try
                    If Not accumMap.ContainsKey(code) Then accumMap(code) = 0
                    accumMap(code) += 기준
                    If Not baseMap.ContainsKey(code) Then baseMap(code) = 0
                    baseMap(code) += 배당
                Next
            End If
        Catch : End Try
        ' Running totals come from WeeklyMode.FixedAccumUpTo, cut off at currentData.EndMd, or at
        ' an empty date when no week is loaded.
        Dim fixedTotals As Dictionary(Of String, Integer) = WeeklyMode.FixedAccumUpTo(thak, hakki, tyear, If(currentData IsNot Nothing, currentData.EndMd, ""), tban)
        Dim result As New List(Of String())
        Dim totalPrev As Integer = 0, totalBasic As Integer = 0, totalCount As Integer = 0, totalCur As Integer = 0, totalAccum As Integer = 0
        For Each code In orderedCodes
            Dim basic As Integer = If(baseMap.ContainsKey(code), baseMap(code), 0)
            Dim cnt As Integer = If(cntMap.ContainsKey(code), cntMap(code), 0)
            Dim curAccum As Integer = If(fixedTotals.ContainsKey(code), fixedTotals(code), 0)
            Dim accum As Integer = If(accumMap.ContainsKey(code), accumMap(code), 0)
            ' Clamped at zero: curAccum 30 with cnt 4 gives 26, but curAccum 2 with cnt 4 gives 0
            ' instead of -2.
            Dim prev As Integer = Math.Max(0, curAccum - cnt)   ' 전주누계 = 현재누계 - 현재주차(체크/실시)
            ' Columns are name, previous total, semester allotment, this week, current total and
            ' standard hours; the final "합" row sums each column over the listed codes.
            result.Add({SubCodeName(code), prev.ToString(), basic.ToString(), cnt.ToString(), curAccum.ToString(), accum.ToString()})
            totalPrev += prev : totalBasic += basic : totalCount += cnt : totalCur += curAccum : totalAccum += accum
        Next
        result.Add({"합", totalPrev.ToString(), totalBasic.ToString(), totalCount.ToString(), totalCur.ToString(), totalAccum.ToString()})
        Return result
    End Function

#End Region

#Region "행사 자동 채움 및 주차 UI"
    Private Sub ApplyHangsaToWeek(Optional silent As Boolean = False)
        Try
            ' Events for the week's dates come from WeeklyHangsaHelper through ComputeCellDate;
            ' silent suppresses every footer message, including errors.
            Dim hangsaList = WeeklyHangsaHelper.GetHangsaForWeek(thak, tyear, AddressOf ComputeCellDate)
            If hangsaList.Count = 0 Then
                If Not silent Then footerLabel.Text = "  행사 데이터 없음"
                Return
            End If
            Dim sv = PlanSpread.ActiveSheet : Dim filled As Integer = 0
            For Each hItem In hangsaList
                Dim ci = DayCol(hItem.Item1)
                ' Events go into row 1 of their day column, and text that already contains the
                ' event name is skipped, so repeated runs add no duplicates.
                Dim existing As String = SafeCellText(sv, 1, ci)
                If existing.Contains(hItem.Item2) Then Continue For
                ' New names are appended after ", ", so "A" plus "B" gives "A, B"; filled counts
                ' only the cells actually changed.
                sv.Cells(1, ci).Value = If(existing = "", hItem.Item2, existing & ", " & hItem.Item2)
                sv.Cells(1, ci).ForeColor = clrEventText : filled += 1
            Next
            If Not silent Then footerLabel.Text = String.Format("  ✓ 행사 {0}건 자동 채움", filled)
        Catch ex As Exception
            If Not silent Then footerLabel.Text = "  ⚠ 행사 채움 오류: " & ex.Message
        End Try
    End Sub
#End Region

#Region "Footer 및 Context 연동"

    Private Sub Apply비교과ToWeek(s As SheetView)
        ' 비교과 일정을 해당 요일·교시 셀에 녹색 글씨/배경으로 표시. 규칙:
        '   - 행사 스케줄이 있는 요일은 비교과로 덮지 않는다 (행사가 우선).
        '   - 교시 첫 행은 비어 있는 경우에 한해 e.Item5 텍스트로 채운다.
        '   - 그 아래 행은 e.Item4 + " (비교과)" 로 채우고 맑은 고딕 9.5 굵게 표시.
        Try
            Dim evColor As System.Drawing.Color = System.Drawing.Color.FromArgb(0, 110, 40)           ' 진한 녹색 글씨
            Dim evBgColor As System.Drawing.Color = System.Drawing.Color.FromArgb(222, 245, 225)       ' 옅은 녹색 배경
            For Each e In WeeklyHangsaHelper.GetBigyoForWeek(thak, tban, tyear, AddressOf ComputeCellDate)
                If _행사일요일.Contains(e.Item1) Then Continue For                                  ' 행사가 우선 — 겹치는 요일은 덮지 않음
                Dim colIdx As Integer = DayCol(e.Item1)
                ' The end period is capped at periodsPerDay, and a start period above the cap
                ' makes the inner loop run zero times.
                Dim fp As Integer = e.Item2, tp As Integer = Math.Min(e.Item3, periodsPerDay)
                For pidx As Integer = fp To tp
                    ' Each period takes three rows starting at row 2, so period 1 uses rows 2 and
                    ' 3 and period 3 uses rows 8 and 9.
                    Dim subRow As Integer = 2 + (pidx - 1) * 3, noteRow As Integer = subRow + 1      ' 교시 첫 행/다음 행
                    ' Periods whose note row lies beyond the sheet are skipped, but the loop keeps
                    ' going.
                    If noteRow >= s.RowCount Then Continue For
                    ' Existing text in the period's first row is kept and only its colors change,
                    ' while the note row is always overwritten.
                    If SafeCellText(s, subRow, colIdx) = "" AndAlso e.Item5 <> "" Then s.Cells(subRow, colIdx).Value = e.Item5
                    s.Cells(noteRow, colIdx).Value = e.Item4 & " (비교과)"
                    s.Cells(subRow, colIdx).ForeColor = evColor                                      ' 글씨색 진한 녹색
                    s.Cells(subRow, colIdx).BackColor = evBgColor                                    ' 배경색 옅은 녹색
                    s.Cells(noteRow, colIdx).ForeColor = evColor                                     ' 다음 행도 동일 표기
                    s.Cells(noteRow, colIdx).BackColor = evBgColor
                    s.Cells(noteRow, colIdx).Font = New System.Drawing.Font("맑은 고딕", 9.5F, System.Drawing.FontStyle.Bold)
                Next
            Next
        Catch ex As Exception
            Debug.WriteLine("Apply비교과ToWeek(170) 오류: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds both header labels from weekRanges, currentWeek, the stored header row and the app
    ''' settings; wPeriod is not used by either label.
    ''' </summary>
    Private Sub UpdateWeekDisplay()
        Dim wPeriod As String = ""
        If weekRanges IsNot Nothing AndAlso currentWeek > 0 AndAlso currentWeek <= weekRanges.Count Then
            Dim wr = weekRanges(currentWeek - 1)
            wPeriod = wr.StartMd & " ~ " & wr.EndMd
        End If

        ' [3] DB에서 학교명, 담임이름 읽기
        Dim schoolName As String = ""
        Dim teacherName As String = ""
        Try
            ' School and teacher names come from the same header row, and each falls back to its
            ' app setting independently when empty.
            Dim row = EasyEduDb.Get주안머리글(thak, tban, tyear)
            If row IsNot Nothing Then
                schoolName = If(row("학교명"), "").ToString()
                teacherName = If(row("담임이름"), "").ToString()
            End If
        Catch : End Try
        ' DB 미존재 시 앱 설정 폴백 (학교명/담임이름)
        If schoolName = "" Then schoolName = If(AppSettings.gSchool, "")
        If teacherName = "" Then teacherName = If(AppSettings.gTeacher, "")

        ' 우상단 라벨은 "오늘 ○월 ○일 (요일)"
        lblWeekInfo.Text = "오늘  " & DateTime.Now.ToString("M월 d일 (dddd)")
        LayoutWeekInfo()                                        ' 텍스트 폭 변화에 맞춰 우측 정렬 유지
        SyncWeekCombo()                                         ' 섹션1 통합 주차 콤보 동기화

        Dim schPart As String = If(schoolName <> "", schoolName & "  |  ", "")  ' 학교명 비면 구분자 생략(앞 두칸 공백 방지)
        Dim t7 = If(teacherName, "").Trim()
        ' 담임이름이 비면 앞의 구분자도 제거
        Dim teacherPart As String = If(t7 <> "", "  |  " & t7, "")
        ' With both names present the label reads school, then year, class and hakki, then
        ' teacher; a missing name drops its separator so no stray bar remains.
        lblDateInfo.Text = $"{schPart}{tyear}학년도 {thak}학년 {tban}반 · {hakki}{teacherPart}"
    End Sub

    ' [Bigo] 우상단 날짜 라벨을 우측 정렬로 유지: 헤더의 다른 컨트롤과 겹치지 않는 범위 안에서만 표시(겹치면 숨김).
    '        우측 앵커가 아닌 컨트롤의 오른쪽 끝을 검사해 겹치지 않을 때만 라벨을 보이게 한다.
    Private Sub LayoutWeekInfo()
        If lblWeekInfo Is Nothing OrElse headerPanel Is Nothing Then Return
        ' Places the label 24 pixels from the panel's right edge; a panel width of 1000 and a
        ' label width of 200 give Left = 776.
        lblWeekInfo.Left = headerPanel.ClientSize.Width - lblWeekInfo.Width - 24
        Dim maxRight As Integer = 0
        For Each c As Control In headerPanel.Controls
            If c Is lblWeekInfo Then Continue For
            If (c.Anchor And AnchorStyles.Right) <> 0 Then Continue For  ' 우측 앵커(종료/저장 등)는 제외
            maxRight = Math.Max(maxRight, c.Right)
        Next
        ' The label shows only with at least 12 pixels of gap after the rightmost
        ' non-right-anchored control; with Left 776, that control must end at 764 or earlier.
        lblWeekInfo.Visible = (lblWeekInfo.Left >= maxRight + 12)
    End Sub

    ''' <summary>
    ''' Re-runs the layout on every resize so the label follows the right edge and hides when the
    ''' panel becomes too narrow.
    ''' </summary>
    Private Sub headerPanel_Resize(sender As Object, e As EventArgs) Handles headerPanel.Resize
        LayoutWeekInfo()
    End Sub

    Private Sub UpdateFooter()
        ' Overwrites any message that ApplyHangsaToWeek left in footerLabel with the version,
        ' class and week.
        footerLabel.Text = String.Format("  VERSION " & AppSettings.MyVer & "  |  {0}학년 {1}반  |  {2}주차 주간학습", thak, tban, currentWeek)
    End Sub

    Private Sub btnHome_Click(sender As Object, e As EventArgs) Handles btnHome.Click
        Me.Close()
    End Sub
#End Region

End Class
End Namespace
