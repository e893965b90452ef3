' Gathers per-class weekly timetables and layered overlays for a school-wide timetable grid, then
' prepares the week selector and triggers rendering. LoadDemo fills the shared dictionaries
' (parsed, teacherOf, classList, weekLabels) with sample classes and hands off to FinishLoad.
' FinishLoad merges the roster classes, sorts them, builds the week combo and renders.
' BuildExtraData reads roster rows plus the server's teacher list, per-teacher plans and school
' events into the extra rows and into planOverlay, planTeacherOverlay and bigyoOverlay. DayEntries
' later combines base cells, plan or jeondam cells and event overlays for one class, week and
' weekday, so those dictionaries must be filled before a render reads them.
Imports System.Text.RegularExpressions
Imports DevExpress.XtraBars.Ribbon
Imports DevExpress.XtraEditors
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.WindowsMailClient.Helpers
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Forms
    ' ══════════════════════════════════════════════════════════════════════
    '  전학교시간표
    ' ══════════════════════════════════════════════════════════════════════
    Partial Public Class SchoolAllTimetableForm
        Inherits EduXtraForm

        ' ══════════════════════════════════════════════════════════════
        ' 영역  ①  필드 / 데이터 모델 선언
        ' ══════════════════════════════════════════════════════════════

        ' 파싱 결과  KEY="학년-반" -> (주차번호 -> WeekData)
        ' 각 반이 마지막으로 저장된 타임스탬프 (UpdatedAt)
        ' 전담강의 결과  KEY="학년-반" -> (주차번호 -> WeekData)
        ' 존재하는 학급 목록 [[학년,반]] (정렬됨)
        ' 주차번호 -> 기간라벨

        ' ── 전담강사 / 비교과 행 ──
        ' KEY -> (요일 -> 8칸 배열)
        ' KEY -> 행사 목록 [날짜, 시작교시, 끝교시, 표시]

        ' [오버레이] 학급 KEY -> (요일 -> 8칸 전담 과목). 존재하면 전담강의 결과를 대신한다.
        ' [오버레이] 학급 KEY -> (요일 -> 8칸 전담강사 이름)
        ' [오버레이] 학년 -> 학교행사 목록 [반, 날짜, 시작교시, 끝교시, 표시, owner]

        ' ── 이벤트 억제 ──
        ' 교사 로스터 데이터 행


        ''' <summary>
        ''' 파싱 완료 후 공통 마무리 — 로스터의 학급을 보장하고 주차 콤보를 구성한 뒤 렌더한다.
        ''' </summary>
        Private Sub FinishLoad(ByVal sem As String)
            ' 서버가 준 행뿐 아니라 rosterRows(로스터)의 모든 학급을 classList 에 보장한다.
            Try
                ' A roster row becomes a class entry only when its grade text ends in 학년 with a
                ' number from 1 to 6 and its class number is at least 1; for example grade "3학년"
                ' and class "2반" give key "3-2". Rows such as the 전담 or 비교과 ones fail the suffix
                ' test and are skipped, and the seen set keeps a class already in classList from
                ' being added twice.
                If rosterRows IsNot Nothing Then
                    Dim seen As New HashSet(Of String)
                    For Each c In classList : seen.Add(c(0) & "-" & c(1)) : Next
                    For Each r In rosterRows
                        Dim gt As String = If(r.ContainsKey("grade"), r("grade"), "")
                        If Not gt.EndsWith("학년") Then Continue For
                        Dim gn As Integer = 0 : Integer.TryParse(gt.Replace("학년", ""), gn)
                        If gn < 1 OrElse gn > 6 Then Continue For
                        Dim ct As String = If(r.ContainsKey("class"), r("class"), "")
                        Dim cn As Integer = 0 : Integer.TryParse(ct.Replace("반", "").Trim(), cn)
                        If cn < 1 Then Continue For
                        Dim k = gn & "-" & cn
                        If Not seen.Contains(k) Then seen.Add(k) : classList.Add({gn, cn})
                    Next
                End If
            Catch
            End Try
            ' Sorts by grade, then by class, so {2,1},{1,2},{1,1} become {1,1},{1,2},{2,1}. It
            ' runs even if the roster merge above threw partway, keeping every class added before
            ' the exception.
            classList.Sort(Function(x, y) If(x(0) <> y(0), x(0).CompareTo(y(0)), x(1).CompareTo(y(1))))
            ' 콤보 구성 (weekLabels — 주차번호->기간).
            suppressEvents = True
            ' The suppressEvents flag is raised just before this and lowered after the selection
            ' is set, so every combo change made here happens while it is on. Each label is the
            ' week number plus 주차, followed by the period in parentheses when one is known; for
            ' example key 3 with a non-empty period gives "3주차  (period)".
            WeekComboBox.Items.Clear()
            For Each kv In weekLabels
                Dim wl As String = kv.Key & "주차"
                If kv.Value <> "" Then wl &= "  (" & kv.Value & ")"
                WeekComboBox.Items.Add(wl)
            Next
            If WeekComboBox.Items.Count > 0 Then
                ' The index from TodayWeekIndex is used only when it is a valid combo index; any
                ' other value, including a negative one, falls back to the first week.
                Dim ti As Integer = TodayWeekIndex()
                WeekComboBox.SelectedIndex = If(ti >= 0 AndAlso ti < WeekComboBox.Items.Count, ti, 0)
            End If
            suppressEvents = False
            ' With no classes at all, the loading cover is hidden, a placeholder message and zero
            ' counts are shown and the calendar dots are refreshed. The method then returns before
            ' SyncCalToCurrentWeek and RenderWeek run, and a failure while hiding the cover is
            ' ignored so the empty screen still appears.
            If classList.Count = 0 Then
                Try
                    ShowLoadingCover(False)      ' 빈 학급 — 로딩커버 해제 후 빈 화면
                Catch
                End Try
                ShowCards(False)
                ClearGridWithMessage("받은 자료가 없습니다.  각 반에서 연간시간표를 저장하면 여기에 모입니다.")
                lblStatus.Text = "학기: " & sem & "  ·  전학급 자료 없음" : lblCount.Text = "총 0학급"
                RefreshCalDots()
                Exit Sub
            End If
            ' Calendar dots are refreshed and the calendar is synced to the selected week before
            ' the grid is rendered.
            RefreshCalDots()
            SyncCalToCurrentWeek()
            RenderWeek()
        End Sub

        ' ── 데모 로더 ─────────────
        ' 학급별로 단원/주제 이름·전담 선생님이 달라지도록 구성.
        Private Sub LoadDemo()
            ' Every shared dictionary and list is emptied first, so demo data never mixes with
            ' data left from an earlier load.
            parsed.Clear()
            jeondam.Clear()
            teacherOf.Clear()
            classList.Clear()
            weekLabels.Clear()
            extraKeys.Clear()
            extraLabels.Clear()
            extraCat.Clear()
            extraTeacherWeek.Clear()
            extraBigyoEvents.Clear()
            planOverlay.Clear()
            bigyoOverlay.Clear()
            classStamp.Clear()

            ' 전담 선생님 풀
            Dim teacherNames = New String() {"김서연", "박도윤", "이하은", "정시우", "최지아", "한예준", "오수빈", "윤지호", "장민서", "서준우", "문가은", "임채원"}

            ' ── 모든 학급 : 1학년 1반 ~ 6학년 2반 ──
            Dim t = 0
            ' Builds twelve classes, grades 1 to 6 with classes 1 and 2 each. Each class holds
            ' only week 3, and the counter t walks the teacher pool with Mod, so the twelve
            ' classes take the twelve names in order.
            For g As Integer = 1 To 6
                For b As Integer = 1 To 2
                    Dim wd = DemoWeek(g, b)
                    Dim key = g & "-" & b
                    Dim weekMap As New Dictionary(Of Integer, WeekData)
                    weekMap(3) = wd
                    parsed(key) = weekMap
                    teacherOf(key) = teacherNames(t Mod teacherNames.Length)
                    classList.Add({g, b})
                    t += 1
                Next
            Next
            ' Only week 3 is labelled, matching the single week stored per class, so FinishLoad
            ' builds a one-item combo and renders it.
            weekLabels(3) = "4.14~4.18"
            FinishLoad("1학기")

        End Sub

        ' 시연용 한 주차 데이터 — 학년/반에 따라 전담수업 배치 및 단원(주제)명이 달라짐
        Private Function DemoWeek(g As Integer, b As Integer) As WeekData
            Dim wd As New WeekData
            wd.Period = "4.14~4.18"

            ' byDay maps weekday keys 0 to 4 to lists of [subject, category] pairs. Grades 1 and 2
            ' get no jeondam cells, while grades 3 to 6 do, with 실과 replacing 과학 from grade 5.
            Dim byDay As New Dictionary(Of Integer, List(Of String()))

            ' ── 1~2학년 : 전담 없음 ──
            If g <= 2 Then
                byDay(0) = ParseCells("국어", "수학", "통합", "통합", "창체|fixed")
                byDay(1) = ParseCells("국어", "국어", "수학", "통합", "통합")
                byDay(2) = ParseCells("수학", "국어", "통합", "창체|fixed")
                byDay(3) = ParseCells("국어", "수학", "통합", "통합", "안전")
                byDay(4) = ParseCells("국어", "수학", "통합", "개교기념일|holiday")
            Else
                ' ── 3~6학년 : 전담수업이 시연에 나오도록 배당
                Dim sci = If(g >= 5, "실과", "과학")
                byDay(0) = ParseCells("국어", "수학", "사회", sci, "영어|jeondam", "체육|jeondam")
                byDay(1) = ParseCells("국어", "수학", "도덕", "체육|jeondam", "음악|jeondam", "창체|fixed")
                byDay(2) = ParseCells("국어", "수학", "사회", "미술|jeondam", "미술|jeondam", "보건|bigyo")
                byDay(3) = ParseCells("국어", "수학", sci, "영어|jeondam", "체육|jeondam", "음악|jeondam")
                byDay(4) = ParseCells("국어", "수학", "사회", "창체|fixed", "개교기념일|holiday")
                ' 학급별(b) 데이터 변화 : 같은 주차라도 2반은 요일 강의순 약간 다름
                If b = 2 Then
                    ' For class 2 the lists under day keys 1 and 3 are rotated by one, so the
                    ' first period's subject moves to the end.
                    byDay(1) = Rotate(byDay(1), 1)
                    byDay(3) = Rotate(byDay(3), 1)
                End If
                ' 학년별 행사 변화 : 3·4학년은 수요일이 현장체험학습
                If g = 3 OrElse g = 4 Then
                    ' For grades 3 and 4, day 2 is replaced entirely by four event cells.
                    byDay(2) = ParseCells("현장체험학습|event", "현장체험학습|event", "현장체험학습|event", "현장체험학습|event")
                End If
            End If

            ' Splits the pairs into parallel arrays, with names in Days and categories in Cats at
            ' the same index, which is the layout DayEntries reads back.
            For i As Integer = 0 To 4
                Dim ls As New List(Of String)
                Dim lc As New List(Of String)
                For Each e In byDay(i)
                    ls.Add(e(0)) : lc.Add(e(1))
                Next
                wd.Days(i) = ls.ToArray
                wd.Cats(i) = lc.ToArray
            Next
            Return wd
        End Function
        ' "국어|fixed" 형태 문자열을 ["국어","fixed"] 배열 리스트로
        Private Function ParseCells(ParamArray items As String()) As List(Of String())
            ' Each "name|category" item splits on the bar, and without a bar the category defaults
            ' to normal; so "국어" gives ["국어","normal"] and "체육|jeondam" gives ["체육","jeondam"].
            Dim res As New List(Of String())
            For Each it In items
                Dim p = it.Split("|"c)
                res.Add({p(0), If(p.Length > 1, p(1), "normal")})
            Next
            Return res
        End Function
        ' n칸 회전
        Private Function Rotate(a As List(Of String()), n As Integer) As List(Of String())
            ' Element i of the result is a((i + n) Mod Count), so n = 1 on [A, B, C] gives [B, C,
            ' A]; the input list is left unchanged.
            Dim r As New List(Of String())
            For i As Integer = 0 To a.Count - 1
                r.Add(a((i + n) Mod a.Count))
            Next
            Return r
        End Function


        ' ══════════════════════════════════════════════════════════════
        ' 영역  ③  전학교시간표 셀 생성
        ' ══════════════════════════════════════════════════════════════

        ' 현재 콤보에서 선택된 주차번호 (콤보 순서 = weekLabels 키 순서)
        Private Function CurrentWeekNum() As Integer
            ' The combo was filled by walking weekLabels, so combo index i is read as the i-th key
            ' of that same enumeration. With no valid selection the first week is returned, and -1
            ' means there are no weeks at all.
            Dim keys As List(Of Integer) = New List(Of Integer)(weekLabels.Keys)
            Dim i As Integer = WeekComboBox.SelectedIndex
            If i >= 0 AndAlso i < keys.Count Then Return keys(i)
            If keys.Count > 0 Then Return keys(0)
            Return -1
        End Function
        ' 한 반 × 한 주차 × 한 요일 → 요일행에 들어갈 강의 목록 (최대 8칸).
        '   각 항목은 [0]=교시 [1]=과목명 [2]=cat.
        Private Function DayEntries(key As String, weekNum As Integer, d As Integer) As List(Of Object())
            ' A missing class or week leaves wd Nothing, so the day has no base cells, but
            ' overlays can still fill it.
            Dim wd As WeekData = Nothing
            Dim wm As Dictionary(Of Integer, WeekData) = Nothing
            If Not parsed.TryGetValue(key, wm) OrElse Not wm.TryGetValue(weekNum, wd) Then wd = Nothing
            Dim dayArr As String() = Nothing
            Dim catArr As String() = Nothing
            If wd IsNot Nothing Then
                wd.Days.TryGetValue(d, dayArr)
                wd.Cats.TryGetValue(d, catArr)
            End If
            Dim planArr As String() = Nothing
            Dim hasPlan As Boolean = False
            Dim pm As Dictionary(Of Integer, String()) = Nothing
            ' hasPlan becomes true as soon as the class has any plan overlay, even when that
            ' overlay has no array for this weekday. In that case no plan cells are added, and the
            ' jeondam results are still skipped for the whole class.
            If planOverlay.TryGetValue(key, pm) Then hasPlan = True : pm.TryGetValue(d, planArr)
            Dim jeonArr As String() = Nothing
            If Not hasPlan Then
                Dim jw As WeekData = Nothing
                Dim jm As Dictionary(Of Integer, WeekData) = Nothing
                If jeondam.TryGetValue(key, jm) AndAlso jm.TryGetValue(weekNum, jw) Then
                    jw.Days.TryGetValue(d, jeonArr)
                End If
            End If

            ' byLine is keyed by period 1 to 8, so each later layer replaces the earlier entry for
            ' the same period: the base cell first, then a plan or jeondam cell, then events in
            ' ApplyBigyoOverlay. Sorted keys keep the returned list in period order, with empty
            ' periods absent.
            Dim byLine As New SortedDictionary(Of Integer, Object())
            For i As Integer = 0 To 7
                Dim cell As String = If(dayArr IsNot Nothing AndAlso i < dayArr.Length, (dayArr(i) & "").Trim(), "")
                If cell <> "" Then
                    ' A missing or empty category is treated as normal.
                    Dim c As String = If(catArr IsNot Nothing AndAlso i < catArr.Length AndAlso catArr(i) <> "", catArr(i), "normal")
                    byLine(i + 1) = New Object() {i + 1, cell, c}
                End If
                If hasPlan Then
                    Dim pc As String = If(planArr IsNot Nothing AndAlso i < planArr.Length, (planArr(i) & "").Trim(), "")
                    If pc <> "" Then byLine(i + 1) = New Object() {i + 1, pc, "jeondam"}
                ElseIf jeonArr IsNot Nothing AndAlso i < jeonArr.Length Then
                    Dim js As String = (jeonArr(i) & "").Trim()
                    If js <> "" Then
                        ' A jeondam cell naming a different class is skipped, so "과학3-2" appears
                        ' as 과학 for key "3-2" but not for "3-1". A cell with no class pattern is
                        ' shown for every class that holds it.
                        Dim cls As String = ExtractClassKey(js)
                        If cls = "" OrElse cls = key Then byLine(i + 1) = New Object() {i + 1, SubjAbbr(js), "jeondam"}
                    End If
                End If
            Next

            ' Events are applied last, so they win over every other layer.
            ApplyBigyoOverlay(byLine, key, weekNum, d)

            Dim res As New List(Of Object())
            For Each kv In byLine : res.Add(kv.Value) : Next
            Return res
        End Function

        ' [오버레이 적용] 학교행사 — 해당 학년의 행사 중 같은 반(0=전체)·같은 날짜인 것의
        '   교시 범위(1~8)를 행사 표시로 채운다.
        Private Sub ApplyBigyoOverlay(byP As SortedDictionary(Of Integer, Object()), key As String, weekNum As Integer, d As Integer)
            Try
                ' The key must split into exactly two integer parts, or the entries stay
                ' unchanged. Every failure, including a bad year setting, is swallowed by the
                ' Catch, so the day still renders without events.
                Dim kparts = key.Split("-"c)
                If kparts.Length <> 2 Then Exit Sub
                Dim g As Integer = 0, b As Integer = 0
                If Not Integer.TryParse(kparts(0), g) OrElse Not Integer.TryParse(kparts(1), b) Then Exit Sub

                Dim list As List(Of Object()) = Nothing
                If Not bigyoOverlay.TryGetValue(g, list) OrElse list Is Nothing Then Exit Sub

                ' The year comes from AppSettings.gYear when it is set and from today otherwise;
                ' both the week label and the event dates are parsed against it.
                Dim y As Integer = If(AppSettings.gYear <> "", CInt(AppSettings.gYear), Date.Today.Year)
                Dim period As String = ""
                weekLabels.TryGetValue(weekNum, period)
                ' If the week's period cannot be parsed to a start date, no events are applied.
                ' The weekday index d is added as days, so d = 2 targets the start date plus two
                ' days.
                Dim startDt As Date = ParsePeriodStart(period, y)
                If startDt = Date.MinValue Then Exit Sub
                Dim targetDate As Date = startDt.AddDays(d)

                For Each ev In list
                    ' ev = {반, 날짜, 시작교시, 끝교시, 표시, owner}
                    Dim sw As Integer = CInt(ev(0))
                    ' Class 0 marks an event for the whole grade; otherwise only the matching
                    ' class number receives it.
                    If sw <> 0 AndAlso sw <> b Then Continue For      ' 전학급(0)/해당학급만
                    If ParseEventDate(CStr(ev(1)), y) <> targetDate Then Continue For
                    Dim st As Integer = CInt(ev(2))
                    Dim en As Integer = CInt(ev(3))
                    Dim lbl As String = CStr(ev(4))
                    ' Every period from start to end inclusive is overwritten with the event
                    ' label, so start 3 and end 5 fill periods 3, 4 and 5. Periods outside 1 to
                    ' MAX_PERIOD are ignored.
                    For s As Integer = st To en
                        If s >= 1 AndAlso s <= MAX_PERIOD Then byP(s) = New Object() {s, lbl, "bigyo"}
                    Next
                Next
            Catch
            End Try
        End Sub

        ' 과목명에서 첫 연속 비숫자 부분만 남긴다.
        '   "과학3-2" -> "과학", "미술5-1" -> "미술".  숫자 없으면 원문 그대로.
        Private Shared Function SubjAbbr(v As String) As String
            Try
                ' The pattern keeps the leading run of non-digits, trimmed. When the value starts
                ' with a digit, or the run is only whitespace, the whole input is returned, and
                ' Nothing becomes an empty string.
                Dim m = Regex.Match(If(v, ""), "^\D+")   ' 첫 연속 비숫자
                If m.Success AndAlso m.Value.Trim() <> "" Then Return m.Value.Trim()
            Catch
            End Try
            Return If(v, "")
        End Function
        ''' <summary>
        ''' Finds the first number-dash-number pair, allowing spaces around the dash, so "미술 5 - 1"
        ''' gives "5-1"; without such a pair the result is empty.
        ''' </summary>
        Private Shared Function ExtractClassKey(v As String) As String
            Try
                Dim m = Regex.Match(If(v, ""), "(\d+)\s*-\s*(\d+)")
                If m.Success Then Return m.Groups(1).Value & "-" & m.Groups(2).Value
            Catch
            End Try
            Return ""
        End Function


#Region "전학교시간표  —  전담강사 / 비교과 행 로드"

        ' 로스터의 전담강사·비교과 행을 추가하고, 전담강사 계획안과 학교행사를 서버에서 불러
        '   extraTeacherWeek / planOverlay / planTeacherOverlay / bigyoOverlay / extraBigyoEvents 를 채운다.
        Private Sub BuildExtraData(ByVal sido As String, ByVal school As String, ByVal year As String, ByVal sem As String)
            ' All extra rows and overlays are emptied first, so without roster rows the method
            ' returns with them empty.
            extraKeys.Clear()
            extraLabels.Clear()
            extraCat.Clear()
            extraTeacherWeek.Clear()
            extraBigyoEvents.Clear()
            planOverlay.Clear()
            bigyoOverlay.Clear()
            If rosterRows Is Nothing Then Exit Sub
            Dim schoolName As String = If(school, "").Trim()
            ' The school name gets the 초등학교 suffix unless it already ends with it or is empty. Any
            ' semester other than 2학기 is treated as 1학기.
            If schoolName <> "" AndAlso Not schoolName.EndsWith("초등학교") Then schoolName &= "초등학교"
            Dim semName As String = If(sem = "2학기", "2학기", "1학기")

            ' 로스터에서 전담 / 비교과 행 수집 (sort 순)
            Dim jeondamList As New List(Of Tuple(Of Integer, String))
            Dim bigyoList As New List(Of Tuple(Of Integer, String))
            ' Only rows with a non-empty class cell are kept. Rows whose grade is exactly 전담 or
            ' 비교과 are collected with their sort number, which is 0 when missing or unparsable, and
            ' both lists are then ordered by it.
            For Each row In rosterRows
                Dim grade As String = If(row.ContainsKey("grade"), row("grade"), "")
                Dim cls As String = If(row.ContainsKey("class"), row("class"), "").Trim()
                If cls = "" Then Continue For
                Dim sortNo As Integer = 0
                Integer.TryParse(If(row.ContainsKey("sort"), row("sort"), "0"), sortNo)
                If grade = "전담" Then jeondamList.Add(Tuple.Create(sortNo, cls))
                If grade = "비교과" Then bigyoList.Add(Tuple.Create(sortNo, cls))
            Next
            jeondamList.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))
            bigyoList.Sort(Function(a, b) a.Item1.CompareTo(b.Item1))

            ' 교사 이름 -> TeacherId
            Dim idOf As New Dictionary(Of String, String)
            Try
                ' The server teacher list maps each normalised name to its id, and the first
                ' teacher with a given name wins. Any failure leaves the map empty, so no plans
                ' are fetched.
                Dim teachers As List(Of Dictionary(Of String, String)) = EduApiClient.TukTeacherLoad(If(AppSettings.gCity, ""), schoolName, year)
                If teachers IsNot Nothing Then
                    For Each tr In teachers
                        Dim nm As String = NormNm(If(tr.ContainsKey("name"), tr("name"), ""))
                        Dim tid As String = If(tr.ContainsKey("id"), tr("id"), "").Trim()
                        If nm <> "" AndAlso Not idOf.ContainsKey(nm) Then idOf(nm) = tid
                    Next
                End If
            Catch
            End Try

            ' 전담강사 : 강의계획안(plan) → 교사 행 + 학급 오버레이
            For Each jt In jeondamList
                Dim label As String = jt.Item2
                ' A label already registered is skipped, so duplicates keep their first row, and
                ' because jeondam rows are handled before 비교과 rows, a label in both lists stays
                ' jeondam. The row is registered before the id lookup, so a teacher without an id
                ' still gets a row, just with no week data.
                If extraCat.ContainsKey(label) Then Continue For
                Dim nm As String = NormNm(label)
                extraKeys.Add(label)
                extraCat(label) = "jeondam"
                extraLabels(label) = label
                Dim tid As String = ""
                idOf.TryGetValue(nm, tid)
                If tid = "" Then Continue For
                Try
                    Dim planRows As List(Of Dictionary(Of String, String)) = EduApiClient.TukPlanLoad(If(AppSettings.gCity, ""), schoolName, year, semName, tid)
                    If planRows Is Nothing OrElse planRows.Count = 0 Then Continue For
                    Dim byDay As New Dictionary(Of Integer, String())
                    For Each pr In planRows
                        ' Day must be 0 to 4 and time must be at least 0 and below MAX_PERIOD.
                        ' Time is used directly as an index into the eight-slot arrays, so time 0
                        ' lands in period 1 when DayEntries reads them. Rows with bad numbers or
                        ' no subject are skipped.
                        Dim dayNo As Integer = DigitsToInt(If(pr.ContainsKey("day"), pr("day"), ""), -1)
                        Dim timeNo As Integer = DigitsToInt(If(pr.ContainsKey("time"), pr("time"), ""), -1)
                        If dayNo < 0 OrElse dayNo > 4 OrElse timeNo < 0 OrElse timeNo >= MAX_PERIOD Then Continue For
                        Dim subj As String = If(pr.ContainsKey("subject"), pr("subject"), "").Trim()
                        If subj = "" Then Continue For
                        Dim gNo As Integer = DigitsToInt(If(pr.ContainsKey("grade"), pr("grade"), ""), 0)
                        Dim cNo As Integer = DigitsToInt(If(pr.ContainsKey("cls"), pr("cls"), ""), 0)
                        ' The teacher's cell is the subject's first character plus grade and class
                        ' when present: subject 과학 with grade 3 and class 2 gives "과3-2", and
                        ' grade 3 with no class gives "과3". A later row for the same day and time
                        ' overwrites the earlier one.
                        Dim head As String = If(subj.Length > 0, subj.Substring(0, 1), "")
                        Dim cell As String = head
                        If gNo >= 1 Then cell = cell & gNo & If(cNo >= 1, "-" & cNo, "")
                        If Not byDay.ContainsKey(dayNo) Then byDay(dayNo) = New String(7) {}
                        byDay(dayNo)(timeNo) = cell
                        ' Only rows naming both a grade and a class feed the class overlays. The
                        ' subject initial goes into planOverlay and the teacher's label into
                        ' planTeacherOverlay at the same day and slot, and the per-class and
                        ' per-day arrays are created on first use.
                        If gNo >= 1 AndAlso cNo >= 1 AndAlso head <> "" Then
                            Dim ck As String = gNo & "-" & cNo
                            Dim pm As Dictionary(Of Integer, String()) = Nothing
                            If Not planOverlay.TryGetValue(ck, pm) Then
                                pm = New Dictionary(Of Integer, String())
                                planOverlay(ck) = pm
                            End If
                            Dim pa As String() = Nothing
                            If Not pm.TryGetValue(dayNo, pa) Then
                                pa = New String(7) {}
                                pm(dayNo) = pa
                            End If
                            pa(timeNo) = head
                            Dim tm As Dictionary(Of Integer, String()) = Nothing
                            If Not planTeacherOverlay.TryGetValue(ck, tm) Then
                                tm = New Dictionary(Of Integer, String())
                                planTeacherOverlay(ck) = tm
                            End If
                            Dim ta As String() = Nothing
                            If Not tm.TryGetValue(dayNo, ta) Then
                                ta = New String(7) {}
                                tm(dayNo) = ta
                            End If
                            ta(timeNo) = label
                        End If
                    Next
                    ' The week is stored only when the plan call returned rows. An exception for
                    ' one teacher skips that teacher and continues with the next.
                    extraTeacherWeek(label) = byDay
                Catch
                End Try
            Next

            ' 학교행사(bigyo) → 학년별 오버레이
            Dim events As List(Of Dictionary(Of String, String)) = Nothing
            Try
                ' A failed event call leaves events Nothing, so no grade overlays and no 비교과 event
                ' lists are built.
                events = EduApiClient.BigyoLoad(If(AppSettings.gCity, ""), schoolName, year)
            Catch
            End Try
            If events IsNot Nothing Then
                For Each ev In events
                    ' x2 is the required date text and x4 the grade, which must be at least 1; x5
                    ' is the class, where 0 means all classes. x7 and x8 are the start and end
                    ' periods, defaulting to 1 and to the start, with the start raised to 1 and
                    ' the end raised to the start.
                    Dim x2 As String = If(ev.ContainsKey("x2"), ev("x2"), "").Trim()
                    If x2 = "" Then Continue For
                    Dim evGrade As Integer = DigitsToInt(If(ev.ContainsKey("x4"), ev("x4"), ""), 0)
                    If evGrade < 1 Then Continue For
                    Dim evCls As Integer = DigitsToInt(If(ev.ContainsKey("x5"), ev("x5"), ""), 0)
                    Dim st As Integer = DigitsToInt(If(ev.ContainsKey("x7"), ev("x7"), ""), 1)
                    Dim en As Integer = DigitsToInt(If(ev.ContainsKey("x8"), ev("x8"), ""), st)
                    If st < 1 Then st = 1
                    If en < st Then en = st
                    Dim x16 As String = If(ev.ContainsKey("x16"), ev("x16"), "").Trim()
                    Dim x6 As String = If(ev.ContainsKey("x6"), ev("x6"), "").Trim()
                    ' The mark is the first character of x16, or else of x6, and events with
                    ' neither are dropped. Each kept event is appended to its grade's list as
                    ' {class, date, start, end, mark, owner}, the shape ApplyBigyoOverlay reads.
                    Dim mark As String = If(x16 <> "", x16.Substring(0, 1), If(x6 <> "", x6.Substring(0, 1), ""))
                    If mark = "" Then Continue For
                    Dim lst As List(Of Object()) = Nothing
                    If Not bigyoOverlay.TryGetValue(evGrade, lst) Then
                        lst = New List(Of Object())
                        bigyoOverlay(evGrade) = lst
                    End If
                    lst.Add(New Object() {evCls, x2, st, en, mark, If(ev.ContainsKey("owner"), If(ev("owner"), "").Trim(), "")})
                Next
            End If

            ' 비교과 : 본인이 owner 인 학교행사 목록
            For Each bt In bigyoList
                Dim label As String = bt.Item2
                ' As with jeondam rows, a label already registered is skipped. When events failed
                ' to load, the 비교과 row is still added but gets no event list.
                If extraCat.ContainsKey(label) Then Continue For
                Dim normLabel As String = NormBigyo(label)
                extraKeys.Add(label)
                extraCat(label) = "bigyo"
                extraLabels(label) = label
                If events Is Nothing Then Continue For
                Dim evList As New List(Of Object())
                For Each hr In events
                    ' Keeps only events whose trimmed owner equals the row label exactly and that
                    ' have both a date and a title.
                    If If(hr.ContainsKey("owner"), hr("owner"), "").Trim() <> label Then Continue For
                    Dim dt As String = If(hr.ContainsKey("x2"), hr("x2"), "").Trim()
                    Dim title As String = If(hr.ContainsKey("x6"), hr("x6"), "").Trim()
                    If dt = "" OrElse title = "" Then Continue For
                    Dim st As Integer = DigitsToInt(If(hr.ContainsKey("x7"), hr("x7"), ""), 1)
                    Dim en As Integer = DigitsToInt(If(hr.ContainsKey("x8"), hr("x8"), ""), st)
                    If st < 1 Then st = 1
                    If en < st Then en = st
                    Dim x16 As String = If(hr.ContainsKey("x16"), hr("x16"), "").Trim()
                    Dim evGrade As Integer = DigitsToInt(If(hr.ContainsKey("x4"), hr("x4"), ""), 0)
                    Dim evCls As Integer = DigitsToInt(If(hr.ContainsKey("x5"), hr("x5"), ""), 0)
                    ' Here the mark is the first character of x16, or else of the title, followed
                    ' by grade and class; initial 체 with grade 4 and class 0 gives "체4", and with
                    ' class 2 gives "체4-2". Each entry is stored as {date, start, end, mark}.
                    Dim head As String = If(x16 <> "", x16.Substring(0, 1), title.Substring(0, 1))
                    Dim mark As String = head
                    If evGrade >= 1 Then mark = mark & evGrade & If(evCls >= 1, "-" & evCls, "")
                    evList.Add(New Object() {dt, st, en, mark})
                Next
                extraBigyoEvents(label) = evList
            Next
        End Sub

#End Region

    End Class
End Namespace
