Imports System.IO
Imports System.Reflection
Imports System.Text.Json.Nodes
Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Forms
Imports DevExpress.WindowsMailClient.Win.Modules.Basic
Imports DevExpress.WindowsMailClient.Win.Modules.Jeondam
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly
Imports DevExpress.WindowsMailClient.Win.Modules.Today
Imports DevExpress.WindowsMailClient.Win.Modules.YearTime
Imports DevExpress.WindowsMailClient.Win.Services
Imports Microsoft.Web.WebView2.Core
Imports Maria = MySql.Data.MySqlClient
Imports AP = DevExpress.WindowsMailClient.Win.Modules.Jeondam.JeondamAutoPlan

''' <summary>
''' Most tests open real forms against the program's database and the server. Each one that changes
''' AppSettings globals, registry values or stored rows puts them back in its Finally block. Many
''' switch to a fresh school name from 새학교, so rows other tests left on the server do not leak in.
''' </summary>
Public Class TimetableTests
    Private Const 학년 As Integer = 4, 반 As Integer = 2
    Private Shared ReadOnly 교시과목 As String() = {"국어", "수학", "사회", "과학", "체육"}
    ''' <summary>
    ''' Holds the school-wide holiday rows that 재료넣기 found, so that 재료빼기 can write them back
    ''' afterwards.
    ''' </summary>
    Private Shared _옛공휴 As DataTable

    ' A class's basic timetable (the same five subjects every day), a holiday and a grade event, as the other forms save them.
    Private Shared Sub 재료넣기()
        ' The order of steps in this method matters to the tests that follow. The calendar,
        ' holiday, event and basic timetable must all be stored before a YearTimetableForm is
        ' built, because the form reads them while it loads.
        EduEnv.Init(학년, 반)
        ' Sets the first-semester start, the summer break, the second-semester start and the
        ' closing day. The year rows tested later (3.8-, 4.12-, 4.19-, 8.23-) all fall inside
        ' these dates.
        EasyEduDb.Save학사일정(학년, Table("항목명,날짜,요일,학기", {"시업식", "2027-03-02", "화", "1학기"}, {"여름방학식", "2027-07-16", "금", "1학기"}, {"2학기시작일", "2027-08-17", "화", "2학기"}, {"종업식", "2028-01-06", "목", "2학기"}))
        ' 공휴일은 공휴일 화면처럼 학교 공용(0)으로 — 있던 것은 재료빼기에서 되돌린다
        _옛공휴 = Table("날짜,요일,휴일명", EasyEduDb.Get공휴일(0).Rows.Cast(Of DataRow)().Where(Function(r) CInt(r("학년")) = 0).Select(Function(r) {CStr(r("날짜")), CStr(r("요일")), CStr(r("휴일명"))}).ToArray())
        EasyEduDb.Save공휴일(0, Table("날짜,요일,휴일명", {"2027-04-21", "수", "개교기념일"}))
        EasyEduDb.Save학년행사(학년, Table("순번,날짜,요일,행사명,시작시간,종료시간,적용과목", {"1", "2027-04-15", "목", "현장체험학습", "1", "4", "창"}))
        Dim bt = Table("요일,교시,과목명")
        For Each d In {"월", "화", "수", "목", "금"}
            ' Each weekday gets periods 1–5 as 국어, 수학, 사회, 과학, 체육. On any school day, period p
            ' holds 교시과목(p-1).
            For p = 1 To 5 : bt.Rows.Add(d, p, 교시과목(p - 1)) : Next
        Next
        ' Both semesters get the same basic table, so weeks of either semester rebuild to the same
        ' five subjects.
        For Each hk In {"1학기", "2학기"} : EasyEduDb.Save기본시간표(학년, 반, hk, AppSettings.gYear, bt) : Next
        ' Removes any saved annual timetable. The form must then build its year from the basic
        ' timetable rather than reload an earlier run's result.
        EasyEduDb.Delete연간시간표2(학년, 반, "연간", AppSettings.gYear)
    End Sub

    Private Shared Sub 재료빼기()
        ' Writes back the saved school-wide holidays and empties the grade calendar, events and
        ' both basic tables. Saving an empty table is how each of these is cleared.
        EasyEduDb.Save공휴일(0, _옛공휴) : EasyEduDb.Save학사일정(학년, Table("항목명,날짜,요일,학기"))
        EasyEduDb.Save학년행사(학년, Table("순번,날짜,요일,행사명,시작시간,종료시간,적용과목"))
        For Each hk In {"1학기", "2학기"} : EasyEduDb.Save기본시간표(학년, 반, hk, AppSettings.gYear, Table("요일,교시,과목명")) : Next
        EasyEduDb.Delete연간시간표2(학년, 반, "연간", AppSettings.gYear)
    End Sub

    ''' <summary>
    ''' Scans from sheet row 2 down for the first row whose column-2 text, with spaces removed,
    ''' starts with the given week prefix such as "3.8-". It returns -1 when no row matches, which
    ''' is why callers assert that the result is above 0.
    ''' </summary>
    Private Shared Function 주행(s As FarPoint.Win.Spread.SheetView, 시작 As String) As Integer
        For r = 2 To s.RowCount - 1
            If s.Cells(r, 2).Text.Replace(" ", "").StartsWith(시작) Then Return r
        Next
        Return -1
    End Function

    <Fact>
    Public Sub Occupancy_HigherRankWins_EqualRankReplaces_NothingIsNeverStored()
        ' Every call below writes cell (3, 10). The Boolean each 설정 call returns says whether the
        ' new occupant was taken.
        Dim m As New 점유지도()
        ' 전담 < 행사 > 비교과, 공휴일 > 방학, 같은 공휴일끼리는 나중 것이 덮는다
        Assert.Equal({True, True, False, True, False, True}, {(점유주체.전담, "영"), (점유주체.행사, "운동회"), (점유주체.비교과, "상담"), (점유주체.공휴일, "어린이날"), (점유주체.방학, "여름"), (점유주체.공휴일, "대체공휴일")}.Select(Function(x) m.설정(3, 10, x.Item1, x.Item2)).ToArray())
        Assert.Equal("대체공휴일", m.정보(3, 10).표시)
        ' Setting 점유주체.없음 on an empty cell returns False, so an empty occupant never creates an
        ' entry.
        Assert.False(m.설정(4, 10, 점유주체.없음))
        Assert.True(m.교과막힘(3, 10) AndAlso Not m.교과막힘(4, 10))
        ' Only one 공휴일 is counted, because the second holiday replaced the first in the same cell
        ' rather than adding another.
        Assert.Equal(1, m.개수별(점유주체.공휴일))
        Assert.True(점유지도.순위(점유주체.행사일) > 점유지도.순위(점유주체.행사))
    End Sub

    <Fact>
    Public Sub YearTimetable_BuildsFromBasic_WithHolidayAndEvent_AndSummaryCountsTheCells()
        재료넣기()
        Dim f As New YearTimetableForm()
        Try
            f.Show()
            ' Pumps the message loop so that the form's load-time work fills the sheet before it
            ' is read.
            For i = 1 To 20 : Application.DoEvents() : Next
            Dim s = f.Spread.ActiveSheet
            ' Finds three week rows: the second week (3.8-), the holiday week (4.19-, with
            ' Wednesday 4/21) and the event week (4.12-, with Thursday 4/15).
            Dim w2 = 주행(s, "3.8-"), 휴 = 주행(s, "4.19-"), 행 = 주행(s, "4.12-")
            Assert.True(w2 > 0 AndAlso 휴 > 0 AndAlso 행 > 0)
            ' Monday's periods 1–5 sit in columns 8–12, and each shows the subject's short code
            ' from SubjectCatalog.
            For p = 0 To 4 : Assert.Equal(SubjectCatalog.NameToCode(교시과목(p)), s.Cells(w2, 8 + p).Text) : Next
            Assert.Equal("holiday", CStr(s.Cells(휴, 28).Tag))          ' 수요일 4/21
            Assert.Equal("사", s.Cells(휴, 40).Text)                    ' 그 주 목요일은 기본시간표대로
            ' Columns 38–41 are Thursday periods 1–4, the four periods of the field-trip event, so
            ' each must carry the "event" tag.
            For p = 0 To 3 : Assert.Equal("event", CStr(s.Cells(행, 38 + p).Tag)) : Next
            Assert.Equal("체", s.Cells(행, 42).Text)                    ' 행사 뒤 5교시는 그대로
            ' 시수 요약의 1학기 국어 = 1학기 줄들의 '국' 칸 수
            Dim 끝 = Enumerable.Range(2, s.RowCount - 2).First(Function(r) CStr(s.Cells(r, 0).Tag) = "sem2_separator")
            ' Sums over first-semester rows only, that is rows 2 to the separator row minus one.
            ' It scans columns 8 to 67 and counts "국" cells whose tag is not "event", so event
            ' cells stay out of the count.
            Dim 센 = Enumerable.Range(2, 끝 - 2).Sum(Function(r) Enumerable.Range(8, 60).Count(Function(c) s.Cells(r, c).Text = "국" AndAlso CStr(s.Cells(r, c).Tag) <> "event"))
            Dim h = f.fpHoursSummary.ActiveSheet
            ' Finds the 국어 column by its header text in row 0. It starts from column 1, so column
            ' 0 is never taken as the match.
            Dim 국열 = Enumerable.Range(1, h.ColumnCount - 1).First(Function(c) h.Cells(0, c).Text = "국어")
            ' With five 국어 lessons a week over the first semester, the count has to be far above
            ' zero. That keeps the next comparison from passing with both sides empty.
            Assert.True(센 > 50)
            ' Row 1 of the summary sheet is the row this test compares with its first-semester
            ' count.
            Assert.Equal(센.ToString(), h.Cells(1, 국열).Text)
        Finally
            ' Disposing before 재료빼기 keeps the open form from touching tables that are being
            ' emptied.
            f.Dispose()
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub YearHwp_LicenceGateWritesNothing_TheFillBehindItWritesTheWeeks()
        재료넣기()
        Dim f As New YearTimetableForm()
        Try
            f.Show()
            For i = 1 To 10 : Application.DoEvents() : Next
            Dim 출력 = Path.Combine(AppSettings.GetBasePath(), "한글출력자료")
            ' Counts the output folder's files before the export, treating a missing folder as 0.
            Dim 전 = If(Directory.Exists(출력), Directory.GetFiles(출력).Length, 0)
            Dim ex As New YearTimetableHwpExporter(AppSettings.GetBasePath(), "테스트초등학교", AppSettings.gYear, 학년, "2반", f.Spread, 6, f.fpHoursSummary.ActiveSheet)
            ' The dialog closer shuts the modal notices that Export raises. Without it, Export
            ' would block the test.
            Using 닫개 = 대화닫기() : ex.Export("1학기") : End Using
            ' The export must add no file to the output folder.
            Assert.Equal(전, If(Directory.Exists(출력), Directory.GetFiles(출력).Length, 0))
            ' behind the gate: the exporter's own fill of a template and its save
            Dim bf = BindingFlags.NonPublic Or BindingFlags.Instance
            Dim T = GetType(YearTimetableHwpExporter)
            ' Calls the private InitHwp by reflection, which reaches past the licence gate. It
            ' must return True before the hwp field can be used.
            Assert.True(CBool(T.GetMethod("InitHwp", bf).Invoke(ex, Nothing)))
            Dim hwp = T.GetField("hwp", bf).GetValue(ex)
            Dim tpl = Path.Combine(Path.GetTempPath(), "연간시간표-시험.ssh")
            ' Builds a template: a "{년학기}" line, then three week lines. Each week line holds
            ' fields {wwcc} for columns 1, 2, 4, 5, 6, 7, 8. Week 2, column 4 gives "{0204}", the
            ' field asserted below.
            File.WriteAllText(tpl, "{년학기}" & vbLf & String.Join(vbLf, Enumerable.Range(1, 3).Select(Function(w) "|" & String.Join("|", {1, 2, 4, 5, 6, 7, 8}.Select(Function(c) "{" & w.ToString("D2") & c.ToString("D2") & "}")) & "|")))
            Assert.True(hwp.Open(tpl, "", ""))
            ' FindSemesterRange fills its last two arguments by reference. Reflection copies those
            ' results back into this array, so 범위(2) and 범위(3) hold the semester's row range after
            ' the call.
            Dim 범위 As Object() = {f.Spread.ActiveSheet, "1학기", 0, 0}
            T.GetMethod("FindSemesterRange", bf).Invoke(ex, 범위)
            T.GetMethod("FillFields", bf).Invoke(ex, {"1학기", 6, 0, 범위(2), 범위(3), False})
            Dim 파일 = Path.Combine(Path.GetTempPath(), "연간시간표-시험.hwp")
            Assert.True(hwp.SaveAs(파일, "HWP", ""))
            ' The saved file is read back as text, and the checks below look for the filled field
            ' markup and the year-and-semester heading in it.
            Dim 글 = File.ReadAllText(파일)
            Assert.Contains("data-field=""0204"">국<", 글)               ' 2주 월1교시
            Assert.Contains(AppSettings.gYear & "학년도 1학기", 글)
        Finally
            f.Dispose()
            재료빼기()
        End Try
    End Sub

    ' 18주 동안의 평일(요일마다 18일), 요일별 교시 수 6·5·5·6·3, 주당 25시간에 맞춘 목표
    Private Shared Function 재료() As BasicFitEngine.재료
        ' The day limits of 6, 5, 5, 6 and 3 periods add up to 25, the same as the weekly hours in
        ' the targets below (6+4+3+3+3+2+2+2).
        Dim m As New BasicFitEngine.재료 With {.학년 = 학년, .반 = 반, .학기 = 1, .울타리 = {6, 5, 5, 6, 3}}
        ' Each weekly target is multiplied by 18 weeks. For example, 국어 at 6 a week needs 108
        ' cells.
        For Each kv In {("국어", 6), ("수학", 4), ("사회", 3), ("과학", 3), ("체육", 3), ("음악", 2), ("미술", 2), ("영어", 2)} : m.목표(kv.Item1) = kv.Item2 * 18 : Next
        ' Takes 126 days from Monday 2027-03-08 and keeps the weekdays: 90 days, 18 of each
        ' weekday.
        m.등교일 = Enumerable.Range(0, 18 * 7).Select(Function(i) New Date(2027, 3, 8).AddDays(i)).Where(Function(d) d.DayOfWeek <> DayOfWeek.Saturday AndAlso d.DayOfWeek <> DayOfWeek.Sunday).ToList()
        ' DayOfWeek.Monday is 1, so subtracting 1 makes Monday index 0 and Friday index 4. Each
        ' index ends with a count of 18.
        For Each x In m.등교일 : m.요일등교(CInt(x.DayOfWeek) - 1) += 1 : Next
        Return m
    End Function

    <Fact>
    Public Sub BasicFit_CountsOnlyInsideTheDayLimit_CoversWinOnTheirDate_AndTheFillKeepsTheRules()
        EduEnv.Init(학년, 반)
        Dim m = 재료()
        Dim pat(4, 7) As String
        ' Monday's limit is 6, so index 6 lies outside it. Friday's limit is 3, so index 3 lies
        ' outside while index 2 lies inside.
        pat(0, 0) = "국어" : pat(0, 6) = "국어" : pat(4, 2) = "미술" : pat(4, 3) = "미술"   ' 월7·금4는 울타리 밖
        ' A one-date cover for Monday 3/8. The asserts show that it replaces the 국어 lesson of that
        ' one Monday.
        m.날짜덮개.Add(Tuple.Create(New Date(2027, 3, 8), 1, "창체"))
        Dim n = BasicFitEngine.가상조립(pat, m)
        ' 국어 counts only the inside cell pat(0,0) on 18 Mondays, less the one the cover took: 17.
        Assert.Equal(m.요일등교(0) - 1, n("국어"))
        ' Only the inside 미술 cell at pat(4,2) counts, once on each of the 18 Fridays. The cell at
        ' index 3 adds nothing.
        Assert.Equal(m.요일등교(4), n("미술"))
        Assert.Equal(1, n("창체"))
        ' The key is weekday × 10 + period, so 12 is Tuesday period 2. 패턴 indexes periods from 0,
        ' so the same cell is r.패턴(1, 1).
        m.전담칸(1 * 10 + 2) = "영어"                                        ' 화2 전담
        Dim r = BasicFitEngine.자동배치(m, Nothing, True)
        Assert.Equal("영어", r.패턴(1, 1))
        For w = 0 To 4
            For p = 0 To 7
                ' Every cell inside a day's limit must be filled, and every cell past it must stay
                ' empty.
                If p < m.울타리(w) Then Assert.NotEqual("", If(r.패턴(w, p), "")) Else Assert.True(String.IsNullOrEmpty(r.패턴(w, p)))
            Next
            ' Groups a day's cells by their 묶음키. No group may appear more than twice in one day.
            For Each g In Enumerable.Range(0, m.울타리(w)).GroupBy(Function(p) BasicFitEngine.묶음키(r.패턴(w, p)))
                Assert.True(g.Count() <= 2, g.Key & " 하루 " & g.Count())
            Next
            ' Starting at the third period, no cell may share its group key with both of the two
            ' periods before it. This means no three in a row.
            For p = 2 To m.울타리(w) - 1
                Dim k = BasicFitEngine.묶음키(r.패턴(w, p))
                Assert.False(k = BasicFitEngine.묶음키(r.패턴(w, p - 1)) AndAlso k = BasicFitEngine.묶음키(r.패턴(w, p - 2)))
            Next
        Next
    End Sub

    Private Shared Function 목표(id As String, 과목 As String, 학년 As Integer, 반 As Integer, 시수 As Integer) As AP.목표
        Return New AP.목표 With {.줄 = New AP.줄정보 With {.교사id = id, .교사명 = id, .과목 = 과목}, .학년 = 학년, .반 = 반, .시수 = 시수}
    End Function

    <Fact>
    Public Sub AutoPlan_TwoTeachersShareOneRoom_NoClash_WithinAllowedPeriods()
        ' Two teachers each have 3 hours in two classes, 12 hours in all, and both need the one
        ' 과학실.
        Dim 목표들 = New List(Of AP.목표) From {목표("A-김", "과학", 3, 1, 3), 목표("A-김", "과학", 3, 2, 3), 목표("B-이", "과학", 4, 1, 3), 목표("B-이", "과학", 4, 2, 3)}
        Dim 있던 = New List(Of AP.칸) From {New AP.칸 With {.교사id = "C-박", .요일 = 0, .교시 = 1, .과목 = "영어", .학년 = 3, .반 = 1}}
        Dim 방수용 = New Dictionary(Of String, Integer) From {{"과학실", 1}}
        Dim 울타리 = New Dictionary(Of Integer, Integer()) From {{3, {4, 4, 4, 4, 4}}, {4, {5, 5, 5, 5, 5}}}
        Dim 방표 = New Dictionary(Of String, String) From {{"A-김|과학", "과학실"}, {"B-이|과학", "과학실"}}
        Dim 옵 = AP.짜기옵션.기본() : 옵.끝교시 = 6
        Dim r = AP.짜기(목표들, 있던, 방수용, 울타리, 방표, 옵)
        Assert.Empty(r.못놓음)
        Assert.Equal(12, r.채운시수)
        Assert.Equal(12, r.놓음.Count)
        Dim 모두 = r.놓음.Concat(있던).ToList()
        ' The new cells, checked together with the existing one, must show no teacher, class or
        ' room clash.
        Assert.Empty(AP.겹침검사(모두, 방수용))
        Assert.All(r.놓음, Sub(k) Assert.True(k.교시 <= 울타리(k.학년)(k.요일) AndAlso k.특별실 = "과학실"))
        Assert.DoesNotContain(r.놓음, Function(k) k.학년 = 3 AndAlso k.반 = 1 AndAlso k.요일 = 0 AndAlso k.교시 = 1)
        ' The room holds one class at a time, so its 12 uses need 12 distinct weekday|period
        ' pairs.
        Assert.Equal(12, 모두.Where(Function(k) k.특별실 = "과학실").Select(Function(k) k.요일 & "|" & k.교시).Distinct().Count())
        ' 겹침검사 itself reports a teacher, class and room clash
        Dim 나쁜 = New List(Of AP.칸) From {New AP.칸 With {.교사id = "A-김", .요일 = 1, .교시 = 2, .과목 = "과학", .학년 = 3, .반 = 1, .특별실 = "과학실"},
                                         New AP.칸 With {.교사id = "A-김", .요일 = 1, .교시 = 2, .과목 = "과학", .학년 = 3, .반 = 1, .특별실 = "과학실"}}
        ' Two identical cells clash three ways at once, by teacher, by class and by room, so the
        ' check reports 3.
        Assert.Equal(3, AP.겹침검사(나쁜, 방수용).Count)
    End Sub

    <Fact>
    Public Sub AutoPlan_TwoInARow_AndWhatCannotBePlacedIsListedWithItsReason()
        Dim 방수용 = New Dictionary(Of String, Integer) From {{"음악실", 1}}
        Dim 방표 = New Dictionary(Of String, String) From {{"A-김|음악", "음악실"}, {"B-이|음악", "음악실"}}
        Dim 옵 = AP.짜기옵션.기본() : 옵.두시간잇달아 = True
        Dim r = AP.짜기(New List(Of AP.목표) From {목표("A-김", "음악", 5, 1, 2)}, Nothing, 방수용, Nothing, 방표, 옵)
        Assert.Equal(2, r.놓음.Count)
        ' With 두시간잇달아 set, the two hours fall on the same day in adjacent periods.
        Assert.Equal(r.놓음(0).요일, r.놓음(1).요일)
        Assert.Equal(r.놓음(0).교시 + 1, r.놓음(1).교시)
        ' 1교시만 쓰면 한 방에 주 5칸 — 두 선생님 8시간 중 3시간은 못 놓고 까닭을 적는다
        Dim 좁은 = AP.짜기옵션.기본() : 좁은.끝교시 = 1
        ' With only period 1 allowed, the one room has 5 weekly slots for 8 requested hours. The
        ' asserts show that 5 are placed and that the 6-1 target is listed with the 3 hours left
        ' over.
        Dim r2 = AP.짜기(New List(Of AP.목표) From {목표("A-김", "음악", 5, 1, 4), 목표("B-이", "음악", 6, 1, 4)}, Nothing, 방수용, Nothing, 방표, 좁은)
        Assert.Equal(5, r2.채운시수)
        Assert.Single(r2.못놓음)
        Assert.Contains("6-1 음악 3시간", r2.못놓음(0))
        Assert.Contains("음악실이(가) 차 있습니다", r2.못놓음(0))
        ' Day index 2 is Wednesday. Period 6 is past grade 3's limit of 5 for that day, so the
        ' cell is refused with that reason.
        Dim 판 = AP.칸판정(목표("A-김", "음악", 3, 1, 1), "", 2, 6, Nothing, Nothing, New Dictionary(Of Integer, Integer()) From {{3, {5, 5, 5, 5, 5}}}, Nothing)
        Assert.False(판.가능)
        Assert.Equal("3학년은 수요일 5교시까지입니다.", 판.까닭)
    End Sub

    <Fact>
    Public Sub Allocation_SumsPerTeacher_ClassOverridesWin_AndTheBandRule()
        EduEnv.Init(학년, 반)
        Dim 반수 = New Dictionary(Of Integer, Integer) From {{3, 3}, {4, 2}, {5, 4}}
        Dim t As New JeondamHoursCalc.TeacherAlloc With {.Name = "김과학", .Subjects = New List(Of String) From {"과학", "영어"}, .Grades = New List(Of Integer) From {3, 5}}
        ' For each taught grade, the hours per class of each subject are multiplied by that
        ' grade's class count: (2+2) × 3 classes + (3+3) × 4 classes = 36.
        Assert.Equal((2 + 2) * 3 + (3 + 3) * 4, JeondamHoursCalc.교사주당Alloc(t, 반수))
        ' Gives 과학 in grade 3 per-class hours: class 1 gets 0 and class 2 gets 3. Class 3 is not
        ' listed.
        t.BanMap = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer))) From {{"과학", New Dictionary(Of Integer, Dictionary(Of Integer, Integer)) From {{3, New Dictionary(Of Integer, Integer) From {{1, 0}, {2, 3}}}}}}
        ' Class 3 keeps the default 2, so grade 3 과학 becomes 0+3+2 = 5. Adding 영어 at 2 × 3 and
        ' grade 5 at 24 gives 35.
        Assert.Equal((0 + 3 + 2) + 2 * 3 + (3 + 3) * 4, JeondamHoursCalc.교사주당Alloc(t, 반수))
        Assert.Equal(4, JeondamHoursCalc.전담시수맵({t})(3))
        ' The result is compared to six decimal places.
        Assert.Equal(986 / 34.0 - 4, JeondamHoursCalc.담임실수업맵({t})(3), 6)
        ' 목표 20±2: 0·17 모자람, 18·22 잘맞음, 25 많음, 26 넘침
        Assert.Equal({0, 0, 1, 1, 2, 3}, {0, 17, 18, 22, 25, 26}.Select(Function(h) CInt(JeondamRule.판정(h))).ToArray())
        ' 35학급 이상이면 3학년 이상 학급으로 센다
        Assert.Equal(7, JeondamRule.적정전담수(New Dictionary(Of Integer, Integer) From {{1, 4}, {2, 4}, {3, 7}, {4, 7}, {5, 7}, {6, 7}}))
        Assert.Equal(4, JeondamRule.적정전담수(New Dictionary(Of Integer, Integer) From {{1, 3}, {2, 3}, {3, 3}, {4, 3}, {5, 3}, {6, 3}}))
    End Sub

    <Fact>
    Public Sub Allocation_IsPushedToTheServerHoursTable()
        EduEnv.Init(학년, 반)
        Dim 시도 = "서울", 학교 = "시간표검사초등학교", 해 = AppSettings.gYear
        Dim 반들 = {"3-1", "3-2", "4-1"}.Select(Function(x, i) New Dictionary(Of String, String) From {{"grade", x(0) & "학년"}, {"cls", x}, {"sort", (i + 1).ToString()}}).ToList()
        ' Registers two grade-3 classes and one grade-4 class for the school. The push below needs
        ' these classes to exist on the server.
        Assert.True(EduApiClient.GradeClassSave(시도, 학교, "t", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), 해, 반들))
        Dim 명부 = New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"id", "A-김"}, {"name", "김과학"}, {"subjects", "과학"}}}
        Dim 학년별 = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Integer))) From {{"A-김", New Dictionary(Of String, Dictionary(Of Integer, Integer)) From {{"과학", New Dictionary(Of Integer, Integer) From {{3, 2}, {4, 3}}}}}}
        Dim r = JeondamAllocSync.계획을208로(시도, 학교, 해, "1학기", Nothing, 학년별, True, 명부)
        Assert.True(r.성공, r.오류)
        ' The total is 7, grade 3's 2 hours plus grade 4's 3 hours.
        Assert.Equal(7, r.시간합)
        Dim 줄 = EduApiClient.TukTeacher2Load(시도, 학교, 해, "1학기").Item2.First(Function(d) d("num") = "3")
        ' The row's sisu field is split on ChrW(2) into numbered slots.
        Dim 칸 = 줄("sisu").Split(ChrW(2))
        ' The expected 2, 2 and 3 line up with the three registered classes: two grade-3 classes
        ' at 2 hours and one grade-4 class at 3.
        Assert.Equal({"2", "2", "3"}, {칸(30), 칸(31), 칸(45)})
        Assert.Equal("과학", 줄("subject"))
    End Sub

    <Fact>
    Public Sub GradeSettings_ASaveTheServerDidNotTake_IsSentAgainOnTheNextSave()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool, 알림 = 0
        AppSettings.gSchool = 새학교("기본설정")
        ' Reads the 최대교시 value stored on the server for this grade. It yields Nothing when the
        ' load returns Nothing or has no such key.
        Dim 최대 = Function() EduApiClient.GradeSettingLoad(AppSettings.gCity, AppSettings.gSchool, AppSettings.gYear, 학년)?.FirstOrDefault(Function(kv) kv.Key = "최대교시").Value
        ' Polls the condition while pumping messages, for up to 10 seconds.
        Dim 기다림 = Sub(ok As Func(Of Boolean))
                      Dim t0 = Date.Now
                      While Not ok() AndAlso (Date.Now - t0).TotalSeconds < 10 : Application.DoEvents() : System.Threading.Thread.Sleep(50) : End While
                  End Sub
        Using f As New GradePromiseForm, t As New Timer With {.Interval = 150}
            ' Counts and closes the window's messages (the failed-save one among them).
            AddHandler t.Tick, Sub()
                                   ' Each tick counts and closes every open modal form. The
                                   ' message boxes raised during a save therefore cannot block the
                                   ' test.
                                   For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList() : 알림 += 1 : m.Close() : Next
                               End Sub
            Try
                t.Start() : f.Show()
                기다림(Function() Not f.lblWho.Text.Contains("불러오는"))
                ' Index 학년-1 picks grade 4's maximum-period control.
                f.numMaxP(학년 - 1).Value = 7
                알림 = 0
                레지스트리잠시("Software\EasyEdu\Main", "ServerUrl", "http://127.0.0.1:9", Sub()
                                                                               f.btnSave.PerformClick()
                                                                               기다림(Function() 알림 > 0)
                                                                           End Sub)
                ' With the normal address back, this save must send the value that the first save
                ' did not deliver. The test then waits until the server reports "7".
                f.btnSave.PerformClick()
                기다림(Function() 최대() = "7")
                Assert.Equal("7", 최대())
            Finally
                AppSettings.gSchool = 학교
                ' Runs after the school name is restored, so the program reloads its grade
                ' settings for the real school.
                GradeAgreement.LoadNow()
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds one plan cell in the server's row shape. Weekday and period are written as text, and
    ''' the room is left empty when not given.
    ''' </summary>
    Private Shared Function 칸(day As Integer, time As Integer, subject As String, grade As Integer, cls As Integer, Optional room As String = "") As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{"day", day.ToString()}, {"time", time.ToString()}, {"subject", subject}, {"grade", grade.ToString()}, {"cls", cls.ToString()}, {"room", room}}
    End Function

    ''' <summary>A specialist's row of the school's pool (tuk/teacher/save).</summary>
    Private Shared Function 교사(id As String, 이름 As String, 과목 As String) As Dictionary(Of String, String)
        Return New Dictionary(Of String, String) From {{"id", id}, {"jname", 이름}, {"sCount", "1과목"}, {"subject", 과목}, {"gCount", "4학년"}, {"grade", "4학년"}, {"timeNum", "1"}, {"desc", ""}}
    End Function

    Private Shared Function 새학교(앞 As String) As String
        ' Adds the first 8 hex digits of a new GUID to the prefix, so each run works on a school
        ' with no earlier server rows.
        Return 앞 & Guid.NewGuid().ToString("N").Substring(0, 8) & "초등학교"
    End Function

    <Fact>
    Public Sub RosterSync_GivesEachNewName_TheFirstSlotIdThePoolReads()
        EduEnv.Init(학년, 반)
        Dim 학교 = 새학교("명부"), 해 = AppSettings.gYear
        JeondamRosterSync.SyncNames("서울", 학교, 해, New List(Of String) From {"김과학", "이음악"})
        JeondamRosterSync.SyncNames("서울", 학교, 해, New List(Of String) From {"이음악", "박체육"})   ' 김과학 leaves; 박체육 takes the freed slot
        ' Maps each teacher name on the server to the slot number that AP.아이디자리 reads from its id.
        Dim 자리 = EduApiClient.TukTeacherLoad("서울", 학교, 해).ToDictionary(Function(r) r("name"), Function(r) AP.아이디자리(r("id")))
        ' 김과학 left, so 박체육 takes the freed slot 0. 이음악 keeps slot 1.
        Assert.Equal(New Dictionary(Of String, Integer) From {{"박체육", 0}, {"이음악", 1}}, 자리)
    End Sub

    <Fact>
    Public Sub TeacherPool_AIFit_TakesTheClassesAddedToTheRosterWhileTheScreenIsOpen()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool
        AppSettings.gSchool = 새학교("AI배정")
        ' the school's roster (학반/전담/비교과 편성): first the specialist only, later the classes too
        Dim 명부 = Sub(줄 As String())
                     Dim items As New List(Of Dictionary(Of String, String))
                     For i = 0 To 줄.Length - 1 Step 2
                         items.Add(New Dictionary(Of String, String) From {{"grade", 줄(i)}, {"cls", 줄(i + 1)}, {"sort", (i \ 2 + 1).ToString()}})
                     Next
                     EduApiClient.GradeClassSave(AppSettings.gCity, AppSettings.gSchool, "t", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), AppSettings.gYear, items)
                 End Sub
        Try
            명부({"전담", "전-김과학"})
            Using 닫개 = 대화닫기(), f As New JeondamTeacherPoolForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                명부({"전담", "전-김과학", "4학년", "1반", "4학년", "2반"})
                Dim AI배정 = GetType(JeondamTeacherPoolForm).GetMethod("DoAIFit", BindingFlags.NonPublic Or BindingFlags.Instance)
                ' the automatic fit (silent, as the AI chat's refit runs it): -1 is its failure, e.g. no class counts
                Assert.NotEqual(-1.0, CDbl(AI배정.Invoke(f, {True, Nothing})))
            End Using
        Finally
            AppSettings.gSchool = 학교
        End Try
    End Sub

    <Fact>
    Public Sub JeondamYear_OpensAndSaves_AndTheSpecialistWeeklyPlanTakesThatSemestersWeeks()
        EduEnv.Init(학년, 반)
        ' Saves the three globals changed below, so the Finally block can restore them in the same
        ' order.
        Dim 옛 = {AppSettings.gTeacherType, AppSettings.gTeacher, AppSettings.gSchool}
        AppSettings.gTeacherType = "전담" : AppSettings.gTeacher = "연간시험" : AppSettings.gSchool = 새학교("연간")
        Try
            ' the school's roster (학반/전담/비교과 편성) names the specialist
            EduApiClient.GradeClassSave(AppSettings.gCity, AppSettings.gSchool, "t", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), AppSettings.gYear,
                                        New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"grade", "전담"}, {"cls", "전-연간시험"}, {"sort", "1"}}})
            Using 닫개 = 대화닫기(), f As New JeondamYearTimetableForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                ' btnSave is reached as a non-public property and clicked while the dialog closer
                ' clears any messages.
                CType(GetType(JeondamYearTimetableForm).GetProperty("btnSave", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Button).PerformClick()
            End Using
            Assert.NotEqual("", EasyEduDb.GetJeondamTeacherExact("연간시험", "연간", AppSettings.gYear))
            ' the annual record holds both semesters; the specialist's weekly plan lists only the asked one's weeks
            Dim 주 = New WeeklyPlanRepository().LoadWeekRangesForJeondam("연간시험", 학년, 반, "2학기", AppSettings.gYear)
            Assert.NotEmpty(주)
            ' Only second-semester weeks may be returned, so no week may start in March.
            Assert.DoesNotContain(주, Function(w) w.StartMd.Trim().StartsWith("3."))
        Finally
            AppSettings.gTeacherType = 옛(0) : AppSettings.gTeacher = 옛(1) : AppSettings.gSchool = 옛(2)
        End Try
    End Sub

    <Fact>
    Public Sub JeondamYear_WritingASubject_KeepsTheWindowTitle()
        EduEnv.Init(학년, 반)
        Dim 옛 = {AppSettings.gTeacherType, AppSettings.gTeacher}
        AppSettings.gTeacherType = "전담" : AppSettings.gTeacher = "제목시험"
        Try
            Using 닫개 = 대화닫기(), f As New JeondamYearTimetableForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                Dim 제목 = f.Text
                Dim 국어 = CType(GetType(JeondamYearTimetableForm).GetProperty("btn국어", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Button)
                ' The subject button must be selectable, so that the click below does what a
                ' user's click would do.
                Assert.True(국어.CanSelect)
                국어.PerformClick()
                Assert.Equal(제목, f.Text)
            End Using
        Finally
            AppSettings.gTeacherType = 옛(0) : AppSettings.gTeacher = 옛(1)
        End Try
    End Sub

    <Fact>
    Public Sub JeondamYear_EachSemestersFixedLesson_GoesOnlyIntoThatSemestersWeeks()
        재료넣기()
        Dim 도 = SubjectCatalog.NameToCode("도덕"), 음 = SubjectCatalog.NameToCode("음악")
        ' Gives each semester a different fixed Monday period-6 lesson: 도덕 in the first semester
        ' and 음악 in the second.
        EasyEduDb.Save고정시간(학년, 반, "1학기", AppSettings.gYear, Table("요일,교시,과목코드", {"월", "6", 도}))
        EasyEduDb.Save고정시간(학년, 반, "2학기", AppSettings.gYear, Table("요일,교시,과목코드", {"월", "6", 음}))
        Dim 옛 = {AppSettings.gTeacherType, AppSettings.gTeacher}
        AppSettings.gTeacherType = "전담" : AppSettings.gTeacher = "고정시험"
        Try
            Using 닫개 = 대화닫기(), f As New JeondamYearTimetableForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                Dim t = GetType(JeondamYearTimetableForm), 숨은 = BindingFlags.NonPublic Or BindingFlags.Instance
                ' Sets the private view fields to the annual view of this test's class before the
                ' sheet is rebuilt by hand.
                t.GetField("hakki", 숨은).SetValue(f, "연간") : t.GetField("selectedGrade", 숨은).SetValue(f, 학년) : t.GetField("selectedBan", 숨은).SetValue(f, 반)
                Dim s = CType(t.GetProperty("SpreadView", 숨은).GetValue(f), FarPoint.Win.Spread.FpSpread).ActiveSheet
                t.GetMethod("PopulateWeeklyDates", 숨은).Invoke(f, {s})
                ' Applies the fixed lessons across rows up to the last row, using the form's own
                ' weekday column map.
                t.GetMethod("ApplyFixedTimeFromDb", 숨은).Invoke(f, {s, s.RowCount - 1, t.GetField("dayCols", 숨은).GetValue(f)})
                Dim 행 = Function(시작 As String) Enumerable.Range(2, s.RowCount - 2).First(Function(r) s.Cells(r, 1).Text.Replace(" ", "").StartsWith(시작))
                ' Column 13 is Monday period 6. The first-semester week must show 도덕 and the
                ' September week must show 음악.
                Assert.Equal({도, 음}, {s.Cells(행("3.8-"), 13).Text, s.Cells(행("9.6-"), 13).Text})     ' 월요일 6교시
            End Using
        Finally
            AppSettings.gTeacherType = 옛(0) : AppSettings.gTeacher = 옛(1)
            For Each hk In {"1학기", "2학기"} : EasyEduDb.Delete고정시간(학년, 반, hk, AppSettings.gYear) : Next
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub BigyoTimePlan_SavedHours_AreStoredAndReadBack()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool
        AppSettings.gSchool = 새학교("비교과")
        Try
            Using 닫개 = 대화닫기()
                Using f As New BigyoTimePlanForm()
                    f.Show()
                    ' Row 2, column 17 is the cell the inline note names.
                    f.fpBigyo.ActiveSheet.Cells(2, 17).Text = "4"     ' 사서, 3학년 1반
                    f.btnSave.PerformClick()
                End Using
                Using f As New BigyoTimePlanForm()
                    ' This second form is never shown, so the assertion expects the saved value to
                    ' be read while the form is built.
                    Assert.Equal("4", f.fpBigyo.ActiveSheet.Cells(2, 17).Text)
                End Using
            End Using
        Finally
            AppSettings.gSchool = 학교
        End Try
    End Sub

    <Fact>
    Public Sub BigyoTimePlan_FillingAGradeWithNoClassList_FillsTheFiveClassesTheTableShows()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool
        AppSettings.gSchool = 새학교("일괄")          ' no class list registered: the table shows five classes a grade
        Try
            Using 닫개 = 대화닫기(), f As New BigyoTimePlanForm()
                f.Show()
                ' Selecting index 2 in both boxes picks grade 3 as the start and the end of the
                ' range.
                f.cboG1.SelectedIndex = 2 : f.cboG2.SelectedIndex = 2 : f.txtHours.Text = "3"     ' 3학년, 3시간
                f.btnFill.PerformClick()
                ' Columns 17–22 of grade 3's row: the five classes the table shows are filled with
                ' 3, and the sixth column stays empty.
                Assert.Equal({"3", "3", "3", "3", "3", ""}, Enumerable.Range(17, 6).Select(Function(c) f.fpBigyo.ActiveSheet.Cells(2, c).Text).ToArray())
            End Using
        Finally
            AppSettings.gSchool = 학교
        End Try
    End Sub

    <Fact>
    Public Sub BasicTimetable_TheTwoSemesterSummaries_SitSideBySide()
        EduEnv.Init(학년, 반)
        Using 닫개 = 대화닫기(), f As New BasicTimetableForm()
            f.Show()
            Assert.True(f.pnlSummary1.Visible AndAlso f.pnlSummary2.Visible)
            Assert.True(f.pnlSummary1.Right <= f.pnlSummary2.Left, f.pnlSummary1.Bounds.ToString() & " / " & f.pnlSummary2.Bounds.ToString())
        End Using
    End Sub

    <Fact>
    Public Sub ASchoolWithoutAPlanOfItsOwn_ShowsNoOtherSchoolsSpecialistLessons()
        EduEnv.Init(학년, 반)
        Dim 시도 = AppSettings.gCity, 학교 = AppSettings.gSchool, 해 = AppSettings.gYear, 다른 = 새학교("다른")
        ' Stores a teacher and a Monday period-1 과학 plan for this test's class under a fresh
        ' school in another city.
        EduApiClient.TukTeacherSave("부산", 다른, 해, "t", New List(Of Dictionary(Of String, String)) From {교사("A-교사", "김과학", "과학")})
        EduApiClient.TukPlanSave("부산", 다른, 해, "1학기", "A-교사", "김과학", "t", "", New List(Of Dictionary(Of String, String)) From {칸(0, 0, "과학", 학년, 반)})
        Try
            AppSettings.gCity = "부산" : AppSettings.gSchool = 다른
            ' LoadOne keys its result by (weekday, period). With that school selected, cell (0, 0)
            ' yields 과학.
            Assert.Equal("과학", MyClassJeondam.LoadOne(학년, 반, "1학기", 해)(Tuple.Create(0, 0)).Item1)
            AppSettings.gCity = "" : AppSettings.gSchool = ""                 ' an install with no school registered yet
            Assert.Empty(MyClassJeondam.LoadOne(학년, 반, "1학기", 해))
        Finally
            AppSettings.gCity = 시도 : AppSettings.gSchool = 학교
        End Try
    End Sub

    <Fact>
    Public Sub TodayPage_SendsTheMealCommands_AndTheFormSavesThem_IntoItsNextData()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool, 옛알림 = MealAlarm.Load()
        Dim 양식 = File.ReadAllText(Path.Combine(AppSettings.GetBasePath(), "프로그램자료", "웹양식", "오늘수업.html"))
        ' The page template itself must send each of the four commands that the form handles.
        For Each c In {"edit", "allergy", "mealalarm", "mealrefresh"} : Assert.Contains("send({cmd:""" & c & """", 양식) : Next
        AppSettings.gSchool = 새학교("오늘")
        ' the day's meal as the server keeps it (meal/get)
        Dim 급식 As New JsonObject From {{"sido", AppSettings.gCity}, {"school", AppSettings.gSchool}, {"date", "20270310"}, {"menu", "백미밥<br/>돈육볶음(5.10)"}, {"source", "나이스자동"}}
        Using cn As New Maria.MySqlConnection(If(Environment.GetEnvironmentVariable("STUB_SERVER_DB"), "Server=127.0.0.1;Port=3306;User ID=lanlenix;Password=lanlenix;Database=lanlenix") & ";Character Set=utf8mb4"),
              f As New TodayClassForm(#3/10/2027#, "page")
            cn.Open()
            ' Puts the meal straight into the server's edu_doc table under the fresh school's
            ' name, so the page has a meal to load for 3/10.
            Dim 넣기 As New Maria.MySqlCommand("insert into edu_doc (kind, k, seq, data) values ('meal', @k, 0, @d)", cn)
            넣기.Parameters.AddWithValue("@k", AppSettings.gSchool) : 넣기.Parameters.AddWithValue("@d", 급식.ToJsonString())
            넣기.ExecuteNonQuery()
            ' A one-week annual timetable with a Wednesday 국 lesson, for the page to read for that
            ' week.
            EasyEduDb.Save연간시간표2(학년, 반, "연간", AppSettings.gYear, "", "{""weeks"":[{""week"":2,""period"":""3.8- 3.12"",""days"":5,""wed"":[""국""],""bigo"":""""}],""totalDays"":5}")
            f.webPage.EnsureCoreWebView2Async().Wait()
            Dim 받기 = GetType(TodayClassForm).GetMethod("OnPageMessage", BindingFlags.NonPublic Or BindingFlags.Instance)
            ' Builds the WebView2 message event through its non-public constructor, hands it to
            ' the form's private handler, and parses the JSON text that the page's first child
            ' control then holds. It returns that JSON's "today" object.
            Dim 보내기 = Function(json As String)
                          받기.Invoke(f, {Nothing, Activator.CreateInstance(GetType(CoreWebView2WebMessageReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {json}, Nothing)})
                          Return JsonNode.Parse(f.webPage.Controls(0).Text.Trim())("today")
                      End Function
            Try
                레지스트리잠시("Software\LanlenixInfo\LanlenixTogether", "MealAllergyWatch", "",
                    Sub()
                        Assert.Equal("[]", 보내기("{""cmd"":""ready""}")("meal")("warnAllergens").ToJsonString())
                        ' Watching allergens 5 and 13 against a menu marked 5.10 leaves only 5 to
                        ' warn about.
                        Dim d = 보내기("{""cmd"":""allergy"",""nums"":[5,13]}")
                        Assert.Equal("[5,13]", d("meal")("watch").ToJsonString())
                        Assert.Equal("[5]", d("meal")("warnAllergens").ToJsonString())      ' 돈육볶음 (5.10) is marked
                    End Sub)
                Dim a = 보내기("{""cmd"":""mealalarm"",""on"":0,""mode"":""직접"",""start"":""1210"",""end"":""13:00"",""pet"":1}")
                ' The command's on 0 and pet 1 come back as false and true, and the start "1210"
                ' comes back as "12:10".
                Assert.Equal({"false", "직접", "12:10", "13:00", "true"}, {"on", "mode", "start", "end", "pet"}.Select(Function(k) a("mealAlarm")(k).ToString()))
                Assert.Equal("12:10~13:00", a("lunchTime").ToString())
            Finally
                MealAlarm.Save(옛알림) : AppSettings.gSchool = 학교
                EasyEduDb.Delete연간시간표2(학년, 반, "연간", AppSettings.gYear)
                ' Deletes the meal row by the school name stored in the JSON, because
                ' AppSettings.gSchool has already been restored by this point.
                Dim 빼기 As New Maria.MySqlCommand("delete from edu_doc where kind = 'meal' and k = @k", cn)
                빼기.Parameters.AddWithValue("@k", 급식("school").ToString()) : 빼기.ExecuteNonQuery()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TodayPage_PrevAndNext_FromAWeekendDay_LandOnFridayAndMonday()
        EduEnv.Init(학년, 반)
        ' Starts from Saturday 2027-03-13, so each move below begins on a weekend.
        Using f As New TodayClassForm(#3/13/2027#, "page")                ' a Saturday
            f.webPage.EnsureCoreWebView2Async().Wait()
            Dim 받기 = GetType(TodayClassForm).GetMethod("OnPageMessage", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim 날짜 = Function(json As String)
                         받기.Invoke(f, {Nothing, Activator.CreateInstance(GetType(CoreWebView2WebMessageReceivedEventArgs), BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {json}, Nothing)})
                         Return JsonNode.Parse(f.webPage.Controls(0).Text.Trim())("today")("date").ToString()
                     End Function
            Assert.Equal("2027-03-13", 날짜("{""cmd"":""ready""}"))
            Assert.Equal("2027-03-15", 날짜("{""cmd"":""nav"",""to"":""next""}"))       ' Saturday → Monday
            ' Day 6 of the week now shown (Monday 3/15) is Sunday 3/21.
            Assert.Equal("2027-03-21", 날짜("{""cmd"":""nav"",""to"":""day"",""day"":6}"))   ' that week's Sunday
            Assert.Equal("2027-03-19", 날짜("{""cmd"":""nav"",""to"":""prev""}"))       ' Sunday → Friday
        End Using
    End Sub

    <Fact>
    Public Sub SpecialRoomButton_BringsTheClassesSpecialistLessonsOfBothSemesters_WithTheirRooms()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool, 해 = AppSettings.gYear
        AppSettings.gSchool = 새학교("전담칸")
        Try
            EduApiClient.TukTeacherSave(AppSettings.gCity, AppSettings.gSchool, 해, "t", New List(Of Dictionary(Of String, String)) From {교사("A-교사", "김과학", "과학"), 교사("B-교사", "이음악", "음악")})
            ' 과학 goes in the first semester at Monday and Tuesday period 1, in room 과학실. 음악 goes
            ' in the second semester at Monday period 3, below.
            EduApiClient.TukPlanSave(AppSettings.gCity, AppSettings.gSchool, 해, "1학기", "A-교사", "김과학", "t", "", New List(Of Dictionary(Of String, String)) From {칸(0, 0, "과학", 학년, 반, "과학실"), 칸(1, 0, "과학", 학년, 반, "과학실")})
            EduApiClient.TukPlanSave(AppSettings.gCity, AppSettings.gSchool, 해, "2학기", "B-교사", "이음악", "t", "", New List(Of Dictionary(Of String, String)) From {칸(0, 2, "음악", 학년, 반, "음악실")})
            Using 닫개 = 대화닫기(), f As New BasicTimetableForm()
                f.Show()
                f.btnSpecialRoom.PerformClick()
                For Each sh In {f.fpMain.ActiveSheet, f.fpMain2.ActiveSheet}     ' 1학기 and 2학기 pages: 월1·화1 과학, 월3 음악
                    ' A cell for weekday d and period p sits at row p+1, column d+1. So the plan
                    ' cell (0, 2) shows at Cells(3, 1). Both semester pages hold the lessons of
                    ' both semesters.
                    Assert.Equal({"과학", "과학", "음악"}, {sh.Cells(1, 1).Text, sh.Cells(1, 2).Text, sh.Cells(3, 1).Text})
                    Assert.Equal("전담 수업 · 특별실: 음악실", sh.Cells(3, 1).Note)
                Next
            End Using
        Finally
            AppSettings.gSchool = 학교
        End Try
    End Sub

    <Fact>
    Public Sub SpecialRoomUse_OfTheSameWeekday_IsReadAgainForTheOtherSemester()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool, 해 = AppSettings.gYear
        AppSettings.gSchool = 새학교("학기방")
        Try
            EduApiClient.TukTeacherSave(AppSettings.gCity, AppSettings.gSchool, 해, "t", New List(Of Dictionary(Of String, String)) From {교사("A-교사", "김과학", "과학"), 교사("B-교사", "이음악", "음악")})
            EduApiClient.TukPlanSave(AppSettings.gCity, AppSettings.gSchool, 해, "1학기", "A-교사", "김과학", "t", "", New List(Of Dictionary(Of String, String)) From {칸(0, 0, "과학", 학년, 반, "과학실")})
            EduApiClient.TukPlanSave(AppSettings.gCity, AppSettings.gSchool, 해, "2학기", "B-교사", "이음악", "t", "", New List(Of Dictionary(Of String, String)) From {칸(0, 0, "음악", 학년, 반, "음악실")})
            ' Clears the room-use cache before reading, so the plans just saved are used.
            Modules.Sijeong.SijeongRoom.캐시비우기()
            ' On Monday, each semester must report only its own room.
            Assert.Equal({"과학실"}, Modules.Sijeong.SijeongRoom.그날쓰임(0, "1학기").Select(Function(u) u.방).ToArray())
            Assert.Equal({"음악실"}, Modules.Sijeong.SijeongRoom.그날쓰임(0, "2학기").Select(Function(u) u.방).ToArray())
        Finally
            AppSettings.gSchool = 학교 : Modules.Sijeong.SijeongRoom.캐시비우기()
        End Try
    End Sub

    <Fact>
    Public Sub SpecialRoom_ASaveThatMissedTheWeb_IsKeptOverTheOlderWebList_AndGoesUpAtTheNextLoad()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool, 옛방 = EasyEduDb.Get학교특별실상세()
        AppSettings.gSchool = 새학교("특별실")
        Try
            ' The server's list starts with only 과학실, the older list that the local save must win
            ' over.
            EduApiClient.TukClassSave(AppSettings.gCity, AppSettings.gSchool, New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"name", "과학실"}, {"count", "1"}}})
            레지스트리잠시("Software\EasyEdu\Main", "ServerUrl", "http://127.0.0.1:9", Sub()      ' the web is down while saving
                Using f As New SpecialRoomForm()
                    Dim 저장 = GetType(SpecialRoomForm).GetMethod("SaveRoomsCore", BindingFlags.NonPublic Or BindingFlags.Instance)
                    ' With the server unreachable, the save still stores the rooms locally, and
                    ' its message contains "나중에".
                    Assert.Contains("나중에", CStr(저장.Invoke(f, {New List(Of Tuple(Of String, Integer, String)) From {Tuple.Create("음악실", 2, "합주")}})))
                End Using
            End Sub)
            Using f As New SpecialRoomForm()
                ' The form shows the local 음악실 rather than the older server list.
                Assert.Equal("음악실", f.fpRoom.ActiveSheet.Cells(1, 1).Text)
            End Using
            ' After that load, the server's list also starts with 음악실, which shows the pending
            ' save was sent.
            Assert.Equal("음악실", EduApiClient.TukClassLoad(AppSettings.gCity, AppSettings.gSchool)(0)("name"))
            Using f As New SpecialRoomForm()      ' read back from the web, the note stays
                Assert.Equal("합주", f.fpRoom.ActiveSheet.Cells(1, 3).Text)
            End Using
        Finally
            ' Clears the pending-upload setting and writes the earlier local rooms back.
            AppSettings.gSchool = 학교 : EasyEduDb.SetSetting("특별실_웹올림대기", "")
            EasyEduDb.Save학교특별실상세(옛방.Rows.Cast(Of DataRow)().Select(Function(r) Tuple.Create(r("이름").ToString(), CInt(r("동시사용")), r("비고").ToString())).ToList())
        End Try
    End Sub

    <Fact>
    Public Sub Sijeong_FillByGradeButtonIsOnTheToolBar()
        EduEnv.Init(학년, 반)
        Using 닫개 = 대화닫기(), f As New SijeongForm()
            f.Show() : Application.DoEvents()
            Assert.Same(f.pnlBar, f.btnFillGrade.Parent)
            Assert.True(f.btnFillGrade.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Sijeong_TheLunchCellOfAClassGetsItsShadeAndRankBar()
        EduEnv.Init(학년, 반)
        Using 닫개 = 대화닫기(), f As New SijeongForm(), 그림 As New Drawing.Bitmap(100, 10), g = Drawing.Graphics.FromImage(그림)
            f.Show() : Application.DoEvents()
            Dim 안 = BindingFlags.NonPublic Or BindingFlags.Instance
            ' Takes the first class row from the form's private _줄 list.
            Dim 반시정 = CType(GetType(SijeongForm).GetField("_줄", 안).GetValue(f), IList)(0)
            Assert.Equal(Drawing.Color.FromArgb(250, 214, 172), GetType(SijeongForm).GetMethod("짙기색", 안).Invoke(f, {반시정, "급 식", False}))
            ' Draws a rank bar for the lunch cell into a 100×10 bitmap. The pixel at (6, 5) must
            ' carry the bar's color.
            GetType(SijeongForm).GetMethod("순서막대", 안).Invoke(f, {g, 0, 0, 100, "급 식", 반시정})
            Assert.Equal(Drawing.Color.FromArgb(224, 138, 60).ToArgb(), 그림.GetPixel(6, 5).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub YearTimetable_EachSemestersFixedLesson_GoesOnlyIntoThatSemestersWeeks()
        재료넣기()
        Dim 도 = SubjectCatalog.NameToCode("도덕"), 음 = SubjectCatalog.NameToCode("음악")
        EasyEduDb.Save고정시간(학년, 반, "1학기", AppSettings.gYear, Table("요일,교시,과목코드", {"월", "6", 도}))
        EasyEduDb.Save고정시간(학년, 반, "2학기", AppSettings.gYear, Table("요일,교시,과목코드", {"월", "6", 음}))
        Dim f As New YearTimetableForm()
        Try
            f.Show()
            For i = 1 To 20 : Application.DoEvents() : Next
            Dim s = f.Spread.ActiveSheet
            ' Finds one first-semester week (3.8-) and one second-semester week (9.6-). Both must
            ' exist before their cells are compared.
            Dim 봄 = 주행(s, "3.8-"), 가을 = 주행(s, "9.6-")
            Assert.True(봄 > 0 AndAlso 가을 > 0)
            ' Column 13 is Monday period 6, where each semester's own fixed lesson must appear.
            Assert.Equal({도, 음}, {s.Cells(봄, 13).Text, s.Cells(가을, 13).Text})     ' 월요일 6교시
        Finally
            f.Dispose()
            For Each hk In {"1학기", "2학기"} : EasyEduDb.Delete고정시간(학년, 반, hk, AppSettings.gYear) : Next
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub YearTimetable_ASemesterStartingMidWeek_KeepsItsDaysInTheirOwnWeekdayColumns()
        재료넣기()
        ' 2학기 starts on Wednesday 2027-09-01, so that week's row runs 9.1-9.3 (school-wide, as the 학사일정 screen saves it)
        Dim 옛학사 = EasyEduDb.Get학사일정(0)
        ' Writes school-wide (grade 0) calendar rows whose second semester starts on Wednesday
        ' 9/1.
        EasyEduDb.Save학사일정(0, Table("항목명,날짜,요일,학기", {"시업식", "2027-03-02", "화", "1학기"}, {"여름방학식", "2027-07-16", "금", "1학기"}, {"2학기시작일", "2027-09-01", "수", "2학기"}, {"종업식", "2028-01-06", "목", "2학기"}))
        Dim f As New YearTimetableForm()
        Try
            f.Show()
            For i = 1 To 20 : Application.DoEvents() : Next
            Dim s = f.Spread.ActiveSheet
            Dim 주 = 주행(s, "9.1-")
            Assert.True(주 > 0)
            ' Column 8 is Monday period 1. Monday 8/30 lies before the start, so it must be tagged
            ' as vacation.
            Assert.Equal("vacation", CStr(s.Cells(주, 8).Tag))                  ' 월요일 8/30은 방학
            ' Columns 38 and 48 are Thursday and Friday period 1, school days that keep their
            ' basic 국.
            Assert.Equal({"국", "국"}, {s.Cells(주, 38).Text, s.Cells(주, 48).Text})   ' 목·금 9/2·9/3은 수업
        Finally
            f.Dispose()
            EasyEduDb.Save학사일정(0, 옛학사)
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub YearTimetable_SavedRows_ReloadIntoTheirOwnWeeks_WhenThereIsNoJson()
        재료넣기()
        Dim 빈표 = Table("주차,요일,교시,과목명")
        Try
            Using 닫개 = 대화닫기()
                Using f As New YearTimetableForm()
                    f.Show()
                    For i = 1 To 20 : Application.DoEvents() : Next
                    Dim s = f.Spread.ActiveSheet
                    ' Column 8 of the 8.23- row is Monday period 1.
                    s.Cells(주행(s, "8.23-"), 8).Value = "음"      ' 2학기 둘째 주 월요일 1교시
                    ' 지금저장 must report success before the JSON is deleted below.
                    Assert.True(f.지금저장())
                End Using
                ' Removing the JSON copy forces the next form to rebuild from the saved rows
                ' alone.
                EasyEduDb.Delete연간시간표2(학년, 반, "연간", AppSettings.gYear)
                Using f As New YearTimetableForm()
                    f.Show()
                    For i = 1 To 20 : Application.DoEvents() : Next
                    Dim s = f.Spread.ActiveSheet
                    Assert.Equal("음", s.Cells(주행(s, "8.23-"), 8).Text)
                    ' A week the test never touched still shows its 국, so the reload did not clear
                    ' other weeks.
                    Assert.Equal("국", s.Cells(주행(s, "3.8-"), 8).Text)
                End Using
            End Using
        Finally
            ' Saving an empty table for each semester clears the saved rows that this test wrote.
            For Each hk In {"1학기", "2학기"} : EasyEduDb.Save연간시간표(학년, 반, hk, AppSettings.gYear, 빈표) : Next
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub YearTimetable_WritingASubject_KeepsTheWindowTitle()
        재료넣기()
        Try
            Using 닫개 = 대화닫기(), f As New YearTimetableForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                Dim 제목 = f.Text
                CType(GetType(YearTimetableForm).GetProperty("btn국어", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Button).PerformClick()
                Assert.Equal(제목, f.Text)
            End Using
        Finally
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub AiHealthSelfTest_AsksToClearFridayPeriod5_AndFindsItCleared()
        재료넣기()
        Dim 로그 = Path.Combine(Path.GetTempPath(), "aihealth-시험.txt")
        Try
            Using 닫개 = 대화닫기(), f As New YearTimetableForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                f.RunAiHealthSelfTest(로그)
            End Using
            ' The self-test log must report that no ordinary lesson is left in Friday period 5.
            Assert.Contains("금요일 5교시에 남은 보통 수업 0칸", File.ReadAllText(로그))
        Finally
            File.Delete(로그)
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub ScheduleAssign_AWeekGivenByNumber_CountsFromThisYearsTermStart()
        재료넣기()
        ' 학사일정 (school-wide) still holds last year's 시업식, and this year's starts on Monday 3/8, later than the built-in 3/2
        Dim 옛학사 = EasyEduDb.Get학사일정(0)
        ' Puts last year's 시업식 ahead of this year's. This year's term starts on Monday 3/8.
        EasyEduDb.Save학사일정(0, Table("항목명,날짜,요일,학기", {"시업식", "2026-03-03", "화", "1학기"}, {"시업식", "2027-03-08", "월", "1학기"}))
        ' One week is given by its date period "3.8~3.12". The other is given only by the week
        ' number "2".
        EasyEduDb.Save연간시간표2(학년, 반, "연간", AppSettings.gYear, "t", "{""weeks"":[{""period"":""3.8~3.12"",""mon"":[""국""]},{""period"":""2"",""mon"":[""국""]}]}")
        Try
            Dim 국 = ScheduleAssign.Build(학년, 반, AppSettings.gYear, "1학기", "국")
            ' Week 2 is counted from this year's start of 3/8, so it falls on 3/15 rather than a
            ' week counted from 2026 or from 3/2.
            Assert.Equal({New Date(2027, 3, 8), New Date(2027, 3, 15)}, 국.Select(Function(e) e.EntryDate).ToArray())
        Finally
            EasyEduDb.Save학사일정(0, 옛학사)
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub ScheduleAssign_AnEventOfTheSubject_IsInsertedUnderItsName()
        재료넣기()
        Try
            Dim 행사 = ScheduleAssign.Build(학년, 반, AppSettings.gYear, "1학기", "창").Where(Function(e) e.Tag = "event").ToList()
            ' The event covers periods 1–4 for 창, so it adds 4 entries.
            Assert.Equal(4, 행사.Count)
            Assert.All(행사, Sub(e) Assert.Equal("현장체험학습", e.Value))
        Finally
            재료빼기()
        End Try
    End Sub

    <Fact>
    Public Sub GhostFix_WhenTheBackupCannotBeMade_LeavesTheYearTimetableAsItIs()
        EduEnv.Init(학년, 반)
        ' 4학년 연간시간표에 1·2학년 전용 '통' 칸 — ghostfix가 지울 칸이다
        Dim 묶음 = "{""weeks"":[{""week"":1,""period"":""3.8-3.12"",""days"":5,""mon"":[""통"",""국""],""bigo"":""""}],""totalDays"":5}"
        Dim 폴더 = EasyEduDb.GetBackupDir(), 옮김 = 폴더 & ".시험"
        ' Moves any real backup folder aside, so it can be put back afterwards.
        If Directory.Exists(폴더) Then Directory.Move(폴더, 옮김)
        ' A file now sits at the backup folder's path, so the folder cannot be created there.
        File.WriteAllText(폴더, "")   ' 백업 폴더 자리에 파일 — 백업을 만들 수 없다
        Try
            EasyEduDb.Save연간시간표2(학년, 반, "연간", AppSettings.gYear, "", 묶음)
            GhostFix.Run()
            ' The stored JSON must equal the original string exactly, including the 통 cell.
            Assert.Equal(묶음, EasyEduDb.Get연간시간표2(학년, 반, "연간", AppSettings.gYear))
        Finally
            ' The blocking file must be deleted before the moved folder can take its path again.
            File.Delete(폴더)
            If Directory.Exists(옮김) Then Directory.Move(옮김, 폴더)
            EasyEduDb.Delete연간시간표2(학년, 반, "연간", AppSettings.gYear)
        End Try
    End Sub

    <Fact>
    Public Sub AiSisuFit_PreviewShowsTheSemesterTable_ClearOfThePlanList()
        재료넣기()
        Dim 본 As Boolean = False, 겹침 As Boolean = True
        Dim 닫개 As New Timer With {.Interval = 150}
        AddHandler 닫개.Tick, Sub()
                                For Each d In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                    ' Records whether the modal dialog shows a visible spreadsheet
                                    ' and a list view, and whether their bounds overlap. Then it
                                    ' closes the dialog.
                                    Dim 표 = d.Controls.OfType(Of FarPoint.Win.Spread.FpSpread)().FirstOrDefault(Function(x) x.Visible)
                                    Dim 목록 = d.Controls.OfType(Of ListView)().FirstOrDefault()
                                    If 표 IsNot Nothing AndAlso 목록 IsNot Nothing Then 본 = True : 겹침 = 표.Bounds.IntersectsWith(목록.Bounds)
                                    d.Close()
                                Next
                            End Sub
        Dim f As New YearTimetableForm()
        Try
            f.Show()
            For i = 1 To 10 : Application.DoEvents() : Next
            닫개.Start()
            ' The click returns only once the timer has closed the dialog that the click opens.
            f.btnAiSort.PerformClick()
        Finally
            닫개.Dispose()
            f.Dispose()
            재료빼기()
        End Try
        ' Checked after the Finally block, so the timer and form are already disposed when the
        ' outcome is asserted.
        Assert.True(본)
        Assert.False(겹침)      ' 학기별 블록 표 is laid out beside the plan list, not behind it
    End Sub

    <Fact>
    Public Sub TeacherPool_AIPickCancelled_RestoresTheGridWithoutThePreviewedClassHours()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool
        AppSettings.gSchool = 새학교("미리보기")
        Try
            EduApiClient.GradeClassSave(AppSettings.gCity, AppSettings.gSchool, "t", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), AppSettings.gYear,
                                        New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"grade", "전담"}, {"cls", "전-김과학"}, {"sort", "1"}}})
            Using 닫개 = 대화닫기(), f As New JeondamTeacherPoolForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                Dim 스냅 = GetType(JeondamTeacherPoolForm).GetMethod("SnapshotFromGrid", BindingFlags.NonPublic Or BindingFlags.Instance)
                Dim 그리기 = GetType(JeondamTeacherPoolForm).GetMethod("미리그리기", BindingFlags.NonPublic Or BindingFlags.Instance)
                ' Snapshots the grid as it stands. With no per-class hours set, BanMap is Nothing.
                Dim 전 = CType(스냅.Invoke(f, Nothing), List(Of JeondamHoursCalc.TeacherAlloc))
                Assert.Null(전(0).BanMap)
                ' the pick dialog previews a candidate giving 4학년 1반 과학 2 hours, then the user cancels it (본표복원)
                Dim 후보 As New JeondamHoursCalc.TeacherAlloc With {.Slot = 전(0).Slot, .Name = 전(0).Name,
                    .BanMap = New Dictionary(Of String, Dictionary(Of Integer, Dictionary(Of Integer, Integer))) From {
                        {"과학", New Dictionary(Of Integer, Dictionary(Of Integer, Integer)) From {{4, New Dictionary(Of Integer, Integer) From {{1, 2}}}}}}}
                그리기.Invoke(f, {New List(Of JeondamHoursCalc.TeacherAlloc) From {후보}})
                그리기.Invoke(f, {전})
                ' A fresh snapshot must again have no per-class hours, so nothing from the preview
                ' remains in the grid.
                Assert.Null(CType(스냅.Invoke(f, Nothing), List(Of JeondamHoursCalc.TeacherAlloc))(0).BanMap)
            End Using
        Finally
            AppSettings.gSchool = 학교
        End Try
    End Sub

    <Fact>
    Public Sub Allocation_Push_KeepsTheServerRowsItDoesNotPlan()
        EduEnv.Init(학년, 반)
        Dim 시도 = "서울", 학교 = 새학교("배당보존"), 해 = AppSettings.gYear
        Assert.True(EduApiClient.GradeClassSave(시도, 학교, "t", Date.Now.ToString("yyyy-MM-dd HH:mm:ss"), 해, New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"grade", "3학년"}, {"cls", "3-1"}, {"sort", "1"}}}))
        Dim 비교과 = 교사("C-박", "박창체", "창체")
        비교과("num") = "60" : 비교과("makeName") = "t" : 비교과("makeTime") = "" : 비교과("sisu") = "1"
        Assert.True(EduApiClient.TukTeacher2Save(시도, 학교, 해, "1학기", New List(Of Dictionary(Of String, String)) From {비교과}) > 0)
        Dim 명부 = New List(Of Dictionary(Of String, String)) From {New Dictionary(Of String, String) From {{"id", "A-김"}, {"name", "김과학"}, {"subjects", "과학"}}}
        Dim 학년별 = New Dictionary(Of String, Dictionary(Of String, Dictionary(Of Integer, Integer))) From {{"A-김", New Dictionary(Of String, Dictionary(Of Integer, Integer)) From {{"과학", New Dictionary(Of Integer, Integer) From {{3, 2}}}}}}
        ' Pushes a plan for A-김 only, 과학 at 2 hours in grade 3.
        Dim r = JeondamAllocSync.계획을208로(시도, 학교, 해, "1학기", Nothing, 학년별, True, 명부)
        Assert.True(r.성공, r.오류)
        Dim 줄 = EduApiClient.TukTeacher2Load(시도, 학교, 해, "1학기").Item2.First(Function(d) d("num") = "60")
        ' Row 60 must come back with every field it had before the push.
        Assert.Equal({"C-박", "박창체", "창체", "1"}, {줄("id"), 줄("jname"), 줄("subject"), 줄("sisu")})
    End Sub

    <Fact>
    Public Sub ResetBackup_RestoresOnlyIntoTheSchoolItWasTakenFrom()
        EduEnv.Init(학년, 반)
        Dim 시도 = "서울", 해 = AppSettings.gYear, 가 = 새학교("백업가"), 나 = 새학교("백업나")
        For Each 쌍 In {Tuple.Create(가, "과학"), Tuple.Create(나, "음악")}
            Dim 줄 = 교사("A-김", "김선생", 쌍.Item2)
            줄("num") = "3" : 줄("makeName") = "t" : 줄("makeTime") = "" : 줄("sisu") = "2"
            Assert.True(EduApiClient.TukTeacher2Save(시도, 쌍.Item1, 해, "1학기", New List(Of Dictionary(Of String, String)) From {줄}) > 0)
        Next
        ' Takes a backup of school 가, which holds 과학 in row 3.
        Dim 파일 = JeondamResetService.백업(시도, 가, 해, New List(Of String) From {"1학기"}, "207시험")
        Try
            Assert.NotEqual("", 파일)
            JeondamResetService.복원(시도, 나, 해, 파일)
            ' Restoring 가's backup into 나 must leave 나's own 음악 row in place.
            Assert.Equal("음악", EduApiClient.TukTeacher2Load(시도, 나, 해, "1학기").Item2.First(Function(d) d("num") = "3")("subject"))
        Finally
            If 파일 <> "" Then File.Delete(파일)
        End Try
    End Sub

    <Fact>
    Public Sub 말로고치기_실과를_1교시에_두지_말라면_과학이_아니라_실과를_막는다()
        ' The subject list holds both 과/과학 and 실/실과, so the sentence must be matched to 실과 and not
        ' to 과학.
        Dim 들은 = AiTalk.알아듣기("실과는 1교시에 두지 마", {"과", "과학", "실", "실과"})
        Assert.Equal({"실과"}, 들은.과목금지교시.Keys.ToArray())
    End Sub

    <Fact>
    Public Sub JeondamJson_ACellOfSeveralLines_GivesEachClassItsOwnSubject()
        ' a cell as the specialist year timetable saves it: one line per class, the break written as \n
        Dim json = "{""weeks"":[{""mon"":[""과4-1\n음4-2"",""""]}]}"
        ' In the VB literal, \n is a backslash and an n, which JSON reads as a line break. The
        ' cell holds two lines, one per class.
        Assert.Equal({"과", "음"}, {JeondamCell.FindSubjectInJson(json, 4, 1), JeondamCell.FindSubjectInJson(json, 4, 2)})
    End Sub

    <Fact>
    Public Sub JeondamCurriculum_WhenTheSavedPlanCannotBeRead_SavingLeavesTheStoredPlan()
        EduEnv.Init(학년, 반)
        ' Works on the semester that AppSettings.gHakki names, so the saved plan sits where the
        ' form will look for it.
        Dim 해 = AppSettings.gYear, 학기 = If(AppSettings.gHakki.Contains("1"), "1학기", "2학기")
        Dim 옛 = EasyEduDb.Get교육과정2(학년, 학기, "체", 해)
        Dim 저장본 = "{""rows"":[[""1"",""달리기""]]}"
        EasyEduDb.Save교육과정2(학년, 학기, "체", "체육", 해, 저장본)
        Try
            Using 닫개 = 대화닫기()
                표이름("교육과정2", "교육과정2잠시")                ' the read of the saved plan fails once
                Dim f As JeondamCurriculumForm
                Try
                    f = New JeondamCurriculumForm()
                Finally
                    표이름("교육과정2잠시", "교육과정2")
                End Try
                Using f
                    f.Show() : Application.DoEvents()
                    ' the user writes a lesson wherever the screen offers a table, and saves
                    If f.fpSpread.ActiveSheet IsNot Nothing Then f.fpSpread.ActiveSheet.Cells(1, 31).Value = "시 읽기"
                    f.btn저장적용.PerformClick()
                End Using
            End Using
            ' The save after a failed read must leave the stored plan exactly as it was.
            Assert.Equal(저장본, EasyEduDb.Get교육과정2(학년, 학기, "체", 해))
        Finally
            EasyEduDb.Save교육과정2(학년, 학기, "체", "체육", 해, 옛)
        End Try
    End Sub

    <Fact>
    Public Sub ResetDialog_WithOnlyTheBasicTimetableChecked_ClearsTheBasicTimetable()
        EduEnv.Init(학년, 반)
        Dim 학교 = AppSettings.gSchool
        AppSettings.gSchool = 새학교("초기화")
        Dim 시도 = AppSettings.gCity, 해 = AppSettings.gYear
        ' the user leaves only 전담 기본시간표 checked, presses 실행 and answers 예
        Dim 눌렀다 = False, 고르기 As New Timer With {.Interval = 150}
        ' On the first "자료 초기화" dialog, the handler leaves only 전담 기본시간표 checked and queues a
        ' click on 실행. Any other modal form is answered with Enter.
        AddHandler 고르기.Tick, Sub()
                                 For Each m In Application.OpenForms.Cast(Of Form)().Where(Function(x) x.Modal).ToList()
                                     If m.Text = "자료 초기화" Then
                                         If 눌렀다 Then Continue For
                                         눌렀다 = True
                                         For Each c In m.Controls.OfType(Of CheckBox)() : c.Checked = (c.Text = "전담 기본시간표") : Next
                                         Dim 실행 = m.Controls.OfType(Of DevExpress.XtraEditors.SimpleButton)().Single(Function(b) b.Text = "실행")
                                         m.BeginInvoke(New MethodInvoker(AddressOf 실행.PerformClick))     ' after this tick, so the next ones answer its question
                                     Else
                                         GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(m, {New KeyEventArgs(Keys.Enter)})
                                     End If
                                 Next
                             End Sub
        Try
            ' Stores one first-semester 과학 plan for A-교사, so the reset has something to clear.
            EduApiClient.TukPlanSave(시도, AppSettings.gSchool, 해, "1학기", "A-교사", "김과학", "t", "", New List(Of Dictionary(Of String, String)) From {칸(0, 0, "과학", 학년, 반)})
            고르기.Start()
            Using f As New JeondamTeacherPoolForm()
                f.Show()
                For i = 1 To 20 : Application.DoEvents() : Next
                ' Opens the reset dialog through the private method. The timer drives the dialog
                ' and its follow-up question.
                GetType(JeondamTeacherPoolForm).GetMethod("Show초기화창", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, Nothing)
            End Using
            Assert.True(눌렀다)
            ' After the reset, loading A-교사's first-semester plan must return no cells.
            Assert.Empty(EduApiClient.TukPlanLoad(시도, AppSettings.gSchool, 해, "1학기", "A-교사"))
        Finally
            고르기.Dispose()
            AppSettings.gSchool = 학교
        End Try
    End Sub
End Class
