Imports DevExpress.WindowsMailClient.Win
Imports DevExpress.WindowsMailClient.Win.Data
Imports DevExpress.WindowsMailClient.Win.Modules.Weekly

''' <summary>
''' The weekly learning plan: a week's rows from the annual timetable (연간시간표2), the hours-to-date counts of the
''' footer (교과고정시간 up to the week's end plus the corrections of 시수누계 수정) and the weekly overrides (주간override).
''' Each test keeps to its own grade, class 7 and the year 2031, so none sees another's rows.
''' </summary>
Public Class WeeklyTests
    Private Const Yr As String = "2031"

    ' The annual timetable as the annual timetable form saves it: one "연간" record holding both semesters,
    ' the week numbers starting again at 1 in the second semester.
    Private Shared Function 연간(sem1Mon As String, sem2Mon As String) As String
        Return "{""weeks"":[" &
            "{""week"":1,""period"":""3. 3- 3. 7"",""days"":5,""mon"":[" & sem1Mon & "],""tue"":[""과"",""체""],""bigo"":""""}," &
            "{""week"":2,""period"":""3.10- 3.14"",""days"":5,""mon"":[""도"",""음""],""bigo"":""""}," &
            "{""week"":1,""period"":""8.25- 8.29"",""days"":5,""mon"":[" & sem2Mon & "],""wed"":["""",""영""],""bigo"":""""}" &
            "],""totalDays"":15}"
    End Function

    ' Runs body with the weekly plan's mode (연간동일 or 기존형태) set, then puts the user's setting back.
    Private Shared Sub InMode(기존형태 As Boolean, body As Action)
        레지스트리잠시("Software\LanlenixInfo\LanlenixTogether", "주안형태", Nothing, Sub()
                                                                                 WeeklyMode.Set기존형태(기존형태)
                                                                                 body()
                                                                             End Sub)
    End Sub

    <Fact>
    Public Sub LoadWeek_GivesTheLessonsOfThatSemestersWeek_FromTheAnnualTimetable()
        EduEnv.Init()
        EasyEduDb.Save연간시간표2(4, 7, "연간", Yr, "", 연간("""국"",""수"",""사""", """과"",""음"""))
        Dim repo As New WeeklyPlanRepository()

        Dim w1 = repo.LoadWeek(4, 7, "1학기", Yr, 1)
        Assert.Equal("3.3", w1.StartMd.Replace(" ", ""))
        Assert.Equal({"국", "수", "사", "과", "체"}, w1.Lessons.OrderBy(Function(l) l.DayIndex).ThenBy(Function(l) l.Period).Select(Function(l) l.SubjectCode))
        Assert.Equal(3, w1.PeriodsPerDay)

        ' Week 1 of the second semester is the August week, not the first semester's week 1 that comes first in the record.
        Dim w2 = repo.LoadWeek(4, 7, "2학기", Yr, 1)
        Assert.Equal("8.25", w2.StartMd)
        Assert.Equal("과", w2.GetLesson(0, 1).SubjectCode)
        Assert.Equal("영", w2.GetLesson(2, 2).SubjectCode)
        Assert.Null(w2.GetLesson(2, 1))                       ' an empty cell is no lesson
        Assert.Equal(2, repo.LoadWeekRanges(4, 7, "1학기", Yr).Count)
        Assert.Equal(1, repo.LoadWeekRanges(4, 7, "2학기", Yr).Count)

        ' The per-subject layout reads the grade's record; with no record for the semester it falls back to "연간".
        Assert.Equal("음", repo.LoadWeekForGrade(4, "2학기", Yr, 1, 7).GetLesson(0, 2).SubjectCode)

        ' A week the timetable doesn't have, and a class without a timetable, give an empty week.
        Assert.Empty(repo.LoadWeek(4, 7, "2학기", Yr, 9).Lessons)
        Assert.Empty(repo.LoadWeek(4, 8, "1학기", Yr, 1).Lessons)
    End Sub

    <Fact>
    Public Sub FixedAccumUpTo_CountsTheSlotsUpToTheWeeksEnd_InSchoolYearOrder_PlusTheCorrections()
        EduEnv.Init()
        Dim fix = Sub(날짜 As String, 교시 As Integer, 코드 As String, 반 As Integer)
                      EasyEduDb.Save교과고정시간Full(5, "2학기", Yr, 날짜, "월", 교시, 코드, 코드, "", "", 0, "", "", "", "", "", "", "", "", 반)
                  End Sub
        fix("2031-09-01", 1, "국", 7)
        fix("2031-09-01", 1, "국", 0)       ' a grade-wide row on the class's own slot counts once
        fix("2031-09-08", 2, "수", 7)
        fix("2031-09-08", 3, "수", 8)       ' another class's row doesn't count
        fix("2031-12-15", 1, "국", 7)
        fix("2032-02-02", 1, "국", 0)       ' February comes after December in a school year

        Dim upTo = Function(endMd As String) WeeklyMode.FixedAccumUpTo(5, "2학기", Yr, endMd, 7)
        Assert.Equal(New Dictionary(Of String, Integer) From {{"국", 1}, {"수", 1}}, upTo("9.8"))
        Assert.Equal(New Dictionary(Of String, Integer) From {{"국", 2}, {"수", 1}}, upTo("12.19"))
        Assert.Equal(New Dictionary(Of String, Integer) From {{"국", 3}, {"수", 1}}, upTo("2.6"))

        ' 시수누계 수정 saves a correction per subject; it is added on top, a zero is not stored.
        WeeklyMode.Save누계보정(5, "2학기", Yr, New Dictionary(Of String, Integer) From {{"국", 2}, {"수", -1}, {"과", 0}})
        Assert.Equal(New Dictionary(Of String, Integer) From {{"국", 3}, {"수", 0}}, upTo("9.8"))
        Assert.False(WeeklyMode.Load누계보정(5, "2학기", Yr).ContainsKey("과"))
        Assert.Empty(WeeklyMode.Load누계보정(5, "1학기", Yr))
    End Sub

    <Fact>
    Public Sub Overrides_WinOverFixedHoursAndTheTimetable_OnlyInTheClassicMode()
        EduEnv.Init()
        EasyEduDb.Save연간시간표2(6, 7, "연간", Yr, "", 연간("""사"",""음""", """국"",""수"",""과"""))
        EasyEduDb.Save교과고정시간Full(6, "2학기", Yr, "2031-08-25", "월", 1, "국어", "국", "", "받아쓰기", 0, "", "", "", "", "", "", "", "", 7)
        EasyEduDb.Save주간override(6, 7, "2학기", Yr, 1, "월", 1, "국어", "국", "", "시 낭송", "", "12쪽", "", "", False)
        EasyEduDb.Save주간override(6, 7, "2학기", Yr, 1, "월", 2, "", "", "", "", "", "", "", "", True)
        EasyEduDb.Save주간override(6, 7, "2학기", Yr, 1, "월", 3, "체육", "체", "", "줄넘기", "", "", "", "", False)
        Dim repo As New WeeklyPlanRepository()

        InMode(True, Sub()
                         Dim w = repo.LoadWeek(6, 7, "2학기", Yr, 1)
                         Assert.Equal("시 낭송", w.GetLesson(0, 1).LearningContent)   ' over the fixed hour
                         Assert.Equal("12쪽", w.GetLesson(0, 1).Page)
                         Assert.True(w.GetLesson(0, 1).IsFixed)
                         Assert.True(w.GetLesson(0, 2).IsEmpty)                        ' a cleared cell
                         Assert.Equal("체", w.GetLesson(0, 3).SubjectCode)              ' another subject on the timetable's cell
                         Assert.Equal("체육", w.GetLesson(0, 3).SubjectName)
                         ' The grade-wide plan doesn't take one class's overrides.
                         Assert.Equal("받아쓰기", repo.LoadWeekForGrade(6, "2학기", Yr, 1, 7).GetLesson(0, 1).LearningContent)
                     End Sub)
        InMode(False, Sub()
                          Dim w = repo.LoadWeek(6, 7, "2학기", Yr, 1)
                          Assert.Equal("받아쓰기", w.GetLesson(0, 1).LearningContent)
                          Assert.Equal("수", w.GetLesson(0, 2).SubjectCode)
                          Assert.Equal("과", w.GetLesson(0, 3).SubjectCode)
                      End Sub)
    End Sub

    <Fact>
    Public Sub SisuTable_실시줄은_창체영역을_창에_모아_합계와_맞는다()
        EduEnv.Init()
        EasyEduDb.Save연간시간표2(3, 7, "연간", Yr, "", 연간("""국"",""자"",""동""", """국"""))
        Dim s As New FarPoint.Win.Spread.SheetView() With {.RowCount = 5, .ColumnCount = 1}
        WeeklySisuTable.Fill(s, 0, 0, 3, 7, "1학기", Yr, New WeeklyPlanRepository().LoadWeek(3, 7, "1학기", Yr, 1), Nothing)
        Dim 실시 = s.Cells(2, 0).Text.Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
        Assert.Equal("2", 실시(9))                                   ' 창: 자 + 동
        Assert.Equal(CInt(실시.Last()), 실시.Take(실시.Length - 1).Where(Function(x) x <> "·").Sum(Function(x) CInt(x)))
    End Sub

    <Fact>
    Public Sub PlanForm_관련영역_켠것이_다시_연_창에도_켜져있다()
        EduEnv.Init()
        Dim T = GetType(Forms.WeeklyPlanForm), bf = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        레지스트리잠시("Software\MibeVia\EasyeduTogether\WeeklyVert", "ViewToggles", "", Sub()
            Using 닫개 = 대화닫기(), f As New Forms.WeeklyPlanForm()
                Assert.False(CBool(T.GetMethod("IsShown", bf).Invoke(f, {"관련영역"})))   ' hidden by default
                T.GetMethod("OnViewToggleClick", bf).Invoke(f, {New Button() With {.Tag = "관련영역"}, EventArgs.Empty})
            End Using
            Using 닫개 = 대화닫기(), f As New Forms.WeeklyPlanForm()
                Assert.True(CBool(T.GetMethod("IsShown", bf).Invoke(f, {"관련영역"})))
            End Using
        End Sub)
    End Sub

    <Fact>
    Public Sub 지혜의글_줄은_심어둔_글을_보이고_다음으로_넘긴다()
        EduEnv.Init()
        Dim 글 = Function(주 As Integer) EasyEduDb.Get주간부록순환묶음(FooterCategory.속한카테고리("지혜의 글"), 주)("내용").ToString()
        Assert.Contains(글(1), WisdomProverbs.기본내용전부())
        Assert.NotEqual(글(1), 글(2))                                ' ▶ 는 다음 주차의 글
    End Sub

    <Fact>
    Public Sub JeondamWeek_ShowsTheSubjectsName_ForACellTaggedWithItsClass()
        EduEnv.Init()
        EasyEduDb.SaveJeondamTeacher("주간시험전담", "연간", Yr, "{""weeks"":[{""week"":1,""period"":""3. 3- 3. 7"",""days"":5,""mon"":[""체(5-7)""],""bigo"":""""}],""totalDays"":5}")
        Dim w = New WeeklyPlanRepository().LoadWeekForJeondam("주간시험전담", 5, 7, "1학기", Yr, 1)
        Assert.Equal("체육", w.GetLesson(0, 1).SubjectName)
    End Sub
End Class
