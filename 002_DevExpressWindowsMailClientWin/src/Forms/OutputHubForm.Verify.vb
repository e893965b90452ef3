Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime

Namespace Forms
Partial Public Class OutputHubForm
    Inherits EduXtraForm

#Region "아이용 기본시간표 검증"

    ' ──────────────────────────────────────────────────────────────
    '  [검증 단계 - 아이용 시간표] 4가지가 다 돌아가는지 확인
    '  - 표면(배경): 파스텔 알림장 / 동물 친구 / 깔끔 모눈 / 칠판 분필
    '
    '  검증: 네 표면 각각 생성 → 표 칸 수·껍데기 맞는지 확인
    '       → outopt.log 에 남기고 앱 폴더에 미리보기 파일을 복사해 둔다
    ' ──────────────────────────────────────────────────────────────
    Public Shared Function RunKidTimetable(hak As Integer, ban As Integer) As String
        ' Each surface design is generated once, checked and summarised in this log. The same text
        ' is appended to outopt.log and also returned.
        Dim log As New System.Text.StringBuilder()
        log.AppendLine("── 아이용 기본시간표 4종 ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  학반=" & hak & "-" & ban)

        ' 네 표면 디자인을 하나씩 만든다
        Dim 표면들 As String()() = {
            New String() {"pastel", "파스텔 알림장"},
            New String() {"animal", "동물 친구"},
            New String() {"grid", "깔끔 모눈"},
            New String() {"board", "칠판 분필"}
        }

        ' Every design runs in its own Try, so an exception in one design is logged for that
        ' design and the remaining designs still run.
        For Each 표면 In 표면들
            Dim 디자인 As String = 표면(0)
            Dim 이름 As String = 표면(1)
            Try
                ' 이름칸은 켠 상태로
                Dim 옵션 As New Dictionary(Of String, Boolean)() From {{"이름칸", True}, {"담임이름", True}}
                ' All four runs use the same option set, with 이름칸 and 담임이름 on, so only the design
                ' key changes between them.
                Dim 파일 As String = OutputHubForm.기본시간표열기(hak, ban, "1학기", Nothing, 디자인, 옵션)

                ' The File.Exists check is needed because the text is read directly below. An
                ' empty path or a missing file is reported as no data, and the design is skipped.
                If 파일 = "" OrElse Not File.Exists(파일) Then
                    log.AppendLine(이름 & " (" & 디자인 & "): ◆자료 없음◆")
                    Continue For
                End If

                Dim html As String = File.ReadAllText(파일)
                ' The count is of the literal text "class='cell", used as a prefix, so it also
                ' counts class values that only begin with cell. A page with 35 such attributes
                ' reports 35.
                Dim 칸수 As Integer = System.Text.RegularExpressions.Regex.Matches(html, "class='cell").Count

                ' 만든 파일을 앱 폴더에 두어 바로 열어볼 수 있게 한다
                Dim 앱폴더 As String = Path.Combine(Application.StartupPath, "kidtt_" & 디자인 & ".html")
                ' The copy overwrites any earlier preview with the same name. A failed copy is
                ' ignored, but the log line still names the target file.
                Try
                    File.Copy(파일, 앱폴더, True)
                Catch
                End Try

                ' The shell check only looks for "kid-" plus the design key anywhere in the page.
                ' For example, "kid-grid" must appear for the grid design.
                log.AppendLine(이름 & " (" & 디자인 & "): 생성 OK · 표 칸 수 " & 칸수 & " · 껍데기 " & If(html.Contains("kid-" & 디자인), "맞음", "◆어긋남◆") & " · " & IO.Path.GetFileName(앱폴더))
            Catch ex As Exception
                log.AppendLine(이름 & " (" & 디자인 & "): 예외 " & ex.Message)
            End Try
        Next

        ' 로그 파일에 이어 쓴다
        Try
            ' A blank line separates this block from earlier text in outopt.log. A failed write is
            ' ignored, and the caller still gets the log text.
            File.AppendAllText(Path.Combine(Application.StartupPath, "outopt.log"),
                               Environment.NewLine & log.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
        Return log.ToString()
    End Function

    ' ──────────────────────────────────────────────────────────────
    '  [검증 단계 - 진도표 학부모용 + 전과목 열목록 + 통신문 HWPX] 묶어서 확인
    '
    '  진도표 문서 2가지(국어 한 과목) + 전과목 열목록 개수
    '  + 전과목 문서 2가지 + 전과목 통신문 HWPX
    ' ──────────────────────────────────────────────────────────────
    Public Shared Function RunJindoNotice(hak As Integer, ban As Integer) As String
        Dim log As New StringBuilder()
        ' Later steps run even when an earlier one fails. The material check, each design, the
        ' subject count, each all-subject design and the HWPX step each log their own outcome.
        log.AppendLine("── 진도표 학부모용 5종 ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  학반=" & hak & "-" & ban)

        '재료 확인: 국어 1학기 진도를 읽고, 주별로 묶는다
        Try
            ' Korean rows for semester 1 are read and grouped by week. An exception here is
            ' logged, and the design checks below still run.
            Dim rows = DevExpress.WindowsMailClient.Win.Modules.Tallall.JindoRowProvider.Build(hak, ban, "1학기", AppSettings.gYear, "국")
            Dim weeks As List(Of JindoNoticeHtml.주묶음) = OutputHubForm.주묶음만들기(rows, "")
            log.AppendLine("재료(국어 1학기): 교사용 " & If(rows Is Nothing, 0, rows.Count) & "줄 → 주차 " & weeks.Count & "묶음")
            ' Each week line shows its number, period, unit, topic count and lesson count, so the
            ' grouping can be checked by eye.
            For Each wk In weeks
                log.AppendLine("   " & wk.주 & "주 " & wk.기간 & " · 단원[" & wk.단원 & "] · 주제 " & wk.주제들.Count & "개 · " & wk.차시수 & "차시")
            Next
        Catch ex As Exception
            log.AppendLine("재료 살피기 예외: " & ex.Message)
        End Try

        '진도표 디자인마다 국어 한 과목 — 앱 폴더에 파일 만들어 확인
        For Each 디자인 In 진도디자인목록
            Try
                Dim 옵션 As New Dictionary(Of String, Boolean)() From {{"학부모용", True}, {"보호자칸", True}}
                ' "국" limits each design to one subject. Each entry in 진도디자인목록 is used as a key
                ' (0) and a display name (1).
                Dim 파일 As String = OutputHubForm.학부모진도열기(hak, ban, "1학기", "국", Nothing, 디자인(0), 옵션, Nothing)

                If 파일 = "" OrElse Not File.Exists(파일) Then
                    log.AppendLine(디자인(1) & " (" & 디자인(0) & "): ◆자료 없음◆")
                    Continue For
                End If

                Dim html As String = File.ReadAllText(파일)
                Dim 앱폴더 As String = Path.Combine(Application.StartupPath, "jindott_" & 디자인(0) & ".html")
                Try
                    File.Copy(파일, 앱폴더, True)
                Catch
                End Try
                ' Three substring checks are made: the "jn-" shell marker for the design, the unit
                ' text "한글 놀이" and the week text "1주". Each check only tests whether the text is
                ' present.
                log.AppendLine(디자인(1) & " (" & 디자인(0) & "): 생성 OK · " & html.Length & "자 · 껍데기 " & If(html.Contains("jn-" & 디자인(0)), "맞음", "◆어긋남◆") & " · 단원 " & If(html.Contains("한글 놀이"), "있음", "◆없음◆") & " · 주차 " & If(html.Contains("1주"), "있음", "◆없음◆") & " · " & IO.Path.GetFileName(앱폴더))
            Catch ex As Exception
                log.AppendLine(디자인(1) & " (" & 디자인(0) & "): 예외 " & ex.Message)
            End Try
        Next

        '전과목 열목록 — 그 학년 과목 수
        Dim 전과목개수 As Integer = OutputHubForm.전과목열목록(hak, Nothing).Count
        ' This subject count becomes the denominator for the month design's page count below.
        log.AppendLine("── 전과목 학부모용 ── 그 학년 과목 " & 전과목개수 & "개")

        '전과목 문서 2가지 — 가정통신문은 한 장, 월별 한 장은 과목마다 한 장
        Dim 전과목진도 As String()() = {
            New String() {"month", "월별 한 장"},
            New String() {"letter", "가정통신문"}
        }

        For Each 디자인 In 전과목진도
            Try
                Dim 옵션 As New Dictionary(Of String, Boolean)() From {{"학부모용", True}, {"보호자칸", True}}
                ' "*" in place of a subject code asks for the all-subject version of the document.
                Dim 파일 As String = OutputHubForm.학부모진도열기(hak, ban, "1학기", "*", Nothing, 디자인(0), 옵션, Nothing)

                If 파일 = "" OrElse Not File.Exists(파일) Then
                    log.AppendLine("전과목 " & 디자인(1) & ": ◆자료 없음◆")
                    Continue For
                End If

                Dim html As String = File.ReadAllText(파일)
                Dim 앱폴더 As String = Path.Combine(Application.StartupPath, "jindott_all_" & 디자인(0) & ".html")
                Try
                    File.Copy(파일, 앱폴더, True)
                Catch
                End Try

                ' This records whether the page carries the line listing subjects that were left
                ' out for lack of data.
                Dim 빤자리 As Boolean = html.Contains("자료가 없어 뺀 과목")
                ' The letter is checked as one combined page. The month design is checked as one
                ' page per subject.
                If 디자인(0) = "letter" Then
                    '가정통신문은 전과목을 한 장으로 묶는다 — 레터헤드 하나, 확인란 하나
                    Dim 레터 As Integer = System.Text.RegularExpressions.Regex.Matches(html, "class='jn-letterhead'").Count
                    Dim 머리 As Integer = System.Text.RegularExpressions.Regex.Matches(html, "class='jn-h2'").Count
                    Dim 확인 As Integer = System.Text.RegularExpressions.Regex.Matches(html, "class='jn-confirm'").Count
                    ' Letterhead and confirmation box must each occur exactly once. A count of 2
                    ' prints as "2◆1이어야◆", while the section-header count is only shown.
                    log.AppendLine("전과목 " & 디자인(1) & ": 생성 OK · " & html.Length & "자 · 레터헤드 " & 레터 & If(레터 = 1, "(맞음)", "◆1이어야◆") & " · 과목절 " & 머리 & " · 확인란 " & 확인 & If(확인 = 1, "(맞음)", "◆1이어야◆") & " · 뺀과목줄 " & If(빤자리, "있음", "없음") & " · " & IO.Path.GetFileName(앱폴더))
                Else
                    '월별 한 장 — 과목마다 한 장
                    Dim 장수 As Integer = System.Text.RegularExpressions.Regex.Matches(html, "class='jn-title'").Count
                    ' Titles are compared with the subject count. For example, 8 titles for 9
                    ' subjects prints "8/9", and the line about skipped subjects can account for
                    ' the gap.
                    log.AppendLine("전과목 " & 디자인(1) & ": 생성 OK · " & html.Length & "자 · 과목 장 " & 장수 & "/" & 전과목개수 & " · 뺀과목줄 " & If(빤자리, "있음", "없음") & " · " & IO.Path.GetFileName(앱폴더))
                End If
            Catch ex As Exception
                log.AppendLine("전과목 " & 디자인(1) & ": 예외 " & ex.Message)
            End Try
        Next

        '전과목 통신문 HWPX
        Try
            ' A document model for the all-subject letter is built. Nothing means no model was
            ' produced, and the write is skipped.
            Dim doc = OutputHubForm.진도안내문서만들기(hak, ban, "1학기", "*", "letter", True, Nothing)
            If doc Is Nothing Then
                log.AppendLine("전과목 HWPX(통신문): ◆모델 없음◆")
            Else
                Dim 앱폴더 As String = IO.Path.Combine(Application.StartupPath, "jindott_all.hwpx")
                Dim 길 As String = DevExpress.WindowsMailClient.Win.Modules.Output.HwpxWriter.Write(doc, 앱폴더)
                ' The write counts as failed if the returned path is empty or no file exists at
                ' the target. Otherwise the file size in bytes is shown.
                log.AppendLine("전과목 HWPX(통신문): 블록 " & doc.블록들.Count & " · " & If(길 = "" OrElse Not IO.File.Exists(앱폴더), "◆쓰기 실패◆", "파일 OK " & New IO.FileInfo(앱폴더).Length & "바이트"))
            End If
        Catch ex As Exception
            log.AppendLine("전과목 HWPX(통신문): 예외 " & ex.Message)
        End Try

        '로그 파일로 남긴다
        Try
            ' Unlike the appends to outopt.log, WriteAllText replaces jindott.log on every run.
            File.WriteAllText(Path.Combine(Application.StartupPath, "jindott.log"), log.ToString(), New UTF8Encoding(True))
        Catch
        End Try
        Return log.ToString()
    End Function

#End Region

    ''' <summary>
    ''' Builds a monthly plan with one table per calendar month, rows for weeks and columns for
    ''' days. It returns the built result, and shows a preview only when owner is given.
    ''' </summary>
    Private Shared Function 월별열기(hak As Integer, ban As Integer, hakki As String, owner As Form, Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing) As String
        Try
            Dim yr As String = AppSettings.gYear
            ' With no option dictionary, every option counts as on. Otherwise a key must be
            ' present and True. For example, {"색": False} turns off colour, topics and event text.
            Dim 적용 = Function(k As String) 문서옵션 Is Nothing OrElse (문서옵션.ContainsKey(k) AndAlso 문서옵션(k))
            Dim 주제함께 = 적용("주제함께")
            Dim 행사표시 = 적용("행사표시")
            Dim 칸색표시 = 적용("색")

            ' "연간" expands to both semesters. Month titles then get a semester prefix so the two
            ' halves stay apart.
            Dim 대상들 = If(hakki = "연간", New String() {"1학기", "2학기"}, New String() {hakki})
            Dim 요일들 = New String() {"월", "화", "수", "목", "금", "토"}

            '달마다 한 조각 html — 달 순서대로 묶는다
            Dim 달조각들 As New List(Of Tuple(Of String, String))()

            For Each 대상 In 대상들
                Dim 주들 = YearGridDbReader.ReadWeeks(hak, ban, 대상, yr, "")
                ' A semester with no weeks produces no months and is skipped.
                If 주들 Is Nothing OrElse 주들.Count = 0 Then Continue For

                '진도표에서 차시·주제를 찾아 쓴다
                Dim 진도맵 = OutputHubForm.진도찾기맵(hak, ban, 대상, yr)

                '주 묶음을 연·월로 모으기
                Dim 달묶음들 As New List(Of Tuple(Of Integer, Integer, List(Of YearGridWeek)))()
                For Each w In 주들
                    ' Weeks without valid dates are skipped. The month comes from the first date,
                    ' so a week that crosses a month boundary is filed whole under its starting
                    ' month.
                    If Not w.DatesValid Then Continue For
                    Dim 해 = w.Dates(0).Year
                    Dim 달 = w.Dates(0).Month
                    ' Groups are found by a linear search and added when first seen, so months
                    ' keep the order in which their weeks arrive.
                    Dim 묶음 = 달묶음들.FirstOrDefault(Function(x) x.Item1 = 해 AndAlso x.Item2 = 달)
                    If 묶음 Is Nothing Then
                        묶음 = Tuple.Create(해, 달, New List(Of YearGridWeek)())
                        달묶음들.Add(묶음)
                    End If
                    묶음.Item3.Add(w)
                Next

                For Each tp In 달묶음들
                    ' 요일 칸 — 토요일에 수업이 있으면 토를 넣고, 없으면 월~금만
                    Dim 표칸 = False
                    For Each wk In tp.Item3
                        For 열번호 = 0 To 9
                            If (If(wk.Cells(5, 열번호), "")).Trim() <> "" Then
                                표칸 = True
                                Exit For
                            End If
                        Next
                        If 표칸 Then Exit For
                    Next
                    Dim 요일수 = If(표칸, 6, 5)
                    Dim 요일목록 As New List(Of String)()
                    Dim 너비목록 As New List(Of Integer)()
                    For n = 0 To 요일수 - 1
                        요일목록.Add(요일들(n))
                        너비목록.Add(210)
                    Next

                    ' The sheet gets one 210-wide column per day.
                    Dim sheet = 표만들기(요일목록.ToArray(), 너비목록.ToArray())
                    For Each wk In tp.Item3
                        ' Each week in the month adds one sheet row.
                        sheet.RowCount += 1
                        Dim r = sheet.RowCount - 1
                        For di = 0 To 요일수 - 1
                            Dim 날짜문 As String = wk.Dates(di).Day & "일"
                            Dim 칸이름 As String = ""
                            Dim 진도줄 As New List(Of String)()
                            For cc = 0 To 9
                                Dim v As String = (If(wk.Cells(di, cc), "")).Trim()
                                If v = "" Then Continue For
                                Dim t As String = (If(wk.Tags(di, cc), ""))
                                ' Holiday, vacation and event-day cells are not listed as periods.
                                ' The first one found only sets the cell's tag.
                                If t = "holiday" OrElse t = "vacation" OrElse t = "eventday" Then
                                    If 칸이름 = "" Then 칸이름 = t
                                    Continue For
                                End If
                                ' 주제함께면 진도표의 그 차시를 찾아 쓴다
                                Dim 진도행 As DevExpress.WindowsMailClient.Win.Modules.Tallall.진도행 = Nothing
                                If 주제함께 Then
                                    ' The lookup key is the date plus the 1-based period. For
                                    ' example, period index 2 gives a key ending in "_3".
                                    Dim 칸열쇠 As String = wk.Dates(di).ToString("yyyyMMdd") & "_" & (cc + 1)
                                    진도맵.TryGetValue(칸열쇠, 진도행)
                                End If
                                진도줄.Add((cc + 1) & ". " & 줄임(칸글(v, 진도행), 22))
                                ' Because 칸이름 is only set while empty, the first tagged cell in
                                ' period order decides the cell's colour.
                                If 칸이름 = "" AndAlso (t = "event" OrElse t = "fixed" OrElse t = "jeondam" OrElse t = "bigyo") Then 칸이름 = t
                            Next
                            ' For holiday-type days, the text of every cell with that same tag is
                            ' joined without a separator and placed after the day number.
                            If 행사표시 AndAlso (칸이름 = "holiday" OrElse 칸이름 = "vacation" OrElse 칸이름 = "eventday") Then
                                Dim 텍스트모음 As New System.Text.StringBuilder()
                                For cc = 0 To 9
                                    Dim bt As String = If(wk.Tags(di, cc), "")
                                    If bt = 칸이름 Then
                                        텍스트모음.Append((If(wk.Cells(di, cc), "")).Trim())
                                    End If
                                Next
                                Dim 같날추가 As String = 텍스트모음.ToString().Trim()
                                If 같날추가 <> "" Then 날짜문 &= "  " & 같날추가
                            End If

                            Dim 칸내용 As String = 날짜문
                            ' "¶" marks line breaks inside the cell. It is turned into <br> once
                            ' the table fragment text is built.
                            If 진도줄.Count > 0 Then 칸내용 &= "¶" & String.Join("¶", 진도줄)
                            sheet.Cells(r, di).Value = 칸내용
                            sheet.Cells(r, di).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Top
                            ' The colour follows 칸이름, so an untagged day passes an empty tag.
                            If 칸색표시 Then 칸색(sheet.Cells(r, di), 칸이름)
                        Next
                    Next

                    Dim 달제목 As String = tp.Item1 & "년 " & tp.Item2 & "월"
                    ' The semester prefix is added only when both semesters are in the output.
                    If 대상들.Length > 1 Then 달제목 = 대상 & " · " & 달제목
                    Dim 달칼 As String = SpreadHtmlBuilder.TableFragment(sheet).Replace("¶", "<br>")
                    ' An empty fragment is left out, so it never becomes an empty month section.
                    If 달칼 <> "" Then 달조각들.Add(Tuple.Create(달제목, 달칼))
                Next
            Next

            If 달조각들.Count = 0 Then
                ' The message is shown only with an owner and when not in quiet mode. Silent
                ' callers just get "".
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "월별로 뽑을 자료가 없습니다." & vbCrLf & "연간시간표에 그 학년·반 배치가 있어야 합니다.", "출력")
                Return ""
            End If

            Dim 길 As String = IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_진도표_월별.html")
            Dim html As String = SpreadHtmlBuilder.BuildManyFromFragments(달조각들, hak & "학년 " & AppSettings.반라벨(ban) & " 월별 지도 계획", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도   ·   " & hakki, 길, "")

            ' Without an owner, as in the verification runs, the result is returned and no window
            ' opens.
            If html = "" OrElse owner Is Nothing Then Return html

            ' The preview window is tagged with kind, grade and class, alongside the HWP and Word
            ' hooks attached by 한글워드붙이기.
            Dim 창 = New OutputPreviewForm()
            창.Setup(hak & "학년 " & AppSettings.반라벨(ban) & " 월별 지도 계획", html, "")
            한글워드붙이기(창, html, String.Format("{0}학년 월별 지도 계획", hak), True)
            창.DocKind = "jindomonth"
            창.DocGrade = hak
            창.DocBan = ban
            창.Show(owner)
            Return html
        Catch
            ' Any exception returns "", the same as having no data.
            Return ""
        End Try
    End Function

    ' 시수표 폼으로 미리보기를 만들고, 미리보기 창이 닫힐 때까지 그 폼을 쓴다
    Private Shared Function 시수표열기(hak As Integer, ban As Integer, 양식 As String, owner As Form) As String
        ' 시 is tracked so Finally can dispose the form on every early return or failure.
        Dim 시 As SisupyoForm = Nothing
        Try
            시 = New SisupyoForm()
            시.RebuildFor(hak, ban)
            ' A Nothing format is treated as "1". The same default is repeated for the window and
            ' the export settings.
            Dim html As String = 시.BuildPreviewForVerify(If(양식, "1"))

            If html = "" Then
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "시수표를 만들 자료가 없습니다.", "출력")
                Return ""
            End If
            ' Without an owner the HTML is returned, and Finally disposes the form.
            If owner Is Nothing Then Return html

            Dim 앱폴더 As String = AppSettings.GetBasePath()
            Dim 시표뺀이 = 시.HakjaSiganForExport
            Dim 폼 As SisupyoForm = 시
            Dim 창 = New OutputPreviewForm()
            창.Setup(hak & "학년 " & ban & "반 시수표", html, If(양식, "1"))
            창.DocKind = "sisupyo"
            창.DocGrade = hak
            창.DocBan = ban
            창.MakeHtml = Function(nb As String) 폼.BuildPreviewForVerify(nb)
            Dim 내보내기 As New SisupyoExport With {.Form = 폼, .SchoolName = 앱폴더, .Year = 시표뺀이,
                .Settings = New SisupyoSettings With {.FirstSheet = hak, .SecondSheet = ban, .OutputName = If(양식, "1")}}
            창.MakeHwp = AddressOf 내보내기.ExportToHwp
            창.MakeDocx = AddressOf 내보내기.ExportToDocx
            ' The export object is notified when the preview closes.
            AddHandler 창.FormClosed, AddressOf 내보내기.OnFormClosed
            창.Show(owner)
            시 = Nothing

            ' 시 was cleared above, so Finally leaves the form alive while the preview uses it.
            Return html
        Catch
            Return ""
        Finally
            Try
                ' Errors during dispose are ignored, so they cannot replace the result.
                If 시 IsNot Nothing Then 시.Dispose()
            Catch
            End Try
        End Try
    End Function

