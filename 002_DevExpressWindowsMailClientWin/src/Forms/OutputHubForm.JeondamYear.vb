Imports System.IO
Imports System.Text
Imports FarPoint.Win.Spread
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

Namespace Forms
    Partial Public Class OutputHubForm
        Inherits EduXtraForm

        ''' <summary>
        ''' 전담 연간(주별) 시간표를 출력 HTML 로 만든다 — 미리보기.
        ''' 행 = 주, 열 = 요일(월~금, 토가 든 주가 있으면 토까지) × 교시 1..N, 칸마다 그 주·시간에 든 과목.
        ''' 교사가 "" 이면 자료가 가장 긴 선생님.
        ''' </summary>
        Private Shared Function 전담연간열기(교사 As String, hakki As String,
                                        owner As Form) As String
            Try
                Dim 교사이름 As String = (If(교사, "")).Trim()
                Dim 있음 As Boolean = (교사이름 <> "")
                Dim blob As String = ""
                For Each t In YearTimetableForm.Load전담연간Blob목록()
                    If 있음 Then
                        If t.Item1 = 교사이름 Then blob = t.Item2 : Exit For
                    Else
                        ' "" 이면 자료(blob)가 가장 긴 선생님 하나
                        If t.Item2.Length > blob.Length Then
                            교사이름 = t.Item1
                            blob = t.Item2
                        End If
                    End If
                Next
                If blob = "" Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then _
                        EduMsg.Show(owner, "그 선생님의 전담 연간시간표가 없습니다.", "출력")
                    Return ""
                End If

                Dim 주묶음 As List(Of WeeklyPlanData) = WeeklyPlanService.ParseAllWeeks(blob)
                If 주묶음 Is Nothing OrElse 주묶음.Count = 0 Then Return ""

                ' 행: 주 마다 한 줄. 열: 요일 × [1..최대교시].
                ' 최대 교시 = 실제로 든 칸 중에 가장 큰 교시. 없으면 6.
                Dim 최대교시 As Integer = 0
                For Each w In 주묶음
                    For Each ls In w.Lessons
                        If ls IsNot Nothing AndAlso Not ls.IsEmpty Then
                            최대교시 = Math.Max(최대교시, ls.Period)
                        End If
                    Next
                Next
                If 최대교시 = 0 Then 최대교시 = 6
                Dim DN() As String = {"월", "화", "수", "목", "금", "토"}
                ' 토요일은 실제로 든 주가 있을 때만.
                Dim 토요일사용 As Boolean = False
                For Each w In 주묶음
                    For Each ls In w.Lessons
                        If ls IsNot Nothing AndAlso Not ls.IsEmpty AndAlso ls.DayIndex = 5 Then
                            토요일사용 = True : Exit For
                        End If
                    Next
                    If 토요일사용 Then Exit For
                Next
                Dim 요일수 As Integer = If(토요일사용, 6, 5)

                Dim sv As New SheetView()
                sv.ColumnCount = 2 + 요일수 * 최대교시        ' 주, 기간 + 요일×교시 칸
                sv.RowCount = 2                               ' 머리 2줄(요일·교시)
                sv.Columns(0).Width = 46 : sv.Columns(1).Width = 110
                sv.Cells(0, 0).Value = "주" : sv.Cells(0, 1).Value = "기간"
                Dim k As Integer = 2
                For d = 0 To 요일수 - 1
                    For p = 1 To 최대교시
                        sv.Columns(k).Width = 58
                        ' 첫 교시 칸에만 요일을 적는다.
                        sv.Cells(0, k).Value = If(p = 1, DN(d), "")
                        sv.Cells(1, k).Value = p.ToString()
                        k += 1
                    Next
                Next
                ' 머리 배경 (52,96,148 / 흰 글자 9pt)
                For rr = 0 To 1
                    For cc = 0 To sv.ColumnCount - 1
                        sv.Cells(rr, cc).BackColor = Color.FromArgb(52, 96, 148)
                        sv.Cells(rr, cc).ForeColor = Color.White
                        sv.Cells(rr, cc).Font = New Font("맑은 고딕", 9, FontStyle.Bold)
                        sv.Cells(rr, cc).HorizontalAlignment = CellHorizontalAlignment.Center
                    Next
                Next

                Dim 행수 As Integer = 0
                For Each w In 주묶음
                    행수 += 1
                    Dim r As Integer = sv.RowCount
                    sv.RowCount += 1
                    sv.Cells(r, 0).Value = 행수.ToString()
                    sv.Cells(r, 1).Value = (If(w.StartMd, "")).Trim()
                    sv.Cells(r, 0).HorizontalAlignment = CellHorizontalAlignment.Center
                    sv.Cells(r, 1).HorizontalAlignment = CellHorizontalAlignment.Center
                    For Each ls In w.Lessons
                        If ls Is Nothing OrElse ls.IsEmpty Then Continue For
                        If ls.DayIndex < 0 OrElse ls.DayIndex >= 요일수 Then Continue For
                        If ls.Period < 1 OrElse ls.Period > 최대교시 Then Continue For
                        Dim c As Integer = 2 + ls.DayIndex * 최대교시 + (ls.Period - 1)
                        If c >= sv.ColumnCount Then Continue For
                        sv.Cells(r, c).Value = (If(ls.SubjectCode, "")).Trim()
                        sv.Cells(r, c).HorizontalAlignment = CellHorizontalAlignment.Center
                        sv.Cells(r, c).BackColor = AppSettings.ClrJeondamRowBg
                        sv.Cells(r, c).ForeColor = AppSettings.ClrJeondamRowFg
                    Next
                Next

                Dim 히트 As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_전담연간.html")
                Dim Html As String = SpreadHtmlBuilder.Build(sv,
                    "전담 " & 교사이름 & " 선생님 연간시간표",
                    AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도   ·   " & hakki &
                    "   ·   " & CStr(주묶음.Count) & "주 · 최대 " & CStr(최대교시) & "교시",
                    히트, "", "", False)
                If Html = "" OrElse owner Is Nothing Then Return Html

                Dim frm As New OutputPreviewForm()
                frm.Setup("전담 " & 교사이름 & " 선생님 연간시간표", Html, "")
                frm.DocKind = "jeondamyear"
                frm.DocGrade = 0 : frm.DocBan = 0
                frm.Show(owner)
                Return Html
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>문서옵션에서 칸 하나가 "넣으라" 인지 본다. 옵션에 키가 없으면 기본=켬.</summary>
        Private Shared Function 칸넣나(문서옵션 As Dictionary(Of String, Boolean),
                                      이름 As String) As Boolean
            If 문서옵션 Is Nothing OrElse Not 문서옵션.ContainsKey(이름) Then Return True
            Return 문서옵션(이름)
        End Function

        ''' <summary>문서옵션에서 칸 하나가 "넣으라" 인지 본다. 옵션에 키가 없으면 기본=끔.</summary>
        Private Shared Function 칸넣나끔기본(문서옵션 As Dictionary(Of String, Boolean),
                                           이름 As String) As Boolean
            If 문서옵션 Is Nothing OrElse Not 문서옵션.ContainsKey(이름) Then Return False
            Return 문서옵션(이름)
        End Function

        ''' <summary>
        ''' 진도표의 주제 칸 글 한 칸을 보기 좋게 다듬는다.
        ''' 맨 뒤 "(페이지 범위)" 와 "(담당:…)" 꼬리를 떼어 낸다.
        ''' </summary>
        Private Shared Function 주제다듬기(s As String) As String
            Dim t As String = (If(s, "")).Trim()
            If t = "" Then Return ""
            ' 맨 뒤 "(숫자/숫자)" — 페이지 범위 꼬리 — 뗀다.
            t = System.Text.RegularExpressions.Regex.Replace(
                t, "\s*\(\s*\d+\s*[/\-~]\s*\d+\s*\)\s*$", "")
            ' "(담당:…)" 꼬리는 안내에서 뺀다.
            t = System.Text.RegularExpressions.Regex.Replace(
                t, "\s*[\(（]\s*담당\s*[:：][^\)）]*[\)）]\s*", " ")
            ' 떼고 나니 두 칸 비는 수가 있다 — 붙여 놓는다.
            t = System.Text.RegularExpressions.Regex.Replace(t, "\s{2,}", " ")
            Return t.Trim()
        End Function

        ''' <summary>
        ''' 한 과목의 진도행 묶음을 "주" 로 모은다.
        ''' 주마다: 주번호, 차시수, 기간, 시작·끝 날짜, 단원(첫 값 하나), 주제(중복 뺌).
        ''' </summary>
        Friend Shared Function 주묶음만들기(rows As List(Of 진도행),
                                       과목코드 As String) As List(Of JindoNoticeHtml.주묶음)
            Dim 묶음들 As New List(Of JindoNoticeHtml.주묶음)()
            If rows Is Nothing OrElse rows.Count = 0 Then Return 묶음들

            ' 창체 계열 과목(창자동봉진안환독인학종)은 단원칸과 학습내용을 쓴다.
            ' 그 밖의 과목은 소주제(비면 대주제)와 학습주제.
            Dim 단원만 As Boolean = "창자동봉진안환독인학종".Contains(과목코드)

            For Each 주그룹 In rows.Where(Function(r) r IsNot Nothing).GroupBy(Function(r) r.주).OrderBy(Function(g2) g2.Key)
                Dim 주행들 = 주그룹.ToList()
                Dim 묶음 As New JindoNoticeHtml.주묶음() With {.주 = 주그룹.Key, .차시수 = 주행들.Count}

                ' 기간 — 첫 기간 칸.
                Dim 기간원본 As String = ""
                For Each r In 주행들
                    Dim 기간s As String = (If(단원만, If(r.기간, ""), If(r.기간, ""))).Trim()
                    If 기간s <> "" Then 기간원본 = 기간s : Exit For
                Next
                묶음.기간 = 기간원본.Replace("- ", " ~ ").Replace("-", " ~ ").Replace("  ", " ").Trim()

                ' 시작·끝 날짜.
                Dim 날짜들 As List(Of Date) = 주행들.Where(Function(r) r.날짜값 <> Date.MinValue).
                                                  Select(Function(r) r.날짜값).
                                                  OrderBy(Function(x) x).ToList()
                If 날짜들.Count > 0 Then
                    묶음.시작 = 날짜들(0)
                    묶음.끝 = 날짜들(날짜들.Count - 1)
                End If

                ' 단원칸 — 첫 값 하나만.
                For Each r In 주행들
                    Dim 단원s As String = (If(단원만, If(r.단원, ""), If((If(r.소주제, "")).Trim() <> "", r.소주제, r.대주제))).Trim()
                    If 단원s <> "" Then 묶음.단원 = 단원s : Exit For
                Next

                ' 주제칸 — 같은 주에 같은 주제는 한 번만.
                Dim 본 As New HashSet(Of String)()
                For Each r In 주행들
                    Dim 주제s As String = 주제다듬기(If(단원만, r.학습내용, r.학습주제))
                    If 주제s = "" OrElse Not 본.Add(주제s) Then Continue For
                    묶음.주제들.Add(주제s)
                Next

                묶음들.Add(묶음)
            Next
            Return 묶음들
        End Function

        ''' <summary>학부모 진도 안내 — 그 학년·반 학기(연간이면 1·2학기) 진도를 주별로 묶어 HTML 로 만들고 미리보기 창을 연다.
        ''' 과목코드 "*" 는 전과목. 전과목에 디자인 "letter" 면 과목마다 한 절로 이어 한 장으로 만든다.</summary>
        Private Shared Function 학부모진도열기(hak As Integer, ban As Integer,
                                          hakki As String, 과목코드 As String,
                                          owner As Form, Optional 디자인 As String = "",
                                          Optional 문서옵션 As Dictionary(Of String, Boolean) = Nothing,
                                          Optional 옵션 As 출력옵션 = Nothing) As String
            Try
                Dim year As String = AppSettings.gYear
                Dim 전과목 As Boolean = (과목코드 = "*")
                ' 디자인이 비면 "month"
                Dim 디이 As String = (If(디자인, "")).Trim()
                If 디이 = "" Then 디이 = "month"
                ' "행사 적용학년" 추가출력이 켜지면 칸에도 적용학년을 더한다
                Dim 적용학년 As Boolean = 칸넣나(문서옵션, 행사_적용학년_추가출력)
                ' 연간은 1학기·2학기 둘, 그 밖은 그 학기 하나
                Dim 학기들() As String = If(hakki = "연간", New String() {"1학기", "2학기"}, New String() {hakki})

                ' 전과목이면 그 학년의 과목 목록 — 아니면 본 과목 하나.
                Dim 과목들 As List(Of String())
                If 전과목 Then
                    과목들 = 전과목열목록(hak, 옵션)
                Else
                    과목들 = New List(Of String())({New String() {과목코드, 과목이름(hak, 과목코드)}})
                End If

                Dim 절들 As New List(Of String)()
                ' 전과목 묶음에서 어느 학기에도 진도가 없는 과목 — 안내 끝에 이름을 적는다.
                Dim 없는과목 As New List(Of String)()
                ' 전과목 "letter" 묶음 — 과목(·학기)마다 한 절
                Dim 편지절들 As New List(Of Tuple(Of String, List(Of JindoNoticeHtml.주묶음)))()
                For Each 과목 As String() In 과목들             ' {과목코드, 표시이름}
                    Dim 들었나 As Boolean = False
                    For Each 학기 In 학기들
                        Dim rows = DevExpress.WindowsMailClient.Win.Modules.Tallall.JindoRowProvider.Build(hak, ban, 학기, year, 과목(0))
                        If rows Is Nothing OrElse rows.Count = 0 Then Continue For
                        Dim 묶음들 = 주묶음만들기(rows, 과목(0))
                        If 묶음들.Count = 0 Then Continue For
                        들었나 = True
                        If 전과목 AndAlso 디이 = "letter" Then
                            편지절들.Add(Tuple.Create(과목(1) & If(학기들.Length > 1, " · " & 학기, ""), 묶음들))
                        Else
                            Dim html As String = DevExpress.WindowsMailClient.Win.Modules.Output.JindoNoticeHtml.Build(
                                    묶음들, 디이, AppSettings.gSchool, AppSettings.gYear, 학기, hak, AppSettings.반라벨(ban), AppSettings.gTeacher, 과목(1), 적용학년)
                            If html <> "" Then 절들.Add(html)
                        End If
                    Next
                    If 전과목 AndAlso Not 들었나 Then 없는과목.Add(과목(1))
                Next
                ' letter 묶음 — 과목마다 한 절로 이어 한 장이 된다
                If 편지절들.Count > 0 Then
                    Dim w As String = DevExpress.WindowsMailClient.Win.Modules.Output.JindoNoticeHtml.BuildLetterMulti(편지절들, AppSettings.gSchool, AppSettings.gYear, hakki, hak, AppSettings.반라벨(ban), AppSettings.gTeacher, 적용학년)
                    If w <> "" Then 절들.Add(w)
                End If
                If 절들.Count = 0 Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then _
                        EduMsg.Show(owner, "뽑을 자료가 없습니다." & vbCrLf &
                            "연간시간표에 그 학년·반 배치가 있어야 합니다.", "출력")
                    Return ""
                End If
                ' 뽑지 못한 과목 — 마지막 절의 닫는 태그 앞에 적는다
                If 없는과목.Count > 0 Then
                    Dim 앞 As String = 절들.Item(절들.Count - 1)
                    Dim 기록 As String = "<p class='jn-foot'>자료가 없어 뺀 과목: " & String.Join(", ", 없는과목) & "</p>"
                    Dim 재 As Integer = 앞.LastIndexOf("</div></div>")
                    If 재 >= 0 Then 절들.Item(절들.Count - 1) = 앞.Insert(재, 기록)
                End If

                Dim 과목제목 As String = If(전과목, "전과목", 과목이름(hak, 과목코드))
                Dim 제목 As String = hak & "학년 " & AppSettings.반라벨(ban) & " " & 과목제목 & " 학습 안내"

                Dim page As String = DevExpress.WindowsMailClient.Win.Modules.Output.JindoNoticeHtml.BuildPage(절들, 제목)

                Dim histPath As String = Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "출력_진도표안내_" & If(전과목, "전과목", 과목코드) & ".html")
                Try
                    Directory.CreateDirectory(Path.GetDirectoryName(histPath))
                    File.WriteAllText(histPath, page, New UTF8Encoding(True))
                Catch
                    Return ""
                End Try

                If owner Is Nothing Then Return histPath

                ' 출력창은 OutputPreviewForm으로 — 한글로·워드로 보내기 둘 다 된다
                Dim frm As New OutputPreviewForm()
                frm.Setup(제목, histPath, "")
                frm.DocKind = "jindonotice"
                frm.DocGrade = hak
                frm.DocBan = ban
                Dim 안내 As New GuideExportContext(Nothing) With {.Title = 디이, .IncludeHeader = 칸넣나(문서옵션, "보호자칸"),
                    .FilePath = 제목, .DisplayName = histPath, .Preview = frm,
                    .Schedule = New ParentProgressArgs(Nothing) With {.Grade = hak, .ClassNumber = ban, .Subject = hakki, .Title = 과목코드, .Options = 옵션}}
                frm.MakeHwp = AddressOf 안내.OpenWithHwpx
                frm.MakeDocx = AddressOf 안내.WriteGuideFile
                frm.Show(owner)
                Return histPath
            Catch
                Return ""
            End Try
        End Function

        ' 행사 상세표 칼럼을 켜고 끄는 문서옵션 키 (출력 허브 맛보기 칸 이름과 같다).
        Private Const 행사_적용학년_추가출력 As String = "적용학년"
        Private Const 행사_시간 As String = "시간"
        Private Const 행사_과목 As String = "적용과목"
        Private Const 행사_주제 As String = "학습주제"
        Private Const 행사_관련영역 As String = "관련영역"
        Private Const 행사_업무 As String = "업무부서"
        Private Const 행사_비고 As String = "비고"

        ''' <summary>행사 상세표의 칼럼 묶음. 문서옵션에서 끈 칸은 뺀다.</summary>
        Private Shared Sub 행사열고르기(문서옵션 As Dictionary(Of String, Boolean),
                                   ByRef cols As List(Of String), ByRef widths As List(Of Integer),
                                   Optional 적용학년 As Boolean = False)
            ' 칼럼 이름과 폭을 나란히 채운다.
            cols = New List(Of String)({"날짜", "요일", "행사명"}) : widths = New List(Of Integer)({96, 46, 220})
            If 적용학년 Then cols.Add("적용학년") : widths.Add(110)
            If 칸넣나(문서옵션, 행사_시간) Then cols.Add("시작시간") : widths.Add(76) : cols.Add("종료시간") : widths.Add(76)
            If 칸넣나(문서옵션, 행사_과목) Then cols.Add("적용과목") : widths.Add(96)
            If 칸넣나(문서옵션, 행사_주제) Then cols.Add("학습주제") : widths.Add(260)
            If 칸넣나(문서옵션, 행사_관련영역) Then cols.Add("관련영역1") : widths.Add(120) : cols.Add("관련영역2") : widths.Add(120)
            If 칸넣나(문서옵션, 행사_업무) Then cols.Add("업무부서") : widths.Add(110)
            If 칸넣나(문서옵션, 행사_비고) Then cols.Add("비고") : widths.Add(140)
        End Sub

    End Class
End Namespace
