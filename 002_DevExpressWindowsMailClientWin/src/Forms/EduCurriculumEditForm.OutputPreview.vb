' Builds the printable curriculum outputs for this edit form and applies the special-subject
' teacher (전담) periods to the annual timetable entries. The 전담 period map and the no-class period
' set are each read once per form and cached in fields that the later calls reuse. The preview
' window is given callbacks back into this form: BuildCurriPreviewHtml for HTML, and the 진도표
' exporters for hwp/docx. A tag of the form "{subject|all}.{fmt}" selects the output. Building one
' subject's sheet first switches the form's current subject through 미리보기과목전환, so previewing
' changes what the form has loaded.
Imports System.Data.SQLite
Imports FarPoint.Win.Spread
Imports DevExpress.XtraEditors
Imports DevExpress.WindowsMailClient.Win.Modules
Imports DevExpress.WindowsMailClient.Win.Modules.Output
Imports DevExpress.WindowsMailClient.Win.Modules.Tallall
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Utils

Namespace Forms
Partial Class EduCurriculumEditForm
    Inherits EduXtraForm

    ' 전담 시각(날짜|교시 → (Value, ClassName)) 캐시 — 한 번만 빌드해서 재사용
    ' 수업없는 시각 셀 키셋 캐시

    Private Function 전담상세맵() As Dictionary(Of String, Tuple(Of String, String))
        ' Returns the cached map after the first call, so a later change to tyear, thak or tban
        ' does not rebuild it.
        If _전담상세캐시 IsNot Nothing Then Return _전담상세캐시
        ' The year comes from tyear when it is non-empty, otherwise from the current year; Val
        ' turns non-numeric text into 0.
        Dim yi As Integer = CInt(Val(If(tyear <> "", tyear, DateTime.Now.Year.ToString())))
        _전담상세캐시 = YearTimetableForm.전담시각맵(thak, tban, yi)
        Return _전담상세캐시
    End Function

    ' 전담 교과 시각 키 HashSet
    Private Function 전담키셋() As HashSet(Of String)
        ' Builds a new set on every call from the cached map's keys, so callers may change it
        ' without touching the cache.
        Return New HashSet(Of String)(전담상세맵().Keys)
    End Function

    ' 연간 시간표에서 수업없는 날(holiday/vacation/eventday) 시각의 셀 키셋 (예: "3.7|9")
    Private Function 수업없는시각() As HashSet(Of String)
        ' Once built, the set is kept even if the read below failed, so a failure is not retried
        ' and leaves the set empty or partial.
        If _수업없는시각캐시 IsNot Nothing Then Return _수업없는시각캐시
        Dim s As New HashSet(Of String)
        Try
            Dim yweeks = YearGridDbReader.ReadWeeks(thak, tban, "연간", tyear, hakki)
            If yweeks IsNot Nothing Then
                For Each wk In yweeks
                    If Not wk.DatesValid Then Continue For
                    ' Covers 6 weekday columns and 10 periods per week, matching the bounds used
                    ' to index Tags and Dates.
                    For d As Integer = 0 To 5
                        For p As Integer = 0 To 9
                            Dim cls As String = If(wk.Tags(d, p), "")
                            ' 수업없는날(holiday/vacation) OR eventday(행사주간 공휴일) 는 수업없음으로 포함
                            If cls = "holiday" OrElse cls = "vacation" OrElse cls = "eventday" Then
                                ' The key is written as month "." day "|" period, with no zero
                                ' padding and a 1-based period, so it must match the 전담 map's keys
                                ' exactly, e.g. column p=8 on March 7 gives "3.7|9".
                                s.Add(wk.Dates(d).Month & "." & wk.Dates(d).Day & "|" & (p + 1).ToString)
                            End If
                        Next
                    Next
                Next
            End If
        Catch
        End Try
        _수업없는시각캐시 = s
        Return s
    End Function

    ' [전담까지] 읽어온 연간 본문에 전담 교과 시각을 반영한다.
    '   - 매칭되지 않는 전담 시각의 본문 셀은 뺀다.
    '   - 수업없는시각에는 전담 시각을 추가하지 않는다.
    Private Function 전담시각반영(list As List(Of YearGridEntry)) As List(Of YearGridEntry)
        ' A Nothing input yields an empty list, so callers can always iterate the result.
        If list Is Nothing Then Return New List(Of YearGridEntry)
        If YearTimetableForm.전담옛방식 Then Return list   ' [되돌림] 전담시각 반영 비활성

        Dim jmap = 전담상세맵()
        ' With no 전담 periods at all, the input list is returned as is rather than copied.
        If jmap Is Nothing OrElse jmap.Count = 0 Then Return list

        Dim codes As HashSet(Of String) = BuildScheduleMatchCodes()
        ' Class names are turned into subject codes through ScheduleCheckForm.과목코드로 and compared
        ' with the codes that match this schedule. A Nothing name is treated as "".
        Dim isMatch As Func(Of String, Boolean) = Function(형) codes.Contains(ScheduleCheckForm.과목코드로(If(형, "")))

        ' 본문 중 남길 셀과 그 키(이미 있는 키는 전담 추가에서 제외)
        Dim out As New List(Of YearGridEntry)
        ' Holds the keys of the body cells that were kept, so the second pass never adds a 전담 cell
        ' on top of an existing one.
        Dim present As New HashSet(Of String)
        For Each e In list
            ' The key is built from DateStr and Period, so a body entry matches a 전담 key only when
            ' its DateStr uses the same unpadded "m.d" form.
            Dim k As String = e.DateStr & "|" & e.Period
            Dim info As Tuple(Of String, String) = Nothing
            ' 전담 시각인데 매칭 전담이 아니면 본문 셀을 뺀다
            If jmap.TryGetValue(k, info) Then
                ' A body cell at a 전담 time is dropped when that 전담's subject does not match. Cells
                ' at non-전담 times are always kept.
                If (Not isMatch(info.Item2)) Then Continue For
            End If
            out.Add(e)
            present.Add(k)
        Next

        ' 전담 시각 중 본문에 없고 수업없는 날이 아닌 셀만 추가
        ' 연도: 학년도 tyear 우선, 입력 없으면 현재연도
        Dim yInt As Integer = 0
        ' TryParse leaves yInt at 0 for empty or non-numeric tyear, and the next line then falls
        ' back to the current year.
        Integer.TryParse(tyear, yInt)
        If yInt = 0 Then yInt = DateTime.Now.Year
        Dim dow As String() = {"일", "월", "화", "수", "목", "금", "토"}
        Dim 수업없음 = 수업없는시각()
        For Each kv In jmap
            If present.Contains(kv.Key) Then Continue For
            If (Not isMatch(kv.Value.Item2)) Then Continue For   ' [되돌림] 매칭 전담만
            If 수업없음.Contains(kv.Key) Then Continue For
            ' 키: "m.d|p"
            Dim parts = kv.Key.Split("|"c)
            ' Keys that are not exactly "m.d|p" are skipped quietly, as are non-positive parts
            ' below.
            If parts.Length <> 2 Then Continue For
            Dim md = parts(0).Split("."c)
            If md.Length <> 2 Then Continue For
            Dim m As Integer = 0, dd As Integer = 0, pr As Integer = 0
            Integer.TryParse(md(0), m) : Integer.TryParse(md(1), dd) : Integer.TryParse(parts(1), pr)
            If m < 1 OrElse dd < 1 OrElse pr < 1 Then Continue For
            Dim dt As DateTime
            Try
                ' 학년도 기준(2월 이하 = yInt+1년)
                dt = New DateTime(If(m <= 2, yInt + 1, yInt), m, dd)
            Catch
                ' Impossible dates, such as day 31 in a 30-day month, throw here and the key is
                ' skipped.
                Continue For
            End Try
            Dim ne As New YearGridEntry()
            ' DateStr reuses the key's date part, so a second call sees the added entry as present
            ' under the same key.
            ne.EntryDate = dt : ne.DateStr = kv.Key.Split("|"c)(0) : ne.DayOfWeek = dow(dt.DayOfWeek) : ne.Period = pr
            ' Value holds the display form of the 전담 class name, not the raw name.
            ne.Value = BasicTimetableForm.전담과목표기(kv.Value.Item2)
            ' 날짜순 삽입(동일 날짜 내 교시 순)
            Dim idx As Integer = out.Count
            For k As Integer = 0 To out.Count - 1
                Dim o = out(k)
                ' Entries without an EntryDate are not used for ordering, so the new cell may be
                ' placed after them.
                If o.EntryDate = Nothing Then Continue For
                ' The new cell goes before the first entry that is on a later date, or on the same
                ' date with a higher period, which keeps the list in date-then-period order.
                If o.EntryDate.Date > dt.Date OrElse (o.EntryDate.Date = dt.Date AndAlso o.Period > pr) Then
                    idx = k : Exit For
                End If
            Next
            out.Insert(idx, ne)
        Next
        Return out
    End Function

