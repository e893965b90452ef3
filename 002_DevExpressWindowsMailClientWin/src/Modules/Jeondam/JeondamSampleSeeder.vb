' Fills sample data for reviewing the 088 specialist timetable form and returns a text log of
' every step. Seed registers classes locally, then maps server roster names to ids. It builds
' per-class weekly hour demands with AddDemand and places them on a 5-day by 6-period grid with
' Assign. It then clears each rostered teacher's saved plans and saves each placed teacher's cells
' for both semesters. Assign keeps per-teacher and per-class occupancy grids so no teacher or
' class is booked twice in one cell, and it appends its own section to the shared log
' StringBuilder, so the log sections follow the call order in Seed.
Imports System.Text
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Services

Namespace Modules.Jeondam
    ''' <summary>
    ''' 088_전담기본시간표 조사래Tuk 폼 검토용 샘플 자료 채우기.
    '''
    ''' 흐름:
    '''  1) 학반등록(tb_class) — 3~6학년 2·3반 (8학급)
    '''  2) 서버 전담 명단 조회(TukTeacherLoad)에서 teacher name→id 매핑
    '''  3) demand(교사×과목×학급×시수) 리스트 구성
    '''  4) 결정적 배정 — 선생님·학급 중복 없이, 가능하면 학급당 하루 1회
    '''  4.5) 재시드 전 청소 — 명단의 각 교사에 대해 1·2학기 빈 목록 저장으로 기존 배정 비움
    '''  5) TukPlanSave 로 교사별 1학기·2학기 저장
    ''' </summary>
    Public Module JeondamSampleSeeder

        ''' <summary>
        ''' DAYS and PERIODS size every occupancy grid and every output loop, giving 30 cells per
        ''' teacher or class, so a teacher's demands totalling more than 30 hours cannot be fully
        ''' placed.
        ''' </summary>
        Private Const DAYS = 5         ' 월~금
        Private Const PERIODS = 6      ' 교시

        ''' <summary>
        ''' One row per teacher, subject and class with its weekly hours; AddDemand creates one row
        ''' for each class string.
        ''' </summary>
        Private Structure Demand
            Public Teacher As String
            Public Subject As String
            Public Grade As Integer
            Public Ban As Integer
            Public Hours As Integer
        End Structure

        ''' <summary>
        ''' One placed cell of the grid, produced by Assign and later turned into a save record in
        ''' Seed.
        ''' </summary>
        Private Structure Slot
            Public Teacher As String
            Public Day As Integer      ' 0~4 (월~금)
            Public Period As Integer   ' 0~5
            Public Subject As String
            Public Grade As Integer
            Public Ban As Integer
        End Structure

        ''' <summary>
        ''' Runs the steps in order and returns the accumulated log; a null or failing roster lookup
        ''' returns early, before any demand is built or anything is saved to the server.
        ''' </summary>
        Public Function Seed() As String
            Dim sb As New StringBuilder()
            Dim year = AppSettings.gYear
            ' City and school fall back to an empty string when unset, so the log and server calls
            ' never receive Nothing for them; year is passed as it is.
            Dim city = If(AppSettings.gCity, "")
            Dim school = If(AppSettings.gSchool, "")

            sb.AppendLine("=== 088 전담기본시간표Tuk폼 샘플 자료 채우기 ===")
            sb.AppendLine($"학교={school} 시도={city} 연도={year}")
            sb.AppendLine()

            ' ── 1) 학반등록: 3~6학년 2·3반 ─────────────────────────────
            sb.AppendLine("[1] 학반등록 — 3~6학년 2·3반")
            For g As Integer = 3 To 6
                For b As Integer = 2 To 3
                    ' Each class is tried on its own, so a failing get or save is logged and the
                    ' loop moves on to the next class.
                    Try
                        Dim existing = EasyEduDb.Get학반(g, b)
                        If existing Is Nothing Then
                            EasyEduDb.Save학반(g, b, "", False, "", Nothing, Nothing)
                            sb.AppendLine($"    + {g}-{b} 추가")
                        Else
                            sb.AppendLine($"    = {g}-{b} 이미 있음")
                        End If
                    Catch ex As Exception
                        sb.AppendLine($"    ! {g}-{b} 실패: {ex.Message}")
                    End Try
                Next
            Next
            sb.AppendLine()

            ' ── 2) 서버 전담 명단 → 이름→ID 매핑 ───────────────────────
            sb.AppendLine("[2] 서버 전담 명단")
            Dim nameToId As New Dictionary(Of String, String)()
            Try
                Dim teachers = EduApiClient.TukTeacherLoad(city, school, year)
                If teachers Is Nothing Then
                    sb.AppendLine("    TukTeacherLoad = null (서버 무응답) → 중단")
                    Return sb.ToString()
                End If
                For Each t In teachers
                    ' Blank names or ids are skipped and the first id seen for a name wins, so a
                    ' duplicate name in the roster keeps its earlier id.
                    Dim name = If(t.ContainsKey("name"), t("name"), "").Trim()
                    Dim id = If(t.ContainsKey("id"), t("id"), "").Trim()
                    If name <> "" AndAlso id <> "" AndAlso Not nameToId.ContainsKey(name) Then
                        nameToId(name) = id
                    End If
                Next
                sb.AppendLine("    " & String.Join(", ", nameToId.Select(Function(kv) $"{kv.Key}={kv.Value}")))
            Catch ex As Exception
                sb.AppendLine($"    조회 오류: {ex.Message}")
                Return sb.ToString()
            End Try
            sb.AppendLine()

            ' ── 3) demand 구성 ──────────────────────────────────────────
            Dim demands As New List(Of Demand)
            ' 과학: 4-1/2/3, 5-1/2/3, 6-1 (주 3시간)
            AddDemand(demands, "김철수", "과학", 3, {"4-1", "4-2", "4-3", "5-1", "5-2", "5-3", "6-1"})
            ' 영어: 5-1/2/3, 6-1/2/3 (주 3시간) / 4-1 (주 2시간)
            AddDemand(demands, "박민수", "영어", 3, {"5-1", "5-2", "5-3", "6-1", "6-2", "6-3"})
            AddDemand(demands, "박민수", "영어", 2, {"4-1"})
            ' 음악: 10개 학급 × 2 = 20칸
            AddDemand(demands, "이영희", "음악", 2, {"3-1", "3-2", "3-3", "4-1", "4-2", "4-3", "5-1", "5-2", "5-3", "6-1"})

            sb.AppendLine("[3] 담당 설계")
            ' The heading shows the first demand's subject for the teacher and sums hours across
            ' all that teacher's demands, e.g. 박민수 gives 6×3+2 = 20.
            For Each teacher In demands.Select(Function(d) d.Teacher).Distinct()
                Dim subjects = demands.Where(Function(d) d.Teacher = teacher).ToList()
                sb.AppendLine($"    {teacher}({subjects(0).Subject}) 주 {subjects.Sum(Function(d) d.Hours)}시간 — " &
                              String.Join(", ", subjects.Select(Function(d) $"{d.Grade}-{d.Ban}×{d.Hours}")))
            Next
            sb.AppendLine()

            ' ── 4) 결정적 배정 ─────────────────────────────────────────
            Dim slots = Assign(demands, sb)
            sb.AppendLine()

            ' ── 4.5) 재시드 전 청소: 명단의 각 교사 × 1·2학기에 빈 목록 저장 ──
            sb.AppendLine("[4.5] 재시드 전 청소 — 전 슬롯 tb_plan 비움")
            ' Clearing runs for every roster teacher, not only those with demands, by saving an
            ' empty list for each semester; its return value is neither checked nor logged.
            For Each nameId In nameToId
                For Each sem In {"1학기", "2학기"}
                    EduApiClient.TukPlanSave(city, school, year, sem,
                                             nameId.Value, nameId.Key, "시드청소",
                                             DateTime.Now.ToString("yyyy.MM.dd"),
                                             New List(Of Dictionary(Of String, String)))
                Next
            Next
            sb.AppendLine($"    슬롯 {nameToId.Count}명 × 2학기 비움")

            ' ── 5) 서버 저장 (1학기·2학기) ─────────────────────────────
            sb.AppendLine("[5] 서버 저장")
            ' Today's date as yyyy.MM.dd, passed unchanged to every save below.
            Dim dayOfWeek = DateTime.Now.ToString("yyyy.MM.dd")

            ' 선생님별 데이터 묶기
            For Each teacher In slots.Select(Function(s) s.Teacher).Distinct()
                ' Placed cells only reach the server for teachers whose name matched the roster;
                ' any other teacher is logged and skipped.
                If Not nameToId.ContainsKey(teacher) Then
                    sb.AppendLine($"    {teacher}: 서버 명단에 없음 → 건너뜀")
                    Continue For
                End If

                ' Records are ordered by period then day, and day and time stay zero-based, e.g.
                ' Tuesday third period is day 1, time 2; grade and class get the 학년 and 반
                ' suffixes.
                Dim data = slots.Where(Function(s) s.Teacher = teacher) _
                    .OrderBy(Function(s) s.Period).ThenBy(Function(s) s.Day) _
                    .Select(Function(s) New Dictionary(Of String, String) From {
                        {"day", s.Day.ToString()},
                        {"time", s.Period.ToString()},
                        {"subject", s.Subject},
                        {"grade", s.Grade & "학년"},
                        {"cls", s.Ban & "반"},
                        {"room", RoomOf(s.Subject)}
                    }).ToList()

                ' 같은 자료를 1학기·2학기에 각각 저장
                For Each sem In {"1학기", "2학기"}
                    Dim rc = EduApiClient.TukPlanSave(city, school, year, sem, nameToId(teacher), teacher, teacher, dayOfWeek, data)
                    ' A negative return counts as failure; any other value is logged as the number
                    ' of saved cells.
                    sb.AppendLine($"    {teacher}({nameToId(teacher)}) {sem}: {If(rc < 0, "실패", $"{rc}칸 저장")}")
                Next
            Next

            Return sb.ToString()
        End Function

        ' 한 demand 줄씩 추가
        Private Sub AddDemand(list As List(Of Demand), teacher As String, subject As String,
                              hours As Integer, classes As String())
            For Each c In classes
                ' Each entry must be grade-ban such as 5-3; an entry without a hyphen makes
                ' parts(1) throw, and a non-numeric part makes CInt throw.
                Dim parts = c.Split("-"c)
                list.Add(New Demand With {
                    .Teacher = teacher, .Subject = subject,
                    .Grade = CInt(parts(0)), .Ban = CInt(parts(1)),
                    .Hours = hours
                })
            Next
        End Sub

        ' 결정적 배정: demand 마다 선생님·학급 점유를 체크하면서 순차 배치
        Private Function Assign(demands As List(Of Demand), sb As StringBuilder) As List(Of Slot)
            Dim slots As New List(Of Slot)
            ' 선생님 점유 / 학급 점유
            Dim teacherOccupy As New Dictionary(Of String, Boolean(,))  ' [day, period]
            Dim classOccupy As New Dictionary(Of String, Boolean(,))

            ' 시수 큰 demand 부터 배치하면 capacity 빠듯한 경우 더 안정적
            Dim sorted = demands.OrderByDescending(Function(d) d.Hours) _
                                .ThenBy(Function(d) d.Grade).ThenBy(Function(d) d.Ban).ToList()

            sb.AppendLine("[4] 시간표 배정")
            For Each demand In sorted
                Dim t = demand.Teacher
                Dim cls = $"{demand.Grade}-{demand.Ban}"
                ' Occupancy grids are created on first use per teacher and per class, and they are
                ' shared across demands, so a teacher's earlier placements block later ones.
                If Not teacherOccupy.ContainsKey(t) Then teacherOccupy(t) = New Boolean(DAYS - 1, PERIODS - 1) {}
                If Not classOccupy.ContainsKey(cls) Then classOccupy(cls) = New Boolean(DAYS - 1, PERIODS - 1) {}

                ' 1차: 선생님·학급 모두 비어 있고 이 demand의 요일이 아직 안 나온 슬롯을 우선
                ' 2차: 요일 제약을 완화해서 어떤 요일이든 허용
                Dim usedDays As New HashSet(Of Integer)
                Dim placed = 0
                For pass As Integer = 0 To 1
                    ' The period loop is outer and the day loop inner, so each demand fills the
                    ' earliest period across the week first. For example, 김철수 4-1 takes Mon, Tue
                    ' and Wed period 1; 김철수 4-2 then finds those taken and takes Thu and Fri
                    ' period 1 and Mon period 2.
                    For periodIdx As Integer = 0 To PERIODS - 1
                        For dayIdx As Integer = 0 To DAYS - 1
                            ' This Exit For leaves only the day loop; the checks after the day and
                            ' period loops carry the exit outward once the hours are met.
                            If placed >= demand.Hours Then Exit For
                            ' pass 0: 이 demand가 아직 안 쓴 요일만
                            If pass = 0 AndAlso usedDays.Contains(dayIdx) Then Continue For
                            ' 선생님·학급은 어떤 경우든 비어 있어야 함
                            If teacherOccupy(t)(dayIdx, periodIdx) OrElse classOccupy(cls)(dayIdx, periodIdx) Then Continue For

                            teacherOccupy(t)(dayIdx, periodIdx) = True
                            classOccupy(cls)(dayIdx, periodIdx) = True
                            usedDays.Add(dayIdx)
                            slots.Add(New Slot With {
                                .Teacher = t, .Day = dayIdx, .Period = periodIdx,
                                .Subject = demand.Subject, .Grade = demand.Grade, .Ban = demand.Ban
                            })
                            placed += 1
                        Next
                        If placed >= demand.Hours Then Exit For
                    Next
                    If placed >= demand.Hours Then Exit For
                Next
                ' A shortfall is only logged; the cells already placed stay in the result and are
                ' still saved in Seed.
                If placed < demand.Hours Then
                    sb.AppendLine($"    ! {t} {demand.Subject} {cls}: {demand.Hours}시간 중 {placed}시간만 배정(자리 부족)")
                End If
            Next

            ' 결과 출력 (선생님별 grid)
            For Each teacher In slots.Select(Function(s) s.Teacher).Distinct()
                Dim rows = slots.Where(Function(s) s.Teacher = teacher).ToList()
                sb.AppendLine($"    {teacher}: {rows.Count}칸")
                For periodIdx As Integer = 0 To PERIODS - 1
                    Dim line As New List(Of String)
                    For dayIdx As Integer = 0 To DAYS - 1
                        ' Slot is a structure, so a missing cell yields a default Slot whose
                        ' Subject is Nothing; the teacher occupancy check allows at most one match
                        ' per cell.
                        Dim cell = rows.FirstOrDefault(Function(x) x.Day = dayIdx AndAlso x.Period = periodIdx)
                        ' 빈 칸은 중점(·)으로 출력
                        line.Add(If(cell.Subject Is Nothing, "  ·   ", $"{cell.Grade}-{cell.Ban}".PadRight(6)))
                    Next
                    ' Periods are printed one-based, so index 0 appears as 1교시.
                    sb.AppendLine($"      {periodIdx + 1}교시  " & String.Join(" ", line))
                Next
            Next
            Return slots
        End Function

        ' 과목 → 교실명
        Private Function RoomOf(subject As String) As String
            Select Case subject
                Case "과학" : Return "과학실"
                Case "음악" : Return "음악실"
                Case "영어" : Return "영어실"
                Case "미술" : Return "미술실"
                Case "체육" : Return "체육관"
                ' Subjects without a known room map to a single dot.
                Case Else : Return "."
            End Select
        End Function
    End Module
End Namespace
