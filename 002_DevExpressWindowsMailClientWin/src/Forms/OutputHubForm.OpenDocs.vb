' Opens printable school documents from the output hub. Each opener builds HTML, either directly
' or from a document model, writes it to a file and shows it in an OutputPreviewForm. The form's
' MakeHwp, MakeDocx and MakeDoc callbacks rebuild or convert the document each time one of them is
' called. When owner is Nothing, no window or message is shown, and the opener returns a path, the
' HTML itself or "" so it can run without UI; _조용히 also silences message boxes. 전과목열목록 and
' 전과목매트릭스조각 build an all-subject weekly table as an HTML fragment through a FarPoint SheetView.
Imports DevExpress.WindowsMailClient.Win.Utils
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports Microsoft.Win32

Namespace Forms
    Partial Public Class OutputHubForm
        Inherits EduXtraForm

        ' ▣ 증배·감축 운영계획 만들기 (초안 있으면 거기서 뽑는다)
        Private Shared Function 증배감축열기(hak As Integer, ban As Integer, hakki As String,
                 과목코드 As String, owner As Form,
                 Optional 초안 As Dictionary(Of String, JeungBaeDoc.초안단원) = Nothing) As String
            ' The whole body is guarded, so a failure while building or writing shows the
            ' exception message (unless silenced) and returns "", the value every caller treats as
            ' failure.
            Try
                ' An empty subject code is rejected before anything is built; with no owner, it
                ' returns "" without a message.
                If 과목코드 = "" Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "과목을 먼저 고르십시오.", "출력")
                    Return ""
                End If
                Dim 과목 = 과목이름(hak, 과목코드)
                ' The lambda captures every input so each preview callback can build a fresh
                ' document; True passes the compact 지면규격, False passes Nothing, and 초안 is passed
                ' along with a flag saying whether a draft was given.
                Dim 만들기 = Function(한장 As Boolean) JeungBaeDoc.Build(hak, ban, hakki, AppSettings.gYear, 과목, 과목코드,
                                                             If(한장, EduDocStyle.지면규격.콤팩트(), Nothing), 초안, 초안 IsNot Nothing)
                ' The compact page layout is used exactly when a draft dictionary was supplied.
                Dim doc = 만들기(초안 IsNot Nothing)
                If doc Is Nothing Then Return ""
                ' The file goes under the base path's 프로그램자료\Temp folder and is named by grade and
                ' class, so reopening the same grade and class overwrites the earlier file.
                Dim htmlPath = DocModelHtml.Write(doc, 과목 & "과 교육과정재구성(증배/감축) 운영계획",
                    System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp",
                                           $"출력_증배감축_{hak}_{ban}.html"))
                If htmlPath = "" Then Return ""
                ' Without an owner only the path is returned and no preview is created.
                If owner Is Nothing Then Return htmlPath
                Dim pv = New OutputPreviewForm
                pv.Setup($"{hak}학년 {과목} 교육과정재구성(증배/감축) 운영계획", htmlPath, "")
                Dim 파일머리 As String = $"{hak}학년 {과목} 재구성(증배감축) 운영계획"
                ' The null-conditional call makes the callback yield Nothing instead of throwing
                ' when a rebuild returns no document.
                pv.MakeHwp = Function(p) 만들기(초안 IsNot Nothing)?.MakeHwpxFile(p, 파일머리)
                pv.MakeDocx = Function(p) 만들기(초안 IsNot Nothing)?.MakeDocxFile(p, 파일머리)
                pv.Show(owner)
                Return htmlPath
            Catch ex As Exception
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "만들다 문제가 생겼습니다: " & ex.Message, "출력")
                Return ""
            End Try
        End Function

        ' ▣ 시간 운영 계획 만들기 (시간배당기준표+연간시간표 → 운영계획 표)
        Private Shared Function 시간운영계획열기(hak As Integer, ban As Integer, owner As Form) As String
            Try
                ' An empty string from the builder means there is no time-allotment or yearly
                ' timetable data.
                Dim htmlText As String = TimePlanHtmlBuilder.Build(hak, ban)
                If htmlText = "" Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "시간배당이나 연간시간표 자료가 아직 없습니다.", "출력")
                    Return ""
                End If
                ' Unlike 증배감축열기, the no-owner result here is the HTML text itself, not a file
                ' path.
                If owner Is Nothing Then Return htmlText
                Dim path As String = System.IO.Path.Combine(
                    System.IO.Path.GetTempPath(), $"easyedu_timeplan_{hak}_{ban}.html")
                ' UTF8Encoding(True) writes a byte-order mark at the start of the temp file.
                System.IO.File.WriteAllText(path, htmlText, New System.Text.UTF8Encoding(True))
                Dim pv = New OutputPreviewForm
                pv.Setup($"{hak}학년 교육과정 시간 운영 계획", path, "")
                한글워드붙이기(pv, htmlText, $"{hak}학년 교육과정 시간 운영 계획")
                pv.Show(owner)
                ' When a window is shown, the fixed tag "timeplan" is returned instead of a path.
                Return "timeplan"
            Catch ex As Exception
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "만들다 문제가 생겼습니다: " & ex.Message, "출력")
                Return ""
            End Try
        End Function

        ' ▣ 지면 설정(여백좁게·한장맞춤) 읽기. 없으면 둘 다 켬.
        Private Shared Function 지면읽기() As EduDocStyle.지면규격
            ' Both flags start True, so a missing key, a missing value or a registry error leaves
            ' both options on.
            Dim 여백좁게 As Boolean = True
            Dim 한장맞춤 As Boolean = True
            ' Registry errors are swallowed so the defaults stand.
            Try
                Using key As RegistryKey = Registry.CurrentUser.OpenSubKey(문서옵션키("지면"))
                    ' Each value is compared as a string to "1": a stored "0" or any other value
                    ' turns that option off, and a missing value counts as "1".
                    If key IsNot Nothing Then
                        여백좁게 = CStr(If(key.GetValue("여백좁게"), "1")) = "1"
                        한장맞춤 = CStr(If(key.GetValue("한장맞춤"), "1")) = "1"
                    End If
                End Using
            Catch
            End Try
            ' The two flags are combined by 고르기 into one page-layout value.
            Return EduDocStyle.지면규격.고르기(여백좁게, 한장맞춤)
        End Function

        ' ▣ 한 덩이 HTML을 출력창에 올리기. 시간배당·연간시간표 같은 "덩이" 문서용.
        Private Shared Function 표준HTML열기(html As String, title As String,
                 tmpName As String, owner As Form, 없음말 As String) As String
            Try
                ' An empty HTML block shows the caller's own no-data message 없음말.
                If html = "" Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, 없음말, "출력")
                    Return ""
                End If
                ' Without an owner the HTML is returned unchanged and no file is written.
                If owner Is Nothing Then Return html
                Dim path As String = System.IO.Path.Combine(
                    System.IO.Path.GetTempPath(), $"easyedu_{tmpName}.html")
                System.IO.File.WriteAllText(path, html, New System.Text.UTF8Encoding(True))
                Dim pv = New OutputPreviewForm
                pv.Setup(title, path, "")
                한글워드붙이기(pv, html, title)
                pv.Show(owner)
                ' On success tmpName is returned as the result tag.
                Return tmpName
            Catch ex As Exception
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "만들다 문제가 생겼습니다: " & ex.Message, "출력")
                Return ""
            End Try
        End Function

        ' ▣ 학사일정 표준 만들기 — 학년별 학사일정(학년+공통) 또는 학교급 전체 학사일정(공통+고유).
        '   그 학년·학교 학사일정 문서(HaksaDoc) 한 장. 실제 자료를 미리보기 창에 올린다.
        Private Shared Function 학사일정표준열기(hak As Integer, owner As Form, Optional 학교행사냐 As Boolean = False) As String
            Try
                ' 학교행사냐 picks the school-level builder BuildSchool; otherwise the per-grade Build
                ' is used.
                Dim html As String = If(학교행사냐,
                    HaksaScheduleHtmlBuilder.BuildSchool(hak),
                    HaksaScheduleHtmlBuilder.Build(hak))
                If html = "" Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "학사일정 자료가 아직 없습니다.", "출력")
                    Return ""
                End If
                If owner Is Nothing Then Return html
                Dim path As String = System.IO.Path.Combine(
                    System.IO.Path.GetTempPath(), $"easyedu_haksastd_{hak}.html")
                System.IO.File.WriteAllText(path, html, New System.Text.UTF8Encoding(True))
                Dim pv = New OutputPreviewForm
                ' The school-level title leaves out the grade number.
                Dim 제목 = If(학교행사냐, "학사일정 및 주요행사", $"{hak}학년 학사일정 및 주요행사")
                pv.Setup(제목, path, "")
                Dim 파일머리 As String = 제목
                ' All three callbacks call HaksaDoc.Build학년 with the same grade and flag, so each
                ' export builds its own document; MakeDoc also receives the export path p.
                pv.MakeDoc = Function(p) HaksaDoc.Build학년(hak, p, 학교행사냐)
                pv.MakeHwp = Function(p) HaksaDoc.Build학년(hak, p, 학교행사냐)?.MakeHwpxFile(p, 파일머리)
                pv.MakeDocx = Function(p) HaksaDoc.Build학년(hak, p, 학교행사냐)?.MakeDocxFile(p, 파일머리)
                pv.Show(owner)
                Return "haksastd"
            Catch ex As Exception
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "만들다 문제가 생겼습니다: " & ex.Message, "출력")
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Attaches HWPX and DOCX export that converts an existing HTML string. It does nothing
        ''' when the preview is Nothing or the HTML is empty, which leaves any callbacks already
        ''' set. h2마다장 is passed to both converters unchanged and defaults to False.
        ''' </summary>
        Private Shared Sub 한글워드붙이기(pv As OutputPreviewForm, html As String,
                          파일머리 As String, Optional h2마다장 As Boolean = False)
            If pv Is Nothing OrElse html = "" Then Return
            ' The HWPX converter receives the extra argument "HWP"; the DOCX converter takes no
            ' such argument.
            pv.MakeHwp = Function(p) HaksaDoc.HtmlToHwpx(html, p, 파일머리, h2마다장, "HWP")
            pv.MakeDocx = Function(p) HaksaDoc.HtmlToDocx(html, p, 파일머리, h2마다장)
        End Sub

        ''' <summary>
        ''' Shared opener driven by two delegates: buildHtml gives the preview HTML for a grade, and
        ''' buildDoc gives the Hwpx문서 model that the export callbacks turn into files.
        ''' </summary>
        Private Shared Function 학사방법B열기(hak As Integer, owner As Form, 이름 As String,
                 코드 As String, buildHtml As Func(Of Integer, String),
                 buildDoc As Func(Of Integer, EduDocStyle.지면규격, Hwpx문서)) As String
            Try
                Dim html As String = buildHtml(hak)
                If html = "" Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, 이름 & "을(를) 만들 자료가 아직 없습니다.", "출력")
                    Return ""
                End If
                If owner Is Nothing Then Return html
                Dim path As String = System.IO.Path.Combine(
                    System.IO.Path.GetTempPath(), $"easyedu_{코드}_{hak}.html")
                System.IO.File.WriteAllText(path, html, New System.Text.UTF8Encoding(True))
                Dim pv = New OutputPreviewForm
                ' A 코드 ending in "all" drops the grade from the title and file head; otherwise,
                ' for hak 3, both start with "3학년 ".
                Dim 특정학년 As Boolean = Not 코드.EndsWith("all")
                pv.Setup(If(특정학년, $"{hak}학년 {이름}", 이름), path, "")
                Dim 파일머리 As String = If(특정학년, hak & "학년 " & 이름, 이름)
                ' 지면읽기 runs inside each callback, so page settings changed in the registry after
                ' the preview opened still apply at export time.
                pv.MakeDoc = Function(p) buildDoc(hak, 지면읽기())
                pv.MakeHwp = Function(p) buildDoc(hak, 지면읽기())?.MakeHwpxFile(p, 파일머리)
                pv.MakeDocx = Function(p) buildDoc(hak, 지면읽기())?.MakeDocxFile(p, 파일머리)
                pv.Show(owner)
                ' Success returns 코드, not a path.
                Return 코드
            Catch ex As Exception
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "만들다 문제가 생겼습니다: " & ex.Message, "출력")
                Return ""
            End Try
        End Function

        ' ▣ 연간계획에서 '관련' 간지만 뽑아표 1장으로 — 관련지도영역·영역별
        Private Shared Function 관련영역연간열기(hak As Integer, ban As Integer,
                 hakki As String, owner As Form, Optional 영역별 As Boolean = False) As String
            ' The outer handler here returns "" without showing a message, unlike the other
            ' openers.
            Try
                ' 영역별 chooses the per-area builder; otherwise the 관련영역 builder is used, both from
                ' the same grade, class and 학기 arguments.
                Dim htmlText As String = If(영역별,
                    JindoDoc.Build영역별(hak, ban, hakki),
                    JindoDoc.Build관련영역(hak, ban, hakki))
                If htmlText = "" Then
                    If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "관련영역으로 뽑을 자료가 없습니다." & vbCrLf & "교육과정 편집에서 관련영역을 넣으면 여기에 나옵니다.", "출력")
                    Return ""
                End If
                ' The file names are fixed per mode and do not include grade or class, so every
                ' call of the same mode overwrites one file.
                Dim outPath As String = System.IO.Path.Combine(
                    AppSettings.GetBasePath(), "프로그램자료", "Temp",
                    If(영역별, "출력_영역별연간계획.html", "출력_관련지도영역연간계획.html"))
                ' The folder is created first because WriteAllText does not create missing
                ' directories; a write failure returns "" with no message. UTF8Encoding(False)
                ' writes no byte-order mark here.
                Try
                    System.IO.Directory.CreateDirectory(
                        System.IO.Path.GetDirectoryName(outPath))
                    System.IO.File.WriteAllText(outPath, htmlText, New System.Text.UTF8Encoding(False))
                Catch
                    Return ""
                End Try
                ' Without an owner the saved file path is returned.
                If owner Is Nothing Then Return outPath
                Dim pv = New OutputPreviewForm
                pv.Setup(hak & "학년 " & AppSettings.반라벨(ban) & " " &
                    If(영역별, "영역별 연간계획", "관련지도 영역 연간계획"), outPath, "")
                pv.DocKind = If(영역별, "kanbyarea", "kanyeongan")
                pv.DocGrade = hak
                pv.DocBan = ban
                ' A single ExportSettings instance backs all three callbacks below, so HWPX, DOCX
                ' and document export share the same settings.
                Dim 계획 As New ExportSettings With {.AreaMode = 영역별, .Grade = hak, .Semester = ban, .SubjectName = hakki}
                pv.MakeHwp = AddressOf 계획.OpenHwpxPlan
                pv.MakeDocx = AddressOf 계획.SaveDocxPlan
                pv.GalleryKind = "진도"
                pv.MakeDoc = AddressOf 계획.BuildPlanDocument
                pv.Show(owner)
                Return outPath
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' Tells whether a named column is on. With no options, 비고, 쪽수, 차시 and 병합 are on and 관련 and
        ''' 학습활동 are off; any name not listed returns False.
        ''' </summary>
        Private Shared Function 칸켬(opt As 출력옵션, 이름 As String) As Boolean
            If opt Is Nothing Then Return (이름 = "비고" OrElse 이름 = "쪽수" OrElse 이름 = "차시") OrElse 이름 = "병합"
            Select Case 이름
                Case "관련" : Return opt.관련
                Case "비고" : Return opt.비고
                Case "쪽수" : Return opt.쪽수
                Case "차시" : Return opt.차시
                Case "학습활동" : Return opt.학습활동
                Case "병합" : Return opt.병합
            End Select
            Return False
        End Function

        ' ▣ 진도표/성취평가표 만들기
        Private Shared Function 진도표열기(전과목 As Boolean, hak As Integer, ban As Integer,
                 hakki As String, 과목코드 As String, 양식 As String,
                 owner As Form, Optional 옵션 As 출력옵션 = Nothing,
                 Optional 공식양식 As Boolean = False,
                 Optional 전담교사 As String = "") As String
            Dim 기본 = AppSettings.GetBasePath()
            Dim 해당년도 = AppSettings.gYear
            Dim 과목이름 As String = DevExpress.WindowsMailClient.Win.Forms.OutputHubForm.과목이름(hak, 과목코드)
            ' 단순표 is set by 양식 "th" or the 성취 option, 평가표 by "tp" or the 평가 option; they feed
            ' IncludeNotes and IncludeActivities.
            Dim 단순표 As Boolean = (양식 = "th") OrElse (옵션 IsNot Nothing AndAlso 옵션.성취)
            Dim 평가표 As Boolean = (양식 = "tp") OrElse (옵션 IsNot Nothing AndAlso 옵션.평가)
            ' One ProgressTableArgs holds every input, and its methods become the preview
            ' callbacks, so exports rebuild from the same arguments.
            Dim 진도 As New ProgressTableArgs(Nothing) With {.IsHtmlOutput = 공식양식, .IsAllSubjects = 전과목,
                .Grade = hak, .ClassNumber = ban, .Period = hakki, .Options = 옵션, .IncludeNotes = 단순표,
                .IncludeActivities = 평가표, .ExtraText = 전담교사, .OutputFolder = 기본, .SchoolYear = 해당년도,
                .FormName = 양식, .SubjectLabel = 과목이름, .ProgramCode = 과목코드}
            ' BuildHtmlFile yields "" when the yearly timetable has no placement for that grade
            ' and class.
            Dim tmp As String = 진도.BuildHtmlFile(과목코드)
            If tmp = "" Then
                If owner IsNot Nothing AndAlso Not _조용히 Then EduMsg.Show(owner, "뽑을 자료가 없습니다." & vbCrLf & "연간시간표에 그 학년·반 배치가 있어야 합니다.", "출력")
                Return ""
            End If
            If owner Is Nothing Then Return tmp   ' 만들기 버튼처럼 조용히 — 경로만
            Dim pv = New OutputPreviewForm
            ' For example, grade 3, class 2, all subjects gives "3학년 2반 전과목 진도표"; a single subject
            ' uses its name plus 양식이름(양식). 양식 is also passed to Setup.
            pv.Setup(hak & "학년 " & ban & "반 " &
                If(전과목, "전과목 진도표", 과목이름 & " " & 양식이름(양식)), tmp, 양식)
            pv.DocKind = "tallall"
            pv.DocGrade = hak
            pv.DocBan = ban
            ' Form "f2" is shown without any export callbacks set here.
            If 양식 = "f2" Then
                pv.Show(owner)
                Return tmp
            End If
            pv.MakeHwp = AddressOf 진도.OpenHwpxOutput
            ' The all-subject table and the single-subject table use different DOCX exporters.
            If 전과목 Then pv.MakeDocx = AddressOf 진도.ExportDocxOutput
            If Not 전과목 Then pv.MakeDocx = AddressOf 진도.ExportDocxForProgress
            ' The gallery kind and the MakeDoc builder are set only for the official form.
            If 공식양식 Then
                pv.GalleryKind = "진도"
                pv.MakeDoc = AddressOf 진도.BuildHwpxDocument
            End If
            pv.Show(owner)
            Return tmp
        End Function

        ' 전과목 진도 본뜰 열목록 뽑기.
        Private Shared Function 전과목열목록(hak As Integer, opt As 출력옵션) As List(Of String())
            Dim 전 As String()() = TallallForm.SubjectListFor(hak)
            Dim 뽑은 As New List(Of String())
            For Each s In 전
                ' The filter applies only when 열과목 has entries, and it matches each subject by its
                ' code in s(0).
                If opt IsNot Nothing AndAlso opt.열과목 IsNot Nothing AndAlso opt.열과목.Count <> 0 Then
                    If Not opt.열과목.Contains(s(0)) Then Continue For
                End If
                뽑은.Add(s)
            Next
            ' If the filter leaves nothing, the full list is used instead, so the result is never
            ' empty unless SubjectListFor returns none.
            If 뽑은.Count = 0 Then 뽑은.AddRange(전)   ' 뽑은 게 없으면 정해진 표대로 둠
            Return 뽑은
        End Function

        ' ▣ 전과목 진도 한 장 — 연간시간표의 주마다 한 줄, 과목마다 진도와 시수를 가로로.
        Private Shared Function 전과목매트릭스조각(hak As Integer, ban As Integer,
                              hakki As String, yr As String, 과목들 As List(Of String()),
                              opt As 출력옵션) As String
            ' Any exception returns "", the same result as having no data.
            Try
                If 과목들 Is Nothing OrElse 과목들.Count = 0 Then Return ""
                ' 주별 바탕 = YearGridDbReader.ReadWeeks
                Dim weeks As List(Of YearGridWeek) = YearGridDbReader.ReadWeeks(hak, ban, hakki, yr, "")
                ' With no weeks for that grade, class, term and year, no table is made.
                If weeks Is Nothing OrElse weeks.Count = 0 Then Return ""

                ' 과목별 주→진도행 묶음
                Dim 건너 = New Dictionary(Of String, Dictionary(Of Integer, List(Of 진도행)))
                ' Each subject code gets a map from week number to its 진도행 rows. A subject whose
                ' rows fail to load keeps an empty map, so its columns still appear and lookups by
                ' s(0) below do not fail.
                For Each s As String() In 과목들
                    Dim m As New Dictionary(Of Integer, List(Of 진도행))
                    Try
                        Dim rows As List(Of 진도행) = JindoRowProvider.Build(hak, ban, hakki, yr, s(0))
                        If rows IsNot Nothing Then
                            For Each r As 진도행 In rows
                                If Not m.ContainsKey(r.주) Then m(r.주) = New List(Of 진도행)
                                m(r.주).Add(r)
                            Next
                        End If
                    Catch
                    End Try
                    건너(s(0)) = m
                Next

                ' 열 차례 — 주·기간·수업일수·수업시수, 과목마다 진도와 시수, 비고.
                Dim 열차례 As New List(Of Tuple(Of String, Integer))
                열차례.Add(Tuple.Create("주", 34))
                열차례.Add(Tuple.Create("기 간", 92))
                열차례.Add(Tuple.Create("수업" & vbLf & "일수", 40))
                열차례.Add(Tuple.Create("수업" & vbLf & "시수", 40))
                ' Each subject adds two columns: a progress column headed by s(1) and a count
                ' column. Three subjects therefore give 4 + 6 + 1 = 11 columns, with 비고 at index
                ' 10.
                For Each s In 과목들
                    열차례.Add(Tuple.Create(s(1), 190))
                    열차례.Add(Tuple.Create("시수", 38))
                Next
                열차례.Add(Tuple.Create("비 고", 110))

                Dim sv As New FarPoint.Win.Spread.SheetView
                sv.ColumnCount = 열차례.Count
                ' Row 0 is the header row; week rows are appended after it.
                sv.RowCount = 1
                For i As Integer = 0 To 열차례.Count - 1
                    sv.Columns(i).Width = 열차례(i).Item2
                    sv.Cells(0, i).Value = 열차례(i).Item1
                    sv.Cells(0, i).BackColor = Color.FromArgb(52, 96, 148)
                    sv.Cells(0, i).ForeColor = Color.White
                    sv.Cells(0, i).Font = New System.Drawing.Font("맑은 고딕", 9.5!, System.Drawing.FontStyle.Bold)
                    sv.Cells(0, i).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                    sv.Cells(0, i).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                Next

                ' 과목별 누계 — 누계 켬일 때 시수 칸에 함께.
                Dim 누계 As New Dictionary(Of String, Integer)
                ' Running totals start at zero per subject code and grow across the weeks in the
                ' order ReadWeeks returns them.
                For Each s As String() In 과목들
                    누계(s(0)) = 0
                Next

                ' 주마다 한 줄 — 빈줄감춤이면 진도행이 하나라도 있는 주만.
                For Each yw As YearGridWeek In weeks
                    ' With 빈줄감춤 on, a week is skipped unless at least one subject has a row in it.
                    If opt IsNot Nothing AndAlso opt.빈줄감춤 Then
                        Dim 채운 As Boolean = False
                        For Each s As String() In 과목들
                            If 건너(s(0)).ContainsKey(yw.WeekNo) AndAlso 건너(s(0))(yw.WeekNo).Count > 0 Then
                                채운 = True : Exit For
                            End If
                        Next
                        If Not 채운 Then Continue For
                    End If
                    sv.RowCount += 1
                    Dim r As Integer = sv.RowCount - 1
                    sv.Cells(r, 0).Value = yw.WeekNo.ToString
                    sv.Cells(r, 1).Value = yw.Period
                    ' A negative day count is shown as an empty cell.
                    sv.Cells(r, 2).Value = If(yw.Days >= 0, yw.Days.ToString, "")
                    sv.Cells(r, 3).Value = 주수업시수(yw).ToString
                    sv.Cells(r, 열차례.Count - 1).Value = yw.Bigo
                    ' Subject columns start at index 4 and move two columns per subject, matching
                    ' the header order built above.
                    Dim 가로칸 As Integer = 4
                    For Each s As String() In 과목들
                        Dim ns As List(Of 진도행) = Nothing
                        If Not 건너(s(0)).TryGetValue(yw.WeekNo, ns) Then ns = Nothing
                        Dim 진도글 As String = ""
                        Dim 시수 As Integer = 0
                        ' The week's hours for a subject are the number of its 진도행 rows in that
                        ' week.
                        If ns IsNot Nothing AndAlso ns.Count > 0 Then
                            진도글 = 매트릭스칸글(ns)
                            시수 = ns.Count
                        End If
                        누계(s(0)) += 시수
                        sv.Cells(r, 가로칸).Value = 진도글
                        Dim 시수글 As String = If(시수 > 0, 시수.ToString, "")
                        ' The total is updated before display, so it includes this week. With 2
                        ' rows this week after 5 earlier, the cell reads "2¶7", which becomes two
                        ' lines; a week with no rows after a total of 7 shows "7".
                        If opt IsNot Nothing AndAlso opt.누계 AndAlso
                           누계(s(0)) > 0 Then
                            시수글 = If(시수글 = "", 누계(s(0)).ToString, 시수글 & "¶" & 누계(s(0)).ToString)
                        End If
                        sv.Cells(r, 가로칸 + 1).Value = 시수글
                        가로칸 += 2
                    Next
                    For c As Integer = 0 To 열차례.Count - 1
                        ' Columns of width 92 or less (week, period, days, hours and each
                        ' subject's count) are centred; the 190-wide progress columns and the 비고
                        ' column keep default horizontal alignment.
                        If 열차례(c).Item2 <= 92 Then
                            sv.Cells(r, c).HorizontalAlignment = FarPoint.Win.Spread.CellHorizontalAlignment.Center
                        End If
                        sv.Cells(r, c).VerticalAlignment = FarPoint.Win.Spread.CellVerticalAlignment.Center
                    Next
                Next
                ' Only the header is left when every week was skipped, so no table is returned.
                If sv.RowCount <= 1 Then Return ""

                ' 기간 칸 합침 — 같은 기간이 이어지면 합친다. 옵션이 없으면 켬.
                If opt Is Nothing OrElse opt.병합 Then
                    ' Merges runs of equal, non-empty 기간 values in column 1, starting below the
                    ' header. If rows 1 to 3 share one period, a span of 3 rows starts at row 1.
                    Dim rr As Integer = 1
                    While rr < sv.RowCount
                        Dim unit As String = (If(sv.Cells(rr, 1).Value, "")).ToString
                        Dim er As Integer = rr
                        While er + 1 < sv.RowCount AndAlso (If(sv.Cells(er + 1, 1).Value, "")).ToString = unit
                            er += 1
                        End While
                        If unit <> "" AndAlso er > rr Then
                            sv.AddSpanCell(rr, 1, er - rr + 1, 1)
                        End If
                        ' The scan jumps past the run just handled, so each row belongs to at most
                        ' one span.
                        rr = er + 1
                    End While
                End If

                ' The sheet is turned into an HTML table fragment, and every ¶ marker left by the
                ' total display becomes a <br> line break.
                Return DevExpress.WindowsMailClient.Win.Modules.Output.SpreadHtmlBuilder.TableFragment(sv).Replace("¶", "<br>")
            Catch
                Return ""
            End Try
        End Function

    End Class
End Namespace
