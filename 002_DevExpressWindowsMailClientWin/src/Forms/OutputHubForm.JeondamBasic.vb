Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Output

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

    '켜져 있으면 안내 메시지를 띄우지 않는다.

    '전담 기본시간표 — 학급이 아니라 전담 선생님 단위라 이 화면에서 처리한다.
    '한 선생님의 주간 시간표를 학기별로 뽑고, 칸에는 과목만 있는 게 아니라 그 칸이 맡은 학년(·반)을 적는다.
    '예: "수학 5-3" (학년만 있으면 그 번호만, 반까지 있으면 5-3처럼 적는다).
    '고른 디자인 하나로 뽑고, 여러 학기면 학기마다 장을 잇는다.
    '전담 기본시간표는 학교 공유에만 있으므로 서버 모드에서만 동작한다.
    '선생님 명단은 TukTeacherLoad에서 그대로 읽는다.
    Private Shared Function 전담기본시간표열기(ByVal 교사 As String, ByVal hakki As String, ByVal owner As System.Windows.Forms.Form, Optional ByVal 디자인 As String = "", Optional ByVal 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        ' Produces printable HTML timetables and weekly progress plans for the hub. The specialist
        ' timetable path reads the teacher list and per-semester plan rows from the school server,
        ' fills a day-by-period grid with each subject and its grade-class tag, renders each
        ' semester through KidTimetableHtml and joins the pages into one Temp file. The weekly
        ' path reads year-grid weeks, looks up the progress row for each dated period through a
        ' per-semester map keyed by date and period, and turns each week into a spread table whose
        ' HTML fragments SpreadHtmlBuilder joins. Both return an empty string on failure and open
        ' a preview only when an owner form is given.
        Try
            Dim City As String = If(AppSettings.gCity, "")
            Dim School As String = If(AppSettings.gSchool, "")
            Dim Yr As String = AppSettings.gYear

            ' Without the server API there is no shared data to read, so it warns unless quiet and
            ' returns empty.
            If Not DevExpress.WindowsMailClient.Win.Services.EduApiClient.UseServerApi() Then
                If owner IsNot Nothing AndAlso Not _조용히 Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(owner, "전담 기본시간표는 학교 공유(서버)에 있는 자료입니다." & vbCrLf & "지금은 서버에 닿지 않아 뽑을 수 없습니다.", "출력")
                Return ""
            End If

            '교사 칸이 비면 첫 번째 선생님, 이름이 주어지면 같은 이름을 찾는다.
            Dim 찾을교사 As String = (If(교사, "")).Trim
            Dim teacherId As String = ""
            Dim teacherName As String = 찾을교사
            Dim teachers As List(Of Dictionary(Of String, String)) = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukTeacherLoad(City, School, Yr)
            If teachers IsNot Nothing Then
                For Each tr As Dictionary(Of String, String) In teachers
                    ' Dictionary indexing throws when a row lacks the name or id key, and the
                    ' outer Catch then turns that into an empty result.
                    Dim nm As String = If(tr("name") IsNot Nothing, tr("name"), "").Trim
                    ' The first matching row wins, so if two teachers share the same trimmed name,
                    ' the one earlier in the list is used.
                    If 찾을교사 = "" OrElse nm = 찾을교사 Then
                        teacherId = If(tr("id") IsNot Nothing, tr("id"), "").Trim
                        teacherName = nm
                        Exit For
                    End If
                Next
            End If
            ' An empty id covers a failed load, an empty list and an unmatched name alike.
            If teacherId = "" Then
                If owner IsNot Nothing AndAlso Not _조용히 Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(owner, "전담 선생님 명단을 읽지 못했습니다." & vbCrLf & "전담 기본시간표 화면에서 먼저 명단을 맞춰 주세요.", "출력")
                Return ""
            End If

            '학기 선택: '연간'은 1·2학기를 둘 다 잇고, 그 밖에는 그 학기 하나만 뽑는다.
            Dim hakkis As String()
            If hakki = "연간" Then
                hakkis = New String() {"1학기", "2학기"}
            Else
                hakkis = New String() {hakki}
            End If
            Dim days() As String = {"월", "화", "수", "목", "금", "토"}
            Dim 디 As String = (If(디자인, "")).Trim
            If 디 = "" Then 디 = "grid"
            ' The result for the 이름칸 option is passed straight into KidTimetableHtml.Build.
            Dim 빈62 As Boolean = 칸넣나(문서옵션, "이름칸")

            Dim 장 As New List(Of String)
            Dim 칸수 As Integer = 0

            For Each 학기 As String In hakkis
                Dim 칸 As List(Of Dictionary(Of String, String)) = DevExpress.WindowsMailClient.Win.Services.EduApiClient.TukPlanLoad(City, School, Yr, 학기, teacherId)
                ' Semesters with no saved rows add no page.
                If 칸 Is Nothing OrElse 칸.Count = 0 Then Continue For

                '이 학기에서 가장 늦은 교시를 알아 몇 교시표로 그릴지 정한다.
                Dim maxT As Integer = 0
                Dim hasSat As Boolean = False
                For Each r As Dictionary(Of String, String) In 칸
                    If (If(r("subject"), "")).Trim = "" Then Continue For
                    ' Val turns non-numeric or missing text into 0, so such rows count as day 0,
                    ' period 0.
                    Dim d As Integer = CInt(Val(If(r("day"), "0")))
                    Dim t As Integer = CInt(Val(If(r("time"), "0")))
                    ' Periods are zero-based, so the grid height is the largest index plus one:
                    ' rows with time 0 to 5 give a six-period grid.
                    If t + 1 > maxT Then maxT = t + 1
                    ' Day index 5 is the sixth column, and its presence alone widens the grid from
                    ' five days to six.
                    If d = 5 Then hasSat = True
                Next
                If maxT = 0 Then Continue For
                Dim dayCount As Integer = If(hasSat, 6, 5)

                '전담 시간을 시간표 틀에 옮기면서, 칸에는 과목 + 맡은 학년·반을 적는다.
                Dim 표 As New KidTimetableHtml.시간표 With {.요일수 = dayCount, .최대교시 = maxT, .학기 = 학기}
                ' Every slot is filled with an empty string, so the renderer never meets Nothing
                ' for a free period.
                ReDim 표.칸(dayCount - 1, maxT - 1)
                For d As Integer = 0 To dayCount - 1
                    For t As Integer = 0 To maxT - 1
                        표.칸(d, t) = ""
                    Next
                Next
                For Each r As Dictionary(Of String, String) In 칸
                    Dim subject As String = (If(r("subject"), "")).Trim
                    If subject = "" Then Continue For
                    Dim d As Integer = CInt(Val(If(r("day"), "0")))
                    Dim t As Integer = CInt(Val(If(r("time"), "0")))
                    ' Rows outside the grid, such as negative values or a day past the five or six
                    ' columns, are skipped.
                    If d < 0 OrElse d >= dayCount OrElse t < 0 OrElse t >= maxT Then Continue For
                    Dim gg As String = 숫자만(If(r("grade"), ""))
                    Dim cc As String = 숫자만(If(r("cls"), ""))
                    Dim tag As String = ""
                    ' Grade text such as 4학년 and class text such as 2반 reduce to digits, which
                    ' gives the tag 4-2. A class without a grade is dropped from the tag.
                    If gg <> "" Then tag = gg & If(cc <> "", "-" & cc, "")
                    표.칸(d, t) = If(tag = "", subject, subject & " " & tag)
                    칸수 += 1
                Next

                '디자인 하나로 이 학기(선생님)를 그린다.
                Dim 학기장 As String = KidTimetableHtml.Build(표, 디, School, Yr, 학기, 0, "", teacherName, 빈62, False, "전담 " & teacherName & " 선생님 시간표", False)
                If 학기장 <> "" Then 장.Add(학기장)
            Next

            ' No page at all means no semester had usable rows, so the user is told to save a
            ' timetable first.
            If 장.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(owner, "그 선생님의 전담 기본시간표가 학교 공유에 없습니다." & vbCrLf & "전담 기본시간표 화면에서 먼저 짜고 저장해 주세요.", "출력")
                Return ""
            End If

            Dim 제목 As String = "전담 " & teacherName & " 기본시간표"
            Dim page As String = KidTimetableHtml.BuildPage(장, 제목)

            Dim tempDir As String = Path.Combine(AppSettings.GetBasePath, "프로그램자료", "Temp")
            Dim outPath As String = Path.Combine(tempDir, "출력_전담기본시간표.html")
            Try
                Directory.CreateDirectory(Path.GetDirectoryName(outPath))
                ' Writes UTF-8 with a byte order mark to a fixed Temp file name, so each run
                ' replaces the previous output.
                File.WriteAllText(outPath, page, New UTF8Encoding(True))
            Catch
                Return ""
            End Try

            '진단: 환경변수가 켜져 있으면 뽑은 결과를 로그에 남긴다.
            If Environment.GetEnvironmentVariable("EASYEDU_KIDTT") = "1" Then
                Try
                    ' Log failures are ignored so the export still succeeds. The line records the
                    ' teacher, the page count and the filled-cell count.
                    File.AppendAllText(Path.Combine(Application.StartupPath, "outopt.log"),
                        "전담기본시간표 " & teacherName & "(" & teacherId & ") · 장 " & 장.Count & " · 칸 " & 칸수 & Environment.NewLine,
                        New UTF8Encoding(True))
                Catch
                End Try
            End If

            ' Without an owner only the file path is returned and no preview opens.
            If owner Is Nothing Then Return outPath
            Dim dlg As New OutputPreviewForm()
            dlg.Setup(제목, outPath, "")
            ' The kind, grade and class tags go with the preview; grade and class are zero here.
            dlg.DocKind = "jeondambasic"
            dlg.DocGrade = 0
            dlg.DocBan = 0
            dlg.Show(owner)
            Return outPath
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Keeps only the characters Char.IsDigit accepts, in their order. Nothing becomes an empty
    ''' string, and "5학년" gives "5".
    ''' </summary>
    Private Shared Function 숫자만(ByVal s As String) As String
        Dim sb As New StringBuilder
        For Each ch As Char In If(s, "")
            If Char.IsDigit(ch) Then sb.Append(ch)
        Next
        Return sb.ToString
    End Function


    '한 학년 한 반 진도를 찾을 때 쓰는 표：과목별로 진도용 줄을 모아 “날짜_교시”로 묶어 둔다.
    '과목은 한 종류가 아니라서 과목마다 한 번씩 가져온다. (한 번 뽑을 때 잠깐 쓰는 캐시)
    Private Shared Function 진도찾기맵(ByVal hak As Integer, ByVal ban As Integer, ByVal hakki As String, ByVal yr As String) As Dictionary(Of String, Tallall.진도행)
        ' Each key is the eight-digit date, an underscore and the row's period, for example ending
        ' in _3 for period 3. When several subjects hold the same slot, the first subject in
        ' SubjectListFor order keeps it. Rows without a real date are left out, and an exception
        ' returns whatever was gathered so far.
        Dim m As New Dictionary(Of String, Tallall.진도행)
        Try
            For Each s As String() In TallallForm.SubjectListFor(hak)
                Dim rows As List(Of Tallall.진도행) = Tallall.JindoRowProvider.Build(hak, ban, hakki, yr, s(0))
                If rows Is Nothing Then Continue For
                For Each rr As Tallall.진도행 In rows
                    If rr Is Nothing OrElse rr.날짜값 = Date.MinValue Then Continue For
                    Dim k As String = rr.날짜값.ToString("yyyyMMdd") & "_" & rr.교시
                    If Not m.ContainsKey(k) Then m(k) = rr
                Next
            Next
        Catch
        End Try
        Return m
    End Function

    '진도표 칸 글：그 칸에 잡힌 진도의 학습주제(없으면 학습내용·소주제·단원)를 과목 뒤에 단다.
    Private Shared Function 칸글(ByVal 과목 As String, ByVal r As Tallall.진도행) As String
        ' Fallback order is 학습주제, then 학습내용, 소주제 and 단원. The first non-blank trimmed value is
        ' appended after the subject with a space, and if none is found the subject stands alone.
        Dim 주제 As String = ""
        If r IsNot Nothing Then
            주제 = (If(r.학습주제, "")).Trim
            If 주제 = "" Then 주제 = (If(r.학습내용, "")).Trim
            If 주제 = "" Then 주제 = (If(r.소주제, "")).Trim
            If 주제 = "" Then 주제 = (If(r.단원, "")).Trim
        End If
        If 주제 = "" Then Return 과목
        Return 과목 & " " & 주제
    End Function

    '주제를 한 줄로 줄인다.
    Private Shared Function 줄임(ByVal s As String, ByVal 최대 As Integer) As String
        ' Line breaks become spaces. Text within the limit is returned trimmed, and longer text is
        ' cut to one less than the limit plus an ellipsis: a limit of 10 gives nine characters and
        ' … for ten in all. Math.Max keeps at least one character when the limit is 1 or less.
        Dim t As String = (If(s, "")).Replace(vbCr, " ").Replace(vbLf, " ").Trim
        If t.Length <= 최대 Then Return t
        Return t.Substring(0, Math.Max(1, 최대 - 1)) & "…"
    End Function

    '칸 태그에 맞는 색으로 배경·글자색을 칠한다.
    Private Shared Sub 칸색(ByVal cell As FarPoint.Win.Spread.Cell, ByVal tag As String)
        ' Unlisted tags leave the cell's current colours unchanged, and each pair of tags shares
        ' one colour set.
        Select Case If(tag, "")
            Case "holiday", "vacation"
                cell.BackColor = AppSettings.ClrHolidayBg : cell.ForeColor = AppSettings.ClrHolidayFg
            Case "event", "eventday"
                cell.BackColor = AppSettings.ClrEventBg : cell.ForeColor = AppSettings.ClrEventFg
            Case "fixed"
                cell.BackColor = AppSettings.ClrFixedBg : cell.ForeColor = AppSettings.ClrFixedFg
            Case "jeondam"
                cell.BackColor = AppSettings.ClrJeondamBg : cell.ForeColor = AppSettings.ClrJeondamFg
            Case "bigyo"
                cell.BackColor = AppSettings.ClrBigyoBg : cell.ForeColor = AppSettings.ClrBigyoFg
        End Select
    End Sub


    '주별 진도표：연간시간표와 같은 주 레이아웃에 진도용 줄·색을 얹어, 주마다 [주제목 · 그 주 진도표]로 잇는다.
    Private Shared Function 주별열기(ByVal hak As Integer, ByVal ban As Integer, ByVal hakki As String, ByVal owner As System.Windows.Forms.Form) As String
        Try
            Dim yr As String = AppSettings.gYear
            Dim hakkis As String()
            If hakki = "연간" Then
                hakkis = New String() {"1학기", "2학기"}
            Else
                hakkis = New String() {hakki}
            End If

            Dim 조각목록 As New List(Of Tuple(Of String, String))   '(주제목, 조각HTML)
            Dim days() As String = {"월", "화", "수", "목", "금", "토"}

            For Each hk As String In hakkis
                ' Weeks come from the year-grid store for this grade, class and semester. A
                ' semester without weeks is skipped, and the progress map is built once per
                ' semester rather than once per week.
                Dim 주들 As List(Of Modules.YearTime.YearGridWeek) = Modules.YearTime.YearGridDbReader.ReadWeeks(hak, ban, hk, yr, "")
                If 주들 Is Nothing OrElse 주들.Count = 0 Then Continue For
                Dim 진도맵 As Dictionary(Of String, Tallall.진도행) = 진도찾기맵(hak, ban, hk, yr)

                For Each wk As Modules.YearTime.YearGridWeek In 주들
                    '이 주의 요일수·최대교시 산출 — 빈 칸이 아닌 곳만 센다.
                    Dim maxT As Integer = 0, hasSat As Boolean = False
                    ' The grid is read as day 0–5 by period 0–9. Slots tagged holiday, vacation or
                    ' eventday do not widen the table, so a week holding only such slots is
                    ' dropped.
                    For dr As Integer = 0 To 5
                        For dc As Integer = 0 To 9
                            If (If(wk.Cells(dr, dc), "")).Trim = "" Then Continue For
                            Dim tg = If(wk.Tags(dr, dc), "")
                            If tg <> "holiday" AndAlso tg <> "vacation" AndAlso tg <> "eventday" Then
                                If dc + 1 > maxT Then maxT = dc + 1
                                If dr = 5 Then hasSat = True
                            End If
                        Next
                    Next
                    If maxT = 0 Then Continue For
                    Dim dayCount As Integer = If(hasSat, 6, 5)

                    '주별 배열 → SheetView 로(열 너비도 같이 기억해 둔다).
                    Dim hdrs As New List(Of String)
                    Dim CWs As New List(Of Integer)
                    ' Each width goes with its header: 54 for the period column and 190 for each
                    ' day.
                    hdrs.Add("교시") : CWs.Add(54)
                    For dc As Integer = 0 To dayCount - 1
                        Dim hd As String = days(dc)
                        ' Headers get month.day only when the week's dates are valid.
                        If wk.DatesValid Then hd &= " (" & wk.Dates(dc).Month & "." & wk.Dates(dc).Day & ")"
                        hdrs.Add(hd) : CWs.Add(190)
                    Next
                    Dim spv As SheetView = 표만들기(hdrs.ToArray, CWs.ToArray)
                    Dim 시수 As Integer = 0   '실제수업 칸(방학/휴일/행사 제외) 수
                    For cr As Integer = 0 To maxT - 1
                        spv.RowCount += 1
                        Dim rr As Integer = spv.RowCount - 1
                        spv.Cells(rr, 0).Value = (cr + 1) & "교시"
                        spv.Cells(rr, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                        For dc As Integer = 0 To dayCount - 1
                            Dim 과 As String = (If(wk.Cells(dc, cr), "")).Trim
                            Dim tg = If(wk.Tags(dc, cr), "")
                            If 과 <> "" Then
                                Dim 매칭 As Tallall.진도행 = Nothing
                                If wk.DatesValid Then
                                    ' Uses the same key format as 진도찾기맵, and cr + 1 turns the
                                    ' zero-based grid index into the period number used in the
                                    ' key.
                                    Dim k As String = wk.Dates(dc).ToString("yyyyMMdd") & "_" & (cr + 1)
                                    진도맵.TryGetValue(k, 매칭)
                                End If
                                ' In undated weeks, or slots with no progress row, the subject is
                                ' shown alone.
                                spv.Cells(rr, 1 + dc).Value = 칸글(과, 매칭)
                                ' Only non-empty slots not tagged holiday, vacation or eventday
                                ' count toward 시수, so event, fixed, jeondam and bigyo slots are
                                ' counted.
                                If tg <> "holiday" AndAlso tg <> "vacation" AndAlso tg <> "eventday" Then 시수 += 1
                            End If
                            칸색(spv.Cells(rr, 1 + dc), tg)
                        Next
                    Next
                    '시수(실제수업 칸) 행.
                    spv.RowCount += 1
                    Dim trr As Integer = spv.RowCount - 1
                    spv.Cells(trr, 0).Value = "시수"
                    ' The total goes only in the first day column, while the styling below covers
                    ' every column of the row.
                    spv.Cells(trr, 1).Value = 시수 & "시간"
                    For c As Integer = 0 To spv.ColumnCount - 1
                        spv.Cells(trr, c).BackColor = Color.FromArgb(240, 245, 250)
                        spv.Cells(trr, c).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                        spv.Cells(trr, c).HorizontalAlignment = CellHorizontalAlignment.Center
                    Next

                    ' The title holds the week number, the trimmed period text, the day count when
                    ' it is positive, and a semester prefix when both semesters are printed.
                    Dim 주제목 As String = wk.WeekNo & "주  " & (If(wk.Period, "")).Trim
                    If wk.Days > 0 Then 주제목 &= "  (수업일수 " & wk.Days & "일)"
                    If hakkis.Length > 1 Then 주제목 = hk & " · " & 주제목
                    Dim 조각 As String = SpreadHtmlBuilder.TableFragment(spv)
                    If 조각 <> "" Then 조각목록.Add(Tuple.Create(주제목, 조각))
                Next
            Next

            ' No week had a lesson slot, so the user is told the year timetable needs placements
            ' for that grade and class.
            If 조각목록.Count = 0 Then
                If owner IsNot Nothing AndAlso Not _조용히 Then DevExpress.WindowsMailClient.Win.Utils.EduMsg.Show(owner, "주별로 뽑을 자료가 없습니다." & vbCrLf & "연간시간표에 그 학년·반 배치가 있어야 합니다.", "출력")
                Return ""
            End If

            '주마다 [제목 + 주 진도표]로 한 장에 잇는다.
            Dim outPath As String = Path.Combine(AppSettings.GetBasePath, "프로그램자료", "Temp", "출력_진도표_주별.html")
            Dim html As String = SpreadHtmlBuilder.BuildManyFromFragments(조각목록, hak & "학년 " & AppSettings.반라벨(ban) & " 주별 지도 계획", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도   ·   " & hakki, outPath, "")
            ' An empty build or a missing owner returns at once, without a preview.
            If html = "" OrElse owner Is Nothing Then Return html
            Dim dlg As New OutputPreviewForm()
            dlg.Setup(hak & "학년 " & AppSettings.반라벨(ban) & " 주별 지도 계획", html, "")
            한글워드붙이기(dlg, html, String.Format("{0}학년 주별 지도 계획", hak), True)
            dlg.DocKind = "jindoweek" : dlg.DocGrade = hak : dlg.DocBan = ban
            dlg.Show(owner)
            Return html
        Catch
            ' Any error anywhere in the build returns an empty string.
            Return ""
        End Try
    End Function

End Class
End Namespace
