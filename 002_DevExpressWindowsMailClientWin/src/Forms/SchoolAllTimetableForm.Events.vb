' Holds the event handlers and helpers for a read-only, all-classes weekly timetable form:
' loading, week navigation, cell details and document export. Loading runs on a background task
' through StartLoad; OnLoaded then clears and refills the shared per-class dictionaries, class
' list and week labels before FinishLoad redraws. Week changes, cell clicks and both exports all
' read that shared state for the week chosen by CurrentWeekNum. The per-class export uses a
' three-step path: 학급별문서 builds an in-memory document, DocModelHtml renders an HTML preview, and
' 학급별모델로내보내기 writes .hwpx or .docx from a freshly rebuilt document.
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
''' <summary>
''' 전체 학급 주간 시간표 (읽기 전용) — 학교에 저장된 모든 학급의 시간표를 한곳에.
''' </summary>
Partial Public Class SchoolAllTimetableForm
    Inherits EduXtraForm

    ' 반별 파싱 결과: "학년-반" -> (주번호 -> 주차정보)
    ' 학급별 저장 시각
    ' 전담 교사별 저장 시각 ("전-교사명" 키)
    ' 학급별 전담 수업 파싱 결과 — 학급 모드에서 섞어 표시
    ' "학년-반" -> 교사명
    ' 학급키 -> 요일 -> 교시별 담당 교사
    ' 학년 -> 비교과 칸 엔트리
    ' 샘플 모드: 실제 불러오기 대신 LoadDemo 를 쓰게 하는 스위치

    '─────────────────────────────────────
    '  HWP 출력
    '─────────────────────────────────────
    Private Function 전체표모델로내보내기(docx As Boolean) As String
        ' Exports the grid's active sheet as shown and returns the written file path, or "" after
        ' showing a message when nothing could be written.
        Try
            Dim sv = SpreadGrid.ActiveSheet
            If sv Is Nothing Then Return ""
            Dim 문서 = SpreadHwpxBuilder.Build(sv, 전체표제목(), 전체표부제(), -1)
            Dim base = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
            ' A failure to create the folder is ignored here; the writer call below then fails or
            ' returns "", and both cases are reported to the user.
            Try : System.IO.Directory.CreateDirectory(base) : Catch : End Try
            ' The name is stamped only to the minute, so two exports of the same type within one
            ' minute resolve to the same path.
            Dim path = System.IO.Path.Combine(base,
                "전체시간표_" & DateTime.Now.ToString("yyyyMMdd_HHmm") &
                If(docx, ".docx", ".hwpx"))
            Dim result = If(docx, DocxWriter.Write(문서, path), HwpxWriter.Write(문서, path))
            ' An empty path from either writer counts as failure.
            If result = "" Then
                EduMsg.Show(Me, "파일을 만들지 못했습니다.", "전체표 HWP")
                Return ""
            End If
            Return result
        Catch ex As Exception
            EduMsg.Show(Me, "만들다 문제가 생겼습니다: " & ex.Message, "전체표 HWP")
            Return ""
        End Try
    End Function

    '─────────────────────────────────────────────
    ' 학급별 주간 시간표 — 한 학급당 1장 주간표
    '─────────────────────────────────────────────
    Private Sub btnHwpEach_Click(sender As Object, e As EventArgs) Handles btnHwpEach.Click
        Try
            Dim 문서 = 학급별문서()
            ' Nothing to export when classList is empty, because 학급별문서 adds no blocks without
            ' classes.
            If 문서 Is Nothing OrElse 문서.블록들.Count = 0 Then
                EduMsg.Show(Me, "학급 시간표가 없습니다. 먼저 시간표를 불러와 주세요.", "학급별 HWP")
                Return
            End If

            Dim base = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp")
            ' The preview is written as an HTML file in the Temp folder; an empty return means it
            ' could not be written and the dialog is not opened.
            Dim svg = DocModelHtml.Write(문서, "학급별 주간 시간표", System.IO.Path.Combine(base, "학급별시간표미리보기.html"))
            If svg = "" Then
                EduMsg.Show(Me, "미리보기를 만들지 못했습니다.", "학급별 HWP")
                Return
            End If

            Dim dlg As New OutputPreviewForm()
            dlg.Setup("학급별 주간 시간표", svg, "")
            dlg.DocKind = "schooleach"
            dlg.DocGrade = 0 : dlg.DocBan = 0
            ' Each export callback calls 학급별모델로내보내기 again, so the file reflects the week and data
            ' current when the button is pressed, not when the preview was opened.
            dlg.MakeHwp = Function(t) As String
                              Dim r = 학급별모델로내보내기(False)
                              If r <> "" Then
                                  Try
                                      ' Only the .hwpx path is opened after writing; a failure to
                                      ' launch it is ignored, and the path is still returned.
                                      Process.Start(r)
                                  Catch
                                  End Try
                              End If
                              Return r
                          End Function
            dlg.MakeDocx = Function(t) 학급별모델로내보내기(True)
            dlg.Show(Me)
        Catch ex As Exception
            EduMsg.Show(Me, "출력 중 문제가 생겼습니다: " & ex.Message, "학급별 HWP")
        End Try
    End Sub

    ''' <summary>
    ''' Formats RGB as uppercase hex and drops alpha, e.g. R=47, G=111, B=180 gives "#2F6FB4".
    ''' </summary>
    Private Function 색문자열(c As Color) As String
        Return "#" & c.R.ToString("X2") & c.G.ToString("X2") & c.B.ToString("X2")
    End Function

    ''' <summary>
    ''' Builds one page per class in classList order: a title paragraph, a subtitle, then a
    ''' period-by-day table for the current week.
    ''' </summary>
    Private Function 학급별문서() As Hwpx문서
        Dim 주번호 = CurrentWeekNum()
        Dim 요일수 = DayCountFor(주번호)
        ' A week without a usable day count falls back to five day columns.
        If 요일수 < 1 Then 요일수 = 5

        Dim 문서 As New Hwpx문서 With {.용지가로 = False}
        Dim 첫 As Boolean = True
        Dim 열폭총 As Integer = 42520
        Dim 교시폭 As Integer = 4000
        ' Integer division; any remainder goes to the last day column below. With 7 days,
        ' (42520-4000)\7 = 5502, and the last column gets 38520 - 5502*6 = 5508.
        Dim 요일폭 As Integer = (열폭총 - 교시폭) \ 요일수

        For Each 학급 As Integer() In classList
            Dim key = 학급(0) & "-" & 학급(1)
            문서.블록들.Add(New Hwpx문단 With {
                .Text = 학급(0) & "학년 " & AppSettings.반라벨(학급(1)) & " 주간시간표",
                .SizePt = 15.0F, .Bold = True, .Align = "CENTER",
                .Color = "#2F6FB4", .PageBreak = Not 첫})
            문서.블록들.Add(New Hwpx문단 With {
                .Text = 전체표부제(), .SizePt = 9.0F, .Align = "RIGHT", .Color = "#5C6B7C"})
            첫 = False

            ' One map per day from period number to the entry array, whose elements are period,
            ' subject and category.
            Dim bySlot(요일수 - 1) As Dictionary(Of Integer, Object())
            Dim 최대교시 As Integer = 0
            For d As Integer = 0 To 요일수 - 1
                bySlot(d) = New Dictionary(Of Integer, Object())
                For Each ent In RowEntries(key, 주번호, d)
                    Dim p As Integer = CInt(ent(0))
                    ' When two entries share a day and period, the first one returned by
                    ' RowEntries is kept.
                    If Not bySlot(d).ContainsKey(p) Then bySlot(d)(p) = ent
                    If p > 최대교시 Then 최대교시 = p
                Next
            Next
            ' A class with no entries still gets one empty period row, so its table is never
            ' header-only.
            If 최대교시 < 1 Then 최대교시 = 1

            ' Sized 요일수+1: index 0 is the period column and indices 1..요일수 are the day columns, so
            ' the widths sum exactly to 열폭총.
            Dim 열폭(요일수) As Integer
            열폭(0) = 교시폭
            For i As Integer = 1 To 요일수 - 1 : 열폭(i) = 요일폭 : Next
            열폭(요일수) = 열폭총 - 교시폭 - 요일폭 * (요일수 - 1)

            Dim 표 As New Hwpx표() With {.열폭 = 열폭}
            Dim 머리 As New Hwpx표줄() With {.머리행 = True, .높이 = 1200}
            머리.칸들.Add(New Hwpx표칸("교시", 10.0F, True, "#000000"))
            ' dayNames must hold at least 요일수 names, or this indexing throws.
            For i As Integer = 0 To 요일수 - 1
                머리.칸들.Add(New Hwpx표칸(dayNames(i), 10.0F, True, "#000000"))
            Next
            표.줄들.Add(머리)

            For p As Integer = 1 To 최대교시
                Dim 줄 As New Hwpx표줄() With {.높이 = 2600}
                줄.칸들.Add(New Hwpx표칸(p & "교시", 10.0F, True, "#1D5FB4"))
                For d As Integer = 0 To 요일수 - 1
                    Dim ent As Object() = Nothing
                    ' Normal lessons are black and not bold; every other category is bold and
                    ' takes its colour from CatColor.
                    If bySlot(d).TryGetValue(p, ent) Then
                        Dim cat = CStr(ent(2))
                        Dim fg = If(cat = "normal", "#000000", 색문자열(CatColor(cat)))
                        Dim sc As New Hwpx표칸(DisplaySubj(CStr(ent(1)), cat), 10.0F, cat <> "normal", fg)
                        ' If SoftBg fails for a category, the cell keeps its default background.
                        Try : sc.배경 = 색문자열(SoftBg(cat)) : Catch : End Try
                        줄.칸들.Add(sc)
                    Else
                        줄.칸들.Add(New Hwpx표칸("", 10.0F, False, "#000000"))
                    End If
                Next
                표.줄들.Add(줄)
            Next
            문서.블록들.Add(표)
        Next
        Return 문서
    End Function

    ''' <summary>
    ''' Builds a new document from the current state, writes it beside the whole-table exports, and
    ''' returns the path or "".
    ''' </summary>
    Private Function 학급별모델로내보내기(docx As Boolean) As String
        Try
            Dim 문서 = 학급별문서()
            ' With no classes there is nothing to write, so "" is returned without a message.
            If 문서 Is Nothing OrElse 문서.블록들.Count = 0 Then Return ""
            Dim base = System.IO.Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
            Try : System.IO.Directory.CreateDirectory(base) : Catch : End Try
            Dim path = System.IO.Path.Combine(base,
                "학급별시간표_" & DateTime.Now.ToString("yyyyMMdd_HHmm") &
                If(docx, ".docx", ".hwpx"))
            Return If(docx, DocxWriter.Write(문서, path), HwpxWriter.Write(문서, path))
        Catch ex As Exception
            EduMsg.Show(Me, "만들다 문제가 생겼습니다: " & ex.Message, "학급별 HWP")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' 샘플 데이터로 전체 학급 시간표를 보여준다.
    ''' </summary>
    Private Sub btnSample_Click(sender As Object, e As EventArgs) Handles btnSample.Click
        ' demoMode stays set, so later semester changes redraw the sample instead of loading.
        demoMode = True
        lblSchool.Text = "이지에듀초등학교 (샘플)"
        LoadDemo()
    End Sub


    ''' <summary>학기 변경 — 전체 다시 불러오기 (샘플이면 LoadDemo)</summary>
    Private Sub cboSem_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboSem.SelectedIndexChanged
        ' suppressEvents lets code change the combo without triggering a reload.
        If suppressEvents Then Return
        If demoMode Then
            ' 샘플 화면에서는 실제 불러오기 대신 샘플을 다시 그린다
            LoadDemo()
            Return
        End If
        StartLoad()
    End Sub

    ''' <summary>주차 변경 — 표 다시 그리기</summary>
    Private Sub cboWeek_SelectedIndexChanged(sender As Object, e As EventArgs) Handles WeekComboBox.SelectedIndexChanged
        If suppressEvents Then Return
        RenderWeek()
    End Sub

    ''' <summary>이전 주</summary>
    Private Sub btnPrevWeek_Click(sender As Object, e As EventArgs) Handles btnPrevWeek.Click
        ' The bounds checks prevent an invalid index; a real change fires
        ' cboWeek_SelectedIndexChanged, which redraws.
        If WeekComboBox.SelectedIndex > 0 Then WeekComboBox.SelectedIndex -= 1
    End Sub

    ''' <summary>다음 주</summary>
    Private Sub btnNextWeek_Click(sender As Object, e As EventArgs) Handles btnNextWeek.Click
        If WeekComboBox.SelectedIndex < WeekComboBox.Items.Count - 1 Then WeekComboBox.SelectedIndex += 1
    End Sub

    ''' <summary>오늘이 속한 주로 이동</summary>
    Private Sub btnToday_Click(sender As Object, e As EventArgs) Handles btnToday.Click
        Dim idx = TodayWeekIndex()
        ' -1 or an index past the combo items leaves the selection unchanged.
        If idx >= 0 AndAlso idx < WeekComboBox.Items.Count Then WeekComboBox.SelectedIndex = idx
    End Sub

    ''' <summary>오늘 날짜가 속하는 주 번호의 콤보 인덱스</summary>
    Private Function TodayWeekIndex() As Integer
        Try
            Dim today = Date.Today
            Dim yr = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), today.Year)
            ' The returned index is a position in weekLabels' key order, which is used as the
            ' combo index.
            Dim keys As New List(Of Integer)(weekLabels.Keys)
            Dim bestIdx = -1, bestDiff = Integer.MaxValue
            For i As Integer = 0 To keys.Count - 1
                Dim lb = ""
                weekLabels.TryGetValue(keys(i), lb)
                Dim ws = ParsePeriodStart(lb, yr)
                If ws = Date.MinValue Then Continue For
                ' A week whose 7-day span starting at ws contains today wins at once; otherwise
                ' the week whose start is nearest in absolute days is kept.
                If today >= ws AndAlso today <= ws.AddDays(6) Then Return i
                Dim d = Math.Abs((ws - today).Days)
                If d < bestDiff Then bestDiff = d : bestIdx = i
            Next
            ' -1 when no label parses to a start date.
            Return bestIdx
        Catch
            Return -1
        End Try
    End Function

    ''' <summary>주차 라벨(예 3.2~3.8)을 그주 시작일로 변환</summary>
    Private Function ParsePeriodStart(period As String, yr As Integer) As Date
        Try
            If String.IsNullOrWhiteSpace(period) Then Return Date.MinValue
            ' Only the part before the first "~" or "-" is used. For "3.2~3.8", head is "3.2",
            ' giving month 3, day 2.
            Dim head = period.Split("~"c, "-"c)(0).Trim()
            Dim mo = 0, dd = 0
            Dim dot = head.IndexOf("."c)
            If dot < 0 Then Return Date.MinValue
            Integer.TryParse(head.Substring(0, dot).Trim(), mo)
            Integer.TryParse(head.Substring(dot + 1).Trim(), dd)
            If mo < 1 OrElse mo > 12 OrElse dd < 1 OrElse dd > 31 Then Return Date.MinValue
            ' January and February labels belong to the following calendar year. For example,
            ' "1.5~1.11" with yr 2024 becomes 5 January 2025.
            Dim y = yr : If mo <= 2 Then y += 1   ' 1~2월은 다음 해
            ' Day numbers that pass the 1..31 check but are invalid for the month, such as 2.30,
            ' make this constructor throw, and the Catch returns MinValue.
            Return New Date(y, mo, dd)
        Catch
            ' Date.MinValue is the "no date" result checked by every caller.
            Return Date.MinValue
        End Try
    End Function

    ''' <summary>클릭한 셀의 상세를 창으로 보여준다</summary>
    Private Sub fp1_CellClick(sender As Object, e As FarPoint.Win.Spread.CellClickEventArgs) Handles SpreadGrid.CellClick
        Try
            Dim r As Integer = e.Row
            Dim c As Integer = e.Column
            ' Header clicks arrive with negative indexes and are ignored.
            If r < 0 OrElse c < 0 Then Return
            Dim sv = SpreadGrid.ActiveSheet
            Dim tagv = sv.Cells(r, c).Tag
            ' Only cells given a tag while drawing have details; untagged cells do nothing.
            If tagv Is Nothing Then Return
            ' "학급키|요일|교시" 형식
            Dim parts = tagv.ToString().Split("|"c)
            If parts.Length < 3 Then Return
            Dim key = parts(0)
            Dim d As Integer = CInt(parts(1))
            ' The third tag field is passed as the period; a non-numeric field throws and is
            ' swallowed by the Catch below.
            Dim wk As Integer = CInt(parts(2))
            ShowCellDetail(key, d, wk)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' 클릭한 셀의 상세를 여러 줄로 묶어 하나의 창으로 보여준다.
    ''' 제목: 학급명 · 요일 · 주차기간.
    ''' 줄: "{교시}   {교과}   〔{분류}〕"
    ''' </summary>
    ''' <param name="d">클릭한 열(요일) 인덱스</param>
    ''' <param name="p">클릭한 교시 — 0 이하이면 전부</param>
    Private Sub ShowCellDetail(key As String, d As Integer, p As Integer)
        ' The week comes from the current selection, not from the cell tag.
        Dim wk = CurrentWeekNum()
        Dim list = RowEntries(key, wk, d)
        If list.Count = 0 Then Return

        ' 학급명
        Dim className As String
        ' Keys found in extraCat take their title from extraLabels; other keys of the form
        ' "grade-class" are spelled out, and any other key is shown as is.
        If extraCat.ContainsKey(key) Then
            className = "" : extraLabels.TryGetValue(key, className)
        Else
            Dim part = key.Split("-"c)
            className = If(part.Length = 2, part(0) & "학년 " & part(1) & "반", key)
        End If
        ' 요일
        Dim dayLabel As String = If(d >= 0 AndAlso d < dayNames.Length, dayNames(d) & "요일", "")
        ' 주차기간
        Dim periodLabel As String = "" : weekLabels.TryGetValue(wk, periodLabel)

        ' 상세 줄들
        Dim sb As New StringBuilder
        For Each t In list
            Dim wn As Integer = CInt(t(0))
            ' 교시 지정 시, 그 교시만 보여준다
            If p > 0 AndAlso wn <> p Then Continue For
            Dim subj As String = CStr(t(1)).Trim()
            Dim cat As String = CStr(t(2))
            Dim kindLabel = CatName(cat)
            ' 학급 탭의 행사는 학년 행사로 표시
            If cat = "event" AndAlso Not extraCat.ContainsKey(key) Then
                Dim part = key.Split("-"c)
                If part.Length = 2 Then kindLabel = part(0) & "학년 행사"
            End If
            ' 전담 수업이면 담당 교사를 함께 표시
            Dim td As String = ""
            If cat = "jeondam" Then td = JeondamTeacherAt(key, d, wn)
            ' 비교과 수업이면 담당 교사를 함께 표시
            If cat = "bigyo" Then td = BigyoOwnerAt(key, wk, d, wn)
            sb.AppendLine(wn & "교시   " & DisplaySubj(subj, cat) & "   〔" & kindLabel & If(td = "", "", " · " & td) & "〕")
        Next
        ' No matching lines means no window is shown.
        If sb.Length = 0 Then Return

        Dim heading As String = className & "  ·  " & dayLabel & If(periodLabel <> "", "  ·  " & periodLabel, "")
        EduMsg.Show(Me, sb.ToString().TrimEnd(), heading, MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    ''' <summary>전담 칸(요일·교시)의 담당 교사를 planTeacherOverlay 에서 찾아 돌려준다. 없으면 "".</summary>
    Private Function JeondamTeacherAt(classKey As String, d As Integer, p As Integer) As String
        Try
            Dim wkMap As Dictionary(Of Integer, String()) = Nothing
            ' The overlay is keyed class → day index → array of teacher names where index 0 is
            ' period 1, so period 3 reads cells(2).
            If Not planTeacherOverlay.TryGetValue(classKey, wkMap) Then Return ""
            Dim cells As String() = Nothing
            If Not wkMap.TryGetValue(d, cells) Then Return ""
            If p - 1 < 0 OrElse p - 1 >= cells.Length Then Return ""
            ' A stored Nothing is returned as "".
            Return If(cells(p - 1), "")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>비교과 칸의 담당 교사를 찾는다.
    ''' bigyoOverlay 에서 이 학년의 엔트리 중 반·날짜·교시 범위가 클릭한 셀에 맞는 것을 찾아
    ''' 담당 교사 이름을 돌려준다. 없으면 "".</summary>
    Private Function BigyoOwnerAt(classKey As String, weekNum As Integer, d As Integer, p As Integer) As String
        Try
            Dim part = classKey.Split("-"c)
            If part.Length <> 2 Then Return ""
            Dim cls As Integer = 0, ban As Integer = 0
            ' Only keys of the form "grade-class" with two integers can match; anything else
            ' returns "".
            If Not Integer.TryParse(part(0), cls) OrElse Not Integer.TryParse(part(1), ban) Then Return ""
            Dim ents As List(Of Object()) = Nothing
            ' Entries are grouped by grade. Each one holds target class, date text, first period,
            ' last period and, at index 5, the teacher name.
            If Not bigyoOverlay.TryGetValue(cls, ents) OrElse ents Is Nothing Then Return ""

            Dim yr As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), Date.Today.Year)
            Dim lb As String = ""
            weekLabels.TryGetValue(weekNum, lb)
            Dim ws As Date = ParsePeriodStart(lb, yr)
            If ws = Date.MinValue Then Return ""
            ' The day index is an offset from the week start. For the week "3.2~3.8" and d = 2,
            ' the target is 4 March.
            Dim target As Date = ws.AddDays(d)

            For Each t In ents
                Dim targetBan As Integer = CInt(t(0))
                ' 특정 반 지정 칸은 그 반만 (0이면 학년 전체)
                If targetBan <> 0 AndAlso targetBan <> ban Then Continue For
                Dim dt As Date = ParseEventDate(CStr(t(1)), yr)
                If dt <> target Then Continue For
                ' The period range is inclusive at both ends.
                If p < CInt(t(2)) OrElse p > CInt(t(3)) Then Continue For
                ' 담당 교사 이름
                If t.Length >= 6 Then Return CStr(t(5))
            Next
        Catch
        End Try
        ' Any parse or lookup failure also ends here with "".
        Return ""
    End Function

    ''' <summary>행사 종류의 사용자 표시 이름</summary>
    Private Shared Function CatName(cat As String) As String
        ' "normal" and any unlisted code fall through to the regular-lesson label.
        Select Case cat
            Case "jeondam" : Return "전담 수업"
            Case "event" : Return "학교·학년 행사"
            Case "holiday" : Return "공휴일·휴업"
            Case "fixed" : Return "고정 시간"
            Case "bigyo" : Return "비교과 수업"
        End Select
        Return "일반 수업"
    End Function

    ''' <summary>전체 학급 시간표를 백그라운드에서 불러오기 시작</summary>
    Private Sub StartLoad()
        Dim loader As New AllTimetableLoader(Nothing)
        loader.Owner = Me
        ' A second request while a load is still running is dropped.
        If loadingBusy Then Return
        loadingBusy = True
        btnLoad.Enabled = False
        lblStatus.Text = "웹에서 전학급 시간표를 받는 중입니다..."
        ' With no semester selected, "1학기" is used.
        loader.Semester = If(cboSem.SelectedItem IsNot Nothing, cboSem.SelectedItem.ToString(), "1학기")
        loader.CityCode = AppSettings.gCity
        loader.SchoolName = AppSettings.gSchool
        loader.Year = AppSettings.gYear
        ' LoadAllData runs on a thread-pool thread, so the form stays responsive.
        Task.Run(New Action(AddressOf loader.LoadAllData))
    End Sub

    ''' <summary>불러온 학급·전담 행을 파싱해 표 데이터를 채운다</summary>
    Private Sub OnLoaded(rows As List(Of Dictionary(Of String, String)), jrows As List(Of Dictionary(Of String, String)), sem As String, errMsg As String)
        ' Every shared collection is reset first, so nothing from the previous load or week
        ' survives.
        loadingBusy = False
        btnLoad.Enabled = True
        parsed.Clear()
        jeondam.Clear()
        teacherOf.Clear()
        classList.Clear()
        weekLabels.Clear()
        classStamp.Clear()
        extraStamp.Clear()
        ' An error is shown in the status label, but any rows that did arrive are still parsed.
        If errMsg <> "" Then lblStatus.Text = "웹 오류: " & errMsg

        If rows IsNot Nothing Then
            For Each row In rows
                Dim gradeText As String = ""
                Dim banText As String = ""
                Dim teacher As String = ""
                Dim data As String = ""
                row.TryGetValue("학년", gradeText)
                row.TryGetValue("반", banText)
                row.TryGetValue("교사명", teacher)
                row.TryGetValue("데이터", data)
                Dim grade As Integer = 0
                Dim ban As Integer = 0
                Integer.TryParse(gradeText, grade)
                Integer.TryParse(banText, ban)
                ' Rows whose grade or class is missing, non-numeric or below 1 are skipped.
                If grade < 1 OrElse ban < 1 Then Continue For
                Dim key = grade & "-" & ban
                Dim stamp As String = ""
                row.TryGetValue("시각", stamp)
                ' The save time is recorded even if the class data parses to no weeks.
                If stamp <> "" Then classStamp(key) = stamp
                Dim weeks = ParseSemesterJson(data, sem)
                ' A class with no weeks for this semester is not listed and gets no teacher entry.
                If weeks.Count = 0 Then Continue For
                parsed(key) = weeks
                teacherOf(key) = If(teacher, "")
                classList.Add(New Integer() {grade, ban})
                For Each kv In weeks
                    ' The first class to report a week number sets that week's label.
                    If Not weekLabels.ContainsKey(kv.Key) Then weekLabels(kv.Key) = kv.Value.Period
                Next
            Next
        End If

        If jrows IsNot Nothing Then
            Dim seen As New HashSet(Of String)
            For Each jrow In jrows
                Try
                    Dim tname As String = ""
                    jrow.TryGetValue("교사명", tname)
                    Dim tstamp As String = ""
                    jrow.TryGetValue("시각", tstamp)
                    ' A missing name or time arrives as Nothing, and its Trim throws into the
                    ' Catch below, so the time is skipped while the row is still processed.
                    If tname.Trim() <> "" AndAlso tstamp.Trim() <> "" Then
                        ' The "전-" prefix is added once; names that already carry it are kept as
                        ' they are.
                        Dim tkey = If(tname.StartsWith("전-"), tname.Trim(), "전-" & tname.Trim())
                        extraStamp(tkey) = tstamp.Trim()
                    End If
                Catch
                End Try
                Dim jsem As String = ""
                jrow.TryGetValue("학기", jsem)
                ' Only rows for the chosen semester or for the whole year are used.
                If jsem <> sem AndAlso jsem <> "연간" Then Continue For
                Dim jdata As String = ""
                jrow.TryGetValue("데이터", jdata)
                If String.IsNullOrEmpty(jdata) Then Continue For
                For Each cls In WeeklyPlanService.JeondamClassesInJson(jdata)
                    Dim ckey = cls(0) & "-" & cls(1)
                    ' 학기별 자료가 있는 학급은 연간 자료로 덮지 않는다
                    If jsem = "연간" AndAlso seen.Contains(ckey) Then Continue For
                    Dim filtered = WeeklyPlanService.FilterJeondamJsonForClass(jdata, cls(0), cls(1))
                    Dim weeks = ParseSemesterJson(filtered, sem)
                    If weeks.Count > 0 Then
                        jeondam(ckey) = weeks
                        If jsem = sem Then seen.Add(ckey)
                    End If
                Next
            Next
        End If
        ' Runs even after an error or with no rows, so the form is redrawn from whatever was
        ' parsed.
        FinishLoad(sem)
    End Sub
End Class
End Namespace
