' Assembles one day's class view (periods, times, holidays, events, links and meal) from the
' weekly plan repository, the local database settings and the class bell schedule, and serializes
' it to JSON. Build picks the homeroom path for one grade-class or the subject-teacher path, which
' merges lessons from every class the teacher covers. Both paths start from NewHeader, find the
' week with SemesterOf and FindWeekByDate, and fill holidays and events. They turn each lesson
' into a period with ToPeriod and may then collapse an all-event day with CollapseHoliday. Helper
' lookups catch their own exceptions and fall back to empty values, so a missing table or setting
' never aborts the build.
Imports System.Text.Json
Imports DevExpress.WindowsMailClient.Win.Modules.Sijeong

Namespace Modules.Today

    ''' <summary>TodayClass 를 만드는 공급 계층</summary>
    Public Module TodayClassService

        Private ReadOnly _json As New JsonSerializerOptions With {
            .Encoder = System.Text.Encodings.Web.JavaScriptEncoder.UnsafeRelaxedJsonEscaping,
            .PropertyNamingPolicy = JsonNamingPolicy.CamelCase,
            .WriteIndented = False
        }

        ''' <summary>날짜의 학급 오늘의 수업 데이터를 만든다 — 전담 교사면 전담수업, 아니면 담임계.</summary>
        Public Function Build(target As Date, Optional withMeal As Boolean = True) As TodayClass
            ' The builder chosen here sets isWeekend and isHoliday, which decide below whether the
            ' meal is loaded at all.
            Dim tc As TodayClass
            If AppSettings.Is전담() Then
                tc = BuildJeondam(If(AppSettings.gTeacher, ""), target)
            Else
                tc = BuildDamim(AppSettings.gHaknyun, AppSettings.gBan, target)
            End If

            ' 급식표 — 주말·휴일이 아니면 날짜의 급식을 불러온다.
            If withMeal AndAlso Not tc.isWeekend AndAlso Not tc.isHoliday Then
                Try
                    ' Any failure while loading the meal is swallowed, and meal keeps whatever the
                    ' builder left in it.
                    tc.meal = MealService.Load(target, True)
                Catch
                End Try
            End If
            Return tc
        End Function

        ''' <summary>
        ''' For indented output a copy of the shared options is made with WriteIndented turned on,
        ''' so the shared instance is never changed.
        ''' </summary>
        Public Function ToJson(tc As TodayClass, Optional indented As Boolean = False) As String
            If indented Then
                Return JsonSerializer.Serialize(tc, New JsonSerializerOptions(_json) With {.WriteIndented = True})
            End If
            Return JsonSerializer.Serialize(tc, _json)
        End Function

        ' ─────────────────────────────────────────────────────────────
        '  담임계 — 학급(학년-반) 1개
        ' ─────────────────────────────────────────────────────────────

        Public Function BuildDamim(haknyun As Integer, ban As Integer, target As Date) As TodayClass
            ' classId takes the form grade-class; for example, grade 3 class 2 gives "3-2". The
            ' subject-teacher path matches periods on the same form.
            Dim tc As TodayClass = NewHeader(target)
            tc.classId = $"{haknyun}-{ban}"
            tc.isJeondam = False

            ' 해당 반의 연간시간표에서 날짜를 주차·요일로
            Dim repo As Weekly.WeeklyPlanRepository = New Weekly.WeeklyPlanRepository()
            Dim hakki As String = SemesterOf(target)
            tc.semester = hakki
            Dim yr As String = AppSettings.gYear
            Dim ranges = repo.LoadWeekRanges(haknyun, ban, hakki, yr)
            Dim week = FindWeekByDate(ranges, target, yr)
            ' A week of 0 or less means the date is outside every week range. The message tells an
            ' absent timetable apart from an out-of-range date, and holidays and events are still
            ' filled before returning.
            If week <= 0 Then
                tc.message = If(ranges Is Nothing OrElse ranges.Count = 0,
                                "연간시간표가 없습니다. 연간시간표(120)를 먼저 만들어 주세요.",
                                "이 날짜는 학년도 주차 밖입니다.")
                FillHolidayAndEvents(tc, haknyun, ban, target)
                Return tc
            End If
            tc.week = week

            ' 이 주차의 수업 데이터 로드
            Dim data As Weekly.WeeklyPlanData = repo.LoadWeek(haknyun, ban, hakki, yr, week)
            ' Monday is 0 and Sunday is 6. Only Sunday (6) returns here, so Saturday lessons are
            ' still listed even though FillHolidayAndEvents marks Saturday as a weekend.
            Dim dayIdx As Integer = DayIndexOf(target)

            ' Holidays are filled before the periods are built, because CollapseHoliday relies on
            ' isHoliday to clear the periods.
            FillHolidayAndEvents(tc, haknyun, ban, target)
            If dayIdx < 0 OrElse dayIdx > 5 Then       ' 일요일
                tc.isWeekend = True
                Return tc
            End If

            Dim sij As 학급시정 = SafeSijeong(haknyun, ban)
            ' The bell schedule's lunch time is set first, so a lunch time typed by hand in the
            ' meal alarm settings, applied on the next line, overrides it.
            FillSijeong(tc, sij, target)
            급식알림적용(tc)

            ' Only non-empty lessons for this weekday are kept, sorted by period; no code override
            ' is passed, so ToPeriod strips any class marker itself.
            For Each l In data.Lessons.Where(Function(x) x.DayIndex = dayIdx AndAlso Not x.IsEmpty).OrderBy(Function(x) x.Period)
                Dim p As TodayPeriod = ToPeriod(l, haknyun, tc.classId, sij, Nothing, hakki)
                tc.periods.Add(p)
            Next
            CollapseHoliday(tc)
            ' The "no lessons" message is only set when the day is not a holiday, because a
            ' collapsed event day also ends with zero periods.
            If tc.periods.Count = 0 AndAlso Not tc.isHoliday Then tc.message = "이 날에는 연간시간표에 잡힌 수업이 없습니다."
            Return tc
        End Function

        ' ─────────────────────────────────────────────────────────────
        '  전담 — 담당 학급 여럿의 수업을 한 화면에
        ' ─────────────────────────────────────────────────────────────

        Public Function BuildJeondam(teacher As String, target As Date) As TodayClass
            Dim tc As TodayClass = NewHeader(target)
            tc.isJeondam = True
            ' The teacher name goes into classId with a prefix, so the result is told apart from a
            ' grade-class id.
            tc.classId = $"전-{teacher}"

            Dim hakki As String = SemesterOf(target)
            tc.semester = hakki
            Dim yr As String = AppSettings.gYear

            Dim repo As Weekly.WeeklyPlanRepository = New Weekly.WeeklyPlanRepository()
            Dim classes = Data.EasyEduDb.GetJeondamTeacherClasses(teacher, hakki, yr)
            ' If no classes are stored under the semester, the lookup is retried with the
            ' year-long key before giving up.
            If classes Is Nothing OrElse classes.Count = 0 Then classes = Data.EasyEduDb.GetJeondamTeacherClasses(teacher, "연간", yr)

            If classes Is Nothing OrElse classes.Count = 0 Then
                tc.message = "전담 연간시간표가 없습니다. 전담연간시간표(085)를 먼저 만들어 주세요."
                Return tc
            End If

            Dim dayIdx As Integer = DayIndexOf(target)
            ' Only Sunday stops the build here. Holiday and event lookups get grade 0, so grade
            ' events are skipped and the grade filters on school and non-subject events do not
            ' apply.
            If dayIdx < 0 OrElse dayIdx > 5 Then
                tc.isWeekend = True
                FillHolidayAndEvents(tc, 0, 0, target)
                Return tc
            End If

            FillHolidayAndEvents(tc, 0, 0, target)

            ' 내 전담 교과 — 서버에 저장한 계획의 교과 약칭. 없으면 교과로 거르지 않는다.
            Dim mySubj As HashSet(Of String) = LoadMySubjectsFromTukPlan(teacher, hakki, yr)

            ' 학급마다 날짜가 속한 주차를 찾고, 그 주차의 그날 수업을 모은다.
            Dim weeklyOnce = True
            For Each cl In classes
                ' Each entry holds the grade at index 0 and the class at index 1.
                Dim g As Integer = cl(0), b As Integer = cl(1)
                Dim ranges = repo.LoadWeekRangesForJeondam(teacher, g, b, hakki, yr)
                Dim week = FindWeekByDate(ranges, target, yr)
                ' Classes whose ranges do not contain the date are skipped. If every class is
                ' skipped, tc.week stays 0, and the message at the end reports that the date is
                ' out of range.
                If week <= 0 Then Continue For
                If weeklyOnce Then
                    tc.week = week        ' 첫 학급의 주차를 대표로
                    weeklyOnce = False
                End If

                Dim data As Weekly.WeeklyPlanData = repo.LoadWeekForJeondam(teacher, g, b, hakki, yr, week)
                If data Is Nothing OrElse data.Lessons Is Nothing Then Continue For
                ' FillSijeong only sets lunchTime when the schedule has a lunch slot, so the check
                ' below keeps trying later classes until one supplies it.
                Dim sij As 학급시정 = SafeSijeong(g, b)
                ' 시정(점심 시각 등)은 아직 비어 있을 때 한 번만 채운다.
                If tc.lunchTime = "" Then FillSijeong(tc, sij, target)

                For Each l In data.Lessons.Where(Function(x) x.DayIndex = dayIdx AndAlso Not x.IsEmpty)
                    ' 학급 표식이 붙은 교과는 그 학급의 수업일 때만 표시한다.
                    Dim tmpSeq = 0, tmpPage = 0
                    Dim subjPlain As String = Weekly.WeeklyPlanService.ParseJeondamClass(l.SubjectCode, tmpSeq, tmpPage)
                    ' A code carrying a class marker is kept only in the matching class. For
                    ' example, a code marked 3 and 2 appears in class 3-2 and is skipped in 3-1;
                    ' unmarked codes pass everywhere.
                    If tmpSeq >= 1 AndAlso tmpPage >= 1 AndAlso (tmpSeq <> g OrElse tmpPage <> b) Then Continue For
                    ' 1글자 교과가 내 전담 교과에 없으면 건너뛴다.
                    If mySubj IsNot Nothing AndAlso mySubj.Count > 0 AndAlso
                       subjPlain <> "" AndAlso subjPlain.Length = 1 AndAlso Not mySubj.Contains(subjPlain) Then Continue For
                    ' The already parsed plain subject is passed as an override, so ToPeriod does
                    ' not parse the marker a second time.
                    Dim p As TodayPeriod = ToPeriod(l, g, $"{g}-{b}", sij, subjPlain, hakki)
                    tc.periods.Add(p)
                Next
            Next

            ' Lessons from all classes are merged, then sorted by period and then by classId text,
            ' so two classes in the same period appear in string order of their ids.
            tc.periods = tc.periods.OrderBy(Function(p) p.period).ThenBy(Function(p) p.classId).ToList()
            CollapseHoliday(tc)
            If tc.periods.Count = 0 AndAlso Not tc.isHoliday Then
                tc.message = If(tc.week = 0,
                    $"이 날짜는 {yr}학년도 주차 밖입니다.",
                    "이 날에는 전담 연간시간표에 잡힌 수업이 없습니다.")
            End If
            Return tc
        End Function

        ''' <summary>내 전담 교과 — 서버에 저장한 계획의 교과를 1글자 약칭으로 모은다.
        '''  서버를 쓰지 않거나 불러오지 못하면 Nothing.</summary>
        Private Function LoadMySubjectsFromTukPlan(teacher As String, hakki As String, yr As String) As HashSet(Of String)
            ' Any exception, disabled server use, unknown teacher id or empty result gives
            ' Nothing, which the caller treats as "do not filter by subject".
            Try
                If Not Services.EduApiClient.UseServerApi() Then Return Nothing
                Dim tid As String = Modules.Jeondam.JeondamRoster.ResolveTeacherId(teacher, yr)
                If tid = "" Then Return Nothing
                ' Any semester text containing "2" maps to the second semester; everything else,
                ' including the year-long key, maps to the first.
                Dim tj As String = If(hakki.Contains("2"), "2학기", "1학기")
                Dim rows = Services.EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), If(AppSettings.gSchool, ""), yr, tj, tid)
                If rows Is Nothing OrElse rows.Count = 0 Then Return Nothing
                Dim subjects = New HashSet(Of String)()
                For Each r In rows
                    ' Rows without a subject key, or with a blank subject, are skipped; the rest
                    ' are reduced to one-character abbreviations so they compare with lesson
                    ' codes.
                    Dim code As String = (If(r.ContainsKey("subject"), r("subject"), "")).Trim()
                    If code = "" Then Continue For
                    subjects.Add(SubjAbbr(code))
                Next
                Return If(subjects.Count > 0, subjects, Nothing)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>교과 화면명 → 1글자 약칭 (같은 약칭이면 같은 색).</summary>
        Public Function SubjAbbr(name As String) As String
            ' Spaces are removed first, so "안전한 생활" and "안전한생활" both hit the same case. Inputs of
            ' zero or one character are returned unchanged.
            Dim n = If(name, "").Replace(" ", "").Trim()
            If n.Length <= 1 Then Return n
            Select Case n
                Case "바른생활", "바생", "통합(바)" : Return "바"
                Case "슬기로운생활", "슬생", "통합(슬)" : Return "슬"
                Case "즐거운생활", "즐생", "통합(즐)" : Return "즐"
                Case "창의적체험활동", "창체" : Return "창"
                Case "창체종합", "창체(종합)", "종합" : Return "종"
                Case "창체(자)", "자율자치활동", "자율·자치활동", "자율" : Return "자"
                Case "창체(동)", "동아리활동" : Return "동"
                Case "창체(진)", "진로활동" : Return "진"
                Case "입학초기적응", "입학초기적응활동", "입학초" : Return "입"
                Case "통합", "통합교과" : Return "통"
                Case "학교자율", "학교자율시간", "학교자율과정", "학자" : Return "학"
                Case "안전", "안전한생활" : Return "안"
            End Select
            ' 약칭 사전: 약칭의 교과 화면명이 같으면 그 약칭을 쓴다.
            Dim abbrs = New String() {
                "국", "수", "사", "과", "도", "실", "체", "음", "미", "영",
                "바", "슬", "즐", "통", "창", "자", "동", "진", "종", "안",
                "융", "학", "행", "봄", "여", "가", "겨"}
            ' This is a reverse lookup: if mapping an abbreviation to its display name gives this
            ' name, that abbreviation is used. Names matched nowhere fall back to their first
            ' character.
            For Each ab In abbrs
                If Weekly.WeeklyPlanService.ToSubjectName(ab) = n Then Return ab
            Next
            Return n.Substring(0, 1)
        End Function

        ''' <summary>교과코드 → 화면용 이름.</summary>
        Public Function SubjDisplayName(code As String) As String
            ' These codes get fixed display names here; every other code is resolved by the weekly
            ' plan service.
            Dim s = (If(code, "")).Trim()
            Select Case s
                Case "자" : Return "자율·자치활동"
                Case "동" : Return "동아리활동"
                Case "진" : Return "진로활동"
                Case "종" : Return "창체(종합)"
                Case "창" : Return "창체"
                Case "학" : Return "학교자율시간"
                Case "안" : Return "안전한 생활"
                Case "통" : Return "통합교과"
                Case "입" : Return "입학초기적응"
                Case "융" : Return "학교자율과정"
                Case "행" : Return "행사"
            End Select
            Return Weekly.WeeklyPlanService.ToSubjectName(code)
        End Function

        ' ─────────────────────────────────────────────────────────────
        '  공통 — 행사·시간·급식 등 보조 데이터 채우기
        ' ─────────────────────────────────────────────────────────────

        ''' <summary>2개 이상의 교시가 모두 내용 없는 1글자 행사 교과면
        '''  교시를 나열하는 대신 하루 행사로 요약한다.</summary>
        Private Sub CollapseHoliday(tc As TodayClass)
            ' A day already known as a holiday shows no periods, only the holiday name.
            If tc.isHoliday Then
                tc.periods.Clear()
                Return
            End If
            ' A period counts as an event placeholder only when its one-character code is unknown
            ' to both name mappings (each returns the code unchanged) and it has no unit, topic or
            ' lesson number. A single period never collapses.
            Dim allSame = tc.periods.Count >= 2 _
                AndAlso tc.periods.All(Function(p)
                                           Return p.subjCode.Length = 1 AndAlso
                                                  Weekly.WeeklyPlanService.ToSubjectName(p.subjCode) = p.subjCode AndAlso
                                                  SubjDisplayName(p.subjCode) = p.subjCode AndAlso
                                                  p.unit = "" AndAlso p.topic = "" AndAlso p.lesson = ""
                                       End Function)
            If allSame Then
                tc.isHoliday = True
                ' The codes are joined in period order, so periods coded X, Y and Z give the
                ' holiday name "XYZ".
                tc.holidayName = String.Concat(tc.periods.Select(Function(p) p.subjCode))
                tc.periods.Clear()
            End If
        End Sub

        ''' <summary>날짜의 하루 뼈대 — 날짜·요일·학년도·학교 정보.</summary>
        Private Function NewHeader(target As Date) As TodayClass
            ' Settings values that are Nothing become empty strings, so the JSON never carries
            ' nulls for these fields.
            Dim tc As New TodayClass
            tc.date = target.ToString("yyyy-MM-dd")
            tc.weekday = WeekdayKo(target)
            tc.year = AppSettings.gYear
            tc.school = If(AppSettings.gSchool, "")
            tc.sido = If(AppSettings.gCity, "")
            tc.teacher = If(AppSettings.gTeacher, "")
            Return tc
        End Function

        ''' <summary>주간 수업 PeriodLesson → 하루 수업 TodayPeriod.</summary>
        Private Function ToPeriod(l As Weekly.PeriodLesson, haknyun As Integer, classId As String,
                                  sij As 학급시정, Optional codeOverride As String = Nothing,
                                  Optional hakki As String = "") As TodayPeriod
            Dim p As New TodayPeriod
            p.period = l.Period
            ' An override is used as given, even when empty; otherwise the lesson's own code is
            ' trimmed.
            Dim code As String = If(codeOverride Is Nothing, If(l.SubjectCode, "").Trim(), codeOverride)
            If codeOverride Is Nothing Then
                ' 순번·학급 표식이 붙은 코드는 교과만 남긴다
                Dim seq As Integer = 0, pg As Integer = 0
                Dim plain As String = Weekly.WeeklyPlanService.ParseJeondamClass(code, seq, pg)
                ' If parsing leaves nothing, the raw code is kept rather than blanked.
                If plain <> "" Then code = plain
            End If
            p.subjCode = code
            p.subjName = SubjDisplayName(code)
            p.kind = If(l.Tag, "")
            ' An explicit tag wins; "fixed" is only used when there is no tag and the lesson is
            ' marked fixed.
            If p.kind = "" AndAlso l.IsFixed Then p.kind = "fixed"
            p.classId = classId
            p.unit = If(l.UnitName, "")
            p.topic = If(l.LearningContent, "")
            p.lesson = If(l.Chasi, "")
            p.pages = If(l.Page, "")
            p.materials = If(l.Material, "")
            p.related = If(l.Related, "")
            p.note = If(l.Note, "")
            p.seq = l.AssignSun
            p.time = PeriodTime(sij, l.Period)

            ' 교과서 출판사 — 검인정 교과이면 설정에 정해 둔 출판사를 붙인다.
            If TextbookLinks.Is검인정교과(haknyun, code) Then
                Try
                    ' The publisher setting key combines the grade and the display name, not the
                    ' code. Lookup failures leave publisher unset.
                    p.publisher = If(Data.EasyEduDb.GetSetting($"검인정_{haknyun}_{p.subjName}", ""), "").Trim()
                Catch
                End Try
            End If

            ' 연계 — 교과 링크 + '투클우선' 설정
            Dim 투클우선 As String = ""
            ' The priority setting key combines the grade and the raw code; a failed lookup leaves
            ' it empty.
            Try
                투클우선 = If(Data.EasyEduDb.GetSetting($"투클우선_{haknyun}_{code}", ""), "")
            Catch
            End Try
            p.links = TextbookLinks.LinksFor(haknyun, code, p.publisher, 투클우선)
            ' 수업 칸 글에 적힌 URL 도 링크로 붙인다
            p.links.AddRange(TextbookLinks.ExtractUrls(
                $"{p.topic}" & vbLf & $"{p.materials}" & vbLf & $"{p.note}", 3))

            ' 차시 딥링크 — 단원·쪽수로 찾은 링크를 맨 앞에 두고, 같은 사이트의 일반 링크는 뺀다.
            '  창체계열은 제외
            If hakki <> "" AndAlso Not TextbookLinks.Is창체계열(code) Then
                ' Deep links are only looked up when a semester is known and the subject is not a
                ' creative-activity subject.
                Dim deep = ChasiLinkService.DeepLinksFor(haknyun, hakki, code, p.publisher, p.unit, p.pages, p.topic)
                If deep.Count > 0 Then
                    For Each sk In deep
                        Dim siteKey = TextbookLinks.SiteKeyOf(sk.Url)
                        ' Ordinary links that point to the same site as a deep link are removed,
                        ' so each site appears once. A link without a site key removes nothing.
                        If siteKey <> "" Then p.links.RemoveAll(Function(x) x.Kind <> "deep" AndAlso TextbookLinks.SiteKeyOf(x.Url) = siteKey)
                    Next
                    ' Deep links go in front of the remaining links, in the order the service
                    ' returned them.
                    p.links.InsertRange(0, deep)     ' 딥링크를 맨 앞으로
                End If
            End If
            Return p
        End Function

        ''' <summary>날짜의 공휴일·학년행사·학교행사·비교과행사 채우기 — 전 경로 공통.
        '''  날짜는 yyyy-MM-dd 로 맞춰 비교한다.</summary>
        Private Sub FillHolidayAndEvents(tc As TodayClass, haknyun As Integer, ban As Integer, target As Date)
            ' Stored dates go through NormDate, so values written with dots or slashes still
            ' compare equal to this dashed key.
            Dim ds As String = target.ToString("yyyy-MM-dd")

            ' 공휴일
            Try
                ' Holidays are read per grade; the subject-teacher path passes 0. The first
                ' matching row supplies the name.
                Dim hol = Data.EasyEduDb.Get공휴일(haknyun)
                If hol IsNot Nothing Then
                    For Each r As DataRow In hol.Rows
                        If NormDate(r("날짜")) = ds Then
                            tc.isHoliday = True
                            tc.holidayName = Convert.ToString(r("휴일명")).Trim()
                            Exit For
                        End If
                    Next
                End If
            Catch
            End Try
            ' Saturday and Sunday are both flagged as weekend here, whatever the builder decided.
            If target.DayOfWeek = DayOfWeek.Saturday OrElse target.DayOfWeek = DayOfWeek.Sunday Then tc.isWeekend = True

            ' 학년행사
            If haknyun >= 1 Then
                Try
                    Dim hhh = Data.EasyEduDb.Get학년행사(haknyun)
                    If hhh IsNot Nothing Then
                        For Each r As DataRow In hhh.Rows
                            If NormDate(r("날짜")) <> ds Then Continue For
                            tc.events.Add(New TodayEvent With {.name = Col(r, "행사명"), .subject = Col(r, "적용과목"),
                                                               .source = "학년행사", .time = JoinTime(Col(r, "시작시간"), Col(r, "종료시간"))})
                        Next
                    End If
                Catch
                End Try
            End If

            ' 학교행사
            Try
                Dim shh = Data.EasyEduDb.Get학교행사()
                If shh IsNot Nothing Then
                    For Each r As DataRow In shh.Rows
                        If NormDate(r("날짜")) <> ds Then Continue For
                        ' 학년 필터
                        If haknyun >= 1 AndAlso shh.Columns.Contains("학년" & haknyun) Then
                            Dim g = Col(r, "학년" & haknyun).ToLowerInvariant()
                            If g <> "true" AndAlso g <> "1" Then Continue For
                        End If
                        Dim nm As String = Col(r, "행사명")
                        ' A school event whose name matches an event already added, such as a
                        ' grade event, is dropped so it is not shown twice.
                        If tc.events.Exists(Function(e) e.name = nm) Then Continue For   ' 이미 있는 행사면 생략
                        tc.events.Add(New TodayEvent With {.name = nm, .subject = Col(r, "적용과목"),
                                                           .source = "학교행사", .time = JoinTime(Col(r, "시작시간"), Col(r, "종료시간"))})
                    Next
                End If
            Catch
            End Try

            ' 비교과행사
            Try
                Dim cht = Data.EasyEduDb.Get비교과행사()
                If cht IsNot Nothing Then
                    For Each r As DataRow In cht.Rows
                        If NormDate(r("날짜")) <> ds Then Continue For
                        ' 대상학년 — 비었거나 '전'이 들어 있거나 해당 학년이면 표시
                        If haknyun >= 1 AndAlso cht.Columns.Contains("대상학년") Then
                            Dim tg As String = Col(r, "대상학년")
                            ' The test is a plain text search, so a target such as "1,3" matches
                            ' grades 1 and 3. Empty targets or targets containing "전" match every
                            ' grade. Unlike school events, these are not checked against names
                            ' already added.
                            If tg <> "" AndAlso Not tg.Contains("전") AndAlso Not tg.Contains(haknyun.ToString()) Then Continue For
                        End If
                        tc.events.Add(New TodayEvent With {.name = Col(r, "행사명"), .subject = Col(r, "적용과목"),
                                                           .source = "비교과행사", .time = JoinTime(Col(r, "시작시간"), Col(r, "종료시간"))})
                    Next
                End If
            Catch
            End Try
        End Sub

        ''' <summary>학급의 학급시정 — 로드 실패 시 Nothing.</summary>
        Private Function SafeSijeong(haknyun As Integer, ban As Integer) As 학급시정
            Try
                ' An empty third argument is passed; any load error becomes Nothing, and every
                ' caller treats Nothing as "no schedule".
                Return SijeongStore.읽기(haknyun, ban, "")
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>급식알림 설정 — 직접 입력한 급식 시간과 시뮬레이션 시각.</summary>
        Private Sub 급식알림적용(tc As TodayClass)
            Try
                ' Any failure leaves mealAlarm, lunchTime and simNow untouched.
                Dim a As MealAlarmSetting = MealAlarm.Load()
                tc.mealAlarm = a
                ' 급식알림에 '직접' 입력한 시간이 있으면 그것으로 점심 시각을 덮는다
                If a.mode = "직접" AndAlso a.start <> "" AndAlso a.end <> "" Then tc.lunchTime = a.start & "~" & a.end
                ' The simulated "now" comes from an environment variable; if it is unset it
                ' becomes an empty string.
                tc.simNow = If(Environment.GetEnvironmentVariable("EASYEDU_TODAYPET"), "").Trim()
            Catch
            End Try
        End Sub

        ''' <summary>학급시정의 급식 시각과, 오늘이면 지금 몇 교시인지 채운다.</summary>
        Private Sub FillSijeong(tc As TodayClass, sij As 학급시정, target As Date)
            If sij Is Nothing Then Return
            Try
                ' 급식 시각 — 예: "12:10~13:00"
                Dim lu = sij.급식시각()
                ' A negative start minute means there is no lunch slot, and lunchTime is then left
                ' as it was.
                If lu IsNot Nothing AndAlso lu.Item1 >= 0 Then tc.lunchTime = 시각글(lu.Item1) & "~" & 시각글(lu.Item2)
                ' 오늘이면 '지금 몇 교시인가'
                If target.Date = Date.Today Then
                    ' Minutes since midnight are compared against half-open slots [start, end). At
                    ' 09:05 (545 minutes), a period running from 540 to 580 matches, while one
                    ' ending exactly at 545 does not.
                    Dim nowMin As Integer = Date.Now.Hour * 60 + Date.Now.Minute
                    For Each d In sij.하루()
                        If d.갈래 = "교시" AndAlso nowMin >= d.시작 AndAlso nowMin < d.끝 Then
                            tc.nowPeriod = d.번호
                            Exit For
                        End If
                    Next
                End If
            Catch
            End Try
        End Sub

        ''' <summary>교시 → '시작~끝' — 학급시정에서. 예: 1교시 "09:00~09:40".</summary>
        Private Function PeriodTime(sij As 학급시정, period As Integer) As String
            ' No schedule, an unknown period (negative start) or any exception all give an empty
            ' time string.
            If sij Is Nothing Then Return ""
            Try
                Dim t = sij.교시시각(period)
                If t Is Nothing OrElse t.Item1 < 0 Then Return ""
                Return 시각글(t.Item1) & "~" & 시각글(t.Item2)
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>분(0시 기준) → "HH:MM".</summary>
        Private Function 시각글(min As Integer) As String
            ' Minutes are split into hours and minutes, each padded to two digits; for example,
            ' 545 becomes "09:05" and 610 becomes "10:10".
            If min < 0 Then Return ""
            Return (min \ 60).ToString("00") & ":" & (min Mod 60).ToString("00")
        End Function

        ' ─────────────────────────────────────────────────────────────
        '  날짜 ↔ 학년도 환산
        ' ─────────────────────────────────────────────────────────────

        Public Function SemesterOf(target As Date) As String
            ' 주가 속한 월요일 기준 — 3월~7월이면 1학기, 아니면 2학기
            Dim monday As Date = target.AddDays(-CInt((CInt(target.DayOfWeek) + 6) Mod 7))
            ' The week's Monday is used so that a week crossing a month edge gets a single
            ' semester. A Saturday in early March whose Monday falls in February counts as the
            ' second semester.
            Return If(monday.Month >= 3 AndAlso monday.Month <= 7, "1학기", "2학기")
        End Function

        ''' <summary>날짜가 속한 학년도 주차 번호 — 0 이면 범위 밖.</summary>
        Public Function FindWeekByDate(ranges As List(Of Weekly.WeekRange), target As Date, yr As String) As Integer
            If ranges Is Nothing OrElse ranges.Count = 0 Then Return 0
            Dim y As Integer = 0
            ' A year that does not parse falls back to the year in the settings.
            Integer.TryParse(yr, y)
            If y = 0 Then y = AppSettings.gYearInt

            For Each r In ranges
                Dim st As Date = MdToDate(r.StartMd, y)
                Dim en As Date = MdToDate(r.EndMd, y)
                ' Unparseable dates come back as the default Date, and such ranges are skipped.
                ' The end date is only checked for validity; it does not bound the match.
                If st = Nothing OrElse en = Nothing Then Continue For
                ' (DayOfWeek + 6) Mod 7 is the number of days since Monday; for a Wednesday start,
                ' 3 + 6 = 9 and 9 Mod 7 = 2, so two days are subtracted.
                Dim stMon As Date = st.AddDays(-CInt((CInt(st.DayOfWeek) + 6) Mod 7))
                ' 시작일이 속한 주의 월요일~일요일
                If target.Date >= stMon AndAlso target.Date <= stMon.AddDays(6) Then Return r.WeekNumber
            Next
            Return 0
        End Function

        ''' <summary>"M.d" → Date 로 환산 — 1~2월은 그다음 해의 날짜다.</summary>
        Public Function MdToDate(md As String, yr As Integer) As Date
            ' Fewer than two parts, non-numeric parts or an impossible date (such as month 13) all
            ' give the default Date.
            Dim p = If(md, "").Trim().Split(CChar("."))
            If p.Length < 2 Then Return Nothing
            Dim m As Integer, d As Integer
            If Not Integer.TryParse(p(0).Trim(), m) OrElse Not Integer.TryParse(p(1).Trim(), d) Then Return Nothing
            Try
                ' January and February belong to the school year that started the previous spring,
                ' so "2.28" with year y becomes February 28 of y + 1.
                Return New Date(If(m <= 2, yr + 1, yr), m, d)
            Catch
                Return Nothing
            End Try
        End Function

        ''' <summary>날짜의 요일 번호 — 0=월 … 6=일</summary>
        Public Function DayIndexOf(d As Date) As Integer
            ' DayOfWeek counts Sunday as 0, so Sunday gives (0 + 6) Mod 7 = 6 and Monday gives 0.
            Return (CInt(d.DayOfWeek) + 6) Mod 7
        End Function

        ''' <summary>
        ''' Indexes the Monday-first name table with DayIndexOf, so index 0 is "월".
        ''' </summary>
        Public Function WeekdayKo(d As Date) As String
            Dim names As String() = {"월", "화", "수", "목", "금", "토", "일"}
            Return names(DayIndexOf(d))
        End Function

        ' ─────────────────────────────────────────────────────────────
        '  소 유틸
        ' ─────────────────────────────────────────────────────────────

        ''' <summary>날짜 값을 yyyy-MM-dd 로 표준화. 파싱 안 되면 정리한 원문 그대로 반환한다.</summary>
        Private Function NormDate(v As Object) As String
            ' Dots and slashes become dashes before parsing, and parsing follows the current
            ' culture. Null and DBNull become an empty string, which never equals a date key.
            Dim s As String = (If((v IsNot Nothing AndAlso v IsNot DBNull.Value), Convert.ToString(v), "")).Trim().Replace(".", "-").Replace("/", "-")
            Dim d As Date
            If Date.TryParse(s, d) Then Return d.ToString("yyyy-MM-dd")
            Return s
        End Function

        ''' <summary>
        ''' Missing columns, null or DBNull values and any exception all give "", so callers can
        ''' build events from partial tables.
        ''' </summary>
        Private Function Col(r As DataRow, name As String) As String
            Try
                If Not r.Table.Columns.Contains(name) Then Return ""
                Dim v = r(name)
                Return (If(v IsNot Nothing AndAlso v IsNot DBNull.Value, Convert.ToString(v), "")).Trim()
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>시작~종료 → "A~B" (같거나 빈 경우 처리)</summary>
        Private Function JoinTime(a As String, b As String) As String
            ' An empty start gives the end alone, and an equal or empty end gives the start alone;
            ' "09:00" and "10:00" give "09:00~10:00".
            If a = "" Then Return b
            If b = "" OrElse a = b Then Return a
            Return a & "~" & b
        End Function

    End Module

End Namespace
