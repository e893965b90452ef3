' Turns lesson-plan rows, related-area hour summaries and yearly timetable weeks into HTML by
' first laying them out on an in-memory Spread sheet, then passing it to SpreadHtmlBuilder. The
' progress-table builder only returns a table fragment. The two other builders produce a full
' titled page, which they also show in an OutputPreviewForm when an owner form is given. In the
' two builders that have an owner form, the shared _조용히 flag suppresses the message boxes. Any
' exception makes a builder return an empty string instead of propagating.
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime


Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    ''' <summary>진도표 조각 빌더.</summary>
    Private Shared Function 진도표조각(rows As List(Of 진도행), 과목코드 As String, 양식 As String,
                                   Optional opt As 출력옵션 = Nothing) As String
        ' Columns are chosen first as (header, width) pairs, and each row's values are then pushed
        ' in the same order, so the two lists must stay aligned. Merging and the total row are
        ' applied afterwards, and the sheet becomes a table fragment.
        Try
            ' This is a substring test on the code string, so any code appearing inside it, not
            ' just a single character, selects the date/area layout.
            Dim 차시형 = "창자동봉진안환독인학종".Contains(과목코드)
            ' With no options, the format code decides the extras: "tp" adds evaluation plans,
            ' "th" adds achievement standards, and "f2" adds related areas and remarks. The
            ' lesson-number column is on and merging is off.
            If opt Is Nothing Then
                opt = New 출력옵션() With {.평가 = (양식 = "tp"), .성취 = (양식 = "th"),
                                          .관련 = (양식 = "f2"), .비고 = (양식 = "f2"),
                                          .차시 = True, .병합 = False}
            End If
            Dim 표시 As List(Of 진도행) = rows
            ' A row counts as blank when its unit, topic and content fields together trim to
            ' nothing. If every row is blank, all rows are kept so the table is never left with
            ' only a header.
            If opt.빈줄감춤 Then
                표시 = rows.Where(Function(r) (r.단원 & r.대주제 & r.소주제 & r.학습주제 & r.학습내용).Trim <> "").ToList()
                If 표시.Count = 0 Then 표시 = rows
            End If
            ' ── 열 정의 (표시 옵션대로) ──
            Dim 열s As New List(Of Tuple(Of String, Integer))
            열s.Add(Tuple.Create("주", 40))
            열s.Add(Tuple.Create(If(차시형, "날짜", "기간"), 96))
            열s.Add(Tuple.Create("요일", 46))
            열s.Add(Tuple.Create("교시", 46))
            If 차시형 Then
                열s.Add(Tuple.Create("영역", 110))
            End If
            열s.Add(Tuple.Create("단원명", 180))
            열s.Add(Tuple.Create("학습주제", 320))
            If opt.차시 Then
                열s.Add(Tuple.Create("차시", 56))
            End If
            If opt.성취 Then
                열s.Add(Tuple.Create("성취기준", 300))
            End If
            If opt.학습활동 Then
                열s.Add(Tuple.Create("학습활동", 240))
            End If
            If opt.쪽수 Then
                열s.Add(Tuple.Create("쪽수", 70))
            End If
            If opt.비고 Then
                열s.Add(Tuple.Create("비고", 150))
            End If
            ' Row 0 is the styled header, and data rows are appended below it one at a time.
            Dim sheet As New SheetView()
            sheet.ColumnCount = 열s.Count
            sheet.RowCount = 1
            For i = 0 To 열s.Count - 1
                sheet.Columns(i).Width = CSng(열s(i).Item2)
                sheet.Cells(0, i).Value = 열s(i).Item1
                sheet.Cells(0, i).BackColor = Color.FromArgb(52, 96, 148)
                sheet.Cells(0, i).ForeColor = Color.White
                sheet.Cells(0, i).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                sheet.Cells(0, i).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
            ' Values are added in exactly the order the columns were defined above. Any new
            ' optional column needs a matching value here at the same position.
            For Each r As 진도행 In 표시
                sheet.RowCount += 1
                Dim ri = sheet.RowCount - 1
                Dim vals As New List(Of String)
                vals.Add(r.주.ToString())
                vals.Add(If(차시형, r.날짜, r.기간))
                vals.Add(r.요일)
                vals.Add(r.교시.ToString())
                If 차시형 Then
                    vals.Add(r.영역)
                End If
                ' The unit column shows the unit for the date/area layout. Otherwise it shows the
                ' subtopic, falling back to the main topic when the subtopic is empty.
                vals.Add(If(차시형, r.단원, If(r.소주제 <> "", r.소주제, r.대주제)))
                ' The two layouts swap fields. In the date/area layout, the topic column holds the
                ' learning content and the activity column below holds the learning topic.
                Dim lsTxt = If(차시형, r.학습내용, r.학습주제)
                If opt.평가 Then
                    Dim pl = If(r.평가계획, "").Trim()
                    ' TrimStart drops the leading line feed when there was no topic text. For
                    ' example, an empty topic with plan "A" becomes "[평가] A" instead of starting
                    ' with a blank line.
                    If pl <> "" Then lsTxt = (lsTxt & vbLf & "[평가] " & pl).TrimStart(vbLf)
                End If
                If opt.관련 Then
                    ' Only non-blank related entries are kept, trimmed, and joined with " · ". If
                    ' all three are blank, nothing is appended.
                    Dim rl = {r.관련1, r.관련2, r.관련3}.
                        Where(Function(x) (If(x, "")).Trim <> "").Select(Function(x) x.Trim()).
                        ToArray()
                    If rl.Length > 0 Then lsTxt = (lsTxt & vbLf & "[관련] " & String.Join(" · ", rl)).TrimStart(vbLf)
                End If
                vals.Add(lsTxt)
                If opt.차시 Then
                    vals.Add(r.차시)
                End If
                If opt.성취 Then
                    vals.Add(r.성취기준)
                End If
                If opt.학습활동 Then
                    vals.Add(If(차시형, r.학습주제, r.학습내용))
                End If
                If opt.쪽수 Then
                    vals.Add(r.쪽수)
                End If
                If opt.비고 Then
                    vals.Add(r.비고)
                End If
                ' Narrow columns of width 96 or less are centred. With the default widths, that
                ' covers week, date or period, weekday, class period, lesson number and pages.
                For ci = 0 To Math.Min(vals.Count, 열s.Count) - 1
                    sheet.Cells(ri, ci).Value = vals(ci)
                    If 열s(ci).Item2 <= 96 Then
                        sheet.Cells(ri, ci).HorizontalAlignment = CellHorizontalAlignment.Center
                    End If
                Next
                Dim rbg As Color = Color.Empty, rfg As Color = Color.Empty
                ' Tagged rows are recoloured across every column. Other tags keep the sheet's
                ' default colours because rbg stays empty.
                Select Case r.태그
                    Case "jeondam" : rbg = AppSettings.ClrJeondamRowBg : rfg = AppSettings.ClrJeondamRowFg
                    Case "bigyo" : rbg = AppSettings.ClrBigyoRowBg : rfg = AppSettings.ClrBigyoRowFg
                    Case "event" : rbg = AppSettings.ClrEventBg : rfg = AppSettings.ClrEventFg
                End Select
                If Not rbg.IsEmpty Then
                    For ci = 0 To 열s.Count - 1
                        sheet.Cells(ri, ci).BackColor = rbg
                        sheet.Cells(ri, ci).ForeColor = rfg
                    Next
                End If
            Next
            ' 날짜(기간) 셀 세로 병합 (차시형 제외)
            If opt.병합 AndAlso Not 차시형 AndAlso sheet.RowCount > 2 Then
                ' ba marks the first row of the current run of equal date/period values, and k
                ' runs one past the last row as a sentinel. Example: if rows 1 to 3 share a value
                ' and row 4 differs, then at k = 4 a span of 3 rows starts at row 1, and ba
                ' becomes 4.
                Dim ba = 1
                For k = 2 To sheet.RowCount
                    Dim pv As String = ""
                    If k < sheet.RowCount Then pv = If(sheet.Cells(k, 1).Value, "").ToString()
                    Dim cv As String = If(sheet.Cells(ba, 1).Value, "").ToString()
                    ' The run continues while the next row repeats a non-blank value. Blank values
                    ' never merge.
                    If k <> sheet.RowCount AndAlso pv = cv AndAlso cv <> "" Then
                        Continue For
                    End If
                    If k - ba >= 2 AndAlso cv <> "" Then
                        Try
                            ' A failed span only leaves those cells unmerged; the rest of the
                            ' table is still produced.
                            sheet.AddSpanCell(ba, 1, k - ba, 1)
                        Catch
                        End Try
                    End If
                    ba = k
                Next
            End If
            ' 누계 행 (옵션)
            If opt.누계 Then
                ' The total row is added after merging, so it never joins a merged date block.
                sheet.RowCount += 1
                Dim st = sheet.RowCount - 1
                ' The label goes in the unit-name column, or in the first column if that header
                ' cannot be found.
                Dim 단원c As Integer = 열s.FindIndex(Function(h) h.Item1 = "단원명")
                If 단원c < 0 Then 단원c = 0
                sheet.Cells(st, 단원c).Value = "누계"
                Dim 차c As Integer = 열s.FindIndex(Function(h) h.Item1 = "차시")
                If 차c >= 0 Then
                    Dim mx = 0
                    For Each r As 진도행 In 표시
                        If r.누계 > mx Then mx = r.누계
                    Next
                    ' The largest cumulative lesson number among the shown rows is used. If none
                    ' is above 0, the shown row count is used instead. For example, 15 rows with
                    ' no cumulative numbers give 15.
                    If mx = 0 Then mx = 표시.Count
                    sheet.Cells(st, 차c).Value = mx.ToString()
                    sheet.Cells(st, 차c).HorizontalAlignment = CellHorizontalAlignment.Center
                End If
                For ci = 0 To 열s.Count - 1
                    sheet.Cells(st, ci).BackColor = Color.FromArgb(245, 249, 252)
                    sheet.Cells(st, ci).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                Next
            End If
            Return SpreadHtmlBuilder.TableFragment(sheet)
        Catch
            ' Any failure while building yields an empty fragment rather than an exception.
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps a format code to its document title. Unknown codes get the plain progress-table title.
    ''' </summary>
    Private Shared Function 양식이름(양식 As String) As String
        Select Case 양식
            Case "tp" : Return "진도표(평가계획 포함)"
            Case "th" : Return "진도표(성취기준 포함)"
            Case "f2" : Return "편성표"
            Case Else : Return "진도표"
        End Select
    End Function

    ''' <summary>관련영역 시수 현황.</summary>
    Private Shared Function 관련영역시수열기(hak As Integer, owner As Form) As String
        ' Fetches the grade's summary table and copies it under a header row into a sheet. The
        ' sheet is rendered as a full page through a temp file, and a preview is shown only when
        ' an owner form is given.
        Try
            Dim dt = RelatedAreaService.GetStatusSummary(hak)
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then
                ' With no owner, or with _조용히 set, an empty result is returned silently.
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "관련영역 자료가 없습니다.", "출력")
                Return ""
            End If
            Dim 열 = {"부호", "영역명", "계획", "1학기", "2학기", "합계", "비고"}
            Dim 폭 = {60, 220, 70, 70, 70, 70, 130}
            Dim sheet As New SheetView()
            sheet.ColumnCount = 열.Length
            sheet.RowCount = dt.Rows.Count + 1
            For c = 0 To 열.Length - 1
                sheet.Columns(c).Width = 폭(c)
                sheet.Cells(0, c).Value = 열(c)
                sheet.Cells(0, c).BackColor = Color.FromArgb(52, 96, 148)
                sheet.Cells(0, c).ForeColor = Color.White
                sheet.Cells(0, c).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                sheet.Cells(0, c).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
            For ri = 0 To dt.Rows.Count - 1
                For ci = 0 To 열.Length - 1
                    ' Columns are read by their header names, so the summary table must supply
                    ' every one of them. A missing column throws, and the method says so and returns "".
                    ' DBNull becomes an empty cell.
                    Dim v As String = If(dt.Rows(ri)(열(ci)) Is DBNull.Value, "", dt.Rows(ri)(열(ci)).ToString())
                    sheet.Cells(ri + 1, ci).Value = v
                    ' Columns 2 to 5 (plan, first and second semester, total) hold hour counts and
                    ' are centred.
                    If ci >= 2 AndAlso ci <= 5 Then
                        sheet.Cells(ri + 1, ci).HorizontalAlignment = CellHorizontalAlignment.Center
                    End If
                Next
            Next
            Dim tmp As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_관련영역시수.html")
            Dim html As String = SpreadHtmlBuilder.Build(sheet, CStr(hak) & "학년 관련영역 시수 현황",
                                                         AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도",
                                                         tmp, "", "", False)
            ' Callers that pass no owner get the HTML back without any preview window.
            If html = "" OrElse owner Is Nothing Then Return html
            Dim preview As New OutputPreviewForm()
            preview.Setup(CStr(hak) & "학년 관련영역 시수 현황", html, "")
            preview.DocKind = "kansisu"
            preview.DocGrade = hak
            ' Ban 0 marks this as a grade-wide document, not one for a single class.
            preview.DocBan = 0
            preview.Show(owner)
            Return html
        Catch ex As Exception
            If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "관련영역 시수 현황을 출력하지 못했습니다." & vbCrLf & ex.Message, "출력")
            Return ""
        End Try
    End Function

    Private Shared Function 과목이름(hak As Integer, code As String) As String
        ' Each subject entry is read as code then name, and the first entry with a matching code
        ' wins. An unknown code is returned unchanged as its own name.
        For Each s In TallallForm.SubjectListFor(hak)
            If s(0) = code Then Return s(1)
        Next
        Return code
    End Function

    ''' <summary>연간시간표 (가로:일수/시수/단원/비고).</summary>
    Private Shared Function 연간시간표열기(hak As Integer, ban As Integer, hakki As String,
                                          owner As Form,
                                          Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        ' Builds a week-per-row grid with one column per weekday and period, plus optional hours
        ' and remarks columns. The sheet is rendered to a page and, with an owner form, shown in a
        ' preview.
        Try
            Dim 사용 = Function(k As String, def As Boolean) As Boolean
                           Return If(문서옵션 IsNot Nothing AndAlso 문서옵션.ContainsKey(k), 문서옵션(k), def)
                       End Function
            ' Options missing from the dictionary fall back to these defaults: colours on, remarks
            ' on, weekly hour count off.
            Dim 색사용 = 사용("색", True), 비고사용 = 사용("비고", True), 주소계사용 = 사용("주소계", False)
            Dim weeks = YearGridDbReader.ReadWeeks(hak, ban, hakki, AppSettings.gYear, "")
            If weeks Is Nothing OrElse weeks.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "연간시간표 자료가 없습니다.", "출력")
                Return ""
            End If
            Dim 열수 = 0 ' 교시 열 폭 (실사용 최대)
            For Each wk In weeks
                For ci = 0 To 5
                    For pi = 0 To 9
                        ' The period count is the highest period that is filled on any day of any
                        ' week, scanning up to 10. For example, if the latest filled cell anywhere
                        ' is period index 6, seven period columns are used.
                        If If(wk.Cells(ci, pi), "").Trim <> "" Then 열수 = Math.Max(열수, pi + 1)
                    Next
                Next
            Next
            ' If nothing is filled at all, six periods are shown so the grid still has shape.
            If 열수 = 0 Then 열수 = 6
            Dim 요일 = {"월", "화", "수", "목", "금", "토"}
            ' 토 사용 주가 있으면 토 열(6번째) 표시 (5 or 6일제)
            Dim 토사용 = False
            ' The Saturday columns appear only if some week has a filled Saturday cell within the
            ' period range in use.
            For Each wk In weeks
                For pi = 0 To 열수 - 1
                    If If(wk.Cells(5, pi), "").Trim <> "" Then 토사용 = True : Exit For
                Next
                If 토사용 Then Exit For
            Next
            Dim 요일수 = If(토사용, 6, 5)
            Dim 부수 = 0
            Dim 추가열 As New List(Of Tuple(Of String, Integer))
            If 주소계사용 Then 추가열.Add(Tuple.Create("시수", 46))
            If 비고사용 Then 추가열.Add(Tuple.Create("비고", 150))
            Dim sheet As New SheetView()
            ' The column count is 3 fixed columns, plus days times periods, plus the extra
            ' columns. For example, 5 days × 6 periods with remarks gives 3 + 30 + 1 = 34.
            sheet.ColumnCount = 3 + 요일수 * 열수 + 추가열.Count
            sheet.RowCount = 2 ' 머리 2줄(요일 + 교시)
            ' 고정 열: 주 / 기간 / 일수
            Dim fixedHeaders = {"주", "기간", "일수"}
            For c = 0 To 2
                sheet.Columns(c).Width = If(c = 1, 110, 46)
                sheet.Cells(0, c).Value = fixedHeaders(c) : sheet.Cells(1, c).Value = ""
            Next
            부수 = 3
            ' 부수 is a running column cursor. Header row 0 carries the weekday name only above
            ' period 1, and row 1 numbers the periods.
            For d = 0 To 요일수 - 1
                For p = 1 To 열수
                    sheet.Columns(부수).Width = 40
                    sheet.Cells(0, 부수).Value = If(p = 1, 요일(d), "")
                    sheet.Cells(1, 부수).Value = p.ToString()
                    부수 += 1
                Next
            Next
            Dim 추가열시작 = 부수
            For i = 0 To 추가열.Count - 1
                sheet.Columns(부수).Width = 추가열(i).Item2
                sheet.Cells(0, 부수).Value = 추가열(i).Item1 : sheet.Cells(1, 부수).Value = ""
                부수 += 1
            Next
            ' Both header rows are styled across all columns, including the fixed and extra ones.
            For hr = 0 To 1
                For c = 0 To sheet.ColumnCount - 1
                    sheet.Cells(hr, c).BackColor = Color.FromArgb(52, 96, 148)
                    sheet.Cells(hr, c).ForeColor = Color.White
                    sheet.Cells(hr, c).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold)
                    sheet.Cells(hr, c).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
            Next
            For Each wk In weeks
                sheet.RowCount += 1
                Dim r = sheet.RowCount - 1
                sheet.Cells(r, 0).Value = wk.WeekNo.ToString()
                sheet.Cells(r, 1).Value = If(wk.Period, "").Trim
                ' A negative day count is shown as an empty cell.
                sheet.Cells(r, 2).Value = If(wk.Days >= 0, wk.Days.ToString(), "")
                For c = 0 To 2
                    sheet.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
                Dim col = 3, 수업칸 = 0
                For ci = 0 To 요일수 - 1
                    For pi = 0 To 열수 - 1
                        Dim v As String = If(wk.Cells(ci, pi), "").Trim
                        Dim tg As String = If(wk.Tags(ci, pi), "")
                        sheet.Cells(r, col).Value = v
                        sheet.Cells(r, col).HorizontalAlignment = CellHorizontalAlignment.Center
                        ' Hours count only non-blank cells not tagged holiday, vacation or event
                        ' day. Cells tagged "event" or "fixed" still count.
                        If v <> "" AndAlso tg <> "holiday" AndAlso tg <> "vacation" AndAlso tg <> "eventday" Then 수업칸 += 1
                        ' Vacation changes only the background, while the other tags set both
                        ' colours. The colour option does not affect the hour count.
                        If 색사용 Then
                            Select Case tg
                                Case "holiday", "eventday"
                                    sheet.Cells(r, col).BackColor = AppSettings.ClrHolidayBg
                                    sheet.Cells(r, col).ForeColor = AppSettings.ClrHolidayFg
                                Case "vacation"
                                    sheet.Cells(r, col).BackColor = AppSettings.ClrHolidayBg
                                Case "event"
                                    sheet.Cells(r, col).BackColor = AppSettings.ClrEventBg
                                    sheet.Cells(r, col).ForeColor = AppSettings.ClrEventFg
                                Case "fixed"
                                    sheet.Cells(r, col).BackColor = AppSettings.ClrFixedBg
                                    sheet.Cells(r, col).ForeColor = AppSettings.ClrFixedFg
                            End Select
                        End If
                        col += 1
                    Next
                Next
                Dim extraCol = 추가열시작
                ' extraCol moves past the hours column so that remarks land after it when both columns
                ' are on.
                If 주소계사용 Then sheet.Cells(r, extraCol).Value = 수업칸.ToString() : sheet.Cells(r, extraCol).HorizontalAlignment = CellHorizontalAlignment.Center : sheet.Cells(r, extraCol).Font = New Font("맑은 고딕", 9.0F, FontStyle.Bold) : extraCol += 1
                If 비고사용 Then sheet.Cells(r, extraCol).Value = If(wk.Bigo, "").Trim : extraCol += 1
            Next
            Dim tmp As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_연간시간표.html")
            Dim html As String = SpreadHtmlBuilder.Build(sheet, CStr(hak) & "학년 " & CStr(ban) & "반 연간시간표",
                                                         AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도   ·   " & hakki,
                                                         tmp, "", "", False)
            ' With no owner, the HTML is returned without attaching it to a preview.
            If html = "" OrElse owner Is Nothing Then Return html
            Dim preview As New OutputPreviewForm()
            preview.Setup(CStr(hak) & "학년 " & CStr(ban) & "반 연간시간표", html, "")
            한글워드붙이기(preview, html, $"{hak}학년 연간시간표", False)
            preview.DocKind = "yeargrid"
            preview.DocGrade = hak
            preview.DocBan = ban
            preview.Show(owner)
            Return html
        Catch ex As Exception
            If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "연간시간표를 출력하지 못했습니다." & vbCrLf & ex.Message, "출력")
            Return ""
        End Try
    End Function

End Class
End Namespace