#Region "학부모 안내문 검증"

    ' ──────────────────────────────────────────────────────────────
    '  [안내문 산출물] — 학사 디자인 전부 한 벌씩(순서대로) + 학교행사 디자인 한 벌씩 +
    '  학년행사 디자인 한 벌씩. 결과는 noticett.log 에 남긴다.
    ' ──────────────────────────────────────────────────────────────
    Public Shared Function RunNoticeTest(hak As Integer) As String
        Dim log As New System.Text.StringBuilder()
        ' The three groups run in order: every 학사 design, then every event design for the school,
        ' then the same event designs for the grade. Each run is logged separately.
        log.AppendLine("── 학부모 안내문 15종 ── " & DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") & "  학년=" & hak)

        '학사 — 목록 순서대로
        For Each p In 학사디자인목록
            Try
                Dim opts As New Dictionary(Of String, Boolean)() From {{"쉬는날", True}, {"행사", True}, {"보호자칸", True}}
                ' 안내검증한줄 turns each result into one line, given the group name, the design pair,
                ' the file and the expected "hk-" marker.
                Dim f As String = OutputHubForm.학사일정안내열기(hak, Nothing, p(0), opts)
                log.AppendLine(안내검증한줄("학사", p, f, "hk-" & p(0)))
            Catch ex As Exception
                log.AppendLine("학사 " & p(1) & " (" & p(0) & "): 예외 " & ex.Message)
            End Try
        Next

        '학교행사 — 같은 양식에 행사 모음만 달리
        For Each p In 행사디자인목록
            Try
                Dim opts As New Dictionary(Of String, Boolean)() From {{"학년행사", False}, {"대상", True}, {"보호자칸", True}}
                ' School events pass grade 0 with the grade flag False. The grade run below passes
                ' hak with True, and both runs expect the "hs-" marker.
                Dim f As String = OutputHubForm.행사안내열기(0, False, Nothing, p(0), opts)
                log.AppendLine(안내검증한줄("학교행사", p, f, "hs-" & p(0)))
            Catch ex As Exception
                log.AppendLine("학교행사 " & p(1) & " (" & p(0) & "): 예외 " & ex.Message)
            End Try
        Next

        '학년행사 — 대상 학년
        For Each p In 행사디자인목록
            Try
                Dim opts As New Dictionary(Of String, Boolean)() From {{"학년행사", True}, {"대상", True}, {"보호자칸", True}}
                Dim f As String = OutputHubForm.행사안내열기(hak, True, Nothing, p(0), opts)
                log.AppendLine(안내검증한줄("학년행사", p, f, "hs-" & p(0)))
            Catch ex As Exception
                log.AppendLine("학년행사 " & p(1) & " (" & p(0) & "): 예외 " & ex.Message)
            End Try
        Next

        Try
            ' noticett.log is replaced on each run. A failed write is ignored.
            File.WriteAllText(Path.Combine(Application.StartupPath, "noticett.log"), log.ToString(), New System.Text.UTF8Encoding(True))
        Catch
        End Try
        Return log.ToString()
    End Function

#End Region

End Class
End Namespace