#Region "출력 미리보기"

    ' 저장 후 출력 화면의 해당 양식으로 바로 연다 — 다이얼로그 없음
    Private Sub Open출력폼()
        Try
            ' Unsaved edits are saved first so the output screen reads the current data; a save
            ' failure is ignored and the screen still opens.
            If isDirty Then OnSave(Nothing, Nothing)
        Catch
        End Try
        Try
            Dim code As String = currentSubject
            ' Each creative-activity sub-area code is opened as the combined "창" subject.
            If code = "종" OrElse code = "자" OrElse code = "동" OrElse code = "진" OrElse code = "기" Then code = "창"
            ' The output document tag depends on whether the app runs in 전담 mode.
            Dim tag As String = If(AppSettings.Is전담(), "jd_jeondam", "jd_gwamok")
            OutputHubForm.문서로열기(Me, tag, "", Me.thak, Me.tban, Me.hakki, 과목이름(code))
        Catch ex As Exception
            EduMsg.Show(Me, "출력 화면을 열지 못했습니다: " & ex.Message, "출력",
                        MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ' [출력/저장] 진도표·편성표·월간계획 인라인 미리보기
    Private Sub Show출력미리보기()
        Try
            ' The preview always opens on the current subject's 진도표 (f1).
            Dim curTag As String = currentSubject & ".f1"   ' [마지막 상태 기억]
            Dim html As String = BuildCurriPreviewHtml(curTag)
            ' An empty string from the builder means there was nothing to show or it failed, and
            ' the user is told so instead.
            If html = "" Then
                EduMsg.Show(Me, "출력할 내용이 없습니다.", "출력", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Return
            End If

            Dim tp As New OutputPreviewForm()
            tp.Setup(thak & "학년 " & tban & "반 교육과정 출력", html, curTag)
            tp.DocKind = "curri"
            tp.DocGrade = thak
            tp.DocBan = tban
            ' The preview calls back into BuildCurriPreviewHtml with a new tag whenever a pill is
            ' clicked.
            tp.MakeHtml = AddressOf BuildCurriPreviewHtml
            tp.NoTemplateWhen = Function(tag As String) As Boolean
                                    ' 진도표 계열(f1/tp/th) 외 양식은 템플릿 없음
                                    Dim subjTg As String = "", fmtTg As String = ""
                                    태그파싱(tag, subjTg, fmtTg)
                                    ' Only the 진도표 formats f1, tp and th have a template; every
                                    ' other format reports no template.
                                    Return fmtTg <> "f1" AndAlso fmtTg <> "tp" AndAlso fmtTg <> "th"
                                End Function
            tp.MakeHwp = Function(tag As String) As String
                             Dim fmtH As String = "", subjH As String = ""
                             태그파싱(tag, subjH, fmtH)
                             ' For "all" the hwp export merges every subject into one multi-page
                             ' document.
                             If subjH = "all" Then Return Export진도표한글All(fmtH)
                             Return Export진도표한글(False, fmtH, subjH)
                         End Function
            tp.MakeDocx = Function(tag As String) As String
                              Dim fmtW As String = "", subjW As String = ""
                              태그파싱(tag, subjW, fmtW)
                              ' An empty string for "all" tells the preview there is no Word file,
                              ' so all-subject output is hwp only.
                              If subjW = "all" Then Return "" ' 전과목 워드는 미지원→한글 열기
                              Return Export진도표한글(True, fmtW, subjW)
                          End Function
            AddHandler tp.FormClosed, AddressOf On출력폼닫힘   ' [재필터+동기화]
            tp.Show(Me)
        Catch
        End Try
    End Sub

    ' 태그("{과목|all}.{fmt}") → (과목, 양식). 구형태그(화면의 과목·f1)도 처리
    Private Sub 태그파싱(tag As String, ByRef subjTag As String, ByRef fmt As String)
        ' The defaults are set first, so an empty tag means the current subject and f1.
        subjTag = currentSubject : fmt = "f1"
        If tag = "" Then Return
        Dim p = tag.Split("."c)
        ' Only the first two dot-separated parts are used; e.g. "국.tp" gives subject "국" and
        ' format "tp". The same rules are repeated inline in BuildCurriPreviewHtml and must be
        ' kept in step with it.
        If p.Length >= 2 Then
            subjTag = p(0) : fmt = p(1)
        ElseIf tag = "f1" OrElse tag = "f2" OrElse tag = "f4" Then
            fmt = tag ' 구형: 화면 과목 + 양식
        Else
            ' Any other single word is taken as a subject code, e.g. "수" gives subject "수" with
            ' format f1.
            subjTag = tag ' 구형: 과목 (+기본 진도표)
        End If
    End Sub

    ' 전과목 × 양식 => 과목별 페이지를 합쳐 다페이지 hwp (fmt = f1/tp/th)
    Private Function Export진도표한글All(Optional fmt As String = "f1") As String
        Try
            Dim exp As New TallallHwpExporter(AppSettings.GetBasePath(), thak, tban, hakki, tyear)
            ' tp adds the assessment plan and th adds the achievement standards; the viewer is
            ' always shown.
            Dim opt As New TallallHwpExporter.진도출력옵션 With {.평가포함 = (fmt = "tp"), .성취포함 = (fmt = "th"), .뷰어표시 = True}
            Dim r = exp.ExportAllFromRows(TallallForm.SubjectListFor(thak),
                        Function(code) DevExpress.WindowsMailClient.Win.Modules.Tallall.JindoRowProvider.Build(thak, tban, hakki, tyear, code),
                        opt)
            ' Returns a status word, not a path, because the exporter has already opened the
            ' viewer; "" means failure.
            Return If(r = "", "", "열었습니다")
        Catch
            Return ""
        End Try
    End Function

    ' 정본 빌더 → 한글(또는 docx) — 전체 미리보기와 같은 데이터
    '   fmt = f1 진도표 / tp 평가계획 포함 / th 성취기준 포함 (TallallHwpExporter 분기)
    Private Function Export진도표한글(docx As Boolean, Optional fmt As String = "f1", Optional 과목 As String = "") As String
        Try
            Dim code As String = If(과목 <> "", 과목, currentSubject)
            If code = "종" Then code = "창" ' 통합창체(종합)는 "창"
            Dim sub_ As String = 과목이름(code)

            Dim rows As List(Of 진도행) = DevExpress.WindowsMailClient.Win.Modules.Tallall.JindoRowProvider.Build(thak, tban, hakki, tyear, code)
            ' A subject with no progress rows yields "", which the preview treats as nothing to
            ' export.
            If rows Is Nothing OrElse rows.Count = 0 Then Return ""

            Dim exp As New TallallHwpExporter(AppSettings.GetBasePath(), thak, tban, hakki, tyear)
            Dim opt As New TallallHwpExporter.진도출력옵션 With {.평가포함 = (fmt = "tp"), .성취포함 = (fmt = "th"), .뷰어표시 = (Not docx), .워드로 = docx}
            Dim r = exp.ExportFromRows(rows, code, sub_, opt)
            If r = "" Then Return ""
            ' A docx export returns the file path so the caller can open it, while hwp returns
            ' only the status word.
            Return If(docx, r, "열었습니다")
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Resolves a display name: "종" and "창" map to the combined name, then the grade's subject list
    ''' is checked, then the migrator's full name is used.
    ''' </summary>
    Private Function 과목이름(code As String) As String
        If code = "종" OrElse code = "창" Then Return "창체(종합)"
        For Each si In TallallForm.SubjectListFor(thak)
            If si(0) = code Then Return si(1)
        Next
        Return CurriculumSampleMigrator.GetSubjectFullName(code)
    End Function

    ' 공용: 양식 알약 라벨(1줄 과목 × 2줄 양식, 현재선택 별표)
    Private Function 출력알약Html(activeSubj As String, activeFmt As String) As String
        Dim spairs As New List(Of Tuple(Of String, String))
        spairs.Add(Tuple.Create("all", "전과목"))
        For Each s In TallallForm.SubjectListFor(thak)
            ' "창" is shown as "종" so that pill codes match the code that 미리보기과목전환 and
            ' BuildCurriPreviewHtml use for the combined subject.
            spairs.Add(Tuple.Create(If(s(0) = "창", "종", s(0)), s(1)))
        Next
        Dim pairs(6) As Tuple(Of String, String)
        pairs(0) = Tuple.Create("f1", "진도표")
        pairs(1) = Tuple.Create("f2", "편성표(자세히)")
        pairs(2) = Tuple.Create("tp", "평가계획 포함")
        pairs(3) = Tuple.Create("th", "성취기준 포함")
        pairs(4) = Tuple.Create("ts", "간단(차시 누계)")
        pairs(5) = Tuple.Create("tm", "월간계획")
        pairs(6) = Tuple.Create("f4", "관련영역 시수")
        Return SpreadHtmlBuilder.TwoRowPillsHtml(spairs, pairs, activeSubj, activeFmt)
    End Function

    ' 미리보기용 과목 전환 — 같은 과목이면 no-op, 로드 중 플래그로 편집 부작용을 막는다.
    Private Sub 미리보기과목전환(code As String)
        If code = "" OrElse code = currentSubject Then Return
        Dim was As Boolean = isLoading
        ' isLoading is raised so that loading another subject does not trigger edit commits, and
        ' the Finally block restores the earlier value even if loading throws.
        isLoading = True   ' 로드 중 → TryCommitAnnualEdit/SetTybanCell 등 부작용 봉쇄
        Try
            currentSubject = code
            currentSubjectName = If(code = "종", "창체(종합)", CurriculumSampleMigrator.GetSubjectFullName(code))
            ' "종" loads the combined creative-activity summary; any other code loads that
            ' subject's own data.
            If code = "종" Then LoadChangcheSummary() Else LoadSubjectData(code)
        Catch
        Finally
            isLoading = was
        End Try
    End Sub

    ' 관련영역 시수 상태 요약 — 영역별 계획/1학기/2학기/합계를 나열 (학년 기준, 과목 무관)
    Private Function Build관련영역시수Html(activeSubj As String) As String
        Try
            Dim dt As DataTable = DevExpress.WindowsMailClient.Win.Data.RelatedAreaService.GetStatusSummary(thak)
            ' An empty summary yields "", which the preview shows as nothing to print.
            If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return ""
            Dim cols() As String = {"부호", "영역명", "계획", "1학기", "2학기", "합계", "비고"}
            Dim w() As Integer = {60, 220, 70, 70, 70, 70, 130}
            Dim sv As New SheetView()
            ' Row 0 is the header, so data row i is written to sheet row i+1.
            sv.ColumnCount = cols.Length : sv.RowCount = dt.Rows.Count + 1
            For j As Integer = 0 To cols.Length - 1
                sv.Columns(j).Width = w(j)
                sv.Cells(0, j).Value = cols(j)
                sv.Cells(0, j).BackColor = Color.FromArgb(52, 96, 148)
                sv.Cells(0, j).ForeColor = Color.White
                sv.Cells(0, j).Font = New Font("맑은 고딕", 9.5F, FontStyle.Bold)
                sv.Cells(0, j).HorizontalAlignment = CellHorizontalAlignment.Center
            Next
            For i As Integer = 0 To dt.Rows.Count - 1
                For j As Integer = 0 To cols.Length - 1
                    ' Each DataTable column must carry exactly the header name listed in cols;
                    ' DBNull becomes "".
                    Dim v As String = If(dt.Rows(i)(cols(j)) Is DBNull.Value, "", dt.Rows(i)(cols(j)).ToString())
                    sv.Cells(i + 1, j).Value = v
                    ' Only the four hour columns (계획, 1학기, 2학기, 합계) are centered.
                    If j >= 2 AndAlso j <= 5 Then sv.Cells(i + 1, j).HorizontalAlignment = CellHorizontalAlignment.Center
                Next
            Next
            Dim path As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "교육과정출력_" & currentSubject & ".html")
            ' The tag keeps the active subject with f4 so the pills stay on that subject when the
            ' user switches back.
            Return SpreadHtmlBuilder.Build(sv, thak & "학년 관련영역 시수 현황", AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도", path, activeSubj & ".f4", 출력알약Html(activeSubj, "f4"), False)
        Catch
            Return ""
        End Try
    End Function

    ' 미리보기 HTML
    '   tag 형식: "{과목|all}.{fmt}" (진도표는 구형식 "{과목}"만도 허용)
    Friend Function BuildCurriPreviewHtml(tag As String) As String
        Try
            Dim subj As String = currentSubject, fmt As String = "f1"
            If tag <> "" Then
                Dim p = tag.Split("."c)
                If p.Length >= 2 Then
                    subj = p(0) : fmt = p(1)
                ElseIf tag = "f1" OrElse tag = "f2" OrElse tag = "f4" Then
                    fmt = tag ' 구형식: 화면 과목 + 양식
                Else
                    subj = tag ' 구형식: 과목 (+기본 진도표)
                End If
            End If

            ' [관련영역 시수] f4 는 과목 양식시트가 아닌 상태 요약 — 과목 무관 공용
            If fmt = "f4" Then
                ' f4 is handled before any subject switch, so this format never changes the loaded
                ' subject.
                Return Build관련영역시수Html(If(subj = "", currentSubject, subj))
            End If

            ' [전과목] 전 과목의 양식시트를 한 문서로 (과목별 페이지)
            If subj = "all" Then
                Return Build전과목Html(fmt)
            End If

            ' 과목 전환 후 양식 시트 빌드
            미리보기과목전환(subj)

            ' The monthly plan (tm) is built from the f1 sheet and then split by month.
            Dim sv As SheetView = Build과목표시트(If(fmt = "tm", "f1", fmt))
            If sv Is Nothing Then Return ""

            Dim html As String = 출력알약Html(currentSubject, fmt)
            Dim path As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "교육과정출력_" & currentSubject & ".html")
            If fmt = "tm" Then
                Dim frags = 월별조각(sv, "")
                ' A sheet with no month fragments yields "".
                If frags.Count = 0 Then Return ""
                Return SpreadHtmlBuilder.BuildManyFromFragments(frags,
                    thak & "학년 " & tban & "반 " & currentSubjectName & " 월간계획",
                    AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도 " & hakki, path, html)
            End If
            Return SpreadHtmlBuilder.Build(sv,
                thak & "학년 " & tban & "반 " & currentSubjectName & " " & 양식표이름(fmt),
                AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도 " & hakki, path,
                currentSubject & "." & fmt, html, False)
        Catch
            Return ""
        End Try
    End Function

    ' 전과목 × 양식 미리보기
    Private Function Build전과목Html(fmt As String) As String
        Try
            Dim frags As New List(Of Tuple(Of String, String))
            For Each si In TallallForm.SubjectListFor(thak)
                ' 창체(종합) 는 대표 코드 "종"으로 (창=종합 통합)
                Dim code As String = If(si(0) = "창", "종", si(0))
                미리보기과목전환(code)
                Dim sv As SheetView = Build과목표시트(If(fmt = "tm", "f1", fmt))
                If sv Is Nothing Then Continue For

                If fmt = "tm" Then
                    ' Monthly fragments are labeled with the subject name prefix, so pages from
                    ' different subjects stay apart.
                    For Each fr In 월별조각(sv, si(1) & " · ") : frags.Add(fr) : Next
                Else
                    Dim tbl As String = SpreadHtmlBuilder.TableFragment(sv)
                    ' Subjects whose table fragment is empty are left out of the combined
                    ' document.
                    If tbl <> "" Then frags.Add(Tuple.Create(si(1), tbl))
                End If
            Next
            If frags.Count = 0 Then Return ""

            ' All subjects share one temp file name, separate from the per-subject files.
            Dim path As String = System.IO.Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "Temp", "교육과정출력_all.html")
            Dim html As String = SpreadHtmlBuilder.BuildManyFromFragments(frags,
                thak & "학년 " & tban & "반 전과목 " & 양식표이름(fmt),
                AppSettings.gSchool & "   ·   " & AppSettings.gYear & "학년도 " & hakki, path, 출력알약Html("all", fmt))
            Return html
        Catch
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Maps a format code to its title; f1 and any unknown code fall back to 진도표.
    ''' </summary>
    Private Function 양식표이름(fmt As String) As String
        Select Case fmt
            Case "f2" : Return "편성표"
            Case "tp" : Return "평가계획 포함 진도표"
            Case "th" : Return "성취기준 포함 진도표"
            Case "ts" : Return "간단 진도표(누계)"
            Case "tm" : Return "월간계획"
            Case Else : Return "진도표"
        End Select
    End Function

#End Region

End Class
End Namespace
